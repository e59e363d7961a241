''' <summary>
''' Opens and closes late-bound COM sessions held in module-level fields, walks the contact
''' documents of a Notes view, and lists SQL Server instances, ODBC data source names, and the
''' databases, tables, views, sheets and column names behind SQL Server, ODBC, Jet/ACE and workbook
''' sources. Each list function builds its connection string with the matching builder here, opens a
''' connection, reads schema or a single row, then closes it in separate Try blocks. Almost every
''' step sits in a Catch that swallows or only logs the error, so failures show up as an empty or
''' partial ArrayList or an empty string rather than an exception. The connect procedures have to
''' run before the read and logoff procedures, because those rely on the shared fields the connect
''' procedures set.
''' </summary>
Module modLotusNotes
    ''' <summary>
    ''' LotusNotesConnect sets gdomSession, LotusNotesReadContacts sets the database, view and
    ''' current document from it, and LotusNotesDisconnect clears all four.
    ''' </summary>
    Public gdomSession, gdomDb, gdomView, gdomDocument As Object
    ''' <summary>
    ''' DavidConnect assigns gDavidApp and gDavidAccount and DavidDisconnect logs off and clears
    ''' those two.
    ''' </summary>
    Public gDavidApp, gDavidAccount, gDavidUser, gDavidArchive As Object

    ' synchronize with lotus notes
    Public Sub LotusNotesReadContacts()
        Dim strOfficeNumber, strLotusDatabase, strAddress As String
        Dim strletter, st1 As String
        Dim strtype1, strtype2, strtype3 As String
        Dim strCompanie, strFunction As String
        Dim strDescription As String
        Dim i, j As Integer
        Dim strLastName As String
        Dim strFirstName As String
        Dim strCity As String
        Dim strState As String
        Dim strCountry As String
        Dim strEmail As String
        Dim strPostCode As String
        Dim intContactCount As Integer
        Dim intUpdateCount As Integer
        Dim intGroups As Integer
        Dim strGroups() As String
        Dim intGroup As Integer
        Dim strNotesViewName As String
        Dim blnLotusFormat As Boolean
        Dim strSearch As String
        Dim lngStartTime As Long
        Dim lngCurrentTime As Long
        Dim varitmdate As Object
        Dim varItem As Object
        Dim NewIndex, NewLoc As Long


        i = 0
        strLastName = ""
        strFirstName = ""

        ' The contacts are always read from the view with this fixed name, whatever database is
        ' configured.
        strNotesViewName = "People"

        ' An empty setting falls back to the default address book file name on the next line.
        strLotusDatabase = modApplication.SettingsBS.lotusnotesdatabasevar
        If strLotusDatabase = "" Then strLotusDatabase = "names.nsf"

        Try
            ' Needs gdomSession from LotusNotesConnect; if it is Nothing or any of these three
            ' calls throws, the empty Catch swallows the error and the loop below depends only on
            ' what gdomDocument holds.
            gdomDb = gdomSession.GetDatabase("", strLotusDatabase, True)
            gdomView = gdomDb.GetView(strNotesViewName)
            gdomDocument = gdomView.GetFirstDocument
        Catch
        End Try
        Try
            ' Walks the view in its own order until GetNextDocument returns Nothing after the last
            ' document.
            While (Not gdomDocument Is Nothing)
                Try
                    ' Reset for every document so a name from the previous document is never
                    ' carried into this one.
                    strLastName = ""
                    ' GetItemValue returns an array and only its first value is used. The full
                    ' name is built as first, middle, last joined by spaces: FirstName "X" and
                    ' LastName "Y" give "X Y", while only LastName "Y" gives " Y", which still has
                    ' length 2 and so counts as a name.
                    If gdomDocument.GetItemValue("FirstName")(0) <> "" Then
                        strLastName = gdomDocument.GetItemValue("FirstName")(0)
                    End If
                    If gdomDocument.GetItemValue("MiddleInitial")(0) <> "" Then
                        strLastName = strLastName & " " & gdomDocument.GetItemValue("MiddleInitial")(0)
                    End If
                    If gdomDocument.GetItemValue("LastName")(0) <> "" Then
                        strLastName = strLastName & " " & gdomDocument.GetItemValue("LastName")(0)
                    End If
                    ' Documents whose three name items are all empty skip the phone reads but
                    ' still advance to the next document below.
                    If strLastName.Length > 0 Then   ' begin add when the name is not empty

                        ' The office, general and cell numbers are read in that order into one
                        ' variable, so each read replaces the previous one and after the loop it
                        ' holds the cell phone value.
                        For j = 0 To 2
                            Select Case j
                                Case 0
                                    strOfficeNumber = gdomDocument.GetItemValue("OfficePhoneNumber")(0)
                                Case 1
                                    strOfficeNumber = gdomDocument.GetItemValue("PhoneNumber")(0)
                                Case 2
                                    strOfficeNumber = gdomDocument.GetItemValue("CellPhoneNumber")(0)
                            End Select
                        Next

                    End If  ' end add when the name is not empty

                    ' The advance appears both here and in the Catch so that a document whose
                    ' items throw does not stall the loop; if GetNextDocument itself throws there,
                    ' the outer Catch ends the whole walk.
                    gdomDocument = gdomView.GetNextDocument(gdomDocument)
                Catch
                    ' A document whose items can't be read is passed over.
                    gdomDocument = gdomView.GetNextDocument(gdomDocument)
                End Try
            End While
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Releases the references in the reverse order of LotusNotesReadContacts and
    ''' LotusNotesConnect; only the .NET references are dropped, no close or release method is
    ''' called on the COM objects.
    ''' </summary>
    Public Sub LotusNotesDisconnect()
        Try
            gdomDocument = Nothing
            gdomView = Nothing
            gdomDb = Nothing
            gdomSession = Nothing
        Catch
        End Try
    End Sub

    Public Sub DavidDisconnect()
        Try
            ' Logoff gets its own Try so that a failure, including gDavidAccount being Nothing,
            ' still lets the references below be cleared.
            gDavidAccount.logoff()
        Catch
        End Try
        Try
            gDavidApp = Nothing
            gDavidAccount = Nothing
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' If CreateObject throws, gdomSession keeps its previous value; if Initialize throws, it is
    ''' tried once more and a second failure leaves the session object created but not initialised.
    ''' </summary>
    Public Sub LotusNotesConnect()
        Try
            ' Connect to LN Address Book
            gdomSession = CreateObject("Lotus.NotesSession")
            Try
                gdomSession.Initialize("")
            Catch
                Try
                    gdomSession.Initialize("")
                Catch
                End Try
            End Try
        Catch
        End Try
    End Sub



    ''' <summary>
    ''' An existing gDavidApp is reused and only created when Nothing; Logon is attempted at most
    ''' twice and its result becomes gDavidAccount, which DavidDisconnect later logs off.
    ''' </summary>
    Public Sub DavidConnect()
        Try
            If (gDavidApp Is Nothing) Then gDavidApp = CreateObject("DVOBJAPILib.DvISEAPI")
            Try
                gDavidAccount = gDavidApp.Logon()
            Catch
                Try
                    gDavidAccount = gDavidApp.Logon()
                Catch
                End Try
            End Try
        Catch
        End Try


    End Sub

