Option Explicit On
<Serializable()> _
Partial Public Class EinzelPunktErg
    Public ds As New DataSet2

    Public Round As Boolean
    Public Round_digits As Integer

    Public List_Off_QLayerNames As New Generic.List(Of String)
    Public List_Off_IP_Names As New Generic.List(Of String)
    Public List_Off_Group_Names As New Generic.List(Of String)



    Public WriteOnly Property add_Group_Name() As String
        Set(ByVal value As String)
            Static NewList_Off_Group_Names As New Generic.Dictionary(Of String, String)
            If IsNothing(value) Then Exit Property
            If Not NewList_Off_Group_Names.ContainsKey(value) And value <> "" Then
                List_Off_Group_Names.Add(value)
                NewList_Off_Group_Names.Add(value, value)
            End If
        End Set
    End Property
    Public WriteOnly Property add_Layer_Name() As String
        Set(ByVal value As String)
            Static NewList_Off_Layer_Names As New Generic.Dictionary(Of String, String)
            If IsNothing(value) Then Exit Property
            If Not NewList_Off_Layer_Names.ContainsKey(value) And value <> "" Then
                List_Off_QLayerNames.Add(value)
                NewList_Off_Layer_Names.Add(value, value)
            End If
        End Set
    End Property

    Sub AddSource(ByVal Indu As Rechenkern.EP_Erg)
        Dim dds As DataRow
        dds = ds.Ergebnisse.NewRow
        dds.ItemArray = New Object() {Nothing, Indu.NameLayer, Indu.NameReceiver, Indu.NoSource, Indu.NameSource, Indu.Group, Indu.Ld,
                                      Indu.Le, Indu.Ln, Indu.Lde, Indu.Lden, Indu.Do_, Indu.ET_D, Indu.ET_E, Indu.ET_N, Indu.SR, Indu.KT_KI, Indu.CmetDay,
                                      Indu.CmetEvening, Indu.CmetNight, Indu.dp, Indu.DI, Indu.Abar, Indu.Adiv, Indu.Aatm, Indu.Agr, Indu.Refl_D, Indu.Refl_N,
                                      Indu.LwDay, Indu.LwEvening, Indu.LwNight, Indu.ShpUID, Indu.UID, Indu.Status, Indu.I63, Indu.I125, Indu.I250, Indu.I500,
                                      Indu.I1000, Indu.I2000, Indu.I4000, Indu.I8000}
        If IsNothing(Indu.NameReceiver) Then Exit Sub
        ds.Ergebnisse.Rows.Add(dds)

    End Sub
    Sub AddSourceArray(ByVal Array() As Object)
        Dim dds As DataRow
        If Round Then
            dds = ds.Ergebnisse.NewRow
            dds.ItemArray = Array
            ds.Ergebnisse.Rows.Add(dds)
        Else
            dds = ds.Ergebnisse.NewRow
            dds.ItemArray = Array
            If IsNothing(Array(2)) Then Exit Sub
            ds.Ergebnisse.Rows.Add(dds)
        End If

    End Sub

    Sub SaveResults(ByVal Path As String, Optional ByVal _Change_Culture As Boolean = False, Optional ByVal Projekt_Name As String = "")
        Dim _ChangeCult As String = My.Application.Culture.Name
        If _Change_Culture = False Then
            My.Application.ChangeCulture("")
        Else
            My.Application.ChangeCulture("de-DE")
        End If
        Dim ziel As String
        Dim settings As New System.Xml.XmlWriterSettings

        ziel = ""
        ziel = Path


        settings.Indent = True
        Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ziel, settings)
        Try

        writer.WriteStartDocument()

        writer.WriteStartElement("EP_Results")
        writer.WriteElementString("Version", My.Application.Info.Version.ToString)

        writer.WriteElementString("Project_Name", Projekt_Name)


        writer.WriteElementString("Calculation_Date", Now.ToLocalTime())


        writer.WriteStartElement("Results")
        Dim col As DataColumn
        Dim schreib As Object
        For Each row As DataRow In ds.Ergebnisse.Rows
            writer.WriteStartElement("R")
            Dim i As Integer = 0
            For Each col In ds.Ergebnisse.Columns

                If i > 0 Then
                    schreib = row(col.ColumnName)
                    writer.WriteElementString(col.ColumnName, schreib.ToString)
                    If col.ColumnName = "Group" Then
                        If schreib.ToString.Length > 0 Then Me.add_Group_Name = schreib.ToString
                    End If
                    If col.ColumnName = "LayerName" Then
                        If schreib.ToString.Length > 0 Then Me.add_Layer_Name = schreib.ToString

                    End If
                End If

                i += 1
            Next
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("Group")
        For Each text As String In Me.List_Off_Group_Names
            writer.WriteElementString("N", text)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("IP")

        For Each text As String In Me.List_Off_IP_Names
            writer.WriteElementString("N", text)
        Next

        writer.WriteEndElement()


        writer.WriteStartElement("Layer")

        For Each text As String In Me.List_Off_QLayerNames
            writer.WriteElementString("N", text)
        Next

        writer.WriteEndElement()


        writer.WriteStartElement("Group_Results")

        Try


            For Each Group_Name As String In Me.List_Off_Group_Names
                For Each ip_name As String In Me.List_Off_IP_Names

                    Dim Ld_sum As Double
                    Dim Ld_Pow_El As Double = 0

                    Dim LE_sum As Double
                    Dim leqEve_Pow_El As Double = 0

                    Dim LN_sum As Double
                    Dim leqNight_Pow_El As Double = 0

                    Dim Lde_Sum As Double
                    Dim leqDe_Pow_El As Double = 0

                    Dim Lden_Sum As Double
                    Dim LDen_Pow_El As Double = 0
                    Dim txt As String = "Group = '" & Replace(Group_Name, "'", "''") & "' and IPName ='" & Replace(ip_name, "'", "''") & "'"
                    Dim row() As DataRow = ds.Tables(0).Select(txt)
                    If row.Length > 0 Then
                        Dim wert As Double
                        For i As Integer = 0 To row.Length - 1
                            wert = Val(row(i).Item("Ld"))
                            If wert > -300 Then
                                Ld_sum += wert
                                Ld_Pow_El += 10 ^ (0.1 * wert)
                            End If
                            wert = Val(row(i).Item("Le"))
                            If wert > -300 Then
                                LE_sum += wert
                                leqEve_Pow_El += 10 ^ (0.1 * wert)
                            End If
                            wert = Val(row(i).Item("Ln"))
                            If wert > -300 Then
                                LN_sum += wert
                                leqNight_Pow_El += 10 ^ (0.1 * wert)
                            End If
                            wert = Val(row(i).Item("Lde"))
                            If wert > -300 Then
                                Lde_Sum += wert
                                leqDe_Pow_El += 10 ^ (0.1 * wert)
                            End If
                            wert = Val(row(i).Item("Lden"))
                            If wert > -300 Then
                                LDen_Pow_El += 10 ^ (0.1 * wert)
                                Lden_Sum += wert
                            End If
                        Next


                        If Ld_sum <> 0 Then
                        End If
                        If LE_sum <> 0 Then
                        End If
                        If LN_sum <> 0 Then
                        End If
                        If Lde_Sum <> 0 Then

                        End If
                        If Lden_Sum <> 0 Then
                        End If

                    End If

                Next


            Next

        Catch ex As Exception

        End Try

        writer.WriteEndElement()


        writer.WriteEndElement()

        writer.WriteEndDocument()
        Finally
            writer.Close()
            My.Application.ChangeCulture(_ChangeCult)
        End Try
    End Sub
    Sub LoadResults(ByVal Path As String)
        ds.Clear()
        Dim workstring As String = ""
        Dim Projektname As String

        Dim _ChangeCult As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        My.Application.Culture.NumberFormat.NaNSymbol = "-"


        If System.IO.File.Exists(Path) = False Then
            My.Application.ChangeCulture(_ChangeCult)
            Exit Sub
        End If
        Projektname = ""

        Dim xdata As New Xml.XPath.XPathDocument(Path)
        Dim xnav As Xml.XPath.XPathNavigator
        Dim xiter As Xml.XPath.XPathNodeIterator
        xnav = xdata.CreateNavigator
        xnav.MoveToRoot()
        xiter = xnav.Select("EP_Results/Results")
        While xiter.MoveNext
            Dim _xnav As Xml.XPath.XPathNavigator = xiter.Current.Clone
            _xnav.MoveToFirstChild()
            Do
                If _xnav.Name = "R" Then
                    Dim elemente(ds.Ergebnisse.Columns.Count - 1) As Object
                    elemente(0) = Nothing 'Index Page
                    _xnav.MoveToFirstChild()
                    Dim zaehler As Integer = 1
                    Do


                        If zaehler < elemente.Length Then
                            If _xnav.Value = "NaN" Then
                                elemente(zaehler) = System.Double.NaN
                            ElseIf IsNumeric(_xnav.Value) And Not zaehler = 3 Then
                                elemente(zaehler) = Val(_xnav.Value)
                            Else
                                elemente(zaehler) = _xnav.Value
                            End If

                        End If

                        zaehler += 1

                    Loop While _xnav.MoveToNext = True
                    _xnav.MoveToParent()
                    If zaehler = 40 Then

                        Dim re(33) As Object
                        re(0) = elemente(0)
                        re(1) = elemente(1)
                        re(2) = elemente(2)
                        re(3) = ""

                        For I As Integer = 3 To 32
                            re(I + 1) = elemente(I)
                        Next
                        Me.AddSourceArray(re)
                    Else
                        Me.AddSourceArray(elemente)
                    End If

                    workstring = ""

                End If

            Loop While _xnav.MoveToNext() = True
        End While
        Me.List_Off_IP_Names.Clear()
        xnav.MoveToRoot()
        xiter = xnav.Select("EP_Results/IP")
        While xiter.MoveNext
            Dim _xnav As Xml.XPath.XPathNavigator = xiter.Current.Clone
            _xnav.MoveToFirstChild()
            Do
                If _xnav.Name = "N" Then
                    _xnav.MoveToFirstChild()
                    Do
                        Me.List_Off_IP_Names.Add(_xnav.Value)
                    Loop While _xnav.MoveToNext
                    _xnav.MoveToParent()


                End If

            Loop While _xnav.MoveToNext()

        End While
        Me.List_Off_Group_Names.Clear()
        xnav.MoveToRoot()
        xiter = xnav.Select("EP_Results/Group")
        While xiter.MoveNext
            Dim _xnav As Xml.XPath.XPathNavigator = xiter.Current.Clone
            _xnav.MoveToFirstChild()
            Do
                If _xnav.Name = "N" Then
                    _xnav.MoveToFirstChild()
                    Do
                        Me.List_Off_Group_Names.Add(_xnav.Value)
                    Loop While _xnav.MoveToNext
                    _xnav.MoveToParent()


                End If

            Loop While _xnav.MoveToNext()

        End While

        Me.List_Off_QLayerNames.Clear()
        xnav.MoveToRoot()
        xiter = xnav.Select("EP_Results/Layer")
        While xiter.MoveNext
            Dim _xnav As Xml.XPath.XPathNavigator = xiter.Current.Clone
            _xnav.MoveToFirstChild()
            Do
                If _xnav.Name = "N" Then
                    _xnav.MoveToFirstChild()
                    Do
                        Me.List_Off_QLayerNames.Add(_xnav.Value)
                    Loop While _xnav.MoveToNext
                    _xnav.MoveToParent()


                End If

            Loop While _xnav.MoveToNext()

        End While

        My.Application.ChangeCulture(_ChangeCult)
    End Sub

