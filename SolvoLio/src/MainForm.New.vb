' Declares the state of the main window: the timers, background workers, delegates, tool strip
' items, context menus, panels and other controls that the class's event handlers work on, plus
' the constructor. Every field except the shared BuddyPopUpWindows gets its value in its own
' declaration. Those initializers run in the order they are written, after the base Form
' constructor and before the body of Sub New, so each control already exists when
' InitializeComponent and then ContextMenus_Create run. WithEvents fields let Handles clauses bind
' to them, and assigning a new object to one moves those bindings to the new object. Work that
' runs off the UI thread (the BackgroundWorkers, the System.Timers startup timer and some web
' request events) must be brought back to the UI thread before it touches any of these controls.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Timers
Imports System.IO.Ports
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Threading
Imports Microsoft.Win32
Imports System.Linq
Imports System.Net.Sockets
Imports DirectX.Capture
Imports System.Web.UI		'For HTML-Resolvment with "HTMLDecode()"
Imports TabPages
Imports AutoCompleteComboBox
Imports System.Security.AccessControl
Imports System.Security.Permissions

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#Region "FromPart1"
#Region "Form_Init"

    ''' <summary>
    ''' Int16 tops out at 32767. With Visual Basic's default integer overflow checking, incrementing
    ''' past that throws OverflowException instead of wrapping, so any counting that can run long
    ''' needs a cap or a reset.
    ''' </summary>
    Friend JabraErrorCounter As Int16 = 0
    ''' <summary>
    ''' Bound to Initiate_MainForm of this form instance at construction, so one delegate object
    ''' serves every call. If it is passed to Control.Invoke or BeginInvoke, the method runs on the
    ''' thread that owns the form's handle.
    ''' </summary>
    Private objInitiate_FormMain_Delegate As New Initiate_FormMain_Delegate(AddressOf Initiate_MainForm)

    Dim DonNotExecutePainEvent As Boolean = False

    ''' <summary>
    ''' Friend, unlike the Private delegate above, so other classes in the assembly can reach it.
    ''' Whoever invokes it runs checkConnectInfo on this particular form instance.
    ''' </summary>
    Friend objCheckConnectInfo_Delegate As New CheckConnectInfo_Delegate(AddressOf checkConnectInfo)

#End Region 'FromPart1 - Form_Init

#Region "Timer"

#Region "FaxTimer"

    ''' <summary>
    ''' Forms timers like this one raise Tick on the UI thread that created the form, so their
    ''' handlers may touch controls directly. Each one starts disabled with the default Interval of
    ''' 100 ms until code sets an interval and starts it.
    ''' This one runs from the start: the fax monitor (myWebRequest_Data_Received, not on the UI
    ''' thread) only queues in colFaxData, and the tick hands the queue to Fax_Journal.
    ''' </summary>
    Dim WithEvents FaxAddtoJournal_timer As New System.Windows.Forms.Timer With {.Interval = 1000, .Enabled = True}

#End Region 'FromPart1 - FaxTimer

#Region "Correlation-Timer"

    Dim WithEvents CorrelationTimer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Correlation-Timer

#Region "Power Dialer Timer"

    ''' <summary>
    ''' Friend, so code in the same assembly can change its interval or start and stop it from
    ''' outside the form. Its Tick handler still runs on this form's UI thread.
    ''' </summary>
    Friend WithEvents PowerDialerTimer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Power Dialer Timer

#Region "FaxStartTimer"

    '*** Fax Test - Start fax with delay

    Dim WithEvents FaxStartTimer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - FaxStartTimer


#End Region 'FromPart1 - Timer

    '*** Threads --------------------------------------------------
    Dim BuddyMonitorSnapshotThread As New Thread(AddressOf modApplication.Buddy_StartMonitorAndSnapshot_All)

#Region "CommunicationNew"


#End Region 'FromPart1 - CommunicationNew


#End Region 'FromPart1

#Region "MainForm_Timer"

#Region "Forward Timer"

    Dim WithEvents ForwardTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Initialized to an empty string rather than Nothing, so members such as Length or Trim can be
    ''' called on it before any target has been stored.
    ''' </summary>
    Dim forwardtarget As String = ""

#End Region 'FromPart1 - Forward Timer


#End Region 'FromPart1 - MainForm_Timer

#Region "MainForm_DragDrop"


    '*** For Drag&Drop, see also subfunctions in Comm.vb


#End Region 'FromPart1 - MainForm_DragDrop


#Region "PhoneSMSTextTo"


    'Check step by step if user had pressed "Return":
    Dim colPhoneRichtTextTo As New Collection()

#End Region 'FromPart1 - PhoneSMSTextTo

#Region "PopUpWindows"

    ''' <summary>
    ''' Shared, so one list serves every MainForm instance. It has no initializer and stays Nothing
    ''' until assigned, and any use before then throws NullReferenceException. ArrayList stores
    ''' Object and does no locking of its own.
    ''' </summary>
    Public Shared BuddyPopUpWindows As ArrayList

    Friend WithEvents AddInFileRead_timer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' A per-instance Visual Basic Collection, separate from the Shared list above. Its indexes
    ''' start at 1, its keys compare without regard to case, and adding a key that is already
    ''' present throws ArgumentException.
    ''' </summary>
    Dim colBuddyPopUpWindows As New Microsoft.VisualBasic.Collection

#End Region 'FromPart1 - PopUpWindows

#Region "Buddy_Doubleclick_Detection"

    Dim BuddyDoubleClickFlag As Boolean = False
    Private WithEvents BuddyDoubleClickDetectionTimer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Buddy_Doubleclick_Detection

#Region "CalendarTooltipText"


    ''' <summary>
    ''' Built without an IContainer, so it is not among the designer's components and is not
    ''' disposed with them.
    ''' </summary>
    Dim WithEvents CalendarToolTipBase As New ToolTip

#End Region 'FromPart1 - CalendarTooltipText


#Region "clsWorkStationLock"

    Public WithEvents WSlock As New clsWorkStationLock
    ''' <summary>
    ''' Starts True rather than False, so any comparison with the previous lock state sees True on
    ''' its first run.
    ''' </summary>
    Private WSwaslocked As Boolean = True

#End Region 'FromPart1 - clsWorkStationLock

#Region "Communication BSSI"

    ''' <summary>
    ''' Handlers for this object's events may run off the UI thread, as the fax note above says of
    ''' its data event. They must queue their work or marshal it to the UI thread before touching
    ''' controls.
    ''' </summary>
    Public WithEvents myWebRequest As New modWeb.clsWebRequest

