' Handles the phonebook tab buttons, the general phonebook grid and clicked phone links in an
' embedded browser. Clicking a tab button restyles every padded tab button, shows only the panel
' of the matching phonebook and switches the main window to the phonebook panel. Grid mouse
' handlers detect double clicks themselves through DoubleClickFlag and a timer, adjust the row
' selection and start a drag of the selected rows, which DragEnter accepts. A double click either
' presses the phonebook's select button or, depending on settings, puts the number into the phone
' field or opens the editor. Sorting re-stripes the row colours.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Web

Imports System.Threading
Imports System.IO
Imports System.ComponentModel

Partial Public Class AllPhoneBooks

    Public Expanded As Boolean
    Public SelectWindow As NameSelectionForm

    ''' <summary>
    ''' Set by the first left press on the grid and cleared by the next one, which is then handled
    ''' as a double click.
    ''' </summary>
    Private DoubleClickFlag As Boolean
    Public PhoneDataResult As strucPhonebookData

    Public LastSelectedPhonebook As strucPhonebook

    Public WithEvents ContextMenuAddToPhonebook As ContextMenuStrip


    Private Sub ButtonPhonebookGeneral_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPhonebookGeneral.ButtonClick

        ' The tag is read late-bound because Option Strict is off.
        Dim b As strucButtonTag = sender.tag

        'MsgBox("Phonebook Tab pressed")
        Try
            Dim Button As ToolStripSplitButton

            b.Checked2 = False

            ' Only items with a left padding are treated as phonebook tabs; other items on the
            ' strip keep their look.
            For Each Button In MainWindow.ToolStripPhonebook.Items
                If Button.Padding.Left > 0 Then
                    If Button Is sender Then
                        Button.Font = New Font(Button.Font.FontFamily, Button.Font.Size, FontStyle.Bold)

                        ' The checked flag set here lets MouseLeave keep the wider offset on the
                        ' active tab.
                        Button.Tag.checked = True
                        ' The text is trimmed before the offset is prefixed, so repeated clicks do
                        ' not pile up leading blanks.
                        Button.Text = GUIBlankoffset5 & Button.Text.Trim
                    Else
                        Button.Font = New Font(Button.Font.FontFamily, Button.Font.Size, FontStyle.Regular)
                        Button.Tag.checked = False

                        Button.Text = GUIBlankoffset4 & Button.Text.Trim
                    End If
                End If
            Next


            Dim Phonebook As strucPhonebook

            ' The phonebook whose Tab is the clicked button gets its panel shown and its columns
            ' corrected; every other phonebook's panel is hidden.
            For Each Phonebook In colPhonebooks
                Try
                    If sender Is Phonebook.Tab Then
                        Phonebook.Panel.Visible = True
                        MainWindow.PhonebookTabPages.CurrentPage = Phonebook.TabPage
                        Phonebook.ColumnOrderWidthCorrect()
                        Select Case Phonebook.DataSource
                            Case enumDataSource.File
                                ' Only file-based phonebooks update the last selected phonebook.
                                Books.LastSelectedPhonebook = Phonebook
                        End Select
                    Else
                        Phonebook.Panel.Visible = False
                    End If
                Catch
                    ' If showing or setting up the matched panel fails, the panel is hidden
                    ' instead so that it is not left half shown.
                    Try
                        Phonebook.Panel.Visible = False
                    Catch
                    End Try
                End Try
            Next

            MainWindow.Select_MainPanel("PHONEBOOK")

            MainWindow.Form_SetLastSelectedItem(sender)

        Catch ex As Exception
            MsgBox("error in  ButtonPhonebookGeneral: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The menu opens on a right click or on a press in the leftmost 12 pixels, so a left press at
    ''' X=5 opens it and one at X=20 does not. ToolStripComeFrom records which control opened the
    ''' shared menu.
    ''' </summary>
    Private Sub ButtonPhonebookGeneral_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonPhonebookGeneral.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Or e.X < 12 Then
            ToolStripComeFrom = "ButtonPhonebookGeneral"
            ' Mouse coordinates are relative to the button, so the button's top is added to place
            ' the menu on the owning strip.
            MainWindow.ContextMenuStripPhonebook.Show(sender.owner, e.X, e.Y + sender.bounds.top)

        End If
    End Sub


    Private Sub ButtonPhonebookGeneral_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonPhonebookGeneral.MouseMove

    End Sub

    Private Sub ButtonPhonebookGeneral_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPhonebookGeneral.MouseEnter
        ' Hovering gives the button the wider offset that the active tab uses.
        sender.Text = GUIBlankoffset5 & sender.text.trim


        Exit Sub
    End Sub

    Private Sub ButtonPhonebookGeneral_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPhonebookGeneral.MouseLeave

        ' The checked (active) tab keeps its wider offset when the mouse leaves.
        If sender.Tag.checked = True Then Exit Sub
        sender.Text = GUIBlankoffset4 & sender.text.trim

        Exit Sub
    End Sub

    ''' <summary>
    ''' Intercepts telephone links and dials them instead of navigating.
    ''' </summary>
    Private Sub WebBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)


        Try
            Dim number As String = ""
            'click on phonenumber in webbrowser

            If e.Url.ToString.StartsWith("tel:", StringComparison.OrdinalIgnoreCase) Or _
            e.Url.ToString.StartsWith("tel=", StringComparison.OrdinalIgnoreCase) Then
                ' "tel:" and "tel=" are four characters, so "tel:+4930123" leaves "+4930123";
                ' "callto:" below is seven characters.
                number = e.Url.ToString.Substring(4)
            End If

            If e.Url.ToString.StartsWith("callto:", StringComparison.OrdinalIgnoreCase) Then
                number = e.Url.ToString.Substring(7)
            End If

            ' Navigation is cancelled only when a number was found, so ordinary links still load;
            ' a failing dial is ignored, but the navigation is still cancelled.
            If number.Length > 0 Then
                Dim NewCommunication As AllCommunications.clsCommunication

                Try
                    NewCommunication = New AllCommunications.clsCommunication
                    NewCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
                    modApplication.Phone_Command("DIAL", NewCommunication, prepare_number(number, Nothing), "", Nothing)

                Catch
                End Try
                e.Cancel = True
            End If
        Catch
        End Try
    End Sub

    Private Sub DataGridGeneral_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridGeneral.DragEnter
        ' A one-element array serves only to obtain the DataGridViewRow() type, which is what
        ' MouseDown hands to DoDragDrop.
        Dim allowedDrapdropDataTypes As DataGridViewRow() = New DataGridViewRow(0) {}

        If e.Data.GetDataPresent(allowedDrapdropDataTypes.GetType()) Then
            e.Effect = e.AllowedEffect
        End If
    End Sub

    Private Sub DataGridGeneral_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridGeneral.KeyDown
        Dim datagrid As DataGridView = sender
        Dim Row As DataGridViewRow

        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Delete
                    ' The context-menu opening logic runs first so the delete item is prepared
                    ' exactly as for a right click before it is clicked.
                    MainWindow.ContextMenuStripPhonebook_Opening(Nothing, Nothing)
                    PerformItemClick(MainWindow.Phonebook_DeleteEntry)

                Case Windows.Forms.Keys.Escape
                    For Each Row In datagrid.Rows
                        Row.Selected = False
                    Next
            End Select
        Catch
        End Try
    End Sub

    Private Sub DataGridGeneral_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridGeneral.MouseDown

        Dim rowIndex As Integer = 0

        Dim datagrid As DataGridView = sender

        ' Presses on the column headers are ignored here.
        If e.Y < datagrid.ColumnHeadersHeight Then Exit Sub

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Try
                    ' A second left press while the flag is still set counts as a double click and
                    ' skips selection and drag.
                    If DoubleClickFlag Then
                        DoubleClickFlag = False
                        Try
                            DoubleClickDetectionTimer.Stop()
                        Catch
                        End Try
                        DataGridGeneral_DoubleClick(sender)
                        Exit Sub
                    Else
                        DoubleClickFlag = True

                        DoubleClickDetectionTimer.Start()
                    End If
                Catch
                End Try

                Try
                    ' A plain click with at most one row selected and no Ctrl or Shift replaces
                    ' the selection with the clicked row. Below the last row the hit test gives
                    ' row -1, the lookup fails and the error is swallowed, leaving no row
                    ' selected.
                    If sender.SelectedRows.Count <= 1 And _
                    Not clsGeneral.IsKeyPressed(Keys.ControlKey) And _
                    Not clsGeneral.IsKeyPressed(Keys.ShiftKey) Then

                        Dim HitTestInfo As DataGridView.HitTestInfo = sender.HitTest(e.X, e.Y)
                        Try
                            sender.SelectedRows(0).Selected = False
                        Catch
                        End Try
                        sender.Rows(HitTestInfo.RowIndex).Selected = True

                    End If

                Catch
                End Try


                Try
                    ' The array is sized to the selection, so with no selected rows it is empty
                    ' and an empty row array is dragged.
                    Dim rows(datagrid.SelectedRows.Count - 1) As DataGridViewRow
                    Dim Row As DataGridViewRow

                    For Each Row In datagrid.SelectedRows
                        rows(rowIndex) = Row
                        rowIndex += 1
                    Next

                    ' DoDragDrop returns only when the drag ends.
                    datagrid.DoDragDrop(rows, DragDropEffects.Copy)
                Catch
                End Try

            Case Windows.Forms.MouseButtons.Right
                Try
                    If datagrid.SelectedRows.Count > 0 Then
                    Else
                    End If
                    ToolStripComeFrom = "DataGridGeneral"

                    MainWindow.ContextMenuStripPhonebook.Show(sender, e.Location)
                Catch
                End Try

        End Select
    End Sub

    Private Sub DataGridGeneral_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridGeneral.MouseEnter
        Try
        Catch
        End Try
        Exit Sub
    End Sub

    Private Sub DataGridGeneral_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridGeneral.MouseUp
        Dim datagrid As DataGridView = sender
        If datagrid.SelectedRows.Count > 0 Then
        End If


    End Sub


    Private Sub DataGridGeneral_DoubleClick(ByVal sender As Object)
        Try
            Dim datagrid As DataGridView = sender

            ' The current phonebook decides the action. In a selection context its bottom select
            ' button is visible and is clicked.
            Dim Phonebook As strucPhonebook = Books.GetSelected


            If Phonebook.ToolStripBottom.Visible And Phonebook.Bottom_Select.Visible Then
                Phonebook.Bottom_Select.PerformClick()
            Else
                'no GUI but direct dial
                Dim myPhonebookDataLines As strucPhonebookData
                Select Case SettingsBS.MouseDoubleClick
                    Case Phonebookmouse_DoubleClick.Insert_phoneNumber
                        ' The first selected row's Tag holds the entry data. This branch reads the
                        ' grid of GetSelected, while the other branch reads the sender grid.
                        myPhonebookDataLines = GetSelected().DataGrid.SelectedRows(0).Tag

                        MainWindow.PhoneRichTextTo_SetData(Nothing, myPhonebookDataLines, False)

                        ' The combo is set to its first choice and the Up button pressed so that
                        ' the inserted number is taken over.
                        MainWindow.PhoneNewCombo.Text = PhoneNewComboSelections(0)

                        MainWindow.PhoneControlToolStrip_Up.PerformClick()
                    Case Else
                        myPhonebookDataLines = datagrid.SelectedRows(0).Tag

                        Books.OpenEditDialogbyDataGUID(myPhonebookDataLines.ID)
                End Select


            End If

        Catch
        End Try
    End Sub


    Private Sub DataGridGeneral_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim iSortingColumn As Integer = -1
        Try
            Dim datagrid As DataGridView = sender

            ' Only the first column has a sort mapping; it sorts by column 5, and other headers do
            ' nothing.
            Select Case e.ColumnIndex
                Case 0
                    iSortingColumn = 5

            End Select
            If iSortingColumn <> -1 Then

                ' The direction toggles: an ascending grid becomes descending, and an unsorted or
                ' descending grid becomes ascending.
                If datagrid.SortOrder = SortOrder.Ascending Then
                    datagrid.Sort(datagrid.Columns(iSortingColumn), System.ComponentModel.ListSortDirection.Descending)
                Else
                    datagrid.Sort(datagrid.Columns(iSortingColumn), System.ComponentModel.ListSortDirection.Ascending)
                End If

            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub DataGridGeneral_Sorted(ByVal sender As Object, ByVal e As System.EventArgs)


        Try
            Dim datagrid As DataGridView = sender
            Dim i As Integer

            ' Row styles stay with their rows when sorting, so the stripes are reapplied by
            ' position: row 0 gets GUIColorList1, row 1 GUIColorList2, row 2 GUIColorList1 again.
            For i = 0 To datagrid.RowCount - 1
                If i Mod 2 = 0 Then
                    datagrid.Rows(i).DefaultCellStyle.BackColor = GUIColorList1
                Else
                    datagrid.Rows(i).DefaultCellStyle.BackColor = GUIColorList2
                End If
            Next
        Catch
        End Try

    End Sub

End Class
