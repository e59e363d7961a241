' Drives a SIP soft-phone control hosted on SIPForm (SIPWindow.SIP for calls, SIPWindow.DM for
' devices) and maps the application's call commands onto it. New lists the audio and video
' devices; Initialize picks ports, sizes the CallSessions line table, configures the control and
' opens a side UDP socket on LocalSIPPort + 1. SIPcommand and its helpers find a line by matching
' its session id to a communication's CTI_CallID, act on the control, then push the updated
' communication through goTSAPI.TestCallback. The side socket answers NOTIFY requests and renews
' SUBSCRIBE requests. New must run before Initialize, and Initialize before Register, commands and
' SUBSCRIBE sends.
Imports System.Threading
Imports System.Net

Public Class clsSIP2
    ''' <summary>
    ''' Form that hosts the call control (.SIP) and the device manager (.DM); created in New, closed
    ''' and disposed in Shutdown, and every call, codec and volume operation in this class goes
    ''' through it.
    ''' </summary>
    Public SIPWindow As SIPForm
    ''' <summary>
    ''' Declared WithEvents so UDPSIPHelper_DataArrival receives its datagrams; Initialize closes
    ''' any previous instance and creates a fresh one each time it runs.
    ''' </summary>
    Public WithEvents UDPSIPHelper As clsUDP2
    ''' <summary>
    ''' Always LocalSIPPort + 1 after Initialize; the side socket listens here and the SUBSCRIBE Via
    ''' header and SIP_ContactPort advertise it.
    ''' </summary>
    Public UDPSIPHelperPort As Integer

    ''' <summary>
    ''' Set in Initialize to the registrar IP or the proxy IP; NOTIFY replies and SUBSCRIBE requests
    ''' are sent to it, and IsFromSIPMessageReceiver drops datagrams from any other source.
    ''' </summary>
    Public SIPMessageReceiverIP As String = "" '<--- IP address from which information can be expected. mostly the proxy
    ''' <summary>
    ''' Holds bare values such as "201@host1" after Initialize; UDPSIPHelper_DataArrival copies
    ''' SIP_Version and SIP_ContactPort from it into its own per-message copy.
    ''' </summary>
    Public SIPParam As strucSIPParam
    ''' <summary>
    ''' Incremented before each SUBSCRIBE by both Send_SUBSCRIBE_reg and Send_SUBSCRIBE_message, so
    ''' the two event types share one rising sequence; nothing here resets it.
    ''' </summary>
    Public CSeq As Integer = 0
    Public LocalIP As String = ""
    ''' <summary>
    ''' Either taken from SettingsBS.SIPLocalPort or chosen at random by Initialize; passed to the
    ''' control's initialize as its local signalling port.
    ''' </summary>
    Public LocalSIPPort As Integer
    ''' <summary>
    ''' Indexed from LINE_BASE to MAX_LINES; a session id of 0 marks a free line, which is what
    ''' Connect and ANSWER search for.
    ''' </summary>
    Public CallSessions() As Sessions
    ''' <summary>
    ''' Device names in the order DM enumerates them in New, so a name's position in the list is the
    ''' device index handed back to DM and the control.
    ''' </summary>
    Public AudioDeviceRenderList As ArrayList
    Public AudioDeviceCaptureList As ArrayList
    Public VideoDeviceCaptureList As ArrayList

    ''' <summary>
    ''' Ticks once a second after VideoSendingDelayedStart; see the Tick handler for how the counter
    ''' limits the attempts.
    ''' </summary>
    Public WithEvents timer_StartVideoSendingDelayed As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Typed Object, so the decrement and comparison in the Tick handler are late-bound; 2 gives
    ''' one start attempt, -1 ends the sequence on the next tick.
    ''' </summary>
    Public StartVideoSendingDelayedCounter As Object = 0
    Public MAX_LINES As Integer = 1
    Public LINE_BASE As Integer = 1 '<--- 0 is not used, this is issue of portsip
    ''' <summary>
    ''' Audio codec ids passed to addAudioCodec; the values for PCMU, GSM, G.723, PCMA and G.729
    ''' equal their static RTP payload type numbers, and DTMF uses 101.
    ''' </summary>
    Const AUDIOCODEC_PCMU As Long = 0
    Const AUDIOCODEC_GSM As Long = 3
    Const AUDIOCODEC_G723 As Long = 4
    Const AUDIOCODEC_PCMA As Long = 8
    Const AUDIOCODEC_G729 As Long = 18
    Const AUDIOCODEC_ILBC As Long = 98
    Const AUDIOCODEC_DTMF As Long = 101
    ''' <summary>
    ''' Video codec ids passed to addVideoCodec by InitVideoCodecs when the matching name appears in
    ''' SettingsBS.SIPCodecs.
    ''' </summary>
    Const VIDEOCODEC_H263 As Long = 34
    Const VIDEOCODEC_H263_1998 As Long = 115
    Const VIDEOCODEC_H264 As Long = 125
    Const VIDEO_QCIF As Long = 1
    Const VIDEO_CIF As Long = 2
    Const VIDEO_VGA As Long = 3
    Const VIDEO_SVGA As Long = 4
    Const VIDEO_XVGA As Long = 5
    Const VIDEO_QUALITY_LEVEL1 As Long = 1
    Const VIDEO_QUALITY_LEVEL2 As Long = 2
    Const VIDEO_QUALITY_LEVEL3 As Long = 3
    Const VIDEO_QUALITY_LEVEL4 As Long = 4
    Const VIDEO_QUALITY_LEVEL5 As Long = 5
    Const FILEFORMAT_WAVE As Long = 1
    Const FILEFORMAT_OGG As Long = 2
    Const VIDEOINFO_ONLY_LOCAL As Integer = 1
    Const VIDEOINFO_ONLY_REMOTE As Integer = 2
    Const VIDEOINFO_BOTH As Integer = 3
    Const AUDIOSTREAM_NONE As Integer = 0
    Const AUDIOSTREAM_LOCAL As Integer = 1
    Const AUDIOSTREAM_REMOTE As Integer = 2
    Const AUDIOSTREAM_BOTH As Integer = 3
    Public Communication As AllCommunications.clsCommunication
    Const RTCCS_FORCE_PROFILE As Integer = 1
    Const RTCCS_FAIL_ON_REDIRECT As Integer = 2
    ' Media Profile
    Const RTCMT_AUDIO_SEND As Integer = 1
    Const RTCMT_AUDIO_RECEIVE As Integer = 2
    Const RTCMT_VIDEO_SEND As Integer = 4
    Const RTCMT_VIDEO_RECEIVE As Integer = 8
    Const RTCMT_T120_SENDRECV As Integer = 16
    ''' <summary>
    ''' Bit flags: 15 is the sum of the four RTP bits 1 + 2 + 4 + 8, and 31 adds the T.120 bit 16.
    ''' </summary>
    Const RTCMT_ALL_RTP As Integer = 15
    Const RTCMT_ALL As Integer = 31
    ' SRV Selector
    Const RTCSI_PC_TO_PC As Integer = 1
    Const RTCSI_PC_TO_PHONE As Integer = 2
    Const RTCSI_PHONE_TO_PHONE As Integer = 4
    Const RTCSI_IM As Integer = 8
    ' Transports
    Const RTCTR_UDP As Integer = 1
    Const RTCTR_TCP As Integer = 2
    Const RTCTR_TLS As Integer = 4
    ' Registration Target
    Const RTCRF_REGISTER_INVITE_SESSIONS As Integer = 1
    Const RTCRF_REGISTER_MESSAGE_SESSIONS As Integer = 2
    Const RTCRF_REGISTER_PRESENCE As Integer = 4
    Const RTCRF_REGISTER_ALL As Integer = 7
    ' Event Filters
    Const RTCEF_CLIENT As Integer = 1
    Const RTCEF_REGISTRATION_STATE_CHANGE As Integer = 2
    Const RTCEF_SESSION_STATE_CHANGE As Integer = 4
    Const RTCEF_SESSION_OPERATION_COMPLETE As Integer = 8
    Const RTCEF_PARTICIPANT_STATE_CHANGE As Integer = 16
    Const RTCEF_MEDIA As Integer = 32
    Const RTCEF_INTENSITY As Integer = 64
    Const RTCEF_MESSAGING As Integer = 128
    Const RTCEF_BUDDY As Integer = 256
    Const RTCEF_WATCHER As Integer = 512
    Const RTCEF_PROFILE As Integer = 1024
    Const RTCEF_ALL As Integer = 33554431
    Const WS_CHILD As Integer = &H40000000
    Const WS_CLIPSIBLINGS As Integer = &H4000000
    Const MY_RTC_EVENTFILTERS As Integer = RTCEF_ALL


    ''' <summary>
    ''' Used in two shapes: Initialize stores bare values such as "201@host1:5061", while
    ''' UDPSIPHelper_DataArrival stores whole received header lines such as "Call-ID: abc" so they
    ''' can be echoed unchanged.
    ''' </summary>
    Public Structure strucSIPParam
        Public SIP_To As String
        Public SIP_Contact As String
        Public SIP_ContactPort As String
        Public SIP_UserAgent As String
        Public SIP_Authorization As String
        Public SIP_Version As String
        Public SIP_Via As String
        Public SIP_From As String
        Public SIP_CallID As String
        Public SIP_CSeq As String
    End Structure

    ''' <summary>
    ''' State of one phone line; the session id ties it to the control's call and to a communication
    ''' whose CTI_CallID has the same value.
    ''' </summary>
    Public Class Sessions
        Private mSessionId As Long = 0
        Private mHoldState As Boolean = False
        Private mSessionState As Boolean = False
        Private mConferenceState As Boolean = False
        Private mRecvCallState As Boolean = False
        Public CallerCalled As String = ""

        Public Sub SetSessionId(ByVal sessionId As Long)
            mSessionId = sessionId
        End Sub
        Public Function GetSessionId() As Long
            Return mSessionId
        End Function
        Public Sub SetSessionState(ByVal sessionState As Boolean)
            mSessionState = sessionState
        End Sub
        Public Function GetSessionState() As Boolean
            Return mSessionState
        End Function
        Public Sub SetRecvCallState(ByVal recvState As Boolean)
            mRecvCallState = recvState
        End Sub
        Public Function GetRecvCallState() As Boolean
            Return mRecvCallState
        End Function
        Public Sub SetConferenceState(ByVal conferenceState As Boolean)
            mConferenceState = conferenceState
        End Sub
        Public Function GetConferenceState() As Boolean
            Return mConferenceState
        End Function
        Public Sub SetHoldState(ByVal holdState As Boolean)
            mHoldState = holdState
        End Sub
        Public Function GetHoldState() As Boolean
            Return mHoldState
        End Function
        ''' <summary>
        ''' Returns the line to the free state; the zero session id is what makes Connect and ANSWER
        ''' treat the line as available again.
        ''' </summary>
        Public Sub Reset()
            Try
                mSessionState = False
                mRecvCallState = False
                mConferenceState = False
                mHoldState = False
                mSessionId = 0
                CallerCalled = ""
            Catch
            End Try
        End Sub
    End Class

    Public Structure strucAddressPort
        Public IPAddress As String
        Public IPPort As Integer
        Public IPTyp As String
    End Structure

    Public Sub TunigWizardEx(Optional ByVal WindowsHandle As Integer = 0)
    End Sub

    ''' <summary>
    ''' Case-insensitive prefix match on each CRLF-separated line; the first match returns
    ''' everything after the prefix and one more character (the colon), trimmed, and no match
    ''' returns "". Example: param "Content-Length" and line "Content-Length: 0" give Substring(15)
    ''' = " 0", trimmed to "0".
    ''' </summary>
    Public Function SIPgetParameter(ByVal param As String, ByVal Data As String) As String
        Try
            Dim Data2() As String = Strings.Split(Data, vbCrLf)
            Dim Data3 As String
            Dim ParamLen As Integer
            Dim ParamUCase = param.ToUpper
            ParamLen = ParamUCase.Length
            For I = 0 To UBound(Data2)
                Try
                    Data3 = Data2(I)
                    ' A line shorter than the parameter name makes Substring throw; the inner Try
                    ' skips that line and keeps searching.
                    If Data3.Substring(0, ParamLen).ToUpper = ParamUCase Then
                        Return Data3.Substring(ParamLen + 1).Trim
                    End If
                Catch
                End Try
            Next I

        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Splits a Via-style header down to transport, host and port. Example: "Via: SIP/2.0/UDP
    ''' host1:5060;branch=x" is cut at ";" to "Via: SIP/2.0/UDP host1:5060", the last "/" part "UDP
    ''' host1:5060" is split at ":" into "UDP host1" and "5060", then at the space into IPTyp "UDP",
    ''' IPAddress "host1" and IPPort 5060.
    ''' </summary>
    Public Function SIPgetAddressPort(ByVal Data As String) As strucAddressPort
        Try
            SIPgetAddressPort.IPAddress = ""
            ' Nothing for an Integer field stores 0.
            SIPgetAddressPort.IPPort = Nothing
            SIPgetAddressPort.IPTyp = "UDP"

            Dim Data2() As String = Strings.Split(Data, ";")
            Dim DataIP() As String = Strings.Split(Data2(0), "/")
            Dim DataIPPort As String = DataIP(UBound(DataIP))
            Dim DataIP2() As String = Strings.Split(DataIPPort, ":")
            Dim DataIP3 = DataIP2(0).Trim
            Dim DataIP4() As String = Strings.Split(DataIP3, " ")
            SIPgetAddressPort.IPTyp = DataIP4(0).Trim
            SIPgetAddressPort.IPAddress = DataIP4(1).Trim
            SIPgetAddressPort.IPPort = Val(DataIP2(1).Trim)
        Catch
            ' Any missing piece (no "/", no ":" or no space) raises an index error and the whole
            ' result falls back to the structure's default values.
            SIPgetAddressPort = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only mode 0 does anything; other values fall through the Select unchanged.
    ''' </summary>
    Public Sub SIPHeaderModify(ByVal SIPmode As Integer)
        Try
            Select Case SIPmode
                Case 0
                    Try

                    Catch
                    End Try

                    Try
                        'disable sending of REFER
                        SIPWindow.SIP.clearModifyHeaders()
                        If SettingsBS.SIPSuppressREFER Then SIPWindow.SIP.modifyHeaderValue("Allow", "INVITE, ACK, CANCEL, OPTIONS, BYE, NOTIFY, MESSAGE, REGISTER, SUBSCRIBE, INFO")
                    Catch
                    End Try

                    If protocolvar = enumProtocol.SIP And SettingsBS.strPBX = "BP" Then
                    End If

                    ' The WAP server defaults to the registrar and is overridden only by a
                    ' non-empty SettingsBS.WAPServer; the same rule is repeated in Initialize's
                    ' proxy branch.
                    WAPServerUsed = SettingsBS.SIPRegistrar

                    If SettingsBS.WAPServer.Length > 0 Then WAPServerUsed = SettingsBS.WAPServer

                    If SettingsBS.WAP Then
                        SIPWindow.SIP.modifyHeaderValue("User-Agent", "Ericsson DBC422_02 HWVer-R2F ApplicRev-R6H BootRev-R3K")
                        SIPWindow.SIP.addExtensionHeader("Call-Info", "<wap://" & WAPServerUsed & ":" & SettingsBS.WAPPortLocal & ">;purpose=essp;ui=3")
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refills the three device combos from the lists built in New; each step has its own Try so a
    ''' failing combo doesn't stop the others.
    ''' </summary>
    Public Sub fillTerminalCombos()
        Try
            Dim Terminal As String
            'fill audio and video combo boxes
            Try
                PropertiesWindow.SIP_cboAudioIn.Items.Clear()
                For Each Terminal In AudioDeviceCaptureList
                    PropertiesWindow.SIP_cboAudioIn.Items.Add(Terminal)
                Next
            Catch
            End Try
            Try
                ' Selects the first device only when nothing is chosen yet; on an empty list
                ' setting SelectedIndex 0 throws and is swallowed, leaving the combo blank.
                If PropertiesWindow.SIP_cboAudioIn.Text.Length = 0 Then PropertiesWindow.SIP_cboAudioIn.SelectedIndex = 0
            Catch ex As Exception
            End Try
            Try
                PropertiesWindow.SIP_cboAudioOut.Items.Clear()
                For Each Terminal In AudioDeviceRenderList
                    PropertiesWindow.SIP_cboAudioOut.Items.Add(Terminal)
                Next
            Catch
            End Try
            Try
                If PropertiesWindow.SIP_cboAudioOut.Text.Length = 0 Then PropertiesWindow.SIP_cboAudioOut.SelectedIndex = 0
            Catch ex As Exception
            End Try
            Try
                PropertiesWindow.SIP_cboVideoIn.Items.Clear()
                For Each Terminal In VideoDeviceCaptureList
                    PropertiesWindow.SIP_cboVideoIn.Items.Add(Terminal)
                Next
            Catch
            End Try
            Try
                If False Then
                    If PropertiesWindow.SIP_cboVideoIn.Text.Length = 0 Then PropertiesWindow.SIP_cboVideoIn.SelectedIndex = 0
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            log_add("SIP", "Cannot fill Audio/Video comboboxes: " & ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the control up from SettingsBS; ConnectInfo.SIPConnected is set False at the start
    ''' and True only if the whole sequence completes without an exception reaching the outer Catch
    ''' and without the early exit on ret = -1.
    ''' </summary>
    Public Sub Initialize()
        Dim Rnd As New Random
        Dim AppName = ApplicationName
        Dim AppLoginData(3) As String
        Dim SIPRegistrarProxy As String
        Dim SIPProxyIP As String = ""
        Dim SIPRegistrarIP As String = ""
        Dim pos = 0
        Dim posRegistrar = 1
        Dim posProxy = 2
        Dim posRegistrarIsProxy = 3
        Dim ret As Integer

        Try
            ' A local port of 0 means random: Rnd.Next(1000, 5000) returns 1000 to 4999, so the
            ' port falls in 5000 to 8999.
            If SettingsBS.SIPLocalPort = 0 Then
                LocalSIPPort = Rnd.Next(1000, 5000) + 4000
            Else
                LocalSIPPort = SettingsBS.SIPLocalPort
            End If

            ' The side socket needs the next port free as well, e.g. SIP on 5060 and the helper on
            ' 5061.
            UDPSIPHelperPort = LocalSIPPort + 1

            SIPWindow.DM.getLocalIP(0, LocalIP)

            ' Nine lines when WAP, the SIP protocol or TSAPI second-call method 1 is active;
            ' otherwise a single line and the line searches are skipped.
            If SettingsBS.WAP Or protocolvar = enumProtocol.SIP Or SettingsBS.TSAPI2ndCallMethod = 1 Then
                MAX_LINES = 9
            Else
                MAX_LINES = 1
            End If

            'initialize the board
            Try
                ' ReDim(MAX_LINES) creates indexes 0 to MAX_LINES; the loop below fills only
                ' LINE_BASE upward, so index 0 stays Nothing.
                ReDim CallSessions(MAX_LINES)
            Catch
            End Try

            For ctr = LINE_BASE To MAX_LINES
                CallSessions(ctr) = New Sessions
                CallSessions(ctr).Reset()
            Next

            ConnectInfo.SIPConnected = False

            'get application name
            AppName = "SolvoLio"

            Try
                ' A failed lookup leaves the address as "", which later flows into SIPParam.SIP_To
                ' and SIPMessageReceiverIP.
                SIPRegistrarIP = clsGeneral.getIPAddress2(SettingsBS.SIPRegistrar)
                SIPProxyIP = clsGeneral.getIPAddress2(SettingsBS.SIPProxy)
            Catch
            End Try

            Try
                ' The previous socket is closed before the replacement below listens, so a
                ' repeated Initialize can bind the same port again.
                If UDPSIPHelper IsNot Nothing Then UDPSIPHelper.CloseSock()
            Catch
            End Try

            Try
                UDPSIPHelper = Nothing
                UDPSIPHelper = New clsUDP2
                ' A failure to listen is swallowed, leaving a helper that may never raise
                ' DataArrival.
                Call UDPSIPHelper.UDP_Listen(UDPSIPHelperPort)
            Catch
            End Try

            Try

                ' Example: devicevar "201", LocalIP host2, helper port 5061 give Contact
                ' "201@host2" and ContactPort "201@host2:5061"; SIP_To uses the registrar IP, so
                ' SUBSCRIBE requests address the device's own registration.
                SIPParam.SIP_Version = "SIP/2.0"
                SIPParam.SIP_Contact = SettingsBS.devicevar & "@" & LocalIP
                SIPParam.SIP_ContactPort = SettingsBS.devicevar & "@" & LocalIP & ":" & UDPSIPHelperPort
                SIPParam.SIP_To = SettingsBS.devicevar & "@" & SIPRegistrarIP
            Catch
            End Try

            'If the SIPProxy is empty or SIPRegistrar is proxy too then initialize with the SIPRegistar address
            If SettingsBS.SIPRegistrarIsProxy Or SettingsBS.SIPProxy.Length = 0 Then
                ' Registrar-only setup: the registrar IP fills the server slot and the outbound
                ' proxy slot before it is left empty.
                SIPMessageReceiverIP = SIPRegistrarIP

                'confirmed that is necessary to initialize as follows and not like the case with the SIPProxy, otherwise due to
                'the authentication which is added to every outgoing requests VoIP card which has more than one Tunis IP address will not work
                'confirmed that the initialization AX GUI in the SIP form is not necessary at all, since user properties are given direcltly in the setup procedure or
                'if tunis response 401 than the correct information are found in response SIP header
                '+registration is tries only 2 times by portsip
                ' + when waitregister is enabled then the application is blocked during the registration.
                ' + OnRegisterSuccess() and OnRegisterFailure() events cofirm state of registration, but not like SIP proxy registrar case
                ret = SIPWindow.SIP.initialize(0, MAX_LINES, SettingsBS.devicevar, SettingsBS.devicevar, SettingsBS.devicevar, SettingsBS.SIPPassword, AppName, LocalIP, LocalSIPPort, "", SIPRegistrarIP, SettingsBS.SIPPortRegistrar, "", 0, "", 0)
            Else
                ' Proxy setup: incoming side-socket traffic is expected from the proxy, and the
                ' registrar moves into AppLoginData and the earlier initialize argument.
                SIPMessageReceiverIP = SIPProxyIP

                ' In WAP mode the application name is replaced by a fixed user-agent string and
                ' slot posRegistrar carries the Call-Info header line.
                If SettingsBS.WAP Then
                    AppName = "Ericsson DBC422_02 HWVer-R2F ApplicRev-R6H BootRev-R3K"
                    WAPServerUsed = SettingsBS.SIPRegistrar
                    If SettingsBS.WAPServer.Length > 0 Then WAPServerUsed = SettingsBS.WAPServer
                    AppLoginData(posRegistrar) = "Call-Info: <wap://" & WAPServerUsed & ":" & SettingsBS.WAPPortLocal & ">;purpose=essp;ui=3" '<--- to make Tunis listen on other port
                End If

                'fill connection information
                AppLoginData(pos) = AppName
                ' AppLoginData holds name, Call-Info (WAP only), "registrarIP:port" and the REFER
                ' flag "1"/"0"; joined with "||" a non-WAP setup gives e.g.
                ' "SolvoLio||||host1:5060||0", the unset Call-Info slot becoming an empty field.
                AppLoginData(posProxy) = SIPRegistrarIP & ":" & SettingsBS.SIPPortRegistrar
                If SettingsBS.SIPSuppressREFER Then AppLoginData(posRegistrarIsProxy) = "1" Else AppLoginData(posRegistrarIsProxy) = "0"
                AppName = Join(AppLoginData, "||")

                ret = SIPWindow.SIP.initialize(0, MAX_LINES, SettingsBS.devicevar, SettingsBS.devicevar, SettingsBS.devicevar, SettingsBS.SIPPassword, AppName, LocalIP, LocalSIPPort, SIPRegistrarIP, SIPProxyIP, SettingsBS.SIPPortRegistrar, "", 0, "", 0)
            End If

            ' Runs for both branches and before ret is checked, so header changes are applied even
            ' when initialize failed.
            SIPHeaderModify(0)

            ' In the proxy branch this is the "||"-joined login string, and Send_SUBSCRIBE_reg and
            ' Send_SUBSCRIBE_message put it into their User-Agent header.
            SIPParam.SIP_UserAgent = AppName

            ' Only -1 counts as failure; the early exit skips device, codec and video setup and
            ' leaves SIPConnected False.
            If ret = -1 Then
                log_add("SIP", "SIP: Inititialize failed")
                Exit Sub
            End If
            SIPWindow.SIP.setLicenseKey("YOUR_PORTSIP_LICENSE_KEY")

            Try
            Catch ex As Exception
            End Try

            Try
                Try
                    SIPWindow.SIP.setVideoImagePos(VideoWindow.lblVideoReceive.Handle, 0, 110, 100, 100, 2, 2, 100, 110, 100)
                Catch
                End Try
                VideoWindow.lblVideoSend.Visible = True

            Catch
            End Try

            ' Devices first, then echo/gain/noise/VAD options and jitter buffer, then audio and
            ' video codecs; each helper logs and swallows its own errors so a failure in one does
            ' not stop the next.
            InitAudioVideoDevices()

            InitQuality()

            InitAudioCodecs()

            InitVideoCodecs()

            Try
                VideoWindow.SetOptimalSize()
                VideoWindow.CMVideoFormat.Enabled = True
            Catch
            End Try

            ' Reached only when every step above ran without an exception escaping to the outer
            ' Try.
            ConnectInfo.SIPConnected = True

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Tears down in order: side socket, local video preview, then the form, then the lists; each
    ''' group has its own Try, so a failure in one group does not skip the next.
    ''' </summary>
    Public Sub Shutdown()
        Try
            If UDPSIPHelper IsNot Nothing Then UDPSIPHelper.CloseSock()
            If UDPSIPHelper IsNot Nothing Then UDPSIPHelper = Nothing
        Catch
        End Try
        Try
            SIPWindow.SIP.viewLocalVideo(0)
            SIPWindow.DM.stopVideoPreview()
        Catch
        End Try
        Try
            ' The form's back-reference is cleared before it is closed, shut down and disposed; if
            ' Close throws, the Shutdown and Dispose calls after it in the same Try are skipped.
            SIPWindow.oSIP = Nothing
            SIPWindow.Close()
            If SIPWindow IsNot Nothing Then SIPWindow.Shutdown()
            If SIPWindow IsNot Nothing Then SIPWindow.Dispose()
        Catch
        End Try
        Try
            ' After this, line searches and device lookups on the old lists fail until New and
            ' Initialize run again.
            CallSessions = Nothing
            AudioDeviceRenderList = Nothing
            AudioDeviceCaptureList = Nothing
            VideoDeviceCaptureList = Nothing
            Communication = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Turns the saved device names into positions in the lists built in New and passes those
    ''' positions to the control as device ids, which only works because the lists keep DM's
    ''' enumeration order.
    ''' </summary>
    Private Sub InitAudioVideoDevices()
        Dim AudioRenderPos As Integer = 0
        Dim AudioCapturePos As Integer = 0
        Dim VideoCapturePos As Integer = 0

        'init audio/video devices
        Try
            ' Render and capture are set together, so a failure looking up either device leaves
            ' both unchanged and logs one message.
            AudioRenderPos = clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioRenderTerminalvar, AudioDeviceRenderList, False)
            AudioCapturePos = clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioCaptureTerminalvar, AudioDeviceCaptureList, False)
            SIPWindow.SIP.setAudioDeviceId(AudioCapturePos, AudioRenderPos)
        Catch ex As Exception
            log_add("SIP", "SIP Could not initiate audio devices: " & ex.Message & " " & ex.StackTrace)
        End Try

        Try
            VideoCapturePos = clsGeneral.FindPosInArrayList(SettingsBS.SIPVideoCaptureTerminalvar, VideoDeviceCaptureList, False)
            SIPWindow.SIP.setVideoDeviceId(VideoCapturePos)
        Catch ex As Exception
            log_add("SIP", "SIP Could not initiate the video device: " & ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Each of AEC, AGC, CNG and VAD is switched on only when FindInStringList returns a positive
    ''' value for its name in the comma-separated SettingsBS.SIPQuality, and explicitly switched off
    ''' otherwise.
    ''' </summary>
    Private Sub InitQuality()
        Try
            'init quality
            If clsGeneral.FindInStringList("AEC", SettingsBS.SIPQuality, False, ",") > 0 Then SIPWindow.SIP.enableAEC(1) Else SIPWindow.SIP.enableAEC(0)
            If clsGeneral.FindInStringList("AGC", SettingsBS.SIPQuality, False, ",") > 0 Then SIPWindow.SIP.enableAGC(1) Else SIPWindow.SIP.enableAGC(0)
            If clsGeneral.FindInStringList("CNG", SettingsBS.SIPQuality, False, ",") > 0 Then SIPWindow.SIP.enableCNG(1) Else SIPWindow.SIP.enableCNG(0)
            If clsGeneral.FindInStringList("VAD", SettingsBS.SIPQuality, False, ",") > 0 Then SIPWindow.SIP.enableVAD(1) Else SIPWindow.SIP.enableVAD(0)
            Try
                ' Has its own Try so a rejected jitter buffer length is logged with the value and
                ' doesn't reach the general quality message.
                SIPWindow.SIP.setRTPJitterBufferLength(SettingsBS.SIPJitterBuffer)
            Catch ex As Exception
                log_add("SIP", "SIP Could not initiate JitterBufferLength to " & SettingsBS.SIPJitterBuffer & "  " & ex.Message & " " & ex.StackTrace)
            End Try
        Catch ex As Exception
            log_add("SIP", "SIP Could not initiate quality: " & ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The codec list is rebuilt from scratch; codecs are added in the fixed order of these lines,
    ''' not the order they appear in SettingsBS.SIPCodecs.
    ''' </summary>
    Private Sub InitAudioCodecs()
        Try
            SIPWindow.SIP.clearAudioCodec()
            ' Names are matched against the comma-separated SettingsBS.SIPCodecs, the same string
            ' InitVideoCodecs reads, so audio and video names share one setting.
            If clsGeneral.FindInStringList("G.711 aLaw", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_PCMA)
            If clsGeneral.FindInStringList("G.711 uLaw", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_PCMU)
            If clsGeneral.FindInStringList("G.723.1", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_G723)
            If clsGeneral.FindInStringList("G.729", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_G729)
            If clsGeneral.FindInStringList("GSM 6.10", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_GSM)
            If clsGeneral.FindInStringList("iLBC", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addAudioCodec(AUDIOCODEC_ILBC)

            '101 must be set according to RFC2833
            SIPWindow.SIP.addAudioCodec(AUDIOCODEC_DTMF)
            ' Payload type 101 is always added and used for RFC 2833 telephone events, whatever
            ' the user selected.
            SIPWindow.SIP.enableDtmfOfRFC2833(AUDIOCODEC_DTMF)
            SIPWindow.SIP.setDtmfSamples(160)

        Catch ex As Exception
            log_add("SIP", "SIP audio codecs could not get initiated: " & ex.Message & " " & ex.StackTrace)
        End Try
        Try
            ' Fallback when the control reports an empty list, for example if the first Try threw
            ' before any codec was added: aLaw, uLaw and G.729 are added in that order.
            If SIPWindow.SIP.isAudioCodecEmpty = 1 Then
                SIPWindow.SIP.addAudioCodec(AUDIOCODEC_PCMA)
                SIPWindow.SIP.addAudioCodec(AUDIOCODEC_PCMU)
                SIPWindow.SIP.addAudioCodec(AUDIOCODEC_G729)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the video codec list from SettingsBS.SIPCodecs in the order H.263, H.264,
    ''' H.263_1998; unlike audio there is no fallback set, so the list can stay empty.
    ''' </summary>
    Private Sub InitVideoCodecs()
        Try
            SIPWindow.SIP.clearVideoCodec()
            If clsGeneral.FindInStringList("H.263", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addVideoCodec(VIDEOCODEC_H263)
            If clsGeneral.FindInStringList("H.264", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addVideoCodec(VIDEOCODEC_H264)
            If clsGeneral.FindInStringList("H.263_1998", SettingsBS.SIPCodecs, False, ",") > 0 Then SIPWindow.SIP.addVideoCodec(VIDEOCODEC_H263_1998)
        Catch ex As Exception
            log_add("SIP", "SIP video codecs could not get initiated: " & ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' A result of -1 logs the failure and clears SIPConnected; any other result leaves the flag as
    ''' Initialize set it.
    ''' </summary>
    Public Sub Register()
        Dim UserName As String = ""
        Dim DomainName As String = ""
        Dim strProxyServer As String = ""

        Try
            log_add("SIP", "SIP Registering...")
            If SIPWindow.SIP.registerServer(900) = -1 Then
                log_add("SIP", "SIP registration failed to registrar server " & SettingsBS.SIPRegistrar)
                ConnectInfo.SIPConnected = False
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Example with registrar host1: "201" becomes "201@host1" and then "sip:201@host1";
    ''' "SIP:201@x" is returned unchanged because the prefix test ignores case; with a blank
    ''' registrar "201" only becomes "sip:201".
    ''' </summary>
    Public Function CompleteSIPAdress(ByVal strTargetAddress As String) As String

        CompleteSIPAdress = strTargetAddress

        Try
            CompleteSIPAdress = strTargetAddress

            'Add missing domain name
            If InStr(CompleteSIPAdress, "@") = 0 Then
                If SettingsBS.SIPRegistrar.Trim.Length > 0 Then
                    CompleteSIPAdress = CompleteSIPAdress & "@" & SettingsBS.SIPRegistrar
                End If
            End If
        Catch
        End Try

        Try
            'Add missing SIP: expression
            If Not CompleteSIPAdress.StartsWith("SIP:", StringComparison.OrdinalIgnoreCase) Then
                CompleteSIPAdress = "sip:" & CompleteSIPAdress
            End If
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Places an outgoing call and records it on a line; the session id returned by the control
    ''' becomes the line's id, which later commands match against CTI_CallID.
    ''' </summary>
    Public Sub Connect(ByVal strTargetAddress As String, Optional ByVal CommandParameter As clsCommandParameter = Nothing)

        Dim Index As Integer
        Dim sessionId As Integer
        Dim TargetAddress As String = ""
        Dim callFlags As Integer = Nothing
        Dim fileId As Integer = Nothing
        Dim x As Integer = Nothing

        Dim Line As Integer = 1
        Dim CallState = Nothing
        Dim FileFormat As Integer = Nothing
        Dim VideoInfo As Integer = Nothing
        Dim AudioStream As Integer = Nothing
        Dim sessionid_ = Nothing
        Dim ret As Integer = Nothing
        Dim DevID As Integer

        Dim FoundLine As Boolean = False
        Dim FoundSessionID As Integer = 0
        Dim FoundSession As Boolean = False

        Dim NewComm As AllCommunications.clsCommunication = Nothing

        Try
            'Initiates a call

            Index = Communications.colCommunications.Count

            TargetAddress = CompleteSIPAdress(strTargetAddress)

            'If SIPProxy is empty or is a Proxy/Registrar server then skip the login
            If SettingsBS.SIPRegistrarIsProxy Or SettingsBS.SIPProxy.Length = 0 Then
            Else
            End If

            ' A result of 0 or below is a failed call; the method logs and returns before any line
            ' is changed.
            ret = SIPWindow.SIP.call(TargetAddress, 1)

            If ret <= 0 Then
                log_add("SIP", "SIP Cannot make a call to " & TargetAddress)
                Exit Sub
            End If

            'Find next available line
            If MAX_LINES = 1 Then
                Line = 1
            Else
                ' A line already carrying the returned session id is reused first; otherwise the
                ' first free line (id 0) from LINE_BASE upward is taken.
                For Line = LINE_BASE To MAX_LINES
                    If goSIP.CallSessions(Line).GetSessionId = ret Then
                        FoundLine = True
                        Exit For
                    End If
                Next
                If FoundLine = False Then
                    ' If every line is busy the loop ends with Line = MAX_LINES + 1, the
                    ' assignments below raise an index error and the Catch shows a message box.
                    For Line = LINE_BASE To MAX_LINES 'start from line 1
                        If goSIP.CallSessions(Line).GetSessionId = 0 Then
                            'Found the next available line
                            Exit For
                        End If
                    Next
                End If
            End If

            'Setting the next available line info
            CallSessions(Line).SetSessionId(ret)
            CallSessions(Line).SetSessionState(True)
            ' Stores the full "sip:" address; TRANSFER later passes it through
            ' getSIPURIFromNumber, which returns it unchanged because of its prefix.
            CallSessions(Line).CallerCalled = TargetAddress
        Catch ex As Exception
            MsgBox("Cannot connect: " & ex.Message)
        End Try
    End Sub

    Public Sub Disconnect()
    End Sub

    ''' <summary>
    ''' With one line the result is always 1; otherwise the loop only sets modProfile.found on a
    ''' match, and the function returns Comm.CallData.CTI_CallID either way, or 0 if reading it
    ''' throws, e.g. for a Nothing Comm.
    ''' </summary>
    Public Function findSessionID(ByVal Comm As AllCommunications.clsCommunication) As Integer
        Dim I As Integer
        Try
            If MAX_LINES = 1 Then
                findSessionID = 1
                Exit Function
            End If

            For I = CallSessions.Length To 0 Step -1
                Try
                    If CallSessions(I).GetSessionId = Comm.CallData.CTI_CallID And CallSessions(I).GetSessionId <> 0 Then
                        modProfile.found = True
                        Exit For
                    End If
                Catch
                End Try
            Next I
            findSessionID = Comm.CallData.CTI_CallID
        Catch
            findSessionID = 0
        End Try
    End Function

    ''' <summary>
    ''' Walks from MAX_LINES down to LINE_BASE; a single Try around the loop means an exception,
    ''' e.g. after Shutdown cleared CallSessions, stops the remaining resets.
    ''' </summary>
    Public Sub CallSessionsResetAll()

        Dim I As Integer

        Try
            For I = MAX_LINES To LINE_BASE Step -1
                goSIP.CallSessions(I).Reset()
            Next
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' SIPConnected is cleared even when unRegisterServer throws.
    ''' </summary>
    Public Sub Unregister()
        Try
            VideoWindow.CMVideoFormat.Enabled = False
        Catch ex As Exception
        End Try

        Try
            SIPWindow.SIP.unRegisterServer()
        Catch
        End Try
        ConnectInfo.SIPConnected = False
    End Sub

    ''' <summary>
    ''' Dispatches on the exact command string; commands not listed do nothing, and any exception is
    ''' logged with only the command name. CurComm selects the line, AlertComm only has to be
    ''' non-Nothing for ANSWER, and ActiveComm feeds the feature codes.
    ''' </summary>
    Public Sub SIPcommand(ByVal command As String,
                            ByRef CurComm As AllCommunications.clsCommunication, ByRef ActiveComm As AllCommunications.clsCommunication, ByRef AlertComm As AllCommunications.clsCommunication, ByRef HoldComm As AllCommunications.clsCommunication, ByRef LastHoldComm As AllCommunications.clsCommunication,
                            Optional ByVal ParamObject As Object = "",
                            Optional ByVal CommandParameter As clsCommandParameter = Nothing)

        Dim JiP As Boolean = False

        Dim strTo As String = ""
        Dim intTransferredCallID As Integer

        Dim NewCommFromNumber As AllCommunications.clsCommunication = Nothing
        Dim strNumber As String = ""
        Dim Line As Integer = 1

        Dim Param As Object
        Dim strFeature As String

        Dim VideoInfo As Integer

        Dim FileId As Integer
        Dim Param2 As Integer

        Dim Sourcepos As Integer
        Dim Destpos As Integer

        Dim Param3 As Object

        Dim Data As Object

        Dim Call1 As AllCommunications.clsCommunication = Nothing
        Dim Call2 As AllCommunications.clsCommunication = Nothing

        Dim Index As Integer
        Dim params() As String
        Dim param_ As String = ""

        Dim Temp As String
        Dim Temp_2 As String
        Dim X As Integer

        Dim CTR As Integer

        Dim strURL As String

        Dim Call1temp As AllCommunications.clsCommunication = Nothing
        Dim CallTemp As AllCommunications.clsCommunication

        Dim sMessage As String

        Dim CallsConnectedCount As Integer

        Dim sechook As String
        Dim pos As Integer
        Dim Callstate As Integer

        Dim strCaller As String = ""

        Dim mofipin As Object

        Dim dblWaitStart As Double

        Dim DTMFString As String
        Dim DTMFChar As String

        Dim temp3 As String
        Dim NewCommFrom As AllCommunications.clsCommunication

        Dim sessionId As Integer
        Dim ret As Integer

        Try
            Select Case command
                ' Answers a ringing line after putting every other communication on hold; nothing
                ' happens unless both AlertComm and CurComm are set.
                Case "ANSWER"
                    Try
                        If IsNothing(AlertComm) Then Exit Sub
                        If Not CurComm Is Nothing Then
                            If MAX_LINES = 1 Then
                                Line = 1
                            Else
                                For Line = MAX_LINES To LINE_BASE Step -1
                                    If goSIP.CallSessions(Line).GetSessionId <> 0 Then
                                        JiP = True
                                        Exit For
                                    End If
                                Next
                                If JiP = False Then
                                    For Line = LINE_BASE To MAX_LINES
                                        If goSIP.CallSessions(Line).GetSessionId = 0 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            ' The chosen line must have its incoming-call flag set; otherwise the
                            ' command stops with a log entry and nothing is held.
                            If CallSessions(Line).GetRecvCallState = False Then
                                log_add("SIP", "SIP Current line does not has incoming call")
                                Exit Sub
                            End If

                            'set all other lines to hold
                            setAllLinesToHold(CurComm)

                            'answer call
                            ret = SIPWindow.SIP.answerCall(CallSessions(Line).GetSessionId())
                            ' Clearing RecvCallState lets setAllLinesToHold treat this line as a
                            ' normal call from now on.
                            CallSessions(Line).SetRecvCallState(False)
                            CallSessions(Line).SetSessionState(True)

                            Try
                            Catch ex As Exception
                            End Try
                        End If
                    Catch
                    End Try

                ' Both branches call Connect with the same arguments; the raw ParamObject is
                ' passed on and Connect completes the address.
                Case "DIAL"
                    strNumber = ParamObject

                    If MAX_LINES = 1 Then
                        goSIP.Connect(ParamObject, CommandParameter)
                    Else
                        goSIP.Connect(ParamObject, CommandParameter)
                    End If
                ' Ends the call on CurComm's line, found by its call id; a CurComm without a
                ' matching line makes the command a no-op.
                Case "CLEAR"
                    Try
                        If Not CurComm Is Nothing Then
                            If MAX_LINES = 1 Then
                                Line = 1
                            Else
                                ' Clears the line of CurComm, found by its call id as HOLD does.
                                For Line = MAX_LINES To LINE_BASE Step -1
                                    If goSIP.CallSessions(Line).GetSessionId = CurComm.CallData.CTI_CallID Then
                                        JiP = True
                                        Exit For
                                    End If
                                Next
                                If JiP = False Then
                                    Exit Sub
                                End If
                            End If

                            ' A line without an active session is only logged, but the Reset below
                            ' still clears it.
                            If CallSessions(Line).GetSessionState = False Then
                                log_add("SIP", "SIP Current line does not has a call")
                            Else
                                'end call
                                SIPWindow.SIP.terminateCall(CallSessions(Line).GetSessionId())

                                'for TAPI2 the call related info cannot be cleared somwhere else
                                Try
                                    ' Only under the SIP protocol is the matching communication
                                    ' blanked, set Idle and pushed through TestCallback here.
                                    If protocolvar = enumProtocol.SIP Then
                                        Call1 = Nothing
                                        Call2 = Nothing
                                        JiP = False

                                        Try
                                            For Each Call1 In Communications.colCommunications
                                                If Call1.CallData.CTI_CallID = CallSessions(Line).GetSessionId = True Then
                                                    JiP = True
                                                    Exit For
                                                End If
                                            Next
                                        Catch
                                        End Try

                                        If JiP Then
                                            ' After Exit For the loop variable still holds the
                                            ' matched communication.
                                            Call2 = Call1
                                            With Call2.CallData
                                                .CTI_Caller = ""
                                                .ConnectionState = AllCommunications.enumConnectionState.Idle
                                                .CTI_CallState = AllCommunications.enumCallStates.Idle
                                                .CTI_LastRedirection = ""
                                                .CTI_Called = ""
                                            End With

                                            goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call2, gDevice)
                                        End If

                                    End If
                                Catch
                                End Try
                            End If

                            ' Runs whether or not a call was terminated, so the line is always
                            ' freed once found.
                            CallSessions(Line).Reset()
                        End If
                    Catch
                    End Try
                ' Transfers CurComm's call; a CurComm without a matching line does nothing. A
                ' connected call uses attendedRefer with the last held call, any other state uses
                ' a blind refer of the held call.
                Case "TRANSFER"
                    For Line = MAX_LINES To LINE_BASE Step -1
                        If goSIP.CallSessions(Line).GetSessionId = CurComm.CallData.CTI_CallID Then
                            JiP = True
                            Exit For
                        End If
                    Next

                    'transfer call
                    If JiP Then
                        If CurComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Connected Then
                            intTransferredCallID = CurComm.CallData.CTI_CallID
                            ' The held call is referred to the current line's stored target;
                            ' getSIPURIFromNumber leaves an address that already starts with
                            ' "sip:" unchanged.
                            ret = SIPWindow.SIP.attendedRefer(Communications.LastHoldCallIDGet, CurComm.CallData.CTI_CallID, getSIPURIFromNumber(CallSessions(Line).CallerCalled))

                            If ret = 0 Then
                                'connected call is transferred
                                dblWaitStart = DateAndTime.Timer
                                ' Polls every 50 ms, pumping window messages, until the
                                ' transferred call leaves Communications, which lets the
                                ' call-ending events run while this method waits.
                                Do Until Communications.Find(intTransferredCallID, AllCommunications.enumLookUpBase.CTI_CallID) Is Nothing
                                    Thread.Sleep(50)
                                    Application.DoEvents()
                                    If DateAndTime.Timer - dblWaitStart > 10 Then
                                        ' After 10 seconds the command gives up and leaves the
                                        ' Select, skipping the clearCallbyID of the held call
                                        ' below.
                                        Exit Select 'give up after 10 seconds
                                    End If
                                Loop
                                clearCallbyID(Communications.LastHoldCallIDGet)
                            Else
                                'the literature says that if there is a client error somehow then only one termination message is expected to be received, which was implemented already
                                'If tunis gives client error message than it does not follow the stadards. so, we need to do no special treatment for the current call
                                'OnEndofCall will cut the call and this has been confirmed that will work.
                            End If
                        Else
                            'held call is transferred
                            temp3 = goSIP.CallSessions(Line).CallerCalled
                            ' CurComm's call is ended first and its target read into temp3
                            ' beforehand, because clearCallbyID resets the line and empties
                            ' CallerCalled.
                            clearCallbyID(CurComm.CallData.CTI_CallID)
                            ret = SIPWindow.SIP.refer(Communications.LastHoldCallIDGet, getSIPURIFromNumber(temp3))
                            If ret = 0 Then
                            Else
                                'if held call transfer cannot be completed then tunis will not give any response, meaning that there will be no terminate message.
                                'that's why here a 2nd call is given which is expected to kills the reffered call
                            End If
                            ' Runs whatever refer returned, so the held call is always cleared
                            ' locally.
                            clearCallbyID(Communications.LastHoldCallIDGet)
                        End If
                    End If
                ' Toggles hold: a held line is resumed after all other calls are held, a line in a
                ' call is held; a CurComm without a matching line does nothing.
                Case "HOLD"

                    If Not CurComm Is Nothing Then

                        If MAX_LINES = 1 Then
                            Line = 1
                        Else
                            For Line = MAX_LINES To LINE_BASE Step -1
                                If goSIP.CallSessions(Line).GetSessionId = CurComm.CallData.CTI_CallID Then
                                    JiP = True
                                    Exit For
                                End If
                            Next
                            If JiP = False Then
                                Exit Sub
                            End If
                        End If

                        Call1 = Nothing
                        Call2 = Nothing
                        Call1temp = Nothing
                        JiP = False

                        Try
                            For Each Call1 In Communications.colCommunications
                                ' Links the line back to its communication by session id; Call2 is
                                ' that communication and receives the new connection state.
                                If Call1.CallData.CTI_CallID = CallSessions(Line).GetSessionId Then
                                    JiP = True
                                    Exit For
                                End If
                            Next
                        Catch
                        End Try

                        If JiP Then
                            Call2 = Call1

                            If CallSessions(Line).GetHoldState = False Then
                                log_add("SIP", "SIP Current line does not has a held call")
                            Else
                                'All lines shall go to unholded state
                                'CallSession(Line) will go to None state
                                setAllLinesToHold(Call2)

                                'used because in issue, where transfer call failed on second line, we attempt to unhold it.
                                CallSessions(Line).SetHoldState(False)
                                'used because in issue, where transfer call failed on second line, we attempt to unhold it.
                                CallSessions(Line).SetSessionState(True)
                                SIPWindow.SIP.unHold(CallSessions(Line).GetSessionId())

                                'Change the Connection state (and all other following stuff )
                                With Call2.CallData
                                    .ConnectionState = AllCommunications.enumConnectionState.Connected
                                    .CTI_CallState = AllCommunications.enumCallStates.Connected
                                End With

                                goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call2, gDevice)
                                Exit Sub
                            End If
                        End If

                        If CallSessions(Line).GetSessionState = False Then
                            log_add("SIP", "SIP Current line does not has a speech call")
                        Else
                            CallSessions(Line).SetHoldState(True)
                            CallSessions(Line).SetSessionState(True)
                            ' Hold flag and session state are set before the control is asked to
                            ' hold, and the id is stored as the last held call, which TRANSFER
                            ' later refers.
                            SIPWindow.SIP.hold(CallSessions(Line).GetSessionId())
                            With Call2.CallData
                                .ConnectionState = AllCommunications.enumConnectionState.Hold
                                .CTI_CallState = AllCommunications.enumCallStates.Hold
                            End With
                            goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call2, gDevice)

                            modApplication.Communications.LastHoldCallIDSet(goSIP.CallSessions(Line).GetSessionId())
                        End If
                    End If
                ' Decides between joining and splitting by counting Connected communications; more
                ' than one means a conference is running.
                Case "CONFERENCE"

                    SIPWindow.SIP.createConference()

                    CallTemp = Nothing
                    CallsConnectedCount = 0
                    ' Example: one connected and one held call count 1, so the else branch marks
                    ' both Connected; a second CONFERENCE then counts 2, holds every line and
                    ' destroys the conference.
                    For Each CallTemp In Communications.colCommunications
                        Select Case CallTemp.CallData.ConnectionState
                            Case AllCommunications.enumConnectionState.Connected
                                CallsConnectedCount += 1
                        End Select
                    Next

                    If CallsConnectedCount > 1 Then 'there will be only one ESL line already here

                        'cancel  all joined calls
                        setAllLinesToHold()

                        'destroy conference
                        SIPWindow.SIP.destroyConference()
                    Else
                        'add all calls to conference

                        SIPWindow.SIP.createConference()

                        'just mark the state of the current call
                        setAllLinesToConnectedDisplayOnly()
                    End If


                Case "DEFLECT"
                    For Line = MAX_LINES To LINE_BASE Step -1
                        If goSIP.CallSessions(Line).GetSessionId = CurComm.CallData.CTI_CallID Then
                            JiP = True
                            Exit For
                        End If
                    Next
                    'transfer call
                    If JiP Then
                        strTo = CompleteSIPAdress(ParamObject)
                    End If
                ' CAMPON, CALLBACK, PICKUP and INTRUSION each send one code from the
                ' comma-separated SettingsBS.strFacilityDigits, at positions 0 to 3, as a
                ' dtmf-relay INFO body "Signal=<code>" plus "Duration=160"; a list with too few
                ' entries raises an index error that is logged.
                Case "CAMPON"
                    sessionId = findSessionID(ActiveComm)
                    params = Strings.Split(SettingsBS.strFacilityDigits, ",")
                    param_ = "Signal=" & params(0) & vbCrLf & "Duration=160" & vbCrLf
                    SIPWindow.SIP.sendInfo(sessionId, "application", "dtmf-relay", param_)

                Case "CALLBACK"
                    ' Example: strFacilityDigits "*1,*2,*3,*4" makes CALLBACK send "Signal=*2".
                    sessionId = findSessionID(ActiveComm)
                    params = Strings.Split(SettingsBS.strFacilityDigits, ",")
                    param_ = "Signal=" & params(1) & vbCrLf & "Duration=160" & vbCrLf
                    SIPWindow.SIP.sendInfo(sessionId, "application", "dtmf-relay", param_)

                Case "PICKUP"
                    sessionId = findSessionID(ActiveComm)
                    params = Strings.Split(SettingsBS.strFacilityDigits, ",")
                    param_ = "Signal=" & params(2) & vbCrLf & "Duration=160" & vbCrLf
                    SIPWindow.SIP.sendInfo(sessionId, "application", "dtmf-relay", param_)

                Case "INTRUSION"
                    sessionId = findSessionID(ActiveComm)
                    params = Strings.Split(SettingsBS.strFacilityDigits, ",")
                    param_ = "Signal=" & params(3) & vbCrLf & "Duration=160" & vbCrLf
                    SIPWindow.SIP.sendInfo(sessionId, "application", "dtmf-relay", param_)

                Case "DTMF"
                    strNumber = ""
                    Temp_2 = ""
                    strNumber = ParamObject

                    ' Digits go to the highest-numbered line holding a session; with no session on
                    ' any line nothing is sent.
                    If MAX_LINES = 1 Then
                        Line = 1
                    Else
                        For Line = MAX_LINES To LINE_BASE Step -1
                            If goSIP.CallSessions(Line).GetSessionId <> 0 Then
                                JiP = True
                                Exit For
                            End If
                        Next
                        If JiP = False Then
                            Exit Sub
                        End If
                    End If

                    ' Each character is sent as its own INFO in order, e.g. "12#" gives three
                    ' requests with Signal=1, Signal=2 and Signal=#.
                    For CTR = 0 To strNumber.Length - 1
                        Temp_2 = strNumber.Substring(CTR, 1)

                        param_ = "Signal=" & Temp_2 & vbCr & vbLf & "Duration=160" & vbCr & vbLf
                        SIPWindow.SIP.sendInfo(CallSessions(Line).GetSessionId, "application", "dtmf-relay", param_)
                    Next CTR

            End Select
        Catch ex As Exception
            log_add("SIP", "Exception in SIPcommand: command=" & command)
        End Try
    End Sub


    ''' <summary>
    ''' Scales the current volume of the configured device by factor and clamps it to
    ''' &amp;H1388..&amp;HFFFF (5000..65535); direction 0 is output, 1 is input. Examples: 40000 *
    ''' 1.1 = 44000, 60000 * 1.2 = 72000 becomes 65535, 10000 * 0.4 = 4000 becomes 5000.
    ''' </summary>
    Public Sub VolumeSet(ByVal factor As Single, ByVal direction As Integer)
        Dim Value As Integer
        Dim RenderPos As Integer
        Dim CapturePos As Integer

        Try

            Select Case direction
                Case 0
                    Value = CInt(SIPWindow.DM.getAudioOutputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioRenderTerminalvar, AudioDeviceRenderList, False)) * factor)
                    If Value > &HFFFF Then Value = &HFFFF
                    If Value < &H1388 Then Value = &H1388
                    SIPWindow.DM.setAudioOutputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioRenderTerminalvar, AudioDeviceRenderList, False), Value)
                Case 1
                    Value = CInt(SIPWindow.DM.getAudioInputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioCaptureTerminalvar, AudioDeviceCaptureList, False)) * factor)
                    If Value > &HFFFF Then Value = &HFFFF
                    If Value < &H1388 Then Value = &H1388
                    SIPWindow.DM.setAudioInputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioCaptureTerminalvar, AudioDeviceCaptureList, False), Value)
            End Select

            Try
                ' Mirrors the new value on the volume slider; for a direction other than 0 or 1
                ' Value is still 0, so the device is left alone but the slider is set to 0, and an
                ' out-of-range slider value is swallowed.
                If Not VolumeControlWindow Is Nothing Then VolumeControlWindow.VolumeTrackBar.Value = Value
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Ends every line carrying SessionID, resets it, sets the matching communication Idle and
    ''' pushes it through TestCallback; a communication with no matching line is left untouched.
    ''' </summary>
    Public Sub clearCallbyID(ByVal SessionID As Integer)
        Try
            Dim Pos As Integer
            Dim Call1 As AllCommunications.clsCommunication

            For Each Call1 In Communications.colCommunications
                If Call1.CallData.CTI_CallID = SessionID Then
                    For Pos = MAX_LINES To LINE_BASE Step -1
                        Try
                            ' No Exit For, so every line with the same id is terminated and reset.
                            If goSIP.CallSessions(Pos).GetSessionId = Call1.CallData.CTI_CallID Then
                                SIPWindow.SIP.terminateCall(goSIP.CallSessions(Pos).GetSessionId())
                                goSIP.CallSessions(Pos).Reset()

                                With Call1.CallData
                                    .ConnectionState = AllCommunications.enumConnectionState.Idle
                                    .CTI_CallState = AllCommunications.enumCallStates.Idle
                                End With
                                goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call1, gDevice)
                            End If
                        Catch
                        End Try
                    Next
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts every communication except ExceptComm on hold, matching by call id; with ExceptComm
    ''' Nothing every line is included.
    ''' </summary>
    Public Sub setAllLinesToHold(Optional ByVal ExceptComm As AllCommunications.clsCommunication = Nothing)   'all other line will be put onto Hold

        Dim ActionCall As Boolean
        Dim pos As Integer
        Dim strconnect As String
        Dim Call1 As AllCommunications.clsCommunication

        Try
            For Each Call1 In Communications.colCommunications
                ActionCall = False
                Try
                    If ExceptComm Is Nothing Then ActionCall = True
                    If ActionCall = False Then
                        If Call1.CallData.CTI_CallID <> ExceptComm.CallData.CTI_CallID Then ActionCall = True
                    End If
                Catch
                End Try
                If ActionCall Then
                    For ctr = MAX_LINES To LINE_BASE Step -1
                        Try
                            ' Only a line that isn't already held and isn't ringing is held.
                            ' Example: call 7 connected and call 9 ringing with ExceptComm 11 puts
                            ' 7 on hold and leaves 9 alone.
                            If goSIP.CallSessions(ctr).GetSessionId = Call1.CallData.CTI_CallID And goSIP.CallSessions(ctr).GetHoldState = False And goSIP.CallSessions(ctr).GetRecvCallState = False Then
                                SIPWindow.SIP.hold(goSIP.CallSessions(ctr).GetSessionId())
                                goSIP.CallSessions(ctr).SetHoldState(True)
                                goSIP.CallSessions(ctr).SetSessionState(True)

                                With Call1.CallData
                                    .ConnectionState = AllCommunications.enumConnectionState.Hold
                                    .CTI_CallState = AllCommunications.enumCallStates.Hold
                                End With
                                goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call1, gDevice)

                                ' Overwritten for each call held, so after the loop the last held
                                ' id is the last one in Communications order.
                                modApplication.Communications.LastHoldCallIDSet(goSIP.CallSessions(ctr).GetSessionId())

                                Exit For
                            End If
                        Catch
                        End Try
                    Next
                End If
            Next


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Walks from MAX_LINES down, holds only the first line whose RecvCallState is False and then
    ''' stops; it doesn't check that line's session id or its current hold flag.
    ''' </summary>
    Public Sub setAllLinesToHold2()   'all other line will be put onto Hold
        Try
            For CTR = MAX_LINES To LINE_BASE Step -1
                Try
                    If goSIP.CallSessions(CTR).GetRecvCallState = False Then
                        SIPWindow.SIP.hold(goSIP.CallSessions(CTR).GetSessionId())
                        goSIP.CallSessions(CTR).SetHoldState(True)
                        goSIP.CallSessions(CTR).SetSessionState(True)

                        modApplication.Communications.LastHoldCallIDSet(goSIP.CallSessions(CTR).GetSessionId())
                        Exit For
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Marks lines and communications as Connected without sending anything to the control;
    ''' CONFERENCE uses it so the display shows the joined calls as active.
    ''' </summary>
    Public Sub setAllLinesToConnectedDisplayOnly(Optional ByVal ExceptComm As AllCommunications.clsCommunication = Nothing)   'all other line will be put onto Hold

        Dim ActionCall As Boolean
        Dim pos As Integer
        Dim strconnect As String
        Dim Call1 As AllCommunications.clsCommunication

        Try
            For Each Call1 In Communications.colCommunications
                ActionCall = False
                Try
                    If ExceptComm Is Nothing Then ActionCall = True
                    If ActionCall = False Then
                        If Call1.CallData.CTI_CallID <> ExceptComm.CallData.CTI_CallID Then ActionCall = True
                    End If
                Catch
                End Try
                If ActionCall Then
                    For ctr = MAX_LINES To LINE_BASE Step -1
                        Try
                            If goSIP.CallSessions(ctr).GetSessionId = Call1.CallData.CTI_CallID Then
                                goSIP.CallSessions(ctr).SetHoldState(False)
                                goSIP.CallSessions(ctr).SetSessionState(True)

                                With Call1.CallData
                                    .ConnectionState = AllCommunications.enumConnectionState.Connected
                                    .CTI_CallState = AllCommunications.enumCallStates.Connected
                                End With
                                goTSAPI.TestCallback(Val(goTSAPI.ACShandle), Call1, gDevice)

                                ' Like setAllLinesToHold, this leaves the id of the last processed
                                ' communication as the last held call.
                                modApplication.Communications.LastHoldCallIDSet(goSIP.CallSessions(ctr).GetSessionId())

                                Exit For
                            End If
                        Catch
                        End Try
                    Next
                End If
            Next

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Strips a case-insensitive "sip:" and everything from the "@" on, then URL-decodes the user
    ''' part. Example: "sip:201@host1" gives "201"; "sip:201" has no "@", so it returns "201"
    ''' without decoding.
    ''' </summary>
    Public Function getNumberFromSIPURI(ByVal strURI As String) As String
        Dim temp() As String

        getNumberFromSIPURI = strURI

        Try
            If strURI.StartsWith("SIP:", StringComparison.OrdinalIgnoreCase) Then
                getNumberFromSIPURI = getNumberFromSIPURI.Substring(4)
            End If
            temp = Strings.Split(getNumberFromSIPURI, "@")
            If UBound(temp) > 0 Then
                getNumberFromSIPURI = temp(0)
                getNumberFromSIPURI = clsGeneral.URLDecode(getNumberFromSIPURI)
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Example: "201" becomes "sip:201@host1" for registrar host1, "201@x" becomes "sip:201@x", and
    ''' anything starting with "sip:" is returned as is. Unlike CompleteSIPAdress, the registrar is
    ''' appended even when blank, giving "sip:201@".
    ''' </summary>
    Public Function getSIPURIFromNumber(ByVal strNumber As String) As String

        getSIPURIFromNumber = strNumber

        Try
            If strNumber.StartsWith("SIP:", StringComparison.OrdinalIgnoreCase) Then Exit Function

            getSIPURIFromNumber = "sip:" & getSIPURIFromNumber

            ' InStr returns the position of "@", and any non-zero position converts to True.
            If Strings.InStr(getSIPURIFromNumber, "@") Then Exit Function

            getSIPURIFromNumber = getSIPURIFromNumber & "@" & SettingsBS.SIPRegistrar
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Sets an absolute volume clamped to 0..&amp;HFFFF; unlike VolumeSet there is no lower floor
    ''' of &amp;H1388 and the slider is not updated.
    ''' </summary>
    Public Sub VolumeSetDirect(ByVal valumevalue As Single, ByVal direction As Integer)
        Try
            Select Case direction
                Case 0

                    If valumevalue > &HFFFF Then valumevalue = &HFFFF
                    If valumevalue < 0 Then valumevalue = 0
                    SIPWindow.DM.setAudioOutputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioRenderTerminalvar, AudioDeviceRenderList, False), CInt(valumevalue))
                Case 1

                    If valumevalue > &HFFFF Then valumevalue = &HFFFF
                    If valumevalue < 0 Then valumevalue = 0
                    SIPWindow.DM.setAudioInputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioCaptureTerminalvar, AudioDeviceCaptureList, False), CInt(valumevalue))
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Creates the form, then enumerates devices; if the form cannot be created the user is told to
    ''' reinstall and the device lists stay Nothing.
    ''' </summary>
    Public Sub New()
        Try
            SIPWindow = New SIPForm
            SIPWindow.oSIP = Me
        Catch ex As Exception
            MsgBox("Please run the complete installer of SolvoLio, because files for SIP communication are missing which cannot be updatetd automatically")
            Exit Sub
        End Try
        Try
        Catch ex As Exception
            MsgBox("Please run the complete installer of SolvoLio, because files for SIP communication are missing which cannot be updatetd automatically")
            Exit Sub
        End Try
        Try
            ' The device manager is initialized before any count or name is read from it.
            SIPWindow.DM.initialize() 'Initializes the DMClass
            Dim Terminal As String
            AudioDeviceRenderList = New ArrayList
            AudioDeviceCaptureList = New ArrayList
            VideoDeviceCaptureList = New ArrayList
            Dim ctr As Integer
            Dim DeviceNums As Integer
            Terminal = ""
            ' Each list is filled with indexes 0 to count - 1 in enumeration order, so a position
            ' found later by FindPosInArrayList equals the device index DM expects.
            DeviceNums = SIPWindow.DM.getAudioOutputDeviceNums()
            For ctr = 0 To DeviceNums - 1
                SIPWindow.DM.getAudioOutputDeviceName(ctr, Terminal)
                AudioDeviceRenderList.Add(Terminal)
            Next
            Terminal = ""
            DeviceNums = SIPWindow.DM.getAudioInputDeviceNums()
            For ctr = 0 To DeviceNums - 1
                SIPWindow.DM.getAudioInputDeviceName(ctr, Terminal)
                AudioDeviceCaptureList.Add(Terminal)
            Next
            Terminal = ""
            DeviceNums = SIPWindow.DM.getVideoDeviceNums()
            For ctr = 0 To DeviceNums - 1
                SIPWindow.DM.getVideoDeviceName(ctr, Terminal)
                VideoDeviceCaptureList.Add(Terminal)
            Next
        Catch ex As Exception
            log_add("SIP", "SIP: Initiation of audio/video devices failed: " & ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Counter 2 with a one-second interval: the first tick drops it to 1 and sends one start
    ''' request, the second drops it to 0 and stops the timer.
    ''' </summary>
    Public Sub VideoSendingDelayedStart()
        Try
            StartVideoSendingDelayedCounter = 2
            timer_StartVideoSendingDelayed.Interval = 1000
            timer_StartVideoSendingDelayed.Start()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub VideoSendingDelayedStop()
        Try
            ' Setting -1 first means a tick already in the queue only stops the timer instead of
            ' starting video again.
            StartVideoSendingDelayedCounter = -1
            timer_StartVideoSendingDelayed.Stop()
        Catch
        End Try

        'CloseVideo
        Try
            log_add("SIP", "SIP Attempt to stop sending video")
            goSIP.SIPWindow.SIP.sendVideoStream(goSIP.CallSessions(1).GetSessionId, 0)
        Catch
        End Try
    End Sub

    Private Sub timer_StartVideoSendingDelayed_Tick(sender As Object, e As EventArgs) Handles timer_StartVideoSendingDelayed.Tick
        Try
            ' Once the counter reaches 0 or less the timer stops; any exception also stops it so a
            ' failing start isn't retried every second.
            StartVideoSendingDelayedCounter = StartVideoSendingDelayedCounter - 1
            If StartVideoSendingDelayedCounter > 0 Then
                log_add("SIP", "SIP Attempt to start sending video")
                goSIP.SIPWindow.SIP.sendVideoStream(goSIP.CallSessions(1).GetSessionId, 1)
            Else
                timer_StartVideoSendingDelayed.Stop()
            End If
        Catch
            timer_StartVideoSendingDelayed.Stop()
        End Try
    End Sub

#Region "receive UDP data"

    ''' <summary>
    ''' Handles datagrams on the side socket; only NOTIFY requests from SIPMessageReceiverIP get a
    ''' reply, and any other message is dropped silently.
    ''' </summary>
    Private Sub UDPSIPHelper_DataArrival(ByVal Data As String, ByVal IPAddr As IPAddress) Handles UDPSIPHelper.DataArrival
        Const proc As String = "UDPSIPHelper_DataArrival"
        Dim MySIPParam As strucSIPParam
        Dim Data2() As String, I As Integer
        Dim Data3 As String
        Dim pos As Integer
        Dim CallID As String = ""
        Dim Method As String = ""
        Dim SendData As String = ""
        Dim ContentLength As Integer = 0
        Dim ContentType As String = ""
        Dim SubscriptionState As String = ""
        Dim strByeId As String = ""
        Dim notifyUserData As String = ""
        Dim strGetParameter As String = ""
        Dim strData3 As String = ""

        Dim xmlDocument As New Xml.XmlDocument
        Dim xmlElement As Xml.XmlNode
        Dim xmlElementSub As Xml.XmlNode
        Dim xmlElementSub2 As Xml.XmlNode
        Dim Child As Xml.XmlAttribute
        Dim fields As String()
        Dim params As String()
        Dim ctr As Integer

        ' Filtering happens before any parsing, so foreign datagrams never reach the reply or
        ' state updates.
        If Not IsFromSIPMessageReceiver(IPAddr) Then Exit Sub

        'Classify data into SIP segments
        Try
            MySIPParam.SIP_Via = ""
            MySIPParam.SIP_To = ""
            MySIPParam.SIP_From = ""
            MySIPParam.SIP_CallID = ""
            MySIPParam.SIP_CSeq = ""
            MySIPParam.SIP_Contact = ""
            MySIPParam.SIP_Version = SIPParam.SIP_Version
            MySIPParam.SIP_ContactPort = SIPParam.SIP_ContactPort

            ' Keeps whole header lines (name included) found by case-sensitive prefix, so they can
            ' be copied unchanged into the 200 OK; a later line with the same prefix replaces an
            ' earlier one.
            Data2 = Strings.Split(Data, vbCrLf)
            For I = 0 To UBound(Data2)
                If Data2(I).StartsWith("Via") = True Then MySIPParam.SIP_Via = Data2(I)
                If Data2(I).StartsWith("To") = True Then MySIPParam.SIP_To = Data2(I)
                If Data2(I).StartsWith("From") = True Then MySIPParam.SIP_From = Data2(I)
                If Data2(I).StartsWith("Call-ID") = True Then MySIPParam.SIP_CallID = Data2(I)
                If Data2(I).StartsWith("CSeq") = True Then MySIPParam.SIP_CSeq = Data2(I)
                If Data2(I).StartsWith("Contact") = True Then MySIPParam.SIP_Contact = Data2(I)
            Next I

            ' The request line, e.g. "NOTIFY sip:201@host1 SIP/2.0", whose method is tested below.
            Method = Data2(0)

        Catch
        End Try

        'Perofrm actions depending on the Method
        Try
            If Method.StartsWith("NOTIFY") = True Then
                ' The reply echoes Via, To, From, Call-ID and CSeq so the sender can match it to
                ' its request, and advertises the side socket in Contact.
                Dim outgoing() As String = New String() {
                    MySIPParam.SIP_Version + " 200 OK",
                    MySIPParam.SIP_Via,
                    MySIPParam.SIP_To,
                    MySIPParam.SIP_From,
                    MySIPParam.SIP_CallID,
                    MySIPParam.SIP_CSeq,
                    "Max-Forwards: 70",
                    "Contact: " + MySIPParam.SIP_ContactPort,
                    "Content-Length: 0",
                    "Allow: NOTIFY, SUBSCRIBE"
                }
                SendData = Join(outgoing, vbCrLf)
                ' The extra blank line ends the header block; with Content-Length 0 nothing
                ' follows.
                SendData = SendData & vbCrLf & vbCrLf

                ' Sent to the expected receiver on the registrar port, not to the address in the
                ' received Via header.
                UDPSIPHelper.UDP_Send(SIPMessageReceiverIP, SettingsBS.SIPPortRegistrar, SendData)

                ContentType = SIPgetParameter("Content-Type", Data)
                ContentLength = Val(SIPgetParameter("Content-Length", Data))
                SubscriptionState = SIPgetParameter("Subscription-State", Data)

                ' Compared exactly, so a Content-Type carrying extra parameters doesn't match.
                If ContentType = "application/reginfo+xml" Then

                    ' A terminated subscription is renewed at once and its body is not read.
                    If SubscriptionState.Contains("terminated") Then
                        Send_SUBSCRIBE_reg()
                        log_add("SIP", "NOTIFY: renew SUBSCRIBE reg because of Subscription-State = " & SubscriptionState)
                        Exit Sub
                    End If

                    If ContentLength > 0 Then
                        ' The body is taken as the last ContentLength characters. Example: a
                        ' 600-character message with Content-Length 120 gives Substring(480); a
                        ' length larger than the message throws and the outer Catch ends
                        ' processing.
                        notifyUserData = Data.Substring(Data.Length - ContentLength)
                        Try
                            ' No resolver means LoadXml does not fetch external resources; a load
                            ' failure leaves the document empty so the walk below finds nothing.
                            xmlDocument.XmlResolver = Nothing
                            xmlDocument.LoadXml(notifyUserData)
                        Catch
                        End Try

                        Try
                            ' Walks reginfo, registration, contact by upper-cased names and logs
                            ' every contact state attribute.
                            For Each xmlElement In xmlDocument.ChildNodes
                                If xmlElement.Name.ToUpper = "REGINFO" Then
                                    For Each xmlElementSub In xmlElement.ChildNodes
                                        If xmlElementSub.Name.ToUpper = "REGISTRATION" Then
                                            For Each xmlElementSub2 In xmlElementSub.ChildNodes
                                                If xmlElementSub2.Name.ToUpper = "CONTACT" Then

                                                    For Each Child In xmlElementSub2.Attributes
                                                        Try
                                                            If Child.Name.ToUpper = "STATE" Then
                                                                Try
                                                                    log_add("SIP", "NOTIFY: register state = " & Child.Value)
                                                                Catch
                                                                End Try
                                                                ' A contact state of "terminated" marks both SIP and
                                                                ' overall connection lost and asks the main window
                                                                ' to recheck connections.
                                                                If Child.Value = "terminated" Then
                                                                    ConnectInfo.AllConnected = False
                                                                    ConnectInfo.SIPConnected = False
                                                                    MainWindow.objCheckConnectInfo_Delegate.Invoke()
                                                                End If
                                                            End If
                                                        Catch
                                                        End Try
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        Catch
                        End Try
                    End If
                End If

                ' The outer ContentLength > 0 test means a terminated message-summary NOTIFY
                ' without a body is answered but not renewed.
                If ContentType = "application/simple-message-summary" And ContentLength > 0 Then

                    If SubscriptionState.Contains("terminated") Then
                        Send_SUBSCRIBE_message()
                        log_add("SIP", "NOTIFY: renew SUBSCRIBE message because of Subscription-State = " & SubscriptionState)
                        Exit Sub
                    End If

                    If ContentLength > 0 Then
                        strData3 = Data.Substring(Data.Length - ContentLength)

                        fields = Strings.Split(strData3, vbCrLf)
                        For ctr = 0 To fields.GetUpperBound(0)
                            If fields(ctr).ToLower.StartsWith("messages-waiting:") Then
                                ' Example: "Messages-Waiting: yes" splits at the space into
                                ' "Messages-Waiting:" and "yes"; without the space params(1) is
                                ' missing and the outer Catch ends processing.
                                params = Strings.Split(fields(ctr), " ")

                                Dim ButtonTag As strucButtonTag = modApplication.MainWindow.PhoneControlToolStrip_Mailbox.Tag
                                If ButtonTag Is Nothing Then ButtonTag = New strucButtonTag
                                ' A value other than yes or no leaves Checked as it was, but the
                                ' second flag, the menu item and the redraw below still follow it.
                                Select Case params(1).Trim.ToLower
                                    Case "yes"
                                        ButtonTag.Checked = True
                                    Case "no"
                                        ButtonTag.Checked = False
                                End Select
                                ButtonTag.Checked2 = ButtonTag.Checked
                                modApplication.MainWindow.Comm_Strip1Mailbox.Checked = ButtonTag.Checked
                                modApplication.MainWindow.PhoneControlToolStrip_Mailbox.Tag = ButtonTag
                                modApplication.MainWindow.PhoneControlToolStrip_Mailbox.Invalidate()
                            End If
                        Next ctr

                        log_add("SIP", "NOTIFY: application/simple-message-summary = " & strData3)
                    End If
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' An unparseable expected address, such as "" or a host name, accepts every sender; a Nothing
    ''' sender is rejected; IPv4-mapped IPv6 forms on either side are reduced to plain IPv4 before
    ''' comparing.
    ''' </summary>
    Private Function IsFromSIPMessageReceiver(ByVal IPAddr As IPAddress) As Boolean
        Dim Expected As IPAddress = Nothing
        If Not IPAddress.TryParse(SIPMessageReceiverIP, Expected) Then Return True
        If IPAddr Is Nothing Then Return False
        If IPAddr.IsIPv4MappedToIPv6 Then IPAddr = IPAddr.MapToIPv4()
        If Expected.IsIPv4MappedToIPv6 Then Expected = Expected.MapToIPv4()
        Return IPAddr.Equals(Expected)
    End Function

#End Region

    ''' <summary>
    ''' Builds a 13-line SUBSCRIBE for the registration event package and sends it through goSIP's
    ''' side socket to SIPMessageReceiverIP on the registrar port.
    ''' </summary>
    Sub Send_SUBSCRIBE_reg()
        Const strFuncName As String = "Send_SUBSCRIBE_reg"
        Dim SendData As String = ""

        Dim outgoing() As String = New String(12) {}
        Dim SIP_Version As String = ""
        Dim Host As String = ""

        Try

            ' Request URI, To and From all use SIP_To, the device at the registrar, so the device
            ' subscribes to its own registration state.
            outgoing(0) = "SUBSCRIBE sip:" & SIPParam.SIP_To & " " & SIPParam.SIP_Version
            outgoing(1) = "Via: " & SIPParam.SIP_Version & "/UDP " & LocalIP & ":" & UDPSIPHelperPort & ";rport"
            outgoing(2) = "Max-Forwards: 70"
            outgoing(3) = "Contact: <sip:" & SIPParam.SIP_ContactPort & ">"
            outgoing(4) = "To: <sip:" & SIPParam.SIP_To & ">"
            ' The tag is the first 8 characters of a new GUID's text, i.e. its first hex group,
            ' and the Call-ID is a whole new GUID, so every send starts a new dialog.
            outgoing(5) = "From: <sip:" & SIPParam.SIP_To & ">;tag=" & Guid.NewGuid.ToString.Substring(0, 8)
            outgoing(6) = "Call-ID: " & Guid.NewGuid.ToString()
            CSeq = CSeq + 1
            ' CSeq is the shared class counter, raised once per SUBSCRIBE from either method.
            outgoing(7) = "CSeq: " & CSeq & " SUBSCRIBE"
            outgoing(8) = "Expires: 31800"
            outgoing(9) = "User-Agent: " & SIPParam.SIP_UserAgent
            outgoing(10) = "Event: reg"
            outgoing(11) = "Accept: application/reginfo+xml"
            outgoing(12) = "Content-Length: 0"

            SendData = Join(outgoing, vbCrLf)
            ' The trailing blank line ends the headers; the request carries no body.
            SendData = SendData & vbCrLf & vbCrLf

            goSIP.UDPSIPHelper.UDP_Send(SIPMessageReceiverIP, SettingsBS.SIPPortRegistrar, SendData)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same request as Send_SUBSCRIBE_reg except for the event package and accepted body type,
    ''' which ask for mailbox summaries instead of registration info.
    ''' </summary>
    Sub Send_SUBSCRIBE_message()

        Dim SendData As String = ""

        Dim outgoing() As String = New String(12) {}
        Dim SIP_Version As String = ""
        Dim Host As String = ""

        Try

            outgoing(0) = "SUBSCRIBE sip:" & SIPParam.SIP_To & " " & SIPParam.SIP_Version
            outgoing(1) = "Via: " & SIPParam.SIP_Version & "/UDP " & LocalIP & ":" & UDPSIPHelperPort & ";rport"
            outgoing(2) = "Max-Forwards: 70"
            outgoing(3) = "Contact: <sip:" & SIPParam.SIP_ContactPort & ">"
            outgoing(4) = "To: <sip:" & SIPParam.SIP_To & ">"
            outgoing(5) = "From: <sip:" & SIPParam.SIP_To & ">;tag=" & Guid.NewGuid.ToString.Substring(0, 8)
            outgoing(6) = "Call-ID: " & Guid.NewGuid.ToString()
            CSeq = CSeq + 1
            outgoing(7) = "CSeq: " & CSeq & " SUBSCRIBE"
            outgoing(8) = "Expires: 31800"
            outgoing(9) = "User-Agent: " & SIPParam.SIP_UserAgent
            ' UDPSIPHelper_DataArrival handles the NOTIFY bodies of this type and calls this
            ' method again when such a subscription is reported as terminated.
            outgoing(10) = "Event: message-summary"
            outgoing(11) = "Accept: application/simple-message-summary"
            outgoing(12) = "Content-Length: 0"

            SendData = Join(outgoing, vbCrLf)
            SendData = SendData & vbCrLf & vbCrLf

            goSIP.UDPSIPHelper.UDP_Send(SIPMessageReceiverIP, SettingsBS.SIPPortRegistrar, SendData)

        Catch
        End Try
    End Sub

End Class
