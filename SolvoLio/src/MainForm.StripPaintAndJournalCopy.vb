' Handles several main-form UI events: border painting for the communication tool strip, tool tips
' for list cells, the video integration toggle, copying journal menu text, focus handoff to a
' scrolling panel, and pointer tracking over a status item. Most handlers wrap their work in Try
' blocks with empty Catch clauses, so a failure leaves the UI as it was instead of raising. The
' two cell handlers share one lazily created tool tip. The status handlers keep the pointer
' position in the item's Tag between events.
#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports "

Imports System.Security.Permissions
Imports System.String
Imports System.Net.Mail
Imports System.Media

#End Region

#Region " Usings "

Imports SolvoLio.basMainWindow
Imports SolvoLio.basJournalWindow
Imports SolvoLio.basPhoneBookWindow
Imports SolvoLio.basTapiV30

Imports SolvoLio.modApplication
Imports SolvoLio.basAudio
Imports SolvoLio.basCommunication
Imports SolvoLio.modEventLogger
Imports SolvoLio.modExtreme
Imports SolvoLio.modGraphics
Imports SolvoLio.modGUI
Imports SolvoLio.modInterTapi
Imports SolvoLio.modResourceLoad

#End Region

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Draws a border whose shape depends on which panel of ToolStripContainerM1 holds exactly one
    ''' control. Every matching branch runs, so several such panels stack their lines. The
    ''' splitter-colored line uses the form's Me.Width and Me.Height. The GUIColor1 lines use the
    ''' sender's size minus one, so they fall on the last pixel row and column; for a 200x25 strip
    ''' the bottom side runs at y=24 from x=0 to x=199. Failures from the late-bound sender.Height
    ''' and sender.width end in the empty Catch.
    ''' </summary>
    Private Sub CommToolStrip1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles CommToolStrip1.Paint
        Try
            Dim GUISplitterbarPen As New Pen(GUISplitterbarColor)
            Dim GUIColor1Pen As New Pen(GUIColor1)

            ' Bottom panel: a splitter line along the top edge, then the left, bottom and right
            ' sides, with no GUIColor1 top side.
            If ToolStripContainerM1.BottomToolStripPanel.Controls.Count = 1 Then
                e.Graphics.DrawLine(GUISplitterbarPen, 0, 0, Me.Width, 0)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, 0, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, 0, sender.Height - 1, sender.width - 1, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, sender.width - 1, sender.Height - 1, sender.width - 1, 0)
            End If
            ' Left panel: a splitter line at the form's width, then the left, bottom and top
            ' sides, without a right side.
            If ToolStripContainerM1.LeftToolStripPanel.Controls.Count = 1 Then
                e.Graphics.DrawLine(GUISplitterbarPen, Me.Width, 0, Me.Width, Me.Height)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, 0, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, 0, sender.Height - 1, sender.width - 1, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, sender.width - 1, 0)
            End If
            ' Top panel: a splitter line at the form's height, then the left, right and top sides,
            ' without a bottom side.
            If ToolStripContainerM1.TopToolStripPanel.Controls.Count = 1 Then
                e.Graphics.DrawLine(GUISplitterbarPen, 0, Me.Height, Me.Width, Me.Height)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, 0, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, sender.width - 1, sender.Height - 1, sender.width - 1, 0)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, sender.width - 1, 0)
            End If
            ' Right panel: a splitter line down x=0, then all four GUIColor1 sides.
            If ToolStripContainerM1.RightToolStripPanel.Controls.Count = 1 Then
                e.Graphics.DrawLine(GUISplitterbarPen, 0, 0, 0, Me.Height)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, 0, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, 0, sender.Height - 1, sender.width - 1, sender.Height - 1)
                e.Graphics.DrawLine(GUIColor1Pen, sender.width - 1, sender.Height - 1, sender.width - 1, 0)
                e.Graphics.DrawLine(GUIColor1Pen, 0, 0, sender.width - 1, 0)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Before the menu shows, the current selection goes to both enable routines, the check routine
    ''' first, so the items match what is selected at that moment.
    ''' </summary>
    Private Sub ContextMenuStripFunction1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripFunction1.Opening
        ButtonEnabledCheck(Communications.GetSelected)
        ButtonEnabledWrite(Communications.GetSelected)
    End Sub

#Region " ControlList Events "

