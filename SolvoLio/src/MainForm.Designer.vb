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
        ' Its click and Enter in the search box (PerformButtonClick) switch to the phone books as ToolStrip3_ItemClicked does.
        AddHandler Me.ToolStripSplitButtonSearchFixed.ButtonClick, Sub() Me.ToolStrip3_ItemClicked(Me.ToolStripSearch, New System.Windows.Forms.ToolStripItemClickedEventArgs(Me.ToolStripSplitButtonSearchFixed))
        Me.ContextMenuSearch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Search_InString, Me.Search_MatchCase, Me.Search_Immediate, Me.Search_BestMatch})
        Me.ContextMenuSearch.Name = "ContextMenuSearch"
        For Each SearchOption As ToolStripMenuItem In Me.ContextMenuSearch.Items
            SearchOption.CheckOnClick = True
        Next
        Me.Search_InString.Name = "Search_InString"
        Me.Search_MatchCase.Name = "Search_MatchCase"
        Me.Search_Immediate.Name = "Search_Immediate"
        Me.Search_BestMatch.Name = "Search_BestMatch"
        Me.ToolStripSplitTextSearch.AutoSize = False
        Me.ToolStripSplitTextSearch.Name = "ToolStripSplitTextSearch"
        Me.ToolStripSplitTextSearch.Size = New System.Drawing.Size(140, 23)
        ' The box keeps that width also where the strip's layout asks the text box for its size (Mono).
        Me.ToolStripSplitTextSearch.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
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
        Me.NewUMgrp.Location = New System.Drawing.Point(80, 106)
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
        Me.NewTSI_Resolve.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewTSI_Resolve.Image = Me.ImageListGeneral16.Images("RESOLVE")
        Me.NewTSI_Resolve.Name = "NewTSI_Resolve"
        '
        'PanelCommunicationNew: header, type of the new communication (PhoneNewCombo), recipients
        '(PhonebookTo, PhoneRichtTextTo with PhoneNewToolStrip above its right end), SMS text and
        'instant message below (sized in PanelCommunicationNew_Resize)
        '
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneInstantMessage)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneSMSText)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneSMSTextBorder)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneSMSLabel)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneNewToolStrip)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneRichtTextTo)
        Me.PanelCommunicationNew.Controls.Add(Me.PhonebookTo)
        Me.PanelCommunicationNew.Controls.Add(Me.PhoneNewCombo)
        Me.PanelCommunicationNew.Controls.Add(Me.HeaderNewCommunication)
        Me.HeaderNewCommunication.Name = "HeaderNewCommunication"
        Me.PhoneNewCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PhoneNewCombo.ImageList = Me.ImageListCommunication16
        Me.PhoneNewCombo.Location = New System.Drawing.Point(10, 46)
        Me.PhoneNewCombo.Name = "PhoneNewCombo"
        Me.PhoneNewCombo.Size = New System.Drawing.Size(180, 21)
        Me.PhonebookTo.Location = New System.Drawing.Point(10, 80)
        Me.PhonebookTo.Name = "PhonebookTo"
        Me.PhonebookTo.Size = New System.Drawing.Size(68, 20)
        Me.PhoneRichtTextTo.AllowDrop = True
        Me.PhoneRichtTextTo.ContextMenuStrip = Me.ContextMenuNewPhoneTo
        Me.PhoneRichtTextTo.Location = New System.Drawing.Point(80, 76)
        Me.PhoneRichtTextTo.Multiline = False
        Me.PhoneRichtTextTo.Name = "PhoneRichtTextTo"
        Me.PhoneRichtTextTo.Size = New System.Drawing.Size(230, 24)
        Me.PhoneNewToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.PhoneNewToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PhoneNewToolStrip.Name = "PhoneNewToolStrip"
        Me.PhoneSMSLabel.Location = New System.Drawing.Point(80, 106)
        Me.PhoneSMSLabel.Name = "PhoneSMSLabel"
        Me.PhoneSMSLabel.Size = New System.Drawing.Size(300, 16)
        Me.PhoneSMSLabel.Visible = False
        Me.PhoneSMSTextBorder.Name = "PhoneSMSTextBorder"
        Me.PhoneSMSText.Location = New System.Drawing.Point(80, 124)
        Me.PhoneSMSText.Name = "PhoneSMSText"
        Me.PhoneSMSText.Size = New System.Drawing.Size(230, 60)
        Me.PhoneSMSText.Visible = False
        Me.PhoneInstantMessage.Location = New System.Drawing.Point(80, 106)
        Me.PhoneInstantMessage.Name = "PhoneInstantMessage"
        Me.PhoneInstantMessage.Visible = False
        Me.ContextMenuNewPhoneTo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuNewPhoneTo.Name = "ContextMenuNewPhoneTo"
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        '
        'CommTabPages: tab 0 is the new communication, the calls add theirs (AllCommunications)
        '
        Me.ToolStripContainerM1.ContentPanel.Controls.Add(Me.CommTabPages)
        Me.CommTabPages.Add(New TabPages.TabPage("New communication") With {.CanClose = False})
        Me.CommTabPages.Dock = System.Windows.Forms.DockStyle.Top
        Me.CommTabPages.Name = "CommTabPages"
        '
        'CommToolStrip1: phone control buttons below the communication (PhoneControlPosition 0 =
        'bottom); the function menu ContextMenuStripFunction1 opens from CommStrip1Function
        '
        Me.ToolStripContainerM1.BottomToolStripPanel.Controls.Add(Me.CommToolStrip1)
        Me.CommToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.CommToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CommToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PhoneControlToolStrip_Up, Me.PhoneControlToolStrip_Down, Me.PhoneControlToolStrip_Transfer, Me.PhoneControlToolStrip_SendSMS, Me.PhoneControlToolStrip_SendUM, Me.PhoneControlToolStrip_SendIM, Me.PhoneControlToolStrip_DeleteIM, Me.PhoneControlToolStrip_Ready, Me.PhoneControlToolStrip_Clerical, Me.PhoneControlToolStrip_Pause, Me.PhoneControlToolStrip_MSUDial, Me.PhoneControlToolStrip_MSUAnswer, Me.PhoneControlToolStrip_MSUTransfer, Me.PhoneControlToolStrip_Hold, Me.PhoneControlToolStrip_Deflect, Me.PhoneControlToolStrip_DTMF, Me.PhoneControlToolStrip_Conference, Me.PhoneControlToolStrip_Pickup, Me.PhoneControlToolStrip_Callback, Me.PhoneControlToolStrip_Campon, Me.PhoneControlToolStrip_Intrusion, Me.PhoneControlToolStrip_Recording, Me.PhoneControlToolStrip_Mailbox, Me.CommStrip1Function})
        Me.CommToolStrip1.Name = "CommToolStrip1"
        Me.PhoneControlToolStrip_Up.Image = Me.ImageList42_26.Images("UP")
        Me.PhoneControlToolStrip_Up.Name = "PhoneControlToolStrip_Up"
        Me.PhoneControlToolStrip_Down.Image = Me.ImageList42_26.Images("DOWN")
        Me.PhoneControlToolStrip_Down.Name = "PhoneControlToolStrip_Down"
        Me.PhoneControlToolStrip_Transfer.Image = Me.ImageList42_26.Images("TRANSFER")
        Me.PhoneControlToolStrip_Transfer.Name = "PhoneControlToolStrip_Transfer"
        Me.PhoneControlToolStrip_SendSMS.Name = "PhoneControlToolStrip_SendSMS"
        Me.PhoneControlToolStrip_SendUM.Name = "PhoneControlToolStrip_SendUM"
        Me.PhoneControlToolStrip_SendIM.Name = "PhoneControlToolStrip_SendIM"
        Me.PhoneControlToolStrip_DeleteIM.Name = "PhoneControlToolStrip_DeleteIM"
        Me.PhoneControlToolStrip_Ready.Name = "PhoneControlToolStrip_Ready"
        Me.PhoneControlToolStrip_Clerical.Name = "PhoneControlToolStrip_Clerical"
        Me.PhoneControlToolStrip_Pause.Name = "PhoneControlToolStrip_Pause"
        Me.PhoneControlToolStrip_MSUDial.Name = "PhoneControlToolStrip_MSUDial"
        Me.PhoneControlToolStrip_MSUAnswer.Name = "PhoneControlToolStrip_MSUAnswer"
        Me.PhoneControlToolStrip_MSUTransfer.Name = "PhoneControlToolStrip_MSUTransfer"
        Me.PhoneControlToolStrip_Hold.Name = "PhoneControlToolStrip_Hold"
        Me.PhoneControlToolStrip_Deflect.Name = "PhoneControlToolStrip_Deflect"
        Me.PhoneControlToolStrip_DTMF.Name = "PhoneControlToolStrip_DTMF"
        Me.PhoneControlToolStrip_Conference.Name = "PhoneControlToolStrip_Conference"
        Me.PhoneControlToolStrip_Pickup.Name = "PhoneControlToolStrip_Pickup"
        Me.PhoneControlToolStrip_Callback.Name = "PhoneControlToolStrip_Callback"
        Me.PhoneControlToolStrip_Campon.Name = "PhoneControlToolStrip_Campon"
        Me.PhoneControlToolStrip_Intrusion.Name = "PhoneControlToolStrip_Intrusion"
        Me.PhoneControlToolStrip_Recording.Name = "PhoneControlToolStrip_Recording"
        Me.PhoneControlToolStrip_Mailbox.Image = Me.ImageList42_26.Images("MAILBOX")
        Me.PhoneControlToolStrip_Mailbox.Name = "PhoneControlToolStrip_Mailbox"
        Me.CommStrip1Function.Name = "CommStrip1Function"
        Me.ContextMenuStripFunction1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Comm_Strip1Up, Me.Comm_Strip1Down, Me.Comm_Strip1Transfer, Me.Comm_Strip1Mailbox, Me.Comm_Strip1MSUSeparator, Me.Comm_Strip1MSUDial, Me.Comm_Strip1MSUAnswer, Me.Comm_Strip1MSUTransfer, Me.Comm_Strip1Hold, Me.Comm_Strip1Deflect, Me.Comm_Strip1DTMF, Me.Comm_Strip1Conference, Me.Comm_Strip1Pickup, Me.Comm_Strip1Callback, Me.Comm_Strip1Campon, Me.Comm_Strip1Intrusion, Me.Comm_Strip1Recording})
        Me.ContextMenuStripFunction1.Name = "ContextMenuStripFunction1"
        Me.Comm_Strip1Up.Name = "Comm_Strip1Up"
        Me.Comm_Strip1Down.Name = "Comm_Strip1Down"
        Me.Comm_Strip1Transfer.Name = "Comm_Strip1Transfer"
        Me.Comm_Strip1Mailbox.Name = "Comm_Strip1Mailbox"
        Me.Comm_Strip1MSUDial.Name = "Comm_Strip1MSUDial"
        Me.Comm_Strip1MSUAnswer.Name = "Comm_Strip1MSUAnswer"
        Me.Comm_Strip1MSUTransfer.Name = "Comm_Strip1MSUTransfer"
        Me.Comm_Strip1Hold.Name = "Comm_Strip1Hold"
        Me.Comm_Strip1Deflect.Name = "Comm_Strip1Deflect"
        Me.Comm_Strip1DTMF.Name = "Comm_Strip1DTMF"
        Me.Comm_Strip1Conference.Name = "Comm_Strip1Conference"
        Me.Comm_Strip1Pickup.Name = "Comm_Strip1Pickup"
        Me.Comm_Strip1Callback.Name = "Comm_Strip1Callback"
        Me.Comm_Strip1Campon.Name = "Comm_Strip1Campon"
        Me.Comm_Strip1Intrusion.Name = "Comm_Strip1Intrusion"
        Me.Comm_Strip1Recording.Name = "Comm_Strip1Recording"
        '
        'Status strip items (matched by Name) and the volume menu: item 0 speaker, item 1 microphone
        '
        Me.StatusConnect.Name = "StatusConnect"
        Me.StatusConnectWarning.Name = "StatusConnectWarning"
        Me.StatusForward.Image = Me.ImageListGeneral24.Images("DIVERSION")
        Me.StatusForward.Name = "StatusForward"
        Me.StatusProfile.Image = Me.ImageListGeneral24.Images("PROFILE")
        Me.StatusProfile.Name = "StatusProfile"
        Me.StatusInfo.Image = Me.ImageListGeneral24.Images("INFO")
        Me.StatusInfo.Name = "StatusInfo"
        Me.StatusMute.Name = "StatusMute"
        Me.StatusVolumeSelect.Name = "StatusVolumeSelect"
        Me.StatusVolumeSelect.DropDownItems.Add("Headphone", Me.ImageListGeneral24.Images("LOUDSPEAKER")).Tag = "SPEAKER"
        Me.StatusVolumeSelect.DropDownItems.Add("Handset", Me.ImageListGeneral24.Images("MICROPHONE")).Tag = "MICROPHONE"
        Me.StatusVolumeUp.Image = Me.ImageListGeneral24.Images("VOLUMEUP")
        Me.StatusVolumeUp.Name = "StatusVolumeUp"
        Me.StatusVolumeDown.Image = Me.ImageListGeneral32.Images("VOLUMEDOWN")
        Me.StatusVolumeDown.Name = "StatusVolumeDown"
        Me.StatusProgressLabel.Name = "StatusProgressLabel"
        Me.StatusProgressBar.Name = "StatusProgressBar"
        '
        'ContextMenuStripBuddylist (filled by BuddyTreeviewFieldOpenContext, clicks matched by Name)
        '
        Me.ContextMenuStripBuddylist.Name = "ContextMenuStripBuddylist"
        Me.Buddylist_BuddyLabel.Name = "Buddylist_BuddyLabel"
        Me.Buddylist_AddGroup.Name = "Buddylist_AddGroup"
        Me.Buddylist_EditEntry.Name = "Buddylist_EditEntry"
        Me.Buddylist_RenameGroup.Name = "Buddylist_RenameGroup"
        Me.Buddylist_DeleteEntry.Name = "Buddylist_DeleteEntry"
        Me.Buddylist_Dial.Name = "Buddylist_Dial"
        Me.Buddylist_Pickup.Name = "Buddylist_Pickup"
        Me.Buddylist_DeflectFrom.Name = "Buddylist_DeflectFrom"
        Me.Buddylist_DeflectTo.Name = "Buddylist_DeflectTo"
        Me.Buddylist_SMSTo.Name = "Buddylist_SMSTo"
        Me.Buddylist_Diversion.Name = "Buddylist_Diversion"
        Me.Buddylist_Info.Name = "Buddylist_Info"
        Me.Buddylist_OLCalendar.Name = "Buddylist_OLCalendar"
        Me.Buddylist_OLContact.Name = "Buddylist_OLContact"
        Me.Buddylist_Email.Name = "Buddylist_Email"
        Me.Buddylist_Communications.Name = "Buddylist_Communications"
        Me.Buddylist_PopUp.Name = "Buddylist_PopUp"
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
        'FeaturePanel1 (parent PanelM1 in Select_MainPanel): diversion, info and profile panels
        '
        Me.FeaturePanel1.Controls.Add(Me.FeatureDiversionPanel)
        Me.FeaturePanel1.Controls.Add(Me.FeatureInfoPanel)
        Me.FeaturePanel1.Controls.Add(Me.FeatureProfilePanel)
        Me.FeaturePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeaturePanel1.Name = "FeaturePanel1"
        Me.FeaturePanel1.Visible = False
        Me.FeatureProfilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureProfilePanel.Name = "FeatureProfilePanel"
        Me.FeatureProfilePanel.Visible = False
        '
        'FeatureDiversionPanel (also shown in DiversionForm): header, FeatureDiversionLayout with
        'the diversion kinds (FeatureDiversionPanel2), the target (Diversion_UserData) and Apply/Close,
        'so the window sized from the layout (FeatureDiversionLayout_Resize) holds all three; the page scrolls to them
        '
        Me.FeatureDiversionPanel.Controls.Add(Me.FeatureDiversionLayout)
        Me.FeatureDiversionPanel.Controls.Add(Me.HeaderDiversion)
        Me.FeatureDiversionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureDiversionPanel.AutoScroll = True
        Me.FeatureDiversionPanel.Name = "FeatureDiversionPanel"
        Me.FeatureDiversionPanel.Visible = False
        Me.HeaderDiversion.Name = "HeaderDiversion"
        Me.FeatureDiversionLayout.AutoSize = True
        Me.FeatureDiversionLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FeatureDiversionLayout.ColumnCount = 1
        Me.FeatureDiversionLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
        Me.FeatureDiversionLayout.Controls.Add(Me.FeatureDiversionPanel2, 0, 0)
        Me.FeatureDiversionLayout.Controls.Add(Me.Diversion_UserData, 0, 1)
        Me.FeatureDiversionLayout.Controls.Add(Me.FeatureDiversionEditToolStrip, 0, 2)
        Me.FeatureDiversionLayout.Dock = System.Windows.Forms.DockStyle.Top
        Me.FeatureDiversionLayout.Name = "FeatureDiversionLayout"
        Me.FeatureDiversionLayout.Size = New System.Drawing.Size(310, 240)
        Me.FeatureDiversionPanel2.Controls.Add(Me.Diversion_grpDiversion)
        Me.FeatureDiversionPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureDiversionPanel2.Name = "FeatureDiversionPanel2"
        Me.FeatureDiversionPanel2.Size = New System.Drawing.Size(300, 170)
        Me.Diversion_UserData.DetailButtonVisible = True
        Me.Diversion_UserData.OpenPhonebookButtonVisible = True
        Me.Diversion_UserData.Name = "Diversion_UserData"
        Me.Diversion_grpDiversion.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_DiversionDirect, Me.Diversion_chkDirect, Me.lbl_DiversionOnBusy, Me.Diversion_chkBusyIntern, Me.Diversion_chkBusyExtern, Me.lbl_DiversionNoAnwser, Me.Diversion_chkNoAnswerIntern, Me.Diversion_chkNoAnswerExtern})
        Me.Diversion_grpDiversion.Location = New System.Drawing.Point(10, 5)
        Me.Diversion_grpDiversion.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Diversion_grpDiversion.Name = "Diversion_grpDiversion"
        Me.Diversion_grpDiversion.Size = New System.Drawing.Size(285, 160)
        Me.lbl_DiversionDirect.Location = New System.Drawing.Point(10, 22)
        Me.lbl_DiversionDirect.Name = "lbl_DiversionDirect"
        Me.lbl_DiversionDirect.Size = New System.Drawing.Size(110, 20)
        Me.Diversion_chkDirect.Location = New System.Drawing.Point(125, 20)
        Me.Diversion_chkDirect.Name = "Diversion_chkDirect"
        Me.Diversion_chkDirect.Size = New System.Drawing.Size(150, 20)
        Me.lbl_DiversionOnBusy.Location = New System.Drawing.Point(10, 67)
        Me.lbl_DiversionOnBusy.Name = "lbl_DiversionOnBusy"
        Me.lbl_DiversionOnBusy.Size = New System.Drawing.Size(110, 20)
        Me.Diversion_chkBusyIntern.Location = New System.Drawing.Point(125, 56)
        Me.Diversion_chkBusyIntern.Name = "Diversion_chkBusyIntern"
        Me.Diversion_chkBusyIntern.Size = New System.Drawing.Size(150, 20)
        Me.Diversion_chkBusyExtern.Location = New System.Drawing.Point(125, 78)
        Me.Diversion_chkBusyExtern.Name = "Diversion_chkBusyExtern"
        Me.Diversion_chkBusyExtern.Size = New System.Drawing.Size(150, 20)
        Me.lbl_DiversionNoAnwser.Location = New System.Drawing.Point(10, 117)
        Me.lbl_DiversionNoAnwser.Name = "lbl_DiversionNoAnwser"
        Me.lbl_DiversionNoAnwser.Size = New System.Drawing.Size(110, 20)
        Me.Diversion_chkNoAnswerIntern.Location = New System.Drawing.Point(125, 106)
        Me.Diversion_chkNoAnswerIntern.Name = "Diversion_chkNoAnswerIntern"
        Me.Diversion_chkNoAnswerIntern.Size = New System.Drawing.Size(150, 20)
        Me.Diversion_chkNoAnswerExtern.Location = New System.Drawing.Point(125, 128)
        Me.Diversion_chkNoAnswerExtern.Name = "Diversion_chkNoAnswerExtern"
        Me.Diversion_chkNoAnswerExtern.Size = New System.Drawing.Size(150, 20)
        Me.FeatureDiversionEditToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureDiversionEditToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FeatureDiversionEditToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FeatureDiversionEditButtonApply, Me.FeatureDiversionEditButtonClose})
        Me.FeatureDiversionEditToolStrip.Name = "FeatureDiversionEditToolStrip"
        Me.FeatureDiversionEditButtonApply.Name = "FeatureDiversionEditButtonApply"
        Me.FeatureDiversionEditButtonClose.Name = "FeatureDiversionEditButtonClose"
        '
        'FeatureInfoPanel (also shown in InfoForm): header, InfoBS_TabControl (its tabs are put in
        'on opening), Edit/OK/Cancel
        '
        Me.FeatureInfoPanel.Controls.Add(Me.InfoBS_TabControl)
        Me.FeatureInfoPanel.Controls.Add(Me.FeatureEditToolStrip)
        Me.FeatureInfoPanel.Controls.Add(Me.HeaderInfo)
        Me.FeatureInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeatureInfoPanel.Name = "FeatureInfoPanel"
        Me.FeatureInfoPanel.Visible = False
        Me.HeaderInfo.Name = "HeaderInfo"
        Me.InfoBS_TabControl.Controls.Add(Me.BSInfoTab)
        Me.InfoBS_TabControl.Controls.Add(Me.PresenceInfoTab)
        Me.InfoBS_TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoBS_TabControl.Name = "InfoBS_TabControl"
        Me.BSInfoTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.InfoBS_chkShowInfo, Me.InfoBS_txtInfoBS, Me.InfoBS_grpPreferredCommunication, Me.InfoBS_chkPopUp})
        Me.BSInfoTab.Name = "BSInfoTab"
        Me.InfoBS_chkShowInfo.Location = New System.Drawing.Point(10, 10)
        Me.InfoBS_chkShowInfo.Name = "InfoBS_chkShowInfo"
        Me.InfoBS_chkShowInfo.Size = New System.Drawing.Size(280, 20)
        Me.InfoBS_txtInfoBS.Location = New System.Drawing.Point(10, 32)
        Me.InfoBS_txtInfoBS.Multiline = True
        Me.InfoBS_txtInfoBS.Name = "InfoBS_txtInfoBS"
        Me.InfoBS_txtInfoBS.Size = New System.Drawing.Size(300, 40)
        Me.InfoBS_grpPreferredCommunication.Controls.AddRange(New System.Windows.Forms.Control() {Me.InfoBS_chkCallMeOn, Me.InfoBS_txtCallMeOn, Me.InfoBS_llblCallMeOn, Me.InfoBS_chkSMSTo, Me.InfoBS_txtSMSTo, Me.InfoBS_llblSMSTo, Me.InfoBS_chkEmailTo, Me.InfoBS_txtEmailTo, Me.InfoBS_llblEmailTo})
        Me.InfoBS_grpPreferredCommunication.Location = New System.Drawing.Point(10, 80)
        Me.InfoBS_grpPreferredCommunication.Name = "InfoBS_grpPreferredCommunication"
        Me.InfoBS_grpPreferredCommunication.Size = New System.Drawing.Size(300, 106)
        Me.InfoBS_chkCallMeOn.Location = New System.Drawing.Point(10, 20)
        Me.InfoBS_chkCallMeOn.Name = "InfoBS_chkCallMeOn"
        Me.InfoBS_chkCallMeOn.Size = New System.Drawing.Size(110, 20)
        Me.InfoBS_txtCallMeOn.Location = New System.Drawing.Point(125, 19)
        Me.InfoBS_txtCallMeOn.Name = "InfoBS_txtCallMeOn"
        Me.InfoBS_txtCallMeOn.Size = New System.Drawing.Size(165, 20)
        Me.InfoBS_llblCallMeOn.Location = New System.Drawing.Point(125, 22)
        Me.InfoBS_llblCallMeOn.Name = "InfoBS_llblCallMeOn"
        Me.InfoBS_llblCallMeOn.Size = New System.Drawing.Size(165, 18)
        Me.InfoBS_chkSMSTo.Location = New System.Drawing.Point(10, 48)
        Me.InfoBS_chkSMSTo.Name = "InfoBS_chkSMSTo"
        Me.InfoBS_chkSMSTo.Size = New System.Drawing.Size(110, 20)
        Me.InfoBS_txtSMSTo.Location = New System.Drawing.Point(125, 47)
        Me.InfoBS_txtSMSTo.Name = "InfoBS_txtSMSTo"
        Me.InfoBS_txtSMSTo.Size = New System.Drawing.Size(165, 20)
        Me.InfoBS_llblSMSTo.Location = New System.Drawing.Point(125, 50)
        Me.InfoBS_llblSMSTo.Name = "InfoBS_llblSMSTo"
        Me.InfoBS_llblSMSTo.Size = New System.Drawing.Size(165, 18)
        Me.InfoBS_chkEmailTo.Location = New System.Drawing.Point(10, 76)
        Me.InfoBS_chkEmailTo.Name = "InfoBS_chkEmailTo"
        Me.InfoBS_chkEmailTo.Size = New System.Drawing.Size(110, 20)
        Me.InfoBS_txtEmailTo.Location = New System.Drawing.Point(125, 75)
        Me.InfoBS_txtEmailTo.Name = "InfoBS_txtEmailTo"
        Me.InfoBS_txtEmailTo.Size = New System.Drawing.Size(165, 20)
        Me.InfoBS_llblEmailTo.Location = New System.Drawing.Point(125, 78)
        Me.InfoBS_llblEmailTo.Name = "InfoBS_llblEmailTo"
        Me.InfoBS_llblEmailTo.Size = New System.Drawing.Size(165, 18)
        Me.InfoBS_chkPopUp.Location = New System.Drawing.Point(10, 192)
        Me.InfoBS_chkPopUp.Name = "InfoBS_chkPopUp"
        Me.InfoBS_chkPopUp.Size = New System.Drawing.Size(280, 20)
        Me.PresenceInfoTab.Controls.Add(Me.Info_grpPredefinedInfo)
        Me.PresenceInfoTab.Name = "PresenceInfoTab"
        Me.Info_grpPredefinedInfo.Controls.AddRange(New System.Windows.Forms.Control() {Me.Info_chkPredef, Me.Info_radPredef1, Me.Info_radPredef2, Me.Info_radPredef3, Me.Info_radPredef4, Me.Info_radPredef5, Me.Info_radPredef6, Me.Info_radPredef7, Me.Info_radPredef8, Me.Info_lblDateTime, Me.Info_DateTimePicker1, Me.Info_FreeMessage})
        Me.Info_grpPredefinedInfo.Location = New System.Drawing.Point(10, 10)
        Me.Info_grpPredefinedInfo.Name = "Info_grpPredefinedInfo"
        Me.Info_grpPredefinedInfo.Size = New System.Drawing.Size(320, 250)
        Me.Info_chkPredef.Location = New System.Drawing.Point(10, 18)
        Me.Info_chkPredef.Name = "Info_chkPredef"
        Me.Info_chkPredef.Size = New System.Drawing.Size(200, 20)
        Dim PredefinedInfoNumber As Integer = 0
        For Each PredefinedInfo As RadioButton In New RadioButton() {Me.Info_radPredef1, Me.Info_radPredef2, Me.Info_radPredef3, Me.Info_radPredef4, Me.Info_radPredef5, Me.Info_radPredef6, Me.Info_radPredef7, Me.Info_radPredef8}
            PredefinedInfoNumber += 1
            PredefinedInfo.Location = New System.Drawing.Point(10, 20 + 22 * PredefinedInfoNumber)
            PredefinedInfo.Name = "Info_radPredef" & PredefinedInfoNumber
            PredefinedInfo.Size = New System.Drawing.Size(200, 20)
        Next
        Me.Info_lblDateTime.Location = New System.Drawing.Point(215, 44)
        Me.Info_lblDateTime.Name = "Info_lblDateTime"
        Me.Info_lblDateTime.Size = New System.Drawing.Size(100, 18)
        Me.Info_DateTimePicker1.Location = New System.Drawing.Point(215, 64)
        Me.Info_DateTimePicker1.Name = "Info_DateTimePicker1"
        Me.Info_DateTimePicker1.Size = New System.Drawing.Size(100, 20)
        Me.Info_FreeMessage.Location = New System.Drawing.Point(10, 222)
        Me.Info_FreeMessage.Name = "Info_FreeMessage"
        Me.Info_FreeMessage.Size = New System.Drawing.Size(300, 20)
        Me.FeatureEditToolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FeatureEditToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FeatureEditToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FeatureEditButtonEdit, Me.FeatureEditButtonSaveClose, Me.FeatureEditButtonClose})
        Me.FeatureEditToolStrip.Name = "FeatureEditToolStrip"
        Me.FeatureEditButtonEdit.Name = "FeatureEditButtonEdit"
        Me.FeatureEditButtonSaveClose.Name = "FeatureEditButtonSaveClose"
        Me.FeatureEditButtonClose.Name = "FeatureEditButtonClose"
        '
        'PowerDialerPanel (in PanelM2, shown with View_IntegratePowerDialer): header with the trunk
        'access code, Start/Stop/Properties and the count-down, the list grid (columns in the order
        'of enumPDColumn) with the note editor over it and the state count menu
        '
        Me.PanelM2.Controls.Add(Me.PowerDialerPanel)
        Me.PowerDialerPanel.Controls.Add(Me.PowerDialerGridView)
        Me.PowerDialerPanel.Controls.Add(Me.PowerDialerToolStrip1)
        Me.PowerDialerPanel.Controls.Add(Me.HeaderPowerDialer)
        Me.PowerDialerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PowerDialerPanel.Name = "PowerDialerPanel"
        Me.HeaderPowerDialer.Controls.Add(Me.PowerDialerHeaderTrunkAccessCode)
        Me.HeaderPowerDialer.Name = "HeaderPowerDialer"
        Me.PowerDialerHeaderTrunkAccessCode.AutoSize = True
        Me.PowerDialerHeaderTrunkAccessCode.BackColor = System.Drawing.Color.Transparent
        Me.PowerDialerHeaderTrunkAccessCode.Dock = System.Windows.Forms.DockStyle.Right
        Me.PowerDialerHeaderTrunkAccessCode.Name = "PowerDialerHeaderTrunkAccessCode"
        Me.PowerDialerToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PowerDialerToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PowerDialerToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PowerDialerToolStrip_Start, Me.PowerDialerToolStrip_Stop, Me.PowerDialerToolStrip_Properties, Me.PowerDialerProgressBar})
        Me.PowerDialerToolStrip1.Name = "PowerDialerToolStrip1"
        Me.PowerDialerToolStrip_Start.Name = "PowerDialerToolStrip_Start"
        Me.PowerDialerToolStrip_Start.Tag = New strucButtonTag
        Me.PowerDialerToolStrip_Stop.Name = "PowerDialerToolStrip_Stop"
        Me.PowerDialerToolStrip_Stop.Tag = New strucButtonTag
        Me.PowerDialerToolStrip_Properties.Name = "PowerDialerToolStrip_Properties"
        Me.PowerDialerProgressBar.Name = "PowerDialerProgressBar"
        Me.PowerDialerProgressBar.Visible = False
        Me.PowerDialerGridView.AllowUserToAddRows = False
        Me.PowerDialerGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PowerDialerGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {New System.Windows.Forms.DataGridViewTextBoxColumn, New System.Windows.Forms.DataGridViewImageColumn, New System.Windows.Forms.DataGridViewTextBoxColumn, New System.Windows.Forms.DataGridViewTextBoxColumn, New System.Windows.Forms.DataGridViewComboBoxColumn, New System.Windows.Forms.DataGridViewComboBoxColumn, New System.Windows.Forms.DataGridViewImageColumn, New System.Windows.Forms.DataGridViewTextBoxColumn})
        Me.PowerDialerGridView.Columns(1).DefaultCellStyle.NullValue = Nothing
        Me.PowerDialerGridView.Columns(6).DefaultCellStyle.NullValue = Nothing
        Me.PowerDialerGridView.ContextMenuStrip = Me.ContextMenuPowerDialer
        Me.PowerDialerGridView.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.PowerDialerGridView.Controls.Add(Me.PowerDialerNoteTextBox)
        Me.PowerDialerGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PowerDialerGridView.Name = "PowerDialerGridView"
        Me.PowerDialerGridView.RowHeadersVisible = False
        Me.PowerDialerNoteTextBox.Controls.Add(Me.PowerDialerNoteClose)
        Me.PowerDialerNoteTextBox.Multiline = True
        Me.PowerDialerNoteTextBox.Name = "PowerDialerNoteTextBox"
        Me.PowerDialerNoteTextBox.Visible = False
        Me.PowerDialerNoteClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.PowerDialerNoteClose.Name = "PowerDialerNoteClose"
        Me.PowerDialerNoteClose.Width = 16
        Me.ContextMenuPowerDialer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PowerDialer_All, Me.PowerDialer_New, Me.PowerDialer_InProgress, Me.PowerDialer_Failed, Me.PowerDialer_Blocked, Me.PowerDialer_Done})
        Me.ContextMenuPowerDialer.Name = "ContextMenuPowerDialer"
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
