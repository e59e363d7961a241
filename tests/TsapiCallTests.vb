Imports System.Collections.Concurrent
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit

' The TSAPI call jobs end to end: the program (protocol TSAPI) opens its stream through the csta32.dll stand-in
' (libcsta32.so beside the program, pointed at the system by CSTA32_SERVER) to the telephone-system stand-in
' (SolvoLioBSServer.exe /tsapiport=<free port>), started here. The other party is a second stream on that system
' that monitors its own device and answers, calls and clears there as a second program's library would (Party).
Public Class TsapiCallTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly port As Integer
    Private ReadOnly system As Process
    Private ReadOnly saved As Object() = {MainWindow, Books, Buddies, Communications, gDevice, gBuddy, SettingsBS,
        appPathData, protocolvar, goTSAPI, ConnectInfo, colPhonebooksToBeInitialize, appPath, PopupAlertingCallWindow}

    Public Sub New()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim exe As String = Path.GetFullPath(Path.Combine(BuildDir, "..", "..", "..", "..", "stubs", "BSServer", "bin", "Release", "net48", "SolvoLioBSServer.exe"))
        system = StartProgram(exe, """" & dataDir & """ /tsapiport=" & port, dataDir)
        Environment.SetEnvironmentVariable("CSTA32_SERVER", "127.0.0.1:" & port)
        ' Ready once it takes connections.
        Assert.True(PumpUntil(Function()
                                  Try
                                      Using New TcpClient("127.0.0.1", port)
                                      End Using
                                      Return True
                                  Catch
                                      Return False
                                  End Try
                              End Function))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
        Catch
        End Try
        AutoStart_Timer.Stop()
        EndProcess(system)
        MainWindow = saved(0) : Books = saved(1) : Buddies = saved(2) : Communications = saved(3) : gDevice = saved(4)
        gBuddy = saved(5) : SettingsBS = saved(6) : appPathData = saved(7) : protocolvar = saved(8) : goTSAPI = saved(9)
        ConnectInfo = saved(10) : colPhonebooksToBeInitialize = saved(11) : appPath = saved(12) : PopupAlertingCallWindow = saved(13)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' Connect: protocol TSAPI opens the stream; the status shows connected and the connection window names the
    ' TSAPI server.
    <Fact>
    Public Sub Connect_ShowsConnectedAndNamesTheTsapiServer()
        Connect("201")
        Assert.True(ConnectInfo.TSAPIconnected)
        Assert.Equal(arrRes(SettingsBS.resvar, 1030), MainWindow.StatusConnectWarning.Text)
        Dim info As New ConnectionInfoForm
        info.Show()
        Dim row As DataGridViewRow = info.DataGridViewConnection.Rows(ConnectionInfoForm.enumRow.TSAPIServer)
        Assert.True(row.Visible)
        Assert.Equal("127.0.0.1", CStr(row.Cells(ConnectionInfoForm.enumCol.Device).Value))
        info.Close()
    End Sub

    ' With no server name set, as on a new user's start, the connect fails: the telephone system opens no stream to
    ' a server that it doesn't know, and the status stays not connected.
    <Fact>
    Public Sub Connect_WithoutServerName_Fails()
        SettingsBS = New clsStructINISettings With {.resvar = 0, .Jabra = False, .UseRAServer = False}
        protocolvar = enumProtocol.TSAPI
        CreateProgramObjects()
        ConnectInfo = New strucConnectInfo
        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
        PumpUntil(Function() False, 1)
        Assert.False(ConnectInfo.TSAPIconnected)
        Assert.Equal(arrRes(0, 1031), MainWindow.StatusConnectWarning.Text)
    End Sub

    ' Connect with no device, as a new user's logon with the device field empty: the telephone system has
    ' no record of that device and refuses to monitor it; the program drops the stream and shows not connected.
    <Fact>
    Public Sub Connect_WithoutDevice_EndsNotConnected()
        Connect("")
        Assert.True(PumpUntil(Function() MainWindow.StatusConnectWarning.Text = arrRes(SettingsBS.resvar, 1031)))
        Assert.False(ConnectInfo.TSAPIconnected)
    End Sub

    ' Dial from the To field: the call tab rings back, then is connected when 202 answers; a number that nobody
    ' monitors connects when the stand-in answers. Down clears it.
    <Fact>
    Public Sub DialFromToField_RingsBackThenConnects()
        Connect("201")
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Dial("202")
            Assert.Equal(AllCommunications.enumConnectionState.RingBack, TabState(call1))
            Dim id As String = other.WaitFor(57)(0)
            other.Send("AnswerCall|" & id & ":202")
            Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected))
            Assert.Equal(AllCommunications.enumConnectionState.Connected, TabState(call1))
            Assert.Equal("202", call1.CallData.CTI_Caller)
            MainWindow.PhoneControlToolStrip_Down.PerformClick()
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
        End Using
        Dim call2 As AllCommunications.clsCommunication = Dial("299")
        Assert.True(PumpUntil(Function() call2.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected))
        Phone_Command("CLEAR", call2)
        Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
    End Sub

    ' Incoming: on 202 the alerting pop-up shows the caller with the phone-book name; Answer connects; 201 clears
    ' and the call ends on 202 too.
    <Fact>
    Public Sub Incoming_PopupShowsCaller_AnswerConnects_OtherSideClears()
        Connect("202")
        Using other As New Party(port, "201")
            other.Send("MakeCall|201|202")
            Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Alerting)
            Assert.False(call1.CallData.IamTheCaller)
            Assert.Equal("201", call1.CallData.CTI_Caller)
            Assert.True(PumpUntil(Function() PopupAlertingCallWindow IsNot Nothing AndAlso PopupAlertingCallWindow.Visible))
            Assert.Same(call1, PopupAlertingCallWindow.AlertingCommunication)
            Assert.Equal("Eve Stone", PopupAlertingCallWindow.UserDataDisplay1.PhoneData.Name)
            PopupAlertingCallWindow.ToolStripButtonAnswer.PerformClick()
            Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected))
            Dim id As String = other.WaitFor(59)(0)
            other.Send("ClearConnection|" & id & ":201")
            Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle))
            Assert.Equal(0, Communications.colCommunications.Count)
        End Using
    End Sub

    ' F2 clicks Answer/Dial only while it is shown and enabled: with SMS chosen it places no call; on a
    ' ringing call it answers.
    <Fact>
    Public Sub F2_WithSmsChosenPlacesNoCall_OnARingingCallAnswers()
        Connect("202")
        Dim f2 As Action = Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MainWindow, {New KeyEventArgs(Keys.F2)})
        SetPBXspecificParameters("")
        MainWindow.PhoneNewCombo.SelectedIndex = 2
        MainWindow.PhoneRichtTextTo.Text = "299"
        f2()
        Assert.False(PumpUntil(Function() Communications.colCommunications.Count > 0, 2))
        Using other As New Party(port, "201")
            other.Send("MakeCall|201|202")
            Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Alerting)
            f2()
            Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected))
        End Using
    End Sub

    ' Ignore hides the pop-up and the call goes on ringing; the caller hanging up while it rings ends it.
    <Fact>
    Public Sub Incoming_Ignore_ThenCallerHangsUpWhileRinging()
        Connect("202")
        Using other As New Party(port, "201")
            other.Send("MakeCall|201|202")
            Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Alerting)
            Assert.True(PumpUntil(Function() PopupAlertingCallWindow IsNot Nothing AndAlso PopupAlertingCallWindow.Visible))
            PopupAlertingCallWindow.ToolStripButtonIgnore.PerformClick()
            Assert.True(PumpUntil(Function() PopupAlertingCallWindow.IsDisposed))
            Assert.Equal(AllCommunications.enumConnectionState.Alerting, call1.CallData.ConnectionState)
            Dim id As String = other.WaitFor(57)(0)
            other.Send("ClearConnection|" & id & ":201")
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
            Assert.Equal(AllCommunications.enumConnectionState.Idle, call1.CallData.ConnectionState)
        End Using
    End Sub

    ' The journal: an outgoing answered call and an incoming one that only rang, with direction, number, time and
    ' duration. The example server journal's past calls stay as they are: new calls get rows of their own.
    <Fact>
    Public Sub CallsLandInTheJournal()
        Connect("201")
        Journal_GridCreate()
        For Each l As String In File.ReadAllLines(Path.Combine(BuildDir, "..", "..", "..", "..", "stubs", "BSServer", "data", "journal_201.txt")).Where(Function(x) Not x.StartsWith(";"))
            MainWindow.DataReceivedFromServer(Nothing, "JOURNALDATA,201," & l)
        Next
        Dim past As List(Of DataGridViewRow) = MainWindow.JournalGridView.Rows.Cast(Of DataGridViewRow)().ToList()
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Dial("202")
            Dim id As String = other.WaitFor(57)(0)
            other.Send("AnswerCall|" & id & ":202")
            Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected))
            Thread.Sleep(1100)
            other.Send("ClearConnection|" & id & ":202")
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
            other.Send("MakeCall|202|201")
            WaitForCall(AllCommunications.enumConnectionState.Alerting)
            other.Send("ClearConnection|" & other.WaitFor(57)(0) & ":202")
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
        End Using
        Dim rows As List(Of DataGridViewRow) = MainWindow.JournalGridView.Rows.Cast(Of DataGridViewRow)().Except(past).ToList()
        Assert.Equal(2, rows.Count)
        Dim calls = rows.Select(Function(r) CType(r.Tag, modJournal.clsJournalTag).JournalData).ToList()
        Dim out = calls.Single(Function(j) j.TypFine = modJournal.enumJournalTypFine.CallOut)
        Dim [in] = calls.Single(Function(j) j.TypFine = modJournal.enumJournalTypFine.CallIn)
        Assert.Equal("202", out.Number)
        Assert.Equal(modJournal.enumJournalStatus.Answered, out.StatusID)
        Assert.True(TimeSpan.Parse(out.Duration).TotalSeconds >= 1)
        Assert.Equal(Today, CDate(out.JournalDate).Date)
        Assert.Equal("202", [in].Number)
        Assert.Equal(modJournal.enumJournalStatus.Missed, [in].StatusID)
    End Sub

    ' A text message to another phone (Send UM, Text): it goes to the telephone system and lands in the journal as
    ' sent, ordered by the time it was sent.
    <Fact>
    Public Sub TextMessageLandsInTheJournal()
        Connect("201")
        Journal_GridCreate()
        MainWindow.PhoneRichtTextTo.Text = "202"
        MainWindow.NewUMradText.Checked = True
        MainWindow.NewUMText.Text = "Call me"
        MainWindow.PhoneControlToolStrip_SendUM.PerformClick()
        Dim sent As modJournal.clsJournalData = MainWindow.JournalGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.Tag, modJournal.clsJournalTag).JournalData).
            Single(Function(j) j.TypFine = modJournal.enumJournalTypFine.TextSent)
        Assert.Equal("202", sent.Number)
        Assert.InRange(Date.ParseExact(sent.DateOrder, "yyyyMMddHHmmss", Nothing), Now.AddMinutes(-1), Now)
    End Sub

    ' Settings as a user's SolvoLio.ini gives them (device, TSAPI server, protocol TSAPI, no BS server, the
    ' pop-up for ringing calls), a phone book that knows 201, then Connect as the program's connect does.
    Private Sub Connect(ByVal device As String)
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.DetectBroadcastAddress = "127.0.0.1", .IntWebLookup = False,
            .UpdateOn = False, .maximizevar = False}
        colPhonebooksToBeInitialize = New Collection
        CreateProgramObjects()
        File.WriteAllText(dataDir & "Team.csv", "Eve Stone,201,id1,,2" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "devicevar=" & device, "servernamevar=127.0.0.1",
            "BSServerNamevar=", "UseRAServer=False", "protocolvar=0", "popupimmediatevar=True",
            "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv"))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()
        gDevice.Device = device
        ConnectInfo = New strucConnectInfo
        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
        If device = "" Then Return ' no device: its test looks at what follows
        Assert.True(ConnectInfo.AllConnected)
        Assert.True(PumpUntil(Function() goTSAPI.isMonitored(device)))
    End Sub

    ' Dials the number from the To field with the Answer/Dial button; the new call as it rings back.
    Private Function Dial(ByVal number As String) As AllCommunications.clsCommunication
        MainWindow.PhoneRichtTextTo.Text = number
        MainWindow.PhoneControlToolStrip_Up.PerformClick()
        Return WaitForCall(AllCommunications.enumConnectionState.RingBack)
    End Function

    Private Shared Function WaitForCall(ByVal state As AllCommunications.enumConnectionState) As AllCommunications.clsCommunication
        Dim found As AllCommunications.clsCommunication = Nothing
        Assert.True(PumpUntil(Function()
                                  found = Communications.colCommunications.Cast(Of AllCommunications.clsCommunication)().FirstOrDefault(Function(c) c.CallData.ConnectionState = state)
                                  Return found IsNot Nothing
                              End Function))
        Return found
    End Function

    Private Shared Function TabState(ByVal c As AllCommunications.clsCommunication) As AllCommunications.enumConnectionState
        Return CType(c.Tab.Tag, strucButtonTag).ConnectionState
    End Function

    ' The other party: its own stream on the telephone system (the library's line protocol), monitoring its device.
    Private NotInheritable Class Party
        Implements IDisposable

        Private ReadOnly client As TcpClient
        Private ReadOnly writer As StreamWriter
        Private ReadOnly events As New BlockingCollection(Of String())
        Private invoke As Integer

        Public Sub New(ByVal port As Integer, ByVal device As String)
            client = New TcpClient("127.0.0.1", port)
            writer = New StreamWriter(client.GetStream()) With {.AutoFlush = True}
            Dim reader As New StreamReader(client.GetStream())
            Dim t As New Thread(Sub()
                                    Try
                                        Dim line As String = reader.ReadLine()
                                        Do While line IsNot Nothing
                                            events.Add(line.Split("|"c))
                                            line = reader.ReadLine()
                                        Loop
                                    Catch
                                    End Try
                                End Sub)
            t.IsBackground = True
            t.Start()
            Send("MonitorDevice|" & device)
            Assert.NotNull(WaitFor(114))
        End Sub

        Public Sub Send(ByVal request As String)
            invoke += 1
            writer.Write(invoke & "|" & request & vbLf)
        End Sub

        ' Pumps the program's events until this party gets one of the type; its items' values (a connection
        ' item gives its call id first).
        Public Function WaitFor(ByVal eventType As Integer) As String()
            Dim found As String() = Nothing
            Assert.True(PumpUntil(Function()
                                      Dim e As String() = Nothing
                                      Do While found Is Nothing AndAlso events.TryTake(e)
                                          If CInt(e(1)) = eventType Then found = e.Skip(3).Select(Function(x) x.Substring(1).Split(":"c)(0)).ToArray()
                                      Loop
                                      Return found IsNot Nothing
                                  End Function))
            Return found
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            client.Close()
        End Sub
    End Class

End Class
