Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Jobs that run through the TCP session with the BS server (clsTCPConnection/clsSocketClient, lines
' handled in MainForm.DataReceivedFromServer): instant messages, call diversion, predefined info.
' A small BS server on 127.0.0.1 answers the handshake of StartUpServer, sends the settings (own
' device 100 on PBX1, the server book with Eve Stone 201, Eve as buddy) and answers the requests
' as the code expects. Globals are set as at start and put back in Dispose. Needs xvfb-run under Mono.
Public Class ServerJobsTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, Books, Buddies, Communications, gDevice, gBuddy,
        SettingsBS, appPathData, colPhonebooksToBeInitialize, gcolBuddyGroups, firsttimerun, goTSAPI, oTCPConnection,
        strResponseKey, settingsreadfinished, BSServerNotAllowed, ConnectInfo, protocolvar, appPath,
        gForwardPhoneData, gInfoPhoneData, DiversionWindow, InfoWindow}
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly received As New List(Of String)
    Private client As TcpClient
    ' Answers of the server to a request line (Nothing = no answer).
    Private answer As Func(Of String, String) = Function(l) Nothing

    Public Sub New()
        AutoStart_Timer.Stop() ' an earlier test's disconnect starts it; its ticks reconnect through MainWindow
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.DetectBroadcastAddress = "127.0.0.1", .IntWebLookup = False,
            .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False, .devicevar = "100", .servernamevar = "PBX1"}
        colPhonebooksToBeInitialize = New Collection
        gcolBuddyGroups = New Collection
        firsttimerun = False
        protocolvar = enumProtocol.TSAPI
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
        File.WriteAllText(dataDir & "BusinessPhone.csv", "Eve Stone;201;id3;;2;;PBX1" & vbCrLf)
        Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            oTCPConnection.isFinalizing = True
            oTCPConnection.SocketClient = Nothing ' unhooks Disconnected: it would clear goTSAPI and start AutoStart_Timer in the next test
            oTCPConnection.Dispose()
        Catch
        End Try
        listener.Stop()
        If client IsNot Nothing Then client.Close()
        ' The windows are left undisposed: disposing MainForm ends the process (Main_Disposed).
        MainWindow = saved(0) : BuddyWindow = saved(1) : Books = saved(2) : Buddies = saved(3)
        Communications = saved(4) : gDevice = saved(5) : gBuddy = saved(6) : SettingsBS = saved(7)
        appPathData = saved(8) : colPhonebooksToBeInitialize = saved(9) : gcolBuddyGroups = saved(10)
        firsttimerun = saved(11) : goTSAPI = saved(12) : oTCPConnection = saved(13) : strResponseKey = saved(14)
        settingsreadfinished = saved(15) : BSServerNotAllowed = saved(16) : ConnectInfo = saved(17)
        protocolvar = saved(18) : appPath = saved(19) : gForwardPhoneData = saved(20) : gInfoPhoneData = saved(21)
        DiversionWindow = saved(22) : InfoWindow = saved(23)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' Instant messages: a message typed for "Eve Stone" goes out as SENDINSTANTMESSAGE to her device and
    ' to the own one; the server's echo of it clears the send box; her answer (INSTANTMESSAGEADD) is
    ' appended to the history under her name and, the IM view not showing, announced by a balloon (ID -10).
    <Fact>
    Public Sub InstantMessageIsSentAndReceived()
        With MainWindow
            .PhoneRichtTextTo.Text = "Eve Stone"
            .PhoneInstantMessage.RTFMessageSend.Text = "Hello Eve, lunch?"
            .PhoneControlToolStrip_SendIM.PerformClick()
            Assert.True(PumpUntil(Function() Sent("SENDINSTANTMESSAGE").Count = 1))
            Dim f() As String = Sent("SENDINSTANTMESSAGE")(0).Split(","c)
            Assert.Equal({strResponseKey, "100", "PBX1", "", "201$$PBX1||100$$PBX1"}, f.Skip(1).Take(5).ToArray)
            Dim rtf As String = clsGeneral.prepareFromSend(f(6))
            Assert.Contains("Hello Eve, lunch?", rtf)

            Send("INSTANTMESSAGEADD,x,x,x,100,PBX1,," & f(6))
            Assert.True(PumpUntil(Function() .PhoneInstantMessage.RTFMessageSend.Text = ""))
            Send("INSTANTMESSAGEADD,x,x,x,201,PBX1,," & clsGeneral.prepareToSend(rtf.Replace("Hello Eve, lunch?", "Yes, at 12")))
            Assert.True(PumpUntil(Function() .PhoneInstantMessage.RTFMessage.Text.Contains("Yes, at 12")))
            Assert.Contains("Eve Stone", .PhoneInstantMessage.RTFMessage.Text)
            Dim balloon As clsBalloonInfo = .NotifyIconMain.Tag
            Assert.Equal(-10, CInt(balloon.ID))
            Assert.Contains("Eve Stone", balloon.UniqueName)
        End With
    End Sub

    ' Call diversion: the status-bar button queries the own device (REQFORWARDQUERY); Apply with "direct"
    ' to 201 runs the five REQFORWARD steps of a BP server (types 3-6 off, then type 0 on with the target),
    ' each confirmed by its invoke ID, then queries again; the server's answer checks the box, fills the
    ' target and marks the status-bar button.
    <Fact>
    Public Sub DiversionIsSetAndTheAnswerShown()
        Dim active As Boolean = False
        answer = Function(l)
                     Dim f() As String = l.Split(","c)
                     If f(0) = "REQFORWARD" Then
                         If f(5) = "0" Then active = (f(6) = "255")
                         Return "CNF_REQFORWARD,100,PBX1," & f(4)
                     End If
                     If f(0) = "REQFORWARDQUERY" Then Return "CNF_REQFORWARDQUERY,100$$PBX1,PBX1,0,x," & If(active, "1000000,201", "0000000,")
                     Return Nothing
                 End Function
        With MainWindow
            .StatusForward.PerformClick()
            Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 1))
            Assert.Equal("REQFORWARDQUERY," & strResponseKey & ",100,PBX1", Sent("REQFORWARDQUERY")(0))
            Assert.True(PumpUntil(Function() gBuddy.DiversionTypeString = "0000000"))
            Assert.False(.Diversion_chkDirect.Checked)

            .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "201", .Server = "PBX1"}, True)
            .Diversion_chkDirect.Checked = True
            PerformItemClick(.FeatureDiversionEditButtonApply)
            Assert.True(PumpUntil(Function() Sent("REQFORWARDQUERY").Count = 2, 20))
            Dim steps As List(Of String) = Sent("REQFORWARD,")
            Assert.Equal(5, steps.Count)
            For i As Integer = 0 To 3
                Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+," & (i + 3) & ",0,201$", steps(i))
            Next
            Assert.Matches("^REQFORWARD," & strResponseKey & ",100,PBX1,\d+,0,255,201$", steps(4))

            Assert.True(PumpUntil(Function() gBuddy.DiversionSet)) ' the box is already checked by hand: wait for the answer
            Assert.True(.Diversion_chkDirect.Checked)
            Assert.Equal("201", gBuddy.DiversionTarget)
            Assert.True(CType(.StatusForward.Tag, strucButtonTag).Checked2)
        End With
    End Sub

    ' Predefined info: the status-bar button opens the info window for the own device; Save with the free
    ' text option sends REQINFO (type 0 and the text), REQCALLERINFO and GETTEXTINFO; the server's
    ' TEXTINFODATA sets the own info; a buddy's TEXTINFODATA sets Eve's info and her info tool tip.
    <Fact>
    Public Sub PredefinedInfoIsSavedAndABuddysInfoShown()
        Dim stored As String = ""
        answer = Function(l)
                     Dim f() As String = l.Split(","c)
                     If f(0) = "REQINFO" Then stored = f(6)
                     If f(0) = "GETTEXTINFO" Then Return "TEXTINFODATA," & f(2) & "," & f(3) & ",0," & stored
                     Return Nothing
                 End Function
        With MainWindow
            .StatusInfo.PerformClick()
            Assert.True(PumpUntil(Function() Sent("GETTEXTINFO").Count = 1))
            .Info_chkPredef.Checked = True
            .Info_radPredef8.Checked = True
            .Info_FreeMessage.Text = "At lunch"
            PerformItemClick(.FeatureEditButtonSaveClose)
            Assert.True(PumpUntil(Function() Sent("GETTEXTINFO").Count = 2))
            Assert.Matches("^REQINFO," & strResponseKey & ",100,PBX1,\d+,0,At lunch$", Sent("REQINFO")(0))
            Assert.StartsWith("REQCALLERINFO," & strResponseKey & ",100,PBX1,", Sent("REQCALLERINFO")(0))
            Assert.True(PumpUntil(Function() gBuddy.InfoBPText = "At lunch"))
            Assert.True(gBuddy.InfoBPSet)

            Dim eve As AllBuddies.strucBuddy = Buddies.GetBuddyByDevice("201", "PBX1")
            Assert.False(eve.InfoSet)
            Send("TEXTINFODATA,201,PBX1,0,Back at 2")
            Assert.True(PumpUntil(Function() eve.InfoSet))
            Assert.Equal("Back at 2", eve.InfoBPText)
            Assert.Equal("Back at 2", eve.InfoToolTip.GetToolTip(.CellPicInfo.Item(eve.CellListIndex)))
        End With
    End Sub

    ' ---- the BS server and plumbing ----

    ' Connects as the program does (StartUpServer) and builds the buddy field from the received settings.
    Private Sub Connect()
        Dim ini As String = String.Join(vbCrLf, "Phonebook=Server", "_Active=yes", "_SourceType=9", "maxrow=2", "maxcol=2",
                                        "BuddyGroup=Team", "_Buddy=1||1||0||Eve Stone||201||id3")
        listener.Start()
        Dim server As New Thread(
            Sub()
                Try
                    client = listener.AcceptTcpClient()
                    Dim buffer(4095) As Byte
                    Dim part As String = ""
                    Do
                        Dim n As Integer = client.GetStream().Read(buffer, 0, buffer.Length)
                        If n = 0 Then Exit Do
                        part &= Encoding.GetEncoding(28591).GetString(buffer, 0, n).Replace(ChrW(0), "")
                        Do While part.Contains(vbCr)
                            Dim line As String = part.Substring(0, part.IndexOf(vbCr))
                            part = part.Substring(line.Length + 1)
                            line = line.TrimStart(ChrW(&HFF), ChrW(&HFE)) ' UTF-16 lines come with a byte order mark
                            SyncLock received
                                received.Add(line)
                            End SyncLock
                            If line.StartsWith("GETSERVERNAME") Then
                                Send("GENERALMESSAGEDATA,1,TestBS,12345,x,1")
                            ElseIf line.StartsWith("GETSETTINGS") Then
                                Send("SETTINGSBEGIN,x,x,")
                                Send("SETTINGSDATA,x,x," & clsGeneral.prepareToSend(ini))
                                Send("SETTINGSEND,x,x,,")
                            Else
                                Dim reply As String = answer(line)
                                If reply IsNot Nothing Then Send(reply)
                            End If
                        Loop
                    Loop
                Catch
                End Try
            End Sub)
        server.IsBackground = True
        server.Start()
        Dim handle As IntPtr = MainWindow.Handle ' the socket's lines reach the form through Invoke
        SettingsBS.BSServerNamevar = "127.0.0.1"
        SettingsBS.BSServerPortvar = CType(listener.LocalEndpoint, IPEndPoint).Port
        oTCPConnection = New clsTCPConnection
        oTCPConnection.StartUpServer()
        Assert.True(ConnectInfo.BSServerconnected)
        Assert.True(settingsreadfinished)
        Start_LoadAllPhonebooks()
        Start_BuddyLoadIconsAndColors()
        MainWindow.Initiate_BuddyField()
        MainWindow.Initiate_BuddyListDataFromPhonebook()
    End Sub

    Private Function Sent(ByVal command As String) As List(Of String)
        SyncLock received
            Return received.Where(Function(l) l.StartsWith(command & If(command.EndsWith(","), "", ","))).ToList
        End SyncLock
    End Function

    ' Server side of the line protocol: lines end with CR.
    Private Sub Send(ByVal line As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(line & vbCr)
        SyncLock listener
            client.GetStream().Write(bytes, 0, bytes.Length)
        End SyncLock
    End Sub

End Class
