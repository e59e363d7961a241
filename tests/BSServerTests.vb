Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Jobs through the BS server stand-in (stubs/BSServer), started as a process by each test: discovery in the
' logon dialog, the settings download, call profiles, the server journal (protocol TSAPI), the server books
' and SMS through the server. The program runs in this process as own device 100 on PBX1 (ProgramOnBSServer).
' Needs xvfb-run under Mono.
Public Class BSServerTests
    Implements IDisposable

    Private ReadOnly program As New ProgramOnBSServer

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    ' Detect in the logon dialog: the stand-in answers LOOKUPRASERVER, the dialog names its address as BS server,
    ' asks it for GETDEVICELIST and lists the TSAPI server and its devices from the stand-in's devices.txt.
    <Fact>
    Public Sub DiscoveryFillsTheLogonDialog()
        Dim saved As Object() = {UDP1, DeviceList, BSServerList, LoginWindow}
        Try
            UDP1 = New clsUDP
            DeviceList = New ArrayList
            BSServerList = New ArrayList
            SettingsBS.DetectBroadcastAddress = program.Server.DiscoveryAddress
            LoginWindow = New LoginForm1
            LoginWindow.Show()
            With LoginWindow
                Assert.True(PumpUntil(Function() .Protocol_cboTSAPIServer.Items.Contains("PBX1")))
                Assert.Equal(program.Server.DiscoveryAddress, .Protocol_cboBackStageServer.Text)
                .Protocol_cboTSAPIServer.Text = "PBX1"
                Assert.True(PumpUntil(Function() .Protocol_cboDevice.Items.Contains("100") And .Protocol_cboDevice.Items.Contains("201")))
            End With
        Finally
            UDP1.CloseSock() ' ends the threads that read its replies
            LoginWindow.Dispose()
            UDP1 = saved(0) : DeviceList = saved(1) : BSServerList = saved(2) : LoginWindow = saved(3)
        End Try
    End Sub

    ' Logon: the settings of device 100 come from the stand-in's settings_100.ini and are kept as SolvoLio.ini;
    ' the features it grants enable Forward and Profile; no licensed company is named.
    <Fact>
    Public Sub SettingsAndFeaturesComeFromTheServer()
        program.Connect()
        Assert.Equal(2, SettingsBS.maxrow)
        Assert.Contains("BuddyGroup=Team", File.ReadAllText(appPathData & "SolvoLio.ini"))
        Assert.True(PumpUntil(Function() MainWindow.StatusProfile.Enabled))
        Assert.True(MainWindow.StatusForward.Enabled)
        Assert.All({MainWindow.StatusForward, MainWindow.StatusProfile, MainWindow.StatusInfo}, Sub(b) Assert.NotNull(b.Image)) ' seen and clicked by it
        Assert.Equal("NOT LICENSED!", MainWindow.LogoLabel.Text)
    End Sub

    ' Call profiles: the stand-in's profile of device 100 is downloaded at logon into CALLPROFILE.TXT, its
    ' always-active profile marks the Profile button; an upload (send_profile_single) replaces the server's copy.
    <Fact>
    Public Sub ProfilesDownloadUploadAndTheActiveOneIsMarked()
        File.WriteAllLines(program.Server.DataDir & "profile_100.txt", {"0,Office,1,100,1,0000,0000,1,20260101,20301231,0123456,0,0,,0,0,", "1,1000000$$201"})
        program.Connect()
        Assert.True(PumpUntil(Function() colProfiles.Count = 1 AndAlso CType(colProfiles(1), clsStrucProfile).Name = "Office"))
        Assert.True(PumpUntil(Function() MainWindow.StatusProfile.Checked))

        File.AppendAllText(appPathData & "CALLPROFILE.TXT", "0,Home,0,100,1,0800,1700,1,20260101,20261231,1111111,0,0,,0,0," & vbCrLf, Encoding.Unicode)
        send_profile_single()
        Assert.True(PumpUntil(Function() File.Exists(program.Server.DataDir & "profile_100.txt") AndAlso File.ReadAllText(program.Server.DataDir & "profile_100.txt").Contains("0,Home,")))
        Assert.Contains("1,1000000$$201", File.ReadAllText(program.Server.DataDir & "profile_100.txt"))
    End Sub

    ' Server journal with protocol TSAPI: the connect (InitializeCommunications) sends GETJOURNAL and the
    ' stand-in's journal_100.txt fills the journal tab.
    <Fact>
    Public Sub ServerJournalFillsTheJournalTab()
        File.WriteAllLines(program.Server.DataDir & "journal_100.txt", {"0,201,Eve Stone,14.12.2026 09:30:00,,2,00:01:05,20261214093000,1,",
                                                                        "3,0891234567,Carl Berg,15.12.2026 08:00:00,,4,00:00:00,20261215080000,2,"})
        Journal_GridCreate()
        Dim handle As IntPtr = MainWindow.Handle
        SettingsBS.BSServerNamevar = "127.0.0.1"
        SettingsBS.BSServerPortvar = program.Server.Port
        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT)
        Assert.True(PumpUntil(Function() MainWindow.JournalGridView.Rows.Count = 2))
        Dim numbers As New List(Of String)
        For Each row As DataGridViewRow In MainWindow.JournalGridView.Rows
            numbers.Add(CStr(row.Cells(7).Value))
        Next
        Assert.Contains("201", numbers)
    End Sub

    ' Server books: GETPHONEBOOK fills the server book (type BSServerBMS) and GETPHONEBOOKLDAP the central one
    ' (BSServerCentral) from the stand-in's book.txt.
    <Fact>
    Public Sub ServerBooksFillTheirTabs()
        File.WriteAllLines(program.Server.DataDir & "book.txt", {"Eve Stone$$201$$$$eve@example.org$$$$$$PBX1$$", "Carl Berg$$0897654321$$$$$$$$$$$$Main Street 1"})
        program.Connect("Phonebook=Central" & vbCrLf & "_Active=yes" & vbCrLf & "_SourceType=10")
        Start_PhonebookServerRequest_Intern()
        Start_PhonebookServerRequest_Central()
        For Each source As AllPhoneBooks.enumDataSource In {AllPhoneBooks.enumDataSource.BSServerBMS, AllPhoneBooks.enumDataSource.BSServerCentral}
            Dim book As AllPhoneBooks.strucPhonebook = Books.colPhonebooks.Cast(Of AllPhoneBooks.strucPhonebook).First(Function(b) b.DataSource = source)
            Assert.True(PumpUntil(Function() book.DataGrid.Rows.Count = 2), source.ToString)
            Assert.Contains(book.Data.Cast(Of AllPhoneBooks.strucPhonebookData), Function(d) d.Name = "Carl Berg" And d.Number = "0897654321")
        Next
    End Sub

    ' SMS through the server (SMSLocalServervar = 1): the stand-in writes it to its outbox and answers
    ' SMSRESPONSE, which marks the SMS row as sent.
    <Fact>
    Public Sub SmsThroughTheServerGetsItsResponse()
        program.Connect()
        SettingsBS.SMSLocalServervar = 1
        SMSSend_forDelegate("0891234567", "Meeting at 3")
        Dim sms As AllCommunications.clsCommunication = Communications.colCommunications(Communications.colCommunications.Count)
        Assert.True(PumpUntil(Function() sms.SMSGrid.Rows.Count > 0 AndAlso CStr(sms.SMSGrid.Rows(0).Cells(7).Value) = "0"))
        Assert.Contains("0891234567", File.ReadAllText(program.Server.DataDir & "outbox.txt"))
        Assert.Contains("Meeting at 3", File.ReadAllText(program.Server.DataDir & "outbox.txt"))
    End Sub

