' Holds the main window's shared state: public fields that other code reads and writes, private
' fields that track window dragging and resizing, control and menu-item references, and Win32
' declarations for finding and raising the foreground window. Option Strict Off permits late
' binding and implicit narrowing conversions, which the Object-typed field below relies on for
' member calls.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "variables"

    Public goTAPIModem2 As clsTAPIModem2
    ''' <summary>
    ''' These foreground handles are typed Integer to match the handle type that the user32
    ''' declarations at the end of the class return and accept.
    ''' </summary>
    Public globhwndForeground1 As Integer
    Public globhwndForeground2 As Integer

    ''' <summary>
    ''' Any parameterless Sub can be bound to this delegate type.
    ''' </summary>
    Public Delegate Sub Initiate_FormMain_Delegate()

    Public PhonebookLastTabPage As TabPages.TabPage

    Public forwardcounter As Integer
    Public forwardinginfo As Integer
    Public forwardexternflag As Boolean
    Public BPlastforwarditem As Integer

    Public WSlockErrorCounter As Integer

    Public onlyOneAlertEvReceive As Integer
    Public special_ring_time As Double
    Public special_ring_start As Integer

    ''' <summary>
    ''' The public writer has no owner here, so whoever opens it must also Close or Dispose it, or
    ''' buffered text may never reach the file.
    ''' </summary>
    Public objStreamWriterProfile As System.IO.StreamWriter

    ''' <summary>
    ''' Drag and resize bookkeeping is Private, so only this class and its other partial parts can
    ''' change it.
    ''' </summary>
    Private dragging As Boolean
    Private offsetX As Integer
    Private offsetY As Integer
    Private newWidth As Integer
    Private newHeight As Integer
    Private frmLastWidth As Integer
    Private frmLastHeight As Integer
    Private frmWidth As Integer
    Private frmHeight As Integer
    Private frmLastX As Integer
    Private frmLastY As Integer
    Private frmX As Integer
    Private frmY As Integer

    Public PowerDialerNoteCell As System.Windows.Forms.DataGridViewCell
    Public NewTSI_Resolve As System.Windows.Forms.ToolStripItem
    Public NewUMgrp As System.Windows.Forms.GroupBox
    Public NewUMradText As System.Windows.Forms.RadioButton
    Public NewUMradVoice As System.Windows.Forms.RadioButton
    Public NewUMTSI_Record As System.Windows.Forms.ToolStripItem
    Public NewUMTSI_Stop As System.Windows.Forms.ToolStripItem
    Public NewUMTSI_Play As System.Windows.Forms.ToolStripItem
    Public CalendarView As UserDataCalendar
    ''' <summary>
    ''' Because this is typed Object, calls on it bind at run time, and a wrong member name fails
    ''' only when the call runs.
    ''' </summary>
    Public gobjTextResult As Object

    Private rcount As Integer
    Private do_not_resize As Boolean

    Private curPhoneDataEdit As AllPhoneBooks.strucPhonebookData

    ''' <summary>
    ''' WithEvents lets methods bind these controls with Handles clauses, and assigning a new object
    ''' moves those bindings to it.
    ''' </summary>
    Friend WithEvents lblLogoTop As System.Windows.Forms.Label
    Friend WithEvents Logo1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblGrip As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelR As System.Windows.Forms.Panel
    Friend WithEvents SplitterMR As System.Windows.Forms.Splitter
    Friend WithEvents PanelL As System.Windows.Forms.Panel
    Friend WithEvents SplitterL As System.Windows.Forms.Splitter
    Friend WithEvents PanelL1 As System.Windows.Forms.Panel
    Friend WithEvents SplitterLM As System.Windows.Forms.Splitter
    Friend WithEvents PanelM1 As System.Windows.Forms.Panel
    Friend WithEvents SplitterM As System.Windows.Forms.Splitter
    Friend WithEvents PanelL2 As System.Windows.Forms.Panel
    Friend WithEvents PanelM2 As System.Windows.Forms.Panel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel

    ''' <summary>
    ''' These items lack WithEvents, so Handles clauses cannot use them and handlers must be
    ''' attached with AddHandler.
    ''' </summary>
    Friend View_BuddyVisible As System.Windows.Forms.ToolStripMenuItem
    Friend View_VolumeVisible As System.Windows.Forms.ToolStripMenuItem
    Friend View_ACDVisible As System.Windows.Forms.ToolStripMenuItem
    Friend Communication1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend Communication_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend Communication_Properties As System.Windows.Forms.ToolStripMenuItem
    Friend Communication3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend Communication31ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend Communication32ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private BuddyContextcomefrom As BuddyRemoveForm.enmuComeFrom
    Private BuddyContextBuddy As AllBuddies.strucBuddy
    Private BuddyTreeNode As System.Windows.Forms.TreeNode
#End Region

    ''' <summary>
    ''' Declare statements are implicitly Shared, so callers need no form instance. This call
    ''' returns zero when no window is in the foreground, and the other two return nonzero on
    ''' success.
    ''' </summary>
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer

End Class
