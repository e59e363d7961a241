Imports System.Linq
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit
Imports State = SolvoLio.AllCommunications.enumConnectionState

' TSAPI call control beyond dial and answer, through the program's own menus and buttons, against the stand-ins that
' TsapiCallTests starts (its fixture, Connect, Dial and the other party's stream, Party).
Partial Public Class TsapiCallTests

    ' Hold and retrieve from the call menu; a second dial is a consultation call that holds the first; Hold on the
    ' held call then alternates (PBX MDE): it is retrieved and the consultation call held. The menu's keypad,
    ' chosen twice in the call, stays one window.
    <Fact>
    Public Sub HoldRetrieve_ConsultationHolds_HoldOnTheHeldCallAlternates()
        Connect("201")
        SettingsBS.strPBX = "MDE"
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Answered(other, "202")
            PerformItemClick(MainWindow.Comm_Strip1DTMF)
            Dim keypad As KeyboardForm = KeyboardWindow
            PerformItemClick(MainWindow.Comm_Strip1DTMF)
            Assert.Same(keypad, KeyboardWindow)
            MainWindow.DTMFKeyboardOpenClose()
            PerformItemClick(MainWindow.Comm_Strip1Hold)
            WaitState(call1, State.Hold)
            PerformItemClick(MainWindow.Comm_Strip1Hold)
            WaitState(call1, State.Connected)
            Dim call2 As AllCommunications.clsCommunication = Dial("299")
            WaitState(call1, State.Hold)
            WaitState(call2, State.Connected)
            call1.Tab.PerformButtonClick()
            PerformItemClick(MainWindow.Comm_Strip1Hold)
            WaitState(call2, State.Hold)
            WaitState(call1, State.Connected)
        End Using
    End Sub

    ' Transfer: the held call and the consultation call become one call of 202 and the consulted number; 201 has
    ' no call left.
    <Fact>
    Public Sub Transfer_JoinsHeldAndConsultedParty()
        Connect("201")
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Answered(other, "202")
            Dim call2 As AllCommunications.clsCommunication = Dial("299")
            WaitState(call2, State.Connected)
            call2.Tab.PerformButtonClick()
            MainWindow.PhoneControlToolStrip_Transfer.PerformClick()
            Dim transferred As String() = other.WaitFor(67)
            Assert.Equal("201", transferred(2))
            Assert.Contains("299", transferred)
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
        End Using
    End Sub

    ' Conference: both calls end in one conference tab of all three, connected.
    <Fact>
    Public Sub Conference_OneConnectedConferenceTab()
        Connect("201")
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Answered(other, "202")
            Dim call2 As AllCommunications.clsCommunication = Dial("299")
            WaitState(call2, State.Connected)
            call2.Tab.PerformButtonClick()
            PerformItemClick(MainWindow.Comm_Strip1Conference)
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 1 AndAlso
                                      CType(Communications.colCommunications(1), AllCommunications.clsCommunication).CallData.CTI_Caller = "Conference"))
            Assert.Equal(State.Connected, CType(Communications.colCommunications(1), AllCommunications.clsCommunication).CallData.ConnectionState)
            Assert.Contains("299", other.WaitFor(55))
        End Using
    End Sub

    ' Clear with a held call waiting, with reconnect on (PBX MDE): the consultation call ends and the held call is
    ' retrieved.
    <Fact>
    Public Sub ClearWithHeldCallWaiting_Reconnects()
        Connect("201")
        SettingsBS.strPBX = "MDE"
        SettingsBS.cstaReconnect = True
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Answered(other, "202")
            Dim call2 As AllCommunications.clsCommunication = Dial("299")
            WaitState(call2, State.Connected)
            call2.Tab.PerformButtonClick()
            MainWindow.PhoneControlToolStrip_Down.PerformClick()
            WaitState(call1, State.Connected)
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 1))
        End Using
    End Sub

    ' Deflect from the alerting pop-up: the ringing call leaves 202 (diverted) and goes on to the number picked in
    ' the phone book, a plain phone that answers.
    <Fact>
    Public Sub PopupDeflect_CallGoesOnToThePickedNumber()
        Connect("202")
        Using other As New Party(port, "201")
            other.Send("MakeCall|201|202")
            Dim call1 As AllCommunications.clsCommunication = WaitForCall(State.Alerting)
            Assert.True(PumpUntil(Function() PopupAlertingCallWindow IsNot Nothing AndAlso PopupAlertingCallWindow.Visible))
            PopupAlertingCallWindow.ToolStripButtonDeflect.PerformClick()
            Assert.True(PhonebookSelectMode)
            ' The phone book's Select with the picked entry (AllPhoneBooks Bottom_Select_Click, from the alert window).
            Phone_DeflectOrTransferToPhoneData(PopupAlertingCallWindow.AlertingCommunication, New AllPhoneBooks.strucPhonebookData With {.Number = "299"})
            WaitState(call1, State.Idle)
            Assert.Equal("299", other.WaitFor(59)(1))
        End Using
    End Sub

    ' Pick up a call that rings at a buddy from the call menu (number in the To field): with PBX MDE and no call id
    ' known the buddy's device is snapshotted first; the call then connects here.
    <Fact>
    Public Sub PickupOfBuddyCall_BySnapshot_ConnectsHere()
        Connect("201")
        SettingsBS.strPBX = "MDE"
        Using buddy As New Party(port, "202"), caller As New Party(port, "203")
            caller.Send("MakeCall|203|202")
            buddy.WaitFor(57)
            MainWindow.PhoneRichtTextTo.Text = "202"
            PerformItemClick(MainWindow.Comm_Strip1Pickup)
            Assert.Equal("203", WaitForCall(State.Connected).CallData.CTI_Caller)
            Assert.Equal("202", buddy.WaitFor(58)(1))
        End Using
    End Sub

    ' Call completion on a call that rings: camp-on leaves it ringing, intrusion connects it; callback ends it and
    ' the called device, once free, calls back.
    <Fact>
    Public Sub CampOnIntrusionCallback_AsTheTelephoneSystemAnswersThem()
        Connect("201")
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Dial("202")
            PerformItemClick(MainWindow.Comm_Strip1Campon)
            PerformItemClick(MainWindow.Comm_Strip1Intrusion)
            WaitState(call1, State.Connected)
            MainWindow.PhoneControlToolStrip_Down.PerformClick()
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
            Dim call2 As AllCommunications.clsCommunication = Dial("202")
            PerformItemClick(MainWindow.Comm_Strip1Callback)
            WaitState(call2, State.Idle)
            Assert.Equal("202", WaitForCall(State.Alerting).CallData.CTI_Caller)
        End Using
    End Sub

    ' ACD agent state (ACDvisiblevar): Ready logs on with the ACD group string, Pause goes not ready and back; the
    ' buttons follow the agent events.
    <Fact>
    Public Sub AcdButtonsSetTheAgentStateAndFollowItsEvents()
        Connect("201")
        SettingsBS.ACDvisiblevar = True
        SettingsBS.ACDPinUsed = False
        SetPBXspecificParameters(SettingsBS.strPBX)
        Using monitor As New Party(port, "201")
            MainWindow.PhoneControlToolStrip_Ready.PerformClick()
            Assert.True(PumpUntil(Function() MainWindow.PhoneControlToolStrip_Ready.Checked))
            Assert.Equal(ACDgetGroupString(), monitor.WaitFor(72)(9))
            MainWindow.PhoneControlToolStrip_Pause.PerformClick()
            Assert.True(PumpUntil(Function() MainWindow.PhoneControlToolStrip_Pause.Checked))
            Assert.Equal(AllCommunications.enumACDState.NotReady, gDevice.ACDData.State)
            MainWindow.PhoneControlToolStrip_Pause.PerformClick()
            Assert.True(PumpUntil(Function() Not MainWindow.PhoneControlToolStrip_Pause.Checked))
            Assert.Equal(AllCommunications.enumACDState.Ready, gDevice.ACDData.State)
        End Using
    End Sub

    ' Buddy presence from the buddy's TSAPI monitor: 202 ringing, connected and idle as its call changes; the buddy's
    ' Communications window shows the call's other party.
    <Fact>
    Public Sub BuddyFollowsItsDevicesCalls()
        Connect("201")
        Dim saved As Object() = {BuddyWindow, gcolBuddyGroups}
        Try
            Dim buddy As AllBuddies.strucBuddy = AddBuddy("202")
            Using other As New Party(port, "202"), caller As New Party(port, "203")
                caller.Send("MakeCall|203|202")
                Assert.True(PumpUntil(Function() BuddyState(buddy) = State.Alerting))
                other.Send("AnswerCall|" & other.WaitFor(57)(0) & ":202")
                Assert.True(PumpUntil(Function() BuddyState(buddy) = State.Connected))
                ' Its Communications window (with showpickupnamevar): the caller's card, wide enough for its "Caller" link.
                SettingsBS.showpickupnamevar = True
                load_BuddyWindow() ' the buddy menu's texts, as at the start
                PerformBuddyMenu(buddy, MainWindow.Buddylist_Communications)
                Using window As BuddyCommunicationForm = Buddies.GetBuddyByID("b1").BuddyCommunication
                    Dim card As UserDataDisplay = window.LayoutComms.Controls.OfType(Of UserDataDisplay)().Single()
                    Assert.True(card.Width > card.ToolStripDetail.Width, "card " & card.Width)
                    Assert.Equal(arrRes(SettingsBS.resvar, 1026), card.ToolStripButtonDetail.Text)
                End Using
                other.Send("ClearConnection|" & other.WaitFor(59)(0) & ":202")
                Assert.True(PumpUntil(Function() buddy.colCommunications.Count = 0))
            End Using
            Assert.Equal(0, Communications.colCommunications.Count)
        Finally
            BuddyWindow = saved(0) : gcolBuddyGroups = saved(1)
        End Try
    End Sub

    ' Through the BS server (its own stand-in program here, with a TCP port of its own): the buddy 202, monitored
    ' there while a call already rings at it, shows that call from the snapshot and follows it from the
    ' EVSTATUPD lines; with ControlViaBSServer a dial goes out as CALLMAKECALL and the telephone system places it;
    ' Deflect (from) in the buddy menu sends REQDEFLECT, and the call ringing at 202 rings here.
    <Fact>
    Public Sub ViaBSServer_PresenceDialAndDeflect()
        WithBSServer(True, Sub(tsPort As Integer)
                               Using other As New Party(tsPort, "202"), caller As New Party(tsPort, "203")
                                   caller.Send("MakeCall|203|202")
                                   other.WaitFor(57)
                                   Dim buddy As AllBuddies.strucBuddy = AddBuddy("202")
                                   ' Presence and the own calls from EVSTATUPD alone: the program forgets its TSAPI monitors.
                                   goTSAPI.colMonXTable.Clear()
                                   Assert.True(PumpUntil(Function() BuddyState(buddy) = State.Alerting))
                                   PerformBuddyMenu(buddy, MainWindow.Buddylist_DeflectFrom)
                                   Assert.Equal("201", other.WaitFor(58)(2))
                                   Dim call1 As AllCommunications.clsCommunication = WaitForCall(State.Alerting)
                                   Assert.True(PumpUntil(Function() buddy.colCommunications.Count = 0))
                                   Phone_Command("CLEAR", call1)
                                   Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
                                   MainWindow.PhoneRichtTextTo.Text = "202"
                                   MainWindow.PhoneControlToolStrip_Up.PerformClick()
                                   Assert.Equal("201", other.WaitFor(57)(2))
                               End Using
                           End Sub)
    End Sub

    ' Call diversion typed into the Diversion editor's number field (its steps go through the BS server to the
    ' telephone system) shows on the status bar's Forward button as checked, and the telephone system sends the
    ' calls for 201 on to the target at once. The editor's window holds its Apply/Close strip, and Close hides it.
    ' Opened before or after the Diversion page, the window holds the kinds' box whole and Apply/Close on the strip.
    <Fact>
    Public Sub DiversionFromTheEditor_ShownOnForward_CallsGoToTheTarget()
        WithBSServer(False, Sub(tsPort As Integer)
                                With MainWindow
                                    Dim whole As Action = Sub()
                                                              Application.DoEvents()
                                                              Dim kind As Drawing.Rectangle = DiversionWindow.RectangleToClient(.Diversion_chkDirect.RectangleToScreen(.Diversion_chkDirect.ClientRectangle))
                                                              Assert.True(kind.Right <= DiversionWindow.ClientSize.Width AndAlso .Diversion_chkDirect.Right <= .Diversion_grpDiversion.ClientSize.Width,
                                                                          "kinds to " & kind.Right & " in " & DiversionWindow.ClientSize.Width & ", their box " & .Diversion_grpDiversion.Width)
                                                              Assert.False(.FeatureDiversionEditButtonApply.IsOnOverflow OrElse .FeatureDiversionEditButtonClose.IsOnOverflow)
                                                          End Sub
                                    .StatusForward.PerformClick()
                                    Assert.True(PumpUntil(Function() gBuddy.DiversionTypeString = "0000000")) ' the editor shows the answer
                                    whole()
                                    Assert.True(.Diversion_UserData.DetailButtonVisible) ' its button opens the number field
                                    .Diversion_UserData.ToolStripButtonDetail.PerformClick()
                                    Application.DoEvents()
                                    ' Apply/Close lie inside the window, below the target's fields.
                                    Dim strip As Drawing.Rectangle = DiversionWindow.RectangleToClient(.FeatureDiversionEditToolStrip.RectangleToScreen(.FeatureDiversionEditToolStrip.ClientRectangle))
                                    Assert.True(DiversionWindow.ClientRectangle.Contains(strip), "strip at " & strip.ToString)
                                    Assert.True(strip.Top >= DiversionWindow.RectangleToClient(.Diversion_UserData.RectangleToScreen(.Diversion_UserData.ClientRectangle)).Bottom)
                                    .Diversion_UserData.cboPhone.Text = "299"
                                    .Diversion_chkDirect.Checked = True
                                    PerformItemClick(.FeatureDiversionEditButtonApply)
                                    Assert.True(PumpUntil(Function() .StatusForward.Checked, 20))
                                    PerformItemClick(.FeatureDiversionEditButtonClose)
                                    Assert.True(PumpUntil(Function() Not DiversionWindow.Visible))
                                    .ToolStripSplitButtonDiversion.PerformClick()
                                    .StatusForward.PerformClick()
                                    whole()
                                End With
                                Using caller As New Party(tsPort, "203")
                                    caller.Send("MakeCall|203|201")
                                    Assert.Equal("299", caller.WaitFor(59)(1))
                                End Using
                                Assert.Equal(0, Communications.colCommunications.Count)
                            End Sub)
    End Sub

    ' Runs body(TSAPI port) with 201 connected to a telephone system and BS server of its own (their program with a
    ' TCP port of its own), the BS server's settings for 201 read at logon.
    Private Sub WithBSServer(ByVal controlViaBSServer As Boolean, ByVal body As Action(Of Integer))
        Dim bsDir As String = NewTempDir()
        Dim bsPort As Integer = FreeUdpPort(), tsPort As Integer = FreeUdpPort()
        IO.File.WriteAllText(bsDir & "devices.txt", "201/127.0.0.1/1" & vbCrLf & "202/127.0.0.1/1" & vbCrLf)
        IO.File.WriteAllText(bsDir & "features.txt", "201=1,1" & vbCrLf)
        IO.File.WriteAllText(bsDir & "settings_201.ini", String.Join(vbCrLf, "devicevar=201", "servernamevar=127.0.0.1", "protocolvar=0",
            "BSServerNamevar=127.0.0.1", "BSServerPortvar=" & bsPort, "ControlViaBSServer=" & controlViaBSServer, "UseRAServer=False", "UpdateOn=False"))
        Dim exe As String = IO.Path.GetFullPath(IO.Path.Combine(BuildDir, "..", "..", "..", "..", "stubs", "BSServer", "bin", "Release", "net48", "SolvoLioBSServer.exe"))
        Dim bs As Process = StartProgram(exe, """" & bsDir & """ " & bsPort & " 127.0.0.1 /tsapiport=" & tsPort, bsDir)
        Dim saved As Object() = {BuddyWindow, gcolBuddyGroups, oTCPConnection, strResponseKey, settingsreadfinished, BSServerNotAllowed}
        Try
            Assert.True(PumpUntil(Function() Listens(bsPort) AndAlso Listens(tsPort)))
            Environment.SetEnvironmentVariable("CSTA32_SERVER", "127.0.0.1:" & tsPort)
            Connect("201")
            Dim handle As IntPtr = MainWindow.Handle ' the BS server's lines reach the form through Invoke
            SettingsBS.BSServerNamevar = "127.0.0.1"
            SettingsBS.BSServerPortvar = bsPort
            oTCPConnection = New clsTCPConnection
            oTCPConnection.StartUpServer()
            Assert.True(ConnectInfo.BSServerconnected)
            Assert.Equal(controlViaBSServer, SettingsBS.ControlViaBSServer)
            body(tsPort)
        Finally
            ' The connection's handlers go first: its end must not reach the program from the socket's thread.
            If oTCPConnection IsNot Nothing Then oTCPConnection.SocketClient = Nothing
            BuddyWindow = saved(0) : gcolBuddyGroups = saved(1) : oTCPConnection = saved(2)
            strResponseKey = saved(3) : settingsreadfinished = saved(4) : BSServerNotAllowed = saved(5)
            Environment.SetEnvironmentVariable("CSTA32_SERVER", "127.0.0.1:" & port)
            EndProcess(bs)
        End Try
    End Sub

    Private Function Answered(ByVal other As Party, ByVal device As String) As AllCommunications.clsCommunication
        Dim c As AllCommunications.clsCommunication = Dial(device)
        other.Send("AnswerCall|" & other.WaitFor(57)(0) & ":" & device)
        WaitState(c, State.Connected)
        Return c
    End Function

    Private Shared Sub WaitState(ByVal c As AllCommunications.clsCommunication, ByVal s As State)
        Assert.True(PumpUntil(Function() c.CallData.ConnectionState = s), "state " & s.ToString & ", is " & c.CallData.ConnectionState.ToString)
    End Sub

    ' A buddy of the device in the buddy field (a buddy group of the settings, the field built as at start, an
    ' internal number of this server), monitored as the start monitors the buddies.
    Private Function AddBuddy(ByVal device As String) As AllBuddies.strucBuddy
        BuddyWindow = New BuddyForm
        gcolBuddyGroups = New Collection
        IO.File.WriteAllText(dataDir & "buddies.ini", String.Join(vbCrLf, "maxrow=2", "maxcol=2", "BuddyGroup=Team", "_Buddy=1||1||0||Buddy||" & device & "||b1"))
        read_ini_BS("buddies.ini", False, True)
        Start_BuddyLoadIconsAndColors()
        MainWindow.Initiate_BuddyField()
        Dim buddy As AllBuddies.strucBuddy = Buddies.GetBuddyByID("b1")
        buddy.PhonebookData.Server = "127.0.0.1"
        buddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Intern
        Buddy_StartMonitorAndSnapshot_All()
        Assert.True(PumpUntil(Function() goTSAPI.isMonitored(device)))
        Return buddy
    End Function

    ' A buddy menu item of the buddy's cell: a right click opens the field's context menu, then the item.
    Private Shared Sub PerformBuddyMenu(ByVal buddy As AllBuddies.strucBuddy, ByVal item As ToolStripItem)
        Dim cell As Control = MainWindow.CellPanelList.Item(buddy.CellListIndex)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cell, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        PerformItemClick(item)
    End Sub

    Private Shared Function Listens(ByVal tcpPort As Integer) As Boolean
        Try
            Using New Net.Sockets.TcpClient("127.0.0.1", tcpPort)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared Function BuddyState(ByVal buddy As AllBuddies.strucBuddy) As State
        If buddy.colCommunications.Count = 0 Then Return State.Idle
        Return CType(buddy.colCommunications(1), AllCommunications.clsCommunication).CallData.ConnectionState
    End Function

End Class
