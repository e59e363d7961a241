''' <summary>
''' Start of the program. The start form Splash (My.Application) reads the switches in its
''' constructor, fades in during Load and then calls objMainApplication_Delegate.Invoke()
''' (Splash_Load), which runs MainApplication below on the UI thread.
''' </summary>
Module modMain

    Public Delegate Sub MainApplication_Delegate()
    Public objMainApplication_Delegate As New MainApplication_Delegate(AddressOf MainApplication)

    Private WithEvents SplashHide_timer As New System.Windows.Forms.Timer
    Private SplashHide_ticks As Integer

    ''' <summary>
    ''' Settings, language texts, upgrade of older settings, the global objects and windows, then
    ''' the main window. MainForm_Load starts StartupForm_timer, whose Elapsed handler runs
    ''' Initiate_MainForm (the remaining start-up steps); the splash is hidden when that is done.
    ''' </summary>
    Public Sub MainApplication()
        ' Objects that reading the settings fills (buddies of the buddy groups) and that the
        ' windows use from their first event on.
        Try
            Books = New AllPhoneBooks
            Buddies = New AllBuddies
            Communications = New AllCommunications
            gDevice = New clsStrucDevice
            gBuddy = New AllBuddies.strucBuddy
            oTCPConnection = New clsTCPConnection
        Catch ex As Exception
            log_add("INTERN", "Start: global objects: " & ex.Message)
        End Try

        ' Settings: SolvoLio.ini (data folder), SolvoLio_incorporate.ini (program folder, optional),
        ' SolvoLio_Boot.ini (device and servers). Without a SolvoLio.ini this is the first run.
        Try
            IO.Directory.CreateDirectory(appPathData)
        Catch
        End Try
        firsttimerun = Not IO.File.Exists(appPathData & "SolvoLio.ini")
        read_ini_BS("SolvoLio.ini", False, False)
        read_ini_BS(appPath & "SolvoLio_incorporate.ini", False, True)
        read_ini_boot_BS("SolvoLio_Boot.ini")

        ' Language: 99 means "not chosen", i.e. the language of the user interface culture.
        If SettingsBS.resvar = 99 Then SettingsBS.resvar = clsGeneral.LanguageDefault()
        read_resource()
        log_add("INTERN", "Start of " & ApplicationName & " " & My.Application.Info.Version.ToString & ", data in " & appPathData & ", language " & SettingsBS.resvar & IIf(firsttimerun, ", first run", ""))

        ' UDP discovery of the servers (logon dialog) and the delegates its handlers invoke.
        Try
            DeviceList = New ArrayList
            BSServerList = New ArrayList
            UDP1 = New clsUDP
            objLogAdd_Delegate = New MainForm.Log_Add_Delegate(AddressOf log_add)
        Catch ex As Exception
            log_add("INTERN", "Start: UDP: " & ex.Message)
        End Try

        ' Windows. BuddyForm reads MainWindow when it loads, so the main window comes first.
        Try
            ' The default instance, so that MainForm.X elsewhere (e.g. MainForm.ImageListGeneral15) is this window.
            MainWindow = My.Forms.MainForm
            objDataReceivedFromWAP_Delegate = New MainForm.DataReceivedFromWAP_Delegate(AddressOf MainWindow.DataReceivedFromWAP)
            TraceWindow = New TraceForm
            BuddyWindow = New BuddyForm
            VideoWindow = New VideoForm
        Catch ex As Exception
            log_add("INTERN", "Start: creating the windows failed: " & ex.ToString)
        End Try

        ' Settings of an older version: the old buddy field (BLFBS80var) and the old private and
        ' common phone books (phonebook1var, phonebook2var) are taken over once.
        UpgradeMode = SettingsBS.BLFBS80var.Length > 0 Or SettingsBS.phonebook1var.Length > 0 Or SettingsBS.phonebook2var.Length > 0
        If UpgradeMode Then
            log_add("INTERN", "Start: upgrade of older settings")
            Start_UpgradeVariables()
            If SettingsBS.BLFBS80var.Length > 0 Then Upgrade_BLF(SettingsBS.BLFBS80var)
            If SettingsBS.phonebook1var.Length > 0 Then Upgrade_Phonebook(SettingsBS.phonebook1var, "PRIVATE")
            If SettingsBS.phonebook2var.Length > 0 Then Upgrade_Phonebook(SettingsBS.phonebook2var, "COMMON")
            SettingsBS.BLFBS80var = ""
            SettingsBS.phonebook1var = ""
            SettingsBS.phonebook2var = ""
        End If

        ' Showing the main window loads it; its Load starts StartupForm_timer → Initiate_MainForm.
        gStartupInProgress = True
        MainWindow.Show()
        log_add("INTERN", "Start: main window shown")

        SplashHide_ticks = 0
        SplashHide_timer.Interval = 500
        SplashHide_timer.Start()
    End Sub

    ''' <summary>Hides the splash once Initiate_MainForm has finished (at the latest after 30 s).</summary>
    Private Sub SplashHide_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplashHide_timer.Tick
        SplashHide_ticks += 1
        If gStartupInProgress And SplashHide_ticks < 60 Then Exit Sub
        SplashHide_timer.Stop()
        Try
            Splash.SmoothVisibility.ChangeVisibilty(Splash, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Hide)
        Catch
        End Try
        log_add("INTERN", "Start-up finished" & IIf(gStartupInProgress, " (Initiate_MainForm did not complete)", ""))
    End Sub

End Module
