''' <summary>
''' Handles TextBox1 text changes with an empty handler, so edits cause no action.
''' </summary>
Public Class SettingsForm

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
