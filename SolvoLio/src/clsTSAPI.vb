' Declares the native entry points, shared state and code constants for the clsTSAPI partial
' class, which works with a telephony switch through csta32.dll. Each request function takes the
' stream handle and an invoke ID, and most take optional private data as an ANSI string.
' acsGetEventPoll hands back events in a string buffer along with a count, and the constants below
' give the event class and type codes. Four timers are declared WithEvents so handlers can bind to
' them with Handles clauses. Retry settings are exposed as string properties over integer fields.
#Region "Imports"
Imports System.Web
Imports System.Data
Imports System.Management
Imports System.Threading

#End Region

Partial Public Class clsTSAPI

    ''' <summary>
    ''' This and mytimer_SQLread are Windows Forms timers, so their Tick runs on the thread that
    ''' pumps the form's message loop, and only while that loop runs.
    ''' </summary>
    Private WithEvents testtimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' A bare field with no initializer, so it reads 0 until assigned; the same holds for every
    ''' other numeric field here without one.
    ''' </summary>
    Private prev As Integer
    Private strCommandLast As String
    ''' <summary>
    ''' Each of these Collection fields is created with the object, so it is never Nothing. VB
    ''' Collection indexes start at 1, not 0, so code that walks these tables by position must count
    ''' from 1.
    ''' </summary>
    Public colMonXTable As New Collection
    Public colInvokeIDTable As New Collection
    ''' <summary>
    ''' This and MDELicenseKeepAlive_Timer are System.Timers timers. With no SynchronizingObject
    ''' set, Elapsed is raised on a thread-pool thread, so a handler that touches UI or the shared
    ''' collections here runs off the UI thread.
    ''' </summary>
    Public WithEvents mytimerMonitorRetrial As System.Timers.Timer
    Public colMonRetrialTable As New Collection
    Public colUMTextReqTable As New Collection
    Public BPLicense As structBPLicense
    Public BPVersion As structBPVersion
    ''' <summary>
    ''' This is an array with no size, so it is Nothing until code assigns it; the same holds for
    ''' arrListJournal, ACSerror and ACSreturn. Index it only after that assignment.
    ''' </summary>
    Public TerminalType() As String
    Public MyIPAddress As String
    Public WithEvents MDELicenseKeepAlive_Timer As System.Timers.Timer
    ''' <summary>
    ''' arrListJournal is an array of ArrayList, while arrListJournals is a Collection that is
    ''' created at once; the two are separate fields and share nothing by declaration.
    ''' </summary>
    Public arrListJournal() As ArrayList
    Public arrListJournals As New Collection
    Private MonitorRetryPeriod As Integer
    Private MonitorRetrycounter As Integer
    ''' <summary>
    ''' Private and WithEvents, so only members of this class can bind to its Tick.
    ''' </summary>
    Private WithEvents mytimer_SQLread As System.Windows.Forms.Timer

    '   Specify how other programs should use your procedure:
    ' A request's private data goes in only (LPStr): Mono throws copying a ByVal String that is Nothing back.
    Public Declare Function acsOpenStream Lib "csta32.dll" (ByRef ACShandle_t As Integer, ByVal InvokeIDType_t As Integer, ByVal InvokeID_t As Integer, ByVal StreamType_t As Integer, ByVal ServerID_t As String, ByVal LoginID_t As String, ByVal Passwd_t As String, ByVal Appname_t As String, ByVal Level_t As Integer, ByVal Version_t As String, ByVal sendQSize_t As Short, ByVal sendExtraBufs_t As Short, ByVal recvQSize_t As Short, ByVal recvExtraBufs_t As Short, ByVal privatedata_t As Integer) As Integer
    ''' <summary>
    ''' acsAbortStream and acsCloseStream take private data as an Integer rather than a string, so
    ''' callers pass a number here, not text. cstaMonitorStop and the other Integer-typed
    ''' private-data calls below follow the same rule.
    ''' </summary>
    Public Declare Function acsAbortStream Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal privatedatavar As Integer) As Integer
    Public Declare Function acsCloseStream Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal privatedatavar As Integer) As Integer
    '   Specify how other programs should use your procedure:
    Public Declare Function cstaMakeCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal calling_t As String, ByVal called_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    ''' <summary>
    ''' The call to act on is passed as a Byte array that holds a call identifier in the layout
    ''' csta32.dll reads. No length goes with it. The same holds for every call-ID parameter below,
    ''' including the second ID in transfer, conference, alternate and reconnect.
    ''' </summary>
    Public Declare Function cstaConsultationCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal called_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaTransferCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID1_t As Byte(), ByVal p3 As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaConferenceCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID2_t As Byte(), ByVal p3 As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaClearCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaClearConnection Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaHoldCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal reservation_t As Short, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaRetrieveCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaAlternateCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal p3 As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaReconnectCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal p3 As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaAnswerCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaCallCompletion Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal featutetyp_t As Short, ByVal callID_t As Byte(), <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    ''' <summary>
    ''' eventbufsize_t and numevents_t are ByRef, so the library can write the buffer size and the
    ''' number of events back into the caller's variables. Unlike the request calls, the
    ''' private-data buffer here is a plain ByVal String with no LPStr attribute.
    ''' </summary>
    Public Declare Function acsGetEventPoll Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal eventbuf_t As String, ByRef eventbufsize_t As Short, ByVal privatedatavar As String, ByRef numevents_t As Short) As Integer

    '   Specify how other programs should use your procedure:
    Public Declare Function cstaMonitorDevice Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal filter_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    ''' <summary>
    ''' The Alias makes this a second VB name bound to the same cstaMonitorDevice export with the
    ''' same parameters. Calling either name reaches one native function.
    ''' </summary>
    Public Declare Function cstaMonitorDevicePrivate Lib "csta32.dll" Alias "cstaMonitorDevice" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal filter_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    ''' <summary>
    ''' moncrossref_t is the integer cross-reference that identifies which monitor to stop.
    ''' </summary>
    Public Declare Function cstaMonitorStop Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal moncrossref_t As Integer, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaPickupCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal device_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaSetMsgWaitingInd Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal messages_t As Short, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaSnapshotDeviceReq Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaDeflectCall Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal callID_t As Byte(), ByVal defltarget_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaQueryForwarding Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaSetForwarding Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal forwardingtype_t As Integer, ByVal forwardingON_t As Byte, ByVal destination_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaQueryAgentState Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaSetAgentState Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal agentmode_t As Short, ByVal agentID_t As String, ByVal agentgroup_t As String, ByVal password_t As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    Public Declare Function cstaQueryDoNotDisturb Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaSetDoNotDisturb Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal messages_t As Short, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaRouteRegisterReq Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, ByVal device_t As String, ByVal privatedatavar As Integer) As Integer
    Public Declare Function cstaEscapeService Lib "csta32.dll" (ByVal ACShandle_t As Integer, ByVal InvokeID_t As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal privatedatavar As String) As Integer
    ''' <summary>
    ''' These two come from enumse32.dll, not csta32.dll. enumserver takes its output buffer as a
    ''' ByVal String. getlpstr returns an Integer for the string it is given.
    ''' </summary>
    Public Declare Sub enumserver Lib "enumse32.dll" (ByVal enumserv_t As String)
    ''' <summary>
    ''' The Integer result is returned as-is with no conversion, and nothing in these declarations
    ''' turns it back into a string.
    ''' </summary>
    Public Declare Function getlpstr Lib "enumse32.dll" (ByVal lpString1 As String) As Integer

    ''' <summary>
    ''' A class-level Dim is Private, so these two buffers can only be reached from members of
    ''' clsTSAPI.
    ''' </summary>
    Dim strPrimeBufferLast As String
    Dim strPrimeBufferPrivateLast As String

#Region "class properties & variables"
    'classProps
    Public SysStatus As enumSysStatus
    ''' <summary>
    ''' This and the UM session fields are public and plain, with no guard, so any holder of the
    ''' object can set them directly.
    ''' </summary>
    Public dwVMStorageID As Integer
    Public prevUMSessionState As Integer
    Public UMSessionState As Integer
    Public UMplaymessagestarted As Boolean
    Public UMhavemessagerecorded As Boolean
    Public ResponseErr As TSAPIError

    Public Const TIMEDOUT As Long = 999999
    Public strServer As String '+ CSTA ACS/TSAPI global variable server name
    Public Const TS_ASYNC As Integer = 0
    Public Const TS_SYNC As Integer = 1
    Public devicevar As String
    Public msgres As Short

    Public webdialervar As Short

    ''' <summary>
    ''' Filled only by code in this class. The ByRef first parameter of acsOpenStream lets the
    ''' library write a handle into whatever Integer is passed. Until then it stays 0, so the
    ''' ACShandle property returns "0".
    ''' </summary>
    Private dwACSHandle As Integer '+ CSTA ACS/TSAPI global variable  - Integer Handle CSTA ACS/TSAPI link to switch 
    Private strServerNameFull As String

    Public strBMSServerIPAddress As String

