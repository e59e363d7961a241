<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VideoForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Video_Panel = New System.Windows.Forms.Panel
        Me.custSend = New CustomPanelControl.CustomPanel
        Me.lblVideoSend = New System.Windows.Forms.Label
        Me.lblSend = New System.Windows.Forms.Label
        Me.lblSpace = New System.Windows.Forms.Label
        Me.custReceive = New CustomPanelControl.CustomPanel
        Me.lblVideoReceive = New System.Windows.Forms.Label
        Me.lblReceive = New System.Windows.Forms.Label
        Me.lblSpaceTop = New System.Windows.Forms.Label
        Me.lblGrip = New System.Windows.Forms.Label
        Me.PanelTools = New System.Windows.Forms.Panel
        Me.Video_SIPPanel = New System.Windows.Forms.Panel
        Me.lblSIPSend = New System.Windows.Forms.Label
        Me.lblSIPReceive = New System.Windows.Forms.Label
        Me.Video_Panel.SuspendLayout()
        Me.custSend.SuspendLayout()
        Me.custReceive.SuspendLayout()
        Me.PanelTools.SuspendLayout()
        Me.Video_SIPPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Video_Panel
        '
        Me.Video_Panel.AutoScroll = True
        Me.Video_Panel.BackColor = System.Drawing.Color.Transparent
        Me.Video_Panel.Controls.Add(Me.custSend)
        Me.Video_Panel.Controls.Add(Me.lblSend)
        Me.Video_Panel.Controls.Add(Me.lblSpace)
        Me.Video_Panel.Controls.Add(Me.custReceive)
        Me.Video_Panel.Controls.Add(Me.lblReceive)
        Me.Video_Panel.Controls.Add(Me.lblSpaceTop)
        Me.Video_Panel.Location = New System.Drawing.Point(227, 10)
        Me.Video_Panel.Name = "Video_Panel"
        Me.Video_Panel.Size = New System.Drawing.Size(274, 301)
        Me.Video_Panel.TabIndex = 20
        '
        'custSend
        '
        Me.custSend.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.custSend.BackColor = System.Drawing.Color.WhiteSmoke
        Me.custSend.BackColor2 = System.Drawing.Color.Gainsboro
        Me.custSend.BarHeight = 0
        Me.custSend.BorderColor = System.Drawing.Color.LightGray
        Me.custSend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.custSend.Controls.Add(Me.lblVideoSend)
        Me.custSend.Curvature = 5
        Me.custSend.Dock = System.Windows.Forms.DockStyle.Top
        Me.custSend.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Center
        Me.custSend.ForeGroundText = ""
        Me.custSend.ForeGroundTextMaxSize = New System.Drawing.Size(0, 0)
        Me.custSend.GradientMode = CustomPanelControl.LinearGradientMode.BackwardDiagonal
        Me.custSend.HotAndClickColorEnabled = False
        Me.custSend.Location = New System.Drawing.Point(0, 172)
        Me.custSend.Name = "custSend"
        Me.custSend.Size = New System.Drawing.Size(274, 100)
        Me.custSend.TabIndex = 19
        Me.custSend.Visible = False
        '
        'lblVideoSend
        '
        Me.lblVideoSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVideoSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVideoSend.ForeColor = System.Drawing.Color.LightGray
        Me.lblVideoSend.Location = New System.Drawing.Point(0, 0)
        Me.lblVideoSend.Name = "lblVideoSend"
        Me.lblVideoSend.Size = New System.Drawing.Size(274, 100)
        Me.lblVideoSend.TabIndex = 2
        Me.lblVideoSend.Text = "Video"
        Me.lblVideoSend.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSend
        '
        Me.lblSend.BackColor = System.Drawing.Color.Transparent
        Me.lblSend.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSend.Location = New System.Drawing.Point(0, 159)
        Me.lblSend.Name = "lblSend"
        Me.lblSend.Size = New System.Drawing.Size(274, 13)
        Me.lblSend.TabIndex = 18
        Me.lblSend.Visible = False
        '
        'lblSpace
        '
        Me.lblSpace.BackColor = System.Drawing.Color.Transparent
        Me.lblSpace.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpace.Location = New System.Drawing.Point(0, 136)
        Me.lblSpace.Name = "lblSpace"
        Me.lblSpace.Size = New System.Drawing.Size(274, 23)
        Me.lblSpace.TabIndex = 17
        '
        'custReceive
        '
        Me.custReceive.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.custReceive.BackColor = System.Drawing.Color.WhiteSmoke
        Me.custReceive.BackColor2 = System.Drawing.Color.Gainsboro
        Me.custReceive.BarHeight = 0
        Me.custReceive.BorderColor = System.Drawing.Color.LightGray
        Me.custReceive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.custReceive.Controls.Add(Me.lblVideoReceive)
        Me.custReceive.Curvature = 5
        Me.custReceive.Dock = System.Windows.Forms.DockStyle.Top
        Me.custReceive.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Center
        Me.custReceive.ForeGroundText = ""
        Me.custReceive.ForeGroundTextMaxSize = New System.Drawing.Size(0, 0)
        Me.custReceive.GradientMode = CustomPanelControl.LinearGradientMode.BackwardDiagonal
        Me.custReceive.HotAndClickColorEnabled = False
        Me.custReceive.Location = New System.Drawing.Point(0, 36)
        Me.custReceive.Name = "custReceive"
        Me.custReceive.Size = New System.Drawing.Size(274, 100)
        Me.custReceive.TabIndex = 15
        '
        'lblVideoReceive
        '
        Me.lblVideoReceive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVideoReceive.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVideoReceive.ForeColor = System.Drawing.Color.LightGray
        Me.lblVideoReceive.Location = New System.Drawing.Point(0, 0)
        Me.lblVideoReceive.Name = "lblVideoReceive"
        Me.lblVideoReceive.Size = New System.Drawing.Size(274, 100)
        Me.lblVideoReceive.TabIndex = 1
        Me.lblVideoReceive.Text = "Video"
        Me.lblVideoReceive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblReceive
        '
        Me.lblReceive.BackColor = System.Drawing.Color.Transparent
        Me.lblReceive.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReceive.Location = New System.Drawing.Point(0, 23)
        Me.lblReceive.Name = "lblReceive"
        Me.lblReceive.Size = New System.Drawing.Size(274, 13)
        Me.lblReceive.TabIndex = 14
        '
        'lblSpaceTop
        '
        Me.lblSpaceTop.BackColor = System.Drawing.Color.Transparent
        Me.lblSpaceTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpaceTop.Location = New System.Drawing.Point(0, 0)
        Me.lblSpaceTop.Name = "lblSpaceTop"
        Me.lblSpaceTop.Size = New System.Drawing.Size(274, 23)
        Me.lblSpaceTop.TabIndex = 13
        '
        'lblGrip
        '
        Me.lblGrip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrip.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblGrip.Location = New System.Drawing.Point(211, 3)
        Me.lblGrip.Name = "lblGrip"
        Me.lblGrip.Size = New System.Drawing.Size(60, 32)
        Me.lblGrip.TabIndex = 21
        Me.lblGrip.Text = "lblGrip"
        '
        'PanelTools
        '
        Me.PanelTools.BackColor = System.Drawing.Color.Transparent
        Me.PanelTools.Controls.Add(Me.lblGrip)
        Me.PanelTools.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelTools.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelTools.Location = New System.Drawing.Point(0, 388)
        Me.PanelTools.Name = "PanelTools"
        Me.PanelTools.Size = New System.Drawing.Size(274, 29)
        Me.PanelTools.TabIndex = 20
        '
        'Video_SIPPanel
        '
        Me.Video_SIPPanel.AutoScroll = True
        Me.Video_SIPPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Video_SIPPanel.BackColor = System.Drawing.Color.Transparent
        Me.Video_SIPPanel.Controls.Add(Me.lblSIPSend)
        Me.Video_SIPPanel.Controls.Add(Me.lblSIPReceive)
        Me.Video_SIPPanel.Location = New System.Drawing.Point(12, 26)
        Me.Video_SIPPanel.Name = "Video_SIPPanel"
        Me.Video_SIPPanel.Size = New System.Drawing.Size(183, 256)
        Me.Video_SIPPanel.TabIndex = 21
        '
        'lblSIPSend
        '
        Me.lblSIPSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSIPSend.BackColor = System.Drawing.Color.Transparent
        Me.lblSIPSend.Location = New System.Drawing.Point(0, 66)
        Me.lblSIPSend.Name = "lblSIPSend"
        Me.lblSIPSend.Size = New System.Drawing.Size(183, 18)
        Me.lblSIPSend.TabIndex = 19
        Me.lblSIPSend.Visible = False
        '
        'lblSIPReceive
        '
        Me.lblSIPReceive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSIPReceive.BackColor = System.Drawing.Color.Transparent
        Me.lblSIPReceive.Location = New System.Drawing.Point(0, 7)
        Me.lblSIPReceive.Name = "lblSIPReceive"
        Me.lblSIPReceive.Size = New System.Drawing.Size(183, 18)
        Me.lblSIPReceive.TabIndex = 15
        '
        'VideoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(274, 417)
        Me.ControlBox = False
        Me.Controls.Add(Me.Video_SIPPanel)
        Me.Controls.Add(Me.Video_Panel)
        Me.Controls.Add(Me.PanelTools)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VideoForm"
        Me.Opacity = 0
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "VideoForm"
        Me.Video_Panel.ResumeLayout(False)
        Me.custSend.ResumeLayout(False)
        Me.custSend.PerformLayout()
        Me.custReceive.ResumeLayout(False)
        Me.custReceive.PerformLayout()
        Me.PanelTools.ResumeLayout(False)
        Me.Video_SIPPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Video_Panel As System.Windows.Forms.Panel
    Friend WithEvents lblGrip As System.Windows.Forms.Label
    Friend WithEvents PanelTools As System.Windows.Forms.Panel
    Friend WithEvents custSend As CustomPanelControl.CustomPanel
    Friend WithEvents lblVideoSend As System.Windows.Forms.Label
    Friend WithEvents lblSend As System.Windows.Forms.Label
    Friend WithEvents lblSpace As System.Windows.Forms.Label
    Friend WithEvents custReceive As CustomPanelControl.CustomPanel
    Friend WithEvents lblVideoReceive As System.Windows.Forms.Label
    Friend WithEvents lblReceive As System.Windows.Forms.Label
    Friend WithEvents lblSpaceTop As System.Windows.Forms.Label
    Friend WithEvents Video_SIPPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSIPReceive As System.Windows.Forms.Label
    Friend WithEvents lblSIPSend As System.Windows.Forms.Label
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility
    Friend WithEvents VideoToolStrip1 As New SolvoLio.clsToolStripEx
    Friend WithEvents VideoToolStrip1Settings As New System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ContextMenuStripVideo1 As New System.Windows.Forms.ContextMenuStrip
    Friend CMSendVideo As New System.Windows.Forms.ToolStripMenuItem
    Friend CMShowMirror As New System.Windows.Forms.ToolStripMenuItem
    Friend CMVideoFormat As New System.Windows.Forms.ToolStripMenuItem
    Friend CM25 As New ToolStripMenuItem
    Friend CM50 As New ToolStripMenuItem
    Friend CM100 As New ToolStripMenuItem
    Friend CM200 As New ToolStripMenuItem
    Friend CM400 As New System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents lblLogoTop As New System.Windows.Forms.Label
    Friend WithEvents LogoLabel As New System.Windows.Forms.Label
    Friend WithEvents Logo1 As New System.Windows.Forms.PictureBox
    Friend WithEvents LogoWelralin As New System.Windows.Forms.PictureBox
    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMinimize As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMaximize As New CustomPanelControl.CustomPanel
End Class
