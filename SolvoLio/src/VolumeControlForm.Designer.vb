<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VolumeControlForm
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
        Me.components = New System.ComponentModel.Container
        Me.VolumeTrackBar = New System.Windows.Forms.TrackBar
        Me.timer_Close = New System.Windows.Forms.Timer(Me.components)
        CType(Me.VolumeTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VolumeTrackBar
        '
        Me.VolumeTrackBar.BackColor = System.Drawing.SystemColors.Control
        Me.VolumeTrackBar.Location = New System.Drawing.Point(0, 0)
        Me.VolumeTrackBar.Maximum = 65535
        Me.VolumeTrackBar.Name = "VolumeTrackBar"
        Me.VolumeTrackBar.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VolumeTrackBar.Size = New System.Drawing.Size(45, 97)
        Me.VolumeTrackBar.SmallChange = 1000
        Me.VolumeTrackBar.TabIndex = 0
        Me.VolumeTrackBar.TickFrequency = 4096
        Me.VolumeTrackBar.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'timer_Close
        '
        Me.timer_Close.Interval = 2000
        '
        'VolumeControlForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(88, 117)
        Me.Controls.Add(Me.VolumeTrackBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VolumeControlForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.VolumeTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VolumeTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents timer_Close As System.Windows.Forms.Timer
End Class
