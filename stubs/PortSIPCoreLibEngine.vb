' Stand-in for the SIP engine inside the SIP SDK's control (the COM object whose events the interop event
' provider of 001 connects to). It speaks SIP signalling over UDP itself with the server that initialize
' names: REGISTER (digest authentication, refreshed), INVITE (resent over UDP until a response) with 100/180/200 and ACK, CANCEL, BYE,
' re-INVITE for hold, INFO (DTMF), OPTIONS, REFER, NOTIFY message-summary. No media: the SDP names the
' codecs, no RTP is sent. Its events go to the sinks advised on its connection point, on the UI thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports PortSIPCoreLibLib

Namespace AxPortSIPCoreLibLib

    Friend Class SipEngine
        Implements IConnectionPointContainer

        Public ReadOnly ModifiedHeaders As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly ExtensionHeaders As New List(Of String)
        Public ReadOnly AudioCodecs As New List(Of Integer)
        Public DtmfPayloadType As Integer = -1

        Private Shared ReadOnly CodecNames As New Dictionary(Of Integer, String) From {{0, "PCMU"}, {3, "GSM"}, {4, "G723"}, {8, "PCMA"}, {18, "G729"}, {98, "iLBC"}}
        Private ReadOnly ctx As SynchronizationContext
        Private ReadOnly point As SipConnectionPoint
        Private ReadOnly rnd As New Random()
        Private sock As UdpClient
        Private server As IPEndPoint
        Private user, displayName, authName, password, agent, localIP, domain As String
        Private localPort As Integer
        Private ReadOnly sessions As New Dictionary(Of Integer, SipSession)
        Private lastSessionId As Integer
        Private regCallId, regTag As String
        Private regCSeq, regExpires As Integer
        Private regAuthTried, regNotified As Boolean
        Private regTimer As System.Threading.Timer

        Public Sub New(ByVal ctx As SynchronizationContext)
            Me.ctx = ctx
            point = New SipConnectionPoint(Me)
        End Sub

        ' --- connection point container ---
        Public Sub FindConnectionPoint(ByRef riid As Guid, ByRef ppCP As IConnectionPoint) Implements IConnectionPointContainer.FindConnectionPoint
            If riid <> GetType(_DPortSIPCoreLibEvents).GUID Then Throw New COMException("No such connection point", &H80040200)
            ppCP = point
        End Sub

        Public Sub EnumConnectionPoints(ByRef ppEnum As IEnumConnectionPoints) Implements IConnectionPointContainer.EnumConnectionPoints
            ' In this stub, EnumConnectionPoints throws NotImplementedException. The
            ' IConnectionPointContainer contract instead has it return an enumerator over the
            ' container's connection points, so a client that enumerates rather than calling
            ' FindConnectionPoint fails here.
            Throw New NotImplementedException()
        End Sub

        ' Hands an event to every advised sink, on the thread that created the control.
        Private Sub Fire(ByVal raise As Action(Of _DPortSIPCoreLibEvents))
            ctx.Post(Sub(state)
                         For Each sink In point.Sinks()
                             raise(sink)
                         Next
                     End Sub, Nothing)
        End Sub

        ' --- API ---
        Public Function Initialize(ByVal userName As String, ByVal displayName As String, ByVal authName As String, ByVal password As String, ByVal agent As String, ByVal localIP As String, ByVal localPort As Integer, ByVal userDomain As String, ByVal sipServer As String, ByVal sipServerPort As Integer) As Integer
            Close()
            SyncLock Me
                Try
                    Me.user = userName : Me.displayName = displayName : Me.authName = If(authName = "", userName, authName)
                    Me.password = password : Me.agent = agent : Me.localIP = localIP : Me.localPort = localPort
                    Me.domain = If(userDomain <> "", userDomain, sipServer)
                    server = Nothing
                    If sipServer <> "" Then
                        Dim addr = Array.Find(Dns.GetHostAddresses(sipServer), Function(a) a.AddressFamily = AddressFamily.InterNetwork)
                        server = New IPEndPoint(addr, If(sipServerPort > 0, sipServerPort, 5060))
                    End If
                    ModifiedHeaders.Clear() : ExtensionHeaders.Clear()
                    sock = New UdpClient(New IPEndPoint(IPAddress.Any, localPort))
                    Dim t As New Thread(AddressOf ReceiveLoop) With {.IsBackground = True}
                    t.Start(sock)
                    Return 0
                Catch
                    Return -1
                End Try
            End SyncLock
        End Function

        Public Sub Close()
            SyncLock Me
                If regTimer IsNot Nothing Then regTimer.Dispose() : regTimer = Nothing
                If sock IsNot Nothing Then sock.Close() : sock = Nothing
                sessions.Clear()
                regCallId = Nothing
            End SyncLock
        End Sub

        ' expires 0 unregisters.
        Public Function Register(ByVal expires As Integer) As Integer
            SyncLock Me
                If sock Is Nothing OrElse server Is Nothing Then Return -1
                If regCallId Is Nothing Then regCallId = NewTag() & NewTag() & "@" & localIP : regTag = NewTag()
                regExpires = expires : regAuthTried = False : regNotified = False
                SendRegister(Nothing)
                Return 0
            End SyncLock
        End Function

        Public Function Invite(ByVal callee As String) As Integer
            SyncLock Me
                If sock Is Nothing OrElse server Is Nothing Then Return -1
                lastSessionId += 1
                Dim s As New SipSession With {.Id = lastSessionId, .IsUac = True, .CallId = NewTag() & NewTag() & "@" & localIP, .LocalTag = NewTag(),
                                              .RemoteHdr = "<" & callee & ">", .RemoteTarget = callee, .Hop = server}
                s.LocalHdr = If(displayName <> "", """" & displayName & """ ", "") & "<sip:" & user & "@" & domain & ">;tag=" & s.LocalTag
                sessions.Add(s.Id, s)
                SendInvite(s, Nothing)
                Return s.Id
            End SyncLock
        End Function

        Public Function Answer(ByVal sessionId As Integer) As Integer
            SyncLock Me
                Dim s As SipSession = Nothing
                If Not sessions.TryGetValue(sessionId, s) OrElse s.IsUac OrElse s.Answered Then Return -1
                s.Answered = True
                Respond(s.Invite, 200, "OK", s.LocalTag, Sdp(s, s.Invite.Body))
                Return 0
            End SyncLock
        End Function

        ' Ends a call in whatever state it is: BYE when answered, CANCEL while our INVITE rings, a decline for a
        ' call that rings here.
        Public Sub Terminate(ByVal sessionId As Integer)
            SyncLock Me
                Dim s As SipSession = Nothing
                If Not sessions.TryGetValue(sessionId, s) Then Return
                If s.Established OrElse s.Answered Then
                    SendInDialog(s, "BYE", Nothing, "", "")
                    sessions.Remove(s.Id)
                ElseIf s.IsUac Then
                    s.Cancelled = True
                    Dim inv = SipMessage.Parse(s.InviteText)
                    Send(Request("CANCEL", inv.Uri, s.LocalHdr, inv.Header("To"), s.CallId, s.InviteCSeq, s.InviteVia, Nothing, "", ""), s.Hop)
                Else
                    Respond(s.Invite, 603, "Decline", s.LocalTag)
                    sessions.Remove(s.Id)
                End If
            End SyncLock
        End Sub

        ' Hold (sendonly) and retrieve (sendrecv) by re-INVITE.
        Public Sub Reinvite(ByVal sessionId As Integer, ByVal direction As String)
            SyncLock Me
                Dim s As SipSession = Nothing
                If Not sessions.TryGetValue(sessionId, s) OrElse Not (s.Established OrElse s.Answered) Then Return
                s.Direction = direction
                SendInvite(s, Nothing)
            End SyncLock
        End Sub

        Public Function Refer(ByVal sessionId As Integer, ByVal referTo As String, ByVal replaceSessionId As Integer) As Integer
            SyncLock Me
                Dim s As SipSession = Nothing, r As SipSession = Nothing
                If Not sessions.TryGetValue(sessionId, s) Then Return -1
                Dim target = referTo
                If replaceSessionId <> 0 Then
                    If Not sessions.TryGetValue(replaceSessionId, r) Then Return -1
                    target &= "?Replaces=" & Uri.EscapeDataString(r.CallId & ";to-tag=" & TagOf(r.RemoteHdr) & ";from-tag=" & r.LocalTag)
                End If
                SendInDialog(s, "REFER", {"Refer-To: <" & target & ">", "Referred-By: <sip:" & user & "@" & domain & ">"}, "", "")
                Return 0
            End SyncLock
        End Function

        Public Sub SendInfo(ByVal sessionId As Integer, ByVal contentType As String, ByVal body As String)
            SyncLock Me
                Dim s As SipSession = Nothing
                If sessions.TryGetValue(sessionId, s) Then SendInDialog(s, "INFO", Nothing, contentType, body)
            End SyncLock
        End Sub

        ' --- receiving ---
        Private Sub ReceiveLoop(ByVal state As Object)
            Dim udp = CType(state, UdpClient)
            Do
                Dim from As New IPEndPoint(IPAddress.Any, 0)
                Dim data() As Byte
                Try
                    data = udp.Receive(from)
                Catch
                    If sock IsNot udp Then Exit Do
                    Continue Do
                End Try
                Dim m = SipMessage.Parse(Encoding.UTF8.GetString(data))
                m.Source = from
                SyncLock Me
                    Try
                        If sock Is udp AndAlso m.FirstLine.Contains("SIP/2.0") Then Handle(m)
                    Catch
                    End Try
                End SyncLock
            Loop
        End Sub

        Private Sub Handle(ByVal m As SipMessage)
            Dim s As SipSession = Nothing
            For Each x In sessions.Values
                If x.CallId = m.CallId Then s = x : Exit For
            Next
            Dim sid = If(s Is Nothing, 0, s.Id)
            Dim text = m.Text
            Fire(Sub(k) k.arrivedSignaling(sid, text))

            If Not m.IsRequest Then
                If m.CSeqMethod = "REGISTER" AndAlso m.CallId = regCallId Then OnRegisterResponse(m)
                If m.CSeqMethod = "INVITE" AndAlso s IsNot Nothing AndAlso s.InviteText IsNot Nothing Then OnInviteResponse(s, m)
                Return
            End If

            Select Case m.Method
                Case "INVITE"
                    If s Is Nothing Then
                        OnIncomingInvite(m)
                    ElseIf TagOf(m.Header("To")) <> "" Then
                        ' re-INVITE of the peer: hold or retrieve
                        Respond(m, 200, "OK", "", Sdp(s, m.Body))
                        Dim codec = CodecOf(m.Body)
                        Dim held = Regex.IsMatch(m.Body, "a=(sendonly|inactive)|c=IN IP4 0\.0\.0\.0")
                        Fire(Sub(k) k.inviteUpdated(codec, "", False, sid))
                        If held Then Fire(Sub(k) k.remoteHold(sid)) Else Fire(Sub(k) k.remoteUnHold(sid))
                    End If
                Case "ACK"
                    If s IsNot Nothing AndAlso s.Answered AndAlso Not s.Established Then
                        s.Established = True
                        Fire(Sub(k) k.inviteUasConnected(sid))
                    End If
                Case "BYE"
                    Respond(m, 200, "OK")
                    If s IsNot Nothing Then
                        sessions.Remove(sid)
                        Fire(Sub(k) k.inviteClosed(sid))
                    End If
                Case "CANCEL"
                    Respond(m, 200, "OK")
                    If s IsNot Nothing AndAlso Not s.IsUac AndAlso Not s.Answered Then
                        Respond(s.Invite, 487, "Request Terminated", s.LocalTag)
                        sessions.Remove(sid)
                        Fire(Sub(k) k.inviteClosed(sid))
                    End If
                Case "INFO"
                    Respond(m, 200, "OK")
                    Dim signal = Regex.Match(m.Body, "Signal\s*=\s*(\S)", RegexOptions.IgnoreCase).Groups(1).Value.ToUpperInvariant()
                    Dim body = m.Body
                    If m.Header("Content-Type").ToLowerInvariant().Contains("dtmf-relay") AndAlso signal <> "" Then
                        Dim tone = "0123456789*#ABCD".IndexOf(signal)
                        Fire(Sub(k) k.receivedDtmfTone(tone, sid))
                    Else
                        Fire(Sub(k) k.receivedInfo(body, sid))
                    End If
                Case "OPTIONS"
                    Respond(m, 200, "OK")
                    Fire(Sub(k) k.receivedOptions(text))
                Case "NOTIFY"
                    Respond(m, 200, "OK")
                    If m.Header("Event").StartsWith("message-summary", StringComparison.OrdinalIgnoreCase) Then OnMessageSummary(m.Body)
                Case Else
                    Respond(m, 501, "Not Implemented")
            End Select
        End Sub

        Private Sub OnIncomingInvite(ByVal m As SipMessage)
            lastSessionId += 1
            Dim s As New SipSession With {.Id = lastSessionId, .CallId = m.CallId, .LocalTag = NewTag(), .RemoteHdr = m.Header("From"),
                                          .RemoteTarget = UriOf(m.Header("Contact")), .Hop = m.Source, .Invite = m}
            If s.RemoteTarget = "" Then s.RemoteTarget = UriOf(m.Header("From"))
            s.LocalHdr = m.Header("To") & ";tag=" & s.LocalTag
            sessions.Add(s.Id, s)
            Respond(m, 100, "Trying")
            Respond(m, 180, "Ringing", s.LocalTag)
            Dim codec = CodecOf(m.Body), caller = UriOf(m.Header("From")), callee = UriOf(m.Header("To"))
            Fire(Sub(k) k.inviteIncoming(codec, "", False, s.Id, caller, callee))
        End Sub

        Private Sub OnInviteResponse(ByVal s As SipSession, ByVal m As SipMessage)
            Dim code = m.StatusCode, reason = m.Reason, sid = s.Id
            If m.CSeqNumber <> s.InviteCSeq Then Return
            s.Responded = True
            Dim codec = CodecOf(m.Body)
            If code < 200 Then
                If s.Established Then Return
                If code = 100 Then Fire(Sub(k) k.inviteTrying(sid))
                Dim early = m.Body <> ""
                If code = 180 OrElse code = 183 Then Fire(Sub(k) k.inviteRinging(codec, "", False, sid, early))
            ElseIf code < 300 Then
                s.RemoteHdr = m.Header("To")
                If m.Header("Contact") <> "" Then s.RemoteTarget = UriOf(m.Header("Contact"))
                s.AuthTried = False
                Send(Request("ACK", s.RemoteTarget, s.LocalHdr, s.RemoteHdr, s.CallId, s.InviteCSeq, NewVia(), Nothing, "", ""), s.Hop)
                If s.Cancelled Then
                    ' answered while being cancelled: end it
                    SendInDialog(s, "BYE", Nothing, "", "")
                    sessions.Remove(sid)
                ElseIf Not s.Established Then
                    s.Established = True
                    Fire(Sub(k) k.inviteAnswered(codec, "", False, sid, code, reason))
                    Fire(Sub(k) k.inviteUacConnected(sid))
                End If
            Else
                Dim inv = SipMessage.Parse(s.InviteText)
                Send(Request("ACK", inv.Uri, s.LocalHdr, m.Header("To"), s.CallId, s.InviteCSeq, s.InviteVia, Nothing, "", ""), s.Hop)
                If (code = 401 OrElse code = 407) AndAlso Not s.AuthTried AndAlso Not s.Cancelled Then
                    s.AuthTried = True
                    SendInvite(s, Authorization(m, "INVITE", inv.Uri))
                    Return
                End If
                If s.Established Then Return ' a refused re-INVITE leaves the call as it is
                sessions.Remove(sid)
                If Not s.Cancelled Then Fire(Sub(k) k.inviteFailure(sid, code, reason))
            End If
        End Sub

        Private Sub OnRegisterResponse(ByVal m As SipMessage)
            Dim code = m.StatusCode, reason = m.Reason
            If code < 200 Then Return
            If (code = 401 OrElse code = 407) AndAlso Not regAuthTried Then
                regAuthTried = True
                SendRegister(Authorization(m, "REGISTER", "sip:" & domain))
                Return
            End If
            regAuthTried = False
            If regExpires = 0 Then Return
            If code < 300 Then
                ' refresh the registration before it runs out
                If regTimer IsNot Nothing Then regTimer.Dispose()
                regTimer = New System.Threading.Timer(AddressOf RefreshRegistration, Nothing, regExpires * 900, Timeout.Infinite)
                If Not regNotified Then Fire(Sub(k) k.registerSuccess())
                regNotified = True
            Else
                Fire(Sub(k) k.registerFailure(code, reason))
            End If
        End Sub

        Private Sub RefreshRegistration(ByVal state As Object)
            SyncLock Me
                If sock Is Nothing OrElse regExpires = 0 Then Return
                regAuthTried = False
                SendRegister(Nothing)
            End SyncLock
        End Sub

        ' message-summary body: "Message-Account: ..." and "Voice-Message: new/old (urgentNew/urgentOld)" lines
        Private Sub OnMessageSummary(ByVal body As String)
            Dim account = Regex.Match(body, "^Message-Account:\s*(.*?)\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Groups(1).Value
            For Each c As Match In Regex.Matches(body, "^(Voice|Fax)-Message:\s*(\d+)/(\d+)(?:\s*\((\d+)/(\d+)\))?", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                Dim n() = {CInt(Val(c.Groups(2).Value)), CInt(Val(c.Groups(3).Value)), CInt(Val(c.Groups(4).Value)), CInt(Val(c.Groups(5).Value))}
                If c.Groups(1).Value.ToLowerInvariant() = "voice" Then
                    Fire(Sub(k) k.waitingVoiceMessage(account, n(0), n(1), n(2), n(3)))
                Else
                    Fire(Sub(k) k.waitingFaxMessage(account, n(0), n(1), n(2), n(3)))
                End If
            Next
        End Sub

        ' --- sending ---
        Private Sub SendRegister(ByVal auth As String)
            regCSeq += 1
            Dim aor = "<sip:" & user & "@" & domain & ">"
            Dim extra As New List(Of String) From {"Expires: " & regExpires}
            If auth IsNot Nothing Then extra.Add(auth)
            Send(Request("REGISTER", "sip:" & domain, aor & ";tag=" & regTag, aor, regCallId, regCSeq, NewVia(), extra, "", ""), server)
        End Sub

        Private Sub SendInvite(ByVal s As SipSession, ByVal auth As String)
            s.CSeq += 1 : s.InviteCSeq = s.CSeq : s.InviteVia = NewVia()
            s.InviteText = Request("INVITE", s.RemoteTarget, s.LocalHdr, s.RemoteHdr, s.CallId, s.CSeq, s.InviteVia, If(auth Is Nothing, Nothing, {auth}), "application/sdp", Sdp(s, ""))
            Send(s.InviteText, s.Hop)
            ' Over UDP the INVITE goes again after 0.5 s, 1 s, 2 s and 4 s while no response to it came.
            Dim text = s.InviteText, wait = 500
            s.Responded = False
            Dim t As System.Threading.Timer = Nothing
            t = New System.Threading.Timer(Sub()
                                               SyncLock Me
                                                   If s.InviteText IsNot text OrElse s.Responded OrElse Not sessions.ContainsKey(s.Id) OrElse sock Is Nothing OrElse wait > 4000 Then t.Dispose() : Return
                                                   Send(text, s.Hop)
                                                   wait *= 2
                                                   t.Change(wait, Timeout.Infinite)
                                               End SyncLock
                                           End Sub, Nothing, wait, Timeout.Infinite)
        End Sub

        Private Sub SendInDialog(ByVal s As SipSession, ByVal method As String, ByVal extra As IEnumerable(Of String), ByVal contentType As String, ByVal body As String)
            s.CSeq += 1
            Send(Request(method, s.RemoteTarget, s.LocalHdr, s.RemoteHdr, s.CallId, s.CSeq, NewVia(), extra, contentType, body), s.Hop)
        End Sub

        Private Function Request(ByVal method As String, ByVal uri As String, ByVal fromHdr As String, ByVal toHdr As String, ByVal callId As String, ByVal cseq As Integer, ByVal via As String, ByVal extra As IEnumerable(Of String), ByVal contentType As String, ByVal body As String) As String
            Dim h As New List(Of String) From {"Via: " & via, "Max-Forwards: 70", "From: " & fromHdr, "To: " & toHdr, "Call-ID: " & callId, "CSeq: " & cseq & " " & method, "Contact: " & ContactHdr()}
            If extra IsNot Nothing Then h.AddRange(extra)
            Return Compose(method & " " & uri & " SIP/2.0", h, contentType, body)
        End Function

        Private Sub Respond(ByVal req As SipMessage, ByVal code As Integer, ByVal reason As String, Optional ByVal toTag As String = "", Optional ByVal body As String = "")
            Dim h As New List(Of String)
            For Each v In req.Headers("Via")
                h.Add("Via: " & v)
            Next
            Dim toHdr = req.Header("To")
            If toTag <> "" AndAlso TagOf(toHdr) = "" Then toHdr &= ";tag=" & toTag
            h.AddRange({"From: " & req.Header("From"), "To: " & toHdr, "Call-ID: " & req.CallId, "CSeq: " & req.Header("CSeq")})
            If code < 300 Then h.Add("Contact: " & ContactHdr())
            Send(Compose("SIP/2.0 " & code & " " & reason, h, "application/sdp", body), req.Source)
        End Sub

        ' The modified header values replace (or add) their headers; the extension headers follow, then the body.
        Private Function Compose(ByVal firstLine As String, ByVal h As List(Of String), ByVal contentType As String, ByVal body As String) As String
            h.Add("User-Agent: " & agent)
            h.Add("Allow: INVITE, ACK, CANCEL, OPTIONS, BYE, REFER, NOTIFY, MESSAGE, REGISTER, SUBSCRIBE, INFO")
            For Each kv In ModifiedHeaders
                Dim i = h.FindIndex(Function(x) x.StartsWith(kv.Key & ":", StringComparison.OrdinalIgnoreCase))
                If i >= 0 Then h(i) = kv.Key & ": " & kv.Value Else h.Add(kv.Key & ": " & kv.Value)
            Next
            h.AddRange(ExtensionHeaders)
            If body <> "" Then h.Add("Content-Type: " & contentType)
            h.Add("Content-Length: " & Encoding.UTF8.GetByteCount(body))
            Return firstLine & vbCrLf & String.Join(vbCrLf, h) & vbCrLf & vbCrLf & body
        End Function

        Private Sub Send(ByVal text As String, ByVal target As IPEndPoint)
            Dim b = Encoding.UTF8.GetBytes(text)
            If sock IsNot Nothing AndAlso target IsNot Nothing Then sock.Send(b, b.Length, target)
        End Sub

        ' Our audio offer or answer (the codecs added, those of the offer when answering). No RTP is sent.
        Private Function Sdp(ByVal s As SipSession, ByVal offer As String) As String
            Dim pts As New List(Of Integer)(AudioCodecs)
            Dim offered = Payloads(offer)
            If offered.Count > 0 AndAlso pts.Exists(Function(p) offered.Contains(p)) Then pts.RemoveAll(Function(p) Not offered.Contains(p))
            If pts.Count = 0 Then pts.Add(0)
            Dim sb As New StringBuilder()
            sb.Append("v=0" & vbCrLf & "o=- " & s.Id & " " & s.CSeq & " IN IP4 " & localIP & vbCrLf & "s=-" & vbCrLf & "c=IN IP4 " & localIP & vbCrLf & "t=0 0" & vbCrLf)
            sb.Append("m=audio " & (localPort + 2) & " RTP/AVP " & String.Join(" ", pts) & vbCrLf)
            For Each p In pts
                If CodecNames.ContainsKey(p) Then sb.Append("a=rtpmap:" & p & " " & CodecNames(p) & "/8000" & vbCrLf)
                If p = DtmfPayloadType Then sb.Append("a=rtpmap:" & p & " telephone-event/8000" & vbCrLf & "a=fmtp:" & p & " 0-15" & vbCrLf)
            Next
            sb.Append("a=" & s.Direction & vbCrLf)
            Return sb.ToString()
        End Function

        Private Function Authorization(ByVal challenge As SipMessage, ByVal method As String, ByVal uri As String) As String
            Dim proxy = challenge.StatusCode = 407
            Dim ch = challenge.Header(If(proxy, "Proxy-Authenticate", "WWW-Authenticate"))
            Dim realm = Param(ch, "realm"), nonce = Param(ch, "nonce"), opaque = Param(ch, "opaque")
            Dim ha1 = Md5Hex(authName & ":" & realm & ":" & password), ha2 = Md5Hex(method & ":" & uri)
            Dim v = If(proxy, "Proxy-Authorization", "Authorization") & ": Digest username=""" & authName & """, realm=""" & realm & """, nonce=""" & nonce & """, uri=""" & uri & """, algorithm=MD5"
            If Param(ch, "qop").Contains("auth") Then
                Dim cnonce = NewTag()
                v &= ", qop=auth, nc=00000001, cnonce=""" & cnonce & """, response=""" & Md5Hex(ha1 & ":" & nonce & ":00000001:" & cnonce & ":auth:" & ha2) & """"
            Else
                v &= ", response=""" & Md5Hex(ha1 & ":" & nonce & ":" & ha2) & """"
            End If
            If opaque <> "" Then v &= ", opaque=""" & opaque & """"
            Return v
        End Function

        ' --- small helpers ---
        Private Function NewVia() As String
            Return "SIP/2.0/UDP " & localIP & ":" & localPort & ";branch=z9hG4bK" & NewTag() & ";rport"
        End Function

        Private Function NewTag() As String
            Return rnd.Next(&H10000000, Integer.MaxValue).ToString("x")
        End Function

        Private Function ContactHdr() As String
            Return "<sip:" & user & "@" & localIP & ":" & localPort & ">"
        End Function

        Private Shared Function Payloads(ByVal sdp As String) As List(Of Integer)
            Dim r As New List(Of Integer)
            Dim m = Regex.Match(sdp, "^m=audio\s+\d+\s+\S+((?:[ \t]+\d+)+)", RegexOptions.Multiline)
            If m.Success Then r.AddRange(Array.ConvertAll(m.Groups(1).Value.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries), Function(x) CInt(x)))
            Return r
        End Function

        Private Shared Function CodecOf(ByVal sdp As String) As String
            Dim known = Payloads(sdp).FindAll(Function(x) CodecNames.ContainsKey(x))
            Return If(known.Count > 0, CodecNames(known(0)), "")
        End Function

        Private Shared Function TagOf(ByVal hdr As String) As String
            Return Regex.Match(hdr, ";\s*tag=([^;\s>]+)", RegexOptions.IgnoreCase).Groups(1).Value
        End Function

        Private Shared Function UriOf(ByVal hdr As String) As String
            If hdr.Contains("<") Then Return hdr.Substring(hdr.IndexOf("<"c) + 1).Split(">"c)(0)
            Return hdr.Split(";"c)(0).Trim()
        End Function

        Private Shared Function Param(ByVal hdr As String, ByVal name As String) As String
            Dim m = Regex.Match(hdr, "\b" & name & "\s*=\s*(?:""([^""]*)""|([^,\s]+))", RegexOptions.IgnoreCase)
            Return m.Groups(1).Value & m.Groups(2).Value
        End Function

        Private Shared Function Md5Hex(ByVal s As String) As String
            Using md = MD5.Create()
                Return BitConverter.ToString(md.ComputeHash(Encoding.UTF8.GetBytes(s))).Replace("-", "").ToLowerInvariant()
            End Using
        End Function
    End Class

    ' The engine's one connection point, for the source interface _DPortSIPCoreLibEvents.
    Friend Class SipConnectionPoint
        Implements IConnectionPoint

        Private ReadOnly container As IConnectionPointContainer
        Private ReadOnly advised As New Dictionary(Of Integer, _DPortSIPCoreLibEvents)
        Private lastCookie As Integer

        Public Sub New(ByVal container As IConnectionPointContainer)
            Me.container = container
        End Sub

        Public Function Sinks() As List(Of _DPortSIPCoreLibEvents)
            SyncLock advised
                Return New List(Of _DPortSIPCoreLibEvents)(advised.Values)
            End SyncLock
        End Function

        Public Sub Advise(ByVal pUnkSink As Object, ByRef pdwCookie As Integer) Implements IConnectionPoint.Advise
            SyncLock advised
                lastCookie += 1
                advised.Add(lastCookie, CType(pUnkSink, _DPortSIPCoreLibEvents))
                pdwCookie = lastCookie
            End SyncLock
        End Sub

        Public Sub Unadvise(ByVal dwCookie As Integer) Implements IConnectionPoint.Unadvise
            SyncLock advised
                ' An unknown cookie is ignored silently in this stub, because Dictionary.Remove
                ' just returns False. IConnectionPoint.Unadvise instead reports
                ' CONNECT_E_NOCONNECTION for a cookie that names no connection.
                advised.Remove(dwCookie)
            End SyncLock
        End Sub

        Public Sub GetConnectionInterface(ByRef pIID As Guid) Implements IConnectionPoint.GetConnectionInterface
            pIID = GetType(_DPortSIPCoreLibEvents).GUID
        End Sub

        Public Sub GetConnectionPointContainer(ByRef ppCPC As IConnectionPointContainer) Implements IConnectionPoint.GetConnectionPointContainer
            ppCPC = container
        End Sub

        Public Sub EnumConnections(ByRef ppEnum As IEnumConnections) Implements IConnectionPoint.EnumConnections
            ' EnumConnections throws NotImplementedException in this stub. IConnectionPoint
            ' defines it to return an enumerator of the currently advised sinks.
            Throw New NotImplementedException()
        End Sub
    End Class

    ' One SIP dialog (a call), by the session id that the control's callers use.
    Friend Class SipSession
        Public Id As Integer
        Public CallId As String
        Public IsUac As Boolean
        Public LocalTag As String
        Public LocalHdr As String      ' our From (or To) value, with our tag
        Public RemoteHdr As String     ' the peer's, with its tag once known
        Public RemoteTarget As String  ' request URI of requests in the dialog
        Public Hop As IPEndPoint       ' where requests of the dialog go
        Public CSeq As Integer
        Public Invite As SipMessage    ' the INVITE received (incoming call)
        Public InviteText As String    ' the last INVITE sent
        Public InviteVia As String
        Public InviteCSeq As Integer
        Public Direction As String = "sendrecv"
        Public Answered, Established, Cancelled, AuthTried, Responded As Boolean
    End Class

    ' A parsed SIP message: first line, headers (compact names expanded), body.
    Friend Class SipMessage
        Public Text As String = ""
        Public FirstLine As String = ""
        Public Body As String = ""
        Public Source As IPEndPoint
        Private ReadOnly lines As New List(Of KeyValuePair(Of String, String))
        Private Shared ReadOnly Compact As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"v", "Via"}, {"f", "From"}, {"t", "To"}, {"i", "Call-ID"}, {"m", "Contact"}, {"c", "Content-Type"}, {"l", "Content-Length"}, {"o", "Event"}}

        Public Shared Function Parse(ByVal text As String) As SipMessage
            Dim m As New SipMessage With {.Text = If(text, "")}
            Dim head = m.Text
            Dim cut = head.IndexOf(vbCrLf & vbCrLf)
            If cut >= 0 Then m.Body = head.Substring(cut + 4) : head = head.Substring(0, cut)
            Dim rows = head.Split({vbCrLf}, StringSplitOptions.None)
            m.FirstLine = rows(0)
            For i = 1 To rows.Length - 1
                Dim p = rows(i).IndexOf(":"c)
                If p <= 0 Then Continue For
                Dim name = rows(i).Substring(0, p).Trim()
                If Compact.ContainsKey(name) Then name = Compact(name)
                m.lines.Add(New KeyValuePair(Of String, String)(name, rows(i).Substring(p + 1).Trim()))
            Next
            Return m
        End Function

        Public Function Headers(ByVal name As String) As List(Of String)
            Return lines.FindAll(Function(kv) String.Equals(kv.Key, name, StringComparison.OrdinalIgnoreCase)).ConvertAll(Function(kv) kv.Value)
        End Function

        Public Function Header(ByVal name As String) As String
            Dim all = Headers(name)
            Return If(all.Count > 0, all(0), "")
        End Function

        Public ReadOnly Property IsRequest As Boolean
            Get
                Return Not FirstLine.StartsWith("SIP/")
            End Get
        End Property

        Public ReadOnly Property Method As String
            Get
                Return FirstLine.Split(" "c)(0)
            End Get
        End Property

        Public ReadOnly Property Uri As String
            Get
                Return FirstLine.Split(" "c)(1)
            End Get
        End Property

        Public ReadOnly Property StatusCode As Integer
            Get
                Return CInt(Val(FirstLine.Split(" "c)(1)))
            End Get
        End Property

        Public ReadOnly Property Reason As String
            Get
                Return String.Join(" ", FirstLine.Split(" "c).Skip(2))
            End Get
        End Property

        Public ReadOnly Property CallId As String
            Get
                Return Header("Call-ID")
            End Get
        End Property

        Public ReadOnly Property CSeqNumber As Integer
            Get
                Return CInt(Val(Header("CSeq")))
            End Get
        End Property

        Public ReadOnly Property CSeqMethod As String
            Get
                Return Header("CSeq").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault()
            End Get
        End Property
    End Class

End Namespace
