Imports Microsoft.Win32

''' <summary>
''' Registry entries the program keeps in step with its settings: the H.323 telephony service
''' provider's gatekeeper keys (compared with and written from SettingsBS) and the callto: and
''' wtai: URL protocols, which hand clicked numbers to DDEHelper.exe in the program folder (the
''' helper that Start_DDE creates passes them on to the running program; a second copy of the
''' program itself ends at start, Splash.vb).
''' </summary>
Module modRegistry

    Private Const H323Key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Telephony\H323TSP"

    ''' <summary>Value name and SettingsBS value of each H.323 key.</summary>
    Private Function H323Values() As String(,)
        Return New String(,) {{"GateKeeperAddr", SettingsBS.GatekeeperAddressvar}, {"GateKeeperLogOnAccount", SettingsBS.GatekeeperLogonvar}}
    End Function

    ''' <summary>True when any H.323 key is missing or holds another value than SettingsBS.</summary>
    Public Function H323WindowsDiffersFromBSSettings() As Boolean
        Dim v(,) As String = H323Values()
        Try
            For i As Integer = 0 To v.GetUpperBound(0)
                If CStr(Registry.GetValue(H323Key, v(i, 0), Nothing)) <> v(i, 1) Then Return True
            Next
            Return False
        Catch
            Return True
        End Try
    End Function

    ''' <summary>Writes the H.323 keys from SettingsBS; False when they cannot be written.</summary>
    Public Function SetRegistryKeysForH323() As Boolean
        Dim v(,) As String = H323Values()
        Try
            For i As Integer = 0 To v.GetUpperBound(0)
                Registry.SetValue(H323Key, v(i, 0), v(i, 1), RegistryValueKind.String)
            Next
            Return True
        Catch ex As Exception
            log_add("INTERN", "Registry H.323: " & ex.Message)
            Return False
        End Try
    End Function

    Public Sub SetRegistryKeysForCallTo()
        SetRegistryKeysForURLProtocol("callto")
    End Sub

    Public Sub SetRegistryKeysForWtai()
        SetRegistryKeysForURLProtocol("wtai")
    End Sub

    ''' <summary>Registers the URL protocol for the user: its links open DDEHelper.exe with the link.</summary>
    Private Sub SetRegistryKeysForURLProtocol(ByVal strProtocol As String)
        Dim strKey As String = "HKEY_CURRENT_USER\Software\Classes\" & strProtocol
        Try
            Registry.SetValue(strKey, "", "URL:" & strProtocol & " Protocol")
            Registry.SetValue(strKey, "URL Protocol", "")
            Registry.SetValue(strKey & "\shell\open\command", "", """" & appPath & "DDEHelper.exe"" ""%1""")
        Catch ex As Exception
            log_add("DDE", "Registry " & strProtocol & ": " & ex.Message)
        End Try
    End Sub

End Module
