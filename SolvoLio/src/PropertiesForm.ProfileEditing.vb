' Handles the profile, phonebook, color, application and protocol pages of the properties form. It
' turns the page controls into stored settings and collections, and it rebuilds the main window's
' phonebook tabs from the phonebook list view. It also streams the call profile text file to the
' server connection. Several handlers share form-level state: colProfiles, Books, SettingsBS and
' the Phonebook_CtrlPressed flag. Key handlers set or clear that flag, and ItemDrag reads it to
' choose between a copy drag and a move drag. Nearly every step catches and discards its own
' exceptions, so a failing step leaves the page partly updated rather than stopping the form.
#Region " Imports "
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Environment
Imports System.Resources

Imports PortSIPCoreLibLib
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Management
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Threading.Thread

Imports System.DirectoryServices
Imports System.Web
Imports System.Security.Cryptography
Imports System.Text.UTF8Encoding

Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Imports System.Collections.Generic

Imports System.Printing
#End Region

Partial Public Class PropertiesForm : Inherits System.Windows.Forms.Form

#Region "Protocol"
    'for TSAPI it checks if there is a server connected
    Public Sub ProtocolServerListPopulate()
        Try
            ' The two blocks are not exclusive. When both the modem box and the BSControl box are
            ' checked, the second block runs after the first and overwrites the label and the
            ' combo with the server at index 1, filtered by "BCM".
            If Protocol_chkTSAPI.Checked = True Or _
                Protocol_chkBSControl.Checked = True Then
                'fill the addresses in the comboboxes
                Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer(0)
                ' Clearing the combo first stops a repeated call from appending the same servers
                ' twice.
                Protocol_cboTSAPIServer.Items.Clear()
                AddTSAPIServersToCombo(Protocol_cboTSAPIServer, "")
            End If

            If Protocol_chkTAPIModem.Checked = True Then
                If Protocol_chkBSControl.Checked = True Then
                    Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer(1)
                    Protocol_cboTSAPIServer.Items.Clear()
                    AddTSAPIServersToCombo(Protocol_cboTSAPIServer, "BCM")
                Else
                    'fill the addresses in the comboboxes
                    Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer(1)
                    ' The modem object is created lazily and kept in goTAPIModem, so later calls
                    ' reuse it to fill the combo.
                    If goTAPIModem Is Nothing Then
                        goTAPIModem = New clsTAPIModem
                    End If
                    goTAPIModem.GetAddressList(Protocol_cboTSAPIServer)
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Color"

    ' ApplyColorImage is a string of 4 digits 0 or 1
    ' first digit means: main color
    ' second digit means: main buddy image
    ' third digit means: favorite color
    ' fourth digit means: favorite Image
    ' look at Color_zzz.checked settings
    Private Function Color_BuildTheColorImageApplyString() As String
        ' The "0000" start value only matters if the Try fails before strResult is reset; the
        ' Catch also returns "0000", so a failure means nothing is applied.
        Dim strResult As String = "0000"
        Try
            strResult = ""
            If Color_chkColorMain.Checked = True Then
                strResult &= "1"
            Else
                strResult &= "0"
            End If
            If Color_chkImageMain.Checked = True Then
                strResult &= "1"
            Else
                strResult &= "0"
            End If
            If Color_chkColorBuddy.Checked = True Then
                strResult &= "1"
            Else
                strResult &= "0"
            End If
            If Color_chkImageBuddy.Checked = True Then
                strResult &= "1"
            Else
                strResult &= "0"
            End If
            ' For example, main color checked, main image unchecked, buddy color checked and buddy
            ' image unchecked give "1010". The digit order must match what Color_Set and the
            ' stored SettingsBS.strApplyColorImage expect.
            Return strResult
        Catch
            strResult = "0000"
            Return strResult
        End Try

    End Function

#End Region

#Region "Profiles"
    Private Sub Profile_SaveListViewToCollection()
        Dim i As ListViewItem
        Dim oProfile As New clsStrucProfile
        ' The collection is emptied before the loop and rebuilt in list view order, so it holds
        ' exactly the listed profiles after a normal run.
        colProfiles.Clear()
        Try
            ' save the listview
            For Each i In Profile_lviewProfiles.Items
                ' Each item's Tag holds its profile object, and the item's check state is copied
                ' into Active as the text "1" or "0".
                oProfile = i.Tag
                If i.Checked = True Then
                    oProfile.Active = "1"
                Else
                    oProfile.Active = "0"
                End If
                colProfiles.Add(oProfile)
            Next
        Catch
        End Try
    End Sub
