<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserInstantMessage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserInstantMessage))
        Me.RTFMessage = New System.Windows.Forms.RichTextBox
        Me.ContextMenuInstantMessage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.InsertImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemZoom25 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemZoom50 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemZoom100 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemZoom200 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemZoom400 = New System.Windows.Forms.ToolStripMenuItem
        Me.lblMessage = New System.Windows.Forms.Label
        Me.RTFMessageSend = New System.Windows.Forms.RichTextBox
        Me.lblSend = New System.Windows.Forms.Label
        Me.ToolStripEmoticons = New System.Windows.Forms.ToolStrip
        Me.ToolStripDropDownEmoticons = New System.Windows.Forms.ToolStripDropDownButton
        Me.ContextMenuEmoticons = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonForeColor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonBackColor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonBold = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonItalic = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonUnderlined = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonFont = New System.Windows.Forms.ToolStripButton
        Me.ImageListEmoticons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialogForeColor = New System.Windows.Forms.ColorDialog
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ContextMenuInstantMessage.SuspendLayout()
        Me.ToolStripEmoticons.SuspendLayout()
        Me.ContextMenuEmoticons.SuspendLayout()
        Me.SuspendLayout()
        '
        'RTFMessage
        '
        Me.RTFMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RTFMessage.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RTFMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTFMessage.ContextMenuStrip = Me.ContextMenuInstantMessage
        Me.RTFMessage.Location = New System.Drawing.Point(0, 16)
        Me.RTFMessage.MinimumSize = New System.Drawing.Size(30, 30)
        Me.RTFMessage.Name = "RTFMessage"
        Me.RTFMessage.ReadOnly = True
        Me.RTFMessage.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTFMessage.Size = New System.Drawing.Size(548, 180)
        Me.RTFMessage.TabIndex = 0
        Me.RTFMessage.Text = ""
        '
        'ContextMenuInstantMessage
        '
        Me.ContextMenuInstantMessage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripMenuItem1, Me.ClearWindowToolStripMenuItem, Me.ToolStripMenuItem5, Me.InsertImageToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItemZoom25, Me.ToolStripMenuItemZoom50, Me.ToolStripMenuItemZoom100, Me.ToolStripMenuItemZoom200, Me.ToolStripMenuItemZoom400})
        Me.ContextMenuInstantMessage.Name = "ContextMenuInstantMessage"
        Me.ContextMenuInstantMessage.Size = New System.Drawing.Size(179, 264)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(175, 6)
        '
        'ClearWindowToolStripMenuItem
        '
        Me.ClearWindowToolStripMenuItem.Name = "ClearWindowToolStripMenuItem"
        Me.ClearWindowToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ClearWindowToolStripMenuItem.Text = "Clear Window"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(175, 6)
        '
        'InsertImageToolStripMenuItem
        '
        Me.InsertImageToolStripMenuItem.Name = "InsertImageToolStripMenuItem"
        Me.InsertImageToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.InsertImageToolStripMenuItem.Text = "Insert Image File..."
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(175, 6)
        '
        'ToolStripMenuItemZoom25
        '
        Me.ToolStripMenuItemZoom25.Name = "ToolStripMenuItemZoom25"
        Me.ToolStripMenuItemZoom25.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItemZoom25.Text = "25 %"
        '
        'ToolStripMenuItemZoom50
        '
        Me.ToolStripMenuItemZoom50.Name = "ToolStripMenuItemZoom50"
        Me.ToolStripMenuItemZoom50.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItemZoom50.Text = "50 %"
        '
        'ToolStripMenuItemZoom100
        '
        Me.ToolStripMenuItemZoom100.Name = "ToolStripMenuItemZoom100"
        Me.ToolStripMenuItemZoom100.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItemZoom100.Text = "100 %"
        '
        'ToolStripMenuItemZoom200
        '
        Me.ToolStripMenuItemZoom200.Name = "ToolStripMenuItemZoom200"
        Me.ToolStripMenuItemZoom200.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItemZoom200.Text = "200 %"
        '
        'ToolStripMenuItemZoom400
        '
        Me.ToolStripMenuItemZoom400.Name = "ToolStripMenuItemZoom400"
        Me.ToolStripMenuItemZoom400.Size = New System.Drawing.Size(178, 22)
        Me.ToolStripMenuItemZoom400.Text = "400 %"
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(40, 13)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "Dialog:"
        '
        'RTFMessageSend
        '
        Me.RTFMessageSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RTFMessageSend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTFMessageSend.ContextMenuStrip = Me.ContextMenuInstantMessage
        Me.RTFMessageSend.EnableAutoDragDrop = True
        Me.RTFMessageSend.Location = New System.Drawing.Point(0, 239)
        Me.RTFMessageSend.Name = "RTFMessageSend"
        Me.RTFMessageSend.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTFMessageSend.Size = New System.Drawing.Size(548, 58)
        Me.RTFMessageSend.TabIndex = 2
        Me.RTFMessageSend.Text = ""
        '
        'lblSend
        '
        Me.lblSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSend.AutoSize = True
        Me.lblSend.Location = New System.Drawing.Point(0, 223)
        Me.lblSend.Name = "lblSend"
        Me.lblSend.Size = New System.Drawing.Size(91, 13)
        Me.lblSend.TabIndex = 3
        Me.lblSend.Text = "Message to send:"
        '
        'ToolStripEmoticons
        '
        Me.ToolStripEmoticons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStripEmoticons.AutoSize = False
        Me.ToolStripEmoticons.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripEmoticons.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripEmoticons.ImageScalingSize = New System.Drawing.Size(25, 25)
        Me.ToolStripEmoticons.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownEmoticons, Me.ToolStripSeparator1, Me.ToolStripButtonForeColor, Me.ToolStripButtonBackColor, Me.ToolStripSeparator2, Me.ToolStripButtonBold, Me.ToolStripButtonItalic, Me.ToolStripButtonUnderlined, Me.ToolStripSeparator3, Me.ToolStripButtonFont})
        Me.ToolStripEmoticons.Location = New System.Drawing.Point(119, 207)
        Me.ToolStripEmoticons.MaximumSize = New System.Drawing.Size(348, 44)
        Me.ToolStripEmoticons.Name = "ToolStripEmoticons"
        Me.ToolStripEmoticons.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripEmoticons.Size = New System.Drawing.Size(348, 33)
        Me.ToolStripEmoticons.TabIndex = 4
        Me.ToolStripEmoticons.Text = "ToolStrip1"
        '
        'ToolStripDropDownEmoticons
        '
        Me.ToolStripDropDownEmoticons.AutoSize = False
        Me.ToolStripDropDownEmoticons.DropDown = Me.ContextMenuEmoticons
        Me.ToolStripDropDownEmoticons.Image = CType(resources.GetObject("ToolStripDropDownEmoticons.Image"), System.Drawing.Image)
        Me.ToolStripDropDownEmoticons.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownEmoticons.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripDropDownEmoticons.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripDropDownEmoticons.Name = "ToolStripDropDownEmoticons"
        Me.ToolStripDropDownEmoticons.Size = New System.Drawing.Size(38, 29)
        Me.ToolStripDropDownEmoticons.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ContextMenuEmoticons
        '
        Me.ContextMenuEmoticons.ImageScalingSize = New System.Drawing.Size(25, 25)
        Me.ContextMenuEmoticons.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4})
        Me.ContextMenuEmoticons.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ContextMenuEmoticons.MaximumSize = New System.Drawing.Size(32, 0)
        Me.ContextMenuEmoticons.Name = "ContextMenuEmoticons"
        Me.ContextMenuEmoticons.OwnerItem = Me.ToolStripDropDownEmoticons
        Me.ContextMenuEmoticons.Size = New System.Drawing.Size(32, 100)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuItem2.Image = CType(resources.GetObject("ToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(100, 32)
        Me.ToolStripMenuItem2.Text = "1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuItem3.Image = CType(resources.GetObject("ToolStripMenuItem3.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(100, 32)
        Me.ToolStripMenuItem3.Text = "2"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuItem4.Image = CType(resources.GetObject("ToolStripMenuItem4.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(100, 32)
        Me.ToolStripMenuItem4.Text = "3"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'ToolStripButtonForeColor
        '
        Me.ToolStripButtonForeColor.AutoSize = False
        Me.ToolStripButtonForeColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonForeColor.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButtonForeColor.Image = CType(resources.GetObject("ToolStripButtonForeColor.Image"), System.Drawing.Image)
        Me.ToolStripButtonForeColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonForeColor.Name = "ToolStripButtonForeColor"
        Me.ToolStripButtonForeColor.Size = New System.Drawing.Size(29, 29)
        Me.ToolStripButtonForeColor.Text = "A"
        '
        'ToolStripButtonBackColor
        '
        Me.ToolStripButtonBackColor.AutoSize = False
        Me.ToolStripButtonBackColor.BackColor = System.Drawing.Color.Maroon
        Me.ToolStripButtonBackColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.ToolStripButtonBackColor.Image = CType(resources.GetObject("ToolStripButtonBackColor.Image"), System.Drawing.Image)
        Me.ToolStripButtonBackColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBackColor.Name = "ToolStripButtonBackColor"
        Me.ToolStripButtonBackColor.Size = New System.Drawing.Size(20, 20)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'ToolStripButtonBold
        '
        Me.ToolStripButtonBold.AutoSize = False
        Me.ToolStripButtonBold.CheckOnClick = True
        Me.ToolStripButtonBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonBold.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonBold.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonBold.Name = "ToolStripButtonBold"
        Me.ToolStripButtonBold.Size = New System.Drawing.Size(29, 29)
        Me.ToolStripButtonBold.Text = "ToolStripButton1"
        '
        'ToolStripButtonItalic
        '
        Me.ToolStripButtonItalic.AutoSize = False
        Me.ToolStripButtonItalic.CheckOnClick = True
        Me.ToolStripButtonItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonItalic.Image = CType(resources.GetObject("ToolStripButtonItalic.Image"), System.Drawing.Image)
        Me.ToolStripButtonItalic.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonItalic.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonItalic.Name = "ToolStripButtonItalic"
        Me.ToolStripButtonItalic.Size = New System.Drawing.Size(29, 29)
        Me.ToolStripButtonItalic.Text = "ToolStripButton1"
        '
        'ToolStripButtonUnderlined
        '
        Me.ToolStripButtonUnderlined.AutoSize = False
        Me.ToolStripButtonUnderlined.CheckOnClick = True
        Me.ToolStripButtonUnderlined.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUnderlined.Image = CType(resources.GetObject("ToolStripButtonUnderlined.Image"), System.Drawing.Image)
        Me.ToolStripButtonUnderlined.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonUnderlined.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonUnderlined.Name = "ToolStripButtonUnderlined"
        Me.ToolStripButtonUnderlined.Size = New System.Drawing.Size(29, 29)
        Me.ToolStripButtonUnderlined.Text = "ToolStripButton1"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        'ToolStripButtonFont
        '
        Me.ToolStripButtonFont.AutoSize = False
        Me.ToolStripButtonFont.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonFont.Image = CType(resources.GetObject("ToolStripButtonFont.Image"), System.Drawing.Image)
        Me.ToolStripButtonFont.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFont.Name = "ToolStripButtonFont"
        Me.ToolStripButtonFont.Size = New System.Drawing.Size(123, 29)
        Me.ToolStripButtonFont.Text = "Font"
        Me.ToolStripButtonFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageListEmoticons
        '
        Me.ImageListEmoticons.ImageStream = CType(resources.GetObject("ImageListEmoticons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListEmoticons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListEmoticons.Images.SetKeyName(0, "SMILEY1")
        Me.ImageListEmoticons.Images.SetKeyName(1, "Smiley9.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(2, "Smiley2.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(3, "Smiley3.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(4, "Smiley5.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(5, "Smiley6.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(6, "Smiley7.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(7, "Smiley8.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(8, "Smiley10.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(9, "Smiley11.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(10, "Smiley12.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(11, "Smiley13.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(12, "Smiley14.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(13, "Smiley15.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(14, "Smiley16.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(15, "Smiley17.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(16, "Smiley18.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(17, "Smiley19.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(18, "Smiley20.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(19, "Smiley21.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(20, "Smiley22.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(21, "Smiley23.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(22, "Smiley24.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(23, "Smiley25.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(24, "Smiley26.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(25, "Smiley27.PNG")
        Me.ImageListEmoticons.Images.SetKeyName(26, "Smiley28.PNG")
        '
        'ImageListToolbar
        '
        Me.ImageListToolbar.ImageStream = CType(resources.GetObject("ImageListToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListToolbar.Images.SetKeyName(0, "UNDERLINED")
        Me.ImageListToolbar.Images.SetKeyName(1, "BOLD")
        Me.ImageListToolbar.Images.SetKeyName(2, "ITALICS")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'UserInstantMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.RTFMessage)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.RTFMessageSend)
        Me.Controls.Add(Me.lblSend)
        Me.Controls.Add(Me.ToolStripEmoticons)
        Me.MinimumSize = New System.Drawing.Size(0, 100)
        Me.Name = "UserInstantMessage"
        Me.Size = New System.Drawing.Size(551, 300)
        Me.ContextMenuInstantMessage.ResumeLayout(False)
        Me.ToolStripEmoticons.ResumeLayout(False)
        Me.ToolStripEmoticons.PerformLayout()
        Me.ContextMenuEmoticons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents RTFMessageSend As System.Windows.Forms.RichTextBox
    Friend WithEvents lblSend As System.Windows.Forms.Label
    Friend WithEvents ContextMenuInstantMessage As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripEmoticons As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownEmoticons As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ContextMenuEmoticons As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageListEmoticons As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListToolbar As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonUnderlined As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RTFMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripButtonForeColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonBackColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColorDialogForeColor As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolStripButtonFont As System.Windows.Forms.ToolStripButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemZoom25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoom50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoom100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoom200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoom400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
