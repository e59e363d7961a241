' Shows a borderless popup at the bottom-right of the working area for an incoming call that is
' still alerting, offering Ignore, Deflect and Answer buttons over a UserDataDisplay. The
' constructor builds the button strip, Load adds the display, the window buttons and the logo
' controls, and Timer1 fades the form in. The popup closes itself through SmoothVisibility, with
' the Dispose mode, on several paths: Answer, Ignore, the close button, a Released event for the
' same communication, or the polling timer finding that the call is no longer alerting. IamExiting
' keeps the polling timer from asking to close more than once, and the Disposed handler writes the
' display size back to the settings.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports CustomPanelControl

Public Class PopupAlertingCallForm
    Inherits Form

    ''' <summary>
    ''' Every close path calls ChangeVisibilty on this object, so it must stay set until the
    ''' Disposed handler clears it.
    ''' </summary>
    Friend SmoothVisibility As New clsSmoothVisibility
    ''' <summary>
    ''' Matched by reference, not by value, against the communications in the Released event and in
    ''' the polling timer; the caller sets it before the form is shown.
    ''' </summary>
    Public AlertingCommunication As AllCommunications.clsCommunication
    ''' <summary>
    ''' Starts at 0 and is raised by Timer1 up to 0.99 for the fade-in.
    ''' </summary>
    Dim WinOpacity As Double
    Dim WithEvents AllComms As AllCommunications = Communications
    ''' <summary>
    ''' Set once a close has been requested, so later timer ticks return at once instead of
    ''' requesting the close again.
    ''' </summary>
    Dim IamExiting As Boolean
    Friend WithEvents ToolStripAction As New clsToolStripEx
    Friend WithEvents ToolStripButtonAnswer As New ToolStripButton
    Friend WithEvents ToolStripButtonDeflect As New ToolStripButton
    Friend WithEvents ToolStripButtonIgnore As New ToolStripButton
    Friend UserDataDisplay1 As New UserDataDisplay
    Dim WindowsClose As New CustomPanel
    Dim WindowsMaximize As New CustomPanel
    Dim WindowsMinimize As New CustomPanel
    Dim Logo1 As New PictureBox
    Dim LogoLabel As New Label
    Private WithEvents lblLogoTop As New Label
    Dim LogoWelralin As New PictureBox

    ''' <summary>
    ''' Drag state shared by the three mouse handlers: offsetX/offsetY hold where the button went
    ''' down inside the label, and frmX/frmY and frmLastX/frmLastY hold the current and previous
    ''' positions of the outline frame.
    ''' </summary>
    Dim dragging As Boolean
    Dim offsetX As Integer
    Dim offsetY As Integer

    Dim frmLastX As Integer
    Dim frmLastY As Integer
    Dim frmX As Integer
    Dim frmY As Integer
    ''' <summary>
    ''' Outline of the form drawn during outline-style dragging; drawing the same reversible frame a
    ''' second time erases it.
    ''' </summary>
    Dim rect As New Rectangle
    Const WS_EX_NOACTIVATE As Integer = &H8000000
    Const WS_EX_TOPMOST As Integer = &H8

    ''' <summary>
    ''' Adds WS_EX_NOACTIVATE so that showing or clicking the popup does not take focus from the
    ''' window the user is typing in, and WS_EX_TOPMOST so it stays above other windows.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE Or WS_EX_TOPMOST
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Repaints whenever activation changes so the painted caption and border are redrawn.
    ''' </summary>
    Private Sub PopupAlertingCallForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Invalidate()
    End Sub

    Private Sub PopupAlertingCallForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Keeps the first three characters of ShowFullUserData and sets the fourth to "1" for the
    ''' large view or "0" for the small view. For example, "1100" becomes "1101" when ViewSmall is
    ''' False; a setting shorter than three characters throws, and the exception is swallowed.
    ''' </summary>
    Private Sub PopupAlertingCallForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Save optionally the size of the PopupAlertingCallForm
            Dim strSave As String = "0"
            Dim x As String = ""
            If UserDataDisplay1.ViewSmall = False Then strSave = "1"
            x = SettingsBS.ShowFullUserData.Substring(0, 3)
            SettingsBS.ShowFullUserData = x & strSave
        Catch ex As Exception

        End Try
        ' Releases the child controls created in code and drops the references to the
        ' communication objects; the Try keeps one failing Dispose from ending the handler.
        Try
            SmoothVisibility = Nothing
            AlertingCommunication = Nothing
            AllComms = Nothing
            ToolStripAction.Dispose()
            ToolStripButtonAnswer.Dispose()
            ToolStripButtonDeflect.Dispose()
            ToolStripButtonIgnore.Dispose()
            UserDataDisplay1.Dispose()
            WindowsClose.Dispose()
            WindowsMaximize.Dispose()
            WindowsMinimize.Dispose()
            Logo1.Dispose()
            lblLogoTop.Dispose()
            LogoWelralin.Dispose()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' F2 forwards to the main window's strip: it clicks the Up item, then the SendSMS and SendUM
    ''' items, each only when that item is visible.
    ''' </summary>
    Private Sub PopupAlertingCallForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            With MainWindow
                Select Case e.KeyCode
                    Case Keys.F2
                        PerformItemClick(.PhoneControlToolStrip_Up)
                        If .PhoneControlToolStrip_SendSMS.Visible Then PerformItemClick(.PhoneControlToolStrip_SendSMS)
                        If .PhoneControlToolStrip_SendUM.Visible Then PerformItemClick(.PhoneControlToolStrip_SendUM)
                End Select
            End With
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Every step is wrapped in its own Try so a failure in one part of the setup does not skip the
    ''' parts after it.
    ''' </summary>
    Private Sub PopupAlertingCallForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Starts the fade-in at once: 10 ms ticks, each adding 0.03 to the opacity.
        Timer1.Interval = 10
        Timer1.Start()
        Try
            TableLayoutPanel1.BackColor = Color.Transparent
        Catch
        End Try
        Try
            TableLayoutPanel1.Controls.Add(UserDataDisplay1, 0, 0)
            TableLayoutPanel1.Dock = DockStyle.None
        Catch ex As System.Exception
        End Try
        Try
            Me.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly
            Me.BackgroundImageLayout = SettingsBS.intLayout
            Me.BackgroundImage = MainBackgroundImage
            Me.TransparencyKey = MainWindow.TransparencyKey
            Me.BackColor = MainWindow.BackColor
        Catch

        End Try

        Try
            ' The top padding leaves room for the caption band that the Paint handler draws.
            Me.Padding = New Padding(4, WindowCaptionHeight + 10, 4, 0)
        Catch
        End Try

        Try
            ToolStripAction.Renderer = New MainForm.Renderer_OKCancel
        Catch
        End Try

        Try
            ' Places the form in the bottom-right corner of the working area;
            ' TableLayoutPanel1_Resize repeats this whenever the size changes.
            Me.Left = clsGeneral.ScreenAllWorkingAreaSize.Width - Me.Width
            Me.Top = clsGeneral.ScreenAllWorkingAreaSize.Height - Me.Height
        Catch
        End Try

        Try
            ' Widens the display when the three button texts together are longer than 25
            ' characters. For example, 31 characters add (31 - 25) * 2 + 40 = 52 to
            ' VerySmallLenght, which then becomes the display's width.
            Dim CountOfChars As Integer
            Dim valueLen As Integer = 25
            CountOfChars = (ToolStripButtonIgnore.Text & ToolStripButtonDeflect.Text & ToolStripButtonAnswer.Text).Length
            If CountOfChars > valueLen Then
                UserDataDisplay1.VerySmallLenght += ((CountOfChars - valueLen) * 2) + 40
                UserDataDisplay1.Width = UserDataDisplay1.VerySmallLenght
            End If
        Catch ex As Exception

        End Try

        Try
            ' Only the close button is shown; maximize and minimize are still added and laid out
            ' because WindowsButtonsSet positions all three, and lblLogoTop is later sized against
            ' WindowsMinimize.Left.
            WindowsMaximize.Visible = False
            WindowsMinimize.Visible = False
            Me.Controls.Add(WindowsClose)
            Me.Controls.Add(WindowsMaximize)
            Me.Controls.Add(WindowsMinimize)
            WindowsButtonsSet(WindowsClose, WindowsMaximize, WindowsMinimize, WindowCaptionHeight)
            AddHandler WindowsClose.Paint, AddressOf WindowsClosePaint
            ' The close button is handled as Ignore, so it hides and disposes the popup without
            ' sending a phone command.
            AddHandler WindowsClose.Click, AddressOf WindowsClose_Click
        Catch

        End Try

        Try
            Logo1.Image = MyIcon.ToBitmap
            Me.Controls.Add(Logo1)
            Me.Controls.Add(LogoLabel)
            Me.Controls.Add(lblLogoTop)
            Me.Controls.Add(LogoWelralin)
            LogoParameterSet(Logo1, LogoLabel, lblLogoTop, WindowBuddyCaptionHeight, LeftBuddyLogoOffset, LogoWelralin)
            ' The logo picture and label have nothing to show here and would lie over the caller's
            ' name and number (as VideoForm, they are hidden).
            LogoWelralin.Visible = False
            LogoLabel.Visible = False
            ' Stretches the top label up to five pixels short of the window buttons, which makes
            ' the whole caption a drag handle.
            lblLogoTop.Size = New Drawing.Size((WindowsMinimize.Left - lblLogoTop.Left - 5), 15)
            ' The hidden logo controls are routed to the same drag handlers as lblLogoTop.
            AddHandler LogoLabel.MouseDown, AddressOf Me.lblLogoTop_MouseDown
            AddHandler LogoLabel.MouseUp, AddressOf Me.lblLogoTop_MouseUp
            AddHandler LogoLabel.MouseMove, AddressOf Me.lblLogoTop_MouseMove
            AddHandler LogoWelralin.MouseDown, AddressOf Me.lblLogoTop_MouseDown
            AddHandler LogoWelralin.MouseUp, AddressOf Me.lblLogoTop_MouseUp
            AddHandler LogoWelralin.MouseMove, AddressOf Me.lblLogoTop_MouseMove
        Catch
        End Try

    End Sub

    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToolStripButtonIgnore_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Once the opacity reaches 0.99 (after about 33 ticks), it is clamped, the form is brought to
    ''' the front and repainted, and the timer stops. Opacity is kept just under 1, not set to 1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        WinOpacity += 0.03
        If WinOpacity >= 0.99 Then
            WinOpacity = 0.99
            Me.BringToFront()
            Refresh()

            Timer1.Stop()
        End If
        Me.Opacity = WinOpacity
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Closes only when the released communication is the very object this popup is alerting for;
    ''' releases of other communications are only logged when tracing is on.
    ''' </summary>
    Private Sub AllComms_Communication_Released(ByVal RemovedCommunication As AllCommunications.clsCommunication) Handles AllComms.Communication_Released
        Try
            If SettingsBS.TraceTimes Then log_add("GUI", "PopupAlertingCallWindow communication Released-event has been fired")

            If RemovedCommunication Is AlertingCommunication Then
                If SettingsBS.TraceTimes Then log_add("GUI", "PopupAlertingCallWindow communication Released-event: check was successful ---> close window smoothly")

                SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
            End If
        Catch ex As Exception
            log_add("GUI", "PopupAlertingCallWindow communication release exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws, in order, an optional two-part background gradient, the caption band, the border, and
    ''' then a two-pixel separator line just above the button strip.
    ''' </summary>
    Private Sub PopupAlertingCallForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Dim fillBrush As LinearGradientBrush

            'Fill in gradient
            With Me.ClientRectangle
                Dim newRectangle As New Rectangle(0, 0, sender.width, WindowBuddyCaptionHeight)

                Dim c As Rectangle = Me.ClientRectangle
                Try
                    ' When the third character of strApplyColorImage is "1", the client area is
                    ' split into an upper and a lower half. Each half gets a diagonal gradient
                    ' between transparent and GUIColorHeader2, running in opposite directions so
                    ' the colour is strongest where the halves meet.
                    If SettingsBS.strApplyColorImage.Substring(2, 1) = "1" Then
                        c.Height /= 2
                        fillBrush = New Drawing2D.LinearGradientBrush(c, Color.Transparent, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                        e.Graphics.FillRectangle(fillBrush, c)
                        fillBrush.Dispose()
                        c.Location = New Point(c.Left, c.Height)
                        fillBrush = New Drawing2D.LinearGradientBrush(c, GUIColorHeader2, Color.Transparent, Drawing2D.LinearGradientMode.ForwardDiagonal)
                        e.Graphics.FillRectangle(fillBrush, c)
                        fillBrush.Dispose()
                    End If
                Catch
                End Try

                ' The brush spans the whole client area, but only the caption band (the form's
                ' width by WindowBuddyCaptionHeight) is filled, so the band shows just the top
                ' part of the gradient.
                fillBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, GUIColorHeader1, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                e.Graphics.FillRectangle(fillBrush, newRectangle)
                fillBrush.Dispose()

                Dim c1 As Rectangle = Me.ClientRectangle
                PaintBorder(c1, e.Graphics, Me)
            End With

        Catch

        End Try
        'Draw Separator Line
        With Me
            ' The separator sits five pixels above the strip's height from the bottom. For
            ' example, a form 200 high with a 31-pixel strip gets lines at y = 164 and y = 165, in
            ' the two text colours, inset 10 pixels on each side.
            Dim punkt3 As Integer = .Height - ToolStripAction.Height - 5
            Using pen1 As New Pen(GUIColorText1, 2)
                e.Graphics.DrawLine(pen1, 10, punkt3, .Width - 10, punkt3)
            End Using
            Using pen2 As New Pen(GUIColorText2, 2)
                e.Graphics.DrawLine(pen2, 10, punkt3 + 1, .Width - 10, punkt3 + 1)
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Stores the grab point inside the label and reads the system's full-window-drag setting.
    ''' Without full dragging it draws the first outline exactly at the form's position, because e.X
    ''' - offsetX is zero at this moment.
    ''' </summary>
    Private Sub lblLogoTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lblLogoTop.MouseDown
        ' adds capability to move the form with the mouse on the label with the icon

        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                dragging = True
                offsetX = e.X
                offsetY = e.Y

                gDragFullWindows = GetRegistry_DragFullWindows()

                If gDragFullWindows = False Then
                    frmX = e.X + Me.Left - offsetX
                    frmY = e.Y + Me.Top - offsetY
                    frmLastX = frmX
                    frmLastY = frmY

                    rect.Location = New Point(frmX, frmY)
                    rect.Size = Me.Size

                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                Else
                    ' Full Dragging 
                End If
            End If
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' In outline mode each move erases the previous frame by drawing it again, then draws the new
    ''' frame at the form position plus the mouse offset. In full-drag mode the form itself moves:
    ''' pressing at X = 10 and moving to X = 25 shifts Left by 15.
    ''' </summary>
    Private Sub lblLogoTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lblLogoTop.MouseMove
        ' adds capability to move the form with the mouse on the label with the icon
        Try
            If dragging Then
                If gDragFullWindows = False Then
                    If frmLastX = 0 Then frmLastX = frmX
                    If frmLastY = 0 Then frmLastY = frmY

                    rect.Location = New Point(frmLastX, frmLastY)
                    rect.Size = Me.Size

                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)

                    frmX = e.X + Me.Left - offsetX
                    frmY = e.Y + Me.Top - offsetY

                    rect.Location = New Point(frmX, frmY)
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)

                    frmLastX = frmX
                    frmLastY = frmY
                Else
                    Me.Left = e.X + Me.Left - offsetX
                    Me.Top = e.Y + Me.Top - offsetY
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Erases the last outline frame in outline mode, then moves the form by the offset from the
    ''' grab point to where the button was released, and ends the drag.
    ''' </summary>
    Private Sub lblLogoTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lblLogoTop.MouseUp
        ' adds capability to move the form with the mouse on the label with the icon

        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If gDragFullWindows = False Then
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                End If
                Me.Left = e.X + Me.Left - offsetX
                Me.Top = e.Y + Me.Top - offsetY
                dragging = False
                dragging = False
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Clips the form to a rectangle with rounded corners of radius gGUIRadius; it is rebuilt on
    ''' every resize so the clipping follows the new size.
    ''' </summary>
    Private Sub PopupAlertingCallForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            Dim contentPath As GraphicsPath = roundOffRectangle(Me.ClientRectangle, gGUIRadius)
            Dim contentRegion As New Region(contentPath)

            Me.Region = contentRegion

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Sends ANSWER for this popup's communication, then fades the popup out and disposes it.
    ''' </summary>
    Private Sub ToolStripButtonAnswer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAnswer.Click
        Phone_Command("ANSWER", AlertingCommunication, "", "", Nothing)
        SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
    End Sub

    Private Sub ToolStripButtonIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonIgnore.Click
        ' Hide Control
        SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
    End Sub

    ''' <summary>
    ''' Builds the action strip in code and puts it into PanelButton. All three buttons are
    ''' right-aligned text buttons whose labels come from arrRes by resource index.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Try
            Icon = MyIcon
        Catch
        End Try

        ToolStripAction.Dock = DockStyle.Fill
        ToolStripAction.GripStyle = ToolStripGripStyle.Hidden
        ToolStripAction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonIgnore, Me.ToolStripButtonDeflect, Me.ToolStripButtonAnswer})
        ' Only provisional: Dock is Fill and TableLayoutPanel1_Resize later sets Top and Left
        ' again.
        ToolStripAction.Location = New System.Drawing.Point(3, (PanelButton.Width - ToolStripAction.Width) - 20)
        ToolStripAction.Name = "ToolStripAction"
        ToolStripAction.Size = New System.Drawing.Size(384, 31)
        ToolStripAction.TabIndex = 4
        ToolStripAction.Text = "ToolStrip1"
        PanelButton.Controls.Add(ToolStripAction)
        ToolStripButtonIgnore.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonIgnore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        ToolStripButtonIgnore.ImageTransparentColor = System.Drawing.Color.Magenta
        ToolStripButtonIgnore.Name = "ToolStripButtonIgnore"
        ToolStripButtonIgnore.Size = New System.Drawing.Size(55, 28)
        ToolStripButtonIgnore.Text = arrRes(SettingsBS.resvar, 472)
        ToolStripButtonIgnore.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonIgnore.Font = MyFonts.FontNormal
        ToolStripButtonDeflect.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonDeflect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        ToolStripButtonDeflect.ImageTransparentColor = System.Drawing.Color.Magenta
        ToolStripButtonDeflect.Name = "ToolStripButtonDeflect"
        ToolStripButtonDeflect.Size = New System.Drawing.Size(55, 28)
        ToolStripButtonDeflect.Text = arrRes(SettingsBS.resvar, 37)
        ToolStripButtonDeflect.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonDeflect.Font = MyFonts.FontNormal
        ToolStripButtonAnswer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonAnswer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        ToolStripButtonAnswer.ImageTransparentColor = System.Drawing.Color.Magenta
        ToolStripButtonAnswer.Name = "ToolStripButtonAnswer"
        ToolStripButtonAnswer.Size = New System.Drawing.Size(55, 28)
        ToolStripButtonAnswer.Text = arrRes(SettingsBS.resvar, 10)
        ToolStripButtonAnswer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        ToolStripButtonAnswer.Font = MyFonts.FontNormal

        ' Undocks PanelButton and pins it to the bottom edge, 30 pixels high and 35 pixels above
        ' the form's bottom, anchored so it stretches with the form's width.
        PanelButton.Dock = System.Windows.Forms.DockStyle.None
        PanelButton.Anchor = AnchorStyles.Left + AnchorStyles.Bottom + AnchorStyles.Right
        PanelButton.Height = 30
        PanelButton.Top = Me.Height - 35
        PanelButton.Left = 0
        PanelButton.Width = Me.Width
        PanelButton.BringToFront()

    End Sub

    ''' <summary>
    ''' Does not close the popup. It hands a UserDataDisplay marked as coming from the deflection
    ''' window to gUserData, opens the main window on the phonebook in select mode, and drops this
    ''' popup's TopMost so the main window can come in front of it.
    ''' </summary>
    Private Sub ToolStripButtonDeflect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDeflect.Click
        Dim gdat As New UserDataDisplay
        Try
            gdat.ComeFrom = UserDataDisplay.enumComeFrom.DeflectionWindow
            gUserData = gdat
            MainWindow.MainWindow_Visible(True)
            PhonebookSelectMode = True
            MainWindow.Select_MainPanel("PHONEBOOK")
            Me.TopMost = False
            MainWindow.TopMost = True
            MainWindow.BringToFront()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Polls the communications list. It closes the popup when its own communication is found in a
    ''' state other than Alerting, or when the list holds no phone call, peer-to-peer call or
    ''' conference at all. An exception while walking the list also closes it.
    ''' </summary>
    Private Sub CheckCommunicationClose_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCommunicationClose_timer.Tick
        ' Close the window if no Call or Communication with same PhoneTarget available
        If IamExiting Then Exit Sub

        If SettingsBS.TraceTimes Then log_add("GUI", "PopupAlertingCallWindow communication start looking up")
        Dim Found As Boolean = False
        Try
            For Each Com As AllCommunications.clsCommunication In Communications.colCommunications
                Try
                    If Com Is AlertingCommunication Then
                        If SettingsBS.TraceTimes Then log_add("GUI", "PopupAlertingCallWindow communication found in colCommunications")
                        ' Leaves the loop right after requesting the close, so IamExiting is
                        ' already True at the check below the loop and no second close is
                        ' requested.
                        If Com.CallData.ConnectionState <> AllCommunications.enumConnectionState.Alerting Then

                            If SettingsBS.TraceTimes Then log_add("GUI", "PopupAlertingCallWindow is closed smoothly since <>Alerting-state")

                            SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
                            IamExiting = True
                            Exit For
                        End If
                    End If

                    ' Found tracks whether any call-type communication exists at all, not only
                    ' this popup's own one.
                    Select Case Com.CommTyp
                        Case AllCommunications.enumCommTyp.PhoneCall,
                             AllCommunications.enumCommTyp.PeerToPeerCall,
                             AllCommunications.enumCommTyp.SolvoLioConference,
                             AllCommunications.enumCommTyp.PhoneConference
                            Found = True
                    End Select
                Catch

                End Try
            Next
            ' A list that is empty or holds only other communication types leaves Found False,
            ' which closes the popup.
            Try
                If Not Found And Not IamExiting Then
                    ' Hide Control
                    SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
                    IamExiting = True
                End If
            Catch

            End Try
        Catch ex As Exception
            Try
                log_add("GUI", "PopupAlertingCallWindow is closed smoothly due to Exception: " & ex.Message)

                ' Hide Control
                SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
                IamExiting = True
            Catch
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' Fits the form around the table: 70 pixels taller for the caption and the button strip, and 8
    ''' pixels wider for the side padding. For example, a 300 by 120 table gives a 308 by 190 form.
    ''' </summary>
    Private Sub TableLayoutPanel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel1.Resize

        Dim Hoehe As Integer = 0
        Hoehe = TableLayoutPanel1.Height

        Try
            Me.Height = Hoehe + 70
            Me.Width = TableLayoutPanel1.Width + 8

            ToolStripAction.Top = 5
            ' Right-aligns the strip with 15 pixels to spare at the right edge.
            ToolStripAction.Left = (Me.Width - ToolStripAction.Width) - 15
        Catch

        End Try
        Try
            ' Re-anchors the form to the bottom-right corner of the working area, so it grows up
            ' and to the left as the content grows.
            Me.Top = clsGeneral.ScreenAllWorkingAreaSize().Height - Me.Height
            Me.Left = clsGeneral.ScreenAllWorkingAreaSize().Width - Me.Width
        Catch

        End Try
    End Sub

End Class
