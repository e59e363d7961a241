<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertiesFieldsAddForm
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
        Me.components = New System.ComponentModel.Container
        Me.cmdAttribute = New System.Windows.Forms.Button
        Me.Phonebook_cboFieldPhone = New System.Windows.Forms.ComboBox
        Me.Phonebook_lblFieldPhone = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ContextMenuStripAttribute = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndefinedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BusinessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MobileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FaxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InternToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.QueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripAttribute.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAttribute
        '
        Me.cmdAttribute.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdAttribute.FlatAppearance.BorderSize = 0
        Me.cmdAttribute.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAttribute.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAttribute.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAttribute.Location = New System.Drawing.Point(207, 19)
        Me.cmdAttribute.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAttribute.Name = "cmdAttribute"
        Me.cmdAttribute.Size = New System.Drawing.Size(46, 56)
        Me.cmdAttribute.TabIndex = 15
        Me.cmdAttribute.Text = "Business"
        Me.cmdAttribute.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAttribute.UseVisualStyleBackColor = True
        '
        'Phonebook_cboFieldPhone
        '
        Me.Phonebook_cboFieldPhone.FormattingEnabled = True
        Me.Phonebook_cboFieldPhone.Location = New System.Drawing.Point(12, 35)
        Me.Phonebook_cboFieldPhone.Name = "Phonebook_cboFieldPhone"
        Me.Phonebook_cboFieldPhone.Size = New System.Drawing.Size(175, 21)
        Me.Phonebook_cboFieldPhone.TabIndex = 14
        '
        'Phonebook_lblFieldPhone
        '
        Me.Phonebook_lblFieldPhone.AutoSize = True
        Me.Phonebook_lblFieldPhone.Location = New System.Drawing.Point(9, 19)
        Me.Phonebook_lblFieldPhone.Name = "Phonebook_lblFieldPhone"
        Me.Phonebook_lblFieldPhone.Size = New System.Drawing.Size(40, 13)
        Me.Phonebook_lblFieldPhone.TabIndex = 13
        Me.Phonebook_lblFieldPhone.Text = "phone:"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(190, 127)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Button1"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(109, 127)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "Button2"
        Me.cmdOK.UseVisualStyleBackColor = True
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
        'PropertiesFieldsAddForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(278, 159)
        Me.Controls.Add(Me.cmdAttribute)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Phonebook_lblFieldPhone)
        Me.Controls.Add(Me.Phonebook_cboFieldPhone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PropertiesFieldsAddForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PropertiesFieldsAddForm"
        Me.ContextMenuStripAttribute.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAttribute As System.Windows.Forms.Button
    Friend WithEvents Phonebook_cboFieldPhone As System.Windows.Forms.ComboBox
    Friend WithEvents Phonebook_lblFieldPhone As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripAttribute As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndefinedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BusinessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MobileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FaxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InternToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
