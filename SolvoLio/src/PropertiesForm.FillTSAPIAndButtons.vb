' Handles the events of the properties form's tabs for mailbox, buddy, SIP, protocol, colour,
' phonebook, update, phone, SMS, profile and presence. The SUPERUSER password checks in
' Buddy_cmdAllow_Click and Protocol_cmdDeviceChange_Click write the shared PasswordStatus field,
' and Buddy_GridGeneral_CellClick reads it to decide whether to ask again. The two combo DropDown
' handlers replace the list with an OpenFileDialog and then force the list shut. The resize
' handlers recompute child sizes from their container. Option Strict Off allows the late-bound
' calls on sender used in several handlers.
Option Strict Off
Option Explicit On

Imports System.Net

Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only fills the TSAPI server list by calling ProtocolServerListPopulate.
    ''' </summary>
    Private Sub FillTSAPI()
        ProtocolServerListPopulate()
    End Sub

    'Detekt UMServer
    Private Sub Mailbox_cmdDetectUMServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mailbox_cmdDetectUMServer.Click
        ' The five-byte request is sent unchanged to the broadcast address held in the settings.
        Dim outbuffer(4) As Byte
        outbuffer(0) = &HF1
        outbuffer(1) = &H8E
        outbuffer(2) = &H3C
        outbuffer(3) = &H6C
        outbuffer(4) = &H0
        Try
            ' Both lists are emptied before the send, so entries from an earlier detection are
            ' gone even when the send throws and the exception is swallowed.
            Mailbox_cboUMServer.Items.Clear()
            Mailbox_cboFax.Items.Clear()
            UDP1.UDP_Send(SettingsBS.DetectBroadcastAddress, 7300, outbuffer)
        Catch
        End Try
    End Sub

    Private Sub Buddy_cmdAllow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdAllow.Click
        ' Asks for the SUPERUSER password and, on success, unlocks the general buddy grid for
        ' editing. Buddy_GridGeneral_CellClick also calls this with Nothing arguments.
        Dim f As New PasswordForm
        Try
            'Passwort-Abfrage
            f.PWTyp = PasswordForm.enumPWTyp.SUPERUSER
            f.ShowDialog()
            If f.Password_OK = True Then
                'Passwort OK
                PasswordStatus = f.PWTyp
                Buddy_GridGeneral.Columns(0).ReadOnly = False
                Buddy_GridGeneral.Enabled = True
                Buddy_grpGeneral.Enabled = True
                ' Each existing row is also made editable at cell level and coloured with
                ' GUIColorChecked, so the unlocked state shows row by row.
                For Each row As DataGridViewRow In Buddy_GridGeneral.Rows
                    row.DefaultCellStyle.BackColor = GUIColorChecked
                    row.Cells(0).ReadOnly = False
                Next
            Else
                ' On a wrong password, resource text 689 is shown and PasswordStatus is left as it
                ' was. The protocol handler below resets it to UNDEFINED instead.
                MsgBox(arrRes(SettingsBS.resvar, 689), , )
            End If
        Catch
        End Try
    End Sub
    Private Sub Buddy_GridGeneral_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Buddy_GridGeneral.CellClick
        Try
            ' A click in column 0 while PasswordStatus is not SUPERUSER opens the password prompt.
            ' Clicks in other columns never do.
            If e.ColumnIndex = 0 And PasswordStatus <> PasswordForm.enumPWTyp.SUPERUSER Then
                'SuperUser PW abfragen
                Buddy_cmdAllow_Click(Nothing, Nothing)
            End If
        Catch
        End Try
    End Sub

    'Activate tuning Wizzard
    Private Sub SIP_cmdTuning_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SIP_cmdTuning.Click
        Try
            ' goSIP is created and initialised once, on first use, and is then reused by later
            ' clicks. The wizard receives the form's window handle as an Integer.
            If goSIP Is Nothing Then
                goSIP = New clsSIP2()
                goSIP.Initialize()
            End If
            goSIP.TunigWizardEx(CInt(Me.Handle))
        Catch
        End Try
    End Sub

    Private Sub Video_lblVideoIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles H323_lblVideoIn.Click

    End Sub

    Private Sub Protocol_cmdDeviceChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cmdDeviceChange.Click
        Dim f As New PasswordForm
        ' While the device combo is already enabled, only message 324 is shown and no password is
        ' asked.
        If Protocol_cboDevice.Enabled Then
            MsgBox(arrRes(SettingsBS.resvar, 324), , )
            Exit Sub
        End If
        f.PWTyp = PasswordForm.enumPWTyp.SUPERUSER
        f.ShowDialog()
        ' Success enables the combo and records SUPERUSER. Failure disables it and resets
        ' PasswordStatus to UNDEFINED, so the buddy grid will prompt again too.
        If f.Password_OK = True Then
            'Passwort OK
            Protocol_cboDevice.Enabled = True
            PasswordStatus = PasswordForm.enumPWTyp.SUPERUSER
        Else
            MsgBox(arrRes(SettingsBS.resvar, 689), , )
            Protocol_cboDevice.Enabled = False
            PasswordStatus = PasswordForm.enumPWTyp.UNDEFINED
        End If
    End Sub

    'Dropdown Background Images
    Private Sub Color_cboMyImg_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color_cboMyImg.DropDown
        ' Opens a file dialog instead of the normal list to pick a background image, stores the
        ' chosen name in the combo and previews it in Color_picBackground.
        Dim oDlg As New OpenFileDialog
        Dim Filename$
        Filename = "Background_*.*"
        Try
            oDlg.FileName = CompleteFileName(Color_cboMyImg.Text, appPath)
            oDlg.Filter = "JPG (*.jpg)|*.jpg|GIF (*.gif)|*.gif|All files (*.*)|*.*"
            oDlg.InitialDirectory = appPath & "BackgroundPictures"
            ' The pattern placed in FileName limits the first listing to Background_ files in the
            ' BackgroundPictures folder. It replaces the name assigned a few lines above.
            oDlg.FileName = Filename
            oDlg.ShowDialog(Me)
            Dim sFilename As String = ShortenFileName(oDlg.FileName, appPath)
            ' A result equal to the pattern is treated as no choice made, and the combo keeps its
            ' current text.
            If sFilename = Filename Then
                sFilename = Color_cboMyImg.Text
            End If
            Color_cboMyImg.Text = sFilename
            Try
                ' WebRequest.Create accepts the completed local path as a file URI, and the
                ' response stream is decoded as an image. Any failure, including an empty or
                ' missing name, clears the preview.
                Color_picBackground.Image = Image.FromStream(WebRequest.Create(CompleteFileName(sFilename, appPath)).GetResponse().GetResponseStream())
            Catch
                Color_picBackground.Image = Nothing
            End Try
        Catch
        End Try
        Try
            ' The caret moves to the end of the text. Switching DropDownStyle to Simple and back
            ' recreates the combo's window, which closes the list that the DropDown event had
            ' opened.
            Color_cboMyImg.Focus()
            SendKeys.SendWait("{END}")
            Color_cboMyImg.DropDownStyle = ComboBoxStyle.Simple
            Color_cboMyImg.DropDownStyle = ComboBoxStyle.DropDown
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same dialog-instead-of-list pattern for the phonebook file, rooted at appPathData.
    ''' </summary>
    Private Sub Phonebook_cboFilename_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phonebook_cboFilename.DropDown
        Dim oDlg As New OpenFileDialog
        Dim Filename$
        Filename = "*.*"
        Try
            oDlg.FileName = Filename
            oDlg.InitialDirectory = appPathData
            oDlg.ShowDialog(Me)
            ' When FileName still equals "*.*", no file was chosen. Exit Try skips the assignment
            ' and leaves the text as it was.
            If oDlg.FileName = Filename Then
                Exit Try
            End If

            Phonebook_cboFilename.Text = ShortenFileName(oDlg.FileName, appPathData)

        Catch
        End Try
        ' These calls are late-bound on sender, the combo that raised DropDown, and run outside
        ' the Try.
        sender.focus()
        SendKeys.SendWait("{END}")
        sender.DropDownStyle = ComboBoxStyle.Simple
        sender.DropDownStyle = ComboBoxStyle.DropDown
    End Sub


    Private Sub Language_Rad0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Language_Rad0.CheckedChanged
        Try
            Select Case sender.name
                Case Language_Rad0.Name
                Case Language_Rad1.Name
                Case Language_Rad2.Name
                Case Language_Rad3.Name
                Case Language_Rad4.Name
                Case Language_Rad5.Name
                Case Language_Rad6.Name
            End Select
        Catch
        End Try
    End Sub

    'Change to AutoUpdate
    Private Sub Update_radMode0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_radMode0.CheckedChanged
        Select Case sender.name
            Case Update_radMode0.Name
            Case Update_radMode1.Name
        End Select
    End Sub

    Private Sub Update_cmdUpdateNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_cmdUpdateNow.Click
        'Open indicator
        Try
            ' Disposing the previous window throws when none exists yet; that is caught so a new
            ' UpdateForm is always created. Update_cmdDownloadNow_Click works on whichever
            ' instance is current.
            UpdateWindow.Dispose()
        Catch
        End Try
        UpdateWindow = New UpdateForm
    End Sub

    Private Sub Phone_grpAudio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_grpAudio.Resize
        Try
            ' Example: group width 400 and combo Left 100 give 400 - 100 - 10 - 80 = 210. The
            ' advanced button is then right-aligned to the intern combo's right edge at 310 minus
            ' its own width, on the row of Phone_cboLoop.
            Phone_cboAudioExtern.Width = Phone_grpAudio.Width - Phone_cboAudioExtern.Left - 10 - 80
            Phone_cboAudioIntern.Width = Phone_cboAudioExtern.Width
            Phone_cmdAudioAdvanced.Left = Phone_cboAudioIntern.Left + Phone_cboAudioIntern.Width - Phone_cmdAudioAdvanced.Width
            Phone_cmdAudioAdvanced.Top = Phone_cboLoop.Top
        Catch
        End Try
    End Sub

    Private Sub GroupNumberingplan_grpEmergency_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numberingplan_grpEmergency.Resize
        Try
            ' Keeps a 10-pixel right margin, for example group width 300 and Left 12 give 278.
            NumberingPlan_EmergencyList.Width = Numberingplan_grpEmergency.Width - NumberingPlan_EmergencyList.Left - 10
        Catch
        End Try
    End Sub


    Private Sub SMS_grpGeneral_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMS_grpGeneral.Resize
        Try
            SMS_txtFooter.Width = SMS_grpGeneral.Width - SMS_txtFooter.Left - 10
        Catch
        End Try
    End Sub

    Private Sub Application_grpKeystroke_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Application_grpKeystroke.Resize
        Try
            ' Fills the group except for 10 pixels right and bottom, for example a 300x200 group
            ' with the box at Left 10, Top 20 gives 280x170.
            Application_txtKeyStrokeCode.Width = Application_grpKeystroke.Width - Application_txtKeyStrokeCode.Left - 10
            Application_txtKeyStrokeCode.Height = Application_grpKeystroke.Height - Application_txtKeyStrokeCode.Top - 10
        Catch
        End Try
    End Sub

    Private Sub Phone_cmdExternTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cmdExternTest.Click
        Try
            ' Plays the selected sound, resolved to a full path under appPath. The intern test
            ' below does the same for the intern combo.
            PlayWave(CompleteFileName(Phone_cboAudioExtern.Text, appPath), True)
        Catch
        End Try
    End Sub

    Private Sub Phone_cmdInternTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cmdInternTest.Click
        Try
            PlayWave(CompleteFileName(Phone_cboAudioIntern.Text, appPath), True)
        Catch
        End Try
    End Sub

    Private Sub Buddy_GridVisible_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Buddy_GridVisible.CellContentClick
        'A cell has been clicked
        Try
            ' CommitEdit pushes the checkbox change into the cell value before
            ' Buddy_checkVisibilityIcons reads it. CellContentClick fires before a checkbox edit
            ' is committed.
            If e.ColumnIndex = 0 Then
                'Step the icon or checkbox
                Buddy_GridVisible.CommitEdit(DataGridViewDataErrorContexts.Commit)
                Buddy_checkVisibilityIcons()
            End If
        Catch
        End Try
    End Sub

    Private Sub Buddy_GridVisible_CellStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs) Handles Buddy_GridVisible.CellStateChanged
        Try
            ' Any cell that becomes selected is deselected at once, so neither buddy grid ever
            ' shows a selection highlight.
            If e.StateChanged = DataGridViewElementStates.Selected Then
                e.Cell.Selected = False
            End If
        Catch
        End Try
    End Sub

    Private Sub Buddy_GridGeneral_CellStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs) Handles Buddy_GridGeneral.CellStateChanged
        Try
            If e.StateChanged = DataGridViewElementStates.Selected Then
                e.Cell.Selected = False
            End If
        Catch
        End Try
    End Sub

    Private Sub Update_cmdDownloadNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_cmdDownloadNow.Click
        Try
            UpdateWindow.Web_UpdateDownload()
        Catch
        End Try
    End Sub

    Private Sub Protocol_cboDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboDevice.SelectedIndexChanged
        Protocol_DeviceEnterShowCheck()
    End Sub

    Private Sub Protocol_cboDevice_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboDevice.SelectedValueChanged
        Protocol_DeviceEnterShowCheck()
    End Sub

    Private Sub Protocol_cboDevice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboDevice.TextChanged
        Protocol_DeviceEnterShowCheck()
    End Sub

    ''' <summary>
    ''' Every change of device text, selection or TSAPI server text ends here, and all it does is
    ''' hide the enter-device hint.
    ''' </summary>
    Sub Protocol_DeviceEnterShowCheck()
        Try
            Protocol_lblEnterDevice.Visible = False
        Catch
        End Try
    End Sub

    Private Sub Protocol_cboTSAPIServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboTSAPIServer.TextChanged
        Protocol_DeviceEnterShowCheck()
    End Sub

    'SMS sendvia changed
    Private Sub SMS_cboSendvia_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMS_cboSendvia.SelectedValueChanged
        Try
            ' Index 0 disables the COM port and read combos, index 1 enables them. Any other index
            ' leaves both as they are.
            Select Case SMS_cboSendvia.SelectedIndex
                Case 0 'Internal UMTS
                    SMS_cboCOMPort.Enabled = False
                    SMS_cboRead.Enabled = False
                Case 1 'Handy
                    SMS_cboCOMPort.Enabled = True
                    SMS_cboRead.Enabled = True
            End Select
        Catch
        End Try
    End Sub


    Private Sub CopyProfileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyProfileToolStripMenuItem.Click
        ' Copies each selected profile by its Tag. A failure on one item is swallowed and the loop
        ' goes on with the rest.
        For Each lvItem As ListViewItem In Profile_lviewProfiles.SelectedItems
            Try
                Profile_CreateACopy(lvItem.Tag)
            Catch
            End Try
        Next
    End Sub

    Private Sub Profile_DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Profile_DataGrid.KeyDown
        ' The Delete key and the context-menu entry share Profile_deleteListData.
        Select Case e.KeyCode
            Case Keys.Delete
                Profile_deleteListData()
        End Select
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Profile_deleteListData()
    End Sub

    Private Sub Profile_radCalled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_radCalled.CheckedChanged
        Try
            ' CheckedChanged fires both for the radio losing its check and for the one gaining it,
            ' so only the checked one sets the header. Removing "&" strips the mnemonic, so
            ' "&Caller" becomes "Caller".
            If Profile_radCalled.Checked Then
                Profile_DataGrid.Columns(0).HeaderText = sender.Text.replace("&", "")
            End If
        Catch
        End Try
    End Sub
    Private Sub Profile_radCaller_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_radCaller.CheckedChanged
        Try
            If Profile_radCaller.Checked Then
                Profile_DataGrid.Columns(0).HeaderText = sender.Text.replace("&", "")
            End If
        Catch
        End Try
    End Sub
    Private Sub Profile_radCustomerID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_radCustomerID.CheckedChanged
        Try
            If Profile_radCustomerID.Checked Then
                Profile_DataGrid.Columns(0).HeaderText = sender.Text.replace("&", "")
            End If
        Catch
        End Try
    End Sub
    Private Sub Profile_radLastRedirection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_radLastRedirection.CheckedChanged
        Try
            If Profile_radLastRedirection.Checked Then
                Profile_DataGrid.Columns(0).HeaderText = sender.Text.replace("&", "")
            End If
        Catch
        End Try
    End Sub


    Private Sub Phonebook_txtOLFolderName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Phonebook_txtOLFolderName.KeyPress
        Try
            Dim sSelectedDBTypText$ = Phonebook_cboType.Text
            Select Case sSelectedDBTypText
                ' When the type text matches the fourth list item, each typed character becomes a
                ' null char, so the key produces no text. A list with fewer than four items throws
                ' here, and that is caught.
                Case Phonebook_cboType.Items(3).ToString
                    'OL
                    'No input for the field is allowed
                    e.KeyChar = vbNullChar
                Case Else
            End Select
        Catch
        End Try
    End Sub

    Private Sub Profile_DataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Profile_DataGrid.MouseDown
        Try
            ' The menu entry is reset to resource 1269 and enabled on every mouse down before the
            ' checks below.
            SelectToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1269)
            SelectToolStripMenuItem.Enabled = True

            Try
                'No allowed selecting of the row when Grid has more than one selection
                If Profile_DataGrid.SelectedRows.Count > 1 Then
                    SelectToolStripMenuItem.Enabled = False
                    Exit Sub
                End If
            Catch
            End Try

            Try
                ' Without Ctrl or Shift, only the clicked row stays selected. A click outside any
                ' row gives RowIndex -1, which throws after the old selection was cleared.
                ' ProfileGridHT is updated only here, so a modifier click keeps the previous hit
                ' result.
                If IsKeyPressed(Keys.ControlKey) = False And IsKeyPressed(Keys.ShiftKey) = False Then
                    'Das angeklickte Element ermitteln
                    ProfileGridHT = Profile_DataGrid.HitTest(e.X, e.Y)
                    For Each row As DataGridViewRow In Profile_DataGrid.SelectedRows
                        row.Selected = False
                    Next
                    Profile_DataGrid.Rows(ProfileGridHT.RowIndex).Selected = True
                End If
            Catch
            End Try

            ' Column 0 appends its header to the entry unless the customer ID radio is checked, in
            ' which case the entry is disabled. Column 1 always appends its header.
            Select Case ProfileGridHT.ColumnIndex
                Case 0
                    If Profile_radCustomerID.Checked Then
                        SelectToolStripMenuItem.Enabled = False
                        SelectToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1269)
                    Else
                        SelectToolStripMenuItem.Enabled = True
                        SelectToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1269) & " (" & Profile_DataGrid.Columns(0).HeaderText & ")..."
                    End If
                Case 1
                    SelectToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1269) & " (" & Profile_DataGrid.Columns(1).HeaderText & ")..."

            End Select
            SelectToolStripMenuItem.Invalidate()
        Catch
        End Try
    End Sub

    Private Sub Profile_DataGrid_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_DataGrid.MouseEnter
        Try

        Catch
        End Try
    End Sub

    'Buddy Color CheckedChanged
    Private Sub Color_chkColorBuddy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Color_chkColorBuddy.CheckedChanged
        ' The buddy panel's second background colour follows the checkbox: GUIColor1 when checked,
        ' transparent otherwise.
        If Color_chkColorBuddy.Checked = True Then
            Buddy_CustomPanel.BackColor2 = GUIColor1
        Else
            Buddy_CustomPanel.BackColor2 = Color.Transparent
        End If
    End Sub

    'Select Tab Buddy show properties of Item
    Private Sub Buddy_tab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_tab.Click
        Try
            ' Re-runs the state handler with Nothing arguments so the tab shows the current item's
            ' properties.
            Buddy_cboState_SelectedValueChanged(Nothing, Nothing)
        Catch
        End Try
    End Sub

    Private Sub Buddy_tabPage1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_tabPage1.Resize
        Try
            ' Keeps equal margins on both sides plus 3 pixels. Example: a 500x400 page with the
            ' group at 6,6 gives 485x385.
            Buddy_grpGeneral.Size = New System.Drawing.Size((Buddy_tabPage1.Width - 2 * Buddy_grpGeneral.Left - 3), Buddy_tabPage1.Height - 2 * Buddy_grpGeneral.Top - 3)
        Catch
        End Try
    End Sub
    Private Sub Buddy_tabPage2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_tabPage2.Resize
        Try
            Buddy_grpColor.Size = New System.Drawing.Size((Buddy_tabPage2.Width - 2 * Buddy_grpColor.Left - 3), Buddy_tabPage2.Height - 2 * Buddy_grpColor.Top - 3)
        Catch
        End Try
    End Sub

    Private Sub PresenceInfo_TabInfoBP_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PresenceInfo_TabInfoBP.Resize

    End Sub
    Private Sub PresenceInfo_TabInfoBS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PresenceInfo_TabInfoBS.Resize
        Try
            ' Same sizing rule, with the tab page read late-bound through sender.
            PresenceInfo_grpInfoBS.Size = New System.Drawing.Size(sender.Width - 2 * PresenceInfo_grpInfoBS.Left - 3, sender.Height - 2 * PresenceInfo_grpInfoBS.Top - 3)
        Catch
        End Try
    End Sub

End Class
