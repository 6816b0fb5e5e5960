Imports System.Xml.XPath
Imports System.Xml
Imports System.Xml.Serialization
Imports System
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

''' <summary>
''' Exposed to COM. Licence state comes from a licence file read by the constructor, from the
''' encrypted licence in the application settings (check_lic) or from the server record
''' (create_lic); optional hardware-dongle checks can add to it.
''' </summary>
<ComClass()> _
Public Class Modul_Validation

#Region "VARIABLEN"


    ''' <summary>
    ''' Keyed by module name and filled from the Modul elements of the licence. Load_Lic uses Add,
    ''' which throws on a repeated name, while check_lic skips names it already has.
    ''' </summary>
    Private _module As New Dictionary(Of String, Modul)
    Private _Company As String
    ''' <summary>
    ''' Dongle variant parsed from the licence's Variante element; with _Dongel_SNR it decides which
    ''' dongle test Load_Lic applies.
    ''' </summary>
    Private _lic_art As Dongle.Variante
    Private _dongle As New Dongle
    Private _Dongel_SNR As Integer = 0
    ''' <summary>
    ''' Starts false and becomes true only through the date, dongle or fingerprint checks below;
    ''' every exception path resets it to false.
    ''' </summary>
    Private _licence_ok As Boolean = False
    ''' <summary>
    ''' Load_Lic treats a value with exactly two dot-separated parts as month.year; check_lic parses
    ''' it as a full date with Date.Parse.
    ''' </summary>
    Private _expire_date As String = ""
    Private _DemoVersion As Boolean = True
    Private _OnlineVersion As Boolean = False
    Private _Fingerprint As String
    ''' <summary>
    ''' Whole days elapsed since the licence date; more than 5 makes the licence invalid in both
    ''' create_lic and check_lic.
    ''' </summary>
    Private _Lizenz_expired_in_Days As Integer

    ''' <summary>
    ''' The db_ fields are filled by db_request from the server's JSON reply and read only by
    ''' create_lic.
    ''' </summary>
    Private db_company As String
    Private db_Licence_valid As Boolean
    Private db_Licence_Date As String
    Private db_Lic_createDate As String
    Private db_Fingerprint As String

    ''' <summary>
    ''' Evaluated once per instance; both create_lic and check_lic compare licence fingerprints
    ''' against this value.
    ''' </summary>
    Private FPrint As String = Security.FingerPrint.Value()

    ''' <summary>
    ''' On exceptions it holds the last reached step number, then " ---", then the exception
    ''' message, so the failing parse stage can be identified.
    ''' </summary>
    Public Fehlermeldung As String = ""

#End Region

#Region "FUNKTIONEN"

    ''' <summary>
    ''' Prefers a licence file beside the executable and otherwise uses the per-user application
    ''' data path, without checking a second time that it exists.
    ''' </summary>
    Public Sub New(ByVal Application_Name As String)

        Dim lic_pfad As String = My.Application.Info.DirectoryPath & "\MAPANDGIS.lic"
        If My.Computer.FileSystem.FileExists(lic_pfad) = False Then lic_pfad = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\MAPANDGIS.lic"
        Load_Lic(lic_pfad)
    End Sub
    Private Sub Load_Lic(ByVal _path As String)
        ' The culture is switched to the invariant one (empty name) so number, enum and date
        ' conversions don't depend on user settings, and Finally restores it on every path.
        Dim cur_Culture As String = My.Application.Culture.Name
        ' Schritt is bumped before each stage so Fehlermeldung shows how far parsing got.
        Dim Schritt As Integer = 0
        My.Application.ChangeCulture("")
        Try

            Dim _lic_path As String = _path

            Dim _crypto As New clsCryptography
            Dim sData As String = ""

            ''############ ent-schlüssel ##################
            Dim bytes(0) As Byte


            Schritt = 1
            ' A successful decrypt leads to XML parsing; a failed one falls back to check_lic
            ' against the stored settings licence.
            If _crypto.Decode(_lic_path, bytes, "LICENSE_KEY_PLACEHOLDER", clsCryptography.ALGO.RIJNDAEL, 4096) = True Then

                Schritt = 2
                Dim b As New IO.MemoryStream(bytes)
                Dim XPathDoc As New XPathDocument(b)
                Dim XPathNav As XPathNavigator = XPathDoc.CreateNavigator()
                Schritt = 3
                XPathNav.MoveToRoot()
                Schritt = 4
                Dim XPNavIter As XPathNodeIterator = XPathNav.Select("KS_Lic")
                Schritt = 5
                While (XPNavIter.MoveNext())
                    ' A clone is used so moving through child nodes does not disturb the
                    ' iterator's position.
                    Dim XPNavClone As XPathNavigator = XPNavIter.Current.Clone()
                    Schritt = 6
                    XPNavClone.MoveToFirstChild()
                    Schritt = 7
                    Do
                        ' Inside Info the cursor walks all children, then MoveToParent returns it
                        ' to Info so the outer MoveToNext continues with Info's next sibling.
                        If XPNavClone.Name = "Info" Then
                            XPNavClone.MoveToFirstChild()
                            Do
                                Select Case XPNavClone.Name
                                    Case "Company"
                                        _Company = XPNavClone.Value
                                    Case "Variante"
                                        ' Enum.Parse accepts a member name or its numeric text; an
                                        ' unknown value throws and ends in the catch with the
                                        ' licence not ok.
                                        _lic_art = System.Enum.Parse(GetType(Dongle.Variante), XPNavClone.Value)
                                    Case "Dongel_SNR"
                                        _Dongel_SNR = XPNavClone.Value
                                    Case "ExpireDate"
                                        _expire_date = XPNavClone.Value
                                End Select
                            Loop While (XPNavClone.MoveToNext())
                            XPNavClone.MoveToParent()
                        End If
                        ' Each Modul element becomes one Modul object; its Status text is
                        ' converted implicitly, so "1" becomes Voll_Version.
                        If XPNavClone.Name = "Modul" Then
                            Dim _mod As New Modul
                            XPNavClone.MoveToFirstChild()
                            Do
                                Select Case XPNavClone.Name

                                    Case "Name"
                                        _mod.Name = XPNavClone.Value
                                    Case "Status"
                                        _mod.Modul_Status = XPNavClone.Value
                                End Select
                            Loop While (XPNavClone.MoveToNext())
                            XPNavClone.MoveToParent()
                            ' A module name that appears twice makes Add throw, which sends the
                            ' whole load into the catch.
                            _module.Add(_mod.Name, _mod)
                        End If
                    Loop While (XPNavClone.MoveToNext())
                End While
                b.Close()
                '-------------------------------------

                Schritt = 8
                ' For example, "06.2030" splits into two parts and takes the month-expiry path,
                ' while an empty date gives one part and takes the dongle path.
                Dim _split As String() = _expire_date.Split(".")
                If _split.Length <> 2 Then
                    Try
                        ' Dongle initialisation errors are swallowed here; initDongle already logs
                        ' its own failures.
                        initDongle()
                    Catch ex As Exception

                    End Try

                    ' Any-serial variant: any dongle with a positive serial that passes the
                    ' challenge. Fixed-serial variant: the serial must equal the licence value.
                    ' No-dongle variant: accepted directly. VB's And evaluates both sides, so
                    ' checkDongle runs even when the serial test already failed.
                    Select Case _lic_art

                        Case Dongle.Variante.Dongel_beliebige_SNR
                            If _dongle.SerienNr > 0 And checkDongle() = True Then
                                _licence_ok = True
                            End If
                        Case Dongle.Variante.DongleSNR
                            If _dongle.SerienNr = _Dongel_SNR And checkDongle() = True Then
                                _licence_ok = True
                            End If
                        Case Dongle.Variante.KeinDongle
                            _licence_ok = True
                    End Select
                End If
                Schritt = 9
                ' Valid through the end of the given month: "06.2030" gives Month 6 and Jahr 2030,
                ' which passes in any year before 2030 and in 2030 up to June. A non-numeric part
                ' stays 0, so a year of 0 always fails.
                If _split.Length = 2 Then
                    Dim Month As Integer
                    Dim Jahr As Integer
                    If IsNumeric(_split(0)) Then Month = Val(_split(0))
                    If IsNumeric(_split(1)) Then Jahr = Val(_split(1))

                    If Jahr > System.DateTime.Now.Year Or (Jahr = System.DateTime.Now.Year And Month >= System.DateTime.Now.Month) Then
                        _licence_ok = True
                    Else
                        _licence_ok = False

                    End If
                End If

                ' Any licence that decrypted is marked non-demo, even if the checks above left
                ' _licence_ok false.
                _DemoVersion = False
            Else
                Schritt = 10
                _Company = "Demo - Version"
                _DemoVersion = True
                check_lic()

            End If
        Catch ex As Exception
            ' _DemoVersion keeps whatever value it had when the exception occurred.
            _licence_ok = False
            Fehlermeldung = Schritt.ToString & " ---" & ex.Message
        Finally
            My.Application.ChangeCulture(cur_Culture)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the user's User_Licence row. The square brackets of the returned JSON array are
    ''' removed so the text parses as one object. When the reply is Nothing, the db_ fields keep
    ''' their earlier values.
    ''' </summary>
    Public Sub db_request(ByVal _userID As String)
        Dim rq As String

        Dim server As New DBACCESS2.Service2
        Dim server_stand As String = "/noise3D"
        Dim xml_data As String = ""
        Dim _Table As String = "User_Licence"

        rq = server.DBInfo(_userID, server_stand, _Table)

        If Not IsNothing(rq) Then
            rq = rq.Replace("[", "")
            rq = rq.Replace("]", "")

            Dim json As String = rq
            Dim tmp As New JSONObject(json)
            Dim db_User_ID As String
            db_User_ID = tmp.GetProperty("User_Id").Value
            db_company = tmp.GetProperty("Firma").Value
            db_Licence_valid = tmp.GetProperty("LicenceValid").Value
            db_Licence_Date = tmp.GetProperty("Licence_Date").Value
            db_Fingerprint = tmp.GetProperty("Finger_Print").Value
            ' A missing fingerprint becomes an empty string, which create_lic reads as "not yet
            ' bound to a machine".
            If Not IsNothing(db_Fingerprint) Then
                db_Fingerprint = db_Fingerprint.Trim
            Else
                db_Fingerprint = ""
            End If

        End If

    End Sub
    ''' <summary>
    ''' Decides licence state from the server record's date and fingerprint, writes a new licence
    ''' bound to this machine's fingerprint into the settings, sends fingerprint and encrypted
    ''' licence back to the server, and finally re-evaluates everything through check_lic.
    ''' </summary>
    Public Sub create_lic(ByVal _userID As String)

        Dim cur_Culture As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")

        db_request(_userID)

        If db_Licence_valid = True Then
            Dim db_lic_date As Date = Date.Parse(db_Licence_Date)
            Dim LicDurData As TimeSpan = New TimeSpan
            ' For example, a licence date 10 days ago gives 10 days, which is over 5 and means
            ' demo; a future date gives a negative count and passes.
            LicDurData = Now - db_lic_date

            _Lizenz_expired_in_Days = Int(LicDurData.TotalDays)

            ' An empty server fingerprint means the licence is not yet bound and only the age
            ' check applies. Any other fingerprint belongs to another machine: the local licence
            ' is cleared and the jump to Ende skips writing and both server updates.
            If db_Fingerprint <> FPrint Then
                If IsNothing(db_Fingerprint) Or db_Fingerprint = "" Then

                    If _Lizenz_expired_in_Days > 5 Then
                        _licence_ok = False
                        _DemoVersion = True
                    Else
                        _licence_ok = True
                        _DemoVersion = False
                    End If
                Else
                    My.Settings.Lizenz = ""
                    My.Settings.Save()
                    Fehlermeldung = "Lizenz is already in use. Please unregister the license on the actually registert computer."
                    GoTo Ende

                End If

            Else
                If _Lizenz_expired_in_Days > 5 Then
                    _licence_ok = False
                    _DemoVersion = True
                Else
                    _licence_ok = True
                    _DemoVersion = False
                End If
            End If

        Else
            ' The server marks the licence invalid, yet execution still continues and writes a
            ' licence file below.
            _Company = "Demo - Version"
            _licence_ok = False
            _DemoVersion = True
        End If

        ' This local variable shadows the field; -1 means no Dongel_SNR element is written.
        Dim _Dongel_SNR As Integer = -1

        Dim xwSettingsNotCDATA As New XmlWriterSettings
        Dim path As String = ""

        Dim _Lic_FileData As String = ""


        Dim ms As New MemoryStream
        Dim XMLwriter As XmlWriter = XmlWriter.Create(ms, xwSettingsNotCDATA)
        XMLwriter.WriteStartDocument()
        ' Element names and nesting match what Load_Lic and check_lic read: KS_Lic holding Info
        ' and Modul.
        XMLwriter.WriteStartElement("KS_Lic")

        XMLwriter.WriteStartElement("Info")
        XMLwriter.WriteElementString("User_Id", _userID)
        _Lic_FileData = _Lic_FileData & "User_ID = " & _userID


        XMLwriter.WriteElementString("Company", db_company)
        _Lic_FileData = _Lic_FileData & "Company Name = " & db_company
        ' A fixed Variante value, converted back through Enum.Parse when the licence is read.
        XMLwriter.WriteElementString("Variante", "2")


        ' The server's licence date goes into ExpireDate; check_lic counts elapsed days from it
        ' and allows up to 5.
        XMLwriter.WriteElementString("ExpireDate", db_Licence_Date)
        XMLwriter.WriteElementString("Fingerprint", FPrint)


        _Lic_FileData = _Lic_FileData & "Hardware ID (Hash) = " & FPrint
        If _Dongel_SNR > -1 Then
            XMLwriter.WriteElementString("Dongel_SNR", _Dongel_SNR.ToString)
        End If
        XMLwriter.WriteEndElement()

        XMLwriter.WriteStartElement("Modul")
        XMLwriter.WriteElementString("Name", "Hauptlizenz")
        ' Status "1" is Voll_Version for the "Hauptlizenz" module, which IS_Demo_Version looks up.
        XMLwriter.WriteElementString("Status", "1")

        XMLwriter.WriteEndElement()

        XMLwriter.WriteEndElement()

        XMLwriter.WriteEndDocument()
        XMLwriter.Close()

        Dim _crypto As New clsCryptography
        ''############ ent-schlüssel ##################
        Dim Enc_bytes(0) As Byte
        ' The encrypted bytes are stored as Base64 because the setting is a string; check_lic
        ' reverses both steps.
        _crypto.Encode(ms.ToArray, Enc_bytes, "LICENSE_KEY_PLACEHOLDER", clsCryptography.ALGO.RIJNDAEL, 4096)
        My.Settings.Lizenz = Convert.ToBase64String(Enc_bytes)

        Dim xml_data As String = ""
        Dim _Table As String = "User_Licence"

        Dim Data As String

        Dim server As New DBACCESS2.Service2

        Dim server_stand As String = "/noise3D"
        Data = "[{'Finger_Print':'" & FPrint & "'}]"


        ' The fingerprint and the encrypted licence are sent as two separate updates to the same
        ' user row.
        xml_data = server.DBUpdate(_userID, server_stand, _Table, Data)

        Data = "[{'Licence_Encripted':'" & My.Settings.Lizenz & "'}]"
        ' db_username, db_tablename, db_data, 
        xml_data = server.DBUpdate(_userID, server_stand, _Table, Data)
        ' The new licence setting is persisted only after both server calls return.
        My.Settings.Save()
        ms.Close()
Ende:
        My.Application.ChangeCulture(cur_Culture)

        ' check_lic rebuilds company, demo and validity flags from the saved setting and
        ' overwrites the decisions made above; after the jump to Ende it runs against the cleared
        ' setting.
        check_lic()
    End Sub

    ''' <summary>
    ''' Starts from a demo state and upgrades only if the settings licence decrypts, its date passes
    ''' and its fingerprint matches this machine; any exception returns to the demo state with a
    ''' message.
    ''' </summary>
    Public Sub check_lic()
        Dim cur_Culture As String = My.Application.Culture.Name
        Dim Schritt As Integer = 0
        My.Application.ChangeCulture("")
        Try

            _Company = "Demo - Version"
            _DemoVersion = True
            _licence_ok = False
            Dim _crypto As New clsCryptography
            Dim sData As String = ""


            ''############ ent-schlüssel ##################
            Dim bytes(0) As Byte
            Schritt = 1
            ' Text that is not valid Base64 throws here and is reported as step 1.
            Dim Lic_bytes As Byte() = Convert.FromBase64String(My.Settings.Lizenz)
            If _crypto.Decode(Lic_bytes, bytes, "LICENSE_KEY_PLACEHOLDER", clsCryptography.ALGO.RIJNDAEL, 4096) = True Then

                Schritt = 2
                Dim b As New IO.MemoryStream(bytes)
                Dim XPathDoc As New XPathDocument(b)
                Dim XPathNav As XPathNavigator = XPathDoc.CreateNavigator()
                ' Stays true once a settings licence has decrypted, whatever the later checks
                ' decide.
                _OnlineVersion = True
                Schritt = 3
                XPathNav.MoveToRoot()
                Schritt = 4
                Dim XPNavIter As XPathNodeIterator = XPathNav.Select("KS_Lic")
                Schritt = 5
                While (XPNavIter.MoveNext())
                    Dim XPNavClone As XPathNavigator = XPNavIter.Current.Clone()
                    Schritt = 6
                    XPNavClone.MoveToFirstChild()
                    Schritt = 7
                    Do
                        If XPNavClone.Name = "Info" Then
                            XPNavClone.MoveToFirstChild()
                            Do
                                Select Case XPNavClone.Name
                                    Case "Company"
                                        _Company = XPNavClone.Value
                                    Case "Variante"
                                        _lic_art = System.Enum.Parse(GetType(Dongle.Variante), XPNavClone.Value)
                                    Case "Dongel_SNR"
                                        _Dongel_SNR = XPNavClone.Value
                                    Case "ExpireDate"
                                        _expire_date = XPNavClone.Value
                                    Case "Fingerprint"
                                        _Fingerprint = XPNavClone.Value
                                End Select
                            Loop While (XPNavClone.MoveToNext())
                            XPNavClone.MoveToParent()
                        End If
                        If XPNavClone.Name = "Modul" Then
                            Dim _mod As New Modul
                            XPNavClone.MoveToFirstChild()
                            Do
                                Select Case XPNavClone.Name

                                    Case "Name"
                                        _mod.Name = XPNavClone.Value
                                    Case "Status"
                                        _mod.Modul_Status = XPNavClone.Value
                                End Select
                            Loop While (XPNavClone.MoveToNext())
                            XPNavClone.MoveToParent()
                            ' Existing entries are kept and not updated, so running after the
                            ' constructor or after create_lic does not throw on repeated names.
                            If _module.ContainsKey(_mod.Name) = False Then _module.Add(_mod.Name, _mod)
                        End If
                    Loop While (XPNavClone.MoveToNext())
                End While
                b.Close()
                '-------------------------------------
                Schritt = 8
                Dim _license_date As New Date
                ' An empty or unparseable date throws and is reported as step 8.
                _license_date = Date.Parse(_expire_date)
                Dim span As TimeSpan = New TimeSpan
                span = Now - _license_date


                ' A date in the future passes. A past date allows up to 5 whole days: 3.7 days
                ' truncates to 3 and passes, 6.2 truncates to 6 and fails, and _DemoVersion then
                ' stays true from the reset.
                If span.TotalDays > 0 Then
                    _Lizenz_expired_in_Days = Int(span.TotalDays)
                    If _Lizenz_expired_in_Days > 5 Then
                        _licence_ok = False
                    Else
                        _licence_ok = True
                        _DemoVersion = False
                    End If
                Else
                    _licence_ok = True
                    _DemoVersion = False

                End If

            Else
                _Company = "Demo - Version"
                _licence_ok = False
                _DemoVersion = True
            End If
            Schritt = 9
            ' Runs after the date check; a licence whose fingerprint differs from this machine's
            ' is demoted even if its date passed.
            If _Fingerprint <> FPrint Then
                _Company = "Demo - Version"
                _licence_ok = False
                _DemoVersion = True
            End If
            Schritt = 10


        Catch ex As Exception
            _Company = "Demo - Version"
            _DemoVersion = True
            _licence_ok = False
            Fehlermeldung = Schritt.ToString & " ---" & ex.Message
        Finally
            My.Application.ChangeCulture(cur_Culture)
        End Try

    End Sub


