<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuddyForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuddyForm))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblBuddyHelp = New System.Windows.Forms.Label
        Me.cmdProperties = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblGrip = New System.Windows.Forms.Label
        Me.Timer_HelpText = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.lblBuddyHelp)
        Me.Panel1.Controls.Add(Me.cmdProperties)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(491, 100)
        Me.Panel1.TabIndex = 0
        '
        'lblBuddyHelp
        '
        Me.lblBuddyHelp.AutoSize = True
        Me.lblBuddyHelp.Enabled = False
        Me.lblBuddyHelp.Location = New System.Drawing.Point(32, 53)
        Me.lblBuddyHelp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 20)
        Me.lblBuddyHelp.Name = "lblBuddyHelp"
        Me.lblBuddyHelp.Size = New System.Drawing.Size(549, 13)
        Me.lblBuddyHelp.TabIndex = 1
        Me.lblBuddyHelp.Text = "First drag contacts from a phone book and drop into a Buddy group. Second drag/dro" & _
            "p the Buddy into a cell below." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cmdProperties
        '
        Me.cmdProperties.AutoSize = True
        Me.cmdProperties.FlatAppearance.BorderSize = 0
        Me.cmdProperties.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProperties.Location = New System.Drawing.Point(423, 9)
        Me.cmdProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(65, 23)
        Me.cmdProperties.TabIndex = 0
        Me.cmdProperties.Text = "Properties"
        Me.cmdProperties.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.cmdProperties.UseVisualStyleBackColor = True
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 100)
        Me.Splitter1.MinExtra = 5
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(491, 10)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.lblGrip)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 110)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(8, 3, 8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(491, 369)
        Me.Panel2.TabIndex = 2
        '
        'lblGrip
        '
        Me.lblGrip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrip.Location = New System.Drawing.Point(459, 337)
        Me.lblGrip.Name = "lblGrip"
        Me.lblGrip.Size = New System.Drawing.Size(32, 32)
        Me.lblGrip.TabIndex = 4
        '
        'Timer_HelpText
        '
        Me.Timer_HelpText.Interval = 1000
        '
        'BuddyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(491, 479)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "BuddyForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "BuddyForm"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblGrip As System.Windows.Forms.Label
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
    Friend WithEvents lblBuddyHelp As System.Windows.Forms.Label
    Friend WithEvents Timer_HelpText As System.Windows.Forms.Timer
End Class
