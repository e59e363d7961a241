' Stand-in for JulMar.Atapi, the managed TAPI 2 wrapper that clsTAPIModem (the TAPI-modem job) and
' clsTSAPI use. Plain stand-in for Windows' telephony service: after Initialize the manager has one line
' ("TAPI Line 1") with one address. Its calls change state as the commands ask (dialled calls ring back
' and are answered at once; hold, transfer, drop ...) and the manager raises CallStateChanged (and
' CallInfoChanged when a number is dialled) on a worker thread, as TAPI does. No media; nothing calls in.
Imports System.Threading.Tasks

Namespace JulMar.Atapi

    Public Enum CallState
        Idle = &H1
        Offering = &H2
        Dialtone = &H8
        Dialing = &H10
        Ringback = &H20
        Busy = &H40
        Connected = &H100
        Proceeding = &H200
        OnHold = &H400
        OnHoldPendingTransfer = &H2000
        Unknown = &H8000
    End Enum

    Public Enum CallOrigins
        Outbound = &H1
        Inbound = &H80
    End Enum

    Public Enum CallCompletionMode
        CampOn = &H1
        CallBack = &H2
        Intrusion = &H4
    End Enum

    Public Enum MediaModes
        InteractiveVoice = &H4
    End Enum

    Public Enum DigitModes
        DTMF = &H2
    End Enum

    Public Class TapiManager
        Public Event CallStateChanged As EventHandler(Of CallStateEventArgs)
        Public Event CallInfoChanged As EventHandler(Of CallInfoChangeEventArgs)
        Public Event AddressChanged As EventHandler(Of AddressInfoChangeEventArgs)

        Private mLines As TapiLine() = {}
        Private Pending As Task = Task.FromResult(0)

        Public Sub New(Optional ByVal appName As String = "")
        End Sub

        Public Function Initialize() As Boolean
            mLines = {New TapiLine(Me, "TAPI Line 1")}
            Return True
        End Function

        Public Sub Shutdown()
            mLines = {}
        End Sub

        Public ReadOnly Property Lines As TapiLine()
            Get
                Return mLines
            End Get
        End Property

        ''' <summary>Raises the event for e, in order, on a worker thread.</summary>
        Friend Sub Fire(ByVal sender As Object, ByVal e As EventArgs)
            SyncLock Me
                Pending = Pending.ContinueWith(Sub(t)
                                                   If TypeOf e Is CallStateEventArgs Then RaiseEvent CallStateChanged(sender, e)
                                                   If TypeOf e Is CallInfoChangeEventArgs Then RaiseEvent CallInfoChanged(sender, e)
                                               End Sub)
            End SyncLock
        End Sub
    End Class

    Public Class TapiLine
        Friend ReadOnly Manager As TapiManager
        Private ReadOnly mAddresses As TapiAddress()

        Friend Sub New(ByVal owner As TapiManager, ByVal lineName As String)
            Manager = owner
            Name = lineName
            mAddresses = {New TapiAddress(Me)}
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property Addresses As TapiAddress()
            Get
                Return mAddresses
            End Get
        End Property

        Public Sub Open(ByVal mode As MediaModes)
        End Sub

        Public Function MakeCall(ByVal address As String) As TapiCall
            Dim c As New TapiCall(Me, CallOrigins.Outbound, "")
            c.Dial(address, 0)
            Return c
        End Function
    End Class

    Public Class TapiAddress
        Private ReadOnly Line As TapiLine

        Friend Sub New(ByVal owner As TapiLine)
            Line = owner
        End Sub

        ''' <summary>Takes over the call ringing at address; it is connected here at once.</summary>
        Public Function Pickup(ByVal address As String, ByVal groupId As String) As TapiCall
            Dim c As New TapiCall(Line, CallOrigins.Inbound, address)
            c.SetState(CallState.Connected)
            Return c
        End Function
    End Class

    Public Class MakeCallParams
        Public Property TargetAddress As String = ""
        Public Property BlockCallerID As Boolean
    End Class

    Public Class TapiCall
        Private Shared LastId As Integer
        Private ReadOnly Line As TapiLine

        Friend Sub New(ByVal owner As TapiLine, ByVal origin As CallOrigins, ByVal called As String)
            Line = owner
            Id = Threading.Interlocked.Increment(LastId)
            CallOrigin = origin
            CalledId = called
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property CallOrigin As CallOrigins
        Public ReadOnly Property CallerId As String = ""
        Public ReadOnly Property CalledId As String

        Friend Sub SetState(ByVal state As CallState)
            Line.Manager.Fire(Line, New CallStateEventArgs(Me, state))
        End Sub

        ''' <summary>Dials the digits; the far end rings and answers at once.</summary>
        Public Sub Dial(ByVal address As String, ByVal countryCode As Integer)
            _CalledId &= address
            Line.Manager.Fire(Line, New CallInfoChangeEventArgs())
            SetState(CallState.Dialing)
            SetState(CallState.Ringback)
            SetState(CallState.Connected)
        End Sub

        Public Sub Answer()
            SetState(CallState.Connected)
        End Sub

        Public Sub Drop()
            SetState(CallState.Idle)
        End Sub

        Public Sub Hold()
            SetState(CallState.OnHold)
        End Sub

        Public Sub Unhold()
            SetState(CallState.Connected)
        End Sub

        Public Sub BlindTransfer(ByVal address As String, ByVal countryCode As Integer)
            SetState(CallState.Idle)
        End Sub

        Public Sub Redirect(ByVal address As String, ByVal countryCode As Integer)
            SetState(CallState.Idle)
        End Sub

        ''' <summary>Puts this call on hold for a transfer and returns the consultation call.</summary>
        Public Function SetupTransfer(ByVal param As MakeCallParams) As TapiCall
            SetState(CallState.OnHoldPendingTransfer)
            Dim c As New TapiCall(Line, CallOrigins.Outbound, "")
            c.SetState(CallState.Dialtone)
            If param.TargetAddress <> "" Then c.Dial(param.TargetAddress, 0)
            Return c
        End Function

        ''' <summary>Joins this call and the consultation call; both leave this line.</summary>
        Public Sub CompleteTransfer(ByVal consultCall As TapiCall)
            consultCall.SetState(CallState.Idle)
            SetState(CallState.Idle)
        End Sub

        Public Sub CompleteTransferToConference(ByVal consultCall As TapiCall)
            SetState(CallState.Connected)
            consultCall.SetState(CallState.Connected)
        End Sub

        Public Sub RemoveFromConference(ByVal theCall As TapiCall)
        End Sub

        ''' <summary>Accepts the completion request; returns its id.</summary>
        Public Function CompleteCall(ByVal mode As CallCompletionMode, ByRef messageId As Integer) As Integer
            Return Id
        End Function

        Public Sub GenerateDigits(ByVal mode As DigitModes, ByVal digits As String, ByVal duration As Integer)
        End Sub
    End Class

    Public Class CallStateEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal theCall As TapiCall, ByVal state As CallState)
            [Call] = theCall
            CallState = state
        End Sub

        Public ReadOnly Property [Call] As TapiCall
        Public ReadOnly Property CallState As CallState
    End Class

    Public Class CallInfoChangeEventArgs
        Inherits EventArgs
        Friend Sub New()
        End Sub
    End Class

    Public Class AddressInfoChangeEventArgs
        Inherits EventArgs
        Friend Sub New()
        End Sub
    End Class

End Namespace
