' Sends and receives SMS and merges fax state into the journal. Outgoing SMS goes as SMSSEND lines
' over the shared TCP connection when SMSLocalServervar is 1, or as a hex PDU written to a GSM
' device on a serial port when it is 2. Serial work shares state with the MySMSReadTimer handler,
' which appends each byte to SMSreceiveDataSum and sets baudOK and waitexit once "OK" appears,
' ending any running wait early. Each serial operation opens the port through SMSAutoBaud, clears
' SMSreceiveDataSum before each command and closes the port at the end.
Imports System.Threading


Module modSMS_FAX

    ''' <summary>
    ''' Rate that last answered in SMSAutoBaud, tried first on the next call. While it is empty, the
    ''' device type chooses the first rate instead.
    ''' </summary>
    Public preferredBaudrate As String = ""
    ''' <summary>
    ''' Set True by the read-timer handler when the accumulated reply contains "OK". SMSAutoBaud
    ''' clears it before each probe and SMSSendLocal clears it before the PDU, so it means the
    ''' command just written was acknowledged.
    ''' </summary>
    Public baudOK As Boolean
    ''' <summary>
    ''' Every character read from the port is appended here. Callers clear it before each command so
    ''' that the following InStr checks see only that command's reply.
    ''' </summary>
    Public SMSreceiveDataSum As String = ""
    ''' <summary>
    ''' Polls the serial port; its Elapsed handler is the only code here that reads from the device.
    ''' It is started at 100 ms during baud detection and stopped when a serial operation ends.
    ''' </summary>
    Public WithEvents MySMSReadTimer As New clsGeneral.MyTimer
    ''' <summary>
    ''' Periodic trigger for SMSReadLocal. SMSInitiateReadMessageTimer sets its interval or stops
    ''' it, depending on the read-period setting.
    ''' </summary>
    Public WithEvents MySMSReadSerialMessages As New clsGeneral.MyTimer
    Public SMSSerialPort As New Rs232     '////Serial-port
    ''' <summary>
    ''' Re-entrancy guard for the read-timer handler, so overlapping Elapsed events never read the
    ''' port at the same time.
    ''' </summary>
    Public SMSReadingNow As Boolean
    ''' <summary>
    ''' True only while SMSAutoBaud runs, including its waits.
    ''' </summary>
    Public SMSAutoBaudActive As Boolean

    ''' <summary>
    ''' SMSAutoBaud fills this from SMSSerialPortvar and passes its Val to Rs232.Open as the port
    ''' number, so the text must begin with digits; anything else gives port 0.
    ''' </summary>
    Public commportvar As String            '//the name of the com port : AUX, COM1 & COM2 is the acceptable names
    Public commparametervar As String       '//the extra parameters for the COM ports
    ''' <summary>
    ''' Ends wait() early when set. Both the read handler (on "OK") and SMSSerialWrite set it, and
    ''' wait clears it on entry and on exit.
    ''' </summary>
    Public waitexit As Boolean
    ''' <summary>
    ''' Holds only the last single character the read handler took from the port.
    ''' </summary>
    Public SMSreceiveData As String = ""
    ''' <summary>
    ''' The +CMGL reply split on "CMGL"; element 0 is whatever came before the first listing, so one
    ''' element means no message was listed.
    ''' </summary>
    Public arrSMSReadRaw1() As String
    ''' <summary>
    ''' Messages decoded by the last SMSReadLocal. It has upper bound -1 when none qualified.
    ''' </summary>
    Public arrSMSReadMessage() As structSMS


    ''' <summary>
    ''' Number of parts of maxMessdigits characters. Subtracting 0.00001 before Int stops exact
    ''' multiples from gaining a part: 280 characters at 140 give Int(1.99999)+1 = 2, while 281 give
    ''' Int(2.00713)+1 = 3. Empty text gives Int(-0.00001)+1 = 0, so the send loop runs no times.
    ''' </summary>
    Public Function SMSgetCount(ByVal SMSText As String, ByVal maxMessdigits As Integer) As Long
        Return Int(Len(SMSText) / maxMessdigits - 0.00001) + 1
    End Function

#Region "Call functions"

    ''' <summary>
    ''' Builds a fresh SMS communication holding only the target number, registers it with
    ''' Communications, labels its tab and hands the text to SMSSendToServer. The name field stays
    ''' empty, so the grid shows only the number. Every exception is swallowed, so the caller never
    ''' learns of a failure.
    ''' </summary>
    Public Sub SMSSend_forDelegate(ByVal sTarget As String, ByVal sText As String)
        '//Called from another thread of execution
        Try
            Dim d As AllCommunications.clsCommunication
            Dim numberdata As New AllPhoneBooks.strucPhonebookData
            d = New AllCommunications.clsCommunication
            numberdata = New AllPhoneBooks.strucPhonebookData
            numberdata.Number = sTarget
            d.CommTyp = AllCommunications.enumCommTyp.SMS
            Communications.AddCommunication(d)
            d.Tab.Text = "SMS"
            SMSSendToServer(d, numberdata, sText)

        Catch

        End Try
    End Sub

#End Region

#Region "SMS incoming"


    ''' <summary>
    ''' Sends gotSMSText to PhoneData.Number in parts of 140 characters and records one row for the
    ''' whole message in SMSComm.SMSGrid. In device mode the row is added in a sending state before
    ''' the loop and set to OK or error afterwards. In server mode the row is added after the loop
    ''' only if a part reached the socket. Its final state then comes from
    ''' SMSResponse_UpdateCommunications, which matches the GUID in column 8. Any other
    ''' SMSLocalServervar value sends nothing.
    ''' </summary>
    Public Sub SMSSendToServer(ByRef SMSComm As AllCommunications.clsCommunication, ByVal PhoneData As AllPhoneBooks.strucPhonebookData, ByVal gotSMSText As String, Optional ByVal SMSparam As Integer = 0)


        Dim sendOK As Boolean
        Dim putnumber, putmessage As Integer
        Dim rownum As Integer
        Dim statusText As String = ""
        Dim SMSstatus As Integer
        Dim sendCommand As String
        Dim strSendMessage As String
        Dim strSendPart As String
        Dim strSendPhone As String
        ' One GUID per call, shared by every part and stored in grid column 8; server replies
        ' carry it back to find the row.
        Dim SMSguid As String = Guid.NewGuid.ToString()
        ' A blank or whitespace-only number leaves before anything is logged, shown or sent.
        If Trim(PhoneData.Number) = "" Then Exit Sub

        ' Reduced to dial characters without a leading "+" by SMSNumber_prepare.
        strSendPhone = SMSNumber_prepare(PhoneData.Number)
        log_add("SMS", "SMS number completed to: " & strSendPhone)

        ' Appends the configured footer on a new line, with each "[CR]" in the setting turned into
        ' a line break. The footer counts toward the length, so it can add a part.
        If SettingsBS.SMSDoNotReplyvar.Length > 0 Then
            strSendMessage = gotSMSText & vbCrLf & SettingsBS.SMSDoNotReplyvar.Replace("[CR]", vbCrLf)
        Else
            strSendMessage = gotSMSText
        End If

        ' Device mode shows the row before the serial exchange starts, because each part can block
        ' for more than 20 seconds.
        If SettingsBS.SMSLocalServervar = 2 Then

            ' Opens the port and sets baudOK for the first part. When no baud rate answered, that
            ' part is skipped.
            SMSAutoBaud()
            ' Columns follow enumSMSPos: 0 picture, 1 status text, 2 name, 3 number, 4 text, 5
            ' resend box, 7 status code, 8 GUID. Column 6 is never filled here.
            rownum = SMSComm.SMSGrid.Rows.Add(1)
            SMSComm.SMSGrid.Rows(rownum).Cells(2).Value = PhoneData.Name
            SMSComm.SMSGrid.Rows(rownum).Cells(3).Value = PhoneData.Number
            SMSComm.SMSGrid.Rows(rownum).Cells(5).Value = False
            SMSComm.SMSGrid.Rows(rownum).Cells(8).Value = SMSguid
            SMSComm.SMSGrid.Rows(rownum).Cells(7).Value = ""
            SMSComm.SMSGrid.Rows(rownum).Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_SENDING")
            SMSComm.SMSGrid.Rows(rownum).Cells(1).Value = arrRes(SettingsBS.resvar, 887) & "..."
            SMSComm.SMSGrid.Rows(rownum).Cells(0).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
            SMSComm.SMSGrid.Rows(rownum).Cells(1).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)

            ' Only the displayed copy is flattened: LF, CR, commas and semicolons each become a
            ' space. For example "Hi," CR LF "you" shows as "Hi" plus three spaces plus "you",
            ' while the sent text keeps the breaks.
            SMSComm.SMSGrid.Rows(rownum).Cells(4).Value = strSendMessage.Replace(vbLf, " ").Replace(vbCr, " ").Replace(",", " ").Replace(";", " ")
            ' SMS_Journal casts this Tag back to phone data, so each row must carry a
            ' strucPhonebookData.
            SMSComm.SMSGrid.Rows(rownum).Tag = PhoneData

            ' Showing the grid and clicking its tab bring it to the front. DoEvents lets it paint
            ' before the blocking serial work; failures here are ignored.
            Try
                SMSComm.SMSGrid.Visible = True
                SMSComm.Tab.PerformButtonClick()
                Application.DoEvents()
            Catch

            End Try
        End If


        Dim lngSMSCount As Long
        Dim putpart As String
        ' For example a 300-character message gives 3 parts: characters 1-140, 141-280 and
        ' 281-300.
        lngSMSCount = SMSgetCount(strSendMessage, 140)
        For SMScount As Integer = 1 To lngSMSCount
            putpart = Mid(strSendMessage, (SMScount - 1) * 140 + 1, 140)

            Try
                If SettingsBS.SMSLocalServervar = 2 Then
                    ' SMSSendLocal closes the port after each part, so it is opened again for the next.
                    If SMScount > 1 Then SMSAutoBaud()
                    ' When no rate answered, this part is skipped and sendOK keeps whatever an
                    ' earlier part left in it.
                    If baudOK Then
                        SMSstatus = SMSSendLocal(strSendPhone, putpart)
                        ' SMSSendLocal returns 0 when an OK followed the PDU, 4 when the
                        ' device-type 1 preamble drew ERROR, 1 when no OK came, and -1 on an
                        ' exception. sendOK is overwritten per part, so it reflects the last part
                        ' tried.
                        Select Case SMSstatus
                            Case 0
                                statusText = "Sent OK"
                                sendOK = True
                            Case 4
                                statusText = "GSM A is in use or initialized"
                                sendOK = False
                            Case Else
                                statusText = "Error while sending"
                                sendOK = False
                        End Select
                        log_add("SMS", "SMS send result: " & statusText)
                    Else
                        log_add("SMS", "Error: Baud rate could not be found")
                    End If
                End If

                If SettingsBS.SMSLocalServervar = 1 Then
                    ' Without a socket client the part is skipped silently, and sendOK stays as it
                    ' was.
                    If Not oTCPConnection.SocketClient Is Nothing Then
                        ' Flags the final part with 1 and every earlier part with 0 in the command
                        ' line.
                        If SMScount = lngSMSCount Then
                            putmessage = 1   '//Last part
                        Else
                            putmessage = 0   '//Not last
                        End If
                        ' The part passes through clsGeneral.prepareToSend before it goes into the
                        ' comma-separated command.
                        sendCommand = clsGeneral.prepareToSend(putpart)

                        ' Field order: SMSSEND, response key, device, server name, number,
                        ' prepared text, last-part flag, GUID, then CR. For a two-part message the
                        ' first line ends ",0," plus the GUID and the second ",1," plus the same
                        ' GUID.
                        strSendPart = "SMSSEND," & strResponseKey & "," & _
                        gDevice.Device & "," & _
                        SettingsBS.servernamevar & "," & _
                        strSendPhone & "," & _
                        sendCommand & "," & _
                        putmessage & "," & _
                        SMSguid & _
                        vbCr


                        Try

                            ' sendOK becomes True only when Send returns without throwing. A
                            ' throwing send is swallowed and the loop goes on to the next part.
                            oTCPConnection.SocketClient.Send(strSendPart)
                            sendOK = True
                            log_add("SMS", "SMS sent to BSServer: To: " & PhoneData.Number & "  Text: " & putpart)
                        Catch

                        End Try
                    End If
                End If
            Catch

            End Try

        Next
        ' Server mode adds its row only after a successful hand-off, with an empty status code; if
        ' nothing was sent there is no row and SMS_Journal sees nothing.
        If SettingsBS.SMSLocalServervar = 1 Then
            If sendOK Then
                rownum = SMSComm.SMSGrid.Rows.Add(1)
                SMSComm.SMSGrid.Rows(rownum).Cells(2).Value = PhoneData.Name
                SMSComm.SMSGrid.Rows(rownum).Cells(3).Value = PhoneData.Number
                SMSComm.SMSGrid.Rows(rownum).Cells(5).Value = False
                SMSComm.SMSGrid.Rows(rownum).Cells(8).Value = SMSguid
                SMSComm.SMSGrid.Rows(rownum).Cells(7).Value = ""

                SMSComm.SMSGrid.Rows(rownum).Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_SENDING")
                SMSComm.SMSGrid.Rows(rownum).Cells(1).Value = arrRes(SettingsBS.resvar, 887) & "..."
                SMSComm.SMSGrid.Rows(rownum).Cells(0).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
                SMSComm.SMSGrid.Rows(rownum).Cells(1).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)

                SMSComm.SMSGrid.Rows(rownum).Cells(4).Value = strSendMessage.Replace(vbLf, " ").Replace(vbCr, " ").Replace(",", " ").Replace(";", " ")
                SMSComm.SMSGrid.Rows(rownum).Tag = PhoneData
            End If
        End If

        ' Device mode finishes the row added before the loop: status code "0" with the OK picture,
        ' or an empty code with the error picture. SMS_Journal later counts exactly "0" as sent.
        If SettingsBS.SMSLocalServervar = 2 Then
            If sendOK Then
                SMSComm.SMSGrid.Rows(rownum).Cells(7).Value = "0"   '//Status
                SMSComm.SMSGrid.Rows(rownum).Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_OK")
                SMSComm.SMSGrid.Rows(rownum).Cells(1).Value = arrRes(SettingsBS.resvar, 612)
                SMSComm.SMSGrid.Rows(rownum).Cells(0).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
                SMSComm.SMSGrid.Rows(rownum).Cells(1).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
            Else
                SMSComm.SMSGrid.Rows(rownum).Cells(7).Value = "" '//Status
                SMSComm.SMSGrid.Rows(rownum).Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_ERROR")
                SMSComm.SMSGrid.Rows(rownum).Cells(1).Value = arrRes(SettingsBS.resvar, 888)
                SMSComm.SMSGrid.Rows(rownum).Cells(0).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
                SMSComm.SMSGrid.Rows(rownum).Cells(1).ToolTipText = CStr(SMSComm.SMSGrid.Rows(rownum).Cells(1).Value)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies a server delivery result to every matching SMS row in all communications. arrData(2)
    ''' must start with "RESULT:" in any case, and its last character is the status code; arrData(3)
    ''' is the GUID matched against column 8. For example "Result:0" marks the row OK and clears its
    ''' resend box.
    ''' </summary>
    Public Sub SMSResponse_UpdateCommunications(ByVal arrData() As String)

        Dim oneComm As AllCommunications.clsCommunication
        Dim oneRow As DataGridViewRow
        Dim theGrid As DataGridView
        ' Read before the RESULT check, so any reply with fewer than four elements throws here.
        Dim key As Object = arrData(3)
        Dim Status As String
        If UCase(Left(arrData(2), 7)) = "RESULT:" Then
            ' Only the last character counts, so "RESULT:12" is handled as code "2".
            Status = Right(arrData(2), 1)

            With Communications
                For Each oneComm In .colCommunications
                    If oneComm.CommTyp = AllCommunications.enumCommTyp.SMS Then
                        theGrid = oneComm.SMSGrid
                        With theGrid
                            For Each oneRow In .Rows
                                If oneRow.Cells(8).Value.ToString = key Then
                                    ' The resend box is ticked for every result and cleared again
                                    ' only for code "0", so failed rows stay ticked.
                                    oneRow.Cells(7).Value = Status
                                    oneRow.Cells(5).Value = True
                                    ' Codes 2, 3 and 4 have their own texts and any other code
                                    ' gets the generic error text; every code except "0" gets the
                                    ' error picture.
                                    Select Case Status
                                        Case "0"
                                            oneRow.Cells(5).Value = False
                                            oneRow.Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 612)
                                            oneRow.Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_OK")
                                            oneRow.Cells(1).Value = arrRes(SettingsBS.resvar, 612)
                                        Case "2"
                                            oneRow.Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 797)
                                            oneRow.Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_ERROR")
                                            oneRow.Cells(1).Value = arrRes(SettingsBS.resvar, 797)
                                        Case "3"
                                            oneRow.Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 799)
                                            oneRow.Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_ERROR")
                                            oneRow.Cells(1).Value = arrRes(SettingsBS.resvar, 799)
                                        Case "4"

                                            oneRow.Cells(5).ToolTipText = "COMSAT: GSM A is in use or initialized"
                                            oneRow.Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_ERROR")
                                            oneRow.Cells(1).Value = "COMSAT: GSM A is in use or initialized"
                                        Case Else
                                            oneRow.Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 798)
                                            oneRow.Cells(0).Value = MainWindow.ImageListJournal16.Images.Item("MAIL_ERROR")
                                            oneRow.Cells(1).Value = arrRes(SettingsBS.resvar, 798)
                                    End Select
                                    ' Both tooltips mirror the new status text.
                                    oneRow.Cells(0).ToolTipText = CStr(oneRow.Cells(1).Value)
                                    oneRow.Cells(1).ToolTipText = CStr(oneRow.Cells(1).Value)
                                End If

                            Next
                        End With
                    End If

                Next

            End With
        End If

    End Sub

    ''' <summary>
    ''' Column positions in the order SMS_Grid_Create adds them. Other code addresses the cells by
    ''' literal index, so reordering the columns means changing those indexes too.
    ''' </summary>
    Public Enum enumSMSPos
        SENT_PIC = 0
        STATUSTEXT = 1
        NAME = 2
        NUMBER = 3
        SMSTEXT = 4
        RESEND_BOX = 5
        SMSCOUNT = 6
        STATUS = 7
        GUID = 8
    End Enum

#Region "GUI"
    ''' <summary>
    ''' Builds the initially hidden SMS grid: read-only, full-row select, no user row editing, nine
    ''' columns in enumSMSPos order. Columns 6 to 8 are hidden and hold count, status code and GUID.
    ''' SMSSendToServer makes it visible on a device-mode send.
    ''' </summary>
    Public Function SMS_Grid_Create() As DataGridView
        Dim newGrid As New DataGridView
        newGrid.Font = MyFonts.FontNormal
        newGrid.BackgroundColor = GUIColorList1
        newGrid.BorderStyle = BorderStyle.None
        newGrid.CellBorderStyle = DataGridViewCellBorderStyle.None
        newGrid.RowHeadersVisible = False
        newGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        newGrid.AllowUserToResizeRows = False
        newGrid.AllowUserToDeleteRows = False
        newGrid.AllowUserToAddRows = False
        newGrid.AllowUserToOrderColumns = True
        newGrid.ScrollBars = ScrollBars.Both
        newGrid.EditMode = DataGridViewEditMode.EditOnF2
        newGrid.Dock = DockStyle.Fill
        newGrid.AutoSize = True
        ' With Fill mode, FillWeight decides the share of width each column gets, and Width is
        ' only a starting value.
        newGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        newGrid.ColumnHeadersHeight = 30
        newGrid.RowTemplate.Height = 28
        newGrid.Visible = False


        '//Initialize and define Column Sent picture
        Dim colSent_Pic As New DataGridViewImageColumn
        With colSent_Pic
            .HeaderText = ""
            .Width = 30
            ' Programmatic sort keeps a header click from trying to sort the picture column.
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .FillWeight = 1
            .MinimumWidth = colSent_Pic.Width
            .Resizable = DataGridViewTriState.False
            .ReadOnly = True
        End With

        '//Initialize and define Column Date
        Dim colDate As New DataGridViewTextBoxColumn
        With colDate
            .HeaderText = arrRes(SettingsBS.resvar, 1004)
            .DefaultCellStyle.NullValue = ""
            .Width = 80
            .SortMode = DataGridViewColumnSortMode.Automatic
            .FillWeight = 20
            .ReadOnly = True
        End With


        '//Initialize and define Column Name
        Dim colName As New DataGridViewTextBoxColumn
        With colName
            .HeaderText = arrRes(SettingsBS.resvar, 485)
            .DefaultCellStyle.NullValue = ""
            .Width = 180
            .SortMode = DataGridViewColumnSortMode.Automatic
            .FillWeight = 40
            .ReadOnly = True
        End With

        '//Initialize and define Column Number
        Dim colNumber As New DataGridViewTextBoxColumn
        With colNumber
            .HeaderText = arrRes(SettingsBS.resvar, 486)
            .DefaultCellStyle.NullValue = ""
            .Width = 120
            .SortMode = DataGridViewColumnSortMode.Automatic
            .FillWeight = 30
            .ReadOnly = True
        End With


        '//Initialize and define Column SMS_Text
        Dim colSMS_Text As New DataGridViewTextBoxColumn
        With colSMS_Text
            ' Ampersands are stripped from the resource text before it is used as a header.
            .HeaderText = arrRes(SettingsBS.resvar, 103).Replace("&", "")
            .DefaultCellStyle.NullValue = ""
            .Width = 5
            colNumber.FillWeight = 10
            .SortMode = DataGridViewColumnSortMode.Automatic
            .Visible = True
            .ReadOnly = True
        End With

        '//Initialize and define Column Send to Box
        Dim colSend_to_Box As New DataGridViewCheckBoxColumn
        ' The checkbox column is the only one not marked ReadOnly;
        ' SMSResponse_UpdateCommunications ticks it for failed results.
        With colSend_to_Box
            .HeaderText = arrRes(SettingsBS.resvar, 1002)
            .Width = 20
            .FillWeight = 1
            .MinimumWidth = colSMS_Text.Width
            .Resizable = DataGridViewTriState.NotSet
        End With

        '//Initialize and define Count
        Dim colCount As New DataGridViewTextBoxColumn
        With colCount
            .HeaderText = "Count"
            .DefaultCellStyle.NullValue = ""
            .Width = 20
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .Visible = False
        End With

        '//Initialize and define Column Status
        Dim colStatus As New DataGridViewTextBoxColumn
        With colStatus
            .HeaderText = "StatusID"
            .DefaultCellStyle.NullValue = ""
            .Width = 5
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .Visible = False
        End With


        '//Initialize and define Column GUID
        Dim colGUID As New DataGridViewTextBoxColumn
        With colGUID
            .HeaderText = "GUID"
            .DefaultCellStyle.NullValue = ""
            .Width = 5
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .Visible = False
        End With

        ' AddRange order fixes the indexes 0 to 8 that every cell access in this module relies on.
        With newGrid.Columns

            '//Indicator whether message was sent and readable
            .AddRange(New DataGridViewColumn() { _
            colSent_Pic, _
            colDate, _
            colName, _
            colNumber, _
            colSMS_Text, _
            colSend_to_Box, _
            colCount, _
            colStatus, _
            colGUID _
            })
        End With
        Return newGrid
    End Function