#End Region

#Region "CSTA Event Constants"


    ''' <summary>
    ''' Both positions index into the event string buffer that acsGetEventPoll fills. Buffer code
    ''' that reads class and type must use these values together, since they are two apart.
    ''' </summary>
    Public Const EventClassPos As Integer = 5       '   Location of Event Class within 
    '   event buffer
    Public Const EventTypePos As Integer = 7        '   Location of Event Type within
    '   event buffer
    Public Const add32 As Integer = 2
    Public devindex As Integer
    '   Event Classes
    Public Const EVENTMESSAGE As Integer = 4
    ''' <summary>
    ''' CONFEVENT and EVENTMESSAGE are class codes, compared with the class read at EventClassPos.
    ''' The service codes further down are type codes, read at EventTypePos.
    ''' </summary>
    Public Const CONFEVENT As Integer = 5
    ''' <summary>
    ''' SYSEVENT, SYSSTATEVENT and MONITORSTOPEVENT are Long while their neighbours are Integer.
    ''' Comparing one with an Integer widens the Integer, so equality works the same either way.
    ''' </summary>
    Public Const SYSEVENT As Long = 6

    Public Const SYSSTATEVENT As Long = 106
    Public Const OPENSTREAMCONFEVENT As Integer = 2
    '   Route messages
    Public Const ROUTEGROUP As Integer = 3
    ''' <summary>
    ''' ROUTEREQUESTEVENT is &amp;H82, which is 130, and takes no add32 offset, unlike the monitor
    ''' and service codes below.
    ''' </summary>
    Public Const ROUTEREQUESTEVENT As Integer = &H82

    '   System Return Codes
    Public Const ACS_UNIVERSALFAILURE As Integer = 7
    Public Const CSTA_UNIVERSALFAILURE As Integer = 53

    '   Service Event Return codes
    ''' <summary>
    ''' MAKECALLCONFEVENT (24) and P_LIC_GET_REQ (13) are also used as null-padding counts in
    ''' UM_SessionStreaming.
    ''' </summary>
    Public Const MAKECALLCONFEVENT As Integer = 24
    ''' <summary>
    ''' The service codes here are plain decimals with no add32. MONITORCONFEVENT is 114, while
    ''' MONITORSTOPCONFEVENT below works out to &amp;H74 + 2 = 118.
    ''' </summary>
    Public Const CONSULTATIONCALLCONFEVENT As Integer = 14
    Public Const MONITORCONFEVENT As Integer = 114
    Public Const SNAPSHOTCONFEVENT As Integer = 123
    Public Const PICKUPEVENT As Integer = 18

    ''' <summary>
    ''' Each of these codes is a hex base plus add32 (2). For example, FORWARDINGUPDATES is &amp;H44
    ''' + 2 = 70 and MESSAGEWAITING is &amp;H45 + 2 = 71. Changing add32 shifts every code built on
    ''' it at once.
    ''' </summary>
    Public Const FORWARDINGUPDATES As Integer = &H44 + add32 'Forwarding update
    Public Const MESSAGEWAITING As Integer = &H45 + add32

    Public Const DIVERTEDEVENT As Integer = &H38 + add32
    Public Const FORWARDINGCONFEVENT As Integer = &H1E + add32
    Public Const CSTA_SET_FWD_CONF As Integer = &H2E + add32
    Public Const AGENTSTATECONFEVENT As Integer = &H20 + add32
    Public Const DONOTDISTURBCONFEVENT As Integer = &H1C + add32

    'Call monitor event
    Public Const CLEARCONNECTIONCONFEVENT As Integer = &H8 + add32
    ''' <summary>
    ''' Worked values: DELIVEREDEVENT is &amp;H37 + 2 = 57, ESTABLISHEDEVENT is &amp;H39 + 2 = 59,
    ''' and CONNECTIONCLEAREDEVENT is &amp;H36 + 2 = 56. CLEARCONNECTIONCONFEVENT is &amp;H8 + 2 =
    ''' 10.
    ''' </summary>
    Public Const DELIVEREDEVENT As Integer = &H37 + add32
    Public Const ESTABLISHEDEVENT As Integer = &H39 + add32
    Public Const CONNECTIONCLEAREDEVENT As Integer = &H36 + add32
    Public Const INITIATEDCONNECTION As Integer = &H40 + add32
    Public Const ORIGINATEDEVENT As Integer = &H3D + add32
    Public Const HELDEVENT As Integer = &H3B + add32
    Public Const RETRIEVEDEVENT As Integer = &H3F + add32
    Public Const TRANSFEREDEVENT As Integer = &H41 + add32
    Public Const FAILEDEVENT As Integer = &H3A + add32
    Public Const CONFERENCEEVENT As Integer = &H35 + add32
    Public Const NETWORKREACHEDEVENT As Integer = &H3C + add32
    Public Const MONITORSTOPCONFEVENT As Integer = &H74 + add32
    ''' <summary>
    ''' MONITORSTOPEVENT is &amp;H75 + 2 = 119, one above MONITORSTOPCONFEVENT at 118.
    ''' </summary>
    Public Const MONITORSTOPEVENT As Long = &H75 + add32

    ''' <summary>
    ''' The agent-state codes run without a gap: LOGGEDONEVENT is 72, LOGGEDOFFEVENT 73,
    ''' NOTREADYEVENT 74, READYEVENT 75, WORKNOTREADYEVENT 76 and WORKREADYEVENT 77, each the hex
    ''' base plus 2.
    ''' </summary>
    Public Const LOGGEDOFFEVENT As Integer = &H47 + add32
    Public Const LOGGEDONEVENT As Integer = &H46 + add32
    Public Const NOTREADYEVENT As Integer = &H48 + add32
    Public Const READYEVENT As Integer = &H49 + add32
    Public Const WORKNOTREADYEVENT As Integer = &H4A + add32
    Public Const WORKREADYEVENT As Integer = &H4B + add32

    'OR HOT LINE for PBX deflect call
    Public Const DEFLECTIONCONFEVENT As Integer = &H10
    Public Const QUEUEDEVENT As Integer = &H3E + add32

    'Forwarding type
    Public Const FWD_IMMEDIATE As Integer = &H1
    Public Const FWD_BUSY As Integer = &H2
    Public Const FWD_NO_ANS As Integer = &H3
    Public Const FWD_BUSY_INT As Integer = &H4
    Public Const FWD_BUSY_EXT As Integer = &H5
    Public Const FWD_NO_ANS_INT As Integer = &H6
    Public Const FWD_NO_ANS_EXT As Integer = &H7

    ''' <summary>
    ''' These three Short values, 0, 1 and 2, have the same type as monitorlight.
    ''' </summary>
    Public Const NOCHANGE As Short = &H0
    Public Const RED As Short = &H1
    Public Const BLACK As Short = &H2
    Public monitorlight As Short
    ''' <summary>
    ''' A three-dimensional Integer array with no bounds, so it is Nothing until code ReDims it.
    ''' </summary>
    Public PHONE_STATEX(,,) As Integer
    Public line_no As Short


    ''' <summary>
    ''' Five consecutive Short values, 0 to 4, with no gaps.
    ''' </summary>
    Public Const ID As Short = &H0
    Public Const CALLID As Short = &H1
    Public Const BUTTONSTATE As Short = &H2
    Public Const IAMTHECALLER As Short = &H3
    Public Const CONNECTIONSTATE As Short = &H4

    '==================================================
    '====== Message PBX/BackOffice LICENSE COMMAND =====
    '==================================================
    'P2 License  Request:
    Public Const P_LIC_GET_REQ As Integer = 13      'get license
    ''' <summary>
    ''' The license codes 13 to 18 overlap the service codes above. P_LIC_GET_RSP and
    ''' CONSULTATIONCALLCONFEVENT are both 14, and P_LIC_REL_RSP and PICKUPEVENT are both 18. Match
    ''' a received number only against the code set for the message being handled.
    ''' </summary>
    Public Const P_LIC_GET_RSP As Integer = 14      'return get license
    Public Const P_LIC_KA_REQ As Integer = 15       'keepAlive
    Public Const P_LIC_KA_RSP As Integer = 16       'return keepAlive
    Public Const P_LIC_REL_REQ As Integer = 17      'release license
    Public Const P_LIC_REL_RSP As Integer = 18      'return release license

    '==================================================
    '=== Message PBX/BackOffice LICENSE COMMAND END ===
    '==================================================


    Public find_free_line As Short

    'Globals 2 

    Public logname As String

    Public logactivevar As Short

    ''' <summary>
    ''' STATE1 and update_linenumber have no As clause, so they are typed Object and hold whatever
    ''' is assigned to them, boxing numbers.
    ''' </summary>
    Public STATE1
    Public STATE2 As Short
    Public not_loaded As Short

    Public ring_device As String

    Public systemtimevar As Short

    Public calling_number As String

    Public pickup_animation_device As Short
    Public pickup_animation_yes As Short

    Public update_linenumber

    '*** pickup globals ***
    Public activeLine As Short
    Public pick_up_now As Short
    Public pick_up_ID_string As String
    Public pickupID As Integer
    Public pickupcallID As Integer
    '"*** deflct
    Public pickupnow As Short
    Public globalpickupdevice As String
    Public ispickedup As Short

    '   User-defined datatype to hold callID

    '+CSTA Database manager routing
    Private Call_ID_def As Call_ID_struct

