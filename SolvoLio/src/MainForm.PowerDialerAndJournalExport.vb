' Handles the main form's events for the power dialer, the new-communication text box, journal
' export, tab switching and call diversion. The power dialer counts PowerDialerCounterSec down
' once per timer tick and calls PowerDialerDial when it reaches zero. The row-status context menu
' counts grid rows by their localized status text. Notes are edited in a text box laid over the
' grid: a double-click stores the target cell in PowerDialerNoteCell, TextChanged writes into that
' cell, and PDCloseAndSaveNoteTextBox ends the edit. Opening the diversion window either loads SIP
' buddy data or sends a forward query over the TCP socket.
Imports AllPhoneBooks
Imports AllCommunications


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "Power Dialer"

    Private Sub PowerDialerToolStrip_Properties_Click(sender As Object, e As EventArgs) Handles PowerDialerToolStrip_Properties.Click
        ' Opens the properties window under a wait cursor, then selects its node tagged
        ' POWERDIALER.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        OpenPropertiesWindow()
        PropertiesWindow.SelectNodeWithTag("POWERDIALER")
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    Private Sub PowerDialerTimer_Tick(sender As Object, e As EventArgs) Handles PowerDialerTimer.Tick
        Try
            ' All three conditions must hold: the PowerDialer bit in the Feature flags,
            ' PowerDialer, and PowerDialerAutomatic. If any fails, the Else branch only hides the
            ' bar. The timer is not stopped there, so ticks keep arriving without counting down.
            If (SettingsBS.Feature And enumFeature.PowerDialer) = enumFeature.PowerDialer And _
                SettingsBS.PowerDialer And SettingsBS.PowerDialerAutomatic Then
                ' Each tick takes one second off the counter and mirrors it in the bar's value,
                ' text and tooltip. For example, with the counter at 3, the next ticks show 2, 1
                ' and 0, and the tick that reaches 0 dials.
                PowerDialerCounterSec -= 1
                PowerDialerProgressBar.Value = PowerDialerCounterSec
                PowerDialerProgressBar.Text = PowerDialerCounterSec & " sec   "
                PowerDialerProgressBar.ToolTipText = PowerDialerProgressBar.Text
                MainWindow.PowerDialerProgressBar.Visible = True
                ' The timer is stopped before PowerDialerDial, so the countdown ends at zero. Code
                ' that restarts the timer must also set PowerDialerCounterSec to a fresh value.
                If PowerDialerCounterSec <= 0 Then
                    ' timer leeren, progress entfernen, weiterschaltung
                    PowerDialerTimer.Stop()
                    MainWindow.PowerDialerProgressBar.Visible = False
                    PowerDialerDial()
                End If
            Else
                MainWindow.PowerDialerProgressBar.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops the automatic countdown through PowerDialerTimerStop.
    ''' </summary>
    Private Sub PowerDialerToolStrip_Stop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PowerDialerToolStrip_Stop.Click
        PowerDialerTimerStop()
    End Sub

    Private Sub PowerDialerGridView_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles PowerDialerGridView.CellValuePushed
    End Sub

    Private Sub PanelM2_Resize(sender As Object, e As EventArgs) Handles PanelM2.Resize
        ' The splitter height is saved only while the dialer panel is shown and startup has
        ' finished. Resizes during form construction therefore do not overwrite the stored value.
        If PowerDialerPanel.Visible AndAlso Not gStartupInProgress Then
            SettingsBS.PowerDialerSplitterBar = MainWindow.PanelM2.Height
        End If
    End Sub

    Private Sub ContextMenuPowerDialer_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuPowerDialer.Opening
        Try
            ' These counters are filled on each menu opening, so the labels always show the grid's
            ' current state.
            Dim gAll As Integer
            Dim gInProgress As Integer
            Dim gFailed As Integer
            Dim gBlocked As Integer
            Dim gNotReached As Integer
            Dim gNew As Integer

            For Each gr As DataGridViewRow In PowerDialerGridView.Rows
                ' The status in column STATE is matched against display strings in the current
                ' language (row SettingsBS.resvar of arrRes). A row whose status text comes from
                ' another language row, or any other status, counts only toward All.
                Select Case gr.Cells(CInt(enumPDColumn.STATE)).Value
                    Case arrRes(SettingsBS.resvar, enumResStr.New)
                        gNew += 1
                    Case arrRes(SettingsBS.resvar, enumResStr.InProgress)
                        gInProgress += 1
                    Case arrRes(SettingsBS.resvar, enumResStr.Failed)
                        gFailed += 1
                    Case arrRes(SettingsBS.resvar, enumResStr.Blocked)
                        gBlocked += 1
                    Case arrRes(SettingsBS.resvar, enumResStr.NotReached)
                        gNotReached += 1
                End Select
                ' Every row adds to All, whether or not its status matched a case. For example, 5
                ' rows holding 2 New, 1 Failed and 2 unknown texts give All 5, New 2 and Failed 1.
                gAll += 1
            Next
            ' Only the All label is converted to proper case. The other labels use the resource
            ' text unchanged.
            PowerDialer_All.Text = StrConv(arrRes(SettingsBS.resvar, enumResStr.All), vbProperCase) & ": " & gAll
            PowerDialer_New.Text = arrRes(SettingsBS.resvar, enumResStr.New) & ": " & gNew
            PowerDialer_InProgress.Text = arrRes(SettingsBS.resvar, enumResStr.InProgress) & ": " & gInProgress
            PowerDialer_Failed.Text = arrRes(SettingsBS.resvar, enumResStr.Failed) & ": " & gFailed
            PowerDialer_Blocked.Text = arrRes(SettingsBS.resvar, enumResStr.Blocked) & ": " & gBlocked
            ' The label named PowerDialer_Done shows the NotReached count.
            PowerDialer_Done.Text = arrRes(SettingsBS.resvar, enumResStr.NotReached) & ": " & gNotReached
        Catch
        End Try
    End Sub

#End Region


#Region "Communication New RichTextbox"

    Private Sub ContextMenuNewPhoneTo_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuNewPhoneTo.ItemClicked

        ' Every action targets PhoneRichtTextTo, whichever control opened the menu. The Opening
        ' handler checks the selection of the menu's SourceControl instead.
        Dim m As RichTextBox = PhoneRichtTextTo
        Try
            ' Actions are chosen by the clicked item's Name string, so renaming a menu item
            ' silently disables its action.
            Select Case e.ClickedItem.Name
                Case "CutToolStripMenuItem" : m.Cut()
                Case "CopyToolStripMenuItem" : m.Copy()
                ' Pastes in the TEXT format only, so rich formatting on the clipboard is not
                ' inserted.
                Case "PasteToolStripMenuItem" : m.Paste(New DataFormats.Format("TEXT", 1))
                ' Assigning an empty RTF string removes the selection without touching the
                ' clipboard.
                Case "DeleteToolStripMenuItem" : m.SelectedRtf = ""
            End Select
        Catch
        End Try
    End Sub

    Private Sub ContextMenuNewPhoneTo_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuNewPhoneTo.Opening
        Try
            ' If the menu's source control is not a RichTextBox, the cast throws before any item
            ' changes, and the items keep their previous enabled state.
            Dim a As RichTextBox = CType(ContextMenuNewPhoneTo.SourceControl, RichTextBox)

            ' All items start disabled and are re-enabled only when their action can do something.
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
            PasteToolStripMenuItem.Enabled = False

            ' text available to paste
            If Clipboard.GetText.Length > 0 Then
                PasteToolStripMenuItem.Enabled = True
            End If

            ' text available  to copy oder cut
            If a.SelectionLength > 0 Then
                CopyToolStripMenuItem.Enabled = True
                CutToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            End If
        Catch
        End Try
    End Sub

#End Region


#Region "Power Dialer Note Textbx"

    Private Sub PowerDialerNoteTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PowerDialerNoteTextBox.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Escape ends note editing through the same routine as the close button.
                    PDCloseAndSaveNoteTextBox()
            End Select
        Catch
        End Try
    End Sub

    Private Sub PowerDialerNoteTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialerNoteTextBox.TextChanged
        Try
            ' The cell is updated on every keystroke, not only on close. If no note cell has been
            ' stored yet, the exception is swallowed.
            PowerDialerNoteCell.Value = PowerDialerNoteTextBox.Text
        Catch
        End Try
    End Sub

    Private Sub PowerDialerGridView_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PowerDialerGridView.ColumnHeaderMouseClick
        ' Clicking a column header, the toolstrip or the close button all end note editing, so a
        ' sort or toolbar action never leaves the overlay open.
        PDCloseAndSaveNoteTextBox()
    End Sub

    Private Sub PowerDialerToolStrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialerToolStrip1.Click
        PDCloseAndSaveNoteTextBox()
    End Sub

    Private Sub PowerDialerNoteClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialerNoteClose.Click
        PDCloseAndSaveNoteTextBox()
    End Sub


    Private Sub PowerDialerGridView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialerGridView.DoubleClick
        ' DoubleClick carries no mouse position, so the cell is found by hit-testing the current
        ' cursor position in grid coordinates.
        Dim mp As Point = PowerDialerGridView.PointToClient(System.Windows.Forms.Cursor.Position)
        Dim hti As DataGridView.HitTestInfo = PowerDialerGridView.HitTest(mp.X, mp.Y)
        Try
            If hti.Type = DataGridViewHitTestType.Cell Then
                Select Case hti.ColumnIndex
                    ' Only column NOTE opens the note editor. Double-clicks elsewhere do nothing.
                    Case enumPDColumn.NOTE
                        ' The stored cell is where TextChanged writes, so it must be set before
                        ' the text box gets its text.
                        PowerDialerNoteCell = PowerDialerGridView.Rows(hti.RowIndex).Cells(hti.ColumnIndex)
                        PowerDialerNoteTextBox.Text = CStr(PowerDialerNoteCell.Value)
                        PowerDialerGridView.EditMode = DataGridViewEditMode.EditOnEnter
                        ' The overlay starts 25 pixels down and fills the rest of the grid. For
                        ' example, a 400x300 grid gives a text box 400 wide and 275 high.
                        PowerDialerNoteTextBox.Location = New Point(0, 25)
                        PowerDialerNoteTextBox.Width = PowerDialerGridView.Width
                        PowerDialerNoteTextBox.Height = PowerDialerGridView.Height - PowerDialerNoteTextBox.Top
                        PowerDialerNoteTextBox.Visible = True
                        PowerDialerNoteTextBox.BringToFront()
                        PowerDialerNoteTextBox.Focus()
                        ' Puts the caret at the end of the existing note and scrolls there, so
                        ' typing appends.
                        PowerDialerNoteTextBox.Select(PowerDialerNoteTextBox.TextLength, 0)
                        PowerDialerNoteTextBox.ScrollToCaret()
                End Select
            End If
        Catch
        End Try
    End Sub

#End Region


    Private Sub CMS_Journal_Export_Excel_Click(sender As Object, e As EventArgs) Handles CMS_Journal_Export_Excel.Click
        Try
            Dim FileDialog As New SaveFileDialog
            With FileDialog
                .FileName = "SolvoLioJournal.xls"
                .Filter = "MS Excel (*.xls)|*.xls"
                ' With OverwritePrompt off, an existing file is chosen without confirmation. The
                ' CSV export keeps the dialog's default prompt.
                .OverwritePrompt = False
                ' The journal context menu is closed before the modal dialog opens.
                ContextMenuStripJournal.Close()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Try
                        ' Export errors are shown to the user. Failures elsewhere in the handler
                        ' are swallowed by the outer Catch.
                        export_journal_excel(.FileName)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            End With
            FileDialog.Dispose()
        Catch
        End Try
    End Sub

    Private Sub CMS_Journal_Export_File_Click(sender As Object, e As EventArgs) Handles CMS_Journal_Export_File.Click
        Try
            Dim FileDialog As New SaveFileDialog
            With FileDialog
                .FileName = "SolvoLioJournal.csv"
                .Filter = "Comma Separated File (*.csv)|*.csv"
                ContextMenuStripJournal.Close()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Try
                        ' The CSV path mirrors the Excel export: same dialog flow and error
                        ' reporting, with a different file name, filter and writer.
                        export_journal_csv(.FileName)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            End With
            FileDialog.Dispose()
        Catch
        End Try
    End Sub

    Private Sub FaxStartTimer_Tick(sender As Object, e As EventArgs) Handles FaxStartTimer.Tick
        Try
            ' Stopping first makes each Start of this timer run Fax_Start exactly once.
            FaxStartTimer.Stop()
            Fax_Start(False)
        Catch
        End Try
    End Sub

    Private Sub CMS_Journal_Filter_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CMS_Journal_Filter.DropDownItemClicked
        With CType(e.ClickedItem, ToolStripMenuItem)
            ' The clicked item's check mark is toggled here by code.
            .Checked = Not .Checked
        End With
        JournalContextMenuFilterOpenTimer.Interval = 10
        JournalContextMenuFilterOpenTimer.Enabled = True
        ' Restarts the 10 ms filter timer, then saves the selection before the filter is applied.
        JournalContextMenuFilterOpenTimer.Start()
        Journal_Filter_SaveSelection()
        Journal_FilterApply(Nothing)
    End Sub

    Private Sub Info_FreeMessage_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Info_FreeMessage.KeyPress
        Try
            ' Any key press in the free-message box selects option 8 and clears options 1 to 7, so
            ' only one option stays checked.
            Info_radPredef1.Checked = False
            Info_radPredef2.Checked = False
            Info_radPredef3.Checked = False
            Info_radPredef4.Checked = False
            Info_radPredef5.Checked = False
            Info_radPredef6.Checked = False
            Info_radPredef7.Checked = False
            Info_radPredef8.Checked = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStrip3_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip3.ItemClicked
        Select Case e.ClickedItem.Name
            Case ToolStrip3Communication.Name, ToolStrip3Journal.Name, ToolStrip3Phonebooks.Name
                For Each tb As ToolStripItem In ToolStrip3.Items
                    Try
                        Select Case tb.Name
                            Case ToolStrip3Communication.Name, ToolStrip3Journal.Name, ToolStrip3Phonebooks.Name
                        End Select
                    Catch
                    End Try
                Next
        End Select

        ' Maps the toolbar buttons to main panels. The fixed search button also opens the
        ' phonebook panel.
        Select Case e.ClickedItem.Name
            Case ToolStrip3Communication.Name : Select_MainPanel("COMMUNICATION")
            Case ToolStrip3Journal.Name : Select_MainPanel("JOURNAL")
            Case ToolStrip3Phonebooks.Name : Select_MainPanel("PHONEBOOK")
            Case ToolStripSplitButtonSearchFixed.Name : Select_MainPanel("PHONEBOOK")
        End Select
    End Sub

    Private Sub CommTabPages_CurrentPageChanged(ByVal currentPage As TabPages.TabPage, ByVal previousPage As TabPages.TabPage) Handles CommTabPages.CurrentPageChanged
        '' werden offene Telefonate visible geschaltet
        Dim c As New clsCommunication
        ' The first tab, or no tab at all, means the new-communication panel.
        If (currentPage Is CommTabPages.TabPages(0)) Or (currentPage Is Nothing) Then
            c = Communications.NewCommunication

            Try
                VideoWindow.lblReceive.Text = ""
                VideoWindow.lblSIPReceive.Text = ""
                PhoneRichtTextTo.Focus()
                PhoneRichtTextTo.ScrollToCaret()
            Catch
            End Try

            '' alle Panels unsichtbar
            PanelM1.ResumeLayout()
            PanelCommunicationNew.Visible = True
            PanelCommunicationNew.BringToFront()
            ' Every open communication's panel is hidden and its Tag is set to False, so only the
            ' new-communication panel stays visible.
            For Each c2 As clsCommunication In Communications.colCommunications
                Try
                    c2.Panel.Visible = False
                    c2.Panel.Tag = False
                Catch
                End Try
            Next
            PanelM1.ResumeLayout(True)

            Try
                ' Focus and scrolling are applied again after the panels are swapped and layout
                ' has resumed.
                PhoneRichtTextTo.Focus()
                PhoneRichtTextTo.ScrollToCaret()
            Catch
            End Try

        Else
            c = Communications.GetCommunicationFromPage(currentPage)
        End If

        ' Button states are recomputed for whichever communication is now current.
        ButtonEnabledCheck(c)
        ButtonEnabledWrite(c)
    End Sub

    Private Sub CommTabPages_DoubleClick(sender As Object, e As EventArgs) Handles CommTabPages.DoubleClick
        System.Diagnostics.Debug.WriteLine("double")
    End Sub

    Private Sub CommTabPages_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles CommTabPages.MouseDoubleClick
        System.Diagnostics.Debug.WriteLine("mousedouble")
    End Sub

    Private Sub CommTabPages_PageClosing(page As TabPages.TabPage, ByRef cancel As Boolean) Handles CommTabPages.PageClosing
        Try
            Dim c As clsCommunication = Communications.GetCommunicationFromPage(page)
            ' Closing a tab runs the communication's own close handler. The cancel flag is never
            ' set, so the tab always closes.
            c.WindowsCloseClick_Communication(Nothing, Nothing)
        Catch
        End Try
    End Sub

    Private Sub PhonebookTabPages_CurrentPageChanged(ByVal currentPage As TabPages.TabPage, ByVal previousPage As TabPages.TabPage) Handles PhonebookTabPages.CurrentPageChanged
        Try
            ' While the phonebook view is active, the TabParam check is cleared on both the new
            ' and the previous tab, with a repaint after each change. If no previous tab is stored
            ' yet, the resulting exception is swallowed.
            If MainWindow.ToolStrip3Phonebooks.Checked Then
                If currentPage.TabParam.Checked Then
                    currentPage.TabParam.Checked = False
                    MainWindow.PhonebookTabPages.Refresh()
                End If
                If PhonebookLastTabPage.TabParam.Checked Then
                    PhonebookLastTabPage.TabParam.Checked = False
                    MainWindow.PhonebookTabPages.Refresh()
                End If
            End If
        Catch
        End Try

        Try
            Dim strucB As strucPhonebook
            strucB = Books.GetSelected
            ' The bottom toolstrip is shown in select mode or for books whose data source is Web.
            strucB.ToolStripBottom.Visible = PhonebookSelectMode Or (strucB.DataSource = enumDataSource.Web)
            strucB.Panel.Visible = True
            strucB.Panel.BringToFront()
            strucB.Panel.Refresh()
        Catch ex As Exception
        End Try

        ' Stored for the next page change, which clears this tab's TabParam check.
        PhonebookLastTabPage = currentPage
    End Sub

    Private Sub StatusForward_Click(sender As Object, e As EventArgs) Handles StatusForward.Click
        Dim btgaste As strucButtonTag = sender.tag
        Dim a As Boolean = True
        ' The diversion target is the current device on the configured server.
        ' Books.UniqueStringTo of this data becomes the window title.
        gForwardPhoneData = New strucPhonebookData
        gForwardPhoneData.Number = gDevice.Device
        gForwardPhoneData.Server = SettingsBS.servernamevar
        ' The diversion window is created on first use and reused afterwards.
        If DiversionWindow Is Nothing Then DiversionWindow = New DiversionForm

        '' Activate Feature Dialog
        FeatureDiversionPanel2.Width = FeatureDiversionPanel2.Parent.Width

        ' For BCM, the four busy and no-answer checkboxes are hidden and the group shrinks to 50
        ' pixels high instead of 160.
        Select Case SettingsBS.strPBX
            Case "BCM"
                Me.Diversion_chkBusyIntern.Visible = False
                Me.Diversion_chkBusyExtern.Visible = False
                Me.Diversion_chkNoAnswerIntern.Visible = False
                Me.Diversion_chkNoAnswerExtern.Visible = False
                Me.Diversion_grpDiversion.Size = New Size(FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 50)
            Case Else
                Me.Diversion_chkBusyIntern.Visible = True
                Me.Diversion_chkBusyExtern.Visible = True
                Me.Diversion_chkNoAnswerIntern.Visible = True
                Me.Diversion_chkNoAnswerExtern.Visible = True
                Me.Diversion_grpDiversion.Size = New Size(FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 160)
        End Select

        ' The shared diversion panel is moved from this form into the diversion window.
        Me.FeatureDiversionPanel.Parent = DiversionWindow

        DiversionWindow.Text = Books.UniqueStringTo(gForwardPhoneData)
        DiversionWindow.Left = MainWindow.Left + 30
        DiversionWindow.Top = MainWindow.Top + 60
        FeatureDiversionPanel.Visible = True
        DiversionWindow.TopMost = SettingsBS.foregroundvar
        FeatureDiversionEditButtonApply.Visible = True
        DiversionWindow.SmoothVisibility.ChangeVisibilty(DiversionWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
        DiversionWindow.BringToFront()
        DiversionWindow.TopMost = SettingsBS.foregroundvar
        '' Query all diversions at the server
        Me.Diversion_UserData.ClearData()
        Diversion_UserData.AttributeComplete = True
        Diversion_UserData.VisibleOnlyNumberField = True
        Me.Diversion_chkDirect.Checked = False
        Me.Diversion_chkBusyIntern.Checked = False
        Me.Diversion_chkBusyExtern.Checked = False
        Me.Diversion_chkNoAnswerIntern.Checked = False
        Me.Diversion_chkNoAnswerExtern.Checked = False
        Me.Diversion_UserData.ComeFrom = UserDataDisplay.enumComeFrom.DiversionWindow
        Try
            ' With a SIP protocol and SIP diversion enabled, the boxes are filled from gBuddy and
            ' the four conditional checkboxes are disabled. Otherwise, a query is sent and they
            ' stay enabled.
            If (protocolvar = enumProtocol.SIP Or protocolvar = enumProtocol.TSAPI_SIP) And SettingsBS.SIPDiversion Then
                Buddies.Diversion_SetBoxes(gBuddy)
                a = False
            Else
                BSInvokeID += 1
                ' The request is a comma-separated line ended by a carriage return:
                ' REQFORWARDQUERY, the response key, the number, then the server.
                oTCPConnection.SocketClient.Send("REQFORWARDQUERY," & strResponseKey & "," & _
                             gForwardPhoneData.Number & "," & _
                             gForwardPhoneData.Server & vbCr)

                a = True
            End If
            Diversion_chkBusyIntern.Enabled = a
            Diversion_chkBusyExtern.Enabled = a
            Diversion_chkNoAnswerIntern.Enabled = a
            Diversion_chkNoAnswerExtern.Enabled = a

        Catch ex As Exception

        End Try
    End Sub

    Private Sub StatusProfile_Click(sender As Object, e As EventArgs) Handles StatusProfile.Click
        ' Same flow as the power dialer properties button, selecting the node tagged PROFILE and
        ' restoring the Default cursor.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        OpenPropertiesWindow()
        PropertiesWindow.SelectNodeWithTag("PROFILE")
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

 End Class
