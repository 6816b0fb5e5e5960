''' <summary>
''' Draws a north arrow into a metafile at Printtemplates\north.wmf under the user's application
''' data folder, then renders that file onto a white bitmap and saves it as north.png beside it. The
''' arrow and its "N" label are turned by the given angle in degrees around the arrow's center
''' point. The metafile must be disposed before it is opened again for rasterizing.
''' </summary>
Public Class DrawWindrose
    Public Shared Sub Draw(ByVal Winkel As Double)
        ' Pruefen ob Pfad vorhanden ist

        If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates") Then
            ' Creating the folder first lets the Metafile constructor below write its file there.
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates")
        End If
        Dim pfad As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\north.wmf"


        Dim refBitmap As New Bitmap(100, 100)
        Dim refImage As Graphics = Graphics.FromImage(refBitmap)
        ' The device context of a 100x100 bitmap only serves as the reference device the metafile
        ' records against; its frame is 200x200 pixels.
        Dim hdc As IntPtr = refImage.GetHdc()
        Dim imageRect As New RectangleF(0, 0, 200, 200)
        Dim metaFile As New Imaging.Metafile(pfad, hdc, imageRect, Imaging.MetafileFrameUnit.Pixel)

        ' The reference device context has to be released before GDI+ can draw on that Graphics
        ' again.
        refImage.ReleaseHdc(hdc)


        Dim PfeilNordOST, PfeilNordWest As List(Of PointF)

        ' create a Graphics object from the metafile
        Dim gr As Graphics = Graphics.FromImage(metaFile)

        gr.PageUnit = GraphicsUnit.Pixel
        gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


        ' Rotates around (100,102), the shared inner corner of both arrow halves, so the arrow
        ' turns in place.
        RotateAround(gr, 100, 102, Winkel)

        ' zeichne Pfeil Ost
        PfeilNordOST = New List(Of PointF)
        ' Left half of the arrowhead: tip, center, and the lower-left point. The repeated tip
        ' closes the outline.
        PfeilNordOST.Add(New PointF(100, 38))
        PfeilNordOST.Add(New PointF(100, 102))
        PfeilNordOST.Add(New PointF(70, 139))
        PfeilNordOST.Add(New PointF(100, 38))
        gr.FillPolygon(Brushes.White, PfeilNordOST.ToArray)
        gr.DrawPolygon(Pens.Black, PfeilNordOST.ToArray)

        ' zeichne Pfeil West
        PfeilNordWest = New List(Of PointF)
        PfeilNordWest.Add(New PointF(100, 38))
        PfeilNordWest.Add(New PointF(100, 102))
        ' Mirror of the left half, 29 pixels right of center where the left half sits 30 pixels
        ' left.
        PfeilNordWest.Add(New PointF(129, 139))
        PfeilNordWest.Add(New PointF(100, 38))
        gr.FillPolygon(Brushes.Black, PfeilNordWest.ToArray)
        gr.DrawPolygon(Pens.Black, PfeilNordWest.ToArray)

        Dim font1 = New Font("Arial", 15, FontStyle.Bold)
        Dim brush1 = New SolidBrush(Color.Red)

        ' Drawn under the same transform, so the label turns with the arrow.
        gr.DrawString("N", font1, Brushes.Black, 90, 10)


        gr.Dispose()
        ' Disposing the metafile finishes the file on disk so it can be read back below.
        metaFile.Dispose()
        refImage.Dispose()
        refBitmap.Dispose()
        font1.Dispose()
        brush1.Dispose()


        Dim mf As Imaging.Metafile = Nothing
        Dim bm As Bitmap = Nothing
        Dim g As Graphics = Nothing
        Try
            mf = New Imaging.Metafile(pfad)
            Dim mh As Imaging.MetafileHeader = mf.GetMetafileHeader()
            bm = New Bitmap(mh.Bounds.Width, mh.Bounds.Height)
            bm.SetResolution(mh.DpiX, mh.DpiY)
            g = Graphics.FromImage(bm)
            Using whiteBrush As New SolidBrush(Color.White)
                g.FillRectangle(whiteBrush, mh.Bounds)
            End Using
            ' Scales by the ratio of the metafile's resolution to the bitmap graphics' resolution.
            g.ScaleTransform(mh.DpiX / g.DpiX, mh.DpiY / g.DpiY)
            g.PageUnit = GraphicsUnit.Pixel
            Dim destRect = mh.Bounds
            Dim SourceRect = mh.Bounds
            g.DrawImage(mf, SourceRect, destRect, GraphicsUnit.Pixel)
            bm.Save(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\north.png")


        Catch ex As Exception
        Finally
            If g IsNot Nothing Then g.Dispose()
            If bm IsNot Nothing Then bm.Dispose()
            If mf IsNot Nothing Then mf.Dispose()
        End Try

    End Sub

    Private Shared Sub RotateAround(ByVal gr As Graphics, ByVal X As Single, ByVal Y As Single, ByVal degrees As Single)
        ' With Append, the steps run in call order: move the pivot to the origin, rotate, then
        ' move it back.
        gr.TranslateTransform(-X, -Y, Drawing2D.MatrixOrder.Append)
        gr.RotateTransform(degrees, Drawing2D.MatrixOrder.Append)
        gr.TranslateTransform(X, Y, Drawing2D.MatrixOrder.Append)
    End Sub

End Class