#End Region 'FromPart1 - Communication BSSI

#Region "Searchbutton_Timer"

    ''' <summary>
    ''' Rectangle is a structure, so New gives X, Y, Width and Height all 0, and IsEmpty is True
    ''' until code assigns real bounds.
    ''' </summary>
    Dim rect As New Rectangle
    Dim WithEvents Searchbutton_Timer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Searchbutton_Timer

#Region "Date_Timer"

    Dim WithEvents Date_Timer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Date_Timer

#Region "TSAPI_Timer"

    Dim WithEvents TSAPI_Timer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - TSAPI_Timer


#Region "Instant Messaging"

    ''' <summary>
    ''' Has no parent when created, so it shows nowhere until it is added to some Controls
    ''' collection.
    ''' </summary>
    Dim WithEvents dummypanel As New System.Windows.Forms.Panel

#End Region

#Region "Speech Recognition"

    ''' <summary>
    ''' DoWork runs on a thread-pool thread. RunWorkerCompleted and ProgressChanged come back on the
    ''' UI thread when RunWorkerAsync was called from it. Calling RunWorkerAsync again while IsBusy
    ''' is True throws InvalidOperationException.
    ''' </summary>
    Dim WithEvents SpeechRecognitionBackGroundWorker As New System.ComponentModel.BackgroundWorker

#End Region

#Region "OutlookAddressList"

    ''' <summary>
    ''' WorkerReportsProgress and WorkerSupportsCancellation default to False. ReportProgress and
    ''' CancelAsync throw InvalidOperationException until the matching property is set to True.
    ''' </summary>
    Friend WithEvents OutlookAddressListBackGroundWorker As New System.ComponentModel.BackgroundWorker

#End Region

#Region "OutlookCalendarVisibility"

    ''' <summary>
    ''' A third, independent worker. Each BackgroundWorker runs only one job at a time, so the
    ''' workers here can overlap with each other but not with themselves.
    ''' </summary>
    Friend WithEvents OutlookCalendarVisibilityBackGroundWorker As New System.ComponentModel.BackgroundWorker

#End Region

#Region "HotKeys"

    ''' <summary>
    ''' Initializers run in the order written, so Hotkey2 is constructed before Hotkey1 and Hotkey3.
    ''' Whatever their constructors do happens in that order.
    ''' </summary>
    Friend WithEvents Hotkey2 As New MCLHotkey.SystemWideHotkeyComponent
    Friend WithEvents Hotkey1 As New MCLHotkey.SystemWideHotkeyComponent
    Friend WithEvents Hotkey3 As New MCLHotkey.SystemWideHotkeyComponent

#End Region

#Region "Tray_Events"

    Dim WithEvents NotifyIconDoubleClickTimer As New System.Windows.Forms.Timer

#End Region

#Region "Status_Phones_Strip"

    ''' <summary>
    ''' The status items below are created detached. A ToolStripItem shows only after it is added to
    ''' a strip's Items collection, and its position follows the order in which it is added.
    ''' </summary>
    Friend WithEvents StatusStrip1 As New clsToolStripEx
    ''' <summary>
    ''' The same as an As New declaration. ToolStripProgressBar defaults to Minimum 0, Maximum 100
    ''' and Value 0, and a Value outside that range throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents StatusProgressBar As ToolStripProgressBar = New ToolStripProgressBar
    Friend WithEvents StatusProgressLabel As ToolStripLabel = New ToolStripLabel
    ''' <summary>
    ''' A split button raises ButtonClick for its button face and DropDownItemClicked for items
    ''' chosen from its drop-down, so the two actions are handled separately.
    ''' </summary>
    Friend WithEvents StatusConnect As New System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents StatusConnectWarning As New System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusVolumeSelect As New System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusVolumeUp As New System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusVolumeDown As New System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusMute As New System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Two separator objects are needed because a ToolStripItem belongs to one owner at a time.
    ''' Adding the same separator in a second place would move it there instead of copying it.
    ''' </summary>
    Friend WithEvents StatusMuteSeparator1 As New System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusMuteSeparator2 As New System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusForward As New System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusProfile As New System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusInfo As New System.Windows.Forms.ToolStripButton

