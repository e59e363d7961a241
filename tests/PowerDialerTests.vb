Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports SolvoLio

' Two jobs in-process, joined as the program joins them: the power dialer (campaign list dialled one
' after another through the TAPI-modem stand-in line) and the contact card's "add to phone book"
' menu. The globals are set up as MainApplication (modMain.vb) sets them; Dispose puts the previous
' ones back. Needs xvfb-run under Mono.
Public Class PowerDialerTests
    Implements IDisposable

    Private ReadOnly dataDir As String = NewTempDir()
    Private ReadOnly saved As Object() = {MainWindow, Books, Communications, gDevice, SettingsBS, appPathData,
        colPhonebooksToBeInitialize, firsttimerun, goTSAPI, goTAPIModem, ConnectInfo, protocolvar, appPath, Buddies, gBuddy}

    Public Sub New()
        appPath = BuildDir.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        appPathData = dataDir
        SettingsBS = New clsStructINISettings With {.IntWebLookup = False, .UpdateOn = False, .popupimmediatevar = False, .maximizevar = False}
        colPhonebooksToBeInitialize = New Collection
        firsttimerun = False
        goTSAPI = New clsTSAPI
        CreateProgramObjects()
        File.WriteAllText(dataDir & "Team.csv", "Anna Miller,0891234567,id1,anna@example.org,2" & vbCrLf, Encoding.Unicode)
        ' The own CSV book Team.csv; the TAPI modem (protocol 4) on the stand-in's line; the power
        ' dialer on, automatic, 1 s between calls.
        File.WriteAllText(dataDir & "SolvoLio.ini", String.Join(vbCrLf, "Phonebook=Team", "_Active=yes", "_SourceType=1", "_FileName=Team.csv",
            "protocolvar=4", "devicevar=201", "servernamevar=TAPI Line 1", "Feature=2", "PowerDialer=yes", "PowerDialerAutomatic=yes", "PowerDialerInterval=1"))
        read_ini_BS("SolvoLio.ini", False, False)
        Start_LoadAllPhonebooks()
        Journal_GridCreate()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is left undisposed: disposing MainForm ends the process (Main_Disposed).
        PowerDialerTimerStop()
        MainWindow = saved(0) : Books = saved(1) : Communications = saved(2) : gDevice = saved(3) : SettingsBS = saved(4)
        appPathData = saved(5) : colPhonebooksToBeInitialize = saved(6) : firsttimerun = saved(7) : goTSAPI = saved(8)
        goTAPIModem = saved(9) : ConnectInfo = saved(10) : protocolvar = saved(11) : appPath = saved(12)
        Buddies = saved(13) : gBuddy = saved(14)
        Try
            Directory.Delete(dataDir, True)
        Catch
        End Try
    End Sub

    ' POWERDIALER.TXT as at start (read_powerdialer): header, a plain row, an ENCRYPT row already DONE,
    ' a row without name (named from the phone book). "Start" dials the first row on the TAPI line; each
    ' call that connects and ends marks its row DONE, and after the count-down the next open row is
    ' dialled (the DONE row skipped); after the last one the dialer stops. The file follows each event.
    <Fact>
    Public Sub PowerDialerDialsTheListOneAfterAnother()
        File.WriteAllText(dataDir & "POWERDIALER.TXT", String.Join(vbCrLf, "PowerDialerCampaignName=Spring", "0301234567,Bert Brown,0,2,,call back",
            "ENCRYPT" & clsGeneral.encrypt("0301234569,Dora Dial,4,1"), "0891234567,,0,1"))
        read_powerdialer("POWERDIALER.TXT")
        Dim grid As DataGridView = MainWindow.PowerDialerGridView
        Assert.Equal(3, grid.Rows.Count)
        Assert.Equal("Dora Dial", grid.Rows(1).Cells(enumPDColumn.NAME).Value)
        Assert.Equal("Anna Miller", grid.Rows(2).Cells(enumPDColumn.NAME).Value)
        Assert.Equal("Spring", MainWindow.HeaderPowerDialer.TextLabel.Text)

        goTAPIModem = New clsTAPIModem With {.Manager = New JulMar.Atapi.TapiManager}
        goTAPIModem.objDataReceivedFromTAPIModem_Delegate = New MainForm.DataReceivedFromTAPIModem_Delegate(AddressOf MainWindow.DataReceivedFromTAPIModem)
        Assert.True(goTAPIModem.Initialize(SettingsBS.servernamevar))
        Dim handle As IntPtr = MainWindow.Handle ' the line's events reach the form through Invoke
        ConnectInfo.AllConnected = True
        PerformItemClick(MainWindow.PowerDialerToolStrip_Start)
        For Each row As String In {"0301234567,Bert Brown", "0891234567,Anna Miller"}
            Dim c As AllCommunications.clsCommunication = Nothing
            Assert.True(PumpUntil(Function()
                                      c = Communications.colCommunications.Cast(Of AllCommunications.clsCommunication).FirstOrDefault(
                                          Function(x) x.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected)
                                      Return c IsNot Nothing
                                  End Function))
            Assert.Equal(row.Split(","c)(0), c.CallData.CTI_Caller)
            Assert.Contains(row & ",1,", File.ReadAllText(dataDir & "POWERDIALER.TXT")) ' INPROGRESS, saved
            Phone_Command("CLEAR", c)
            Assert.True(PumpUntil(Function() Communications.colCommunications.Count = 0))
        Next
        Assert.True(PumpUntil(Function() PowerDialerIsStopped))
        Dim lines() As String = File.ReadAllLines(dataDir & "POWERDIALER.TXT")
        Assert.Equal("0301234567,Bert Brown,4,2,P,call back", lines(3)) ' past the last row the marker wraps to the top
        Assert.Equal("0301234569,Dora Dial,4,1,,", lines(4))
        Assert.Equal("0891234567,Anna Miller,4,1,,", lines(5))
        ' A name with a comma (surname first) keeps its row's fields when the list is saved and read again.
        grid.Rows(2).Cells(enumPDColumn.NAME).Value = "Miller, Anna"
        Dim stateAndAttempts() As Object = {grid.Rows(2).Cells(enumPDColumn.STATE).Value, grid.Rows(2).Cells(enumPDColumn.ATTEMPT).Value}
        write_powerdialer()
        read_powerdialer("POWERDIALER.TXT")
        Assert.Equal("Miller, Anna", CStr(grid.Rows(2).Cells(enumPDColumn.NAME).Value))
        Assert.Equal(stateAndAttempts, {grid.Rows(2).Cells(enumPDColumn.STATE).Value, grid.Rows(2).Cells(enumPDColumn.ATTEMPT).Value})
    End Sub

    ' The contact card (UserDataDisplay) offers the own books in its "add to phone book" menu; the
    ' chosen book gets the card's entry, and the book is saved to its CSV file.
    <Fact>
    Public Sub ContactCardAddsItsEntryToTheChosenBook()
        Dim card As New UserDataDisplay
        card.FillWithData(New AllPhoneBooks.strucPhonebookData With {.Name = "Zoe Quinn", .Number = "0301112233"}, False)
        Dim item As ToolStripItem = card.ContextMenuAddToPhonebook.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Team")
        PerformItemClick(item)
        Assert.Equal(2, Books.GetBookByGUID(item.Name).DataGrid.Rows.Count)
        Dim saved() As String = File.ReadAllLines(dataDir & "Team.csv", Encoding.Unicode)
        Assert.Equal(2, saved.Length)
        Assert.StartsWith("Zoe Quinn,0301112233,", saved(1))
    End Sub

End Class
