Imports System.Linq
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit
Imports State = SolvoLio.AllCommunications.enumConnectionState

' TSAPI call control beyond dial and answer, through the program's own menus and buttons, against the stand-ins that
' TsapiCallTests starts (its fixture, Connect, Dial and the other party's stream, Party).
Partial Public Class TsapiCallTests

    ' Hold and retrieve from the call menu; a second dial is a consultation call that holds the first; Hold on the
    ' held call then alternates (PBX MDE): it is retrieved and the consultation call held.
    <Fact>
    Public Sub HoldRetrieve_ConsultationHolds_HoldOnTheHeldCallAlternates()
        Connect("201")
        SettingsBS.strPBX = "MDE"
        Using other As New Party(port, "202")
            Dim call1 As AllCommunications.clsCommunication = Answered(other, "202")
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
            Dim call1 As AllCommunications.clsCommunication = WaitForCall(State.Connected)
            Assert.Equal("203", call1.CallData.CTI_Caller)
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
            Dim back As AllCommunications.clsCommunication = WaitForCall(State.Alerting)
            Assert.Equal("202", back.CallData.CTI_Caller)
        End Using
    End Sub

    ' ACD agent state (ACDvisiblevar): Ready logs on with the ACD group string, Pause goes not ready and back; the
    ' buttons follow the agent events.
    <Fact>
    Public Sub AcdButtonsSetTheAgentStateAndFollowItsEvents()
        Connect("201")
        SettingsBS.ACDvisiblevar = True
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

    ' Buddy presence from the buddy's monitor: 202 ringing, connected and idle as its call changes.
    <Fact>
    Public Sub BuddyFollowsItsDevicesCalls()
        Connect("201")
        Dim buddy As AllBuddies.strucBuddy = AddBuddy("202")
        Using other As New Party(port, "202"), caller As New Party(port, "203")
            caller.Send("MakeCall|203|202")
            Assert.True(PumpUntil(Function() BuddyState(buddy) = State.Alerting))
            other.Send("AnswerCall|" & other.WaitFor(57)(0) & ":202")
            Assert.True(PumpUntil(Function() BuddyState(buddy) = State.Connected))
            other.Send("ClearConnection|" & other.WaitFor(59)(0) & ":202")
            Assert.True(PumpUntil(Function() buddy.colCommunications.Count = 0))
        End Using
        Assert.Equal(0, Communications.colCommunications.Count)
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

    ' A buddy of the device in the buddy field (the settings' buddy group, the field built as at start), monitored as
    ' the start monitors the buddies.
    Private Function AddBuddy(ByVal device As String) As AllBuddies.strucBuddy
        IO.File.WriteAllText(dataDir & "buddies.ini", String.Join(vbCrLf, "maxrow=2", "maxcol=2", "BuddyGroup=Team", "_Buddy=1||1||0||Buddy||" & device & "||b1"))
        read_ini_BS("buddies.ini", False, True)
        Start_BuddyLoadIconsAndColors()
        MainWindow.Initiate_BuddyField()
        Dim buddy As AllBuddies.strucBuddy = Buddies.GetBuddyByID("b1")
        buddy.PhonebookData.Server = "127.0.0.1"
        Buddy_StartMonitorAndSnapshot_All()
        Assert.True(PumpUntil(Function() goTSAPI.isMonitored(device)))
        Return buddy
    End Function

    Private Shared Function BuddyState(ByVal buddy As AllBuddies.strucBuddy) As State
        If buddy.colCommunications.Count = 0 Then Return State.Idle
        Return CType(buddy.colCommunications(1), AllCommunications.clsCommunication).CallData.ConnectionState
    End Function

End Class
