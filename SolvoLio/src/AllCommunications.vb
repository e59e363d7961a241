''' <summary>
''' The list of current communications (calls, SMS, instant and UM messages) of one device. Each one is a
''' clsCommunication with its call data and, once added, its tab, tab page and panel in the main window.
''' RemoveCommunication (reached by closing a tab or by ClearCommunications) raises Communication_Released.
''' </summary>
Public Class AllCommunications

    Public Event Communication_Released(ByVal RemovedCommunication As clsCommunication)

    ''' <summary>1-based VB Collection of clsCommunication, in the order they were added.</summary>
    Public colCommunications As New Collection
    ''' <summary>The "new communication" page; GetSelected returns it while no communication panel is shown.</summary>
    Public NewCommunication As New clsCommunication
    Public LastDialedNumber As String = ""
    Public Expanded As Boolean = True
    Private LastHoldCallID As Long

#Region "Enums and structures"
    ' Names that producers and consumers use for one state share one value (e.g. Hold/Held/Holding/Onhold), so
    ' that a branch testing either name runs. Idle..Failed carry the CSTA local connection state numbers, and
    ' ForwardSet/InfoStartBP the codes 100/101 of EVSTATUPD, as ConvertOldStateToConnectionState reads them.
    Public Enum enumConnectionState
        Idle = 0
        Initiate = 1
        Alerting = 2
        Connected = 3
        Hold = 4
        Queued = 5
        Failed = 6
        RingBack = 7
        TotalIdle = 8
        CancelCall = 9
        Conference = 10
        Conferenced = 11
        Transfering = 12
        disconnected = 13
        OnholdbyOrig = 14
        OnholdbyTrans = 15
        AlertingCircular = 16
        Offline = 17
        Away = 18
        Unavailable = 19
        InfoBlocked = 20
        cPUserLogInB = 21
        cPUserLogOutB = 22
        Unknown = 23
        ForwardSet = 100            ' diversion on/off (substate)
        InfoStartBP = 101           ' BP info on/off (substate)
        DiversionEvent = 102        ' diversion data (strucBuddy)
        InfoEvent = 103             ' BP info text (strucBuddy)
        InfoBackStageEvent = 104    ' BS info string (strucBuddy)
        Finished = Idle
        Initiated = Initiate
        Dialing = Initiate
        Dialling = Initiate
        ESTABLISHED = Connected
        Retrieved = Connected
        Held = Hold
        Holding = Hold
        Onhold = Hold
        Alerted = RingBack
        Connecting = RingBack
        CallForwardigAllActivated = ForwardSet
        SetInfoBPOnOff = InfoStartBP
        InfoEventSimpleOnOff = InfoStartBP
        ForwardCancelled = DiversionEvent
        InfoDiversion = DiversionEvent
        InfoCancelledBP = InfoEvent
        InfoBP = InfoEvent
        InfoStartBS = InfoBackStageEvent
        InfoBS = InfoBackStageEvent
    End Enum

    Public Enum enumCallStates
        Undefined = 0
        Idle = 1
        Initiate = 2
        Alerting = 3
        Connected = 4
        Hold = 5
        RingBack = 6
        Failed = 7
        DialStart = 8
        ctiCallEnded = 9
        ctiCallBegin = Alerting         ' last state of a call that only rang: missed
        ctiCallHoldRemote = Hold        ' last state held or connected: answered
        ctiCallconference = Connected
    End Enum

    Public Enum enumCommTyp
        Phone_CTI = 0
        Phone_CTI_TAPI = 1
        Phone_CTI_TAPIMODEM = 2
        SMS = 3
        UMMessage = 4
        InstantMessage = 5
        PeerToPeerCall = 6
        SolvoLioConference = 7
        PhoneConference = 8
        LINE = 9
        PARKPAGE = 10
        RECORDER = 11
        TSP_Comm = 12
        PhoneCall = Phone_CTI
        CSTA_Comm = Phone_CTI
        TAPI3_Comm = Phone_CTI_TAPI
        TAPI_Comm = Phone_CTI_TAPIMODEM
    End Enum

    ''' <summary>Also compared with clsTSAPI.UMSessionState (0 none, 1 ready, 2 and 3 streaming).</summary>
    Public Enum enumCommSubTyp
        UM_Ready = 1
        UM_SessionStartPlay = 2
        UM_SessionStartRecord = 3
        UM_Callback = 4
        UM_Text = 5
        UM_Voice = 6
    End Enum

    Public Enum enumACDState
        Undefined
        LoggedOn
        LoggedOff
        NotReady
        Ready
        WorkNotReady
        WorkReady
    End Enum

    Public Enum enumLookUpBase
        CTI_CallID
    End Enum

    Public Enum enumVisibility
        Hidden
    End Enum

    Public Enum enumConnectionSubState
        NONE = 0
    End Enum

    ''' <summary>Substate 1 of ForwardSet means the diversion is on.</summary>
    Public Enum enumConnectionSubStateForward
        Established = 1
    End Enum

    ''' <summary>Substate 1 of InfoStartBP means the info is on.</summary>
    Public Enum enumConnectionSubStateBPInfo
        Started = 1
    End Enum

    Public Structure strucACDButtonVisibility
        Public Clerical As enumVisibility
        Public Pause As enumVisibility
        Public Ready As enumVisibility
    End Structure
