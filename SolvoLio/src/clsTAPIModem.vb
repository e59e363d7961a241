Imports JulMar.Atapi

''' <summary>
''' Wraps one opened TAPI line. Call state events from the manager are passed to MainWindow, and
''' every command works on the CallStateEventArgs stored in a communication's
''' CallData.TAPI_CallControl.
''' </summary>
Public Class clsTAPIModem

    Public Const HOLD_SPECIAL = 16777216


    Public Structure strucEventParams
        Dim CallID As Integer
    End Structure
    Public objDataReceivedFromTAPIModem_Delegate As MainForm.DataReceivedFromTAPIModem_Delegate

    Public WithEvents Manager As New TapiManager(ApplicationName)

    Public Line As TapiLine

    Public Function Initialize(ByVal strLine As String) As Boolean

        Dim blnSetLine As Boolean

        ' Initialize TAPI support.
        Try
            Manager.Initialize()
        Catch
        End Try

        Try
            gDevice = New clsStrucDevice
            gDevice.Device = SettingsBS.devicevar
            gDevice.TSAPIComputer = SettingsBS.servernamevar
            gDevice.Communications = Communications

        Catch
        End Try

        ' Find our line by name
        Try
            ' Line is the loop variable, so after a match the field keeps the matching line. Open
            ' and the PICKUP command use that line.
            For Each Line In Manager.Lines
                If Line.Name.ToUpper = strLine.ToUpper Then
                    blnSetLine = True
                    Exit For
                End If
            Next
            If blnSetLine Then
                Line.Open(MediaModes.InteractiveVoice)
            End If
        Catch ex As Exception
            Return False
        End Try

        ' True only when a line name matched, ignoring case, and Open succeeded. Any exception
        ' while searching or opening returns False.
        Return blnSetLine

    End Function

    Public Sub Shutdown()
        Try
            Manager.Shutdown()
        Catch
        End Try
    End Sub
    '10-5-2010 Tapi Modem problems
    Public Sub TAPIMODEMcommand(ByVal command As String, ByRef CurComm As AllCommunications.clsCommunication, ByRef ActiveComm As AllCommunications.clsCommunication, ByRef AlertComm As AllCommunications.clsCommunication, ByRef HoldComm As AllCommunications.clsCommunication, ByRef LastHoldComm As AllCommunications.clsCommunication, Optional ByVal ParamObject As Object = "")
        ' Unknown commands do nothing. Any exception in a case, including a Nothing e or e_hold,
        ' is caught below and logged instead of reaching the caller.
        Dim e As JulMar.Atapi.CallStateEventArgs = Nothing
        Dim cmdID As Integer
        Dim e_hold As JulMar.Atapi.CallStateEventArgs = Nothing
        Dim intCallID As Integer
        Dim strPhoneNumber1, strPhoneNumberHoldID, strPhoneNumberActiveID As String
        Dim intCount As Integer, intPosition As Long
        Dim strCallerParty, strCalleeParty As String
        Dim strTAPIcomm As String
        Dim strDialString As String

        ' LastHoldComm is ByRef, so the caller's variable also falls back to HoldComm here.
        If LastHoldComm Is Nothing Then
            LastHoldComm = HoldComm
        End If


        strPhoneNumber1 = New String(CChar(Chr(0)), 32)
        strPhoneNumberHoldID = New String(CChar(Chr(0)), 4)
        strPhoneNumberActiveID = New String(CChar(Chr(0)), 2)
        strCallerParty = ""
        Try

            ' If CurComm is Nothing or holds no call control, e stays Nothing and the failure
            ' shows up only in the log.
            e = CType(CurComm.CallData.TAPI_CallControl, JulMar.Atapi.CallStateEventArgs)

        Catch
        End Try
        Try
            If Not LastHoldComm Is Nothing Then
                e_hold = CType(LastHoldComm.CallData.TAPI_CallControl, JulMar.Atapi.CallStateEventArgs)
            End If

        Catch
        End Try
        '10-5-2010 Tapi Modem problems
        Try

            Select Case command
                Case "ANSWER"
                    ' Answering needs an alerting communication, but the call answered is the one
                    ' stored on CurComm.
                    If AlertComm Is Nothing Then
                        Exit Sub
                    End If
                    e = CType(CurComm.CallData.TAPI_CallControl, JulMar.Atapi.CallStateEventArgs)
                    e.Call.Answer()

                Case "DIAL", "DIALINTERN"
                    strPhoneNumber1 = CStr(ParamObject)
                    ' Dialling goes through goTSAPI, not through the opened TAPI line.
                    goTSAPI.Dial_now(strPhoneNumber1, Nothing)

                Case "TRANSFER"
                    If CurComm Is Nothing Then
                        Exit Sub
                    End If
                    strCalleeParty = CurComm.CallData.CTI_Caller
                    Select Case CurComm.CallData.ConnectionState
                        Case AllCommunications.enumConnectionState.Finished
                        Case AllCommunications.enumConnectionState.Connected
                            ' Consultation is connected: the held original call completes the
                            ' transfer, with the current call as the consultation.
                            e_hold.Call.CompleteTransfer(e.Call)
                        Case AllCommunications.enumConnectionState.Alerted
                            'None xfer
                            e.Call.Drop()
                            e_hold.Call.Unhold()
                            e_hold.Call.BlindTransfer(strCalleeParty, 0)
                        Case AllCommunications.enumConnectionState.Dialing
                    End Select

                Case "CONFERENCE"
                    If ActiveComm Is Nothing Then
                        Exit Sub
                    End If
                    'From Simens admin guide:TAPI Application 2 can conference with TAPI Application 3, 
                    ' if it has actively initiated the conference. 
                    'When prepare to conference, the destination is ringing, & 1st party must be connected b4 
                    'completing conference.
                    'The TAPI Application 2 establishes a Consultation Call to party C using the TAPI 2.0
                    ' SetupTransfer() Method. After the Consultation Call becomes connected, & the extension 
                    'has a Consultation Call, TAPI application 2 can terminate the Consultation Call & return 
                    'TAPI application 3 to its original connected state, allow TAPI application 2 to still complete 
                    'the conference at a later point in time. The TAPI application 2 can also complete the conference 
                    'while the original calling party & consultation party are still in the connected state using the 
                    'TAPI 2.0 CompleteConsultation() Method.

                    e_hold.Call.CompleteTransferToConference(e.Call)

                Case "CLEAR"

                    ' More than one connected communication is treated as a conference. Only this
                    ' party is removed and dropped, and errors here are ignored, so they are not
                    ' logged.
                    If Communications.GetCommunicationList(AllCommunications.enumConnectionState.Connected).Count > 1 Then
                        'just remove the call in conference
                        Try
                            e.Call.RemoveFromConference(e.Call)
                            e.Call.Drop()
                        Catch
                        End Try
                    Else
                        e.Call.Drop()
                        If SettingsBS.cstaReconnect And Not LastHoldComm Is Nothing And SettingsBS.strPBX.ToUpper = "MDE" Then
                        Else
                        End If

                    End If

                Case "DEFLECT"  'call redirect

                    strPhoneNumber1 = CStr(ParamObject)
                    e.Call.Redirect(strPhoneNumber1, 0)

                Case "CALLBACK"
                    intCallID = e.Call.CompleteCall(CallCompletionMode.CallBack, cmdID)

                Case "INTRUSION"
                    intCallID = e.Call.CompleteCall(CallCompletionMode.Intrusion, cmdID)

                Case "CAMPON"
                    intCallID = e.Call.CompleteCall(CallCompletionMode.CampOn, cmdID)

                Case "PICKUP" 'anrufübernahme
                    Dim pickupok As Boolean = False
                    Dim otherComm As AllCommunications.clsCommunication
                    otherComm = CType(ParamObject, AllCommunications.clsCommunication)
                    ' Picks up the other communication's Device on the first address of the opened
                    ' line. ParamObject must be a clsCommunication, or the cast fails and is
                    ' logged.
                    goTAPIModem.Line.Addresses(0).Pickup(otherComm.Device, "")

                Case "DTMF" 'f.e. when using sticky window or user types numbers while connected. Nothing open

                    strDialString = ""
                    strTAPIcomm = ""
                    ' Digits from gDTMFstring take priority over the number typed in the main
                    ' window. gDTMFstring is cleared so the same digits are never sent twice.
                    If Len(Trim(gDTMFstring)) > 0 Then
                        strDialString = gDTMFstring
                    Else
                        'if press . on tapimodem dialpad, strDialString is in gDTMFstring 
                        strDialString = MainWindow.PhoneRichtTextTo.Text
                        strDialString = clsGeneral.PhoneNumberTrim(strDialString)
                    End If
                    gDTMFstring = ""
                    If Len(strDialString) = 0 Then Exit Sub

                    intCount = 11
                    strTAPIcomm = ""

                    ' Sends the digits in chunks of at most 11. For 25 digits that is positions
                    ' 1-11, 12-22 and 23-25. Substring is zero-based, hence the -1.
                    For intPosition = 1 To Len(strDialString) Step intCount
                        If intPosition + intCount - 1 <= strDialString.Length Then
                            strTAPIcomm = strDialString.Substring(intPosition - 1, intCount)
                        Else
                            strTAPIcomm = strDialString.Substring(intPosition - 1)
                        End If

                        ' Tones go to ActiveComm's call, not CurComm's.
                        ActiveComm.CallData.TAPI_CallControl.Call.GenerateDigits(DigitModes.DTMF, strTAPIcomm, 70)
                    Next intPosition


                Case CStr(11), CStr(12), CStr(13), CStr(17)
                    'tastatur #, 0-9, *, #

                Case "HOLD"
                    'Take care, that hold is only sent if the phone reports as held
                    'If reported otherwise, the phone would be hanged up, which is wrong
                    'just hold held calls, unhold unheld calls
                    Select Case CurComm.CallData.ConnectionState

                        Case AllCommunications.enumConnectionState.Connected
                            e.Call.Hold()
                            'someone might disconnect while the active call is connected to a consultation call.
                            'The Held call will be returned to Active state. In this case the TAPI Terminal will send an 
                            'Event Reques/Clear connection Event to TAPI appplication Telephony 2
                            'In this time no hold command will work

                        Case AllCommunications.enumConnectionState.Holding
                            e.Call.Unhold()


                    End Select
            End Select
        Catch ex As Exception
            Try
                log_add("FILE", "TAPI failed: " & ex.Message)
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Names are upper-cased, which matches the case-insensitive comparison in Initialize.
    ''' </summary>
    Public Sub GetAddressList(ByRef cboLines As ComboBox)
        ' Initialize TAPI support.
        Try
            Manager.Initialize()
        Catch
        End Try

        Try
            cboLines.Items.Clear()
            Dim tmpLine As TapiLine


            For Each tmpLine In Manager.Lines

                cboLines.Items.Add(tmpLine.Name.ToUpper)

            Next

        Catch
        End Try

    End Sub

    Private Sub Manager_AddressChanged(ByVal sender As Object, ByVal e As JulMar.Atapi.AddressInfoChangeEventArgs) Handles Manager.AddressChanged
    End Sub

    Private Sub Manager_CallInfoChanged(ByVal sender As Object, ByVal e As JulMar.Atapi.CallInfoChangeEventArgs) Handles Manager.CallInfoChanged
        ' Called on Call changes.
    End Sub
    ''' <summary>
    ''' Called when TAPI Call state changes
    ''' </summary>
    Private Sub Manager_CallStateChanged(ByVal sender As Object, ByVal e As JulMar.Atapi.CallStateEventArgs) Handles Manager.CallStateChanged
        ' Called on Call changes.
        Dim invokeparams(1) As Object
        invokeparams(0) = sender
        invokeparams(1) = e
        Try
            ' Invoke runs the delegate on the UI thread and waits for it. If the delegate is unset
            ' or the window is unavailable, the event is lost and only logged.
            MainWindow.Invoke(Me.objDataReceivedFromTAPIModem_Delegate, invokeparams)
        Catch ex As Exception
            Try
                log_add("FILE", "TAPI call state event failed: " & ex.Message)
            Catch
            End Try
        End Try

    End Sub



End Class