End Class

Public Class Ergebniss
    Public Round As Boolean = True
    Public Round_digits As Integer = 1

End Class

Public Class EP_Erg : Inherits Ergebniss
    Public NameReceiver As String = ""
    Public NoSource As String = ""
    Public NameSource As String = ""
    Public NameLayer As String = ""
    Public Group As String = ""


    Public Property LwDay() As Double
        Get
            If Round Then
                Return Math.Round(_lwDay, Round_digits)
            Else
                Return _lwDay
            End If
        End Get
        Set(ByVal value As Double)
            _lwDay = value
        End Set
    End Property
    Public Property LwEvening() As Double
        Get
            If Round Then
                Return Math.Round(_lwEvening, Round_digits)
            Else
                Return _lwEvening
            End If
        End Get
        Set(ByVal value As Double)
            _lwEvening = value
        End Set
    End Property
    Public Property LwNight() As Double
        Get
            If Round Then
                Return Math.Round(_lwNight, Round_digits)
            Else
                Return _lwNight
            End If

        End Get
        Set(ByVal value As Double)
            _lwNight = value
        End Set
    End Property
    Private _lwDay As Double
    Private _lwEvening As Double
    Private _lwNight As Double

    Public Property Do_() As Double
        Get
            Return Math.Round(_do_, Round_digits)
        End Get
        Set(ByVal value As Double)
            _do_ = value
        End Set
    End Property
    Public Property ET_D() As Double
        Get
            Return Math.Round(_eT_D, Round_digits)
        End Get
        Set(ByVal value As Double)
            _eT_D = value
        End Set
    End Property
    Public Property ET_E() As Double
        Get
            Return Math.Round(_eT_E, Round_digits)
        End Get
        Set(ByVal value As Double)
            _eT_E = value
        End Set
    End Property
    Public Property ET_N() As Double
        Get
            Return Math.Round(_eT_N, Round_digits)
        End Get
        Set(ByVal value As Double)
            _eT_N = value
        End Set
    End Property
    Public Property SR() As Double
        Get
            Return Math.Round(_sR, Round_digits)
        End Get
        Set(ByVal value As Double)
            _sR = value
        End Set
    End Property
    Public Property KT_KI() As Double
        Get
            Return Math.Round(_kT_KI, Round_digits)
        End Get
        Set(ByVal value As Double)
            _kT_KI = value
        End Set
    End Property

    Public Property CmetDay() As Double
        Get
            Return Math.Round(_cmetDay, Round_digits)
        End Get
        Set(ByVal value As Double)
            _cmetDay = value
        End Set
    End Property
    Public Property CmetEvening() As Double
        Get
            Return Math.Round(_cmetEvening, Round_digits)
        End Get
        Set(ByVal value As Double)
            _cmetEvening = value
        End Set
    End Property
    Public Property CmetNight() As Double
        Get
            Return Math.Round(_cmetNight, Round_digits)
        End Get
        Set(ByVal value As Double)
            _cmetNight = value
        End Set
    End Property

    Public Property dp() As Double
        Get
            Return Math.Round(_dp, Round_digits)
        End Get
        Set(ByVal value As Double)
            _dp = value
        End Set
    End Property
    Public Property DI() As Double
        Get
            Return Math.Round(_dI, Round_digits)
        End Get
        Set(ByVal value As Double)
            _dI = value
        End Set
    End Property
    Public Property Abar() As Double
        Get
            Return Math.Round(_abar, Round_digits)
        End Get
        Set(ByVal value As Double)
            _abar = value
        End Set
    End Property
    Public Property Adiv() As Double
        Get
            Return Math.Round(_adiv, Round_digits)
        End Get
        Set(ByVal value As Double)
            _adiv = value
        End Set
    End Property
    Public Property Aatm() As Double
        Get
            Return Math.Round(_atm, Round_digits)
        End Get
        Set(ByVal value As Double)
            _atm = value
        End Set
    End Property
    Public Property Agr() As Double
        Get
            Return Math.Round(_agr, Round_digits)
        End Get
        Set(ByVal value As Double)
            _agr = value
        End Set
    End Property
    Public Property Refl_D() As Double
        Get
            Return Math.Round(_refl_D, Round_digits)
        End Get
        Set(ByVal value As Double)
            _refl_D = value
        End Set
    End Property
    Public Property Refl_N() As Double
        Get
            Return Math.Round(_refl, Round_digits)
        End Get
        Set(ByVal value As Double)
            _refl = value
        End Set
    End Property
    Private _do_ As Double
    Private _eT_D As Double
    Private _eT_E As Double
    Private _eT_N As Double
    Private _sR As Double
    Private _kT_KI As Double
    Private _cmetDay As Double
    Private _cmetEvening As Double
    Private _cmetNight As Double
    Private _dp As Double
    Private _dI As Double
    Private _abar As Double
    Private _adiv As Double
    Private _atm As Double
    Private _agr As Double
    Private _refl_D As Double
    Private _refl As Double
    Private _leqDay As Double
    Private _leqEvening As Double
    Private _leqNight As Double
    Private _leqDE As Double
    Private _leQDEN As Double

    Public Property Ld() As Double
        Get
            If Round Then
                Return Math.Round(_leqDay, 4)
            Else
                Return _leqDay
            End If

        End Get
        Set(ByVal value As Double)
            _leqDay = value
        End Set
    End Property
    Public Property Le() As Double
        Get
            If Round Then
                Return Math.Round(_leqEvening, 4)
            Else
                Return _leqEvening
            End If

        End Get
        Set(ByVal value As Double)
            _leqEvening = value
        End Set
    End Property
    Public Property Ln() As Double
        Get
            If Round Then
                Return Math.Round(_leqNight, 4)
            Else
                Return _leqNight
            End If

        End Get
        Set(ByVal value As Double)
            _leqNight = value
        End Set
    End Property
    Public Property Lde() As Double
        Get
            Return Math.Round(_leqDE, 4)
        End Get
        Set(ByVal value As Double)
            _leqDE = value
        End Set
    End Property
    Public Property Lden() As Double
        Get
            Return Math.Round(_leQDEN, 4)
        End Get
        Set(ByVal value As Double)
            Me._leQDEN = value
        End Set
    End Property
    Private _suid As Integer
    Public Property ShpUID() As Integer
        Get
            Return _suid
        End Get
        Set(ByVal value As Integer)
            _suid = value
        End Set
    End Property

    Private _uID As String
    Public Property UID() As String
        Get
            Return _uID
        End Get
        Set(ByVal value As String)
            _uID = value
        End Set
    End Property
    Private _i63 As Double
    Private _i125 As Double
    Private _i250 As Double
    Private _i500 As Double
    Private _i1000 As Double
    Private _i2000 As Double
    Private _i4000 As Double
    Private _i8000 As Double

    Public Property I63() As Double
        Get
            If Round Then
                Return Math.Round(_i63, Round_digits)
            Else
                Return _i63
            End If

        End Get
        Set(ByVal value As Double)
            _i63 = value
        End Set
    End Property

    Public Property I125() As Double
        Get
            If Round Then
                Return Math.Round(_i125, Round_digits)
            Else
                Return _i125
            End If

        End Get
        Set(ByVal value As Double)
            _i125 = value
        End Set
    End Property
    Public Property I250() As Double
        Get
            If Round Then
                Return Math.Round(_i250, Round_digits)
            Else
                Return _i250
            End If

        End Get
        Set(ByVal value As Double)
            _i250 = value
        End Set
    End Property


    Public Property I500() As Double
        Get
            If Round Then
                Return Math.Round(_i500, Round_digits)
            Else
                Return _i500
            End If

        End Get
        Set(ByVal value As Double)
            _i500 = value
        End Set
    End Property

    Public Property I1000() As Double
        Get
            If Round Then
                Return Math.Round(_i1000, Round_digits)
            Else
                Return _i1000
            End If

        End Get
        Set(ByVal value As Double)
            _i1000 = value
        End Set
    End Property

    Public Property I2000() As Double
        Get
            If Round Then
                Return Math.Round(_i2000, Round_digits)
            Else
                Return _i2000
            End If

        End Get
        Set(ByVal value As Double)
            _i2000 = value
        End Set
    End Property

    Public Property I4000() As Double
        Get
            If Round Then
                Return Math.Round(_i4000, Round_digits)
            Else
                Return _i4000
            End If

        End Get
        Set(ByVal value As Double)
            _i4000 = value
        End Set
    End Property

    Public Property I8000() As Double
        Get
            If Round Then
                Return Math.Round(_i8000, Round_digits)
            Else
                Return _i8000
            End If

        End Get
        Set(ByVal value As Double)
            _i8000 = value
        End Set
    End Property

    Private _status As Double
    Public Property Status() As Double
        Get
            Return _status
        End Get
        Set(ByVal value As Double)
            _status = value
        End Set
    End Property


End Class