#End Region

#Region "Call data"
    Public Class clsCallData
        Public ConnectionState As enumConnectionState = enumConnectionState.Idle
        Public ConnectionSubState As Integer
        Public CTI_CallID As Integer
        Public CTI_Caller As String = ""
        Public CTI_Called As String = ""
        Public CTI_LastCaller As String = ""
        Public CTI_LastRedirection As String = ""
        Public CTI_ReleasingDevice As String = ""
        Public CTI_CustomerID As String = ""
        Public CTI_CallerAreaCode As String = ""
        Public CTI_CallerAreaCodeName As String = ""
        Public CTI_CallerAreaCodeStraight As String = ""
        Public CTI_CallerLocalNumber As String = ""
        Public CTI_Caller_PhonebookItem As AllPhoneBooks.strucPhonebookData
        Public CTI_CallState As enumCallStates
        Public CTI_LastCallState As enumCallStates
        Public CTI_EventCause As clsTSAPI.enumEventCause
        Public MessageType As String = ""
        Public MessageString As String = ""
        Public SolicitedEvent As Boolean
        Public wasDiverted As Boolean
        Public isSlave As Boolean
        ''' <summary>JulMar CallStateEventArgs of a TAPI modem call (used late-bound).</summary>
        Public TAPI_CallControl As Object
        Public TAPI_CallID As String = ""
        Public TAPI_CallState As enumCallStates
        Public TAPI_CorrelationTime As Double
        Public TAPI_VideoWindow As Object
        ''' <summary>A property, because callers also write IamTheCaller().</summary>
        Public Property IamTheCaller As Boolean
    End Class
#End Region

