' Manages the phonebook views and resolves typed names against the phonebooks. It holds the shared
' grid, button and phonebook collection, plus a timer that closes a double-click window. Each
' strucPhonebook keeps one book's connection settings, field mapping and controls. Its column
' layout is saved as comma strings and applied back to its DataGridView. RichTextAnalyse turns a
' semicolon list of names in RTF into formatted RTF, using Books._Search and the NameSelectionForm
' dialog when a name matches more than one entry.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports SpeechListBox.SpeechListBox
Imports System.IO.Ports
Imports Google.GData.Contacts
Imports System.Management
Imports Google.GData.Extensions
Imports Google.GData.Client


Partial Public Class AllPhoneBooks


    Public colPhonebooks As New Collection
    Public WithEvents ButtonPhonebookGeneral As New ToolStripSplitButton
    Public WithEvents DataGridGeneral As New DataGridView
    ''' <summary>
    ''' Kept stopped until started; each Tick clears DoubleClickFlag and stops itself, so it acts as
    ''' a one-shot window of Interval milliseconds.
    ''' </summary>
    Private WithEvents DoubleClickDetectionTimer As New Timer
    Private searchinprogress As Integer = 0


    Public Sub New()

        ' 300 ms is the length of the double-click window; Stop keeps the timer idle until a click
        ' starts it.
        DoubleClickDetectionTimer.Interval = 300
        DoubleClickDetectionTimer.Stop()

    End Sub


