Partial Class MainForm
	Inherits System.Windows.Forms.Form
	
	Friend WithEvents ToolStripSplitButtonJournalFixed As System.Windows.Forms.ToolStripSplitButton
	Friend WithEvents ToolStripSplitButtonSearchFixed As System.Windows.Forms.ToolStripSplitButton
	Friend WithEvents ToolStripSplitButtonDummyFixed As System.Windows.Forms.ToolStripSplitButton
	Friend WithEvents ToolStripSplitTextSearch As System.Windows.Forms.ToolStripTextBox
	Friend WithEvents ToolStripSplitPictureSearch As System.Windows.Forms.PictureBox
	Friend WithEvents ToolStripSplitButtonFeatureFixed As System.Windows.Forms.ToolStripSplitButton
	Public WithEvents ToolStripSplitButtonDiversion As System.Windows.Forms.ToolStripSplitButton
	Public WithEvents ToolStripSplitButtonInfo As System.Windows.Forms.ToolStripSplitButton
	Public WithEvents ToolStripSplitButtonProfile As System.Windows.Forms.ToolStripSplitButton
	Friend WithEvents ContextMenuStripCommunication As System.Windows.Forms.ContextMenuStrip
	
End Class