#End Region


    Public autoclientvar As Short  '    'Flag to indicate Auto Client login and
    '  Auto Logon in progress
    Public numevents As Short   '     'Used for rtnmsg1/Rtnmsg2 in eventpoll

    ''' <summary>
    ''' Stays 0 until assigned, which is the same value the comment gives for success. A fresh
    ''' object therefore reads as OK before any stream has been opened.
    ''' </summary>
    Public openstreamOK As Short '     'Return Value 0 = Open stream OK
    Public WaitforInvokeID As Integer '                 'Return value from OpenStream
    Public InvokeID As Integer '   'Arbitrary ID returned in subsequent 
    '                    Responses to Requests.  Can use
    '                    this to monitor that every Goodrequest 
    '                    receives a good reponse
    Public AppName As String                '   
    '   Used to track every call
    Public version As String '                     'Returned Version

    'Buffering variables
    Public sendQSize As Short        '                'Not used
    Public sendExtraBufs As Short    '                'Not used
    ''' <summary>
    ''' These buffer sizes are Short, matching the Short queue parameters of acsOpenStream, so each
    ''' one must fit in -32768 to 32767.
    ''' </summary>
    Public recvQsize As Short '                       'Defaulted to 1000
    Public recvExtraBufs As Short     '              'Defaulted to 10

    Public ACSerror() As String

    'Following strings were taken from W314.H include file
    Public ACSreturn() As String

    ''' <summary>
    ''' Declared with upper bound 100, so the array holds 101 slots, indexed 0 to 100. Index 101
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Private Universalerror(100) As String ' Error messages for err

    '   Datatypes used to receive private data structures
    'used in MonitorCrossRef and PollEvent
    Public eventbuf As String
    Public receiveprivate As String

    'Pointer to eventbuf used in freeing up buffer with EventFree
    '(not used in this sample)
    Public pointer1 As Integer

    '   Raising events
    Dim InvokeIDType As Integer 'used with acsOpenStream
    ''' <summary>
    ''' InvokeIDType, Streamtype and level are class-level Dims, so they are Private. They line up
    ''' with the Integer InvokeIDType_t, StreamType_t and Level_t parameters of acsOpenStream.
    ''' </summary>
    Dim Streamtype As Integer 'used with acsOpenStream
    Dim level As Integer 'used with acsOpenStream

    ''' <summary>
    ''' RaiseEvent on either event does nothing when no handler is attached, so raising code needs
    ''' no null check.
    ''' </summary>
    Public Event ReceivedData As ReceivedDataEventHandler
    Public Event ObjectArrayEvent As ObjectArrayEventEventHandler