End Class

''' <summary>
''' The program as its start routine sets it up (own device 100 on PBX1, the server book cache with Eve Stone
''' 201), a BS server stand-in for it, and the logon through StartUpServer. Dispose puts the globals back.
''' </summary>
Public Class ProgramOnBSServer
    Implements IDisposable

    Public ReadOnly Server As New StandInBSServer
    Public Const Ini As String = "Phonebook=Server" & vbCrLf & "_Active=yes" & vbCrLf & "_SourceType=9" & vbCrLf & "maxrow=2" & vbCrLf & "maxcol=2" & vbCrLf &
        "BuddyGroup=Team" & vbCrLf & "_Buddy=1||1||0||Eve Stone||201||id3"
    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, Books, Buddies, Communications, gDevice, gBuddy,
        SettingsBS, appPathData, colPhonebooksToBeInitialize, gcolBuddyGroups, firsttimerun, goTSAPI, oTCPConnection,
        strResponseKey, settingsreadfinished, BSServerNotAllowed, ConnectInfo, protocolvar, appPath,
        gForwardPhoneData, gInfoPhoneData, DiversionWindow, InfoWindow, ConnectionInfoWindow, colProfiles}

    Public Sub New()
        AutoStart_Timer.Stop() ' an earlier test's disconnect starts it; its ticks reconnect through MainWindow
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.DetectBroadcastAddress = "127.0.0.1", .IntWebLookup = False,
            .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False, .devicevar = "100", .servernamevar = "PBX1"}
        colPhonebooksToBeInitialize = New Collection
        gcolBuddyGroups = New Collection
        colProfiles = New Collection
        firsttimerun = False
        protocolvar = enumProtocol.TSAPI
        ConnectInfo = New strucConnectInfo
        strResponseKey = ""
        settingsreadfinished = False
        Books = New AllPhoneBooks
        Buddies = New AllBuddies
        Communications = New AllCommunications
        gDevice = New clsStrucDevice With {.Device = "100", .TSAPIComputer = "PBX1"}
        gBuddy = New AllBuddies.strucBuddy
        goTSAPI = New clsTSAPI
        If SettingsBS.resvar = 99 Then SettingsBS.resvar = clsGeneral.LanguageDefault()
        read_resource()
        MainWindow = New MainForm
        BuddyWindow = New BuddyForm
        oTCPConnection = New clsTCPConnection
        File.WriteAllText(dataDir & "BusinessPhone.csv", "Eve Stone;201;id3;;5;;PBX1" & vbCrLf)
        File.WriteAllText(Server.DataDir & "devices.txt", "100/PBX1/1" & vbCrLf & "201/PBX1/1" & vbCrLf)
        File.WriteAllText(Server.DataDir & "features.txt", "100=1,1" & vbCrLf)
        File.WriteAllText(Server.DataDir & "settings_100.ini", Ini)
        Server.Start()
    End Sub

    ''' <summary>Logs on as the program does (StartUpServer) and builds the books and buddy field from the settings.</summary>
    Public Sub Connect(Optional ByVal moreSettings As String = "")
        If moreSettings <> "" Then File.WriteAllText(Server.DataDir & "settings_100.ini", Ini & vbCrLf & moreSettings)
        Dim handle As IntPtr = MainWindow.Handle ' the socket's lines reach the form through Invoke
        SettingsBS.BSServerNamevar = "127.0.0.1"
        SettingsBS.BSServerPortvar = Server.Port
        oTCPConnection.StartUpServer()
        Assert.True(ConnectInfo.BSServerconnected)
        Assert.True(settingsreadfinished)
        Start_LoadAllPhonebooks()
        Start_BuddyLoadIconsAndColors()
        MainWindow.Initiate_BuddyField()
        MainWindow.Initiate_BuddyListDataFromPhonebook()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            oTCPConnection.isFinalizing = True
            oTCPConnection.SocketClient = Nothing ' unhooks Disconnected: it would clear goTSAPI and start AutoStart_Timer in the next test
            oTCPConnection.Dispose()
        Catch
        End Try
        AutoStart_Timer.Stop()
        Server.Dispose()
        ' The windows are left undisposed: disposing MainForm ends the process (Main_Disposed).
        MainWindow = saved(0) : BuddyWindow = saved(1) : Books = saved(2) : Buddies = saved(3)
        Communications = saved(4) : gDevice = saved(5) : gBuddy = saved(6) : SettingsBS = saved(7)
        appPathData = saved(8) : colPhonebooksToBeInitialize = saved(9) : gcolBuddyGroups = saved(10)
        firsttimerun = saved(11) : goTSAPI = saved(12) : oTCPConnection = saved(13) : strResponseKey = saved(14)
        settingsreadfinished = saved(15) : BSServerNotAllowed = saved(16) : ConnectInfo = saved(17)
        protocolvar = saved(18) : appPath = saved(19) : gForwardPhoneData = saved(20) : gInfoPhoneData = saved(21)
        DiversionWindow = saved(22) : InfoWindow = saved(23) : ConnectionInfoWindow = saved(24) : colProfiles = saved(25)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

End Class

''' <summary>
''' The BS server stand-in as a process (the build of stubs/BSServer): a data folder of its own, a free TCP port
''' and discovery on an address of its own (127.0.0.x: no other program on this machine answers there).
''' </summary>
Public Class StandInBSServer
    Implements IDisposable

    Public ReadOnly DataDir As String = NewTempDir()
    Public ReadOnly DiscoveryAddress As String = "127.0.0." & New Random().Next(2, 250)
    Public Port As Integer
    Private process As Process
    Private ReadOnly output As New List(Of String)

    Public Sub Start()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim psi As New ProcessStartInfo("mono", """" & Path.GetFullPath(Path.Combine(BuildDir, "..", "..", "..", "..", "stubs", "BSServer", "bin", "Release", "net48", "SolvoLioBSServer.exe")) &
                                        """ """ & DataDir & """ " & Port & " " & DiscoveryAddress) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        process = Process.Start(psi)
        AddHandler process.OutputDataReceived, Sub(s, e)
                                                   SyncLock output
                                                       If e.Data IsNot Nothing Then output.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        process.BeginOutputReadLine()
        Assert.True(PumpUntil(Function() Received("BS server on TCP port").Count > 0 And Received("UDP discovery on").Count > 0, 30))
    End Sub

    ''' <summary>The lines the stand-in logged that start with the text (its log of a request: "device &gt; line").</summary>
    Public Function Received(ByVal text As String) As List(Of String)
        SyncLock output
            Return output.Where(Function(l) l.StartsWith(text) Or l.Contains(" > " & text)).ToList
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If process IsNot Nothing Then EndProcess(process)
        Try
            Directory.Delete(DataDir, True)
        Catch
        End Try
    End Sub

