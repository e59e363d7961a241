' Decodes one raw TSAPI message buffer, plus an optional private-data buffer, by reading fixed
' byte positions, and turns it into class state changes and TestCallback notifications. The main
' buffer's byte 5 gives the message class and byte 7 the message type; multi-byte numbers are
' reversed with Mirror before string2dec converts them. The private buffer is handled first, by
' its type (byte 7 minus 14), and updates license, version, unified-messaging, caller-name, PIN
' and device-type data. Several later branches read what that pass left in locals or class fields,
' such as strDisplay, intBPDeviceType and isMSU. After that come failures, confirmations (class
' 5), system status (class 6) and call events (class 4), which find or create the clsCommunication
' for a call ID, set its CallData states and pass it to TestCallback.
#Region " Imports "

Imports System.Threading
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports AllCommunications
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Imaging

Imports System.Reflection

#End Region

Partial Public Class clsTSAPI

#Region " TSAPIClient version high 3.4 "

    ''' <summary>
    ''' strBuffer is the main CSTA/ACS message and strBufferPrivate its private-data block, which
    ''' may be empty. The method returns nothing: results land in class fields, device objects and
    ''' communication collections, or are announced through TestCallback. Exceptions are caught and
    ''' logged, or dropped, and are not passed back to the caller.
    ''' </summary>
    Public Sub BufferAnalyse(ByVal strBuffer As String, ByVal strBufferPrivate As String)

        ' A blank communication handed to TestCallback by the status-style branches (forwarding,
        ' text info, failures), which do not refer to a real call. The event branch can later
        ' replace it with a found communication.
        Dim objNewCommunication As New clsCommunication
        Dim objActualCommunication As clsCommunication = Nothing
        Dim objPrevCommunication As clsCommunication = Nothing
        Dim objCommunication As clsCommunication = Nothing
        ' Collects message type, device, invoke ID, cross-reference and forwarding fields while
        ' the buffer is decoded. strComputer is set from strServer on entry.
        Dim strDevice As New strucCallData
        Dim objDevice As clsStrucDevice = Nothing
        Dim strReceivedDevice As String = ""
        Dim strCaller As String = ""
        ' Starts as an empty string and is only used as a prefix when the called number is read in
        ' event 9.
        Dim objMoreString As Object = ""
        ' Holds the event-cause byte of a delivered event (event 2). It decides whether a
        ' monitored call counts as a new call and is copied into CTI_EventCause.
        Dim analyseversioncode As enumEventCause = enumEventCause.EC_NONE

        Dim intBPDeviceType As Integer
        Dim intBPDeviceTypeVersion As Integer
        Dim intSendButton As Short
        Dim isMSU As Boolean
        Dim lngConnectionCallID As Integer
        Dim lngXRef As Integer
        Dim intSmsSwitch As Integer
        Dim lngExtenForwardedType As Short
        Dim intACSNakCause As Short
        Dim strDisplay As String
        Dim lngConnectionStart As Integer
        Dim lngCTIstate As Integer
        Dim intUMReason As Integer
        Dim intNakCause As Integer
        Dim strTemp As String
        Dim strErrorText As String
        Dim intForwardCount As Integer
        Dim strMoreString As String
        Dim intForwardType As Integer
        Dim cnt As Integer
        Dim objInvokeIDtable As clsInvokeIDTable
        Dim index As Integer
        Dim strReceivedLine As String
        Dim strLastRedirection As String
        Dim objMonXTable As clsMonXTable
        Dim strTransferDevice As String
        Dim objUMDevice As clsStrucDevice
        Dim strConnectionDevice As String
        Dim strPrivateDevice As String
        Dim lngInvokeID As Integer
        Dim lngLoginActionCode As Integer
        Dim lstartconnectionstart As Integer
        Dim strTestCallback As String
        Dim strName As String
        Dim strMessage As String
        Dim strXRef As String
        Dim strConnectionCallID As String
        Dim LinePrivate As Integer
        Dim intReason As Integer
        Dim intBLReason As Integer
        Dim strReplyerror As Object
        Dim objUMTextReq As clsUMTextReq
        Dim objCallData As AllCommunications.clsCallData
        Dim objUMCommunication As clsCommunication
        Dim objSMS As clsSMS
        Dim strDeviceSender As String
        Dim strSenderName As String
        Dim lngUMState As Long
        Dim dwNakID As Long
        Dim cnfcode As Integer
        Dim lngConfCode As Long
        Dim strPhoneName As String
        Dim strPin As String
        Dim lngCallingdevice_CallID As Long
        Dim intConfEvent As Integer
        Dim lngMakeCallID As Integer
        Dim strForwardSettings As String
        Dim strForwardTarget As String
        Dim completionactive As Integer
        Dim strCalledDevice As String
        Dim strInvokeCommand As String
        Dim lngCallState As Integer

        Try

            ' A running count of analysed buffers. Once it passes 1,000,000 it restarts at 0
            ' (1,000,001 becomes 0), so the Integer cannot overflow.
            getBufferAnalyse_count += 1
            If getBufferAnalyse_count > 1000000 Then getBufferAnalyse_count = 0

            ' The server name is carried in strDevice so that status strings built below can join
            ' it to the device with "$$".
            strDevice.strComputer = strServer
            strLastRedirection = ""
            strConnectionDevice = ""
            strPrivateDevice = ""
            ' A placeholder. It is replaced by 0 before any invoke-ID comparison, and by the real
            ' ID when the buffer is a confirmation.
            lngInvokeID = 9999999
            strDisplay = ""
            ' devindex is a class field that is reset for every buffer.
            devindex = 0

            Try
                ' Only the first 400 characters of each buffer are logged as hex. Logging errors
                ' never stop the parsing. Private type 115 (byte 7 is 115 + 14) carries the mailbox
                ' PIN, which is logged only masked further down.
                log_add("TSAPI", "Buffer:        " & clsGeneral.string2hex(Left$(strBuffer, 400)))
                If Len(strBufferPrivate) < 7 OrElse Asc(Mid$(strBufferPrivate, 7, 1)) - 14 <> 115 Then log_add("TSAPI", "PrivateBuffer: " & clsGeneral.string2hex(Left$(strBufferPrivate, 400)))
            Catch
            End Try

            ' Byte 7 holds the message type. The Select Case further down checks it first for the
            ' two universal-failure types, before the message class is looked at.
            lngCTIstate = Asc(Mid$(strBuffer, 7, 1))

            lngInvokeID = 0

            ' Byte 5 is the message class. Class 5 is a confirmation and carries the invoke ID of
            ' the request it answers in bytes 9 to 12.
            lngLoginActionCode = Asc(Mid$(strBuffer, 5, 1))

            If lngLoginActionCode = 5 Then

                ' The four invoke-ID bytes are reversed by Mirror and then converted by
                ' string2dec. The same four-byte pattern is used for every call ID and
                ' cross-reference in this method.
                lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))
                strDevice.dwInvokeIDTSAPI = lngInvokeID
                ' waitInvokeIDOK signals that the reply to the awaited request (waitInvokeID) has
                ' arrived. The same test is repeated at several exits, so the flag gets set
                ' whichever branch finishes the buffer.
                If lngInvokeID = waitInvokeID Then
                    waitInvokeIDOK = True
                End If
                ' A confirmation is a reply to this client's own request, so it is marked as
                ' solicited. Events further down set the flag back to False.
                strDevice.boolSolicitedEvent = True
            End If

            ' Private Data
            If Len(clsGeneral.Mytrim(strBufferPrivate)) > 0 Then
                LinePrivate = Asc(Mid$(strBufferPrivate, 7, 1))

                Debug.WriteLine(clsGeneral.string2hex(strBufferPrivate))

                ' The private-data type is byte 7 of the private buffer minus 14, so each Case
                ' value below is that difference, not the raw byte.
                Select Case Asc(Mid$(strBufferPrivate, 7, 1)) - 14

                    Case 0    'nka
                        Try
                            ' The first 38 characters form a header. receiveprivate, a class
                            ' field, keeps the rest, so offset 1 below is the first payload byte.
                            receiveprivate = Mid$(strBufferPrivate, 39)

                            ' Payload byte 1 is the reason code and byte 4 the number of licenses
                            ' used from this address. Both are stored in BPLicense before any
                            ' branch is taken.
                            intReason = Asc(Mid$(receiveprivate, 1, 1))
                            BPLicense.intNumberOfLocalUsedLicenses = Asc(Mid$(receiveprivate, 4, 1))
                            BPLicense.intReason = intReason

                            ' When more than one license is used locally, the license is released
                            ' and requested again, with a 300 ms pause that blocks this thread
                            ' between the two calls. The reason code is not evaluated on this
                            ' path.
                            If BPLicense.intNumberOfLocalUsedLicenses > 1 Then
                                MDELicenseRequest(P_LIC_REL_REQ, 0, "NOTSUPPLIED", 1)
                                System.Threading.Thread.Sleep(300)
                                MDELicenseRequest(P_LIC_GET_REQ, 0, "NOTSUPPLIED", 1)
                            Else

                                ' Reason 0 records the counts. Reasons 1, 2 and 3 set a reason
                                ' text and force a disconnect. Any other reason leaves
                                ' strReasonText as it was from an earlier message.
                                Select Case intReason
                                    Case 0 'NAK_OK
                                        BPLicense.intNumberOfFreeLicenses = Asc(Mid$(receiveprivate, 2, 1))
                                        ' The total is free plus byte 3. For example, byte 2 = 5
                                        ' and byte 3 = 3 gives 5 free out of 8 licenses.
                                        BPLicense.intNumberOfLicenses = BPLicense.intNumberOfFreeLicenses + Asc(Mid$(receiveprivate, 3, 1))

                                        BPLicense.strReasonText = "succeeded"
                                    Case 1 'NAK_NOFREE
                                        BPLicense.strReasonText = "NOFREELICENSE"
                                        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                                    Case 2 ' NAK_NOFREE_BUSY
                                        BPLicense.strReasonText = "NOFREELICENSE"
                                        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)

                                    Case 3
                                        BPLicense.strReasonText = "PARAMETER_ERROR"
                                        MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                                End Select
                            End If
                        Catch
                        End Try

                        ' Logging has its own Try, so the license summary is written even when the
                        ' parsing above failed partway through.
                        Try
                            log_add("SECURITY", ServerName & ": MDE-Licenses = " & CStr(BPLicense.intNumberOfLicenses) & ", MDE-Free Licenses = " & CStr(BPLicense.intNumberOfFreeLicenses) & " , MDE-LocalLicensePerIP = " & CStr(BPLicense.intNumberOfLocalUsedLicenses) & " , MDE-License NAK-reason = " & CStr(BPLicense.intReason) & " " & BPLicense.strReasonText)
                        Catch
                        End Try


                    Case 2
                        Try

                            ' The same 38-character header is removed as for type 0. Only the
                            ' reason byte is read here.
                            receiveprivate = Mid$(strBufferPrivate, 39)

                            intBLReason = Asc(Mid$(receiveprivate, 1, 1))
                            BPLicense.intReason = intBLReason

                            ' Reason 0 and reasons not listed cause no action. Reasons 2 and 3
                            ' force a disconnect. License counts are not updated, so the log below
                            ' shows the values kept from earlier messages.
                            Select Case intBLReason
                                Case 0 'NAK_OK Bl version

                                Case 2 ' NAK_NOFREE_BUSY
                                    BPLicense.strReasonText = "NOFREELICENSE"
                                    MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)

                                Case 3
                                    BPLicense.strReasonText = "PARAMETER_ERROR"
                                    MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                            End Select

                        Catch
                        End Try

                        Try

                            log_add("SECURITY", ServerName & ": MDE-Licenses = " & CStr(BPLicense.intNumberOfLicenses) & ", MDE-Free Licenses = " & CStr(BPLicense.intNumberOfFreeLicenses) & " , MDE-License NAK-reason = " & CStr(BPLicense.intReason) & " " & BPLicense.strReasonText)

                        Catch
                        End Try

                    Case 4

                    Case 52 ' nkb

                    Case 54

                        ' Text information for a device: a device number (4 characters at 39) and
                        ' a text type byte at 44. Offsets count from the start of receiveprivate
                        ' as held on entry, because it is not reassigned for this type.
                        Dim textinfo As New strucTextInfo

                        strConnectionDevice = clsGeneral.Mytrim(Mid$(receiveprivate, 39, 4))
                        textinfo.intType = Asc(Mid$(receiveprivate, 44, 1))

                        ' Type 0 carries up to 40 characters of text, types 1 to 7 carry 4
                        ' characters, and type 254 clears the text. For any other type strText
                        ' keeps its default and intSendButton stays 0.
                        Select Case textinfo.intType
                            Case 0
                                textinfo.strText = clsGeneral.Mytrim(Mid$(receiveprivate, 45, 40))
                                intSendButton = 1
                            Case 1, 2, 3, 4, 5, 6, 7
                                textinfo.strText = clsGeneral.Mytrim(Mid$(receiveprivate, 45, 4))
                                intSendButton = 1
                            Case 254  ' 0xFE
                                textinfo.strText = ""
                                intSendButton = 0
                        End Select

                        ' The text is stored per device by add_textinfo before the status update,
                        ' so whatever reacts to the update can read it.
                        add_textinfo(strConnectionDevice, textinfo)

                        ' The fields are set up as an unsolicited status update with call state
                        ' 101 for the device just read.
                        strDevice.boolSolicitedEvent = False
                        strDevice.strMessageType = "EVSTATUPD"
                        strDevice.strCallState = "101"
                        strDevice.strDevice = strConnectionDevice

                        strTestCallback = "EVSTATUPD," & strDevice.strDevice & "$$" & strDevice.strComputer & ",,101," _
                                            & intSendButton & ",27,0,,,"

                        TestCallback(dwACSHandle, objNewCommunication, objDevice)

                    Case 58

                        ' A 5-character device and a 16-character display text. strDisplay is
                        ' local, so only an event 2 (delivered) in this same buffer passes it to
                        ' CustomerIDCut.
                        strConnectionDevice = clsGeneral.Mytrim(Mid$(receiveprivate, 39, 5))
                        strDisplay = clsGeneral.Mytrim(Mid$(receiveprivate, 44, 16))

                    Case 68

                    Case 81

                        ' Removes the 38-character header from the current receiveprivate. The
                        ' device name is then characters 1 to 8, and the action byte sits at
                        ' offset P_LIC_REL_REQ.
                        receiveprivate = Mid$(receiveprivate, 39)

                        strName = clsGeneral.Mytrim(Mid$(receiveprivate, 1, 8))

                        Select Case Asc(Mid$(receiveprivate, P_LIC_REL_REQ, 1)) 'action
                            Case 1  'License error

                                ' strReplyerror starts False and is passed to errorGetString. A
                                ' message box appears only if the value is True after that call.
                                strReplyerror = False

                                intUMReason = Asc(Mid$(receiveprivate, 19, 1))
                                strErrorText = errorGetString(96, intUMReason, strReplyerror)

                                ' A failed unified-messaging request clears ImmediateAnswer on
                                ' goTAPI, but only when that object exists.
                                If goTAPI IsNot Nothing Then
                                    goTAPI.ImmediateAnswer = False
                                End If
                                log_add("TSAPI", "UM-error: " & strName & "/" & ServerName & " " & strErrorText)

                                If strReplyerror = True Then
                                    MsgBox("Unified Messaging Error: " & strErrorText)
                                End If

                            Case Else
                                ' Byte 18 equal to 6 marks an incoming text message, which is
                                ' matched against the pending text requests in colUMTextReqTable.
                                If Asc(Mid$(receiveprivate, 18, 1)) = 6 Then

                                    Dim objJournalData As New clsJournalData

                                    ' The 1-based Collection is walked from Count down to 1, so
                                    ' removing the current item with Remove(cnt) does not shift
                                    ' items that have not been visited yet.
                                    For cnt = colUMTextReqTable.Count To 1 Step -1
                                        objUMTextReq = colUMTextReqTable.Item(cnt)
                                        objJournalData.Status = getMessProperty(objUMTextReq.intMessProperty)
                                        ' A request matches when its invoke ID equals lngInvokeID.
                                        ' That holds the ID from bytes 9 to 12 for a confirmation
                                        ' and 0 otherwise.
                                        If lngInvokeID = objUMTextReq.intInvokeID Then
                                            Select Case getMessProperty(objUMTextReq.intMessProperty)
                                                Case "NEW"
                                                    objJournalData.TypFine = enumJournalTypFine.TextNew
                                                Case "SENTBACK"
                                                    objJournalData.TypFine = enumJournalTypFine.TextSentBack
                                                Case "FORWARDED"
                                                    objJournalData.TypFine = enumJournalTypFine.TextSent
                                            End Select
                                            ' The message text is up to 40 characters from offset
                                            ' 19, converted by AdaptCharacter in mode 0.
                                            strMessage = clsGeneral.Mytrim(Mid$(receiveprivate, 19, 40))
                                            strMessage = clsGeneral.AdaptCharacter(strMessage, 0)
                                            objUMDevice = getDevice(strName, ServerName)
                                            ' If the named device is not known, the whole method
                                            ' ends here. Later requests and the main-buffer events
                                            ' of this buffer are not processed.
                                            If objUMDevice Is Nothing Then
                                                Exit Sub
                                            End If
                                            ' Decides SMS forwarding: 0 means no SMS and -1 means
                                            ' send. For NotificationAfterCallNoResponse, CInt(Not
                                            ' isIPconnected) gives -1 when the device is not
                                            ' IP-connected (Not False is True, which is -1) and 0
                                            ' when it is.
                                            Select Case objUMDevice.Settings.intSMSNotification
                                                Case enumSMSNotification.AllCallsNoSMS
                                                    intSmsSwitch = 0
                                                Case enumSMSNotification.NotificationAfterCallNoResponse
                                                    intSmsSwitch = CInt(Not objUMDevice.isIPconnected)
                                                Case enumSMSNotification.AllCallsSMS
                                                    intSmsSwitch = -1
                                            End Select


                                            ' Without a mobile number no SMS can be sent, so the
                                            ' switch is forced to 0 whatever the notification
                                            ' setting says.
                                            If objUMDevice.Settings.strSMSMobile = "" Then
                                                intSmsSwitch = 0
                                            End If


                                            ' The journal entry takes the sender, name, time and
                                            ' UM ID from the stored request. The message text goes
                                            ' into the Duration field.
                                            objJournalData.Device = strName
                                            objJournalData.Number = objUMTextReq.strDeviceSender
                                            objJournalData.Name = objUMTextReq.strName
                                            objJournalData.JournalDate = ""
                                            objJournalData.JournalDate = objUMTextReq.strDateTime
                                            objJournalData.DateOrder = ""
                                            objJournalData.Status = ""
                                            objJournalData.Duration = strMessage
                                            objJournalData.ID = objUMTextReq.strUMID
                                            objJournalData.Prev_ID = objUMTextReq.strUMID
                                            ' Comma-separated journal update: the UM device name,
                                            ' the message after prepareToSend, five empty fields,
                                            ' then the UM ID.
                                            strTestCallback = "UMMESSJOURNALUPD," & strName & "," & clsGeneral.prepareToSend(strMessage) & ",,,,," & objUMTextReq.strUMID

                                            objUMCommunication = New clsCommunication
                                            objCallData = New AllCommunications.clsCallData
                                            objCallData.MessageType = "UMMESSJOURNALUPD"
                                            objCallData.MessageString = strTestCallback
                                            objCallData.SolicitedEvent = False
                                            ' The journal update is attached to gDevice and sent
                                            ' with it, not with the UM device the message belongs
                                            ' to.
                                            objUMCommunication.Device = gDevice.Device
                                            objUMCommunication.CallData = objCallData
                                            objUMCommunication.TabIndex = 999999
                                            TestCallback(dwACSHandle, objUMCommunication, gDevice)

                                            ' The SMS is built only when the switch is -1 (send),
                                            ' after the journal update has already gone out.
                                            If intSmsSwitch = -1 Then

                                                strMessage = clsGeneral.Mytrim(Mid$(receiveprivate, 19, 40))
                                                strMessage = clsGeneral.AdaptCharacter(strMessage, 0)

                                                strDeviceSender = objUMTextReq.strDeviceSender
                                                ' A sender no longer than intMaxDigitInternalNumber
                                                ' digits is treated as internal. If strOwnPublic is
                                                ' set, it is prefixed and the result is normalised,
                                                ' so "12" with own public "8000" becomes
                                                ' prepare_number_incoming("800012", False, True).
                                                If Len(strDeviceSender) <= objUMDevice.Settings.intMaxDigitInternalNumber Then
                                                    If objUMDevice.Settings.strOwnPublic = "" Then
                                                        strDeviceSender = objUMTextReq.strDeviceSender
                                                    Else
                                                        strDeviceSender = prepare_number_incoming(objUMDevice.Settings.strOwnPublic & strDeviceSender, False, True)
                                                    End If
                                                End If

                                                ' The sender name falls back from the device's own
                                                ' lookup, to the name stored with the request, to
                                                ' the literal "Caller".
                                                strSenderName = objUMDevice.findName(strDeviceSender, Me)
                                                If strSenderName = "" Then strSenderName = objUMTextReq.strName
                                                If strSenderName = "" Then strSenderName = "Caller"
                                                ' SMS layout: name and colon, a line break, the
                                                ' number, an empty line, then the message text.
                                                strMessage = strSenderName & ":" & vbCrLf & strDeviceSender & vbCrLf & vbCrLf & strMessage

                                                objSMS = New clsSMS
                                                objSMS.SMSIPClient = Nothing
                                                ' The timestamp is the local time formatted as
                                                ' yyyy-MM-dd HH:mm:ss.
                                                objSMS.SMSDate = Format(Now, "yyyy-MM-dd HH:mm:ss")
                                                objSMS.SMSPhonenumber = objUMDevice.Settings.strSMSMobile
                                                objSMS.SMSText = strMessage
                                                objSMS.SMSisLast = 0
                                                objSMS.SMSLogSTate = 1
                                                Try
                                                    ' Adding to colSMS is wrapped so that a failure
                                                    ' drops this SMS without stopping the loop.
                                                    colSMS.Add(objSMS)
                                                Catch
                                                End Try

                                                Try
                                                    ' The request is removed only on the SMS path. A
                                                    ' matched request that produced no SMS stays in
                                                    ' colUMTextReqTable.
                                                    colUMTextReqTable.Remove(cnt)
                                                Catch
                                                End Try

                                            End If

                                        End If

                                    Next cnt

                                End If

                        End Select

                    Case 82

                        ' Registration reply: the 38-character header is removed from the private
                        ' buffer itself, and the invoke ID comes from the main buffer.
                        receiveprivate = Mid$(strBufferPrivate, 39)

                        lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))

                        ' Collection.Item throws when the key is missing. That exception is caught
                        ' and logged by the outer handler, and the rest of the buffer is skipped.
                        objInvokeIDtable = colInvokeIDTable.Item(CStr(lngInvokeID))

                        ' An invoke entry with an empty device means there is nothing to update,
                        ' so the method ends.
                        If objInvokeIDtable.strDevice = "" Then
                            Exit Sub
                        End If

                        strConnectionDevice = objInvokeIDtable.strRegisteredDevice

                        ' Val reads the action character as text, so only the digit characters 1
                        ' to 9 give a nonzero value. Any other character, including a zero byte,
                        ' counts as success.
                        If Val(Mid$(receiveprivate, P_LIC_REL_REQ, 1)) = 0 Then 'Succeeded
                            gDevice.isUMRegistered = True
                        Else
                            gDevice.isUMRegistered = False
                        End If

                    Case 86

                        ' The session update applies only when the 12-character device at 39 of
                        ' receiveprivate (as held on entry) is gDevice.
                        If clsGeneral.Mytrim(Mid$(receiveprivate, 39, 12)) = gDevice.Device Then

                            ' The storage ID is byte 82 masked with ORIGINATEDEVENT. The call ID
                            ' is two bytes at 83 and 84.
                            dwVMStorageID = Asc(Mid$(receiveprivate, 82, 1)) And ORIGINATEDEVENT
                            lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 83, 2)))

                            lngUMState = Asc(Mid$(receiveprivate, 68, 1))
                            ' The previous session state is kept so the second Select Case can
                            ' tell that playback has just ended.
                            prevUMSessionState = UMSessionState

                            ' Maps the reported state onto UMSessionState. 0 gives 1; 1 gives 2
                            ' and 3 gives 3, except when the session is 0; 4 and 130 give 1; 5
                            ' gives 2; 129 gives 0. 128 and unlisted values leave the state
                            ' unchanged. For example, state 1 arriving while the session is 0
                            ' keeps it at 0.
                            Select Case lngUMState
                                Case 0
                                    If UMSessionState = 2 Then
                                    End If
                                    UMSessionState = 1
                                Case 1
                                    If UMSessionState <> 0 Then
                                        UMSessionState = 2
                                    End If
                                Case 3
                                    If UMSessionState <> 0 Then
                                        UMSessionState = 3
                                    End If

                                    ' Reaching state 3 enables the voice play and stop items in
                                    ' the journal context menu.
                                    MainWindow.CMS_Journal_VoicePlay.Enabled = True
                                    MainWindow.CMS_Journal_VoiceStop.Enabled = True

                                Case 4
                                    UMSessionState = 1
                                Case 5
                                    UMSessionState = 2
                                Case 128
                                Case 129
                                    UMSessionState = 0
                                Case 130
                                    UMSessionState = 1
                            End Select

                            ' Derives the recording and playback flags from the new session state.
                            ' State 0 clears both flags, state 3 marks a message as recorded, and
                            ' state 2 changes nothing.
                            Select Case UMSessionState
                                Case 0
                                    UMhavemessagerecorded = False
                                    UMplaymessagestarted = False
                                Case 1

                                    ' Dropping from 2 to 1 while playback was started stops the
                                    ' greeting stream and resets the session to 0. For example,
                                    ' prev 2, playing, report 4: the state goes to 1, then
                                    ' StopGreeting is called, then it becomes 0.
                                    If (prevUMSessionState = 2) And UMplaymessagestarted Then

                                        Call UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, "")

                                        UMSessionState = 0

                                    End If
                                    UMplaymessagestarted = False

                                Case 2
                                Case 3
                                    UMhavemessagerecorded = True
                            End Select

                            ' The main window's buttons are updated with the final state. The
                            ' properties window is updated only while it exists.
                            MainWindow.UM_SetMessageButtons(UMSessionState)

                            If PropertiesWindow IsNot Nothing Then
                                PropertiesWindow.UM_SetGreetingButtons(UMSessionState)
                            End If

                        End If

                    Case 87
                        ' The header is removed and the data then starts at offset P_LIC_REL_REQ
                        ' before the message record is handed on with ID 1.
                        receiveprivate = Mid$(strBufferPrivate, 39)

                        receiveprivate = Mid$(receiveprivate, P_LIC_REL_REQ)

                        Call event_Process_EricMessageDataRecord(1, receiveprivate)

                    Case 88

                        receiveprivate = Mid$(strBufferPrivate, 39)

                        ' Here the record ID is byte 29 of the payload, and the record data starts
                        ' at offset DONOTDISTURBCONFEVENT.
                        dwNakID = Asc(Mid$(receiveprivate, 29, 1))
                        receiveprivate = Mid$(receiveprivate, DONOTDISTURBCONFEVENT)

                        Call event_Process_EricMessageDataRecord(dwNakID, receiveprivate)

                    Case 96 'major version private data

                        ' Version fields in receiveprivate as held on entry: a 1-byte major
                        ' version at 40, 2-byte major, minor and service-pack values at 41, 43 and
                        ' 45, and a 4-byte build number at 47.
                        BPVersion.intBPMajorVersion = Asc(Mid$(receiveprivate, 40, 1))
                        BPVersion.intBLMajorVersion = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 41, 2)))
                        BPVersion.intBLMinorVersion = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 43, 2)))
                        BPVersion.intBLServicePack = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 45, 2)))
                        BPVersion.intBLBuildNumber = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 47, 4)))

                        log_add("TSAPI", ServerName & ": PBX Major Version:   " & CStr(BPVersion.intBPMajorVersion) & " , Blink Major Version: " & CStr(BPVersion.intBLMajorVersion) & " , Blink Minor Version: " & CStr(BPVersion.intBLMinorVersion) & " , Blink Service Pack:  " & CStr(BPVersion.intBLServicePack) & " , Blink Build Number:  " & CStr(BPVersion.intBLBuildNumber))

                    Case 101

                        ' Byte 39 is a confirm code. 0 carries license totals, 1 carries a NAK
                        ' reason, and any other value leaves BPLicense unchanged but is still
                        ' logged.
                        cnfcode = Asc(Mid$(receiveprivate, 39, 1))
                        Select Case cnfcode
                            Case 0 ' OK
                                ' Total and free counts are two bytes each, at 40 and 42, reversed
                                ' with Mirror before conversion.
                                BPLicense.intNumberOfLicenses = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 40, 2)))
                                BPLicense.intNumberOfFreeLicenses = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, 42, 2)))
                                BPLicense.intReason = 0
                                BPLicense.strReasonText = "succeeded"

                            Case 1 'NAK
                                BPLicense.intReason = Asc(Mid$(receiveprivate, 40, 1))
                                ' Asc looks only at the first character of the 2-character
                                ' substring, so only byte 41 becomes the license count here.
                                BPLicense.intNumberOfLicenses = Asc(Mid$(receiveprivate, 41, 2))

                                ' Reasons 100 to 104 get a text. Other NAK reasons keep the text
                                ' from an earlier message.
                                Select Case BPLicense.intReason
                                    Case 100
                                        BPLicense.strReasonText = "GENERAL"
                                    Case 101
                                        BPLicense.strReasonText = "NOFREELICENSE"
                                    Case 102
                                        BPLicense.strReasonText = "INVALIDLICID"
                                    Case 103
                                        BPLicense.strReasonText = "NOSWITCHAVAILABLE"
                                    Case 104
                                        BPLicense.strReasonText = "NOSWITCHSUPPORT"
                                End Select
                        End Select

                        ' Logged for every confirm code, so the log also shows stale values when
                        ' neither case matched.
                        log_add("SECURITY", ServerName & ": BP-Licenses = " & CStr(BPLicense.intNumberOfLicenses) & ", BP-Free Licenses = " & CStr(BPLicense.intNumberOfFreeLicenses) & " , BP-License NAK-reason = " & CStr(BPLicense.intReason) & " " & BPLicense.strReasonText)

                    Case 108

                        Try

                            ' Name update: after the header is removed, the device is characters 1
                            ' to 12 and the confirm code is at offset P_LIC_REL_REQ. Only code 0
                            ' is handled.
                            receiveprivate = Mid$(receiveprivate, 39)

                            strReceivedDevice = clsGeneral.Mytrim(Mid$(receiveprivate, 1, 12))

                            lngConfCode = Asc(Mid$(receiveprivate, P_LIC_REL_REQ, 1))

                            Select Case lngConfCode

                                Case 0
                                    ' The call ID is read at offset P_LIC_GET_REQ and looked up
                                    ' only among gDevice's communications. If nothing is found,
                                    ' the next line throws and the empty Catch drops the update.
                                    lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, P_LIC_GET_REQ, 4)))
                                    objActualCommunication = gDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)
                                    objActualCommunication.CallData.SolicitedEvent = False
                                    objActualCommunication.CallData.MessageType = "EVNAMEUPD"
                                    ' A name the call already has is not overwritten by the name
                                    ' from the switch.
                                    If objActualCommunication.UserData.PhoneData.Name.Length = 0 Then
                                        strPhoneName = Trim(Mid$(receiveprivate, 18, 20))
                                        strPhoneName = clsGeneral.AdaptCharacter(strPhoneName, 1)
                                        ' The name is converted to proper case. Commas, which
                                        ' separate the fields of the message strings in this
                                        ' method, become semicolons.
                                        strPhoneName = StrConv(strPhoneName, VbStrConv.ProperCase)
                                        strPhoneName = strPhoneName.Replace(",", ";")
                                        strPhoneName = strPhoneName.Trim

                                        ' The owning device is found again through the monitor
                                        ' cross-reference in bytes 9 to 12 of the main buffer. An
                                        ' unknown cross-reference throws and ends this update
                                        ' silently.
                                        lngXRef = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))
                                        strDevice.dwXRef = lngXRef
                                        objMonXTable = colMonXTable.Item(CStr(strDevice.dwXRef))
                                        strReceivedDevice = objMonXTable.strDevice

                                        ' The callback runs only when some name text is left after
                                        ' trimming.
                                        If strPhoneName.Length > 0 Then
                                            objActualCommunication.UserData.PhoneData.Name = strPhoneName
                                            objDevice = getDevice(strReceivedDevice, ServerName)
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                        End If
                                    End If
                            End Select
                        Catch
                        End Try

                    Case 109


                    Case 115

                        ' The subtype is byte 8 of receiveprivate before the header is removed.
                        ' Each subtype then removes the 38-character header itself.
                        Select Case Asc(Mid$(receiveprivate, 8, 1))

                            Case 2
                                receiveprivate = Mid$(receiveprivate, 39)

                                ' A 4-character PIN at offset 20. It is accepted only when the
                                ' action byte at P_LIC_REL_REQ is character 254.
                                strPin = clsGeneral.Mytrim(Mid$(receiveprivate, 20, 4))

                                If Mid$(receiveprivate, P_LIC_REL_REQ, 1) = Chr(254) Then

                                    ' The PIN is stored and the settings are saved with
                                    ' write_ini(False) only when the 16-character extension is
                                    ' this client's devicevar. The log line is written either way.
                                    If clsGeneral.Mytrim(Left(receiveprivate, 16)) = devicevar Then
                                        SettingsBS.strMailboxPassword = strPin
                                        write_ini(False)
                                    End If

                                    ' The PIN is masked with one asterisk per character, so the
                                    ' log shows only its length.
                                    log_add("TSAPI", "Read from BP: Extension=" & clsGeneral.Mytrim(Left(receiveprivate, 16)) & " Pin=" & New String("*"c, Len(strPin)))

                                End If

                            Case 3
                                ' Device type, type version and an MSU flag (byte 3 = 1). They
                                ' stay in locals until the MONITORCONFEVENT confirmation in this
                                ' same buffer copies them onto the device.
                                receiveprivate = Mid$(receiveprivate, 39)

                                If Len(receiveprivate) >= 1 Then
                                    intBPDeviceType = Asc(Mid$(receiveprivate, 1, 1))
                                    intBPDeviceTypeVersion = Asc(Mid$(receiveprivate, 2, 1))
                                    If Asc(Mid$(receiveprivate, 3, 1)) = 1 Then
                                        isMSU = True
                                    End If
                                Else
                                    log_add("TSAPI", "  Private Data missing in cstaMonitorConf: lenght=0 ---> master slave detection failed")
                                End If

                            Case 4 ' to find out if device is slave or master

                                receiveprivate = Mid$(receiveprivate, 39)
                                ' Marks slave calls: the 12-character device must be gDevice, the
                                ' action byte at P_LIC_REL_REQ must be 3, and the call ID comes
                                ' from offset P_LIC_GET_REQ.
                                If gDevice.Device = clsGeneral.Mytrim(Mid$(receiveprivate, 1, 12)) Then
                                    If Asc(Mid$(receiveprivate, P_LIC_REL_REQ, 1)) = 3 Then
                                        lngCallingdevice_CallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(receiveprivate, P_LIC_GET_REQ, 4)))

                                        If Asc(Mid$(receiveprivate, P_LIC_REL_REQ, 1)) = 3 Then
                                            For Each objCommunication In gDevice.Communications.colCommunications
                                                ' A communication is marked only if it has the same
                                                ' nonzero call ID and is not alerting. Its header is
                                                ' recoloured and invalidated so it is repainted.
                                                If objCommunication.CallData.CTI_CallID = lngCallingdevice_CallID And lngCallingdevice_CallID <> 0 And objCommunication.CallData.ConnectionState <> enumConnectionState.Alerting Then
                                                    objCommunication.CallData.isSlave = True
                                                    objCommunication.Header.BackColor = GUIColorChecked
                                                    CType(objCommunication.Header, Control).Invalidate()
                                                    objCommunication.Tab.Invalidate()
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                        End Select
                End Select
            End If

            ' The two universal-failure types are recognised from byte 7 alone and both end the
            ' method. All other types go on to the class dispatch.
            Select Case lngCTIstate
                Case 7 ' ACS_UNIVERSALFAILURE

                    Try
                        ' The failure cause is the two bytes at 9 and 10.
                        intNakCause = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 2)))

                        intACSNakCause = 0
                        If intNakCause >= 1000 Then
                            intACSNakCause = 920 'ASE_Invoke_ID_Unkonwn
                        End If

                        strTemp = ""

                        ' strTemp is empty here, so the logged text ends after the cause number
                        ' and the colon.
                        Dim strError As String = ServerName & " ACSUniversal Error " & CStr(intNakCause) & ": " & strTemp

                        log_add("TSAPI", strError)

                        ' Causes 12 and 13 are only logged. Any other cause clears the
                        ' collections, starts a retrial, and marks the whole connection as down.
                        Select Case intNakCause
                            Case 12, 13
                                'do nothing
                            Case Else
                                log_add("TSAPI", "TSAPI-object of " & ServerName & " has been reset. ACSHandle=0")
                                ClearCollections()

                                ' The retrial is given the current handle before it is set to 0,
                                ' so the order of these two steps matters.
                                Call TSAPI_retrial(ServerName, dwACSHandle)

                                dwACSHandle = 0
                                ConnectInfo.TSAPIconnected = False
                                ConnectInfo.AllConnected = False
                                MainWindow.checkConnectInfo()
                        End Select

                    Catch error_gen As Exception
                        log_add("TSAPI", "Exception in BufferAnalyse/ACS_UNIVERSALFAILURE: " & error_gen.Message & "  " & error_gen.StackTrace)
                    End Try
                    Exit Sub


                Case CSTA_UNIVERSALFAILURE

                    Try

                        Debug.WriteLine(WaitforInvokeID & "-----" & clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4))))

                        If WaitforInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4))) Then

                        End If

                        ' A CSTA failure holds a two-byte cause at offset P_LIC_GET_REQ and the
                        ' invoke ID of the failed request in bytes 9 to 12. Both are stored in
                        ' ResponseErr.
                        intNakCause = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 2)))

                        lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))
                        ResponseErr.UniversialFailure = intNakCause
                        ResponseErr.InvokeID = lngInvokeID
                        ' A failed request that matches the pending deflect clears
                        ' threadDeflectCallID.
                        If lngInvokeID = threadDeflectCallID Then threadDeflectCallID = 0

                        ' A missing invoke entry throws here. The local Catch logs it and the
                        ' method ends without setting waitInvokeIDOK.
                        objInvokeIDtable = colInvokeIDTable.Item(CStr(lngInvokeID))
                        ' The early exit for an empty device also skips setting waitInvokeIDOK at
                        ' the end of this branch.
                        If objInvokeIDtable.strDevice = "" Then
                            Exit Sub
                        End If
                        strDevice.strDevice = objInvokeIDtable.strDevice
                        strInvokeCommand = objInvokeIDtable.strCommand
                        ' When a monitor request failed, monitor_retrial is started for that
                        ' device.
                        If strInvokeCommand = "cstaMonitorDevice" Then
                            monitor_retrial(objInvokeIDtable.strDevice)
                        End If

                        ' Universalerror turns the cause into text for the log line, which names
                        ' the failed command and device.
                        strTemp = Universalerror(intNakCause)
                        log_add("TSAPI", "Universal Error " & CStr(intNakCause) & " " & objInvokeIDtable.strCommand & " " & strDevice.strDevice & "/" & ServerName & ": " & strTemp)

                        strTestCallback = "UNIVERSALFAILURE," & CStr(lngInvokeID)
                        strDevice.intUniversialError = intNakCause
                        strDevice.strMessageType = "UNIVERSALFAILURE"
                        TestCallback(dwACSHandle, objNewCommunication, objDevice)

                        ' Even a failed reply ends the wait for the awaited invoke ID.
                        If lngInvokeID = waitInvokeID Then
                            waitInvokeIDOK = True
                        End If
                    Catch error_gen As Exception
                        log_add("TSAPI", "Exception in BufferAnalyse/CSTA_UNIVERSALFAILURE: " & error_gen.Message & "  " & error_gen.StackTrace)
                    End Try

                    Exit Sub

            End Select

            ' At this point lngInvokeID holds the confirmation ID from bytes 9 to 12, the ID read
            ' for private type 82, or 0 for any other buffer.
            If lngInvokeID = waitInvokeID Then ' special case
                waitInvokeIDOK = True
            End If

            ' Dispatch on the message class in byte 5: 2 is the stream-open confirmation, 5 a
            ' service confirmation, 6 a system status and 4 a call event.
            Select Case Asc(Mid$(strBuffer, 5, 1))

                Case 2 'init cnf

                    ' The open-stream confirmation completes any wait on its invoke ID.
                    ' openstreamOK = -1 (True) and TSAPIconnected report the open stream.
                    lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))
                    If lngInvokeID = waitInvokeID Then
                        waitInvokeIDOK = True
                    End If

                    openstreamOK = -1
                    ConnectInfo.TSAPIconnected = True
                    MainWindow.checkConnectInfo()

                    Exit Sub


                Case 5

                    ' The invoke ID identifies the request this confirmation answers.
                    ' colInvokeIDTable gives the device and command that were recorded when it was
                    ' sent.
                    lngInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))
                    strConnectionCallID = CStr(lngInvokeID)

                    ' A missing key throws to the outer handler, which logs it. An entry with an
                    ' empty device ends the method.
                    objInvokeIDtable = colInvokeIDTable.Item(CStr(lngInvokeID))
                    If objInvokeIDtable.strDevice = "" Then
                        Exit Sub
                    End If
                    strConnectionDevice = objInvokeIDtable.strDevice


                    ' getDevice may return Nothing. Several confirmation types below use objDevice
                    ' without checking it.
                    objDevice = getDevice(strConnectionDevice, ServerName)

                    intConfEvent = Asc(Mid$(strBuffer, 7, 1))

                    ' The confirmation type is byte 7 of the main buffer, compared with named
                    ' constants and plain numbers.
                    Select Case Asc(Mid$(strBuffer, 7, 1))

                        Case MONITORCONFEVENT

                            Try

                                ' The monitor cross-reference at offset P_LIC_GET_REQ is recorded
                                ' against the device. The event branch later uses it to find the
                                ' device for each event.
                                lngXRef = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))

                                strXRef = CStr(lngXRef)

                                add_moncrossref(strXRef, strConnectionDevice)

                                strDevice.strDevice = strConnectionDevice
                                Try
                                    strDevice.dwXRef = CLng(Val(strXRef))
                                Catch
                                End Try

                                Try
                                    ' A successful monitor ends any pending monitor retrial for
                                    ' the device. If no retrial entry exists, the exception from
                                    ' Remove is ignored.
                                    colMonRetrialTable.Remove(strConnectionDevice)
                                Catch
                                End Try

                                strTestCallback = "MONITORDEVICECONFIRM," & strConnectionDevice & "," & strXRef
                                TestCallback(dwACSHandle, objNewCommunication, objDevice)


                                Try
                                    ' The values from private type 115 subtype 3 are applied. If
                                    ' that private block was not in this buffer, they are 0, 0 and
                                    ' False.
                                    If objDevice IsNot Nothing Then
                                        objDevice.BPDevicetype = intBPDeviceType
                                        objDevice.BPDevicetypeVersion = intBPDeviceTypeVersion
                                        objDevice.isMSU = isMSU

                                        ' Only the configured device becomes gDevice. Its buttons
                                        ' are refreshed and the volume menu is set up for the
                                        ' protocol.
                                        If SettingsBS.devicevar = objDevice.Device Then

                                            gDevice = objDevice

                                            ButtonEnabledCheck(Communications.GetSelected())
                                            ButtonEnabledWrite(Communications.GetSelected())

                                            Try
                                                Select Case protocolvar
                                                    Case enumProtocol.SPI100VE2IP, enumProtocol.SPI100VEIP, enumProtocol.SPI100VEISDN, enumProtocol.SPI100VETEL

                                                        MainWindow.StatusVolumeSelect.DropDownItems.Item(0).Visible = True
                                                        MainWindow.StatusVolumeSelect.DropDownItems.Item(1).Visible = True


                                                    Case enumProtocol.Ericsson

                                                        ' The device type minus P_LIC_KA_REQ selects the
                                                        ' volume handling. Types in the first list leave the
                                                        ' controls as they are, the second list hides all
                                                        ' volume controls, and other types enable the volume
                                                        ' menu item.
                                                        Select Case gDevice.BPDevicetype - P_LIC_KA_REQ

                                                            Case 2, 7, 37, 41

                                                            Case 0, 5, 31, 32, 33, 34, 35, 39, 44, 45, 46, 47

                                                                MainWindow.View_VolumeVisible.Checked = False

                                                                MainWindow.View_VolumeVisible.Enabled = False
                                                                MainWindow.StatusVolumeSelect.Visible = False
                                                                MainWindow.StatusVolumeUp.Visible = False
                                                                MainWindow.StatusVolumeDown.Visible = False

                                                            Case Else
                                                                MainWindow.View_VolumeVisible.Enabled = True

                                                        End Select

                                                        ' For this protocol the first volume menu item is
                                                        ' shown and the second hidden, whatever the device
                                                        ' type.
                                                        MainWindow.StatusVolumeSelect.DropDownItems.Item(0).Visible = True
                                                        MainWindow.StatusVolumeSelect.DropDownItems.Item(1).Visible = False

                                                End Select

                                            Catch
                                            End Try
                                        End If


                                    End If
                                Catch
                                End Try

                                ' The devices named INFO and CIL (any letter case) stop here,
                                ' before the PBX guess and the snapshot.
                                If UCase(strConnectionDevice) = "INFO" Then Exit Sub
                                If UCase(strConnectionDevice) = "CIL" Then Exit Sub

                                Try
                                    ' A device name starting with N16 sets strPBX to "MDE". Names
                                    ' shorter than 3 characters throw in Substring, and that
                                    ' exception is ignored.
                                    If strConnectionDevice.Substring(0, 3).ToUpper = "N16" Then
                                        SettingsBS.strPBX = "MDE"
                                    End If
                                Catch
                                End Try

                                ' The snapshot is requested for the configured device, not for the
                                ' device whose monitor was just confirmed.
                                Call SnapshotDevice(SettingsBS.devicevar)

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/MONITORCONFEVENT" & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try
                            Exit Sub

                        Case MONITORSTOPCONFEVENT

                            Try

                                If UCase(strConnectionDevice) = "CIL" Then
                                End If

                                ' The cross-reference is looked up before it is removed, so
                                ' get_moncrossref still finds it.
                                lngXRef = get_moncrossref(strConnectionDevice)
                                log_add("TSAPI", "Monitor of device " & strConnectionDevice & " has been stopped")

                                Try
                                    colMonXTable.Remove(CStr(lngXRef))
                                Catch
                                End Try

                                objDevice = getDevice(strConnectionDevice, ServerName)

                                ' The stopped device's cached registration, call state and
                                ' forwarding state are reset, so they are not used until new data
                                ' arrives.
                                objDevice.isUMRegistered = False
                                objDevice.isCallStateValid = False
                                objDevice.strSimpleCallState = ""
                                objDevice.isForwardStateValid = 0
                                objDevice.strForwardTarget = ""
                                objDevice.strForwardState = "00000"

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/MONITORSTOPCONFEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Exit Sub

                        Case SNAPSHOTCONFEVENT

                            Try

                                ' Connection records in a snapshot confirmation are searched from
                                ' position 21 onward.
                                lstartconnectionstart = 21

                                strDevice.strDevice = strConnectionDevice

                                strReceivedDevice = Trim(strConnectionDevice)
                                lngConnectionStart = getnewconnectionstart(lstartconnectionstart, strBuffer)

                                ' The call count, at offset P_LIC_REL_REQ, and the first
                                ' connection position go to CreateSnapShotStates, which builds the
                                ' device's call states from the buffer.
                                CreateSnapShotStates(strReceivedDevice, lngConnectionStart, clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_REL_REQ, 4))), strBuffer)

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/SNAPSHOTCONFEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Exit Sub


                        Case 24, 14

                            Try

                                ' Confirmation of a call this client started: the new call's ID is
                                ' at offset P_LIC_GET_REQ.
                                lngMakeCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))

                                ' This searches the class-level Communications, not the device's.
                                ' A call that is already known is left untouched.
                                objActualCommunication = Communications.Find(lngMakeCallID, enumLookUpBase.CTI_CallID)


                                If objActualCommunication Is Nothing Then
                                    objActualCommunication = New clsCommunication

                                    objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                    Communications.AddCommunication(objActualCommunication)

                                    ' strReceivedDevice is still empty at this point unless
                                    ' private type 108 filled it.
                                    objActualCommunication.Device = strReceivedDevice
                                    objActualCommunication.Computer = ServerName

                                    objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                    objActualCommunication.CallData.SolicitedEvent = False

                                    objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                    objActualCommunication.CallData.CTI_CallID = lngMakeCallID
                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        .ConnectionState = enumConnectionState.Initiate
                                        .ConnectionSubState = enumConnectionSubState.NONE
                                        .CTI_CallState = enumCallStates.Initiate
                                        .IamTheCaller = True
                                        ' The caller is the last number dialled, with the access
                                        ' code cut. LastDialedNumber is cleared afterwards, so a
                                        ' later call does not pick it up again.
                                        .CTI_Caller = prepare_cutaccesscode(Communications.LastDialedNumber, False, "")
                                        Communications.LastDialedNumber = ""
                                        TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                    End With
                                End If

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/MAKCALLCONFEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try
                            Exit Sub

                        Case 18 ' pickup

                            Try

                                For line_no = 0 To 2
                                    If objDevice.PhoneStates(line_no).ConnectionState = 6 Then
                                        Exit For
                                    End If
                                Next

                                If line_no > 2 Then
                                    Exit Sub
                                End If

                                ' The found line gets the pending pickup call ID, is marked as the
                                ' calling side and gets ConnectionState 3.
                                objDevice.PhoneStates(line_no).CallID = pickupcallID
                                objDevice.PhoneStates(line_no).IamTheCaller = 1
                                objDevice.PhoneStates(line_no).ConnectionState = 3
                                objDevice.PhoneStates(line_no).ID = lngInvokeID

                                ' pickupcallID is reset and ispickedup set to -1 (True). Event 9
                                ' then keeps the caller flag already set instead of working it out
                                ' again.
                                pickupcallID = -9999
                                ispickedup = -1

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/PICKUPEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Exit Sub

                        Case CSTA_SET_FWD_CONF

                            Try
                                ' A forwarding-set confirmation only triggers a callback. The
                                ' forwarding state itself arrives by forwarding query or
                                ' forwarding event.
                                strTestCallback = "FORWARDINGDEVICECONFIRM," & CStr(lngInvokeID)


                                TestCallback(dwACSHandle, objNewCommunication, objDevice)

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/CSTA_SET_FWD_CONF: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Exit Sub

                        Case 16 ' deflect

                            Try
                                ' A successful deflect clears the pending deflect marker when the
                                ' invoke ID matches.
                                If lngInvokeID = threadDeflectCallID Then
                                    threadDeflectCallID = 0
                                End If
                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/ACS_UNIVERSALFAILURE: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try
                            Exit Sub

                        Case FORWARDINGCONFEVENT

                            Try
                                strReceivedDevice = Trim(strConnectionDevice)
                                ' The entry count is at offset P_LIC_GET_REQ, capped at
                                ' FORWARDINGCONFEVENT. Both loops run from 0 to the count
                                ' inclusive, so count + 1 entries are read.
                                intForwardCount = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))

                                If intForwardCount > FORWARDINGCONFEVENT Then intForwardCount = FORWARDINGCONFEVENT
                                intSendButton = 0

                                For index = 0 To intForwardCount
                                    ' Entry i starts at P_LIC_REL_REQ + i * LOGGEDONEVENT with its
                                    ' type byte. Its on/off byte is at 21 + i * LOGGEDONEVENT, and
                                    ' a nonzero byte means active.
                                    intForwardType = Asc(Mid$(strBuffer, P_LIC_REL_REQ + (index * LOGGEDONEVENT), 1))

                                    Select Case intForwardType
                                        Case 0
                                            If Mid$(strBuffer, 21 + (index * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                intSendButton = 1
                                            Else
                                                intSendButton = 0
                                            End If
                                            ' The first loop stops at the first type-0 entry and
                                            ' takes its on/off flag as intSendButton. If there is
                                            ' no type-0 entry, the flag stays 0.
                                            Exit For
                                    End Select
                                Next index


                                intForwardCount = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))

                                If intForwardCount > FORWARDINGCONFEVENT Then intForwardCount = FORWARDINGCONFEVENT


                                lngExtenForwardedType = 0
                                ' Seven characters, one per forwarding flag. Types 1 to 6 set
                                ' positions 4 to 7, and type 0 sets position 1 for its first
                                ' active entry.
                                strForwardSettings = "0000000"
                                strForwardTarget = ""
                                For cnt = 0 To intForwardCount
                                    intForwardType = Asc(Mid$(strBuffer, P_LIC_REL_REQ + (cnt * LOGGEDONEVENT), 1))

                                    Select Case intForwardType

                                        Case 0
                                            ' Only the first active type-0 entry is taken. Its
                                            ' target is read from 18 + i * LOGGEDONEVENT, while
                                            ' the other types read theirs from 22 + i *
                                            ' LOGGEDONEVENT.
                                            If lngExtenForwardedType = 0 Then
                                                If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                    lngExtenForwardedType = -1
                                                    Mid$(strForwardSettings, 1, 1) = "1"

                                                    If Len(clsGeneral.Mytrim(Mid$(strBuffer, 18 + cnt * LOGGEDONEVENT, MAKECALLCONFEVENT))) > 0 Then
                                                        strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 18 + cnt * LOGGEDONEVENT, MAKECALLCONFEVENT))
                                                    End If

                                                Else
                                                    If Len(clsGeneral.Mytrim(Mid$(strBuffer, 18, MAKECALLCONFEVENT))) = 0 Then
                                                        Mid$(strForwardSettings, 1, 1) = "0"
                                                    End If
                                                End If
                                            End If

                                        ' Type 1 switches positions 4 and 5 together, and type 2
                                        ' positions 6 and 7. Types 3 to 6 each switch a single
                                        ' position.
                                        Case 1
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then

                                                Mid$(strForwardSettings, 4, 1) = "1"
                                                Mid$(strForwardSettings, 5, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else

                                                Mid$(strForwardSettings, 4, 1) = "0"
                                                Mid$(strForwardSettings, 5, 1) = "0"

                                            End If


                                        ' For every active entry the target is overwritten, so the
                                        ' last active entry in the list sets strForwardTarget.
                                        Case 2
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                Mid$(strForwardSettings, 6, 1) = "1"
                                                Mid$(strForwardSettings, 7, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else

                                                Mid$(strForwardSettings, 6, 1) = "0"
                                                Mid$(strForwardSettings, 7, 1) = "0"
                                            End If
                                        ' For example, a single active type-3 entry with target
                                        ' 200 gives "0001000" and target "200".
                                        Case 3
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                Mid$(strForwardSettings, 4, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else
                                                Mid$(strForwardSettings, 4, 1) = "0"
                                            End If
                                        Case 4
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                Mid$(strForwardSettings, 5, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else
                                                Mid$(strForwardSettings, 5, 1) = "0"
                                            End If
                                        Case 5
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                Mid$(strForwardSettings, 6, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else
                                                Mid$(strForwardSettings, 6, 0) = "1" ' ivm OXE
                                            End If
                                        Case 6
                                            If Mid$(strBuffer, 21 + (cnt * LOGGEDONEVENT), 1) <> Chr(0) Then
                                                Mid$(strForwardSettings, 7, 1) = "1"
                                                strForwardTarget = clsGeneral.Mytrim(Mid$(strBuffer, 22 + (cnt * LOGGEDONEVENT), MAKECALLCONFEVENT))
                                            Else
                                                Mid$(strForwardSettings, 7, 1) = "0"
                                            End If

                                    End Select
                                Next cnt


                                strTestCallback = "FORWARDQUERYCONFIRM," & CStr(lngInvokeID)
                                ' The decoded settings are kept in strDevice. The forwarding
                                ' confirmation and the status update below both pass through
                                ' TestCallback.
                                strDevice.strForwardingSettings = strForwardSettings
                                strDevice.strForwardingTarget = strForwardTarget

                                TestCallback(dwACSHandle, objNewCommunication, objDevice)

                                strDevice.dwInvokeIDTSAPI = 0
                                strDevice.dwXRef = get_moncrossref(strReceivedDevice)
                                strDevice.strDevice = strReceivedDevice
                                strDevice.strMessageType = "EVSTATUPD"
                                strDevice.boolSolicitedEvent = False

                                ' Val of the first settings character gives the status flag, so
                                ' "1" means forwarding to a target is on.
                                intSendButton = CShort(Val(Left(strDevice.strForwardingSettings, 1)))

                                strTestCallback = "EVSTATUPD," & strReceivedDevice & "$$" & strDevice.strComputer & ",,100," & intSendButton & ",27,0,,,"

                                TestCallback(dwACSHandle, objNewCommunication, objDevice)

                                ' Caching the state on the device and setting isForwardStateValid
                                ' lets later code use it without another query. A forwarding event
                                ' resets the flag.
                                objDevice.strForwardState = strDevice.strForwardingSettings
                                objDevice.strForwardTarget = strDevice.strForwardingTarget
                                objDevice.isForwardStateValid = True

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/FORWARDINGCONFEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Exit Sub


                        Case AGENTSTATECONFEVENT

                            ' A blank communication with message type EVACDUPD carries the agent
                            ' state to TestCallback.
                            objPrevCommunication = New clsCommunication
                            With objPrevCommunication
                                .CallData.MessageType = "EVACDUPD"
                                .CommTyp = enumCommTyp.Phone_CTI
                            End With

                            ' State byte at offset P_LIC_GET_REQ: 1 is logged off, 2 ready, 0 not
                            ' ready and 4 work ready. Other values keep the previous ACD state.
                            Select Case Val(Asc(Mid$(strBuffer, P_LIC_GET_REQ, 1)))
                                Case 1
                                    objDevice.ACDData.State = enumACDState.LoggedOff

                                Case 2
                                    objDevice.ACDData.State = enumACDState.Ready

                                Case 0
                                    objDevice.ACDData.State = enumACDState.NotReady

                                Case 4
                                    objDevice.ACDData.State = enumACDState.WorkReady
                            End Select

                            ' The group number comes from receiveprivate after the 38-character
                            ' header is removed.
                            receiveprivate = Mid$(receiveprivate, 39)

                            ' The group is the low nibble of payload byte 1 plus 16 times the low
                            ' nibble of byte 2. For example, &H03 and &H02 give 3 + 2 * 16 = 35.
                            objDevice.ACDData.Group = CStr((CLng(Val(Asc(Mid$(receiveprivate, 1, 1)))) And &HF) + (CLng(Val(Asc(Mid$(receiveprivate, 2, 1)))) And &HF) * 16)

                            With objPrevCommunication
                                .CallData.MessageString = "EVACDUPD," & objDevice.Device & ",," & CStr(objDevice.ACDData.State) & "," & objDevice.ACDData.Group
                                TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                            End With

                        Case Else

                            Try

                                Debug.WriteLine(WaitforInvokeID & "-----" & clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4))))

                                If WaitforInvokeID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4))) Then
                                End If

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/case ELSE: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try


                    End Select

                    ' Only the agent-state confirmation and unlisted types reach this point,
                    ' because the other confirmation types end the method earlier.
                    If lngInvokeID = waitInvokeID Then ' special case
                        waitInvokeIDOK = True
                    End If

                    Exit Sub


                Case 6

                    ' A system status message is handled only when byte 7 is SYSSTATEVENT. The
                    ' status itself is byte 9.
                    If Asc(Mid$(strBuffer, 7, 1)) = SYSSTATEVENT Then


                        SysStatus = Asc(Mid$(strBuffer, 9, 1))

                        Select Case SysStatus
                            Case 0 ' any phase of initialization before link is finally "normal"
                                log_add("TSAPI", "TSAPI-interruption Server<-->PBX!  Status=SS_INITIALIZING")
                            Case 1
                                ' Status 1 forces a reconnect, but only when strPBX is "MDE". The
                                ' other statuses are only logged.
                                If SettingsBS.strPBX.ToUpper = "MDE" Then
                                    MainWindow.InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
                                End If

                                log_add("TSAPI", "TSAPI-reconnection working... step1  Status=SS_ENABLED")


                            Case 2
                                log_add("TSAPI", "TSAPI-reconnection...possible now     Status=SS_NORMAL")
                                If webdialervar = True Then
                                End If
                            Case 3
                                log_add("TSAPI", "TSAPI interruption Server--PBX!  Status=SS_MESSAGESLOST")

                            Case 4
                                log_add("TSAPI", "TSAPI interruption Server--PBX!  Status=SS_DISABLED")
                                If SettingsBS.strPBX.ToUpper = "MDE" Then
                                End If
                        End Select
                    End If


                Case 4 'event

                    Select Case protocolvar

                        ' For the SIP protocol, call events in this buffer are ignored completely.
                        Case enumProtocol.SIP

                            Exit Sub

                        Case Else

                            Try

                                strReceivedDevice = ""

                                ' Each event carries the monitor cross-reference in bytes 9 to 12.
                                ' colMonXTable maps it back to the device being monitored.
                                lngXRef = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 9, 4)))

                                strDevice.boolSolicitedEvent = False
                                strDevice.strMessageType = "EVSTATUPD"
                                strDevice.dwXRef = lngXRef


                                ' An unknown cross-reference throws. The exception is logged, but
                                ' processing goes on to the next block with objDevice still
                                ' Nothing.
                                objMonXTable = colMonXTable.Item(CStr(strDevice.dwXRef))
                                strReceivedDevice = objMonXTable.strDevice

                                strDevice.strDevice = strReceivedDevice

                                ' An empty device name or an unknown device ends the method before
                                ' any event is handled.
                                If Len(strDevice.strDevice) <= 0 Then
                                    Exit Sub
                                End If

                                objDevice = getDevice(strDevice.strDevice, ServerName)
                                If objDevice Is Nothing Then
                                    Exit Sub
                                End If

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/EVENTMESSAGE Base: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            Try

                                ' The call ID is at offset P_LIC_GET_REQ. An existing
                                ' communication of the device is reused; otherwise a new one is
                                ' created, which the event branches add to the collection when its
                                ' CTI_CallID is below 1.
                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))

                                objNewCommunication.CommTyp = enumCommTyp.Phone_CTI
                                objNewCommunication.CallData.CTI_CallID = lngConnectionCallID
                                objActualCommunication = objDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)
                                If objActualCommunication Is Nothing Then
                                    objActualCommunication = New clsCommunication
                                End If
                                ' Device, computer and message type are set on the found or new
                                ' communication for every event type.
                                objActualCommunication.Device = strReceivedDevice
                                objActualCommunication.Computer = ServerName

                                objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                objActualCommunication.CallData.SolicitedEvent = False

                            Catch error_gen As Exception
                                log_add("TSAPI", "Exception in BufferAnalyse/EVENTMESSAGE Base2: " & error_gen.Message & "  " & error_gen.StackTrace)
                            End Try

                            ' event codes according to CSTAUPF
                            Select Case Asc(Mid$(strBuffer, 7, 1)) - CONFERENCEEVENT
                                Case 64 ' event 64
                                    Try
                                        log_add("TSAPI", "Monitor of device " & strReceivedDevice & "/" & ServerName & " has been stopped")

                                        Try
                                            ' Event 64 (monitor stopped) removes the
                                            ' cross-reference, so later events for it no longer
                                            ' resolve, and then starts monitor_retrial.
                                            colMonXTable.Remove(CStr(strDevice.dwXRef))
                                        Catch
                                        End Try

                                        monitor_retrial(strReceivedDevice)

                                    Catch error_gen As Exception
                                        log_add("TSAPI", "Exception in BufferAnalyse/MONITORSTOPEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                                    End Try
                                    Exit Sub


                                Case 11 ' event 11

                                    ' A communication that has no call ID yet is added to the
                                    ' device's collection before its ID is set.
                                    If objActualCommunication.CallData.CTI_CallID < 1 Then
                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objDevice.Communications.AddCommunication(objActualCommunication)
                                    End If

                                    objActualCommunication.Device = strReceivedDevice
                                    objActualCommunication.Computer = ServerName

                                    objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                    objActualCommunication.CallData.SolicitedEvent = False

                                    objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                    objActualCommunication.CallData.CTI_CallID = lngConnectionCallID
                                    strReceivedLine = strReceivedDevice
                                    With objActualCommunication.CallData
                                        Try
                                            .CTI_LastCallState = .CTI_CallState
                                            ' The four-byte value at 89 decides the new state: 4
                                            ' means alerting and anything else means initiated.
                                            lngCallState = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 89, 4)))

                                            If lngCallState = 4 Then
                                                .ConnectionState = enumConnectionState.Alerting
                                                .ConnectionSubState = 2
                                                .CTI_CallState = enumCallStates.Alerting
                                                .IamTheCaller = True
                                            Else
                                                .ConnectionState = enumConnectionState.Initiate
                                                .ConnectionSubState = enumConnectionSubState.NONE
                                                .CTI_CallState = enumCallStates.Initiate
                                                .IamTheCaller = True

                                                ' strCaller has not been filled yet at this point,
                                                ' so CTI_Caller takes
                                                ' Communications.LastDialedNumber.
                                                If strCaller.Length > 0 Then
                                                    .CTI_Caller = strCaller
                                                Else
                                                    .CTI_Caller = Communications.LastDialedNumber
                                                End If

                                            End If

                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                        Catch error_gen As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/INITIATED: " & error_gen.Message & "  " & error_gen.StackTrace)
                                        End Try
                                    End With


                                Case 8 ' event 8
                                    ' only for dialling the the caller, not possible for completing originated call
                                    With objActualCommunication.CallData
                                        Try
                                            ' The dialled number is at 157, with length
                                            ' DONOTDISTURBCONFEVENT. This event sets the state to
                                            ' ring-back but does not call TestCallback, so the
                                            ' change shows with the next event.
                                            strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT))

                                            .ConnectionState = enumConnectionState.Initiate
                                            .IamTheCaller = True
                                            .CTI_Caller = strCaller
                                            .CTI_LastCallState = .CTI_CallState
                                            .CTI_CallState = enumCallStates.RingBack

                                            ' The long form of the number is kept in strDevice
                                            ' before any access-code cutting.
                                            strDevice.strCallerLong = strCaller

                                            ' With COLP on, the caller is set again and, when
                                            ' either cut-access-code setting is on, normalised by
                                            ' prepare_number_incoming.
                                            If SettingsBS.boolCOLP = True Then
                                                .CTI_Caller = strCaller

                                                If SettingsBS.boolCOLPCutAccessCodeDelivered = True Or SettingsBS.boolCutAccessCode = True Then
                                                    .CTI_Caller = prepare_number_incoming(strCaller, True, False)
                                                End If

                                            End If

                                        Catch exept As Exception
                                        End Try
                                    End With


                                Case 1 ' event 1

                                    Try
                                        Dim strSwitch As String

                                        ' Only for strPBX "MDE" must the device at P_LIC_REL_REQ
                                        ' be one of this client's extensions. Otherwise the event
                                        ' is dropped.
                                        strSwitch = SettingsBS.strPBX

                                        Select Case strSwitch

                                            Case "MDE"
                                                If IsMyExtension(clsGeneral.Mytrim(Mid$(strBuffer, P_LIC_REL_REQ, DONOTDISTURBCONFEVENT))) = False Then
                                                    Exit Sub
                                                End If

                                            Case Else

                                        End Select

                                    Catch
                                    End Try

                                    ' Clearing a call ends any pickup offered for this device by a
                                    ' failed event.
                                    If pickuppossibleextension = strReceivedDevice Then pickuppossibleextension = ""

                                    With objActualCommunication.CallData
                                        Try

                                            ' The call goes idle with no caller. The releasing
                                            ' device is read from 85 and wasDiverted is cleared.
                                            .ConnectionState = enumConnectionState.Idle

                                            .IamTheCaller = True

                                            .CTI_Caller = ""
                                            .CTI_LastCallState = .CTI_CallState
                                            .wasDiverted = False
                                            .CTI_ReleasingDevice = clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT))

                                            .CTI_CallState = enumCallStates.Idle
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                            strReceivedLine = ""

                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/" & "CONNECTIONCLEARED" & ": " & exept.Message & "  " & exept.StackTrace)
                                        End Try
                                    End With

                                Case 3 ' event 3

                                    Try

                                        Dim strSwitch As String

                                        strSwitch = SettingsBS.strPBX

                                        Select Case strSwitch

                                            Case "MDE"
                                                If IsMyExtension(clsGeneral.Mytrim(Mid$(strBuffer, P_LIC_REL_REQ, DONOTDISTURBCONFEVENT))) = False Then

                                                    Exit Sub

                                                End If

                                            Case Else

                                        End Select

                                    Catch
                                    End Try


                                    With objActualCommunication.CallData
                                        Try

                                            .ConnectionState = enumConnectionState.Idle

                                            .IamTheCaller = True

                                            .CTI_Caller = ""
                                            ' Event 3 also sets the call idle, but marks it as
                                            ' diverted and gives gDevice as the releasing device
                                            ' instead of reading one from the buffer.
                                            .wasDiverted = True
                                            .CTI_LastCallState = .CTI_CallState
                                            .CTI_ReleasingDevice = gDevice.Device

                                            .CTI_CallState = enumCallStates.Idle
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                            strReceivedLine = ""

                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/" & "CONNECTIONCLEARED" & ": " & exept.Message & "  " & exept.StackTrace)
                                        End Try
                                    End With

                                Case 4 ' event 4
                                    ' An established call also ends any pickup offer. If the call
                                    ' ID is not yet in the device's collection, the communication
                                    ' is filled in and added.
                                    If pickuppossibleextension = strReceivedDevice Then pickuppossibleextension = ""
                                    Dim objTry As clsCommunication = Nothing
                                    objTry = objDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)

                                    If objTry Is Nothing Then
                                        objActualCommunication.Device = strReceivedDevice
                                        objActualCommunication.Computer = ServerName

                                        objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                        objActualCommunication.CallData.SolicitedEvent = False

                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objActualCommunication.CallData.CTI_CallID = lngConnectionCallID

                                        objDevice.Communications.AddCommunication(objActualCommunication)
                                    End If


                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try
                                            ' The last redirection number is at 301, and the other
                                            ' party is at 85 or 157.
                                            .CTI_LastRedirection = clsGeneral.Mytrim(Mid$(strBuffer, 301, DONOTDISTURBCONFEVENT))

                                            ' If the party at 85 is someone else, that party is
                                            ' the caller. If 85 is this device, the number at 157
                                            ' is used instead.
                                            If clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT)) <> strReceivedDevice Then
                                                strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT))

                                                ' For an outgoing call with an external-length
                                                ' number, COLP decides. With COLP on, the
                                                ' line-access prefix is replaced by "%" when cutting
                                                ' is enabled; with COLP off, the number is dropped.
                                                If .IamTheCaller And Len(strCaller) > SettingsBS.intMaxDigitInternalNumber Then

                                                    If SettingsBS.boolCOLP = True Then
                                                        ' Example: line access "0", caller "0123456", a
                                                        ' maximum of 4 internal digits, COLP on and cutting
                                                        ' on gives "%123456".
                                                        If Left(strCaller, Len(SettingsBS.strLineAccess)) = SettingsBS.strLineAccess And (SettingsBS.boolCOLPCutAccessCode = True Or SettingsBS.boolCutAccessCode = True) Then
                                                            strCaller = "%" & Right(strCaller, Len(strCaller) - Len(SettingsBS.strLineAccess))
                                                        End If
                                                    Else
                                                        strCaller = ""
                                                    End If
                                                End If
                                            Else

                                                strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT))

                                            End If


                                            ' Cutting the access code and normalising apply to
                                            ' whichever number was chosen, including one taken
                                            ' from 157.
                                            If SettingsBS.boolCutAccessCode = True Then
                                                strCaller = prepare_cutaccesscode(strCaller, False, "%")
                                            End If


                                            ' A number that comes out empty does not overwrite the
                                            ' caller already stored, unless the COLP block below
                                            ' sets it.
                                            strCaller = prepare_number_incoming(strCaller, True, False)

                                            If strCaller.Length > 0 Then
                                                .CTI_Caller = strCaller
                                            End If

                                            ' With COLP on, CTI_Caller is overwritten even with an
                                            ' empty string and normalised a second time when
                                            ' cutting is enabled.
                                            If SettingsBS.boolCOLP = True Then

                                                .CTI_Caller = strCaller

                                                If SettingsBS.boolCOLPCutAccessCode = True Or SettingsBS.boolCutAccessCode = True Then
                                                    .CTI_Caller = prepare_number_incoming(strCaller, True, False)
                                                End If

                                            End If

                                            .CTI_CallState = enumCallStates.Connected

                                            .ConnectionState = enumConnectionState.Connected
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                            ' In SmartDialerMode2 the dial text box is cleared
                                            ' once the call is connected.
                                            Select Case SettingsBS.NewCommBehaviour
                                                Case enumNewCommBehaviour.SmartDialerMode2
                                                    MainWindow.PhoneRichtTextTo.Text = ""
                                            End Select


                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/" & "ESTABLISHED" & ": " & exept.Message & "  " & exept.StackTrace)
                                        End Try
                                    End With

                                Case 6 ' event 6


                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try

                                            ' On hold, the caller and the redirection are cleared.
                                            ' The call state becomes Hold before the callback.
                                            .ConnectionState = enumConnectionState.Hold

                                            .CTI_Caller = ""
                                            .CTI_CallState = enumCallStates.Hold
                                            .CTI_LastRedirection = ""

                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                        Catch error_gen As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/HELDEVENT: " & error_gen.Message & "  " & error_gen.StackTrace)
                                        End Try
                                    End With

                                Case 10 ' event 10

                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try

                                            ' Retrieval sets the connection state to Retrieved,
                                            ' while the call state goes back to Connected.
                                            .ConnectionState = enumConnectionState.Retrieved

                                            .CTI_Caller = ""
                                            .CTI_CallState = enumCallStates.Connected
                                            .CTI_LastRedirection = ""
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                        Catch error_gen As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/RETRIEVED: " & error_gen.Message & "  " & error_gen.StackTrace)
                                        End Try
                                    End With

                                Case 12 ' event 12

                                    Try

                                        ' Byte 309 is a reason byte. Together with the party at
                                        ' 157 it selects which form of transfer this is.
                                        Dim intTimeReason As Integer = Asc(Mid$(strBuffer, 309, 1))

                                        ' When this device is the party at 157 and the reason is
                                        ' 0, both the current call and the call whose ID is at 85
                                        ' are set idle.
                                        If clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT)) = strReceivedDevice And intTimeReason = 0 Then
                                            With objActualCommunication.CallData
                                                .ConnectionState = enumConnectionState.Idle
                                                .IamTheCaller = False
                                                .MessageType = "EVSTATUPD"
                                                .CTI_Caller = ""
                                                .CTI_CallState = enumCallStates.Idle
                                                .CTI_LastRedirection = ""
                                                TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                            End With
                                            ' objNewCommunication is replaced by the call found
                                            ' for the ID at 85. If no call has that ID, the next
                                            ' block throws and the exception is logged.
                                            lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 85, 4)))
                                            objNewCommunication = objDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)

                                            With objNewCommunication.CallData
                                                .CTI_LastCallState = .CTI_CallState
                                                .MessageType = "EVSTATUPD"
                                                .ConnectionState = enumConnectionState.Idle
                                                .IamTheCaller = False
                                                .CTI_Caller = ""
                                                .CTI_CallState = enumCallStates.Idle
                                                .CTI_LastRedirection = ""
                                                TestCallback(dwACSHandle, objNewCommunication, objDevice)
                                            End With

                                        Else

                                            ' Otherwise the connection list is searched from
                                            ' position 317. If no start is found (0), the event is
                                            ' dropped.
                                            lstartconnectionstart = 317
                                            lngConnectionStart = getnewconnectionstart(lstartconnectionstart, strBuffer)

                                            If lngConnectionStart = 0 Then
                                                Exit Sub
                                            End If


                                            ' The device at connection start + 4 is the transfer
                                            ' party. If that is this device, the other party (90
                                            ' characters at +148) and the call ID at +144 are used
                                            ' instead.
                                            strTransferDevice = clsGeneral.Mytrim(Mid$(strBuffer, lngConnectionStart + 4, DONOTDISTURBCONFEVENT))

                                            If strTransferDevice = strReceivedDevice Then

                                                strTransferDevice = clsGeneral.Mytrim(Mid$(strBuffer, lngConnectionStart + 142 + 6, 90))

                                                completionactive = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, lngConnectionStart + 138 + 6, 4)))

                                            Else

                                                completionactive = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, lngConnectionStart, 4)))

                                            End If

                                            ' The handling depends on the state before the
                                            ' transfer: alerting, ring-back or connected. Other
                                            ' states leave the call as it is.
                                            Select Case objActualCommunication.CallData.ConnectionState


                                                ' An alerting call is set idle and replaced by a new
                                                ' alerting communication with the new call ID and
                                                ' the transfer party as caller.
                                                Case enumConnectionState.Alerting

                                                    objActualCommunication.CallData.CTI_CallState = enumCallStates.Idle
                                                    TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                                    objActualCommunication = Nothing

                                                    objActualCommunication = New clsCommunication
                                                    objActualCommunication.Device = strReceivedDevice
                                                    objActualCommunication.Computer = ServerName
                                                    objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                                    objActualCommunication.CallData.SolicitedEvent = False
                                                    objActualCommunication.CallData.CTI_Caller = strTransferDevice

                                                    objActualCommunication.CallData.CTI_CallID = completionactive
                                                    objActualCommunication.CallData.CTI_CallState = enumCallStates.Alerting

                                                    objActualCommunication.CallData.ConnectionState = enumConnectionState.Alerting

                                                    objActualCommunication.CallData.CTI_LastRedirection = ""
                                                    objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                                    ' The new communication goes into the class-level
                                                    ' Communications, not into the device's collection.
                                                    Communications.AddCommunication(objActualCommunication)

                                                    TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                                Case enumConnectionState.RingBack

                                                    objActualCommunication.CallData.CTI_Caller = strTransferDevice
                                                    objActualCommunication.CallData.CTI_CallID = completionactive
                                                    ' With transfcallasincomingvar set, an alerting
                                                    ' callback is sent first and the call is then moved
                                                    ' to connected for the callback that follows.
                                                    If SettingsBS.transfcallasincomingvar = True Then
                                                        ' connection state change from ringback to Alerting and connected trick to force a new popup Window
                                                        objActualCommunication.CallData.ConnectionState = enumConnectionState.Alerting
                                                        objActualCommunication.CallData.CTI_CallState = enumCallStates.Alerting
                                                        TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                                        objActualCommunication.CallData.ConnectionState = enumConnectionState.Connected
                                                        objActualCommunication.CallData.CTI_CallState = enumCallStates.Connected

                                                    End If

                                                    TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                                ' A connected call keeps its communication object
                                                ' and only takes on the new call ID and the new
                                                ' party.
                                                Case enumConnectionState.Connected

                                                    objActualCommunication.CallData.ConnectionState = enumConnectionState.Connected
                                                    objActualCommunication.CallData.CTI_CallID = completionactive
                                                    objActualCommunication.CallData.CTI_Caller = strTransferDevice
                                                    objActualCommunication.CallData.CTI_CallState = enumCallStates.Connected
                                                    objActualCommunication.CallData.CTI_LastRedirection = ""
                                                    TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                            End Select
                                        End If

                                    Catch exept As Exception
                                        log_add("TSAPI", "Exception in BufferAnalyse/" & "TRASNFERRED" & ": " & exept.Message & "  " & exept.StackTrace)
                                    End Try


                                Case 0 ' event 0

                                    ' The outer With keeps the CallData of the communication found
                                    ' before this branch. The inner With blocks open their own
                                    ' reference after objActualCommunication is reassigned.
                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try

                                            ' Conference data: the connection list is searched
                                            ' from 317, and a missing start (0) drops the event.
                                            lstartconnectionstart = 317
                                            lngConnectionStart = getnewconnectionstart(lstartconnectionstart, strBuffer)

                                            If lngConnectionStart = 0 Then
                                                Exit Sub
                                            End If

                                            ' When this device is the party at 157, the two calls
                                            ' with the IDs at P_LIC_GET_REQ and at 85 are set
                                            ' idle. A new communication with the caller text
                                            ' "Conference" then replaces them.
                                            If clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT)) = strReceivedDevice Then
                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 85, 4)))
                                                objNewCommunication.CallData.CTI_CallID = lngConnectionCallID

                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))
                                                ' Both old calls are looked up in gDevice's
                                                ' collection. If either is missing, the exception is
                                                ' logged and the conference is not created.
                                                objActualCommunication = gDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)

                                                With objActualCommunication.CallData
                                                    .CTI_LastCallState = .CTI_CallState
                                                    .MessageType = "EVSTATUPD"
                                                    .ConnectionState = enumConnectionState.Idle
                                                    .IamTheCaller = False
                                                    .CTI_Caller = ""
                                                    .CTI_CallState = enumCallStates.Idle
                                                    .CTI_LastRedirection = ""
                                                    TestCallback(dwACSHandle, objActualCommunication, gDevice)
                                                End With
                                                ' The device for the conference communication is
                                                ' read from 89 before the second call is looked up.
                                                strReceivedDevice = clsGeneral.Mytrim(Mid$(strBuffer, 89, DONOTDISTURBCONFEVENT))

                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, 85, 4)))
                                                objActualCommunication = gDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)

                                                With objActualCommunication.CallData
                                                    .CTI_LastCallState = .CTI_CallState
                                                    .MessageType = "EVSTATUPD"
                                                    .ConnectionState = enumConnectionState.Idle
                                                    .IamTheCaller = False
                                                    .CTI_Caller = ""
                                                    .CTI_CallState = enumCallStates.Idle
                                                    .CTI_LastRedirection = ""
                                                    TestCallback(dwACSHandle, objActualCommunication, gDevice)
                                                End With


                                                ' The conference call ID is at the first connection
                                                ' start. The new communication is added to the
                                                ' class-level Communications.
                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, lngConnectionStart, 4)))
                                                objActualCommunication = Nothing
                                                objActualCommunication = New clsCommunication

                                                objActualCommunication.Device = strReceivedDevice
                                                objActualCommunication.Computer = ServerName

                                                objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                                objActualCommunication.CallData.SolicitedEvent = False
                                                objActualCommunication.CallData.CTI_Caller = "Conference"
                                                objActualCommunication.CallData.CTI_CallID = lngConnectionCallID
                                                objActualCommunication.CallData.CTI_CallState = enumCallStates.Connected
                                                objActualCommunication.CallData.ConnectionState = enumConnectionState.Connected
                                                objActualCommunication.CallData.CTI_LastRedirection = ""
                                                objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                                Communications.AddCommunication(objActualCommunication)
                                                TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                            Else
                                                ' Otherwise the existing call takes on the
                                                ' conference call ID, and a callback is sent only if
                                                ' it was not already connected.
                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, P_LIC_GET_REQ, 4)))
                                                objActualCommunication = gDevice.Communications.Find(lngConnectionCallID, enumLookUpBase.CTI_CallID)
                                                lngConnectionCallID = clsGeneral.string2dec(clsGeneral.Mirror(Mid$(strBuffer, lngConnectionStart, 4)))
                                                objActualCommunication.CallData.CTI_CallID = lngConnectionCallID

                                                If Not objActualCommunication.CallData.ConnectionState = enumConnectionState.Connected Then
                                                    objActualCommunication.CallData.ConnectionState = enumConnectionState.Connected
                                                    objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                                    objActualCommunication.CallData.SolicitedEvent = False
                                                    TestCallback(dwACSHandle, objActualCommunication, gDevice)
                                                End If
                                            End If

                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/CONFERENCED" & ": " & exept.Message & "  " & exept.StackTrace)
                                        End Try
                                    End With


                                Case 2 ' event 2
                                    ' A call counts as a monitor call when the parties at 85 and
                                    ' 157 are the same and are gDevice.
                                    Dim monitorcall As Boolean = False

                                    If clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT)) = _
                                       clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT)) Then
                                        If clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT)) = gDevice.Device Then
                                            monitorcall = True
                                        End If

                                    End If

                                    ' Byte 377 is the event cause. It decides the new-call
                                    ' handling below and is copied into CTI_EventCause.
                                    analyseversioncode = Asc(Mid$(strBuffer, 377, 1))

                                    Select Case SettingsBS.strPBX
                                        Case "MDE", "BP"
                                            ' For strPBX "MDE" or "BP", a monitor call on a device
                                            ' that is not an MSU, with the new-call cause, gets a
                                            ' fresh communication even if one exists for this call
                                            ' ID.
                                            If Not objDevice.isMSU And monitorcall And analyseversioncode = enumEventCause.EC_NEW_CALL Then
                                                objActualCommunication = New clsCommunication
                                            End If
                                    End Select

                                    ' A communication without a call ID is added to the device's
                                    ' collection with cause EC_ACTIVE_MONITOR and the event's call
                                    ' ID.
                                    If objActualCommunication.CallData.CTI_CallID < 1 Then
                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objDevice.Communications.AddCommunication(objActualCommunication)
                                        objActualCommunication.Device = strReceivedDevice
                                        objActualCommunication.Computer = ServerName
                                        objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                        objActualCommunication.CallData.SolicitedEvent = False
                                        objActualCommunication.CallData.CTI_EventCause = enumEventCause.EC_ACTIVE_MONITOR
                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objActualCommunication.CallData.CTI_CallID = lngConnectionCallID
                                    End If

                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try
                                            ' When the party at 85 is the monitored device,
                                            ' IamTheCaller is cleared; otherwise it is set.
                                            If clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT)) = strReceivedDevice Then ' See if calls to object device or from object
                                                ' Actual Device is the CALLER
                                                .IamTheCaller = False
                                            Else

                                                .IamTheCaller = True
                                            End If

                                            ' For a monitor call whose cause is not the new-call
                                            ' cause, the flag is forced back to True.
                                            If Not .IamTheCaller And monitorcall Then

                                                If analyseversioncode <> enumEventCause.EC_NEW_CALL Then
                                                    .IamTheCaller = True
                                                End If

                                            End If

                                            ' The redirection number is at 301 and the called
                                            ' number at 229. A redirection equal to the device
                                            ' itself is dropped.
                                            strLastRedirection = clsGeneral.Mytrim(Mid$(strBuffer, 301, DONOTDISTURBCONFEVENT))

                                            strMoreString = clsGeneral.Mytrim(Mid$(strBuffer, 229, DONOTDISTURBCONFEVENT))


                                            If strLastRedirection = strReceivedDevice Then strLastRedirection = ""

                                            If .IamTheCaller Then
                                                ' As the caller, the number at 85 is used. For
                                                ' external-length numbers the line-access prefix is
                                                ' replaced by "%" when either cut setting is on.
                                                strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT))
                                                Try

                                                    If Len(strCaller) > SettingsBS.intMaxDigitInternalNumber Then

                                                        If Left(strCaller, Len(SettingsBS.strLineAccess)) = SettingsBS.strLineAccess And _
                                                           (SettingsBS.boolCOLPCutAccessCodeDelivered = True Or SettingsBS.boolCutAccessCode = True) Then
                                                            strCaller = "%" & Right$(strCaller, Len(strCaller) - Len(SettingsBS.strLineAccess))
                                                        End If
                                                    End If
                                                Catch
                                                End Try

                                                strCaller = prepare_number_incoming(strCaller, True, False)


                                                ' A called number equal to the caller is cleared, so
                                                ' it is not shown twice.
                                                If strMoreString = strCaller Then strMoreString = ""

                                                .CTI_Caller = strCaller

                                                .ConnectionState = enumConnectionState.RingBack
                                                .CTI_CallState = enumCallStates.RingBack
                                                .CTI_LastRedirection = strLastRedirection 'transferable number if any

                                                .CTI_Called = strMoreString

                                                .CTI_EventCause = analyseversioncode

                                                ' strDisplay holds the display from private type 58
                                                ' of this same buffer. Otherwise it is empty.
                                                .CTI_CustomerID = CustomerIDCut(strDisplay)

                                                TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                            Else

                                                objActualCommunication.Device = strReceivedDevice
                                                objActualCommunication.Computer = ServerName

                                                .MessageType = "EVSTATUPD"

                                                .SolicitedEvent = False

                                                .CTI_EventCause = analyseversioncode

                                                .ConnectionState = enumConnectionState.Alerting
                                                ' As the called side, the calling number at 157 is
                                                ' stored both as CTI_Caller and as CTI_LastCaller.
                                                ' The call state becomes Alerting.
                                                strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT))
                                                If SettingsBS.boolCutAccessCode = True Then
                                                    strCaller = prepare_cutaccesscode(strCaller, False, "%")
                                                End If

                                                strCaller = prepare_number_incoming(strCaller, True, False)
                                                .CTI_LastCaller = strCaller
                                                .CTI_Caller = strCaller
                                                .CTI_CallState = enumCallStates.Alerting
                                                .CTI_LastRedirection = strLastRedirection
                                                .CTI_Called = strMoreString

                                                .CTI_CustomerID = CustomerIDCut(strDisplay)
                                                TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                            End If

                                            strReceivedLine = ""

                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/" & "DELIVERED" & ": " & exept.Message & "  " & exept.StackTrace)

                                        End Try
                                    End With


                                Case 9 ' event 9

                                    ' Event 9 is handled only when strPBX is "MDE".
                                    If Not SettingsBS.strPBX = "MDE" Then
                                        Exit Sub
                                    End If

                                    If objActualCommunication.CallData.CTI_CallID < 1 Then
                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objDevice.Communications.AddCommunication(objActualCommunication)
                                        objActualCommunication.Device = strReceivedDevice
                                        objActualCommunication.Computer = ServerName
                                        objActualCommunication.CallData.MessageType = "EVSTATUPD"
                                        objActualCommunication.CallData.SolicitedEvent = False
                                        objActualCommunication.CommTyp = enumCommTyp.Phone_CTI
                                        objActualCommunication.CallData.CTI_CallID = lngConnectionCallID
                                    End If

                                    objActualCommunication.CallData.CTI_LastCallState = objActualCommunication.CallData.CTI_CallState


                                    ' After a pickup confirmation has set ispickedup, the caller
                                    ' flag already set is kept. Otherwise it is worked out from
                                    ' the party at 85.
                                    If ispickedup = False Then

                                        If clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT)) = SettingsBS.devicevar Then ' See if calls to object device or from object
                                            objActualCommunication.CallData.IamTheCaller = False
                                        Else
                                            objActualCommunication.CallData.IamTheCaller = True
                                        End If

                                    End If

                                    ' ispickedup is cleared, so it affects only the first event 9
                                    ' after a pickup.
                                    ispickedup = False

                                    objActualCommunication.CallData.CTI_LastRedirection = clsGeneral.Mytrim(Mid$(strBuffer, 301, DONOTDISTURBCONFEVENT))

                                    ' The called number at 229, prefixed with objMoreString, which
                                    ' is empty.
                                    strMoreString = objMoreString & clsGeneral.Mytrim(Mid$(strBuffer, 229, DONOTDISTURBCONFEVENT))

                                    If strLastRedirection = devicevar Then strLastRedirection = ""

                                    ' As the caller, the call becomes Initiate and CTI_Called is
                                    ' set. CTI_Caller is not changed here, so strCaller serves
                                    ' only for the comparison with the called number.
                                    If objActualCommunication.CallData.IamTheCaller Then
                                        objActualCommunication.CallData.ConnectionState = enumConnectionState.Initiate


                                        strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT))
                                        Try
                                            If Len(strCaller) > SettingsBS.intMaxDigitInternalNumber Then

                                                If SettingsBS.boolCOLP = True Then
                                                    If (SettingsBS.boolCOLPCutAccessCodeDelivered = True Or SettingsBS.boolCutAccessCode = True) And Left(strCaller, Len(SettingsBS.strLineAccess)) = SettingsBS.strLineAccess Then
                                                        strCaller = "%" & Right$(strCaller, Len(strCaller) - Len(SettingsBS.strLineAccess))
                                                    End If

                                                Else
                                                    strCaller = ""
                                                End If
                                            End If

                                        Catch
                                        End Try
                                        strCaller = prepare_number_incoming(strCaller, True, False)
                                        If strMoreString = strCaller Then strMoreString = ""

                                        objActualCommunication.CallData.CTI_Called = strMoreString


                                        TestCallback(dwACSHandle, objActualCommunication, objDevice)
                                    Else

                                        ' As the called side, the call becomes Queued. The number
                                        ' read from 157 is not stored.
                                        objActualCommunication.CallData.ConnectionState = enumConnectionState.Queued

                                        strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT))


                                        TestCallback(dwACSHandle, objActualCommunication, objDevice)


                                    End If


                                Case 5 ' event 5
                                    ' A failed call records the device as pickuppossibleextension.
                                    ' Cleared and established events clear it again.
                                    pickuppossibleextension = strReceivedDevice
                                    With objActualCommunication.CallData
                                        .CTI_LastCallState = .CTI_CallState
                                        Try

                                            .ConnectionState = enumConnectionState.Failed

                                            strCaller = clsGeneral.Mytrim(Mid$(strBuffer, 85, DONOTDISTURBCONFEVENT))


                                            ' The party at 157, when present, replaces the one at
                                            ' 85. If the party is the device itself, the number is
                                            ' blanked.
                                            strCalledDevice = clsGeneral.Mytrim(Mid$(strBuffer, 157, DONOTDISTURBCONFEVENT))
                                            If Len(strCalledDevice) > 0 Then
                                                strCaller = strCalledDevice
                                            End If


                                            If strCaller = strReceivedDevice Then
                                                strCaller = ""
                                            Else
                                                Try

                                                    If Len(strCaller) > SettingsBS.intMaxDigitInternalNumber Then

                                                        ' For external-length numbers the line-access prefix
                                                        ' is replaced by "%". Unlike the other events, this
                                                        ' does not depend on any cut setting.
                                                        If Left(strCaller, Len(SettingsBS.strLineAccess)) = SettingsBS.strLineAccess Then
                                                            strCaller = "%" & Right$(strCaller, Len(strCaller) - Len(SettingsBS.strLineAccess))
                                                        End If
                                                    End If
                                                Catch
                                                End Try
                                            End If

                                            strCaller = prepare_number_incoming(strCaller, True, False)


                                            ' An empty result leaves the caller stored before
                                            ' untouched.
                                            If strCaller.Length > 0 Then
                                                .CTI_Caller = strCaller
                                            End If

                                            .CTI_CallState = enumCallStates.Failed

                                            .CTI_LastRedirection = ""
                                            TestCallback(dwACSHandle, objActualCommunication, objDevice)

                                        Catch exept As Exception
                                            log_add("TSAPI", "Exception in BufferAnalyse/" & "FAILED" & ": " & exept.Message & "  " & exept.StackTrace)
                                        End Try
                                    End With

                                Case 7 ' event 7

                                    Try

                                    Catch exept As Exception
                                        log_add("TSAPI", "Exception in BufferAnalyse/" & "NETWORKREACHED" & ": " & exept.Message & "  " & exept.StackTrace)
                                    End Try


                                Case 15

                                    Try

                                        ' Byte 89 greater than 0 means forwarding is active.
                                        If Asc(Mid$(strBuffer, 89, 1)) > 0 Then
                                            intSendButton = 1

                                        Else
                                            intSendButton = 0

                                        End If

                                        ' The cached forward state is marked stale, so it is not
                                        ' used until a forwarding confirmation sets it again.
                                        objDevice.isForwardStateValid = 0

                                        strDevice.strCallState = "100"
                                        strTestCallback = "EVSTATUPD," & strReceivedDevice & "$$" & strDevice.strComputer & ",,100," & intSendButton & ",27,0,,,"
                                        TestCallback(dwACSHandle, objNewCommunication, objDevice)


                                    Catch error_gen As Exception
                                        log_add("TSAPI", "Exception in BufferAnalyse/FORWARDINGUPDATE: " & error_gen.Message & "  " & error_gen.StackTrace)

                                    End Try

                                Case 18
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    ' Agent events 17 to 22 set the ACD state directly, for
                                    ' example 18 logged off and 20 ready. Only event 17 carries a
                                    ' group number.
                                    objDevice.ACDData.State = enumACDState.LoggedOff

                                    With objPrevCommunication
                                        .CallData.MessageString = "EVACDUPD," & gDevice.Device & ",," & CStr(objDevice.ACDData.State) & ","
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With

                                Case 17
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    objDevice.ACDData.State = enumACDState.LoggedOn
                                    ' The group is the low nibble of byte 117 plus 16 times the
                                    ' low nibble of the byte at offset MONITORSTOPCONFEVENT, for
                                    ' example &H05 and &H01 giving 21.
                                    objDevice.ACDData.Group = CStr((CLng(Val(Asc(Mid$(strBuffer, 117, 1)))) And &HF) + (CLng(Val(Asc(Mid$(strBuffer, MONITORSTOPCONFEVENT, 1)))) And &HF) * 16)

                                    With objPrevCommunication
                                        ' These agent messages carry gDevice's device number.
                                        ' Event 22 uses objDevice's number instead.
                                        .CallData.MessageString = "EVACDUPD," & gDevice.Device & ",," & CStr(objDevice.ACDData.State) & "," & objDevice.ACDData.Group
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With

                                Case 19
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    objDevice.ACDData.State = enumACDState.NotReady

                                    With objPrevCommunication
                                        .CallData.MessageString = "EVACDUPD," & gDevice.Device & ",," & CStr(objDevice.ACDData.State) & ","
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With
                                Case 20
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    objDevice.ACDData.State = enumACDState.Ready

                                    With objPrevCommunication
                                        .CallData.MessageString = "EVACDUPD," & gDevice.Device & ",," & CStr(objDevice.ACDData.State) & ","
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With

                                Case 21
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    objDevice.ACDData.State = enumACDState.WorkNotReady
                                    With objPrevCommunication
                                        .CallData.MessageString = "EVACDUPD," & gDevice.Device & ",," & CStr(objDevice.ACDData.State) & ","
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With
                                Case 22
                                    objPrevCommunication = New clsCommunication
                                    With objPrevCommunication
                                        .CallData.MessageType = "EVACDUPD"
                                        .CommTyp = enumCommTyp.Phone_CTI
                                    End With
                                    objDevice.ACDData.State = enumACDState.WorkReady


                                    With objPrevCommunication
                                        .CallData.MessageString = "EVACDUPD," & objDevice.Device & ",," & CStr(objDevice.ACDData.State) & ","
                                        TestCallback(dwACSHandle, objPrevCommunication, objDevice)
                                    End With

                                Case 16 ' event 16

                                    Try

                                        ' Message-waiting data is receiveprivate with its
                                        ' 38-character header removed, handed on together with the
                                        ' device.
                                        receiveprivate = Mid$(receiveprivate, 39)

                                        event_Process_EricMessageDataRecord_MDE(strReceivedDevice, receiveprivate)
                                    Catch error_gen As Exception
                                        log_add("TSAPI", "Exception in BufferAnalyse/MESSAGEWAITING: " & error_gen.Message & "  " & error_gen.StackTrace)
                                    End Try
                            End Select

                    End Select

            End Select

            ' References are released only on the path that leaves the dispatch normally. Branches
            ' with Exit Sub skip this.
            objNewCommunication = Nothing
            objActualCommunication = Nothing
            objPrevCommunication = Nothing

        Catch exept_base As Exception

            ' The catch-all logs the device and cross-reference known so far. Its own Try keeps a
            ' logging failure from escaping the method.
            Try
                log_add("TSAPI", "BufferAnalyse Exception: extension= " & strReceivedDevice & "  receive_moncrossref=" & CStr(lngXRef) & "  " & exept_base.Message & " " & exept_base.StackTrace)
            Catch

            End Try

        End Try


    End Sub


#End Region

End Class
