''' <summary>
''' DTMF keypad (MainForm.DTMFKeyboardOpenClose). Each key sends its digit as DTMF on the selected
''' communication: gDTMFstring for TSAPI, the digit as parameter for SIP and the TAPI modem.
''' </summary>
Public Class KeyboardForm
    Inherits System.Windows.Forms.Form

    Friend SmoothVisibility As New modGUI.clsSmoothVisibility
    ''' <summary>The command parameter of the call the keypad was opened for (mailbox: password digits to send).</summary>
    Public CommandParameter As clsCommandParameter

    Public Sub New()
        Dim digits() As String = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "*", "0", "#"}
        Text = "DTMF"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        ClientSize = New Size(3 * 44 + 4, 4 * 44 + 4)
        For i As Integer = 0 To digits.Length - 1
            Dim key As New Button
            key.Text = digits(i)
            key.Name = "Key" & i
            key.Size = New Size(40, 40)
            key.Location = New Point(4 + (i Mod 3) * 44, 4 + (i \ 3) * 44)
            AddHandler key.Click, AddressOf Key_Click
            Controls.Add(key)
        Next
    End Sub

    Private Sub Key_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            gDTMFstring = sender.Text
            Phone_Command("DTMF", Communications.GetSelected, sender.Text)
        Catch
        End Try
    End Sub

End Class
