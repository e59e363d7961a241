' Defines the call-data, license, version, error and phone-state structures and the event-cause
' and system-status enums for clsTSAPI, plus two timer handlers. On each tick,
' mytimerMonitorRetrial_Elapsed walks colMonRetrialTable. It clears the whole table when
' dwACSHandle is 0. Otherwise it gives each entry one more MonitorDevice attempt, through the
' clsTSAPI instance that getTSAPIfromServer returns for the entry's computer, until the entry's
' counter runs out. MDELicenseKeepAlive_Timer_Elapsed sends one license request per tick through
' modApplication.goTSAPI. Both handlers log or swallow every exception, so a failure never
' propagates out of a timer tick.
Option Explicit On

Imports Microsoft.Win32
Imports System.Net.Sockets

Partial Public Class clsTSAPI

    Public Delegate Sub ObjectArrayEventEventHandler()
    Public Delegate Sub ReceivedDataEventHandler(ByVal strData As String)


#Region "Public Declarations for Messagefilters"

    Public Structure TSAPIError
        Public UniversialFailure As Integer
        Public PrivateDataError As Integer
        Public InvokeID As Integer
    End Structure

    Public Structure Call_ID_struct
        Public Call_ID As Integer
        Public ring_device As String
        Public Call_ID_type As Short
    End Structure

#End Region




#Region "Public Structures from API"

    ''' <summary>
    ''' The call fields are kept as strings even where they hold IDs or states, while the two TSAPI
    ''' reference values dwInvokeIDTSAPI and dwXRef are Long.
    ''' </summary>
    Public Structure strucCallData
        Public strMessageType As String
        Public strDevice As String
        Public strCaller As String
        Public strLastCaller As String
        Public strName As String
        Public strCalled As String
        Public strLastRedirection As String

        Public strCallID As String                 'Temp call ID, only valid during a call state
        Public strCallState As String
        Public strCallSubState As String
        Public strKey As String

        Public strACDGroup As String
        Public strMisc1 As String
        Public strMisc2 As String

        'not api relevant
        Public strCallerLong As String

        Public strComputer As String
        Public dwInvokeIDTSAPI As Long
        Public dwXRef As Long
        Public boolSolicitedEvent As Boolean
        Public strLastCallState As String
        Public intUniversialError As Integer

        Public strForwardingSettings As String
        Public strForwardingTarget As String
    End Structure

    Public Structure structBPLicense
        Public intNumberOfLicenses As Integer
        Public intNumberOfFreeLicenses As Integer
        Public intNumberOfLocalUsedLicenses As Integer
        Public intReason As Integer
        Public strReasonText As String


    End Structure

    Public Structure structBPVersion
        Public intBPMajorVersion As Integer

        Public intBLMajorVersion As Integer
        Public intBLMinorVersion As Integer
        Public intBLServicePack As Integer
        Public intBLBuildNumber As Integer

    End Structure


    Public Structure strucEventbuf
        Public x() As Char
    End Structure

    Public Structure structPhoneStates
        Public ButtonState As Integer
        Public CallID As Integer
        Public ID As Integer
        Public IamTheCaller As Integer
        Public ConnectionState As Integer
        Public LastCaller As String
    End Structure

    Public Structure strucTextInfo
        Public strText As String
        Public intType As Integer
    End Structure

    Public Structure strucBMSPhonebook
        Public strName As String
        Public strPhone As String
    End Structure

    Public Structure ConnectionID_t
        Public callID As Integer
        Public deviceID() As Char
        Public devIDType As Short
    End Structure
    Public Enum ConnectionID_Device_t
        STATIC_ID = 0
        DYNAMIC_ID = 1
    End Enum

    ''' <summary>
    ''' EC_NONE is -1 so it can never collide with a real cause, since those run from 1 to 34 with
    ''' no gaps and no zero.
    ''' </summary>
    Public Enum enumEventCause
        EC_NONE = -1

        EC_ACTIVE_MONITOR = 1 'The event is cause by start of monitoring a device allready included in a call.
        EC_ALTERNATE = 2 'The call has been alternated between two parties.
        EC_BUSY = 3 'The device is busy.
        EC_CALL_BACK = 4 'This event has been generated as the result of a call back request.

        EC_CALL_CANCELLED = 5 'A previously set call forwarding function has been cancelled.

        EC_CALL_FORWARD_ALWAYS = 6 'Call forwarding always has been activated
        EC_CALL_FORWARD_BUSY = 7 'Call forwarding - if busy - has been activated.
        EC_CALL_FORWARD_NO_ANSWER = 8 'Call forwarding - if not answered - has been activated.
        EC_CALL_FORWARD = 9 'Call forwarding - some kind - has been activated.

        EC_CALL_NOT_ANSWERED = 10
        EC_CALL_PICKUP = 11
        EC_CAMP_ON = 12
        EC_DEST_NOT_OBTAINABLE = 13
        EC_DO_NOT_DISTURB = 14
        EC_INCOMPATIBLE_DESTINATION = 15
        EC_INVALID_ACCOUNT_CODE = 16
        EC_KEY_CONFERENCE = 17
        EC_LOCKOUT = 18
        EC_MAINTENANCE = 19
        EC_NETWORK_CONGESTION = 20
        EC_NETWORK_NOT_OBTAINABLE = 21
        EC_NEW_CALL = 22
        EC_NO_AVAILABLE_AGENTS = 23

        EC_OVERRIDE = 24 'The call is overridden by a voice device.
        EC_PARK = 25

        EC_OVERFLOW = 26 'the call overflowed due to queue capacity
        EC_RECALL = 27
        EC_REDIRECTED = 28 'The call has been redirected to another device.
        EC_REORDER_TONE = 29
        EC_RESOURCES_NOT_AVAILABLE = 30
        EC_SILENT_MONITOR = 31
        EC_TRANSFER = 32
        EC_TRUNKS_BUSY = 33
        EC_VOICE_UNIT_INITIATOR = 34

    End Enum
    Public Enum enumSysStatus
        SS_INITIALIZING = 0
        SS_ENABLED = 1
        SS_NORMAL = 2
        SS_MESSAGESLOST = 3
        SS_DISABLED = 4
    End Enum

