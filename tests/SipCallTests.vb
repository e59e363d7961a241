Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit

' The SIP call jobs end to end: the program's own SIP stack (started by MainForm.InitializeCommunications with
' protocol SIP) talks SIP over UDP to sipp (Debian package sip-tester) on 127.0.0.1.
Public Class SipCallTests

    Private Shared mainForm As MainForm

    ' Placing a call: Phone_Command DIAL reaches a sipp UAS, the call shows connected in Communications,
    ' Phone_Command CLEAR ends it with a BYE that sipp sees (sipp exits 0 only after BYE/200). With a second call
    ' on the next line, CLEAR ends the call that it is given.
    <Fact>
    Public Sub Sip_Dial_ConnectsToUas_AndClearSendsBye()
        Dim sippPort As Integer = FreeUdpPort(1)
        RunWithSipStack(sippPort,
            Sub(localPort)
                ' sipp starts after the stack: a sipp UAS aborts on the REGISTER that the stack sends at its start.
                Using sipp As New Sipp("-sn uas -m 2", sippPort)
                    modApplication.Phone_Command("DIAL", Nothing, "200")
                    Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Connected)
                    Assert.NotNull(call1)
                    Assert.True(call1.CallData.IamTheCaller)
                    Assert.Equal("200", call1.CallData.CTI_Caller)
                    Assert.Equal(AllCommunications.enumConnectionState.Connected, TabState(call1))

                    modApplication.Phone_Command("DIAL", Nothing, "201")
                    Dim call2 As AllCommunications.clsCommunication = Nothing
                    Assert.True(PumpUntil(Function()
                                              call2 = modApplication.Communications.colCommunications.Cast(Of AllCommunications.clsCommunication)().FirstOrDefault(Function(c) c IsNot call1 AndAlso c.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected)
                                              Return call2 IsNot Nothing
                                          End Function))
                    modApplication.Phone_Command("CLEAR", call1)
                    Assert.Equal(AllCommunications.enumConnectionState.Idle, call1.CallData.ConnectionState)
                    Assert.Equal(AllCommunications.enumConnectionState.Connected, call2.CallData.ConnectionState)
                    modApplication.Phone_Command("CLEAR", call2)
                    Assert.Equal(0, sipp.WaitExit())
                    Assert.DoesNotContain(call1, modApplication.Communications.colCommunications.Cast(Of Object))
                End Using
            End Sub)
    End Sub

    ' Call diversion by dialled codes (SIPDiversion): Apply with "direct" to a mobile number dials the external set
    ' code with the target and clears that call; Apply unchecked dials the reset code while a call is connected,
    ' and clears the code's call, not that one.
    <Fact>
    Public Sub Sip_Diversion_DialsTheCodesAndClearsOnlyTheirCalls()
        Dim sippPort As Integer = FreeUdpPort(1)
        Dim messages As String = IO.Path.Combine(TestHelpers.NewTempDir(), "messages.log")
        Dim sippSaw As Func(Of String, Integer) = Function(text) If(IO.File.Exists(messages), Split(IO.File.ReadAllText(messages), text).Length - 1, 0)
        RunWithSipStack(sippPort,
            Sub(localPort)
                Using sipp As New Sipp("-sn uas -m 3 -trace_msg -message_file " & messages, sippPort)
                    With modApplication.MainWindow
                        .Diversion_UserData.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Number = "01711234567",
                            .Attribute = AllPhoneBooks.enumAttribute.Mobile}, True)
                        .Diversion_chkDirect.Checked = True
                        PerformItemClick(.FeatureDiversionEditButtonApply)
                        Assert.True(PumpUntil(Function() sippSaw("BYE sip:") = 1))
                        Assert.Matches("INVITE sip:\*22\*\d+#@", IO.File.ReadAllText(messages))

                        modApplication.Phone_Command("DIAL", Nothing, "200")
                        Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Connected)
                        .Diversion_chkDirect.Checked = False
                        PerformItemClick(.FeatureDiversionEditButtonApply)
                        Assert.True(PumpUntil(Function() sippSaw("BYE sip:") = 2))
                        Assert.Contains("INVITE sip:#22#@", IO.File.ReadAllText(messages))
                        Assert.Equal(AllCommunications.enumConnectionState.Connected, call1.CallData.ConnectionState)
                        modApplication.Phone_Command("CLEAR", call1)
                        Assert.Equal(0, sipp.WaitExit())
                    End With
                End Using
            End Sub, Sub(s) s.SIPDiversion = True)
    End Sub

    ' An incoming call: sipp's INVITE shows an alerting call; Phone_Command ANSWER connects it (sipp's ACK),
    ' sipp's BYE makes it idle, and sipp exits 0 only when the whole call went through.
    <Fact>
    Public Sub Sip_IncomingCall_Alerts_AnswerConnects_ByeIdles()
        Dim sippPort As Integer = FreeUdpPort(1)
        RunWithSipStack(FreeUdpPort(1),
            Sub(localPort)
                Using sipp As New Sipp("-sn uac -s 100 -d 2000 -m 1 127.0.0.1:" & localPort, sippPort)
                    Dim call1 As AllCommunications.clsCommunication = WaitForCall(AllCommunications.enumConnectionState.Alerting)
                    Assert.NotNull(call1)
                    Assert.False(call1.CallData.IamTheCaller)
                    Assert.Equal(AllCommunications.enumConnectionState.Alerting, TabState(call1))

                    modApplication.Phone_Command("ANSWER", call1)
                    Assert.Same(call1, WaitForCall(AllCommunications.enumConnectionState.Connected))
                    Assert.Equal(AllCommunications.enumConnectionState.Connected, TabState(call1))
                    Assert.Equal(0, sipp.WaitExit())
                    Assert.True(PumpUntil(Function() call1.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle))
                    Assert.DoesNotContain(call1, modApplication.Communications.colCommunications.Cast(Of Object))
                End Using
            End Sub)
    End Sub

    ' WAP on (the DBC phone's features): the REGISTER that the stack sends at its start names the WAP host, here the
    ' registrar, in its Call-Info.
    <Fact>
    Public Sub Sip_Wap_RegisterNamesTheWapHost()
        Using registrar As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            RunWithSipStack(CType(registrar.Client.LocalEndPoint, IPEndPoint).Port,
                Sub(localPort)
                    Dim received As Threading.Tasks.Task(Of UdpReceiveResult) = registrar.ReceiveAsync()
                    Assert.True(PumpUntil(Function() received.IsCompleted))
                    Dim register As String = System.Text.Encoding.UTF8.GetString(received.Result.Buffer)
                    Assert.StartsWith("REGISTER ", register)
                    Assert.Contains("Call-Info: <wap://127.0.0.1:" & modApplication.SettingsBS.WAPPortLocal & ">", register)
                End Sub, Sub(s) s.WAP = True)
        End Using
    End Sub

    ' The SIP helper's UDP client: when "CloseMe" has ended its receive thread, the next send starts a new one, so
    ' the send reports no error and the answer to it is read.
    <Fact>
    Public Sub SipHelperUdp_SendAfterCloseMe_ReadsTheAnswer()
        Dim udp As New clsUDP2
        Dim errors As New List(Of String), received As New List(Of String)
        AddHandler udp.Sock_Error, Sub(d) errors.Add(d)
        AddHandler udp.DataArrival, Sub(d, a) received.Add(d)
        Using peer As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            peer.Client.ReceiveTimeout = 5000
            Dim port As Integer = CType(peer.Client.LocalEndPoint, IPEndPoint).Port
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            For Each answer As String In {"CloseMe", "hello"}
                udp.UDP_Send("127.0.0.1", port, "OPTIONS")
                peer.Receive(from)
                peer.Send(System.Text.Encoding.UTF8.GetBytes(answer), answer.Length, from)
                Assert.True(PumpUntil(Function() received.Contains(answer), 5), answer)
                Thread.Sleep(300) ' the thread ends after it has passed on "CloseMe"
            Next
            Assert.Empty(errors)
        End Using
        udp.CloseSock()
    End Sub

    ' Starts the SIP stack as the Connect button does (protocol SIP, registrar 127.0.0.1:registrarPort), runs
    ' body with the program's local SIP port, then disconnects and puts the globals back.
    Friend Shared Sub RunWithSipStack(ByVal registrarPort As Integer, ByVal body As Action(Of Integer), Optional ByVal settings As Action(Of clsStructINISettings) = Nothing)
        Dim oldContext As SynchronizationContext = SynchronizationContext.Current
        Dim oldSettings As clsStructINISettings = modApplication.SettingsBS
        Dim oldProtocol As Integer = modApplication.protocolvar
        Dim oldMain As MainForm = modApplication.MainWindow
        Dim oldComms As AllCommunications = modApplication.Communications
        Dim oldDevice As clsStrucDevice = modApplication.gDevice
        Dim oldBooks As AllPhoneBooks = modApplication.Books
        Dim oldBuddies As AllBuddies = modApplication.Buddies
        Dim oldBuddy As AllBuddies.strucBuddy = modApplication.gBuddy
        Dim oldSIP As clsSIP2 = modApplication.goSIP
        Dim oldTSAPI As clsTSAPI = modApplication.goTSAPI
        Dim oldInfo As strucConnectInfo = modApplication.ConnectInfo
        ' SIP events come on the thread that created the SIP control; this thread pumps them (DoEvents).
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim localPort As Integer = FreeUdpPort(2)
        Try
            modApplication.SettingsBS = New clsStructINISettings With {.devicevar = "100", .SIPRegistrar = "127.0.0.1",
                .SIPPortRegistrar = registrarPort, .SIPLocalPort = localPort, .Jabra = False}
            modApplication.protocolvar = enumProtocol.SIP
            ' The global objects that MainApplication creates at start.
            modApplication.Books = New AllPhoneBooks
            modApplication.Buddies = New AllBuddies
            modApplication.Communications = New AllCommunications
            modApplication.gDevice = New clsStrucDevice
            modApplication.gBuddy = New AllBuddies.strucBuddy
            ' One main window for all tests: disposing it ends the process (Main_Disposed).
            If mainForm Is Nothing Then mainForm = New MainForm
            modApplication.MainWindow = mainForm
            ' The BS server session is done (InitializeCommunications connects only after it).
            modApplication.ConnectInfo = New strucConnectInfo With {.BSServerconnected = True}
            If settings IsNot Nothing Then settings(modApplication.SettingsBS)

            modApplication.MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
            Assert.NotNull(modApplication.goSIP)
            Assert.True(modApplication.ConnectInfo.SIPConnected)
            Assert.True(modApplication.ConnectInfo.AllConnected)

            body(localPort)
        Finally
            Try
                modApplication.MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
            Catch
            End Try
            modApplication.AutoStart_Timer.Stop()
            modApplication.goSIP = oldSIP
            modApplication.goTSAPI = oldTSAPI
            modApplication.SettingsBS = oldSettings
            modApplication.protocolvar = oldProtocol
            modApplication.MainWindow = oldMain
            modApplication.Communications = oldComms
            modApplication.gDevice = oldDevice
            modApplication.Books = oldBooks
            modApplication.Buddies = oldBuddies
            modApplication.gBuddy = oldBuddy
            modApplication.ConnectInfo = oldInfo
            SynchronizationContext.SetSynchronizationContext(oldContext)
        End Try
    End Sub

    ' Pumps the SIP events until a call of the program is in the given state (at most 10 s).
    Friend Shared Function WaitForCall(ByVal state As AllCommunications.enumConnectionState) As AllCommunications.clsCommunication
        Dim found As AllCommunications.clsCommunication = Nothing
        PumpUntil(Function()
                      found = modApplication.Communications.colCommunications.Cast(Of AllCommunications.clsCommunication)().FirstOrDefault(Function(c) c.CallData.ConnectionState = state)
                      Return found IsNot Nothing
                  End Function)
        Return found
    End Function

    ' The state the call's tab shows.
    Private Shared Function TabState(ByVal c As AllCommunications.clsCommunication) As AllCommunications.enumConnectionState
        Return CType(c.Tab.Tag, strucButtonTag).ConnectionState
    End Function

    ' sipp on 127.0.0.1, started by the test, ended by its pid.
    Friend NotInheritable Class Sipp
        Implements IDisposable

        Private ReadOnly proc As Process
        Private ReadOnly dir As String = TestHelpers.NewTempDir()

        Public Sub New(ByVal args As String, ByVal port As Integer)
            Dim psi As New ProcessStartInfo("sipp", "-i 127.0.0.1 -p " & port & " -mp " & FreeUdpPort(4) & " -nostdin -timeout 20s " & args)
            psi.WorkingDirectory = dir
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            proc = Process.Start(psi)
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
            ' Ready once it holds its port.
            PumpUntil(Function()
                          Try
                              Using New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
                              End Using
                              Return proc.HasExited
                          Catch
                              Return True
                          End Try
                      End Function, 5)
        End Sub

        ' Pumps the program's SIP events while sipp runs to its end; its exit code (-1: still running after 15 s).
        Public Function WaitExit() As Integer
            Return If(PumpUntil(Function() proc.HasExited, 15), proc.ExitCode, -1)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            TestHelpers.EndProcess(proc)
            IO.Directory.Delete(dir, True)
        End Sub
    End Class

End Class
