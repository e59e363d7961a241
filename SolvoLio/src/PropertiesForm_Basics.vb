' Lets the user reorder or copy profiles in a list view by dragging, and loads the selected
' profile into the editing controls. The ItemDrag handler starts a drag whose only allowed effect
' is Copy when the Ctrl flag set by KeyDown is on, and Move otherwise. DragEnter accepts only
' ListViewItem payloads, and DragDrop inserts the item at the index of the item under the cursor.
' SelectedIndexChanged first writes the previously open profile back through
' Profile_SaveOpenProfileData, then fills the grid, combos, pickers, radio buttons and weekday
' boxes from the clsStrucProfile in the item's Tag, tracking ProfileCurrent and
' ProfileLastSelectedIndex between calls.
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

#Region "Profile form"

    ''' <summary>
    ''' Dropping on empty space or onto the dragged item itself does nothing, because both leave the
    ''' condition below false.
    ''' </summary>
    Private Sub Profile_lviewProfiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Profile_lviewProfiles.DragDrop
        Dim itemToDrag As New ListViewItem() 'represents the dragged item
        Dim hitTestInfo As ListViewHitTestInfo = Nothing 'info about the place where the item is dropped
        Dim itemHitPoint As ListViewItem = Nothing 'represents the item below the dragged item

        Dim listviewEx As ListView 'represents the listview object
        listviewEx = CType(sender, ListView)

        'get the point where the item is dropped
        Dim coord As Point = listviewEx.PointToClient(Cursor.Position)
        Try
            ' The new ListViewItem only supplies the type to look for, so any payload that is not
            ' a ListViewItem is ignored.
            If e.Data.GetDataPresent(itemToDrag.GetType) Then
                itemToDrag = CType(e.Data.GetData(itemToDrag.GetType), ListViewItem)

                'test if item can be dropped on the drop point
                Try
                    ' A failed hit test leaves itemHitPoint as Nothing, so the drop is ignored
                    ' instead of raising an error.
                    hitTestInfo = listviewEx.HitTest(coord)
                    itemHitPoint = hitTestInfo.Item
                Catch
                End Try

                If Not (itemHitPoint Is Nothing) And Not (itemHitPoint Is itemToDrag) Then
                    Select Case e.AllowedEffect
                        ' ItemDrag allows exactly one effect, so AllowedEffect equals either Copy
                        ' or Move here. A clone is inserted because an item that already belongs
                        ' to the list cannot be inserted a second time.
                        Case DragDropEffects.Copy

                            listviewEx.Items.Insert(itemHitPoint.Index, itemToDrag.Clone)
                        ' The target's Index is read after the removal, so it reflects the shifted
                        ' positions. Dragging item 1 onto item 3 moves the target to 2, and the
                        ' dragged item lands at 2. Dragging item 3 onto item 1 inserts at 1.
                        ' Either way the dragged item ends up just before the target.
                        Case DragDropEffects.Move
                            'remove the element from its place
                            listviewEx.Items.Remove(itemToDrag)

                            'and insert it to its new place
                            listviewEx.Items.Insert(itemHitPoint.Index, itemToDrag)
                    End Select
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Echoing AllowedEffect makes the cursor show the copy or move effect chosen when the drag
    ''' started.
    ''' </summary>
    Private Sub Profile_lviewProfiles_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Profile_lviewProfiles.DragEnter
        Dim itemToDrag As New ListViewItem() 'represents the dragged item
        Try
            If e.Data.GetDataPresent(itemToDrag.GetType) Then
                itemToDrag = CType(e.Data.GetData(itemToDrag.GetType), ListViewItem) 'set the item
                e.Effect = e.AllowedEffect 'set the drop effect
            Else
                e.Effect = DragDropEffects.None 'no drop effect
            End If
        Catch
        End Try
    End Sub
    Private Sub Profile_lviewProfiles_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Profile_lviewProfiles.ItemDrag
        Dim itemToBeDragged(0) As ListViewItem 'represents the dragged item
        Try
            itemToBeDragged(0) = CType(e.Item, ListViewItem)
            ' Profile_CtrlPressed is maintained by the KeyDown and KeyUp handlers of this list.
            If Profile_CtrlPressed = True Then
                sender.DoDragDrop(itemToBeDragged(0), DragDropEffects.Copy)
            Else
                sender.DoDragDrop(itemToBeDragged(0), DragDropEffects.Move)
            End If
        Catch
        End Try
    End Sub
    Private Sub Profile_lviewProfiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Profile_lviewProfiles.KeyDown
        Try
            Dim keyValue As Integer = e.KeyCode
            ' Pressing any other key clears the flag, so Ctrl must be the last key pressed for a
            ' drag to copy.
            Select Case keyValue
                Case Keys.ControlKey
                    Profile_CtrlPressed = True
                Case Else
                    Profile_CtrlPressed = False
            End Select
        Catch
        End Try

    End Sub
    Private Sub Profile_lviewProfiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Profile_lviewProfiles.KeyUp
        Try
            Dim keyValue As Integer = e.KeyCode
            Select Case keyValue
                ' Delete reuses the context menu's remove handler and passes no sender or
                ' arguments.
                Case Keys.Delete
                    RemoveProfileToolStripMenuItem_Click(Nothing, Nothing)
            End Select
        Catch
        End Try
        ' The flag is cleared after the Try, so it resets on every key release even if the removal
        ' throws.
        Profile_CtrlPressed = False
    End Sub
    Private Sub Profile_lviewProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Profile_lviewProfiles.SelectedIndexChanged
        Try
            ' With nothing selected, the editor is hidden and the remove command is disabled, so
            ' there is nothing to remove or edit.
            If Profile_lviewProfiles.SelectedItems.Count <= 0 Then
                Profile_TabControl.Visible = False
                Profile_ContextMenuStrip.Items.Item("RemoveProfileToolStripMenuItem").Enabled = False
                Exit Sub
            Else
                Profile_TabControl.Visible = True
                Profile_ContextMenuStrip.Items.Item("RemoveProfileToolStripMenuItem").Enabled = True
            End If

            'only processes the profile once per selection
            Dim itm As ListViewItem = Profile_lviewProfiles.SelectedItems(0)
            ' The event also fires during deselection. Comparing indices stops a reselection of
            ' the same row from saving and reloading the form.
            If ProfileLastSelectedIndex = itm.Index Then Exit Sub

            'clearing controls
            Dim i As Integer
            ' The grid is a fixed 969-row table and is rebuilt only when it has fewer rows. List
            ' entries beyond the last row fail in the fill loop below and are not shown.
            If Profile_DataGrid.RowCount < 969 Then
                Profile_DataGrid.Rows.Clear()
                Profile_DataGrid.Rows.Add(969)
                For i = 0 To Profile_DataGrid.Rows.Count - 1
                    Profile_DataGrid.Rows(i).Cells(0).Value = ""
                    Profile_DataGrid.Rows(i).Cells(1).Value = ""
                Next
            End If

            'saving data of previously opened profile
            If Not ProfileCurrent Is Nothing Then
                ' This must run before ProfileCurrent and the controls are overwritten, so that
                ' edits to the old profile are written back to it.
                Profile_SaveOpenProfileData(ProfileCurrent)
            End If

            'reset to first page of TabControl on new selected profile
            Profile_TabControl.SelectTab(0)

            'set index of selected item
            ProfileLastSelectedIndex = itm.Index

            'get profile data from selected profile
            Dim profile As clsStrucProfile = itm.Tag
            ProfileCurrent = profile

            'Profile name
            Profile_txtProfileName.Text = profile.Name

            'type
            Try
                ' The "&" is stripped from resource 948 because the text is shown as a plain list
                ' entry. SIP replaces the list with three entries and leaves out resource 945.
                Profile_cboType.Items.Clear()
                Select Case SettingsBS.strPBX
                    Case "MDE", "BCM"
                        Profile_cboType.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 943), arrRes(SettingsBS.resvar, 944), arrRes(SettingsBS.resvar, 945)})
                    Case Else
                        Profile_cboType.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 943), arrRes(SettingsBS.resvar, 944), arrRes(SettingsBS.resvar, 945), arrRes(SettingsBS.resvar, 948).Replace("&", "")})
                End Select
                Select Case protocolvar
                    Case enumProtocol.SIP
                        Profile_cboType.Items.Clear()
                        Profile_cboType.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 943), arrRes(SettingsBS.resvar, 944), arrRes(SettingsBS.resvar, 948).Replace("&", "")})
                End Select


            Catch ex As Exception
            End Try

            Try
                'select the profile type
                Select Case Val(profile.Type)
                    Case 1
                        Profile_cboType.SelectedIndex = 0
                    Case 2
                        Profile_cboType.SelectedIndex = 3
                    Case 3 'Interval
                        Profile_cboType.SelectedIndex = 2
                    Case 4
                        Profile_cboType.SelectedIndex = 1
                End Select
            Catch
                Try
                    Profile_cboType.SelectedIndex = 0
                Catch
                End Try
            End Try

            'If pickup or dropcall is Outbound or Both Outbound and Inbound profile is only used for Pickup or Drop call and won't be recognized by SolvoLio
            Try
                ' LoggedOff values 0 to 3 select the same index. Any other value leaves the
                ' previous selection in place.
                Select Case Val(profile.LoggedOff)
                    Case 0
                        Profile_cboExecutionCondition.SelectedIndex = 0
                    Case 1
                        Profile_cboExecutionCondition.SelectedIndex = 1
                    Case 2
                        Profile_cboExecutionCondition.SelectedIndex = 2
                    Case 3
                        Profile_cboExecutionCondition.SelectedIndex = 3
                End Select
            Catch
            End Try


            Dim itemToDrag As New ListViewItem() 'represents the dragged item
            'reset the grid
            For i = 0 To Profile_DataGrid.Rows.Count - 1
                Profile_DataGrid.Rows(i).Cells(0).Value = ""
                Profile_DataGrid.Rows(i).Cells(1).Value = ""
            Next

            'reset other data
            Profile_cboInfoText.Text = ""
            Profile_txtStartCode.Text = ""
            Profile_txtEndCode.Text = ""
            Profile_txtDiversion.Text = ""

            Dim splitted() As String
            ' Cases 2 and 4 are not wrapped in a Try, so an empty DataList jumps to the outer
            ' Catch and the rest of the profile is not loaded.
            Select Case Val(profile.DataType)
                Case 1 'List
                    Profile_cboType.Text = Profile_cboType.Items.Item(0).ToString
                    Dim intNumber As Integer = -1 'counter to fill the profiles
                    For Each Data As String In profile.DataList
                        intNumber += 1
                        'adds all lines to list
                        Try
                            ' Each list entry holds two columns separated by "/", so "100/200"
                            ' gives 100 and 200. An entry without "/" fills column 0, then fails
                            ' on column 1, which stays empty.
                            splitted = Split(Data, "/")
                            Profile_DataGrid.Rows(intNumber).Cells(0).Value = splitted(0)
                            Profile_DataGrid.Rows(intNumber).Cells(1).Value = splitted(1)
                        Catch
                        End Try
                    Next
                Case 2 'InfoText
                    ' The info text entry is item 3, or item 2 in the SIP list.
                    Profile_cboType.Text = arrRes(SettingsBS.resvar, 948).Replace("&", "")
                    Profile_cboInfoText.Text = profile.DataList(0)
                Case 3 'Interval
                    Profile_cboType.Text = Profile_cboType.Items.Item(2).ToString

                    Try
                        ' An interval is stored as one "start/end" entry in the first DataList
                        ' element.
                        splitted = Split(profile.DataList(0).ToString, "/")
                        Profile_txtStartCode.Text = splitted(0)
                        Profile_txtEndCode.Text = splitted(1)
                    Catch
                    End Try
                Case 4 'Diversion
                    Profile_cboType.Text = Profile_cboType.Items.Item(1).ToString
                    Profile_txtDiversion.Text = profile.DataList(0)
            End Select

            'SELECT PROFILES
            Select Case Val(profile.TimeAlways)
                Case 1
                    Profile_cboTime.Text = Profile_cboTime.Items(0)
                Case Else
                    Profile_cboTime.Text = Profile_cboTime.Items(1)
            End Select

            Select Case Val(profile.DateAlways)
                Case 1
                    Profile_cboDate.Text = Profile_cboDate.Items(0)
                Case Else
                    Profile_cboDate.Text = Profile_cboDate.Items(1)
            End Select

            Try
                ' StartTime and EndTime are four digits, hours then minutes, so "0830" gives 8:30
                ' on today's date. The built string is converted back to a Date. A shorter value
                ' makes Substring throw, and the picker keeps its old value.
                Profile_pickStartTime.Value = Today & " " & TimeSerial(Val(profile.StartTime.Substring(0, 2)), Val(profile.StartTime.Substring(2, 2)), 0)
            Catch
            End Try
            Try
                Profile_pickEndTime.Value = Today & " " & TimeSerial(Val(profile.EndTime.Substring(0, 2)), Val(profile.EndTime.Substring(2, 2)), 0)
            Catch
            End Try
            Try
                ' Dates are stored as eight digits: a four-digit year, then a two-digit month and
                ' a two-digit day. The time part is set to midnight.
                Profile_pickStartDate.Value = DateSerial(Val(profile.StartDate.Substring(0, 4)), Val(profile.StartDate.Substring(4, 2)), Val(profile.StartDate.Substring(6, 2))) & "  " & TimeSerial(0, 0, 0)
            Catch
            End Try
            Try
                Profile_pickEndDate.Value = DateSerial(Val(profile.EndDate.Substring(0, 4)), Val(profile.EndDate.Substring(4, 2)), Val(profile.EndDate.Substring(6, 2))) & "  " & TimeSerial(0, 0, 0)
            Catch
            End Try

            'Align
            Select Case Val(profile.Align)
                Case 0 'Left
                    Profile_radAlignLeft.Checked = True
                Case 1 'Right
                    Profile_radAlignRight.Checked = True
                Case 2 'Exact
                    Profile_radExact.Checked = True
            End Select


            'Profile type
            Select Case Val(profile.Type)
                Case 0 'Caller
                    Profile_radCaller.Checked = True
                Case 1 'Last redirection
                    Profile_radLastRedirection.Checked = True
                Case 3 'CalledNumber
                    Profile_radCalled.Checked = True
                Case 2 'CustomerID
                    Profile_radCustomerID.Checked = True
            End Select

            Profile_txtDefaultTarget.Text = profile.DefaultTarget
            ' The default-target controls are put back at fixed positions every time a profile
            ' loads.
            Profile_txtDefaultTarget.Location = New Point(9, 415)
            Profile_lblDefaultTarget.Location = New Point(8, 400)

            'weekdays
            Profile_chkMonday.Checked = False
            Profile_chkTuesday.Checked = False
            Profile_chkWednesday.Checked = False
            Profile_chkThursday.Checked = False
            Profile_chkFriday.Checked = False
            Profile_chkSaturday.Checked = False
            Profile_chkSunday.Checked = False

            ' WeekDay is a string of digits, where 0 is Monday and 6 is Sunday, so "024" checks
            ' Monday, Wednesday and Friday.
            If InStr(profile.WeekDay, "0") > 0 Then Profile_chkMonday.Checked = True
            If InStr(profile.WeekDay, "1") > 0 Then Profile_chkTuesday.Checked = True
            If InStr(profile.WeekDay, "2") > 0 Then Profile_chkWednesday.Checked = True
            If InStr(profile.WeekDay, "3") > 0 Then Profile_chkThursday.Checked = True
            If InStr(profile.WeekDay, "4") > 0 Then Profile_chkFriday.Checked = True
            If InStr(profile.WeekDay, "5") > 0 Then Profile_chkSaturday.Checked = True
            If InStr(profile.WeekDay, "6") > 0 Then Profile_chkSunday.Checked = True

            'sets caller info
            CallerInfoControlSet(profile.CallerInfo, Me)
        Catch ex As Exception
            ' Any uncaught failure stops loading at that point. The remaining controls keep their
            ' previous values, and the message is logged.
            log_add("PROFILE", "Exception in Profile_lviewProfiles_SelectedIndexChanged: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the combo with the display text of each entry in the phonebook list, in list order,
    ''' then selects the first entry.
    ''' </summary>
    Public Sub IPPhone_FillPhonebooksCombo(ByRef cbo As ComboBox)
        Try
            Try
                cbo.Items.Clear()

                Dim Phonebook As AllPhoneBooks.strucPhonebook
                For Each itm As ListViewItem In Phonebook_lviewPhonebooks.Items
                    Phonebook = itm.Tag
                    cbo.Items.Add(itm.Text)
                Next
            Catch
            End Try
            Try
                ' An empty list makes this assignment throw, and the inner Catch leaves the combo
                ' with no selection.
                cbo.SelectedIndex = 0 'defaults back to ALL
            Catch
            End Try

        Catch
        End Try
    End Sub

#End Region


End Class
