' Handles one text message from the server connection: it strips an optional one-character prefix,
' URL-decodes the message when the sender's coding is "2", splits it on commas, and branches on
' the first field. Each branch updates shared state on the form. This state covers connection and
' licence flags, the downloaded settings file, the call-profile file, the journal, the phone
' books, buddy states and the instant-message window. Several branches form sequences that must
' arrive in order (SETTINGSBEGIN/DATA/END, PROFILEBEGIN/DATA/END, JOURNALBEGIN/DATA/END), because
' they build up form fields between calls. Almost every step swallows its own exceptions, so one
' bad field only skips that step or branch.
Imports System.Runtime.InteropServices
Imports SolvoLio.MyAnimator
Imports System.Text
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Threading.Thread
Imports DxVBLibA
Imports Microsoft.Win32
Imports System.IO
Imports System.Math

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "UDP data Receive"

    'Called from the connected clsSocketClient
    Public Sub DataReceivedFromServer(ByVal sender As clsSocketClient, ByVal Data As String)
        ' z3 holds the comma-separated fields of the whole message. z4 and z5 hold sub-fields
        ' split again on "$$" inside single fields, such as "device$$server" or
        ' "name$$number$$server".
        Dim z3() As String
        Dim z4() As String
        Dim z5() As String

        Dim g As AllBuddies.strucBuddy
        Dim c As AllCommunications.clsCommunication

        ' Gets at most the first 100 characters of the message, so that long payloads such as
        ' settings or phone-book blocks do not flood the TCP log.
        Dim sDataForTrace As String = ""
        Dim sDataForInMessage As String = ""
        Dim SwBSPhoneBookFound As Boolean
        Dim dLong0 As Long

        Dim iLanguageIndex As Integer
        Dim dTime0 As Double

        Dim objFile_iniBS As StreamWriter     'write data from server

        Dim MyPhoneBook As AllPhoneBooks.strucPhonebook
        Dim MyPhoneBookData As AllPhoneBooks.strucPhonebookData
        ' The nonce is the fourth field of GENERALMESSAGEDATA subtype 1. It is only needed to
        ' derive strResponseKey, which the licence branch later uses as a prefix length.
        Dim strResponseKeyNounce As String = ""
        Dim StrProfileInfo As String

        objFile_iniBS = Nothing
        SwBSPhoneBookFound = False
        MyPhoneBook = Nothing

        g = Nothing
        iLanguageIndex = 0
        ' Seconds since midnight, taken at entry. The TIME log line at the end subtracts this from
        ' the current value to report how long the handler ran.
        dTime0 = DateAndTime.Timer
        z3 = Nothing

        '---------remove TCP Prefix
        Try
            ' A leading character with code 63 is dropped before any other parsing. Without this,
            ' it would stay glued to the first field and no Case would match.
            If Asc(Strings.Left(Data, 1)) = 63 Then
                Data = (Mid(Data, 2))
            End If

            Try
                ' A greeting whose separators are still URL-encoded ("%2c" for a comma) switches
                ' this sender to coding "2". Because Coding2Client lives on the sender, every
                ' later message from that connection is also URL-decoded.
                If Data.StartsWith("GENERALMESSAGEDATA%2c") Then
                    sender.Coding2Client = "2"
                End If

                ' Decoding happens before the split, so encoded commas become real separators. For
                ' example, "GENERALMESSAGEDATA%2c1%2cSRV" becomes three fields:
                ' "GENERALMESSAGEDATA", "1" and "SRV".
                If sender.Coding2Client = "2" Then
                    Data = System.Web.HttpUtility.UrlDecode(Data)
                End If
            Catch
            End Try

            ' If anything above throws (for example Data is Nothing), z3 stays Nothing. Then z3(0)
            ' in the Select throws, and the outer Catch skips all handling except the timing log.
            z3 = Split(Data, ",")
        Catch
        End Try


        Try     'for logging
            ' Truncates to 100 characters for the trace. The full Data is still used for parsing
            ' below.
            If Data.Length > 100 Then
                sDataForTrace = Data.Substring(0, 100)
            Else
                sDataForTrace = Data
            End If
        Catch
        End Try
        Try     '
            log_add("TCP", "From RA-Server: " & sDataForTrace)
        Catch
        End Try
        '

        Try
            ' The loop body runs exactly once, because Exit Do follows the Select. GoTo
            ' ExitPrepNextFunc is the early exit used when no matching phone book exists.
            Do While True
                Select Case z3(0)
                    Case "GENERALMESSAGEDATA"

                        Try
                            ' A resvar of 99 means the default language from clsGeneral is used;
                            ' otherwise resvar is the row index into arrRes. The index is only
                            ' needed by the GENERALMESSAGEDATA subtypes below.
                            If SettingsBS.resvar = 99 Then
                                iLanguageIndex = clsGeneral.LanguageDefault()
                            Else
                                iLanguageIndex = SettingsBS.resvar
                            End If
                        Catch
                        End Try

                        ' The second field selects the greeting subtype. Val turns a missing or
                        ' non-numeric value into 0, which matches no Case and does nothing.
                        Select Case Val(z3(1))
                            Case 1
                                strBSServerReceivedName = z3(2)
                                ' A subtype-1 message needs at least four fields, because the
                                ' nonce is read from index 3. With three or fewer, the user is
                                ' told and the application ends through End.
                                If UBound(z3, 1) <= 2 Then
                                    MsgBox("RemoteAgent Server Version is not valid and must be upgraded.")
                                    End
                                End If
                                'calculate Response Key containing of "signature + reverse nounce"
                                strResponseKeyNounce = z3(3)
                                ' The response key is the encrypted reverse of the nonce. For
                                ' example, nonce "abc" is encrypted as "cba". A non-empty result
                                ' is taken as a successful handshake and marks the server
                                ' connected.
                                strResponseKey = clsGeneral.encrypt(StrReverse(strResponseKeyNounce))
                                If strResponseKey <> "" Then
                                    ConnectInfo.BSServerconnected = True
                                End If

                                'set Coding for communication TCP UTF8 Base64 zip
                                Try
                                    ' The sixth field, when present, sets the coding used on this
                                    ' connection from now on. If it is missing, the index error is
                                    ' swallowed and the coding stays as it was.
                                    sender.Coding2Client = z3(5)
                                Catch
                                End Try

                                Try
                                    ' The interval is in milliseconds, so 1,800,000 ms gives a
                                    ' keep-alive tick every 30 minutes once the handshake
                                    ' succeeds.
                                    BSServerKeepAlive_Timer.Interval = 1800000
                                    BSServerKeepAlive_Timer.Start()
                                Catch ex As Exception
                                End Try

                            Case 2
                                ' Only the first rejection of this kind adds its reason text,
                                ' because BSServerNotAllowed is set right after. Later repeats
                                ' just close the socket.
                                If Not BSServerNotAllowed Then
                                    If Splash.Visible Then
                                        Splash.SendToBack()
                                    End If
                                    ' The resource text carries the placeholders "xx1" and "xx2".
                                    ' These are replaced by the configured server name and device,
                                    ' and the result is appended on a new line to the running
                                    ' reason text.
                                    ConnectInfo.ReasonText = ConnectInfo.ReasonText & vbCrLf & arrRes(iLanguageIndex, 57).Replace("xx1", SettingsBS.BSServerNamevar).Replace("xx2", SettingsBS.devicevar)
                                    BSServerNotAllowed = True
                                End If
                                Try
                                    ' Closes the underlying client socket of the current TCP
                                    ' connection. Failures are ignored, so a socket that is
                                    ' already closed is not an error.
                                    oTCPConnection.SocketClient.mobjClient.Close()
                                Catch ex As Exception
                                End Try

                            Case 3
                                If Splash.Visible Then
                                    Splash.SendToBack()
                                End If
                                ' Subtype 3 appends the server's own reason text from the third
                                ' field as sent. Subtype 5 runs it through prepareFromSend first.
                                ' Neither subtype closes the socket.
                                ConnectInfo.ReasonText = ConnectInfo.ReasonText & vbCrLf & z3(2)
                                BSServerNotAllowed = True

                            Case 4
                                ' Subtype 4 uses a fixed resource text instead of server text and,
                                ' like subtype 2, closes the socket.
                                ConnectInfo.ReasonText = ConnectInfo.ReasonText & vbCrLf & arrRes(iLanguageIndex, 689)
                                BSServerNotAllowed = True
                                Try
                                    oTCPConnection.SocketClient.mobjClient.Close()
                                Catch ex As Exception
                                End Try

                            Case 5
                                If Splash.Visible Then
                                    Splash.SendToBack()
                                End If
                                ConnectInfo.ReasonText = ConnectInfo.ReasonText & vbCrLf & clsGeneral.prepareFromSend(z3(2))
                                BSServerNotAllowed = True

                            Case 6
                                ' Subtype 6 only raises the global gSuppressTSPIEscape flag.
                                ' Nothing in this handler clears it again.
                                gSuppressTSPIEscape = True
                        End Select

                    Case "CNF_GETLICENSEINFO"    'EV_LICENSESTATE, NumberOfLicenses, ReasonID, reasonText
                        Try
                            Dim strDecrypted As String = ""
                            Dim strEncrypted As String = ""
                            Dim strBSRes() As String
                            ' The encrypted licence payload is the fifth comma field. GetElement
                            ' is given the full Data string rather than z3.
                            strEncrypted = clsGeneral.GetElement(Data, ",", 4)
                            strDecrypted = clsGeneral.decrypt(strEncrypted)
                            ' Strips a prefix as long as strResponseKey from the decrypted text.
                            ' The rest must be "total/used/status". For example, "10/3/1" gives 10
                            ' licences, 10 − 3 = 7 free, and status "1" means success.
                            strDecrypted = strDecrypted.Substring(strResponseKey.Length)
                            strBSRes = Split(strDecrypted, "/")
                            ' Any status other than "1" resets all licence counters, including the
                            ' locally used count, and stores reason 9999. An exception anywhere in
                            ' decoding or splitting leaves the previous licence values unchanged.
                            If strBSRes(2) = "1" Then
                                goTSAPI.BPLicense.intNumberOfLicenses = Val(strBSRes(0))
                                goTSAPI.BPLicense.intNumberOfFreeLicenses = Val(strBSRes(0)) - Val(strBSRes(1))
                                goTSAPI.BPLicense.intReason = 0
                                goTSAPI.BPLicense.strReasonText = "success"
                            Else
                                goTSAPI.BPLicense.intNumberOfLicenses = 0
                                goTSAPI.BPLicense.intNumberOfFreeLicenses = 0
                                goTSAPI.BPLicense.intNumberOfLocalUsedLicenses = 0
                                goTSAPI.BPLicense.intReason = 9999
                                goTSAPI.BPLicense.strReasonText = "BS-server licensing failed"
                            End If
                        Catch
                        End Try

                        ' The fourth field carries the invoke ID of the request being answered.
                        ' The flag is raised only when it equals the ID currently awaited, so
                        ' stale confirmations are ignored. The same check appears in the other
                        ' CNF_ branches.
                        If WaitForBSInvokeID = Val(z3(3)) Then
                            WaitForBSInvokeIDOK = True
                        End If

                    Case "CLIENTUPDATEINFO"
                    Case "SMSRESPONSE"
                        'smsresponse data
                        SMSResponse_UpdateCommunications(z3)

                    Case "TRACEDATA"

                    Case "SETTINGSBEGIN"    'Beginn der Settings-Daten vom BPManager.exe
                        ' A new settings transfer starts. It clears the rejection flag and empties
                        ' the buffer that the SETTINGSDATA messages fill.
                        BSServerNotAllowed = False
                        strINIcontent = ""
                        Try
                            LicensedCompany = "NOT LICENSED!"
                            ' The company shown in the logo label stays "NOT LICENSED!" unless the
                            ' fourth field is non-blank. In that case it is decoded with ldRA3 and
                            ' parameter 5.
                            If (z3(3).Trim.Length > 0) Then
                                LicensedCompany = clsGeneral.ldRA3(z3(3), 5)
                            End If
                            LogoLabel.Text = LicensedCompany
                        Catch
                        End Try

                    Case "SETTINGSEND"
                        'Ende Steuerungs-Daten
                        'Write all values to SolvoLio.ini
                        If Len(strINIcontent) < 2 Then
                            ' Fewer than two buffered characters counts as a failed transfer. The
                            ' local SolvoLio.ini is kept, but settingsreadfinished is still set,
                            ' so startup carries on either way.
                            log_add("TCP", "INI-data from Server are not available or corrupted. Use local SolvoLio.ini Settings.")
                            MsgBox(arrRes(If(SettingsBS.resvar = 99, clsGeneral.LanguageDefault(), SettingsBS.resvar), 40), vbOKOnly, ProductName)
                            settingsreadfinished = True
                        Else
                            ' The buffer is decoded once, as a whole, after all SETTINGSDATA parts
                            ' have arrived. The parts are concatenated raw, with no separator.
                            strINIcontent = clsGeneral.prepareFromSend(strINIcontent)
                            Try
                                ' Overwrites (append False) the SolvoLio.ini file in the data
                                ' folder using UTF-16. It must be written and closed before
                                ' read_ini_BS below reads it back.
                                objFile_iniBS = New StreamWriter(appPathData & "SolvoLio.ini", False, System.Text.Encoding.Unicode)
                                objFile_iniBS.Write(strINIcontent)
                            Catch ex As Exception
                            End Try
                            Try
                                ' The close is in its own Try: if the constructor failed,
                                ' objFile_iniBS is Nothing, the Close throws, and the handler
                                ' still goes on to read the ini files.
                                objFile_iniBS.Close()
                            Catch ex As Exception
                            End Try
                            ' Reload order matters. First the server-supplied SolvoLio.ini, then
                            ' the incorporate file from the program folder (last argument True),
                            ' then the boot file. A later file presumably overlays the earlier
                            ' ones.
                            read_ini_BS("SolvoLio.ini", False, False)
                            read_ini_BS(appPath & "SolvoLio_incorporate.ini", False, True)
                            read_ini_boot_BS("SolvoLio_Boot.ini")
                            Try
                                'load Passwords in SettingsBS
                                SettingsBS.blfpasswordvar = clsGeneral.ldRA3(z3(3), 5)
                            Catch
                            End Try
                            Try
                                ' Both passwords come from the SETTINGSEND message itself (fourth
                                ' and fifth fields), not from the ini content. They are decoded
                                ' the same way as the licensed company name.
                                SettingsBS.blfmasterpasswordvar = clsGeneral.ldRA3(z3(4), 5)
                            Catch
                            End Try

                            Dim MyRATSAPIDevice As clsstrucDeviceList
                            MyRATSAPIDevice = Nothing
                            ' Looks up the device mapped to the current Windows user name. The
                            ' auto-logon password is copied only when that device is the
                            ' configured device, so another user's device never receives it.
                            MyRATSAPIDevice = GetDeviceFromUsername(My.User.Name)
                            If MyRATSAPIDevice IsNot Nothing Then
                                'store the password for auto-logon
                                If MyRATSAPIDevice.Device = SettingsBS.devicevar Then
                                    SettingsBS.LogonPassword = SettingsBS.blfpasswordvar
                                End If
                            End If

                            log_add("TCP", "SolvoLio.ini from the RA-Server received and stored in SolvoLio.ini")
                            strINIcontent = ""
                            settingsreadfinished = True
                        End If

                    Case "SETTINGSDATA" 'Settings-Datensatz  'must be computered to local SettingsBS Data
                        ' Only the fourth field of each part is appended. This makes the order of
                        ' SETTINGSDATA messages significant, and any commas beyond that field are
                        ' lost by the split.
                        strINIcontent = strINIcontent & z3(3)   'vorlaeufiged, nur ablegen, da nur ueber Einstellungen-Async-Read

                    Case "TEXTINFODATA"
                        g = New AllBuddies.strucBuddy
                        c = New AllCommunications.clsCommunication
                        c.CallData.ConnectionState = AllCommunications.enumConnectionState.InfoEvent
                        ' The fourth field is the info type and the fifth is the text. Type "254"
                        ' clears the info, type "0" sets it only when the text is non-empty, and
                        ' any other type sets it.
                        g.InfoBPType = z3(3)
                        g.InfoBPText = z3(4)
                        Try
                            Select Case g.InfoBPType
                                Case "254"
                                    g.InfoBPSet = False
                                Case "0"
                                    If g.InfoBPText.Length > 0 Then
                                        g.InfoBPSet = True
                                    Else
                                        g.InfoBPSet = False
                                    End If
                                Case Else
                                    g.InfoBPSet = True
                            End Select
                        Catch
                        End Try
                        ' Device and server come from the second and third fields. If they are
                        ' missing, the swallowed exception leaves the device empty, but
                        ' Make_Buddy_States is still called with it.
                        Dim MyDevice2 As clsStrucDevice
                        MyDevice2 = New clsStrucDevice
                        Try
                            MyDevice2.Device = z3(1)
                            MyDevice2.TSAPIComputer = z3(2)
                            c.Device = MyDevice2.Device
                            c.Computer = MyDevice2.TSAPIComputer
                        Catch
                        End Try
                        Make_Buddy_States(c, MyDevice2, g)

                    Case "EVSTATUPD", "EVSTATUPDMDEMONLIGHT" 'fortsetzen

                        Dim MyDevice As clsStrucDevice
                        c = New AllCommunications.clsCommunication
                        ' The second field has the form "device$$server". The third field is the
                        ' caller, the fourth the old-style state, the fifth the sub-state, and an
                        ' optional eighth field is the CTI call ID.
                        z4 = Split(z3(1), "$$")

                        ' The old numeric state is mapped to the enum. The buddy object g is only
                        ' created for Dialling, Ringback and Offline; for every other state it
                        ' stays Nothing, as set at entry.
                        c.CallData.ConnectionState = Communications.ConvertOldStateToConnectionState(z3(3))
                        c.CallData.ConnectionSubState = Val(z3(4))

                        Select Case c.CallData.ConnectionState
                            Case AllCommunications.enumConnectionState.Dialling
                                g = New AllBuddies.strucBuddy
                            Case AllCommunications.enumConnectionState.Ringback
                                g = New AllBuddies.strucBuddy
                            Case AllCommunications.enumConnectionState.Offline
                                g = New AllBuddies.strucBuddy
                                ' For Offline, the same fifth field that also fed
                                ' ConnectionSubState through Val is stored as the buddy's info
                                ' string.
                                g.InfoStringBS = z3(4)
                        End Select

                        MyDevice = New clsStrucDevice
                        Try
                            MyDevice.Device = z4(0)
                            MyDevice.TSAPIComputer = z4(1)
                            c.Device = MyDevice.Device
                            c.Computer = MyDevice.TSAPIComputer
                        Catch
                        End Try
                        Try
                            ' The call ID is read only when the message has at least eight fields,
                            ' so shorter updates leave CTI_CallID at its default.
                            If UBound(z3) >= 7 Then
                                c.CallData.CTI_CallID = Val(z3(7))
                            End If
                        Catch
                        End Try
                        Try
                            c.CallData.CTI_Caller = z3(2)
                        Catch
                        End Try
                        Try
                            ' Failures inside the buddy update are the only ones in this branch
                            ' that are logged, under the BLF category, instead of being silently
                            ' dropped.
                            Make_Buddy_States(c, MyDevice, g)
                        Catch ex As Exception
                            Try
                                log_add("BLF", "Exception in EVSTATUPD: " & ex.Message)
                            Catch
                            End Try
                        End Try
                    Case "EVFAXUPD" 'Faxinfo

                    Case "ACDGROUPINFO"
                        'Note ACD-gRoup-Status to the arrRaGroupLogonStates
                        dLong0 = 0
                        Dim iACDGroup As Integer
                        Dim strACDGroupLogInfo() As String
                        Do
                            ' Reads exactly eight group fields, at indices 1 to 8, each shaped
                            ' "group/state…". Each full field is stored in garrACDgroupLogOn under
                            ' the group number from its first part. For example, "3/1" is stored
                            ' at index 3.
                            iACDGroup = dLong0 + 1
                            strACDGroupLogInfo = Split(z3(iACDGroup), "/")
                            ' If the message has fewer than eight group fields, the index error
                            ' ends the whole handler through the outer Catch. Groups already
                            ' stored before that point are kept.
                            garrACDgroupLogOn(strACDGroupLogInfo(0)) = z3(iACDGroup)    '"1" "2" "11"
                            dLong0 = dLong0 + 1
                        Loop While dLong0 <= 7

                    Case "CALLERINFODATA"
                        c = New AllCommunications.clsCommunication
                        g = New AllBuddies.strucBuddy
                        c.CallData.ConnectionState = AllCommunications.enumConnectionState.InfoBackStageEvent

                        ' Caller info arrives as the fourth field. It is passed as an
                        ' InfoBackStageEvent for the device and server in the second and third
                        ' fields.
                        g.InfoStringBS = z3(3)

                        Dim MyDevice As clsStrucDevice
                        MyDevice = New clsStrucDevice
                        Try
                            MyDevice.Device = z3(1)
                            MyDevice.TSAPIComputer = z3(2)
                            c.Device = MyDevice.Device
                            c.Computer = MyDevice.TSAPIComputer
                        Catch
                        End Try
                        Make_Buddy_States(c, MyDevice, g)

                    Case "FEATUREDATA"
                        ' Each feature counts as supported only when its flag field is exactly
                        ' "1". Any other value, including an empty one, means unsupported.
                        gFeatureDataSupportedByServer.Diversion = (z3(3) = "1")
                        gFeatureDataSupportedByServer.Profile = (z3(4) = "1")
                        'set fooling prefence of BackStage server anA RA-Client
                        StatusForward.Enabled = gFeatureDataSupportedByServer.Diversion
                        StatusProfile.Enabled = gFeatureDataSupportedByServer.Profile

                        ' SIPDiversion is switched on exactly when the server lacks diversion. So
                        ' StatusForward ends up enabled in both cases; the only difference is
                        ' whether diversion is handled by SIP or by the server.
                        SettingsBS.SIPDiversion = Not gFeatureDataSupportedByServer.Diversion
                        If SettingsBS.SIPDiversion Then
                            StatusForward.Enabled = SettingsBS.SIPDiversion
                        End If
                        Try
                            log_add("INTERN", "RA-Server supports feature: Diversion = " & gFeatureDataSupportedByServer.Diversion)
                            log_add("INTERN", "RA-Server supports feature: Profile =   " & gFeatureDataSupportedByServer.Profile)
                        Catch
                        End Try

                    Case "PROFILEBEGIN"
                        Dim strArchiveFilename As String
                        strArchiveFilename = "CALLPROFILE.TXT"

                        Try
                            ' Opening without append and writing nothing truncates
                            ' CALLPROFILE.TXT. This way a new profile transfer never mixes with
                            ' lines from an earlier one.
                            objStreamWriterProfile = New StreamWriter(appPathData & strArchiveFilename, False, System.Text.Encoding.Unicode)
                            objStreamWriterProfile.Write("")
                            objStreamWriterProfile.Close()
                        Catch
                        End Try

                        strArchiveFilename = "CALLPROFILE.TXT"

                        Try
                            ' The writer is reopened in append mode and kept open in the form
                            ' field objStreamWriterProfile. Each following PROFILEDATA writes
                            ' through it, and PROFILEEND closes it.
                            objStreamWriterProfile = New StreamWriter(appPathData & strArchiveFilename, True, System.Text.Encoding.Unicode)
                        Catch
                        End Try
                    Case "PROFILEEND"
                        'read other pbs
                        Try
                            ' The close comes before read_profile_single, so the file is flushed
                            ' before it is read back. profile_check runs even if closing or
                            ' reading failed.
                            objStreamWriterProfile.Close()
                            read_profile_single()
                        Catch
                        End Try
                        profile_check()
                        'refresh abstimmen sonst doppelt aufgebaut, da von liste her aufgerufen
                        Try
                            If PropertiesWindow IsNot Nothing Then
                                PropertiesWindow.Profile_FillListView()
                            End If
                        Catch
                        End Try
                    Case "PROFILEDATA"
                        'Datensatz in File schreiben
                        StrProfileInfo = Mid(Data, 3 + Len(z3(0)) + Len(z3(1)))
                        ' StrProfileInfo was taken as the raw text after the first two fields and
                        ' their commas, so any commas inside the record are kept. For
                        ' "PROFILEDATA,7,a,b", Mid starts at 3 + 11 + 1 = 15 and yields "a,b".
                        Try
                            objStreamWriterProfile.WriteLine(StrProfileInfo)
                        Catch ex As System.Exception
                        End Try

                    Case "JOURNALBEGIN"
                        'alle Journal S?tze des Devices bzw User L?schen
                        JournalClearSpecificType(enumJournalTypRough.PhoneCall, enumJournalTypFine.NotSpecified)

                    Case "JOURNALEND"
                        ' After all JOURNALDATA records are added, the filter is applied, the list
                        ' is sorted (-1 for all three sort arguments), and the buddy update is
                        ' started.
                        Journal_FilterApply(Nothing)
                        Journal_SortNow(-1, -1, -1)
                        JournalBuddyUpdate_start()

                    Case "JOURNALDATA"
                        Try
                            Dim MyJournalData As New clsJournalData
                            ' Field layout: device, type, number, name, fallback date, unused
                            ' sixth field, status ID, duration, sortable date stamp, ID and
                            ' previous ID. Direction and the fine type are both taken from the
                            ' third field.
                            MyJournalData.Device = z3(1)
                            MyJournalData.Direction = z3(2)
                            MyJournalData.TypFine = z3(2)     'Type from server
                            MyJournalData.Number = prepare_number_incoming(z3(3), True, False)
                            MyJournalData.Name = z3(4)
                            MyJournalData.DateOrder = z3(9)
                            Try
                                'enhance precision to sec
                                Dim dtmTime0 As Date
                                ' The tenth field is read as a 14-digit stamp: year at 0–3, month
                                ' 4–5, day 6–7, hour 8–9, minute 10–11, second 12–13. This keeps
                                ' the time precise to the second.
                                dtmTime0 = TimeSerial(Val(MyJournalData.DateOrder.Substring(8, 2)), Val(MyJournalData.DateOrder.Substring(10, 2)), Val(MyJournalData.DateOrder.Substring(12, 2)))
                                MyJournalData.JournalDate = DateSerial(Val(MyJournalData.DateOrder.Substring(0, 4)), Val(MyJournalData.DateOrder.Substring(4, 2)), Val(MyJournalData.DateOrder.Substring(6, 2))) & " " & dtmTime0
                            Catch
                                Try
                                    ' If the stamp is too short or not numeric, the sixth field is
                                    ' parsed with CDate instead. If that fails too, the record
                                    ' keeps its default date and only a log entry is written.
                                    MyJournalData.JournalDate = CDate(z3(5))
                                Catch ex As Exception
                                    log_add("SERVER", "JOURNALDATA received: Cannot convert to date typ: " & ex.Message)
                                End Try
                            End Try
                            MyJournalData.StatusID = Val(z3(7))
                            MyJournalData.Duration = z3(8)
                            MyJournalData.Status = JournalGetValue_Status(MyJournalData.TypFine, MyJournalData.StatusID)
                            MyJournalData.ID = z3(10)
                            ' Prev_ID defaults to the record's own ID before the "9999" mapping
                            ' below. So an ID of "9999" with an empty twelfth field ends with
                            ' Prev_ID "9999" and ID "-1".
                            MyJournalData.Prev_ID = MyJournalData.ID
                            If (z3(11).Length > 0) Then
                                MyJournalData.Prev_ID = z3(11)
                            End If
                            If MyJournalData.ID = "9999" Then
                                MyJournalData.ID = "-1"
                            End If
                            JournalAddJournalData(MyJournalData)
                        Catch ex As Exception
                            log_add("SERVER", "JOURNALDATA received: Exception : " & ex.Message)
                        End Try

                    Case "JOURNALUPD"
                        Try
                            Dim MyJournalData As New clsJournalData
                            Dim strNumberOld As String = ""
                            MyJournalData.Device = z3(1)
                            ' Only the device, the normalized number and the ID (eighth field) are
                            ' taken from an update. The type and status are fixed to an answered
                            ' incoming call.
                            MyJournalData.Number = prepare_number_incoming(z3(2), True, False)
                            MyJournalData.ID = z3(7)
                            'remove after description field change in BS-server
                            MyJournalData.TypFine = enumJournalTypFine.CallIn
                            MyJournalData.StatusID = enumJournalStatus.Answered
                            ' The raw number, before prepare_number_incoming, is passed along with
                            ' the normalized one in MyJournalData.
                            strNumberOld = z3(2)
                            JournalUpdateJournalData(MyJournalData, strNumberOld)
                        Catch ex As Exception
                            log_add("SERVER", "JOURNALUPD received: Exception : " & ex.Message)
                        End Try
                    Case "PHONEBOOKDATA"
                        'alle Phonebook S?tze des Devices bzw User L?schen
                        'HIER BOOK RAUS FISCHEN AUS DER NEUEN BOOKLIST
                        'QUELLE; DEVICE oder CSTA

                        'FIND thePHONEBOOK by mDevice and Datasource is BS
                        MyPhoneBook = Nothing
                        ' Only the first phone book whose source is BSServerBMS receives the data.
                        ' If none exists, the handler jumps to ExitPrepNextFunc and the message is
                        ' dropped.
                        SwBSPhoneBookFound = False
                        For Each MyPhoneBook In Books.colPhonebooks
                            If MyPhoneBook.DataSource = AllPhoneBooks.enumDataSource.BSServerBMS Then
                                SwBSPhoneBookFound = True
                                Exit For
                            End If
                        Next MyPhoneBook
                        If Not SwBSPhoneBookFound Then
                            GoTo ExitPrepNextFunc
                        End If
                        With MyPhoneBook
                            ' The whole book and its grid are cleared first, so each PHONEBOOKDATA
                            ' message replaces the book completely rather than adding to it.
                            .Data.Clear()
                            .DataGrid.Rows.Clear()
                        End With

                        ' Records start at the fourth field. Each is decoded and then split on
                        ' "$$" into name, number and an optional server. A malformed record is
                        ' skipped by its own Catch without stopping the loop.
                        For dLong0 = 3 To UBound(z3)
                            Try
                                z5 = Split(clsGeneral.prepareFromSend(z3(dLong0)), "$$")
                                MyPhoneBookData = New AllPhoneBooks.strucPhonebookData
                                MyPhoneBookData.Number = z5(1)
                                MyPhoneBookData.Name = z5(0)
                                MyPhoneBookData.ID = clsGeneral.prepareToSend(MyPhoneBookData.Name)
                                Try
                                    ' The ID falls back in order: the encoded name, then the
                                    ' number, then a new GUID. This way no entry is left with an
                                    ' empty ID.
                                    If MyPhoneBookData.ID.Length = 0 Then
                                        MyPhoneBookData.ID = MyPhoneBookData.Number
                                    End If
                                    If MyPhoneBookData.ID.Length = 0 Then
                                        MyPhoneBookData.ID = System.Guid.NewGuid.ToString
                                    End If
                                Catch
                                End Try


                                ' Numbers longer than intMaxDigitInternalNumber count as business
                                ' numbers with no server. For example, with a limit of 4,
                                ' "0123456" is business and "123" is internal.
                                If MyPhoneBookData.Number.Length > SettingsBS.intMaxDigitInternalNumber Then
                                    MyPhoneBookData.Attribute = AllPhoneBooks.enumAttribute.Business
                                    MyPhoneBookData.Server = ""
                                    'Number without TrunkAccessCode
                                    If MyPhoneBook.CutTrunkAccessCode Then 'remove Trunkaccesscode
                                        MyPhoneBookData.Number = prepare_cutaccesscode(MyPhoneBookData.Number, False, "")
                                    End If
                                Else    'internal number, get the name
                                    MyPhoneBookData.Attribute = AllPhoneBooks.enumAttribute.Intern
                                    Try
                                        If UBound(z5) >= 2 Then
                                            MyPhoneBookData.Server = z5(2)
                                        End If
                                    Catch
                                    End Try
                                    ' An internal entry without its own server field inherits the
                                    ' third message field as its server.
                                    If MyPhoneBookData.Server.Length = 0 Then
                                        MyPhoneBookData.Server = z3(2)
                                    End If
                                End If

                                Dim swDoubleBookEntry As Boolean = False
                                ' When BPInternGetAllBooks is set, an entry whose name and number
                                ' both match an entry already in the book is skipped. Without this
                                ' setting, duplicates are kept.
                                If SettingsBS.BPInternGetAllBooks Then
                                    'check if the internal name is stored as business number simultaneously
                                    Dim MyOtherPhoneBookData As AllPhoneBooks.strucPhonebookData
                                    For Each MyOtherPhoneBookData In MyPhoneBook.Data
                                        If MyOtherPhoneBookData.Name = MyPhoneBookData.Name _
                                        AndAlso MyOtherPhoneBookData.Number = MyPhoneBookData.Number Then
                                            swDoubleBookEntry = True
                                            Exit For
                                        End If
                                    Next MyOtherPhoneBookData
                                End If
                                If Not swDoubleBookEntry Then
                                    MyPhoneBookData.PhoneBookGUID = MyPhoneBook.GUID
                                    If MyPhoneBookData.Name.Trim.Length > 0 Then
                                        ' Entries with a blank name are never added. Entries with
                                        ' no number are added only when NoEntryIfNoNumber is off.
                                        If Not SettingsBS.NoEntryIfNoNumber Or MyPhoneBookData.Number.Length > 0 Then
                                            MyPhoneBook.Data.Add(MyPhoneBookData)
                                        End If
                                    End If
                                End If
                            Catch
                            End Try
                        Next dLong0
                        ' The grid is refilled and the book is written out once after the loop,
                        ' not per record, and the journal-buddy update then runs.
                        Books.FillDataGrid(MyPhoneBook)
                        Books.WriteBook(MyPhoneBook.GUID, Nothing)
                        'anschlieSSend werden nun haltungen aufgelistet
                        JournalBuddyUpdate_start()

                    Case "PHONEBOOKDATALDAP"
                        'alle Phonebook S?tze des Devices bzw User L?schen
                        'HIER BOOK RAUS FISCHEN AUS DER NEUEN BOOKLIST
                        'QUELLE; DEVICE oder CSTA

                        'FIND thePHONEBOOK by mDevice and Datasource is BS
                        MyPhoneBook = Nothing
                        ' This looks for the BSServerCentral book. SwBSPhoneBookFound is not reset
                        ' in this branch; it still holds the False assigned at entry.
                        For Each MyPhoneBook In Books.colPhonebooks
                            If MyPhoneBook.DataSource = AllPhoneBooks.enumDataSource.BSServerCentral Then
                                SwBSPhoneBookFound = True
                                Exit For
                            End If
                        Next MyPhoneBook
                        If Not SwBSPhoneBookFound Then
                            GoTo ExitPrepNextFunc
                        End If
                        With MyPhoneBook
                            .Data.Clear()
                            .DataGrid.Rows.Clear()
                        End With

                        ' LDAP records start one field later, at the fifth field. Each may carry
                        ' up to eight "$$" parts: name, number, ID, email, attribute, picture
                        ' path, server and address.
                        For dLong0 = 4 To UBound(z3)
                            Try
                                z5 = Split(clsGeneral.prepareFromSend(z3(dLong0)), "$$")
                                MyPhoneBookData = New AllPhoneBooks.strucPhonebookData
                                MyPhoneBookData.Number = z5(1)
                                MyPhoneBookData.Name = z5(0)
                                ' Undefined is the default and is overwritten only when a fifth
                                ' part is present. Missing trailing parts leave their properties
                                ' at their defaults.
                                MyPhoneBookData.Attribute = AllPhoneBooks.enumAttribute.Undefined
                                Try
                                    If UBound(z5) >= 2 Then
                                        MyPhoneBookData.ID = z5(2)    'ID of LDAP-entry
                                    End If
                                    If UBound(z5) >= 3 Then
                                        MyPhoneBookData.Email = z5(3)    'email of LDAP-entry
                                    End If
                                    If UBound(z5) >= 4 Then
                                        MyPhoneBookData.Attribute = Val(z5(4))
                                    End If
                                    If UBound(z5) >= 5 Then
                                        MyPhoneBookData.PicturePathName = z5(5)
                                    End If
                                    If UBound(z5) >= 6 Then
                                        MyPhoneBookData.Server = z5(6)
                                    End If
                                    If UBound(z5) >= 7 Then
                                        MyPhoneBookData.Address = z5(7)
                                    End If
                                Catch
                                End Try
                                ' The LDAP ID is kept when supplied. Otherwise the same fallback
                                ' chain as the BMS book applies: encoded name, then number, then a
                                ' new GUID.
                                If MyPhoneBookData.ID.Length = 0 Then
                                    MyPhoneBookData.ID = clsGeneral.prepareToSend(MyPhoneBookData.Name)
                                End If
                                Try
                                    If MyPhoneBookData.ID.Length = 0 Then
                                        MyPhoneBookData.ID = MyPhoneBookData.Number
                                    End If
                                    If MyPhoneBookData.ID.Length = 0 Then
                                        MyPhoneBookData.ID = System.Guid.NewGuid.ToString
                                    End If
                                Catch
                                End Try
                                ' Each entry is passed through Books.EvaluatePhonedata before
                                ' being linked to the book's GUID. Unlike the BMS branch, there is
                                ' no duplicate check and no internal/business split by length.
                                Books.EvaluatePhonedata(MyPhoneBookData)
                                MyPhoneBookData.PhoneBookGUID = MyPhoneBook.GUID

                                If MyPhoneBookData.Name.Trim.Length > 0 Then
                                    If Not SettingsBS.NoEntryIfNoNumber Or MyPhoneBookData.Number.Length > 0 Then
                                        MyPhoneBook.Data.Add(MyPhoneBookData)
                                    End If
                                End If
                            Catch
                            End Try
                        Next dLong0
                        Books.FillDataGrid(MyPhoneBook)
                        Books.WriteBook(MyPhoneBook.GUID, Nothing)
                        'anschlieSSend werden nun haltungen aufgelistet
                        JournalBuddyUpdate_start()


                    Case "INSTANTMESSAGE"
                        Try
                            ' Replaces the whole message history with the decoded RTF from the
                            ' fourth field, then moves the caret to the end and scrolls so the
                            ' latest text is visible.
                            PhoneInstantMessage.RTFMessage.Rtf = clsGeneral.prepareFromSend(z3(3))
                            PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength
                            PhoneInstantMessage.RTFMessage.ScrollToCaret()
                        Catch
                        End Try

                    Case "INSTANTMESSAGEADD"
                        Dim aImage As System.Drawing.Image = Nothing
                        Try
                            MyPhoneBook = New AllPhoneBooks.strucPhonebook
                            ' The sender is looked up by number (fifth field) and server (sixth
                            ' field). On any match the first result is used, and its display
                            ' string becomes the header of the message.
                            If Books._SearchDevice(z3(4), z3(5), MyPhoneBook) > 0 Then
                                MyPhoneBookData = MyPhoneBook.Data.Item(1)
                                sDataForInMessage = Books.UniqueStringTo(MyPhoneBookData)

                                Try
                                    If MyPhoneBookData.PicturePathName.Length > 0 Then
                                        ' When the contact has a picture path, the image is
                                        ' fetched over the network through WebRequest and resized
                                        ' to 40. Any failure here leaves aImage as it was and
                                        ' skips the clipboard step.
                                        aImage = clsGeneral.ImageResize(System.Drawing.Image.FromStream(System.Net.WebRequest.Create(MyPhoneBookData.PicturePathName).GetResponse.GetResponseStream), 40)
                                    Else
                                        aImage = MainWindow.ImageListGeneral32.Images(GetManWomanImageKey(sDataForInMessage) & "WHITE")
                                    End If
                                    ' The picture is placed on the system clipboard so that Paste
                                    ' can insert it into the rich text box below. This replaces
                                    ' whatever the user had on the clipboard.
                                    Clipboard.SetImage(aImage)
                                Catch
                                End Try
                            Else
                                MyPhoneBookData = New AllPhoneBooks.strucPhonebookData
                                ' Unknown senders use the seventh field as the display name when
                                ' it is non-empty. Otherwise the name is built from the number and
                                ' server, and the default "MANWHITE" image is used.
                                If z3(6).Length > 0 Then
                                    sDataForInMessage = z3(6)
                                Else
                                    MyPhoneBookData.Number = z3(4)
                                    MyPhoneBookData.Server = z3(5)
                                    sDataForInMessage = Books.UniqueStringTo(MyPhoneBookData)
                                End If
                                Try
                                    aImage = MainWindow.ImageListGeneral32.Images("MANWHITE")
                                    Clipboard.SetImage(aImage)
                                Catch
                                End Try
                            End If

                            ' The header is formatted in the hidden RTFHelper box, bold and
                            ' underlined, and its Rtf is then inserted. This keeps the message
                            ' box's own formatting intact. The trailing spaces leave room for the
                            ' image.
                            PhoneInstantMessage.RTFHelper.Text = sDataForInMessage & ":   "     '3 spaces for Man
                            PhoneInstantMessage.RTFHelper.Font = New Drawing.Font(MyFonts.FontBigBold, Drawing.FontStyle.Bold Or Drawing.FontStyle.Underline)
                            PhoneInstantMessage.RTFHelper.ForeColor = GUIColorText1

                            ' Moves the selection to the end, so that SelectedRtf appends rather
                            ' than replacing selected text. A line break is added first only when
                            ' there is already history.
                            PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength         'Position to End
                            If PhoneInstantMessage.RTFMessage.TextLength > 0 Then
                                PhoneInstantMessage.RTFMessage.AppendText(vbCrLf)

                            End If
                            PhoneInstantMessage.RTFMessage.SelectedRtf = PhoneInstantMessage.RTFHelper.Rtf

                            If aImage IsNot Nothing Then
                                ' The image is pasted one character before the end, which places
                                ' it inside the header just inserted.
                                PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength - 1   'letztes Zeichen
                                ' The box is made writable only around Paste, because a read-only
                                ' rich text box does not accept pasted content.
                                PhoneInstantMessage.RTFMessage.ReadOnly = False
                                PhoneInstantMessage.RTFMessage.Paste()      'Dropdown-Bild oben links einsetzen
                                PhoneInstantMessage.RTFMessage.ReadOnly = True
                            End If

                            PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength

                            Dim strInstantMess As String
                            ' The message body is the decoded eighth field. It is inserted as RTF
                            ' at the end, after the header and image.
                            strInstantMess = clsGeneral.prepareFromSend(z3(7))

                            PhoneInstantMessage.RTFMessage.SelectedRtf = strInstantMess

                            PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength   'Position to End
                            PhoneInstantMessage.RTFMessage.ScrollToCaret()

                            ' If the incoming RTF equals what is in the send box, the send box is
                            ' emptied and its text color is reset to the toolbar's current color.
                            If PhoneInstantMessage.RTFMessageSend.Rtf = strInstantMess Then
                                'clear the message
                                PhoneInstantMessage.RTFMessageSend.Text = ""
                                PhoneInstantMessage.RTFMessageSend.ForeColor = PhoneInstantMessage.ToolStripButtonForeColor.ForeColor
                            End If

                            'Change the To target
                            If MainWindow.Visible AndAlso PhoneNewCombo.Text = PhoneNewComboSelections(3) Then   'IM  Window
                                ' When the main window shows the instant-message view, the
                                ' recipient field is set to the sender, unless the sender's number
                                ' is this client's own device. The reply box then gets focus.
                                If MyPhoneBookData.Number <> SettingsBS.devicevar Then      '3 = IM, nicht sich selber
                                    PhoneRichtTextTo.Text = sDataForInMessage
                                End If
                                PhoneInstantMessage.RTFMessageSend.Focus()
                            Else
                                'create balloon
                                MainWindow.NotifyIconMain.BalloonTipText = arrRes(SettingsBS.resvar, 1036) & " "
                                ' Otherwise the balloon text is built from a resource text and the
                                ' sender. The text is set even when NotifyWindowvar is off, but
                                ' then the balloon is not shown.
                                MainWindow.NotifyIconMain.BalloonTipText &= sDataForInMessage


                                If SettingsBS.NotifyWindowvar Then
                                    ' The timeout argument is in milliseconds: 24 × 60 × 60 × 1000
                                    ' = 86,400,000, one day.
                                    MainWindow.NotifyIconMain.ShowBalloonTip(24 * 60 * 60 * 1000)
                                    Dim MyClickInfo As New clsBalloonInfo
                                    ' ID −10 marks the balloon as a text message. The Tag carries
                                    ' the sender's details for whatever handles a click on the
                                    ' balloon.
                                    MyClickInfo.ID = -10   'Text-Message
                                    MyClickInfo.UniqueName = sDataForInMessage
                                    MyClickInfo.Name = MyPhoneBookData.Name
                                    MyClickInfo.Number = MyPhoneBookData.Number
                                    MainWindow.NotifyIconMain.Tag = MyClickInfo
                                End If
                            End If
                        Catch
                        End Try

                    Case "INSTANTMESSAGEERROR"
                        Try
                            Dim aListOfSends As New ArrayList
                            Dim z5List() As String
                            Dim z6List() As String
                            ' The fourth field lists the failed recipients separated by "||", each
                            ' as "number$$server".
                            z5List = Split(z3(3), "||")
                            For dLong0 = 0 To UBound(z5List)
                                Try
                                    z6List = Split(z5List(dLong0), "$$")
                                    sDataForInMessage = ""
                                    MyPhoneBook = New AllPhoneBooks.strucPhonebook
                                    ' Here only an exact single match in the phone books supplies
                                    ' the display name. Zero or several matches fall back to a
                                    ' name built from the raw number and server.
                                    If Books._SearchDevice(z6List(0), z6List(1), MyPhoneBook) = 1 Then
                                        MyPhoneBookData = MyPhoneBook.Data.Item(1)
                                        sDataForInMessage = Books.UniqueStringTo(MyPhoneBookData)
                                    Else
                                        MyPhoneBookData = New AllPhoneBooks.strucPhonebookData
                                        MyPhoneBookData.Number = z6List(0)
                                        MyPhoneBookData.Server = z6List(1)
                                        sDataForInMessage = Books.UniqueStringTo(MyPhoneBookData)
                                    End If
                                    ' A recipient whose part cannot be split is skipped. The error
                                    ' line lists only those that could be resolved, joined by ";
                                    ' ".
                                    aListOfSends.Add(sDataForInMessage)
                                Catch
                                End Try
                            Next dLong0

                            ' The failure note is always placed on a new line at the end of the
                            ' history, in the small bold font.
                            PhoneInstantMessage.RTFHelper.Text = "Failed sending to: " & Strings.Join(aListOfSends.ToArray, "; ")
                            PhoneInstantMessage.RTFHelper.Font = MyFonts.FontSmallBold
                            PhoneInstantMessage.RTFHelper.ForeColor = GUIColorText1

                            PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength         'Position to End
                            PhoneInstantMessage.RTFMessage.AppendText(vbCrLf)
                            PhoneInstantMessage.RTFMessage.SelectedRtf = PhoneInstantMessage.RTFHelper.Rtf

                        Catch
                        End Try

                    Case "SIPAUTHORIZATIONSTRING"
                        ' The SIP authorization string is taken from the second field and decoded
                        ' with prepareFromSend, unlike most other branches, which read from the
                        ' fourth field onward.
                        goSIP.SIPParam.SIP_Authorization = clsGeneral.prepareFromSend(z3(1))

                    Case "FAXTIFFDATA"
                    Case "CNF_REQSNAPSHOT"
                        ' A snapshot confirmation only releases the waiting flag when the invoke
                        ' ID in the fourth field matches. No snapshot data is read here.
                        If WaitForBSInvokeID = Val(z3(3)) Then
                            WaitForBSInvokeIDOK = True
                        End If

                    Case "CNF_MONITORDEVICE"
                        If WaitForBSInvokeID = Val(z3(3)) Then
                            WaitForBSInvokeIDOK = True
                        End If

                        'wird beantwortet mit "Monitor accepted"  CNF_MONITORDEVICE,sMyDeviceIPNumber$$
                    Case "CNF_REQFORWARD"
                        ' Same invoke-ID match as above; the forward request itself needs no
                        ' further handling in this branch.
                        If WaitForBSInvokeID = Val(z3(3)) Then
                            WaitForBSInvokeIDOK = True
                        End If

                    Case "CNF_REQFORWARDQUERY"
                        If WaitForBSInvokeID = Val(z3(3)) Then
                            WaitForBSInvokeIDOK = True
                        End If
                        c = New AllCommunications.clsCommunication
                        Dim MyDevice2 As clsStrucDevice
                        MyDevice2 = New clsStrucDevice
                        g = New AllBuddies.strucBuddy
                        c.CallData.ConnectionState = AllCommunications.enumConnectionState.DiversionEvent

                        '28.02.13, ver 0217 device includes the server name, sperate for seeking in buddies
                        z4 = Split(z3(1), "$$")  'Buddy.device des Queriers in z4(0)
                        'Grab the server info again from the received data
                        Try
                            ' The querying device is the part before "$$" in the second field. The
                            ' server comes from the third field, and falls back to the configured
                            ' server name when that field is missing.
                            MyDevice2.Device = z4(0)
                            MyDevice2.TSAPIComputer = z3(2)
                        Catch
                            MyDevice2.TSAPIComputer = SettingsBS.servernamevar
                        End Try
                        ' Also covers a third field that is present but empty. Without it the
                        ' diversion state would be filed under an empty server.
                        If MyDevice2.TSAPIComputer.Length < 1 Then
                            MyDevice2.TSAPIComputer = SettingsBS.servernamevar
                        End If
                        ' The diversion type (sixth field) and target (seventh field) go into the
                        ' buddy object, which is passed with a DiversionEvent state to
                        ' Make_Buddy_States.
                        g.DiversionTypeString = z3(5)
                        g.DiversionTarget = z3(6)
                        g.DiversionServer = MyDevice2.TSAPIComputer

                        'DeviceTo here be the Server
                        Make_Buddy_States(c, MyDevice2, g)
                    Case "CONNECTED"
                    Case "REJECTED"
                End Select
                ' This leaves the single-pass loop. Message types with empty Case bodies, and
                ' unknown types, end up here too.
                Exit Do
            Loop
' Jump target for the phone-book branches when no matching book exists. It sits inside the Try, so
' execution goes on to the timing log.
ExitPrepNextFunc:
        Catch
        End Try

        Try
            ' The elapsed time is logged only when TraceTimes is on. It is computed as the
            ' difference in seconds since midnight from the value stored at entry.
            If SettingsBS.TraceTimes Then
                log_add("TIME", "  --->DataReceivedFromServer lasted " & DateAndTime.Timer - dTime0 & " sec")
            End If
        Catch ex As Exception
            Try
                log_add("TIME", "  --->Exception in DataReceivedFromServer timer measurement " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try
    End Sub

#End Region

End Class
