''' <summary>
''' Answers one accepted TCP connection as a minimal HTTP/1.0 responder that turns the path of a GET
''' request into phone-application commands. StartProcess runs ProcessRequest on a new thread.
''' ProcessRequest does a single receive, pulls the path out of the request line and hands it to
''' RequestExecute, then passes the returned text to sendHTMLResponse, which writes the headers and
''' body and closes the socket. RequestExecute splits the path on "?" into key=value pieces and
''' dispatches on Command to dialing, call control, SMS, recording or HTML page builders; UI and
''' logging work is marshalled onto MainWindow with Invoke. clientSocket must be assigned before
''' StartProcess is called, and each instance closes that socket once it has answered.
''' </summary>
Public Class clsWebClient
    ''' <summary>
    ''' Connected socket supplied by the owner; it is read once and then closed by sendHTMLResponse
    ''' or by the error paths.
    ''' </summary>
    Public clientSocket As System.Net.Sockets.Socket
    Public clientThread As System.Threading.Thread

    ''' <summary>
    ''' Returns at once while the request is handled on the new thread; any exception from creating
    ''' or starting the thread is ignored.
    ''' </summary>
    Public Sub StartProcess()
        Try
            clientThread = New System.Threading.Thread(AddressOf ProcessRequest)
            clientThread.Start()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads one request, derives a path from it, and sends exactly one reply or closes the socket;
    ''' every failure inside lands in the Catch, which closes without replying.
    ''' </summary>
    Protected Sub ProcessRequest()

        Dim arg As Integer
        Dim Result As String
        Dim strRequest As String
        ' A VB array bound of 1024 gives 1025 bytes (indexes 0 to 1024), and only a single Receive
        ' is done, so anything beyond what arrives in that call is never read.
        Dim bytesReceived(1024) As Byte

        strRequest = Nothing
        Try
            ' arg is the count actually read; when the peer has closed it is 0, the request
            ' becomes an empty string, and that falls through to the bad-request branch.
            arg = clientSocket.Receive(bytesReceived, 0, bytesReceived.Length, System.Net.Sockets.SocketFlags.None)
            ' ASCII decoding replaces bytes above 127 with "?", which also matters because "?" is
            ' the parameter separator used later.
            strRequest = System.Text.Encoding.ASCII.GetString(bytesReceived, 0, arg)
            Dim clientLocalEndPoint As String = clientSocket.LocalEndPoint.ToString()


            Dim strRequestPath As String = System.IO.Directory.GetCurrentDirectory & "\" & "WWWRoot" & "\" 'Webroot directory storing files
            ' With this empty, the filename passed on is just the request path without its leading
            ' slash.
            strRequestPath = ""
            Dim indexfile As String = "index.html"  'Change this for different index page name

            ' "GET /?Command=Dial?Target=123 HTTP/1.1" splits into {"GET",
            ' "/?Command=Dial?Target=123", "HTTP/1.1", ...}; a request line with only one token
            ' makes arrGet(1) throw, and the Catch closes the socket unanswered.
            Dim arrGet() As String = strRequest.Trim().Split(" "c)
            ' Method is compared case-insensitively; any other method takes the bad-request
            ' branch.
            If arrGet(0).Trim().ToUpper().Equals("GET") Then
                Dim filename As String = arrGet(1).Trim()
                If filename.StartsWith("/") Then
                    ' "/?Command=Dial?Target=123" becomes "?Command=Dial?Target=123", the form
                    ' RequestExecute parses.
                    filename = filename.Substring(1)
                End If
                ' Both "/" and an empty path become "index.html", and "docs/" becomes
                ' "docs/index.html"; the result is still treated as command text, not read from
                ' disk.
                If filename.EndsWith("/") Or filename.Equals("") Then
                    filename = filename & indexfile
                End If
                filename = strRequestPath & filename
                Result = RequestExecute(filename)
                ' filename goes along only so that a non-HTML reply can get a Content-Type from
                ' its suffix.
                sendHTMLResponse(filename, Result)
            Else
                'Bad request
                Dim error400File As String = strRequestPath & "Error\400.html"
                ' No body is passed, so the client receives the 200 status line, a Content-Length
                ' of 0 and text/html taken from the ".html" suffix.
                sendHTMLResponse(error400File)
            End If
        Catch ex As Exception
            ' A socket that already reports not connected is left as is here.
            If clientSocket.Connected Then
                clientSocket.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses the path into parameters, performs the chosen action and returns the reply body: the
    ''' default "no specific response", an echo confirmation, a recording state, or a complete HTML
    ''' page.
    ''' </summary>
    Private Function RequestExecute(ByVal strRequest As String) As String
        Dim arrRequestElements() As String
        Dim RequestElement As String = ""
        Dim RequestCommand As String = ""
        Dim RequestTarget As String = ""
        Dim RequestText As String = ""
        Dim RequestSearch As String
        Dim RequestStatusGet As Boolean
        Dim RequestOn As String

        RequestSearch = ""
        RequestOn = ""

        Dim RequestReply As String = "no specific response"

        Try
            ' "?Command=Dial?Target=123" gives {"", "Command=Dial", "Target=123"}; parameters are
            ' separated by "?" rather than "&".
            arrRequestElements = Split(strRequest, "?")
            'RequestCommand
            'RequestTarget,RequestText, RequestSearch, RequestStateGet, RequestOn

            For i As Integer = 0 To UBound(arrRequestElements)
                ' Every piece is tested against every prefix, case-insensitively; a repeated key
                ' keeps its last value, and values are kept exactly as sent, without URL decoding.
                RequestElement = "Command="
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestCommand = arrRequestElements(i).Substring(RequestElement.Length)
                End If
                RequestElement = "Target="
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestTarget = arrRequestElements(i).Substring(RequestElement.Length)
                End If
                RequestElement = "Text="
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestText = arrRequestElements(i).Substring(RequestElement.Length)
                End If
                RequestElement = "Search="
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestSearch = arrRequestElements(i).Substring(RequestElement.Length)
                End If
                RequestElement = "On="
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestOn = arrRequestElements(i).Substring(RequestElement.Length)
                End If
                ' Only the prefix is checked, so "GetState" or "GetState=1" both set the flag.
                RequestElement = "GetState"
                If arrRequestElements(i).StartsWith(RequestElement, StringComparison.OrdinalIgnoreCase) Then
                    RequestStatusGet = True
                End If
            Next

            ' The command is upper-cased, so "dial" and "Dial" both match; a path with no Command
            ' leaves "" and goes to Case Else.
            Select Case RequestCommand.ToUpper
                Case "DIAL"
                    ' Dial_now is called directly on this worker thread with the raw Target, while
                    ' logging below goes through Invoke onto the UI thread.
                    goTSAPI.Dial_now(RequestTarget, Nothing)
                    Try
                        ' Invoke blocks this thread until log_add has run on MainWindow's thread;
                        ' its failures are ignored so logging cannot change the reply.
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: DIAL  Data=" & strRequest})
                    Catch
                    End Try
                    ' The whole path is echoed back, e.g. "Received OK ---
                    ' Data=?Command=Dial?Target=123".
                    RequestReply = "Received OK --- Data=" & strRequest

                Case "STOP"
                    Try
                        ' Clears the call on the currently selected communication device; an
                        ' exception here is ignored and the reply still reports OK.
                        Phone_Command("CLEAR", gDevice.Communications.GetSelected(), "", "", Nothing)
                    Catch
                    End Try
                    Try
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: STOP  Data=" & strRequest})
                    Catch
                    End Try
                    RequestReply = "Received OK --- Data=" & strRequest

                Case "TRANSFER"
                    Try
                        ' Same pattern as STOP with the "TRANSFER" phone command on the selected
                        ' device.
                        Phone_Command("TRANSFER", gDevice.Communications.GetSelected(), "", "", Nothing)
                    Catch
                    End Try
                    Try
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: TRANSFER  Data=" & strRequest})
                    Catch
                    End Try
                    RequestReply = "Received OK --- Data=" & strRequest

                Case "SMSSEND"
                    Try
                        ' Only Text is URL-decoded before sending; Target is passed as received.
                        MainWindow.Invoke(New MainForm.SMSSend_Delegate(AddressOf SMSSend_forDelegate), New String() {RequestTarget, clsGeneral.URLDecode(RequestText)})
                    Catch
                    End Try
                    Try
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: SMSSEND  Data=" & strRequest})
                    Catch
                    End Try
                    RequestReply = "Received OK --- Data=" & strRequest

                Case "RECORDING"
                    Try
                        Dim RecordingDelegate As New MainForm.Recording_Delegate(AddressOf VoiceRecord_Press_forDelegate)
                        ' Bound 1 gives the two elements the recording delegate is invoked with.
                        Dim RecordingArgs(1) As String
                        ' A state query answers "Recording=1" or "Recording=0" from
                        ' SettingsBS.VoiceRecOnOff and changes nothing.
                        If RequestStatusGet Then
                            If SettingsBS.VoiceRecOnOff Then
                                RequestReply = "Recording=1"
                            Else
                                RequestReply = "Recording=0"
                            End If
                        Else
                            ' On=0 gives {"1","0"}, On=1 gives {"1","1"}, and no On gives
                            ' {"0","0"}; any other value, such as "2", matches no case and both
                            ' elements stay Nothing but are still passed to Invoke.
                            Select Case RequestOn
                                Case "0"
                                    RecordingArgs(0) = "1"
                                    RecordingArgs(1) = "0"
                                Case "1"
                                    RecordingArgs(0) = "1"
                                    RecordingArgs(1) = "1"
                                Case ""
                                    RecordingArgs(0) = "0"
                                    RecordingArgs(1) = "0"
                            End Select
                            ' If Invoke throws, the Catch below skips the next line and
                            ' RequestReply stays "no specific response".
                            MainWindow.Invoke(RecordingDelegate, RecordingArgs)
                            RequestReply = "Received OK --- Data=" & strRequest
                        End If
                    Catch
                    End Try
                    Try
                        ' Logged for state queries as well as for changes.
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: RECORDING  Data=" & strRequest})
                    Catch
                    End Try

                Case "PHONEBOOK"
                    Dim analysis As AllPhoneBooks.enumAnalysis = AllPhoneBooks.enumAnalysis.NameNumber
                    ' pb starts as Nothing and is handed to _Search; the results table is then
                    ' built from pb.Data.
                    Dim pb As AllPhoneBooks.strucPhonebook = Nothing
                    Dim strHTML As New System.Text.StringBuilder
                    Dim lcount As Integer
                    RequestReply = ""
                    strHTML.Append("<html><body style='background-color:lightsteelblue'>")
                    strHTML.Append("<big><big><b>" & ApplicationName & "</b></big></big><br><br>")
                    ' A non-empty Search value renders one results table; otherwise every eligible
                    ' phonebook is listed.
                    If RequestSearch.Length > 0 Then
                        Try
                            ' Search options are read from MainWindow's check boxes directly on
                            ' this worker thread, not through Invoke.
                            Books._Search(RequestSearch, MainWindow.Search_InString.Checked, MainWindow.Search_MatchCase.Checked, AllPhoneBooks.enumAnalysis.NameNumber, pb, "", MainWindow.Search_BestMatch.Checked)
                        Catch
                        End Try
                        strHTML.Append("<big><b>" & arrRes(SettingsBS.resvar, 1024) & "   '" & HtmlText(RequestSearch) & "'</b></big>")
                        strHTML.Append("<table border='1'>")
                        strHTML.Append("<tr>")
                        strHTML.Append("<td>#</td>")
                        strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 485) & "</th>") 'Name
                        strHTML.Append("<th width='170'>" & arrRes(SettingsBS.resvar, 486) & "</th>") 'Number
                        strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 1102) & "</th>") 'Attribute
                        ' The column header comes from load_TSAPI_TAPIServer(99) with every ":"
                        ' removed.
                        strHTML.Append("<th>" & load_TSAPI_TAPIServer(99).Replace(":", "") & "</th>") 'PhoneBook
                        strHTML.Append("<th>Email</th>")
                        strHTML.Append("</tr>")
                        ' If reading pb.Data throws, this Catch leaves the table with only its
                        ' header row.
                        Try
                            lcount = 0
                            For Each dataelement As AllPhoneBooks.strucPhonebookData In pb.Data
                                lcount = lcount + 1
                                strHTML.Append("<tr>")
                                strHTML.Append("<td>" & lcount & "</td>")
                                strHTML.Append("<td>" & HtmlText(dataelement.Name) & "</td>")
                                strHTML.Append("<td><a href='http://" & clientSocket.LocalEndPoint.ToString & "?Command=Dial?Target=" & HtmlText(dataelement.Number) & "'>" & HtmlText(dataelement.Number) & "</td>")
                                strHTML.Append("<td>" & Books.GetAttributeText(dataelement.Attribute) & "</td>")
                                strHTML.Append("<td>" & HtmlText(dataelement.Server) & "</td>")  'PhoneBook/Server/Source
                                strHTML.Append("<td><a href='mailto:" & HtmlText(dataelement.Email) & "'>" & HtmlText(dataelement.Email) & "</td>")
                                strHTML.Append("</tr>")
                            Next
                        Catch
                        End Try
                        strHTML.Append("</table>")
                    Else
                        ' Reuses pb as the loop variable; only active phonebooks are shown, and
                        ' ResultPhonebook and Web sources are skipped.
                        For Each pb In Books.colPhonebooks
                            If pb.Active AndAlso pb.DataSource <> AllPhoneBooks.enumDataSource.ResultPhonebook AndAlso pb.DataSource <> AllPhoneBooks.enumDataSource.Web Then
                                ' A failure inside one phonebook abandons the rest of its table,
                                ' but the loop continues with the next phonebook.
                                Try
                                    strHTML.Append("<big><b>" & HtmlText(pb.Name) & "</b></big>")
                                    strHTML.Append("<table border='1'>")
                                    strHTML.Append("<tr>")
                                    strHTML.Append("<td>#</td>")
                                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 485) & "</th>") 'Name
                                    strHTML.Append("<th width='170'>" & arrRes(SettingsBS.resvar, 486) & "</th>") 'Number
                                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 1102) & "</th>") 'Attribute
                                    strHTML.Append("<th>" & load_TSAPI_TAPIServer(99).Replace(":", "") & "</th>") 'PhoneBook/Server/Source
                                    strHTML.Append("<th>Email</th>")
                                    strHTML.Append("</tr>")
                                    lcount = 0
                                    For Each row As System.Windows.Forms.DataGridViewRow In pb.DataGrid.Rows
                                        Dim val As AllPhoneBooks.strucPhonebookData = Nothing
                                        ' Each grid row's Tag must hold a strucPhonebookData; any
                                        ' other type makes DirectCast throw into this phonebook's
                                        ' Catch.
                                        val = DirectCast(row.Tag, AllPhoneBooks.strucPhonebookData)
                                        lcount = lcount + 1
                                        strHTML.Append("<tr>")
                                        strHTML.Append("<td>" & lcount & "</td>")
                                        strHTML.Append("<td>" & HtmlText(val.Name) & "</td>")
                                        strHTML.Append("<td><a href='http://" & clientSocket.LocalEndPoint.ToString & "?Command=Dial?Target=" & HtmlText(val.Number) & "'>" & HtmlText(val.Number) & "</td>")
                                        strHTML.Append("<td>" & Books.GetAttributeText(val.Attribute) & "</td>")
                                        strHTML.Append("<td>" & HtmlText(val.Server) & "</td>")  'PhoneBook/Server/Source
                                        strHTML.Append("<td><a href='mailto:" & HtmlText(val.Email) & "'>" & HtmlText(val.Email) & "</td>")
                                        strHTML.Append("</tr>")
                                    Next
                                    strHTML.Append("</table><br>")
                                Catch
                                End Try

                            End If
                        Next
                    End If
                    strHTML.Append("</body></html>")
                    ' The page starts with "<html>", which makes sendHTMLResponse send it as
                    ' text/html.
                    RequestReply = strHTML.ToString
                ' Renders every row of MainWindow.JournalGridView as a table, with the same dial
                ' links as the phonebook pages.
                Case "JOURNAL"
                    Dim strHTML As New System.Text.StringBuilder
                    Dim lcount As Integer
                    Dim val As modJournal.clsJournalData
                    RequestReply = ""
                    strHTML.Append("<html><body style='background-color:lightsteelblue'>")
                    strHTML.Append("<big><big><b>" & ApplicationName & "</b></big></big><br><br>")
                    strHTML.Append("<big><b>Journal</b></big>")
                    strHTML.Append("<table border='1'>")
                    strHTML.Append("<tr>")
                    strHTML.Append("<th>#</th>")
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 1101) & "</th>") 'typ
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 1100) & "</th>") 'in/out...
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 485) & "</th>") 'Name
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 486) & "</th>") 'Number
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 454) & "</th>") 'date time
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 456) & "</th>") 'Duration
                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 1004) & "</th>") 'Status


                    strHTML.Append("<th>" & arrRes(SettingsBS.resvar, 452) & "</th>") 'Device Port
                    strHTML.Append("</tr>")
                    lcount = 0
                    For Each row As System.Windows.Forms.DataGridViewRow In MainWindow.JournalGridView.Rows
                        ' This cast is outside the per-row Try, so a row with another Tag type
                        ' ends the whole command in the outer Catch, which logs and returns the ""
                        ' set above.
                        Dim val2 As modJournal.clsJournalTag = DirectCast(row.Tag, modJournal.clsJournalTag)
                        val = val2.JournalData
                        lcount = lcount + 1
                        ' A failing row is skipped by this Catch after a partial "<tr>" may
                        ' already have been appended; the loop goes on with the next row.
                        Try
                            strHTML.Append("<tr>")
                            strHTML.Append("<td>" & lcount & "</td>")
                            strHTML.Append("<td>" & JournalGetDescription_TypRough(val.TypRough) & "</td>")
                            strHTML.Append("<td>" & JournalGetDescription_Direction(val.Direction) & "</td>")
                            strHTML.Append("<td>" & HtmlText(val.Name) & "</td>")
                            strHTML.Append("<td><a href='http://" & clientSocket.LocalEndPoint.ToString & "?Command=Dial?Target=" & HtmlText(val.Number) & "'>" & HtmlText(val.Number) & "</td>")
                            ' Date, duration, status and device are concatenated with their
                            ' default string conversion and are not HTML-encoded.
                            strHTML.Append("<td>" & val.JournalDate & "</td>")
                            strHTML.Append("<td>" & val.Duration & "</td>")
                            strHTML.Append("<td>" & val.Status & "</td>")
                            strHTML.Append("<td>" & val.Device & "</td>")
                            strHTML.Append("</tr>")
                        Catch
                        End Try
                    Next
                    strHTML.Append("</table><br>")

                    strHTML.Append("</body></html>")
                    RequestReply = strHTML.ToString

                Case Else
                    ' Without a recognised command the whole path is dialed: a request for
                    ' "/12345" arrives as "12345" and is passed to Dial_now, and the reply stays
                    ' "no specific response".
                    goTSAPI.Dial_now(strRequest, Nothing)
                    Try
                        MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer Executed: DIAL  Data=" & strRequest})
                    Catch
                    End Try
            End Select
        Catch ex As Exception
            Try
                ' The failure is logged with its message, and the reply keeps whatever
                ' RequestReply held when the exception occurred.
                MainWindow.Invoke(New MainForm.Log_Add_Delegate(AddressOf log_add), New String() {"TCP", "WebServer could not execute data=" & strRequest & "  " & ex.Message})
            Catch
            End Try
        End Try

        Return RequestReply
    End Function

    ''' <summary>
    ''' HtmlEncode turns characters such as &lt;, &gt;, &amp;, " and ' into entities so that
    ''' phonebook and journal values display as text inside the page and inside link attributes.
    ''' </summary>
    Private Shared Function HtmlText(ByVal value As String) As String
        Return System.Net.WebUtility.HtmlEncode(value)
    End Function

    ''' <summary>
    ''' httpRequest is used only to choose a Content-Type; httpResponse is the body, and the socket
    ''' is closed in every path that reaches Send.
    ''' </summary>
    Private Sub sendHTMLResponse(ByVal httpRequest As String, Optional ByVal httpResponse As String = "")
        Dim buffer() As Byte
        Dim rawResponse As String
        Dim bytesResponse() As Byte
        Dim content As String
        Dim objSR As System.IO.StreamReader

        Try
            objSR = Nothing
            content = ""
            content = httpResponse
            ' Content-Length counts UTF-8 bytes, not characters: "Grüße" has 5 characters but 7
            ' bytes.
            bytesResponse = System.Text.Encoding.UTF8.GetBytes(content)
            ' The status is always 200; text/html is chosen when the body starts with "<html>"
            ' (case-sensitive), otherwise getContentType decides, and "; charset=utf-8" is
            ' appended in both cases.
            rawResponse = "HTTP/1.0 200 OK" & vbCrLf & "Server: WebServer 1.0" & vbCrLf & "Content-Length: " & bytesResponse.Length & vbCrLf & "Content-Type: " & If(content.StartsWith("<html>"), "text/html", getContentType(httpRequest)) & "; charset=utf-8" & vbCrLf & vbCrLf
            ' Header text is pure ASCII, so it is encoded separately from the UTF-8 body.
            buffer = System.Text.Encoding.ASCII.GetBytes(rawResponse)
            clientSocket.Send(buffer, 0, buffer.Length, System.Net.Sockets.SocketFlags.None)
            clientSocket.Send(bytesResponse, 0, bytesResponse.Length, System.Net.Sockets.SocketFlags.None)
            ' One response per connection, as in HTTP/1.0; shutting down both directions before
            ' Close also marks the end of the body for the client.
            clientSocket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
            clientSocket.Close()
        Catch ex As Exception
            ' Only a still-connected socket is closed after a failed send.
            If clientSocket.Connected Then
                clientSocket.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Chooses a type by a case-sensitive suffix match, without requiring a dot: "page.html" and
    ''' even "xhtml" give text/html, "report.PDF" and "?Command=Recording?GetState" fall through to
    ''' text/plain, and "html" is tested before "htm".
    ''' </summary>
    Private Function getContentType(ByVal httpRequest As String) As String
        If httpRequest.EndsWith("html") Then
            Return "text/html"
        ElseIf httpRequest.EndsWith("htm") Then
            Return "text/html"
        ElseIf httpRequest.EndsWith("txt") Then
            Return "text/plain"
        ElseIf httpRequest.EndsWith("gif") Then
            Return "image/gif"
        ElseIf httpRequest.EndsWith("jpg") Then
            Return "image/jpeg"
        ElseIf httpRequest.EndsWith("jpeg") Then
            Return "image/jpeg"
        ElseIf httpRequest.EndsWith("pdf") Then
            Return "application/pdf"
        ElseIf httpRequest.EndsWith("pdf") Then
            Return "application/pdf"
        ElseIf httpRequest.EndsWith("doc") Then
            Return "application/msword"
        ElseIf httpRequest.EndsWith("xls") Then
            Return "application/vnd.ms-excel"
        ElseIf httpRequest.EndsWith("ppt") Then
            Return "application/vnd.ms-powerpoint"
        Else
            Return "text/plain"
        End If
    End Function

End Class