#Region "structures"

    ''' <summary>
    ''' Pairs an attribute value with the name of the source field it is read from.
    ''' </summary>
    Public Class clsFieldPhoneData
        Public Attribute As enumAttribute = enumAttribute.Undefined
        Public FieldName As String = ""
    End Class

    ''' <summary>
    ''' Pairs a phonebook with one of its entries, so one entry can be passed around with its book.
    ''' </summary>
    Public Class clsPhonebookAndData
        Public Book As strucPhonebook = Nothing
        Public Data As strucPhonebookData = Nothing
    End Class

    Partial Public Class strucPhonebook
        ''' <summary>
        ''' One phonebook: source settings for each DataSource kind, the mapping of source fields to
        ''' entry fields, the saved grid layout, and the controls that show its entries.
        ''' </summary>
        Public Name As String = ""
        Public FileName As String = ""
        Public URL As String = ""
        Public URLSearch As String = ""
        Public URLSearchName As String = ""
        Public AutoLink As Boolean = True
        Public ACDLoggedOn As Boolean = False
        Public OpenBrowser As Boolean = False
        Public AutoLinkParam As String = "0,5"
        Public Speech As Boolean = False
        Public Active As Boolean = True
        Public DataSource As enumDataSource
        Public OutlookFolderID As String = ""
        Public OutlookFolderName As String = ""
        Public OutlookAsychLoadFinshed As Boolean
        Public LotusNotesFolderName As String = ""
        Public DavidFolderName As String = ""
        Public LDAPServerName As String = ""
        Public LDAPDN As String = ""
        ''' <summary>
        ''' 389 is the standard LDAP port.
        ''' </summary>
        Public LDAPPort As Integer = 389
        Public LDAPFilter As String = ""
        Public LDAPUser As String = ""
        Public LDAPPW As String = ""
        Public LDAPSizeLimit As Integer = 0 '  20090901
        Public LDAPPageSize As Integer = 0 '  20090901
        Public ExcelFileName As String = ""
        Public ExcelSheetName As String = ""
        Public AccessFileName As String = ""
        Public AccessTableName As String = ""
        Public ODBCUser As String = ""
        Public ODBCPW As String = ""
        Public ODBCName As String = ""
        Public ODBCTableName As String = ""
        Public SQLServerName As String = ""
        Public SQLDatabase As String = ""
        Public SQLTable As String = ""
        Public SQLUser As String = ""
        Public SQLPW As String = ""
        Public FieldName1 As String = "" ' CN from LDAP
        Public FieldName2 As String = "" ' sn from LDAP
        Public FieldName3 As String = "" ' c.tl
        Public FieldAddress1 As String = ""
        Public FieldAddress2 As String = ""
        Public FieldAddress3 As String = ""
        Public FieldAddress4 As String = ""
        Public FieldEmail As String = ""
        Public FieldPhone As String = ""
        Public arrFieldPhoneList As New ArrayList
        Public FieldTSAPIServer As String = ""
        Public FieldID As String = ""
        Public SynchAtStartup As Boolean = True
        ''' <summary>
        ''' Comma strings written from GetColumnOrderString and GetColumnWidthString and read back
        ''' by ColumnOrderWidthApply, one value per grid column in Columns collection order.
        ''' </summary>
        Public ColumnsOrder As String = ""
        Public ColumnsWidth As String = ""
        Public PopUp As Boolean = False
        ''' <summary>
        ''' Holds strucPhonebookData items; as a VB Collection it is 1-based, so RichTextAnalyse
        ''' reads the first match with Item(1).
        ''' </summary>
        Public Data As New Collection
        Public ListViewIndex As Integer
        Public WebViewIndex As Integer
        Public PhonebookView As ListView
        Public WithEvents WebBrowser1 As WebBrowser
        Public CutTrunkAccessCode As Boolean = False
        Public BestMatch As Boolean = False
        Public BestMatchDigits As String = ""
        Public GUID As String = ""
        Public GoogleUser As String = ""
        Public GooglePW As String = ""
        Public ToolStripBottom As New clsToolStripEx
        Public WithEvents Bottom_Dial As ToolStripButton
        Public WithEvents Bottom_Select As ToolStripButton
        Public WithEvents Bottom_Home As ToolStripButton
        Public WithEvents Bottom_Back As ToolStripButton
        Public WithEvents Bottom_Close As ToolStripButton
        Public WithEvents Bottom_CreateContact As ToolStripSplitButton
        Public WithEvents WebBrowserSelctionChecker_timer As Timer
        Public WithEvents WebBrowserStop_timer As Timer
        Public WebBrowserStop As Boolean
        Public DataGrid As New DataGridView
        Public Panel As New Panel
        Public TabPage As TabPages.TabPage
        Public TabParam As New TabPages.clsTabParam
        Public Header As clsHeaderTemplate
        Public Tab As ToolStripSplitButton
        Public WindowsClose As CustomPanelControl.CustomPanel

        Public Sub WebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
            Dim unboundName = New Object
        End Sub

        ''' <summary>
        ''' Builds one DisplayIndex per column, in Columns collection order, joined with commas. For
        ''' example, three columns where the first was dragged to the end give "2,0,1". Any
        ''' exception returns "", so a failed save stores an empty layout.
        ''' </summary>
        Public Function GetColumnOrderString() As String

            Dim displayOrderArray As New ArrayList
            Dim column As DataGridViewColumn

            GetColumnOrderString = ""

            Try
                For Each column In DataGrid.Columns
                    displayOrderArray.Add(column.DisplayIndex.ToString)
                Next
                GetColumnOrderString = Join(displayOrderArray.ToArray, ",")
            Catch
                GetColumnOrderString = ""
            End Try

        End Function

        ''' <summary>
        ''' Same walk as GetColumnOrderString but stores each column's pixel width, e.g.
        ''' "120,80,250"; any exception yields "".
        ''' </summary>
        Public Function GetColumnWidthString() As String

            Dim displayWidthArray As New ArrayList
            Dim column As DataGridViewColumn

            GetColumnWidthString = ""

            Try
                For Each column In DataGrid.Columns
                    displayWidthArray.Add(column.Width)
                Next
                GetColumnWidthString = Join(displayWidthArray.ToArray, ",")
            Catch
                GetColumnWidthString = ""
            End Try

        End Function

        ''' <summary>
        ''' Applies ColumnsOrder and ColumnsWidth by position: the i-th value goes to the i-th
        ''' column in the Columns collection.
        ''' </summary>
        Public Sub ColumnOrderWidthApply()
            Dim bookDisplayIndex() As String
            Dim bookWidth() As String
            Dim colCount As Integer = 0
            Dim column As DataGridViewColumn

            Try
                bookDisplayIndex = Split(ColumnsOrder, ",")
                bookWidth = Split(ColumnsWidth, ",")

                For Each column In DataGrid.Columns
                    ' The per-column Try lets a short or bad string skip only that column. If
                    ' ColumnsOrder has two values and the grid has three columns, the third
                    ' column's index lookup throws and it keeps its current layout. A failing
                    ' DisplayIndex also skips that column's width.
                    Try
                        column.DisplayIndex = Val(bookDisplayIndex(colCount))
                        column.Width = Val(bookWidth(colCount))
                    Catch
                    End Try

                    colCount = colCount + 1
                Next

            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Adds the remaining space to one column so the visible columns fill the grid. With a grid
        ''' 500 wide and visible widths totalling 420, the column gains 80. The widened column is
        ''' the last one in the Columns collection, not the last one in display order. A grid with
        ''' no columns throws at Columns(-1), and the outer Catch absorbs it.
        ''' </summary>
        Public Sub ColumnOrderWidthCorrect()
            'Try to add space to last column if width to small
            Dim Columnwidth As Integer = 0
            Dim column As DataGridViewColumn


            Try
                For Each column In DataGrid.Columns
                    If column.Visible Then
                        Columnwidth = Columnwidth + column.Width
                    End If
                Next

                If Columnwidth < DataGrid.Width Then
                    column = DataGrid.Columns(DataGrid.Columns.Count - 1)
                    column.Width = column.Width + (DataGrid.Width - Columnwidth)
                End If

            Catch
            End Try

            column = Nothing

        End Sub

        ''' <summary>
        ''' Adds an empty row and stamps the entry with this book's GUID. Books.FillRowItem then
        ''' fills the row. The new row is selected and scrolled into view, and the record count is
        ''' refreshed.
        ''' </summary>
        Public Sub AddPhoneData(ByVal newPhoneData As strucPhonebookData)
            ' Add imported data to datagrid and tag
            Dim index As Integer
            Try
                index = DataGrid.Rows.Add()
                Try
                    newPhoneData.PhoneBookGUID = GUID
                Catch
                    newPhoneData.PhoneBookGUID = GUID
                End Try
                newPhoneData.PhoneBookGUID = GUID
                Books.FillRowItem(newPhoneData, DataGrid.Rows(index))
                DataGrid.Rows(index).Selected = True
                DataGrid.FirstDisplayedScrollingRowIndex = index
                Books.SetNumberOfRecords(Me)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Scans rows from last to first, reading each row's Tag as the entry. It returns True at
        ''' the first row whose Name and Number both equal the given entry's. Rows whose Tag is
        ''' missing or of another type are skipped by the inner Catch; no match gives False.
        ''' </summary>
        Public Function isNumberAndNameExisting(ByVal PhoneData As strucPhonebookData) As Boolean
            Dim PhoneDataRet As strucPhonebookData
            Dim row As Integer

            Try
                For row = DataGrid.Rows.Count - 1 To 0 Step -1
                    Try
                        PhoneDataRet = DataGrid.Rows(row).Tag
                        If PhoneDataRet.Name = PhoneData.Name AndAlso PhoneDataRet.Number = PhoneData.Number Then
                            Return True
                        End If
                    Catch
                    End Try

                Next

            Catch ex As Exception
                log_add("FILE", "Error 1 in Books.isNumberAndNameExisting: " & ex.Message)
            End Try

            Return False

        End Function

