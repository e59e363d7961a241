Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Public WithEvents NewUMradCallback As System.Windows.Forms.RadioButton
    Public WithEvents NewUMText As System.Windows.Forms.TextBox
    Public WithEvents NewUMToolStrip As clsToolStripEx
End Class
