<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser
        Me.ContextMenuStripCommunication = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Communication1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Communication2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.Communication3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Communication31ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Communication32ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Button18 = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ContextMenuStripCommunication.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.ForeColor = System.Drawing.Color.Black
        Me.TextBox2.Location = New System.Drawing.Point(115, 39)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(212, 20)
        Me.TextBox2.TabIndex = 9
        Me.TextBox2.Text = "777@203.0.113.113"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "edge.ico")
        Me.ImageList1.Images.SetKeyName(1, "edge2.ico")
        Me.ImageList1.Images.SetKeyName(2, "logo_116px.bmp")
        Me.ImageList1.Images.SetKeyName(3, "ArrowDown.bmp")
        Me.ImageList1.Images.SetKeyName(4, "BUTTONGREEN")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "BUTTONGREEN")
        Me.ImageList2.Images.SetKeyName(1, "Search16_32.ico")
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(401, 512)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(75, 23)
        Me.Button10.TabIndex = 38
        Me.Button10.Text = "Button10"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(284, 512)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(75, 23)
        Me.Button11.TabIndex = 41
        Me.Button11.Text = "Button11"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Location = New System.Drawing.Point(-17, 512)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(250, 250)
        Me.WebBrowser2.TabIndex = 40
        '
        'ContextMenuStripCommunication
        '
        Me.ContextMenuStripCommunication.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Communication1ToolStripMenuItem, Me.Communication2ToolStripMenuItem, Me.ToolStripMenuItem1, Me.Communication3ToolStripMenuItem})
        Me.ContextMenuStripCommunication.Name = "ContextMenuStripCommunication"
        Me.ContextMenuStripCommunication.Size = New System.Drawing.Size(164, 76)
        '
        'Communication1ToolStripMenuItem
        '
        Me.Communication1ToolStripMenuItem.Name = "Communication1ToolStripMenuItem"
        Me.Communication1ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.Communication1ToolStripMenuItem.Text = "Communication1"
        '
        'Communication2ToolStripMenuItem
        '
        Me.Communication2ToolStripMenuItem.Name = "Communication2ToolStripMenuItem"
        Me.Communication2ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.Communication2ToolStripMenuItem.Text = "Communication2"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 6)
        '
        'Communication3ToolStripMenuItem
        '
        Me.Communication3ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Communication31ToolStripMenuItem, Me.Communication32ToolStripMenuItem})
        Me.Communication3ToolStripMenuItem.Name = "Communication3ToolStripMenuItem"
        Me.Communication3ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.Communication3ToolStripMenuItem.Text = "Communication3"
        '
        'Communication31ToolStripMenuItem
        '
        Me.Communication31ToolStripMenuItem.Name = "Communication31ToolStripMenuItem"
        Me.Communication31ToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.Communication31ToolStripMenuItem.Text = "Communication31"
        '
        'Communication32ToolStripMenuItem
        '
        Me.Communication32ToolStripMenuItem.Name = "Communication32ToolStripMenuItem"
        Me.Communication32ToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.Communication32ToolStripMenuItem.Text = "Communication32"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(157, 184)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(75, 23)
        Me.Button18.TabIndex = 59
        Me.Button18.Text = "Button18"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(333, 1)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(243, 258)
        Me.TreeView1.TabIndex = 66
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(588, 271)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.WebBrowser2)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.TextBox2)
        Me.Name = "Form2"
        Me.Text = "Form2"
        Me.ContextMenuStripCommunication.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripCommunication As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Communication1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Communication2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Communication3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Communication31ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Communication32ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
End Class
