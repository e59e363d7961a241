<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuddyRemoveForm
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
        Me.lblBuddy = New System.Windows.Forms.Label
        Me.chkList = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkPhonebook = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblBuddy
        '
        Me.lblBuddy.AutoSize = True
        Me.lblBuddy.Location = New System.Drawing.Point(12, 9)
        Me.lblBuddy.Name = "lblBuddy"
        Me.lblBuddy.Size = New System.Drawing.Size(190, 13)
        Me.lblBuddy.TabIndex = 0
        Me.lblBuddy.Text = "Do you also want to remove the Buddy"
        '
        'chkList
        '
        Me.chkList.AutoSize = True
        Me.chkList.Location = New System.Drawing.Point(43, 59)
        Me.chkList.Name = "chkList"
        Me.chkList.Size = New System.Drawing.Size(159, 17)
        Me.chkList.TabIndex = 2
        Me.chkList.Text = "Remove from the Buddy List"
        Me.chkList.UseVisualStyleBackColor = True
        Me.chkList.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(42, 116)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(139, 116)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkPhonebook
        '
        Me.chkPhonebook.AutoSize = True
        Me.chkPhonebook.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkPhonebook.Enabled = False
        Me.chkPhonebook.Location = New System.Drawing.Point(43, 82)
        Me.chkPhonebook.Name = "chkPhonebook"
        Me.chkPhonebook.Size = New System.Drawing.Size(167, 17)
        Me.chkPhonebook.TabIndex = 5
        Me.chkPhonebook.Text = "Remove from the phone book"
        Me.chkPhonebook.UseVisualStyleBackColor = True
        Me.chkPhonebook.Visible = False
        '
        'BuddyRemoveForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(251, 151)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkPhonebook)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkList)
        Me.Controls.Add(Me.lblBuddy)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "BuddyRemoveForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BuddyRemove"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBuddy As System.Windows.Forms.Label
    Friend WithEvents chkList As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkPhonebook As System.Windows.Forms.CheckBox
End Class
