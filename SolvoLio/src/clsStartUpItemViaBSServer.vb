' For a phonebook entry whose attribute is telephone, fax or mobile, Start stores the entry and
' runs StartMonitorAndSnapshot on a worker thread. That method sends comma-separated,
' carriage-return-terminated commands over the shared oTCPConnection socket. Each command is
' tagged with the shared BSInvokeID, which is incremented before every send. It waits for a reply
' to some of the commands but not others.
Imports System.Threading

Public Class clsStartUpItemViaBSServer
    ''' <summary>
    ''' The thread is created once per instance, so a second call to Start throws
    ''' ThreadStateException, which the empty Catch hides.
    ''' </summary>
    Private StartMonitorAndSnapshot_Thread As New Threading.Thread(AddressOf StartMonitorAndSnapshot)
    Public internPhoneData As AllPhoneBooks.strucPhonebookData
    Public Sub Start(ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Try
            internPhoneData = PhoneData
            Select Case internPhoneData.Attribute
                Case AllPhoneBooks.enumAttribute.Telephone, AllPhoneBooks.enumAttribute.Fax, AllPhoneBooks.enumAttribute.Mobile
                    ' Any other attribute starts no thread, so nothing is sent.
                    StartMonitorAndSnapshot_Thread.Start()
            End Select
        Catch
        End Try
    End Sub
    Public Sub StartMonitorAndSnapshot()
        Dim phoneNumber As String, server As String
        Try
            phoneNumber = internPhoneData.Number
            server = internPhoneData.Server
            ' An empty server falls back to the configured server. A Nothing server throws here,
            ' and the send sequence is abandoned.
            If server.Length < 1 Then server = SettingsBS.servernamevar
            BSInvokeID = BSInvokeID + 1
            oTCPConnection.SocketClient.Send("MONITORDEVICE," & strResponseKey & "," & phoneNumber & "," & server & "," & CStr(BSInvokeID) & ControlChars.Cr)
            oTCPConnection.WaitForResponseBS(BSInvokeID, 10)
            BSInvokeID = BSInvokeID + 1
            oTCPConnection.SocketClient.Send("REQSNAPSHOT," & strResponseKey & "," & phoneNumber & "," & server & "," & CStr(BSInvokeID) & ControlChars.Cr)
            oTCPConnection.WaitForResponseBS(BSInvokeID, 10)
            ' Mobile entries stop after the monitor and snapshot requests.
            Select Case internPhoneData.Attribute
                Case AllPhoneBooks.enumAttribute.Telephone, AllPhoneBooks.enumAttribute.Fax

                    ' The empty Then branch skips the forwarding query when SIP diversion is
                    ' enabled under either SIP protocol.
                    If (protocolvar = enumProtocol.TSAPI_SIP Or protocolvar = enumProtocol.SIP) And SettingsBS.SIPDiversion Then
                    Else
                        BSInvokeID = BSInvokeID + 1
                        oTCPConnection.SocketClient.Send("REQFORWARDQUERY," & strResponseKey & "," & phoneNumber & "," & server & "," & CStr(BSInvokeID) & ControlChars.Cr)
                        oTCPConnection.WaitForResponseBS(BSInvokeID, 10)
                    End If
                    BSInvokeID = BSInvokeID + 1
                    ' GETCALLERINFO and GETTEXTINFO are sent without waiting for a reply.
                    ' GETTEXTINFO carries no invoke ID, even though the counter is still advanced
                    ' for it.
                    oTCPConnection.SocketClient.Send("GETCALLERINFO," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & "," & phoneNumber & "," & server & "," & CStr(BSInvokeID) & ControlChars.Cr)
                    If SettingsBS.strPBX = "BP" Then
                        BSInvokeID = BSInvokeID + 1
                        oTCPConnection.SocketClient.Send("GETTEXTINFO," & strResponseKey & "," & phoneNumber & "," & server & ControlChars.Cr)
                    End If
            End Select
        Catch
        End Try
    End Sub
End Class
