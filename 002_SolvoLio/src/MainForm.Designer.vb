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
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(657, 441)
        Me.ControlBox = False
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
