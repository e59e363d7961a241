' Wraps TAPI 3 for one chosen address. The constructor initializes TAPI and picks an address whose
' media types include audio (8) and that supports address type 8. It then fills the device combo
' boxes, binds the configured static audio and camera terminals into the gobjTerminal slots, and
' registers for incoming audio/video calls. TAPI events reach the main window's delegate on the UI
' thread through gobjTapiWithEvents. Calls are placed with TAPIMakeCall or driven through
' TAPIcommand; once a call's streams exist, connectStream2Terminal selects terminals and starts
' streams, and clearStreamFromTerminal stops and unselects them. The Activate/Deactivate methods
' parent the video windows into form labels, and most methods swallow their errors.
Imports TAPI3Lib
Imports VB = Microsoft.VisualBasic
Imports QuartzTypeLib 'interface for Filters

Public Class clsTAPI

    ''' <summary>
    ''' Status returned by the terminal-creation and stream-lookup helpers; the values start at 1,
    ''' so an uninitialized TestError (0) matches neither member.
    ''' </summary>
    Public Enum TestError
        TErr_Ok = 1
        TErr_Fail = 2
    End Enum

    ''' <summary>
    ''' The event handler passes this to MainWindow.Invoke unchecked, and registration already
    ''' starts in the constructor, so it must be assigned before the first event arrives.
    ''' </summary>
    Public objDataReceivedFromTAPI_Delegate As MainForm.DataReceivedFromTAPI_Delegate
    ''' <summary>
    ''' Read through goTAPI as the current call's stream control by connectStream2Terminal and
    ''' clearStreamFromTerminal; nothing in this class assigns it.
    ''' </summary>
    Public gobjITBasicCallControl As TAPI3Lib.ITBasicCallControl
    ''' <summary>
    ''' Read through goTAPI: its Address hosts the video-window terminals, and TAPIcommand casts it
    ''' to ITBasicCallControl to answer or disconnect; nothing in this class assigns it.
    ''' </summary>
    Public gobjITCallInfo As TAPI3Lib.ITCallInfo
    Public gobjITCallStateEvent As TAPI3Lib.ITCallStateEvent
    ''' <summary>
    ''' Created by CreateVideoWindowTerminal and CreateVideoWindowTerminalSend respectively;
    ''' connectStream2Terminal resets each to Nothing before recreating it, so a failed creation
    ''' leaves Nothing.
    ''' </summary>
    Public gobjVideoWindowTerminal_Receive As TAPI3Lib.ITTerminal
    Public gobjVideoWindowTerminal_Send As TAPI3Lib.ITTerminal
    Public gobjVideoWindowTerminal_Mirror As TAPI3Lib.ITTerminal
    ''' <summary>
    ''' The same COM objects as the receive/send window terminals, viewed as IVideoWindow; the
    ''' Deactivate methods set them to Nothing, so Activate only works again after
    ''' connectStream2Terminal reassigns them.
    ''' </summary>
    Public gobjVideoWindow_Receive As IVideoWindow
    Public gobjVideoWindow_Mirror As IVideoWindow
    Dim PanelL1Height_original As Integer
    Dim PanelLWidth_original As Integer
    Public ImmediateAnswer As Boolean
    Public WithEvents ImmediateAnswer_timer As System.Windows.Forms.Timer

    'For Creating Video Windows Capabilities
    Private Const WS_CHILD = &H40000000
    Private Const WS_VISIBLE = &H10000000
    Private Const WS_CLIPSIBLINGS = &H4000000
    Private Const WS_BORDER = &H800000
    Private Const WS_GROUP = &H20000
    Private Const WS_TABSTOP = &H10000
    Private Const WS_VSCROLL = &H200000
    Private Const WS_EX_APPWINDOW = &H40000
    Private Const WS_EX_CLIENTEDGE = &H200&
    Private Const WS_EX_CONTEXTHELP = &H400&
    Private Const WS_EX_CONTROLPARENT = &H10000
    Private Const WS_EX_LEFT = &H0&
    Private Const WS_EX_LEFTSCROLLBAR = &H4000&
    Private Const WS_EX_LTRREADING = &H0&
    Private Const WS_EX_MDICHILD = &H40&
    Private Const WS_EX_RIGHT = &H1000&
    Private Const WS_EX_RIGHTSCROLLBAR = &H0&
    Private Const WS_EX_RTLREADING = &H2000&
    Private Const WS_EX_STATICEDGE = &H20000
    Private Const WS_EX_TOOLWINDOW = &H80&
    Private Const WS_EX_WINDOWEDGE = &H100&
    ''' <summary>
    ''' Scratch reference used by VolumeScale and VolumeSet: assigning a gobjTerminal slot casts it
    ''' to ITBasicAudioTerminal, and it is reset to Nothing after each change.
    ''' </summary>
    Public gobjBasicAudioTerminal As TAPI3Lib.ITBasicAudioTerminal

    'Video Call Control
    Public lhwndC As Long
    Public bVideoIn As Boolean
    Public bVideoOut As Boolean
    ''' <summary>
    ''' Set by TAPIMakeCall to 32776 (audio 8 plus video 32768, the media-type values used
    ''' throughout) when either video flag is True, else 8.
    ''' </summary>
    Public lMediaTypes As Long

    Public gobjStreamOwnVideo As TAPI3Lib.ITStream
    Public lastvideoindex As Integer
    ''' <summary>
    ''' Set by createStaticTerminals to the class of the matched camera terminal; left unchanged
    ''' when no camera name matches.
    ''' </summary>
    Public strVideoTerminalClass As String

    ''' <summary>
    ''' These are slots in gobjTerminal. AUDIO_RENDER (4) and AUDIO_CAPTURE (5) match the literal
    ''' indexes used in VolumeSet and VolumeScale, so the array needs at least six slots before
    ''' terminals are stored.
    ''' </summary>
    Public Const VIDEO_RENDER_0 As Integer = 0
    Public Const VIDEO_RENDER_1 As Integer = 1
    Public Const VIDEO_RENDER_2 As Integer = 2
    Public Const VIDEO_CAPTURE As Integer = 3
    Public Const AUDIO_RENDER As Integer = 4
    Public Const AUDIO_CAPTURE As Integer = 5
    ''' <summary>
    ''' Indexed by the constants above; New sizes it to 0..5 and createStaticTerminals clears every
    ''' slot before refilling slots 3 to 5.
    ''' </summary>
    Public gobjTerminal() As TAPI3Lib.ITTerminal

    ''' <summary>
    ''' Assigned to EventFilter so every event kind reaches gobjTapiWithEvents_Event.
    ''' </summary>
    Private Const TAPI3_ALL_TAPI_EVENTS As Integer = &H1FFFF

    ''' <summary>Makes the terminal slots and registers for incoming calls.</summary>
    Public Sub New()
        ' Must come before RegisterForReceiveCall, because initializeTAPI3 calls
        ' createStaticTerminals, which writes into these slots.
        ReDim gobjTerminal(AUDIO_CAPTURE)
        ' Errors are suppressed inside, so construction does not fail on a TAPI error; success
        ' shows only as ConnectInfo.H323connected = True and a nonzero registration token.
        RegisterForReceiveCall()
    End Sub

    Private Sub RegisterForReceiveCall()
        On Error Resume Next
        isTAPICallInProgress = False
        ' initializeTAPI3 makes a new TAPI object; an earlier registration belongs to this one.
        Dim objTapiRegistered As TAPI3Lib.TAPI = Me.gobjTapi
        ' initializeTAPI3 returns -1 on success and 0 on any failure, so only a failed
        ' initialization stops here, leaving the connected flag False.
        If Me.initializeTAPI3 = 0 Then
            ConnectInfo.H323connected = False
            Exit Sub
        End If

        ' Set on the new TAPI object before it is wired to the event handler below.
        gobjTapi.EventFilter = TAPI3_ALL_TAPI_EVENTS

        ' Clearing first detaches the Handles binding from the old TAPI object; the assignment
        ' then hooks gobjTapiWithEvents_Event to the new one.
        Me.gobjTapiWithEvents = Nothing
        Me.gobjTapiWithEvents = Me.gobjTapi

        ConnectInfo.H323connected = True

        Dim lRegType As Boolean
        Dim bOwner As Boolean
        Dim lApps As Long
        Dim lCallPriviledge As Long
        ' An earlier registration is dropped, on the TAPI object that made it, before registering
        ' again. The loop then keeps pumping messages for about one second. Timer counts seconds
        ' since midnight, so the loop also ends when it passes midnight.
        If (Me.glRegistrationToken <> 0) Then
            objTapiRegistered.UnregisterNotifications(CInt(Me.glRegistrationToken))
            Me.glRegistrationToken = 0
            Dim dblCurrentTime As Double = Microsoft.VisualBasic.DateAndTime.Timer
            Do While Microsoft.VisualBasic.DateAndTime.Timer - dblCurrentTime <= 1 And Microsoft.VisualBasic.DateAndTime.Timer >= dblCurrentTime
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If

        ' These go to RegisterCallNotifications after the address in this order: lRegType (False),
        ' bOwner (True), lApps (32776, audio plus video), lCallPriviledge (1).
        bOwner = True
        lRegType = False
        lApps = 32776
        lCallPriviledge = 1

        On Error Resume Next
        ' Under Resume Next a failed call skips the assignment, so the token stays 0 and the next
        ' registration has nothing to unregister.
        Me.glRegistrationToken = gobjTapi.RegisterCallNotifications(gobjAddress, lRegType, bOwner, lApps, lCallPriviledge)
        If Err.Number Then
            Dim strError As String = "Registering for receiving calls failed." & vbCr & "If you have a data modem, replace it with a voice modem. Quit the app and try again."
            Exit Sub
        End If

    End Sub

    Public Function initializeTAPI3() As Integer
        On Error Resume Next
        ' Returns 0 on every early exit and -1 only after an address has been chosen.
        initializeTAPI3 = 0

        ' Every call drops the previous TAPI object, so the following Is Nothing test takes the
        ' first branch and a fresh TAPI object is initialized.
        gobjTapi = Nothing
        If gobjTapi Is Nothing Then
            gobjTapi = New TAPI3Lib.TAPIClass()
            If gobjTapi Is Nothing Then
                Exit Function
            End If
            gobjTapi.Initialize()
        Else
            Exit Function
        End If

        Dim objAddressIndex As Object
        Dim objCollAddresses As TAPI3Lib.ITCollection
        If gobjTapi Is Nothing Then
            initializeTAPI3 = 0
            ConnectInfo.H323connected = False
            Exit Function
        End If

        objCollAddresses = gobjTapi.Addresses

        ' FindAddressIndex returns a 1-based position or 0 when nothing fits; 0 fails the < 1 test
        ' and leaves gobjAddress as it was.
        objAddressIndex = Me.FindAddressIndex(objCollAddresses)
        If (objAddressIndex < 1) Or (objAddressIndex > objCollAddresses.Count) Then
            objCollAddresses = Nothing
            Exit Function
        End If

        ' TAPI collections are 1-based, so the returned index is used directly.
        gobjAddress = objCollAddresses(objAddressIndex)
        If gobjAddress Is Nothing Then
            Exit Function
        End If

        initializeTAPI3 = -1

        ' Both calls read gobjAddress, so they must follow its assignment; the combos are filled
        ' first, then the terminal slots.
        Call fillTerminalCombos()
        Me.createStaticTerminals()

    End Function

    Public Function CreateVideoWindowTerminal() As TestError
        On Error Resume Next
        ' Returns TErr_Fail at the first step that raises an error; the terminal itself is
        ' delivered through gobjVideoWindowTerminal_Receive, not the return value.
        CreateVideoWindowTerminal = TestError.TErr_Ok
        If Err.Number <> 0 Then
            CreateVideoWindowTerminal = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        Dim objAddress As TAPI3Lib.ITAddress
        ' Uses the address of the current call from goTAPI, not gobjAddress, so a call must
        ' already be known.
        objAddress = goTAPI.gobjITCallInfo.Address
        If Err.Number <> 0 Then
            CreateVideoWindowTerminal = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        Dim objTerminalSupport As TAPI3Lib.ITTerminalSupport
        ' Assigning to the ITTerminalSupport variable is a COM interface cast; an address lacking
        ' that interface raises an error here.
        objTerminalSupport = objAddress
        If Err.Number <> 0 Then
            objAddress = Nothing
            CreateVideoWindowTerminal = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        ' Dynamic terminal of the class given by the CLSID string, with media type 32768 (video)
        ' and render direction.
        gobjVideoWindowTerminal_Receive = objTerminalSupport.CreateTerminal("{F7438990-D6EB-11D0-82A6-00AA00B5CA1B}", 32768, TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER)
        If Err.Number <> 0 Then
            objTerminalSupport = Nothing
            objAddress = Nothing
            CreateVideoWindowTerminal = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()

        objTerminalSupport = Nothing
        objAddress = Nothing

    End Function
    Public Function CreateVideoWindowTerminalSend() As TestError
        On Error Resume Next
        ' Same steps as CreateVideoWindowTerminal, with the same CLSID, media type and direction;
        ' only the destination field differs.
        CreateVideoWindowTerminalSend = TestError.TErr_Ok
        If Err.Number <> 0 Then
            CreateVideoWindowTerminalSend = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        Dim objAddress As TAPI3Lib.ITAddress
        objAddress = goTAPI.gobjITCallInfo.Address
        If Err.Number <> 0 Then
            CreateVideoWindowTerminalSend = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        Dim objTerminalSupport As TAPI3Lib.ITTerminalSupport
        objTerminalSupport = objAddress
        If Err.Number <> 0 Then
            objAddress = Nothing
            CreateVideoWindowTerminalSend = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()
        gobjVideoWindowTerminal_Send = objTerminalSupport.CreateTerminal("{F7438990-D6EB-11D0-82A6-00AA00B5CA1B}", 32768, TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER)
        If Err.Number <> 0 Then
            objTerminalSupport = Nothing
            objAddress = Nothing
            CreateVideoWindowTerminalSend = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()

        objTerminalSupport = Nothing
        objAddress = Nothing
    End Function
    ''' <summary>
    ''' Fills slots by exact name match against the saved SettingsBS names, also requiring the right
    ''' media type and direction; if several terminals match, the last one wins.
    ''' </summary>
    Public Sub createStaticTerminals()
        Dim objTerminalSupport As TAPI3Lib.ITTerminalSupport
        Dim objCollTerminals As TAPI3Lib.ITCollection
        objTerminalSupport = Nothing
        objCollTerminals = Nothing

        Dim objTerminal As Object
        Dim index2 As Integer
        Dim upBound As Integer
        Try
            upBound = VB.UBound(gobjTerminal)

            ' Clears every slot, including the video render slots this method never fills, so no
            ' terminal from an earlier match survives a rematch.
            For index2 = 0 To upBound
                gobjTerminal(index2) = Nothing
            Next index2

            If gobjAddress Is Nothing Then
                ' Exiting inside the Try leaves the whole Sub, so the default-terminal fallback
                ' below is skipped as well.
                Exit Sub
            End If
            objTerminalSupport = gobjAddress

            objCollTerminals = objTerminalSupport.StaticTerminals

            ' A failure reading one terminal is swallowed by the inner Catch, and the loop moves
            ' on to the next.
            For index2 = 1 To objCollTerminals.Count
                Try
                    objTerminal = Nothing
                    objTerminal = objCollTerminals.Item(index2)
                    ' And does not short-circuit: Name, MediaType and direction are all read
                    ' late-bound for each test.
                    If (objTerminal.Name = SettingsBS.AudioRenderTerminalvar And objTerminal.MediaType = 8 And objTerminal.direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER) Then gobjTerminal(AUDIO_RENDER) = objTerminal
                    If (objTerminal.Name = SettingsBS.AudioCaptureTerminalvar And objTerminal.MediaType = 8 And objTerminal.direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE) Then gobjTerminal(AUDIO_CAPTURE) = objTerminal
                    If objTerminal.Name = SettingsBS.VideoCaptureTerminalvar And objTerminal.MediaType = 32768 And objTerminal.direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                        gobjTerminal(VIDEO_CAPTURE) = objTerminal
                        strVideoTerminalClass = objTerminal.TerminalClass
                    End If
                Catch
                End Try
            Next
        Catch
        End Try

        'default terminal 
        Try
            ' Only the audio slots fall back to the address's default static terminal, and the
            ' chosen name is written back to SettingsBS so later name matches find it; the camera
            ' slot has no fallback.
            If gobjTerminal(AUDIO_RENDER) Is Nothing Then
                gobjTerminal(AUDIO_RENDER) = objTerminalSupport.GetDefaultStaticTerminal(8, TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER)
                If Not gobjTerminal(AUDIO_RENDER) Is Nothing Then SettingsBS.AudioRenderTerminalvar = gobjTerminal(AUDIO_RENDER).Name
            End If
        Catch
        End Try
        Try
            If gobjTerminal(AUDIO_CAPTURE) Is Nothing Then
                gobjTerminal(AUDIO_CAPTURE) = objTerminalSupport.GetDefaultStaticTerminal(8, TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE)
                If Not gobjTerminal(AUDIO_CAPTURE) Is Nothing Then SettingsBS.AudioCaptureTerminalvar = gobjTerminal(AUDIO_CAPTURE).Name
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Scans addresses in collection order and returns the 1-based index of the first one that
    ''' qualifies, or 0.
    ''' </summary>
    Public Function FindAddressIndex(ByVal objCollAddresses As TAPI3Lib.ITCollection) As Long
        Dim lMediaTypes As Long
        Dim objAddress As TAPI3Lib.ITAddress
        Dim objAddressCapabilities As TAPI3Lib.ITAddressCapabilities
        Dim objMediaSupport As TAPI3Lib.ITMediaSupport
        Dim objTerminalSupport As TAPI3Lib.ITTerminalSupport
        Dim bFound As Boolean
        Dim lAddressLoop As Long
        Dim lMediaType As Long
        Dim lCallFeatures As Long

        lMediaType = 8
        bFound = False
        'Iterate through collection and look for address that supports the passed media types.
        For lAddressLoop = 1 To objCollAddresses.Count()
            'Get the ITAddress object
            objAddress = objCollAddresses.Item(lAddressLoop)
            ' Addresses from these two service provider files are skipped without being inspected.
            If objAddress.ServiceProviderName <> "kmddsp.tsp" And objAddress.ServiceProviderName <> "ndptsp.tsp" Then
                objMediaSupport = objAddress
                objAddressCapabilities = objAddress

                lMediaTypes = objMediaSupport.MediaTypes()

                'Check if this address supports audio
                If (lMediaTypes And 8) <> 0 Then
                    lCallFeatures = objAddressCapabilities.AddressCapability(TAPI3Lib.ADDRESS_CAPABILITY.AC_ADDRESSTYPES)

                    If lMediaType = 1 Then
                        If (lCallFeatures And 1) <> 0 Then
                            If (lCallFeatures And 8) = 0 Then
                                On Error Resume Next
                                objTerminalSupport = objAddressCapabilities
                                If Not (objTerminalSupport Is Nothing) Then
                                    bFound = True
                                End If
                                objTerminalSupport = Nothing
                                On Error GoTo 0
                            End If
                        End If
                    End If

                    ' With lMediaType set to 8, this test decides: the address qualifies when its
                    ' AC_ADDRESSTYPES value has bit 8 set, the value TAPIMakeCall labels domain
                    ' name.
                    If lMediaType = 8 Then
                        If (lCallFeatures And 8) <> 0 Then
                            bFound = True
                        End If
                    End If
                End If
                'Dump Address capabilities
                objAddressCapabilities = Nothing
                objMediaSupport = Nothing
            End If
            'Dump variable referring to Address object
            objAddress = Nothing
            ' Leaving at once keeps lAddressLoop on the match; a loop that runs out leaves it past
            ' Count, which is why bFound, not the counter, decides the result.
            If bFound Then Exit For
        Next lAddressLoop
        If bFound Then
            FindAddressIndex = lAddressLoop
        Else
            FindAddressIndex = 0
        End If

    End Function

    ''' <summary>
    ''' Returns -1 in every case. Each stream is matched by media type and direction, stopped where
    ''' applicable and has its terminals unselected; errors on any step are ignored and the loop
    ''' continues.
    ''' </summary>
    Public Function clearStreamFromTerminal() As Integer
        On Error Resume Next
        clearStreamFromTerminal = -1
        If goTAPI.gobjITBasicCallControl Is Nothing Then Exit Function
        Dim objStreamControl As TAPI3Lib.ITStreamControl
        Dim objStreamCollection As TAPI3Lib.ITCollection
        Dim objStream As TAPI3Lib.ITStream
        Dim lStreamloop As Long
        Dim lterminalLoop As Long
        Dim objTerminal As TAPI3Lib.ITTerminal
        Dim lCollLen As Long
        Dim objTerminalCollection As ITCollection

        ' The same call object viewed as ITStreamControl; its Streams collection is 1-based.
        objStreamControl = goTAPI.gobjITBasicCallControl
        objStreamCollection = objStreamControl.Streams
        For lStreamloop = 1 To objStreamCollection.Count
            On Error Resume Next
            objStream = objStreamCollection.Item(lStreamloop)

            If objStream.MediaType = 8 And _
          objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER Then
                objStream.StopStream()
                ' Unselects the terminals connectStream2Terminal selected from slots 4 and 5.
                objStream.UnselectTerminal(gobjTerminal(AUDIO_RENDER))
            End If
            If objStream.MediaType = 8 And _
               objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                objStream.StopStream()
                objStream.UnselectTerminal(gobjTerminal(AUDIO_CAPTURE))
            End If
            If objStream.MediaType = 32768 And _
            objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                objStream.StopStream()
                objTerminalCollection = objStream.Terminals
                ' Every terminal on the video capture stream is unselected, camera and preview
                ' window alike, with about a thousand DoEvents calls after each so pending
                ' messages are processed.
                For lterminalLoop = 1 To objTerminalCollection.Count
                    objTerminal = objTerminalCollection.Item(lterminalLoop)
                    objStream.UnselectTerminal(objTerminal)
                    For lCollLen = 0 To 1000
                        System.Windows.Forms.Application.DoEvents()
                    Next lCollLen
                Next
            End If
            If objStream.MediaType = 32768 And _
            objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER Then
                On Error Resume Next
                objStream.UnselectTerminal(goTAPI.gobjVideoWindowTerminal_Receive)
            End If
            ' The send window terminal was also on the capture stream, so the loop above may
            ' already have removed it; an error from unselecting it again is ignored.
            If objStream.MediaType = 32768 And _
            objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                On Error Resume Next
                objStream.UnselectTerminal(goTAPI.gobjVideoWindowTerminal_Send)
            End If

        Next
        objStreamControl = Nothing
        objStreamCollection = Nothing
        objStream = Nothing

    End Function

    ''' <summary>
    ''' Returns -1 unconditionally.
    ''' </summary>
    Public Function checkTAPItype() As Integer
        checkTAPItype = -1
    End Function

    ''' <summary>
    ''' Dispatches on the command text; only the presence of the Comm arguments is checked, and
    ''' TRANSFER and unknown commands do nothing. Exceptions from any branch are swallowed.
    ''' </summary>
    Public Sub TAPIcommand(ByVal command As String, ByRef CurComm As AllCommunications.clsCommunication, ByRef ActiveComm As AllCommunications.clsCommunication, ByRef AlertComm As AllCommunications.clsCommunication, ByRef HoldComm As AllCommunications.clsCommunication, ByRef LastHoldComm As AllCommunications.clsCommunication, Optional ByVal ParamObject As Object = "")
        Try
            Dim mobjCC As TAPI3Lib.ITBasicCallControl
            Dim CalledNumber As String

            Select Case command

                Case "ANSWER"
                    Try
                        ' Answering needs a ringing communication in AlertComm; the call object
                        ' itself comes from goTAPI.
                        If AlertComm Is Nothing Then Exit Sub

                        ' ITCallInfo and ITBasicCallControl are interfaces of the same call
                        ' object, so this assignment is a COM cast.
                        mobjCC = goTAPI.gobjITCallInfo
                        mobjCC.Answer()
                        mobjCC = Nothing
                    Catch
                        mobjCC = Nothing

                    End Try

                Case "CLEAR"
                    If ActiveComm Is Nothing Then Exit Sub
                    mobjCC = goTAPI.gobjITCallInfo
                    ' Outside any inner Try, so a failure here ends at the outer Catch.
                    mobjCC.Disconnect(TAPI3Lib.DISCONNECT_CODE.DC_NORMAL)

                Case "DIAL" 'the destination number is given as parameter.

                    ' ParamObject defaults to an empty string, so DIAL without a parameter dials
                    ' an empty address; type 1 is the value TAPIMakeCall labels phone number.
                    CalledNumber = ParamObject ' this is the destination party
                    TAPIMakeCall(CalledNumber, 1)

                Case "TRANSFER"

            End Select

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the three device lists from the address's static terminals: audio (8) goes by
    ''' direction into the output and input lists, and video (32768) only as capture into the video
    ''' input list.
    ''' </summary>
    Public Sub fillTerminalCombos()
        Dim objTerminalSupport As TAPI3Lib.ITTerminalSupport
        Dim objTerminalCollection As ITCollection
        Dim objTerminal As TAPI3Lib.ITTerminal
        Dim intLoop As Integer
        Dim lMediaType As Integer
        Try
            ' Does nothing when the properties window does not exist.
            If PropertiesWindow Is Nothing Then Exit Sub
            objTerminalSupport = gobjAddress
            objTerminalCollection = objTerminalSupport.StaticTerminals
            PropertiesWindow.H323_cboAudioIn.Items.Clear()
            PropertiesWindow.H323_cboAudioOut.Items.Clear()
            PropertiesWindow.H323_cboVideoIn.Items.Clear()

            For intLoop = 1 To objTerminalCollection.Count
                objTerminal = objTerminalCollection.Item(intLoop)
                lMediaType = objTerminal.MediaType
                If lMediaType = 8 Then
                    If objTerminal.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER Then
                        PropertiesWindow.H323_cboAudioOut.Items.Add(objTerminal.Name)
                    End If
                    If objTerminal.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                        PropertiesWindow.H323_cboAudioIn.Items.Add(objTerminal.Name)
                    End If
                ElseIf lMediaType = 32768 Then
                    If objTerminal.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                        PropertiesWindow.H323_cboVideoIn.Items.Add(objTerminal.Name)
                    End If
                End If
            Next
        Catch
        End Try
        Try
            ' Picks the first entry only when the box shows no text; on an empty list
            ' SelectedIndex = 0 throws and the Catch leaves it blank. The video box gets no
            ' default.
            If PropertiesWindow.H323_cboAudioIn.Text.Length = 0 Then PropertiesWindow.H323_cboAudioIn.SelectedIndex = 0
        Catch
        End Try
        Try
            If PropertiesWindow.H323_cboAudioOut.Text.Length = 0 Then PropertiesWindow.H323_cboAudioOut.SelectedIndex = 0
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Places the received video inside lblVideoReceive: style 128, offset 3 pixels from the
    ''' owner's top-left, owned by the label's window handle, then shown (-1 is the true value for
    ''' this property). Needs gobjVideoWindow_Receive set by connectStream2Terminal; otherwise the
    ''' error is swallowed.
    ''' </summary>
    Public Sub RenderVideo_Activate()
        Try
            goTAPI.gobjVideoWindow_Receive.WindowStyle = 128
            goTAPI.gobjVideoWindow_Receive.Top = 3
            goTAPI.gobjVideoWindow_Receive.Left = 3

            goTAPI.gobjVideoWindow_Receive.SetWindowForeground(0)

            goTAPI.gobjVideoWindow_Receive.Owner = VideoWindow.lblVideoReceive.Handle.ToInt32
            goTAPI.gobjVideoWindow_Receive.Visible = -1

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Same as RenderVideo_Activate, for the local preview window inside lblVideoSend.
    ''' </summary>
    Public Sub CaptureVideo_Activate()
        Try
            goTAPI.gobjVideoWindow_Mirror.WindowStyle = 128
            goTAPI.gobjVideoWindow_Mirror.Top = 3
            goTAPI.gobjVideoWindow_Mirror.Left = 3

            goTAPI.gobjVideoWindow_Mirror.SetWindowForeground(0)
            goTAPI.gobjVideoWindow_Mirror.Owner = VideoWindow.lblVideoSend.Handle.ToInt32

            goTAPI.gobjVideoWindow_Mirror.Visible = -1

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Hides the preview and hands its ownership to TraceForm before releasing the reference, so a
    ''' later Activate needs a new connectStream2Terminal.
    ''' </summary>
    Public Sub CaptureVideo_Deactivate()
        Try
            goTAPI.gobjVideoWindow_Mirror.Visible = 0
            goTAPI.gobjVideoWindow_Mirror.Owner = TraceForm.Handle.ToInt32
            goTAPI.gobjVideoWindow_Mirror = Nothing
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Same as CaptureVideo_Deactivate, for the received video window.
    ''' </summary>
    Public Sub RenderVideo_Deactivate()
        Try
            goTAPI.gobjVideoWindow_Receive.Visible = 0
            goTAPI.gobjVideoWindow_Receive.Owner = TraceForm.Handle.ToInt32
            goTAPI.gobjVideoWindow_Receive = Nothing

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Returns -1 in every case. For each stream of the current call, independent Try blocks test
    ''' media type and direction, so a failure in one block does not skip the others. Audio streams
    ''' get slots 4 and 5; the video capture stream gets the camera and, when sending is on, a
    ''' window terminal; the video render stream gets a new receive window terminal.
    ''' </summary>
    Public Function connectStream2Terminal() As Integer
        Dim objStreamControl As TAPI3Lib.ITStreamControl

        Dim objStreamCollection As TAPI3Lib.ITCollection

        Dim objStream As TAPI3Lib.ITStream = Nothing
        Dim lStreamloop As Long
        Dim objTAPIVideoWindowVideoSend As Object
        Dim objTAPIVideoWindowVideoReceive As Object

        connectStream2Terminal = -1
        Try
            ' The Try also catches goTAPI itself failing; either way the method ends without
            ' touching streams.
            If goTAPI.gobjITBasicCallControl Is Nothing Then GoTo Part2
        Catch
            GoTo Part2
        End Try

        objStreamControl = goTAPI.gobjITBasicCallControl
        objStreamCollection = objStreamControl.Streams
        log_add("StreamCollection.count = " & CStr(objStreamCollection.Count()), "False")

        For lStreamloop = 1 To objStreamCollection.Count()

            objStream = Nothing
            objStream = objStreamCollection.Item(lStreamloop)

            Try
                If objStream.MediaType = 8 And _
                objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER Then
                    Try
                        ' Unselecting first lets this run again on the same call without selecting
                        ' the terminal twice; an unselect error only means it was not selected.
                        objStream.UnselectTerminal(gobjTerminal(AUDIO_RENDER))
                    Catch
                    End Try
                    objStream.SelectTerminal(gobjTerminal(AUDIO_RENDER))
                    objStream.StartStream()
                End If
            Catch
            End Try
            Try
                If objStream.MediaType = 8 And _
                   objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                    Try
                        objStream.UnselectTerminal(gobjTerminal(AUDIO_CAPTURE))
                    Catch
                    End Try
                    objStream.SelectTerminal(gobjTerminal(AUDIO_CAPTURE))
                    objStream.StartStream()
                End If
            Catch
            End Try

            Try
                If objStream.MediaType = 32768 And _
                objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                    If SettingsBS.VideoSendvar Then
                        ' The separate preview is stopped before the camera is attached to the
                        ' call's capture stream.
                        If SettingsBS.VideoShowMirrorvar Then VideoMirrorStop()

                        ' The capture stream is started here, after the camera is selected; the
                        ' window terminal is added by a later block.
                        objStream.SelectTerminal(gobjTerminal(VIDEO_CAPTURE))
                        objStream.StartStream()
                    End If
                End If
            Catch
            End Try
            Try
                If objStream.MediaType = 32768 And _
                objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_RENDER Then
                    log_add("connectStream2Terminal VIDEO_RENDER", "False")
                    If SettingsBS.VideoReceivevar Then
                        ' Cleared before creation, so a failed CreateVideoWindowTerminal leaves
                        ' Nothing rather than an older terminal.
                        goTAPI.gobjVideoWindowTerminal_Receive = Nothing

                        objTAPIVideoWindowVideoReceive = CreateVideoWindowTerminal()
                        ' The assignment casts the terminal to IVideoWindow for the Activate
                        ' methods; this stream is only selected here, not started.
                        goTAPI.gobjVideoWindow_Receive = goTAPI.gobjVideoWindowTerminal_Receive

                        objStream.SelectTerminal(goTAPI.gobjVideoWindowTerminal_Receive)
                    End If
                End If
            Catch
            End Try
            Try
                If objStream.MediaType = 32768 And _
                objStream.Direction = TAPI3Lib.TERMINAL_DIRECTION.TD_CAPTURE Then
                    log_add("connectStream2Terminal VIDEO_CAPTURE", "False")
                    If SettingsBS.VideoSendvar Then
                        goTAPI.gobjVideoWindowTerminal_Send = Nothing

                        objTAPIVideoWindowVideoSend = CreateVideoWindowTerminalSend()
                        ' The send window terminal serves as the preview window that
                        ' CaptureVideo_Activate places in lblVideoSend.
                        goTAPI.gobjVideoWindow_Mirror = goTAPI.gobjVideoWindowTerminal_Send

                        objStream.SelectTerminal(goTAPI.gobjVideoWindowTerminal_Send)

                    End If
                End If
            Catch
            End Try
        Next

        objStreamControl = Nothing
        objStreamCollection = Nothing

