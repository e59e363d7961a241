<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.Protocol_cmdLogon = New System.Windows.Forms.Button()
        Me.Protocol_grpServer = New System.Windows.Forms.GroupBox()
        Me.Protocol_lblPassword = New System.Windows.Forms.Label()
        Me.Protocol_txtPassword = New System.Windows.Forms.TextBox()
        Me.Protocol_cmdDetectBSServer = New System.Windows.Forms.Button()
        Me.Protocol_lblDevice = New System.Windows.Forms.Label()
        Me.Protocol_lblBackStageServer = New System.Windows.Forms.Label()
        Me.Protocol_cboDevice = New System.Windows.Forms.ComboBox()
        Me.Protocol_cboBackStageServer = New System.Windows.Forms.ComboBox()
        Me.Protocol_lblTSAPIServer = New System.Windows.Forms.Label()
        Me.Protocol_cboTSAPIServer = New System.Windows.Forms.ComboBox()
        Me.Protocol_grpServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'Protocol_cmdLogon
        '
        Me.Protocol_cmdLogon.Location = New System.Drawing.Point(136, 210)
        Me.Protocol_cmdLogon.Name = "Protocol_cmdLogon"
        Me.Protocol_cmdLogon.Size = New System.Drawing.Size(75, 23)
        Me.Protocol_cmdLogon.TabIndex = 6
        Me.Protocol_cmdLogon.Text = "Logon"
        Me.Protocol_cmdLogon.UseVisualStyleBackColor = True
        '
        'Protocol_grpServer
        '
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblPassword)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_txtPassword)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cmdDetectBSServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblDevice)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblBackStageServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboDevice)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboBackStageServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_lblTSAPIServer)
        Me.Protocol_grpServer.Controls.Add(Me.Protocol_cboTSAPIServer)
        Me.Protocol_grpServer.Location = New System.Drawing.Point(12, 12)
        Me.Protocol_grpServer.Name = "Protocol_grpServer"
        Me.Protocol_grpServer.Size = New System.Drawing.Size(327, 176)
        Me.Protocol_grpServer.TabIndex = 11
        Me.Protocol_grpServer.TabStop = False
        '
        'Protocol_lblPassword
        '
        Me.Protocol_lblPassword.AutoSize = True
        Me.Protocol_lblPassword.Location = New System.Drawing.Point(22, 110)
        Me.Protocol_lblPassword.Name = "Protocol_lblPassword"
        Me.Protocol_lblPassword.Size = New System.Drawing.Size(81, 13)
        Me.Protocol_lblPassword.TabIndex = 19
        Me.Protocol_lblPassword.Text = "User Password:"
        '
        'Protocol_txtPassword
        '
        Me.Protocol_txtPassword.Location = New System.Drawing.Point(23, 125)
        Me.Protocol_txtPassword.Name = "Protocol_txtPassword"
        Me.Protocol_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Protocol_txtPassword.Size = New System.Drawing.Size(152, 20)
        Me.Protocol_txtPassword.TabIndex = 18
        '
        'Protocol_cmdDetectBSServer
        '
        Me.Protocol_cmdDetectBSServer.FlatAppearance.BorderSize = 0
        Me.Protocol_cmdDetectBSServer.Location = New System.Drawing.Point(175, 35)
        Me.Protocol_cmdDetectBSServer.Name = "Protocol_cmdDetectBSServer"
        Me.Protocol_cmdDetectBSServer.Size = New System.Drawing.Size(24, 24)
        Me.Protocol_cmdDetectBSServer.TabIndex = 15
        Me.Protocol_cmdDetectBSServer.UseVisualStyleBackColor = True
        '
        'Protocol_lblDevice
        '
        Me.Protocol_lblDevice.AutoSize = True
        Me.Protocol_lblDevice.Location = New System.Drawing.Point(191, 64)
        Me.Protocol_lblDevice.Name = "Protocol_lblDevice"
        Me.Protocol_lblDevice.Size = New System.Drawing.Size(44, 13)
        Me.Protocol_lblDevice.TabIndex = 14
        Me.Protocol_lblDevice.Text = "Device:"
        '
        'Protocol_lblBackStageServer
        '
        Me.Protocol_lblBackStageServer.AutoSize = True
        Me.Protocol_lblBackStageServer.Location = New System.Drawing.Point(20, 22)
        Me.Protocol_lblBackStageServer.Name = "Protocol_lblBackStageServer"
        Me.Protocol_lblBackStageServer.Size = New System.Drawing.Size(106, 13)
        Me.Protocol_lblBackStageServer.TabIndex = 12
        Me.Protocol_lblBackStageServer.Text = "RemoteAgent Server"
        '
        'Protocol_cboDevice
        '
        Me.Protocol_cboDevice.FormattingEnabled = True
        Me.Protocol_cboDevice.Location = New System.Drawing.Point(194, 79)
        Me.Protocol_cboDevice.Name = "Protocol_cboDevice"
        Me.Protocol_cboDevice.Size = New System.Drawing.Size(97, 21)
        Me.Protocol_cboDevice.TabIndex = 11
        '
        'Protocol_cboBackStageServer
        '
        Me.Protocol_cboBackStageServer.FormattingEnabled = True
        Me.Protocol_cboBackStageServer.Location = New System.Drawing.Point(22, 36)
        Me.Protocol_cboBackStageServer.Name = "Protocol_cboBackStageServer"
        Me.Protocol_cboBackStageServer.Size = New System.Drawing.Size(152, 21)
        Me.Protocol_cboBackStageServer.TabIndex = 11
        '
        'Protocol_lblTSAPIServer
        '
        Me.Protocol_lblTSAPIServer.AutoSize = True
        Me.Protocol_lblTSAPIServer.Location = New System.Drawing.Point(19, 64)
        Me.Protocol_lblTSAPIServer.Name = "Protocol_lblTSAPIServer"
        Me.Protocol_lblTSAPIServer.Size = New System.Drawing.Size(75, 13)
        Me.Protocol_lblTSAPIServer.TabIndex = 13
        Me.Protocol_lblTSAPIServer.Text = "TSAPI Server:"
        '
        'Protocol_cboTSAPIServer
        '
        Me.Protocol_cboTSAPIServer.FormattingEnabled = True
        Me.Protocol_cboTSAPIServer.Location = New System.Drawing.Point(22, 79)
        Me.Protocol_cboTSAPIServer.Name = "Protocol_cboTSAPIServer"
        Me.Protocol_cboTSAPIServer.Size = New System.Drawing.Size(153, 21)
        Me.Protocol_cboTSAPIServer.TabIndex = 12
        '
        'LoginForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 245)
        Me.Controls.Add(Me.Protocol_grpServer)
        Me.Controls.Add(Me.Protocol_cmdLogon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logon"
        Me.Protocol_grpServer.ResumeLayout(False)
        Me.Protocol_grpServer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Protocol_cmdLogon As System.Windows.Forms.Button
    Friend WithEvents Protocol_grpServer As System.Windows.Forms.GroupBox
    Friend WithEvents Protocol_lblPassword As System.Windows.Forms.Label
    Friend WithEvents Protocol_txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Protocol_cmdDetectBSServer As System.Windows.Forms.Button
    Friend WithEvents Protocol_lblDevice As System.Windows.Forms.Label
    Friend WithEvents Protocol_lblBackStageServer As System.Windows.Forms.Label
    Friend WithEvents Protocol_cboDevice As System.Windows.Forms.ComboBox
    Public WithEvents Protocol_cboBackStageServer As System.Windows.Forms.ComboBox
    Friend WithEvents Protocol_lblTSAPIServer As System.Windows.Forms.Label
    Friend WithEvents Protocol_cboTSAPIServer As System.Windows.Forms.ComboBox
End Class
