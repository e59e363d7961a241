' Stand-in for Windows TAPI 3 (the TAPI3Lib COM interop), used by clsTAPI, MainForm (TAPI events),
' PropertiesForm (H323 page). Plain stand-in for the telephony service: one address with one audio render
' and one audio capture terminal. Calls created on it change state (Connect: in progress, then connected a
' second later; Answer: connected; Disconnect: disconnected) and the TAPI object raises the matching
' TE_CALLSTATE and TE_CALLMEDIA events on a worker thread, as TAPI 3 does. No media is carried. A far end's
' call comes in (offering) through TAPIClass.CallIn; no network reaches it here, so only a test calls in.
Imports System.Threading.Tasks

Namespace TAPI3Lib

    Public Enum TAPI_EVENT
        TE_CALLNOTIFICATION = &H4
        TE_CALLSTATE = &H8
        TE_CALLMEDIA = &H10
        TE_CALLINFOCHANGE = &H40
    End Enum

    Public Enum TERMINAL_DIRECTION
        TD_CAPTURE = 0
        TD_RENDER = 1
    End Enum

    Public Enum CALL_STATE
        CS_INPROGRESS = 1
        CS_CONNECTED = 2
        CS_DISCONNECTED = 3
        CS_OFFERING = 4
    End Enum

    Public Enum CALL_MEDIA_EVENT
        CME_STREAM_ACTIVE = 4
        CME_STREAM_INACTIVE = 5
    End Enum

    Public Enum CALLINFO_STRING
        CIS_CALLERIDNAME = 0
        CIS_CALLERIDNUMBER = 1
        CIS_CALLEDIDNAME = 2
        CIS_CONNECTEDIDNAME = 4
        CIS_CONNECTEDIDNUMBER = 5
        CIS_CALLEDPARTYFRIENDLYNAME = 10
        CIS_COMMENT = 11
        CIS_DISPLAYABLEADDRESS = 12
        CIS_CALLINGPARTYID = 13
    End Enum

    Public Enum CALLINFO_LONG
        CIL_BEARERMODE = 1
        CIL_CALLERIDADDRESSTYPE = 2
        CIL_CALLEDIDADDRESSTYPE = 3
        CIL_ORIGIN = 7
        CIL_CALLPARAMSFLAGS = 10
        CIL_CALLID = 15
        CIL_RELATEDCALLID = 16
    End Enum

    Public Enum CALLINFO_BUFFER
        CIB_USERUSERINFO = 0
        CIB_DEVSPECIFICBUFFER = 1
        CIB_HIGHLEVELCOMPATIBILITYBUFFER = 4
    End Enum

    Public Enum DISCONNECT_CODE
        DC_NORMAL = 0
    End Enum

    Public Enum ADDRESS_CAPABILITY
        AC_ADDRESSTYPES = 0
    End Enum

    Public Interface ITCollection
        ReadOnly Property Count As Integer
        ''' <summary>1-based, as in TAPI 3.</summary>
        Default ReadOnly Property Item(ByVal Index As Integer) As Object
    End Interface

    Public Interface ITTAPI
        Sub Initialize()
        Sub Shutdown()
        ReadOnly Property Addresses As ITCollection
        Property EventFilter As Integer
        Function RegisterCallNotifications(ByVal pAddress As ITAddress, ByVal fMonitor As Boolean, ByVal fOwner As Boolean, ByVal lMediaTypes As Integer, ByVal lCallbackInstance As Integer) As Integer
        Sub UnregisterNotifications(ByVal lRegister As Integer)
    End Interface

    ''' <summary>The TAPI object with its event interface (what New TAPIClass gives).</summary>
    Public Interface TAPI
        Inherits ITTAPI
        Event [Event](ByVal TapiEvent As TAPI_EVENT, ByVal pEvent As Object)
    End Interface

    Public Interface ITAddress
        ReadOnly Property ServiceProviderName As String
        Function CreateCall(ByVal pDestAddress As String, ByVal lAddressType As Integer, ByVal lMediaTypes As Integer) As ITBasicCallControl
    End Interface

    Public Interface ITMediaSupport
        ReadOnly Property MediaTypes As Integer
    End Interface

    Public Interface ITAddressCapabilities
        ReadOnly Property AddressCapability(ByVal AddressCap As ADDRESS_CAPABILITY) As Integer
    End Interface

    Public Interface ITTerminalSupport
        ReadOnly Property StaticTerminals As ITCollection
        Function CreateTerminal(ByVal pTerminalClass As String, ByVal lMediaType As Integer, ByVal Direction As TERMINAL_DIRECTION) As ITTerminal
        Function GetDefaultStaticTerminal(ByVal lMediaType As Integer, ByVal Direction As TERMINAL_DIRECTION) As ITTerminal
    End Interface

    Public Interface ITTerminal
        ReadOnly Property Name As String
        ReadOnly Property TerminalClass As String
        ReadOnly Property MediaType As Integer
        ReadOnly Property Direction As TERMINAL_DIRECTION
    End Interface

    Public Interface ITBasicAudioTerminal
        Property Volume As Integer
    End Interface

    Public Interface ITBasicCallControl
        Sub Connect(ByVal fSync As Boolean)
        Sub Answer()
        Sub Disconnect(ByVal code As DISCONNECT_CODE)
    End Interface

    Public Interface ITCallInfo
        ReadOnly Property Address As ITAddress
        Property CallInfoString(ByVal which As CALLINFO_STRING) As String
        ReadOnly Property CallInfoLong(ByVal which As CALLINFO_LONG) As Integer
        ReadOnly Property CallInfoBuffer(ByVal which As CALLINFO_BUFFER) As Object
    End Interface

    Public Interface ITStreamControl
        ReadOnly Property Streams As ITCollection
    End Interface

    Public Interface ITStream
        ReadOnly Property MediaType As Integer
        ReadOnly Property Direction As TERMINAL_DIRECTION
        ReadOnly Property Terminals As ITCollection
        Sub SelectTerminal(ByVal pTerminal As ITTerminal)
        Sub UnselectTerminal(ByVal pTerminal As ITTerminal)
        Sub StartStream()
        Sub StopStream()
    End Interface

    Public Interface ITCallStateEvent
        ReadOnly Property [Call] As ITCallInfo
        ReadOnly Property State As CALL_STATE
    End Interface

    Public Interface ITCallMediaEvent
        ReadOnly Property [Event] As CALL_MEDIA_EVENT
        ReadOnly Property Stream As ITStream
    End Interface

    Public Interface ITCallNotificationEvent
    End Interface

    Public Class TAPIClass
        Implements TAPI

        Public Event [Event](ByVal TapiEvent As TAPI_EVENT, ByVal pEvent As Object) Implements TAPI.Event
        Private ReadOnly mAddresses As New TapiList
        Private Pending As Task = Task.FromResult(0)
        Private LastToken As Integer
        Private Shared Initialized As TAPIClass

        Public Property EventFilter As Integer Implements ITTAPI.EventFilter

        Public Sub Initialize() Implements ITTAPI.Initialize
            mAddresses.Items.Clear()
            mAddresses.Items.Add(New TapiAddress(Me))
            Initialized = Me
        End Sub

        ''' <summary>A call from caller comes in on the address of the TAPI object initialized last: it is offered.</summary>
        Public Shared Sub CallIn(ByVal caller As String)
            ' Only a TE_CALLSTATE offering event follows. TAPI 3 first announces an incoming call
            ' with TE_CALLNOTIFICATION, and this stub never raises that event.
            Dim c As New TapiCall(Initialized.mAddresses.Items(0), "")
            c.CallInfoString(CALLINFO_STRING.CIS_CALLERIDNAME) = caller
            c.CallInfoString(CALLINFO_STRING.CIS_CALLERIDNUMBER) = caller
            c.SetState(CALL_STATE.CS_OFFERING)
        End Sub

        Public Sub Shutdown() Implements ITTAPI.Shutdown
            mAddresses.Items.Clear()
            EventFilter = 0
        End Sub

        Public ReadOnly Property Addresses As ITCollection Implements ITTAPI.Addresses
            Get
                Return mAddresses
            End Get
        End Property

        Public Function RegisterCallNotifications(ByVal pAddress As ITAddress, ByVal fMonitor As Boolean, ByVal fOwner As Boolean, ByVal lMediaTypes As Integer, ByVal lCallbackInstance As Integer) As Integer Implements ITTAPI.RegisterCallNotifications
            ' All arguments are ignored and nothing is registered: the token is just a counter (1
            ' for the first call, 2 for the next). Events reach the handler whether or not
            ' anything was registered, unlike TAPI 3, which delivers incoming-call notifications
            ' only for addresses registered here.
            LastToken += 1
            Return LastToken
        End Function

        ''' <summary>
        ''' Empty body: since registering changes nothing in this stub, unregistering changes
        ''' nothing either.
        ''' </summary>
        Public Sub UnregisterNotifications(ByVal lRegister As Integer) Implements ITTAPI.UnregisterNotifications
        End Sub

        ''' <summary>Raises an event that passes EventFilter, in order, on a worker thread.</summary>
        Friend Sub Fire(ByVal ev As TAPI_EVENT, ByVal pEvent As Object)
            If (EventFilter And ev) = 0 Then Exit Sub
            SyncLock mAddresses
                Pending = Pending.ContinueWith(Sub(t) RaiseEvent [Event](ev, pEvent))
            End SyncLock
        End Sub
    End Class

    Friend Class TapiList
        Implements ITCollection

        Friend ReadOnly Items As New List(Of Object)

        Public ReadOnly Property Count As Integer Implements ITCollection.Count
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object Implements ITCollection.Item
            Get
                Return Items(Index - 1)
            End Get
        End Property
    End Class

    Friend Class TapiAddress
        Implements ITAddress, ITMediaSupport, ITAddressCapabilities, ITTerminalSupport

        Friend ReadOnly Tapi As TAPIClass
        Private ReadOnly mTerminals As New TapiList

        Friend Sub New(ByVal owner As TAPIClass)
            Tapi = owner
            mTerminals.Items.Add(New AudioTerminal("Audio Output", TERMINAL_DIRECTION.TD_RENDER))
            mTerminals.Items.Add(New AudioTerminal("Audio Input", TERMINAL_DIRECTION.TD_CAPTURE))
        End Sub

        Public ReadOnly Property ServiceProviderName As String Implements ITAddress.ServiceProviderName
            Get
                Return "stub.tsp"
            End Get
        End Property

        ''' <summary>Audio (8) only.</summary>
        Public ReadOnly Property MediaTypes As Integer Implements ITMediaSupport.MediaTypes
            Get
                Return 8
            End Get
        End Property

        ''' <summary>Address types: phone number (1), domain name (8), IP address (16).</summary>
        Public ReadOnly Property AddressCapability(ByVal AddressCap As ADDRESS_CAPABILITY) As Integer Implements ITAddressCapabilities.AddressCapability
            Get
                ' The argument is ignored, so every capability asked for reads 25 (1 Or 8 Or 16),
                ' whereas TAPI 3 answers according to the capability requested.
                Return 1 Or 8 Or 16
            End Get
        End Property

        Public Function CreateCall(ByVal pDestAddress As String, ByVal lAddressType As Integer, ByVal lMediaTypes As Integer) As ITBasicCallControl Implements ITAddress.CreateCall
            Return New TapiCall(Me, pDestAddress)
        End Function

        Public ReadOnly Property StaticTerminals As ITCollection Implements ITTerminalSupport.StaticTerminals
            Get
                Return mTerminals
            End Get
        End Property

        Public Function CreateTerminal(ByVal pTerminalClass As String, ByVal lMediaType As Integer, ByVal Direction As TERMINAL_DIRECTION) As ITTerminal Implements ITTerminalSupport.CreateTerminal
            ' Any terminal class and any media type give a video window terminal, whereas TAPI 3
            ' creates a terminal of the class requested.
            Return New VideoWindowTerminal(pTerminalClass, Direction)
        End Function

        Public Function GetDefaultStaticTerminal(ByVal lMediaType As Integer, ByVal Direction As TERMINAL_DIRECTION) As ITTerminal Implements ITTerminalSupport.GetDefaultStaticTerminal
            For Each t As ITTerminal In mTerminals.Items
                If t.MediaType = lMediaType And t.Direction = Direction Then Return t
            Next
            Return Nothing
        End Function
    End Class

    Friend Class Terminal
        Implements ITTerminal

        Friend Sub New(ByVal theName As String, ByVal theClass As String, ByVal theMediaType As Integer, ByVal theDirection As TERMINAL_DIRECTION)
            Name = theName : TerminalClass = theClass : MediaType = theMediaType : Direction = theDirection
        End Sub

        Public ReadOnly Property Name As String Implements ITTerminal.Name
        Public ReadOnly Property TerminalClass As String Implements ITTerminal.TerminalClass
        Public ReadOnly Property MediaType As Integer Implements ITTerminal.MediaType
        Public ReadOnly Property Direction As TERMINAL_DIRECTION Implements ITTerminal.Direction
    End Class

    Friend Class AudioTerminal
        Inherits Terminal
        Implements ITBasicAudioTerminal

        Friend Sub New(ByVal theName As String, ByVal theDirection As TERMINAL_DIRECTION)
            MyBase.New(theName, "", 8, theDirection)
        End Sub

        Public Property Volume As Integer = 32768 Implements ITBasicAudioTerminal.Volume
    End Class

    ''' <summary>Video window terminal: a window that is never drawn; its settings are kept.</summary>
    Friend Class VideoWindowTerminal
        Inherits Terminal
        Implements QuartzTypeLib.IVideoWindow

        Friend Sub New(ByVal theClass As String, ByVal theDirection As TERMINAL_DIRECTION)
            MyBase.New("Video Window", theClass, 32768, theDirection)
        End Sub

        Public Property WindowStyle As Integer Implements QuartzTypeLib.IVideoWindow.WindowStyle
        Public Property Top As Integer Implements QuartzTypeLib.IVideoWindow.Top
        Public Property Left As Integer Implements QuartzTypeLib.IVideoWindow.Left
        Public Property Owner As Integer Implements QuartzTypeLib.IVideoWindow.Owner
        Public Property Visible As Integer Implements QuartzTypeLib.IVideoWindow.Visible

        Public Sub SetWindowForeground(ByVal Focus As Integer) Implements QuartzTypeLib.IVideoWindow.SetWindowForeground
        End Sub
    End Class

    Friend Class TapiCall
        Implements ITBasicCallControl, ITCallInfo, ITStreamControl

        Private Shared LastCallId As Integer
        Private ReadOnly mAddress As TapiAddress
        Private ReadOnly mStrings As New Dictionary(Of CALLINFO_STRING, String)
        Private ReadOnly mStreams As New TapiList
        Private ReadOnly CallId As Integer
        Private State As CALL_STATE

        Friend Sub New(ByVal address As TapiAddress, ByVal destination As String)
            mAddress = address
            CallId = Threading.Interlocked.Increment(LastCallId)
            mStrings(CALLINFO_STRING.CIS_CALLEDIDNAME) = destination
            mStrings(CALLINFO_STRING.CIS_DISPLAYABLEADDRESS) = destination
            mStreams.Items.Add(New TapiStream(Me, TERMINAL_DIRECTION.TD_RENDER))
            mStreams.Items.Add(New TapiStream(Me, TERMINAL_DIRECTION.TD_CAPTURE))
        End Sub

        Friend ReadOnly Property Tapi As TAPIClass
            Get
                Return mAddress.Tapi
            End Get
        End Property

        Friend Sub SetState(ByVal newState As CALL_STATE)
            State = newState
            Tapi.Fire(TAPI_EVENT.TE_CALLSTATE, New CallStateEvent(Me, newState))
        End Sub

        ''' <summary>The caller is this address under the calling party id that was set; the far end rings
        ''' for about a second, then answers unless the call was disconnected.</summary>
        Public Sub Connect(ByVal fSync As Boolean) Implements ITBasicCallControl.Connect
            mStrings(CALLINFO_STRING.CIS_CALLERIDNAME) = CallInfoString(CALLINFO_STRING.CIS_CALLINGPARTYID)
            SetState(CALL_STATE.CS_INPROGRESS)
            ' fSync is ignored: Connect returns at once and the connected state arrives later from
            ' a timer, whereas TAPI 3 with fSync True blocks until the call connects or fails.
            Task.Delay(1000).ContinueWith(Sub(t) If State = CALL_STATE.CS_INPROGRESS Then SetState(CALL_STATE.CS_CONNECTED))
        End Sub

        Public Sub Answer() Implements ITBasicCallControl.Answer
            SetState(CALL_STATE.CS_CONNECTED)
        End Sub

        Public Sub Disconnect(ByVal code As DISCONNECT_CODE) Implements ITBasicCallControl.Disconnect
            SetState(CALL_STATE.CS_DISCONNECTED)
        End Sub

        Public ReadOnly Property Address As ITAddress Implements ITCallInfo.Address
            Get
                Return mAddress
            End Get
        End Property

        Public Property CallInfoString(ByVal which As CALLINFO_STRING) As String Implements ITCallInfo.CallInfoString
            Get
                Dim s As String = ""
                mStrings.TryGetValue(which, s)
                Return s
            End Get
            Set(ByVal value As String)
                mStrings(which) = value
            End Set
        End Property

        ''' <summary>Call id, origin outbound (1); everything else 0.</summary>
        Public ReadOnly Property CallInfoLong(ByVal which As CALLINFO_LONG) As Integer Implements ITCallInfo.CallInfoLong
            Get
                Select Case which
                    Case CALLINFO_LONG.CIL_CALLID : Return CallId
                    ' Origin reads 1 also for calls offered through CallIn, unlike TAPI 3, which
                    ' reports an incoming call's origin as inbound.
                    Case CALLINFO_LONG.CIL_ORIGIN : Return 1
                    Case Else : Return 0
                End Select
            End Get
        End Property

        Public ReadOnly Property CallInfoBuffer(ByVal which As CALLINFO_BUFFER) As Object Implements ITCallInfo.CallInfoBuffer
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Streams As ITCollection Implements ITStreamControl.Streams
            Get
                Return mStreams
            End Get
        End Property
    End Class

    Friend Class TapiStream
        Implements ITStream

        Private ReadOnly mCall As TapiCall
        Private ReadOnly mTerminals As New TapiList

        Friend Sub New(ByVal theCall As TapiCall, ByVal theDirection As TERMINAL_DIRECTION)
            mCall = theCall
            Direction = theDirection
        End Sub

        Public ReadOnly Property MediaType As Integer = 8 Implements ITStream.MediaType
        Public ReadOnly Property Direction As TERMINAL_DIRECTION Implements ITStream.Direction

        Public ReadOnly Property Terminals As ITCollection Implements ITStream.Terminals
            Get
                Return mTerminals
            End Get
        End Property

        Public Sub SelectTerminal(ByVal pTerminal As ITTerminal) Implements ITStream.SelectTerminal
            If pTerminal Is Nothing Then Throw New ArgumentNullException("pTerminal")
            mTerminals.Items.Add(pTerminal)
        End Sub

        Public Sub UnselectTerminal(ByVal pTerminal As ITTerminal) Implements ITStream.UnselectTerminal
            mTerminals.Items.Remove(pTerminal)
        End Sub

        Public Sub StartStream() Implements ITStream.StartStream
            mCall.Tapi.Fire(TAPI_EVENT.TE_CALLMEDIA, New CallMediaEvent(CALL_MEDIA_EVENT.CME_STREAM_ACTIVE, Me))
        End Sub

        Public Sub StopStream() Implements ITStream.StopStream
            mCall.Tapi.Fire(TAPI_EVENT.TE_CALLMEDIA, New CallMediaEvent(CALL_MEDIA_EVENT.CME_STREAM_INACTIVE, Me))
        End Sub
    End Class

    Friend Class CallStateEvent
        Implements ITCallStateEvent

        Friend Sub New(ByVal theCall As ITCallInfo, ByVal theState As CALL_STATE)
            [Call] = theCall : State = theState
        End Sub

        Public ReadOnly Property [Call] As ITCallInfo Implements ITCallStateEvent.Call
        Public ReadOnly Property State As CALL_STATE Implements ITCallStateEvent.State
    End Class

    Friend Class CallMediaEvent
        Implements ITCallMediaEvent

        Friend Sub New(ByVal theEvent As CALL_MEDIA_EVENT, ByVal theStream As ITStream)
            [Event] = theEvent : Stream = theStream
        End Sub

        Public ReadOnly Property [Event] As CALL_MEDIA_EVENT Implements ITCallMediaEvent.Event
        Public ReadOnly Property Stream As ITStream Implements ITCallMediaEvent.Stream
    End Class

End Namespace
