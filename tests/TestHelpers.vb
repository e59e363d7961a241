Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports SolvoLio

' The tests share the program's globals (modApplication), so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Shared plumbing of the tests: temp folders and programs started as a user starts them (mono under Xvfb).
Public Module TestHelpers

    Public ReadOnly Property BuildDir As String
        Get
            Return Path.GetDirectoryName(GetType(TestHelpers).Assembly.Location)
        End Get
    End Property

    Public Function NewTempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "solvolio_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d & Path.DirectorySeparatorChar
    End Function

    ' The first line of the last request that Serve read.
    Public ServedRequestLine As String

    ' A server on the listener, on a background thread: it reads each request's head and hands the connection to
    ' answer, until the listener is stopped.
    Public Sub Serve(ByVal listener As TcpListener, ByVal answer As Action(Of NetworkStream))
        listener.Start()
        Dim server As New Thread(Sub()
                                     Try
                                         Do
                                             Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                                                 Dim reader As New StreamReader(stream)
                                                 ServedRequestLine = reader.ReadLine()
                                                 Do While reader.ReadLine() <> ""
                                                 Loop
                                                 answer(stream)
                                             End Using
                                         Loop
                                     Catch
                                         ' The listener was stopped.
                                     End Try
                                 End Sub) With {.IsBackground = True}
        server.Start()
    End Sub

    Public Function StartProgram(exe As String, args As String, workDir As String) As Process
        Dim psi As New ProcessStartInfo()
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            psi.FileName = "mono"
            psi.Arguments = """" & exe & """ " & args
        Else
            psi.FileName = exe
            psi.Arguments = args
        End If
        psi.WorkingDirectory = workDir
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    ' The global objects, language texts and main window, as the start routine (modMain.MainApplication)
    ' creates them once the settings are set. The window is never shown nor disposed (its Disposed ends the process).
    Public Sub CreateProgramObjects()
        ' The program folder (language table SolvoLio.rc), as in the program's own domain.
        appPath = BuildDir & Path.DirectorySeparatorChar
        AutoStart_Timer.Stop() ' an earlier test's disconnect starts the automatic connect; no test wants its ticks
        Books = New AllPhoneBooks
        Buddies = New AllBuddies
        Communications = New AllCommunications
        gDevice = New clsStrucDevice
        gBuddy = New AllBuddies.strucBuddy
        If SettingsBS.resvar = 99 Then SettingsBS.resvar = clsGeneral.LanguageDefault()
        read_resource()
        MainWindow = New MainForm
    End Sub

    Public Sub EndProcess(p As Process)
        Try
            If Not p.HasExited Then p.Kill()
            p.WaitForExit(5000)
        Catch
        End Try
    End Sub

    ' Pumps the events of this thread (the program's windows and controls) until done() holds, at most seconds long.
    Public Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim deadline As DateTime = Now.AddSeconds(seconds)
        Do
            AutoStart_Timer.Stop() ' as in CreateProgramObjects: a tick would connect again and can stop the run on a message box
            Application.DoEvents()
            If done() Then Return True
            Thread.Sleep(20)
        Loop While Now < deadline
        Return False
    End Function

    ' A UDP port on 127.0.0.1 that is free together with the (count - 1) ports above it.
    Public Function FreeUdpPort(Optional ByVal count As Integer = 1) As Integer
        Do
            Dim first As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim port As Integer = CType(first.Client.LocalEndPoint, IPEndPoint).Port
            Dim held As New List(Of UdpClient) From {first}
            Try
                For i As Integer = 1 To count - 1
                    held.Add(New UdpClient(New IPEndPoint(IPAddress.Any, port + i)))
                Next
                Return port
            Catch
            Finally
                For Each u As UdpClient In held
                    u.Close()
                Next
            End Try
        Loop
    End Function

End Module
