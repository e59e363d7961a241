Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents SMS_lblOutlookReminder As System.Windows.Forms.Label
    Friend WithEvents SMS_txtFooter As System.Windows.Forms.TextBox
    Friend WithEvents SMS_lblFooter As System.Windows.Forms.Label
    Friend WithEvents SMS_cboNotify As System.Windows.Forms.ComboBox
    Friend WithEvents SMS_lblNotify As System.Windows.Forms.Label
    Friend WithEvents Panel_Password As System.Windows.Forms.Panel
    Friend WithEvents Password_grpUser As System.Windows.Forms.GroupBox
    Friend WithEvents Password_grpSuperUser As System.Windows.Forms.GroupBox
    Friend WithEvents Password_lblUserNewConfirm As System.Windows.Forms.Label
    Friend WithEvents Password_lblUserNew As System.Windows.Forms.Label
    Friend WithEvents Password_lblUser As System.Windows.Forms.Label
    Friend WithEvents Password_txtUserNewConfirm As System.Windows.Forms.TextBox
    Friend WithEvents Password_txtUserNew As System.Windows.Forms.TextBox
    Friend WithEvents Password_txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Password_cmdUserOK As System.Windows.Forms.Button
    Friend WithEvents Password_cmdUserChange As System.Windows.Forms.Button
    Friend WithEvents Password_cmdSuperUserOK As System.Windows.Forms.Button
    Friend WithEvents Password_lblSuperUserNewConfirm As System.Windows.Forms.Label
    Friend WithEvents Password_lblSuperUserNew As System.Windows.Forms.Label
    Friend WithEvents Password_lblSuperUser As System.Windows.Forms.Label
    Friend WithEvents Password_txtSuperUserNewConfirm As System.Windows.Forms.TextBox
    Friend WithEvents Password_txtSuperUserNew As System.Windows.Forms.TextBox
    Friend WithEvents Password_txtSuperUser As System.Windows.Forms.TextBox
    Friend WithEvents Password_cmdSuperUserChange As System.Windows.Forms.Button

#Region "BuddyButton"
    Friend WithEvents Panel_Buddy As System.Windows.Forms.Panel
    Friend WithEvents Buddy_grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents Buddy_cboCol As System.Windows.Forms.ComboBox
    Friend WithEvents Buddy_lblRows As System.Windows.Forms.Label
    Friend WithEvents Buddy_lblCols As System.Windows.Forms.Label
    Friend WithEvents Buddy_cboRow As System.Windows.Forms.ComboBox
    Friend WithEvents Buddy_grpColor As System.Windows.Forms.GroupBox
    Friend WithEvents Buddy_cmdIcon As System.Windows.Forms.Button
    Friend WithEvents Buddy_cmdColor As System.Windows.Forms.Button
    Friend WithEvents Buddy_lblCellStyle As System.Windows.Forms.Label
    Friend WithEvents Buddy_CustomPanel As CustomPanelControl.CustomPanel
    Friend WithEvents Buddy_cmdTextFont As System.Windows.Forms.Button
    Friend WithEvents Buddy_cmdTextColor As System.Windows.Forms.Button
    Friend WithEvents FontDialogBuddy As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialogBuddy As System.Windows.Forms.ColorDialog
    Friend WithEvents Buddy_lblState As System.Windows.Forms.Label
    Friend WithEvents Buddy_lblDeviceState As System.Windows.Forms.Label
    Friend WithEvents Buddy_picSample As System.Windows.Forms.PictureBox
    Friend WithEvents Buddy_chkUseIcon As System.Windows.Forms.CheckBox
    Friend WithEvents Buddy_chkUseColor As System.Windows.Forms.CheckBox
    Friend WithEvents Buddy_lblGeneral As System.Windows.Forms.Label
    Friend WithEvents Buddy_cboState As System.Windows.Forms.ComboBox
    Friend WithEvents Buddy_lstviewColor As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Buddy_cmdDefaultColors As System.Windows.Forms.Button
#End Region
    Friend WithEvents OpenFileDialogIcon As System.Windows.Forms.OpenFileDialog
End Class
