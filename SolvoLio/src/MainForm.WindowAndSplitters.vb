' Saves the main window's layout into SettingsBS, shuts the application down, and lets the
' borderless window be moved by dragging its logo label and resized by dragging its grip.
' Save_WindowsParameter copies geometry, splitter positions, toolbar docking, search flags and the
' journal play mode into SettingsBS, and WindowsClose_Click calls it before it hides and closes
' anything, then tears down connections, workers and windows in a fixed order. Moving and resizing
' share the fields dragging, rect, offsetX/offsetY and the frm* values, which are set on
' MouseDown, updated on MouseMove and used on MouseUp. When full-window drag is off, a reversible
' (XOR) frame is drawn and erased instead of moving the window live. The splitter handlers only
' swap the bar colour while the mouse is over a bar.
Imports System.IO
Imports System.Resources
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Threading
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Web
Imports System.IO.Ports
Imports System.Media
Imports System.Net.Dns
Imports System.Reflection.Assembly
Imports System.Net.WebClient
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.GData.Contacts
Imports SolvoLio.StringFunctions


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Move window"

    'move without title bar

    Public Sub Save_WindowsParameter()
        ' Each group of settings sits in its own empty-Catch Try, so a failure in one group, such
        ' as BuddyWindow not existing, is dropped silently and the remaining groups are still
        ' saved.
        Try
            Try
                SettingsBS.mainleftvar = Left
                SettingsBS.mainwidthvar = Width
                SettingsBS.maintopvar = Top
                SettingsBS.mainheightvar = Height
            Catch
            End Try
            Try
                SettingsBS.leftvar = BuddyWindow.Left
                SettingsBS.widthvar = BuddyWindow.Width
                SettingsBS.topvar = BuddyWindow.Top
                SettingsBS.heightvar = BuddyWindow.Height
            Catch
            End Try
            Try
                If BuddyWindow.Parent Is Parent Then
                    SettingsBS.BLFexternvar = True
                Else
                    SettingsBS.BLFexternvar = False
                End If

                ' And binds tighter than Or, so this reads (Visible And Opacity > 0.9) Or
                ' DockStyle > 0, and a docked buddy list counts as visible even when hidden; VB
                ' And/Or evaluate every operand.
                If BuddyWindow.Visible = True And BuddyWindow.Opacity > 0.9 Or SettingsBS.BLFDockStylevar > 0 Then
                    SettingsBS.BLFvisiblevar = True
                Else
                    SettingsBS.BLFvisiblevar = False
                End If
            Catch
            End Try
            Try
                SettingsBS.BuddySplitterBar = BuddyWindow.Splitter1.SplitPosition
                SettingsBS.toolbarwidthvar = MainWindow.SplitterLM.SplitPosition
                ' The power dialer height is stored only while its panel is visible, so a hidden
                ' panel leaves the previously saved value untouched.
                If PowerDialerPanel.Visible = True Then
                    SettingsBS.PowerDialerSplitterBar = MainWindow.PanelM2.Height
                End If
            Catch
            End Try
            Try
                ' Position code 0 is bottom, 1 left, 2 top and 3 right, taken from whichever tool
                ' strip panel holds exactly one control; if several match the last check wins, and
                ' if none matches the old value stays.
                If ToolStripContainerM1.BottomToolStripPanel.Controls.Count = 1 Then SettingsBS.PhoneControlPosition = 0
                If ToolStripContainerM1.LeftToolStripPanel.Controls.Count = 1 Then SettingsBS.PhoneControlPosition = 1
                If ToolStripContainerM1.TopToolStripPanel.Controls.Count = 1 Then SettingsBS.PhoneControlPosition = 2
                If ToolStripContainerM1.RightToolStripPanel.Controls.Count = 1 Then SettingsBS.PhoneControlPosition = 3

            Catch
            End Try

            Try
                Dim Param As String
                ' BuddySearchParameter is rebuilt as three '0'/'1' characters in the order
                ' in-string, match case, immediate; for example, only Match case checked gives
                ' "010".
                SettingsBS.BuddySearchParameter = ""
                Param = "0"
                If Search_InString.Checked Then Param = "1"
                SettingsBS.BuddySearchParameter = SettingsBS.BuddySearchParameter & Param
                Param = "0"
                If Search_MatchCase.Checked Then Param = "1"
                SettingsBS.BuddySearchParameter = SettingsBS.BuddySearchParameter & Param
                Param = "0"
                If Search_Immediate.Checked Then Param = "1"
                SettingsBS.BuddySearchParameter = SettingsBS.BuddySearchParameter & Param

                SettingsBS.LookupSubstringvar = Search_BestMatch.Checked

            Catch
            End Try
            Try
                Journal_ColumnOrderSave()
                ' The last checked menu item wins; with none checked the saved play type is left
                ' unchanged.
                If MainWindow.CMS_Journal_VoicePlaySelect1.Checked Then SettingsBS.messageplaytypevar = enumPlay.phoneplay
                If MainWindow.CMS_Journal_VoicePlaySelect2.Checked Then SettingsBS.messageplaytypevar = enumPlay.deviceplay
                If MainWindow.CMS_Journal_VoicePlaySelect3.Checked Then SettingsBS.messageplaytypevar = enumPlay.fileplay
            Catch
            End Try
            Try
                ' The embedded player is stopped only when an external play process reference
                ' exists, and the reference is cleared so a later call does not try to kill it
                ' again.
                If Not gMediaPlayProcess Is Nothing Then
                    'Kill Medienplayerprozess
                    Try
                        gMediaPlayProcess.Kill()
                        gMediaPlayProcess.Dispose()
                        gMediaPlayProcess = Nothing
                    Catch
                    End Try
                    Try
                        WMP.controls.stop()
                    Catch
                    End Try
                End If
            Catch
            End Try

        Catch
        End Try
    End Sub

    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsClose.Click

        Try
            Try
                ' A Nothing sender means a call from code, which skips the exit-mode choice and
                ' shuts down at once. On a real click, EXIT_ALWAYS falls through to shutdown,
                ' ASK_ALWAYS shuts down only on Yes and otherwise just hides the window, and
                ' BACKGROUND only hides it.
                If Not sender Is Nothing Then
                    Select Case SettingsBS.ExitModevar
                        Case ExitModeValue.EXIT_ALWAYS
                        Case ExitModeValue.ASK_ALWAYS
                            ' The prompt is resource entry 28 in the current language, with the
                            ' placeholder xx1 replaced by ProductName.
                            If MsgBox(arrRes(SettingsBS.resvar, 28).Replace("xx1", ProductName), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                                MainWindow_Visible(False)
                                Exit Sub
                            End If
                        Case ExitModeValue.BACKGROUND
                            MainWindow_Visible(False)
                            Exit Sub
                    End Select
                End If
            Catch
            End Try
            ShutdownInProgress = True

            Try
                AutoStart_Timer.Stop()
            Catch
            End Try
            ' The layout is read while the main and buddy windows still exist and are shown,
            ' because Save_WindowsParameter reads their position, Visible and Opacity, and all of
            ' these change once Hide and Close run below.
            Save_WindowsParameter()

            If Not TrialTimeWindow Is Nothing Then
                TrialTimeWindow.Close()
                TrialTimeWindow.Dispose()
            End If
            Try
                Hide()
                BuddyWindow.Hide()
                BuddyWindow.SuspendLayout()
            Catch
            End Try
            write_ini(False)
            Try
                ' CancelAsync only raises a cancellation request and does not wait, so the workers
                ' may still be running while the teardown continues.
                OutlookAddressListBackGroundWorker.CancelAsync()
            Catch
            End Try
            Try
                OutlookCalendarVisibilityBackGroundWorker.CancelAsync()
            Catch
            End Try
            Try
                ConnectionInfoWindow.Close()
            Catch
            End Try
            Try
                ConnectionInfoWindow.Dispose()
            Catch
            End Try
            Try
                ' After the forced disconnect, the message loop is pumped for about 0.1 s in 10 ms
                ' steps, so that events queued by the disconnect are handled on this thread before
                ' the SIP stack and windows go away.
                InitializeCommunications(enumConnectCommand.DISCONNECT_FORCED)
                Dim ST As Double = DateAndTime.Timer
                While (DateAndTime.Timer - ST < 0.1)
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(10)
                End While

            Catch
            End Try
            Try
                ' The SIP object is unregistered before it is shut down, and the reference is
                ' cleared so that it is not used again.
                If Not goSIP Is Nothing Then
                    goSIP.Unregister()
                    goSIP.Shutdown()
                    goSIP = Nothing
                End If
            Catch
            End Try
            Try
                If Not VideoWindow Is Nothing Then
                    VideoWindow.Dispose()
                End If
            Catch
            End Try
            OutlookDisconnectAll()
            write_journal("")
            write_instantmessage("XXX")
            Try
                ' Feature is a bit mask; the power dialer data is written only when the
                ' POWERDIALER bit is set.
                If SettingsBS.Feature And EnumFeature.POWERDIALER Then write_powerdialer()
            Catch
            End Try
            Try
                ' The trace stream writer is closed and cleared before its window is closed and
                ' disposed.
                TraceWindow.oStreamWriter.Close()
                TraceWindow.oStreamWriter = Nothing
            Catch
            End Try

            Try
                TraceWindow.Close()
                TraceWindow.Dispose()
            Catch
            End Try

            Try
                ' isFinalizing is set before Dispose, and the reference is cleared in a separate
                ' Try, so it is dropped even if Dispose throws.
                oTCPConnection.isFinalizing = True
                oTCPConnection.Dispose()
            Catch
            End Try
            Try
                oTCPConnection = Nothing
            Catch
            End Try
            Try
                System.Threading.Thread.Sleep(1000)
            Catch
            End Try

            Try
                NotifyIconMain.Icon = Nothing
                NotifyIconMain.Dispose()

            Catch
            End Try

            Try
            Catch
            End Try

            Try
                BuddyWindow.Close()
                BuddyWindow.Dispose()
            Catch
            End Try

            Try
                If SettingsBS.VideoShowMirrorvar Then VideoMirrorStop()
            Catch
            End Try

            WaitEvents(300)
            ' The window and the controls hosted in its tool strips (which a strip leaves) are disposed
            ' while the display is there (Main_Disposed then ends): Mono finalizes undisposed controls at
            ' the end otherwise, and that fails then.
            ToolStripSplitTextSearch.Dispose() : StatusProgressBar.Dispose() : PowerDialerProgressBar.Dispose()
            ' End stops the process immediately after Dispose, so normal flow does not continue
            ' past this point.
            Dispose()
            End
            Try
                Close()
            Catch
            End Try

        Catch
        End Try
        End

    End Sub
    ''' <summary>
    ''' Minimize does not set WindowState; it hides the window through MainWindow_Visible(False), as
    ''' the background exit mode does.
    ''' </summary>
    Private Sub WindowsMinimize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsMinimize.Click
        Try
            MainWindow_Visible(False)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Toggles between Normal and Maximized; a minimized window is left as it is.
    ''' </summary>
    Private Sub WindowsMaximize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsMaximize.Click
        Try
            Select Case WindowState
                Case FormWindowState.Maximized
                    WindowState = FormWindowState.Normal
                Case FormWindowState.Normal
                    ' Before maximizing, MaximumSize is capped to the combined working area, one
                    ' pixel short in height, which bounds the size the maximized window can take.
                    MaximumSize = New Size(ScreenAllWorkingAreaSize().Width, ScreenAllWorkingAreaSize().Height - 1)
                    WindowState = FormWindowState.Maximized
                Case Else
            End Select
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' offsetX/offsetY record where inside the label the press landed. The full-window-drag setting
    ''' is read again from the registry on each press, so a change takes effect on the next drag.
    ''' </summary>
    Private Sub lblLogoTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                dragging = True
                offsetX = e.X
                offsetY = e.Y
                gDragFullWindows = GetRegistry_DragFullWindows()
                If gDragFullWindows = False Then
                    'Rechteck zeichnen
                    frmX = e.X + Me.Left - offsetX
                    frmY = e.Y + Me.Top - offsetY
                    frmLastX = frmX
                    frmLastY = frmY
                    rect.Location = New Point(frmX, frmY)
                    rect.Size = Me.Size
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                Else
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' In outline mode, the frame at the last position is drawn again to XOR-erase it, then the new
    ''' frame is drawn. Left does not change during an outline drag, so with Left 200, offsetX 30
    ''' and e.X 50 the frame moves to x 220. In full mode, Left itself moves, and each event shifts
    ''' it by e.X - offsetX.
    ''' </summary>
    Private Sub lblLogoTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseMove
        Try
            If dragging Then
                If gDragFullWindows = False Then
                    ' Zero is treated as "no last position", so a frame that was at exactly x 0 or
                    ' y 0 falls back to the current one.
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
    ''' Erases the last outline, which rect still holds, then applies the release offset to the
    ''' window in either mode.
    ''' </summary>
    Private Sub lblLogoTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseUp
        If e.Button = MouseButtons.Left Then
            If gDragFullWindows = False Then
                ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
            End If
            Me.Left = e.X + Me.Left - offsetX
            Me.Top = e.Y + Me.Top - offsetY
            dragging = False
        End If
    End Sub


#End Region

#Region "GUI"
    'GUI
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim Pen1 As New Pen(Color.Aqua, 5)
        ' The window is clipped to a rounded rectangle of radius gGUIRadius, and the region is
        ' rebuilt on every resize because it is fixed to the client size.
        Dim path As Drawing2D.GraphicsPath = roundOffRectangle(ClientRectangle, gGUIRadius)
        Dim regHCenter As Region
        regHCenter = New Region(path)
        Me.Region = regHCenter
        Try
            ' The grip stays 5 px in from the bottom-right corner.
            lblGrip.Location = New Point(Width - lblGrip.Width - 5, Height - lblGrip.Height - 5)
        Catch
        End Try
        Try
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try

    End Sub

    Private Sub StatusStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles StatusStrip1.MouseDown

        Try
            ' The name is read late-bound; only a sender named like lblGrip acts, so StatusStrip1
            ' and Button4 events routed here do nothing unless their Name matches.
            If sender.name = lblGrip.Name Then
                ' Draws a frame at the size left from the previous resize; the first MouseMove
                ' erases it, because it redraws rect unchanged while dragging is still False.
                rect.Location = New Point(Left, Top)
                rect.Size = New Size(frmWidth, frmHeight)
                ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
            End If
        Catch
        End Try
    End Sub

    Private Sub StatusStrip1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles StatusStrip1.MouseLeave
        Try
            ' Leaving the status strip closes the volume control popup if one is open.
            If Not VolumeControlWindow Is Nothing Then VolumeControlWindow.CloseWindow()
        Catch
        End Try
    End Sub

    Private Sub StatusStrip1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles StatusStrip1.MouseMove
        If sender.name <> lblGrip.Name Then Exit Sub

        If e.Button <> MouseButtons.Left Then Exit Sub
        ' The new size is the screen mouse position minus the form origin; for example, Left 100
        ' with the mouse at x 700 gives width 600.
        frmWidth = MousePosition.X - Left
        frmHeight = MousePosition.Y - Top

        ' Zero means no previous size yet, and the current size is used in its place.
        If frmLastWidth = 0 Then frmLastWidth = frmWidth
        If frmLastHeight = 0 Then frmLastHeight = frmHeight

        ' From the second move on, rect is reset to the previous size so the following XOR draw
        ' erases the old frame before the new one is drawn.
        If dragging Then
            rect.Location = New Point(Left, Top)
            rect.Size = New Size(frmLastWidth, frmLastHeight)
        End If
        dragging = True
        ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
        frmLastWidth = frmWidth
        frmLastHeight = frmHeight
        rect.Location = New Point(Left, Top)
        rect.Size = New Size(frmWidth, frmHeight)
        ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
    End Sub

    Private Sub StatusStrip1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles StatusStrip1.MouseUp
        If sender.name <> lblGrip.Name Then Exit Sub
        Try

            ' Draws the last frame once more to erase it before the size is applied.
            rect.Location = New Point(Left, Top)
            rect.Size = New Size(frmWidth, frmHeight)
            ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
            ' The new size is applied only on release, and only after a drag. While dragging, only
            ' the frame shows it.
            If dragging Then
                Width = frmWidth
                Height = frmHeight
            End If
            dragging = False

        Catch
        End Try
    End Sub

    Private Sub Button4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown
        StatusStrip1_MouseDown(sender, e)
    End Sub

    Private Sub Button4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseMove
        StatusStrip1_MouseMove(sender, e)
    End Sub

    Private Sub Button4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseUp
        StatusStrip1_MouseUp(sender, e)
    End Sub

    Private Sub lblGrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lblGrip.MouseDown
        StatusStrip1_MouseDown(sender, e)
    End Sub

    Private Sub lblGrip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGrip.MouseEnter
        ' Shows the diagonal resize cursor while over the grip.
        Cursor = Cursors.SizeNWSE
    End Sub

    Private Sub lblGrip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGrip.MouseLeave
        Cursor = Cursors.Default
    End Sub

    Private Sub lblGrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lblGrip.MouseMove
        StatusStrip1_MouseMove(sender, e)
    End Sub

    Private Sub lblGrip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lblGrip.MouseUp
        StatusStrip1_MouseUp(sender, e)
    End Sub

    Private Sub SplitterL_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterL.MouseEnter
        ' Hover highlight: GUISplitterbarColor2 while the mouse is over the bar, and
        ' GUISplitterbarColor again on leave.
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub SplitterL_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterL.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub

    ''' <summary>
    ''' Draws nothing, so SplitterL and the SplitterLM, SplitterM and SplitterMR handlers that call
    ''' it leave each bar painted with its BackColor alone.
    ''' </summary>
    Private Sub SplitterL_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles SplitterL.Paint
    End Sub

    Private Sub SplitterLM_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterLM.MouseEnter
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub SplitterLM_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterLM.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub

    Private Sub SplitterLM_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles SplitterLM.Paint
        SplitterL_Paint(sender, e)
    End Sub

    Private Sub SplitterM_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterM.MouseEnter
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub SplitterM_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterM.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub

    Private Sub SplitterM_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles SplitterM.Paint
        SplitterL_Paint(sender, e)
    End Sub

    Private Sub SplitterMR_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterMR.MouseEnter
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub SplitterMR_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterMR.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub

    Private Sub SplitterMR_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles SplitterMR.Paint
        SplitterL_Paint(sender, e)
    End Sub

#End Region

End Class
