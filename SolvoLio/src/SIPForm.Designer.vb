<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SIPForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SIPForm))
        Me.SIP = New AxPortSIPCoreLibLib.AxPortSIPCoreLib
        Me.DM = New AxDeviceManagerLibLib.AxDeviceManagerLib
        CType(Me.SIP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SIP
        '
        Me.SIP.Enabled = True
        Me.SIP.Location = New System.Drawing.Point(73, 144)
        Me.SIP.Name = "SIP"
        Me.SIP.OcxState = CType(resources.GetObject("SIP.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SIP.Size = New System.Drawing.Size(100, 50)
        Me.SIP.TabIndex = 0
        '
        'DM
        '
        Me.DM.Enabled = True
        Me.DM.Location = New System.Drawing.Point(61, 58)
        Me.DM.Name = "DM"
        Me.DM.OcxState = CType(resources.GetObject("DM.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DM.Size = New System.Drawing.Size(100, 50)
        Me.DM.TabIndex = 1
        '
        'SIPForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.DM)
        Me.Controls.Add(Me.SIP)
        Me.Name = "SIPForm"
        Me.Text = "SIPForm"
        CType(Me.SIP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SIP As AxPortSIPCoreLibLib.AxPortSIPCoreLib
    Friend WithEvents DM As AxDeviceManagerLibLib.AxDeviceManagerLib
End Class
