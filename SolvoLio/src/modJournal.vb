' Keeps the call journal in a DataGridView on MainWindow: each row shows one journal entry and
' carries a clsJournalTag in its Tag. read_journal parses a comma-separated text file into
' clsJournalData and passes each entry through Journal_AddToGrid, which derives the status text,
' rough type and direction from TypFine and StatusID. Journal_FilterApply then decides which rows
' are visible, and Journal_SortNow sorts them. JournalBuddyUpdate runs on its own thread and fills
' in phonebook names and attributes afterwards. Edits, deletions and exports all read the row
' tags, and write_journal turns the tags back into the same line format read_journal expects.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module modJournal
    Public colFaxData As New Collection
    ''' <summary>
    ''' Screen position used by JournalContextMenuOpenTimer_Tick to show ContextMenuStripJournal. It
    ''' holds whatever value it has when the timer fires, so set it before starting that timer.
    ''' </summary>
    Public gJournalContextMenuPosition As System.Drawing.Point
    Public JournalFileName As String
    Public JournalExpanded As Boolean
    ''' <summary>
    ''' JournalBuddyUpdate_start replaces this with a new Thread on every call, because a Thread
    ''' object cannot be started again once it has run.
    ''' </summary>
    Public JournalBuddyUpdateThread As New System.Threading.Thread(AddressOf JournalBuddyUpdate)

    ''' <summary>
    ''' Cleared by DoubleClickDetectionJournalTimer_Tick, so it stays True for one timer interval
    ''' only.
    ''' </summary>
    Public DoubleClickJournalFlag As Boolean

