''' <summary>
''' Info window that closing only hides: unless Windows is shutting down or the application is
''' exiting, a close clears gInfoPhoneData and is cancelled, and the form is hidden smoothly
''' instead.
''' </summary>
Public Class InfoForm


    Friend SmoothVisibility As New modGUI.clsSmoothVisibility

    Public Sub New()

        InitializeComponent()
        Me.Width = 400
        Me.Height = 400
    End Sub

    Private Sub InfoForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        gInfoPhoneData = Nothing
        e.Cancel = True
        Me.SmoothVisibility.ChangeVisibilty(Me, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.DoNothing)
    End Sub

    Private Sub InfoForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Goes through FormClosing, so Escape hides the form.
                    Me.Close()
            End Select

        Catch
        End Try
    End Sub

End Class
