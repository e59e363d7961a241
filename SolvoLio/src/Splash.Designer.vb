<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Splash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Splash))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Transparent_timer = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.ToolStripSplash = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSplashOK = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ProductCode = New System.Windows.Forms.Label()
        Me.picEricsson = New System.Windows.Forms.PictureBox()
        Me.Timer_motion = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListSplash = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripSplash.SuspendLayout()
        CType(Me.picEricsson, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'Transparent_timer
        '
        Me.Transparent_timer.Enabled = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(119, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 53)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Phone"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DimGray
        Me.Label2.Location = New System.Drawing.Point(3, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 53)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Poly"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Location = New System.Drawing.Point(139, 17)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(151, 13)
        Me.lblVersion.TabIndex = 6
        Me.lblVersion.Text = "Version:  0.0.0.1"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ToolStripSplash
        '
        Me.ToolStripSplash.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStripSplash.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripSplash.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripSplash.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSplash.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplashOK})
        Me.ToolStripSplash.Location = New System.Drawing.Point(250, 151)
        Me.ToolStripSplash.Name = "ToolStripSplash"
        Me.ToolStripSplash.Size = New System.Drawing.Size(40, 25)
        Me.ToolStripSplash.TabIndex = 7
        Me.ToolStripSplash.Text = "ToolStrip1"
        '
        'ToolStripSplashOK
        '
        Me.ToolStripSplashOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplashOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplashOK.Name = "ToolStripSplashOK"
        Me.ToolStripSplashOK.Size = New System.Drawing.Size(37, 22)
        Me.ToolStripSplashOK.Text = "Close"
        '
        'lbl_ProductCode
        '
        Me.lbl_ProductCode.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ProductCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ProductCode.Location = New System.Drawing.Point(70, 30)
        Me.lbl_ProductCode.Name = "lbl_ProductCode"
        Me.lbl_ProductCode.Size = New System.Drawing.Size(220, 16)
        Me.lbl_ProductCode.TabIndex = 8
        Me.lbl_ProductCode.Text = "© Sample Telecom Ltd., 2010-2012"
        Me.lbl_ProductCode.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'picEricsson
        '
        Me.picEricsson.BackColor = System.Drawing.Color.Transparent
        Me.picEricsson.InitialImage = CType(resources.GetObject("picEricsson.InitialImage"), System.Drawing.Image)
        Me.picEricsson.Location = New System.Drawing.Point(14, 17)
        Me.picEricsson.Name = "picEricsson"
        Me.picEricsson.Size = New System.Drawing.Size(52, 50)
        Me.picEricsson.TabIndex = 9
        Me.picEricsson.TabStop = False
        '
        'Timer_motion
        '
        Me.Timer_motion.Enabled = True
        Me.Timer_motion.Interval = 50
        '
        'ImageListSplash
        '
        Me.ImageListSplash.ImageStream = CType(resources.GetObject("ImageListSplash.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSplash.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSplash.Images.SetKeyName(0, "SOLVOLIO")
        Me.ImageListSplash.Images.SetKeyName(1, "LANMEDIA")
        '
        'Splash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(299, 193)
        Me.Controls.Add(Me.picEricsson)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbl_ProductCode)
        Me.Controls.Add(Me.ToolStripSplash)
        Me.Controls.Add(Me.lblVersion)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Splash"
        Me.Opacity = 0R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ToolStripSplash.ResumeLayout(False)
        Me.ToolStripSplash.PerformLayout()
        CType(Me.picEricsson, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Transparent_timer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents ToolStripSplash As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSplashOK As System.Windows.Forms.ToolStripButton
    Private WithEvents lbl_ProductCode As System.Windows.Forms.Label
    Friend WithEvents picEricsson As System.Windows.Forms.PictureBox
    Friend WithEvents Timer_motion As System.Windows.Forms.Timer
    Friend WithEvents ImageListSplash As System.Windows.Forms.ImageList
End Class