#End Region

#Region "Phonebook"
    Private Sub Phonebook_SaveListViewToCollection()
        Dim sphonebook As AllPhoneBooks.strucPhonebook = Nothing, i As Integer
        'save the listview

        Dim oPhoneBook As AllPhoneBooks.strucPhonebook = Nothing
        Try
            ' Remembers the currently selected book before every tab and book is torn down below.
            oPhoneBook = Books.GetSelected
        Catch : End Try

        Try
            If Not oPhoneBook Is Nothing Then
                ' Switches the phonebook tabs to the result book's page before the other pages are
                ' removed.
                MainWindow.PhonebookTabPages.CurrentPage = Books.GetResultBook.TabPage
            End If
        Catch : End Try

        Try
            ' Removes tab pages from the highest index down to 1, so each removal leaves the
            ' indexes still to be visited unchanged.
            For i = MainWindow.PhonebookTabPages.Count To 1 Step -1
                MainWindow.PhonebookTabPages.Remove(MainWindow.PhonebookTabPages.Item(i))
            Next i
        Catch : End Try

        ' Walks the books backwards for the same reason. The result phonebook is kept, and every
        ' other book is removed by GUID. This loop has no Try of its own, so an error here leaves
        ' the method.
        For i = Books.colPhonebooks.Count To 1 Step -1
            sphonebook = Books.colPhonebooks(i)
            If Not (sphonebook.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook) Then    'dont remove the result phonebook
                Books.RemoveBook(sphonebook.GUID)
            End If
        Next i

        Try
            sphonebook = Nothing

            Dim nrItem As Integer
            ' Books are re-added in list view order, and their Active flag is taken from the check
            ' boxes. Only active books are read and loaded into a data grid, so unchecked books
            ' stay registered but empty.
            For nrItem = 0 To Phonebook_lviewPhonebooks.Items.Count - 1
                sphonebook = Phonebook_lviewPhonebooks.Items(nrItem).Tag
                sphonebook.Active = Phonebook_lviewPhonebooks.Items(nrItem).Checked
                Books.AddBook(sphonebook)

                If sphonebook.Active = True Then
                    Books.ReadBook(sphonebook.GUID)
                    Books.FillDataGrid(sphonebook)
                End If
            Next
        Catch
        End Try
    End Sub
#End Region

#Region "Event handles"

