' Turns the in-memory phonebook collection into three outputs: INI-style settings text, CSV files
' on disk, and one PHONEBOOKDATA message sent over the TCP connection. It also fills the URL
' templates of active Web phonebooks with caller data and opens them in their browser controls.
' Every method walks Books.colPhonebooks in collection order and reads each book's DataSource to
' decide which fields or files apply. Contact records come from the Tag of each DataGrid row, so
' the grids must already be loaded. WriteBook always finishes by calling SendPhonebooks, so saving
' a book to disk also pushes every sendable book to the server.
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Web
Imports System.IO
Imports System.Text
Imports System.Threading

Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.Contacts

Imports Microsoft.VisualBasic.CompilerServices


Partial Public Class AllPhoneBooks
#Region "Declarations"


#End Region

    ''' <summary>
    ''' Builds the settings text: each book contributes a "Phonebook=Name" header line followed by
    ''' its own "_Key=value" lines, and all lines are joined with CRLF. An empty collection gives an
    ''' empty string. The numeric ID is not part of the output, so a reader can only match books by
    ''' position or name.
    ''' </summary>
    Public Function Create_INIString() As String
        Dim objPhonebook As strucPhonebook = Nothing
        Dim objPhonebookData As New strucPhonebookData
        Dim arrStrings As ArrayList

        arrStrings = New ArrayList

        ' Result phonebooks are skipped entirely and never reach the settings text.
        For Each objPhonebook In Books.colPhonebooks
            If objPhonebook.DataSource <> enumDataSource.ResultPhonebook Then
                ' 0. ID though is not written to INI
                arrStrings.Add("Phonebook=" & objPhonebook.Name)
                arrStrings.Add("_Active=" & yesno(objPhonebook.Active))
                ' Concatenating the enum with & writes its numeric value, not its member name, so
                ' a reader must convert the number back to enumDataSource.
                arrStrings.Add("_SourceType=" & objPhonebook.DataSource)
                arrStrings.Add("_Speech=" & yesno(objPhonebook.Speech))
                arrStrings.Add("_SynchAtStartup=" & yesno(objPhonebook.SynchAtStartup))
                ' Both column strings are reassigned from the current grid layout before they are
                ' written, so the saved values match what the user last arranged rather than what
                ' was loaded.
                objPhonebook.ColumnsWidth = objPhonebook.GetColumnWidthString
                objPhonebook.ColumnsOrder = objPhonebook.GetColumnOrderString
                arrStrings.Add("_ColumnsOrder=" & objPhonebook.ColumnsOrder)
                arrStrings.Add("_ColumnsWidth=" & objPhonebook.ColumnsWidth)

                ' Only the keys of the book's own source are added after the common keys. A source
                ' with no Case here, such as ElbetroCentral, gets just the common keys.
                Select Case objPhonebook.DataSource
                    Case enumDataSource.File
                        arrStrings.Add("_FileName=" & objPhonebook.FileName)
                    Case enumDataSource.BusinessPhone
                        arrStrings.Add("_CutTrunkAccessCode=" & yesno(objPhonebook.CutTrunkAccessCode))
                    Case enumDataSource.Web
                        arrStrings.Add("_URL=" & objPhonebook.URL)
                        arrStrings.Add("_URLSearch=" & objPhonebook.URLSearch)
                        arrStrings.Add("_URLSearchName=" & objPhonebook.URLSearchName)
                        arrStrings.Add("_AutoLink=" & yesno(objPhonebook.AutoLink))
                        arrStrings.Add("_AutoLinkParam=" & objPhonebook.AutoLinkParam)
                        arrStrings.Add("_ACDLoggedOn=" & yesno(objPhonebook.ACDLoggedOn))
                        arrStrings.Add("_OpenBrowser=" & yesno(objPhonebook.OpenBrowser))

                    ' OutlookContact and Outlook write the same three keys. The two sources differ
                    ' only in the DataSource value written above.
                    Case enumDataSource.OutlookContact
                        arrStrings.Add("_OutlookFolderID=" & objPhonebook.OutlookFolderID)
                        arrStrings.Add("_OutlookFolderName=" & objPhonebook.OutlookFolderName)
                        arrStrings.Add("_Popup=" & yesno(objPhonebook.PopUp))
                    Case enumDataSource.Outlook
                        arrStrings.Add("_OutlookFolderID=" & objPhonebook.OutlookFolderID)
                        arrStrings.Add("_OutlookFolderName=" & objPhonebook.OutlookFolderName)
                        arrStrings.Add("_Popup=" & yesno(objPhonebook.PopUp))

                    Case enumDataSource.LotusNotes
                        arrStrings.Add("_LotusNotesFolderName=" & objPhonebook.LotusNotesFolderName)
                    Case enumDataSource.TelekomCentral
                        arrStrings.Add("_DavidFolderName=" & objPhonebook.DavidFolderName)
                    ' SQLServer is the only database source that also writes _CutTrunkAccessCode,
                    ' in addition to BusinessPhone.
                    Case enumDataSource.SQLServer
                        arrStrings.Add("_SQLServerName=" & objPhonebook.SQLServerName)
                        arrStrings.Add("_SQLDatabase=" & objPhonebook.SQLDatabase)
                        arrStrings.Add("_SQLTable=" & objPhonebook.SQLTable)
                        arrStrings.Add("_SQLUser=" & objPhonebook.SQLUser)
                        arrStrings.Add("_SQLPW=" & objPhonebook.SQLPW)
                        arrStrings.Add("_FieldName1=" & objPhonebook.FieldName1)
                        arrStrings.Add("_FieldName2=" & objPhonebook.FieldName2)
                        arrStrings.Add("_FieldName3=" & objPhonebook.FieldName3)
                        arrStrings.Add("_FieldAddress1=" & objPhonebook.FieldAddress1)
                        arrStrings.Add("_FieldAddress2=" & objPhonebook.FieldAddress2)
                        arrStrings.Add("_FieldAddress3=" & objPhonebook.FieldAddress3)
                        arrStrings.Add("_FieldAddress4=" & objPhonebook.FieldAddress4)
                        arrStrings.Add("_FieldPhone=" & objPhonebook.FieldPhone)
                        arrStrings.Add("_FieldEmail=" & objPhonebook.FieldEmail)
                        arrStrings.Add("_FieldTSAPIServer=" & objPhonebook.FieldTSAPIServer)
                        arrStrings.Add("_FieldID=" & objPhonebook.FieldID)
                        arrStrings.Add("_CutTrunkAccessCode=" & yesno(objPhonebook.CutTrunkAccessCode))
                    Case enumDataSource.LDAP
                        arrStrings.Add("_LDAPServerName=" & objPhonebook.LDAPServerName)
                        arrStrings.Add("_LDAPDN=" & objPhonebook.LDAPDN)
                        arrStrings.Add("_LDAPPort=" & objPhonebook.LDAPPort)
                        arrStrings.Add("_LDAPFilter=" & objPhonebook.LDAPFilter)
                        arrStrings.Add("_LDAPUser=" & objPhonebook.LDAPUser)
                        arrStrings.Add("_LDAPPW=" & objPhonebook.LDAPPW)
                        arrStrings.Add("_LDAPSizeLimit=" & objPhonebook.LDAPSizeLimit)
                        arrStrings.Add("_LDAPPageSize=" & objPhonebook.LDAPPageSize)
                        arrStrings.Add("_FieldName1=" & objPhonebook.FieldName1)
                        arrStrings.Add("_FieldName2=" & objPhonebook.FieldName2)
                        arrStrings.Add("_FieldName3=" & objPhonebook.FieldName3)
                        arrStrings.Add("_FieldAddress1=" & objPhonebook.FieldAddress1)
                        arrStrings.Add("_FieldAddress2=" & objPhonebook.FieldAddress2)
                        arrStrings.Add("_FieldAddress3=" & objPhonebook.FieldAddress3)
                        arrStrings.Add("_FieldAddress4=" & objPhonebook.FieldAddress4)
                        arrStrings.Add("_FieldPhone=" & objPhonebook.FieldPhone)
                        arrStrings.Add("_FieldEmail=" & objPhonebook.FieldEmail)
                        arrStrings.Add("_FieldTSAPIServer=" & objPhonebook.FieldTSAPIServer)
                        arrStrings.Add("_FieldID=" & objPhonebook.FieldID)
                    Case enumDataSource.Excel
                        arrStrings.Add("_ExcelFileName=" & objPhonebook.ExcelFileName)
                        arrStrings.Add("_ExcelSheetName=" & objPhonebook.ExcelSheetName)
                        arrStrings.Add("_FieldName1=" & objPhonebook.FieldName1)
                        arrStrings.Add("_FieldName2=" & objPhonebook.FieldName2)
                        arrStrings.Add("_FieldName3=" & objPhonebook.FieldName3)
                        arrStrings.Add("_FieldAddress1=" & objPhonebook.FieldAddress1)
                        arrStrings.Add("_FieldAddress2=" & objPhonebook.FieldAddress2)
                        arrStrings.Add("_FieldAddress3=" & objPhonebook.FieldAddress3)
                        arrStrings.Add("_FieldAddress4=" & objPhonebook.FieldAddress4)
                        arrStrings.Add("_FieldPhone=" & objPhonebook.FieldPhone)
                        arrStrings.Add("_FieldEmail=" & objPhonebook.FieldEmail)
                        arrStrings.Add("_FieldTSAPIServer=" & objPhonebook.FieldTSAPIServer)
                        arrStrings.Add("_FieldID=" & objPhonebook.FieldID)
                    Case enumDataSource.Access
                        arrStrings.Add("_AccessFileName=" & objPhonebook.AccessFileName)
                        arrStrings.Add("_AccessTable=" & objPhonebook.AccessTableName)
                        arrStrings.Add("_FieldName1=" & objPhonebook.FieldName1)
                        arrStrings.Add("_FieldName2=" & objPhonebook.FieldName2)
                        arrStrings.Add("_FieldName3=" & objPhonebook.FieldName3)
                        arrStrings.Add("_FieldAddress1=" & objPhonebook.FieldAddress1)
                        arrStrings.Add("_FieldAddress2=" & objPhonebook.FieldAddress2)
                        arrStrings.Add("_FieldAddress3=" & objPhonebook.FieldAddress3)
                        arrStrings.Add("_FieldAddress4=" & objPhonebook.FieldAddress4)
                        arrStrings.Add("_FieldPhone=" & objPhonebook.FieldPhone)
                        arrStrings.Add("_FieldEmail=" & objPhonebook.FieldEmail)
                        arrStrings.Add("_FieldTSAPIServer=" & objPhonebook.FieldTSAPIServer)
                        arrStrings.Add("_FieldID=" & objPhonebook.FieldID)
                    Case enumDataSource.ODBC
                        arrStrings.Add("_ODBCName=" & objPhonebook.ODBCName)
                        arrStrings.Add("_ODBCTable=" & objPhonebook.ODBCTableName)
                        arrStrings.Add("_ODBCUser=" & objPhonebook.ODBCUser)
                        arrStrings.Add("_ODBCPW=" & objPhonebook.ODBCPW)
                        arrStrings.Add("_FieldName1=" & objPhonebook.FieldName1)
                        arrStrings.Add("_FieldName2=" & objPhonebook.FieldName2)
                        arrStrings.Add("_FieldName3=" & objPhonebook.FieldName3)
                        arrStrings.Add("_FieldAddress1=" & objPhonebook.FieldAddress1)
                        arrStrings.Add("_FieldAddress2=" & objPhonebook.FieldAddress2)
                        arrStrings.Add("_FieldAddress3=" & objPhonebook.FieldAddress3)
                        arrStrings.Add("_FieldAddress4=" & objPhonebook.FieldAddress4)
                        arrStrings.Add("_FieldPhone=" & objPhonebook.FieldPhone)
                        arrStrings.Add("_FieldEmail=" & objPhonebook.FieldEmail)
                        arrStrings.Add("_FieldTSAPIServer=" & objPhonebook.FieldTSAPIServer)
                        arrStrings.Add("_FieldID=" & objPhonebook.FieldID)
                    ' Google credentials are written as plain key=value lines, like the SQL, LDAP
                    ' and ODBC credentials above.
                    Case enumDataSource.GContacts
                        arrStrings.Add("_GoogleUser=" & objPhonebook.GoogleUser)
                        arrStrings.Add("_GooglePW=" & objPhonebook.GooglePW)
                End Select
            End If
        Next objPhonebook


        ' ToArray yields an Object array. Join converts each element to text and places CRLF only
        ' between lines, so there is no trailing line break.
        Return Join(arrStrings.ToArray, vbCrLf)

    End Function

    ''' <summary>
    ''' Fills each active Web phonebook's URL template with caller data and navigates that book's
    ''' browser to the result. PhoneData supplies the name and number, and Comm supplies the CTI
    ''' area-code and customer fields. When Comm is Nothing, those placeholders stay in the URL
    ''' unchanged. SwitchToTab brings forward only the first book that is navigated in its tab.
    ''' </summary>
    Public Sub WebSearchStart(ByVal PhoneData As strucPhonebookData, Optional ByVal analysis As enumAnalysis = enumAnalysis.NameNumber, Optional ByVal Comm As AllCommunications.clsCommunication = Nothing, Optional ByVal SwitchToTab As Boolean = False)
        Dim objPhonebook As strucPhonebook
        Dim lngResult As Integer
        Dim strUrl As String = ""
        Dim btTag As strucButtonTag

        For Each objPhonebook In Books.colPhonebooks
            Try
                ' VB's And does not short-circuit, so Active is read even for non-Web books. Any
                ' exception is caught by the per-book Try, and the loop moves on to the next book.
                If objPhonebook.DataSource = enumDataSource.Web And objPhonebook.Active Then
                    ' A book is used when there is no call, when it does not require an ACD login,
                    ' when the PBX setting is not "BP", or when the device is not logged off.
                    ' Because Or does not short-circuit, gDevice.ACDData is read even when Comm is
                    ' Nothing.
                    If (Comm Is Nothing) Or (objPhonebook.ACDLoggedOn = False) Or (SettingsBS.strPBX <> "BP") Or (objPhonebook.ACDLoggedOn And gDevice.ACDData.State <> AllCommunications.enumACDState.LoggedOff) Then
                        If PhoneData IsNot Nothing Then
                            ' Name search uses URLSearchName and removes CALLER. Replace is
                            ' case-sensitive, so only the upper-case placeholders are substituted.
                            If analysis = enumAnalysis.Name Then
                                strUrl = objPhonebook.URLSearchName
                                strUrl = strUrl.Replace("NAME", PhoneData.Name)
                                strUrl = strUrl.Replace("CALLER", "")
                                If Comm IsNot Nothing Then
                                    strUrl = strUrl.Replace("CUSTOMERID", Comm.CallData.CTI_CustomerID)
                                End If
                                ' With no name template, analysis switches to NameNumber, and the
                                ' branch below rebuilds strUrl from URLSearch. The empty result of
                                ' the name template is discarded.
                                If objPhonebook.URLSearchName.Length = 0 Then analysis = enumAnalysis.NameNumber
                            End If
                            ' Number searches put the number into CALLER and remove NAME.
                            ' Replacing AREANAME first matters here: if NAME went first,
                            ' "AREANAME" would become "AREA" followed by whatever replaced NAME.
                            If analysis = enumAnalysis.Number Or analysis = enumAnalysis.NumberWithAnalysis Then
                                strUrl = objPhonebook.URLSearch
                                strUrl = strUrl.Replace("CALLER", PhoneData.Number)
                                If Comm IsNot Nothing Then
                                    strUrl = strUrl.Replace("AREACODE", Comm.CallData.CTI_CallerAreaCode)
                                    strUrl = strUrl.Replace("AREASTRAIGHT", Comm.CallData.CTI_CallerAreaCodeStraight)
                                    strUrl = strUrl.Replace("AREANAME", Comm.CallData.CTI_CallerAreaCodeName)
                                    strUrl = strUrl.Replace("LOCALNUMBER", Comm.CallData.CTI_CallerLocalNumber)
                                    strUrl = strUrl.Replace("CUSTOMERID", Comm.CallData.CTI_CustomerID)
                                End If
                                ' After AREANAME, which holds NAME.
                                strUrl = strUrl.Replace("NAME", "")
                            End If
                            ' Example: URLSearch "q=CALLER&n=NAME", number 0301234 and name Smith
                            ' give "q=0301234&n=Smith". For NameNumber, Name and the fallback
                            ' case, this result overwrites anything built earlier.
                            If analysis = enumAnalysis.NameNumber Then
                                strUrl = objPhonebook.URLSearch
                                strUrl = strUrl.Replace("CALLER", PhoneData.Number)
                                If Comm IsNot Nothing Then
                                    strUrl = strUrl.Replace("AREACODE", Comm.CallData.CTI_CallerAreaCode)
                                    strUrl = strUrl.Replace("AREASTRAIGHT", Comm.CallData.CTI_CallerAreaCodeStraight)
                                    strUrl = strUrl.Replace("AREANAME", Comm.CallData.CTI_CallerAreaCodeName)
                                    strUrl = strUrl.Replace("LOCALNUMBER", Comm.CallData.CTI_CallerLocalNumber)
                                    strUrl = strUrl.Replace("CUSTOMERID", Comm.CallData.CTI_CustomerID)
                                End If
                                ' After AREANAME, which holds NAME.
                                strUrl = strUrl.Replace("NAME", PhoneData.Name)
                            End If

                            ' An empty URL leaves the For loop completely, so later Web books are
                            ' not searched either.
                            If strUrl.Length = 0 Then Exit For

                            ' Open in separate Tab:
                            Try
                                ' With OpenBrowser set and a call present, Navigate with True
                                ' opens the URL in a new window. The tab is not marked, and the
                                ' book does not count toward lngResult.
                                If objPhonebook.OpenBrowser And Comm IsNot Nothing Then
                                    ' V6.2j there is already a browser branch. We try to change the same window.
                                    ' If the phonebook had both Connecting of the caller to the screen and the browser open up both.
                                    objPhonebook.WebBrowser1.Navigate(strUrl, True)
                                Else
                                    ' Otherwise the embedded browser is navigated. The tab's tag
                                    ' is then flagged and the tab repainted, so the book shows as
                                    ' having a result.
                                    objPhonebook.WebBrowser1.Navigate(strUrl)
                                    btTag = CType(objPhonebook.Tab.Tag, strucButtonTag)
                                    btTag.Checked2 = True
                                    objPhonebook.Tab.Invalidate()
                                    ' lngResult counts the books navigated in tabs during this
                                    ' call. It starts at 0 because Integer locals default to zero.
                                    lngResult += 1
                                    If Not MainWindow.ToolStrip3Phonebooks.Checked Then
                                        MainWindow.ToolStrip3Phonebooks.ForeColor = GUIColorChecked
                                    End If
                                    ' Only the first book navigated in a tab is brought to the
                                    ' front, so several matching books do not keep switching
                                    ' pages.
                                    If lngResult = 1 And SwitchToTab Then
                                        MainWindow.PhonebookTabPages.CurrentPage = objPhonebook.TabPage
                                    End If
                                    objPhonebook.TabParam.Checked = True
                                    MainWindow.PhonebookTabPages.Refresh()
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                    End If
                End If
            Catch
            End Try

        Next objPhonebook

    End Sub

    ''' <summary>
    ''' Returns the first active Web book in collection order, or Nothing when there is none. A book
    ''' that throws while being checked is skipped.
    ''' </summary>
    Public Function GetFirstWebBook() As strucPhonebook
        Dim objPhonebook As strucPhonebook

        For Each objPhonebook In Books.colPhonebooks
            Try
                If objPhonebook.DataSource = enumDataSource.Web And objPhonebook.Active Then Return objPhonebook
            Catch
            End Try
        Next objPhonebook

        Return Nothing

    End Function

    ''' <summary>
    ''' Sends every record of the file, database, directory and contact-folder books to the server
    ''' as one message. The records are built from the DataGrid row tags, with fields separated by
    ''' "||" and records by "$$". The number of records sent is capped by
    ''' SettingsBS.BookSynchRecordsMax.
    ''' </summary>
    Public Sub SendPhonebooks()
        ' Send all Phonebooks to Outlook Client / Business Client
        Dim arrPhonebooks() As String
        Dim objPhonebook As strucPhonebook
        Dim imaxcounter As Integer
        Dim i As Integer
        Dim sngStart As Double
        Dim objData As strucPhonebookData
        Dim objRow As DataGridViewRow

        Dim strBuffer As String = ""
        Dim strName As String = ""
        Dim strNumber As String = ""
        Dim ex As Exception

        Try
            ' Nothing is sent when private-book synchronisation is off or when no socket client
            ' exists.
            If SettingsBS.BookPrivateSynchvar = False Then Exit Sub
            If oTCPConnection.SocketClient Is Nothing Then Exit Sub
        Catch
        End Try

        ' compute maximum
        imaxcounter = 0

        Try
            ' The first pass only counts rows. The array below is sized from this total, so both
            ' Select lists must name the same sources.
            For Each objPhonebook In Books.colPhonebooks
                ' Only these sources are counted and sent. Sources not listed, such as Web,
                ' BusinessPhone and ElbetroCentral, are neither counted nor sent.
                Select Case objPhonebook.DataSource
                    Case enumDataSource.File _
                        , enumDataSource.Outlook _
                        , enumDataSource.OutlookContact _
                        , enumDataSource.LotusNotes _
                        , enumDataSource.TelekomCentral _
                        , enumDataSource.SQLServer _
                        , enumDataSource.Excel _
                        , enumDataSource.Access _
                        , enumDataSource.ODBC _
                        , enumDataSource.LDAP _
                        , enumDataSource.GContacts
                        ' Example: two sendable books with 3 and 2 grid rows give imaxcounter 5,
                        ' so the array gets slots 0 to 4.
                        imaxcounter = imaxcounter + objPhonebook.DataGrid.Rows.Count

                End Select
            Next objPhonebook
        Catch
        End Try

        Try
            sngStart = DateAndTime.Timer

            ' ReDim with an upper bound of imaxcounter-1 gives exactly imaxcounter slots. A total
            ' of 0 gives an empty array, and the message then carries "$$" alone.
            ReDim arrPhonebooks(imaxcounter - 1)
            ' The loop runs only once, because Exit Do follows the For. It exists so that reaching
            ' the record limit can leave both nested For Each loops with a single Exit Do.
            Do While True
                For Each objPhonebook In Books.colPhonebooks
                    Try
                        Select Case objPhonebook.DataSource
                            Case enumDataSource.File _
                                , enumDataSource.Outlook _
                                , enumDataSource.OutlookContact _
                                , enumDataSource.LotusNotes _
                                , enumDataSource.TelekomCentral _
                                , enumDataSource.SQLServer _
                                , enumDataSource.Excel _
                                , enumDataSource.Access _
                                , enumDataSource.ODBC _
                                , enumDataSource.LDAP _
                                , enumDataSource.GContacts
                                ' Put in our array. We need a separate function for ODBC, SQL Server, Telekom Central, and Outlook phonebooks
                                For Each objRow In objPhonebook.DataGrid.Rows
                                    Try
                                        ' Each grid row carries its contact in Tag. A row whose
                                        ' tag cannot be converted is skipped by the inner Catch.
                                        objData = CType(objRow.Tag, strucPhonebookData)
                                        strName = objData.Name
                                        strNumber = objData.Number

                                        ' V6.1b: send ID through 
                                        arrPhonebooks(i) = prepareToSend(strName) & "||" & prepareToSend(strNumber)
                                        ' Record layout: name, number, ID, email, attribute as an
                                        ' integer, picture path, server and address, joined by
                                        ' "||". Only the name and the address pass through
                                        ' prepareToSend. Commas in the address become spaces,
                                        ' matching the CSV form WriteBook produces.
                                        arrPhonebooks(i) = prepareToSend(objData.Name) & "||" & objData.Number & "||" & objData.ID & "||" & objData.Email & "||" & CInt(objData.Attribute) _
                                            & "||" & objData.PicturePathName & "||" & objData.Server & "||" & prepareToSend(objData.Address.Replace(",", " "))
                                    Catch
                                    End Try
                                    ' i advances even when building the record failed, so every
                                    ' row keeps its own slot and indexes stay aligned with the
                                    ' count from the first pass.
                                    i = i + 1
                                    ' When the counter reaches the configured maximum, a warning
                                    ' is logged and both loops end. The records gathered so far
                                    ' are still sent.
                                    If i >= SettingsBS.BookSynchRecordsMax Then
                                        log_add("FILE", "Warning: Sending phonebooks limited to " & SettingsBS.BookSynchRecordsMax & " .This is specified by Parameter SynchRecordsMax in CLIENTDATA_" & SettingsBS.devicevar & "_" & SettingsBS.servernamevar & ".TXT")
                                        Exit Do
                                    End If
                                Next objRow
                        End Select
                    Catch
                    End Try
                Next objPhonebook
                Exit Do
            Loop
            ' The buffer starts with "$$", and Join puts "$$" between records. Records "a" and "b"
            ' therefore give "$$a$$b".
            strBuffer = strBuffer & "$$" & Join(arrPhonebooks, "$$")

            ' Message layout: PHONEBOOKDATA, response key, device, server name, 0 and then the
            ' record buffer, separated by commas and ended with a carriage return.
            oTCPConnection.SocketClient.Send("PHONEBOOKDATA," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & ",0," & strBuffer & vbCr)


        Catch ex
            log_add("FILE", "Error while sending phonebooks to BS-Server: " & ex.Message)
        End Try
        Try
            ' Timer returns seconds since midnight, so the difference is the elapsed time of the
            ' send in seconds.
            If SettingsBS.TraceTimes Then
                log_add("TIME", "Sending phonebooks to BS-Server lasted: " & DateAndTime.Timer - sngStart & " sec")
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Writes one phonebook's grid rows to a Unicode CSV file and then resends all books to the
    ''' server. The book is taken from PhonebookToWrite, or else looked up by GUID. It returns False
    ''' when no book is found, the file cannot be opened, or an exception escapes. Failures on
    ''' single rows do not change the result.
    ''' </summary>
    Public Function WriteBook(ByVal strGUID As String, Optional ByVal PhonebookToWrite As strucPhonebook = Nothing) As Boolean
        Dim objPhonebook As strucPhonebook
        Dim objData As New AllPhoneBooks.strucPhonebookData
        Dim objStream As StreamWriter
        Dim objRow As DataGridViewRow
        Dim strFile As String = ""
        Dim ex As Exception
        objPhonebook = Nothing

        WriteBook = False

        Cursor.Current = Cursors.WaitCursor
        Try
            ' A passed book takes precedence, and strGUID is then ignored.
            If PhonebookToWrite IsNot Nothing Then
                objPhonebook = PhonebookToWrite
            Else
                objPhonebook = GetBookByGUID(strGUID)
            End If

            If objPhonebook Is Nothing Then
                Return False ' should not happen
            End If

            ' Web books, and any source not listed here, write no file. SendPhonebooks below still
            ' runs for them. BusinessPhone and ElbetroCentral are written to disk here but are not
            ' part of what SendPhonebooks sends.
            Select Case objPhonebook.DataSource
                Case enumDataSource.File _
                    , enumDataSource.Outlook _
                    , enumDataSource.OutlookContact _
                    , enumDataSource.LotusNotes _
                    , enumDataSource.TelekomCentral _
                    , enumDataSource.BusinessPhone _
                    , enumDataSource.SQLServer _
                    , enumDataSource.ElbetroCentral _
                    , enumDataSource.Excel _
                    , enumDataSource.Access _
                    , enumDataSource.ODBC _
                    , enumDataSource.LDAP _
                    , enumDataSource.GContacts
                    ' Every source except File builds its file name under appPathData from the
                    ' fields that identify it, so books with different folders, servers or tables
                    ' write to different files.
                    Select Case objPhonebook.DataSource 'As File, created by this App
                        Case enumDataSource.File ' File, created by this App
                            strFile = objPhonebook.FileName
                            ' A file name without a backslash or the system's path separator is taken
                            ' as relative to appPathData;
                            ' one with a backslash is used as given.
                            If InStr(strFile, "\") = 0 And InStr(strFile, IO.Path.DirectorySeparatorChar) = 0 Then
                                strFile = appPathData & strFile
                            End If
                        Case enumDataSource.Outlook
                            ' Outlook names its file after the folder ID, while OutlookContact
                            ' uses the folder name.
                            strFile = appPathData & objPhonebook.OutlookFolderID & ".csv"
                        Case enumDataSource.OutlookContact
                            strFile = appPathData & objPhonebook.OutlookFolderName & ".csv"
                        Case enumDataSource.LDAP
                            strFile = appPathData & objPhonebook.LDAPServerName & "_" & objPhonebook.LDAPDN & "_.csv"
                        Case enumDataSource.TelekomCentral
                            strFile = appPathData & objPhonebook.DavidFolderName & ".csv"
                        Case enumDataSource.LotusNotes
                            strFile = appPathData & "LotusNotes_" & FilenameOnly(objPhonebook.LotusNotesFolderName) & ".csv"
                        Case enumDataSource.ElbetroCentral
                            strFile = appPathData & "Central.csv"
                        Case enumDataSource.BusinessPhone
                            strFile = appPathData & "BusinessPhone.csv"
                        Case enumDataSource.SQLServer
                            ' Example: server "srv", database "db" and table "t" give appPathData
                            ' & "srv_db_t.csv".
                            strFile = appPathData & objPhonebook.SQLServerName & "_" & objPhonebook.SQLDatabase & "_" & objPhonebook.SQLTable & ".csv"
                        Case enumDataSource.Excel
                            strFile = appPathData & FilenameOnly(objPhonebook.ExcelFileName) & "_" & objPhonebook.ExcelSheetName & "_.csv"
                        Case enumDataSource.Access
                            strFile = appPathData & FilenameOnly(objPhonebook.AccessFileName) & "_" & objPhonebook.AccessTableName & "_.csv"
                        Case enumDataSource.ODBC
                            strFile = appPathData & FilenameOnly(objPhonebook.ODBCName) & "_" & objPhonebook.ODBCTableName & "_.csv"
                        Case enumDataSource.GContacts
                            strFile = appPathData & FilenameOnly(FilenameOnly(objPhonebook.GoogleUser) & ".csv")
                    End Select
                    Try
                        ' The file is opened for overwrite, not append, and written in UTF-16
                        ' (Encoding.Unicode), so each save replaces the previous content
                        ' completely.
                        objStream = New StreamWriter(strFile, False, Encoding.Unicode)
                    Catch ex
                        log_add("FILE", "Cannot write phonebook to " & strFile & " : " & ex.Message)
                        Cursor.Current = Cursors.Default
                        Return False
                    End Try

                    Try
                        ' AutoFlush is off, so lines collect in the writer's buffer until the
                        ' explicit Flush and Close below.
                        objStream.AutoFlush = False
                        ' Read all write back to CSV:
                        For Each objRow In objPhonebook.DataGrid.Rows
                            objData = CType(objRow.Tag, AllPhoneBooks.strucPhonebookData)
                            Try
                                ' Each line has the same eight fields as a sent record but
                                ' separated by commas. That is why commas in the address are
                                ' replaced with spaces first, so the address stays a single field.
                                objStream.WriteLine(prepareToSend(objData.Name) & "," & objData.Number & "," & objData.ID & "," & objData.Email & "," & CInt(objData.Attribute) & "," & objData.PicturePathName & "," & objData.Server & "," & prepareToSend(objData.Address.Replace(",", " ")))
                            Catch
                            End Try
                        Next
                        ' Flush runs only if the loop completes. Close below runs either way and
                        ' also flushes any buffered lines.
                        objStream.Flush()
                    Catch
                    End Try
                    Try
                        objStream.Close()
                    Catch
                    End Try

            End Select

            ' After a write, all sendable books are pushed to the server. SendPhonebooks exits on
            ' its own when synchronisation is off or no socket exists.
            Call SendPhonebooks()

        Catch
            Cursor.Current = Cursors.Default
            Return False
        End Try

        Cursor.Current = Cursors.Default
        ' True is returned once the file was opened and the send step did not throw, even if some
        ' rows could not be written.
        Return True
    End Function


End Class