#Region "Communication"
    Public Class clsCommunication
        Public CallData As New clsCallData
        Public CommTyp As enumCommTyp
        Public CommSubTyp As enumCommSubTyp
        Public Device As String = ""
        Public Computer As String = ""
        ''' <summary>999999 marks an internal UM journal or voice-mail update.</summary>
        Public TabIndex As Integer
        Public isPickupviaBuddy As Boolean
        ''' <summary>Time of day the communication was created; the duration label counts from it.</summary>
        Public StartTime As TimeSpan = Now.TimeOfDay
        Public DeflectionTime As TimeSpan
        ' The GUI parts below are built by AllCommunications.AddCommunication.
        Public Tab As ToolStripSplitButton
        Public TabPage As TabPages.TabPage
        Public Panel As Panel
        Public Header As clsHeaderTemplate
        Public Duration As Label
        Public UserData As UserDataDisplay
        ''' <summary>Recipient rows of an SMS, UM or instant message; Nothing for calls.</summary>
        Public SMSGrid As DataGridView
        Public WithEvents TimerDoubleClickHold As System.Windows.Forms.Timer
        Friend Owner As AllCommunications

        ''' <summary>The name of the party shown in UserData, or "".</summary>
        Public ReadOnly Property Name As String
            Get
                Try
                    Return UserData.PhoneData.Name
                Catch
                    Return ""
                End Try
            End Get
        End Property

        ''' <summary>Closes the communication: it leaves its list, its tab and panel go, Communication_Released is raised.</summary>
        Public Sub WindowsCloseClick_Communication(ByVal sender As Object, ByVal e As EventArgs)
            If Not Owner Is Nothing Then Owner.RemoveCommunication(Me)
        End Sub

        Friend Sub CreateGUI()
            Try
                Tab = New ToolStripSplitButton With {.Text = CallData.CTI_Caller, .Tag = New strucButtonTag With {.Name = "Communication", .Blink = True, .MyObject = Me}}
                TabPage = New TabPages.TabPage(CallData.CTI_Caller)
                TimerDoubleClickHold = New System.Windows.Forms.Timer With {.Interval = SystemInformation.DoubleClickTime}
                Panel = New Panel With {.Name = "CommunicationPanel", .Dock = DockStyle.Fill, .Visible = False, .Tag = False}
                Duration = New Label With {.AutoSize = True, .Dock = DockStyle.Right, .BackColor = Color.Transparent}
                AddHandler Tab.ButtonClick, AddressOf Tab_ButtonClick
                AddHandler Tab.TextChanged, AddressOf Tab_TextChanged
                Header = New clsHeaderTemplate
                Header.Controls.Add(Duration)
                Panel.Controls.Add(Header)
            Catch
            End Try
            Try
                Select Case CommTyp
                    Case enumCommTyp.SMS, enumCommTyp.UMMessage, enumCommTyp.InstantMessage
                        Duration.Visible = False
                        ' Shown at once: a row sent through the BS server is added without showing the grid.
                        SMSGrid = SMS_Grid_Create()
                        SMSGrid.Visible = True
                        Panel.Controls.Add(SMSGrid)
                        SMSGrid.BringToFront()
                    Case Else
                        UserData = New UserDataDisplay With {.Dock = DockStyle.Fill}
                        UserData.PhoneData = New AllPhoneBooks.strucPhonebookData
                        Panel.Controls.Add(UserData)
                        UserData.BringToFront()
                End Select
            Catch
            End Try
            Try
                Tab.Visible = Owner.Expanded
                MainWindow.ToolStripCommunication.Items.Add(Tab)
                MainWindow.ToolStripContainerM1.ContentPanel.Controls.Add(Panel)
                MainWindow.CommTabPages.Add(TabPage)
                AddHandler MainWindow.CommTabPages.CurrentPageChanged, AddressOf CommTabPages_CurrentPageChanged
            Catch
            End Try
        End Sub

        Friend Sub DisposeGUI()
            Try
                RemoveHandler MainWindow.CommTabPages.CurrentPageChanged, AddressOf CommTabPages_CurrentPageChanged
                If CBool(Panel.Tag) Then MainWindow.ToolStripSplitButtonCommunicationNew.PerformButtonClick()
                MainWindow.CommTabPages.Remove(TabPage)
            Catch
            End Try
            Try
                TimerDoubleClickHold.Stop()
                If Not Tab.Owner Is Nothing Then Tab.Owner.Items.Remove(Tab)
                Tab.Dispose()
                Panel.Dispose()
            Catch
            End Try
        End Sub

        ''' <summary>Shows this communication's panel and hides the others and the new-communication panel.</summary>
        Private Sub ShowPanel()
            If Owner Is Nothing Then Return
            Try
                MainWindow.PanelCommunicationNew.Visible = False
            Catch
            End Try
            For Each c As clsCommunication In Owner.colCommunications
                Try
                    c.Panel.Visible = c Is Me
                    c.Panel.Tag = c Is Me
                Catch
                End Try
            Next
            Try
                Panel.BringToFront()
                MainWindow.Select_MainPanel("COMMUNICATION")
            Catch
            End Try
        End Sub

        Private Sub Tab_ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            ShowPanel()
            Try
                ' The page change runs MainForm's CommTabPages handler, which sets the buttons for this communication.
                MainWindow.CommTabPages.CurrentPage = TabPage
                MainWindow.Form_SetLastSelectedItem(sender)
            Catch
            End Try
        End Sub

        Private Sub Tab_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                TabPage.Text = Tab.Text.Trim
                Header.TextLabel.Text = Tab.Text.Trim
            Catch
            End Try
        End Sub

        Private Sub CommTabPages_CurrentPageChanged(ByVal currentPage As TabPages.TabPage, ByVal previousPage As TabPages.TabPage)
            If currentPage Is TabPage AndAlso Not TabPage Is Nothing Then ShowPanel()
        End Sub

        ''' <summary>The first press arms the timer; a second press while it runs is a double-click.</summary>
        Private Sub TimerDoubleClickHold_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDoubleClickHold.Tick
            TimerDoubleClickHold.Stop()
        End Sub
    End Class
#End Region

#Region "List"
    ''' <summary>Adds the communication to the list and builds its tab, tab page and panel.</summary>
    Public Sub AddCommunication(ByVal Communication As clsCommunication)
        Communication.Owner = Me
        colCommunications.Add(Communication)
        ' Calls of a monitored buddy device (its own list) get no call tab.
        If Me Is modApplication.Communications Then Communication.CreateGUI()
    End Sub

    ''' <summary>Takes the communication out of the list, drops its GUI and raises Communication_Released.</summary>
    Public Sub RemoveCommunication(ByVal Communication As clsCommunication)
        For i As Integer = 1 To colCommunications.Count
            If colCommunications(i) Is Communication Then
                colCommunications.Remove(i)
                ' An SMS tab's sent and failed rows go to the journal before its grid goes.
                If Communication.CommTyp = enumCommTyp.SMS Then SMS_Journal(Communication)
                Communication.DisposeGUI()
                Communication.Owner = Nothing
                RaiseEvent Communication_Released(Communication)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Removes every communication in the given state; Unknown removes all of them.</summary>
    Public Sub ClearCommunications(ByVal State As enumConnectionState)
        For i As Integer = colCommunications.Count To 1 Step -1
            Dim c As clsCommunication = colCommunications(i)
            If State = enumConnectionState.Unknown OrElse c.CallData.ConnectionState = State Then RemoveCommunication(c)
        Next
    End Sub

    Public Function Find(ByVal ID As Long, ByVal LookUpBase As enumLookUpBase) As clsCommunication
        For Each c As clsCommunication In colCommunications
            If LookUpBase = enumLookUpBase.CTI_CallID AndAlso c.CallData.CTI_CallID = ID Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The communication whose panel is shown, else NewCommunication.</summary>
    Public Function GetSelected() As clsCommunication
        For Each c As clsCommunication In colCommunications
            Try
                If CBool(c.Panel.Tag) Then Return c
            Catch
            End Try
        Next
        Return NewCommunication
    End Function

    Public Function GetCommunicationFromPage(ByVal Page As TabPages.TabPage) As clsCommunication
        For Each c As clsCommunication In colCommunications
            If Not Page Is Nothing AndAlso c.TabPage Is Page Then Return c
        Next
        Return Nothing
    End Function

    Public Function GetCommunicationFromPanel(ByVal Panel As Panel) As clsCommunication
        For Each c As clsCommunication In colCommunications
            If Not Panel Is Nothing AndAlso c.Panel Is Panel Then Return c
        Next
        Return Nothing
    End Function

    Public Function GetCommunicationList(ByVal State As enumConnectionState) As Collection
        Dim List As New Collection
        For Each c As clsCommunication In colCommunications
            If c.CallData.ConnectionState = State Then List.Add(c)
        Next
        Return List
    End Function

    Public Function GetAlertingCommunication() As clsCommunication
        For Each c As clsCommunication In GetCommunicationList(enumConnectionState.Alerting)
            Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The tab of a ringing call, else of a connected one, else the new-communication tab.</summary>
    Public Function GetCommunicationTabRingOrSpeechOrNew() As ToolStripSplitButton
        For Each State As enumConnectionState In {enumConnectionState.Alerting, enumConnectionState.Connected}
            For Each c As clsCommunication In GetCommunicationList(State)
                If Not c.Tab Is Nothing Then Return c.Tab
            Next
        Next
        Return MainWindow.ToolStripSplitButtonCommunicationNew
    End Function

    ''' <summary>Shows or hides the communication tabs.</summary>
    Public Sub ExpandTab(ByVal Expand As Boolean)
        Expanded = Expand
        For Each c As clsCommunication In colCommunications
            Try
                c.Tab.Visible = Expand
            Catch
            End Try
        Next
    End Sub

    Public Sub LastHoldCallIDSet(ByVal CallID As Long)
        LastHoldCallID = CallID
    End Sub

    Public Function LastHoldCallIDGet() As Long
        Return LastHoldCallID
    End Function
