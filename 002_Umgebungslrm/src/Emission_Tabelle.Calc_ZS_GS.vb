' Colours and locks the rows of two grids, and fills in subtotal rows (NR "ZS") and grand-total
' rows (NR "GS") by adding sound levels energetically. Each level L counts as 10^(L/10); a group's
' result is 10·log10 of the summed energies, rounded to one decimal. Rows are walked top to bottom
' and the running sums carry from one row to the next. A ZS row therefore closes the source rows
' above it, and a GS row totals the ZS results before it. refresh_Table does this for
' DataGridView1 and styles each row through set_Quellen_Style; Calc_ZS_GS_ErgTab2 and the obsolete
' Calc_ZS_GS_ErgTab do it for DataGridView2.
Imports System.Data.OleDb
Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Styles one row of DataGridView1. It first whitens every cell and bolds the three input level
    ''' columns, then applies the colours for the given StyleType. LayerType is only read in the
    ''' Quelle case; the callers in this class pass Nicht_Zugewiesen for ZS and GS rows.
    ''' </summary>
    Public Sub set_Quellen_Style(ByVal _row As Integer, ByVal LayerType As Objektarten, ByVal typ As Emission_Tabelle.StyleType)
        Dim cell As DataGridViewCell
        ' Every call starts from white, so colours left by an earlier call (for example a gray
        ' Quelle_aus row that is now a ZS row) are cleared before the new ones are applied.
        For Each cell In DataGridView1.Rows(_row).Cells
            cell.Style.BackColor = Color.White
        Next
        'Printstyle für Spalten mit Eingabedaten

        DataGridView1.Rows(_row).Cells("Lw_LmE_D").Style.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
        DataGridView1.Rows(_row).Cells("Lw_LmE_E").Style.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
        DataGridView1.Rows(_row).Cells("Lw_LmE_N").Style.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)

        ' Only the Quelle case changes ReadOnly. ZS, GS, invalid and switched-off rows keep
        ' whatever read-only state the row already had.
        Select Case typ
            Case Emission_Tabelle.StyleType.Quelle
                ' Despite its name, this flag is set for Parkplatz, Schiene and Strasse alike, and
                ' all three get the same gray columns below.
                Dim is_strasse As Boolean = False
                Select Case LayerType
                    ' Point, line, area and vertical area sources keep a white Layer cell. Any
                    ' object type not listed here also stays white, because of the reset above.
                    Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                        DataGridView1.Rows(_row).Cells("Layer").Style.BackColor = Color.White
                    Case Objektarten.Parkplatz
                        DataGridView1.Rows(_row).Cells("Layer").Style.BackColor = Color.PeachPuff
                        is_strasse = True
                    Case Objektarten.Schiene
                        is_strasse = True
                        DataGridView1.Rows(_row).Cells("Layer").Style.BackColor = Color.Blue
                    Case Objektarten.Strasse
                        is_strasse = True
                        DataGridView1.Rows(_row).Cells("Layer").Style.BackColor = Color.Firebrick

                End Select
                ' For the three flagged object types these columns are shaded light gray. Only the
                ' colour changes; the values are left as they are.
                If is_strasse = True Then
                    DataGridView1.Rows(_row).Cells("Num_Add_D").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("Num_Add_E").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("Num_Add_N").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("DISTANCE").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("NR_AREA").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("R_CD").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("R_ID").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("TE_D").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("TE_E").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("TE_N").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("KO_W").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("K_T").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("K_I").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("TRANSP_ID").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("Directivity").Style.BackColor = Color.LightGray
                    DataGridView1.Rows(_row).Cells("V").Style.BackColor = Color.LightGray

                End If

                DataGridView1.Rows(_row).Cells("Kommentar").Style.BackColor = Color.White
                ' The whole row is locked first and then Layer and UID are unlocked. In the
                ' reverse order the row-level setting would lock those two cells again, so they
                ' would not stay editable.
                DataGridView1.Rows(_row).ReadOnly = True
                DataGridView1.Rows(_row).Cells("Layer").ReadOnly = False
                DataGridView1.Rows(_row).Cells("UID").ReadOnly = False
            ' Only the Layer cell is marked yellow and given a tooltip. The row is neither locked
            ' nor otherwise recoloured.
            Case Emission_Tabelle.StyleType.Quelle_nich_gueltig
                DataGridView1.Rows(_row).Cells("Layer").Style.BackColor = Color.Yellow
                DataGridView1.Rows(_row).Cells("Layer").ToolTipText = "Layer not valid!"
            ' Subtotal rows mark NR and the three level columns in green-yellow; GS rows below use
            ' yellow for the same four cells.
            Case Emission_Tabelle.StyleType.ZS

                DataGridView1.Rows(_row).Cells("NR").Style.BackColor = Color.GreenYellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_D").Style.BackColor = Color.GreenYellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_E").Style.BackColor = Color.GreenYellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_N").Style.BackColor = Color.GreenYellow

            Case Emission_Tabelle.StyleType.GS
                DataGridView1.Rows(_row).Cells("NR").Style.BackColor = Color.Yellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_D").Style.BackColor = Color.Yellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_E").Style.BackColor = Color.Yellow
                DataGridView1.Rows(_row).Cells("Lw_LmE_N").Style.BackColor = Color.Yellow
            ' A switched-off source gets a gray background on every cell. This overrides the white
            ' reset done at the start.
            Case Emission_Tabelle.StyleType.Quelle_aus
                Dim cell2 As DataGridViewCell
                For Each cell2 In DataGridView1.Rows(_row).Cells
                    cell2.Style.BackColor = Color.Gray
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Recomputes the ZS and GS rows of DataGridView1 in one pass and restyles the ZS/GS rows. A
    ''' source row counts only when its STATUS is 0. Subtotals are written into the Lw_LmE_D/E/N
    ''' cells of the ZS rows, and grand totals into those of the GS rows.
    ''' </summary>
    Public Sub refresh_Table()
        ' Without a loaded ETable the grid is left untouched.
        If IsNothing(ETable) Then Exit Sub
        ' The loop bound comes from ETable but indexes DataGridView1, so the grid must have at
        ' least as many rows as ETable.
        Dim imax As Integer = ETable.Rows.Count - 1 ' groesse berechnen
        Dim emi As Double
        ' Plain sums of the levels in dB. They are never reset in this method, so they act only as
        ' a check that some nonzero level has been seen since the start of the pass.
        Dim sum_zs_D As Double
        Dim sum_zs_E As Double
        Dim sum_zs_N As Double
        ' Grand-total accumulators: the energy of every ZS result written since the last GS row.
        Dim sum_exp_LdD As Double
        Dim sum_exp_LeE As Double
        Dim sum_exp_LnN As Double
        ' Energy of the source rows since the last ZS row, one sum per period D, E, N.
        Dim sum_exp_LwLmE_D As Double
        Dim sum_exp_LwLmE_E As Double
        Dim sum_exp_LwLmE_N As Double

        Dim aktkat As String = ""
        ' The grid is hidden while cells are rewritten and shown again after the loop, so it is
        ' redrawn once rather than on every change.
        DataGridView1.Visible = False
        For i As Integer = 0 To imax
            Me.check_row(i)
            ' An empty NR is treated as a source row. The comparison below is case-insensitive
            ' through ToUpper, so "zs" also closes a group.
            If Not IsDBNull(DataGridView1.Rows(i).Cells("NR").Value) Then
                aktkat = CStr(DataGridView1.Rows(i).Cells("NR").Value)
            Else
                aktkat = ""
            End If
            Select Case aktkat.ToUpper
                Case "ZS"
                    set_Quellen_Style(i, Objektarten.Nicht_Zugewiesen, Emission_Tabelle.StyleType.ZS)
                    ' Example: active rows with 80 and 83 dB give 1e8 + 1.995e8 = 2.995e8, and
                    ' 10·log10 of that is 84.76, written as 84.8. With no energy collected, the
                    ' cell keeps its old value.
                    If sum_zs_D <> 0 And sum_exp_LwLmE_D > 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_D").Value = Math.Round(10 * Math.Log10(sum_exp_LwLmE_D), 1)
                        ' Only a subtotal that was actually written passes its energy on to the
                        ' next GS row.
                        sum_exp_LdD += sum_exp_LwLmE_D
                    End If
                    aktkat = ""
                    ' The group energy is cleared whether or not a subtotal was written, so each
                    ' ZS row starts a new group.
                    sum_exp_LwLmE_D = 0
                    If sum_zs_E <> 0 And sum_exp_LwLmE_E > 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_E").Value = Math.Round(10 * Math.Log10(sum_exp_LwLmE_E), 1)
                        sum_exp_LeE += sum_exp_LwLmE_E
                    End If
                    aktkat = ""
                    sum_exp_LwLmE_E = 0
                    If sum_zs_N <> 0 And sum_exp_LwLmE_N > 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_N").Value = Math.Round(10 * Math.Log10(sum_exp_LwLmE_N), 1)
                        sum_exp_LnN += sum_exp_LwLmE_N
                    End If
                    aktkat = ""
                    sum_exp_LwLmE_N = 0
                ' Writes 10·log10 of the summed ZS energies. Example: ZS results of 84.8 dB and
                ' 90.0 dB give 3.0e8 + 1.0e9 = 1.3e9, written as 91.1.
                Case "GS"
                    set_Quellen_Style(i, Objektarten.Nicht_Zugewiesen, Emission_Tabelle.StyleType.GS)
                    If sum_exp_LdD > 0 And sum_zs_D <> 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_D").Value = Math.Round(10 * Math.Log10(sum_exp_LdD), 1)
                        ' Source energy collected after the last ZS row is not part of the total.
                        ' It is dropped only when a total is written; otherwise it carries on into
                        ' the next ZS row.
                        sum_exp_LwLmE_D = 0
                    End If
                    ' The total accumulator is cleared in every case, so the next GS row only sums
                    ' ZS rows that come after this one.
                    sum_exp_LdD = 0
                    If sum_exp_LeE > 0 And sum_zs_E <> 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_E").Value = Math.Round(10 * Math.Log10(sum_exp_LeE), 1)
                        sum_exp_LwLmE_E = 0
                    End If
                    sum_exp_LeE = 0
                    If sum_exp_LnN > 0 And sum_zs_N <> 0 Then
                        DataGridView1.Rows(i).Cells("Lw_LmE_N").Value = Math.Round(10 * Math.Log10(sum_exp_LnN), 1)
                        sum_exp_LwLmE_N = 0
                    End If
                    sum_exp_LnN = 0
                Case Else
                    'Prüfen ob aktiv
                    If IsDBNull(DataGridView1.Rows(i).Cells("STATUS").Value) = False And Not IsNothing(DataGridView1.Rows(i).Cells("STATUS").Value) Then
                        emi = DataGridView1.Rows(i).Cells("STATUS").Value
                        If emi = 0 Then
                            Dim sum As Object
                            sum = DataGridView1.Rows(i).Cells("Lw_LmE_D").Value
                            If IsDBNull(sum) = False And IsNothing(sum) = False Then

                                ' The cell value is converted to Double in the same way, so a
                                ' non-numeric level fails here.
                                Dim value As Double = sum
                                sum_zs_D += value
                                ' 10^(0.1·L) is the energy of one level. Summing these adds the
                                ' sources energetically, whereas the plain dB sum on the line
                                ' above only serves the nonzero check.
                                sum_exp_LwLmE_D += Math.Pow(10, 0.1 * value)
                            End If
                            sum = DataGridView1.Rows(i).Cells("Lw_LmE_E").Value
                            If IsDBNull(sum) = False And IsNothing(sum) = False Then

                                Dim value As Double = sum
                                sum_zs_E += value
                                sum_exp_LwLmE_E += Math.Pow(10, 0.1 * value)
                            End If
                            sum = DataGridView1.Rows(i).Cells("Lw_LmE_N").Value
                            If IsDBNull(sum) = False And IsNothing(sum) = False Then

                                Dim value As Double = sum
                                sum_zs_N += value
                                sum_exp_LwLmE_N += Math.Pow(10, 0.1 * value)
                            End If
                        End If
                    End If
            End Select
        Next
        ' The grid is made visible again only after the whole pass has completed.
        DataGridView1.Visible = True
    End Sub

    ''' <summary>
    ''' Does the same ZS/GS pass for DataGridView2 over eight level columns at once, using arrays
    ''' indexed by the dictionary keys. A source row counts unless Val of its STATUS is 1. Before
    ''' the first ZS row, a GS row totals the source rows directly.
    ''' </summary>
    Public Sub Calc_ZS_GS_ErgTab2()
        Dim value As Double
        ' Maps an array index to a column name. The index selects the slot in the three sum
        ' arrays, and the name selects the grid cell for that slot.
        Dim LastTZS_HashTable As New Dictionary(Of Integer, String)
        LastTZS_HashTable.Add(0, "Ld")
        LastTZS_HashTable.Add(1, "Le")
        LastTZS_HashTable.Add(2, "Ln")
        LastTZS_HashTable.Add(3, "Lde")
        LastTZS_HashTable.Add(4, "Lden")
        LastTZS_HashTable.Add(5, "Lw_LmE_D")
        LastTZS_HashTable.Add(6, "Lw_LmE_E")
        LastTZS_HashTable.Add(7, "Lw_LmE_N")
        Dim LastTZS_hash_max = LastTZS_HashTable.Count - 1 'größe berechnen
        Dim aktkat As String
        ' Becomes True at the first ZS row and is never reset. From then on, GS rows only total ZS
        ' results.
        Dim summand_is_added As Boolean = False
        ' sum_lastT_ZS holds the group energy per column, and sum_lastT_GS the energy of the
        ' written subtotals.
        Dim sum_lastT_ZS(LastTZS_hash_max) As Double
        Dim sum_lastT_GS(LastTZS_hash_max) As Double
        ' This array holds the plain sum of the levels in dB and serves only as a nonzero check.
        ' Unlike the other two arrays, it is never cleared during the pass.
        Dim sum_lastT_ZS_exp(LastTZS_hash_max) As Double

        Dim imax As Integer = ETable.Rows.Count - 1 'größe berechnen
        aktkat = ""
        summand_is_added = False
        Dim flag As Integer
        ' ETable rows beyond the last grid row are skipped through this bound instead of being
        ' indexed.
        flag = DataGridView2.Rows.Count - 1
        DataGridView2.Visible = False
        For i As Integer = 0 To imax
            'Datagrid ZQ reset


            If i <= flag Then

                ' Only NR and Ld are reset to white here. The other level cells keep their
                ' previous colour until a ZS or GS row recolours them.
                If Not IsDBNull(DataGridView2.Rows(i).Cells("NR").Value) Then
                    aktkat = DataGridView2.Rows(i).Cells("NR").Value
                    DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.White
                    DataGridView2.Rows(i).Cells("Ld").Style.BackColor = Color.White
                Else
                    aktkat = ""
                End If
                Select Case aktkat.ToUpper
                    Case "ZS"
                        DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.GreenYellow
                        For Each item As KeyValuePair(Of Integer, String) In LastTZS_HashTable
                            Dim j As Integer = item.Key
                            DataGridView2.Rows(i).Cells(item.Value).Style.BackColor = Color.GreenYellow
                            ' sum_lastT_ZS_exp is never reset, so once any active value has been
                            ' seen, every later ZS row passes its nonzero check.
                            If sum_lastT_ZS_exp(j) <> 0 And sum_lastT_ZS(j) > 0 Then
                                ' A written subtotal adds its energy to that column's GS sum. The
                                ' group energy is cleared on the next line in every case.
                                DataGridView2.Rows(i).Cells(item.Value).Value = Math.Round(10 * Math.Log10(sum_lastT_ZS(j)), 1)
                                sum_lastT_GS(j) += sum_lastT_ZS(j)
                            End If
                            sum_lastT_ZS(j) = 0
                            aktkat = ""
                        Next
                        summand_is_added = True
                    Case "GS"
                        DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.Yellow
                        For Each item As KeyValuePair(Of Integer, String) In LastTZS_HashTable
                            Dim j As Integer = item.Key
                            DataGridView2.Rows(i).Cells(item.Value).Style.BackColor = Color.Yellow
                            ' Without any earlier ZS row, the GS row takes the running source
                            ' energy directly. Example: sources of 70 and 70 dB followed by GS
                            ' give 2e7, written as 73.0.
                            If summand_is_added = False Then
                                sum_lastT_GS(j) = sum_lastT_ZS(j)
                            End If

                            If sum_lastT_GS(j) > 0 And sum_lastT_ZS_exp(j) <> 0 Then
                                DataGridView2.Rows(i).Cells(item.Value).Value = Math.Round(10 * Math.Log10(sum_lastT_GS(j)), 1)
                                ' Source energy collected after the last ZS row is dropped when a
                                ' total is written and otherwise carries on into the next group.
                                sum_lastT_ZS(j) = 0
                            End If
                            sum_lastT_GS(j) = 0
                            aktkat = ""
                        Next
                    Case Else
                        'Prüfen ob aktiv
                        If IsDBNull(DataGridView2.Rows(i).Cells("STATUS").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("STATUS").Value) = False Then
                            ' Val reads the leading number of the STATUS text, so a STATUS of 1
                            ' excludes the row and any other value, including text that Val reads
                            ' as 0, includes it.
                            If Val(DataGridView2.Rows(i).Cells("STATUS").Value) <> 1 Then
                                For Each item As KeyValuePair(Of Integer, String) In LastTZS_HashTable
                                    Dim j As Integer = item.Key
                                    Dim sum As Object = DataGridView2.Rows(i).Cells(item.Value).Value
                                    If IsDBNull(sum) = False And IsNothing(sum) = False Then
                                        ' Val returns 0 for text without a leading number. Such a
                                        ' cell still counts as a level of 0, adding 10^0 = 1 to
                                        ' the energy sum.
                                        value = Val(sum)
                                        If Not Double.IsNaN(value) Then
                                            ' The level goes into the plain sum used for the
                                            ' nonzero check, and its energy 10^(L/10) goes into
                                            ' the group sum.
                                            sum_lastT_ZS_exp(j) += value
                                            sum_lastT_ZS(j) += 10 ^ (1 / 10 * value)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                End Select
            End If
        Next
        ' The grid is made visible again only after the loop has completed.
        DataGridView2.Visible = True
    End Sub

    ''' <summary>
    ''' Older form of Calc_ZS_GS_ErgTab2, with one pair of variables per column written out. It has
    ''' no STATUS check, so every non-ZS/GS row with a value counts. It also has no row-count guard,
    ''' so DataGridView2 must have at least as many rows as ETable. Here the sum_lastT_X variables
    ''' hold the plain dB sums and the *_exp variables hold the energies.
    ''' </summary>
    <Obsolete()> _
    Public Sub Calc_ZS_GS_ErgTab()
        Dim imax As Integer = ETable.Rows.Count - 1 'größe berechnen
        Dim sum_lastT_Ld As Double
        Dim sum_lastT_Le As Double
        Dim sum_lastT_Ln As Double
        Dim sum_lastT_Lde As Double
        Dim sum_lastT_Lden As Double
        Dim sum_lastT_LwLmE_D As Double
        Dim sum_lastT_LwLmE_E As Double
        Dim sum_lastT_LwLmE_N As Double
        Dim sum_lastT_GS_Ld As Double
        Dim sum_lastT_GS_Le As Double
        Dim sum_lastT_GS_Ln As Double
        Dim sum_lastT_GS_Lde As Double
        Dim sum_lastT_GS_Lden As Double
        Dim sum_lastT_GS_LwLmE_D As Double
        Dim sum_lastT_GS_LwLmE_E As Double
        Dim sum_lastT_GS_LwLmE_N As Double
        Dim sum_lastT_Ld_exp As Double
        Dim sum_lastT_Le_exp As Double
        Dim sum_lastT_Ln_exp As Double
        Dim sum_lastT_Lde_exp As Double
        Dim sum_lastT_Lden_exp As Double
        Dim sum_lastT_LwLmE_D_exp As Double
        Dim sum_lastT_LwLmE_E_exp As Double
        Dim sum_lastT_LwLmE_N_exp As Double
        Dim aktkat As String
        aktkat = ""
        DataGridView2.Visible = False
        For i As Integer = 0 To imax
            'Datagrid ZQ reset

            If Not IsDBNull(DataGridView2.Rows(i).Cells("NR").Value) Then
                aktkat = DataGridView2.Rows(i).Cells("NR").Value
                DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.White
                DataGridView2.Rows(i).Cells("Ld").Style.BackColor = Color.White
            Else
                aktkat = ""
            End If
            Select Case aktkat.ToUpper
                Case "ZS"
                    DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Ld").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Le").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Ln").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Lde").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Lden").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_D").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_E").Style.BackColor = Color.GreenYellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_N").Style.BackColor = Color.GreenYellow
                    ' The plain dB sum is never reset, so after the first nonzero level every
                    ' later ZS row writes its cell. An empty group then has zero energy, and
                    ' Math.Log10(0) returns negative infinity.
                    If sum_lastT_Ld <> 0 Then
                        DataGridView2.Rows(i).Cells("Ld").Value = Math.Round(10 * Math.Log10(sum_lastT_Ld_exp), 1)
                        sum_lastT_GS_Ld += sum_lastT_Ld_exp

                    End If
                    aktkat = ""
                    sum_lastT_Ld_exp = 0
                    If sum_lastT_Le <> 0 Then
                        DataGridView2.Rows(i).Cells("Le").Value = Math.Round(10 * Math.Log10(sum_lastT_Le_exp), 1)
                        sum_lastT_GS_Le += sum_lastT_Le_exp

                    End If
                    aktkat = ""
                    sum_lastT_Le_exp = 0
                    If sum_lastT_Ln <> 0 Then
                        DataGridView2.Rows(i).Cells("Ln").Value = Math.Round(10 * Math.Log10(sum_lastT_Ln_exp), 1)
                        sum_lastT_GS_Ln += sum_lastT_Ln_exp

                    End If
                    aktkat = ""
                    sum_lastT_Ln_exp = 0

                    If sum_lastT_Lde <> 0 Then
                        DataGridView2.Rows(i).Cells("Lde").Value = Math.Round(10 * Math.Log10(sum_lastT_Lde_exp), 1)
                        sum_lastT_GS_Lde += sum_lastT_Lde_exp

                    End If
                    aktkat = ""
                    sum_lastT_Lde_exp = 0
                    If sum_lastT_Lden <> 0 Then
                        DataGridView2.Rows(i).Cells("Lden").Value = Math.Round(10 * Math.Log10(sum_lastT_Lden_exp), 1)
                        sum_lastT_GS_Lden += sum_lastT_Lden_exp

                    End If
                    aktkat = ""
                    sum_lastT_Lden_exp = 0

                    If sum_lastT_LwLmE_D <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_D").Value = Math.Round(10 * Math.Log10(sum_lastT_LwLmE_D_exp), 1)
                        sum_lastT_GS_LwLmE_D += sum_lastT_LwLmE_D_exp

                    End If
                    aktkat = ""
                    sum_lastT_LwLmE_D_exp = 0
                    If sum_lastT_LwLmE_E <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_E").Value = Math.Round(10 * Math.Log10(sum_lastT_LwLmE_E_exp), 1)
                        sum_lastT_GS_LwLmE_E += sum_lastT_LwLmE_E_exp

                    End If
                    aktkat = ""
                    sum_lastT_LwLmE_E_exp = 0
                    If sum_lastT_LwLmE_N <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_N").Value = Math.Round(10 * Math.Log10(sum_lastT_LwLmE_N_exp), 1)
                        sum_lastT_GS_LwLmE_N += sum_lastT_LwLmE_N_exp

                    End If

                    aktkat = ""
                    sum_lastT_LwLmE_N_exp = 0
                Case "GS"
                    DataGridView2.Rows(i).Cells("NR").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Ld").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Le").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Ln").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Lde").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Lden").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_D").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_E").Style.BackColor = Color.Yellow
                    DataGridView2.Rows(i).Cells("Lw_LmE_N").Style.BackColor = Color.Yellow
                    ' A total is written only when ZS energy was collected since the last GS row
                    ' and some nonzero level has been seen in the pass. Unclosed source energy is
                    ' cleared only when the total is written.
                    If sum_lastT_GS_Ld > 0 And sum_lastT_Ld <> 0 Then
                        DataGridView2.Rows(i).Cells("Ld").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_Ld), 1)
                        sum_lastT_Ld_exp = 0

                    End If
                    sum_lastT_GS_Ld = 0
                    If sum_lastT_GS_Le > 0 And sum_lastT_Le <> 0 Then
                        DataGridView2.Rows(i).Cells("Le").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_Le), 1)
                        sum_lastT_Le_exp = 0

                    End If
                    sum_lastT_GS_Le = 0
                    If sum_lastT_GS_Ln > 0 And sum_lastT_Ln <> 0 Then
                        DataGridView2.Rows(i).Cells("Ln").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_Ln), 1)
                        sum_lastT_Ln_exp = 0

                    End If
                    sum_lastT_GS_Ln = 0

                    If sum_lastT_GS_Lde > 0 And sum_lastT_Lde <> 0 Then
                        DataGridView2.Rows(i).Cells("Lde").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_Lde), 1)
                        sum_lastT_Lde_exp = 0

                    End If
                    sum_lastT_GS_Lde = 0
                    If sum_lastT_GS_Lden > 0 And sum_lastT_Lden <> 0 Then
                        DataGridView2.Rows(i).Cells("Lden").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_Lden), 1)
                        sum_lastT_Lden_exp = 0

                    End If
                    sum_lastT_GS_Lden = 0

                    If sum_lastT_GS_LwLmE_D > 0 And sum_lastT_LwLmE_D <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_D").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_LwLmE_D), 1)
                        sum_lastT_LwLmE_D_exp = 0

                    End If
                    sum_lastT_GS_LwLmE_D = 0
                    If sum_lastT_GS_LwLmE_E > 0 And sum_lastT_LwLmE_E <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_E").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_LwLmE_E), 1)
                        sum_lastT_LwLmE_E_exp = 0

                    End If
                    sum_lastT_GS_LwLmE_E = 0
                    If sum_lastT_GS_LwLmE_N > 0 And sum_lastT_LwLmE_N <> 0 Then
                        DataGridView2.Rows(i).Cells("Lw_LmE_N").Value = Math.Round(10 * Math.Log10(sum_lastT_GS_LwLmE_N), 1)
                        sum_lastT_LwLmE_N_exp = 0

                    End If
                    sum_lastT_GS_LwLmE_N = 0
                Case Else
                    ' A value is converted to Double by the assignment, so a non-numeric level
                    ' cell raises a conversion error.
                    If IsDBNull(DataGridView2.Rows(i).Cells("Ld").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Ld").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Ld").Value
                        sum_lastT_Ld += aktuell
                        sum_lastT_Ld_exp += 10 ^ (1 / 10 * aktuell)
                    End If
                    If IsDBNull(DataGridView2.Rows(i).Cells("Le").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Le").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Le").Value
                        sum_lastT_Le += aktuell
                        sum_lastT_Le_exp += 10 ^ (1 / 10 * aktuell)
                    End If
                    If IsDBNull(DataGridView2.Rows(i).Cells("Ln").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Ln").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Ln").Value
                        sum_lastT_Ln += aktuell
                        sum_lastT_Ln_exp += 10 ^ (1 / 10 * aktuell)
                    End If

                    If IsDBNull(DataGridView2.Rows(i).Cells("Lde").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Lde").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Lde").Value
                        sum_lastT_Lde += aktuell
                        sum_lastT_Lde_exp += 10 ^ (1 / 10 * aktuell)
                    End If
                    If IsDBNull(DataGridView2.Rows(i).Cells("Lden").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Lden").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Lden").Value
                        sum_lastT_Lden += aktuell
                        sum_lastT_Lden_exp += 10 ^ (1 / 10 * aktuell)
                    End If

                    If IsDBNull(DataGridView2.Rows(i).Cells("Lw_LmE_D").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Lw_LmE_D").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Lw_LmE_D").Value
                        sum_lastT_LwLmE_D += aktuell
                        sum_lastT_LwLmE_D_exp += 10 ^ (1 / 10 * aktuell)
                    End If
                    If IsDBNull(DataGridView2.Rows(i).Cells("Lw_LmE_E").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Lw_LmE_E").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Lw_LmE_E").Value
                        sum_lastT_LwLmE_E += aktuell
                        sum_lastT_LwLmE_E_exp += 10 ^ (1 / 10 * aktuell)
                    End If
                    If IsDBNull(DataGridView2.Rows(i).Cells("Lw_LmE_N").Value) = False And IsNothing(DataGridView2.Rows(i).Cells("Lw_LmE_N").Value) = False Then
                        Dim aktuell As Double = DataGridView2.Rows(i).Cells("Lw_LmE_N").Value
                        sum_lastT_LwLmE_N += aktuell
                        sum_lastT_LwLmE_N_exp += 10 ^ (1 / 10 * aktuell)
                    End If
            End Select
        Next
        ' The grid is shown again only after all rows have been processed.
        DataGridView2.Visible = True
    End Sub
End Class
