// The parts of the event interop that Interop.PortSIPCoreLibLib.cs names and does not hold:
// the source interface through which the engine calls a connected sink, the sink helper that
// forwards each call to its delegate, one delegate type per event, the event interface that the
// provider implements, and the provider's Finalize that Dispose calls.
using System;
using System.Runtime.InteropServices;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SolvoLioStubs")]

namespace PortSIPCoreLibLib
{
    /// <summary>
    /// Routes events raised by the engine's connection point to .NET handlers. Subscribing through
    /// the event interface reaches the provider's add_ method, which puts the handler into a sink
    /// helper of its own and advises it. The engine then calls that helper through IDispatch, the
    /// runtime picks the helper method by DispId, and the helper hands the arguments, in the order
    /// received, to the stored delegate. Each delegate type matches its source method parameter for
    /// parameter, because arguments pass by position. Finalize locks the provider, unadvises each
    /// listed helper by its cookie and releases the connection point.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_receivedOptionsEventHandler(string optionsMessage);
    /// <summary>
    /// The message comes before the session id here, unlike inviteTrying and most other session
    /// events, where the id leads; the helper passes arguments by position, so this order must stay
    /// the same as in the source method receivedInfo.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_receivedInfoEventHandler(string infoMessage, int sessionId);
    /// <summary>
    /// There are no parameters, so a handler learns only that the event fired; any detail has to be
    /// read elsewhere.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_registerSuccessEventHandler();
    /// <summary>
    /// The code comes first and the reason second, which is the same order as DispId 4; the helper
    /// passes both unchanged, so a null or empty reason reaches the handler as it is.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_registerFailureEventHandler(int code, string reason);
    public delegate void _DPortSIPCoreLibEvents_inviteTryingEventHandler(int sessionId);
    /// <summary>
    /// Both bools bind by position: hasVideo is third and hasEarlyMedia is fifth. A handler that
    /// reads them the other way round still compiles, because the types match.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_inviteRingingEventHandler(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, bool hasEarlyMedia);
    /// <summary>
    /// The same three codec and video values as inviteRinging, followed by the session id, a code
    /// and a reason; the six values bind by position, exactly as DispId 7 declares them.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_inviteAnsweredEventHandler(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, int code, string reason);
    /// <summary>
    /// The session id comes first here, before the code and reason, while registerFailure has no
    /// session and starts with the code.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_inviteFailureEventHandler(int sessionId, int code, string reason);
    public delegate void _DPortSIPCoreLibEvents_inviteClosedEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_inviteUpdatedEventHandler(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId);
    public delegate void _DPortSIPCoreLibEvents_inviteUasConnectedEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_inviteUacConnectedEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_inviteBeginForwardEventHandler(string forwardFrom, string forwardTo);
    public delegate void _DPortSIPCoreLibEvents_remoteHoldEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_remoteUnHoldEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_transferTryingEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_transferRingingEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler(int sessionId);
    public delegate void _DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler(int sessionId, int code, string reason);
    /// <summary>
    /// Two strings in a row, sender then body, so swapping them in a handler is not caught at
    /// compile time.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_recvPagerMessageEventHandler(string fromUri, string message);
    public delegate void _DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler(string toUri, int code, string reason);
    public delegate void _DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler(string toUri);
    public delegate void _DPortSIPCoreLibEvents_arrivedSignalingEventHandler(int sessionId, string signaling);
    /// <summary>
    /// Four counts follow the account string, and the helper passes them on without checks, so zero
    /// or negative values reach the handler unchanged. The fax delegate below has an identical
    /// signature but is a distinct type, so one cannot be assigned where the other is expected.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount);
    public delegate void _DPortSIPCoreLibEvents_waitingFaxMessageEventHandler(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount);
    /// <summary>
    /// The tone value comes before the session id, and both are int, so a handler that reads them
    /// in the wrong order compiles and quietly swaps them.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_receivedDtmfToneEventHandler(int tone, int sessionId);
    /// <summary>
    /// The first int is a subscription id, which is not a call session id, and it is followed by
    /// the sender and the subject.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler(int subscribeId, string fromUri, string subject);
    public delegate void _DPortSIPCoreLibEvents_presenceContactOnlineEventHandler(string fromUri, string stateText);
    public delegate void _DPortSIPCoreLibEvents_presenceContactOfflineEventHandler(string fromUri);
    public delegate void _DPortSIPCoreLibEvents_PASVTransferFailureEventHandler(int sessionId, int code, string reason);
    /// <summary>
    /// The payload is typed object; the helper forwards whatever the interop layer produced for the
    /// engine's argument, with no copy or conversion of its own.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_receivedVideoStreamEventHandler(int sessionId, object data);
    public delegate void _DPortSIPCoreLibEvents_inviteIncomingEventHandler(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, string caller, string callee);
    /// <summary>
    /// This delegate has the same shape as the video one but is a separate type, so the audio and
    /// video handlers cannot be mixed up.
    /// </summary>
    public delegate void _DPortSIPCoreLibEvents_receivedAudioStreamEventHandler(int sessionId, object data);

