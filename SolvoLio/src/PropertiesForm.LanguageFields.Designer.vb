Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Language_Rad11 As System.Windows.Forms.RadioButton
    Friend WithEvents Language_Rad10 As System.Windows.Forms.RadioButton
End Class
