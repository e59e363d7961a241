' Turns events from several telephony sources into button states and call-record updates on the
' main form. Modem events from the JulMar ATAPI wrapper and TAPI 3 call-state events follow the
' same path. Each looks up a record in the shared Communications collection by CTI_CallID and adds
' a new one when the call is unknown. It then maps the source's own state onto the common
' ConnectionState and call-state enums and hands the record to an analysis routine:
' goTSAPI.CallDataAnalyse for the modem, or CallDataAnalyseTAPI for TAPI 3. TAPI 3 call-state
' events also keep the current call in globals on goTAPI, and TAPI 3 media events switch video on.
' WAP data is split by its second character into connection replies, which set
' modWAP.WAPconnected, and push messages, whose body goes through modWAP state into a tree view.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Management
Imports System.Web
Imports System.Security.Cryptography
Imports AxPortSIPCoreLibLib
Imports AxDeviceManagerLibLib
Imports Google.GData.Extensions
Imports Google.GData.Client
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Net.Mail
Imports System.Threading.Timer
Imports System.Xml.XPath

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the enabled state of the UM play and stop buttons and the look of the record button
    ''' from the state passed in. Values outside the four named states leave every button as it is.
    ''' </summary>
    Public Sub UM_SetMessageButtons(ByVal curUMState As Long)

        ' Access disables play and stop. Wait enables both. Play only disables stop and leaves
        ' play as it was. Record only enables stop.
        Select Case curUMState
            Case modApplication.UMStates.access
                NewUMTSI_Play.Enabled = False
                NewUMTSI_Stop.Enabled = False
            Case modApplication.UMStates.play
                NewUMTSI_Stop.Enabled = False
            Case modApplication.UMStates.record
                NewUMTSI_Stop.Enabled = True
            Case modApplication.UMStates.wait
                NewUMTSI_Play.Enabled = True
                NewUMTSI_Stop.Enabled = True
            Case Else
        End Select

        ' Both branches reset the record button's Tag to RED. Only the wait state leaves
        ' NewUMTSI_Record_Timer running. Access, play and record stop it and put the RECORD image
        ' back.
        Select Case curUMState
            Case modApplication.UMStates.access, modApplication.UMStates.play, modApplication.UMStates.record
                Me.NewUMTSI_Record_Timer.Stop()
                NewUMTSI_Record.Tag = "RED"
                NewUMTSI_Record.Image = Me.ImageListGeneral16.Images("RECORD")
            Case modApplication.UMStates.wait
                NewUMTSI_Record.Tag = "RED"
                Me.NewUMTSI_Record_Timer.Start()
        End Select

    End Sub

    ''' <summary>
    ''' Handles one block of WAP data. The second character selects a connection reply or a data
    ''' push. Every failure, including data shorter than three characters, is swallowed by the outer
    ''' Try, so the caller never sees an exception.
    ''' </summary>
    Public Sub DataReceivedFromWAP(ByVal Data As String)

        Dim curPos As Integer
        Dim WAPcallInfos As New ArrayList
        Dim WAPcallInfo As modWAP.clsWAPCallInfo

        Dim strData As String = Data

        ' Logging is kept in its own Try so a failure in the hex conversion cannot stop the
        ' parsing below.
        Try
            modApplication.log_add("WAP", "WAP Received: " & clsGeneral.string2hex(strData))
        Catch ex As Exception

        End Try

        Try
            ' Substring is zero-based, so index 1 is the second character. Its character code (4
            ' or 6) picks the branch. Any other code is ignored.
            Select Case Asc(Data.Substring(1, 1))
                Case 4 'connect
                    Select Case Asc(Data.Substring(2, 1))
                        ' The third character decides the connection result. Code 32 is logged as
                        ' 200 OK and sets WAPconnected. Code 67 is logged as Forbidden. Every
                        ' other code is logged with its decimal value. Both of these other cases
                        ' clear WAPconnected.
                        Case 32
                            modWAP.WAPconnected = True
                            modApplication.log_add("WAP", "WAP Reply: 200 OK")
                        Case 67
                            modApplication.log_add("WAP", "WAP Reply: refused: " & Asc(Data.Substring(2, 1)) & " (dec) Forbidden")
                            modWAP.WAPconnected = False
                        Case Else
                            modApplication.log_add("WAP", "WAP Reply: refused: " & Asc(Data.Substring(2, 1)) & " (dec)")
                            modWAP.WAPconnected = False
                    End Select
                Case 6 'data push received
                    ' InStr is one-based and returns 0 when there is no zero byte. The push is
                    ' parsed only when the first zero byte sits at one-based position 1 to 99.
                    curPos = InStr(strData, Chr(0))
                    If curPos > 0 And curPos < 100 Then 'there should be a 0 byte in the first 100 bytes due to many headers.....
                        ' Worked example: a zero byte at one-based position 10 (index 9) gives
                        ' curPos 15. Substring(14) then starts at index 14, so the zero byte and
                        ' the four characters after it are dropped. If the string ends before that
                        ' index, Substring throws and the push is dropped silently.
                        curPos = curPos + 5
                        ' The payload and a read position reset to 0 are left in modWAP fields.
                        ' WMLAnalyse is given only the tree view, so these fields must be set
                        ' before it runs.
                        modWAP.curPos = 0
                        modWAP.strData = strData.Substring(curPos - 1)
                        modApplication.log_add("WAP", "WAP Push Data: " & clsGeneral.string2hex(modWAP.strData))

                        ' The tree is cleared first so that WMLAnalyse starts from an empty tree.
                        ' WMLGetCallInfo then reads the call infos back out of that same tree. At
                        ' present each call id is only logged.
                        modApplication.Window2.TreeView1.Nodes.Clear()
                        modWAP.WMLAnalyse(modApplication.Window2.TreeView1)

                        WAPcallInfos = modWAP.WMLGetCallInfo(modApplication.Window2.TreeView1)

                        For Each WAPcallInfo In WAPcallInfos
                            modApplication.log_add("WAP", "WAP CallID: " & WAPcallInfo.CallID)
                        Next
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub


#Region "Data received from TAPI-device an other computer"

    ''' <summary>
    ''' Handles a call-state change from a TAPI modem line through the JulMar ATAPI wrapper. It
    ''' finds or creates the call's record, copies the caller and the raw event into it, maps the
    ''' state, and runs goTSAPI.CallDataAnalyse with the value 1 in place of a handle.
    ''' </summary>
    Public Sub DataReceivedFromTAPIModem(ByVal sender As Object, ByVal e As JulMar.Atapi.CallStateEventArgs)

        Dim CallID As Integer
        Dim CallerBO As String = ""
        Dim isLocal As Boolean
        Dim PhoneNumber As String = ""
        Dim MyDevice As String = modApplication.gDevice.Device
        Dim _lhandle As Object = 100
        Dim clsCommunication As AllCommunications.clsCommunication = Nothing

        modApplication.log_add("TAPI", "TAPI CallState=" & e.CallState.ToString) 'Call Dropped, Detect, InUse, Offering

        Try
            ' Outbound calls take the dialled number; inbound calls take the caller ID. If reading
            ' the call fails, PhoneNumber stays empty.
            If e.Call.CallOrigin = JulMar.Atapi.CallOrigins.Outbound Then
                isLocal = True
                ' The dialled number holds the line access code; it is cut as the TSAPI path cuts it.
                PhoneNumber = prepare_number_incoming(e.Call.CalledId, True, False)
            Else
                isLocal = False
                PhoneNumber = e.Call.CallerId
            End If
        Catch ex As Exception

        End Try

        Try
            CallID = e.Call.Id
        Catch ex As Exception

        End Try

        ' When the wrapper reports call id 0, or reading it failed, the id is replaced by a hash
        ' of PhoneNumber. This keeps the Communications lookup keyed on some value.
        If CallID = 0 Then
            modApplication.log_add("TAPI", "TAPI CallID = 0 received")
            CallID = clsGeneral.HashValueSimple(PhoneNumber)
        End If

        Try
            CallerBO = ""
        Catch
            CallerBO = "----"
        End Try

        Try
            If CallerBO = modApplication.gDevice.Device Then CallerBO = ""
        Catch
        End Try


        Try
            ' The record is looked up by CTI_CallID. A call seen for the first time gets a new
            ' record, which is added to Communications before any state is written to it.
            clsCommunication = modApplication.Communications.Find(CallID, AllCommunications.enumLookUpBase.CTI_CallID)

            If clsCommunication Is Nothing Then
                ' An Idle event for a call with no record ends the handler. This way a hang-up of
                ' an unknown call never creates a record.
                If e.CallState = JulMar.Atapi.CallState.Idle Then
                    Exit Sub
                End If

                clsCommunication = New AllCommunications.clsCommunication
                clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPIMODEM
                clsCommunication.CallData.CTI_CallID = CallID
                modApplication.Communications.AddCommunication(clsCommunication)
            End If
        Catch ex As Exception

        End Try

        Try
            clsCommunication.Device = modApplication.gDevice.Device
            clsCommunication.Computer = modApplication.gDevice.TSAPIComputer
            clsCommunication.CallData.MessageType = "EVSTATUPD"
            ' CommTyp is set to Phone_CTI on every event. This also applies to a record just
            ' created above as Phone_CTI_TAPIMODEM.
            clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI

            clsCommunication.CallData.SolicitedEvent = False

            clsCommunication.CallData.CTI_Caller = PhoneNumber
            clsCommunication.CallData.TAPI_CallControl = e
            ' The state before this event, kept as the TSAPI path keeps it (read on Idle by the journal and the power dialer).
            clsCommunication.CallData.CTI_LastCallState = clsCommunication.CallData.CTI_CallState

        Catch
        End Try

        ' Each branch writes the mapped state to both ConnectionState and CTI_CallState before
        ' calling CallDataAnalyse. For states not listed, such as Conferenced, the record gets
        ' only the caller and the raw event. CTI_LastCallState then equals CTI_CallState. Offering
        ' also marks the call as not placed by this side. An analysis error there is shown in a
        ' message box, while under Connected it is swallowed.
        If e.CallState = JulMar.Atapi.CallState.Offering Then
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Alerting
            clsCommunication.CallData.IamTheCaller = False

            Try
                modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
            Catch ex As Exception
                MsgBox(ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
            End Try
        ElseIf e.CallState = JulMar.Atapi.CallState.Connected Then
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Connected

            Try
                modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
            Catch ex As Exception

            End Try
        ElseIf e.CallState = JulMar.Atapi.CallState.Busy Or e.CallState = JulMar.Atapi.CallState.Unknown Then
            ' In the Failed, Hold and Initiate branches the CallDataAnalyse call has no Try. An
            ' exception from it reaches whoever raised this event.
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Failed
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Failed
            modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
        ElseIf e.CallState = JulMar.Atapi.CallState.OnHold Or e.CallState = JulMar.Atapi.CallState.OnHoldPendingTransfer Or e.CallState = 16777216 Then
            ' Hold is also set for the raw state value 16777216, in addition to the two named hold
            ' states.
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Hold
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Hold
            modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
        ElseIf e.CallState = JulMar.Atapi.CallState.Dialing Or e.CallState = JulMar.Atapi.CallState.Dialtone Then
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Initiate
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Initiate
            modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
        ElseIf e.CallState = JulMar.Atapi.CallState.Ringback Or e.CallState = JulMar.Atapi.CallState.Proceeding Then
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.RingBack
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.RingBack
            Try
                modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
            Catch ex As Exception
                modApplication.log_add("TAPI", ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
            End Try
        ElseIf e.CallState = JulMar.Atapi.CallState.Idle Then
            ' This branch is reached only for a call that already has a record, because the lookup
            ' above exits on Idle for unknown calls. Analysis errors here are logged, not shown.
            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle
            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Idle

            Try
                modApplication.goTSAPI.CallDataAnalyse(1, clsCommunication, modApplication.gDevice)
            Catch ex As Exception
                modApplication.log_add("TAPI", ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
            End Try
            Try
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Dispatches TAPI 3 events. Media events switch video on. Call-state events update the call's
    ''' record for the TAPI 3 protocols and run CallDataAnalyseTAPI with the numeric value of
    ''' goTSAPI.ACShandle. Notification and call-info-change events are ignored.
    ''' </summary>
    Public Sub DataReceivedFromTAPI(ByVal TapiEvent As TAPI3Lib.TAPI_EVENT, ByVal pEvent As Object)

        ' A call state event takes the record of its call (CTI_CallID, the TAPI 3 call id) from the
        ' communications; the first state of a call adds a fresh one, which gets its tab there.
        Dim clsCommunication As New AllCommunications.clsCommunication
        Dim pCallMediaEvent As TAPI3Lib.ITCallMediaEvent
        Dim pStream As TAPI3Lib.ITStream

        Dim strCalledID_Address As String = ""
        Dim MyDevice As String = modApplication.gDevice.Device
        Dim _lhandle As Object = 100

        Select Case TapiEvent

            ' For a capture stream of media type 32768, both video activation calls run on every
            ' media event of that stream, whatever the event is. They run before the mirror check
            ' below. An inactive event on such a stream also starts the mirror, but only when
            ' VideoShowMirrorvar is set.
            Case TAPI3Lib.TAPI_EVENT.TE_CALLMEDIA
                pCallMediaEvent = pEvent
                pStream = pCallMediaEvent.Stream
                If (pStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE) And (pStream.MediaType = 32768) Then
                    'render video
                    modApplication.goTAPI.RenderVideo_Activate()
                    modApplication.goTAPI.CaptureVideo_Activate()
                End If
                If pCallMediaEvent.Event = TAPI3Lib.CALL_MEDIA_EVENT.CME_STREAM_INACTIVE Then
                    If (pStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE) And (pStream.MediaType = 32768) Then
                        If modApplication.SettingsBS.VideoShowMirrorvar Then modApplication.VideoMirrorStart()
                    End If
                End If

            Case TAPI3Lib.TAPI_EVENT.TE_CALLNOTIFICATION

            Case TAPI3Lib.TAPI_EVENT.TE_CALLSTATE

                'CallStateEvent is a TAPI callback, saved as a global CallStateEvent
                goTAPI.gobjITCallStateEvent = pEvent
                'CallInfo; CallInfo is derived from the ITCallInfo interface
                goTAPI.gobjITCallInfo = pEvent.Call
                'BasicCallControl is a TAPI callback, saved as a global BasicCallControl
                goTAPI.gobjITBasicCallControl = goTAPI.gobjITCallInfo

                ' The caller ID name is used as the caller text. If it cannot be read, the text is
                ' set to "----".
                Try
                    strCalledID_Address = Trim(goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLERIDNAME))
                Catch
                    strCalledID_Address = "----"
                End Try

                ' When the name equals this station's own device, the CIS_COMMENT string is used
                ' instead. This read sits outside any Try and is not trimmed.
                If strCalledID_Address = modApplication.gDevice.Device Then strCalledID_Address = goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_COMMENT)

                ' This is a diagnostic dump only, because Debug.Print does nothing in release
                ' builds. In debug builds, the first read that throws ends the dump silently.
                Try
                    Debug.Print("CIS_CALLERIDNAME:            " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLERIDNAME))
                    Debug.Print("CIS_CALLEDPARTYFRIENDLYNAME: " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLEDPARTYFRIENDLYNAME))
                    Debug.Print("CIS_CONNECTEDIDNAME:         " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CONNECTEDIDNAME))
                    Debug.Print("CIS_DISPLAYABLEADDRESS:      " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_DISPLAYABLEADDRESS))
                    Debug.Print("CIL_CALLID:                  " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLID))
                    Debug.Print("CIL_CALLPARAMSFLAGS:         " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLPARAMSFLAGS))

                    Debug.Print("CIS_CALLERIDNUMBER:          " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLERIDNUMBER))
                    Debug.Print("CIS_CALLINGPARTYID:         " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLINGPARTYID))
                    Debug.Print("CIS_CONNECTEDIDNUMBER:         " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CONNECTEDIDNUMBER))
                    Debug.Print("CIL_BEARERMODE               " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_BEARERMODE))

                    Debug.Print("CIL_CALLERIDADDRESSTYPE:     " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLERIDADDRESSTYPE))
                    Debug.Print("CIL_ORIGIN:                  " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_ORIGIN))
                    Debug.Print("CIL_RELATEDCALLID:           " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_RELATEDCALLID))
                    Debug.Print("CIL_CALLEDIDADDRESSTYPE:     " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLEDIDADDRESSTYPE))

                    Debug.Print("CIL_CALLPARAMSFLAGS:         " & goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLPARAMSFLAGS))

                    Debug.Print("CIB_DEVSPECIFICBUFFER:       " & goTAPI.gobjITCallInfo.CallInfoBuffer(TAPI3Lib.CALLINFO_BUFFER.CIB_DEVSPECIFICBUFFER))
                    Debug.Print("CIB_USERUSERINFO:            " & goTAPI.gobjITCallInfo.CallInfoBuffer(TAPI3Lib.CALLINFO_BUFFER.CIB_USERUSERINFO))

                    Dim UserToUser As String = ""
                    Debug.Print("CIB_USERUSERINFO Hex:        " & clsGeneral.string2hex(UserToUser))
                    Debug.Print("CIB_HIGHLEVELCOMPATIBILITYBUFFER: " & goTAPI.gobjITCallInfo.CallInfoBuffer(TAPI3Lib.CALLINFO_BUFFER.CIB_HIGHLEVELCOMPATIBILITYBUFFER))
                    Debug.Print("CIS_COMMENT:                 " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_COMMENT))
                    Debug.Print("--------------------")
                    Debug.Print("CIS_CALLERIDNAME new:         " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLERIDNAME))
                    Debug.Print("CIS_CALLEDIDNAME:            " & goTAPI.gobjITCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLEDIDNAME))
                Catch
                End Try

                ' Call states are only handled for the protocols that use TAPI 3 (CTI_TAPI, H323,
                ' H323V6). Otherwise nothing beyond storing the globals happens.
                Select Case protocolvar
                    Case modApplication.enumProtocol.CTI_TAPI, modApplication.enumProtocol.H323, modApplication.enumProtocol.H323V6
                        ' If(x, y) keeps the record found for the TAPI 3 call id. If none is
                        ' found, it falls back to the fresh record created at the declaration.
                        ' Both cases then get the call id and caller text written.
                        clsCommunication = If(Communications.Find(goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLID), AllCommunications.enumLookUpBase.CTI_CallID), clsCommunication)
                        clsCommunication.CallData.CTI_CallID = goTAPI.gobjITCallInfo.CallInfoLong(TAPI3Lib.CALLINFO_LONG.CIL_CALLID)
                        clsCommunication.CallData.CTI_Caller = strCalledID_Address
                        ' A record without an Owner is added to Communications, unless the state
                        ' is disconnected. A disconnect for a call never seen before still runs
                        ' the disconnect branch below, on a record that stays outside the
                        ' collection.
                        If clsCommunication.Owner Is Nothing And goTAPI.gobjITCallStateEvent.State <> TAPI3Lib.CALL_STATE.CS_DISCONNECTED Then Communications.AddCommunication(clsCommunication)
                        ' Only offering, connected, in-progress and disconnected are handled.
                        ' Other TAPI 3 states stop after the call id and caller have been written.
                        ' CTI_CallState is written only in the offering branch. The other three
                        ' branches set TAPI_CallState and ConnectionState and leave CTI_CallState
                        ' as it was.
                        If goTAPI.gobjITCallStateEvent.State = TAPI3Lib.CALL_STATE.CS_OFFERING Then
                            ' CallStateReason is Offering, thus show Incoming call
                            isTAPICallInProgress = True

                            ' The offered call is answered through the interface stored above when
                            ' ImmediateAnswer is set.
                            If goTAPI.ImmediateAnswer Then goTAPI.gobjITBasicCallControl.Answer()

                            ' The flag is cleared after every offered call, whether or not it was
                            ' set. As a result it answers at most one call.
                            goTAPI.ImmediateAnswer = False

                            clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPI
                            clsCommunication.CallData.TAPI_CallID = strCalledID_Address
                            clsCommunication.CallData.TAPI_CallState = AllCommunications.enumCallStates.Alerting
                            clsCommunication.CallData.MessageType = "EVSTATUPD"
                            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting
                            clsCommunication.CallData.CTI_CallState = AllCommunications.enumCallStates.Alerting
                            Try
                                ' Val turns the ACShandle text into a number. Text that does not
                                ' start with digits gives 0.
                                Call CallDataAnalyseTAPI(Val(goTSAPI.ACShandle), clsCommunication, modApplication.gDevice) 'CallDataAnalyse is this form
                            Catch ex As Exception
                                MsgBox(ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
                            End Try

                        ElseIf goTAPI.gobjITCallStateEvent.State = TAPI3Lib.CALL_STATE.CS_CONNECTED Then
                            ' The call Is being connected
                            isTAPICallInProgress = True

                            ' The media streams are connected to terminals before the record is
                            ' updated. The returned value goes into a local variable that is not
                            ' read again.
                            _lhandle = goTAPI.connectStream2Terminal()

                            clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPI
                            clsCommunication.CallData.TAPI_CallID = strCalledID_Address
                            clsCommunication.CallData.TAPI_CallState = AllCommunications.enumCallStates.Connected
                            clsCommunication.CallData.MessageType = "EVSTATUPD"
                            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected

                            Try
                                Call CallDataAnalyseTAPI(Val(goTSAPI.ACShandle), clsCommunication, modApplication.gDevice) 'CallDataAnalyse is this form
                            Catch ex As Exception
                                MsgBox(ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
                            End Try

                        ElseIf goTAPI.gobjITCallStateEvent.State = TAPI3Lib.CALL_STATE.CS_INPROGRESS Then
                            ' The call is in progress
                            isTAPICallInProgress = True

                            clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPI
                            clsCommunication.CallData.TAPI_CallID = strCalledID_Address
                            clsCommunication.CallData.TAPI_CallState = AllCommunications.enumCallStates.Initiate
                            clsCommunication.CallData.MessageType = "EVSTATUPD"
                            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Initiate

                            Try
                                Call CallDataAnalyseTAPI(Val(goTSAPI.ACShandle), clsCommunication, modApplication.gDevice) 'CallDataAnalyse is this form
                            Catch ex As Exception
                                MsgBox(ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
                            End Try

                        ElseIf goTAPI.gobjITCallStateEvent.State = TAPI3Lib.CALL_STATE.CS_DISCONNECTED Then
                            ' The call Is being disconnected
                            isTAPICallInProgress = False

                            ' Streams are released and video rendering is stopped before the
                            ' record is analysed as Idle. TAPI_CallID is cleared because the call
                            ' is ending.
                            _lhandle = goTAPI.clearStreamFromTerminal()

                            goTAPI.RenderVideo_Deactivate()

                            clsCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI_TAPI
                            clsCommunication.CallData.TAPI_CallID = ""
                            clsCommunication.CallData.TAPI_CallState = AllCommunications.enumCallStates.Idle
                            clsCommunication.CallData.MessageType = "EVSTATUPD"
                            clsCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle
                            Try
                                Call CallDataAnalyseTAPI(Val(goTSAPI.ACShandle), clsCommunication, modApplication.gDevice) 'CallDataAnalyse is In this form
                            Catch ex As Exception
                                modApplication.log_add("TAPI", ex.Message & " " & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
                            End Try

                            ' The video window reference is dropped only after CallDataAnalyseTAPI
                            ' has run, so that call can still see it.
                            clsCommunication.CallData.TAPI_VideoWindow = Nothing

                        End If
                End Select
            ' Call-info changes, and any event not listed above, are ignored.
            Case TAPI3Lib.TAPI_EVENT.TE_CALLINFOCHANGE
            Case Else

        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Receives log text from a socket client but does nothing with it.
    ''' </summary>
    Public Sub LogAddMain(ByVal sender As clsSocketClient, ByVal Data As String)

    End Sub


End Class