#End Region

#Region "Timer for VolumeRuler Dialog"

    Friend WithEvents timerVolumeRuler As New System.Windows.Forms.Timer

#End Region

#Region "Header-Logo"

    ''' <summary>
    ''' Public and WithEvents. Other classes can swap in a new control, and doing so moves this
    ''' form's Handles bindings from the old control to the new one.
    ''' </summary>
    Public WithEvents LogoLabel As New System.Windows.Forms.Label
    Public WithEvents LogoWelralin As New System.Windows.Forms.PictureBox
    Public WithEvents LabelToMeasure As New System.Windows.Forms.Label


#End Region

#Region "Power Dialer Panel"

    ''' <summary>
    ''' The Power Dialer parts are created detached here and appear only after being placed into a
    ''' parent such as PowerDialerPanel.
    ''' </summary>
    Friend WithEvents PowerDialerToolStrip1 As New clsToolStripEx
    Friend WithEvents HeaderPowerDialer As New clsHeaderTemplate
    ''' <summary>
    ''' AllowUserToAddRows defaults to True. Once columns exist, an unbound grid shows a trailing
    ''' blank row that Rows.Count includes, so two data rows give a Count of 3 unless the property
    ''' is turned off.
    ''' </summary>
    Friend WithEvents PowerDialerGridView As New DataGridView
    Friend WithEvents PowerDialerHeaderTrunkAccessCode As New System.Windows.Forms.Label
    Friend WithEvents PowerDialerPanel As New Panel

    Public WithEvents ContextMenuPowerDialer As New ContextMenuStrip
    ''' <summary>
    ''' Dim at class level means Private, unlike the Friend and Public fields around it. Only code
    ''' in MainForm can reach these six filter labels.
    ''' </summary>
    Dim WithEvents PowerDialer_All As New ToolStripLabel
    Dim WithEvents PowerDialer_New As New ToolStripLabel
    Dim WithEvents PowerDialer_InProgress As New ToolStripLabel
    Dim WithEvents PowerDialer_Blocked As New ToolStripLabel
    Dim WithEvents PowerDialer_Done As New ToolStripLabel
    Dim WithEvents PowerDialer_Failed As New ToolStripLabel

    Friend WithEvents PowerDialerNoteTextBox As New TextBox

    Friend WithEvents PowerDialerNoteClose As New CustomPanelControl.CustomPanel

    Friend WithEvents PowerDialerToolStrip_Start As New System.Windows.Forms.ToolStripButton
    Friend WithEvents PowerDialerToolStrip_Stop As New System.Windows.Forms.ToolStripButton
    Friend WithEvents PowerDialerToolStrip_Properties As New System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Has the same 0 to 100 default range as the status bar's progress bar. Code that sets Value
    ''' from counts must scale them into that range or widen Maximum first.
    ''' </summary>
    Friend WithEvents PowerDialerProgressBar As New ToolStripProgressBar

#End Region

#Region "Communication"

#End Region 'FromPart1 - Communication

#Region "CommunicationPhone"

    Friend WithEvents CommToolStrip1 As New clsToolStripEx
    Friend WithEvents CommStrip1Function As New System.Windows.Forms.ToolStripDropDownButton

    Public WithEvents CommTabPages As New TabPages.PageCollection
    Friend WithEvents CommPhoneVideo As New CustomPanelControl.CustomPanel

    Public WithEvents DisplayUserData As New UserDataDisplay
    Public WithEvents PhoneVideoPanelList As New ControlList

    'SMS-Text RichTextBox with the own Border:
    Friend WithEvents PhoneRichtTextTo As New RichTextBox
    Friend WithEvents PhoneInstantMessage As New UserInstantMessage
    Friend WithEvents PhoneSMSLabel As New Label
    Friend WithEvents PhoneSMSTextBorder As New Label
    Friend WithEvents PhoneSMSText As New RTFwithownBorder
    Friend WithEvents PhoneConnect As New Button

#End Region 'FromPart1 - CommunicationPhone

#Region "CommunicationNew"

    Friend WithEvents PhoneNewCombo As New clsComboIcon
    Friend WithEvents PhoneNewToolStrip As New clsToolStripEx

    ''' <summary>
    ''' These four items start blank and show in this menu only after they are added to its Items
    ''' collection.
    ''' </summary>
    Friend WithEvents ContextMenuNewPhoneTo As New ContextMenuStrip
    Friend WithEvents CutToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As New ToolStripMenuItem


#End Region 'FromPart1 - CommunicationNew

#Region "Communication-NewPhone"

    Friend WithEvents HeaderNewCommunication As New clsHeaderTemplate

    Dim WithEvents NewUMTSI_Record_Timer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - CommunicationNew-Phone

#Region "PhoneControlToolStrip"

    ''' <summary>
    ''' One of three parallel sets of call-control items, next to Toolbar_Strip1* and Comm_Strip1*.
    ''' A ToolStripItem has one owner, so each place a command appears needs its own object, and
    ''' enabling or hiding one set leaves the other two as they were.
    ''' </summary>
    Friend WithEvents PhoneControlToolStrip_Up As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Down As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Transfer As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Ready As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Clerical As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Pause As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_SendSMS As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_SendUM As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_SendIM As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_DeleteIM As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Mailbox As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_MSUDial As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_MSUAnswer As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_MSUTransfer As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Hold As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Deflect As New System.Windows.Forms.ToolStripButton
    Friend WithEvents PhoneControlToolStrip_DTMF As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Conference As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Pickup As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Callback As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Campon As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Intrusion As New ToolStripButton
    Friend WithEvents PhoneControlToolStrip_Recording As New ToolStripButton


