' Handles several MainForm events and defines nested ToolStripRenderer classes. Clicking the
' status info item resets the global info record, opens the info window, fills the caller boxes
' and sends a GETTEXTINFO request through oTCPConnection. Resizing the communication panel re-lays
' its toolbar and text boxes in a fixed order, because later sizes copy earlier ones. Presses on
' communication tabs use each communication's hold timer to tell a second press (unhold) from a
' first one, and right presses start a drag. The volume ruler is a child form created once and
' shown again from a one-shot timer, while the renderers paint gradients or rounded highlights or
' suppress parts of the default drawing.
Option Explicit On

Imports System.Drawing.Drawing2D

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in stages, each in its own Try, so a failure skips only that stage. The outer Try sits
    ''' before the cursor reset, so the wait cursor is restored even when a stage throws.
    ''' </summary>
    Private Sub StatusInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusInfo.Click


        'Das CallerWindows chekcen
        Cursor.Current = Cursors.WaitCursor
        Try

            ' A new record replaces gInfoPhoneData, so no field from an earlier lookup carries
            ' over. Only Number and Server are filled here.
            gInfoPhoneData = New AllPhoneBooks.strucPhonebookData
            gInfoPhoneData.Number = gDevice.Device
            gInfoPhoneData.Server = SettingsBS.servernamevar
            ' The info window opens 30 px right of and 70 px below the main window's top-left
            ' corner.
            InfoWindowOpen(MainWindow.Left + 30, MainWindow.Top + 70, True)

            ' Substring(1, 1) throws when the setting is shorter than two characters; the empty
            ' Catch then just skips reading the text.
            Try
                ' The second character of this setting switches reading on (as in the Outlook timer).
                If SettingsBS.outlookoutofofficevar.Substring(1, 1) = "1" Then
                    OutOfOfficeTextRead()
                End If
            Catch
            End Try
            Try
                ' The caller-info layout string from the settings is stored on gBuddy before the
                ' boxes are set, so InfoBP_SetBoxes works from the current setting.
                gBuddy.InfoStringBS = SettingsBS.strCallerInfo
                Buddies.InfoBP_SetBoxes(gBuddy)
            Catch ex As Exception

            End Try
            ' Clearing first means repeated clicks do not stack duplicate tabs. BSInfoTab is
            ' always added first, and PresenceInfoTab is added only when strPBX is "BP".
            InfoBS_TabControl.Controls.Clear()
            'Die unteren Tabs sind Sonderinfo je nach Server
            If SettingsBS.strPBX = "BP" Then

                InfoBS_TabControl.Controls.Add(BSInfoTab)
                InfoBS_TabControl.Controls.Add(PresenceInfoTab)
            Else
                InfoBS_TabControl.Controls.Add(BSInfoTab)
            End If

            Try


                ' The request is one comma-separated line ended by a carriage return: command,
                ' strResponseKey, number, server. No reply is awaited here; the boxes are
                ' refreshed at once from gBuddy as it stands.
                oTCPConnection.SocketClient.Send("GETTEXTINFO," & strResponseKey & "," & gInfoPhoneData.Number & "," & gInfoPhoneData.Server & vbCr)
                Buddies.InfoBP_SetBoxes(gBuddy)
                CallerInfoControlSet(gBuddy.InfoStringBS, Me)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' This line is outside both Try blocks, so it runs on success and after any swallowed
        ' exception.
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Each layout step has its own Try, so one failing control does not stop the later ones. The
    ''' order matters because the SMS box copies the recipient box's width and the instant-message
    ''' box copies the SMS box's size.
    ''' </summary>
    Private Sub PanelCommunicationNew_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCommunicationNew.Resize

        Try
            ToolStrip2SplitButtonHelp.AutoSize = True
            ToolStrip2SplitButtonView.AutoSize = True
            ToolStrip2SplitButtonSettings.AutoSize = True
            ' Switching AutoSize on and then off sizes each button to its current text once, then
            ' fixes that width until the next resize. The strip is placed and rounded after that,
            ' so its region covers the buttons' new width. The size is also set from the text:
            ' Mono lays a button without AutoSize out at the size last set to it.
            ToolStrip2SplitButtonHelp.Size = ToolStrip2SplitButtonHelp.GetPreferredSize(Size.Empty)
            ToolStrip2SplitButtonView.Size = ToolStrip2SplitButtonView.GetPreferredSize(Size.Empty)
            ToolStrip2SplitButtonSettings.Size = ToolStrip2SplitButtonSettings.GetPreferredSize(Size.Empty)
            ToolStrip2SplitButtonHelp.AutoSize = False
            ToolStrip2SplitButtonView.AutoSize = False
            ToolStrip2SplitButtonSettings.AutoSize = False
            ' The strip's right edge ends 10 px left of the minimize control. Example:
            ' WindowsMinimize.Left 500 and strip width 180 give Left 310, so the strip spans 310
            ' to 490.
            ToolStrip2.Left = WindowsMinimize.Left - ToolStrip2.Width - 10
            ToolStrip2.Visible = True
            roundOffLabel(ToolStrip2, 10)
            ToolStrip2.BringToFront()

        Catch ex As Exception

        End Try
        Try
            ' The recipient box stretches to leave a 30 px right margin inside the panel.
            PhoneRichtTextTo.Width = PanelCommunicationNew.Width - PhoneRichtTextTo.Left - 30
        Catch ex As Exception

        End Try
        Try
            ' The SMS box fills down to 10 px above the panel's bottom edge. It takes the
            ' recipient box's width, so if the step above failed it keeps the old width.
            PhoneSMSText.Height = PanelCommunicationNew.Height - PhoneSMSText.Top - 10
            PhoneSMSText.Width = PhoneRichtTextTo.Width

        Catch ex As Exception

        End Try
        Try
            ' Must run after the SMS box is sized, since this copies its final size.
            PhoneInstantMessage.Size = PhoneSMSText.Size
        Catch ex As Exception

        End Try
        Try
            ' Puts the strip's bottom-right corner on the recipient box's top-right corner.
            ' Example: box Left 100, Width 400, Top 50 with a strip of 80×25 gives (420, 25).
            PhoneNewToolStrip.Location = New Point(PhoneRichtTextTo.Left + PhoneRichtTextTo.Width - PhoneNewToolStrip.Width, PhoneRichtTextTo.Top - PhoneNewToolStrip.Height)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The border is shown and hidden together with the SMS box, and the box is raised so it is
    ''' drawn above its border.
    ''' </summary>
    Private Sub PhoneSMSText_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneSMSText.VisibleChanged
        PhoneSMSTextBorder.Visible = PhoneSMSText.Visible
        PhoneSMSText.BringToFront()
    End Sub
    ''' <summary>
    ''' Each press replaces any earlier connection-info window with a new one at the mouse position.
    ''' No window is made while the login window is showing.
    ''' </summary>
    Private Sub StatusConnectWarning_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusConnectWarning.MouseDown
        Try

        Catch ex As Exception

        End Try
        Try
            ' On the first press ConnectionInfoWindow is still Nothing, so Close throws and the
            ' empty Catch absorbs it.
            ConnectionInfoWindow.Close()
        Catch ex As Exception

        End Try
        Try
            If Not ConnectionInfoWindow Is Nothing Then
                ConnectionInfoWindow.Dispose()
            End If
        Catch ex As Exception

        End Try
        If isLoginWindow() = False Then
            ConnectionInfoWindow = New ConnectionInfoForm
            ' e.X is relative to the pressed item, so the item's Bounds.Left is added to get strip
            ' coordinates before PointToScreen. Example: item Left 200 and click X 15 give strip X
            ' 215. sender is late-bound here.
            ConnectionInfoWindow.Location = StatusStrip1.PointToScreen(New Point(CInt(e.X + sender.Bounds.Left), e.Y))
            ConnectionInfoWindow.Visible = False

            ' The window starts invisible with opacity 0, and SmoothVisibility is then asked to
            ' show it with VisibleImmediate.
            ConnectionInfoWindow.Opacity = 0
            ConnectionInfoWindow.SmoothVisibility.isVisible = True
            ConnectionInfoWindow.SmoothVisibility.ChangeVisibilty(ConnectionInfoWindow, clsSmoothVisibility.enumVisibility.VisibleImmediate, clsSmoothVisibility.enumHiddenMode.Hide)
        End If

    End Sub

    ''' <summary>
    ''' Paints two diagonal gradient bands: the top half goes from transparent to GUIColor2, the
    ''' bottom half from GUIColor2 to transparent. The bands are sized from the form's
    ''' ClientRectangle. The whole paint is skipped while DonNotExecutePainEvent is True.
    ''' </summary>
    Private Sub ToolStripCommunication_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ToolStripCommunication.Paint
        If DonNotExecutePainEvent = True Then Exit Sub
        Dim buttonPath As GraphicsPath = Nothing
        Dim ButtonBrush As LinearGradientBrush = Nothing
        Dim RectBounds As Rectangle = Me.ClientRectangle
        Dim Rect1 As New Rectangle

        ' `/` yields a Double that is rounded back into the Integer with banker's rounding.
        ' Example: 25 becomes 12.5, which gives 12; 27 becomes 13.5, which gives 14.
        RectBounds.Height /= 2
        ButtonBrush = New LinearGradientBrush(RectBounds, Color.Transparent, GUIColor2, LinearGradientMode.BackwardDiagonal)
        e.Graphics.FillRectangle(ButtonBrush, RectBounds)
        ' The second band starts where the first ends. A height of 600 gives bands at 0–300 and
        ' 300–600.
        RectBounds.Location = New Point(RectBounds.Left, RectBounds.Height)

        'toolstrip border
        ButtonBrush = New LinearGradientBrush(RectBounds, GUIColor2, Color.Transparent, LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(ButtonBrush, RectBounds)

    End Sub

    Private Sub CommTabPages_PageDoubleClick(ByVal page As TabPages.TabPage) Handles CommTabPages.PageDoubleClick


    End Sub
    ''' <summary>
    ''' A press while the communication's TimerDoubleClickHold is still enabled counts as the second
    ''' click and tries to unhold the call. Otherwise the press starts the timer. A right-button
    ''' press also starts a drag of the communication.
    ''' </summary>
    Private Sub CommTabPages_PageMouseDown(ByVal page As TabPages.TabPage, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CommTabPages.PageMouseDown
        Dim ObjectSelected(0) As AllCommunications.clsCommunication
        Dim myCommunication As AllCommunications.clsCommunication = Nothing
        ' If no communication belongs to the page, the access below throws and is swallowed, so no
        ' timer starts. The right-button drag section still runs.
        myCommunication = Communications.GetCommunicationFromPage(page)

        Try
            If myCommunication.TimerDoubleClickHold.Enabled = True Then

                Try
                    'is trying to unhold
                    Select Case Communications.GetCommunicationFromPage(page).CallData.ConnectionState
                        Case AllCommunications.enumConnectionState.Onhold
                            PhoneControlToolStrip_Up.PerformClick()
                        Case AllCommunications.enumConnectionState.OnholdbyOrig, AllCommunications.enumConnectionState.OnholdbyTrans
                            PerformItemClick(Comm_Strip1Hold)
                    End Select

                Catch
                End Try
                ' Leaving here means a second press never starts a drag.
                Exit Sub

            End If


            myCommunication.TimerDoubleClickHold.Start()
        Catch ex As Exception

        End Try
        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then

                ' The payload is a one-element array of communications. DoDragDrop blocks until
                ' the drag ends.
                ObjectSelected(0) = myCommunication
                clsGeneral.WaitEvents(200)
                CommTabPages.DoDragDrop(ObjectSelected, DragDropEffects.Move)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CommTabPages_PageMouseUp(ByVal page As TabPages.TabPage, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CommTabPages.PageMouseUp
        Try
            ' No drag is started: without data Windows starts none (DoDragDrop throws), while Mono's
            ' X11 code starts an empty one that throws outside any handler. A drag ends with the button.
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The form is built only on the first call; each call then resizes, repositions and shows it.
    ''' The trackbar is enabled only for SIP or TAPI2 when goSIP.SIPWindow.DM exists.
    ''' </summary>
    Private Sub VolumeRulerStart()
        Dim RulerLocation As New Point


        Try


            ' The anchor is 40 px right of the volume item's X inside the status strip, at the
            ' strip's top edge.
            RulerLocation = New Point(StatusStrip1.Left + StatusVolumeSelect.Bounds.X + 40, StatusStrip1.Top + 0)


            Try
                If VolumeControlWindow Is Nothing Then
                    VolumeControlWindow = New VolumeControlForm
                    ' TopLevel must be False before Parent is set, because WinForms refuses to
                    ' parent a top-level form.
                    VolumeControlWindow.TopLevel = False
                    VolumeControlWindow.Parent = MainWindow
                    VolumeControlWindow.Opacity = 1

                    roundOffLabel(VolumeControlWindow, 10)
                End If
                ' The outer Catch sets BlockClose back to False if a later step escapes to it.
                VolumeControlWindow.BlockClose = True

                VolumeControlWindow.Height = VolumeControlWindow.WindowsHeight
                VolumeControlWindow.VolumeTrackBar.Height = VolumeControlWindow.WindowsHeight
                VolumeControlWindow.VolumeTrackBar.BackColor = GUIColorToolbar
                VolumeControlWindow.TopMost = True
                VolumeControlWindow.BringToFront()
                VolumeControlWindow.Visible = True
                VolumeControlWindow.Parent = MainWindow
                ' The window sits with its bottom on the strip's top, 27 px left of the anchor.
                ' Example: strip at Left 0 and Top 400, item X 300 and WindowsHeight 150 give Left
                ' 313 and Top 250.
                VolumeControlWindow.Top = RulerLocation.Y - VolumeControlWindow.WindowsHeight
                VolumeControlWindow.Left = RulerLocation.X - 27
                VolumeControlWindow.Invalidate()
            Catch ex As Exception

            End Try


            Try
                VolumeControlWindow.InitializeTrackerValue()
                VolumeControlWindow.Visible = True

            Catch ex As Exception

            End Try


            Try
                'It will not work until it is connected otherwise there is no way to set the volume
                VolumeControlWindow.VolumeTrackBar.Enabled = False
                ' Every other protocol leaves the trackbar disabled. If reading SIPWindow throws,
                ' the method also leaves with it disabled.
                Select Case protocolvar
                    Case enumProtocol.SIP, enumProtocol.TAPI2
                        Try
                            If Not goSIP.SIPWindow.DM Is Nothing Then
                                VolumeControlWindow.VolumeTrackBar.Enabled = True
                            End If
                        Catch ex As Exception
                            Exit Sub
                        End Try
                    Case Else
                        Exit Sub
                End Select
            Catch ex As Exception
            End Try


        Catch ex As Exception
            Try
                'in case the fading out of the volume control window is still working
                'block closing
                VolumeControlWindow.BlockClose = False

            Catch
            End Try
        End Try

    End Sub

    Private Sub timerVolumeRuler_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerVolumeRuler.Tick

        Try

            ' Stopping first makes the timer one-shot: each Start leads to a single
            ' VolumeRulerStart.
            timerVolumeRuler.Stop()
            VolumeRulerStart()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Arrows are drawn in GUIColorText1, and menu-item and drop-down backgrounds are suppressed.
    ''' Split buttons get the base button background, and the strip is filled in two bands.
    ''' </summary>
    Public Class Renderer_Search
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
            e.ArrowColor = GUIColorText1
            MyBase.OnRenderArrow(e)
        End Sub


        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        End Sub


        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)

        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
            Dim Rect1 As Rectangle = e.AffectedBounds
            Dim Rect2 As Rectangle
            Rect1.Location = New Point(0, 0)
            Rect2 = Rect1
            ' Half the height plus one, rounded with banker's rounding. Example: height 25 gives
            ' 12.5 + 1 = 13.5, so 14.
            Rect2.Height = Rect1.Height / 2 + 1
            Dim ToolStripBrush As LinearGradientBrush = New LinearGradientBrush(Rect2, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(ToolStripBrush, Rect2)

            'toolstrip border
            Rect2.Location = New Point(Rect2.Left, Rect2.Height - 2)
            Rect2.Height += 3
            ToolStripBrush = New LinearGradientBrush(Rect2, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(ToolStripBrush, Rect2)
            Try
                Rect1 = Nothing
                Rect2 = Nothing
                ToolStripBrush.Dispose()

            Catch ex As Exception

            End Try

        End Sub
    End Class
    ''' <summary>
    ''' Draws menu items with text colors chosen by state, an optional light-gray tag background and
    ''' a rounded gradient hover. Strip backgrounds get one tall transparent-to-GUIColorToolbar
    ''' gradient.
    ''' </summary>
    Public Class myRenderer2
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
            e.ArrowColor = GUIColorText1
            MyBase.OnRenderArrow(e)
        End Sub


        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            Try

                Dim ButtonBrush As LinearGradientBrush = Nothing
                Dim buttonPath As GraphicsPath = Nothing
                Dim RectBounds As Rectangle = e.Item.Bounds
                Dim objTag As strucButtonTag
                RectBounds.Location = New Point(0, 0)

                ' The text color is chosen before any drawing: blue for an underlined font,
                ' GUIColorText2 when selected, GUIColorText1 otherwise.
                If e.Item.Font.Underline Then 'toolstrip menuitems are drawn differently, otherwise there would be a difference between ont and not hover over
                    e.Item.ForeColor = Color.Blue

                ElseIf e.Item.Selected Then
                    e.Item.ForeColor = GUIColorText2
                Else

                    e.Item.ForeColor = GUIColorText1

                End If

                Try
                    ' A Tag of another type makes CType throw, and a Nothing Tag makes the TagType
                    ' read below throw. Both jump to the Catch, so such items skip the tag
                    ' handling but still get the hover highlight.
                    objTag = CType(e.Item.Tag, strucButtonTag)
                    If Not objTag Is Nothing Then
                        If objTag.UseOtherBackGroundInContextMenu = True Then
                            ButtonBrush = New LinearGradientBrush(RectBounds, Color.LightGray, Color.LightGray, LinearGradientMode.ForwardDiagonal)
                            buttonPath = roundOffRectangle(RectBounds, 5)
                            e.Graphics.FillRectangle(ButtonBrush, RectBounds)
                        End If
                    End If
                    ' Items tagged "LABEL" return here, so they never get the hover highlight.
                    If objTag.TagType = "LABEL" Then Exit Sub
                Catch ex As Exception

                End Try


                'toolstrip border

                If e.Item.Selected Then
                    ' The selected item is filled with a GUIColor2-to-GUIColor1 gradient inside a
                    ' rounded path of radius 5, then outlined in GUIColor2.
                    ButtonBrush = New LinearGradientBrush(RectBounds, GUIColor2, GUIColor1, LinearGradientMode.ForwardDiagonal)
                    buttonPath = roundOffRectangle(RectBounds, 5)
                    e.Graphics.FillPath(ButtonBrush, buttonPath)
                    e.Graphics.DrawPath(New Pen(GUIColor2, 1), buttonPath)
                End If


                Try
                    RectBounds = Nothing
                    ' When nothing was drawn, ButtonBrush is Nothing and Dispose throws; the empty
                    ' Catch absorbs it.
                    ButtonBrush.Dispose()
                    buttonPath.Dispose()
                    objTag = Nothing
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)


        End Sub
        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)
        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
            Dim Rect1 As Rectangle = e.AffectedBounds
            Dim Rect2 As Rectangle
            Rect1.Location = New Point(0, 0)
            Rect2 = Rect1
            ' The gradient rectangle starts 11000 px above the strip and is 30000 px tall. A 30 px
            ' strip therefore lies about 37 % of the way along it and is painted an almost even
            ' blend.
            Rect2.Location = New Point(Rect2.Left, Rect2.Top - 11000)

            Rect2.Height = 30000
            Dim ToolStripBrush As LinearGradientBrush = New LinearGradientBrush(Rect2, Color.Transparent, GUIColorToolbar, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(ToolStripBrush, Rect2)

            Try

                Rect1 = Nothing
                Rect2 = Nothing
                ToolStripBrush.Dispose()

            Catch ex As Exception

            End Try

        End Sub

    End Class


    ''' <summary>
    ''' Draws the StatusVolumeSelect item as a button. Other selected items get a rounded gradient,
    ''' and item text is colored by state. The strip background is left unpainted.
    ''' </summary>
    Public Class Renderer_StatusConnect
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
            MyBase.OnRenderArrow(e)
        End Sub


        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            'Nicht richtig nache Größe anzeigen; deshalb Raswand gemacht
            Try

                Dim ButtonBrush As LinearGradientBrush = Nothing
                Dim buttonPath As GraphicsPath = Nothing
                Dim RectBounds As Rectangle

                Try
                    If e.Item.Name = "StatusVolumeSelect" Then
                        OnRenderButtonBackground(e) 'make a button
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try

                RectBounds = e.Item.Bounds
                RectBounds.Location = New Point(0, 0)

                ' Unlike myRenderer2, the highlight is filled before the text color is set and
                ' gets no outline.
                If e.Item.Selected Then
                    ButtonBrush = New LinearGradientBrush(RectBounds, GUIColor2, GUIColor1, LinearGradientMode.ForwardDiagonal)
                    buttonPath = roundOffRectangle(RectBounds, 5)
                    e.Graphics.FillPath(ButtonBrush, buttonPath)
                End If

                If e.Item.Font.Underline Then 'toolstrip menuitems are drawn differently, otherwise there would be a difference between ont and not hover over
                    e.Item.ForeColor = Color.Blue

                ElseIf e.Item.Selected Then
                    e.Item.ForeColor = GUIColorText2
                Else

                    e.Item.ForeColor = GUIColorText1

                End If

                Try
                    RectBounds = Nothing
                    ButtonBrush.Dispose()
                    buttonPath.Dispose()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

        End Sub


        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)
        End Sub
        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)
        End Sub
        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)
            MyBase.OnRenderSeparator(e)
        End Sub

    End Class


    ''' <summary>
    ''' Suppresses arrows, grips, separators, overflow, menu and drop-down backgrounds and strip
    ''' backgrounds. Only split buttons get a background, through OnRenderButtonBackground.
    ''' </summary>
    Public Class Renderer_ToolStrip
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)
        End Sub

        Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderToolStripContentPanelBackground(ByVal e As System.Windows.Forms.ToolStripContentPanelRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderGrip(ByVal e As System.Windows.Forms.ToolStripGripRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)

        End Sub

    End Class


    ''' <summary>
    ''' Drop-down and split buttons go through the OnRenderButtonBackground override below. Grips,
    ''' separators and content-panel backgrounds are suppressed, while the strip background is left
    ''' to the base class.
    ''' </summary>
    Public Class Renderer_OKCancel
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)

        End Sub
        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            OnRenderButtonBackground(e)

        End Sub

        Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

            Dim OHTBottom1, OHTTop1 As Color
            Dim buttonPath As GraphicsPath = Nothing
            Dim ButtonBrush As LinearGradientBrush = Nothing


            Dim Width, Height As Integer
            Width = 8
            Height = 8
            OHTBottom1 = GUIColor1
            OHTTop1 = GUIColor2

            Dim RectBounds As Rectangle = e.Item.Bounds
            RectBounds.Location = New Point(0, 0)
            Try
                ' Padding.Left / 2 is rounded with banker's rounding and the width shrinks by the
                ' same amount, so the right edge stays put. Example: padding 5 gives X 2 and width
                ' 60 becomes 58.
                RectBounds.Location = New Point(e.Item.Padding.Left / 2, 0)
                RectBounds.Width -= RectBounds.Left
            Catch ex As Exception

            End Try
            Dim Rect2 As Rectangle
            Rect2 = New Rectangle
            Rect2 = RectBounds
            ' The gradient covers 85 % of the height (24 px gives 20). A LinearGradientBrush tiles
            ' by default, so the rows below repeat the gradient's start.
            Rect2.Height = RectBounds.Height * 0.85
            If e.Item.Selected Then
                ' The text color is set only on the selected state; otherwise the item keeps
                ' whatever color it has.
                e.Item.ForeColor = GUIColorText1
                ButtonBrush = New LinearGradientBrush(Rect2, GUIColor2, GUIColor1, LinearGradientMode.Vertical)
                buttonPath = roundOffRectangle(RectBounds, 5)
                e.Graphics.FillPath(ButtonBrush, buttonPath)

                ' The type check matches the exact type name, so subclasses of
                ' ToolStripSplitButton get no divider. A gray line is drawn at Width − 13, so an
                ' 80 px button gets it at x 67.
                If e.Item.GetType.FullName = "System.Windows.Forms.ToolStripSplitButton" Then
                    e.Graphics.DrawLine(Pens.Gray, CInt(e.Item.Width - 15 + 2), 0, CInt(e.Item.Width - 15 + 2), e.Item.Height)
                End If

            End If
            Try
                RectBounds = Nothing
                Rect2 = Nothing
                ButtonBrush.Dispose()
                buttonPath.Dispose()
            Catch ex As Exception

            End Try

        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)

            MyBase.OnRenderToolStripBackground(e)
        End Sub
        Protected Overrides Sub OnRenderToolStripContentPanelBackground(ByVal e As System.Windows.Forms.ToolStripContentPanelRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderGrip(ByVal e As System.Windows.Forms.ToolStripGripRenderEventArgs)
        End Sub
        Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)

        End Sub

    End Class
End Class
