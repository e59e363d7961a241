<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageInputForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageInputForm))
        Me.txtInputString = New System.Windows.Forms.TextBox()
        Me.lblInputString = New System.Windows.Forms.Label()
        Me.ToolStripGeneral = New SolvoLio.clsToolStripEx()
        Me.ToolStripButtonCancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonOK = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripGeneral.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtInputString
        '
        Me.txtInputString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputString.Location = New System.Drawing.Point(12, 34)
        Me.txtInputString.Name = "txtInputString"
        Me.txtInputString.Size = New System.Drawing.Size(193, 20)
        Me.txtInputString.TabIndex = 2
        '
        'lblInputString
        '
        Me.lblInputString.AutoSize = True
        Me.lblInputString.Location = New System.Drawing.Point(11, 18)
        Me.lblInputString.Name = "lblInputString"
        Me.lblInputString.Size = New System.Drawing.Size(34, 13)
        Me.lblInputString.TabIndex = 3
        Me.lblInputString.Text = "Input:"
        '
        'ToolStripGeneral
        '
        Me.ToolStripGeneral.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripGeneral.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGeneral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonCancel, Me.ToolStripButtonOK})
        Me.ToolStripGeneral.Location = New System.Drawing.Point(0, 81)
        Me.ToolStripGeneral.Name = "ToolStripGeneral"
        Me.ToolStripGeneral.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGeneral.Size = New System.Drawing.Size(217, 25)
        Me.ToolStripGeneral.TabIndex = 1
        Me.ToolStripGeneral.Text = "ToolStrip1"
        '
        'ToolStripButtonCancel
        '
        Me.ToolStripButtonCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonCancel.AutoSize = False
        Me.ToolStripButtonCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonCancel.Image = CType(resources.GetObject("ToolStripButtonCancel.Image"), System.Drawing.Image)
        Me.ToolStripButtonCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCancel.Name = "ToolStripButtonCancel"
        Me.ToolStripButtonCancel.Size = New System.Drawing.Size(70, 22)
        Me.ToolStripButtonCancel.Text = "Close"
        '
        'ToolStripButtonOK
        '
        Me.ToolStripButtonOK.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonOK.Image = CType(resources.GetObject("ToolStripButtonOK.Image"), System.Drawing.Image)
        Me.ToolStripButtonOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOK.Name = "ToolStripButtonOK"
        Me.ToolStripButtonOK.Size = New System.Drawing.Size(25, 22)
        Me.ToolStripButtonOK.Text = "OK"
        '
        'MessageInputForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(217, 106)
        Me.Controls.Add(Me.lblInputString)
        Me.Controls.Add(Me.txtInputString)
        Me.Controls.Add(Me.ToolStripGeneral)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "MessageInputForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ToolStripGeneral.ResumeLayout(False)
        Me.ToolStripGeneral.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripGeneral As SolvoLio.clsToolStripEx
    Friend WithEvents ToolStripButtonCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtInputString As System.Windows.Forms.TextBox
    Friend WithEvents lblInputString As System.Windows.Forms.Label
End Class
