Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' Rules the jobs rest on: the protocol dispatch of the call commands, the number preparation, the
' settings files, and the general helpers (version compare, encoding, single-instance check).
Public Class RulesTests

    ' Phone_Command hands a call command to the dispatcher of protocolvar: each path is observed at
    ' the object it reaches (SIP control, TAPI 2 line, TAPI 3 address, the BS-server socket of TSAPI).
    <Fact>
    Public Sub PhoneCommand_DispatchesByProtocol()
        Dim dir As String = TestHelpers.NewTempDir()
        Dim oldSettings As clsStructINISettings = SettingsBS, oldData As String = appPathData, oldTrace As TraceForm = TraceWindow
        Dim oldProtocol As Integer = protocolvar, oldComms As AllCommunications = Communications
        Dim sipServer As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        Try
            SettingsBS = New clsStructINISettings With {.TraceOn = True, .devicevar = "100", .servernamevar = "127.0.0.1", .SIPRegistrar = "127.0.0.1"}
            appPathData = dir
            TraceWindow = Nothing
            Communications = New AllCommunications

            ' A missing protocol object: the failure is logged, nothing is thrown.
            protocolvar = enumProtocol.SIP
            goSIP = Nothing
            Phone_Command("DIAL", Nothing, "200")
            Assert.Contains("Phone_Command DIAL failed", File.ReadAllText(dir & "SolvoLioLog.txt"))

            ' SIP: the SIP control sends the INVITE to the registrar (a socket of the test).
            SettingsBS.SIPPortRegistrar = CType(sipServer.Client.LocalEndPoint, IPEndPoint).Port
            SettingsBS.SIPLocalPort = FreeUdpPort()
            goSIP = New clsSIP2
            goSIP.Initialize()
            Phone_Command("DIAL", Nothing, "200")
            sipServer.Client.ReceiveTimeout = 5000
            Dim invite As String = Text.Encoding.UTF8.GetString(sipServer.Receive(New IPEndPoint(IPAddress.Any, 0)))
            Assert.StartsWith("INVITE sip:200@127.0.0.1", invite)

            ' TAPI (modem check box): the number is dialled on the opened TAPI line; an alerting
            ' communication is the one ANSWER works on.
            protocolvar = enumProtocol.TAPI
            goTSAPI = New clsTSAPI
            goTAPIModem = New clsTAPIModem With {.Manager = New JulMar.Atapi.TapiManager}
            Assert.True(goTAPIModem.Initialize("TAPI Line 1"))
            Dim events As New Concurrent.ConcurrentQueue(Of JulMar.Atapi.CallStateEventArgs)
            AddHandler goTAPIModem.Manager.CallStateChanged, Sub(s, e) events.Enqueue(e)
            Phone_Command("DIAL", Nothing, "0123")
            Dim connected As JulMar.Atapi.CallStateEventArgs = WaitFor(events, Function(e) e.Call.CalledId = "0123" AndAlso e.CallState = JulMar.Atapi.CallState.Connected)
            Assert.Equal("0123", Communications.LastDialedNumber)
            Dim ringing As New AllCommunications.clsCommunication
            ringing.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
            ringing.CallData.TAPI_CallControl = connected
            Communications.colCommunications.Add(ringing)
            Dim old As JulMar.Atapi.CallStateEventArgs = Nothing
            While events.TryDequeue(old) : End While
            Phone_Command("ANSWER", ringing)
            WaitFor(events, Function(e) e.Call Is connected.Call AndAlso e.CallState = JulMar.Atapi.CallState.Connected)
            Communications.colCommunications.Remove(1)

            ' TAPI 3 (CTI_TAPI): the call is created on the TAPI 3 address for the number.
            protocolvar = enumProtocol.CTI_TAPI
            goTAPI = New clsTAPI
            Assert.Equal(-1, goTAPI.initializeTAPI3())
            Phone_Command("DIAL", Nothing, "0456")
            Assert.Equal("0456", CType(goTAPI.gobjcall, TAPI3Lib.ITCallInfo).CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLEDIDNAME))

            ' TSAPI through the BS server: CALLMAKECALL goes out on the server socket.
            protocolvar = enumProtocol.TSAPI
            SettingsBS.ControlViaBSServer = True
            strResponseKey = "KEY"
            BSInvokeID = 41
            listener.Start()
            Dim client As New TcpClient()
            client.Connect(IPAddress.Loopback, CType(listener.LocalEndpoint, IPEndPoint).Port)
            Using server As TcpClient = listener.AcceptTcpClient()
                oTCPConnection = New clsTCPConnection With {.isFinalizing = True}
                oTCPConnection.SocketClient = New clsSocketClient(client)
                Phone_Command("DIAL", Nothing, "0789")
                server.ReceiveTimeout = 5000
                Dim line As New Text.StringBuilder
                Dim b As Integer = server.GetStream.ReadByte()
                While b >= 0 AndAlso b <> 13
                    line.Append(ChrW(b))
                    b = server.GetStream.ReadByte()
                End While
                Assert.Equal("CALLMAKECALL,KEY,100,127.0.0.1,42,0789", line.ToString)
                oTCPConnection.Dispose()
            End Using
        Finally
            If goSIP IsNot Nothing Then goSIP.Shutdown()
            sipServer.Close()
            listener.Stop()
            goSIP = Nothing : goTAPI = Nothing : goTAPIModem = Nothing : goTSAPI = Nothing : gDevice = Nothing : oTCPConnection = Nothing
            strResponseKey = "" : BSInvokeID = 0
            SettingsBS = oldSettings : appPathData = oldData : TraceWindow = oldTrace : protocolvar = oldProtocol : Communications = oldComms
        End Try
    End Sub

    ' Number preparation: separators go, "+cc" becomes national or international form, external
    ' numbers get the line access code; internal numbers, SIP and IP addresses stay as they are.
    <Fact>
    Public Sub PrepareNumber_Rules()
        Dim oldSettings As clsStructINISettings = SettingsBS
        Try
            SettingsBS = New clsStructINISettings With {.strCountryCode = "+49", .strLineAccess = "0", .intMaxDigitInternalNumber = 5}
            Assert.Equal("12", prepare_number("12"))
            Assert.Equal("00894711", prepare_number("+49 (0)89 4711"))
            Assert.Equal("000431234567", prepare_number("+43 1 234567"))
            Assert.Equal("003012345", prepare_number("", New AllPhoneBooks.strucPhonebookData With {.Number = "030/1234-5"}))
            Assert.Equal("0301234567", prepare_number("030 1234567", New AllPhoneBooks.strucPhonebookData With {.Attribute = AllPhoneBooks.enumAttribute.Intern}))
            Assert.Equal("127.0.0.5", prepare_number(" 127.0.0.5 "))
            Assert.Equal("sip:a@b", prepare_number("sip:a@b"))

            Assert.Equal("0894711", prepare_cutaccesscode("00894711", False, ""))
            Assert.Equal("0894711", prepare_cutaccesscode(" 00894711 ", True, ""))
            Assert.Equal("012", prepare_cutaccesscode("012", False, ""))
            Assert.Equal("%00894711", prepare_cutaccesscode("%00894711", False, "%"))
        Finally
            SettingsBS = oldSettings
        End Try
    End Sub

    ' The settings file: write_ini and read_ini_BS bring back plain fields, arrays, lists, the
    ' protocol, a phone-book definition and the WIBU line; the boot file keeps the start values.
    <Fact>
    Public Sub Settings_WriteAndReadBack()
        Dim dir As String = TestHelpers.NewTempDir()
        Dim oldSettings As clsStructINISettings = SettingsBS, oldData As String = appPathData, oldBooks As AllPhoneBooks = Books
        Dim oldProtocol As Integer = protocolvar
        Try
            appPathData = dir
            SettingsBS = New clsStructINISettings With {.devicevar = "4711", .intMaxDigitInternalNumber = 4, .ACDvar = True, .WIBUvar = True,
                                                         .Feature = EnumFeature.POWERDIALER Or EnumFeature.OTHER3}
            SettingsBS.journalcolwidthvar(3) = 77
            SettingsBS.arrlstBLF.AddRange({"a", "b"})
            protocolvar = enumProtocol.SIP
            Books = New AllPhoneBooks
            Books.colPhonebooks.Add(New AllPhoneBooks.strucPhonebook With {.Name = "Kunden", .DataSource = AllPhoneBooks.enumDataSource.File, .FileName = "kunden.txt", .Speech = True, .Active = False})
            write_ini(False)

            Dim bytes() As Byte = File.ReadAllBytes(dir & "SolvoLio.ini")
            Assert.Equal({CByte(&HFF), CByte(&HFE)}, {bytes(0), bytes(1)})
            Assert.Contains(vbCrLf & "WIBU=yes" & vbCrLf, File.ReadAllText(dir & "SolvoLio.ini"))

            Books = Nothing
            protocolvar = 0
            colPhonebooksToBeInitialize.Clear()
            SettingsBS = New clsStructINISettings
            read_ini_BS("SolvoLio.ini", False, False)
            Assert.Equal("4711", SettingsBS.devicevar)
            Assert.Equal(4, SettingsBS.intMaxDigitInternalNumber)
            Assert.True(SettingsBS.ACDvar)
            Assert.True(SettingsBS.WIBUvar)
            Assert.False(SettingsBS.WIBUExclusivevar)
            Assert.Equal(EnumFeature.POWERDIALER Or EnumFeature.OTHER3, SettingsBS.Feature)
            Assert.Equal(77, SettingsBS.journalcolwidthvar(3))
            Assert.Equal({"a", "b"}, SettingsBS.arrlstBLF.ToArray)
            Assert.Equal(CInt(enumProtocol.SIP), protocolvar)
            Assert.Equal(1, colPhonebooksToBeInitialize.Count)
            Dim book As AllPhoneBooks.strucPhonebook = colPhonebooksToBeInitialize(1)
            Assert.Equal("Kunden", book.Name)
            Assert.Equal(AllPhoneBooks.enumDataSource.File, book.DataSource)
            Assert.Equal("kunden.txt", book.FileName)
            Assert.True(book.Speech)
            Assert.False(book.Active)

            write_ini_boot(New clsStructINISettings With {.devicevar = "4712", .BSServerNamevar = "127.0.0.1", .servernamevar = "tsrv", .LogonPassword = "pw"})
            SettingsBS = New clsStructINISettings
            read_ini_boot_BS("SolvoLio_Boot.ini")
            Assert.Equal({"4712", "127.0.0.1", "tsrv", "pw"}, {SettingsBS.devicevar, SettingsBS.BSServerNamevar, SettingsBS.servernamevar, SettingsBS.LogonPassword})
        Finally
            colPhonebooksToBeInitialize.Clear()
            SettingsBS = oldSettings : appPathData = oldData : Books = oldBooks : protocolvar = oldProtocol
        End Try
    End Sub

    ' Update check: versions compare part by part as numbers, missing parts count as 0.
    <Fact>
    Public Sub CompareVersion_NumericParts()
        Assert.Equal(1, clsGeneral.CompareVersion1IsBigger("2.1.0.10", "2.1.0.9"))
        Assert.Equal(-1, clsGeneral.CompareVersion1IsBigger("1.9", "2.0"))
        Assert.Equal(0, clsGeneral.CompareVersion1IsBigger("2.1", "2.1.0.0"))
        Assert.Equal(-1, clsGeneral.CompareVersion1IsBigger("2.1", "2.1.0.1"))
    End Sub

    ' Keyed text encoding of the server handshake, the ENCRYPT lines and the passwords.
    <Fact>
    Public Sub Encoding_RoundTrips()
        Dim text As String = "Geheim, 123 äöü"
        Dim coded As String = clsGeneral.encrypt(text)
        Assert.NotEqual(text, coded)
        Assert.DoesNotContain(",", coded)
        Assert.Equal(text, clsGeneral.decrypt(coded))
        Dim pw As String = clsGeneral.leRA3(text, "KEY01")
        Assert.Equal(text, clsGeneral.ldRA3(pw, "KEY01"))
        Assert.NotEqual(coded, pw)
        Assert.NotEqual(text, clsGeneral.ldRA3(pw, "KEY02"))
    End Sub

    ' Single-instance check (ProcessFindOthers, which ProcessIsMyProcessWithSameUserAlreadyRunning asks
    ' for the program's own file; the runner's test domain has no entry assembly): another running
    ' copy of a program file is found by its pid, this process never; once ended it is gone.
    <Fact>
    Public Sub SingleInstance_FindsOtherCopy()
        Const exe As String = "SolvoLio_Boot.exe"
        Dim dir As String = TestHelpers.NewTempDir()
        File.Copy(Path.Combine(TestHelpers.BuildDir, exe), dir & exe)
        Dim p As Process = TestHelpers.StartProgram(dir & exe, "", dir)
        Try
            Dim deadline As DateTime = Now.AddSeconds(10)
            Do Until clsGeneral.ProcessFindOthers(exe, True).Exists(Function(o) o.Id = p.Id) OrElse Now > deadline
                Threading.Thread.Sleep(100)
            Loop
            Assert.Contains(p.Id, Pids(clsGeneral.ProcessFindOthers(exe, True)))
            Assert.Contains(p.Id, Pids(clsGeneral.ProcessFindOthers(exe.ToLower, False)))
            Assert.DoesNotContain(p.Id, Pids(clsGeneral.ProcessFindOthers("SolvoLio.exe", False)))
            Dim self As String = Path.GetFileName(Environment.GetCommandLineArgs()(0))
            Assert.DoesNotContain(Process.GetCurrentProcess.Id, Pids(clsGeneral.ProcessFindOthers(self, False)))
        Finally
            TestHelpers.EndProcess(p)
        End Try
        Assert.DoesNotContain(p.Id, Pids(clsGeneral.ProcessFindOthers(exe, False)))
    End Sub

    Private Shared Function Pids(list As List(Of Process)) As List(Of Integer)
        Return list.ConvertAll(Function(o) o.Id)
    End Function

    Private Shared Function WaitFor(Of T)(q As Concurrent.ConcurrentQueue(Of T), match As Func(Of T, Boolean)) As T
        Dim deadline As DateTime = Now.AddSeconds(5)
        Dim item As T = Nothing
        Do While Now < deadline
            If q.TryDequeue(item) Then
                If match(item) Then Return item
            Else
                Threading.Thread.Sleep(20)
            End If
        Loop
        Throw New Xunit.Sdk.XunitException("expected event did not come")
    End Function

End Class
