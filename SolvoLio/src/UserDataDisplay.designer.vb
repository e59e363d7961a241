Partial Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserDataDisplay))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripAttribute = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndefinedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BusinessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MobileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FaxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InternToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CallerItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalledItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LastRedirectionItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBoxDefaultIcon = New System.Windows.Forms.PictureBox()
        Me.ContextMenuAddToPhonebook = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuDuplicateData = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageListMSOutlook32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStripDeletePicture = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuItem_AddPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuItem_AddPictureHTTP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuItem_DeletePicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCustomerID = New System.Windows.Forms.Label()
        Me.CustomPanel1 = New CustomPanelControl.CustomPanel()
        Me.ToolStrip1 = New SolvoLio.clsToolStripEx()
        Me.OLContacts = New System.Windows.Forms.ToolStripButton()
        Me.OLCalendar = New System.Windows.Forms.ToolStripButton()
        Me.Info = New System.Windows.Forms.ToolStripButton()
        Me.MoreData = New System.Windows.Forms.ToolStripButton()
        Me.Map = New System.Windows.Forms.ToolStripButton()
        Me.OpenInPhonebook = New System.Windows.Forms.ToolStripButton()
        Me.AddToPhonebook = New System.Windows.Forms.ToolStripDropDownButton()
        Me.llblEmail = New System.Windows.Forms.LinkLabel()
        Me.llblPhone2 = New System.Windows.Forms.LinkLabel()
        Me.cboServer = New System.Windows.Forms.ComboBox()
        Me.llblPhone = New System.Windows.Forms.LinkLabel()
        Me.lblOptions = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.cmdAttribute = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cboPhone = New System.Windows.Forms.ComboBox()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.llUser = New System.Windows.Forms.LinkLabel()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.CustomPanel2 = New CustomPanelControl.CustomPanel()
        Me.lblDetailName = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.picFlag = New System.Windows.Forms.PictureBox()
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripSwitch = New SolvoLio.clsToolStripEx()
        Me.TSButtonGeneral = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonAddress = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDetail = New SolvoLio.clsToolStripEx()
        Me.ToolStripButtonPlusMinus = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDetail = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonOpenPhonebook = New System.Windows.Forms.ToolStripButton()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripAttribute.SuspendLayout()
        CType(Me.PictureBoxDefaultIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDeletePicture.SuspendLayout()
        Me.CustomPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.CustomPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripSwitch.SuspendLayout()
        Me.ToolStripDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Location = New System.Drawing.Point(283, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(104, 117)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'ContextMenuStripAttribute
        '
        Me.ContextMenuStripAttribute.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndefinedToolStripMenuItem, Me.BusinessToolStripMenuItem, Me.MobileToolStripMenuItem, Me.HomeToolStripMenuItem, Me.FaxToolStripMenuItem, Me.InternToolStripMenuItem, Me.QueueToolStripMenuItem})
        Me.ContextMenuStripAttribute.Name = "ContextMenuStripAttribute"
        Me.ContextMenuStripAttribute.Size = New System.Drawing.Size(133, 158)
        '
        'UndefinedToolStripMenuItem
        '
        Me.UndefinedToolStripMenuItem.Name = "UndefinedToolStripMenuItem"
        Me.UndefinedToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.UndefinedToolStripMenuItem.Text = " Unknown"
        '
        'BusinessToolStripMenuItem
        '
        Me.BusinessToolStripMenuItem.Name = "BusinessToolStripMenuItem"
        Me.BusinessToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.BusinessToolStripMenuItem.Text = "Business"
        '
        'MobileToolStripMenuItem
        '
        Me.MobileToolStripMenuItem.Name = "MobileToolStripMenuItem"
        Me.MobileToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.MobileToolStripMenuItem.Text = "Mobile"
        '
        'HomeToolStripMenuItem
        '
        Me.HomeToolStripMenuItem.Name = "HomeToolStripMenuItem"
        Me.HomeToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.HomeToolStripMenuItem.Text = "Home"
        '
        'FaxToolStripMenuItem
        '
        Me.FaxToolStripMenuItem.Name = "FaxToolStripMenuItem"
        Me.FaxToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.FaxToolStripMenuItem.Text = "Fax"
        '
        'InternToolStripMenuItem
        '
        Me.InternToolStripMenuItem.Name = "InternToolStripMenuItem"
        Me.InternToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.InternToolStripMenuItem.Text = "Intern "
        '
        'QueueToolStripMenuItem
        '
        Me.QueueToolStripMenuItem.Name = "QueueToolStripMenuItem"
        Me.QueueToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.QueueToolStripMenuItem.Text = "Queue"
        '
        'CallerItem
        '
        Me.CallerItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CallerItem.Enabled = False
        Me.CallerItem.Name = "CallerItem"
        Me.CallerItem.Size = New System.Drawing.Size(162, 22)
        Me.CallerItem.Text = "Caller"
        Me.CallerItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'CalledItem
        '
        Me.CalledItem.BackColor = System.Drawing.Color.Transparent
        Me.CalledItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CalledItem.Enabled = False
        Me.CalledItem.Name = "CalledItem"
        Me.CalledItem.Size = New System.Drawing.Size(162, 22)
        Me.CalledItem.Text = "Called"
        Me.CalledItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'LastRedirectionItem
        '
        Me.LastRedirectionItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LastRedirectionItem.Enabled = False
        Me.LastRedirectionItem.Name = "LastRedirectionItem"
        Me.LastRedirectionItem.Size = New System.Drawing.Size(162, 22)
        Me.LastRedirectionItem.Text = "Last Redirection"
        Me.LastRedirectionItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'PictureBoxDefaultIcon
        '
        Me.PictureBoxDefaultIcon.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxDefaultIcon.Location = New System.Drawing.Point(289, 3)
        Me.PictureBoxDefaultIcon.Name = "PictureBoxDefaultIcon"
        Me.PictureBoxDefaultIcon.Size = New System.Drawing.Size(45, 46)
        Me.PictureBoxDefaultIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxDefaultIcon.TabIndex = 12
        Me.PictureBoxDefaultIcon.TabStop = False
        '
        'ContextMenuAddToPhonebook
        '
        Me.ContextMenuAddToPhonebook.Name = "ContextMenuAddToPhonebook"
        Me.ContextMenuAddToPhonebook.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuDuplicateData
        '
        Me.ContextMenuDuplicateData.Name = "ContextMenuDuplicateData"
        Me.ContextMenuDuplicateData.Size = New System.Drawing.Size(61, 4)
        '
        'ImageListMSOutlook32
        '
        Me.ImageListMSOutlook32.ImageStream = CType(resources.GetObject("ImageListMSOutlook32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMSOutlook32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMSOutlook32.Images.SetKeyName(0, "CONTACT")
        Me.ImageListMSOutlook32.Images.SetKeyName(1, "EMAIL")
        Me.ImageListMSOutlook32.Images.SetKeyName(2, "CALENDARXXXX")
        Me.ImageListMSOutlook32.Images.SetKeyName(3, "MAP")
        Me.ImageListMSOutlook32.Images.SetKeyName(4, "CALENDAR")
        Me.ImageListMSOutlook32.Images.SetKeyName(5, "INFO")
        '
        'ContextMenuStripDeletePicture
        '
        Me.ContextMenuStripDeletePicture.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuItem_AddPicture, Me.ContextMenuItem_AddPictureHTTP, Me.ContextMenuItem_DeletePicture})
        Me.ContextMenuStripDeletePicture.Name = "ContextMenuStripDeletePicture"
        Me.ContextMenuStripDeletePicture.Size = New System.Drawing.Size(130, 70)
        '
        'ContextMenuItem_AddPicture
        '
        Me.ContextMenuItem_AddPicture.Name = "ContextMenuItem_AddPicture"
        Me.ContextMenuItem_AddPicture.Size = New System.Drawing.Size(129, 22)
        Me.ContextMenuItem_AddPicture.Text = "Add"
        '
        'ContextMenuItem_AddPictureHTTP
        '
        Me.ContextMenuItem_AddPictureHTTP.Name = "ContextMenuItem_AddPictureHTTP"
        Me.ContextMenuItem_AddPictureHTTP.Size = New System.Drawing.Size(129, 22)
        Me.ContextMenuItem_AddPictureHTTP.Text = "AddHTTP"
        '
        'ContextMenuItem_DeletePicture
        '
        Me.ContextMenuItem_DeletePicture.Name = "ContextMenuItem_DeletePicture"
        Me.ContextMenuItem_DeletePicture.Size = New System.Drawing.Size(129, 22)
        Me.ContextMenuItem_DeletePicture.Text = "Delete"
        '
        'lblCustomerID
        '
        Me.lblCustomerID.AutoSize = True
        Me.lblCustomerID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomerID.Location = New System.Drawing.Point(171, 0)
        Me.lblCustomerID.Name = "lblCustomerID"
        Me.lblCustomerID.Size = New System.Drawing.Size(0, 16)
        Me.lblCustomerID.TabIndex = 15
        Me.lblCustomerID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CustomPanel1
        '
        Me.CustomPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CustomPanel1.BackColor = System.Drawing.Color.Transparent
        Me.CustomPanel1.BackColor2 = System.Drawing.Color.Transparent
        Me.CustomPanel1.BackColorClicked = System.Drawing.Color.Empty
        Me.CustomPanel1.BackColorClicked2 = System.Drawing.Color.Empty
        Me.CustomPanel1.BackColorHot = System.Drawing.Color.Empty
        Me.CustomPanel1.BackColorHot2 = System.Drawing.Color.Empty
        Me.CustomPanel1.BarHeight = 0
        Me.CustomPanel1.BorderColor = System.Drawing.Color.SteelBlue
        Me.CustomPanel1.BorderWidth = 3
        Me.CustomPanel1.Controls.Add(Me.ToolStrip1)
        Me.CustomPanel1.Controls.Add(Me.llblEmail)
        Me.CustomPanel1.Controls.Add(Me.llblPhone2)
        Me.CustomPanel1.Controls.Add(Me.cboServer)
        Me.CustomPanel1.Controls.Add(Me.llblPhone)
        Me.CustomPanel1.Controls.Add(Me.lblOptions)
        Me.CustomPanel1.Controls.Add(Me.lblServer)
        Me.CustomPanel1.Controls.Add(Me.cmdAttribute)
        Me.CustomPanel1.Controls.Add(Me.txtName)
        Me.CustomPanel1.Controls.Add(Me.cboPhone)
        Me.CustomPanel1.Controls.Add(Me.lblPhone)
        Me.CustomPanel1.Controls.Add(Me.txtEmail)
        Me.CustomPanel1.Controls.Add(Me.lblName)
        Me.CustomPanel1.Controls.Add(Me.llUser)
        Me.CustomPanel1.Controls.Add(Me.lblEmail)
        Me.CustomPanel1.Curvature = 5
        Me.CustomPanel1.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.CENTER
        Me.CustomPanel1.ForeGroundImageOffset = New System.Windows.Forms.Padding(0)
        Me.CustomPanel1.ForeGroundText = ""
        Me.CustomPanel1.ForeGroundTextAlignment = CustomPanelControl.CustomPanel.enumAlignment.CENTER
        Me.CustomPanel1.ForeGroundTextMaxSize = New System.Drawing.Size(0, 0)
        Me.CustomPanel1.GradientMode = CustomPanelControl.LinearGradientMode.Horizontal
        Me.CustomPanel1.HotAndClickColorEnabled = False
        Me.CustomPanel1.Location = New System.Drawing.Point(6, 20)
        Me.CustomPanel1.Name = "CustomPanel1"
        Me.CustomPanel1.Size = New System.Drawing.Size(277, 148)
        Me.CustomPanel1.TabIndex = 8
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OLContacts, Me.OLCalendar, Me.Info, Me.MoreData, Me.Map, Me.OpenInPhonebook, Me.AddToPhonebook})
        Me.ToolStrip1.Location = New System.Drawing.Point(59, 112)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 1, 20)
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(394, 58)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OLContacts
        '
        Me.OLContacts.AutoSize = False
        Me.OLContacts.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OLContacts.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OLContacts.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OLContacts.Name = "OLContacts"
        Me.OLContacts.Size = New System.Drawing.Size(35, 35)
        Me.OLContacts.Text = "MS Outlook Contact"
        '
        'OLCalendar
        '
        Me.OLCalendar.AutoSize = False
        Me.OLCalendar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OLCalendar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OLCalendar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OLCalendar.Name = "OLCalendar"
        Me.OLCalendar.Size = New System.Drawing.Size(32, 35)
        Me.OLCalendar.Text = "ToolStripButton1"
        '
        'Info
        '
        Me.Info.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Info.Image = CType(resources.GetObject("Info.Image"), System.Drawing.Image)
        Me.Info.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Info.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(23, 35)
        Me.Info.Text = "ToolStripButton2"
        '
        'MoreData
        '
        Me.MoreData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MoreData.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MoreData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MoreData.Name = "MoreData"
        Me.MoreData.Size = New System.Drawing.Size(23, 35)
        Me.MoreData.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.MoreData.Visible = False
        '
        'Map
        '
        Me.Map.AutoSize = False
        Me.Map.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Map.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Map.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Map.Name = "Map"
        Me.Map.Size = New System.Drawing.Size(35, 35)
        Me.Map.Text = "Map"
        Me.Map.Visible = False
        '
        'OpenInPhonebook
        '
        Me.OpenInPhonebook.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.OpenInPhonebook.Image = CType(resources.GetObject("OpenInPhonebook.Image"), System.Drawing.Image)
        Me.OpenInPhonebook.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenInPhonebook.Name = "OpenInPhonebook"
        Me.OpenInPhonebook.Size = New System.Drawing.Size(104, 35)
        Me.OpenInPhonebook.Text = "Open in Phonebook"
        Me.OpenInPhonebook.Visible = False
        '
        'AddToPhonebook
        '
        Me.AddToPhonebook.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AddToPhonebook.Image = CType(resources.GetObject("AddToPhonebook.Image"), System.Drawing.Image)
        Me.AddToPhonebook.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddToPhonebook.Name = "AddToPhonebook"
        Me.AddToPhonebook.Size = New System.Drawing.Size(108, 35)
        Me.AddToPhonebook.Text = "Add to phonebook"
        Me.AddToPhonebook.Visible = False
        '
        'llblEmail
        '
        Me.llblEmail.Location = New System.Drawing.Point(59, 82)
        Me.llblEmail.Name = "llblEmail"
        Me.llblEmail.Size = New System.Drawing.Size(211, 23)
        Me.llblEmail.TabIndex = 17
        '
        'llblPhone2
        '
        Me.llblPhone2.AutoSize = True
        Me.llblPhone2.Location = New System.Drawing.Point(50, 19)
        Me.llblPhone2.Name = "llblPhone2"
        Me.llblPhone2.Size = New System.Drawing.Size(0, 13)
        Me.llblPhone2.TabIndex = 19
        Me.llblPhone2.Visible = False
        '
        'cboServer
        '
        Me.cboServer.Enabled = False
        Me.cboServer.FormattingEnabled = True
        Me.cboServer.Location = New System.Drawing.Point(59, 55)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(162, 21)
        Me.cboServer.Sorted = True
        Me.cboServer.TabIndex = 3
        '
        'llblPhone
        '
        Me.llblPhone.AutoSize = True
        Me.llblPhone.Location = New System.Drawing.Point(59, 31)
        Me.llblPhone.Name = "llblPhone"
        Me.llblPhone.Size = New System.Drawing.Size(0, 13)
        Me.llblPhone.TabIndex = 18
        '
        'lblOptions
        '
        Me.lblOptions.Location = New System.Drawing.Point(3, 113)
        Me.lblOptions.Name = "lblOptions"
        Me.lblOptions.Size = New System.Drawing.Size(47, 13)
        Me.lblOptions.TabIndex = 10
        Me.lblOptions.Text = "Options:"
        Me.lblOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(3, 52)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(47, 24)
        Me.lblServer.TabIndex = 15
        Me.lblServer.Text = "Server:"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAttribute
        '
        Me.cmdAttribute.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdAttribute.FlatAppearance.BorderSize = 0
        Me.cmdAttribute.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAttribute.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttribute.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAttribute.Location = New System.Drawing.Point(224, 26)
        Me.cmdAttribute.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAttribute.Name = "cmdAttribute"
        Me.cmdAttribute.Size = New System.Drawing.Size(46, 56)
        Me.cmdAttribute.TabIndex = 2
        Me.cmdAttribute.Text = "Business"
        Me.cmdAttribute.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAttribute.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.White
        Me.txtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(59, 3)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(211, 22)
        Me.txtName.TabIndex = 0
        '
        'cboPhone
        '
        Me.cboPhone.Enabled = False
        Me.cboPhone.FormattingEnabled = True
        Me.cboPhone.Location = New System.Drawing.Point(59, 31)
        Me.cboPhone.Name = "cboPhone"
        Me.cboPhone.Size = New System.Drawing.Size(162, 21)
        Me.cboPhone.Sorted = True
        Me.cboPhone.TabIndex = 1
        '
        'lblPhone
        '
        Me.lblPhone.Location = New System.Drawing.Point(3, 32)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(47, 13)
        Me.lblPhone.TabIndex = 5
        Me.lblPhone.Text = "Phone:"
        Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.White
        Me.txtEmail.Location = New System.Drawing.Point(59, 82)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(211, 20)
        Me.txtEmail.TabIndex = 4
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(3, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(47, 13)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llUser
        '
        Me.llUser.AutoSize = True
        Me.llUser.CausesValidation = False
        Me.llUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llUser.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llUser.Location = New System.Drawing.Point(56, 66)
        Me.llUser.Name = "llUser"
        Me.llUser.Size = New System.Drawing.Size(0, 16)
        Me.llUser.TabIndex = 3
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(3, 85)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(47, 13)
        Me.lblEmail.TabIndex = 6
        Me.lblEmail.Text = "E-mail:"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CustomPanel2
        '
        Me.CustomPanel2.BackColor = System.Drawing.Color.Transparent
        Me.CustomPanel2.BackColor2 = System.Drawing.Color.Transparent
        Me.CustomPanel2.BarHeight = 0
        Me.CustomPanel2.Controls.Add(Me.lblDetailName)
        Me.CustomPanel2.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.CENTER
        Me.CustomPanel2.ForeGroundImageOffset = New System.Windows.Forms.Padding(0)
        Me.CustomPanel2.ForeGroundText = ""
        Me.CustomPanel2.ForeGroundTextAlignment = CustomPanelControl.CustomPanel.enumAlignment.CENTER
        Me.CustomPanel2.ForeGroundTextMaxSize = New System.Drawing.Size(0, 0)
        Me.CustomPanel2.GradientMode = CustomPanelControl.LinearGradientMode.ForwardDiagonal
        Me.CustomPanel2.HotAndClickColorEnabled = False
        Me.CustomPanel2.Location = New System.Drawing.Point(6, 174)
        Me.CustomPanel2.Name = "CustomPanel2"
        Me.CustomPanel2.Size = New System.Drawing.Size(271, 48)
        Me.CustomPanel2.TabIndex = 13
        Me.CustomPanel2.Visible = False
        '
        'lblDetailName
        '
        Me.lblDetailName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDetailName.Location = New System.Drawing.Point(0, 0)
        Me.lblDetailName.Name = "lblDetailName"
        Me.lblDetailName.Size = New System.Drawing.Size(271, 48)
        Me.lblDetailName.TabIndex = 1
        Me.lblDetailName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblAddress)
        Me.Panel2.Controls.Add(Me.txtAddress)
        Me.Panel2.Location = New System.Drawing.Point(332, 161)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(398, 103)
        Me.Panel2.TabIndex = 17
        Me.Panel2.Visible = False
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(1, 4)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(58, 30)
        Me.lblAddress.TabIndex = 5
        Me.lblAddress.Text = "Address:"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(62, 4)
        Me.txtAddress.Multiline = True
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(310, 96)
        Me.txtAddress.TabIndex = 2
        Me.txtAddress.Text = "asdasd" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "asdad"
        '
        'picFlag
        '
        Me.picFlag.Location = New System.Drawing.Point(240, 4)
        Me.picFlag.Name = "picFlag"
        Me.picFlag.Size = New System.Drawing.Size(30, 20)
        Me.picFlag.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picFlag.TabIndex = 19
        Me.picFlag.TabStop = False
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "CALENDAR")
        Me.ImageList24.Images.SetKeyName(1, "INFO")
        '
        'ToolStripSwitch
        '
        Me.ToolStripSwitch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStripSwitch.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripSwitch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSButtonGeneral, Me.TSButtonAddress})
        Me.ToolStripSwitch.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripSwitch.Location = New System.Drawing.Point(332, 138)
        Me.ToolStripSwitch.Name = "ToolStripSwitch"
        Me.ToolStripSwitch.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripSwitch.Size = New System.Drawing.Size(55, 20)
        Me.ToolStripSwitch.TabIndex = 16
        Me.ToolStripSwitch.Text = "ToolStrip2"
        '
        'TSButtonGeneral
        '
        Me.TSButtonGeneral.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSButtonGeneral.AutoToolTip = False
        Me.TSButtonGeneral.Checked = True
        Me.TSButtonGeneral.CheckOnClick = True
        Me.TSButtonGeneral.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSButtonGeneral.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSButtonGeneral.Image = CType(resources.GetObject("TSButtonGeneral.Image"), System.Drawing.Image)
        Me.TSButtonGeneral.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonGeneral.Name = "TSButtonGeneral"
        Me.TSButtonGeneral.Size = New System.Drawing.Size(27, 17)
        Me.TSButtonGeneral.Text = "<<"
        Me.TSButtonGeneral.ToolTipText = "General"
        '
        'TSButtonAddress
        '
        Me.TSButtonAddress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSButtonAddress.AutoToolTip = False
        Me.TSButtonAddress.Checked = True
        Me.TSButtonAddress.CheckOnClick = True
        Me.TSButtonAddress.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSButtonAddress.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSButtonAddress.Image = CType(resources.GetObject("TSButtonAddress.Image"), System.Drawing.Image)
        Me.TSButtonAddress.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonAddress.Name = "TSButtonAddress"
        Me.TSButtonAddress.Size = New System.Drawing.Size(27, 17)
        Me.TSButtonAddress.Text = ">>"
        Me.TSButtonAddress.ToolTipText = "Address"
        '
        'ToolStripDetail
        '
        Me.ToolStripDetail.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripDetail.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripDetail.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPlusMinus, Me.ToolStripButtonDetail, Me.ToolStripButtonOpenPhonebook})
        Me.ToolStripDetail.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripDetail.MaximumSize = New System.Drawing.Size(0, 20)
        Me.ToolStripDetail.MinimumSize = New System.Drawing.Size(120, 0)
        Me.ToolStripDetail.Name = "ToolStripDetail"
        Me.ToolStripDetail.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripDetail.Size = New System.Drawing.Size(120, 20)
        Me.ToolStripDetail.Stretch = True
        Me.ToolStripDetail.TabIndex = 14
        Me.ToolStripDetail.Text = "ToolStrip2"
        Me.ToolStripDetail.Visible = False
        '
        'ToolStripButtonPlusMinus
        '
        Me.ToolStripButtonPlusMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonPlusMinus.Image = CType(resources.GetObject("ToolStripButtonPlusMinus.Image"), System.Drawing.Image)
        Me.ToolStripButtonPlusMinus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPlusMinus.Name = "ToolStripButtonPlusMinus"
        Me.ToolStripButtonPlusMinus.Size = New System.Drawing.Size(23, 17)
        Me.ToolStripButtonPlusMinus.Text = "+"
        '
        'ToolStripButtonDetail
        '
        Me.ToolStripButtonDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonDetail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButtonDetail.Image = CType(resources.GetObject("ToolStripButtonDetail.Image"), System.Drawing.Image)
        Me.ToolStripButtonDetail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDetail.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonDetail.Name = "ToolStripButtonDetail"
        Me.ToolStripButtonDetail.Size = New System.Drawing.Size(43, 20)
        Me.ToolStripButtonDetail.Text = "Details"
        Me.ToolStripButtonDetail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripButtonOpenPhonebook
        '
        Me.ToolStripButtonOpenPhonebook.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonOpenPhonebook.Image = CType(resources.GetObject("ToolStripButtonOpenPhonebook.Image"), System.Drawing.Image)
        Me.ToolStripButtonOpenPhonebook.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenPhonebook.Margin = New System.Windows.Forms.Padding(10, 1, 10, 2)
        Me.ToolStripButtonOpenPhonebook.Name = "ToolStripButtonOpenPhonebook"
        Me.ToolStripButtonOpenPhonebook.Size = New System.Drawing.Size(52, 17)
        Me.ToolStripButtonOpenPhonebook.Text = "Select..."
        Me.ToolStripButtonOpenPhonebook.Visible = False
        '
        'UserDataDisplay
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ToolStripSwitch)
        Me.Controls.Add(Me.lblCustomerID)
        Me.Controls.Add(Me.CustomPanel1)
        Me.Controls.Add(Me.CustomPanel2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.picFlag)
        Me.Controls.Add(Me.PictureBoxDefaultIcon)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ToolStripDetail)
        Me.DoubleBuffered = True
        Me.Name = "UserDataDisplay"
        Me.Size = New System.Drawing.Size(404, 288)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripAttribute.ResumeLayout(False)
        CType(Me.PictureBoxDefaultIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDeletePicture.ResumeLayout(False)
        Me.CustomPanel1.ResumeLayout(False)
        Me.CustomPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.CustomPanel2.ResumeLayout(False)
        Me.CustomPanel2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.picFlag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripSwitch.ResumeLayout(False)
        Me.ToolStripSwitch.PerformLayout()
        Me.ToolStripDetail.ResumeLayout(False)
        Me.ToolStripDetail.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