#Region "SQL ODBC"

    ''' <summary>
    ''' Builds one entry per enumerated SQL Server row, as "server" or "server\instance"; an
    ''' enumeration failure returns whatever was gathered so far, unsorted.
    ''' </summary>
    Public Function SQLGetServerList(Optional shouldSortList As Boolean = True) As ArrayList
        Dim ServerList As New List(Of String)
        Dim slist As New ArrayList
        Try

            Dim instance As Sql.SqlDataSourceEnumerator = Sql.SqlDataSourceEnumerator.Instance

            ' GetDataSources queries the network for visible servers, so the result depends on
            ' what answers at call time and can differ between calls.
            Dim table As DataTable = instance.GetDataSources()

            Dim servername, instancename As String
            For Each row As DataRow In table.Rows
                servername = row("ServerName").ToString
                instancename = row("InstanceName").ToString
                ' A null instance name gives String.Empty through DBNull.ToString, so such rows
                ' also get no suffix; ServerName "SRV1" with InstanceName "INST" becomes
                ' "SRV1\INST".
                If (Not instancename.Equals(String.Empty)) Then
                    servername = servername + String.Format("\{0}", instancename)
                End If
                slist.Add(servername)

            Next
            ' ArrayList.Sort uses the default comparer, so names are ordered by culture-sensitive
            ' string comparison.
            If shouldSortList Then slist.Sort()
        Catch
        End Try
        Return slist
    End Function