Part2:
    End Function

    ''' <summary>
    ''' Returns through robjITStream the first stream whose media type and direction both match. The
    ''' result stays TErr_Ok with robjITStream Nothing when none matches; TErr_Fail means a COM
    ''' error while reading the collection or a stream.
    ''' </summary>
    Private Function FindStream(ByVal objITCollStreams As TAPI3Lib.ITCollection, ByVal lMediaType As Long, ByVal lDirection As TAPI3Lib.TERMINAL_DIRECTION, ByRef robjITStream As TAPI3Lib.ITStream) As TestError
        On Error Resume Next
        FindStream = TestError.TErr_Ok
        robjITStream = Nothing
        Dim lCollLen As Long
        Dim lCount As Long
        lCollLen = objITCollStreams.Count()

        If Err.Number <> 0 Then
            FindStream = TestError.TErr_Fail
            Exit Function
        End If

        Err.Clear()

        Dim objITStream As TAPI3Lib.ITStream

        For lCount = 1 To lCollLen
            objITStream = objITCollStreams.Item(lCount)
            If Err.Number <> 0 Then
                FindStream = TestError.TErr_Fail
                Exit Function
            End If

            Err.Clear()

            Dim lMT As Long
            Dim ldir As TAPI3Lib.TERMINAL_DIRECTION
            lMT = objITStream.MediaType

            If Err.Number <> 0 Then
                objITStream = Nothing
                FindStream = TestError.TErr_Fail
                Exit Function
            End If

            Err.Clear()

            ldir = objITStream.Direction

            If Err.Number <> 0 Then
                objITStream = Nothing
                FindStream = TestError.TErr_Fail
                Exit Function
            End If

            Err.Clear()

            If lMediaType = lMT And lDirection = ldir Then
                robjITStream = objITStream
                objITStream = Nothing
                Exit For
            Else
                objITStream = Nothing
            End If
        Next
    End Function

    ''' <summary>
    ''' RegisterForReceiveCall points this at the current TAPI object so the handler below receives
    ''' its events.
    ''' </summary>
    Friend WithEvents gobjTapiWithEvents As TAPI3Lib.TAPI

    ''' <summary>
    ''' Runs on a TAPI thread; MainWindow.Invoke marshals to the UI thread and waits for the
    ''' delegate, passing the event type at index 0 and the event object at index 1.
    ''' </summary>
    Private Sub gobjTapiWithEvents_Event(ByVal TapiEvent As TAPI3Lib.TAPI_EVENT, ByVal pEvent As Object) Handles gobjTapiWithEvents.Event
        Dim aobj() As Object
        ReDim aobj(1)
        aobj(0) = TapiEvent
        aobj(1) = pEvent

        MainWindow.Invoke(objDataReceivedFromTAPI_Delegate, aobj)
    End Sub

    Private gnPreviousAddressIndex As Long
    ''' <summary>
    ''' The outgoing call created by TAPIMakeCall.
    ''' </summary>
    Public gobjcall As TAPI3Lib.ITBasicCallControl
    Private gobjOrigAddress As TAPI3Lib.ITAddress

    ''' <summary>
    ''' Replaced with a fresh TAPI object by each initializeTAPI3 call.
    ''' </summary>
    Private gobjTapi As TAPI3Lib.TAPI
    Private gobjReceivedCallInfo() As TAPI3Lib.ITCallInfo
    Private glRegistrationToken As Long 'keeps track of the call notification token.

    Private gobjAddress As TAPI3Lib.ITAddress

    Private objCallNotificationEvent As TAPI3Lib.ITCallNotificationEvent
    ''' <summary>
    ''' The same call as gobjcall, viewed as ITCallInfo to set its info strings.
    ''' </summary>
    Private NewCallInfo As TAPI3Lib.ITCallInfo
    Private streamCounter As Integer

    Private objcallTempNext As TAPI3Lib.ITBasicCallControl
    Private line_no_next As Integer

    ''' <summary>
    ''' Weights each character code by its 1-based position and sums them: "AB" gives 65*1 + 66*2 =
    ''' 197. An empty string returns 0, and different strings can share a code.
    ''' </summary>
    Public Function CodefromString(ByVal basestring As String) As Long
        On Error Resume Next
        Dim I As Long
        Dim Total As Long
        CodefromString = 0

        Total = 0
        For I = 1 To Len(basestring)
            Total = Total + Asc(Mid(basestring, I, 1)) * I
        Next I
        CodefromString = Total

    End Function

    ''' <summary>
    ''' Trims the destination by address type and creates an audio-and-video call on gobjAddress. It
    ''' tags the call with the local device and the destination as received, then connects; errors
    ''' are suppressed throughout.
    ''' </summary>
    Public Sub TAPIMakeCall(ByVal strDestAddress As String, ByVal addresstype As Integer)
        On Error Resume Next
        Dim objCall As TAPI3Lib.ITBasicCallControl
        Dim removezerofromaddress As String
        Dim indexspace As Integer
        bVideoIn = True
        bVideoOut = True
        removezerofromaddress = strDestAddress
        Select Case addresstype
            Case 16 'IP address
                indexspace = InStr(strDestAddress, " ")
                If indexspace > 0 Then strDestAddress = Left(strDestAddress, indexspace - 1)
                removezerofromaddress = Mid(strDestAddress, 2)

            Case 1 'phone number

            Case 8 'domain name
                ' For type 8 the first two characters are dropped; type 1 is dialled as given.
                removezerofromaddress = Mid(strDestAddress, 3)
        End Select

        ' Both flags were just set True, so this yields 32776.
        lMediaTypes = IIf(bVideoIn Or bVideoOut, 32776, 8)

        ' CreateCall receives the literal 32776 (audio plus video) rather than lMediaTypes.
        objCall = gobjAddress.CreateCall(removezerofromaddress, addresstype, 32776)
        gobjcall = objCall

        NewCallInfo = gobjcall
        NewCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_CALLINGPARTYID) = gDevice.Device

        Select Case addresstype
            Case 16
                ' The comment string carries the destination before its leading characters were
                ' removed.
                NewCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_COMMENT) = strDestAddress
            Case 8
                NewCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_COMMENT) = strDestAddress
            Case 1
                NewCallInfo.CallInfoString(TAPI3Lib.CALLINFO_STRING.CIS_COMMENT) = strDestAddress
        End Select
        ' False requests an asynchronous connect, so the method returns before the call connects;
        ' progress arrives as TAPI events.
        gobjcall.Connect(False)

    End Sub
    ''' <summary>
    ''' Multiplies the current volume of slot 4 (render) or 5 (capture) by volumevalue and clamps it
    ''' to 5000..65535. For example, 40000 * 1.5 gives 60000, 50000 * 1.5 gives 65535 and 6000 * 0.5
    ''' gives 5000. Other direction values do nothing.
    ''' </summary>
    Public Sub VolumeScale(ByVal volumevalue As Single, ByVal direction As Integer)
        Dim lvolume As Integer
        Try
            Select Case direction
                Case 4 'renderer
                    gobjBasicAudioTerminal = gobjTerminal(4)
                    lvolume = gobjBasicAudioTerminal.Volume * volumevalue
                    If lvolume > 65535 Then lvolume = 65535
                    If lvolume < 5000 Then lvolume = 5000
                    gobjBasicAudioTerminal.Volume = lvolume
                    gobjBasicAudioTerminal = Nothing
                Case 5 'capture
                    gobjBasicAudioTerminal = gobjTerminal(5)
                    lvolume = gobjBasicAudioTerminal.Volume * volumevalue
                    If lvolume > 65535 Then lvolume = 65535
                    If lvolume < 5000 Then lvolume = 5000
                    gobjBasicAudioTerminal.Volume = lvolume
                    gobjBasicAudioTerminal = Nothing
            End Select
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Capture (5) is linear, volumevalue * 6553, so 10 gives 65530. Render (4) is logarithmic,
    ''' ln(volumevalue + 1) * 27330.22, so 0 gives 0, 1 gives about 18944 and 10 about 65535. Any
    ''' failure, such as an empty slot, beeps.
    ''' </summary>
    Public Sub VolumeSet(ByVal volumevalue As Long, ByVal direction As Long)
        Dim lvolume As Long
        Dim maxValue As Long
        Try
            maxValue = 6553
            Select Case direction
                Case 5
                    gobjBasicAudioTerminal = gobjTerminal(5)
                    lvolume = CLng(volumevalue * maxValue)
                    gobjBasicAudioTerminal.Volume = lvolume
                    gobjBasicAudioTerminal = Nothing
                Case 4
                    gobjBasicAudioTerminal = gobjTerminal(4)
                    lvolume = CLng(System.Math.Log(CDbl(volumevalue + 1)) * 27330.22) 'logarithmic scale
                    gobjBasicAudioTerminal.Volume = lvolume
                    gobjBasicAudioTerminal = Nothing
            End Select
        Catch
            Beep()

        End Try
    End Sub

    ''' <summary>
    ''' Clears goTAPI's ImmediateAnswer each time the timer fires; the timer is not stopped here,
    ''' and a caught exception is only kept in a local.
    ''' </summary>
    Private Sub ImmediateAnswer_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImmediateAnswer_timer.Tick
        Dim myex As System.Exception
        Try
            goTAPI.ImmediateAnswer = False
        Catch ex As Exception
            myex = ex
        End Try
    End Sub

End Class
