Partial Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl

    Public WithEvents llUser As LinkLabel

    Friend WithEvents lblName As Label

    Friend WithEvents lblPhone As Label
    Friend WithEvents lblEmail As Label

    Friend WithEvents OLContacts As System.Windows.Forms.ToolStripButton
    Friend WithEvents OLCalendar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Info As System.Windows.Forms.ToolStripButton


    Friend WithEvents lblOptions As Label
    Friend WithEvents MoreData As System.Windows.Forms.ToolStripButton
    Friend WithEvents CallerItem As ToolStripMenuItem
    Friend WithEvents CalledItem As ToolStripMenuItem
    Friend WithEvents LastRedirectionItem As ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    Friend WithEvents txtEmail As TextBox
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmdAttribute As Button
    Friend WithEvents lblServer As Label
    Friend WithEvents ContextMenuStripAttribute As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndefinedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BusinessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MobileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FaxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InternToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxDefaultIcon As System.Windows.Forms.PictureBox
    Friend WithEvents OpenInPhonebook As System.Windows.Forms.ToolStripButton
    Friend WithEvents CustomPanel1 As CustomPanelControl.CustomPanel
    Friend WithEvents ToolStrip1 As SolvoLio.clsToolStripEx
    Friend WithEvents AddToPhonebook As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ContextMenuAddToPhonebook As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CustomPanel2 As CustomPanelControl.CustomPanel
    Friend WithEvents ToolStripDetail As SolvoLio.clsToolStripEx
    Friend WithEvents ToolStripButtonDetail As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblDetailName As System.Windows.Forms.Label
    Friend WithEvents ContextMenuDuplicateData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripButtonOpenPhonebook As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListMSOutlook32 As System.Windows.Forms.ImageList
    Friend WithEvents llblEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolStripButtonPlusMinus As System.Windows.Forms.ToolStripButton
    Private WithEvents ContextMenuStripDeletePicture As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuItem_DeletePicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboPhone As System.Windows.Forms.ComboBox
    Friend WithEvents QueueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents llblPhone As System.Windows.Forms.LinkLabel
    Friend WithEvents ContextMenuItem_AddPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCustomerID As System.Windows.Forms.Label
    Friend WithEvents llblPhone2 As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolStripSwitch As SolvoLio.clsToolStripEx
    Friend WithEvents TSButtonGeneral As System.Windows.Forms.ToolStripButton
End Class