#Region " ODBC SQL "

    ' declaration, generate out of SQLEXT.h
    Private Const SQL_MAX_DSN_LENGTH As Long = 32
    Private Const SQL_MAX_DESC_LENGTH As Long = 128
    Private Const SQL_SUCCESS As Long = 0
    Private Const SQL_FETCH_NEXT As Long = 1
    Private Const SQL_NULL_HANDLE As Long = 0
    Private Const SQL_HANDLE_ENV As Long = 1
    Private Const SQL_ATTR_ODBC_VERSION As Long = &HC8&
    Private Const SQL_OV_ODBC3 As Long = &H3
    ''' <summary>
    ''' Passed as the StringLen argument of SQLSetEnvAttr to tell the driver manager that ValuePtr
    ''' carries an integer value rather than a pointer to a buffer.
    ''' </summary>
    Private Const SQL_IS_INTEGER As Long = -6
    ''' <summary>
    ''' With a Declare, ByVal String buffers are handed to the native function and its writes come
    ''' back into the .NET string, which is why the caller pre-fills them to the declared length.
    ''' </summary>
    Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As IntPtr, ByVal fDirection As Integer, ByVal szDSN As String, ByVal cbDSNMax As Integer, ByRef pcbDSN As Integer, ByVal szDescription As String, ByVal cbDescriptionMax As Integer, ByRef pcbDescription As Short) As Short
    Private Declare Function SQLSetEnvAttr Lib "ODBC32.DLL" (ByVal EnvironmentHandle As IntPtr, ByVal dwAttribute As Integer, ByVal ValuePtr As IntPtr, ByVal StringLen As Integer) As Short
    Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As IntPtr) As Short
