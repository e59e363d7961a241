''' <summary>
''' Proxy credentials dialog (UpdateForm, after a 407 from the proxy). OK keeps user name and
''' password in SettingsBS.ProxyUser / ProxyPassword, which the download then uses; Cancel
''' changes nothing.
''' </summary>
Public Class LoginFormProxy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is created with its field, and the constructor only places and sizes it. The
    ''' two labels get no Text in this class.
    ''' </summary>
    Friend WithEvents UsernameLabel As New Label
    Friend WithEvents PasswordLabel As New Label
    Friend WithEvents UsernameTextBox As New TextBox
    Friend WithEvents PasswordTextBox As New TextBox
    ''' <summary>
    ''' OK has no DialogResult of its own. Its Click handler stores both values first and then sets
    ''' the form's DialogResult, which closes a modally shown dialog.
    ''' </summary>
    Friend WithEvents OK As New Button
    Friend WithEvents Cancel As New Button

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(280, 150)

        UsernameLabel.AutoSize = True
        UsernameLabel.Location = New Point(12, 12)
        UsernameTextBox.Location = New Point(12, 30)
        UsernameTextBox.Width = 256
        PasswordLabel.AutoSize = True
        PasswordLabel.Location = New Point(12, 60)
        PasswordTextBox.Location = New Point(12, 78)
        PasswordTextBox.Width = 256
        PasswordTextBox.UseSystemPasswordChar = True
        OK.Location = New Point(112, 114)
        Cancel.Location = New Point(193, 114)
        ' Cancel needs no Click handler, because its DialogResult alone closes a modally shown
        ' form and returns Cancel.
        Cancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {UsernameLabel, UsernameTextBox, PasswordLabel, PasswordTextBox, OK, Cancel})
        ' With these two set, Enter clicks OK and Escape clicks Cancel from any control of the
        ' form.
        AcceptButton = OK
        CancelButton = Cancel
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        ' Both values are stored exactly as typed, without Trim, so leading or trailing spaces
        ' become part of the credentials.
        SettingsBS.ProxyUser = UsernameTextBox.Text
        SettingsBS.ProxyPassword = PasswordTextBox.Text
        DialogResult = DialogResult.OK
    End Sub

End Class
