<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ProfileBaseForm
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
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cboProfileBase = New System.Windows.Forms.ComboBox
        Me.lblProfileBase = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(219, 92)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(129, 92)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cboProfileBase
        '
        Me.cboProfileBase.FormattingEnabled = True
        Me.cboProfileBase.Location = New System.Drawing.Point(12, 39)
        Me.cboProfileBase.Name = "cboProfileBase"
        Me.cboProfileBase.Size = New System.Drawing.Size(282, 21)
        Me.cboProfileBase.TabIndex = 2
        '
        'lblProfileBase
        '
        Me.lblProfileBase.AutoSize = True
        Me.lblProfileBase.Location = New System.Drawing.Point(12, 23)
        Me.lblProfileBase.Name = "lblProfileBase"
        Me.lblProfileBase.Size = New System.Drawing.Size(140, 13)
        Me.lblProfileBase.TabIndex = 3
        Me.lblProfileBase.Text = "The new profile is based on:"
        '
        'ProfileBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(306, 132)
        Me.Controls.Add(Me.lblProfileBase)
        Me.Controls.Add(Me.cboProfileBase)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ProfileBaseForm"
        Me.ShowInTaskbar = False
        Me.Text = "ProfileBaseForm"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cboProfileBase As System.Windows.Forms.ComboBox
    Friend WithEvents lblProfileBase As System.Windows.Forms.Label
End Class
