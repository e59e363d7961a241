Partial Class PropertiesForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    Friend WithEvents Panel_Mailbox As System.Windows.Forms.Panel
    Friend WithEvents Mailbox_grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents Mailbox_lblType As System.Windows.Forms.Label
    Friend WithEvents Mailbox_cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Mailbox_lblGreetings As System.Windows.Forms.Label
    Friend WithEvents Mailbox_txtAuthority As System.Windows.Forms.TextBox
    Friend WithEvents Mailbox_lblAuthority As System.Windows.Forms.Label
    Friend WithEvents Mailbox_txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents Mailbox_lblNumber As System.Windows.Forms.Label
    Friend WithEvents Mailbox_chkUsed As System.Windows.Forms.CheckBox
    Friend WithEvents Mailbox_cboGreetings As System.Windows.Forms.ComboBox
    Friend WithEvents Panel_Profile As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Header_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents Profile_TabControl As System.Windows.Forms.TabControl
    Friend WithEvents PresenceInfo As System.Windows.Forms.TabPage
    Friend WithEvents Profile_cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Profile_lblProfileType As System.Windows.Forms.Label
    Friend WithEvents Profile_txtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents Profile_lblProfileName As System.Windows.Forms.Label
    Friend WithEvents Profile_lbInfoText As System.Windows.Forms.Label
    Friend WithEvents TimeDate As System.Windows.Forms.TabPage
    Friend WithEvents RoutingTable As System.Windows.Forms.TabPage
    Friend WithEvents MatchAlignment As System.Windows.Forms.TabPage
    Friend WithEvents Profile_grpPreferredCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents Profile_chkSMSTo As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkCallMeOn As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Profile_txtEmailTo As System.Windows.Forms.TextBox
    Friend WithEvents Profile_txtSMSTo As System.Windows.Forms.TextBox
    Friend WithEvents Profile_txtCallMeOn As System.Windows.Forms.TextBox
    Friend WithEvents Profile_txtInfoBS As System.Windows.Forms.TextBox
    Friend WithEvents Profile_chkShowInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkEmailTo As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkPopUp As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_cboExecutionCondition As System.Windows.Forms.ComboBox
    Friend WithEvents Profile_lblExecutionCondition As System.Windows.Forms.Label
    Friend WithEvents Profile_cboTime As System.Windows.Forms.ComboBox
    Friend WithEvents Profile_lblEndTime As System.Windows.Forms.Label
    Friend WithEvents Profile_lblStartTime As System.Windows.Forms.Label
    Friend WithEvents Profile_lblTime As System.Windows.Forms.Label
    Friend WithEvents Profile_pickStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Profile_pickEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Profile_pickEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Profile_pickStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Profile_cboDate As System.Windows.Forms.ComboBox
    Friend WithEvents Profile_lblEndDate As System.Windows.Forms.Label
    Friend WithEvents Profile_lblStartDate As System.Windows.Forms.Label
    Friend WithEvents Profile_lblDate As System.Windows.Forms.Label
    Friend WithEvents Profile_grpAlignment As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Profile_grpMatch As System.Windows.Forms.GroupBox
    Friend WithEvents Profile_radCustomerID As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_radCalled As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_radLastRedirection As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_radCaller As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Profile_radExact As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_radAlignRight As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_radAlignLeft As System.Windows.Forms.RadioButton
    Friend WithEvents Profile_chkSunday As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkFriday As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkThursday As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents Profile_chkTuesday As System.Windows.Forms.CheckBox

#End Region 'Windows Form Designer generated code
End Class
