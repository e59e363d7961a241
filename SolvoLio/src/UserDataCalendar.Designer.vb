<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserDataCalendar
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserDataCalendar))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.cmdRight = New System.Windows.Forms.Button
        Me.cmdLeft = New System.Windows.Forms.Button
        Me.lblOutlook = New System.Windows.Forms.Label
        Me.ToolStripCalendarClose = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonCalendarClose = New System.Windows.Forms.ToolStripButton
        Me.ToolStripCalendarClose.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 26)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(402, 217)
        Me.ListView1.TabIndex = 13
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Time"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Subject"
        Me.ColumnHeader2.Width = 250
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker1.Location = New System.Drawing.Point(26, 0)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(185, 22)
        Me.DateTimePicker1.TabIndex = 16
        '
        'cmdRight
        '
        Me.cmdRight.AutoSize = True
        Me.cmdRight.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRight.Location = New System.Drawing.Point(214, 0)
        Me.cmdRight.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.Size = New System.Drawing.Size(23, 23)
        Me.cmdRight.TabIndex = 17
        Me.cmdRight.Text = ">"
        Me.cmdRight.UseVisualStyleBackColor = True
        '
        'cmdLeft
        '
        Me.cmdLeft.AutoSize = True
        Me.cmdLeft.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLeft.Location = New System.Drawing.Point(0, 0)
        Me.cmdLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.Size = New System.Drawing.Size(23, 23)
        Me.cmdLeft.TabIndex = 18
        Me.cmdLeft.Text = "<"
        Me.cmdLeft.UseVisualStyleBackColor = True
        '
        'lblOutlook
        '
        Me.lblOutlook.Image = CType(resources.GetObject("lblOutlook.Image"), System.Drawing.Image)
        Me.lblOutlook.Location = New System.Drawing.Point(282, 0)
        Me.lblOutlook.Name = "lblOutlook"
        Me.lblOutlook.Size = New System.Drawing.Size(32, 32)
        Me.lblOutlook.TabIndex = 19
        Me.lblOutlook.Visible = False
        '
        'ToolStripCalendarClose
        '
        Me.ToolStripCalendarClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStripCalendarClose.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripCalendarClose.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripCalendarClose.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonCalendarClose})
        Me.ToolStripCalendarClose.Location = New System.Drawing.Point(362, 246)
        Me.ToolStripCalendarClose.Name = "ToolStripCalendarClose"
        Me.ToolStripCalendarClose.Size = New System.Drawing.Size(40, 25)
        Me.ToolStripCalendarClose.TabIndex = 20
        Me.ToolStripCalendarClose.Text = "ToolStrip1"
        '
        'ToolStripButtonCalendarClose
        '
        Me.ToolStripButtonCalendarClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonCalendarClose.Image = CType(resources.GetObject("ToolStripButtonCalendarClose.Image"), System.Drawing.Image)
        Me.ToolStripButtonCalendarClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCalendarClose.Name = "ToolStripButtonCalendarClose"
        Me.ToolStripButtonCalendarClose.Size = New System.Drawing.Size(37, 22)
        Me.ToolStripButtonCalendarClose.Text = "Close"
        '
        'UserDataCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ToolStripCalendarClose)
        Me.Controls.Add(Me.cmdLeft)
        Me.Controls.Add(Me.cmdRight)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.lblOutlook)
        Me.DoubleBuffered = True
        Me.Name = "UserDataCalendar"
        Me.Size = New System.Drawing.Size(402, 271)
        Me.ToolStripCalendarClose.ResumeLayout(False)
        Me.ToolStripCalendarClose.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents lblOutlook As System.Windows.Forms.Label
    Friend WithEvents ToolStripCalendarClose As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonCalendarClose As System.Windows.Forms.ToolStripButton

End Class
