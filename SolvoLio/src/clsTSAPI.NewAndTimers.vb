' Handles construction and the timer-driven work of the telephony client. The constructor seeds
' the license status fields, starts mytimer_SQLread and fills the Universalerror name table. Each
' SQL timer tick starts a thread that runs SQLGetPhonebook, which resolves an exchange id and
' loads name/number pairs into arrListPhonebook. Dial_now places an outgoing or consultation call
' over remote control, TAPI or CSTA, depending on settings, and then feeds the keystroke and DDE
' outputs. timerReadBuffer_Tick calls getBufferFromDLL once per tick, stops its timer during the
' read, and forces a disconnect if the timer cannot be restarted.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.IO
Imports System.Management
Imports System.Xml.Serialization
Imports System.Threading.Thread
Imports System.Data.SqlClient
Partial Public Class clsTSAPI
    ''' <summary>
    ''' Its Tick handler, timerReadBuffer_Tick, is the loop that repeatedly calls getBufferFromDLL.
    ''' </summary>
    Dim WithEvents timerReadBuffer As New System.Windows.Forms.Timer
    Dim thread_ReadBuffer As New System.Threading.Thread(AddressOf ReadBuffer)

    ''' <summary>
    ''' The license fields get a placeholder reason code and text with zero license counts. Each
    ''' block has its own Try, so a failure in one step does not stop the error table from being
    ''' filled.
    ''' </summary>
    Public Sub New()
        Try
            BPLicense.intReason = 9999
            BPLicense.strReasonText = "not executed"
            BPLicense.intNumberOfLicenses = 0
            BPLicense.intNumberOfFreeLicenses = 0
        Catch ex As Exception
        End Try
        Try
            ' The tick handler does nothing while ServerName is empty, so phonebook loading starts
            ' only once a server name is set.
            mytimer_SQLread.Enabled = True
            mytimer_SQLread.Start()
        Catch ex As Exception
        End Try
        ' Universalerror maps numeric error codes to their names, so a code can be turned into
        ' readable text by using it as the index.
        Universalerror(0) = "GENERIC_UNSPECIFIED"
        Universalerror(1) = "GENERIC_OPERATION"
        Universalerror(2) = "REQUEST_INCOMPATIBLE_WITH_OBJECT"
        Universalerror(3) = "VALUE_OUT_OF_RANGE"
        Universalerror(4) = "OBJECT_NOT_KNOWN"
        Universalerror(5) = "INVALID_CALLING_DEVICE"
        Universalerror(6) = "INVALID_CALLED_DEVICE"
        Universalerror(7) = "INVALID_FORWARDING_DESTINATION"
        Universalerror(8) = "PRIVILEGE_VIOLATION_ON_SPECIFIED_DEVICE"
        Universalerror(9) = "PRIVILEGE_VIOLATION_ON_CALLED_DEVICE"
        ' Some slots are indexed by named constants instead of literals, so each of those names
        ' lands wherever its constant's value points. Indices not written here, such as 21, 30, 39
        ' and 40, are left as they were.
        Universalerror(CLEARCONNECTIONCONFEVENT) = "PRIVILEGE_VIOLATION_ON_CALLING_DEVICE"
        Universalerror(11) = "INVALID_CSTA_CALL_IDENTIFIER"
        Universalerror(12) = "INVALID_CSTA_DEVICE_IDENTIFIER"
        Universalerror(P_LIC_GET_REQ) = "INVALID_CSTA_CONNECTION_IDENTIFIER"
        Universalerror(14) = "INVALID_DESTINATION"
        Universalerror(P_LIC_KA_REQ) = "INVALID_FEATURE"
        Universalerror(16) = "INVALID_ALLOCATION_STATE"
        Universalerror(P_LIC_REL_REQ) = "INVALID_CROSS_REF_ID"
        Universalerror(18) = "INVALID_OBJECT_TYPE"
        Universalerror(19) = "SECURITY_VIOLATION"
        Universalerror(20) = "GENERIC_STATE_INCOMPATIBILITY"
        Universalerror(22) = "INVALID_OBJECT_STATE"
        Universalerror(23) = "INVALID_CONNECTION_ID_FOR_ACTIVE_CALL"
        Universalerror(MAKECALLCONFEVENT) = "NO_ACTIVE_CALL"
        Universalerror(25) = "NO_HELD_CALL"
        Universalerror(26) = "NO_CALL_TO_CLEAR"
        Universalerror(27) = "NO_CONNECTION_TO_CLEAR"
        Universalerror(28) = "NO_CALL_TO_ANSWER"
        Universalerror(29) = "NO_CALL_TO_COMPLETE"
        Universalerror(31) = "GENERIC_SYSTEM_RESOURCE_AVAILABILITY"
        Universalerror(FORWARDINGCONFEVENT) = "SERVICE_BUSY"
        Universalerror(33) = "RESOURCE_BUSY"
        Universalerror(AGENTSTATECONFEVENT) = "RESOURCE_OUT_OF_SERVICE"
        Universalerror(35) = "NETWORK_BUSY"
        Universalerror(36) = "NETWORK_OUT_OF_SERVICE"
        Universalerror(37) = "OVERALL_MONITOR_LIMIT_EXCEEDED"
        Universalerror(38) = "CONFERENCE_MEMBER_LIMIT_EXCEEDED"
        Universalerror(41) = "GENERIC_SUBSCRIBED_RESOURCE_AVAILABILITY"
        Universalerror(42) = "OBJECT_MONITOR_LIMIT_EXCEEDED"
        Universalerror(43) = "EXTERNAL_TRUNK_LIMIT_EXCEEDED"
        Universalerror(44) = "OUTSTANDING_REQUEST_LIMIT_EXCEEDED"
        Universalerror(51) = "GENERIC_PERFORMANCE_MANAGEMENT"
        Universalerror(52) = "PERFORMANCE_LIMIT_EXCEEDED"
        Universalerror(FAILEDEVENT) = "UNSPECIFIED_SECURITY_ERROR"
        Universalerror(HELDEVENT) = "SEQUENCE_NUMBER_VIOLATED"
        Universalerror(NETWORKREACHEDEVENT) = "TIME_STAMP_VIOLATED"
        Universalerror(ORIGINATEDEVENT) = "PAC_VIOLATED"
        Universalerror(QUEUEDEVENT) = "SEAL_VIOLATED"
        Universalerror(FORWARDINGUPDATES) = "GENERIC_UNSPECIFIED_REJECTION"
        Universalerror(MESSAGEWAITING) = "GENERIC_OPERATION_REJECTION"
        Universalerror(LOGGEDONEVENT) = "DUPLICATE_INVOCATION_REJECTION"
        Universalerror(LOGGEDOFFEVENT) = "UNRECOGNIZED_OPERATION_REJECTION"
        Universalerror(NOTREADYEVENT) = "MISTYPED_ARGUMENT_REJECTION"
        Universalerror(READYEVENT) = "RESOURCE_LIMITATION_REJECTION"
        Universalerror(WORKNOTREADYEVENT) = "ACS_HANDLE_TERMINATION_REJECTION"
        Universalerror(WORKREADYEVENT) = "SERVICE_TERMINATION_REJECTION"
        Universalerror(78) = "REQUEST_TIMEOUT_REJECTION"
        Universalerror(79) = "REQUESTS_ON_DEVICE_EXCEEDED_REJECTION"
        Universalerror(80) = "UNRECOGNIZED_APDU_REJECTION"
        Universalerror(81) = "MISTYPED_APDU_REJECTION"
        Universalerror(82) = "BADLY_STRUCTURED_APDU_REJECTION"
        Universalerror(83) = "INITIATOR_RELEASING_REJECTION"
        Universalerror(84) = "UNRECOGNIZED_LINKEDID_REJECTION"
        Universalerror(85) = "LINKED_RESPONSE_UNEXPECTED_REJECTION"
        Universalerror(86) = "UNEXPECTED_CHILD_OPERATION_REJECTION"
        Universalerror(87) = "MISTYPED_RESULT_REJECTION"
        Universalerror(88) = "UNRECOGNIZED_ERROR_REJECTION"
        Universalerror(89) = "UNEXPECTED_ERROR_REJECTION"
        Universalerror(90) = "MISTYPED_PARAMETER_REJECTION"
        ' 100 is the highest index written, so Universalerror must have at least 101 slots or this
        ' assignment throws outside any Try.
        Universalerror(100) = "NON_STANDARD"
    End Sub