#End Region

    ''' <summary>
    ''' Keeps dial characters and returns the number without its first character. With a leading
    ''' "+", that sign is what goes: "+49 (171) 123" becomes "+49171123", then "49171123". Without
    ''' one, any stray "+" is removed and the digits go through prepare_number_incoming, whose first
    ''' character is dropped the same way.
    ''' </summary>
    Public Function SMSNumber_prepare(ByVal gotnumber As String) As String

        '//This will convert the number to an international format. no + is included
        '//I'll check for country code
        Dim incomingNumber As String = gotnumber
        Dim strNewNumber As String = ""
        Dim charOne As String

        ' First pass keeps digits, "*", "#" and "+" wherever they occur; spaces, brackets, dashes
        ' and letters vanish.
        For PRCount As Long = 1 To Len(incomingNumber)
            charOne = Mid(incomingNumber, PRCount, 1)
            Select Case charOne
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    strNewNumber = strNewNumber + charOne
                Case "0"
                    strNewNumber = strNewNumber + charOne
                Case "*"
                    strNewNumber = strNewNumber + charOne
                Case "#"
                    strNewNumber = strNewNumber + charOne
                Case "+"
                    strNewNumber = strNewNumber + charOne
                Case Else

            End Select
        Next
        incomingNumber = strNewNumber
        ' The second pass drops "+" as well, so "0171+2" becomes "01712" before
        ' prepare_number_incoming sees it.
        If Left(incomingNumber, 1) <> "+" Then
            strNewNumber = ""
            '//First: Remove unwanted digits
            For PRCount As Long = 1 To Len(incomingNumber)
                charOne = Mid(incomingNumber, PRCount, 1)
                Select Case charOne
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        strNewNumber = strNewNumber + charOne
                    Case "0"
                        strNewNumber = strNewNumber + charOne
                    Case "*"
                        strNewNumber = strNewNumber + charOne
                    Case "#"
                        strNewNumber = strNewNumber + charOne
                    Case Else

                End Select
            Next
            incomingNumber = prepare_number_incoming(strNewNumber, True, True)
        End If

        ' Mid from position 2 also turns a one-character result into an empty string.
        Return Mid(incomingNumber, 2)


    End Function

