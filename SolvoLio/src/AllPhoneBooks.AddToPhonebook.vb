Partial Public Class AllPhoneBooks

    ''' <summary>
    ''' Makes a book usable and adds it to colPhonebooks: a GUID if it has none; its Panel in
    ''' MainWindow.PhonebookPanel1 with the Header, the grid (DataGrid_Create, then the saved column
    ''' order and widths) or for a Web book the browser on URL, and the bottom strip; its TabPage in
    ''' MainWindow.PhonebookTabPages and its Tab button in MainWindow.ToolStripPhonebook. The grid,
    ''' browser and Tab get the DataGridGeneral_*, WebBrowser_Navigating and ButtonPhonebookGeneral_*
    ''' handlers. A part that fails is left out; False only when the book could not be added.
    ''' </summary>
    Public Function AddBook(ByVal book As strucPhonebook) As Boolean
        Try
            If book.GUID = "" Then book.GUID = System.Guid.NewGuid.ToString

            Try
                ' A book the settings dialog adds again (RemoveBook, then AddBook) starts afresh.
                book.Panel.Controls.Clear()
                book.ToolStripBottom.Items.Clear()
                book.Panel.Dock = DockStyle.Fill
                book.Panel.Parent = MainWindow.PhonebookPanel1
                book.Panel.Visible = True

                book.Header = New clsHeaderTemplate
                book.Header.TextLabel.Text = book.Name
                book.Header.Parent = book.Panel

                ' Select and Close serve the select mode of every book; the browser buttons only
                ' exist for Web books.
                book.ToolStripBottom.Dock = DockStyle.Bottom
                book.ToolStripBottom.Visible = False
                book.Bottom_Select = New ToolStripButton
                book.Bottom_Close = New ToolStripButton
                If book.DataSource = enumDataSource.Web Then
                    book.Bottom_Back = New ToolStripButton
                    book.Bottom_Home = New ToolStripButton
                    book.Bottom_Dial = New ToolStripButton
                    book.Bottom_CreateContact = New ToolStripSplitButton
                    book.Bottom_CreateContact.Enabled = False
                    book.ToolStripBottom.Items.AddRange(New ToolStripItem() {book.Bottom_Back, book.Bottom_Home, book.Bottom_Dial, book.Bottom_CreateContact})
                End If
                book.ToolStripBottom.Items.AddRange(New ToolStripItem() {book.Bottom_Select, book.Bottom_Close})
                book.ToolStripBottom.Parent = book.Panel
            Catch
            End Try

            Try
                ' The texts as modResourceLoad.load_MainWindow gives them.
                book.Bottom_Select.Text = arrRes(SettingsBS.resvar, 1269)
                book.Bottom_Close.Text = arrRes(SettingsBS.resvar, 32)
                If book.DataSource = enumDataSource.Web Then
                    book.Bottom_Back.Text = arrRes(SettingsBS.resvar, 1268)
                    book.Bottom_Home.Text = arrRes(SettingsBS.resvar, 1267)
                    book.Bottom_Dial.Text = arrRes(SettingsBS.resvar, 11)
                    book.Bottom_CreateContact.Text = arrRes(SettingsBS.resvar, 1093)
                End If
            Catch
            End Try

            Try
                If book.DataSource = enumDataSource.Web Then
                    book.WebBrowserStop_timer = New Timer
                    book.WebBrowserSelctionChecker_timer = New Timer
                    book.WebBrowserSelctionChecker_timer.Interval = 500
                    book.WebBrowser1 = New WebBrowser
                    book.WebBrowser1.Dock = DockStyle.Fill
                    book.WebBrowser1.Parent = book.Panel
                    book.WebBrowser1.BringToFront()
                    AddHandler book.WebBrowser1.Navigating, AddressOf WebBrowser_Navigating
                    book.WebBrowserSelctionChecker_timer.Start()
                    If book.URL.Length > 0 Then book.WebBrowser1.Navigate(book.URL)
                Else
                    book.DataGrid = DataGrid_Create()
                    book.ColumnOrderWidthApply()
                    book.DataGrid.Parent = book.Panel
                    book.DataGrid.BringToFront()
                    AddHandler book.DataGrid.DragEnter, AddressOf DataGridGeneral_DragEnter
                    AddHandler book.DataGrid.KeyDown, AddressOf DataGridGeneral_KeyDown
                    AddHandler book.DataGrid.MouseDown, AddressOf DataGridGeneral_MouseDown
                    AddHandler book.DataGrid.MouseEnter, AddressOf DataGridGeneral_MouseEnter
                    AddHandler book.DataGrid.MouseUp, AddressOf DataGridGeneral_MouseUp
                    AddHandler book.DataGrid.ColumnHeaderMouseClick, AddressOf DataGridGeneral_ColumnHeaderMouseClick
                    AddHandler book.DataGrid.Sorted, AddressOf DataGridGeneral_Sorted
                End If
            Catch
            End Try

            Try
                ' The page shares the book's TabParam, so a checked book marks its tab.
                book.TabPage = New TabPages.TabPage(book.Name)
                book.TabPage.TabParam = book.TabParam
                book.TabPage.CanClose = False
                MainWindow.PhonebookTabPages.Add(book.TabPage)
            Catch
            End Try

            Try
                Dim objTag As New strucButtonTag
                objTag.Name = book.GUID
                book.Tab = New ToolStripSplitButton
                book.Tab.Name = book.GUID
                book.Tab.Text = GUIBlankoffset4 & book.Name
                book.Tab.Tag = objTag
                book.Tab.Font = MyFonts.FontNormal
                ' The left padding makes ButtonPhonebookGeneral_ButtonClick treat it as a book tab.
                book.Tab.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
                book.Tab.Visible = Expanded And book.Active
                AddHandler book.Tab.ButtonClick, AddressOf ButtonPhonebookGeneral_ButtonClick
                AddHandler book.Tab.MouseDown, AddressOf ButtonPhonebookGeneral_MouseDown
                AddHandler book.Tab.MouseMove, AddressOf ButtonPhonebookGeneral_MouseMove
                AddHandler book.Tab.MouseEnter, AddressOf ButtonPhonebookGeneral_MouseEnter
                AddHandler book.Tab.MouseLeave, AddressOf ButtonPhonebookGeneral_MouseLeave
                MainWindow.ToolStripPhonebook.Items.Add(book.Tab)
            Catch
            End Try

            colPhonebooks.Add(book)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The books' own "add to phone book" menu is MainForm's: filled by
    ''' MainForm.FillDropDownAddToPhonebooks and shown through ContextMenuAddToPhonebook.
    ''' </summary>
    Public Sub FillDropDownAddToPhonebooks(ByVal Phonedata As strucPhonebookData)
        MainWindow.FillDropDownAddToPhonebooks(Phonedata)
        ContextMenuAddToPhonebook = MainWindow.ContextMenuAddToPhonebook
    End Sub

    ''' <summary>
    ''' An item of the "add to phone book" menu carries the entry and the chosen book
    ''' (clsPhonebookAndData): the entry is added to that book, which is then saved.
    ''' </summary>
    Public Sub ContextMenuAddToPhonebook_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ContextMenuAddToPhonebook.ItemClicked
        Try
            Dim mED As clsPhonebookAndData = CType(e.ClickedItem.Tag, clsPhonebookAndData)
            mED.Book.AddPhoneData(mED.Data)
            WriteBook(mED.Book.GUID)
        Catch
        End Try
    End Sub

End Class
