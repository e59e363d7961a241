' Provides the buddy-list form that can float as its own borderless window with a custom caption
' (logo, close, maximize and minimize buttons) or sit inside MainWindow without that chrome, as
' chosen by SettingsBS.BLFexternvar through SetControlsVisibility. Load builds the caption
' controls and the corner grip, then calls the Resize handler, which positions the grip and
' applies the window region. Moving the window by its caption and resizing it by the grip share
' the dragging flag and the rect field, and both draw XOR outline frames that must be drawn an
' even number of times to leave the screen clean. HelpCheck decides whether the hint label over
' MainWindow.BuddyTreeView is shown and is called on load, on panel resize and on each timer tick.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing.Drawing2D

Public Class BuddyForm
    Inherits System.Windows.Forms.Form

    Friend SmoothVisibility As New modGUI.clsSmoothVisibility
    Public IsIntegerated As Boolean
    Public DoNotResizeCells As Boolean = False
    Friend WithEvents lblLogoTop As System.Windows.Forms.Label = New Label
    Friend WithEvents LogoLabel As System.Windows.Forms.Label = New Label 'Show "SolvoLio" Logotext
    Friend WithEvents Logo1 As System.Windows.Forms.PictureBox = New PictureBox 'IconImage showing on Logo
    Friend WithEvents LogoWelralin As System.Windows.Forms.PictureBox = New PictureBox 'Welralin Image
    Friend WithEvents WindowsClose As CustomPanelControl.CustomPanel = New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMinimize As CustomPanelControl.CustomPanel = New CustomPanelControl.CustomPanel 'Minimize Form Button
    Friend WithEvents WindowsMaximize As CustomPanelControl.CustomPanel = New CustomPanelControl.CustomPanel 'Maximize Form Button
    ''' <summary>
    ''' Set by both the caption move and the grip resize; each drag's mouse-up clears it.
    ''' </summary>
    Private dragging As Boolean
    ''' <summary>
    ''' Cursor position inside the clicked control at mouse down; subtracting it later gives how far
    ''' the pointer has moved.
    ''' </summary>
    Private offsetX As Integer
    Private offsetY As Integer
    Private newWidth As Integer
    Private newHeight As Integer
    ''' <summary>
    ''' Outline last drawn with ControlPaint.DrawReversibleFrame; it is reused so the same frame can
    ''' be drawn again to erase it.
    ''' </summary>
    Private rect As Rectangle = New Rectangle
    ''' <summary>
    ''' Outline size drawn by the previous grip MouseMove, kept so that frame can be erased before
    ''' the new one is drawn.
    ''' </summary>
    Private frmLastWidth, frmLastHeight As Integer
    Private frmWidth, frmHeight As Integer

    Private frmLastX, frmLastY, frmX, frmY As Integer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The three caption buttons are painted by modGUI rather than by this form.
        AddHandler WindowsClose.Paint, AddressOf modGUI.WindowsClosePaint
		AddHandler WindowsMinimize.Paint, AddressOf modGUI.WindowsMinimizePaint
		AddHandler WindowsMaximize.Paint, AddressOf modGUI.WindowsMaximizePaint
		' The 4-pixel padding on every side keeps docked children off the border drawn in Paint.
		Me.Padding = New Padding(4, 4, 4, 4) '4 for Dockingborder
		Splitter1.BackColor = modGUI.GUIColor1 'Splitterbutton backcolor
		Splitter1.Margin = New Padding(4, 0, 3, 0)

	End Sub

	Private Sub Panel2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
		Handles Panel2.Resize
		' While DoNotResizeCells is True, Panel2 resizes skip both the cell relayout and the hint
		' check.
		If DoNotResizeCells Then Exit Sub
		log_add("INTERN", "Start resizing Cells")
		MainWindow.CellsInPanel_Resize()
		HelpCheck()
	End Sub

	Private Sub BuddyForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
		' A floating form is its own top-level control, so only then is it repainted on
		' activation; when hosted, MainWindow is the top level.
		If Not (Me.TopLevelControl Is MainWindow) Then
			Me.Invalidate()
		End If
	End Sub

	Private Sub BuddyForm_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
		If Not (Me.TopLevelControl Is MainWindow) Then
			Me.Invalidate()
		End If
	End Sub

	''' <summary>
	''' Key handling errors are swallowed, so a failed toggle leaves the view as it was.
	''' </summary>
	Private Sub BuddyForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Try
			Select Case e.KeyCode
				Case Windows.Forms.Keys.Space
					MainWindow.BuddyTreeView.ShowPlusMinus = Not MainWindow.BuddyTreeView.ShowPlusMinus
					' Root lines follow the plus/minus setting, and the new state is stored in the
					' settings.
					MainWindow.BuddyTreeView.ShowRootLines = MainWindow.BuddyTreeView.ShowPlusMinus
					SettingsBS.BuddyPlusMinus = MainWindow.BuddyTreeView.ShowPlusMinus
				Case Windows.Forms.Keys.F12
					MainWindow.BuddyField_Visible(Not MainWindow.View_BuddyVisible.Checked)
			End Select
		Catch
		End Try
	End Sub

	Private Sub BuddyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		lblGrip.Visible = SettingsBS.BLFexternvar

		Me.SuspendLayout()

		Me.BackgroundImage = modGUI.MainBackgroundImage

		Try
			Me.Icon = modApplication.MyIcon
		Catch
		End Try

		' The hint label is reparented onto the tree view, so Top and Left are in tree
		' coordinates, placed at its bottom edge 5 pixels in.
		lblBuddyHelp.Parent = MainWindow.BuddyTreeView
		lblBuddyHelp.Top = MainWindow.BuddyTreeView.Height - lblBuddyHelp.Height
		lblBuddyHelp.Left = 5
		lblBuddyHelp.Enabled = False
		lblBuddyHelp.Font = MyFonts.FontSmall
		Me.HelpCheck()

		Me.ResizeRedraw = True
		Me.Controls.Add(Me.WindowsClose)
		Me.Controls.Add(Me.WindowsMinimize)
		Me.Controls.Add(Me.WindowsMaximize)

		Try 'Resizegripp, lower corner
			lblGrip.Image = My.Forms.MainForm.ImageListGeneral32.Images("EDGE")
		Catch
		End Try

		lblGrip.AutoSize = False
		' Clips the grip label to the triangle (8,h), (w,8), (w,h), so only the lower-right corner
		' shows and takes the mouse.
		Dim periph_shape As System.Drawing.Drawing2D.GraphicsPath = New GraphicsPath
		Dim u As Integer = 8
		periph_shape.AddLine(u, lblGrip.Height, lblGrip.Width, u)
		periph_shape.AddLine(lblGrip.Width, u, lblGrip.Width, lblGrip.Height)
		periph_shape.AddLine(lblGrip.Width, lblGrip.Height, u, lblGrip.Height)
		lblGrip.Region = New System.Drawing.Region(periph_shape)

		modGUI.WindowsButtonsSet(WindowsClose, WindowsMaximize, WindowsMinimize, modGUI.WindowBuddyCaptionHeight)

		Logo1.Image = Me.Icon.ToBitmap
		Me.Controls.Add(Logo1)
		Me.Controls.Add(LogoLabel)
		Me.Controls.Add(lblLogoTop)
		Me.Controls.Add(LogoWelralin)
		modGUI.LogoParameterSet(Logo1, LogoLabel, lblLogoTop, WindowBuddyCaptionHeight, LeftBuddyLogoOffset, LogoWelralin)
		' Caption controls must exist and be added before their visibility is set from the
		' floating setting.
		BuddyWindow.SetControlsVisibility(SettingsBS.BLFexternvar)
		lblLogoTop.Size = New System.Drawing.Size(WindowsMinimize.Left - lblLogoTop.Left - 5, 15)

		' The logo text and image start the same drag as the caption label; their MouseEventArgs
		' are relative to whichever control was clicked, and offsetX/offsetY use the same control.
		AddHandler LogoLabel.MouseDown, AddressOf lblLogoTop_MouseDown
		AddHandler LogoLabel.MouseUp, AddressOf lblLogoTop_MouseUp
		AddHandler LogoLabel.MouseMove, AddressOf lblLogoTop_MouseMove

		AddHandler LogoWelralin.MouseDown, AddressOf lblLogoTop_MouseDown
		AddHandler LogoWelralin.MouseUp, AddressOf lblLogoTop_MouseUp
		AddHandler LogoWelralin.MouseMove, AddressOf lblLogoTop_MouseMove

		cmdProperties.Font = modGUI.MyFonts.FontSmallest
		cmdProperties.BackColor = Color.Transparent
		cmdProperties.Location = New Point(Me.Width - cmdProperties.Width - 10, 5)
		cmdProperties.ForeColor = GUIColorText2
		cmdProperties.FlatAppearance.MouseOverBackColor = Color.Transparent
		cmdProperties.FlatAppearance.MouseDownBackColor = Color.Transparent
		cmdProperties.BringToFront()
		cmdProperties.TextAlign = ContentAlignment.TopRight
		' After reparenting to Splitter1, the location is in splitter coordinates, so it is set
		' again with y = -6.
		cmdProperties.Parent = Me.Splitter1
		cmdProperties.Location = New Point(Me.Width - cmdProperties.Width - 10, -6)

		Me.ResumeLayout()
		' Runs the Resize handler once so the grip position and window region match the loaded
		' layout.
		Me.BuddyForm_Resize(Nothing, Nothing)

	End Sub

	Private Sub BuddyForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		Try
			Dim BackBrush As LinearGradientBrush
			Dim FillRect As Rectangle = Me.ClientRectangle
			Dim TitleRect As System.Drawing.Rectangle
			Dim BorderRect As System.Drawing.Rectangle

			Try
				' The third character of strApplyColorImage switches on the two-part gradient
				' background.
				If SettingsBS.strApplyColorImage.Substring(2, 1) = "1" Then
					'Gradientfill BG
					FillRect.Height = FillRect.Height / 2
					BackBrush = New LinearGradientBrush(FillRect, Color.Transparent, GUIColorFill, LinearGradientMode.BackwardDiagonal)
					e.Graphics.FillRectangle(BackBrush, FillRect)
					FillRect.Location = New System.Drawing.Point(FillRect.Left, FillRect.Height)
					BackBrush = New LinearGradientBrush(FillRect, GUIColorFill, Color.Transparent, LinearGradientMode.ForwardDiagonal)
					e.Graphics.FillRectangle(BackBrush, FillRect)
				End If
			Catch
			End Try

			' The caption band and border are painted only when the grip is visible (floating) or
			' a dock style above zero is set.
			If Me.lblGrip.Visible Or SettingsBS.BLFDockStylevar > 0 Then
				' sender.width is resolved late under Option Strict Off; sender is this form.
				TitleRect = New System.Drawing.Rectangle(0, 0, sender.width, WindowBuddyCaptionHeight)
				BackBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, GUIColorHeader1, GUIColorHeader2, LinearGradientMode.BackwardDiagonal)
				e.Graphics.FillRectangle(BackBrush, TitleRect)

				'Border drawing
				BorderRect = Me.ClientRectangle
				modGUI.PaintBorder(BorderRect, e.Graphics, Me)
			End If
		Catch
		End Try

	End Sub

	Private Sub WindowsClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowsClose.Click
		' Closing goes through the View_BuddyVisible menu item, so the menu check state and the
		' form stay in step; Minimize reuses this path.
		PerformItemClick(MainWindow.View_BuddyVisible)
	End Sub

	Private Sub WindowsMaximize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowsMaximize.Click
		Try
			Select Case Me.WindowState
				Case System.Windows.Forms.FormWindowState.Maximized
					Me.WindowState = Windows.Forms.FormWindowState.Normal
				Case System.Windows.Forms.FormWindowState.Normal
					' Height is capped one pixel below the combined working area before
					' maximizing.
					Me.MaximumSize = New Drawing.Size(clsGeneral.ScreenAllWorkingAreaSize.Width, clsGeneral.ScreenAllWorkingAreaSize.Height - 1)
					Me.WindowState = Windows.Forms.FormWindowState.Maximized
			End Select
		Catch
		End Try
	End Sub

	Private Sub WindowsMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowsMinimize.Click
		WindowsClose_Click(sender, e)
	End Sub

	Private Sub lblLogoTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseDown
		Try
			If (e.Button = Windows.Forms.MouseButtons.Left) Then
				dragging = True
				offsetX = e.X
				offsetY = e.Y

				'determine state of Windowsdragging true/false 
				gDragFullWindows = modApplication.GetRegistry_DragFullWindows()

				' With full-window dragging on, MouseMove moves the form itself and no outline is
				' drawn.
				If gDragFullWindows Then Exit Sub '--- Vollanzeige

				'
				' Screen position of form - offset of cursor in form 
				'
				frmX = e.X + Me.Left - offsetX
				frmY = e.Y + Me.Top - offsetY

				'
				' The outline starts at the form; MouseMove erases it from the last stored
				' location.
				'
				frmLastX = frmX
				frmLastY = frmY

				rect.Location = New Point(frmX, frmY)
				rect.Size = Me.Size
				ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
			End If
		Catch
		End Try
	End Sub

	Private Sub lblLogoTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseMove
		Try
			If dragging = True Then
				If gDragFullWindows = False Then
					'erase old move frame
					If frmLastX = 0 Then
						frmLastX = frmX
					End If

					If frmLastY = 0 Then
						frmLastY = frmY
					End If

					rect.Location = New Point(frmLastX, frmLastY)
					rect.Size = Me.Size
					' Drawing the same reversible frame again erases the previous outline.
					ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)

					'new location
					frmX = e.X + Me.Left - offsetX
					frmY = e.Y + Me.Top - offsetY

					rect.Location = New Point(frmX, frmY)
					ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)

					'store new form location
					frmLastX = frmX
					frmLastY = frmY
				Else
					' Live move: the form follows the pointer by its travel since mouse down.
					Me.Left = e.X + Me.Left - offsetX
					Me.Top = e.Y + Me.Top - offsetY
				End If
			End If
		Catch
		End Try
	End Sub

	Private Sub lblLogoTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseUp
		Try
			If e.Button = Windows.Forms.MouseButtons.Left Then
				If gDragFullWindows = False Then
					'erase old move frame
					ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
				End If
				'change form pos
				Me.Left = e.X + Me.Left - offsetX
				Me.Top = e.Y + Me.Top - offsetY
				dragging = False
			End If
		Catch
		End Try
	End Sub

	Private Sub lblGrip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGrip.MouseEnter
		Me.Cursor = Cursors.SizeNWSE
	End Sub

	Private Sub lblGrip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGrip.MouseLeave
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub lblGrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblGrip.MouseDown
		' frmWidth and frmHeight still hold the previous resize (0 at first), so this outline
		' reflects the old size.
		rect.Location = New Point(Me.Left, Me.Top)
		rect.Size = New Size(frmWidth, frmHeight)
		ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
	End Sub

	Private Sub lblGrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblGrip.MouseMove
		Dim x, y As Integer
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		' Outline size is the pointer's screen position minus the form's top-left corner.
		x = System.Windows.Forms.Control.MousePosition.X - Me.Left
		y = System.Windows.Forms.Control.MousePosition.Y - Me.Top

		' Below 120 the outline shrinks to 20; MouseUp later raises any applied size below 120 to
		' 120.
		If x < 120 Then x = 20
		If y < 120 Then y = 20

		frmWidth = x
		frmHeight = y

		If frmLastWidth = 0 Then
			frmLastWidth = frmWidth
		End If

		If frmLastHeight = 0 Then
			frmLastHeight = frmHeight
		End If

		' When already dragging, the last frame drawn is erased before the new one.
		If dragging Then
			rect.Location = New Point(Me.Left, Me.Top)
			rect.Size = New Size(frmLastWidth, frmLastHeight)
		End If

		dragging = True 'Sicher ist sicher
		ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
		'store changed width for erasing old rect
		frmLastWidth = frmWidth
		frmLastHeight = frmHeight
		rect.Location = New Point(Me.Left, Me.Top)
		rect.Size = New Size(frmWidth, frmHeight)
		ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
	End Sub

	Private Sub lblGrip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblGrip.MouseUp
		rect.Location = New Point(Me.Left, Me.Top)
		rect.Size = New Size(frmWidth, frmHeight)
		' Draws the final outline once more to erase it before resizing.
		ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
		' The size is applied only after a drag.
		If Not dragging Then Exit Sub
		dragging = False
		Me.SuspendLayout()
		If frmWidth < 120 Then frmWidth = 120
		If frmHeight < 120 Then frmHeight = 120
		Try
			' Keeps the splitter inside the new height: height 200 with split position 190 (> 180)
			' moves it to 170.
			If BuddyWindow.Splitter1.SplitPosition > frmHeight - 20 Then
				BuddyWindow.Splitter1.SplitPosition = frmHeight - 30
			End If
		Catch : End Try
		Me.Width = frmWidth
		Me.Height = frmHeight
		Me.ResumeLayout()
	End Sub

	Private Sub BuddyForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
		Try
			' The properties button keeps a 10-pixel margin from the right edge.
			cmdProperties.Left = Me.Width - cmdProperties.Width - 10
		Catch
		End Try

		Try
			' Net offset is 1 pixel from Panel2's corner: width 200 with a 16-pixel grip puts it
			' at x = 183.
			lblGrip.Location = New System.Drawing.Point(Me.Panel2.Width - Me.lblGrip.Width - 5 + 4, Me.Panel2.Height - Me.lblGrip.Height - 5 + 4)
		Catch
		End Try

		SetControlsVisibility(SettingsBS.BLFexternvar)
	End Sub

	Public Sub SetControlsVisibility(ByVal onoff As Boolean)
		Dim Pen As Pen = New Pen(System.Drawing.Color.Aqua, 5.0!)

		' Floating uses corners rounded by gGUIRadius; hosted uses radius 1, close to a plain
		' rectangle.
		If onoff Then
			Try
				Dim Gpath As GraphicsPath = roundOffRectangle(Me.ClientRectangle, gGUIRadius)
				Me.Region = New Region(Gpath)
			Catch
			End Try
		Else
			Try
				Dim Gpath As GraphicsPath = roundOffRectangle(Me.ClientRectangle, 1)
				Me.Region = New Region(Gpath)
			Catch
			End Try
		End If

		' All caption chrome is shown only when floating.
		lblGrip.Visible = onoff

		lblLogoTop.Visible = onoff
		Logo1.Visible = onoff
		LogoLabel.Visible = onoff
		LogoWelralin.Visible = onoff
		WindowsMaximize.Visible = onoff
		WindowsMinimize.Visible = onoff
		WindowsClose.Visible = onoff
	End Sub

	Private Sub cmdProperties_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdProperties.KeyDown
	End Sub

	Private Sub cmdProperties_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProperties.MouseEnter
		' Hovering the properties button also highlights the splitter it sits on; MouseLeave
		' restores both.
		cmdProperties.ForeColor = GUIColorChecked
		Splitter1.BackColor = modGUI.GUISplitterbarColor2
	End Sub

	Private Sub cmdProperties_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProperties.MouseLeave
		cmdProperties.ForeColor = Color.Transparent
		Splitter1.BackColor = modGUI.GUISplitterbarColor
	End Sub

	Private Sub cmdProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
		' The wait cursor covers opening the properties window and selecting the BUDDY node.
		Cursor = Cursors.WaitCursor
		modApplication.OpenPropertiesWindow()
		PropertiesWindow.SelectNodeWithTag("BUDDY")
		Cursor = Cursors.Arrow
	End Sub

	Private Sub Splitter1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.MouseEnter
		sender.backcolor = modGUI.GUISplitterbarColor2
	End Sub

	Private Sub Splitter1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.MouseLeave
		sender.backcolor = modGUI.GUISplitterbarColor
	End Sub
	Public Sub HelpCheck(Optional ByVal ShowForced As Boolean = False)
		Dim Node As TreeNode = Nothing
		Dim SubNode As TreeNode = Nothing
		Dim LastNode As TreeNode = Nothing
		Try
			' The loops only walk the tree; afterwards Node holds the last group and SubNode the
			' last contact found in any group.
			For Each Node In MainWindow.BuddyTreeView.Nodes 'BuddyGroup
				For Each SubNode In Node.Nodes 'Buddycontact
				Next
			Next
			LastNode = Node
			' The last contact is used only when its bottom edge is below the tree's top (positive
			' Bottom).
			If Not SubNode Is Nothing AndAlso SubNode.Bounds.Bottom > 0 Then LastNode = SubNode
		Catch : End Try
		lblBuddyHelp.Visible = False
		Try
			' With Option Strict Off, Left / 2 is a Double: width 300 and Left 5 give 277.5,
			' rounded to 278 as the text wrap width.
			lblBuddyHelp.MaximumSize = New Size(Me.Width - lblBuddyHelp.Left / 2 - 20, 0) 'Abstand ermitteln
			lblBuddyHelp.Invalidate()
			' Bottom-aligned 7 pixels above the tree's lower edge, using the height after the wrap
			' width changed.
			lblBuddyHelp.Top = MainWindow.BuddyTreeView.Height - lblBuddyHelp.Height - 7
			' AndAlso binds tighter than OrElse. The hint shows when the tree has at most one node
			' (an empty tree has no last node), or when ShowForced is set and the last node ends
			' above the label.
			If MainWindow.BuddyTreeView.GetNodeCount(True) <= 1 OrElse LastNode.Bounds.Bottom <= lblBuddyHelp.Top AndAlso ShowForced Then 'KontakteRunterladen Hint
				lblBuddyHelp.Visible = True
			Else
				lblBuddyHelp.Visible = False
			End If
		Catch
		End Try
	End Sub

	Private Sub Timer_HelpText_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_HelpText.Tick
		' Timer checks pass ShowForced, so the hint can also appear below a short list of
		' contacts.
		HelpCheck(True)
	End Sub
End Class
