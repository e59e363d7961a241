''' <summary>
''' Holds one full set of client settings as public fields, each with a built-in default, so a new
''' instance is usable before any stored values are applied; clsStrucDevice creates one per device
''' through its Settings field. Fields without an initializer take the type default: 0, False, or
''' Nothing for strings and for string array slots. The constructor only fills the three eight-slot
''' info arrays with empty text. Clone hands back a shallow copy, so scalar fields become
''' independent, but every array and the ArrayList stay shared between the copy and the original.
''' </summary>
Public Class clsStructINISettings
    Implements ICloneable

    ''' <summary>
    ''' Each array declared with (7) holds eight elements, indices 0 to 7; they start as "" (a key
    ''' missing from the settings file reads as empty text), see New.
    ''' </summary>
    Public strFixedInfo(7) As String
    Public strFixedInfoFormat(7) As String
    Public strFixedInfoComplete(7) As String
    'additional information words: values are loaded from IniFile

    Public Sub New()
        ' A new String array holds Nothing in every slot, so this loop gives all 24 slots of the
        ' three arrays an empty string that can be concatenated or compared without a null check.
        ' VB runs the field initializers, including those declared below, before this loop
        ' whatever their textual position, so the arrays already exist here and are not
        ' reallocated afterwards.
        For i As Integer = 0 To 7
            strFixedInfo(i) = "" : strFixedInfoFormat(i) = "" : strFixedInfoComplete(i) = ""
        Next
    End Sub

    Public strMailbox As String = "" ' "SLOT/PORT"
    Public strMailboxPassword As String = "0000"
    Public intMailboxType As Integer = 0
    ''' <summary>
    ''' Has no initializer, so a new instance starts at 0, the off value named in the comment.
    ''' </summary>
    Public intSMSNotification As Integer    'ausgeschaltet =0; eingeschaltet =1
    Public strSMSMobile As String = ""          'SMS notification to mobile number
    Public strOwnPublic As String = ""
    Public intMaxDigitInternalNumber As Integer = 5
    Public strLineAccess As String = "0"
    ''' <summary>
    ''' Dialling prefixes and codes are kept as strings so that leading zeros survive: "00" and "0"
    ''' would both become 0 as an Integer, losing the difference between the international and the
    ''' national prefix.
    ''' </summary>
    Public strPredigitsInternational As String = "00"
    Public strPredigitsNational As String = "0"
    Public strAreaCode As String = "1"
    Public strAreaCodeAlternative As String = ""
    Public strCountryCode As String = ""
    Public strCountryCodeName As String = ""
    Public boolCutAccessCode As Boolean = False
    Public boolMakeFullNumber As Boolean = False
    Public boolDirectMessageRetrieval As Boolean = False
    Public strDirectMessageRetrievalDigit As String = ""
    Public strDirectMessageRetrievalDigitCommon As String = ""
    ''' <summary>
    ''' Each instance gets its own empty list here, but Clone copies only the reference, so a clone
    ''' and its source add to and read from the same list.
    ''' </summary>
    Public arrlstBLF As New ArrayList
    Public strPBX As String = "BP"
    Public strForwardAddressDefault As String = ""
    Public boolJournalBusyReplace As Boolean = False
    Public boolFaxNotification As Boolean = False
    Public strFaxEmail As String = ""
    Public strFaxDevice As String = ""
    ''' <summary>
    ''' Despite the bool prefix this is an Integer, so comparisons must use numbers; -1 is the value
    ''' VB gives CInt(True), and savewindowvar and blfshownamevar use the same -1 default. The two
    ''' fields below start at 0, which is also what CInt(False) gives.
    ''' </summary>
    Public boolCOLP As Integer = -1
    Public boolCOLPCutAccessCode As Integer = 0      'tells the status of the cut-off-access-code-feature
    Public boolCOLPCutAccessCodeDelivered As Integer = 0      'tells the status of the cut-off-access-code-feature
    ''' <summary>
    ''' This field and intOLSynchmode below have no initializer, so they start as False and 0.
    ''' </summary>
    Public boolOLContacts As Boolean
    Public intOLSynchmode As Integer
    Public strCallerInfo As String = ""         'string (format) to show caller information (company - private name)
    Public strMissedEmailAddress As String = ""     'mail address for missed calls
    Public boolMissedEmailActive As Boolean = False     'mail address for missed calls
    Public intColorType As Integer = 0
    Public strBackgroundImageFile As String = "BackgroundPictures\Background_Solvolio.gif"
    Public strApplyColorImage As String = "0101"
    Public intLayout As Integer = 1
    'additional information words: values are loaded from reg
    Public BPversionvar As String = ""
    Public runhiddenvar As Integer = 0
    Public recordingkeyvar As String = ""
    Public devicevar As String = ""
    Public linesvar As Integer = 3
    Public ACDvar As Boolean = False
    Public ACDPinvar As String = ""
    Public ACDvisiblevar As Boolean = False
    Public maximizevar As Boolean = False
    Public minimizevar As Boolean = False
    Public popupimmediatevar As Boolean = False
    Public popupboxvar As Boolean = False
    Public journalvar As String = ""
    Public journalcolsortvar As Integer = 11    '30.08.06
    Public journalsortascendingvar As Integer = 0     '30.08.06
    ''' <summary>
    ''' Eight Integer slots, indices 0 to 7, all 0 until set; New does not touch them.
    ''' </summary>
    Public journalcolwidthvar(7) As Integer     '17.04.06
    ''' <summary>
    ''' Holds 20 comma-separated widths, and journalcolordervar below also holds 20 entries that
    ''' name each index from 0 to 19 exactly once, so the two strings have the same count. Adding or
    ''' removing a column means changing both strings together and keeping the order list a
    ''' permutation; the journalcolsortvar default of 11 lies inside that 0 to 19 range.
    ''' </summary>
    Public journalcolwidthNewvar As String = "23,20,20,40,22,20,55,65,140,146,70,20,100,100,100,100,111,100,20,20"    'Struktur: sicht- und unsichtbare Spalten, 25.06.2014
    Public journalcolordervar As String = "0,1,2,3,4,6,16,8,7,9,10,11,12,13,15,17,14,18,5,19"
    Public journalmaxrowvar As Integer = 200     'Max gespeicherte Journaleinträge
    Public JournalNotificationTypevar As Integer = 0
    Public messageplaytypevar As Integer = 1
    Public notifynotansweredvar As Boolean = False
    Public agenttypevar As String = ""
    Public infovar As String = ""
    Public commportvar As Integer = 0
    Public commparametervar As String = ""
    Public TTSvar As Boolean = False
    Public TTSEnginevar As String = ""
    Public SRvar As Boolean = False
    Public hotkeySpeechStartvar As String = ""
    Public hotkeySpeechStartShiftvar As Integer = 0
    Public SRindexBLFvar As Boolean = False
    Public SRindexbook1var As Boolean = False
    Public SRindexbook2var As Boolean = False
    Public SREngineModevar As String = ""
    Public transfcallasincomingvar As Boolean = False
    Public clipboardvar As Boolean = False
    Public polltimevar As Integer = 500
    Public WIBUExclusivevar As Boolean = False
    Public WIBUvar As Boolean = False
    Public SMSDoNotReplyvar As String = "[Do not reply]"
    Public SMSLocalServervar As Integer = 1
    Public SMSSerialPortvar As Integer = 1
    '02-09-2005: conditions to read SMS
    Public SMSReadPeriodvar As String = "STARTUP"   'possible entries: "STARTUP', '1MIN', '5MIN', '10MIN'
    Public SMSRemindervar As Boolean = False    'Periodically len SMS-Memory, check if 'n' SMSs waiting and raise popup if true
    '02-09-2005: conditions to read SMS
    Public SMSDeviceTypevar As Integer = 0      '0 = serial via TAPI, 1 = serial via GSM-Server, 2 = WAP-Server (local or Remote)
    ''' <summary>
    ''' autologoffvar and automonstopvar have no initializer, so they start as 0 and False.
    ''' </summary>
    Public autologoffvar As Integer
    Public automonstopvar As Boolean
    Public ringsignalvar As String = "Sounds\BPRING0.WAV"
    Public ringsignalexternvar As String = "Sounds\BPRING1.WAV"
    Public RingPeriodvar As Integer = 7
    Public mainleftvar As Integer = 38
    Public maintopvar As Integer = 25
    Public mainheightvar As Integer = 434
    Public mainwidthvar As Integer = 693
    Public windowmodesetvar As Integer = 0
    Public windowmodevar As String = ""
    ''' <summary>
    ''' Twenty characters, all "0", while toolbarviewmaskvar below starts empty.
    ''' </summary>
    Public toolbarviewvar As String = "00000000000000000000"
    Public toolbarviewmaskvar As String = ""
    Public toolbarwidthvar As Integer = 200
    Public volumecontrolvar As Boolean = True
    Public forwardaddressvar As String = ""
    Public forwardaddressbusyvar As String = ""
    Public forwardaddressnoanswervar As String = ""
    Public messageaddressvar As String = ""
    Public changepasswordstringvar As String = ""
    Public lastredircalledvar As Integer = 0
    Public retrycountervar As Integer = 3
    Public retryperiodvar As Integer = 15
    Public ClearAlertingTimeoutvar As Integer = 0
    Public OutgoingCallWhenAlertingvar As Boolean = True
    Public MSUControlSlavevar As String = "00" 'possible entries 00: no slave;02: slave;03: slave synchronized
    Public pauseintervalvar As Integer = 2
    Public EmergencyListvar As String = "112"
    Public Vanityvar As Integer = 2
    Public ExitModevar As Integer = 0
    Public KeysActivevar As Boolean = True
    Public resvar As Integer = 99
    Public servernamevar As String = ""
    Public servernameportvar As String = ""
    Public uservar As String = "user"
    Public passwordvar As String = ""
    Public SUMServernamevar As String = ""
    Public SUMServerFaxnamevar As String = ""
    Public SUMServerDiscovervar As Boolean = True
    Public BSServerNamevar As String = ""
    Public BSServerPortvar As Integer = 2620
    ''' <summary>
    ''' Where the Detect buttons send LOOKUPRASERVER and the UM-server query: the broadcast
    ''' address of the network, or one host (127.0.0.1 for local runs and tests).
    ''' </summary>
    Public DetectBroadcastAddress As String = "255.255.255.255"
    Public GatekeeperUsedvar As Boolean = False
    Public GatekeeperAddressvar As String = ""
    Public GatekeeperLogonvar As String = ""
    Public GatekeeperForGatewayvar As Boolean = False
    Public defaultdialmodevar As String = ""
    Public AudioRenderTerminalvar As String = ""
    Public AudioCaptureTerminalvar As String = ""
    Public VideoCaptureTerminalvar As String = ""
    Public SpeakerVolumevar As Integer = 10
    Public MicroVolumevar As Integer = 10   'Mikrofonlautstärke bei Terminal
    Public VideoSendvar As Boolean = False
    Public VideoReceivevar As Boolean = False
    Public VideoWindowFreevar As Boolean = False
    Public showOnlyOneVideovar As Boolean = True
    Public VideoLargevar As Boolean = False
    Public VideoShowAlwaysvar As Boolean = False
    Public VideoShowMirrorvar As Boolean = True
    Public VideoLeftvar As Integer = 0
    Public VideoTopvar As Integer = 0
    Public VideoWidthvar As Integer = 200
    Public VideoHeightvar As Integer = 200
    ''' <summary>
    ''' Four slots, indices 0 to 3, that start as Nothing: unlike strFixedInfo, New does not fill
    ''' them, so a reader must handle a null entry.
    ''' </summary>
    Public videobackground(3) As String
    Public BLFBS80var As String = ""
    Public BLFvisiblevar As Boolean = True
    Public BLFexternvar As Boolean = False
    Public webdialervar As Boolean = True
    Public webrestartvar As Integer = 0
    Public phonebook1var As String = ""
    Public phonebook2var As String = ""
    Public BookPrivateSynchvar As Boolean = True
    Public BookCommonSynchvar As Boolean = True
    Public PhonebookAutoAddvar As String = ""
    Public PhoneBooksVisibilityvar As String = ""
    Public LookupSubstringvar As Boolean = False
    Public routingactivevar As Boolean = False
    Public routinginternvar As Boolean = False
    Public routingdevice As String = ""
    Public routingtypevar As Integer = 0
    Public routingcomparevar As Integer = 0
    Public routingexitvar As String = ""
    Public forwardallowedvar As Boolean = False
    Public showpickupnamevar As Boolean = False
    Public ciltofilevar As Boolean = False
    Public cilfiledirectoryvar As String = ""
    Public cilperiodvar As Integer = 0
    ''' <summary>
    ''' Both colour values lack an initializer and start at 0.
    ''' </summary>
    Public forecolorvar As Integer
    Public backcolorvar As Integer
    Public fontnamevar As String = "SEGOE"
    Public fontboldvar As Boolean = False
    Public fontitalicvar As Boolean = False
    Public fontsizevar As Integer = 10
    Public maxrow As Integer = 6
    Public blfgridstylevar As Integer = 0
    Public BLFTextAlignvar As Integer = 0
    Public BLFPictureAlignvar As Integer = 0
    Public maxcol As Integer = 1
    Public dialvar As Boolean = True
    Public dragvar As Boolean = False
    Public foregroundvar As Integer = 0
    Public savewindowvar As Integer = -1
    Public leftvar As Integer = 819
    Public topvar As Integer = 25
    Public widthvar As Integer = 217
    Public heightvar As Integer = 426
    Public blfpasswordvar As String = "user"
    Public blfmasterpasswordvar As String = "somethingweird.....asfafsgsd,M_._äü7?\}??ßß"
    Public blfshownamevar As Integer = -1
    Public blfuseiconvar As Boolean = True
    Public blfusecolorvar As Boolean = False
    Public blficonmainvar As Boolean = False
    ''' <summary>
    ''' blficon and blfcolor share the upper bound 6, giving seven slots each, so any index from 0
    ''' to 6 is valid in both; the icon slots start as Nothing and the colour slots as 0.
    ''' </summary>
    Public blficon(6) As String
    Public blfcolor(6) As Integer
    Public BLFSimpleCallStatevar As Boolean = False
    Public BLFKeyDragDropvar As String = ""
    Public outlookactivevar As Boolean = False
    Public outlookjournalactivevar As Boolean = False
    Public outlookfolderIDvar As String = ""
    Public outlookjournalfolderIDvar As String = ""
    Public outlooksubfoldervar As Boolean = False
    Public OLSynchStartUpvar As Boolean = False
    Public OLSecurityLevelvar As Integer = 0
    Public outlookquickfindvar As Boolean = False
    Public outlookpopupvar As Boolean = False
    Public outlookfullidentifyvar As Boolean = False
    Public outlookpagevar As String = ""
    ''' <summary>
    ''' Four Boolean slots, indices 0 to 3, all False at first; lotusnotessearchfieldvar below has
    ''' the same shape.
    ''' </summary>
    Public outlooksearchfieldvar(3) As Boolean
    Public outlookcalendaractivevar As Boolean = True
    Public outlookcalendarpromptvar As Boolean = False
    Public outlookoutofofficevar As String = "00"
    Public lotusnotesactivevar As Boolean = False
    Public lotusnotessearchfieldvar(3) As Boolean
    Public lotusnotesdatabasevar As String = ""
    Public codeactivevar As Boolean = False
    Public codevar As String = ""
    Public hotkeycodevar As String = "F3"
    Public hotkeyshiftvar As Integer = 2
    Public hotkeycodeclearvar As String = "F4"
    Public hotkeyshiftclearvar As Integer = 2
    Public hotkeycodetransfervar As String = "F5"
    Public hotkeyshifttransfervar As Integer = 2
    Public hotkeyclipboardcharvar As String = "^c"
    Public incommingvar As Boolean = True
    Public outgoingvar As Boolean = False
    Public startmacrovar As String = ""
    Public macrotopicvar As String = ""
    Public macrocommandvar As String = ""
    Public prevailchar As String = ""
    Public ddescriptactivevar As Boolean = False
    Public SIPRegistrar As String = ""
    Public SIPPortRegistrar As Integer = 5060 'SIPPort als Defaultport übergeben
    Public SIPProxy As String = ""  ' SIP Proxy = Gateway of the Internet
    Public SIPLocalPort As Integer = 5062
    Public SIPRegistrarIsProxy As Boolean = False
    Public SIPPassword As String = ""
    Public BuddyIconMask As String = "11010000" '1000 00xxxx --> 1000 00: Userstatus, 0000 0000 xxxx: Devicestatus
    Public BuddyPhotoBehaviour As Integer = 2   'hide 0, original 1, substitute 2
    Public BuddyTextAlignment As Integer = 1    'hide
    Public BuddySearchParameter As String = "101" '100 = Name, 010 = Number, 111 = Name + Number
    Public BuddySplitterBar As Integer = 130
    Public BuddyPlusMinus As Boolean = False
    Public PhoneControlPosition As Integer = 0  ' 0 = bottom; 1 = top; 2 = lef; 3 = right
    Public VoiceRecOnOff As Boolean = False
    Public NotifyWindowvar As Boolean = True
    Public ShowFullUserData As String = "1000"
    Public URLMap As String = "http://www.google.com/maps?q=[ADDRESS]"
    Public URLHelp As String = "http://updates.example/apps/RemoteAgent/Online/SolvoLio/Help/[LANGUAGE]/index.html"
    Public URLUpdate As String = "http://updates.example/apps/RemoteAgent/Online/SolvoLio/Update/Update.xml"
    Public UpdateMode As Integer = 1
    Public UpdateStatus As Integer = 0
    Public TraceOn As Boolean = False
    Public TraceTimes As Boolean = False
    Public TraceScrollLines As Integer = 150
    Public UseMediaPlayer As Boolean = True
    Public SpeechPreCommand As String = "Call"
    Public SpeechStop As String = "Stop"
    Public SpeechTransfer As String = "Transfer"
    Public MouseDoubleClick As Integer = 0
    Public ACDPinUsed As Boolean = True
    Public intMonitorRetryCounter As Integer = 5   'retry settings for monitor event
    Public intMonitorRetryPeriod As Integer = 15
    Public DialAfterEnter As Boolean = True
    Public JournalIconIn As String = ""
    'from V 01.07.007.0012
    Public JournalIconOut As String = "arrow_left_green.png"
    Public AutoSelectCommunication As Boolean = True
    Public BookSynchRecordsMax As Integer = 200
    ''' <summary>
    ''' Initialised from the number 5 rather than from a named member, which compiles only when
    ''' implicit Integer-to-enum conversion is allowed; whether 5 matches a named member depends on
    ''' EnumFeature.
    ''' </summary>
    Public Feature As EnumFeature = 5
    Public IMMaxSize As Integer = 2000000
    Public NewCommBehaviour As Integer = 1
    ''' <summary>
    ''' A comma-separated list: splitting on "," gives nine names, from "G.711 aLaw" to
    ''' "H.263_1998". Several names contain spaces, such as "GSM 6.10", so the list must not be
    ''' split on whitespace.
    ''' </summary>
    Public SIPCodecs As String = "G.711 aLaw,G.711 uLaw,G.723.1,G.729,GSM 6.10,iLBC,H.263,H.264,H.263_1998"
    Public SIPQuality As String = "AEC"
    Public SIPAudioRenderTerminalvar As String = ""
    Public SIPAudioCaptureTerminalvar As String = ""
    Public SIPVideoCaptureTerminalvar As String = ""
    Public SIPJitterBuffer As Integer = 6
    Public SIPInternalMethod As Integer = 0
    Public SIPSuppressREFER As Boolean = True
    Public BLFDockStylevar As Integer = 0
    Public cstaReconnect As Boolean = True
    Public ToneRingback As String = "0||1000,425,0,-10||4000,0,0,-10||0,0,-20||0,0,0,-10||"
    Public ToneBusy As String = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
    Public ToneRinging As String = "0||200,600,0,-10||200,500,0,-10||200,400,0,-10||2000,0,0,-10||"
    'New Values to be transfered to Profiles in OB format
    Public WAP As Boolean = False
    Public WAPPortLocal As Integer = 2948
    Public WAPPortServer As Integer = 9200
    Public WAPServer As String = ""
    Public ProxyUser As String = ""
    Public ProxyPassword As String = ""
    Public PowerDialer As Boolean = False
    Public PowerDialerState As Integer = 0
    Public PowerDialerSplitterBar As Integer = 200
    Public PowerDialerAutomatic As Boolean = False
    Public PowerDialerInterval As Integer = 3
    Public PowerDialerMode As Integer = 0
    Public PowerDialerAttempts As Integer = 5
    Public BPInternGetAllBooks As Boolean = False
    Public ControlViaBSServer As Boolean = False
    Public OLSychSleep As Integer = 1
    Public WebServer As Boolean = False
    Public WebServerPort As Integer = 8081
    Public IPPhoneAddress As String = ""
    Public IPPhonePassword As String = "Telephone"
    ''' <summary>
    ''' Sixteen characters, all "1".
    ''' </summary>
    Public JournalFilter As String = "1111111111111111"
    Public CIDRemoveDigits As String = "0"
    Public FlagMode As Integer = 2
    Public PowerDialerCampaign As String = ""
    Public PowerDialerTrunkAccessDefault As Boolean = True
    Public PowerDialerTrunkAccessCode As String = ""
    ''' <summary>
    ''' Splitting on "," gives the four strings "4", "5", "6" and "8".
    ''' </summary>
    Public strFacilityDigits As String = "4,5,6,8"
    Public UpdateOn As Boolean = True
    Public UseRAServer As Boolean = True
    Public LogonPassword As String = ""
    Public Creator As String = "REMOTEAGENTCLIENT"
    Public IntWebLookup As Boolean = True
    Public IntWebLookupBook As String = "Personal"
    Public Jabra As Boolean = True
    Public JabraDevice As String = ""
    Public SIPDiversion As Boolean = False
    ''' <summary>
    ''' Both set strings contain the literal token TARGET, while the matching reset strings, "#21#"
    ''' and "#22#", contain none; the Extern pair differs from the internal pair only in using 22
    ''' instead of 21.
    ''' </summary>
    Public SIPDiversionSet As String = "*21*TARGET#"
    Public SIPDiversionReset As String = "#21#"
    Public SIPDiversionSetExtern As String = "*22*TARGET#"
    Public SIPDiversionResetExtern As String = "#22#"
    Public DiversionExtern As String = ""
    Public NewCommType As Integer = 1
    Public TSAPI2ndCallMethod As Integer = 0
    Public NoEntryIfNoNumber As Boolean = True
    ''' <summary>
    ''' MemberwiseClone copies every field value into a new object without running New. Strings,
    ''' numbers, Booleans and the enum become independent, while arrays such as strFixedInfo and
    ''' blficon and the arrlstBLF list are copied as references, so writing an element through the
    ''' clone also changes the original. Callers receive an Object and must cast it back to
    ''' clsStructINISettings.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
