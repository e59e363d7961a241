<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeatureForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkInstantMessaging = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkPowerDialer = New System.Windows.Forms.CheckBox
        Me.chkTAPI = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkInstantMessaging
        '
        Me.chkInstantMessaging.AutoSize = True
        Me.chkInstantMessaging.Location = New System.Drawing.Point(26, 26)
        Me.chkInstantMessaging.Name = "chkInstantMessaging"
        Me.chkInstantMessaging.Size = New System.Drawing.Size(104, 17)
        Me.chkInstantMessaging.TabIndex = 0
        Me.chkInstantMessaging.Text = "Instant Message"
        Me.chkInstantMessaging.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(38, 173)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Button1"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkPowerDialer
        '
        Me.chkPowerDialer.AutoSize = True
        Me.chkPowerDialer.Location = New System.Drawing.Point(26, 49)
        Me.chkPowerDialer.Name = "chkPowerDialer"
        Me.chkPowerDialer.Size = New System.Drawing.Size(86, 17)
        Me.chkPowerDialer.TabIndex = 2
        Me.chkPowerDialer.Text = "Power Dialer"
        Me.chkPowerDialer.UseVisualStyleBackColor = True
        '
        'chkTAPI
        '
        Me.chkTAPI.AutoSize = True
        Me.chkTAPI.Location = New System.Drawing.Point(26, 72)
        Me.chkTAPI.Name = "chkTAPI"
        Me.chkTAPI.Size = New System.Drawing.Size(50, 17)
        Me.chkTAPI.TabIndex = 3
        Me.chkTAPI.Text = "TAPI"
        Me.chkTAPI.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(125, 173)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Button1"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'FeatureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(212, 208)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkTAPI)
        Me.Controls.Add(Me.chkPowerDialer)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkInstantMessaging)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FeatureForm"
        Me.ShowInTaskbar = False
        Me.Text = "Features"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkInstantMessaging As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkPowerDialer As System.Windows.Forms.CheckBox
    Friend WithEvents chkTAPI As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
