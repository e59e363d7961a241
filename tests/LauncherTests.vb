' Runs the launcher in a temporary folder that holds a current file and a Download_ copy of it,
' then checks that the copy took the file's place and that the old content was set aside.
Imports System.IO
Imports Xunit

Public Class LauncherTests

    ' The launcher's job as a user runs it: a downloaded file replaces the current one, the old one is kept aside.
    <Fact>
    Public Sub Launcher_ReplacesDownloadedFile_AndKeepsTheOldOne()
        Dim dir As String = TestHelpers.NewTempDir()
        File.Copy(Path.Combine(TestHelpers.BuildDir, "SolvoLio_Boot.exe"), Path.Combine(dir, "SolvoLio_Boot.exe"))
        File.WriteAllText(Path.Combine(dir, "x.dat"), "old")
        File.WriteAllText(Path.Combine(dir, "Download_x.dat"), "new")

        Dim p As Process = TestHelpers.StartProgram(Path.Combine(dir, "SolvoLio_Boot.exe"), "", dir)
        Try
            Dim deadline As DateTime = Now.AddSeconds(20)
            ' Polls every 200 ms until x.dat exists and reads "new", or until the 20-second
            ' deadline passes; the asserts below report any failure.
            Do While Now < deadline AndAlso Not (File.Exists(Path.Combine(dir, "x.dat")) AndAlso File.ReadAllText(Path.Combine(dir, "x.dat")) = "new")
                Threading.Thread.Sleep(200)
            Loop
            Assert.Equal("new", File.ReadAllText(Path.Combine(dir, "x.dat")))
            Assert.False(File.Exists(Path.Combine(dir, "Download_x.dat")))
            Dim kept() As String = Directory.GetFiles(dir, "x.dat_*")
            Assert.Single(kept)
            ' The old file is kept under its name, followed by an underscore and exactly 14
            ' digits.
            Assert.Matches("^x\.dat_\d{14}$", Path.GetFileName(kept(0)))
            Assert.Equal("old", File.ReadAllText(kept(0)))
        Finally
            ' Ends the launcher even when an assert fails, so no process outlives the test.
            TestHelpers.EndProcess(p)
        End Try
    End Sub

End Class
