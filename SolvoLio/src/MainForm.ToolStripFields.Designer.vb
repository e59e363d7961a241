Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents SplitterU As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripContainerM1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip3 As Global.SolvoLio.clsToolStripEx
    Friend WithEvents ToolStrip3Communication As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip3Journal As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip3Phonebooks As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As Global.SolvoLio.clsToolStripEx
    Friend WithEvents ToolStrip2SplitButtonView As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2SplitButtonSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2SplitButtonHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStripView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents View_FunctionsVisible As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents ToolStripCommunication As clsToolStripEx
    Public WithEvents ToolStripJournal As clsToolStripEx
    Public WithEvents ToolStripPhonebook As clsToolStripEx
    Public WithEvents ToolStripSearch As clsToolStripEx
    Public WithEvents ToolStripFeature As clsToolStripEx
    Public WithEvents ToolStripDummy As clsToolStripEx
    Friend WithEvents ToolStripSplitButtonCommunicationFixed As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSplitButtonPhonebookFixed As System.Windows.Forms.ToolStripSplitButton
End Class
