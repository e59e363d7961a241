' Wraps the TSAPI DLL requests for one telephony server connection. Each request method calls a
' csta or acs function with the shared InvokeID and registers the returned value with add_ID,
' passing the device and a request name so that later responses can be matched. InfoSet and
' ReorderACD build binary escape-service requests by hand, as a fixed header, a two-character
' count, a length prefix and then the payload. QueryAgenState and MonitorDevice can block in
' WaitForResponse, which polls the shared flag waitInvokeIDOK. getBufferFromDLL polls one event at
' a time and passes each new event to BufferAnalyse. CreateSnapShotStates turns a snapshot buffer
' into call records by using the two state-mapping functions.
Option Strict Off
Option Explicit On
Partial Public Class clsTSAPI
    ''' <summary>
    ''' Starts a call from strDevice to strTarget and does nothing when SystemStatusCheck fails.
    ''' Because this is a Sub, the invoke id registered through add_ID is the only record of the
    ''' request, and an exception is only logged.
    ''' </summary>
    Public Sub MakeCall(strDevice As String, strTarget As String)
        ' ===============================================================================================
        ' Call the TSAPI Dll
        ' ===============================================================================================
        If SystemStatusCheck() = False Then Exit Sub
        Dim RetVal As Integer

        Try
            RetVal = cstaMakeCall(dwACSHandle, InvokeID, strDevice, strTarget, vbNullString)
            add_ID(RetVal, strDevice, "cstaMakeCall", "")
        Catch ex As Exception
            ' The inner Try/Catch stops a failure inside log_add itself from leaving the handler.
            Try : log_add("TSAPI", "Exception in MakeCall: " & strDevice & "/" & ServerName & "  " & ex.Message & " " & ex.StackTrace)
            Catch : End Try
        End Try
    End Sub
    ''' <summary>
    ''' Unlike MakeCall, this does not call SystemStatusCheck first. RetVal keeps its default of 0
    ''' when the DLL call throws, so the return value alone does not show whether an exception
    ''' occurred.
    ''' </summary>
    Function ForwardingQuery(strDevice As String) As Integer
        Dim RetVal As Integer

        ' ===============================================================================================
        ' Call the TSAPI Dll
        ' ===============================================================================================
        Try
            RetVal = cstaQueryForwarding(ACShandle, InvokeID, strDevice, 0)
            add_ID(RetVal, strDevice, "cstaForwardingQuery", "")
        Catch ex As Exception
            Try : log_add("TSAPI", "Exception in ForwardingQuery: " & strDevice & "/" & ServerName & "  " & ex.Message & " " & ex.StackTrace) : Catch : End Try
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' Returns 0 without calling the DLL when SystemStatusCheck fails; otherwise it returns the
    ''' value from cstaSnapshotDeviceReq.
    ''' </summary>
    Function SnapshotDevice(strDevice As String) As Integer
        Dim RetVal As Integer
        Dim buffer_t As String

        buffer_t = vbNullString

        ' Assigning the function name makes the early Exit Function return 0; the later Return
        ' RetVal replaces it.
        SnapshotDevice = 0

        If SystemStatusCheck() = False Then Exit Function
        Try
            RetVal = cstaSnapshotDeviceReq(ACShandle, InvokeID, strDevice, buffer_t)
            ' The request name is registered with a leading space, so any code that looks up this
            ' entry by name has to use the same string.
            add_ID(RetVal, strDevice, " cstaSnapshotDeviceReq", "")
        Catch ex As Exception
            Try : log_add("TSAPI", "Exception in SnapshotDevice: " & strDevice & "/" & ServerName & "  " & ex.Message & " " & ex.StackTrace) : Catch : End Try
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Sets or clears forwarding of type intForwardingType for strDevice. boolOnOff becomes the
    ''' byte 1 or 0. A blank target always produces a switch-off request, whatever boolOnOff says.
    ''' </summary>
    Function ForwardingDevice(strDevice As String, strTarget As String, intForwardingType As Integer, boolOnOff As Boolean) As Integer
        Dim RetVal As Integer
        Dim onoff As Byte
        Dim strNumber As String

        Try
            ' The value is mapped to a Byte because the DLL call takes the on/off flag as a single
            ' byte.
            Select Case boolOnOff
                Case True
                    onoff = 1
                Case False
                    onoff = 0
            End Select

            ' ===============================================================================================
            ' Call the TSAPI Dll
            ' ===============================================================================================
            If Not strTarget.Trim = "" Then
                RetVal = cstaSetForwarding(ACShandle, InvokeID, strDevice, intForwardingType, onoff, strTarget, strNumber)
                add_ID(RetVal, strDevice, "cstaSetForwarding", "")
            Else
                ' For example, ForwardingDevice("201", " ", t, True) logs this message and sends
                ' onoff = 0 with the untrimmed target " ". If strTarget is Nothing, the Trim call
                ' above throws, the exception is logged and 0 is returned.
                log_add("TSAPI", "Device " & strDevice & " requested diversion with empty target ---> turn off diversion.")
                onoff = 0
                RetVal = cstaSetForwarding(ACShandle, InvokeID, strDevice, intForwardingType, onoff, strTarget, strNumber)
                add_ID(RetVal, strDevice, "cstaSetForwarding", "")
            End If
        Catch ex As Exception
            Try : log_add("TSAPI", "Exception in ForwardingDevice: " & strDevice & "/" & ServerName & "  " & ex.Message & " " & ex.StackTrace) : Catch : End Try

        End Try

        ' Returns 0 if an exception happened before any request was sent.
        Return RetVal
    End Function

    ' #######################################################################################################
    ' Display LCD Text of phone via CSTA
    ' #######################################################################################################
    Function InfoSet(strDevice As String, strInfoText As String, sMode As Short) As Integer
        ' Builds an escape-service request that writes strInfoText to the phone display. The
        ' message is made of a 32-character header (7 fixed bytes and 25 zeros), two characters of
        ' the overall length, a fixed length prefix, and then a payload. The payload holds a type
        ' byte, the device padded to 12, a cross-reference of 0, the mode and the padded text.
        ' This method has no Try, so exceptions reach the caller.
        Dim RetVal As Integer
        Dim strRequest, strLength, strData As String

        strRequest = New String(Chr(0), 32)
        strLength = New String(Chr(0), 4)
        ' For Digitus it is old csta binary, for Avaya it is BER coded (2B0D)
        strRequest = clsGeneral.hex2String("2B 0C 02 89 3D 2A 03") & New String(Chr(0), 25)
        strLength = clsGeneral.hex2String("30 82 00 3E")

        strData = Chr(1) ' Messagetype
        ' A device longer than 12 characters gives New String a negative count, which throws
        ' ArgumentOutOfRangeException out of InfoSet.
        strData = strData & strDevice & New String(Chr(0), 12 - Len(strDevice))    ' Device
        strData = strData & clsGeneral.dec2longstring(0)   ' CrossrefID
        strData = strData & clsGeneral.dec2longstring(sMode)   ' Mode of message
        ' For example, "Hello" (5 characters) becomes "Hello", then Chr(4), then 35 zero
        ' characters, 41 characters in all. Text longer than 40 characters throws, as the device
        ' padding does. strInfoText is passed ByVal, so the caller's string is not changed.
        strInfoText = strInfoText & Chr(4) & New String(Chr(0), 40 - Len(strInfoText))
        strData = strData & strInfoText ' Displaymessage for LCD
        ' The prefix goes on last so that the count on the next step measures the prefix together
        ' with the payload.
        strData = strLength & strData

        Dim strNumMessages As String
        ' Only the first two characters of the converted length are inserted between the header
        ' and the prefixed payload.
        strNumMessages = Left(clsGeneral.dec2longstring(Len(strData)), 2)

        strData = strRequest & strNumMessages & strData   ' ESCAPE Header Request for CSTA 71 (message info)
        ' No SystemStatusCheck is made before this escape request is sent.
        RetVal = cstaEscapeService(ACShandle, InvokeID, strData)
        add_ID(RetVal, strDevice, "cstaEscapeService-MessageInfo", "")
        Return RetVal
    End Function

    'routine to relink a specific call OUT of the ACD-Queue to another destination
    'it is done currently by a special csta call forward to re-insert in ACD with
    'the original parameters. For details see documenation of the escape service
    'function "acs reorderacd"
    Function ReorderACD(strDevice As String, CallID_ACDRelinkpos As Integer) As Integer
        ' ReorderACD uses the same framing as InfoSet, but with its own fixed header bytes and
        ' length prefix. Its payload is the device padded to 12 characters followed by the
        ' converted CallID_ACDRelinkpos.
        Dim RetVal As Long
        Dim strRequest, strLength, strData, strNumMessages As String

        strRequest = New String(Chr(0), 32)
        strLength = New String(Chr(0), 4)
        strData = ""
        ' For Digitus it is old csta binary, for Avaya it is BER coded (2B0D)
        strRequest = clsGeneral.hex2String("2B 0C 02 89 3D 2A 54") & New String(Chr(0), 25)
        strLength = clsGeneral.hex2String("30 82 00 10")

        ' Device
        strData = strData & strDevice & New String(Chr(0), 12 - Len(strDevice))
        strData = strData & clsGeneral.dec2longstring(CallID_ACDRelinkpos)
        ' The length prefix can only be placed in front once the whole payload has been assembled.
        strData = strLength & strData   'needs to be done after using other variables for prior builds

        ' The count again covers the prefix plus the payload, and only its first two characters
        ' are used.
        strNumMessages = Left(clsGeneral.dec2longstring(Len(strData)), 2)
        strData = strRequest & strNumMessages & strData   ' ESCAPE Header Request for CSTA 71 (reorder ACD)
        RetVal = cstaEscapeService(ACShandle, InvokeID, strData)
        ReorderACD = RetVal
        add_ID(RetVal, strDevice, "cstaEscapeService-ACDRelinkPos", "")
    End Function

    ''' <summary>
    ''' Sets the agent mode of strDevice. The device string is passed both as the device and as the
    ''' agent argument, and the password is vbNullString. When strACDGroup is omitted it is Chr(1).
    ''' </summary>
    Function SetAgentState(strDevice As String, intAgentmode As Integer, strACDPin As String, Optional strACDGroup As String = Chr(1)) As Integer
        Dim RetVal As Integer
        Dim shtAgentMode As Short
        Dim strPassword As String = vbNullString

        ' InvokeID is a shared field, so setting it to 1 here also affects every request sent
        ' afterwards.
        InvokeID = 1  ' only one value allowed !

        ' CShort is outside the Try, so a mode outside the Short range throws OverflowException to
        ' the caller.
        shtAgentMode = CShort(intAgentmode)
        ' ===============================================================================================
        ' Call the TSAPI Dll
        ' ===============================================================================================
        Try
            RetVal = cstaSetAgentState(ACShandle, InvokeID, strDevice, shtAgentMode, strDevice, strACDGroup, strACDPin, strPassword)
            add_ID(RetVal, strDevice, "cstaSetAgentState", "")
            ' This line is reached only on success, so a swallowed exception leaves the default
            ' return value of 0.
            SetAgentState = RetVal
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Maps a snapshot state number to a connection state. With specialbehavior 1, only 0 gives
    ''' Idle and every other value gives Connected. Otherwise 0 to 6 are mapped one by one; 5
    ''' (Queued) and unknown values such as 7 give Connected. The final Idle is returned only after
    ''' a caught exception.
    ''' </summary>
    Public Function getConnectionStateFromSnapshotState(fromwhat As Integer, Optional specialbehavior As Integer = 0) As AllCommunications.enumConnectionState
        Try
            Select Case specialbehavior
                Case 1  'Digitus uses quite different codes, electric busy and normal busy is 1 and normal hold is 2
                    Select Case fromwhat
                        Case 0   'InService
                            Return AllCommunications.enumConnectionState.Idle
                        Case Else
                            Return AllCommunications.enumConnectionState.Connected 'everything else like initiate / ringing is "fake" connected on Digitus because of combined hold
                    End Select

                Case Else
                    Select Case fromwhat
                        Case 0          '(InService)
                            Return AllCommunications.enumConnectionState.Idle
                        Case 1          '(Initiate)
                            Return AllCommunications.enumConnectionState.Initiate
                        Case 2          '(Alerting)
                            Return AllCommunications.enumConnectionState.Alerting
                        Case 3          '(Connected)
                            Return AllCommunications.enumConnectionState.Connected
                        Case 4          ' (Hold)
                            Return AllCommunications.enumConnectionState.Hold
                        Case 5          '(Queued)
                            Return AllCommunications.enumConnectionState.Connected
                        Case 6          '(Fail)
                            Return AllCommunications.enumConnectionState.Failed
                        Case Else
                            Return AllCommunications.enumConnectionState.Connected    'an unknown state
                    End Select
            End Select
        Catch
        End Try
        Return AllCommunications.enumConnectionState.Idle
    End Function
    ''' <summary>
    ''' Uses the same input numbering as getConnectionStateFromSnapshotState, but returns call
    ''' states. With specialbehavior 1, any nonzero value gives Connected, and unknown values also
    ''' give Connected.
    ''' </summary>
    Public Function getCallStateFromSnapshotState(fromwhat As Integer, Optional specialbehavior As Integer = 0) As AllCommunications.enumCallStates
        'specialbehavior is indicated in case of Digitus and Aebeo switch to treat values different
        Try
            Select Case specialbehavior
                Case 1  'Digitus uses direct values 0=idle 1=busy 2=hold   busy indicates dialtone and ringing and talk
                    Select Case fromwhat
                        Case 0   'inservice = idle
                            Return AllCommunications.enumCallStates.Idle
                        Case Else  'everthing else indicates some sort of ringing, dialing or connected
                            Return AllCommunications.enumCallStates.Connected 'treat this value as connected as well because things are handled differently and post dialing and delayed ringing might be in place...
                    End Select

                Case Else
                    Select Case fromwhat
                        Case 0
                            Return AllCommunications.enumCallStates.Idle          '("In Service")
                        Case 1
                            Return AllCommunications.enumCallStates.Initiate      '("Waiting for Dialtone")
                        Case 2
                            Return AllCommunications.enumCallStates.Alerting      '("Waiting for ringtone")
                        Case 3
                            Return AllCommunications.enumCallStates.Connected     '("Talking")
                        Case 4
                            Return AllCommunications.enumCallStates.Hold          ' (Hold)
                        Case 5
                            ' Here 5 gives DialStart, whereas the connection-state mapping gives
                            ' Connected for the same input.
                            Return AllCommunications.enumCallStates.DialStart     '("Queued / Post dialing")
                        Case 6
                            Return AllCommunications.enumCallStates.Failed        '("Fail")
                        Case Else
                            Return AllCommunications.enumCallStates.Connected     'an unknown state
                    End Select
            End Select

        Catch
        End Try
        Return AllCommunications.enumCallStates.Idle

    End Function

    ''' <summary>
    ''' Reads up to three entries of 80 characters each from strBuffer, starting at the 1-based
    ''' position diff. Each entry yields a call id from its first 4 characters and a pointer from
    ''' its characters 77 to 80. For the monitored gDevice, it creates a call record for each
    ''' non-idle call that is not yet known and updates the pickup tag.
    ''' </summary>
    Sub CreateSnapShotStates(extension As String, diff As Long, pointerofstructure As Long, strBuffer As String)
        Dim callidpointer As Integer = 0
        Dim structurpos, oldstateAsInt, i, numberofcounters As Integer
        Dim NewCall As AllCommunications.clsCommunication
        Dim strState As String = ""
        Dim iNumberOfCallsReported As Integer = 0

        numberofcounters = 0
        ' A diff of 0 means there is nothing to read. A diff of 21 switches to counter mode, and
        ' numberofcounters is later passed as specialbehavior to both mapping functions.
        If diff = 0 Then Exit Sub
        If diff = 21 Then numberofcounters = 1

        Try
            iNumberOfCallsReported = clsGeneral.string2dec(Mid(strBuffer, P_LIC_GET_REQ, 1))
        Catch
        End Try

        ' The entries start at diff, diff + 80 and diff + 160.
        For i = 0 To 2
            Try
                callidpointer = 0
                strState = clsGeneral.Mirror(Mid(strBuffer, diff + (80 * i), 4))
                callidpointer = clsGeneral.string2dec(strState)
                ' The state field is found by adding the distance between the stored pointer and
                ' pointerofstructure to diff. For example, diff = 100, pointerofstructure = 5000
                ' and a stored value of 5040 give structurpos = 140.
                structurpos = diff + Math.Abs(pointerofstructure - clsGeneral.string2dec(clsGeneral.Mirror(Mid(strBuffer, diff + (80 * i) + 76, 4))))

                If numberofcounters = 1 Then
                    ' In counter mode there is no state field, so any nonzero call id counts as
                    ' state 3, which both mappings turn into Connected.
                    If callidpointer = 0 Then oldstateAsInt = 0 Else oldstateAsInt = 3

                    '' ALSO for ACD phones going through pickup the call is Connected even if told otherwise.  '' I think the right universal answer is that for a snapshot we should accept only post Idle calls as real calls...i.e. >0
                    'aebeo =0   -inservice   (one call only)
                    '                  1- initiate
                    '                  2 alerting
                    '                  3 connected    <---- used
                    '                  4 connected on hold  <------used
                Else ' determine KeySet Call-State
                    ' Outside counter mode, the state comes from the 2 characters at structurpos.
                    oldstateAsInt = clsGeneral.string2dec(clsGeneral.Mirror(Mid(strBuffer, structurpos, 2)))
                End If
                ' For example, with a reported count of 1, only entry 0 can produce a call, even
                ' if later entries hold data.
                If i >= iNumberOfCallsReported Then
                    oldstateAsInt = 0 ' ---> reset state
                End If

                If oldstateAsInt > 0 Then  ' if inservice ( value = 0 ) then don't report call....
                    ' Records are created only for gDevice, and only when no communication with
                    ' the same CTI call id exists yet, so a repeated snapshot adds no duplicates.
                    If extension = gDevice.Device Then
                        If Communications.Find(callidpointer, AllCommunications.enumLookUpBase.CTI_CallID) Is Nothing Then
                            NewCall = New AllCommunications.clsCommunication
                            NewCall.Device = gDevice.Device
                            NewCall.Computer = ServerName
                            NewCall.CallData.MessageType = "EVSTATUPD"
                            NewCall.CallData.SolicitedEvent = False
                            NewCall.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
                            NewCall.CallData.ConnectionState = getConnectionStateFromSnapshotState(oldstateAsInt, numberofcounters)
                            NewCall.CallData.CTI_LastCaller = ""
                            NewCall.CallData.CTI_Caller = ""
                            NewCall.CallData.CTI_CallState = getCallStateFromSnapshotState(oldstateAsInt, numberofcounters)
                            NewCall.CallData.CTI_LastRedirection = ""
                            NewCall.CallData.CTI_Called = ""
                            NewCall.CallData.CTI_CallID = callidpointer
                            Communications.AddCommunication(NewCall)
                            ' TestCallback runs after the record has been added to Communications.
                            TestCallback(dwACSHandle, NewCall, gDevice)
                        End If
                    End If

                    ' This runs for every non-idle entry whatever the device is, so the last
                    ' non-idle entry decides whether Tag holds its call id or Nothing. The server
                    ' names are compared without regard to case.
                    If PickUpDevice.Device = extension And ServerName.ToUpper = PickUpDevice.Server.ToUpper Then
                        PickUpDevice.Tag = callidpointer
                    Else
                        PickUpDevice.Tag = Nothing
                    End If
                End If
            Catch
            End Try
        Next i
    End Sub


    ''' <summary>
    ''' Sends an agent-state query with InvokeID forced to 1 and, unless intAsync is True, blocks
    ''' for up to 5 seconds in WaitForResponse. It returns the DLL value even when the wait times
    ''' out, and a negative value skips the wait.
    ''' </summary>
    Function QueryAgenState(strDevice As String, Optional intAsync As Boolean = False) As Integer
        Dim RetVal As Integer
        Dim LastInvokeID As Integer
        Dim strPrivateData As String = Nothing
        ' ===============================================================================================
        ' Call the TSAPI Dll
        ' ===============================================================================================
        InvokeID = 1  ' only one value allowed !
        RetVal = cstaQueryAgentState(ACShandle, InvokeID, strDevice, strPrivateData)
        LastInvokeID = RetVal
        add_ID(RetVal, strDevice, "cstaQueryAgentState", "")

        If RetVal >= 0 Then
            If intAsync = False Then
                WaitForResponse(RetVal)
            End If
        End If

        Return LastInvokeID
    End Function
    'see csta SDK-Manual - Constants regarding monitor scope:
    'CSTA_MONITOR_DEVICE 0
    'CSTA_MONITOR_CALL 1
    'CSTA_MONITOR_CALLS_VIA_DEVICE   2
    Function MonitorDevice(strDevice As String, Optional intAsync As Boolean = False, Optional boolForceMonitor As Boolean = False) As Long
        ' Starts monitoring unless the device is already monitored and boolForceMonitor is False;
        ' in that case it returns -9999. It returns 0 when SystemStatusCheck fails, and otherwise
        ' the value from cstaMonitorDevice.
        Dim filterBuffer(1000) As Char
        Dim RetVal As Integer
        Dim PointerStructure As String = New String(Chr(0), 100)
        Dim filter_t As String
        Dim privatedataarea As String = Nothing
        Dim u As String = New String(Chr(0), 9)
        InvokeID = 1  ' only one value allowed !
        MonitorDevice = 0
        If SystemStatusCheck() = False Then Exit Function
        ' ===============================================================================================
        ' Call the TSAPI Dll
        ' ===============================================================================================

        If boolForceMonitor = True Or (isMonitored(strDevice) = False) Then
            ' filterBuffer(1000) holds 1001 default Char values, so the filter is a string of 1001
            ' Chr(0) characters.
            filter_t = New String(filterBuffer)
            RetVal = cstaMonitorDevice(dwACSHandle, InvokeID, strDevice, filter_t, privatedataarea)
            MonitorDevice = RetVal
            add_ID(RetVal, strDevice, "cstaMonitorDevice", "")
            If RetVal >= 0 Then
                If intAsync = False Then
                    WaitForResponse(RetVal)
                End If
            End If
        Else
            MonitorDevice = -9999
        End If

    End Function
    ''' <summary>
    ''' Arms the shared wait by setting waitInvokeIDOK to False and storing the id, then loops until
    ''' other code sets the flag or waitSeconds pass. DoEvents lets Windows messages run while the
    ''' loop sleeps 5 ms between checks.
    ''' </summary>
    Sub WaitForResponse(mywaitInvokeID As Long, Optional waitSeconds As Integer = 5)
        waitInvokeIDOK = False
        waitInvokeID = mywaitInvokeID
        Dim initMessage As Double = DateAndTime.Timer
        log_add("TSAPI", ServerName & " WaitForResponse started for " & waitInvokeID & "(waitInvokeIDOK=" & waitInvokeIDOK & ")")
        Do While waitInvokeIDOK = False
            If (DateAndTime.Timer - initMessage) > waitSeconds Then
                ' A timeout is marked only through ResponseErr.UniversialFailure, which is set to
                ' 999999.
                ResponseErr.UniversialFailure = 999999
                Exit Do
            End If
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(5)
        Loop
        If waitInvokeIDOK = False Then
            log_add("TSAPI", ServerName & " WaitforResponse time exceeded " & waitSeconds)
        Else
            log_add("TSAPI", ServerName & " WaitForResponse ended OK,  receivedID=" & waitInvokeID & "(waitInvokeIDOK=" & waitInvokeIDOK & " after " & DateAndTime.Timer - initMessage & " sec )")
        End If
        ' After this line the flag reads True whether or not a response arrived, so a caller has
        ' to check ResponseErr rather than the flag.
        waitInvokeIDOK = True   'avoid being stuck in sync point
    End Sub
    ''' <summary>
    ''' Polls the DLL once. It returns 1 only when a new, non-duplicate event was passed to
    ''' BufferAnalyse; otherwise it returns 0. It also sets intBufferReadSleep to 20 when events are
    ''' pending and to 100 when none are.
    ''' </summary>
    Private Function getBufferFromDLL() As Integer
        Dim pending As Long
        Dim eventbufNoPrivate, privateNoPrivate As String
        Dim EventBufferSize As Short
        Dim str As String = New String(Chr(0), 3000)
        Dim strprivate As String = New String(" ", 1000)
        Dim processinglast As Double
        getBufferFromDLL = 0
        Try
            numevents = 1
            ' The size passed to the DLL is 3001, one more than the 3000-character buffer.
            EventBufferSize = Len(str) + 1
            ' ===============================================================================================
            ' Call the TSAPI Dll to receive event
            ' ===============================================================================================
            If dwACSHandle = 0 Then Exit Function

            Try
                ' The buffers are recreated for every poll so that data left from an earlier event
                ' cannot be read again.
                str = New String(Chr(0), 3000)
                strprivate = New String(" ", 1000)
                pending = acsGetEventPoll(dwACSHandle, str, EventBufferSize, strprivate, numevents)
            Catch ex As Exception
                Try : log_add("TSAPI", ServerName & "  Exception in area acsGetEventPoll " & ex.Message & " " & ex.StackTrace) : Catch : End Try
            End Try

            If numevents > 0 Then
                intBufferReadSleep = 20   'start reading full speed if events are pending
            Else
                intBufferReadSleep = 100  'slow down if no events are pending
            End If
            If numevents > 5 Then log_add("TSAPI", ServerName & " Warning: received-events-queue grew up to: " & numevents) ' larger queue debug indicator from SDK because that SDK cstaGetEvent is different from Win API GetEvent
            ' Only -8, -2 and -7 are handled as non-events. Any other value, including 0, counts
            ' as an event, and if acsGetEventPoll throws, pending stays 0.
            Select Case pending
                Case -8
                    processinglast = processinglast 'no events pending
                Case -2
                    log_add("TSAPI", ServerName & " acsGetEventPoll ret=-2 wrong parameter syntax")
                Case -7
                    log_add("TSAPI", ServerName & " acsGetEventPoll ret=-7  buffer too small")
                Case Else
                    Try
                        processinglast = DateAndTime.Timer
                        eventbuf = RTrim(str)
                        receiveprivate = strprivate
                        ' An empty buffer, or one starting with 10 Chr(0) characters, becomes 100
                        ' spaces. Nothing is analysed and the duplicate-check state is left
                        ' unchanged.
                        If Len(eventbuf) = 0 Or Left(eventbuf, 10) = New String(Chr(0), 10) Then
                            eventbuf = New String(" ", 100)
                        Else
                            ' Only the first 500 characters of the event buffer and of the private
                            ' buffer are compared. Two events that match in both are treated as
                            ' duplicates even if they differ later on.
                            If Len(str) > 500 Then eventbufNoPrivate = Left(str, 500) Else eventbufNoPrivate = str
                            If Len(strprivate) > 500 Then privateNoPrivate = Left(strprivate, 500) Else privateNoPrivate = strprivate
                            '  skipping the double reads....

                            If strPrimeBufferLast = eventbufNoPrivate AndAlso strPrimeBufferPrivateLast = privateNoPrivate Then
                                log_add("TSAPI", "getBufferFromDLL: Double Event received. Skip it.")
                            Else
                                getBufferFromDLL = 1
                                BufferAnalyse(str, strprivate)
                            End If

                            ' The last buffers are saved after skipped events as well, so a run of
                            ' identical events is analysed only once.
                            strPrimeBufferLast = eventbufNoPrivate
                            strPrimeBufferPrivateLast = privateNoPrivate 'saves about 200msec cpu time on dl380 with 2 pbx
                        End If
                    Catch ex As Exception
                        Try : log_add("TSAPI", ServerName & " Exception in area BufferAnalyse " & ex.Message & " " & ex.StackTrace) : Catch : End Try
                    End Try

                    ' 16.11.09 measurement of trace to line 510 lasting only 20msec but with pbx lasting 350msec
                    Try
                        ' The time is measured from processinglast, which was set just before the
                        ' analysis began.
                        If SettingsBS.TraceTimes = True Then log_add("TSAPI", ServerName & "  --->BufferAnalyse lasted " & DateAndTime.Timer - processinglast & " sec")
                    Catch ex As Exception
                        Try : log_add("TSAPI", ServerName & "  --->Exception in getbufferFromDLL timer measurement " & ex.Message & " " & ex.StackTrace) : Catch : End Try
                    End Try

            End Select

        Catch ex As Exception
            Try : log_add("TSAPI", ServerName & " Exception in getBufferfromDll " & ex.Message & " " & ex.StackTrace) : Catch : End Try
        End Try
    End Function
End Class
