' Toggles the buddy field's visibility when the tray icon is double-clicked with the right mouse
' button.
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

    Private Sub NotifyIconMain_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIconMain.MouseDoubleClick
        ' Only right-button double-clicks act; other buttons are ignored.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Any exception from the toggle is caught and discarded.
            Try
                BuddyField_Visible(Not View_BuddyVisible.Checked)
            Catch
            End Try
        End If
    End Sub
End Class
