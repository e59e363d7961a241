<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrialTimeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TrialTimeForm))
        Me.Trial_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.lblSecondsLeft = New System.Windows.Forms.Label
        Me.lblCounter = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Trial_Timer
        '
        Me.Trial_Timer.Interval = 1000
        '
        'lblSecondsLeft
        '
        Me.lblSecondsLeft.AutoSize = True
        Me.lblSecondsLeft.BackColor = System.Drawing.Color.Transparent
        Me.lblSecondsLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecondsLeft.Location = New System.Drawing.Point(58, 30)
        Me.lblSecondsLeft.Name = "lblSecondsLeft"
        Me.lblSecondsLeft.Size = New System.Drawing.Size(274, 16)
        Me.lblSecondsLeft.TabIndex = 0
        Me.lblSecondsLeft.Text = "seconds left before SolvoLio will shut down"
        '
        'lblCounter
        '
        Me.lblCounter.AutoSize = True
        Me.lblCounter.BackColor = System.Drawing.Color.Transparent
        Me.lblCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounter.Location = New System.Drawing.Point(12, 30)
        Me.lblCounter.Name = "lblCounter"
        Me.lblCounter.Size = New System.Drawing.Size(40, 16)
        Me.lblCounter.TabIndex = 0
        Me.lblCounter.Text = "1000"
        '
        'TrialTimeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(650, 56)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblCounter)
        Me.Controls.Add(Me.lblSecondsLeft)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TrialTimeForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SolvoLio Platinum -  Evaluation Mode"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Trial_Timer As System.Windows.Forms.Timer
    Friend WithEvents lblSecondsLeft As System.Windows.Forms.Label
    Friend WithEvents lblCounter As System.Windows.Forms.Label

End Class