#Region "Fax"
    ''' <summary>
    ''' Restarts fax monitoring. It stops the current request, optionally clears fax entries from
    ''' the journal, and empties XMLSum. It then replaces MainWindow.myWebRequest with a new object
    ''' that issues a GET to the MONITOR path on port 9902 of the server in SUMServerFaxnamevar.
    ''' Each step has its own Try, so one failure does not stop the rest.
    ''' </summary>
    Public Sub Fax_Start(Optional ByVal donotclearJournal As Boolean = False)

        Try
            MainWindow.myWebRequest.StopRequest()
        Catch

        End Try

        Try
            If Not donotclearJournal Then
                JournalClearSpecificType(enumJournalTypRough.Fax, enumJournalTypFine.NotSpecified)
            End If
        Catch

        End Try

        ' The request text ends with two CR characters appended after the path.
        Try
            XMLSum = ""
            MainWindow.myWebRequest = New clsWebRequest
            MainWindow.myWebRequest.GetRequest("http://" & SettingsBS.SUMServerFaxnamevar & ":9902/SumServer/MONITOR" & vbCr & vbCr)
        Catch

        End Try

        Try
            log_add("FAX", "Fax connection attempt has been started")
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Marks a fax deleted with an empty POST to its MESSAGE path and STATE=DELETED. It uses the
    ''' existing request object, so when none exists the exception is swallowed and nothing is sent.
    ''' </summary>
    Public Sub Fax_Delete(ByVal FaxID As String)
        Dim adressText As String = "http://" & SettingsBS.SUMServerFaxnamevar & ":9902/SumServer/MESSAGE/" & FaxID & "?STATE=DELETED"
        Try
            MainWindow.myWebRequest.Post(adressText, "")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Marks a fax read with an empty POST and STATE=READ, creating the request object first when
    ''' it is missing.
    ''' </summary>
    Public Sub Fax_SetToRead(ByVal FaxID As String)
        Dim adressText As String = "http://" & SettingsBS.SUMServerFaxnamevar & ":9902/SumServer/MESSAGE/" & FaxID & "?STATE=READ"
        Try
            If MainWindow.myWebRequest Is Nothing Then
                MainWindow.myWebRequest = New clsWebRequest
            End If
            MainWindow.myWebRequest.Post(adressText, "")
        Catch

        End Try
        ' Runs even after a failed post, so every call blocks its thread for 300 ms.
        Thread.Sleep(300)
    End Sub

#End Region

