<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuddyCommunicationForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuddyCommunicationForm))
        Me.LayoutComms = New System.Windows.Forms.TableLayoutPanel
        Me.Panel_OK_Close = New System.Windows.Forms.Panel
        Me.ToolStripGeneral = New SolvoLio.clsToolStripEx
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton
        Me.Panel_OK_Close.SuspendLayout()
        Me.ToolStripGeneral.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayoutComms
        '
        Me.LayoutComms.AutoScroll = True
        Me.LayoutComms.AutoSize = True
        Me.LayoutComms.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LayoutComms.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.LayoutComms.ColumnCount = 3
        Me.LayoutComms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.LayoutComms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.LayoutComms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.LayoutComms.Location = New System.Drawing.Point(10, 10)
        Me.LayoutComms.Name = "LayoutComms"
        Me.LayoutComms.RowCount = 1
        Me.LayoutComms.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutComms.Size = New System.Drawing.Size(158, 4)
        Me.LayoutComms.TabIndex = 0
        '
        'Panel_OK_Close
        '
        Me.Panel_OK_Close.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_OK_Close.Controls.Add(Me.ToolStripGeneral)
        Me.Panel_OK_Close.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_OK_Close.Location = New System.Drawing.Point(10, 127)
        Me.Panel_OK_Close.Name = "Panel_OK_Close"
        Me.Panel_OK_Close.Size = New System.Drawing.Size(507, 31)
        Me.Panel_OK_Close.TabIndex = 1
        '
        'ToolStripGeneral
        '
        Me.ToolStripGeneral.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripGeneral.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGeneral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonClose})
        Me.ToolStripGeneral.Location = New System.Drawing.Point(0, 6)
        Me.ToolStripGeneral.Name = "ToolStripGeneral"
        Me.ToolStripGeneral.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGeneral.Size = New System.Drawing.Size(507, 25)
        Me.ToolStripGeneral.TabIndex = 0
        Me.ToolStripGeneral.Text = "ToolStrip1"
        '
        'ToolStripButtonClose
        '
        Me.ToolStripButtonClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonClose.AutoSize = False
        Me.ToolStripButtonClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonClose.Image = CType(resources.GetObject("ToolStripButtonClose.Image"), System.Drawing.Image)
        Me.ToolStripButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClose.Name = "ToolStripButtonClose"
        Me.ToolStripButtonClose.Size = New System.Drawing.Size(70, 22)
        Me.ToolStripButtonClose.Text = "Close"
        '
        'BuddyCommunicationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(527, 168)
        Me.Controls.Add(Me.Panel_OK_Close)
        Me.Controls.Add(Me.LayoutComms)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 34)
        Me.Name = "BuddyCommunicationForm"
        Me.Opacity = 0
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "BuddyCommunicationForm"
        Me.TopMost = True
        Me.Panel_OK_Close.ResumeLayout(False)
        Me.Panel_OK_Close.PerformLayout()
        Me.ToolStripGeneral.ResumeLayout(False)
        Me.ToolStripGeneral.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LayoutComms As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel_OK_Close As System.Windows.Forms.Panel
    Friend WithEvents ToolStripGeneral As clsToolStripEx
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
End Class