#End Region 'FromPart1 - PhoneControlToolStrip

#Region "Journal"

    ''' <summary>
    ''' Dock is set to Fill at construction, so the panel takes whatever space the parent's other
    ''' docked children leave. Those siblings are laid out in reverse z-order, which means the order
    ''' they are added changes the result.
    ''' </summary>
    Public WithEvents JournalPanel1 As New Panel With {.Dock = DockStyle.Fill}
    Public WithEvents JournalPanel2 As New Panel
    ''' <summary>
    ''' Not WithEvents, so no Handles clause can bind to its events, and any handler must be
    ''' attached with AddHandler.
    ''' </summary>
    Public HeaderJournal As New clsHeaderTemplate
    Public WithEvents JournalView As New ListView
    ''' <summary>
    ''' Journal entries are held by both a ListView and a DataGridView. Each control keeps its own
    ''' rows and selection, so changes made to one do not show in the other.
    ''' </summary>
    Public WithEvents JournalGridView As New DataGridView
    Public WithEvents ContextMenuAddToPhonebook As New ContextMenuStrip

#End Region 'FromPart1 - Journal

#Region "Buddylist"

    '*** Parts from the MainForm.vb are moved here: Buddylist-Events
    '***********************************************

    Public WithEvents BuddyTreeView As New TreeView 'layout_panel
    Public WithEvents BuddyFieldLayout As New TableLayoutPanel
    ''' <summary>
    ''' A TreeNode may sit in only one tree or under only one parent at a time. Adding this node to
    ''' a second collection without first removing it throws ArgumentException.
    ''' </summary>
    Public BuddyGroupNode As New TreeNode

    'Cell[Call-State] is not yet part of BuddyFieldlayout

    Public WithEvents CellPanelList As New ControlList

    'Not used any more, will be combined in combined state icons

    Public WithEvents CellPicCallState As New ControlList
    Public WithEvents CellPicInfo As New ControlList
    Public WithEvents CellPicDiversion As New ControlList
    Public WithEvents CellPicCalendar As New ControlList

    '*** Split Buddy-Field in two columns

    Public WithEvents CellCheckACD As New ControlList
    Public WithEvents CellPicLogged As New ControlList

    '*** Split Buddy-Field in two columns

    Public WithEvents Buddy_Resize_timer As New System.Windows.Forms.Timer

#End Region 'FromPart1 - Buddylist

#Region "PhonebookTabPages"

    Public WithEvents PhonebookTo As New Label
    ''' <summary>
    ''' Declared without As, so the field's type is Object, because type inference applies to local
    ''' variables, not fields. It starts as a bare Object rather than Nothing, so an Is Nothing test
    ''' on it is False until it is reassigned.
    ''' </summary>
    Public PhonebookToResultObject = New Object
    ''' <summary>
    ''' Fill-docked like JournalPanel1, and it has the same dependence on the z-order of its
    ''' siblings.
    ''' </summary>
    Public WithEvents PhonebookPanel1 As New Panel With {.Dock = DockStyle.Fill}
    Public WithEvents PhonebookTabPages As New TabPages.PageCollection

#End Region 'FromPart1 - PhonebookTabPages

#Region "PhonebookEdit"

    '*** Phonebook Edit context menus
    Public PhonebookPanel2Edit As New Panel
    Public WithEvents PhonebookMessageStripButton As New ToolStripButton

    Public WithEvents Phonebook_resolve_timer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' A third UserDataDisplay, next to DisplayUserData and Diversion_UserData. A control has only
    ''' one parent, so each view that shows user data gets its own object and its own contents.
    ''' </summary>
    Public WithEvents UserDataEdit As New UserDataDisplay
    Public PhonebookEdit As New AllPhoneBooks.strucPhonebook
    Public WithEvents PhonebookEditClose As New CustomPanelControl.CustomPanel

    Public WithEvents PhonebookEditToolStrip As New clsToolStripEx
    Public WithEvents PhonebookEditButtonAdd As New ToolStripButton
    Public WithEvents PhonebookEditButtonSaveClose As New ToolStripButton
    Public WithEvents PhonebookEditButtonRemove As New ToolStripButton
    Public WithEvents PhonebookEditButtonClose As New ToolStripButton
    Public WithEvents PhonebookEditButtonAddBuddy As New ToolStripButton

#End Region