    /// <summary>
    /// The source interface: the engine calls one of these methods on every advised sink when the
    /// event happens. Its identifier is the one the provider passes to FindConnectionPoint.
    /// </summary>
    [Guid("45AC1B4E-982A-493B-A724-723EBA822E83")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DPortSIPCoreLibEvents
    {
        /// <summary>
        /// With an IDispatch source interface, the engine's calls are matched to methods by DispId
        /// rather than by name or place. Renaming or reordering these methods keeps routing intact,
        /// but changing a number or a parameter list sends calls to the wrong method or makes them
        /// fail.
        /// </summary>
        [DispId(1)] void receivedOptions(string optionsMessage);
        [DispId(2)] void receivedInfo(string infoMessage, int sessionId);
        /// <summary>
        /// DispId 3 takes no arguments, so its invoke carries none.
        /// </summary>
        [DispId(3)] void registerSuccess();
        [DispId(4)] void registerFailure(int code, string reason);
        [DispId(5)] void inviteTrying(int sessionId);
        [DispId(6)] void inviteRinging(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, bool hasEarlyMedia);
        [DispId(7)] void inviteAnswered(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, int code, string reason);
        [DispId(8)] void inviteFailure(int sessionId, int code, string reason);
        [DispId(9)] void inviteClosed(int sessionId);
        [DispId(10)] void inviteUpdated(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId);
        [DispId(11)] void inviteUasConnected(int sessionId);
        [DispId(12)] void inviteUacConnected(int sessionId);
        [DispId(13)] void inviteBeginForward(string forwardFrom, string forwardTo);
        [DispId(14)] void remoteHold(int sessionId);
        [DispId(15)] void remoteUnHold(int sessionId);
        [DispId(16)] void transferTrying(int sessionId);
        [DispId(17)] void transferRinging(int sessionId);
        [DispId(18)] void PASVTransferSuccess(int sessionId);
        [DispId(19)] void ACTVTransferSuccess(int sessionId);
        [DispId(20)] void ACTVTransferFailure(int sessionId, int code, string reason);
        [DispId(21)] void recvPagerMessage(string fromUri, string message);
        [DispId(22)] void sendPagerMessageFailure(string toUri, int code, string reason);
        [DispId(23)] void sendPagerMessageSuccess(string toUri);
        [DispId(24)] void arrivedSignaling(int sessionId, string signaling);
        [DispId(25)] void waitingVoiceMessage(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount);
        [DispId(26)] void waitingFaxMessage(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount);
        [DispId(27)] void receivedDtmfTone(int tone, int sessionId);
        [DispId(28)] void presenceRecvSubscribe(int subscribeId, string fromUri, string subject);
        [DispId(29)] void presenceContactOnline(string fromUri, string stateText);
        [DispId(30)] void presenceContactOffline(string fromUri);
        /// <summary>
        /// PASVTransferFailure has id 31, placed after the presence events and away from
        /// PASVTransferSuccess at 18; the numbers are not grouped by topic, so keep each one as it
        /// is.
        /// </summary>
        [DispId(31)] void PASVTransferFailure(int sessionId, int code, string reason);
        /// <summary>
        /// The data argument is typed object, so the runtime unpacks whatever variant the engine
        /// sends into a managed object; the exact type that arrives depends on the engine.
        /// </summary>
        [DispId(32)] void receivedVideoStream(int sessionId, object data);
        /// <summary>
        /// This has six parameters, the widest of all the events, with caller and callee last,
        /// after the session id.
        /// </summary>
        [DispId(33)] void inviteIncoming(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, string caller, string callee);
        /// <summary>
        /// The last id is 34, and the ids run from 1 to 34 with no gaps.
        /// </summary>
        [DispId(34)] void receivedAudioStream(int sessionId, object data);
    }

    /// <summary>
    /// The events of the control's engine as .NET events. The provider adds and removes handlers
    /// through its add_/remove_ methods.
    /// </summary>
    [ComEventInterface(typeof(_DPortSIPCoreLibEvents), typeof(_DPortSIPCoreLibEvents_EventProvider))]
    [ComVisible(false)]
    public interface _DPortSIPCoreLibEvents_Event
    {
        /// <summary>
        /// Each event here has the same name as its source method and uses the delegate type built
        /// for it. The provider implements all of them explicitly, so subscribing through this
        /// interface ends in the provider's add_ and remove_ methods.
        /// </summary>
        event _DPortSIPCoreLibEvents_receivedOptionsEventHandler receivedOptions;
        event _DPortSIPCoreLibEvents_receivedInfoEventHandler receivedInfo;
        /// <summary>
        /// A handler for this event is stored in a helper's registerSuccess field and runs when
        /// DispId 3 arrives.
        /// </summary>
        event _DPortSIPCoreLibEvents_registerSuccessEventHandler registerSuccess;
        event _DPortSIPCoreLibEvents_registerFailureEventHandler registerFailure;
        event _DPortSIPCoreLibEvents_inviteTryingEventHandler inviteTrying;
        event _DPortSIPCoreLibEvents_inviteRingingEventHandler inviteRinging;
        event _DPortSIPCoreLibEvents_inviteAnsweredEventHandler inviteAnswered;
        event _DPortSIPCoreLibEvents_inviteFailureEventHandler inviteFailure;
        event _DPortSIPCoreLibEvents_inviteClosedEventHandler inviteClosed;
        event _DPortSIPCoreLibEvents_inviteUpdatedEventHandler inviteUpdated;
        event _DPortSIPCoreLibEvents_inviteUasConnectedEventHandler inviteUasConnected;
        event _DPortSIPCoreLibEvents_inviteUacConnectedEventHandler inviteUacConnected;
        event _DPortSIPCoreLibEvents_inviteBeginForwardEventHandler inviteBeginForward;
        event _DPortSIPCoreLibEvents_remoteHoldEventHandler remoteHold;
        event _DPortSIPCoreLibEvents_remoteUnHoldEventHandler remoteUnHold;
        event _DPortSIPCoreLibEvents_transferTryingEventHandler transferTrying;
        event _DPortSIPCoreLibEvents_transferRingingEventHandler transferRinging;
        event _DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler PASVTransferSuccess;
        event _DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler ACTVTransferSuccess;
        event _DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler ACTVTransferFailure;
        event _DPortSIPCoreLibEvents_recvPagerMessageEventHandler recvPagerMessage;
        event _DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler sendPagerMessageFailure;
        event _DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler sendPagerMessageSuccess;
        event _DPortSIPCoreLibEvents_arrivedSignalingEventHandler arrivedSignaling;
        event _DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler waitingVoiceMessage;
        event _DPortSIPCoreLibEvents_waitingFaxMessageEventHandler waitingFaxMessage;
        event _DPortSIPCoreLibEvents_receivedDtmfToneEventHandler receivedDtmfTone;
        event _DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler presenceRecvSubscribe;
        event _DPortSIPCoreLibEvents_presenceContactOnlineEventHandler presenceContactOnline;
        event _DPortSIPCoreLibEvents_presenceContactOfflineEventHandler presenceContactOffline;
        event _DPortSIPCoreLibEvents_PASVTransferFailureEventHandler PASVTransferFailure;
        event _DPortSIPCoreLibEvents_receivedVideoStreamEventHandler receivedVideoStream;
        /// <summary>
        /// This event shares its name with DispId 33, and a handler receives all six arguments in
        /// the order the source method declares them.
        /// </summary>
        event _DPortSIPCoreLibEvents_inviteIncomingEventHandler inviteIncoming;
        /// <summary>
        /// This is the last of the 34 events, one for each source method.
        /// </summary>
        event _DPortSIPCoreLibEvents_receivedAudioStreamEventHandler receivedAudioStream;
    }

    /// <summary>
    /// One helper is advised per added handler. Only the delegate field of its own event is set;
    /// the methods of the other events find theirs null and do nothing.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _DPortSIPCoreLibEvents_SinkHelper : _DPortSIPCoreLibEvents
    {
        /// <summary>
        /// Holds the cookie that identifies this helper's advise at the connection point; Finalize
        /// passes it to Unadvise to detach this one helper. Until a value is assigned it is 0.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// The delegate fields are public so the provider, a different class, can store the handler
        /// in the field of its event. Each event has a field of its own, which matches the
        /// one-to-one pairing of methods and fields below.
        /// </summary>
        public _DPortSIPCoreLibEvents_receivedOptionsEventHandler m_receivedOptionsDelegate;
        public _DPortSIPCoreLibEvents_receivedInfoEventHandler m_receivedInfoDelegate;
        public _DPortSIPCoreLibEvents_registerSuccessEventHandler m_registerSuccessDelegate;
        public _DPortSIPCoreLibEvents_registerFailureEventHandler m_registerFailureDelegate;
        public _DPortSIPCoreLibEvents_inviteTryingEventHandler m_inviteTryingDelegate;
        public _DPortSIPCoreLibEvents_inviteRingingEventHandler m_inviteRingingDelegate;
        public _DPortSIPCoreLibEvents_inviteAnsweredEventHandler m_inviteAnsweredDelegate;
        public _DPortSIPCoreLibEvents_inviteFailureEventHandler m_inviteFailureDelegate;
        public _DPortSIPCoreLibEvents_inviteClosedEventHandler m_inviteClosedDelegate;
        public _DPortSIPCoreLibEvents_inviteUpdatedEventHandler m_inviteUpdatedDelegate;
        public _DPortSIPCoreLibEvents_inviteUasConnectedEventHandler m_inviteUasConnectedDelegate;
        public _DPortSIPCoreLibEvents_inviteUacConnectedEventHandler m_inviteUacConnectedDelegate;
        public _DPortSIPCoreLibEvents_inviteBeginForwardEventHandler m_inviteBeginForwardDelegate;
        public _DPortSIPCoreLibEvents_remoteHoldEventHandler m_remoteHoldDelegate;
        public _DPortSIPCoreLibEvents_remoteUnHoldEventHandler m_remoteUnHoldDelegate;
        public _DPortSIPCoreLibEvents_transferTryingEventHandler m_transferTryingDelegate;
        public _DPortSIPCoreLibEvents_transferRingingEventHandler m_transferRingingDelegate;
        public _DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler m_PASVTransferSuccessDelegate;
        public _DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler m_ACTVTransferSuccessDelegate;
        public _DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler m_ACTVTransferFailureDelegate;
        public _DPortSIPCoreLibEvents_recvPagerMessageEventHandler m_recvPagerMessageDelegate;
        public _DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler m_sendPagerMessageFailureDelegate;
        public _DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler m_sendPagerMessageSuccessDelegate;
        public _DPortSIPCoreLibEvents_arrivedSignalingEventHandler m_arrivedSignalingDelegate;
        public _DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler m_waitingVoiceMessageDelegate;
        public _DPortSIPCoreLibEvents_waitingFaxMessageEventHandler m_waitingFaxMessageDelegate;
        public _DPortSIPCoreLibEvents_receivedDtmfToneEventHandler m_receivedDtmfToneDelegate;
        public _DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler m_presenceRecvSubscribeDelegate;
        public _DPortSIPCoreLibEvents_presenceContactOnlineEventHandler m_presenceContactOnlineDelegate;
        public _DPortSIPCoreLibEvents_presenceContactOfflineEventHandler m_presenceContactOfflineDelegate;
        public _DPortSIPCoreLibEvents_PASVTransferFailureEventHandler m_PASVTransferFailureDelegate;
        public _DPortSIPCoreLibEvents_receivedVideoStreamEventHandler m_receivedVideoStreamDelegate;
        public _DPortSIPCoreLibEvents_inviteIncomingEventHandler m_inviteIncomingDelegate;
        public _DPortSIPCoreLibEvents_receivedAudioStreamEventHandler m_receivedAudioStreamDelegate;

        /// <summary>
        /// The constructor is internal, so helpers are created only inside this assembly or one
        /// granted its internals. Every field starts as null or 0, and the provider fills in what
        /// it needs.
        /// </summary>
        internal _DPortSIPCoreLibEvents_SinkHelper()
        {
        }

        public void receivedOptions(string optionsMessage)
        {
            // The delegate runs synchronously on the thread the engine's call arrives on. An
            // exception from a handler is not caught here; it leaves the method, and COM interop
            // turns it into a failure result for the engine.
            if (this.m_receivedOptionsDelegate != null)
                this.m_receivedOptionsDelegate(optionsMessage);
        }

        public void receivedInfo(string infoMessage, int sessionId)
        {
            if (this.m_receivedInfoDelegate != null)
                this.m_receivedInfoDelegate(infoMessage, sessionId);
        }

        public void registerSuccess()
        {
            // With no arguments to pass, the forwarding reduces to the null check and the call.
            if (this.m_registerSuccessDelegate != null)
                this.m_registerSuccessDelegate();
        }

        public void registerFailure(int code, string reason)
        {
            if (this.m_registerFailureDelegate != null)
                this.m_registerFailureDelegate(code, reason);
        }

        public void inviteTrying(int sessionId)
        {
            if (this.m_inviteTryingDelegate != null)
                this.m_inviteTryingDelegate(sessionId);
        }

        public void inviteRinging(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, bool hasEarlyMedia)
        {
            // The five arguments are forwarded in the order received, and no value is converted or
            // checked, so null codec names reach the handler as null.
            if (this.m_inviteRingingDelegate != null)
                this.m_inviteRingingDelegate(audioCodecName, videoCodecName, hasVideo, sessionId, hasEarlyMedia);
        }

        public void inviteAnswered(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, int code, string reason)
        {
            // Code and reason pass through as received, so this method does not read or compare
            // them.
            if (this.m_inviteAnsweredDelegate != null)
                this.m_inviteAnsweredDelegate(audioCodecName, videoCodecName, hasVideo, sessionId, code, reason);
        }

        public void inviteFailure(int sessionId, int code, string reason)
        {
            if (this.m_inviteFailureDelegate != null)
                this.m_inviteFailureDelegate(sessionId, code, reason);
        }

        public void inviteClosed(int sessionId)
        {
            if (this.m_inviteClosedDelegate != null)
                this.m_inviteClosedDelegate(sessionId);
        }

        public void inviteUpdated(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId)
        {
            if (this.m_inviteUpdatedDelegate != null)
                this.m_inviteUpdatedDelegate(audioCodecName, videoCodecName, hasVideo, sessionId);
        }

        public void inviteUasConnected(int sessionId)
        {
            if (this.m_inviteUasConnectedDelegate != null)
                this.m_inviteUasConnectedDelegate(sessionId);
        }

        public void inviteUacConnected(int sessionId)
        {
            if (this.m_inviteUacConnectedDelegate != null)
                this.m_inviteUacConnectedDelegate(sessionId);
        }

        public void inviteBeginForward(string forwardFrom, string forwardTo)
        {
            if (this.m_inviteBeginForwardDelegate != null)
                this.m_inviteBeginForwardDelegate(forwardFrom, forwardTo);
        }

        public void remoteHold(int sessionId)
        {
            if (this.m_remoteHoldDelegate != null)
                this.m_remoteHoldDelegate(sessionId);
        }

        public void remoteUnHold(int sessionId)
        {
            if (this.m_remoteUnHoldDelegate != null)
                this.m_remoteUnHoldDelegate(sessionId);
        }

        public void transferTrying(int sessionId)
        {
            if (this.m_transferTryingDelegate != null)
                this.m_transferTryingDelegate(sessionId);
        }

        public void transferRinging(int sessionId)
        {
            if (this.m_transferRingingDelegate != null)
                this.m_transferRingingDelegate(sessionId);
        }

        public void PASVTransferSuccess(int sessionId)
        {
            if (this.m_PASVTransferSuccessDelegate != null)
                this.m_PASVTransferSuccessDelegate(sessionId);
        }

        public void ACTVTransferSuccess(int sessionId)
        {
            if (this.m_ACTVTransferSuccessDelegate != null)
                this.m_ACTVTransferSuccessDelegate(sessionId);
        }

        public void ACTVTransferFailure(int sessionId, int code, string reason)
        {
            // The failure details pass on unchanged, and the helper does not treat a failure any
            // differently from a success.
            if (this.m_ACTVTransferFailureDelegate != null)
                this.m_ACTVTransferFailureDelegate(sessionId, code, reason);
        }

        public void recvPagerMessage(string fromUri, string message)
        {
            if (this.m_recvPagerMessageDelegate != null)
                this.m_recvPagerMessageDelegate(fromUri, message);
        }

        public void sendPagerMessageFailure(string toUri, int code, string reason)
        {
            if (this.m_sendPagerMessageFailureDelegate != null)
                this.m_sendPagerMessageFailureDelegate(toUri, code, reason);
        }

        public void sendPagerMessageSuccess(string toUri)
        {
            if (this.m_sendPagerMessageSuccessDelegate != null)
                this.m_sendPagerMessageSuccessDelegate(toUri);
        }

        public void arrivedSignaling(int sessionId, string signaling)
        {
            if (this.m_arrivedSignalingDelegate != null)
                this.m_arrivedSignalingDelegate(sessionId, signaling);
        }

        public void waitingVoiceMessage(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount)
        {
            // The counts are passed through without validation, so the handler has to deal with
            // any values the engine supplies.
            if (this.m_waitingVoiceMessageDelegate != null)
                this.m_waitingVoiceMessageDelegate(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount);
        }

        public void waitingFaxMessage(string messageAccount, int newMessageCount, int oldMessageCount, int urgentNewMessageCount, int urgentOldMessageCount)
        {
            if (this.m_waitingFaxMessageDelegate != null)
                this.m_waitingFaxMessageDelegate(messageAccount, newMessageCount, oldMessageCount, urgentNewMessageCount, urgentOldMessageCount);
        }

        public void receivedDtmfTone(int tone, int sessionId)
        {
            // The tone is forwarded as an int exactly as received, with no mapping to a character;
            // the session id follows it.
            if (this.m_receivedDtmfToneDelegate != null)
                this.m_receivedDtmfToneDelegate(tone, sessionId);
        }

        public void presenceRecvSubscribe(int subscribeId, string fromUri, string subject)
        {
            if (this.m_presenceRecvSubscribeDelegate != null)
                this.m_presenceRecvSubscribeDelegate(subscribeId, fromUri, subject);
        }

        public void presenceContactOnline(string fromUri, string stateText)
        {
            if (this.m_presenceContactOnlineDelegate != null)
                this.m_presenceContactOnlineDelegate(fromUri, stateText);
        }

        public void presenceContactOffline(string fromUri)
        {
            if (this.m_presenceContactOfflineDelegate != null)
                this.m_presenceContactOfflineDelegate(fromUri);
        }

        public void PASVTransferFailure(int sessionId, int code, string reason)
        {
            if (this.m_PASVTransferFailureDelegate != null)
                this.m_PASVTransferFailureDelegate(sessionId, code, reason);
        }

        public void receivedVideoStream(int sessionId, object data)
        {
            // The object reference is handed over as it is, and this method does not copy or
            // release it.
            if (this.m_receivedVideoStreamDelegate != null)
                this.m_receivedVideoStreamDelegate(sessionId, data);
        }

        public void inviteIncoming(string audioCodecName, string videoCodecName, bool hasVideo, int sessionId, string caller, string callee)
        {
            if (this.m_inviteIncomingDelegate != null)
                this.m_inviteIncomingDelegate(audioCodecName, videoCodecName, hasVideo, sessionId, caller, callee);
        }

        public void receivedAudioStream(int sessionId, object data)
        {
            // The audio payload is forwarded in the same way as the video payload above.
            if (this.m_receivedAudioStreamDelegate != null)
                this.m_receivedAudioStreamDelegate(sessionId, data);
        }
    }

    internal sealed partial class _DPortSIPCoreLibEvents_EventProvider
    {
        // In C# a public add_X/remove_X method pair does not itself implement an interface event,
        // so each event of _DPortSIPCoreLibEvents_Event is implemented here by forwarding to them.
        event _DPortSIPCoreLibEvents_receivedOptionsEventHandler _DPortSIPCoreLibEvents_Event.receivedOptions
        {
            // An explicit implementation is reachable only through a reference typed as the event
            // interface; each accessor adds no logic and calls the provider's add_ or remove_
            // method with the same delegate.
            add { this.add_receivedOptions(value); }
            remove { this.remove_receivedOptions(value); }
        }

        event _DPortSIPCoreLibEvents_receivedInfoEventHandler _DPortSIPCoreLibEvents_Event.receivedInfo
        {
            // The delegate is passed on unchanged, so unsubscribing with a handler that was never
            // added reaches remove_receivedInfo like any other.
            add { this.add_receivedInfo(value); }
            remove { this.remove_receivedInfo(value); }
        }

        event _DPortSIPCoreLibEvents_registerSuccessEventHandler _DPortSIPCoreLibEvents_Event.registerSuccess
        {
            add { this.add_registerSuccess(value); }
            remove { this.remove_registerSuccess(value); }
        }

        event _DPortSIPCoreLibEvents_registerFailureEventHandler _DPortSIPCoreLibEvents_Event.registerFailure
        {
            add { this.add_registerFailure(value); }
            remove { this.remove_registerFailure(value); }
        }

        event _DPortSIPCoreLibEvents_inviteTryingEventHandler _DPortSIPCoreLibEvents_Event.inviteTrying
        {
            add { this.add_inviteTrying(value); }
            remove { this.remove_inviteTrying(value); }
        }

        event _DPortSIPCoreLibEvents_inviteRingingEventHandler _DPortSIPCoreLibEvents_Event.inviteRinging
        {
            add { this.add_inviteRinging(value); }
            remove { this.remove_inviteRinging(value); }
        }

        event _DPortSIPCoreLibEvents_inviteAnsweredEventHandler _DPortSIPCoreLibEvents_Event.inviteAnswered
        {
            add { this.add_inviteAnswered(value); }
            remove { this.remove_inviteAnswered(value); }
        }

        event _DPortSIPCoreLibEvents_inviteFailureEventHandler _DPortSIPCoreLibEvents_Event.inviteFailure
        {
            add { this.add_inviteFailure(value); }
            remove { this.remove_inviteFailure(value); }
        }

        event _DPortSIPCoreLibEvents_inviteClosedEventHandler _DPortSIPCoreLibEvents_Event.inviteClosed
        {
            add { this.add_inviteClosed(value); }
            remove { this.remove_inviteClosed(value); }
        }

        event _DPortSIPCoreLibEvents_inviteUpdatedEventHandler _DPortSIPCoreLibEvents_Event.inviteUpdated
        {
            add { this.add_inviteUpdated(value); }
            remove { this.remove_inviteUpdated(value); }
        }

        event _DPortSIPCoreLibEvents_inviteUasConnectedEventHandler _DPortSIPCoreLibEvents_Event.inviteUasConnected
        {
            add { this.add_inviteUasConnected(value); }
            remove { this.remove_inviteUasConnected(value); }
        }

        event _DPortSIPCoreLibEvents_inviteUacConnectedEventHandler _DPortSIPCoreLibEvents_Event.inviteUacConnected
        {
            add { this.add_inviteUacConnected(value); }
            remove { this.remove_inviteUacConnected(value); }
        }

        event _DPortSIPCoreLibEvents_inviteBeginForwardEventHandler _DPortSIPCoreLibEvents_Event.inviteBeginForward
        {
            add { this.add_inviteBeginForward(value); }
            remove { this.remove_inviteBeginForward(value); }
        }

        event _DPortSIPCoreLibEvents_remoteHoldEventHandler _DPortSIPCoreLibEvents_Event.remoteHold
        {
            add { this.add_remoteHold(value); }
            remove { this.remove_remoteHold(value); }
        }

        event _DPortSIPCoreLibEvents_remoteUnHoldEventHandler _DPortSIPCoreLibEvents_Event.remoteUnHold
        {
            add { this.add_remoteUnHold(value); }
            remove { this.remove_remoteUnHold(value); }
        }

        event _DPortSIPCoreLibEvents_transferTryingEventHandler _DPortSIPCoreLibEvents_Event.transferTrying
        {
            add { this.add_transferTrying(value); }
            remove { this.remove_transferTrying(value); }
        }

        event _DPortSIPCoreLibEvents_transferRingingEventHandler _DPortSIPCoreLibEvents_Event.transferRinging
        {
            add { this.add_transferRinging(value); }
            remove { this.remove_transferRinging(value); }
        }

        event _DPortSIPCoreLibEvents_PASVTransferSuccessEventHandler _DPortSIPCoreLibEvents_Event.PASVTransferSuccess
        {
            add { this.add_PASVTransferSuccess(value); }
            remove { this.remove_PASVTransferSuccess(value); }
        }

        event _DPortSIPCoreLibEvents_ACTVTransferSuccessEventHandler _DPortSIPCoreLibEvents_Event.ACTVTransferSuccess
        {
            add { this.add_ACTVTransferSuccess(value); }
            remove { this.remove_ACTVTransferSuccess(value); }
        }

        event _DPortSIPCoreLibEvents_ACTVTransferFailureEventHandler _DPortSIPCoreLibEvents_Event.ACTVTransferFailure
        {
            add { this.add_ACTVTransferFailure(value); }
            remove { this.remove_ACTVTransferFailure(value); }
        }

        event _DPortSIPCoreLibEvents_recvPagerMessageEventHandler _DPortSIPCoreLibEvents_Event.recvPagerMessage
        {
            add { this.add_recvPagerMessage(value); }
            remove { this.remove_recvPagerMessage(value); }
        }

        event _DPortSIPCoreLibEvents_sendPagerMessageFailureEventHandler _DPortSIPCoreLibEvents_Event.sendPagerMessageFailure
        {
            add { this.add_sendPagerMessageFailure(value); }
            remove { this.remove_sendPagerMessageFailure(value); }
        }

        event _DPortSIPCoreLibEvents_sendPagerMessageSuccessEventHandler _DPortSIPCoreLibEvents_Event.sendPagerMessageSuccess
        {
            add { this.add_sendPagerMessageSuccess(value); }
            remove { this.remove_sendPagerMessageSuccess(value); }
        }

        event _DPortSIPCoreLibEvents_arrivedSignalingEventHandler _DPortSIPCoreLibEvents_Event.arrivedSignaling
        {
            add { this.add_arrivedSignaling(value); }
            remove { this.remove_arrivedSignaling(value); }
        }

        event _DPortSIPCoreLibEvents_waitingVoiceMessageEventHandler _DPortSIPCoreLibEvents_Event.waitingVoiceMessage
        {
            add { this.add_waitingVoiceMessage(value); }
            remove { this.remove_waitingVoiceMessage(value); }
        }

        event _DPortSIPCoreLibEvents_waitingFaxMessageEventHandler _DPortSIPCoreLibEvents_Event.waitingFaxMessage
        {
            add { this.add_waitingFaxMessage(value); }
            remove { this.remove_waitingFaxMessage(value); }
        }

        event _DPortSIPCoreLibEvents_receivedDtmfToneEventHandler _DPortSIPCoreLibEvents_Event.receivedDtmfTone
        {
            add { this.add_receivedDtmfTone(value); }
            remove { this.remove_receivedDtmfTone(value); }
        }

        event _DPortSIPCoreLibEvents_presenceRecvSubscribeEventHandler _DPortSIPCoreLibEvents_Event.presenceRecvSubscribe
        {
            add { this.add_presenceRecvSubscribe(value); }
            remove { this.remove_presenceRecvSubscribe(value); }
        }

        event _DPortSIPCoreLibEvents_presenceContactOnlineEventHandler _DPortSIPCoreLibEvents_Event.presenceContactOnline
        {
            add { this.add_presenceContactOnline(value); }
            remove { this.remove_presenceContactOnline(value); }
        }

        event _DPortSIPCoreLibEvents_presenceContactOfflineEventHandler _DPortSIPCoreLibEvents_Event.presenceContactOffline
        {
            add { this.add_presenceContactOffline(value); }
            remove { this.remove_presenceContactOffline(value); }
        }

        event _DPortSIPCoreLibEvents_PASVTransferFailureEventHandler _DPortSIPCoreLibEvents_Event.PASVTransferFailure
        {
            add { this.add_PASVTransferFailure(value); }
            remove { this.remove_PASVTransferFailure(value); }
        }

        event _DPortSIPCoreLibEvents_receivedVideoStreamEventHandler _DPortSIPCoreLibEvents_Event.receivedVideoStream
        {
            add { this.add_receivedVideoStream(value); }
            remove { this.remove_receivedVideoStream(value); }
        }

        event _DPortSIPCoreLibEvents_inviteIncomingEventHandler _DPortSIPCoreLibEvents_Event.inviteIncoming
        {
            add { this.add_inviteIncoming(value); }
            remove { this.remove_inviteIncoming(value); }
        }

        event _DPortSIPCoreLibEvents_receivedAudioStreamEventHandler _DPortSIPCoreLibEvents_Event.receivedAudioStream
        {
            // The last of the 34 accessor pairs, each built the same way; any new source event
            // needs a delegate, an interface event, a helper field and method, and a pair like
            // this one.
            add { this.add_receivedAudioStream(value); }
            remove { this.remove_receivedAudioStream(value); }
        }

        /// <summary>
        /// Unadvises every helper still in the list and releases the connection point, as the
        /// remove_ methods do for the last one. Called by Dispose; errors are swallowed, so that
        /// disposing never throws.
        /// </summary>
#pragma warning disable 0465
        public void Finalize()
#pragma warning restore 0465
        {
            // The provider locks on itself, so other code that locks on this object waits while
            // the helpers are unadvised. Enter is outside the try, so Exit runs only if the lock
            // was actually taken. Finalize is an ordinary public method, not a C# destructor, so
            // the garbage collector does not call it; it runs only when called explicitly.
            System.Threading.Monitor.Enter(this);
            try
            {
                // Any exception from the unadvise loop or the release is caught and discarded, so
                // Dispose completes and the finally still releases the lock.
                try
                {
                    // A null connection point leaves nothing to unadvise or release. The return
                    // still passes through the outer finally, so the lock is released.
                    if (this.m_ConnectionPoint == null)
                        return;
                    // The count is read once, before the loop; the loop does not add or remove
                    // entries. Zero helpers skip the loop and go straight to the release.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; ++index)
                    {
                        // Each entry is cast back to the helper type to reach its cookie; for
                        // three helpers this runs at indexes 0, 1 and 2.
                        _DPortSIPCoreLibEvents_SinkHelper aEventSinkHelper = (_DPortSIPCoreLibEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                        // Unadvise with this helper's cookie stops the engine from calling that
                        // helper. If it throws, the loop stops there, later helpers stay advised,
                        // the release below is skipped, and the catch discards the error.
                        this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    }
                    // Runs only after every listed helper has been unadvised. It releases the
                    // runtime wrapper's reference to the connection point, and the field still
                    // holds the wrapper afterwards.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
                catch (Exception)
                {
                }
            }
            finally
            {
                // Exit pairs with the Enter above on every path, including the early return and a
                // caught exception.
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
