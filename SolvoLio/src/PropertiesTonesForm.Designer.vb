<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertiesTonesForm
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
        Me.cboAudioDevice = New System.Windows.Forms.ComboBox
        Me.grpTones = New System.Windows.Forms.GroupBox
        Me.cmdDefault = New System.Windows.Forms.Button
        Me.cmdTest = New System.Windows.Forms.Button
        Me.grpTone = New System.Windows.Forms.GroupBox
        Me.lblAudioDeviceTone = New System.Windows.Forms.Label
        Me.cboAudioDeviceTone = New System.Windows.Forms.ComboBox
        Me.DataGridViewTone = New System.Windows.Forms.DataGridView
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Tone1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Tone2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Tone3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Tone4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.chkTones = New System.Windows.Forms.CheckBox
        Me.cboTones = New System.Windows.Forms.ComboBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblAudioOutGeneral = New System.Windows.Forms.Label
        Me.grpAudioDeviceGeneral = New System.Windows.Forms.GroupBox
        Me.grpTones.SuspendLayout()
        Me.grpTone.SuspendLayout()
        CType(Me.DataGridViewTone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAudioDeviceGeneral.SuspendLayout()
        Me.SuspendLayout()
        'cboAudioDevice
        Me.cboAudioDevice.FormattingEnabled = True
        Me.cboAudioDevice.Location = New System.Drawing.Point(12, 32)
        Me.cboAudioDevice.Name = "cboAudioDevice"
        Me.cboAudioDevice.Size = New System.Drawing.Size(234, 21)
        Me.cboAudioDevice.TabIndex = 0
        'grpTones
        Me.grpTones.Controls.Add(Me.cmdDefault)
        Me.grpTones.Controls.Add(Me.cmdTest)
        Me.grpTones.Controls.Add(Me.grpTone)
        Me.grpTones.Controls.Add(Me.cboTones)
        Me.grpTones.Location = New System.Drawing.Point(12, 12)
        Me.grpTones.Name = "grpTones"
        Me.grpTones.Size = New System.Drawing.Size(604, 287)
        Me.grpTones.TabIndex = 1
        Me.grpTones.TabStop = False
        Me.grpTones.Text = "Tones"
        'cmdDefault
        Me.cmdDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDefault.Location = New System.Drawing.Point(12, 227)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(113, 23)
        Me.cmdDefault.TabIndex = 7
        Me.cmdDefault.Text = "default"
        Me.cmdDefault.UseVisualStyleBackColor = True
        'cmdTest
        Me.cmdTest.AutoSize = True
        Me.cmdTest.Location = New System.Drawing.Point(12, 62)
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.Size = New System.Drawing.Size(75, 23)
        Me.cmdTest.TabIndex = 6
        Me.cmdTest.Text = "test"
        Me.cmdTest.UseVisualStyleBackColor = True
        'grpTone
        Me.grpTone.Controls.Add(Me.lblAudioDeviceTone)
        Me.grpTone.Controls.Add(Me.cboAudioDeviceTone)
        Me.grpTone.Controls.Add(Me.DataGridViewTone)
        Me.grpTone.Controls.Add(Me.chkTones)
        Me.grpTone.Location = New System.Drawing.Point(216, 11)
        Me.grpTone.Name = "grpTone"
        Me.grpTone.Size = New System.Drawing.Size(377, 254)
        Me.grpTone.TabIndex = 5
        Me.grpTone.TabStop = False
        'lblAudioDeviceTone
        Me.lblAudioDeviceTone.AutoSize = True
        Me.lblAudioDeviceTone.Location = New System.Drawing.Point(12, 201)
        Me.lblAudioDeviceTone.Name = "lblAudioDeviceTone"
        Me.lblAudioDeviceTone.Size = New System.Drawing.Size(39, 13)
        Me.lblAudioDeviceTone.TabIndex = 4
        Me.lblAudioDeviceTone.Text = "Label1"
        'cboAudioDeviceTone
        Me.cboAudioDeviceTone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAudioDeviceTone.FormattingEnabled = True
        Me.cboAudioDeviceTone.Location = New System.Drawing.Point(15, 217)
        Me.cboAudioDeviceTone.Name = "cboAudioDeviceTone"
        Me.cboAudioDeviceTone.Size = New System.Drawing.Size(228, 21)
        Me.cboAudioDeviceTone.TabIndex = 3
        'DataGridViewTone
        Me.DataGridViewTone.AllowUserToAddRows = False
        Me.DataGridViewTone.AllowUserToDeleteRows = False
        Me.DataGridViewTone.AllowUserToResizeColumns = False
        Me.DataGridViewTone.AllowUserToResizeRows = False
        Me.DataGridViewTone.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewTone.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridViewTone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Description, Me.Tone1, Me.Tone2, Me.Tone3, Me.Tone4})
        Me.DataGridViewTone.Location = New System.Drawing.Point(15, 51)
        Me.DataGridViewTone.Name = "DataGridViewTone"
        Me.DataGridViewTone.RowHeadersVisible = False
        Me.DataGridViewTone.Size = New System.Drawing.Size(339, 130)
        Me.DataGridViewTone.TabIndex = 1
        'Description
        Me.Description.HeaderText = "Column1"
        Me.Description.Name = "Description"
        'Tone1
        Me.Tone1.HeaderText = "Tone 1"
        Me.Tone1.Name = "Tone1"
        'Tone2
        Me.Tone2.HeaderText = "Tone 2"
        Me.Tone2.Name = "Tone2"
        'Tone3
        Me.Tone3.HeaderText = "Tone 3"
        Me.Tone3.Name = "Tone3"
        'Tone4
        Me.Tone4.HeaderText = "CTone 4"
        Me.Tone4.Name = "Tone4"
        'chkTones
        Me.chkTones.AutoSize = True
        Me.chkTones.Location = New System.Drawing.Point(15, 19)
        Me.chkTones.Name = "chkTones"
        Me.chkTones.Size = New System.Drawing.Size(15, 14)
        Me.chkTones.TabIndex = 2
        Me.chkTones.UseVisualStyleBackColor = True
        'cboTones
        Me.cboTones.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTones.FormattingEnabled = True
        Me.cboTones.Location = New System.Drawing.Point(12, 26)
        Me.cboTones.Name = "cboTones"
        Me.cboTones.Size = New System.Drawing.Size(194, 21)
        Me.cboTones.TabIndex = 0
        'cmdCancel
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(530, 313)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        'cmdOK
        Me.cmdOK.AutoSize = True
        Me.cmdOK.Location = New System.Drawing.Point(434, 313)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        'lblAudioOutGeneral
        Me.lblAudioOutGeneral.AutoSize = True
        Me.lblAudioOutGeneral.Location = New System.Drawing.Point(9, 16)
        Me.lblAudioOutGeneral.Name = "lblAudioOutGeneral"
        Me.lblAudioOutGeneral.Size = New System.Drawing.Size(98, 13)
        Me.lblAudioOutGeneral.TabIndex = 4
        Me.lblAudioOutGeneral.Text = "lblAudioOutGeneral"
        'grpAudioDeviceGeneral
        Me.grpAudioDeviceGeneral.Controls.Add(Me.cboAudioDevice)
        Me.grpAudioDeviceGeneral.Controls.Add(Me.lblAudioOutGeneral)
        Me.grpAudioDeviceGeneral.Location = New System.Drawing.Point(13, 289)
        Me.grpAudioDeviceGeneral.Name = "grpAudioDeviceGeneral"
        Me.grpAudioDeviceGeneral.Size = New System.Drawing.Size(267, 64)
        Me.grpAudioDeviceGeneral.TabIndex = 5
        Me.grpAudioDeviceGeneral.TabStop = False
        Me.grpAudioDeviceGeneral.Text = "Audio Signals"
        Me.grpAudioDeviceGeneral.Visible = False
        'PropertiesTonesForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(628, 348)
        Me.Controls.Add(Me.grpAudioDeviceGeneral)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.grpTones)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertiesTonesForm"
        Me.ShowIcon = False
        Me.Text = "PropertiesTonesForm"
        Me.grpTones.ResumeLayout(False)
        Me.grpTones.PerformLayout()
        Me.grpTone.ResumeLayout(False)
        Me.grpTone.PerformLayout()
        CType(Me.DataGridViewTone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAudioDeviceGeneral.ResumeLayout(False)
        Me.grpAudioDeviceGeneral.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboAudioDevice As System.Windows.Forms.ComboBox
    Friend WithEvents grpTones As System.Windows.Forms.GroupBox
    Friend WithEvents cboTones As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewTone As System.Windows.Forms.DataGridView
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tone1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tone2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tone3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tone4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkTones As System.Windows.Forms.CheckBox
    Friend WithEvents grpTone As System.Windows.Forms.GroupBox
    Friend WithEvents lblAudioDeviceTone As System.Windows.Forms.Label
    Friend WithEvents cboAudioDeviceTone As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblAudioOutGeneral As System.Windows.Forms.Label
    Friend WithEvents grpAudioDeviceGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTest As System.Windows.Forms.Button
    Friend WithEvents cmdDefault As System.Windows.Forms.Button

End Class
