' Searches the loaded phone books and removes or replaces their entries. _Search and _SearchDevice
' walk colPhonebooks from index 1 and read each entry from the Tag of the rows in a book's
' DataGrid. They collect matches into the caller's ResultPhonebook.Data and end with FillDataGrid
' so the result grid shows them; both clear the passed result book first and return -1 for
' unusable input. ReplaceData and RemoveData find rows by entry ID in every book and write changed
' books through Books.WriteBook, while RemoveBook disposes a book's controls and drops it from the
' collection.
Partial Public Class AllPhoneBooks

    ''' <summary>
    ''' Search for Number/Name, fill into Searchresult
    ''' </summary>
    Public Function _Search(ByVal SearchFor As String, ByVal InString As Boolean, ByVal MatchCase As Boolean, ByVal Analysis As enumAnalysis, _
                            ByRef ResultPhonebook As strucPhonebook, Optional ByVal SearchOnlyInThisBookGUID As String = "", Optional ByVal BestMatch As Boolean = False) As Integer
        Dim CurrentBook As New strucPhonebook
        Dim bookIndex As Integer
        Dim index As Integer
        Dim DigitString As String = ""
        Dim DigitStringInput As String = ""
        Dim DigitStringSearch As String = ""
        Dim Searchfornameandnumber As Boolean = False
        Dim PhonebookEntry As strucPhonebookData = Nothing
        Dim searchcount As Integer = 0
        Dim digit As Integer = 1
        Dim searchtime As Double
        Dim TempPhonebookData As strucPhonebookData
        Dim PhoneData As strucPhonebookData
        Dim Word As String
        Dim Firstlines As Integer
        Dim NameNumber As strucPhonebookData
        Dim maxhighestnumber As Integer
        Dim highestnumber As Integer

        ' The start time is read first so the trace at the end covers the whole search, including
        ' the reset and any BestMatch retries.
        searchtime = DateAndTime.Timer

        ' The result book is reset before the input is checked, so even a call that returns -1
        ' leaves the caller with an empty result and BestMatch cleared; a passed-in grid is reused
        ' and only its rows are dropped.
        If ResultPhonebook Is Nothing Then ResultPhonebook = New strucPhonebook
        ResultPhonebook.BestMatch = False
        ResultPhonebook.BestMatchDigits = ""
        If ResultPhonebook.DataGrid Is Nothing Then
            ResultPhonebook.DataGrid = DataGrid_Create()
        Else
            ResultPhonebook.DataGrid.Rows.Clear()
        End If
        ResultPhonebook.Data.Clear()

        ' Returns -1 for Nothing, blank input, or when colPhonebooks holds one book or none; these
        ' early exits skip FillDataGrid and the searchinprogress reset at the end.
        Try
            If SearchFor Is Nothing Then
                _Search = -1
                Exit Function
            End If
            If SearchFor.Trim.Length = 0 Then
                _Search = -1
                Exit Function
            End If
            If Books.colPhonebooks.Count <= 1 Then
                _Search = -1
                Exit Function
            End If
        Catch
            _Search = -1
            Exit Function
        End Try

        'strip number and name and analyze
        NameNumber = Books.UniqueStringFrom(SearchFor)
        If NameNumber.Number.Length > 0 And NameNumber.Name.Length > 0 Then
            SearchFor = NameNumber.Name
            Searchfornameandnumber = True
        Else
            Select Case clsGeneral.getAddresstype(SearchFor)
                Case clsGeneral.enumAddressType.Name
                    Analysis = enumAnalysis.Name
                Case clsGeneral.enumAddressType.Number
                    If Analysis = enumAnalysis.NameNumber Then
                        Analysis = enumAnalysis.NumberWithAnalysis
                    End If
            End Select
        End If

        ' In the exact pair lookup an entry is taken only if both Name and Number equal the parsed
        ' parts, case-sensitively; Web books are skipped as well as result books, and no prefix
        ' matching, BestMatch filtering or case folding applies.
        If Searchfornameandnumber Then
            'at first look if a buddy already exists
            For bookIndex = 1 To Books.colPhonebooks.Count
                CurrentBook = colPhonebooks.Item(bookIndex)
                If CurrentBook.Active _
                AndAlso CurrentBook.DataSource <> enumDataSource.ResultPhonebook _
                AndAlso CurrentBook.DataSource <> enumDataSource.Web Then

                    Try
                        For Each TempListViewItem As DataGridViewRow In CurrentBook.DataGrid.Rows
                            TempPhonebookData = Nothing
                            TempPhonebookData = TempListViewItem.Tag
                            If NameNumber.Name = TempPhonebookData.Name _
                            AndAlso NameNumber.Number = TempPhonebookData.Number Then
                                ResultPhonebook.Data.Add(TempPhonebookData)
                            End If
                        Next
                        ' The 100-hit limit is checked only after a whole book has been scanned,
                        ' so the result can exceed 100 entries by up to one book's matches.
                        If ResultPhonebook.Data.Count > 100 Then Exit For
                    Catch ex As Exception
                    End Try
                End If
                If ResultPhonebook.Data.Count > 100 Then Exit For
            Next
        Else 'end lookup for existing buddy
            ' Uppercasing the search once here pairs with uppercasing each name below, giving a
            ' case-insensitive compare even though InStr itself uses binary comparison.
            If Not MatchCase Then
                SearchFor = SearchFor.ToUpper
            End If

            'prepare number
            DigitStringInput = prepare_number(SearchFor, Nothing)
            ' set digitstring = inputstring
            DigitString = DigitStringInput

            ' Each pass scans all books with the current DigitStringInput; without BestMatch, or
            ' for analyses other than Number and NumberWithAnalysis, the loop ends after one pass.
            Do While True
                searchcount += 1

                'for all phonebooks
                For bookIndex = 1 To Books.colPhonebooks.Count

                    CurrentBook = colPhonebooks.Item(bookIndex)

                    'only look into not hidden phonebooks
                    If CurrentBook.Active _
                    AndAlso CurrentBook.DataSource <> enumDataSource.ResultPhonebook Then
                        'maybe search only in one book, used by intern numberlookup of editing phonebooks
                        If SearchOnlyInThisBookGUID.Length = 0 Or SearchOnlyInThisBookGUID = CurrentBook.GUID Then

                            ' An exception while reading a book's rows, such as a Tag that cannot
                            ' be taken as an entry, ends the scan of that book only; hits already
                            ' gathered are kept.
                            Try
                                For Each TempListViewItem As DataGridViewRow In CurrentBook.DataGrid.Rows
                                    Word = ""
                                    TempPhonebookData = TempListViewItem.Tag

                                    'did user search for name
                                    Try
                                        ' Errors inside the name or number tests of one row are
                                        ' swallowed, so the scan goes on with the next row.
                                        Select Case Analysis
                                            Case enumAnalysis.Name, enumAnalysis.NameNumber

                                                Try
                                                    Word = ""
                                                    ' Column 1 of the row supplies the name text; a
                                                    ' missing cell leaves Word empty, and an empty Word
                                                    ' never matches because the trimmed search text is
                                                    ' never empty.
                                                    Word = TempListViewItem.Cells.Item(1).Value.ToString
                                                Catch
                                                End Try
                                                If Not MatchCase Then Word = Word.ToUpper

                                                ' find search string in word
                                                If InString Then
                                                    If InStr(Word, SearchFor, CompareMethod.Binary) > 0 Then
                                                        PhoneData = New strucPhonebookData
                                                        PhoneData = TempListViewItem.Tag
                                                        ResultPhonebook.Data.Add(PhoneData)
                                                    End If

                                                Else
                                                    'search from beginning of the names

                                                    Firstlines = SearchFor.Length
                                                    ' For a prefix match, Word is cut to the search
                                                    ' length. For example, "MEI" against "MEIER"
                                                    ' compares "MEI" and matches, while a shorter name
                                                    ' "ME" stays "ME" and fails.
                                                    If Word.Length < Firstlines Then Firstlines = Word.Length
                                                    Word = Word.Substring(0, Firstlines)
                                                    If Word = SearchFor Then
                                                        PhoneData = New strucPhonebookData
                                                        PhoneData = TempListViewItem.Tag
                                                        ResultPhonebook.Data.Add(PhoneData)
                                                    End If
                                                End If

                                        End Select

                                        'did user search for number
                                        Select Case Analysis
                                            ' NameNumber reaches both Select blocks, so one row is
                                            ' tested both as a name and as a number in the same
                                            ' pass.
                                            Case enumAnalysis.Number, enumAnalysis.NumberWithAnalysis, enumAnalysis.NameNumber
                                                PhonebookEntry = TempListViewItem.Tag
                                                Word = PhonebookEntry.Number

                                                ' Entries marked Intern are compared against the raw
                                                ' search text, not the normalized digits, so an
                                                ' internal number must match as typed, uppercased
                                                ' when MatchCase is off.
                                                If TempPhonebookData.Attribute = enumAttribute.Intern Then
                                                    DigitStringSearch = SearchFor
                                                Else
                                                    DigitStringSearch = DigitStringInput
                                                    ' How the entry's number is normalized depends on
                                                    ' Analysis. NumberWithAnalysis builds it from the
                                                    ' whole entry through prepare_number, and Number
                                                    ' compares the stored number unchanged. NameNumber
                                                    ' leaves Queue numbers raw, normalizes Deactivated
                                                    ' numbers only when they are longer than
                                                    ' intMaxDigitInternalNumber, and normalizes every
                                                    ' other attribute.
                                                    Select Case Analysis
                                                        Case enumAnalysis.NumberWithAnalysis 'normal numberlookup even in editing phonebooks
                                                            Word = prepare_number("", PhonebookEntry)
                                                        Case enumAnalysis.Number 'editing phonebook with removing special signs
                                                        Case enumAnalysis.NameNumber 'addbuddy lookup
                                                            Select Case PhonebookEntry.Attribute
                                                                Case enumAttribute.Intern, enumAttribute.Queue
                                                                Case enumAttribute.Deactivated
                                                                    If Word.Length > SettingsBS.intMaxDigitInternalNumber Then
                                                                        Word = prepare_number(Word, Nothing)
                                                                    End If
                                                                Case Else 'all attributes except "intern"
                                                                    Word = prepare_number(Word, Nothing)
                                                            End Select
                                                    End Select
                                                End If
                                                ' An empty normalized search skips number matching.
                                                ' A search longer than intMaxDigitInternalNumber
                                                ' becomes a prefix match and a shorter one must be
                                                ' equal. With a limit of 4, "0301234" matches an
                                                ' entry "030123456" cut to 7 digits, but "123"
                                                ' matches only an entry that is exactly "123".
                                                If DigitStringSearch.Length > 0 Then
                                                    Firstlines = DigitStringSearch.Length
                                                    If Firstlines > SettingsBS.intMaxDigitInternalNumber Then
                                                        If Word.Length < Firstlines Then Firstlines = Word.Length
                                                        Word = Word.Substring(0, Firstlines)
                                                    End If

                                                    If Word = DigitStringSearch Then
                                                        PhoneData = New strucPhonebookData
                                                        PhoneData = TempListViewItem.Tag
                                                        ResultPhonebook.Data.Add(PhoneData)
                                                    End If
                                                End If

                                        End Select

                                    Catch
                                    End Try

                                Next
                                If ResultPhonebook.Data.Count > 100 Then Exit For
                            Catch ex As Exception
                            End Try

                        End If
                        If ResultPhonebook.Data.Count > 100 Then Exit For

                    End If
                    If ResultPhonebook.Data.Count > 100 Then Exit For
                Next

                'Best = best search results only (distinguished numbers, without additional external digits)
                ' Remove external digits from result but not emergency numbers
                Try
                    If Not BestMatch Then Exit Do
                    Select Case Analysis
                        Case enumAnalysis.Number, enumAnalysis.NumberWithAnalysis
                            'remove external prefixes in Searchresults
                            'just one digit more has been added
                            'maybe intern number ends with same digit in attention with result_prefix
                            'digit refers to current analyzed number 0..10, not intern number
                            ' searchfor = intern number, digitstringinput Searchresult
                            Try
                                ' Hits whose normalized number length differs from the current
                                ' DigitStringInput length are dropped. The walk runs from the last
                                ' index down so removals do not shift entries still to be checked,
                                ' and the collection is indexed from 1.
                                If ResultPhonebook.Data.Count > 0 Then
                                    For index = ResultPhonebook.Data.Count To 1 Step -1
                                        TempPhonebookData = ResultPhonebook.Data(index)
                                        If prepare_number(TempPhonebookData.Number, Nothing).Length <> DigitStringInput.Length Then
                                            ResultPhonebook.Data.Remove(index)
                                        End If
                                    Next
                                End If
                            Catch
                            End Try
                            ResultPhonebook.BestMatch = True
                            Try
                                ' BestMatchDigits holds the input digits beyond the matched
                                ' prefix: DigitString "0301234567" matched on "03012" leaves
                                ' "34567". On the first pass both strings are equal, so it is
                                ' empty.
                                ResultPhonebook.BestMatchDigits = DigitString.Substring(DigitStringInput.Length)
                            Catch
                            End Try

                            ' A retry happens only when filtering left no hits, so Data is already
                            ' empty when the next pass starts.
                            If ResultPhonebook.Data.Count > 0 Then Exit Do
                            ResultPhonebook.BestMatchDigits = ""
                            ' The first retry jumps to a prefix one digit longer than
                            ' intMaxDigitInternalNumber, so the retry uses the prefix matching
                            ' above. If the input is shorter than that, Substring throws and a
                            ' one-digit prefix is tried instead, and the next retry then ends the
                            ' loop because digit already exceeds the length. An empty input ends
                            ' the loop at once.
                            If searchcount = 1 Then 'first search
                                digit = SettingsBS.intMaxDigitInternalNumber + 1
                                Try
                                    DigitStringInput = DigitString.Substring(0, digit)
                                Catch
                                    Try
                                        DigitStringInput = DigitString.Substring(0, 1)
                                    Catch
                                        Exit Do
                                    End Try
                                End Try
                            Else 'next search
                                ' Later retries grow the prefix by one digit per pass and stop
                                ' once it would reach the full input length, which the first pass
                                ' already covered; with a limit of 4 and ten digits, the prefixes
                                ' tried are 5, 6, 7, 8 and 9 digits long.
                                Try
                                    digit = digit + 1
                                    If digit >= DigitString.Length Then Exit Do
                                    DigitStringInput = DigitString.Substring(0, digit)
                                Catch
                                    Exit Do
                                End Try
                            End If
                        ' Name searches never retry.
                        Case Else
                            Exit Do
                    End Select
                Catch
                    Exit Do
                End Try
            Loop
        End If 'Searchfornameandnumber

        ' With BestMatch, the entry with the shortest stored Number is moved to index 1. Only a
        ' strictly shorter length replaces the current pick, so ties keep the earliest entry. With
        ' lengths 8, 5, 5 the entry at index 2 moves to the front, and if index 1 is already
        ' shortest nothing moves.
        Try
            'numbers might be attached partiually especially with conference treatment
            'remove if number is within result included with other numbers
            'and keep best match only
            highestnumber = 999
            maxhighestnumber = 1
            If BestMatch Then
                For index = 1 To ResultPhonebook.Data.Count
                    PhonebookEntry = ResultPhonebook.Data(index)

                    If PhonebookEntry.Number.Length < highestnumber Then
                        highestnumber = PhonebookEntry.Number.Length
                        maxhighestnumber = index
                    End If

                Next

                If maxhighestnumber > 1 Then
                    PhonebookEntry = ResultPhonebook.Data(maxhighestnumber)

                    ResultPhonebook.Data.Remove(maxhighestnumber)
                    ' Add with Before set to 1 inserts at the front, so together with the Remove
                    ' above the entry is moved rather than duplicated.
                    ResultPhonebook.Data.Add(PhonebookEntry, , 1)
                End If
            End If
        Catch
        End Try

        ' fill list
        FillDataGrid(ResultPhonebook)

        ' searchinprogress is reset only on this normal path, not on the early -1 returns.
        searchinprogress = 0


        ' A result of 0 means the search ran without hits, as distinct from -1 for rejected input.
        _Search = 0
        Try
            _Search = ResultPhonebook.Data.Count
        Catch
        End Try


        Try
            ' Timing is logged only when TraceTimes is on; a failure while logging is itself
            ' logged under TSAPI and never reaches the caller.
            If SettingsBS.TraceTimes Then log_add("TIME", "  --->Book_Search lastet " & DateAndTime.Timer - searchtime & " sec" & "   string = " & SearchFor & "   Hits = " & _Search)
        Catch ex2 As Exception
            Try
                log_add("TSAPI", " --->Exception in Books._Search timer measurement " & ex2.Message & " " & ex2.StackTrace)
            Catch
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Finds entries for a device number on a server across active books, skipping Web and result
    ''' books. It fills ResultPhonebook and its grid and returns the hit count, or -1 for a blank
    ''' device, a blank server or too few books.
    ''' </summary>
    Public Function _SearchDevice(ByVal strDevice As String, ByVal strServer As String, ByRef ResultPhonebook As strucPhonebook) As Integer
        Dim CurrentBook As New strucPhonebook
        Dim bookIndex As Integer
        Dim searchtime As Double
        Dim PhonebookEntry As strucPhonebookData
        Dim PhoneData As strucPhonebookData
        Dim datarow As DataGridViewRow

        searchtime = DateAndTime.Timer
        Try

            ' As in _Search, the reset comes before the checks; a Nothing strDevice or strServer
            ' throws in Trim, and the Catch turns that into -1.
            If ResultPhonebook Is Nothing Then ResultPhonebook = New strucPhonebook

            If ResultPhonebook.DataGrid Is Nothing Then
                ResultPhonebook.DataGrid = DataGrid_Create()
            Else
                ResultPhonebook.DataGrid.Rows.Clear()
            End If
            ResultPhonebook.Data.Clear()
            Try

                If strDevice.Trim.Length = 0 Then
                    _SearchDevice = -1
                    Exit Function
                End If
                If strServer.Trim.Length = 0 Then
                    _SearchDevice = -1
                    Exit Function
                End If
                If Books.colPhonebooks.Count <= 1 Then
                    _SearchDevice = -1
                    Exit Function
                End If
            Catch
                _SearchDevice = -1
                Exit Function
            End Try

            'for all phonebooks
            For bookIndex = 1 To Books.colPhonebooks.Count

                CurrentBook = colPhonebooks.Item(bookIndex)
                'only look into not hidden phonebooks
                If CurrentBook.Active _
                AndAlso CurrentBook.DataSource <> enumDataSource.ResultPhonebook _
                AndAlso CurrentBook.DataSource <> enumDataSource.Web Then

                    Try
                        For Each datarow In CurrentBook.DataGrid.Rows
                            PhoneData = datarow.Tag
                            ' Intern and Queue entries match on the number as stored plus the
                            ' server. An entry without a server counts as the configured server in
                            ' uppercase, and a strServer of "TAPI" accepts any server; all
                            ' comparisons are case-sensitive.
                            If PhoneData.Attribute = enumAttribute.Intern Or PhoneData.Attribute = enumAttribute.Queue Then
                                If PhoneData.Server.Length = 0 Then PhoneData.Server = SettingsBS.servernamevar.ToUpper
                                If PhoneData.Number = strDevice AndAlso (PhoneData.Server = strServer Or strServer = "TAPI") Then
                                    PhonebookEntry = New strucPhonebookData
                                    PhonebookEntry = PhoneData
                                    ' Each hit records the GUID of the book it was found in.
                                    PhonebookEntry.PhoneBookGUID = CurrentBook.GUID
                                    ResultPhonebook.Data.Add(PhonebookEntry)
                                End If
                            Else
                                ' Other entries match when both numbers normalize to the same
                                ' string through prepare_number; no server check applies.
                                If prepare_number(PhoneData.Number, Nothing) = prepare_number(strDevice, Nothing) Then
                                    PhonebookEntry = New strucPhonebookData
                                    PhonebookEntry = PhoneData
                                    PhonebookEntry.PhoneBookGUID = CurrentBook.GUID
                                    ResultPhonebook.Data.Add(PhonebookEntry)
                                End If
                            End If
                        Next
                        ' As in _Search, the 100-hit limit is checked only between books.
                        If ResultPhonebook.Data.Count > 100 Then Exit For
                    Catch
                    End Try
                End If
                If ResultPhonebook.Data.Count > 100 Then Exit For
            Next
        Catch
        End Try

        ' fill list
        FillDataGrid(ResultPhonebook)

        Try
            If SettingsBS.TraceTimes Then log_add("TIME", "  --->Book_SearchDevice lastet " & DateAndTime.Timer - searchtime & " sec" & "   Device = " & strDevice & "/" & strServer)
        Catch ex2 As Exception
            Try
                log_add("TSAPI", " --->Exception in Books._SearchDevice timer measurement " & ex2.Message & " " & ex2.StackTrace)
            Catch
            End Try
        End Try

        ' A failure during the scan is swallowed by the outer Catch, so the hits found up to that
        ' point are still shown and counted.
        Return ResultPhonebook.Data.Count
    End Function

    ''' <summary>
    ''' Updates every row in every book whose entry ID equals newPhoneData.ID and redraws it through
    ''' FillRowItem; rows with an empty ID are never matched. With boolSave, each book that had a
    ''' change is written separately through Books.WriteBook.
    ''' </summary>
    Public Sub ReplaceData(ByVal newPhoneData As strucPhonebookData, Optional ByVal boolSave As Boolean = False)
        Dim CurrentBook As New strucPhonebook
        Dim PhoneData As strucPhonebookData
        Dim datarow As DataGridViewRow
        Dim boolChangeDone As Boolean = False
        Dim bookIndex As Integer

        '' do not reload entries from database

        'for all phonebooks
        For bookIndex = 1 To Books.colPhonebooks.Count
            CurrentBook = colPhonebooks.Item(bookIndex)
            boolChangeDone = False
            Try
                For Each datarow In CurrentBook.DataGrid.Rows
                    PhoneData = datarow.Tag
                    If PhoneData.ID = newPhoneData.ID _
                    AndAlso PhoneData.ID.Length > 0 Then
                        datarow.Tag = newPhoneData.ID
                        FillRowItem(newPhoneData, datarow)

                        boolChangeDone = True
                    End If
                Next
            Catch
            End Try
            ' A book is written only if boolSave is set and one of its rows changed; if an
            ' exception ends the scan early, rows changed before it are still saved.
            If boolSave And boolChangeDone Then
                Books.WriteBook(CurrentBook.GUID, Nothing)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Walks the collection from the end so that removing an item does not shift indexes still to
    ''' visit, and removes every book with a matching GUID except result books.
    ''' </summary>
    Public Sub RemoveBook(ByVal strGUID As String)
        Dim CurrentBook As strucPhonebook
        For index As Integer = colPhonebooks.Count To 1 Step -1

            CurrentBook = colPhonebooks.Item(index)

            If CurrentBook.GUID = strGUID And CurrentBook.DataSource <> enumDataSource.ResultPhonebook Then
                Try
                    ' Disposal and removal sit in separate Try blocks, so a book is dropped from
                    ' the collection even if disposing its controls fails; a Nothing Tab throws
                    ' here and skips disposing the grid and the browser.
                    CurrentBook.Tab.Dispose()

                    If Not CurrentBook.DataGrid Is Nothing Then CurrentBook.DataGrid.Dispose()
                    If Not CurrentBook.WebBrowser1 Is Nothing Then CurrentBook.WebBrowser1.Dispose()
                Catch
                End Try
                Try
                    colPhonebooks.Remove(index) ' remove phonebook fom collection completely
                Catch
                End Try
            End If

        Next
    End Sub

    ''' <summary>
    ''' Deletes from every book's grid the rows whose entry ID occurs in newPhoneData and removes
    ''' the matching buddy's field and list entry for each one. It then saves the books that changed
    ''' and writes the ini settings.
    ''' </summary>
    Public Sub RemoveData(ByVal newPhoneData() As strucPhonebookData)
        Dim CurrentBook As New strucPhonebook
        Dim PhoneData As strucPhonebookData
        Dim PhoneData2 As strucPhonebookData
        Dim datarow As Integer
        Dim boolChangeDone As Boolean = False
        Dim bookIndex As Integer


        For bookIndex = 1 To Books.colPhonebooks.Count
            CurrentBook = colPhonebooks.Item(bookIndex)
            boolChangeDone = False
            Try
                ' reading listview directly because querying data.results uses dataview and reorders items!
                For datarow = CurrentBook.DataGrid.Rows.Count - 1 To 0 Step -1
                    PhoneData = CurrentBook.DataGrid.Rows.Item(datarow).Tag

                    For Each PhoneData2 In newPhoneData

                        If PhoneData.ID = PhoneData2.ID Then
                            Dim buddy As AllBuddies.strucBuddy = Buddies.GetBuddyByID(PhoneData2.ID)
                            Buddies.RemoveField(buddy)
                            Buddies.RemoveList(buddy)

                            CurrentBook.DataGrid.Rows.RemoveAt(datarow)
                            boolChangeDone = True
                        End If
                    Next
                    ' The record count is refreshed after every row check, not once per book.
                    SetNumberOfRecords(CurrentBook)
                Next
            Catch
            End Try

            Try
                If boolChangeDone Then
                    ' Only books that lost at least one row are rewritten.
                    Books.WriteBook(CurrentBook.GUID, Nothing)
                End If
            Catch
            End Try
            Try
                ' write_ini(False) runs once per book inside the loop, whether or not that book
                ' changed.
                write_ini(False)
            Catch
            End Try
        Next

    End Sub

End Class