#End Region

    ''' <summary>
    ''' Enumerates the ODBC data source names known to the driver manager by calling SQLDataSources
    ''' repeatedly until it stops returning SQL_SUCCESS; any failure returns the names gathered so
    ''' far.
    ''' </summary>
    Public Function ODBCGetList(Optional shouldSortList As Boolean = True) As ArrayList
        Dim env As IntPtr ' handle
        Dim strDSN As String
        Dim lngLength As Integer
        Dim strDescription As String
        Dim intDescription As Integer
        Dim lngRet As Long
        Dim rdatasources As New ArrayList
        Dim CheckRet As Object

        strDSN = ""

        Try
            ' first allocate an environment
            CheckRet = SQLAllocEnv(env)

            ' then if the handle is valid
            If env <> SQL_NULL_HANDLE Then

                ' set the environment to odbc version 3
                If SQLSetEnvAttr(env, SQL_ATTR_ODBC_VERSION, SQL_OV_ODBC3, SQL_IS_INTEGER) = SQL_SUCCESS Then

                    ' initialize the output buffers
                    strDSN = New String(" "c, SQL_MAX_DSN_LENGTH)
                    ' The description buffer is filled once and not reset, because only the DSN
                    ' text is kept.
                    strDescription = New String(" "c, SQL_MAX_DESC_LENGTH)

                    ' get the first entry
CONTLOOP:           lngRet = SQLDataSources(env, SQL_FETCH_NEXT, strDSN, SQL_MAX_DSN_LENGTH, lngLength, strDescription, SQL_MAX_DESC_LENGTH, intDescription)

                    ' if it worked then add the data to the list
                    If lngRet = SQL_SUCCESS Then
                        Try
                        Catch
                        End Try

                        ' keep only the returned characters of the result
                        strDSN = Left(strDSN, lngLength).Trim()

                        rdatasources.Add(strDSN)

                        ' reset the output buffer before the next call
                        strDSN = New String(" "c, SQL_MAX_DSN_LENGTH)

                        ' continue looping
                        GoTo CONTLOOP
                    End If

                End If

                ' Sorting is only reached when an environment handle was obtained; otherwise the
                ' empty list is returned as is.
                If shouldSortList Then rdatasources.Sort()

            End If
        Catch
        End Try
        Return rdatasources

    End Function
#End Region


    ''' <summary>
    ''' Builds an OLE DB connection string for a workbook and returns an empty string if anything
    ''' throws, such as a Nothing FileName.
    ''' </summary>
    Public Function ExcelGetConnectionString(ByVal FileName As String) As String
        Dim strConnexion As String = ""

        Try

            ' The extension check is case-insensitive through ToUpper: "Book.XLSX" and "b.xlsb"
            ' take the ACE 12 branch, while every other name, including .xls or .xlsm files, takes
            ' the Jet 4 branch.
            If FileName.ToUpper().EndsWith(".XLSX") Or FileName.ToUpper().EndsWith(".XLSB") Then
                ' The file name is passed through clsGeneral.CompleteFileName with appPathData
                ' before it goes into the string, unlike AccessGetConnectionString, which uses the
                ' path as given.
                strConnexion = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & clsGeneral.CompleteFileName(FileName, appPathData) & _
                ";Extended Properties=Excel 12.0;"
            Else
                strConnexion = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & clsGeneral.CompleteFileName(FileName, appPathData) & _
                ";Extended Properties=Excel 8.0;"
            End If

        Catch
        End Try

        Return strConnexion
    End Function

    Public Function ODBCGetConnectionString(ByVal strODBCName As String, ByVal strUser As String, ByVal strPW As String) As String
        Dim strConnexion As String = ""

        Try
            ' Values are concatenated without quoting; a Nothing argument becomes an empty string
            ' under the & operator.
            strConnexion = "DSN=" & strODBCName & ";UID=" & strUser & ";PWD=" & strPW
        Catch
        End Try

        Return strConnexion
    End Function

    Public Function AccessGetConnectionString(ByVal FileName As String) As String
        Dim strConnexion As String = ""

        Try
            strConnexion = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";"
        Catch
        End Try

        Return strConnexion
    End Function

    ''' <summary>
    ''' Returns the column names of an Access table by filling a DataSet from "select * from" the
    ''' table, or an empty list if opening or querying fails.
    ''' </summary>
    Public Function AccessGetFieldList(ByVal AccessFileName As String, ByVal AccessTable As String) As ArrayList

        Dim monAccessConnexion As OleDb.OleDbConnection = Nothing
        Dim monOleDbDataAdapter As OleDb.OleDbDataAdapter
        Dim maTable As DataSet
        Dim monAccessDataColumn As DataColumn
        Dim AccessConnectionString As String = ""
        Dim fieldList As New ArrayList


        Try

            AccessConnectionString = AccessGetConnectionString(AccessFileName)
            monAccessConnexion = New OleDb.OleDbConnection(AccessConnectionString)

            ' The table name is inserted as given, so any brackets a name needs must already be
            ' part of AccessTable.
            monOleDbDataAdapter = New OleDb.OleDbDataAdapter("select * from " & AccessTable, monAccessConnexion)
            monOleDbDataAdapter.TableMappings.Add(AccessTable, AccessTable)

            ' Create and fill a DataSet.
            maTable = New DataSet
            ' Asks for at most one record, starting after the first, because only the column
            ' schema of the filled table is read below; the adapter opens and closes the
            ' connection itself.
            monOleDbDataAdapter.Fill(maTable, 1, 1, AccessTable)

            For Each monAccessDataColumn In maTable.Tables(0).Columns
                fieldList.Add(monAccessDataColumn.ColumnName)
            Next
        Catch
        End Try

        'close connection
        Try
            ' If the connection was never constructed this Close throws on Nothing and the empty
            ' Catch absorbs it.
            monAccessConnexion.Close()
        Catch
        End Try

        Return fieldList

    End Function

    ''' <summary>
    ''' Returns the column names of an ODBC table from the schema of a "select * from" reader,
    ''' without fetching any rows; errors are logged under "ODBC".
    ''' </summary>
    Public Function ODBCGetFieldList(ByVal strODBCName As String, ByVal strODBCTable As String, ByVal strUser As String, ByVal strPW As String) As ArrayList
        Dim monOdbcConnection As Odbc.OdbcConnection = Nothing
        Dim monOdbcCommand As Odbc.OdbcCommand
        Dim strODBCConnection As String = ""

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim i As Integer
        Dim fieldList As New ArrayList

        Try

            strODBCConnection = ODBCGetConnectionString(strODBCName, strUser, strPW)

            monOdbcConnection = New Odbc.OdbcConnection(strODBCConnection)

            monOdbcCommand = New Odbc.OdbcCommand("select * from " & strODBCTable, monOdbcConnection)


            ' A failed open is only logged and execution continues, so the failure then surfaces
            ' when the reader is used.
            Try
                monOdbcConnection.Open()

            Catch exp As Exception

                log_add("ODBC", "ODBC error while connection opening: " & exp.Message)
            End Try

            ' A failed ExecuteReader leaves reader Nothing; the FieldCount access below then
            ' throws and is logged by the outer Catch with the table name.
            Try
                reader = monOdbcCommand.ExecuteReader

            Catch expex As Exception

            End Try

            For i = 0 To reader.FieldCount - 1
                fieldList.Add(reader.GetName(i))
            Next

        Catch ex As Exception
            log_add("ODBC", "ODBC cannot retrieve Field list for table " & strODBCTable & " : " & ex.Message)
        End Try

        ' The reader is closed before the connection; when reader is Nothing the empty Catch
        ' absorbs the error.
        Try
            reader.Close()
            reader.Dispose()
        Catch
        End Try

        Try
            monOdbcConnection.Close()
        Catch
        End Try
        Return fieldList

    End Function


    ''' <summary>
    ''' Returns the column names of one worksheet; the sheet name is wrapped as "[name$]", so
    ''' "Sheet1" becomes "select * from [Sheet1$]", which matches the names ExcelGetSheetList
    ''' returns with the dollar sign removed.
    ''' </summary>
    Public Function ExcelGetFieldList(ByVal ExcelFileName As String, ByVal ExcelSheet As String) As ArrayList
        Dim monExcelConnexion As OleDb.OleDbConnection = Nothing
        Dim monOleDbDataAdapter As OleDb.OleDbDataAdapter
        Dim maTable As DataSet
        Dim monExcelDataColumn As DataColumn
        Dim ExcelConnectionString As String = ""
        Dim ExcelFieldList As New ArrayList

        Try


            ExcelConnectionString = ExcelGetConnectionString(ExcelFileName)
            monExcelConnexion = New OleDb.OleDbConnection(ExcelConnectionString)

            monOleDbDataAdapter = New OleDb.OleDbDataAdapter("select * from [" & ExcelSheet & "$]", monExcelConnexion)
            monOleDbDataAdapter.TableMappings.Add(ExcelSheet, ExcelSheet)

            ' Create and fill a DataSet.
            maTable = New DataSet
            ' As in AccessGetFieldList, at most one record is requested and only the column names
            ' of the filled table are kept.
            monOleDbDataAdapter.Fill(maTable, 1, 1, ExcelSheet)

            For Each monExcelDataColumn In maTable.Tables(0).Columns
                ExcelFieldList.Add(monExcelDataColumn.ColumnName)
            Next
        Catch
        End Try

        'close connection
        Try
            monExcelConnexion.Close()
        Catch
        End Try
        Return ExcelFieldList
    End Function


    ''' <summary>
    ''' Lists the sheet and range names of a workbook in schema order, with duplicates removed after
    ''' cleanup, so that they can be fed to ExcelGetFieldList.
    ''' </summary>
    Public Function ExcelGetSheetList(ByVal ExcelFileName As String) As ArrayList
        Dim drSheets As DataRow
        Dim monExcelConnexion As OleDb.OleDbConnection = Nothing
        Dim ExcelSheetList As New ArrayList

        Dim ExcelConnectionString As String = ""
        Dim sheetExists As Boolean
        Dim scanSheet As String
        Dim vSheetName As String

        Try

            ExcelConnectionString = ExcelGetConnectionString(ExcelFileName)
            monExcelConnexion = New OleDb.OleDbConnection(ExcelConnectionString)

            monExcelConnexion.Open()

            Dim dbTables As DataTable
            ' Column 2 of each row in the "Tables" schema is the table name the provider reports
            ' for a sheet or named range.
            dbTables = monExcelConnexion.GetSchema("Tables")

            For Each drSheets In dbTables.Rows
                Try

                    ' A null name cannot be assigned to a String and throws, and the inner Catch
                    ' then skips only that row.
                    vSheetName = drSheets(2)
                    ' Single quotes and character code 24 are removed and a trailing dollar sign
                    ' is cut, so a reported name "'Data 1$'" becomes "Data 1".
                    vSheetName = vSheetName.Replace("'", "")
                    vSheetName = vSheetName.Replace(ChrW(24), "")
                    If vSheetName.EndsWith("$") Then
                        vSheetName = vSheetName.Substring(0, vSheetName.Length - 1)
                    End If

                    sheetExists = False
                    ' A linear scan keeps the first occurrence of each cleaned name, so two schema
                    ' rows that differ only by the removed characters give one entry.
                    For Each scanSheet In ExcelSheetList
                        If scanSheet = vSheetName Then
                            sheetExists = True
                            Exit For
                        End If

                    Next
                    If Not sheetExists Then
                        ExcelSheetList.Add(vSheetName)
                    End If
                Catch
                End Try

            Next
        Catch
        End Try

        Try
            monExcelConnexion.Close()
        Catch
        End Try

        Return ExcelSheetList
    End Function


    ''' <summary>
    ''' Lists the tables of an ODBC data source; only schema rows whose type column (index 3) reads
    ''' "TABLE" are kept, so views and system tables are left out.
    ''' </summary>
    Public Function ODBCGetTableList(ByVal strODBCName As String, ByVal strUser As String, ByVal strPW As String) As ArrayList
        Dim monOdbcConnection As Odbc.OdbcConnection = Nothing
        Dim strODBCConnection As String = ""

        Dim drdbTables As DataRow
        Dim odbcTableList As New ArrayList

        Dim sheetExists As Boolean
        Dim scanTable As String
        Dim vTableName As String

        Try


            strODBCConnection = ODBCGetConnectionString(strODBCName, strUser, strPW)

            monOdbcConnection = New Odbc.OdbcConnection(strODBCConnection)

            ' Unlike the field-list functions, a failed open is not handled separately, so it ends
            ' the listing and the empty list is returned.
            monOdbcConnection.Open()

            '  Get Schema of the tables
            Dim dbTables As DataTable
            dbTables = monOdbcConnection.GetSchema("Tables")

            For Each drdbTables In dbTables.Rows

                Try


                    ' A row whose type or name cannot be read or compared is skipped by the inner
                    ' Catch without affecting the other rows.
                    If drdbTables(3) = "TABLE" Then

                        vTableName = drdbTables(2)
                        ' The same cleanup as for workbook sheets is applied, so a name reported
                        ' with a trailing dollar sign loses it.
                        vTableName = vTableName.Replace("'", "")
                        vTableName = vTableName.Replace(ChrW(24), "")
                        If vTableName.EndsWith("$") Then
                            vTableName = vTableName.Substring(0, vTableName.Length - 1)
                        End If

                        sheetExists = False
                        For Each scanTable In odbcTableList
                            If scanTable = vTableName Then
                                sheetExists = True
                                Exit For
                            End If

                        Next
                        If Not sheetExists Then
                            odbcTableList.Add(vTableName)
                        End If
                    End If

                Catch
                End Try

            Next
        Catch
        End Try


        Try
            monOdbcConnection.Close()
        Catch
        End Try

        Return odbcTableList
    End Function


    ''' <summary>
    ''' Lists every table name the Jet provider reports, without any filtering by table type and
    ''' without removing a trailing dollar sign; duplicates are dropped as in ExcelGetSheetList.
    ''' </summary>
    Public Function AccessGetTableList(ByVal AccessFileName As String) As ArrayList
        Dim drTable As DataRow
        Dim monAccessConnexion As OleDb.OleDbConnection = Nothing
        Dim AccessTableList As New ArrayList

        Dim AccessConnectionString As String = ""
        Dim tableExists As Boolean
        Dim scanTable As String
        Dim vTableName As String


        Try


            AccessConnectionString = AccessGetConnectionString(AccessFileName)
            monAccessConnexion = New OleDb.OleDbConnection(AccessConnectionString)


            monAccessConnexion.Open()

            '  Get Schema of the tables
            Dim dbTables As DataTable
            dbTables = monAccessConnexion.GetSchema("Tables")

            For Each drTable In dbTables.Rows
                Try

                    vTableName = drTable(2)
                    vTableName = vTableName.Replace("'", "")
                    vTableName = vTableName.Replace(ChrW(24), "")


                    tableExists = False
                    For Each scanTable In AccessTableList
                        If scanTable = vTableName Then
                            tableExists = True
                            Exit For
                        End If

                    Next
                    If Not tableExists Then
                        AccessTableList.Add(vTableName)
                    End If
                Catch
                End Try


            Next
        Catch

        End Try


        Try
            monAccessConnexion.Close()
        Catch
        End Try


        Return AccessTableList
    End Function


