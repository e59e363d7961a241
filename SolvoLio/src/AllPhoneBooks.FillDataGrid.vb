' Starts background synchronisation of the configured phonebooks and moves phonebook entries into
' DataGridView rows and back again. AddAllOutlookBooksAsynchStart cancels the shared background
' worker and waits for it. It then walks colPhonebooksToBeInitialize and sets up the first
' eligible book whose source can be opened. It stores that book in gOLPhonebookWork, starts the
' worker and returns. When no book is started, it finishes the startup chain and empties the list.
' FillDataGrid rebuilds a book's grid with FillRowItem, sorts it and updates the record count, and
' FillPhoneData reads the same ten-column layout back into an entry.
Imports System.Threading
Imports JulMar.Atapi

Partial Public Class AllPhoneBooks

    ''' <summary>
    ''' Starts at most one book per call. The book is handed over through global state:
    ''' gOLPhonebookWork plus, depending on the source, gobjOutlookFolder, gdomDb/gdomView or
    ''' gDavidArchive, all set before RunWorkerAsync. StartUp limits the candidates to active books
    ''' marked for synchronisation at startup.
    ''' </summary>
    Public Sub AddAllOutlookBooksAsynchStart(Optional ByVal StartUp As Boolean = False)
        ' Timer gives seconds since midnight as a Double, so the difference below measures the
        ' wait in seconds.
        Dim starttimer As Double = Microsoft.VisualBasic.DateAndTime.Timer
        Dim Phonebook As strucPhonebook
        Dim boolStart As Boolean = False
        Dim LotsPath As String = "" 'ID File Path
        'waiting for outlook backgroundworker if it is busy
        Try
            gStopSynchronization = False
            MainWindow.OutlookAddressListBackGroundWorker.WorkerReportsProgress = True
            ' CancelAsync throws InvalidOperationException unless WorkerSupportsCancellation is
            ' true, so this must be set before the next line.
            MainWindow.OutlookAddressListBackGroundWorker.WorkerSupportsCancellation = True
            MainWindow.OutlookAddressListBackGroundWorker.CancelAsync() ' sending cancel message to background worker 'OutlookAddressListBackGroundWorker'

            ' Waits up to about 3 seconds. DoEvents keeps the UI message loop running, because the
            ' worker's completion is posted back to this thread and IsBusy only clears once that
            ' is processed.
            Do While (Microsoft.VisualBasic.DateAndTime.Timer - starttimer) < 3 And MainWindow.OutlookAddressListBackGroundWorker.IsBusy ' loop while outlook backgroundworker is busy and time less than 3 seconds
                Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            Loop
        Catch
        End Try

        Try

            ' If the worker is still busy after the wait, a further cancel is sent. A later
            ' RunWorkerAsync on a busy worker throws, and the matching case's Catch logs it as a
            ' synchronisation error.
            If MainWindow.OutlookAddressListBackGroundWorker.IsBusy Then
                MainWindow.OutlookAddressListBackGroundWorker.CancelAsync()
            End If
        Catch
        End Try


        Try
            'checking if some phonebook should be loaded
            'if list is empty the startup is finished
            If colPhonebooksToBeInitialize.Count = 0 Then
                ' An empty list marks the end of the startup phase.
                gStartUp = False
            End If

            ' going through list of phonebooks to be initialized
            For Each Phonebook In colPhonebooksToBeInitialize
                ' Books already loaded by the worker are skipped. Each remaining book's data is
                ' cleared before its reload, and a failing Clear is ignored.
                If Phonebook.OutlookAsychLoadFinshed = False Then

                    Try
                        Phonebook.Data.Clear()
                    Catch ex As Exception

                    End Try

                    Select Case Phonebook.DataSource
                        'outlook addresses
                        Case enumDataSource.AddressLists

                            Try
                                ' Outside startup, every unfinished book qualifies. At startup,
                                ' both flags must be set. For example, StartUp True with
                                ' SynchAtStartup True and Active False skips the book.
                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then
                                    OutlookConnectCDO()
                                    ' Exit Try leaves this case without starting the worker, so
                                    ' the loop moves on to the next book.
                                    If gCDOSession Is Nothing Then Exit Try
                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    ' Exit For stops after the first started book. The worker runs
                                    ' one job at a time, and no further book is examined in this
                                    ' call.
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "Outlook Addresses synchronisation error: " & ex.Message)
                            End Try

                            Exit Select

                        Case enumDataSource.Contacts
                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then
                                    OutlookConnect(True, enumOLIntegration.ALL)

                                    ' An earlier book's folder must not stay set when this book's ID can't be resolved.
                                    gobjOutlookFolder = Nothing
                                    Try
                                        gobjOutlookFolder = gobjNameSpace.GetFolderFromID(Phonebook.OutlookFolderID)

                                    Catch
                                    End Try

                                    ' An unresolved folder skips this book and lets the loop try
                                    ' the next one.
                                    If gobjOutlookFolder Is Nothing Then Exit Try
                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "Outlook Contacts synchronisation error: " & ex.Message)
                            End Try

                            Exit Select


                            'Lotus Notes    addresses
                        Case enumDataSource.LotusNotesAdressen
                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    LotsPath = ""
                                    ' An empty folder name falls back to names.nsf.
                                    LotsPath = Phonebook.LotusNotesFolderName
                                    If LotsPath.Length < 1 Then
                                        LotsPath = "names.nsf"
                                    End If

                                    LotusNotesConnect()
                                    ' Errors opening the database or the People view are
                                    ' swallowed, and this book is skipped.
                                    gdomDb = Nothing
                                    gdomView = Nothing
                                    Try
                                        gdomDb = gdomSession.GETDATABASE("", LotsPath, True)

                                        gdomView = gdomDb.GETVIEW("People")

                                    Catch
                                    End Try

                                    ' A missing People view means nothing can be read, so the book
                                    ' is skipped without being marked.
                                    If gdomView Is Nothing Then Exit Try
                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "Lotus Notes synchronisation error: " & ex.Message)
                            End Try

                            Exit Select

                        Case enumDataSource.David

                            Try


                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then
                                    LotsPath = ""
                                    LotsPath = Phonebook.DavidFolderName

                                    DavidConnect()

                                    ' An empty David folder name selects a special archive through
                                    ' a fixed code. Otherwise the named archive is opened, and a
                                    ' failure is caught and logged below.
                                    If LotsPath.Length < 1 Then
                                        gDavidArchive = gDavidAccount.GetSpecialArchive(106)
                                    Else
                                        gDavidArchive = gDavidAccount.GetArchive(LotsPath)
                                    End If


                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "David synchronisation error: " & ex.Message)
                            End Try


                            Exit Select

                        Case enumDataSource.SQLServer

                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    ' SQL Server, LDAP, Excel, MS Access, ODBC and Google Contacts
                                    ' books need no connection here. They go straight to the
                                    ' worker.
                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "SQL synchronisation error: " & ex.Message)
                            End Try


                            Exit Select

                        Case enumDataSource.LDAP

                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For

                                End If

                            Catch ex As Exception
                                log_add("FILE", "LDAP synchronisation error: " & ex.Message)
                            End Try

                            'Excel
                        Case enumDataSource.Excel
                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "Excel synchronisation error: " & ex.Message)
                            End Try

                            Exit Select

                            'MS Access
                        Case enumDataSource.MSAccess

                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If

                            Catch ex As Exception
                                log_add("FILE", "MS Access synchronisation error: " & ex.Message)
                            End Try

                            Exit Select

                            'ODBC
                        Case enumDataSource.Odbc

                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If
                            Catch ex As Exception
                                log_add("FILE", "ODBC synchronisation error: " & ex.Message)
                            End Try


                            Exit Select


                        Case enumDataSource.GoogleContacts
                            Try

                                If Not StartUp Or (StartUp And Phonebook.SynchAtStartup And Phonebook.Active) Then

                                    gOLPhonebookWork = Phonebook
                                    boolStart = True
                                    MainWindow.OutlookAddressListBackGroundWorker.RunWorkerAsync()
                                    Exit For
                                End If
                            Catch ex As Exception
                                log_add("FILE", "Google Contacts synchronisation error: " & ex.Message)
                            End Try

                            Exit Select
                    End Select

                End If
            Next

        Catch
        End Try

        Try
            ' False means no book was started in this pass. The David and Lotus Notes connections
            ' are released and the follow-up loaders run. Clearing the list makes the next call
            ' set gStartUp to False.
            If Not boolStart Then
                DavidDisconnect()
                LotusNotesDisconnect()
                ' hide progress informtion if no outlook synchronisation
                MainWindow.StatusProgressBar.Visible = False
                MainWindow.StatusProgressLabel.Visible = False
                JournalBuddyUpdate_start() ' start journal and buddy update
                MainWindow.SpeechDataLoad() 'start loading speech data

                colPhonebooksToBeInitialize.Clear()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True without touching the grid for FritzBox and unlisted sources. It also returns
    ''' True after clearing the grid when the book has no data, and False for a Nothing book.
    ''' Otherwise it rebuilds the grid and returns False, including when an exception interrupts the
    ''' rebuild.
    ''' </summary>
    Public Function FillDataGrid(ByRef Phonebook As strucPhonebook) As Boolean
        Dim x As Integer
        Dim PhonebookData As strucPhonebookData
        Dim rdr As DataGridViewRow

        Dim colsum As DataGridViewColumn
        If Phonebook Is Nothing Then Return False
        Select Case Phonebook.DataSource



            ' The listed sources match an empty case and fall through to the fill below.
            Case enumDataSource.TCP,
                enumDataSource.Popup,
                enumDataSource.AddressLists,
                enumDataSource.Contacts,
                enumDataSource.LotusNotesAdressen,
                enumDataSource.ServerAddressBook,
                enumDataSource.David,
                enumDataSource.SQLServer,
                enumDataSource.LDAP,
                enumDataSource.Excel,
                enumDataSource.MSAccess,
                enumDataSource.Odbc,
                enumDataSource.Custom,
                enumDataSource.GoogleContacts

            Case enumDataSource.FritzBox
                Return True
            Case Else
                Return True
        End Select

        Try

            ' The grid is cleared first, so rows left from an earlier fill never remain, even when
            ' the data is empty.
            Phonebook.DataGrid.Rows.Clear()

            If Phonebook.Data.Count < 1 Then Return True
            ' Pre-creates one row per entry. The loop then fills row x for the x-th entry, so both
            ' counts must stay in step.
            Phonebook.DataGrid.Rows.Add(Phonebook.Data.Count)
            x = -1


            For Each PhonebookData In Phonebook.Data
                x += 1
                rdr = New DataGridViewRow()
                FillRowItem(PhonebookData, Phonebook.DataGrid.Rows(x))
            Next


            Try
                ' Column 1 holds the entry Name (see FillRowItem), so rows end up sorted by name
                ' ascending. A failure here leaves the grid unsorted but filled.
                colsum = Phonebook.DataGrid.Columns(1)
                Phonebook.DataGrid.Sort(colsum, System.ComponentModel.ListSortDirection.Ascending)

            Catch
            End Try


            ' The count is taken from the grid after the fill, so it matches the rows shown.
            SetNumberOfRecords(Phonebook)

        Catch ex As Exception
            Exit Try
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Classifies only entries whose attribute is still Undefined and whose number is non-empty.
    ''' With intMaxDigitInternalNumber set to 4, "1234" becomes Intern and "0301234" becomes
    ''' Business.
    ''' </summary>
    Public Sub EvaluatePhonedata(ByRef Phonedata As strucPhonebookData)


        Try
            If Not Phonedata.Attribute = enumAttribute.Undefined Then Exit Sub
            If Phonedata.Number.Length = 0 Then Exit Sub

            If Phonedata.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then

                Phonedata.Attribute = enumAttribute.Intern
                ' Internal entries keep an existing server and get DeviceListOnlyOneComputer only
                ' when none is set.
                If Phonedata.Server.Length = 0 Then Phonedata.Server = DeviceListOnlyOneComputer
            Else

                Phonedata.Attribute = enumAttribute.Business
                ' Business numbers carry no server.
                Phonedata.Server = ""
            End If
        Catch
        End Try
    End Sub
    Public Sub SetNumberOfRecords(ByVal Book As strucPhonebook)

        Try
            ' Sets the corner label to resource text 595, a space and the grid's row count. With
            ' 42 rows, the label ends in " 42".
            Book.Header.TextLabelCorner.Text = arrRes(SettingsBS.resvar, 595) & " " & Book.DataGrid.Rows.Count
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Writes one entry into the fixed column layout: 0 attribute image, 1 Name, 2 Number, 3 Email,
    ''' 4 PicturePathName, 5 Attribute, 6 DataSource, 7 ID, 8 a flag, 9 Server. FillPhoneData reads
    ''' the same indexes back, so both methods must change together. A Nothing row is ignored.
    ''' </summary>
    Public Sub FillRowItem(ByVal PhonebookData As strucPhonebookData, ByRef row As DataGridViewRow)


        If row Is Nothing Then

        Else
            Try
                ' CStr on an enum yields its numeric value as text, so an attribute is stored like
                ' "3" rather than its name.
                row.Cells(5).Value = CStr(PhonebookData.Attribute)
                row.Cells(6).Value = CStr(PhonebookData.DataSource)
                row.Cells(3).Value = PhonebookData.Email
                row.Cells(7).Value = PhonebookData.ID
                row.Cells(1).Value = PhonebookData.Name
                row.Cells(2).Value = PhonebookData.Number
                row.Cells(9).Value = PhonebookData.Server
                row.Cells(4).Value = PhonebookData.PicturePathName
                ' The flag in column 8 always starts as False.
                row.Cells(8).Value = False

                ' A failed image or tooltip lookup leaves cell 0 empty but keeps the rest of the
                ' row.
                Try
                    Dim img As Image
                    img = Books.GetAttributeImage(PhonebookData.Attribute, True)

                    row.Cells(0).Value = img
                    row.Cells(0).ToolTipText = Books.GetAttributeText(PhonebookData.Attribute)
                Catch
                End Try

                ' Tag holds a reference to the same entry object, so later changes to that object
                ' are visible through the row.
                row.Tag = PhonebookData
            Catch ex As Exception
                log_add("PHONEBOOK", "Exception in fillRowItem  " & ex.Message & " " & ex.StackTrace)
            End Try

        End If


    End Sub
    ''' <summary>
    ''' Reads a row back into the given entry using FillRowItem's column layout. A Nothing entry is
    ''' ignored.
    ''' </summary>
    Public Sub FillPhoneData(ByVal row As DataGridViewRow, ByRef PhonebookData As strucPhonebookData)

        If PhonebookData Is Nothing Then

        Else
            Try

                ' The attribute and source cells hold numeric text, which is converted back to the
                ' enum values on assignment.
                PhonebookData.Attribute = row.Cells(5).Value
                PhonebookData.DataSource = row.Cells(6).Value


                ' ToString on an empty cell throws. The exception is logged, fields assigned
                ' before it keep their new values and the rest stay unchanged.
                PhonebookData.Email = row.Cells(3).Value.ToString()
                PhonebookData.ID = row.Cells(7).Value.ToString()
                PhonebookData.Name = row.Cells(1).Value.ToString()
                PhonebookData.Number = row.Cells(2).Value.ToString()

                PhonebookData.PicturePathName = row.Cells(4).Value.ToString()
                ' CStr turns an empty Server cell into an empty string instead of throwing.
                PhonebookData.Server = CStr(row.Cells(9).Value)



            Catch ex As Exception
                log_add("PHONEBOOK", "Exception in fillPhoneData  " & ex.Message & " " & ex.StackTrace)
            End Try

        End If
    End Sub


End Class
