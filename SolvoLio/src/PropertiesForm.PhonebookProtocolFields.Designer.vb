Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Phonebook_lviewPhonebooks As System.Windows.Forms.ListView
    Friend WithEvents Header_Name_Book As System.Windows.Forms.ColumnHeader
    Friend WithEvents Phonebook_TabControl As System.Windows.Forms.TabControl
    Friend WithEvents Phonebook_cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Phonebook_lblType As System.Windows.Forms.Label
    Friend WithEvents Phonebook_txtPhonebookName As System.Windows.Forms.TextBox
    Friend WithEvents Phonebook_lblPhonebookName As System.Windows.Forms.Label
    Friend WithEvents Phonebook_lblNoPhonebookSelected As System.Windows.Forms.Label
    Friend WithEvents Phonebook_ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddPhonebookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemovePhonebookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Phonebook_txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents Phonebook_lblUrl As System.Windows.Forms.Label
    Friend WithEvents Phonebook_lblFilename As System.Windows.Forms.Label
    Friend WithEvents Phonebook_txtOLFolderName As System.Windows.Forms.TextBox
    Friend WithEvents Phonebook_lblOLFolderName As System.Windows.Forms.Label
    Friend WithEvents Phonebook_cmdOLFolderName As System.Windows.Forms.Button
    Friend WithEvents Phonebook_txtOLFolderID As System.Windows.Forms.TextBox

    Friend WithEvents Panel_Protocol As System.Windows.Forms.Panel
    Friend WithEvents Protocol_grpPBX As System.Windows.Forms.GroupBox
    Friend WithEvents Protocol_radPBX_MDE As System.Windows.Forms.RadioButton
    Friend WithEvents Protocol_radPBX_BP As System.Windows.Forms.RadioButton
    Friend WithEvents Protocol_grpProtocol As System.Windows.Forms.GroupBox
    Friend WithEvents Protocol_chkSIP As System.Windows.Forms.CheckBox
    Friend WithEvents Protocol_chkH323 As System.Windows.Forms.CheckBox
    Friend WithEvents Protocol_chkTSAPI As System.Windows.Forms.CheckBox
    Friend WithEvents Protocol_lblBackStageServer As System.Windows.Forms.Label
    Friend WithEvents Protocol_cboTSAPIServer As System.Windows.Forms.ComboBox
    Friend WithEvents Mailbox_lblUMServer As System.Windows.Forms.Label
    Friend WithEvents Mailbox_cboUMServer As System.Windows.Forms.ComboBox
    Friend WithEvents Protocol_lblTSAPIServer As System.Windows.Forms.Label
    Friend WithEvents Protocol_chkAutorestart As System.Windows.Forms.CheckBox
    Friend WithEvents Protocol_cboDevice As System.Windows.Forms.ComboBox
    Friend WithEvents Protocol_cmdDeviceChange As System.Windows.Forms.Button
    Friend WithEvents Panel_H323 As System.Windows.Forms.Panel
    Friend WithEvents H323_grpGatekeeper As System.Windows.Forms.GroupBox
    Friend WithEvents H323_lblGatekeeper As System.Windows.Forms.Label
    Friend WithEvents H323_lblPassword As System.Windows.Forms.Label
    Friend WithEvents H323_txtGatekeeper As System.Windows.Forms.TextBox
    Friend WithEvents H323_txtPassword As System.Windows.Forms.TextBox

    Friend WithEvents Panel_SIP As System.Windows.Forms.Panel
    Friend WithEvents SIP_grpServer As System.Windows.Forms.GroupBox
    Friend WithEvents SIP_chkProxyRegistrar As System.Windows.Forms.CheckBox
    Friend WithEvents SIP_txtProxy As System.Windows.Forms.TextBox
    Friend WithEvents SIP_lblProxy As System.Windows.Forms.Label
    Friend WithEvents SIP_txtRegistrar As System.Windows.Forms.TextBox
    Friend WithEvents SIP_lblRegistrar As System.Windows.Forms.Label
    Friend WithEvents SIP_grpSecurity As System.Windows.Forms.GroupBox
    Friend WithEvents SIP_chkTLG As System.Windows.Forms.CheckBox
    Friend WithEvents SIP_grpLogon As System.Windows.Forms.GroupBox
    Friend WithEvents SIP_txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents SIP_lblPassword As System.Windows.Forms.Label

End Class