#End Region

#Region "TS Retrial Table"

    ''' <summary>
    ''' Runs on every tick of mytimerMonitorRetrial, so the retry rate is set by that timer's
    ''' interval and each entry gets at most one attempt per tick.
    ''' </summary>
    Private Sub mytimerMonitorRetrial_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mytimerMonitorRetrial.Elapsed
        Dim i As Integer
        Dim intCount As Integer
        ' objEntry starts as a fresh instance rather than Nothing, so the logging in both Catch
        ' blocks can read strComputer even before any table entry has been assigned to it.
        Dim objEntry As New clsMonRetrialTable
        Dim objTSAPI As clsTSAPI
        Try
            If dwACSHandle = 0 Then
                Try
                    intCount = colMonRetrialTable.Count
                    ' colMonRetrialTable is indexed from 1 and removal shifts later items down, so
                    ' removal runs from the top. With 3 items, going upward would remove 1, then
                    ' 2, then fail on 3 because only one item is left.
                    For i = intCount To 1 Step -1
                        colMonRetrialTable.Remove(i)
                    Next
                Catch
                    modApplication.log_add("TSAPI", objEntry.strComputer & "  dwACSHandle=0 --> monitor retrial list could not be cleared")
                End Try
            Else
                intCount = colMonRetrialTable.Count
                If intCount > 0 Then modApplication.log_add("TSAPI", ServerName & " MonitorRetrial Procedure started: " & CStr(intCount) & " items")
                ' Also runs downward because entries may be removed during the loop, and the
                ' indices still to visit must stay valid.
                For i = intCount To 1 Step -1
                    objEntry = CType(colMonRetrialTable(i), clsMonRetrialTable)
                    Try
                        ' An entry whose counter starts at N gets N attempts on N ticks and is
                        ' dropped on the next tick. For N = 2, tick 1 makes an attempt and leaves
                        ' 1, tick 2 makes an attempt and leaves 0, and tick 3 removes the entry.
                        If objEntry.intMonitorRetrialCounter = 0 Then
                            modApplication.log_add("TSAPI", "Device " & objEntry.strDevice & "/" & objEntry.strComputer & " Monitor retrial stopped.")
                            colMonRetrialTable.Remove(i)
                        Else
                            ' The counter drops before the attempt, so an attempt that throws
                            ' still uses up one of the entry's tries.
                            objEntry.intMonitorRetrialCounter -= 1
                            ' The retry goes through whichever instance is returned for the
                            ' entry's computer, not necessarily Me. Any exception from the lookup
                            ' or the call lands in the per-entry Catch, so the remaining entries
                            ' are still processed.
                            objTSAPI = modApplication.getTSAPIfromServer(objEntry.strComputer)
                            objTSAPI.MonitorDevice(objEntry.strDevice, True, False)
                            modApplication.log_add("TSAPI", "Device " & objEntry.strDevice & "/" & objEntry.strComputer & " Monitor restart attempt now.")
                        End If
                    Catch exItem As Exception
                        ' The logging is wrapped in its own Try so that a failing logger cannot
                        ' end the loop over the remaining entries.
                        Try
                            modApplication.log_add("TSAPI", objEntry.strComputer & "  Error while stepping throu monitor retrial list: " & exItem.Message)
                        Catch
                        End Try
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Catches anything outside the per-entry handling, such as an entry that is not a
            ' clsMonRetrialTable, so nothing propagates out of the timer handler.
            Try
                modApplication.log_add("TSAPI", "MonitorRetrial Exception: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try
    End Sub

    Private Sub MDELicenseKeepAlive_Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MDELicenseKeepAlive_Timer.Elapsed
        Try
            ' The result of each request is ignored and any exception is swallowed, so each
            ' keep-alive tick stands alone.
            Dim intResult As Integer = modApplication.goTSAPI.MDELicenseRequest(P_LIC_KA_REQ, 0, "NOTSUPPLIED", 1)
        Catch
        End Try
    End Sub

#End Region

End Class
