' Keeps a list of train entries and moves it between memory, an XML file and a DataTable.
' Zug_Class_Schall_03_12 owns the list; SaveAsXML and LoadXML switch the application culture
' around their work so that numbers written by one are read back by the other, and they restore
' the previous culture in Finally. Lookups go by ID, which can match many entries, or by UID,
' which is matched to the first entry only. Zug_Schall_03_12 is the entry itself, and each new
' entry gets its own GUID as UID.
Imports System.ComponentModel
Imports System.Data
Imports System.Reflection
Imports System.Xml


''' <summary>
''' Klasse zur Verwaltung der Züge
''' </summary>
Public Class Zug_Class_Schall_03_12

    ''' <summary>
    ''' Shared by every method here. LoadXML refills this same instance with Clear and Add rather
    ''' than assigning a new list, so anything bound to it keeps seeing the current entries.
    ''' </summary>
    Public ZugBL As SortableSearchableBindingList(Of Zug_Schall_03_12)

    Sub New()
        ZugBL = New SortableSearchableBindingList(Of Zug_Schall_03_12)
        ' The list therefore starts with one entry, whose text fields are empty and whose numbers
        ' are zero. SaveAsXML and the exports treat it like any other entry.
        Dim temp As New Zug_Schall_03_12("", "", 0, 0, 0, 0, 0, 0, 0)
        ZugBL.Add(temp)
    End Sub

    Sub AddZug(ByVal _zug As Zug_Schall_03_12)
        ZugBL.Add(_zug)
    End Sub


    Sub SaveAsXML(ByVal Pfad As String)
        'CULTURE CHANGEN
        Dim cultureGer As String = My.Application.Culture.Name
        ' The culture name is saved first so the Finally block can restore it even when the writer
        ' throws.
        My.Application.ChangeCulture("")


        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        Dim fullFileName As String = ""
        fullFileName = Pfad
        settings.Indent = True
        Dim writer As XmlWriter = Nothing
        Try
        writer = XmlWriter.Create(fullFileName, settings)

        writer.WriteStartDocument()
        writer.WriteStartElement("Zugkategorie")
        ' Writes one Zug element per entry, with child elements in a fixed order. UID is not
        ' written, so entries read back by LoadXML get new UIDs.
        For Each Besucher In ZugBL
            writer.WriteStartElement("Zug")
            writer.WriteElementString("Name", Besucher.Name)
            writer.WriteElementString("ID", Besucher.ID)
            writer.WriteElementString("Fahrzeugarten", Besucher.Fahrzeugarten)
            writer.WriteElementString("Anz_Tag", Besucher.Anz_Tag_h.ToString)
            writer.WriteElementString("Anz_Nacht", Besucher.Anz_Nacht_h.ToString)
            writer.WriteElementString("V", Besucher.V.ToString)
            writer.WriteElementString("nAchs", Besucher.nAchs.ToString)
            writer.WriteElementString("Lw_D", Besucher.Lw_D.ToString)
            writer.WriteElementString("Lw_N", Besucher.Lw_N.ToString)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        writer.WriteEndDocument()
        Finally
        My.Application.ChangeCulture(cultureGer)
        ' Close flushes the output to the file; until then the XML may be incomplete on disk.
        If writer IsNot Nothing Then writer.Close()
        End Try
    End Sub

    Sub LoadXML(ByVal Pfad As String)
        'CULTURE CHANGEN
        Dim cultureGer As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")

        ' A missing file is not an error: the culture is restored and the list is left unchanged.
        ' This check sits before the Try, so it must restore the culture itself.
        If IO.File.Exists(Pfad) = False Then
            My.Application.ChangeCulture(cultureGer)
            Exit Sub
        End If
        ' Parsed entries are collected here first, so an exception while reading leaves ZugBL
        ' untouched and the exception still propagates after Finally.
        Dim neueZuege As New List(Of Zug_Schall_03_12)
        Try

        Dim ZugTemp As New Zug_Schall_03_12
        Dim ZugTempName As String = ""

        Dim xPathDoc As New XPath.XPathDocument(Pfad)
        Dim xPathNavi As XPath.XPathNavigator
        Dim xpathiter As XPath.XPathNodeIterator
        Dim xPathStrings As XPath.XPathNavigator
        xPathNavi = xPathDoc.CreateNavigator()
        xPathNavi.MoveToRoot()
        xpathiter = xPathNavi.Select("Zugkategorie")


        ' Walks each Zugkategorie element under the root, then each of its children. Only children
        ' named Zug become entries.
        Do While xpathiter.MoveNext
            xPathStrings = xpathiter.Current.Clone
            xPathStrings.MoveToFirstChild()
            Do
                If xPathStrings.Name = "Zug" Then
                    ZugTemp = New Zug_Schall_03_12
                    ' Steps down into the Zug element's children. Each known name sets one
                    ' property, and unknown names are ignored. A missing element leaves that
                    ' property at its default, for example 0 for Anz_Tag_h. Text is converted to
                    ' the numeric properties under the culture set above, matching the format
                    ' SaveAsXML wrote.
                    xPathStrings.MoveToFirstChild()
                    Do
                        Select Case xPathStrings.Name
                            Case "Name" : ZugTemp.Name = xPathStrings.Value
                            Case "ID" : ZugTemp.ID = xPathStrings.Value
                            Case "Fahrzeugarten" : ZugTemp.Fahrzeugarten = xPathStrings.Value
                            Case "Anz_Tag" : ZugTemp.Anz_Tag_h = xPathStrings.Value
                            Case "Anz_Nacht" : ZugTemp.Anz_Nacht_h = xPathStrings.Value
                            Case "V" : ZugTemp.V = xPathStrings.Value
                            Case "nAchs" : ZugTemp.nAchs = xPathStrings.Value
                            Case "Lw_D" : ZugTemp.Lw_D = xPathStrings.Value
                            Case "Lw_N" : ZugTemp.Lw_N = xPathStrings.Value
                        End Select
                    Loop While xPathStrings.MoveToNext
                    ' Returns to the Zug element so that the outer MoveToNext continues with its
                    ' next sibling and not inside its children.
                    xPathStrings.MoveToParent()
                    neueZuege.Add(ZugTemp)
                End If

            Loop While xPathStrings.MoveToNext
        Loop

        ' The old contents are replaced only after the whole file has been read.
        ZugBL.Clear()
        For Each z In neueZuege
            ZugBL.Add(z)
        Next
        Finally
        'CULTUR ZURÜCKSETZEN
        My.Application.ChangeCulture(cultureGer)
        End Try
    End Sub

    ''' <summary>
    ''' Finde alle Züge mit einer bestimmten ID 
    ''' </summary>
    ''' <param name="Zug_ID">Fahrzeugart bzw. Zug_ID</param>
    ''' <returns>Liste mit Zügen</returns>
    Function Find_all_Trains_with_ID(ByVal Zug_ID As String) As List(Of Zug_Schall_03_12)
        ' Returns the stored entries themselves, in list order. Changing one changes the entry
        ' inside ZugBL. If nothing matches, the result is an empty list, not Nothing.
        Dim Max = ZugBL.Count - 1
        Find_all_Trains_with_ID = New List(Of Zug_Schall_03_12)
        For i = 0 To Max
            If Me.ZugBL(i).ID = Zug_ID Then
                Find_all_Trains_with_ID.Add(Me.ZugBL(i))
            End If
        Next
    End Function
