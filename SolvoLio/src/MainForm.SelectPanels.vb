' Loads speech-recognition vocabulary from the phonebooks, switches the new-communication type and
' the visible main panel, draws a gradient circle on a control, and applies buddy-state events to
' the buddy record and the status bar. SpeechDataLoad walks Books.colPhonebooks twice: once to
' decide whether any work is needed, and once to fill SpeechListBox1. Select_MainPanel first sets
' the toolbar check marks and records the choice in GUI_SplitState, then shows one panel group and
' hides the rest. Make_Buddy_States_Special branches on the connection state of CurComm. Diversion
' and info states copy values from ParamObject into the buddy, while other states can be routed
' through Communications to goTSAPI.CallDataAnalyse. Almost every step sits in its own Try block
' that discards errors, so one failing step does not stop the later ones.
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.IO.Directory
Imports SolvoLio.MainForm
Imports System.Drawing
Imports TabPages

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the speech vocabulary from the name of every row in every phonebook that is both
    ''' Active and Speech-enabled. The stop and transfer command words are appended, and recognition
    ''' is switched on, only when at least one name was loaded.
    ''' </summary>
    Sub SpeechDataLoad()
        Dim oB As AllPhoneBooks.strucPhonebook
        Dim oBC As AllPhoneBooks.strucPhonebookData
        Dim ctr As Integer = 0
        Dim FoundOne As Boolean = False
        Dim FoundOneReally As Boolean = False
        Dim MyRow As DataGridViewRow
        Dim MyCellValue(0) As Object
        Dim oException As Exception
        Dim mytest As AllPhoneBooks.enumDataSource

        ' This first pass only decides whether any phonebook qualifies. If the collection throws
        ' while it is being walked, FoundOneReally stays False and the method returns without
        ' touching the UI.
        Try
            For Each oB In Books.colPhonebooks
                If oB.Active = True And oB.Speech = True Then
                    FoundOneReally = True
                    Exit For
                End If
            Next
        Catch
        End Try
        If FoundOneReally = False Then Exit Sub
        Try
            Try
                ' The label uses the resource text with "..." removed. The whole progress setup is
                ' guarded so that a UI failure cannot block loading, and DoEvents lets the label
                ' and bar paint before the loop starts.
                StatusProgressLabel.Text = arrRes(SettingsBS.resvar, 910).Replace("...", "")
                StatusProgressBar.Style = ProgressBarStyle.Blocks
                StatusProgressLabel.Visible = True
                StatusProgressBar.Visible = True
                StatusProgressBar.Maximum = Books.colPhonebooks.Count
                System.Windows.Forms.Application.DoEvents()
            Catch
            End Try

            ' Clearing first means each call rebuilds the vocabulary from scratch, so calling it
            ' again does not add the same names twice.
            SpeechListBox1.Items.Clear()

            For Each oB In Books.colPhonebooks
                ctr = ctr + 1
                ' Only the data sources listed here add names. Any other source, such as Web, is
                ' skipped even when it is active and speech-enabled.
                Select Case oB.DataSource
                    Case AllPhoneBooks.enumDataSource.BS, AllPhoneBooks.enumDataSource.File, AllPhoneBooks.enumDataSource.SQL, _
                    AllPhoneBooks.enumDataSource.XML, AllPhoneBooks.enumDataSource.MSOutlook, AllPhoneBooks.enumDataSource.GoogleMail, _
                    AllPhoneBooks.enumDataSource.IMAP, AllPhoneBooks.enumDataSource.GoogleCalendar, _
                    AllPhoneBooks.enumDataSource.MSOutlookCalendar
                        If oB.Active = True And oB.Speech = True Then
                            Try
                                ' Each row's Tag must hold a strucPhonebookData. A row whose Tag
                                ' cannot be read that way is skipped by the inner Catch and does
                                ' not set FoundOne, so a book whose rows all fail adds nothing.
                                For Each MyRow In oB.DataGrid.Rows
                                    Try
                                        oBC = MyRow.Tag
                                        SpeechListBox1.AddItem(oBC.Name)
                                        FoundOne = True
                                    Catch
                                    End Try
                                Next
                            Catch
                            End Try
                        End If
                End Select
            Next 'PhoneBooks
            If FoundOne = True Then
                Try
                    ' Each command word is added only when its setting is non-empty. If adding
                    ' either one throws, the failure is logged and recognition is still attempted
                    ' below.
                    If SettingsBS.SpeechStop.Length > 0 Then SpeechListBox1.AddItem(SettingsBS.SpeechStop)
                    If SettingsBS.SpeechTransfer.Length > 0 Then SpeechListBox1.AddItem(SettingsBS.SpeechTransfer)
                Catch
                    log_add("SPEECH", "Error: Could not add Stop and/or Transfer to speech recognition.")
                End Try
                Try
                    SpeechListBox1.SpeechEnabled = True
                Catch
                    log_add("SPEECH", "Error: Could not initiate speech recognition. SpeechEnabled=True failed")
                End Try
            End If
            Try
                ' Hides the progress display whether or not any names were found, and clears the
                ' label so stale text does not reappear the next time it is shown.
                StatusProgressBar.Visible = False
                StatusProgressLabel.Visible = False
                StatusProgressLabel.Text = ""
            Catch
            End Try
        Catch oException
            ' Only errors that escape the inner handlers reach this point, for example a failure
            ' while walking Books.colPhonebooks in the second pass.
            log_add("SPEECH", "Error: General problem while initiating speech recognition. " & oException.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the combo text to the entry of PhoneNewComboSelections at index 0 to 3 that matches the
    ''' requested type. For example, a request for InstantMessage while the combo holds two items
    ''' becomes SMS, so the text becomes PhoneNewComboSelections(2). Any error leaves the combo text
    ''' as it was.
    ''' </summary>
    Public Sub Select_NewCommunicationType(ByVal NewCommType As enumNewCommType)
        Try
            If NewCommType = enumNewCommType.InstantMessage And PhoneNewCombo.Items.Count < 3 Then _
            NewCommType = enumNewCommType.SMS

            Select Case NewCommType
                Case enumNewCommType.Telephony
                    PhoneNewCombo.Text = PhoneNewComboSelections(0)
                Case enumNewCommType.eMail
                    PhoneNewCombo.Text = PhoneNewComboSelections(1)
                Case enumNewCommType.SMS
                    PhoneNewCombo.Text = PhoneNewComboSelections(2)
                Case enumNewCommType.InstantMessage
                    PhoneNewCombo.Text = PhoneNewComboSelections(3)
            End Select
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Shows one of four main views, with the selection matched case-insensitively through UCase.
    ''' Phase one sets the toolbar checks and records the choice. Phase two swaps panel visibility.
    ''' An unrecognized string changes neither checks nor panels, but is still stored as
    ''' LastSelectedToolbar.
    ''' </summary>
    Sub Select_MainPanel(ByVal strSelection As String)
        Dim oPhonebook As AllPhoneBooks.strucPhonebook
        Dim DeselectedColor As Color = Color.SteelBlue

        Try
            strSelection = UCase(strSelection)
            Select Case strSelection
                Case "COMMUNICATION"
                    ToolStrip3Communication.Checked = True
                    ToolStrip3Journal.Checked = False
                    ToolStrip3Phonebooks.Checked = False
                Case "JOURNAL"
                    ToolStrip3Communication.Checked = False
                    ToolStrip3Journal.Checked = True
                    ToolStrip3Phonebooks.Checked = False
                Case "FEATURE"
                    ToolStrip3Communication.Checked = False
                    ToolStrip3Journal.Checked = False
                    ' FEATURE clears all three toolbar checks.
                    ToolStrip3Phonebooks.Checked = False
                Case "PHONEBOOK"
                    ToolStrip3Communication.Checked = False
                    ToolStrip3Journal.Checked = False
                    ToolStrip3Phonebooks.Checked = True
            End Select
            ' The stored value is the uppercased string, even when it matched no case above.
            GUI_SplitState.LastSelectedToolbar = strSelection
        Catch
        End Try
        Try
            Select Case strSelection
                Case "COMMUNICATION"
                    ' BringToFront keeps the communication container above any panels that were
                    ' re-parented into the same area.
                    ToolStripContainerM1.Visible = True
                    ToolStripContainerM1.BringToFront()
                    JournalPanel1.Visible = False
                    JournalPanel2.Visible = False
                    FeaturePanel1.Visible = False
                    PhonebookPanel1.Visible = False
                Case "JOURNAL"
                    ' The journal panels are re-parented into PanelM1 and PanelM2 each time they
                    ' are shown, so they occupy the main split areas while this view is active.
                    JournalPanel1.Parent = PanelM1
                    JournalPanel2.Parent = PanelM2
                    JournalPanel1.Visible = True
                    JournalPanel2.Visible = True
                    ToolStripContainerM1.Visible = False
                    PhonebookPanel1.Visible = False
                    FeaturePanel1.Visible = False
                Case "FEATURE"
                    ' Only PanelM1 is used here. PanelM2 keeps whatever it already contains.
                    FeaturePanel1.Parent = PanelM1
                    FeaturePanel1.Visible = True
                    ToolStripContainerM1.Visible = False
                    PhonebookPanel1.Visible = False
                    JournalPanel1.Visible = False
                    JournalPanel2.Visible = False
                Case "PHONEBOOK"
                    PhonebookPanel1.Parent = PanelM1
                    PhonebookPanel1.Visible = True
                    PhonebookPanel1.BringToFront()
                    ' The Phonebooks button takes its text color from the Journal button.
                    ToolStrip3Phonebooks.ForeColor = ToolStrip3Journal.ForeColor
                    ToolStripContainerM1.Visible = False
                    JournalPanel1.Visible = False
                    JournalPanel2.Visible = False
                    FeaturePanel1.Visible = False
                    Dim ONeedsVisualization As Boolean = False
                    Try
                        ' When no phonebook tab is current, the result book's tab becomes current
                        ' so that GetSelected below has a page to work from.
                        If PhonebookTabPages.CurrentPage Is Nothing Then
                            PhonebookTabPages.CurrentPage = Books.GetResultBook.TabPage
                        End If
                    Catch
                    End Try
                    Try
                        oPhonebook = Nothing
                        ' oPhonebook is reset first. If GetSelected throws, the remaining lines
                        ' are skipped by the Catch and no stale book is touched. The bottom tool
                        ' strip is shown only in phonebook select mode or for Web-sourced books.
                        oPhonebook = Books.GetSelected  'Load data if necessary
                        oPhonebook.ToolStripBottom.Visible = PhonebookSelectMode Or oPhonebook.DataSource = AllPhoneBooks.enumDataSource.Web
                        oPhonebook.Panel.BringToFront()
                        oPhonebook.Panel.Refresh()
                    Catch
                    End Try
            End Select
        Catch
            ' Only errors in the panel-switching phase beep. Errors in the toolbar phase are
            ' discarded silently, and the inner Try blocks stop most phonebook errors from
            ' reaching here.
            Beep()
        End Try
    End Sub
    ''' <summary>
    ''' Draws straight onto the window behind obj's Handle, which is late-bound, so obj can be any
    ''' control that exposes a handle. The circle is a fixed 20 by 20 at offset (5,5), filled with a
    ''' vertical white-to-SteelBlue gradient. Because it is drawn outside the control's own Paint
    ''' handling, the next repaint of the control draws over it.
    ''' </summary>
    Sub DrawCircleOnTab(ByVal mycolor As Color, ByVal obj As Object)
        Dim rec As Rectangle
        Dim g As Graphics = Graphics.FromHwnd(CType(obj.Handle, IntPtr))
        rec = New Rectangle(5, 5, 20, 20)
        ' A Transparent pen leaves no visible outline, so only the gradient fill below shows.
        g.DrawEllipse(New Pen(Color.Transparent), rec)

        Dim lgb As New Drawing2D.LinearGradientBrush(rec, Color.White, _
        Color.SteelBlue, Drawing2D.LinearGradientMode.Vertical)

        g.FillEllipse(lgb, rec)
    End Sub

    ''' <summary>
    ''' Applies one buddy-state event. For diversion and info events, ParamObject must carry a
    ''' strucBuddy holding the new values. ismydevice decides whether the status-bar buttons mirror
    ''' the result. UserData, when present, has its Info button updated. Any other state may be
    ''' re-dispatched to the TSAPI layer.
    ''' </summary>
    Sub Make_Buddy_States_Special(ByRef UserData As UserDataDisplay, ByRef CurComm As AllCommunications.clsCommunication, _
    ByRef oDevice As clsStrucDevice, ByVal Buddy As AllBuddies.strucBuddy, ByVal ismydevice As Boolean, Optional ByVal ParamObject As Object = Nothing)
        Dim ParamB As AllBuddies.strucBuddy
        Dim CurB As AllBuddies.strucBuddy
        Try
            Select Case CurComm.CallData.ConnectionState
                Case AllCommunications.enumConnectionState.CallForwardigAllActivated, _
                AllCommunications.enumConnectionState.InfoDiversion
                    ParamB = ParamObject
                    Select Case CurComm.CallData.ConnectionState
                        Case AllCommunications.enumConnectionState.CallForwardigAllActivated
                            ' A sub-state of 1 means diversion is on, and any other value means
                            ' off. For example, a sub-state of 0 gives DiversionSet = False.
                            Dim intSubState As Integer = CurComm.CallData.ConnectionSubState
                            If intSubState = 1 Then
                                Buddy.DiversionSet = True
                            Else
                                Buddy.DiversionSet = False
                            End If
                        Case AllCommunications.enumConnectionState.InfoDiversion
                            ' A target longer than intMaxDigitInternalNumber counts as an external
                            ' number. It is kept in full only for SIP or TSAPI_SIP with
                            ' SIPDiversion enabled. Otherwise it goes through
                            ' prepare_cutaccesscode. For example, with a maximum of 4, an
                            ' eight-digit target under any other protocol is cut.
                            If ParamB.DiversionTarget.Length > SettingsBS.intMaxDigitInternalNumber Then
                                If (protocolvar = enumProtocol.SIP Or protocolvar = enumProtocol.TSAPI_SIP) And SettingsBS.SIPDiversion = True Then
                                    'Diversion with full number -- okay
                                Else
                                    ParamB.DiversionTarget = prepare_cutaccesscode(ParamB.DiversionTarget, False, "")
                                End If
                            End If
                            Buddy.DiversionTypeString = ParamB.DiversionTypeString
                            Buddy.DiversionTarget = ParamB.DiversionTarget
                            Buddy.DiversionServer = ParamB.DiversionServer
                            ' The first character of DiversionTypeString is the on flag: "1" means
                            ' set. An empty string makes Substring throw, and the outer handler
                            ' logs it and skips the status-button update below.
                            If Buddy.DiversionTypeString.Substring(0, 1) = "1" Then
                                Buddy.DiversionSet = True
                            Else
                                Buddy.DiversionSet = False
                            End If
                            Try
                                'info aus der CallForwarding Liste übernehmen
                                If gForwardPhoneData.Number = oDevice.Device And gForwardPhoneData.Server.ToUpper = oDevice.TSAPIComputer.ToUpper Then
                                    Buddies.Diversion_SetBoxes(Buddy)
                                End If
                            Catch
                            End Try
                    End Select
                    ' Only the user's own device drives the forward button. Checked2 in its tag
                    ' mirrors DiversionSet, and Invalidate forces a repaint. A missing tag, or one
                    ' of the wrong type, is replaced by a new strucButtonTag.
                    If ismydevice = True Then
                        Dim SBT As strucButtonTag
                        Try
                            SBT = StatusForward.Tag
                        Catch
                            SBT = New strucButtonTag
                        End Try
                        If SBT Is Nothing Then SBT = New strucButtonTag
                        SBT.Checked2 = Buddy.DiversionSet
                        StatusForward.Tag = SBT
                        StatusForward.Checked = SBT.Checked2
                        StatusForward.Invalidate()
                    End If
                Case AllCommunications.enumConnectionState.SetInfoBPOnOff, _
                AllCommunications.enumConnectionState.InfoBP, _
                AllCommunications.enumConnectionState.InfoBS

                    ParamB = ParamObject
                    Select Case CurComm.CallData.ConnectionState
                        Case AllCommunications.enumConnectionState.SetInfoBPOnOff
                            ' The same sub-state rule as for diversion applies: 1 turns the info
                            ' flag on, and anything else turns it off.
                            Dim intSubState As Integer = CurComm.CallData.ConnectionSubState
                            If intSubState = 1 Then
                                Buddy.InfoBPSet = True
                            Else
                                Buddy.InfoBPSet = False
                            End If
                        Case AllCommunications.enumConnectionState.InfoBP
                            Buddy.InfoBPType = ParamB.InfoBPType
                            Buddy.InfoBPText = ParamB.InfoBPText
                            Buddy.InfoBPSet = ParamB.InfoBPSet
                        Case AllCommunications.enumConnectionState.InfoBS
                            Buddy.InfoStringBS = ParamB.InfoStringBS
                            ' InfoBSSet is derived from the buddy after the new string is copied
                            ' in, and InfoSet then combines all the info flags.
                            Buddy.InfoBSSet = Buddies.isInfoSet_BS(Buddy)
                    End Select
                    Buddy.InfoSet = Buddies.isInfoSet_All(Buddy)
                    ' Mirrors the combined InfoSet onto the StatusInfo button, but only for the
                    ' user's own device.
                    If ismydevice = True Then
                        Dim SBT As strucButtonTag
                        Try
                            SBT = ToolStripSplitButtonInfo.Tag
                        Catch
                            SBT = New strucButtonTag
                        End Try
                        If SBT Is Nothing Then SBT = New strucButtonTag
                        SBT.Checked2 = Buddy.InfoSet
                        StatusInfo.Tag = SBT
                        StatusInfo.Checked = SBT.Checked2
                        StatusInfo.Invalidate()
                    End If

                    If Not UserData Is Nothing Then
                        UserData.Info.Enabled = Buddy.InfoSet
                        UserData.Info.Invalidate()
                        Try 'Unterstützte CallListen hier abfangen
                            ' InfoStringBS is split on "|", and a third field of "1" opens the
                            ' info menu. For example, "a|b|1" gives arrInfoFields(2) = "1". A
                            ' string with fewer than three fields throws on the index, and the
                            ' Catch skips the menu.
                            Dim arrInfoFields As Array = ParamB.InfoStringBS.Split("|")
                            If arrInfoFields(2) = "1" = True Then
                                Dim aCOMM As AllCommunications.clsCommunication
                                For Each aCOMM In Communications.colCommunications
                                    ' The menu opens only for the first communication that owns
                                    ' this UserData and in which this side is the caller.
                                    If aCOMM.UserData Is UserData Then
                                        If aCOMM.CallData.IamTheCaller() = True Then
                                            Try
                                                'UserDataMenu Info
                                                Buddies.LastMouseClickPosition = Me.PointToScreen(UserData.Info.Bounds.Location)
                                            Catch
                                            End Try
                                            UserData.Info.PerformClick() 'Show ContextMenu
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Catch
                        End Try
                    End If
                    Try
                        'info aus der CallForwarding Liste übernehmen
                        If Not gInfoPhoneData Is Nothing Then
                            If gInfoPhoneData.Number = oDevice.Device And gInfoPhoneData.Server.ToUpper = oDevice.TSAPIComputer.ToUpper Then
                                Buddies.InfoBP_SetBoxes(Buddy)
                                Call CallerInfoControlSet(Buddy.InfoStringBS, Me)
                            End If
                        End If
                    Catch
                    End Try

                ' Hold and InfoBlocked are matched here so that they take no action and never
                ' reach the Case Else forwarding below.
                Case AllCommunications.enumConnectionState.Hold

                Case AllCommunications.enumConnectionState.InfoBlocked


                Case Else 'Den Rest soll die TSAPI-DLL machen
                    ' Every remaining state is forwarded only when control goes through the BS
                    ' server. Without that setting, these states are ignored.
                    If SettingsBS.ControlViaBSServer Then
                        Select Case CurComm.CallData.ConnectionState
                            Case AllCommunications.enumConnectionState.Alerting
                        End Select
                        Dim TAPICameDevicevar As String = ""
                        Dim TAPICamePhoneNumber As String = ""
                        Dim CLASSTAPINewCommVar As New AllCommunications.clsCommunication
                        Dim tempDevice As String = ""
                        tempDevice = SettingsBS.devicevar
                        log_add("TAPI", "TAPI from BS ConnectionState=" & CurComm.CallData.ConnectionState.ToString())
                        ' goTSAPI is created on first use.
                        If goTSAPI Is Nothing Then goTSAPI = New clsTSAPI
                        Dim CTI_CallID As Int32 = CurComm.CallData.CTI_CallID
                        ' A CallID of 0 cannot be matched to a communication, so the whole method
                        ' ends here after logging.
                        If CTI_CallID = 0 Then
                            log_add("TAPI", "TAPI from BS CallID = 0 received")
                            Exit Sub
                        End If
                        Try

                        Catch
                        End Try
                        Try
                            TAPICameDevicevar = ""
                        Catch
                            TAPICameDevicevar = "----"
                        End Try
                        Try
                            If TAPICameDevicevar = SettingsBS.devicevar Then TAPICameDevicevar = ""
                        Catch
                        End Try
                        Try
                            ' An existing communication with the same CTI_CallID is reused.
                            ' Otherwise CurComm itself is registered under that ID, so later
                            ' events for the same call find it. Its CommTyp is overwritten to
                            ' Phone_CTI just below.
                            CLASSTAPINewCommVar = Communications.Find(CTI_CallID, AllCommunications.enumLookUpBase.CTI_CallID)
                            If CLASSTAPINewCommVar Is Nothing Then
                                CLASSTAPINewCommVar = CurComm
                                CLASSTAPINewCommVar.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPIMODEM
                                CLASSTAPINewCommVar.CallData.CTI_CallID = CTI_CallID
                                Communications.AddCommunication(CLASSTAPINewCommVar)
                            End If

                        Catch
                        End Try
                        Try
                            ' Stamps the communication with the configured device and server and
                            ' marks it as an unsolicited status-update event. It copies the caller
                            ' and state from CurComm so CallDataAnalyse sees the current event.
                            CLASSTAPINewCommVar.Device = SettingsBS.devicevar
                            CLASSTAPINewCommVar.Computer = SettingsBS.servernamevar
                            CLASSTAPINewCommVar.CallData.MessageType = "EVSTATUPD"
                            CLASSTAPINewCommVar.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
                            CLASSTAPINewCommVar.CallData.SolicitedEvent = False
                            CLASSTAPINewCommVar.CallData.CTI_Caller = CurComm.CallData.CTI_Caller
                            CLASSTAPINewCommVar.CallData.ConnectionState = CurComm.CallData.ConnectionState
                        Catch
                        End Try

                        ' The loop runs once, because every branch ends in Exit While, so it works
                        ' as a dispatch on state. Each branch sets the matching CTI_CallState.
                        ' Alerting marks this side as callee; Failed, Initiate and RingBack mark
                        ' it as caller; Connected, Hold and Idle leave IamTheCaller unchanged.
                        While True
                            If CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Alerting
                                CLASSTAPINewCommVar.CallData.IamTheCaller = False
                                Try
                                    goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Catch oException As Exception
                                    ' Errors are handled differently per state. Alerting shows a
                                    ' message box, RingBack and Idle log under TAPI, Connected
                                    ' discards the error, and Failed, Hold and Initiate let it
                                    ' reach the outer handler.
                                    MsgBox(oException.Message & " " & If(oException.InnerException IsNot Nothing, oException.InnerException.Message, ""))
                                End Try
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Connected
                                Try
                                    goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Catch
                                End Try
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Failed Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Failed
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Failed
                                CLASSTAPINewCommVar.CallData.IamTheCaller = True
                                goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Hold Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Hold
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Hold
                                goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Initiate Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Initiate
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Initiate
                                CLASSTAPINewCommVar.CallData.IamTheCaller = True
                                goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.RingBack Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.RingBack
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.RingBack
                                CLASSTAPINewCommVar.CallData.IamTheCaller = True
                                Try
                                    goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Catch oException As Exception
                                    log_add("TAPI", oException.Message & " " & If(oException.InnerException IsNot Nothing, oException.InnerException.Message, ""))
                                End Try
                                Exit While

                            ElseIf CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle Then
                                CLASSTAPINewCommVar.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle
                                CLASSTAPINewCommVar.CallData.CTI_CallState = AllCommunications.enumCallStates.Idle
                                Try
                                    goTSAPI.CallDataAnalyse(1, CLASSTAPINewCommVar, gDevice)
                                Catch oException As Exception
                                    log_add("TAPI", oException.Message & " " & If(oException.InnerException IsNot Nothing, oException.InnerException.Message, ""))
                                End Try
                                Try

                                Catch
                                End Try
                                Exit While
                            Else
                                ' Any other state is not forwarded to CallDataAnalyse.
                                Exit While
                            End If
                        End While

                    End If
            End Select
        Catch ex As Exception
            ' Errors not caught inside a branch end the method and are logged under BUDDY,
            ' including a bad ParamObject cast and an empty diversion type string.
            log_add("BUDDY", "Exception in Make_Buddy_States_Special: " & ex.Message)
        End Try
    End Sub
End Class
