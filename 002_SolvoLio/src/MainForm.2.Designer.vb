Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports CustomPanelControl
Imports TabPages

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LogoLabel As System.Windows.Forms.Label
    Friend WithEvents LogoAastra As System.Windows.Forms.PictureBox
    Friend WithEvents LabelToMeasure As System.Windows.Forms.Label
    Friend WithEvents ContextMenuPowerDialer As System.Windows.Forms.ContextMenuStrip
    Public WithEvents CommTabPages As PageCollection
End Class