#Region "Feature Diversion"

    Public WithEvents FeaturePanel1 As New Panel

    Public WithEvents FeatureDiversionPanel As New Panel
    Public WithEvents FeatureDiversionPanel2 As New Panel
    Public WithEvents FeatureDiversionLayout As New TableLayoutPanel
    ''' <summary>
    ''' Like HeaderJournal and HeaderInfo, this is a plain field, so it can only be wired to
    ''' handlers through AddHandler.
    ''' </summary>
    Public HeaderDiversion As New clsHeaderTemplate

#End Region 'FromPart1 - Feature Diversion

#Region "Feature-Info"

    Public WithEvents FeatureInfoPanel As New Panel
    Public HeaderInfo As New clsHeaderTemplate

#End Region 'FromPart1 - Feature-Info

#Region "Feature-Edit"

    '*** Info & Profile (in future dynamic fields)
    Public WithEvents FeatureProfilePanel As New Panel

    Public WithEvents FeatureEditToolStrip As New clsToolStripEx
    Public WithEvents FeatureEditButtonEdit As New ToolStripButton
    Public WithEvents FeatureEditButtonSaveClose As New ToolStripButton
    Public WithEvents FeatureEditButtonClose As New ToolStripButton

    ''' <summary>
    ''' A separate strip for diversion editing with its own Apply and Close buttons, so it can be
    ''' shown or hidden apart from FeatureEditToolStrip.
    ''' </summary>
    Public WithEvents FeatureDiversionEditToolStrip As New clsToolStripEx
    Public WithEvents FeatureDiversionEditButtonApply As New ToolStripButton
    Public WithEvents FeatureDiversionEditButtonClose As New ToolStripButton

#End Region 'FromPart1 - Feature-Edit

#Region "Info: GroupBox PreDefinedInfo"

    Public WithEvents Info_grpPredefinedInfo As New System.Windows.Forms.GroupBox
    ''' <summary>
    ''' DateTimePicker.Value defaults to the date and time when the control was created. Until code
    ''' sets it, that value reflects when the form was built, not when the user opened this group.
    ''' </summary>
    Friend WithEvents Info_DateTimePicker1 As New System.Windows.Forms.DateTimePicker
    Friend WithEvents Info_FreeMessage As New System.Windows.Forms.TextBox
    Friend WithEvents Info_chkPredef As New System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The eight radio buttons have AutoCheck on by default. They clear one another only when they
    ''' share the same parent container, so all eight must be added to the same group box for one
    ''' choice to exclude the others.
    ''' </summary>
    Friend WithEvents Info_radPredef8 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef7 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef6 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef5 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef4 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef3 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_radPredef2 As New System.Windows.Forms.RadioButton
    Public WithEvents Info_radPredef1 As New System.Windows.Forms.RadioButton
    Friend WithEvents Info_lblDateTime As New System.Windows.Forms.Label

#End Region 'FromPart1 - Info: GroupBox PreDefinedInfo

#Region "Communication: GroupBox MessageToWindow"


    '*** GroupBox: MessageToWindow

    '*** Message Panel with TwoDocumentview


    Friend WithEvents MessageToolStrip1 As New clsToolStripEx
    Public WithEvents MessageJournalStripButton As New ToolStripButton
    Public WithEvents MessageEditStripButton As New ToolStripButton

    'Standard-Panel

    Friend WithEvents MessageRichText As New RichTextBox
    Friend WithEvents MessageTextInput As New TextBox
    Friend WithEvents MessageLabelInput As New Label
    Friend WithEvents MessageSendButton As New Button

#End Region 'FromPart1 - Communication: GroupBox MessageToWindow

    Friend WithEvents Test_timer1 As New System.Windows.Forms.Timer

#Region "Start-up-Timer"

    ''' <summary>
    ''' This is a System.Timers.Timer, unlike the Forms timers here. Its Elapsed event runs on a
    ''' thread-pool thread unless SynchronizingObject is set, and with AutoReset True it keeps
    ''' firing every Interval (100 ms by default) once it is enabled.
    ''' </summary>
    Dim WithEvents StartupForm_timer As New System.Timers.Timer

#End Region 'FromPart1 - Start-up-Timer

#Region "WINDOWS-BUTTONS"

    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMinimize As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMaximize As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsCloseVideo As New CustomPanelControl.CustomPanel

#End Region 'FromPart1 - WINDOWS-BUTTONS

#Region "Helplist"

    '*** Error with ContextMenuStrip
    Public WithEvents ContextMenuSystemTray As New ContextMenu

    ''' <summary>
    ''' These are classic MenuItem objects for the ContextMenu above, not ToolStrip items, so they
    ''' raise Click through the older menu model and have no Image property.
    ''' </summary>
    Public WithEvents Tray_Exit As New MenuItem
    ''' <summary>
    ''' Only Tray_Dial and Tray_NewCommunication are given a Name. Among the tray items, code that
    ''' looks up or compares items by Name can find only these two.
    ''' </summary>
    Public WithEvents Tray_Dial As New MenuItem With {.Name = "Tray_Dial"}
    Public WithEvents Tray_NewCommunication As New MenuItem With {.Name = "Tray_NewCommunication"}
    Public WithEvents Tray_ViewBackStage As New MenuItem
    Public WithEvents Tray_ViewBuddies As New MenuItem

    Public WithEvents ContextMenuStripHelp As New ContextMenuStrip
    Friend WithEvents Help_Help As New ToolStripMenuItem
    Friend WithEvents Help_HelpOnline As New ToolStripMenuItem
    Friend WithEvents Help_QuickReferenceGuide As New ToolStripMenuItem
    Friend WithEvents Help_Trace As New ToolStripMenuItem
    Friend WithEvents Help_About As New ToolStripMenuItem

