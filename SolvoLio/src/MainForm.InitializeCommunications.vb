' Connects and disconnects the telephony back ends (TAPI, TSAPI, SIP, TAPI modem), the BS server,
' licensing, journals, buddy monitoring, fax and headset support, all held in shared globals and
' ConnectInfo flags. InitializeCommunications first resolves the requested command into connect or
' disconnect. A disconnect tears every back end down and clears the flags. A connect rebuilds the
' objects by protocol and then runs a second stage for the TSAPI-family protocols. After either
' path, checkConnectInfo re-evaluates the connection state, and a warning window is shown when a
' connect left AllConnected False. The other two methods prepare the phonebook editor for a new
' entry and switch the diversion controls on or off.
Option Explicit On

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' OnOff is resolved in order: BS-server control forces a connect, a running shutdown then
    ''' overrides that with a forced disconnect, and PERFORM_CLICK toggles on AllConnected. For
    ''' example, PERFORM_CLICK while AllConnected is False becomes CONNECT_FORCED, so only the
    ''' connect branch runs. A disconnect value never enters the connect branch, because the two
    ''' Select Case tests cover disjoint values.
    ''' </summary>
    Public Sub InitializeCommunications(Optional ByVal OnOff As enumConnectCommand = enumConnectCommand.PERFORM_CLICK)
        Dim TempConnect As Boolean
        Dim LogStr As String = ""
        ' The wait cursor is reset on each early Exit Do and again after the loop.
        Me.Cursor = Cursors.WaitCursor
        Dim intInvokeID As Integer
        Try
            ' This loop runs at most once; the unconditional Exit Do at its end closes it. Each
            ' Exit Do inside therefore jumps straight to checkConnectInfo, skipping the remaining
            ' steps.
            Do
                If SettingsBS.ControlViaBSServer Then
                    OnOff = enumConnectCommand.CONNECT_FORCED
                End If

                ' This test comes after the BS-server test, so during shutdown a disconnect wins
                ' even under BS-server control.
                If ShutdownInProgress Then
                    OnOff = enumConnectCommand.DISCONNECT_FORCED
                End If

                ' Only PERFORM_CLICK is rewritten here. Any other value passes through unchanged
                ' into the branches below.
                Select Case OnOff
                    Case enumConnectCommand.PERFORM_CLICK
                        If ConnectInfo.AllConnected Then
                            OnOff = enumConnectCommand.DISCONNECT_FORCED
                        Else
                            OnOff = enumConnectCommand.CONNECT_FORCED
                        End If

                End Select

                ' The ring timer is stopped for every command. Errors are swallowed so that a
                ' ringing problem cannot block the connect or disconnect.
                Try
                    RingPlay_Timer.Stop()
                    RingPlay_Timer.Enabled = False
                    clsGeneral.PlayWave("", True)
                Catch
                End Try

                Try
                    Select Case OnOff
                        ' DISCONNECT_FORCED_RELEASENOT is torn down exactly like DISCONNECT_FORCED
                        ' here.
                        Case enumConnectCommand.DISCONNECT, enumConnectCommand.DISCONNECT_FORCED, enumConnectCommand.DISCONNECT_FORCED_RELEASENOT
                            ' A plain DISCONNECT is a no-op when nothing is connected. The forced
                            ' variants tear down regardless of the current state.
                            If OnOff = enumConnectCommand.DISCONNECT Then
                                If Not ConnectInfo.AllConnected Then
                                    Me.Cursor = Cursors.Default
                                    Exit Do
                                End If
                            End If
                            ' The Catch also covers a thread that was never created or has already
                            ' ended.
                            Try
                                BuddyMonitorSnapshotThread.Abort()
                            Catch
                            End Try
                            ' The correlation timer is stopped before the TAPI and TSAPI
                            ' correlation tables are emptied. The connect stage restarts it at 500
                            ' ms.
                            MainWindow.CorrelationTimer.Stop()
                            Call Comm_TAPI_Correlation.Clear()
                            Call Comm_TSAPI_Correlation.Clear()
                            Try
                                ' The TSAPI stream is aborted and its collections cleared, then
                                ' the reference is dropped. A later connect therefore builds a
                                ' fresh clsTSAPI rather than reusing this one.
                                If Not goTSAPI Is Nothing Then
                                    goTSAPI.AbortStream()
                                    goTSAPI.ClearCollections()
                                    goTSAPI = Nothing
                                End If
                            Catch
                            End Try
                            Try
                                ' The modem object is shut down but kept. The TAPI connect path
                                ' reuses it when it is still present.
                                If Not goTAPIModem Is Nothing Then
                                    goTAPIModem.Shutdown()
                                End If
                            Catch
                            End Try
                            ConnectInfo.TAPIconnected = False
                            Try
                                ' Setting the ACD state to Undefined before ButtonEnabledCheckACD
                                ' lets the ACD buttons reflect a disconnected device.
                                If Not gDevice Is Nothing Then
                                    gDevice.ACDData.State = AllCommunications.enumACDState.Undefined

                                    ButtonEnabledCheckACD(gDevice)
                                End If
                            Catch
                            End Try

                            ConnectInfo.TSAPIconnected = False

                            ' With AllConnected False, the next PERFORM_CLICK resolves to a
                            ' connect.
                            ConnectInfo.AllConnected = False

                            If Not goTAPI Is Nothing Then
                                goTAPI = Nothing
                            End If

                            Try
                                ' Sessions are reset before unregistering, and unregistering comes
                                ' before Shutdown. The reference is then cleared so that the
                                ' connect path creates a new clsSIP2.
                                If Not goSIP Is Nothing Then
                                    goSIP.CallSessionsResetAll()
                                    Call goSIP.Unregister()
                                    Call goSIP.Shutdown()
                                    goSIP = Nothing
                                End If
                            Catch
                            End Try

                            ConnectInfo.SIPConnected = False

                            Try
                                ' The licence flags are cleared even if StopCheckWIBU throws,
                                ' because they are set before the call.
                                ConnectInfo.WIBULicensed = False
                                ConnectInfo.WIBUErrText = ""
                                StopCheckWIBU(ghandleWIBU)
                            Catch
                            End Try

                            ' This refreshes the main window from the connection flags, which are
                            ' now all False.
                            MainWindow.checkConnectInfo()
                            Try
                                ' The auto-start timer is stopped, the auto-start connection is
                                ' started, and the interval is then set to 20000 ms.
                                AutoStart_Timer.Stop()
                                Call Start_AutoStartConnection()
                                AutoStart_Timer.Interval = 20000
                            Catch
                            End Try

                    End Select
                Catch
                End Try

                Try
                    ' A named BS server is connected first: handshake, settings, features, profile.
                    If (OnOff = enumConnectCommand.CONNECT Or OnOff = enumConnectCommand.CONNECT_FORCED) And Not ConnectInfo.BSServerconnected And SettingsBS.BSServerNamevar.Trim.Length > 0 Then
                        oTCPConnection.StartUpServer()
                    End If
                    ' Connecting needs the BS server connection when one is named (as in
                    ' checkConnectInfo). Without it AllConnected stays False, and the warning
                    ' window below is shown.
                    If ConnectInfo.BSServerconnected Or SettingsBS.BSServerNamevar.Trim.Length = 0 Then
                        ' This runs only when the BS server condition above holds. Otherwise
                        ' nothing is connected and AllConnected stays as it was.
                        Select Case OnOff
                            Case enumConnectCommand.CONNECT, enumConnectCommand.CONNECT_FORCED
                                ' A plain CONNECT returns early when everything is already
                                ' connected. CONNECT_FORCED rebuilds the connections even then.
                                If OnOff = enumConnectCommand.CONNECT Then
                                    If ConnectInfo.AllConnected Then
                                        Me.Cursor = Cursors.Default
                                        Exit Do
                                    End If
                                End If
                                If Not TempConnect Then
                                    ' This is a re-entrancy guard. A second call that arrives
                                    ' while a connect is running, for example through the message
                                    ' pumping done later while waiting for the calendar worker,
                                    ' returns at once. That return also skips the flag reset
                                    ' below, so the flag is left to the running call.
                                    If ConnectionInitializeInProgress Then
                                        Exit Sub
                                    End If
                                    ConnectionInitializeInProgress = True
                                    Try
                                        ' Back-end objects are built by protocol. The TAPI family
                                        ' gets a clsTAPI whose data delegate points at
                                        ' DataReceivedFromTAPI. SIP gets a clsSIP2, which is
                                        ' initialized before it registers. Both ensure that a
                                        ' clsTSAPI exists. Other protocols create nothing here.
                                        Select Case protocolvar
                                            Case enumProtocol.TAPI, enumProtocol.NFON_TAPI, enumProtocol.CTI_TAPI, enumProtocol.H323, enumProtocol.H323V6
                                                If goTSAPI Is Nothing Then goTSAPI = New clsTSAPI
                                                goTAPI = New clsTAPI
                                                goTAPI.objDataReceivedFromTAPI_Delegate = New DataReceivedFromTAPI_Delegate(AddressOf DataReceivedFromTAPI)

                                            Case enumProtocol.SIP, enumProtocol.ACCESSSIP

                                                '=====================
                                                ' TEMPORÄRER WORKAROUND
                                                '=====================
                                                If goTSAPI Is Nothing Then goTSAPI = New clsTSAPI
                                                ' A new clsSIP2 replaces the reference on every
                                                ' connect.
                                                goSIP = New clsSIP2
                                                Call goSIP.Initialize()
                                                Call goSIP.Register()

                                        End Select
                                    Catch
                                    End Try

                                    ' Local setup for plain TAPI (PBX parameters, licence check,
                                    ' modem) runs only when the BS server is not in control. Under
                                    ' BS-server control only the PBX parameters are applied.
                                    If Not SettingsBS.ControlViaBSServer Then
                                        Select Case protocolvar
                                            Case enumProtocol.TAPI
                                                ' The volume view is disabled here and re-enabled in
                                                ' the TSAPI-family stage below, which TAPI also
                                                ' enters.
                                                MainWindow.View_VolumeVisible.Enabled = False


                                                SetPBXspecificParameters(SettingsBS.strPBX)

                                                Try
                                                    Dim CheckWIBU As strucWIBUResult
                                                    If goTSAPI Is Nothing Then
                                                        goTSAPI = New clsTSAPI
                                                    End If

                                                    CheckWIBU = WIBU_CheckMain()

                                                    If goTAPIModem Is Nothing Then
                                                        goTAPIModem = New clsTAPIModem
                                                    End If
                                                    ' The delegate is reassigned on each connect,
                                                    ' including when an existing modem object is reused
                                                    ' after a disconnect.
                                                    goTAPIModem.objDataReceivedFromTAPIModem_Delegate = New DataReceivedFromTAPIModem_Delegate(AddressOf DataReceivedFromTAPIModem)
                                                    ' TAPIconnected takes the Boolean that Initialize
                                                    ' returns for the configured server name.
                                                    ConnectInfo.TAPIconnected = goTAPIModem.Initialize(SettingsBS.servernamevar)

                                                    ' Clicking the New button and then clearing all
                                                    ' communications with state Unknown leaves no calls
                                                    ' from before the reconnect on display.
                                                    MainWindow.ToolStripSplitButtonCommunicationNew.PerformButtonClick()

                                                    ' Alle Gespräche loeschen
                                                    Call Communications.ClearCommunications(AllCommunications.enumConnectionState.Unknown)

                                                    Try
                                                        ' When the minimize setting is on, the main window
                                                        ' is hidden once the connection is set up.
                                                        If SettingsBS.minimizevar Then
                                                            MainWindow.MainWindow_Visible(False)
                                                        End If
                                                    Catch
                                                    End Try

                                                Catch
                                                End Try

                                        End Select
                                    Else
                                        SetPBXspecificParameters(SettingsBS.strPBX)
                                    End If

                                    ' This is the second stage for the TSAPI-family protocols:
                                    ' correlation timer, licence check, TSAPI start, phonebook
                                    ' check, journal reload, buddy monitoring, Outlook worker, fax
                                    ' and device monitoring, in that order. An exception anywhere
                                    ' skips the rest of the stage, because one Try encloses it.
                                    Select Case protocolvar
                                        Case enumProtocol.NFON_TAPI, enumProtocol.TAPI, enumProtocol.NETCONNEXT, enumProtocol.NFON_JTAPI, enumProtocol.JTAPI, enumProtocol.TSAPI
                                            ' The interval is set before the timer is enabled and
                                            ' started, so the first tick already uses 500 ms.
                                            MainWindow.CorrelationTimer.Interval = 500
                                            MainWindow.CorrelationTimer.Enabled = True
                                            MainWindow.CorrelationTimer.Start()
                                            Try
                                                Dim CheckWIBU As strucWIBUResult

                                                CheckWIBU = WIBU_CheckMain()

                                                If Not SettingsBS.ControlViaBSServer Then
                                                    Select Case protocolvar
                                                        Case enumProtocol.TAPI, enumProtocol.NFON_TAPI
                                                            ' TAPI and NFON_TAPI get the volume view back once
                                                            ' this stage is reached without BS-server control.
                                                            MainWindow.View_VolumeVisible.Enabled = True
                                                            If 0 And Not CheckWIBU.Licensed Then
                                                                Try
                                                                    goTSAPI = start_TSAPISingle(SettingsBS.servernamevar)
                                                                    If Val(goTSAPI.ACShandle) > 0 Then
                                                                        start_TSAPISingle(SettingsBS.servernamevar)
                                                                        If goTSAPI.BPVersion.intBPMajorVersion > 0 Then
                                                                            CheckWIBU.Licensed = False
                                                                            intInvokeID = goTSAPI.BPLicenseRequest(0)
                                                                            goTSAPI.WaitForResponse(intInvokeID, 5)
                                                                            If goTSAPI.BPLicense.intReason = 0 Then
                                                                                CheckWIBU.Licensed = True
                                                                            End If
                                                                        Else
                                                                            Try
                                                                                BSInvokeID += 1
                                                                                oTCPConnection.SocketClient.Send("GETLICENSEINFO," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & CStr(BSInvokeID) & ControlChars.Cr)
                                                                                oTCPConnection.WaitForResponseBS(BSInvokeID, 1)
                                                                                If goTSAPI.BPLicense.intReason = 0 Then
                                                                                    CheckWIBU.Licensed = True
                                                                                    log_add("LICENSE", "BS-Server Licensing succeeded")
                                                                                Else
                                                                                    log_add("LICENSE", "BS-Server Licensing failed. Continue with local Licensing...")
                                                                                End If
                                                                            Catch
                                                                            End Try
                                                                            Dim MDELicenseKey As String = String.Concat(CStr(My.Computer.Clock.LocalTime.Year).PadLeft(4, "0"c), CStr(My.Computer.Clock.LocalTime.Month).PadLeft(2, "0"c), CStr(My.Computer.Clock.LocalTime.Day).PadLeft(2, "0"c))
                                                                            If Not CheckWIBU.Licensed Then
                                                                                CheckWIBU.Licensed = False

                                                                                intInvokeID = goTSAPI.MDELicenseRequest(13, 0, "NOTSUPPLIED", 1)
                                                                                goTSAPI.WaitForResponse(intInvokeID, 5)
                                                                                If goTSAPI.BPLicense.intNumberOfLocalUsedLicenses > 1 Then
                                                                                    intInvokeID = goTSAPI.MDELicenseRequest(17, 0, "NOTSUPPLIED", 1)
                                                                                    goTSAPI.WaitForResponse(intInvokeID, 5)
                                                                                    intInvokeID = goTSAPI.MDELicenseRequest(13, 0, "NOTSUPPLIED", 1)
                                                                                    goTSAPI.WaitForResponse(intInvokeID, 5)
                                                                                End If

                                                                                If goTSAPI.BPLicense.intReason = 0 Then
                                                                                    CheckWIBU.Licensed = True
                                                                                    goTSAPI.MDELicenseKeepAlive_Timer.Interval = 30000
                                                                                    goTSAPI.MDELicenseKeepAlive_Timer.Enabled = True
                                                                                    goTSAPI.MDELicenseKeepAlive_Timer.Start()
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                Catch
                                                                End Try

                                                            End If
                                                    End Select
                                                End If

                                                ' start_TSAPISingle runs only when no earlier step
                                                ' created a TSAPI object. That is the case for the
                                                ' TSAPI and JTAPI protocols after a disconnect,
                                                ' since the first protocol switch does not create
                                                ' one for them.
                                                If goTSAPI Is Nothing Then
                                                    goTSAPI = start_TSAPISingle(SettingsBS.servernamevar)
                                                End If

                                                Try
                                                    ' Any earlier consistency form is disposed first. A
                                                    ' new one then checks every phone entry's server and
                                                    ' is disposed straight away.
                                                    If Not PhonebookConsistencyWindow Is Nothing Then
                                                        PhonebookConsistencyWindow.Dispose()
                                                    End If
                                                    PhonebookConsistencyWindow = New PhonebookConsistencyForm
                                                    PhonebookConsistencyWindow.CheckAllPhoneEntriesForValidServer()
                                                    PhonebookConsistencyWindow.Dispose()
                                                Catch
                                                End Try

                                                PinvarTemp = ""

                                                MainWindow.ToolStripSplitButtonCommunicationNew.PerformButtonClick()

                                                ' Alle Gespräche loeschen
                                                Call Communications.ClearCommunications(AllCommunications.enumConnectionState.Unknown)

                                                Try
                                                    If SettingsBS.minimizevar Then
                                                        MainWindow.MainWindow_Visible(False)
                                                    End If
                                                Catch
                                                End Try

                                                Try
                                                    ' The Catch also covers a goTSAPI that is still
                                                    ' Nothing at this point.
                                                    goTSAPI.colMonRetrialTable.Clear()
                                                Catch
                                                End Try

                                                ' Journaleinträge löschen
                                                Call JournalClearSpecificType(enumJournalTypRough.Voice, enumJournalTypFine.NotSpecified)
                                                ' Voice, text, callback and fax journal entries are
                                                ' always cleared.
                                                Call JournalClearSpecificType(enumJournalTypRough.Text, enumJournalTypFine.NotSpecified)
                                                Call JournalClearSpecificType(enumJournalTypRough.CallBack, enumJournalTypFine.NotSpecified)
                                                Call JournalClearSpecificType(enumJournalTypRough.Fax, enumJournalTypFine.NotSpecified)

                                                ' Phone-call journal entries are cleared only when a
                                                ' TCP connection object exists, because
                                                ' Start_JournalServerRequest then requests them from
                                                ' the server again.
                                                If Not oTCPConnection Is Nothing Then
                                                    ' Aktualisieren der Platinchats und Journal anfordern
                                                    Call JournalClearSpecificType(enumJournalTypRough.PhoneCall, enumJournalTypFine.NotSpecified)
                                                    Call Start_JournalServerRequest()

                                                    ' BuddyMonitor und Snapshot starten
                                                    Try
                                                        ' put this in a new thread
                                                        Try
                                                            BuddyMonitorSnapshotThread.Abort()
                                                        Catch
                                                        End Try
                                                        ' A new thread is started on each connect, after the
                                                        ' previous one has been aborted. Buddy monitoring
                                                        ' and snapshots therefore run off the UI thread.
                                                        BuddyMonitorSnapshotThread = New Threading.Thread(AddressOf Buddy_StartMonitorAndSnapshot_All)
                                                        BuddyMonitorSnapshotThread.Start()

                                                    Catch ex As Exception
                                                        ' A failure to start the thread is only logged,
                                                        ' under SERVER, and the connect continues.
                                                        log_add("SERVER", "Buddy Monitors failed: " + ex.Message)
                                                    End Try
                                                Else
                                                    ' Without a TCP connection object, a message from
                                                    ' arrRes is shown only when the RA server setting is
                                                    ' on.
                                                    If SettingsBS.UseRAServer Then
                                                        MsgBox(arrRes(SettingsBS.resvar, 1300))
                                                    End If

                                                End If

                                                Buddies.ClearAllIndicators()

                                                Try
                                                    Try
                                                        ' The old worker is asked to cancel first, because
                                                        ' it is replaced below.
                                                        OutlookCalendarVisibilityBackGroundWorker.CancelAsync()

                                                    Catch
                                                    End Try
                                                    Try
                                                        Dim starttimer As Double
                                                        starttimer = DateAndTime.Timer
                                                        ' The wait polls every 10 ms and pumps messages, for
                                                        ' at most 3 seconds measured with DateAndTime.Timer.
                                                        ' For example, a worker that stops after 0.5 s ends
                                                        ' the wait after about 50 passes. The pumping keeps
                                                        ' the UI responsive, and the guard above stops it
                                                        ' from re-entering the connect.
                                                        Do While (DateAndTime.Timer - starttimer < 3) And (MainWindow.OutlookCalendarVisibilityBackGroundWorker.IsBusy)
                                                            Threading.Thread.Sleep(10)
                                                            Application.DoEvents()
                                                        Loop
                                                    Catch
                                                    End Try
                                                    Try
                                                        ' Mid is 1-based, so this tests the third character
                                                        ' of the mask. For example, mask "0010" starts the
                                                        ' worker, while a mask shorter than three characters
                                                        ' yields "" and starts nothing.
                                                        If Mid(SettingsBS.BuddyIconMask, 3, 1) = "1" Then
                                                            ' A fresh worker is created on each connect.
                                                            ' Cancellation support lets the next connect's
                                                            ' CancelAsync stop it.
                                                            OutlookCalendarVisibilityBackGroundWorker = New System.ComponentModel.BackgroundWorker

                                                            OutlookCalendarVisibilityBackGroundWorker.WorkerSupportsCancellation = True
                                                            OutlookCalendarVisibilityBackGroundWorker.WorkerReportsProgress = True

                                                            OutlookCalendarVisibilityBackGroundWorker.RunWorkerAsync()

                                                        End If
                                                    Catch
                                                    End Try
                                                Catch
                                                End Try

                                                Try
                                                    ' Fax starts only when a fax server name is set. A
                                                    ' name made only of spaces counts as unset.
                                                    If SettingsBS.SUMServerFaxnamevar.Trim.Length > 0 Then
                                                        Call Fax_Start(False)
                                                    End If
                                                Catch
                                                End Try

                                                ' Monitoring is started locally only for the
                                                ' TSAPI-family protocols and only without BS-server
                                                ' control.
                                                If Not SettingsBS.ControlViaBSServer Then
                                                    Select Case protocolvar
                                                        Case enumProtocol.NFON_TAPI, enumProtocol.TAPI, enumProtocol.NETCONNEXT, enumProtocol.NFON_JTAPI, enumProtocol.JTAPI, enumProtocol.TSAPI
                                                            Call start_MonitorAll_TSAPI()

                                                    End Select
                                                End If

                                                ' When the stage runs to here, goTSAPI is never
                                                ' Nothing afterwards, even if start_TSAPISingle
                                                ' returned nothing.
                                                If goTSAPI Is Nothing Then
                                                    goTSAPI = New clsTSAPI
                                                End If

                                            Catch
                                            End Try

                                    End Select

                                    Select Case protocolvar
                                        Case enumProtocol.TAPI, enumProtocol.SIP, enumProtocol.ACCESSSIP

                                            ' The Jabra headset is started only once per session.
                                            ' A running instance is kept across reconnects, and
                                            ' the 500 ms wait gives it time to start up.
                                            If SettingsBS.Jabra Then
                                                If MainWindow.Jabra Is Nothing Then
                                                    Start_Jabra()
                                                    clsGeneral.WaitEvents(500)
                                                End If

                                            End If

                                    End Select
                                End If
                        End Select
                    End If
                Catch
                End Try

                ' This ends the single pass, so the Loop line is never reached normally.
                Exit Do
            Loop

            ' This re-derives the connection state. The AllConnected value tested below is read
            ' after this call.
            checkConnectInfo()

        Catch
        End Try

        ' Every path that gets here clears the guard, including the early Exit Do returns.
        ConnectionInitializeInProgress = False

        Me.Cursor = Cursors.Default

        Try
            ' The warning window appears only after a connect command that still left AllConnected
            ' False, and never while the login window is open.
            Select Case OnOff
                Case enumConnectCommand.CONNECT, enumConnectCommand.CONNECT_FORCED
                    If Not ConnectInfo.AllConnected And Not isLoginWindow() Then
                        Try
                            ' Close and Dispose sit in separate Try blocks, so a window that is
                            ' Nothing or already disposed does not stop a new one from being
                            ' created.
                            ConnectionInfoWindow.Close()
                        Catch ex As Exception
                        End Try
                        Try
                            If Not ConnectionInfoWindow Is Nothing Then
                                ConnectionInfoWindow.Dispose()
                            End If
                        Catch ex As Exception
                        End Try
                        ConnectionInfoWindow = New ConnectionInfoForm
                        ' The window is anchored just right of StatusConnectWarning, 5 pixels
                        ' below its top, and converted to screen coordinates through the status
                        ' strip. For example, Left 100, Width 20 and Top 2 give the strip point
                        ' (120, 7).
                        ConnectionInfoWindow.Location = StatusStrip1.PointToScreen(New Point(StatusConnectWarning.Bounds.Left + StatusConnectWarning.Bounds.Width, StatusConnectWarning.Bounds.Top + 5))
                        ' A notice: the keyboard focus stays where the user has it.
                        ConnectionInfoWindow.SmoothVisibility.ChangeVisibilty(ConnectionInfoWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.Hide, True)
                    End If
            End Select

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' The number is classified by its length. Longer than intMaxDigitInternalNumber means
    ''' Business; otherwise it is Intern and gets the TSAPI server name. For example, with a maximum
    ''' of 4, "123456" is Business and "204" is Intern. If goTSAPI is Nothing, Intern is already set
    ''' before the exception and Server stays unchanged. The data is still passed to the editor
    ''' afterwards.
    ''' </summary>
    Public Sub OpenDialogAddToPhonebook(ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Try
            If PhoneData.Number.Length > SettingsBS.intMaxDigitInternalNumber Then
                PhoneData.Attribute = AllPhoneBooks.enumAttribute.Business
            Else
                PhoneData.Attribute = AllPhoneBooks.enumAttribute.Intern
                PhoneData.Server = goTSAPI.ServerName
            End If
        Catch ex As Exception
        End Try

        Try
            ' The editor is filled first, then its Open and Add buttons are hidden because the
            ' entry is being added here.
            MainWindow.UserDataEdit.FillWithData(PhoneData, True)
            MainWindow.UserDataEdit.OpenInPhonebookVisible = False
            MainWindow.UserDataEdit.AddToPhonebookVisible = False
        Catch ex As Exception
        End Try

        Try
            PowerDialerPanel.Visible = False
            ' MaximumSize is set before Height, so the new height is not clamped by an older,
            ' smaller maximum. The panel then fits the editor plus its toolbar exactly.
            PanelM2.MaximumSize = New Size(32000, UserDataEdit.Height + PhonebookEditToolStrip.Height)

            PanelM2.Height = UserDataEdit.Height + PhonebookEditToolStrip.Height

            PhonebookEditToolStrip.Dock = DockStyle.Bottom
            PhonebookPanel2Edit.Visible = True
            ' The editor is moved into the edit panel and made editable. Save and Close is shown,
            ' while Remove stays hidden for an entry that is not yet in the phonebook.
            UserDataEdit.Parent = PhonebookPanel2Edit
            UserDataEdit.AllowedEdit = True

            PhonebookEditButtonSaveClose.Visible = True
            PhonebookEditButtonRemove.Visible = False

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The edit tool strip stays enabled whatever Control_Enabled is. Every other direct child of
    ''' the layout takes the passed value.
    ''' </summary>
    Public Sub Forward_EnableDisable(ByVal Control_Enabled As Boolean)
        Dim ctl As Control

        ' Only the direct children of the layout (which holds the strip) are visited. Controls
        ' nested in a child container follow that container's Enabled state.
        For Each ctl In FeatureDiversionLayout.Controls
            ' This is a reference comparison, so only this one strip instance is exempt.
            If ctl Is FeatureDiversionEditToolStrip Then
                ctl.Enabled = True
            Else
                ctl.Enabled = Control_Enabled
            End If
        Next

    End Sub

End Class
