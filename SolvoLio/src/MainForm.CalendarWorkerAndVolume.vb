' Handles several parts of the main form. The SMS and e-mail links in the info panel start a
' message and close the info window. A background worker loops forever, reading each buddy's
' Outlook free/busy state and passing only changed buddies to the UI through ReportProgress. The
' volume buttons send a step to whichever telephony object matches protocolvar, and the selected
' volume target is shared with the dropdown through StatusVolumeSelect.Tag. The remaining handlers
' keep paired diversion checkboxes equal for the "MDE" PBX setting and forward phone toolstrip
' clicks to the matching communication strip items.
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Info"


    ''' <summary>
    ''' Builds a phonebook entry that holds only the number shown in the link and loads it as the
    ''' message recipient. It then switches the combo to the third entry and finally closes the info
    ''' window; any failure is swallowed.
    ''' </summary>
    Private Sub InfoBS_llblSMSTo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles InfoBS_llblSMSTo.LinkClicked
        Try
            Dim EntryData As New AllPhoneBooks.strucPhonebookData

            EntryData = New AllPhoneBooks.strucPhonebookData
            EntryData.Number = InfoBS_llblSMSTo.Text

            PhoneRichTextTo_SetData(Nothing, EntryData, False)

            ' Setting SelectedIndex past the end of the item list throws, so when index 2 fails
            ' the second entry is tried, and if that also fails the combo is left unchanged.
            Try
                PhoneNewCombo.SelectedIndex = 2
            Catch
                Try
                    PhoneNewCombo.SelectedIndex = 1
                Catch
                End Try
            End Try

            If InfoWindow IsNot Nothing Then
                InfoWindow.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Passes the link text to clsGeneral.MailOpen and closes the info window only if that call did
    ''' not throw.
    ''' </summary>
    Private Sub InfoBS_llblEmailTo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles InfoBS_llblEmailTo.LinkClicked
        Try
            clsGeneral.MailOpen(InfoBS_llblEmailTo.Text)

            If InfoWindow IsNot Nothing Then
                InfoWindow.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The loop has no exit, so the worker never completes. Each pass reconnects to Outlook if
    ''' needed, then walks the buddy tree two levels deep and reads each second-level node's Tag as
    ''' a buddy. For each buddy it resolves an Outlook recipient and reads the character for the
    ''' current minute from its free/busy string. It then reports the buddy only when its busy flag
    ''' or status code changed. The worker sleeps one second after each top-level group and twenty
    ''' seconds after each full pass.
    ''' </summary>
    Private Sub OutlookCalendarVisibilityBackGroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles OutlookCalendarVisibilityBackGroundWorker.DoWork
        Dim objuser As Object = Nothing
        Dim intBusyStatus As Integer = 0
        Dim Data As AllPhoneBooks.strucPhonebookData
        Dim blnresolved As Boolean
        Dim strCalendar As String = ""
        Dim intItem As Integer
        Dim intMinutes As Integer
        Dim blnBusy As Boolean

        While True
            Try
                ' Reconnection is retried on every pass, so Outlook becoming available later is
                ' picked up without restarting the worker.
                If gobjNameSpace Is Nothing Then
                    OutlookConnect(False, enumOLIntegration.ALL)
                End If
            Catch
            End Try

            Try
                If Not gobjNameSpace Is Nothing Then

                    For Each TreeNode1 As TreeNode In MainWindow.BuddyTreeView.Nodes
                        For Each TreeNode2 As TreeNode In TreeNode1.Nodes
                            Try
                                Dim Buddy As AllBuddies.strucBuddy
                                Buddy = CType(TreeNode2.Tag, AllBuddies.strucBuddy)

                                Data = Books.GetData(Buddy.PhonebookData.ID)

                                ' Reset for each buddy, so a buddy that cannot be resolved ends up
                                ' as not busy with status 0 and is reported if it previously
                                ' showed busy.
                                blnBusy = False
                                intBusyStatus = 0
                                blnresolved = False

                                If Not Data Is Nothing Then
                                    Try
                                        If Not gobjNameSpace Is Nothing Then
                                            ' A recipient cached on the buddy is reused, so
                                            ' resolution against Outlook happens only until it
                                            ' first succeeds.
                                            If Not Buddy.OLRecipient Is Nothing Then
                                                objuser = Buddy.OLRecipient
                                                blnresolved = True
                                            Else
                                                ' Only entries sourced from Outlook contacts or the
                                                ' global address list are resolved; any other source
                                                ' leaves blnresolved False.
                                                Select Case Data.DataSource
                                                    Case AllPhoneBooks.enumDataSource.OLContacts, AllPhoneBooks.enumDataSource.OLGAL
                                                        objuser = gobjNameSpace.CreateRecipient(Data.Name)
                                                        objuser.Resolve()
                                                        blnresolved = objuser.resolved
                                                        If objuser.resolved = True Then
                                                            Buddy.OLRecipient = objuser
                                                        End If
                                                End Select
                                            End If

                                            If blnresolved = True Then

                                                Try
                                                    ' Preset to "0" so that if FreeBusy throws, the
                                                    ' string is one character long. At minute 0 that
                                                    ' gives status 0; at any later minute, Substring
                                                    ' throws and the outer Catch clears both values.
                                                    strCalendar = "0"
                                                    intItem = 1
                                                    ' Outlook's FreeBusy with one-minute intervals and
                                                    ' complete format returns one digit per minute, each
                                                    ' digit an Outlook busy-status value (0 means free).
                                                    strCalendar = objuser.FreeBusy(Now, intItem, True)
                                                Catch
                                                End Try

                                                ' The code treats the string as starting at midnight
                                                ' today, so minutes since midnight give the index.
                                                ' For example, 14:30:40 gives 870.67, which CInt
                                                ' rounds to 871.
                                                intMinutes = CInt(Now.TimeOfDay.TotalMinutes)
                                                ' Any non-zero digit counts as busy, and
                                                ' intBusyStatus keeps the digit itself. For example,
                                                ' "2" sets blnBusy True and the status to 2.
                                                If Val(strCalendar.Substring(intMinutes, 1)) > 0 Then
                                                    blnBusy = True
                                                End If

                                                intBusyStatus = Val(strCalendar.Substring(intMinutes, 1))
                                            End If
                                        End If
                                    Catch
                                        ' Nothing assigned to a Boolean or Integer yields False
                                        ' and 0, so any failure while reading is recorded as free.
                                        blnBusy = Nothing
                                        intBusyStatus = Nothing

                                    End Try

                                    ' Comparing against the buddy's stored values means an
                                    ' unchanged buddy causes no store update and no UI refresh.
                                    If Not Buddy.CalendarSet = blnBusy Or Not Buddy.CalendarBusyStatus = intBusyStatus Then
                                        Buddy.CalendarSet = blnBusy
                                        Buddy.CalendarBusyStatus = intBusyStatus

                                        Buddies.ReplaceBuddy(Buddy)
                                        Buddies.ReplaceBuddyInField(Buddy)
                                        ' The buddy travels as UserState for the ProgressChanged
                                        ' handler; the percentage value 1 is not read there.
                                        OutlookCalendarVisibilityBackGroundWorker.ReportProgress(1, Buddy)
                                    End If

                                End If
                            Catch
                            End Try
                        Next
                        ' Pauses after each top-level group to spread Outlook queries over time.
                        Thread.Sleep(1000)
                    Next
                End If
            Catch ex As Exception

            End Try

            Thread.Sleep(20000)
        End While
    End Sub

    ''' <summary>
    ''' Runs in response to ReportProgress from the loop above and applies the new calendar state to
    ''' the buddy's indicator; errors are swallowed.
    ''' </summary>
    Private Sub OutlookCalendarVisibilityBackGroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles OutlookCalendarVisibilityBackGroundWorker.ProgressChanged
        Try
            Dim Buddy As AllBuddies.strucBuddy
            Buddy = CType(e.UserState, AllBuddies.strucBuddy)
            Buddy.SetCalendarIndicator()
        Catch
        End Try
    End Sub

#End Region

#Region "Audio"
    ''' <summary>
    ''' Copies the clicked item's Tag into TagText of the button's tag and shows the item's image,
    ''' which is how StatusVolumeUp_Click learns which volume target is selected.
    ''' </summary>
    Private Sub StatusVolumeSelect_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles StatusVolumeSelect.DropDownItemClicked
        Try
            Dim oldTag As strucButtonTag
            oldTag = CType(StatusVolumeSelect.Tag, strucButtonTag)

            oldTag.TagText = CStr(e.ClickedItem.Tag)
            StatusVolumeSelect.Image = e.ClickedItem.Image
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Delegates with the same sender; the shared handler tells up from down by comparing
    ''' sender.name against the two button names.
    ''' </summary>
    Private Sub StatusVolumeDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusVolumeDown.Click
        StatusVolumeUp_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Plays start.wav from the Windows media folder as click feedback, then reads the selected
    ''' target. Depending on protocolvar, it sends a scale factor, a key code or a volume value. If
    ''' the selection matches neither dropdown tag, TAPI, LVS and SIP change nothing, while TSAPI
    ''' still sends its key.
    ''' </summary>
    Private Sub StatusVolumeUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusVolumeUp.Click
        Dim myTag As strucButtonTag
        Dim intStep As Single
        Dim intPress As Integer
        Dim strSelected As String = ""

        Try
            My.Computer.Audio.Play(WinDir & "\media\start.wav", AudioPlayMode.Background)
        Catch
        End Try


        ' If the tag cannot be read, strSelected stays "" and matches no dropdown tag below.
        Try
            myTag = CType(StatusVolumeSelect.Tag, strucButtonTag)
            strSelected = myTag.TagText
        Catch
        End Try

        Try
            Select Case protocolvar
                ' TAPI and LVS scale by 10 percent up or down, passing 4 for the first dropdown
                ' target and 5 for the second.
                Case enumProtocol.TAPI, enumProtocol.LVS
                    Select Case sender.name
                        Case StatusVolumeUp.Name
                            intStep = 1.1
                        Case StatusVolumeDown.Name
                            intStep = 0.9
                    End Select

                    Select Case strSelected
                        Case StatusVolumeSelect.DropDownItems.Item(0).Tag
                            goTAPI.VolumeScale(intStep, 4)
                        Case StatusVolumeSelect.DropDownItems.Item(1).Tag
                            goTAPI.VolumeScale(intStep, 5)
                    End Select

                ' TSAPI has no target selection; it sends character code 111 for up and 110 for
                ' down as a key press.
                Case enumProtocol.TSAPI
                    Select Case sender.name
                        Case StatusVolumeDown.Name
                            intPress = 110

                        Case StatusVolumeUp.Name
                            intPress = 111
                    End Select

                    goTSAPI.TSAPIPressKey(Chr(intPress))

                ' SIP uses a larger 20 percent step and passes target index 0 or 1 to match the
                ' dropdown position.
                Case enumProtocol.SIP
                    Select Case sender.name
                        Case StatusVolumeUp.Name
                            intStep = 1.2
                        Case StatusVolumeDown.Name
                            intStep = 0.8
                    End Select

                    Select Case strSelected
                        Case StatusVolumeSelect.DropDownItems.Item(0).Tag
                            goSIP.VolumeSet(intStep, 0)
                        Case StatusVolumeSelect.DropDownItems.Item(1).Tag
                            goSIP.VolumeSet(intStep, 1)
                    End Select
            End Select

        Catch
        End Try
    End Sub

    Private Sub StatusVolumeSelect_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusVolumeSelect.DropDownOpening
    End Sub

    ''' <summary>
    ''' While Info_chkPredef is disabled, sending Escape closes the calendar as soon as it opens.
    ''' </summary>
    Private Sub Info_DateTimePicker1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Info_DateTimePicker1.DropDown
        Try
            If Info_chkPredef.Enabled = False Then
                SendKeys.Send("{ESC}")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' While Info_chkPredef is disabled, focus is moved to Info_radPredef1, so the picker cannot
    ''' keep focus.
    ''' </summary>
    Private Sub Info_DateTimePicker1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Info_DateTimePicker1.GotFocus
        Try
            If Info_chkPredef.Enabled = False Then
                Info_radPredef1.Focus()
            End If
        Catch
        End Try
    End Sub

    Private Sub Info_DateTimePicker1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Info_DateTimePicker1.KeyDown
        Try
            If Info_chkPredef.Enabled = False Then
                e = Nothing
            End If
        Catch
        End Try
    End Sub


