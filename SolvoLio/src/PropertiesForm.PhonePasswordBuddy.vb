' Backs several property pages of the settings form: a painted two-tone edge on the bottom panel,
' audio file pickers for phone events, the emergency number list, user and super user password
' changes, buddy state colours and icons, and mailbox fields. The emergency list moves between the
' comma separated SettingsBS.EmergencyListvar string and the list box through EmergencyList_Fill
' and EmergencyList_Read. Buddy states keep their colour and icon data in each Buddy_lstviewColor
' item's Tag. Buddy_cboState_SelectedValueChanged rebuilds the Buddy_CustomPanel preview from that
' Tag, and the checkbox and default-colour handlers call it again after changing settings.
Imports System.Net
Imports System.Security

Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions

Imports Atapi
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports CustomPanelControl
Imports System.Windows.Forms

Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws two one-pixel lines across the full panel width at y=0 in GUIColor1 and y=1 in
    ''' GUIColor2, giving the panel a two-tone top edge; sender.width is resolved late bound.
    ''' </summary>
    Private Sub Panel_Bootom_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Bottom.Paint
        Dim pen1 As Pen
        Dim pen2 As Pen
        Try
            pen1 = New Pen(GUIColor1, 1)
            pen2 = New Pen(GUIColor2, 1)
            e.Graphics.DrawLine(pen1, 0, 0, sender.width, 0)
            e.Graphics.DrawLine(pen2, 0, 1, sender.width, 1)
        Catch
        End Try

        Try
            pen1 = Nothing
            pen2 = New Pen(GUIColor2, 1)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows a file dialog when the combo opens instead of using its list. The dialog's FileName is
    ''' preset to "*.*" and acts as a sentinel: if the user cancels, FileName stays "*.*" and the
    ''' combo text is not changed.
    ''' </summary>
    Private Sub Phone_cboAudioIntern_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phone_cboAudioIntern.DropDown

        Dim strDefaultFileName As String

        strDefaultFileName = "*.*"
        OpenFileDialogAudio.InitialDirectory = appPath + "Sounds"
        OpenFileDialogAudio.FileName = strDefaultFileName
        OpenFileDialogAudio.Filter = "Wave (*.wav)|*.wav|MP3 (*.mp3)|*.mp3|All files (*.*)|*.*"
        OpenFileDialogAudio.ShowDialog()
        ' The chosen path is stored in its shortened form, built by clsGeneral.ShortenFileName
        ' with appPath, and only when it differs from the current text and is not the sentinel.
        If sender.Text <> OpenFileDialogAudio.FileName AndAlso OpenFileDialogAudio.FileName <> strDefaultFileName Then sender.Text = clsGeneral.ShortenFileName(OpenFileDialogAudio.FileName, appPath)

        ' Focus and the END key put the caret at the end of the text. Switching the style to
        ' Simple and back recreates the combo, which closes the drop-down list this event opened.
        sender.focus()
        SendKeys.SendWait("{END}")
        sender.DropDownStyle = ComboBoxStyle.Simple
        sender.DropDownStyle = ComboBoxStyle.DropDown

    End Sub

    ''' <summary>
    ''' Works like the internal audio picker, except that a cancelled dialog leaves at once. In that
    ''' case the focus, caret and style steps below are skipped.
    ''' </summary>
    Private Sub Phone_cboAudioExtern_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phone_cboAudioExtern.DropDown

        Dim strDefaultFileName As String

        strDefaultFileName = "*.*"
        OpenFileDialogAudio.InitialDirectory = appPath + "Sounds"
        OpenFileDialogAudio.FileName = strDefaultFileName
        OpenFileDialogAudio.Filter = "Wave (*.wav)|*.wav|MP3 (*.mp3)|*.mp3|All files (*.*)|*.*"
        OpenFileDialogAudio.ShowDialog()
        If OpenFileDialogAudio.FileName = strDefaultFileName Then Exit Sub
        Phone_cboAudioExtern.Text = clsGeneral.ShortenFileName(OpenFileDialogAudio.FileName, appPath)

        sender.focus()
        SendKeys.SendWait("{END}")
        sender.DropDownStyle = ComboBoxStyle.Simple
        sender.DropDownStyle = ComboBoxStyle.DropDown

    End Sub

    Private Sub Phone_cboCallArrives_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cboCallArrives.TextChanged
    End Sub

    Private Sub Phone_cboCallClears_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cboCallClears.TextChanged
    End Sub

    Private Sub Phone_cboAudioIntern_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cboAudioIntern.TextChanged
    End Sub

    Private Sub Phone_cboAudioExtern_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_cboAudioExtern.TextChanged
    End Sub

    ''' <summary>
    ''' Adds the trimmed text as a new emergency number unless an entry with exactly that text
    ''' already exists. On a duplicate it exits and leaves the text box as typed. An empty entry is
    ''' not rejected here.
    ''' </summary>
    Private Sub NumberingPlan_cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumberingPlan_cmdAdd.Click
        Try
            Dim intLoop As Integer
            Dim strLookForString As String

            strLookForString = NumberingPlan_txtEmergencyNew.Text.Trim
            For intLoop = 1 To NumberingPlan_EmergencyList.Items.Count
                If NumberingPlan_EmergencyList.Items(intLoop - 1) = strLookForString Then Exit Sub
            Next intLoop
            NumberingPlan_EmergencyList.Items.Add(strLookForString)
            NumberingPlan_txtEmergencyNew.Text = ""
            NumberingPlan_EmergencyList.Focus()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Walks from the last index down to the first so that RemoveAt never shifts an item that has
    ''' not been checked yet. For example, with items 0 and 2 selected out of three, removing 2
    ''' first leaves index 0 still valid.
    ''' </summary>
    Private Sub NumberingPlan_cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumberingPlan_cmdRemove.Click
        Try
            Dim intLoop As Integer

            For intLoop = NumberingPlan_EmergencyList.Items.Count To 1 Step -1
                Try
                    If NumberingPlan_EmergencyList.GetSelected(intLoop - 1) Then
                        NumberingPlan_EmergencyList.Items.RemoveAt(intLoop - 1)
                    End If
                Catch
                End Try
            Next intLoop
            NumberingPlan_EmergencyList.Focus()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from SettingsBS.EmergencyListvar. Entries that are empty after trimming,
    ''' such as the one after a trailing comma, are dropped. A failure on one entry skips only that
    ''' entry.
    ''' </summary>
    Private Sub EmergencyList_Fill()
        'This Sub will fill the list with the Variable strting seperated with commas
        Dim arrEmergencyNumbers() As String
        Dim intLoop As Integer
        Dim strEmergencyNumber As String = ""

        Try
            ' Sorted is set before the items are added, so the list shows them in order whatever
            ' order the string holds.
            NumberingPlan_EmergencyList.Sorted = True
            arrEmergencyNumbers = SettingsBS.EmergencyListvar.Split(",")


            NumberingPlan_EmergencyList.Items.Clear()
            For intLoop = 1 To arrEmergencyNumbers.Length
                Try
                    strEmergencyNumber = arrEmergencyNumbers(intLoop - 1)
                    strEmergencyNumber = strEmergencyNumber.Trim
                    If strEmergencyNumber.Length > 0 Then
                        ' The test uses the trimmed value, but the untrimmed split entry is what
                        ' gets added.
                        NumberingPlan_EmergencyList.Items.Add(arrEmergencyNumbers(intLoop - 1))
                    End If
                Catch
                End Try
            Next intLoop
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Serialises the list back into SettingsBS.EmergencyListvar. Every item gets a trailing comma,
    ''' and EmergencyList_Fill discards the resulting empty last entry on reload.
    ''' </summary>
    Private Sub EmergencyList_Read()
        Try
            Dim intLoop As Integer

            SettingsBS.EmergencyListvar = ""
            For intLoop = 1 To NumberingPlan_EmergencyList.Items.Count
                SettingsBS.EmergencyListvar = SettingsBS.EmergencyListvar & NumberingPlan_EmergencyList.Items(intLoop - 1) & ","
            Next intLoop
            ' Because the list is sorted, an empty item comes first, so its leading comma is
            ' removed here: items "", "110", "112" give ",110,112," and then "110,112,". With no
            ' items the string is empty, Substring throws, and the Catch leaves EmergencyListvar
            ' empty.
            If SettingsBS.EmergencyListvar.Substring(0, 1) = "," Then
                SettingsBS.EmergencyListvar = SettingsBS.EmergencyListvar.Substring(1)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Unlocks the fields for changing the user password. Password_cmdUserOK_Click locks them
    ''' again.
    ''' </summary>
    Private Sub Password_cmdUserChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_cmdUserChange.Click
        Try
            Password_lblUser.Enabled = True
            Password_lblUserNew.Enabled = True
            Password_lblUserNewConfirm.Enabled = True
            Password_txtUser.Enabled = True
            Password_txtUserNew.Enabled = True
            Password_txtUserNewConfirm.Enabled = True
            Password_cmdUserOK.Enabled = True
            Password_txtUser.Focus()
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' The old password must match the stored one ignoring case, and the new entry must match its
    ''' confirmation ignoring case. The new password is then stored exactly as typed in both
    ''' blfpasswordvar and LogonPassword.
    ''' </summary>
    Private Sub Password_cmdUserOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_cmdUserOK.Click
        Dim blnResult As Boolean = False
        Try
            Select Case Password_txtUser.Text.ToUpper
                Case SettingsBS.blfpasswordvar.ToUpper
                    If Password_txtUserNew.Text.ToUpper = Password_txtUserNewConfirm.Text.ToUpper Then
                        SettingsBS.blfpasswordvar = Password_txtUserNew.Text
                        SettingsBS.LogonPassword = SettingsBS.blfpasswordvar
                        blnResult = True
                    End If
            End Select
        Catch
        End Try
        ' The fields are disabled and cleared whether or not the change succeeded. An exception
        ' inside the check also counts as failure.
        Password_lblUser.Enabled = False
        Password_lblUserNew.Enabled = False
        Password_lblUserNewConfirm.Enabled = False
        Password_txtUser.Enabled = False
        Password_txtUserNew.Enabled = False
        Password_txtUserNewConfirm.Enabled = False
        Password_cmdUserOK.Enabled = False
        Password_txtUserNew.Text = ""
        Password_txtUserNewConfirm.Text = ""
        Password_txtUser.Text = ""
        ' One of two localized strings from arrRes reports success or failure.
        If blnResult Then
            MsgBox(arrRes(SettingsBS.resvar, 1351))
        Else
            MsgBox(arrRes(SettingsBS.resvar, 688))
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the fields for changing the super user password. Password_cmdSuperUserOK_Click locks
    ''' them again.
    ''' </summary>
    Private Sub Password_cmdSuperUserChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_cmdSuperUserChange.Click
        Try
            Password_lblSuperUser.Enabled = True
            Password_lblSuperUserNew.Enabled = True
            Password_lblSuperUserNewConfirm.Enabled = True
            Password_txtSuperUser.Enabled = True
            Password_txtSuperUserNew.Enabled = True
            Password_txtSuperUserNewConfirm.Enabled = True
            Password_cmdSuperUserOK.Enabled = True
            Password_txtSuperUser.Focus()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same case-insensitive checks as the user password change, but only
    ''' blfmasterpasswordvar is updated.
    ''' </summary>
    Private Sub Password_cmdSuperUserOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_cmdSuperUserOK.Click
        Dim blnResult As Boolean = False
        Try
            Select Case Password_txtSuperUser.Text.ToUpper
                Case SettingsBS.blfmasterpasswordvar.ToUpper
                    If Password_txtSuperUserNew.Text.ToUpper = Password_txtSuperUserNewConfirm.Text.ToUpper Then
                        SettingsBS.blfmasterpasswordvar = Password_txtSuperUserNew.Text
                        blnResult = True
                    End If
            End Select
        Catch
        End Try

        Password_lblSuperUser.Enabled = False
        Password_lblSuperUserNew.Enabled = False
        Password_lblSuperUserNewConfirm.Enabled = False
        Password_txtSuperUser.Enabled = False
        Password_txtSuperUserNew.Enabled = False
        Password_txtSuperUserNewConfirm.Enabled = False
        Password_cmdSuperUserOK.Enabled = False
        Password_txtSuperUserNew.Text = ""
        Password_txtSuperUserNewConfirm.Text = ""
        Password_txtSuperUser.Text = ""

        If blnResult Then
            MsgBox(arrRes(SettingsBS.resvar, 1351))
        Else
            MsgBox(arrRes(SettingsBS.resvar, 688))
        End If
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged also fires when the selection becomes empty. SelectedItems(0) then
    ''' throws, the Catch skips the colour update, and only the Invalidate below runs.
    ''' </summary>
    Private Sub Buddy_lstviewColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_lstviewColor.SelectedIndexChanged
        Dim objCurrencyCode As New strucBuddyListViewTag
        Try
            Dim item As ListViewItem = Buddy_lstviewColor.SelectedItems(0)
            objCurrencyCode = CType(item.Tag, strucBuddyListViewTag)

            If Color_chkColorBuddy.Checked Then
                Buddy_CustomPanel.BackColor = objCurrencyCode.BackColor
            Else
                Buddy_CustomPanel.BackColor = Color.Transparent
            End If
            ' The hot colour follows the back colour, so the preview does not change on hover.
            Buddy_CustomPanel.BackColorHot2 = Buddy_CustomPanel.BackColor
        Catch

        End Try
        Buddy_CustomPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' The dialog's Font is applied even when the dialog is cancelled, in which case it is the
    ''' dialog's current font.
    ''' </summary>
    Private Sub Buddy_cmdTextFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdTextFont.Click
        Try
            FontDialogBuddy.ShowDialog()
            Buddy_CustomPanel.Font = FontDialogBuddy.Font
            Buddy_CustomPanel.Refresh()
        Catch
        End Try
    End Sub

    Private Sub Buddy_cmdTextColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdTextColor.Click
        ' The colour dialog is seeded with the stored SettingsBS.forecolorvar, not with the
        ' preview's current fore colour.
        ColorDialogBuddy.Color = clsGeneral.ColorFromRGBvalue(SettingsBS.forecolorvar)
        Try
            ColorDialogBuddy.ShowDialog()
            Buddy_CustomPanel.ForeColor = ColorDialogBuddy.Color
            Buddy_CustomPanel.Invalidate()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' If nothing is selected, the first state is selected so that a Tag is always available. This
    ''' fails if the list has no items.
    ''' </summary>
    Private Sub Buddy_cmdColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdColor.Click
        If Buddy_lstviewColor.SelectedItems.Count = 0 Then Buddy_lstviewColor.Items(0).Selected = True
        Dim item As ListViewItem = Buddy_lstviewColor.SelectedItems(0)
        Dim ObjCurrencyCode As strucBuddyListViewTag = CType(item.Tag, strucBuddyListViewTag)
        ' Nothing for a Color is the empty default, so the dialog is seeded only when this state
        ' already has a colour.
        If ObjCurrencyCode.BackColor <> Nothing Then ColorDialogBuddy.Color = ObjCurrencyCode.BackColor
        ColorDialogBuddy.ShowDialog()
        ' An empty colour clears the state's colour, and the preview falls back to the GUI colours
        ' or transparent depending on Color_chkColorBuddy.
        If ColorDialogBuddy.Color = Nothing Then
            ObjCurrencyCode.BackColor = Nothing
            If Color_chkColorBuddy.Checked Then
                Buddy_CustomPanel.BackColor = GUIColor2
                Buddy_CustomPanel.BackColor2 = GUIColor1
            Else
                Buddy_CustomPanel.BackColor = Color.Transparent
                Buddy_CustomPanel.BackColor2 = Color.Transparent
            End If
            Buddy_CustomPanel.BackColorHot = Buddy_CustomPanel.BackColor2
            Buddy_CustomPanel.BackColorHot2 = Buddy_CustomPanel.BackColor
        Else
            ' The changed tag value is written back to the item's Tag so that later reads of this
            ' state see the new colour.
            ObjCurrencyCode.BackColor = ColorDialogBuddy.Color
            Buddy_lstviewColor.SelectedItems(0).Tag = ObjCurrencyCode
            Buddy_CustomPanel.BackColor = ObjCurrencyCode.BackColor
            If Color_chkColorBuddy.Checked Then
                Buddy_CustomPanel.BackColor2 = GUIColor1
            Else
                Buddy_CustomPanel.BackColor2 = Color.Transparent
            End If
            ' The hot colours are the normal colours swapped, which reverses the gradient on
            ' hover.
            Buddy_CustomPanel.BackColorHot = Buddy_CustomPanel.BackColor2
            Buddy_CustomPanel.BackColorHot2 = Buddy_CustomPanel.BackColor
        End If
        Buddy_CustomPanel.Refresh()
    End Sub


    ''' <summary>
    ''' Enables the icon button to match the checkbox, then redraws the preview by calling the state
    ''' handler directly. This works because that handler reads neither of its arguments.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_chkUseIcon.CheckedChanged
        Buddy_cmdIcon.Enabled = sender.checked
        Buddy_cboState_SelectedValueChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Finds the buddy list item whose text equals the selected state and exits if there is none.
    ''' Otherwise it selects that item and applies its Tag's colour and icon to the preview
    ''' according to the two Use checkboxes.
    ''' </summary>
    Private Sub Buddy_cboState_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cboState.SelectedValueChanged
        Dim objCurrencyCode As New strucBuddyListViewTag
        Dim itemBuddyListView As New ListViewItem
        Dim blnFound As Boolean
        For Each itemBuddyListView In Buddy_lstviewColor.Items
            If itemBuddyListView.Text = Buddy_cboState.Text Then
                blnFound = True
                Exit For
            End If
        Next

        If Not blnFound Then Exit Sub

        itemBuddyListView.Selected = True
        Try
            objCurrencyCode = CType(itemBuddyListView.Tag, strucBuddyListViewTag)

            If Buddy_chkUseColor.Checked Then
                Try
                    Buddy_CustomPanel.BackColor = objCurrencyCode.BackColor
                    Buddy_CustomPanel.BackColorHot2 = Color.Transparent
                Catch
                End Try
            Else
                Buddy_CustomPanel.BackColor = Color.Transparent
                Buddy_CustomPanel.BackColorHot2 = Color.Transparent
            End If

            If Buddy_chkUseIcon.Checked Then
                If objCurrencyCode.Icon Is Nothing Then
                    Try
                        ' WebRequest.Create accepts an absolute local path as a file URI as well
                        ' as a web address. If the load fails, the image registered under the
                        ' state's ImageKeyDefault is used instead.
                        Buddy_picSample.Image = Image.FromStream(WebRequest.Create(objCurrencyCode.IconFile).GetResponse().GetResponseStream)
                    Catch
                        Buddy_picSample.Image = MainForm.ImageListGeneral15.Images(objCurrencyCode.ImageKeyDefault)
                    End Try
                Else
                    Buddy_picSample.Image = MainForm.ImageListGeneral15.Images(objCurrencyCode.ImageKeyDefault)
                End If
            Else
                Buddy_picSample.Image = Nothing
            End If
            Buddy_CustomPanel.Invalidate()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an icon file for the selected state. The preview is shown first, and the
    ''' path is stored in the Tag only if the file loads as an image, so an unreadable file leaves
    ''' the Tag unchanged.
    ''' </summary>
    Private Sub Buddy_cmdIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdIcon.Click
        Dim ObjCurrencyCode As strucBuddyListViewTag
        If Buddy_lstviewColor.SelectedItems.Count = 0 Then Buddy_lstviewColor.Items(0).Selected = True
        Dim item As ListViewItem = Buddy_lstviewColor.SelectedItems(0)
        ObjCurrencyCode = CType(item.Tag, strucBuddyListViewTag)

        OpenFileDialogIcon.InitialDirectory = appPath + "Icons"
        OpenFileDialogIcon.Filter = "Icon (*.ico)|*.ico|Icon (*.png)|*.png|All files (*.*)|*.*"
        Dim strDefaultFileName As String = "*.*"
        OpenFileDialogIcon.FileName = strDefaultFileName
        OpenFileDialogIcon.ShowDialog()
        If OpenFileDialogIcon.FileName <> strDefaultFileName Then
            Try
                Buddy_picSample.Image = Image.FromStream(WebRequest.Create(OpenFileDialogIcon.FileName).GetResponse().GetResponseStream)
                ObjCurrencyCode.IconFile = OpenFileDialogIcon.FileName
                ' The Tag is cleared and then set again with the updated value that holds the new
                ' IconFile.
                Buddy_lstviewColor.SelectedItems(0).Tag = Nothing
                Buddy_lstviewColor.SelectedItems(0).Tag = ObjCurrencyCode
            Catch
            End Try
        End If
        Buddy_CustomPanel.Refresh()

    End Sub

    ''' <summary>
    ''' Enables the colour button to match the checkbox, then redraws the preview through the state
    ''' handler.
    ''' </summary>
    Private Sub Buddy_chkUseColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_chkUseColor.CheckedChanged
        Buddy_cmdColor.Enabled = sender.checked
        Buddy_cboState_SelectedValueChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A click on the sample picture is forwarded to the panel's MouseDown handler, so both respond
    ''' in the same way.
    ''' </summary>
    Private Sub Buddy_picSample_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Buddy_picSample.MouseDown
        Buddy_CustomPanel_MouseDown(sender, e)
    End Sub

    Private Sub Buddy_CustomPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Buddy_CustomPanel.MouseDown

    End Sub

    ''' <summary>
    ''' Resets IDLE, ALERTING, ALERTING2 and BUSY to fixed colours and built-in icons. Other tags
    ''' keep their colour and icon, but every item's IconFile is cleared, so custom icon files are
    ''' dropped for all states.
    ''' </summary>
    Private Sub Buddy_cmdDefaultColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_cmdDefaultColors.Click
        Dim objCurrencyCode As New strucBuddyListViewTag
        Dim itemBuddyListView As New ListViewItem
        Dim strTag As String

        For Each itemBuddyListView In Buddy_lstviewColor.Items
            objCurrencyCode = CType(itemBuddyListView.Tag, strucBuddyListViewTag)
            strTag = objCurrencyCode.strTAG
            If strTag = "IDLE" Then
                objCurrencyCode.BackColor = Color.Gray
                objCurrencyCode.Icon = MainWindow.ImageListGeneral15.Images("BUTTONGREY")
            ElseIf strTag = "ALERTING" Then
                objCurrencyCode.BackColor = Color.IndianRed
                objCurrencyCode.Icon = MainWindow.ImageListGeneral15.Images("BUTTONRED")
            ElseIf strTag = "ALERTING2" Then
                objCurrencyCode.BackColor = Color.Gold
                objCurrencyCode.Icon = MainWindow.ImageListGeneral15.Images("BUTTONRED2")
            ElseIf strTag = "BUSY" Then
                objCurrencyCode.BackColor = Color.Gold
                objCurrencyCode.Icon = MainWindow.ImageListGeneral15.Images("BUTTONYELLOW")
            End If
            objCurrencyCode.IconFile = ""
            itemBuddyListView.Tag = objCurrencyCode
        Next

        ' Redraws the preview for the currently chosen state using the new defaults.
        Buddy_cboState_SelectedValueChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Enables the mailbox type, number and authority fields only while the mailbox is marked as
    ''' used. It then calls UM_Initiate_VoiceMessageControl after each toggle.
    ''' </summary>
    Private Sub Mailbox_chkUsed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mailbox_chkUsed.CheckedChanged
        Mailbox_lblType.Enabled = Mailbox_chkUsed.Checked
        Mailbox_cboType.Enabled = Mailbox_chkUsed.Checked
        Mailbox_lblNumber.Enabled = Mailbox_chkUsed.Checked
        Mailbox_txtNumber.Enabled = Mailbox_chkUsed.Checked
        Mailbox_lblAuthority.Enabled = Mailbox_chkUsed.Checked
        Mailbox_txtAuthority.Enabled = Mailbox_chkUsed.Checked
        UM_Initiate_VoiceMessageControl()
    End Sub
End Class
