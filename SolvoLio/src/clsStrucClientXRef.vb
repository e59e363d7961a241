''' <summary>
''' Groups plain classes that hold only public fields for device, table, text request, SMS, journal
''' and button-tag data, plus clsCommandParameter, which has behaviour. clsCommandParameter sends
''' its stored DTMF digit string for one communication, either at once through DTMFStart or after a
''' delay through DTMFStartAsync, whose timer calls the same handler. Both paths store the
''' communication first. The handler then stops any running timer, puts the digits in gDTMFstring,
''' issues the DTMF phone command and writes a log entry.
''' </summary>
Public Class clsStrucClientXRef 'this ist Entry of the clients xref to attach to end of incomming Event-Message
    Public Device As String 'not used
    Public TSAPIComputer As String 'not used
    Public dwXref As Long 'not used
    Public timestamp As Double 'not used
End Class


Public Class clsMonXTable
    Public strDevice As String
    Public strMonXRef As String
    Public strTextInfoText As String
    Public intTextInfoType As Integer
End Class

Public Class clsInvokeIDTable
    Public strDevice As String
    Public strInvokeID As String
    Public strCommand As String
    Public strRegisteredDevice As String
End Class

Public Class clsMonRetrialTable
    Public strDevice As String
    Public strComputer As String
    Public intMonitorRetrialCounter As Integer
End Class

Public Class clsTSAPIRetrialTable
    Public strComputer As String
    Public intTSAPIRetrialCounter As Integer
    Public dblLastTSAPIRetrialTime As Double
    Public intLastACDHandle As Integer
End Class

Public Class clsUMTextReq
    Public strUMID As String
    Public strName As String
    Public strDeviceSender As String
    Public intInvokeID As Integer
    Public intMessProperty As Integer
    Public strDateTime As String
End Class

Public Class clsSMS
    Public SMSDevice As String
    Public SMSComputer As String
    Public SMSIPClient As clsSocketClient
    Public SMSDate As String
    Public SMSPhonenumber As String
    Public SMSText As String
    Public SMSLogSTate As Integer
    Public SMSisLast As Integer
End Class

Public Class clsCommandParameter
    '[Wenn alle kommenden Anweisungen ausgeführt sind, drücke: XXX]
    Public SendAsDTMFWhenConnected As String = ""

    Public isMailboxComm As Boolean = False 'clsCommunikation.isMailbox signalizes mailbox communications -> action for CallProceeding, Answer, Connected, [DTMF]

    ''' <summary>
    ''' Assigning a new timer to this WithEvents field detaches the handler from the previous timer,
    ''' so only the latest timer's Elapsed reaches the handler, and CurComm holds the latest
    ''' communication.
    ''' </summary>
    Private WithEvents timer_DTMFDelay As Timers.Timer
    Private CurComm As AllCommunications.clsCommunication

    Public Sub DTMFStartAsync(ByVal myCurComm As AllCommunications.clsCommunication, Optional ByVal Delay_ms As Integer = 100)
        Try
            CurComm = myCurComm

            ' A System.Timers.Timer raises Elapsed on a thread-pool thread, so the command runs
            ' off the calling thread after the delay; the timer would repeat under the default
            ' AutoReset, which the Stop at the start of the handler prevents.
            timer_DTMFDelay = New System.Timers.Timer
            ' A Delay_ms of zero or less makes the Interval setter throw, which the Catch absorbs,
            ' so no timer starts and no digits are sent.
            timer_DTMFDelay.Interval = Delay_ms 'msec
            timer_DTMFDelay.Start()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DTMFStart(ByVal myCurComm As AllCommunications.clsCommunication)
        Try
            CurComm = myCurComm

            ' Calls the handler directly with no sender or event data; if an earlier
            ' DTMFStartAsync timer exists, the handler's Stop halts it, so the pending delayed
            ' send does not fire as well.
            timer_DTMFDelay_Elapsed(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub timer_DTMFDelay_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timer_DTMFDelay.Elapsed
        If timer_DTMFDelay IsNot Nothing Then timer_DTMFDelay.Stop()
        ' No digits are passed in the Phone_Command arguments, so gDTMFstring is assigned before
        ' the command is issued.
        gDTMFstring = SendAsDTMFWhenConnected
        Call Phone_Command("DTMF", CurComm, "", "", Nothing)
        Call log_add("TSAPI", "DTMF-timer started: digits sent: " & SendAsDTMFWhenConnected)
    End Sub

End Class

Public Class clsStrucJournal
    Public strDevice As String

    Public strCallerNo As String 'CallerPartyNo == AnrufernNr
    Public strName As String
    Public strDate As String
    Public strInOut As String
    Public strOrderDate As String

    Public strCallID As String
    Public strPrevCallID As String

    Public strDuration As String

    Public strStatus As String
    Public strStatusID As String

End Class

Public Class strucButtonTag
    Public Name As String
    Public MouseEntered As Boolean
    Public MousePosition As Point
    Public CommIndex As Integer
    Public TagType As String
    Public Selected As Boolean
    Public LastSelected As Boolean
    Public Checked As Boolean
    Public Blink As Boolean
    Public Checked2 As Boolean
    Public ConnectionState As AllCommunications.enumConnectionState
    Public CheckIconsInPaintEvent As Boolean
    Public ShowArrowLeft As Boolean = True
    Public UseOtherBackGroundInContextMenu As Boolean
    Public MyObject As Object
    Public TagText As String = ""
End Class
