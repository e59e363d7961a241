Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Four jobs in-process, joined as the program joins them: the call journal (TSAPI event path, saved and
' read back), the built-in web server, buddy presence from the BS server's EVSTATUPD lines and the
' update check. The globals are set up as MainApplication (modMain.vb) sets them, per test; Dispose
' puts the previous ones back. Servers run on 127.0.0.1, started here. Needs xvfb-run under Mono.
Public Class JobsTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, Books, Buddies, Communications, gDevice, gBuddy,
        SettingsBS, appPathData, colPhonebooksToBeInitialize, gcolBuddyGroups, firsttimerun, goTSAPI, oTCPConnection,
        WebServer, UpdateWindow, strResponseKey, settingsreadfinished, BSServerNotAllowed, ConnectInfo, protocolvar, appPath}

    Public Sub New()
        ' The program folder ends with a separator, as the program's own BaseDirectory does (the test domain's does not).
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.DetectBroadcastAddress = "127.0.0.1", .IntWebLookup = False,
            .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False}
        colPhonebooksToBeInitialize = New Collection
        gcolBuddyGroups = New Collection
        firsttimerun = False
        goTSAPI = New clsTSAPI
        CreateProgramObjects()
        BuddyWindow = New BuddyForm
        File.WriteAllText(dataDir & "Team.csv", "Anna Miller,0891234567,id1,anna@example.org,2" & vbCrLf &
                          "Carl Berg,0897654321,id2,,1" & vbCrLf, Encoding.Unicode)
        File.WriteAllText(dataDir & "BusinessPhone.csv", "Eve Stone;201;id3;;5;;PBX1" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The windows are left undisposed: disposing MainForm ends the process (Main_Disposed).
        MainWindow = saved(0) : BuddyWindow = saved(1) : Books = saved(2) : Buddies = saved(3)
        Communications = saved(4) : gDevice = saved(5) : gBuddy = saved(6) : SettingsBS = saved(7)
        appPathData = saved(8) : colPhonebooksToBeInitialize = saved(9) : gcolBuddyGroups = saved(10)
        firsttimerun = saved(11) : goTSAPI = saved(12) : oTCPConnection = saved(13) : WebServer = saved(14)
        UpdateWindow = saved(15) : strResponseKey = saved(16) : settingsreadfinished = saved(17)
        BSServerNotAllowed = saved(18) : ConnectInfo = saved(19) : protocolvar = saved(20) : appPath = saved(21)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' Settings with the own CSV book Team.csv, read and loaded as at start.
    Private Sub LoadTeamBook()
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv"))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()
    End Sub

    ' A call as the TSAPI/TAPI event handlers report it: each state goes through goTSAPI.CallDataAnalyse.
    ' An answered call and one that only rang become journal rows (name from the phone book, number,
    ' status answered/missed); write_journal saves them to JOURNAL.TXT and read_journal (next start)
    ' shows them again.
    <Fact>
    Public Sub CallsEndInTheJournalWhichIsSavedAndReadBack()
        LoadTeamBook()
        Journal_GridCreate()
        RunCall(4711, "0891234567", AllCommunications.enumConnectionState.Alerting, AllCommunications.enumConnectionState.Connected,
                AllCommunications.enumConnectionState.Idle)
        RunCall(4712, "0897654321", AllCommunications.enumConnectionState.Alerting, AllCommunications.enumConnectionState.Idle)
        Assert.Equal(0, Communications.colCommunications.Count)
        CheckJournal()

        write_journal()
        Dim lines() As String = File.ReadAllLines(dataDir & "JOURNAL.TXT")
        Assert.Equal(2, lines.Length)
        MainWindow.JournalGridView.Rows.Clear()
        read_journal()
        CheckJournal()
    End Sub

    Private Sub RunCall(ByVal id As Integer, ByVal number As String, ByVal ParamArray states() As AllCommunications.enumConnectionState)
        Dim comm As New AllCommunications.clsCommunication
        comm.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
        comm.CallData.CTI_CallID = id
        comm.CallData.CTI_Caller = number
        comm.CallData.MessageType = "EVSTATUPD"
        Communications.AddCommunication(comm)
        For Each state As AllCommunications.enumConnectionState In states
            ' The TSAPI stack keeps the state before the last one (clsTSAPI.BufferAnalyse.vb): a call that ends from ringing is missed.
            If state = AllCommunications.enumConnectionState.Idle And states.Length = 2 Then comm.CallData.CTI_LastCallState = AllCommunications.enumCallStates.ctiCallBegin
            comm.CallData.ConnectionState = state
            goTSAPI.CallDataAnalyse(1, comm, gDevice)
        Next
    End Sub

    ' One row per call: number (cell 7), name (cell 8), status ID (cell 17), incoming.
    Private Sub CheckJournal()
        Dim rows As New Dictionary(Of String, DataGridViewRow)
        For Each row As DataGridViewRow In MainWindow.JournalGridView.Rows
            rows.Add(CStr(row.Cells(7).Value), row)
        Next
        Assert.Equal(2, rows.Count)
        Assert.Contains("Anna Miller", CStr(rows("0891234567").Cells(8).Value))
        Assert.Contains("Carl Berg", CStr(rows("0897654321").Cells(8).Value))
        Assert.Equal(CInt(modJournal.enumJournalStatus.Answered), CInt(Val(rows("0891234567").Cells(17).Value)))
        Assert.Equal(CInt(modJournal.enumJournalStatus.Missed), CInt(Val(rows("0897654321").Cells(17).Value)))
        For Each row As DataGridViewRow In rows.Values
            Assert.Equal(modJournal.enumJournalTypFine.CallIn, CType(row.Tag, modJournal.clsJournalTag).JournalData.TypFine)
        Next
    End Sub

    ' The web server as start-up starts it (Start_WebServer with WebServer on and a port): a phone-book
    ' search and the journal page come back as HTML; switched off again (Start_WebServer with the
    ' setting off, which kills the running one) the port is closed, while a connection it took before
    ' is still answered.
    <Fact>
    Public Sub WebServerServesSearchAndJournalUntilSwitchedOff()
        LoadTeamBook()
        Journal_GridCreate()
        JournalAddJournalData(New modJournal.clsJournalData With {.Name = "Carl Berg", .Number = "0897654321",
            .TypFine = modJournal.enumJournalTypFine.CallOut, .StatusID = modJournal.enumJournalStatus.Answered})
        Dim port As Integer = FreeTcpPort()
        SettingsBS.WebServer = True
        SettingsBS.WebServerPort = port
        Start_WebServer()
        Dim held As TcpClient = Nothing
        Try
            Dim page As String = HttpGet("http://127.0.0.1:" & port & "/?Command=Phonebook?Search=anna")
            Assert.Contains("Anna Miller", page)
            Assert.Contains("?Command=Dial?Target=0891234567", page)
            Assert.DoesNotContain("Carl Berg", page)
            page = HttpGet("http://127.0.0.1:" & port & "/?Command=Journal")
            Assert.Contains("<td>Carl Berg</td>", page)
            Assert.Contains("0897654321", page)
            ' It serves this machine alone: its other addresses are refused.
            For Each other As IPAddress In NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).
                    Select(Function(u) u.Address).Where(Function(a) a.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(a))
                Assert.Throws(Of SocketException)(Sub() Call New TcpClient(other.ToString, port).Close())
            Next
            held = New TcpClient("127.0.0.1", port)
            Thread.Sleep(500) ' accepted, its request not sent yet
        Finally
            SettingsBS.WebServer = False
            Start_WebServer()
        End Try
        Assert.Null(WebServer)
        Assert.Throws(Of SocketException)(Sub() Call New TcpClient("127.0.0.1", port).Close())
        ' A connection accepted before the switch-off still gets its answer.
        Dim answer As String = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    Dim request() As Byte = Encoding.ASCII.GetBytes("GET /?Command=Journal HTTP/1.0" & vbCrLf & vbCrLf)
                                    held.GetStream.Write(request, 0, request.Length)
                                    answer = New StreamReader(held.GetStream).ReadToEnd
                                Catch ex As Exception
                                    answer = "ERROR " & ex.Message
                                End Try
                            End Sub)
        t.Start()
        PumpUntil(Function() Not t.IsAlive)
        held.Close()
        Assert.Contains("<td>Carl Berg</td>", answer)
        Assert.Contains("Content-Type: text/html; charset=utf-8" & vbCrLf, answer)
    End Sub

    ' Buddy presence: the program logs on to the BS server stand-in, which sends the settings with a buddy
    ' group (read by read_ini_BS); the buddy field is built and the buddy resolved from the server book as at
    ' start, and its start-up item monitors the buddy's device; the EVSTATUPD lines that the buddy's program
    ' sends through the stand-in then change its cell: a connected call is listed and clears the state icon,
    ' idle empties the list and shows the idle icon.
    <Fact>
    Public Sub BuddyCellFollowsEvstatupdFromTheBSServer()
        Dim server As New StandInBSServer
        File.WriteAllText(server.DataDir & "settings_100.ini", ProgramOnBSServer.Ini)
        server.Start()
        Dim handle As IntPtr = MainWindow.Handle ' the socket's lines reach the form through Invoke
        SettingsBS.devicevar = "100"
        SettingsBS.servernamevar = "PBX1"
        SettingsBS.BSServerNamevar = "127.0.0.1"
        SettingsBS.BSServerPortvar = server.Port
        oTCPConnection = New clsTCPConnection
        Try
            oTCPConnection.StartUpServer()
            Assert.True(ConnectInfo.BSServerconnected)
            Assert.True(settingsreadfinished)

            Start_LoadAllPhonebooks()
            Start_BuddyLoadIconsAndColors()
            MainWindow.Initiate_BuddyField()
            MainWindow.Initiate_BuddyListDataFromPhonebook()
            Dim cell As CustomPanelControl.CustomPanel = MainWindow.CellPanelList.Item(0)
            Dim pic As PictureBox = MainWindow.CellPicCallState.Item(0)
            Assert.Equal("Eve Stone", cell.ForeGroundText)
            Dim eve As AllBuddies.strucBuddy = Buddies.GetBuddyByDevice("201", "PBX1")
            Assert.NotNull(eve)
            Assert.Equal(0, eve.CellListIndex)
            oTCPConnection.Start_Monitor_Buddies()
            Assert.True(PumpUntil(Function() server.Received("REQSNAPSHOT").Count > 0))

            Using eveProgram As New BSServerLineClient(server, "201", "PBX1")
                eveProgram.Send("EVSTATUPD,201$$PBX1,0891234567,3,0,x,x,55")
                Assert.True(PumpUntil(Function() eve.colCommunications.Count = 1))
                Dim c As AllCommunications.clsCommunication = eve.colCommunications(1)
                Assert.Equal(AllCommunications.enumConnectionState.Connected, c.CallData.ConnectionState)
                Assert.Equal("0891234567", c.CallData.CTI_Caller)
                Assert.Null(pic.Image)

                eveProgram.Send("EVSTATUPD,201$$PBX1,,0,0,x,x,55")
                Assert.True(PumpUntil(Function() eve.colCommunications.Count = 0))
                Assert.NotNull(pic.Image)
            End Using
        Finally
            oTCPConnection.isFinalizing = True
            oTCPConnection.SocketClient = Nothing
            oTCPConnection.Dispose()
            server.Dispose()
        End Try
    End Sub

    ' The update check as start-up runs it in background mode (UpdateWindow = New UpdateForm): the
    ' Update.xml at URLUpdate (an HTTP server here) lists a newer SolvoLio.exe, checked for download,
    ' and an older stub library, left unchecked. (A failed download shows a MsgBox in every mode, which
    ' would block a test, so that half is not run.)
    <Fact>
    Public Sub UpdateCheckListsNewerFiles()
        Dim port As Integer = FreeTcpPort()
        Dim http As New HttpListener
        http.Prefixes.Add("http://127.0.0.1:" & port & "/")
        http.Start()
        Dim xml As Byte() = Encoding.UTF8.GetBytes("<UPDATE>" &
            "<FILE><FILE_NAME>SolvoLio.exe</FILE_NAME><FILE_VERSION>99.0.0.0</FILE_VERSION><RESTART>1</RESTART></FILE>" &
            "<FILE><FILE_NAME>SolvoLioStubs.dll</FILE_NAME><FILE_VERSION>0.0.0.1</FILE_VERSION></FILE></UPDATE>")
        Dim requests As Integer = 0
        http.BeginGetContext(Sub(ar)
                                 Try
                                     Dim ctx As HttpListenerContext = http.EndGetContext(ar)
                                     Interlocked.Increment(requests)
                                     ctx.Response.OutputStream.Write(xml, 0, xml.Length)
                                     ctx.Response.Close()
                                 Catch
                                 End Try
                             End Sub, Nothing)
        SettingsBS.UpdateOn = True
        SettingsBS.UpdateMode = enumUpdateMode.Background
        SettingsBS.URLUpdate = "http://127.0.0.1:" & port & "/apps/Update/Update.xml"
        Try
            UpdateWindow = New UpdateForm
            Assert.Equal(1, requests)
            Dim found As New Dictionary(Of String, DataGridViewRow)
            For Each row As DataGridViewRow In UpdateWindow.Web_UpdateGrid.Rows
                found.Add(CStr(row.Cells(1).Value), row)
            Next
            Assert.Equal(2, found.Count)
            Assert.Equal("99.0.0.0", CStr(found("SolvoLio.exe").Cells(3).Value))
            Assert.True(CBool(found("SolvoLio.exe").Cells(0).Value))
            Assert.False(CBool(found("SolvoLioStubs.dll").Cells(0).Value))
            Assert.True(UpdateWindow.Visible)
        Finally
            http.Close()
            If UpdateWindow IsNot Nothing Then UpdateWindow.Dispose()
        End Try
    End Sub

    ' The fax monitor (Fax_Start: the SUM server's MONITOR stream on port 9902): a record that doesn't parse is
    ' passed over and the next one lands in the fax journal; when the server closes the stream, the monitor
    ' reports its end and connects again, as it does when a fax can't be marked read.
    <Fact>
    Public Sub FaxMonitorSkipsABadRecordAndConnectsAgainWhenTheStreamEnds()
        colFaxData.Clear()
        Dim handle As IntPtr = MainWindow.Handle ' the stream's end reaches the form through Invoke
        gDevice.Device = "201"
        SettingsBS.SUMServerFaxnamevar = "127.0.0.1"
        Dim listener As New TcpListener(IPAddress.Loopback, 9902)
        Dim connections As Integer = 0
        Serve(listener, Sub(stream)
                            connections += 1
                            For Each part As String In {"HTTP/1.0 200 OK" & vbCrLf & vbCrLf,
                                "<UID1><TYPE>FAX</TYPE><USER>201</USER><STATE>NEW</STATE></UID2>",
                                "<UID3><TYPE>FAX</TYPE><USER>201</USER><STATE>NEW</STATE></UID3>"}
                                Dim bytes() As Byte = Encoding.ASCII.GetBytes(part)
                                stream.Write(bytes, 0, bytes.Length)
                                Thread.Sleep(600)
                            Next
                        End Sub)
        Dim savedProxy As IWebProxy = WebRequest.DefaultWebProxy
        Dim restart As System.Windows.Forms.Timer = CType(GetType(MainForm).GetProperty("FaxStartTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(MainWindow), System.Windows.Forms.Timer)
        Try
            WebRequest.DefaultWebProxy = New WebProxy()
            Fax_Start()
            Assert.True(PumpUntil(Function() colFaxData.Count = 1, 10))
            Assert.Equal("UID3", CType(colFaxData(1), strucFaxJournal).ID)
            Assert.True(PumpUntil(Function() connections = 2, 10), connections & " connection(s)")
            ' With the SUM server gone, marking the fax read fails: that is reported, and the monitor starts again.
            listener.Stop()
            MainWindow.myWebRequest.StopRequest()
            PumpUntil(Function() False, 1)
            restart.Stop()
            MainWindow.myWebRequest = Nothing
            Fax_SetToRead("UID3")
            Assert.True(PumpUntil(Function() restart.Enabled, 2))
        Finally
            MainWindow.myWebRequest.StopRequest()
            PumpUntil(Function() False, 1)
            restart.Stop()
            WebRequest.DefaultWebProxy = savedProxy
            listener.Stop()
        End Try
    End Sub

    ' ---- plumbing ----

    Private Shared Function FreeTcpPort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    ' GET on a worker thread while this thread pumps its messages (the program may Invoke onto it).
    Private Shared Function HttpGet(ByVal url As String) As String
        Dim result As String = Nothing
        Dim t As New Thread(Sub()
                                Using wc As New WebClient
                                    wc.Proxy = Nothing
                                    Try
                                        result = wc.DownloadString(url)
                                    Catch ex As Exception
                                        result = "ERROR " & ex.Message
                                    End Try
                                End Using
                            End Sub)
        t.Start()
        PumpUntil(Function() Not t.IsAlive)
        Return result
    End Function

End Class
