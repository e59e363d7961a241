''' <summary>
''' Turns events from the PortSIP core control into call-state updates for the rest of the program.
''' Each invite handler first finds the line slot in goSIP.CallSessions whose session id matches
''' e.sessionId, or uses slot 1 when only one line exists, and updates that slot's flags, session id
''' or stored caller. Under the SIP protocol it then finds the clsCommunication in
''' Communications.colCommunications whose CTI_CallID equals the session id, creating one for the
''' trying, incoming, ringing and answered events, sets its caller number and connection and call
''' states, and passes it to goTSAPI.TestCallback. Slot session ids are written by the incoming,
''' trying and updated events, and the later events rely on finding them. arrivedSignaling also
''' reads WAP and diversion settings from the Call-Info header, and the register events set
''' ConnectInfo.SIPConnected.
''' </summary>
Public Class SIPForm
    ''' <summary>
    ''' The handlers find slot indexes through goSIP but read and write slot state through this
    ''' field, so both must hold the same CallSessions table for an index to point at the right
    ''' slot.
    ''' </summary>
    Public oSIP As clsSIP2

    ''' <summary>
    ''' Calls Finalize on the form, and any exception it throws is caught and ignored.
    ''' </summary>
    Public Sub Shutdown()

        Try
            Me.Finalize()
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Handles every raw SIP message in two passes. First it applies WAP server, WAP ui and
    ''' diversion data from the Call-Info header. Then, for an ACK or for an INVITE with session id
    ''' 0 while a call is alerting, it takes the number from the Contact header and pushes the
    ''' matched communication to TestCallback.
    ''' </summary>
    Private Sub SIP_arrivedSignaling(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_arrivedSignalingEvent) Handles SIP.arrivedSignaling
        Dim res As Boolean
        Dim n As Integer
        Dim aVias() As String

        Dim temp As String
        Dim aTemp() As String
        Dim gBuddyTemp As AllBuddies.strucBuddy
        Dim aHeaders() As String
        Dim chGot As Boolean
        Dim objcomm As AllCommunications.clsCommunication
        Dim divert_caller As String = ""
        Dim exc As Exception
        Dim osess As AllCommunications.clsCommunication
        Dim othercomm As AllCommunications.clsCommunication
        Dim l As Integer
        Dim alertinfo As String = ""
        Dim aUriParts() As String
        Dim aas() As String
        Dim objCallData As AllCommunications.clsCallData
        Dim contactstr As Integer

        Try
            Try

                res = True


                If res = True Then
                    log_add("SIP", "SIP Event arrivedSignaling: SessionID=" & e.sessionId & ", signalling=" & e.signaling)
                End If

            Catch
            Finally

            End Try


            ' aHeaders is filled here but is not read anywhere below in this handler.
            aHeaders = Split(e.signaling, vbCrLf)

            ' alertinfo keeps its empty default when the header is absent, so the whole Call-Info
            ' block is skipped.
            SIP.getExtensionHeaderValue(e.signaling, "Call-Info", alertinfo)

            If alertinfo.Length > 0 Then
                ' Call-Info parameters are separated by ";". Each one is checked against three
                ' prefixes in its own Try, so one malformed parameter does not stop the others.
                aVias = Split(alertinfo, ";")
                For n = 0 To aVias.Length - 1
                    Try

                        If aVias(n).StartsWith("<wap://") Then
                            aVias(n) = aVias(n).Replace("<wap://", "")
                            aVias(n) = aVias(n).Replace(">", "")
                            aas = Split(aVias(n), ":")
                            SettingsBS.WAPServer = aas(0)
                            WAPServerUsed = aas(0)
                            SettingsBS.WAPPortServer = CInt(Val(aas(1)))
                        End If

                        If aVias(n).StartsWith("ui=") Then
                            ' Only the text between the first and second "=" is kept, so "ui=a=b"
                            ' yields "a".
                            aas = Split(aVias(n), "=")
                            WAPui = aas(1)
                        End If

                        If aVias(n).StartsWith("diversion-message=") Then
                            ' The new communication only carries the DiversionEvent state into
                            ' Make_Buddy_States. It is not added to Communications.
                            objcomm = New AllCommunications.clsCommunication
                            objcomm.CallData.ConnectionState = AllCommunications.enumConnectionState.DiversionEvent
                            aas = Split(aVias(n), "=")
                            ' The quotes are stripped from the value, so "diversion-message="to
                            ' 1234"" leaves "to 1234".
                            divert_caller = aas(1)
                            divert_caller = divert_caller.Replace("""", "")
                            gBuddyTemp = Buddies.GetBuddyByDevice(SettingsBS.devicevar, SettingsBS.servernamevar)
                            ' When the value has digits, the last space-separated word becomes the
                            ' diversion target, so "to 1234" gives "1234". Any stored external
                            ' diversion is then cleared, and the ini file is written only when
                            ' there was one to clear.
                            If clsGeneral.ContainsDigits(divert_caller, 1) Then
                                aas = Split(divert_caller, " ")
                                divert_caller = aas(aas.GetUpperBound(0))
                                gBuddy.DiversionTypeString = "10000000"
                                gBuddy.DiversionTarget = divert_caller
                                gBuddy.DiversionServer = gDevice.TSAPIComputer
                                If SettingsBS.DiversionExtern.Length > 0 Then
                                    SettingsBS.DiversionExtern = ""
                                    write_ini(False)
                                End If
                            Else
                                ' When there are no digits, the target falls back to the stored
                                ' external diversion number with no server.
                                gBuddy.DiversionTypeString = "10000000"
                                gBuddy.DiversionTarget = SettingsBS.DiversionExtern
                                gBuddy.DiversionServer = ""
                            End If
                            ' The buddy found for the configured device and server gets a copy of
                            ' the diversion fields set on gBuddy. If no such buddy is found, only
                            ' gBuddy changes.
                            If gBuddyTemp IsNot Nothing Then
                                gBuddyTemp.DiversionTypeString = gBuddy.DiversionTypeString
                                gBuddyTemp.DiversionTarget = gBuddy.DiversionTarget
                                gBuddyTemp.DiversionServer = gBuddy.DiversionServer
                            End If
                            MainWindow.Make_Buddy_States(objcomm, gDevice, gBuddy)
                        End If
                    Catch
                    Finally

                    End Try
                Next
                ' WAP is started only when a Call-Info header was present. It runs after the whole
                ' loop, so the server, port and ui taken from this message are already stored, and
                ' InitiateWAP runs before StartWAP. A failure is kept in exc and goes no further.
                Try
                    If SettingsBS.WAP Then

                        InitiateWAP()
                        StartWAP()

                    End If
                Catch ex As Exception
                    exc = ex
                Finally

                End Try

            End If
        Catch
        Finally

        End Try



        Try
            ' With one line, slot 1 is used without checking its session id. Otherwise, if no slot
            ' matches, l ends at MAX_LINES + 1, e.g. 5 for LINE_BASE 1 and MAX_LINES 4.
            l = 1
            If goSIP.MAX_LINES = 1 Then
                l = 1
            Else
                For l = goSIP.LINE_BASE To goSIP.MAX_LINES
                    If goSIP.CallSessions(l).GetSessionId() = e.sessionId Then
                        found = True
                        Exit For
                    End If
                Next
            End If
        Catch
        Finally

        End Try

        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    ' A communication belongs to this message when its CTI_CallID equals the SIP
                    ' session id.
                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next
                Catch
                Finally

                End Try

                Try
                    ' An INVITE with session id 0 is matched to the first communication in the
                    ' Alerting state, such as one created by SIP_inviteIncoming. chGot records
                    ' this so the caller is refreshed below even though the message is not an ACK.
                    If e.signaling.StartsWith("INVITE") And e.sessionId = 0 Then
                        For Each othercomm In Communications.colCommunications
                            If othercomm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                                found = True
                                chGot = True
                                Exit For
                            End If
                        Next
                    End If

                Catch
                Finally

                End Try

                ' A message with no matching communication leaves all call data untouched.
                If found Then
                    osess = othercomm
                Else
                    Exit Sub
                End If

                If e.signaling.ToUpper.Contains("RINGING") Then
                End If


                ' Only an ACK or the alerting-INVITE match updates the caller. Other messages for
                ' a known session stop here.
                If chGot Or e.signaling.StartsWith("ACK") Then
                    objCallData = osess.CallData
                    ' An ACK without a Contact (it is optional there) keeps the number that the session has.
                    temp = oSIP.CallSessions(l).CallerCalled

                    aTemp = Split(e.signaling, vbCrLf)

                    ' Only the first header line starting with "Contact:" is used. "Contact:
                    ' <sip:1234@host>" splits on the space into "<sip:1234@host>", loses its angle
                    ' brackets, and getNumberFromSIPURI then gives the number.
                    For contactstr = 0 To aTemp.Length - 1
                        If aTemp(contactstr).StartsWith("Contact:") Then
                            aUriParts = Split(aTemp(contactstr), " ")
                            aUriParts(1) = aUriParts(1).Replace(">", "").Replace("<", "").Trim()
                            temp = oSIP.getNumberFromSIPURI(aUriParts(1))
                            Exit For
                        End If
                    Next


                    ' The number is stored back on the slot, so later handlers that read
                    ' CallerCalled see the number from the Contact header.
                    oSIP.CallSessions(l).CallerCalled = temp

                    ' CallerCalled now holds a bare number, which goes through getNumberFromSIPURI
                    ' a second time here.
                    objCallData.CTI_Caller = oSIP.getNumberFromSIPURI(oSIP.CallSessions(l).CallerCalled)
                    Try
                        ' prepare_cutaccesscode is called with "%" as its marker, and any "%" left
                        ' over is then removed. If either step throws, CTI_Caller keeps its last
                        ' assigned value.
                        If SettingsBS.boolCutAccessCode Then
                            objCallData.CTI_Caller = prepare_cutaccesscode(objCallData.CTI_Caller, True, "%")
                        End If

                        objCallData.CTI_Caller = objCallData.CTI_Caller.Replace("%", "")



                    Catch
                    Finally

                    End Try

                    ' Only an ACK moves the call to Connected. The alerting-INVITE path keeps the
                    ' current states and only refreshes the caller.
                    If e.signaling.StartsWith("ACK") Then
                        objCallData.ConnectionState = AllCommunications.enumConnectionState.Connected
                        objCallData.CTI_CallState = AllCommunications.enumCallStates.Connected
                    End If

                    objCallData.CTI_LastRedirection = ""
                    objCallData.CTI_Called = ""


                    ' ACShandle is converted with Val, so a non-numeric handle is passed as 0.
                    goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                    objCallData = Nothing
                End If
            End If
        Catch
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Marks the session's call as Connected, creating its communication if none exists yet, and
    ''' reports it through TestCallback.
    ''' </summary>
    Private Sub SIP_inviteAnswered(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteAnsweredEvent) Handles SIP.inviteAnswered
        Dim res As Boolean
        Dim i As Integer

        Dim exc As Exception
        Dim othercomm As AllCommunications.clsCommunication
        Dim osess As AllCommunications.clsCommunication
        Dim found As Boolean

        Try

            res = True


            If res = True Then
                log_add("SIP", "SIP Callstate=INVITE_ANSWERED: AudioCodec=" & e.audioCodecName & ", VideoCodec=" & e.videoCodecName & ", HasVideo=" & e.hasVideo & ", SessionID=" & e.sessionId & ", Code=" & e.code & ", Reason=" & e.reason)
            End If
        Catch

        Finally

        End Try

        ' Same slot lookup as the other handlers: slot 1 on a single line, otherwise the first
        ' slot whose session id matches, or MAX_LINES + 1 when none does.
        If goSIP.MAX_LINES = 1 Then
            i = 1
        Else
            For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                    found = True
                    Exit For
                End If
            Next
        End If

        Try
            ' Clearing the receive-call flag marks the slot as no longer an unanswered incoming
            ' call. A failure is only logged.
            oSIP.CallSessions(i).SetRecvCallState(False)
            res = True
            If res = True Then
            Else
            End If
        Catch ex As Exception
            exc = ex
            log_add("SIP", "SIP Cannot start sending video: " & exc.Message & "  " & exc.StackTrace)
        End Try

        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next

                Catch
                Finally

                End Try

                ' A session not yet known gets a new unsolicited Phone_CTI communication with
                ' message type "EVSTATUPD", which is added to Communications before its call data
                ' is filled in.
                If Not found Then
                    osess = New AllCommunications.clsCommunication

                    osess.CommTyp = AllCommunications.enumCommTyp.Phone_CTI

                    osess.CallData.MessageType = "EVSTATUPD"
                    osess.CallData.CTI_CallID = e.sessionId
                    osess.CallData.SolicitedEvent = False
                    Communications.AddCommunication(osess)
                Else
                    osess = othercomm
                End If

                With osess.CallData
                    ' The caller comes from the number stored on the slot by SIP_inviteIncoming,
                    ' SIP_inviteTrying or arrivedSignaling.
                    .CTI_Caller = oSIP.getNumberFromSIPURI(goSIP.CallSessions(i).CallerCalled)
                    Try
                        If SettingsBS.boolCutAccessCode Then
                            .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                        End If

                        ' IamTheCaller was set True by the trying and ringing events and False by
                        ' the incoming event. For outgoing calls the COLP option applies a second
                        ' access-code cut after the general one.
                        If .IamTheCaller Then
                            If SettingsBS.boolCOLPCutAccessCode = True Then
                                .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                            End If
                        End If

                        .CTI_Caller = .CTI_Caller.Replace("%", "")

                    Catch
                    Finally

                    End Try

                    .ConnectionState = AllCommunications.enumConnectionState.Connected
                    ' The previous call state is saved before the change, so CTI_LastCallState
                    ' holds, e.g., Alerting or RingBack.
                    .CTI_LastCallState = .CTI_CallState
                    .CTI_CallState = AllCommunications.enumCallStates.Connected
                    .CTI_LastRedirection = ""
                    .CTI_Called = ""


                    goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                End With
            End If
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Frees the session's line slot and, when a communication exists, sets it to Idle with no
    ''' caller. The communication stays in Communications.
    ''' </summary>
    Private Sub SIP_inviteClosed(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteClosedEvent) Handles SIP.inviteClosed
        Dim res As Boolean
        Dim i As Integer
        Dim othercomm As AllCommunications.clsCommunication
        Dim osess As AllCommunications.clsCommunication
        Dim found As Boolean

        Try
            res = True
            If res = True Then
                log_add("SIP", "SIP Callstate=INVITE_CLOSED: SessionID=" & e.sessionId)
            End If
        Catch
        Finally

        End Try

        If goSIP.MAX_LINES = 1 Then
            i = 1
        Else
            For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                    found = True
                    Exit For
                End If
            Next
        End If

        ' Runs outside any Try, so an exception from Reset ends the handler before the
        ' communication is updated.
        oSIP.CallSessions(i).Reset()

        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next

                Catch
                Finally

                End Try

                ' No communication is created here, so a session that was never tracked produces
                ' no callback.
                If found Then
                    osess = othercomm

                    With osess.CallData
                        .CTI_Caller = ""
                        .ConnectionState = AllCommunications.enumConnectionState.Idle
                        .CTI_LastCallState = .CTI_CallState
                        .CTI_CallState = AllCommunications.enumCallStates.Idle
                        .CTI_LastRedirection = ""
                        .CTI_Called = ""


                        goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                    End With
                End If
            End If
        Catch
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Handles a failed invite much like SIP_inviteClosed. The slot keeps its session id and only
    ''' its receive-call flag is cleared, and CTI_LastCallState is not updated before the state
    ''' becomes Idle.
    ''' </summary>
    Private Sub SIP_inviteFailure(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteFailureEvent) Handles SIP.inviteFailure
        Dim res As Boolean
        Dim i As Integer

        Dim othercomm As AllCommunications.clsCommunication
        Dim osess As AllCommunications.clsCommunication
        Dim found As Boolean

        Try

            res = True


            If res = True Then
                log_add("SIP", "SIP Callstate=INVITE_FAILURE: SessionID=" & e.sessionId & ", Code=" & e.code & ", Reason=" & e.reason)
            End If
        Catch

        Finally

        End Try

        If goSIP.MAX_LINES = 1 Then
            i = 1
        Else
            For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                    found = True
                    Exit For
                End If
            Next
        End If

        Try
            oSIP.CallSessions(i).SetRecvCallState(False)
        Catch
        Finally

        End Try

        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next

                Catch
                Finally

                End Try

                If found Then
                    osess = othercomm

                    With osess.CallData
                        ' The caller is cleared before the access-code cut runs, so the cut and
                        ' the "%" removal work on an empty string.
                        .CTI_Caller = ""
                        Try
                            If SettingsBS.boolCutAccessCode Then
                                .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                            End If

                            .CTI_Caller = .CTI_Caller.Replace("%", "")

                        Catch
                        Finally

                        End Try

                        .ConnectionState = AllCommunications.enumConnectionState.Idle
                        .CTI_CallState = AllCommunications.enumCallStates.Idle
                        .CTI_LastRedirection = ""
                        .CTI_Called = ""


                        goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                    End With
                End If
            End If
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Records a new incoming call. It claims a line slot for the session, stores the caller on it,
    ''' and marks its communication as Alerting.
    ''' </summary>
    Private Sub SIP_inviteIncoming(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteIncomingEvent) Handles SIP.inviteIncoming
        Dim res As Boolean
        Dim i As Integer
        Dim othercomm As AllCommunications.clsCommunication
        Dim osess As AllCommunications.clsCommunication
        Dim found As Boolean

        Try
            res = True
            If res = True Then
                log_add("SIP", "SIP Callstate=INVITE_INCOMING: AudioCodec=" & e.audioCodecName & ", VideoCodec=" & e.videoCodecName & ", HasVideo=" & e.hasVideo & ", SessionID=" & e.sessionId & ", Caller=" & e.caller & ", Calle=" & e.callee)
            End If
        Catch
        Finally

        End Try

        If goSIP.MAX_LINES = 1 Then
            i = 1
        Else
            For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                    found = True
                    Exit For
                End If
            Next
            ' An unknown session takes the first slot whose session id is 0. If every slot is
            ' busy, i ends at MAX_LINES + 1, and the assignments below fail inside the Try with
            ' nothing stored.
            If Not found Then
                For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                    If goSIP.CallSessions(i).GetSessionId() = 0 Then
                        Exit For
                    End If
                Next
            End If

        End If

        Try
            ' The four assignments share one Try, so a failure partway through leaves the slot
            ' only partly set.
            oSIP.CallSessions(i).SetSessionId(e.sessionId)
            oSIP.CallSessions(i).SetRecvCallState(True)
            oSIP.CallSessions(i).SetSessionState(True)
            oSIP.CallSessions(i).CallerCalled = e.caller
        Catch
        Finally

        End Try


        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next

                Catch
                Finally

                End Try

                If Not found Then
                    osess = New AllCommunications.clsCommunication

                    osess.CommTyp = AllCommunications.enumCommTyp.Phone_CTI

                    osess.CallData.MessageType = "EVSTATUPD"
                    osess.CallData.CTI_CallID = e.sessionId
                    osess.CallData.SolicitedEvent = False
                    Communications.AddCommunication(osess)
                Else
                    osess = othercomm
                End If

                With osess.CallData
                    ' Marked as not the caller, so the COLP cut options used for outgoing calls do
                    ' not apply to this call.
                    .IamTheCaller = False
                    .CTI_Caller = oSIP.getNumberFromSIPURI(e.caller)
                    Try
                        If SettingsBS.boolCutAccessCode Then
                            .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                        End If

                        .CTI_Caller = .CTI_Caller.Replace("%", "")

                    Catch
                    Finally

                    End Try

                    ' Alerting is the state that arrivedSignaling looks for when an INVITE arrives
                    ' with session id 0.
                    .ConnectionState = AllCommunications.enumConnectionState.Alerting
                    .CTI_LastCallState = .CTI_CallState
                    .CTI_CallState = AllCommunications.enumCallStates.Alerting
                    .CTI_LastRedirection = ""
                    .CTI_Called = ""

                    goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                End With
            End If
        Catch
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Marks an outgoing call as RingBack, with the called party's number taken from the slot as
    ''' CTI_Caller.
    ''' </summary>
    Private Sub SIP_inviteRinging(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteRingingEvent) Handles SIP.inviteRinging
        Dim res As Boolean
        Dim i As Integer
        Dim othercomm As AllCommunications.clsCommunication
        Dim osess As AllCommunications.clsCommunication
        Dim found As Boolean

        Try
            ' res is False here, so this handler writes no log line.
            res = False
            If res = True Then
                log_add("SIP", "SIP Callstate=INVITE_RINGING: AudioCodec=" & e.audioCodecName & ", VideoCodec=" & e.videoCodecName & ", HasVideo=" & e.hasVideo & ", SessionID=" & e.sessionId & ", HasEarlyMedia=" & e.hasEarlyMedia)
            End If
        Catch
        Finally

        End Try

        If goSIP.MAX_LINES = 1 Then
            i = 1
        Else
            For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                    found = True
                    Exit For
                End If
            Next
        End If

        Try
            oSIP.CallSessions(i).SetRecvCallState(False)

        Catch
        Finally

        End Try

        Try
            If protocolvar = enumProtocol.SIP Then
                othercomm = Nothing
                osess = Nothing
                found = False

                Try

                    For Each othercomm In Communications.colCommunications
                        If othercomm.CallData.CTI_CallID = e.sessionId Then
                            found = True
                            Exit For
                        End If
                    Next

                Catch
                Finally

                End Try

                If Not found Then
                    osess = New AllCommunications.clsCommunication

                    osess.CommTyp = AllCommunications.enumCommTyp.Phone_CTI

                    osess.CallData.MessageType = "EVSTATUPD"
                    osess.CallData.CTI_CallID = e.sessionId
                    osess.CallData.SolicitedEvent = False
                    Communications.AddCommunication(osess)
                Else
                    osess = othercomm
                End If

                With osess.CallData
                    ' Ringing means this side placed the call, so the delivered-COLP cut option
                    ' also applies below.
                    .IamTheCaller = True
                    .CTI_Caller = oSIP.getNumberFromSIPURI(oSIP.CallSessions(i).CallerCalled)
                    Try
                        If SettingsBS.boolCutAccessCode Then
                            .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                        End If

                        If .IamTheCaller Then
                            If SettingsBS.boolCOLPCutAccessCodeDelivered = True Then
                                .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                            End If
                        End If



                        .CTI_Caller = .CTI_Caller.Replace("%", "")

                    Catch
                    Finally

                    End Try


                    .ConnectionState = AllCommunications.enumConnectionState.RingBack
                    ' Unlike SIP_inviteAnswered, the previous call state is not copied into
                    ' CTI_LastCallState here.
                    .CTI_CallState = AllCommunications.enumCallStates.RingBack
                    .CTI_LastRedirection = ""
                    .CTI_Called = ""

                    goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                End With
            End If
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Handles the first response to an outgoing invite. It writes the session id onto the matched
    ''' slot and marks the call as RingBack, the same way SIP_inviteRinging does.
    ''' </summary>
    Private Sub SIP_inviteTrying(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteTryingEvent) Handles SIP.inviteTrying
        Try
            Dim res As Boolean
            Dim i As Integer
            Dim othercomm As AllCommunications.clsCommunication
            Dim osess As AllCommunications.clsCommunication
            Dim found As Boolean

            Try
                res = True
                If res = True Then
                    log_add("SIP", "SIP Callstate=INVITE_TRYING: SessionID=" & e.sessionId)
                End If
            Catch
            Finally

            End Try

            If goSIP.MAX_LINES = 1 Then
                i = 1
            Else
                For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                    If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                        found = True
                        Exit For
                    End If
                Next
            End If

            Try
                ' On a single line this writes the new session id onto slot 1, which lets the
                ' later ringing, answered and closed events find it.
                oSIP.CallSessions(i).SetSessionId(e.sessionId)
                oSIP.CallSessions(i).SetRecvCallState(False)
            Catch
            Finally

            End Try

            Try
                If protocolvar = enumProtocol.SIP Then
                    othercomm = Nothing
                    osess = Nothing
                    found = False

                    Try

                        For Each othercomm In Communications.colCommunications
                            If othercomm.CallData.CTI_CallID = e.sessionId Then
                                found = True
                                Exit For
                            End If
                        Next

                    Catch
                    Finally

                    End Try

                    If Not found Then
                        osess = New AllCommunications.clsCommunication

                        osess.CommTyp = AllCommunications.enumCommTyp.Phone_CTI

                        osess.CallData.MessageType = "EVSTATUPD"
                        osess.CallData.CTI_CallID = e.sessionId
                        osess.CallData.SolicitedEvent = False
                        Communications.AddCommunication(osess)
                    Else
                        osess = othercomm
                    End If

                    With osess.CallData
                        .IamTheCaller = True
                        .CTI_Caller = oSIP.getNumberFromSIPURI(oSIP.CallSessions(i).CallerCalled)
                        Try
                            If SettingsBS.boolCutAccessCode Then
                                .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                            End If

                            If .IamTheCaller Then
                                If SettingsBS.boolCOLPCutAccessCodeDelivered = True Then
                                    .CTI_Caller = prepare_cutaccesscode(.CTI_Caller, True, "%")
                                End If
                            End If


                            .CTI_Caller = .CTI_Caller.Replace("%", "")

                        Catch
                        Finally

                        End Try

                        .ConnectionState = AllCommunications.enumConnectionState.RingBack
                        .CTI_CallState = AllCommunications.enumCallStates.RingBack
                        .CTI_LastRedirection = ""
                        .CTI_Called = ""

                        goTSAPI.TestCallback(CLng(Val(goTSAPI.ACShandle)), osess, gDevice)

                    End With
                End If
            Catch
            Finally

            End Try
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Only logged. No slot or communication state changes on this event.
    ''' </summary>
    Private Sub SIP_inviteUacConnected(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteUacConnectedEvent) Handles SIP.inviteUacConnected
        Try
            log_add("SIP", "SIP Callstate=inviteUacConnected: SessionID=" & e.sessionId)
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the session id on the matched slot. Codec changes are only logged, and no
    ''' communication is touched.
    ''' </summary>
    Private Sub SIP_inviteUpdated(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_inviteUpdatedEvent) Handles SIP.inviteUpdated
        Try
            Dim res As Boolean
            Dim i As Integer
            Dim found As Boolean

            Try
                res = True
                If res = True Then
                    log_add("SIP", "SIP Callstate=INVITE_UPDATED: AudioCodec=" & e.audioCodecName & ", VideoCodec=" & e.videoCodecName & ", HasVideo=" & e.hasVideo & ", SessionID=" & e.sessionId)

                End If
            Catch
            Finally

            End Try

            If goSIP.MAX_LINES = 1 Then
                i = 1
            Else
                For i = goSIP.LINE_BASE To goSIP.MAX_LINES
                    If goSIP.CallSessions(i).GetSessionId() = e.sessionId Then
                        found = True
                        Exit For
                    End If
                Next
            End If

            Try

                oSIP.CallSessions(i).SetSessionId(e.sessionId)


            Catch
            Finally

            End Try

        Catch
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' DTMF tones are only logged and not passed to any communication.
    ''' </summary>
    Private Sub SIP_receivedDtmfTone(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_receivedDtmfToneEvent) Handles SIP.receivedDtmfTone
        Try
            log_add("SIP", "SIP DTMF-tone received = : " & e.tone & ", SessionID=" & e.sessionId)
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The session id is written into the log after the "Reason=" label.
    ''' </summary>
    Private Sub SIP_receivedInfo(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_receivedInfoEvent) Handles SIP.receivedInfo
        Try
            log_add("SIP", "SIP Info received: " & e.infoMessage & ", Reason=" & e.sessionId)
        Catch
        Finally

        End Try

    End Sub

    Private Sub SIP_receivedOptions(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_receivedOptionsEvent) Handles SIP.receivedOptions
        Try
            log_add("SIP", "SIP Options received " & e.optionsMessage)
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' SIPConnected is cleared outside the Try, so it is set even if logging throws.
    ''' </summary>
    Private Sub SIP_registerFailure(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_registerFailureEvent) Handles SIP.registerFailure
        Try
            log_add("SIP", "SIP Register failed with code: " & e.code & ", Reason=" & e.reason)
        Catch
        Finally

        End Try


        ConnectInfo.SIPConnected = False

    End Sub

    ''' <summary>
    ''' Marks the SIP connection as up. For strPBX "MDE" it first sends the two SUBSCRIBE requests,
    ''' and an exception from either one skips setting SIPConnected.
    ''' </summary>
    Private Sub SIP_registerSuccess(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIP.registerSuccess
        Try
            Dim res As Boolean

            res = True
            If res = True Then
                log_add("SIP", "SIP Register succeeded")
            End If

            If SettingsBS.strPBX = "MDE" Then
                goSIP.Send_SUBSCRIBE_reg()
                goSIP.Send_SUBSCRIBE_message()
            End If

            ConnectInfo.SIPConnected = True

        Catch
        Finally

        End Try
    End Sub

    Private Sub SIP_remoteHold(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_remoteHoldEvent) Handles SIP.remoteHold

    End Sub

    Private Sub SIP_waitingFaxMessage(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_waitingFaxMessageEvent) Handles SIP.waitingFaxMessage
        Try
            log_add("SIP", "SIP Voice Messgae Waiting = : , messageAccount=" & e.messageAccount & ", newMessageCount=" & e.newMessageCount & ", oldMessageCount=" & e.oldMessageCount & ", urgentNewMessageCount=" & e.urgentNewMessageCount & ", urgentOldMessageCount=" & e.urgentOldMessageCount)
        Catch
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Voicemail counts are only logged and not stored anywhere.
    ''' </summary>
    Private Sub SIP_waitingVoiceMessage(ByVal sender As System.Object, ByVal e As AxPortSIPCoreLibLib._DPortSIPCoreLibEvents_waitingVoiceMessageEvent) Handles SIP.waitingVoiceMessage
        Try
            log_add("SIP", "SIP Voice Messgae Waiting = : , messageAccount=" & e.messageAccount & ", newMessageCount=" & e.newMessageCount & ", oldMessageCount=" & e.oldMessageCount & ", urgentNewMessageCount=" & e.urgentNewMessageCount & ", urgentOldMessageCount=" & e.urgentOldMessageCount)
        Catch
        Finally

        End Try

    End Sub

End Class
