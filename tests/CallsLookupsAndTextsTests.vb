Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit

' Jobs seen by use: TAPI 3 connect, a missed SIP call, the incoming-call popup, the web locator,
' several synced books (ODBC through unixODBC's SQLite driver, LDAP through slapd, both on this machine),
' the Info page title and the language table.
Public Class CallsLookupsAndTextsTests

    ' TAPI 3 (CTI_TAPI): Connect creates and initializes goTAPI on the TAPI 3 address and the status counts as
    ' connected. A dial from the To field gets a call tab that shows the call in progress, then connected when
    ' the far end answers; Down clears it and the tab goes. An incoming call's tab alerts, Answer connects it.
    <Fact>
    Public Sub Tapi3_ConnectDialAnswerClear_ThroughTheCallTab()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, SettingsBS, protocolvar, ConnectInfo, goTAPI, goTSAPI, appPath}
        Try
            SettingsBS = New clsStructINISettings With {.devicevar = "201", .Jabra = False}
            protocolvar = enumProtocol.CTI_TAPI
            CreateProgramObjects()
            ConnectInfo = New strucConnectInfo With {.BSServerconnected = True}
            goTAPI = Nothing
            Dim handle As IntPtr = MainWindow.Handle ' the TAPI events reach the form through Invoke

            MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
            Assert.NotNull(goTAPI)
            Assert.True(ConnectInfo.AllConnected)

            MainWindow.PhoneRichtTextTo.Text = "0456"
            MainWindow.PhoneControlToolStrip_Up.PerformClick()
            Dim call1 As AllCommunications.clsCommunication = Tapi3Call(AllCommunications.enumConnectionState.Initiate)
            Assert.Equal("0456", call1.Tab.Text)
            Assert.Same(call1, Tapi3Call(AllCommunications.enumConnectionState.Connected))
            MainWindow.PhoneControlToolStrip_Down.PerformClick()
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))

            TAPI3Lib.TAPIClass.CallIn("0301234567")
            Dim call2 As AllCommunications.clsCommunication = Tapi3Call(AllCommunications.enumConnectionState.Alerting)
            Assert.Equal("0301234567", call2.Tab.Text)
            MainWindow.PhoneControlToolStrip_Up.PerformClick()
            Assert.Same(call2, Tapi3Call(AllCommunications.enumConnectionState.Connected))
            MainWindow.PhoneControlToolStrip_Down.PerformClick()
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
        Finally
            Try
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
            Catch
            End Try
            AutoStart_Timer.Stop()
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : SettingsBS = saved(6) : protocolvar = saved(7) : ConnectInfo = saved(8) : goTAPI = saved(9)
            goTSAPI = saved(10) : appPath = saved(11)
        End Try
    End Sub

    ' The only call, once its tab shows the state.
    Private Shared Function Tapi3Call(ByVal state As AllCommunications.enumConnectionState) As AllCommunications.clsCommunication
        Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 1 AndAlso CType(CType(Communications.colCommunications(1), AllCommunications.clsCommunication).Tab.Tag, strucButtonTag).ConnectionState = state))
        Return Communications.colCommunications(1)
    End Function

    ' SIP: a caller that hangs up (CANCEL) while the call rings leaves a missed call in the journal.
    <Fact>
    Public Sub Sip_CallerHangsUpWhileRinging_IsJournaledAsMissed()
        CallFromSipp(SippCancelScenario, Sub(ringing) Assert.NotNull(ringing), "0301234567", "4")
    End Sub

    ' sipp runs the scenario against the SIP stack; act gets the ringing call; once sipp has ended well, the journal's
    ' first row of the number gets the status.
    Private Shared Sub CallFromSipp(ByVal scenario As String, ByVal act As Action(Of AllCommunications.clsCommunication), ByVal number As String, ByVal status As String)
        Dim dir As String = NewTempDir()
        File.WriteAllText(dir & "scenario.xml", scenario)
        SipCallTests.RunWithSipStack(FreeUdpPort(1),
            Sub(localPort)
                Journal_GridCreate()
                Using sipp As New SipCallTests.Sipp("-sf " & dir & "scenario.xml -s 100 -m 1 127.0.0.1:" & localPort, FreeUdpPort(1))
                    act(SipCallTests.WaitForCall(AllCommunications.enumConnectionState.Alerting))
                    Assert.Equal(0, sipp.WaitExit())
                    Dim row As DataGridViewRow = Nothing
                    Assert.True(PumpUntil(Function()
                                              row = MainWindow.JournalGridView.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CStr(r.Cells(7).Value) = number)
                                              Return row IsNot Nothing AndAlso CStr(row.Cells(17).Value) = status
                                          End Function))
                End Using
            End Sub)
        Directory.Delete(dir, True)
    End Sub

    ' sipp's INVITE from the caller's number, the start of each scenario.
    Private Shared Function SippInvite(ByVal caller As String) As String
        Return ("<send retrans=""500""><![CDATA[" & vbLf &
        "INVITE sip:[service]@[remote_ip]:[remote_port] SIP/2.0" & vbLf & "Via: SIP/2.0/[transport] [local_ip]:[local_port];branch=[branch]" & vbLf &
        "From: <sip:#@[local_ip]:[local_port]>;tag=[call_number]" & vbLf & "To: <sip:[service]@[remote_ip]:[remote_port]>" & vbLf &
        "Call-ID: [call_id]" & vbLf & "CSeq: 1 INVITE" & vbLf & "Contact: sip:#@[local_ip]:[local_port]" & vbLf &
        "Max-Forwards: 70" & vbLf & "Content-Type: application/sdp" & vbLf & "Content-Length: [len]" & vbLf & vbLf &
        "v=0" & vbLf & "o=user1 53655765 2353687637 IN IP4 [local_ip]" & vbLf & "s=-" & vbLf & "c=IN IP4 [media_ip]" & vbLf & "t=0 0" & vbLf &
        "m=audio [media_port] RTP/AVP 0" & vbLf & "a=rtpmap:0 PCMU/8000" & vbLf & "]]></send>").Replace("#", caller)
    End Function

    ' sipp calls, waits for the ringing and hangs up with CANCEL.
    Private Shared ReadOnly SippCancelScenario As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><scenario name=""cancel"">" &
        SippInvite("0301234567") &
        "<recv response=""100"" optional=""true""/><recv response=""180""/><pause milliseconds=""1000""/>" &
        "<send><![CDATA[" & vbLf &
        "CANCEL sip:[service]@[remote_ip]:[remote_port] SIP/2.0" & vbLf & "Via: SIP/2.0/[transport] [local_ip]:[local_port];branch=[branch-2]" & vbLf &
        "From: <sip:0301234567@[local_ip]:[local_port]>;tag=[call_number]" & vbLf & "To: <sip:[service]@[remote_ip]:[remote_port]>" & vbLf &
        "Call-ID: [call_id]" & vbLf & "CSeq: 1 CANCEL" & vbLf & "Max-Forwards: 70" & vbLf & "Content-Length: 0" & vbLf & vbLf & "]]></send>" &
        "<recv response=""200""/><recv response=""487""/>" &
        "<send><![CDATA[" & vbLf &
        "ACK sip:[service]@[remote_ip]:[remote_port] SIP/2.0" & vbLf & "Via: SIP/2.0/[transport] [local_ip]:[local_port];branch=[branch-4]" & vbLf &
        "From: <sip:0301234567@[local_ip]:[local_port]>;tag=[call_number]" & vbLf & "To: <sip:[service]@[remote_ip]:[remote_port]>[peer_tag_param]" & vbLf &
        "Call-ID: [call_id]" & vbLf & "CSeq: 1 ACK" & vbLf & "Content-Length: 0" & vbLf & vbLf & "]]></send></scenario>"

    ' SIP: an incoming call that is answered keeps its number in the journal; the caller's ACK has no Contact.
    <Fact>
    Public Sub Sip_AnsweredCall_IsJournaledWithItsNumber()
        CallFromSipp(SippAnswerScenario, Sub(ringing) Phone_Command("ANSWER", ringing), "1004", "2")
    End Sub

    ' sipp calls from 1004, is answered, sends its ACK without a Contact and hangs up.
    Private Shared ReadOnly SippAnswerScenario As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><scenario name=""answer"">" &
        SippInvite("1004") &
        "<recv response=""100"" optional=""true""/><recv response=""180""/><recv response=""200"" rrs=""true""/>" &
        "<send><![CDATA[" & vbLf &
        "ACK [next_url] SIP/2.0" & vbLf & "Via: SIP/2.0/[transport] [local_ip]:[local_port];branch=[branch]" & vbLf &
        "From: <sip:1004@[local_ip]:[local_port]>;tag=[call_number]" & vbLf & "To: <sip:[service]@[remote_ip]:[remote_port]>[peer_tag_param]" & vbLf &
        "Call-ID: [call_id]" & vbLf & "CSeq: 1 ACK" & vbLf & "Content-Length: 0" & vbLf & vbLf & "]]></send><pause milliseconds=""1000""/>" &
        "<send><![CDATA[" & vbLf &
        "BYE [next_url] SIP/2.0" & vbLf & "Via: SIP/2.0/[transport] [local_ip]:[local_port];branch=[branch]" & vbLf &
        "From: <sip:1004@[local_ip]:[local_port]>;tag=[call_number]" & vbLf & "To: <sip:[service]@[remote_ip]:[remote_port]>[peer_tag_param]" & vbLf &
        "Call-ID: [call_id]" & vbLf & "CSeq: 2 BYE" & vbLf & "Content-Length: 0" & vbLf & vbLf & "]]></send><recv response=""200""/></scenario>"

    ' A missed call's status reads "missed" in the journal, its filter and its export.
    <Fact>
    Public Sub Journal_MissedCallStatus_ReadsMissed()
        Dim saved() As Object = {SettingsBS, appPath}
        Try
            SettingsBS = New clsStructINISettings With {.resvar = 0}
            appPath = BuildDir & Path.DirectorySeparatorChar
            read_resource()
            Assert.Equal("missed", JournalGetValue_Status(enumJournalTypFine.CallMissed, enumJournalStatus.Missed))
        Finally
            SettingsBS = saved(0) : appPath = saved(1)
        End Try
    End Sub

    ' Journal CSV export: each column name of the header stands in quotes of its own, the e-mail column's too.
    <Fact>
    Public Sub JournalCsvExport_HeaderFieldsEachQuoted()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, SettingsBS, appPath}
        Dim file As String = NewTempDir() & "journal.csv"
        Try
            SettingsBS = New clsStructINISettings
            CreateProgramObjects()
            export_journal_csv(file)
            Assert.Matches("^""[^""]+""(,""[^""]+"")+$", IO.File.ReadAllText(file))
        Finally
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3)
            gDevice = saved(4) : gBuddy = saved(5) : SettingsBS = saved(6) : appPath = saved(7)
        End Try
    End Sub

    ' The incoming-call popup: no empty logo picture lies over the caller's name and number.
    <Fact>
    Public Sub Popup_NoEmptyPictureLiesOverTheCallerData()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, appPath}
        Dim popup As PopupAlertingCallForm = Nothing
        Try
            CreateProgramObjects()
            ' A ringing call, for which the popup stays open.
            Dim ringing As New AllCommunications.clsCommunication With {.CommTyp = AllCommunications.enumCommTyp.PhoneCall}
            ringing.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
            Communications.colCommunications.Add(ringing)
            popup = New PopupAlertingCallForm With {.AlertingCommunication = ringing}
            popup.UserDataDisplay1.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "0301234567"}, False)
            ' Shown as the program shows it (clsTSAPI.CallDataAnalyse2.vb).
            popup.SmoothVisibility.ChangeVisibilty(popup, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
            PumpUntil(Function() False, 1)
            Dim data As Drawing.Rectangle = popup.RectangleToClient(popup.UserDataDisplay1.RectangleToScreen(popup.UserDataDisplay1.ClientRectangle))
            For Each c As Control In popup.Controls
                If c.Visible AndAlso TypeOf c Is PictureBox AndAlso CType(c, PictureBox).Image Is Nothing Then Assert.False(c.Bounds.IntersectsWith(data), c.Bounds.ToString)
            Next
        Finally
            If popup IsNot Nothing Then popup.Dispose()
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : appPath = saved(6)
        End Try
    End Sub

    ' Web locator: a name with a comma, as a directory lists it, comes back as it is; a directory that
    ' gives first and family name apart gives each record's own.
    <Fact>
    Public Sub WebLocator_KeepsCommasInsideFields()
        Dim page As String = "<html><body><!-- Treffer Eintraege --><table><tr><td class=""col1""><a title=""Mustermann, Erika"">E</a></td>" &
            "<td class=""col2"">Hauptstr. 1</td><td class=""col3"">10115 Berlin</td><td class=""col4"">030 1234567</td></tr></table></body></html>"
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        Dim requests As Integer = 0
        ' The directory behind a proxy on this machine: every request gets the page.
        Serve(listener, Sub(stream)
                            requests += 1
                            Dim body() As Byte = Text.Encoding.UTF8.GetBytes(page)
                            Dim head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/html" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                            stream.Write(head, 0, head.Length)
                            stream.Write(body, 0, body.Length)
                        End Sub)
        Dim savedProxy As IWebProxy = WebRequest.DefaultWebProxy
        Try
            WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
            Dim contacts As ArrayList = GetContactMain("0301234567", "")
            Assert.True(contacts.Count = 1, requests & " request(s), " & contacts.Count & " contact(s)")
            Assert.Equal("Mustermann, Erika", CType(contacts(0), clsNavigate.clsContact).NameTotal)
            ' A Danish directory's records: each gives its own family and first name.
            page = "<html><body>" & String.Concat({"Erika|Mustermann|33123456", "Max|Muster|33654321"}.Select(Function(r) String.Format(
                "<div class=""section-left""><span class=""given-name"">{0}</span> <span class=""family-name"">{1}</span><a href=""callto:{2}"">{2}</a>" &
                "<span class=""street-address"">Vej 1</span><span class=""postal-code"">1000</span><span class=""locality"">Kobenhavn</span></div>", r.Split("|"c)))) & "</body></html>"
            contacts = GetContactMain("33123456", "DK")
            Assert.Equal({"Mustermann Erika", "Muster Max"}, contacts.Cast(Of clsNavigate.clsContact).Select(Function(c) c.NameTotal))
            ' A French directory's page with its head: the first record is found too.
            page = "<html><head><title>118 218</title></head><body>" & String.Concat({"Dupont Jean|01 23 45 67 89", "Martin Anne|01 98 76 54 32"}.Select(Function(r) String.Format(
                "<div class=""infosPermanentes""><p class=""phoneResultat"">{1}</p><a class=""nomResultat"">{0}</a><span class=""adresseResultat"">1 rue X</span></div>", r.Split("|"c)))) & "</body></html>"
            contacts = GetContactMain("0123456789", "FR")
            Assert.Equal({"Dupont Jean", "Martin Anne"}, contacts.Cast(Of clsNavigate.clsContact).Select(Function(c) c.NameTotal))
            ' An Austrian name that the first directory doesn't find: the second one gets it encoded once.
            page = "<html><body></body></html>"
            GetContactMain("Max Muster", "AT")
            Assert.Contains("lastname=Max+Muster&", ServedRequestLine)
        Finally
            WebRequest.DefaultWebProxy = savedProxy
            listener.Stop()
        End Try
    End Sub

    ' An LDAP and an ODBC book that sync at start both load: the next book starts only when the worker is
    ' done, also when a load outlasts the three seconds that the start of the next one waits. The ODBC
    ' data source is listed for the book's settings, and the kind set for its phone field is kept.
    <Fact>
    Public Sub SyncedBooks_LdapAndOdbc_BothLoad()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, appPath, appPathData, SettingsBS, colPhonebooksToBeInitialize, gStartUp, Environment.GetEnvironmentVariable("ODBCINI")}
        Dim dir As String = NewTempDir()
        Dim slapd As Process = Nothing
        Try
            ' slapd on a free port with two people.
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Dim ldapPort As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            Directory.CreateDirectory(dir & "db")
            File.WriteAllText(dir & "slapd.conf", String.Join(vbLf, "include /etc/ldap/schema/core.schema", "include /etc/ldap/schema/cosine.schema",
                "include /etc/ldap/schema/inetorgperson.schema", "modulepath /usr/lib/ldap", "moduleload back_mdb", "database mdb",
                "suffix ""dc=example,dc=org""", "directory " & dir & "db", "access to * by * read") & vbLf)
            File.WriteAllText(dir & "data.ldif", String.Join(vbLf, "dn: dc=example,dc=org", "objectClass: dcObject", "objectClass: organization", "o: Example", "dc: example", "",
                "dn: cn=Erika Mustermann,dc=example,dc=org", "objectClass: inetOrgPerson", "cn: Erika Mustermann", "sn: Mustermann", "telephoneNumber: 0301234567", "",
                "dn: cn=Max Muster,dc=example,dc=org", "objectClass: inetOrgPerson", "cn: Max Muster", "sn: Muster", "telephoneNumber: 0897654321") & vbLf)
            Process.Start(New ProcessStartInfo("slapadd", "-f " & dir & "slapd.conf -l " & dir & "data.ldif") With {.UseShellExecute = False}).WaitForExit()
            slapd = Process.Start(New ProcessStartInfo("slapd", "-d 0 -f " & dir & "slapd.conf -h ldap://127.0.0.1:" & ldapPort & "/") With {.UseShellExecute = False, .RedirectStandardError = True})
            slapd.BeginErrorReadLine()
            ' An SQLite database through unixODBC's SQLite3 driver, with 2000 rows: its load takes longer than 3 s.
            File.WriteAllText(dir & "odbc.ini", "[SyncedContacts]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & dir & "contacts.db" & vbLf)
            Environment.SetEnvironmentVariable("ODBCINI", dir & "odbc.ini")
            Using conn As New Data.Odbc.OdbcConnection("DSN=SyncedContacts")
                conn.Open()
                For Each sql As String In {"CREATE TABLE staff(name TEXT, phone TEXT)",
                                           "INSERT INTO staff WITH RECURSIVE c(x) AS (SELECT 1 UNION ALL SELECT x + 1 FROM c WHERE x < 2000) SELECT 'Staff ' || x, '0711' || x FROM c"}
                    Using cmd As New Data.Odbc.OdbcCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            ' The data sources that the Preferences' ODBC box drops down.
            Assert.Contains("SyncedContacts", modLotusNotes.ODBCGetList(True).Cast(Of String))

            appPathData = dir
            SettingsBS = New clsStructINISettings
            CreateProgramObjects()
            File.WriteAllText(dir & "SolvoLio.ini", String.Join(vbCrLf,
                "Phonebook=Directory", "_Active=yes", "_SourceType=7", "_LDAPServerName=127.0.0.1", "_LDAPPort=" & ldapPort, "_LDAPDN=dc=example,dc=org",
                "_LDAPUser=(EMPTY)", "_FieldName1=cn", "_FieldPhone=telephoneNumber",
                "Phonebook=Staff", "_Active=yes", "_SourceType=14", "_ODBCName=SyncedContacts", "_ODBCTable=staff", "_FieldName1=name", "_FieldPhone=phone||3"))
            read_ini_BS("SolvoLio.ini", False, False)
            Start_LoadAllPhonebooks()
            Start_LoadAsychPhonebooks()

            Dim ldapBook As AllPhoneBooks.strucPhonebook = Books.colPhonebooks.Cast(Of AllPhoneBooks.strucPhonebook).First(Function(b) b.Name = "Directory")
            Dim odbcBook As AllPhoneBooks.strucPhonebook = Books.colPhonebooks.Cast(Of AllPhoneBooks.strucPhonebook).First(Function(b) b.Name = "Staff")
            Assert.True(PumpUntil(Function() ldapBook.DataGrid.Rows.Count = 2 AndAlso odbcBook.DataGrid.Rows.Count = 2000 AndAlso Not MainWindow.OutlookAddressListBackGroundWorker.IsBusy, 60),
                        ldapBook.DataGrid.Rows.Count & " / " & odbcBook.DataGrid.Rows.Count)
            Assert.Equal(AllPhoneBooks.enumAttribute.Mobile, CType(odbcBook.DataGrid.Rows(0).Tag, AllPhoneBooks.strucPhonebookData).Attribute)
        Finally
            If slapd IsNot Nothing Then EndProcess(slapd)
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : appPath = saved(6) : appPathData = saved(7) : SettingsBS = saved(8) : colPhonebooksToBeInitialize = saved(9)
            gStartUp = saved(10)
            Environment.SetEnvironmentVariable("ODBCINI", saved(11))
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' The Preferences dialog's Info page shows its title as every other page does.
    <Fact>
    Public Sub Preferences_InfoPage_HasItsTitle()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, appPath, SettingsBS}
        Try
            SettingsBS = New clsStructINISettings With {.resvar = 0}
            CreateProgramObjects()
            OpenPropertiesWindow()
            PropertiesWindow.SelectNodeWithTag("PRESENCEINFO")
            Assert.Contains(PropertiesWindow.Panel_PresenceInfo.Controls.OfType(Of Label), Function(l) l.Visible AndAlso l.Text = PropertiesWindow.TreeView1.SelectedNode.Text)
        Finally
            If PropertiesWindow IsNot Nothing Then PropertiesWindow.Dispose()
            PropertiesWindow = Nothing
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : appPath = saved(6) : SettingsBS = saved(7)
        End Try
    End Sub

    ' Preferences, tones: the test button plays the selected busy tone, also one of two 375 ms parts (Australia).
    <Fact>
    Public Sub Preferences_ToneTest_PlaysTheBusyTone()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, appPath, SettingsBS, goTones}
        Dim tones As PropertiesTonesForm = Nothing
        Try
            SettingsBS = New clsStructINISettings With {.resvar = 0, .strCountryCode = "61"}
            CreateProgramObjects()
            goTones = New clsTones
            goTones.InitiateTonesVariable()
            tones = New PropertiesTonesForm
            tones.Show()
            tones.cboTones.SelectedIndex = 1
            tones.cmdTest.PerformClick()
            Assert.True(goTones.isPlaying)
        Finally
            goTones.StopPlay()
            If tones IsNot Nothing Then tones.Dispose()
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : appPath = saved(6) : SettingsBS = saved(7) : goTones = saved(8)
        End Try
    End Sub

    ' The language table shows the user no placeholder: no "Message NNN", no control or function name (such as "Help Trace",
    ' "Bottom Close").
    <Fact>
    Public Sub LanguageTable_HasNoPlaceholders()
        Dim text As String = File.ReadAllText(Path.Combine(BuildDir, "SolvoLio.rc"))
        Assert.DoesNotMatch("""(Message \d+|Node|Text Label Corner|Journal Get Value Status|CMS Journal Export|Err Text|Str Name|Mod SMS FAX|Tab Pages|Columns|Text Col\d|[\w ]*(Tool Strip Menu Item|Label|Button Text)|(Help|View|Bottom|Comm Strip\d|Journal Get|Pstr|Balloon Tip|Phone|Buddylist|Tray|Status|Feature Edit) [A-Z][\w ]*)( xx\d)*""", text)
    End Sub

    ' Texts on screen read once and as their use wants: no ":", "..." or "IP " twice where the code adds its own,
    ' the close-key box's first choice "never", the no-answer boxes without "on busy", View > Functions' mailbox item named
    ' as its button, a text for the call card's link when you are the caller; no German word, doubled word or "...:";
    ' the To Phone page's tone labels "DTMF - Intern:".
    <Fact>
    Public Sub ScreenTexts_ReadOnceAndAsTheirUseWants()
        Dim saved() As Object = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, SettingsBS, appPath, oTCPConnection}
        Try
            SettingsBS = New clsStructINISettings With {.resvar = 0}
            CreateProgramObjects()
            oTCPConnection = New clsTCPConnection
            OpenPropertiesWindow()
            Dim texts As New List(Of String)
            For Each form As Form In {MainWindow, PropertiesWindow}
                For Each field As Reflection.FieldInfo In form.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                    Dim value As Object = field.GetValue(form)
                    If TypeOf value Is Control OrElse TypeOf value Is ToolStripItem Then texts.Add(field.Name & "=" & CStr(value.Text))
                Next
            Next
            texts.Add(arrRes(0, 984) & vbLf & arrRes(0, 1101))
            Assert.DoesNotMatch("::|\.{6}|\.\.\.:|IP IP|\b(\w{4,}) +\(?\1|(?i)\b(enddatum|wochentag|montag|dienstag|mittwoch|donnerstag|freitag|samstag|sonntag|benutzt|ausrichtung|anrufer|umleitung|angerufene|kundennummer|links|rechts|typ)\b", String.Join(vbLf, texts))
            Assert.Equal(arrRes(0, 34), PropertiesWindow.Phone_cboClose.Items(0))
            Assert.DoesNotContain(arrRes(0, 202), MainWindow.Diversion_chkNoAnswerIntern.Text)
            Assert.Equal(MainWindow.Comm_Strip1Mailbox.Text, MainWindow.Toolbar_Strip1Mailbox.Text)
            Assert.NotEqual("", arrRes(0, 1025))
            Assert.StartsWith("DTMF - ", PropertiesWindow.Phone_lblInternal.Text)
        Finally
            If PropertiesWindow IsNot Nothing Then PropertiesWindow.Dispose()
            PropertiesWindow = Nothing
            MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
            gBuddy = saved(5) : SettingsBS = saved(6) : appPath = saved(7) : oTCPConnection = saved(8)
        End Try
    End Sub

End Class
