Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Jobs started from outside the program's windows, joined as the program joins them: the AddIn
' command file another program writes (%APPDATA%\SOLVOLIO.TXT, polled by AddInFileRead_timer from
' Start_OtherParameters) and the tray's "Dial" (the dial hot key's handler). Both dial through Phone_Command
' on the TAPI-modem stand-in line. The globals are set up as MainApplication (modMain.vb) sets them;
' Dispose puts the previous ones back. Needs xvfb-run under Mono.
Public Class ExternalJobsTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly savedConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly saved As Object() = {MainWindow, Books, Communications, gDevice, SettingsBS, appPathData,
        colPhonebooksToBeInitialize, firsttimerun, goTSAPI, goTAPIModem, ConnectInfo, protocolvar, appPath, Buddies, gBuddy, goTones}

    Public Sub New()
        ' Mono's ApplicationData folder is XDG_CONFIG_HOME: the command file lands in the test's folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dataDir.TrimEnd(Path.DirectorySeparatorChar))
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.IntWebLookup = False, .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False}
        colPhonebooksToBeInitialize = New Collection
        firsttimerun = False
        goTSAPI = New clsTSAPI
        CreateProgramObjects()
        ' The TAPI modem (protocol 4) on the stand-in's line.
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "protocolvar=4", "devicevar=201",
            "servernamevar=TAPI Line 1", "Feature=2"))
        read_ini_BS("SolvoLio.ini", False, False)
        Journal_GridCreate()
        goTAPIModem = New clsTAPIModem With {.Manager = New JulMar.Atapi.TapiManager}
        goTAPIModem.objDataReceivedFromTAPIModem_Delegate = New MainForm.DataReceivedFromTAPIModem_Delegate(AddressOf MainWindow.DataReceivedFromTAPIModem)
        Assert.True(goTAPIModem.Initialize(SettingsBS.servernamevar))
        Dim handle As IntPtr = MainWindow.Handle ' the line's events reach the form through Invoke
        ConnectInfo.AllConnected = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is left undisposed (disposing MainForm ends the process); its timers are stopped.
        MainWindow.AddInFileRead_timer.Stop() : timer_ProfileCheck.Stop() : Update_Timer.Stop() : AutoStart_Timer.Stop()
        MainWindow = saved(0) : Books = saved(1) : Communications = saved(2) : gDevice = saved(3) : SettingsBS = saved(4)
        appPathData = saved(5) : colPhonebooksToBeInitialize = saved(6) : firsttimerun = saved(7) : goTSAPI = saved(8)
        goTAPIModem = saved(9) : ConnectInfo = saved(10) : protocolvar = saved(11) : appPath = saved(12)
        Buddies = saved(13) : gBuddy = saved(14) : goTones = saved(15)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedConfig)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' Another program writes a number line into SOLVOLIO.TXT; within the timer's next tick the number
    ' is dialled on the line and the file is emptied, so the command does not run twice.
    <Fact>
    Public Sub AddInCommandFileDialsAndIsEmptied()
        Start_OtherParameters()
        Dim commandFile As String = dataDir & "SOLVOLIO.TXT"
        File.WriteAllText(commandFile, "030 1234567" & vbCrLf)
        WaitForCallAndClear("0301234567") ' blanks taken out by prepare_number
        Assert.Equal("", File.ReadAllText(commandFile))
    End Sub

    ' Tray "Dial" runs the dial hot key's handler: it copies the selection and dials the number on the
    ' clipboard (the tray's "New communication" would open a message instead).
    <Fact>
    Public Sub TrayDialDialsTheClipboardNumber()
        Clipboard.SetText("0301234568")
        MainWindow.Tray_Dial.PerformClick()
        WaitForCallAndClear("0301234568")
    End Sub

    Private Sub WaitForCallAndClear(ByVal number As String)
        Dim c As AllCommunications.clsCommunication = Nothing
        Assert.True(PumpUntil(Function()
                                  c = Communications.colCommunications.Cast(Of AllCommunications.clsCommunication).FirstOrDefault()
                                  Return c IsNot Nothing
                              End Function))
        Assert.Equal(number, c.CallData.CTI_Caller)
        Phone_Command("CLEAR", c)
        Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
    End Sub

End Class
