Imports System.IO

' The tests share the program's globals (modApplication), so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Shared plumbing of the tests: temp folders and programs started as a user starts them (mono under Xvfb).
Public Module TestHelpers

    Public ReadOnly Property BuildDir As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Public Function NewTempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "solvolio_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d & Path.DirectorySeparatorChar
    End Function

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

    Public Sub EndProcess(p As Process)
        Try
            If Not p.HasExited Then p.Kill()
            p.WaitForExit(5000)
        Catch
        End Try
    End Sub

End Module
