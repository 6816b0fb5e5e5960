Partial Public Class Ansicht3D_v6

    ''' <summary>
    ''' Größe, in der das Bild unverzerrt so groß wie möglich in das Druckrechteck passt.
    ''' </summary>
    Private Sub ScaleImageSizeToPrintRect(ByVal PrintRect As RectangleF, ByVal BildGröße As Size, ByRef Größe As Size)
        Dim Faktor As Double = Math.Min(PrintRect.Width / BildGröße.Width, PrintRect.Height / BildGröße.Height)
        Größe = New Size(CInt(BildGröße.Width * Faktor), CInt(BildGröße.Height * Faktor))
    End Sub

End Class
