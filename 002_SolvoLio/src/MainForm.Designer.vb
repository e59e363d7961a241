Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.Timer_BLFResize = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListGeneral16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGeneral32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList42_26 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGeneral24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListJournal24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGeneral48 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListAttribute = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListAttributeSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListCommunication = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListCommunication16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListMSOutlook16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListMSOutlook32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListJournal16 = New System.Windows.Forms.ImageList(Me.components)
        Me.NotifyIconMain = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SecondTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListGeneral15_Buddy = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGeneral15 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgMan = New System.Windows.Forms.PictureBox
        Me.imgWoman = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Logo1 = New System.Windows.Forms.PictureBox
        Me.LogoAastra = New System.Windows.Forms.PictureBox
        Me.lblLogoTop = New System.Windows.Forms.Label
        Me.ToolStrip3 = New Global.SolvoLio.clsToolStripEx
        Me.ToolStrip3Communication = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip3Journal = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip3Phonebooks = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip2 = New Global.SolvoLio.clsToolStripEx
        Me.ToolStrip2SplitButtonView = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip2SplitButtonSettings = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip2SplitButtonHelp = New System.Windows.Forms.ToolStripButton
        Me.SplitterU = New System.Windows.Forms.Splitter
        Me.PanelL = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ToolStripSearch = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonSearchFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitTextSearch = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSplitPictureSearch = New System.Windows.Forms.PictureBox
        Me.PanelL1 = New System.Windows.Forms.Panel
        Me.ToolStripCommunication = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonCommunicationFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripJournal = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonJournalFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripPhonebook = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonPhonebookFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripFeature = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonFeatureFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitButtonDiversion = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitButtonInfo = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitButtonProfile = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripDummy = New Global.SolvoLio.clsToolStripEx
        Me.ToolStripSplitButtonDummyFixed = New System.Windows.Forms.ToolStripSplitButton
        Me.SplitterL = New System.Windows.Forms.Splitter
        Me.PanelL2 = New System.Windows.Forms.Panel
        Me.SplitterLM = New System.Windows.Forms.Splitter
        Me.PanelR = New System.Windows.Forms.Panel
        Me.SplitterMR = New System.Windows.Forms.Splitter
        Me.PanelM1 = New System.Windows.Forms.Panel
        Me.ToolStripContainerM1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitterM = New System.Windows.Forms.Splitter
        Me.PanelM2 = New System.Windows.Forms.Panel
        Me.lblGrip = New System.Windows.Forms.Label
        Me.ContextMenuStripView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.View_BuddyVisible = New System.Windows.Forms.ToolStripMenuItem
        Me.View_VolumeVisible = New System.Windows.Forms.ToolStripMenuItem
        Me.View_ACDVisible = New System.Windows.Forms.ToolStripMenuItem
        Me.View_FunctionsVisible = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripCommunication = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Communication_Properties = New System.Windows.Forms.ToolStripMenuItem
        Me.NewTSI_Resolve = New System.Windows.Forms.ToolStripButton
        Me.NewUMgrp = New System.Windows.Forms.GroupBox
        Me.NewUMradCallback = New System.Windows.Forms.RadioButton
        Me.NewUMradText = New System.Windows.Forms.RadioButton
        Me.NewUMradVoice = New System.Windows.Forms.RadioButton
        Me.NewUMText = New System.Windows.Forms.TextBox
        Me.NewUMToolStrip = New Global.SolvoLio.clsToolStripEx
        Me.NewUMTSI_Record = New System.Windows.Forms.ToolStripButton
        Me.NewUMTSI_Stop = New System.Windows.Forms.ToolStripButton
        Me.NewUMTSI_Play = New System.Windows.Forms.ToolStripButton
        CType(Me.imgMan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWoman, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer_BLFResize
        '
        Me.Timer_BLFResize.Enabled = True
        Me.Timer_BLFResize.Interval = 1000
        '
        'ImageListGeneral16
        '
        Me.ImageListGeneral16.ImageStream = CType(resources.GetObject("ImageListGeneral16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral16.Images.SetKeyName(0, "DELETE")
        Me.ImageListGeneral16.Images.SetKeyName(1, "EMPTY")
        Me.ImageListGeneral16.Images.SetKeyName(2, "JOURNAL")
        Me.ImageListGeneral16.Images.SetKeyName(3, "SORTDOWN")
        Me.ImageListGeneral16.Images.SetKeyName(4, "SORTUP")
        Me.ImageListGeneral16.Images.SetKeyName(5, "MOBILE")
        Me.ImageListGeneral16.Images.SetKeyName(6, "SEARCH")
        Me.ImageListGeneral16.Images.SetKeyName(7, "RESOLVE")
        Me.ImageListGeneral16.Images.SetKeyName(8, "RECORDORANGE")
        Me.ImageListGeneral16.Images.SetKeyName(9, "PAUSE")
        Me.ImageListGeneral16.Images.SetKeyName(10, "PLAY")
        Me.ImageListGeneral16.Images.SetKeyName(11, "RECORD")
        Me.ImageListGeneral16.Images.SetKeyName(12, "STOP")
        Me.ImageListGeneral16.Images.SetKeyName(13, "SAVE")
        Me.ImageListGeneral16.Images.SetKeyName(14, "INFO")
        Me.ImageListGeneral16.Images.SetKeyName(15, "DIVERSION")
        Me.ImageListGeneral16.Images.SetKeyName(16, "CALENDAR")
        '
        'ImageListGeneral32
        '
        Me.ImageListGeneral32.ImageStream = CType(resources.GetObject("ImageListGeneral32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral32.Images.SetKeyName(0, "SEARCH")
        Me.ImageListGeneral32.Images.SetKeyName(1, "EDGExxxx")
        Me.ImageListGeneral32.Images.SetKeyName(2, "ALERTING1")
        Me.ImageListGeneral32.Images.SetKeyName(3, "DUPLICATEWARNING")
        Me.ImageListGeneral32.Images.SetKeyName(4, "BOOKS")
        Me.ImageListGeneral32.Images.SetKeyName(5, "BOOK")
        Me.ImageListGeneral32.Images.SetKeyName(6, "JOURNAL1")
        Me.ImageListGeneral32.Images.SetKeyName(7, "JOURNAL")
        Me.ImageListGeneral32.Images.SetKeyName(8, "BOOKRESULT")
        Me.ImageListGeneral32.Images.SetKeyName(9, "MANXXX")
        Me.ImageListGeneral32.Images.SetKeyName(10, "WOMANXXXX")
        Me.ImageListGeneral32.Images.SetKeyName(11, "VOLUMEUP")
        Me.ImageListGeneral32.Images.SetKeyName(12, "VOLUMEDOWN")
        Me.ImageListGeneral32.Images.SetKeyName(13, "MANWHITE")
        Me.ImageListGeneral32.Images.SetKeyName(14, "WOMANWHITE")
        Me.ImageListGeneral32.Images.SetKeyName(15, "PREFERENCES")
        Me.ImageListGeneral32.Images.SetKeyName(16, "RESOLVE")
        Me.ImageListGeneral32.Images.SetKeyName(17, "MAN")
        Me.ImageListGeneral32.Images.SetKeyName(18, "WOMAN")
        Me.ImageListGeneral32.Images.SetKeyName(19, "EDGE")
        Me.ImageListGeneral32.Images.SetKeyName(20, "SOLVOLIOxxx")
        Me.ImageListGeneral32.Images.SetKeyName(21, "SEARCHxxx")
        Me.ImageListGeneral32.Images.SetKeyName(22, "INFO")
        Me.ImageListGeneral32.Images.SetKeyName(23, "DIVERSION")
        Me.ImageListGeneral32.Images.SetKeyName(24, "PROFILE")
        Me.ImageListGeneral32.Images.SetKeyName(25, "CALENDAR")
        Me.ImageListGeneral32.Images.SetKeyName(26, "SOLVOLIO")
        Me.ImageListGeneral32.Images.SetKeyName(27, "LANMEDIA")
        '
        'ImageList42_26
        '
        Me.ImageList42_26.ImageStream = CType(resources.GetObject("ImageList42_26.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList42_26.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList42_26.Images.SetKeyName(0, "DOWNxxx")
        Me.ImageList42_26.Images.SetKeyName(1, "UPxxx")
        Me.ImageList42_26.Images.SetKeyName(2, "TRANSFERxxx")
        Me.ImageList42_26.Images.SetKeyName(3, "UP")
        Me.ImageList42_26.Images.SetKeyName(4, "DOWN")
        Me.ImageList42_26.Images.SetKeyName(5, "TRANSFER")
        Me.ImageList42_26.Images.SetKeyName(6, "MAILBOX")
        '
        'ImageListGeneral24
        '
        Me.ImageListGeneral24.ImageStream = CType(resources.GetObject("ImageListGeneral24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral24.Images.SetKeyName(0, "INFOXXXX")
        Me.ImageListGeneral24.Images.SetKeyName(1, "CALENDARXXX")
        Me.ImageListGeneral24.Images.SetKeyName(2, "DIVERSIONXXXX")
        Me.ImageListGeneral24.Images.SetKeyName(3, "MANXXXX")
        Me.ImageListGeneral24.Images.SetKeyName(4, "GROUP")
        Me.ImageListGeneral24.Images.SetKeyName(5, "WOMANXXX")
        Me.ImageListGeneral24.Images.SetKeyName(6, "VOLUMEUP")
        Me.ImageListGeneral24.Images.SetKeyName(7, "LOUDSPEAKER")
        Me.ImageListGeneral24.Images.SetKeyName(8, "MICROPHONE")
        Me.ImageListGeneral24.Images.SetKeyName(9, "DUPLICATEWARNING")
        Me.ImageListGeneral24.Images.SetKeyName(10, "MAN")
        Me.ImageListGeneral24.Images.SetKeyName(11, "WOMAN")
        Me.ImageListGeneral24.Images.SetKeyName(12, "DIVERSIONyyyy")
        Me.ImageListGeneral24.Images.SetKeyName(13, "PROFILE")
        Me.ImageListGeneral24.Images.SetKeyName(14, "INFO")
        Me.ImageListGeneral24.Images.SetKeyName(15, "DIVERSION")
        Me.ImageListGeneral24.Images.SetKeyName(16, "CALENDAR")
        '
        'ImageListJournal24
        '
        Me.ImageListJournal24.ImageStream = CType(resources.GetObject("ImageListJournal24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListJournal24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListJournal24.Images.SetKeyName(0, "MAIL_ERROR")
        Me.ImageListJournal24.Images.SetKeyName(1, "MAIL_OK")
        Me.ImageListJournal24.Images.SetKeyName(2, "MAIL_SENDING")
        Me.ImageListJournal24.Images.SetKeyName(3, "ARROWMISSED")
        Me.ImageListJournal24.Images.SetKeyName(4, "ARROWLEFT")
        Me.ImageListJournal24.Images.SetKeyName(5, "ARROWRIGHT")
        '
        'ImageListGeneral48
        '
        Me.ImageListGeneral48.ImageStream = CType(resources.GetObject("ImageListGeneral48.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral48.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral48.Images.SetKeyName(0, "WOMANXXX")
        Me.ImageListGeneral48.Images.SetKeyName(1, "MANXXX")
        Me.ImageListGeneral48.Images.SetKeyName(2, "GROUPXXXX")
        Me.ImageListGeneral48.Images.SetKeyName(3, "MAN")
        Me.ImageListGeneral48.Images.SetKeyName(4, "WOMAN")
        Me.ImageListGeneral48.Images.SetKeyName(5, "GROUP")
        '
        'ImageListAttribute
        '
        Me.ImageListAttribute.ImageStream = CType(resources.GetObject("ImageListAttribute.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListAttribute.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListAttribute.Images.SetKeyName(0, "HOME")
        Me.ImageListAttribute.Images.SetKeyName(1, "BUSINESS")
        Me.ImageListAttribute.Images.SetKeyName(2, "MOBILE")
        Me.ImageListAttribute.Images.SetKeyName(3, "FAX")
        Me.ImageListAttribute.Images.SetKeyName(4, "QUEUE")
        Me.ImageListAttribute.Images.SetKeyName(5, "INTERN")
        '
        'ImageListAttributeSmall
        '
        Me.ImageListAttributeSmall.ImageStream = CType(resources.GetObject("ImageListAttributeSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListAttributeSmall.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListAttributeSmall.Images.SetKeyName(0, "HOME")
        Me.ImageListAttributeSmall.Images.SetKeyName(1, "BUSINESS")
        Me.ImageListAttributeSmall.Images.SetKeyName(2, "MOBILE")
        Me.ImageListAttributeSmall.Images.SetKeyName(3, "FAX")
        Me.ImageListAttributeSmall.Images.SetKeyName(4, "QUEUE")
        Me.ImageListAttributeSmall.Images.SetKeyName(5, "INTERN")
        '
        'ImageListCommunication
        '
        Me.ImageListCommunication.ImageStream = CType(resources.GetObject("ImageListCommunication.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCommunication.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCommunication.Images.SetKeyName(0, "PHONE")
        Me.ImageListCommunication.Images.SetKeyName(1, "SMS")
        Me.ImageListCommunication.Images.SetKeyName(2, "FAX")
        Me.ImageListCommunication.Images.SetKeyName(3, "NEWCOMMUNICATIO1")
        Me.ImageListCommunication.Images.SetKeyName(4, "NEWCOMMUNICATION2")
        Me.ImageListCommunication.Images.SetKeyName(5, "NEWCOMMUNICATION")
        Me.ImageListCommunication.Images.SetKeyName(6, "CALLBACK")
        Me.ImageListCommunication.Images.SetKeyName(7, "TEXT")
        Me.ImageListCommunication.Images.SetKeyName(8, "VOICE")
        Me.ImageListCommunication.Images.SetKeyName(9, "POWERDIALER")
        Me.ImageListCommunication.Images.SetKeyName(10, "PHONExxxx")
        Me.ImageListCommunication.Images.SetKeyName(11, "SMSxxx")
        '
        'ImageListCommunication16
        '
        Me.ImageListCommunication16.ImageStream = CType(resources.GetObject("ImageListCommunication16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCommunication16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCommunication16.Images.SetKeyName(0, "PHONE")
        Me.ImageListCommunication16.Images.SetKeyName(1, "SMS")
        Me.ImageListCommunication16.Images.SetKeyName(2, "FAX")
        Me.ImageListCommunication16.Images.SetKeyName(3, "VOICE")
        Me.ImageListCommunication16.Images.SetKeyName(4, "CALLBACK")
        Me.ImageListCommunication16.Images.SetKeyName(5, "TEXT")
        Me.ImageListCommunication16.Images.SetKeyName(6, "IM")
        Me.ImageListCommunication16.Images.SetKeyName(7, "PHONExxx")
        Me.ImageListCommunication16.Images.SetKeyName(8, "SMSxxxx")
        Me.ImageListCommunication16.Images.SetKeyName(9, "SMSyyyyyyy")
        Me.ImageListCommunication16.Images.SetKeyName(10, "IMxxx")
        Me.ImageListCommunication16.Images.SetKeyName(11, "PHONEyyyyy")
        '
        'ImageListMSOutlook16
        '
        Me.ImageListMSOutlook16.ImageStream = CType(resources.GetObject("ImageListMSOutlook16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMSOutlook16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMSOutlook16.Images.SetKeyName(0, "CONTACT")
        Me.ImageListMSOutlook16.Images.SetKeyName(1, "CALENDAR")
        Me.ImageListMSOutlook16.Images.SetKeyName(2, "EMAIL")
        '
        'ImageListMSOutlook32
        '
        Me.ImageListMSOutlook32.ImageStream = CType(resources.GetObject("ImageListMSOutlook32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMSOutlook32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMSOutlook32.Images.SetKeyName(0, "CONTACT")
        Me.ImageListMSOutlook32.Images.SetKeyName(1, "EMAIL")
        Me.ImageListMSOutlook32.Images.SetKeyName(2, "CALENDAR")
        '
        'ImageListJournal16
        '
        Me.ImageListJournal16.ImageStream = CType(resources.GetObject("ImageListJournal16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListJournal16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListJournal16.Images.SetKeyName(0, "WARNING")
        Me.ImageListJournal16.Images.SetKeyName(1, "OK")
        Me.ImageListJournal16.Images.SetKeyName(2, "ARROWLEFTxxx")
        Me.ImageListJournal16.Images.SetKeyName(3, "ARROWRIGHTxxx")
        Me.ImageListJournal16.Images.SetKeyName(4, "MAIL_OK")
        Me.ImageListJournal16.Images.SetKeyName(5, "MAIL_ERROR")
        Me.ImageListJournal16.Images.SetKeyName(6, "MAIL_SENDING")
        Me.ImageListJournal16.Images.SetKeyName(7, "ARROWLEFT")
        Me.ImageListJournal16.Images.SetKeyName(8, "ARROWRIGHT")
        '
        'NotifyIconMain
        '
        Me.NotifyIconMain.Visible = True
        '
        'SecondTimer
        '
        Me.SecondTimer.Enabled = True
        Me.SecondTimer.Interval = 1000
        '
        'ImageListGeneral15_Buddy
        '
        Me.ImageListGeneral15_Buddy.ImageStream = CType(resources.GetObject("ImageListGeneral15_Buddy.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral15_Buddy.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(0, "EMPTY")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(1, "BUTTONRED")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(2, "BUTTONGREEN")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(3, "BUTTONBLUE")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(4, "BUTTONGREY")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(5, "BUTTONYELLOW")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(6, "SQUAREGREEN")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(7, "SQUAREGREY")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(8, "GROUPXXXX")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(9, "MANXXXX")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(10, "WOMANXXXXX")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(11, "BUTTONRED2")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(12, "BUSINESS")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(13, "MOBILE")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(14, "INTERN")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(15, "QUEUE")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(16, "FAX")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(17, "HOME")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(18, "MAN")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(19, "WOMAN")
        Me.ImageListGeneral15_Buddy.Images.SetKeyName(20, "GROUP")
        '
        'ImageListGeneral15
        '
        Me.ImageListGeneral15.ImageStream = CType(resources.GetObject("ImageListGeneral15.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGeneral15.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGeneral15.Images.SetKeyName(0, "EMPTY")
        Me.ImageListGeneral15.Images.SetKeyName(1, "BUTTONRED")
        Me.ImageListGeneral15.Images.SetKeyName(2, "BUTTONGREEN")
        Me.ImageListGeneral15.Images.SetKeyName(3, "BUTTONBLUE")
        Me.ImageListGeneral15.Images.SetKeyName(4, "BUTTONGREY")
        Me.ImageListGeneral15.Images.SetKeyName(5, "BUTTONYELLOW")
        Me.ImageListGeneral15.Images.SetKeyName(6, "SQUAREGREENxxx")
        Me.ImageListGeneral15.Images.SetKeyName(7, "SQUAREGREYxxx")
        Me.ImageListGeneral15.Images.SetKeyName(8, "GROUP")
        Me.ImageListGeneral15.Images.SetKeyName(9, "MANXXX")
        Me.ImageListGeneral15.Images.SetKeyName(10, "WOMANXXXX")
        Me.ImageListGeneral15.Images.SetKeyName(11, "INTERN")
        Me.ImageListGeneral15.Images.SetKeyName(12, "QUEUE")
        Me.ImageListGeneral15.Images.SetKeyName(13, "BUTTONRED2")
        Me.ImageListGeneral15.Images.SetKeyName(14, "SQUAREGREEN")
        Me.ImageListGeneral15.Images.SetKeyName(15, "SQUAREGREY")
        '
        'imgMan
        '
        Me.imgMan.Image = CType(resources.GetObject("imgMan.Image"), System.Drawing.Image)
        Me.imgMan.Location = New System.Drawing.Point(119, 7)
        Me.imgMan.Name = "imgMan"
        Me.imgMan.Size = New System.Drawing.Size(152, 193)
        Me.imgMan.TabIndex = 0
        Me.imgMan.TabStop = False
        Me.imgMan.Visible = False
        '
        'imgWoman
        '
        Me.imgWoman.Image = CType(resources.GetObject("imgWoman.Image"), System.Drawing.Image)
        Me.imgWoman.Location = New System.Drawing.Point(312, 7)
        Me.imgWoman.Name = "imgWoman"
        Me.imgWoman.Size = New System.Drawing.Size(149, 193)
        Me.imgWoman.TabIndex = 1
        Me.imgWoman.TabStop = False
        Me.imgWoman.Visible = False
        '
        'Panel2: caption (icon, title, window buttons) and the main tool bars
        '
        Me.Panel2.Controls.Add(Me.ToolStrip2)
        Me.Panel2.Controls.Add(Me.ToolStrip3)
        Me.Panel2.Controls.Add(Me.lblLogoTop)
        Me.Panel2.Controls.Add(Me.LogoAastra)
        Me.Panel2.Controls.Add(Me.Logo1)
        Me.Panel2.Controls.Add(Me.WindowsClose)
        Me.Panel2.Controls.Add(Me.WindowsMaximize)
        Me.Panel2.Controls.Add(Me.WindowsMinimize)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(649, 66)
        Me.Logo1.Location = New System.Drawing.Point(6, 3)
        Me.Logo1.Name = "Logo1"
        Me.Logo1.Size = New System.Drawing.Size(16, 16)
        Me.Logo1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Logo1.BackColor = System.Drawing.Color.Transparent
        Me.LogoAastra.Location = New System.Drawing.Point(26, 3)
        Me.LogoAastra.Name = "LogoAastra"
        Me.LogoAastra.Size = New System.Drawing.Size(96, 16)
        Me.LogoAastra.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoAastra.Visible = False
        Me.lblLogoTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLogoTop.BackColor = System.Drawing.Color.Transparent
        Me.lblLogoTop.ForeColor = System.Drawing.Color.White
        Me.lblLogoTop.Location = New System.Drawing.Point(26, 0)
        Me.lblLogoTop.Name = "lblLogoTop"
        Me.lblLogoTop.Size = New System.Drawing.Size(540, 22)
        Me.lblLogoTop.Text = "SolvoLio"
        Me.lblLogoTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.WindowsMinimize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WindowsMinimize.Location = New System.Drawing.Point(573, 2)
        Me.WindowsMinimize.Name = "WindowsMinimize"
        Me.WindowsMinimize.Size = New System.Drawing.Size(18, 18)
        Me.WindowsMaximize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WindowsMaximize.Location = New System.Drawing.Point(599, 2)
        Me.WindowsMaximize.Name = "WindowsMaximize"
        Me.WindowsMaximize.Size = New System.Drawing.Size(18, 18)
        Me.WindowsClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WindowsClose.Location = New System.Drawing.Point(625, 2)
        Me.WindowsClose.Name = "WindowsClose"
        Me.WindowsClose.Size = New System.Drawing.Size(18, 18)
        AddHandler Me.WindowsClose.Paint, AddressOf modGUI.WindowsClosePaint
        AddHandler Me.WindowsMinimize.Paint, AddressOf modGUI.WindowsMinimizePaint
        AddHandler Me.WindowsMaximize.Paint, AddressOf modGUI.WindowsMaximizePaint
        '
        'ToolStrip3: Communication / Journal / Phonebooks (Select_MainPanel)
        '
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip3.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStrip3Communication, Me.ToolStrip3Journal, Me.ToolStrip3Phonebooks})
        Me.ToolStrip3.Location = New System.Drawing.Point(4, 23)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3Communication.Name = "ToolStrip3Communication"
        Me.ToolStrip3Communication.Text = "Communications"
        Me.ToolStrip3Journal.Name = "ToolStrip3Journal"
        Me.ToolStrip3Journal.Text = "Journal"
        Me.ToolStrip3Phonebooks.Name = "ToolStrip3Phonebooks"
        Me.ToolStrip3Phonebooks.Text = "Phonebooks"
        '
        'ToolStrip2: View / Settings / Help (placed left of the minimize button on resize)
        '
        Me.ToolStrip2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStrip2SplitButtonView, Me.ToolStrip2SplitButtonSettings, Me.ToolStrip2SplitButtonHelp})
        Me.ToolStrip2.Location = New System.Drawing.Point(420, 28)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2SplitButtonView.Name = "ToolStrip2SplitButtonView"
        Me.ToolStrip2SplitButtonView.Text = "View"
        Me.ToolStrip2SplitButtonSettings.Name = "ToolStrip2SplitButtonSettings"
        Me.ToolStrip2SplitButtonSettings.Text = "Settings"
        Me.ToolStrip2SplitButtonHelp.Name = "ToolStrip2SplitButtonHelp"
        Me.ToolStrip2SplitButtonHelp.Text = "Help"
        '
        'SplitterU
        '
        Me.SplitterU.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitterU.Name = "SplitterU"
        Me.SplitterU.Size = New System.Drawing.Size(649, 3)
        Me.SplitterU.TabStop = False
        '
        'PanelL: search, the navigation strips (PanelL1) and PanelL2 below SplitterL
        '
        Me.PanelL.Controls.Add(Me.PanelL1)
        Me.PanelL.Controls.Add(Me.Panel3)
        Me.PanelL.Controls.Add(Me.SplitterL)
        Me.PanelL.Controls.Add(Me.PanelL2)
        Me.PanelL.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelL.Name = "PanelL"
        Me.PanelL.Size = New System.Drawing.Size(200, 300)
        Me.Panel3.Controls.Add(Me.ToolStripSplitPictureSearch)
        Me.Panel3.Controls.Add(Me.ToolStripSearch)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(200, 28)
        Me.ToolStripSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSearch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonSearchFixed, Me.ToolStripSplitTextSearch})
        Me.ToolStripSearch.Name = "ToolStripSearch"
        Me.ToolStripSplitButtonSearchFixed.Name = "ToolStripSplitButtonSearchFixed"
        Me.ToolStripSplitButtonSearchFixed.Tag = New strucButtonTag
        Me.ToolStripSplitTextSearch.AutoSize = False
        Me.ToolStripSplitTextSearch.Name = "ToolStripSplitTextSearch"
        Me.ToolStripSplitTextSearch.Size = New System.Drawing.Size(140, 23)
        Me.ToolStripSplitPictureSearch.Name = "ToolStripSplitPictureSearch"
        Me.ToolStripSplitPictureSearch.Size = New System.Drawing.Size(16, 16)
        Me.ToolStripSplitPictureSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PanelL1.AutoScroll = True
        Me.PanelL1.Controls.Add(Me.ToolStripDummy)
        Me.PanelL1.Controls.Add(Me.ToolStripFeature)
        Me.PanelL1.Controls.Add(Me.ToolStripPhonebook)
        Me.PanelL1.Controls.Add(Me.ToolStripJournal)
        Me.PanelL1.Controls.Add(Me.ToolStripCommunication)
        Me.PanelL1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelL1.Name = "PanelL1"
        Me.PanelL1.Size = New System.Drawing.Size(200, 269)
        '
        'Navigation strips: item 0 is the fixed header, the entries follow (indented by the left padding)
        '
        For Each NavigationStrip As ToolStrip In New ToolStrip() {Me.ToolStripCommunication, Me.ToolStripJournal, Me.ToolStripPhonebook, Me.ToolStripFeature, Me.ToolStripDummy}
            NavigationStrip.Dock = System.Windows.Forms.DockStyle.Top
            NavigationStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            NavigationStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Next
        Me.ToolStripCommunication.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonCommunicationFixed, Me.ToolStripSplitButtonCommunicationNew})
        Me.ToolStripCommunication.Name = "ToolStripCommunication"
        Me.ToolStripJournal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonJournalFixed})
        Me.ToolStripJournal.Name = "ToolStripJournal"
        Me.ToolStripPhonebook.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonPhonebookFixed})
        Me.ToolStripPhonebook.Name = "ToolStripPhonebook"
        Me.ToolStripFeature.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonFeatureFixed, Me.ToolStripSplitButtonDiversion, Me.ToolStripSplitButtonInfo, Me.ToolStripSplitButtonProfile})
        Me.ToolStripFeature.Name = "ToolStripFeature"
        Me.ToolStripDummy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonDummyFixed})
        Me.ToolStripDummy.Name = "ToolStripDummy"
        Me.ToolStripSplitButtonCommunicationFixed.Name = "ToolStripSplitButtonCommunicationFixed"
        Me.ToolStripSplitButtonCommunicationFixed.Text = "Communications"
        Me.ToolStripSplitButtonCommunicationNew.Name = "ToolStripSplitButtonCommunicationNew"
        Me.ToolStripSplitButtonCommunicationNew.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
        Me.ToolStripSplitButtonCommunicationNew.Text = "New communication"
        Me.ToolStripSplitButtonJournalFixed.Name = "ToolStripSplitButtonJournalFixed"
        Me.ToolStripSplitButtonJournalFixed.Text = "Journal"
        Me.ToolStripSplitButtonPhonebookFixed.Name = "ToolStripSplitButtonPhonebookFixed"
        Me.ToolStripSplitButtonPhonebookFixed.Text = "Phonebooks"
        Me.ToolStripSplitButtonFeatureFixed.Name = "ToolStripSplitButtonFeatureFixed"
        Me.ToolStripSplitButtonFeatureFixed.Text = "Commands"
        Me.ToolStripSplitButtonDiversion.Name = "ToolStripSplitButtonDiversion"
        Me.ToolStripSplitButtonDiversion.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
        Me.ToolStripSplitButtonDiversion.Text = "Diversion"
        Me.ToolStripSplitButtonInfo.Name = "ToolStripSplitButtonInfo"
        Me.ToolStripSplitButtonInfo.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
        Me.ToolStripSplitButtonInfo.Text = "Info"
        Me.ToolStripSplitButtonProfile.Name = "ToolStripSplitButtonProfile"
        Me.ToolStripSplitButtonProfile.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
        Me.ToolStripSplitButtonProfile.Text = "Profile"
        Me.ToolStripSplitButtonDummyFixed.Name = "ToolStripSplitButtonDummyFixed"
        ' Every item of these strips carries a strucButtonTag (Form_GetLastSelectedControl reads it).
        For Each NavigationItem As ToolStripItem In New ToolStripItem() {Me.ToolStripSplitButtonCommunicationFixed, Me.ToolStripSplitButtonCommunicationNew, Me.ToolStripSplitButtonJournalFixed, Me.ToolStripSplitButtonPhonebookFixed, Me.ToolStripSplitButtonFeatureFixed, Me.ToolStripSplitButtonDiversion, Me.ToolStripSplitButtonInfo, Me.ToolStripSplitButtonProfile, Me.ToolStripSplitButtonDummyFixed}
            NavigationItem.Tag = New strucButtonTag
        Next
        Me.SplitterL.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterL.Name = "SplitterL"
        Me.SplitterL.Size = New System.Drawing.Size(200, 3)
        Me.SplitterL.TabStop = False
        Me.PanelL2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelL2.Name = "PanelL2"
        Me.PanelL2.Size = New System.Drawing.Size(200, 0)
        '
        'SplitterLM (width of PanelL = toolbarwidthvar), PanelR (buddy or video field) and SplitterMR
        '
        Me.SplitterLM.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitterLM.Name = "SplitterLM"
        Me.SplitterLM.Size = New System.Drawing.Size(3, 300)
        Me.SplitterLM.TabStop = False
        Me.PanelR.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelR.Name = "PanelR"
        Me.PanelR.Size = New System.Drawing.Size(200, 300)
        Me.SplitterMR.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterMR.Name = "SplitterMR"
        Me.SplitterMR.Size = New System.Drawing.Size(3, 300)
        Me.SplitterMR.TabStop = False
        '
        'PanelM1: communication area (ToolStripContainerM1) or the journal, feature and phonebook
        'panels; PanelM2 below SplitterM (journal details, power dialer)
        '
        Me.PanelM1.Controls.Add(Me.ToolStripContainerM1)
        Me.PanelM1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelM1.Name = "PanelM1"
        Me.PanelM1.Size = New System.Drawing.Size(237, 250)
        Me.ToolStripContainerM1.ContentPanel.Controls.Add(Me.PanelCommunicationNew)
        Me.ToolStripContainerM1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerM1.Name = "ToolStripContainerM1"
        Me.PanelCommunicationNew.Controls.Add(Me.NewUMgrp)
        Me.PanelCommunicationNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCommunicationNew.Name = "PanelCommunicationNew"
        Me.SplitterM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterM.Name = "SplitterM"
        Me.SplitterM.Size = New System.Drawing.Size(237, 3)
        Me.SplitterM.TabStop = False
        Me.PanelM2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelM2.Name = "PanelM2"
        Me.PanelM2.Size = New System.Drawing.Size(237, 0)
        '
        'StatusStrip1 and the resize grip at the lower right corner (placed on resize)
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusConnect, Me.StatusConnectWarning, Me.StatusForward, Me.StatusProfile, Me.StatusInfo, Me.StatusMuteSeparator1, Me.StatusMute, Me.StatusMuteSeparator2, Me.StatusVolumeSelect, Me.StatusVolumeUp, Me.StatusVolumeDown, Me.StatusProgressLabel, Me.StatusProgressBar})
        Me.lblGrip.BackColor = System.Drawing.Color.Transparent
        Me.lblGrip.Name = "lblGrip"
        Me.lblGrip.Size = New System.Drawing.Size(16, 16)
        '
        'NewUMgrp: unified message type (callback, text, voice) in the new-communication panel
        '
        Me.NewUMgrp.Controls.Add(Me.NewUMToolStrip)
        Me.NewUMgrp.Controls.Add(Me.NewUMText)
        Me.NewUMgrp.Controls.Add(Me.NewUMradVoice)
        Me.NewUMgrp.Controls.Add(Me.NewUMradText)
        Me.NewUMgrp.Controls.Add(Me.NewUMradCallback)
        Me.NewUMgrp.Location = New System.Drawing.Point(10, 90)
        Me.NewUMgrp.Name = "NewUMgrp"
        Me.NewUMgrp.Size = New System.Drawing.Size(320, 100)
        Me.NewUMgrp.Visible = False
        Me.NewUMradCallback.Checked = True
        Me.NewUMradCallback.Location = New System.Drawing.Point(10, 20)
        Me.NewUMradCallback.Name = "NewUMradCallback"
        Me.NewUMradCallback.Size = New System.Drawing.Size(110, 20)
        Me.NewUMradText.Location = New System.Drawing.Point(10, 44)
        Me.NewUMradText.Name = "NewUMradText"
        Me.NewUMradText.Size = New System.Drawing.Size(110, 20)
        Me.NewUMradVoice.Location = New System.Drawing.Point(10, 68)
        Me.NewUMradVoice.Name = "NewUMradVoice"
        Me.NewUMradVoice.Size = New System.Drawing.Size(110, 20)
        AddHandler Me.NewUMradText.Click, AddressOf Me.NewUMradCallback_Click
        AddHandler Me.NewUMradVoice.Click, AddressOf Me.NewUMradCallback_Click
        Me.NewUMText.Enabled = False
        Me.NewUMText.Location = New System.Drawing.Point(130, 43)
        Me.NewUMText.MaxLength = 40
        Me.NewUMText.Name = "NewUMText"
        Me.NewUMText.Size = New System.Drawing.Size(180, 20)
        Me.NewUMToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.NewUMToolStrip.Enabled = False
        Me.NewUMToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.NewUMToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewUMTSI_Record, Me.NewUMTSI_Stop, Me.NewUMTSI_Play})
        Me.NewUMToolStrip.Location = New System.Drawing.Point(130, 66)
        Me.NewUMToolStrip.Name = "NewUMToolStrip"
        Me.NewUMTSI_Record.Image = Me.ImageListGeneral16.Images("RECORD")
        Me.NewUMTSI_Record.Name = "NewUMTSI_Record"
        Me.NewUMTSI_Record.Tag = "RED"
        Me.NewUMTSI_Stop.Image = Me.ImageListGeneral16.Images("STOP")
        Me.NewUMTSI_Stop.Name = "NewUMTSI_Stop"
        Me.NewUMTSI_Play.Image = Me.ImageListGeneral16.Images("PLAY")
        Me.NewUMTSI_Play.Name = "NewUMTSI_Play"
        Me.PhoneNewToolStrip.Items.Add(Me.NewTSI_Resolve)
        Me.NewTSI_Resolve.Name = "NewTSI_Resolve"
        '
        'ContextMenuStripView (ToolStrip2SplitButtonView) with the tool bar functions and the
        'integrated windows; ContextMenuStripHelp; ContextMenuStripCommunication
        '
        Me.ContextMenuStripView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.View_BuddyVisible, Me.View_VolumeVisible, Me.View_ACDVisible, Me.View_FunctionsVisible, Me.View_IntegratedWindows})
        Me.ContextMenuStripView.Name = "ContextMenuStripView"
        Me.View_BuddyVisible.Name = "View_BuddyVisible"
        Me.View_VolumeVisible.Name = "View_VolumeVisible"
        Me.View_ACDVisible.Name = "View_ACDVisible"
        Me.View_ACDVisible.Text = "ACD"
        Me.View_FunctionsVisible.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Toolbar_Strip1MSUDial, Me.Toolbar_Strip1MSUAnswer, Me.Toolbar_Strip1MSUTransfer, Me.Toolbar_Strip1MSUSeparator, Me.Toolbar_Strip1Hold, Me.Toolbar_Strip1Deflect, Me.Toolbar_Strip1DTMF, Me.Toolbar_Strip1Conference, Me.Toolbar_Strip1Pickup, Me.Toolbar_Strip1Callback, Me.Toolbar_Strip1Campon, Me.Toolbar_Strip1Intrusion, Me.Toolbar_Strip1Recording, Me.Toolbar_Strip1Mailbox})
        Me.View_FunctionsVisible.Name = "View_FunctionsVisible"
        Me.Toolbar_Strip1MSUDial.Name = "Toolbar_Strip1MSUDial"
        Me.Toolbar_Strip1MSUAnswer.Name = "Toolbar_Strip1MSUAnswer"
        Me.Toolbar_Strip1MSUTransfer.Name = "Toolbar_Strip1MSUTransfer"
        Me.Toolbar_Strip1Hold.Name = "Toolbar_Strip1Hold"
        Me.Toolbar_Strip1Deflect.Name = "Toolbar_Strip1Deflect"
        Me.Toolbar_Strip1DTMF.Name = "Toolbar_Strip1DTMF"
        Me.Toolbar_Strip1Conference.Name = "Toolbar_Strip1Conference"
        Me.Toolbar_Strip1Pickup.Name = "Toolbar_Strip1Pickup"
        Me.Toolbar_Strip1Callback.Name = "Toolbar_Strip1Callback"
        Me.Toolbar_Strip1Campon.Name = "Toolbar_Strip1Campon"
        Me.Toolbar_Strip1Intrusion.Name = "Toolbar_Strip1Intrusion"
        Me.Toolbar_Strip1Recording.Name = "Toolbar_Strip1Recording"
        Me.Toolbar_Strip1Mailbox.Name = "Toolbar_Strip1Mailbox"
        Me.View_IntegratedWindows.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.View_IntegrateBuddy, Me.View_IntegrateVideo, Me.View_IntegratePowerDialer})
        Me.View_IntegratedWindows.Name = "View_IntegratedWindows"
        Me.View_IntegrateBuddy.Name = "View_IntegrateBuddy"
        Me.View_IntegrateVideo.Name = "View_IntegrateVideo"
        Me.View_IntegratePowerDialer.Name = "View_IntegratePowerDialer"
        Me.ContextMenuStripHelp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Help_Help, Me.Help_HelpOnline, Me.Help_QuickReferenceGuide, Me.Help_Trace, Me.Help_About})
        Me.Help_Help.Name = "Help_Help"
        Me.Help_HelpOnline.Name = "Help_HelpOnline"
        Me.Help_QuickReferenceGuide.Name = "Help_QuickReferenceGuide"
        Me.Help_Trace.Name = "Help_Trace"
        Me.Help_About.Name = "Help_About"
        Me.ContextMenuStripCommunication.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Communication_Properties})
        Me.ContextMenuStripCommunication.Name = "ContextMenuStripCommunication"
        Me.Communication_Properties.Name = "Communication_Properties"
        Me.Communication_Properties.Text = "Properties..."
        '
        'NotifyIconMain: tray menu
        '
        Me.ContextMenuSystemTray.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Tray_NewCommunication, Me.Tray_Dial, Me.Tray_ViewBackStage, Me.Tray_ViewBuddies, Me.Tray_Exit})
        Me.NotifyIconMain.ContextMenu = Me.ContextMenuSystemTray
        Me.NotifyIconMain.Text = "SolvoLio"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(657, 441)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblGrip)
        Me.Controls.Add(Me.PanelM1)
        Me.Controls.Add(Me.SplitterM)
        Me.Controls.Add(Me.PanelM2)
        Me.Controls.Add(Me.SplitterMR)
        Me.Controls.Add(Me.PanelR)
        Me.Controls.Add(Me.SplitterLM)
        Me.Controls.Add(Me.PanelL)
        Me.Controls.Add(Me.SplitterU)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.imgWoman)
        Me.Controls.Add(Me.imgMan)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "MainForm"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SolvoLio"
        CType(Me.imgMan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWoman, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer_BLFResize As System.Windows.Forms.Timer
    Friend WithEvents ImageListGeneral32 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListGeneral16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList42_26 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListGeneral24 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListJournal24 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListGeneral48 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListAttribute As System.Windows.Forms.ImageList
    Friend WithEvents ImageListAttributeSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImageListCommunication As System.Windows.Forms.ImageList
    Friend WithEvents ImageListCommunication16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListMSOutlook16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListMSOutlook32 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListJournal16 As System.Windows.Forms.ImageList
    Friend WithEvents NotifyIconMain As System.Windows.Forms.NotifyIcon
    Friend WithEvents SecondTimer As System.Windows.Forms.Timer
    Friend WithEvents ImageListGeneral15_Buddy As System.Windows.Forms.ImageList
    Friend WithEvents ImageListGeneral15 As System.Windows.Forms.ImageList
    Friend WithEvents imgMan As System.Windows.Forms.PictureBox
    Friend WithEvents imgWoman As System.Windows.Forms.PictureBox

End Class