#Region "Find"
    ''' <summary>
    ''' Linear search. It returns the index of the first entry whose UID matches, or -1 if none
    ''' does, which is how GetZug tells the cases apart.
    ''' </summary>
    Function Find_Tarain_By_UID(ByVal ZUG_UID As String) As Integer
        Dim Max = ZugBL.Count - 1
        For i = 0 To Max
            If ZugBL(i).UID = ZUG_UID Then
                Return i
            End If
        Next
        Return -1

    End Function


    ''' <summary>
    ''' Liefert einen Zug zurück (Suche über die UID)
    ''' </summary>
    ''' <param name="_uid">UID des Zuges</param>
    ''' <returns>Zug oder nothing</returns>
    Function GetZug(ByVal _uid As String) As Zug_Schall_03_12
        Dim Index As Integer = Find_Tarain_By_UID(_uid)
        ' Any index from 0 upward is a hit. Only -1 from Find_Tarain_By_UID leads to Nothing.
        If Index > -1 Then
            Return Me.ZugBL(Index)
        Else
            Return Nothing
        End If

    End Function

#End Region


    ''' <summary>
    ''' Liefert ein DataTable zum Export zurück
    ''' </summary>
    ''' <returns>Datable</returns>
    Function ConvertToDataTable() As DataTable
        'Neue Datatable
        Dim tempDatatable = New DataTable()
        tempDatatable.TableName = "Export"
        'Schleife durch alle Items
        For i As Integer = 0 To ZugBL.Count - 1


            'Hole zu jeder Klasse alle Eigenschaften
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me.ZugBL(i))

            ' Columns come from the first entry's properties only, in descriptor order. Every
            ' later row is filled by position against those columns. With an empty list, the table
            ' has neither columns nor rows.
            If i.Equals(0) Then
                ' Da Spaltennamen Eigenschaftennamen wiedergeben nur im ersten Durchlauf notwendig
                For c As Integer = 0 To props.Count - 1
                    ' The column has no explicit DataType, so it defaults to String and each value
                    ' is stored as text.
                    Dim newcol As New DataColumn
                    newcol.ColumnName = props(c).Name
                    tempDatatable.Columns.Add(newcol)
                Next
            End If
            'Neue Row
            Dim newrow As DataRow = tempDatatable.NewRow
            For c As Integer = 0 To props.Count - 1
                'Anlegen einer neuen Zelle
                Dim myType = Me.ZugBL(i).GetType()
                Dim propertyString = props(c).Name.ToString()
                ' Each property descriptor is resolved again by name through reflection, and its
                ' value is read with GetValue.
                Dim myPropInfo As PropertyInfo = myType.GetProperty(propertyString)
                'Hinzufügen zur Row
                newrow(c) = myPropInfo.GetValue(Me.ZugBL(i), Nothing)
            Next
            'Hinzufügen der Row
            tempDatatable.Rows.Add(newrow)
        Next
        'return
        Return tempDatatable

    End Function
    ''' <summary>
    ''' Same as ConvertToDataTable(), except that rows are kept only when their ID column text
    ''' equals _id. Columns are still created from the first entry even when no row matches, so the
    ''' result can have columns and zero rows.
    ''' </summary>
    Function ConvertToDataTable(ByVal _id As String) As DataTable
        'Neue Datatable
        Dim tempDatatable = New DataTable()
        tempDatatable.TableName = "Export"
        'Schleife durch alle Items
        For i As Integer = 0 To ZugBL.Count - 1


            'Hole zu jeder Klasse alle Eigenschaften
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me.ZugBL(i))

            If i.Equals(0) Then
                ' Da Spaltennamen Eigenschaftennamen wiedergeben nur im ersten Durchlauf notwendig
                For c As Integer = 0 To props.Count - 1
                    Dim newcol As New DataColumn
                    newcol.ColumnName = props(c).Name
                    tempDatatable.Columns.Add(newcol)
                Next
            End If
            'Neue Row
            Dim newrow As DataRow = tempDatatable.NewRow
            For c As Integer = 0 To props.Count - 1
                'Anlegen einer neuen Zelle
                Dim myType = Me.ZugBL(i).GetType()
                Dim propertyString = props(c).Name.ToString()
                Dim myPropInfo As PropertyInfo = myType.GetProperty(propertyString)
                'Hinzufügen zur Row
                newrow(c) = myPropInfo.GetValue(Me.ZugBL(i), Nothing)
            Next
            'Hinzufügen der Row
            If newrow("ID").ToString = _id Then tempDatatable.Rows.Add(newrow)
        Next
        'return
        Return tempDatatable

    End Function

