' Handles a set of MainForm events: buddy cell clicks, toolbar and tray menu items, a status-bar
' connection popup, recording and sending of unified messages, and a timer that polls a command
' file and the workstation lock state. Sending walks the ';'-separated recipient text in
' PhoneRichtTextTo and resolves each entry through Books._Search. It writes one row per recipient
' into a single communication grid and marks each row as a success or a failure. The tray dial
' path needs its calls in order: SecondTimer records the foreground window, the tray menu's Popup
' freezes that handle, and Tray_Dial brings it back before running the hotkey dial handler. Most
' handlers swallow exceptions, so failures show only through grid state or the log.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Net.Mail
Imports System.Threading
Imports System.Net.Sockets
Imports System.Math
Imports DirectX.Capture
Imports CustomPanelControl

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index selects the cell in CellPanelList whose picture was pressed. The cell's Tag becomes
    ''' the context buddy, and the buddy is marked as a single buddy coming from a field rather than
    ''' a group. The screen position of the click is stored for later popups. A left click then runs
    ''' the buddy info item, and a right click is passed on to the cell panel's own MouseDown
    ''' handler.
    ''' </summary>
    Private Sub CellPicInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles CellPicInfo.MouseDown
        Try
            Dim objCell As CustomPanel = CellPanelList.Item(Index)
            Me.BuddyContextBuddy = objCell.Tag
            Me.BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.FIELD
            Me.BuddyContextisagroup = False
            ' e.Location is relative to the cell, so it is converted to screen coordinates before
            ' it is stored.
            Buddies.LastMouseClickPosition = objCell.PointToScreen(e.Location)
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    PerformItemClick(Buddylist_Info)
                Case Windows.Forms.MouseButtons.Right
                    CellPanelList_MouseDown(CellPanelList, e, Index)
            End Select
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Hovering the info picture gives the same enter and leave behaviour as the diversion picture
    ''' of the same cell.
    ''' </summary>
    Private Sub CellPicInfo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicInfo.MouseEnter
        CellPicDiversion_MouseEnter(sender, e, Index)
    End Sub
    Private Sub CellPicInfo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicInfo.MouseLeave
        CellPicDiversion_MouseLeave(sender, e, Index)
    End Sub

    Private Sub Test_timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Test_timer1.Tick

    End Sub

    ''' <summary>
    ''' Only the settings split button is handled. It opens the properties window and preselects the
    ''' node tagged "COMMUNICATION", with a wait cursor shown while that runs.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case ToolStrip2SplitButtonSettings.Name
                    Me.Cursor = Cursors.WaitCursor
                    Me.Cursor = Cursors.WaitCursor
                    OpenPropertiesWindow()
                    PropertiesWindow.SelectNodeWithTag("COMMUNICATION")
                    Me.Cursor = Cursors.Arrow
            End Select
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Opens a new connection info popup on a right click while no login window is shown, or on a
    ''' left click within the rightmost 50 pixels of the status item. For example, on an item 200
    ''' pixels wide, a left click at X = 160 opens it and a left click at X = 100 does not.
    ''' </summary>
    Private Sub StatusConnect_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusConnect.MouseDown
        Try

            If (isLoginWindow() = False And e.Button = Windows.Forms.MouseButtons.Right) Or (e.Button = Windows.Forms.MouseButtons.Left And e.X > (StatusConnect.Width - 50)) Then
                ' Any previous popup is closed and disposed, each step in its own Try, so a popup
                ' that is already disposed or missing does not stop the new one from being
                ' created.
                Try : ConnectionInfoWindow.Close() : Catch excpexp1 As Exception : End Try
                Try

                    If Not (ConnectionInfoWindow Is Nothing) Then
                        ConnectionInfoWindow.Dispose()
                    End If
                Catch excpexp As Exception

                End Try
                ConnectionInfoWindow = New ConnectionInfoForm
                ' e.X is relative to StatusConnect, so the item's left bound is added to get
                ' StatusStrip coordinates before converting to screen coordinates.
                ConnectionInfoWindow.Location = StatusStrip1.PointToScreen(New Point(e.X + StatusConnect.Bounds.Left, e.Y))
                ConnectionInfoWindow.Opacity = 99
                ConnectionInfoWindow.SmoothVisibility.ChangeVisibilty(ConnectionInfoWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.Hide)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs SpeechDataLoad on the worker thread. Any exception is swallowed here, so the worker
    ''' completes without reporting an error.
    ''' </summary>
    Private Sub SpeechRecognitionBackGroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SpeechRecognitionBackGroundWorker.DoWork
        Try

            SpeechDataLoad()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Switches on the sender's name, so the three message-type radio buttons can share this logic.
    ''' Callback disables both the text box and the recording toolbar, text enables only the text
    ''' box, and voice enables only the recording toolbar.
    ''' </summary>
    Private Sub NewUMradCallback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewUMradCallback.Click
        Select Case sender.name
            Case NewUMradCallback.Name
                NewUMText.Enabled = False
                NewUMToolStrip.Enabled = False
            Case NewUMradText.Name
                NewUMText.Enabled = True
                NewUMToolStrip.Enabled = False
            Case NewUMradVoice.Name
                NewUMText.Enabled = False
                NewUMToolStrip.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Record first stops any greeting recording and playback, passing limits of 5 and 20 to
    ''' WaitForResponse. It then takes only the first ';'-separated recipient and asks the session
    ''' to record a voice message for that recipient's number.
    ''' </summary>
    Private Sub NewUMToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles NewUMToolStrip.ItemClicked
        Dim phoneNbook As AllPhoneBooks.strucPhonebook = Nothing
        Dim phoneData As AllPhoneBooks.strucPhonebookData = Nothing
        Dim number As String

        Try
            Select Case e.ClickedItem.Name
                Case NewUMTSI_Record.Name
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.PlayGreeting, ""), 20)
                    Dim splitting() As String = PhoneRichtTextTo.Text.Split(";")
                    Dim rawnumber As String = splitting(0)

                    ' A phonebook name match is replaced by the number of the entry's Data(1). A
                    ' field-name match, or any other result, keeps the typed text as the number.
                    Select Case Books._Search(rawnumber, True, False, AllPhoneBooks.enumAnalysis.NameNumber, phoneNbook, "", False)

                        Case AllPhoneBooks.enumAnalysisResult.sofieldname
                            number = rawnumber

                        Case AllPhoneBooks.enumAnalysisResult.soname_list
                            phoneData = phoneNbook.Data(1)
                            number = phoneData.Number

                        Case Else
                            number = rawnumber
                    End Select
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "0/0/0", enumStreaming.Send_Greeting_Msg, enumgreetings_voice.RecordVoiceMsg, number), 5)
                Case NewUMTSI_Stop.Name
                    ' Stop is sent only while the session is playing or recording, so a stop
                    ' request is never issued for an idle session.
                    Select Case goTSAPI.UMSessionState
                        Case AllCommunications.enumCommSubTyp.UM_SessionStartPlay, AllCommunications.enumCommSubTyp.UM_SessionStartRecord
                            goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "1/1/1", enumStreaming.Send_Greeting_Msg, enumgreetings.StopPlay, ""), 5)
                    End Select
                Case NewUMTSI_Play.Name
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "1/1/1", enumStreaming.Send_Greeting_Msg, enumgreetings.PlayRecord, ""), 5)
            End Select
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Sends the composed unified message to each ';'-separated recipient. The first recipient that
    ''' resolves to a non-empty number creates one UMMessage communication, and every later
    ''' recipient adds a row to that communication's grid. For each row, cell 5 stays True and cell
    ''' 0 shows an error image unless the send succeeds. When the loop ends, the communication tab
    ''' is clicked to bring it forward.
    ''' </summary>
    Private Sub PhoneControlToolStrip_SendUM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_SendUM.Click
        Dim flagNewCOmF As Boolean
        Dim phoneNbook As New AllPhoneBooks.strucPhonebook
        Dim rIndex As Integer
        Dim msgText As String = ""
        Dim msgTextType As Integer = 0
        Dim seperator As String = New String(vbNullChar, 32)
        Dim msgSeperator As String = New String(vbNullChar, 4)
        Dim cLength As String
        Dim msg As String
        Dim myCommunication As AllCommunications.clsCommunication = Nothing
        Dim myPhoneData As AllPhoneBooks.strucPhonebookData = Nothing
        Dim splitNumber() As String = PhoneRichtTextTo.Text.Split(";")
        Dim telNumber As String
        ' The type byte placed in the message is 1 for callback and 0 for text. Voice leaves the
        ' type at 0 because voice messages are not sent through this byte.
        If NewUMradCallback.Checked = True Then msgTextType = 1
        If NewUMradText.Checked = True Then msgTextType = 0

        MainWindow.Cursor = Cursors.WaitCursor

        Try
            ' The text is adapted, trimmed, terminated with Chr(4), then padded with NULs to at
            ' least 41 characters. For example, "Hi" becomes "Hi", Chr(4) and 38 NULs. PadRight
            ' never shortens, so text longer than 40 characters gives a longer block.
            msgText = clsGeneral.AdaptCharacter(NewUMText.Text, 0)
            msgText = Trim(msgText) & Chr(4)
            msgText = msgText.PadRight(41, Chr(0))
        Catch
        End Try
        For i As Integer = 0 To UBound(splitNumber)
            Try

                Dim Phonedatatmp As New AllPhoneBooks.strucPhonebookData
                Dim numbertmp As String = ""
                telNumber = splitNumber(i).Trim

                ' Blank entries, for example from a trailing ';', are skipped without creating any
                ' row.
                If telNumber.Length > 0 Then
                    Select Case Books._Search(telNumber, True, False, AllPhoneBooks.enumAnalysis.NameNumber, phoneNbook, "", False)
                        Case AllPhoneBooks.enumAnalysisResult.sofieldname
                            numbertmp = telNumber
                            Phonedatatmp.Number = telNumber

                        Case AllPhoneBooks.enumAnalysisResult.soname_list
                            Phonedatatmp = phoneNbook.Data(1)
                            numbertmp = Phonedatatmp.Number
                        Case Else
                            Phonedatatmp.Number = telNumber
                            numbertmp = telNumber
                    End Select

                    ' Exit Try skips this recipient but lets the loop continue with the next one.
                    If numbertmp.Length < 1 Then Exit Try
                    If flagNewCOmF = False Then
                        flagNewCOmF = True
                        myCommunication = New AllCommunications.clsCommunication
                        myCommunication.CommTyp = AllCommunications.enumCommTyp.UMMessage
                        If NewUMradCallback.Checked = True Then myCommunication.CommSubTyp = AllCommunications.enumCommSubTyp.UM_Callback
                        If NewUMradText.Checked = True Then myCommunication.CommSubTyp = AllCommunications.enumCommSubTyp.UM_Text
                        If NewUMradVoice.Checked = True Then myCommunication.CommSubTyp = AllCommunications.enumCommSubTyp.UM_Voice
                        Communications.AddCommunication(myCommunication)
                        myCommunication.SMSGrid.Visible = True
                    End If
                    ' A new Guid string is stored in cell 8, so every row carries its own
                    ' identifier even when the same number appears twice.
                    Dim g As Guid
                    g = Guid.NewGuid()
                    Dim buddy As String = g.ToString

                    rIndex = myCommunication.SMSGrid.Rows.Add(1)

                    myCommunication.SMSGrid.Rows(rIndex).Cells(2).Value = Phonedatatmp.Name
                    myCommunication.SMSGrid.Rows(rIndex).Cells(3).Value = Phonedatatmp.Number

                    myCommunication.SMSGrid.Rows(rIndex).Cells(5).Value = True
                    myCommunication.SMSGrid.Rows(rIndex).Cells(8).Value = buddy
                    myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = MainWindow.ImageListJournal24.Images("MAIL_SENDING")
                    myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value = arrRes(SettingsBS.resvar, 887) & "..."
                    myCommunication.SMSGrid.Rows(rIndex).Cells(0).ToolTipText = myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value
                    myCommunication.SMSGrid.Rows(rIndex).Cells(1).ToolTipText = myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value
                    myCommunication.Tab.Text = PhoneNewComboSelections(1)

                    If NewUMradVoice.Checked = True Then
                        myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = NewUMradVoice.Image

                        ' The failure code is reset before the request, so the check below
                        ' reflects only this send and not an earlier response.
                        goTSAPI.ResponseErr.UniversialFailure = 0
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "1/1/1", enumStreaming.Send_Greeting_Msg, enumgreetings_voice.SendVoiceMsg, numbertmp), 5)


                        If goTSAPI.ResponseErr.UniversialFailure = enumphoneerror.SUCCESS Then
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = NewUMradVoice.Image
                            myCommunication.SMSGrid.Rows(rIndex).Cells(7).Value = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).Value = False
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = MainWindow.ImageListJournal24.Images("MAIL_OK")
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).ToolTipText = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).ToolTipText = arrRes(SettingsBS.resvar, 612)
                        Else
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).Value = True
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = MainWindow.ImageListJournal24.Images("MAIL_ERROR")
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).ToolTipText = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).ToolTipText = arrRes(SettingsBS.resvar, 888)
                        End If

                    End If

                    If NewUMradText.Checked = True Or NewUMradCallback.Checked = True Then
                        myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = NewUMradText.Image

                        ' The frame is built as: separator padded with NULs to 32 characters, a
                        ' two-character length, the 4-character message separator, the device
                        ' padded to 12, the number padded to 12, the type byte and the padded
                        ' text. With a 4-character device and number and 41 characters of text,
                        ' the body is 4 + 12 + 12 + 1 + 41 = 70 characters, and its length is
                        ' encoded by dec2longstring.
                        seperator = clsGeneral.hex2String("2B 0C 02 89 3D 2A 4C") & New String(vbNullChar, 32 - 7)
                        msgSeperator = clsGeneral.hex2String("30 82 00 42")


                        ' Only numbers of at most four characters are sent this way. A longer
                        ' number leaves its row in the pending error state set above.
                        If Len(numbertmp) > 4 Then Exit Try
                        ' A device name longer than 12 characters makes the NUL count negative.
                        ' New String then throws, and the outer Catch skips this recipient.
                        msg = gDevice.Device & New String(vbNullChar, 12 - Len(gDevice.Device))
                        msg = msg & numbertmp & New String(vbNullChar, 12 - Len(numbertmp))
                        msg = msg & Chr(msgTextType)
                        msg = msg & msgText
                        msg = msgSeperator & msg
                        cLength = Strings.Left(clsGeneral.dec2longstring(Len(msg)), 2)

                        msg = seperator & cLength & msg

                        ' The raw frame goes out as a CSTA escape service request. The returned id
                        ' is registered with add_ID so the response can be matched later, and any
                        ' value above zero is treated as a successful send.
                        Dim retVal As Integer = clsTSAPI.cstaEscapeService(goTSAPI.ACShandle, goTSAPI.InvokeID, msg)
                        goTSAPI.add_ID(retVal, gDevice.Device, "cstaEscapeService-Message", "")

                        If retVal > 0 Then
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = NewUMradVoice.Image
                            myCommunication.SMSGrid.Rows(rIndex).Cells(7).Value = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).Value = False
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = MainWindow.ImageListJournal24.Images("MAIL_OK")
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).ToolTipText = arrRes(SettingsBS.resvar, 612)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).ToolTipText = arrRes(SettingsBS.resvar, 612)
                        Else
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).Value = True
                            myCommunication.SMSGrid.Rows(rIndex).Cells(5).ToolTipText = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).Value = MainWindow.ImageListJournal24.Images("MAIL_ERROR")
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).Value = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(1).ToolTipText = arrRes(SettingsBS.resvar, 888)
                            myCommunication.SMSGrid.Rows(rIndex).Cells(0).ToolTipText = arrRes(SettingsBS.resvar, 888)
                        End If


                        'Journal-> nur, wenn kein Fehler
                        If retVal > 0 Then
                            Select Case UCase(SettingsBS.strPBX)
                                Case "MDE"

                                Case Else
                                    Dim journalData As New modJournal.clsJournalData
                                    Dim JournalTag As New modJournal.clsJournalTag

                                    journalData.TypFine = enumJournalTypFine.TextSent
                                    journalData.Device = gDevice.Device
                                    journalData.Duration = NewUMText.Text
                                    journalData.Number = numbertmp
                                    journalData.UMMessText = NewUMText.Text
                                    journalData.UMintMessType = msgTextType
                                    journalData.StatusID = enumJournalStatus.Sent
                                    journalData.ID = -1
                                    journalData.Prev_ID = -1
                                    ' The yyyyMMddHHmmss format makes the order key sort
                                    ' chronologically as plain text.
                                    journalData.DateOrder = Format(Now, "yyyyMMddHHmmss")
                                    JournalTag.JournalData = journalData

                                    JournalTag.PhoneData = Phonedatatmp
                                    modJournal.Journal_AddToGrid(Nothing, JournalTag)
                            End Select
                        End If

                    End If


                    Try
                        Select Case UCase(SettingsBS.strPBX)
                            Case "MDE"

                            Case Else
                                ' The expression reads as (UMSessionState = UM_Ready) = False.
                                ' This means the greeting is stopped whenever the session is not
                                ' ready after each recipient, without waiting for a response.
                                If goTSAPI.UMSessionState = AllCommunications.enumCommSubTyp.UM_Ready = False Then goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, "")
                        End Select
                    Catch
                    End Try


                End If
                Exit Try

            Catch
            End Try
        Next

        If myCommunication IsNot Nothing Then myCommunication.Tab.PerformButtonClick()
        MainWindow.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Each tick reads SOLVOLIO.TXT from the roaming application data folder and runs one command
    ''' per line, with fields separated by commas. CREATENEWPROFILE needs at least 11 fields,
    ''' REQSMSSEND uses fields 2 and 3, and any other non-blank line is dialed as a number. A line
    ''' with too few fields throws inside its own Try, so only that line is skipped. The same tick
    ''' then polls the workstation lock state.
    ''' </summary>
    Private Sub AddInFileRead_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddInFileRead_timer.Tick
        Dim myFile1 As StreamReader = Nothing
        Dim myFile2 As StreamWriter = Nothing
        Dim myline As String = ""
        Dim strFilename As String = ""
        Dim strLine As String = ""
        Dim strFolder As String = ""
        Dim strSplit() As String
        Dim blFileIsRead As Boolean
        strFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\"
        strFilename = "SOLVOLIO.TXT"
        Try
            ' If the file does not exist the constructor throws, so nothing is read. The later
            ' Close then fails on Nothing, and that failure is swallowed too.
            myFile1 = New StreamReader(strFolder & strFilename, True)
            If myFile1 Is Nothing Then Exit Sub

            'Abarbeiten aller Keys:
            Do Until strLine Is Nothing
                Try
                    ' The initial "" lets the loop start. ReadLine returns Nothing at the end of
                    ' the file, which ends the loop.
                    strLine = myFile1.ReadLine()
                    If strLine IsNot Nothing Then
                        strSplit = Split(strLine, ",")
                        Select Case strSplit(0)
                            Case "CREATENEWPROFILE"
                                blFileIsRead = True
                                profile_createnewfromoutlook(strSplit(1), strSplit(2), strSplit(3), strSplit(4), strSplit(5), strSplit(6), strSplit(7), strSplit(8), strSplit(9), strSplit(10))
                            Case "REQHOTKEYDIAL"
                                blFileIsRead = True
                                Hotkey1_HotkeyPressed(Nothing, Nothing)
                            Case "REQSMSSEND"
                                blFileIsRead = True
                                Try
                                    Dim phoneData As New AllPhoneBooks.strucPhonebookData
                                    Try
                                        phoneData.Number = strSplit(2)
                                        phoneData.Attribute = AllPhoneBooks.enumAttribute.Mobile
                                        ' The SMS path drives the normal UI in order: set the
                                        ' recipient as a mobile number, choose SMS, open a new
                                        ' communication, fill in the text, then press Send.
                                        PhoneRichTextTo_SetData(Nothing, phoneData, False)
                                        Select_NewCommunicationType(enumNewCommType.SMS)
                                        Me.ToolStripSplitButtonCommunicationNew.PerformButtonClick()
                                        PhoneSMSText.Text = strSplit(3)
                                        Me.PhoneControlToolStrip_SendSMS.PerformClick()

                                    Catch ex As Exception
                                        log_add("SMS", "Could not send SMS to " & strSplit(2) & ": " & ex.Message)
                                    End Try

                                Catch excpexp As Exception
                                End Try
                            Case Else
                                ' Blank lines also set the flag, so a file that holds only empty
                                ' lines is still emptied.
                                blFileIsRead = True
                                If strLine.Trim.Length > 0 Then Phone_Command("DIAL", Nothing, prepare_number(strLine, Nothing), "", Nothing)
                        End Select
                    End If
                Catch
                End Try
            Loop

        Catch
        End Try

        'File löschen nach erfolgreichem lesen:
        Try
            myFile1.Close()
        Catch
        End Try

        Try
            If blFileIsRead = True Then
                ' A StreamWriter opened without append truncates the file. Writing "" therefore
                ' empties it, so processed commands do not run again on the next tick.
                myFile2 = New StreamWriter(strFolder & strFilename)
                myFile2.Write("")
                myFile2.Flush()
                myFile2.Close()
            End If
        Catch
        End Try

        Try
            ' The lock state is polled only while a socket client exists. Element 1 of the
            ' returned array is used as the locked flag.
            If Not oTCPConnection.SocketClient Is Nothing Then

                Dim lockState As Object = WSlock.WorkStationISLocked

                If gDevice IsNot Nothing Then
                    gDevice.isWorkstationLocked = CBool(lockState(1))


                    ' A change from the last seen state is logged and announced. On unlock, all
                    ' buddy special icons are refreshed.
                    If WSwaslocked <> lockState(1) Then

                        WSwaslocked = CBool(lockState(1))
                        log_add("INTERN", "Workstation locked = " & lockState(1))
                        WorkStationLockNotify(CBool(lockState(1)))
                        If lockState(1) = False Then Buddies.setAllBuddySpecialIcons()

                    End If
                End If
            End If

        Catch excpexp As Exception
            Try

                ' Exceptions are counted, and only the 16th consecutive one in a series is logged
                ' before the counter resets, which keeps a failing check from flooding the log
                ' every tick.
                WSlockErrorCounter = WSlockErrorCounter + 1
                If WSlockErrorCounter > 15 Then
                    log_add("INTERN", "Workstation Lock exception: " & excpexp.Message)
                    WSlockErrorCounter = 0
                End If
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' The Resolve item calls the phonebook resolve timer's handler directly, so resolving runs at
    ''' once instead of waiting for the timer.
    ''' </summary>
    Private Sub PhoneNewToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles PhoneNewToolStrip.ItemClicked
        Try
            Dim str As String = e.ClickedItem.Name
            Select Case str
                Case NewTSI_Resolve.Name
                    Me.Phonebook_resolve_timer_Tick(Nothing, Nothing)
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Exiting from the tray goes through the same close handler as the window's own close button.
    ''' </summary>
    Private Sub Tray_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tray_Exit.Click
        Try
            Me.WindowsClose_Click(Nothing, Nothing)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The current foreground window is recorded on every tick. ContextMenuSystemTray_Popup takes
    ''' this value as a snapshot when the tray menu opens.
    ''' </summary>
    Private Sub SecondTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondTimer.Tick
        Try
            globhwndForeground1 = GetForegroundWindow()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Brings the window saved when the tray menu opened back to the front, pumps events for 100,
    ''' then runs the dial hotkey handler with that window in front again. A failure to restore the
    ''' window does not stop the dial.
    ''' </summary>
    Private Sub Tray_Dial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tray_Dial.Click
        Try

            SetForegroundWindow(globhwndForeground2)
            BringWindowToTop(globhwndForeground2)
            clsGeneral.WaitEvents(100)
        Catch
        End Try
        Hotkey1_HotkeyPressed(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Freezes the last recorded foreground window. SecondTimer keeps overwriting
    ''' globhwndForeground1 while the menu is open, so the earlier value has to be kept here.
    ''' </summary>
    Private Sub ContextMenuSystemTray_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuSystemTray.Popup
        Me.globhwndForeground2 = globhwndForeground1
    End Sub
End Class
