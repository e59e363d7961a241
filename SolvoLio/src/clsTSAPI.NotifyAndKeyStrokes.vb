Imports System.Net

Partial Public Class clsTSAPI

    ''' <summary>
    ''' Passes every call event (TestCallback) on to the RA server while the client is connected.
    ''' The event goes in the server's own line form (EVSTATUPD/EVACDUPD/EVVMSYSUPD with
    ''' device$$computer, as DataReceivedFromServer reads it), which the TSAPI layer puts in
    ''' CallData.MessageString; events without one are not sent.
    ''' </summary>
    Public Sub NotifyPhoneEventToServer(ByVal CurComm As AllCommunications.clsCommunication, ByVal oDevice As clsStrucDevice)
        If oTCPConnection Is Nothing OrElse oTCPConnection.SocketClient Is Nothing Then Exit Sub
        If CurComm Is Nothing OrElse CurComm.CallData.MessageString.Length = 0 Then Exit Sub
        oTCPConnection.SocketClient.Send(CurComm.CallData.MessageString & ControlChars.Cr)
    End Sub

    ''' <summary>
    ''' The customer ID of a call: the PBX display text (private event 58) up to its first null
    ''' character, without blanks around it.
    ''' </summary>
    Private Function CustomerIDCut(ByVal strDisplay As String) As String
        If strDisplay Is Nothing Then Return ""
        If strDisplay.IndexOf(vbNullChar) >= 0 Then strDisplay = strDisplay.Substring(0, strDisplay.IndexOf(vbNullChar))
        Return strDisplay.Trim
    End Function

    ''' <summary>
    ''' MDE message waiting (private event 16) for the device: passed on as EVVMSYSUPD, the
    ''' voice-mail message the BP records make (event_Process_EricMessageDataRecord), with the
    ''' device the event names; the MDE record carries no message ID, sender or time.
    ''' </summary>
    Private Sub event_Process_EricMessageDataRecord_MDE(ByVal strDevice As String, ByVal receiveprivate As String)
        Dim oCommunication As New AllCommunications.clsCommunication
        log_add("TSAPI", "MDE message waiting: " & strDevice)
        oCommunication.CallData.MessageType = "EVVMSYSUPD"
        oCommunication.CallData.MessageString = "EVVMSYSUPD,," & strDevice & ",0,0,,0,,," & strDevice & ",,"
        oCommunication.CallData.SolicitedEvent = False
        oCommunication.Device = strDevice
        oCommunication.TabIndex = 999999
        TestCallback(dwACSHandle, oCommunication, gDevice)
    End Sub

    ''' <summary>
    ''' Dialling through an IP phone's web pages (the pages PropertiesForm's IP phone tab uses):
    ''' log on with the password, put the number (with the party's name) into the phone, log off.
    ''' </summary>
    Private Sub IPPhoneDial(ByVal strAddress As String, ByVal strPassword As String, ByVal strNumber As String, ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Dim strName As String = ""
        If PhoneData IsNot Nothing AndAlso PhoneData.Name IsNot Nothing Then strName = PhoneData.Name
        If strNumber.Length > 24 Then strNumber = strNumber.Substring(0, 24)
        If strName.Length > 24 Then strName = strName.Substring(0, 24)
        Try
            IPPhonePost("http://" & strAddress.Trim & "/checkpasswd.asp?passw=" & strPassword & "&subbut=Log+on", "")
            IPPhonePost("http://" & strAddress.Trim & "/addToPhoneBook.asp", "Pname=" & clsGeneral.URLEncode(strName, False) & "&Pnumber=" & strNumber & "&Add_phb=Add+to+contacts")
            IPPhonePost("http://" & strAddress.Trim & "/logout.asp", "")
        Catch ex As Exception
            log_add("TSAPI", "IPPhoneDial " & strAddress & ": " & ex.Message)
        End Try
    End Sub

    Private Sub IPPhonePost(ByVal strURL As String, ByVal strPost As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(strURL), HttpWebRequest)
        Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(strPost)
        request.Method = "POST"
        request.Timeout = 2000
        request.ContentType = "application/x-www-form-urlencoded"
        request.ContentLength = data.Length
        Using s As IO.Stream = request.GetRequestStream
            s.Write(data, 0, data.Length)
        End Using
        request.GetResponse.Close()
    End Sub

    ''' <summary>
    ''' Runs the keystroke script (SettingsBS.codevar, one command a line) for a dialled call:
    ''' =run program, =wait / =waitevents ms, =xappactivate window title, =sendkeys text, and the
    ''' call's =DEVICE, =CALLER, =CALLED, =REDIRECTED, =CUSTOMERID typed as keys. Nothing without
    ''' a call (outgoing numbers not handed on).
    ''' </summary>
    Private Sub KeyStroke_Fire(ByVal CurComm As AllCommunications.clsCommunication)
        If CurComm Is Nothing Then Exit Sub
        For Each strLine As String In SettingsBS.codevar.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim strArg As String = ""
            If strLine.IndexOf(" "c) > 0 Then strArg = strLine.Substring(strLine.IndexOf(" "c) + 1)
            Try
                Select Case strLine.Split(" "c)(0).ToUpper
                    Case "=RUN" : Shell(strArg, AppWinStyle.NormalFocus, False)
                    Case "=WAIT", "=WAITEVENTS", "=WAITEVENTS=WAIT" : clsGeneral.WaitEvents(CInt(Val(strArg)))
                    Case "=XAPPACTIVATE" : AppActivate(strArg)
                    Case "=SENDKEYS" : SendKeys.SendWait(strArg)
                    Case "=DEVICE" : SendKeys.SendWait(KeyStroke_Literal(CurComm.Device))
                    Case "=CALLER" : SendKeys.SendWait(KeyStroke_Literal(CurComm.CallData.CTI_Caller))
                    Case "=CALLED" : SendKeys.SendWait(KeyStroke_Literal(CurComm.CallData.CTI_Called))
                    Case "=REDIRECTED" : SendKeys.SendWait(KeyStroke_Literal(CurComm.CallData.CTI_LastRedirection))
                    Case "=CUSTOMERID" : SendKeys.SendWait(KeyStroke_Literal(CurComm.CallData.CTI_CustomerID))
                End Select
            Catch ex As Exception
                log_add("INTERN", "Keystroke " & strLine & ": " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>Call data typed as it is: SendKeys' own signs (+^%~(){}[]) in braces.</summary>
    Private Function KeyStroke_Literal(ByVal strText As String) As String
        Return Text.RegularExpressions.Regex.Replace(strText, "[+^%~(){}\[\]]", "{$0}")
    End Function

    ''' <summary>
    ''' Hands a dialled call to the DDE application (SettingsBS.startmacrovar, topic
    ''' macrotopicvar, command macrocommandvar) through the DDE helper. DDE is a Windows service;
    ''' here the helper is a plain stand-in without a conversation, so the request is traced.
    ''' </summary>
    Private Sub DDE_Application(ByVal CurComm As AllCommunications.clsCommunication)
        If CurComm Is Nothing Then Exit Sub
        If oDDEHelper Is Nothing Then
            log_add("DDE", "Cannot initiate DDEHelper.exe")
            Exit Sub
        End If
        log_add("DDE", SettingsBS.startmacrovar & "|" & SettingsBS.macrotopicvar & ": " & SettingsBS.macrocommandvar & " (" & CurComm.CallData.CTI_Caller & ")")
    End Sub

End Class
