Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commands of the journal's context menu (also reached through PerformClick from the grid's
    ''' double click and Delete key). The entry is the first selected row. The menu items carry no
    ''' Name, so they are told apart by reference; the header lines, the phone-book entries (own
    ''' Click handlers) and the submenus (Copy, Filter, Export: own handlers) do nothing here.
    ''' </summary>
    Private Sub ContextMenuStripJournal_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripJournal.ItemClicked
        Dim JournalTag As modJournal.clsJournalTag = Nothing
        Dim PhoneData As AllPhoneBooks.strucPhonebookData = Nothing

        Try
            JournalTag = CType(JournalGridView.SelectedRows(0).Tag, modJournal.clsJournalTag)
            PhoneData = JournalTag.PhoneData
            ' Without a phone-book entry the journal's name and number stand for it.
            If PhoneData Is Nothing Then
                PhoneData = New AllPhoneBooks.strucPhonebookData
                PhoneData.Name = JournalTag.JournalData.Name
                PhoneData.Number = JournalTag.JournalData.Number
            End If
        Catch
        End Try

        Try
            Select Case True
                Case e.ClickedItem Is CMS_Journal_Dial, e.ClickedItem Is CMS_Journal_MessDial
                    If PhoneData Is Nothing OrElse PhoneData.Number.Length = 0 Then Exit Sub
                    ContextMenuStripJournal.Close()
                    Phone_Command("DIAL", Nothing, prepare_number(PhoneData.Number, PhoneData), PhoneData, Nothing)

                Case e.ClickedItem Is CMS_Journal_NewCommunication, e.ClickedItem Is CMS_Journal_MessReply
                    If PhoneData Is Nothing Then Exit Sub
                    ContextMenuStripJournal.Close()
                    PhoneRichTextTo_SetData(Nothing, PhoneData, False)
                    ToolStripSplitButtonCommunicationNew.PerformButtonClick()

                Case e.ClickedItem Is CMS_Journal_Delete
                    ContextMenuStripJournal.Close()
                    Journal_DeleteSelectedItemsInGrid()

                Case e.ClickedItem Is CMS_Journal_DeleteAll
                    ContextMenuStripJournal.Close()
                    Journal_DeleteSelectedItemsInGrid(True)

                ' How voice messages are played: on the phone, on this computer's device, or
                ' from the file (the same mapping as Start_OtherParameters shows).
                Case e.ClickedItem Is CMS_Journal_VoicePlaySelect1
                    SettingsBS.messageplaytypevar = enumPlay.phoneplay
                Case e.ClickedItem Is CMS_Journal_VoicePlaySelect2
                    SettingsBS.messageplaytypevar = enumPlay.deviceplay
                Case e.ClickedItem Is CMS_Journal_VoicePlaySelect3
                    SettingsBS.messageplaytypevar = enumPlay.fileplay
            End Select

            CMS_Journal_VoicePlaySelect1.Checked = (SettingsBS.messageplaytypevar = enumPlay.phoneplay)
            CMS_Journal_VoicePlaySelect2.Checked = (SettingsBS.messageplaytypevar = enumPlay.deviceplay)
            CMS_Journal_VoicePlaySelect3.Checked = (SettingsBS.messageplaytypevar = enumPlay.fileplay)
        Catch ex As Exception
            log_add("INTERN", "Journal menu: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the text of the new-communication panel (PhoneSMSText) as SMS to every recipient in
    ''' PhoneRichtTextTo (";"-separated), in one SMS communication tab. Each recipient is resolved
    ''' as the Up button does: one phone-book hit, else a unique phone-book string, else the typed
    ''' number.
    ''' </summary>
    Private Sub PhoneControlToolStrip_SendSMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_SendSMS.Click
        Dim SMSComm As AllCommunications.clsCommunication = Nothing
        Dim myPhonebook As AllPhoneBooks.strucPhonebook
        Dim PhoneData As AllPhoneBooks.strucPhonebookData
        Dim strText As String = PhoneSMSText.Text
        Dim strRecipient As String

        If strText.Trim.Length = 0 Then Exit Sub

        For Each strRecipient In PhoneRichtTextTo.Text.Split(";"c)
            Try
                strRecipient = strRecipient.Trim
                If strRecipient.Length > 0 Then
                    myPhonebook = New AllPhoneBooks.strucPhonebook
                    Books._Search(strRecipient, True, False, AllPhoneBooks.enumAnalysis.NameNumber, myPhonebook, "", False)
                    If myPhonebook.Data.Count = 1 Then
                        PhoneData = DirectCast(myPhonebook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
                    Else
                        PhoneData = Books.UniqueStringFrom(strRecipient)
                        If PhoneData Is Nothing OrElse PhoneData.Number.Length = 0 Then
                            PhoneData = New AllPhoneBooks.strucPhonebookData
                            PhoneData.Number = strRecipient
                        End If
                    End If

                    ' One tab for all recipients, made on the first one.
                    If SMSComm Is Nothing Then
                        SMSComm = New AllCommunications.clsCommunication
                        SMSComm.CommTyp = AllCommunications.enumCommTyp.SMS
                        Communications.AddCommunication(SMSComm)
                        SMSComm.Tab.Text = "SMS"
                    End If
                    SMSSendToServer(SMSComm, PhoneData, strText)
                End If
            Catch ex As Exception
                log_add("SMS", "Could not send SMS to " & strRecipient & ": " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Puts the phone-book and journal context-menu items and the phone-book edit card's strip
    ''' (fields of MainForm.New.vb) into place. ContextMenuStripPhonebook_ItemClicked and
    ''' PhonebookEditToolStrip_ItemClicked tell their items apart by Name, so these get their field
    ''' names; the book items of the Copy and Move submenus (FillPhonebooksDropDownCopyMove) go to the
    ''' same handler. The journal menu itself is refilled on every opening; its Copy, Export and
    ''' Filter submenus hold their items from here (Filter in the order of SettingsBS.JournalFilter).
    ''' The edit card (UserDataEdit, put in by its callers) sits with its strip in PhonebookPanel2Edit
    ''' in PanelM2, hidden until an entry is added, edited or shown.
    ''' </summary>
    Private Sub ContextMenus_Create()
        Try
            Dim PhonebookItems() As ToolStripItem = {Phonebook_Label1, Phonebook_Label1Separator, Phonebook_AddEntry, Phonebook_EditEntry, Phonebook_ShowEntry, Phonebook_DeleteEntry, _
                                                     Phonebook_Dial, Phonebook_SMS, Phonebook_Email, Phonebook_CopyMove, Phonebook_Synchronize, Phonebook_Properties}
            Dim PhonebookNames() As String = {"Phonebook_Label1", "Phonebook_Label1Separator", "Phonebook_AddEntry", "Phonebook_EditEntry", "Phonebook_ShowEntry", "Phonebook_DeleteEntry", _
                                              "Phonebook_Dial", "Phonebook_SMS", "Phonebook_Email", "Phonebook_CopyMove", "Phonebook_Synchronize", "Phonebook_Properties"}
            For i As Integer = 0 To PhonebookItems.Length - 1
                PhonebookItems(i).Name = PhonebookNames(i)
            Next
            Phonebook_Copy.Name = "Phonebook_Copy"
            Phonebook_Move.Name = "Phonebook_Move"
            Phonebook_CopyMove.DropDownItems.AddRange(New ToolStripItem() {Phonebook_Copy, Phonebook_Move})
            ContextMenuStripPhonebook.Items.AddRange(PhonebookItems)
            AddHandler Phonebook_Copy.DropDownItemClicked, AddressOf ContextMenuStripPhonebook_ItemClicked
            AddHandler Phonebook_Move.DropDownItemClicked, AddressOf ContextMenuStripPhonebook_ItemClicked

            CMS_Journal_Copy.DropDownItems.AddRange(New ToolStripItem() {CMS_Journal_Copy_Name, CMS_Journal_Copy_Number})
            CMS_Journal_Export.DropDownItems.AddRange(New ToolStripItem() {CMS_Journal_Export_File, CMS_Journal_Export_Excel})
            CMS_Journal_Filter.DropDownItems.AddRange(New ToolStripItem() {CMS_Journal_Filter_CallIntern, CMS_Journal_Filter_CallExtern, CMS_Journal_Filter_CallIn, CMS_Journal_Filter_CallOut})

            PhonebookEditButtonSaveClose.Name = "PhonebookEditButtonSaveClose"
            PhonebookEditButtonRemove.Name = "PhonebookEditButtonRemove"
            PhonebookEditButtonClose.Name = "PhonebookEditButtonClose"
            PhonebookEditToolStrip.Items.AddRange(New ToolStripItem() {PhonebookEditButtonSaveClose, PhonebookEditButtonRemove, PhonebookEditButtonClose})
            PhonebookEditToolStrip.Dock = DockStyle.Bottom
            PhonebookEditToolStrip.Parent = PhonebookPanel2Edit
            PhonebookPanel2Edit.Dock = DockStyle.Fill
            PhonebookPanel2Edit.Visible = False
            PhonebookPanel2Edit.Parent = PanelM2
        Catch
        End Try
    End Sub

End Class
