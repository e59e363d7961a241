' Runs a borderless video window for a SIP call, painting placeholder frames for the received
' picture and, when the mirror setting is on, for the self-view. The constructor wires custom
' paint for the window buttons and builds the bottom toolbar and the context menu, and Load then
' restores the saved mirror and send choices by replaying menu clicks and sets up fonts,
' background, grip and caption. The caption labels share one drag state, so pressing any of them
' moves the form. The menu handler toggles mirror or send, opens the camera property window, or
' picks one zoom item, then calls SetOptimalSize.
Option Compare Binary
Option Explicit On

Partial Public Class VideoForm

    ''' <summary>
    ''' Video_SIPPanel_Paint builds its two frames from these location and size pairs, so a pair
    ''' left at its default gives an empty rectangle at the panel origin.
    ''' </summary>
    Public VideoReceiveSize As Size
    Public VideoSendSize As Size
    Public VideoSendLocation As Point
    Public VideoReceiveLocation As Point

    Private Sub VideoForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        load_VideoWindow()
        Me.ResizeRedraw = True

        Try
            ' The item is cleared first because ContextMenuStripVideo1_ItemClicked inverts
            ' Checked, so a replayed click that reaches that handler ends with the item checked
            ' and the self-view controls shown.
            If SettingsBS.VideoShowMirrorvar Then
                CMShowMirror.Checked = False
                PerformItemClick(CMShowMirror)
            End If
        Catch ex As Exception
        End Try

        Try
            ' Replaying the send click goes through the branch that calls sendVideoStream on
            ' CallSessions(1); if that throws, this Try swallows it and loading continues.
            If SettingsBS.VideoSendvar Then
                CMSendVideo.Checked = False
                PerformItemClick(CMSendVideo)
            End If
        Catch ex As Exception
        End Try

        Try
            ' Only the check mark is set here; 50 % is the zoom item marked at start, and no
            ' layout call follows in this method.
            CM50.Checked = True
        Catch ex As Exception
        End Try

        Try
            lblReceive.Font = MyFonts.FontSmall
            lblSend.Font = MyFonts.FontSmall
            lblSIPReceive.Font = MyFonts.FontSmall
            lblSIPSend.Font = MyFonts.FontSmall
            lblVideoReceive.Font = MyFonts.FontBigBold
            lblVideoSend.Font = MyFonts.FontBigBold
        Catch ex As Exception
        End Try

        BackgroundImage = MainBackgroundImage
        BackColor = MainWindow.BackColor
        ' The stored integer is cast straight to the ImageLayout enumeration, so it must hold one
        ' of that enumeration's values.
        BackgroundImageLayout = CType(SettingsBS.intLayout, ImageLayout)

        Controls.Add(WindowsClose)
        Controls.Add(WindowsMinimize)
        Controls.Add(WindowsMaximize)

        Try
            lblGrip.Text = ""
            lblGrip.Image = MainForm.ImageListGeneral32.Images.Item("EDGE")
        Catch ex As Exception
        End Try

        lblGrip.AutoSize = False

        ' The path runs (8, H) to (W, 8) to (W, H) and back to (8, H), so the region keeps a
        ' lower-right triangle; a 32 by 32 label keeps corners (8,32), (32,8) and (32,32).
        ' AutoSize is off beforehand so Width and Height stay fixed.
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim edg As Integer = 8
        gp.AddLine(edg, lblGrip.Height, lblGrip.Width, edg)
        gp.AddLine(lblGrip.Width, edg, lblGrip.Width, lblGrip.Height)
        gp.AddLine(lblGrip.Width, lblGrip.Height, edg, lblGrip.Height)

        lblGrip.Region = New Region(gp)

        WindowsButtonsSet(WindowsClose, WindowsMaximize, WindowsMinimize, 22)
        ' WindowsClose must already belong to a parent, which the Controls.Add above provides; its
        ' right edge then sits flush with the parent's right edge at the top.
        WindowsClose.Location = New Point(WindowsClose.Parent.Width - WindowsClose.Width - 0, 0)

        Logo1.Image = MainWindow.ImageListGeneral15.Images.Item("BUTTONGREY")
        Me.Controls.Add(Logo1)

        Me.Controls.Add(LogoLabel)
        Me.Controls.Add(lblLogoTop)
        Me.Controls.Add(LogoWelralin)

        LogoParameterSet(Logo1, LogoLabel, lblLogoTop, WindowBuddyCaptionHeight, LeftBuddyLogoOffset, LogoWelralin)
        LogoWelralin.Visible = False
        LogoLabel.Visible = False
        ' The caption label stretches to 5 pixels short of the minimize button, at a fixed height
        ' of 15.
        lblLogoTop.Size = New Size(WindowsMinimize.Left - lblLogoTop.Left - 5, 15)


        ' These two labels reuse the caption's drag handlers, so pressing on either of them moves
        ' the form just as the caption does.
        AddHandler LogoLabel.MouseDown, AddressOf lblLogoTop_MouseDown
        AddHandler LogoLabel.MouseUp, AddressOf lblLogoTop_MouseUp
        AddHandler LogoLabel.MouseMove, AddressOf lblLogoTop_MouseMove

        AddHandler LogoWelralin.MouseDown, AddressOf lblLogoTop_MouseDown
        AddHandler LogoWelralin.MouseUp, AddressOf lblLogoTop_MouseUp
        AddHandler LogoWelralin.MouseMove, AddressOf lblLogoTop_MouseMove
    End Sub

    ''' <summary>
    ''' With onoff True the form is clipped to a rounded rectangle of radius gGUIRadius and its
    ''' chrome is shown; with False the radius is 1 and the chrome is hidden. The close button stays
    ''' visible in both cases. The region comes from ClientRectangle at call time, so it must be
    ''' called again after a resize.
    ''' </summary>
    Public Sub SetControlsVisibility(ByVal onoff As Boolean)
        Dim PathBase2 As System.Drawing.Drawing2D.GraphicsPath
        Dim myPen As New Pen(Color.Aqua, 5)
        If onoff Then
            Try
                PathBase2 = roundOffRectangle(Me.ClientRectangle, gGUIRadius)
                Dim regionBase2 As New Drawing.Region(PathBase2)
                Me.Region = regionBase2
                PathBase2.Dispose()
            Catch
            End Try
        Else
            Try
                PathBase2 = roundOffRectangle(Me.ClientRectangle, 1)
                Dim regionBase2 As New Drawing.Region(PathBase2)
                Me.Region = regionBase2
                PathBase2.Dispose()
            Catch
            End Try
        End If
        lblGrip.Visible = onoff
        lblLogoTop.Visible = onoff
        Logo1.Visible = onoff
        LogoLabel.Visible = onoff
        LogoWelralin.Visible = onoff
        WindowsMaximize.Visible = onoff
        WindowsMinimize.Visible = onoff
        WindowsClose.Visible = True
        myPen.Dispose()
      
    End Sub

    ''' <summary>
    ''' All toolbar and menu setup sits in one Try, so a failure skips the rest of it, but
    ''' SetOptimalSize still runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        AddHandler WindowsClose.Paint, AddressOf WindowsClosePaint2
        AddHandler WindowsMinimize.Paint, AddressOf WindowsMinimizePaint
        AddHandler WindowsMaximize.Paint, AddressOf WindowsMaximizePaint

        Try
            VideoToolStrip1.Parent = PanelTools
            VideoToolStrip1.Renderer = New MainForm.Renderer_OKCancel
            VideoToolStrip1.AutoSize = True
            VideoToolStrip1.Font = MyFonts.FontSmall
            VideoToolStrip1.BackColor = GUIColorToolbar
            VideoToolStrip1.BackgroundImageLayout = ImageLayout.None
            VideoToolStrip1.GripStyle = ToolStripGripStyle.Hidden
            VideoToolStrip1.Dock = DockStyle.Bottom

            VideoToolStrip1.Items.Add(VideoToolStrip1Settings)
            VideoToolStrip1Settings.Alignment = ToolStripItemAlignment.Right
            VideoToolStrip1Settings.DisplayStyle = ToolStripItemDisplayStyle.Text
            VideoToolStrip1Settings.Name = "VideoToolStrip1Settings"
            VideoToolStrip1Settings.Text = "Settings"
            VideoToolStrip1Settings.TextAlign = ContentAlignment.TopCenter
            VideoToolStrip1Settings.Font = MyFonts.FontSmall


            ContextMenuStripVideo1.BackColor = MainWindow.ContextMenuStripView.BackColor
            ContextMenuStripVideo1.Renderer = New MainForm.myRenderer2
            ContextMenuStripVideo1.Font = MyFonts.FontSmall
            ' Menu order is send, mirror, format, a separator, then the five zoom items.
            ContextMenuStripVideo1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMSendVideo, Me.CMShowMirror, CMVideoFormat, New ToolStripSeparator, CM25, CM50, CM100, CM200, CM400})

            CMSendVideo.Text = ""
            ' The click handler dispatches on these Name values, so each item must keep a distinct
            ' name.
            CMSendVideo.Name = "CMSendVideo"
            CMShowMirror.Text = ""
            CMShowMirror.Name = "CMShowMirror"
            CMVideoFormat.Text = ""
            CMVideoFormat.Name = "CMVideoFormat"
            ' A disabled item raises no click, so the format branch of the click handler stays
            ' unreachable while this holds.
            CMVideoFormat.Enabled = False

            CM25.Text = "25 %"
            CM25.Name = "CM25"
            CM50.Text = "50 %"
            CM50.Name = "CM50"
            CM100.Text = "100 %"
            CM100.Name = "CM100"
            CM200.Text = "200 %"
            CM200.Name = "CM200"
            CM400.Text = "400 %"
            CM400.Name = "CM400"
            CM400.Visible = False


        Catch ex As Exception
        End Try

        SetOptimalSize()
    End Sub
    ''' <summary>
    ''' dragging and the press offset are shared by every caption label that uses these handlers.
    ''' </summary>
    Private dragging As Boolean
    Private offsetX As Integer
    Private offsetY As Integer

    Private newWidth As Integer
    Private newHeight As Integer
    Private rect As New Rectangle

    Private Sub lblLogoTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseDown

        If e.Button = MouseButtons.Left Then
            dragging = True
            offsetX = e.X
            offsetY = e.Y
        End If
    End Sub
    Private Sub lblLogoTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseMove
        If dragging Then

            ' e.X is in label coordinates, so the form shifts by the cursor's movement from the
            ' press point. Pressed at (10,5) and moved to (14,5), Left grows by 4, which puts the
            ' label back under the cursor at about x 10.
            Me.Left = e.X + Me.Left - offsetX
            Me.Top = e.Y + Me.Top - offsetY

        End If
    End Sub
    Private Sub lblLogoTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseUp
        If e.Button = MouseButtons.Left Then
            dragging = False
        End If
    End Sub

    Private Sub chkMirror_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The close button does not close the form; it hands control to
    ''' MainWindow.VideoField_ExternIntern with True.
    ''' </summary>
    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsClose.Click
        MainWindow.VideoField_ExternIntern(True)
    End Sub

    Private Sub VideoToolStrip1Settings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VideoToolStrip1Settings.Click
        ' The menu is placed relative to the item's owner strip, with Y equal to the item height
        ' minus the menu height, so it opens above the strip. With an item height of 22 and a menu
        ' height of 120, Y is -98. The members are late-bound on sender.
        ContextMenuStripVideo1.Show(sender.owner, sender.bounds.left, sender.bounds.height - ContextMenuStripVideo1.Height)
    End Sub

    Private frmLastWidth As Integer
    Private frmLastHeight As Integer
    Private frmWidth As Integer
    Private frmHeight As Integer


    ''' <summary>
    ''' Mirror, format and send each return early, so the zoom check marks are untouched. Any other
    ''' item clears all five zoom marks and then inverts the clicked one, which sets it, so at most
    ''' one zoom item is checked.
    ''' </summary>
    Private Sub ContextMenuStripVideo1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripVideo1.ItemClicked
        Try
            ContextMenuStripVideo1.Close()
        Catch ex As Exception
        End Try

        Try

            Select Case e.ClickedItem.Name
                Case CMShowMirror.Name
                    CMShowMirror.Checked = Not CMShowMirror.Checked
                    Try
                        ' The setting is stored before the panel is invalidated because
                        ' Video_SIPPanel_Paint reads VideoShowMirrorvar to decide whether the
                        ' self-view frame is drawn.
                        SettingsBS.VideoShowMirrorvar = CMShowMirror.Checked
                        custSend.Visible = CMShowMirror.Checked
                        lblSend.Visible = CMShowMirror.Checked
                        lblSIPSend.Visible = CMShowMirror.Checked

                        SetOptimalSize()
                        Video_SIPPanel.Invalidate()
                    Catch
                    End Try
                    Return
                Case CMVideoFormat.Name
                    ContextMenuStripVideo1.Close()
                    ' The configured capture device is looked up by position in
                    ' VideoDeviceCaptureList, and that index is passed with this form's handle to
                    ' open the camera property window.
                    goSIP.SIPWindow.DM.showCameraPropertyWindow(Me.Handle, clsGeneral.FindPosInArrayList(SettingsBS.SIPVideoCaptureTerminalvar, goSIP.VideoDeviceCaptureList, False))
                    Return
                Case CMSendVideo.Name
                    ' Checked and the stored setting change before sendVideoStream runs, so if the
                    ' call throws (for example when CallSessions(1) is absent), the outer Try
                    ' swallows it and the menu still shows the new state.
                    CMSendVideo.Checked = Not CMSendVideo.Checked
                    If CMSendVideo.Checked Then
                        SettingsBS.VideoSendvar = True
                        ' The session id is converted with CInt, and the second argument is 1 to
                        ' start sending and 0 to stop.
                        goSIP.SIPWindow.SIP.sendVideoStream(CInt(goSIP.CallSessions(1).GetSessionId), 1)
                    Else
                        SettingsBS.VideoSendvar = False
                        goSIP.SIPWindow.SIP.sendVideoStream(CInt(goSIP.CallSessions(1).GetSessionId), 0)

                    End If

                    Return
                Case Else

            End Select

            CM25.Checked = False
            CM50.Checked = False
            CM100.Checked = False
            CM200.Checked = False
            CM400.Checked = False

            Select Case e.ClickedItem.Name
                Case CM25.Name
                    CM25.Checked = Not CM25.Checked
                Case CM50.Name
                    CM50.Checked = Not CM50.Checked
                Case CM100.Name
                    CM100.Checked = Not CM100.Checked
                Case CM200.Name
                    CM200.Checked = Not CM200.Checked
                Case CM400.Name
                    CM400.Checked = Not CM400.Checked
                Case Else
            End Select
            ' The qualified VideoWindow.SetOptimalSize runs after each zoom choice.
            VideoWindow.SetOptimalSize()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The background gradient is drawn in two halves meeting at mid-height. For a height of 400,
    ''' CInt(400 / 2) gives 200, so the second half starts at y 200 with height 200; CInt rounds
    ''' halves to even.
    ''' </summary>
    Private Sub VideoForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim rctDraw As Rectangle
            rctDraw = Me.ClientRectangle

            Dim rctCaption As New Rectangle(0, 0, sender.width, WindowBuddyCaptionHeight)
            Dim gbrBackColor As Drawing2D.LinearGradientBrush

            Try
                ' Only a first character of "1" enables the gradient; a shorter value throws in
                ' Substring and the inner Catch skips the gradient.
                If SettingsBS.strApplyColorImage.Substring(0, 1) = "1" Then
                    rctDraw.Height = CInt(rctDraw.Height / 2)
                    gbrBackColor = New Drawing2D.LinearGradientBrush(rctDraw, Color.Transparent, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                    e.Graphics.FillRectangle(gbrBackColor, rctDraw)
                    gbrBackColor.Dispose()
                    rctDraw.Location = New Point(rctDraw.Left, rctDraw.Height)
                    gbrBackColor = New Drawing2D.LinearGradientBrush(rctDraw, GUIColorHeader2, Color.Transparent, Drawing2D.LinearGradientMode.ForwardDiagonal)
                    e.Graphics.FillRectangle(gbrBackColor, rctDraw)
                    gbrBackColor.Dispose()
                End If
            Catch
            End Try

            ' Caption band and border follow lblGrip's visibility, which SetControlsVisibility
            ' switches, so they appear only with the chrome. The brush spans the whole client area
            ' but only the caption strip is filled, so just the top slice of the gradient shows.
            If lblGrip.Visible Then
                gbrBackColor = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, GUIColorHeader1, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                e.Graphics.FillRectangle(gbrBackColor, rctCaption)
                gbrBackColor.Dispose()
                PaintBorder(Me.ClientRectangle, e.Graphics, Me)
            End If

        Catch
        End Try
    End Sub

    Private Sub Video_SIPPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Video_SIPPanel.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                ' A right click on the video panel opens the same menu as the Settings toolbar
                ' item, at the cursor position.
                ContextMenuStripVideo1.Show(Video_SIPPanel, e.Location)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The receive frame is always drawn; the send frame only when the mirror setting is on. Each
    ''' gets the resource text with "&amp;" removed, offset 25 left and 6 up from its centre, so a
    ''' frame at (0,0) of 320 by 240 puts the text at (135,114).
    ''' </summary>
    Private Sub Video_SIPPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Video_SIPPanel.Paint
        Try
            Dim myBrush As New SolidBrush(GUIColorHeader2)
            Dim bckBrush As Drawing2D.LinearGradientBrush
            Dim rctVideoReceive As New Rectangle(VideoReceiveLocation, VideoReceiveSize)
            Dim rctVideoSend As New Rectangle(VideoSendLocation, VideoSendSize)

            Dim myPen As New Pen(Color.LightGray, 2)


            bckBrush = New Drawing2D.LinearGradientBrush(rctVideoReceive, Color.Transparent, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(bckBrush, rctVideoReceive)
            bckBrush.Dispose()
            e.Graphics.DrawRectangle(myPen, rctVideoReceive)
            e.Graphics.DrawString(arrRes(SettingsBS.resvar, 282).Replace("&", ""), MyFonts.FontBigBold, myBrush, CSng(VideoReceiveLocation.X + VideoReceiveSize.Width / 2 - 25), CSng(VideoReceiveLocation.Y + VideoReceiveSize.Height / 2 - 6))

            If SettingsBS.VideoShowMirrorvar Then
                bckBrush = New Drawing2D.LinearGradientBrush(rctVideoSend, Color.Transparent, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                e.Graphics.FillRectangle(bckBrush, rctVideoSend)
                bckBrush.Dispose()
                e.Graphics.DrawRectangle(myPen, rctVideoSend)
                e.Graphics.DrawString(arrRes(SettingsBS.resvar, 282).Replace("&", ""), MyFonts.FontBigBold, myBrush, CSng(VideoSendLocation.X + VideoSendSize.Width / 2 - 25), CSng(VideoSendLocation.Y + VideoSendSize.Height / 2 - 6))
            End If
            myBrush.Dispose()
            myPen.Dispose()

        Catch ex As Exception
        End Try
    End Sub
End Class
