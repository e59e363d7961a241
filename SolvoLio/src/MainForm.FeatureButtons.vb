' Handles the journal grid's context menu and the buttons of the feature and fixed toolbars. The
' journal menu is rebuilt on every opening: first come label items built from the selected row's
' clsJournalTag, then the designer-made CMS_Journal_* items. Every item not flagged as a label is
' hidden, and a chosen set is shown again according to the row's status and the PBX settings. The
' Diversion, Info and Profile buttons share one highlight loop, which bolds and checks the clicked
' button in ToolStripFeature. Diversion and Info then fill gForwardPhoneData or gInfoPhoneData
' from gDevice.Device and SettingsBS.servernamevar and use that number and server in a
' CR-terminated command sent over oTCPConnection.SocketClient.
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports Google.Contacts


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ContextMenuStripJournal for the first selected JournalGridView row. Each step sits
    ''' in its own Try, so a failing step only drops its own items and the rest of the menu is still
    ''' built.
    ''' </summary>
    Private Sub ContextMenuStripJournal_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripJournal.Opening
        Dim x As Integer
        Dim ToolStripMenuItem1, ToolStripMenuItem2 As ToolStripMenuItem
        Dim tag As strucButtonTag
        Dim tag2 As modJournal.clsJournalTag = Nothing
        Dim row As DataGridViewRow = Nothing
        Dim ph As SolvoLio.AllPhoneBooks.strucPhonebookData = Nothing

        ' Remove previous entries from context menu
        ContextMenuStripJournal.Items.Clear()

        ' With no selected row, SelectedRows(0) throws. A row tag that cannot be cast to
        ' clsJournalTag also throws. In both cases the menu is cancelled and does not open.
        Try
            row = JournalGridView.SelectedRows(0)
            tag2 = CType(row.Tag, modJournal.clsJournalTag)
        Catch ex As Exception
            e.Cancel = True
            Exit Sub
        End Try

        ' First header line: the rough-type description, plus ",  " and the status when the status
        ' is not empty. If Status is Nothing, .Length throws, the inner Catch swallows it, and the
        ' text stays without the suffix.
        Try
            ToolStripMenuItem1 = New ToolStripMenuItem
            ToolStripMenuItem1.Text = modJournal.JournalGetDescription_TypRough(tag2.JournalData.TypRough)
            Try
                If tag2.JournalData.Status.Length > 0 Then ToolStripMenuItem1.Text &= ",  " + tag2.JournalData.Status
            Catch ex As Exception
            End Try
            ' The image is taken from the row's first cell, so the header shows the same icon as
            ' the grid row.
            ToolStripMenuItem1.Image = row.Cells(0).Value
            tag = New strucButtonTag
            ' This flag is what lets the header survive the hiding loop further down. Any item
            ' whose strucButtonTag does not have it set is hidden there.
            tag.UseOtherBackGroundInContextMenu = True
            tag.MyObject = Nothing
            tag.TagType = "LABEL"
            ToolStripMenuItem1.Tag = tag
            ContextMenuStripJournal.Items.Add(ToolStripMenuItem1)
        Catch ex As Exception
        End Try

        Try
            ToolStripMenuItem2 = New ToolStripMenuItem
            ' Second header line: the journal date, plus ",  " and the duration when the duration
            ' is not empty. It is flagged as a label in the same way as the first line.
            ToolStripMenuItem2.Text = tag2.JournalData.JournalDate
            Try
                If tag2.JournalData.Duration.Length > 0 Then ToolStripMenuItem2.Text &= ",  " + tag2.JournalData.Duration
            Catch ex As Exception
            End Try
            tag = New strucButtonTag
            tag.UseOtherBackGroundInContextMenu = True
            tag.MyObject = Nothing
            tag.TagType = "LABEL"
            ToolStripMenuItem2.Tag = tag
            ContextMenuStripJournal.Items.Add(ToolStripMenuItem2)
        Catch ex As Exception
        End Try

        Try
            ' When the tag carries a phonebook with entries, AddDevicesToContextMenu is called
            ' once per entry, with that entry placed in tag2.PhoneData first. Entries are read by
            ' index from 1 to Count, so Data is indexed one-based here.
            If (tag2.PhoneBook Is Nothing OrElse tag2.PhoneBook.Data.Count <= 0) = False Then
                For x = 1 To tag2.PhoneBook.Data.Count
                    tag2.PhoneData = tag2.PhoneBook.Data.Item(x)
                    AddDevicesToContextMenu(tag2, ContextMenuStripJournal)
                Next
            Else
                ' Without phonebook entries, a PhoneData built from the journal's own name and
                ' number is used, unless the tag already has one.
                If tag2.PhoneData Is Nothing Then
                    tag2.PhoneData = New AllPhoneBooks.strucPhonebookData
                    tag2.PhoneData.Name = tag2.JournalData.Name
                    tag2.PhoneData.Number = tag2.JournalData.Number
                End If
                AddDevicesToContextMenu(tag2, ContextMenuStripJournal)
            End If
        Catch ex As Exception
        End Try

        ' A new separator is made on each opening. AddRange puts it and the fixed menu items after
        ' the dynamic header and device items.
        Dim ToolStripSeparator As New ToolStripSeparator
        Try
            ContextMenuStripJournal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {ToolStripSeparator, _
                                                                                             CMS_Journal_Dial, _
                                                                                             CMS_Journal_NewCommunication, _
                                                                                             CMS_Journal_MessDial, _
                                                                                             CMS_Journal_MessResend, _
                                                                                             CMS_Journal_MessReply, _
                                                                                             CMS_Journal_Separator0, _
                                                                                             CMS_Journal_FaxShow, _
                                                                                             CMS_Journal_FaxSave, _
                                                                                             CMS_Journal_Separator1, _
                                                                                             CMS_Journal_VoicePlay, _
                                                                                             CMS_Journal_VoiceStop, _
                                                                                             CMS_Journal_Separator2, _
                                                                                             CMS_Journal_VoicePlaySelect1, _
                                                                                             CMS_Journal_VoicePlaySelect2, _
                                                                                             CMS_Journal_VoicePlaySelect3, _
                                                                                             CMS_Journal_Separator3, _
                                                                                             CMS_Journal_Copy, _
                                                                                             CMS_Journal_Separator4, _
                                                                                             CMS_Journal_Delete, _
                                                                                             CMS_Journal_Separator5, _
                                                                                             CMS_Journal_Filter, _
                                                                                             CMS_Journal_Export, _
                                                                                             CMS_Journal_DeleteAll})
        Catch ex As Exception
        End Try

        ' Every item without the label flag is hidden, including the new separator, which has no
        ' tag. The following blocks then decide which items show. The separator and the filter
        ' entry are always brought back.
        Dim toolstrip As ToolStripItem
        Try
            For Each toolstrip In ContextMenuStripJournal.Items
                tag = toolstrip.Tag
                If tag IsNot Nothing AndAlso tag.UseOtherBackGroundInContextMenu = True Then
                    ' Do nothing 
                Else
                    toolstrip.Visible = False
                End If
            Next
            ToolStripSeparator.Visible = True
            CMS_Journal_Filter.Visible = True
        Catch ex As Exception
        End Try

        Try
            CMS_Journal_Filter.Visible = True
            ' All entries of the filter submenu are shown, whatever the row.
            For Each toolstrip In CMS_Journal_Filter.DropDownItems
                toolstrip.Visible = True
            Next
        Catch ex As Exception
        End Try

        Try
            ' This base set is shown for every row, before any status-specific items are added.
            CMS_Journal_Dial.Visible = True
            CMS_Journal_NewCommunication.Visible = True
            CMS_Journal_Copy.Visible = True
            CMS_Journal_Delete.Visible = True
            CMS_Journal_DeleteAll.Visible = True
            CMS_Journal_Separator1.Visible = True
            CMS_Journal_Separator5.Visible = True
        Catch ex As Exception
        End Try

        Try
            Dim status As String
            ' Cell 5 is compared with CStr of a JournalMessageStatus member. CStr on an enum gives
            ' its numeric value as text, so the cell must hold that number as a string. A status
            ' that matches no branch leaves only the base set visible.
            status = JournalGridView.SelectedRows(0).Cells(5).Value.ToString()
            If status = CStr(modApplication.JournalMessageStatus.INCOMINGMESSAGE) Then
                CMS_Journal_Separator1.Visible = True
            ElseIf status = CStr(modApplication.JournalMessageStatus.OUTGOINGMESSAGE) Then
                CMS_Journal_NewCommunication.Visible = True
            ElseIf status = CStr(modApplication.JournalMessageStatus.VOICEMESSAGEHEARD) Then
                ' Only a heard voice message gets the play and stop items and the three
                ' play-selection options with their separators.
                CMS_Journal_VoicePlay.Visible = True
                CMS_Journal_VoiceStop.Visible = True
                CMS_Journal_Separator2.Visible = True
                CMS_Journal_VoicePlaySelect1.Visible = True
                CMS_Journal_VoicePlaySelect2.Visible = True
                CMS_Journal_VoicePlaySelect3.Visible = True
                CMS_Journal_Separator3.Visible = True
            ElseIf status = CStr(modApplication.JournalMessageStatus.FAXMESSAGERECEIVED) Then
                ' Only a received fax gets the show and save items and their separator.
                CMS_Journal_Separator0.Visible = True
                CMS_Journal_FaxShow.Visible = True
                CMS_Journal_FaxSave.Visible = True
            ElseIf status = CStr(modApplication.JournalMessageStatus.INCOMINGCONNECTION_NEW) Then
                ' NOTHING
            End If
        Catch ex As Exception
        End Try

        Try
            ' The copy submenu shows the name from cell 8 and the number from cell 7. Either entry
            ' is hidden when its text is empty. A cell holding Nothing makes ToString throw, and
            ' the earlier text and visibility are then kept.
            CMS_Journal_Copy_Name.Text = row.Cells(8).Value.ToString()
            CMS_Journal_Copy_Name.Visible = CMS_Journal_Copy_Name.Text.Length > 0
            CMS_Journal_Copy_Number.Text = row.Cells(7).Value.ToString()
            CMS_Journal_Copy_Number.Visible = CMS_Journal_Copy_Number.Text.Length > 0
        Catch ex As Exception
        End Try

        Try
            ' The PBX setting is upper-cased before comparison, so "bp" also matches here.
            Select Case SettingsBS.strPBX.ToUpper()
                Case "MDE", "BP"
                    Select Case protocolvar
                        Case enumProtocol.OPENSTAGER6, enumProtocol.OPENSTAGER7
                            ' For these two protocols the first play option is hidden. If it was
                            ' the checked one, the check moves to option 2 so that a hidden option
                            ' is not left selected.
                            CMS_Journal_VoicePlaySelect1.Visible = False
                            If CMS_Journal_VoicePlaySelect1.Checked = True Then
                                CMS_Journal_VoicePlaySelect1.Checked = False
                                CMS_Journal_VoicePlaySelect2.Checked = True
                            End If
                    End Select
            End Select
        Catch ex As Exception
        End Try

        Try
            CMS_Journal_Export.Visible = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Selects the diversion feature, shows its panel and sends a forward query for the user's own
    ''' device.
    ''' </summary>
    Private Sub ToolStripSplitButtonDiversion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonDiversion.Click
        Dim ButtonTag As strucButtonTag = sender.tag

        ' The For Each casts every item of ToolStripFeature to ToolStripSplitButton, so that strip
        ' may hold only split buttons. Only items with a left padding above zero take part. The
        ' sender is made bold and checked and gets the GUIBlankoffset3 prefix, and the other items
        ' are made regular and unchecked with GUIBlankoffset1. Trimming first keeps prefixes from
        ' building up over repeated clicks: a text of offset1 & "Info" becomes offset3 & "Info".
        For Each toolstrip As ToolStripSplitButton In ToolStripFeature.Items
            If toolstrip.Padding.Left > 0 Then
                If toolstrip Is sender Then
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Bold)
                    toolstrip.Tag.checked = True
                    toolstrip.Text = GUIBlankoffset3 & toolstrip.Text.Trim()
                Else
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Regular)
                    toolstrip.Tag.checked = False
                    toolstrip.Text = GUIBlankoffset1 & toolstrip.Text.Trim()
                End If
            End If
        Next

        ' Layout is suspended and the panel hidden while panels are switched and resized.
        ' ResumeLayout(True) and the Visible calls near the end of the method undo this.
        FeaturePanel1.SuspendLayout()
        FeaturePanel1.Visible = False
        FeaturePanel1.Invalidate()
        If FeatureInfoPanel.Parent Is FeaturePanel1 Then FeatureInfoPanel.Visible = False
        FeatureProfilePanel.Visible = False
        Select_MainPanel("FEATURE")
        Form_SetLastSelectedItem(sender)

        Try
        Catch ex As Exception
        End Try

        ' The forward data is built from this client's own device and the configured server. Both
        ' values are then sent in the REQFORWARDQUERY command.
        gForwardPhoneData = New AllPhoneBooks.strucPhonebookData
        gForwardPhoneData.Number = gDevice.Device
        gForwardPhoneData.Server = SettingsBS.servernamevar
        FeatureDiversionPanel2.Width = FeatureDiversionPanel2.Parent.Width
        ' Unlike the check in the context menu, this comparison is case-sensitive. For "BCM" the
        ' four busy and no-answer boxes are hidden and the group is 50 high instead of 160. The
        ' width fills the panel minus the group's left offset minus 5: with a parent 400 wide and
        ' Left 10, it is 385.
        Select Case SettingsBS.strPBX
            Case "BCM"
                Me.Diversion_chkBusyIntern.Visible = False
                Me.Diversion_chkBusyExtern.Visible = False
                Me.Diversion_chkNoAnswerIntern.Visible = False
                Me.Diversion_chkNoAnswerExtern.Visible = False
                Me.Diversion_grpDiversion.Size = New System.Drawing.Size(FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 50)
            Case Else
                Me.Diversion_chkBusyIntern.Visible = True
                Me.Diversion_chkBusyExtern.Visible = True
                Me.Diversion_chkNoAnswerIntern.Visible = True
                Me.Diversion_chkNoAnswerExtern.Visible = True
                Me.Diversion_grpDiversion.Size = New System.Drawing.Size(FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 160)
        End Select

        ' The shared diversion panel is moved into FeaturePanel1. A DiversionWindow that exists is
        ' made fully transparent and flagged as not visible, so the panel is not shown in both
        ' places.
        MainWindow.FeatureDiversionPanel.Parent = FeaturePanel1
        FeatureDiversionEditButtonApply.Visible = True
        Try
            If Not DiversionWindow Is Nothing Then
                DiversionWindow.Opacity = 0.0
                DiversionWindow.SmoothVisibility.isVisible = False
            End If
        Catch ex As Exception
        End Try
        Diversion_UserData.ComeFrom = UserDataDisplay.enumComeFrom.Diversion
        Diversion_UserData.AttributeComplete = True
        Diversion_UserData.VisibleOnlyNumberField = True

        Try
            ' The forward controls are disabled before the query goes out. The command format is
            ' "REQFORWARDQUERY,<strResponseKey>,<number>,<server>" followed by a carriage return.
            ' A failed send is caught, and the panel is still shown afterwards.
            Forward_EnableDisable(False)
            BSInvokeID += 1
            oTCPConnection.SocketClient.Send("REQFORWARDQUERY," + strResponseKey + "," + gForwardPhoneData.Number + "," + gForwardPhoneData.Server + Microsoft.VisualBasic.vbCr)
        Catch ex As Exception
        End Try
        FeaturePanel1.ResumeLayout(True)
        FeaturePanel1.Visible = True
        FeatureDiversionPanel.Visible = True
        FeatureDiversionPanel.Focus()

    End Sub

    Private Sub ToolStripSplitButtonFeatureFixed_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonFeatureFixed.ButtonClick
        Dim tooliteml As ToolStripItem
        Dim tooli As ToolStripItem
        Dim i As Integer
        tooliteml = ToolStripFeature.Items(1)
        ' The loop runs backwards so that item 1, whose visibility is the reference, changes last.
        ' Every item from the last one down to 1 therefore gets the same new value. Run forwards,
        ' item 1 would flip first and the rest would copy its new state. Item 0 is never touched.
        For i = ToolStripFeature.Items.Count - 1 To 1 Step -1
            tooli = ToolStripFeature.Items(i)
            tooli.Visible = Not tooliteml.Visible
        Next
    End Sub

    Private Sub ToolStripSplitButtonFeatureFixed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonFeatureFixed.Click

    End Sub

    ''' <summary>
    ''' Selects the info feature, shows the info panel in edit mode and requests the text info for
    ''' the user's own device.
    ''' </summary>
    Private Sub ToolStripSplitButtonInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonInfo.Click
        Dim ButtonTag As strucButtonTag = sender.tag

        For Each toolstrip As ToolStripSplitButton In ToolStripFeature.Items
            If toolstrip.Padding.Left > 0 Then
                If toolstrip Is sender Then
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Bold)
                    toolstrip.Tag.checked = True
                    toolstrip.Text = GUIBlankoffset3 & toolstrip.Text.Trim()
                Else
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Regular)
                    toolstrip.Tag.checked = False
                    toolstrip.Text = GUIBlankoffset1 & toolstrip.Text.Trim()
                End If
            End If
        Next

        FeatureProfilePanel.Visible = False
        ' The diversion panel is hidden only while it is parented to FeaturePanel1. The info panel
        ' is then moved there, and a detached InfoWindow is made transparent and hidden, as in the
        ' diversion handler.
        If FeatureDiversionPanel.Parent Is FeaturePanel1 Then FeatureDiversionPanel.Visible = False
        FeatureInfoPanel.Visible = True
        Select_MainPanel("FEATURE")
        Form_SetLastSelectedItem(sender)
        FeatureEditButtonEdit.Visible = False
        FeatureEditButtonSaveClose.Visible = True
        InfoBS_EditShow(True)
        Info_SetBackgroundImage(True)
        gInfoPhoneData = New AllPhoneBooks.strucPhonebookData
        gInfoPhoneData.Number = gDevice.Device
        gInfoPhoneData.Server = SettingsBS.servernamevar
        MainWindow.FeatureInfoPanel.Parent = FeaturePanel1
        Try
            If Not InfoWindow Is Nothing Then
                InfoWindow.Opacity = 0.0
                InfoWindow.SmoothVisibility.isVisible = False
            End If
        Catch ex As Exception
        End Try
        ' Es gibt keine Status-Query für InfoOutOfOffice, der Status wird beim Start nur angelogt. Deshalb muss der eigene Status selbstständig eingelesen und eingeblndet werden
        Try
            ' The second character of this setting switches reading on (as in the Outlook timer).
            If SettingsBS.outlookoutofofficevar.Substring(1, 1) = "1" Then
                ' If the setting is shorter than two characters, Substring throws. The Catch
                ' swallows it, and nothing is read.
                OutOfOfficeTextRead()
            End If
        Catch ex As Exception
        End Try

        Try ' Caller-Info (DiversionInfo)
            ' The caller-info string from the settings is copied into gBuddy before the info boxes
            ' are refilled from it.
            gBuddy.InfoStringBS = SettingsBS.strCallerInfo
            Buddies.InfoBP_SetBoxes(gBuddy)
        Catch ex As Exception
        End Try

        ' The tabs are rebuilt on each click, so repeated clicks do not add them twice. "BP" gets
        ' the presence tab in addition to the base info tab.
        InfoBS_TabControl.Controls.Clear()
        If SettingsBS.strPBX = "BP" Then
            InfoBS_TabControl.Controls.Add(BSInfoTab)
            InfoBS_TabControl.Controls.Add(PresenceInfoTab)
        Else
            InfoBS_TabControl.Controls.Add(BSInfoTab)
        End If

        Try
            ' Same command format as the forward query:
            ' "GETTEXTINFO,<strResponseKey>,<number>,<server>" followed by a carriage return. A
            ' failed send is swallowed.
            oTCPConnection.SocketClient.Send("GETTEXTINFO," + strResponseKey + "," + gInfoPhoneData.Number + "," + gInfoPhoneData.Server + Microsoft.VisualBasic.vbCr)
        Catch ex As Exception
        End Try

        FeatureInfoPanel.Visible = True
        FeatureInfoPanel.Focus()

    End Sub

    ''' <summary>
    ''' Marks Profile as the selected feature with the same highlight loop, then opens the
    ''' properties window at its "PROFILE" node.
    ''' </summary>
    Private Sub ToolStripSplitButtonProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonProfile.Click
        Dim ButtonTag As strucButtonTag = sender.tag

        For Each toolstrip As ToolStripSplitButton In ToolStripFeature.Items
            If toolstrip.Padding.Left > 0 Then
                If toolstrip Is sender Then
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Bold)
                    toolstrip.Tag.checked = True
                    toolstrip.Text = GUIBlankoffset3 & toolstrip.Text.Trim()
                Else
                    toolstrip.Font = New Font(toolstrip.Font.FontFamily, toolstrip.Font.Size, FontStyle.Regular)
                    toolstrip.Tag.checked = False
                    toolstrip.Text = GUIBlankoffset1 & toolstrip.Text.Trim()
                End If
            End If
        Next

        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor
        ' The wait cursor covers the opening of the properties window. It is set back to the
        ' default once the node is selected.
        OpenPropertiesWindow()
        PropertiesWindow.SelectNodeWithTag("PROFILE")
        Me.Cursor = Cursors.Default

        FeatureDiversionPanel.Visible = False
        FeatureInfoPanel.Visible = False
        FeatureInfoPanel.Visible = True
    End Sub

    Private Sub ToolStripSplitButtonJournalFixed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonJournalFixed.MouseDown
    End Sub

    Private Sub ToolStripSplitButtonJournalFixed_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonJournalFixed.MouseEnter
    End Sub

    Private Sub ToolStripSplitButtonJournalFixed_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonJournalFixed.MouseLeave
        ' Each MouseLeave handler of the fixed buttons resets the sender's ForeColor to
        ' GUIColorText1 through a late-bound call on sender.
        sender.ForeColor = GUIColorText1
    End Sub

    Private Sub ToolStripSplitButtonPhonebookFixed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonPhonebookFixed.MouseDown
        Try
            ' A right-button press, or a press whose x-coordinate is below 12, opens the
            ' properties window at the "PHONEBOOK" node. Exceptions from opening it are swallowed
            ' here.
            If (e.Button = System.Windows.Forms.MouseButtons.Right) Or (e.X < 12) Then
                Me.Cursor = Cursors.WaitCursor
                Me.Cursor = Cursors.WaitCursor
                OpenPropertiesWindow()
                PropertiesWindow.SelectNodeWithTag("PHONEBOOK")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripSplitButtonPhonebookFixed_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonPhonebookFixed.MouseEnter
    End Sub

    Private Sub ToolStripSplitButtonPhonebookFixed_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonPhonebookFixed.MouseLeave
        sender.ForeColor = GUIColorText1
    End Sub

    Private Sub ToolStripSplitButtonFeatureFixed_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonFeatureFixed.MouseEnter
    End Sub

    Private Sub ToolStripSplitButtonFeatureFixed_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonFeatureFixed.MouseLeave
        sender.ForeColor = GUIColorText1
    End Sub

    Private Sub ToolStripSplitButtonCommunicationFixed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonCommunicationFixed.MouseDown
        ' Same trigger as the phonebook button, but it opens the "COMMUNICATION" node. This
        ' handler has no Try, so an exception from OpenPropertiesWindow propagates out of it.
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Or (e.X < 12) Then
            Me.Cursor = Cursors.WaitCursor
            OpenPropertiesWindow()
            PropertiesWindow.SelectNodeWithTag("COMMUNICATION")
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub ToolStripSplitButtonCommunicationFixed_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonCommunicationFixed.MouseEnter
    End Sub

    Private Sub ToolStripSplitButtonCommunicationFixed_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonCommunicationFixed.MouseLeave
        sender.ForeColor = GUIColorText1
    End Sub

End Class