#Region "Tapisrv - SQL variables"
    'Array which will contain the Phonebook-Data
    Dim arrListPhonebook As New ArrayList 'Array which will contain the Phonebook-Data

    ''' <summary>
    ''' Rebuilds arrListPhonebook from the database. A first query resolves the exchange id for the
    ''' configured description, and a second reads the phonebook table. If that table cannot be
    ''' queried, it falls back to an older table with different column names. It runs on a worker
    ''' thread started by mytimer_SQLread_Tick.
    ''' </summary>
    Private Sub SQLGetPhonebook()
        Dim arrBMSPhonebookData As clsTSAPI.strucBMSPhonebook

        Dim strSQLusername As String
        Dim strSQLpassword As String

        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing
        Dim MyReader2 As SqlDataReader = Nothing

        Dim myConnection As New SqlConnection()
        Dim strBMSServerName As String
        ' matchesfound and exname_id carry the result of the nodes lookup into the choice of the
        ' second query.
        Dim matchesfound As Boolean = False
        Dim exname_id As String = ""
        Dim IskTrue As Boolean = False


        log_add("FILE", "SQL-Info: SQLGetPhonebook has been entered")
        Dim strSQL As String
        Dim i As Integer


        'Is the remote computer available?
        Dim oComputer As clsSetTSAPIComputer = Nothing

        If IskTrue = False Then
            log_add("FILE", "SQL-Error: Server: " & ServerName & " not found.")
            Exit Sub
        End If
        If Len(Trim(oComputer.strBMSComputer)) = 0 Then
            log_add("FILE", "SQL-Error: Server name is empty")
            Exit Sub
        End If


        'Reset array
        arrListPhonebook.Clear()

        strSQLusername = oComputer.strMisc0 'Username
        strSQLpassword = oComputer.strMisc1 'Password

        'Set default to 'sa' if no username has been specified

        If Len(Trim(strSQLusername)) <= 0 Then
            strSQLusername = "sa"
        End If
        '++ V1.1.2
        'And then insert the Computername:

        myConnection = New SqlConnection("Data Source=" & oComputer.strBMSComputer & _
                                        ";User ID=" & strSQLusername & ";Password=" & strSQLpassword & _
                                        ";Persist Security Info=True;Initial Catalog=oamdb")
        '-- V1.1.2
        strBMSServerName = oComputer.strTSAPIComputerDescription

        ' The lookup is parameterised with the description. If several rows match, the loop keeps
        ' the ex_id of the last row read.
        strSQL = "SELECT * FROM nodes WHERE ex_name = @ex_name"
        myCommand = New SqlCommand(strSQL, myConnection)
        ' If() passes an empty string when the description is Nothing, so the parameter is never
        ' given Nothing.
        myCommand.Parameters.AddWithValue("@ex_name", If(strBMSServerName, ""))
        Try
            myConnection.Open()
            myReader = myCommand.ExecuteReader()

            While myReader.Read() = True
                exname_id = CStr(myReader.Item("ex_id"))
                matchesfound = True
            End While
        Catch ex As SqlException
            log_add("FILE", "SQL-connection to " & ServerName & " failed: " & ex.Message)
        End Try
        Try
            ' The reader has to be closed before the same connection can run the next command. The
            ' empty Catch also covers myReader still being Nothing after a failed query.
            myReader.Close()
        Catch
        End Try
        'Now check the version of the database
        Dim isBMSVersion31 As String = "3.1"

        ' isBMSVersion31 starts at "3.1" and becomes "3.0" only when the atag query throws. The
        ' read loop uses it to pick the column names.
        If matchesfound = True Then
            strSQL = "SELECT * FROM atag WHERE ex_id = @ex_id"
        Else
            strSQL = "SELECT * FROM atag"
        End If
        log_add("FILE", "SQL-Info: " & strSQL)
        ' Everything below depends on the connection opened for the first query.
        If myConnection.State = Data.ConnectionState.Open Then
            'Get the data
            myCommand = New SqlCommand(strSQL, myConnection)
            If matchesfound = True Then myCommand.Parameters.AddWithValue("@ex_id", exname_id)
            Try
                MyReader2 = myCommand.ExecuteReader()

            Catch ex As Exception
                ' The atag query failed, so the dirbook table is tried instead, with the same
                ' ex_id filter rule.
                isBMSVersion31 = "3.0"
                If matchesfound = True Then
                    strSQL = "SELECT * FROM dirbook WHERE ex_id = @ex_id"
                Else
                    strSQL = "SELECT * FROM dirbook" 'BMS up till v2.x
                End If
                Try
                    myCommand = New SqlCommand(strSQL, myConnection)
                    If matchesfound = True Then myCommand.Parameters.AddWithValue("@ex_id", exname_id)
                    MyReader2 = myCommand.ExecuteReader()

                Catch ex2 As Exception
                    ' If the fallback also fails, the command and connection are released and the
                    ' method returns without logging an entry count.
                    Try
                        log_add("FILE", "SQL-Error: " & ex2.Message)
                        myCommand.Dispose()
                        If myConnection.State <> Data.ConnectionState.Closed Then
                            myConnection.Close()
                        End If
                        myConnection.Dispose()
                        Exit Sub
                    Catch
                    End Try
                End Try

            End Try

            Try
                i = 0
                ' Each row overwrites the same arrBMSPhonebookData variable before it is added,
                ' and i counts the rows read.
                Do While MyReader2.Read()
                    Select Case isBMSVersion31
                        Case "3.0" 'OAM_OAMDirBook
                            Try
                                ' ProperCase turns, for example, "SMITH JOHN" into "Smith John". A
                                ' missing column or a NULL value makes the read throw into the
                                ' empty Catch. That leaves the name and number from the previous
                                ' row, and the row is still added.
                                arrBMSPhonebookData.strName = StrConv(Trim(MyReader2.Item("dir_name")), VbStrConv.ProperCase) 'name (string)
                                arrBMSPhonebookData.strPhone = Trim(MyReader2.Item("dir_no"))  'number
                            Catch
                            End Try
                        ' Any value other than "3.0", including the initial "3.1", reads the Name
                        ' and Number columns.
                        Case Else
                            'OAM_DirBook
                            Try
                                arrBMSPhonebookData.strName = StrConv(Trim(MyReader2.Item("Name")), VbStrConv.ProperCase) ' name (string)
                                arrBMSPhonebookData.strPhone = Trim(MyReader2.Item("Number")) 'number
                            Catch
                            End Try

                    End Select
                    System.Diagnostics.Debug.WriteLine(arrBMSPhonebookData.strName & " " & _
                                                       arrBMSPhonebookData.strPhone)
                    'Add to ArrayList
                    '++ V2.6.0
                    arrListPhonebook.Add(arrBMSPhonebookData)
                    '-- V2.6.0
                    i = i + 1
                Loop
            Catch ex As SqlException
                log_add("FILE", "SQL-Error: " & ex.Message)
            Finally
                ' The reader, the command and then the connection are released whether the loop
                ' finished or threw.
                If MyReader2.IsClosed <> True Then MyReader2.Close()  'Close reader
                myCommand.Dispose()          'Release command
                If myConnection.State <> Data.ConnectionState.Closed Then
                    myConnection.Close()  'Release connection
                End If
                myConnection.Dispose() 'Release connection-object
            End Try
        End If

        ' The logged count is the current list size, which is 0 when the connection could not be
        ' opened.
        log_add("FILE", "SQL-server = " & ServerName & ": " & CStr(arrListPhonebook.Count) & " entries found")
    End Sub

    ''' <summary>
    ''' Each tick starts SQLGetPhonebook on a new named thread, so the database round trips do not
    ''' run on the timer's thread. The thread field is overwritten each time, and nothing starts
    ''' while ServerName is empty.
    ''' </summary>
    Private Sub mytimer_SQLread_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mytimer_SQLread.Tick
        If Not ServerName = "" Then
            Try
                thread_SQLGetPhonebook = New System.Threading.Thread(AddressOf SQLGetPhonebook)
                thread_SQLGetPhonebook.Name = "Get Data from BMS SQL-Server " & ServerName
                thread_SQLGetPhonebook.Start()
            Catch myexception As Exception

            End Try
        End If

    End Sub
    'Auxiliary variables for threading if necessary:
    Dim thread_SQLGetPhonebook As New Thread(AddressOf SQLGetPhonebook)

#End Region


    Dim threadDeflectCallID As Long = 0   'This is because we have to wait with the invokeID until the DeflectCall gets confirmed (by MovingDevice)
    Dim waitInvokeIDOK As Boolean = False  'This variable is raised while waiting
    Dim waitInvokeID As Long = 0         'ID to wait (MovingDevice)
    Dim pickuppossibleextension As String = ""  'Free destination extension


    '+++ V2.6.4: Try to start the timerReadBuffer only 20 times, if it does not restart, then do a Disconnect
    Dim intBufferReadSleep As Integer = 300               'Standard = 300 (bezieht sich auf ReadBuffer)

    ''' <summary>
    ''' Set to True just before and back to False just after getBufferFromDLL in
    ''' timerReadBuffer_Tick, so it shows whether a buffer read is in progress.
    ''' </summary>
    Dim getBufferFromDLL_isbusy As Boolean = False 'Busy-Flag, set if the readbuffer-DLL is working

    Dim getBufferFromDLL_count As Long = 0               'Counter for entry into getBufferFromDLL
    Dim getBufferFromDLL_countExit As Long = 0           'Counter for exit with data
    Dim getBufferAnalyse_count As Long = 0               'counter for entry into AnalyzeMessage
    Dim getBufferUnsolicited_count As Long = 0           'Counter for entry into UnsolicitedMessage
    Dim getBufferFromDLL_countExitConsecutive As Long = 0  'Consecutive exit without data
    Dim getBufferFromDLL_check As Long = 0


    ''' <summary>
    ''' Places a call to dial_number_now. With no connected call it makes a plain call; otherwise it
    ''' makes a consultation call on the connected one. Settings choose the transport: remote
    ''' control over the TCP connection, TAPI, or CSTA, with IP-phone and MSU-slave variants. invoke
    ''' records success, and when it is positive the dialed number is stored and handed to the
    ''' keystroke and DDE outputs. PhoneData is used only by the IP-phone path.
    ''' </summary>
    Public Sub Dial_now(ByVal dial_number_now As String, Optional ByVal PhoneData As AllPhoneBooks.strucPhonebookData = Nothing)
        '++ V3.2.7

        Dim InvokeSelf As String = New String(Chr(0), 32)
        Dim InvokeTransComLength As String = New String(Chr(0), 4)
        Dim lastCallingDevice As String = New String(Chr(0), 2)
        Dim InvokeTransExtension As String = ""
        Dim strPhone As String = Nothing
        Dim CorrID As String

        Dim dial_number As String = dial_number_now
        Dim invoke As Object
        Dim Npsubaddress As String = ""
        Dim strDeviceID As String = gDevice.Device
        '++ V2.3.0: Problem with multiple DIALED Events
        Dim ConnectionDeviceAlerting As AllCommunications.clsCommunication = Nothing
        '-- V2.3.0: Problem with multiple DIALED Events
        Dim ConnectionOnMainDevice As AllCommunications.clsCommunication = Nothing
        Dim oAbstractCommunication As AllCommunications.clsCommunication = Nothing

        ' Finds the first telephony communication that is alerting, initiating or failed.
        For Each oAbstractCommunication In gDevice.Communications.colCommunications
            Select Case oAbstractCommunication.CommTyp
                Case AllCommunications.enumCommTyp.TAPI_Comm, AllCommunications.enumCommTyp.CSTA_Comm, AllCommunications.enumCommTyp.TSP_Comm, AllCommunications.enumCommTyp.TAPI3_Comm
                    'Is there a Communication on a Tapi Phone employed?
                    If oAbstractCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting OrElse _
                        oAbstractCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Initiate OrElse _
                        oAbstractCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Failed Then
                        ConnectionDeviceAlerting = oAbstractCommunication
                        Exit For
                    End If
            End Select
        Next

        ' The first connected telephony communication decides below between a new call and a
        ' consultation call.
        For Each oAbstractCommunication In gDevice.Communications.colCommunications
            Select Case oAbstractCommunication.CommTyp
                Case AllCommunications.enumCommTyp.TAPI_Comm, AllCommunications.enumCommTyp.CSTA_Comm, AllCommunications.enumCommTyp.TSP_Comm, AllCommunications.enumCommTyp.TAPI3_Comm
                    'Is there a Communication on the Main Device employed?
                    If oAbstractCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected Then
                        ConnectionOnMainDevice = oAbstractCommunication
                        Exit For
                    End If
            End Select
        Next

        invoke = 0
        ' In remote-control mode the request is one comma-separated line ending in a carriage
        ' return. BSInvokeID is incremented first so each request carries a new id. invoke is set
        ' to 1 without waiting for a reply.
        If SettingsBS.ControlViaBSServer Then  '++ V3.2.48
            'RemoteControl via BSServer??
            BSInvokeID += 1
            oTCPConnection.SocketClient.Send("CALLMAKECALL," & strResponseKey & "," & SettingsBS.devicevar & "," & _
                                             SettingsBS.servernamevar & "," & CStr(BSInvokeID) & "," & _
                                             dial_number_now & Chr(13))
            invoke = 1
        Else
            Select Case protocolvar
                Case enumProtocol.TAPI  '++V3.1.1
                    Dim myCallA1 As JulMar.Atapi.TapiCall = Nothing
                    Try

                        ' With no connected call, MakeCall dials directly. Otherwise SetupTransfer
                        ' is called on the connected call and the number is dialed on the returned
                        ' call, which is why TargetAddress stays empty.
                        If ConnectionOnMainDevice Is Nothing Then
                            'if no active call, dial without consultation
                            myCallA1 = goTAPIModem.Line.MakeCall(dial_number_now)

                        Else
                            'Main call active, consultation call
                            Dim CallParams As New JulMar.Atapi.MakeCallParams
                            '++ V3.0.53
                            Dim value As JulMar.Atapi.CallStateEventArgs = ConnectionOnMainDevice.CallData.TAPI_CallControl
                            CallParams.TargetAddress = ""
                            CallParams.BlockCallerID = False


                            myCallA1 = value.Call.SetupTransfer(CallParams)
                            If Not myCallA1 Is Nothing Then
                                myCallA1.Dial(dial_number_now, 0)
                            End If

                        End If
                    Catch ex As Exception
                        invoke = 0
                        Try
                            log_add("INTERN", "Error: Cannot make a new call: " & ex.Message)
                        Catch
                        End Try

                    End Try

                    ' invoke follows whether a TAPI call object was obtained. An exception from
                    ' MakeCall or SetupTransfer leaves myCallA1 as Nothing, so invoke ends at 0.
                    If myCallA1 Is Nothing Then
                        invoke = 0
                    Else
                        invoke = 1
                    End If

                Case Else
                    If ConnectionOnMainDevice Is Nothing Then
                        ' Only the first character of MSUControlSlavevar is checked, so any value
                        ' starting with "1" takes the slave path when the device is an MSU.
                        If gDevice.isMSU And Mid(SettingsBS.MSUControlSlavevar, 1, 1) = "1" Then
                            'For a Slave telephone in the MSU setup use
                            '2B = MsgLen = 43 (dec)
                            '0C = ppm se195
                            '02 = ProcReq
                            '89 = CalledParty simple ROS invoke
                            '3D = req (Opcode)
                            'unknown stuff!!!:
                            '------------------------
                            '2A 81 04 = ?
                            InvokeTransExtension = ""
                            ' The extra data for cstaMakeCall is put together as InvokeSelf (these
                            ' bytes followed by 24 nulls), then a two-character CorrID, then
                            ' InvokeTransComLength, and finally a body of 16 nulls and Chr(1).
                            InvokeSelf = clsGeneral.hex2String("2B 0C 02 89 3D 2A 81 04") & New String(Chr(0), 24)

                            InvokeTransComLength = clsGeneral.hex2String("30 82 00 11")   'Komplettlänge und Typ

                            InvokeTransExtension = New String(Chr(0), 12) & New String(Chr(0), 4) & Chr(1)

                            InvokeTransExtension = InvokeTransComLength & InvokeTransExtension

                            ' CorrID is the first two characters of dec2longstring of the length
                            ' measured after the header was prepended, so moving this line above
                            ' the previous one would change the value.
                            CorrID = Left(clsGeneral.dec2longstring(Len(InvokeTransExtension)), 2)

                            InvokeTransExtension = InvokeSelf & CorrID & InvokeTransExtension
                            ' The cstaMakeCall result becomes invoke and is registered through
                            ' add_ID with the device and a label, as the other CSTA requests in
                            ' this method are.
                            invoke = cstaMakeCall(ACShandle, InvokeID, strDeviceID, dial_number_now, InvokeTransExtension)
                            add_ID(invoke, strDeviceID, "cstaMakeCall Slave", "")
                        Else
                            ' The IP-phone route is used only when an address is configured;
                            ' otherwise the number is dialed through cstaMakeCall.
                            If SettingsBS.IPPhoneAddress.Length = 0 Then

                                '++ V3.2.40
                                'make use of the cstaMakeCall function from cstmav_ac_CAS_W4.dll

                                '++ V3.2.42
                                invoke = cstaMakeCall(ACShandle, InvokeID, strDeviceID, dial_number_now, strPhone)

                                '-- V3.2.42
                                add_ID(invoke, strDeviceID, "cstaMakeCall", "")
                                '-- V3.2.40

                            Else
                                '++ V3.2.41:
                                'If IPPhonedial is selected, first set the dialled number in the IPPhone and then dial it.
                                log_add("TSAPI", "Dialing via IPPhone: " & SettingsBS.IPPhoneAddress)

                                ' This path leaves invoke at 0, so the success block below does
                                ' not store LastDialedNumber or feed the keystroke and DDE
                                ' outputs.
                                IPPhoneDial(SettingsBS.IPPhoneAddress, SettingsBS.IPPhonePassword, dial_number_now, PhoneData)
                                '-- V3.2.41
                            End If


                        End If

                    Else
                        'Main call active, consultation call
                        strPhone = Nothing
                        ' getConnID supplies the connection id of the connected call, which
                        ' cstaConsultationCall needs to put that call on hold for the
                        ' consultation.
                        invoke = cstaConsultationCall(ACShandle, InvokeID, getConnID(ConnectionOnMainDevice, ""), dial_number_now, strPhone)

                        add_ID(invoke, strDeviceID, "cstaConsultationCall", "")
                    End If

            End Select
        End If

        Try

            Dim oInternalCommunication As AllCommunications.clsCommunication = Nothing
            ' invoke > 0 is the success test for every transport.
            If invoke > 0 Then

                'Successfully dialed a number

                Communications.LastDialedNumber = dial_number
                '++ V1.0.6
                If SettingsBS.outgoingvar Then

                    '---   Send Out the Dialed number only
                    '++ v.1.1.10:
                    If SettingsBS.codeactivevar Or SettingsBS.ddescriptactivevar Then
                        ' A fresh communication carries only the dialed number as CTI_Caller and
                        ' the device, for the output routines below.
                        oInternalCommunication = New AllCommunications.clsCommunication
                        oInternalCommunication.CallData.CTI_Caller = dial_number
                        oInternalCommunication.Device = gDevice.Device

                    End If
                    '-- v.1.1.10:
                End If
                ' The keystroke and DDE outputs run whenever their own settings are on, whatever
                ' outgoingvar says. With outgoingvar off they receive oInternalCommunication still
                ' set to Nothing.
                If SettingsBS.codeactivevar Then KeyStroke_Fire(oInternalCommunication)

                '---   Send to DDE
                If SettingsBS.ddescriptactivevar Then DDE_Application(oInternalCommunication)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Calls getBufferFromDLL once per tick. The timer is stopped first so a new tick cannot
    ''' re-enter while the read runs. Each step sits in its own Try, so an exception in the read
    ''' still leads to the busy flag being cleared and the timer restarting.
    ''' </summary>
    Private Sub timerReadBuffer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerReadBuffer.Tick
        'When this time is over, check if Data was analized

        Dim Counter As Int32 = 0

        Try
            timerReadBuffer.Stop()
        Catch
        End Try
        Try
            getBufferFromDLL_isbusy = True
        Catch
        End Try
        Try
            getBufferFromDLL()
        Catch ex As Exception
            Try
                log_add("TSAPI", "Execption in timerReadBuffer " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try


        Try
            getBufferFromDLL_isbusy = False
        Catch
        End Try

        Try
            ' Restarting here, after the read has finished, keeps the interval between reads at
            ' least one full timer period.
            timerReadBuffer.Enabled = True
            timerReadBuffer.Start()
        Catch
        End Try


        Try
            ' If the timer does not report Enabled after the restart, up to 20 retries follow, one
            ' second apart, each logged. In the worst case that keeps this handler busy for about
            ' 20 seconds.
            Do While Not (timerReadBuffer.Enabled) And Counter < 20
                Try
                    Counter += 1
                    Threading.Thread.Sleep(1000)
                    timerReadBuffer.Enabled = True
                    timerReadBuffer.Start()
                    Try
                        log_add("TSAPI", "timerReadBuffer: Attempt " & CStr(Counter) & " to start  timerReadbuffer")
                    Catch
                    End Try

                Catch
                End Try
            Loop

            Try
                ' When Counter reaches 20, the timer is stopped and the connection is torn down
                ' through InitializeCommunications with DISCONNECT_FORCED.
                If Counter >= 20 Then
                    'Disconnect (FORCED)
                    Try
                        log_add("TSAPI", "timerReadBuffer: Disconnecting (FORCED)")
                    Catch
                    End Try

                    timerReadBuffer.Stop()
                    modApplication.MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                End If

            Catch ex As Exception
                Try
                    log_add("TSAPI", "Execption in timerReadBuffer while Disconnecting: " & ex.Message & " " & ex.StackTrace)
                Catch
                End Try

            End Try

        Catch ex As Exception
            Try
                log_add("TSAPI", "Execption in timerReadBuffer " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try

    End Sub
End Class
