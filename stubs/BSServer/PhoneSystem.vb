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
        listener.Start()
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
                s.Send(ACS_CONFIRMATION, ACS_OPEN_STREAM_CONF, invoke)
            Case "MonitorDevice"
                Dim m As New Monitor With {.Session = s, .Device = f(2), .XRef = NextId()}
                monitors.Add(m)
                s.Send(CSTA_CONFIRMATION, CSTA_MONITOR_CONF, invoke, Int(m.XRef))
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
            Case Else
                ' Escape services (PBX-specific private data) and services this system doesn't offer.
                s.Send(CSTA_CONFIRMATION, CSTA_UNIVERSAL_FAILURE_CONF, invoke, Int(INVALID_FEATURE))
        End Select
    End Sub

    Private Shared Sub MakeCall(ByVal s As Session, ByVal invoke As Integer, ByVal calling As String, ByVal called As String)
        Dim c As New PhoneCall With {.Id = NextId(), .Calling = calling, .Called = called}
        calls.Add(c)
        c.State(calling) = CS_INITIATE
        s.Send(CSTA_CONFIRMATION, CSTA_MAKE_CALL_CONF, invoke, Conn(c, calling))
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

    ' Sends an event to every monitor of the call's parties; items(device) gives its fields for that monitor's device.
    Private Shared Sub Notify(ByVal c As PhoneCall, ByVal eventType As Integer, ByVal items As Func(Of String, String()))
        For Each device As String In New List(Of String)(c.State.Keys)
            For Each m As Monitor In monitors.FindAll(Function(x) x.Device = device)
                m.Session.Send(CSTA_UNSOLICITED, eventType, m.XRef, items(device))
            Next
        Next
    End Sub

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
