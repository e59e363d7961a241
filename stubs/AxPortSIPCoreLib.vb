' Stand-in for the SIP SDK's ActiveX control wrapper (AxPortSIPCoreLibLib.AxPortSIPCoreLib), which SIPForm
' hosts as "SIP". A plain Control with the methods and events that 002 uses; the SIP work is done by
' SipEngine (PortSIPCoreLibEngine.vb), whose events reach this control through the interop event provider
' of 001 (_DPortSIPCoreLibEvents_EventProvider and its sink helpers). No media: audio, video, devices,
' conference and echo/gain settings are accepted and ignored.
Imports System.ComponentModel
Imports System.Threading
Imports PortSIPCoreLibLib

Namespace AxPortSIPCoreLibLib

    Public Class AxPortSIPCoreLib
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly engine As SipEngine
        Private ReadOnly provider As _DPortSIPCoreLibEvents_EventProvider

        Public Event arrivedSignaling(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_arrivedSignalingEvent)
        Public Event inviteAnswered(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteAnsweredEvent)
        Public Event inviteClosed(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteClosedEvent)
        Public Event inviteFailure(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteFailureEvent)
        Public Event inviteIncoming(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteIncomingEvent)
        Public Event inviteRinging(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteRingingEvent)
        Public Event inviteTrying(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteTryingEvent)
        Public Event inviteUacConnected(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteUacConnectedEvent)
        Public Event inviteUpdated(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_inviteUpdatedEvent)
        Public Event receivedDtmfTone(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_receivedDtmfToneEvent)
        Public Event receivedInfo(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_receivedInfoEvent)
        Public Event receivedOptions(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_receivedOptionsEvent)
        Public Event registerFailure(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_registerFailureEvent)
        Public Event registerSuccess As EventHandler
        Public Event remoteHold(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_remoteHoldEvent)
        Public Event waitingFaxMessage(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_waitingFaxMessageEvent)
        Public Event waitingVoiceMessage(ByVal sender As Object, ByVal e As _DPortSIPCoreLibEvents_waitingVoiceMessageEvent)

        Public Sub New()
            ' The engine hands its events to the sinks on the thread that creates the control (the UI thread).
            Dim ctx As SynchronizationContext = SynchronizationContext.Current
            If ctx Is Nothing Then ctx = New WindowsFormsSynchronizationContext()
            engine = New SipEngine(ctx)
            provider = New _DPortSIPCoreLibEvents_EventProvider(engine)
            Dim ev As _DPortSIPCoreLibEvents_Event = provider
            AddHandler ev.arrivedSignaling, Sub(sessionId, signaling) RaiseEvent arrivedSignaling(Me, New _DPortSIPCoreLibEvents_arrivedSignalingEvent(sessionId, signaling))
            AddHandler ev.inviteAnswered, Sub(audioCodecName, videoCodecName, hasVideo, sessionId, code, reason) RaiseEvent inviteAnswered(Me, New _DPortSIPCoreLibEvents_inviteAnsweredEvent(audioCodecName, videoCodecName, hasVideo, sessionId, code, reason))
            AddHandler ev.inviteClosed, Sub(sessionId) RaiseEvent inviteClosed(Me, New _DPortSIPCoreLibEvents_inviteClosedEvent(sessionId))
            AddHandler ev.inviteFailure, Sub(sessionId, code, reason) RaiseEvent inviteFailure(Me, New _DPortSIPCoreLibEvents_inviteFailureEvent(sessionId, code, reason))
            AddHandler ev.inviteIncoming, Sub(audioCodecName, videoCodecName, hasVideo, sessionId, caller, callee) RaiseEvent inviteIncoming(Me, New _DPortSIPCoreLibEvents_inviteIncomingEvent(audioCodecName, videoCodecName, hasVideo, sessionId, caller, callee))
            AddHandler ev.inviteRinging, Sub(audioCodecName, videoCodecName, hasVideo, sessionId, hasEarlyMedia) RaiseEvent inviteRinging(Me, New _DPortSIPCoreLibEvents_inviteRingingEvent(audioCodecName, videoCodecName, hasVideo, sessionId, hasEarlyMedia))
            AddHandler ev.inviteTrying, Sub(sessionId) RaiseEvent inviteTrying(Me, New _DPortSIPCoreLibEvents_inviteTryingEvent(sessionId))
            AddHandler ev.inviteUacConnected, Sub(sessionId) RaiseEvent inviteUacConnected(Me, New _DPortSIPCoreLibEvents_inviteUacConnectedEvent(sessionId))
            AddHandler ev.inviteUpdated, Sub(audioCodecName, videoCodecName, hasVideo, sessionId) RaiseEvent inviteUpdated(Me, New _DPortSIPCoreLibEvents_inviteUpdatedEvent(audioCodecName, videoCodecName, hasVideo, sessionId))
            AddHandler ev.receivedDtmfTone, Sub(tone, sessionId) RaiseEvent receivedDtmfTone(Me, New _DPortSIPCoreLibEvents_receivedDtmfToneEvent(tone, sessionId))
            AddHandler ev.receivedInfo, Sub(infoMessage, sessionId) RaiseEvent receivedInfo(Me, New _DPortSIPCoreLibEvents_receivedInfoEvent(infoMessage, sessionId))
            AddHandler ev.receivedOptions, Sub(optionsMessage) RaiseEvent receivedOptions(Me, New _DPortSIPCoreLibEvents_receivedOptionsEvent(optionsMessage))
            AddHandler ev.registerFailure, Sub(code, reason) RaiseEvent registerFailure(Me, New _DPortSIPCoreLibEvents_registerFailureEvent(code, reason))
            AddHandler ev.registerSuccess, Sub() RaiseEvent registerSuccess(Me, EventArgs.Empty)
            AddHandler ev.remoteHold, Sub(sessionId) RaiseEvent remoteHold(Me, New _DPortSIPCoreLibEvents_remoteHoldEvent(sessionId))
            AddHandler ev.waitingFaxMessage, Sub(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount) RaiseEvent waitingFaxMessage(Me, New _DPortSIPCoreLibEvents_waitingFaxMessageEvent(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount))
            AddHandler ev.waitingVoiceMessage, Sub(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount) RaiseEvent waitingVoiceMessage(Me, New _DPortSIPCoreLibEvents_waitingVoiceMessageEvent(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount))
        End Sub

        ''' <summary>The designer sets it from the form's resources; kept, not used.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                engine.Close()
                provider.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' --- set-up ---
        Public Function initialize(ByVal transport As Integer, ByVal maxLines As Integer, ByVal userName As String, ByVal displayName As String, ByVal authName As String, ByVal password As String, ByVal agent As String, ByVal localIP As String, ByVal localSIPPort As Integer, ByVal userDomain As String, ByVal SIPServer As String, ByVal SIPServerPort As Integer, ByVal STUNServer As String, ByVal STUNServerPort As Integer, ByVal outboundServer As String, ByVal outboundServerPort As Integer) As Integer
            ' Only the account, local address and server arguments reach SipEngine. The transport,
            ' maxLines, STUN server and outbound server arguments are dropped here, while the SDK
            ' control uses them to set up its SIP stack. Changing those settings therefore has no
            ' effect on this stub.
            Return engine.Initialize(userName, displayName, authName, password, agent, localIP, localSIPPort, userDomain, SIPServer, SIPServerPort)
        End Function

        ''' <summary>The SDK's licence key: accepted and ignored (the stand-in checks no licence).</summary>
        Public Sub setLicenseKey(ByVal key As String)
        End Sub

        Public Sub clearModifyHeaders()
            engine.ModifiedHeaders.Clear()
        End Sub

        Public Sub modifyHeaderValue(ByVal headerName As String, ByVal headerValue As String)
            engine.ModifiedHeaders(headerName) = headerValue
        End Sub

        Public Sub addExtensionHeader(ByVal headerName As String, ByVal headerValue As String)
            engine.ExtensionHeaders.Add(headerName & ": " & headerValue)
        End Sub

        Public Function getExtensionHeaderValue(ByVal signaling As String, ByVal headerName As String, ByRef headerValue As String) As Integer
            headerValue = SipMessage.Parse(signaling).Header(headerName)
            Return If(headerValue = "", -1, 0)
        End Function

        Public Sub clearAudioCodec()
            engine.AudioCodecs.Clear()
        End Sub

        Public Sub addAudioCodec(ByVal codec As Integer)
            If Not engine.AudioCodecs.Contains(codec) Then engine.AudioCodecs.Add(codec)
        End Sub

        Public Function isAudioCodecEmpty() As Integer
            Return If(engine.AudioCodecs.Count = 0, 1, 0)
        End Function

        Public Sub enableDtmfOfRFC2833(ByVal payloadType As Integer)
            engine.DtmfPayloadType = payloadType
        End Sub

        Public Sub clearVideoCodec()
        End Sub

        Public Sub addVideoCodec(ByVal codec As Integer)
        End Sub

        ' Media settings: no media here.
        Public Sub setDtmfSamples(ByVal samples As Integer)
        End Sub

        Public Sub setAudioDeviceId(ByVal captureDeviceId As Integer, ByVal renderDeviceId As Integer)
        End Sub

        Public Sub setVideoDeviceId(ByVal deviceId As Integer)
        End Sub

        Public Sub enableAEC(ByVal state As Integer)
        End Sub

        Public Sub enableAGC(ByVal state As Integer)
        End Sub

        Public Sub enableCNG(ByVal state As Integer)
        End Sub

        Public Sub enableVAD(ByVal state As Integer)
        End Sub

        Public Sub setRTPJitterBufferLength(ByVal length As Integer)
        End Sub

        Public Sub setVideoImagePos(ByVal videoWindow As IntPtr, ByVal ParamArray positions() As Integer)
        End Sub

        Public Sub viewLocalVideo(ByVal state As Integer)
        End Sub

        Public Sub sendVideoStream(ByVal sessionId As Integer, ByVal state As Integer)
        End Sub

        Public Sub muteMicrophone(ByVal mute As Integer)
        End Sub

        Public Sub createConference()
        End Sub

        Public Sub destroyConference()
        End Sub

        ' --- signalling ---
        Public Function registerServer(ByVal expires As Integer) As Integer
            Return engine.Register(expires)
        End Function

        Public Sub unRegisterServer()
            engine.Register(0)
        End Sub

        ''' <summary>
        ''' sendSdp is ignored here, and SipEngine.Invite receives only the callee. The SDK control
        ''' uses sendSdp to decide whether the INVITE carries an SDP offer, so both settings of that
        ''' flag lead to the same request in this stub.
        ''' </summary>
        Public Function [call](ByVal callee As String, ByVal sendSdp As Integer) As Integer
            Return engine.Invite(callee)
        End Function

        Public Function answerCall(ByVal sessionId As Integer) As Integer
            Return engine.Answer(sessionId)
        End Function

        Public Sub terminateCall(ByVal sessionId As Integer)
            engine.Terminate(sessionId)
        End Sub

        Public Sub hold(ByVal sessionId As Integer)
            engine.Reinvite(sessionId, "sendonly")
        End Sub

        Public Sub unHold(ByVal sessionId As Integer)
            engine.Reinvite(sessionId, "sendrecv")
        End Sub

        Public Function refer(ByVal sessionId As Integer, ByVal referTo As String) As Integer
            Return engine.Refer(sessionId, referTo, 0)
        End Function

        Public Function attendedRefer(ByVal sessionId As Integer, ByVal replaceSessionId As Integer, ByVal referTo As String) As Integer
            Return engine.Refer(sessionId, referTo, replaceSessionId)
        End Function

        Public Sub sendInfo(ByVal sessionId As Integer, ByVal mimeType As String, ByVal subMimeType As String, ByVal infoContents As String)
            engine.SendInfo(sessionId, mimeType & "/" & subMimeType, infoContents)
        End Sub
    End Class

    ' Event-argument classes: one per event that 002 handles, fields as the engine passes them.
    Public Class _DPortSIPCoreLibEvents_arrivedSignalingEvent
        Public sessionId As Integer
        Public signaling As String
        Public Sub New(ByVal sessionId As Integer, ByVal signaling As String)
            Me.sessionId = sessionId : Me.signaling = signaling
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteAnsweredEvent
        Public audioCodecName As String
        Public videoCodecName As String
        Public hasVideo As Boolean
        Public sessionId As Integer
        Public code As Integer
        Public reason As String
        Public Sub New(ByVal audioCodecName As String, ByVal videoCodecName As String, ByVal hasVideo As Boolean, ByVal sessionId As Integer, ByVal code As Integer, ByVal reason As String)
            Me.audioCodecName = audioCodecName : Me.videoCodecName = videoCodecName : Me.hasVideo = hasVideo
            Me.sessionId = sessionId : Me.code = code : Me.reason = reason
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteClosedEvent
        Public sessionId As Integer
        Public Sub New(ByVal sessionId As Integer)
            Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteFailureEvent
        Public sessionId As Integer
        Public code As Integer
        Public reason As String
        Public Sub New(ByVal sessionId As Integer, ByVal code As Integer, ByVal reason As String)
            Me.sessionId = sessionId : Me.code = code : Me.reason = reason
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteIncomingEvent
        Public audioCodecName As String
        Public videoCodecName As String
        Public hasVideo As Boolean
        Public sessionId As Integer
        Public caller As String
        Public callee As String
        Public Sub New(ByVal audioCodecName As String, ByVal videoCodecName As String, ByVal hasVideo As Boolean, ByVal sessionId As Integer, ByVal caller As String, ByVal callee As String)
            Me.audioCodecName = audioCodecName : Me.videoCodecName = videoCodecName : Me.hasVideo = hasVideo
            Me.sessionId = sessionId : Me.caller = caller : Me.callee = callee
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteRingingEvent
        Public audioCodecName As String
        Public videoCodecName As String
        Public hasVideo As Boolean
        Public sessionId As Integer
        Public hasEarlyMedia As Boolean
        Public Sub New(ByVal audioCodecName As String, ByVal videoCodecName As String, ByVal hasVideo As Boolean, ByVal sessionId As Integer, ByVal hasEarlyMedia As Boolean)
            Me.audioCodecName = audioCodecName : Me.videoCodecName = videoCodecName : Me.hasVideo = hasVideo
            Me.sessionId = sessionId : Me.hasEarlyMedia = hasEarlyMedia
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteTryingEvent
        Public sessionId As Integer
        Public Sub New(ByVal sessionId As Integer)
            Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteUacConnectedEvent
        Public sessionId As Integer
        Public Sub New(ByVal sessionId As Integer)
            Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_inviteUpdatedEvent
        Public audioCodecName As String
        Public videoCodecName As String
        Public hasVideo As Boolean
        Public sessionId As Integer
        Public Sub New(ByVal audioCodecName As String, ByVal videoCodecName As String, ByVal hasVideo As Boolean, ByVal sessionId As Integer)
            Me.audioCodecName = audioCodecName : Me.videoCodecName = videoCodecName : Me.hasVideo = hasVideo
            Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_receivedDtmfToneEvent
        Public tone As Integer
        Public sessionId As Integer
        Public Sub New(ByVal tone As Integer, ByVal sessionId As Integer)
            Me.tone = tone : Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_receivedInfoEvent
        Public infoMessage As String
        Public sessionId As Integer
        Public Sub New(ByVal infoMessage As String, ByVal sessionId As Integer)
            Me.infoMessage = infoMessage : Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_receivedOptionsEvent
        Public optionsMessage As String
        Public Sub New(ByVal optionsMessage As String)
            Me.optionsMessage = optionsMessage
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_registerFailureEvent
        Public code As Integer
        Public reason As String
        Public Sub New(ByVal code As Integer, ByVal reason As String)
            Me.code = code : Me.reason = reason
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_remoteHoldEvent
        Public sessionId As Integer
        Public Sub New(ByVal sessionId As Integer)
            Me.sessionId = sessionId
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_waitingVoiceMessageEvent
        Public messageAccount As String
        Public newMessageCount As Integer
        Public oldMessageCount As Integer
        Public urgentNewMessageCount As Integer
        Public urgentOldMessageCount As Integer
        Public Sub New(ByVal messageAccount As String, ByVal newMessageCount As Integer, ByVal oldMessageCount As Integer, ByVal urgentNewMessageCount As Integer, ByVal urgentOldMessageCount As Integer)
            Me.messageAccount = messageAccount : Me.newMessageCount = newMessageCount : Me.oldMessageCount = oldMessageCount
            Me.urgentNewMessageCount = urgentNewMessageCount : Me.urgentOldMessageCount = urgentOldMessageCount
        End Sub
    End Class

    Public Class _DPortSIPCoreLibEvents_waitingFaxMessageEvent
        Public messageAccount As String
        Public newMessageCount As Integer
        Public oldMessageCount As Integer
        Public urgentNewMessageCount As Integer
        Public urgentOldMessageCount As Integer
        Public Sub New(ByVal messageAccount As String, ByVal newMessageCount As Integer, ByVal oldMessageCount As Integer, ByVal urgentNewMessageCount As Integer, ByVal urgentOldMessageCount As Integer)
            Me.messageAccount = messageAccount : Me.newMessageCount = newMessageCount : Me.oldMessageCount = oldMessageCount
            Me.urgentNewMessageCount = urgentNewMessageCount : Me.urgentOldMessageCount = urgentOldMessageCount
        End Sub
    End Class

End Namespace
