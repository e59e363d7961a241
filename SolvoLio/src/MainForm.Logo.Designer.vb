Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports CustomPanelControl
Imports TabPages

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LogoAastra As System.Windows.Forms.PictureBox
End Class
