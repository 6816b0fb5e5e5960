' Works out one Lw value for each of D, E and N from the form's numeric inputs and opens the
' spectrum database dialog. All three getters write into the one shared aSpekt object and call
' calcLw on it, so each read overwrites the inputs left by the previous one. Bez_Abst and
' Anz_Fleache are shared by all three, while NumAdd and Number come from each variant's own
' controls.
Partial Public Class QuellenEditor
    Inherits System.Windows.Forms.Form

    ReadOnly Property Lw_D As Double
        Get
            ' When aSpekt is Nothing, the getter ends without a Return, so Visual Basic gives back
            ' the Double default of 0.
            If Not (IsNothing(aSpekt)) Then
                aSpekt.BezAbstand = Convert.ToDouble(Bez_Abst.Value)
                aSpekt.Anz_Area = Convert.ToDouble(Anz_Fleache.Value)
                aSpekt.NumAdd = Convert.ToDouble(NumAdd_D.Value)
                aSpekt.Number = Convert.ToDouble(Number_D.Value)
                ' calcLw has to run after all four inputs are assigned, because Lw is read
                ' straight from aSpekt afterwards.
                aSpekt.calcLw()
                Return aSpekt.Lw
            End If
        End Get

    End Property

    ReadOnly Property Lw_E As Double
        Get
            If Not (IsNothing(aSpekt)) Then
                aSpekt.BezAbstand = Convert.ToDouble(Bez_Abst.Value)
                aSpekt.Anz_Area = Convert.ToDouble(Anz_Fleache.Value)
                ' From here on, only the NumAdd_E and Number_E controls make this result differ
                ' from Lw_D.
                aSpekt.NumAdd = Convert.ToDouble(NumAdd_E.Value)
                aSpekt.Number = Convert.ToDouble(Number_E.Value)
                aSpekt.calcLw()
                Return aSpekt.Lw
            End If

        End Get

    End Property

    ReadOnly Property Lw_N As Double
        Get
            If Not (IsNothing(aSpekt)) Then
                aSpekt.BezAbstand = Convert.ToDouble(Bez_Abst.Value)
                aSpekt.Anz_Area = Convert.ToDouble(Anz_Fleache.Value)
                aSpekt.NumAdd = Convert.ToDouble(NumAdd_N.Value)
                aSpekt.Number = Convert.ToDouble(Number_N.Value)
                aSpekt.calcLw()
                Return aSpekt.Lw
            End If

        End Get

    End Property

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles BtnSpek_DB.Click
        ' The row, the ID and the copy flag are all set before ShowDialog, so the dialog already
        ' has them when it opens. ShowDialog then blocks until the dialog closes.
        My.Forms.SpektrenForm.SelRow = Module1.Spek_dB.FindSpektrumByID(LblSpec_ID.Text, "")
        My.Forms.SpektrenForm.Actual_S_UID = LblSpec_ID.Text
        My.Forms.SpektrenForm.CopyRowFlag = True
        My.Forms.SpektrenForm.ShowDialog()

    End Sub


End Class
