' Builds and sends private escape requests over the CSTA link (license queries, a key press,
' voice-mail streaming, a directory name and version information) and holds helpers for call
' handling, polling, error text and device matching. Every request is built the same way: a fixed
' header string with zero padding, then a two-character length from dec2longstring, then a value
' block that begins with a four-character prefix followed by the fields. The request goes to
' cstaEscapeService with the shared ACShandle and InvokeID, and its return value is passed with a
' descriptive label to add_ID. Class state links the methods: BPLicense is reset before license
' requests, MyIPAddress caches the local address, and gDevice.Device is the device these requests
' and IsMyExtension refer to. ReadBuffer polls getBufferFromDLL for as long as dwACSHandle is
' nonzero, and most failures are logged through log_add or swallowed.
Partial Public Class clsTSAPI

    'this sub ensures all call on the device not being the reference call itself are on hold
    Sub SetAllSpeechToHold(ByVal oDevice As clsStrucDevice, ByVal CurComm As AllCommunications.clsCommunication)
        ' iRet serves only as a flag here: it becomes -1 once at least one hold has been sent, and
        ' that enables the wait below.
        Dim iRet As Integer
        Dim WaitTime As Object


        ' Any exception ends the method silently, so if one hold fails, the connections after it
        ' in the collection are not put on hold.
        Try
            Dim commCurComm As AllCommunications.clsCommunication
            Dim objRet As Object
            ' CurComm is compared by reference with IsNot, so only that exact object is skipped; a
            ' different object for the same call would still be put on hold.
            For Each commCurComm In oDevice.Communications.colCommunications
                If commCurComm IsNot CurComm Then
                    'Status = connected
                    If commCurComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected Then
                        ' getConnID supplies the connection identifier of the communication being
                        ' held; every hold uses the same shared InvokeID.
                        objRet = cstaHoldCall(CInt(ACShandle), InvokeID, getConnID(commCurComm, ""), 0, Nothing)

                        ' The return value is passed to add_ID under the label "cstaHoldCall", the
                        ' same bookkeeping each request in this class uses.
                        add_ID(objRet, devicevar, "cstaHoldCall", "")
                        iRet = -1
                    End If

                End If
            Next
            ' wait for res_id
            If iRet = -1 Then
                ' Timer counts seconds since midnight, so this spins about one second on the
                ' calling thread to give hold confirmations time to arrive, or until midnight. It
                ' runs only when at least one hold was sent.
                WaitTime = DateAndTime.Timer
                Do While DateAndTime.Timer - WaitTime < 1 And DateAndTime.Timer >= WaitTime
                Loop
            End If

        Catch
        End Try

    End Sub

    Public Function BPLicenseRequest(ByVal LicenseID As Integer) As Integer
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim strPrivdata1 As String
        Dim strProplen As String

        Dim iRet As Integer
        Try
            ' BPLicense is reset to zero counts, reason 9999 and "not executed" before sending, so
            ' a reader that looks before the answer is processed sees that marker and not values
            ' from an earlier request.
            BPLicense.intNumberOfLicenses = 0
            BPLicense.intNumberOfFreeLicenses = 0
            BPLicense.intReason = 9999
            BPLicense.strReasonText = "not executed"

            strPrivdata1 = ""
            ' request number of licensed and used licenses
            strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 2A 73") & New String(Chr(0), 25)

            strValueLength = clsGeneral.hex2String("30 82 00 01")

            ' The license ID travels as one character produced by Chr, not as a padded number.
            strPrivdata1 = Chr(LicenseID)
            ' The value block is the four-character prefix plus the one ID character, so Len gives
            ' 5 for the length field below.
            strPrivdata1 = strValueLength & strPrivdata1
            ' revise request for the second time 17-02-10
            strProplen = Left(clsGeneral.dec2longstring(Len(strPrivdata1)), 2)
            ' Only the first two characters of dec2longstring's output form the length field,
            ' placed between the header and the value block.
            strPrivdata1 = strPrivatedatavar & strProplen & strPrivdata1

            ' If an exception occurs before this call, iRet keeps its default 0 and the method
            ' returns 0.
            iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strPrivdata1)
            add_ID(iRet, devicevar, "cstaEscapeService-LicenseRequest", "")
        Catch ex As Exception
            log_add("TSAPI", "Exception in BPLicenseRequest: " & ex.Message & " " & ex.StackTrace)
        End Try
        Return iRet
    End Function

    Public Function MDELicenseRequest(ByVal LicenseRequestType As Integer, ByVal LicenseID As Integer, Optional ByVal IPAddress As String = "NOTSUPPLIED", Optional ByVal NumberOfLicenseUsed As Integer = 1) As Integer
        Dim bytIPAddress() As Byte
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim strValueIP As String = New String(Chr(0), 4)
        Dim strPrivdata1 As String
        Dim strProplen As String

        Dim iRet As Integer
        Try
            ' A get request clears the cached MyIPAddress, so when no address is passed the local
            ' address is looked up again below.
            Select Case LicenseRequestType
                Case P_LIC_GET_REQ
                    MyIPAddress = ""
            End Select
        Catch
        End Try
        Try
            ' "NOTSUPPLIED" is a sentinel default; any explicitly passed address, even an empty
            ' one, bypasses both the cache and the lookup.
            If IPAddress = "NOTSUPPLIED" Then
                IPAddress = MyIPAddress
                If IPAddress = "" Then
                    ' The first address the resolver returns for the host name is used, whatever
                    ' its address family.
                    bytIPAddress = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())(0).GetAddressBytes()
                    IPAddress = clsGeneral.IPByte_to_IPString(bytIPAddress)
                    MyIPAddress = IPAddress
                End If
            End If
            strValueIP = clsGeneral.IPString_to_4ByteString(IPAddress)
            'could be ByteString not available
        Catch
            ' If the lookup or the conversion throws, four zero characters fill the IP field and
            ' the request is still built and sent.
            strValueIP = New String(Chr(0), 4)
        End Try

        Try
            strPrivdata1 = ""
            ' A get request carries the ID, the count and the IP (6 characters); types 15 and 17
            ' carry the ID and the IP (5 characters). Any other type matches no case, so the
            ' zero-filled header and prefix from the declarations are sent with an empty body.
            Select Case LicenseRequestType
                Case P_LIC_GET_REQ 'ANNEX A "request for number of licenses"
                    BPLicense.intNumberOfLicenses = 0
                    BPLicense.intNumberOfFreeLicenses = 0
                    ' The local used-license count is preset to 1 along with the reset of the
                    ' other BPLicense fields.
                    BPLicense.intNumberOfLocalUsedLicenses = 1
                    BPLicense.intReason = 9999
                    BPLicense.strReasonText = "not executed"
                    strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 3F 0D") & New String(Chr(0), 25)
                    strValueLength = clsGeneral.hex2String("30 82 00 06")
                    strPrivdata1 = strPrivdata1 & Chr(LicenseID)
                    ' NumberOfLicenseUsed (default 1) is sent as a single character, like the ID.
                    strPrivdata1 = strPrivdata1 & Chr(NumberOfLicenseUsed)
                    strPrivdata1 = strPrivdata1 & strValueIP
                Case 15 'P_LIC_INC_REQ, ANNEX B "license_inc_req"
                    strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 3F 0F") & New String(Chr(0), 25)
                    strValueLength = clsGeneral.hex2String("30 82 00 05")
                    strPrivdata1 = strPrivdata1 & Chr(LicenseID)
                    strPrivdata1 = strPrivdata1 & strValueIP
                Case 17 'P_LIC_REL_REQ, ANNEX D "license_release_req"
                    strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 3F 11") & New String(Chr(0), 25)
                    strValueLength = clsGeneral.hex2String("30 82 00 05")
                    strPrivdata1 = strPrivdata1 & Chr(LicenseID)
                    strPrivdata1 = strPrivdata1 & strValueIP
            End Select

            ' For a get request: 1 ID + 1 count + 4 IP characters = 6, plus the 4-character prefix
            ' gives 10 for the length field.
            strPrivdata1 = strValueLength & strPrivdata1
            ' revise request for the second time 17-02-10
            strProplen = Left(clsGeneral.dec2longstring(Len(strPrivdata1)), 2)
            strPrivdata1 = strPrivatedatavar & strProplen & strPrivdata1

            iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strPrivdata1)
            ' The request is registered under gDevice.Device, while BPLicenseRequest uses
            ' devicevar.
            add_ID(iRet, gDevice.Device, "cstaEscapeService-MDELicenseRequest", "")
        Catch ex As Exception
            log_add("TSAPI", "Exception in MDELicenseRequest: " & ex.Message & " " & ex.StackTrace)
        End Try
        Return iRet
    End Function

    Public Sub TSAPIPressKey(ByVal digit As String)
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim strDevice As String
        Dim iRet As Integer
        Try
            ' Only the first character of digit is sent.
            digit = Left(digit, 1)
            ' The header is padded with PadRight to FORWARDINGCONFEVENT characters, whereas the
            ' other requests append 25 zero characters to it.
            strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 2A 08").PadRight(FORWARDINGCONFEVENT, Chr(0))
            strValueLength = clsGeneral.hex2String("30 82 00 24")
            ' The device is padded to 12 characters and the digit to 24; PadRight never truncates,
            ' so a longer device number lengthens the body.
            strDevice = gDevice.Device.PadRight(12, Chr(0))
            strDevice = strDevice & digit.PadRight(24, Chr(0))
            strDevice = strValueLength & strDevice
            ' With a device of up to 12 characters the value block is 4 + 12 + 24 = 40 characters
            ' long.
            Dim length As String = Left(clsGeneral.dec2longstring(Len(strDevice)), 2)
            strDevice = strPrivatedatavar & length & strDevice
            iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strDevice)
            ' Any failure is swallowed and the method returns nothing, so the caller cannot tell
            ' whether the key press was sent.
            add_ID(iRet, gDevice.Device, "cstaEscapeService-KeyPress", "")
        Catch
        End Try
    End Sub

    Sub ClearCollections()
        ' On Error Resume Next lets each remaining Clear run even if an earlier one throws.
        On Error Resume Next
        colMonXTable.Clear()
        colInvokeIDTable.Clear()
        colMonRetrialTable.Clear()
        colUMTextReqTable.Clear()
        arrListPhonebook.Clear()
        arrListJournals.Clear()
    End Sub

    Public Function TSAPIVersionInformation() As Integer
        Dim iRet As Integer
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim strPrivdata1 As String = ""
        Dim strProplen As String

        strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 2A 6E") & New String(Chr(0), 25)
        ' "n" 6e ANNEX A "request for version information"
        ' one request, on response from the TSAPI line ( in the event shell)

        strValueLength = clsGeneral.hex2String("05 00")
        ' The value block here is only this two-character string, with no four-character prefix,
        ' so the length field is computed from 2.
        strPrivdata1 = strValueLength

        strProplen = Left(clsGeneral.dec2longstring(Len(strPrivdata1)), 2)
        strPrivdata1 = strPrivatedatavar & strProplen & strPrivdata1
        ' This method has no Try block, so an exception from building or sending the request
        ' reaches the caller.
        iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strPrivdata1)
        add_ID(iRet, gDevice.Device, "cstaEscapeService-ReqFunction - VersionInformation", "")
        Return iRet
    End Function

    Public Function get_TerminalType(ByVal dwTerminalVersion As Long, ByVal iTerminalVersion As Long) As String
        ' A version index above the upper bound of TerminalType falls back to entry 0.
        If dwTerminalVersion > UBound(TerminalType) Then
            dwTerminalVersion = 0
        End If
        Dim strTerminalType As String = TerminalType(dwTerminalVersion)

        ' The "xxx" placeholder becomes iTerminalVersion - 1 for versions 2 and 3 (giving "1" or
        ' "2") and "0" for every other version.
        Select Case iTerminalVersion
            Case 2 To 3
                strTerminalType = strTerminalType.Replace("xxx", iTerminalVersion - 1)
            Case Else
                strTerminalType = strTerminalType.Replace("xxx", "0")
        End Select

        ' For index 35 the table text is replaced by a fixed name for versions 0 to 3; other
        ' versions keep the placeholder-replaced text.
        If dwTerminalVersion = 35 Then
            Select Case iTerminalVersion
                Case 0
                    strTerminalType = "DBC201"
                Case 1
                    strTerminalType = "DBC210"
                Case 2, 3
                    strTerminalType = "DBC220"
                Case Else

            End Select
        End If
        Return strTerminalType
    End Function

    Public Function IsMyExtension(ByVal strNumber As String) As Boolean
        Try
            ' A Nothing argument throws here; the exception is caught and the method returns
            ' False.
            If strNumber.Length = 0 Then
                Return False
            End If
            ' Besides an exact match with the device, the public forms are checked only when
            ' strOwnPublic is set. For example, with strOwnPublic "123" and device "45", both
            ' "12345" and predigits & area code & "12345" match.
            If strNumber = gDevice.Device Then
                Return True
            ElseIf SettingsBS.strOwnPublic.Length > 0 Then
                If strNumber = SettingsBS.strOwnPublic & gDevice.Device Then
                    Return True
                End If
                If strNumber = SettingsBS.strPredigitsNational & SettingsBS.strAreaCode & SettingsBS.strOwnPublic & gDevice.Device Then
                    Return True
                End If
            End If
        Catch
        End Try
        Return False
    End Function

    Sub ReadBuffer()
        Try
            ' The loop continues while dwACSHandle converts to True, that is while it is nonzero,
            ' and it blocks the calling thread until then.
            Do While dwACSHandle
                ' The busy flag is cleared only after getBufferFromDLL returns normally; after an
                ' exception it stays True until the next pass sets it again.
                getBufferFromDLL_isbusy = True
                getBufferFromDLL_countExitConsecutive = 0
                Try
                    Dim pollLongReadoutCount As Integer = getBufferFromDLL()
                    getBufferFromDLL_isbusy = False
                Catch ex As Exception
                    Try
                        log_add("TSAPI", "Execption in ReadBuffer " & ex.Message & " " & ex.StackTrace)
                    Catch
                    End Try
                End Try
                ' The pause of intBufferReadSleep milliseconds between polls applies after failed
                ' polls as well as successful ones.
                Threading.Thread.Sleep(intBufferReadSleep)
            Loop
            log_add("TSAPI", ServerName & "  ReadBuffer exited loop")
            log_add("TSAPI", ServerName & "  ReadBuffer exited")
        Catch ex As Exception
            Try
                log_add("TSAPI", ServerName & "  ReadBuffer exception:" & ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Public Function errorGetString(ByVal messcode As Long, ByVal errcode As Long, ByRef boolErrImportant As Boolean) As String
        Dim strReturn As String = ""
        ' The flag is reset first so that it always reflects only this call.
        boolErrImportant = False
        ' Only message codes 89 and 96 combined with error codes 110, 111 or 200 to 214 produce
        ' text; every other combination returns an empty string.
        Select Case messcode
            Case 89, 96
                Select Case errcode
                    Case 110 To 214
                        Select Case errcode
                            Case 110
                                strReturn = "Feature not licensed"
                                ' Only codes 110 and 111 mark the error as important.
                                boolErrImportant = True
                            Case 111
                                strReturn = "Maximum number of users exceeded"
                                boolErrImportant = True
                            Case 200
                                strReturn = "Invalid directory number"
                            Case 201
                                strReturn = "Extension number is not monitored"
                            Case 202
                                strReturn = "Invalid PIN code"
                            Case 203
                                strReturn = "Voice mail resources not available"
                            Case 204
                                strReturn = "Internal congestion"
                            Case 205
                                strReturn = "PIN change required"
                            Case 206
                                strReturn = "Function not supported in this SW version"
                            Case 207
                                strReturn = "Wrong function"
                            Case 208
                                strReturn = "Busy processing previous request"
                            Case 209
                                strReturn = "Invalid command"
                            Case 210
                                strReturn = "command received in invalid state"

                            Case 211
                                strReturn = "Insufficient rights to execute function"
                            Case 212
                                strReturn = "Invalid reference number"
                            Case 213
                                strReturn = "Invalid storage unit ID"
                            Case 214
                                strReturn = "Wrong process"
                            Case Else

                        End Select
                End Select
        End Select
        Return strReturn

    End Function

    Sub CallDataAnalyse(ByVal dwHandle As Long,
                        ByRef CurComm As AllCommunications.clsCommunication, ByRef oDevice As clsStrucDevice)
        Try
            Try
                ' For H323 status updates the communication is stamped with the current Timer
                ' value and added to Comm_TSAPI_Correlation; an exception in this step is
                ' swallowed.
                If protocolvar = enumProtocol.TSAPI_H323 And CurComm.CallData.MessageType = ("EVSTATUPD") Then
                    CurComm.CallData.TAPI_CorrelationTime = DateAndTime.Timer
                    Comm_TSAPI_Correlation.Add(CurComm)
                End If
            Catch
            End Try
            If False And protocolvar = enumProtocol.TSAPI_H323 And CurComm.CallData.MessageType = ("EVSTATUPD") Then
                CurComm.CallData.TAPI_CorrelationTime = DateAndTime.Timer
                Comm_TSAPI_Correlation.Add(CurComm)
            Else
                ' CurComm and oDevice are passed ByRef, so CallDataAnalyse2 can replace the
                ' references the caller holds.
                CallDataAnalyse2(dwHandle, CurComm, oDevice)
            End If
            Return
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each later test overwrites the earlier result. Priority from low to high is: bit 1 gives
    ''' FORWARDED, otherwise the FORWARDINGCONFEVENT bit gives HEARD or else NEW; then &amp;H40
    ''' gives STORED, &amp;H8 SENTBACK, and &amp;H10 or &amp;H80 KILL. For example, &amp;H41 gives
    ''' STORED and &amp;H18 gives KILL.
    ''' </summary>
    Public Function getMessProperty(ByVal dwMessProperty As Integer) As String

        Select Case True
            Case (dwMessProperty And 1) <> 0
                getMessProperty = ("FORWARDED")
            Case Else
                getMessProperty = "NEW"
        End Select
        Select Case True
            Case getMessProperty <> ("FORWARDED")
                Select Case True
                    Case (dwMessProperty And FORWARDINGCONFEVENT) <> 0
                        getMessProperty = ("HEARD")
                    Case Else
                        getMessProperty = ("NEW")
                End Select
        End Select
        Select Case True
            Case (dwMessProperty And &H40) <> 0
                getMessProperty = ("STORED")
        End Select

        Select Case True
            Case (dwMessProperty And &H8) <> 0
                getMessProperty = ("SENTBACK")
        End Select
        Select Case True
            Case (dwMessProperty And &H10) <> 0
                getMessProperty = ("KILL")
        End Select
        Select Case True
            Case (dwMessProperty And &H80) <> 0
                getMessProperty = ("KILL")
        End Select
    End Function

    Public Function UM_SessionStreaming(ByVal strDevice As String, ByVal strVMreference As String, ByVal dwStreamingType As Long, ByVal dwControl As Long, Optional ByVal sendDevice As String = "") As Long
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim strPrivdata1 As String
        Dim strProplen As String
        Dim iRet As Long
        Try
            ' Types 5, 6 and 9 read the first part of the "/"-separated reference, and types 6 and
            ' 9 also read the second. A missing part throws, the exception is logged, and the
            ' method returns 0.
            Dim arrstrVMreference() As String = Split(strVMreference, "/")
            strPrivdata1 = ""
            'ANNEX E 124 "UM Session Streaming req"
            strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 2A 5F") & New String(Chr(0), 25)
            strValueLength = clsGeneral.hex2String("30 82 00 33")

            ' The first field is the device padded to 16 characters; a longer device makes the
            ' padding length negative, which throws and is logged.
            strPrivdata1 = strPrivdata1 & strDevice & New String(Chr(0), 16 - Len(strDevice))

            ' For type 1, strDevice is replaced by the mailbox setting after the first field was
            ' built, so the later mailbox field and add_ID use the mailbox.
            Select Case dwStreamingType
                Case 1
                    strDevice = SettingsBS.strMailbox
                Case 5, 6, 9, 10
                    strDevice = strDevice
            End Select

            strPrivdata1 = strPrivdata1 & Chr(dwStreamingType) 'Element3: type of info (utterance, main CAF etc)
            ' The password is padded to 5 characters; a longer password throws in the same way as
            ' an oversized device.
            strPrivdata1 = strPrivdata1 & SettingsBS.strMailboxPassword & New String(Chr(0), 5 - Len(SettingsBS.strMailboxPassword)) 'Element4: 5 Character mailbox password
            ' Types 6 and 10 carry no control character or mailbox field here.
            Select Case dwStreamingType
                Case 5 'ECSR_UTTERANCE
                    strPrivdata1 = strPrivdata1 & Chr(dwControl)
                Case 6, 10
                Case Else
                    strPrivdata1 = strPrivdata1 & Chr(dwControl)

                    'Element5: Mailbox-number
                    Select Case dwControl
                        ' Control 14 puts sendDevice into the mailbox field instead of strDevice.
                        Case 14
                            strPrivdata1 = strPrivdata1 & sendDevice & New String(Chr(0), 12 - Len(sendDevice))
                        Case Else
                            strPrivdata1 = strPrivdata1 & strDevice & New String(Chr(0), 12 - Len(strDevice))
                    End Select
            End Select

            Select Case dwStreamingType
                Case 5 'ECSR_UTTERANCE
                    ' The first reference part is converted with Val and sent as a single
                    ' character.
                    strPrivdata1 = strPrivdata1 & Chr(Val(arrstrVMreference(0)))
                    If Val(arrstrVMreference(0)) = 8 Or Val(arrstrVMreference(0)) = 2 Or Val(arrstrVMreference(0)) = 14 And dwControl = 3 Then
                        strPrivdata1 = strPrivdata1 & New String(Chr(0), P_LIC_GET_REQ)
                    Else
                        strPrivdata1 = strPrivdata1 & New String(Chr(0), P_LIC_GET_REQ)
                    End If
                    strPrivdata1 = strPrivdata1 & New String(Chr(0), 14)
                Case 6 'ECSR_PREFIX
                    strPrivdata1 = strPrivdata1 & Chr(Val(arrstrVMreference(0)))
                    ' The second reference part becomes a two-character number through
                    ' dec2longstring.
                    strPrivdata1 = strPrivdata1 & Left(clsGeneral.dec2longstring(Val(arrstrVMreference(1))), 2)
                    strPrivdata1 = strPrivdata1 & strDevice & New String(Chr(0), 12 - Len(strDevice)) & Chr(0)
                    strPrivdata1 = strPrivdata1 & New String(Chr(0), P_LIC_GET_REQ)
                Case 9
                    strPrivdata1 = strPrivdata1 & Chr(Val(arrstrVMreference(0)))
                    strPrivdata1 = strPrivdata1 & Left(clsGeneral.dec2longstring(Val(arrstrVMreference(1))), 2)

                    ' For type 9, control 4 or 14 puts sendDevice into the 12-character field;
                    ' every other control uses strDevice.
                    Select Case dwControl
                        Case 4, 14
                            strPrivdata1 = strPrivdata1 & sendDevice & New String(Chr(0), 12 - Len(sendDevice))
                        Case Else
                            strPrivdata1 = strPrivdata1 & strDevice & New String(Chr(0), 12 - Len(strDevice))
                    End Select
                    strPrivdata1 = strPrivdata1 & New String(Chr(0), 1)
                Case 10
                    ' For type 10, sendDevice is padded to only 4 characters and followed by a
                    ' zero character.
                    strPrivdata1 = strPrivdata1 & sendDevice & New String(Chr(0), 4 - Len(sendDevice)) & Chr(0)
                    strPrivdata1 = strPrivdata1 & New String(Chr(0), MAKECALLCONFEVENT)
                Case Else
                    strPrivdata1 = strPrivdata1 & New String(Chr(0), 16)
            End Select
            ' Every branch must produce exactly 51 characters; otherwise a message box is shown
            ' and the method exits without sending, returning 0.
            If Len(strPrivdata1) <> 51 Then
                MsgBox("Coding error in U_SessionStreaming")
                GoTo exit1
            End If

            strPrivdata1 = strValueLength & strPrivdata1
            strProplen = Left(clsGeneral.dec2longstring(Len(strPrivdata1)), 2)
            strPrivdata1 = strPrivatedatavar & strProplen & strPrivdata1
            ' The shared InvokeID is set to 6 before sending and keeps that value for any request
            ' sent afterwards.
            InvokeID = 6
            iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strPrivdata1)
            UM_SessionStreaming = iRet
            ' The control value is appended to the label, so each streaming command is registered
            ' separately.
            add_ID(iRet, strDevice, "cstaEscapeService-StreamingSession, command=" & dwControl, "")
        Catch ex As Exception
            Try
                log_add("TSAPI", "Exception in UM_SessionStreaming: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try
exit1:
    End Function

    Public Function SetDirectoryname(ByVal strDevice As String, ByVal strID As String, ByVal strName As String) As Integer
        Dim strValueLength As String = New String(Chr(0), 4)
        Dim iRet As Long
        Dim iRet2 As Integer
        Dim strPrivatedatavar As String = New String(Chr(0), FORWARDINGCONFEVENT)
        Dim strProplen As String
        Dim strPrivdata1 As String = ""
        Try

            strPrivdata1 = ""
            strPrivatedatavar = clsGeneral.hex2String("2B 0C 02 89 3D 2A 7B") & New String(Chr(0), 25)

            strValueLength = clsGeneral.hex2String("30 82 01 04")
            ' strID is inserted without padding, so its length changes the body length, while the
            ' name is padded to 256 characters.
            strPrivdata1 = strPrivdata1 & strID
            strPrivdata1 = strPrivdata1 & strName & New String(Chr(0), 256 - Len(strName))
            strPrivdata1 = strValueLength & strPrivdata1
            strProplen = Left(clsGeneral.dec2longstring(Len(strPrivdata1)), 2)
            strPrivdata1 = strPrivatedatavar & strProplen & strPrivdata1
            InvokeID = 6
        Catch ex As Exception
            Try
                log_add("TSAPI", "Alpha Tag request: SetDirectoryName exception " & ex.Message & ex.StackTrace)
            Catch

            End Try

        End Try
        ' Building, sending, converting and registering each have their own Try block, so a
        ' failure in one step is logged and the next step still runs.
        Try
            iRet = cstaEscapeService(CInt(ACShandle), InvokeID, strPrivdata1)
        Catch ex As Exception
            Try
                log_add("TSAPI", "Alpha Tag request: cstaEscapeService exception " & ex.Message & ex.StackTrace)
            Catch

            End Try

        End Try
        Try
            ' Converting the Long result to Integer throws on overflow; in that case iRet2 keeps 0
            ' and the method returns 0.
            iRet2 = iRet
        Catch ex As Exception
            Try
                log_add("TSAPI", "Alpha Tag request: SetDirectoryname=x failed " & ex.Message & ex.StackTrace)
            Catch

            End Try

        End Try
        Try
            ' The name is included in the add_ID label, so each directory-name request is
            ' registered with its own text.
            add_ID(iRet, strDevice, "cstaEscapeService-DirectoryNameInformation - " & strName, "")
        Catch ex As Exception
            Try
                log_add("TSAPI", "Alpha Tag request: SetDirectorynam add_ID failed " & ex.Message & ex.StackTrace)
            Catch
            End Try
        End Try
        Return iRet2
    End Function

End Class
