' Finds phone entries whose server matches none of the known devices' computer names, and lets the
' user map each such server to a known one. CheckAllPhoneEntriesForValidServer scans every
' phonebook. It fills DataGridViewServer with one row per unmatched server, each with a combo of
' known computer names built by AddTSAPIServersToCellCombo. The form is shown modally only when at
' least one row was added. OK_Button_Click then reads each row's choice and rewrites the matching
' server in phonebook rows, buddy data and journal tags, while Cancel just closes the form.
Option Strict On
Option Explicit On
Public Class PhonebookConsistencyForm

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Close()
    End Sub

    ''' <summary>
    ''' Fills cbocell with the distinct non-empty Computer names from DeviceList, in list order.
    ''' Duplicates are found by exact, case-sensitive comparison, so two names differing only in
    ''' case both appear. An error for one device is swallowed and the scan moves on to the next.
    ''' </summary>
    Sub AddTSAPIServersToCellCombo(ByRef cbocell As DataGridViewComboBoxCell)
        ' Add all available tapi servers to hint combobox

        Dim found As Boolean
        For Each device As clsstrucDeviceList In DeviceList
            Try
                ' On an empty combo the first non-empty name is added without a duplicate scan. An
                ' empty name with an empty combo falls to the Else branch, where the loop does not
                ' run and the length check blocks the add.
                If (device.Computer.Length > 0) And (cbocell.Items.Count = 0) Then
                    cbocell.Items.Add(device.Computer)
                Else
                    For i = 0 To cbocell.Items.Count - 1
                        found = False
                        Try
                            ' found is reset at each index and set on a match just before leaving
                            ' the loop, so after the loop it tells whether any item equals the
                            ' name.
                            If cbocell.Items.Item(i).ToString = device.Computer Then found = True : Exit For
                        Catch
                        End Try
                    Next
                    If found = False AndAlso device.Computer.Length > 0 Then cbocell.Items.Add(device.Computer)
                End If
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns False at once when DeviceList is empty, without showing or closing the form.
    ''' </summary>
    Public Function CheckAllPhoneEntriesForValidServer() As Boolean
        Dim server As String = ""
        Dim found, found2, dlgshow As Boolean
        dlgshow = False
        found2 = False
        Dim device As clsstrucDeviceList = Nothing

        Try
            If DeviceList.Count = 0 Then Return False
        Catch
        End Try


        Try
            ' Phonebooks are read by 1-based index from colPhonebooks, and each grid row's Tag
            ' holds that entry's data.
            For b = 1 To Books.colPhonebooks.Count
                Dim pb As AllPhoneBooks.strucPhonebook = CType( _
                        Books.colPhonebooks.Item(b), AllPhoneBooks.strucPhonebook)
                Try
                    For Each row As DataGridViewRow In pb.DataGrid.Rows
                        Dim phone As AllPhoneBooks.strucPhonebookData = CType( _
                                    row.Tag, AllPhoneBooks.strucPhonebookData)
                        found = False
                        ' Only Intern and Queue entries carry a server to check, and entries with
                        ' an empty server are skipped.
                        If (phone.Attribute = AllPhoneBooks.enumAttribute.Intern) _
                            Or (phone.Attribute = AllPhoneBooks.enumAttribute.Queue) Then
                            server = phone.Server.Trim.ToUpper
                            If server.Length > 0 Then
                                For Each device In DeviceList
                                    ' Matching ignores case and surrounding spaces on both sides,
                                    ' so " srv1 " in a phonebook matches a device named "SRV1".
                                    If device.Computer.Trim.ToUpper = server Then found = True : Exit For
                                Next
                                If found = False Then
                                    ' Server not found, i.e. we have to add it to the combobox of 
                                    ' potentially new servers
                                    found2 = True

                                    ' First check if server has not been already added to the list
                                    ' May happen if the same server is available in multiple phonebooks
                                    dlgshow = False
                                    ' The server is already upper-cased, so this test catches the
                                    ' same server coming from another phonebook and keeps one row
                                    ' per server.
                                    For Each r As DataGridViewRow In DataGridViewServer.Rows
                                        If r.Cells(0).Value.ToString.ToUpper = server Then
                                            dlgshow = True
                                        End If
                                    Next
                                    If dlgshow = False Then ' Server not yet in DatagridView, so add it
                                        DataGridViewServer.Rows.Add(1)
                                        ' Rows.Add(1) appends a single row, which is then the last
                                        ' row.
                                        Dim dr As DataGridViewRow = DataGridViewServer.Rows(DataGridViewServer.Rows.Count - 1)
                                        dr.Cells(0).Value = server

                                        Dim cbocell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
                                        cbocell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                                        AddTSAPIServersToCellCombo(cbocell)

                                        ' Each row gets its own combo cell in column 1, filled
                                        ' with the current device names.
                                        dr.Cells(1) = cbocell
                                        Try
                                            ' With exactly one known device the choice is
                                            ' preselected. With several the user must pick, and a
                                            ' row left without a choice is skipped when OK is
                                            ' pressed.
                                            If cbocell.Items.Count = 1 Then cbocell.Value = cbocell.Items.Item(0).ToString
                                        Catch
                                        End Try
                                    End If

                                End If
                            End If
                        End If
                    Next
                Catch
                End Try
            Next
        Catch
        End Try

        Try
            ' ShowDialog blocks until the user presses OK or Cancel. When every server was found
            ' the form is closed without being shown.
            If found2 = True Then ShowDialog() Else Close()
        Catch
        End Try

    End Function

    ''' <summary>
    ''' For each row of DataGridViewServer, replaces the old server (compared trimmed and
    ''' upper-case) with the chosen name in phonebook entries, buddy entries and journal tags, then
    ''' closes the form.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim server As String = ""
        Dim serveroriginal As String
        Dim dlgshow As Boolean
        dlgshow = False
        Dim sTSAPI As String
        sTSAPI = ""
        serveroriginal = ""
        Dim phone As AllPhoneBooks.strucPhonebookData

        ' Start changing the servers accordingly
        For Each r As DataGridViewRow In DataGridViewServer.Rows
            Try
                serveroriginal = r.Cells(0).Value.ToString.Trim.ToUpper
                ' A row with no choice yields Nothing here. Reading its Length then throws, and
                ' the outer Catch skips the row.
                sTSAPI = CType(r.Cells(1).Value, String)
                If sTSAPI.Length > 0 Then
                    ' Start with phonebooks
                    Try
                        For b As Integer = 1 To Books.colPhonebooks.Count
                            Try
                                Dim pb As AllPhoneBooks.strucPhonebook = CType( _
                                        Books.colPhonebooks.Item(b), AllPhoneBooks.strucPhonebook)
                                For Each row As DataGridViewRow In pb.DataGrid.Rows
                                    phone = CType(row.Tag, AllPhoneBooks.strucPhonebookData)
                                    found = False
                                    If (phone.Attribute = AllPhoneBooks.enumAttribute.Intern) _
                                        Or (phone.Attribute = AllPhoneBooks.enumAttribute.Queue) Then
                                        server = phone.Server.Trim.ToUpper
                                        If server = serveroriginal Then
                                            ' The entry is changed, and FillRowItem writes it back
                                            ' into the grid row so the visible row shows the new
                                            ' server.
                                            phone.Server = sTSAPI
                                            Books.FillRowItem(phone, row)
                                            dlgshow = True ' We initiate writing to XML only if something changed
                                        End If
                                    End If
                                Next
                                ' WriteBook saves the phonebook identified by its GUID once
                                ' dlgshow has been set.
                                If dlgshow = True Then Books.WriteBook(pb.GUID, Nothing)
                            Catch
                            End Try
                        Next
                    Catch
                    End Try

                    ' Continue with buddy phonebooks
                    Try
                        dlgshow = False
                        ' Buddy nodes sit one level below the top-level nodes of BuddyTreeView;
                        ' the top-level nodes themselves are not read as buddies.
                        For Each n As TreeNode In MainWindow.BuddyTreeView.Nodes
                            For Each n2 As TreeNode In n.Nodes
                                Try
                                    Dim buddy As AllBuddies.strucBuddy = CType(n2.Tag, AllBuddies.strucBuddy)
                                    phone = Nothing
                                    ' Buddy data is looked up again by ID through Books rather
                                    ' than taken from the tree node's tag. A change is saved in the
                                    ' books that hold the entry and handed to the buddy.
                                    phone = Books.GetData(buddy.PhonebookData.ID)
                                    server = phone.Server.Trim.ToUpper
                                    If server = serveroriginal Then
                                        phone.Server = sTSAPI
                                        Books.ReplaceData(phone, True)
                                        Buddies.ReplacePhonedataInBuddy(phone)
                                        dlgshow = True
                                    End If
                                Catch
                                End Try
                            Next
                        Next
                    Catch
                    End Try

                    ' Continue with journal entries
                    Try
                        dlgshow = False
                        ' Journal rows keep their phone data in a clsJournalTag on the row's Tag.
                        ' The server is set on that tag's PhoneData, and no save call follows in
                        ' this block.
                        For Each row As DataGridViewRow In MainWindow.JournalGridView.Rows
                            Try
                                Dim journaltag As clsJournalTag = CType(row.Tag, clsJournalTag)
                                server = journaltag.PhoneData.Server.Trim.ToUpper
                                If server = serveroriginal Then
                                    journaltag.PhoneData.Server = sTSAPI
                                    dlgshow = True
                                End If
                            Catch
                            End Try
                        Next
                    Catch
                    End Try

                End If
            Catch
                'Continue
            End Try
        Next
        Try
            ' Close is reached after all rows have been handled, whether or not any entry changed.
            Close()
        Catch
        End Try
    End Sub

    Private Sub PhonebookConsistencyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*** Set language dependent labels
        Try
            ' Captions come from arrRes, indexed by the language setting SettingsBS.resvar and a
            ' resource number. A failed lookup leaves the remaining captions in this block unset.
            DataGridViewServer.Columns(0).HeaderText = arrRes(SettingsBS.resvar, 1371)
            DataGridViewServer.Columns(1).HeaderText = arrRes(SettingsBS.resvar, 1372)
            lblHeader.Text = arrRes(SettingsBS.resvar, 1370)
        Catch
        End Try

        Try
            OK_Button.Text = arrRes(SettingsBS.resvar, 30)   ' OK
            Cancel_Button.Text = arrRes(SettingsBS.resvar, 31)   ' Cancel
        Catch
        End Try

        ' The title bar shows ApplicationName rather than a string from arrRes.
        Text = ApplicationName
    End Sub

End Class
