Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Language_Rad0 As System.Windows.Forms.RadioButton
    Friend WithEvents ImageListFlags As System.Windows.Forms.ImageList

    Friend WithEvents Panel_Update As System.Windows.Forms.Panel

    Friend WithEvents Update_grpUpdate As System.Windows.Forms.GroupBox
    Friend WithEvents Update_radMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents Update_radMode0 As System.Windows.Forms.RadioButton
    Friend WithEvents Update_cmdUpdateNow As System.Windows.Forms.Button
    Friend WithEvents Buddy_chkOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents Buddy_lblPasswordProtected As System.Windows.Forms.Label
    Friend WithEvents PresenceInfo_Tab As System.Windows.Forms.TabControl
    Friend WithEvents PresenceInfo_TabInfoBP As System.Windows.Forms.TabPage
    Friend WithEvents PresenceInfo_TabInfoBS As System.Windows.Forms.TabPage

    Friend WithEvents PresenceInfo_grpInfoBS As System.Windows.Forms.GroupBox
    Friend WithEvents PresenceInfo_lblBSRemarkText As System.Windows.Forms.Label
    Friend WithEvents PresenceInfo_lblBSRemark As System.Windows.Forms.Label
    Friend WithEvents PresenceInfo_radBS3 As System.Windows.Forms.RadioButton
    Friend WithEvents PresenceInfo_radBS2 As System.Windows.Forms.RadioButton
    Friend WithEvents PresenceInfo_radBS1 As System.Windows.Forms.RadioButton

    Friend WithEvents Phone_cmdExternTest As System.Windows.Forms.Button
    Friend WithEvents Phone_cmdInternTest As System.Windows.Forms.Button
    Friend WithEvents Col1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col2 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Col3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Phonebook_txtDavidFolderName As System.Windows.Forms.TextBox
    Friend WithEvents Phonebook_lblDavidFolderName As System.Windows.Forms.Label
    Friend WithEvents Phonebook_grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents Phone_grpOther As System.Windows.Forms.GroupBox
    Friend WithEvents Phone_lblDoubleClick As System.Windows.Forms.Label
    Friend WithEvents Phone_cboDoubleClick As System.Windows.Forms.ComboBox
    Friend WithEvents Update_cmdDownloadNow As System.Windows.Forms.Button
    Friend WithEvents Update_lblUpToDate As System.Windows.Forms.Label
    Friend WithEvents Update_lblImageUpToDate As System.Windows.Forms.Label
    Friend WithEvents Phone_lblLoop As System.Windows.Forms.Label
    Friend WithEvents Phone_cboLoop As System.Windows.Forms.ComboBox
    Friend WithEvents Protocol_grpServer As System.Windows.Forms.GroupBox
    Friend WithEvents Protocol_lblEnterDevice As System.Windows.Forms.Label
    Friend WithEvents Phone_chkACDPin As System.Windows.Forms.CheckBox
    Friend WithEvents Phonebook_txtUrlSearchName As System.Windows.Forms.TextBox
    Friend WithEvents Phonebook_lblUrlSearchName As System.Windows.Forms.Label
    Friend WithEvents SMS_lblSendvia As System.Windows.Forms.Label
    Friend WithEvents SMS_cboSendvia As System.Windows.Forms.ComboBox
    Friend WithEvents SMS_cboRead As System.Windows.Forms.ComboBox
    Friend WithEvents SMS_lblRead As System.Windows.Forms.Label
    Friend WithEvents SMS_cboCOMPort As System.Windows.Forms.ComboBox
    Friend WithEvents SMS_lblCOMPort As System.Windows.Forms.Label
    Friend WithEvents Numberingplan_Tab As System.Windows.Forms.TabControl

    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents Numberingplan_grpCOLP As System.Windows.Forms.GroupBox
    Friend WithEvents Numberingplan_chkCutAccessEstablished As System.Windows.Forms.CheckBox
    Friend WithEvents Numberingplan_chkCutAccessRingback As System.Windows.Forms.CheckBox
    Friend WithEvents Numberingplan_chkCOLP As System.Windows.Forms.CheckBox
    Friend WithEvents CopyProfileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Phonebook_chkSynch As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_cboInfoText As System.Windows.Forms.ComboBox
    Friend WithEvents Phone_grpEmail As System.Windows.Forms.GroupBox
    Friend WithEvents Phone_txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents Phone_chkEmailMissed As System.Windows.Forms.CheckBox
    Friend WithEvents Phonebook_chkPopup As System.Windows.Forms.CheckBox
    Friend WithEvents SelectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Phonebook_lblRemarkText As System.Windows.Forms.Label
    Friend WithEvents Phonebook_lblRemark As System.Windows.Forms.Label
End Class