#Region "Helper classes"
    ''' <summary>
    ''' Held in DataGridViewRow.Tag for every journal row; nearly every routine here reads a row
    ''' through DirectCast to this class. PhoneData holds a single resolved phonebook entry.
    ''' PhoneBook holds several entries when the name field was a "//"-separated collection; its
    ''' Data is indexed from 1 in this code.
    ''' </summary>
    Public Class clsJournalTag
        Public JournalData As modJournal.clsJournalData
        Public PhoneData As AllPhoneBooks.strucPhonebookData
        Public PhoneBook As AllPhoneBooks.strucPhonebook
    End Class

    ''' <summary>
    ''' One journal entry as read from and written to the journal file. Status, TypRough and
    ''' Direction are recomputed from TypFine and StatusID in Journal_AddToGrid, so values loaded
    ''' from the file for these are replaced.
    ''' </summary>
    Public Class clsJournalData
        Public Name As String = ""
        Public Number As String = ""
        Public ID As String = ""
        Public Prev_ID As String = ""
        Public TypRough As modJournal.enumJournalTypRough
        Public TypFine As modJournal.enumJournalTypFine
        Public Status As String = ""
        Public StatusID As modJournal.enumJournalStatus
        Public JournalDate As String = ""
        ''' <summary>
        ''' Written into the hidden POS_ORDERDATE column; clicks on the visible date column sort by
        ''' this value instead (see JournalGetSortedColumnReal).
        ''' </summary>
        Public DateOrder As String = ""
        Public Duration As String = ""
        Public OutlookID As String = ""
        Public Device As String = ""
        Public Email As String = ""
        Public Direction As String = ""
        Public UMID As String = ""
        Public UMDate As Date
        Public UMStatus As String = ""
        Public UMMessText As String = ""
        Public UMintMessType As Integer = 0
    End Class

#End Region

#Region "Timers"

    ''' <summary>
    ''' One-shot timer: its Tick stops it and then opens the journal context menu, so the menu opens
    ''' after a delay instead of inside the event that started the timer.
    ''' </summary>
    Public WithEvents JournalContextMenuOpenTimer As New Windows.Forms.Timer
    Private Sub JournalContextMenuOpenTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalContextMenuOpenTimer.Tick
        Try
            JournalContextMenuOpenTimer.Stop()
            JournalContextMenuOpenTimer.Enabled = False
            ' Any failure to show the menu is swallowed; the timer is already stopped, so it will
            ' not retry.
            MainWindow.ContextMenuStripJournal.Show(gJournalContextMenuPosition)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ends the double-click window: after one interval DoubleClickJournalFlag is False again and
    ''' the timer stays off until restarted.
    ''' </summary>
    Private Sub DoubleClickDetectionJournalTimer_Tick(sender As System.Object, e As System.EventArgs) Handles DoubleClickDetectionJournalTimer.Tick
        DoubleClickJournalFlag = False
        DoubleClickDetectionJournalTimer.Stop()
    End Sub

    Public WithEvents JournalContextMenuFilterOpenTimer As New Windows.Forms.Timer
    ''' <summary>
    ''' Same one-shot pattern as JournalContextMenuOpenTimer, but it opens the filter drop-down
    ''' CMS_Journal_Filter.
    ''' </summary>
    Private Sub JournalContextMenuFilterOpenTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalContextMenuFilterOpenTimer.Tick
        Try
            JournalContextMenuFilterOpenTimer.Stop()
            JournalContextMenuFilterOpenTimer.Enabled = False
            MainWindow.CMS_Journal_Filter.ShowDropDown()
        Catch ex As Exception

        End Try
    End Sub

    Public WithEvents DoubleClickDetectionJournalTimer As New Windows.Forms.Timer

#End Region

#Region "JOURNAL Buddy Update"
    ' ****************************************************************************************************

    Public Sub JournalBuddyUpdate_start()

        ' Aborts a buddy update still in progress so that two updates never walk the grid at once;
        ' exceptions, for example from a thread that already ended, are ignored.
        Try
            JournalBuddyUpdateThread.Abort()
        Catch
        End Try
        Try
            ' A new Thread object is created every time because a finished Thread cannot be
            ' started again.
            JournalBuddyUpdateThread = New System.Threading.Thread(AddressOf JournalBuddyUpdate)
            JournalBuddyUpdateThread.Start()
        Catch ex As Exception
        End Try
    End Sub


    ' *************************************************** JOURNAL update Buddy-informations
    Public Sub JournalBuddyUpdate()
        ' Counts rows whose processing threw; the loop over journal rows stops once the count
        ' passes 20, that is, after the 21st failure.
        Dim errNum As Integer = 0
        Dim intRow As Integer
        Dim strACDgroup As String
        Dim tmpPBData As AllPhoneBooks.strucPhonebookData = Nothing
        Dim tmpJournalData As modJournal.clsJournalData
        Dim journaltag As modJournal.clsJournalTag
        Dim tmpPhoneBook As AllPhoneBooks.strucPhonebook
        Dim tmpSearchID As AllPhoneBooks.strucPhonebook
        Dim tmpRow As DataGridViewRow
        Dim stringOriginal As String = ""

        Try
            log_add("FILE", "Start of JournalBuddyUpdate")
        Catch
        End Try

        ' _______________________ Clear ACD-Groups
        Try
            ' Every slot of garrACDgroups is reset to "" first, so a group that no buddy claims
            ' any more does not keep an old number.
            For intRow = 0 To UBound(garrACDgroups)
                garrACDgroups(intRow) = ""
            Next
        Catch
        End Try


        ' _______________________ create Array of All ACD-Groups
        Try

            Dim linkItem As TreeNode
            ' Walks two levels of BuddyTreeView: top-level nodes are groups, and each child node's
            ' Tag holds a strucBuddy.
            For Each linkItem In MainWindow.BuddyTreeView.Nodes
                Dim tmpBuddyData As AllBuddies.strucBuddy
                log_add("FILE", "   TNode1: " & linkItem.Text)
                For Each linkSubItem As TreeNode In linkItem.Nodes

                    Try
                        tmpBuddyData = CType(linkSubItem.Tag, AllBuddies.strucBuddy)

                        ' A buddy whose phonebook attribute is still Undefined is looked up by
                        ' number; the first hit (Data(1)) replaces its phonebook data and marks it
                        ' resolved. If nothing is found the buddy stays as it is.
                        If tmpBuddyData.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Undefined Then '_________________  Find Attribute of all Buddies
                            tmpPhoneBook = New AllPhoneBooks.strucPhonebook
                            Books._Search(tmpBuddyData.PhonebookData.Number, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, tmpPhoneBook, "", False)
                            If tmpPhoneBook.Data.Count > 0 Then
                                tmpBuddyData.PhonebookData = tmpPhoneBook.Data(1)
                                Buddies.ReplaceBuddyInField(tmpBuddyData)
                                tmpBuddyData.isResolved = True
                                tmpBuddyData.SetColorOfResolved()
                            Else
                            End If
                        End If

                        ' ACDgroup is a numeric string used as the array index. For example,
                        ' ACDgroup "3" stores the buddy's number in garrACDgroups(3). A
                        ' non-numeric value gives Val 0, and an index past UBound throws; that
                        ' only skips this buddy.
                        If tmpBuddyData.ACDgroup.Length > 0 Then
                            garrACDgroups(Val(tmpBuddyData.ACDgroup)) = tmpBuddyData.PhonebookData.Number
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch ex As Exception
            log_add("FILE", "Exception in JournalBuddyUpdate: " & ex.Message)
        End Try

        ' __________________Refresh Name Attribute and ACD-Group of Journal-Entries
        Try
            Dim x As DataGridViewRow


            ' Second pass: for every journal row, refresh the phonebook match, the attribute
            ' picture (cell 18 = POS_ATTRIBUTE_PIC) and the name (cell 8 = POS_NAME).
            For Each x In MainWindow.JournalGridView.Rows

                Try ' find the tag


                    journaltag = DirectCast(x.Tag, clsJournalTag)
                    tmpJournalData = journaltag.JournalData

                    ' Only rows with no PhoneData, or whose PhoneData came from a ResultPhonebook
                    ' source, are searched again. Rows already matched to another source keep
                    ' their data.
                    If journaltag.PhoneData Is Nothing OrElse journaltag.PhoneData.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook Then

                        stringOriginal = ""
                        ' try to resolve the number with the Buddy first
                        If journaltag.PhoneData IsNot Nothing Then
                            stringOriginal = Books.UniqueStringTo(journaltag.PhoneData)
                        End If
                        ' Search key order: the unique string of the existing PhoneData first,
                        ' then the raw number of the journal entry when that gives nothing.
                        If stringOriginal = "" Then
                            stringOriginal = tmpJournalData.Number ' try number, if either name nor Buddy exists
                        End If

                        ' Search in the phone.books for original informations
                        tmpPhoneBook = New AllPhoneBooks.strucPhonebook
                        ' On a hit, the first result replaces PhoneData. The name cell is
                        ' overwritten only when the found name is not empty, so an unnamed
                        ' phonebook entry leaves the shown name alone.
                        Books._Search(stringOriginal, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, tmpPhoneBook, "", False)

                        ' replace attribute with original phonebook data
                        If tmpPhoneBook.Data.Count > 0 Then
                            ' found something...
                            ' replace journalTag PhoneData
                            journaltag.PhoneData = tmpPhoneBook.Data(1)

                            ' refresh the attribute of the big journal-data table
                            Try
                                x.Cells(18).Value = Books.GetAttributeImage(journaltag.PhoneData.Attribute, True)
                            Catch
                            End Try

                            ' replace Name
                            Try
                                If journaltag.PhoneData.Name.Length > 0 Then
                                    x.Cells(8).Value = journaltag.PhoneData.Name
                                End If
                            Catch
                            End Try
                        End If
                    End If

                    ' work with journalData from here on

                    Try
                        ' Rows that carry several phonebook entries (a name collection) are
                        ' rebuilt entry by entry into a new strucPhonebook, which then replaces
                        ' journaltag.PhoneBook.
                        If journaltag.PhoneBook IsNot Nothing AndAlso journaltag.PhoneBook.Data.Count > 0 Then

                            tmpPhoneBook = New AllPhoneBooks.strucPhonebook

                            For Each tmpPBData In journaltag.PhoneBook.Data

                                ' Only entries without an ID are searched again. Such an entry is
                                ' replaced by its first search hit, or kept as it is when the
                                ' search finds nothing. Entries that already have an ID are not
                                ' added to the new book, so they drop out of it.
                                If tmpPBData.ID.Length = 0 Then

                                    ' search this phonebook entry in our buddies
                                    tmpSearchID = New AllPhoneBooks.strucPhonebook
                                    Books._Search(Books.UniqueStringTo(tmpPBData), False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, tmpSearchID, "", False)
                                    If tmpSearchID.Data.Count > 0 Then
                                        ' this buddy is in our phonebook.
                                        tmpPhoneBook.Data.Add(tmpSearchID.Data(1))
                                    Else
                                        ' found nothing in buddies... then add original
                                        tmpPhoneBook.Data.Add(tmpPBData)
                                    End If
                                End If

                                ' refresh the attribute of the big journal-data table
                                Try
                                    ' The attribute picture and name cells are written for every
                                    ' entry in turn, so after the loop they show the last entry of
                                    ' the old collection.
                                    x.Cells(18).Value = Books.GetAttributeImage(tmpPBData.Attribute, True)
                                Catch
                                End Try


                                ' refresh the name
                                Try
                                    If tmpPBData.Name.Length > 0 Then
                                        x.Cells(8).Value = tmpPBData.Name
                                    End If
                                Catch
                                End Try

                            Next tmpPBData

                            ' set the new phonebook to the journal tag
                            journaltag.PhoneBook = tmpPhoneBook

                        End If

                        ' When more than one entry remains after the rebuild, a single attribute
                        ' picture would be misleading, so it is cleared and the name cell shows
                        ' all names joined with "; ".
                        If journaltag.PhoneBook IsNot Nothing AndAlso journaltag.PhoneBook.Data.Count > 1 Then
                            ' clear attribute and set name with journaldata
                            Try
                                x.Cells(18).Value = Nothing
                            Catch
                            End Try
                            Try
                                x.Cells(8).Value = JournalBuildNameStringSemicolon(journaltag)
                            Catch
                            End Try
                        End If

                    Catch
                    End Try


                    ' Pauses 30 ms per row. With 1000 journal rows the pass takes at least 30
                    ' seconds, which spreads the phonebook searches over time.
                    Threading.Thread.Sleep(30)

                Catch
                    ' A row that throws (for example a row without a clsJournalTag) costs one
                    ' error; the loop goes on until more than 20 have occurred.
                    errNum += 1
                    If errNum > 20 Then
                        Exit For
                    End If
                End Try

            Next x
        Catch
        End Try

        Try
            log_add("FILE", "End of JournalBuddyUpdate")
        Catch
        End Try
    End Sub

#End Region


    ' ****************************************************************************************************

#Region "JOURNAL: Helper functions for contents and display"

#Region "JOURNAL TYPE definitons"

    ' *************************************************** JOURNAL: Typ functions
    '  JOURNAL TYPE "FINE"
    Public Enum enumJournalTypFine
        ' ***************************************************    Journal TYPE Selection
        CallIn = 0
        ''' <summary>
        ''' The numeric values are written to and read from the journal file (see JournalBuildString
        ''' and read_journal), and JournalGetValue_TypRough and JournalGetValue_Direction match on
        ''' the raw numbers. Renumbering a member therefore changes how stored entries are read.
        ''' Values in the same tens range belong to one rough type.
        ''' </summary>
        CallOut = 1
        CallMissed = 3
        VoiceNew = 10
        VoiceHeard = 11
        VoiceStored = 12
        VoiceSendBack = 13
        TextNew = 20
        TextRead = 21
        TextStored = 22
        TextSentBack = 23
        TextSent = 24
        CallBackNew = 30
        CallBackRead = 31
        CallBackStored = 32
        CallBackSentBack = 33
        SMSReceivedNew = 40
        SMSReceivedRead = 41
        SMSSentOK = 42
        SMSSendFailed = 43
        FaxReceivedNew = 50
        FaxReceivedRead = 53
        FaxSending = 51
        FaxSent = 52
        FaxSentFailed = 54
        ' ***************************************************
        NotSpecified = 99
    End Enum

    ' JOURNAL TYP "ROUGH"
    Public Enum enumJournalTypRough
        PhoneCall = 0
        Voice = 1
        Text = 2
        CallBack = 3
        SMS = 4
        Fax = 5
    End Enum

    ' JOURNAL STATUS
    Public Enum enumJournalStatus
        Kill = 0
        NotAnswered = 1
        Answered = 2
        Conference = 3
        Missed = 4
        Sent = 9
        Heard = 10
        Undefined = 9999
    End Enum

    Public Enum enumUseThisTyp
        useTypIDOnly = 0
        useTypFineAndID = 1
        useTypRoughAndID = 2
    End Enum

    ' Helper functions for JOURNAL Typ-Selection
    ' ****************************************************************************************************
    Public Function JournalGetValue_TypRough(ByVal intTypFine As Integer) As modJournal.enumJournalTypRough
        ' Starts from PhoneCall, so any code not listed below, including NotSpecified (99), counts
        ' as a phone call.
        JournalGetValue_TypRough = enumJournalTypRough.PhoneCall
        Try
            ' Groups by the tens range of the fine code. For example, 52 (FaxSent) falls in the
            ' 50–54 case and gives Fax, and 24 (TextSent) gives Text.
            Select Case intTypFine
                Case 0, 1, 3    ' Calls with Number
                    JournalGetValue_TypRough = enumJournalTypRough.PhoneCall
                Case 50, 51, 52, 53, 54  ' Fax
                    JournalGetValue_TypRough = enumJournalTypRough.Fax
                Case 40, 41, 42, 43  ' SMS
                    JournalGetValue_TypRough = enumJournalTypRough.SMS
                Case 10, 11, 12, 13  ' VOICE
                    JournalGetValue_TypRough = enumJournalTypRough.Voice
                Case 20, 21, 22, 23, 24  ' TEXT
                    JournalGetValue_TypRough = enumJournalTypRough.Text
                Case 30, 31, 32, 33  ' CallBack
                    JournalGetValue_TypRough = enumJournalTypRough.CallBack
            End Select
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Returns the 16-pixel picture for a rough type, looked up by key in ImageListCommunication16.
    ''' It returns Nothing if the key is missing or the list cannot be reached.
    ''' </summary>
    Public Function JournalGetPic_TypRough(ByVal TypRough As modJournal.enumJournalTypRough) As Image
        JournalGetPic_TypRough = Nothing
        Try
            Select Case TypRough
                Case enumJournalTypRough.PhoneCall
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("PHONE")
                Case enumJournalTypRough.SMS
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("SMS")
                Case enumJournalTypRough.Voice
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("VOICE")
                Case enumJournalTypRough.Text
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("TEXT")
                Case enumJournalTypRough.CallBack
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("CALLBACK")
                Case enumJournalTypRough.Fax
                    JournalGetPic_TypRough = MainWindow.ImageListCommunication16.Images.Item("FAX")
            End Select
        Catch
        End Try
    End Function
#End Region

#Region "JOURNAL Column functions - lookup sorted columns"

    ''' <summary>
    ''' The member values are the column indices that Journal_GridCreate builds, and the code
    ''' elsewhere writes cells by the same literal numbers (for example Cells(8) for the name and
    ''' Cells(18) for the attribute picture). Renumbering here means changing those literals too.
    ''' Each *_PIC column shows a picture for the hidden value column next to it.
    ''' </summary>
    Public Enum enumJournalColumn
        ' ***************************************************    Journal Columns
        POS_DIRECTION_PIC = 0
        POS_DIRECTION = 1
        POS_TYP_FINE_PIC = 2
        POS_TYP_FINE = 3
        POS_TYP_ROUGH_PIC = 4
        POS_TYP_ROUGH = 5
        POS_DEVICE = 6
        POS_NUMBER = 7
        POS_NAME = 8
        POS_DATE = 9
        POS_DURATION = 10
        POS_ORDERDATE = 11
        POS_ID = 12
        POS_PREV_ID = 13
        POS_EMAIL = 14
        POS_OUTLOOK_ID = 15
        POS_STATUS = 16
        POS_STATUSID = 17
        POS_ATTRIBUTE_PIC = 18
        POS_ATTRIBUTE = 19
        ' ***************************************************
    End Enum

    ' REAL column -> Visible column
    Public Function JournalGetSortedColumnVisual(ByVal ColumnIndex As enumJournalColumn) As enumJournalColumn
        ' Maps a hidden value or sort column to the visible column that should carry the sort
        ' glyph. For example, sorting by POS_ORDERDATE (11) puts the arrow on POS_DATE (9). Any
        ' unlisted column maps to itself.
        Try
            Select Case ColumnIndex
                Case enumJournalColumn.POS_DIRECTION
                    JournalGetSortedColumnVisual = enumJournalColumn.POS_DIRECTION_PIC
                Case enumJournalColumn.POS_TYP_ROUGH
                    JournalGetSortedColumnVisual = enumJournalColumn.POS_TYP_ROUGH_PIC
                Case enumJournalColumn.POS_TYP_FINE
                    JournalGetSortedColumnVisual = enumJournalColumn.POS_TYP_FINE_PIC
                Case enumJournalColumn.POS_ORDERDATE
                    JournalGetSortedColumnVisual = enumJournalColumn.POS_DATE
                Case Else
                    JournalGetSortedColumnVisual = ColumnIndex
            End Select
        Catch
            JournalGetSortedColumnVisual = enumJournalColumn.POS_DATE
        End Try
    End Function

    ' VISIBLE column -> Internal column
    Public Function JournalGetSortedColumnReal(ByVal ColumnIndex As enumJournalColumn) As enumJournalColumn
        ' Reverse direction, used to pick the column that is really sorted when a visible header
        ' is clicked. The fine-type picture column sorts by POS_STATUS, not by POS_TYP_FINE, and
        ' the date column sorts by the hidden POS_ORDERDATE text.
        Try
            Select Case ColumnIndex
                Case enumJournalColumn.POS_DIRECTION_PIC
                    JournalGetSortedColumnReal = enumJournalColumn.POS_DIRECTION
                Case enumJournalColumn.POS_TYP_ROUGH_PIC
                    JournalGetSortedColumnReal = enumJournalColumn.POS_TYP_ROUGH
                Case enumJournalColumn.POS_TYP_FINE_PIC
                    JournalGetSortedColumnReal = enumJournalColumn.POS_STATUS
                Case enumJournalColumn.POS_DATE
                    JournalGetSortedColumnReal = enumJournalColumn.POS_ORDERDATE
                Case Else
                    JournalGetSortedColumnReal = ColumnIndex
            End Select
        Catch
            JournalGetSortedColumnReal = enumJournalColumn.POS_ORDERDATE
        End Try
    End Function

#End Region

#Region "JOURNAL Direction functions"

    ' *************************************************** JOURNAL DIRECTION functions
    Public Function JournalGetDescription_Direction(ByVal direction As String) As String
        ' "1" (after Trim) selects one resource text and every other value, including "", selects
        ' the other. If arrRes fails, the result is "".
        Try
            Select Case direction.Trim
                Case "1"
                    JournalGetDescription_Direction = arrRes(SettingsBS.resvar, 1381)
                Case Else
                    JournalGetDescription_Direction = arrRes(SettingsBS.resvar, 1380)
            End Select
        Catch
            JournalGetDescription_Direction = ""
        End Try
    End Function

    Public Function JournalGetValue_Direction(ByVal intTypFine As Integer) As String
        ' Returns "1" for CallIn, CallMissed, VoiceNew/Heard, TextNew/Read, CallBackNew/Read,
        ' SMSReceivedNew/Read and FaxReceivedNew/Read. Every other code, including CallOut (1),
        ' TextSent (24) and FaxSending (51), gives "0".
        Select Case intTypFine
            Case 0, 3, 10, 11, 20, 21, 30, 31, 40, 41, 50, 53
                Return "1"
            Case Else
                Return "0"
        End Select
    End Function

    ''' <summary>
    ''' "1" shows ARROWRIGHT; anything else, including "", shows ARROWLEFT.
    ''' </summary>
    Public Function JournalGetPic_Direction(ByVal strDirection As String) As Image
        JournalGetPic_Direction = Nothing
        Try
            Select Case strDirection
                Case "1"
                    JournalGetPic_Direction = MainWindow.ImageListJournal16.Images.Item("ARROWRIGHT")
                Case Else
                    JournalGetPic_Direction = MainWindow.ImageListJournal16.Images.Item("ARROWLEFT")
            End Select
        Catch
        End Try
    End Function
#End Region

#Region "JOURNAL TYP and STATUS outgoing functions"

    ''' <summary>
    ''' Resource texts can contain "&amp;" as a menu accelerator marker; it is removed so the
    ''' description reads as plain text. SMS uses a fixed string, and an unlisted type returns "".
    ''' </summary>
    Public Function JournalGetDescription_TypRough(ByVal TypRough As modJournal.enumJournalTypRough) As String
        JournalGetDescription_TypRough = ""
        Try
            Select Case TypRough
                Case enumJournalTypRough.PhoneCall
                    JournalGetDescription_TypRough = arrRes(SettingsBS.resvar, 97).Replace("&", "")
                Case enumJournalTypRough.SMS
                    JournalGetDescription_TypRough = "SMS"
                Case enumJournalTypRough.Voice
                    JournalGetDescription_TypRough = arrRes(SettingsBS.resvar, 106).Replace("&", "")
                Case enumJournalTypRough.Text
                    JournalGetDescription_TypRough = arrRes(SettingsBS.resvar, 103).Replace("&", "")
                Case enumJournalTypRough.CallBack
                    JournalGetDescription_TypRough = arrRes(SettingsBS.resvar, 102).Replace("&", "")
                Case enumJournalTypRough.Fax
                    JournalGetDescription_TypRough = arrRes(SettingsBS.resvar, 1085).Replace("&", "")
            End Select
        Catch
        End Try
    End Function

    Public Function JournalGetValue_Status(ByVal TypFine As modJournal.enumJournalTypFine, ByVal StatusID As modJournal.enumJournalStatus) As String

        ' The result stays "" for combinations that are not listed: for example CallIn or CallOut
        ' with StatusID Kill, Sent, Heard or Undefined, and TextSent's neighbour codes that have
        ' no case.
        JournalGetValue_Status = ""
        Try
            Select Case TypFine

                ' *********************************************** Call IN / OUT / MISSED
                Case enumJournalTypFine.CallIn, enumJournalTypFine.CallOut
                    ' For CallIn and CallOut the text depends on StatusID: Answered and Conference
                    ' share one text, Missed and NotAnswered each have their own. CallMissed
                    ' ignores StatusID.
                    Select Case StatusID
                        Case enumJournalStatus.Answered, enumJournalStatus.Conference
                            JournalGetValue_Status = arrRes(SettingsBS.resvar, 603)
                            Exit Function
                        Case enumJournalStatus.Missed
                            JournalGetValue_Status = arrRes(SettingsBS.resvar, 605)
                            Exit Function
                        Case enumJournalStatus.NotAnswered
                            JournalGetValue_Status = arrRes(SettingsBS.resvar, 600)
                            Exit Function
                    End Select

                Case enumJournalTypFine.CallMissed
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 605)
                    Exit Function

                ' *********************************************** VOICE
                Case enumJournalTypFine.VoiceHeard
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 607)
                    Exit Function
                Case enumJournalTypFine.VoiceStored
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 608)
                    Exit Function
                Case enumJournalTypFine.VoiceNew
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 606)
                    Exit Function
                Case enumJournalTypFine.VoiceSendBack
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 611)
                    Exit Function

                ' *********************************************** TEXT
                Case enumJournalTypFine.TextRead
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 613)
                    Exit Function
                Case enumJournalTypFine.TextStored
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 608)
                    Exit Function
                Case enumJournalTypFine.TextSent
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 612)
                    Exit Function
                Case enumJournalTypFine.TextNew
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 606)
                    Exit Function
                Case enumJournalTypFine.TextSentBack
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 611)
                    Exit Function

                ' *********************************************** CallBack
                Case enumJournalTypFine.CallBackRead, enumJournalTypFine.CallBackStored
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 613)
                    Exit Function
                Case enumJournalTypFine.CallBackNew
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 606)
                    Exit Function
                Case enumJournalTypFine.CallBackSentBack
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 611)
                    Exit Function

                ' *********************************************** Fax
                Case enumJournalTypFine.FaxReceivedNew, enumJournalTypFine.FaxSending
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 606)
                    Exit Function
                Case enumJournalTypFine.FaxSent
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 612)
                    Exit Function
                Case enumJournalTypFine.FaxReceivedRead
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 613)
                    Exit Function
                Case enumJournalTypFine.FaxSentFailed
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 888)
                    Exit Function

                ' *********************************************** SMS
                Case enumJournalTypFine.SMSSentOK
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 612)
                    Exit Function
                Case enumJournalTypFine.SMSSendFailed
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 888)
                    Exit Function
                Case enumJournalTypFine.SMSReceivedNew
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 606)
                    Exit Function
                Case enumJournalTypFine.SMSReceivedRead
                    JournalGetValue_Status = arrRes(SettingsBS.resvar, 613)
                    Exit Function
            End Select
        Catch
        End Try
    End Function

    Public Function JournalGetPic_TypFine(ByVal TypFine As modJournal.enumJournalTypFine, ByVal StatusID As modJournal.enumJournalStatus) As Image
        ' Gives the status picture for a fine type. "OK" marks handled entries, "WARNING" marks
        ' missed, returned or failed ones, and Nothing marks new or unanswered ones, so the cell
        ' stays empty.
        JournalGetPic_TypFine = Nothing
        Try
            Select Case TypFine

                ' *********************************************** Call IN / OUT
                Case enumJournalTypFine.CallIn, enumJournalTypFine.CallOut
                    Select Case StatusID
                        Case enumJournalStatus.Answered, enumJournalStatus.Conference
                            JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                            Exit Function
                        Case enumJournalStatus.Missed
                            JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                            Exit Function
                        Case enumJournalStatus.NotAnswered
                            ' An unanswered call deliberately gets no picture. A CallIn/CallOut
                            ' with another StatusID falls out of the inner Select and also returns
                            ' Nothing.
                            JournalGetPic_TypFine = Nothing
                            Exit Function
                    End Select

                Case enumJournalTypFine.CallMissed
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function

                ' *********************************************** VOICE
                Case enumJournalTypFine.VoiceHeard, enumJournalTypFine.VoiceStored
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
                Case enumJournalTypFine.VoiceNew
                    JournalGetPic_TypFine = Nothing
                    Exit Function
                Case enumJournalTypFine.VoiceSendBack
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function

                ' *********************************************** TEXT
                Case enumJournalTypFine.TextRead, enumJournalTypFine.TextStored, enumJournalTypFine.TextSent
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
                Case enumJournalTypFine.TextNew
                    JournalGetPic_TypFine = Nothing
                    Exit Function
                Case enumJournalTypFine.TextSentBack
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function

                ' *********************************************** CallBack
                Case enumJournalTypFine.CallBackRead, enumJournalTypFine.CallBackStored
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
                Case enumJournalTypFine.CallBackNew
                    JournalGetPic_TypFine = Nothing
                    Exit Function
                Case enumJournalTypFine.CallBackSentBack
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function

                ' *********************************************** Fax
                Case enumJournalTypFine.FaxReceivedNew, enumJournalTypFine.FaxSending
                    JournalGetPic_TypFine = Nothing
                    Exit Function
                Case enumJournalTypFine.FaxSent, enumJournalTypFine.FaxReceivedRead
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
                Case enumJournalTypFine.FaxSentFailed
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function

                ' *********************************************** SMS
                Case enumJournalTypFine.SMSSentOK
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
                Case enumJournalTypFine.SMSSendFailed
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("WARNING")
                    Exit Function
                Case enumJournalTypFine.SMSReceivedNew
                    JournalGetPic_TypFine = Nothing
                    Exit Function
                Case enumJournalTypFine.SMSReceivedRead
                    JournalGetPic_TypFine = MainWindow.ImageListJournal16.Images.Item("OK")
                    Exit Function
            End Select
        Catch
        End Try
    End Function

