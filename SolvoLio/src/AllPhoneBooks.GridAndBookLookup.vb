' Builds and styles the grids that list phone-book entries, converts entry attributes to images,
' image keys, display texts and letter codes, and finds books and entries in Books.colPhonebooks.
' Entries are found by walking each book's grid rows and casting each row's Tag to
' strucPhonebookData, so the rows hold the entry data as well as showing it. The selected book is
' the one whose TabPage is the current page of MainWindow.PhonebookTabPages. The two Open methods
' switch the main window to the phone book panel and the book's tab before opening a dialog. Many
' methods swallow exceptions and fall back to Nothing, an empty string or Undefined.
Partial Public Class AllPhoneBooks

	''' <summary>The look and behaviour of the program's list grids (phone books, journal).</summary>
	Public Shared Sub DataGrid_Style(ByVal tmpDataGridView As DataGridView)

		' Shared, so any grid can be given the same look without an instance; DataGrid_Create
		' calls it before adding columns.
		With tmpDataGridView

			.Font = MyFonts.FontNormal
			.BackgroundColor = GUIColorList1
			.BorderStyle = BorderStyle.None
			.CellBorderStyle = DataGridViewCellBorderStyle.None
			.RowHeadersVisible = False
			.RowTemplate.Height = 20
			.SelectionMode = DataGridViewSelectionMode.FullRowSelect
			.AllowUserToResizeRows = False
			.AllowUserToDeleteRows = False
			' With no user add row, Rows.Count equals the number of entry rows, which the row
			' loops in GetData and OpenEditDialogbyDataGUID rely on.
			.AllowUserToAddRows = False
			.AllowUserToOrderColumns = True
			.AllowUserToResizeColumns = True
			.ScrollBars = ScrollBars.Both
			' Cells change only through code; together with ReadOnly below, users can select and
			' sort rows but not type into them.
			.EditMode = DataGridViewEditMode.EditProgrammatically
			' ReadOnly keeps this also where a click would otherwise start editing (Mono).
			.ReadOnly = True
			.Dock = DockStyle.Fill
			.ColumnHeadersHeight = 23
			.ColumnHeadersDefaultCellStyle.Font = MyFonts.FontSmall

		End With

	End Sub

	''' <summary>
	''' Returns a styled grid with ten columns in a fixed order: type image, name, number and email,
	''' then hidden picture path, attribute, data source, GUID and intern flag, and finally a
	''' visible server column.
	''' </summary>
	Public Function DataGrid_Create() As DataGridView

		Dim tmpDataGridView As New DataGridView

		DataGrid_Style(tmpDataGridView)

		Dim ColType As New DataGridViewImageColumn
		Dim ColName As New DataGridViewTextBoxColumn
		Dim ColNumber As New DataGridViewTextBoxColumn
		Dim ColMail As New DataGridViewTextBoxColumn
		Dim ColPicturePath As New DataGridViewTextBoxColumn

		Dim ColAttribute As New DataGridViewTextBoxColumn

		Dim ColDataSource As New DataGridViewTextBoxColumn
		Dim ColGUID As New DataGridViewTextBoxColumn

		Dim ColIsIntern As New DataGridViewCheckBoxColumn

		Dim ColServer As New DataGridViewTextBoxColumn

		With ColType
			.HeaderText = ""
			.ToolTipText = "Call Type"
			' A null image cell shows nothing instead of the image column's default placeholder
			' picture.
			.DefaultCellStyle.NullValue = Nothing
			.Width = 30
			.MinimumWidth = 30
			.FillWeight = 1.0
			' Only the text columns for name, number and email sort on a header click; the others
			' sort only when code asks for it.
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Resizable = DataGridViewTriState.False
		End With
		With ColName
			.HeaderText = "Name"
			.ToolTipText = .HeaderText
			.DefaultCellStyle.NullValue = ""
			.Width = 30
			.Resizable = DataGridViewTriState.True
			.SortMode = DataGridViewColumnSortMode.Automatic
			.MinimumWidth = 180
			.FillWeight = 60.0
		End With
		With ColNumber
			.HeaderText = "Number"
			.ToolTipText = .HeaderText
			.Resizable = DataGridViewTriState.True
			.DefaultCellStyle.NullValue = ""
			.Width = 30
			.SortMode = DataGridViewColumnSortMode.Automatic
			.MinimumWidth = 100
			.FillWeight = 60.0
		End With
		With ColMail
			.HeaderText = "Email"
			.ToolTipText = .HeaderText
			.Resizable = DataGridViewTriState.True
			.DefaultCellStyle.NullValue = ""
			.Width = 30
			.SortMode = DataGridViewColumnSortMode.Automatic
			.MinimumWidth = 20
			.FillWeight = 100.0
		End With
		With ColPicturePath
			.HeaderText = "Picture Path"
			.DefaultCellStyle.NullValue = ""
			.Width = 5
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = False
		End With
		With ColAttribute
			.HeaderText = "Attribute"
			.DefaultCellStyle.NullValue = ""
			.Width = 5
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = False
		End With
		With ColDataSource
			.HeaderText = "DataSource"
			.DefaultCellStyle.NullValue = ""
			.Width = 5
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = False
		End With
		With ColGUID
			.HeaderText = "GUID"
			.DefaultCellStyle.NullValue = ""
			.Width = 5
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = False
		End With

		With ColIsIntern
			.HeaderText = "Intern"
			' Empty intern cells read as unchecked.
			.DefaultCellStyle.NullValue = False
			.Width = 20
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = False
		End With

		With ColServer
			.HeaderText = "Server"
			.DefaultCellStyle.NullValue = ""
			.Width = 5
			.SortMode = DataGridViewColumnSortMode.Programmatic
			.Visible = True
		End With

		' Column positions follow this array, so reordering it changes which index each column has
		' in the grid.
		tmpDataGridView.Columns.AddRange(New DataGridViewColumn() {ColType, ColName, ColNumber, ColMail, ColPicturePath, ColAttribute, ColDataSource, ColGUID, ColIsIntern, ColServer})

		Return tmpDataGridView

	End Function

	''' <summary>
	''' Picks the large or small attribute image list by the flag, with the same keys that
	''' GetAttributeImageKey returns; Undefined, any unlisted value or an exception gives Nothing.
	''' </summary>
	Public Function GetAttributeImage(ByVal attribute As AllPhoneBooks.enumAttribute, Optional ByVal boolSmallmage As Boolean = False) As Drawing.Image

		Dim tmpImage As Drawing.Image = Nothing

		Try

			If Not boolSmallmage Then
				Select Case attribute
					Case enumAttribute.Business
						tmpImage = MainWindow.ImageListAttribute.Images("BUSINESS")
					Case enumAttribute.Fax
						tmpImage = MainWindow.ImageListAttribute.Images("FAX")
					Case enumAttribute.Home
						tmpImage = MainWindow.ImageListAttribute.Images("HOME")
					Case enumAttribute.Intern
						tmpImage = MainWindow.ImageListAttribute.Images("INTERN")
					Case enumAttribute.Mobile
						tmpImage = MainWindow.ImageListAttribute.Images("MOBILE")
					Case enumAttribute.Queue
						tmpImage = MainWindow.ImageListAttribute.Images("QUEUE")
					Case enumAttribute.Undefined
						tmpImage = Nothing
					Case Else
						tmpImage = Nothing
				End Select
			Else
				Select Case attribute
					Case enumAttribute.Business
						tmpImage = MainWindow.ImageListAttributeSmall.Images("BUSINESS")
					Case enumAttribute.Fax
						tmpImage = MainWindow.ImageListAttributeSmall.Images("FAX")
					Case enumAttribute.Home
						tmpImage = MainWindow.ImageListAttributeSmall.Images("HOME")
					Case enumAttribute.Intern
						tmpImage = MainWindow.ImageListAttributeSmall.Images("INTERN")
					Case enumAttribute.Mobile
						tmpImage = MainWindow.ImageListAttributeSmall.Images("MOBILE")
					Case enumAttribute.Queue
						tmpImage = MainWindow.ImageListAttributeSmall.Images("QUEUE")
					Case enumAttribute.Undefined
						tmpImage = Nothing
					Case Else
						tmpImage = Nothing
				End Select
			End If

		Catch

		End Try

		Return tmpImage

	End Function

	''' <summary>
	''' Gives the image list key for an attribute; Undefined and unlisted values give an empty
	''' string.
	''' </summary>
	Public Function GetAttributeImageKey(ByVal attribute As AllPhoneBooks.enumAttribute) As String

		Try
			Select Case attribute
				Case enumAttribute.Business
					Return "BUSINESS"
				Case enumAttribute.Fax
					Return "FAX"
				Case enumAttribute.Home
					Return "HOME"
				Case enumAttribute.Intern
					Return "INTERN"
				Case enumAttribute.Mobile
					Return "MOBILE"
				Case enumAttribute.Queue
					Return "QUEUE"
				Case enumAttribute.Undefined
					Return ""
				Case Else
					Return ""
			End Select
		Catch

		End Try

		' Reached only if the Select block throws.
		Return ""

	End Function

	''' <summary>
	''' Case is ignored, so "h" and "H" both give Home. There is no letter for Fax, so "F" gives
	''' Undefined, as do an empty string, longer text such as "HB" and any other letter.
	''' </summary>
	Public Function GetAttributeFromChar(ByVal AttributeChar As String) As enumAttribute

		Try
			Select Case UCase(AttributeChar)
				Case "H"
					Return enumAttribute.Home
				Case "B"
					Return enumAttribute.Business
				Case "M"
					Return enumAttribute.Mobile
				Case "Q"
					Return enumAttribute.Queue
				Case "I"
					Return enumAttribute.Intern
				Case Else
					Return enumAttribute.Undefined
			End Select
		Catch
			Return enumAttribute.Undefined
		End Try

	End Function

	''' <summary>
	''' Preset to text 1080, the one used for Undefined, so an exception inside the Select still
	''' returns a usable label.
	''' </summary>
	Public Function GetAttributeText(ByVal attribute As AllPhoneBooks.enumAttribute) As String

		Dim strText As String = arrRes(SettingsBS.resvar, 1080)

		Try
			Select Case attribute
				Case enumAttribute.Business
					strText = arrRes(SettingsBS.resvar, 1081)
				Case enumAttribute.Fax
					strText = arrRes(SettingsBS.resvar, 1085)
				Case enumAttribute.Home
					strText = arrRes(SettingsBS.resvar, 1082)
				Case enumAttribute.Intern
					strText = arrRes(SettingsBS.resvar, 1084)
				Case enumAttribute.Mobile
					strText = arrRes(SettingsBS.resvar, 1083)
				Case enumAttribute.Queue
					strText = arrRes(SettingsBS.resvar, 1086)
				Case enumAttribute.Undefined
					strText = arrRes(SettingsBS.resvar, 1080)
				Case Else
					strText = arrRes(SettingsBS.resvar, 1080)
			End Select
		Catch

		End Try

		Return strText

	End Function

	''' <summary>
	''' Only the text before the first semicolon is used, trimmed. For "Sales ; extra" the search
	''' runs on "Sales": exactly one matching entry returns that entry's Number, while no match or
	''' several matches return "Sales" itself. An empty name part or an exception returns "".
	''' </summary>
	Public Function GetNumberFromRichText(ByVal strText As String) As String

		Dim myEntry As New AllPhoneBooks.strucPhonebook
		Dim theData As AllPhoneBooks.strucPhonebookData

		Dim tmpString As String = ""

		Try
			Dim arrElements() As String = strText.Split(";"c)
			Dim strNamePart As String = arrElements(0).Trim
			If strNamePart.Length > 0 Then
				Books._Search(strNamePart, True, False, AllPhoneBooks.enumAnalysis.NameNumber, myEntry, "", False)
				Select Case myEntry.Data.Count
					Case 0
						tmpString = strNamePart
					Case 1
						' Data is indexed from 1, so item 1 is the single match.
						theData = CType(myEntry.Data.Item(1), AllPhoneBooks.strucPhonebookData)
						tmpString = theData.Number
					Case Else
						tmpString = strNamePart
				End Select
			End If
		Catch

		End Try

		Return tmpString

	End Function

	''' <summary>
	''' Strips one trailing letter I, B, H, M or F from IDs longer than two characters, so "AB12H"
	''' becomes "AB12". IDs of two characters or fewer, or ending in any other character (lowercase
	''' included), come back unchanged.
	''' </summary>
	Public Function IDOnly(ByVal CompleteOutlookContactID As String) As String

		Dim tmpResult As String = CompleteOutlookContactID

		Try
			If CompleteOutlookContactID.Length > 2 Then
				Select Case CompleteOutlookContactID.Substring(CompleteOutlookContactID.Length - 1, 1)
					Case "I", "B", "H", "M", "F"
						tmpResult = CompleteOutlookContactID.Substring(0, CompleteOutlookContactID.Length - 1)
				End Select
			End If
		Catch

		End Try

		Return tmpResult

	End Function

	''' <summary>
	''' Searches under a lock on the book collection, going from the last book to the first and from
	''' the last row to the first, so when an ID is in several books the later book's entry is
	''' returned. Rows whose Tag cannot be cast are skipped; no match returns Nothing.
	''' </summary>
	Public Function GetData(ByVal ID As String) As strucPhonebookData

		Try
			SyncLock Books.colPhonebooks
				For idxBook As Integer = Books.colPhonebooks.Count To 1 Step -1
					Try
						Dim tmpPhonebook As strucPhonebook = CType(colPhonebooks.Item(idxBook), strucPhonebook)
						For idxRow As Integer = tmpPhonebook.DataGrid.Rows.Count - 1 To 0 Step -1
							Try
								Dim tmpData2 As strucPhonebookData = CType(tmpPhonebook.DataGrid.Rows(idxRow).Tag, strucPhonebookData)
								If tmpData2.ID = ID Then
									Return tmpData2
								End If
							Catch

							End Try
						Next
					Catch ex As Exception
						modApplication.log_add("FILE", "Error 1 in AllPhoneBooks.GetData: " & ex.Message)
					End Try
				Next
			End SyncLock
		Catch ex As Exception
			modApplication.log_add("FILE", "Error 2 in AllPhoneBooks.GetData: " & ex.Message)
		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Matches by reference against the tab page that is showing; returns Nothing when no book owns
	''' that page.
	''' </summary>
	Public Function GetSelected() As strucPhonebook

		Try
			For Each tmpBook As strucPhonebook In Books.colPhonebooks
				Try
					If tmpBook.TabPage Is MainWindow.PhonebookTabPages.CurrentPage Then Return tmpBook
				Catch

				End Try
			Next
		Catch

		End Try

		Return Nothing

	End Function

	''' <summary>
	''' True as soon as one book has the given data source; an empty collection gives False.
	''' </summary>
	Public Function isBookTypeAvailable(ByVal BookType As enumDataSource) As Boolean

		Dim myBook As New AllPhoneBooks.strucPhonebook
		For Each myBook In Books.colPhonebooks
			If myBook.DataSource = BookType Then Return True
		Next

		Return False

	End Function

	''' <summary>
	''' Returns the first book whose data source is ResultPhonebook, or Nothing if there is none.
	''' </summary>
	Public Function GetResultBook() As AllPhoneBooks.strucPhonebook

		Dim myBook As AllPhoneBooks.strucPhonebook
		For Each myBook In Books.colPhonebooks
			If myBook.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook Then Return myBook
		Next

		Return Nothing

	End Function

	''' <summary>
	''' The tool strip item is matched by reference with each book's Tab; the first match wins.
	''' </summary>
	Public Function GetBookByToolStripItem(ByVal tsi As ToolStripItem) As AllPhoneBooks.strucPhonebook

		Dim tmpBook As AllPhoneBooks.strucPhonebook = Nothing

		Try

			For Each myBook As AllPhoneBooks.strucPhonebook In colPhonebooks
				If myBook.Tab Is tsi Then
					tmpBook = myBook
					Exit For
				End If
			Next

		Catch

		End Try

		Return tmpBook

	End Function

	''' <summary>
	''' Returns the first book whose GUID equals the given string, or Nothing.
	''' </summary>
	Public Function GetBookByGUID(ByVal strGUID As String) As AllPhoneBooks.strucPhonebook

		For Each myBook As AllPhoneBooks.strucPhonebook In colPhonebooks
			If myBook.GUID = strGUID Then Return myBook
		Next

		Return Nothing

	End Function

	Public Sub OpenEditDialogbyDataGUID(ByVal strDataGUID As String)

		Try
			' A null string throws here and is caught, so both null and empty IDs end the method.
			If strDataGUID.Length < 1 Then Exit Sub
		Catch ex As Exception
			Exit Sub
		End Try

		Dim tmpPhoneBook As strucPhonebook = Nothing
		Dim tmpPhoneBookData As strucPhonebookData = Nothing
		Dim tmpPhoneBookDataGridRow As DataGridViewRow = Nothing

		Dim boolFound As Boolean

		Try
			' The loop variables are declared outside the loop so that after Exit Try they still
			' hold the found book, row and entry.
			For Each tmpPhoneBook In Books.colPhonebooks
				Select Case tmpPhoneBook.DataSource
					' Local and result books are skipped, so only entries in the other books can
					' be found.
					Case enumDataSource.LocalPhonebooks, enumDataSource.ResultPhonebook
					Case Else
						' entered only in regular Phonebooks 
						For Each tmpPhoneBookDataGridRow In tmpPhoneBook.DataGrid.Rows
							tmpPhoneBookData = CType(tmpPhoneBookDataGridRow.Tag, strucPhonebookData)
							If tmpPhoneBookData.ID = strDataGUID Then
								' Entry found
								Application.DoEvents()
								boolFound = True
								Exit Try
							End If
						Next
				End Select

			Next
		Catch

		End Try

		If Not boolFound Then
			' Text 1314 from the resource table is shown when no book holds the ID.
			MsgBox(arrRes(SettingsBS.resvar, 1314))
			Exit Sub
		End If

		Try
			MainWindow.Select_MainPanel("PHONEBOOK")
		Catch

		End Try

		Try
			MainWindow.PhonebookTabPages.CurrentPage = tmpPhoneBook.TabPage
			' The message queue is drained a hundred times so the tab switch is processed before
			' the row is selected.
			For I As Integer = 1 To 100
				Application.DoEvents()
			Next
		Catch

		End Try

		Try
			tmpPhoneBook.DataGrid.ClearSelection()
			tmpPhoneBookDataGridRow.Selected = True
		Catch

		End Try

		Try

			ToolStripComeFrom = "OpenEditDialogbyDataGUID"

			Try
				' The book is looked up again by the entry's own PhoneBookGUID rather than taken
				' from tmpPhoneBook. Global books open the edit action, local books do nothing and
				' every other source opens the read-only view.
				Select Case Books.GetBookByGUID(tmpPhoneBookData.PhoneBookGUID).DataSource
					Case enumDataSource.LocalPhonebooks

					Case enumDataSource.GlobalPhonebooks
						tmpPhoneBookDataGridRow.Selected = True
						PerformItemClick(MainWindow.Phonebook_EditEntry)
					Case Else
						PerformItemClick(MainWindow.Phonebook_ShowEntry)
				End Select
			Catch

			End Try

		Catch

		End Try

	End Sub

	''' <summary>
	''' Exits quietly if the GUID is empty or null or no book is found; otherwise stamps the entry
	''' with the book's GUID, shows that book's tab and opens the add dialog.
	''' </summary>
	Public Sub OpenAddDialogbyBookGUID(ByVal PhoneData As AllPhoneBooks.strucPhonebookData, ByVal strBookGUID As String)

		Dim tmpBook As AllPhoneBooks.strucPhonebook = Nothing

		Try
			If strBookGUID.Length < 1 Then Exit Sub
			tmpBook = Books.GetBookByGUID(strBookGUID)
			PhoneData.PhoneBookGUID = tmpBook.GUID
			If tmpBook Is Nothing Then Exit Sub
		Catch ex As Exception
			Exit Sub
		End Try

		Try
			MainWindow.Select_MainPanel("PHONEBOOK")
		Catch

		End Try

		Dim tmpTimer As Double

		Try
			MainWindow.PhonebookTabPages.CurrentPage = tmpBook.TabPage
			tmpTimer = DateAndTime.Timer
		Catch

		End Try

		' Runs even if the panel or tab switch above failed, since those errors are swallowed.
		MainWindow.OpenDialogAddToPhonebook(PhoneData)

	End Sub
End Class
