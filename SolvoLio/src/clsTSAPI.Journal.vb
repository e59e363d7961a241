' Records telephony call events in the main window's journal grid, keeping one row per call keyed
' by its call ID. The routine first scans the grid from the bottom for an open row of the call. If
' it finds one, it either closes it when the call ends, sets missed or answered and hands it to
' the Outlook journal, or refreshes its time, status, name, number and contact data. Only when the
' search finds no matching row does it build a new journal entry, add it to the grid, resort, and
' trim the grid to the configured row limit. All state lives in the grid rows: each row's Tag
' holds the journal data object, and numbered cells mirror its fields.
Partial Public Class clsTSAPI

    ''' <summary>
    ''' strStatusID "0" means the call has ended; incomoutgoin 0 refreshes an open row's duration, 1
    ''' leaves it unchanged, and other values restamp its date and mark it answered.
    ''' </summary>
    Private Sub journal(ByVal strStatusID As String, ByVal strStatustext As String, ByVal incomoutgoin As Integer, ByVal CurComm As AllCommunications.clsCommunication, oDevice As clsStrucDevice)
        Dim oCallData As AllCommunications.clsCallData = CurComm.CallData
        Dim Anzahl As Integer
        Dim found As Boolean
        Dim row As Integer
        Dim strText As String = ""

        Dim JournalData As modJournal.clsJournalData
        Dim JournalTag As modJournal.clsJournalTag
        Dim curTime As Object
        Dim currentDate As String
        Dim newContact As AllPhoneBooks.strucPhonebookData = Nothing
        Dim newPhoneBook As AllPhoneBooks.strucPhonebook = Nothing
        found = False
        Dim sOrder As System.ComponentModel.ListSortDirection

        With modApplication.MainWindow.JournalGridView

            Try
                ' If UserData or PhoneData is Nothing, the outer Catch logs the error and the sub
                ' returns without touching the grid.
                strText = CurComm.UserData.PhoneData.Name
                strText = strText.Replace(vbCrLf, " ")
                strText = strText.Replace(",", ";")

                'Zeile suchen
                For row = modApplication.MainWindow.JournalGridView.RowCount - 1 To 0 Step -1
                    ' Per-row Try: a row whose Tag is not a journal tag, or whose data is missing,
                    ' is skipped silently and the scan goes on.
                    Try

                        JournalTag = .Rows(row).Tag
                        JournalData = JournalTag.JournalData


                        ' Val reads the leading number of the stored ID, so "4711" matches call
                        ' 4711 while "4711/2" is excluded by the "/" test. Closed rows carry ID
                        ' "-1" and so stop matching later events.
                        If Val(JournalData.ID) = oCallData.CTI_CallID And InStr(JournalData.ID, "/") = 0 Then
                            found = True
                            'Status ist beendet
                            If strStatusID = "0" Then
                                ' On call end, the value of cell 12 moves to cell 13 and cell 12
                                ' is set to "-1"; cell 10 gets the elapsed time since the date in
                                ' cell 9.
                                .Rows(row).Cells(13).Value = .Rows(row).Cells(12).Value
                                .Rows(row).Cells(12).Value = "-1"

                                .Rows(row).Cells(10).Value = clsGeneral.journal_getdiffdate(.Rows(row).Cells(9).Value.ToString)


                                ' Prev_ID keeps the call ID for reference, while ID "-1" takes the
                                ' row out of future matching, so a reused call ID opens a new row.
                                JournalData.Prev_ID = JournalData.ID
                                JournalData.ID = "-1"
                                JournalData.Duration = clsGeneral.journal_getdiffdate(JournalData.JournalDate)

                                ' The last call state decides the outcome. Ending while still in
                                ' the begin state counts as missed, with warning icon and status
                                ' code "4". The listed connected states count as answered, with OK
                                ' icon and code "2". Any other state leaves status and icon
                                ' unchanged.
                                Select Case oCallData.CTI_LastCallState
                                    Case AllCommunications.enumCallStates.ctiCallBegin
                                        JournalData.StatusID = modJournal.enumJournalStatus.Missed
                                        JournalData.Status = modJournal.JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                                        .Rows(row).Cells(17).Value = "4"

                                        .Rows(row).Cells(16).Value = JournalData.Status
                                        .Rows(row).Cells(2).Value = modApplication.MainWindow.ImageListJournal16.Images.Item("WARNING")
                                        ' Turning MultiSelect off while selecting clears any other
                                        ' selection, so the missed call is left as the only
                                        ' selected row.
                                        .MultiSelect = False
                                        .Rows(row).Selected = True
                                        .MultiSelect = True
                                        .Rows(row).Selected = True
                                    Case AllCommunications.enumCallStates.ctiCallEnded, AllCommunications.enumCallStates.ctiCallHoldRemote, AllCommunications.enumCallStates.ctiCallconference
                                        JournalData.StatusID = modJournal.enumJournalStatus.Answered
                                        JournalData.Status = modJournal.JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                                        .Rows(row).Cells(17).Value = "2"
                                        .Rows(row).Cells(16).Value = JournalData.Status
                                        .Rows(row).Cells(2).Value = modApplication.MainWindow.ImageListJournal16.Images.Item("OK")
                                End Select

                                Try
                                    ' Outlook errors are swallowed; the Exit Sub that follows also
                                    ' skips the row-limit trimming, which only runs after a new
                                    ' row is added.
                                    modOutlook.OutlookJournalAddEntry(.Rows.Item(row))
                                Catch
                                End Try
                                Exit Sub
                            End If
                            curTime = Now

                            ' Space-padded text form of the current time, used as the row's new
                            ' journal date for incomoutgoin values other than 0 and 1.
                            currentDate = curTime & New String(" ", 23 - Len(curTime))

                            ' Case 0 only refreshes duration and leaves the loop; found is True,
                            ' so the sub returns at the check below. Name, number and filter are
                            ' not updated on that path. Case 1 changes nothing here and falls
                            ' through to the updates below.
                            Select Case incomoutgoin
                                Case 0
                                    JournalData.Duration = clsGeneral.journal_getdiffdate(JournalData.JournalDate)
                                    .Rows(row).Cells(10).Value = clsGeneral.journal_getdiffdate(.Rows(row).Cells(9).Value.ToString)
                                    Exit For
                                Case 1
                                Case Else
                                    JournalData.JournalDate = currentDate
                                    .Rows(row).Cells(9).Value = currentDate
                                    Select Case JournalData.Direction
                                        Case "0"
                                            JournalData.StatusID = modJournal.enumJournalStatus.Answered
                                            JournalData.Status = modJournal.JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                                            .Rows(row).Cells(17).Value = "2"
                                            .Rows(row).Cells(16).Value = JournalData.Status
                                        Case "1"
                                            JournalData.StatusID = modJournal.enumJournalStatus.Answered
                                            JournalData.Status = modJournal.JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                                            .Rows(row).Cells(17).Value = "2"
                                            .Rows(row).Cells(16).Value = JournalData.Status
                                    End Select
                            End Select

                            ' The test is on CurComm.Name, but the value written is the normalised
                            ' name text taken from UserData.
                            If CurComm.Name <> "" Then
                                JournalData.Name = strText
                                .Rows(row).Cells(8).Value = strText
                            End If
                            ' The phonebook is searched only when the caller number changed. The
                            ' entry at Data(1) of the result becomes the row's contact, and its
                            ' attribute fills cells 19 (value) and 18 (image). Lookup errors are
                            ' ignored and leave the old contact in place.
                            If JournalData.Number <> oCallData.CTI_Caller Then
                                JournalData.Number = oCallData.CTI_Caller
                                Try
                                    If oCallData.CTI_Caller.Length > 0 Then
                                        If modApplication.Books._Search(oCallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, newPhoneBook, "", False) > 0 Then
                                            JournalTag.PhoneBook = newPhoneBook
                                            newContact = newPhoneBook.Data(1)
                                            JournalTag.PhoneData = newContact
                                            JournalData.Name = newContact.Name
                                            If JournalTag.PhoneData IsNot Nothing Then
                                                .Rows(row).Cells(19).Value = JournalTag.PhoneData.Attribute
                                                .Rows(row).Cells(18).Value = modApplication.Books.GetAttributeImage(JournalTag.PhoneData.Attribute, True)
                                            End If
                                        End If
                                    End If
                                Catch
                                End Try

                            End If

                            .Rows(row).Cells(7).Value = oCallData.CTI_Caller
                            Try
                                ' Re-applies the journal filter to the updated row; failures are
                                ' ignored.
                                modJournal.Journal_FilterApply(.Rows(row))
                            Catch
                            End Try

                            Exit Sub
                        End If
                    Catch
                    End Try
                Next row

                ' Reached only through case 0's Exit For, because every other matching path
                ' already returned.
                If found = True Then Exit Sub   'Zeile vorhanden

            Catch ex As Exception
                Try
                    modApplication.log_add("TSAPI", "Exception in journal(for-next) " & ex.Message & " " & ex.StackTrace)
                Catch
                End Try
                ' A failure during the search returns without adding a row, so one call cannot
                ' produce a duplicate row this way.
                Exit Sub
            End Try


            'Zeile nicht vorhanden, neue anlegen ---------------------------------------------------------
            Try
                JournalData = New modJournal.clsJournalData
                JournalTag = New modJournal.clsJournalTag
                JournalTag.JournalData = JournalData

                curTime = Now
                ' Values 0 and 2 create an incoming entry and 1 an outgoing one; any other value
                ' keeps the default type.
                If incomoutgoin = 0 Or incomoutgoin = 2 Then JournalData.TypFine = modJournal.enumJournalTypFine.CallIn
                If incomoutgoin = 1 Then JournalData.TypFine = modJournal.enumJournalTypFine.CallOut
                JournalData.Name = strText
                ' Contact lookup for the new row, as above; a hit overrides the name taken from
                ' UserData.
                Try
                    If oCallData.CTI_Caller.Length > 0 Then
                        If modApplication.Books._Search(oCallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, newPhoneBook, "", False) > 0 Then
                            JournalTag.PhoneBook = newPhoneBook
                            newContact = newPhoneBook.Data(1)
                            JournalTag.PhoneData = newContact
                            JournalData.Name = newContact.Name
                        End If
                    End If
                Catch
                End Try
                JournalData.Device = modApplication.gDevice.Device
                JournalData.Number = oCallData.CTI_Caller
                JournalData.JournalDate = CStr(curTime)
                JournalData.Status = strStatustext
                JournalData.StatusID = strStatusID
                Try
                    ' The mapped status text replaces strStatustext; if the mapping throws, the
                    ' passed text stays.
                    JournalData.Status = modJournal.JournalGetValue_Status(JournalData.TypFine, JournalData.StatusID)
                Catch
                End Try
                ' Fixed-width digits from year down to second, so comparing these strings as text
                ' orders entries by time.
                JournalData.DateOrder = Format(curTime, "yyyyMMddHHmmss")
                ' Stored as text so later events for this call match it through Val.
                JournalData.ID = CStr(oCallData.CTI_CallID)
                JournalData.StatusID = strStatusID


                modJournal.Journal_AddToGrid(Nothing, JournalTag)
                ' The new row is added, then the grid is sorted again.
                modJournal.Journal_SortNow(-1, -1, -1)


            Catch ex As Exception
                Try
                    modApplication.log_add("TSAPI", "Exception in journal(add item) " & ex.Message & " " & ex.StackTrace)
                Catch
                End Try
            End Try

            Try

                ' A stored limit of 5 is replaced by 200 before use.
                If modApplication.SettingsBS.journalmaxrowvar = 5 Then modApplication.SettingsBS.journalmaxrowvar = 200

                Dim InCallWasSorted As Boolean = False
                Dim SortedColumn As DataGridViewColumn = Nothing
                Anzahl = .RowCount()
                If Anzahl >= modApplication.SettingsBS.journalmaxrowvar Then


                    ' A grid already sorted by column 11 descending needs neither reordering nor
                    ' restoring.
                    If .SortedColumn Is .Columns(11) And (.SortOrder = SortOrder.Descending) Then
                        InCallWasSorted = True
                    End If

                    If InCallWasSorted = False Then
                        ' The user's sort column and direction are saved so they can be restored
                        ' after trimming.
                        SortedColumn = .SortedColumn
                        If .SortOrder = SortOrder.Ascending Then
                            sOrder = System.ComponentModel.ListSortDirection.Ascending
                        End If
                        If .SortOrder = SortOrder.Descending Then
                            sOrder = System.ComponentModel.ListSortDirection.Descending
                        End If

                        ' Sorting by column 11 descending puts the rows to drop at the bottom.
                        .Sort(.Columns(11), System.ComponentModel.ListSortDirection.Descending)
                    End If
                    Anzahl = .RowCount()
                    ' With a limit of 200 and 205 rows, rows are removed from the end until 199
                    ' remain, so the count always ends one below the limit.
                    While Anzahl >= modApplication.SettingsBS.journalmaxrowvar
                        .Rows.RemoveAt(Anzahl - 1)
                        Anzahl = .RowCount()
                    End While

                    If InCallWasSorted = False AndAlso SortedColumn IsNot Nothing Then
                        ' Restores the user's sort; nothing is restored when the grid had no
                        ' sorted column.
                        .Sort(SortedColumn, sOrder)
                    End If

                End If

            Catch ex As Exception
                Try
                    ' A trimming failure is only logged; the new row stays in the grid.
                    modApplication.log_add("INTERN", "Journal Item 0 could not be removed. " & ex.Message)
                Catch
                End Try
            End Try

        End With

    End Sub

End Class
