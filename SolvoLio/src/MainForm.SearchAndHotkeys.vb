' Handles form events for loading Outlook address books, hotkeys, the dialer, speech selection and
' phonebook search. Progress reports from the Outlook address book worker drive the status bar and
' store each loaded book through Books. The next book is started from RunWorkerCompleted. Two
' hotkeys either copy the selected text and dial it or open a new message with it, or answer or
' clear the selected call. The connect button and the speech list resolve names to numbers through
' the Books searches and send DIAL, CLEAR or TRANSFER through Phone_Command. The search toolbar
' runs local and web phonebook searches into the result book.
Option Strict Off
Option Explicit On
Imports System.Windows
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
	
#Region "Form object define"
#End Region

#Region "Event handling  - Login / Logout - Outlook Address Book Backgroundworker"
    ''' <summary>
    ''' ProgressPercentage carries a code: -1 starts a book, -2 means its data arrived, -3 ends it
    ''' without data, and any other value is a bar position. UserState carries the book. Each
    ''' control update has its own Try, so a failing control does not stop the rest.
    ''' </summary>
    Private Sub OutlookAddressListBackGroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles OutlookAddressListBackGroundWorker.ProgressChanged
        Dim args As AllPhoneBooks.strucPhonebook
        Dim strm As String = ""
        Try
            ' When UserState is Nothing, strm stays empty and the label shows only the resource
            ' text.
            args = e.UserState
            If Not args Is Nothing Then
                strm = args.Name
            End If
            Select Case e.ProgressPercentage
                Case -1 'BEGIN
                    Try
                        ' Example: for a book named Contacts, the label reads resource 1044, a
                        ' space, then Contacts.
                        StatusProgressLabel.Text = arrRes(SettingsBS.resvar, 1044) & " " & strm
                        StatusProgressBar.Style = ProgressBarStyle.Blocks
                        StatusProgressLabel.Visible = True
                        StatusProgressBar.Visible = True
                        StatusProgressBar.Maximum = 100
                        StatusProgressBar.Value = 0
                    Catch
                    End Try

                Case -2
                    Try
                        ' On -2 the bar is filled and then hidden along with the label.
                        StatusProgressBar.Value = 100
                        StatusProgressLabel.Text = ""
                        StatusProgressBar.Visible = False
                        StatusProgressLabel.Visible = False
                    Catch
                    End Try
                Case -3
                    Try
                        ' On -3 the bar is reset to 0 instead of filled before being hidden.
                        StatusProgressBar.Value = 0
                        StatusProgressLabel.Text = ""
                        StatusProgressBar.Visible = False
                        StatusProgressLabel.Visible = False
                    Catch
                    End Try
                    ' Both -2 and -3 mark the book finished; the next book starts when the
                    ' worker has completed (RunWorkerCompleted), also when one returns nothing.
                    gStopSynchronization = False
                    args.OutlookAsychLoadFinshed = True
                Case Else 'NEXT OUTLOOK CONTACT
                    Try
                        ' The range 0 to 100 comes from the -1 case. A value outside it makes the
                        ' Value setter throw, and the empty Catch swallows that.
                        StatusProgressBar.Value = e.ProgressPercentage
                    Catch
                    End Try
            End Select
            ' The -2 case is checked again after the Select, so the bar is already hidden when the
            ' book is stored.
            If e.ProgressPercentage = -2 Then
                Dim NewOutlookBook As New AllPhoneBooks.strucPhonebook
                Try
                    gStopSynchronization = False
                    ' The stored book is found again by GUID. It gets the loaded data and fills
                    ' the grid, and it is written before being marked finished. The next book
                    ' starts once the worker has completed.
                    NewOutlookBook = Books.GetBookByGUID(args.GUID)
                    ' The data gathered by the worker replaces the data of the book held in Books,
                    ' so the grid and the write below see the loaded records.
                    NewOutlookBook.Data = args.Data

                    Books.FillDataGrid(NewOutlookBook)


                    Books.WriteBook(NewOutlookBook.GUID, Nothing)
                    NewOutlookBook.OutlookAsychLoadFinshed = True
                Catch ex As Exception
                    log_add("INTERN", "Error while creating new book in ProgressChanged: " & ex.Message)
                End Try
            End If

        Catch ex As Exception
            log_add("INTERN", "general error in ProgressChanged: " & ex.Message)
        End Try
    End Sub

    Private Sub OutlookAddressListBackGroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles OutlookAddressListBackGroundWorker.RunWorkerCompleted
        ' The next book starts only now: a loader reports its end more than once, and the worker
        ' is busy until it returns. A book whose loader failed without a report counts as done.
        gOLPhonebookWork.OutlookAsychLoadFinshed = True
        ' gStartUp is passed through unchanged to the call that picks and starts the next Outlook
        ' book.
        Books.AddAllOutlookBooksAsynchStart(gStartUp)
    End Sub


#End Region

#Region "Event handler - Hotkey"
    ''' <summary>
    ''' Reads the clipboard after sending a copy keystroke to the active window. A non-empty result
    ''' is dialed, or, when raised from the tray's new-communication item, split into recipients for
    ''' a new message.
    ''' </summary>
    Private Sub Hotkey1_HotkeyPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hotkey1.HotkeyPressed
        Dim clipboard_text As String = ""
        Dim last_clipboard_text As String = ""

        Try
            clipboard_text = Clipboard.GetText

            ' With no configured keystroke string, SendKeys sends "^c", which is Ctrl+C.
            If SettingsBS.hotkeyclipboardcharvar.Length < 1 Then
                SendKeys.SendWait("^c")
            Else
                SendKeys.SendWait(SettingsBS.hotkeyclipboardcharvar)
            End If
            ' DoEvents and the 100 ms pause give the other application time to place the copied
            ' text before the clipboard is read again.
            Application.DoEvents()
            Threading.Thread.Sleep(100)
            last_clipboard_text = Clipboard.GetText

            ' An empty clipboard after the copy ends the handler without any action.
            If last_clipboard_text.Length > 0 Then
                ' A Nothing sender means a direct call rather than a menu event, so the text is
                ' dialed at once.
                If sender Is Nothing Then
                    Dim Comm As AllCommunications.clsCommunication = Nothing
                    Phone_Command("DIAL", Comm, prepare_number(last_clipboard_text), "")
                    Exit Sub
                Else
                    Try
                        ' sender.name is late-bound under Option Strict Off. A sender without a
                        ' name member throws, and the Catch below then dials instead.
                        Select Case sender.name
                            Case Tray_NewCommunication.Name
                                Dim Book As New AllPhoneBooks.strucPhonebook
                                ' Example: "030 1;030 2,030 3" splits on semicolon, comma and
                                ' carriage return into three records, each with one number and no
                                ' name.
                                Dim del As String = ",;" & Chr(13)
                                Dim Numbers = last_clipboard_text.Split(del.ToCharArray)
                                Dim i As Integer
                                For i = 0 To UBound(Numbers, 1)
                                    Dim phbkDta As New AllPhoneBooks.strucPhonebookData
                                    phbkDta.Number = Numbers(i)
                                    Book.Data.Add(phbkDta)
                                Next
                                ' The recipient field is filled first. The message type comes from
                                ' the SMS setting, and anything other than SMS becomes instant
                                ' messaging. The button click then starts the new message.
                                PhoneRichTextTo_SetData(Book, Nothing, False)

                                If SettingsBS.NewCommType = enumNewCommType.SMS Then
                                    Select_NewCommunicationType(enumNewCommType.SMS)
                                Else
                                    Select_NewCommunicationType(enumNewCommType.InstantMessage)
                                End If
                                ToolStripSplitButtonCommunicationNew.PerformButtonClick()

                            Case Else
                                Dim Comm As AllCommunications.clsCommunication = Nothing
                                Phone_Command("DIAL", Comm, prepare_number(last_clipboard_text), "")
                                Exit Sub
                        End Select


                    Catch ex As Exception
                        ' Any failure in the tray branch falls back to dialing the whole clipboard
                        ' text.
                        Dim Comm As AllCommunications.clsCommunication = Nothing
                        Phone_Command("DIAL", Comm, prepare_number(last_clipboard_text), "")

                    End Try
                End If


            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Answers the selected communication while it is alerting and clears it in every other state.
    ''' With no selection, reading CallData throws and the empty Catch leaves everything unchanged.
    ''' </summary>
    Private Sub Hotkey2_HotkeyPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hotkey2.HotkeyPressed
        Dim Comm As AllCommunications.clsCommunication
        Dim w As AllCommunications.enumConnectionState


        Comm = Communications.GetSelected

        Try
            w = Comm.CallData.ConnectionState
            Select Case (w)
                Case AllCommunications.enumConnectionState.Alerting
                    Phone_Command("ANSWER", gDevice.Communications.GetSelected)
                Case Else
                    Phone_Command("CLEAR", gDevice.Communications.GetSelected)
            End Select

        Catch
        End Try
    End Sub