#End Region 'FromPart1 - Helplist

#Region "View_IntegratedWindows"

    Public WithEvents View_IntegratedWindows As New ToolStripMenuItem

    ''' <summary>
    ''' This set mirrors the call commands of PhoneControlToolStrip as menu items. The
    ''' object-per-owner rule applies, so these cannot be shared with Comm_Strip1*.
    ''' </summary>
    Friend WithEvents Toolbar_Strip1MSUDial As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1MSUAnswer As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1MSUTransfer As New ToolStripMenuItem
    ''' <summary>
    ''' Private, like the SendSMS and SendUM items below, while most of its siblings are Friend and
    ''' visible to the rest of the assembly.
    ''' </summary>
    Dim WithEvents Toolbar_Strip1MSUSeparator As New ToolStripSeparator
    Friend WithEvents Toolbar_Strip1Hold As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Deflect As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1DTMF As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Conference As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Pickup As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Callback As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Campon As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Intrusion As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Recording As New ToolStripMenuItem
    Dim WithEvents Toolbar_Strip1SendSMS As New ToolStripMenuItem
    Dim WithEvents Toolbar_Strip1SendUM As New ToolStripMenuItem
    Friend WithEvents Toolbar_Strip1Mailbox As New ToolStripMenuItem

    Friend WithEvents View_IntegrateBuddy As New ToolStripMenuItem
    Friend WithEvents View_IntegrateVideo As New ToolStripMenuItem
    Friend WithEvents View_IntegratePowerDialer As New ToolStripMenuItem
    Dim WithEvents View_IntegrateNothing As New ToolStripMenuItem

#End Region 'FromPart1 - View_IntegratedWindows