#End Region

#Region "EIGENSCHAFTEN"
    ''' <summary>
    ''' Reports a module's status only while the licence is ok; otherwise, or for an unknown name,
    ''' it returns nicht_freischalten.
    ''' </summary>
    Public ReadOnly Property get_Modul_Status(ByVal _mod_name As String) As Modul.Status

        Get
            If _module.ContainsKey(_mod_name) = True And _licence_ok = True Then
                Return _module(_mod_name).Modul_Status
            Else
                Return Modul.Status.nicht_freischalten
            End If
        End Get

    End Property

    ''' <summary>
    ''' Lists every loaded module regardless of status or licence validity.
    ''' </summary>
    Public Function get_list_of_Module_names() As List(Of String)

        Dim Liste As New List(Of String)
        For Each Eintrag As KeyValuePair(Of String, Modul) In _module
            Liste.Add(Eintrag.Key)
        Next
        Return Liste

    End Function
    ''' <summary>
    ''' Returns an empty list whenever the licence is not ok.
    ''' </summary>
    Public Function get_list_of_valid_Module_names() As List(Of String)

        Dim Liste As New List(Of String)
        For Each Eintrag As KeyValuePair(Of String, Modul) In _module
            If Eintrag.Value.Modul_Status = Modul.Status.Voll_Version And _licence_ok = True Then
                Liste.Add(Eintrag.Key)
            End If
        Next
        Return Liste

    End Function
    ''' <summary>
    ''' Unlike the full-version list, this ignores licence validity.
    ''' </summary>
    Public Function get_list_of_demo_Module_names() As List(Of String)

        Dim Liste As New List(Of String)
        For Each Eintrag As KeyValuePair(Of String, Modul) In _module
            If Eintrag.Value.Modul_Status = Modul.Status.Demo Then
                Liste.Add(Eintrag.Key)
            End If
        Next
        Return Liste

    End Function


    Public ReadOnly Property Lizenz_OK() As Boolean
        Get

            Return _licence_ok
        End Get

    End Property

    Public ReadOnly Property Company() As String
        Get
            Return _Company
        End Get

    End Property
    Public ReadOnly Property GetExpireDate() As String
        Get
            Return _expire_date
        End Get
    End Property

    ''' <summary>
    ''' With Hauptlizenz at full version the result is _DemoVersion. Otherwise the result is False
    ''' only when Messwertinterpolation is at full version and Hauptlizenz is not Demo, for example
    ''' when Hauptlizenz is absent. Because get_Modul_Status needs a valid licence, an invalid
    ''' licence always yields True.
    ''' </summary>
    Public ReadOnly Property IS_Demo_Version() As Boolean
        Get
            If get_Modul_Status("Hauptlizenz") = Modul.Status.Voll_Version Then
                Return _DemoVersion
            Else
                If get_Modul_Status("Messwertinterpolation") = Modul.Status.Voll_Version Then
                    If get_Modul_Status("Hauptlizenz") <> Modul.Status.Demo Then
                        Return False
                    End If

                End If
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property IS_Online_Version() As Boolean
        Get
            Return _OnlineVersion
        End Get
    End Property


    ''' <summary>
    ''' True only for the fixed-serial variant when the dongle's serial equals the licence serial.
    ''' </summary>
    Public ReadOnly Property DongleSN_Vergleich() As Boolean
        Get
            If _dongle.SerienNr = _Dongel_SNR And _lic_art = Dongle.Variante.DongleSNR Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Decided by the dongle object's ModulAbfrageArt, not by the licence variant.
    ''' </summary>
    Public ReadOnly Property DonglSN_Vergleichen() As Boolean
        Get
            If _dongle.ModulAbfrageArt = Dongle.Variante.DongleSNR Then



                Return True
            Else
                Return False

            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the dongle serial and 15 data words (dongle indices 1 to 15 into slots 0 to 14).
    ''' Errors are appended to Dongle.log in the user's application data and not rethrown, so a
    ''' partial read can remain. The API is not released here.
    ''' </summary>
    Public Sub initDongle()
        Try
            Dim returnValue As Short
            returnValue = Matrix.Init_MatrixAPI()
            Dim dng_Sernr As Integer = Matrix.Get_Dongle_SerNr
            _dongle.SerienNr = dng_Sernr
            For x As Integer = 0 To 14
                _dongle(x) = Matrix.Read_Dongle_Data(x + 1)
            Next x
        Catch ex As Exception
            Dim _LogFile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Dongle.log"

            My.Computer.FileSystem.WriteAllText(_LogFile, ex.Message, True)

        End Try
    End Sub

    ''' <summary>
    ''' Four random bytes become an Int32 with its sign bit masked off, then raised to at least 1,
    ''' so the range is 1 to Integer.MaxValue (a raw value of 0 becomes 1).
    ''' </summary>
    Private Shared Function Zufallszahl() As Integer
        Dim zufallBytes(3) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(zufallBytes)
        End Using
        Return Math.Max(1, BitConverter.ToInt32(zufallBytes, 0) And Integer.MaxValue)
    End Function

    ''' <summary>
    ''' Runs the same challenge as checkDongle but records each API return value in a text log and
    ''' returns that log instead of a verdict.
    ''' </summary>
    Public Function TestDongle() As String
        Dim protokoll As String = ""
        Dim returnValue As Short
        Dim sch As Integer

        Dim zufall(100) As Integer
        Dim result As Integer
        Dim randresult As Integer
        Dim count As Short

        Dim Data_App(2) As Integer
        Dim Data_Dng(15) As Integer

        Dim KeyData(4) As Integer
        Dim _sernr As Integer = 14152

        sch = 10
        result = 0
        randresult = 85
        KeyData(0) = 0
        KeyData(1) = 0
        KeyData(2) = 0
        KeyData(3) = 0

        ' Init Matrix
        returnValue = Matrix.Init_MatrixAPI()
        protokoll = protokoll & "InitMatrix: " & CInt(returnValue) & vbCrLf


        ' Zufallszahl erzeugen
        For i As Integer = 0 To 1
            zufall(i) = Zufallszahl()
        Next
        Data_Dng(0) = zufall(0)
        Data_Dng(1) = zufall(1)
        Data_App(0) = zufall(0)
        Data_App(1) = zufall(1)


        ' Anzahl der Dongle mit aktuellem SubFunctionPW ermitteln
        count = Matrix.Dongle_Count(randresult)
        protokoll = protokoll & "Dongle_Count: " & CInt(count) & vbCrLf

        ' Verschlüsselung Zufallszahl über Dongle

        protokoll = protokoll & "Data_dng vor: " & CInt(Data_Dng(0)) & vbCrLf

        ' The dongle encrypts Data_Dng in place; its first word is logged before and after.
        returnValue = Matrix.Dongle_EncryptData(_sernr, Data_Dng, count, CShort(randresult))
        protokoll = protokoll & "Ret Dongle_EncryptData: " & CInt(returnValue) & vbCrLf

        protokoll = protokoll & "Data_dng nach: " & CInt(Data_Dng(0)) & vbCrLf

        ' Verschlüsselung Zufallszahl über App
        MxTea.MxApp_Encrypt(Data_App, KeyData)

        protokoll = protokoll & "data check: " & CInt(Data_App(0)) & " / " & CInt(Data_Dng(0)) & vbCrLf

        ' The constant 10 is encrypted both ways for the log. The second words already hold
        ' results from the first round, so both sides only agree if that round matched.
        Data_App(0) = 10
        MxTea.MxApp_Encrypt(Data_App, KeyData)
        protokoll = protokoll & "10 über App: " & CInt(Data_App(0)) & vbCrLf

        Data_Dng(0) = 10
        returnValue = Matrix.Dongle_EncryptData(_sernr, Data_Dng, count, CShort(randresult))
        protokoll = protokoll & "10 über Dongle: " & CInt(Data_Dng(0)) & vbCrLf
        ' Verschlüsselte Daten vergleichen


        If Data_App(0) = Data_Dng(0) Then
            result = 1
        End If


        ' The API is released before returning, as checkDongle does on its normal path.
        returnValue = Matrix.Release_MatrixAPI()
        Return protokoll
    End Function

    ''' <summary>
    ''' Challenge-response: the same random pair is encrypted by the dongle and by MxTea in the
    ''' application, and equal first words mean a matching dongle. Any exception returns False.
    ''' Being Shared, it is called without an instance.
    ''' </summary>
    Public Shared Function checkDongle() As Boolean
        Try
            Dim returnValue As Short
            Dim sch As Integer

            Dim zufall(100) As Integer
            Dim result As Integer
            Dim randresult As Integer
            Dim count As Short

            Dim Data_App(2) As Integer
            Dim Data_Dng(15) As Integer

            Dim KeyData(4) As Integer
            Dim _sernr As Integer = 14152

            sch = 10
            result = 0
            randresult = 85
            KeyData(0) = 0
            KeyData(1) = 0
            KeyData(2) = 0
            KeyData(3) = 0

            ' Init Matrix
            returnValue = Matrix.Init_MatrixAPI()

            ' Zufallszahl erzeugen
            For i As Integer = 0 To 1
                zufall(i) = Zufallszahl()
            Next
            Data_Dng(0) = zufall(0)
            Data_Dng(1) = zufall(1)
            Data_App(0) = zufall(0)
            Data_App(1) = zufall(1)


            ' Anzahl der Dongle mit aktuellem SubFunctionPW ermitteln
            count = Matrix.Dongle_Count(randresult)

            ' Verschlüsselung Zufallszahl über Dongle

            returnValue = Matrix.Dongle_EncryptData(_sernr, Data_Dng, count, CShort(randresult))

            ' Verschlüsselung Zufallszahl über App
            MxTea.MxApp_Encrypt(Data_App, KeyData)

            ' Verschlüsselte Daten vergleichen


            If Data_App(0) = Data_Dng(0) Then
                result = 1
            End If


            returnValue = Matrix.Release_MatrixAPI()

            If result = 1 Then
                Return True
            Else
                Return False

            End If
        Catch ex As Exception
            Return False
        End Try
    End Function



    Public Sub ShowLicInfo()
        ' Any window held in Licform is closed before a new one is built.
        If Not (IsNothing(Licform)) Then Licform.Close()
        Dim myValidation As New Modul_Validation("/MAPANDGIS")

        Licform = New Form

        Dim mylabel_13 As New Label
        Dim mylabel_22 As New Label

        Dim myLabel_png As New Label

        mylabel_13.Left = 40
        mylabel_13.Height = 40
        mylabel_13.Text = "Manufacturer: "

        mylabel_13.Left = 40
        mylabel_13.Height = 50
        mylabel_13.Text = "Licence File: "
        Dim _pic As New PictureBox
        Dim _picName As New ComboBox
        _picName.Visible = False
        _picName.Name = "CBox"
        _picName.Items.Clear()
        If _picName.Items.Count > 0 Then _picName.SelectedIndex = 0 Else Exit Sub

        _pic.Name = "PicBox"
        _pic.SizeMode = PictureBoxSizeMode.Zoom

        If My.Computer.FileSystem.FileExists(_picName.Items.Item(0)) = False Then Exit Sub

        ' The window width becomes 500 and the height is scaled by the same factor, keeping the
        ' aspect ratio; a 1000x600 image gives a factor of 2 and a 500x300 window.
        Dim _fak As Double
        Dim curWidth As Integer = _pic.Image.Width
        _fak = curWidth / 500
        Licform.Width = curWidth / _fak
        Licform.Height = _pic.Image.Height / _fak

        Licform.Text = "Picture: " & _picName.Items.Item(0)


        Licform.FormBorderStyle = FormBorderStyle.Sizable
        Licform.MaximizeBox = False
        Licform.MinimizeBox = False
        Licform.StartPosition = FormStartPosition.CenterScreen
        Licform.Controls.Add(_picName)

        Licform.Controls.Add(_pic)

        ' KeyPreview lets the form receive key events before its child controls do.
        Licform.KeyPreview = True
        _pic.Dock = DockStyle.Fill

        Licform.Tag = "PictureFenster"

        Licform.Show()

    End Sub


#End Region

End Class