#Region "Toolstripbottom"
        ''' <summary>
        ''' Dials whatever text is selected in the web browser. The browser gets focus, a copy
        ''' keystroke puts the selection on the clipboard, and the clipboard text is then cleaned,
        ''' prepared and sent as a DIAL command over CTI. Every stage has its own Try, so a failing
        ''' step stops no earlier one, and any error in the dial stage is dropped silently.
        ''' </summary>
        Private Sub Bottom_Dial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bottom_Dial.Click
            Try
                WebBrowser1.Focus()
            Catch
            End Try

            Try
                ' An empty configured key string falls back to "^c", which is Ctrl+C in SendKeys
                ' syntax. SendWait blocks until the keys are processed, so the clipboard is filled
                ' before it is read.
                If Not SettingsBS.hotkeyclipboardcharvar.Length >= 1 Then
                    SendKeys.SendWait("^c")
                Else
                    SendKeys.SendWait(SettingsBS.hotkeyclipboardcharvar)
                End If
            Catch
            End Try

            Try
                Dim number As String
                Dim strInput As String = Clipboard.GetText()
                Dim CommData As New AllCommunications.clsCommunication
                CommData.CommTyp = AllCommunications.enumCommTyp.Phone_CTI


                ' The number is cleaned, adjusted using the country code taken from the current
                ' page's URL, cleaned again, and finally passed through prepare_number. Swapping
                ' these steps would change which characters reach the country-code logic.
                number = Books.HTMLgetPhoneClean(strInput)

                number = prepare_number_WebBook(number, getCountryCodeFromDomain(WebBrowser1.Url.ToString))
                number = Books.HTMLgetPhoneClean(number)
                number = prepare_number(number, Nothing)

                Phone_Command("DIAL", CommData, number, "", Nothing)

            Catch
            End Try
        End Sub

