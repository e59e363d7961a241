Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Calls, phone books and the buddy field in-process, with the globals set up as MainApplication
' (modMain.vb) sets them: Books, Buddies, Communications, gDevice, gBuddy, the language texts and
' MainWindow = New MainForm; the windows are not shown. Each test gets a fresh set (the class is
' created per test) and Dispose puts the previous globals back. Needs xvfb-run under Mono.
Public Class CommunicationsAndBooksTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, Books, Buddies, Communications, gDevice, gBuddy,
        SettingsBS, appPathData, colPhonebooksToBeInitialize, gcolBuddyGroups, firsttimerun}

    Public Sub New()
        appPathData = dataDir
        SettingsBS = New clsStructINISettings
        colPhonebooksToBeInitialize = New Collection
        gcolBuddyGroups = New Collection
        firsttimerun = False
        CreateProgramObjects()
        BuddyWindow = New BuddyForm
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The windows are left undisposed: disposing MainForm ends the process (Main_Disposed).
        MainWindow = saved(0) : BuddyWindow = saved(1) : Books = saved(2) : Buddies = saved(3)
        Communications = saved(4) : gDevice = saved(5) : gBuddy = saved(6) : SettingsBS = saved(7)
        appPathData = saved(8) : colPhonebooksToBeInitialize = saved(9) : gcolBuddyGroups = saved(10)
        firsttimerun = saved(11)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' A call's life in the list: added (tab in the main window), found by its call ID, ringing,
    ' held under the other name of the state, closed (tab gone, Communication_Released raised).
    <Fact>
    Public Sub CallIsAddedFoundRingsIsHeldAndReleased()
        Dim released As AllCommunications.clsCommunication = Nothing
        AddHandler Communications.Communication_Released, Sub(c) released = c
        Dim pagesBefore As Integer = MainWindow.CommTabPages.Count

        Dim comm As New AllCommunications.clsCommunication
        comm.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
        comm.CallData.CTI_CallID = 4711
        comm.CallData.CTI_Caller = "0891234567"
        Communications.AddCommunication(comm)

        Assert.Same(comm, Communications.Find(4711, AllCommunications.enumLookUpBase.CTI_CallID))
        Assert.Null(Communications.Find(4712, AllCommunications.enumLookUpBase.CTI_CallID))
        Assert.True(MainWindow.ToolStripCommunication.Items.Contains(comm.Tab))
        Assert.Equal(pagesBefore + 1, MainWindow.CommTabPages.Count)
        Assert.NotNull(comm.UserData)

        Assert.Null(Communications.GetAlertingCommunication())
        comm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
        Assert.Same(comm, Communications.GetAlertingCommunication())
        Assert.True(PumpUntil(Function() NotifyIconMainState <> 0), "the tray icon rings")

        ' A producer writes Held, a consumer asks for Hold.
        comm.CallData.ConnectionState = AllCommunications.enumConnectionState.Held
        Assert.Null(Communications.GetAlertingCommunication())
        Assert.Same(comm, Communications.GetCommunicationList(AllCommunications.enumConnectionState.Hold)(1))

        comm.WindowsCloseClick_Communication(Nothing, Nothing)
        Assert.Same(comm, released)
        Assert.Equal(0, Communications.colCommunications.Count)
        Assert.Null(Communications.Find(4711, AllCommunications.enumLookUpBase.CTI_CallID))
        Assert.False(MainWindow.ToolStripCommunication.Items.Contains(comm.Tab))
        Assert.Equal(pagesBefore, MainWindow.CommTabPages.Count)
    End Sub

    ' The phone books as the program loads them at start: book definitions in SolvoLio.ini (an own
    ' CSV file, the server book by its old number 9 with its cache BusinessPhone.csv, an SQL book
    ' whose cache is missing), Start_LoadAllPhonebooks adds a tab and grid per book, the search
    ' box finds entries in both filled books, and the settings written back (write_ini) are read
    ' at the next start with the same sources.
    <Fact>
    Public Sub PhonebooksFromSettingsAreLoadedSearchedAndSavedWithTheirSource()
        ' The 16 stored source numbers keep their meaning; the other names share them.
        Dim sources() As String = {"ResultPhonebook", "File", "OutlookContacts", "OutlookAdressList", "LotusNotesContacts", "Web", "PBX",
            "LDAP", "SQL", "BSServerBMS", "BSServerCentral", "DavidContacts", "Excel", "Access", "ODBC", "Google"}
        For i As Integer = 0 To 15
            Assert.Equal(i, CInt([Enum].Parse(GetType(AllPhoneBooks.enumDataSource), sources(i))))
        Next
        For Each pair As String In {"CSVFILE=File", "BusinessPhone=BSServerBMS", "FRITZBOX=BSServerBMS", "TCP=BSServerBMS",
                                    "SQLServer=SQL", "OutlookContact=OutlookAdressList", "Outlook=OutlookContacts", "GContacts=Google",
                                    "BBERRYENTERPRISE=BSServerCentral", "TelekomCentral=DavidContacts", "LotusNotes=LotusNotesContacts"}
            Dim names() As String = pair.Split("="c)
            Assert.Equal([Enum].Parse(GetType(AllPhoneBooks.enumDataSource), names(1)), [Enum].Parse(GetType(AllPhoneBooks.enumDataSource), names(0), True))
        Next

        File.WriteAllText(dataDir & "Team.csv", "Anna Miller,0891234567,id1,anna@example.org,2" & vbCrLf &
                          "Carl Berg,0897654321,id2,,1" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(dataDir & "BusinessPhone.csv", "Anna Stone;201;id3;;5;;PBX1" & vbCrLf)
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf,
            "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv",
            "Phonebook=Server", "_Active=yes", "_SourceType=9",
            "Phonebook=Sales", "_Active=yes", "_SourceType=8", "_SQLServerName=127.0.0.1", "_SQLDatabase=crm", "_SQLTable=contacts"))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()

        Assert.Equal(4, Books.colPhonebooks.Count)
        Dim team As AllPhoneBooks.strucPhonebook = Books.colPhonebooks(2)
        Dim server As AllPhoneBooks.strucPhonebook = Books.colPhonebooks(3)
        Assert.Equal(AllPhoneBooks.enumDataSource.File, team.DataSource)
        Assert.Equal(AllPhoneBooks.enumDataSource.BSServerBMS, server.DataSource)
        For Each book As AllPhoneBooks.strucPhonebook In Books.colPhonebooks
            Assert.True(MainWindow.PhonebookTabPages.TabPages.Contains(book.TabPage), book.Name)
            Assert.Same(book.TabParam, book.TabPage.TabParam)
            Assert.True(MainWindow.ToolStripPhonebook.Items.Contains(book.Tab), book.Name)
        Next
        Assert.Equal(2, team.DataGrid.Rows.Count)
        Assert.Equal(1, server.DataGrid.Rows.Count)
        Assert.Equal(0, Books.colPhonebooks(4).DataGrid.Rows.Count)

        MainWindow.ToolStripSplitTextSearch.Text = "anna"
        MainWindow.ToolStripSplitButtonSearchFixed.PerformButtonClick()
        Dim result As AllPhoneBooks.strucPhonebook = Books.GetResultBook()
        Dim found As New List(Of String)
        For Each row As DataGridViewRow In result.DataGrid.Rows
            found.Add(CStr(row.Cells(1).Value) & "/" & CStr(row.Cells(2).Value))
        Next
        found.Sort()
        Assert.Equal({"Anna Miller/0891234567", "Anna Stone/201"}, found.ToArray)
        ' SMS in the book's menu on a found entry makes the new communication an SMS.
        SetPBXspecificParameters("")
        result.DataGrid.Rows(0).Selected = True
        PerformItemClick(MainWindow.Phonebook_SMS)
        Assert.Equal(PhoneNewComboSelections(2), MainWindow.PhoneNewCombo.Text)

        write_ini(False)
        Books = New AllPhoneBooks
        read_ini_BS("SolvoLio.ini", False, False)
        Assert.Equal(3, colPhonebooksToBeInitialize.Count)
        Dim again As AllPhoneBooks.strucPhonebook = colPhonebooksToBeInitialize(1)
        Assert.Equal(AllPhoneBooks.enumDataSource.File, again.DataSource)
        Assert.Equal("Team.csv", again.FileName)
        Assert.Equal(AllPhoneBooks.enumDataSource.BSServerBMS, colPhonebooksToBeInitialize(2).DataSource)
        again = colPhonebooksToBeInitialize(3)
        Assert.Equal(AllPhoneBooks.enumDataSource.SQL, again.DataSource)
        Assert.Equal("127.0.0.1", again.SQLServerName)
    End Sub

    ' A search started in the search box (Enter or each key: PerformButtonClick) from the
    ' Communications view shows the phone-book view, where its result book is.
    <Fact>
    Public Sub SearchFromTheCommunicationsViewShowsThePhonebooks()
        Start_LoadAllPhonebooks()
        MainWindow.Select_MainPanel("COMMUNICATION")
        MainWindow.ToolStripSplitTextSearch.Text = "anna"
        MainWindow.ToolStripSplitButtonSearchFixed.PerformButtonClick()
        Assert.True(MainWindow.ToolStrip3Phonebooks.Checked)
        Assert.False(MainWindow.ToolStrip3Communication.Checked)
        Assert.Same(Books.GetResultBook.TabPage, MainWindow.PhonebookTabPages.CurrentPage)
    End Sub

    ' An entry opened in its book's editor and saved keeps its picture's path, also while the picture can't be loaded.
    <Fact>
    Public Sub EditedEntryKeepsItsPicturePath()
        File.WriteAllText(dataDir & "Team.csv", "Anna Miller,0891234567,id1,anna@example.org,2,http://127.0.0.1:9/anna.jpg" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv"))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()
        Books.OpenEditDialogbyDataGUID("id1")
        MainWindow.UserDataEdit.txtEmail.Text = "anna.miller@example.org"
        PerformItemClick(MainWindow.PhonebookEditButtonSaveClose)
        Dim saved As String = File.ReadAllText(dataDir & "Team.csv")
        Assert.Contains("anna.miller@example.org", saved)
        Assert.Contains("http://127.0.0.1:9/anna.jpg", saved)
    End Sub

    ' A server that the books name and the telephone system doesn't know is mapped at start (the consistency
    ' dialog) to the one it has: a buddy's entry on that server, not internal, moves too, in its book's file.
    <Fact>
    Public Sub MissingServerMappedAtStartMovesTheBuddysEntry()
        Dim savedDevices As ArrayList = DeviceList
        DeviceList = New ArrayList From {New clsstrucDeviceList With {.Device = "201", .Computer = "PBX1"}}
        Try
            File.WriteAllText(dataDir & "Team.csv", "Eve Stone,201,id1,,5,,OLDPBX" & vbCrLf & "Carl Berg,0897654321,id2,,2,,OLDPBX" & vbCrLf, Text.Encoding.Unicode)
            File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv"))
            read_ini_BS("SolvoLio.ini", False, False)
            Start_LoadAllPhonebooks()
            Dim carl As New AllBuddies.strucBuddy With {.BuddyName = "Carl Berg", .PhonebookData = Books.GetData("id2")}
            Dim group As New TreeNode("Team")
            group.Nodes.Add(New TreeNode("Carl Berg") With {.Tag = carl})
            MainWindow.BuddyTreeView.Nodes.Add(group)
            Dim dialog As New PhonebookConsistencyForm
            Dim ok As New Timer With {.Interval = 100}
            AddHandler ok.Tick, Sub()
                                    If dialog.Visible Then ok.Stop() : dialog.OK_Button.PerformClick()
                                End Sub
            ok.Start()
            dialog.CheckAllPhoneEntriesForValidServer()
            ok.Stop()
            Assert.Contains("Carl Berg,0897654321,id2,,2,,PBX1", File.ReadAllText(dataDir & "Team.csv"))
            Assert.Equal("PBX1", carl.PhonebookData.Server)
        Finally
            DeviceList = savedDevices
        End Try
    End Sub

    ' An SMS through the BS server (SMSLocalServervar = 1): its tab's panel, shown as the main window
    ' shows it, shows the SMS row under the grid's column headers; the row turns to sent with the server's SMSRESPONSE.
    <Fact>
    Public Sub SmsThroughTheServerShowsItsRowInItsTab()
        Using program As New ProgramOnBSServer
            program.Connect()
            SettingsBS.SMSLocalServervar = 1
            SMSSend_forDelegate("0891234567", "Meeting at 3")
            Dim sms As AllCommunications.clsCommunication = Communications.colCommunications(Communications.colCommunications.Count)
            Using host As New Form
                host.Controls.Add(sms.Panel)
                sms.Panel.Visible = True
                host.Show()
                Assert.True(PumpUntil(Function() CStr(sms.SMSGrid.Rows(0).Cells(1).Value) = arrRes(SettingsBS.resvar, 612)))
                Assert.True(sms.SMSGrid.Rows(0).Displayed)
                Assert.Equal(arrRes(SettingsBS.resvar, 485), sms.SMSGrid.Columns(modSMS_FAX.enumSMSPos.NAME).HeaderText)
            End Using
        End Using
    End Sub

    ' Synchronize in the menu of an Outlook address-list book reads the list again through the MAPI
    ' stand-in (its data in SOLVOLIO_OFFICE_DATA): the entry there appears in the book.
    <Fact>
    Public Sub AddressListBookSynchronizeShowsTheEntriesOfTheList()
        Dim office As String = Environment.GetEnvironmentVariable("SOLVOLIO_OFFICE_DATA")
        Environment.SetEnvironmentVariable("SOLVOLIO_OFFICE_DATA", dataDir)
        Try
            File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "Phonebook=GAL", "_Active=yes", "_SourceType=3", "_OutlookFolderName=Global Address List"))
            read_ini_BS("SolvoLio.ini", False, False)
            Start_LoadAllPhonebooks()
            Dim gal As AllPhoneBooks.strucPhonebook = Books.colPhonebooks(2)
            Assert.Equal(0, gal.DataGrid.Rows.Count)
            File.WriteAllText(dataDir & "MAPI.txt", "[AddressEntry]" & vbLf & "EntryID=E1" & vbLf & "DisplayName=Dora Lang" & vbLf & "HomeTelephoneNumber=+49 89 5550001" & vbLf)
            MainWindow.PhonebookTabPages.CurrentPage = gal.TabPage
            GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                MainWindow.ContextMenuStripPhonebook, {New ToolStripItemClickedEventArgs(MainWindow.Phonebook_Synchronize)})
            Assert.True(PumpUntil(Function() gal.DataGrid.Rows.Count = 1))
            Assert.Equal("Dora Lang", CStr(gal.DataGrid.Rows(0).Cells(1).Value))
        Finally
            OutlookDisconnectAll()
            Environment.SetEnvironmentVariable("SOLVOLIO_OFFICE_DATA", office)
        End Try
    End Sub

    ' The buddy field: Initiate_BuddyField builds maxrow x maxcol cells in CellPanelList (row by
    ' row, ControlList.Item(index) gives the cell), puts each saved buddy in the cell at its row
    ' and column, and unplaces a buddy beyond the grid.
    <Fact>
    Public Sub BuddyFieldPutsBuddiesInTheirCells()
        SettingsBS.maxrow = 2
        SettingsBS.maxcol = 3
        Dim group As New TreeNode("Team")
        Dim eve As New AllBuddies.strucBuddy With {.BuddyName = "Eve", .Row = 2, .Column = 2}
        Dim far As New AllBuddies.strucBuddy With {.BuddyName = "Far", .Row = 3, .Column = 1}
        group.Nodes.Add(New TreeNode("Eve") With {.Tag = eve})
        group.Nodes.Add(New TreeNode("Far") With {.Tag = far})
        gcolBuddyGroups.Add(group)

        MainWindow.Initiate_BuddyField()

        Dim cell As CustomPanelControl.CustomPanel = MainWindow.CellPanelList.Item(4)
        Assert.Same(eve, cell.Tag)
        Assert.Equal("Eve", cell.ForeGroundText)
        Assert.Equal(4, eve.CellListIndex)
        ' An empty cell holds a blank buddy with the cell's place, which a drop on it takes over.
        Dim blank As AllBuddies.strucBuddy = MainWindow.CellPanelList.Item(5).Tag
        Assert.Equal({"", "2", "3", "5"}, {blank.BuddyName, CStr(blank.Row), CStr(blank.Column), CStr(blank.CellListIndex)})
        Assert.Null(MainWindow.CellPanelList.Item(6))
        Assert.Equal(-1, far.Row)
        Assert.Equal(-1, far.CellListIndex)
        ' Built again (Preferences' new rows or columns): each cell's indicators are its own.
        MainWindow.Initiate_BuddyField()
        For Each list As ControlList In {MainWindow.CellPicDiversion, MainWindow.CellPicInfo, MainWindow.CellPicCalendar, MainWindow.CellCheckACD, MainWindow.CellPicLogged}
            Assert.Same(MainWindow.CellPanelList.Item(4), list.Item(4).Parent)
        Next
        ' Photos on hover (behaviour 3): each hover over Eve's cell shows her photo and leaves no file open.
        Dim photo As String = NewTempDir() & "eve.png"
        Using picture As New Drawing.Bitmap(4, 4)
            picture.Save(photo)
        End Using
        eve.PhonebookData = New AllPhoneBooks.strucPhonebookData With {.PicturePathName = photo}
        SettingsBS.BuddyPhotoBehaviour = 3
        cell = MainWindow.CellPanelList.Item(4)
        Dim openFiles As Integer = Directory.GetFileSystemEntries("/proc/self/fd").Length
        For i As Integer = 1 To 10
            GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cell, {EventArgs.Empty})
        Next
        Assert.NotNull(cell.ForeGroundImage)
        Assert.InRange(Directory.GetFileSystemEntries("/proc/self/fd").Length, 0, openFiles + 2)
    End Sub

End Class
