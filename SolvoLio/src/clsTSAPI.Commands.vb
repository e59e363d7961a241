' Turns named phone commands into CSTA requests sent through the ACS stream, passing each returned
' value to add_ID with the device and a label so the request can be tracked. getConnID builds the
' connection identifier that most requests need from a communication's CTI call ID and a device
' name. TSAPIcommand picks the request by command string, and for some PBX types it builds
' private-data or escape-service buffers by hand from a header, length prefixes and a payload. The
' PICKUP path calls Phone_Command and runs timed polling loops, and it reads the shared
' PickUpDevice after WaitForResponse returns. isMonitored searches colMonXTable under a lock.
Partial Public Class clsTSAPI

    ''' <summary>
    ''' The array holds the call ID at offset 0 as four bytes in machine byte order, and at offset 4
    ''' the device name in ASCII, padded with nulls to INITIATEDCONNECTION characters. The device is
    ''' chosen in this order: the communication's own device, then a non-blank Device argument, then
    ''' gDevice.Device. If Communication is Nothing, the first Try falls back to gDevice.Device and
    ''' the second Try fails before writing anything. A device too long for the array fails its copy
    ''' silently, and only the call ID is kept.
    ''' </summary>
    Private Function getConnID(ByVal Communication As AllCommunications.clsCommunication, Optional ByVal Device As String = "") As Byte()
        ' VB array bounds are inclusive, so the array has FORWARDINGUPDATES elements.
        Dim connIDBytes(FORWARDINGUPDATES - 1) As Byte
        Try
            If Communication.Device.Length = 0 Then
                If Device.Trim().Length = 0 Then
                    Device = gDevice.Device
                End If
            Else
                Device = Communication.Device
            End If
        Catch
            Device = gDevice.Device
        End Try
        Try
            BitConverter.GetBytes(Communication.CallData.CTI_CallID).CopyTo(connIDBytes, 0)
            System.Text.Encoding.ASCII.GetBytes(Device.PadRight(INITIATEDCONNECTION, ChrW(0))).CopyTo(connIDBytes, 4)
        Catch
        End Try

        Return connIDBytes

    End Function

    ''' <summary>
    ''' ParamObject carries a number, a deflect target or a communication, depending on the command.
    ''' Because the communications are passed ByRef, an assignment here changes the caller's
    ''' variable. Most branches do nothing when SystemStatusCheck is False, and a command with no
    ''' matching Case does nothing.
    ''' </summary>
    Public Sub TSAPIcommand(ByVal command As String, ByRef CurComm As AllCommunications.clsCommunication, ByRef ActiveComm As AllCommunications.clsCommunication, ByRef AlertComm As AllCommunications.clsCommunication, ByRef HoldComm As AllCommunications.clsCommunication, ByRef LastHoldComm As AllCommunications.clsCommunication, Optional ByVal ParamObject As Object = "", Optional ByVal ParamObject2t As Object = Nothing)

        Dim rest As Long
        Dim endT As Double
        Dim lngChunkStart As Long
        Dim ret As Integer
        Dim Number As String
        Dim pb As AllPhoneBooks.strucPhonebookData
        Dim strRequest As String
        Dim str1 As String
        Dim c1 As AllCommunications.clsCommunication
        Dim a1 As AllCommunications.clsCommunication
        Dim CTI_Command As String
        Dim strDeflectTarget As String
        Dim bHolded As Boolean
        Dim intChunkSize As Integer
        Dim strLengthPrefix As String

        ' When no call was last held, HoldComm stands in for it in TRANSFER, CONFERENCE and CLEAR.
        ' Because the parameter is ByRef, the caller's variable is updated too.
        If LastHoldComm Is Nothing Then
            LastHoldComm = HoldComm
        End If
        ' These null-filled defaults are only placeholders; each branch that builds private data
        ' overwrites them.
        Dim sendData As String = New String(vbNullChar, FORWARDINGCONFEVENT)
        Dim strLength As String = New String(vbNullChar, 4)
        Dim length1 As String = New String(vbNullChar, 2)
        Dim buffer As String = ""

        CTI_Command = command
        Select Case CTI_Command

            Case "ANSWER"
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'if devices for TSAPI are defined ....do not repeat
                If SystemStatusCheck = False Then Exit Sub
                ' AlertComm is only checked for presence; the answer request takes its connection
                ' ID from CurComm.
                If AlertComm Is Nothing Then Exit Sub
                ' 29.12.2008
                ' Set All Calls to hold
                SetAllSpeechToHold(gDevice, CurComm)

                ' The slave variant applies only when the device is an MSU and the second
                ' character of MSUControlSlavevar is "1".
                If gDevice.isMSU And Mid(SettingsBS.MSUControlSlavevar, 2, 1) = "1" Then
                    buffer = ""
                    ' All char needed, even if not used
                    sendData = clsGeneral.hex2String("2B 0C 02 89 3D 2A 81 04") & New String(vbNullChar, MAKECALLCONFEVENT)
                    strLength = clsGeneral.hex2String("30 82 00 11")
                    ' The device field is padded with nulls to 12 characters, so "4711" gets 8
                    ' nulls. The pad count uses the untrimmed devicevar, and a devicevar longer
                    ' than 12 gives New String a negative count, which throws.
                    buffer = buffer & Trim(devicevar) & New String(vbNullChar, 12 - Len(devicevar)) & clsGeneral.dec2longstring(CurComm.CallData.CTI_CallID) & Chr(1)
                    buffer = strLength & buffer
                    ' The two-character length prefix is taken from the front of dec2longstring of
                    ' the buffer length, which includes the strLength header.
                    strLengthPrefix = Left(clsGeneral.dec2longstring(Len(buffer)), 2)
                    buffer = sendData & strLengthPrefix & buffer

                    ret = cstaAnswerCall(CInt(ACShandle), InvokeID, getConnID(CurComm), buffer)
                    add_ID(ret, devicevar, "cstaAnswerCall Slave", "")

                Else
                    ret = cstaAnswerCall(CInt(ACShandle), InvokeID, getConnID(CurComm), Nothing)
                    add_ID(ret, devicevar, "cstaAnswerCall", "")

                End If


            Case "DIAL", "DIALINTERN"

                If SystemStatusCheck = False Then Exit Sub
                ' Vanity conversion applies only when Vanityvar is 1 or more. Phonebook data is
                ' optional: if ParamObject2t cannot be cast, the error is swallowed and Dial_now
                ' gets Nothing.
                Number = ParamObject
                If SettingsBS.Vanityvar >= 1 Then
                    Number = clsGeneral.VanityMake(Number)
                End If
                pb = Nothing
                Try
                    If ParamObject2t Is Nothing = False Then pb = ParamObject2t
                Catch
                End Try
                goTSAPI.Dial_now(Number, pb)

            Case "TRANSFER"
                'ParamObject contains Number (String)
                If SystemStatusCheck = False Then Exit Sub
                If CurComm Is Nothing Then Exit Sub
                ' The held call goes in as the first connection and the current call as the
                ' second.
                ret = cstaTransferCall(CInt(ACShandle), InvokeID, getConnID(LastHoldComm), getConnID(CurComm), Nothing)
                add_ID(ret, devicevar, "cstaTransferCall", "")

            Case "CONFERENCE"
                'ParamObject contains Number (String)
                If SystemStatusCheck = False Then Exit Sub
                If ActiveComm Is Nothing Then Exit Sub
                ret = cstaConferenceCall(CInt(ACShandle), InvokeID, getConnID(LastHoldComm), getConnID(CurComm), Nothing)
                add_ID(ret, devicevar, "cstaConferenceCall", "")

            Case "CLEAR"
                If SystemStatusCheck = False Then Exit Sub
                ' 02.11.2012
                If SettingsBS.cstaReconnect = True And (LastHoldComm Is Nothing) = False And SettingsBS.strPBX.ToUpper = "MDE" Then
                    ret = cstaReconnectCall(CInt(ACShandle), InvokeID, getConnID(CurComm), getConnID(LastHoldComm), Nothing)
                    add_ID(ret, devicevar, "cstaReconnectCall", "")

                Else
                    ret = cstaClearConnection(CInt(ACShandle), InvokeID, getConnID(CurComm), Nothing)
                    add_ID(ret, devicevar, "cstaClearConnection", "")

                End If

            Case "DEFLECT"

                If SystemStatusCheck = False Then Exit Sub
                strDeflectTarget = ParamObject
                ' Unlike most branches, this one uses dwACSHandle and logs against gDevice.Device.
                ret = cstaDeflectCall(dwACSHandle, InvokeID, getConnID(CurComm), strDeflectTarget, Nothing)
                add_ID(ret, gDevice.Device, "cstaDeflectCall", "")

            Case "CALLBACK"
                If SystemStatusCheck = False Then Exit Sub
                ' CALLBACK, INTRUSION and CAMPON differ only in the feature value passed: 1, 2 and
                ' 0.
                ret = cstaCallCompletion(CInt(ACShandle), InvokeID, 1, getConnID(CurComm), Nothing) ' &H01
                add_ID(ret, devicevar, "cstaCallCompletion", "")

            Case "INTRUSION"
                If SystemStatusCheck = False Then Exit Sub
                ret = cstaCallCompletion(CInt(ACShandle), InvokeID, 2, getConnID(CurComm), Nothing) ' &H02
                add_ID(ret, devicevar, "cstaCallCompletion", "")

            Case "CAMPON"
                If SystemStatusCheck = False Then Exit Sub
                ret = cstaCallCompletion(CInt(ACShandle), InvokeID, 0, getConnID(CurComm), Nothing) ' &H00
                add_ID(ret, devicevar, "cstaCallCompletion", "")

            Case "PICKUP"

                If SystemStatusCheck = False Then Exit Sub
                Dim newPhone As Boolean = False
                c1 = ParamObject
                '++++++++++++++++++++++++++++++++ H323 +++++++++++++++++++++++
                'For H323 we have to dial so Avaya CallHistory can be read
                If protocolvar = enumProtocol.TSAPI_H323 Then

                    ' On H323 the extension is dialed first, and then the loop waits at most about
                    ' 6 seconds, in 100 ms steps, until pickuppossibleextension equals the
                    ' configured device. newPhone records that this dial took place.
                    Phone_Command("DIAL", Nothing, c1.Device, "", Nothing)
                    endT = DateAndTime.Timer()
                    While (DateAndTime.Timer() - endT <= 6)
                        clsGeneral.WaitEvents(100)
                        If pickuppossibleextension = SettingsBS.devicevar Then Exit While
                    End While
                    newPhone = True
                    rest = 0
                End If
                '++++++++++++++++++++++++++++++++ H323 -----------------------
                If UCase(SettingsBS.strPBX) = "MDE" And c1.CallData.CTI_CallID = 0 Then
                    ' The PickUpDevice fields and Tag are set before the snapshot request.
                    ' Whatever Tag holds after WaitForResponse becomes the call ID, and
                    ' CInt(Nothing) is 0, so a snapshot that fills nothing ends the pickup at the
                    ' check below. The fields are cleared again so the shared object keeps no
                    ' stale values.
                    PickUpDevice.Device = c1.Device
                    PickUpDevice.Server = c1.Computer
                    PickUpDevice.Tag = Nothing
                    c1.CallData.CTI_CallID = 0
                    ret = cstaSnapshotDeviceReq(CInt(ACShandle), InvokeID, c1.Device, Nothing)
                    add_ID(ret, c1.Device, "cstaSnapshotDeviceReq", "")
                    WaitForResponse(ret, CLEARCONNECTIONCONFEVENT)
                    c1.CallData.CTI_CallID = CInt(PickUpDevice.Tag)
                    PickUpDevice.Device = ""
                    PickUpDevice.Server = ""
                    PickUpDevice.Tag = Nothing
                    If c1.CallData.CTI_CallID <= 0 Then
                        'call disconnected
                        Exit Sub
                    End If
                Else
                    Try
                        ' For "BP", the call ID is forced to 0 after the H323 dial and to 99
                        ' otherwise.
                        If UCase(SettingsBS.strPBX) = "BP" Then
                            If newPhone Then
                                c1.CallData.CTI_CallID = 0
                            Else
                                c1.CallData.CTI_CallID = 99
                            End If
                        End If
                    Catch

                    End Try
                End If

                '++++++++++++++++++++++++++++++++ SIP +++++++++++++++++++++++
                '++++++++++++++++++++++++ with MDE PBX +++++++++++++++++++++++
                'PBX can not handle parallel calls so answer to current ALERTING
                If protocolvar = enumProtocol.TSAPI_SIP And SettingsBS.strPBX.ToUpper = "MDE" Then
                    ' The call is deflected to the own device. Then the loop polls every 300 ms,
                    ' for at most 6 seconds, for an alerting communication, with donotring set for
                    ' the duration. The Try ensures donotring is reset even if polling throws.
                    ' ANSWER is then issued for whatever was found, which may be Nothing.
                    ret = cstaDeflectCall(dwACSHandle, InvokeID, getConnID(c1), gDevice.Device, Nothing)
                    add_ID(ret, gDevice.Device, "cstaDeflectCall", "")
                    a1 = Nothing
                    endT = DateAndTime.Timer()
                    donotring = True
                    Try
                        While (DateAndTime.Timer() - endT <= 6)
                            clsGeneral.WaitEvents(300)
                            a1 = Communications.GetAlertingCommunication()
                            If a1 Is Nothing = False Then
                                Exit While
                            End If

                        End While
                    Catch

                    End Try
                    donotring = False
                    Phone_Command("ANSWER", a1, Nothing, Nothing, Nothing)

                Else
                    '++++++++++++++++++++++++++++++++ SIP  with Avaya
                    ret = cstaPickupCall(CInt(ACShandle), InvokeID, getConnID(c1), gDevice.Device, Nothing)
                    add_ID(ret, gDevice.Device, "cstaPickupCall", "")
                End If
                'clear info
                c1.CallData.CTI_CallID = 0


            Case "DTMF"
                If SystemStatusCheck = False Then Exit Sub
                strRequest = ""
                str1 = ""
                ' A pending gDTMFstring takes priority over the dial field text. It is cleared
                ' before the empty check, so it is used at most once.
                If Microsoft.VisualBasic.Len(Trim(gDTMFstring)) > 0 Then
                    strRequest = gDTMFstring
                Else
                    strRequest = MainWindow.PhoneRichtTextTo.Text
                    strRequest = clsGeneral.PhoneNumberTrim(strRequest)
                End If
                gDTMFstring = "" ' clear
                If Len(strRequest) = 0 Then Exit Sub
                intChunkSize = 11

                Select Case SettingsBS.strPBX.ToUpper
                    Case "BP"
                        intChunkSize = 11
                    Case "MDE"
                        intChunkSize = 6    ' Number of characters to send in one escapeService
                End Select

                str1 = ""
                ' Digits are sent in chunks of intChunkSize. For example, 14 digits on "MDE" go as 6, 6
                ' and 2 digits starting at positions 1, 7 and 13.
                For lngChunkStart = 1 To Len(strRequest) Step intChunkSize
                    Select Case SettingsBS.strPBX.ToUpper
                        Case "MDE"
                            buffer = ""
                            sendData = clsGeneral.hex2String("2B 0C 02 89 3D 3F 0A") & New String(vbNullChar, 25)
                            length1 = clsGeneral.hex2String("30 82")
                            str1 = ""
                            Dim idPart1 As String = New String(vbNullChar, 4)
                            ' ActiveComm must be set here, since its call ID goes into every MDE
                            ' chunk.
                            idPart1 = clsGeneral.dec2longstring2(ActiveComm.CallData.CTI_CallID)

                            ' A last chunk shorter than intChunkSize uses Substring to the end, which
                            ' avoids reading past the string.
                            If lngChunkStart + intChunkSize - 1 <= strRequest.Length Then ' 13.02.2010
                                str1 = strRequest.Substring(lngChunkStart - 1, intChunkSize)
                            Else
                                str1 = strRequest.Substring(lngChunkStart - 1)     ' 13.02.2010
                            End If

                            ' The payload is the encoded device ID, the call ID, one character
                            ' holding the digit count (Chr(6) for "123456") and the digits. It
                            ' gets two length layers: an inner one from the last two characters of
                            ' dec2longstring2, and an outer one from the first two characters of
                            ' dec2longstring.
                            buffer = makeMDEDeviceID(gDevice.Device) & idPart1 & Chr(Len(str1)) & str1
                            buffer = length1 & Microsoft.VisualBasic.Right(clsGeneral.dec2longstring2(Len(buffer)), 2) & buffer
                            strLengthPrefix = Left(clsGeneral.dec2longstring(Len(buffer)), 2)

                            buffer = sendData & strLengthPrefix & buffer
                            ret = cstaEscapeService(CInt(ACShandle), InvokeID, buffer)
                            add_ID(ret, gDevice.Device, "cstaEscapeService-send DTMF", "")
                            ' Change to be able to enter DTMF digits faster
                            endT = DateAndTime.Timer()
                            ' Each MDE chunk is followed by a 1.2 second pause that keeps pumping
                            ' window messages. A 14-digit string in three chunks therefore takes
                            ' about 3.6 seconds.
                            While (DateAndTime.Timer() - endT <= 1.2)
                                System.Threading.Thread.Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            End While
                        Case Else
                            'check intChunkSize BC BL 80 DA EC
                            buffer = ""
                            sendData = clsGeneral.hex2String("2B 0C 02 89 3D 2A 01") & New String(vbNullChar, 25)
                            strLength = clsGeneral.hex2String("30 82 00 1C")
                            str1 = ""
                            ' Mid is 1-based and stops at the end of the string. Each chunk is
                            ' trimmed and null-terminated, so an 11-digit chunk plus its null
                            ' fills the 12-character field exactly.
                            str1 = Trim(Microsoft.VisualBasic.Mid(strRequest, lngChunkStart, intChunkSize)) & vbNullChar

                            buffer = buffer & str1.PadRight(12, vbNullChar)
                            ' With a chunk of at most 12 characters and a device of at most 16,
                            ' the part after strLength is 28 characters long. PadRight never
                            ' shortens, so longer values make the buffer longer.
                            buffer = buffer & gDevice.Device.PadRight(16, vbNullChar)
                            buffer = strLength & buffer
                            strLengthPrefix = Left(clsGeneral.dec2longstring(Len(buffer)), 2)

                            buffer = sendData & strLengthPrefix & buffer
                            ' The invoke ID equals the chunk's start position, so 14 digits are
                            ' sent as requests with IDs 1 and 12, carrying 11 and 3 digits.
                            InvokeID = CInt(lngChunkStart)
                            ret = cstaEscapeService(CInt(ACShandle), InvokeID, buffer)
                            add_ID(ret, gDevice.Device, "cstaEscapeService-send DTMF", "")
                    End Select
                    ' Each chunk's final buffer is logged in hex after it is sent, on both PBX
                    ' paths.
                    log_add("TSAPI", "Sent DTMF Private Data:")
                    log_add("TSAPI", "   " & clsGeneral.string2hex(buffer))
                Next

            Case 11, 12

            Case P_LIC_GET_REQ

            Case P_LIC_REL_REQ
                buffer = ""
                sendData = clsGeneral.hex2String("2B 0C 02 89 3D 2A 55") & New String(vbNullChar, 25)
                strLength = clsGeneral.hex2String("30 82 00 0E")
                ' The pad count comes from gDevice.Device's length even though devicevar is the
                ' text written. Two fixed characters follow the device field.
                buffer = buffer & devicevar & New String(vbNullChar, 12 - gDevice.Device.Length)
                buffer = buffer & clsGeneral.hex2String("F023")
                buffer = strLength & buffer
                strLengthPrefix = Left(clsGeneral.dec2longstring(Len(buffer)), 2)
                buffer = sendData & strLengthPrefix & buffer

                ' lngChunkStart is not assigned on this path, so InvokeID is 0 here. The same holds in
                ' Case 51.
                InvokeID = CInt(lngChunkStart)

                ret = cstaEscapeService(CInt(ACShandle), InvokeID, buffer)
                add_ID(ret, devicevar, "cstaEscapeService-ReqFunction", "")


            Case "HOLD"
                If SystemStatusCheck = False Then Exit Sub

                bHolded = False

                ' if (is CONNECTED OR IN INITIATED )pressed FLASH then
                '       DEAL
                'if NOT active conn then RECONNECT
                'does not work for MDE H.323, but does not seems to violate the specifications
                Select Case CurComm.CallData.ConnectionState
                    ' A connected or initiated call is put on hold. A held call is either
                    ' alternated with ActiveComm, on "MDE" when an active call exists, or simply
                    ' retrieved. Other states send nothing, and CurComm must not be Nothing.
                    Case AllCommunications.enumConnectionState.Connected, AllCommunications.enumConnectionState.Initiated
                        ret = cstaHoldCall(CInt(ACShandle), InvokeID, getConnID(CurComm), 0, Nothing) ' boolFalse
                        add_ID(ret, devicevar, "cstaHoldCall", "")
                    Case AllCommunications.enumConnectionState.Held
                        If (ActiveComm Is Nothing) = False And SettingsBS.strPBX.ToUpper = "MDE" Then
                            bHolded = True
                        End If
                        If bHolded Then
                            ' ActiveComm is passed as the connection to hold and CurComm as the
                            ' one to retrieve.
                            ret = cstaAlternateCall(CInt(ACShandle), InvokeID, getConnID(ActiveComm), getConnID(CurComm), Nothing)
                            add_ID(ret, devicevar, "cstaAlternateCall", "")
                        Else
                            ret = cstaRetrieveCall(CInt(ACShandle), InvokeID, getConnID(CurComm), Nothing)
                            add_ID(ret, devicevar, "cstaRetrieveCall", "")
                        End If

                End Select

            Case 51

                If SystemStatusCheck = False Then Exit Sub

                buffer = ""
                ' This request has the same layout as the license release request above, but with
                ' a different header byte and without the two trailing characters.
                sendData = clsGeneral.hex2String("2B 0C 02 89 3D 2A 54") & New String(vbNullChar, 25)
                strLength = clsGeneral.hex2String("30 82 00 10")
                buffer = buffer & devicevar & New String(vbNullChar, 12 - gDevice.Device.Length)
                buffer = strLength & buffer
                strLengthPrefix = Left(clsGeneral.dec2longstring(Len(buffer)), 2)

                buffer = sendData & strLengthPrefix & buffer
                InvokeID = CInt(lngChunkStart)
                ret = cstaEscapeService(CInt(ACShandle), InvokeID, buffer)
                add_ID(ret, devicevar, "cstaEscapeService-ACDRelinkPos", "")

        End Select
    End Sub

    ''' <summary>
    ''' The lookup is a linear, case-sensitive scan. The lock keeps other threads from changing the
    ''' collection during it. The result is False when the device is absent or when an exception
    ''' occurs.
    ''' </summary>
    Public Function isMonitored(ByVal strDevice As String) As Boolean
        Try
            SyncLock colMonXTable
                Dim t As clsMonXTable
                isMonitored = False
                For Each t In colMonXTable
                    If t.strDevice = strDevice Then
                        isMonitored = True
                        Exit For
                    End If
                Next
            End SyncLock
        Catch
        End Try
    End Function


    Public Sub DeflectCall(ByVal strDevice As String, ByVal strTarget As String, ByVal strCallID As String)


        Try
            ' Val turns a non-numeric call ID into 0, and CInt throws on a value beyond the
            ' Integer range. The device is null-padded to 69 characters.
            Dim buffer As String = clsGeneral.dec2longstring(CInt(Val(strCallID))) & strDevice.PadRight(69, Chr(0))
        Catch ex As Exception
            Try
                ' The log entry records the device, the server and the exception details, and a
                ' failure inside logging is swallowed as well.
                log_add("TSAPI", "Exception in DeflectCall: " & strDevice & "/" & ServerName & "  " + ex.Message + " " + ex.StackTrace)
            Catch
            End Try
        End Try


    End Sub

End Class
