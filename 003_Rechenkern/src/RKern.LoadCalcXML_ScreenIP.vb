' Reads screen and IP elements out of a calculation XML, fills a ScreenO or ReceiverO for each,
' and hands it on to SetScreenObject or SetReceiverObject. Both methods walk the same way. They
' clone each node the iterator returns, step through its children for the wanted element name,
' then read that element's own children into fields and local height offsets. The coordinate text
' from the "k" child goes through Koord_to_Array with the caller's offX/offY. Only screens can
' then be rotated about a module centre.
Imports System.Runtime.InteropServices
Imports System.Math

Partial Public Class RKern

    ''' <summary>
    ''' _modul is optional. When it is supplied, every screen is treated as part of that module: it
    ''' is rotated by the module angle and put on a fixed layer.
    ''' </summary>
    Friend Sub Load_Calc_XML_ScreenObjects(_xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double, Optional ByVal _modul As Modul_Berechnung = Nothing)
        Dim Coord As String = ""
        Dim Z1aboff As Double
        Dim Z2aboff As Double
        Dim Z1reloff As Double
        Dim Z2reloff As Double
        Dim temp As String

        Do While _xiter.MoveNext
            ' Cloning lets this navigator move down and sideways without moving the iterator's
            ' current position, which drives the outer loop.
            Dim it As XPath.XPathNavigator = _xiter.Current.Clone
            it.MoveToFirstChild()
            Do ' über Child Schleife
                If it.Name = "Screen" Then
                    Dim tmpS As ScreenO = Nothing
                    temp = ""
                    ' The four height offsets are reset for each Screen element, so a value read
                    ' for one screen does not carry over to the next.
                    Z1aboff = 0 : Z2aboff = 0 : Z1reloff = 0 : Z2reloff = 0
                    it.MoveToFirstChild()
                    Do ' über Child Schleife
                        Dim add_name As String = it.Name
                        Select Case add_name
                            Case "NAME" : tmpS.Komment = it.Value
                            Case "Layer" : tmpS.LayerName = it.Value
                            Case "RL_L"
                                ' A semicolon means the child holds a list of values rather than a
                                ' single number.
                                If InStr(it.Value, ";") > 0 Then
                                    Dim result As String() = it.Value.Split(";"c)
                                    If result.Length = 8 Then
                                        ' ReDim (8) gives indices 0 to 8. The loop fills 1 to 8
                                        ' and leaves index 0 at zero.
                                        ReDim tmpS.Absorption_L(8)
                                        For i As Integer = 1 To 8
                                            ' Val only accepts '.' as the decimal sign, so commas
                                            ' are swapped first. For example, "0,25" becomes 0.25;
                                            ' left as is, Val would stop at the comma and return
                                            ' 0.
                                            tmpS.Absorption_L(i) = Val(result(i - 1).Replace(",", "."))
                                        Next
                                    End If
                                    ' RL_L is set to -1 whenever the text contains a semicolon,
                                    ' whether or not eight values were found.
                                    tmpS.RL_L = -1
                                Else
                                    tmpS.RL_L = Val(it.Value)
                                End If
                            Case "RL_R"
                                If InStr(it.Value, ";") > 0 Then
                                    Dim result As String() = it.Value.Split(";"c)
                                    If result.Length = 8 Then
                                        ReDim tmpS.Absorption_R(8)
                                        For i As Integer = 1 To 8
                                            tmpS.Absorption_R(i) = Val(result(i - 1).Replace(",", "."))
                                        Next
                                    End If
                                    ' Same rule as RL_L: -1 is stored whenever the text contains a
                                    ' semicolon.
                                    tmpS.RL_R = -1
                                Else
                                    tmpS.RL_R = Val(it.Value)
                                End If
                            Case "USE_POINT_Z"
                                If it.Value = "1" Then
                                    tmpS.USE_POINT_Z = True
                                Else
                                    tmpS.USE_POINT_Z = False
                                End If
                            Case "Crown_Type" : tmpS.CrownType = CInt(Val(it.Value))
                            Case "Crown_Vert" : tmpS.CrownVert = Val(it.Value)
                            Case "Crown_Hor" : tmpS.CrownHor = Val(it.Value)
                            Case "Z1_Abs" : Z1aboff = Val(it.Value)
                            Case "Z1_Rel" : Z1reloff = Val(it.Value)
                            Case "Z2_Abs" : Z2aboff = Val(it.Value)
                            Case "Z2_Rel" : Z2reloff = Val(it.Value)
                            Case "k"   ' Wichtig dass k hier letzer Wert im Reader bleibt
                                Coord = ""
                                Coord = it.Value

                            Case "UID" : tmpS.UID = it.Value
                            Case "STATUS" : tmpS.Status = CInt(Val(it.Value))
                            Case "VALUES_3D" : tmpS.Values_3D = it.Value
                        End Select
                    Loop While it.MoveToNext
                    ' Moving back up to the Screen element lets the enclosing loop's MoveToNext
                    ' continue with that element's next sibling.
                    it.MoveToParent()
                    ' With USE_POINT_Z set, the zoAbs array is passed to Koord_to_Array together
                    ' with x1 and y1. Otherwise only x1 and y1 are given.
                    If tmpS.USE_POINT_Z Then
                        Call Koord_to_Array(Coord, tmpS.x1, tmpS.y1, tmpS.zoAbs, offX, offY)
                    Else
                        Call Koord_to_Array(Coord, tmpS.x1, tmpS.y1, offX, offY)
                    End If
                    If Not IsNothing(_modul) Then
                        ' A zero angle skips the rotation. Any other angle turns every point about
                        ' the module centre, after the offsets have been applied.
                        If _modul.Modul_Angle <> 0 Then
                            For i As Integer = 0 To tmpS.x1.Length - 1
                                Dim tmppt As Geometrie.Coord = Geometrie.rotatepoint360(New Geometrie.Coord(tmpS.x1(i), tmpS.y1(i)), New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y), _modul.Modul_Angle)
                                tmpS.x1(i) = tmppt.X
                                tmpS.y1(i) = tmppt.Y
                            Next
                        End If
                        ' The layer is replaced whenever a module is given, even with angle zero,
                        ' so the Layer child's value is dropped.
                        tmpS.LayerName = "Modul_Schirme_KS"
                    End If
                    ' The height offsets are not stored on tmpS. They travel to SetScreenObject as
                    ' separate arguments.
                    Call SetScreenObject(tmpS, Z1aboff, Z2aboff, Z1reloff, Z2reloff)
                End If
            Loop While it.MoveToNext
        Loop
    End Sub

    Friend Sub Load_Calc_XML_IP_Objects(_xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim Coord As String = ""
        Dim Z1aboff As Double
        Dim Z1reloff As Double

        Do While _xiter.MoveNext
            Dim it As XPath.XPathNavigator = _xiter.Current.Clone
            it.MoveToFirstChild()
            Do ' über Child Schleife
                If it.Name = "IP" Then
                    Dim tmpS As ReceiverO = Nothing
                    ' Only the two height offsets are reset per IP element. There is no module
                    ' handling here.
                    Z1aboff = 0 : Z1reloff = 0
                    it.MoveToFirstChild()
                    Do ' über Child Schleife
                        Dim add_name As String = it.Name
                        Select Case add_name
                            Case "NAME" : tmpS.Komment = it.Value
                            Case "Layer" : tmpS.LayerName = it.Value
                            Case "ID" : tmpS.ID = it.Value
                            Case "UID" : tmpS.UID = it.Value
                            Case "USE_POINT_Z"
                                If it.Value = "1" Then
                                    tmpS.USE_POINT_Z = True
                                Else
                                    tmpS.USE_POINT_Z = False
                                End If
                            Case "Z1_Abs" : Z1aboff = Val(it.Value)
                            Case "Z1_Rel" : Z1reloff = Val(it.Value)
                            Case "k"   ' Wichtig dass k hier letzter Wert im Reader bleibt
                                Coord = ""
                                Coord = it.Value

                            Case "STATUS" : tmpS.Status = CInt(Val(it.Value))
                            Case "VALUES_3D" : tmpS.Values_3D = it.Value
                        End Select
                    Loop While it.MoveToNext
                    it.MoveToParent()
                    If tmpS.USE_POINT_Z Then
                        ' In this overload the z target is the last argument. Without USE_POINT_Z
                        ' a literal 0 is passed in that position.
                        Call Koord_to_Array(Coord, tmpS.x1, tmpS.y1, offX, offY, tmpS.zAbs)
                    Else
                        Call Koord_to_Array(Coord, tmpS.x1, tmpS.y1, offX, offY, 0)
                    End If

                    ' As with screens, the height offsets are passed separately rather than kept
                    ' on the receiver.
                    Call SetReceiverObject(tmpS, Z1aboff, Z1reloff)
                End If
            Loop While it.MoveToNext
        Loop
    End Sub

End Class
