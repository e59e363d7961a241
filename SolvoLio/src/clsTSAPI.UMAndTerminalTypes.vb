' Builds fixed-length binary escape requests for a unified-messaging mailbox and sends them over
' the open TSAPI stream (ACShandle), and fills a table of terminal-type names. Each request is
' laid out the same way: a 32-character header, a 2-character length, then a 4-character subtype
' block and a body padded with Chr(0). The body packs the mailbox, password and device from
' SettingsBS and gDevice into fixed-width fields. Each send is tracked with add_ID and followed by
' WaitForResponse. The delete and set-to-heard calls clear ResponseErr.UniversialFailure before
' each attempt and send again while it comes back as 44.
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Management
Imports SolvoLio.clsGeneral


Partial Public Class clsTSAPI


    'License Messages

    Public Function UM_Messagedelete(ByVal strVMreference As String, Optional ByVal sendernumber As String = "") As Integer
        ' Sends a delete for one voice message and returns the value from the last
        ' cstaEscapeService call. strVMreference must be "server/reference"; for example "3/1234"
        ' puts Chr(3) in the server field and the first two characters of dec2longstring(1234) in
        ' the reference field.
        Dim Length As Integer
        Dim strTemp() As String
        Dim value As Long
        Dim i As Integer
        Dim Hex2 As String
        Dim strLen As String
        Dim strdata As String = New String(Chr(0), 32)
        Dim charlength As String = New String(Chr(0), 4)

        ' With Resume Next, a failing line is skipped and building continues. A field longer than
        ' its width makes the padding count negative, so that field drops out and the length check
        ' below fails.
        On Error Resume Next

        strTemp = Split(strVMreference, "/")
        Hex2 = ""
        strdata = hex2String("2B 0C 02 89 3D 2A 60") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
        charlength = hex2String("30 82 00 90") 'Subtype, Spare bytes, Length

        ' Field widths are fixed (mailbox 16, password 5, device 12, sender 12), so each value
        ' must be no longer than its width.
        Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 16 - Len(SettingsBS.strMailbox)) 'Retrieval ID
        Hex2 = Hex2 & hex2String("04") 'NA
        Hex2 = Hex2 & SettingsBS.strMailboxPassword & New String(Chr(0), 5 - Len(SettingsBS.strMailboxPassword))
        ' A device field is only added for mailbox types 2 and 3. For any other type the message
        ' is 12 characters short and the 182 check reports it.
        Select Case SettingsBS.intMailboxType
            Case 2
                Hex2 = Hex2 & gDevice.Device & New String(Chr(0), 12 - Len(gDevice.Device))
            Case 3
                Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 12 - Len(SettingsBS.strMailbox))
        End Select
        Hex2 = Hex2 & Chr(Val(strTemp(0))) 'VM Server
        Hex2 = Hex2 & Left$(dec2longstring(Val(strTemp(1))), 2) 'VM Reference
        Hex2 = Hex2 & Chr(8) 'Delete
        Hex2 = Hex2 & sendernumber & New String(Chr(0), 12 - Len(sendernumber)) 'Mailbox to write
        Hex2 = Hex2 & New String(Chr(0), 94)
        ' The length field counts the subtype block plus the body, not the header. With a
        ' 12-character device field that is 4+16+1+5+12+1+2+1+12+94 = 148, giving a total of
        ' 32+2+148 = 182.
        Hex2 = charlength & Hex2
        strLen = Left(dec2longstring(Len(Hex2)), 2)
        Hex2 = strdata & strLen & Hex2

        Length = Len(Hex2)

        If Len(Hex2) <> 182 Then
            Beep()
            log_add("Coding error in UM_Messagedelete", True)
        End If

        ' This request always goes out with invoke ID 6, while the other requests here use
        ' whatever InvokeID currently holds.
        InvokeID = 6

        i = 0
        ' Retry loop: failure code 44 causes a resend and any other code returns at once. Since i
        ' is checked after it is incremented, at most four sends happen before the error is
        ' logged.
        Do
            ResponseErr.UniversialFailure = 0
            value = cstaEscapeService(ACShandle, InvokeID, Hex2)
            UM_Messagedelete = value
            Call add_ID(value, gDevice.Device, "cstaEscapeService-DeleteVoiceMessage", "")
            WaitForResponse(value, 5)
            If ResponseErr.UniversialFailure <> 44 Then
                Exit Function
            End If
            i = i + 1
            If i > 3 Then
                log_add("Error: UM-Delete failed: " & ResponseErr.UniversialFailure, True)
                Exit Do
            End If
        Loop
        'If values is private data version then a pointer is returned which
        'can be used later for comparison when checking the subsequent
        'asynchronous reply event

    End Function
    ''' <summary>
    ''' Builds the same 182-character layout as UM_Messagedelete, with action Chr(&amp;H10) instead
    ''' of Chr(8), and returns the last escape-service value. All exceptions are caught and
    ''' discarded, so a malformed reference gives no error to the caller.
    ''' </summary>
    Public Function UM_SetToHeard(ByVal strVMreference As String, Optional ByVal sendernumber As String = "") As Integer
        '        'Return: Int = Invoke ID number, for error messages a value <> 1 will be returned
        Dim strTemp() As String
        Dim value As Integer
        Dim i As Integer
        Dim Hex2 As String
        Dim strLen As String
        Dim strdata As String = New String(Chr(0), 32)
        Dim charlength As String = New String(Chr(0), 4)
        Dim extrahex As String = New String(Chr(0), 9)

        Try
            strTemp = Split(strVMreference, "/")
            Hex2 = ""
            strdata = hex2String("2B 0C 02 89 3D 2A 60") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
            charlength = hex2String("30 82 00 90") 'Subtype, Spare bytes, Length

            Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 16 - Len(SettingsBS.strMailbox)) 'Retrieval ID
            Hex2 = Hex2 & hex2String("04") 'NA
            Hex2 = Hex2 & SettingsBS.strMailboxPassword & New String(Chr(0), 5 - Len(SettingsBS.strMailboxPassword))
            Select Case SettingsBS.intMailboxType
                Case 2
                    Hex2 = Hex2 & gDevice.Device & New String(Chr(0), 12 - Len(gDevice.Device))
                Case 3
                    Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 12 - Len(SettingsBS.strMailbox))
            End Select
            Hex2 = Hex2 & Chr(Val(strTemp(0))) 'VM Server
            Hex2 = Hex2 & Left$(dec2longstring(Val(strTemp(1))), 2) 'VM Reference
            Hex2 = Hex2 & Chr(&H10) 'Set to heardt
            Hex2 = Hex2 & sendernumber & New String(Chr(0), 12 - Len(sendernumber)) 'Mailbox to write
            Hex2 = Hex2 & New String(Chr(0), 94)
            Hex2 = charlength & Hex2
            strLen = Left(dec2longstring(Len(Hex2)), 2)
            Hex2 = strdata & strLen & Hex2
            ' Same retry rule as the delete: resend only on code 44, four sends at most.
            i = 0
            Do While True
                ResponseErr.UniversialFailure = 0
                value = cstaEscapeService(ACShandle, InvokeID, Hex2)
                Call add_ID(value, SettingsBS.strMailbox, "cstaEscapeService-Set to heard", "")
                UM_SetToHeard = value
                WaitForResponse(value, 5)
                If ResponseErr.UniversialFailure <> 44 Then
                    Exit Do
                End If
                i = i + 1
                If i > 3 Then
                    log_add("TSAPI", "Error: UM-Delete failed: " & ResponseErr.UniversialFailure)
                    Exit Do
                End If
            Loop
        Catch

        End Try

    End Function
    ''' <summary>
    ''' Registers the unified-messaging link in four independent Try sections, so an exception in
    ''' one is logged and the next still runs. The later sections depend on the monitor set up in
    ''' section 2.
    ''' </summary>
    Public Sub UM_Register(ByVal strDevice As String)
        Dim extrahex As String = New String(Chr(0), 32)
        Dim charlength As String = New String(Chr(0), 4)
        Dim Hex2 As String = ""
        Dim value As Long
        Dim extrahex2 As String = New String(Chr(0), 9)
        Dim strLen As String

        Try
            ' Mailbox type 0 disables unified messaging entirely, and an already registered device
            ' is skipped. When gDevice is Nothing, the method continues past this check.
            If SettingsBS.intMailboxType = 0 Then Exit Sub

            If Not (gDevice Is Nothing) Then
                If gDevice.isUMRegistered Then Exit Sub
            End If
        Catch ex As Exception
            Try
                log_add("INTERN", "Error in UM_Register Section 1: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try

        Try
            ' For PBX "MDE" the fixed device "N163" is monitored. Otherwise the configured mailbox
            ' is monitored, and if it is empty the whole method stops here.
            If UCase(SettingsBS.strPBX) = "MDE" Then
                If isMonitored("N163") = False Then
                    Hex2 = ""
                    ' The monitor request carries only the 2-character subtype block, so its
                    ' length field is computed from 2.
                    extrahex = hex2String("2B 0C 02 89 3D 2A 5A") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
                    charlength = hex2String("05 00")
                    Hex2 = charlength
                    strLen = Left(dec2longstring(Len(Hex2)), 2)
                    Hex2 = extrahex & strLen & Hex2
                    value = cstaMonitorDevicePrivate(ACShandle, InvokeID, "N163", extrahex2, Hex2)
                    Call add_ID(value, "N163", "cstaMonitorDevice", "")
                    WaitForResponse(value, 5)

                End If
            ElseIf SettingsBS.strMailbox <> "" Then
                If (isMonitored(SettingsBS.strMailbox) = False) And Len(Trim(SettingsBS.strMailbox)) > 0 Then
                    Hex2 = ""
                    extrahex = hex2String("2B 0C 02 89 3D 2A 5A") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
                    charlength = hex2String("05 00")
                    Hex2 = charlength
                    strLen = Left(dec2longstring(Len(Hex2)), 2)
                    Hex2 = extrahex & strLen & Hex2
                    value = cstaMonitorDevicePrivate(ACShandle, InvokeID, SettingsBS.strMailbox, extrahex2, Hex2)

                    Call add_ID(value, SettingsBS.strMailbox, "cstaMonitorDevice", "")
                    WaitForResponse(value, 5)

                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Try
                log_add("INTERN", "Error in UM_Register Section 2: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try

        'OK.. first we need to register to a mailbox...

        Try
            ' The mailbox registration is built only for non-MDE PBXs. Its body binds strDevice to
            ' the mailbox; the length field is 4+16+1+5+1+1+12+108 = 148, matching the escape
            ' requests above.
            If UCase(SettingsBS.strPBX) = "MDE" Then

            Else
                Hex2 = ""
                extrahex = hex2String("2B 0C 02 89 3D 2A 60") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
                charlength = hex2String("30 82 00 90")
                Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 16 - Len(SettingsBS.strMailbox))
                Hex2 = Hex2 & hex2String("0B")
                Hex2 = Hex2 & SettingsBS.strMailboxPassword & New String(Chr(0), 5 - Len(SettingsBS.strMailboxPassword))
                Hex2 = Hex2 & Chr(1) 'Register Request
                Hex2 = Hex2 & Chr(1) 'Register to Mailbox
                Hex2 = Hex2 & strDevice & New String(Chr(0), 12 - Len(strDevice))
                Hex2 = Hex2 & New String(Chr(0), 108)
                Hex2 = charlength & Hex2
                strLen = Left(dec2longstring(Len(Hex2)), 2)
                Hex2 = extrahex & strLen & Hex2
                value = cstaEscapeService(ACShandle, InvokeID, Hex2)
                Call add_ID(value, SettingsBS.strMailbox, "cstaEscapeService-register to mailbox", strDevice)
                WaitForResponse(value, 5)

            End If
        Catch ex As Exception
            Try
                log_add("INTERN", "Error in UM_Register Section 3: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try

        Try
            ' Any failure code left by the earlier waits is cleared, so it cannot affect the
            ' snapshot request or a later check of ResponseErr.
            If ResponseErr.UniversialFailure <> 0 Then
                Select Case ResponseErr.UniversialFailure
                    Case 999999
                    Case Else

                End Select
                ResponseErr.UniversialFailure = 0
            End If
        Catch ex As Exception
            Try
                log_add("INTERN", "Error in UM_Register Section 4: " & ex.Message & " " & ex.StackTrace)
            Catch
            End Try
        End Try

        ' This snapshot step is outside any Try, so an exception here reaches the caller. It is
        ' skipped when there is no current device.
        If gDevice Is Nothing Then Exit Sub
        ' The snapshot asks for the current device's mailbox contents. With a 12-character device
        ' field its body also totals 148 characters (4+16+1+5+12+1+12+97).
        Select Case UCase(SettingsBS.strPBX)
            Case "MDE"
            Case Else
                Hex2 = ""
                extrahex = hex2String("2B 0C 02 89 3D 2A 60") & New String(Chr(0), 25) 'Begin Marker, Message Type, Length, Spare bytes, Spare bytes
                charlength = hex2String("30 82 00 90")
                Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 16 - Len(SettingsBS.strMailbox)) 'Retrieval ID
                Hex2 = Hex2 & hex2String("03") 'NA
                Hex2 = Hex2 & SettingsBS.strMailboxPassword & New String(Chr(0), 5 - Len(SettingsBS.strMailboxPassword))
                Select Case SettingsBS.intMailboxType
                    Case 2
                        Hex2 = Hex2 & gDevice.Device & New String(Chr(0), 12 - Len(gDevice.Device))
                    Case 3
                        Hex2 = Hex2 & SettingsBS.strMailbox & New String(Chr(0), 12 - Len(SettingsBS.strMailbox))
                End Select
                Hex2 = Hex2 & Chr(1)
                Hex2 = Hex2 & gDevice.Device & New String(Chr(0), 12 - Len(gDevice.Device)) 'Mailbox to Snapshot
                Hex2 = Hex2 & New String(Chr(0), 97)
                Hex2 = charlength & Hex2
                strLen = Left(dec2longstring(Len(Hex2)), 2)
                Hex2 = extrahex & strLen & Hex2

                value = cstaEscapeService(ACShandle, InvokeID, Hex2)
                Call add_ID(value, gDevice.Device, "cstaEscapeService-UM_Snapshot", "")
                WaitForResponse(value, 5)
        End Select

    End Sub

    ''' <summary>
    ''' Fills TerminalType with names for codes 0 to 63, so the array must allow index 63. Codes
    ''' without a known terminal get an empty string rather than being left unset.
    ''' </summary>
    Public Sub load_TerminalTypes()

        TerminalType(0) = "Unknown"
        TerminalType(1) = "DBC751"
        TerminalType(2) = "DBC752"
        TerminalType(3) = "DBC753"
        TerminalType(4) = ""
        TerminalType(5) = ""
        TerminalType(6) = "DIGIBOX"
        TerminalType(7) = "DBC755"
        TerminalType(8) = "DBC754"
        TerminalType(9) = ""
        TerminalType(10) = ""
        TerminalType(11) = ""
        ' Codes 1 and 12 share the name "DBC751", and codes 26 to 34 all map to "DBC2xxx3". A name
        ' therefore does not identify a single code, and lookups should go from code to name only.
        TerminalType(12) = "DBC751"
        TerminalType(13) = ""
        TerminalType(14) = ""
        TerminalType(15) = "ANALOGUE"
        TerminalType(16) = ""
        TerminalType(17) = ""
        TerminalType(18) = ""
        TerminalType(19) = ""
        TerminalType(20) = "DBC199"
        TerminalType(21) = "DBC601"
        TerminalType(22) = "DBC631"
        TerminalType(23) = "DBC662"
        TerminalType(24) = "DBC663"
        TerminalType(25) = "DBC2xxx2"
        TerminalType(26) = "DBC2xxx3"
        TerminalType(27) = "DBC2xxx3"
        TerminalType(28) = "DBC2xxx3"
        TerminalType(29) = "DBC2xxx3"
        TerminalType(30) = "DBC2xxx3"
        TerminalType(31) = "DBC2xxx3"
        TerminalType(32) = "DBC2xxx3"
        TerminalType(33) = "DBC2xxx3"
        TerminalType(34) = "DBC2xxx3"
        TerminalType(35) = "DBC2xxx1"
        TerminalType(36) = "DBC213"
        TerminalType(37) = "DBC214"
        TerminalType(38) = "DBC210"
        TerminalType(39) = "DBC433"
        TerminalType(40) = "DBC434"
        TerminalType(41) = ""
        TerminalType(42) = ""
        TerminalType(43) = "SIP Aastra Family"
        TerminalType(44) = "SIP Client"
        TerminalType(45) = "DBC446"
        TerminalType(46) = "DBC422"
        TerminalType(47) = "DBC425"
        TerminalType(48) = "H323 Client"
        TerminalType(49) = "DBC413"
        ' Codes 50 to 62 name line and device kinds such as fax, modem, mobile, virtual and
        ' cordless, rather than specific handset models.
        TerminalType(50) = "Analogue Terminal"
        TerminalType(51) = "Group 3 Facsimile"
        TerminalType(52) = "Modem"
        TerminalType(53) = "Regular Facsimile"
        TerminalType(54) = "Mobile Extension"
        TerminalType(55) = ""
        TerminalType(56) = ""
        TerminalType(57) = ""
        TerminalType(58) = "Virtual Extension"
        TerminalType(59) = "Mobile Extension SW"
        TerminalType(60) = "Cordless A-protocol"
        TerminalType(61) = "Cordless GAP"
        TerminalType(62) = "Cordless GAP 2.0"
        TerminalType(63) = ""

    End Sub

End Class
