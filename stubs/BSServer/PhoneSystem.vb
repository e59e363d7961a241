Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Stand-in for the telephone system behind the TSAPI server: the switch that the TSAPI client library
' (stubs/csta32/csta32.c, in place of csta32.dll) talks to, which can't be had here. Its devices are the numbers
' that the connected programs monitor; a call between two of them rings at the called device and connects when
' it is answered there. A number that no program monitors is a plain phone of the stand-in that answers after
' about a second. No PBX-specific private data: escape services get no grant (a licence request through them
' is refused). It runs inside the BS server stand-in's program; its TCP port: /tsapiport=<port> (default 2555).
'
' Wire protocol with the library, one text line per message, fields separated by "|" (see csta32.c):
'   request:  <invokeID>|<service>|<arg>|...   (a connection argument is <callID>:<device>)
'   answer:   <eventClass>|<eventType>|<invokeID or monitorCrossRefID>|<item>|...
'             items in the order of the CSTA structure: c<callID>:<device> a ConnectionID_t,
'             d<device> an ExtendedDeviceID_t, i<number> a 4-byte integer; the library lays them out.
' Ids are made so that each of their bytes is below 0x80: the library's buffers go back to Mono through UTF-8.
Public Class PhoneSystem

    ' Event classes and types (CSTA numbering).
    Private Const ACS_CONFIRMATION As Integer = 2, CSTA_CONFIRMATION As Integer = 5, CSTA_UNSOLICITED As Integer = 4
    Private Const ACS_OPEN_STREAM_CONF As Integer = 2, CSTA_ANSWER_CALL_CONF As Integer = 4
    Private Const ACS_UNSOLICITED As Integer = 1, ACS_UNIVERSAL_FAILURE As Integer = 7, TSERVER_BAD_SERVERID As Integer = 23, TSERVER_NO_DEVICE_RECORD As Integer = 27
    Private Const CSTA_CLEAR_CONNECTION_CONF As Integer = 10, CSTA_MAKE_CALL_CONF As Integer = 24
    Private Const CSTA_UNIVERSAL_FAILURE_CONF As Integer = 53, CSTA_CONNECTION_CLEARED As Integer = 56
    Private Const CSTA_DELIVERED As Integer = 57, CSTA_ESTABLISHED As Integer = 59, CSTA_ORIGINATED As Integer = 63
    Private Const CSTA_SERVICE_INITIATED As Integer = 66, CSTA_MONITOR_CONF As Integer = 114
    Private Const CSTA_SNAPSHOT_DEVICE_CONF As Integer = 123
    ' Local connection states, event cause, failure causes.
    Private Const CS_NULL As Integer = 0, CS_INITIATE As Integer = 1, CS_ALERTING As Integer = 2, CS_CONNECT As Integer = 3
    Private Const EC_NEW_CALL As Integer = 22
    Private Const INVALID_FEATURE As Integer = 15, NO_CONNECTION_TO_CLEAR As Integer = 27, NO_CALL_TO_ANSWER As Integer = 28
    Private Const PLAIN_PHONE_ANSWER_MS As Integer = 1000
    ' Call control beyond dial and answer, diversion, agent states.
    Private Const CSTA_ALTERNATE_CALL_CONF As Integer = 2, CSTA_CALL_COMPLETION_CONF As Integer = 6, CSTA_CONFERENCE_CALL_CONF As Integer = 12
    Private Const CSTA_CONSULTATION_CALL_CONF As Integer = 14, CSTA_DEFLECT_CALL_CONF As Integer = 16, CSTA_PICKUP_CALL_CONF As Integer = 18
    Private Const CSTA_HOLD_CALL_CONF As Integer = 22, CSTA_RECONNECT_CALL_CONF As Integer = 40, CSTA_RETRIEVE_CALL_CONF As Integer = 42
    Private Const CSTA_SET_FWD_CONF As Integer = 48, CSTA_SET_AGENT_STATE_CONF As Integer = 50, CSTA_TRANSFER_CALL_CONF As Integer = 52
    Private Const CSTA_CONFERENCED As Integer = 55, CSTA_DIVERTED As Integer = 58, CSTA_HELD As Integer = 61, CSTA_RETRIEVED As Integer = 65
    Private Const CSTA_TRANSFERRED As Integer = 67, CSTA_FORWARDING As Integer = 70, CSTA_LOGGED_ON As Integer = 72
    Private Const CS_HOLD As Integer = 4, INVALID_CSTA_CONNECTION_IDENTIFIER As Integer = 13
    Private Const FT_CAMP_ON As Integer = 0, FT_CALL_BACK As Integer = 1, FT_INTRUDE As Integer = 2, CALL_BACK_WAIT_S As Integer = 60
    ' Diversion set per device (type -> target; FWD_IMMEDIATE diverts every call); agent states per device.
    Private Shared ReadOnly forwarding As New Dictionary(Of String, Dictionary(Of Integer, String))
    Private Shared ReadOnly agentStates As New Dictionary(Of String, Integer)

    ' One stream of a program (its library's TCP connection).
    Private Class Session
        Public Writer As StreamWriter
        Public Sub Send(ByVal eventClass As Integer, ByVal eventType As Integer, ByVal id As Integer, ByVal ParamArray items() As String)
            Try
                Writer.Write(eventClass & "|" & eventType & "|" & id & If(items.Length > 0, "|" & String.Join("|", items), "") & vbLf)
            Catch
            End Try
        End Sub
    End Class

    Private Class Monitor
        Public Session As Session
        Public Device As String
        Public XRef As Integer
    End Class

    ' A call: its parties (devices) with the local state of their connection.
    Private Class PhoneCall
        Public Id As Integer
        Public Calling As String
        Public Called As String
        Public ReadOnly State As New Dictionary(Of String, Integer)
    End Class

    Private Shared ReadOnly gate As New Object
    Private Shared ReadOnly monitors As New List(Of Monitor)
    Private Shared ReadOnly calls As New List(Of PhoneCall)
    Private Shared lastId As Integer

    Public Shared Sub Start(ByVal args() As String)
        Dim port As Integer = 2555
        For Each a As String In args
            If a.StartsWith("/tsapiport=", StringComparison.OrdinalIgnoreCase) Then port = CInt(a.Substring(11))
        Next
        Dim listener As New TcpListener(IPAddress.Any, port)
        Try
            listener.Start()
        Catch ex As SocketException
            ' Another run holds the port: the BS server goes on without a telephone system.
            Console.WriteLine("Telephone system stand-in (TSAPI) not started, port " & port & ": " & ex.Message)
            Return
        End Try
        Console.WriteLine("Telephone system stand-in (TSAPI) on port " & port)
        Dim t As New Thread(Sub()
                                Do
                                    Dim client As TcpClient = listener.AcceptTcpClient()
                                    Dim r As New Thread(Sub() Serve(client))
                                    r.IsBackground = True
                                    r.Start()
                                Loop
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Shared Sub Serve(ByVal client As TcpClient)
        Dim s As New Session
        Try
            Dim stream As NetworkStream = client.GetStream()
            s.Writer = New StreamWriter(stream, Text.Encoding.ASCII) With {.AutoFlush = True}
            Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
            Dim line As String = reader.ReadLine()
            Do While line IsNot Nothing
                Console.WriteLine("TSAPI " & line)
                SyncLock gate
                    Handle(s, line.Split("|"c))
                End SyncLock
                line = reader.ReadLine()
            Loop
        Catch
        End Try
        SyncLock gate
            monitors.RemoveAll(Function(m) m.Session Is s)
        End SyncLock
        client.Close()
    End Sub

    ' One case per service.
    Private Shared Sub Handle(ByVal s As Session, ByVal f() As String)
        Dim invoke As Integer = CInt(Val(f(0)))
        Select Case f(1)
            Case "OpenStream"
                ' A TSAPI library opens no stream to a server that it doesn't know: an empty server name ("!<port>") is refused.
                If f(2).Split("!"c)(0).Trim() = "" Then
                    s.Send(ACS_UNSOLICITED, ACS_UNIVERSAL_FAILURE, TSERVER_BAD_SERVERID)
                Else
                    s.Send(ACS_CONFIRMATION, ACS_OPEN_STREAM_CONF, invoke)
                End If
            Case "MonitorDevice"
                ' A TSAPI server monitors no device that has no record on it: an empty number is refused.
                If f(2).Trim() = "" Then
                    s.Send(ACS_UNSOLICITED, ACS_UNIVERSAL_FAILURE, TSERVER_NO_DEVICE_RECORD)
                Else
                    Dim m As New Monitor With {.Session = s, .Device = f(2), .XRef = NextId()}
                    monitors.Add(m)
                    s.Send(CSTA_CONFIRMATION, CSTA_MONITOR_CONF, invoke, Int(m.XRef))
                End If
            Case "SnapshotDevice"
                Dim items As New List(Of String)
                Dim own As List(Of PhoneCall) = calls.FindAll(Function(c) c.State.ContainsKey(f(2)))
                items.Add(Int(own.Count)) : items.Add(Int(0))
                For Each c As PhoneCall In own
                    items.Add(Conn(c, f(2))) : items.Add(Int(1)) : items.Add(Int(0))
                Next
                s.Send(CSTA_CONFIRMATION, CSTA_SNAPSHOT_DEVICE_CONF, invoke, items.ToArray())
            Case "MakeCall"
                MakeCall(s, invoke, f(2), f(3))
            Case "AnswerCall"
                Dim c As PhoneCall = FindCall(f(2))
                If c Is Nothing OrElse Not c.State.ContainsKey(Party(f(2))) Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(NO_CALL_TO_ANSWER))
                Else
                    s.Send(CSTA_CONFIRMATION, CSTA_ANSWER_CALL_CONF, invoke)
                    Established(c, Party(f(2)))
                End If
            Case "ClearConnection"
                Dim c As PhoneCall = FindCall(f(2))
                If c Is Nothing OrElse Not c.State.ContainsKey(Party(f(2))) Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(NO_CONNECTION_TO_CLEAR))
                Else
                    s.Send(CSTA_CONFIRMATION, CSTA_CLEAR_CONNECTION_CONF, invoke)
                    Cleared(c, Party(f(2)))
                End If
            Case "HoldCall", "RetrieveCall"
                Dim c As PhoneCall = CallOf(f(2))
                If c Is Nothing Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                ElseIf f(1) = "HoldCall" Then
                    s.Send(CSTA_CONFIRMATION, CSTA_HOLD_CALL_CONF, invoke)
                    Held(c, Party(f(2)))
                Else
                    s.Send(CSTA_CONFIRMATION, CSTA_RETRIEVE_CALL_CONF, invoke)
                    Retrieved(c, Party(f(2)))
                End If
            Case "AlternateCall", "ReconnectCall"
                ' The active call is held (alternate) or left (reconnect); the other one is retrieved.
                Dim a As PhoneCall = CallOf(f(2)), o As PhoneCall = CallOf(f(3))
                If a Is Nothing OrElse o Is Nothing Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                Else
                    s.Send(CSTA_CONFIRMATION, If(f(1) = "AlternateCall", CSTA_ALTERNATE_CALL_CONF, CSTA_RECONNECT_CALL_CONF), invoke)
                    If f(1) = "AlternateCall" Then Held(a, Party(f(2))) Else Cleared(a, Party(f(2)))
                    Retrieved(o, Party(f(3)))
                End If
            Case "ConsultationCall"
                Dim c As PhoneCall = CallOf(f(2))
                If c Is Nothing Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                Else
                    Held(c, Party(f(2)))
                    MakeCall(s, invoke, Party(f(2)), f(3), CSTA_CONSULTATION_CALL_CONF)
                End If
            Case "TransferCall", "ConferenceCall"
                ' The held call and the active call of the same device become one call.
                Dim h As PhoneCall = CallOf(f(2)), a As PhoneCall = CallOf(f(3))
                If h Is Nothing OrElse a Is Nothing OrElse h Is a Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                Else
                    s.Send(CSTA_CONFIRMATION, If(f(1) = "TransferCall", CSTA_TRANSFER_CALL_CONF, CSTA_CONFERENCE_CALL_CONF), invoke)
                    Joined(h, a, Party(f(3)), f(1) = "TransferCall")
                End If
            Case "DeflectCall", "PickupCall"
                ' The call that rings at the connection's device goes on to the target (deflect) or to the picking device.
                Dim c As PhoneCall = CallOf(f(2))
                If c Is Nothing OrElse c.State(Party(f(2))) <> CS_ALERTING OrElse f(3) = "" Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                Else
                    s.Send(CSTA_CONFIRMATION, If(f(1) = "DeflectCall", CSTA_DEFLECT_CALL_CONF, CSTA_PICKUP_CALL_CONF), invoke)
                    Diverted(c, Party(f(2)), f(3), f(1) = "PickupCall")
                End If
            Case "CallCompletion"
                Dim c As PhoneCall = CallOf(f(3))
                If c Is Nothing OrElse c.State.Count < 2 Then
                    s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_CSTA_CONNECTION_IDENTIFIER))
                Else
                    s.Send(CSTA_CONFIRMATION, CSTA_CALL_COMPLETION_CONF, invoke)
                    Completion(c, Party(f(3)), CInt(Val(f(2))))
                End If
            Case "SetForwarding"
                If Not forwarding.ContainsKey(f(2)) Then forwarding(f(2)) = New Dictionary(Of Integer, String)
                If f(4) <> "0" AndAlso f(5) <> "" Then forwarding(f(2))(CInt(Val(f(3)))) = f(5) Else forwarding(f(2)).Remove(CInt(Val(f(3))))
                s.Send(CSTA_CONFIRMATION, CSTA_SET_FWD_CONF, invoke)
                NotifyDevice(f(2), CSTA_FORWARDING, Dev(f(2)), Int(CInt(Val(f(3)))), Int(If(f(4) <> "0" AndAlso f(5) <> "", 1, 0)), Dev(f(5)))
            Case "SetAgentState"
                ' Agent modes 0-5 (log in, log out, not ready, ready, work not ready, work ready) give the events 72-77;
                ' the logged-on event carries the agent ID (32 bytes) and the group.
                agentStates(f(2)) = CInt(Val(f(3)))
                s.Send(CSTA_CONFIRMATION, CSTA_SET_AGENT_STATE_CONF, invoke)
                NotifyDevice(f(2), CSTA_LOGGED_ON + agentStates(f(2)), Dev(f(2)), Int(0), Int(0), Int(0), Int(0), Int(0), Int(0), Int(0), Int(0), Dev(f(5)))
            Case Else
                ' Escape services (PBX-specific private data) and services this system doesn't offer.
                s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_FEATURE))
        End Select
    End Sub

    Private Shared Sub MakeCall(ByVal s As Session, ByVal invoke As Integer, ByVal calling As String, ByVal called As String, Optional ByVal conf As Integer = CSTA_MAKE_CALL_CONF)
        If forwarding.ContainsKey(called) AndAlso forwarding(called).ContainsKey(0) Then called = forwarding(called)(0) ' diverted at once
        Dim c As New PhoneCall With {.Id = NextId(), .Calling = calling, .Called = called}
        calls.Add(c)
        c.State(calling) = CS_INITIATE
        s.Send(CSTA_CONFIRMATION, conf, invoke, Conn(c, calling))
        Notify(c, CSTA_SERVICE_INITIATED, Function(d) {Conn(c, calling), Local(c, d), Int(EC_NEW_CALL)})
        c.State(calling) = CS_CONNECT
        Notify(c, CSTA_ORIGINATED, Function(d) {Conn(c, calling), Dev(calling), Dev(called), Local(c, d), Int(EC_NEW_CALL)})
        c.State(called) = CS_ALERTING
        Delivered(c, called)
        If Not monitors.Exists(Function(m) m.Device = called) Then
            ' A plain phone of the stand-in: it answers after about a second, if the call still rings there.
            Later(PLAIN_PHONE_ANSWER_MS, Sub()
                                             If calls.Contains(c) AndAlso c.State.ContainsKey(called) AndAlso c.State(called) = CS_ALERTING Then Established(c, called)
                                         End Sub)
        End If
    End Sub

    ' One builder per event: each sends to the monitors of the call's parties.
    Private Shared Sub Delivered(ByVal c As PhoneCall, ByVal alerting As String)
        Notify(c, CSTA_DELIVERED, Function(d) {Conn(c, alerting), Dev(alerting), Dev(c.Calling), Dev(c.Called), Dev(""), Local(c, d), Int(EC_NEW_CALL)})
    End Sub

    Private Shared Sub Established(ByVal c As PhoneCall, ByVal answering As String)
        c.State(answering) = CS_CONNECT
        Notify(c, CSTA_ESTABLISHED, Function(d) {Conn(c, answering), Dev(answering), Dev(c.Calling), Dev(c.Called), Dev(""), Local(c, d), Int(EC_NEW_CALL)})
    End Sub

    ' A party leaves the call; with one party left the call ends.
    Private Shared Sub Cleared(ByVal c As PhoneCall, ByVal releasing As String)
        c.State(releasing) = CS_NULL
        Notify(c, CSTA_CONNECTION_CLEARED, Function(d) {Conn(c, releasing), Dev(releasing), Local(c, d)})
        c.State.Remove(releasing)
        If c.State.Count <= 1 Then
            c.State.Clear()
            calls.Remove(c)
        End If
    End Sub

    ' Held and retrieved go to the monitors of the device that holds or retrieves (the program takes them for its own line).
    Private Shared Sub Held(ByVal c As PhoneCall, ByVal holding As String)
        c.State(holding) = CS_HOLD
        NotifyDevice(holding, CSTA_HELD, Conn(c, holding), Dev(holding), Local(c, holding), Int(0))
        BSServer.StateUpdate(holding, Partner(c, holding), CS_HOLD, c.Id)
    End Sub

    Private Shared Sub Retrieved(ByVal c As PhoneCall, ByVal retrieving As String)
        c.State(retrieving) = CS_CONNECT
        NotifyDevice(retrieving, CSTA_RETRIEVED, Conn(c, retrieving), Dev(retrieving), Local(c, retrieving), Int(0))
        BSServer.StateUpdate(retrieving, Partner(c, retrieving), CS_CONNECT, c.Id)
    End Sub

    ' Transfer (the device leaves) or conference (it stays) of its held and active calls: one new call of the parties.
    ' Each party's monitors get the event with its own old call first, then the other; after the transferring or
    ' controlling and the added device, the new call's connections (callID, device, 72 bytes each, then the device).
    Private Shared Sub Joined(ByVal h As PhoneCall, ByVal a As PhoneCall, ByVal device As String, ByVal transfer As Boolean)
        Dim r As New PhoneCall With {.Id = NextId(), .Calling = h.Calling, .Called = a.Called}
        For Each old As PhoneCall In {h, a}
            For Each p As KeyValuePair(Of String, Integer) In old.State
                If p.Key <> device OrElse Not transfer Then r.State(p.Key) = If(p.Key = device, CS_CONNECT, p.Value)
            Next
        Next
        Dim added As String = a.Called
        If added = device Then added = a.Calling
        Dim parties As New List(Of String)(h.State.Keys)
        parties.AddRange(a.State.Keys)
        For Each d As String In parties.Distinct()
            Dim own As PhoneCall = If(a.State.ContainsKey(d) AndAlso Not h.State.ContainsKey(d), a, h)
            Dim items As New List(Of String) From {Conn(own, d), Conn(If(own Is h, a, h), device), Dev(device), Dev(added), Int(r.State.Count), Int(0), Local(r, d), Int(0)}
            For Each p As String In r.State.Keys
                items.Add(Conn(r, p)) : items.Add(Dev(p))
            Next
            NotifyDevice(d, If(transfer, CSTA_TRANSFERRED, CSTA_CONFERENCED), items.ToArray())
        Next
        calls.Remove(h) : calls.Remove(a) : calls.Add(r)
        If transfer Then BSServer.StateUpdate(device, "", CS_NULL, a.Id)
        For Each p As String In r.State.Keys
            BSServer.StateUpdate(p, Partner(r, p), r.State(p), r.Id)
        Next
    End Sub

    ' The call that rings at a device goes on to another: deflected to a target, which then rings, or picked up by a
    ' device, which is connected at once. The device that it rang at gets the diverted event.
    Private Shared Sub Diverted(ByVal c As PhoneCall, ByVal from As String, ByVal target As String, ByVal pickup As Boolean)
        NotifyDevice(from, CSTA_DIVERTED, Conn(c, from), Dev(from), Dev(target), Int(CS_NULL), Int(0))
        BSServer.StateUpdate(from, "", CS_NULL, c.Id)
        c.State.Remove(from)
        c.Called = target
        If pickup Then
            Established(c, target)
        Else
            c.State(target) = CS_ALERTING
            Delivered(c, target)
            AnswerIfPlainPhone(c, target)
        End If
    End Sub

    ' Call completion on a call that the device places: intrusion connects the called party at once; camp-on leaves the
    ' call waiting there; callback ends the call and, once the called device is free, rings the device with a call
    ' from it (the called device is connected when the device answers).
    Private Shared Sub Completion(ByVal c As PhoneCall, ByVal device As String, ByVal feature As Integer)
        Dim target As String = If(c.Called = device, c.Calling, c.Called)
        Select Case feature
            Case FT_INTRUDE
                Established(c, target)
            Case FT_CALL_BACK
                Cleared(c, device)
                Dim since As DateTime = Now
                Dim tryCallBack As Action = Nothing
                tryCallBack = Sub()
                                  If calls.Exists(Function(x) x.State.ContainsKey(target)) Then
                                      If Now < since.AddSeconds(CALL_BACK_WAIT_S) Then Later(500, tryCallBack)
                                      Return
                                  End If
                                  Dim b As New PhoneCall With {.Id = NextId(), .Calling = target, .Called = device}
                                  calls.Add(b)
                                  b.State(target) = CS_CONNECT
                                  b.State(device) = CS_ALERTING
                                  Delivered(b, device)
                              End Sub
                Later(500, tryCallBack)
        End Select
    End Sub

    ' A number that no program monitors answers after about a second, if the call still rings there.
    Private Shared Sub AnswerIfPlainPhone(ByVal c As PhoneCall, ByVal called As String)
        If monitors.Exists(Function(m) m.Device = called) Then Return
        Later(PLAIN_PHONE_ANSWER_MS, Sub()
                                         If calls.Contains(c) AndAlso c.State.ContainsKey(called) AndAlso c.State(called) = CS_ALERTING Then Established(c, called)
                                     End Sub)
    End Sub

    ' Sends an event to every monitor of one device.
    Private Shared Sub NotifyDevice(ByVal device As String, ByVal eventType As Integer, ByVal ParamArray items() As String)
        For Each m As Monitor In monitors.FindAll(Function(x) x.Device = device)
            m.Session.Send(CSTA_UNSOLICITED, eventType, m.XRef, items)
        Next
    End Sub

    ' The call of a connection argument, when its device is a party of it.
    Private Shared Function CallOf(ByVal connection As String) As PhoneCall
        Dim c As PhoneCall = FindCall(connection)
        If c IsNot Nothing AndAlso c.State.ContainsKey(Party(connection)) Then Return c
        Return Nothing
    End Function

    ' Sends an event to every monitor of the call's parties; items(device) gives its fields for that monitor's device.
    Private Shared Sub Notify(ByVal c As PhoneCall, ByVal eventType As Integer, ByVal items As Func(Of String, String()))
        For Each device As String In New List(Of String)(c.State.Keys)
            For Each m As Monitor In monitors.FindAll(Function(x) x.Device = device)
                m.Session.Send(CSTA_UNSOLICITED, eventType, m.XRef, items(device))
            Next
            ' The BS server tells the programs that monitor the device through it (EVSTATUPD); a call that a clear
            ' leaves with one party ends for both.
            BSServer.StateUpdate(device, Partner(c, device), If(eventType = CSTA_CONNECTION_CLEARED AndAlso c.State.Count <= 2, CS_NULL, c.State(device)), c.Id)
        Next
    End Sub

    ' A request that the BS server hands on (CALLMAKECALL, REQDEFLECT, REQFORWARD), done as a library's request on
    ' the system's own thread; its confirmation goes nowhere.
    Public Shared Sub Request(ByVal request As String)
        Later(0, Sub() Handle(New Session, ("0|" & request).Split("|"c)))
    End Sub

    ' The BS server's snapshot of a device (REQSNAPSHOT), on the system's own thread: report(partner, state, call id)
    ' for each of its current calls, then done.
    Public Shared Sub Snapshot(ByVal device As String, ByVal report As Action(Of String, Integer, Integer), ByVal done As Action)
        Later(0, Sub()
                     For Each c As PhoneCall In calls.FindAll(Function(x) x.State.ContainsKey(device))
                         report(Partner(c, device), c.State(device), c.Id)
                     Next
                     done()
                 End Sub)
    End Sub

    Private Shared Function Partner(ByVal c As PhoneCall, ByVal device As String) As String
        For Each d As String In c.State.Keys
            If d <> device Then Return d
        Next
        Return ""
    End Function

    Private Shared Sub Later(ByVal ms As Integer, ByVal action As Action)
        Dim t As New Thread(Sub()
                                Thread.Sleep(ms)
                                SyncLock gate
                                    action()
                                End SyncLock
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    ' Call ids and monitor cross-references: every byte below 0x80.
    Private Shared Function NextId() As Integer
        lastId += 1
        Return (lastId And &H7F) Or ((lastId >> 7) And &H7F) << 8 Or ((lastId >> 14) And &H7F) << 16
    End Function

    ' A connection argument <callID>:<device>.
    Private Shared Function FindCall(ByVal connection As String) As PhoneCall
        Dim id As Integer = CInt(Val(connection.Split(":"c)(0)))
        Return calls.Find(Function(c) c.Id = id)
    End Function

    Private Shared Function Party(ByVal connection As String) As String
        Return connection.Substring(connection.IndexOf(":"c) + 1)
    End Function

    Private Shared Function Conn(ByVal c As PhoneCall, ByVal device As String) As String
        Return "c" & c.Id & ":" & device
    End Function

    Private Shared Function Dev(ByVal device As String) As String
        Return "d" & device
    End Function

    Private Shared Function Int(ByVal value As Integer) As String
        Return "i" & value
    End Function

    Private Shared Function Local(ByVal c As PhoneCall, ByVal device As String) As String
        Return Int(If(c.State.ContainsKey(device), c.State(device), CS_NULL))
    End Function

End Class
