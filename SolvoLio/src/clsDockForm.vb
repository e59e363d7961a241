''' <summary>
''' Slides an assigned form in and out from one edge of the primary screen's working area, so it
''' auto-hides. CheckTimer polls the cursor every 200 ms. When the cursor newly reaches the chosen
''' edge, it calls WindowShow, which places the form one pixel onto the screen and starts
''' SizingTimer. When the cursor leaves the shown form, it calls WindowHide, which runs the same
''' timer the other way. SizingTimer_Tick moves the form one step per tick and stops at the fully
''' shown or fully hidden position, with CurrentDockAction telling it which way to move.
''' </summary>
Public Class clsDockForm

    ''' <summary>
    ''' NONE turns off the edge watch in CheckTimer_Tick and any movement in SizingTimer_Tick; the
    ''' other values choose which edge is watched and which way the form slides.
    ''' </summary>
    Public enum enumDockPosition
        NONE = 0
        LEFT = 1
        TOP = 2
        RIGHT = 3
        BOTTOM = 4
    End Enum

    ''' <summary>
    ''' STARTING and STOPPING mean SizingTimer is moving the form in or out, SHOW and HIDDEN are the
    ''' resting ends written by SizingTimer_Tick, and NONE is the state before a window is assigned.
    ''' </summary>
    Private Enum enumDockAction
        NONE = 0
        STARTING = 1
        SHOW = 2
        STOPPING = 3
        HIDDEN = 4
    End Enum

    Public frmDockWindow As Form
    Private CurrentDockPosition As enumDockPosition
    Private CurrentDockAction As enumDockAction
    Private LastPosition As Point
    ''' <summary>
    ''' Pixels moved per SizingTimer tick while sliding in (SizeStepStart) and out (SizeStepStop),
    ''' and the sizing timer interval in milliseconds; all three are set only in the constructor.
    ''' </summary>
    Private SizeStepStart As Integer
    Private SizeStepStop As Integer
    Private SizeInterval As Integer

    Private SavedWindowPosition As Point
    Private SavedWindowSize As Size
    Private SavedWindowTopMost As Boolean
    Private SavedWindowState As Boolean
    Private SavedWindowVisible As Boolean

    ''' <summary>
    ''' Whether the cursor was inside the form on the previous CheckTimer tick, so that a hide fires
    ''' once, on the move from inside to outside.
    ''' </summary>
    Private MouseWasOnScreen As Boolean
    Private WithEvents CheckTimer As Timer 'mouse 
    Private WithEvents SizingTimer As Timer 'form size

    ' Initialization 
    Public Sub New()
        CurrentDockPosition = enumDockPosition.NONE
        CurrentDockAction = enumDockAction.NONE
        SizeStepStart = 60
        SizeStepStop = 20
        SizeInterval = 2

        CheckTimer = New Timer
        SizingTimer = New Timer
        ' Seeded with the current cursor so that the first tick does not count a cursor already
        ' resting on the edge as a new arrival.
        LastPosition = Cursor.Position
        SizingTimer.Interval = SizeInterval

        ' The cursor watch starts at once, even before DockWindow is set; until then
        ' isMouseOnScreen ends in its Catch and returns False, so no hide is triggered.
        CheckTimer.Interval = 200
        CheckTimer.Start()
    End Sub

    ''' <summary>
    ''' Stops and disposes both timers, ending the cursor watch and any slide in progress; any
    ''' exception is swallowed.
    ''' </summary>
    Public Sub Dispose()
        Try
            CheckTimer.Stop()
            CheckTimer.Dispose()

            SizingTimer.Stop()
            SizingTimer.Dispose()
            Me.Finalize()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Changing this does not move the form; the new edge takes effect on the next CheckTimer tick
    ''' and the next slide.
    ''' </summary>
    Public Property DockStyle() As enumDockPosition
        Get
            Return CurrentDockPosition
        End Get
        Set(ByVal value As enumDockPosition)
            CurrentDockPosition = value
        End Set
    End Property



    Public Property DockWindow() As System.Windows.Forms.Form
        Get
            Return frmDockWindow
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' Records the form's location, top-most flag, window state, visibility and size before
            ' taking the form over.
            SavedWindowPosition = value.Location
            SavedWindowTopMost = value.TopMost
            SavedWindowState = value.WindowState
            SavedWindowVisible = value.Visible
            SavedWindowSize = value.Size

            frmDockWindow = value
            ' The form starts hidden and marked HIDDEN, so the first arrival at the edge passes
            ' WindowShow's state check and slides the form in.
            frmDockWindow.Visible = False
            CurrentDockAction = enumDockAction.HIDDEN
        End Set
    End Property

    ' Set normal position 
    Private Sub SetWindowsParam()
        Try
            ' WindowShow calls this after placing the form off-screen, so restoring Normal and
            ' making the form visible shows only its one-pixel strip before the slide starts.
            frmDockWindow.WindowState = FormWindowState.Normal
            frmDockWindow.Visible = True

            ' In sizing proc 

        Catch
        End Try
    End Sub

    ' Timer tick for process auto-hide/show        
    Private Sub CheckTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTimer.Tick
        Try
            Dim CurrentPosition As Point

            Select Case CurrentDockPosition

                Case enumDockPosition.LEFT
                    CurrentPosition = Cursor.Position
                    ' Shows only when the cursor is at the edge now and was not on the last tick,
                    ' so resting on the edge does not trigger again. WindowShow also ignores
                    ' STARTING and SHOW, so a slide under way is not restarted.
                    If (CurrentPosition.X <= 0 And LastPosition.X > 0) Then
                        WindowShow()
                    End If
                Case enumDockPosition.TOP
                    CurrentPosition = Cursor.Position
                    If (CurrentPosition.Y <= 0 And LastPosition.Y > 0) Then
                        WindowShow()
                    End If
                Case enumDockPosition.RIGHT
                    CurrentPosition = Cursor.Position
                    ' The right edge is taken as the working area width, so with a width of 1920
                    ' the show fires when X moves from below 1919 to 1919 or more.
                    If (CurrentPosition.X >= System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 1 And LastPosition.X < System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 1) Then
                        WindowShow()
                    End If
                Case enumDockPosition.BOTTOM
                    CurrentPosition = Cursor.Position
                    If (CurrentPosition.Y >= System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 1 And LastPosition.Y < System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 1) Then
                        WindowShow()
                    End If
            End Select
            ' With DockStyle NONE, CurrentPosition keeps its default (0,0), and that value is
            ' stored.
            LastPosition = CurrentPosition

            ' Next timer tick
            If (Not isMouseOnScreen() And MouseWasOnScreen) Then
                WindowHide()
            End If
            ' Read again after a possible WindowHide; the form is still visible at this point, so
            ' the value depends only on where the cursor is.
            MouseWasOnScreen = isMouseOnScreen()

        Catch
        End Try
    End Sub

    Private Function isMouseOnScreen() As Boolean
        Try
            ' The bounds include the pixel at Left+Width and Top+Height. If no window is assigned,
            ' reading it throws and the Catch returns False.
            If (Not frmDockWindow.Visible) Then Return False
            If (frmDockWindow.WindowState = FormWindowState.Minimized) Then Return False
            If (Cursor.Position.X >= frmDockWindow.Left And Cursor.Position.X <= frmDockWindow.Left + frmDockWindow.Width And Cursor.Position.Y >= frmDockWindow.Top And Cursor.Position.Y <= frmDockWindow.Top + frmDockWindow.Height) Then
                Return True
            End If
        Catch
        End Try
        Return False
    End Function


    ' Hide window 
    Public Sub WindowHide()
        Try
            ' There is no state check here: the direction flips to outward even partway through a
            ' STARTING slide, and SizingTimer carries on from the current position.
            CurrentDockAction = enumDockAction.STOPPING
            SizingTimer.Start()

        Catch
        End Try
    End Sub

    ' Show window 
    Public Sub WindowShow()
        Try
            ' Each edge case stretches the form along the whole edge, places it so one pixel
            ' overlaps the screen, and starts SizingTimer; the empty STARTING/SHOW branch leaves a
            ' slide in progress or a shown form untouched.
            Select Case CurrentDockPosition

                Case enumDockPosition.LEFT
                    Select Case CurrentDockAction
                        Case enumDockAction.STARTING, enumDockAction.SHOW

                        Case Else
                            CurrentDockAction = enumDockAction.STARTING
                            frmDockWindow.Top = 0
                            frmDockWindow.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                            ' With Width 300 this gives Left = -299, leaving only column 0 on
                            ' screen.
                            frmDockWindow.Left = -1 * frmDockWindow.Width + 1
                            SetWindowsParam()

                            SizingTimer.Start()
                    End Select

                Case enumDockPosition.TOP
                    Select Case CurrentDockAction
                        Case enumDockAction.STARTING, enumDockAction.SHOW

                        Case Else
                            CurrentDockAction = enumDockAction.STARTING
                            frmDockWindow.Left = 0
                            frmDockWindow.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
                            frmDockWindow.Top = -1 * frmDockWindow.Height + 1
                            SetWindowsParam()

                            SizingTimer.Start()
                    End Select

                Case enumDockPosition.RIGHT
                    Select Case CurrentDockAction
                        Case enumDockAction.STARTING, enumDockAction.SHOW

                        Case Else
                            CurrentDockAction = enumDockAction.STARTING
                            frmDockWindow.Top = 0
                            frmDockWindow.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                            ' Puts the form's left edge on the last column of the working area,
                            ' e.g. 1919 for a width of 1920.
                            frmDockWindow.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 1
                            SetWindowsParam()

                            SizingTimer.Start()
                    End Select

                Case enumDockPosition.BOTTOM
                    Select Case CurrentDockAction
                        Case enumDockAction.STARTING, enumDockAction.SHOW

                        Case Else
                            CurrentDockAction = enumDockAction.STARTING
                            frmDockWindow.Left = 0
                            frmDockWindow.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
                            ' Starts one pixel below the working area height, e.g. Top = 1041 for
                            ' a height of 1040; the first tick moves it up by 60.
                            frmDockWindow.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height + 1
                            SetWindowsParam()

                            SizingTimer.Start()
                    End Select

            End Select

        Catch
        End Try
    End Sub


    ' Window sizing process for auto-hide/show 
    Private Sub SizingTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SizingTimer.Tick

        ' mv is the signed step for this tick, where positive moves right or down: LEFT and TOP
        ' slide in with +60 and out with -20, while RIGHT and BOTTOM do the reverse. It stays 0
        ' for any other action.
        Dim mv As Integer = 0
        Dim wt As Integer = 0

        Select Case CurrentDockPosition
            Case enumDockPosition.LEFT, enumDockPosition.TOP
                Select Case CurrentDockAction
                    Case enumDockAction.STARTING
                        mv = SizeStepStart

                    Case enumDockAction.STOPPING
                        mv = -1 * SizeStepStop

                End Select

            Case enumDockPosition.RIGHT, enumDockPosition.BOTTOM
                Select Case CurrentDockAction
                    Case enumDockAction.STARTING
                        mv = -1 * SizeStepStart

                    Case enumDockAction.STOPPING
                        mv = SizeStepStop
                End Select
        End Select


        Select Case CurrentDockPosition
            Case enumDockPosition.LEFT
                wt = frmDockWindow.Left
                wt += mv
                ' With Width 300, starting from -299 the ticks give -239, -179, -119 and -59, then
                ' 1, which snaps to 0 and marks SHOW. Sliding out from 0 in steps of 20, the 15th
                ' tick reaches -300, which is below -299, and hides the form.
                If (wt >= 0) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.SHOW
                    frmDockWindow.Left = 0
                    frmDockWindow.TopMost = False
                ElseIf (wt < -1 * frmDockWindow.Width + 1) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.HIDDEN
                    frmDockWindow.Visible = False

                Else
                    ' During a slide the form is kept top-most so it stays above other windows; it
                    ' returns to normal once it is fully shown.
                    frmDockWindow.Visible = True
                    frmDockWindow.Left = wt
                    frmDockWindow.TopMost = True
                End If


            Case enumDockPosition.TOP
                wt = frmDockWindow.Top
                wt += mv
                If (wt >= 0) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.SHOW
                    frmDockWindow.Top = 0
                    frmDockWindow.TopMost = False

                ElseIf (wt < -1 * frmDockWindow.Height + 1) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.HIDDEN
                    frmDockWindow.Visible = False

                Else
                    frmDockWindow.Visible = True
                    frmDockWindow.Top = wt
                    frmDockWindow.TopMost = True
                End If


            Case enumDockPosition.RIGHT
                wt = frmDockWindow.Left
                wt += mv
                ' The form counts as shown once its left edge reaches working width minus form
                ' width. With 1920 and 300, Left goes from 1919 to 1859, 1799, 1739 and 1679, then
                ' 1619 snaps to 1620.
                If (wt <= System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmDockWindow.Width) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.SHOW
                    frmDockWindow.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmDockWindow.Width
                    frmDockWindow.TopMost = False

                ElseIf (wt > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width) Then
                    ' The form is hidden once its left edge passes the working width; from 1620 in
                    ' steps of 20 this takes 16 ticks, ending at 1940.
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.HIDDEN
                    frmDockWindow.Visible = False

                Else
                    frmDockWindow.Visible = True
                    frmDockWindow.Left = wt
                    frmDockWindow.TopMost = True
                End If

            Case enumDockPosition.BOTTOM
                wt = frmDockWindow.Top
                wt += mv
                ' Same rule on the vertical axis: with a height of 1040 and a form height of 200,
                ' Top goes 1041, 981, 921, 861, then 801 snaps to 840.
                If (wt <= System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmDockWindow.Height) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.SHOW
                    frmDockWindow.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmDockWindow.Height
                    frmDockWindow.TopMost = False

                ElseIf (wt > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height) Then
                    SizingTimer.Stop()
                    CurrentDockAction = enumDockAction.HIDDEN
                    frmDockWindow.Visible = False

                Else
                    frmDockWindow.Visible = True
                    frmDockWindow.Top = wt
                    frmDockWindow.TopMost = True
                End If

        End Select

    End Sub

End Class
