' Event handlers for the properties form. They size group boxes to their panels, fill the
' phonebook field-mapping and SQL Server dropdowns from the chosen data source, open child dialogs
' and keep the protocol checkboxes consistent with each other. Almost every handler wraps its work
' in Try blocks that swallow exceptions, so a failure leaves the controls as they were. The SQL
' dropdowns read values entered in earlier controls, so they must be filled in the order server,
' database, table. The handlers share state through loading, SettingsBS, gUserData,
' PhonebookSelectMode and goTones.
Imports System.Data.OleDb
Imports SolvoLio.AllPhoneBooks.clsAllPhoneBooks
Imports Google.GData.Contacts
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Microsoft.Win32

Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Centers each group with equal side margins: the width is the page width minus the group's
    ''' left offset twice, minus 3; e.g. page width 500, Left 8 gives 500-16-3 = 481. sender is read
    ''' late-bound as Object, so a missing Width fails at runtime and the Catch ignores it.
    ''' </summary>
    Private Sub TabGeneral_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabGeneral.Resize
        Try
            Numberingplan_grpNumbers.Width = sender.Width - 2 * Numberingplan_grpNumbers.Left - 3
            Numberingplan_grpEmergency.Width = sender.Width - 2 * Numberingplan_grpEmergency.Left - 3
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only the emergency group is resized here, using the same margin formula as on the general
    ''' tab.
    ''' </summary>
    Private Sub TabAdvanced_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabAdvanced.Resize
        Try
            Numberingplan_grpEmergency.Width = sender.Width - 2 * Numberingplan_grpEmergency.Left - 3
        Catch
        End Try
    End Sub

    Private Sub Phone_grpEmail_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phone_grpEmail.Resize
        Try
            ' Stretches the textbox to the group's right edge with a 7 pixel gap; e.g. group width
            ' 400 and Left 100 gives 293.
            Phone_txtEmail.Width = Phone_grpEmail.Width - Phone_txtEmail.Left - 7
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Paste is enabled only when the clipboard text splits into exactly two tab-separated parts
    ''' (UBound 1), matching a two-column row. An empty clipboard gives one element (UBound 0) and
    ''' disables Paste, as does any exception.
    ''' </summary>
    Private Sub Profile_ContextMenuStripCopy_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Profile_ContextMenuStripCopy.Opening
        'test clipboard content to enable Paste after selecting rows: check for no of columns
        Dim strClipContent As String = ""
        Try
            strClipContent = Clipboard.GetText
            Dim strContentArray() As String = Split(strClipContent, vbTab)
            If UBound(strContentArray) = 1 Then
                PasteToolStripMenuItem.Enabled = True
            Else
                PasteToolStripMenuItem.Enabled = False
            End If
        Catch
            PasteToolStripMenuItem.Enabled = False
        End Try
    End Sub

    Private Sub SelectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectToolStripMenuItem.Click
        Dim tmpPhoneBook As New AllPhoneBooks.strucPhonebookData
        Dim exx As Exception

        Try
            ' Put the main window's phonebook into select mode before showing it, then record in
            ' gUserData which routing column the selection is meant for.
            PhonebookSelectMode = True

            Try
                MainWindow.MainWindow_Visible(True)
                MainWindow.Select_MainPanel("PHONEBOOK")
                MainWindow.BringToFront()
            Catch
            End Try
            Try
                ' If no phonebook is selected, clicking the result book's tab makes one active so
                ' the selection has a target.
                If Books.GetSelected Is Nothing Then
                    Books.GetResultBook.Tab.PerformButtonClick()
                End If
            Catch
            End Try

            gUserData = New UserDataDisplay
            ' ProfileGridHT.ColumnIndex picks the role: column 0 is the routing base and column 1
            ' the target; any other column leaves ComeFrom unset here. The number comes from the
            ' first selected row, so having no selected row throws and the outer Catch ends the
            ' handler.
            Select Case ProfileGridHT.ColumnIndex
                Case 0 'A-Nummer / SCP
                    gUserData.ComeFrom = UserDataDisplay.enumComeFrom.ProfileRoutingBase
                    tmpPhoneBook.Number = Profile_DataGrid.SelectedRows.Item(0).Cells(0).Value
                Case 1 'Ziel
                    gUserData.ComeFrom = UserDataDisplay.enumComeFrom.ProfileRoutingTarget
                    tmpPhoneBook.Number = Profile_DataGrid.SelectedRows.Item(0).Cells(1).Value
            End Select

        Catch exx
        End Try
    End Sub

    Private Sub Panel_Phone_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Phone.SizeChanged
        Try
            Phone_grpAudio.Width = sender.Width - 2 * Phone_grpAudio.Left - 3
            Phone_grpAction.Width = sender.Width - 2 * Phone_grpAction.Left - 3
            Phone_grpACD.Width = sender.Width - 2 * Phone_grpACD.Left - 3
            Phone_grpEmail.Width = sender.Width - 2 * Phone_grpEmail.Left - 3
            ' The flag and close groups subtract Phone_grpHotkey.Left and their own left offset
            ' instead of a doubled margin; e.g. panel 600, hotkey Left 8 and flag Left 300 gives
            ' 600-8-300-3 = 289.
            Phone_grpFlag.Width = sender.Width - Phone_grpHotkey.Left - Phone_grpFlag.Left - 3
            Phone_grpClose.Width = sender.Width - Phone_grpHotkey.Left - Phone_grpFlag.Left - 3
            Phone_grpOther.Width = sender.Width - 2 * Phone_grpOther.Left - 3
        Catch
        End Try
        ' Puts both test buttons in one column 10 pixels right of the external audio combo. This
        ' has its own Try so a failed resize above doesn't stop it.
        Try
            Phone_cmdExternTest.Left = Phone_cboAudioExtern.Left + Phone_cboAudioExtern.Width + 10
            Phone_cmdInternTest.Left = Phone_cmdExternTest.Left
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Phonebook_TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_TabControl.SelectedIndexChanged
        Dim colFields As New ArrayList
        Dim strFieldName As String
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Rebuilds the field lists only when the field mapping page becomes the selected tab.
            If Phonebook_TabControl.SelectedTab.Name = "FieldPage" Then

                ' The combo index is reduced by 7 before it is compared with enumPhoneBook_Type;
                ' e.g. index 9 matches the member with value 2. Any type without a case leaves
                ' colFields empty, so every mapping combo is cleared and left empty.
                Select Case Phonebook_cboType.SelectedIndex - 7
                    Case enumPhoneBook_Type.SQLServer
                        colFields = SQLGetFieldList(Phonebook_cboSQLServer.Text, Phonebook_cboSQLDatabase.Text, Phonebook_cboSQLTable.Text, Phonebook_txtSQLUser.Text, Phonebook_txtSQLPW.Text)
                    Case enumPhoneBook_Type.LDAP
                        ' LDAP gets a fixed list of attribute names instead of a query to the
                        ' directory.
                        colFields.Add("givenname")
                        colFields.Add("sn")
                        colFields.Add("cn")
                        colFields.Add("telephonenumber")
                        colFields.Add("title")
                        colFields.Add("mobile")
                        colFields.Add("mail")
                        colFields.Add("homephone")
                        colFields.Add("cellphone")
                        colFields.Add("facsimiletelephonenumber")
                        colFields.Add("nickname")
                        colFields.Add("displayName")
                        colFields.Add("postalAddress")
                        colFields.Add("c")
                        colFields.Add("st")
                        colFields.Add("l")
                        colFields.Add("street")
                        colFields.Add("postalCode")

                    Case enumPhoneBook_Type.Excel
                        colFields = ExcelGetFieldList(Phonebook_cboExcelFileName.Text, Phonebook_cboExcelSheetName.Text)
                        ' With no fields read from the sheet, the letters A to Z are offered
                        ' instead (Asc 65 to 90, so 26 entries).
                        If colFields.Count = 0 Then
                            For i = Asc("A") To Asc("Z")
                                colFields.Add(Chr(i))
                            Next
                        End If
                    Case enumPhoneBook_Type.Access
                        colFields = AccessGetFieldList(Phonebook_cboAccessFileName.Text, Phonebook_cboAccessTableName.Text)
                    Case enumPhoneBook_Type.ODBC
                        colFields = ODBCGetFieldList(Phonebook_cboODBCName.Text, Phonebook_cboODBCTableName.Text, Phonebook_txtODBCUser.Text, Phonebook_txtODBCPW.Text)
                End Select
                ' All mapping combos are cleared and then refilled from the same list, so each
                ' offers the same choices.
                Phonebook_cboFieldName1.Items.Clear()
                Phonebook_cboFieldName2.Items.Clear()
                Phonebook_cboFieldName3.Items.Clear()

                Phonebook_cboFieldAddress1.Items.Clear()
                Phonebook_cboFieldAddress2.Items.Clear()
                Phonebook_cboFieldAddress3.Items.Clear()
                Phonebook_cboFieldAddress4.Items.Clear()
                Phonebook_cboFieldEmail.Items.Clear()
                Phonebook_cboFieldTSAPIServer.Items.Clear()
                Phonebook_cboFieldID.Items.Clear()
                For Each strFieldName In colFields
                    Phonebook_cboFieldName1.Items.Add(strFieldName)
                    Phonebook_cboFieldName2.Items.Add(strFieldName)
                    Phonebook_cboFieldName3.Items.Add(strFieldName)

                    Phonebook_cboFieldAddress1.Items.Add(strFieldName)
                    Phonebook_cboFieldAddress2.Items.Add(strFieldName)
                    Phonebook_cboFieldAddress3.Items.Add(strFieldName)
                    Phonebook_cboFieldAddress4.Items.Add(strFieldName)
                    Phonebook_cboFieldEmail.Items.Add(strFieldName)
                    Phonebook_cboFieldTSAPIServer.Items.Add(strFieldName)
                    Phonebook_cboFieldID.Items.Add(strFieldName)
                Next
            End If
        Catch
        End Try
        ' This runs after the Try, so the cursor is restored even when an exception was swallowed.
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Phonebook_cboSQLServer_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phonebook_cboSQLServer.DropDown
        Dim astrServers As ArrayList
        Dim i As String

        Cursor.Current = Cursors.WaitCursor
        Try
            ' The server list is fetched again on each drop-down. Clear runs only after the fetch
            ' succeeds, so a failed fetch keeps the previous items.
            astrServers = SQLGetServerList(True)
            Phonebook_cboSQLServer.Items.Clear()
            For Each i In astrServers
                Phonebook_cboSQLServer.Items.Add(i)
            Next
        Catch
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Phonebook_cboSQLDatabase_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phonebook_cboSQLDatabase.DropDown
        Dim colDatabases As ArrayList
        Dim i As String

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Depends on the server text and credentials typed earlier, so a blank server gives
            ' whatever SQLGetDatabaseList returns for it.
            colDatabases = SQLGetDatabaseList(Phonebook_cboSQLServer.Text, Phonebook_txtSQLUser.Text, Phonebook_txtSQLPW.Text)
            Phonebook_cboSQLDatabase.Items.Clear()
            For Each i In colDatabases
                Phonebook_cboSQLDatabase.Items.Add(i)
            Next
        Catch
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Phonebook_cboSQLTable_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phonebook_cboSQLTable.DropDown
        Dim colTables As ArrayList
        Dim i As String

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Needs both server and database already chosen, plus the same credentials as the
            ' database list.
            colTables = SQLGetTableList(Phonebook_cboSQLServer.Text, Phonebook_cboSQLDatabase.Text, Phonebook_txtSQLUser.Text, Phonebook_txtSQLPW.Text)
            Phonebook_cboSQLTable.Items.Clear()
            For Each i In colTables
                Phonebook_cboSQLTable.Items.Add(i)
            Next
        Catch
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Phonebook_cmdFieldAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_cmdFieldAdd.Click
        'Add field mapping window
        'Close Window if objects exist
        Try
            ' Close and Dispose each sit in their own Try, so a window that was never created
            ' (Nothing) throws there and is skipped before a fresh modal instance is shown.
            PropertiesFieldsAddWindow.Close()
        Catch ex As Exception
            'Objects don't exist -> continue
        End Try
        Try
            PropertiesFieldsAddWindow.Dispose()
        Catch ex As Exception
            'Objects don't exist -> continue
        End Try
        Try
            PropertiesFieldsAddWindow = New PropertiesFieldsAddForm
            PropertiesFieldsAddWindow.ShowDialog()
        Catch
        End Try
    End Sub

    Private Sub Phonebook_cmdFieldRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_cmdFieldRemove.Click
        Dim i As Integer
        Dim lviewItem As ListViewItem

        Try
            ' Walks backwards because removing an item shifts the indices of the items after it; a
            ' forward loop would skip neighbours of removed items.
            For i = Phonebook_lviewFieldPhone.Items.Count - 1 To 0 Step -1
                lviewItem = Phonebook_lviewFieldPhone.Items(i)
                If lviewItem.Selected Then
                    Phonebook_lviewFieldPhone.Items.Remove(lviewItem)
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub Phonebook_lviewFieldPhone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_lviewFieldPhone.SelectedIndexChanged
        Dim lviewItem As ListViewItem
        Dim boolEnable As Boolean = False
        Try
            ' Remove stays enabled only while at least one item is selected; the loop stops at the
            ' first selected one.
            For Each lviewItem In Phonebook_lviewFieldPhone.Items
                If lviewItem.Selected Then
                    boolEnable = True
                    Exit For
                End If

            Next
            Phonebook_cmdFieldRemove.Enabled = boolEnable
        Catch

        End Try
    End Sub

    Private Sub Phone_cmdAudioAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phone_cmdAudioAdvanced.Click
        'Close Window if objects exist
        Try
            ' Dispose of any earlier tones window; if none exists the call throws and is ignored,
            ' and a new modal instance follows.
            PropertiesTonesWindow.Dispose()
        Catch ex As Exception
            'Objects don't exist -> continue
        End Try

        Try
            PropertiesTonesWindow = New PropertiesTonesForm
            PropertiesTonesWindow.ShowDialog()
        Catch
        End Try
    End Sub

    Private Sub Numberingplan_cboCountry_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Numberingplan_cboCountry.KeyUp
        Try
            ' Opens the list whenever the combo holds non-blank text, so matches show while
            ' typing.
            If Numberingplan_cboCountry.Text.Trim.Length > 0 Then
                Dim blnEnter As Boolean = e.KeyCode = Keys.Enter
                Numberingplan_cboCountry.DroppedDown = True
            End If
        Catch

        End Try
    End Sub

    Private Sub Numberingplan_cboCountry_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numberingplan_cboCountry.TabIndexChanged
        ' Re-runs the country-code logic; the TextChanged handler ignores its sender and e
        ' arguments, so passing Nothing is harmless.
        Numberingplan_cboCountry_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub Numberingplan_cboCountry_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numberingplan_cboCountry.TextChanged
        Dim Country() As String
        Dim strTmp As String = ""
        ' Skipped while the form is loading so filling the combo doesn't overwrite the stored
        ' country code.
        If loading = True Then Exit Sub
        Try
            ' The code is the last space-separated token without its plus sign; e.g. "Germany +49"
            ' gives "49". Blank text splits to one empty token, so the stored code is kept.
            Country = Numberingplan_cboCountry.Text.Trim.Split(" "c)
            Try
                strTmp = Country(Country.Length - 1).Trim
                strTmp = strTmp.Replace("+", "")
            Catch
            End Try
            If strTmp.Length > 0 Then
                SettingsBS.strCountryCode = strTmp
            End If
            ' Strips the plus sign again in case the code was already stored with one.
            SettingsBS.strCountryCode = SettingsBS.strCountryCode.Replace("+", "")

            Try
                ' Initializes the tones when the ringback device description is empty; a Nothing
                ' description throws and is ignored.
                If goTones.ToneRingback.AudioDeviceDescription.Length = 0 Then goTones.InitiateTonesVariable()
            Catch
            End Try
        Catch
        End Try
    End Sub

    Private Sub PowerDialer_chkIntervalActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialer_chkIntervalActive.CheckedChanged
        Try
            ' The interval controls follow the checkbox, except radAfter2, which is disabled in
            ' either state.
            Dim boolStatus As Boolean = PowerDialer_chkIntervalActive.Checked
            PowerDialer_cboInterval.Enabled = boolStatus
            PowerDialer_lblInterval.Enabled = boolStatus
            PowerDialer_radAfter1.Enabled = boolStatus
            PowerDialer_radAfter2.Enabled = False
        Catch
        End Try
    End Sub

    Private Sub PowerDialer_cmdLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerDialer_cmdLoadFile.Click
        Dim strFilename As String
        Dim strFileNameDisp As String = ""
        Try
            strFilename = "*.*"
            OpenFileDialogPowerDialer.InitialDirectory = appPathData
            OpenFileDialogPowerDialer.FileName = strFilename
            OpenFileDialogPowerDialer.Filter = "Text (*.txt)|*.txt|CSV (*.csv)|*.csv|All files (*.*)|*.*"
            OpenFileDialogPowerDialer.ShowDialog()
            ' The path is shortened relative to appPathData. ShowDialog's result isn't checked, so
            ' whether a file is read depends only on the length of the shortened name.
            strFileNameDisp = clsGeneral.ShortenFileName(OpenFileDialogPowerDialer.FileName, appPathData)

            If strFileNameDisp.Length > 0 Then
                read_powerdialer(strFileNameDisp)
            End If
        Catch
        End Try
    End Sub

    Private Sub Buddy_cboText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buddy_cboText.SelectedIndexChanged
        Try
            ' Index 0 aligns left and 1 aligns right. Other indices are still stored in
            ' intBuddyTextAlignment but leave the preview's alignment unchanged.
            intBuddyTextAlignment = Buddy_cboText.SelectedIndex
            Select Case intBuddyTextAlignment
                Case 0
                    Buddy_CustomPanel.ForeGroundTextAlignment = CustomPanelControl.CustomPanel.enumAlignment.AlignLeft
                Case 1
                    Buddy_CustomPanel.ForeGroundTextAlignment = CustomPanelControl.CustomPanel.enumAlignment.AlignRight
            End Select
            ' Repaint and then Invalidate force the preview panel to redraw with the new
            ' alignment.
            Buddy_CustomPanel.Repaint()
            Buddy_CustomPanel.Invalidate()
        Catch

        End Try

    End Sub

    Private Sub Protocol_chkTAPIModem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkTAPIModem.CheckedChanged
        'before anything else: avoid that all checks are removed: otherwise control problem!
        Try
            ' If unchecking this box would leave no protocol checked, it is checked again. Setting
            ' Checked raises this handler again, which then runs the checked path.
            If Not Protocol_chkTAPIModem.Checked Then
                If Not Protocol_chkTSAPI.Checked And Not Protocol_chkH323.Checked And Not Protocol_chkSIP.Checked Then
                    Protocol_chkTAPIModem.Checked = True
                End If
            End If
        Catch
        End Try

        Try
            ' The BS control option applies only with TAPI/modem, and the PBX group only without
            ' it.
            Protocol_chkBSControl.Enabled = Protocol_chkTAPIModem.Checked
            Protocol_grpPBX.Enabled = Not Protocol_chkTAPIModem.Checked


            ' TAPI/modem excludes the other three protocols. Each Checked = False raises that
            ' box's handler, whose guard sees TAPI/modem checked and so lets the box go off.
            If sender.Checked Then
                Protocol_chkTSAPI.Checked = False
                Protocol_chkSIP.Checked = False
                Protocol_chkH323.Checked = False
            End If
            ProtocolServerListPopulate()
        Catch
        End Try

    End Sub

    Private Sub Protocol_chkTSAPI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkTSAPI.CheckedChanged
        'before anything else: avoid that all checks are removed: otherwise control problem!
        Try
            ' Same guard as for TAPI/modem: at least one protocol must stay checked.
            If Not Protocol_chkTSAPI.Checked Then
                If Not Protocol_chkTAPIModem.Checked And Not Protocol_chkH323.Checked And Not Protocol_chkSIP.Checked Then
                    Protocol_chkTSAPI.Checked = True
                End If
            End If
        Catch
        End Try

        Try
            ' Checking TSAPI clears only TAPI/modem, so TSAPI can stay checked together with H323
            ' or SIP. The TAPI/modem handler then runs with TSAPI checked, so its guard doesn't
            ' check it again.
            If sender.Checked Then
                Protocol_chkTAPIModem.Checked = False
            End If
            ProtocolServerListPopulate()
        Catch
        End Try
    End Sub

    Private Sub Phonebook_cboExcelFileName_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phonebook_cboExcelFileName.DropDown
        ' The drop-down of the Excel file combo opens a file dialog instead of a list.
        Dim openDialog As New OpenFileDialog
        Dim strFilename As String
        strFilename = "*.xls"
        Try
            openDialog.FileName = strFilename
            openDialog.InitialDirectory = appPathData
            openDialog.ShowDialog(Me)
            ' Cancel is detected by the file name still equal to the "*.xls" pattern, not by the
            ' dialog result.
            If openDialog.FileName = strFilename Then
                ' User pushed "Cancel"
            Else
                Phonebook_cboExcelFileName.Text = clsGeneral.ShortenFileName(openDialog.FileName, appPathData)
            End If
        Catch
        End Try

        ' Focusing the combo and sending END moves the caret to the end of the new path.
        sender.focus()
        SendKeys.SendWait("{END}")

        ' Switching DropDownStyle to Simple and back rebuilds the combo, so its empty list is not
        ' left dropped down.
        sender.DropDownStyle = ComboBoxStyle.Simple
        sender.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

End Class