#Region "ToolStripSplitButtonSearch"

    ''' <summary>
    ''' Has no effect until it is assigned to a control's AutoCompleteCustomSource while that
    ''' control's AutoCompleteSource is CustomSource. One collection can feed several controls at
    ''' once.
    ''' </summary>
    Public ToolStripSplitButtonSearchFixedAutoComplete As New AutoCompleteStringCollection()

    Public WithEvents ToolStripSplitButtonCommunicationNew As New ToolStripSplitButton


#End Region 'FromPart1 - ToolStripSplitButtonSearch

#Region "CommunicationNew"

    Friend WithEvents PanelCommunicationNew As New Panel

    Friend WithEvents ContextMenuStripFunction1 As New ContextMenuStrip
    ''' <summary>
    ''' Matches the Toolbar_Strip1* set entry for entry and adds Up, Down and Transfer, so changes
    ''' to one menu's commands have to be repeated in the other.
    ''' </summary>
    Friend WithEvents Comm_Strip1MSUDial As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1MSUAnswer As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1MSUTransfer As New ToolStripMenuItem
    Dim WithEvents Comm_Strip1MSUSeparator As New ToolStripSeparator
    Friend WithEvents Comm_Strip1Hold As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Deflect As New ToolStripMenuItem
    ''' <summary>
    ''' These three exist in this menu and in PhoneControlToolStrip but have no counterpart among
    ''' the Toolbar_Strip1* items.
    ''' </summary>
    Friend WithEvents Comm_Strip1Up As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Down As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Transfer As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1DTMF As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Conference As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Pickup As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Callback As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Campon As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Intrusion As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Recording As New ToolStripMenuItem
    Dim WithEvents Comm_Strip1SendSMS As New ToolStripMenuItem
    Dim WithEvents Comm_Strip1SendUM As New ToolStripMenuItem
    Friend WithEvents Comm_Strip1Mailbox As New ToolStripMenuItem

#End Region 'FromPart1 - CommunicationNew

#Region "Phonebook Context Menu"

    Friend WithEvents ContextMenuStripPhonebook As New ContextMenuStrip
    ''' <summary>
    ''' The two leading entries are ToolStripMenuItems declared Private, so only this form can set
    ''' their text or reach them.
    ''' </summary>
    Dim WithEvents Phonebook_Label1 As New ToolStripMenuItem
    Dim WithEvents Phonebook_Label2 As New ToolStripMenuItem
    Dim WithEvents Phonebook_Label1Separator As New ToolStripSeparator
    Friend WithEvents Phonebook_AddEntry As New ToolStripMenuItem
    Friend WithEvents Phonebook_EditEntry As New ToolStripMenuItem
    Friend WithEvents Phonebook_DeleteEntry As New ToolStripMenuItem
    Friend WithEvents Phonebook_ShowEntry As New ToolStripMenuItem
    Friend WithEvents Phonebook_Synchronize As New ToolStripMenuItem
    Friend WithEvents Phonebook_Dial As New ToolStripMenuItem
    Dim WithEvents Phonebook_Email As New ToolStripMenuItem
    Friend WithEvents Phonebook_SMS As New ToolStripMenuItem
    Friend WithEvents Phonebook_CopyMove As New ToolStripMenuItem
    Friend WithEvents Phonebook_Copy As New ToolStripMenuItem
    Friend WithEvents Phonebook_Move As New ToolStripMenuItem
    Friend WithEvents Phonebook_Properties As New ToolStripMenuItem


#End Region 'FromPart1 - Phonebook Context Menu

#Region "Journal Context Menu"

    Friend WithEvents ContextMenuStripJournal As New ContextMenuStrip

    Friend WithEvents CMS_Journal_Dial As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_NewCommunication As New ToolStripMenuItem  'NEW: Before it was Neue Rufnummer

    Dim WithEvents CMS_Journal_MessDial As New ToolStripMenuItem   'Will be visible for ANS-Phones
    Dim WithEvents CMS_Journal_MessResend As New ToolStripMenuItem 'In future this will create a new message with data from this one
    Dim WithEvents CMS_Journal_MessReply As New ToolStripMenuItem
    Dim WithEvents CMS_Journal_Separator0 As New ToolStripSeparator

    Friend WithEvents CMS_Journal_FaxShow As New ToolStripMenuItem ' Yet not any Context-Menu
    Friend WithEvents CMS_Journal_FaxSave As New ToolStripMenuItem
    Dim WithEvents CMS_Journal_Separator1 As New ToolStripSeparator

    Friend WithEvents CMS_Journal_VoicePlay As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_VoiceStop As New ToolStripMenuItem ' Only visible on active playing
    Dim WithEvents CMS_Journal_Separator2 As New ToolStripSeparator
    Friend WithEvents CMS_Journal_VoicePlaySelect1 As New ToolStripMenuItem ' Only visible on active playing
    Friend WithEvents CMS_Journal_VoicePlaySelect2 As New ToolStripMenuItem ' Only visible on active playing
    Friend WithEvents CMS_Journal_VoicePlaySelect3 As New ToolStripMenuItem ' Only visible on active playing
    Dim WithEvents CMS_Journal_Separator3 As New ToolStripSeparator

    Friend WithEvents CMS_Journal_Copy As New ToolStripMenuItem ' Only visible on context-clicked
    Dim WithEvents CMS_Journal_Copy_Name As New ToolStripMenuItem
    Dim WithEvents CMS_Journal_Copy_Number As New ToolStripMenuItem

    Friend WithEvents CMS_Journal_Export As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_Export_File As New ToolStripMenuItem    'New
    Friend WithEvents CMS_Journal_Export_Excel As New ToolStripMenuItem

    Friend WithEvents CMS_Journal_Filter As New ToolStripMenuItem
    ''' <summary>
    ''' CheckOnClick defaults to False on ToolStripMenuItem. Clicking a filter item does not toggle
    ''' its Checked state unless that property is set or the handler flips it.
    ''' </summary>
    Friend WithEvents CMS_Journal_Filter_CallIn As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_Filter_CallOut As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_Filter_CallIntern As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_Filter_CallExtern As New ToolStripMenuItem
    Dim WithEvents CMS_Journal_Separator4 As New ToolStripSeparator

    Friend WithEvents CMS_Journal_Delete As New ToolStripMenuItem
    Friend WithEvents CMS_Journal_DeleteAll As New ToolStripMenuItem
    Dim WithEvents CMS_Journal_Separator5 As New ToolStripSeparator

#End Region 'FromPart1 - Journal Context Menu

#Region "Diversion"

    Friend WithEvents Diversion_Select As New System.Windows.Forms.Button
    Friend WithEvents Diversion_txtTarget As New System.Windows.Forms.TextBox
    Friend WithEvents Diversion_lblDiversionTarget As New System.Windows.Forms.Label
    Friend WithEvents Diversion_UserData As New UserDataDisplay
    ''' <summary>
    ''' CheckBox starts unchecked with ThreeState False, so each diversion option reads only Checked
    ''' or Unchecked until a caller changes ThreeState.
    ''' </summary>
    Friend WithEvents Diversion_chkDirect As New System.Windows.Forms.CheckBox
    Friend WithEvents Diversion_grpDiversion As New System.Windows.Forms.GroupBox
    Friend WithEvents lbl_DiversionDirect As New System.Windows.Forms.Label
    Friend WithEvents lbl_DiversionOnBusy As New System.Windows.Forms.Label
    Friend WithEvents Diversion_chkBusyExtern As New System.Windows.Forms.CheckBox
    Friend WithEvents Diversion_chkBusyIntern As New System.Windows.Forms.CheckBox
    Friend WithEvents lbl_DiversionNoAnwser As New System.Windows.Forms.Label
    Friend WithEvents Diversion_chkNoAnswerExtern As New System.Windows.Forms.CheckBox
    Friend WithEvents Diversion_chkNoAnswerIntern As New System.Windows.Forms.CheckBox

#End Region

#Region "InfoBS"

    Friend WithEvents InfoBS_TabControl As New System.Windows.Forms.TabControl
    ''' <summary>
    ''' A TabPage shows only after it is added to InfoBS_TabControl.TabPages, and the tabs appear in
    ''' the order they are added.
    ''' </summary>
    Friend WithEvents PresenceInfoTab As New System.Windows.Forms.TabPage
    Friend WithEvents BSInfoTab As New System.Windows.Forms.TabPage
    Friend WithEvents InfoBS_chkPopUp As New System.Windows.Forms.CheckBox
    Friend WithEvents InfoBS_grpPreferredCommunication As New System.Windows.Forms.GroupBox
    Friend WithEvents InfoBS_chkEmailTo As New System.Windows.Forms.CheckBox
    Friend WithEvents InfoBS_chkSMSTo As New System.Windows.Forms.CheckBox
    Friend WithEvents InfoBS_chkCallMeOn As New System.Windows.Forms.CheckBox
    Friend WithEvents InfoBS_txtEmailTo As New System.Windows.Forms.TextBox
    Friend WithEvents InfoBS_txtSMSTo As New System.Windows.Forms.TextBox
    Friend WithEvents InfoBS_txtCallMeOn As New System.Windows.Forms.TextBox
    Friend WithEvents InfoBS_txtInfoBS As New System.Windows.Forms.TextBox
    Friend WithEvents InfoBS_chkShowInfo As New System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The four LinkLabels raise LinkClicked, not only Click, when their link area is activated.
    ''' </summary>
    Friend WithEvents InfoBS_llblEmailTo As New System.Windows.Forms.LinkLabel
    Friend WithEvents InfoBS_llblSMSTo As New System.Windows.Forms.LinkLabel
    Friend WithEvents InfoBS_llblCallMeOn As New System.Windows.Forms.LinkLabel
    Friend WithEvents InfoBS_llblInfoBS As New System.Windows.Forms.LinkLabel

