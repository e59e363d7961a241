' Connects the program to Outlook through late-bound COM and a CDO MAPI session, and keeps the
' resulting objects in module-level globals that every method here reads. OutlookConnect creates
' the application and MAPI namespace, then opens the journal and calendar folders the settings ask
' for; OutlookDisconnectAll clears them. Contact folders are walked recursively into one work
' phonebook, with one record per non-empty phone number. A timer tick reads the out-of-office
' state back, then starts background threads. One thread reconciles calendar-linked profiles with
' calendar items, and the other sets buddy busy indicators from free/busy data. Failures are
' generally caught and then dropped or logged, so a missing Outlook or CDO leaves these features
' inactive.
Imports System.xml
Imports Microsoft.Win32
Imports System.Web
Imports System.Runtime.InteropServices

Module modOutlook
    ''' <summary>
    ''' Joined with a space to a list or folder name to form phonebook names, e.g. "MS Outlook "
    ''' followed by the folder name.
    ''' </summary>
    Public Const MSOutlookPrefix = "MS Outlook"

    ''' <summary>
    ''' Set by OutlookConnect together with gobjOutlook; callers test it for Nothing to decide
    ''' whether to connect first.
    ''' </summary>
    Public gobjNameSpace
    ''' <summary>
    ''' Created only when Nothing, so repeated OutlookConnect calls reuse one application object
    ''' until OutlookDisconnectAll clears it.
    ''' </summary>
    Public gobjOutlook
    Public gobjOutlookFolder
    ''' <summary>
    ''' Target of journal entries; Nothing whenever the journal setting is off or the configured
    ''' folder could not be found.
    ''' </summary>
    Public gobjOutlookJournal
    ''' <summary>
    ''' Opened by OutlookConnect only while calendar profiles or buddy calendar icons are wanted;
    ''' the timer tick reconnects when it is Nothing.
    ''' </summary>
    Public gobjOutlookCalendar
    ''' <summary>
    ''' Overwritten by WalkContactFolders with each folder it reads, so after a walk it holds the
    ''' last folder visited, not the root.
    ''' </summary>
    Public objFolder As Object
    ''' <summary>
    ''' Created lazily by OutlookConnectCDO and logged off and cleared by OutlookDisconnectAll.
    ''' </summary>
    Public gCDOSession As Object
    Public gMAPIPropWrapper As Object
    ''' <summary>
    ''' Recomputed on every timer tick: True once any profile name starts with "MSOUTLOOK".
    ''' OutlookConnect opens the calendar only when this flag or the third BuddyIconMask character
    ''' is "1".
    ''' </summary>
    Public gOLprofileCheck As Boolean = False
    ''' <summary>
    ''' Its Tick handler drives the out-of-office read-back and starts the calendar worker threads.
    ''' </summary>
    Public WithEvents OutlookCalendarCheck_Timer As New Windows.Forms.Timer
    ''' <summary>
    ''' Each tick aborts the previous thread before starting a new one, so this module runs at most
    ''' one profile check at a time.
    ''' </summary>
    Public OutlookCalendarProfileThread As System.Threading.Thread
    Public OutlookCalendarCheckBuddyThread As System.Threading.Thread

    ''' <summary>
    ''' Single-bit day flags matching the DayOfWeekMask of a recurrence pattern. Sunday is the
    ''' lowest bit, but the profile check turns Monday into digit 0 and Sunday into digit 6.
    ''' </summary>
    Public Const olMonday = 2
    Public Const olTuesday = 4
    Public Const olWednesday = 8
    Public Const olThursday = 16
    Public Const olFriday = 32
    Public Const olSaturday = 64
    Public Const olSunday = 1

    Public MSOutlookIconSmallBitmap As Image
    Public MSOutlookIconLargeBitmap As Image

    Public Const CdoPropSetID3 = "0420060000000000C000000000000046"
    Public Const CdoPropSetID4 = "0820060000000000C000000000000046"
    ''' <summary>
    ''' Property tags used as keys into the Fields collection of a CDO address entry.
    ''' OutlookMakeAddressLists reads the display name, entry ID, e-mail and the home, business and
    ''' mobile number tags.
    ''' </summary>
    Public Const CdoPR_DISPLAY_NAME = 805371935
    Public Const CdoPR_TITLE = 974585887
    Public Const CdoPR_COMPANY_NAME = 974520351
    Public Const CdoPR_DISPLAY_NAME_PREFIX = 977600542
    Public Const CdoPR_SURNAME = 974192670
    Public Const CdoPR_MIDDLE_NAME = 977535007
    Public Const CdoPR_GIVEN_NAME = 973471775
    Public Const CdoPR_GENERATION = 973406238
    Public Const CdoPR_BUSINESS_HOME_PAGE = 978386975
    Public Const CdoPR_PERSONAL_HOME_PAGE = 978321439
    Public Const CdoPR_FTP_SITE = 978059294
    Public Const CdoPR_INITIALS = 973733918
    Public Const CdoPR_ASSISTANT_TELEPHONE_NUMBER = 976093215
    Public Const CdoPR_BUSINESS_TELEPHONE_NUMBER = 973602847
    Public Const CdoPR_BUSINESS2_TELEPHONE_NUMBER = 974848031
    Public Const CdoPR_BUSINESS_FAX_NUMBER = 975437855
    Public Const CdoPR_CALLBACK_TELEPHONE_NUMBER = 973209631
    Public Const CdoPR_CAR_TELEPHONE_NUMBER = 975044639
    Public Const CdoPR_COMPANY_MAIN_PHONE_NUMBER = 978780191
    Public Const CdoPR_HOME_TELEPHONE_NUMBER = 973668383
    Public Const CdoPR_HOME2_TELEPHONE_NUMBER = 976158751
    Public Const CdoPR_HOME_FAX_NUMBER = 975503391
    Public Const CdoPR_ISDN_NUMBER = 976027679
    Public Const CdoPR_MOBILE_TELEPHONE_NUMBER = 974913567
    Public Const CdoPR_OTHER_TELEPHONE_NUMBER = 975110175
    Public Const CdoPR_PRIMARY_FAX_NUMBER = 975372319
    Public Const CdoPR_PAGER_TELEPHONE_NUMBER = 975241247
    Public Const CdoPR_PRIMARY_TELEPHONE_NUMBER = 974782495
    Public Const CdoPR_RADIO_TELEPHONE_NUMBER = 974979103
    Public Const CdoPR_TELEX_NUMBER = 975962143
    Public Const CdoPR_TTYTDD_PHONE_NUMBER = 977993759
    Public Const CdoPR_POSTAL_ADDRESS = 974454815
    Public Const CdoPR_HOME_ADDRESS_CITY = 978911262
    Public Const CdoPR_HOME_ADDRESS_STREET = 979173406
    Public Const CdoPR_HOME_ADDRESS_STATE_OR_PROVINCE = 979107870
    Public Const CdoPR_HOME_ADDRESS_COUNTRY = 978976798
    Public Const CdoPR_HOME_ADDRESS_POST_OFFICE_BOX = 979238942
    Public Const CdoPR_HOME_ADDRESS_POSTAL_CODE = 979042334
    Public Const CdoPR_OTHER_ADDRESS_CITY = 979304478
    Public Const CdoPR_OTHER_ADDRESS_STREET = 979566622
    Public Const CdoPR_OTHER_ADDRESS_STATE_OR_PROVINCE = 979501086
    Public Const CdoPR_OTHER_ADDRESS_COUNTRY = 979370014
    Public Const CdoPR_OTHER_ADDRESS_POSTAL_CODE = 979435550
    Public Const CdoPR_OTHER_ADDRESS_POST_OFFICE_BOX = 979632158
    Public Const CdoPR_DEPARTMENT_NAME = 974651423
    Public Const CdoPR_MANAGER_NAME = 978190367
    Public Const CdoPR_OFFICE_LOCATION = 974716959
    Public Const CdoPR_ASSISTANT = 976224287
    Public Const CdoPR_PROFESSION = 977666079
    Public Const CdoPR_NICKNAME = 978255903
    Public Const CdoPR_BIRTHDAY = 977403968
    Public Const CdoPR_SPOUSE_NAME = 977797151
    Public Const CdoPR_WEDDING_ANNIVERSARY = 977338399
    Public Const CdoPR_ACCOUNT = 973078558
    Public Const CdoPR_COMPUTER_NETWORK_NAME = 977862686
    Public Const CdoPR_CHILDRENS_NAMES = 978849822
    Public Const CdoPR_CUSTOMER_ID = 977928222
    Public Const CdoPR_GENDER = 978124802
    Public Const CdoPR_GOVERNMENT_ID_NUMBER = 973537310
    Public Const CdoPR_HOBBIES = 977469470
    Public Const CdoPR_LANGUAGE = 973864990
    Public Const CdoPR_LOCATION = 973930526
    Public Const CdoPR_ORGANIZATIONAL_ID_NUMBER = 974127134
    Public Const CdoPR_REFERRED_BY_NAME = 977731614
    Public Const CdoPR_CONTACT_EMAIL_ADDRESSES = 978718750
    Public Const CdoPR_EMAIL_ADDRESS = 805503006
    Public Const CdoPR_CONTROL_ID = 1057423618
    Public Const CdoPR_DEFAULT_VIEW_ENTRYID = 907411714
    Public Const CdoPR_ENTRYID = 268370178

    ''' <summary>
    ''' Values are powers of two so they can be combined; ALL = 127 sets every bit up to 64.
    ''' </summary>
    Enum enumOLIntegration
        NONE = 0
        BOOKS = 1
        CALENDAR = 2
        JOURNAL = 4
        ALL = 127
    End Enum

    ''' <summary>
    ''' Builds one phonebook per CDO address list. Each entry's display name and entry ID are read,
    ''' and each non-empty home, business or mobile number becomes its own record sharing that name,
    ''' ID and e-mail. Only lists that produced records are added through Books, and the grid is
    ''' refilled for them.
    ''' </summary>
    Public Sub OutlookMakeAddressLists()
        MsgBox("kann gelöscht werden")
        Dim objContact
        Dim iCount As Integer
        Dim BookMain As AllPhoneBooks.strucPhonebook
        Dim mySubBook As AllPhoneBooks.strucPhonebook
        Dim myData As AllPhoneBooks.strucPhonebookData
        Dim strName As String = ""
        Dim strNumber As String = ""
        Dim strID As String = ""
        Dim strEmail As String = ""
        Dim bookNew As AllPhoneBooks.strucPhonebook

        ' gCDOSession must already be logged on. This loop is outside any Try, so a Nothing
        ' session raises to the caller.
        For Each phoneFolder In gCDOSession.addresslists
            iCount = 0
            If Not phoneFolder Is Nothing Then
                mySubBook = New AllPhoneBooks.strucPhonebook

                Try
                    ' A failure while enumerating one list drops only that list; the next list is
                    ' still read.
                    For Each item In phoneFolder.AddressEntries
                        iCount = iCount + 1
                        ' If the name or entry ID cannot be read, the whole entry is skipped, but
                        ' it still counts toward the limit below.
                        Try
                            myData = New AllPhoneBooks.strucPhonebookData
                            objContact = Nothing
                            objContact = item.Fields(CdoPR_DISPLAY_NAME)
                            strName = objContact.Value

                            objContact = Nothing
                            objContact = item.Fields(CdoPR_ENTRYID)
                            strID = objContact.Value

                            'EMAIL
                            Try
                                objContact = Nothing
                                objContact = item.Fields(CdoPR_EMAIL_ADDRESS)
                                strEmail = objContact.Value
                            Catch
                            End Try

                            If strNumber <> "" Then

                                myData = New AllPhoneBooks.strucPhonebookData
                                myData.Name = strName
                                myData.Number = strNumber
                                myData.Email = strEmail
                                myData.ID = strID
                                myData.PhoneBookGUID = mySubBook.GUID
                                mySubBook.Data.Add(myData)
                            End If

                            'HOME PHONE
                            objContact = Nothing
                            ' Each number field has its own Try, so a missing property loses only
                            ' that number, not the entry.
                            Try
                                objContact = item.Fields(CdoPR_HOME_TELEPHONE_NUMBER)
                                strNumber = objContact.Value

                                If strNumber <> "" Then

                                    myData = New AllPhoneBooks.strucPhonebookData
                                    myData.Name = strName
                                    myData.Number = strNumber
                                    myData.Email = strEmail
                                    myData.ID = strID
                                    myData.Attribute = AllPhoneBooks.enumAttribute.Home
                                    myData.PhoneBookGUID = mySubBook.GUID
                                    mySubBook.Data.Add(myData)
                                End If
                            Catch
                            End Try

                            'WORK PHONE
                            objContact = Nothing
                            Try
                                objContact = item.Fields(CdoPR_BUSINESS_TELEPHONE_NUMBER)
                                strNumber = objContact.Value

                                If strNumber <> "" Then

                                    myData = New AllPhoneBooks.strucPhonebookData
                                    myData.Name = strName
                                    myData.Number = strNumber
                                    myData.URI = strEmail
                                    myData.ID = strID
                                    myData.PhoneBookGUID = mySubBook.GUID
                                    myData.Attribute = AllPhoneBooks.enumAttribute.Business
                                    mySubBook.Data.Add(myData)
                                End If
                            Catch
                            End Try

                            'MOBILE PHONE
                            objContact = Nothing
                            Try
                                objContact = item.Fields(CdoPR_MOBILE_TELEPHONE_NUMBER)
                                strNumber = objContact.Value

                                If strNumber <> "" Then

                                    myData = New AllPhoneBooks.strucPhonebookData
                                    myData.Name = strName
                                    myData.Number = strNumber
                                    myData.URI = strEmail
                                    myData.ID = strID
                                    myData.Attribute = AllPhoneBooks.enumAttribute.Mobile
                                    myData.PhoneBookGUID = mySubBook.GUID
                                    mySubBook.Data.Add(myData)
                                End If
                            Catch
                            End Try
                            If myData.Name.Length > 0 Then
                                myData.PhoneBookGUID = mySubBook.GUID
                                mySubBook.Data.Add(myData)
                            End If

                        Catch
                        End Try
                        ' The counter is raised before an entry is read, so entries 1 to 21 are
                        ' processed and the loop leaves after the 21st.
                        If iCount > 20 Then Exit For
                    Next

                    If mySubBook.Data.Count > 0 Then

                        ' A new book is registered, then looked up again by GUID so the stored
                        ' instance receives the collected records.
                        BookMain = New AllPhoneBooks.strucPhonebook
                        BookMain.Name = MSOutlookPrefix & " " & phoneFolder.Name
                        Books.AddBook(BookMain)
                        bookNew = Books.GetBookByGUID(BookMain.GUID)
                        bookNew.Data.Clear()

                        bookNew.Data = mySubBook.Data
                        Books.FillDataGrid(BookMain)
                    End If
                Catch
                End Try
            End If

        Next

    End Sub
    ''' <summary>
    ''' Shows a message box, walks the contact tree from gobjOutlookFolder into a work book, then
    ''' adds a new book named after objFolder. Because the walk overwrites objFolder, the name comes
    ''' from the last folder read, e.g. a leaf subfolder rather than the root.
    ''' </summary>
    Public Sub xOutlookMakePhoneBooks()
        MsgBox("kann gelöscht werden")
        Dim myPhonebookWork As New AllPhoneBooks.strucPhonebook
        Dim myBook As AllPhoneBooks.strucPhonebook
        Dim myPhonebook As AllPhoneBooks.strucPhonebook


        WalkContactFolders(gobjOutlookFolder, 1, myPhonebookWork)

        myBook = New AllPhoneBooks.strucPhonebook
        myBook.Name = MSOutlookPrefix & " " & objFolder.name
        ' If AddBook returns False, the method ends and the collected records are discarded
        ' without touching the grid.
        If Books.AddBook(myBook) = False Then Exit Sub

        myPhonebook = Books.GetBookByGUID(myBook.GUID)
        myPhonebook.Data.Clear()
        ' The registered book's data is emptied and replaced by the work book's records before the
        ' grid is filled.
        myPhonebook.Data = myPhonebookWork.Data

        Books.FillDataGrid(myBook)


    End Sub
    ''' <summary>
    ''' Reads the contacts of currfolder into OLPhonebookWork. Then, when the subfolder setting is
    ''' on and no stop is requested, it visits the subfolders through 1-based COM indexes. The same
    ''' work phonebook is passed down, so every level appends to one Data list.
    ''' </summary>
    Public Function WalkContactFolders(ByVal currfolder As Object, ByVal iLevel As Long, ByVal OLPhonebookWork As AllPhoneBooks.strucPhonebook) As Integer
        Dim iCount As Integer
        Dim items As Object
        Dim i As Integer
        Dim iResult As Integer

        Try
            ' The subfolder collection is taken before reading, and objFolder is pointed at the
            ' current folder for OL_stepThruContactsForSave and later naming.
            items = currfolder.Folders
            objFolder = currfolder

            Try
                OL_stepThruContactsForSave(objFolder, OLPhonebookWork)
            Catch ex As Exception
                ' A read error is shown but does not stop the walk into subfolders.
                MsgBox("Error in OutlookSynch, part 1: " & ex.Message)
            End Try

            If SettingsBS.outlooksubfoldervar And gStopSynchronization = False Then
                iCount = items.count

                For i = 1 To iCount
                    Try
                        ' Only contact subfolders (DefaultItemType 2) without children are read
                        ' here. The recursion below reads and enters every subfolder that has
                        ' children, whatever its type.
                        If items(i).DefaultItemType = 2 And items(i).Folders.count = 0 Then
                            objFolder = items(i)
                            OL_stepThruContactsForSave(objFolder, OLPhonebookWork)
                        End If
                    Catch ex As Exception
                        MsgBox("Error in OutlookSynch, part 2: " & ex.Message)
                    End Try

                    'SUBFOLDEER 
                    Try
                        ' The recursive call reads that subfolder's own contacts at its top, so
                        ' every folder with children is read whatever its item type.
                        If (items(i).Folders.count > 0) Then iResult = WalkContactFolders(items(i), iLevel + 1, OLPhonebookWork)
                    Catch ex As Exception
                        MsgBox("Error in OutlookSynch, part 3: " & ex.Message)
                    End Try
                    ' Checked after each subfolder; the contact reader also checks this flag per
                    ' item, so a stop ends both loops promptly.
                    If (gStopSynchronization = True) Then Exit For
                Next

            End If
        Catch ex As Exception
            ' Errors outside the inner Trys, e.g. a folder object without Folders, are only logged
            ' and end this level.
            log_add("OUTLOOK", "Error in OutlookSynch: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Opens each given record in Outlook. A single PhoneData replaces the array with one element,
    ''' so callers must pass either PhoneData or a non-empty array. Address-book records are
    ''' resolved by name and their details shown. Contact records are opened by their Outlook-only
    ''' ID, and the inspector is brought forward.
    ''' </summary>
    Public Sub OpenContactOrAddressIteminOutlook(ByVal PhoneData As AllPhoneBooks.strucPhonebookData, Optional ByVal arrPhoneData() As AllPhoneBooks.strucPhonebookData = Nothing)
        Dim objItem As Object
        Dim objInsp As Object
        Dim PhoneBook As AllPhoneBooks.strucPhonebook

        If PhoneData IsNot Nothing Then
            ReDim arrPhoneData(0)
            arrPhoneData(0) = PhoneData
        End If

        For Each tmpData In arrPhoneData

            Try
                PhoneBook = Books.GetBookByGUID(tmpData.PhoneBookGUID)
                ' A record whose book is missing ends the whole method, so later records in the
                ' array are not opened.
                If PhoneBook Is Nothing Then Exit Sub


                Select Case PhoneBook.DataSource
                    Case AllPhoneBooks.enumDataSource.OutlookAddressBook

                        'wenn sich contact in der Exchange Oeffenlichen Adressliste gefunden wurde

                        Try
                            ' Passing Nothing makes OutlookAdressDisplay build a recipient from
                            ' the stored name alone.
                            OutlookAdressDisplay(Nothing, tmpData.Name)
                        Catch
                        End Try

                    Case AllPhoneBooks.enumDataSource.OutlookContacts
                        'wenn sich contact in der privaten Adressliste gefunden wurde
                        Try
                            ' Uses gobjNameSpace without reconnecting; if it is Nothing the call
                            ' throws and only the log entry results.
                            objItem = gobjNameSpace.GetItemFromID(tmpData.IDOutlookOnly)
                            objItem.Display()
                            objInsp = gobjOutlook.ActiveInspector
                            objInsp.Display()

                        Catch ex As Exception
                            log_add("OUTLOOK", "OUTLOOK: cannot display inspector: " & ex.Message)
                        End Try

                End Select
            Catch
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Reads every item of one contact folder. Name, entry ID, e-mail and mailing address are taken
    ''' once per contact, then six phone properties are tried. Each non-empty number becomes a
    ''' record. A number no longer than intMaxDigitInternalNumber is marked Intern with the server
    ''' name and an ID ending in "I"; otherwise it keeps its field's attribute and letter. Example:
    ''' with a limit of 4, business "1234" gives ID + "I", while "+49 89 1234" gives ID + "B".
    ''' </summary>
    Private Sub OL_stepThruContactsForSave(ByVal objContactFolder As Object, ByVal OLPhonebookWork As AllPhoneBooks.strucPhonebook)

        Dim objContacts As Object
        Dim objContact As Object
        Dim lngCount As Long
        ' Counts items whose name block completed; it feeds the progress percentage below.
        Dim e As Integer = 0
        Dim myData As AllPhoneBooks.strucPhonebookData
        Dim strNumber As String = ""
        Dim strID As String = ""
        Dim strName As String = ""
        Dim strEmail As String = ""
        Dim strAddress As String = ""


        objContacts = objContactFolder.Items
        'bekomme anzahl collection items
        lngCount = objContacts.count

        ' Once reading Email1Address or MailingAddress throws, this becomes True for the rest of
        ' the folder. Both fields are then skipped, so all later records carry empty e-mail and
        ' address.
        Dim SuppressMessage As Boolean

        For Each objContact In objContacts

            Dim objContact2 As Object = Nothing
            Try
                objContact2 = objContact
            Catch
            End Try

            ' Items lacking the contact properties make the reads below throw inside their Trys,
            ' so they add no records.
            If objContact2 IsNot Nothing Then

                Try 'NAME ERMITTELN
                    ' Both are reset first, so a failed read leaves empty values instead of the
                    ' previous contact's name or ID.
                    strName = ""
                    strID = ""
                    strID = objContact2.EntryID
                    strName = objContact2.FileAs


                    ' Commas in names become spaces, and a multi-line FileAs is joined with " - ",
                    ' e.g. two lines "A" and "B" give "A - B".
                    strName = strName.Replace(",", " ")
                    strName = strName.Replace(vbCrLf, " - ")

                    'PROGRESS REPORTE
                    e = e + 1
                    Debug.Print(e)
                Catch
                End Try

                Try 'EMAIL ERMITTELN
                    strEmail = ""

                    If SuppressMessage = False Then
                        Try
                            strEmail = objContact2.Email1Address
                            strEmail = strEmail.Replace(",", " ")
                        Catch
                            strEmail = ""
                            SuppressMessage = True
                        End Try
                    End If
                Catch
                End Try

                Try 'ADRESSE ERMITTELN
                    strAddress = ""
                    If SuppressMessage = False Then
                        Try
                            strAddress = objContact2.MailingAddress
                            strAddress = strAddress.Replace(",", " ")
                        Catch
                            strAddress = ""
                            SuppressMessage = True
                        End Try
                    End If
                Catch
                End Try

                Try
                    strNumber = ""
                    strNumber = objContact2.HomeTelephoneNumber
                    If strNumber <> "" Then
                        myData = New AllPhoneBooks.strucPhonebookData

                        myData.Name = strName
                        ' Commas in the number also become spaces, matching the treatment of name,
                        ' e-mail and address.
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Home
                        ' If the digit limit setting cannot be compared, the record keeps its
                        ' field's attribute and the field letter suffix.
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "H"
                            End If
                        Catch
                            myData.ID = strID & "H"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try
                Try
                    strNumber = ""
                    strNumber = objContact2.BusinessTelephoneNumber
                    If strNumber <> "" Then

                        myData = New AllPhoneBooks.strucPhonebookData
                        myData.Name = strName
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Business
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "B"
                            End If
                        Catch
                            myData.ID = strID & "B"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try
                Try
                    strNumber = ""
                    strNumber = objContact2.MobileTelephoneNumber

                    If strNumber <> "" Then
                        myData = New AllPhoneBooks.strucPhonebookData
                        myData.Name = strName
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Mobile
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "M"
                            End If
                        Catch
                            myData.ID = strID & "M"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try
                Try
                    strNumber = ""
                    strNumber = objContact2.Business2TelephoneNumber

                    If strNumber <> "" Then
                        myData = New AllPhoneBooks.strucPhonebookData
                        myData.Name = strName
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Business
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "B"
                            End If
                        Catch
                            myData.ID = strID & "B"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try
                Try
                    strNumber = ""

                    strNumber = objContact2.Home2TelephoneNumber
                    If strNumber <> "" Then
                        myData = New AllPhoneBooks.strucPhonebookData
                        myData.Name = strName
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Home
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "H"
                            End If
                        Catch
                            myData.ID = strID & "H"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try
                Try
                    strNumber = ""

                    strNumber = objContact2.OtherTelephoneNumber
                    If strNumber <> "" Then
                        myData = New AllPhoneBooks.strucPhonebookData
                        myData.Name = strName
                        myData.Number = strNumber.Replace(",", " ") : myData.Email = strEmail : myData.Address = strAddress
                        myData.Attribute = AllPhoneBooks.enumAttribute.Business
                        Try
                            If myData.Number.Length <= SettingsBS.intMaxDigitInternalNumber Then
                                myData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                myData.Server = SettingsBS.servernamevar
                                myData.ID = strID & "I"
                            Else
                                myData.ID = strID & "H"
                            End If
                        Catch
                            myData.ID = strID & "H"
                        End Try
                        myData.DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                        myData.PhoneBookGUID = OLPhonebookWork.GUID
                        OLPhonebookWork.Data.Add(myData)
                    End If
                Catch
                End Try

            End If


            ' Percent is the name-read count over all items, e.g. 50 of 200 gives 25. Empty
            ' folders never reach this line, so the division never sees zero.
            MainWindow.OutlookAddressListBackGroundWorker.ReportProgress(e / objContacts.count * 100, Nothing)
            'Wenn Stop dann ausspringen
            If (gStopSynchronization = True) Then Exit For
            'USER OLs still functioning whilst loading contacts

            Try
                ' The pause is applied after every item, so the folder's read time grows by
                ' OLSychSleep milliseconds per contact.
                Threading.Thread.Sleep(SettingsBS.OLSychSleep)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Drops the Outlook objects, logs off CDO and stops the journal buddy thread. Each step has
    ''' its own Try, so a failure in one does not skip the others. Afterwards gobjOutlook is
    ''' Nothing, so the next OutlookConnect creates a new application object.
    ''' </summary>
    Public Sub OutlookDisconnectAll()
        Try
            gobjOutlookCalendar = Nothing
            gobjOutlookJournal = Nothing
            gobjNameSpace = Nothing
            gobjOutlook = Nothing
        Catch ex As Exception
            Try
                log_add("OUTLOOK", "OUTLOOK:  Error in OutlookDisonnectALL: " & ex.Message)
            Catch
            End Try
        End Try
        Try
            ' The session is logged off before its reference is cleared; OutlookConnectCDO can
            ' then create a fresh one.
            If Not gCDOSession Is Nothing Then
                gCDOSession.logoff()
                gCDOSession = Nothing
            End If
        Catch ex As Exception
            Try
                log_add("OUTLOOK", "OUTLOOK:  Error in OutlookDisonnectALL, CDO: " & ex.Message)
            Catch
            End Try
        End Try
        Try 'UPDATE THREAD Buddies
            If Not JournalBuddyUpdateThread Is Nothing Then JournalBuddyUpdateThread.Abort()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Creates the application and MAPI namespace only when gobjOutlook is Nothing. If gobjOutlook
    ''' exists but the namespace is Nothing, nothing below runs. The journal folder is then chosen
    ''' from settings and the calendar opened or dropped. strError records the last stage reached so
    ''' the log shows where a failure happened.
    ''' </summary>
    Public Sub OutlookConnect(Optional ByVal boolCreateObjectanyway As Boolean = False, Optional ByVal OLIntegration As enumOLIntegration = enumOLIntegration.ALL)
        Dim strError As String = ""

        Dim boolOL As Boolean = True

        Try

        Catch
        End Try
        Try
            If gobjOutlook Is Nothing Then ' use this call if no instance of Outlook is available
                'CONNECT OUTLOOK
                'NO MULTIUSER ALLOWED
                strError = "Before CreateObject"
                ' Late-bound creation returns the running Outlook instance or starts one; a
                ' failure here lands in the outer Catch and is logged with the stage text.
                gobjOutlook = CreateObject("Outlook.Application")

                'MAPI LOGON
                strError = "Before .Getnamespace"
                gobjNameSpace = gobjOutlook.GetNamespace("MAPI")
            End If

            If gobjNameSpace IsNot Nothing Then
                'Akten Folders verbinden.
                If SettingsBS.outlookjournalactivevar Then
                    ' A non-empty setting is first tried as a folder entry ID, then as a folder
                    ' path; an empty setting takes default folder 11.
                    If SettingsBS.outlookjournalfolderIDvar <> "" Then

                        ' Cleared first so a failed ID lookup leaves Nothing and triggers the path
                        ' fallback.
                        gobjOutlookJournal = Nothing
                        Try
                            gobjOutlookJournal = gobjNameSpace.GetFolderFromID(SettingsBS.outlookjournalfolderIDvar)
                        Catch
                        End Try
                        If gobjOutlookJournal Is Nothing Then

                            ' The same setting is read as a path, e.g. "Mailbox\Journal" walks
                            ' namespace → Mailbox → Journal.
                            gobjOutlookJournal = GetFolderByName(SettingsBS.outlookjournalfolderIDvar, gobjNameSpace)

                        End If
                    Else

                        gobjOutlookJournal = gobjNameSpace.GetDefaultFolder(11)


                    End If
                    If (gobjOutlookJournal Is Nothing) Then
                        log_add("OUTLOOK", "OUTLOOK:  Cannot open Journal " & SettingsBS.outlookjournalfolderIDvar)
                    End If
                Else
                    gobjOutlookJournal = Nothing
                End If 'JOURNAL ACTIVE
                'Open CALENDAR
                Try 'FÜR BUDDY
                    ' Mid is 1-based and returns an empty string past the end, so a mask shorter
                    ' than three characters counts as "0".
                    If (gOLprofileCheck Or Mid(SettingsBS.BuddyIconMask, 3, 1) = "1") And boolOL Then

                        ' An already open calendar is kept; it is only replaced after being
                        ' cleared.
                        If gobjOutlookCalendar Is Nothing Then gobjOutlookCalendar = gobjNameSpace.GetDefaultFolder(9)
                    Else
                        gobjOutlookCalendar = Nothing
                    End If
                Catch
                End Try



                Try
                    ' Both icon sizes are reloaded on every connect that reaches here, even when
                    ' Outlook was already connected.
                    MSOutlookIconSmallBitmap = getOutlookIconBitmap(clsIcon.IconSize.SmallIcon)
                    MSOutlookIconLargeBitmap = getOutlookIconBitmap(clsIcon.IconSize.LargeIcon)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            Try
                log_add("OUTLOOK", "OUTLOOK:  Error in OutlookConnect in section " & strError & ":" & ex.Message)
            Catch
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Writes one Outlook journal entry from a call-log grid row when the journal is enabled. The
    ''' subject joins cells 8 and 7 with ", " and adds cell 16. The start is set to now, and the
    ''' duration in minutes comes from the "HH:MM:SS" text in cell 10.
    ''' </summary>
    Public Sub OutlookJournalAddEntry(ByVal row As Windows.Forms.DataGridViewRow)
        Dim strHour As String
        Dim strMinute As String
        Dim strSecond As String

        Dim strContact As String
        Dim strCompany As String
        Dim objNew
        Dim oItem

        Try

            'Exit CASE IF JOURNAL DISABLED
            If SettingsBS.outlookjournalactivevar = False Then Exit Sub
            '....then insert the new calllog entry
            Try
                ' The first entry after the start connects and opens the journal folder.
                If gobjOutlookJournal Is Nothing Then OutlookConnect()
            Catch
            End Try

            strContact = ""
            strCompany = ""
            strHour = "00" : strMinute = "00" : strSecond = "00"

            ' If the connect above still left the journal Nothing, this throws and the outer Catch
            ' logs it.
            objNew = gobjOutlookJournal.Items.Add(4)
            oItem = objNew


            strContact = CStr(row.Cells(8).Value)

            ' A separator is added only after a non-empty part, e.g. contact "Smith" and empty
            ' company give "Smith, " plus cell 16.
            If strContact.Length > 0 Then strContact = strContact & ", "

            strCompany = CStr(row.Cells(7).Value)

            If strCompany.Length > 0 Then strCompany = strCompany & ", "

            oItem.Subject = strContact & strCompany & row.Cells(16).Value

            oItem.start = Now()

            ' Parts cut before a too-short string throws keep their values, and the rest stay
            ' "00". E.g. "05" yields 05 hours and 00 minutes, giving 300.
            Try

                strHour = CStr(row.Cells(10).Value)

                strHour = strHour.Substring(0, 2)

                strMinute = CStr(row.Cells(10).Value)
                strMinute = strMinute.Substring(3, 2)

                strSecond = CStr(row.Cells(10).Value)
                strSecond = strSecond.Substring(6, 2)
            Catch
            End Try

            ' Seconds are dropped, e.g. "01:23:45" gives 1*60 + 23 = 83 minutes.
            oItem.duration = Val(strHour) * 60 + Val(strMinute)
            oItem.ContactNames = row.Cells(8).Value


            oItem.Save()


            oItem = Nothing
        Catch ex As Exception
            log_add("OUTLOOK", "OUTLOOK: Could not add to Journal: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Applies an out-of-office state through CDO when the first setting character is "1".
    ''' CallerInfoString is "flag|text", with "¦¦" standing for commas and "~~" for line breaks.
    ''' E.g. "1|Away¦¦ back soon" sets OutOfOffice True and text "Away, back soon". A string without
    ''' "|" fails on the text index, and nothing is set.
    ''' </summary>
    Public Sub OutOfOfficeSet(ByVal CallerInfoString As String)
        Dim arrPres() As String
        Dim strOutOfOfficeText As String
        Dim intOutOfOffice As Integer
        Try


            If SettingsBS.outlookoutofofficevar.Substring(0, 1) = "1" Then

                If gCDOSession Is Nothing Then OutlookConnectCDO()

                If gCDOSession IsNot Nothing Then
                    arrPres = Split(CallerInfoString, "|")

                    'USE CDO to SET Outlook Out of Office state
                    intOutOfOffice = Val(arrPres(0))
                    strOutOfOfficeText = arrPres(1).Replace("¦¦", ",").Replace("~~", vbCrLf)

                    Select Case intOutOfOffice
                        Case 1
                            gCDOSession.OutOfOffice = True
                        Case 0
                            gCDOSession.OutOfOffice = False
                    End Select

                    gCDOSession.OutOfOfficeText = strOutOfOfficeText

                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reads the out-of-office state and text back from CDO and compares them with the first two
    ''' "|" fields of gBuddy.InfoStringBS. If either differs, both fields are rewritten in the same
    ''' encoded form, the string is copied into the settings and the ini file is saved. Fields after
    ''' the second are kept as they were.
    ''' </summary>
    Public Sub OutOfOfficeTextRead()
        Try


            If gCDOSession Is Nothing Then OutlookConnectCDO()

            If gCDOSession IsNot Nothing Then
                Dim arrPres() As String

                Dim strOutOfOfficeText As String
                Dim intOutOfOffice As Integer

                Try
                    ' The session is logged off and on again on every call before the values are
                    ' read; this runs on each timer tick when the second setting character is "1".
                    gCDOSession.Logoff()
                Catch
                End Try
                gCDOSession.Logon("", "", False, False)

                arrPres = Split(gBuddy.InfoStringBS, "|")

                'USE CDO to SET Outlook Out of Office state
                intOutOfOffice = Val(arrPres(0))
                strOutOfOfficeText = arrPres(1).Replace("¦¦", ",").Replace("~~", vbCrLf)

                ' Example: stored "0|Away" while CDO reports True with text "Away" triggers a
                ' rewrite to "1|Away".
                If (intOutOfOffice = 1 And gCDOSession.OutOfOffice = False) Or _
                    (intOutOfOffice = 0 And gCDOSession.OutOfOffice = True) Or _
                    strOutOfOfficeText <> gCDOSession.OutOfOfficeText Then

                    Select Case gCDOSession.OutOfOffice
                        Case True
                            intOutOfOffice = 1
                        Case False
                            intOutOfOffice = 0

                    End Select

                    ' Encoding reverses the decode above: commas become "¦¦" and line breaks "~~",
                    ' so the text cannot collide with the "|" field separator.
                    strOutOfOfficeText = Replace(Replace(gCDOSession.OutOfOfficeText, ",", "¦¦"), vbCrLf, "~~")
                    arrPres(0) = intOutOfOffice
                    arrPres(1) = strOutOfOfficeText

                    gBuddy.InfoStringBS = Join(arrPres, "|")
                    SettingsBS.strCallerInfo = gBuddy.InfoStringBS

                    write_ini(False)
                End If
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Creates and logs on a CDO MAPI session only when none exists. If CreateObject fails, the
    ''' logon call on Nothing also throws, so both warnings are logged. A session that was created
    ''' but failed to log on stays assigned, so later calls skip this block.
    ''' </summary>
    Public Sub OutlookConnectCDO()
        If gCDOSession Is Nothing Then
            'CONNECT CDO
            Try

                gCDOSession = CreateObject("MAPI.Session")
            Catch
                log_add("OUTLOOK", "Warning: Collaboration Object CDO not initialized")
            End Try

            Try
                gCDOSession.Logon("", "", False, False, 0)
            Catch
                log_add("OUTLOOK", "Warning: Collaboration Object CDO could not logon")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Finds the Outlook executable from the mail client's open command in HKLM and extracts its
    ''' icon at the requested size. Text before the first "/" is trimmed and unquoted, e.g.
    ''' "C:\Prog\app.exe" /x becomes C:\Prog\app.exe. Any failure returns Nothing.
    ''' </summary>
    Public Function getOutlookIconBitmap(Optional ByVal IconSize As clsIcon.IconSize = clsIcon.IconSize.SmallIcon) As Image
        Dim strIconSrc As String = ""
        Dim clsObj As New clsIcon
        Dim rgkRegKey As RegistryKey
        Dim objIcon As Icon
        Dim strarr() As String

        getOutlookIconBitmap = Nothing

        Try
            rgkRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Clients\Mail\Microsoft Outlook\shell\open\command", False)
            strIconSrc = rgkRegKey.GetValue("")

            strarr = strIconSrc.Split("/")
            strIconSrc = strarr(0).Trim

            strIconSrc = strIconSrc.Replace("""", "")

            rgkRegKey.Close()
        Catch
        End Try

        Try
            objIcon = clsObj.GetDefaultIcon(strIconSrc, IconSize, "")
            getOutlookIconBitmap = objIcon.ToBitmap
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Resolves a folder path relative to the namespace. The first separator that actually splits
    ''' the text wins, tried in order: "\\", "//", "\", "/", ",", ";". Each part is looked up in the
    ''' previous folder's Folders, and a missing level returns Nothing. Text without any separator
    ''' is looked up as one top-level folder.
    ''' </summary>
    Public Function GetFolderByName(ByVal strFolder As String, ByVal objNameSpace As Object) As Object
        Dim arrFolder() As String
        Dim objFolder As Object
        Dim objSubFolder As Object = Nothing

        Dim TmpFolder As Object = Nothing
        GetFolderByName = Nothing

        Try
            ' Double quotes are removed first, e.g. "A\B" in quotes becomes A\B.
            strFolder = strFolder.Replace("""", "")

            arrFolder = Split(strFolder, "\\")

            If UBound(arrFolder) = 0 Then arrFolder = Split(strFolder, "//")
            If UBound(arrFolder) = 0 Then arrFolder = Split(strFolder, "\")
            If UBound(arrFolder) = 0 Then arrFolder = Split(strFolder, "/")
            If UBound(arrFolder) = 0 Then arrFolder = Split(strFolder, ",")
            If UBound(arrFolder) = 0 Then arrFolder = Split(strFolder, ";")

            ' The walk starts at the namespace itself, so the first part must be a top-level
            ' folder name.
            TmpFolder = objNameSpace

            For i As Integer = 0 To UBound(arrFolder)
                Try

                    objSubFolder = TmpFolder.Folders(arrFolder(i))

                    TmpFolder = objSubFolder
                Catch
                    TmpFolder = Nothing
                    Exit For
                End Try
            Next
        Catch
        End Try
        GetFolderByName = TmpFolder
    End Function
    ''' <summary>
    ''' Opens the address-entry details dialog for a recipient. With no recipient, one is created
    ''' from OL_Name. A given recipient that fails to resolve is replaced by one built from OL_Name
    ''' when that name is non-empty. Unresolved recipients show nothing, and errors such as a
    ''' Nothing namespace are swallowed.
    ''' </summary>
    Public Sub OutlookAdressDisplay(ByVal oRecip As Object, Optional ByVal OL_Name As String = "")
        'HEADER:  Microsoft Outlook 9.0 Object Library

        Try

            If oRecip Is Nothing Then
                oRecip = gobjNameSpace.CreateRecipient(OL_Name)
                oRecip.Resolve()
            Else
                oRecip.Resolve()
                If oRecip.Resolved = False And OL_Name.Length > 0 Then
                    oRecip = gobjNameSpace.CreateRecipient(OL_Name)
                    oRecip.Resolve()
                End If

            End If

            If (oRecip.Resolved = True) Then
                oRecip.AddressEntry.Details()
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Opens the Outlook item with the given entry ID in its own window; errors, including a
    ''' Nothing namespace, are swallowed.
    ''' </summary>
    Public Sub OutlookContactDisplay(ByVal ID As String)
        Dim objItem As Object
        Try


            objItem = gobjNameSpace.GetItemFromID(ID)
            objItem.Display()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the text in double quotes, e.g. abc becomes "abc".
    ''' </summary>
    Public Function Quote(ByVal MyText) As String
        Quote = Chr(34) & MyText & Chr(34)
    End Function
    ''' <summary>
    ''' Runs on a worker thread started by the timer tick. Every calendar item is recorded as
    ''' "SUBJECT ENTRYID". Each profile whose name contains an item's entry ID gets its start, end
    ''' and weekdays updated, is renamed to the canonical form, and is removed once expired. A
    ''' second pass removes every MSOUTLOOK profile whose name matches no recorded item. Any change
    ''' sets Rebuild so profiles are written and sent once. If the calendar is Nothing, the first
    ''' access throws and nothing is changed.
    ''' </summary>
    Public Sub OutlookCalendarProfileCheck()
        'GET OUtlook Calender ITEMS
        'Get ALL active Outlook Calendar Items SubjectLine
        'Walk Through Profile and see if Outlook Entry Active
        'Disable Profile if not.

        Try
            ' The check is skipped while the properties window is shown.
            If PropertiesWindow Is Nothing = False Then If PropertiesWindow.Visible = True Then Exit Sub
        Catch
        End Try

        Try


            Dim olFilter As String
            Dim ItemCostList As Object
            Dim item As Object
            Dim arrOLEntryIDs() As String

            Dim OLID As String
            Dim iPos As Long
            Dim intPos As Integer
            Dim intDayMask As Integer

            Dim dateEnd As String 'DATE
            Dim timeEnd As String 'TIME
            Dim dateStart As String 'DATE
            Dim timeStart As String 'TIME
            Dim i As Integer
            Dim strWeek As String
            Dim pattern As Object
            Dim item1 As Object
            Dim item2 As Object
            Dim item3 As Object
            Dim objProfile As clsStrucProfile
            Dim Rebuild As Integer


            'Alle BackStage (VESPA) Profile abarbeiten und schauen ob entsprechender Outlook Item vorhanden
            'sonst Profile auf IsActive=0 (not active) schalten

            gobjOutlookCalendar.Items.IncludeRecurrences = True
            olFilter = "[BillingInformation] = " & Quote("BACKSTAGEPROFILECREATED")
            ItemCostList = gobjOutlookCalendar.Items

            ReDim arrOLEntryIDs(0)
            ' ReDim gives Count + 1 slots, e.g. 3 items fill indexes 0 to 2 and leave index 3
            ' empty; the empty slot matches no profile name in the removal pass.
            If ItemCostList.Count >= 1 Then ReDim arrOLEntryIDs(ItemCostList.Count)

            iPos = -1
            For Each item In ItemCostList
                If item Is Nothing Then Continue For
                ' The 5 ms pause per item adds up, e.g. 400 items take at least two seconds.
                Threading.Thread.Sleep(5)
                OLID = UCase(item.EntryID)
                iPos = iPos + 1
                ' Subject is uppercased and commas become semicolons, e.g. subject "Team, weekly"
                ' with ID ABC gives "TEAM; WEEKLY ABC".
                arrOLEntryIDs(iPos) = Replace(UCase(item.Subject), ",", ";") & " " & OLID
                ' Profiles are visited from the last index down because Remove shifts the later
                ' items of the 1-based collection; going downward keeps the remaining indexes
                ' valid.
                For i = colProfiles.Count To 1 Step -1
                    objProfile = colProfiles.Item(i)
                    intPos = 0

                    ' InStr returns a non-zero position when the uppercased ID occurs anywhere in
                    ' the uppercased name, which VB treats as True.
                    If InStr(UCase(objProfile.Name), OLID) Then
                        'ALSO CHECK FOR END TIME
                        'Calendar Entry not active anymore Delete recurring profiles if enddate is past.
                        If item.IsRecurring = True Then
                            pattern = item.GetRecurrencePattern
                            ' Dates as yyyyMMdd and times as HHmm join into 12-digit strings that
                            ' sort like the moments they encode, so string ">" compares times.
                            dateEnd = Format(pattern.PatternEndDate, "yyyyMMdd")
                            timeEnd = Format(pattern.endtime, "HHmm")
                            dateStart = Format(pattern.PatternStartDate, "yyyyMMdd")
                            timeStart = Format(pattern.starttime, "HHmm")
                            strWeek = ""
                            intDayMask = pattern.DayOfWeekMask


                            ' Mask bits become weekday digits from Monday 0 to Sunday 6, e.g. mask
                            ' 10 (Monday and Wednesday) gives "02" and mask 65 gives "56".
                            If (intDayMask And olMonday) Then strWeek = strWeek & "0"
                            If (intDayMask And olTuesday) Then strWeek = strWeek & "1"
                            If (intDayMask And olWednesday) Then strWeek = strWeek & "2"
                            If (intDayMask And olThursday) Then strWeek = strWeek & "3"
                            If (intDayMask And olFriday) Then strWeek = strWeek & "4"
                            If (intDayMask And olSaturday) Then strWeek = strWeek & "5"
                            If (intDayMask And olSunday) Then strWeek = strWeek & "6"

                            If dateEnd & timeEnd = (objProfile.EndDate & objProfile.EndTime) And _
                                dateStart & timeStart = (objProfile.StartDate & objProfile.StartTime) Then
                                'ok DATES and TIMES are still the same

                            Else
                                objProfile.EndDate = dateEnd
                                objProfile.EndTime = timeEnd
                                objProfile.StartDate = dateStart
                                objProfile.StartTime = timeStart
                                Rebuild = -1
                            End If

                            If strWeek = objProfile.WeekDay Then
                                ' WEEK DAY UNCHANGED
                            Else
                                'WEEK DAY CHANGED 
                                objProfile.WeekDay = strWeek
                                Rebuild = -1
                            End If

                            ' Recurrences without an end date are never expired here; others are
                            ' removed once now is past their stored end.
                            If pattern.NoEndDate = False Then
                                If Format(Now, "yyyyMMddHHmm") > (objProfile.EndDate & objProfile.EndTime) Then intPos = -1
                            End If
                        Else
                            'ONE TIME CALENDER ENTRY
                            dateEnd = Format(item.End, "yyyyMMdd")
                            timeEnd = Format(item.End, "HHmm")
                            dateStart = Format(item.start, "yyyyMMdd")
                            timeStart = Format(item.start, "HHmm")

                            If dateEnd & timeEnd = (objProfile.EndDate & objProfile.EndTime) And _
                                dateStart & timeStart = (objProfile.StartDate & objProfile.StartTime) Then

                            Else
                                objProfile.EndDate = dateEnd
                                objProfile.EndTime = timeEnd
                                objProfile.StartDate = dateStart
                                objProfile.StartTime = timeStart
                                Rebuild = -1


                            End If

                            'SUB-CASE SINGLE-TIME EVENT
                            'MANUAL EVENT
                            If strProfile(i, 6) = 2 Then
                                'RemoveAfter x Minutes
                                With Now
                                    If Format(.AddMinutes(-5), "yyyyMMddHHmm") > (objProfile.EndDate & objProfile.EndTime) Then intPos = -1
                                End With
                            Else
                                intPos = 0
                            End If
                        End If

                        ' Profile names are kept as "MSOutlook <subject> <entry ID>", commas turned
                        ' into semicolons. A name that differs from this item's slot, which the
                        ' removal pass matches, is renamed and forces a rebuild.
                        If UCase(objProfile.Name) <> "MSOUTLOOK " & arrOLEntryIDs(iPos) Then
                            ' The name is rebuilt from the original-case subject; the uppercase
                            ' comparison above keeps a profile that differs only in case from
                            ' being renamed again.
                            objProfile.Name = "MSOutlook " & Replace(item.Subject, ",", ";") & " " & OLID
                            Rebuild = -1
                        End If

                        ' Removal happens after the renaming, at the current index, which the
                        ' downward loop allows.
                        If intPos = -1 Then
                            colProfiles.Remove(i)
                            Rebuild = -1
                        End If
                    End If


                Next

            Next
            'COMPARE COLLECTION
            'LOOP THROUGH AND DELETE IF ENTRY NOT IN LIST
            'If No Calendar Entry REMOVE ENTRY FROM BACKSTAGE BY DELETING ITEMS
            'Remove Active Profiles not Outlook anymore
            For i = colProfiles.Count To 1 Step -1
                objProfile = colProfiles.Item(i)
                intPos = 0

                If Len(objProfile.Name) >= 9 Then
                    'If MsOutlook
                    If Left(UCase(objProfile.Name), 9) = "MSOUTLOOK" Then
                        intPos = -1
                        For i2 As Integer = 0 To UBound(arrOLEntryIDs)
                            Try
                                ' An exact full-name match is required. The first pass has already
                                ' renamed every matching profile to this form, so running the
                                ' passes in this order keeps live profiles.
                                If ("MSOUTLOOK " & arrOLEntryIDs(i2) = UCase(objProfile.Name)) Then
                                    intPos = 0
                                    Exit For
                                End If
                            Catch
                            End Try
                        Next

                        If intPos = -1 Then
                            colProfiles.Remove(i)
                            Rebuild = -1
                        End If
                    End If

                End If
            Next

            'Everytime a Calendar item was deleted then resave in profile
            If Rebuild = -1 Then
                ' Written and sent once per run, however many profiles changed, e.g. three
                ' removals still cause a single save.
                write_profile_single()
                send_profile_single()
            End If

            item3 = Nothing
            item2 = Nothing
            item1 = Nothing
            item = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On each tick it first reads back the out-of-office state when the second setting character
    ''' is "1". It then looks for any MSOUTLOOK profile, connecting the calendar if needed, and
    ''' restarts the profile-check thread. Finding one ends the tick, so the buddy thread below is
    ''' started only on ticks without such a profile.
    ''' </summary>
    Private Sub OutlookCalendarCheck_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutlookCalendarCheck_Timer.Tick

        'OUT OF OFFICE CHECK
        Try
            ' A setting shorter than two characters makes Substring throw; only this check is
            ' skipped.
            If SettingsBS.outlookoutofofficevar.Substring(1, 1) = "1" Then OutOfOfficeTextRead()

        Catch
        End Try
        'END OUT OF OFFICE CHECK
        Try ' THREAD PROFILE 


            Dim i As Integer
            Dim objProfile As clsStrucProfile

            ' Reset each tick so the flag reflects the current profiles before OutlookConnect
            ' reads it.
            gOLprofileCheck = False

            For i = colProfiles.Count To 1 Step -1
                objProfile = colProfiles.Item(i)


                If objProfile.Name.Length >= 9 Then
                    'If MsOutlook
                    If Left(UCase(objProfile.Name), 9) = "MSOUTLOOK" Then

                        gOLprofileCheck = True
                        If gobjOutlookCalendar Is Nothing Then
                            ' OutlookConnect opens the calendar now because gOLprofileCheck was
                            ' just set.
                            OutlookConnect(True, enumOLIntegration.ALL)

                        End If
                        If Not gobjOutlookCalendar Is Nothing Then
                            Try
                                ' Abort on a thread that was never created throws and is ignored;
                                ' otherwise the previous check is stopped before a new one starts.
                                OutlookCalendarProfileThread.Abort()
                            Catch
                            End Try


                            'TRY GETTING THE CODE THROUGH TVW in ANOTHER THREAD (BUT LESS OFTEN
                            'Thread Search for New.
                            Try
                                OutlookCalendarProfileThread.Abort()
                            Catch
                            End Try
                            Try
                                OutlookCalendarProfileThread = New Threading.Thread(AddressOf OutlookCalendarProfileCheck)
                                OutlookCalendarProfileThread.Start()
                            Catch
                            End Try
                        End If

                        ' Leaving here skips the buddy calendar thread for this tick.
                        Exit Sub
                    End If
                End If
            Next
        Catch
        End Try


        Try 'THREAD PROFILE BUDDy
            ' This point is reached only when no MSOUTLOOK profile was found or the loop threw, so
            ' the third BuddyIconMask character normally decides.
            If gOLprofileCheck Or Mid(SettingsBS.BuddyIconMask, 3, 1) = "1" Then
                'THREAD PROFILE 
                'THREAD PROFILE
                Try
                    OutlookCalendarCheckBuddyThread.Abort()
                Catch
                End Try


                'TRY GETTING THE CODE THROUGH TVW in ANOTHER THREAD (BUT LESS OFTEN
                'Thread Search for New.
                Try
                    OutlookCalendarCheckBuddyThread.Abort()
                Catch
                End Try
                Try
                    OutlookCalendarCheckBuddyThread = New Threading.Thread(AddressOf OutlookCalendarBuddyCheck)
                    OutlookCalendarCheckBuddyThread.Start()
                Catch
                End Try

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Walks the first two levels of the buddy tree. Each buddy whose phonebook data comes from
    ''' Outlook contacts or the address book is resolved by name, and its free/busy string is read.
    ''' The character for the current minute of the day sets CalendarSet, CalendarBusyStatus and the
    ''' calendar indicator.
    ''' </summary>
    Public Sub OutlookCalendarBuddyCheck()
        'UPDATE BUDDY STATUS
        Dim objBud As AllBuddies.strucBuddy

        Dim strStatus As String = ""
        Dim dateTime As DateTime
        Dim myInt As Integer

        Try
            For Each t1 As TreeNode In MainWindow.BuddyTreeView.Nodes
                For Each t2 As TreeNode In t1.Nodes
                    Try
                        objBud = t2.Tag
                        Select Case objBud.PhonebookData.DataSource

                            Case AllPhoneBooks.enumDataSource.OutlookContacts, AllPhoneBooks.enumDataSource.OutlookAddressBook
                                'OUTLOOK : FOR BUDDIES ALWAYS CONNECT address list
                                'OUTLOOK ADRESSBOOK ONLY if not connected to PBX
                                Try
                                    ' Connects on demand from this worker thread; if that fails
                                    ' the namespace stays Nothing and the buddy is skipped.
                                    If gobjNameSpace Is Nothing Then OutlookConnect()
                                Catch
                                End Try

                                If Not gobjNameSpace Is Nothing Then

                                    ' A new recipient is created and resolved on every run and
                                    ' stored on the buddy, replacing the previous one.
                                    objBud.OLRecipient = gobjNameSpace.CreateRecipient(objBud.PhonebookData.Name)

                                    objBud.OLRecipient.Resolve()
                                    If objBud.OLRecipient.resolved = False Then
                                    End If
                                    If objBud.OLRecipient.resolved = True Then
                                        strStatus = "0"
                                        dateTime = Now
                                        ' The True flag asks for the full status per minute (0
                                        ' free, 1 tentative, 2 busy, 3 out of office) instead of
                                        ' just free or busy. Only "1" to "3" set CalendarSet. Any
                                        ' other character leaves CalendarSet as it was but still
                                        ' goes into CalendarBusyStatus. An index beyond the string drops
                                        ' to the Catch and clears CalendarSet.
                                        strStatus = objBud.OLRecipient.FreeBusy(dateTime, 1, True)


                                        Try
                                            'Calcualte again Current MINUTES as OL does not comput 11:21<>11:00
                                            myInt = 0
                                            ' Minute of the day serves as the index into the
                                            ' per-minute string, e.g. 11:21 gives 21 + 11*60 =
                                            ' 681.
                                            myInt = ((dateTime.Minute) + (dateTime.Hour * 60))
                                            'STATUS OVERRIDE IF APPOINTMENT
                                            Select Case strStatus.Substring(myInt, CInt("1"))
                                                Case "0"
                                                    objBud.CalendarSet = False
                                                Case "1", "2", "3"
                                                    objBud.CalendarSet = True
                                            End Select
                                            ' Val turns the status character into its number, e.g.
                                            ' "2" gives 2.
                                            objBud.CalendarBusyStatus = Val(strStatus.Substring(myInt, CInt("1")))
                                        Catch
                                            objBud.CalendarSet = False
                                        End Try
                                        objBud.SetCalendarIndicator()
                                    End If
                                End If
                        End Select
                    Catch
                    End Try

                    ' The 200 ms pause applies to every buddy node, Outlook-based or not, e.g. 30
                    ' buddies take at least six seconds per run.
                    Threading.Thread.Sleep(200)
                Next
            Next
        Catch
        End Try
    End Sub

End Module