#End Region

#Region "States"
    ''' <summary>A numeric state of an EVSTATUPD line (e.g. "3" Connected, "100" diversion on/off); other text gives Unknown.</summary>
    Public Function ConvertOldStateToConnectionState(ByVal OldState As String) As enumConnectionState
        If IsNumeric(OldState) AndAlso [Enum].IsDefined(GetType(enumConnectionState), CInt(OldState)) Then Return CType(CInt(OldState), enumConnectionState)
        Return enumConnectionState.Unknown
    End Function

    ''' <summary>Key in ImageListGeneral15, as in the buddy colour list: alerting red, idle grey, busy yellow.</summary>
    Public Function GetConnectionStateIconKey(ByVal State As enumConnectionState) As String
        Select Case State
            Case enumConnectionState.Alerting, enumConnectionState.AlertingCircular : Return "BUTTONRED"
            Case enumConnectionState.Idle, enumConnectionState.TotalIdle, enumConnectionState.Unknown : Return "BUTTONGREY"
            Case Else : Return "BUTTONYELLOW"
        End Select
    End Function

    ''' <summary>The state text of the buddy colour list (alerting, idle, busy) in the current language.</summary>
    Public Function getConnectionStateString(ByVal State As enumConnectionState) As String
        Select Case GetConnectionStateIconKey(State)
            Case "BUTTONRED" : Return arrRes(SettingsBS.resvar, 663)
            Case "BUTTONGREY" : Return arrRes(SettingsBS.resvar, 662)
            Case Else : Return arrRes(SettingsBS.resvar, 664)
        End Select
    End Function
#End Region

End Class