#End Region

#Region "Event handler - Main Dialer combo box"
    ''' <summary>
    ''' Splits the recipient field on semicolons and resolves each trimmed, non-empty entry to a
    ''' number. An entry that is already a phone number is used as is. Any other entry is searched
    ''' by name and number in the phonebooks.
    ''' </summary>
    Private Sub PhoneConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PhoneConnect.Click
        Dim PHBK As New AllPhoneBooks.strucPhonebook
        Dim PB As New AllPhoneBooks.strucPhonebookData
        Dim Number As String = ""
        Dim OutputValue As String = PhoneRichtTextTo.Text
        Dim Address As String
        Dim comm As AllCommunications.clsCommunication
        Dim Array() As String
        Dim separators As Char() = New Char(0) {}

        separators(0) = ";"c

        ' Example: "Smith; 030 5" gives "Smith", resolved by search, and "030 5", dialed directly.
        Array = OutputValue.Split(separators)

        Dim j As Integer
        For j = 0 To UBound(Array, 1)

            Address = Array(j).Trim
            If Address.Length > 0 Then
                If (clsGeneral.getAddresstype(Address) = clsGeneral.enumAddressType.Phonenumber) Then
                    Number = Address
                Else
                    Books._Search(Address, True, False, AllPhoneBooks.enumAnalysis.NameNumber, PHBK)
                    Select Case PHBK.Data.Count
                        ' No hit ends the whole handler, so entries after an unresolved one are
                        ' not dialed.
                        Case 0
                            Exit Sub
                        Case 1
                            ' The single hit is read at index 1.
                            PB = PHBK.Data(1)
                            Number = PB.Number
                        Case Else
                            ' With two or more hits, the unique phonebook string is tried, and
                            ' failing that the typed text is dialed, as the dial button does.
                            PB = Books.UniqueStringFrom(Address)
                            If PB.Number.Length > 0 Then Number = PB.Number Else Number = Address
                    End Select

                End If
                ' A number is dialed only while the combo shows its first item. For any other
                ' selection the resolved number is not used.
                Select Case PhoneNewCombo.Text
                    Case PhoneNewCombo.Items(0).ToString ' most recent call/sms
                        comm = Nothing
                        Phone_Command("DIAL", comm, Number)
                End Select
            End If
        Next


    End Sub
#End Region
    ''' <summary>
    ''' Stop and transfer entries act on the selected communication. Any other entry is appended to
    ''' the recipient field as underlined text. The field is then re-analysed, and when it started
    ''' empty and every part was recognised, the up button is triggered.
    ''' </summary>
    Private Sub SpeechListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeechListBox1.SelectedIndexChanged
        Dim V1 As String
        Dim V2 As Integer
        Dim selText As System.Collections.DictionaryEntry = New System.Collections.DictionaryEntry()
        Dim Txt As String
        Dim NewAddress As Boolean
        Try
            Dim R As Object
            Dim Comm As AllCommunications.clsCommunication
            With Me.SpeechListBox1
                If (.SelectedIndex) = -1 Then
                    Exit Sub
                End If
                R = .SelectedItem
                ' R is an Object compared with the settings strings by late binding, so the
                ' comparison is made on the item's text.
                If R = SettingsBS.SpeechStop Then
                    Try
                        Comm = gDevice.Communications.GetSelected

                        Phone_Command("CLEAR", Comm)
                    Catch
                    End Try

                ElseIf R = SettingsBS.SpeechTransfer Then
                    Try
                        Comm = gDevice.Communications.GetSelected


                        Phone_Command("TRANSFER", Comm)
                    Catch
                    End Try

                Else
                    Try
                        ' With the first combo item selected, the field is emptied so the spoken
                        ' entry replaces earlier recipients. NewAddress then becomes True below.
                        If PhoneNewCombo.Text = PhoneNewComboSelections(0) Then ' most recent call/sms
                            PhoneRichtTextTo.Clear()
                        End If

                    Catch
                    End Try


                    With PhoneRichtTextTo
                        Txt = .Text.Trim
                        If Txt.Length > 0 Then
                            ' Example: a field holding "Smith" gets a regular "; " and then an
                            ' underlined "Jones", giving "Smith; Jones". A field already ending in
                            ' ";" gets no extra separator.
                            If Not Txt.Substring(Txt.Length - 1, 1) = ";" Then
                                V2 = .TextLength
                                V1 = "; "
                                .AppendText(V1)
                                .Select(V2, V1.Length)
                                .SelectionColor = Drawing.Color.Black
                                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                            End If
                        Else
                            NewAddress = True
                        End If

                        ' The item text is read here, before SelectedIndex is reset further down.
                        V1 = Me.SpeechListBox1.SelectedItem

                        V2 = .TextLength

                        .AppendText(V1)
                        .Select(V2, V1.Length)
                        .SelectionColor = Drawing.Color.Black
                        .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Underline)

                    End With

                    Dim AllHighlighted As Boolean
                    ' Resetting to -1 lets the same item be chosen again. It also raises this
                    ' event again, which ends at the -1 check at the top.
                    .SelectedIndex = -1
                    Application.DoEvents()
                    ' RichTextAnalyse returns the re-coloured RTF and reports through
                    ' AllHighlighted whether every entry was recognised. The caret is then moved
                    ' to the end of the text.
                    PhoneRichtTextTo.Rtf = Books.RichTextAnalyse(PhoneRichtTextTo.Rtf, AllHighlighted)
                    PhoneRichtTextTo.SelectionStart = Len(PhoneRichtTextTo.Text)
                    Application.DoEvents()
                    Me.Phonebook_resolve_timer.Stop()
                    Try
                        ' The automatic step runs only for a field that was empty before this
                        ' selection and is now fully recognised.
                        If NewAddress Then
                            If AllHighlighted Then
                                If PhoneNewCombo.Text = PhoneNewComboSelections(0) Then ' most recent call/sms
                                    PhoneControlToolStrip_Up_Click(PhoneControlToolStrip_Up, Nothing)
                                End If

                            End If
                        End If
                    Catch
                    End Try
                End If
            End With
        Catch
        End Try
    End Sub
    Private Sub JournalView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles JournalView.MouseDown

        Dim h As ListViewHitTestInfo = Me.JournalView.HitTest(e.X, e.Y)

        Dim val As ListViewItem = h.Item
        If val Is Nothing Then
            Exit Sub
        End If


    End Sub
    Public Sub ToolStripSplitButtonGeneral_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tag is read late-bound as a checkable item. Trim removes the old padding before the new
        ' prefix is added, so repeated enter and leave events do not pile up leading spaces.
        If sender.tag.Checked = False Then
            sender.Text = GUIBlankoffset2 & sender.text.trim
        End If
    End Sub
    Public Sub ToolStripSplitButtonGeneral_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Tag.checked = True Then
            Exit Sub
        End If
        ' Checked buttons keep their text. Unchecked ones return to the GUIBlankoffset1 prefix.
        sender.Text = GUIBlankoffset1 & sender.text.trim
    End Sub
    Public Sub ToolStripSplitButtonGeneral_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub ToolStripPhonebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPhonebook.Click


    End Sub

    Private Sub ToolStripSplitButtonJournalFixed_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonJournalFixed.ButtonClick
        Select_MainPanel("JOURNAL")
    End Sub

    Private Sub ToolStripSplitButtonCommunicationFixed_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonCommunicationFixed.ButtonClick
        ' Each click flips the communications tab between expanded and collapsed.
        Communications.ExpandTab(Not Communications.Expanded)
    End Sub

    Private Sub ToolStripSplitTextSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitTextSearch.GotFocus

    End Sub
    Private Sub ToolStripSplitTextSearch_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripSplitTextSearch.KeyUp
        ' Typing first drops the placeholder look set for the hint text.
        ToolStripSplitTextSearch.ForeColor = GUIColorText1
        ToolStripSplitTextSearch.Font = MyFonts.FontNormal
        Try
            ' With immediate search every key release runs the search. Otherwise only Enter does.
            If Search_Immediate.Checked = True Then
                ToolStripSplitButtonSearchFixed.PerformButtonClick()
            ElseIf e.KeyCode = Keys.Enter Then
                ToolStripSplitButtonSearchFixed.PerformButtonClick()
            End If


        Catch
        End Try
    End Sub

    Private Sub ToolStripSplitTextSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitTextSearch.LostFocus
        ToolStripSplitPictureSearch.Visible = True
    End Sub

    Private Sub ToolStripSplitTextSearch_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitTextSearch.MouseEnter
        Try
            ' Resource 1020 is the hint shown in the empty box, so it is cleared when the mouse
            ' enters. Real text is instead selected, so typing replaces it.
            If ToolStripSplitTextSearch.Text.Trim = arrRes(SettingsBS.resvar, 1020) Then
                ToolStripSplitTextSearch.Text = ""
                ToolStripSplitTextSearch.ForeColor = GUIColorText1
                ToolStripSplitTextSearch.Font = MyFonts.FontNormal
            Else
                ToolStripSplitTextSearch.Focus()
                ToolStripSplitTextSearch.SelectAll()
                ToolStripSplitTextSearch.ScrollToCaret()
            End If
        Catch
        End Try

        ' The picture stays hidden while the box is in use, and LostFocus shows it again.
        ToolStripSplitPictureSearch.Visible = False

    End Sub

    ''' <summary>
    ''' Searches the result book locally, then starts a web search when a web book exists. The text
    ''' type picks the analysis: a phone number searches by number with analysis, and anything else
    ''' searches by name.
    ''' </summary>
    Private Sub ToolStripSplitButtonSearchFixed_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonSearchFixed.ButtonClick


        Dim Search As New AllPhoneBooks.strucPhonebook
        Dim SearchData As New AllPhoneBooks.strucPhonebookData

        Dim Analysis As AllPhoneBooks.enumAnalysis = AllPhoneBooks.enumAnalysis.NameNumber
        Dim ResultBook As AllPhoneBooks.strucPhonebook = Books.GetResultBook
        Dim Text As String = ToolStripSplitTextSearch.Text
        Select Case clsGeneral.getAddresstype(Text)
            Case clsGeneral.enumAddressType.Phonenumber
                Analysis = AllPhoneBooks.enumAnalysis.NumberWithAnalysis
                SearchData.Number = Text
            Case Else
                Analysis = AllPhoneBooks.enumAnalysis.Name
                SearchData.Name = Text
        End Select

        ' Under immediate search every keystroke searches, so only deliberate searches go into the
        ' autocomplete list.
        If Not Search_Immediate.Checked Then
            ToolStripSplitButtonSearchFixedAutoComplete.Add(Text)
        End If

        Dim FirstWebbook As AllPhoneBooks.strucPhonebook
        Try
            ' The in-string, match-case and best-match menu states go to _Search, which fills
            ' ResultBook. The omitted argument keeps its default.
            Books._Search(Text, Search_InString.Checked, Search_MatchCase.Checked, Analysis, ResultBook, , Search_BestMatch.Checked)
        Catch
        End Try

        Try
            PhonebookTabPages.CurrentPage = Books.GetResultBook.TabPage
        Catch
        End Try
        Books.SetNumberOfRecords(ResultBook)
        Try
            FirstWebbook = Nothing
            FirstWebbook = Books.GetFirstWebBook
            ' With a web book present, the local result tab stays in front only when it has hits.
            ' Otherwise the first web book tab is shown.
            If Not (FirstWebbook Is Nothing) Then
                Books.WebSearchStart(SearchData, Analysis)
                If ResultBook.Data.Count > 0 Then
                    PhonebookTabPages.CurrentPage = Books.GetResultBook.TabPage
                Else
                    PhonebookTabPages.CurrentPage = FirstWebbook.TabPage
                End If
            Else
                PhonebookTabPages.CurrentPage = Books.GetResultBook.TabPage
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Toggles the phonebook tool strip items from index 1 upward, leaving item 0 alone. If any of
    ''' them is visible, all are hidden. Otherwise only items whose book is Active are shown.
    ''' Books.Expanded records the new state.
    ''' </summary>
    Private Sub ToolStripSplitButtonPhonebookFixed_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonPhonebookFixed.ButtonClick
        Dim i As Integer
        Dim x As ToolStripItem
        Dim b As AllPhoneBooks.strucPhonebook
        Dim z As Boolean
        For i = ToolStripPhonebook.Items.Count - 1 To 1 Step -1
            x = ToolStripPhonebook.Items(i)
            If x.Visible Then
                z = True
            End If
        Next
        Books.Expanded = Not z
        For i = ToolStripPhonebook.Items.Count - 1 To 1 Step -1
            x = ToolStripPhonebook.Items(i)
            b = Books.GetBookByToolStripItem(x)
            If z Then
                x.Visible = False
            Else
                b = Books.GetBookByToolStripItem(x)
                If b.Active Then x.Visible = True
            End If
        Next


    End Sub
    Private Sub PhonebookEditClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhonebookEditClose.Click
        ' The flag stays set while panels are resized below and is cleared at the end.
        DonNotExecutePainEvent = True
        Try
            PhonebookPanel2Edit.Visible = False
        Catch
        End Try

        Try
            Dim PowerDialer As Integer

            ' The power dialer returns only when the feature bit is set and its menu item is
            ' checked. Example: with the feature bit clear the And gives 0, so PowerDialer is 0.
            If (SettingsBS.Feature And EnumFeature.POWERDIALER) = 0 Then
                PowerDialer = 0
            ElseIf View_IntegratePowerDialer.Checked = 0 Then
                PowerDialer = 0
            Else
                PowerDialer = 1
            End If

            If PowerDialer Then
                ' A MaximumSize of 0,0 removes the height cap, so the stored splitter height can
                ' be applied. Otherwise the maximum is pinned to the minimum, which keeps PanelM2
                ' at its smallest height.
                PanelM2.MaximumSize = New System.Drawing.Size(0, 0)
                MainWindow.PanelM2.Height = SettingsBS.PowerDialerSplitterBar
                PowerDialerPanel.Visible = True
                MainWindow.PanelM2.Invalidate()

            Else
                PanelM2.MaximumSize = PanelM2.MinimumSize
            End If
            If PowerDialerPanel.Visible Then

            End If
        Catch
        End Try
        ' Once the edit panel closes, the user data editor stops listening for server events.
        UserDataEdit.UnRegisterForBSServerEvents()
        DonNotExecutePainEvent = False

    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Dim a As String = e.ClickedItem.Name
        Dim b As String = e.ClickedItem.Name
        sender.refresh()

    End Sub
End Class