#Region "Global CTI variables"
    '********** Webacd Startup Globals **********
    Public primeventbuf As String
    Public primereceiveprivate As String


#End Region

    ''' <summary>
    ''' Returns the field as-is, so it is Nothing until the server name is set.
    ''' </summary>
    Public ReadOnly Property ServerName() As String
        Get
            Return strServer
        End Get
    End Property

    Public ReadOnly Property ServerNameFull() As String
        Get
            Return strServerNameFull
        End Get
    End Property

    ''' <summary>
    ''' The Integer handle is turned into text with CStr. A handle of 0 comes back as "0", never as
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property ACShandle() As String
        Get
            Return CStr(dwACSHandle)
        End Get
    End Property

    ''' <summary>
    ''' The string is converted with CInt when set. A value like "30" stores 30. Text that is not
    ''' numeric throws InvalidCastException and leaves the field unchanged. "2.5" rounds to 2, since
    ''' CInt rounds halves to the even number.
    ''' </summary>
    Public Property MonitorRetrialPeriod() As String
        Get
            Return CStr(MonitorRetryPeriod)
        End Get
        Set(ByVal value As String)
            MonitorRetryPeriod = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as MonitorRetrialPeriod: the setter runs CInt on the string and the
    ''' getter runs CStr on the field, so a counter of 3 reads back as "3".
    ''' </summary>
    Public Property MonitorRetrialCounter() As String
        Get
            Return CStr(MonitorRetrycounter)
        End Get
        Set(ByVal value As String)
            MonitorRetrycounter = CInt(value)
        End Set
    End Property

End Class
