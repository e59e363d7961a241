''' <summary>
''' Shows a countdown bar that ends the whole application when the count reaches zero. Trial_Timer
''' lowers TrialCounter on each tick and displays it, and at zero it shows a message, disconnects
''' Outlook and communications, removes the tray icon, closes MainWindow and this form, then ends
''' the process. The constructor starts both timers, stretches the form across the working area and
''' copies MainWindow's look. The three mouse handlers share the dragging and offset fields to move
''' the form, but MoveFormTop_timer snaps it back to the top-left corner every five seconds.
''' </summary>
Public Class TrialTimeForm

    ''' <summary>
    ''' Drops by one per Trial_Timer tick, so with a one-second interval the window lasts 1000
    ''' seconds, about 16 minutes 40 seconds.
    ''' </summary>
    Private TrialCounter As Integer = 1000
    Private Logo1 As New PictureBox
    Private LogoLabel As New Label
    Private WithEvents lblLogoTop As New Label
    Private LogoWelralin As New PictureBox
    
    ''' <summary>
    ''' Set on left press and cleared on left release, so MouseMove only moves the form between the
    ''' two.
    ''' </summary>
    Private dragging As Boolean
    Private offsetX, offsetY As Integer
    Private WithEvents MoveFormTop_timer As New Timer

    Private Sub Trial_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Trial_Timer.Tick

        TrialCounter = TrialCounter - 1

        ' Re-asserting TopMost on every tick keeps the bar above windows that took topmost in the
        ' meantime.
        If Me.TopMost = False Then
            Me.TopMost = True
        End If

        lblCounter.Text = TrialCounter

        If TrialCounter <= 0 Then
            ' Stopping first prevents further ticks from re-entering this shutdown while the modal
            ' message box is open.
            Trial_Timer.Stop()

            ' The box is modal, so every cleanup step below waits until the user confirms.
            MessageBox.Show(arrRes(SettingsBS.resvar, 594), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)

            Cursor.Current = Cursors.WaitCursor

            ' Jan 14, 2009, see if the disconnections for MS Outlook can be done all at one
            modOutlook.OutlookDisconnectAll()

            ' clean up icon in notifcation area
            Try
                ' Each cleanup step has its own Try so that one failure does not skip the
                ' remaining steps.
                MainWindow.NotifyIconMain.Icon = Nothing
                MainWindow.NotifyIconMain.Dispose()
            Catch
            End Try

            Try
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                ' assure that the disconnection is complete

                Dim AppTime As Double = DateAndTime.Timer

                ' Pumps messages for 0.2 seconds so the forced disconnect can finish before the
                ' windows close.
                Do While DateAndTime.Timer - AppTime < 0.2

                    Application.DoEvents()
                    System.Threading.Thread.Sleep(10)

                Loop

            Catch
            End Try

            Cursor.Current = Cursors.Default

            Try
                MainWindow.Close()
            Catch
            End Try

            ' After Close, the End statement terminates the process at once, so no later form
            ' events run.
            Try
                Close()
            Catch
                ' do nothing here
            End Try

            End

        End If

    End Sub

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        Try
            ' The countdown begins at construction, before the form is shown.
            Trial_Timer.Enabled = True
            Trial_Timer.Start()
            ' Together with the snap to (0,0), this makes the form a bar across the top of the
            ' screen.
            Width = clsGeneral.ScreenAllWorkingAreaSize.Width
        Catch ex As Exception

        End Try

        Try

            Me.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly
            Me.BackgroundImageLayout = CType(SettingsBS.intLayout, Windows.Forms.ImageLayout)
            Me.BackgroundImage = MainBackgroundImage
            Me.TransparencyKey = MainWindow.TransparencyKey
            Me.BackColor = MainWindow.BackColor

        Catch
            ' do nothing here
        End Try

        ' jan 09, 2009, new logo for every window, test first
        Try

            Logo1.Image = MyIcon.ToBitmap
            Me.Controls.Add(Logo1)
            Me.Controls.Add(LogoLabel)
            Me.Controls.Add(lblLogoTop)
            Me.Controls.Add(LogoWelralin)
            LogoParameterSet(Logo1, LogoLabel, lblLogoTop, WindowBuddyCaptionHeight, 0, LogoWelralin)
            ' Fills the width right of the logo with 5 pixel margins; for example, width 1920 and
            ' Left 40 give 1870.
            lblLogoTop.Size = New Size(Me.Width - 5 - lblLogoTop.Left - 5, 15)

        Catch
        End Try

        Try

            ' These reuse lblLogoTop's handlers so the label and picture also drag the form.
            AddHandler LogoLabel.MouseDown, AddressOf lblLogoTop_MouseDown
            AddHandler LogoLabel.MouseUp, AddressOf lblLogoTop_MouseUp
            AddHandler LogoLabel.MouseMove, AddressOf lblLogoTop_MouseMove
            AddHandler LogoWelralin.MouseDown, AddressOf lblLogoTop_MouseDown
            AddHandler LogoWelralin.MouseUp, AddressOf lblLogoTop_MouseUp
            AddHandler LogoWelralin.MouseMove, AddressOf lblLogoTop_MouseMove
        Catch ex As Exception
        End Try

        Try

            MoveFormTop_timer.Interval = 5000
            MoveFormTop_timer.Enabled = True
            MoveFormTop_timer.Start()

        Catch ex As Exception

        End Try

        Try
            lblSecondsLeft.Text = arrRes(SettingsBS.resvar, 596)
        Catch
            ' do nothing here
        End Try

    End Sub

    Private Sub TrialTimeForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Try
            Dim ClRect As Rectangle = Me.ClientRectangle

            Dim gradRect As New Rectangle(0, 0, sender.width, WindowBuddyCaptionHeight)
            Dim Gradient As System.Drawing.Drawing2D.LinearGradientBrush

            Try

                ' Only when the setting's first character is "1", two diagonal fades are drawn:
                ' the top half fades into GUIColorHeader2 and the bottom half fades out of it.
                If SettingsBS.strApplyColorImage.Substring(0, 1) = "1" Then

                    ' Halving 101 gives 50.5, which converts back to 50 by rounding to even.
                    ClRect.Height = ClRect.Height / 2
                    Gradient = New Drawing2D.LinearGradientBrush(ClRect, Color.Transparent, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
                    e.Graphics.FillRectangle(Gradient, ClRect)

                    ' The rectangle keeps its halved height and moves down to cover the lower
                    ' half.
                    ClRect.Location = New Point(ClRect.Left, ClRect.Height)

                    Gradient = New Drawing2D.LinearGradientBrush(ClRect, GUIColorHeader2, Color.Transparent, Drawing2D.LinearGradientMode.ForwardDiagonal)
                    e.Graphics.FillRectangle(Gradient, ClRect)

                End If
            Catch
            End Try

            ' The gradient spans the whole client area but fills only the caption band.
            Gradient = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, GUIColorHeader1, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(Gradient, gradRect)

            PaintBorder(Me.ClientRectangle, e.Graphics, CType(Me, Form))

        Catch
        End Try

    End Sub
    Private Sub lblLogoTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            dragging = True
            offsetX = e.X
            offsetY = e.Y
        End If
    End Sub
    Private Sub lblLogoTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseMove
        Try
            If (dragging) Then
                ' Adds the mouse travel since the press; pressing at x=30 and moving to x=45
                ' shifts the form 15 pixels right.
                Me.Left = e.X + Me.Left - offsetX
                Me.Top = e.Y + Me.Top - offsetY
            End If
        Catch
        End Try
    End Sub
    Private Sub lblLogoTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLogoTop.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            dragging = False
        End If
    End Sub
    Private Sub MoveFormTop_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveFormTop_timer.Tick
        Try
            ' This undoes any drag within five seconds.
            If Me.Location <> New Point(0, 0) Then Me.Location = New Point(0, 0)
        Catch
        End Try
    End Sub
    Private Sub TrialTimeForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' The region is rebuilt on every resize so that the rounded corners match the new
            ' size.
            Dim rgn As New Region(roundOffRectangle(Me.ClientRectangle, gGUIRadius))
            Me.Region = rgn
        Catch
            ' do nothing here
        End Try
    End Sub

End Class
