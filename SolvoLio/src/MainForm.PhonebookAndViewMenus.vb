' Handles the main form's popup menus for the phonebook, the view settings and the buddy list. The
' phonebook handler first gathers its context: the clicked item's name, the selected book, the
' selected rows' data and a semicolon-joined list of their e-mail addresses. It then dispatches on
' the item name to open, add, delete, edit or show, dial, SMS, e-mail, properties, synchronize, or
' copy/move entries. Copy/move items have no fixed name and reach the Case Else branch carrying
' the target book's GUID in their Tag. The view handler toggles checked items and pushes them into
' settings, and the buddy-list handler clears the tree selection when its menu closes. Option
' Strict Off permits the late-bound Tag access and implicit Tag conversions used below.
Option Strict Off

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Popup menu show/hide (ContextMenuStrip)"

    ''' <summary>
    ''' Each step sits in its own Try, so a failed context lookup (for example, no selected row)
    ''' leaves the variables at their defaults and dispatch still runs. The outer Try swallows
    ''' whatever escapes a case.
    ''' </summary>
    Private Sub ContextMenuStripPhonebook_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripPhonebook.ItemClicked
        Dim book2 As AllPhoneBooks.strucPhonebook
        Dim phonebookDataPhone As AllPhoneBooks.strucPhonebookData = Nothing
        Dim tagPhonebook As AllPhoneBooks.strucPhonebook = Nothing
        Dim tagButton As strucButtonTag
        Dim lv As New System.Windows.Forms.ListView
        Dim i As Integer
        Dim nam As String = ""
        Dim tbooks As New AllPhoneBooks.strucPhonebook
        Dim arr As New ArrayList
        Dim strMail As String = ""

        Try
            Try
                ' If the clicked item's name cannot be read, nam keeps its initial value.
                nam = e.ClickedItem.Name
            Catch
            End Try

            ' tagPhonebook is assigned before the row lookup. With nothing selected, Item(0)
            ' throws, phonebookDataPhone stays Nothing, and the selected book is still known.
            Try
                '----- Prüfen, welches Buch aktiv ist
                tagPhonebook = modApplication.Books.GetSelected
                '----- Prüfen, ob irgendetwas markiert ist
                phonebookDataPhone = CType(tagPhonebook.DataGrid.SelectedRows.Item(0).Tag, AllPhoneBooks.strucPhonebookData)
            Catch ex As Exception
            End Try

            Try
                ' This loop overwrites phonebookDataPhone on every row, so later cases see the
                ' last enumerated selected row rather than SelectedRows(0). For example, rows with
                ' a@x and b@y give strMail "a@x;b@y".
                For Each rows As DataGridViewRow In tagPhonebook.DataGrid.SelectedRows
                    phonebookDataPhone = rows.Tag
                    arr.Add(phonebookDataPhone.Email)
                Next
                ' With no selected rows the array is empty and strMail ends up empty.
                strMail = Join(arr.ToArray, ";")
                If arr.Count >= 1 Then
                    strMail = Join(arr.ToArray, ";")
                End If
            Catch
            End Try

            '----- Aufruf
            Select Case nam
                ' Switches to the tab of the book that owns the selected entry, found through the
                ' entry's PhoneBookGUID.
                Case Phonebook_Label1.Name
                    modApplication.MainWindow.PhonebookTabPages.CurrentPage = modApplication.Books.GetBookByGUID(phonebookDataPhone.PhoneBookGUID).TabPage
                Case Phonebook_AddEntry.Name
                    ' Only one entry can be in the edit panel at a time; while it is visible, the
                    ' add request is refused with a beep.
                    If PhonebookPanel2Edit.Visible Then
                        '----- wenn noch ein Eintrag im Editmode ist...
                        Beep()
                        Exit Sub
                    End If

                    '----- einen neuen leeren Eintrag erzeugen
                    Try
                        ' The blank entry is bound to the currently selected book's GUID before it
                        ' is loaded into the card, which ties it to that book.
                        Dim cn As AllPhoneBooks.strucPhonebookData = Nothing
                        cn = New AllPhoneBooks.strucPhonebookData
                        cn.PhoneBookGUID = modApplication.Books.GetSelected.GUID
                        UserDataEdit.FillWithData(cn, True)
                        UserDataEdit.OpenInPhonebookVisible = False
                        UserDataEdit.AddToPhonebookVisible = False
                    Catch
                    End Try

                    PowerDialerPanel.Visible = False
                    ' A width of 0 in MaximumSize leaves the width unlimited. The height is capped
                    ' at the editor plus its toolbar, then Height is set to that cap so the panel
                    ' opens fully.
                    PanelM2.MaximumSize = New Size(0, UserDataEdit.Height + PhonebookEditToolStrip.Height)
                    PanelM2.Height = PanelM2.MaximumSize.Height

                    PhonebookPanel2Edit.Visible = True
                    UserDataEdit.Parent = PhonebookPanel2Edit
                    UserDataEdit.AllowedEdit = True
                    UserDataEdit.TabStop = True
                    PhonebookEditToolStrip.Dock = DockStyle.Bottom
                    PhonebookEditButtonSaveClose.Visible = True
                    Try
                        PhonebookPanel2Edit.Focus()
                        UserDataEdit.Focus()
                        UserDataEdit.txtName.Focus()
                    Catch
                    End Try
                    ' Deselecting all grid rows leaves no existing entry highlighted while the new
                    ' blank card is being edited.
                    Try
                        Dim rw As DataGridViewRow
                        For Each rw In tagPhonebook.DataGrid.SelectedRows
                            rw.Selected = False
                        Next
                    Catch
                    End Try
                Case Phonebook_DeleteEntry.Name
                    Try
                        Dim sLog As String = ""
                        ' The array is sized to the selected-row count; with zero rows, the upper
                        ' bound of -1 yields an empty array.
                        Dim dd() As AllPhoneBooks.strucPhonebookData = _
                            New AllPhoneBooks.strucPhonebookData(tagPhonebook.DataGrid.SelectedRows.Count - 1) {}
                        Dim k As Integer = 0
                        Dim row As DataGridViewRow
                        For Each row In tagPhonebook.DataGrid.SelectedRows
                            dd(k) = CType(row.Tag, AllPhoneBooks.strucPhonebookData)
                            ' The confirmation text lists at most ten entries. For k from 0 to 9
                            ' the entry is appended, and at k = 10 "..." is appended once, so 12
                            ' selected rows show ten names followed by "...".
                            If k < 10 Then
                                If sLog.Length > 0 Then sLog += ", "
                                sLog += modApplication.Books.UniqueStringTo(dd(k))
                            End If
                            If k = 10 Then
                                sLog += "..."
                            End If
                            k += 1
                        Next
                        ContextMenuStripPhonebook.SendToBack()
                        ' The localized prompt's "xx1" placeholder is replaced by the entry list.
                        ' RemoveData runs only when the user answers OK.
                        If MsgBox(arrRes(SettingsBS.resvar, 487).Replace("xx1", sLog), MsgBoxStyle.OkCancel, ApplicationName) = MsgBoxResult.Ok Then
                            modApplication.Books.RemoveData(dd)
                        End If
                    Catch ex As Exception
                        log_add("FILE", "Error while deleting contact(s). " & ex.Message)
                    End Try
                ' The literal "AutomaticEdit" shares this path and stays editable, because only
                ' Phonebook_ShowEntry turns AllowedEdit off.
                Case Phonebook_EditEntry.Name, _
                     Phonebook_ShowEntry.Name, _
                     "AutomaticEdit"
                    '----- Daten anzeigen
                    '----- prüfen, welcher Eintrag markiert ist
                    Try
                        modApplication.MainWindow.PhonebookTabPages.CurrentPage = modApplication.Books.GetBookByGUID(phonebookDataPhone.PhoneBookGUID).TabPage
                    Catch
                    End Try
                    Try
                        UserDataEdit.FillWithData(phonebookDataPhone, True)
                        UserDataEdit.OpenInPhonebookVisible = False
                        UserDataEdit.AddToPhonebookVisible = False
                        '----- disable Info LED on EditCard-Screen
                        UserDataEdit.Info.Enabled = False
                    Catch
                    End Try
                    ' AllowedEdit defaults to True here, and only the show item sets it to False.
                    ' The save and remove buttons follow that flag.
                    UserDataEdit.AllowedEdit = True
                    If nam = Phonebook_EditEntry.Name Then UserDataEdit.AllowedEdit = True
                    If nam = Phonebook_ShowEntry.Name Then UserDataEdit.AllowedEdit = False
                    If UserDataEdit.AllowedEdit Then
                        PhonebookEditButtonSaveClose.Visible = True
                        PhonebookEditButtonRemove.Visible = True
                    Else
                        PhonebookEditButtonSaveClose.Visible = False
                        PhonebookEditButtonRemove.Visible = False
                    End If
                    UserDataEdit.OpenInPhonebookVisible = False

                    ' The panel layout is applied only when the panel is hidden. If it is already
                    ' open, the card is just refilled in place with the new entry.
                    If Not PhonebookPanel2Edit.Visible Then
                        PowerDialerPanel.Visible = False
                        PanelM2.MaximumSize = New Size(0, UserDataEdit.Height + PhonebookEditToolStrip.Height)
                        PanelM2.Height = PanelM2.MaximumSize.Height
                        PhonebookEditToolStrip.Dock = DockStyle.Bottom
                        PhonebookPanel2Edit.Visible = True
                        UserDataEdit.Parent = PhonebookPanel2Edit
                        Try
                            PhonebookPanel2Edit.Focus()
                            UserDataEdit.Focus()
                            UserDataEdit.txtName.Focus()
                        Catch
                        End Try
                    End If
                    ' Server-event registration is dropped and re-made with Nothing every time an
                    ' entry is shown, whether or not the panel was already open.
                    UserDataEdit.UnRegisterForBSServerEvents()
                    UserDataEdit.RegisterForBSServerEvents(Nothing)
                    Try
                    Catch
                    End Try

                Case Phonebook_Dial.Name
                    ' The first selected row is read again here because the e-mail loop left the
                    ' last enumerated row in phonebookDataPhone. With no selection this throws,
                    ' and the outer Try ends the handler.
                    phonebookDataPhone = CType(tagPhonebook.DataGrid.SelectedRows.Item(0).Tag, AllPhoneBooks.strucPhonebookData)

                    PhoneRichTextTo_SetData(Nothing, phonebookDataPhone, False)
                    ' Presets the new-communication combo to its first configured selection before
                    ' the phone control is triggered.
                    PhoneNewCombo.Text = modApplication.PhoneNewComboSelections(0)
                    PhoneControlToolStrip_Up_Click(Nothing, Nothing)

                Case Phonebook_SMS.Name
                    Dim row As DataGridViewRow
                    ' All selected entries are gathered into a temporary book so they are passed
                    ' to the recipient field together.
                    For Each row In tagPhonebook.DataGrid.SelectedRows
                        phonebookDataPhone = CType(row.Tag, AllPhoneBooks.strucPhonebookData)
                        tbooks.Data.Add(phonebookDataPhone)
                    Next
                    PhoneRichTextTo_SetData(tbooks, Nothing, False)
                    ' NewCommType is set to SMS just before it is tested, so the SMS branch is
                    ' always the one taken.
                    SolvoLio.modApplication.SettingsBS.NewCommType = enumNewCommType.SMS

                    If SolvoLio.modApplication.SettingsBS.NewCommType = enumNewCommType.SMS Then
                        Select_NewCommunicationType(enumNewCommType.SMS)
                    Else
                        Select_NewCommunicationType(enumNewCommType.InstantMessage)
                    End If

                    CommTabPages.CurrentPage = CommTabPages.TabPages(0)
                    ' Shows the first communication tab, then simulates a click on the
                    ' communication toolbar item.
                    PerformItemClick(ToolStrip3Communication)

                Case Phonebook_Email.Name
                    '----- Auswahl e-mailen
                    Try
                        ' The mailto URI is handed to the shell's default mail handler with all
                        ' selected addresses. With an empty selection it is a bare "mailto:".
                        Process.Start("mailto:" & strMail)
                    Catch
                    End Try

                Case Phonebook_Properties.Name
                    '----- Properties öffnen (repeated by entries in the ContextMenuStripLists!)
                    Me.Cursor = Cursors.WaitCursor
                    OpenPropertiesWindow()
                    PropertiesWindow.SelectNodeWithTag("PHONEBOOK")
                    '----- Select
                    Try
                        For Each xxlitem As ListViewItem In PropertiesWindow.Phonebook_lviewPhonebooks.Items
                            Try
                                ' Tag.guid is late-bound. An item whose Tag lacks it throws and is
                                ' skipped by the inner Catch, and the first matching book is
                                ' selected.
                                If xxlitem.Tag.guid = modApplication.Books.GetSelected.GUID Then
                                    xxlitem.Selected = True
                                    Exit For
                                End If
                            Catch
                            End Try
                        Next
                        PropertiesWindow.Phonebook_lviewPhonebooks.Focus()
                    Catch
                    End Try
                    Me.Cursor = Cursors.Default
                    Exit Sub

                '--------------------------------------

                Case Phonebook_Synchronize.Name
                    '----- neu synchronisieren
                    Select Case tagPhonebook.DataSource
                        ' The queue of books to initialize is cleared, so only this book is
                        ' reloaded. Its load-finished flag is reset and the asynchronous loader is
                        ' started.
                        Case AllPhoneBooks.enumDataSource.OUTLOOK_CALENDAR, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_CONTACTS, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_INBOX, _
                             AllPhoneBooks.enumDataSource.GOOGLE_CONTACTS, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_TASKS, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_JOURNAL, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_SENTITEMS, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_DRAFTS, _
                             AllPhoneBooks.enumDataSource.OUTLOOK_UNREADS, _
                             AllPhoneBooks.enumDataSource.LDAP_AD
                            Try
                                Try
                                    colPhonebooksToBeInitialize.Clear()
                                Catch
                                End Try
                                tagPhonebook.OutlookAsychLoadFinshed = False
                                colPhonebooksToBeInitialize.Add(tagPhonebook)
                                modApplication.Books.AddAllOutlookBooksAsynchStart(False)
                            Catch
                            End Try

                        ' A local XML book is re-read synchronously, and its grid is refilled
                        ' right away.
                        Case AllPhoneBooks.enumDataSource.LOCAL_XML
                            modApplication.Books.ReadBook(tagPhonebook.GUID)
                            modApplication.Books.FillDataGrid(tagPhonebook)
                        ' Server-backed books are refreshed by starting a server request, central
                        ' or internal according to the data source.
                        Case AllPhoneBooks.enumDataSource.POLYBASE
                            Start_PhonebookServerRequest_Central()
                        Case AllPhoneBooks.enumDataSource.POLYBASEINTERN
                            Start_PhonebookServerRequest_Intern()
                    End Select

                '--------------------------------------

                Case Else
                    ' Copy/move submenu items carry the target book GUID in Tag. An empty or
                    ' unconvertible Tag ends the handler without changes.
                    Dim strGUID As String
                    Try
                        strGUID = CStr(e.ClickedItem.Tag)
                        If strGUID.Length < 1 Then Exit Sub
                    Catch
                        Exit Sub
                    End Try
                    Try
                        Dim bCopy As Boolean = False
                        Dim isAlteredToBook As Boolean = False
                        Dim isAltered As Boolean = False
                        ' Items under Phonebook_Copy copy the entries; items under any other owner
                        ' move them.
                        If e.ClickedItem.OwnerItem.Name = Phonebook_Copy.Name Then bCopy = True

                        '----- Auswahl kopieren/verschieben
                        book2 = modApplication.Books.GetBookByGUID(strGUID)
                        ' The loop runs backward so that RemoveAt on a move doesn't shift rows not
                        ' yet visited. For example, with rows 2 and 4 selected, removing 4 first
                        ' leaves row 2 at index 2.
                        For i = tagPhonebook.DataGrid.Rows.Count - 1 To 0 Step -1
                            Try
                                Dim row As DataGridViewRow = tagPhonebook.DataGrid.Rows(i)
                                If row.Selected Then
                                    phonebookDataPhone = New AllPhoneBooks.strucPhonebookData
                                    ' The row data goes through clsGeneral.ObjectCopy before it is
                                    ' added. A copy gets a fresh GUID as ID, while a move keeps
                                    ' the original ID.
                                    phonebookDataPhone = CType(clsGeneral.ObjectCopy(row.Tag), AllPhoneBooks.strucPhonebookData)
                                    If bCopy Then
                                        phonebookDataPhone.ID = Guid.NewGuid.ToString
                                    End If
                                    book2.AddPhoneData(phonebookDataPhone)
                                    isAlteredToBook = True
                                    If Not bCopy Then
                                        tagPhonebook.DataGrid.Rows.RemoveAt(i)
                                        isAltered = True
                                    End If
                                End If
                            Catch
                            End Try
                        Next
                        ' Each book is written once after the loop, and only if rows were added to
                        ' it or removed from it.
                        If isAlteredToBook Then
                            modApplication.Books.WriteBook(book2.GUID, Nothing)
                        End If
                        If isAltered Then
                            modApplication.Books.WriteBook(tagPhonebook.GUID, Nothing)
                        End If
                    Catch
                    End Try
            End Select
        Catch
        End Try

    End Sub

    Private Sub ContextMenuStripView_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripView.ItemClicked
        ' Unlike the phonebook handler, the name is read without a guard, so a failure here
        ' propagates.
        Dim nam As String = e.ClickedItem.Name
        If nam = View_BuddyVisible.Name Then
            '----- Buddy Before/After anpassen
            BuddyField_Visible(Not View_BuddyVisible.Checked)

        ElseIf nam = View_VolumeVisible.Name Then
            '----- Lautstärke-Regelung anpassen
            View_VolumeVisible.Checked = Not View_VolumeVisible.Checked
            ' The volume selector follows the check state, while the up and down buttons are
            ' always hidden by this toggle.
            StatusVolumeSelect.Visible = View_VolumeVisible.Checked
            StatusVolumeUp.Visible = False
            StatusVolumeDown.Visible = False
            ' The new state is stored in settings, the PBX-specific parameters are reapplied, and
            ' the settings are written out with write_ini.
            SettingsBS.volumecontrolvar = View_VolumeVisible.Checked
            SetPBXspecificParameters(SettingsBS.strPBX)
            write_ini(False)

        ElseIf nam = View_ACDVisible.Name Then
            ' The ACD toggle updates settings and reapplies the PBX parameters, but unlike the
            ' volume branch it does not call write_ini.
            View_ACDVisible.Checked = Not View_ACDVisible.Checked
            SettingsBS.ACDvisiblevar = View_ACDVisible.Checked
            SetPBXspecificParameters(SettingsBS.strPBX)
        End If

    End Sub

    Private Sub ContextMenuStripBuddylist_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles ContextMenuStripBuddylist.Closed
        Try
            ' Closing the buddy-list menu clears the tree's selected node. Any failure is ignored.
            BuddyTreeView.SelectedNode = Nothing
        Catch
        End Try
    End Sub

#End Region

End Class
