' Loads one phonebook on a background worker: the DoWork handler picks a reader by
' gOLPhonebookWork.DataSource (Outlook contacts or address lists, Lotus Notes, David, SQL Server,
' LDAP, Excel, Access, ODBC or Google Contacts) and appends strucPhonebookData entries to
' gOLPhonebookWork.Data. The readers here make one entry per phone number, mark numbers no longer
' than intMaxDigitInternalNumber as Intern unless a configured attribute applies, and build each
' ID from a key plus an attribute character. Progress goes back through ReportProgress with
' gOLPhonebookWork as state, usually -1 first and -2 or -3 last. Sessions, views and the stop flag
' gStopSynchronization are globals set by other code.
Imports System.Math
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Threading
Imports System.Security.AccessControl
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Imports System.Management
Imports System.Data.SqlClient
Imports System.Data.Odbc

Imports System.DirectoryServices

Imports SolvoLio.AllPhoneBooks
Imports SolvoLio.AllPhoneBooks.clsPhonebookData
Imports SolvoLio.AllPhoneBooks.strucPhonebookData
Imports SolvoLio.AllPhoneBooks.enumDataSource
Imports SolvoLio.AllPhoneBooks.enumAttribute

Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.GData.Contacts

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Contacts synch_Background_Working"

    ''' <summary>
    ''' Runs on the background worker and loads the phonebook described by gOLPhonebookWork from its
    ''' DataSource, appending entries to gOLPhonebookWork.Data. Branches report -1 before reading
    ''' and percentages while reading. At the end they report -3 when gStopSynchronization is set
    ''' and -2 otherwise.
    ''' </summary>
    Private Sub OutlookAddressListBackGroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles OutlookAddressListBackGroundWorker.DoWork
        ' Counts the items visited. These are address entries in the CDO branch, where it is reset
        ' per list, contacts in the David and Google branches, and rows in the SQL and ODBC
        ' branches. It is the numerator of their percentages, so it counts records read, not
        ' entries added.
        Dim intRetVal As Integer
        ' The CDO objects are declared As Object, so members such as AddressEntries, Fields and
        ' Value are resolved at run time. A member the object lacks throws at that call and lands
        ' in the nearest Catch, not at compile time.
        Dim objCDOAddressList As Object = Nothing
        Dim objCDOAddressEntry As Object = Nothing
        Dim objCDOProperty As Object = Nothing
        ' Loop variable of the David branch only. Being an Object, its DisplayName, EMail and
        ' AddressItem members are bound when they are called.
        Dim objOutlookContact As Object

        ' dgr, oledbConn and oledbAdapter serve both the Excel and the Access branch. Only one
        ' Case runs per call, so they never hold two sources at once.
        Dim dgr As DataSet
        Dim oledbConn As OleDb.OleDbConnection
        Dim oledbAdapter As OleDb.OleDbDataAdapter
        ' sSql is reused by the SQL and ODBC branches: it first holds the COUNT query and is then
        ' overwritten with the SELECT * query on the same table.
        Dim sSql As String
        Dim sConnectionString As String

        ' strTemp1 holds the last step label reached ("Part n"). The MsgBox texts of the
        ' address-list branch show it to locate where a list failed.
        Dim strTemp1 As String = ""
        ' Enumeration variable for the address entries. Each entry is copied into
        ' objCDOAddressEntry before its fields are read.
        Dim Objekt As Object

        ' These five strings are shared by the CDO, Lotus Notes and David branches and live for
        ' the whole call, so each one holds whatever the previous record left in it unless a
        ' branch resets it.
        Dim strCDOName As String = ""
        Dim strCDOID As String = ""
        Dim strCDOPhone As String = ""
        Dim strCDODefaultPhone As String = ""
        Dim strCDOEmail As String = ""

        ' Exactly one Case runs. A DataSource that has no Case here falls through the Select, and
        ' the worker ends without sending any progress code, not even -1.
        Select Case gOLPhonebookWork.DataSource
            Case AllPhoneBooks.enumDataSource.OutlookContacts
                ' The log call has its own Try because Invoke throws when the form has no window
                ' handle. The walk below then still runs.
                Try
                    ' Logging goes through Me.Invoke so that log_add runs on the UI thread, and
                    ' Invoke waits until it has run. The String array is passed as Invoke's
                    ' argument array, so its two elements become log_add's two parameters.
                    Dim log_add As Log_Add_Delegate
                    log_add = AddressOf modApplication.log_add
                    Dim strOut(1) As String
                    strOut(0) = "OUTLOOK"
                    ' OLSychSleep is only written into this log text. Nothing in this handler
                    ' pauses by it.
                    strOut(1) = "The parameter OutlookContactsSynchSleep is set to " & modApplication.SettingsBS.OLSychSleep & " ms. Increase this value to 100 in case you have a slow Outlook in order to get no Contacts-synchronisation problems"
                    Me.Invoke(log_add, strOut)
                Catch ex As Exception
                End Try

                ' Without a folder the walk is skipped. The folder log line below then fails and
                ' is swallowed, while the entry count before it is still logged.
                If Not gobjOutlookFolder Is Nothing Then
                    ' ReportProgress raises ProgressChanged on the thread that started the worker
                    ' and passes gOLPhonebookWork as UserState. The same object goes with every
                    ' report, so the handler sees the Data list while this thread may still be
                    ' adding to it. ReportProgress does not range-check the percentage, which is
                    ' what lets the negative codes through. It throws InvalidOperationException
                    ' unless WorkerReportsProgress is True.
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    Try
                        ' The walk fills gOLPhonebookWork.Data itself. Its exceptions are
                        ' swallowed, so a walk that fails midway still reaches the log lines and
                        ' the final code with the entries added so far.
                        modOutlook.WalkContactFolders(gobjOutlookFolder, 1, gOLPhonebookWork)
                    Catch ex As Exception
                    End Try
                End If

                Try
                    Dim log_add2 As Log_Add_Delegate
                    log_add2 = AddressOf modApplication.log_add
                    Dim strOut2(1) As String

                    strOut2(0) = "OUTLOOK"
                    ' Data.Count is read after the walk, so this line shows the size of the list
                    ' the walk left behind.
                    strOut2(1) = "Outlook Phonebook (" & gOLPhonebookWork.Name & ") entries created: " & gOLPhonebookWork.Data.Count

                    Me.Invoke(log_add2, strOut2)
                    ' The array is refilled for the second line. This works only because Invoke
                    ' waits, so the first call has finished with the array before it is
                    ' overwritten.
                    strOut2(0) = "OUTLOOK"
                    strOut2(1) = "Outlook Folder (" & gobjOutlookFolder.Name & ") items found: " & gobjOutlookFolder.Items.Count

                    Me.Invoke(log_add2, strOut2)
                Catch ex As Exception
                End Try

                ' DataSource is set again right before the final report.
                gOLPhonebookWork.DataSource = enumDataSource.OutlookContacts
                ' In this handler the flag is read once, after the walk, and only chooses the
                ' final code: -3 when a stop was requested, -2 otherwise.
                If gStopSynchronization = True Then
                    OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                Else
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                End If

            ' When gCDOSession is Nothing, this branch adds nothing and sends no progress at all,
            ' not even -1.
            Case AllPhoneBooks.enumDataSource.OutlookAdressList
                If Not gCDOSession Is Nothing Then
                    Try
                        ' An exception from enumerating the address lists, outside the inner Trys,
                        ' ends the walk of all lists. The Catch at the bottom of this branch only
                        ' logs it, and no final code is sent.
                        For Each objCDOAddressList In gCDOSession.addresslists
                            ' Reset for every list, but only the matching list's entries reach the
                            ' progress step, so the percentage refers to that list alone.
                            intRetVal = 0
                            strTemp1 = "Part -1"
                            If Not objCDOAddressList Is Nothing Then
                                strTemp1 = "Part 0"

                                ' This Try covers one address list. Its Catch shows a MsgBox with
                                ' the last Part label, and the enumeration then continues with the
                                ' next list.
                                Try

                                    ' Only the address list whose name equals OutlookFolderName is
                                    ' read; all other lists are enumerated and skipped.
                                    If gOLPhonebookWork.OutlookFolderName = objCDOAddressList.name Then
                                        strTemp1 = "Part 0a"

                                        ' -1 goes out only when a matching list is found. If no
                                        ' list matches OutlookFolderName, the branch ends without
                                        ' any progress code and adds nothing.
                                        OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                                        ' This Try covers the entry loop and the final report. An
                                        ' exception escaping the entry enumeration ends reading of
                                        ' this list, shows the MsgBox below and skips the list's
                                        ' final code.
                                        Try
                                            strTemp1 = "Part 1"
                                            For Each Objekt In objCDOAddressList.AddressEntries
                                                objCDOAddressEntry = Objekt
                                                strTemp1 = "Part 2"
                                                ' Incremented before the entry is read, so an entry
                                                ' whose fields all fail still advances the progress
                                                ' count.
                                                intRetVal = intRetVal + 1

                                                Try
                                                    Dim objNewEntry As strucPhonebookData
                                                    ' This first instance is only a placeholder until a
                                                    ' number is found. Each number below creates its own
                                                    ' entry, so one address entry yields up to three
                                                    ' separate entries, and an entry without numbers
                                                    ' yields none.
                                                    objNewEntry = New strucPhonebookData
                                                    strTemp1 = "Part 3"

                                                    ' Each property is read in its own Try, so one
                                                    ' missing property doesn't stop the others of this
                                                    ' entry.
                                                    Try
                                                        objCDOProperty = Nothing
                                                        ' The property is looked up by its numeric tag. If
                                                        ' the entry lacks it, or its value can't become a
                                                        ' String, the Catch logs the message together with
                                                        ' the exception text.
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3001001F)
                                                        strCDOName = objCDOProperty.Value
                                                        ' Commas are replaced by spaces in every stored text
                                                        ' field, in all branches; keep this when adding a
                                                        ' field.
                                                        strCDOName = strCDOName.Replace(",", " ")
                                                    Catch ex As Exception
                                                        log_add("OUTLOOK", "Outlook address: Name - CDOName Field not assigned: " & ex.Message)
                                                    End Try

                                                    strTemp1 = "Part 4"
                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&HFFF0102)
                                                        ' The value is turned into a String on assignment.
                                                        ' It becomes the stem to which H, B or M is added
                                                        ' below.
                                                        strCDOID = objCDOProperty.Value
                                                    Catch ex As Exception
                                                        log_add("OUTLOOK", "Outlook address: ID - CDOName Field not assigned: " & ex.Message)
                                                    End Try

                                                    strTemp1 = "Part 5"
                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3003001E)
                                                        ' A failed e-mail read is not logged, unlike the
                                                        ' name and ID reads.
                                                        strCDOEmail = objCDOProperty.Value
                                                        strCDOEmail = strCDOEmail.Replace(",", " ")
                                                    Catch ex As Exception
                                                    End Try

                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3A15001F)
                                                        strCDODefaultPhone = objCDOProperty.Value
                                                        strCDODefaultPhone = strCDOEmail.Replace(",", " ")
                                                    Catch ex As Exception
                                                    End Try

                                                    strTemp1 = "Part 6"
                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3A09001F)
                                                        ' Only a non-empty value yields an entry; the same
                                                        ' pattern follows for the business and mobile
                                                        ' numbers.
                                                        If Not objCDOProperty Is Nothing Then
                                                            strCDOPhone = objCDOProperty.Value

                                                            If strCDOPhone <> "" Then
                                                                objNewEntry = New strucPhonebookData
                                                                ' Name and e-mail come from the values read above,
                                                                ' so all numbers of one address entry carry the same
                                                                ' name and e-mail.
                                                                objNewEntry.Name = strCDOName
                                                                objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                                objNewEntry.Email = strCDOEmail
                                                                ' Home is set first and is replaced only when the
                                                                ' length test below succeeds. The test counts
                                                                ' characters after commas were turned into spaces.
                                                                ' With a limit of 4, "12,34" becomes "12 34" of
                                                                ' length 5 and stays Home, while "1234" becomes
                                                                ' Intern.
                                                                objNewEntry.Attribute = Home
                                                                Try
                                                                    ' A number no longer than intMaxDigitInternalNumber
                                                                    ' counts as internal. With a limit of 4, "2345"
                                                                    ' becomes Intern and gets the default server name,
                                                                    ' while "12345678" stays Home. The same test follows
                                                                    ' every number kind below and in the other branches.
                                                                    If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                                        objNewEntry.Attribute = Intern
                                                                        ' Only Intern entries get a server here. External
                                                                        ' numbers keep the Server the new entry started
                                                                        ' with.
                                                                        objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                                ' The fixed suffix keeps the three numbers of one
                                                                ' entry apart: an entry whose ID is X yields XH, XB
                                                                ' and XM. The suffix doesn't follow the Intern test,
                                                                ' so an internal home number still ends in H.
                                                                objNewEntry.ID = strCDOID & "H"
                                                                ' Each entry carries its source kind and the GUID of
                                                                ' the phonebook being loaded, which links it to
                                                                ' gOLPhonebookWork.
                                                                objNewEntry.DataSource = OutlookAdressList
                                                                objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                                ' Entries are only appended. This handler never
                                                                ' clears Data, so anything already in the list stays
                                                                ' ahead of them.
                                                                gOLPhonebookWork.Data.Add(objNewEntry)
                                                            End If
                                                        End If

                                                    Catch ex As Exception
                                                    End Try

                                                    strTemp1 = "Part 7"
                                                    ' Each number kind is read in its own Try, so a
                                                    ' missing business number doesn't stop the mobile
                                                    ' one from being read.
                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3A08001F)
                                                        If Not objCDOProperty Is Nothing Then
                                                            strCDOPhone = objCDOProperty.Value

                                                            If strCDOPhone <> "" Then
                                                                objNewEntry = New strucPhonebookData
                                                                objNewEntry.Name = strCDOName
                                                                objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                                objNewEntry.Email = strCDOEmail
                                                                ' The business number follows the same steps as the
                                                                ' home number, starting from Business and ending its
                                                                ' ID in B.
                                                                objNewEntry.Attribute = Business
                                                                Try
                                                                    If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                                        objNewEntry.Attribute = Intern
                                                                        objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                                objNewEntry.ID = strCDOID & "B"
                                                                objNewEntry.DataSource = OutlookAdressList
                                                                objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                                gOLPhonebookWork.Data.Add(objNewEntry)
                                                            End If
                                                        End If

                                                    Catch ex As Exception
                                                    End Try

                                                    strTemp1 = "Part 8"
                                                    Try
                                                        objCDOProperty = Nothing
                                                        objCDOProperty = objCDOAddressEntry.Fields(&H3A1C001F)
                                                        If Not objCDOProperty Is Nothing Then
                                                            strCDOPhone = objCDOProperty.Value

                                                            If strCDOPhone <> "" Then
                                                                objNewEntry = New strucPhonebookData
                                                                objNewEntry.Name = strCDOName
                                                                objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                                objNewEntry.Email = strCDOEmail
                                                                ' Mobile is the third and last number kind read from
                                                                ' an address entry, and its ID ends in M.
                                                                objNewEntry.Attribute = Mobile
                                                                Try
                                                                    If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                                        objNewEntry.Attribute = Intern
                                                                        objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                                objNewEntry.ID = strCDOID & "M"
                                                                objNewEntry.DataSource = OutlookAdressList
                                                                objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                                gOLPhonebookWork.Data.Add(objNewEntry)
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try

                                                    strTemp1 = "Part 9"

                                                Catch ex As Exception
                                                End Try

                                                strTemp1 = "Part 9"
                                                Try
                                                    ' Progress goes out every twentieth of the list.
                                                    ' With 400 entries the divisor is 20, so reports are
                                                    ' sent at entries 20, 40 and so on, as 5 %, 10 % and
                                                    ' so on. With fewer than 20 entries the divisor is
                                                    ' 0, Mod throws, and the Catch below swallows it, so
                                                    ' such lists report no percentage at all.
                                                    If intRetVal Mod Int(objCDOAddressList.AddressEntries.count / 20) = 0 Then
                                                        ' The quotient uses floating division and is
                                                        ' converted to Integer when passed. With 410 entries
                                                        ' the divisor is Int(20.5) = 20, so the last report
                                                        ' comes at entry 400 as 400 / 410 * 100 ≈ 97.6, sent
                                                        ' as 98. Entries 401 to 410 send none.
                                                        OutlookAddressListBackGroundWorker.ReportProgress((intRetVal / objCDOAddressList.AddressEntries.count) * 100, gOLPhonebookWork)
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                strTemp1 = "Part 10"
                                                Try
                                                    ' After each entry the loop pumps messages and
                                                    ' sleeps 10 ms, so 1,000 entries take at least 10 s.
                                                    For i = 1 To 100
                                                        Application.DoEvents()
                                                    Next
                                                    Thread.Sleep(10)
                                                Catch ex As Exception
                                                    ' A failure while pumping messages is logged with
                                                    ' its message, and the entry loop goes on with the
                                                    ' stop check.
                                                    strTemp1 = "Part 11"
                                                    log_add("OUTLOOK", "Outlook address give DoEvents failed: " & ex.Message)
                                                End Try
                                                ' The stop flag is checked after each entry, so at
                                                ' most the current entry completes after a stop
                                                ' request.
                                                If gStopSynchronization = True Then Exit For
                                            Next

                                            strTemp1 = "Part 12"
                                            ' As in the other branches, the final report of this
                                            ' list carries the branch's own DataSource value.
                                            gOLPhonebookWork.DataSource = enumDataSource.OutlookAdressList

                                            strTemp1 = "Part 13"

                                            Try
                                                ' The finished code -2 is sent only when something
                                                ' was read and no stop was requested. A list that
                                                ' yields no entries ends with -3 and the "stopped"
                                                ' log line, just like a stop.
                                                If (gOLPhonebookWork.Data.Count > 0) And (gStopSynchronization = False) Then
                                                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                                                Else
                                                    OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                                                    ' log_add is called directly on this worker thread
                                                    ' here, not through Invoke as in the contacts
                                                    ' branch.
                                                    log_add("OUTLOOK", "Outlook address ReportProgress: Synchronization has been stopped. No error occured")
                                                End If
                                            Catch ex As Exception
                                                strTemp1 = "Part 14"
                                                log_add("OUTLOOK", "Outlook address ReportProgress failed: " & ex.Message)
                                            End Try
                                            strTemp1 = "Part 15"

                                        Catch ex As Exception
                                            ' MsgBox is raised on the worker thread and blocks it
                                            ' until the message is dismissed. After that, the
                                            ' enumeration moves on to the next address list.
                                            MsgBox("Outlook Address List synch failed: " & strTemp1 & "  " & ex.Message)
                                        End Try

                                    End If
                                    strTemp1 = "Part 16"
                                Catch ex As Exception
                                    MsgBox("Outlook Address List synch failed2: " & strTemp1 & "  " & ex.Message)
                                End Try
                                Try
                                    ' Setting the For Each variable to Nothing doesn't end the
                                    ' enumeration; the next list still comes from the enumerator.
                                    objCDOAddressList = Nothing
                                    objCDOAddressEntry = Nothing
                                    objCDOProperty = Nothing
                                Catch ex As Exception
                                End Try
                            End If

                        Next

                    Catch ex As Exception
                        log_add("OUTLOOK", "Outlook address list synch failed: " & ex.Message)
                    End Try

                End If

            Case AllPhoneBooks.enumDataSource.LotusNotesContacts
                ' One variable serves the whole branch. A fresh instance is assigned before each
                ' Add, so entries already added are not changed afterwards.
                Dim objNewEntry As strucPhonebookData

                ' Without a Notes session, no -1 is sent and nothing is read, yet the branch still
                ' ends with -3 or -2 below.
                If Not gdomSession Is Nothing Then
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)
                    Try
                        If Not gdomSession Is Nothing Then
                            ' The walk reads gdomView, which is set outside this handler. If it is
                            ' Nothing, the call throws, the empty Catch ends the branch, and the
                            ' final code still follows.
                            gdomDocument = gdomView.GETFIRSTDOCUMENT

                            ' Documents are visited from GETFIRSTDOCUMENT until GETNEXTDOCUMENT
                            ' returns Nothing.
                            Do While Not gdomDocument Is Nothing
                                ' The three name parts share one Try, so an unreadable FirstName
                                ' also skips MiddleInitial and LastName. The name then stays empty
                                ' and the document is skipped. Each non-empty part is fetched
                                ' twice, once for the test and once for the value.
                                Try
                                    ' Reset so that a document whose name items can't be read
                                    ' doesn't reuse the previous document's name.
                                    strCDOName = ""
                                    ' Item values come back as arrays, and (0) takes the first
                                    ' value. Parts are joined with single spaces, so a document
                                    ' with only LastName X gets the name " X", with a leading
                                    ' space.
                                    If gdomDocument.GETITEMVALUE("FirstName")(0) <> "" Then
                                        strCDOName = gdomDocument.GETITEMVALUE("FirstName")(0)
                                    End If

                                    If gdomDocument.GETITEMVALUE("MiddleInitial")(0) <> "" Then
                                        strCDOName = strCDOName & " " & gdomDocument.GETITEMVALUE("MiddleInitial")(0)
                                    End If

                                    If gdomDocument.GETITEMVALUE("LastName")(0) <> "" Then
                                        strCDOName = strCDOName & " " & gdomDocument.GETITEMVALUE("LastName")(0)
                                    End If
                                    strCDOName = strCDOName.Replace(",", " ")
                                Catch ex As Exception
                                End Try

                                ' Documents without any name part yield no entries and get no
                                ' pause.
                                If strCDOName.Length > 0 Then

                                    Try
                                        ' The ID is the name itself, so two contacts with the same
                                        ' name get the same IDs.
                                        strCDOID = strCDOName
                                        ' The ID is assigned before the e-mail read, so it is set
                                        ' even when MailAddress can't be read.
                                        strCDOEmail = gdomDocument.GETITEMVALUE("MailAddress")(0)
                                        strCDOEmail = strCDOEmail.Replace(",", " ")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Reset so that a failing read doesn't add the previous
                                        ' number again.
                                        strCDOPhone = ""
                                        ' PhoneNumber becomes a Home entry, OfficePhoneNumber a
                                        ' Business entry and CellPhoneNumber a Mobile entry, each
                                        ' only when it is not empty and each in its own Try.
                                        strCDOPhone = gdomDocument.GETITEMVALUE("PhoneNumber")(0)

                                        If strCDOPhone <> "" Then
                                            objNewEntry = New strucPhonebookData
                                            objNewEntry.Name = strCDOName
                                            objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                            objNewEntry.Email = strCDOEmail
                                            objNewEntry.Attribute = Home
                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = Intern
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            objNewEntry.ID = strCDOID & "H"
                                            objNewEntry.DataSource = LotusNotesContacts

                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If

                                    Catch ex As Exception
                                    End Try

                                    Try
                                        strCDOPhone = ""
                                        strCDOPhone = gdomDocument.GETITEMVALUE("OfficePhoneNumber")(0)

                                        If strCDOPhone <> "" Then
                                            objNewEntry = New strucPhonebookData
                                            objNewEntry.Name = strCDOName
                                            objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                            objNewEntry.Email = strCDOEmail
                                            objNewEntry.Attribute = Business
                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = Intern
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            objNewEntry.ID = strCDOID & "B"
                                            objNewEntry.DataSource = LotusNotesContacts

                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If

                                    Catch ex As Exception
                                    End Try

                                    Try
                                        strCDOPhone = ""
                                        strCDOPhone = gdomDocument.GETITEMVALUE("CellPhoneNumber")(0)

                                        If strCDOPhone <> "" Then
                                            objNewEntry = New strucPhonebookData
                                            objNewEntry.Name = strCDOName
                                            objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                            objNewEntry.Email = strCDOEmail
                                            objNewEntry.Attribute = Mobile
                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = Intern
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            objNewEntry.ID = strCDOID & "M"
                                            objNewEntry.DataSource = LotusNotesContacts

                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If

                                    Catch ex As Exception
                                    End Try

                                    For i = 1 To 100
                                        Application.DoEvents()
                                    Next
                                    ' Here the pause is 20 ms per named document.
                                    Thread.Sleep(20)

                                End If

                                ' The next document is fetched for unnamed documents too, so they
                                ' are skipped instead of ending the loop.
                                Try
                                    ' GETNEXTDOCUMENT takes the current document and returns the
                                    ' one after it in the view.
                                    gdomDocument = gdomView.GETNEXTDOCUMENT(gdomDocument)
                                Catch ex As Exception
                                End Try

                                ' Checked after the next document is fetched, so a stop ends the
                                ' loop before that document is read.
                                If gStopSynchronization = True Then Exit Do

                            Loop
                        End If

                    Catch ex As Exception
                    End Try
                End If

                ' Every path through this branch reaches this point, including a missing session
                ' or a failed walk, so the branch always ends with exactly one of -3 or -2.
                gOLPhonebookWork.DataSource = enumDataSource.LotusNotesContacts
                If gStopSynchronization = True Then
                    OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                Else
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                End If

            Case AllPhoneBooks.enumDataSource.DavidContacts

                ' Only gDavidApp is tested, while the loop reads gDavidArchive, so both are needed
                ' for any entries. Without gDavidApp the branch sends no progress at all.
                If Not gDavidApp Is Nothing Then

                    Try
                        intRetVal = 0
                        OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                        Try
                            ' Every contact with a display name yields up to three entries:
                            ' private, office and mobile.
                            For Each objOutlookContact In gDavidArchive.Addressbook
                                ' Counts every contact, including contacts without a display name
                                ' that yield no entries.
                                intRetVal = intRetVal + 1

                                Try
                                    Dim objNewEntry As strucPhonebookData
                                    objNewEntry = Nothing

                                    Try
                                        ' Name, ID and e-mail share one Try. A failing EMail read
                                        ' still leaves name and ID set, because they are assigned
                                        ' first.
                                        strCDOName = objOutlookContact.DisplayName
                                        strCDOName = strCDOName.Replace(",", " ")

                                        ' The ID is the display name.
                                        strCDOID = strCDOName
                                        strCDOEmail = objOutlookContact.EMail
                                        strCDOEmail = strCDOEmail.Replace(",", " ")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' A contact whose display name is empty yields no entries.
                                        If strCDOName.Length > 0 Then
                                            strCDOPhone = ""

                                            Try
                                                ' Each number is read in its own Try, so a contact
                                                ' whose AddressItem lacks one number still yields
                                                ' the others. PhonePrivate becomes Home, PhoneOffice
                                                ' Business and PhoneMobile Mobile.
                                                strCDOPhone = objOutlookContact.AddressItem.PhonePrivate
                                                If strCDOPhone <> "" Then
                                                    objNewEntry = New strucPhonebookData
                                                    objNewEntry.Name = strCDOName
                                                    objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                    objNewEntry.Email = strCDOEmail
                                                    objNewEntry.Attribute = Home
                                                    Try
                                                        If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                            objNewEntry.Attribute = Intern
                                                            objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                    objNewEntry.ID = strCDOID & "H"
                                                    objNewEntry.DataSource = OutlookAdressList
                                                    objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                    gOLPhonebookWork.Data.Add(objNewEntry)
                                                End If
                                            Catch ex As Exception
                                            End Try

                                            strCDOPhone = ""
                                            Try
                                                strCDOPhone = objOutlookContact.AddressItem.PhoneOffice
                                                If strCDOPhone <> "" Then
                                                    objNewEntry = New strucPhonebookData
                                                    objNewEntry.Name = strCDOName
                                                    objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                    objNewEntry.Email = strCDOEmail
                                                    objNewEntry.Attribute = Business
                                                    Try
                                                        If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                            objNewEntry.Attribute = Intern
                                                            objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                    objNewEntry.ID = strCDOID & "B"
                                                    objNewEntry.DataSource = OutlookAdressList
                                                    objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                    gOLPhonebookWork.Data.Add(objNewEntry)
                                                End If
                                            Catch ex As Exception
                                            End Try

                                            strCDOPhone = ""
                                            Try
                                                strCDOPhone = objOutlookContact.AddressItem.PhoneMobile
                                                If strCDOPhone <> "" Then
                                                    objNewEntry = New strucPhonebookData
                                                    objNewEntry.Name = strCDOName
                                                    objNewEntry.Number = strCDOPhone.Replace(",", " ")
                                                    objNewEntry.Email = strCDOEmail
                                                    objNewEntry.Attribute = Mobile
                                                    Try
                                                        If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                            objNewEntry.Attribute = Intern
                                                            objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                    objNewEntry.ID = strCDOID & "M"
                                                    objNewEntry.DataSource = OutlookAdressList
                                                    objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                                    gOLPhonebookWork.Data.Add(objNewEntry)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If

                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                End Try
                                Try
                                    OutlookAddressListBackGroundWorker.ReportProgress((intRetVal / objCDOAddressList.AddressEntries.count) * 100, gOLPhonebookWork)
                                Catch ex As Exception
                                End Try

                                For i = 1 To 100
                                    Application.DoEvents()
                                Next
                                Thread.Sleep(10)

                                If gStopSynchronization = True Then Exit For
                            Next
                            ' Reached only when the contact loop itself didn't throw. An exception
                            ' from the enumeration is logged by the Catch below, and then no final
                            ' code is sent.
                            gOLPhonebookWork.DataSource = enumDataSource.DavidContacts
                            If gStopSynchronization = True Then
                                OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                            Else
                                OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                            End If

                        Catch ex As Exception
                            log_add("FILE", "David Address book synch failed1: " & ex.Message)
                        End Try

                    Catch ex As Exception
                        ' The two texts tell apart a failure inside the contact loop (failed1) and
                        ' one in the -1 report before it (failed2).
                        log_add("FILE", "David Address book synch failed2: " & ex.Message)
                    End Try

                End If

            Case AllPhoneBooks.enumDataSource.SQL
                ' command, dataread and conn are declared outside the Trys so that the Finally of
                ' the reading block can release them.
                Dim command As SqlCommand = Nothing
                Dim dataread As SqlDataReader = Nothing
                Dim conn As SqlConnection = New SqlConnection
                Dim blnDataset As Boolean = False
                Dim intMaxRec As Integer = 0

                Try
                    log_add("FILE", "SQL-Info: SQLGetPhonebook has been entered")
                    ' -1 goes out before any connection attempt, so the receiver sees the start
                    ' even when the connection then fails.
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    ' The login is always SQL Server authentication with SQLUser and SQLPW; no
                    ' integrated-security keyword is written.
                    sConnectionString = "Data Source=" & gOLPhonebookWork.SQLServerName & ";User ID=" & gOLPhonebookWork.SQLUser & ";Password=" & gOLPhonebookWork.SQLPW & ";Persist Security Info=True;Initial Catalog=" & gOLPhonebookWork.SQLDatabase

                    conn = New SqlConnection(sConnectionString)
                    Try
                        ' A first query counts the rows so that progress can be shown as a
                        ' percentage; on any failure intMaxRec stays 0.
                        sSql = "SELECT COUNT(1) as ""RecNumber"" FROM " & gOLPhonebookWork.SQLTable

                        command = New SqlCommand(sSql, conn)
                        conn.Open()
                        command = New SqlCommand(sSql, conn)
                        dataread = command.ExecuteReader()
                        ' Only the first row is read: COUNT returns one row, and Exit While leaves
                        ' right after it.
                        While dataread.Read()
                            ' The count passes through Trim as text and is converted back to
                            ' Integer on assignment.
                            intMaxRec = Trim(dataread("RecNumber"))
                            Exit While
                        End While

                    Catch

                    End Try
                    ' Reader and connection are closed before the same connection object is opened
                    ' again for the data query.
                    Try
                        If dataread.IsClosed = False Then dataread.Close()
                        ' The same SqlConnection can be opened again after Close, since it keeps
                        ' its connection string; the data query below relies on this.
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        command.Dispose()
                    Catch
                    End Try

                    ' The table name is inserted as configured, so a name that needs quoting has
                    ' to carry its own brackets in SQLTable.
                    sSql = "SELECT * FROM " & gOLPhonebookWork.SQLTable
                    command = New SqlCommand(sSql, conn)
                    Try
                        ' Only SqlException is caught here. Any other exception from Open leaves
                        ' the branch through its outer Catch, which logs it and sends no final
                        ' code.
                        conn.Open()
                    Catch ex As SqlException
                        log_add("FILE", "SQL-connection to " & gOLPhonebookWork.SQLServerName & "(database=" & gOLPhonebookWork.SQLDatabase & ") failed: " & ex.Message)
                    End Try

                    ' Rows are read only when the connection opened; a failed open is logged and
                    ' skips straight to the final report.
                    If conn.State = ConnectionState.Open Then
                        command = New SqlCommand(sSql, conn)
                        Try
                            dataread = command.ExecuteReader()
                        Catch
                        End Try
                        Dim intArrayIndex As Integer = 1

                        Try
                            intRetVal = 0

                            ' Read moves forward one row at a time, so each row is visited once,
                            ' in the order the server returns it.
                            Do While dataread.Read
                                ' Each row becomes one entry per configured phone field. With
                                ' three fields in arrFieldPhoneList, a row yields up to three
                                ' entries that share name, address, e-mail and server.
                                For intArrayIndex = 0 To gOLPhonebookWork.arrFieldPhoneList.Count - 1
                                    Dim objNewEntry As strucPhonebookData
                                    ' A fresh entry for each phone field, so the entries from one
                                    ' row never share an instance.
                                    objNewEntry = New strucPhonebookData
                                    Try
                                        Try
                                            ' A NULL column can't be converted to text for Trim
                                            ' and throws. Because all name parts share this Try,
                                            ' the later parts are skipped too: a NULL first-name
                                            ' column with last name X leaves the name without
                                            ' either part.
                                            If gOLPhonebookWork.FieldName1.Length > 0 Then objNewEntry.Name = Trim(dataread.Item(gOLPhonebookWork.FieldName1))
                                            ' Name parts are joined with single spaces. All three
                                            ' parts share one Try, so a column that can't be read
                                            ' also skips the parts after it.
                                            If gOLPhonebookWork.FieldName2.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(dataread.Item(gOLPhonebookWork.FieldName2))
                                            If gOLPhonebookWork.FieldName3.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(dataread.Item(gOLPhonebookWork.FieldName3))
                                        Catch
                                        End Try

                                        Try
                                            ' Each address part is read from its own configured
                                            ' column, and an empty field name skips that part
                                            ' without breaking the joining.
                                            If gOLPhonebookWork.FieldAddress1.Length > 0 Then objNewEntry.Address = Trim(dataread.Item(gOLPhonebookWork.FieldAddress1))
                                            ' Address parts are joined with CR LF. As with the
                                            ' name, one unreadable column skips the rest of the
                                            ' address.
                                            If gOLPhonebookWork.FieldAddress2.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress2))
                                            If gOLPhonebookWork.FieldAddress3.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress3))
                                            If gOLPhonebookWork.FieldAddress4.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress4))
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldEmail.Length > 0 Then objNewEntry.Email = Trim(dataread.Item(gOLPhonebookWork.FieldEmail))
                                        Catch
                                        End Try

                                        Try
                                            ' The server column is optional. When it is not
                                            ' configured or gives an empty value, the DELOGIN and
                                            ' IP_Phone rule below may fill in the default server.
                                            If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objNewEntry.Server = Trim(dataread.Item(gOLPhonebookWork.FieldTSAPIServer))
                                        Catch
                                        End Try

                                        Try
                                            ' Address is not among these fields, so its commas
                                            ' stay in this branch.
                                            objNewEntry.Name = objNewEntry.Name.Replace(",", " ")
                                            objNewEntry.Email = objNewEntry.Email.Replace(",", " ")
                                            objNewEntry.Server = objNewEntry.Server.Replace(",", " ")

                                        Catch ex As Exception
                                        End Try

                                        Try
                                            Dim objDBPhoneField As clsFieldPhoneData
                                            objDBPhoneField = Nothing
                                            ' The item at intArrayIndex supplies both the column
                                            ' and the attribute for this entry. A NULL value in
                                            ' that column throws before Attribute is assigned, so
                                            ' the entry keeps the number and attribute it started
                                            ' with.
                                            objDBPhoneField = gOLPhonebookWork.arrFieldPhoneList(intArrayIndex)
                                            If objDBPhoneField.FieldName.Length > 0 Then
                                                objNewEntry.Number = Trim(dataread.Item(objDBPhoneField.FieldName))
                                                objNewEntry.Attribute = objDBPhoneField.Attribute
                                            End If
                                            objNewEntry.Number = objNewEntry.Number.Replace(",", " ")
                                        Catch
                                        End Try

                                        ' A configured phone attribute is kept; an entry whose field has none becomes
                                        ' Business, or Intern when the number is short enough.
                                        If objNewEntry.Attribute = enumAttribute.Undefined Then
                                            objNewEntry.Attribute = enumAttribute.Business

                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = enumAttribute.Intern
                                                End If
                                            Catch
                                            End Try
                                        End If

                                        ' Only the external kinds lose the trunk access code; an
                                        ' Intern number is left as read.
                                        Select Case objNewEntry.Attribute
                                            Case enumAttribute.Home, enumAttribute.Business, enumAttribute.Mobile, enumAttribute.Pager  'Attribute 1-4
                                                If gOLPhonebookWork.CutTrunkAccessCode = True Then
                                                    ' The number is replaced by the function's result,
                                                    ' called with False and an empty string, and only
                                                    ' when the phonebook's CutTrunkAccessCode is set.
                                                    objNewEntry.Number = prepare_cutaccesscode(objNewEntry.Number, False, "")
                                                End If
                                        End Select

                                        ' DELOGIN and IP_Phone entries without a server value fall
                                        ' back to the default server name. Other kinds keep an
                                        ' empty server.
                                        If objNewEntry.Server.Length = 0 Then
                                            ' A server read from the source always wins. The
                                            ' default applies only to empty servers of DELOGIN and
                                            ' IP_Phone entries.
                                            Select Case objNewEntry.Attribute
                                                Case enumAttribute.DELOGIN, enumAttribute.IP_Phone
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                            End Select
                                        End If

                                        If gOLPhonebookWork.FieldID.Length > 0 Then
                                            objNewEntry.ID = Trim(dataread.Item(gOLPhonebookWork.FieldID))
                                        Else
                                            objNewEntry.ID = objNewEntry.Name
                                        End If

                                        ' The ID is FieldID, or else the name, followed by the
                                        ' final attribute's character. Two phone fields of one row
                                        ' that end with the same attribute therefore get the same
                                        ' ID.
                                        objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar
                                        objNewEntry.DataSource = SQL
                                        objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID
                                    Catch
                                    End Try

                                    ' An entry needs a non-blank name. With NoEntryIfNoNumber set
                                    ' it also needs a number; otherwise name-only entries are
                                    ' kept.
                                    If objNewEntry.Name.Trim.Length > 0 Then
                                        ' Not binds tighter than Or, so the test reads (Not
                                        ' NoEntryIfNoNumber) Or (number not empty). With the
                                        ' setting off, a row with three phone fields of which only
                                        ' one is filled yields three entries, two of them without
                                        ' a number.
                                        If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If
                                    End If
                                Next
                                ' Counts rows, not entries. It is the numerator of the percentage
                                ' against the COUNT result.
                                intRetVal = intRetVal + 1

                                Try
                                    ' If the count query failed, intMaxRec is still 0. The
                                    ' quotient is then infinite, converting it to ReportProgress's
                                    ' Integer argument throws, and the Catch below swallows it.
                                    ' Rows are still read, but no percentage is shown.
                                    OutlookAddressListBackGroundWorker.ReportProgress((intRetVal / intMaxRec) * 100, gOLPhonebookWork)
                                Catch ex As Exception
                                End Try

                                For i = 1 To 100
                                    Application.DoEvents()
                                Next
                                ' Each row sleeps 2 ms, so 10,000 rows take at least 20 s.
                                Thread.Sleep(2)
                                ' Checked once per row, after all its phone fields were handled,
                                ' so a stop never leaves a row half read.
                                If gStopSynchronization = True Then Exit Do
                            Loop

                            gOLPhonebookWork.DataSource = enumDataSource.SQL
                            If gStopSynchronization = True Then
                                OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                            Else
                                OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                            End If

                        Catch ex As SqlException
                            log_add("FILE", "SQL-Error: " & ex.Message)
                        Finally
                            ' Reader, command and connection are released here whether or not rows
                            ' were read.
                            If dataread.IsClosed = False Then dataread.Close()
                            command.Dispose()
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            ' The connection is disposed here, so nothing after this block may use
                            ' conn again; the closing -2 below doesn't touch it.
                            conn.Dispose()
                        End Try

                    End If
                    ' Reached also when the connection couldn't be opened, so -2 is reported in
                    ' that case too.
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "SQL phonebook synch failed2: " & ex.Message)
                End Try

            Case AllPhoneBooks.enumDataSource.LDAP
                ' i first indexes objProperties while it is filled and is reset to 0 before the
                ' result loop, where it counts results.
                Dim i As Integer = 0
                ' Created before the Trys so that the Finally of the result block can dispose it.
                Dim searcher As New System.DirectoryServices.DirectorySearcher
                Dim results As System.DirectoryServices.SearchResultCollection = Nothing
                Dim ldapPath As String = ""
                Dim LDAPPort As String = ""

                Try
                    log_add("FILE", "LDAP-Info: LDAP has been entered")
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    Select Case gOLPhonebookWork.LDAPPort
                        Case 0, 389
                            LDAPPort = ""
                        Case Else
                            LDAPPort = ":" & gOLPhonebookWork.LDAPPort
                    End Select

                    If gOLPhonebookWork.LDAPDN.Length = 0 Then
                        ldapPath = "LDAP://" & gOLPhonebookWork.LDAPServerName & LDAPPort
                    Else
                        ldapPath = "LDAP://" & gOLPhonebookWork.LDAPServerName & LDAPPort & "/" & gOLPhonebookWork.LDAPDN
                    End If


                    Dim objProperties As String() = Nothing
                    If True Then
                        ' The attributes to request are collected in the order name, address,
                        ' server, e-mail, ID and then phone. Only non-empty field names are added.
                        Dim objArray As ArrayList = New ArrayList()

                        If gOLPhonebookWork.FieldName1.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldName1)
                        If gOLPhonebookWork.FieldName2.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldName2)
                        If gOLPhonebookWork.FieldName3.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldName3)

                        If gOLPhonebookWork.FieldAddress1.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldAddress1)
                        If gOLPhonebookWork.FieldAddress2.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldAddress2)
                        If gOLPhonebookWork.FieldAddress3.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldAddress3)
                        If gOLPhonebookWork.FieldAddress4.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldAddress4)

                        If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldTSAPIServer)

                        If gOLPhonebookWork.FieldEmail.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldEmail)

                        If gOLPhonebookWork.FieldID.Length > 0 Then objArray.Add(gOLPhonebookWork.FieldID)

                        Try
                            Dim tmp As String()
                            ' FieldPhone is a comma-separated list whose items may carry "||" and
                            ' a suffix. Only the part before "||" is the attribute to load, so
                            ' "telephoneNumber||a,mobile||b" requests telephoneNumber and mobile.
                            Dim arr As String() = Split(gOLPhonebookWork.FieldPhone, ",")
                            For a = 0 To UBound(arr)
                                ' An item without || splits into a single element, so tmp(0) is
                                ' the whole item. An item with it drops everything from || on.
                                tmp = Split(arr(a), "||")
                                objArray.Add(tmp(0))
                            Next
                        Catch

                        End Try

                        Try
                            ' An empty field list gives an empty array here, since ReDim to an
                            ' upper bound of -1 creates zero elements.
                            ReDim objProperties(objArray.Count - 1)
                            For i = 0 To UBound(objProperties)
                                objProperties(i) = objArray(i)
                            Next
                        Catch
                        End Try

                    End If

                    With searcher
                        ' Only these attributes come back with each result; a field left out of
                        ' this list can't be read below.
                        .PropertiesToLoad.AddRange(objProperties)
                        ' The user name selects the bind. Empty binds with the credentials the
                        ' process runs under. "(EMPTY)", in any letter case, binds with an
                        ' explicitly empty user and password. Anything else binds with LDAPUser
                        ' and LDAPPW.
                        Select Case UCase(gOLPhonebookWork.LDAPUser)
                            Case ""
                                .SearchRoot = New System.DirectoryServices.DirectoryEntry(ldapPath)
                            Case "(EMPTY)"
                                .SearchRoot = New System.DirectoryServices.DirectoryEntry(ldapPath, "", "")
                            Case Else
                                .SearchRoot = New System.DirectoryServices.DirectoryEntry(ldapPath, gOLPhonebookWork.LDAPUser, gOLPhonebookWork.LDAPPW)
                        End Select
                        If gOLPhonebookWork.LDAPFilter = "" Then
                            ' Without a configured filter, every object that has a surname
                            ' attribute is returned.
                            .Filter = "(sn=*)"
                        Else
                            ' A configured filter replaces the default entirely, so a restriction
                            ' to objects with a surname must be written into it when wanted.
                            .Filter = gOLPhonebookWork.LDAPFilter
                        End If

                        ' Zero or negative values leave the searcher defaults. A positive PageSize
                        ' makes the search paged, which lets more results come back than a single
                        ' server response allows.
                        If gOLPhonebookWork.LDAPSizeLimit > 0 Then .SizeLimit = gOLPhonebookWork.LDAPSizeLimit
                        If gOLPhonebookWork.LDAPPageSize > 0 Then .PageSize = gOLPhonebookWork.LDAPPageSize

                        ' Subtree searches the base object and every level below it.
                        .SearchScope = System.DirectoryServices.SearchScope.Subtree
                        ' ServerBind is added to the entry's own type (Secure by default), so the bind stays secure.
                        .SearchRoot.AuthenticationType = .SearchRoot.AuthenticationType Or System.DirectoryServices.AuthenticationTypes.ServerBind

                        ' Logged after the assignments, so the line shows the values in effect,
                        ' including the searcher's defaults when the settings were zero or
                        ' negative.
                        log_add("FILE", "LDAP SizeLimit=" & .SizeLimit & "   PageSize=" & .PageSize)

                    End With

                    ' Stays 0 when the search fails; the result loop then never runs, so the
                    ' percentage never divides by it.
                    Dim intMaxRec As Integer = 0
                    Try
                        ' FindAll sends the search here. Reading Count makes the collection fetch
                        ' every result, so with paging all pages are retrieved before the loop
                        ' starts.
                        results = searcher.FindAll()
                        ' If the search fails, results stays Nothing. The Count test below then
                        ' throws, the outer Catch logs a second LDAP-Error, and disposing results
                        ' in the Finally fails quietly.
                        intMaxRec = results.Count
                    Catch ex As Exception
                        log_add("FILE", "LDAP-Error: " & ex.Message)
                    End Try

                    Dim intArrayIndex As Integer = 1
                    Try
                        i = 0
                        ' With zero results, the loop and its final code are skipped; only the -2
                        ' after the Finally is sent.
                        If results.Count > 0 Then
                            Try
                                For Each res As SearchResult In results

                                    ' Read all the properties and add to property object
                                    For intArrayIndex = 0 To gOLPhonebookWork.arrFieldPhoneList.Count - 1
                                        Dim objNewEntry As strucPhonebookData
                                        objNewEntry = New strucPhonebookData
                                        Try
                                            Try
                                                ' Each attribute is read in its own Try, and (0)
                                                ' takes only the first value of a multi-valued
                                                ' attribute. A missing attribute makes only that
                                                ' piece fail; the others are still read.
                                                If gOLPhonebookWork.FieldName1.Length > 0 Then objNewEntry.Name = Trim(res.Properties(gOLPhonebookWork.FieldName1)(0))
                                            Catch
                                            End Try
                                            Try
                                                ' Name parts are joined with a space even when an
                                                ' earlier part is missing. With three name fields
                                                ' and a result that has only the second one, X, the
                                                ' name becomes " X".
                                                If gOLPhonebookWork.FieldName2.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(res.Properties(gOLPhonebookWork.FieldName2)(0))
                                            Catch
                                            End Try
                                            Try
                                                If gOLPhonebookWork.FieldName3.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(res.Properties(gOLPhonebookWork.FieldName3)(0))
                                            Catch
                                            End Try

                                            Try
                                                If gOLPhonebookWork.FieldAddress1.Length > 0 Then objNewEntry.Address = Trim(res.Properties(gOLPhonebookWork.FieldAddress1)(0))
                                            Catch
                                            End Try
                                            Try
                                                ' Address parts are joined with CR LF, so a missing
                                                ' first part leaves a leading line break.
                                                If gOLPhonebookWork.FieldAddress2.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(res.Properties(gOLPhonebookWork.FieldAddress2)(0))
                                            Catch
                                            End Try
                                            Try
                                                If gOLPhonebookWork.FieldAddress3.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(res.Properties(gOLPhonebookWork.FieldAddress3)(0))
                                            Catch
                                            End Try
                                            Try
                                                If gOLPhonebookWork.FieldAddress4.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(res.Properties(gOLPhonebookWork.FieldAddress4)(0))
                                            Catch
                                            End Try


                                            Try
                                                If gOLPhonebookWork.FieldEmail.Length > 0 Then objNewEntry.Email = Trim(res.Properties(gOLPhonebookWork.FieldEmail)(0))
                                            Catch
                                            End Try


                                            Try
                                                If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objNewEntry.Server = Trim(res.Properties(gOLPhonebookWork.FieldTSAPIServer)(0))
                                            Catch
                                            End Try


                                            ' Here Address is cleaned as well, unlike in the SQL
                                            ' branch. These calls have no Try of their own, so a
                                            ' failure skips the rest of this entry's assignments.
                                            objNewEntry.Name = objNewEntry.Name.Replace(",", " ")
                                            objNewEntry.Address = objNewEntry.Address.Replace(",", " ")
                                            objNewEntry.Email = objNewEntry.Email.Replace(",", " ")
                                            objNewEntry.Server = objNewEntry.Server.Replace(",", " ")

                                            Try
                                                Dim objDBPhoneField As clsFieldPhoneData
                                                objDBPhoneField = Nothing
                                                objDBPhoneField = gOLPhonebookWork.arrFieldPhoneList(intArrayIndex)
                                                If objDBPhoneField.FieldName.Length > 0 Then
                                                    Try
                                                        ' The number has its own Try, so a result lacking
                                                        ' this attribute still takes the field's attribute
                                                        ' but no number. Such an entry is then added only
                                                        ' when NoEntryIfNoNumber is off.
                                                        objNewEntry.Number = Trim(res.Properties(objDBPhoneField.FieldName)(0))
                                                    Catch
                                                    End Try
                                                    objNewEntry.Attribute = objDBPhoneField.Attribute
                                                End If
                                                objNewEntry.Number = objNewEntry.Number.Replace(",", " ")
                                            Catch
                                            End Try
                                            ' A configured phone attribute is kept as it is. Only
                                            ' an entry whose field has no attribute becomes
                                            ' Business, or Intern when the number is short enough.
                                            ' Trunk access codes are not cut in this branch.
                                            If objNewEntry.Attribute = enumAttribute.Undefined Then
                                                objNewEntry.Attribute = enumAttribute.Business
                                                Try
                                                    If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                        objNewEntry.Attribute = enumAttribute.Intern
                                                    End If
                                                Catch
                                                End Try
                                            End If

                                            ' An LDAP server attribute wins. The default server
                                            ' fills in only for DELOGIN and IP_Phone entries
                                            ' without one.
                                            If objNewEntry.Server.Length = 0 Then
                                                Select Case objNewEntry.Attribute
                                                    Case enumAttribute.DELOGIN, enumAttribute.IP_Phone
                                                        objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                                End Select
                                            End If

                                            Try
                                                If gOLPhonebookWork.FieldID.Length > 0 Then
                                                    objNewEntry.ID = Trim(res.Properties(gOLPhonebookWork.FieldID)(0))
                                                Else
                                                    objNewEntry.ID = objNewEntry.Name
                                                End If
                                            Catch ex As Exception
                                                ' A missing or unreadable ID attribute falls back to
                                                ' the name here. The SQL, ODBC, Excel and Access
                                                ' branches have no such fallback.
                                                objNewEntry.ID = objNewEntry.Name
                                            End Try

                                            objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar
                                            objNewEntry.DataSource = LDAP
                                            objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                        Catch
                                        End Try
                                        ' This test has no Trim, unlike the SQL, ODBC, Excel and
                                        ' Access branches, so a name made only of the joining
                                        ' space is still added.
                                        If objNewEntry.Name.Length > 0 Then
                                            If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                                gOLPhonebookWork.Data.Add(objNewEntry)
                                            End If
                                        End If
                                    Next

                                    ' i counts results for the percentage. The pause loop uses i2,
                                    ' so this count isn't disturbed.
                                    i = i + 1
                                    Try
                                        ' i counts results from 1, so the last result sends 100:
                                        ' 250 of 250 gives 250 / 250 * 100 = 100.
                                        OutlookAddressListBackGroundWorker.ReportProgress((i / intMaxRec) * 100, gOLPhonebookWork)
                                    Catch ex As Exception
                                    End Try

                                    For i2 = 1 To 100
                                        Application.DoEvents()
                                    Next
                                    Thread.Sleep(2)
                                    If gStopSynchronization = True Then Exit For
                                Next
                            Catch
                            End Try
                            gOLPhonebookWork.DataSource = enumDataSource.LDAP
                            If gStopSynchronization = True Then
                                OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                            Else
                                OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                            End If

                        End If

                    Catch ex As Exception
                        log_add("FILE", "LDAP-Error: " & ex.Message)
                    Finally
                        Try
                            ' Results and searcher are disposed even after errors. Each Dispose
                            ' has its own Try, so one failure doesn't skip the other.
                            results.Dispose()
                        Catch

                        End Try
                        Try
                            searcher.Dispose()
                        Catch

                        End Try
                    End Try
                    ' Reached also when the search failed, so -2 is reported in that case too.
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "LDAP phonebook synch failed2: " & ex.Message)
                End Try

            Case enumDataSource.Excel
                Dim blnDataset As Boolean = False
                Dim intMaxRec As Integer = 0
                Dim sConString As String = ""


                Try
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    ' The connection string depends only on the workbook path. The sheet is chosen
                    ' by the query below.
                    sConString = ExcelGetConnectionString(gOLPhonebookWork.ExcelFileName)

                    oledbConn = New OleDb.OleDbConnection(sConString)
                    ' A worksheet is addressed as a table named after the sheet with a trailing $
                    ' in brackets, e.g. [Contacts$] for the sheet Contacts.
                    oledbAdapter = New OleDb.OleDbDataAdapter("select * from [" & gOLPhonebookWork.ExcelSheetName & "$]", oledbConn)

                    oledbAdapter.TableMappings.Add(gOLPhonebookWork.ExcelSheetName, gOLPhonebookWork.ExcelSheetName)
                    dgr = New DataSet
                    ' The whole sheet is loaded into the DataSet before the loop, so intMaxRec is
                    ' the exact row count.
                    oledbAdapter.Fill(dgr)
                    ' Fill opens the closed connection itself and closes it again afterwards, so
                    ' the Close in the Finally finds it closed. Rows are read from Tables(0), the
                    ' first table Fill created, whatever name it was given.
                    Dim myTable As DataTable = dgr.Tables(0)
                    intMaxRec = myTable.Rows.Count

                    Try
                        Dim intArrayIndex As Integer = 1
                        ' Rows are indexed from 0. An empty sheet skips the loop and goes straight
                        ' to the final code.
                        For i = 0 To intMaxRec - 1
                            Try
                                For intArrayIndex = 0 To gOLPhonebookWork.arrFieldPhoneList.Count - 1
                                    Dim objNewEntry As strucPhonebookData
                                    objNewEntry = New strucPhonebookData
                                    Try
                                        Try
                                            ' Cell values are used as they are, without Trim; only
                                            ' the name test below trims.
                                            If gOLPhonebookWork.FieldName1.Length > 0 Then objNewEntry.Name = myTable.Rows(i).Item(gOLPhonebookWork.FieldName1)
                                        Catch
                                        End Try
                                        Try
                                            ' Each name part has its own Try here, so an empty or
                                            ' unreadable earlier part doesn't stop the later ones.
                                            ' A DBNull cell can't become text and fails only its
                                            ' own part.
                                            If gOLPhonebookWork.FieldName2.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & myTable.Rows(i).Item(gOLPhonebookWork.FieldName2)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldName3.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & myTable.Rows(i).Item(gOLPhonebookWork.FieldName3)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldAddress1.Length > 0 Then objNewEntry.Address = myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress1)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress2.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress2)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress3.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress3)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress4.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress4)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldEmail.Length > 0 Then objNewEntry.Email = myTable.Rows(i).Item(gOLPhonebookWork.FieldEmail)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objNewEntry.Server = myTable.Rows(i).Item(gOLPhonebookWork.FieldTSAPIServer)
                                        Catch
                                        End Try

                                        ' Unlike in the SQL branch, these Replace calls have no
                                        ' Try of their own; a failure here skips the rest of the
                                        ' entry's assignments through the entry's Catch.
                                        objNewEntry.Name = objNewEntry.Name.Replace(",", " ")
                                        objNewEntry.Email = objNewEntry.Email.Replace(",", " ")
                                        objNewEntry.Server = objNewEntry.Server.Replace(",", " ")

                                        Try
                                            Dim objDBPhoneField As clsFieldPhoneData
                                            objDBPhoneField = Nothing
                                            objDBPhoneField = gOLPhonebookWork.arrFieldPhoneList(intArrayIndex)
                                            If objDBPhoneField.FieldName.Length > 0 Then
                                                ' Cell values are converted on assignment: a numeric
                                                ' cell 1234 arrives as a Double and becomes the text
                                                ' 1234.
                                                objNewEntry.Number = myTable.Rows(i).Item(objDBPhoneField.FieldName)
                                                objNewEntry.Attribute = objDBPhoneField.Attribute
                                            End If
                                            objNewEntry.Number = objNewEntry.Number.Replace(",", " ")
                                        Catch
                                        End Try

                                        ' A configured phone attribute is kept; an entry whose field has none becomes
                                        ' Business, or Intern when the number is short enough.
                                        If objNewEntry.Attribute = enumAttribute.Undefined Then
                                            objNewEntry.Attribute = enumAttribute.Business

                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = enumAttribute.Intern
                                                End If
                                            Catch
                                            End Try
                                        End If

                                        Select Case objNewEntry.Attribute
                                            Case enumAttribute.Home, enumAttribute.Business, enumAttribute.Mobile, enumAttribute.Pager  'Attribute 1-4
                                                If gOLPhonebookWork.CutTrunkAccessCode = True Then
                                                    objNewEntry.Number = prepare_cutaccesscode(objNewEntry.Number, False, "")
                                                End If
                                        End Select

                                        If objNewEntry.Server.Length = 0 Then
                                            Select Case objNewEntry.Attribute
                                                Case enumAttribute.DELOGIN, enumAttribute.IP_Phone
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                            End Select
                                        End If

                                        If gOLPhonebookWork.FieldID.Length > 0 Then
                                            ' The ID is taken from the cell without Trim. A
                                            ' numeric ID cell 17 becomes 17 followed by the
                                            ' attribute character.
                                            objNewEntry.ID = myTable.Rows(i).Item(gOLPhonebookWork.FieldID)
                                        Else
                                            objNewEntry.ID = objNewEntry.Name
                                        End If

                                        objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar
                                        objNewEntry.DataSource = Excel
                                        objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID
                                    Catch
                                    End Try

                                    ' Trimmed here, so a name made only of the joining space is
                                    ' not added.
                                    If objNewEntry.Name.Trim.Length > 0 Then
                                        If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If
                                    End If
                                Next

                                Try
                                    ' i is zero-based here, so the first row reports 0. The last
                                    ' of 200 rows reports 199 / 200 * 100 = 99.5, which the
                                    ' conversion to Integer rounds half to even, giving 100.
                                    OutlookAddressListBackGroundWorker.ReportProgress((i / intMaxRec) * 100, gOLPhonebookWork)
                                Catch ex As Exception
                                End Try

                                For i2 = 1 To 100
                                    Application.DoEvents()
                                Next
                                Thread.Sleep(2)

                                ' This Exit For leaves the row loop; the phone-field loop has
                                ' already finished.
                                If gStopSynchronization = True Then Exit For

                            Catch

                            End Try

                        Next

                        gOLPhonebookWork.DataSource = enumDataSource.Excel
                        If gStopSynchronization = True Then
                            OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                        Else
                            OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                        End If

                    Catch ex As Exception
                        log_add("FILE", "Excel-Error: " & ex.Message)
                    Finally
                        ' Connection, adapter and DataSet are released even after errors.
                        oledbConn.Close()
                        oledbAdapter.Dispose()
                        dgr.Dispose()
                    End Try
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "Excel phonebook synch failed2: " & ex.Message)
                End Try

            Case enumDataSource.Access
                Dim blnDataset As Boolean = False
                Dim intMaxRec As Integer = 0
                Dim sConString As String = ""


                Try
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    sConString = AccessGetConnectionString(gOLPhonebookWork.AccessFileName)

                    oledbConn = New OleDb.OleDbConnection(sConString)
                    ' Unlike the sheet name, the table name is inserted without brackets, so a
                    ' name with spaces has to carry its own [ ] in AccessTableName.
                    oledbAdapter = New OleDb.OleDbDataAdapter("select * from " & gOLPhonebookWork.AccessTableName, oledbConn)

                    oledbAdapter.TableMappings.Add(gOLPhonebookWork.AccessTableName, gOLPhonebookWork.AccessTableName)

                    dgr = New DataSet
                    oledbAdapter.Fill(dgr)
                    ' Like the sheet, the table is loaded whole before the loop, so intMaxRec is
                    ' exact.
                    Dim myTable As DataTable = dgr.Tables(0)
                    ' Fill has already read the whole table into memory at this point, so the rows
                    ' below are read without any further access to the database.
                    intMaxRec = myTable.Rows.Count

                    Try
                        Dim intArrayIndex As Integer = 1
                        For i = 0 To intMaxRec - 1
                            Try
                                For intArrayIndex = 0 To gOLPhonebookWork.arrFieldPhoneList.Count - 1
                                    Dim objNewEntry As strucPhonebookData
                                    objNewEntry = New strucPhonebookData
                                    Try
                                        Try
                                            If gOLPhonebookWork.FieldName1.Length > 0 Then objNewEntry.Name = myTable.Rows(i).Item(gOLPhonebookWork.FieldName1)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldName2.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & myTable.Rows(i).Item(gOLPhonebookWork.FieldName2)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldName3.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & myTable.Rows(i).Item(gOLPhonebookWork.FieldName3)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldAddress1.Length > 0 Then objNewEntry.Address = myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress1)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress2.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress2)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress3.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress3)
                                        Catch
                                        End Try
                                        Try
                                            If gOLPhonebookWork.FieldAddress4.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & myTable.Rows(i).Item(gOLPhonebookWork.FieldAddress4)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldEmail.Length > 0 Then objNewEntry.Email = myTable.Rows(i).Item(gOLPhonebookWork.FieldEmail)
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objNewEntry.Server = myTable.Rows(i).Item(gOLPhonebookWork.FieldTSAPIServer)
                                        Catch
                                        End Try

                                        objNewEntry.Name = objNewEntry.Name.Replace(",", " ")
                                        objNewEntry.Email = objNewEntry.Email.Replace(",", " ")
                                        objNewEntry.Server = objNewEntry.Server.Replace(",", " ")

                                        Try
                                            Dim objDBPhoneField As clsFieldPhoneData
                                            objDBPhoneField = Nothing
                                            objDBPhoneField = gOLPhonebookWork.arrFieldPhoneList(intArrayIndex)
                                            If objDBPhoneField.FieldName.Length > 0 Then
                                                objNewEntry.Number = myTable.Rows(i).Item(objDBPhoneField.FieldName)
                                                ' The attribute comes from the field configuration,
                                                ' not from the value, so a column configured as
                                                ' Mobile marks every number in it Mobile, however
                                                ' short.
                                                objNewEntry.Attribute = objDBPhoneField.Attribute
                                            End If
                                            objNewEntry.Number = objNewEntry.Number.Replace(",", " ")
                                        Catch
                                        End Try

                                        ' A configured phone attribute is kept; an entry whose field has none becomes
                                        ' Business, or Intern when the number is short enough.
                                        If objNewEntry.Attribute = enumAttribute.Undefined Then
                                            objNewEntry.Attribute = enumAttribute.Business

                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = enumAttribute.Intern
                                                End If
                                            Catch
                                            End Try
                                        End If

                                        Select Case objNewEntry.Attribute
                                            Case enumAttribute.Home, enumAttribute.Business, enumAttribute.Mobile, enumAttribute.Pager  'Attribute 1-4
                                                If gOLPhonebookWork.CutTrunkAccessCode = True Then
                                                    objNewEntry.Number = prepare_cutaccesscode(objNewEntry.Number, False, "")
                                                End If
                                        End Select

                                        If objNewEntry.Server.Length = 0 Then
                                            Select Case objNewEntry.Attribute
                                                Case enumAttribute.DELOGIN, enumAttribute.IP_Phone
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                            End Select
                                        End If

                                        If gOLPhonebookWork.FieldID.Length > 0 Then
                                            objNewEntry.ID = myTable.Rows(i).Item(gOLPhonebookWork.FieldID)
                                        Else
                                            objNewEntry.ID = objNewEntry.Name
                                        End If

                                        objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar

                                        ' Each entry gets Access as its DataSource, matching the
                                        ' value set for the final report.
                                        objNewEntry.DataSource = Access
                                        objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID
                                    Catch
                                    End Try

                                    If objNewEntry.Name.Trim.Length > 0 Then
                                        If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If
                                    End If
                                Next

                                ' As with Excel, i is zero-based, so the last row reports slightly
                                ' under 100 before rounding.
                                Try
                                    OutlookAddressListBackGroundWorker.ReportProgress((i / intMaxRec) * 100, gOLPhonebookWork)
                                Catch ex As Exception
                                End Try

                                For i2 = 1 To 100
                                    Application.DoEvents()
                                Next
                                Thread.Sleep(2)

                                ' The stop check sits inside the row's Try. An exception earlier
                                ' in the row skips it, and the next row is read.
                                If gStopSynchronization = True Then Exit For

                            Catch

                            End Try

                        Next

                        gOLPhonebookWork.DataSource = enumDataSource.Access
                        If gStopSynchronization = True Then
                            OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                        Else
                            OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                        End If

                    Catch ex As Exception
                        log_add("FILE", "Access-Error: " & ex.Message)
                    Finally
                        oledbConn.Close()
                        oledbAdapter.Dispose()
                        dgr.Dispose()
                    End Try
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "Access phonebook synch failed2: " & ex.Message)
                End Try

            Case enumDataSource.ODBC
                Dim command As OdbcCommand = Nothing
                Dim dataread As OdbcDataReader = Nothing
                Dim conn As OdbcConnection = New OdbcConnection
                Dim blnDataset As Boolean = False
                Dim intMaxRec As Integer = 0
                Dim sConnectionStringODBC As String = ""

                Try
                    log_add("FILE", "ODBC-Info: ODBC DoWork has been entered")
                    OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                    ' The connection string is built from the data source name with ODBCUser and
                    ' ODBCPW.
                    sConnectionStringODBC = ODBCGetConnectionString(gOLPhonebookWork.ODBCName, gOLPhonebookWork.ODBCUser, gOLPhonebookWork.ODBCPW)

                    conn = New OdbcConnection(sConnectionStringODBC)
                    Try
                        ' Counted first, as in the SQL branch, to give the percentage its
                        ' denominator.
                        sSql = "SELECT COUNT(1) as ""RecNumber"" FROM " & gOLPhonebookWork.ODBCTableName

                        command = New OdbcCommand(sSql, conn)
                        ' Open is inside the count Try, so a data source that can't be reached
                        ' first shows up only as a missing percentage. It is logged only when the
                        ' second Open fails too.
                        conn.Open()
                        command = New OdbcCommand(sSql, conn)
                        dataread = command.ExecuteReader()
                        While dataread.Read()
                            intMaxRec = Trim(dataread("RecNumber"))
                            Exit While
                        End While

                    Catch

                    End Try
                    Try
                        If dataread.IsClosed = False Then dataread.Close()
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        command.Dispose()
                    Catch
                    End Try

                    sSql = "SELECT * FROM " & gOLPhonebookWork.ODBCTableName
                    command = New OdbcCommand(sSql, conn)
                    Try
                        ' Only OdbcException is caught and logged with the data source name. Any
                        ' other exception from Open ends the branch through its outer Catch.
                        conn.Open()
                    Catch ex As OdbcException
                        log_add("FILE", "ODBC-connection to " & gOLPhonebookWork.ODBCName & " failed: " & ex.Message)
                    End Try

                    ' Rows are read only when the connection opened; a failed open is logged and
                    ' skips straight to the final report.
                    If conn.State = ConnectionState.Open Then
                        command = New OdbcCommand(sSql, conn)
                        Try
                            dataread = command.ExecuteReader()
                        Catch
                        End Try
                        Dim intArrayIndex As Integer = 1

                        Try
                            intRetVal = 0

                            ' Rows are read forward once, and each row is expanded per phone field
                            ' exactly as in the SQL branch, including the NULL behaviour of Trim.
                            Do While dataread.Read
                                For intArrayIndex = 0 To gOLPhonebookWork.arrFieldPhoneList.Count - 1
                                    Dim objNewEntry As strucPhonebookData
                                    objNewEntry = New strucPhonebookData
                                    Try
                                        Try
                                            If gOLPhonebookWork.FieldName1.Length > 0 Then objNewEntry.Name = Trim(dataread.Item(gOLPhonebookWork.FieldName1))
                                            If gOLPhonebookWork.FieldName2.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(dataread.Item(gOLPhonebookWork.FieldName2))
                                            If gOLPhonebookWork.FieldName3.Length > 0 Then objNewEntry.Name = objNewEntry.Name & " " & Trim(dataread.Item(gOLPhonebookWork.FieldName3))
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldAddress1.Length > 0 Then objNewEntry.Address = Trim(dataread.Item(gOLPhonebookWork.FieldAddress1))
                                            If gOLPhonebookWork.FieldAddress2.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress2))
                                            If gOLPhonebookWork.FieldAddress3.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress3))
                                            If gOLPhonebookWork.FieldAddress4.Length > 0 Then objNewEntry.Address = objNewEntry.Address & vbCrLf & Trim(dataread.Item(gOLPhonebookWork.FieldAddress4))
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldEmail.Length > 0 Then objNewEntry.Email = Trim(dataread.Item(gOLPhonebookWork.FieldEmail))
                                        Catch
                                        End Try

                                        Try
                                            If gOLPhonebookWork.FieldTSAPIServer.Length > 0 Then objNewEntry.Server = Trim(dataread.Item(gOLPhonebookWork.FieldTSAPIServer))
                                        Catch
                                        End Try

                                        Try
                                            objNewEntry.Name = objNewEntry.Name.Replace(",", " ")
                                            objNewEntry.Email = objNewEntry.Email.Replace(",", " ")
                                            objNewEntry.Server = objNewEntry.Server.Replace(",", " ")

                                        Catch ex As Exception
                                        End Try

                                        Try
                                            Dim objDBPhoneField As clsFieldPhoneData
                                            objDBPhoneField = Nothing
                                            objDBPhoneField = gOLPhonebookWork.arrFieldPhoneList(intArrayIndex)
                                            If objDBPhoneField.FieldName.Length > 0 Then
                                                objNewEntry.Number = Trim(dataread.Item(objDBPhoneField.FieldName))
                                                objNewEntry.Attribute = objDBPhoneField.Attribute
                                            End If
                                            objNewEntry.Number = objNewEntry.Number.Replace(",", " ")
                                        Catch
                                        End Try

                                        ' A configured phone attribute is kept; an entry whose field has none becomes
                                        ' Business, or Intern when the number is short enough.
                                        If objNewEntry.Attribute = enumAttribute.Undefined Then
                                            objNewEntry.Attribute = enumAttribute.Business

                                            Try
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then
                                                    objNewEntry.Attribute = enumAttribute.Intern
                                                End If
                                            Catch
                                            End Try
                                        End If

                                        Select Case objNewEntry.Attribute
                                            Case enumAttribute.Home, enumAttribute.Business, enumAttribute.Mobile, enumAttribute.Pager  'Attribute 1-4
                                                If gOLPhonebookWork.CutTrunkAccessCode = True Then
                                                    objNewEntry.Number = prepare_cutaccesscode(objNewEntry.Number, False, "")
                                                End If
                                        End Select

                                        If objNewEntry.Server.Length = 0 Then
                                            Select Case objNewEntry.Attribute
                                                Case enumAttribute.DELOGIN, enumAttribute.IP_Phone
                                                    objNewEntry.Server = modApplication.SettingsBS.servernamevar
                                            End Select
                                        End If

                                        If gOLPhonebookWork.FieldID.Length > 0 Then
                                            objNewEntry.ID = Trim(dataread.Item(gOLPhonebookWork.FieldID))
                                        Else
                                            objNewEntry.ID = objNewEntry.Name
                                        End If

                                        objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar
                                        objNewEntry.DataSource = SQL
                                        objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID
                                    Catch
                                    End Try

                                    If objNewEntry.Name.Trim.Length > 0 Then
                                        If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                            gOLPhonebookWork.Data.Add(objNewEntry)
                                        End If
                                    End If
                                Next
                                intRetVal = intRetVal + 1

                                Try
                                    OutlookAddressListBackGroundWorker.ReportProgress((intRetVal / intMaxRec) * 100, gOLPhonebookWork)
                                Catch ex As Exception
                                End Try

                                For i = 1 To 100
                                    Application.DoEvents()
                                Next
                                Thread.Sleep(2)
                                If gStopSynchronization = True Then Exit Do
                            Loop

                            gOLPhonebookWork.DataSource = enumDataSource.ODBC
                            If gStopSynchronization = True Then
                                OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                            Else
                                OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                            End If

                        Catch ex As Exception
                            ' Any exception type is caught here, unlike the SQL branch, which
                            ' catches only SqlException.
                            log_add("FILE", "ODBC-Error: " & ex.Message)
                        Finally
                            If dataread.IsClosed = False Then dataread.Close()
                            command.Dispose()
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            conn.Dispose()
                        End Try

                    End If
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "ODBC phonebook synch failed2: " & ex.Message)
                End Try

            Case enumDataSource.Google
                ' The service is created inside the Try, so a failure anywhere from login to
                ' parsing reaches the Catch that logs the Google user.
                Dim service As ContactsService = Nothing

                Dim strContactName As String = ""
                Dim strContactEMail As String = ""
                Dim strContactAddress As String = ""
                Dim strCallLog As String = ""
                Dim objNewEntry As strucPhonebookData

                Dim feed As ContactsFeed
                Dim query As ContactsQuery
                Dim entry As ContactEntry

                Try
                    Try
                        log_add("FILE", "Google Contacts-Info: GoogleGetPhonebook has been entered")
                        OutlookAddressListBackGroundWorker.ReportProgress(-1, gOLPhonebookWork)

                        ' The string passed is the application name sent with requests.
                        service = New ContactsService("Contact Infomation")
                        ' The query below fails when these credentials are rejected; the final
                        ' Catch then logs the user name.
                        service.setUserCredentials(gOLPhonebookWork.GoogleUser, gOLPhonebookWork.GooglePW)

                        ' "default" selects the contacts of the user whose credentials were set
                        ' above.
                        query = New ContactsQuery(ContactsQuery.CreateContactsUri("default"))
                        With query
                            ' All contacts are requested in a single feed capped at 99999 entries;
                            ' no further pages are fetched.
                            .ExtraParameters &= "max-results=99999"
                        End With
                        ' Query sends the request and returns the parsed feed before any contact
                        ' is read. A rejected login or a network error throws here.
                        feed = service.Query(query)

                        Dim intMaxRec As Integer
                        Try
                            ' If the count fails, intMaxRec stays 0. The percentage conversion
                            ' then throws, and the Try around ReportProgress swallows it.
                            intMaxRec = feed.Entries.Count
                        Catch
                        End Try

                        ' This loop has no stop check and no pause; gStopSynchronization only
                        ' decides whether the final code is -3 or -2.
                        For Each entry In feed.Entries
                            ' An exception for one contact skips only its remaining numbers and
                            ' its progress report, and the loop goes on with the next contact.
                            Try
                                ' Reset per contact, so a field that can't be read doesn't carry
                                ' over from the previous contact.
                                strContactName = ""
                                strContactEMail = ""
                                strContactAddress = ""
                                strCallLog = ""

                                Try
                                    ' The contact's title is used as its name. A contact without a
                                    ' title yields no entries, since the name test below rejects
                                    ' them.
                                    strContactName = entry.Title.Text
                                    strContactName = strContactName.Replace(",", " ")
                                Catch

                                End Try

                                Try
                                    If entry.Emails.Count > 0 Then
                                        ' Only the first e-mail address is kept; any further
                                        ' addresses are ignored.
                                        strContactEMail = entry.Emails.Item(0).Address
                                        strContactEMail = strContactEMail.Replace(",", " ")
                                        ' Double quotes are removed from the e-mail address as
                                        ' well as commas.
                                        strContactEMail = strContactEMail.Replace("""", "")

                                    End If
                                Catch

                                End Try

                                Try
                                    If entry.PostalAddresses.Count > 0 Then
                                        ' Only the first postal address is kept, taken as its
                                        ' formatted text.
                                        strContactAddress = entry.PostalAddresses.Item(0).FormattedAddress
                                        strContactAddress = strContactAddress.Replace(",", " ")
                                        ' Line breaks become spaces so the address stays on one
                                        ' line.
                                        strContactAddress = strContactAddress.Replace(vbLf, " ")
                                        strContactAddress = strContactAddress.Replace(vbCr, " ")
                                    End If
                                Catch

                                End Try

                                Dim ele As PhoneNumber
                                ' Every phone number of a contact becomes its own entry, carrying
                                ' the contact's first e-mail address and first postal address.
                                For Each ele In entry.Phonenumbers
                                    Try
                                        objNewEntry = New strucPhonebookData
                                        objNewEntry.Name = strContactName
                                        objNewEntry.Email = strContactEMail
                                        objNewEntry.Address = strContactAddress
                                        ' Commas in the number become spaces, as in every other
                                        ' branch.
                                        objNewEntry.Number = ele.Value.Replace(",", " ")
                                        Try
                                            objNewEntry.Attribute = enumAttribute.Undefined
                                            ' Home comes from the flag, and a rel containing
                                            ' "#mobile" overrides it with Mobile. Everything else
                                            ' becomes Business, or Intern when the number is short
                                            ' enough.
                                            If ele.Home = True Then objNewEntry.Attribute = enumAttribute.Home
                                            ' When Rel is not set, Contains throws and the Catch
                                            ' leaves the attribute Undefined, or Home when the
                                            ' flag set it.
                                            If ele.Rel.Contains("#mobile") Then objNewEntry.Attribute = enumAttribute.Mobile
                                            If objNewEntry.Attribute = enumAttribute.Undefined Then
                                                objNewEntry.Attribute = enumAttribute.Business
                                                ' This test is inside the same Try, so it runs only
                                                ' when the Rel test didn't throw.
                                                If objNewEntry.Number.Length <= modApplication.SettingsBS.intMaxDigitInternalNumber Then objNewEntry.Attribute = enumAttribute.Intern
                                            End If
                                        Catch
                                        End Try

                                        objNewEntry.ID = objNewEntry.ID & objNewEntry.AttributeChar
                                        objNewEntry.DataSource = enumDataSource.Google
                                        objNewEntry.PhoneBookGUID = gOLPhonebookWork.GUID

                                        ' The same name and number rules as in the table readers
                                        ' decide whether the entry is kept.
                                        If objNewEntry.Name.Trim.Length > 0 Then
                                            If Not modApplication.SettingsBS.NoEntryIfNoNumber Or objNewEntry.Number.Length > 0 Then
                                                gOLPhonebookWork.Data.Add(objNewEntry)
                                            End If
                                        End If

                                    Catch

                                    End Try
                                Next

                                ' Counts contacts, not numbers. It starts at 0, because the local
                                ' starts at 0 and no other branch runs in the same call.
                                intRetVal = intRetVal + 1
                                Try
                                    ' With 200 contacts, the 50th sends 50 / 200 * 100 = 25.
                                    OutlookAddressListBackGroundWorker.ReportProgress((intRetVal / intMaxRec) * 100, gOLPhonebookWork)
                                Catch
                                End Try

                            Catch

                            End Try
                        Next

                        gOLPhonebookWork.DataSource = enumDataSource.Google
                        If gStopSynchronization = True Then
                            OutlookAddressListBackGroundWorker.ReportProgress(-3, gOLPhonebookWork)
                        Else
                            OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                        End If

                    Finally
                        Try
                        Catch
                        End Try
                    End Try
                    OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)

                Catch ex As Exception
                    log_add("FILE", "Google Contacts phonebook synch failed: User=" & gOLPhonebookWork.GoogleUser & ", Exception:" & ex.Message & " ")
                    Try
                        ' Even after a failure, the finished code -2 is sent, together with the
                        ' entries added before the error.
                        OutlookAddressListBackGroundWorker.ReportProgress(-2, gOLPhonebookWork)
                    Catch
                    End Try
                End Try

            End Select

    End Sub

#End Region

End Class
