Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Language_Rad11 As System.Windows.Forms.RadioButton
    Friend WithEvents Language_Rad10 As System.Windows.Forms.RadioButton
    Public WithEvents UMToolStrip As clsToolStripEx
    Public WithEvents UMTSI_Record_Timer As System.Windows.Forms.Timer
End Class
