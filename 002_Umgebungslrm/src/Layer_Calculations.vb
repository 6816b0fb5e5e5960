Imports TatukGIS.NDK

''' <summary>
''' Form for per-shape calculations on one vector layer of the map: it evaluates formulas over
''' attribute values, writes terrain or vertex heights into a field, and reports statistics over a
''' field. Init_Layer_Calculations must run first; it sets LayerName and fills the field pickers,
''' the autocomplete list of "[Field]" placeholders, and the height-source and point-type lists that
''' the button handlers read. Each formula handler copies the RichTextBox1 text for each shape, puts
''' in the shape's field values (and a spectrum emission when the layer maps SPECT_ID), evaluates
''' the text with its own expression engine and stores the result in the ResultField column; a shape
''' that fails is logged in RichTextBox2. Button2 routes height requests by ComboBox2 and ComboBox3
''' to the Get_Z routines, and passes the selection choice through the OnlySelected field to the
''' routines that read it.
''' </summary>
Public Class Layer_Calculations
    ''' <summary>
    ''' Layer that every handler except Button4's works on. Only Init_Layer_Calculations sets it, so
    ''' that call must come before any button is used.
    ''' </summary>
    Public LayerName As String
    ''' <summary>
    ''' True only while Button2 runs Get_Z_From_Grid_Layer or Get_Z_From_PointZ. Those routines turn
    ''' it into the "GIS_SELECTED = true" filter of FindFirst, and Button2's Finally blocks put it
    ''' back to False.
    ''' </summary>
    Private OnlySelected As Boolean

    ''' <summary>
    ''' Pairs a placeholder as it appears in the formula with the bare name passed to GetField.
    ''' Worked: New Field_Tatuk_Field("[GIS_AREA]") gives Field "[GIS_AREA]" and TField "GIS_AREA".
    ''' An entry such as "Abs()" has no bracket at either end, so both members stay "Abs()".
    ''' </summary>
    Public Structure Field_Tatuk_Field
        Public TField As String 'Shape.Getfield()
        Public Field As String  'Textfield
        Public Sub New(ByVal _Field As String)
            ' Trim drops every leading and trailing "[" or "]", not only one of each, so "[[A]]"
            ' also becomes "A".
            TField = _Field.Trim("[", "]")
            Field = _Field
        End Sub
    End Structure

    ''' <summary>
    ''' The integer values are the items ComboBox3 holds, and Button2 casts them back. Not every
    ''' height routine honours every mode: Get_Z_From_PointZ writes the average for Centroid, and
    ''' the three-argument Get_Z_From_Grid_Layer always writes the average.
    ''' </summary>
    Enum PointType As Integer
        Centroid = 0
        First_Point = 1
        Last_Point = 2
        All_Points_Average_Height = 3
        All_Points_Min_Height = 4
        All_Points_Max_Height = 5
    End Enum

    ''' <summary>
    ''' For vector layers, puts the field names in ResultField, ComboBox4 and ComboBox5. It also
    ''' adds their bracketed forms and fixed entries to ComboBox1's autocomplete source, which the
    ''' formula handlers reuse as the list of placeholders to substitute. For every layer it then
    ''' rebuilds the height-source list in ComboBox2 and the point-type list in ComboBox3.
    ''' </summary>
    Sub Init_Layer_Calculations(ByVal _LayerName As String)
        LayerName = _LayerName

        ' The pickers are emptied first so that a call for a second layer does not keep the first
        ' layer's field names.
        ResultField.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()
        ResultField.Text = ""

        ' Compares only the name of the direct base class of the layer's runtime type. The
        ' field-related setup therefore runs for classes derived straight from TGIS_LayerVector,
        ' while the height-source and point-type lists below are filled in every case.
        If Form1.GIS.Get(_LayerName).GetType.BaseType.Name = "TGIS_LayerVector" Then

            Me.Text = "Layer_Calculations - " & LayerName

            Dim Layer_Obj As TGIS_LayerVector = Form1.GIS.Get(_LayerName)
            If IsNothing(Layer_Obj) Then Exit Sub

            ' Button4 runs Get_Z_From_SuperGrid, which changes nothing unless the layer's default
            ' dimension is XYZ or XYZM, so the button is offered only for such layers.
            If Layer_Obj.DefaultDimension = TGIS_DimensionType.XYZ Or Layer_Obj.DefaultDimension = TGIS_DimensionType.XYZM Then
                Button4.Enabled = True
            Else
                Button4.Enabled = False
            End If

            ' Each field is listed under its NewName. The "[name]" form goes into ComboBox1's
            ' autocomplete; the formula handlers later search for that same text in RichTextBox1
            ' and replace it.
            For i = 0 To Layer_Obj.Fields.Count - 1
                ResultField.Items.Add(Layer_Obj.FieldInfo(i).NewName)
                ComboBox4.Items.Add(Layer_Obj.FieldInfo(i).NewName)
                ComboBox5.Items.Add(Layer_Obj.FieldInfo(i).NewName)
                ComboBox1.AutoCompleteCustomSource.Add("[" & Layer_Obj.FieldInfo(i).NewName & "]")
            Next
            ' For the Objektarten Linienquelle, Schallschirme and Böschung, ComboBox5 gets an
            ' extra entry. Get_Z_From_SuperGrid recognises that exact text and then interpolates
            ' relative heights between the Z1_Rel and Z2_Rel fields along the line, instead of
            ' adding one field value to the terrain.
            If LayerV.LayerListe(_LayerName).Objektart = Objektarten.Linienquelle Or LayerV.LayerListe(_LayerName).Objektart = Objektarten.Schallschirme Or LayerV.LayerListe(_LayerName).Objektart = Objektarten.Böschung Then
                ComboBox5.Items.Add("Z1_Rel->Z2_Rel")
            End If
            ' These entries are not layer fields, but the formula handlers treat them like any
            ' other: [GIS_AREA] and [GIS_LENGTH] are replaced by what GetField returns for those
            ' names. The function names only help typing, since a placeholder is replaced only
            ' when GetField gives a non-Nothing value for it.
            ComboBox1.AutoCompleteCustomSource.Add("[GIS_AREA]")
            ComboBox1.AutoCompleteCustomSource.Add("[GIS_LENGTH]")
            ComboBox1.AutoCompleteCustomSource.Add("Log()")
            ComboBox1.AutoCompleteCustomSource.Add("Log10()")
            ComboBox1.AutoCompleteCustomSource.Add("Abs()")
        End If

        Dim Grid_Layer_Name As New List(Of String)
        ' The new list created above is replaced at once by the list of Gelände layers that LayerV
        ' returns.
        Grid_Layer_Name = LayerV.GetListofLayer(Objektarten.Gelände, False)

        ComboBox2.Text = ""
        ComboBox2.Items.Clear()
        ' Button2 depends on this order. Index 0 "MAPANDGIS_TERRAIN" reads the project terrain
        ' file, index 1 "Get from PointZ" reads the shapes' own Z values, and every later entry is
        ' the name of a grid layer. SelectedIndex 0 makes the terrain file the default.
        ComboBox2.Items.Add("MAPANDGIS_TERRAIN")
        ComboBox2.Items.Add("Get from PointZ")

        ComboBox2.SelectedIndex = 0
        ' This loop variable is a local that shadows the LayerName field inside the loop, so the
        ' field set at the top of the method keeps its value.
        For Each LayerName As String In Grid_Layer_Name
            ComboBox2.Items.Add(LayerName)
        Next

        ComboBox3.Items.Clear()
        ' Enum values are stored as the items, so Button2 can cast SelectedItem straight back. If
        ' nothing is picked, casting Nothing to Integer gives 0, which is Centroid.
        ComboBox3.Items.Add(PointType.Centroid)
        ComboBox3.Items.Add(PointType.First_Point)
        ComboBox3.Items.Add(PointType.Last_Point)
        ComboBox3.Items.Add(PointType.All_Points_Average_Height)
        ComboBox3.Items.Add(PointType.All_Points_Min_Height)
        ComboBox3.Items.Add(PointType.All_Points_Max_Height)
        ComboBox3.Text = ""

    End Sub

    ''' <summary>
    ''' Button6, which runs Test_Eval, stays hidden unless the licence validated for "/MAPANDGIS"
    ''' reports one particular company name.
    ''' </summary>
    Private Sub Layer_Calculations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim license As New Rechenkern.Modul_Validation("/MAPANDGIS")
        If license.Company = "Telvilor-Schalltechnik GmbH" Then
            Button6.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Opens the placeholder picker as soon as "[" is typed into the formula box.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
        ' With the caret at position 0 there is no character before it, and the Substring below
        ' would be called with a start index of -1.
        If RichTextBox1.SelectionStart = 0 Then Exit Sub
        Dim MyString As String = ""
        ' Reads the single character just left of the caret, which is the one just typed. Example:
        ' text "a+[" with the caret at 3 gives "[".
        MyString = RichTextBox1.Text.Substring(RichTextBox1.SelectionStart - 1, 1)
        Label2.Text = MyString
        If MyString = "[" Then
            ' ComboBox1 is placed at the caret. Its position is the caret's point from
            ' GetPositionFromCharIndex, which is relative to the rich text box, plus the box's own
            ' Left and Top, so the autocomplete list opens where the placeholder is being typed.
            With ComboBox1
                .Text = ""
                .SelectedText = "["
                .SelectionStart = 1
                .Visible = True
                .Left = RichTextBox1.GetPositionFromCharIndex(RichTextBox1.SelectionStart).X + RichTextBox1.Left
                .Top = RichTextBox1.GetPositionFromCharIndex(RichTextBox1.SelectionStart).Y + RichTextBox1.Top
                .Focus()
            End With
            ' Because ComboBox1 has just taken the focus, this simulated keystroke goes to it. The
            ' combo box then receives typed input rather than only text set in code.
            My.Computer.Keyboard.SendKeys("[")
        End If
    End Sub

    ''' <summary>
    ''' On Enter, copies the chosen placeholder into the formula in place of the character that
    ''' opened the picker. Worked: text "a+[" with the caret at 3 and "[Area]" chosen removes index
    ''' 2, leaving "a+", then inserts "[Area]" at index 2, giving "a+[Area]".
    ''' </summary>
    Private Sub ComboBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Nothing can be replaced when the caret is at the start of the text.
            If RichTextBox1.SelectionStart <= 0 Then Exit Sub
            Dim TempInt As Integer
            Dim TempInt2 As Integer
            ' Both caret positions are taken before the Text assignments below, because those
            ' replace the whole content and the caret with it. In the example, TempInt is 3 and
            ' TempInt2 is 3 + 6 = 9.
            TempInt = RichTextBox1.SelectionStart
            TempInt2 = RichTextBox1.SelectionStart + ComboBox1.Text.Length

            ComboBox1.Visible = False

            ' Removes the character just left of the caret, normally the "[" whose typing opened
            ' the picker.
            RichTextBox1.Text = RichTextBox1.Text.Remove(RichTextBox1.SelectionStart - 1, 1) 'Delete '=sign
            RichTextBox1.SelectionStart = TempInt - 1
            RichTextBox1.Text = RichTextBox1.Text.Insert(RichTextBox1.SelectionStart, ComboBox1.Text)

            RichTextBox1.SelectionStart = TempInt2
            RichTextBox1.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Evaluates the formula in RichTextBox1 with the Script Control's VBScript engine, for all
    ''' shapes or only the selected ones, and writes each result into the ResultField column. Each
    ''' shape starts from the unchanged formula text. A placeholder is replaced only when the
    ''' shape's value is not Nothing, so a missing value leaves the bracketed name in the text
    ''' handed to Eval.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MyString As String
        Dim Count As Integer
        Const CloseTransaction As Boolean = True
        Const UseSelection As Boolean = True

        Dim sControl As New MSScriptControl.ScriptControl
        Dim EvalValue As Object
        Dim StringWert As String = ""

        With sControl
            .Language = "VBScript"
            ' VBScript's Log is the natural logarithm, so Log10 is built by change of base.
            ' Example: Log10(1000) = Log(1000) / Log(10) = 3.
            .AddCode("Function Log10(X)" & vbNewLine & _
              "Log10 = Log(X) / Log(10)" & vbNewLine & _
              "End Function")
            ' iff runs its first argument through VBScript's eval, so the condition can be given
            ' as text, and then returns A or B unchanged. Example: iff("3>2", 1, 0) returns 1.
            .AddCode("Function iff(X,A,B)" & vbNewLine & _
                     "if eval(X) then" & vbNewLine & _
                     "iff=A " & vbNewLine & _
                     "else" & vbNewLine & _
                     "iff=B" & vbNewLine & _
                     "end if" & vbNewLine & _
                     "End Function")
        End With
        EvalValue = New Object


        Dim BIsSelected As Boolean
        Dim aShape As TGIS_Shape
        Dim HasSpektID As Boolean
        Dim SpektID As String

        ' One entry per placeholder text, however often it occurs in the formula, because
        ' String.Replace later swaps every occurrence at once.
        Dim FieldName_Dict As New Dictionary(Of String, Field_Tatuk_Field)

        RichTextBox2.Text = ""

        Dim Layer_Obj As TGIS_LayerVector = Form1.GIS.Get(LayerName)
        If IsNothing(Layer_Obj) Then Exit Sub

        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If

        ProgressBar1.Value = 0
        ' The count depends on the Yes/No answer and is used only as the divisor for the progress
        ' bar.
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(Layer_Obj, BIsSelected)

        ' Only autocomplete entries that occur somewhere in the formula become placeholders. A
        ' bracketed name typed by hand that is not in the autocomplete source is passed to the
        ' evaluator as written.
        For Each Entry As String In ComboBox1.AutoCompleteCustomSource
            If RichTextBox1.Find(Entry) >= 0 Then
                If Not FieldName_Dict.ContainsKey(Entry) Then
                    FieldName_Dict.Add(Entry, New Field_Tatuk_Field(Entry))
                End If
            End If
        Next Entry

        HasSpektID = False
        SpektID = ""
        ' When the layer's field assignment in LayerV contains SPECT_ID, its Feldname is the field
        ' whose value SpektrumEinsetzen uses, per shape, to look up a spectrum.
        If LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung.ContainsKey("SPECT_ID") Then
            HasSpektID = True
            SpektID = LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung("SPECT_ID").Feldname
        End If

        Count = 0
        ' The search runs over the whole layer extent with no filter. Only the unselected branch
        ' walks it with FindNext; the selected branch fetches shapes by uid instead.
        aShape = Layer_Obj.FindFirst(Layer_Obj.Extent, "", Nothing, "", CloseTransaction)
        If Not BIsSelected Then
            Do While Not aShape Is Nothing
                ' The formula is reloaded for every shape so that values put in for the previous
                ' shape do not carry over.
                MyString = RichTextBox1.Text
                For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                    ' The field value is read as a String and put into the text as written.
                    ' Example: formula "[L]*2" with L holding 3 becomes "3*2".
                    Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                    If Not IsNothing(Dummy_Object) Then
                        MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                    End If
                Next
                ' The spectrum substitution comes after the field substitution, so a field
                ' placeholder inside the formula is already replaced when [SPECT_ID_VAL] is
                ' handled.
                If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)

                Try
                    ' Eval, MakeEditable and SetField share one Try. A failure in any of them
                    ' leaves that shape's field as it was, logs the Uid with the message, and the
                    ' loop continues with the next shape.
                    EvalValue = sControl.Eval(MyString)
                    aShape = aShape.MakeEditable()
                    aShape.SetField(ResultField.SelectedItem, EvalValue)
                Catch ex As Exception
                    RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                End Try
                ' Progress counts shapes already finished. Example: with Shape_Count 200, the 51st
                ' shape (Count 50) shows Int(100 / 200 * 50) = 25. Count is raised only after the
                ' bar is set.
                ProgressBar1.Value = Int(100 / Shape_Count * Count)
                Count = Count + 1
                aShape = Layer_Obj.FindNext
            Loop

        ElseIf BIsSelected = UseSelection Then
            ' The selected branch walks the uid list from Funktionen.Selected_Shapes and loads
            ' each shape with GetShape. When that list is Nothing, no shape is touched.
            Dim Liste As New List(Of Integer)
            Dim AnzahlShapes As Integer
            Liste = Funktionen.Selected_Shapes(Layer_Obj)
            If Not IsNothing(Liste) Then
                AnzahlShapes = Liste.Count
                For i = 0 To Liste.Count - 1
                    aShape = Layer_Obj.GetShape(Liste(i))
                    MyString = RichTextBox1.Text
                    For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                        Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                        If Not IsNothing(Dummy_Object) Then
                            MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                        End If
                    Next
                    If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)
                    Try
                        EvalValue = sControl.Eval(MyString)
                        aShape = aShape.MakeEditable()
                        aShape.SetField(ResultField.SelectedItem, EvalValue)
                    Catch ex As Exception
                        RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                    End Try
                    ProgressBar1.Value = Int(100 / Shape_Count * Count)
                    Count = Count + 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same substitution and per-shape write loop as Button1, with PAB.Util.EvalProvider
    ''' doing the evaluation. It is reached only through Button6, which is visible just for one
    ''' licence.
    ''' </summary>
    Overloads Sub Test_Eval()
        Const CloseTransaction As Boolean = True
        Const UseSelection As Boolean = True

        Dim MyString As String
        ' One EvalProvider instance is created and reused for every shape of the run.
        Dim Eval As New PAB.Util.EvalProvider
        Dim Count As Integer

        Dim EvalValue As Object
        Dim StringWert As String = ""
        EvalValue = New Object

        Dim BIsSelected As Boolean
        Dim aShape As TGIS_Shape
        Dim HasSpektID As Boolean
        Dim SpektID As String

        Dim FieldName_Dict As New Dictionary(Of String, Field_Tatuk_Field)

        RichTextBox2.Text = ""

        Dim LayerVector As TGIS_LayerVector
        LayerVector = CType(Form1.GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(LayerVector) Then Exit Sub

        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(LayerVector, BIsSelected)

        For Each Entry As String In ComboBox1.AutoCompleteCustomSource
            If RichTextBox1.Find(Entry) >= 0 Then
                If Not FieldName_Dict.ContainsKey(Entry) Then
                    FieldName_Dict.Add(Entry, New Field_Tatuk_Field(Entry))
                End If
            End If
        Next Entry

        HasSpektID = False
        SpektID = ""
        If LayerV.LayerListe(LayerVector.Name).FeldZuordnung.ContainsKey("SPECT_ID") Then
            HasSpektID = True
            SpektID = LayerV.LayerListe(LayerVector.Name).FeldZuordnung("SPECT_ID").Feldname
        End If

        Count = 0
        ' As in Button1, this search over the full extent feeds only the unselected loop.
        aShape = LayerVector.FindFirst(LayerVector.Extent, "", Nothing, "", CloseTransaction)
        If BIsSelected = False Then
            Do While Not aShape Is Nothing
                MyString = RichTextBox1.Text
                For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                    Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                    If Not IsNothing(Dummy_Object) Then
                        MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                    End If
                Next
                If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)

                Try
                    ' Eval returns an Object, and that Object is passed unchanged to SetField for
                    ' the ResultField column.
                    EvalValue = Eval.Eval(MyString)
                    aShape = aShape.MakeEditable()
                    aShape.SetField(ResultField.SelectedItem, EvalValue)
                Catch ex As Exception
                    RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                End Try
                ProgressBar1.Value = Int(100 / Shape_Count * Count)
                Count = Count + 1
                aShape = LayerVector.FindNext
            Loop

        ElseIf BIsSelected = UseSelection Then
            Dim Liste As New List(Of Integer)
            Dim AnzahlShapes As Integer
            ' Selected shapes come as a list of uids. A Nothing list ends the method with no shape
            ' written.
            Liste = Funktionen.Selected_Shapes(LayerVector)
            If Not IsNothing(Liste) Then
                AnzahlShapes = Liste.Count
                For i = 0 To Liste.Count - 1
                    aShape = LayerVector.GetShape(Liste(i))
                    MyString = RichTextBox1.Text
                    For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                        Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                        If Not IsNothing(Dummy_Object) Then
                            MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                        End If
                    Next
                    If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)
                    Try
                        EvalValue = Eval.Eval(MyString)
                        aShape = aShape.MakeEditable()
                        aShape.SetField(ResultField.SelectedItem, EvalValue)
                    Catch ex As Exception
                        RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                    End Try
                    ProgressBar1.Value = Int(100 / Shape_Count * Count)
                    Count = Count + 1
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Samples a grid layer with Locate and writes one height per shape into Fieldname. Centroid,
    ''' First_Point and Last_Point use one point each. The All_Points modes use every vertex of part
    ''' 0 and write the average, the minimum or the maximum of the cells found. Button2 uses this
    ''' overload for every mode except the average.
    ''' </summary>
    Sub Get_Z_From_Grid_Layer(ByVal GridLayerName As String, ByVal TargetLayerName As String, ByVal Fieldname As String, ByVal _PointTyp As PointType)
        Const CloseTransaction As Boolean = True

        ' Only Nothing names end the method here. An empty name still reaches Form1.GIS.Get.
        If IsNothing(GridLayerName) Then Exit Sub
        If IsNothing(TargetLayerName) Then Exit Sub

        Dim GridLayer As TGIS_LayerGRD = Form1.GIS.Get(GridLayerName)
        Dim GridInfo As New GridInfo(GridLayer.Path)

        Dim Mypoint As New TGIS_Point
        Dim aShape As TGIS_Shape
        Dim TargetLayer As TGIS_LayerVector = Form1.GIS.Get(TargetLayerName)

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(TargetLayer, BIsSelected:=False)

        ' The loop runs only when the runtime class of the layer is exactly TGIS_LayerGRD, because
        ' the type name itself is compared.
        If GridLayer.GetType.Name = "TGIS_LayerGRD" Then
            Dim count As Integer = 0
            GridInfo.CalcXYExtent()

            Dim MyValue As Double
            Dim PList As New List(Of TGIS_Point)
            Dim RGB As New TGIS_RGBTriple
            Dim Arr() As Double = Nothing
            Dim isActive As Boolean = False
            Dim MaxZ, MinZ, AverageZ As Double
            Try
                ' OnlySelected, set by Button2 for the duration of this call, limits the search to
                ' selected shapes.
                aShape = TargetLayer.FindFirst(TargetLayer.Extent, If(OnlySelected, "GIS_SELECTED = true", ""), Nothing, "", CloseTransaction)
                Do While Not aShape Is Nothing
                    ' The single-point modes only set Mypoint. The All_Points modes reset the
                    ' aggregates and collect part 0's vertices into PList. PList is cleared only
                    ' in those modes, and _PointTyp is fixed for the call, so it stays empty in
                    ' single-point mode; that emptiness is what selects the single lookup below.
                    Select Case _PointTyp
                        Case PointType.Centroid
                            Mypoint = aShape.Centroid()
                        Case PointType.First_Point
                            Mypoint = aShape.GetFirstPoint()
                        Case PointType.Last_Point
                            Mypoint = aShape.GetLastPoint()
                        Case PointType.All_Points_Average_Height
                            PList.Clear()
                            AverageZ = 0
                            MinZ = 99999999
                            MaxZ = -99999999
                            ' Only part 0 is read, so the vertices of later parts of a multipart
                            ' shape do not affect the result.
                            For i = 0 To aShape.GetPartSize(0) - 1
                                PList.Add(aShape.GetPoint(0, i))
                            Next
                        Case PointType.All_Points_Min_Height
                            PList.Clear()
                            AverageZ = 0
                            MinZ = 99999999
                            MaxZ = -99999999
                            For i = 0 To aShape.GetPartSize(0) - 1
                                PList.Add(aShape.GetPoint(0, i))
                            Next
                        Case PointType.All_Points_Max_Height
                            PList.Clear()
                            AverageZ = 0
                            MinZ = 99999999
                            MaxZ = -99999999
                            For i = 0 To aShape.GetPartSize(0) - 1
                                PList.Add(aShape.GetPoint(0, i))
                            Next
                    End Select

                    If PList.Count > 0 Then
                        Dim tempCount As Integer = 0
                        For Each GridPoint As TGIS_Point In PList
                            ' Locate fills Arr with the cell values at the point, and Arr(0) is
                            ' taken as the height. A point where Locate fails is left out of the
                            ' minimum, the maximum and the average.
                            If GridLayer.Locate(GridPoint, RGB, Arr, isActive) Then
                                MyValue = Arr(0)
                                MinZ = Math.Min(MinZ, MyValue)
                                MaxZ = Math.Max(MaxZ, MyValue)
                                AverageZ += MyValue
                                tempCount += 1
                            End If

                        Next
                        ' Worked: vertex values 10 and 20 plus one point outside the grid give
                        ' tempCount 2, AverageZ 15, MinZ 10 and MaxZ 20. If no point is found, all
                        ' three become the grid's NoDataValue.
                        If tempCount > 0 Then
                            AverageZ /= tempCount
                        Else
                            AverageZ = GridLayer.NoDataValue
                            MinZ = GridLayer.NoDataValue
                            MaxZ = GridLayer.NoDataValue
                        End If
                        aShape = aShape.MakeEditable()
                        ' Only the three All_Points modes reach this branch, so one of these cases
                        ' always writes.
                        Select Case _PointTyp
                            Case PointType.All_Points_Average_Height
                                aShape.SetField(Fieldname, AverageZ)
                            Case PointType.All_Points_Max_Height
                                aShape.SetField(Fieldname, MaxZ)
                            Case PointType.All_Points_Min_Height
                                aShape.SetField(Fieldname, MinZ)
                        End Select
                    Else
                        ' Single-point mode. A point off the grid writes NoDataValue instead of
                        ' leaving the field unchanged.
                        If GridLayer.Locate(Mypoint, RGB, Arr, isActive) Then
                            MyValue = Arr(0)
                        Else
                            MyValue = GridLayer.NoDataValue
                        End If

                        aShape = aShape.MakeEditable()
                        aShape.SetField(Fieldname, MyValue)

                    End If

                    ProgressBar1.Value = Int(100 / Shape_Count * count)
                    count = count + 1
                    aShape = TargetLayer.FindNext
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Averages grid heights over the vertices of part 0. The whole grid is read into memory once,
    ''' and the cell for each vertex is worked out directly from the grid extent and cell size. The
    ''' rounded average goes into Fieldname, and "min;avg;max" goes into the Z_STAT field. Button2
    ''' calls this overload only for All_Points_Average_Height.
    ''' </summary>
    Sub Get_Z_From_Grid_Layer(ByVal GridLayerName As String, ByVal TargetLayerName As String, ByVal Fieldname As String)
        Const CloseTransaction As Boolean = True

        Dim GridLayer As TGIS_LayerGRD = Form1.GIS.Get(GridLayerName)
        Dim GridInfo As GridInfo
        Dim Mypoint As TGIS_Point
        Dim aShape As TGIS_Shape

        Dim TargetLayer As TGIS_LayerVector = Form1.GIS.Get(TargetLayerName)
        ' Either layer missing ends the method before anything is read.
        If IsNothing(GridLayer) Or IsNothing(TargetLayer) Then Exit Sub
        GridInfo = New GridInfo(GridLayer.Path)
        Mypoint = New TGIS_Point

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(TargetLayer, BIsSelected:=False)
        Dim Grid()() As Single

        If GridLayer.GetType.Name = "TGIS_LayerGRD" Then
            Dim count As Integer = 0
            GridInfo.CalcXYExtent()

            ' The grid's NoDataValue is set to 0, and the test MyValue > 0 below drops zero
            ' values, so cells read as 0 never enter the statistics.
            GridLayer.NoDataValue = 0.0F
            ' Fills the jagged array Grid with rows first, Grid(row)(column), covering the layer's
            ' full extent.
            CType(GridLayer, TGIS_LayerPixel).GetGrid(GridLayer.Extent, Grid)

            Try
                aShape = TargetLayer.FindFirst(TargetLayer.Extent, If(OnlySelected, "GIS_SELECTED = true", ""), Nothing, "", CloseTransaction)
                Do While Not aShape Is Nothing
                    ' The statistics are declared inside the loop and reset for every shape.
                    Dim xx, yy, n, SumZ, MinZ, MaxZ, AverageZ, MyValue As Double
                    n = aShape.GetPartSize(0) - 1
                    ' MaxZ starts at 0 and MinZ at 999999, so a shape with no accepted vertex
                    ' still has MinZ 999999, which fails the write check below.
                    MinZ = 999999
                    MaxZ = 0
                    SumZ = 0
                    MyValue = 0
                    Dim anz As Integer = 0
                    For i = 0 To n
                        MyValue = 0
                        Mypoint = aShape.GetPoint(0, i)
                        ' A vertex outside the grid extent keeps MyValue 0 and is skipped by the
                        ' positive-value test.
                        If TGIS_Utils.GisIsPointInsideExtent(Mypoint, GridLayer.Extent) Then
                            ' Column and row counted from the lower-left corner. Worked: XMin
                            ' 1000, YMin 2000, cell size 10 and point (1035, 2012) give xx 3 and
                            ' yy 1.
                            xx = Int(Math.Abs(GridInfo.XMin - Mypoint.X) / GridInfo.CELLSIZE1)
                            yy = Int(Math.Abs(GridInfo.YMin - Mypoint.Y) / GridInfo.CELLSIZE1)
                            ' Grid rows run from the top, so the row counted from the bottom is
                            ' flipped. With BitHeight 50, yy 1 becomes row 48.
                            yy = GridLayer.BitHeight - yy - 1
                            ' A point on the top edge of the extent maps one row past the top (yy
                            ' = -1 after the flip), so it is clamped into row 0. The column is
                            ' clamped in the same way at the right edge.
                            If yy < 0 Then yy = 0
                            If xx > Grid(yy).Length - 1 Then xx = Grid(yy).Length - 1
                            ' Each stored cell value is divided by 100 before use.
                            MyValue = Grid(yy)(xx) / 100
                        End If

                        ' Only positive heights count, so NoData zeros and any negative values are
                        ' excluded from min, max, sum and count.
                        If MyValue > 0 Then
                            MinZ = Math.Round(Math.Min(MinZ, MyValue), 2)
                            MaxZ = Math.Round(Math.Max(MaxZ, MyValue), 2)
                            SumZ = SumZ + MyValue
                            anz = anz + 1
                        End If
                    Next
                    ' When no vertex was accepted, anz is 0 and SumZ / anz is 0/0, which is NaN
                    ' for Doubles. MinZ is still 999999 in that case, so the check below leaves
                    ' the shape unwritten.
                    AverageZ = Math.Round(SumZ / anz, 2)
                    ' A write needs at least one accepted vertex and a minimum below 10000.
                    If MinZ > 0 And MinZ < 10000 Then
                        aShape = aShape.MakeEditable()
                        aShape.SetField(Fieldname, AverageZ)
                        ' Z_STAT holds the rounded minimum, average and maximum joined by
                        ' semicolons, e.g. "10.5;12.25;14". The numbers are turned into text with
                        ' the current culture's decimal separator.
                        aShape.SetField("Z_STAT", MinZ & ";" & AverageZ & ";" & MaxZ)
                    End If

                    ProgressBar1.Value = Int(100 / Shape_Count * count)
                    count = count + 1
                    aShape = TargetLayer.FindNext
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Writes a height taken from the shape's own vertex Z values, using part 0 only. The average,
    ''' minimum and maximum count positive Z values alone. First_Point and Last_Point write the Z of
    ''' the first or last 3D point directly, and Centroid falls back to the average.
    ''' </summary>
    Sub Get_Z_From_PointZ(ByVal TargetLayerName As String, Fieldname As String, ByVal _PointType As PointType)
        Const CloseTransaction As Boolean = True

        Dim TargetLayer As TGIS_LayerVector = Form1.GIS.Get(TargetLayerName)
        Dim MyPoint As New TGIS_Point3D
        Dim aShape As TGIS_Shape

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(TargetLayer, BIsSelected:=False)

        ' Only the name of the layer's direct base class is checked, as in
        ' Init_Layer_Calculations.
        If TargetLayer.GetType.BaseType.Name = "TGIS_LayerVector" Then
            Dim count As Integer = 0
            Try
                ' The search is limited to selected shapes only while Button2 has OnlySelected
                ' set.
                aShape = TargetLayer.FindFirst(TargetLayer.Extent, If(OnlySelected, "GIS_SELECTED = true", ""), Nothing, "", CloseTransaction)
                Do While Not aShape Is Nothing
                    Dim n, SumZ, MinZ, MaxZ, AverageZ, MyValue As Double
                    ' n is the last vertex index of part 0, so the loop runs over part 0 only.
                    n = aShape.GetPartSize(0) - 1
                    MinZ = 999999
                    MaxZ = 0
                    SumZ = 0
                    MyValue = 0
                    Dim anz As Integer = 0
                    For i = 0 To n
                        MyValue = 0
                        MyPoint = aShape.GetPoint3D(0, i)
                        MyValue = MyPoint.Z

                        ' Zero and negative Z values are left out of all three aggregates. A shape
                        ' whose Z values are all 0 therefore keeps MinZ at 999999 and is not
                        ' written.
                        If MyValue > 0 Then
                            MinZ = Math.Round(Math.Min(MinZ, MyValue), 2)
                            MaxZ = Math.Round(Math.Max(MaxZ, MyValue), 2)
                            SumZ = SumZ + MyValue
                            anz = anz + 1
                        End If
                    Next
                    ' As in the grid version, no accepted vertex gives NaN here, and the MinZ
                    ' check that follows then skips the shape.
                    AverageZ = Math.Round(SumZ / anz, 2)
                    If MinZ > 0 And MinZ < 10000 Then
                        aShape = aShape.MakeEditable()
                        ' Even the First_Point and Last_Point cases, which ignore the aggregates,
                        ' are written only when the MinZ check has passed.
                        Select Case _PointType
                            Case PointType.All_Points_Average_Height
                                aShape.SetField(Fieldname, AverageZ)
                            Case PointType.All_Points_Max_Height
                                aShape.SetField(Fieldname, MaxZ)
                            Case PointType.All_Points_Min_Height
                                aShape.SetField(Fieldname, MinZ)
                            Case PointType.First_Point
                                aShape.SetField(Fieldname, aShape.GetFirstPoint3D.Z)
                            Case PointType.Last_Point
                                aShape.SetField(Fieldname, aShape.GetLastPoint3D.Z)
                            Case Else
                                aShape.SetField(Fieldname, AverageZ)
                        End Select
                    End If

                    ProgressBar1.Value = Int(100 / Shape_Count * count)
                    count = count + 1
                    aShape = TargetLayer.FindNext
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sets each vertex Z of part 0 to the terrain height from the project terrain file plus a base
    ''' value, and rebuilds the shape as one 3D part. The base comes from the ComboBox5 choice: a
    ''' field's value, relative heights interpolated between Z1_Rel and Z2_Rel along the line, or 0
    ''' when neither applies. Only layers whose default dimension is XYZ or XYZM are changed.
    ''' </summary>
    Sub Get_Z_From_SuperGrid(ByVal TargetLayerName As String, ByVal _selected As Boolean, Optional ByVal Tolleranz As Double = 0)
        Const CloseTransaction As Boolean = True

        If IsNothing(TargetLayerName) Then Exit Sub

        Dim MyPoint As New TGIS_Point3D
        Dim aShape As TGIS_Shape
        Dim SuperGrid_Opened As Boolean = False
        Dim Get_ZVal_From_Field As Boolean = False
        Dim Get_ZVal_From_Streckenrechnung As Boolean = False
        Dim BaseZ_Fieldname As String = ""
        Dim TargetLayer As TGIS_LayerVector

        ' SuperGrid is replaced by a new instance on every call. If opening the terrain file
        ' fails, the method returns before any shape is touched.
        SuperGrid = New Rechenkern.Super_Grid
        If Not SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1) Then
            SuperGrid_Opened = False
            Exit Sub
        Else
            SuperGrid_Opened = True
            ' Tolleranz, 0 unless the caller passes one, is handed to the terrain grid before any
            ' height is read.
            SuperGrid.Tolleranz = Tolleranz
        End If

        TargetLayer = Form1.GIS.Get(TargetLayerName)

        If TargetLayer.GetType.BaseType.Name <> "TGIS_LayerVector" Then Exit Sub
        ' A ComboBox5 entry that is a field of the layer selects the field-value mode. The exact
        ' text "Z1_Rel->Z2_Rel" selects the interpolation mode instead, which the next lines
        ' switch on in place of the field mode.
        If TargetLayer.FindField(ComboBox5.SelectedItem) > -1 Or CStr(ComboBox5.SelectedItem) = "Z1_Rel->Z2_Rel" Then
            Get_ZVal_From_Field = True
            BaseZ_Fieldname = CStr(ComboBox5.SelectedItem)
            If BaseZ_Fieldname = "Z1_Rel->Z2_Rel" Then
                Get_ZVal_From_Field = False
                Get_ZVal_From_Streckenrechnung = True
            End If
        End If

        MyPoint = New TGIS_Point3D

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(TargetLayer, BIsSelected:=False)

        Dim count As Integer = 0
        Dim Selection As String


        If TargetLayer.DefaultDimension = TGIS_DimensionType.XYZ Or TargetLayer.DefaultDimension = TGIS_DimensionType.XYZM Then
            Try
                Selection = ""
                If _selected Then
                    Selection = "GIS_SELECTED = true"
                End If

                ' With _selected, the search is filtered to selected shapes. Otherwise every shape
                ' in the layer extent is processed.
                aShape = TargetLayer.FindFirst(TargetLayer.Extent, Selection, Nothing, "", CloseTransaction)
                Do While Not aShape Is Nothing 'FOR EACH PLZone
                    Dim n As Integer = aShape.GetPartSize(0) - 1 '-1 bc beginnt mit 0
                    Dim PlPointList As New List(Of TGIS_Point)
                    Dim MyHoeheAufStrecke As Double = 0.0
                    Dim count_i As Integer = 0
                    ' The total shape length is the reference for placing each vertex along the
                    ' line in the interpolation mode.
                    Dim L_gesamt As Double = aShape.Length() 'Gesamtlänge der Sichtlinie
                    Dim punkt1 As Double = 0.0
                    Dim hRel As New List(Of Double)

                    ' The shape is made editable before anything is read, because its geometry is
                    ' rebuilt in place further down.
                    aShape = aShape.MakeEditable

                    Dim AverageZ As Double = 0.0

                    ' Field mode: one value read from the chosen field becomes the base for every
                    ' vertex of this shape.
                    If Get_ZVal_From_Field Then
                        AverageZ = CType(aShape.GetField(BaseZ_Fieldname), Double)
                    End If

                    ' Interpolation mode: hRel receives one relative height per vertex. Each comes
                    ' from Rechenkern.Geometrie.hAufLinie_inAbst, given the distance walked so
                    ' far, the total length and the shape's Z1_Rel and Z2_Rel values.
                    If Get_ZVal_From_Streckenrechnung Then
                        Dim h1 As Double = CType(aShape.GetField(LayerV.LayerListe(TargetLayerName)("Z1_Rel")), Double)
                        Dim h2 As Double = CType(aShape.GetField(LayerV.LayerListe(TargetLayerName)("Z2_Rel")), Double)
                        Dim SumW As Double = 0.0
                        Dim SK As Double

                        SK = 0.0
                        ' The first entry is taken at distance 0, so hRel(0) belongs to the first
                        ' vertex.
                        Rechenkern.Geometrie.hAufLinie_inAbst(SumW, L_gesamt, h1, h2, SK)
                        hRel.Add(SK)

                        ' Each segment adds its length to SumW before the next value is taken.
                        ' Worked: three vertices with segments of 30 and 70 give distances 0, 30
                        ' and 100 along a length of 100, so there are three entries for three
                        ' vertices.
                        For i = 0 To n - 1
                            Dim p1 As TGIS_Point = (TGIS_Utils.GisPoint(aShape.GetPoint(0, i).X, aShape.GetPoint(0, i).Y))
                            Dim p2 As TGIS_Point = (TGIS_Utils.GisPoint(aShape.GetPoint(0, i + 1).X, aShape.GetPoint(0, i + 1).Y))
                            SumW += TGIS_Utils.GisLineLength(p1, p2)

                            SK = 0.0
                            Rechenkern.Geometrie.hAufLinie_inAbst(SumW, L_gesamt, h1, h2, SK)
                            hRel.Add(SK)
                        Next
                    End If


                    For i = 0 To n 'FOR EACH point p
                        PlPointList.Add((TGIS_Utils.GisPoint(aShape.GetPoint(0, i).X, aShape.GetPoint(0, i).Y)))
                    Next

                    Dim ZList As New List(Of Double)
                    For Each point As TGIS_Point In PlPointList
                        ' Every vertex gets the terrain height at its XY plus either its own hRel
                        ' entry or the shape-wide base, rounded to 2 decimals. count_i keeps ZList
                        ' in step with hRel.
                        Dim value1 As Double = SuperGrid.Get_Super_Z(point.X, point.Y)
                        If Get_ZVal_From_Streckenrechnung Then
                            ZList.Add(Math.Round(hRel(count_i) + value1, 2))
                        Else
                            ZList.Add(Math.Round(AverageZ + value1, 2))
                        End If
                        count_i += 1
                    Next

                    ' The old geometry is dropped and one new part is filled from the saved XY
                    ' list with the new Z values. Parts other than part 0 are therefore not
                    ' carried over into the rebuilt shape.
                    aShape.Reset()
                    aShape.AddPart()
                    ' The extent lock is held while the points are added and is released after the
                    ' last point.
                    aShape.Lock(TGIS_Lock.Extent)

                    For i = 0 To PlPointList.Count - 1
                        aShape.AddPoint3D(TGIS_Utils.GisPoint3D(PlPointList(i).X, PlPointList(i).Y, ZList(i)))
                    Next
                    aShape.Unlock()

                    aShape = TargetLayer.FindNext
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <param name="Tolleranz">Tolleranz in der die Höhe zur Suche des 3D vektors variieren darf</param>
    Sub Get_Z_From_SuperGrid2(ByVal TargetLayerName As String, ByVal Feldname As String, ByVal _PointTyp As PointType, ByVal _selected As Boolean, Optional ByVal Tolleranz As Double = 0)
        ' Get_Z_From_SuperGrid2 writes one terrain height from the project terrain file into
        ' Feldname for each shape. The height is taken at the centroid, at the first or last
        ' point, or as the average, minimum or maximum over part 0's vertices. Selection is
        ' checked per shape with IsSelected rather than through the FindFirst filter, so the
        ' progress bar counts every shape in the layer.
        Const CloseTransaction As Boolean = True

        If IsNothing(TargetLayerName) Then Exit Sub

        Dim Mypoint As TGIS_Point
        Dim aShape As TGIS_Shape
        Dim TargetLayer As TGIS_LayerVector
        Dim Selection As String

        Selection = ""
        SuperGrid = New Rechenkern.Super_Grid
        ' Each call opens the terrain file again into a new SuperGrid. If opening fails, nothing
        ' is written.
        If Not SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1) Then
            Exit Sub
        Else
            SuperGrid.Tolleranz = Tolleranz
        End If

        TargetLayer = Form1.GIS.Get(TargetLayerName)

        If TargetLayer.GetType.BaseType.Name <> "TGIS_LayerVector" Then Exit Sub
        Mypoint = New TGIS_Point

        ProgressBar1.Value = 0
        Dim Shape_Count As Integer = Funktionen.Count_Shapes(TargetLayer, BIsSelected:=False)
        Dim MyValue As Double
        Dim count As Integer = 0
        Try
            aShape = TargetLayer.FindFirst(TargetLayer.Extent, "", Nothing, "", CloseTransaction)
            Do While Not aShape Is Nothing 'FOR EACH PLZone
                ' With _selected False every shape passes. With True, only shapes whose IsSelected
                ' is True are edited, and the rest are still counted for progress.
                If _selected = False Or (_selected = True And aShape.IsSelected = True) Then
                    Dim n As Integer = aShape.GetPartSize(0) - 1 '-1 bc beginnt mit 0
                    Dim MinZ, SumZ, MaxZ, L_gesamt, Z1, Z2, Z As Double
                    MinZ = 999999
                    SumZ = 0
                    L_gesamt = 0
                    MyValue = 0
                    Dim anz_huge_values As Integer = 0

                    aShape = aShape.MakeEditable
                    ' Unlike the grid and PointZ routines, every terrain value is used as
                    ' returned, without any positive or range filter.
                    Select Case _PointTyp
                        Case PointType.Centroid
                            Mypoint = aShape.Centroid
                            MyValue = SuperGrid.Get_Super_Z(Mypoint.X, Mypoint.Y)
                            aShape.SetField(Feldname, MyValue)
                        Case PointType.First_Point
                            Mypoint = aShape.GetFirstPoint()
                            MyValue = SuperGrid.Get_Super_Z(Mypoint.X, Mypoint.Y)
                            aShape.SetField(Feldname, MyValue)
                        Case PointType.Last_Point
                            Mypoint = aShape.GetLastPoint()
                            MyValue = SuperGrid.Get_Super_Z(Mypoint.X, Mypoint.Y)
                            aShape.SetField(Feldname, MyValue)

                        ' All three aggregate modes sample every vertex of part 0 once and then
                        ' keep the figure the mode asks for.
                        Case PointType.All_Points_Average_Height, PointType.All_Points_Min_Height, PointType.All_Points_Max_Height
                            MinZ = 999999
                            MaxZ = -999999
                            SumZ = 0
                            For i = 0 To n
                                Mypoint = aShape.GetPoint(0, i)
                                MyValue = SuperGrid.Get_Super_Z(Mypoint.X, Mypoint.Y)
                                MinZ = Math.Min(MinZ, MyValue)
                                MaxZ = Math.Max(MaxZ, MyValue)
                                SumZ += MyValue
                            Next
                            Select Case _PointTyp
                                Case PointType.All_Points_Average_Height
                                    ' The average divides by n + 1, the number of vertices.
                                    ' Worked: terrain heights 10, 12 and 14 give SumZ 36, and 36 /
                                    ' 3 = 12. The same heights give a minimum of 10 and a maximum
                                    ' of 14.
                                    SumZ /= (n + 1)
                                    aShape.SetField(Feldname, SumZ)
                                Case PointType.All_Points_Max_Height
                                    aShape.SetField(Feldname, MaxZ)
                                Case PointType.All_Points_Min_Height
                                    aShape.SetField(Feldname, MinZ)
                            End Select
                    End Select
                End If

                ProgressBar1.Value = Int(100 / Shape_Count * count)
                count = count + 1

                aShape = TargetLayer.FindNext
            Loop
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Routes the height request chosen in ComboBox2 and ComboBox3 to the matching routine for
    ''' LayerName, after asking whether only selected shapes are to be used. The target field is the
    ''' ComboBox4 selection.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The item is the stored PointType value. An empty ComboBox3 casts Nothing to 0, which is
        ' Centroid.
        Dim _PointType As PointType = CType(ComboBox3.SelectedItem, Integer)
        ' Index 1 is "Get from PointZ" because of the order in which Init_Layer_Calculations
        ' filled ComboBox2. Every other index uses the terrain file or a grid layer.
        If ComboBox2.SelectedIndex <> 1 Then 'From Grid File
            Dim BIsSelected As Boolean
            If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                BIsSelected = True
            Else
                BIsSelected = False
            End If

            ' The terrain-file routine takes the selection as an argument, while the grid and
            ' PointZ routines read it from OnlySelected.
            If ComboBox2.SelectedItem = "MAPANDGIS_TERRAIN" Then
                Get_Z_From_SuperGrid2(LayerName, CStr(ComboBox4.SelectedItem), _PointType, BIsSelected)
            Else
                ' OnlySelected is set just for the call, and the Finally block clears it even if
                ' the call throws. Other callers of these routines therefore see False.
                OnlySelected = BIsSelected
                Try
                    ' The average is routed to the three-argument overload, which reads the whole
                    ' grid and also fills Z_STAT. The other modes go to the Locate-based overload.
                    If _PointType = PointType.All_Points_Average_Height Then
                        Get_Z_From_Grid_Layer(CStr(ComboBox2.SelectedItem), LayerName, CStr(ComboBox4.SelectedItem))
                    Else
                        Get_Z_From_Grid_Layer(CStr(ComboBox2.SelectedItem), LayerName, CStr(ComboBox4.SelectedItem), _PointType)
                    End If
                Finally
                    OnlySelected = False
                End Try
            End If
        Else

            Dim BIsSelected As Boolean
            If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                BIsSelected = True
            Else
                BIsSelected = False
            End If
            OnlySelected = BIsSelected
            Try
                Get_Z_From_PointZ(LayerName, CStr(ComboBox4.SelectedItem), _PointType)
            Finally
                OnlySelected = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reports Count, Sum, Average, Standard deviation, Min, Max, the number of zeros and the
    ''' number of non-numeric values of the ResultField column, for all shapes or only the selected
    ''' ones.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Count As Integer = 0
        Dim uncnt As Integer = 0
        Dim FieldName As String
        FieldName = CStr(ResultField.SelectedItem)
        Dim d As Double
        Dim ZeroCount As Integer = 0
        Dim sum As Double = 0
        Dim sum2 As Double = 0
        Dim Min, Max, stab As Double
        Const CloseTransaction As Boolean = True

        Dim un As Object
        Dim Layer_Obj As TGIS_LayerVector
        Dim aShape As TGIS_Shape
        Dim BIsSelected As Boolean

        uncnt = 0
        ' Min and Max start at the opposite extremes, so the first numeric value replaces both.
        Min = Double.MaxValue
        Max = Double.MinValue

        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If

        Layer_Obj = Form1.GIS.Get(LayerName)
        If IsNothing(Layer_Obj) Then Exit Sub

        TextBox1.Text = ""
        If BIsSelected Then
            ' The selected case filters the search with "GIS_SELECTED=True" over the projected
            ' extent. The other branch searches the same extent without a filter.
            aShape = Layer_Obj.FindFirst(Layer_Obj.ProjectedExtent, "GIS_SELECTED=True", Nothing, "", CloseTransaction)
            Do While Not aShape Is Nothing
                un = aShape.GetField(FieldName)

                ' Only values that IsNumeric accepts enter the statistics, and text that parses as
                ' a number counts. Empty or Nothing values, and any other text, add to the No
                ' value count.
                If IsNumeric(un) Then
                    Count += 1
                    d = Convert.ToDouble(un)
                    If d = 0 Then
                        ZeroCount = ZeroCount + 1
                    End If
                    sum += d
                    sum2 += d ^ 2
                    Min = Math.Min(Min, d)
                    Max = Math.Max(Max, d)
                Else
                    uncnt += 1
                End If
                aShape = Layer_Obj.FindNext
            Loop
        Else
            aShape = Layer_Obj.FindFirst(Layer_Obj.ProjectedExtent, "", Nothing, "", CloseTransaction)
            Do While Not aShape Is Nothing
                un = aShape.GetField(FieldName)

                If IsNumeric(un) Then
                    Count += 1
                    d = Convert.ToDouble(un)
                    If d = 0 Then
                        ZeroCount = ZeroCount + 1
                    End If
                    sum += d
                    sum2 += d ^ 2
                    Min = Math.Min(Min, d)
                    Max = Math.Max(Max, d)
                Else
                    uncnt += 1
                End If
                aShape = Layer_Obj.FindNext
            Loop
        End If
        ' Population standard deviation from the sum and the sum of squares: sqrt(sum2/Count -
        ' (sum/Count)^2). Worked: values 2 and 4 give sum 6 and sum2 20, so 20/2 - 3^2 = 1 and the
        ' result is 1.
        stab = Math.Sqrt(sum2 / Count - (sum / Count) ^ 2)
        ' Count is a whole number, so rounding it only changes its type for the text.
        TextBox1.Text += "Count: " & Math.Round(CDec(Count), 2) & vbNewLine
        TextBox1.Text += "Sum: " & Math.Round(sum, 2) & vbNewLine
        TextBox1.Text += "Avarage: " & Math.Round(sum / Count, 2) & vbNewLine
        TextBox1.Text += "Standard deviation: " & Math.Round(stab, 2) & vbNewLine
        TextBox1.Text += "Min: " & Math.Round(Min, 2) & vbNewLine
        TextBox1.Text += "Max: " & Math.Round(Max, 2) & vbNewLine
        TextBox1.Text += "Zero count: " & ZeroCount & vbNewLine
        TextBox1.Text += "No value count: " & uncnt & vbNewLine

    End Sub

    ''' <summary>
    ''' Rebuilds the vertex heights of Form1.ALayerName, not of LayerName, from the terrain file,
    ''' with tolerance 0. Get_Z_From_SuperGrid then reads its base-value mode from ComboBox5.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim BIsSelected As Boolean
        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If
        Get_Z_From_SuperGrid(Form1.ALayerName, BIsSelected)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Test_Eval()
    End Sub

    ''' <summary>
    ''' Runs the same per-shape substitution and write loop as Button1, with an Eval3 evaluator in
    ''' VB syntax whose functions are extended by FieldCalcFunctions. Parse returns an opCode, and
    ''' its value is what gets written.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Const CloseTransaction As Boolean = True
        Const UseSelection As Boolean = True

        Dim MyString As String
        Dim Shape_Count As Integer
        Dim Evaluator As Eval3.Evaluator
        Dim Count As Integer
        Dim Layer_Obj As TGIS_LayerVector
        Dim Result As Eval3.opCode
        Dim StringWert As String = ""

        ' One evaluator is built per click and reused for every shape.
        Evaluator = New Eval3.Evaluator(Eval3.eParserSyntax.Vb, False)
        Evaluator.AddEnvironmentFunctions(New FieldCalcFunctions())

        Dim BIsSelected As Boolean
        Dim aShape As TGIS_Shape
        Dim HasSpektID As Boolean
        Dim SpektID As String

        Dim FieldName_Dict As New Dictionary(Of String, Field_Tatuk_Field)

        RichTextBox2.Text = ""

        Layer_Obj = Form1.GIS.Get(LayerName)
        If IsNothing(Layer_Obj) Then Exit Sub

        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If

        ProgressBar1.Value = 0
        Shape_Count = Funktionen.Count_Shapes(Layer_Obj, BIsSelected)

        For Each Entry As String In ComboBox1.AutoCompleteCustomSource
            If RichTextBox1.Find(Entry) >= 0 Then
                If Not FieldName_Dict.ContainsKey(Entry) Then
                    FieldName_Dict.Add(Entry, New Field_Tatuk_Field(Entry))
                End If
            End If
        Next Entry

        HasSpektID = False
        SpektID = ""
        If LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung.ContainsKey("SPECT_ID") Then
            HasSpektID = True
            SpektID = LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung("SPECT_ID").Feldname
        End If

        Count = 0
        aShape = Layer_Obj.FindFirst(Layer_Obj.Extent, "", Nothing, "", CloseTransaction)
        If Not BIsSelected Then
            Do While Not aShape Is Nothing
                MyString = RichTextBox1.Text
                For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                    Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                    If Not IsNothing(Dummy_Object) Then
                        MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                    End If
                Next
                If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)

                Try
                    ' Parse and the read of Result.value both run inside the Try, so a parse or
                    ' evaluation error is logged for that shape and the loop continues.
                    Result = Evaluator.Parse(MyString)
                    aShape = aShape.MakeEditable()
                    aShape.SetField(ResultField.SelectedItem, Result.value)
                Catch ex As Exception
                    RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                End Try
                ProgressBar1.Value = Int(100 / Shape_Count * Count)
                Count = Count + 1
                aShape = Layer_Obj.FindNext
            Loop

        ElseIf BIsSelected = UseSelection Then
            Dim Liste As New List(Of Integer)
            Dim AnzahlShapes As Integer
            Liste = Funktionen.Selected_Shapes(Layer_Obj)
            If Not IsNothing(Liste) Then
                AnzahlShapes = Liste.Count
                For i = 0 To Liste.Count - 1
                    aShape = Layer_Obj.GetShape(Liste(i))
                    MyString = RichTextBox1.Text
                    For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                        Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                        If Not IsNothing(Dummy_Object) Then
                            MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                        End If
                    Next
                    If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)
                    Try
                        Result = Evaluator.Parse(MyString)
                        aShape = aShape.MakeEditable()
                        aShape.SetField(ResultField.SelectedItem, Result.value)
                    Catch ex As Exception
                        RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                    End Try
                    ProgressBar1.Value = Int(100 / Shape_Count * Count)
                    Count = Count + 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same per-shape substitution and write loop with mXparser. In the all-shapes loop
    ''' each shape gets a new Expression; in the selected loop one Expression is reused through
    ''' setExpressionString.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Eval2.Click
        Const CloseTransaction As Boolean = True
        Const UseSelection As Boolean = True

        Dim MyString As String
        Dim Shape_Count As Integer
        Dim Expression As org.mariuszgromada.math.mxparser.Expression
        Dim Count As Integer
        Dim Layer_Obj As TGIS_LayerVector
        Dim Result As Double
        Dim StringWert As String = ""

        Expression = New org.mariuszgromada.math.mxparser.Expression()

        Dim BIsSelected As Boolean
        Dim aShape As TGIS_Shape
        Dim HasSpektID As Boolean
        Dim SpektID As String

        Dim FieldName_Dict As New Dictionary(Of String, Field_Tatuk_Field)

        RichTextBox2.Text = ""

        Layer_Obj = Form1.GIS.Get(LayerName)
        If IsNothing(Layer_Obj) Then Exit Sub

        If MsgBox("Use only selected Shapes?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            BIsSelected = True
        Else
            BIsSelected = False
        End If

        ProgressBar1.Value = 0
        Shape_Count = Funktionen.Count_Shapes(Layer_Obj, BIsSelected)

        For Each Entry As String In ComboBox1.AutoCompleteCustomSource
            If RichTextBox1.Find(Entry) >= 0 Then
                If Not FieldName_Dict.ContainsKey(Entry) Then
                    FieldName_Dict.Add(Entry, New Field_Tatuk_Field(Entry))
                End If
            End If
        Next Entry

        HasSpektID = False
        SpektID = ""
        If LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung.ContainsKey("SPECT_ID") Then
            HasSpektID = True
            SpektID = LayerV.LayerListe(Layer_Obj.Name).FeldZuordnung("SPECT_ID").Feldname
        End If

        Count = 0
        aShape = Layer_Obj.FindFirst(Layer_Obj.Extent, "", Nothing, "", CloseTransaction)
        If Not BIsSelected Then
            Do While Not aShape Is Nothing
                MyString = RichTextBox1.Text
                For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                    Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                    If Not IsNothing(Dummy_Object) Then
                        MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                    End If
                Next
                If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)

                Try
                    Expression = New org.mariuszgromada.math.mxparser.Expression(MyString)
                    ' calculate returns a Double, and mXparser gives NaN for text it cannot
                    ' evaluate rather than throwing. Such shapes then get NaN written, and no line
                    ' is added to RichTextBox2.
                    Result = Expression.calculate()
                    aShape = aShape.MakeEditable()
                    aShape.SetField(ResultField.SelectedItem, Result)
                Catch ex As Exception
                    RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                End Try
                ProgressBar1.Value = Int(100 / Shape_Count * Count)
                Count = Count + 1
                aShape = Layer_Obj.FindNext
            Loop

        ElseIf BIsSelected = UseSelection Then
            Dim Liste As New List(Of Integer)
            Dim AnzahlShapes As Integer
            Liste = Funktionen.Selected_Shapes(Layer_Obj)
            If Not IsNothing(Liste) Then
                AnzahlShapes = Liste.Count
                For i = 0 To Liste.Count - 1
                    aShape = Layer_Obj.GetShape(Liste(i))
                    MyString = RichTextBox1.Text
                    For Each kvpair As KeyValuePair(Of String, Field_Tatuk_Field) In FieldName_Dict
                        Dim Dummy_Object As Object = CType(aShape.GetField(kvpair.Value.TField), String)
                        If Not IsNothing(Dummy_Object) Then
                            MyString = MyString.Replace(kvpair.Value.Field, CType(aShape.GetField(kvpair.Value.TField), String))
                        End If
                    Next
                    If HasSpektID Then MyString = SpektrumEinsetzen(MyString, aShape, SpektID)
                    Try
                        Expression.setExpressionString(MyString)
                        Result = Expression.calculate()
                        aShape = aShape.MakeEditable()
                        aShape.SetField(ResultField.SelectedItem, Result)
                    Catch ex As Exception
                        RichTextBox2.AppendText(aShape.Uid & ": " & ex.Message & vbNewLine)
                    End Try
                    ProgressBar1.Value = Int(100 / Shape_Count * Count)
                    Count = Count + 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the emission of the shape's spectrum in place of [SPECT_ID_VAL]; the formula stays as it
    ''' is when the spectrum is not found.
    ''' </summary>
    Private Function SpektrumEinsetzen(ByVal MyString As String, ByVal aShape As TGIS_Shape, ByVal SpektID As String) As String
        ' The shape's value in the mapped SPECT_ID field, read as a String, is the id passed to
        ' Spek_dB.FindSpektrumByID.
        Dim DummySpekt As SpekternClass.Spektrum = Spek_dB.FindSpektrumByID(CType(aShape.GetField(SpektID), String))
        If IsNothing(DummySpekt) Then Return MyString
        ' Every occurrence of [SPECT_ID_VAL] is replaced by the spectrum's Emission converted to
        ' text.
        Return MyString.Replace("[SPECT_ID_VAL]", DummySpekt.Emission)
    End Function

End Class