#End Region

    End Class
#End Region


#Region "Phonebook Richtextbox"

    ''' <summary>
    ''' Ends the double-click window opened when the timer was started.
    ''' </summary>
    Private Sub DoubleClickDetectionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoubleClickDetectionTimer.Tick
        Try
            DoubleClickFlag = False
            DoubleClickDetectionTimer.Stop()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the RTF as plain text and splits it on ";". Each trimmed, non-empty name is looked up
    ''' with Books._Search and rewritten into a new RichTextBox followed by "; ". A single match
    ''' becomes the entry's unique name, or "Name (AttributeChar Number)", and is underlined. Zero
    ''' or -1 keeps the typed text in regular style. More matches open a selection dialog.
    ''' was_checked grows by one per single or multiple match. Any outer failure returns "".
    ''' </summary>
    Public Function RichTextAnalyse(ByVal RTFString As String, Optional ByRef was_checked As Integer = Nothing) As String

        Dim RichTextBoxNotesDecoded As New RichTextBox
        Dim RichTextBoxNotesFormatted As New RichTextBox
        Dim RichtTextRTF As String = ""
        Dim displayValue As String = ""


        Try
            Try
                ' Throws away any earlier selection window so each analysis starts with a fresh
                ' NameSelectionForm.
                Books.SelectWindow.Dispose()
            Catch
            End Try
            Books.SelectWindow = New NameSelectionForm()

            RichTextBoxNotesDecoded.Rtf = RTFString
            RichTextBoxNotesFormatted.Clear()

            RichTextBoxNotesFormatted.ForeColor = Color.Black
            RichTextBoxNotesFormatted.Font = MyFonts.FontBig

            Try
            Catch ex As Exception
            End Try

            Dim DisplayNames() As String
            ' "Anna; Bob;;" splits into "Anna", " Bob", "" and ""; trimming turns " Bob" into
            ' "Bob" and the two empty pieces are skipped.
            DisplayNames = RichTextBoxNotesDecoded.Text.Split(";")
            Dim i As Integer

            For i = 0 To UBound(DisplayNames)
                Dim displayname As String = DisplayNames(i).Trim

                If displayname.Length > 0 Then
                    Dim PhoneData As New strucPhonebook
                    Dim result = Books._Search(displayname, True, False, enumAnalysis.NameNumber, PhoneData, "", False)
                    Select Case result
                        Case 1
                            ' With exactly one match, the first item of the 1-based Data
                            ' collection is that entry.
                            Dim dos = CType(PhoneData.Data.Item(1), strucPhonebookData)
                            displayname = dos.Name

                            If Not dos.UniqueName Is Nothing AndAlso dos.UniqueName.Length > 0 Then
                                displayname = dos.UniqueName
                            Else
                                displayname = dos.Name & " (" & dos.AttributeChar & " " & dos.Number & ")"
                            End If

                            was_checked += 1
                            With RichTextBoxNotesFormatted
                                ' Each piece is appended, then its range is selected and styled.
                                ' Writing "; " as a separate regular-style piece ends the
                                ' underline at the name.
                                Dim sel As Integer = .TextLength
                                Dim name As String = displayname
                                .AppendText(name)
                                .Select(sel, name.Length)
                                .SelectionColor = Color.Black
                                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Underline)
                                sel = .TextLength
                                name = "; "
                                .AppendText(name)
                                .Select(sel, name.Length)
                                .SelectionColor = Color.Black
                                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                            End With

                        Case -1, 0
                            With RichTextBoxNotesFormatted
                                If displayname.Length > 0 Then
                                    Dim name As String = displayname & "; "
                                    Dim sel As Integer = .TextLength
                                    .AppendText(name)
                                    .Select(sel, name.Length)
                                    .SelectionColor = Color.Black
                                    .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                                End If
                            End With

                        Case Else ' multiple found
                            ' Phonebook_resolve_timer is paused while the modal dialog is open and
                            ' enabled again afterwards, whether or not the dialog failed.
                            MainWindow.Phonebook_resolve_timer.Enabled = False
                            Dim not_done_yet = False
                            Try
                                Try
                                    SelectWindow.Dispose()
                                Catch
                                End Try
                                SelectWindow = New NameSelectionForm()
                                SelectWindow.objThisStartsMe = MainWindow.PhoneRichtTextTo
                                SelectWindow.FillListWithBook(PhoneData)
                                SelectWindow.TopMost = True
                                SelectWindow.ShowInTaskbar = False
                                SelectWindow.Opacity = 0
                                SelectWindow.Visible = False
                                log_add("INTERN", "Before SelectWindow.ShowDialog()")

                                ' ShowDialog blocks until the form closes; the chosen entry is
                                ' then read from Books.PhoneDataResult.
                                SelectWindow.ShowDialog()
                                log_add("INTERN", "After SelectWindow.ShowDialog()")


                                If Not Books.PhoneDataResult.UniqueName Is Nothing AndAlso Books.PhoneDataResult.UniqueName.Length > 0 Then
                                    displayname = Books.PhoneDataResult.UniqueName
                                Else
                                    displayname = Books.PhoneDataResult.Name
                                End If
                            Catch
                                ' displayname is assigned only after the dialog returns, so on an
                                ' exception it keeps the typed text, which is then written without
                                ' underline.
                                not_done_yet = True
                            End Try
                            MainWindow.Phonebook_resolve_timer.Enabled = True

                            ' Counted even when the dialog failed, so was_checked includes names
                            ' left unresolved here.
                            was_checked += 1
                            With RichTextBoxNotesFormatted
                                Dim sel As Integer = .TextLength
                                Dim name As String = displayname
                                .AppendText(name)
                                .Select(sel, name.Length)
                                .SelectionColor = Color.Black
                                If not_done_yet Then
                                    .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                                Else
                                    .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Underline)
                                End If
                                sel = .TextLength
                                name = "; "
                                .AppendText(name)
                                .Select(sel, name.Length)
                                .SelectionColor = Color.Black
                                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                            End With
                    End Select


                End If

            Next
            ' Resets the selection style so text inserted after the last entry is regular, not
            ' underlined.
            With RichTextBoxNotesFormatted
                .SelectionColor = Color.Black
                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
            End With
            RichtTextRTF = RichTextBoxNotesFormatted.Rtf
        Catch
        End Try
        ' Both helper boxes are disposed on success and failure alike; RichtTextRTF was already
        ' copied out, or is still "".
        Try 'Dispose
            RichTextBoxNotesFormatted.Dispose()
            RichTextBoxNotesDecoded.Dispose()
        Catch
        End Try

        Return RichtTextRTF

    End Function

#End Region

End Class
