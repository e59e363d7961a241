Partial Public Class clsTSAPI

    ''' <summary>
    ''' Where every call event ends (TestCallback, CallDataAnalyse, MainForm.CallDataAnalyseTAPI).
    ''' Buddy lamps follow each call event (Make_Buddy_States). For a call of the own device: the
    ''' party is looked up in the phone books once and shown in the call's panel and tab; the
    ''' journal row is opened when the call starts (incoming or outgoing), marked answered on
    ''' Connected and closed on Idle (journal); a ringing incoming call brings up the main window
    ''' (SettingsBS.maximizevar) and the alerting pop-up (SettingsBS.popupimmediatevar); an idle
    ''' call leaves the list. The UM, voice-mail and ACD messages (EVVMSYSUPD, UMMESSJOURNALUPD,
    ''' EVACDUPD) are not call events and change none of this.
    ''' </summary>
    Public Sub CallDataAnalyse2(ByVal dwHandle As Long, ByRef CurComm As AllCommunications.clsCommunication, ByRef oDevice As clsStrucDevice)
        Dim oCallData As AllCommunications.clsCallData
        Dim blnOwnDevice As Boolean
        Try
            oCallData = CurComm.CallData
            ' The ACD buttons follow the agent events of the own device.
            If oCallData.MessageType = "EVACDUPD" AndAlso oDevice Is gDevice Then ButtonEnabledCheckACD(gDevice)
            Select Case oCallData.MessageType
                Case "EVVMSYSUPD", "UMMESSJOURNALUPD", "EVACDUPD"
                    Exit Sub
            End Select
            Try
                ' With ControlViaBSServer the own line's events come through Make_Buddy_States (the BS server's
                ' EVSTATUPD), which hands them here: not back again.
                If Not (SettingsBS.ControlViaBSServer AndAlso oDevice Is gDevice) Then MainWindow.Make_Buddy_States(CurComm, oDevice)
            Catch ex As Exception
                log_add("TSAPI", "Exception in CallDataAnalyse2/Make_Buddy_States: " & ex.Message)
            End Try

            blnOwnDevice = (oDevice Is gDevice) OrElse (oDevice.Device = gDevice.Device)
            If Not blnOwnDevice Or CurComm.UserData Is Nothing Then Exit Sub
            ' The power dialer list follows each call event of the own line.
            If SettingsBS.Feature And EnumFeature.POWERDIALER Then PowerDialer_UpdateGridState(CurComm)

            ' The party: looked up once per call; without a phone-book entry the number alone.
            If oCallData.CTI_Caller_PhonebookItem Is Nothing And oCallData.CTI_Caller.Length > 0 Then
                Dim ResultBook As AllPhoneBooks.strucPhonebook = Nothing
                Dim Party As AllPhoneBooks.strucPhonebookData
                If Books._Search(oCallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, ResultBook, "", False) > 0 Then
                    Party = ResultBook.Data(1)
                Else
                    Party = New AllPhoneBooks.strucPhonebookData
                    Party.Number = oCallData.CTI_Caller
                    If CurComm.UserData.PhoneData IsNot Nothing Then Party.Name = CurComm.UserData.PhoneData.Name
                End If
                oCallData.CTI_Caller_PhonebookItem = Party
                CurComm.UserData.FillWithData(Party, False)
            End If
            Try
                If CurComm.UserData.PhoneData.Name.Length > 0 Then
                    CurComm.Tab.Text = CurComm.UserData.PhoneData.Name
                ElseIf oCallData.CTI_Caller.Length > 0 Then
                    CurComm.Tab.Text = oCallData.CTI_Caller
                End If
                CType(CurComm.Tab.Tag, strucButtonTag).ConnectionState = oCallData.ConnectionState
                CurComm.Tab.Invalidate()
            Catch
            End Try
            If oCallData.MessageType = "EVNAMEUPD" Then Exit Sub

            Select Case oCallData.ConnectionState
                Case AllCommunications.enumConnectionState.Alerting
                    If oCallData.IamTheCaller Then
                        journal("1", "", 1, CurComm, oDevice)
                    Else
                        journal("1", "", 0, CurComm, oDevice)
                        If SettingsBS.maximizevar Then MainWindow.MainWindow_Visible(True)
                        If SettingsBS.popupimmediatevar Then
                            If PopupAlertingCallWindow Is Nothing OrElse PopupAlertingCallWindow.IsDisposed OrElse Not PopupAlertingCallWindow.AlertingCommunication Is CurComm Then
                                PopupAlertingCallWindow = New PopupAlertingCallForm
                                PopupAlertingCallWindow.AlertingCommunication = CurComm
                                PopupAlertingCallWindow.UserDataDisplay1.FillWithData(oCallData.CTI_Caller_PhonebookItem, False)
                                PopupAlertingCallWindow.SmoothVisibility.ChangeVisibilty(PopupAlertingCallWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
                            End If
                        End If
                    End If
                Case AllCommunications.enumConnectionState.Initiate, AllCommunications.enumConnectionState.RingBack
                    journal("1", "", 1, CurComm, oDevice)
                Case AllCommunications.enumConnectionState.Connected
                    journal("2", "", 2, CurComm, oDevice)
                Case AllCommunications.enumConnectionState.Idle
                    journal("0", "", 0, CurComm, oDevice)
                    CurComm.WindowsCloseClick_Communication(Nothing, Nothing)
            End Select
            ' A new call comes to the front while only the new-communication page is shown; the
            ' call buttons follow the state of the shown communication.
            Select Case oCallData.ConnectionState
                Case AllCommunications.enumConnectionState.Alerting, AllCommunications.enumConnectionState.Initiate, AllCommunications.enumConnectionState.RingBack
                    If Communications.GetSelected() Is Communications.NewCommunication Then CurComm.Tab.PerformButtonClick()
            End Select
            ButtonEnabledCheck(Communications.GetSelected())
            ButtonEnabledWrite(Communications.GetSelected())
        Catch ex As Exception
            log_add("TSAPI", "Exception in CallDataAnalyse2: " & ex.Message)
        End Try
    End Sub

End Class