#Region "Journalising"
    ''' <summary>
    ''' Writes at most two journal entries for a finished SMS grid: one for rows whose status code
    ''' is "0" (sent) and one for all other rows (failed). Both share one timestamp. The message
    ''' text goes into Duration, and when a group has several recipients the entry's name is their
    ''' unique strings joined with "; ".
    ''' </summary>
    Public Sub SMS_Journal(ByVal SMSComm As AllCommunications.clsCommunication)
        '//to add calls to the phone
        Dim JournalTagSent As modJournal.clsJournalTag = Nothing
        Dim JournalTagFailed As modJournal.clsJournalTag = Nothing
        Dim collectorAllSent As New ArrayList
        Dim collectorAllFailed As New ArrayList

        Dim theTime As Date = Now
        Dim strNames As String = ""
        Dim strFailedNames As String = ""

        ' Each row has its own Try, so a row whose Tag is not phone data is skipped after its
        ' group's tag has been created.
        For Each theRow As DataGridViewRow In SMSComm.SMSGrid.Rows
            Try
                ' An empty or Nothing status compares unequal to "0", so rows still waiting for a
                ' server result count as failed.
                If theRow.Cells(7).Value = "0" Then
                    If JournalTagSent Is Nothing Then
                        JournalTagSent = New modJournal.clsJournalTag
                        JournalTagSent.JournalData = New modJournal.clsJournalData
                        JournalTagSent.PhoneBook = New AllPhoneBooks.strucPhonebook
                    End If
                    If JournalTagSent.PhoneBook Is Nothing Then
                        JournalTagSent.PhoneBook = New AllPhoneBooks.strucPhonebook
                    End If
                    Dim numberdata As AllPhoneBooks.strucPhonebookData = Nothing
                    numberdata = CType(theRow.Tag, AllPhoneBooks.strucPhonebookData)
                    JournalTagSent.PhoneBook.Data.Add(numberdata)
                    collectorAllSent.Add(Books.UniqueStringTo(numberdata))
                    ' Duration holds the SMS text; every row overwrites it, so the group keeps the
                    ' last row's text.
                    JournalTagSent.JournalData.Duration = CStr(theRow.Cells(4).Value)
                Else
                    If JournalTagFailed Is Nothing Then
                        JournalTagFailed = New modJournal.clsJournalTag
                        JournalTagFailed.JournalData = New modJournal.clsJournalData
                        JournalTagFailed.PhoneBook = New AllPhoneBooks.strucPhonebook
                    End If
                    If JournalTagFailed.PhoneBook Is Nothing Then
                        JournalTagFailed.PhoneBook = New AllPhoneBooks.strucPhonebook
                    End If
                    Dim numberdata As AllPhoneBooks.strucPhonebookData = Nothing
                    numberdata = CType(theRow.Tag, AllPhoneBooks.strucPhonebookData)
                    JournalTagFailed.PhoneBook.Data.Add(numberdata)
                    collectorAllFailed.Add(Books.UniqueStringTo(numberdata))
                    JournalTagFailed.JournalData.Duration = CStr(theRow.Cells(4).Value)
                End If
            Catch

            End Try
        Next

        Try
            If collectorAllSent.Count > 0 Then
                strNames = Join(collectorAllSent.ToArray, "; ")
            End If
        Catch

        End Try
        Try
            If collectorAllFailed.Count > 0 Then
                strFailedNames = Join(collectorAllFailed.ToArray, "; ")
            End If
        Catch

        End Try

        Try
            If Not JournalTagSent Is Nothing Then
                ' Data is indexed from 1. Count 0 happens only when the tag was created but the
                ' row's Tag cast then threw; one recipient copies its number and name, several
                ' leave the number empty and use the joined names.
                Select Case JournalTagSent.PhoneBook.Data.Count

                    Case 0           '//This one I used to name Unknown, but that was an unfortunate choise. It's used for giving data to numbers not found in the phone book
                        JournalTagSent.PhoneData = New AllPhoneBooks.strucPhonebookData
                        JournalTagSent.JournalData.Number = ""
                        JournalTagSent.JournalData.Name = ""
                        JournalTagSent.PhoneData.Attribute = AllPhoneBooks.enumAttribute.Undefined

                    Case 1          '//This one is used if only one contact was found in the Phone book.
                        JournalTagSent.PhoneData = CType(JournalTagSent.PhoneBook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
                        JournalTagSent.JournalData.Number = JournalTagSent.PhoneData.Number
                        JournalTagSent.JournalData.Name = JournalTagSent.PhoneData.Name

                    Case Else    '//This one is used if more than one contact was found in the Phone book.
                        JournalTagSent.JournalData.Number = ""
                        JournalTagSent.JournalData.Name = strNames
                End Select

                ' Prev_ID receives the status id as text, and DateOrder uses "yyyyMMddHHmmss" so
                ' the 14-digit string sorts in time order.
                JournalTagSent.JournalData.TypFine = enumJournalTypFine.SMSSentOK
                JournalTagSent.JournalData.StatusID = enumJournalStatus.Sent
                JournalTagSent.JournalData.Status = JournalGetValue_Status(JournalTagSent.JournalData.TypFine, JournalTagSent.JournalData.StatusID)
                JournalTagSent.JournalData.Device = gDevice.Device
                JournalTagSent.JournalData.Prev_ID = CStr(JournalTagSent.JournalData.StatusID)
                JournalTagSent.JournalData.JournalDate = theTime
                JournalTagSent.JournalData.DateOrder = Format(theTime, "yyyyMMddHHmmss")
                Journal_AddToGrid(Nothing, JournalTagSent)
            End If

            ' The failed entry mirrors the sent one but uses SMSSendFailed with NotAnswered status
            ' and the failed names.
            If Not JournalTagFailed Is Nothing Then
                Select Case JournalTagFailed.PhoneBook.Data.Count

                    Case 0           '//This one I used to name Unknown, but that was an unfortunate choise. It's used for giving data to numbers not found in the phone book
                        JournalTagFailed.PhoneData = New AllPhoneBooks.strucPhonebookData
                        JournalTagFailed.JournalData.Number = ""
                        JournalTagFailed.JournalData.Name = ""
                        JournalTagFailed.PhoneData.Attribute = AllPhoneBooks.enumAttribute.Undefined

                    Case 1          '//This one is used if only one contact was found in the Phone book.
                        JournalTagFailed.PhoneData = CType(JournalTagFailed.PhoneBook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
                        JournalTagFailed.JournalData.Number = JournalTagFailed.PhoneData.Number
                        JournalTagFailed.JournalData.Name = JournalTagFailed.PhoneData.Name

                    Case Else    '//This one is used if more than one contact was found in the Phone book.
                        JournalTagFailed.JournalData.Number = ""
                        JournalTagFailed.JournalData.Name = strFailedNames
                End Select

                JournalTagFailed.JournalData.TypFine = enumJournalTypFine.SMSSendFailed
                JournalTagFailed.JournalData.StatusID = enumJournalStatus.NotAnswered
                JournalTagFailed.JournalData.Status = JournalGetValue_Status(JournalTagFailed.JournalData.TypFine, JournalTagFailed.JournalData.StatusID)
                JournalTagFailed.JournalData.Device = gDevice.Device
                JournalTagFailed.JournalData.Prev_ID = CStr(JournalTagFailed.JournalData.StatusID)
                JournalTagFailed.JournalData.JournalDate = theTime
                JournalTagFailed.JournalData.DateOrder = Format(theTime, "yyyyMMddHHmmss")
                Journal_AddToGrid(Nothing, JournalTagFailed)

            End If
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Merges one fax state from the server into the journal grid. Rows whose ID or Prev_ID equals
    ''' a non-empty FaxData.ID are removed for KILL or updated for the known states. When no row
    ''' matched and the state is not KILL, a new row is added, with a balloon for a new incoming
    ''' fax. An empty ID never matches, so it always leads to a new row unless the state is KILL.
    ''' </summary>
    Public Sub Fax_Journal(ByVal FaxData As strucFaxJournal)
        Dim faxFound As Integer = 0
        Dim strSource As String = "FAX"
        log_add(strSource, "Faxdata received: " & FaxData.Caller & "," & FaxData.Device & "," & FaxData.FaxDate & "," & FaxData.ID & "," & FaxData.Name & "," & FaxData.Status)

        With MainWindow.JournalGridView  '//In the gridview tags saves the iCall id. in the cells, only presentation values are stored
            Dim JRow As Long
            ' Walking from the last row up keeps RemoveAt from shifting rows not yet visited.
            For JRow = MainWindow.JournalGridView.RowCount - 1 To 0 Step -1
                Try
                    Dim oneJournalTag As clsJournalTag = Nothing
                    Dim oneJournalData As clsJournalData = Nothing
                    Dim theDate As Object
                    ' A row whose Tag is not a clsJournalTag throws inside the Try and is skipped.
                    oneJournalTag = CType(.Rows(JRow).Tag, clsJournalTag)
                    oneJournalData = oneJournalTag.JournalData
                    If (oneJournalData.ID = FaxData.ID Or oneJournalData.Prev_ID = FaxData.ID) And FaxData.ID.Length > 0 Then
                        ' KILLOUTQUEUE becomes KILL unless the row is of type FaxSent. In that
                        ' case it reaches the state Select below, matches no case, and the row
                        ' stays as it was but still counts as found.
                        If Trim(FaxData.Status) = "KILLOUTQUEUE" Then
                            If oneJournalData.TypFine <> enumJournalTypFine.FaxSent Then
                                FaxData.Status = "KILL"
                            End If
                        End If

                        If Trim(FaxData.Status) = "KILL" Then
                            oneJournalData.ID = "999999"

                            '//Message do not exist, so its removed from the SolvoLio journal
                            MainWindow.JournalGridView.Rows.RemoveAt(JRow)
                            faxFound = -1
                        Else
                            ' "NEW" is in the outer list but not the inner one, so it keeps the
                            ' defaults set first: FaxReceivedNew with status "New".
                            Select Case FaxData.Status
                                Case "SENDING", "SENT", "RECEIVED", "FAILED", "NEW"

                                    theDate = FaxData.FaxDate
                                    oneJournalData.JournalDate = theDate
                                    oneJournalData.DateOrder = Format(theDate, "yyyyMMddHHmmss")
                                    oneJournalData.Name = FaxData.Name
                                    oneJournalTag.PhoneData = FaxData.PhoneData
                                    oneJournalData.Status = "New"
                                    oneJournalData.TypFine = enumJournalTypFine.FaxReceivedNew
                                    ' Clearing PhoneBook leaves the single PhoneData from the fax
                                    ' as the row's contact.
                                    oneJournalTag.PhoneBook = Nothing
                                    Select Case FaxData.Status
                                        Case "SENDING"
                                            oneJournalData.TypFine = enumJournalTypFine.FaxSending
                                            oneJournalData.Status = "Sending"
                                        Case "SENT"
                                            oneJournalData.TypFine = enumJournalTypFine.FaxReceivedRead
                                            oneJournalData.Status = "Sent"
                                        Case "RECEIVED"
                                            oneJournalData.TypFine = enumJournalTypFine.FaxSent
                                            oneJournalData.Status = "Received"
                                        Case "FAILED"
                                            oneJournalData.TypFine = enumJournalTypFine.FaxSent
                                            oneJournalData.Status = "Failed"
                                    End Select


                                    ' Journal columns 3, 2 and 16 hold the type as text, the type
                                    ' picture and the status text.
                                    .Rows(JRow).Cells(3).Value = CStr(oneJournalData.TypFine)
                                    .Rows(JRow).Cells(2).Value = JournalGetPic_TypFine(oneJournalData.TypFine, enumJournalStatus.Undefined)
                                    .Rows(JRow).Cells(16).Value = oneJournalData.Status
                            End Select
                        End If

                        ' Any matching row counts as found, even one left unchanged, so the code
                        ' below never adds a duplicate.
                        faxFound = -1

                    End If
                Catch

                End Try


            Next

            ' Both exits leave without adding a row: one when a row matched, one for a KILL that
            ' matched nothing.
            If faxFound = -1 Then Exit Sub
            If FaxData.Status = "KILL" Then Exit Sub
            Dim JournalTag As clsJournalTag = New clsJournalTag
            JournalTag.JournalData = New clsJournalData
            Dim oneJData As clsJournalData = JournalTag.JournalData

            '//Making basic date
            Dim theFaxDate As Object = FaxData.FaxDate
            ' DateOrder formatting expects FaxDate to hold a date value.
            oneJData.JournalDate = theFaxDate
            oneJData.DateOrder = Format(theFaxDate, "yyyyMMddHHmmss")
            Try

                '//Make statuses for FAX into PP statuses
                Select Case FaxData.Status
                    Case "SENDING", "SENT", "RECEIVED", "FAILED"
                        Select Case FaxData.Status
                            Case "SENDING"
                                oneJData.TypFine = enumJournalTypFine.FaxSending
                                oneJData.Status = "Sending"
                            Case "SENT"
                                oneJData.TypFine = enumJournalTypFine.FaxReceivedRead
                                oneJData.Status = "Sent"
                            Case "RECEIVED"
                                oneJData.TypFine = enumJournalTypFine.FaxSent
                                oneJData.Status = "Received"
                                .Rows(JRow).Cells(2).Value = JournalGetPic_TypFine(oneJData.TypFine, enumJournalStatus.Undefined)
                            Case "FAILED"
                                oneJData.TypFine = enumJournalTypFine.FaxSent
                                oneJData.Status = "Failed"
                        End Select

                    ' Any state outside the four listed, including "NEW" and an empty one, is
                    ' treated as a new incoming fax.
                    Case Else    '//If it's new incoming fax message then new-characteristics
                        oneJData.TypFine = enumJournalTypFine.FaxReceivedNew
                        oneJData.Status = "New"
                End Select
            Catch

            End Try


            Try
                ' ID and Prev_ID both receive the fax ID, so a later state for this fax matches
                ' either one.
                oneJData.StatusID = enumJournalStatus.Undefined
                oneJData.Device = FaxData.Device
                oneJData.Number = FaxData.Caller
                oneJData.Name = FaxData.Name
                oneJData.ID = FaxData.ID
                oneJData.Prev_ID = FaxData.ID

            Catch

            End Try
            Try
                Journal_AddToGrid(Nothing, JournalTag)
            Catch

            End Try

            Try

                ' The balloon text is the resource prefix plus the name, or the number when the
                ' name is empty. It is set even when NotifyWindowvar is off, but shown only when
                ' it is on.
                If oneJData.TypFine = enumJournalTypFine.FaxReceivedNew Then

                    MainWindow.NotifyIconMain.BalloonTipText = arrRes(SettingsBS.resvar, 1037) & " "   '//New fax message received from 
                    If oneJData.Name.Length > 0 Then
                        MainWindow.NotifyIconMain.BalloonTipText &= oneJData.Name
                    Else
                        MainWindow.NotifyIconMain.BalloonTipText &= oneJData.Number
                    End If
                    ' The timeout is 86400000 ms, one day. The fax ID, name and number go onto the
                    ' notify icon's Tag as a clsBalloonInfo.
                    If SettingsBS.NotifyWindowvar Then
                        MainWindow.NotifyIconMain.ShowBalloonTip(86400000)
                        Dim bi As New clsBalloonInfo
                        bi.ID = oneJData.ID
                        bi.Name = oneJData.Name
                        bi.Number = oneJData.Number
                        MainWindow.NotifyIconMain.Tag = bi
                    End If

                End If
            Catch

            End Try
        End With
    End Sub
#End Region

#End Region

#Region "Convert to 7 bit and 8 bit GSM ascii"

    ''' <summary>
    ''' Maps each character code through a fixed table. Codes 32-63, 65-90 and 97-122, and every
    ''' code the table does not list (such as 10, 13 and 96), pass through unchanged. The listed
    ''' codes below 32 and from 91 to 127 are replaced by the character the table assigns. Asc and
    ''' Chr work in the system code page. An empty string comes back as is.
    ''' </summary>
    Public Function convert_from_GSM0338(ByVal str As String) As String
        'converts from the GSM 03.38 alphabet to ASCII codes
        '*** Note that some characters in hex 5B - 60 are different in GSM than ASCII
        Dim i As Integer
        Dim l As Long
        Dim strReturn As String
        Dim strChar As String

        '*** Return if string is empty
        If Len(str) = 0 Then
            convert_from_GSM0338 = str
            Exit Function
        End If

        strReturn = ""
        For l = 1 To Len(str)
            i = Asc(Mid(str, l, 1))

            strChar = ""

            ' Select tests the cases in order, so each code takes the first branch that lists it.
            Select Case i
                Case 0
                    strChar = "@"
                Case 1
                    strChar = Chr(163)
                Case 2
                    strChar = "$"
                Case 3
                    strChar = Chr(165)
                Case 4
                    strChar = Chr(232)
                Case 5
                    strChar = Chr(233)
                Case 6
                    strChar = Chr(249)
                Case 7
                    strChar = Chr(236)
                Case 8
                    strChar = Chr(242)
                Case 9
                    strChar = Chr(199)
                Case 11
                    strChar = Chr(216)
                Case 12
                    strChar = Chr(248)
                Case 14
                    strChar = Chr(197)
                Case 15
                    strChar = Chr(229)
                Case 17
                    strChar = "_"
                Case 28
                    strChar = Chr(198)
                Case 29
                    strChar = Chr(230)
                Case 30
                    strChar = Chr(223)
                Case 31
                    strChar = Chr(201)
                Case 32 To 63
                    strChar = Chr(i)
                Case 64
                    strChar = Chr(161)
                Case 65 To 90
                    strChar = Chr(i)
                Case 91
                    strChar = Chr(196)
                Case 92
                    strChar = Chr(214)
                Case 93
                    strChar = Chr(209)
                Case 94
                    strChar = Chr(220)
                Case 95
                    strChar = Chr(167)
                Case 97 To 122
                    strChar = Chr(i)
                Case 123
                    strChar = Chr(228)
                Case 124
                    strChar = Chr(246)
                Case 125
                    strChar = Chr(241)
                Case 126
                    strChar = Chr(252)
                Case 127
                    strChar = Chr(224)
                Case Else
                    strChar = Chr(i)
            End Select

            strReturn = strReturn & strChar

        Next

        convert_from_GSM0338 = strReturn

    End Function


    ''' <summary>
    ''' Applies the reverse of convert_from_GSM0338's table: for example "@" (64) becomes Chr(0) and
    ''' "$" becomes Chr(2). Each character is replaced one for one, so the length never changes and
    ''' SMSmessageCreate can count characters after the conversion.
    ''' </summary>
    Public Function convert_to_GSM0338(ByVal str As String) As String
        'converts from the ASCII codes to GSM 03.38 alphabet
        '*** Note that some characters in hex 5B - 60 are different in GSM than ASCII, eg.

        Dim i As Integer
        Dim l As Long
        Dim strReturn As String
        Dim strChar As String

        '*** Return if string is empty
        If Len(str) = 0 Then
            convert_to_GSM0338 = str
            Exit Function
        End If

        strReturn = ""
        For l = 1 To Len(str)
            i = Asc(Mid(str, l, 1))

            strChar = ""

            ' Characters missing from the table are sent with their own code.
            Select Case i
                Case 64
                    strChar = Chr(0)
                Case 163
                    strChar = Chr(1)
                Case 36
                    strChar = Chr(2)
                Case 165
                    strChar = Chr(3)
                Case 232
                    strChar = Chr(4)
                Case 233
                    strChar = Chr(5)
                Case 249
                    strChar = Chr(6)
                Case 236
                    strChar = Chr(7)
                Case 242
                    strChar = Chr(8)
                Case 199
                    strChar = Chr(9)
                Case 216
                    strChar = Chr(11)
                Case 248
                    strChar = Chr(12)
                Case 197
                    strChar = Chr(14)
                Case 229
                    strChar = Chr(15)
                Case 95
                    strChar = Chr(17)
                Case 198
                    strChar = Chr(28)
                Case 230
                    strChar = Chr(29)
                Case 223
                    strChar = Chr(30)
                Case 201
                    strChar = Chr(31)
                Case 32 To 63
                    strChar = Chr(i)
                Case 161
                    strChar = "@"
                Case 65 To 90
                    strChar = Chr(i)
                Case 196
                    strChar = "["
                Case 214
                    strChar = "\"
                Case 209
                    strChar = "]"
                Case 220
                    strChar = "^"
                Case 167
                    strChar = "_"
                Case 97 To 122
                    strChar = Chr(i)
                Case 228
                    strChar = "{"
                Case 246
                    strChar = "|"
                Case 241
                    strChar = "}"
                Case 252
                    strChar = "~"
                Case 224
                    strChar = Chr(127)
                Case Else
                    strChar = Chr(i)
            End Select

            strReturn = strReturn & strChar

        Next

        convert_to_GSM0338 = strReturn

    End Function
#End Region
#Region "New GSM read and Send"


#Region "Commands used for localserver"
    ''' <summary>
    ''' Acts only in device mode, with SMSReadPeriodvar compared in upper case. "NEVER" stops the
    ''' periodic read. "STARTUP" stops it and reads once now. "1" and "10" start it at 60000 or
    ''' 600000 ms and also read once at once. Any other value changes nothing and reads nothing;
    ''' exceptions, including those from SMSReadLocal, are swallowed.
    ''' </summary>
    Public Sub SMSInitiateReadMessageTimer()

        '#6494

        Try
            If SettingsBS.SMSLocalServervar = 2 Then
                Select Case SettingsBS.SMSReadPeriodvar.ToUpper
                    Case "NEVER"
                        MySMSReadSerialMessages.StopTimer()
                        Exit Sub
                    Case "STARTUP"
                        MySMSReadSerialMessages.StopTimer()
                        SMSReadLocal()
                        Exit Sub
                    Case "1"
                        MySMSReadSerialMessages.Enabled = True
                        MySMSReadSerialMessages.Interval = 60000
                        MySMSReadSerialMessages.StartTimer()
                        SMSReadLocal()
                        Exit Sub
                    Case "10"
                        MySMSReadSerialMessages.Enabled = True
                        MySMSReadSerialMessages.Interval = 600000
                        MySMSReadSerialMessages.StartTimer()
                        SMSReadLocal()
                        Exit Sub
                End Select
            End If
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Builds the hex PDU that SMSSendLocal writes after at+cmgs. Layout: "001100", two hex digits
    ''' of destination digit count, "91", digit pairs swapped, "0000A7", two hex digits of message
    ''' length, then each packed octet as two hex digits. SMSlength is the PDU's byte count minus
    ''' the leading SMSC byte.
    ''' </summary>
    Private Function SMSmessageCreate(ByVal SMSnumber As String, ByVal SMSmessage As String, ByRef SMSlength As Integer) As String
        'This function creates the SMS-message string to be sent.
        'We need to know the length of the SMS-message to calculate the TP-User-Data-Length.
        Dim SMShexString1 As String
        Dim hexbyte As String
        Dim SMSmessageString1 As String
        Dim SMShexString2 As String
        Dim SMShexString3 As String
        Dim SMShexString4 As String
        Dim SMShexString5 As String
        Dim SMSmessage_part As String
        Dim SMSstring As String
        Dim i As Integer

        'Make the A-address
        SMSstring = SMSnumber
        ' Counts digits, not bytes; for example 7 digits give "07".
        hexbyte = Hex(Len(SMSstring))     'This is the length of the A-address (+1 if length of A-address is uneven)
        If Len(hexbyte) = 1 Then
            hexbyte = "0" & hexbyte
        End If
        'This is the A-address length to be used to inform the recieving mobile how many numbers there are in the A-address
        SMShexString2 = hexbyte & "91"
        'Now we produce exactly how the A-address is coded including the appended "F".
        If Len(SMSstring) Mod 2 = 0 Then
            ' Even count: "4917" gives pairs "94" and "71".
            For i = 1 To Len(SMSstring) Step 2          'Even number
                SMSmessage_part = Mid(SMSstring, i, 2)
                SMSmessage_part = StrReverse(SMSmessage_part)
                SMShexString2 = SMShexString2 & SMSmessage_part
            Next i
        Else
            ' Odd count: "4917112" gives "94", "71", "11" and then "F2", the last digit behind an
            ' F.
            For i = 1 To Len(SMSstring) - 1 Step 2      'Uneven number
                SMSmessage_part = Mid(SMSstring, i, 2)
                SMSmessage_part = StrReverse(SMSmessage_part)
                SMShexString2 = SMShexString2 & SMSmessage_part
            Next i
            ' Full address for "4917112": "07" & "91" & "947111F2".
            SMShexString2 = SMShexString2 & "F" & Right(SMSstring, 1)   'One more character to make the number even (max "FF").
        End If

        'Now we put our message to the SMS hex string
        'Our first string 000000A7 will tell that we are sending the message to the A-address but for a 7-bit coding instead of the default 8-bit code.
        SMShexString3 = "001100"
        ' This value is replaced by "0000A7" before it is used.
        SMShexString4 = "0004A7"
        SMShexString1 = ""
        'This is the ALPHABET length to be used to inform the recieving mobile how many hex's that are coming up in the SMS message
        SMSmessageString1 = Hex(Len(SMSmessage))        'Length of the SMS message
        ' Length is counted in characters before packing; parts from SMSSendToServer are at most
        ' 140, i.e. "8C".
        If Len(SMSmessageString1) = 1 Then
            SMSmessageString1 = "0" & SMSmessageString1
        End If
        'Our last part to the GSM SMS messages control string consists of 4 hex's.
        'The first two hex represents the Protocol IDentifier (PID) which we set to 0 ("00")
        '(PID is described in the GSM textbook by SIEMENS, 2nd edition pages 25-28).
        'The last two hex represents the ALPHABET for the SMS-message.
        'We can easily change the alphabet into "7bit" or "8bit" so "00A7" or "0004A7" respectively.
        'We need to use "0000A7" when we use a command to change the SMS mode from PDU to TEXT
        'to make sure that the SIM-card have stored each SMS-message in 7bit format
        'and in the right order in the message recieved queue. And we cannot use 8bit format either
        'when we use the TEXT mode since not all characters can be used that way. 7bit it is then.
        SMShexString4 = "0000A7"
        'This represents the message itself.
        'As an example, hexstring6="417BB90C6287CB733AD92C07" for the SMS-message "All good things have to come to an end 1 2 3".
        SMSmessage = eightBit2sevenBit(SMSmessage)

        ' Packed "Hi" gives octets 0xC8 and 0x34, so this loop appends "C834".
        For i = 1 To Len(SMSmessage)
            hexbyte = Hex(Asc(Mid(SMSmessage, i, 1)))
            If Len(hexbyte) = 1 Then
                hexbyte = "0" & hexbyte
            End If
            SMShexString1 = SMShexString1 & hexbyte
        Next i

        'If SMSlength is more than 160 characters then an error message should be given.
        'We cannot send such long messages this way.
        hexbyte = SMSmessageString1 & SMShexString1
        ' For "Hi" to "4917112": "001100" & "0791947111F2" & "0000A7" & "02" & "C834", 30 hex
        ' digits.
        SMSmessageCreate = SMShexString3 & SMShexString2 & SMShexString4 & hexbyte
        ' 30 / 2 - 1 = 14 for that example. Every piece has an even number of hex digits, so the
        ' division is exact.
        SMSlength = Len(SMSmessageCreate) / 2 - 1
        'Length without length of SMS-center (always "00")

    End Function

    ''' <summary>
    ''' Packs characters into octets, 7 bits each. Each character's low 7 bits are put in front of
    ''' the bit string, so the first character ends up rightmost. The string is padded with zeros on
    ''' the left to a multiple of 8 and cut into 8-bit groups. The rightmost group is placed first
    ''' in the result. Bit 8 of each input character is dropped.
    ''' </summary>
    Public Function eightBit2sevenBit(ByVal eigthString As String) As String

        'If you want to make an 8-bit string into a 7-bit string using this routine you must insert the 8-bit string
        'with the most significant bits first, this is the bit to the far left.
        Dim octetOne As String = ""
        Dim octetTwo As String = ""

        Dim returnString As String = ""

        ' "Hi": H = 1001000 and i = 1101001 give "1101001" & "1001000".
        For counter As Integer = 1 To Len(eigthString)
            octetOne = dec2bin(Asc(Mid(eigthString, counter, 1)), 7) & octetOne
        Next
        ' 14 bits become 16: "0011010011001000".
        Dim binLen As Integer = 8
        Do Until Len(octetOne) Mod binLen = 0
            octetOne = "0" & octetOne
        Loop
        ' The groups "00110100" (52) and "11001000" (200) are prepended in turn, giving Chr(200) &
        ' Chr(52).
        For counter As Integer = 1 To Len(octetOne) Step binLen
            returnString = Chr(bin2dec(Mid(octetOne, counter, binLen), binLen)) & returnString
        Next

        'Explanation:

        'String to convert: 11111011
        'The first chracter is ignored the second is padded to make the octet the string seven sets and the end bit
        'is moved, in the below example the "1" in the 8th bit is moved to the end of the string. The remaining
        'bits are shifted to the left by one bit.  eg.  1111101[1]b

        'String to convert: 01111101
        'The first chracter is ignored the second is padded to make the octet the string seven sets and the end bit
        'is moved, in the below example the "0" in the 8th bit is moved to the end of the string. The remaining
        'bits are shifted to the left by one bit.   eg. 0111110[1]b

        'String to convert: 10101010
        'The first chracter is ignored the second is padded to make the octet the string seven sets and the end bit
        'is moved, in the below example the "1" in the 8th bit is moved to the end of the string. The remaining
        'bits are shifted to the left by one bit.   eg.  1010101[0]b

        'String to convert: 01010101
        'The first chracter is ignored the second is padded to make the octet the string seven sets and the end bit
        'is moved, in the below example the "0" in the 8th bit is moved to the end of the string. The remaining
        'bits are shifted to the left by one bit.   eg. 0101010[1]b
        Return returnString

    End Function
    ''' <summary>
    ''' Reverses eightBit2sevenBit: octets become 8-bit groups, first octet rightmost. Zeros are
    ''' padded on the left to a multiple of 7 and 7-bit groups are read back. Padding can yield an
    ''' extra trailing Chr(0), which DecodeSMSMessage trims with the length from the PDU.
    ''' </summary>
    Public Function sevenBit2eightBit(ByVal sevenString As String) As String

        'Makes a 7-bit string into an 8-bit string, with the most significant bits first.
        Dim octetOne As String = ""
        Dim octetTwo As String = ""

        Dim returnString As String = ""

        ' Chr(200) & Chr(52) give "0011010011001000", 16 bits.
        For counter As Integer = 1 To Len(sevenString)
            octetOne = dec2bin(Asc(Mid(sevenString, counter, 1)), 8) & octetOne
        Next
        ' Padded to 21 bits, the groups read 0, 105 and 72, and prepending gives "Hi" & Chr(0).
        Dim binLen As Integer = 7
        Do Until Len(octetOne) Mod binLen = 0
            octetOne = "0" & octetOne
        Loop
        For counter As Integer = 1 To Len(octetOne) Step binLen
            returnString = Chr(bin2dec(Mid(octetOne, counter, binLen), binLen)) & returnString
        Next

        Return returnString

    End Function

    ''' <summary>
    ''' Returns exactly binaryLength binary digits, most significant first. Higher bits are dropped:
    ''' dec2bin(72, 7) = "1001000", and dec2bin(200, 7) gives the same text because bit 128 is cut.
    ''' A length of zero or less gives "".
    ''' </summary>
    Public Function dec2bin(ByVal dwDec As Long, ByVal binaryLength As Integer) As String

        Dim bintemp As String
        Dim bincounter As Integer
        bintemp = ""

        If binaryLength <= 0 Then      ' Make sure binaryLength is not zero or negative
            dec2bin = ""
            Exit Function
        End If
        ' Each bit is tested by And with 2 ^ bincounter, and a nonzero result writes "1" in front.
        For bincounter = 0 To binaryLength - 1     ' Use binaryLength to zero pad the output
            If (2 ^ bincounter) And dwDec Then
                bintemp = "1" & bintemp     ' If a "1" result insert a "1" into a string
            Else
                bintemp = "0" & bintemp     ' If a "0" result insert a "0" into a string
            End If
        Next
        dec2bin = bintemp   ' Return the binary value
    End Function

    ''' <summary>
    ''' Reads at most binaryLength characters from the right end of strBin. Only "1" adds its power
    ''' of two; any other character counts as 0. For example bin2dec("11001000", 8) = 200. A length
    ''' of zero or less returns 0.
    ''' </summary>
    Public Function bin2dec(ByVal strBin As String, ByVal binaryLength As Integer) As Long

        Dim lngCharValue As Long        ' Used to store value of current character
        Dim strTempChar As String       ' Used to store current character
        Dim lngLenOfBinaryString As Long   ' Stores calculated value of length of binary string
        Dim strAccumulatedTotal As String  ' Used to accumulate total during calculation period
        Dim lzz_i As Integer
        Dim lzz_d1 As Integer

        ' A shorter string is read in full, so bin2dec("101", 8) = 5.
        If Len(strBin) < binaryLength Then      ' Use the bin string length if it is shorter
            lngLenOfBinaryString = Len(strBin)      ' than the binaryLength variable
        Else
            lngLenOfBinaryString = binaryLength
        End If

        If binaryLength <= 0 Then      ' Make sure binary length is not zero or negative
            Exit Function
        End If

        strAccumulatedTotal = CStr(0)            ' Set the string to zero

        '// Loop through every bit from right to left
        For lzz_i = 0 To lngLenOfBinaryString - 1

            ' Position Len - lzz_i walks from the rightmost character leftward, adding 2 ^ lzz_i
            ' for each "1".
            If Mid(strBin, (Len(strBin) - lzz_i), 1) = "1" Then
                strAccumulatedTotal = CDbl(strAccumulatedTotal) + 2 ^ lzz_i      ' If the bit is 1 then Add to accumulator
            End If
        Next
        bin2dec = CLng(strAccumulatedTotal)              ' Return the decimal value
    End Function

    ''' <summary>
    ''' Finds a baud rate at which the device answers "at" with OK. On success it leaves the port
    ''' open and the read timer running, so the caller must close both. On a failed open or low CTS
    ''' it stops at once with baudOK False. When no rate answers, it ends with baudOK False and a
    ''' last-probe log.
    ''' </summary>
    Public Sub SMSAutoBaud()

        Dim SMScheck As Boolean
        ' Eight candidates: slot 0 is the preferred or default rate, then a fixed list from 115200
        ' down to 2400. The first rate may therefore be tried twice.
        Dim SMScheckArray(7) As String
        Dim counta As Integer
        Dim cycles As Integer
        Dim waittime As Double

        SMSAutoBaudActive = True
        commportvar = CStr(SettingsBS.SMSSerialPortvar)
        Try

            ' The Do runs once (Exit Do after the For); it lets the error paths leave both loops
            ' at once.
            Do
                '#6871, #6494

                If preferredBaudrate <> "" Then
                    SMScheckArray(0) = preferredBaudrate
                Else
                    Select Case SettingsBS.SMSDeviceTypevar
                        Case 2
                            SMScheckArray(0) = "57600" '//For M20 (61 = ok with 57600)
                        Case Else
                            SMScheckArray(0) = "115200"
                    End Select
                End If
                SMScheckArray(1) = "115200"
                SMScheckArray(2) = "57600"
                SMScheckArray(3) = "38400"
                SMScheckArray(4) = "19200"
                SMScheckArray(5) = "9600"
                SMScheckArray(6) = "4800"
                SMScheckArray(7) = "2400"

                For counta = 0 To UBound(SMScheckArray)
                    MySMSReadTimer.Enabled = False

                    MySMSReadTimer.StopTimer()

                    SMSreceiveDataSum = ""
                    cycles = 1
                    waittime = 0.2

                    ' Waits 0.2 s with the timer stopped before the port is closed and reopened at
                    ' the next rate.
                    wait(waittime)

                    Try
                        SMSSerialPort.Close()
                    Catch ex As Exception

                    End Try

                    ' Opens with 8 data bits, no parity, 1 stop bit and a 4096 buffer at the
                    ' candidate rate.
                    Try
                        SMSSerialPort.Open(CInt(Val(commportvar)), CInt(Val(SMScheckArray(counta))), _
                        8, Rs232.DataParity.Parity_None, Rs232.DataStopBit.StopBit_1, 4096)

                    Catch ex As Exception
                        Try

                            log_add("SMS", "Could not open serial port " & commportvar & ". Exception: " & ex.Message)
                        Catch

                        End Try

                        baudOK = False

                        Exit Do
                    End Try

                    If cycles >= 5 Then
                        Exit Do
                    End If
                    ' Stops all probing when CTS is low, since no rate will help then.
                    SMScheck = SMSSerialPort.CheckLineStatus(Rs232.ModemStatusBits.ClearToSendOn)
                    If Not SMScheck Then
                        log_add("SMS", "Serial Port: CTS is low. Check the connection to the mobile device")
                        baudOK = False
                        Exit Do
                    End If

                    ' Clears the flag and buffer before the probe so that only an OK to this "at"
                    ' counts.
                    baudOK = False
                    SMSreceiveDataSum = ""
                    MySMSReadTimer.Interval = 100
                    MySMSReadTimer.Enabled = True
                    MySMSReadTimer.StartTimer()
                    ' Device type 2 gets "at" and "at#" ended by CR LF; other types get a single
                    ' "at" ended by CR.
                    If SettingsBS.SMSDeviceTypevar = 2 Then
                        SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at" & vbCrLf))
                        SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at#" & vbCrLf))
                    Else
                        SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at" & vbCr))
                    End If
                    waittime = 0.8
                    wait(waittime)
                    ' wait(0.8) returns early when the handler sees OK, so a working rate costs
                    ' well under a second.
                    If baudOK Then
                        log_add("SMS", "SMS Detected Baudrate: " & SMScheckArray(counta))
                        preferredBaudrate = SMScheckArray(counta)
                        Exit For
                    Else
                        log_add("SMS", "Waiting for at-response timed out")
                        MySMSReadTimer.Enabled = False

                        MySMSReadTimer.StopTimer()
                        SMSreceiveDataSum = ""
                    End If

                Next counta
                Exit Do
            Loop

        Catch

        End Try
        SMSAutoBaudActive = False
    End Sub

    ''' <summary>
    ''' Waits up to timeSec seconds without freezing the form. It sleeps 10 ms per turn and calls
    ''' DoEvents, which lets timer events and UI messages run on this thread. Setting waitexit ends
    ''' the wait at the next turn.
    ''' </summary>
    Public Sub wait(ByRef timeSec As Double)

        'timeSec is the number of seconds, this must be a double.
        Try
            ' waitexit is cleared on entry, so an OK that arrived before the call sets baudOK but
            ' does not shorten this wait.
            waitexit = False
            Dim prevtime As Double = Microsoft.VisualBasic.DateAndTime.Timer
            ' Timer counts seconds since midnight, compared as a Double.
            Do While Microsoft.VisualBasic.DateAndTime.Timer - prevtime < timeSec
                Thread.Sleep(10)
                Application.DoEvents()
                If waitexit Then
                    Exit Do
                End If
            Loop
        Catch

        End Try
        ' Cleared on exit too, so a late flag cannot end the next wait at once.
        waitexit = False
    End Sub

    ''' <summary>
    ''' Sends one part through a port that SMSAutoBaud opened. It converts the text to the GSM
    ''' alphabet, builds the PDU, sends the device-type preamble and setup commands, then at+cmgs
    ''' with the length, the PDU and Ctrl-Z. It waits up to 20 seconds for OK and closes the port
    ''' and read timer before every return except on an exception.
    ''' </summary>
    Public Function SMSSendLocal(ByRef SMSnumber As String, ByRef SMSText As String) As Short

        Dim SMShexString3 As String
        Dim SMSlength As Integer
        Try


            ' SMSText is ByRef, so the caller's variable receives the converted text.
            SMSText = convert_to_GSM0338(SMSText)
            SMShexString3 = SMSmessageCreate(SMSnumber, SMSText, SMSlength)


            SMSreceiveDataSum = ""
            SMSreceiveData = ""
            ' Device type 1 gets two preamble commands; ERROR anywhere in their replies returns 4
            ' after closing the port.
            If SettingsBS.SMSDeviceTypevar = 1 Then
                SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at$l=""""" & vbCr & vbLf))
                wait(1)
                SMSreceiveDataSum = ""
                SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at$t1" & vbCr & vbLf))
                wait(1)
                If InStr(SMSreceiveDataSum, "ERROR") > 0 Then
                    SMSSendLocal = 4
                    Try
                        SMSSerialPort.Close()
                    Catch

                    End Try

                    Try
                        MySMSReadTimer.StopTimer()
                    Catch

                    End Try
                    SMSreceiveDataSum = ""

                    Exit Function

                End If
            End If

            If SettingsBS.SMSDeviceTypevar = 2 Then
                SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at#Bypassedsoft" & vbCr))
                wait(1)
            End If

            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("ATV1&C1&D2" & vbCr))
            wait(0.2)

            SMSreceiveDataSum = ""
            ' at+cmgf=0 selects PDU mode, which the hex PDU below requires.
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at+cmgf=0" & vbCr))
            wait(0.5)
            SMSreceiveDataSum = ""
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at+csms=0" & vbCr))
            wait(0.2)
            SMSreceiveDataSum = ""
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at" & vbCr))
            wait(0.2)
            SMSreceiveDataSum = ""
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("ATV1&C1&D2" & vbCr))
            wait(0.2)
            SMSreceiveDataSum = ""
            ' The length given is SMSlength, the PDU's byte count without the SMSC byte.
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at+cmgs=" & CStr(SMSlength) & vbCr))
            wait(1)

            SMSreceiveDataSum = ""
            ' Cleared right before the PDU so that only an OK after Ctrl-Z counts as success.
            baudOK = False
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes(SMShexString3))

            wait(0.5)

            ' Chr(26), Ctrl-Z, ends PDU input and lets the device send.
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes(Chr(26)))


            ' Up to 20 seconds, ended early by the OK from the read handler.
            wait(20)


            ' Without OK the device's reply text is logged and 1 returned.
            If baudOK Then
                SMSSendLocal = 0
            Else
                SMSSendLocal = 1
                log_add("SMS", "Device error: " & SMSreceiveDataSum)
            End If

            Try
                SMSSerialPort.Close()
            Catch

            End Try

            MySMSReadTimer.StopTimer()
            SMSreceiveDataSum = ""

        Catch ex As Exception
            SMSSendLocal = -1
        End Try
    End Function

    ''' <summary>
    ''' Opens the port at the given rate and closes it again right away; True only when Open did not
    ''' throw.
    ''' </summary>
    Private Function IsPortAvailable(ByVal ComPort As Integer, ByVal BaudRate As Integer) As Boolean

        Try
            SMSSerialPort.Open(ComPort, BaudRate, 8, Rs232.DataParity.Parity_None, Rs232.DataStopBit.StopBit_1, 4096)
            SMSSerialPort.Close()
            IsPortAvailable = True
        Catch
            IsPortAvailable = False
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Writes raw text to the device with the read timer paused. waitexit is set so that a wait in
    ''' progress returns at its next turn; write errors are ignored and the timer is restarted.
    ''' </summary>
    Public Sub SMSSerialWrite(ByVal strData As String)

        MySMSReadTimer.StopTimer()
        waitexit = True
        Try
            SMSSerialPort.Write(strData)
        Catch

        End Try
        MySMSReadTimer.StartTimer()

    End Sub
    ''' <summary>
    ''' Reads stored messages from the device into the journal. It opens the port through
    ''' SMSAutoBaud and sends the type preamble and PDU mode. It picks storage from the model reply
    ''' and lists all messages with at+cmgl=4, then decodes those with status 0 or 1. It deletes
    ''' each decoded message from the device and closes the port. Each message is added to the
    ''' journal on the main window's thread.
    ''' </summary>
    Public Sub SMSReadLocal()
        Dim lengthString As String
        Dim SMSresultCode As Integer
        Dim SMSmessageString1 As String
        Dim SMSmessageString2 As String
        Dim tempreceiveData As String
        Dim tempreceiveDataPart As String
        Dim SMSerror As String
        Dim TAPISMSresult As Integer
        Dim ret As String


        Dim SMSsplitString As String
        Dim SMSsplitString2() As String
        Dim SMSsplitString5() As String
        Dim SMSmessageIDstring As String
        Dim SMSmessageID As String
        Dim SMSmessageStatus As String
        Dim charOne As String
        Dim intOne As Integer
        Dim SMSmessageString4 As String
        Dim SMSmessageLoad As String
        Dim SMSmessage As String
        Dim SMSmessageLength As String
        Dim SMSmessageDigits1 As Integer
        Dim SMSmessageTimeStart As String
        Dim SMSmessageCaller As String
        Dim strSendActor As String
        Dim SMScheck As Boolean
        Dim SMSCount As Integer
        Dim tempJournalTag As modJournal.clsJournalTag = Nothing
        Dim strPhoneModel As String = ""

        '//This is if no Baudrate is detected
        SMSAutoBaud()

        ' Nothing is read when no baud rate answered.
        If Not baudOK Then
            log_add("SMS", "Error: Could not connect to mobile phone!")
            Exit Sub
        End If


        '//### Reading messages
        '//I will not use the TP_Status_Report Indication when reading messages

        SMSreceiveDataSum = ""
        SMSreceiveData = ""
        '//Only use this command for Siemens M20:
        If SettingsBS.SMSDeviceTypevar = 1 Then
            ' The device type 1 preamble matches SMSSendLocal's; an ERROR reply closes the port,
            ' logs the reply and reads nothing.
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at$l=""""" & vbCr & vbLf))
            wait(1)
            SMSreceiveDataSum = ""
            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at$t1" & vbCr & vbLf))
            wait(1)
            SMSresultCode = InStr(SMSreceiveDataSum, "ERROR")
            If SMSresultCode > 0 Then
                SMSerror = clsGeneral.Mytrim(Mid(SMSreceiveDataSum, SMSresultCode))

                Try
                    SMSSerialPort.Close()
                Catch

                End Try

                log_add("SMS", "SMS received Data: " & SMSreceiveDataSum)

                Exit Sub
            End If
        End If

        If SettingsBS.SMSDeviceTypevar = 2 Then

            SMSSerialPort.Write(System.Text.Encoding.ASCII.GetBytes("at#Bypassedsoft" & vbCr))
            wait(1)
        End If
        SMSreceiveDataSum = ""
        ' PDU mode makes the list below return hex PDUs for DecodeSMSMessage.
        SMSSerialPort.Write("at+cmgf=0" & vbCr)
        wait(0.5)
        SMSreceiveDataSum = ""

        ' The model reply is matched by substring; later checks override earlier ones. The "AAB-"
        ' or "AAD-" fallback is used only when nothing else matched.
        SMSSerialPort.Write("at+cgmm" & vbCr)

        wait(0.5)
        If InStr(SMSreceiveDataSum, "AAB-1021011-BV") > 0 Then
            strPhoneModel = "T610"
        End If
        If InStr(SMSreceiveDataSum, "T28") > 0 Then
            strPhoneModel = "T28"
        End If
        If InStr(SMSreceiveDataSum, "R380") > 0 Then
            strPhoneModel = "R380"
        End If
        If InStr(SMSreceiveDataSum, "R520") > 0 Then
            strPhoneModel = "R520"
        End If
        If InStr(SMSreceiveDataSum, "T39") > 0 Then
            strPhoneModel = "T39"
        End If
        If InStr(SMSreceiveDataSum, "MULTIBAND") > 0 Then
            strPhoneModel = "MULTIBAND"
        End If
        If Len(strPhoneModel) = 0 Then
            If InStr(SMSreceiveDataSum, "AAB-") > 0 Or InStr(SMSreceiveDataSum, "AAD-") > 0 Then
                strPhoneModel = "SONYERICSSON"
            End If
        End If
        ' Sets message storage to "SM" or to "ME" for all three stores; unmatched models keep the
        ' device's current storage.
        Select Case strPhoneModel
            Case "R380", "MULTIBAND"
                SMSSerialPort.Write("at+cpms=""SM""" & vbCr)
                wait(0.5)
            Case "R520", "T28", "T610", "T39", "SONYERICSSON"

                SMSSerialPort.Write("at+cpms=""ME"",""ME"",""ME""" & vbCr)
                wait(0.5)
            Case Else

        End Select


        SMSreceiveDataSum = ""
        SMSreceiveData = ""

        SMSSerialPort.Write("at+cmgl=4" & vbCr)
        'Receiving SMS messages can take more than 5 seconds.
        wait(5)
        ' Each listing reads ": index,stat,...", then CR and the PDU line. Element 0 holds any
        ' text before the first listing.
        arrSMSReadRaw1 = Split(SMSreceiveDataSum, "CMGL")
        ' Slot 0 exists from the start and is filled by the first accepted message.
        ReDim arrSMSReadMessage(0)

        ' -1 until a message is accepted; later messages then grow the array instead of using slot
        ' 0.
        Dim oldSMScount As Integer = -1
        Dim arrSMSsplitstring() As String
        Dim arrSMSmessage() As String
        Dim arrSMSstatus As String
        Try

            For counta As Integer = 0 To UBound(arrSMSReadRaw1)
                arrSMSsplitstring = Split(arrSMSReadRaw1(counta), vbCr)
                ' A reply with no "CMGL" splits into one element, which means no messages: the
                ' port is closed and the read ends.
                If UBound(arrSMSReadRaw1) = 0 Then
                    Try
                        SMSSerialPort.Close()
                    Catch

                    End Try
                    log_add("SMS", "No received messages available")
                    Exit Sub

                End If

                ' For ": 3,1,,24", element 0 is ": 3" and element 1 "1". Mid from position 2 drops
                ' the colon, so the ID becomes "3".
                arrSMSmessage = Split(arrSMSsplitstring(0), ",")
                arrSMSstatus = CStr(0)
                If UBound(arrSMSmessage) >= 1 Then
                    arrSMSstatus = arrSMSmessage(1)
                End If

                SMSmessageID = ""
                SMSmessageID = clsGeneral.Mytrim(Mid(arrSMSmessage(0), 2))

                ' Only status 0 and 1 are decoded, and only when Val of the ID is positive.
                Select Case arrSMSstatus
                    Case "0", "1"
                        If Val(SMSmessageID) > 0 Then
                            If oldSMScount = -1 Then
                                oldSMScount = 0
                            Else
                                ReDim Preserve arrSMSReadMessage(UBound(arrSMSReadMessage) + 1)
                            End If
                            ' The PDU is the text after the first CR, trimmed by
                            ' clsGeneral.Mytrim.
                            arrSMSReadMessage(UBound(arrSMSReadMessage)) = DecodeSMSMessage(clsGeneral.Mytrim(arrSMSsplitstring(1)))
                            arrSMSReadMessage(UBound(arrSMSReadMessage)).strMessage = convert_from_GSM0338(arrSMSReadMessage(UBound(arrSMSReadMessage)).strMessage)

                            arrSMSReadMessage(UBound(arrSMSReadMessage)).strID = SMSmessageID
                            arrSMSReadMessage(UBound(arrSMSReadMessage)).strStatus = arrSMSstatus
                            ' An INT caller gets a leading "+"; an AREA caller is kept as decoded.
                            Select Case arrSMSReadMessage(UBound(arrSMSReadMessage)).strCallerTyp
                                Case "INT"
                                    arrSMSReadMessage(UBound(arrSMSReadMessage)).strCaller = "+" & arrSMSReadMessage(UBound(arrSMSReadMessage)).strCaller
                                Case "AREA"
                                    arrSMSReadMessage(UBound(arrSMSReadMessage)).strCaller = arrSMSReadMessage(UBound(arrSMSReadMessage)).strCaller
                            End Select
                        End If
                End Select

            Next
        Catch

        End Try
        ' Without a message of status 0 or 1 the placeholder slot is dropped, so nothing is deleted
        ' or journalled.
        If oldSMScount = -1 Then ReDim arrSMSReadMessage(-1)
        ' Every decoded message is deleted from the device with at+cmgd before any is journalled.
        log_add("SMS", CStr(UBound(arrSMSReadMessage) + 1) & " message(s) received")
        For counta As Integer = 0 To UBound(arrSMSReadMessage)
            SMSSerialPort.Write("at+cmgd=" & arrSMSReadMessage(counta).strID & vbCr)
            wait(0.5)

        Next
        Try
            SMSSerialPort.Close()
        Catch

        End Try


        SMSCount = 0
        ' Each message gets its own Try, so one failed lookup or Invoke skips only that message.
        For counta As Integer = 0 To UBound(arrSMSReadMessage)
            log_add("SMS", CStr(counta + 1) & " Message=" & arrSMSReadMessage(counta).strMessage & " Caller=" & arrSMSReadMessage(counta).strCaller & " Callertyp=" & arrSMSReadMessage(counta).strCallerTyp & " ID=" & arrSMSReadMessage(counta).strID & " Status=" & arrSMSReadMessage(counta).strStatus & " Date=" & arrSMSReadMessage(counta).strDate)

            Dim arrSMSMessSplit() As String = Split(Replace(arrSMSReadMessage(counta).strMessage, vbLf, ""), vbCr)
            Try
                tempJournalTag = New clsJournalTag
                tempJournalTag.JournalData = New clsJournalData
                Dim strippedNumber As New AllPhoneBooks.strucPhonebookData
                strippedNumber.Number = arrSMSReadMessage(counta).strCaller
                Dim searchbook As AllPhoneBooks.strucPhonebook = Nothing
                Books._Search(strippedNumber.Number, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, searchbook, "", False)

                ' Exactly one phone-book hit supplies number and name. Otherwise the caller
                ' number, prepared by prepare_number_incoming, is stored as an unnamed mobile.
                If searchbook.Data.Count = 1 Then
                    tempJournalTag.PhoneData = CType(searchbook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
                    tempJournalTag.JournalData.Number = tempJournalTag.PhoneData.Number
                    tempJournalTag.JournalData.Name = tempJournalTag.PhoneData.Name
                Else
                    tempJournalTag.PhoneData = New AllPhoneBooks.strucPhonebookData
                    tempJournalTag.PhoneData.Number = prepare_number_incoming(arrSMSReadMessage(counta).strCaller, True, False)
                    tempJournalTag.JournalData.Number = tempJournalTag.PhoneData.Number
                    tempJournalTag.JournalData.Name = ""
                    tempJournalTag.PhoneData.Attribute = AllPhoneBooks.enumAttribute.Mobile
                End If

                Select Case arrSMSReadMessage(counta).strStatus

                    Case "0"
                        tempJournalTag.JournalData.TypFine = enumJournalTypFine.SMSReceivedNew
                        tempJournalTag.JournalData.StatusID = enumJournalStatus.Undefined
                        tempJournalTag.JournalData.Status = JournalGetValue_Status(tempJournalTag.JournalData.TypFine, tempJournalTag.JournalData.StatusID)
                    Case Else
                        tempJournalTag.JournalData.TypFine = enumJournalTypFine.SMSReceivedRead
                        tempJournalTag.JournalData.StatusID = enumJournalStatus.Undefined
                        tempJournalTag.JournalData.Status = JournalGetValue_Status(tempJournalTag.JournalData.TypFine, tempJournalTag.JournalData.StatusID)
                End Select
                tempJournalTag.JournalData.TypFine = enumJournalTypFine.SMSReceivedNew
                tempJournalTag.JournalData.StatusID = enumJournalStatus.Undefined
                tempJournalTag.JournalData.Status = JournalGetValue_Status(tempJournalTag.JournalData.TypFine, tempJournalTag.JournalData.StatusID)

                tempJournalTag.JournalData.Device = gDevice.Device
                tempJournalTag.JournalData.ID = arrSMSReadMessage(counta).strID
                ' Prev_ID gets the status id as text, as SMS_Journal does.
                tempJournalTag.JournalData.Prev_ID = CStr(tempJournalTag.JournalData.StatusID)
                ' strDate is "20" plus twelve timestamp digits, giving the same 14-digit sortable
                ' form as DateOrder elsewhere.
                tempJournalTag.JournalData.DateOrder = arrSMSReadMessage(counta).strDate
                tempJournalTag.JournalData.JournalDate = CStr(clsGeneral.DateFromUnformatted(arrSMSReadMessage(counta).strDate))
                ' Duration carries the message text, as in SMS_Journal.
                tempJournalTag.JournalData.Duration = arrSMSReadMessage(counta).strMessage

                ' Invoke runs Journal_AddToGrid on the main window's thread and blocks until it
                ' returns.
                Dim secDelegate As New MainForm.JournalAddToGridDelegate(AddressOf Journal_AddToGrid)
                Dim args() As Object = {Nothing, tempJournalTag}
                MainWindow.Invoke(secDelegate, args)

            Catch

            End Try

        Next
    End Sub

    ''' <summary>
    ''' One decoded message: caller digits, caller type "INT" or "AREA", a 14-digit date string,
    ''' device storage index, and list status.
    ''' </summary>
    Public Structure structSMS
        Dim strCaller As String
        Dim strMessage As String
        Dim strDate As String
        Dim strID As String
        Dim strStatus As String
        Dim strCallerTyp As String
    End Structure

    ''' <summary>
    ''' Reads fields from fixed hex offsets of a received PDU. It skips the service-centre part and
    ''' the first-octet byte, reads the sender and its type, skips the protocol byte and reads the
    ''' coding byte. The timestamp comes next, then the user-data length and data. On any exception
    ''' it logs and returns the fields filled so far.
    ''' </summary>
    Public Function DecodeSMSMessage(ByVal strPDU As String) As structSMS

        ' Decodes a received SMS message in PDU format

        Dim i As Integer
        Dim lenA As Integer
        Dim start As Integer
        Dim encodeType As Long
        Dim tempOct As String = ""
        Dim strCaller As String = ""
        Dim strShortMessage As String = ""
        Dim strDateStamp As String = ""
        Dim strMessage As String = ""
        Dim TZTemp As String = ""
        Dim SMSlen As Integer = 0
        Dim Callertyp As String = ""
        Dim SMSreturner As structSMS
        Try
            ' The first byte counts the service-centre bytes; for "07" the loop below reads 6
            ' swapped pairs starting at position 5.
            lenA = clsGeneral.hex2dec(Left(strPDU, 2)) - 2

            ' Get Message centre details
            start = 5
            For i = start To start + lenA * 2 Step 2
                strShortMessage = strShortMessage & StrReverse(Mid(strPDU, i, 2))
            Next
            'Replace "F" that is used for padding in the PDU format to get even length of the phone number
            strShortMessage = Replace(strShortMessage, "F", "")

            ' Get the length of the Telephone number of the sender if the message
            start = i + 2
            ' The sender length counts digits; an odd count is rounded up to read the F-padded
            ' pair.
            lenA = clsGeneral.hex2dec(Mid(strPDU, start, 2))

            If Not lenA Mod 2 = 0 Then
                lenA = lenA + 1
            End If

            ' The type byte's bit 64 chooses "AREA"; otherwise the caller is "INT".
            start = start + 2
            ' Get the nuber of sender
            If (clsGeneral.hex2dec(Mid(strPDU, start, 2)) And 64) <> 0 Then
                Callertyp = "AREA"
            Else
                Callertyp = "INT"
            End If

            start = start + 2

            ' For 12 hex digits this reads 6 swapped pairs. The F padding is then removed, so
            ' "947111F2" becomes "4917112".
            For i = start To start + lenA - 1 Step 2

                strCaller = strCaller & StrReverse(Mid(strPDU, i, 2))
            Next
            'Replace "F" that is used for padding in the PDU format to get even length of the phone number
            strCaller = Replace(strCaller, "F", "")


            'Get encoding type
            start = i + 2
            ' Position i + 2 skips the protocol byte; bit value 2 of the coding byte selects
            ' 8-bit, anything else 7-bit.
            encodeType = clsGeneral.hex2dec(Mid(strPDU, start, 2))

            If (encodeType And 2) <> 0 Then
                SMSlen = 8
            Else
                SMSlen = 7
            End If

            ' Get the SMSC timestamp
            start = start + 2
            ' Seven swapped pairs, 14 digits: year, month, day, hour, minute, second and zone, two
            ' digits each.
            For i = start To start + 12 Step 2
                strDateStamp = strDateStamp & StrReverse(Mid(strPDU, i, 2))
            Next

            ' TimeZone
            TZTemp = Mid(strDateStamp, 13, 2)
            ' The zone digits are cut off and "20" is put in front, giving yyyyMMddHHmmss.
            strDateStamp = "20" & Mid(strDateStamp, 1, 12)

            ' FirstContents
            start = i
            lenA = clsGeneral.hex2dec(Mid(strPDU, start, 2))
            ' Takes lenA octets of user data; Mid returns fewer when the PDU ends first.
            tempOct = clsGeneral.hex2String(Mid(strPDU, start + 2, lenA * 2))

            Select Case SMSlen
                Case 7
                    strMessage = sevenBit2eightBit(tempOct)

                Case 8
                    strMessage = tempOct

            End Select

            SMSreturner.strMessage = strMessage

            Try

                ' Cuts the text to the length byte, which removes the trailing Chr(0) that
                ' unpacking can add.
                SMSreturner.strMessage = Left(strMessage, lenA)

            Catch

            End Try

            SMSreturner.strCaller = strCaller

            SMSreturner.strDate = strDateStamp
            SMSreturner.strCallerTyp = Callertyp
            start = start

        Catch ex As Exception
            Try

                log_add("SMS", "Error while decoding SMS-message. Exception: " & ex.Message)
            Catch

            End Try
        End Try
        Return SMSreturner

    End Function


    ''' <summary>
    ''' Reads bytes one at a time until Read returns -1, appending each to SMSreceiveDataSum. Any
    ''' "OK" in the buffer, in any case, sets baudOK and waitexit, and does so again for every later
    ''' byte until the buffer is cleared. A read error ends the loop quietly.
    ''' </summary>
    Private Sub MySMSReadTimer_Elapsed() Handles MySMSReadTimer.Elapsed

        If SMSReadingNow Then Exit Sub
        SMSReadingNow = True
        Try

            Do While SMSSerialPort.Read(1) <> -1
                SMSreceiveData = Chr(SMSSerialPort.InputStream(0))
                SMSreceiveDataSum = SMSreceiveDataSum & SMSreceiveData
                ' Matches anywhere in the buffer, so any reply text that contains those two
                ' letters together counts as an acknowledgement.
                If InStr(UCase(SMSreceiveDataSum), "OK") > 0 Then
                    baudOK = True
                    waitexit = True

                End If
            Loop
        Catch ex As Exception

        End Try
        ' The guard is released even after a read exception, so the next tick can read again.
        SMSReadingNow = False
    End Sub

    ''' <summary>
    ''' Each tick of the periodic timer runs a full SMSReadLocal, with exceptions swallowed.
    ''' </summary>
    Private Sub MySMSReadSerialMessages_Elapsed() Handles MySMSReadSerialMessages.Elapsed
        Try
            SMSReadLocal()

        Catch

        End Try

    End Sub

#End Region


#End Region

End Module