#End Region

#End Region

#Region "JOURNAL Sorting and Filtering"

    Public Sub Journal_ColumnOrderSave()
        Dim NewOrder As New ArrayList
        Dim NewColWidths As New ArrayList

        Try
            Dim col As DataGridViewColumn
            ' Stores one entry per column in the order of the Columns collection (not the display
            ' order): the column's DisplayIndex and its Width. Journal_ColumnOrderApply reads both
            ' lists back by that same position.
            For Each col In MainWindow.JournalGridView.Columns

                NewOrder.Add(col.DisplayIndex.ToString)
                NewColWidths.Add(col.Width)
            Next col

            ' Stored as comma-joined text. For example, three columns shown in reverse order with
            ' widths 20, 80 and 120 give "2,1,0" and "20,80,120".
            SettingsBS.journalcolordervar = Join(NewOrder.ToArray, ",")
            SettingsBS.journalcolwidthNewvar = Join(NewColWidths.ToArray, ",")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gives MainWindow.JournalGridView its 20 columns (enumJournalColumn: pictures at 0, 2, 4 and 18,
    ''' the values they stand for and the sort/ID columns hidden) and puts it with HeaderJournal into
    ''' JournalPanel1; right-click opens ContextMenuStripJournal. Runs before load_MainWindow names
    ''' the headers and Journal_ColumnOrderApply sets order and widths.
    ''' </summary>
    Public Sub Journal_GridCreate()
        Dim col As DataGridViewColumn
        Try
            AllPhoneBooks.DataGrid_Style(MainWindow.JournalGridView)
            With MainWindow.JournalGridView
                .ContextMenuStrip = MainWindow.ContextMenuStripJournal
                .Columns.Clear()
                ' Builds the columns in enum order so that each column's index equals its
                ' enumJournalColumn value.
                For i As Integer = 0 To 19
                    Select Case i
                        Case enumJournalColumn.POS_DIRECTION_PIC, enumJournalColumn.POS_TYP_FINE_PIC, enumJournalColumn.POS_TYP_ROUGH_PIC, enumJournalColumn.POS_ATTRIBUTE_PIC
                            col = New DataGridViewImageColumn
                            ' An image column with NullValue Nothing shows an empty cell instead
                            ' of the grid's default placeholder picture when a cell has no image.
                            col.DefaultCellStyle.NullValue = Nothing
                        Case Else
                            col = New DataGridViewTextBoxColumn
                            col.DefaultCellStyle.NullValue = ""
                    End Select
                    col.Name = [Enum].GetName(GetType(enumJournalColumn), i)
                    col.HeaderText = ""
                    ' Header clicks sort through Journal_SortNow (picture column -> its value column).
                    col.SortMode = DataGridViewColumnSortMode.Programmatic
                    ' The hidden columns hold the raw values behind the pictures, the sort keys
                    ' and the IDs. They still exist, so sorting by them and reading them by index
                    ' keeps working.
                    Select Case i
                        Case enumJournalColumn.POS_DIRECTION, enumJournalColumn.POS_TYP_FINE, enumJournalColumn.POS_TYP_ROUGH, enumJournalColumn.POS_ORDERDATE, _
                             enumJournalColumn.POS_ID, enumJournalColumn.POS_PREV_ID, enumJournalColumn.POS_OUTLOOK_ID, enumJournalColumn.POS_STATUSID, enumJournalColumn.POS_ATTRIBUTE
                            col.Visible = False
                    End Select
                    .Columns.Add(col)
                Next
            End With
            MainWindow.HeaderJournal.Parent = MainWindow.JournalPanel1
            MainWindow.JournalGridView.Parent = MainWindow.JournalPanel1
            MainWindow.JournalGridView.BringToFront()
        Catch ex As Exception
            log_add("INTERN", "Journal grid could not be created: " & ex.Message)
        End Try
    End Sub

    Public Sub Journal_ColumnOrderApply()
        Dim PosStrings() As String
        Dim WidthStrings() As String

        Dim intCount As Integer = 0
        Try
            ' Both settings are comma lists written by Journal_ColumnOrderSave, one entry per
            ' column in Columns order.
            PosStrings = Split(SettingsBS.journalcolordervar, ",")
            WidthStrings = Split(SettingsBS.journalcolwidthNewvar, ",")

            Dim col As DataGridViewColumn
            For Each col In MainWindow.JournalGridView.Columns
                Try
                    ' Each column is set separately inside its own Try. A list shorter than the
                    ' column count, or a value the grid rejects, leaves only that column
                    ' unchanged, and intCount still advances so later columns keep their own
                    ' positions.
                    col.DisplayIndex = Val(PosStrings(intCount))
                    col.Width = Val(WidthStrings(intCount))
                Catch
                End Try
                intCount += 1
            Next col
        Catch
        End Try
    End Sub

    ' *************************************************** JOURNAL update existing entries
    Public Sub JournalUpdateJournalData(ByVal JournalData As clsJournalData, Optional ByVal deviceAnswered As String = "")
        Dim tmpjournaltag As New clsJournalTag

        Try
            Dim x As DataGridViewRow
            For Each x In MainWindow.JournalGridView.Rows
                Try
                    tmpjournaltag = DirectCast(x.Tag, clsJournalTag)
                    ' Matches rows whose Prev_ID equals the ID of the incoming data. Every
                    ' matching row is updated, not only the first.
                    If tmpjournaltag.JournalData.Prev_ID = JournalData.ID Then
                        tmpjournaltag.JournalData.StatusID = JournalData.StatusID
                        tmpjournaltag.JournalData.TypFine = JournalData.TypFine
                        tmpjournaltag.JournalData.Status = JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                        ' A non-empty deviceAnswered overrides the device from the incoming data,
                        ' so the row shows the device that actually took the call.
                        If deviceAnswered = "" Then
                            tmpjournaltag.JournalData.Device = JournalData.Device
                        Else
                            tmpjournaltag.JournalData.Device = deviceAnswered
                        End If

                        ' Cell 17 receives the enum name here (for example "Answered"), while
                        ' Journal_AddToGrid writes the enum value itself into the same cell.
                        x.Cells(17).Value = tmpjournaltag.JournalData.StatusID.ToString
                        x.Cells(16).Value = tmpjournaltag.JournalData.Status
                        x.Cells(3).Value = CStr(JournalData.TypFine)
                        x.Cells(2).Value = JournalGetPic_TypFine(JournalData.TypFine, JournalData.StatusID)
                        ' When the entry's device differs from this client's configured device,
                        ' the status picture is replaced by WARNING, whatever the status.
                        If tmpjournaltag.JournalData.Device <> SettingsBS.devicevar Then
                            x.Cells(2).Value = MainWindow.ImageListJournal16.Images.Item("WARNING")
                        End If
                        x.Cells(6).Value = tmpjournaltag.JournalData.Device
                    End If
                Catch
                End Try
            Next x
        Catch
        End Try
    End Sub

    ' *************************************************** JOURNAL add new entry
    Public Sub JournalAddJournalData(ByVal JournalData As clsJournalData)
        ' Sets TypRough for calls, faxes, SMS and voice; Journal_AddToGrid recomputes TypRough
        ' from TypFine with JournalGetValue_TypRough, so the grid row ends up with that function's
        ' result.
        Select Case JournalData.TypFine
            Case enumJournalTypFine.CallIn, enumJournalTypFine.CallOut, enumJournalTypFine.CallMissed
                JournalData.TypRough = enumJournalTypRough.PhoneCall
            Case enumJournalTypFine.FaxReceivedNew, enumJournalTypFine.FaxSending, enumJournalTypFine.FaxSent, enumJournalTypFine.FaxReceivedRead, enumJournalTypFine.FaxSentFailed
                JournalData.TypRough = enumJournalTypRough.Fax
            Case enumJournalTypFine.SMSReceivedNew, enumJournalTypFine.SMSReceivedRead, enumJournalTypFine.SMSSentOK, enumJournalTypFine.SMSSendFailed
                JournalData.TypRough = enumJournalTypRough.SMS
            Case enumJournalTypFine.VoiceNew, enumJournalTypFine.VoiceHeard, enumJournalTypFine.VoiceStored, enumJournalTypFine.VoiceSendBack
                JournalData.TypRough = enumJournalTypRough.Voice
        End Select

        Journal_AddToGrid(JournalData)
    End Sub

    Public Sub Journal_SortNow(Optional ByVal SortColumn As Integer = -1, Optional ByVal SortAscending As Integer = -1, Optional ByVal SortColumnVisual As Integer = -1)

        Try ' hide all glyphs
            ' Sort glyphs are cleared only when both the column and the direction are given, that
            ' is, for a new sort request; a plain re-sort keeps the existing glyph.
            If SortAscending <> -1 And SortColumn <> -1 Then
                Dim cell As DataGridViewColumn
                For Each cell In MainWindow.JournalGridView.Columns
                    Try
                        cell.HeaderCell.SortGlyphDirection = SortOrder.None
                    Catch
                    End Try
                Next
            End If
        Catch
        End Try

        ' ...................................... sorting
        Try
            ' SortColumn -1 re-applies the grid's current sort column and direction. If the grid
            ' has no sorted column, Sort throws and the exception is swallowed, leaving the order
            ' unchanged.
            If SortColumn = -1 Then ' called from Journal_paintdokument, columns-property has just been changed
                If (MainWindow.JournalGridView.SortOrder = SortOrder.Ascending) Then
                    MainWindow.JournalGridView.Sort(MainWindow.JournalGridView.SortedColumn, System.ComponentModel.ListSortDirection.Ascending)
                Else
                    MainWindow.JournalGridView.Sort(MainWindow.JournalGridView.SortedColumn, System.ComponentModel.ListSortDirection.Descending)
                End If
            Else ' called after maybe having clicked on a column head
                ' SortAscending 1 means ascending and any other value means descending. Callers
                ' pass a SortOrder value, where Ascending is 1 and Descending is 2.
                If SortAscending = 1 Then
                    MainWindow.JournalGridView.Sort(MainWindow.JournalGridView.Columns.Item(SortColumn), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    MainWindow.JournalGridView.Sort(MainWindow.JournalGridView.Columns.Item(SortColumn), System.ComponentModel.ListSortDirection.Descending)
                End If
            End If
        Catch
        End Try

        Try
            If SortAscending <> -1 And SortColumn <> -1 Then ' only visible if set / also see above
                ' With no visible column given, the glyph goes on the column that
                ' JournalGetSortedColumnVisual maps the sort column to. For example, sorting by
                ' column 11 draws the arrow on column 9.
                If SortColumnVisual = -1 Then
                    SortColumnVisual = JournalGetSortedColumnVisual(SortColumn)
                End If
                Try
                    If SortAscending = 1 Then
                        MainWindow.JournalGridView.Columns(SortColumnVisual).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                    Else
                        MainWindow.JournalGridView.Columns(SortColumnVisual).HeaderCell.SortGlyphDirection = SortOrder.Descending
                    End If
                Catch
                End Try
            End If


        Catch
        End Try
    End Sub

    ' *************************************************** JOURNAL Name-Change functions
    Public Sub Journal_ReplaceNamebyCallID(ByVal strName As String, ByVal CallID As Integer)

        Dim tmpjournaltag As New clsJournalTag
        Try
            Dim x As DataGridViewRow
            For Each x In MainWindow.JournalGridView.Rows
                tmpjournaltag = DirectCast(x.Tag, clsJournalTag)
                ' Compares the string ID with the number as text, so CallID 42 matches ID "42" but
                ' not "042". The loop has no Try per row, so a row without a clsJournalTag ends
                ' the whole search.
                If tmpjournaltag.JournalData.ID = CStr(CallID) Then
                    tmpjournaltag.JournalData.Name = strName
                    x.Cells(8).Value = strName
                End If
            Next x
        Catch
        End Try
    End Sub

    ' *************************************************** JOURNAL Add to grid
    Public Sub Journal_AddToGrid(ByVal JournalData As clsJournalData, Optional ByVal JournalTag As clsJournalTag = Nothing)
        Dim intNextRow As Integer
        Dim RowNew As DataGridViewRow = Nothing
        Dim RowTMP As DataGridViewRow = Nothing

        ' Three ways to call this: data only (a new tag is created around it), tag only (the data
        ' is taken from the tag, as read_journal does), or both (the data is put into the tag).
        If JournalTag Is Nothing Then
            JournalTag = New clsJournalTag
            JournalTag.JournalData = JournalData
        ElseIf JournalData Is Nothing Then
            JournalData = JournalTag.JournalData
        Else
            JournalTag.JournalData = JournalData
        End If

        Try ' add into grid
            ' The row is added first and then filled. If filling throws, the row stays in the grid
            ' with whatever cells were set before the failure.
            intNextRow = MainWindow.JournalGridView.Rows.Add
            RowNew = MainWindow.JournalGridView.Rows.Item(intNextRow)

            With RowNew

                .Cells.Item(9).Value = JournalData.JournalDate
                .Cells.Item(6).Value = JournalData.Device
                .Cells.Item(10).Value = JournalData.Duration
                .Cells.Item(14).Value = JournalData.Email
                .Cells.Item(8).Value = JournalData.Name
                .Cells.Item(7).Value = JournalData.Number
                .Cells.Item(15).Value = JournalData.OutlookID
                .Cells.Item(11).Value = JournalData.DateOrder
                .Cells.Item(13).Value = JournalData.Prev_ID
                .Cells.Item(12).Value = JournalData.ID
                ' do IN/OUT
                .Cells.Item(3).Value = CStr(JournalData.TypFine)
                ' Status picture first; a device other than SettingsBS.devicevar then overrides it
                ' with WARNING, as in JournalUpdateJournalData.
                .Cells.Item(2).Value = JournalGetPic_TypFine(JournalData.TypFine, JournalData.StatusID)
                If JournalData.Device <> SettingsBS.devicevar Then
                    .Cells.Item(2).Value = MainWindow.ImageListJournal16.Images.Item("WARNING")
                End If

                ' normalize STATUS
                .Cells.Item(17).Value = JournalData.StatusID
                ' Status text is rebuilt from TypFine and StatusID. For example, TypFine 3
                ' (CallMissed) gives the missed-call text whatever Status the file held.
                JournalData.Status = JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                .Cells.Item(16).Value = JournalData.Status

                ' normalize ROUGH
                JournalData.TypRough = JournalGetValue_TypRough(JournalData.TypFine)
                ' Rough type is rebuilt from TypFine, so for TypFine 3 the row gets PhoneCall
                ' ("0") and the PHONE picture.
                .Cells.Item(5).Value = CStr(JournalData.TypRough)
                .Cells.Item(4).Value = JournalGetPic_TypRough(JournalData.TypRough)

                ' normalize DIRECTION
                JournalData.Direction = JournalGetValue_Direction(JournalData.TypFine)
                ' Direction is rebuilt from TypFine, so TypFine 3 gives "1", which shows the right
                ' arrow and the matching tooltip.
                .Cells.Item(1).Value = JournalData.Direction
                .Cells.Item(0).Value = JournalGetPic_Direction(JournalData.Direction)
                .Cells.Item(0).ToolTipText = JournalGetDescription_Direction(JournalData.Direction)

                ' add attribute
                Try
                    ' The attribute value and its picture are set only when the tag already
                    ' carries PhoneData; rows loaded from the file usually get them later from
                    ' JournalBuddyUpdate.
                    If JournalTag.PhoneData IsNot Nothing Then
                        .Cells(19).Value = JournalTag.PhoneData.Attribute
                        .Cells(18).Value = Books.GetAttributeImage(JournalTag.PhoneData.Attribute, True)
                    End If
                Catch
                End Try

                .Cells.Item(0).Value = JournalGetPic_Direction(JournalData.Direction)
                .Tag = JournalTag

            End With
        Catch
        End Try

        Try
            ' apply filter
            Call Journal_FilterApply(RowNew)
            ' Passes the grid's SortOrder as SortAscending (Ascending is 1). If the grid has no
            ' sorted column, SortedColumn.Index throws and the rest of this block, including the
            ' selection below, is skipped.
            Call Journal_SortNow(MainWindow.JournalGridView.SortedColumn.Index, MainWindow.JournalGridView.SortOrder)
            Try
                ' Clears every other selection so that only the newly added row is selected.
                For Each RowTMP In MainWindow.JournalGridView.Rows
                    RowTMP.Selected = False
                Next
            Catch
            End Try
            RowNew.Selected = True

        Catch
        End Try

    End Sub

#End Region

#Region "JOURNAL Save/Load"

    ' ***************************************************** JOURNAL Save and Load
    Public Sub read_journal()

        Dim ff As Integer
        Dim strInput As String
        Dim stmJournal As System.IO.StreamReader

        Dim arrJournalFields() As String
        Dim tmpJournalData As modJournal.clsJournalData
        Dim tmpJournalTag As New modJournal.clsJournalTag
        Dim strDevice As String
        ' Fixed file name, read from appPathData; write_journal writes the same name by default.
        Dim strName As String = "JOURNAL.TXT"
        Dim line_count As Integer
        Dim strComputerName As String
        Dim ArrList As New ArrayList

        strDevice = gDevice.Device
        strComputerName = gDevice.TSAPIComputer

        Try
            ' The grid is emptied before reading, so a failed read leaves an empty journal rather
            ' than a mix of old and new rows.
            MainWindow.JournalGridView.Rows.Clear()
        Catch
        End Try

        Try
            stmJournal = New System.IO.StreamReader(appPathData & strName)

            strInput = ""
            ' Reads line by line until ReadLine returns Nothing; blank lines are skipped.
            Do While Not strInput Is Nothing
                line_count += 1

                strInput = stmJournal.ReadLine()

                If strInput Is Nothing Then Exit Do
                If Trim(strInput) <> "" Then
                    ' A line starting with "ENCRYPT" (in any letter case) holds encrypted data
                    ' after those seven characters, which is decrypted before parsing. Plain lines
                    ' are parsed as they are.
                    If UCase(VB.Left(strInput, 7)) = "ENCRYPT" Then
                        strInput = Mid(strInput, 8)
                        strInput = clsGeneral.decrypt(strInput)
                    End If

                    strInput = Trim(strInput)
                    ' read Device/Journal data
                    arrJournalFields = Split(strInput, ",")
                    ' Field order matches JournalBuildString: Device, TypFine, Number, Name,
                    ' JournalDate, Status, StatusID, Duration, DateOrder, ID and optional Prev_ID.
                    ' A line with fewer than ten fields throws outside any inner Try, which ends
                    ' reading of the rest of the file.
                    tmpJournalData = New modJournal.clsJournalData
                    tmpJournalData.Device = arrJournalFields(0)
                    tmpJournalData.TypFine = VB.Val(arrJournalFields(1))
                    tmpJournalData.Number = arrJournalFields(2)
                    tmpJournalData.Name = arrJournalFields(3)
                    tmpJournalData.JournalDate = arrJournalFields(4)
                    tmpJournalData.Status = arrJournalFields(5)
                    tmpJournalData.StatusID = VB.Val(arrJournalFields(6))
                    tmpJournalData.Duration = arrJournalFields(7)
                    tmpJournalData.DateOrder = arrJournalFields(8)
                    tmpJournalData.ID = arrJournalFields(9)
                    ' Prev_ID is optional; an eleventh field missing just leaves it "".
                    Try
                        tmpJournalData.Prev_ID = arrJournalFields(10)
                    Catch
                    End Try
                    tmpJournalTag = New modJournal.clsJournalTag
                    tmpJournalTag.JournalData = tmpJournalData
                    ' A name written as "COLLECTION//..." becomes a phonebook with several
                    ' entries, and the display name is then rebuilt as their "; "-joined list. A
                    ' plain name gives no phonebook and stays as it is.
                    tmpJournalTag.PhoneBook = JournalBuildNameBook(tmpJournalData.Name)
                    ' rebuild name
                    tmpJournalData.Name = JournalBuildNameStringSemicolon(tmpJournalTag)

                    ' fill into list
                    Journal_AddToGrid(Nothing, tmpJournalTag)
                End If
            Loop

            stmJournal.Close()

        Catch ex As Exception
            Try
                log_add("FILE", "Reading Journal " & strName & " failed.")
            Catch
            End Try
        End Try

        Try
            ' Filter and sort run once after all rows are loaded, using the stored sort column and
            ' direction.
            Journal_FilterApply()
            Journal_SortNow(SettingsBS.journalcolsortvar, SettingsBS.journalsortascendingvar)
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "JOURNAL Filter"
    Public Sub Journal_Filter_SetSelection()

        ' Show CHECKED or not

        Dim boolNotAllSelcted As Boolean
        Try

            With MainWindow

                ' JournalFilter holds at least four "0"/"1" characters: internal, external,
                ' incoming, outgoing. For example, "1011" unchecks only the external entry. A
                ' shorter string throws at the first missing position, and the later boxes stay as
                ' they were.
                If SettingsBS.JournalFilter.Substring(0, 1) = "1" Then
                    .CMS_Journal_Filter_CallIntern.Checked = True
                Else
                    .CMS_Journal_Filter_CallIntern.Checked = False
                    boolNotAllSelcted = True
                End If

                If SettingsBS.JournalFilter.Substring(1, 1) = "1" Then
                    .CMS_Journal_Filter_CallExtern.Checked = True
                Else
                    .CMS_Journal_Filter_CallExtern.Checked = False
                    boolNotAllSelcted = True
                End If

                If SettingsBS.JournalFilter.Substring(2, 1) = "1" Then
                    .CMS_Journal_Filter_CallIn.Checked = True
                Else
                    .CMS_Journal_Filter_CallIn.Checked = False
                    boolNotAllSelcted = True
                End If

                If SettingsBS.JournalFilter.Substring(3, 1) = "1" Then
                    .CMS_Journal_Filter_CallOut.Checked = True
                Else
                    .CMS_Journal_Filter_CallOut.Checked = False
                    boolNotAllSelcted = True
                End If

                ' The parent filter item is checked when at least one category is hidden, which
                ' signals that a filter is active.
                .CMS_Journal_Filter.Checked = boolNotAllSelcted

            End With
        Catch ex As Exception
        End Try

    End Sub

    Public Sub Journal_Filter_SaveSelection()

        ' Save selection to SettingsBS.JournalFilter

        Dim boolNotAllSelcted As Boolean
        Try

            With MainWindow

                If .CMS_Journal_Filter_CallIntern.Checked = True Then
                    ' Mid used as a statement replaces single characters in place, so
                    ' JournalFilter must already be at least four characters long; positions are
                    ' 1-based here, unlike Substring above.
                    Mid(SettingsBS.JournalFilter, 1, 1) = "1"
                Else
                    Mid(SettingsBS.JournalFilter, 1, 1) = "0"
                    boolNotAllSelcted = True
                End If

                If .CMS_Journal_Filter_CallExtern.Checked = True Then
                    Mid(SettingsBS.JournalFilter, 2, 1) = "1"
                Else
                    Mid(SettingsBS.JournalFilter, 2, 1) = "0"
                    boolNotAllSelcted = True
                End If

                If .CMS_Journal_Filter_CallIn.Checked = True Then
                    Mid(SettingsBS.JournalFilter, 3, 1) = "1"
                Else
                    Mid(SettingsBS.JournalFilter, 3, 1) = "0"
                    boolNotAllSelcted = True
                End If

                If .CMS_Journal_Filter_CallOut.Checked = True Then
                    Mid(SettingsBS.JournalFilter, 4, 1) = "1"
                Else
                    Mid(SettingsBS.JournalFilter, 4, 1) = "0"
                    boolNotAllSelcted = True
                End If

                ' Same meaning as in Journal_Filter_SetSelection: checked means at least one
                ' category is off.
                .CMS_Journal_Filter.Checked = boolNotAllSelcted

            End With
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "JOURNAL Whole-Journal functions"


    Public Function JournalBuildNameBook(ByVal NameString As String) As AllPhoneBooks.strucPhonebook
        Dim tmpArray As Array
        Dim y As Integer
        Dim tmpPBData As AllPhoneBooks.strucPhonebookData
        JournalBuildNameBook = Nothing
        Try

            ' generate phonebook from string separated by //
            tmpArray = Split(NameString, "//")

            ' A string without "//" splits into one part (UBound 0), so the result is Nothing, and
            ' callers treat it as a single plain name.
            If UBound(tmpArray) = 0 Then
                Exit Function
            End If

            JournalBuildNameBook = New AllPhoneBooks.strucPhonebook

            For y = 0 To UBound(tmpArray)
                Try
                    ' The "COLLECTION" marker that JournalBuildNameString puts first is skipped.
                    ' Every other part is parsed by Books.UniqueStringFrom, and parts it cannot
                    ' parse (Nothing) are left out. For example, "COLLECTION//a//b" gives a
                    ' phonebook with two entries.
                    If tmpArray(y) <> "COLLECTION" Then
                        tmpPBData = New AllPhoneBooks.strucPhonebookData
                        tmpPBData = Books.UniqueStringFrom(tmpArray(y))
                        If tmpPBData IsNot Nothing Then
                            JournalBuildNameBook.Data.Add(tmpPBData)
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Function

    Public Function JournalGetFirstName(ByVal JournalTag As clsJournalTag, Optional ByVal NameCollectionAllowed As Boolean = False) As String
        Dim boolFound As Boolean

        Dim strFound As String = ""
        Dim tmpPBData As AllPhoneBooks.strucPhonebookData

        Try
            If JournalTag Is Nothing Then
                JournalGetFirstName = ""
                Exit Function
            End If

            ' Without any phonebook entries the name comes from PhoneData, and without PhoneData
            ' from the journal entry itself.
            If JournalTag.PhoneBook Is Nothing Then
                boolFound = True
            Else
                If JournalTag.PhoneBook.Data Is Nothing Then
                    boolFound = True
                ElseIf JournalTag.PhoneBook.Data.Count = 0 Then
                    boolFound = True
                End If
            End If
            If boolFound = True Then
                tmpPBData = JournalTag.PhoneData
                If tmpPBData Is Nothing Then
                    strFound = JournalTag.JournalData.Name
                Else
                    strFound = tmpPBData.Name
                End If
            Else
                tmpPBData = JournalTag.PhoneBook.Data(1)
                ' With a collection and NameCollectionAllowed, all names are returned "//"-joined
                ' without the marker. For example, "COLLECTION//a//b" becomes "a//b". Otherwise
                ' only the first entry's name is used.
                If NameCollectionAllowed Then
                    strFound = JournalBuildNameString(JournalTag)
                    strFound = strFound.Replace("COLLECTION//", "")
                Else
                    strFound = tmpPBData.Name
                End If
            End If
        Catch
            JournalGetFirstName = ""
            Exit Function
        End Try

        JournalGetFirstName = strFound

    End Function

    Public Function JournalBuildNameString(ByVal JournalTag As clsJournalTag) As String
        Dim PBData As AllPhoneBooks.strucPhonebookData
        Dim strTMP As String
        Dim LineData As New ArrayList
        JournalBuildNameString = ""

        ' search for the original name with COLLECTION//
        Try
            ' The journal entry's own name is the fallback when the tag has no phonebook entries.
            JournalBuildNameString = JournalTag.JournalData.Name
        Catch
        End Try

        Try

            If JournalTag.PhoneBook IsNot Nothing Then
                If JournalTag.PhoneBook.Data IsNot Nothing Then
                    ' Even a single entry gets the "COLLECTION" prefix. That gives at least two
                    ' "//" parts, so JournalBuildNameBook can tell the result apart from a plain
                    ' name and rebuild the book.
                    If JournalTag.PhoneBook.Data.Count >= 1 Then

                        LineData.Add("COLLECTION")

                        For Each PBData In JournalTag.PhoneBook.Data
                            Try
                                strTMP = Books.UniqueStringTo(PBData)
                                If strTMP.Length = 0 Then
                                    strTMP = PBData.Name
                                End If
                                LineData.Add(strTMP)
                            Catch
                            End Try
                        Next

                        ' For example, two entries with unique strings u1 and u2 give
                        ' "COLLECTION//u1//u2". An entry without a unique string contributes its
                        ' plain name.
                        JournalBuildNameString = Join(LineData.ToArray, "//")

                    End If
                End If
            End If
        Catch
        End Try

    End Function

    Public Function JournalBuildNameStringSemicolon(ByVal JournalTag As clsJournalTag) As String
        Dim PBData As AllPhoneBooks.strucPhonebookData
        Dim strTMP As String
        Dim LineData As New ArrayList
        JournalBuildNameStringSemicolon = ""

        ' Display form of the names: no marker, joined with "; ". Used for the name cell and for
        ' rebuilding Name in read_journal.
        If JournalTag Is Nothing Then Return ""

        ' search for the original name with COLLECTION//
        Try
            JournalBuildNameStringSemicolon = JournalTag.JournalData.Name
        Catch
        End Try

        Try

            ' Without phonebook entries, PhoneData's name wins over the journal name when
            ' PhoneData exists, even if that name is empty.
            If JournalTag.PhoneBook Is Nothing OrElse _
                JournalTag.PhoneBook.Data Is Nothing OrElse _
                JournalTag.PhoneBook.Data.Count < 1 Then

                If JournalTag.PhoneData IsNot Nothing Then
                    JournalBuildNameStringSemicolon = JournalTag.PhoneData.Name
                End If

            ElseIf JournalTag.PhoneBook.Data.Count >= 1 Then

                For Each PBData In JournalTag.PhoneBook.Data
                    Try
                        strTMP = Books.UniqueStringTo(PBData)
                        If strTMP.Length = 0 Then
                            strTMP = PBData.Name
                        End If
                        LineData.Add(strTMP)
                    Catch
                    End Try
                Next

                ' For example, entries with unique strings u1 and u2 give "u1; u2".
                JournalBuildNameStringSemicolon = Join(LineData.ToArray, "; ")

            End If
        Catch
        End Try

    End Function

#End Region

#Region "JOURNAL export journal functions"

    ' ********************************************** Exportfunktionen für Journal
    Public Sub export_journal_csv(ByVal strCompleteFileName As String)
        Dim LineData As ArrayList
        Dim tmpjournaltag As New modJournal.clsJournalTag
        Dim tmpjournaldata As modJournal.clsJournalData
        Dim tmpString As String
        Dim errcount As Integer
        Dim stmJournalCSV As System.IO.StreamWriter = Nothing
        Dim success As Integer
        Dim singleRow As DataGridViewRow
        Dim strLine As String
        Dim strExport As String = ""
        Dim tmpAttribute As String = ""
        Dim tmpPrevID As String
        Dim strFirstName As String = ""
        Dim tmpName As String = ""
        Dim strError As String = ""

        LineData = New ArrayList

        ' write header
        Try
            ' A Nothing file name makes Length throw, which is caught and also ends the export.
            If strCompleteFileName.Length = 0 Then
                Exit Sub
            End If
        Catch
            Exit Sub
        End Try

        Cursor.Current = Cursors.WaitCursor

        Try
            ' Header row: every caption comes from the resource table, is passed through
            ' StringNormalize and is quoted, and "Email" is a fixed caption. The data rows below
            ' follow the same ten-column order.
            tmpString = """" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1101)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1100)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1004)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 485)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 486)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1102)) & """,""Email"",""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 454)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 456)) & """,""" & _
                clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 452)) & """"
            LineData.Add(tmpString)

        Catch ex As Exception
            log_add("FILE", "Could not create the CSV header: " & ex.Message)
        End Try

        ' write data
        Try
            ' fill CSV Data
            For Each singleRow In MainWindow.JournalGridView.Rows
                Try

                    tmpjournaltag = DirectCast(singleRow.Tag, clsJournalTag)
                    tmpjournaldata = tmpjournaltag.JournalData

                    tmpAttribute = ""
                    If tmpjournaltag.PhoneData IsNot Nothing Then
                        tmpAttribute = Books.GetAttributeText(tmpjournaltag.PhoneData.Attribute)
                    End If

                    ' Rows whose entry has no device are left out of the export.
                    If tmpjournaldata.Device.Length > 0 Then
                        strFirstName = JournalGetFirstName(tmpjournaltag, True)
                        ' The name column uses JournalGetFirstName with collections allowed, so
                        ' several names appear "//"-joined. The last column is tmpName, which this
                        ' method never changes from "".
                        strLine = """" & _
                            JournalGetDescription_TypRough(tmpjournaldata.TypRough) & """,""" & _
                            JournalGetDescription_Direction(tmpjournaldata.Direction) & """,""" & _
                            tmpjournaldata.Status & """,""" & _
                            strFirstName & """,""" & _
                            tmpjournaldata.Number & """,""" & _
                            tmpAttribute & """,""" & _
                            tmpjournaldata.Email & """,""" & _
                            tmpjournaldata.JournalDate & """,""" & _
                            tmpjournaldata.Duration & """,""" & _
                            tmpName & """"
                        LineData.Add(strLine)
                        success += 1
                    End If
                Catch
                    errcount += 1
                End Try
            Next singleRow

            ' Lines are joined with vbNewLine and written in one go. A row that throws is only
            ' counted in errcount and is left out.
            strExport = Join(LineData.ToArray, vbNewLine)

        Catch ex As Exception
            Try
                log_add("FILE", "Could not export Journal data to CSV-file: " & ex.Message)
            Catch
            End Try
        End Try

        ' write File
        Try
            ' False overwrites an existing file instead of appending.
            stmJournalCSV = New System.IO.StreamWriter(strCompleteFileName, False)
            stmJournalCSV.Write(strExport)
            stmJournalCSV.Close()
        Catch ex As Exception
            Try
                log_add("FILE", "Could not export Journal to " & strCompleteFileName & ": " & ex.Message)
            Catch
            End Try
            strError = ex.Message
        End Try

        Try
            If stmJournalCSV IsNot Nothing Then
                stmJournalCSV.Close()
            End If
        Catch
        End Try

        Cursor.Current = Cursors.Default

        Try
            If strError.Length = 0 Then
                ' With no write error the file is opened with notepad; otherwise the error message
                ' is shown.
                Shell("notepad " & strCompleteFileName, AppWinStyle.NormalFocus, False)
            Else
                MsgBox(strError)
            End If
        Catch
        End Try
    End Sub

    Public Sub export_journal_excel(ByVal strCompleteFileName As String)
        Dim LineData As New ArrayList
        Dim tmpjournaltag As New modJournal.clsJournalTag
        Dim tmpjournaldata As modJournal.clsJournalData
        Dim boolCreateSheet As Boolean = True
        Dim strError As String = ""
        Dim strLotusConnection As String
        Dim dbConn As System.Data.OleDb.OleDbConnection
        Dim strExportName As String = ""
        Dim strLotusCmd As String
        Dim errcount As Integer = 0
        Dim singleRow As DataGridViewRow
        Dim tmpAttribute As String = ""
        Dim tmpPrevID As String = ""
        Dim strFirstName As String = ""
        Dim strLastError As String = ""
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim MyException As System.Data.OleDb.OleDbException
        Dim Myexception2 As Exception
        Dim success As Integer = 0
        ' write file
        Try
            If strCompleteFileName.Length = 0 Then
                Exit Sub
            End If
        Catch
            Exit Sub
        End Try

        Cursor.Current = Cursors.WaitCursor

        Try

            ' clear data in table
            strExportName = SettingsBS.devicevar & "_" & SettingsBS.servernamevar
            ' The sheet name is built from the device and the server name, normalized, so each
            ' device and server combination writes to its own sheet in the same workbook.
            strExportName = clsGeneral.StringNormalize(strExportName)

            ' Create a new folder or load the folder
            strLotusConnection = ExcelGetConnectionString(strCompleteFileName)

            ' The workbook is opened through OLE DB with the connection string from
            ' ExcelGetConnectionString, and the export sheet is created with a table command.
            dbConn = New System.Data.OleDb.OleDbConnection(strLotusConnection)
            dbConn.Open()

            cmd = New System.Data.OleDb.OleDbCommand
            cmd.Connection = dbConn

            ' Column names are the normalized resource captions with a leading "_", in the same
            ' order as the CSV export, each declared as varchar(100).
            cmd.CommandText = "Create Table [" & strExportName & "]" _
                & "(" & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1101)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1100)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1004)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 485)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 486)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1102)) & " varchar(100), " & _
                "_Email varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 454)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 456)) & " varchar(100), " & _
                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 452)) & " varchar(100))"

            Try
                cmd.ExecuteNonQuery()
            Catch MyException
                ' For this one error code, strError stays "" and the rows are still inserted into
                ' the existing sheet; any other failure sets strError and stops the data export.
                If MyException.ErrorCode = -2147217900 Then
                    ' table exists already -> OK
                    boolCreateSheet = True
                Else
                    boolCreateSheet = False
                    strError = MyException.Message
                End If
                log_add("FILE", "Could not create Sheet in Excel: OleDbeEx-Exception=" & MyException.Message)
            Catch Myexception2
                Try
                    log_add("FILE", "Could not create Sheet in Excel: " & Myexception2.Message)
                Catch
                End Try
                strError = Myexception2.Message
                boolCreateSheet = False
            End Try

            ' Rows are written only when creating the sheet raised no error, or raised only the
            ' error handled above.
            If strError.Length = 0 Then

                ' write data
                Try
                    For Each singleRow In MainWindow.JournalGridView.Rows
                        Try

                            tmpjournaltag = DirectCast(singleRow.Tag, clsJournalTag)
                            tmpjournaldata = tmpjournaltag.JournalData

                            ' get all informations
                            tmpAttribute = ""
                            If tmpjournaltag.PhoneData IsNot Nothing Then
                                tmpAttribute = Books.GetAttributeText(tmpjournaltag.PhoneData.Attribute)
                            End If

                            tmpPrevID = ""

                            If tmpjournaldata.Device.Length > 0 Then

                                strFirstName = JournalGetFirstName(tmpjournaltag, True)

                                ' The "$" after the name addresses the worksheet itself through
                                ' the OLE DB workbook driver. The column list must stay in the
                                ' same order as the Create Table command above.
                                cmd.CommandText = "Insert into [" & strExportName & "$] (" & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1101)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1100)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1004)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 485)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 486)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 1102)) & ", " & _
                                "_" & "Email, " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 454)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 456)) & ", " & _
                                "_" & clsGeneral.StringNormalize(arrRes(SettingsBS.resvar, 452)) & ") values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                                ' OLE DB parameters are matched by position, not by the "?" name,
                                ' so this array must stay in the column order of the Insert. The
                                ' last value, tmpPrevID, is always "" here.
                                Dim paramValues() As String = { _
                                    JournalGetDescription_TypRough(tmpjournaldata.TypRough), _
                                    JournalGetDescription_Direction(tmpjournaldata.Direction), _
                                    tmpjournaldata.Status, _
                                    strFirstName, _
                                    tmpjournaldata.Number, _
                                    tmpAttribute, _
                                    tmpjournaldata.Email, _
                                    tmpjournaldata.JournalDate, _
                                    tmpjournaldata.Duration, _
                                    tmpPrevID}

                                ' The command object is reused for every row, so parameters from
                                ' the previous row are removed first.
                                cmd.Parameters.Clear()
                                For Each paramValue As String In paramValues
                                    cmd.Parameters.AddWithValue("?", If(paramValue, ""))
                                Next

                                cmd.ExecuteNonQuery()
                                success += 1

                            End If


                        Catch ex As Exception
                            errcount += 1
                            ' Every failure is counted, but only the first nine are logged; the
                            ' message shown at the end names the count and the last error.
                            If errcount < 10 Then
                                log_add("FILE", "Could not write date to Excel: " & ex.Message)
                            End If
                            strLastError = ex.Message
                        End Try
                    Next singleRow

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Else
                MsgBox(strError)
            End If

            dbConn.Close()

            Cursor.Current = Cursors.Default

            ' The workbook is opened with its associated program only when no row failed.
            If errcount > 0 Then
                MsgBox(errcount & " Records failed: " & strLastError)
            Else
                clsGeneral.ShellExecute(strCompleteFileName, False)
            End If

        Catch ex As Exception
            Try
                Cursor.Current = Cursors.Default
                log_add("FILE", "Could not export Journal data to write: " & ex.Message)
            Catch
            End Try
        End Try
    End Sub

#End Region

#Region "JOURNAL Read-Write functions"
    Public Sub write_journal(Optional ByVal filename As String = "")
        Dim singleJournalEntry As modJournal.clsJournalData
        Dim tmpjournaltag As New modJournal.clsJournalTag
        Dim arrTMP As ArrayList
        Dim row As DataGridViewRow
        Dim strData As String = ""
        Dim stmJournal As System.IO.StreamWriter = Nothing
        Dim strName As String

        arrTMP = New ArrayList

        ' pack data
        Try

            ' Builds one line per row with JournalBuildString. Rows without a usable tag are
            ' skipped by the per-row Try.
            For Each row In MainWindow.JournalGridView.Rows
                Try

                    tmpjournaltag = DirectCast(row.Tag, clsJournalTag)
                    ' The Name of the in-memory entry is replaced by its "COLLECTION//" form
                    ' before packing, so after saving, JournalData.Name holds that form rather
                    ' than the display text.
                    singleJournalEntry = tmpjournaltag.JournalData

                    ' write name with COLLECTION

                    singleJournalEntry.Name = JournalBuildNameString(tmpjournaltag)

                    If singleJournalEntry IsNot Nothing Then
                        arrTMP.Add(JournalBuildString(singleJournalEntry))
                    End If
                Catch
                End Try
            Next row

            strData = Join(arrTMP.ToArray, vbNewLine)

        Catch ex As Exception
            Try
                log_add("FILE", "Could not create Journal data to write: " & ex.Message)
            Catch
            End Try
        End Try

        ' Write data to File
        Try
            ' An empty file name writes to JOURNAL.TXT in appPathData, the file read_journal
            ' loads.
            If filename.Length = 0 Then
                strName = appPathData & "JOURNAL.TXT"
            Else
                strName = filename
            End If
        Catch
            strName = appPathData & "JOURNAL.TXT"
        End Try

        Try

            ' False overwrites the file. Lines are written unencrypted, which read_journal accepts
            ' because it decrypts only lines marked "ENCRYPT".
            stmJournal = New System.IO.StreamWriter(strName, False)

            stmJournal.Write(strData)

            stmJournal.Close()

        Catch ex As Exception
            Try
                log_add("FILE", "Could not save Journal " & strName & " to disk." & ex.Message)
            Catch
            End Try
        End Try

        Try
            If stmJournal IsNot Nothing Then
                stmJournal.Close()
            End If
        Catch
        End Try

    End Sub

    Public Function JournalBuildString(ByVal JournalItem As clsJournalData) As String
        ' Field order must match the parsing in read_journal. TypFine and StatusID are
        ' concatenated as their numeric values, which read_journal reads back with Val. Fields are
        ' not quoted, so a comma inside a value shifts the fields when the line is read back.
        Return JournalItem.Device & "," & _
        JournalItem.TypFine & "," & _
        JournalItem.Number & "," & _
        JournalItem.Name & "," & _
        Trim(JournalItem.JournalDate) & "," & _
        JournalItem.Status & "," & _
        JournalItem.StatusID & "," & _
        JournalItem.Duration & "," & _
        JournalItem.DateOrder & "," & _
        JournalItem.ID & "," & _
        JournalItem.Prev_ID

    End Function
#End Region

#Region "JOURNAL Filter functions"
    Public Sub Journal_FilterApply(Optional ByVal singlerow As DataGridViewRow = Nothing)

        Dim boolFoundInternal As Boolean
        Dim boolVisible As Boolean = True
        Dim boolTyp As Boolean
        Dim boolInOut As Boolean
        Dim tmpFilterData As Object
        Dim tmpjournaltag As New clsJournalTag
        Dim tmpPhoneData As AllPhoneBooks.strucPhonebookData
        Dim CellTMP As DataGridViewRow
        Dim boolVisibleSingle As Boolean
        Dim colTMP As Microsoft.VisualBasic.Collection = Nothing
        Try
            ' Filters either the whole grid or just one new row; the single row is wrapped in a
            ' Collection so that the same For Each works for both.
            If singlerow Is Nothing Then
                tmpFilterData = MainWindow.JournalGridView.Rows
            Else
                colTMP = New Microsoft.VisualBasic.Collection
                colTMP.Add(singlerow)
                tmpFilterData = colTMP
            End If

            Try

                ' One Try surrounds the whole loop, so a row without a clsJournalTag stops
                ' filtering of all rows after it.
                For Each CellTMP In tmpFilterData

                    ' internal / external
                    tmpjournaltag = DirectCast(CellTMP.Tag, clsJournalTag)
                    boolVisibleSingle = False

                    Do ' fake-Loop

                        ' Phone data for the internal/external test: PhoneData first, otherwise
                        ' the first entry of the name collection.
                        tmpPhoneData = tmpjournaltag.PhoneData
                        If tmpPhoneData Is Nothing Then
                            If tmpjournaltag.PhoneBook IsNot Nothing Then
                                If tmpjournaltag.PhoneBook.Data IsNot Nothing Then
                                    If tmpjournaltag.PhoneBook.Data.Count > 0 Then
                                        tmpPhoneData = tmpjournaltag.PhoneBook.Data(1)
                                    End If
                                End If
                            End If
                        End If

                        ' Without phonebook data the number length decides. With
                        ' intMaxDigitInternalNumber 4, "1234" leaves boolFoundInternal False (the
                        ' internal case below), while "" or "0301234567" set it True (the external
                        ' case).
                        If tmpPhoneData Is Nothing Then
                            If tmpjournaltag.JournalData.Number.Length = 0 Or tmpjournaltag.JournalData.Number.Length > SettingsBS.intMaxDigitInternalNumber Then
                                boolFoundInternal = True
                            Else
                                boolFoundInternal = False
                            End If
                        Else

                            ' With phonebook data the attribute decides: InternalNumber and
                            ' ACDnumber give False (internal case); any other attribute gives True
                            ' (external case).
                            Select Case tmpPhoneData.Attribute

                                Case AllPhoneBooks.enumAttribute.InternalNumber, AllPhoneBooks.enumAttribute.ACDnumber
                                    boolFoundInternal = False

                                Case Else
                                    boolFoundInternal = True

                            End Select
                        End If

                        ' Only phone calls are filtered; SMS and every other rough type are always
                        ' visible.
                        Select Case tmpjournaltag.JournalData.TypRough

                            Case enumJournalTypRough.PhoneCall
                                boolTyp = False
                                Select Case tmpjournaltag.JournalData.TypFine

                                    Case enumJournalTypFine.CallOut
                                        If MainWindow.CMS_Journal_Filter_CallOut.Checked = True Then boolTyp = True

                                    Case enumJournalTypFine.CallIn, enumJournalTypFine.CallMissed
                                        If MainWindow.CMS_Journal_Filter_CallIn.Checked = True Then boolTyp = True

                                    Case Else
                                        boolTyp = True

                                End Select


                                ' now check if Intern / Extern

                                boolInOut = False

                                ' boolFoundInternal False is checked against the internal filter
                                ' item and True against the external one, as the Case remarks say.
                                Select Case boolFoundInternal

                                    Case False ' internal
                                        If MainWindow.CMS_Journal_Filter_CallIntern.Checked = True Then
                                            boolInOut = True
                                        End If

                                    Case True ' external
                                        If MainWindow.CMS_Journal_Filter_CallExtern.Checked = True Then
                                            boolInOut = True
                                        End If

                                End Select


                                ' A call is shown only when both its direction filter and its
                                ' internal/external filter are checked. For example, an outgoing
                                ' internal call with the internal filter off is hidden.
                                If boolTyp = True And boolInOut = True Then boolVisibleSingle = True

                            Case enumJournalTypRough.SMS
                                boolVisibleSingle = True
                            Case Else
                                boolVisibleSingle = True
                        End Select


                        Exit Do
                    Loop

                    CellTMP.Visible = boolVisibleSingle

                Next CellTMP

            Catch
            End Try

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Remove special types from journal"
    ' ************************* Remove Types
    Sub JournalClearSpecificType(ByVal RoughType As enumJournalTypRough, Optional ByVal FineType As enumJournalTypFine = enumJournalTypFine.NotSpecified)
        ' remove all journal-entries with a specific rough&fine type from the journal after updating from getting the journal
        ' --> basically to remove old, stuck fine types...
        ' example contents following KILL-message

        Dim intCountLine As Integer
        Dim tmpjournaldata As New clsJournalData
        Dim tmpjournaltag As New clsJournalTag

        Try
            ' Nothing is removed when the protocol is SIP.
            Select Case protocolvar
                Case enumProtocol.SIP
                    Exit Sub
            End Select

            ' Runs from the last row to the first, so RemoveAt does not shift rows that have not
            ' been checked yet.
            For intCountLine = MainWindow.JournalGridView.Rows.Count - 1 To 0 Step -1
                Try
                    Dim x As DataGridViewRow = MainWindow.JournalGridView.Rows(intCountLine)

                    tmpjournaltag = New clsJournalTag
                    tmpjournaltag = DirectCast(x.Tag, clsJournalTag)
                    tmpjournaldata = tmpjournaltag.JournalData

                    Select Case tmpjournaldata.TypRough

                        Case RoughType
                            ' NotSpecified acts as a wildcard. For example, RoughType Voice with
                            ' no FineType removes every voice row, and with VoiceNew only the new
                            ' voice rows.
                            If tmpjournaldata.TypFine = FineType Or FineType = enumJournalTypFine.NotSpecified Then
                                MainWindow.JournalGridView.Rows.RemoveAt(intCountLine)
                            End If

                    End Select
                Catch
                End Try
            Next intCountLine
        Catch
        End Try
    End Sub
#End Region

#Region "Delete entries from gridline & journal"
    Public Sub Journal_DeleteSelectedItemsInGrid(Optional ByVal boolDeleteAll As Boolean = False)
        Dim tmpArrDeleteRow As New ArrayList
        Dim deleterow As Integer
        Dim boolUpdateFaxEntry As Boolean
        Dim tmpjournaldata As clsJournalData
        Dim tmpjournaltag As clsJournalTag
        Dim tsapiTMP As clsTSAPI
        Dim tmpRow As DataGridViewRow
        Dim tmpPrevID As String

        Dim tmpSingleTextDeleteString As String = ""
        Dim tmpSingleVoiceDeleteString As String = ""
        Dim tmpArrDelete_Text() As String
        Dim tmpArrTMP() As String
        Dim strMessageID As String
        Dim grid As DataGridView

        Dim MyHttpWebRequest As System.Net.HttpWebRequest
        Dim MyHttpWebResponse As System.Net.HttpWebResponse

        ' if ordered to delete everything, then select all rows
        grid = MainWindow.JournalGridView
        ' Runs from the last row down and queues the indices of rows to remove. Rows without a tag
        ' or journal data are removed at once.
        For deleterow = grid.RowCount - 1 To 0 Step -1

            Try
                tmpRow = grid.Rows(deleterow)

                If tmpRow.Selected = True Or boolDeleteAll = True Then
                    tmpjournaltag = Nothing
                    tmpjournaldata = Nothing
                    Try
                        tmpjournaltag = DirectCast(tmpRow.Tag, clsJournalTag)
                        tmpjournaldata = tmpjournaltag.JournalData
                    Catch
                    End Try

                    If tmpjournaltag Is Nothing Or tmpjournaldata Is Nothing Then
                        grid.Rows.RemoveAt(deleterow)
                    Else
                        Try
                            tmpPrevID = tmpjournaldata.Prev_ID
                        Catch ex As Exception
                            tmpPrevID = ""
                        End Try

                        Try
                            Select Case tmpjournaldata.TypRough

                                ' Calls with a Prev_ID are collected into a "$$"-terminated list
                                ' for the server delete request below; the row is queued for
                                ' removal either way.
                                Case enumJournalTypRough.PhoneCall
                                    If tmpPrevID <> "" Then
                                        tmpSingleTextDeleteString = tmpSingleTextDeleteString & tmpPrevID & "$$"
                                    End If
                                    tmpArrDeleteRow.Add(deleterow)

                                Case enumJournalTypRough.SMS
                                    tmpArrDeleteRow.Add(deleterow)

                                ' Faxes are deleted through Fax_Delete and are not removed from
                                ' the grid here. The fax list is fetched again at the end, after
                                ' the server requests have been sent.
                                Case enumJournalTypRough.Fax
                                    Fax_Delete(tmpjournaldata.ID)
                                    boolUpdateFaxEntry = True   ' get fax new, because the status has changed. BUT: this must be done only AFTER updating the server

                                ' Sent texts are only removed locally. Other voice and text
                                ' entries add their Prev_ID to the mailbox delete list, and their
                                ' rows are removed from the grid only when strPBX is "MDE".
                                Case enumJournalTypRough.Voice, enumJournalTypRough.Text
                                    If tmpjournaldata.TypFine = enumJournalTypFine.TextSent Then ' delete ALL
                                        tmpArrDeleteRow.Add(deleterow)
                                    Else
                                        tmpSingleVoiceDeleteString = tmpSingleVoiceDeleteString & "," & tmpPrevID
                                        If SettingsBS.strPBX = "MDE" Then ' delete ALL
                                            tmpArrDeleteRow.Add(deleterow)
                                        End If
                                    End If

                                ' Callback entries add "Prev_ID§number" to the same list, the
                                ' number being read from cell 7 (POS_NUMBER). Their rows are not
                                ' queued for removal.
                                Case enumJournalTypRough.CallBack
                                    strMessageID = grid.Rows(deleterow).Cells.Item(7).Value.ToString
                                    tmpSingleVoiceDeleteString = tmpSingleVoiceDeleteString & "," & tmpPrevID & "§" & strMessageID
                            End Select
                        Catch
                        End Try

                    End If
                End If
            Catch
            End Try
        Next deleterow

        ' Actually delete things.
        ' Deleting of entries in the grid
        Try
            Dim intcount As Integer
            ' The indices were queued highest first, so removing them in that order leaves every
            ' lower queued index pointing at the same row.
            For Each intcount In tmpArrDeleteRow
                MainWindow.JournalGridView.Rows.RemoveAt(intcount)
            Next intcount
        Catch
        End Try

        ' Deleting emails/files in TSAPI/SUM
        Try
            ' The list starts with a comma (",a,b"), so the first character is dropped before
            ' splitting. Each item may carry a second part after "§".
            If Len(tmpSingleVoiceDeleteString) > 0 Then
                ' for the Text-Messages
                tmpSingleVoiceDeleteString = Mid(tmpSingleVoiceDeleteString, 2)

                ' make array to delete
                tmpArrDelete_Text = Split(tmpSingleVoiceDeleteString, ",")
                Dim arrdeletecount As Integer
                For arrdeletecount = 0 To UBound(tmpArrDelete_Text)
                    ' For "MDE" a fresh login is made for every item, because MyCookie is declared
                    ' inside the loop and starts as Nothing each time; other PBX types delete
                    ' through the first TSAPI object.
                    tmpArrTMP = Split(tmpArrDelete_Text(arrdeletecount), "§")

                    Select Case UCase(SettingsBS.strPBX)
                        Case "MDE"
                            ' tmpArrTMP(0) = ID from SUM
                            ' tmpArrTMP(1) = Filename of the WAVE-Date

                            MyHttpWebRequest = Nothing
                            MyHttpWebResponse = Nothing
                            Dim MySUMCookie As System.Net.Cookie = Nothing
                            Dim MyCookie As System.Net.Cookie = Nothing

                            ' get voice file from mailbox
                            Dim strMessageIDsum() As String
                            Dim strURLall As String
                            ' split ID and FileName
                            strMessageIDsum = Split(tmpArrTMP(0), "/")

                            ' delete the journal entry in the phone
                            ' ______________________________
                            If MyCookie Is Nothing Then
                                Try
                                    ' The login request uses the device and the URL-encoded
                                    ' mailbox password. The TKTAuth cookie it returns authorizes
                                    ' the delete request that follows.
                                    strURLall = "http://" & SettingsBS.SUMServernamevar & "/cgi/com/authModule?Method=Login&user=" & gDevice.Device & "&passwd=" & clsGeneral.URLEncode(SettingsBS.strMailboxPassword, False)

                                    MyHttpWebRequest = CType(System.Net.WebRequest.Create(strURLall), System.Net.HttpWebRequest)
                                    MyHttpWebRequest.Timeout = 5000
                                    MyHttpWebRequest.CookieContainer = New System.Net.CookieContainer

                                    MyHttpWebResponse = CType(MyHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)

                                    MyCookie = Nothing

                                    ' Only the TKTAuth cookie is kept. Without it the delete
                                    ' request for this item is skipped.
                                    For Each MySUMCookie In MyHttpWebResponse.Cookies
                                        If MySUMCookie.Name = "TKTAuth" Then
                                            MyCookie = MySUMCookie
                                            Exit For
                                        End If
                                    Next MySUMCookie

                                Catch
                                End Try
                                Try
                                    MyHttpWebResponse.Close()
                                Catch
                                End Try
                            End If

                            ' The message to delete is the part after "/" in the item's first
                            ' field. An item without a "/" makes the index throw, which is caught
                            ' and skips that item.
                            If MyCookie IsNot Nothing Then
                                ' find Cookie
                                Try
                                    ' delete email on the server
                                    strURLall = "http://" & SettingsBS.SUMServernamevar & "/cgi/usr/voiceMailUsr?Method=DelMsg&user=" & gDevice.Device & "&vmMsgList=" & strMessageIDsum(1) & ";"
                                    MyHttpWebRequest = Nothing
                                    MyHttpWebRequest = CType(System.Net.WebRequest.Create(strURLall), System.Net.HttpWebRequest)

                                    MyHttpWebRequest.Timeout = 10000
                                    MyHttpWebRequest.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
                                    MyHttpWebRequest.CookieContainer = New System.Net.CookieContainer
                                    MyHttpWebRequest.CookieContainer.Add(MyCookie)

                                    MyHttpWebResponse = CType(MyHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                                Catch
                                End Try
                                Try
                                    MyHttpWebResponse.Close()
                                Catch
                                End Try

                                System.Windows.Forms.Application.DoEvents()
                            End If


                        Case Else
                            ' Items with a "§" part pass both parts; items without it pass an
                            ' empty second argument.
                            tsapiTMP = DirectCast(TSAPIs(1), clsTSAPI)

                            If UBound(tmpArrTMP) = 1 Then
                                tsapiTMP.UM_Messagedelete(tmpArrTMP(0), tmpArrTMP(1))
                            Else
                                tsapiTMP.UM_Messagedelete(tmpArrTMP(0), "")
                            End If

                    End Select
                Next arrdeletecount
            End If
        Catch
        End Try
        Try
            ' The trailing "$$" separator is removed, so Prev_IDs 17 and 23 give "17$$23".
            If Right(tmpSingleTextDeleteString, 2) = "$$" Then
                tmpSingleTextDeleteString = Left(tmpSingleTextDeleteString, tmpSingleTextDeleteString.Length - 2)
            End If
        Catch
        End Try

        Try
            ' The server receives one comma-separated JOURNALDELETE line with the response key,
            ' device, server name and the joined IDs, ended by a carriage return.
            If tmpSingleTextDeleteString <> "" Then
                oTCPConnection.SocketClient.Send("JOURNALDELETE," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & tmpSingleTextDeleteString & Chr(13))
            End If
        Catch
        End Try


        Try
            ' The fax list is fetched again only after the server requests above, so it reflects
            ' the deletions.
            If boolUpdateFaxEntry Then
                ' update Fax-Entry
                Fax_Start(True)
            End If
        Catch
        End Try

        grid = Nothing

        ' The journal file is rewritten from the grid after every delete, so removed rows do not
        ' return on the next read_journal.
        write_journal()

    End Sub


#End Region

End Module