#End Region

#Region "Diversion"

    ''' <summary>
    ''' For the "MDE" PBX, the external and internal busy boxes are kept equal. Setting Checked in
    ''' code does not raise Click, so the partner handler does not fire back.
    ''' </summary>
    Private Sub Diversion_chkBusyExtern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Diversion_chkBusyExtern.Click
        Try
            If SettingsBS.strPBX = "MDE" Then
                If Not Diversion_chkBusyExtern.Checked = Diversion_chkBusyIntern.Checked Then
                    Diversion_chkBusyIntern.Checked = Diversion_chkBusyExtern.Checked
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the handler above, copying the internal busy state onto the external box.
    ''' </summary>
    Private Sub Diversion_chkBusyIntern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Diversion_chkBusyIntern.Click
        Try
            If SettingsBS.strPBX = "MDE" Then
                If Not Diversion_chkBusyIntern.Checked = Diversion_chkBusyExtern.Checked Then
                    Diversion_chkBusyExtern.Checked = Diversion_chkBusyIntern.Checked
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same pairing rule for the no-answer boxes: for "MDE", the internal box follows the external
    ''' one.
    ''' </summary>
    Private Sub Diversion_chkNoAnswerExtern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Diversion_chkNoAnswerExtern.Click
        Try
            If SettingsBS.strPBX = "MDE" Then
                If Not Diversion_chkNoAnswerExtern.Checked = Diversion_chkNoAnswerIntern.Checked Then
                    Diversion_chkNoAnswerIntern.Checked = Diversion_chkNoAnswerExtern.Checked
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the internal no-answer state onto the external box for the "MDE" PBX.
    ''' </summary>
    Private Sub Diversion_chkNoAnswerIntern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Diversion_chkNoAnswerIntern.Click
        Try
            If SettingsBS.strPBX = "MDE" Then
                If Not Diversion_chkNoAnswerIntern.Checked = Diversion_chkNoAnswerExtern.Checked Then
                    Diversion_chkNoAnswerExtern.Checked = Diversion_chkNoAnswerIntern.Checked
                End If
            End If
        Catch
        End Try
    End Sub


