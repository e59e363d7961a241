Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit

' The start job (the program started as a user starts it), its single-instance rule (Splash.New), and the
' settings round trip of the Preferences dialog (OK writes SolvoLio.ini, the next start reads it).
Public Class StartAndSettingsTests

    ' Tracing on (log_add writes SolvoLioLog.txt into the data folder); device and servers on this machine.
    Private Const IniText As String = "TraceOn=yes" & vbCrLf & "TraceTimes=yes" & vbCrLf & "devicevar=201" & vbCrLf &
        "servernamevar=127.0.0.1" & vbCrLf & "BSServerNamevar=127.0.0.1" & vbCrLf

    ' A new folder with the built program (as exeName), its libraries, language table and a SolvoLio.ini.
    Friend Shared Function CopyProgram(exeName As String) As String
        Dim dir As String = TestHelpers.NewTempDir()
        For Each f As String In Directory.GetFiles(TestHelpers.BuildDir)
            Dim name As String = Path.GetFileName(f)
            If name = "SolvoLio.exe" Then
                File.Copy(f, dir & exeName)
            ElseIf name = "SolvoLio.exe.config" Then
                File.Copy(f, dir & exeName & ".config")
            ElseIf name = "SolvoLio.rc" OrElse (name.EndsWith(".dll") AndAlso Not name.StartsWith("xunit") AndAlso name <> "SolvoLio.Tests.dll") Then
                File.Copy(f, dir & name)
            End If
        Next
        File.WriteAllText(dir & "SolvoLio.ini", IniText)
        Return dir
    End Function

    ' Starts the program like TestHelpers.StartProgram, with home as the user's folder (HOME).
    Private Shared Function StartAsUser(exe As String, args As String, dir As String, home As String) As Process
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & args)
        psi.WorkingDirectory = dir
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        Return Process.Start(psi)
    End Function

    Private Shared Function ReadLog(file As String) As String
        Try
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete), sr As New StreamReader(fs)
                Return sr.ReadToEnd()
            End Using
        Catch
            Return ""
        End Try
    End Function

    Private Shared Function WaitForLog(file As String, text As String, seconds As Integer) As Boolean
        Dim deadline As DateTime = Now.AddSeconds(seconds)
        Do Until ReadLog(file).Contains(text)
            If Now > deadline Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    ' The start job: /LOCAL keeps the data next to the program; the settings are read, the main window is shown
    ' and Initiate_MainForm runs to its end.
    <Fact>
    Public Sub Start_Local_ShowsTheMainWindow_AndFinishesStartUp()
        Dim dir As String = CopyProgram("SolvoLio.exe")
        Dim p As Process = TestHelpers.StartProgram(dir & "SolvoLio.exe", "/LOCAL", dir)
        Try
            Dim ok As Boolean = WaitForLog(dir & "SolvoLioLog.txt", "Start-up finished", 25)
            Dim log As String = ReadLog(dir & "SolvoLioLog.txt")
            Assert.True(ok, "no 'Start-up finished' in the log:" & vbCrLf & log)
            Assert.Contains("Settings read from " & dir & "SolvoLio.ini", log)
            Assert.Contains("data in " & dir & ",", log)
            Assert.Contains("Start: main window shown", log)
            Assert.Contains("Start-up: Initiate_MainForm done", log)
            Assert.DoesNotContain("did not complete", log)
            Assert.False(p.HasExited)
        Finally
            TestHelpers.EndProcess(p)
        End Try
    End Sub

    ' Single instance: alone, a start without switch runs (data in the user's folder); a second one of the same
    ' user quits at once; /FORCED ends the first and runs. The copy has a name of its own, so that only this
    ' test's processes are found and ended.
    <Fact>
    Public Sub SecondStart_WithoutSwitch_Quits_AndForcedEndsTheFirst()
        Dim exeName As String = "SolvoLio_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".exe"
        Dim dir As String = CopyProgram(exeName)
        Dim home As String = TestHelpers.NewTempDir()
        Dim data As String = Path.Combine(home, ".config", "SolvoLio") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(data)
        File.WriteAllText(data & "SolvoLio.ini", IniText)
        Dim first As Process = StartAsUser(dir & exeName, "", dir, home)
        Dim second As Process = Nothing
        Dim forced As Process = Nothing
        Try
            Assert.True(WaitForLog(data & "SolvoLioLog.txt", "Start-up finished", 20), "first start did not run")

            second = StartAsUser(dir & exeName, "", dir, home)
            Assert.True(second.WaitForExit(10000), "second start did not quit")
            Assert.Equal(0, second.ExitCode)
            Assert.False(first.HasExited)

            forced = StartAsUser(dir & exeName, "/FORCED", dir, home)
            Assert.True(first.WaitForExit(10000), "/FORCED did not end the first")
            Assert.True(WaitForLog(dir & "SolvoLioLog.txt", "Start-up finished", 20), "/FORCED start did not run")
            Assert.False(forced.HasExited)
        Finally
            For Each p As Process In {forced, second, first}
                If p IsNot Nothing Then TestHelpers.EndProcess(p)
            Next
        End Try
    End Sub

    ' Preferences: a field on two pages changed, OK writes SolvoLio.ini (UTF-16); reading it as the
    ' next start does gives the values back, and the dialog opened again shows them.
    <Fact>
    Public Sub Preferences_OK_WritesTheIni_AndTheNextStartReadsItBack()
        Dim savedData As String = appPathData
        Dim savedAppPath As String = appPath
        Dim savedSettings As clsStructINISettings = SettingsBS
        Dim savedProtocol As Integer = protocolvar
        Dim data As String = TestHelpers.NewTempDir()
        Try
            appPathData = data
            ' The program folder (language table SolvoLio.rc), as in the program's own domain.
            appPath = TestHelpers.BuildDir & Path.DirectorySeparatorChar
            SettingsBS = New clsStructINISettings
            SettingsBS.resvar = 0
            read_resource()
            ' The global objects and the main window, as modMain.MainApplication creates them.
            Books = New AllPhoneBooks
            Buddies = New AllBuddies
            Communications = New AllCommunications
            gDevice = New clsStrucDevice
            gBuddy = New AllBuddies.strucBuddy
            oTCPConnection = New clsTCPConnection
            MainWindow = New MainForm

            OpenPropertiesWindow()
            PropertiesWindow.SelectNodeWithTag("NUMBERINGPLAN")
            PropertiesWindow.Numberingplan_txtArea.Text = "30"
            PropertiesWindow.SelectNodeWithTag("PHONE")
            PropertiesWindow.Phone_txtEmail.Text = "x@example.invalid"
            ' Buddies > allow: the superuser password, answered in the dialog, unlocks the options' ticks.
            SettingsBS.blfmasterpasswordvar = "test"
            Dim answer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler answer.Tick, Sub()
                                        For Each f As PasswordForm In Application.OpenForms.OfType(Of PasswordForm)().ToList()
                                            answer.Stop() : f.txtPassword.Text = "test" : f.cmdOK.PerformClick()
                                        Next
                                    End Sub
            PropertiesWindow.SelectNodeWithTag("BUDDY")
            PropertiesWindow.Buddy_cmdAllow.PerformClick()
            Assert.False(PropertiesWindow.Buddy_GridGeneral.Rows(1).Cells(0).ReadOnly)
            PropertiesWindow.Buddy_GridGeneral.Rows(1).Cells(0).Value = True
            ' With no state chosen in the state box, the icon box's tick redraws the sample all the same.
            PropertiesWindow.Buddy_cboState.SelectedIndex = -1
            PropertiesWindow.Buddy_chkUseIcon.Checked = Not PropertiesWindow.Buddy_chkUseIcon.Checked
            ' Profile > add: the new profile's dates are today's, as the profile file holds them.
            PropertiesWindow.SelectNodeWithTag("PROFILE")
            PropertiesWindow.AddNewProfileToolStripMenuItem.PerformClick()
            ' Remove: the profile that moves into the removed one's row shows, and keeps, its own data.
            With PropertiesWindow
                .Profile_txtProfileName.Text = "Temp A"
                .AddNewProfileToolStripMenuItem.PerformClick()
                .Profile_txtProfileName.Text = "Temp B"
                .Profile_lviewProfiles.Items(0).Selected = True
                .RemoveProfileToolStripMenuItem.PerformClick()
                .Profile_lviewProfiles.Items(0).Selected = True
                Assert.Equal("Temp B", .Profile_txtProfileName.Text)
                .Profile_txtProfileName.Text = "Temp B2"
                ' With SIP the type box has three entries: an info-text profile still shows its text.
                protocolvar = enumProtocol.SIP
                .AddNewProfileToolStripMenuItem.PerformClick()
                Dim info As clsStrucProfile = CType(.Profile_lviewProfiles.Items(0).Tag, clsStrucProfile)
                info.DataType = "2" : info.DataList.Clear() : info.DataList.Add("Back soon")
                .Profile_lviewProfiles.Items(0).Selected = True
                Assert.Equal("Back soon", .Profile_cboInfoText.Text)
                .OK_Button.PerformClick()
            End With
            Dim profiles As String = File.ReadAllText(data & "CALLPROFILE.TXT")
            Assert.Contains("," & Format(Today, "yyyyMMdd") & "," & Format(Today, "yyyyMMdd") & ",", profiles)
            Assert.Contains("Temp B2", profiles)
            Assert.DoesNotContain("Temp A", profiles)

            Dim ini As String = File.ReadAllText(data & "SolvoLio.ini", Text.Encoding.Unicode)
            Assert.Contains(vbCrLf & "strAreaCode=30" & vbCrLf, ini)
            Assert.Contains(vbCrLf & "strMissedEmailAddress=x@example.invalid" & vbCrLf, ini)
            Assert.Contains(vbCrLf & "showpickupnamevar=yes" & vbCrLf, ini)

            SettingsBS = New clsStructINISettings
            read_ini_BS("SolvoLio.ini", True, False)
            Assert.Equal("30", SettingsBS.strAreaCode)
            Assert.Equal("x@example.invalid", SettingsBS.strMissedEmailAddress)

            OpenPropertiesWindow()
            Assert.Equal("30", PropertiesWindow.Numberingplan_txtArea.Text)
            Assert.Equal("x@example.invalid", PropertiesWindow.Phone_txtEmail.Text)
        Finally
            ' The main window is left undisposed: its Disposed handler ends the process (MainForm.ActivationAndTAPICallData.vb).
            If PropertiesWindow IsNot Nothing Then PropertiesWindow.Dispose()
            PropertiesWindow = Nothing
            MainWindow = Nothing
            Books = Nothing
            Buddies = Nothing
            Communications = Nothing
            gDevice = Nothing
            gBuddy = Nothing
            oTCPConnection = Nothing
            colProfiles.Clear()
            appPathData = savedData
            appPath = savedAppPath
            SettingsBS = savedSettings
            protocolvar = savedProtocol
        End Try
    End Sub

End Class
