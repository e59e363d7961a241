Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Public WithEvents NewUMradCallback As System.Windows.Forms.RadioButton
    Public WithEvents NewUMText As System.Windows.Forms.TextBox
    Public WithEvents NewUMToolStrip As clsToolStripEx
    Public WithEvents JournalPanel1 As System.Windows.Forms.Panel
    Public WithEvents JournalPanel2 As System.Windows.Forms.Panel
    Public WithEvents JournalView As System.Windows.Forms.ListView
    Public WithEvents JournalGridView As System.Windows.Forms.DataGridView
    Public WithEvents ContextMenuAddToPhonebook As System.Windows.Forms.ContextMenuStrip
    Public WithEvents CellPanelList As SolvoLio.ControlList
    Public WithEvents CellPicCallState As SolvoLio.ControlList
    Public WithEvents CellPicInfo As SolvoLio.ControlList
    Public WithEvents CellPicDiversion As SolvoLio.ControlList
    Public WithEvents CellPicCalendar As SolvoLio.ControlList
    Public WithEvents CellCheckACD As SolvoLio.ControlList
    Public WithEvents CellPicLogged As SolvoLio.ControlList
    Public WithEvents PhonebookTo As System.Windows.Forms.Label
    Private WithEvents PhonebookToResultObject As System.Object
    Public WithEvents PhonebookPanel1 As System.Windows.Forms.Panel
    Public WithEvents PhonebookTabPages As TabPages.PageCollection
End Class