#End Region

#Region "Phonetoolstrip"
    ''' <summary>
    ''' Matches the clicked item by Name and hands the matching Comm_Strip1 item to
    ''' PerformItemClick, so both strips run the same action; an unmatched name does nothing.
    ''' </summary>
    Private Sub CommToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CommToolStrip1.ItemClicked
        Try
            Select Case e.ClickedItem.Name

                Case PhoneControlToolStrip_Callback.Name
                    PerformItemClick(Comm_Strip1Callback)

                Case PhoneControlToolStrip_Campon.Name
                    PerformItemClick(Comm_Strip1Campon)

                Case PhoneControlToolStrip_Conference.Name
                    PerformItemClick(Comm_Strip1Conference)

                Case PhoneControlToolStrip_Deflect.Name
                    PerformItemClick(Comm_Strip1Deflect)

                Case PhoneControlToolStrip_DTMF.Name
                    PerformItemClick(Comm_Strip1DTMF)

                Case PhoneControlToolStrip_Hold.Name
                    PerformItemClick(Comm_Strip1Hold)

                Case PhoneControlToolStrip_Intrusion.Name
                    PerformItemClick(Comm_Strip1Intrusion)

                Case PhoneControlToolStrip_MSUAnswer.Name
                    PerformItemClick(Comm_Strip1MSUAnswer)

                Case PhoneControlToolStrip_MSUDial.Name
                    PerformItemClick(Comm_Strip1MSUDial)

                Case PhoneControlToolStrip_MSUTransfer.Name
                    PerformItemClick(Comm_Strip1MSUTransfer)

                Case PhoneControlToolStrip_Pickup.Name
                    PerformItemClick(Comm_Strip1Pickup)

                Case PhoneControlToolStrip_Recording.Name
                    PerformItemClick(Comm_Strip1Recording)

                Case PhoneControlToolStrip_Mailbox.Name
                    PerformItemClick(Comm_Strip1Mailbox)

            End Select
        Catch
        End Try
    End Sub

#End Region

End Class
