Imports System.Xml.XPath

Partial Public Class RKern


    ''' <summary>
    ''' Reads every source element under each node of _xiter into a source object and hands it to
    ''' the matching Set*Object call. offX and offY go to Koord_to_Array for every source type.
    ''' _modul is optional and is used only for rotation about its centre.
    ''' </summary>
    Friend Sub Load_Calc_XML_Source_Objects(
                                   ByVal _xiter As XPathNodeIterator,
                                   ByVal offX As Double,
                                   ByVal offY As Double,
                                   Optional ByVal _modul As Modul_Berechnung = Nothing)


        ' koordinaten holds the text of the last "k" child. It is parsed only after all children
        ' of the object have been read.
        Dim koordinaten As String = ""
        ' These height locals are shared by every source type in the loop. Each case resets the
        ' pair or pairs it hands on before reading children, so the heights given to a Set*Object
        ' call come from the current element alone, with 0 for any missing Z tag. For example, a
        ' line with only Z1_Abs 3 is passed 3, 0, 0, 0 even if the line before it had Z2_Abs 8.
        Dim _ZAbs As Double, _ZRel As Double
        Dim _Z2Abs As Double, _Z2Rel As Double

        ' Each MoveNext steps to the next node selected by the caller's query. That node is only a
        ' container, and its children are the sources. When MoveNext returns False the method
        ' ends, so an iterator with no nodes loads nothing and calls no Set*Object method. Nothing
        ' here catches exceptions, so sources read before one fails have already been passed to
        ' their setters.
        While _xiter.MoveNext

            ' The clone lets the moves below leave the iterator's own Current untouched. The
            ' iterator advances only through MoveNext.
            Dim _xClone As XPathNavigator = _xiter.Current.Clone
            ' The children of each iterated node are the source elements. Element names matched by
            ' none of the cases are skipped.
            _xClone.MoveToFirstChild()

            ' One pass of this loop handles one sibling under the container. Each matched case
            ' climbs back with MoveToParent when its child loop ends, so the navigator rests on
            ' the source element again. The MoveToNext at the bottom then reaches the next source,
            ' not a child of the one just read.
            Do
                ' Case Is = compares the whole name for equality. XPathNavigator.Name is the
                ' qualified name, so a prefixed element such as "a:PointS" matches no case and its
                ' children are never read.
                Select Case _xClone.Name
                    Case Is = "PointS"
                        ' A new PointO is made for every PointS element, so a field whose tag is
                        ' absent keeps the type's default instead of a value left over from an
                        ' earlier point.
                        Dim point As New PointO
                        ' Heights are reset for each object, so a source without Z1_Abs or Z1_Rel
                        ' gets 0 rather than the previous source's value.
                        _ZAbs = 0
                        _ZRel = 0
                        ' This descends into the source's children. The Do loop body runs once
                        ' before MoveToNext is first checked.
                        _xClone.MoveToFirstChild()
                        ' The child loop assigns in document order, so when a tag appears twice in
                        ' one source the later value wins. Otherwise the order of the tags does
                        ' not matter, because values are only stored here and the coordinate
                        ' parsing and rotation wait until the loop ends.
                        Do
                            Select Case _xClone.Name
                                Case Is = "Lw_D"
                                    ' Val returns 0 for empty or non-numeric text and stops at the
                                    ' first character it can't read, so "12.5dB" gives 12.5. It
                                    ' always reads '.' as the decimal point, whatever the culture.
                                    point.LwDay = Val(_xClone.Value)
                                Case Is = "Lw_E"
                                    point.LwEvening = Val(_xClone.Value)
                                Case Is = "Lw_N"
                                    point.LwNight = Val(_xClone.Value)

                                Case Is = "USE_TE"
                                    ' CBool accepts "True" or "False" and numeric text, where any
                                    ' non-zero number gives True. Any other text throws
                                    ' InvalidCastException, as CInt does for EMI_TYPE and shpUID.
                                    point.USE_TE = CBool(_xClone.Value)
                                ' TE_D, TE_E and TE_N are read whatever USE_TE says. The flag and
                                ' the three values are stored side by side without being checked
                                ' against each other, so it makes no difference whether a TE tag
                                ' comes before or after USE_TE.
                                Case Is = "TE_D"
                                    point.TE_D = Val(_xClone.Value)
                                Case Is = "TE_E"
                                    point.TE_E = Val(_xClone.Value)
                                Case Is = "TE_N"
                                    point.TE_N = Val(_xClone.Value)

                                Case Is = "EMI_TYPE"
                                    ' CInt works here on the raw text with no Val in front. An
                                    ' exception from it is not caught in this method, so it ends
                                    ' the whole load. Every source read before it has already been
                                    ' handed to its setter, and later sources are never read.
                                    point.EMITYPE = CInt(_xClone.Value)
                                Case Is = "USE_POINT_Z"
                                    ' Only the exact text "1" switches this on; "true", "True" or
                                    ' "-1" count as False.
                                    If _xClone.Value = "1" Then
                                        point.USE_POINT_Z = True
                                    Else
                                        point.USE_POINT_Z = False
                                    End If

                                Case Is = "KO_W"
                                    point.KO_W = Val(_xClone.Value)
                                Case Is = "K_T"
                                    point.KT = Val(_xClone.Value)
                                Case Is = "K_I"
                                    point.KI = Val(_xClone.Value)
                                Case Is = "SR"
                                    ' Val stops at the first character it can't read, so a comma
                                    ' decimal such as "0,5" gives 0, not 0.5. The same holds for
                                    ' every Val-read tag in this method. Only the rail Lw_D_* and
                                    ' Lw_N_* lists go through CDbl instead.
                                    point.SR = Val(_xClone.Value)
                                Case Is = "S_63Hz_8kHz"
                                    ' For example, "1;2;3" splits into three strings, which
                                    ' StringArrayToDblArray converts in order. They land in
                                    ' OktavReferenz(1) to OktavReferenz(3), and slots 4 to 8 stay
                                    ' 0 from the ReDim below.
                                    Dim sx As String = (_xClone.Value)
                                    ' Values are split on ';' only. An empty entry, for example
                                    ' from a trailing ';', is passed to StringArrayToDblArray like
                                    ' any other entry and still takes a slot.
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As Double = Array.ConvertAll(Of String, Double)(sx.Split(delimiterChars), _
                                                                                       AddressOf StringArrayToDblArray)
                                    ' ReDim without Preserve discards a spectrum set by an earlier
                                    ' S_63Hz_8kHz tag in the same element and starts again from
                                    ' nine zeros. A repeated tag therefore replaces the old values
                                    ' instead of merging with them.
                                    ReDim point.OktavReferenz(8)
                                    ' ReDim (8) gives slots 0 to 8, and copying starts at 1, so
                                    ' eight values fill slots 1 to 8 and slot 0 stays 0. Fewer
                                    ' than eight values leave the upper slots at 0. More than
                                    ' eight make CopyTo throw ArgumentException, and eight values
                                    ' with a trailing ';' also count as nine.
                                    s1.CopyTo(point.OktavReferenz, 1)
                                Case Is = "D_30-360"
                                    ' Directivity is sized only in this case. A point with no
                                    ' D_30-360 tag keeps whatever array PointO starts with, and a
                                    ' repeated tag replaces the previous values rather than adding
                                    ' to them.
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As Double = Array.ConvertAll(Of String, Double)(sx.Split(delimiterChars), _
                                                                                       AddressOf StringArrayToDblArray)
                                    ReDim point.Directivity(11)
                                    ' Directivity has twelve slots, 0 to 11, filled from index 0.
                                    ' More than twelve entries make CopyTo throw; fewer leave the
                                    ' remaining slots at 0.
                                    s1.CopyTo(point.Directivity, 0)
                                Case Is = "OFFSET_AXIS"
                                    ' No other source type in this reader reads OFFSET_AXIS. The
                                    ' value is only stored on the point.
                                    point.OFFSET_AXIS = Val(_xClone.Value)


                                ' Text tags are stored exactly as XPathNavigator.Value returns
                                ' them. An empty element gives an empty string, and a missing tag
                                ' leaves the PointO default.
                                Case Is = "NR_Comment"
                                    point.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    point.Komment = _xClone.Value
                                Case Is = "GROUP"
                                    ' This method does not compare UIDs or groups across sources,
                                    ' so two elements with the same UID are both passed to
                                    ' SetPqObject.
                                    point.Group = _xClone.Value
                                Case Is = "Layer"
                                    point.LayerName = _xClone.Value
                                Case Is = "UID"
                                    point.UID = _xClone.Value
                                Case Is = "shpUID"
                                    point.shpUID = CInt(_xClone.Value)

                                ' The heights go into the shared locals, not onto the point. They
                                ' reach the object only through the SetPqObject call after the
                                ' child loop, so the rotation below does not change them.
                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)

                                Case Is = "SOURCE_TYP"
                                    ' "1" and "2" each set one flag without clearing the other.
                                    ' Any other value clears both.
                                    Select Case _xClone.Value
                                        Case = "1"
                                            point.VorGebaude = True
                                        Case = "2"
                                            point.AufGebaude = True
                                        Case Else
                                            point.VorGebaude = False
                                            point.AufGebaude = False
                                    End Select

                                Case Is = "k"
                                    ' koordinaten is not cleared when a new source starts. An
                                    ' element with no k child is therefore parsed with the
                                    ' coordinate text of the source read before it, even when that
                                    ' source was of a different type.
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    ' Val before CInt turns a missing or non-numeric status into 0
                                    ' instead of an exception. CInt rounds halves to even, so
                                    ' "2.5" gives 2 and "3.5" gives 4.
                                    point.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    ' VALUES_3D is stored as raw text. No case in this method
                                    ' splits or converts it.
                                    point.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        ' This returns from the last child to the source element, so the outer
                        ' MoveToNext steps to the next sibling source.
                        _xClone.MoveToParent()

                        If point.USE_POINT_Z = True Then
                            ' For points, the height argument follows the offsets.
                            Koord_to_Array(koordinaten, point.x1, point.y1, offX, offY, point.z1Abs)
                        Else
                            Koord_to_Array(koordinaten, point.x1, point.y1, offX, offY, point.z1Abs)
                        End If

                        ' Rotation runs after Koord_to_Array has applied the offset, so the module
                        ' centre must be given in the offset coordinates. With no module, or an
                        ' angle of exactly 0, the coordinates stay as read.
                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            ' A point source has one position, so x1 and y1 are single values here
                            ' and one rotation replaces both, while the other source types rotate
                            ' each vertex in a loop. p starts as the input position and ends as
                            ' the rotated result that is written back.
                            p = New Geometrie.Coord(point.x1, point.y1)
                            Dim coordloop As Geometrie.Coord = p
                            pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                            p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                            point.x1 = p.X
                            point.y1 = p.Y
                        End If

                        ' SetPqObject takes the absolute height before the relative one.
                        Call SetPqObject(point, _ZAbs, _ZRel)

                    Case Is = "LineS"
                        ' Lines carry both height pairs, so all four locals are reset here.
                        ' Points, horizontal areas and parking lots reset and pass on only the
                        ' first pair.
                        Dim line As New LineO
                        _ZAbs = 0
                        _ZRel = 0
                        _Z2Abs = 0
                        _Z2Rel = 0
                        _xClone.MoveToFirstChild()
                        Do
                            Select Case _xClone.Name
                                Case Is = "Lw_D"
                                    line.LwDay = Val(_xClone.Value)
                                Case Is = "Lw_E"
                                    line.LwEvening = Val(_xClone.Value)
                                Case Is = "Lw_N"
                                    line.LwNight = Val(_xClone.Value)

                                Case Is = "USE_TE"
                                    line.USE_TE = CBool(_xClone.Value)
                                Case Is = "TE_D"
                                    line.TE_D = Val(_xClone.Value)
                                Case Is = "TE_E"
                                    line.TE_E = Val(_xClone.Value)
                                Case Is = "TE_N"
                                    line.TE_N = Val(_xClone.Value)

                                ' A line reads no SOURCE_TYP, OFFSET_AXIS or D_30-360 tag. Inside
                                ' a LineS element those names fall through the Select like any
                                ' unknown tag.
                                Case Is = "SR"
                                    line.SR = Val(_xClone.Value)

                                Case Is = "EMI_TYPE"
                                    line.EMITYPE = CInt(_xClone.Value)
                                Case Is = "USE_POINT_Z"
                                    If _xClone.Value = "1" Then
                                        line.USE_POINT_Z = True
                                    Else
                                        line.USE_POINT_Z = False
                                    End If

                                Case Is = "KO_W"
                                    line.KO_W = Val(_xClone.Value)
                                Case Is = "K_T"
                                    line.KT = Val(_xClone.Value)
                                Case Is = "K_I"
                                    line.KI = Val(_xClone.Value)
                                Case Is = "S_63Hz_8kHz"
                                    Dim s As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As Double = Array.ConvertAll(Of String, Double)(s.Split(delimiterChars), _
                                                                                       AddressOf StringArrayToDblArray)
                                    ReDim line.OktavReferenz(8)
                                    s1.CopyTo(line.OktavReferenz, 1)

                                Case Is = "NR_Comment"
                                    line.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    line.Komment = _xClone.Value
                                Case Is = "Layer"
                                    line.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    line.Group = _xClone.Value
                                Case Is = "UID"
                                    line.UID = _xClone.Value
                                Case Is = "shpUID"
                                    line.shpUID = CInt(_xClone.Value)

                                ' Z1_* and Z2_* land in separate locals. A line that gives only Z1
                                ' heights therefore passes 0 for both Z2 values to SetLqObject,
                                ' not a copy of its Z1 values.
                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)
                                Case Is = "Z2_Abs"
                                    _Z2Abs = Val(_xClone.Value)
                                Case Is = "Z2_Rel"
                                    _Z2Rel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    line.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    line.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        If line.USE_POINT_Z = True Then
                            ' This overload takes the height array before the offsets. The point
                            ' source call passes its height after them.
                            Koord_to_Array(koordinaten, line.x1, line.y1, line.zAbs, offX, offY)
                        Else
                            ' Without USE_POINT_Z no height array is passed, so this call does not
                            ' fill zAbs.
                            Koord_to_Array(koordinaten, line.x1, line.y1, offX, offY)
                        End If

                        ' The loop bound is x1.Length, and y1 is read with the same index, so the
                        ' two arrays from Koord_to_Array are taken to hold one entry per vertex.
                        ' Only x1 and y1 change here. A height array filled when USE_POINT_Z is
                        ' set is left as read.
                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            ' Each vertex is rotated about the module centre by the same angle,
                            ' and x1 and y1 are overwritten together for the same index.
                            For i As Integer = 0 To line.x1.Length - 1
                                ' x1(i) and y1(i) are both read into p before either is
                                ' overwritten, so the rotated x never feeds into the rotation of
                                ' y.
                                p = New Geometrie.Coord(line.x1(i), line.y1(i))
                                Dim coordloop As Geometrie.Coord = p
                                ' pc is rebuilt on every pass from the same module centre, so
                                ' every vertex of one object turns about the same point by the
                                ' same angle.
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                line.x1(i) = p.X
                                line.y1(i) = p.Y
                            Next
                        End If

                        ' SetLqObject gets both absolute heights first and then both relative
                        ' ones, each pair in Z1, Z2 order. For Z1_Abs 2 and Z2_Abs 5 with no
                        ' relative tags, the call is SetLqObject(line, 2, 5, 0, 0).
                        Call SetLqObject(line, _ZAbs, _Z2Abs, _ZRel, _Z2Rel)

                    ' Vertical areas store a point-wise height in zoAbs, not zAbs.
                    Case Is = "VAreaS"
                        ' VAreaO takes the same Lw, TE, correction, spectrum and text tags as a
                        ' line, plus a SOURCE_TYP flag. It resets all four height locals because
                        ' it passes on both pairs.
                        Dim varea As New VAreaO
                        _ZAbs = 0
                        _ZRel = 0
                        _Z2Abs = 0
                        _Z2Rel = 0
                        _xClone.MoveToFirstChild()
                        Do
                            Select Case _xClone.Name
                                Case Is = "Lw_D"
                                    varea.LwDay = Val(_xClone.Value)
                                Case Is = "Lw_E"
                                    varea.LwEvening = Val(_xClone.Value)
                                Case Is = "Lw_N"
                                    varea.LwNight = Val(_xClone.Value)

                                Case Is = "USE_TE"
                                    varea.USE_TE = CBool(_xClone.Value)
                                Case Is = "TE_D"
                                    varea.TE_D = Val(_xClone.Value)
                                Case Is = "TE_E"
                                    varea.TE_E = Val(_xClone.Value)
                                Case Is = "TE_N"
                                    varea.TE_N = Val(_xClone.Value)

                                Case Is = "SR"
                                    varea.SR = Val(_xClone.Value)

                                Case Is = "EMI_TYPE"
                                    varea.EMITYPE = CInt(_xClone.Value)
                                Case Is = "USE_POINT_Z"
                                    If _xClone.Value = "1" Then
                                        varea.USE_POINT_Z = True
                                    Else
                                        varea.USE_POINT_Z = False
                                    End If

                                Case Is = "SOURCE_TYP"
                                    ' Vertical areas know only "1"; "2" clears the flag like any
                                    ' other value.
                                    Select Case _xClone.Value
                                        Case = "1"
                                            varea.VorGebaude = True
                                        Case Else
                                            varea.VorGebaude = False
                                    End Select

                                Case Is = "KO_W"
                                    varea.KO_W = Val(_xClone.Value)
                                Case Is = "K_T"
                                    varea.KT = Val(_xClone.Value)
                                Case Is = "K_I"
                                    varea.KI = Val(_xClone.Value)
                                Case Is = "S_63Hz_8kHz"
                                    Dim s As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As Double = Array.ConvertAll(Of String, Double)(s.Split(delimiterChars), _
                                                                                       AddressOf StringArrayToDblArray)
                                    ReDim varea.OktavReferenz(8)
                                    s1.CopyTo(varea.OktavReferenz, 1)

                                Case Is = "NR_Comment"
                                    varea.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    varea.Komment = _xClone.Value
                                Case Is = "Layer"
                                    varea.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    varea.Group = _xClone.Value
                                Case Is = "UID"
                                    varea.UID = _xClone.Value
                                Case Is = "shpUID"
                                    varea.shpUID = CInt(_xClone.Value)

                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)
                                Case Is = "Z2_Abs"
                                    _Z2Abs = Val(_xClone.Value)
                                Case Is = "Z2_Rel"
                                    _Z2Rel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    varea.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    varea.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        If varea.USE_POINT_Z = True Then
                            Koord_to_Array(koordinaten, varea.x1, varea.y1, varea.zoAbs, offX, offY)
                        Else
                            Koord_to_Array(koordinaten, varea.x1, varea.y1, offX, offY)
                        End If

                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            ' Only the plan coordinates turn. Heights parsed into zoAbs are not
                            ' touched by the rotation.
                            For i As Integer = 0 To varea.x1.Length - 1
                                p = New Geometrie.Coord(varea.x1(i), varea.y1(i))
                                Dim coordloop As Geometrie.Coord = p
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                varea.x1(i) = p.X
                                varea.y1(i) = p.Y
                            Next
                        End If

                        ' Each setter has its own argument order. SetVAreaObject takes both
                        ' relative heights before both absolute ones, while SetLqObject,
                        ' SetRoadObject and SetRailObject take the absolute heights first. Match
                        ' each call to its own signature rather than aligning it with the others.
                        Call SetVAreaObject(varea, _ZRel, _Z2Rel, _ZAbs, _Z2Abs)

                    Case Is = "AreaS"
                        ' Horizontal areas use HAreaO, the same type the ParkS case builds. Here,
                        ' though, the levels come from the Lw_* tags and the spectrum from
                        ' S_63Hz_8kHz, not from the LME_* tags and fixed values used for parking
                        ' lots.
                        Dim area As New HAreaO
                        _ZAbs = 0
                        _ZRel = 0
                        _xClone.MoveToFirstChild()
                        Do
                            Select Case _xClone.Name
                                Case Is = "Lw_D"
                                    area.LwDay = Val(_xClone.Value)
                                Case Is = "Lw_E"
                                    area.LwEvening = Val(_xClone.Value)
                                Case Is = "Lw_N"
                                    area.LwNight = Val(_xClone.Value)

                                Case Is = "USE_TE"
                                    area.USE_TE = CBool(_xClone.Value)
                                Case Is = "TE_D"
                                    area.TE_D = Val(_xClone.Value)
                                Case Is = "TE_E"
                                    area.TE_E = Val(_xClone.Value)
                                Case Is = "TE_N"
                                    area.TE_N = Val(_xClone.Value)

                                Case Is = "SR"
                                    area.SR = Val(_xClone.Value)

                                Case Is = "EMI_TYPE"
                                    area.EMITYPE = CInt(_xClone.Value)
                                Case Is = "USE_POINT_Z"
                                    If _xClone.Value = "1" Then
                                        area.USE_POINT_Z = True
                                    Else
                                        area.USE_POINT_Z = False
                                    End If

                                Case Is = "KO_W"
                                    area.KO_W = Val(_xClone.Value)
                                Case Is = "K_T"
                                    area.KT = Val(_xClone.Value)
                                Case Is = "K_I"
                                    area.KI = Val(_xClone.Value)
                                Case Is = "S_63Hz_8kHz"
                                    Dim s As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As Double = Array.ConvertAll(Of String, Double)(s.Split(delimiterChars), _
                                                                                       AddressOf StringArrayToDblArray)
                                    ReDim area.OktavReferenz(8)
                                    s1.CopyTo(area.OktavReferenz, 1)

                                Case Is = "NR_Comment"
                                    area.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    area.Komment = _xClone.Value
                                Case Is = "Layer"
                                    area.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    area.Group = _xClone.Value
                                Case Is = "UID"
                                    area.UID = _xClone.Value
                                Case Is = "shpUID"
                                    area.shpUID = CInt(_xClone.Value)

                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)
                                Case Is = "Z2_Abs"
                                    _Z2Abs = Val(_xClone.Value)
                                Case Is = "Z2_Rel"
                                    _Z2Rel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    area.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    area.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        If area.USE_POINT_Z = True Then
                            ' Area point heights go to zAbs, the same field that lines, roads and
                            ' rails fill. Only vertical areas use zoAbs.
                            Koord_to_Array(koordinaten, area.x1, area.y1, area.zAbs, offX, offY)
                        Else
                            Koord_to_Array(koordinaten, area.x1, area.y1, offX, offY)
                        End If

                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            For i As Integer = 0 To area.x1.Length - 1
                                p = New Geometrie.Coord(area.x1(i), area.y1(i))
                                Dim coordloop As Geometrie.Coord = p
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                area.x1(i) = p.X
                                area.y1(i) = p.Y
                            Next
                        End If

                        ' SetHAreaObject takes the relative height before the absolute one, the
                        ' reverse of SetPqObject.
                        Call SetHAreaObject(area, _ZRel, _ZAbs)

                    ' Roads use RoadK and their own tag set. SCS, LME_* and DREFL take the place
                    ' of the Lw_*, TE, EMI_TYPE, correction and spectrum tags, so those names are
                    ' ignored inside a RoadS element.
                    Case Is = "RoadS"
                        Dim strk As New RoadK
                        _ZAbs = 0
                        _ZRel = 0
                        _Z2Abs = 0
                        _Z2Rel = 0
                        _xClone.MoveToFirstChild()
                        Do
                            Select Case _xClone.Name
                                Case Is = "SCS"
                                    ' SCS is read through Val and stored as StrBreite, so "7.5"
                                    ' gives 7.5 and an empty tag gives 0.
                                    strk.StrBreite = Val(_xClone.Value)
                                Case Is = "LME_D"
                                    ' Road levels go to LmEDay, LmEEvening and LmENight, not to
                                    ' the Lw fields that point, line and area sources fill.
                                    strk.LmEDay = Val(_xClone.Value)
                                Case Is = "LME_E"
                                    strk.LmEEvening = Val(_xClone.Value)
                                Case Is = "LME_N"
                                    strk.LmENight = Val(_xClone.Value)

                                Case Is = "SR"
                                    strk.SR = Val(_xClone.Value)
                                Case Is = "DREFL"
                                    strk.DREFL = Val(_xClone.Value)

                                Case Is = "USE_POINT_Z"
                                    If _xClone.Value = "1" Then
                                        strk.USE_POINT_Z = True
                                    Else
                                        strk.USE_POINT_Z = False
                                    End If

                                Case Is = "NR_Comment"
                                    strk.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    strk.Komment = _xClone.Value
                                Case Is = "Layer"
                                    strk.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    strk.Group = _xClone.Value
                                Case Is = "UID"
                                    strk.UID = _xClone.Value
                                Case Is = "shpUID"
                                    strk.shpUID = CInt(_xClone.Value)

                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)
                                Case Is = "Z2_Abs"
                                    _Z2Abs = Val(_xClone.Value)
                                Case Is = "Z2_Rel"
                                    _Z2Rel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    strk.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    strk.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        If strk.USE_POINT_Z = True Then
                            ' Road geometry goes into x1M and y1M rather than x1 and y1, and the
                            ' rotation below works on those same arrays.
                            Koord_to_Array(koordinaten, strk.x1M, strk.y1M, strk.zAbs, offX, offY)
                        Else
                            Koord_to_Array(koordinaten, strk.x1M, strk.y1M, offX, offY)
                        End If

                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            For i As Integer = 0 To strk.x1M.Length - 1
                                p = New Geometrie.Coord(strk.x1M(i), strk.y1M(i))
                                Dim coordloop As Geometrie.Coord = p
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                strk.x1M(i) = p.X
                                strk.y1M(i) = p.Y
                            Next
                        End If

                        ' The road heights follow the SetLqObject order: Z1_Abs, Z2_Abs, Z1_Rel,
                        ' Z2_Rel.
                        Call SetRoadObject(strk, _ZAbs, _Z2Abs, _ZRel, _Z2Rel)


                    ' Both element names are read into the same RailO with the same tags.
                    Case Is = "RailS", "Rail_Schall_03_12"
                        ' One RailO type serves both element names, and nothing stored on the
                        ' object records which of the two names it came from.
                        Dim rail As New RailO
                        _ZAbs = 0
                        _ZRel = 0
                        _Z2Abs = 0
                        _Z2Rel = 0
                        ' The arrays are sized before the child loop so the Lw_D_* and Lw_N_*
                        ' cases can write into them. The first index, 0 to 2, is the row for the
                        ' _0, _4 and _5 tags. The second index, 1 to 8, takes the eight octave
                        ' values, and index 0 stays 0.
                        ReDim rail.LwOktDay(2, 8)
                        ReDim rail.LwOktNight(2, 8)
                        ReDim rail.LpAeq(8)

                        _xClone.MoveToFirstChild()
                        Do
                            Select Case _xClone.Name
                                ' LME_* and LMEAe_* are two separate sets of levels kept side by
                                ' side. Neither is derived from the other here, so a missing LMEAe
                                ' tag leaves that field at its RailO default.
                                Case Is = "LME_D"
                                    rail.LmEDay = Val(_xClone.Value)
                                Case Is = "LME_E"
                                    rail.LmEEvening = Val(_xClone.Value)
                                Case Is = "LME_N"
                                    rail.LmENight = Val(_xClone.Value)

                                Case Is = "LMEAe_D"
                                    rail.LmEDayAe = Val(_xClone.Value)
                                Case Is = "LMEAe_E"
                                    rail.LmEEveningAe = Val(_xClone.Value)
                                Case Is = "LMEAe_N"
                                    rail.LmENightAe = Val(_xClone.Value)

                                ' BONUS is read with Val, so an empty tag gives 0 and "1.5" gives
                                ' 1.5.
                                Case Is = "BONUS"
                                    rail.Bonus = Val(_xClone.Value)


                                Case Is = "Lw_D_0"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    ' Only a list of exactly eight entries is taken. Any other
                                    ' count, including eight values with a trailing ';' (nine
                                    ' entries), leaves the row at 0 without an error. Unlike Val,
                                    ' CDbl follows the current culture's decimal separator and
                                    ' throws InvalidCastException on text it can't convert.
                                    If s1.Length = 8 Then
                                        ' For "1;2;3;4;5;6;7;8" the loop writes 1 to LwOktDay(0,
                                        ' 1) through 8 to LwOktDay(0, 8). A second Lw_D_0 tag
                                        ' overwrites the same row, because the arrays were sized
                                        ' once before the child loop and are not cleared for each
                                        ' tag.
                                        For i As Integer = 0 To 7
                                            rail.LwOktDay(0, i + 1) = CDbl(s1(i))
                                        Next
                                    End If
                                Case Is = "Lw_D_4"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    If s1.Length = 8 Then
                                        For i As Integer = 0 To 7
                                            rail.LwOktDay(1, i + 1) = CDbl(s1(i))
                                        Next
                                    End If
                                Case Is = "Lw_D_5"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    If s1.Length = 8 Then
                                        For i As Integer = 0 To 7
                                            rail.LwOktDay(2, i + 1) = CDbl(s1(i))
                                        Next
                                    End If

                                ' Night rows mirror the day rows: Lw_N_0, Lw_N_4 and Lw_N_5 fill
                                ' rows 0, 1 and 2 of LwOktNight under the same eight-entry rule. A
                                ' row whose tag is absent stays all zeros.
                                Case Is = "Lw_N_0"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    If s1.Length = 8 Then
                                        For i As Integer = 0 To 7
                                            rail.LwOktNight(0, i + 1) = CDbl(s1(i))
                                        Next
                                    End If
                                Case Is = "Lw_N_4"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    If s1.Length = 8 Then
                                        For i As Integer = 0 To 7
                                            rail.LwOktNight(1, i + 1) = CDbl(s1(i))
                                        Next
                                    End If
                                Case Is = "Lw_N_5"
                                    Dim sx As String = (_xClone.Value)
                                    Dim delimiterChars As Char() = {";"c}
                                    Dim s1() As String = sx.Split(delimiterChars)
                                    If s1.Length = 8 Then
                                        For i As Integer = 0 To 7
                                            rail.LwOktNight(2, i + 1) = CDbl(s1(i))
                                        Next
                                    End If

                                Case Is = "SR"
                                    rail.SR = Val(_xClone.Value)

                                Case Is = "USE_POINT_Z"
                                    If _xClone.Value = "1" Then
                                        rail.USE_POINT_Z = True
                                    Else
                                        rail.USE_POINT_Z = False
                                    End If

                                Case Is = "NR_Comment"
                                    rail.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    rail.Komment = _xClone.Value
                                Case Is = "Layer"
                                    rail.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    rail.Group = _xClone.Value
                                Case Is = "UID"
                                    rail.UID = _xClone.Value
                                Case Is = "shpUID"
                                    rail.shpUID = CInt(_xClone.Value)

                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)
                                Case Is = "Z2_Abs"
                                    _Z2Abs = Val(_xClone.Value)
                                Case Is = "Z2_Rel"
                                    _Z2Rel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    rail.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    rail.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        If rail.USE_POINT_Z = True Then
                            Koord_to_Array(koordinaten, rail.x1, rail.y1, rail.zAbs, offX, offY)
                        Else
                            Koord_to_Array(koordinaten, rail.x1, rail.y1, offX, offY)
                        End If

                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            For i As Integer = 0 To rail.x1.Length - 1
                                p = New Geometrie.Coord(rail.x1(i), rail.y1(i))
                                Dim coordloop As Geometrie.Coord = p
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                rail.x1(i) = p.X
                                rail.y1(i) = p.Y
                            Next
                        End If

                        ' SetRailObject takes the heights in the same order as SetRoadObject, so a
                        ' rail with only Z1_Rel 1.5 is passed as (rail, 0, 0, 1.5, 0).
                        Call SetRailObject(rail, _ZAbs, _Z2Abs, _ZRel, _Z2Rel)

                    Case Is = "ParkS"
                        ' Parking lots reuse HAreaO and also set ParkType from TYPE. The AreaS
                        ' case never reads TYPE, so a horizontal area keeps the HAreaO default for
                        ' it.
                        Dim parka As New HAreaO
                        _ZAbs = 0
                        _ZRel = 0
                        _xClone.MoveToFirstChild()
                        Do
                            ' A parking lot reads no EMI_TYPE, USE_POINT_Z, KO_W, K_T, K_I or
                            ' spectrum tag. Inside a ParkS element those names fall through like
                            ' unknown tags.
                            Select Case _xClone.Name
                                ' Parking lots read their levels from the LME_* tags but store
                                ' them in LwDay, LwEvening and LwNight.
                                Case Is = "LME_D"
                                    parka.LwDay = Val(_xClone.Value)
                                Case Is = "LME_E"
                                    parka.LwEvening = Val(_xClone.Value)
                                Case Is = "LME_N"
                                    parka.LwNight = Val(_xClone.Value)

                                Case Is = "TYPE"
                                    ' TYPE goes through CInt without Val, so an empty or
                                    ' non-numeric TYPE throws InvalidCastException and ends the
                                    ' load. STATUS, by contrast, gives 0.
                                    parka.ParkType = CInt(_xClone.Value)

                                Case Is = "USE_TE"
                                    parka.USE_TE = CBool(_xClone.Value)
                                Case Is = "TE_D"
                                    parka.TE_D = Val(_xClone.Value)
                                Case Is = "TE_E"
                                    parka.TE_E = Val(_xClone.Value)
                                Case Is = "TE_N"
                                    parka.TE_N = Val(_xClone.Value)

                                Case Is = "SR"
                                    parka.SR = Val(_xClone.Value)

                                Case Is = "NR_Comment"
                                    parka.Nr_Komment = _xClone.Value
                                Case Is = "Comment"
                                    parka.Komment = _xClone.Value
                                Case Is = "Layer"
                                    parka.LayerName = _xClone.Value
                                Case Is = "GROUP"
                                    parka.Group = _xClone.Value
                                Case Is = "UID"
                                    parka.UID = _xClone.Value
                                Case Is = "shpUID"
                                    parka.shpUID = CInt(_xClone.Value)

                                Case Is = "Z1_Abs"
                                    _ZAbs = Val(_xClone.Value)
                                Case Is = "Z1_Rel"
                                    _ZRel = Val(_xClone.Value)

                                Case Is = "k"
                                    koordinaten = ""
                                    koordinaten = _xClone.Value

                                Case Is = "STATUS"
                                    parka.Status = CInt(Val(_xClone.Value))

                                Case Is = "VALUES_3D"
                                    parka.Values_3D = _xClone.Value

                            End Select
                        Loop While _xClone.MoveToNext()
                        _xClone.MoveToParent()

                        ' No USE_POINT_Z tag is read for parking lots, so the overload without a
                        ' height array is always used.
                        Koord_to_Array(koordinaten, parka.x1, parka.y1, offX, offY)

                        ' The vertices turn exactly as those of a horizontal area do. No height
                        ' array is filled for parking lots, so only x1 and y1 change.
                        If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                            Dim p, pc As Geometrie.Coord
                            For i As Integer = 0 To parka.x1.Length - 1
                                p = New Geometrie.Coord(parka.x1(i), parka.y1(i))
                                Dim coordloop As Geometrie.Coord = p
                                pc = New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y)
                                p = Geometrie.rotatepoint360(coordloop, pc, _modul.Modul_Angle)
                                parka.x1(i) = p.X
                                parka.y1(i) = p.Y
                            Next
                        End If

                        ' Parking lots read no spectrum tag, so this fixed octave spectrum is
                        ' always set here. Slot 0 is 0, as with the parsed spectra.
                        ReDim parka.OktavReferenz(8)
                        parka.OktavReferenz(0) = 0
                        parka.OktavReferenz(1) = -18.9
                        parka.OktavReferenz(2) = -14.6
                        parka.OktavReferenz(3) = -12
                        parka.OktavReferenz(4) = -6.6
                        parka.OktavReferenz(5) = -4.2
                        parka.OktavReferenz(6) = -7
                        parka.OktavReferenz(7) = -11.1
                        parka.OktavReferenz(8) = -17.6

                        ' As with SetHAreaObject, the relative height comes before the absolute
                        ' one.
                        Call SetParkObject(parka, _ZRel, _ZAbs)

                End Select

            Loop While _xClone.MoveToNext()

        End While

    End Sub


End Class
