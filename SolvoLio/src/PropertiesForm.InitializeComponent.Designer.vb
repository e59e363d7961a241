' PropertiesForm's InitializeComponent (the designer pieces PropertiesForm.Designer.vb, .2-.11 hold only
' the control fields). Plain layout: one panel per tree page, docked to fill SplitContainer1.Panel2, its
' group boxes in a column. Texts the language table sets at run time (modResourceLoad.load_PropertiesWindow)
' are not repeated here; the texts below are those the code never sets. Combo lists filled by the code are
' left empty. Every control gets its Name, since the code looks some up by name.
Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNodeLanguage As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Language")
        Dim TreeNodeMailbox As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mailbox")
        Dim TreeNodePhone As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Phone", New System.Windows.Forms.TreeNode() {TreeNodeMailbox})
        Dim TreeNodeBuddy As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Buddies")
        Dim TreeNodePhonebook As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Phonebook")
        Dim TreeNodeNumberingplan As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Numbering plan")
        Dim TreeNodeIpphone As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("IP Phone")
        Dim TreeNodeSms As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SMS")
        Dim TreeNodePassword As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Password")
        Dim TreeNodeProfile As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Profiles")
        Dim TreeNodePresenceinfo As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Presence info")
        Dim TreeNodeApplication As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Applications")
        Dim TreeNodePowerdialer As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Power dialer")
        Dim TreeNodeColor As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Color")
        Dim TreeNodeH323 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("H.323")
        Dim TreeNodeSip As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SIP")
        Dim TreeNodeCommunication As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Communication", New System.Windows.Forms.TreeNode() {TreeNodeH323, TreeNodeSip})
        Dim TreeNodeUpdate As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Update")
        Dim TreeNodeOthers As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Others")
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Panel_Bottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Panel_Language = New System.Windows.Forms.Panel()
        Me.Language_grpLanguage = New System.Windows.Forms.GroupBox()
        Me.Language_Rad0 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad1 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad2 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad3 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad4 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad5 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad6 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad7 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad8 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad9 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad10 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad11 = New System.Windows.Forms.RadioButton()
        Me.Language_Rad12 = New System.Windows.Forms.RadioButton()
        Me.Language_llMore = New System.Windows.Forms.LinkLabel()
        Me.Panel_Phone = New System.Windows.Forms.Panel()
        Me.Phone_grpAudio = New System.Windows.Forms.GroupBox()
        Me.Phone_lblInternal = New System.Windows.Forms.Label()
        Me.Phone_cboAudioIntern = New System.Windows.Forms.ComboBox()
        Me.Phone_cmdInternTest = New System.Windows.Forms.Button()
        Me.Phone_lblExternal = New System.Windows.Forms.Label()
        Me.Phone_cboAudioExtern = New System.Windows.Forms.ComboBox()
        Me.Phone_cmdExternTest = New System.Windows.Forms.Button()
        Me.Phone_lblLoop = New System.Windows.Forms.Label()
        Me.Phone_cboLoop = New System.Windows.Forms.ComboBox()
        Me.Phone_cmdAudioAdvanced = New System.Windows.Forms.Button()
        Me.Phone_grpAction = New System.Windows.Forms.GroupBox()
        Me.Phone_lblCallArrives = New System.Windows.Forms.Label()
        Me.Phone_cboCallArrives = New System.Windows.Forms.ComboBox()
        Me.Phone_lblCallClears = New System.Windows.Forms.Label()
        Me.Phone_cboCallClears = New System.Windows.Forms.ComboBox()
        Me.Phone_grpHotkey = New System.Windows.Forms.GroupBox()
        Me.Phone_lblHotkeyDial = New System.Windows.Forms.Label()
        Me.Phone_cboHotkeyDial = New System.Windows.Forms.ComboBox()
        Me.Phone_lblHotkeyAnswer = New System.Windows.Forms.Label()
        Me.Phone_cboHotkeyAnswer = New System.Windows.Forms.ComboBox()
        Me.Phone_lblHotkeyTransfer = New System.Windows.Forms.Label()
        Me.Phone_cboHotkeyTransfer = New System.Windows.Forms.ComboBox()
        Me.Phone_grpFlag = New System.Windows.Forms.GroupBox()
        Me.Phone_cboFlag = New System.Windows.Forms.ComboBox()
        Me.Phone_grpClose = New System.Windows.Forms.GroupBox()
        Me.Phone_cboClose = New System.Windows.Forms.ComboBox()
        Me.Phone_grpACD = New System.Windows.Forms.GroupBox()
        Me.Phone_chkACDPin = New System.Windows.Forms.CheckBox()
        Me.Phone_txtACDPin = New System.Windows.Forms.TextBox()
        Me.Phone_grpEmail = New System.Windows.Forms.GroupBox()
        Me.Phone_chkEmailMissed = New System.Windows.Forms.CheckBox()
        Me.Phone_txtEmail = New System.Windows.Forms.TextBox()
        Me.Phone_grpOther = New System.Windows.Forms.GroupBox()
        Me.Phone_lblDoubleClick = New System.Windows.Forms.Label()
        Me.Phone_cboDoubleClick = New System.Windows.Forms.ComboBox()
        Me.Phone_chkAutoSelectCommunication = New System.Windows.Forms.CheckBox()
        Me.Panel_Mailbox = New System.Windows.Forms.Panel()
        Me.Mailbox_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.Mailbox_chkUsed = New System.Windows.Forms.CheckBox()
        Me.Mailbox_lblType = New System.Windows.Forms.Label()
        Me.Mailbox_cboType = New System.Windows.Forms.ComboBox()
        Me.Mailbox_lblNumber = New System.Windows.Forms.Label()
        Me.Mailbox_txtNumber = New System.Windows.Forms.TextBox()
        Me.Mailbox_lblAuthority = New System.Windows.Forms.Label()
        Me.Mailbox_txtAuthority = New System.Windows.Forms.TextBox()
        Me.Mailbox_lblGreetings = New System.Windows.Forms.Label()
        Me.Mailbox_cboGreetings = New System.Windows.Forms.ComboBox()
        Me.Mailbox_grpUMServer = New System.Windows.Forms.GroupBox()
        Me.Mailbox_lblUMServer = New System.Windows.Forms.Label()
        Me.Mailbox_cboUMServer = New System.Windows.Forms.ComboBox()
        Me.Mailbox_cmdDetectUMServer = New System.Windows.Forms.Button()
        Me.Mailbox_lblFAXServer = New System.Windows.Forms.Label()
        Me.Mailbox_cboFax = New System.Windows.Forms.ComboBox()
        Me.Panel_Buddy = New System.Windows.Forms.Panel()
        Me.Buddy_tab = New System.Windows.Forms.TabControl()
        Me.Buddy_tabPage1 = New System.Windows.Forms.TabPage()
        Me.Buddy_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.Buddy_chkOnTop = New System.Windows.Forms.CheckBox()
        Me.Buddy_lblRows = New System.Windows.Forms.Label()
        Me.Buddy_cboRow = New System.Windows.Forms.ComboBox()
        Me.Buddy_lblCols = New System.Windows.Forms.Label()
        Me.Buddy_cboCol = New System.Windows.Forms.ComboBox()
        Me.Buddy_lblDocked = New System.Windows.Forms.Label()
        Me.Buddy_cboDocked = New System.Windows.Forms.ComboBox()
        Me.Buddy_GridGeneral = New System.Windows.Forms.DataGridView()
        Me.Buddy_lblPasswordProtected = New System.Windows.Forms.Label()
        Me.Buddy_cmdAllow = New System.Windows.Forms.Button()
        Me.Buddy_tabPage2 = New System.Windows.Forms.TabPage()
        Me.Buddy_grpColor = New System.Windows.Forms.GroupBox()
        Me.Buddy_lblGeneral = New System.Windows.Forms.Label()
        Me.Buddy_chkUseColor = New System.Windows.Forms.CheckBox()
        Me.Buddy_lblCellStyle = New System.Windows.Forms.Label()
        Me.Buddy_chkUseIcon = New System.Windows.Forms.CheckBox()
        Me.Buddy_CustomPanel = New CustomPanelControl.CustomPanel()
        Me.Buddy_picDiversion = New System.Windows.Forms.PictureBox()
        Me.Buddy_picInfo = New System.Windows.Forms.PictureBox()
        Me.Buddy_picCalendar = New System.Windows.Forms.PictureBox()
        Me.Buddy_picLoggedOn = New System.Windows.Forms.PictureBox()
        Me.Buddy_picSample = New System.Windows.Forms.PictureBox()
        Me.Buddy_picSamplePhoto = New System.Windows.Forms.PictureBox()
        Me.Buddy_cmdTextFont = New System.Windows.Forms.Button()
        Me.Buddy_cmdTextColor = New System.Windows.Forms.Button()
        Me.Buddy_lblText = New System.Windows.Forms.Label()
        Me.Buddy_cboText = New System.Windows.Forms.ComboBox()
        Me.Buddy_lblPhoto = New System.Windows.Forms.Label()
        Me.Buddy_cboPhoto = New System.Windows.Forms.ComboBox()
        Me.Buddy_lblState = New System.Windows.Forms.Label()
        Me.Buddy_cboState = New System.Windows.Forms.ComboBox()
        Me.Buddy_lstviewColor = New System.Windows.Forms.ListView()
        Me.Buddy_lblDeviceState = New System.Windows.Forms.Label()
        Me.Buddy_cmdColor = New System.Windows.Forms.Button()
        Me.Buddy_cmdIcon = New System.Windows.Forms.Button()
        Me.Buddy_cmdDefaultColors = New System.Windows.Forms.Button()
        Me.Buddy_lblOtherIcons = New System.Windows.Forms.Label()
        Me.Buddy_GridVisible = New System.Windows.Forms.DataGridView()
        Me.Panel_Phonebook = New System.Windows.Forms.Panel()
        Me.phonebook_TabControlMain = New System.Windows.Forms.TabControl()
        Me.phonebook_tabmaingeneral = New System.Windows.Forms.TabPage()
        Me.Panel_Phonebook2 = New System.Windows.Forms.Panel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Phonebook_lviewPhonebooks = New System.Windows.Forms.ListView()
        Me.Phonebook_TabControl = New System.Windows.Forms.TabControl()
        Dim Phonebook_TabGeneral As System.Windows.Forms.TabPage = New System.Windows.Forms.TabPage()
        Me.Phonebook_lblPhonebookName = New System.Windows.Forms.Label()
        Me.Phonebook_txtPhonebookName = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblType = New System.Windows.Forms.Label()
        Me.Phonebook_cboType = New System.Windows.Forms.ComboBox()
        Me.Phonebook_chkSpeech = New System.Windows.Forms.CheckBox()
        Me.Phonebook_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.Phonebook_lblFilename = New System.Windows.Forms.Label()
        Me.Phonebook_cboFilename = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblUrl = New System.Windows.Forms.Label()
        Me.Phonebook_txtUrl = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblUrlSearch = New System.Windows.Forms.Label()
        Me.Phonebook_txtUrlSearch = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblUrlSearchName = New System.Windows.Forms.Label()
        Me.Phonebook_txtUrlSearchName = New System.Windows.Forms.TextBox()
        Me.Phonebook_llWebBooks = New System.Windows.Forms.LinkLabel()
        Me.Phonebook_chkAutolink = New System.Windows.Forms.CheckBox()
        Me.Phonebook_chkACDLoggedOn = New System.Windows.Forms.CheckBox()
        Me.Phonebook_chkOpenBrowser = New System.Windows.Forms.CheckBox()
        Me.Phonebook_lblOLFolderName = New System.Windows.Forms.Label()
        Me.Phonebook_txtOLFolderName = New System.Windows.Forms.TextBox()
        Me.Phonebook_txtOLFolderID = New System.Windows.Forms.TextBox()
        Me.Phonebook_cmdOLFolderName = New System.Windows.Forms.Button()
        Me.Phonebook_lblLNFolderName = New System.Windows.Forms.Label()
        Me.Phonebook_txtLNFolderName = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblDavidFolderName = New System.Windows.Forms.Label()
        Me.Phonebook_txtDavidFolderName = New System.Windows.Forms.TextBox()
        Me.Phonebook_chkCutTrunkAccessCode = New System.Windows.Forms.CheckBox()
        Me.Phonebook_chkSynch = New System.Windows.Forms.CheckBox()
        Me.Phonebook_chkPopup = New System.Windows.Forms.CheckBox()
        Me.Phonebook_lblRemark = New System.Windows.Forms.Label()
        Me.Phonebook_lblRemarkText = New System.Windows.Forms.Label()
        Me.Phonebook_PanelSQL1 = New System.Windows.Forms.Panel()
        Me.Phonebook_lblSQLServer = New System.Windows.Forms.Label()
        Me.Phonebook_cboSQLServer = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblSQLDatabase = New System.Windows.Forms.Label()
        Me.Phonebook_cboSQLDatabase = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblSQLTable = New System.Windows.Forms.Label()
        Me.Phonebook_cboSQLTable = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblSQLUser = New System.Windows.Forms.Label()
        Me.Phonebook_txtSQLUser = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblSQLPW = New System.Windows.Forms.Label()
        Me.Phonebook_txtSQLPW = New System.Windows.Forms.TextBox()
        Me.Phonebook_PanelLDAP1 = New System.Windows.Forms.Panel()
        Me.Phonebook_lblLDAPServer = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPServer = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPPort = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPPort = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPDN = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPDN = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPFilter = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPFilter = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPUser = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPUser = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPPW = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPPW = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPSizeLimit = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPSizeLimit = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblLDAPPageSize = New System.Windows.Forms.Label()
        Me.Phonebook_txtLDAPPageSize = New System.Windows.Forms.TextBox()
        Me.Phonebook_PanelExcel1 = New System.Windows.Forms.Panel()
        Me.Phonebook_lblExcelFileName = New System.Windows.Forms.Label()
        Me.Phonebook_cboExcelFileName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblExcelSheetName = New System.Windows.Forms.Label()
        Me.Phonebook_cboExcelSheetName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_PanelAccess1 = New System.Windows.Forms.Panel()
        Me.Phonebook_lblAccessFileName = New System.Windows.Forms.Label()
        Me.Phonebook_cboAccessFileName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblAccessTableName = New System.Windows.Forms.Label()
        Me.Phonebook_cboAccessTableName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_PanelODBC1 = New System.Windows.Forms.Panel()
        Me.Phonebook_lblODBCName = New System.Windows.Forms.Label()
        Me.Phonebook_cboODBCName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblODBCTableName = New System.Windows.Forms.Label()
        Me.Phonebook_cboODBCTableName = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblODBCUser = New System.Windows.Forms.Label()
        Me.Phonebook_txtODBCUser = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblODBCPW = New System.Windows.Forms.Label()
        Me.Phonebook_txtODBCPW = New System.Windows.Forms.TextBox()
        Me.Phonebook_PanelGoogle = New System.Windows.Forms.Panel()
        Me.Phonebook_lblGoogleUser = New System.Windows.Forms.Label()
        Me.Phonebook_txtGoogleUser = New System.Windows.Forms.TextBox()
        Me.Phonebook_lblGooglePW = New System.Windows.Forms.Label()
        Me.Phonebook_txtGooglePW = New System.Windows.Forms.TextBox()
        Me.FieldPage = New System.Windows.Forms.TabPage()
        Me.Phonebook_lblFieldName = New System.Windows.Forms.Label()
        Me.Phonebook_cboFieldName1 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_cboFieldName2 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_cboFieldName3 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblFieldAddress = New System.Windows.Forms.Label()
        Me.Phonebook_cboFieldAddress1 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_cboFieldAddress2 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_cboFieldAddress3 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_cboFieldAddress4 = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblEmail = New System.Windows.Forms.Label()
        Me.Phonebook_cboFieldEmail = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblFieldTSAPIServer = New System.Windows.Forms.Label()
        Me.Phonebook_cboFieldTSAPIServer = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblID = New System.Windows.Forms.Label()
        Me.Phonebook_cboFieldID = New System.Windows.Forms.ComboBox()
        Me.Phonebook_lblFieldPhone = New System.Windows.Forms.Label()
        Me.Phonebook_lviewFieldPhone = New System.Windows.Forms.ListView()
        Me.Phonebook_cmdFieldAdd = New System.Windows.Forms.Button()
        Me.Phonebook_cmdFieldRemove = New System.Windows.Forms.Button()
        Me.Phonebook_lblNoPhonebookSelected = New System.Windows.Forms.Label()
        Me.phonebook_tabmainadvanced = New System.Windows.Forms.TabPage()
        Me.Phonebook_grpIntWeb = New System.Windows.Forms.GroupBox()
        Me.Phonebook_chkIntWeb = New System.Windows.Forms.CheckBox()
        Me.Phonebook_lblIntWebBook = New System.Windows.Forms.Label()
        Me.Phonebook_cboIntWebBook = New System.Windows.Forms.ComboBox()
        Me.Panel_NumberingPlan = New System.Windows.Forms.Panel()
        Me.Numberingplan_Tab = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.Numberingplan_grpNumbers = New System.Windows.Forms.GroupBox()
        Me.Numberingplan_lblCountry = New System.Windows.Forms.Label()
        Me.Numberingplan_cboCountry = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_lblArea = New System.Windows.Forms.Label()
        Me.Numberingplan_txtArea = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblArea2 = New System.Windows.Forms.Label()
        Me.Numberingplan_txtArea2 = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblNational = New System.Windows.Forms.Label()
        Me.Numberingplan_txtNational = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblInternational = New System.Windows.Forms.Label()
        Me.Numberingplan_txtInternational = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblAccess = New System.Windows.Forms.Label()
        Me.Numberingplan_txtAccess = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblSubscriber = New System.Windows.Forms.Label()
        Me.Numberingplan_txtSubscriber = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblMaxDigits = New System.Windows.Forms.Label()
        Me.Numberingplan_txtMaxDigits = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblMobile = New System.Windows.Forms.Label()
        Me.Numberingplan_txtMobile = New System.Windows.Forms.TextBox()
        Me.Numberingplan_lblComplete = New System.Windows.Forms.Label()
        Me.Numberingplan_cboComplete = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_lblAccessDelivered = New System.Windows.Forms.Label()
        Me.Numberingplan_cboAccessDelivered = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_grpEmergency = New System.Windows.Forms.GroupBox()
        Me.Numberingplan_lblEmergencyList = New System.Windows.Forms.Label()
        Me.NumberingPlan_EmergencyList = New System.Windows.Forms.ListBox()
        Me.Numberingplan_lblEmergencyNew = New System.Windows.Forms.Label()
        Me.NumberingPlan_txtEmergencyNew = New System.Windows.Forms.TextBox()
        Me.NumberingPlan_cmdAdd = New System.Windows.Forms.Button()
        Me.NumberingPlan_cmdRemove = New System.Windows.Forms.Button()
        Me.TabAdvanced = New System.Windows.Forms.TabPage()
        Me.Numberingplan_grpFacility = New System.Windows.Forms.GroupBox()
        Me.Numberingplan_lblCampOn = New System.Windows.Forms.Label()
        Me.Numberingplan_cboCampOn = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_lblCallback = New System.Windows.Forms.Label()
        Me.Numberingplan_cboCallback = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_lblPickup = New System.Windows.Forms.Label()
        Me.Numberingplan_cboPickup = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_lblIntrusion = New System.Windows.Forms.Label()
        Me.Numberingplan_cboIntrusion = New System.Windows.Forms.ComboBox()
        Me.Numberingplan_grpCOLP = New System.Windows.Forms.GroupBox()
        Me.Numberingplan_chkCOLP = New System.Windows.Forms.CheckBox()
        Me.Numberingplan_chkCutAccessRingback = New System.Windows.Forms.CheckBox()
        Me.Numberingplan_chkCutAccessEstablished = New System.Windows.Forms.CheckBox()
        Me.Panel_IPPhone = New System.Windows.Forms.Panel()
        Me.IPPhone_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.IPPhone_lblIPAddress = New System.Windows.Forms.Label()
        Me.IPPhone_txtIPAddress = New System.Windows.Forms.TextBox()
        Me.IPPhone_lblPassword = New System.Windows.Forms.Label()
        Me.IPPhone_txtPassword = New System.Windows.Forms.TextBox()
        Me.IPPhone_grpContacts = New System.Windows.Forms.GroupBox()
        Me.IPPhone_lblPhonebook = New System.Windows.Forms.Label()
        Me.IPPhone_cboPhonebook = New System.Windows.Forms.ComboBox()
        Me.IPPhone_cmdSend = New System.Windows.Forms.Button()
        Me.IPPhone_cmdClear = New System.Windows.Forms.Button()
        Me.IPPhone_ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.IPPhone_lblProgress = New System.Windows.Forms.Label()
        Me.Panel_SMS = New System.Windows.Forms.Panel()
        Me.SMS_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.SMS_lblSendvia = New System.Windows.Forms.Label()
        Me.SMS_cboSendvia = New System.Windows.Forms.ComboBox()
        Me.SMS_lblCOMPort = New System.Windows.Forms.Label()
        Me.SMS_cboCOMPort = New System.Windows.Forms.ComboBox()
        Me.SMS_lblRead = New System.Windows.Forms.Label()
        Me.SMS_cboRead = New System.Windows.Forms.ComboBox()
        Me.SMS_chkDirectMessageRetrieval = New System.Windows.Forms.CheckBox()
        Me.SMS_lblNotify = New System.Windows.Forms.Label()
        Me.SMS_cboNotify = New System.Windows.Forms.ComboBox()
        Me.SMS_lblOutlookReminder = New System.Windows.Forms.Label()
        Me.SMS_cboOutlookReminder = New System.Windows.Forms.ComboBox()
        Me.SMS_lblFooter = New System.Windows.Forms.Label()
        Me.SMS_txtFooter = New System.Windows.Forms.TextBox()
        Me.Panel_Password = New System.Windows.Forms.Panel()
        Me.Password_grpUser = New System.Windows.Forms.GroupBox()
        Me.Password_cmdUserChange = New System.Windows.Forms.Button()
        Me.Password_lblUser = New System.Windows.Forms.Label()
        Me.Password_txtUser = New System.Windows.Forms.TextBox()
        Me.Password_lblUserNew = New System.Windows.Forms.Label()
        Me.Password_txtUserNew = New System.Windows.Forms.TextBox()
        Me.Password_lblUserNewConfirm = New System.Windows.Forms.Label()
        Me.Password_txtUserNewConfirm = New System.Windows.Forms.TextBox()
        Me.Password_cmdUserOK = New System.Windows.Forms.Button()
        Me.Password_grpSuperUser = New System.Windows.Forms.GroupBox()
        Me.Password_cmdSuperUserChange = New System.Windows.Forms.Button()
        Me.Password_lblSuperUser = New System.Windows.Forms.Label()
        Me.Password_txtSuperUser = New System.Windows.Forms.TextBox()
        Me.Password_lblSuperUserNew = New System.Windows.Forms.Label()
        Me.Password_txtSuperUserNew = New System.Windows.Forms.TextBox()
        Me.Password_lblSuperUserNewConfirm = New System.Windows.Forms.Label()
        Me.Password_txtSuperUserNewConfirm = New System.Windows.Forms.TextBox()
        Me.Password_cmdSuperUserOK = New System.Windows.Forms.Button()
        Me.Panel_Profile = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Profile_lviewProfiles = New System.Windows.Forms.ListView()
        Me.Profile_TabControl = New System.Windows.Forms.TabControl()
        Dim Profile_TabProperties As System.Windows.Forms.TabPage = New System.Windows.Forms.TabPage()
        Me.Profile_lblProfileName = New System.Windows.Forms.Label()
        Me.Profile_txtProfileName = New System.Windows.Forms.TextBox()
        Me.Profile_lblProfileType = New System.Windows.Forms.Label()
        Me.Profile_cboType = New System.Windows.Forms.ComboBox()
        Me.Profile_lblExecutionCondition = New System.Windows.Forms.Label()
        Me.Profile_cboExecutionCondition = New System.Windows.Forms.ComboBox()
        Me.Profile_lbInfoText = New System.Windows.Forms.Label()
        Me.Profile_cboInfoText = New System.Windows.Forms.ComboBox()
        Me.Profile_lblStartCode = New System.Windows.Forms.Label()
        Me.Profile_txtStartCode = New System.Windows.Forms.TextBox()
        Me.Profile_lblEndCode = New System.Windows.Forms.Label()
        Me.Profile_txtEndCode = New System.Windows.Forms.TextBox()
        Me.Profile_lblDiversion = New System.Windows.Forms.Label()
        Me.Profile_txtDiversion = New System.Windows.Forms.TextBox()
        Me.PresenceInfo = New System.Windows.Forms.TabPage()
        Me.Profile_chkShowInfo = New System.Windows.Forms.CheckBox()
        Me.Profile_txtInfoBS = New System.Windows.Forms.TextBox()
        Me.Profile_grpPreferredCommunication = New System.Windows.Forms.GroupBox()
        Me.Profile_chkCallMeOn = New System.Windows.Forms.CheckBox()
        Me.Profile_txtCallMeOn = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Profile_chkSMSTo = New System.Windows.Forms.CheckBox()
        Me.Profile_txtSMSTo = New System.Windows.Forms.TextBox()
        Me.Profile_chkEmailTo = New System.Windows.Forms.CheckBox()
        Me.Profile_txtEmailTo = New System.Windows.Forms.TextBox()
        Me.Profile_chkPopUp = New System.Windows.Forms.CheckBox()
        Me.TimeDate = New System.Windows.Forms.TabPage()
        Me.Profile_lblTime = New System.Windows.Forms.Label()
        Me.Profile_cboTime = New System.Windows.Forms.ComboBox()
        Me.Profile_lblStartTime = New System.Windows.Forms.Label()
        Me.Profile_pickStartTime = New System.Windows.Forms.DateTimePicker()
        Me.Profile_lblEndTime = New System.Windows.Forms.Label()
        Me.Profile_pickEndTime = New System.Windows.Forms.DateTimePicker()
        Me.Profile_lblDate = New System.Windows.Forms.Label()
        Me.Profile_cboDate = New System.Windows.Forms.ComboBox()
        Me.Profile_lblStartDate = New System.Windows.Forms.Label()
        Me.Profile_pickStartDate = New System.Windows.Forms.DateTimePicker()
        Me.Profile_lblEndDate = New System.Windows.Forms.Label()
        Me.Profile_pickEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Profile_grpWeekday = New System.Windows.Forms.GroupBox()
        Me.Profile_chkMonday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkTuesday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkWednesday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkThursday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkFriday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkSaturday = New System.Windows.Forms.CheckBox()
        Me.Profile_chkSunday = New System.Windows.Forms.CheckBox()
        Me.RoutingTable = New System.Windows.Forms.TabPage()
        Me.Profile_DataGrid = New System.Windows.Forms.DataGridView()
        Me.Profile_lblDefaultTarget = New System.Windows.Forms.Label()
        Me.Profile_txtDefaultTarget = New System.Windows.Forms.TextBox()
        Me.MatchAlignment = New System.Windows.Forms.TabPage()
        Me.Profile_grpMatch = New System.Windows.Forms.GroupBox()
        Me.Profile_radCaller = New System.Windows.Forms.RadioButton()
        Me.Profile_radLastRedirection = New System.Windows.Forms.RadioButton()
        Me.Profile_radCalled = New System.Windows.Forms.RadioButton()
        Me.Profile_radCustomerID = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Profile_grpAlignment = New System.Windows.Forms.GroupBox()
        Me.Profile_radAlignLeft = New System.Windows.Forms.RadioButton()
        Me.Profile_radAlignRight = New System.Windows.Forms.RadioButton()
        Me.Profile_radExact = New System.Windows.Forms.RadioButton()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Profile_lblNoProfileSelected = New System.Windows.Forms.Label()
        Me.Panel_PresenceInfo = New System.Windows.Forms.Panel()
        Me.PresenceInfo_Tab = New System.Windows.Forms.TabControl()
        Me.PresenceInfo_TabInfoBS = New System.Windows.Forms.TabPage()
        Me.PresenceInfo_TabInfoBP = New System.Windows.Forms.TabPage()
        Me.PresenceInfo_Grid = New System.Windows.Forms.DataGridView()
        Me.PresenceInfo_lblFreeMessage = New System.Windows.Forms.Label()
        Me.PresenceInfo_txtFreeMessage = New System.Windows.Forms.TextBox()
        Me.Panel_Application = New System.Windows.Forms.Panel()
        Me.Application_TabControl = New System.Windows.Forms.TabControl()
        Me.Application_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Application_grpTrigger = New System.Windows.Forms.GroupBox()
        Me.Application_chkIncoming = New System.Windows.Forms.CheckBox()
        Me.Application_chkOutgoing = New System.Windows.Forms.CheckBox()
        Me.Application_grpWeb = New System.Windows.Forms.GroupBox()
        Me.Application_chkWebActive = New System.Windows.Forms.CheckBox()
        Me.Application_lblPort = New System.Windows.Forms.Label()
        Me.Application_txtPort = New System.Windows.Forms.TextBox()
        Me.Application_lblSample = New System.Windows.Forms.Label()
        Me.Application_llWebExample = New System.Windows.Forms.LinkLabel()
        Me.Application_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Application_grpDDE = New System.Windows.Forms.GroupBox()
        Me.Application_chkDDEActive = New System.Windows.Forms.CheckBox()
        Me.Application_lblDDEApplication = New System.Windows.Forms.Label()
        Me.Application_txtDDEApplication = New System.Windows.Forms.TextBox()
        Me.Application_lblDDETopic = New System.Windows.Forms.Label()
        Me.Application_txtDDETopic = New System.Windows.Forms.TextBox()
        Me.Application_lblDDECommand = New System.Windows.Forms.Label()
        Me.Application_txtDDECommand = New System.Windows.Forms.TextBox()
        Me.Application_cmdMSACCESS = New System.Windows.Forms.Button()
        Me.Application_cmdMSEXCEL = New System.Windows.Forms.Button()
        Me.Application_TabPage3 = New System.Windows.Forms.TabPage()
        Me.Application_grpKeystroke = New System.Windows.Forms.GroupBox()
        Me.Application_chkKeyStrokeActive = New System.Windows.Forms.CheckBox()
        Me.Application_lblKeyStrokeCode = New System.Windows.Forms.Label()
        Me.Application_txtKeyStrokeCode = New System.Windows.Forms.TextBox()
        Me.Application_TabPage4 = New System.Windows.Forms.TabPage()
        Me.PresenceInfo_grpInfoBS = New System.Windows.Forms.GroupBox()
        Me.PresenceInfo_radBS1 = New System.Windows.Forms.RadioButton()
        Me.PresenceInfo_radBS2 = New System.Windows.Forms.RadioButton()
        Me.PresenceInfo_radBS3 = New System.Windows.Forms.RadioButton()
        Me.PresenceInfo_lblBSRemark = New System.Windows.Forms.Label()
        Me.PresenceInfo_lblBSRemarkText = New System.Windows.Forms.Label()
        Me.Panel_PowerDialer = New System.Windows.Forms.Panel()
        Me.PowerDialer_grpGeneral = New System.Windows.Forms.GroupBox()
        Me.PowerDialer_cmdLoadFile = New System.Windows.Forms.Button()
        Me.PowerDialer_lblAttempts = New System.Windows.Forms.Label()
        Me.PowerDialer_cboAttempts = New System.Windows.Forms.ComboBox()
        Me.PowerDialer_lblCampaign = New System.Windows.Forms.Label()
        Me.PowerDialer_txtCampaign = New System.Windows.Forms.TextBox()
        Me.PowerDialer_grpInterval = New System.Windows.Forms.GroupBox()
        Me.PowerDialer_chkIntervalActive = New System.Windows.Forms.CheckBox()
        Me.PowerDialer_lblInterval = New System.Windows.Forms.Label()
        Me.PowerDialer_radAfter1 = New System.Windows.Forms.RadioButton()
        Me.PowerDialer_cboInterval = New System.Windows.Forms.ComboBox()
        Me.PowerDialer_radAfter2 = New System.Windows.Forms.RadioButton()
        Me.PowerDialer_grpTrunkAccess = New System.Windows.Forms.GroupBox()
        Me.PowerDialer_radTrunkAccess1 = New System.Windows.Forms.RadioButton()
        Me.PowerDialer_radTrunkAccess2 = New System.Windows.Forms.RadioButton()
        Me.PowerDialer_txtTrunkAccess = New System.Windows.Forms.TextBox()
        Me.Panel_Color = New System.Windows.Forms.Panel()
        Me.Color_grpColor = New System.Windows.Forms.GroupBox()
        Me.Color_lblColor = New System.Windows.Forms.Label()
        Me.Color_cboColor = New System.Windows.Forms.ComboBox()
        Me.Color_cmdTest = New System.Windows.Forms.Button()
        Me.Color_lblLayout = New System.Windows.Forms.Label()
        Me.Color_cboLayout = New System.Windows.Forms.ComboBox()
        Me.Color_chkColorMain = New System.Windows.Forms.CheckBox()
        Me.Color_chkColorBuddy = New System.Windows.Forms.CheckBox()
        Me.Color_lblWarning = New System.Windows.Forms.Label()
        Me.Color_grpImage = New System.Windows.Forms.GroupBox()
        Me.Color_lblImage = New System.Windows.Forms.Label()
        Me.Color_cboMyImg = New System.Windows.Forms.ComboBox()
        Me.Color_chkImageMain = New System.Windows.Forms.CheckBox()
        Me.Color_chkImageBuddy = New System.Windows.Forms.CheckBox()
        Me.Color_picBackground = New System.Windows.Forms.PictureBox()
        Me.Color_llMoreBackground = New System.Windows.Forms.LinkLabel()
        Me.Panel_Protocol = New System.Windows.Forms.Panel()
        Me.Protocol_grpPBX = New System.Windows.Forms.GroupBox()
        Me.Protocol_radPBX_BP = New System.Windows.Forms.RadioButton()
        Me.Protocol_radPBX_MDE = New System.Windows.Forms.RadioButton()
        Me.Protocol_grpProtocol = New System.Windows.Forms.GroupBox()
        Me.Protocol_chkTSAPI = New System.Windows.Forms.CheckBox()
        Me.Protocol_chkH323 = New System.Windows.Forms.CheckBox()
        Me.Protocol_chkSIP = New System.Windows.Forms.CheckBox()
        Me.Protocol_chkTAPIModem = New System.Windows.Forms.CheckBox()
        Me.Protocol_chkBSControl = New System.Windows.Forms.CheckBox()
        Me.Protocol_grpMedia = New System.Windows.Forms.GroupBox()
        Me.Protocol_chkPhysicalPhone = New System.Windows.Forms.CheckBox()
        Me.Protocol_grpServer = New System.Windows.Forms.GroupBox()
        Me.Protocol_chkBackStageServer = New System.Windows.Forms.CheckBox()
        Me.Protocol_lblBackStageServer = New System.Windows.Forms.Label()
        Me.Protocol_cboBackStageServer = New System.Windows.Forms.ComboBox()
        Me.Protocol_cmdDetectBSServer = New System.Windows.Forms.Button()
        Me.Protocol_lblTSAPIServer = New System.Windows.Forms.Label()
        Me.Protocol_cboTSAPIServer = New System.Windows.Forms.ComboBox()
        Me.Protocol_lblDevice = New System.Windows.Forms.Label()
        Me.Protocol_cboDevice = New System.Windows.Forms.ComboBox()
        Me.Protocol_cmdDeviceChange = New System.Windows.Forms.Button()
        Me.Protocol_lblEnterDevice = New System.Windows.Forms.Label()
        Me.Protocol_chkAutorestart = New System.Windows.Forms.CheckBox()
        Me.Panel_H323 = New System.Windows.Forms.Panel()
        Me.H323_grpGatekeeper = New System.Windows.Forms.GroupBox()
        Me.H323_lblGatekeeper = New System.Windows.Forms.Label()
        Me.H323_txtGatekeeper = New System.Windows.Forms.TextBox()
        Me.H323_lblPassword = New System.Windows.Forms.Label()
        Me.H323_txtPassword = New System.Windows.Forms.TextBox()
        Me.Video_grpAudio = New System.Windows.Forms.GroupBox()
        Me.H323_lblAudioIn = New System.Windows.Forms.Label()
        Me.H323_cboAudioIn = New System.Windows.Forms.ComboBox()
        Me.H323_lblAudioOut = New System.Windows.Forms.Label()
        Me.H323_cboAudioOut = New System.Windows.Forms.ComboBox()
        Me.H323_lblVideoIn = New System.Windows.Forms.Label()
        Me.H323_cboVideoIn = New System.Windows.Forms.ComboBox()
        Me.Panel_SIP = New System.Windows.Forms.Panel()
        Me.SIP_grpServer = New System.Windows.Forms.GroupBox()
        Me.SIP_lblRegistrar = New System.Windows.Forms.Label()
        Me.SIP_txtRegistrar = New System.Windows.Forms.TextBox()
        Me.SIP_chkProxyRegistrar = New System.Windows.Forms.CheckBox()
        Me.SIP_lblProxy = New System.Windows.Forms.Label()
        Me.SIP_txtProxy = New System.Windows.Forms.TextBox()
        Me.SIP_grpLogon = New System.Windows.Forms.GroupBox()
        Me.SIP_lblPassword = New System.Windows.Forms.Label()
        Me.SIP_txtPassword = New System.Windows.Forms.TextBox()
        Me.SIP_grpAudioVideoDevice = New System.Windows.Forms.GroupBox()
        Me.SIP_lblAudioIn = New System.Windows.Forms.Label()
        Me.SIP_cboAudioIn = New System.Windows.Forms.ComboBox()
        Me.SIP_lblAudioOut = New System.Windows.Forms.Label()
        Me.SIP_cboAudioOut = New System.Windows.Forms.ComboBox()
        Me.SIP_lblVideoIn = New System.Windows.Forms.Label()
        Me.SIP_cboVideoIn = New System.Windows.Forms.ComboBox()
        Me.SIP_grpCodec = New System.Windows.Forms.GroupBox()
        Me.SIP_chkCodecG711a = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecG711u = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecG723_1 = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecG729 = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecGSM610 = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodeciLBC = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecH263 = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecH263_1998 = New System.Windows.Forms.CheckBox()
        Me.SIP_chkCodecH264 = New System.Windows.Forms.CheckBox()
        Me.SIP_grpQuality = New System.Windows.Forms.GroupBox()
        Me.SIP_chkQualityAEC = New System.Windows.Forms.CheckBox()
        Me.SIP_chkQualityVAD = New System.Windows.Forms.CheckBox()
        Me.SIP_chkQualityCNG = New System.Windows.Forms.CheckBox()
        Me.SIP_chkQualityAGC = New System.Windows.Forms.CheckBox()
        Me.SIP_grpSecurity = New System.Windows.Forms.GroupBox()
        Me.SIP_chkTLG = New System.Windows.Forms.CheckBox()
        Me.SIP_grpAudioVideo = New System.Windows.Forms.GroupBox()
        Me.SIP_cmdTuning = New System.Windows.Forms.Button()
        Me.Panel_Update = New System.Windows.Forms.Panel()
        Me.Update_grpUpdate = New System.Windows.Forms.GroupBox()
        Me.Update_chkOn = New System.Windows.Forms.CheckBox()
        Me.Update_radMode0 = New System.Windows.Forms.RadioButton()
        Me.Update_radMode1 = New System.Windows.Forms.RadioButton()
        Me.Update_cmdUpdateNow = New System.Windows.Forms.Button()
        Me.Update_cmdDownloadNow = New System.Windows.Forms.Button()
        Me.Update_lblImageUpToDate = New System.Windows.Forms.Label()
        Me.Update_lblUpToDate = New System.Windows.Forms.Label()
        Me.Profile_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Profile_ContextMenuStripCopy = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Phonebook_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddNewProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPhonebookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemovePhonebookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Header_Name = New System.Windows.Forms.ColumnHeader()
        Me.Header_Name_Book = New System.Windows.Forms.ColumnHeader()
        Me.ColumnName = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PredefinedInfo = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DateTimeFormat = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.BuddyGeneralCol1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BuddyGeneralCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Col3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontDialogBuddy = New System.Windows.Forms.FontDialog()
        Me.ColorDialogBuddy = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialogIcon = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogAudio = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogPhonebook = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogPowerDialer = New System.Windows.Forms.OpenFileDialog()
        Me.ImageListFlags = New System.Windows.Forms.ImageList(Me.components)
        Dim TopLeftRight As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.SuspendLayout()
        'SplitContainer1
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Language)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Phone)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Mailbox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Buddy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Phonebook)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_NumberingPlan)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_IPPhone)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_SMS)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Password)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Profile)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_PresenceInfo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Application)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_PowerDialer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Color)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Protocol)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_H323)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_SIP)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel_Update)
        Me.SplitContainer1.Size = New System.Drawing.Size(800, 560)
        Me.SplitContainer1.SplitterDistance = 220
        ' Node tags are what TreeView1_AfterSelect and SelectNodeWithTag compare (PropertiesForm.CancelAndTree.vb).
        ' MAILBOX sits under PHONE (PropertiesForm_Load looks for it there), H323 and SIP under COMMUNICATION.
        ' PropertiesForm_Load removes the OTHERS node, so no page is put under it.
        'TreeView1
        TreeNodeLanguage.Name = "LANGUAGE"
        TreeNodeLanguage.Tag = "LANGUAGE"
        TreeNodePhone.Name = "PHONE"
        TreeNodePhone.Tag = "PHONE"
        TreeNodeMailbox.Name = "MAILBOX"
        TreeNodeMailbox.Tag = "MAILBOX"
        TreeNodeBuddy.Name = "BUDDY"
        TreeNodeBuddy.Tag = "BUDDY"
        TreeNodePhonebook.Name = "PHONEBOOK"
        TreeNodePhonebook.Tag = "PHONEBOOK"
        TreeNodeNumberingplan.Name = "NUMBERINGPLAN"
        TreeNodeNumberingplan.Tag = "NUMBERINGPLAN"
        TreeNodeIpphone.Name = "IPPHONE"
        TreeNodeIpphone.Tag = "IPPHONE"
        TreeNodeSms.Name = "SMS"
        TreeNodeSms.Tag = "SMS"
        TreeNodePassword.Name = "PASSWORD"
        TreeNodePassword.Tag = "PASSWORD"
        TreeNodeProfile.Name = "PROFILE"
        TreeNodeProfile.Tag = "PROFILE"
        TreeNodePresenceinfo.Name = "PRESENCEINFO"
        TreeNodePresenceinfo.Tag = "PRESENCEINFO"
        TreeNodeApplication.Name = "APPLICATION"
        TreeNodeApplication.Tag = "APPLICATION"
        TreeNodePowerdialer.Name = "POWERDIALER"
        TreeNodePowerdialer.Tag = "POWERDIALER"
        TreeNodeColor.Name = "COLOR"
        TreeNodeColor.Tag = "COLOR"
        TreeNodeCommunication.Name = "COMMUNICATION"
        TreeNodeCommunication.Tag = "COMMUNICATION"
        TreeNodeH323.Name = "H323"
        TreeNodeH323.Tag = "H323"
        TreeNodeSip.Name = "SIP"
        TreeNodeSip.Tag = "SIP"
        TreeNodeUpdate.Name = "UPDATE"
        TreeNodeUpdate.Tag = "UPDATE"
        TreeNodeOthers.Name = "OTHERS"
        TreeNodeOthers.Tag = "OTHERS"
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNodeLanguage, TreeNodePhone, TreeNodeBuddy, TreeNodePhonebook, TreeNodeNumberingplan, TreeNodeIpphone, TreeNodeSms, TreeNodePassword, TreeNodeProfile, TreeNodePresenceinfo, TreeNodeApplication, TreeNodePowerdialer, TreeNodeColor, TreeNodeCommunication, TreeNodeUpdate, TreeNodeOthers})
        Me.TreeView1.Size = New System.Drawing.Size(220, 560)
        'Panel_Language
        Me.Panel_Language.Controls.Add(Me.Language_grpLanguage)
        Me.Panel_Language.Controls.Add(Me.Language_llMore)
        Me.Panel_Language.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Language.Name = "Panel_Language"
        Me.Panel_Language.AutoScroll = True
        Me.Panel_Language.Size = New System.Drawing.Size(542, 464)
        'Language_grpLanguage
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad0)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad1)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad2)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad3)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad4)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad5)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad6)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad7)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad8)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad9)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad10)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad11)
        Me.Language_grpLanguage.Controls.Add(Me.Language_Rad12)
        Me.Language_grpLanguage.Location = New System.Drawing.Point(10, 44)
        Me.Language_grpLanguage.Anchor = TopLeftRight
        Me.Language_grpLanguage.Name = "Language_grpLanguage"
        Me.Language_grpLanguage.TabStop = False
        Me.Language_grpLanguage.Size = New System.Drawing.Size(520, 388)
        'Language_Rad0
        Me.Language_Rad0.Location = New System.Drawing.Point(10, 20)
        Me.Language_Rad0.Name = "Language_Rad0"
        Me.Language_Rad0.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad0.Text = "English"
        'Language_Rad1
        Me.Language_Rad1.Location = New System.Drawing.Point(10, 48)
        Me.Language_Rad1.Name = "Language_Rad1"
        Me.Language_Rad1.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad1.Text = "Language 1"
        'Language_Rad2
        Me.Language_Rad2.Location = New System.Drawing.Point(10, 76)
        Me.Language_Rad2.Name = "Language_Rad2"
        Me.Language_Rad2.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad2.Text = "Language 2"
        'Language_Rad3
        Me.Language_Rad3.Location = New System.Drawing.Point(10, 104)
        Me.Language_Rad3.Name = "Language_Rad3"
        Me.Language_Rad3.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad3.Text = "Language 3"
        'Language_Rad4
        Me.Language_Rad4.Location = New System.Drawing.Point(10, 132)
        Me.Language_Rad4.Name = "Language_Rad4"
        Me.Language_Rad4.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad4.Text = "Language 4"
        'Language_Rad5
        Me.Language_Rad5.Location = New System.Drawing.Point(10, 160)
        Me.Language_Rad5.Name = "Language_Rad5"
        Me.Language_Rad5.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad5.Text = "Language 5"
        'Language_Rad6
        Me.Language_Rad6.Location = New System.Drawing.Point(10, 188)
        Me.Language_Rad6.Name = "Language_Rad6"
        Me.Language_Rad6.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad6.Text = "Language 6"
        'Language_Rad7
        Me.Language_Rad7.Location = New System.Drawing.Point(10, 216)
        Me.Language_Rad7.Name = "Language_Rad7"
        Me.Language_Rad7.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad7.Text = "Language 7"
        'Language_Rad8
        Me.Language_Rad8.Location = New System.Drawing.Point(10, 244)
        Me.Language_Rad8.Name = "Language_Rad8"
        Me.Language_Rad8.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad8.Text = "Language 8"
        'Language_Rad9
        Me.Language_Rad9.Location = New System.Drawing.Point(10, 272)
        Me.Language_Rad9.Name = "Language_Rad9"
        Me.Language_Rad9.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad9.Text = "Language 9"
        'Language_Rad10
        Me.Language_Rad10.Location = New System.Drawing.Point(10, 300)
        Me.Language_Rad10.Name = "Language_Rad10"
        Me.Language_Rad10.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad10.Text = "Language 10"
        'Language_Rad11
        Me.Language_Rad11.Location = New System.Drawing.Point(10, 328)
        Me.Language_Rad11.Name = "Language_Rad11"
        Me.Language_Rad11.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad11.Text = "Language 11"
        'Language_Rad12
        Me.Language_Rad12.Location = New System.Drawing.Point(10, 356)
        Me.Language_Rad12.Name = "Language_Rad12"
        Me.Language_Rad12.Size = New System.Drawing.Size(330, 22)
        Me.Language_Rad12.Text = "Language 12"
        'Language_llMore
        Me.Language_llMore.Location = New System.Drawing.Point(10, 438)
        Me.Language_llMore.Name = "Language_llMore"
        Me.Language_llMore.Size = New System.Drawing.Size(220, 20)
        Me.Language_llMore.Text = "More languages..."
        'Panel_Phone
        Me.Panel_Phone.Controls.Add(Me.Phone_grpAudio)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpAction)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpHotkey)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpFlag)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpClose)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpACD)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpEmail)
        Me.Panel_Phone.Controls.Add(Me.Phone_grpOther)
        Me.Panel_Phone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Phone.Name = "Panel_Phone"
        Me.Panel_Phone.AutoScroll = True
        Me.Panel_Phone.Size = New System.Drawing.Size(560, 530)
        'Phone_grpAudio
        Me.Phone_grpAudio.Controls.Add(Me.Phone_lblInternal)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cboAudioIntern)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cmdInternTest)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_lblExternal)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cboAudioExtern)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cmdExternTest)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_lblLoop)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cboLoop)
        Me.Phone_grpAudio.Controls.Add(Me.Phone_cmdAudioAdvanced)
        Me.Phone_grpAudio.Location = New System.Drawing.Point(10, 44)
        Me.Phone_grpAudio.Anchor = TopLeftRight
        Me.Phone_grpAudio.Name = "Phone_grpAudio"
        Me.Phone_grpAudio.TabStop = False
        Me.Phone_grpAudio.Size = New System.Drawing.Size(520, 111)
        Me.Phone_grpAudio.Text = "Audio"
        'Phone_lblInternal
        Me.Phone_lblInternal.Location = New System.Drawing.Point(10, 20)
        Me.Phone_lblInternal.Name = "Phone_lblInternal"
        Me.Phone_lblInternal.Size = New System.Drawing.Size(150, 20)
        'Phone_cboAudioIntern
        Me.Phone_cboAudioIntern.Location = New System.Drawing.Point(168, 20)
        Me.Phone_cboAudioIntern.Name = "Phone_cboAudioIntern"
        Me.Phone_cboAudioIntern.FormattingEnabled = True
        Me.Phone_cboAudioIntern.Size = New System.Drawing.Size(220, 21)
        'Phone_cmdInternTest
        Me.Phone_cmdInternTest.Location = New System.Drawing.Point(396, 20)
        Me.Phone_cmdInternTest.Name = "Phone_cmdInternTest"
        Me.Phone_cmdInternTest.UseVisualStyleBackColor = True
        Me.Phone_cmdInternTest.Size = New System.Drawing.Size(70, 23)
        'Phone_lblExternal
        Me.Phone_lblExternal.Location = New System.Drawing.Point(10, 49)
        Me.Phone_lblExternal.Name = "Phone_lblExternal"
        Me.Phone_lblExternal.Size = New System.Drawing.Size(150, 20)
        'Phone_cboAudioExtern
        Me.Phone_cboAudioExtern.Location = New System.Drawing.Point(168, 49)
        Me.Phone_cboAudioExtern.Name = "Phone_cboAudioExtern"
        Me.Phone_cboAudioExtern.FormattingEnabled = True
        Me.Phone_cboAudioExtern.Size = New System.Drawing.Size(220, 21)
        'Phone_cmdExternTest
        Me.Phone_cmdExternTest.Location = New System.Drawing.Point(396, 49)
        Me.Phone_cmdExternTest.Name = "Phone_cmdExternTest"
        Me.Phone_cmdExternTest.UseVisualStyleBackColor = True
        Me.Phone_cmdExternTest.Size = New System.Drawing.Size(70, 23)
        'Phone_lblLoop
        Me.Phone_lblLoop.Location = New System.Drawing.Point(10, 78)
        Me.Phone_lblLoop.Name = "Phone_lblLoop"
        Me.Phone_lblLoop.Size = New System.Drawing.Size(150, 20)
        'Phone_cboLoop
        Me.Phone_cboLoop.Location = New System.Drawing.Point(168, 78)
        Me.Phone_cboLoop.Name = "Phone_cboLoop"
        Me.Phone_cboLoop.FormattingEnabled = True
        Me.Phone_cboLoop.Size = New System.Drawing.Size(80, 21)
        'Phone_cmdAudioAdvanced
        Me.Phone_cmdAudioAdvanced.Location = New System.Drawing.Point(256, 78)
        Me.Phone_cmdAudioAdvanced.Name = "Phone_cmdAudioAdvanced"
        Me.Phone_cmdAudioAdvanced.UseVisualStyleBackColor = True
        Me.Phone_cmdAudioAdvanced.Size = New System.Drawing.Size(110, 23)
        'Phone_grpAction
        Me.Phone_grpAction.Controls.Add(Me.Phone_lblCallArrives)
        Me.Phone_grpAction.Controls.Add(Me.Phone_cboCallArrives)
        Me.Phone_grpAction.Controls.Add(Me.Phone_lblCallClears)
        Me.Phone_grpAction.Controls.Add(Me.Phone_cboCallClears)
        Me.Phone_grpAction.Location = New System.Drawing.Point(10, 161)
        Me.Phone_grpAction.Anchor = TopLeftRight
        Me.Phone_grpAction.Name = "Phone_grpAction"
        Me.Phone_grpAction.TabStop = False
        Me.Phone_grpAction.Size = New System.Drawing.Size(520, 78)
        'Phone_lblCallArrives
        Me.Phone_lblCallArrives.Location = New System.Drawing.Point(10, 20)
        Me.Phone_lblCallArrives.Name = "Phone_lblCallArrives"
        Me.Phone_lblCallArrives.Size = New System.Drawing.Size(150, 20)
        'Phone_cboCallArrives
        Me.Phone_cboCallArrives.Location = New System.Drawing.Point(168, 20)
        Me.Phone_cboCallArrives.Name = "Phone_cboCallArrives"
        Me.Phone_cboCallArrives.FormattingEnabled = True
        Me.Phone_cboCallArrives.Size = New System.Drawing.Size(220, 21)
        'Phone_lblCallClears
        Me.Phone_lblCallClears.Location = New System.Drawing.Point(10, 47)
        Me.Phone_lblCallClears.Name = "Phone_lblCallClears"
        Me.Phone_lblCallClears.Size = New System.Drawing.Size(150, 20)
        'Phone_cboCallClears
        Me.Phone_cboCallClears.Location = New System.Drawing.Point(168, 47)
        Me.Phone_cboCallClears.Name = "Phone_cboCallClears"
        Me.Phone_cboCallClears.FormattingEnabled = True
        Me.Phone_cboCallClears.Size = New System.Drawing.Size(220, 21)
        'Phone_grpHotkey
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_lblHotkeyDial)
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_cboHotkeyDial)
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_lblHotkeyAnswer)
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_cboHotkeyAnswer)
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_lblHotkeyTransfer)
        Me.Phone_grpHotkey.Controls.Add(Me.Phone_cboHotkeyTransfer)
        Me.Phone_grpHotkey.Location = New System.Drawing.Point(10, 245)
        Me.Phone_grpHotkey.Name = "Phone_grpHotkey"
        Me.Phone_grpHotkey.TabStop = False
        Me.Phone_grpHotkey.Size = New System.Drawing.Size(280, 105)
        'Phone_lblHotkeyDial
        Me.Phone_lblHotkeyDial.Location = New System.Drawing.Point(10, 20)
        Me.Phone_lblHotkeyDial.Name = "Phone_lblHotkeyDial"
        Me.Phone_lblHotkeyDial.Size = New System.Drawing.Size(100, 20)
        'Phone_cboHotkeyDial
        Me.Phone_cboHotkeyDial.Location = New System.Drawing.Point(118, 20)
        Me.Phone_cboHotkeyDial.Name = "Phone_cboHotkeyDial"
        Me.Phone_cboHotkeyDial.FormattingEnabled = True
        Me.Phone_cboHotkeyDial.Size = New System.Drawing.Size(150, 21)
        'Phone_lblHotkeyAnswer
        Me.Phone_lblHotkeyAnswer.Location = New System.Drawing.Point(10, 47)
        Me.Phone_lblHotkeyAnswer.Name = "Phone_lblHotkeyAnswer"
        Me.Phone_lblHotkeyAnswer.Size = New System.Drawing.Size(100, 20)
        'Phone_cboHotkeyAnswer
        Me.Phone_cboHotkeyAnswer.Location = New System.Drawing.Point(118, 47)
        Me.Phone_cboHotkeyAnswer.Name = "Phone_cboHotkeyAnswer"
        Me.Phone_cboHotkeyAnswer.FormattingEnabled = True
        Me.Phone_cboHotkeyAnswer.Size = New System.Drawing.Size(150, 21)
        'Phone_lblHotkeyTransfer
        Me.Phone_lblHotkeyTransfer.Location = New System.Drawing.Point(10, 74)
        Me.Phone_lblHotkeyTransfer.Name = "Phone_lblHotkeyTransfer"
        Me.Phone_lblHotkeyTransfer.Size = New System.Drawing.Size(100, 20)
        'Phone_cboHotkeyTransfer
        Me.Phone_cboHotkeyTransfer.Location = New System.Drawing.Point(118, 74)
        Me.Phone_cboHotkeyTransfer.Name = "Phone_cboHotkeyTransfer"
        Me.Phone_cboHotkeyTransfer.FormattingEnabled = True
        Me.Phone_cboHotkeyTransfer.Size = New System.Drawing.Size(150, 21)
        ' Flag and close sit right of the hotkey group: Panel_Phone_SizeChanged sizes them from their Left.
        'Phone_grpFlag
        Me.Phone_grpFlag.Controls.Add(Me.Phone_cboFlag)
        Me.Phone_grpFlag.Location = New System.Drawing.Point(298, 245)
        Me.Phone_grpFlag.Name = "Phone_grpFlag"
        Me.Phone_grpFlag.TabStop = False
        Me.Phone_grpFlag.Size = New System.Drawing.Size(250, 51)
        'Phone_cboFlag
        Me.Phone_cboFlag.Location = New System.Drawing.Point(10, 20)
        Me.Phone_cboFlag.Name = "Phone_cboFlag"
        Me.Phone_cboFlag.FormattingEnabled = True
        Me.Phone_cboFlag.Size = New System.Drawing.Size(180, 21)
        'Phone_grpClose
        Me.Phone_grpClose.Controls.Add(Me.Phone_cboClose)
        Me.Phone_grpClose.Location = New System.Drawing.Point(298, 302)
        Me.Phone_grpClose.Name = "Phone_grpClose"
        Me.Phone_grpClose.TabStop = False
        Me.Phone_grpClose.Size = New System.Drawing.Size(250, 51)
        'Phone_cboClose
        Me.Phone_cboClose.Location = New System.Drawing.Point(10, 20)
        Me.Phone_cboClose.Name = "Phone_cboClose"
        Me.Phone_cboClose.FormattingEnabled = True
        Me.Phone_cboClose.Size = New System.Drawing.Size(180, 21)
        'Phone_grpACD
        Me.Phone_grpACD.Controls.Add(Me.Phone_chkACDPin)
        Me.Phone_grpACD.Controls.Add(Me.Phone_txtACDPin)
        Me.Phone_grpACD.Location = New System.Drawing.Point(10, 356)
        Me.Phone_grpACD.Anchor = TopLeftRight
        Me.Phone_grpACD.Name = "Phone_grpACD"
        Me.Phone_grpACD.TabStop = False
        Me.Phone_grpACD.Size = New System.Drawing.Size(520, 52)
        'Phone_chkACDPin
        Me.Phone_chkACDPin.Location = New System.Drawing.Point(10, 20)
        Me.Phone_chkACDPin.Name = "Phone_chkACDPin"
        Me.Phone_chkACDPin.Size = New System.Drawing.Size(150, 22)
        'Phone_txtACDPin
        Me.Phone_txtACDPin.Location = New System.Drawing.Point(168, 20)
        Me.Phone_txtACDPin.Name = "Phone_txtACDPin"
        Me.Phone_txtACDPin.Size = New System.Drawing.Size(220, 20)
        'Phone_grpEmail
        Me.Phone_grpEmail.Controls.Add(Me.Phone_chkEmailMissed)
        Me.Phone_grpEmail.Controls.Add(Me.Phone_txtEmail)
        Me.Phone_grpEmail.Location = New System.Drawing.Point(10, 414)
        Me.Phone_grpEmail.Anchor = TopLeftRight
        Me.Phone_grpEmail.Name = "Phone_grpEmail"
        Me.Phone_grpEmail.TabStop = False
        Me.Phone_grpEmail.Size = New System.Drawing.Size(520, 52)
        'Phone_chkEmailMissed
        Me.Phone_chkEmailMissed.Location = New System.Drawing.Point(10, 20)
        Me.Phone_chkEmailMissed.Name = "Phone_chkEmailMissed"
        Me.Phone_chkEmailMissed.Size = New System.Drawing.Size(150, 22)
        'Phone_txtEmail
        Me.Phone_txtEmail.Location = New System.Drawing.Point(168, 20)
        Me.Phone_txtEmail.Name = "Phone_txtEmail"
        Me.Phone_txtEmail.Size = New System.Drawing.Size(220, 20)
        'Phone_grpOther
        Me.Phone_grpOther.Controls.Add(Me.Phone_lblDoubleClick)
        Me.Phone_grpOther.Controls.Add(Me.Phone_cboDoubleClick)
        Me.Phone_grpOther.Controls.Add(Me.Phone_chkAutoSelectCommunication)
        Me.Phone_grpOther.Location = New System.Drawing.Point(10, 472)
        Me.Phone_grpOther.Anchor = TopLeftRight
        Me.Phone_grpOther.Name = "Phone_grpOther"
        Me.Phone_grpOther.TabStop = False
        Me.Phone_grpOther.Size = New System.Drawing.Size(520, 52)
        'Phone_lblDoubleClick
        Me.Phone_lblDoubleClick.Location = New System.Drawing.Point(10, 20)
        Me.Phone_lblDoubleClick.Name = "Phone_lblDoubleClick"
        Me.Phone_lblDoubleClick.Size = New System.Drawing.Size(120, 20)
        'Phone_cboDoubleClick
        Me.Phone_cboDoubleClick.Location = New System.Drawing.Point(138, 20)
        Me.Phone_cboDoubleClick.Name = "Phone_cboDoubleClick"
        Me.Phone_cboDoubleClick.FormattingEnabled = True
        Me.Phone_cboDoubleClick.Size = New System.Drawing.Size(150, 21)
        'Phone_chkAutoSelectCommunication
        Me.Phone_chkAutoSelectCommunication.Location = New System.Drawing.Point(296, 20)
        Me.Phone_chkAutoSelectCommunication.Name = "Phone_chkAutoSelectCommunication"
        Me.Phone_chkAutoSelectCommunication.Size = New System.Drawing.Size(210, 22)
        'Panel_Mailbox
        Me.Panel_Mailbox.Controls.Add(Me.Mailbox_grpGeneral)
        Me.Panel_Mailbox.Controls.Add(Me.Mailbox_grpUMServer)
        Me.Panel_Mailbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Mailbox.Name = "Panel_Mailbox"
        Me.Panel_Mailbox.AutoScroll = True
        Me.Panel_Mailbox.Size = New System.Drawing.Size(542, 294)
        'Mailbox_grpGeneral
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_chkUsed)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_lblType)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_cboType)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_lblNumber)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_txtNumber)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_lblAuthority)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_txtAuthority)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_lblGreetings)
        Me.Mailbox_grpGeneral.Controls.Add(Me.Mailbox_cboGreetings)
        Me.Mailbox_grpGeneral.Location = New System.Drawing.Point(10, 44)
        Me.Mailbox_grpGeneral.Anchor = TopLeftRight
        Me.Mailbox_grpGeneral.Name = "Mailbox_grpGeneral"
        Me.Mailbox_grpGeneral.TabStop = False
        Me.Mailbox_grpGeneral.Size = New System.Drawing.Size(520, 158)
        'Mailbox_chkUsed
        Me.Mailbox_chkUsed.Location = New System.Drawing.Point(10, 20)
        Me.Mailbox_chkUsed.Name = "Mailbox_chkUsed"
        Me.Mailbox_chkUsed.Size = New System.Drawing.Size(330, 22)
        'Mailbox_lblType
        Me.Mailbox_lblType.Location = New System.Drawing.Point(10, 48)
        Me.Mailbox_lblType.Name = "Mailbox_lblType"
        Me.Mailbox_lblType.Size = New System.Drawing.Size(150, 20)
        'Mailbox_cboType
        Me.Mailbox_cboType.Location = New System.Drawing.Point(168, 48)
        Me.Mailbox_cboType.Name = "Mailbox_cboType"
        Me.Mailbox_cboType.FormattingEnabled = True
        Me.Mailbox_cboType.Size = New System.Drawing.Size(220, 21)
        'Mailbox_lblNumber
        Me.Mailbox_lblNumber.Location = New System.Drawing.Point(10, 75)
        Me.Mailbox_lblNumber.Name = "Mailbox_lblNumber"
        Me.Mailbox_lblNumber.Size = New System.Drawing.Size(150, 20)
        'Mailbox_txtNumber
        Me.Mailbox_txtNumber.Location = New System.Drawing.Point(168, 75)
        Me.Mailbox_txtNumber.Name = "Mailbox_txtNumber"
        Me.Mailbox_txtNumber.Size = New System.Drawing.Size(220, 20)
        'Mailbox_lblAuthority
        Me.Mailbox_lblAuthority.Location = New System.Drawing.Point(10, 101)
        Me.Mailbox_lblAuthority.Name = "Mailbox_lblAuthority"
        Me.Mailbox_lblAuthority.Size = New System.Drawing.Size(150, 20)
        'Mailbox_txtAuthority
        Me.Mailbox_txtAuthority.Location = New System.Drawing.Point(168, 101)
        Me.Mailbox_txtAuthority.Name = "Mailbox_txtAuthority"
        Me.Mailbox_txtAuthority.Size = New System.Drawing.Size(220, 20)
        Me.Mailbox_txtAuthority.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Mailbox_lblGreetings
        Me.Mailbox_lblGreetings.Location = New System.Drawing.Point(10, 127)
        Me.Mailbox_lblGreetings.Name = "Mailbox_lblGreetings"
        Me.Mailbox_lblGreetings.Size = New System.Drawing.Size(150, 20)
        'Mailbox_cboGreetings
        Me.Mailbox_cboGreetings.Location = New System.Drawing.Point(168, 127)
        Me.Mailbox_cboGreetings.Name = "Mailbox_cboGreetings"
        Me.Mailbox_cboGreetings.FormattingEnabled = True
        Me.Mailbox_cboGreetings.Size = New System.Drawing.Size(180, 21)
        'Mailbox_grpUMServer
        Me.Mailbox_grpUMServer.Controls.Add(Me.Mailbox_lblUMServer)
        Me.Mailbox_grpUMServer.Controls.Add(Me.Mailbox_cboUMServer)
        Me.Mailbox_grpUMServer.Controls.Add(Me.Mailbox_cmdDetectUMServer)
        Me.Mailbox_grpUMServer.Controls.Add(Me.Mailbox_lblFAXServer)
        Me.Mailbox_grpUMServer.Controls.Add(Me.Mailbox_cboFax)
        Me.Mailbox_grpUMServer.Location = New System.Drawing.Point(10, 208)
        Me.Mailbox_grpUMServer.Anchor = TopLeftRight
        Me.Mailbox_grpUMServer.Name = "Mailbox_grpUMServer"
        Me.Mailbox_grpUMServer.TabStop = False
        Me.Mailbox_grpUMServer.Size = New System.Drawing.Size(520, 80)
        'Mailbox_lblUMServer
        Me.Mailbox_lblUMServer.Location = New System.Drawing.Point(10, 20)
        Me.Mailbox_lblUMServer.Name = "Mailbox_lblUMServer"
        Me.Mailbox_lblUMServer.Size = New System.Drawing.Size(150, 20)
        'Mailbox_cboUMServer
        Me.Mailbox_cboUMServer.Location = New System.Drawing.Point(168, 20)
        Me.Mailbox_cboUMServer.Name = "Mailbox_cboUMServer"
        Me.Mailbox_cboUMServer.FormattingEnabled = True
        Me.Mailbox_cboUMServer.Size = New System.Drawing.Size(220, 21)
        'Mailbox_cmdDetectUMServer
        Me.Mailbox_cmdDetectUMServer.Location = New System.Drawing.Point(396, 20)
        Me.Mailbox_cmdDetectUMServer.Name = "Mailbox_cmdDetectUMServer"
        Me.Mailbox_cmdDetectUMServer.UseVisualStyleBackColor = True
        Me.Mailbox_cmdDetectUMServer.Size = New System.Drawing.Size(30, 23)
        Me.Mailbox_cmdDetectUMServer.Text = ""
        'Mailbox_lblFAXServer
        Me.Mailbox_lblFAXServer.Location = New System.Drawing.Point(10, 49)
        Me.Mailbox_lblFAXServer.Name = "Mailbox_lblFAXServer"
        Me.Mailbox_lblFAXServer.Size = New System.Drawing.Size(150, 20)
        'Mailbox_cboFax
        Me.Mailbox_cboFax.Location = New System.Drawing.Point(168, 49)
        Me.Mailbox_cboFax.Name = "Mailbox_cboFax"
        Me.Mailbox_cboFax.FormattingEnabled = True
        Me.Mailbox_cboFax.Size = New System.Drawing.Size(220, 21)
        'Panel_Buddy
        Me.Panel_Buddy.Controls.Add(Me.Buddy_tab)
        Me.Panel_Buddy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Buddy.Name = "Panel_Buddy"
        Me.Panel_Buddy.Size = New System.Drawing.Size(582, 406)
        'Buddy_tab
        Me.Buddy_tab.Controls.Add(Me.Buddy_tabPage1)
        Me.Buddy_tab.Controls.Add(Me.Buddy_tabPage2)
        Me.Buddy_tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Buddy_tab.Name = "Buddy_tab"
        Me.Buddy_tab.Size = New System.Drawing.Size(560, 400)
        'Buddy_tabPage1
        Me.Buddy_tabPage1.Controls.Add(Me.Buddy_grpGeneral)
        Me.Buddy_tabPage1.Name = "Buddy_tabPage1"
        Me.Buddy_tabPage1.UseVisualStyleBackColor = True
        Me.Buddy_tabPage1.Size = New System.Drawing.Size(542, 201)
        Me.Buddy_tabPage1.Text = "General"
        'Buddy_grpGeneral
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_chkOnTop)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_lblRows)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_cboRow)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_lblCols)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_cboCol)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_lblDocked)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_cboDocked)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_GridGeneral)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_lblPasswordProtected)
        Me.Buddy_grpGeneral.Controls.Add(Me.Buddy_cmdAllow)
        Me.Buddy_grpGeneral.Location = New System.Drawing.Point(10, 8)
        Me.Buddy_grpGeneral.Name = "Buddy_grpGeneral"
        Me.Buddy_grpGeneral.TabStop = False
        Me.Buddy_grpGeneral.Size = New System.Drawing.Size(520, 187)
        'Buddy_chkOnTop
        Me.Buddy_chkOnTop.Location = New System.Drawing.Point(10, 20)
        Me.Buddy_chkOnTop.Name = "Buddy_chkOnTop"
        Me.Buddy_chkOnTop.Size = New System.Drawing.Size(330, 22)
        'Buddy_lblRows
        Me.Buddy_lblRows.Location = New System.Drawing.Point(10, 48)
        Me.Buddy_lblRows.Name = "Buddy_lblRows"
        Me.Buddy_lblRows.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboRow
        Me.Buddy_cboRow.Location = New System.Drawing.Point(168, 48)
        Me.Buddy_cboRow.Name = "Buddy_cboRow"
        Me.Buddy_cboRow.FormattingEnabled = True
        Me.Buddy_cboRow.Size = New System.Drawing.Size(60, 21)
        'Buddy_lblCols
        Me.Buddy_lblCols.Location = New System.Drawing.Point(236, 48)
        Me.Buddy_lblCols.Name = "Buddy_lblCols"
        Me.Buddy_lblCols.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboCol
        Me.Buddy_cboCol.Location = New System.Drawing.Point(394, 48)
        Me.Buddy_cboCol.Name = "Buddy_cboCol"
        Me.Buddy_cboCol.FormattingEnabled = True
        Me.Buddy_cboCol.Size = New System.Drawing.Size(60, 21)
        'Buddy_lblDocked
        Me.Buddy_lblDocked.Location = New System.Drawing.Point(10, 75)
        Me.Buddy_lblDocked.Name = "Buddy_lblDocked"
        Me.Buddy_lblDocked.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboDocked
        Me.Buddy_cboDocked.Location = New System.Drawing.Point(168, 75)
        Me.Buddy_cboDocked.Name = "Buddy_cboDocked"
        Me.Buddy_cboDocked.FormattingEnabled = True
        Me.Buddy_cboDocked.Size = New System.Drawing.Size(220, 21)
        'Buddy_GridGeneral
        Me.Buddy_GridGeneral.Location = New System.Drawing.Point(10, 102)
        Me.Buddy_GridGeneral.Name = "Buddy_GridGeneral"
        Me.Buddy_GridGeneral.Size = New System.Drawing.Size(450, 46)
        Me.Buddy_GridGeneral.AllowUserToAddRows = False
        Me.Buddy_GridGeneral.AllowUserToDeleteRows = False
        Me.Buddy_GridGeneral.AllowUserToResizeRows = False
        Me.Buddy_GridGeneral.ColumnHeadersVisible = False
        Me.Buddy_GridGeneral.RowHeadersVisible = False
        Me.Buddy_GridGeneral.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Buddy_GridGeneral.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BuddyGeneralCol1, Me.BuddyGeneralCol2})
        'Buddy_lblPasswordProtected
        Me.Buddy_lblPasswordProtected.Location = New System.Drawing.Point(10, 154)
        Me.Buddy_lblPasswordProtected.Name = "Buddy_lblPasswordProtected"
        Me.Buddy_lblPasswordProtected.Size = New System.Drawing.Size(300, 20)
        'Buddy_cmdAllow
        Me.Buddy_cmdAllow.Location = New System.Drawing.Point(318, 154)
        Me.Buddy_cmdAllow.Name = "Buddy_cmdAllow"
        Me.Buddy_cmdAllow.UseVisualStyleBackColor = True
        Me.Buddy_cmdAllow.Size = New System.Drawing.Size(110, 23)
        'Buddy_tabPage2
        Me.Buddy_tabPage2.Controls.Add(Me.Buddy_grpColor)
        Me.Buddy_tabPage2.Name = "Buddy_tabPage2"
        Me.Buddy_tabPage2.UseVisualStyleBackColor = True
        Me.Buddy_tabPage2.Size = New System.Drawing.Size(542, 543)
        Me.Buddy_tabPage2.Text = "Color"
        'Buddy_grpColor
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblGeneral)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_chkUseColor)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblCellStyle)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_chkUseIcon)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_CustomPanel)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_picSample)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_picSamplePhoto)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cmdTextFont)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cmdTextColor)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblText)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cboText)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblPhoto)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cboPhoto)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblState)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cboState)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lstviewColor)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblDeviceState)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cmdColor)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cmdIcon)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_cmdDefaultColors)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_lblOtherIcons)
        Me.Buddy_grpColor.Controls.Add(Me.Buddy_GridVisible)
        Me.Buddy_grpColor.Location = New System.Drawing.Point(10, 8)
        Me.Buddy_grpColor.Name = "Buddy_grpColor"
        Me.Buddy_grpColor.TabStop = False
        Me.Buddy_grpColor.Size = New System.Drawing.Size(520, 529)
        'Buddy_lblGeneral
        Me.Buddy_lblGeneral.Location = New System.Drawing.Point(10, 20)
        Me.Buddy_lblGeneral.Name = "Buddy_lblGeneral"
        Me.Buddy_lblGeneral.Size = New System.Drawing.Size(150, 20)
        'Buddy_chkUseColor
        Me.Buddy_chkUseColor.Location = New System.Drawing.Point(168, 20)
        Me.Buddy_chkUseColor.Name = "Buddy_chkUseColor"
        Me.Buddy_chkUseColor.Size = New System.Drawing.Size(330, 22)
        'Buddy_lblCellStyle
        Me.Buddy_lblCellStyle.Location = New System.Drawing.Point(10, 48)
        Me.Buddy_lblCellStyle.Name = "Buddy_lblCellStyle"
        Me.Buddy_lblCellStyle.Size = New System.Drawing.Size(150, 20)
        'Buddy_chkUseIcon
        Me.Buddy_chkUseIcon.Location = New System.Drawing.Point(168, 48)
        Me.Buddy_chkUseIcon.Name = "Buddy_chkUseIcon"
        Me.Buddy_chkUseIcon.Size = New System.Drawing.Size(330, 22)
        'Buddy_CustomPanel
        Me.Buddy_CustomPanel.Controls.Add(Me.Buddy_picDiversion)
        Me.Buddy_CustomPanel.Controls.Add(Me.Buddy_picInfo)
        Me.Buddy_CustomPanel.Controls.Add(Me.Buddy_picCalendar)
        Me.Buddy_CustomPanel.Controls.Add(Me.Buddy_picLoggedOn)
        Me.Buddy_CustomPanel.Location = New System.Drawing.Point(10, 76)
        Me.Buddy_CustomPanel.Name = "Buddy_CustomPanel"
        Me.Buddy_CustomPanel.Size = New System.Drawing.Size(200, 60)
        'Buddy_picDiversion
        Me.Buddy_picDiversion.Location = New System.Drawing.Point(10, 26)
        Me.Buddy_picDiversion.Name = "Buddy_picDiversion"
        Me.Buddy_picDiversion.Size = New System.Drawing.Size(32, 32)
        'Buddy_picInfo
        Me.Buddy_picInfo.Location = New System.Drawing.Point(50, 26)
        Me.Buddy_picInfo.Name = "Buddy_picInfo"
        Me.Buddy_picInfo.Size = New System.Drawing.Size(32, 32)
        'Buddy_picCalendar
        Me.Buddy_picCalendar.Location = New System.Drawing.Point(90, 26)
        Me.Buddy_picCalendar.Name = "Buddy_picCalendar"
        Me.Buddy_picCalendar.Size = New System.Drawing.Size(32, 32)
        'Buddy_picLoggedOn
        Me.Buddy_picLoggedOn.Location = New System.Drawing.Point(130, 26)
        Me.Buddy_picLoggedOn.Name = "Buddy_picLoggedOn"
        Me.Buddy_picLoggedOn.Size = New System.Drawing.Size(32, 32)
        'Buddy_picSample
        Me.Buddy_picSample.Location = New System.Drawing.Point(218, 76)
        Me.Buddy_picSample.Name = "Buddy_picSample"
        Me.Buddy_picSample.Size = New System.Drawing.Size(60, 60)
        Me.Buddy_picSample.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        'Buddy_picSamplePhoto
        Me.Buddy_picSamplePhoto.Location = New System.Drawing.Point(286, 76)
        Me.Buddy_picSamplePhoto.Name = "Buddy_picSamplePhoto"
        Me.Buddy_picSamplePhoto.Size = New System.Drawing.Size(60, 60)
        Me.Buddy_picSamplePhoto.Visible = False
        'Buddy_cmdTextFont
        Me.Buddy_cmdTextFont.Location = New System.Drawing.Point(10, 142)
        Me.Buddy_cmdTextFont.Name = "Buddy_cmdTextFont"
        Me.Buddy_cmdTextFont.UseVisualStyleBackColor = True
        Me.Buddy_cmdTextFont.Size = New System.Drawing.Size(110, 23)
        'Buddy_cmdTextColor
        Me.Buddy_cmdTextColor.Location = New System.Drawing.Point(128, 142)
        Me.Buddy_cmdTextColor.Name = "Buddy_cmdTextColor"
        Me.Buddy_cmdTextColor.UseVisualStyleBackColor = True
        Me.Buddy_cmdTextColor.Size = New System.Drawing.Size(110, 23)
        'Buddy_lblText
        Me.Buddy_lblText.Location = New System.Drawing.Point(10, 171)
        Me.Buddy_lblText.Name = "Buddy_lblText"
        Me.Buddy_lblText.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboText
        Me.Buddy_cboText.Location = New System.Drawing.Point(168, 171)
        Me.Buddy_cboText.Name = "Buddy_cboText"
        Me.Buddy_cboText.FormattingEnabled = True
        Me.Buddy_cboText.Size = New System.Drawing.Size(220, 21)
        'Buddy_lblPhoto
        Me.Buddy_lblPhoto.Location = New System.Drawing.Point(10, 198)
        Me.Buddy_lblPhoto.Name = "Buddy_lblPhoto"
        Me.Buddy_lblPhoto.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboPhoto
        Me.Buddy_cboPhoto.Location = New System.Drawing.Point(168, 198)
        Me.Buddy_cboPhoto.Name = "Buddy_cboPhoto"
        Me.Buddy_cboPhoto.FormattingEnabled = True
        Me.Buddy_cboPhoto.Size = New System.Drawing.Size(220, 21)
        'Buddy_lblState
        Me.Buddy_lblState.Location = New System.Drawing.Point(10, 225)
        Me.Buddy_lblState.Name = "Buddy_lblState"
        Me.Buddy_lblState.Size = New System.Drawing.Size(150, 20)
        'Buddy_cboState
        Me.Buddy_cboState.Location = New System.Drawing.Point(168, 225)
        Me.Buddy_cboState.Name = "Buddy_cboState"
        Me.Buddy_cboState.FormattingEnabled = True
        Me.Buddy_cboState.Size = New System.Drawing.Size(220, 21)
        'Buddy_lstviewColor
        Me.Buddy_lstviewColor.Location = New System.Drawing.Point(10, 252)
        Me.Buddy_lstviewColor.Name = "Buddy_lstviewColor"
        Me.Buddy_lstviewColor.Size = New System.Drawing.Size(220, 90)
        Me.Buddy_lstviewColor.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.Buddy_lstviewColor.FullRowSelect = True
        Me.Buddy_lstviewColor.HideSelection = False
        Me.Buddy_lstviewColor.MultiSelect = False
        Me.Buddy_lstviewColor.UseCompatibleStateImageBehavior = False
        Me.Buddy_lstviewColor.View = System.Windows.Forms.View.Details
        Me.Buddy_lstviewColor.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        'Buddy_lblDeviceState
        Me.Buddy_lblDeviceState.Location = New System.Drawing.Point(238, 252)
        Me.Buddy_lblDeviceState.Name = "Buddy_lblDeviceState"
        Me.Buddy_lblDeviceState.Size = New System.Drawing.Size(150, 20)
        'Buddy_cmdColor
        Me.Buddy_cmdColor.Location = New System.Drawing.Point(10, 348)
        Me.Buddy_cmdColor.Name = "Buddy_cmdColor"
        Me.Buddy_cmdColor.UseVisualStyleBackColor = True
        Me.Buddy_cmdColor.Size = New System.Drawing.Size(110, 23)
        'Buddy_cmdIcon
        Me.Buddy_cmdIcon.Location = New System.Drawing.Point(128, 348)
        Me.Buddy_cmdIcon.Name = "Buddy_cmdIcon"
        Me.Buddy_cmdIcon.UseVisualStyleBackColor = True
        Me.Buddy_cmdIcon.Size = New System.Drawing.Size(110, 23)
        'Buddy_cmdDefaultColors
        Me.Buddy_cmdDefaultColors.Location = New System.Drawing.Point(246, 348)
        Me.Buddy_cmdDefaultColors.Name = "Buddy_cmdDefaultColors"
        Me.Buddy_cmdDefaultColors.UseVisualStyleBackColor = True
        Me.Buddy_cmdDefaultColors.Size = New System.Drawing.Size(150, 23)
        'Buddy_lblOtherIcons
        Me.Buddy_lblOtherIcons.Location = New System.Drawing.Point(10, 377)
        Me.Buddy_lblOtherIcons.Name = "Buddy_lblOtherIcons"
        Me.Buddy_lblOtherIcons.Size = New System.Drawing.Size(150, 20)
        'Buddy_GridVisible
        Me.Buddy_GridVisible.Location = New System.Drawing.Point(10, 403)
        Me.Buddy_GridVisible.Name = "Buddy_GridVisible"
        Me.Buddy_GridVisible.Size = New System.Drawing.Size(450, 116)
        Me.Buddy_GridVisible.AllowUserToAddRows = False
        Me.Buddy_GridVisible.AllowUserToDeleteRows = False
        Me.Buddy_GridVisible.AllowUserToResizeRows = False
        Me.Buddy_GridVisible.ColumnHeadersVisible = False
        Me.Buddy_GridVisible.RowHeadersVisible = False
        Me.Buddy_GridVisible.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Buddy_GridVisible.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col1, Me.Col2, Me.Col3})
        'Panel_Phonebook
        Me.Panel_Phonebook.Controls.Add(Me.phonebook_TabControlMain)
        Me.Panel_Phonebook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Phonebook.Name = "Panel_Phonebook"
        Me.Panel_Phonebook.Size = New System.Drawing.Size(582, 406)
        'phonebook_TabControlMain
        Me.phonebook_TabControlMain.Controls.Add(Me.phonebook_tabmaingeneral)
        Me.phonebook_TabControlMain.Controls.Add(Me.phonebook_tabmainadvanced)
        Me.phonebook_TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.phonebook_TabControlMain.Name = "phonebook_TabControlMain"
        Me.phonebook_TabControlMain.Size = New System.Drawing.Size(560, 400)
        'phonebook_tabmaingeneral
        Me.phonebook_tabmaingeneral.Controls.Add(Me.Panel_Phonebook2)
        Me.phonebook_tabmaingeneral.Name = "phonebook_tabmaingeneral"
        Me.phonebook_tabmaingeneral.UseVisualStyleBackColor = True
        Me.phonebook_tabmaingeneral.Size = New System.Drawing.Size(604, 420)
        Me.phonebook_tabmaingeneral.Text = "Phonebooks"
        'Panel_Phonebook2
        Me.Panel_Phonebook2.Controls.Add(Me.SplitContainer3)
        Me.Panel_Phonebook2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Phonebook2.Name = "Panel_Phonebook2"
        Me.Panel_Phonebook2.Size = New System.Drawing.Size(582, 406)
        'SplitContainer3
        Me.SplitContainer3.Panel1.Controls.Add(Me.Phonebook_lviewPhonebooks)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Phonebook_TabControl)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Phonebook_lblNoPhonebookSelected)
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Size = New System.Drawing.Size(560, 400)
        Me.SplitContainer3.SplitterDistance = 150
        ' Both lists are checked lists of names whose items carry the book or profile in Tag.
        'Phonebook_lviewPhonebooks
        Me.Phonebook_lviewPhonebooks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Phonebook_lviewPhonebooks.Name = "Phonebook_lviewPhonebooks"
        Me.Phonebook_lviewPhonebooks.Size = New System.Drawing.Size(300, 120)
        Me.Phonebook_lviewPhonebooks.CheckBoxes = True
        Me.Phonebook_lviewPhonebooks.FullRowSelect = True
        Me.Phonebook_lviewPhonebooks.HideSelection = False
        Me.Phonebook_lviewPhonebooks.MultiSelect = False
        Me.Phonebook_lviewPhonebooks.UseCompatibleStateImageBehavior = False
        Me.Phonebook_lviewPhonebooks.View = System.Windows.Forms.View.Details
        Me.Phonebook_lviewPhonebooks.AllowDrop = True
        Me.Phonebook_lviewPhonebooks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.Phonebook_lviewPhonebooks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Header_Name_Book})
        Me.Phonebook_lviewPhonebooks.ContextMenuStrip = Me.Phonebook_ContextMenuStrip
        'Phonebook_TabControl
        Me.Phonebook_TabControl.Controls.Add(Phonebook_TabGeneral)
        Me.Phonebook_TabControl.Controls.Add(Me.FieldPage)
        Me.Phonebook_TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Phonebook_TabControl.Name = "Phonebook_TabControl"
        Me.Phonebook_TabControl.Size = New System.Drawing.Size(560, 400)
        Me.Phonebook_TabControl.Visible = False
        ' Phonebook_TabControl needs a first page besides FieldPage, which the type handler removes
        ' and adds again (PropertiesForm.NewAndPhonebookType.vb); it is not among the fields, so it is local.
        'Phonebook_TabGeneral
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_lblPhonebookName)
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_txtPhonebookName)
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_lblType)
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_cboType)
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_chkSpeech)
        Phonebook_TabGeneral.Controls.Add(Me.Phonebook_grpGeneral)
        Phonebook_TabGeneral.Name = "Phonebook_TabGeneral"
        Phonebook_TabGeneral.UseVisualStyleBackColor = True
        Phonebook_TabGeneral.Size = New System.Drawing.Size(520, 425)
        Phonebook_TabGeneral.Text = "General"
        'Phonebook_lblPhonebookName
        Me.Phonebook_lblPhonebookName.Location = New System.Drawing.Point(10, 8)
        Me.Phonebook_lblPhonebookName.Name = "Phonebook_lblPhonebookName"
        Me.Phonebook_lblPhonebookName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtPhonebookName
        Me.Phonebook_txtPhonebookName.Location = New System.Drawing.Point(128, 8)
        Me.Phonebook_txtPhonebookName.Name = "Phonebook_txtPhonebookName"
        Me.Phonebook_txtPhonebookName.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblType
        Me.Phonebook_lblType.Location = New System.Drawing.Point(10, 34)
        Me.Phonebook_lblType.Name = "Phonebook_lblType"
        Me.Phonebook_lblType.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboType
        Me.Phonebook_cboType.Location = New System.Drawing.Point(128, 34)
        Me.Phonebook_cboType.Name = "Phonebook_cboType"
        Me.Phonebook_cboType.FormattingEnabled = True
        Me.Phonebook_cboType.Size = New System.Drawing.Size(200, 21)
        Me.Phonebook_cboType.Items.AddRange(New Object() {"File", "Web", "Central (RemoteAgent Server)", "Outlook contacts", "Outlook address list", "Lotus Notes", "David", "SQL Server", "LDAP", "Excel", "Access", "ODBC", "Google contacts"})
        'Phonebook_chkSpeech
        Me.Phonebook_chkSpeech.Location = New System.Drawing.Point(10, 61)
        Me.Phonebook_chkSpeech.Name = "Phonebook_chkSpeech"
        Me.Phonebook_chkSpeech.Size = New System.Drawing.Size(330, 22)
        'Phonebook_grpGeneral
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblFilename)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_cboFilename)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblUrl)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtUrl)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblUrlSearch)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtUrlSearch)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblUrlSearchName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtUrlSearchName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_llWebBooks)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkAutolink)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkACDLoggedOn)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkOpenBrowser)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblOLFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtOLFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtOLFolderID)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_cmdOLFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblLNFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtLNFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblDavidFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_txtDavidFolderName)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkCutTrunkAccessCode)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkSynch)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_chkPopup)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblRemark)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_lblRemarkText)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelSQL1)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelLDAP1)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelExcel1)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelAccess1)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelODBC1)
        Me.Phonebook_grpGeneral.Controls.Add(Me.Phonebook_PanelGoogle)
        Me.Phonebook_grpGeneral.Location = New System.Drawing.Point(10, 89)
        Me.Phonebook_grpGeneral.Name = "Phonebook_grpGeneral"
        Me.Phonebook_grpGeneral.TabStop = False
        Me.Phonebook_grpGeneral.Size = New System.Drawing.Size(370, 330)
        'Phonebook_lblFilename
        Me.Phonebook_lblFilename.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblFilename.Name = "Phonebook_lblFilename"
        Me.Phonebook_lblFilename.Size = New System.Drawing.Size(300, 20)
        'Phonebook_cboFilename
        Me.Phonebook_cboFilename.Location = New System.Drawing.Point(10, 46)
        Me.Phonebook_cboFilename.Name = "Phonebook_cboFilename"
        Me.Phonebook_cboFilename.FormattingEnabled = True
        Me.Phonebook_cboFilename.Size = New System.Drawing.Size(300, 21)
        'Phonebook_lblUrl
        Me.Phonebook_lblUrl.Location = New System.Drawing.Point(10, 73)
        Me.Phonebook_lblUrl.Name = "Phonebook_lblUrl"
        Me.Phonebook_lblUrl.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtUrl
        Me.Phonebook_txtUrl.Location = New System.Drawing.Point(10, 99)
        Me.Phonebook_txtUrl.Name = "Phonebook_txtUrl"
        Me.Phonebook_txtUrl.Size = New System.Drawing.Size(300, 20)
        'Phonebook_lblUrlSearch
        Me.Phonebook_lblUrlSearch.Location = New System.Drawing.Point(10, 125)
        Me.Phonebook_lblUrlSearch.Name = "Phonebook_lblUrlSearch"
        Me.Phonebook_lblUrlSearch.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtUrlSearch
        Me.Phonebook_txtUrlSearch.Location = New System.Drawing.Point(10, 151)
        Me.Phonebook_txtUrlSearch.Name = "Phonebook_txtUrlSearch"
        Me.Phonebook_txtUrlSearch.Size = New System.Drawing.Size(300, 20)
        'Phonebook_lblUrlSearchName
        Me.Phonebook_lblUrlSearchName.Location = New System.Drawing.Point(10, 177)
        Me.Phonebook_lblUrlSearchName.Name = "Phonebook_lblUrlSearchName"
        Me.Phonebook_lblUrlSearchName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtUrlSearchName
        Me.Phonebook_txtUrlSearchName.Location = New System.Drawing.Point(10, 203)
        Me.Phonebook_txtUrlSearchName.Name = "Phonebook_txtUrlSearchName"
        Me.Phonebook_txtUrlSearchName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_llWebBooks
        Me.Phonebook_llWebBooks.Location = New System.Drawing.Point(10, 229)
        Me.Phonebook_llWebBooks.Name = "Phonebook_llWebBooks"
        Me.Phonebook_llWebBooks.Size = New System.Drawing.Size(220, 20)
        'Phonebook_chkAutolink
        Me.Phonebook_chkAutolink.Location = New System.Drawing.Point(10, 255)
        Me.Phonebook_chkAutolink.Name = "Phonebook_chkAutolink"
        Me.Phonebook_chkAutolink.Size = New System.Drawing.Size(330, 22)
        'Phonebook_chkACDLoggedOn
        Me.Phonebook_chkACDLoggedOn.Location = New System.Drawing.Point(10, 283)
        Me.Phonebook_chkACDLoggedOn.Name = "Phonebook_chkACDLoggedOn"
        Me.Phonebook_chkACDLoggedOn.Size = New System.Drawing.Size(330, 22)
        'Phonebook_chkOpenBrowser
        Me.Phonebook_chkOpenBrowser.Location = New System.Drawing.Point(10, 311)
        Me.Phonebook_chkOpenBrowser.Name = "Phonebook_chkOpenBrowser"
        Me.Phonebook_chkOpenBrowser.Size = New System.Drawing.Size(330, 22)
        'Phonebook_lblOLFolderName
        Me.Phonebook_lblOLFolderName.Location = New System.Drawing.Point(10, 339)
        Me.Phonebook_lblOLFolderName.Name = "Phonebook_lblOLFolderName"
        Me.Phonebook_lblOLFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtOLFolderName
        Me.Phonebook_txtOLFolderName.Location = New System.Drawing.Point(10, 365)
        Me.Phonebook_txtOLFolderName.Name = "Phonebook_txtOLFolderName"
        Me.Phonebook_txtOLFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtOLFolderID
        Me.Phonebook_txtOLFolderID.Location = New System.Drawing.Point(318, 365)
        Me.Phonebook_txtOLFolderID.Name = "Phonebook_txtOLFolderID"
        Me.Phonebook_txtOLFolderID.Size = New System.Drawing.Size(220, 20)
        Me.Phonebook_txtOLFolderID.Visible = False
        'Phonebook_cmdOLFolderName
        Me.Phonebook_cmdOLFolderName.Location = New System.Drawing.Point(10, 391)
        Me.Phonebook_cmdOLFolderName.Name = "Phonebook_cmdOLFolderName"
        Me.Phonebook_cmdOLFolderName.UseVisualStyleBackColor = True
        Me.Phonebook_cmdOLFolderName.Size = New System.Drawing.Size(110, 23)
        'Phonebook_lblLNFolderName
        Me.Phonebook_lblLNFolderName.Location = New System.Drawing.Point(10, 420)
        Me.Phonebook_lblLNFolderName.Name = "Phonebook_lblLNFolderName"
        Me.Phonebook_lblLNFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtLNFolderName
        Me.Phonebook_txtLNFolderName.Location = New System.Drawing.Point(10, 446)
        Me.Phonebook_txtLNFolderName.Name = "Phonebook_txtLNFolderName"
        Me.Phonebook_txtLNFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_lblDavidFolderName
        Me.Phonebook_lblDavidFolderName.Location = New System.Drawing.Point(10, 472)
        Me.Phonebook_lblDavidFolderName.Name = "Phonebook_lblDavidFolderName"
        Me.Phonebook_lblDavidFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_txtDavidFolderName
        Me.Phonebook_txtDavidFolderName.Location = New System.Drawing.Point(10, 498)
        Me.Phonebook_txtDavidFolderName.Name = "Phonebook_txtDavidFolderName"
        Me.Phonebook_txtDavidFolderName.Size = New System.Drawing.Size(300, 20)
        'Phonebook_chkCutTrunkAccessCode
        Me.Phonebook_chkCutTrunkAccessCode.Location = New System.Drawing.Point(10, 524)
        Me.Phonebook_chkCutTrunkAccessCode.Name = "Phonebook_chkCutTrunkAccessCode"
        Me.Phonebook_chkCutTrunkAccessCode.Size = New System.Drawing.Size(330, 22)
        'Phonebook_chkSynch
        Me.Phonebook_chkSynch.Location = New System.Drawing.Point(10, 552)
        Me.Phonebook_chkSynch.Name = "Phonebook_chkSynch"
        Me.Phonebook_chkSynch.Size = New System.Drawing.Size(330, 22)
        'Phonebook_chkPopup
        Me.Phonebook_chkPopup.Location = New System.Drawing.Point(10, 580)
        Me.Phonebook_chkPopup.Name = "Phonebook_chkPopup"
        Me.Phonebook_chkPopup.Size = New System.Drawing.Size(330, 22)
        'Phonebook_lblRemark
        Me.Phonebook_lblRemark.Location = New System.Drawing.Point(10, 608)
        Me.Phonebook_lblRemark.Name = "Phonebook_lblRemark"
        Me.Phonebook_lblRemark.Size = New System.Drawing.Size(150, 20)
        'Phonebook_lblRemarkText
        Me.Phonebook_lblRemarkText.Location = New System.Drawing.Point(10, 634)
        Me.Phonebook_lblRemarkText.Name = "Phonebook_lblRemarkText"
        Me.Phonebook_lblRemarkText.Size = New System.Drawing.Size(400, 40)
        'Phonebook_PanelSQL1
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_lblSQLServer)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_cboSQLServer)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_lblSQLDatabase)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_cboSQLDatabase)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_lblSQLTable)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_cboSQLTable)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_lblSQLUser)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_txtSQLUser)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_lblSQLPW)
        Me.Phonebook_PanelSQL1.Controls.Add(Me.Phonebook_txtSQLPW)
        Me.Phonebook_PanelSQL1.Location = New System.Drawing.Point(10, 680)
        Me.Phonebook_PanelSQL1.Name = "Phonebook_PanelSQL1"
        Me.Phonebook_PanelSQL1.Size = New System.Drawing.Size(340, 153)
        'Phonebook_lblSQLServer
        Me.Phonebook_lblSQLServer.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblSQLServer.Name = "Phonebook_lblSQLServer"
        Me.Phonebook_lblSQLServer.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboSQLServer
        Me.Phonebook_cboSQLServer.Location = New System.Drawing.Point(128, 20)
        Me.Phonebook_cboSQLServer.Name = "Phonebook_cboSQLServer"
        Me.Phonebook_cboSQLServer.FormattingEnabled = True
        Me.Phonebook_cboSQLServer.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblSQLDatabase
        Me.Phonebook_lblSQLDatabase.Location = New System.Drawing.Point(10, 47)
        Me.Phonebook_lblSQLDatabase.Name = "Phonebook_lblSQLDatabase"
        Me.Phonebook_lblSQLDatabase.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboSQLDatabase
        Me.Phonebook_cboSQLDatabase.Location = New System.Drawing.Point(128, 47)
        Me.Phonebook_cboSQLDatabase.Name = "Phonebook_cboSQLDatabase"
        Me.Phonebook_cboSQLDatabase.FormattingEnabled = True
        Me.Phonebook_cboSQLDatabase.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblSQLTable
        Me.Phonebook_lblSQLTable.Location = New System.Drawing.Point(10, 74)
        Me.Phonebook_lblSQLTable.Name = "Phonebook_lblSQLTable"
        Me.Phonebook_lblSQLTable.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboSQLTable
        Me.Phonebook_cboSQLTable.Location = New System.Drawing.Point(128, 74)
        Me.Phonebook_cboSQLTable.Name = "Phonebook_cboSQLTable"
        Me.Phonebook_cboSQLTable.FormattingEnabled = True
        Me.Phonebook_cboSQLTable.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblSQLUser
        Me.Phonebook_lblSQLUser.Location = New System.Drawing.Point(10, 101)
        Me.Phonebook_lblSQLUser.Name = "Phonebook_lblSQLUser"
        Me.Phonebook_lblSQLUser.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtSQLUser
        Me.Phonebook_txtSQLUser.Location = New System.Drawing.Point(128, 101)
        Me.Phonebook_txtSQLUser.Name = "Phonebook_txtSQLUser"
        Me.Phonebook_txtSQLUser.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblSQLPW
        Me.Phonebook_lblSQLPW.Location = New System.Drawing.Point(10, 127)
        Me.Phonebook_lblSQLPW.Name = "Phonebook_lblSQLPW"
        Me.Phonebook_lblSQLPW.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtSQLPW
        Me.Phonebook_txtSQLPW.Location = New System.Drawing.Point(128, 127)
        Me.Phonebook_txtSQLPW.Name = "Phonebook_txtSQLPW"
        Me.Phonebook_txtSQLPW.Size = New System.Drawing.Size(200, 20)
        Me.Phonebook_txtSQLPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Phonebook_PanelLDAP1
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPServer)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPServer)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPPort)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPPort)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPDN)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPDN)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPFilter)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPFilter)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPUser)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPUser)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPPW)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPPW)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPSizeLimit)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPSizeLimit)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_lblLDAPPageSize)
        Me.Phonebook_PanelLDAP1.Controls.Add(Me.Phonebook_txtLDAPPageSize)
        Me.Phonebook_PanelLDAP1.Location = New System.Drawing.Point(10, 839)
        Me.Phonebook_PanelLDAP1.Name = "Phonebook_PanelLDAP1"
        Me.Phonebook_PanelLDAP1.Size = New System.Drawing.Size(340, 216)
        'Phonebook_lblLDAPServer
        Me.Phonebook_lblLDAPServer.Location = New System.Drawing.Point(10, 8)
        Me.Phonebook_lblLDAPServer.Name = "Phonebook_lblLDAPServer"
        Me.Phonebook_lblLDAPServer.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPServer
        Me.Phonebook_txtLDAPServer.Location = New System.Drawing.Point(128, 8)
        Me.Phonebook_txtLDAPServer.Name = "Phonebook_txtLDAPServer"
        Me.Phonebook_txtLDAPServer.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblLDAPPort
        Me.Phonebook_lblLDAPPort.Location = New System.Drawing.Point(10, 34)
        Me.Phonebook_lblLDAPPort.Name = "Phonebook_lblLDAPPort"
        Me.Phonebook_lblLDAPPort.Size = New System.Drawing.Size(110, 20)
        Me.Phonebook_lblLDAPPort.Text = "Port:"
        'Phonebook_txtLDAPPort
        Me.Phonebook_txtLDAPPort.Location = New System.Drawing.Point(128, 34)
        Me.Phonebook_txtLDAPPort.Name = "Phonebook_txtLDAPPort"
        Me.Phonebook_txtLDAPPort.Size = New System.Drawing.Size(60, 20)
        'Phonebook_lblLDAPDN
        Me.Phonebook_lblLDAPDN.Location = New System.Drawing.Point(10, 60)
        Me.Phonebook_lblLDAPDN.Name = "Phonebook_lblLDAPDN"
        Me.Phonebook_lblLDAPDN.Size = New System.Drawing.Size(110, 20)
        Me.Phonebook_lblLDAPDN.Text = "Base DN:"
        'Phonebook_txtLDAPDN
        Me.Phonebook_txtLDAPDN.Location = New System.Drawing.Point(128, 60)
        Me.Phonebook_txtLDAPDN.Name = "Phonebook_txtLDAPDN"
        Me.Phonebook_txtLDAPDN.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblLDAPFilter
        Me.Phonebook_lblLDAPFilter.Location = New System.Drawing.Point(10, 86)
        Me.Phonebook_lblLDAPFilter.Name = "Phonebook_lblLDAPFilter"
        Me.Phonebook_lblLDAPFilter.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPFilter
        Me.Phonebook_txtLDAPFilter.Location = New System.Drawing.Point(128, 86)
        Me.Phonebook_txtLDAPFilter.Name = "Phonebook_txtLDAPFilter"
        Me.Phonebook_txtLDAPFilter.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblLDAPUser
        Me.Phonebook_lblLDAPUser.Location = New System.Drawing.Point(10, 112)
        Me.Phonebook_lblLDAPUser.Name = "Phonebook_lblLDAPUser"
        Me.Phonebook_lblLDAPUser.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPUser
        Me.Phonebook_txtLDAPUser.Location = New System.Drawing.Point(128, 112)
        Me.Phonebook_txtLDAPUser.Name = "Phonebook_txtLDAPUser"
        Me.Phonebook_txtLDAPUser.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblLDAPPW
        Me.Phonebook_lblLDAPPW.Location = New System.Drawing.Point(10, 138)
        Me.Phonebook_lblLDAPPW.Name = "Phonebook_lblLDAPPW"
        Me.Phonebook_lblLDAPPW.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPPW
        Me.Phonebook_txtLDAPPW.Location = New System.Drawing.Point(128, 138)
        Me.Phonebook_txtLDAPPW.Name = "Phonebook_txtLDAPPW"
        Me.Phonebook_txtLDAPPW.Size = New System.Drawing.Size(200, 20)
        Me.Phonebook_txtLDAPPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Phonebook_lblLDAPSizeLimit
        Me.Phonebook_lblLDAPSizeLimit.Location = New System.Drawing.Point(10, 164)
        Me.Phonebook_lblLDAPSizeLimit.Name = "Phonebook_lblLDAPSizeLimit"
        Me.Phonebook_lblLDAPSizeLimit.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPSizeLimit
        Me.Phonebook_txtLDAPSizeLimit.Location = New System.Drawing.Point(128, 164)
        Me.Phonebook_txtLDAPSizeLimit.Name = "Phonebook_txtLDAPSizeLimit"
        Me.Phonebook_txtLDAPSizeLimit.Size = New System.Drawing.Size(60, 20)
        'Phonebook_lblLDAPPageSize
        Me.Phonebook_lblLDAPPageSize.Location = New System.Drawing.Point(10, 190)
        Me.Phonebook_lblLDAPPageSize.Name = "Phonebook_lblLDAPPageSize"
        Me.Phonebook_lblLDAPPageSize.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtLDAPPageSize
        Me.Phonebook_txtLDAPPageSize.Location = New System.Drawing.Point(128, 190)
        Me.Phonebook_txtLDAPPageSize.Name = "Phonebook_txtLDAPPageSize"
        Me.Phonebook_txtLDAPPageSize.Size = New System.Drawing.Size(60, 20)
        'Phonebook_PanelExcel1
        Me.Phonebook_PanelExcel1.Controls.Add(Me.Phonebook_lblExcelFileName)
        Me.Phonebook_PanelExcel1.Controls.Add(Me.Phonebook_cboExcelFileName)
        Me.Phonebook_PanelExcel1.Controls.Add(Me.Phonebook_lblExcelSheetName)
        Me.Phonebook_PanelExcel1.Controls.Add(Me.Phonebook_cboExcelSheetName)
        Me.Phonebook_PanelExcel1.Location = New System.Drawing.Point(10, 1061)
        Me.Phonebook_PanelExcel1.Name = "Phonebook_PanelExcel1"
        Me.Phonebook_PanelExcel1.Size = New System.Drawing.Size(340, 74)
        'Phonebook_lblExcelFileName
        Me.Phonebook_lblExcelFileName.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblExcelFileName.Name = "Phonebook_lblExcelFileName"
        Me.Phonebook_lblExcelFileName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboExcelFileName
        Me.Phonebook_cboExcelFileName.Location = New System.Drawing.Point(128, 20)
        Me.Phonebook_cboExcelFileName.Name = "Phonebook_cboExcelFileName"
        Me.Phonebook_cboExcelFileName.FormattingEnabled = True
        Me.Phonebook_cboExcelFileName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblExcelSheetName
        Me.Phonebook_lblExcelSheetName.Location = New System.Drawing.Point(10, 47)
        Me.Phonebook_lblExcelSheetName.Name = "Phonebook_lblExcelSheetName"
        Me.Phonebook_lblExcelSheetName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboExcelSheetName
        Me.Phonebook_cboExcelSheetName.Location = New System.Drawing.Point(128, 47)
        Me.Phonebook_cboExcelSheetName.Name = "Phonebook_cboExcelSheetName"
        Me.Phonebook_cboExcelSheetName.FormattingEnabled = True
        Me.Phonebook_cboExcelSheetName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_PanelAccess1
        Me.Phonebook_PanelAccess1.Controls.Add(Me.Phonebook_lblAccessFileName)
        Me.Phonebook_PanelAccess1.Controls.Add(Me.Phonebook_cboAccessFileName)
        Me.Phonebook_PanelAccess1.Controls.Add(Me.Phonebook_lblAccessTableName)
        Me.Phonebook_PanelAccess1.Controls.Add(Me.Phonebook_cboAccessTableName)
        Me.Phonebook_PanelAccess1.Location = New System.Drawing.Point(10, 1141)
        Me.Phonebook_PanelAccess1.Name = "Phonebook_PanelAccess1"
        Me.Phonebook_PanelAccess1.Size = New System.Drawing.Size(340, 74)
        'Phonebook_lblAccessFileName
        Me.Phonebook_lblAccessFileName.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblAccessFileName.Name = "Phonebook_lblAccessFileName"
        Me.Phonebook_lblAccessFileName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboAccessFileName
        Me.Phonebook_cboAccessFileName.Location = New System.Drawing.Point(128, 20)
        Me.Phonebook_cboAccessFileName.Name = "Phonebook_cboAccessFileName"
        Me.Phonebook_cboAccessFileName.FormattingEnabled = True
        Me.Phonebook_cboAccessFileName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblAccessTableName
        Me.Phonebook_lblAccessTableName.Location = New System.Drawing.Point(10, 47)
        Me.Phonebook_lblAccessTableName.Name = "Phonebook_lblAccessTableName"
        Me.Phonebook_lblAccessTableName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboAccessTableName
        Me.Phonebook_cboAccessTableName.Location = New System.Drawing.Point(128, 47)
        Me.Phonebook_cboAccessTableName.Name = "Phonebook_cboAccessTableName"
        Me.Phonebook_cboAccessTableName.FormattingEnabled = True
        Me.Phonebook_cboAccessTableName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_PanelODBC1
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_lblODBCName)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_cboODBCName)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_lblODBCTableName)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_cboODBCTableName)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_lblODBCUser)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_txtODBCUser)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_lblODBCPW)
        Me.Phonebook_PanelODBC1.Controls.Add(Me.Phonebook_txtODBCPW)
        Me.Phonebook_PanelODBC1.Location = New System.Drawing.Point(10, 1221)
        Me.Phonebook_PanelODBC1.Name = "Phonebook_PanelODBC1"
        Me.Phonebook_PanelODBC1.Size = New System.Drawing.Size(340, 126)
        'Phonebook_lblODBCName
        Me.Phonebook_lblODBCName.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblODBCName.Name = "Phonebook_lblODBCName"
        Me.Phonebook_lblODBCName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboODBCName
        Me.Phonebook_cboODBCName.Location = New System.Drawing.Point(128, 20)
        Me.Phonebook_cboODBCName.Name = "Phonebook_cboODBCName"
        Me.Phonebook_cboODBCName.FormattingEnabled = True
        Me.Phonebook_cboODBCName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblODBCTableName
        Me.Phonebook_lblODBCTableName.Location = New System.Drawing.Point(10, 47)
        Me.Phonebook_lblODBCTableName.Name = "Phonebook_lblODBCTableName"
        Me.Phonebook_lblODBCTableName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboODBCTableName
        Me.Phonebook_cboODBCTableName.Location = New System.Drawing.Point(128, 47)
        Me.Phonebook_cboODBCTableName.Name = "Phonebook_cboODBCTableName"
        Me.Phonebook_cboODBCTableName.FormattingEnabled = True
        Me.Phonebook_cboODBCTableName.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblODBCUser
        Me.Phonebook_lblODBCUser.Location = New System.Drawing.Point(10, 74)
        Me.Phonebook_lblODBCUser.Name = "Phonebook_lblODBCUser"
        Me.Phonebook_lblODBCUser.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtODBCUser
        Me.Phonebook_txtODBCUser.Location = New System.Drawing.Point(128, 74)
        Me.Phonebook_txtODBCUser.Name = "Phonebook_txtODBCUser"
        Me.Phonebook_txtODBCUser.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblODBCPW
        Me.Phonebook_lblODBCPW.Location = New System.Drawing.Point(10, 100)
        Me.Phonebook_lblODBCPW.Name = "Phonebook_lblODBCPW"
        Me.Phonebook_lblODBCPW.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtODBCPW
        Me.Phonebook_txtODBCPW.Location = New System.Drawing.Point(128, 100)
        Me.Phonebook_txtODBCPW.Name = "Phonebook_txtODBCPW"
        Me.Phonebook_txtODBCPW.Size = New System.Drawing.Size(200, 20)
        Me.Phonebook_txtODBCPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Phonebook_PanelGoogle
        Me.Phonebook_PanelGoogle.Controls.Add(Me.Phonebook_lblGoogleUser)
        Me.Phonebook_PanelGoogle.Controls.Add(Me.Phonebook_txtGoogleUser)
        Me.Phonebook_PanelGoogle.Controls.Add(Me.Phonebook_lblGooglePW)
        Me.Phonebook_PanelGoogle.Controls.Add(Me.Phonebook_txtGooglePW)
        Me.Phonebook_PanelGoogle.Location = New System.Drawing.Point(10, 1353)
        Me.Phonebook_PanelGoogle.Name = "Phonebook_PanelGoogle"
        Me.Phonebook_PanelGoogle.Size = New System.Drawing.Size(340, 72)
        'Phonebook_lblGoogleUser
        Me.Phonebook_lblGoogleUser.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_lblGoogleUser.Name = "Phonebook_lblGoogleUser"
        Me.Phonebook_lblGoogleUser.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtGoogleUser
        Me.Phonebook_txtGoogleUser.Location = New System.Drawing.Point(128, 20)
        Me.Phonebook_txtGoogleUser.Name = "Phonebook_txtGoogleUser"
        Me.Phonebook_txtGoogleUser.Size = New System.Drawing.Size(200, 20)
        'Phonebook_lblGooglePW
        Me.Phonebook_lblGooglePW.Location = New System.Drawing.Point(10, 46)
        Me.Phonebook_lblGooglePW.Name = "Phonebook_lblGooglePW"
        Me.Phonebook_lblGooglePW.Size = New System.Drawing.Size(110, 20)
        'Phonebook_txtGooglePW
        Me.Phonebook_txtGooglePW.Location = New System.Drawing.Point(128, 46)
        Me.Phonebook_txtGooglePW.Name = "Phonebook_txtGooglePW"
        Me.Phonebook_txtGooglePW.Size = New System.Drawing.Size(200, 20)
        Me.Phonebook_txtGooglePW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'FieldPage
        Me.FieldPage.Controls.Add(Me.Phonebook_lblFieldName)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldName1)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldName2)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldName3)
        Me.FieldPage.Controls.Add(Me.Phonebook_lblFieldAddress)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldAddress1)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldAddress2)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldAddress3)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldAddress4)
        Me.FieldPage.Controls.Add(Me.Phonebook_lblEmail)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldEmail)
        Me.FieldPage.Controls.Add(Me.Phonebook_lblFieldTSAPIServer)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldTSAPIServer)
        Me.FieldPage.Controls.Add(Me.Phonebook_lblID)
        Me.FieldPage.Controls.Add(Me.Phonebook_cboFieldID)
        Me.FieldPage.Controls.Add(Me.Phonebook_lblFieldPhone)
        Me.FieldPage.Controls.Add(Me.Phonebook_lviewFieldPhone)
        Me.FieldPage.Controls.Add(Me.Phonebook_cmdFieldAdd)
        Me.FieldPage.Controls.Add(Me.Phonebook_cmdFieldRemove)
        Me.FieldPage.Name = "FieldPage"
        Me.FieldPage.UseVisualStyleBackColor = True
        Me.FieldPage.Size = New System.Drawing.Size(520, 351)
        Me.FieldPage.Text = "Fields"
        'Phonebook_lblFieldName
        Me.Phonebook_lblFieldName.Location = New System.Drawing.Point(10, 8)
        Me.Phonebook_lblFieldName.Name = "Phonebook_lblFieldName"
        Me.Phonebook_lblFieldName.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboFieldName1
        Me.Phonebook_cboFieldName1.Location = New System.Drawing.Point(128, 8)
        Me.Phonebook_cboFieldName1.Name = "Phonebook_cboFieldName1"
        Me.Phonebook_cboFieldName1.FormattingEnabled = True
        Me.Phonebook_cboFieldName1.Size = New System.Drawing.Size(90, 21)
        'Phonebook_cboFieldName2
        Me.Phonebook_cboFieldName2.Location = New System.Drawing.Point(226, 8)
        Me.Phonebook_cboFieldName2.Name = "Phonebook_cboFieldName2"
        Me.Phonebook_cboFieldName2.FormattingEnabled = True
        Me.Phonebook_cboFieldName2.Size = New System.Drawing.Size(90, 21)
        'Phonebook_cboFieldName3
        Me.Phonebook_cboFieldName3.Location = New System.Drawing.Point(324, 8)
        Me.Phonebook_cboFieldName3.Name = "Phonebook_cboFieldName3"
        Me.Phonebook_cboFieldName3.FormattingEnabled = True
        Me.Phonebook_cboFieldName3.Size = New System.Drawing.Size(90, 21)
        'Phonebook_lblFieldAddress
        Me.Phonebook_lblFieldAddress.Location = New System.Drawing.Point(10, 35)
        Me.Phonebook_lblFieldAddress.Name = "Phonebook_lblFieldAddress"
        Me.Phonebook_lblFieldAddress.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboFieldAddress1
        Me.Phonebook_cboFieldAddress1.Location = New System.Drawing.Point(128, 35)
        Me.Phonebook_cboFieldAddress1.Name = "Phonebook_cboFieldAddress1"
        Me.Phonebook_cboFieldAddress1.FormattingEnabled = True
        Me.Phonebook_cboFieldAddress1.Size = New System.Drawing.Size(90, 21)
        'Phonebook_cboFieldAddress2
        Me.Phonebook_cboFieldAddress2.Location = New System.Drawing.Point(226, 35)
        Me.Phonebook_cboFieldAddress2.Name = "Phonebook_cboFieldAddress2"
        Me.Phonebook_cboFieldAddress2.FormattingEnabled = True
        Me.Phonebook_cboFieldAddress2.Size = New System.Drawing.Size(90, 21)
        'Phonebook_cboFieldAddress3
        Me.Phonebook_cboFieldAddress3.Location = New System.Drawing.Point(128, 62)
        Me.Phonebook_cboFieldAddress3.Name = "Phonebook_cboFieldAddress3"
        Me.Phonebook_cboFieldAddress3.FormattingEnabled = True
        Me.Phonebook_cboFieldAddress3.Size = New System.Drawing.Size(90, 21)
        'Phonebook_cboFieldAddress4
        Me.Phonebook_cboFieldAddress4.Location = New System.Drawing.Point(226, 62)
        Me.Phonebook_cboFieldAddress4.Name = "Phonebook_cboFieldAddress4"
        Me.Phonebook_cboFieldAddress4.FormattingEnabled = True
        Me.Phonebook_cboFieldAddress4.Size = New System.Drawing.Size(90, 21)
        'Phonebook_lblEmail
        Me.Phonebook_lblEmail.Location = New System.Drawing.Point(10, 89)
        Me.Phonebook_lblEmail.Name = "Phonebook_lblEmail"
        Me.Phonebook_lblEmail.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboFieldEmail
        Me.Phonebook_cboFieldEmail.Location = New System.Drawing.Point(128, 89)
        Me.Phonebook_cboFieldEmail.Name = "Phonebook_cboFieldEmail"
        Me.Phonebook_cboFieldEmail.FormattingEnabled = True
        Me.Phonebook_cboFieldEmail.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblFieldTSAPIServer
        Me.Phonebook_lblFieldTSAPIServer.Location = New System.Drawing.Point(10, 116)
        Me.Phonebook_lblFieldTSAPIServer.Name = "Phonebook_lblFieldTSAPIServer"
        Me.Phonebook_lblFieldTSAPIServer.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboFieldTSAPIServer
        Me.Phonebook_cboFieldTSAPIServer.Location = New System.Drawing.Point(128, 116)
        Me.Phonebook_cboFieldTSAPIServer.Name = "Phonebook_cboFieldTSAPIServer"
        Me.Phonebook_cboFieldTSAPIServer.FormattingEnabled = True
        Me.Phonebook_cboFieldTSAPIServer.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblID
        Me.Phonebook_lblID.Location = New System.Drawing.Point(10, 143)
        Me.Phonebook_lblID.Name = "Phonebook_lblID"
        Me.Phonebook_lblID.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboFieldID
        Me.Phonebook_cboFieldID.Location = New System.Drawing.Point(128, 143)
        Me.Phonebook_cboFieldID.Name = "Phonebook_cboFieldID"
        Me.Phonebook_cboFieldID.FormattingEnabled = True
        Me.Phonebook_cboFieldID.Size = New System.Drawing.Size(200, 21)
        'Phonebook_lblFieldPhone
        Me.Phonebook_lblFieldPhone.Location = New System.Drawing.Point(10, 170)
        Me.Phonebook_lblFieldPhone.Name = "Phonebook_lblFieldPhone"
        Me.Phonebook_lblFieldPhone.Size = New System.Drawing.Size(150, 20)
        'Phonebook_lviewFieldPhone
        Me.Phonebook_lviewFieldPhone.Location = New System.Drawing.Point(10, 196)
        Me.Phonebook_lviewFieldPhone.Name = "Phonebook_lviewFieldPhone"
        Me.Phonebook_lviewFieldPhone.Size = New System.Drawing.Size(300, 120)
        Me.Phonebook_lviewFieldPhone.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName})
        Me.Phonebook_lviewFieldPhone.FullRowSelect = True
        Me.Phonebook_lviewFieldPhone.HideSelection = False
        Me.Phonebook_lviewFieldPhone.ShowItemToolTips = True
        Me.Phonebook_lviewFieldPhone.UseCompatibleStateImageBehavior = False
        Me.Phonebook_lviewFieldPhone.View = System.Windows.Forms.View.Details
        Me.Phonebook_lviewFieldPhone.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        'Phonebook_cmdFieldAdd
        Me.Phonebook_cmdFieldAdd.Location = New System.Drawing.Point(10, 322)
        Me.Phonebook_cmdFieldAdd.Name = "Phonebook_cmdFieldAdd"
        Me.Phonebook_cmdFieldAdd.UseVisualStyleBackColor = True
        Me.Phonebook_cmdFieldAdd.Size = New System.Drawing.Size(110, 23)
        'Phonebook_cmdFieldRemove
        Me.Phonebook_cmdFieldRemove.Location = New System.Drawing.Point(128, 322)
        Me.Phonebook_cmdFieldRemove.Name = "Phonebook_cmdFieldRemove"
        Me.Phonebook_cmdFieldRemove.UseVisualStyleBackColor = True
        Me.Phonebook_cmdFieldRemove.Size = New System.Drawing.Size(110, 23)
        'Phonebook_lblNoPhonebookSelected
        Me.Phonebook_lblNoPhonebookSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Phonebook_lblNoPhonebookSelected.Name = "Phonebook_lblNoPhonebookSelected"
        Me.Phonebook_lblNoPhonebookSelected.Size = New System.Drawing.Size(150, 20)
        Me.Phonebook_lblNoPhonebookSelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'phonebook_tabmainadvanced
        Me.phonebook_tabmainadvanced.Controls.Add(Me.Phonebook_grpIntWeb)
        Me.phonebook_tabmainadvanced.Name = "phonebook_tabmainadvanced"
        Me.phonebook_tabmainadvanced.UseVisualStyleBackColor = True
        Me.phonebook_tabmainadvanced.Size = New System.Drawing.Size(542, 93)
        Me.phonebook_tabmainadvanced.Text = "Advanced"
        'Phonebook_grpIntWeb
        Me.Phonebook_grpIntWeb.Controls.Add(Me.Phonebook_chkIntWeb)
        Me.Phonebook_grpIntWeb.Controls.Add(Me.Phonebook_lblIntWebBook)
        Me.Phonebook_grpIntWeb.Controls.Add(Me.Phonebook_cboIntWebBook)
        Me.Phonebook_grpIntWeb.Location = New System.Drawing.Point(10, 8)
        Me.Phonebook_grpIntWeb.Anchor = TopLeftRight
        Me.Phonebook_grpIntWeb.Name = "Phonebook_grpIntWeb"
        Me.Phonebook_grpIntWeb.TabStop = False
        Me.Phonebook_grpIntWeb.Size = New System.Drawing.Size(520, 79)
        Me.Phonebook_grpIntWeb.Text = "Internal web lookup"
        'Phonebook_chkIntWeb
        Me.Phonebook_chkIntWeb.Location = New System.Drawing.Point(10, 20)
        Me.Phonebook_chkIntWeb.Name = "Phonebook_chkIntWeb"
        Me.Phonebook_chkIntWeb.Size = New System.Drawing.Size(330, 22)
        'Phonebook_lblIntWebBook
        Me.Phonebook_lblIntWebBook.Location = New System.Drawing.Point(10, 48)
        Me.Phonebook_lblIntWebBook.Name = "Phonebook_lblIntWebBook"
        Me.Phonebook_lblIntWebBook.Size = New System.Drawing.Size(110, 20)
        'Phonebook_cboIntWebBook
        Me.Phonebook_cboIntWebBook.Location = New System.Drawing.Point(128, 48)
        Me.Phonebook_cboIntWebBook.Name = "Phonebook_cboIntWebBook"
        Me.Phonebook_cboIntWebBook.FormattingEnabled = True
        Me.Phonebook_cboIntWebBook.Size = New System.Drawing.Size(200, 21)
        'Panel_NumberingPlan
        Me.Panel_NumberingPlan.Controls.Add(Me.Numberingplan_Tab)
        Me.Panel_NumberingPlan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_NumberingPlan.Name = "Panel_NumberingPlan"
        Me.Panel_NumberingPlan.AutoScroll = True
        Me.Panel_NumberingPlan.Size = New System.Drawing.Size(582, 406)
        'Numberingplan_Tab
        Me.Numberingplan_Tab.Controls.Add(Me.TabGeneral)
        Me.Numberingplan_Tab.Controls.Add(Me.TabAdvanced)
        Me.Numberingplan_Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Numberingplan_Tab.Name = "Numberingplan_Tab"
        Me.Numberingplan_Tab.Size = New System.Drawing.Size(560, 400)
        'TabGeneral
        Me.TabGeneral.Controls.Add(Me.Numberingplan_grpNumbers)
        Me.TabGeneral.Controls.Add(Me.Numberingplan_grpEmergency)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.UseVisualStyleBackColor = True
        Me.TabGeneral.Size = New System.Drawing.Size(542, 500)
        Me.TabGeneral.Text = "Numbering plan"
        'Numberingplan_grpNumbers
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblCountry)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_cboCountry)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblArea)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtArea)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblArea2)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtArea2)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblNational)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtNational)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblInternational)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtInternational)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblAccess)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtAccess)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblSubscriber)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtSubscriber)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblMaxDigits)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtMaxDigits)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblMobile)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_txtMobile)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblComplete)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_cboComplete)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_lblAccessDelivered)
        Me.Numberingplan_grpNumbers.Controls.Add(Me.Numberingplan_cboAccessDelivered)
        Me.Numberingplan_grpNumbers.Location = New System.Drawing.Point(10, 8)
        Me.Numberingplan_grpNumbers.Name = "Numberingplan_grpNumbers"
        Me.Numberingplan_grpNumbers.TabStop = False
        Me.Numberingplan_grpNumbers.Size = New System.Drawing.Size(520, 313)
        'Numberingplan_lblCountry
        Me.Numberingplan_lblCountry.Location = New System.Drawing.Point(10, 20)
        Me.Numberingplan_lblCountry.Name = "Numberingplan_lblCountry"
        Me.Numberingplan_lblCountry.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboCountry
        Me.Numberingplan_cboCountry.Location = New System.Drawing.Point(168, 20)
        Me.Numberingplan_cboCountry.Name = "Numberingplan_cboCountry"
        Me.Numberingplan_cboCountry.FormattingEnabled = True
        Me.Numberingplan_cboCountry.Size = New System.Drawing.Size(220, 21)
        'Numberingplan_lblArea
        Me.Numberingplan_lblArea.Location = New System.Drawing.Point(10, 47)
        Me.Numberingplan_lblArea.Name = "Numberingplan_lblArea"
        Me.Numberingplan_lblArea.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtArea
        Me.Numberingplan_txtArea.Location = New System.Drawing.Point(168, 47)
        Me.Numberingplan_txtArea.Name = "Numberingplan_txtArea"
        Me.Numberingplan_txtArea.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblArea2
        Me.Numberingplan_lblArea2.Location = New System.Drawing.Point(10, 73)
        Me.Numberingplan_lblArea2.Name = "Numberingplan_lblArea2"
        Me.Numberingplan_lblArea2.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtArea2
        Me.Numberingplan_txtArea2.Location = New System.Drawing.Point(168, 73)
        Me.Numberingplan_txtArea2.Name = "Numberingplan_txtArea2"
        Me.Numberingplan_txtArea2.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblNational
        Me.Numberingplan_lblNational.Location = New System.Drawing.Point(10, 99)
        Me.Numberingplan_lblNational.Name = "Numberingplan_lblNational"
        Me.Numberingplan_lblNational.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtNational
        Me.Numberingplan_txtNational.Location = New System.Drawing.Point(168, 99)
        Me.Numberingplan_txtNational.Name = "Numberingplan_txtNational"
        Me.Numberingplan_txtNational.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblInternational
        Me.Numberingplan_lblInternational.Location = New System.Drawing.Point(10, 125)
        Me.Numberingplan_lblInternational.Name = "Numberingplan_lblInternational"
        Me.Numberingplan_lblInternational.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtInternational
        Me.Numberingplan_txtInternational.Location = New System.Drawing.Point(168, 125)
        Me.Numberingplan_txtInternational.Name = "Numberingplan_txtInternational"
        Me.Numberingplan_txtInternational.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblAccess
        Me.Numberingplan_lblAccess.Location = New System.Drawing.Point(10, 151)
        Me.Numberingplan_lblAccess.Name = "Numberingplan_lblAccess"
        Me.Numberingplan_lblAccess.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtAccess
        Me.Numberingplan_txtAccess.Location = New System.Drawing.Point(168, 151)
        Me.Numberingplan_txtAccess.Name = "Numberingplan_txtAccess"
        Me.Numberingplan_txtAccess.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblSubscriber
        Me.Numberingplan_lblSubscriber.Location = New System.Drawing.Point(10, 177)
        Me.Numberingplan_lblSubscriber.Name = "Numberingplan_lblSubscriber"
        Me.Numberingplan_lblSubscriber.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtSubscriber
        Me.Numberingplan_txtSubscriber.Location = New System.Drawing.Point(168, 177)
        Me.Numberingplan_txtSubscriber.Name = "Numberingplan_txtSubscriber"
        Me.Numberingplan_txtSubscriber.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblMaxDigits
        Me.Numberingplan_lblMaxDigits.Location = New System.Drawing.Point(10, 203)
        Me.Numberingplan_lblMaxDigits.Name = "Numberingplan_lblMaxDigits"
        Me.Numberingplan_lblMaxDigits.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtMaxDigits
        Me.Numberingplan_txtMaxDigits.Location = New System.Drawing.Point(168, 203)
        Me.Numberingplan_txtMaxDigits.Name = "Numberingplan_txtMaxDigits"
        Me.Numberingplan_txtMaxDigits.Size = New System.Drawing.Size(60, 20)
        'Numberingplan_lblMobile
        Me.Numberingplan_lblMobile.Location = New System.Drawing.Point(10, 229)
        Me.Numberingplan_lblMobile.Name = "Numberingplan_lblMobile"
        Me.Numberingplan_lblMobile.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_txtMobile
        Me.Numberingplan_txtMobile.Location = New System.Drawing.Point(168, 229)
        Me.Numberingplan_txtMobile.Name = "Numberingplan_txtMobile"
        Me.Numberingplan_txtMobile.Size = New System.Drawing.Size(220, 20)
        'Numberingplan_lblComplete
        Me.Numberingplan_lblComplete.Location = New System.Drawing.Point(10, 255)
        Me.Numberingplan_lblComplete.Name = "Numberingplan_lblComplete"
        Me.Numberingplan_lblComplete.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboComplete
        Me.Numberingplan_cboComplete.Location = New System.Drawing.Point(168, 255)
        Me.Numberingplan_cboComplete.Name = "Numberingplan_cboComplete"
        Me.Numberingplan_cboComplete.FormattingEnabled = True
        Me.Numberingplan_cboComplete.Size = New System.Drawing.Size(220, 21)
        Me.Numberingplan_cboComplete.Items.AddRange(New Object() {"No", "Yes"})
        'Numberingplan_lblAccessDelivered
        Me.Numberingplan_lblAccessDelivered.Location = New System.Drawing.Point(10, 282)
        Me.Numberingplan_lblAccessDelivered.Name = "Numberingplan_lblAccessDelivered"
        Me.Numberingplan_lblAccessDelivered.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboAccessDelivered
        Me.Numberingplan_cboAccessDelivered.Location = New System.Drawing.Point(168, 282)
        Me.Numberingplan_cboAccessDelivered.Name = "Numberingplan_cboAccessDelivered"
        Me.Numberingplan_cboAccessDelivered.FormattingEnabled = True
        Me.Numberingplan_cboAccessDelivered.Size = New System.Drawing.Size(220, 21)
        Me.Numberingplan_cboAccessDelivered.Items.AddRange(New Object() {"No", "Yes"})
        'Numberingplan_grpEmergency
        Me.Numberingplan_grpEmergency.Controls.Add(Me.Numberingplan_lblEmergencyList)
        Me.Numberingplan_grpEmergency.Controls.Add(Me.NumberingPlan_EmergencyList)
        Me.Numberingplan_grpEmergency.Controls.Add(Me.Numberingplan_lblEmergencyNew)
        Me.Numberingplan_grpEmergency.Controls.Add(Me.NumberingPlan_txtEmergencyNew)
        Me.Numberingplan_grpEmergency.Controls.Add(Me.NumberingPlan_cmdAdd)
        Me.Numberingplan_grpEmergency.Controls.Add(Me.NumberingPlan_cmdRemove)
        Me.Numberingplan_grpEmergency.Location = New System.Drawing.Point(10, 327)
        Me.Numberingplan_grpEmergency.Name = "Numberingplan_grpEmergency"
        Me.Numberingplan_grpEmergency.TabStop = False
        Me.Numberingplan_grpEmergency.Size = New System.Drawing.Size(520, 167)
        'Numberingplan_lblEmergencyList
        Me.Numberingplan_lblEmergencyList.Location = New System.Drawing.Point(10, 20)
        Me.Numberingplan_lblEmergencyList.Name = "Numberingplan_lblEmergencyList"
        Me.Numberingplan_lblEmergencyList.Size = New System.Drawing.Size(150, 20)
        'NumberingPlan_EmergencyList
        Me.NumberingPlan_EmergencyList.Location = New System.Drawing.Point(168, 20)
        Me.NumberingPlan_EmergencyList.Name = "NumberingPlan_EmergencyList"
        Me.NumberingPlan_EmergencyList.Size = New System.Drawing.Size(220, 82)
        Me.NumberingPlan_EmergencyList.FormattingEnabled = True
        'Numberingplan_lblEmergencyNew
        Me.Numberingplan_lblEmergencyNew.Location = New System.Drawing.Point(10, 108)
        Me.Numberingplan_lblEmergencyNew.Name = "Numberingplan_lblEmergencyNew"
        Me.Numberingplan_lblEmergencyNew.Size = New System.Drawing.Size(150, 20)
        'NumberingPlan_txtEmergencyNew
        Me.NumberingPlan_txtEmergencyNew.Location = New System.Drawing.Point(168, 108)
        Me.NumberingPlan_txtEmergencyNew.Name = "NumberingPlan_txtEmergencyNew"
        Me.NumberingPlan_txtEmergencyNew.Size = New System.Drawing.Size(220, 20)
        'NumberingPlan_cmdAdd
        Me.NumberingPlan_cmdAdd.Location = New System.Drawing.Point(168, 134)
        Me.NumberingPlan_cmdAdd.Name = "NumberingPlan_cmdAdd"
        Me.NumberingPlan_cmdAdd.UseVisualStyleBackColor = True
        Me.NumberingPlan_cmdAdd.Size = New System.Drawing.Size(110, 23)
        'NumberingPlan_cmdRemove
        Me.NumberingPlan_cmdRemove.Location = New System.Drawing.Point(286, 134)
        Me.NumberingPlan_cmdRemove.Name = "NumberingPlan_cmdRemove"
        Me.NumberingPlan_cmdRemove.UseVisualStyleBackColor = True
        Me.NumberingPlan_cmdRemove.Size = New System.Drawing.Size(110, 23)
        'TabAdvanced
        Me.TabAdvanced.Controls.Add(Me.Numberingplan_grpFacility)
        Me.TabAdvanced.Controls.Add(Me.Numberingplan_grpCOLP)
        Me.TabAdvanced.Name = "TabAdvanced"
        Me.TabAdvanced.UseVisualStyleBackColor = True
        Me.TabAdvanced.Size = New System.Drawing.Size(542, 260)
        Me.TabAdvanced.Text = "Feature access codes"
        'Numberingplan_grpFacility
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_lblCampOn)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_cboCampOn)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_lblCallback)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_cboCallback)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_lblPickup)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_cboPickup)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_lblIntrusion)
        Me.Numberingplan_grpFacility.Controls.Add(Me.Numberingplan_cboIntrusion)
        Me.Numberingplan_grpFacility.Location = New System.Drawing.Point(10, 8)
        Me.Numberingplan_grpFacility.Name = "Numberingplan_grpFacility"
        Me.Numberingplan_grpFacility.TabStop = False
        Me.Numberingplan_grpFacility.Size = New System.Drawing.Size(520, 132)
        Me.Numberingplan_grpFacility.Text = "Feature access codes"
        'Numberingplan_lblCampOn
        Me.Numberingplan_lblCampOn.Location = New System.Drawing.Point(10, 20)
        Me.Numberingplan_lblCampOn.Name = "Numberingplan_lblCampOn"
        Me.Numberingplan_lblCampOn.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboCampOn
        Me.Numberingplan_cboCampOn.Location = New System.Drawing.Point(168, 20)
        Me.Numberingplan_cboCampOn.Name = "Numberingplan_cboCampOn"
        Me.Numberingplan_cboCampOn.FormattingEnabled = True
        Me.Numberingplan_cboCampOn.Size = New System.Drawing.Size(60, 21)
        Me.Numberingplan_cboCampOn.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        'Numberingplan_lblCallback
        Me.Numberingplan_lblCallback.Location = New System.Drawing.Point(10, 47)
        Me.Numberingplan_lblCallback.Name = "Numberingplan_lblCallback"
        Me.Numberingplan_lblCallback.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboCallback
        Me.Numberingplan_cboCallback.Location = New System.Drawing.Point(168, 47)
        Me.Numberingplan_cboCallback.Name = "Numberingplan_cboCallback"
        Me.Numberingplan_cboCallback.FormattingEnabled = True
        Me.Numberingplan_cboCallback.Size = New System.Drawing.Size(60, 21)
        Me.Numberingplan_cboCallback.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        'Numberingplan_lblPickup
        Me.Numberingplan_lblPickup.Location = New System.Drawing.Point(10, 74)
        Me.Numberingplan_lblPickup.Name = "Numberingplan_lblPickup"
        Me.Numberingplan_lblPickup.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboPickup
        Me.Numberingplan_cboPickup.Location = New System.Drawing.Point(168, 74)
        Me.Numberingplan_cboPickup.Name = "Numberingplan_cboPickup"
        Me.Numberingplan_cboPickup.FormattingEnabled = True
        Me.Numberingplan_cboPickup.Size = New System.Drawing.Size(60, 21)
        Me.Numberingplan_cboPickup.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        'Numberingplan_lblIntrusion
        Me.Numberingplan_lblIntrusion.Location = New System.Drawing.Point(10, 101)
        Me.Numberingplan_lblIntrusion.Name = "Numberingplan_lblIntrusion"
        Me.Numberingplan_lblIntrusion.Size = New System.Drawing.Size(150, 20)
        'Numberingplan_cboIntrusion
        Me.Numberingplan_cboIntrusion.Location = New System.Drawing.Point(168, 101)
        Me.Numberingplan_cboIntrusion.Name = "Numberingplan_cboIntrusion"
        Me.Numberingplan_cboIntrusion.FormattingEnabled = True
        Me.Numberingplan_cboIntrusion.Size = New System.Drawing.Size(60, 21)
        Me.Numberingplan_cboIntrusion.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        'Numberingplan_grpCOLP
        Me.Numberingplan_grpCOLP.Controls.Add(Me.Numberingplan_chkCOLP)
        Me.Numberingplan_grpCOLP.Controls.Add(Me.Numberingplan_chkCutAccessRingback)
        Me.Numberingplan_grpCOLP.Controls.Add(Me.Numberingplan_chkCutAccessEstablished)
        Me.Numberingplan_grpCOLP.Location = New System.Drawing.Point(10, 146)
        Me.Numberingplan_grpCOLP.Name = "Numberingplan_grpCOLP"
        Me.Numberingplan_grpCOLP.TabStop = False
        Me.Numberingplan_grpCOLP.Size = New System.Drawing.Size(520, 108)
        'Numberingplan_chkCOLP
        Me.Numberingplan_chkCOLP.Location = New System.Drawing.Point(10, 20)
        Me.Numberingplan_chkCOLP.Name = "Numberingplan_chkCOLP"
        Me.Numberingplan_chkCOLP.Size = New System.Drawing.Size(500, 22)
        'Numberingplan_chkCutAccessRingback
        Me.Numberingplan_chkCutAccessRingback.Location = New System.Drawing.Point(10, 48)
        Me.Numberingplan_chkCutAccessRingback.Name = "Numberingplan_chkCutAccessRingback"
        Me.Numberingplan_chkCutAccessRingback.Size = New System.Drawing.Size(500, 22)
        'Numberingplan_chkCutAccessEstablished
        Me.Numberingplan_chkCutAccessEstablished.Location = New System.Drawing.Point(10, 76)
        Me.Numberingplan_chkCutAccessEstablished.Name = "Numberingplan_chkCutAccessEstablished"
        Me.Numberingplan_chkCutAccessEstablished.Size = New System.Drawing.Size(500, 22)
        'Panel_IPPhone
        Me.Panel_IPPhone.Controls.Add(Me.IPPhone_grpGeneral)
        Me.Panel_IPPhone.Controls.Add(Me.IPPhone_grpContacts)
        Me.Panel_IPPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_IPPhone.Name = "Panel_IPPhone"
        Me.Panel_IPPhone.AutoScroll = True
        Me.Panel_IPPhone.Size = New System.Drawing.Size(542, 264)
        'IPPhone_grpGeneral
        Me.IPPhone_grpGeneral.Controls.Add(Me.IPPhone_lblIPAddress)
        Me.IPPhone_grpGeneral.Controls.Add(Me.IPPhone_txtIPAddress)
        Me.IPPhone_grpGeneral.Controls.Add(Me.IPPhone_lblPassword)
        Me.IPPhone_grpGeneral.Controls.Add(Me.IPPhone_txtPassword)
        Me.IPPhone_grpGeneral.Location = New System.Drawing.Point(10, 44)
        Me.IPPhone_grpGeneral.Anchor = TopLeftRight
        Me.IPPhone_grpGeneral.Name = "IPPhone_grpGeneral"
        Me.IPPhone_grpGeneral.TabStop = False
        Me.IPPhone_grpGeneral.Size = New System.Drawing.Size(520, 76)
        'IPPhone_lblIPAddress
        Me.IPPhone_lblIPAddress.Location = New System.Drawing.Point(10, 20)
        Me.IPPhone_lblIPAddress.Name = "IPPhone_lblIPAddress"
        Me.IPPhone_lblIPAddress.Size = New System.Drawing.Size(150, 20)
        'IPPhone_txtIPAddress
        Me.IPPhone_txtIPAddress.Location = New System.Drawing.Point(168, 20)
        Me.IPPhone_txtIPAddress.Name = "IPPhone_txtIPAddress"
        Me.IPPhone_txtIPAddress.Size = New System.Drawing.Size(220, 20)
        'IPPhone_lblPassword
        Me.IPPhone_lblPassword.Location = New System.Drawing.Point(10, 46)
        Me.IPPhone_lblPassword.Name = "IPPhone_lblPassword"
        Me.IPPhone_lblPassword.Size = New System.Drawing.Size(150, 20)
        'IPPhone_txtPassword
        Me.IPPhone_txtPassword.Location = New System.Drawing.Point(168, 46)
        Me.IPPhone_txtPassword.Name = "IPPhone_txtPassword"
        Me.IPPhone_txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.IPPhone_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'IPPhone_grpContacts
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_lblPhonebook)
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_cboPhonebook)
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_cmdSend)
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_cmdClear)
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_ProgressBar)
        Me.IPPhone_grpContacts.Controls.Add(Me.IPPhone_lblProgress)
        Me.IPPhone_grpContacts.Location = New System.Drawing.Point(10, 126)
        Me.IPPhone_grpContacts.Anchor = TopLeftRight
        Me.IPPhone_grpContacts.Name = "IPPhone_grpContacts"
        Me.IPPhone_grpContacts.TabStop = False
        Me.IPPhone_grpContacts.Size = New System.Drawing.Size(520, 132)
        'IPPhone_lblPhonebook
        Me.IPPhone_lblPhonebook.Location = New System.Drawing.Point(10, 20)
        Me.IPPhone_lblPhonebook.Name = "IPPhone_lblPhonebook"
        Me.IPPhone_lblPhonebook.Size = New System.Drawing.Size(150, 20)
        'IPPhone_cboPhonebook
        Me.IPPhone_cboPhonebook.Location = New System.Drawing.Point(168, 20)
        Me.IPPhone_cboPhonebook.Name = "IPPhone_cboPhonebook"
        Me.IPPhone_cboPhonebook.FormattingEnabled = True
        Me.IPPhone_cboPhonebook.Size = New System.Drawing.Size(220, 21)
        'IPPhone_cmdSend
        Me.IPPhone_cmdSend.Location = New System.Drawing.Point(168, 47)
        Me.IPPhone_cmdSend.Name = "IPPhone_cmdSend"
        Me.IPPhone_cmdSend.UseVisualStyleBackColor = True
        Me.IPPhone_cmdSend.Size = New System.Drawing.Size(110, 23)
        'IPPhone_cmdClear
        Me.IPPhone_cmdClear.Location = New System.Drawing.Point(286, 47)
        Me.IPPhone_cmdClear.Name = "IPPhone_cmdClear"
        Me.IPPhone_cmdClear.UseVisualStyleBackColor = True
        Me.IPPhone_cmdClear.Size = New System.Drawing.Size(110, 23)
        'IPPhone_ProgressBar
        Me.IPPhone_ProgressBar.Location = New System.Drawing.Point(168, 76)
        Me.IPPhone_ProgressBar.Name = "IPPhone_ProgressBar"
        Me.IPPhone_ProgressBar.Size = New System.Drawing.Size(330, 20)
        'IPPhone_lblProgress
        Me.IPPhone_lblProgress.Location = New System.Drawing.Point(168, 102)
        Me.IPPhone_lblProgress.Name = "IPPhone_lblProgress"
        Me.IPPhone_lblProgress.Size = New System.Drawing.Size(330, 20)
        'Panel_SMS
        Me.Panel_SMS.Controls.Add(Me.SMS_grpGeneral)
        Me.Panel_SMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_SMS.Name = "Panel_SMS"
        Me.Panel_SMS.AutoScroll = True
        Me.Panel_SMS.Size = New System.Drawing.Size(562, 166)
        ' TreeView1_AfterSelect sets this group to 120 px high, so its fields sit in two columns.
        'SMS_grpGeneral
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblSendvia)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_cboSendvia)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblCOMPort)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_cboCOMPort)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblRead)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_cboRead)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_chkDirectMessageRetrieval)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblNotify)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_cboNotify)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblOutlookReminder)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_cboOutlookReminder)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_lblFooter)
        Me.SMS_grpGeneral.Controls.Add(Me.SMS_txtFooter)
        Me.SMS_grpGeneral.Location = New System.Drawing.Point(10, 44)
        Me.SMS_grpGeneral.Anchor = TopLeftRight
        Me.SMS_grpGeneral.Name = "SMS_grpGeneral"
        Me.SMS_grpGeneral.TabStop = False
        Me.SMS_grpGeneral.Size = New System.Drawing.Size(540, 116)
        'SMS_lblSendvia
        Me.SMS_lblSendvia.Location = New System.Drawing.Point(10, 16)
        Me.SMS_lblSendvia.Name = "SMS_lblSendvia"
        Me.SMS_lblSendvia.Size = New System.Drawing.Size(90, 20)
        'SMS_cboSendvia
        Me.SMS_cboSendvia.Location = New System.Drawing.Point(108, 16)
        Me.SMS_cboSendvia.Name = "SMS_cboSendvia"
        Me.SMS_cboSendvia.FormattingEnabled = True
        Me.SMS_cboSendvia.Size = New System.Drawing.Size(160, 21)
        'SMS_lblCOMPort
        Me.SMS_lblCOMPort.Location = New System.Drawing.Point(276, 16)
        Me.SMS_lblCOMPort.Name = "SMS_lblCOMPort"
        Me.SMS_lblCOMPort.Size = New System.Drawing.Size(90, 20)
        'SMS_cboCOMPort
        Me.SMS_cboCOMPort.Location = New System.Drawing.Point(374, 16)
        Me.SMS_cboCOMPort.Name = "SMS_cboCOMPort"
        Me.SMS_cboCOMPort.FormattingEnabled = True
        Me.SMS_cboCOMPort.Size = New System.Drawing.Size(120, 21)
        'SMS_lblRead
        Me.SMS_lblRead.Location = New System.Drawing.Point(10, 40)
        Me.SMS_lblRead.Name = "SMS_lblRead"
        Me.SMS_lblRead.Size = New System.Drawing.Size(90, 20)
        'SMS_cboRead
        Me.SMS_cboRead.Location = New System.Drawing.Point(108, 40)
        Me.SMS_cboRead.Name = "SMS_cboRead"
        Me.SMS_cboRead.FormattingEnabled = True
        Me.SMS_cboRead.Size = New System.Drawing.Size(160, 21)
        'SMS_chkDirectMessageRetrieval
        Me.SMS_chkDirectMessageRetrieval.Location = New System.Drawing.Point(276, 40)
        Me.SMS_chkDirectMessageRetrieval.Name = "SMS_chkDirectMessageRetrieval"
        Me.SMS_chkDirectMessageRetrieval.Size = New System.Drawing.Size(220, 22)
        'SMS_lblNotify
        Me.SMS_lblNotify.Location = New System.Drawing.Point(10, 65)
        Me.SMS_lblNotify.Name = "SMS_lblNotify"
        Me.SMS_lblNotify.Size = New System.Drawing.Size(90, 20)
        'SMS_cboNotify
        Me.SMS_cboNotify.Location = New System.Drawing.Point(108, 65)
        Me.SMS_cboNotify.Name = "SMS_cboNotify"
        Me.SMS_cboNotify.FormattingEnabled = True
        Me.SMS_cboNotify.Size = New System.Drawing.Size(160, 21)
        'SMS_lblOutlookReminder
        Me.SMS_lblOutlookReminder.Location = New System.Drawing.Point(276, 65)
        Me.SMS_lblOutlookReminder.Name = "SMS_lblOutlookReminder"
        Me.SMS_lblOutlookReminder.Size = New System.Drawing.Size(90, 20)
        'SMS_cboOutlookReminder
        Me.SMS_cboOutlookReminder.Location = New System.Drawing.Point(374, 65)
        Me.SMS_cboOutlookReminder.Name = "SMS_cboOutlookReminder"
        Me.SMS_cboOutlookReminder.FormattingEnabled = True
        Me.SMS_cboOutlookReminder.Size = New System.Drawing.Size(120, 21)
        Me.SMS_cboOutlookReminder.Items.AddRange(New Object() {"No", "Yes"})
        'SMS_lblFooter
        Me.SMS_lblFooter.Location = New System.Drawing.Point(10, 89)
        Me.SMS_lblFooter.Name = "SMS_lblFooter"
        Me.SMS_lblFooter.Size = New System.Drawing.Size(90, 20)
        'SMS_txtFooter
        Me.SMS_txtFooter.Location = New System.Drawing.Point(108, 89)
        Me.SMS_txtFooter.Name = "SMS_txtFooter"
        Me.SMS_txtFooter.Size = New System.Drawing.Size(420, 20)
        'Panel_Password
        Me.Panel_Password.Controls.Add(Me.Password_grpUser)
        Me.Panel_Password.Controls.Add(Me.Password_grpSuperUser)
        Me.Panel_Password.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Password.Name = "Panel_Password"
        Me.Panel_Password.AutoScroll = True
        Me.Panel_Password.Size = New System.Drawing.Size(542, 376)
        'Password_grpUser
        Me.Password_grpUser.Controls.Add(Me.Password_cmdUserChange)
        Me.Password_grpUser.Controls.Add(Me.Password_lblUser)
        Me.Password_grpUser.Controls.Add(Me.Password_txtUser)
        Me.Password_grpUser.Controls.Add(Me.Password_lblUserNew)
        Me.Password_grpUser.Controls.Add(Me.Password_txtUserNew)
        Me.Password_grpUser.Controls.Add(Me.Password_lblUserNewConfirm)
        Me.Password_grpUser.Controls.Add(Me.Password_txtUserNewConfirm)
        Me.Password_grpUser.Controls.Add(Me.Password_cmdUserOK)
        Me.Password_grpUser.Location = New System.Drawing.Point(10, 44)
        Me.Password_grpUser.Anchor = TopLeftRight
        Me.Password_grpUser.Name = "Password_grpUser"
        Me.Password_grpUser.TabStop = False
        Me.Password_grpUser.Size = New System.Drawing.Size(520, 160)
        'Password_cmdUserChange
        Me.Password_cmdUserChange.Location = New System.Drawing.Point(10, 20)
        Me.Password_cmdUserChange.Name = "Password_cmdUserChange"
        Me.Password_cmdUserChange.UseVisualStyleBackColor = True
        Me.Password_cmdUserChange.Size = New System.Drawing.Size(110, 23)
        'Password_lblUser
        Me.Password_lblUser.Location = New System.Drawing.Point(10, 49)
        Me.Password_lblUser.Name = "Password_lblUser"
        Me.Password_lblUser.Size = New System.Drawing.Size(200, 20)
        'Password_txtUser
        Me.Password_txtUser.Location = New System.Drawing.Point(218, 49)
        Me.Password_txtUser.Name = "Password_txtUser"
        Me.Password_txtUser.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtUser.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_lblUserNew
        Me.Password_lblUserNew.Location = New System.Drawing.Point(10, 75)
        Me.Password_lblUserNew.Name = "Password_lblUserNew"
        Me.Password_lblUserNew.Size = New System.Drawing.Size(200, 20)
        'Password_txtUserNew
        Me.Password_txtUserNew.Location = New System.Drawing.Point(218, 75)
        Me.Password_txtUserNew.Name = "Password_txtUserNew"
        Me.Password_txtUserNew.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtUserNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_lblUserNewConfirm
        Me.Password_lblUserNewConfirm.Location = New System.Drawing.Point(10, 101)
        Me.Password_lblUserNewConfirm.Name = "Password_lblUserNewConfirm"
        Me.Password_lblUserNewConfirm.Size = New System.Drawing.Size(200, 20)
        'Password_txtUserNewConfirm
        Me.Password_txtUserNewConfirm.Location = New System.Drawing.Point(218, 101)
        Me.Password_txtUserNewConfirm.Name = "Password_txtUserNewConfirm"
        Me.Password_txtUserNewConfirm.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtUserNewConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_cmdUserOK
        Me.Password_cmdUserOK.Location = New System.Drawing.Point(218, 127)
        Me.Password_cmdUserOK.Name = "Password_cmdUserOK"
        Me.Password_cmdUserOK.UseVisualStyleBackColor = True
        Me.Password_cmdUserOK.Size = New System.Drawing.Size(110, 23)
        'Password_grpSuperUser
        Me.Password_grpSuperUser.Controls.Add(Me.Password_cmdSuperUserChange)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_lblSuperUser)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_txtSuperUser)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_lblSuperUserNew)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_txtSuperUserNew)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_lblSuperUserNewConfirm)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_txtSuperUserNewConfirm)
        Me.Password_grpSuperUser.Controls.Add(Me.Password_cmdSuperUserOK)
        Me.Password_grpSuperUser.Location = New System.Drawing.Point(10, 210)
        Me.Password_grpSuperUser.Anchor = TopLeftRight
        Me.Password_grpSuperUser.Name = "Password_grpSuperUser"
        Me.Password_grpSuperUser.TabStop = False
        Me.Password_grpSuperUser.Size = New System.Drawing.Size(520, 160)
        'Password_cmdSuperUserChange
        Me.Password_cmdSuperUserChange.Location = New System.Drawing.Point(10, 20)
        Me.Password_cmdSuperUserChange.Name = "Password_cmdSuperUserChange"
        Me.Password_cmdSuperUserChange.UseVisualStyleBackColor = True
        Me.Password_cmdSuperUserChange.Size = New System.Drawing.Size(110, 23)
        'Password_lblSuperUser
        Me.Password_lblSuperUser.Location = New System.Drawing.Point(10, 49)
        Me.Password_lblSuperUser.Name = "Password_lblSuperUser"
        Me.Password_lblSuperUser.Size = New System.Drawing.Size(200, 20)
        'Password_txtSuperUser
        Me.Password_txtSuperUser.Location = New System.Drawing.Point(218, 49)
        Me.Password_txtSuperUser.Name = "Password_txtSuperUser"
        Me.Password_txtSuperUser.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtSuperUser.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_lblSuperUserNew
        Me.Password_lblSuperUserNew.Location = New System.Drawing.Point(10, 75)
        Me.Password_lblSuperUserNew.Name = "Password_lblSuperUserNew"
        Me.Password_lblSuperUserNew.Size = New System.Drawing.Size(200, 20)
        'Password_txtSuperUserNew
        Me.Password_txtSuperUserNew.Location = New System.Drawing.Point(218, 75)
        Me.Password_txtSuperUserNew.Name = "Password_txtSuperUserNew"
        Me.Password_txtSuperUserNew.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtSuperUserNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_lblSuperUserNewConfirm
        Me.Password_lblSuperUserNewConfirm.Location = New System.Drawing.Point(10, 101)
        Me.Password_lblSuperUserNewConfirm.Name = "Password_lblSuperUserNewConfirm"
        Me.Password_lblSuperUserNewConfirm.Size = New System.Drawing.Size(200, 20)
        'Password_txtSuperUserNewConfirm
        Me.Password_txtSuperUserNewConfirm.Location = New System.Drawing.Point(218, 101)
        Me.Password_txtSuperUserNewConfirm.Name = "Password_txtSuperUserNewConfirm"
        Me.Password_txtSuperUserNewConfirm.Size = New System.Drawing.Size(220, 20)
        Me.Password_txtSuperUserNewConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Password_cmdSuperUserOK
        Me.Password_cmdSuperUserOK.Location = New System.Drawing.Point(218, 127)
        Me.Password_cmdSuperUserOK.Name = "Password_cmdSuperUserOK"
        Me.Password_cmdSuperUserOK.UseVisualStyleBackColor = True
        Me.Password_cmdSuperUserOK.Size = New System.Drawing.Size(110, 23)
        'Panel_Profile
        Me.Panel_Profile.Controls.Add(Me.SplitContainer2)
        Me.Panel_Profile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Profile.Name = "Panel_Profile"
        Me.Panel_Profile.Size = New System.Drawing.Size(582, 406)
        'SplitContainer2
        Me.SplitContainer2.Panel1.Controls.Add(Me.Profile_lviewProfiles)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Profile_TabControl)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Profile_lblNoProfileSelected)
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Size = New System.Drawing.Size(560, 400)
        Me.SplitContainer2.SplitterDistance = 150
        'Profile_lviewProfiles
        Me.Profile_lviewProfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Profile_lviewProfiles.Name = "Profile_lviewProfiles"
        Me.Profile_lviewProfiles.Size = New System.Drawing.Size(300, 120)
        Me.Profile_lviewProfiles.CheckBoxes = True
        Me.Profile_lviewProfiles.FullRowSelect = True
        Me.Profile_lviewProfiles.HideSelection = False
        Me.Profile_lviewProfiles.MultiSelect = False
        Me.Profile_lviewProfiles.UseCompatibleStateImageBehavior = False
        Me.Profile_lviewProfiles.View = System.Windows.Forms.View.Details
        Me.Profile_lviewProfiles.AllowDrop = True
        Me.Profile_lviewProfiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.Profile_lviewProfiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Header_Name})
        Me.Profile_lviewProfiles.ContextMenuStrip = Me.Profile_ContextMenuStrip
        'Profile_TabControl
        Me.Profile_TabControl.Controls.Add(Profile_TabProperties)
        Me.Profile_TabControl.Controls.Add(Me.PresenceInfo)
        Me.Profile_TabControl.Controls.Add(Me.TimeDate)
        Me.Profile_TabControl.Controls.Add(Me.RoutingTable)
        Me.Profile_TabControl.Controls.Add(Me.MatchAlignment)
        Me.Profile_TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Profile_TabControl.Name = "Profile_TabControl"
        Me.Profile_TabControl.Size = New System.Drawing.Size(560, 400)
        Me.Profile_TabControl.Visible = False
        ' load_PropertiesWindow names five profile tab pages (TabPages(0) to (4)); the first one,
        ' holding name, type and the type-dependent fields, is not among the fields, so it is local.
        'Profile_TabProperties
        Profile_TabProperties.Controls.Add(Me.Profile_lblProfileName)
        Profile_TabProperties.Controls.Add(Me.Profile_txtProfileName)
        Profile_TabProperties.Controls.Add(Me.Profile_lblProfileType)
        Profile_TabProperties.Controls.Add(Me.Profile_cboType)
        Profile_TabProperties.Controls.Add(Me.Profile_lblExecutionCondition)
        Profile_TabProperties.Controls.Add(Me.Profile_cboExecutionCondition)
        Profile_TabProperties.Controls.Add(Me.Profile_lbInfoText)
        Profile_TabProperties.Controls.Add(Me.Profile_cboInfoText)
        Profile_TabProperties.Controls.Add(Me.Profile_lblStartCode)
        Profile_TabProperties.Controls.Add(Me.Profile_txtStartCode)
        Profile_TabProperties.Controls.Add(Me.Profile_lblEndCode)
        Profile_TabProperties.Controls.Add(Me.Profile_txtEndCode)
        Profile_TabProperties.Controls.Add(Me.Profile_lblDiversion)
        Profile_TabProperties.Controls.Add(Me.Profile_txtDiversion)
        Profile_TabProperties.Name = "Profile_TabProperties"
        Profile_TabProperties.UseVisualStyleBackColor = True
        Profile_TabProperties.Size = New System.Drawing.Size(520, 193)
        Profile_TabProperties.Text = "Properties"
        'Profile_lblProfileName
        Me.Profile_lblProfileName.Location = New System.Drawing.Point(10, 8)
        Me.Profile_lblProfileName.Name = "Profile_lblProfileName"
        Me.Profile_lblProfileName.Size = New System.Drawing.Size(130, 20)
        'Profile_txtProfileName
        Me.Profile_txtProfileName.Location = New System.Drawing.Point(148, 8)
        Me.Profile_txtProfileName.Name = "Profile_txtProfileName"
        Me.Profile_txtProfileName.Size = New System.Drawing.Size(200, 20)
        'Profile_lblProfileType
        Me.Profile_lblProfileType.Location = New System.Drawing.Point(10, 34)
        Me.Profile_lblProfileType.Name = "Profile_lblProfileType"
        Me.Profile_lblProfileType.Size = New System.Drawing.Size(130, 20)
        'Profile_cboType
        Me.Profile_cboType.Location = New System.Drawing.Point(148, 34)
        Me.Profile_cboType.Name = "Profile_cboType"
        Me.Profile_cboType.FormattingEnabled = True
        Me.Profile_cboType.Size = New System.Drawing.Size(200, 21)
        'Profile_lblExecutionCondition
        Me.Profile_lblExecutionCondition.Location = New System.Drawing.Point(10, 61)
        Me.Profile_lblExecutionCondition.Name = "Profile_lblExecutionCondition"
        Me.Profile_lblExecutionCondition.Size = New System.Drawing.Size(130, 20)
        'Profile_cboExecutionCondition
        Me.Profile_cboExecutionCondition.Location = New System.Drawing.Point(148, 61)
        Me.Profile_cboExecutionCondition.Name = "Profile_cboExecutionCondition"
        Me.Profile_cboExecutionCondition.FormattingEnabled = True
        Me.Profile_cboExecutionCondition.Size = New System.Drawing.Size(200, 21)
        'Profile_lbInfoText
        Me.Profile_lbInfoText.Location = New System.Drawing.Point(10, 88)
        Me.Profile_lbInfoText.Name = "Profile_lbInfoText"
        Me.Profile_lbInfoText.Size = New System.Drawing.Size(130, 20)
        'Profile_cboInfoText
        Me.Profile_cboInfoText.Location = New System.Drawing.Point(148, 88)
        Me.Profile_cboInfoText.Name = "Profile_cboInfoText"
        Me.Profile_cboInfoText.FormattingEnabled = True
        Me.Profile_cboInfoText.Size = New System.Drawing.Size(200, 21)
        'Profile_lblStartCode
        Me.Profile_lblStartCode.Location = New System.Drawing.Point(10, 115)
        Me.Profile_lblStartCode.Name = "Profile_lblStartCode"
        Me.Profile_lblStartCode.Size = New System.Drawing.Size(130, 20)
        'Profile_txtStartCode
        Me.Profile_txtStartCode.Location = New System.Drawing.Point(148, 115)
        Me.Profile_txtStartCode.Name = "Profile_txtStartCode"
        Me.Profile_txtStartCode.Size = New System.Drawing.Size(200, 20)
        'Profile_lblEndCode
        Me.Profile_lblEndCode.Location = New System.Drawing.Point(10, 141)
        Me.Profile_lblEndCode.Name = "Profile_lblEndCode"
        Me.Profile_lblEndCode.Size = New System.Drawing.Size(130, 20)
        'Profile_txtEndCode
        Me.Profile_txtEndCode.Location = New System.Drawing.Point(148, 141)
        Me.Profile_txtEndCode.Name = "Profile_txtEndCode"
        Me.Profile_txtEndCode.Size = New System.Drawing.Size(200, 20)
        'Profile_lblDiversion
        Me.Profile_lblDiversion.Location = New System.Drawing.Point(10, 167)
        Me.Profile_lblDiversion.Name = "Profile_lblDiversion"
        Me.Profile_lblDiversion.Size = New System.Drawing.Size(130, 20)
        'Profile_txtDiversion
        Me.Profile_txtDiversion.Location = New System.Drawing.Point(148, 167)
        Me.Profile_txtDiversion.Name = "Profile_txtDiversion"
        Me.Profile_txtDiversion.Size = New System.Drawing.Size(200, 20)
        'PresenceInfo
        Me.PresenceInfo.Controls.Add(Me.Profile_chkShowInfo)
        Me.PresenceInfo.Controls.Add(Me.Profile_txtInfoBS)
        Me.PresenceInfo.Controls.Add(Me.Profile_grpPreferredCommunication)
        Me.PresenceInfo.Name = "PresenceInfo"
        Me.PresenceInfo.UseVisualStyleBackColor = True
        Me.PresenceInfo.Size = New System.Drawing.Size(520, 205)
        Me.PresenceInfo.Text = "Information"
        'Profile_chkShowInfo
        Me.Profile_chkShowInfo.Location = New System.Drawing.Point(10, 8)
        Me.Profile_chkShowInfo.Name = "Profile_chkShowInfo"
        Me.Profile_chkShowInfo.Size = New System.Drawing.Size(330, 22)
        'Profile_txtInfoBS
        Me.Profile_txtInfoBS.Location = New System.Drawing.Point(10, 36)
        Me.Profile_txtInfoBS.Name = "Profile_txtInfoBS"
        Me.Profile_txtInfoBS.Size = New System.Drawing.Size(400, 20)
        'Profile_grpPreferredCommunication
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_chkCallMeOn)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_txtCallMeOn)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Button1)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_chkSMSTo)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_txtSMSTo)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_chkEmailTo)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_txtEmailTo)
        Me.Profile_grpPreferredCommunication.Controls.Add(Me.Profile_chkPopUp)
        Me.Profile_grpPreferredCommunication.Location = New System.Drawing.Point(10, 62)
        Me.Profile_grpPreferredCommunication.Name = "Profile_grpPreferredCommunication"
        Me.Profile_grpPreferredCommunication.TabStop = False
        Me.Profile_grpPreferredCommunication.Size = New System.Drawing.Size(380, 137)
        'Profile_chkCallMeOn
        Me.Profile_chkCallMeOn.Location = New System.Drawing.Point(10, 20)
        Me.Profile_chkCallMeOn.Name = "Profile_chkCallMeOn"
        Me.Profile_chkCallMeOn.Size = New System.Drawing.Size(150, 22)
        'Profile_txtCallMeOn
        Me.Profile_txtCallMeOn.Location = New System.Drawing.Point(168, 20)
        Me.Profile_txtCallMeOn.Name = "Profile_txtCallMeOn"
        Me.Profile_txtCallMeOn.Size = New System.Drawing.Size(200, 20)
        ' Button1 to Button3 have no text and no handler anywhere in the code; they stay hidden.
        'Button1
        Me.Button1.Location = New System.Drawing.Point(376, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Size = New System.Drawing.Size(30, 23)
        Me.Button1.Visible = False
        'Profile_chkSMSTo
        Me.Profile_chkSMSTo.Location = New System.Drawing.Point(10, 49)
        Me.Profile_chkSMSTo.Name = "Profile_chkSMSTo"
        Me.Profile_chkSMSTo.Size = New System.Drawing.Size(150, 22)
        'Profile_txtSMSTo
        Me.Profile_txtSMSTo.Location = New System.Drawing.Point(168, 49)
        Me.Profile_txtSMSTo.Name = "Profile_txtSMSTo"
        Me.Profile_txtSMSTo.Size = New System.Drawing.Size(200, 20)
        'Profile_chkEmailTo
        Me.Profile_chkEmailTo.Location = New System.Drawing.Point(10, 77)
        Me.Profile_chkEmailTo.Name = "Profile_chkEmailTo"
        Me.Profile_chkEmailTo.Size = New System.Drawing.Size(150, 22)
        'Profile_txtEmailTo
        Me.Profile_txtEmailTo.Location = New System.Drawing.Point(168, 77)
        Me.Profile_txtEmailTo.Name = "Profile_txtEmailTo"
        Me.Profile_txtEmailTo.Size = New System.Drawing.Size(200, 20)
        'Profile_chkPopUp
        Me.Profile_chkPopUp.Location = New System.Drawing.Point(10, 105)
        Me.Profile_chkPopUp.Name = "Profile_chkPopUp"
        Me.Profile_chkPopUp.Size = New System.Drawing.Size(330, 22)
        'TimeDate
        Me.TimeDate.Controls.Add(Me.Profile_lblTime)
        Me.TimeDate.Controls.Add(Me.Profile_cboTime)
        Me.TimeDate.Controls.Add(Me.Profile_lblStartTime)
        Me.TimeDate.Controls.Add(Me.Profile_pickStartTime)
        Me.TimeDate.Controls.Add(Me.Profile_lblEndTime)
        Me.TimeDate.Controls.Add(Me.Profile_pickEndTime)
        Me.TimeDate.Controls.Add(Me.Profile_lblDate)
        Me.TimeDate.Controls.Add(Me.Profile_cboDate)
        Me.TimeDate.Controls.Add(Me.Profile_lblStartDate)
        Me.TimeDate.Controls.Add(Me.Profile_pickStartDate)
        Me.TimeDate.Controls.Add(Me.Profile_lblEndDate)
        Me.TimeDate.Controls.Add(Me.Profile_pickEndDate)
        Me.TimeDate.Controls.Add(Me.Profile_grpWeekday)
        Me.TimeDate.Name = "TimeDate"
        Me.TimeDate.UseVisualStyleBackColor = True
        Me.TimeDate.Size = New System.Drawing.Size(520, 280)
        Me.TimeDate.Text = "Time"
        'Profile_lblTime
        Me.Profile_lblTime.Location = New System.Drawing.Point(10, 8)
        Me.Profile_lblTime.Name = "Profile_lblTime"
        Me.Profile_lblTime.Size = New System.Drawing.Size(130, 20)
        'Profile_cboTime
        Me.Profile_cboTime.Location = New System.Drawing.Point(148, 8)
        Me.Profile_cboTime.Name = "Profile_cboTime"
        Me.Profile_cboTime.FormattingEnabled = True
        Me.Profile_cboTime.Size = New System.Drawing.Size(200, 21)
        'Profile_lblStartTime
        Me.Profile_lblStartTime.Location = New System.Drawing.Point(10, 35)
        Me.Profile_lblStartTime.Name = "Profile_lblStartTime"
        Me.Profile_lblStartTime.Size = New System.Drawing.Size(130, 20)
        'Profile_pickStartTime
        Me.Profile_pickStartTime.Location = New System.Drawing.Point(148, 35)
        Me.Profile_pickStartTime.Name = "Profile_pickStartTime"
        Me.Profile_pickStartTime.Size = New System.Drawing.Size(200, 20)
        Me.Profile_pickStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.Profile_pickStartTime.ShowUpDown = True
        'Profile_lblEndTime
        Me.Profile_lblEndTime.Location = New System.Drawing.Point(10, 61)
        Me.Profile_lblEndTime.Name = "Profile_lblEndTime"
        Me.Profile_lblEndTime.Size = New System.Drawing.Size(130, 20)
        'Profile_pickEndTime
        Me.Profile_pickEndTime.Location = New System.Drawing.Point(148, 61)
        Me.Profile_pickEndTime.Name = "Profile_pickEndTime"
        Me.Profile_pickEndTime.Size = New System.Drawing.Size(200, 20)
        Me.Profile_pickEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.Profile_pickEndTime.ShowUpDown = True
        'Profile_lblDate
        Me.Profile_lblDate.Location = New System.Drawing.Point(10, 87)
        Me.Profile_lblDate.Name = "Profile_lblDate"
        Me.Profile_lblDate.Size = New System.Drawing.Size(130, 20)
        'Profile_cboDate
        Me.Profile_cboDate.Location = New System.Drawing.Point(148, 87)
        Me.Profile_cboDate.Name = "Profile_cboDate"
        Me.Profile_cboDate.FormattingEnabled = True
        Me.Profile_cboDate.Size = New System.Drawing.Size(200, 21)
        'Profile_lblStartDate
        Me.Profile_lblStartDate.Location = New System.Drawing.Point(10, 114)
        Me.Profile_lblStartDate.Name = "Profile_lblStartDate"
        Me.Profile_lblStartDate.Size = New System.Drawing.Size(130, 20)
        'Profile_pickStartDate
        Me.Profile_pickStartDate.Location = New System.Drawing.Point(148, 114)
        Me.Profile_pickStartDate.Name = "Profile_pickStartDate"
        Me.Profile_pickStartDate.Size = New System.Drawing.Size(200, 20)
        Me.Profile_pickStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        'Profile_lblEndDate
        Me.Profile_lblEndDate.Location = New System.Drawing.Point(10, 140)
        Me.Profile_lblEndDate.Name = "Profile_lblEndDate"
        Me.Profile_lblEndDate.Size = New System.Drawing.Size(130, 20)
        'Profile_pickEndDate
        Me.Profile_pickEndDate.Location = New System.Drawing.Point(148, 140)
        Me.Profile_pickEndDate.Name = "Profile_pickEndDate"
        Me.Profile_pickEndDate.Size = New System.Drawing.Size(200, 20)
        Me.Profile_pickEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        'Profile_grpWeekday
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkMonday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkTuesday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkWednesday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkThursday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkFriday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkSaturday)
        Me.Profile_grpWeekday.Controls.Add(Me.Profile_chkSunday)
        Me.Profile_grpWeekday.Location = New System.Drawing.Point(10, 166)
        Me.Profile_grpWeekday.Name = "Profile_grpWeekday"
        Me.Profile_grpWeekday.TabStop = False
        Me.Profile_grpWeekday.Size = New System.Drawing.Size(380, 108)
        'Profile_chkMonday
        Me.Profile_chkMonday.Location = New System.Drawing.Point(10, 20)
        Me.Profile_chkMonday.Name = "Profile_chkMonday"
        Me.Profile_chkMonday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkTuesday
        Me.Profile_chkTuesday.Location = New System.Drawing.Point(148, 20)
        Me.Profile_chkTuesday.Name = "Profile_chkTuesday"
        Me.Profile_chkTuesday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkWednesday
        Me.Profile_chkWednesday.Location = New System.Drawing.Point(286, 20)
        Me.Profile_chkWednesday.Name = "Profile_chkWednesday"
        Me.Profile_chkWednesday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkThursday
        Me.Profile_chkThursday.Location = New System.Drawing.Point(10, 48)
        Me.Profile_chkThursday.Name = "Profile_chkThursday"
        Me.Profile_chkThursday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkFriday
        Me.Profile_chkFriday.Location = New System.Drawing.Point(148, 48)
        Me.Profile_chkFriday.Name = "Profile_chkFriday"
        Me.Profile_chkFriday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkSaturday
        Me.Profile_chkSaturday.Location = New System.Drawing.Point(286, 48)
        Me.Profile_chkSaturday.Name = "Profile_chkSaturday"
        Me.Profile_chkSaturday.Size = New System.Drawing.Size(130, 22)
        'Profile_chkSunday
        Me.Profile_chkSunday.Location = New System.Drawing.Point(10, 76)
        Me.Profile_chkSunday.Name = "Profile_chkSunday"
        Me.Profile_chkSunday.Size = New System.Drawing.Size(130, 22)
        'RoutingTable
        Me.RoutingTable.Controls.Add(Me.Profile_DataGrid)
        Me.RoutingTable.Controls.Add(Me.Profile_lblDefaultTarget)
        Me.RoutingTable.Controls.Add(Me.Profile_txtDefaultTarget)
        Me.RoutingTable.Name = "RoutingTable"
        Me.RoutingTable.UseVisualStyleBackColor = True
        Me.RoutingTable.Size = New System.Drawing.Size(520, 451)
        Me.RoutingTable.Text = "Routing"
        'Profile_DataGrid
        Me.Profile_DataGrid.Location = New System.Drawing.Point(10, 8)
        Me.Profile_DataGrid.Name = "Profile_DataGrid"
        Me.Profile_DataGrid.Size = New System.Drawing.Size(400, 385)
        Me.Profile_DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Profile_DataGrid.ContextMenuStrip = Me.Profile_ContextMenuStripCopy
        Me.Profile_DataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        'Profile_lblDefaultTarget
        Me.Profile_lblDefaultTarget.Location = New System.Drawing.Point(10, 399)
        Me.Profile_lblDefaultTarget.Name = "Profile_lblDefaultTarget"
        Me.Profile_lblDefaultTarget.Size = New System.Drawing.Size(130, 20)
        'Profile_txtDefaultTarget
        Me.Profile_txtDefaultTarget.Location = New System.Drawing.Point(10, 425)
        Me.Profile_txtDefaultTarget.Name = "Profile_txtDefaultTarget"
        Me.Profile_txtDefaultTarget.Size = New System.Drawing.Size(200, 20)
        'MatchAlignment
        Me.MatchAlignment.Controls.Add(Me.Profile_grpMatch)
        Me.MatchAlignment.Controls.Add(Me.Profile_grpAlignment)
        Me.MatchAlignment.Name = "MatchAlignment"
        Me.MatchAlignment.UseVisualStyleBackColor = True
        Me.MatchAlignment.Size = New System.Drawing.Size(520, 322)
        Me.MatchAlignment.Text = "Match"
        'Profile_grpMatch
        Me.Profile_grpMatch.Controls.Add(Me.Profile_radCaller)
        Me.Profile_grpMatch.Controls.Add(Me.Profile_radLastRedirection)
        Me.Profile_grpMatch.Controls.Add(Me.Profile_radCalled)
        Me.Profile_grpMatch.Controls.Add(Me.Profile_radCustomerID)
        Me.Profile_grpMatch.Controls.Add(Me.Button2)
        Me.Profile_grpMatch.Location = New System.Drawing.Point(10, 8)
        Me.Profile_grpMatch.Name = "Profile_grpMatch"
        Me.Profile_grpMatch.TabStop = False
        Me.Profile_grpMatch.Size = New System.Drawing.Size(380, 165)
        'Profile_radCaller
        Me.Profile_radCaller.Location = New System.Drawing.Point(10, 20)
        Me.Profile_radCaller.Name = "Profile_radCaller"
        Me.Profile_radCaller.Size = New System.Drawing.Size(330, 22)
        'Profile_radLastRedirection
        Me.Profile_radLastRedirection.Location = New System.Drawing.Point(10, 48)
        Me.Profile_radLastRedirection.Name = "Profile_radLastRedirection"
        Me.Profile_radLastRedirection.Size = New System.Drawing.Size(330, 22)
        'Profile_radCalled
        Me.Profile_radCalled.Location = New System.Drawing.Point(10, 76)
        Me.Profile_radCalled.Name = "Profile_radCalled"
        Me.Profile_radCalled.Size = New System.Drawing.Size(330, 22)
        'Profile_radCustomerID
        Me.Profile_radCustomerID.Location = New System.Drawing.Point(10, 104)
        Me.Profile_radCustomerID.Name = "Profile_radCustomerID"
        Me.Profile_radCustomerID.Size = New System.Drawing.Size(330, 22)
        'Button2
        Me.Button2.Location = New System.Drawing.Point(10, 132)
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Size = New System.Drawing.Size(30, 23)
        Me.Button2.Visible = False
        'Profile_grpAlignment
        Me.Profile_grpAlignment.Controls.Add(Me.Profile_radAlignLeft)
        Me.Profile_grpAlignment.Controls.Add(Me.Profile_radAlignRight)
        Me.Profile_grpAlignment.Controls.Add(Me.Profile_radExact)
        Me.Profile_grpAlignment.Controls.Add(Me.Button3)
        Me.Profile_grpAlignment.Location = New System.Drawing.Point(10, 179)
        Me.Profile_grpAlignment.Name = "Profile_grpAlignment"
        Me.Profile_grpAlignment.TabStop = False
        Me.Profile_grpAlignment.Size = New System.Drawing.Size(380, 137)
        'Profile_radAlignLeft
        Me.Profile_radAlignLeft.Location = New System.Drawing.Point(10, 20)
        Me.Profile_radAlignLeft.Name = "Profile_radAlignLeft"
        Me.Profile_radAlignLeft.Size = New System.Drawing.Size(330, 22)
        'Profile_radAlignRight
        Me.Profile_radAlignRight.Location = New System.Drawing.Point(10, 48)
        Me.Profile_radAlignRight.Name = "Profile_radAlignRight"
        Me.Profile_radAlignRight.Size = New System.Drawing.Size(330, 22)
        'Profile_radExact
        Me.Profile_radExact.Location = New System.Drawing.Point(10, 76)
        Me.Profile_radExact.Name = "Profile_radExact"
        Me.Profile_radExact.Size = New System.Drawing.Size(330, 22)
        'Button3
        Me.Button3.Location = New System.Drawing.Point(10, 104)
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Size = New System.Drawing.Size(30, 23)
        Me.Button3.Visible = False
        'Profile_lblNoProfileSelected
        Me.Profile_lblNoProfileSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Profile_lblNoProfileSelected.Name = "Profile_lblNoProfileSelected"
        Me.Profile_lblNoProfileSelected.Size = New System.Drawing.Size(150, 20)
        Me.Profile_lblNoProfileSelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Panel_PresenceInfo
        Me.Panel_PresenceInfo.Controls.Add(Me.PresenceInfo_Tab)
        Me.Panel_PresenceInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_PresenceInfo.Name = "Panel_PresenceInfo"
        Me.Panel_PresenceInfo.Size = New System.Drawing.Size(582, 406)
        'PresenceInfo_Tab
        Me.PresenceInfo_Tab.Controls.Add(Me.PresenceInfo_TabInfoBS)
        Me.PresenceInfo_Tab.Controls.Add(Me.PresenceInfo_TabInfoBP)
        Me.PresenceInfo_Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PresenceInfo_Tab.Name = "PresenceInfo_Tab"
        Me.PresenceInfo_Tab.Size = New System.Drawing.Size(560, 400)
        'PresenceInfo_TabInfoBS
        Me.PresenceInfo_TabInfoBS.Name = "PresenceInfo_TabInfoBS"
        Me.PresenceInfo_TabInfoBS.UseVisualStyleBackColor = True
        Me.PresenceInfo_TabInfoBS.Size = New System.Drawing.Size(520, 8)
        Me.PresenceInfo_TabInfoBS.Text = "Info"
        ' The predefined info texts (grid) and the free text, PresenceInfo_FillGrid (PropertiesForm.PhonebooksAndProfiles.vb).
        'PresenceInfo_TabInfoBP
        Me.PresenceInfo_TabInfoBP.Controls.Add(Me.PresenceInfo_Grid)
        Me.PresenceInfo_TabInfoBP.Controls.Add(Me.PresenceInfo_lblFreeMessage)
        Me.PresenceInfo_TabInfoBP.Controls.Add(Me.PresenceInfo_txtFreeMessage)
        Me.PresenceInfo_TabInfoBP.Name = "PresenceInfo_TabInfoBP"
        Me.PresenceInfo_TabInfoBP.UseVisualStyleBackColor = True
        Me.PresenceInfo_TabInfoBP.Size = New System.Drawing.Size(522, 281)
        Me.PresenceInfo_TabInfoBP.Text = "Presence info"
        'PresenceInfo_Grid
        Me.PresenceInfo_Grid.Location = New System.Drawing.Point(10, 8)
        Me.PresenceInfo_Grid.Name = "PresenceInfo_Grid"
        Me.PresenceInfo_Grid.Size = New System.Drawing.Size(500, 215)
        Me.PresenceInfo_Grid.AllowUserToAddRows = False
        Me.PresenceInfo_Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PresenceInfo_Grid.RowHeadersVisible = False
        Me.PresenceInfo_Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Position, Me.PredefinedInfo, Me.DateTimeFormat})
        'PresenceInfo_lblFreeMessage
        Me.PresenceInfo_lblFreeMessage.Location = New System.Drawing.Point(10, 229)
        Me.PresenceInfo_lblFreeMessage.Name = "PresenceInfo_lblFreeMessage"
        Me.PresenceInfo_lblFreeMessage.Size = New System.Drawing.Size(300, 20)
        'PresenceInfo_txtFreeMessage
        Me.PresenceInfo_txtFreeMessage.Location = New System.Drawing.Point(10, 255)
        Me.PresenceInfo_txtFreeMessage.Name = "PresenceInfo_txtFreeMessage"
        Me.PresenceInfo_txtFreeMessage.Size = New System.Drawing.Size(400, 20)
        'Panel_Application
        Me.Panel_Application.Controls.Add(Me.Application_TabControl)
        Me.Panel_Application.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Application.Name = "Panel_Application"
        Me.Panel_Application.Size = New System.Drawing.Size(582, 406)
        'Application_TabControl
        Me.Application_TabControl.Controls.Add(Me.Application_TabPage1)
        Me.Application_TabControl.Controls.Add(Me.Application_TabPage2)
        Me.Application_TabControl.Controls.Add(Me.Application_TabPage3)
        Me.Application_TabControl.Controls.Add(Me.Application_TabPage4)
        Me.Application_TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Application_TabControl.Name = "Application_TabControl"
        Me.Application_TabControl.Size = New System.Drawing.Size(560, 400)
        'Application_TabPage1
        Me.Application_TabPage1.Controls.Add(Me.Application_grpTrigger)
        Me.Application_TabPage1.Controls.Add(Me.Application_grpWeb)
        Me.Application_TabPage1.Name = "Application_TabPage1"
        Me.Application_TabPage1.UseVisualStyleBackColor = True
        Me.Application_TabPage1.Size = New System.Drawing.Size(542, 204)
        Me.Application_TabPage1.Text = "General"
        'Application_grpTrigger
        Me.Application_grpTrigger.Controls.Add(Me.Application_chkIncoming)
        Me.Application_grpTrigger.Controls.Add(Me.Application_chkOutgoing)
        Me.Application_grpTrigger.Location = New System.Drawing.Point(10, 8)
        Me.Application_grpTrigger.Name = "Application_grpTrigger"
        Me.Application_grpTrigger.TabStop = False
        Me.Application_grpTrigger.Size = New System.Drawing.Size(520, 80)
        'Application_chkIncoming
        Me.Application_chkIncoming.Location = New System.Drawing.Point(10, 20)
        Me.Application_chkIncoming.Name = "Application_chkIncoming"
        Me.Application_chkIncoming.Size = New System.Drawing.Size(330, 22)
        'Application_chkOutgoing
        Me.Application_chkOutgoing.Location = New System.Drawing.Point(10, 48)
        Me.Application_chkOutgoing.Name = "Application_chkOutgoing"
        Me.Application_chkOutgoing.Size = New System.Drawing.Size(330, 22)
        'Application_grpWeb
        Me.Application_grpWeb.Controls.Add(Me.Application_chkWebActive)
        Me.Application_grpWeb.Controls.Add(Me.Application_lblPort)
        Me.Application_grpWeb.Controls.Add(Me.Application_txtPort)
        Me.Application_grpWeb.Controls.Add(Me.Application_lblSample)
        Me.Application_grpWeb.Controls.Add(Me.Application_llWebExample)
        Me.Application_grpWeb.Location = New System.Drawing.Point(10, 94)
        Me.Application_grpWeb.Name = "Application_grpWeb"
        Me.Application_grpWeb.TabStop = False
        Me.Application_grpWeb.Size = New System.Drawing.Size(520, 104)
        'Application_chkWebActive
        Me.Application_chkWebActive.Location = New System.Drawing.Point(10, 20)
        Me.Application_chkWebActive.Name = "Application_chkWebActive"
        Me.Application_chkWebActive.Size = New System.Drawing.Size(330, 22)
        'Application_lblPort
        Me.Application_lblPort.Location = New System.Drawing.Point(10, 48)
        Me.Application_lblPort.Name = "Application_lblPort"
        Me.Application_lblPort.Size = New System.Drawing.Size(90, 20)
        'Application_txtPort
        Me.Application_txtPort.Location = New System.Drawing.Point(108, 48)
        Me.Application_txtPort.Name = "Application_txtPort"
        Me.Application_txtPort.Size = New System.Drawing.Size(80, 20)
        'Application_lblSample
        Me.Application_lblSample.Location = New System.Drawing.Point(10, 74)
        Me.Application_lblSample.Name = "Application_lblSample"
        Me.Application_lblSample.Size = New System.Drawing.Size(90, 20)
        'Application_llWebExample
        Me.Application_llWebExample.Location = New System.Drawing.Point(108, 74)
        Me.Application_llWebExample.Name = "Application_llWebExample"
        Me.Application_llWebExample.Size = New System.Drawing.Size(220, 20)
        Me.Application_llWebExample.Text = "http://127.0.0.1:8080/"
        'Application_TabPage2
        Me.Application_TabPage2.Controls.Add(Me.Application_grpDDE)
        Me.Application_TabPage2.Name = "Application_TabPage2"
        Me.Application_TabPage2.UseVisualStyleBackColor = True
        Me.Application_TabPage2.Size = New System.Drawing.Size(542, 173)
        Me.Application_TabPage2.Text = "DDE"
        'Application_grpDDE
        Me.Application_grpDDE.Controls.Add(Me.Application_chkDDEActive)
        Me.Application_grpDDE.Controls.Add(Me.Application_lblDDEApplication)
        Me.Application_grpDDE.Controls.Add(Me.Application_txtDDEApplication)
        Me.Application_grpDDE.Controls.Add(Me.Application_lblDDETopic)
        Me.Application_grpDDE.Controls.Add(Me.Application_txtDDETopic)
        Me.Application_grpDDE.Controls.Add(Me.Application_lblDDECommand)
        Me.Application_grpDDE.Controls.Add(Me.Application_txtDDECommand)
        Me.Application_grpDDE.Controls.Add(Me.Application_cmdMSACCESS)
        Me.Application_grpDDE.Controls.Add(Me.Application_cmdMSEXCEL)
        Me.Application_grpDDE.Location = New System.Drawing.Point(10, 8)
        Me.Application_grpDDE.Name = "Application_grpDDE"
        Me.Application_grpDDE.TabStop = False
        Me.Application_grpDDE.Size = New System.Drawing.Size(520, 159)
        'Application_chkDDEActive
        Me.Application_chkDDEActive.Location = New System.Drawing.Point(10, 20)
        Me.Application_chkDDEActive.Name = "Application_chkDDEActive"
        Me.Application_chkDDEActive.Size = New System.Drawing.Size(330, 22)
        'Application_lblDDEApplication
        Me.Application_lblDDEApplication.Location = New System.Drawing.Point(10, 48)
        Me.Application_lblDDEApplication.Name = "Application_lblDDEApplication"
        Me.Application_lblDDEApplication.Size = New System.Drawing.Size(150, 20)
        'Application_txtDDEApplication
        Me.Application_txtDDEApplication.Location = New System.Drawing.Point(168, 48)
        Me.Application_txtDDEApplication.Name = "Application_txtDDEApplication"
        Me.Application_txtDDEApplication.Size = New System.Drawing.Size(220, 20)
        'Application_lblDDETopic
        Me.Application_lblDDETopic.Location = New System.Drawing.Point(10, 74)
        Me.Application_lblDDETopic.Name = "Application_lblDDETopic"
        Me.Application_lblDDETopic.Size = New System.Drawing.Size(150, 20)
        'Application_txtDDETopic
        Me.Application_txtDDETopic.Location = New System.Drawing.Point(168, 74)
        Me.Application_txtDDETopic.Name = "Application_txtDDETopic"
        Me.Application_txtDDETopic.Size = New System.Drawing.Size(220, 20)
        'Application_lblDDECommand
        Me.Application_lblDDECommand.Location = New System.Drawing.Point(10, 100)
        Me.Application_lblDDECommand.Name = "Application_lblDDECommand"
        Me.Application_lblDDECommand.Size = New System.Drawing.Size(150, 20)
        'Application_txtDDECommand
        Me.Application_txtDDECommand.Location = New System.Drawing.Point(168, 100)
        Me.Application_txtDDECommand.Name = "Application_txtDDECommand"
        Me.Application_txtDDECommand.Size = New System.Drawing.Size(220, 20)
        'Application_cmdMSACCESS
        Me.Application_cmdMSACCESS.Location = New System.Drawing.Point(168, 126)
        Me.Application_cmdMSACCESS.Name = "Application_cmdMSACCESS"
        Me.Application_cmdMSACCESS.UseVisualStyleBackColor = True
        Me.Application_cmdMSACCESS.Size = New System.Drawing.Size(110, 23)
        'Application_cmdMSEXCEL
        Me.Application_cmdMSEXCEL.Location = New System.Drawing.Point(286, 126)
        Me.Application_cmdMSEXCEL.Name = "Application_cmdMSEXCEL"
        Me.Application_cmdMSEXCEL.UseVisualStyleBackColor = True
        Me.Application_cmdMSEXCEL.Size = New System.Drawing.Size(110, 23)
        'Application_TabPage3
        Me.Application_TabPage3.Controls.Add(Me.Application_grpKeystroke)
        Me.Application_TabPage3.Name = "Application_TabPage3"
        Me.Application_TabPage3.UseVisualStyleBackColor = True
        Me.Application_TabPage3.Size = New System.Drawing.Size(542, 178)
        Me.Application_TabPage3.Text = "Keystroke"
        'Application_grpKeystroke
        Me.Application_grpKeystroke.Controls.Add(Me.Application_chkKeyStrokeActive)
        Me.Application_grpKeystroke.Controls.Add(Me.Application_lblKeyStrokeCode)
        Me.Application_grpKeystroke.Controls.Add(Me.Application_txtKeyStrokeCode)
        Me.Application_grpKeystroke.Location = New System.Drawing.Point(10, 8)
        Me.Application_grpKeystroke.Name = "Application_grpKeystroke"
        Me.Application_grpKeystroke.TabStop = False
        Me.Application_grpKeystroke.Size = New System.Drawing.Size(520, 164)
        'Application_chkKeyStrokeActive
        Me.Application_chkKeyStrokeActive.Location = New System.Drawing.Point(10, 20)
        Me.Application_chkKeyStrokeActive.Name = "Application_chkKeyStrokeActive"
        Me.Application_chkKeyStrokeActive.Size = New System.Drawing.Size(330, 22)
        'Application_lblKeyStrokeCode
        Me.Application_lblKeyStrokeCode.Location = New System.Drawing.Point(10, 48)
        Me.Application_lblKeyStrokeCode.Name = "Application_lblKeyStrokeCode"
        Me.Application_lblKeyStrokeCode.Size = New System.Drawing.Size(150, 20)
        'Application_txtKeyStrokeCode
        Me.Application_txtKeyStrokeCode.Location = New System.Drawing.Point(10, 74)
        Me.Application_txtKeyStrokeCode.Name = "Application_txtKeyStrokeCode"
        Me.Application_txtKeyStrokeCode.Size = New System.Drawing.Size(500, 80)
        Me.Application_txtKeyStrokeCode.Multiline = True
        ' PresenceInfo_grpInfoBS lives here: Application_TabPage4_Resize sizes it and
        ' TreeView1_AfterSelect enables it for the APPLICATION page.
        'Application_TabPage4
        Me.Application_TabPage4.Controls.Add(Me.PresenceInfo_grpInfoBS)
        Me.Application_TabPage4.Name = "Application_TabPage4"
        Me.Application_TabPage4.UseVisualStyleBackColor = True
        Me.Application_TabPage4.Size = New System.Drawing.Size(542, 194)
        Me.Application_TabPage4.Text = "RemoteAgent Server"
        'PresenceInfo_grpInfoBS
        Me.PresenceInfo_grpInfoBS.Controls.Add(Me.PresenceInfo_radBS1)
        Me.PresenceInfo_grpInfoBS.Controls.Add(Me.PresenceInfo_radBS2)
        Me.PresenceInfo_grpInfoBS.Controls.Add(Me.PresenceInfo_radBS3)
        Me.PresenceInfo_grpInfoBS.Controls.Add(Me.PresenceInfo_lblBSRemark)
        Me.PresenceInfo_grpInfoBS.Controls.Add(Me.PresenceInfo_lblBSRemarkText)
        Me.PresenceInfo_grpInfoBS.Location = New System.Drawing.Point(10, 8)
        Me.PresenceInfo_grpInfoBS.Name = "PresenceInfo_grpInfoBS"
        Me.PresenceInfo_grpInfoBS.TabStop = False
        Me.PresenceInfo_grpInfoBS.Size = New System.Drawing.Size(520, 180)
        'PresenceInfo_radBS1
        Me.PresenceInfo_radBS1.Location = New System.Drawing.Point(10, 20)
        Me.PresenceInfo_radBS1.Name = "PresenceInfo_radBS1"
        Me.PresenceInfo_radBS1.Size = New System.Drawing.Size(330, 22)
        'PresenceInfo_radBS2
        Me.PresenceInfo_radBS2.Location = New System.Drawing.Point(10, 48)
        Me.PresenceInfo_radBS2.Name = "PresenceInfo_radBS2"
        Me.PresenceInfo_radBS2.Size = New System.Drawing.Size(450, 22)
        Me.PresenceInfo_radBS2.Text = "Set the Outlook out-of-office state from the info"
        'PresenceInfo_radBS3
        Me.PresenceInfo_radBS3.Location = New System.Drawing.Point(10, 76)
        Me.PresenceInfo_radBS3.Name = "PresenceInfo_radBS3"
        Me.PresenceInfo_radBS3.Size = New System.Drawing.Size(450, 22)
        Me.PresenceInfo_radBS3.Text = "Read the Outlook out-of-office state into the info"
        'PresenceInfo_lblBSRemark
        Me.PresenceInfo_lblBSRemark.Location = New System.Drawing.Point(10, 104)
        Me.PresenceInfo_lblBSRemark.Name = "PresenceInfo_lblBSRemark"
        Me.PresenceInfo_lblBSRemark.Size = New System.Drawing.Size(150, 20)
        'PresenceInfo_lblBSRemarkText
        Me.PresenceInfo_lblBSRemarkText.Location = New System.Drawing.Point(10, 130)
        Me.PresenceInfo_lblBSRemarkText.Name = "PresenceInfo_lblBSRemarkText"
        Me.PresenceInfo_lblBSRemarkText.Size = New System.Drawing.Size(500, 40)
        'Panel_PowerDialer
        Me.Panel_PowerDialer.Controls.Add(Me.PowerDialer_grpGeneral)
        Me.Panel_PowerDialer.Controls.Add(Me.PowerDialer_grpInterval)
        Me.Panel_PowerDialer.Controls.Add(Me.PowerDialer_grpTrunkAccess)
        Me.Panel_PowerDialer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_PowerDialer.Name = "Panel_PowerDialer"
        Me.Panel_PowerDialer.AutoScroll = True
        Me.Panel_PowerDialer.Size = New System.Drawing.Size(542, 382)
        'PowerDialer_grpGeneral
        Me.PowerDialer_grpGeneral.Controls.Add(Me.PowerDialer_cmdLoadFile)
        Me.PowerDialer_grpGeneral.Controls.Add(Me.PowerDialer_lblAttempts)
        Me.PowerDialer_grpGeneral.Controls.Add(Me.PowerDialer_cboAttempts)
        Me.PowerDialer_grpGeneral.Controls.Add(Me.PowerDialer_lblCampaign)
        Me.PowerDialer_grpGeneral.Controls.Add(Me.PowerDialer_txtCampaign)
        Me.PowerDialer_grpGeneral.Location = New System.Drawing.Point(10, 44)
        Me.PowerDialer_grpGeneral.Anchor = TopLeftRight
        Me.PowerDialer_grpGeneral.Name = "PowerDialer_grpGeneral"
        Me.PowerDialer_grpGeneral.TabStop = False
        Me.PowerDialer_grpGeneral.Size = New System.Drawing.Size(520, 106)
        'PowerDialer_cmdLoadFile
        Me.PowerDialer_cmdLoadFile.Location = New System.Drawing.Point(10, 20)
        Me.PowerDialer_cmdLoadFile.Name = "PowerDialer_cmdLoadFile"
        Me.PowerDialer_cmdLoadFile.UseVisualStyleBackColor = True
        Me.PowerDialer_cmdLoadFile.Size = New System.Drawing.Size(110, 23)
        'PowerDialer_lblAttempts
        Me.PowerDialer_lblAttempts.Location = New System.Drawing.Point(10, 49)
        Me.PowerDialer_lblAttempts.Name = "PowerDialer_lblAttempts"
        Me.PowerDialer_lblAttempts.Size = New System.Drawing.Size(150, 20)
        'PowerDialer_cboAttempts
        Me.PowerDialer_cboAttempts.Location = New System.Drawing.Point(168, 49)
        Me.PowerDialer_cboAttempts.Name = "PowerDialer_cboAttempts"
        Me.PowerDialer_cboAttempts.FormattingEnabled = True
        Me.PowerDialer_cboAttempts.Size = New System.Drawing.Size(80, 21)
        'PowerDialer_lblCampaign
        Me.PowerDialer_lblCampaign.Location = New System.Drawing.Point(10, 76)
        Me.PowerDialer_lblCampaign.Name = "PowerDialer_lblCampaign"
        Me.PowerDialer_lblCampaign.Size = New System.Drawing.Size(150, 20)
        'PowerDialer_txtCampaign
        Me.PowerDialer_txtCampaign.Location = New System.Drawing.Point(168, 76)
        Me.PowerDialer_txtCampaign.Name = "PowerDialer_txtCampaign"
        Me.PowerDialer_txtCampaign.Size = New System.Drawing.Size(220, 20)
        'PowerDialer_grpInterval
        Me.PowerDialer_grpInterval.Controls.Add(Me.PowerDialer_chkIntervalActive)
        Me.PowerDialer_grpInterval.Controls.Add(Me.PowerDialer_lblInterval)
        Me.PowerDialer_grpInterval.Controls.Add(Me.PowerDialer_radAfter1)
        Me.PowerDialer_grpInterval.Controls.Add(Me.PowerDialer_cboInterval)
        Me.PowerDialer_grpInterval.Controls.Add(Me.PowerDialer_radAfter2)
        Me.PowerDialer_grpInterval.Location = New System.Drawing.Point(10, 156)
        Me.PowerDialer_grpInterval.Anchor = TopLeftRight
        Me.PowerDialer_grpInterval.Name = "PowerDialer_grpInterval"
        Me.PowerDialer_grpInterval.TabStop = False
        Me.PowerDialer_grpInterval.Size = New System.Drawing.Size(520, 134)
        'PowerDialer_chkIntervalActive
        Me.PowerDialer_chkIntervalActive.Location = New System.Drawing.Point(10, 20)
        Me.PowerDialer_chkIntervalActive.Name = "PowerDialer_chkIntervalActive"
        Me.PowerDialer_chkIntervalActive.Size = New System.Drawing.Size(330, 22)
        'PowerDialer_lblInterval
        Me.PowerDialer_lblInterval.Location = New System.Drawing.Point(10, 48)
        Me.PowerDialer_lblInterval.Name = "PowerDialer_lblInterval"
        Me.PowerDialer_lblInterval.Size = New System.Drawing.Size(400, 20)
        'PowerDialer_radAfter1
        Me.PowerDialer_radAfter1.Location = New System.Drawing.Point(10, 74)
        Me.PowerDialer_radAfter1.Name = "PowerDialer_radAfter1"
        Me.PowerDialer_radAfter1.Size = New System.Drawing.Size(250, 22)
        'PowerDialer_cboInterval
        Me.PowerDialer_cboInterval.Location = New System.Drawing.Point(268, 74)
        Me.PowerDialer_cboInterval.Name = "PowerDialer_cboInterval"
        Me.PowerDialer_cboInterval.FormattingEnabled = True
        Me.PowerDialer_cboInterval.Size = New System.Drawing.Size(80, 21)
        'PowerDialer_radAfter2
        Me.PowerDialer_radAfter2.Location = New System.Drawing.Point(10, 102)
        Me.PowerDialer_radAfter2.Name = "PowerDialer_radAfter2"
        Me.PowerDialer_radAfter2.Size = New System.Drawing.Size(250, 22)
        'PowerDialer_grpTrunkAccess
        Me.PowerDialer_grpTrunkAccess.Controls.Add(Me.PowerDialer_radTrunkAccess1)
        Me.PowerDialer_grpTrunkAccess.Controls.Add(Me.PowerDialer_radTrunkAccess2)
        Me.PowerDialer_grpTrunkAccess.Controls.Add(Me.PowerDialer_txtTrunkAccess)
        Me.PowerDialer_grpTrunkAccess.Location = New System.Drawing.Point(10, 296)
        Me.PowerDialer_grpTrunkAccess.Anchor = TopLeftRight
        Me.PowerDialer_grpTrunkAccess.Name = "PowerDialer_grpTrunkAccess"
        Me.PowerDialer_grpTrunkAccess.TabStop = False
        Me.PowerDialer_grpTrunkAccess.Size = New System.Drawing.Size(520, 80)
        'PowerDialer_radTrunkAccess1
        Me.PowerDialer_radTrunkAccess1.Location = New System.Drawing.Point(10, 20)
        Me.PowerDialer_radTrunkAccess1.Name = "PowerDialer_radTrunkAccess1"
        Me.PowerDialer_radTrunkAccess1.Size = New System.Drawing.Size(330, 22)
        'PowerDialer_radTrunkAccess2
        Me.PowerDialer_radTrunkAccess2.Location = New System.Drawing.Point(10, 48)
        Me.PowerDialer_radTrunkAccess2.Name = "PowerDialer_radTrunkAccess2"
        Me.PowerDialer_radTrunkAccess2.Size = New System.Drawing.Size(200, 22)
        Me.PowerDialer_radTrunkAccess2.Text = "Other access code:"
        'PowerDialer_txtTrunkAccess
        Me.PowerDialer_txtTrunkAccess.Location = New System.Drawing.Point(218, 48)
        Me.PowerDialer_txtTrunkAccess.Name = "PowerDialer_txtTrunkAccess"
        Me.PowerDialer_txtTrunkAccess.Size = New System.Drawing.Size(220, 20)
        'Panel_Color
        Me.Panel_Color.Controls.Add(Me.Color_grpColor)
        Me.Panel_Color.Controls.Add(Me.Color_grpImage)
        Me.Panel_Color.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Color.Name = "Panel_Color"
        Me.Panel_Color.AutoScroll = True
        Me.Panel_Color.Size = New System.Drawing.Size(544, 467)
        'Color_grpColor
        Me.Color_grpColor.Controls.Add(Me.Color_lblColor)
        Me.Color_grpColor.Controls.Add(Me.Color_cboColor)
        Me.Color_grpColor.Controls.Add(Me.Color_cmdTest)
        Me.Color_grpColor.Controls.Add(Me.Color_lblLayout)
        Me.Color_grpColor.Controls.Add(Me.Color_cboLayout)
        Me.Color_grpColor.Controls.Add(Me.Color_chkColorMain)
        Me.Color_grpColor.Controls.Add(Me.Color_chkColorBuddy)
        Me.Color_grpColor.Controls.Add(Me.Color_lblWarning)
        Me.Color_grpColor.Location = New System.Drawing.Point(10, 44)
        Me.Color_grpColor.Anchor = TopLeftRight
        Me.Color_grpColor.Name = "Color_grpColor"
        Me.Color_grpColor.TabStop = False
        Me.Color_grpColor.Size = New System.Drawing.Size(522, 172)
        'Color_lblColor
        Me.Color_lblColor.Location = New System.Drawing.Point(10, 20)
        Me.Color_lblColor.Name = "Color_lblColor"
        Me.Color_lblColor.Size = New System.Drawing.Size(150, 20)
        'Color_cboColor
        Me.Color_cboColor.Location = New System.Drawing.Point(168, 20)
        Me.Color_cboColor.Name = "Color_cboColor"
        Me.Color_cboColor.FormattingEnabled = True
        Me.Color_cboColor.Size = New System.Drawing.Size(220, 21)
        'Color_cmdTest
        Me.Color_cmdTest.Location = New System.Drawing.Point(396, 20)
        Me.Color_cmdTest.Name = "Color_cmdTest"
        Me.Color_cmdTest.UseVisualStyleBackColor = True
        Me.Color_cmdTest.Size = New System.Drawing.Size(80, 23)
        Me.Color_cmdTest.Text = "Test"
        'Color_lblLayout
        Me.Color_lblLayout.Location = New System.Drawing.Point(10, 49)
        Me.Color_lblLayout.Name = "Color_lblLayout"
        Me.Color_lblLayout.Size = New System.Drawing.Size(150, 20)
        'Color_cboLayout
        Me.Color_cboLayout.Location = New System.Drawing.Point(168, 49)
        Me.Color_cboLayout.Name = "Color_cboLayout"
        Me.Color_cboLayout.FormattingEnabled = True
        Me.Color_cboLayout.Size = New System.Drawing.Size(220, 21)
        'Color_chkColorMain
        Me.Color_chkColorMain.Location = New System.Drawing.Point(10, 76)
        Me.Color_chkColorMain.Name = "Color_chkColorMain"
        Me.Color_chkColorMain.Size = New System.Drawing.Size(330, 22)
        'Color_chkColorBuddy
        Me.Color_chkColorBuddy.Location = New System.Drawing.Point(10, 104)
        Me.Color_chkColorBuddy.Name = "Color_chkColorBuddy"
        Me.Color_chkColorBuddy.Size = New System.Drawing.Size(330, 22)
        'Color_lblWarning
        Me.Color_lblWarning.Location = New System.Drawing.Point(10, 132)
        Me.Color_lblWarning.Name = "Color_lblWarning"
        Me.Color_lblWarning.Size = New System.Drawing.Size(500, 30)
        'Color_grpImage
        Me.Color_grpImage.Controls.Add(Me.Color_lblImage)
        Me.Color_grpImage.Controls.Add(Me.Color_cboMyImg)
        Me.Color_grpImage.Controls.Add(Me.Color_chkImageMain)
        Me.Color_grpImage.Controls.Add(Me.Color_chkImageBuddy)
        Me.Color_grpImage.Controls.Add(Me.Color_picBackground)
        Me.Color_grpImage.Controls.Add(Me.Color_llMoreBackground)
        Me.Color_grpImage.Location = New System.Drawing.Point(10, 222)
        Me.Color_grpImage.Anchor = TopLeftRight
        Me.Color_grpImage.Name = "Color_grpImage"
        Me.Color_grpImage.TabStop = False
        Me.Color_grpImage.Size = New System.Drawing.Size(520, 239)
        'Color_lblImage
        Me.Color_lblImage.Location = New System.Drawing.Point(10, 20)
        Me.Color_lblImage.Name = "Color_lblImage"
        Me.Color_lblImage.Size = New System.Drawing.Size(150, 20)
        'Color_cboMyImg
        Me.Color_cboMyImg.Location = New System.Drawing.Point(168, 20)
        Me.Color_cboMyImg.Name = "Color_cboMyImg"
        Me.Color_cboMyImg.FormattingEnabled = True
        Me.Color_cboMyImg.Size = New System.Drawing.Size(220, 21)
        'Color_chkImageMain
        Me.Color_chkImageMain.Location = New System.Drawing.Point(10, 47)
        Me.Color_chkImageMain.Name = "Color_chkImageMain"
        Me.Color_chkImageMain.Size = New System.Drawing.Size(330, 22)
        'Color_chkImageBuddy
        Me.Color_chkImageBuddy.Location = New System.Drawing.Point(10, 75)
        Me.Color_chkImageBuddy.Name = "Color_chkImageBuddy"
        Me.Color_chkImageBuddy.Size = New System.Drawing.Size(330, 22)
        'Color_picBackground
        Me.Color_picBackground.Location = New System.Drawing.Point(10, 103)
        Me.Color_picBackground.Name = "Color_picBackground"
        Me.Color_picBackground.Size = New System.Drawing.Size(160, 100)
        Me.Color_picBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Color_picBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        'Color_llMoreBackground
        Me.Color_llMoreBackground.Location = New System.Drawing.Point(10, 209)
        Me.Color_llMoreBackground.Name = "Color_llMoreBackground"
        Me.Color_llMoreBackground.Size = New System.Drawing.Size(220, 20)
        'Panel_Protocol
        Me.Panel_Protocol.Controls.Add(Me.Protocol_grpPBX)
        Me.Panel_Protocol.Controls.Add(Me.Protocol_grpProtocol)
        Me.Panel_Protocol.Controls.Add(Me.Protocol_grpMedia)
        Me.Panel_Protocol.Controls.Add(Me.Protocol_grpServer)
        Me.Panel_Protocol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Protocol.Name = "Panel_Protocol"
        Me.Panel_Protocol.AutoScroll = True
        Me.Panel_Protocol.Size = New System.Drawing.Size(542, 569)
        'Protocol_grpPBX
        Me.Protocol_grpPBX.Controls.Add(Me.Protocol_radPBX_BP)
        Me.Protocol_grpPBX.Controls.Add(Me.Protocol_radPBX_MDE)
        Me.Protocol_grpPBX.Location = New System.Drawing.Point(10, 44)
        Me.Protocol_grpPBX.Anchor = TopLeftRight
        Me.Protocol_grpPBX.Name = "Protocol_grpPBX"
        Me.Protocol_grpPBX.TabStop = False
        Me.Protocol_grpPBX.Size = New System.Drawing.Size(520, 80)
        Me.Protocol_grpPBX.Text = "PBX"
        'Protocol_radPBX_BP
        Me.Protocol_radPBX_BP.Location = New System.Drawing.Point(10, 20)
        Me.Protocol_radPBX_BP.Name = "Protocol_radPBX_BP"
        Me.Protocol_radPBX_BP.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_radPBX_BP.Text = "BusinessPhone"
        'Protocol_radPBX_MDE
        Me.Protocol_radPBX_MDE.Location = New System.Drawing.Point(10, 48)
        Me.Protocol_radPBX_MDE.Name = "Protocol_radPBX_MDE"
        Me.Protocol_radPBX_MDE.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_radPBX_MDE.Text = "MD Evolution"
        'Protocol_grpProtocol
        Me.Protocol_grpProtocol.Controls.Add(Me.Protocol_chkTSAPI)
        Me.Protocol_grpProtocol.Controls.Add(Me.Protocol_chkH323)
        Me.Protocol_grpProtocol.Controls.Add(Me.Protocol_chkSIP)
        Me.Protocol_grpProtocol.Controls.Add(Me.Protocol_chkTAPIModem)
        Me.Protocol_grpProtocol.Controls.Add(Me.Protocol_chkBSControl)
        Me.Protocol_grpProtocol.Location = New System.Drawing.Point(10, 130)
        Me.Protocol_grpProtocol.Anchor = TopLeftRight
        Me.Protocol_grpProtocol.Name = "Protocol_grpProtocol"
        Me.Protocol_grpProtocol.TabStop = False
        Me.Protocol_grpProtocol.Size = New System.Drawing.Size(520, 164)
        'Protocol_chkTSAPI
        Me.Protocol_chkTSAPI.Location = New System.Drawing.Point(10, 20)
        Me.Protocol_chkTSAPI.Name = "Protocol_chkTSAPI"
        Me.Protocol_chkTSAPI.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_chkTSAPI.Text = "TSAPI"
        'Protocol_chkH323
        Me.Protocol_chkH323.Location = New System.Drawing.Point(10, 48)
        Me.Protocol_chkH323.Name = "Protocol_chkH323"
        Me.Protocol_chkH323.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_chkH323.Text = "H.323"
        'Protocol_chkSIP
        Me.Protocol_chkSIP.Location = New System.Drawing.Point(10, 76)
        Me.Protocol_chkSIP.Name = "Protocol_chkSIP"
        Me.Protocol_chkSIP.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_chkSIP.Text = "SIP"
        'Protocol_chkTAPIModem
        Me.Protocol_chkTAPIModem.Location = New System.Drawing.Point(10, 104)
        Me.Protocol_chkTAPIModem.Name = "Protocol_chkTAPIModem"
        Me.Protocol_chkTAPIModem.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_chkTAPIModem.Text = "TAPI modem"
        'Protocol_chkBSControl
        Me.Protocol_chkBSControl.Location = New System.Drawing.Point(10, 132)
        Me.Protocol_chkBSControl.Name = "Protocol_chkBSControl"
        Me.Protocol_chkBSControl.Size = New System.Drawing.Size(330, 22)
        'Protocol_grpMedia
        Me.Protocol_grpMedia.Controls.Add(Me.Protocol_chkPhysicalPhone)
        Me.Protocol_grpMedia.Location = New System.Drawing.Point(10, 300)
        Me.Protocol_grpMedia.Anchor = TopLeftRight
        Me.Protocol_grpMedia.Name = "Protocol_grpMedia"
        Me.Protocol_grpMedia.TabStop = False
        Me.Protocol_grpMedia.Size = New System.Drawing.Size(520, 52)
        Me.Protocol_grpMedia.Text = "Media"
        'Protocol_chkPhysicalPhone
        Me.Protocol_chkPhysicalPhone.Location = New System.Drawing.Point(10, 20)
        Me.Protocol_chkPhysicalPhone.Name = "Protocol_chkPhysicalPhone"
        Me.Protocol_chkPhysicalPhone.Size = New System.Drawing.Size(330, 22)
        'Protocol_grpServer
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_chkBackStageServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblBackStageServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboBackStageServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cmdDetectBSServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblTSAPIServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboTSAPIServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblDevice)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboDevice)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cmdDeviceChange)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblEnterDevice)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_chkAutorestart)
        Me.Protocol_grpServer.Location = New System.Drawing.Point(10, 358)
        Me.Protocol_grpServer.Anchor = TopLeftRight
        Me.Protocol_grpServer.Name = "Protocol_grpServer"
        Me.Protocol_grpServer.TabStop = False
        Me.Protocol_grpServer.Size = New System.Drawing.Size(520, 205)
        'Protocol_chkBackStageServer
        Me.Protocol_chkBackStageServer.Location = New System.Drawing.Point(10, 20)
        Me.Protocol_chkBackStageServer.Name = "Protocol_chkBackStageServer"
        Me.Protocol_chkBackStageServer.Size = New System.Drawing.Size(330, 22)
        Me.Protocol_chkBackStageServer.Text = "RemoteAgent Server"
        'Protocol_lblBackStageServer
        Me.Protocol_lblBackStageServer.Location = New System.Drawing.Point(10, 48)
        Me.Protocol_lblBackStageServer.Name = "Protocol_lblBackStageServer"
        Me.Protocol_lblBackStageServer.Size = New System.Drawing.Size(150, 20)
        'Protocol_cboBackStageServer
        Me.Protocol_cboBackStageServer.Location = New System.Drawing.Point(168, 48)
        Me.Protocol_cboBackStageServer.Name = "Protocol_cboBackStageServer"
        Me.Protocol_cboBackStageServer.FormattingEnabled = True
        Me.Protocol_cboBackStageServer.Size = New System.Drawing.Size(220, 21)
        'Protocol_cmdDetectBSServer
        Me.Protocol_cmdDetectBSServer.Location = New System.Drawing.Point(396, 48)
        Me.Protocol_cmdDetectBSServer.Name = "Protocol_cmdDetectBSServer"
        Me.Protocol_cmdDetectBSServer.UseVisualStyleBackColor = True
        Me.Protocol_cmdDetectBSServer.Size = New System.Drawing.Size(30, 23)
        Me.Protocol_cmdDetectBSServer.Text = ""
        'Protocol_lblTSAPIServer
        Me.Protocol_lblTSAPIServer.Location = New System.Drawing.Point(10, 77)
        Me.Protocol_lblTSAPIServer.Name = "Protocol_lblTSAPIServer"
        Me.Protocol_lblTSAPIServer.Size = New System.Drawing.Size(150, 20)
        'Protocol_cboTSAPIServer
        Me.Protocol_cboTSAPIServer.Location = New System.Drawing.Point(168, 77)
        Me.Protocol_cboTSAPIServer.Name = "Protocol_cboTSAPIServer"
        Me.Protocol_cboTSAPIServer.FormattingEnabled = True
        Me.Protocol_cboTSAPIServer.Size = New System.Drawing.Size(220, 21)
        'Protocol_lblDevice
        Me.Protocol_lblDevice.Location = New System.Drawing.Point(10, 104)
        Me.Protocol_lblDevice.Name = "Protocol_lblDevice"
        Me.Protocol_lblDevice.Size = New System.Drawing.Size(150, 20)
        'Protocol_cboDevice
        Me.Protocol_cboDevice.Location = New System.Drawing.Point(168, 104)
        Me.Protocol_cboDevice.Name = "Protocol_cboDevice"
        Me.Protocol_cboDevice.FormattingEnabled = True
        Me.Protocol_cboDevice.Size = New System.Drawing.Size(220, 21)
        'Protocol_cmdDeviceChange
        Me.Protocol_cmdDeviceChange.Location = New System.Drawing.Point(396, 104)
        Me.Protocol_cmdDeviceChange.Name = "Protocol_cmdDeviceChange"
        Me.Protocol_cmdDeviceChange.UseVisualStyleBackColor = True
        Me.Protocol_cmdDeviceChange.Size = New System.Drawing.Size(110, 23)
        'Protocol_lblEnterDevice
        Me.Protocol_lblEnterDevice.Location = New System.Drawing.Point(168, 133)
        Me.Protocol_lblEnterDevice.Name = "Protocol_lblEnterDevice"
        Me.Protocol_lblEnterDevice.Size = New System.Drawing.Size(250, 34)
        'Protocol_chkAutorestart
        Me.Protocol_chkAutorestart.Location = New System.Drawing.Point(10, 173)
        Me.Protocol_chkAutorestart.Name = "Protocol_chkAutorestart"
        Me.Protocol_chkAutorestart.Size = New System.Drawing.Size(330, 22)
        'Panel_H323
        Me.Panel_H323.Controls.Add(Me.H323_grpGatekeeper)
        Me.Panel_H323.Controls.Add(Me.Video_grpAudio)
        Me.Panel_H323.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_H323.Name = "Panel_H323"
        Me.Panel_H323.AutoScroll = True
        Me.Panel_H323.Size = New System.Drawing.Size(542, 237)
        'H323_grpGatekeeper
        Me.H323_grpGatekeeper.Controls.Add(Me.H323_lblGatekeeper)
        Me.H323_grpGatekeeper.Controls.Add(Me.H323_txtGatekeeper)
        Me.H323_grpGatekeeper.Controls.Add(Me.H323_lblPassword)
        Me.H323_grpGatekeeper.Controls.Add(Me.H323_txtPassword)
        Me.H323_grpGatekeeper.Location = New System.Drawing.Point(10, 44)
        Me.H323_grpGatekeeper.Anchor = TopLeftRight
        Me.H323_grpGatekeeper.Name = "H323_grpGatekeeper"
        Me.H323_grpGatekeeper.TabStop = False
        Me.H323_grpGatekeeper.Size = New System.Drawing.Size(520, 76)
        'H323_lblGatekeeper
        Me.H323_lblGatekeeper.Location = New System.Drawing.Point(10, 20)
        Me.H323_lblGatekeeper.Name = "H323_lblGatekeeper"
        Me.H323_lblGatekeeper.Size = New System.Drawing.Size(150, 20)
        'H323_txtGatekeeper
        Me.H323_txtGatekeeper.Location = New System.Drawing.Point(168, 20)
        Me.H323_txtGatekeeper.Name = "H323_txtGatekeeper"
        Me.H323_txtGatekeeper.Size = New System.Drawing.Size(220, 20)
        'H323_lblPassword
        Me.H323_lblPassword.Location = New System.Drawing.Point(10, 46)
        Me.H323_lblPassword.Name = "H323_lblPassword"
        Me.H323_lblPassword.Size = New System.Drawing.Size(150, 20)
        'H323_txtPassword
        Me.H323_txtPassword.Location = New System.Drawing.Point(168, 46)
        Me.H323_txtPassword.Name = "H323_txtPassword"
        Me.H323_txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.H323_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'Video_grpAudio
        Me.Video_grpAudio.Controls.Add(Me.H323_lblAudioIn)
        Me.Video_grpAudio.Controls.Add(Me.H323_cboAudioIn)
        Me.Video_grpAudio.Controls.Add(Me.H323_lblAudioOut)
        Me.Video_grpAudio.Controls.Add(Me.H323_cboAudioOut)
        Me.Video_grpAudio.Controls.Add(Me.H323_lblVideoIn)
        Me.Video_grpAudio.Controls.Add(Me.H323_cboVideoIn)
        Me.Video_grpAudio.Location = New System.Drawing.Point(10, 126)
        Me.Video_grpAudio.Anchor = TopLeftRight
        Me.Video_grpAudio.Name = "Video_grpAudio"
        Me.Video_grpAudio.TabStop = False
        Me.Video_grpAudio.Size = New System.Drawing.Size(520, 105)
        'H323_lblAudioIn
        Me.H323_lblAudioIn.Location = New System.Drawing.Point(10, 20)
        Me.H323_lblAudioIn.Name = "H323_lblAudioIn"
        Me.H323_lblAudioIn.Size = New System.Drawing.Size(150, 20)
        'H323_cboAudioIn
        Me.H323_cboAudioIn.Location = New System.Drawing.Point(168, 20)
        Me.H323_cboAudioIn.Name = "H323_cboAudioIn"
        Me.H323_cboAudioIn.FormattingEnabled = True
        Me.H323_cboAudioIn.Size = New System.Drawing.Size(220, 21)
        'H323_lblAudioOut
        Me.H323_lblAudioOut.Location = New System.Drawing.Point(10, 47)
        Me.H323_lblAudioOut.Name = "H323_lblAudioOut"
        Me.H323_lblAudioOut.Size = New System.Drawing.Size(150, 20)
        'H323_cboAudioOut
        Me.H323_cboAudioOut.Location = New System.Drawing.Point(168, 47)
        Me.H323_cboAudioOut.Name = "H323_cboAudioOut"
        Me.H323_cboAudioOut.FormattingEnabled = True
        Me.H323_cboAudioOut.Size = New System.Drawing.Size(220, 21)
        'H323_lblVideoIn
        Me.H323_lblVideoIn.Location = New System.Drawing.Point(10, 74)
        Me.H323_lblVideoIn.Name = "H323_lblVideoIn"
        Me.H323_lblVideoIn.Size = New System.Drawing.Size(150, 20)
        'H323_cboVideoIn
        Me.H323_cboVideoIn.Location = New System.Drawing.Point(168, 74)
        Me.H323_cboVideoIn.Name = "H323_cboVideoIn"
        Me.H323_cboVideoIn.FormattingEnabled = True
        Me.H323_cboVideoIn.Size = New System.Drawing.Size(220, 21)
        'Panel_SIP
        Me.Panel_SIP.Controls.Add(Me.SIP_grpServer)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpLogon)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpAudioVideoDevice)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpCodec)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpQuality)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpSecurity)
        Me.Panel_SIP.Controls.Add(Me.SIP_grpAudioVideo)
        Me.Panel_SIP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_SIP.Name = "Panel_SIP"
        Me.Panel_SIP.AutoScroll = True
        Me.Panel_SIP.Size = New System.Drawing.Size(542, 610)
        'SIP_grpServer
        Me.SIP_grpServer.Controls.Add(Me.SIP_lblRegistrar)
        Me.SIP_grpServer.Controls.Add(Me.SIP_txtRegistrar)
        Me.SIP_grpServer.Controls.Add(Me.SIP_chkProxyRegistrar)
        Me.SIP_grpServer.Controls.Add(Me.SIP_lblProxy)
        Me.SIP_grpServer.Controls.Add(Me.SIP_txtProxy)
        Me.SIP_grpServer.Location = New System.Drawing.Point(10, 44)
        Me.SIP_grpServer.Anchor = TopLeftRight
        Me.SIP_grpServer.Name = "SIP_grpServer"
        Me.SIP_grpServer.TabStop = False
        Me.SIP_grpServer.Size = New System.Drawing.Size(520, 104)
        'SIP_lblRegistrar
        Me.SIP_lblRegistrar.Location = New System.Drawing.Point(10, 20)
        Me.SIP_lblRegistrar.Name = "SIP_lblRegistrar"
        Me.SIP_lblRegistrar.Size = New System.Drawing.Size(150, 20)
        'SIP_txtRegistrar
        Me.SIP_txtRegistrar.Location = New System.Drawing.Point(168, 20)
        Me.SIP_txtRegistrar.Name = "SIP_txtRegistrar"
        Me.SIP_txtRegistrar.Size = New System.Drawing.Size(220, 20)
        'SIP_chkProxyRegistrar
        Me.SIP_chkProxyRegistrar.Location = New System.Drawing.Point(10, 46)
        Me.SIP_chkProxyRegistrar.Name = "SIP_chkProxyRegistrar"
        Me.SIP_chkProxyRegistrar.Size = New System.Drawing.Size(330, 22)
        'SIP_lblProxy
        Me.SIP_lblProxy.Location = New System.Drawing.Point(10, 74)
        Me.SIP_lblProxy.Name = "SIP_lblProxy"
        Me.SIP_lblProxy.Size = New System.Drawing.Size(150, 20)
        'SIP_txtProxy
        Me.SIP_txtProxy.Location = New System.Drawing.Point(168, 74)
        Me.SIP_txtProxy.Name = "SIP_txtProxy"
        Me.SIP_txtProxy.Size = New System.Drawing.Size(220, 20)
        'SIP_grpLogon
        Me.SIP_grpLogon.Controls.Add(Me.SIP_lblPassword)
        Me.SIP_grpLogon.Controls.Add(Me.SIP_txtPassword)
        Me.SIP_grpLogon.Location = New System.Drawing.Point(10, 154)
        Me.SIP_grpLogon.Anchor = TopLeftRight
        Me.SIP_grpLogon.Name = "SIP_grpLogon"
        Me.SIP_grpLogon.TabStop = False
        Me.SIP_grpLogon.Size = New System.Drawing.Size(520, 50)
        'SIP_lblPassword
        Me.SIP_lblPassword.Location = New System.Drawing.Point(10, 20)
        Me.SIP_lblPassword.Name = "SIP_lblPassword"
        Me.SIP_lblPassword.Size = New System.Drawing.Size(150, 20)
        'SIP_txtPassword
        Me.SIP_txtPassword.Location = New System.Drawing.Point(168, 20)
        Me.SIP_txtPassword.Name = "SIP_txtPassword"
        Me.SIP_txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.SIP_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        'SIP_grpAudioVideoDevice
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_lblAudioIn)
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_cboAudioIn)
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_lblAudioOut)
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_cboAudioOut)
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_lblVideoIn)
        Me.SIP_grpAudioVideoDevice.Controls.Add(Me.SIP_cboVideoIn)
        Me.SIP_grpAudioVideoDevice.Location = New System.Drawing.Point(10, 210)
        Me.SIP_grpAudioVideoDevice.Anchor = TopLeftRight
        Me.SIP_grpAudioVideoDevice.Name = "SIP_grpAudioVideoDevice"
        Me.SIP_grpAudioVideoDevice.TabStop = False
        Me.SIP_grpAudioVideoDevice.Size = New System.Drawing.Size(520, 105)
        'SIP_lblAudioIn
        Me.SIP_lblAudioIn.Location = New System.Drawing.Point(10, 20)
        Me.SIP_lblAudioIn.Name = "SIP_lblAudioIn"
        Me.SIP_lblAudioIn.Size = New System.Drawing.Size(150, 20)
        'SIP_cboAudioIn
        Me.SIP_cboAudioIn.Location = New System.Drawing.Point(168, 20)
        Me.SIP_cboAudioIn.Name = "SIP_cboAudioIn"
        Me.SIP_cboAudioIn.FormattingEnabled = True
        Me.SIP_cboAudioIn.Size = New System.Drawing.Size(220, 21)
        'SIP_lblAudioOut
        Me.SIP_lblAudioOut.Location = New System.Drawing.Point(10, 47)
        Me.SIP_lblAudioOut.Name = "SIP_lblAudioOut"
        Me.SIP_lblAudioOut.Size = New System.Drawing.Size(150, 20)
        'SIP_cboAudioOut
        Me.SIP_cboAudioOut.Location = New System.Drawing.Point(168, 47)
        Me.SIP_cboAudioOut.Name = "SIP_cboAudioOut"
        Me.SIP_cboAudioOut.FormattingEnabled = True
        Me.SIP_cboAudioOut.Size = New System.Drawing.Size(220, 21)
        'SIP_lblVideoIn
        Me.SIP_lblVideoIn.Location = New System.Drawing.Point(10, 74)
        Me.SIP_lblVideoIn.Name = "SIP_lblVideoIn"
        Me.SIP_lblVideoIn.Size = New System.Drawing.Size(150, 20)
        'SIP_cboVideoIn
        Me.SIP_cboVideoIn.Location = New System.Drawing.Point(168, 74)
        Me.SIP_cboVideoIn.Name = "SIP_cboVideoIn"
        Me.SIP_cboVideoIn.FormattingEnabled = True
        Me.SIP_cboVideoIn.Size = New System.Drawing.Size(220, 21)
        'SIP_grpCodec
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecG711a)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecG711u)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecG723_1)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecG729)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecGSM610)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodeciLBC)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecH263)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecH263_1998)
        Me.SIP_grpCodec.Controls.Add(Me.SIP_chkCodecH264)
        Me.SIP_grpCodec.Location = New System.Drawing.Point(10, 321)
        Me.SIP_grpCodec.Anchor = TopLeftRight
        Me.SIP_grpCodec.Name = "SIP_grpCodec"
        Me.SIP_grpCodec.TabStop = False
        Me.SIP_grpCodec.Size = New System.Drawing.Size(520, 108)
        'SIP_chkCodecG711a
        Me.SIP_chkCodecG711a.Location = New System.Drawing.Point(10, 20)
        Me.SIP_chkCodecG711a.Name = "SIP_chkCodecG711a"
        Me.SIP_chkCodecG711a.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecG711a.Text = "G.711 aLaw"
        'SIP_chkCodecG711u
        Me.SIP_chkCodecG711u.Location = New System.Drawing.Point(178, 20)
        Me.SIP_chkCodecG711u.Name = "SIP_chkCodecG711u"
        Me.SIP_chkCodecG711u.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecG711u.Text = "G.711 uLaw"
        'SIP_chkCodecG723_1
        Me.SIP_chkCodecG723_1.Location = New System.Drawing.Point(346, 20)
        Me.SIP_chkCodecG723_1.Name = "SIP_chkCodecG723_1"
        Me.SIP_chkCodecG723_1.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecG723_1.Text = "G.723.1"
        'SIP_chkCodecG729
        Me.SIP_chkCodecG729.Location = New System.Drawing.Point(10, 48)
        Me.SIP_chkCodecG729.Name = "SIP_chkCodecG729"
        Me.SIP_chkCodecG729.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecG729.Text = "G.729"
        'SIP_chkCodecGSM610
        Me.SIP_chkCodecGSM610.Location = New System.Drawing.Point(178, 48)
        Me.SIP_chkCodecGSM610.Name = "SIP_chkCodecGSM610"
        Me.SIP_chkCodecGSM610.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecGSM610.Text = "GSM 6.10"
        'SIP_chkCodeciLBC
        Me.SIP_chkCodeciLBC.Location = New System.Drawing.Point(346, 48)
        Me.SIP_chkCodeciLBC.Name = "SIP_chkCodeciLBC"
        Me.SIP_chkCodeciLBC.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodeciLBC.Text = "iLBC"
        'SIP_chkCodecH263
        Me.SIP_chkCodecH263.Location = New System.Drawing.Point(10, 76)
        Me.SIP_chkCodecH263.Name = "SIP_chkCodecH263"
        Me.SIP_chkCodecH263.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecH263.Text = "H.263"
        'SIP_chkCodecH263_1998
        Me.SIP_chkCodecH263_1998.Location = New System.Drawing.Point(178, 76)
        Me.SIP_chkCodecH263_1998.Name = "SIP_chkCodecH263_1998"
        Me.SIP_chkCodecH263_1998.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecH263_1998.Text = "H.263 (1998)"
        'SIP_chkCodecH264
        Me.SIP_chkCodecH264.Location = New System.Drawing.Point(346, 76)
        Me.SIP_chkCodecH264.Name = "SIP_chkCodecH264"
        Me.SIP_chkCodecH264.Size = New System.Drawing.Size(160, 22)
        Me.SIP_chkCodecH264.Text = "H.264"
        'SIP_grpQuality
        Me.SIP_grpQuality.Controls.Add(Me.SIP_chkQualityAEC)
        Me.SIP_grpQuality.Controls.Add(Me.SIP_chkQualityVAD)
        Me.SIP_grpQuality.Controls.Add(Me.SIP_chkQualityCNG)
        Me.SIP_grpQuality.Controls.Add(Me.SIP_chkQualityAGC)
        Me.SIP_grpQuality.Location = New System.Drawing.Point(10, 435)
        Me.SIP_grpQuality.Anchor = TopLeftRight
        Me.SIP_grpQuality.Name = "SIP_grpQuality"
        Me.SIP_grpQuality.TabStop = False
        Me.SIP_grpQuality.Size = New System.Drawing.Size(520, 52)
        'SIP_chkQualityAEC
        Me.SIP_chkQualityAEC.Location = New System.Drawing.Point(10, 20)
        Me.SIP_chkQualityAEC.Name = "SIP_chkQualityAEC"
        Me.SIP_chkQualityAEC.Size = New System.Drawing.Size(100, 22)
        Me.SIP_chkQualityAEC.Text = "AEC"
        'SIP_chkQualityVAD
        Me.SIP_chkQualityVAD.Location = New System.Drawing.Point(118, 20)
        Me.SIP_chkQualityVAD.Name = "SIP_chkQualityVAD"
        Me.SIP_chkQualityVAD.Size = New System.Drawing.Size(100, 22)
        Me.SIP_chkQualityVAD.Text = "VAD"
        'SIP_chkQualityCNG
        Me.SIP_chkQualityCNG.Location = New System.Drawing.Point(226, 20)
        Me.SIP_chkQualityCNG.Name = "SIP_chkQualityCNG"
        Me.SIP_chkQualityCNG.Size = New System.Drawing.Size(100, 22)
        Me.SIP_chkQualityCNG.Text = "CNG"
        'SIP_chkQualityAGC
        Me.SIP_chkQualityAGC.Location = New System.Drawing.Point(334, 20)
        Me.SIP_chkQualityAGC.Name = "SIP_chkQualityAGC"
        Me.SIP_chkQualityAGC.Size = New System.Drawing.Size(100, 22)
        Me.SIP_chkQualityAGC.Text = "AGC"
        'SIP_grpSecurity
        Me.SIP_grpSecurity.Controls.Add(Me.SIP_chkTLG)
        Me.SIP_grpSecurity.Location = New System.Drawing.Point(10, 493)
        Me.SIP_grpSecurity.Anchor = TopLeftRight
        Me.SIP_grpSecurity.Name = "SIP_grpSecurity"
        Me.SIP_grpSecurity.TabStop = False
        Me.SIP_grpSecurity.Size = New System.Drawing.Size(520, 52)
        'SIP_chkTLG
        Me.SIP_chkTLG.Location = New System.Drawing.Point(10, 20)
        Me.SIP_chkTLG.Name = "SIP_chkTLG"
        Me.SIP_chkTLG.Size = New System.Drawing.Size(330, 22)
        'SIP_grpAudioVideo
        Me.SIP_grpAudioVideo.Controls.Add(Me.SIP_cmdTuning)
        Me.SIP_grpAudioVideo.Location = New System.Drawing.Point(10, 551)
        Me.SIP_grpAudioVideo.Anchor = TopLeftRight
        Me.SIP_grpAudioVideo.Name = "SIP_grpAudioVideo"
        Me.SIP_grpAudioVideo.TabStop = False
        Me.SIP_grpAudioVideo.Size = New System.Drawing.Size(520, 53)
        'SIP_cmdTuning
        Me.SIP_cmdTuning.Location = New System.Drawing.Point(10, 20)
        Me.SIP_cmdTuning.Name = "SIP_cmdTuning"
        Me.SIP_cmdTuning.UseVisualStyleBackColor = True
        Me.SIP_cmdTuning.Size = New System.Drawing.Size(110, 23)
        'Panel_Update
        Me.Panel_Update.Controls.Add(Me.Update_grpUpdate)
        Me.Panel_Update.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Update.Name = "Panel_Update"
        Me.Panel_Update.AutoScroll = True
        Me.Panel_Update.Size = New System.Drawing.Size(542, 213)
        'Update_grpUpdate
        Me.Update_grpUpdate.Controls.Add(Me.Update_chkOn)
        Me.Update_grpUpdate.Controls.Add(Me.Update_radMode0)
        Me.Update_grpUpdate.Controls.Add(Me.Update_radMode1)
        Me.Update_grpUpdate.Controls.Add(Me.Update_cmdUpdateNow)
        Me.Update_grpUpdate.Controls.Add(Me.Update_cmdDownloadNow)
        Me.Update_grpUpdate.Controls.Add(Me.Update_lblImageUpToDate)
        Me.Update_grpUpdate.Controls.Add(Me.Update_lblUpToDate)
        Me.Update_grpUpdate.Location = New System.Drawing.Point(10, 44)
        Me.Update_grpUpdate.Anchor = TopLeftRight
        Me.Update_grpUpdate.Name = "Update_grpUpdate"
        Me.Update_grpUpdate.TabStop = False
        Me.Update_grpUpdate.Size = New System.Drawing.Size(520, 163)
        'Update_chkOn
        Me.Update_chkOn.Location = New System.Drawing.Point(10, 20)
        Me.Update_chkOn.Name = "Update_chkOn"
        Me.Update_chkOn.Size = New System.Drawing.Size(330, 22)
        'Update_radMode0
        Me.Update_radMode0.Location = New System.Drawing.Point(10, 48)
        Me.Update_radMode0.Name = "Update_radMode0"
        Me.Update_radMode0.Size = New System.Drawing.Size(330, 22)
        'Update_radMode1
        Me.Update_radMode1.Location = New System.Drawing.Point(10, 76)
        Me.Update_radMode1.Name = "Update_radMode1"
        Me.Update_radMode1.Size = New System.Drawing.Size(330, 22)
        'Update_cmdUpdateNow
        Me.Update_cmdUpdateNow.Location = New System.Drawing.Point(10, 104)
        Me.Update_cmdUpdateNow.Name = "Update_cmdUpdateNow"
        Me.Update_cmdUpdateNow.UseVisualStyleBackColor = True
        Me.Update_cmdUpdateNow.Size = New System.Drawing.Size(110, 23)
        'Update_cmdDownloadNow
        Me.Update_cmdDownloadNow.Location = New System.Drawing.Point(128, 104)
        Me.Update_cmdDownloadNow.Name = "Update_cmdDownloadNow"
        Me.Update_cmdDownloadNow.UseVisualStyleBackColor = True
        Me.Update_cmdDownloadNow.Size = New System.Drawing.Size(180, 23)
        'Update_lblImageUpToDate
        Me.Update_lblImageUpToDate.Location = New System.Drawing.Point(10, 133)
        Me.Update_lblImageUpToDate.Name = "Update_lblImageUpToDate"
        Me.Update_lblImageUpToDate.Size = New System.Drawing.Size(20, 20)
        Me.Update_lblImageUpToDate.Text = ""
        Me.Update_lblImageUpToDate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Update_lblUpToDate
        Me.Update_lblUpToDate.Location = New System.Drawing.Point(38, 133)
        Me.Update_lblUpToDate.Name = "Update_lblUpToDate"
        Me.Update_lblUpToDate.Size = New System.Drawing.Size(450, 20)
        Me.Update_lblUpToDate.Text = ""
        'Panel_Bottom
        Me.Panel_Bottom.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Bottom.Location = New System.Drawing.Point(0, 560)
        Me.Panel_Bottom.Name = "Panel_Bottom"
        Me.Panel_Bottom.Size = New System.Drawing.Size(800, 40)
        'TableLayoutPanel1
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(634, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(160, 29)
        'OK_Button
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(72, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        'Cancel_Button
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(72, 23)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        'Profile_ContextMenuStrip
        Me.Profile_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewProfileToolStripMenuItem, Me.CopyProfileToolStripMenuItem, Me.ToolStripMenuItem1, Me.RemoveProfileToolStripMenuItem})
        Me.Profile_ContextMenuStrip.Name = "Profile_ContextMenuStrip"
        Me.Profile_ContextMenuStrip.Size = New System.Drawing.Size(200, 98)
        'AddNewProfileToolStripMenuItem
        Me.AddNewProfileToolStripMenuItem.Name = "AddNewProfileToolStripMenuItem"
        Me.AddNewProfileToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.AddNewProfileToolStripMenuItem.Text = "Add New Profile"
        'CopyProfileToolStripMenuItem
        Me.CopyProfileToolStripMenuItem.Name = "CopyProfileToolStripMenuItem"
        Me.CopyProfileToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.CopyProfileToolStripMenuItem.Text = "Copy Profile"
        'ToolStripMenuItem1
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(196, 6)
        'RemoveProfileToolStripMenuItem
        Me.RemoveProfileToolStripMenuItem.Name = "RemoveProfileToolStripMenuItem"
        Me.RemoveProfileToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RemoveProfileToolStripMenuItem.Text = "Remove Profile"
        'Profile_ContextMenuStripCopy
        Me.Profile_ContextMenuStripCopy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripMenuItem2, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator2, Me.SelectToolStripMenuItem})
        Me.Profile_ContextMenuStripCopy.Name = "Profile_ContextMenuStripCopy"
        Me.Profile_ContextMenuStripCopy.Size = New System.Drawing.Size(200, 98)
        'CopyToolStripMenuItem
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        'PasteToolStripMenuItem
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        'ToolStripMenuItem2
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(196, 6)
        'DeleteToolStripMenuItem
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(196, 6)
        'SelectToolStripMenuItem
        Me.SelectToolStripMenuItem.Name = "SelectToolStripMenuItem"
        Me.SelectToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SelectToolStripMenuItem.Text = "Select"
        'Phonebook_ContextMenuStrip
        Me.Phonebook_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddPhonebookToolStripMenuItem, Me.ToolStripSeparator1, Me.RemovePhonebookToolStripMenuItem})
        Me.Phonebook_ContextMenuStrip.Name = "Phonebook_ContextMenuStrip"
        Me.Phonebook_ContextMenuStrip.Size = New System.Drawing.Size(200, 98)
        'AddPhonebookToolStripMenuItem
        Me.AddPhonebookToolStripMenuItem.Name = "AddPhonebookToolStripMenuItem"
        Me.AddPhonebookToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.AddPhonebookToolStripMenuItem.Text = "Add Phonebook"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(196, 6)
        'RemovePhonebookToolStripMenuItem
        Me.RemovePhonebookToolStripMenuItem.Name = "RemovePhonebookToolStripMenuItem"
        Me.RemovePhonebookToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RemovePhonebookToolStripMenuItem.Text = "Remove Phonebook"
        'Header_Name
        Me.Header_Name.Text = "Name"
        Me.Header_Name.Width = 250
        'Header_Name_Book
        Me.Header_Name_Book.Text = "Name"
        Me.Header_Name_Book.Width = 250
        'ColumnName
        Me.ColumnName.Text = "Name"
        Me.ColumnName.Width = 250
        'ColumnHeader1
        Me.ColumnHeader1.Text = "State"
        Me.ColumnHeader1.Width = 200
        'Column1
        Me.Column1.HeaderText = "Base"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 150
        'Column2
        Me.Column2.HeaderText = "Target"
        Me.Column2.Name = "Column2"
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.Width = 200
        'Position
        Me.Position.HeaderText = "Position"
        Me.Position.Name = "Position"
        Me.Position.ReadOnly = True
        Me.Position.Width = 60
        'PredefinedInfo
        Me.PredefinedInfo.HeaderText = "Predefined info"
        Me.PredefinedInfo.Name = "PredefinedInfo"
        Me.PredefinedInfo.Width = 250
        'DateTimeFormat
        Me.DateTimeFormat.HeaderText = "Info text"
        Me.DateTimeFormat.Name = "DateTimeFormat"
        Me.DateTimeFormat.Width = 150
        'BuddyGeneralCol1
        Me.BuddyGeneralCol1.HeaderText = ""
        Me.BuddyGeneralCol1.Name = "BuddyGeneralCol1"
        Me.BuddyGeneralCol1.Width = 22
        'BuddyGeneralCol2
        Me.BuddyGeneralCol2.HeaderText = ""
        Me.BuddyGeneralCol2.Name = "BuddyGeneralCol2"
        Me.BuddyGeneralCol2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        'Col1
        Me.Col1.HeaderText = ""
        Me.Col1.Name = "Col1"
        Me.Col1.Width = 22
        'Col2
        Me.Col2.HeaderText = ""
        Me.Col2.Name = "Col2"
        Me.Col2.Width = 36
        'Col3
        Me.Col3.HeaderText = ""
        Me.Col3.Name = "Col3"
        Me.Col3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        'OpenFileDialogIcon
        Me.OpenFileDialogIcon.FileName = ""
        'OpenFileDialogAudio
        Me.OpenFileDialogAudio.FileName = ""
        'OpenFileDialogPhonebook
        Me.OpenFileDialogPhonebook.FileName = ""
        'OpenFileDialogPowerDialer
        Me.OpenFileDialogPowerDialer.FileName = ""
        'ImageListFlags
        Me.ImageListFlags.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListFlags.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListFlags.TransparentColor = System.Drawing.Color.Transparent
        'PropertiesForm
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel_Bottom)
        Me.MinimizeBox = False
        Me.Name = "PropertiesForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        Me.ResumeLayout(False)

    End Sub
End Class
