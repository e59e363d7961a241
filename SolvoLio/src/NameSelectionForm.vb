' A popup form that lists phonebook entries in a grid next to the caret of a calling text control
' and hands the chosen entry back through modApplication.Books.PhoneDataResult. The caller sets
' objThisStartsMe and then calls FillListWithBook, which places the form, builds and sorts the
' grid, sizes it to fit the screen, and starts the fade-in timer and the auto-close timer. Enter
' or a click on a row stores that row's Tag as the result, and Escape stores Nothing. Deactivation
' also closes the form, and so does the auto-close timer when it is not restarted by typing, mouse
' movement or scrolling.
Imports SolvoLio.AllPhoneBooks

Public Class NameSelectionForm
    ''' <summary>
    ''' Used only by closing_timer_Tick to hide the form with the Close mode.
    ''' </summary>
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility

    Public WithEvents DataGrid As DataGridView
    Dim donotdispose As Boolean
    ''' <summary>
    ''' Opacity level shared by the fade-in (Timer1) and fade-out (dimmer_timer) ticks, kept between
    ''' 0 and 0.9.
    ''' </summary>
    Dim WinOpacity As Double = 0

    Public SelectedPhoneData As strucPhonebookData
    Public gPhoneBook As strucPhonebook

    ''' <summary>
    ''' Late-bound, so it must offer GetPositionFromCharIndex, SelectionStart and PointToScreen; if
    ''' it is not set, FillListWithBook falls back to the mouse position.
    ''' </summary>
    Public objThisStartsMe As Object
    Public strSearchKrit As String
    ''' <summary>
    ''' Clicking anywhere outside the popup dismisses it without writing PhoneDataResult.
    ''' </summary>
    Private Sub NameSelectionForm_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
        Try
            Me.Close()
            Me.Dispose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Moves the form off-screen and drops references to the caller and the book, then disposes the
    ''' grid explicitly.
    ''' </summary>
    Private Sub NameSelectionForm_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed

        Try : Me.Left = -5000 : Catch : End Try
        Try : Me.objThisStartsMe = Nothing : Catch : End Try
        Try : Me.SelectedPhoneData = Nothing : Catch : End Try
        Try : Me.gPhoneBook = Nothing : Catch : End Try
        Try : If Not Me.DataGrid Is Nothing Then Me.DataGrid.Dispose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Clears the same references at close time, so they are released even before disposal runs.
    ''' </summary>
    Private Sub NameSelectionForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try : Me.Left = -5000 : Catch : End Try
        Try : Me.objThisStartsMe = Nothing : Catch : End Try
        Try : Me.SelectedPhoneData = Nothing : Catch : End Try
        Try : Me.gPhoneBook = Nothing : Catch : End Try
    End Sub

    Private Sub NameSelectionForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub


    ''' <summary>
    ''' An empty book closes and disposes the form straight away, so it is never shown.
    ''' </summary>
    Public Sub FillListWithBook(ByVal Phonebook As strucPhonebook)

        Dim dgc As DataGridViewColumn

        Dim lvItemData As New ListViewItem

        Dim lvItemTag As strucPhonebookData
        Dim x As Integer = 0

        Dim d As Integer

        Dim intGridHeight As Integer
        Dim oldy As Integer = 0


        Try
            If Phonebook.Data.Count = 0 Then
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        Catch

        End Try

        Me.gPhoneBook = Phonebook
        Me.Timer1.Start()


        Try


            ' The caret position comes in the source control's client coordinates and is converted
            ' to screen coordinates so the popup opens at the caret.
            Dim pnt1l As Integer = objThisStartsMe.GetPositionFromCharIndex(objThisStartsMe.SelectionStart).X
            Dim pnt1t As Integer = objThisStartsMe.GetPositionFromCharIndex(objThisStartsMe.SelectionStart).Y


            Me.Location = objThisStartsMe.PointToScreen(New Point(pnt1l, pnt1t))
        Catch
            Me.Left = System.Windows.Forms.Cursor.Position.X
            Me.Top = System.Windows.Forms.Cursor.Position.Y

        End Try


        ' The grid comes from Books; columns 1 and 2 split the leftover width equally, and every
        ' column from 3 onward is hidden.
        Me.DataGrid = modApplication.Books.DataGrid_Create
        Me.DataGrid.Parent = Me
        Me.DataGrid.ColumnHeadersVisible = False
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Visible = True
        Me.DataGrid.Columns(1).AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGrid.Columns(2).AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGrid.Columns(1).FillWeight = 100
        Me.DataGrid.Columns(2).FillWeight = 100
        For d = 3 To Me.DataGrid.Columns.Count - 1
            Me.DataGrid.Columns(d).Visible = False
        Next
        Me.DataGrid.TabIndex = 0
        ' MouseDown and KeyDown are attached here, while MouseMove and Scroll attach through the
        ' WithEvents field when DataGrid is assigned.
        AddHandler Me.DataGrid.MouseDown, AddressOf DataGrid_MouseDown
        AddHandler Me.DataGrid.KeyDown, AddressOf DataGrid_KeyDown

        Try
            Me.DataGrid.Rows.Clear()
            ' Rows are pre-created and filled by index in enumeration order, then sorted by column
            ' 1; a failed sort leaves insertion order.
            Me.DataGrid.Rows.Add(Me.gPhoneBook.Data.Count)
            d = -1
            For Each lvItemTag In Me.gPhoneBook.Data
                d += 1
                Books.FillRowItem(lvItemTag, DataGrid.Rows(d))
            Next
            Try
                dgc = Me.DataGrid.Columns(1)
                Me.DataGrid.Sort(dgc, System.ComponentModel.ListSortDirection.Ascending)
            Catch
            End Try
        Catch

        End Try

        Try
            ' Example: 30 rows of height 22 give 660; with Top 500 and a 1040-high work area, 1160
            ' >= 1040 trims the height to 540. With no rows, Rows(0) throws and the height becomes
            ' 18.
            intGridHeight = (Me.DataGrid.Rows(0).Height) * (Me.DataGrid.Rows.Count)
            If (Me.Top + intGridHeight) >= System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
                intGridHeight = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Top
            End If
            Me.Height = intGridHeight
            Me.Width = 400
        Catch
            Me.Height = 18
        End Try


        Try
            ' Example: Left 1800 plus width 400 exceeds a 1920-wide work area, so Left becomes
            ' 1520.
            If (Me.Left + Me.Width) > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width
            End If
        Catch ex As Exception

        End Try


        Try

            Me.DataGrid.Rows(0).Selected = True
            Me.BringToFront()
            Me.DataGrid.BringToFront()

            Me.DataGrid.Focus()
            ' Row 0 is selected again after focusing so the first sorted entry stays highlighted
            ' for Enter.
            Me.DataGrid.Rows(0).Selected = True


        Catch

        End Try

        Try


        Catch
        End Try
        ' Starts the countdown after which closing_timer_Tick closes the popup unless user
        ' activity restarts it.
        Me.closing_timer.Start()


    End Sub
    ''' <summary>
    ''' Raises opacity by 0.09 per tick until it is clamped at 0.9, about ten ticks.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        WinOpacity += 0.09
        If WinOpacity >= 0.9 Then
            WinOpacity = 0.9
            Me.BringToFront()
            Me.Refresh()
            Me.Timer1.Stop()

        End If
        Me.Opacity = WinOpacity
        Me.BringToFront()
        Me.Refresh()
    End Sub


    Private Sub ListView1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Recomputes UniqueName before publishing the entry; if that fails, the old value is kept.
    ''' Opacity 0 hides the form before disposal.
    ''' </summary>
    Private Sub ItemReturnAndClose(ByVal Data As strucPhonebookData)
        Me.donotdispose = True
        Try
            Try
                Data.UniqueName = modApplication.Books.UniqueStringTo(Data)
            Catch
            End Try
            modApplication.Books.PhoneDataResult = Data
            Me.Opacity = 0
            Me.Dispose()

        Catch

        End Try

    End Sub
    Private Sub closing_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closing_timer.Tick

        ' Stopping first makes this tick act only once.
        Try : Me.closing_timer.Stop() : Catch : End Try
        Me.SmoothVisibility.ChangeVisibilty(Me, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.Close)
        Try
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            Me.Dispose()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Lowers opacity by 0.09 per tick; at 0 it stops both timers and disposes the form.
    ''' </summary>
    Private Sub dimmer_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dimmer_timer.Tick
        WinOpacity -= 0.09
        If WinOpacity <= 0 Then
            WinOpacity = 0
            Me.Refresh()
            Me.dimmer_timer.Stop()
            Me.closing_timer.Stop()
            Me.Dispose()
        End If
        Me.Opacity = WinOpacity
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Acts only when a row is selected: Enter returns its Tag, and Escape clears the result and
    ''' closes.
    ''' </summary>
    Private Sub DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim selectedrow As DataGridViewRow = Nothing
        Try
            selectedrow = Me.DataGrid.SelectedRows(0)
        Catch
        End Try
        Try
            If Not selectedrow Is Nothing Then
                Select Case e.KeyCode
                    Case Keys.Enter
                        ItemReturnAndClose(selectedrow.Tag)
                    Case Keys.Escape
                        modApplication.Books.PhoneDataResult = Nothing
                        Close()
                        Dispose()
                End Select
            End If
        Catch
        End Try
        ' Any key press restarts the auto-close countdown.
        Try
            Me.closing_timer.Stop()
            Me.closing_timer.Start()
        Catch ex As Exception
        End Try
    End Sub


    Sub DataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' A click outside the rows gives RowIndex -1, so Rows throws, the error is caught, and
        ' nothing is returned.
        Dim ht As DataGridView.HitTestInfo = Me.DataGrid.HitTest(e.X, e.Y)
        Dim selectedrow As DataGridViewRow = Nothing
        Try
            selectedrow = Me.DataGrid.Rows(ht.RowIndex)
        Catch
        End Try
        If Not selectedrow Is Nothing Then
            ItemReturnAndClose(selectedrow.Tag)
        End If

    End Sub
    ''' <summary>
    ''' Mouse movement over the grid, like scrolling below, restarts the countdown so the popup
    ''' stays open while in use.
    ''' </summary>
    Private Sub DataGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseMove
        Try
            Me.closing_timer.Stop()
            Me.closing_timer.Start()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DataGrid_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DataGrid.Scroll
        Try
            Me.closing_timer.Stop()
            Me.closing_timer.Start()
        Catch ex As Exception
        End Try
    End Sub

End Class
