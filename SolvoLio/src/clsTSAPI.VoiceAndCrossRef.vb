' Keeps the journal grid in step with unified-messaging events and drives the native TSAPI stream
' that produces such events. Journal_UM matches an incoming message event against existing grid
' rows by an ID prefix, then updates, removes or adds a row and may raise a tray balloon.
' OpenStream fills gDevice, opens the stream (with one retry after an abort), then starts the
' monitor-retry and read-buffer timers. AbortStream undoes this in reverse and zeroes dwACSHandle.
' The monitor cross-reference helpers share colMonXTable, which is keyed by cross-reference and
' searched by device.
Option Strict Off
Option Explicit On

Partial Public Class clsTSAPI

    ''' <summary>
    ''' Applies one message event to the journal grid. Every matching row is updated, or removed for
    ''' KILL; a new row is added and sorted in only when no row matched and the status is not KILL.
    ''' Errors in the grid part are swallowed by the outer Catch, so a failure partway leaves any
    ''' updates already made.
    ''' </summary>
    Private Sub Journal_UM(ByVal NewJournalData As clsJournalData, Optional ByVal NewJournalTag As clsJournalTag = Nothing)

        Dim Journaltag2 As clsJournalTag
        Dim JournalData2 As clsJournalData
        Dim strDate As Object
        Dim newDate As String
        Dim JournalUMID As String
        Dim UMID() As String
        Dim continue_ As Integer
        Dim rowNumber As Long
        Dim JournalGridView As DataGridView


        JournalUMID = ""
        continue_ = 0

        ' A supplied tag overrides the first argument, so callers holding only a tag can pass
        ' Nothing as the data.
        If Not NewJournalTag Is Nothing Then
            NewJournalData = NewJournalTag.JournalData
        End If

        Try

            ' The ID is cut down to a prefix for matching. Type 1 keeps the first three
            ' slash-separated parts and HEARD, STORED or SENTBACK keep two, so "a/b/c/d" gives
            ' "a/b/c" or "a/b". Any other message uses the whole ID, and so does an ID with
            ' fewer parts, where the index fails.
            If NewJournalData.UMintMessType = 1 Then
                UMID = Split(NewJournalData.UMID, "/")
                JournalUMID = UMID(0) & "/" & UMID(1) & "/" & UMID(2)
            ElseIf NewJournalData.UMStatus = "HEARD" Or NewJournalData.UMStatus = "STORED" Or NewJournalData.UMStatus = "SENTBACK" Then
                UMID = Split(NewJournalData.UMID, "/")
                JournalUMID = UMID(0) & "/" & UMID(1)
            Else
                JournalUMID = NewJournalData.UMID
            End If

        Catch ex As Exception
            JournalUMID = NewJournalData.UMID
        End Try

        Try

            JournalGridView = MainWindow.JournalGridView

            ' Walks from the last row to the first so that RemoveAt on a KILL does not shift rows
            ' that have not been visited yet.
            rowNumber = MainWindow.JournalGridView.RowCount - 1

            Do While rowNumber >= 0

                ' Each row's Tag is assumed to hold a clsJournalTag with data; any other Tag
                ' throws and ends the whole method through the outer Catch.
                Journaltag2 = CType(JournalGridView.Rows(rowNumber).Tag, clsJournalTag)
                JournalData2 = Journaltag2.JournalData

                'the ongoing call id is allways in the last place
                If Left(JournalGridView.Rows(rowNumber).Cells(12).Value.ToString, Len(JournalUMID)) = JournalUMID And InStr(JournalGridView.Rows(rowNumber).Cells(12).Value.ToString, "/") > 0 Then
                    ' Only this test trims the status. Column 12 is set to "-1" before the row is
                    ' removed.
                    If Trim(NewJournalData.UMStatus) = "KILL" Then
                        JournalGridView.Rows(rowNumber).Cells(12).Value = "-1"
                        JournalGridView.Rows.RemoveAt(rowNumber)
                        continue_ = -1
                    Else
                        Select Case NewJournalData.UMStatus
                            Case "HEARD", "STORED", "SENTBACK"


                                strDate = NewJournalData.UMDate
                                ' Right-pads the date with spaces to 23 characters, so a
                                ' 19-character date gets 4 spaces. A date longer than 23 gives a
                                ' negative count, which throws and ends the method.
                                newDate = strDate & (New String(Chr(32), (23 - Len(strDate))))

                                JournalData2.UMintMessType = NewJournalData.UMintMessType
                                JournalData2.JournalDate = newDate
                                JournalData2.Name = NewJournalData.Name


                                ' Column 9 shows the padded date and column 8 the name.
                                JournalGridView.Rows(rowNumber).Cells(9).Value = JournalData2.JournalDate
                                JournalGridView.Rows(rowNumber).Cells(8).Value = JournalData2.Name

                                'update status read
                                Select Case NewJournalData.UMintMessType
                                    ' HEARD and STORED share one value for callbacks, unlike voice
                                    ' and text, which keep them apart.
                                    Case 1
                                        Select Case NewJournalData.UMStatus
                                            Case "HEARD", "STORED"
                                                JournalData2.TypFine = enumJournalTypFine.CallBackRead
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                            Case "SENTBACK"
                                                JournalData2.TypFine = enumJournalTypFine.CallBackSentBack
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                        End Select
                                    Case 2
                                        Select Case NewJournalData.UMStatus
                                            Case "HEARD"
                                                JournalData2.TypFine = enumJournalTypFine.VoiceHeard
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                            Case "STORED"
                                                JournalData2.TypFine = enumJournalTypFine.VoiceStored
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                            Case "SENTBACK"
                                                JournalData2.TypFine = enumJournalTypFine.VoiceSendBack
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                        End Select
                                    Case 4
                                        Select Case NewJournalData.UMStatus
                                            Case "HEARD"
                                                JournalData2.TypFine = enumJournalTypFine.TextRead
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                            Case "STORED"
                                                JournalData2.TypFine = enumJournalTypFine.TextStored
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                            Case "SENTBACK"
                                                JournalData2.TypFine = enumJournalTypFine.TextSentBack
                                                NewJournalData.Status = JournalGetValue_Status(JournalData2.TypFine, JournalData2.StatusID)
                                                JournalGridView.Rows(rowNumber).Cells(16).Value = NewJournalData.Status

                                                JournalGridView.Rows(rowNumber).Cells(3).Value = CStr(JournalData2.TypFine)
                                                JournalGridView.Rows(rowNumber).Cells(2).Value = JournalGetPic_TypFine(JournalData2.TypFine, enumJournalStatus.Heard)

                                        End Select
                                End Select

                        End Select
                    End If
                    'if the ongoing call is found
                    continue_ = -1
                End If

                rowNumber -= 1
            Loop


            ' A single matched row is enough to stop here, whatever its status, so the add path
            ' below runs only for unseen IDs.
            If continue_ = -1 Then
                Exit Sub
            End If

            '************************************************
            'if this is a kill, we don't need to add anything
            '************************************************
            If NewJournalData.UMStatus = "KILL" Then

                ' A KILL for an ID with no row in the grid is dropped.
                Exit Sub
            End If

            '****************************************************
            'if the ongoing call is not found, then add a new call
            '****************************************************
            Dim UMJournalData As New clsJournalData
            ' The new tag wraps the new data object, and both go to Journal_AddToGrid together.
            Dim UMJournaltag As New clsJournalTag
            UMJournaltag.JournalData = UMJournalData

            strDate = NewJournalData.UMDate

            ' HEARD, STORED and SENTBACK pick the same TypFine values as the update path. Any
            ' other status, such as NEW, picks the type's New value. Only text messages (type 4)
            ' also copy the message text into Duration.
            Select Case NewJournalData.UMStatus

                Case "HEARD", "STORED", "SENTBACK"

                    strDate = NewJournalData.UMDate
                    newDate = strDate & (New String(Chr(32), (23 - Len(strDate))))

                    ' JournalDate is set again below from UMDate or blanked, so only Name from
                    ' this step outlasts it.
                    UMJournalData.JournalDate = newDate
                    UMJournalData.Name = NewJournalData.Name

                    Select Case NewJournalData.UMintMessType
                        Case 1
                            Select Case NewJournalData.UMStatus
                                Case "HEARD", "STORED"
                                    UMJournalData.TypFine = enumJournalTypFine.CallBackRead
                                Case "SENTBACK"
                                    UMJournalData.TypFine = enumJournalTypFine.CallBackSentBack
                            End Select
                        Case 2
                            Select Case NewJournalData.UMStatus
                                Case "HEARD"
                                    UMJournalData.TypFine = enumJournalTypFine.VoiceHeard
                                Case "STORED"
                                    UMJournalData.TypFine = enumJournalTypFine.VoiceStored
                                Case "SENTBACK"
                                    UMJournalData.TypFine = enumJournalTypFine.VoiceSendBack
                            End Select
                        Case 4
                            Select Case NewJournalData.UMStatus
                                Case "HEARD"
                                    UMJournalData.TypFine = enumJournalTypFine.TextRead
                                Case "STORED"
                                    UMJournalData.TypFine = enumJournalTypFine.TextStored
                                Case "SENTBACK"
                                    UMJournalData.TypFine = enumJournalTypFine.TextSentBack
                            End Select
                    End Select
                Case Else
                    Select Case NewJournalData.UMintMessType
                        Case 1
                            UMJournalData.TypFine = enumJournalTypFine.CallBackNew
                        Case 2
                            UMJournalData.TypFine = enumJournalTypFine.VoiceNew
                        Case 4
                            UMJournalData.TypFine = enumJournalTypFine.TextNew
                            UMJournalData.Duration = NewJournalData.UMMessText
                    End Select
            End Select

            UMJournalData.Device = gDevice.Device
            UMJournalData.Number = NewJournalData.Number
            UMJournalData.Name = NewJournalData.Name

            Try

            Catch ex As Exception

            End Try

            ' SENTBACK rows get an empty date and sort key. Other rows get UMDate as a 14-digit
            ' year-first string, so text order follows time order when sorting.
            If NewJournalData.UMStatus = "SENTBACK" Then
                UMJournalData.JournalDate = ""
                UMJournalData.DateOrder = ""
            Else
                UMJournalData.JournalDate = NewJournalData.UMDate
                UMJournalData.DateOrder = Format(NewJournalData.UMDate, "yyyyMMddHHmmss")
            End If

            ' ID and Prev_ID hold the full UMID, not the prefix used for matching.
            UMJournalData.ID = NewJournalData.UMID
            UMJournalData.Prev_ID = NewJournalData.UMID

            If NewJournalTag IsNot Nothing Then
                UMJournaltag.PhoneBook = NewJournalTag.PhoneBook
            End If
            Try
                ' Takes entry 1 of the tag's phonebook data. If there is no tag, or no such entry,
                ' the exception is swallowed and PhoneData stays unset.
                UMJournaltag.PhoneData = CType(NewJournalTag.PhoneBook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
            Catch
            End Try

            ' The row is added first and the whole grid is sorted afterwards, so the new row lands
            ' at its sorted place.
            Journal_AddToGrid(Nothing, UMJournaltag)

            Journal_SortNow(-1, -1, -1)
            ' Only NEW and SENTBACK events build balloon text: resource 1036, a space, then the
            ' name, or the number when the name is empty.
            Select Case NewJournalData.UMStatus
                Case "NEW", "SENTBACK"
                    MainWindow.NotifyIconMain.BalloonTipText = arrRes(SettingsBS.resvar, 1036) & " "

                    If UMJournalData.Name.Length > 0 Then
                        MainWindow.NotifyIconMain.BalloonTipText &= UMJournalData.Name
                    Else
                        MainWindow.NotifyIconMain.BalloonTipText &= UMJournalData.Number
                    End If

                    If SettingsBS.NotifyWindowvar = True Then
                        ' 86400000 ms is 24 hours. The balloon is shown, and the icon Tag set,
                        ' only when the notify-window setting is on; the text is set either way.
                        MainWindow.NotifyIconMain.ShowBalloonTip(86400000)

                        Dim cn As New clsBalloonInfo
                        cn.ID = UMJournalData.ID
                        cn.Name = UMJournalData.Name
                        cn.Number = UMJournalData.Number

                        ' The icon's Tag is replaced by a clsBalloonInfo holding this row's ID,
                        ' name and number, so it reflects the most recent notification.
                        MainWindow.NotifyIconMain.Tag = cn
                    End If

            End Select
            'set JournalGridView as blank
            JournalGridView = Nothing
        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Sends an escape-service request for this device and returns the value from
    ''' cstaEscapeService. If something throws before that call, 0 is returned.
    ''' </summary>
    Public Function VoiceRecording() As Integer 'VoiceRecording start
        Dim returnvar As Long
        'var declarations needed for info buffer
        Dim strinfobuffer As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim prefix As String = New String(Chr(0), 4)
        Dim strinvokeID As String
        Dim totalstring As String = ""
        Try
            totalstring = ""
            ' The fixed header and 25 zero characters come first in the final buffer, ahead of the
            ' length field.
            strinfobuffer = (clsGeneral.hex2String("2B 0C 02 89 3D 2A 55") & New String(Chr(0), 25)) 'first 7 bytes header + 25 bytes 0 placeholder
            prefix = clsGeneral.hex2String("30 82 00 0E") 'nwk escape service
            ' The device is null-padded to at least 12 characters; a longer device is not cut.
            totalstring &= gDevice.Device.PadRight(12, Chr(0))
            totalstring &= clsGeneral.hex2String("F023") 'Start voice recording (technically, stop on-media)
            totalstring = prefix & totalstring

            ' Two characters from dec2longstring of the payload length (prefix, device and code)
            ' sit between the header and the payload.
            strinvokeID = Left(clsGeneral.dec2longstring(Len(totalstring)), 2)

            totalstring = strinfobuffer & strinvokeID & totalstring


            ' InvokeID is a shared field, so this overwrites the value OpenStream left.
            InvokeID = 6
            returnvar = cstaEscapeService(CInt(ACShandle), InvokeID, totalstring)
            ' Records the call's return value under the device with a label naming the request,
            ' for later matching of the reply.
            add_ID(CStr(returnvar), gDevice.Device, "cstaEscapeService-ReqFunction", "")
        Catch
        End Try
        Return CInt(returnvar)
    End Function

    'these timers are used to control the reconnect logic to TSERVER

    Public Sub TestCallback(ByVal dwHandle As Long, ByRef CurComm As AllCommunications.clsCommunication, ByRef odevice As clsStrucDevice)
        ' NotSolicited is True, so the second Case below catches solicited events and does nothing
        ' with them.
        Dim NotSolicited As Boolean = True
        Dim pass As Boolean

        Try
            ' Server notification runs first, and its errors are swallowed so that analysis below
            ' still happens.
            Call NotifyPhoneEventToServer(CurComm, odevice)
        Catch
        End Try

        Select Case CurComm.CallData.SolicitedEvent
            Case False
                ' Only unsolicited events reach CallDataAnalyse, and it uses the stream handle
                ' dwACSHandle.
                Call CallDataAnalyse(dwACSHandle, CurComm, odevice)

            Case NotSolicited

        End Select
    End Sub


    Public Sub AbortStream()

        Try
            ' An enabled keep-alive timer means a license is held, so it is released before the
            ' stream goes away.
            If MDELicenseKeepAlive_Timer.Enabled Then 'if the MDElicense keep Alive is present..should not happen
                MDELicenseKeepAlive_Timer.Enabled = False
                'release the license
                MDELicenseRequest(P_LIC_REL_REQ, 0, "NOTSUPPLIED", 1)
                ' Pauses 300 ms between the release request and the abort.
                System.Threading.Thread.Sleep(300)
            End If
        Catch
        End Try


        Try
            ' Each step has its own Try, so a failed abort still stops the read timer and clears
            ' the handle.
            Dim lngresult As Integer = acsAbortStream(dwACSHandle, 0)
        Catch
        End Try
        Try
            timerReadBuffer.Stop()
        Catch
        End Try

        ' A zero handle marks that no stream is open.
        dwACSHandle = 0
    End Sub

    Public Sub OpenStream(Optional ByVal gotstrServerNameFull As String = "", Optional ByVal strUserName As String = "", Optional ByVal strPassword As String = "")
        Dim strApplicationName As String
        Dim strVersion As String = Space(16)
        Dim lngresult As Long
        Dim strServerName As String
        Dim strLoginID As String
        Dim strPasswd As String
        Dim strVendorInfo As String = Space(35) '32 possible

        ' With Resume Next, a failing line is skipped and execution goes on, so later steps can
        ' run on partial state.
        On Error Resume Next

        ' gDevice is rebuilt from settings before the protocol check, so H323 and SIP also get a
        ' fresh device object.
        gDevice = New clsStrucDevice
        gDevice.Device = SettingsBS.devicevar
        gDevice.TSAPIComputer = SettingsBS.servernamevar
        gDevice.Communications = Communications

        ' H323 and SIP leave here, after gDevice has already been replaced.
        Select Case protocolvar
            Case enumProtocol.H323, enumProtocol.SIP
                'no TSAPI for Rectstreekse IOS
                Exit Sub
            Case Else

        End Select

        load_TerminalTypes()

        ' InvokeID ends as 1; the 9999 is overwritten two lines down.
        InvokeID = 9999
        InvokeIDType = 1 'TYPE_NOT_RELEVANT exists but is not found
        Streamtype = 1
        level = 0
        InvokeID = 1 'NO_OUTSTANDING_INVOKE_ID exists but is not found

        strServerNameFull = gotstrServerNameFull
        ' A server name without "!" gets "!2555", so "pbx1" becomes "pbx1!2555" and is passed as
        ' the login ID.
        If InStr(strServerNameFull, "!") <= 0 Then
            strServerNameFull = strServerNameFull & "!2555"
        End If


        strServerName = clsGeneral.OnlyServer(strServerNameFull)
        ' Login, password, user, application and version strings are null-terminated for the
        ' native call.
        strLoginID = strServerNameFull & vbNullChar
        strPasswd = strPassword & vbNullChar
        strUserName = strUserName & vbNullChar

        strApplicationName = "BS" & vbNullChar
        strVersion = "TS1-2" & vbNullChar       'we need to tell this to avoid the latest release (TSAPI 3.x). this is a LUCENT thing
        ' Zero queue sizes and extra buffers are passed to acsOpenStream.
        sendQSize = 0
        recvQsize = 0
        sendExtraBufs = 0
        recvExtraBufs = 0

        SysStatus = enumSysStatus.SS_ENABLED

        On Error Resume Next

        ' Collections are cleared before the open, so earlier monitor data does not survive a
        ' reconnect.
        Call ClearCollections()

        lngresult = 0

        On Error Resume Next

        'some applications have problems to terminate the 'normal' non-lucent way
        'these applications create a license problem
        'we then get a -3 return from the acsOpenStream and we should follow a problematic way of terminating the session
        'the problem is that these particular applications did not free/disable monitors at application termination, see LCF question 00584
        'so we will disable all monitors and abort the stream
        'we should retry the open stream thereafter

        lngresult = acsOpenStream(dwACSHandle, InvokeIDType, InvokeID, Streamtype, strLoginID, strUserName, strPasswd, strApplicationName, level, strVersion, sendQSize, sendExtraBufs, recvQsize, recvExtraBufs, 0)

        '-3 are we already registered to the server? In this case, we are not on ACD it seems !!!!
        If lngresult = -3 Then
            'close the opened acstream for the exact computer
            For Each clsTSAPIRetrialTable As clsTSAPIRetrialTable In colTSAPIRetrialTable
                ' Aborts only the first retrial entry whose computer matches the server name,
                ' ignoring case. The open is retried once even when no entry matches.
                If UCase(clsTSAPIRetrialTable.strComputer) = UCase(strServerName) Then
                    lngresult = acsAbortStream(clsTSAPIRetrialTable.intLastACDHandle, 0)
                    Exit For
                End If
            Next
            ' A second -3 here counts as a failure in the test below.
            lngresult = acsOpenStream(dwACSHandle, InvokeIDType, InvokeID, Streamtype, strLoginID, strUserName, strPasswd, strApplicationName, level, strVersion, sendQSize, sendExtraBufs, recvQsize, recvExtraBufs, 0)
        End If

        ' On failure the method exits before any timer starts, leaving dwACSHandle as the open
        ' call set it.
        If lngresult < 0 Then
            log_add("TSAPI", "acsOpensStream failed on " & strServerNameFull & ", return=" & CStr(lngresult))
            Exit Sub
        End If


        'If result>0 then waiting response succeeded



        mytimerMonitorRetrial.Interval = 1000 * SettingsBS.intMonitorRetryPeriod
        ' The interval setting is in seconds and is multiplied by 1000 to give milliseconds.
        mytimerMonitorRetrial.Enabled = True
        mytimerMonitorRetrial.Start()

        ' Incoming data is polled every 200 ms from now on.
        timerReadBuffer.Interval = 200
        timerReadBuffer.Enabled = True
        timerReadBuffer.Start()


        Call WaitForResponse(lngresult, 5)
        strServer = strServerName
        ' The failure flag is reset before the version request, so the check below sees only
        ' failures reported after this point.
        ResponseErr.UniversialFailure = 0
        If Not gSuppressTSPIEscape Then
            lngresult = TSAPIVersionInformation()
        End If

        ' If the escape is suppressed, lngresult still holds the open result, and this waits on it
        ' a second time.
        Call WaitForResponse(lngresult, 5)

        'autodetect the PBX and set the default PBX accordingly
        'only if the current PBX setting done by the user is different
        'we will still try to detect the PBX type, even if we don't set it

        If ResponseErr.UniversialFailure = 0 Then
            If SettingsBS.strPBX <> "BP" Then
                SettingsBS.strPBX = "BP"
                write_ini(False)
            Else
                If SettingsBS.strPBX <> "MDE" Then
                    SettingsBS.strPBX = "MDE"
                    write_ini(False)
                End If
            End If
        End If

        ' Runs with whatever strPBX holds after the block above, including a value just written to
        ' the ini.
        Call SetPBXspecificParameters(SettingsBS.strPBX)



    End Sub

    ''' <summary>
    ''' Adds a monitor cross-reference for a device. colMonXTable is keyed by the cross-reference,
    ''' so a duplicate key throws; it is logged and the first entry stays. The add is not done under
    ''' the lock that get_moncrossref takes.
    ''' </summary>
    Public Sub add_moncrossref(ByVal moncrossref As String, ByVal device As String)
        Dim myMonXTable As New clsMonXTable
        myMonXTable.strDevice = device
        myMonXTable.strMonXRef = moncrossref

        Try
            colMonXTable.Add(myMonXTable, moncrossref)
        Catch ex As Exception
            Try
                log_add("TSAPI", "Exception in add_moncrossref: " & ex.Message & "   " & ex.StackTrace)
            Catch
            End Try
        End Try
    End Sub

    'this is for 511 message -agent TEXT CALL, reason is Error
    'we should no hangup the gui because of this
    Public Sub add_textinfo(ByVal strDevice As String, ByVal TextInfo As strucTextInfo)
        ' Copies the text and type into every entry for the device, not only the first. Errors are
        ' swallowed, and a device with no entry changes nothing.
        Dim myMonXTable As New clsMonXTable
        Try
            For Each myMonXTable In colMonXTable
                If myMonXTable.strDevice = strDevice Then
                    myMonXTable.strTextInfoText = TextInfo.strText
                    myMonXTable.intTextInfoType = TextInfo.intType
                End If
            Next
        Catch
        End Try
    End Sub
    'this is for 511 message -agent TEXT CALL, reason is Error
    'we should no hangup the gui because of this
    Public Function get_textinfo(ByVal strDevice As String) As strucTextInfo
        ' Returns the text info of the first entry for the device. With no match, the structure
        ' keeps its default values.
        Dim myMonXTable As New clsMonXTable
        Dim myTextInfo As strucTextInfo

        For Each myMonXTable In colMonXTable
            If myMonXTable.strDevice = strDevice Then
                myTextInfo.strText = myMonXTable.strTextInfoText
                myTextInfo.intType = myMonXTable.intTextInfoType
                Exit For
            End If
        Next
        get_textinfo = myTextInfo
    End Function

    ''' <summary>
    ''' Returns the cross-reference of the first entry for the device, or "" when none matches. The
    ''' scan runs under a lock on colMonXTable.
    ''' </summary>
    Public Function get_moncrossref(ByVal strDevice As String) As String
        Dim myMonXTable As New clsMonXTable

        get_moncrossref = ""
        SyncLock colMonXTable
            For Each myMonXTable In colMonXTable
                If myMonXTable.strDevice = strDevice Then
                    get_moncrossref = myMonXTable.strMonXRef
                    Exit For
                End If
            Next
        End SyncLock
    End Function
End Class