#Region "Profiles"

    'Remove a profile from the listview
    Private Sub RemoveProfileToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
    Handles RemoveProfileToolStripMenuItem.Click
        Try
            ' SelectedItems(0) throws when nothing is selected; the Catch turns that into doing
            ' nothing.
            Dim oProfile As clsStrucProfile = Profile_lviewProfiles.SelectedItems(0).Tag
            If oProfile Is Nothing Then Exit Sub
            Profile_Remove(oProfile)
        Catch
        End Try
    End Sub

    Private Sub Profile_cboType_SelectedIndexChanged(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Profile_cboType.SelectedIndexChanged
        ' Every option control is disabled first, and the Select then enables only the group for
        ' the chosen type. A text that matches none of the first four items leaves everything
        ' disabled.
        Profile_DataGrid.Enabled = False
        Profile_txtDefaultTarget.Enabled = False
        Profile_grpAlignment.Enabled = False
        Profile_grpMatch.Enabled = False
        Profile_lblStartCode.Enabled = False
        Profile_lblEndCode.Enabled = False
        Profile_txtStartCode.Enabled = False
        Profile_txtEndCode.Enabled = False
        Profile_lbInfoText.Enabled = False
        Profile_cboInfoText.Enabled = False
        Profile_lblDiversion.Enabled = False
        Profile_txtDiversion.Enabled = False

        ' Matches by comparing the combo text to the items at fixed positions 0 to 3, so the order
        ' of the combo's items decides which controls each type enables.
        Select Case Profile_cboType.Text
            Case Profile_cboType.Items.Item(0).ToString
                'Translator
                Profile_DataGrid.Enabled = True
                Profile_txtDefaultTarget.Enabled = True
                Profile_grpAlignment.Enabled = True
                Profile_grpMatch.Enabled = True
            Case Profile_cboType.Items.Item(1).ToString
                'Diversion
                Profile_lblDiversion.Enabled = True
                Profile_txtDiversion.Enabled = True
            Case Profile_cboType.Items.Item(2).ToString
                'EndCode
                Profile_lblStartCode.Enabled = True
                Profile_lblEndCode.Enabled = True
                Profile_txtStartCode.Enabled = True
                Profile_txtEndCode.Enabled = True
            Case Profile_cboType.Items.Item(3).ToString
                'Own User Text Field
                Profile_lbInfoText.Enabled = True
                Profile_cboInfoText.Enabled = True
        End Select

    End Sub

#End Region

#Region "Profile Window events"

    '/////////////////////////////////////////////////////////////////////////////
    'This procedure writes the contents of the CALLPROFILE.TXT file to
    'the Server connection.
    '/////////////////////////////////////////////////////////////////////////////
    Private Sub Profile_send()
        Dim strMessageBuffer As String = ""
        Dim iNum As Long

        Dim oStreamReader As System.IO.StreamReader

        Dim filename As String = "CALLPROFILE.TXT"
        Dim oGuid As Guid
        Dim str_guid As String

        Dim oProfile As New clsStrucProfile

        ' Without the file in appPathData the method returns before anything is sent, including
        ' the begin and end commands.
        If clsGeneral.IsFile(filename, appPathData) = False Then
            'nothing to read, the file does not exist
            Exit Sub
        End If

        oStreamReader = New StreamReader(appPathData & filename)

        ' generate code that must go at beginning and end part of one text
        oGuid = Guid.NewGuid()
        ' A new GUID is made on each call and put into every message of this transfer, so the
        ' begin, data and end lines of one transfer share an identifier.
        str_guid = oGuid.ToString()


        ' start command
        Try
            ' Every message carries the same fields in the same order: the command word,
            ' strResponseKey, the GUID, the device and the server name, and each ends with a
            ' carriage return. A failed send is swallowed and the transfer continues.
            oTCPConnection.SocketClient.Send("PROFILEBEGIN," & strResponseKey & "," & str_guid & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & vbCr)
        Catch
        End Try

        Dim strPhoneNumber As String = ""

        Do Until strPhoneNumber Is Nothing
            ' read line from file
            strPhoneNumber = oStreamReader.ReadLine()
            ' ReadLine returns Nothing at the end of the file, which is the only way out of the
            ' loop.
            If strPhoneNumber Is Nothing Then Exit Do
            strPhoneNumber = Trim(strPhoneNumber)

            ' make dataline
            Try
                ' Lines starting with ";" are skipped. An empty trimmed line makes Substring
                ' throw, and the Catch skips that line as well, so no blank data line is sent.
                If strPhoneNumber.Substring(0, 1) = ";" _
                Or Len(Trim(strPhoneNumber)) = 0 Then
                Else
                    ' length <> 0
                    strMessageBuffer &= "PROFILEDATA," & strResponseKey & "," & str_guid & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & strPhoneNumber & vbCr
                    iNum += 1

                    ' Data lines are batched 30 per socket send. For example, 65 usable lines go
                    ' out as sends of 30, 30 and then 5 after the loop.
                    If iNum >= 30 Then
                        oTCPConnection.SocketClient.Send(strMessageBuffer)
                        iNum = 0
                        strMessageBuffer = ""
                    End If

                End If
            Catch
            End Try
        Loop

        'close the filehandle
        Try
            oStreamReader.Close()
        Catch
        End Try

        'Send the final data
        If iNum > 0 Then
            Try
                oTCPConnection.SocketClient.Send(strMessageBuffer)
            Catch
            End Try
        End If

        ' end command
        Try
            ' Unlike the begin command, the end command has a trailing comma before the carriage
            ' return.
            oTCPConnection.SocketClient.Send("PROFILEEND," & strResponseKey & "," & str_guid & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & vbCr)
        Catch
        End Try

    End Sub

#End Region

#Region "Profile Datagrid Copy/Paste"

    Private Sub Profile_deleteListData()
        Dim row As DataGridViewRow
        ' Selected rows are blanked in both cells rather than removed, so the grid keeps its row
        ' count.
        For Each row In Profile_DataGrid.SelectedRows
            Try
                row.Cells(0).Value = ""
                row.Cells(1).Value = ""
            Catch
            End Try
        Next
    End Sub

    Private Sub Profile_copyListDatafromClipboard()
        Dim separator As String = vbTab
        Dim arr() As String
        Dim arr2() As String
        Dim iTotalCount As Long

        Try
            Dim strText As String = Clipboard.GetText()

            ' CrLf is used to separate lines
            arr = Split(strText, vbCrLf)

            ' start at the first selected row
            Dim iSelRowStart As Integer = Profile_DataGrid.SelectedRows.Item(0).Index
            Dim iSelRow As Integer
            For iTotalCount = 0 To UBound(arr)
                ' iSelRow is used here only as a flag: 0 means a separator was found and the line
                ' is used, -1 means the line is skipped.
                iSelRow = 0
                ' determine separator used within the data
                If InStr(arr(iTotalCount), vbTab) > 0 Then
                    separator = vbTab
                ElseIf InStr(arr(iTotalCount), ",") > 0 Then
                    separator = ","
                ElseIf InStr(arr(iTotalCount), ";") > 0 Then
                    separator = ";"
                ElseIf InStr(arr(iTotalCount), " ") > 0 Then
                    separator = " "
                Else
                    iSelRow = -1
                End If

                Try
                    If iSelRow = 0 Then
                        ' Only the first two fields are used, each trimmed. Any further fields are
                        ' dropped, so "1 2 3" with a space separator gives "1" and "2".
                        arr2 = Split(arr(iTotalCount), separator)
                        Profile_DataGrid.Rows(iSelRowStart).Cells.Item(0).Value = Trim(arr2(0))
                        Profile_DataGrid.Rows(iSelRowStart).Cells.Item(1).Value = Trim(arr2(1))
                        iSelRowStart += 1
                    End If
                Catch : End Try
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same tab-and-CR LF layout that the paste routine reads back. Rows follow the
    ''' order of the SelectedRows collection, not necessarily grid order.
    ''' </summary>
    Private Sub Profile_copyListDatatoClipboard()
        Dim row As Object
        Dim strText As String
        Dim iRow As Integer

        Try
            strText = ""

            For Each row In Profile_DataGrid.SelectedRows
                If Len(strText) > 0 Then strText &= vbCrLf
                iRow = row.index()
                ' Convert.ToString turns empty cells into an empty string, so a blank row still
                ' writes a tab.
                strText &= System.Convert.ToString(Profile_DataGrid.Rows(iRow).Cells(0).Value) & vbTab & System.Convert.ToString(Profile_DataGrid.Rows(iRow).Cells(1).Value)
            Next

            ' The clipboard is only cleared and replaced when at least one row was selected.
            If Len(strText) > 0 Then
                Clipboard.Clear()
                Clipboard.SetText(strText)
            End If

        Catch
        End Try
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
    Handles CopyToolStripMenuItem.Click
        Profile_copyListDatatoClipboard()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
    Handles PasteToolStripMenuItem.Click
        Profile_copyListDatafromClipboard()
    End Sub

#End Region

    Private Sub Profile_cboTime_SelectedIndexChanged(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Profile_cboTime.SelectedIndexChanged
        Select Case Profile_cboTime.Text
            ' As with the type combo, the choice is made by comparing the text to the item at
            ' position 0 or 1. Position 0 disables the start and end time controls, and position 1
            ' enables them.
            Case Profile_cboTime.Items.Item(0).ToString
                'Always
                Profile_lblStartTime.Enabled = False
                Profile_lblEndTime.Enabled = False
                Profile_pickStartTime.Enabled = False
                Profile_pickEndTime.Enabled = False
            Case Profile_cboTime.Items.Item(1).ToString
                'Specific (hour minutes)
                Profile_lblStartTime.Enabled = True
                Profile_lblEndTime.Enabled = True
                Profile_pickStartTime.Enabled = True
                Profile_pickEndTime.Enabled = True
        End Select
    End Sub

    Private Sub Profile_cboDate_SelectedIndexChanged(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Profile_cboDate.SelectedIndexChanged
        Select Case Profile_cboDate.Text
            ' Same scheme for dates: item 0 disables both date pickers and their labels, and item
            ' 1 enables them.
            Case Profile_cboDate.Items.Item(0).ToString
                'Always
                Profile_lblStartDate.Enabled = False
                Profile_lblEndDate.Enabled = False
                Profile_pickStartDate.Enabled = False
                Profile_pickEndDate.Enabled = False

            Case Profile_cboDate.Items.Item(1).ToString
                'From Date To Date
                Profile_lblStartDate.Enabled = True
                Profile_lblEndDate.Enabled = True
                Profile_pickStartDate.Enabled = True
                Profile_pickEndDate.Enabled = True
        End Select

    End Sub

    Private Sub Profile_chkCallMeOn_CheckedChanged(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Profile_chkCallMeOn.CheckedChanged

    End Sub


#Region "Presence Info"

    Private Sub SplitContainer1_Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Paint

    End Sub

    Private Sub PresenceInfo_txtFreeMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PresenceInfo_txtFreeMessage.TextChanged
        ' Every edit to the free message rebuilds the presence grid, so the grid follows the text
        ' as it is typed.
        PresenceInfo_FillGrid()
    End Sub

#Region "PresenceInfo_Datagrid"
    Private Sub PresenceInfo_Grid_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles PresenceInfo_Grid.DataError
        ' Cancelling stops the grid from raising the bad value any further, and the cell is then
        ' blanked, so a value the column cannot hold is shown as empty.
        e.Cancel = True
        Try
            PresenceInfo_Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
        Catch : End Try
    End Sub
#End Region

#End Region

#Region "Application"

    'MSACCESS
    Private Sub Application_cmdMSACCESS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Application_cmdMSACCESS.Click
        ' Fills the DDE fields for the database application and clears SettingsBS.prevailchar,
        ' whereas the spreadsheet button sets it to "_".
        Application_txtDDEApplication.Text = "MSACCESS"
        Application_txtDDETopic.Text = "System"
        Application_txtDDECommand.Text = "[RunMacro '" & "SolvoLio" & "']"
        SettingsBS.prevailchar = ""
    End Sub

    'MS-EXCEL
    Private Sub Application_cmdMSEXCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Application_cmdMSEXCEL.Click
        Application_txtDDEApplication.Text = "EXCEL"
        Application_txtDDETopic.Text = "System"
        ' Chr(34) wraps the macro name in double quotes inside the DDE command text.
        Application_txtDDECommand.Text = "[run(" & Chr(34) & "SolvoLioSearch" & Chr(34) & ")]"
        SettingsBS.prevailchar = "_"
    End Sub

#End Region

#Region "Color properties"

    Private Sub Application_cboColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Color_cboColor.SelectedIndexChanged

    End Sub

    Private Sub Color_txtMyImg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Color_cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Color_cmdTest.Click
        Dim iColor As Integer
        Dim iLayout As Integer
        Dim i As Integer
        ' Finds the index of the item whose text equals the combo text. If nothing matches, iColor
        ' stays 0, and likewise iLayout in the next loop.
        For i = 0 To Color_cboColor.Items.Count - 1
            If Color_cboColor.Text = Color_cboColor.Items.Item(i).ToString Then
                iColor = i
            End If
        Next i

        For i = 0 To Color_cboLayout.Items.Count - 1
            If Color_cboLayout.Text = Color_cboLayout.Items.Item(i).ToString Then
                iLayout = i
            End If
        Next i

        ' Stores the apply flags in the settings before Color_Set is called, so the test also
        ' changes the saved flag string.
        SettingsBS.strApplyColorImage = Color_BuildTheColorImageApplyString()

        Color_Set(iColor, Color_cboMyImg.Text, iLayout, SettingsBS.strApplyColorImage)
    End Sub

#End Region

#Region "Phonebook"

    '////////////////////////////////////////////////////////////////////////////
    'Add a new Phonebook
    '////////////////////////////////////////////////////////////////////////////

    Private Sub AddPhonebookToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPhonebookToolStripMenuItem.Click
        ' The new phonebook is always created under the fixed caption "New Phonebook".
        Phonebook_AddNew("New Phonebook")
    End Sub

    '////////////////////////////////////////////////////////////////////////////
    'remove a Phonebook from the listview
    '////////////////////////////////////////////////////////////////////////////

    Private Sub RemovePhonebookToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePhonebookToolStripMenuItem.Click
        Try
            ' With nothing selected, SelectedItems(0) throws and the Catch makes the command do
            ' nothing; the Delete key path lands here as well.
            Dim oPhoneBook As AllPhoneBooks.strucPhonebook = Phonebook_lviewPhonebooks.SelectedItems(0).Tag
            If oPhoneBook Is Nothing Then Exit Sub

            Phonebook_Remove(oPhoneBook)
        Catch
        End Try
    End Sub

    '////////////////////////////////////////////////////////////////////////////
    'Drag and drop'
    '////////////////////////////////////////////////////////////////////////////
    Private Sub Phonebook_lviewPhonebooks_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Phonebook_lviewPhonebooks.DragDrop
        'A list view item variable created to extract information from the Drag and Drop arguments. 
        'The variable is instantiated to prevent NullReferenceException.
        Dim draggedItem As ListViewItem = New ListViewItem
        Dim location As ListViewHitTestInfo = Nothing
        Dim hoveringItem As ListViewItem = Nothing
        Dim ThisListView As ListView = sender
        ' The drop position is taken from the current cursor position converted into the list
        ' view's coordinates.
        Dim targetPoint As Point = ThisListView.PointToClient(Cursor.Position)

        Try
            'Boolean check on the data. If the data is what you are expecting, proceed.
            If e.Data.GetDataPresent(draggedItem.GetType) Then
                'Gets the data
                draggedItem = CType(e.Data.GetData(draggedItem.GetType), ListViewItem)

                'Try to test if the targetpoint is within the bounds of a listviewitem. 
                'If it is not, the hovering item stays nothing.
                Try
                    location = ThisListView.HitTest(targetPoint)
                    hoveringItem = location.Item
                Catch
                End Try
                ' Dropping onto empty space or onto the dragged item itself changes nothing.
                If (Not hoveringItem Is Nothing) And Not (hoveringItem Is draggedItem) Then

                    ' The effect is the one allowed by DoDragDrop in ItemDrag, which depends on
                    ' whether Ctrl was held when the drag started.
                    Select Case e.AllowedEffect
                        Case DragDropEffects.Copy
                            ' A copy inserts a clone at the hovered item's index, which pushes the
                            ' hovered item down one place.
                            ThisListView.Items.Insert((hoveringItem.Index), draggedItem.Clone)
                        Case DragDropEffects.Move
                            'The Drag was a move
                            'Remove the item from the list so its not duplicated and Insert a new version of the object or
                            'it will get lost
                            ThisListView.Items.Remove(draggedItem)
                            ' The index is read after the removal. For example, with A, B, C,
                            ' dragging A onto C removes A so C is at 1, and inserting there gives
                            ' B, A, C; the dragged item always lands just before the hovered one.
                            ThisListView.Items.Insert((hoveringItem.Index), draggedItem)
                    End Select
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub Phonebook_lviewPhonebooks_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Phonebook_lviewPhonebooks.DragEnter
        Dim dragItem As ListViewItem = New ListViewItem

        Try
            If e.Data.GetDataPresent(dragItem.GetType) Then
                'Get the data and check the effect on ctrl pressed. If we don't need 
                'this we can simply set the drag effects using e.AllowedEffect
                dragItem = CType(e.Data.GetData(dragItem.GetType), ListViewItem)
                ' Accepting whatever effect the source allows keeps the copy or move choice made
                ' in ItemDrag.
                e.Effect = e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch
        End Try
    End Sub

    Private Sub Phonebook_lviewPhonebooks_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Phonebook_lviewPhonebooks.ItemDrag
        'in order to alter a variant we need an array
        Dim items As ListViewItem() = New ListViewItem(0) {}
        Try
            'start dragging the listviewitem
            items(0) = e.Item

            ' Phonebook_CtrlPressed is kept by the key handlers: KeyDown sets it only for the Ctrl
            ' key, and KeyUp clears it.
            If Phonebook_CtrlPressed = True Then
                sender.DoDragDrop(items(0), DragDropEffects.Copy)
            Else
                'Normal Drag and Drop Movement
                sender.DoDragDrop(items(0), DragDropEffects.Move)
            End If
        Catch
        End Try
    End Sub

    Private Sub Phonebook_lviewPhonebooks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Phonebook_lviewPhonebooks.KeyDown
        Try
            Select Case e.KeyCode
                ' Any other key pressed down clears the flag, so Ctrl only counts while it is the
                ' most recent key.
                Case Keys.ControlKey
                    'True
                    Phonebook_CtrlPressed = True
                Case Else
                    Phonebook_CtrlPressed = False
            End Select
        Catch
        End Try
    End Sub

    Private Sub Phonebook_lviewPhonebooks_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Phonebook_lviewPhonebooks.KeyPress
    End Sub

    Private Sub Phonebook_lviewPhonebooks_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Phonebook_lviewPhonebooks.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    ' Delete on key release reuses the menu handler, so it removes the selected
                    ' phonebook the same way the menu does.
                    RemovePhonebookToolStripMenuItem_Click(Nothing, Nothing)
            End Select
        Catch
        End Try
        ' The flag is cleared on every key release, whatever the key, which ends copy mode for the
        ' next drag.
        Phonebook_CtrlPressed = False
    End Sub

#End Region

#End Region
End Class