End Class

''' <summary>
''' Another program's session with the stand-in, spoken in lines as the program speaks them (its first line UTF-16
''' with a byte-order mark, then 8-bit): it logs on as a device and sends and receives lines.
''' </summary>
Public Class BSServerLineClient
    Implements IDisposable

    Private ReadOnly tcp As TcpClient
    Private ReadOnly lines As New List(Of String)

    Public Sub New(ByVal server As StandInBSServer, ByVal device As String, ByVal serverName As String)
        tcp = New TcpClient("127.0.0.1", server.Port)
        Dim reader As New Thread(Sub()
                                     Dim buffer(4095) As Byte
                                     Dim part As String = ""
                                     Try
                                         Do
                                             Dim n As Integer = tcp.GetStream().Read(buffer, 0, buffer.Length)
                                             If n = 0 Then Exit Do
                                             part &= Encoding.GetEncoding(28591).GetString(buffer, 0, n)
                                             Do While part.Contains(vbCr)
                                                 SyncLock lines
                                                     lines.Add(part.Substring(0, part.IndexOf(vbCr)))
                                                 End SyncLock
                                                 part = part.Substring(part.IndexOf(vbCr) + 1)
                                             Loop
                                         Loop
                                     Catch
                                     End Try
                                 End Sub)
        reader.IsBackground = True
        reader.Start()
        Dim first As Byte() = Encoding.Unicode.GetPreamble.Concat(Encoding.Unicode.GetBytes("GETSERVERNAME,1,0,2" & vbCr)).ToArray
        tcp.GetStream().Write(first, 0, first.Length)
        WaitFor("GENERALMESSAGEDATA")
        Send("GETSETTINGS,key," & device & "," & serverName & ",")
        WaitFor("SETTINGSEND")
    End Sub

    Public Sub Send(ByVal line As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(line & vbCr)
        tcp.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>The first line received that starts with the text (waiting for it while the program's events run).</summary>
    Public Function WaitFor(ByVal text As String) As String
        Dim found As String = Nothing
        PumpUntil(Function()
                      SyncLock lines
                          found = lines.FirstOrDefault(Function(l) l.StartsWith(text))
                      End SyncLock
                      Return found IsNot Nothing
                  End Function)
        Assert.NotNull(found)
        Return found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tcp.Close()
    End Sub

End Class
