' Runs a TCP session with a remote server over a clsSocketClient wrapped around a TcpClient.
' StartUpServer does a handshake: it resends GETSERVERNAME until a response key appears, asks for
' settings, then requests the feature and profile data. It waits by pumping the UI message loop,
' so received lines can be marshalled onto MainWindow and update shared state. Buddy monitoring
' tags each request with a rising invoke ID, and WaitForResponseBS polls a shared flag for it.
' Dispose releases the delegate, stream, client and wrapper.
Option Strict On
Imports System
Imports System.Net.Sockets
Public Class clsTCPConnection
    Public objDataReceivedFromServer_Delegate As MainForm.DataReceivedFromServer_Delegate
    Private TCPCLient As TcpClient
    Public WithEvents SocketClient As clsSocketClient
    Private RECEIVECODING As Integer
    ''' <summary>
    ''' When True, a disconnect event skips ShutDownMessagebox.
    ''' </summary>
    Public isFinalizing As Boolean
    ''' <summary>
    ''' Each step has its own Try, so a failing step cannot stop the later ones. One example is a
    ''' TCPCLient that is already Nothing.
    ''' </summary>
    Public Sub Dispose()
        Try
            objDataReceivedFromServer_Delegate = Nothing
        Catch : End Try
        Try
            TCPCLient.GetStream.Close()
        Catch : End Try
        Try
            TCPCLient.Close()
        Catch : End Try
        Try
            TCPCLient = Nothing
        Catch : End Try
        Try
            SocketClient.Dispose()
            SocketClient = Nothing
        Catch : End Try
    End Sub

    Public Function StartUpServer() As Integer
        Dim Coding2Use As Integer
        Dim dblWaitStart As Double
        Dim dblLastSend As Double
        Dim strTempResponseKey As String = ""
        Dim sent As Boolean
        Try
            ' Any exception here or below is swallowed by the empty Catch, and the handshake
            ' simply stops.
            TCPCLient = New TcpClient(SettingsBS.BSServerNamevar.Trim, SettingsBS.BSServerPortvar)
            objDataReceivedFromServer_Delegate = New MainForm.DataReceivedFromServer_Delegate(AddressOf MainWindow.DataReceivedFromServer)
            SocketClient = New clsSocketClient(TCPCLient)
            ' A temporary key is built from the logon password and a 5-character random string. It
            ' goes out later with GETSETTINGS.
            strTempResponseKey = clsGeneral.leRA3(SettingsBS.LogonPassword, clsGeneral.RandomStringGenerator(5, True))
            ConnectInfo.ReasonText = ""
            ' The same coding value is set on the socket client and sent in the request.
            SocketClient.Coding2Client = RECEIVECODING.ToString
            SocketClient.Send("GETSERVERNAME" & "," & "1" & "," & RECEIVECODING.ToString & "," & "2" & vbCr)
            sent = True
            dblWaitStart = DateAndTime.Timer
            dblLastSend = DateAndTime.Timer
            ' Waits up to 20 seconds on DateAndTime.Timer, which counts seconds since midnight. It
            ' stops early once strResponseKey is filled in during DoEvents or the server refuses.
            Do While (DateAndTime.Timer - dblWaitStart < 20) And Len(strResponseKey) = 0 And Not BSServerNotAllowed
                Dim i As Integer
                ' DoEvents must run so the Invoke in SocketClient_LineReceived can reach the UI
                ' thread and deliver the reply.
                For i = 1 To 10
                    Application.DoEvents()
                    Threading.Thread.Sleep(1)
                Next
                ' Triggers a resend about every two seconds. An elapsed 2.3 s gives Int 2, which
                ' is even and positive, so it resends; 1.7 s gives 1 and does not.
                If Int(DateAndTime.Timer - dblLastSend) Mod 2 = 0 And Int(DateAndTime.Timer - dblLastSend) > 0 Then
                    dblLastSend = DateAndTime.Timer
                    sent = False
                End If
                If Not sent Then
                    SocketClient.Send("GETSERVERNAME" & "," & "1" & "," & RECEIVECODING.ToString & "," & "2" & vbCr)
                    sent = True
                End If
            Loop
            ' With no key, only a beep and a log entry follow. The GETFEATURE and GETPROFILE lines
            ' below are still sent, with an empty key.
            If Len(strResponseKey) = 0 Then
                Beep()
                log_add("TCP", "RemoteAgent Server did not response to GETSERVERNAME")
            Else 'Das Profil vom Servername soll auf den TCPClient gelesen werden.
                SocketClient.Send("GETSETTINGS," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & strTempResponseKey & vbCr)
                dblWaitStart = DateAndTime.Timer
                ' Waits up to 10 seconds for settingsreadfinished, so the feature flags are read
                ' after the settings reply.
                Do While DateAndTime.Timer - dblWaitStart < 10 And Not settingsreadfinished And Not BSServerNotAllowed
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                Loop
            End If
            SocketClient.Send("GETFEATURE," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & vbCr)
            SocketClient.Send("GETPROFILE," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & vbCr)
            ' INSTANTMESSAGE is tested as a bit in SettingsBS.Feature.
            If (SettingsBS.Feature And EnumFeature.INSTANTMESSAGE) <> 0 Then
                SocketClient.Send("GETINSTANTMESSAGE," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & vbCr)
            End If
        Catch ex As Exception
        End Try
    End Function ' StartUpServer

    Private Sub SocketClient_Disconnected(ByVal sender As clsSocketClient) Handles SocketClient.Disconnected
        Try
            ConnectInfo.AllConnected = False
            ConnectInfo.BSServerconnected = False
            ' Clears both connection flags before forcing the disconnect path.
            MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
            If Not isFinalizing Then ShutDownMessagebox()
        Catch : End Try
    End Sub

    Private Sub SocketClient_LineReceived(ByVal sender As clsSocketClient, ByVal Data As String) Handles SocketClient.LineReceived
        ' Invoke is synchronous. It runs DataReceivedFromServer on MainWindow's thread with the
        ' sender and the received line.
        MainWindow.Invoke(objDataReceivedFromServer_Delegate, New Object() {sender, Data})
    End Sub

    Public Sub Start_Monitor_Buddies_Single(ByVal Buddy As AllBuddies.strucBuddy)
        Try
            Select Case Buddy.PhonebookData.Attribute
                Case AllPhoneBooks.enumAttribute.Intern, AllPhoneBooks.enumAttribute.BSPersonal
                    ' The incremented ID tags the MONITORDEVICE request so WaitForResponseBS can
                    ' wait for that request's reply.
                    BSInvokeID += 1
                    SocketClient.Send("MONITORDEVICE," & strResponseKey & "," & Buddy.PhonebookData.Number & ",FPC3," & BSInvokeID & vbCr)
                    WaitForResponseBS(BSInvokeID, 10)
            End Select
        Catch : End Try
    End Sub
    Public Sub Start_Monitor_Buddies()
        Dim Buddy As AllBuddies.strucBuddy
        Try
            ' Walks the top-level nodes and their children in reverse. Only Intern buddies are
            ' started here, through clsStartUpItemViaBSServer; BSPersonal buddies are not.
            For BuddyCounter As Integer = MainWindow.BuddyTreeView.Nodes.Count - 1 To 0 Step -1
                With MainWindow.BuddyTreeView.Nodes(BuddyCounter)
                    For BuddyItems As Integer = .Nodes.Count - 1 To 0 Step -1
                        With .Nodes(BuddyItems)
                            Buddy = CType(.Tag, AllBuddies.strucBuddy)
                            If Buddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Intern Then
                                Try
                                    Dim StartUpMonitor As New clsStartUpItemViaBSServer
                                    StartUpMonitor.Start(Buddy.PhonebookData)

                                Catch : End Try
                            End If
                        End With
                    Next BuddyItems
                End With
            Next BuddyCounter
        Catch : End Try
    End Sub
    Public Sub WaitForResponseBS(ByVal BSInvokeID As Integer, Optional ByVal WaitSeconds As Integer = 10)
        Dim dblWaitStart As Double
        dblWaitStart = DateAndTime.Timer
        ' The loop never sets WaitForBSInvokeIDOK itself. It returns once other code run during
        ' DoEvents sets the flag, or after WaitSeconds.
        WaitForBSInvokeID = BSInvokeID
        WaitForBSInvokeIDOK = False
        Do While DateAndTime.Timer - dblWaitStart < WaitSeconds And Not WaitForBSInvokeIDOK
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Class