#Region "SQL"
    ''' <summary>
    ''' Returns the column names of a SQL Server table using SQL authentication, from the schema of
    ''' a reader over "SELECT * FROM" the table; errors are logged under "SQL".
    ''' </summary>
    Function SQLGetFieldList(ByVal strServer As String, ByVal strDataBase As String, ByVal strTable As String, ByVal strUser As String, ByVal strPW As String) As ArrayList
        Dim reader As SqlClient.SqlDataReader
        Dim rescomm As SqlClient.SqlCommand = Nothing
        Dim i As Integer
        Dim strsqlQry As String = ""
        Dim SqlConn As SqlClient.SqlConnection
        reader = Nothing
        SqlConn = Nothing
        Dim fieldList As New ArrayList

        Try
            SqlConn = New SqlClient.SqlConnection()
            SqlConn = New SqlClient.SqlConnection("Data Source=" & strServer & ";User ID=" & strUser & ";Password=" & strPW & ";Persist Security Info=True;Initial Catalog=" & strDataBase) '  here we are looking at databases to read

            ' The table name is inserted as given, so any schema prefix or bracket quoting has to
            ' be part of strTable.
            strsqlQry = "SELECT * FROM " & strTable

            rescomm = New SqlClient.SqlCommand(strsqlQry, SqlConn)

            Try
                SqlConn.Open()  ' open the connection
            Catch exp As Exception
                log_add("SQL", "SQL error while SqlConn.Open: " + exp.Message)
            End Try


            rescomm = New SqlClient.SqlCommand(strsqlQry, SqlConn)
            ' If ExecuteReader throws, reader stays Nothing, and the FieldCount access then throws
            ' and is logged by the outer Catch.
            Try
                reader = rescomm.ExecuteReader()
            Catch expex As Exception
            End Try

            For i = 0 To reader.FieldCount - 1
                fieldList.Add(reader.GetName(i))
            Next

        Catch exc As Exception
            log_add("SQL", "SQL cannot retrieve Field list for table " & strTable & " : " & exc.Message)
        End Try


        ' The reader, the command and the connection are released in that order, each in its own
        ' Try, so a Nothing object does not stop the later clean-ups.
        Try
            reader.Close()
            reader.Dispose()
        Catch
        End Try


        Try
            rescomm.Dispose()
        Catch
        End Try

        Try
            SqlConn.Close()
            SqlConn.Dispose()
        Catch
        End Try
        Return fieldList
    End Function


    ''' <summary>
    ''' Lists base tables of the dbo schema in strDataBase, followed by the views visible in the
    ''' current database, by table name only and without sorting or duplicate removal.
    ''' </summary>
    Public Function SQLGetTableList(ByVal strServer As String, ByVal strDataBase As String, ByVal strUser As String, ByVal strPW As String) As ArrayList
        Dim sqlTableList As New ArrayList
        Dim reader As SqlClient.SqlDataReader = Nothing
        Dim SqlConn As SqlClient.SqlConnection = Nothing
        Dim dbTables As DataTable = New DataTable()
        Dim drdbTables As DataRow

        Dim sqlRestrictions As String() = New String(3) {}
        Dim sqlRestrictionsView As String() = New String(0) {}


        Try

            SqlConn = New SqlClient.SqlConnection("Data Source=" & strServer & ";User ID=" & strUser & ";Password=" & strPW & ";Persist Security Info=True;Initial Catalog=" & strDataBase) '  here we are looking at databases to read

            Try
                ' A failed open is swallowed without logging; GetSchema then throws on the closed
                ' connection and the outer Catch logs it.
                SqlConn.Open()  ' open the connection
            Catch exp As SqlClient.SqlException
            End Try


            ' The four restrictions match the catalog, schema, name and type of the Tables
            ' collection; the name is Nothing, so any table name matches.
            sqlRestrictions(0) = strDataBase
            sqlRestrictions(1) = "dbo"
            sqlRestrictions(2) = Nothing
            sqlRestrictions(3) = "BASE TABLE"

            dbTables = SqlConn.GetSchema(SqlClient.SqlClientMetaDataCollectionNames.Tables, sqlRestrictions)
            For Each drdbTables In dbTables.Rows

                Try
                    ' Column 2 of the Tables collection is TABLE_NAME; the schema name is not
                    ' included.
                    sqlTableList.Add(drdbTables(2).ToString())
                Catch
                End Try


            Next

            sqlRestrictionsView(0) = strDataBase

            ' No restrictions are passed, so views from every schema in the connected database are
            ' added, and a view name shared by two schemas appears twice.
            dbTables = SqlConn.GetSchema(SqlClient.SqlClientMetaDataCollectionNames.Views, Nothing)

            For Each drdbTables In dbTables.Rows
                Try

                    sqlTableList.Add(drdbTables(2).ToString())
                Catch
                End Try

            Next

        Catch ex As Exception
            log_add("SQL", "SQL cannot retrieve tabele list for " & strDataBase & " : " & ex.Message)
        End Try


        Try
            reader.Close()
            reader.Dispose()
        Catch
        End Try


        Try
            SqlConn.Close()
            SqlConn.Dispose()
        Catch
        End Try


        Return sqlTableList

    End Function


    ''' <summary>
    ''' Connects to the master database and returns the non-blank names from sysdatabases in the
    ''' order the server sends them; a failure before reading gives an empty list, and only the open
    ''' and execute errors are logged.
    ''' </summary>
    Public Function SQLGetDatabaseList(ByVal strServer As String, ByVal strUser As String, ByVal strPW As String) As ArrayList
        Dim reader As SqlClient.SqlDataReader
        Dim rescomm As SqlClient.SqlCommand = Nothing
        Dim line As String
        reader = Nothing
        Dim SqlConn As SqlClient.SqlConnection = Nothing
        Dim strsqlQry As String = ""
        Dim strMaster As String
        Dim databaseList As New ArrayList

        line = ""
        strMaster = "master"

        Try
            SqlConn = New SqlClient.SqlConnection()
            SqlConn = New SqlClient.SqlConnection("Data Source=" & strServer & ";User ID=" & strUser & ";Password=" & strPW & ";Persist Security Info=True;Initial Catalog=" & strMaster) '  here we are looking at databases to read

            strsqlQry = "SELECT name FROM master.dbo.sysdatabases"
            rescomm = New SqlClient.SqlCommand(strsqlQry, SqlConn)

            Try
                SqlConn.Open()  ' open the connection
            Catch exp As Exception
                log_add("SQL", "SQL error while SqlConn.Open: " + exp.Message)
            End Try

            rescomm = New SqlClient.SqlCommand(strsqlQry, SqlConn)
            Try
                reader = rescomm.ExecuteReader()
            Catch expex As Exception
                log_add("SQL", "SQL error while SqlComm.ExecuteReader: " + expex.Message)
            End Try

            ' If ExecuteReader failed, reader is Nothing and this Read throws into the outer
            ' Catch, which ends the listing without logging.
            While reader.Read
                Try
                    line = ""
                    ' reader("Name") matches the column "name" because SqlDataReader falls back to
                    ' a case-insensitive lookup; a value that cannot be converted skips only that
                    ' row.
                    line = Trim(CStr(reader("Name")))
                    If line.Length > 0 Then
                        databaseList.Add(line)
                    End If
                Catch
                End Try

            End While
        Catch exc As Exception
        End Try

        Try
            reader.Close()
            reader.Dispose()
        Catch
        End Try

        Try
            rescomm.Dispose()
        Catch
        End Try

        Try
            SqlConn.Close()
            SqlConn.Dispose()
        Catch
        End Try

        Return databaseList
    End Function

#End Region
End Module
