' Writes one GIS shape that describes a noise source as a single XML element, reading each value
' from the shape's attribute fields. Write_Source first skips shapes marked with SR or STATUS -1,
' then builds a source object for the shape's type. It writes the general text fields, then the
' height and coordinate fields, then the fields specific to that type, and optionally every
' database field. For industrial sources, the octave spectrum and its correction spectrum are
' looked up in Spek_dB and RSpek_dB by ID. If anything throws, the open element is closed and
' False is returned. The caller owns the writer and any output already written.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry

Imports TatukGIS.NDK

Imports Rechenkern4

Imports ICSharpCode.SharpZipLib.Zip


Imports System.IO
Imports System.Math
Imports System.Xml
Imports System.Runtime.InteropServices
Imports Eval3

Partial Module Module1

#Region "Variables"

#End Region

#Region "Export and Import of Files"

    ''' <summary>
    ''' Writes all Sources to the xml-File
    ''' </summary>
    ''' <param name="_writer">the XmlWriter instance</param>
    ''' <param name="_obj_art">the Object Type</param>
    ''' <param name="_feldnames">the field names of the source attributes</param>
    ''' <param name="_shp">the Shape</param>
    ''' <param name="tag">the XML-Tagname</param>
    ''' <param name="_verbose">Inofrmation needed to write verbose</param>
    ''' <returns>True if written correctly</returns>
    Public Function Write_Source(ByVal _writer As XmlWriter, ByVal _obj_art As Objektarten, ByVal _feldnames As Quellen_F_Name, ByVal _shp As TGIS_Shape, ByVal tag As String, Optional ByVal _verbose As Boolean = False) As Boolean
        ' s and temp hold attribute text read from the shape. temp is reused for USE_TE and then
        ' EMI_TYPE, and the spectrum branch later relies on temp still holding EMI_TYPE.
        Dim s, temp As String
        ' Both placeholders are replaced by the database lookups for industrial types. Those
        ' lookups can return Nothing, and every spectrum branch checks for that.
        Dim spekt As SpekternClass.Spektrum = New SpekternClass.Spektrum
        Dim corrsp As RSpekternClass.RSpektrum = New RSpekternClass.RSpektrum
        ' Records whether the start tag is open, so the Catch block writes a matching end tag only
        ' in that case.
        Dim started As Boolean = False
        Try

            Dim quell As Quelle
            ' SR is compared as text, so only exactly "-1" skips the shape. " -1" or "-1.0" does
            ' not. STATUS goes through Val, so "-1.0" also yields -1 and skips, while empty or
            ' non-numeric text yields 0 and is written.
            Dim sr As String = GetShapeValue(_feldnames.sr, _shp)
            Dim status As Double = Val(GetShapeValue(_feldnames.STATUS, _shp))
            If sr = "-1" Then
                Return False
            End If
            If status = -1 Then
                Return False
            End If

            ' Creating the source object is the last step before writing. An unsupported type, or
            ' a constructor that throws, returns False before any XML for this shape exists.
            Select Case _obj_art
                Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                    quell = New Quelle_Industrie(_shp, True)
                Case Objektarten.Strasse
                    quell = New Quelle_Strasse(_shp, True)
                Case Objektarten.Parkplatz
                    quell = New Quelle_Parkplatz(_shp, True)
                Case Objektarten.Schiene
                    quell = New Quelle_Schiene(_shp, True)
                Case Objektarten.Schall_03_2012
                    quell = New Quelle_Schall03_12(_shp, True)
                Case Else
                    Return False
            End Select

            ' From here on, an exception returns False after closing the element, and any elements
            ' already written stay in the writer.
            _writer.WriteStartElement(tag)
            started = True
            'General textfields
            _writer.WriteElementString("Art", CStr(CInt(_obj_art)))
            _writer.WriteElementString("NR_Comment", GetShapeValue(_feldnames.NR, _shp))
            _writer.WriteElementString("Comment", GetShapeValue(_feldnames.Name, _shp))
            _writer.WriteElementString("GROUP", GetShapeValue(_feldnames.Gruppe, _shp))
            _writer.WriteElementString("Layer", _shp.Layer.Name)

            _writer.WriteElementString("UID", GetShapeValue(_feldnames.UID, _shp))
            ' shpUID is the shape's own Uid from the GIS layer. UID above is an attribute field
            ' value, so the two can differ.
            _writer.WriteElementString("shpUID", CStr(_shp.Uid))
            _writer.WriteElementString("STATUS", GetShapeValue(_feldnames.STATUS, _shp))

            ' VALUES_3D is included only when the project calculation mode is exactly "3D".
            If (ProjSetup.General.CalcArt = "3D") Then
                _writer.WriteElementString("VALUES_3D", GetShapeValue(_feldnames.VALUES_3D, _shp))
            End If

            'Write Points
            If _feldnames.USE_POINT_Z = "" _
                And (_shp.Dimension = TGIS_DimensionType.XYZ Or _shp.Dimension = TGIS_DimensionType.XYZM) _
                And (_feldnames.Z1_Abs = "" And _feldnames.Z1_Rel = "") Then

                ' This branch is taken when no USE_POINT_Z field is configured, the shape has Z
                ' values (XYZ or XYZM), and neither Z1 field is configured. In that case the
                ' vertex heights are used without any flag on the shape. VB's And evaluates every
                ' operand, but they have no side effects here.
                _writer.WriteElementString("USE_POINT_Z", "1")
                _writer.WriteElementString("k", CoordinatesToString(_shp, True))


            ElseIf (GetShapeValue(_feldnames.USE_POINT_Z, _shp) = "1") Then
                ' A configured USE_POINT_Z field whose value is exactly "1" also selects vertex
                ' heights, and CoordinatesToString is called with True.
                _writer.WriteElementString("USE_POINT_Z", "1")
                _writer.WriteElementString("k", CoordinatesToString(_shp, True))

            Else
                ' Otherwise heights come from the Z1 fields, and coordinates are written with
                ' False. Z2 heights are added only for line, vertical area, road and rail sources,
                ' which have a second height.
                _writer.WriteElementString("Z1_Abs", GetShapeValue(_feldnames.Z1_Abs, _shp))
                _writer.WriteElementString("Z1_Rel", GetShapeValue(_feldnames.Z1_Rel, _shp))

                Select Case _obj_art
                    Case Objektarten.Linienquelle, Objektarten.SenkrechteFlächenquelle, Objektarten.Strasse, Objektarten.Schiene
                        _writer.WriteElementString("Z2_Abs", GetShapeValue(_feldnames.Z2_Abs, _shp))
                        _writer.WriteElementString("Z2_Rel", GetShapeValue(_feldnames.Z2_Rel, _shp))
                End Select

                _writer.WriteElementString("USE_POINT_Z", "0")
                _writer.WriteElementString("k", CoordinatesToString(_shp, False))

            End If

            _writer.WriteElementString("SR", GetShapeValue(_feldnames.sr, _shp))

            'special fields
            Select Case _obj_art
                Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                    ' Day, evening and night levels are copied as raw field text, without parsing.
                    _writer.WriteElementString("Lw_D", GetShapeValue(_feldnames.lw_d, _shp))
                    _writer.WriteElementString("Lw_E", GetShapeValue(_feldnames.lw_e, _shp))
                    _writer.WriteElementString("Lw_N", GetShapeValue(_feldnames.lw_n, _shp))


                    ' Only the exact text "1" enables the TE fields. Empty, "0", "1.0" or any
                    ' other text writes USE_TE 0, and TE_D, TE_E and TE_N are left out.
                    temp = GetShapeValue(_feldnames.use_te, _shp)
                    If temp = "" Or temp <> "1" Then
                        _writer.WriteElementString("USE_TE", "0")
                    Else
                        _writer.WriteElementString("USE_TE", "1")
                        _writer.WriteElementString("TE_D", GetShapeValue(_feldnames.te_d, _shp))
                        _writer.WriteElementString("TE_E", GetShapeValue(_feldnames.te_e, _shp))
                        _writer.WriteElementString("TE_N", GetShapeValue(_feldnames.te_n, _shp))
                    End If


                    temp = GetShapeValue(_feldnames.EMI_TYPE, _shp)
                    ' An empty EMI_TYPE becomes "0". This default is also what CDbl reads below,
                    ' so an empty field selects the full-spectrum path.
                    If temp = "" Then temp = "0"
                    _writer.WriteElementString("EMI_TYPE", temp)

                    _writer.WriteElementString("KO_W", GetShapeValue(_feldnames.ko_w, _shp))


                    _writer.WriteElementString("K_T", GetShapeValue(_feldnames.k_t, _shp))
                    _writer.WriteElementString("K_I", GetShapeValue(_feldnames.k_i, _shp))

                    ' Spectrum IDs come from the shape's attributes. An ID not found in the
                    ' database gives Nothing, which leads to the all -200 strings below.
                    spekt = Spek_dB.FindSpektrumByID(GetShapeValue(_feldnames.spec_id, _shp))
                    corrsp = RSpek_dB.FindSpektrumByID(GetShapeValue(_feldnames.rspec_id, _shp))

                    ' EMI_TYPE 1 writes a single band at the mean frequency and -200 for the
                    ' others. Any other number writes all eight bands. Non-numeric text such as
                    ' "x" makes CDbl throw, so the Catch closes the element and returns False.
                    If CDbl(temp) = 1 Then
                        If Not IsNothing(corrsp) Then
                            If Not IsNothing(spekt) Then
                                ' The field value, read by Val, is compared to the numbers below. Any value not
                                ' listed, including 500, falls through to the 500 Hz band. For
                                ' example, S500 = 95 and correction S500 = 3 give
                                ' "-200;-200;-200;92;-200;-200;-200;-200".
                                Select Case Val(GetShapeValue(_feldnames.MEANFREQ, _shp))
                                    Case 63
                                        _writer.WriteElementString("S_63Hz_8kHz", (CStr(spekt.S63 - corrsp.S63)) _
                                                       + ";-200;-200;-200;-200;-200;-200;-200")
                                    Case 125
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;" + (CStr(spekt.S125 - corrsp.S125)) _
                                                       + ";-200;-200;-200;-200;-200;-200")
                                    Case 250
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;" + (CStr(spekt.S250 - corrsp.S250)) _
                                                       + ";-200;-200;-200;-200;-200")
                                    Case 1000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;" + (CStr(spekt.S1000 - corrsp.S1000)) _
                                                       + ";-200;-200;-200")
                                    Case 2000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;" + (CStr(spekt.S2000 - corrsp.S2000)) _
                                                       + ";-200;-200")
                                    Case 4000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;" + (CStr(spekt.S4000 - corrsp.S4000)) _
                                                       + ";-200")
                                    Case 8000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;" + (CStr(spekt.S8000 - corrsp.S8000)))
                                    Case Else
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;" + (CStr(spekt.S500 - corrsp.S500)) _
                                                       + ";-200;-200;-200;-200")
                                End Select
                            Else
                                ' With no base spectrum, every band is -200, even when a
                                ' correction spectrum was found.
                                _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;-200")
                            End If
                        Else
                            If Not IsNothing(spekt) Then
                                ' Same band mapping as above, but without a correction. For
                                ' example, MEANFREQ "125" and S125 = 88 give
                                ' "-200;88;-200;-200;-200;-200;-200;-200". An empty field gives
                                ' Val 0 and falls to the 500 Hz band.
                                Select Case Val(GetShapeValue(_feldnames.MEANFREQ, _shp))
                                    Case 63
                                        _writer.WriteElementString("S_63Hz_8kHz", (CStr(spekt.S63)) _
                                                       + ";-200;-200;-200;-200;-200;-200;-200")
                                    Case 125
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;" + (CStr(spekt.S125)) _
                                                       + ";-200;-200;-200;-200;-200;-200")
                                    Case 250
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;" + (CStr(spekt.S250)) _
                                                       + ";-200;-200;-200;-200;-200")
                                    Case 1000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;" + (CStr(spekt.S1000)) _
                                                       + ";-200;-200;-200")
                                    Case 2000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;" + (CStr(spekt.S2000)) _
                                                       + ";-200;-200")
                                    Case 4000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;" + (CStr(spekt.S4000)) _
                                                       + ";-200")
                                    Case 8000
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;" + (CStr(spekt.S8000)))
                                    Case Else
                                        _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;" + (CStr(spekt.S500)) _
                                                       + ";-200;-200;-200;-200")
                                End Select
                            Else
                                _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;-200")
                            End If

                        End If

                    Else
                        If Not IsNothing(corrsp) Then
                            If Not IsNothing(spekt) Then
                                ' The correction is subtracted band by band into a new spectrum,
                                ' so the database entry spekt is not changed. For example, S63 =
                                ' 80 with correction 5 writes 75 for that band.
                                Dim temp_spec As SpekternClass.Spektrum = New SpekternClass.Spektrum
                                temp_spec.S63 = spekt.S63 - corrsp.S63
                                temp_spec.S125 = spekt.S125 - corrsp.S125
                                temp_spec.S250 = spekt.S250 - corrsp.S250
                                temp_spec.S500 = spekt.S500 - corrsp.S500
                                temp_spec.S1000 = spekt.S1000 - corrsp.S1000
                                temp_spec.S2000 = spekt.S2000 - corrsp.S2000
                                temp_spec.S4000 = spekt.S4000 - corrsp.S4000
                                temp_spec.S8000 = spekt.S8000 - corrsp.S8000
                                _writer.WriteElementString("S_63Hz_8kHz", temp_spec.ToSeparatedString)
                            Else
                                _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;-200")
                            End If
                        Else
                            If Not IsNothing(spekt) Then
                                _writer.WriteElementString("S_63Hz_8kHz", spekt.ToSeparatedString)
                            Else
                                _writer.WriteElementString("S_63Hz_8kHz", "-200;-200;-200;-200;-200;-200;-200;-200")
                            End If
                        End If
                    End If

                    ' Only point sources get a directivity. D_30-360 is written only when the ID
                    ' is found, so the element can be missing entirely. OFFSET_AXIS is always
                    ' written.
                    If _obj_art = Objektarten.Punktquelle Then
                        s = GetShapeValue(_feldnames.s_typ, _shp)
                        _writer.WriteElementString("SOURCE_TYP", s)

                        Dim temp_RW As RichtWirkungClass.RWirkung = RWirk_dB.FindRichtwirkungByID(GetShapeValue(_feldnames.rw_id, _shp))

                        If Not IsNothing(temp_RW) Then
                            _writer.WriteElementString("D_30-360", temp_RW.ToSeparatedString)
                        End If

                        _writer.WriteElementString("OFFSET_AXIS", GetShapeValue(_feldnames.OFFSET_AXIS, _shp))

                    End If

                    ' Vertical area sources write the source type but no directivity or axis
                    ' offset.
                    If _obj_art = Objektarten.SenkrechteFlächenquelle Then
                        Dim s_t As String = GetShapeValue(_feldnames.s_typ, _shp)
                        _writer.WriteElementString("SOURCE_TYP", s_t)
                    End If

                ' Road sources carry emission levels for day, evening and night plus DREFL. They
                ' have no spectrum or TE fields.
                Case Objektarten.Strasse
                    _writer.WriteElementString("SCS", GetShapeValue(_feldnames.scs, _shp))
                    _writer.WriteElementString("LME_D", GetShapeValue(_feldnames.lme_d, _shp))
                    _writer.WriteElementString("LME_E", GetShapeValue(_feldnames.lme_e, _shp))
                    _writer.WriteElementString("LME_N", GetShapeValue(_feldnames.lme_n, _shp))
                    _writer.WriteElementString("DREFL", GetShapeValue(_feldnames.DREFL, _shp))

                Case Objektarten.Schiene
                    _writer.WriteElementString("LME_D", GetShapeValue(_feldnames.lme_d, _shp))
                    _writer.WriteElementString("LME_E", GetShapeValue(_feldnames.lme_e, _shp))
                    _writer.WriteElementString("LME_N", GetShapeValue(_feldnames.lme_n, _shp))

                    ' Rail sources write the LMEAe levels in addition to the LME levels.
                    _writer.WriteElementString("LMEAe_D", GetShapeValue(_feldnames.LMEAe_D, _shp))
                    _writer.WriteElementString("LMEAe_E", GetShapeValue(_feldnames.LMEAe_E, _shp))
                    _writer.WriteElementString("LMEAe_N", GetShapeValue(_feldnames.LMEAe_N, _shp))

                Case Objektarten.Schall_03_2012
                    _writer.WriteElementString("Lw_D_0", GetShapeValue(_feldnames.Lw_D_0, _shp))
                    _writer.WriteElementString("Lw_D_4", GetShapeValue(_feldnames.Lw_D_4, _shp))
                    _writer.WriteElementString("Lw_D_5", GetShapeValue(_feldnames.Lw_D_5, _shp))
                    _writer.WriteElementString("Lw_N_0", GetShapeValue(_feldnames.Lw_N_0, _shp))
                    _writer.WriteElementString("Lw_N_4", GetShapeValue(_feldnames.Lw_N_4, _shp))
                    _writer.WriteElementString("Lw_N_5", GetShapeValue(_feldnames.Lw_N_5, _shp))
                    ' LME_D and LME_N are read from fixed attribute names "Lw_D" and "Lw_N", not
                    ' from the configured field names used everywhere else.
                    _writer.WriteElementString("LME_D", GetShapeValue("Lw_D", _shp))
                    _writer.WriteElementString("LME_N", GetShapeValue("Lw_N", _shp))

                Case Objektarten.Parkplatz
                    _writer.WriteElementString("LME_D", GetShapeValue(_feldnames.lme_d, _shp))
                    _writer.WriteElementString("LME_E", GetShapeValue(_feldnames.lme_e, _shp))
                    _writer.WriteElementString("LME_N", GetShapeValue(_feldnames.lme_n, _shp))
                    _writer.WriteElementString("TYPE", GetShapeValue(_feldnames.TYPE, _shp))


                    ' Parking lots use the same rule as industrial sources: only the exact text
                    ' "1" writes the TE fields.
                    Dim tmp As String = GetShapeValue(_feldnames.use_te, _shp)
                    If tmp = "" Or tmp <> "1" Then
                        _writer.WriteElementString("USE_TE", "0")
                    Else
                        _writer.WriteElementString("USE_TE", "1")
                        _writer.WriteElementString("TE_D", GetShapeValue(_feldnames.te_d, _shp))
                        _writer.WriteElementString("TE_E", GetShapeValue(_feldnames.te_e, _shp))
                        _writer.WriteElementString("TE_N", GetShapeValue(_feldnames.te_n, _shp))
                    End If

            End Select


            ' Verbose mode adds all database fields of the shape inside the same element, after
            ' the typed fields.
            If _verbose Then
                write_all_dB_Fields(_writer, _shp)
            End If


            ' started is cleared once the element is properly closed, so the Catch block will not
            ' close it a second time.
            _writer.WriteEndElement()
            started = False
        Catch e1 As Exception
            ' The end tag is written only if the start tag was. The inner Try swallows a second
            ' failure, because the writer may already be unusable, and the function still returns
            ' False.
            If started Then
                Try
                    _writer.WriteEndElement()
                Catch
                End Try
            End If
            Return False
        End Try


        ' True is returned only when the whole element, including any verbose fields, was written
        ' without an exception.
        Return True
    End Function

#End Region

End Module
