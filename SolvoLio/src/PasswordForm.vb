''' <summary>
''' Password dialog. For PWTyp SUPERUSER the entry must equal SettingsBS.blfmasterpasswordvar,
''' ignoring case as the password page does (PropertiesForm.Password_cmdSuperUserOK_Click); Password_OK then is True.
''' </summary>
Public Class PasswordForm
    Inherits System.Windows.Forms.Form

    Public Enum enumPWTyp
        UNDEFINED = 0
        SUPERUSER = 1
    End Enum

    ''' <summary>
    ''' With the default UNDEFINED, cmdOK_Click matches no case, so Password_OK stays False whatever
    ''' is typed.
    ''' </summary>
    Public PWTyp As enumPWTyp = enumPWTyp.UNDEFINED
    ''' <summary>
    ''' The caller reads this after the dialog closes, because DialogResult is OK for a wrong entry
    ''' as well.
    ''' </summary>
    Public Password_OK As Boolean = False

    Friend WithEvents lblPassword As New Label
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Text = ApplicationName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(260, 96)

        lblPassword.AutoSize = True
        lblPassword.Location = New Point(12, 12)
        lblPassword.Text = "Password:"
        txtPassword.Location = New Point(12, 32)
        txtPassword.Width = 236
        txtPassword.UseSystemPasswordChar = True
        cmdOK.Text = "OK"
        cmdOK.Location = New Point(92, 62)
        cmdCancel.Text = "Cancel"
        cmdCancel.Location = New Point(173, 62)
        ' Cancel closes the dialog without running cmdOK_Click, so Password_OK keeps whatever
        ' value it had before.
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {lblPassword, txtPassword, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Resetting first means a wrong entry after an earlier match reports False.
        Password_OK = False
        Try
            Select Case PWTyp
                Case enumPWTyp.SUPERUSER
                    ' If either string is Nothing, ToUpper throws, the empty Catch swallows it,
                    ' and Password_OK stays False.
                    Password_OK = (txtPassword.Text.ToUpper = SettingsBS.blfmasterpasswordvar.ToUpper)
            End Select
        Catch
        End Try
        ' Setting DialogResult closes the modal dialog whether or not the entry matched.
        DialogResult = DialogResult.OK
    End Sub

End Class
