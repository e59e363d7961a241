' Runs a call list shown in a grid in the main window. Each row holds a phone number, name, state,
' remaining attempts and note, and a picture in the position column marks the row to dial next.
' read_powerdialer loads the list from a text file through PowerDialer_AddToGrid, and
' write_powerdialer saves the grid back in the same comma format. PowerDialerDial moves the marker
' to the next row that can be dialed and places the call. PowerDialer_UpdateGridState matches call
' events to rows, sets their state, counts down attempts, moves the marker on and saves. In
' automatic mode the one-second timer is restarted after each finished call unless the dialer was
' stopped.
Option Explicit On
Option Infer Off
Imports System.Collections.Generic
Imports System.Threading
Imports System.Threading.Thread
Imports TAPI3Lib
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO

Module modPowerDialer
    ''' <summary>
    ''' Count-down value in seconds, loaded with SettingsBS.PowerDialerInterval each time
    ''' PowerDialerTimerStart runs; the timer it belongs to ticks once per second.
    ''' </summary>
    Public PowerDialerCounterSec As Integer = 0
    ''' <summary>
    ''' False after PowerDialerTimerStart and True after PowerDialerTimerStop, which also runs when
    ''' gotoNextDialingPosition finds no row left; PowerDialer_UpdateGridState reads it so a stopped
    ''' dialer is not restarted when a call ends.
    ''' </summary>
    Public PowerDialerIsStopped As Boolean = True
    ''' <summary>
    ''' Maps a state number to its localized text from arrRes. These texts are what the STATE combo
    ''' cells hold, and getPDStateValue maps them back. DONE is shown with the NotReached text, and
    ''' any unknown number falls back to the New text.
    ''' </summary>
    Public Function getPDStateString(ByVal StateValue As Integer) As String
        Select Case StateValue
            Case enumPDState.UNUSED : Return arrRes(SettingsBS.resvar, enumResStr.New)
            Case enumPDState.INPROGRESS : Return arrRes(SettingsBS.resvar, enumResStr.InProgress)
            Case enumPDState.FAILED : Return arrRes(SettingsBS.resvar, enumResStr.Failed)
            Case enumPDState.BLOCKED : Return arrRes(SettingsBS.resvar, enumResStr.Blocked)
            Case enumPDState.DONE : Return arrRes(SettingsBS.resvar, enumResStr.NotReached)
            Case Else : Return arrRes(SettingsBS.resvar, enumResStr.New)
        End Select
    End Function
    ''' <summary>
    ''' Picks the 16-pixel image for a state: the DELETE image for FAILED, the OK image for DONE,
    ''' and Nothing for every other state.
    ''' </summary>
    Public Function getPDPicKey(ByVal StateValue As Integer) As Image
        Select Case StateValue
            Case enumPDState.UNUSED : Return Nothing
            Case enumPDState.INPROGRESS : Return Nothing
            Case enumPDState.FAILED : Return MainWindow.ImageListGeneral16.Images("DELETE")
            Case enumPDState.BLOCKED : Return Nothing
            Case enumPDState.DONE : Return MainWindow.ImageListJournal16.Images("OK")
            Case Else : Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Reverse of getPDStateString: the grid stores state as display text, so the trimmed,
    ''' upper-cased text is compared with each localized state text in turn. Nothing, text matching
    ''' no state, or an error while reading resources all give UNUSED. Example: " failed " becomes
    ''' "FAILED" and returns FAILED if that equals the upper-cased Failed resource.
    ''' </summary>
    Public Function getPDStateValue(ByVal StateString As String) As enumPDState
        Dim strStateString As String
        Try
            If StateString Is Nothing Then Return enumPDState.UNUSED
            strStateString = StateString.Trim.ToUpper
            If strStateString = arrRes(SettingsBS.resvar, enumResStr.New).ToUpper Then Return enumPDState.UNUSED
            If strStateString = arrRes(SettingsBS.resvar, enumResStr.InProgress).ToUpper Then Return enumPDState.INPROGRESS
            If strStateString = arrRes(SettingsBS.resvar, enumResStr.Failed).ToUpper Then Return enumPDState.FAILED
            If strStateString = arrRes(SettingsBS.resvar, enumResStr.Blocked).ToUpper Then Return enumPDState.BLOCKED
            If strStateString = arrRes(SettingsBS.resvar, enumResStr.NotReached).ToUpper Then Return enumPDState.DONE
        Catch
        End Try
        Return enumPDState.UNUSED
    End Function
    ''' <summary>
    ''' Prepares an automatic dial: the progress bar is hidden and reset, the stop flag is cleared
    ''' and the counter is loaded with the configured interval before the timer starts.
    ''' </summary>
    Public Sub PowerDialerTimerStart()
        Try
            MainWindow.PowerDialerProgressBar.Visible = False
            MainWindow.PowerDialerProgressBar.Value = 0
            PowerDialerIsStopped = False
            PowerDialerCounterSec = SettingsBS.PowerDialerInterval
            ' Ticks of 1000 ms let PowerDialerCounterSec count whole seconds.
            MainWindow.PowerDialerTimer.Interval = 1000
            MainWindow.PowerDialerTimer.Start()
            Dim tbtData As strucButtonTag = CType(MainWindow.PowerDialerToolStrip_Start.Tag, strucButtonTag)
            tbtData.Checked = True
            MainWindow.PowerDialerToolStrip_Start.Invalidate()
            tbtData = CType(MainWindow.PowerDialerToolStrip_Stop.Tag, strucButtonTag)
            tbtData.Checked = False
            MainWindow.PowerDialerToolStrip_Stop.Invalidate()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Halts the timer and sets PowerDialerIsStopped, which keeps PowerDialer_UpdateGridState from
    ''' starting the count-down again after the current call ends.
    ''' </summary>
    Public Sub PowerDialerTimerStop()
        Try
            MainWindow.PowerDialerProgressBar.Visible = False
            MainWindow.PowerDialerProgressBar.Value = 0
            PowerDialerIsStopped = True
            MainWindow.PowerDialerTimer.Stop()
            Dim tbtData As strucButtonTag = CType(MainWindow.PowerDialerToolStrip_Start.Tag, strucButtonTag)
            tbtData.Checked = False
            MainWindow.PowerDialerToolStrip_Start.Invalidate()
            tbtData = CType(MainWindow.PowerDialerToolStrip_Stop.Tag, strucButtonTag)
            tbtData.Checked = True
            MainWindow.PowerDialerToolStrip_Stop.Invalidate()
        Catch
        End Try
    End Sub
    Public Sub PowerDialerSetButtonsVisibility()
        Try
            ' The Stop button is shown only when automatic dialing is configured, and Start is
            ' always shown.
            MainWindow.PowerDialerToolStrip_Stop.Visible = SettingsBS.PowerDialerAutomatic
            MainWindow.PowerDialerToolStrip_Start.Visible = True
            ' The progress bar runs from 0 to the interval in seconds, so an interval of 30 gives
            ' the range 0 to 30.
            MainWindow.PowerDialerProgressBar.Minimum = 0
            MainWindow.PowerDialerProgressBar.Maximum = SettingsBS.PowerDialerInterval
            ' Setting Step has its own Try, so a failure there leaves the visibility and range
            ' already set.
            Try
                MainWindow.PowerDialerProgressBar.Step = SettingsBS.PowerDialerInterval
            Catch
            End Try
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Dials the next row. gotoNextDialingPosition moves the marker to the first row, at or after
    ''' the current one, that still has attempts left, and the marked row is read back through
    ''' getPDCurrentPosition. The phonebook data stored in the row tag by PowerDialer_AddToGrid goes
    ''' with the DIAL command. If no row is left, the method returns without dialing and the timer
    ''' has already been stopped.
    ''' </summary>
    Public Sub PowerDialerDial()
        Dim PowerDialerTagData As clsPowerDialerTag
        Dim strNumber As String = ""
        Try
            If gotoNextDialingPosition() = False Then Exit Sub
            PowerDialerTagData = CType(MainWindow.PowerDialerGridView.Rows(getPDCurrentPosition).Tag, clsPowerDialerTag)
            strNumber = CType(MainWindow.PowerDialerGridView.Rows(getPDCurrentPosition).Cells(CInt(enumPDColumn.PHONE)).Value, String)
            ' A row without tag data still dials, using an empty tag object.
            If PowerDialerTagData Is Nothing Then PowerDialerTagData = New clsPowerDialerTag
            ' The header's Tag holds the trunk-access default flag set by read_powerdialer. When
            ' it is not True, the prepared number goes through prepare_cutaccesscode and then gets
            ' the header's access code text put in front.
            If MainWindow.PowerDialerHeaderTrunkAccessCode.Tag = True Then
                strNumber = prepare_number(strNumber, Nothing)
            Else
                strNumber = prepare_number(strNumber, Nothing)
                strNumber = prepare_cutaccesscode(strNumber, False, "")
                strNumber = MainWindow.PowerDialerHeaderTrunkAccessCode.Text & strNumber
            End If
            Phone_Command("DIAL", Nothing, strNumber, PowerDialerTagData.PhoneData, Nothing)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills the STATE and ATTEMPT combo cells for one row, or for every row when no row is passed.
    ''' </summary>
    Public Sub PowerDialer_FillCombo(Optional ByVal DataGridRow As DataGridViewRow = Nothing)
        Try
            Dim StartRow As Integer, EndRow As Integer
            If DataGridRow Is Nothing Then
                StartRow = 0 : EndRow = MainWindow.PowerDialerGridView.RowCount - 1
            Else
                StartRow = DataGridRow.Index : EndRow = DataGridRow.Index
            End If
            Dim i As Integer, icomboboxstate As DataGridViewComboBoxCell, icomboboxattempts As DataGridViewComboBoxCell
            Dim j As Integer
            Dim DataGridViewRowCurrent As DataGridViewRow
            For i = StartRow To EndRow
                ' Errors on one row are caught inside the loop, so the remaining rows are still
                ' filled.
                Try
                    DataGridViewRowCurrent = MainWindow.PowerDialerGridView.Rows(i)
                    icomboboxstate = CType(DataGridViewRowCurrent.Cells(CInt(enumPDColumn.STATE)), DataGridViewComboBoxCell)
                    icomboboxstate.ReadOnly = False
                    ' Five empty items are added once and then overwritten by index, so each item
                    ' index equals its enumPDState value and PowerDialer_AddToGrid can pick a
                    ' state with Items(State). The texts are rewritten on every call, so they
                    ' follow the current resource language.
                    If icomboboxstate.Items.Count < 1 Then
                        For j = 0 To 4 : icomboboxstate.Items.Add("") : Next
                    End If
                    icomboboxstate.Items(enumPDState.UNUSED) = getPDStateString(enumPDState.UNUSED)
                    icomboboxstate.Items(enumPDState.INPROGRESS) = getPDStateString(enumPDState.INPROGRESS)
                    icomboboxstate.Items(enumPDState.FAILED) = getPDStateString(enumPDState.FAILED)
                    icomboboxstate.Items(enumPDState.BLOCKED) = getPDStateString(enumPDState.BLOCKED)
                    icomboboxstate.Items(enumPDState.DONE) = getPDStateString(enumPDState.DONE)

                    icomboboxattempts = CType(DataGridViewRowCurrent.Cells(CInt(enumPDColumn.ATTEMPT)), DataGridViewComboBoxCell)
                    icomboboxattempts.ReadOnly = False
                    ' Attempt choices are the strings "0" through "99", so attempt values must be
                    ' set as strings in that range to match an item.
                    If icomboboxattempts.Items.Count < 1 Then
                        For j = 0 To 99 : icomboboxattempts.Items.Add(j.ToString) : Next
                    End If
                Catch
                End Try
            Next i
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the grid with the list from a text file, resolved against appPathData. Lines
    ''' starting with ENCRYPT are decrypted first. Three key lines set the campaign name, trunk
    ''' access code and trunk-access default, and are also stored in SettingsBS; every other
    ''' non-blank line becomes a row. Afterwards the headers, and the properties window when open,
    ''' show these values, and the rows get alternating colors.
    ''' </summary>
    Public Sub read_powerdialer(Optional ByVal strFilename As String = "POWERDIALER.TXT")
        Dim PowerDialerData As clsPowerDialerData = Nothing
        Dim intFileAttempts As Integer = 0
        Dim bolFlagValueAttempts As Boolean
        Dim strFlagValueAttempts As String = ""
        Dim intFileRowcount As Integer
        Dim datCell As DataGridViewCell
        Dim strLine As String = ""
        Dim strFlag As String = ""
        Dim sr As StreamReader
        Dim PhoneBookData As AllPhoneBooks.strucPhonebookData
        Dim PhoneBook As AllPhoneBooks.strucPhonebook
        Dim strCampaign As String = ""
        Dim arrData() As String
        Dim strTrunkAccessCode As String = ""
        Dim bolTrunkAccessDefault As Boolean = True
        'Clear grid 
        Try : MainWindow.PowerDialerGridView.Rows.Clear() : Catch : End Try
        'Get Headers 
        Try
            ' Settings give the header values, which key lines in the file then override.
            bolTrunkAccessDefault = SettingsBS.PowerDialerTrunkAccessDefault
            strTrunkAccessCode = SettingsBS.PowerDialerTrunkAccessCode
            strCampaign = SettingsBS.PowerDialerCampaign
        Catch
        End Try
        'Get Number of Attempts to reach 
        Try
            ' Default attempt count for rows that omit it; while the properties window is visible,
            ' the selected index of its attempts combo is used instead.
            intFileAttempts = SettingsBS.PowerDialerAttempts
            If Not PropertiesWindow Is Nothing Then
                If PropertiesWindow.Visible Then intFileAttempts = PropertiesWindow.PowerDialer_cboAttempts.SelectedIndex
            End If
        Catch
        End Try
        strFilename = clsGeneral.CompleteFileName(strFilename, appPathData)
        Try
            sr = New StreamReader(strFilename)
            strLine = ""
            Do While strLine IsNot Nothing
                intFileRowcount += 1
                strLine = sr.ReadLine()
                If strLine Is Nothing Then Exit Do
                If Not Trim(strLine) = "" Then
                    ' The ENCRYPT prefix is seven characters long, so decryption starts at the
                    ' eighth character.
                    If UCase(Left(strLine, 7)) = "ENCRYPT" Then
                        strLine = Mid(strLine, 8)
                        strLine = clsGeneral.decrypt(strLine)
                    End If
                    strLine = Trim(strLine)
                    ' bolFlagValueAttempts marks a key line so it is not also parsed as a row;
                    ' keys match regardless of case.
                    bolFlagValueAttempts = False
                    strFlagValueAttempts = "POWERDIALERCAMPAIGNNAME="
                    If strLine.StartsWith(strFlagValueAttempts, StringComparison.OrdinalIgnoreCase) Then
                        bolFlagValueAttempts = True
                        Try
                            strCampaign = strLine.Substring(strFlagValueAttempts.Length)
                            SettingsBS.PowerDialerCampaign = strCampaign
                        Catch
                        End Try
                    End If
                    strFlagValueAttempts = "POWERDIALERTRUNKACCESSCODE="
                    If strLine.StartsWith(strFlagValueAttempts, StringComparison.OrdinalIgnoreCase) Then
                        bolFlagValueAttempts = True
                        Try
                            strTrunkAccessCode = strLine.Substring(strFlagValueAttempts.Length)
                            SettingsBS.PowerDialerTrunkAccessCode = strTrunkAccessCode
                        Catch
                        End Try
                    End If
                    strFlagValueAttempts = "POWERDIALERTRUNKACCESSDEFAULT="
                    If strLine.StartsWith(strFlagValueAttempts, StringComparison.OrdinalIgnoreCase) Then
                        bolFlagValueAttempts = True
                        Try
                            bolTrunkAccessDefault = clsGeneral.inv_yesno(strLine.Substring(strFlagValueAttempts.Length))
                            SettingsBS.PowerDialerTrunkAccessDefault = bolTrunkAccessDefault
                        Catch
                        End Try
                    End If
                    If bolFlagValueAttempts = False Then
                        ' Row format is phone,name,state,attempts,P,note, with trailing fields
                        ' optional. Example: "555,Smith,2,3,P,call back" gives phone 555, state
                        ' FAILED (2), 3 attempts, the current-position flag and the note text.
                        ' "555,Smith" gives state UNUSED and intFileAttempts attempts. Name and
                        ' note pass through prepareFromSend.
                        arrData = Split(strLine, ",")
                        Try
                            PowerDialerData = New clsPowerDialerData()
                            PowerDialerData.Phone = arrData(0)
                            If UBound(arrData) >= 1 Then PowerDialerData.Name = clsGeneral.prepareFromSend(arrData(1)) Else PowerDialerData.Name = ""
                            ' Val reads only a leading number, so a non-numeric state field gives
                            ' 0, which is UNUSED.
                            If UBound(arrData) >= 2 Then PowerDialerData.State = CType(Val(arrData(2)), enumPDState) Else PowerDialerData.State = enumPDState.UNUSED
                            If UBound(arrData) >= 3 Then PowerDialerData.Attempts = CType(Val(arrData(3)), Integer) Else PowerDialerData.Attempts = intFileAttempts
                            ' Only an exact "P" in the fifth field marks the row as the current
                            ' position.
                            If UBound(arrData) >= 4 Then If arrData(4) = "P" Then PowerDialerData.CurrentPosition = True
                            If UBound(arrData) >= 5 Then PowerDialerData.Note = clsGeneral.prepareFromSend(arrData(5)) Else PowerDialerData.Note = strFlag
                        Catch
                        End Try
                        PhoneBookData = Nothing
                        Try
                            ' A row with a phone number is looked up in the phonebooks. On a hit,
                            ' the local phonebook entry is kept for the row tag, and its name is
                            ' used only when the file gave none.
                            If Not PowerDialerData.Phone.Length <= 0 Then
                                PhoneBook = New AllPhoneBooks.strucPhonebook
                                If Books._Search(PowerDialerData.Phone, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, PhoneBook, "", False) = AllPhoneBooks.enumSearchResult.OK Then
                                    PhoneBookData = CType(PhoneBook.Data(AllPhoneBooks.enumPhoneBookType.LOCALPHONEBOOK), AllPhoneBooks.strucPhonebookData)
                                    If PowerDialerData.Name.Length = 0 Then
                                        PowerDialerData.Name = PhoneBookData.Name
                                    End If
                                End If
                            End If
                        Catch
                        End Try
                        ' The row is added even when the lookup fails, in which case PhoneBookData
                        ' stays Nothing.
                        PowerDialer_AddToGrid(PowerDialerData, PhoneBookData)
                    End If
                End If
            Loop
            If Not PropertiesWindow Is Nothing Then
                PropertiesWindow.PowerDialer_txtCampaign.Text = strCampaign.Trim
                PropertiesWindow.PowerDialer_txtTrunkAccess.Text = strTrunkAccessCode.Trim
                PropertiesWindow.PowerDialer_radTrunkAccess1.Checked = bolTrunkAccessDefault
            End If
            ' The campaign header is shown only when the name has non-blank text.
            If strCampaign.Trim.Length > 0 Then
                MainWindow.HeaderPowerDialer.TextLabel.Text = strCampaign
                CType(MainWindow.HeaderPowerDialer, Control).Visible = True
            Else
                CType(MainWindow.HeaderPowerDialer, Control).Visible = False
            End If
            MainWindow.PowerDialerHeaderTrunkAccessCode.Text = strTrunkAccessCode
            ' The Tag carries the default flag that PowerDialerDial and write_powerdialer read.
            MainWindow.PowerDialerHeaderTrunkAccessCode.Tag = bolTrunkAccessDefault
            Try
                Dim cscolor As Color
                ' Even rows get GUIColorList1 and odd rows GUIColorList2. The selection color is
                ' set to the same color, so selecting a row does not change its look.
                ' intFileRowcount is reused here as the row index.
                For intFileRowcount = 0 To MainWindow.PowerDialerGridView.RowCount - 1
                    If intFileRowcount Mod 2 = 0 Then cscolor = GUIColorList1 Else cscolor = GUIColorList2
                    MainWindow.PowerDialerGridView.Rows(intFileRowcount).DefaultCellStyle.BackColor = cscolor
                    For Each datCell In MainWindow.PowerDialerGridView.Rows(intFileRowcount).Cells
                        datCell.Style.SelectionBackColor = cscolor
                    Next
                Next
            Catch
            End Try
            MainWindow.PowerDialerGridView.BringToFront()
            MainWindow.PowerDialerGridView.Invalidate()
            MainWindow.PowerDialerGridView.Refresh()
            sr.Close()
        Catch exp As Exception
            ' Any failure while opening or reading is logged with the file name, and rows added
            ' before the failure stay in the grid.
            Try : log_add("FILE", "Reading PowerDialer " & strFilename & " failed: " & exp.Message) : Catch : End Try
        End Try
    End Sub
    ''' <summary>
    ''' Saves the grid to POWERDIALER.TXT in appPathData, overwriting the file. It writes the format
    ''' read_powerdialer reads: the three key lines first, then one comma-separated line per grid
    ''' row, joined with CR LF and not encrypted.
    ''' </summary>
    Public Sub write_powerdialer()
        Dim strContent As String = ""
        Dim SW As StreamWriter = Nothing
        Dim List As New ArrayList()
        ' One data object is reused for every row; each row sets every field that goes into the
        ' line.
        Dim PowerDialerData As New clsPowerDialerData
        Dim strLine As String = ""
        Dim strPDPosition As String = ""
        Try
            Try
                strLine = "PowerDialerCampaignName=" & MainWindow.HeaderPowerDialer.TextLabel.Text
                List.Add(strLine)
                strLine = "PowerDialerTrunkAccessCode=" & MainWindow.PowerDialerHeaderTrunkAccessCode.Text
                List.Add(strLine)
                strLine = "PowerDialerTrunkAccessDefault=" & clsGeneral.yesno(CInt(MainWindow.PowerDialerHeaderTrunkAccessCode.Tag))
                List.Add(strLine)
                strLine = ""
            Catch
            End Try
            For Each dgvrRow As DataGridViewRow In MainWindow.PowerDialerGridView.Rows
                ' A row that fails to convert is left out, and the other rows are still saved.
                Try
                    PowerDialerData.Phone = CType(dgvrRow.Cells(CInt(enumPDColumn.PHONE)).Value, String)
                    PowerDialerData.Name = clsGeneral.prepareToSend(CType(dgvrRow.Cells(CInt(enumPDColumn.NAME)).Value, String))
                    ' State is read back from its display text by getPDStateValue and written as
                    ' its number, so the Failed text is saved as 2.
                    PowerDialerData.State = getPDStateValue(CStr(dgvrRow.Cells(CInt(enumPDColumn.STATE)).Value))
                    PowerDialerData.Attempts = CType(Val(dgvrRow.Cells(CInt(enumPDColumn.ATTEMPT)).Value), Integer)
                    PowerDialerData.Note = clsGeneral.prepareToSend(CType(dgvrRow.Cells(CInt(enumPDColumn.NOTE)).Value, String))
                    ' Any image in the position column writes "P", so the marked row is restored
                    ' on the next read.
                    If dgvrRow.Cells(CInt(enumPDColumn.POSITIONPIC)).Value Is Nothing Then strPDPosition = "" Else strPDPosition = "P"
                    strLine = PowerDialerData.Phone & "," & PowerDialerData.Name & "," & CType(PowerDialerData.State, String) & "," & CType(PowerDialerData.Attempts, String) & "," & strPDPosition & "," & PowerDialerData.Note
                    List.Add(strLine)
                Catch
                End Try
            Next
            strContent = Strings.Join(List.ToArray, vbCrLf)
        Catch ex As Exception
            Try : log_add("FILE", "Could not create PowerDialer data to write: " & ex.Message) : Catch : End Try
        End Try
        Dim strFilename As String = "POWERDIALER.TXT"
        Try
            SW = New StreamWriter(appPathData & strFilename, False)
            SW.Write(strContent)
            SW.Close()
        Catch exp As Exception
            Try : log_add("FILE", "Could not save PowerDialer " & strFilename & " to disk." & exp.Message) : Catch : End Try
        End Try
        ' The writer is closed again here for the case where the write failed after the file was
        ' opened.
        Try
            If Not SW Is Nothing Then SW.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Moves the position marker. Out-of-range values go to row 0, so stepping past the last of 10
    ''' rows (position 10) returns to the first. All markers are cleared before one is set, because
    ''' getPDCurrentPosition takes the first marked row.
    ''' </summary>
    Public Sub setPDCurrentPosition(ByVal position As Integer)
        Try
            Dim datRow As DataGridViewRow
            If position > MainWindow.PowerDialerGridView.Rows.Count - 1 Then position = 0
            If position < 0 Then position = 0
            For Each datRow In MainWindow.PowerDialerGridView.Rows
                datRow.Cells(CInt(enumPDColumn.POSITIONPIC)).Value = Nothing
            Next
            MainWindow.PowerDialerGridView.Rows(position).Cells(CInt(enumPDColumn.POSITIONPIC)).Value = MainWindow.ImageListGeneral16.Images("RECORD")
            MainWindow.PowerDialerGridView.Rows(position).Cells(CInt(enumPDColumn.POSITIONPIC)).Selected = True
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The current position is the first row whose position cell holds a value; with no marked row,
    ''' or on error, it is row 0.
    ''' </summary>
    Public Function getPDCurrentPosition() As Integer
        Dim datRow As DataGridViewRow
        Try
            For Each datRow In MainWindow.PowerDialerGridView.Rows
                Try
                    If Not datRow.Cells(CInt(enumPDColumn.POSITIONPIC)).Value Is Nothing Then Return datRow.Index
                Catch
                End Try
            Next
        Catch
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Searches from the current row to the end for the first row in state UNUSED, INPROGRESS or
    ''' FAILED with more than 0 attempts left, marks and selects it and returns True. Rows before
    ''' the current one are not revisited. Example: with the marker on row 0 and rows DONE, FAILED
    ''' with 0 attempts, UNUSED with 2 attempts, row 2 is chosen. When no row qualifies, the timer
    ''' is stopped and False is returned.
    ''' </summary>
    Public Function gotoNextDialingPosition() As Boolean
        Dim i As Integer = 0
        Dim datCellState As DataGridViewComboBoxCell = Nothing
        Dim datRow As DataGridViewRow
        'First get current position
        i = getPDCurrentPosition()
        Try
            'Check all rows, search for the first row with state=not done
            For i = i To MainWindow.PowerDialerGridView.Rows.Count - 1
                Try
                    datRow = MainWindow.PowerDialerGridView.Rows(i)
                    ' BLOCKED and DONE rows are passed over in every case.
                    Select Case getPDStateValue(CStr(datRow.Cells(CInt(enumPDColumn.STATE)).Value))
                        Case enumPDState.UNUSED, enumPDState.INPROGRESS, enumPDState.FAILED
                            datCellState = Nothing
                            datCellState = CType(datRow.Cells(CInt(enumPDColumn.ATTEMPT)), DataGridViewComboBoxCell)
                            If Val(datCellState.Value) > 0 Then
                                setPDCurrentPosition(i)
                                datRow.Selected = True
                                Return True
                            End If
                    End Select
                Catch
                End Try
            Next
        Catch
        End Try
        'Stop the timer, since nothing more to dial
        PowerDialerTimerStop()
        Return False
    End Function
    ''' <summary>
    ''' Commits the note editor: its text goes to the cell held in PowerDialerNoteCell, and the
    ''' editor is hidden. The reference is then cleared, so a second call exits at the first check,
    ''' and all note cells are deselected.
    ''' </summary>
    Public Sub PDCloseAndSaveNoteTextBox()
        Try
            If MainWindow.PowerDialerNoteCell Is Nothing Then Exit Sub
            MainWindow.PowerDialerNoteCell.Value = MainWindow.PowerDialerNoteTextBox.Text
            MainWindow.PowerDialerNoteTextBox.Visible = False
            MainWindow.PowerDialerNoteTextBox.Invalidate()
            MainWindow.PowerDialerGridView.Invalidate()
            MainWindow.PowerDialerNoteCell = Nothing
            For Each datRow As DataGridViewRow In MainWindow.PowerDialerGridView.Rows
                datRow.Cells(CInt(enumPDColumn.NOTE)).Selected = False
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Handles one call event and then saves the grid with write_powerdialer. Rows in BLOCKED or
    ''' DONE are left alone. A row with attempts left whose normalized phone equals the normalized
    ''' caller number gets the call attached to its tag. Any row whose attached call has the same
    ''' call id then follows it: INPROGRESS while the call is not idle, DONE when it ended after
    ''' being connected, and FAILED with one attempt fewer when it ended otherwise.
    ''' </summary>
    Public Sub PowerDialer_UpdateGridState(ByVal Comm As AllCommunications.clsCommunication)
        '------------------------------
        '| Local Variables            |
        '------------------------------
        Dim strPhone As String
        Dim PowerDialerTagData As clsPowerDialerTag = Nothing
        Dim datComboBoxState As DataGridViewComboBoxCell = Nothing
        Dim datComboBoxAttempts As DataGridViewComboBoxCell = Nothing
        Try
            'Get Number
            strPhone = prepare_number(Comm.CallData.CTI_Caller, Nothing)
            For Each datRow As DataGridViewRow In MainWindow.PowerDialerGridView.Rows
                Try
                    Select Case getPDStateValue(CStr(datRow.Cells(CInt(enumPDColumn.STATE)).Value))
                        Case enumPDState.BLOCKED
                        Case enumPDState.DONE
                        Case Else
                            Dim intAttempt As Integer = 0
                            Try
                                ' An attempts value that cannot be converted counts as 0, so that
                                ' row does not take on a new call.
                                intAttempt = CInt(datRow.Cells(CInt(enumPDColumn.ATTEMPT)).Value)
                            Catch
                            End Try
                            Try
                                PowerDialerTagData = CType(datRow.Tag, clsPowerDialerTag)
                            Catch
                            End Try
                            If PowerDialerTagData Is Nothing Then PowerDialerTagData = New clsPowerDialerTag()
                            If intAttempt > 0 AndAlso prepare_number(CType(datRow.Cells(CInt(enumPDColumn.PHONE)).Value, String), Nothing) = strPhone Then
                                PowerDialerTagData.Comm = Comm
                                datRow.Tag = PowerDialerTagData
                            End If
                            ' A row whose tag holds no call cannot match and falls to the row's
                            ' Catch.
                            If Not PowerDialerTagData Is Nothing AndAlso PowerDialerTagData.Comm.CallData.CTI_CallID = Comm.CallData.CTI_CallID Then
                                datComboBoxState = CType(datRow.Cells(CInt(enumPDColumn.STATE)), DataGridViewComboBoxCell)
                                Select Case Comm.CallData.ConnectionState
                                    Case AllCommunications.enumConnectionState.Idle
                                        Select Case Comm.CallData.CTI_LastCallState
                                            Case AllCommunications.enumCallStates.Undefined
                                                'Do nothing - the call was never initiated, start dialing later (failed could not begin to dial)
                                            Case AllCommunications.enumCallStates.Connected
                                                'Call connected, mark as done, try go to next and dial (since call completed, remove data)
                                                datComboBoxState.Value = datComboBoxState.Items(enumPDState.DONE)
                                                Try : setPDCurrentPosition(getPDCurrentPosition() + 1) : gotoNextDialingPosition() : Catch : End Try
                                                ' In automatic mode the count-down to the next dial starts, unless Stop was
                                                ' pressed or no row is left (both set PowerDialerIsStopped).
                                                If SettingsBS.PowerDialerAutomatic And Not PowerDialerIsStopped Then PowerDialerTimerStart()
                                                ' Detaches the finished call from the row once it is
                                                ' marked DONE.
                                                PowerDialerTagData.Comm = Nothing
                                            Case Else
                                                ' Example: a row with 3 attempts whose call ends
                                                ' unconnected shows FAILED and 2. After three such
                                                ' calls it has 0, and gotoNextDialingPosition passes
                                                ' over it.
                                                datComboBoxState.Value = datComboBoxState.Items(enumPDState.FAILED)
                                                datComboBoxAttempts = CType(datRow.Cells(CInt(enumPDColumn.ATTEMPT)), DataGridViewComboBoxCell)
                                                intAttempt -= 1
                                                datComboBoxAttempts.Value = intAttempt.ToString
                                                'Try to go to next, and dial (even if the current gets failed, it may be possible that there are
                                                'entries left that still have time).
                                                Try : setPDCurrentPosition(getPDCurrentPosition() + 1) : gotoNextDialingPosition() : Catch : End Try
                                                If SettingsBS.PowerDialerAutomatic And Not PowerDialerIsStopped Then PowerDialerTimerStart()
                                        End Select
                                    Case Else
                                        ' Any connection state other than Idle shows the row as
                                        ' INPROGRESS.
                                        datComboBoxState.Value = datComboBoxState.Items(enumPDState.INPROGRESS)
                                End Select
                            End If
                    End Select
                Catch
                End Try
            Next
            ' Saving after every event keeps the file in step with the grid's states and attempts.
            write_powerdialer()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Appends one row. The combos are filled first so the STATE and ATTEMPT values match their
    ''' items. Each cell is then set in its own Try, so one failing cell is logged and the others
    ''' are still set. POSITION is 1-based, so the first row shows 1.
    ''' </summary>
    Public Sub PowerDialer_AddToGrid(ByVal PowerDialerData As clsPowerDialerData, Optional ByVal PhoneData As AllPhoneBooks.strucPhonebookData = Nothing)
        Dim PowerDialerTagData As New clsPowerDialerTag
        'Add row in gridview
        Dim rownumber As Integer = MainWindow.PowerDialerGridView.Rows.Add
        Dim datRow As DataGridViewRow = MainWindow.PowerDialerGridView.Rows(rownumber)
        Dim datCombo As DataGridViewComboBoxCell
        'Add selection cbo
        PowerDialer_FillCombo(datRow)
        'Assign values
        Try : datRow.Cells(CInt(enumPDColumn.POSITION)).Value = rownumber + 1 : Catch ex As Exception : log_add("FILE", "Powerdialer: error while assigning POSITION  " & ex.Message) : End Try
        Try : datRow.Cells(CInt(enumPDColumn.PHONE)).Value = PowerDialerData.Phone : Catch ex As Exception : log_add("FILE", "Powerdialer: error while assigning PHONE  " & ex.Message) : End Try
        Try : datRow.Cells(CInt(enumPDColumn.NAME)).Value = PowerDialerData.Name : Catch ex As Exception : log_add("FILE", "Powerdialer: error while assigning NAME  " & ex.Message) : End Try
        Try : datRow.Cells(CInt(enumPDColumn.NOTE)).Value = PowerDialerData.Note : Catch ex As Exception : log_add("FILE", "Powerdialer: error while assigning NOTE  " & ex.Message) : End Try
        Try
            ' The first row gets the marker, so a list always has a current position. A row loaded
            ' with CurrentPosition gets the marker instead, and row 0's marker is cleared.
            If rownumber = 0 Then
                Try
                    MainWindow.PowerDialerGridView.Rows(0).Cells(CInt(enumPDColumn.POSITIONPIC)).Value = MainWindow.ImageListGeneral16.Images("RECORD")
                Catch ex As Exception
                    log_add("FILE", "Powerdialer: error while assigning POSITIONPIC 1  " & ex.Message)
                End Try
            End If
            Try
                If PowerDialerData.CurrentPosition = True Then
                    datRow.Cells(CInt(enumPDColumn.POSITIONPIC)).Value = MainWindow.ImageListGeneral16.Images("RECORD")
                    MainWindow.PowerDialerGridView.Rows(0).Cells(CInt(enumPDColumn.POSITIONPIC)).Value = Nothing
                End If
            Catch ex As Exception
                log_add("FILE", "Powerdialer: error while assigning POSITIONPIC 2  " & ex.Message)
            End Try
        Catch
        End Try
        Try
            datCombo = CType(datRow.Cells(CInt(enumPDColumn.STATE)), DataGridViewComboBoxCell)
            ' The state number is used as the item index, which works because
            ' PowerDialer_FillCombo orders the items by enumPDState.
            datCombo.Value = datCombo.Items(CInt(PowerDialerData.State))
        Catch ex As Exception
            log_add("FILE", "Powerdialer: error while assigning STATE  " & ex.Message)
        End Try
        Try
            datCombo = CType(datRow.Cells(CInt(enumPDColumn.ATTEMPT)), DataGridViewComboBoxCell)
            ' Attempts are set as text to match the "0" to "99" items.
            datCombo.Value = PowerDialerData.Attempts.ToString
        Catch ex As Exception
            log_add("FILE", "Powerdialer: error while assigning ATTEMPT  " & ex.Message)
        End Try
        Try
            ' The tag keeps the phonebook data for PowerDialerDial; Comm is attached later by
            ' PowerDialer_UpdateGridState.
            PowerDialerTagData.PhoneData = PhoneData
            datRow.Tag = PowerDialerTagData
        Catch exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' State values are also the STATE combo item indexes and the numbers in the file's third
    ''' field, so renumbering them changes how saved lists load.
    ''' </summary>
    Public Enum enumPDState
        UNUSED = 0
        INPROGRESS = 1
        FAILED = 2
        BLOCKED = 3
        DONE = 4
    End Enum
    ''' <summary>
    ''' Cell indexes of the grid columns, used through CInt wherever cells are read or written; they
    ''' must match the grid's column order.
    ''' </summary>
    Public Enum enumPDColumn
        POSITION = 0
        POSITIONPIC = 1
        PHONE = 2
        NAME = 3
        STATE = 4
        ATTEMPT = 5
        STATEPIC = 6
        NOTE = 7
    End Enum
    ''' <summary>
    ''' Per-row data kept in the row's Tag.
    ''' </summary>
    Public Class clsPowerDialerTag
        ''' <summary>
        ''' The call this row currently follows, matched by call id in PowerDialer_UpdateGridState.
        ''' </summary>
        Public Comm As AllCommunications.clsCommunication = Nothing
        Public PhoneData As AllPhoneBooks.strucPhonebookData
    End Class
    ''' <summary>
    ''' One list entry, as read from or written to the file.
    ''' </summary>
    Public Class clsPowerDialerData
        Public Phone As String = ""
        Public Name As String = ""
        Public State As enumPDState = enumPDState.UNUSED
        Public Attempts As Integer = 0
        ''' <summary>
        ''' Set only by a "P" field when reading; write_powerdialer takes "P" from the grid's marker
        ''' instead.
        ''' </summary>
        Public CurrentPosition As Boolean = False
        Public Note As String = ""
        Public Function StateString() As String
            Return getPDStateString(State)
        End Function
    End Class
End Module
