''' <summary>
''' Hosts a calendar control in a window that fades out instead of closing outright. Every close
''' request, including Escape and disposal of the calendar control, passes through FormClosing,
''' which hands it to the fade helper unless Windows or the application is exiting.
''' </summary>
Public Class CalendarForm

    Friend SmoothVisibility As New clsSmoothVisibility

    Private Sub UserDataCalendar1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserDataCalendar1.Disposed
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub CalendarForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Shutdown and application exit let the close go ahead at once, with no fade.
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        Try
            ' Every other close is cancelled and handed to the fade, with Dispose as the hidden mode.
            e.Cancel = True
            Me.SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Dispose)
        Catch
        End Try
    End Sub

    Private Sub CalendarForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch : End Try
    End Sub
End Class