#Region " ControlList CellCheckACD "

    ' One tool tip for the ACD and logged-state cells, made on the first click and disposed with the form's
    ' components.
    Private CellToolTip As ToolTip

    ''' <summary>
    ''' Index picks the clicked cell in the CellCheckACD array. Each click resets the shared tool
    ''' tip's timings: it appears after 1000 ms, hides after 5000 ms, waits 500 ms between tips, and
    ''' shows even while the form is inactive.
    ''' </summary>
    Private Sub CellCheckACD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellCheckACD.Click
        Try
            If CellToolTip Is Nothing Then CellToolTip = New ToolTip(components)
            CellToolTip.AutoPopDelay = 5000
            CellToolTip.InitialDelay = 1000
            CellToolTip.ReshowDelay = 500
            CellToolTip.ShowAlways = True
            ' Ampersands are removed from the resource text because in menu text they mark access
            ' keys and would otherwise show literally in the tip.
            CellToolTip.SetToolTip(CellCheckACD(Index), arrRes(SettingsBS.resvar, 181).Replace("&", ""))
        Catch
        End Try
    End Sub

#End Region

#Region " ControlList CellPicLogged "

    ''' <summary>
    ''' Same tool tip setup as CellCheckACD_Click, attached to the indexed CellPicLogged cell with
    ''' resource text 1076.
    ''' </summary>
    Private Sub CellPicLogged_Click(ByVal sender As System.Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicLogged.Click
        Try
            If CellToolTip Is Nothing Then CellToolTip = New ToolTip(components)
            CellToolTip.AutoPopDelay = 5000
            CellToolTip.InitialDelay = 1000
            CellToolTip.ReshowDelay = 500
            CellToolTip.ShowAlways = True
            CellToolTip.SetToolTip(CellPicLogged(Index), arrRes(SettingsBS.resvar, 1076).Replace("&", ""))
        Catch
        End Try
    End Sub

#End Region

#End Region

#Region " Option Events "

    ''' <summary>
    ''' Acts only when the late-bound sender Name equals View_IntegrateVideo's. Unchecking first
    ''' calls BuddyField_ExternIntern(True) and applies SettingsBS.BLFvisiblevar, and only then
    ''' calls VideoField_ExternIntern(False).
    ''' </summary>
    Private Sub View_IntegrateVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles View_IntegrateVideo.Click
        Select Case sender.name
            Case View_IntegrateVideo.Name
                If View_IntegrateVideo.Checked = True Then
                    VideoField_ExternIntern(True)
                Else
                    BuddyField_ExternIntern(True)
                    BuddyField_Visible(SettingsBS.BLFvisiblevar)
                    VideoField_ExternIntern(False)
                End If
        End Select
    End Sub

#End Region

#Region " ContextMenu Events "

    ''' <summary>
    ''' Copies the clicked item's own Text, so what the item shows is what lands on the clipboard.
    ''' Clipboard errors, such as another process holding it, are swallowed.
    ''' </summary>
    Private Sub CMS_Journal_Copy_Name_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMS_Journal_Copy_Name.Click
        Try
            Clipboard.SetText(CType(sender.text, String))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works like the name copy; the two handlers differ only in which text their item was given.
    ''' </summary>
    Private Sub CMS_Journal_Copy_Number_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMS_Journal_Copy_Number.Click
        Try
            Clipboard.SetText(CType(sender.text, String))
        Catch
        End Try
    End Sub

#End Region

#Region " ToolStrip Events "

    ''' <summary>
    ''' Focuses PanelL1 only while its vertical scroll bar is visible, so wheel and keyboard input
    ''' go to the panel once the pointer reaches this strip; otherwise focus stays put. The three
    ''' handlers below do the same for their strips.
    ''' </summary>
    Private Sub ToolStripPhonebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPhonebook.MouseEnter
        Try
            If PanelL1.VerticalScroll.Visible Then
                PanelL1.Focus()
            End If
        Catch
        End Try
    End Sub

    Private Sub ToolStripJournal_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripJournal.MouseEnter
        Try
            If PanelL1.VerticalScroll.Visible Then
                PanelL1.Focus()
            End If
        Catch
        End Try
    End Sub

    Private Sub ToolStripFeature_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFeature.MouseEnter
        Try
            If PanelL1.VerticalScroll.Visible Then
                PanelL1.Focus()
            End If
        Catch
        End Try
    End Sub

    Private Sub ToolStripCommunication_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCommunication.MouseEnter
        Try
            If PanelL1.VerticalScroll.Visible Then
                PanelL1.Focus()
            End If
        Catch
        End Try
    End Sub

#End Region

#Region " ToolStripStatus Events "

    ''' <summary>
    ''' The first Try puts a new strucButtonTag in an empty Tag; the second resets its MousePosition
    ''' to (0,0). If Tag holds another type, the cast fails and Tag is left unchanged. Invalidate is
    ''' not called, so leaving requests no repaint.
    ''' </summary>
    Private Sub StatusConnect_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusConnect.MouseLeave
        Try
            If sender.tag Is Nothing Then
                sender.tag = New strucButtonTag
            End If
        Catch
        End Try
        Try
            Dim ButtonTag As strucButtonTag = CType(sender.tag, strucButtonTag)
            If ButtonTag Is Nothing Then
                ButtonTag = New strucButtonTag
            End If
            ButtonTag.MousePosition = New Point
            sender.tag = ButtonTag
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' On every move, stores the pointer position relative to the item and invalidates the item so
    ''' it repaints. If Tag holds another type, the cast fails and both steps are skipped.
    ''' </summary>
    Private Sub StatusConnect_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusConnect.MouseMove
        Try
            If sender.tag Is Nothing Then
                sender.tag = New strucButtonTag
            End If
        Catch
        End Try
        Try
            Dim ButtonTag As strucButtonTag = CType(sender.tag, strucButtonTag)
            If ButtonTag Is Nothing Then
                ButtonTag = New strucButtonTag
            End If
            ButtonTag.MousePosition = e.Location
            sender.tag = ButtonTag
            sender.Invalidate()
        Catch
        End Try
    End Sub

#End Region

End Class
