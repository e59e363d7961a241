<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuddyPropertyForm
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
        Me.cpBackcolor = New CustomPanelControl.CustomPanel
        Me.lblBackColor = New System.Windows.Forms.Label
        Me.ColorDialogBack = New System.Windows.Forms.ColorDialog
        Me.lblBuddyName = New System.Windows.Forms.Label
        Me.txtBuddyName = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblACDgroup = New System.Windows.Forms.Label
        Me.cboACDgroup = New System.Windows.Forms.ComboBox
        Me.UserDataDisplay1 = New SolvoLio.UserDataDisplay
        Me.Panel_OK_Close = New System.Windows.Forms.Panel
        Me.ToolStripOKCancel = New SolvoLio.clsToolStripEx
        Me.ToolStripButtonCancel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonOK = New System.Windows.Forms.ToolStripButton
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel_OK_Close.SuspendLayout()
        Me.ToolStripOKCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cpBackcolor
        '
        Me.cpBackcolor.BackColor2 = System.Drawing.Color.LightGray
        Me.cpBackcolor.BarHeight = 0
        Me.cpBackcolor.BorderColor = System.Drawing.Color.Silver
        Me.cpBackcolor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpBackcolor.Curvature = 3
        Me.cpBackcolor.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Fit
        Me.cpBackcolor.ForeGroundImageOffset = New System.Windows.Forms.Padding(0)
        Me.cpBackcolor.ForeGroundText = ""
        Me.cpBackcolor.ForeGroundTextAlignment = CustomPanelControl.CustomPanel.enumAlignment.Fit
        Me.cpBackcolor.ForeGroundTextMaxSize = New System.Drawing.Size(0, 0)
        Me.cpBackcolor.GradientMode = CustomPanelControl.LinearGradientMode.Vertical
        Me.cpBackcolor.HotAndClickColorEnabled = True
        Me.cpBackcolor.Location = New System.Drawing.Point(252, 27)
        Me.cpBackcolor.Name = "cpBackcolor"
        Me.cpBackcolor.Size = New System.Drawing.Size(97, 51)
        Me.cpBackcolor.TabIndex = 4
        '
        'lblBackColor
        '
        Me.lblBackColor.AutoSize = True
        Me.lblBackColor.Location = New System.Drawing.Point(249, 10)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(58, 13)
        Me.lblBackColor.TabIndex = 5
        Me.lblBackColor.Text = "Backcolor:"
        '
        'lblBuddyName
        '
        Me.lblBuddyName.AutoSize = True
        Me.lblBuddyName.Location = New System.Drawing.Point(15, 11)
        Me.lblBuddyName.Name = "lblBuddyName"
        Me.lblBuddyName.Size = New System.Drawing.Size(69, 13)
        Me.lblBuddyName.TabIndex = 6
        Me.lblBuddyName.Text = "Buddy name:"
        '
        'txtBuddyName
        '
        Me.txtBuddyName.Location = New System.Drawing.Point(18, 27)
        Me.txtBuddyName.Multiline = True
        Me.txtBuddyName.Name = "txtBuddyName"
        Me.txtBuddyName.Size = New System.Drawing.Size(199, 51)
        Me.txtBuddyName.TabIndex = 7
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.UserDataDisplay1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(408, 312)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblACDgroup)
        Me.Panel1.Controls.Add(Me.cboACDgroup)
        Me.Panel1.Controls.Add(Me.txtBuddyName)
        Me.Panel1.Controls.Add(Me.lblBuddyName)
        Me.Panel1.Controls.Add(Me.lblBackColor)
        Me.Panel1.Controls.Add(Me.cpBackcolor)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 169)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(402, 165)
        Me.Panel1.TabIndex = 0
        '
        'lblACDgroup
        '
        Me.lblACDgroup.AutoSize = True
        Me.lblACDgroup.BackColor = System.Drawing.Color.Transparent
        Me.lblACDgroup.Location = New System.Drawing.Point(15, 85)
        Me.lblACDgroup.Name = "lblACDgroup"
        Me.lblACDgroup.Size = New System.Drawing.Size(62, 13)
        Me.lblACDgroup.TabIndex = 9
        Me.lblACDgroup.Text = "ACD group:"
        '
        'cboACDgroup
        '
        Me.cboACDgroup.FormattingEnabled = True
        Me.cboACDgroup.Location = New System.Drawing.Point(18, 101)
        Me.cboACDgroup.Name = "cboACDgroup"
        Me.cboACDgroup.Size = New System.Drawing.Size(57, 21)
        Me.cboACDgroup.Sorted = True
        Me.cboACDgroup.TabIndex = 8
        '
        'UserDataDisplay1
        '
        Me.UserDataDisplay1.AddToPhonebookVisible = True
        Me.UserDataDisplay1.AllowedEdit = False
        Me.UserDataDisplay1.BackColor = System.Drawing.Color.Transparent
        Me.UserDataDisplay1.CurrentDataTyp = SolvoLio.UserDataDisplay.enumDataTyp.Caller
        Me.UserDataDisplay1.DetailButtonText = ""
        Me.UserDataDisplay1.DetailButtonVisible = False
        Me.UserDataDisplay1.Location = New System.Drawing.Point(20, 3)
        Me.UserDataDisplay1.Margin = New System.Windows.Forms.Padding(20, 3, 3, 3)
        Me.UserDataDisplay1.Name = "UserDataDisplay1"
        Me.UserDataDisplay1.NewPhoneDataCreated = False
        Me.UserDataDisplay1.OpenInPhonebookVisible = False
        Me.UserDataDisplay1.OpenPhonebookButtonVisible = False
        Me.UserDataDisplay1.PhoneData = Nothing
        Me.UserDataDisplay1.ResultPhonebook = Nothing
        Me.UserDataDisplay1.Size = New System.Drawing.Size(385, 160)
        Me.UserDataDisplay1.TabIndex = 8
        Me.UserDataDisplay1.ViewSmall = False
        Me.UserDataDisplay1.ViewVerySmallMode = False
        Me.UserDataDisplay1.ViewVerySmallMode2 = False
        Me.UserDataDisplay1.VisibleOnlyNumberField = False
        '
        'Panel_OK_Close
        '
        Me.Panel_OK_Close.Controls.Add(Me.ToolStripOKCancel)
        Me.Panel_OK_Close.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_OK_Close.Location = New System.Drawing.Point(0, 319)
        Me.Panel_OK_Close.Name = "Panel_OK_Close"
        Me.Panel_OK_Close.Size = New System.Drawing.Size(408, 29)
        Me.Panel_OK_Close.TabIndex = 11
        '
        'ToolStripOKCancel
        '
        Me.ToolStripOKCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ToolStripOKCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripOKCancel.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripOKCancel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonCancel, Me.ToolStripButtonOK})
        Me.ToolStripOKCancel.Location = New System.Drawing.Point(0, 4)
        Me.ToolStripOKCancel.Name = "ToolStripOKCancel"
        Me.ToolStripOKCancel.Size = New System.Drawing.Size(408, 25)
        Me.ToolStripOKCancel.TabIndex = 9
        Me.ToolStripOKCancel.Text = "Cancel"
        '
        'ToolStripButtonCancel
        '
        Me.ToolStripButtonCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCancel.Margin = New System.Windows.Forms.Padding(10, 1, 10, 2)
        Me.ToolStripButtonCancel.Name = "ToolStripButtonCancel"
        Me.ToolStripButtonCancel.Size = New System.Drawing.Size(43, 22)
        Me.ToolStripButtonCancel.Text = "Cancel"
        '
        'ToolStripButtonOK
        '
        Me.ToolStripButtonOK.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOK.Margin = New System.Windows.Forms.Padding(10, 1, 10, 2)
        Me.ToolStripButtonOK.Name = "ToolStripButtonOK"
        Me.ToolStripButtonOK.Size = New System.Drawing.Size(25, 22)
        Me.ToolStripButtonOK.Text = "OK"
        '
        'BuddyPropertyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 348)
        Me.Controls.Add(Me.Panel_OK_Close)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "BuddyPropertyForm"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "BuddyPropertyForm"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel_OK_Close.ResumeLayout(False)
        Me.Panel_OK_Close.PerformLayout()
        Me.ToolStripOKCancel.ResumeLayout(False)
        Me.ToolStripOKCancel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cpBackcolor As CustomPanelControl.CustomPanel
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents ColorDialogBack As System.Windows.Forms.ColorDialog
    Friend WithEvents lblBuddyName As System.Windows.Forms.Label
    Friend WithEvents txtBuddyName As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripOKCancel As clsToolStripEx
    Friend WithEvents ToolStripButtonCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblACDgroup As System.Windows.Forms.Label
    Friend WithEvents cboACDgroup As System.Windows.Forms.ComboBox
    Public WithEvents UserDataDisplay1 As SolvoLio.UserDataDisplay
    Friend WithEvents Panel_OK_Close As System.Windows.Forms.Panel

End Class