End Class

Public Class Zug_Schall_03_12
    Private _name As String
    Private _iD As String
    Private _Fahrzeugarten As String
    Private _Anz_Tag As Double
    Private _Anz_Nacht As Double
    Private _v As Integer
    Private _nAchs As Double
    Private _Lw_D As Double
    Private _Lw_N As Double

    ''' <summary>
    ''' GUID text set by both constructors. It distinguishes entries even when Name and ID repeat.
    ''' </summary>
    Private _uID As String

    Sub New()
        _uID = System.Guid.NewGuid.ToString
    End Sub

    Sub New(ByVal _name As String, ByVal _id As String, ByVal _Fahrzeugarten As String, ByVal _Anz_Tag As Double, ByVal _Anz_Nacht As Double, ByVal _v As Double, ByVal _nAchs As Integer, ByVal _Lw_D As Integer, ByVal _Lw_N As Integer)
        Name = _name
        ID = _id
        Fahrzeugarten = _Fahrzeugarten
        Anz_Tag_h = _Anz_Tag
        Anz_Nacht_h = _Anz_Nacht
        V = _v
        nAchs = _nAchs
        Lw_D = _Lw_D
        Lw_N = _Lw_N
        ' The properties are set before the UID, through their setters, so V and nAchs get the
        ' same conversions as later assignments.
        _uID = System.Guid.NewGuid.ToString
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return _iD
        End Get
        Set(ByVal value As String)
            _iD = value
        End Set
    End Property

    Public Property Fahrzeugarten() As String
        Get
            Return _Fahrzeugarten
        End Get
        Set(ByVal value As String)
            _Fahrzeugarten = value
        End Set
    End Property

    Public Property Anz_Tag_h() As Double
        Get
            Return _Anz_Tag
        End Get
        Set(ByVal value As Double)
            _Anz_Tag = value
        End Set
    End Property

    Public Property Anz_Nacht_h() As Double
        Get
            Return _Anz_Nacht
        End Get
        Set(ByVal value As Double)
            _Anz_Nacht = value
        End Set
    End Property

    Public Property nAchs() As Integer
        Get
            ' The backing field is a Double, but it is only ever set from an Integer here, so CInt
            ' returns the stored count unchanged.
            Return CInt(_nAchs)
        End Get
        Set(ByVal value As Integer)
            _nAchs = value
        End Set
    End Property

    Public Property Lw_D() As Double
        Get
            Return _Lw_D
        End Get
        Set(ByVal value As Double)
            _Lw_D = value
        End Set
    End Property

    Public Property Lw_N() As Double
        Get
            Return _Lw_N
        End Get
        Set(ByVal value As Double)
            _Lw_N = value
        End Set
    End Property

    Public Property V() As Double
        Get
            Return _v
        End Get
        Set(ByVal value As Double)
            ' Stored as Integer, so fractional speeds are rounded with CInt, which rounds halves
            ' to even: 120.7 becomes 121, 80.5 becomes 80 and 81.5 becomes 82.
            _v = CInt(value)
        End Set
    End Property

    Public Property UID() As String
        Get
            Return _uID
        End Get
        Set(ByVal value As String)
            ' Settable so a UID can be assigned from outside. GetZug and Find_Tarain_By_UID then
            ' match on the new value.
            _uID = value
        End Set
    End Property

End Class
