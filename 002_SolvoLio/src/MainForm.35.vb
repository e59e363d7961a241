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

End Class
