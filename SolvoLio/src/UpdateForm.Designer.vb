<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateForm))
        Me.Web_UpdateGrid = New System.Windows.Forms.DataGridView()
        Me.ToolStripGeneral = New SolvoLio.clsToolStripEx()
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripUpdate = New System.Windows.Forms.ToolStripButton()
        CType(Me.Web_UpdateGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripGeneral.SuspendLayout()
        Me.SuspendLayout()
        '
        'Web_UpdateGrid
        '
        Me.Web_UpdateGrid.AllowUserToAddRows = False
        Me.Web_UpdateGrid.AllowUserToDeleteRows = False
        Me.Web_UpdateGrid.AllowUserToOrderColumns = True
        Me.Web_UpdateGrid.AllowUserToResizeRows = False
        Me.Web_UpdateGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Web_UpdateGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web_UpdateGrid.Location = New System.Drawing.Point(0, 0)
        Me.Web_UpdateGrid.Name = "Web_UpdateGrid"
        Me.Web_UpdateGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Web_UpdateGrid.Size = New System.Drawing.Size(559, 265)
        Me.Web_UpdateGrid.TabIndex = 0
        '
        'ToolStripGeneral
        '
        Me.ToolStripGeneral.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripGeneral.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripGeneral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonClose, Me.ToolStripUpdate})
        Me.ToolStripGeneral.Location = New System.Drawing.Point(0, 240)
        Me.ToolStripGeneral.Name = "ToolStripGeneral"
        Me.ToolStripGeneral.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripGeneral.Size = New System.Drawing.Size(559, 25)
        Me.ToolStripGeneral.TabIndex = 1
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
        Me.ToolStripButtonClose.Text = "Cancel"
        '
        'ToolStripUpdate
        '
        Me.ToolStripUpdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripUpdate.Image = CType(resources.GetObject("ToolStripUpdate.Image"), System.Drawing.Image)
        Me.ToolStripUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripUpdate.Name = "ToolStripUpdate"
        Me.ToolStripUpdate.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripUpdate.Text = "Download and Restart"
        '
        'UpdateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 265)
        Me.Controls.Add(Me.ToolStripGeneral)
        Me.Controls.Add(Me.Web_UpdateGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "UpdateForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "UpdateForm"
        CType(Me.Web_UpdateGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripGeneral.ResumeLayout(False)
        Me.ToolStripGeneral.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Web_UpdateGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripGeneral As SolvoLio.clsToolStripEx
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripUpdate As System.Windows.Forms.ToolStripButton
End Class
