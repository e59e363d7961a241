Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' The jobs that reach Outlook, its MAPI session, Lotus Notes and David through CreateObject, run in-process through
' the stand-ins in stubs/ with their data files in a temp folder (SOLVOLIO_OFFICE_DATA). The globals are set up as
' MainApplication (modMain.vb) sets them, per test; Dispose puts the previous ones back and drops the host objects.
' Needs xvfb-run under Mono.
Public Class OfficeStandInTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly officeDir As String = dataDir & "office" & Path.DirectorySeparatorChar
    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, Books, Buddies, Communications, gDevice, gBuddy,
        SettingsBS, appPathData, colPhonebooksToBeInitialize, gcolBuddyGroups, firsttimerun, goTSAPI, colProfiles,
        Environment.GetEnvironmentVariable("SOLVOLIO_OFFICE_DATA"), OutlookCalendarCheck_Timer.Interval}

    Public Sub New()
        appPathData = dataDir
        Directory.CreateDirectory(officeDir)
        Environment.SetEnvironmentVariable("SOLVOLIO_OFFICE_DATA", officeDir)
        SettingsBS = New clsStructINISettings With {.DetectBroadcastAddress = "127.0.0.1", .IntWebLookup = False,
            .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False}
        colPhonebooksToBeInitialize = New Collection
        gcolBuddyGroups = New Collection
        colProfiles = New Collection
        firsttimerun = False
        goTSAPI = New clsTSAPI
        DropHosts()
        CreateProgramObjects()
        BuddyWindow = New BuddyForm
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OutlookCalendarCheck_Timer.Stop()
        OutlookCalendarCheck_Timer.Interval = CInt(saved(15))
        For Each t As Threading.Thread In {OutlookCalendarProfileThread, OutlookCalendarCheckBuddyThread}
            If t IsNot Nothing Then t.Join(5000)
        Next
        DropHosts()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.Text.StartsWith("Outlook (stand-in)") Then f.Close()
        Next
        MainWindow = saved(0) : BuddyWindow = saved(1) : Books = saved(2) : Buddies = saved(3)
        Communications = saved(4) : gDevice = saved(5) : gBuddy = saved(6) : SettingsBS = saved(7)
        appPathData = saved(8) : colPhonebooksToBeInitialize = saved(9) : gcolBuddyGroups = saved(10)
        firsttimerun = saved(11) : goTSAPI = saved(12) : colProfiles = saved(13)
        Environment.SetEnvironmentVariable("SOLVOLIO_OFFICE_DATA", CStr(saved(14)))
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    Private Sub DropHosts()
        OutlookDisconnectAll()
        gobjOutlookFolder = Nothing
        LotusNotesDisconnect()
        gDavidApp = Nothing : gDavidAccount = Nothing : gDavidArchive = Nothing
    End Sub

    ' The books of these settings as the start loads them: tabs filled from the caches, then the
    ' sources synchronised one after the other (Start_LoadAsychPhonebooks) until the queue is done.
    Private Sub StartWithBooks(ByVal ParamArray iniLines() As String)
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, iniLines))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()
    End Sub

    Private Sub Synchronise()
        Start_LoadAsychPhonebooks()
        Assert.True(PumpUntil(Function() colPhonebooksToBeInitialize.Count = 0, 20))
    End Sub

    Private Shared Function Rows(ByVal book As AllPhoneBooks.strucPhonebook) As String()
        Dim found As New List(Of String)
        For Each row As DataGridViewRow In book.DataGrid.Rows
            found.Add(CStr(row.Cells(1).Value) & "/" & CStr(row.Cells(2).Value))
        Next
        found.Sort()
        Return found.ToArray
    End Function

    ' The next start: new main window and books, the same settings.
    Private Sub Restart(ByVal ParamArray iniLines() As String)
        DropHosts()
        colPhonebooksToBeInitialize = New Collection
        CreateProgramObjects()
        StartWithBooks(iniLines)
    End Sub

    ' An Outlook contacts book (folder Contacts) and an address-list book fill their tabs from the
    ' stand-ins; a contact and an address entry without a number give no row. Each book is saved to
    ' its cache, which the next start shows before it synchronises again and shows the new numbers, and a
    ' contact of a subfolder.
    ' A contacts book whose folder Outlook doesn't have stays empty.
    <Fact>
    Public Sub OutlookContactsAndAddressListBooksFillAndSyncAgain()
        File.WriteAllText(officeDir & "Outlook.txt", "[Contact]" & vbLf & "EntryID=C1" & vbLf & "FileAs=Anna Miller" & vbLf &
            "BusinessTelephoneNumber=+49 89 1234567" & vbLf & "[Contact]" & vbLf & "EntryID=C2" & vbLf & "FileAs=Bob Lee" & vbLf)
        File.WriteAllText(officeDir & "MAPI.txt", "[AddressEntry]" & vbLf & "EntryID=E1" & vbLf & "DisplayName=Dora Lang" & vbLf &
            "HomeTelephoneNumber=+49 89 5550001" & vbLf & "[AddressEntry]" & vbLf & "EntryID=E2" & vbLf & "DisplayName=Emil Roth" & vbLf)
        Dim ini() As String = {"outlooksubfoldervar=yes", "Phonebook=OL", "_Active=yes", "_SourceType=2", "_SynchAtStartup=yes", "_OutlookFolderID=Contacts",
            "Phonebook=GAL", "_Active=yes", "_SourceType=3", "_SynchAtStartup=yes", "_OutlookFolderName=Global Address List",
            "Phonebook=Gone", "_Active=yes", "_SourceType=2", "_SynchAtStartup=yes", "_OutlookFolderID=Gone"}
        StartWithBooks(ini)
        Synchronise()
        Assert.Equal({"Anna Miller/+49 89 1234567"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Dora Lang/+49 89 5550001"}, Rows(Books.colPhonebooks(3)))
        Assert.Empty(Rows(Books.colPhonebooks(4)))

        File.AppendAllText(officeDir & "Outlook.txt", "MobileTelephoneNumber=0171 7654321" & vbLf & "[Contact]" & vbLf & "EntryID=C3" & vbLf &
            "Folder=Contacts/Friends" & vbLf & "FileAs=Carl Berg" & vbLf & "BusinessTelephoneNumber=0171 9990000" & vbLf) ' a subfolder without children
        File.AppendAllText(officeDir & "MAPI.txt", "MobileTelephoneNumber=0172 1112223" & vbLf)
        Restart(ini)
        Assert.Equal({"Anna Miller/+49 89 1234567"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Dora Lang/+49 89 5550001"}, Rows(Books.colPhonebooks(3)))
        Synchronise()
        Assert.Equal({"Anna Miller/+49 89 1234567", "Bob Lee/0171 7654321", "Carl Berg/0171 9990000"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Dora Lang/+49 89 5550001", "Emil Roth/0172 1112223"}, Rows(Books.colPhonebooks(3)))
    End Sub

    ' A Lotus Notes book (names.nsf) and a David book (archive Team) likewise; a document and an
    ' address without a name give no row.
    <Fact>
    Public Sub LotusNotesAndDavidBooksFillAndSyncAgain()
        File.WriteAllText(officeDir & "LotusNotes.txt", "[Document]" & vbLf & "FirstName=Frida" & vbLf & "LastName=Kahl" & vbLf &
            "OfficePhoneNumber=+49 30 1110001" & vbLf & "[Document]" & vbLf & "OfficePhoneNumber=+49 30 9999999" & vbLf)
        File.WriteAllText(officeDir & "David.txt", "[Address]" & vbLf & "Archive=Team" & vbLf & "DisplayName=Gert Hahn" & vbLf &
            "PhoneOffice=+49 40 2220002" & vbLf & "[Address]" & vbLf & "Archive=Team" & vbLf & "PhoneOffice=+49 40 3330003" & vbLf)
        Dim ini() As String = {"Phonebook=Notes", "_Active=yes", "_SourceType=4", "_SynchAtStartup=yes",
            "Phonebook=David", "_Active=yes", "_SourceType=11", "_SynchAtStartup=yes", "_DavidFolderName=Team"}
        StartWithBooks(ini)
        Synchronise()
        Assert.Equal({"Frida Kahl/+49 30 1110001"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Gert Hahn/+49 40 2220002"}, Rows(Books.colPhonebooks(3)))

        File.AppendAllText(officeDir & "LotusNotes.txt", "FirstName=Hans" & vbLf & "LastName=Wolf" & vbLf)
        File.AppendAllText(officeDir & "David.txt", "DisplayName=Ina Voss" & vbLf)
        Restart(ini)
        Assert.Equal({"Frida Kahl/+49 30 1110001"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Gert Hahn/+49 40 2220002"}, Rows(Books.colPhonebooks(3)))
        Synchronise()
        Assert.Equal({"Frida Kahl/+49 30 1110001", "Hans Wolf/+49 30 9999999"}, Rows(Books.colPhonebooks(2)))
        Assert.Equal({"Gert Hahn/+49 40 2220002", "Ina Voss/+49 40 3330003"}, Rows(Books.colPhonebooks(3)))
    End Sub

    ' With the Outlook journal option on, a call that ends (TSAPI event path) adds its journal row to
    ' Outlook's journal: subject with the number and status, saved in the stand-in's data.
    <Fact>
    Public Sub FinishedCallBecomesOutlookJournalItem()
        SettingsBS.outlookjournalactivevar = True
        Journal_GridCreate()
        Dim comm As New AllCommunications.clsCommunication
        comm.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
        comm.CallData.CTI_CallID = 4711
        comm.CallData.CTI_Caller = "0891234567"
        comm.CallData.MessageType = "EVSTATUPD"
        Communications.AddCommunication(comm)
        For Each state In {AllCommunications.enumConnectionState.Alerting, AllCommunications.enumConnectionState.Connected,
                           AllCommunications.enumConnectionState.Idle}
            comm.CallData.ConnectionState = state
            goTSAPI.CallDataAnalyse(1, comm, gDevice)
        Next

        Dim row As DataGridViewRow = MainWindow.JournalGridView.Rows(0)
        Dim text As String = File.ReadAllText(officeDir & "Outlook.txt")
        Assert.Contains("[Journal]", text)
        Assert.Contains("Subject=0891234567, " & CStr(row.Cells(16).Value), text)
        Assert.Contains("Folder=Journal", text)
    End Sub

    ' "Open in Outlook" on the contact card of an Outlook contact shows that contact in Outlook, and
    ' so does "Outlook contact" in the menu of a buddy's cell.
    <Fact>
    Public Sub OpenInOutlookShowsTheContact()
        File.WriteAllText(officeDir & "Outlook.txt", "[Contact]" & vbLf & "EntryID=C1" & vbLf & "FileAs=Anna Miller" & vbLf &
            "BusinessTelephoneNumber=+49 89 1234567" & vbLf & "[Contact]" & vbLf & "EntryID=C3" & vbLf & "FileAs=Carl Berg" & vbLf &
            "MobileTelephoneNumber=0171 7654321" & vbLf)
        StartWithBooks("Phonebook=OL", "_Active=yes", "_SourceType=2", "_SynchAtStartup=yes", "_OutlookFolderID=Contacts")
        Synchronise()
        Dim comm As New AllCommunications.clsCommunication
        comm.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
        Communications.AddCommunication(comm)
        comm.UserData.FillWithData(Books.colPhonebooks(2).DataGrid.Rows(0).Tag, False)
        Assert.True(comm.UserData.OLContacts.Enabled)

        comm.UserData.OLContacts.PerformClick()
        Assert.Equal("Anna Miller", gobjOutlook.ActiveInspector.CurrentItem.FileAs)
        Assert.Equal("C1", gobjOutlook.ActiveInspector.CurrentItem.EntryID)

        Dim carl As New AllBuddies.strucBuddy With {.BuddyName = "Carl Berg", .PhonebookData = Books.colPhonebooks(2).DataGrid.Rows(1).Tag}
        MainWindow.BuddyTreeviewFieldOpenContext(carl, False, Drawing.Point.Empty, Nothing)
        PerformItemClick(MainWindow.Buddylist_OLContact)
        Assert.Equal("C3", gobjOutlook.ActiveInspector.CurrentItem.EntryID)
    End Sub

    ' Out-of-office as caller info: set to Outlook ("10"), saving the own caller info writes state and
    ' text; read from Outlook ("01"), opening the info panel takes what Outlook holds as the own caller info.
    <Fact>
    Public Sub OutOfOfficeCallerInfoIsWrittenAndReadBack()
        gDevice.Device = "201" : gDevice.TSAPIComputer = "PBX1" : SettingsBS.servernamevar = "PBX1"
        SettingsBS.outlookoutofofficevar = "10"
        MainWindow.StatusInfo.PerformClick()
        MainWindow.InfoBS_chkShowInfo.Checked = True
        MainWindow.InfoBS_txtInfoBS.Text = "On holiday, back Monday"
        PerformItemClick(MainWindow.FeatureEditButtonSaveClose)
        Dim text As String = File.ReadAllText(officeDir & "MAPI.txt")
        Assert.Contains("State=True", text)
        Assert.Contains("Text=On holiday, back Monday", text)
        ' The own info string as the BS server's answer to REQCALLERINFO sets it (MainForm.DataReceivedFromServer.vb).
        gBuddy.InfoStringBS = SettingsBS.strCallerInfo

        SettingsBS.outlookoutofofficevar = "01"
        File.WriteAllText(officeDir & "MAPI.txt", "[OutOfOffice]" & vbLf & "State=True" & vbLf & "Text=Back on Tuesday, 9:00" & vbLf)
        MainWindow.StatusInfo.PerformClick()
        Assert.StartsWith("1|Back on Tuesday¦¦ 9:00|", SettingsBS.strCallerInfo)
        Assert.Equal(SettingsBS.strCallerInfo, gBuddy.InfoStringBS)
    End Sub

    ' The calendar check: a profile made from an appointment ("MSOutlook <subject> <ID>") takes the
    ' appointment's new times, one whose appointment is gone is removed, one whose subject has a comma
    ' stays, a recurring one takes its series' new end date, and the profiles are saved.
    <Fact>
    Public Sub CalendarAppointmentMovesItsProfile()
        Dim today As String = Format(Now, "yyyy-MM-dd")
        File.WriteAllText(officeDir & "Outlook.txt", "[Appointment]" & vbLf & "EntryID=A1" & vbLf & "Subject=Team meeting" & vbLf &
            "Start=" & today & " 10:00:00" & vbLf & "End=" & today & " 11:30:00" & vbLf & "[Appointment]" & vbLf & "EntryID=C3" & vbLf &
            "Subject=Review, final" & vbLf & "Start=" & today & " 14:00:00" & vbLf & "End=" & today & " 15:00:00" & vbLf & "[Appointment]" & vbLf &
            "EntryID=R4" & vbLf & "Subject=Standup" & vbLf & "Start=" & today & " 08:00:00" & vbLf & "End=" & today & " 08:15:00" & vbLf & "IsRecurring=True" & vbLf &
            "DayOfWeekMask=127" & vbLf & "PatternStartDate=2020-01-01" & vbLf & "PatternEndDate=" & Format(Now.AddDays(30), "yyyy-MM-dd") & vbLf)
        Dim moved As New clsStrucProfile With {.Name = "MSOutlook Team meeting A1", .Active = "1", .StartDate = "20200101",
            .StartTime = "0800", .EndDate = "20200101", .EndTime = "0900"}
        colProfiles.Add(moved)
        colProfiles.Add(New clsStrucProfile With {.Name = "MSOutlook Lunch B2", .Active = "1"})
        colProfiles.Add(New clsStrucProfile With {.Name = "MSOutlook Review; final C3", .Active = "1", .StartDate = Format(Now, "yyyyMMdd"),
            .StartTime = "1400", .EndDate = Format(Now, "yyyyMMdd"), .EndTime = "1500"})
        Dim extended As New clsStrucProfile With {.Name = "MSOutlook Standup R4", .Active = "1", .StartDate = "20200101", .StartTime = "0800",
            .EndDate = Format(Now.AddDays(-1), "yyyyMMdd"), .EndTime = "0815", .WeekDay = "0123456"}
        colProfiles.Add(extended)

        OutlookCalendarCheck_Timer.Interval = 100
        OutlookCalendarCheck_Timer.Start()
        Assert.True(PumpUntil(Function() colProfiles.Count = 3 AndAlso moved.StartTime = "1000", 10))
        OutlookCalendarCheck_Timer.Stop()
        Assert.Equal({Format(Now, "yyyyMMdd"), "1000", Format(Now, "yyyyMMdd"), "1130"}, {moved.StartDate, moved.StartTime, moved.EndDate, moved.EndTime})
        Assert.Same(moved, colProfiles(1))
        Assert.Equal("MSOutlook Review; final C3", CType(colProfiles(2), clsStrucProfile).Name)
        Assert.Equal(Format(Now.AddDays(30), "yyyyMMdd"), extended.EndDate)
        Assert.True(PumpUntil(Function() File.Exists(dataDir & "CALLPROFILE.TXT") AndAlso File.ReadAllText(dataDir & "CALLPROFILE.TXT").Contains("1130"), 5))
    End Sub

    ' The buddy check: a buddy from an Outlook book whose calendar is busy now gets the calendar mark in its cell.
    <Fact>
    Public Sub BuddyBusyTimeShowsOnTheBuddy()
        SettingsBS.BuddyIconMask = "11110000"
        SettingsBS.maxrow = 1 : SettingsBS.maxcol = 2
        File.WriteAllText(officeDir & "Outlook.txt", "[Contact]" & vbLf & "FileAs=Carl Berg" & vbLf & "BusinessTelephoneNumber=0171 7654321" & vbLf & "[Appointment]" & vbLf &
            "Folder=Carl Berg/Calendar" & vbLf & "Start=" & Format(Now.AddHours(-1), "yyyy-MM-dd HH:mm:ss") & vbLf &
            "End=" & Format(Now.AddHours(1), "yyyy-MM-dd HH:mm:ss") & vbLf)
        Dim data As New AllPhoneBooks.strucPhonebookData With {.Name = "Carl Berg", .Number = "0171 7654321",
            .DataSource = AllPhoneBooks.enumDataSource.OutlookContacts}
        Dim carl As New AllBuddies.strucBuddy With {.BuddyName = "Carl Berg", .Row = 1, .Column = 1, .PhonebookData = data}
        Dim free As New AllBuddies.strucBuddy With {.BuddyName = "Dora Lang", .Row = 1, .Column = 2,
            .PhonebookData = New AllPhoneBooks.strucPhonebookData With {.Name = "Dora Lang", .DataSource = AllPhoneBooks.enumDataSource.OutlookContacts}}
        Dim group As New TreeNode("Team")
        group.Nodes.Add(New TreeNode("Carl Berg") With {.Tag = carl})
        group.Nodes.Add(New TreeNode("Dora Lang") With {.Tag = free})
        gcolBuddyGroups.Add(group)
        MainWindow.Initiate_BuddyField()

        OutlookCalendarCheck_Timer.Interval = 100
        OutlookCalendarCheck_Timer.Start()
        Assert.True(PumpUntil(Function() carl.CalendarSet, 10))
        OutlookCalendarCheck_Timer.Stop()
        Assert.Equal(2, carl.CalendarBusyStatus)
        Assert.NotNull(CType(MainWindow.CellPicCalendar(carl.CellListIndex), PictureBox).Image)
        Assert.False(free.CalendarSet)

        ' The worker that the start runs beside the timer: a buddy from a book that isn't Outlook's, checked after the
        ' busy one, takes no calendar state from it.
        File.WriteAllText(dataDir & "Team.csv", "Eve Stone,201,id1,,2" & vbCrLf, Encoding.Unicode)
        StartWithBooks("Phonebook=OL", "_Active=yes", "_SourceType=2", "_SynchAtStartup=yes", "_OutlookFolderID=Contacts",
                       "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv")
        Synchronise()
        carl.PhonebookData = Books.colPhonebooks(2).DataGrid.Rows(0).Tag
        carl.CalendarBusyStatus = 0
        Dim eve As New AllBuddies.strucBuddy With {.BuddyName = "Eve Stone", .PhonebookData = Books.colPhonebooks(3).DataGrid.Rows(0).Tag}
        group.Nodes.Add(New TreeNode("Eve Stone") With {.Tag = eve})
        Dim worker As New Threading.Thread(Sub() GetType(MainForm).GetMethod("OutlookCalendarVisibilityBackGroundWorker_DoWork",
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MainWindow, {Nothing, Nothing})) With {.IsBackground = True}
        worker.Start()
        Try
            Assert.True(PumpUntil(Function() carl.CalendarBusyStatus = 2, 10))
            PumpUntil(Function() False, 1)
            Assert.Equal(0, eve.CalendarBusyStatus)
        Finally
            worker.Abort()
        End Try
    End Sub

End Class