#End Region

#Region "Search Context Menu"

    Friend WithEvents ContextMenuSearch As New ContextMenuStrip
    ''' <summary>
    ''' These search options are menu items, so with CheckOnClick at its default of False, each
    ''' click leaves Checked as it was unless the item is set up to toggle or its handler does it.
    ''' </summary>
    Friend WithEvents Search_InString As New ToolStripMenuItem
    Friend WithEvents Search_MatchCase As New ToolStripMenuItem
    Friend WithEvents Search_Immediate As New ToolStripMenuItem
    Friend WithEvents Search_BestMatch As New ToolStripMenuItem

#End Region

#End Region 'FromPartCommon  



#Region "Buddylist"

    '*** Context Menu management for BuddyTreeView

    Dim WithEvents ContextMenuStripBuddylist As New ContextMenuStrip

    ''' <summary>
    ''' A label and separator at the head of the buddy menu. Being Private, they can be changed only
    ''' by MainForm code.
    ''' </summary>
    Dim WithEvents Buddylist_BuddyLabel As New ToolStripLabel
    Dim WithEvents Buddylist_BuddyLabelSeparator As New ToolStripSeparator

    Friend WithEvents Buddylist_AddGroup As New ToolStripMenuItem     'In BuddylinstLabelSeparator
    Friend WithEvents Buddylist_EditEntry As New ToolStripMenuItem
    Friend WithEvents Buddylist_RenameGroup As New ToolStripMenuItem
    Friend WithEvents Buddylist_DeleteEntry As New ToolStripMenuItem


    Friend WithEvents Buddylist_Dial As New ToolStripMenuItem
    Friend WithEvents Buddylist_Pickup As New ToolStripMenuItem
    Friend WithEvents Buddylist_DeflectFrom As New ToolStripMenuItem ' This Buddy will be deflected to another selected device
    Friend WithEvents Buddylist_DeflectTo As New ToolStripMenuItem
    Friend WithEvents Buddylist_SMSTo As New ToolStripMenuItem
    Friend WithEvents Buddylist_Diversion As New ToolStripMenuItem

    Friend WithEvents Buddylist_Info As New ToolStripMenuItem
    Friend WithEvents Buddylist_OLCalendar As New ToolStripMenuItem
    Friend WithEvents Buddylist_OLContact As New ToolStripMenuItem
    Dim WithEvents Buddylist_Email As New ToolStripMenuItem
    Friend WithEvents Buddylist_Communications As New ToolStripMenuItem
    Friend WithEvents Buddylist_PopUp As New ToolStripMenuItem

    ''' <summary>
    ''' Public and starts False. Other classes read whatever value it held when the menu was last
    ''' prepared, so a stale value stays until it is written again.
    ''' </summary>
    Public BuddyContextisagroup As Boolean = False

#End Region 'FromPartBuddyList - Buddylist

#Region "Designer Components"

#End Region

    ''' <summary>
    ''' A class with its own Sub New must call InitializeComponent itself. By the time this body
    ''' runs, every field initializer above has already created its object.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, so the designer-created controls already exist when the
        ' context menus are built.
        ContextMenus_Create()
        ' Any exception from reading modApplication.MyIcon or assigning Icon is swallowed, and the
        ' form then keeps the icon it already had from the designer or the default.
        Try
            Icon = modApplication.MyIcon
        Catch ex As Exception
        End Try
    End Sub

End Class
