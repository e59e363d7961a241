Public Class Splash
    ''' <summary>
    ''' Shared fade helper; Load uses it to fade the form in, and HideWindow uses it to fade the
    ''' form out, both with the Hide mode for the hidden state.
    ''' </summary>
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility
    ''' <summary>
    ''' Read on every activation: when True the toolbar with the OK button is shown, otherwise the
    ''' toolbar stays hidden and only Escape closes the splash.
    ''' </summary>
    Public showOKButton As Boolean = False

    Private Sub Splash_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    ''' <summary>
    ''' Runs on each activation, so the toolbar follows the current showOKButton value and the
    ''' motion timer is started again even if VisibleChanged already started it.
    ''' </summary>
    Private Sub Splash_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If showOKButton Then
                ToolStripSplash.Renderer = New MainForm.Renderer_OKCancel
                ToolStripSplash.Visible = True
            Else
                ToolStripSplash.Visible = False
            End If
            Timer_motion.Start()
        Catch
        End Try
    End Sub

    Private Sub Splash_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
    End Sub

    ''' <summary>
    ''' Escape fades the splash out the same way the OK button does.
    ''' </summary>
    Private Sub Splash_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            HideWindow()
        End If
    End Sub


    ''' <summary>
    ''' Opacity is set to 0 before the form is made visible, so the fade helper can raise it without
    ''' a flash. Every setup failure is swallowed, and startup carries on either way.
    ''' </summary>
    Public Sub Splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Brand = enumBrand.SOLVOLIO
        Try
            Me.picEricsson.Image = MyIcon.ToBitmap
            Me.Opacity = 0
            Me.Visible = True
            Try

                Select Case Brand
                    Case enumBrand.AASTRA
                        Me.picEricsson.BackColor = Color.Transparent
                        Me.picEricsson.SizeMode = PictureBoxSizeMode.Zoom
                        Me.picEricsson.Width = 96
                        ' The logo is fetched through WebRequest from appPath; if that fails, the
                        ' inner Catch leaves the icon bitmap set above.
                        Me.picEricsson.Image = Image.FromStream(System.Net.WebRequest.Create(appPath & "logo_aastra.gif").GetResponse.GetResponseStream)
                        Me.picEricsson.Visible = True
                End Select
            Catch
            End Try
            Me.lblVersion.Text = "Version:  " & My.Application.Info.Version.ToString
            Me.Label1.ForeColor = Dark2SteelBlue
            ' Smooth visibility change from alpha 0 to 255 would be a slight alpha fading effect:
            SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.Hide)

            Try
                ' Clips the form to a rounded rectangle with radius gGUIRadius, based on the
                ' client size at load time; a later resize does not rebuild the region.
                Dim MyPath As System.Drawing.Drawing2D.GraphicsPath = roundOffRectangle(ClientRectangle, gGUIRadius)
                Dim MyRegion As New Region(MyPath)
                Me.Region = MyRegion
            Catch
            End Try
        Catch
        End Try
        ' Sits outside the outer Try, so an exception thrown by the delegate reaches the Load
        ' event unhandled.
        objMainApplication_Delegate.Invoke()

    End Sub

    Public Sub New()

        '-----------------------------------------------------------------
        '  Code for check command line arguments
        '-----------------------------------------------------------------

        '   Prozess ist bereits vorhanden
        '
        '   d.h. mit einem Kommandozeilenparameter
        '   kann erzwungen werden das eine zweite
        '   Instanz des Programms gestartet wird:
        '
        Try
            Dim UtraphonCommandLine As String = Microsoft.VisualBasic.Command.ToUpper

            ' Separators are removed after uppercasing, so "/local", "-Local" and "\LOCAL" all
            ' match LOCAL. Any extra argument, e.g. "/local /x", becomes "LOCAL X" and falls
            ' through to Case Else.
            UtraphonCommandLine = UtraphonCommandLine.Replace("/", "")
            UtraphonCommandLine = UtraphonCommandLine.Replace("-", "")
            UtraphonCommandLine = UtraphonCommandLine.Replace("\", "")

            Select Case UtraphonCommandLine
                Case "LOCAL"                ' get application data from application path
                    appPathData = appPath
                ' Both FORCED variants also read data from appPath, then call their helper to end
                ' other processes before this instance builds its form.
                Case "FORCED"               ' --> this option set the variable appPathdata to appPath
                    '                         ->  allso terminate all other applications with the same file name
                    appPathData = appPath
                    SolvoLio.clsGeneral.ProcessKillAllOtherWithSameName(False)
                Case "FORCED2"
                    appPathData = appPath
                    SolvoLio.clsGeneral.ProcessKillAllOtherWithSameNameAndSameUser(False)
                Case Else
                    ' With no recognised switch, End stops the whole application when the check
                    ' finds a running instance, before InitializeComponent is reached.
                    If SolvoLio.clsGeneral.ProcessIsMyProcessWithSameUserAlreadyRunning() Then '   prozess ist bereits vorhanden
                        End
                    End If
            End Select

        Catch

        End Try

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub


    Private Sub Splash_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            Me.Cursor = Cursors.Default
            Me.BringToFront()
        Catch
        End Try

    End Sub

    Private Sub Splash_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim MyRect As Rectangle = Me.ClientRectangle
        Try
            ' Upper band is half the client height plus 20 and three times the width. For a
            ' 300x200 client this gives a 900x120 rectangle, filled from WhiteSmoke to
            ' transparent.
            MyRect.Height = CInt(MyRect.Height / 2 + 20)
            MyRect.Width = CInt(MyRect.Width * 3)
            Dim myLGradBrush As New Drawing2D.LinearGradientBrush(MyRect, Color.WhiteSmoke, Color.Transparent, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(myLGradBrush, MyRect)
            myLGradBrush.Dispose()

            ' Lower band starts at y equal to the upper band's height (120 in the example) and
            ' keeps the same size, so it runs past the bottom edge, where painting is clipped.
            Dim MyLoc As New Point(MyRect.Left, MyRect.Height - 0)
            MyRect.Location = MyLoc
            myLGradBrush = New Drawing2D.LinearGradientBrush(MyRect, Color.Transparent, Color.LightSlateGray, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myLGradBrush, MyRect)
            myLGradBrush.Dispose()

        Catch
        End Try
        ' The border is drawn outside the Try, so it still appears if the gradients fail.
        PaintBorder(Me.ClientRectangle, e.Graphics, Me)
    End Sub

    Private Sub ToolStripSplashOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplashOK.Click
        HideWindow()
    End Sub

    Private Sub HideWindow()
        Try
            ' Smooth visibility change from alpha 0 to 255 would be a slight alpha fading effect:
            SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Hide)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each tick repaints the form and advances angle by 7, wrapping when it reaches 360: 357 + 7 =
    ''' 364, which resets to 0. DoEvents lets the pending paint run during the tick.
    ''' </summary>
    Private Sub Timer_motion_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_motion.Tick
        Try
            Me.Invalidate()
            Application.DoEvents()
            angle = angle + 7
            If angle >= 360 Then angle = 0
        Catch
        End Try
    End Sub
    Private angle As Single = 0

    ''' <summary>
    ''' Ties the timer to visibility, so the fade-out stops the repaint loop and showing the form
    ''' again restarts it.
    ''' </summary>
    Private Sub Splash_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Not Me.Visible Then
                Timer_motion.Stop()
            Else
                Timer_motion.Start()
            End If
        Catch
        End Try

    End Sub
End Class
