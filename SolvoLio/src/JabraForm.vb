''' <summary>
''' Jabra headset window (modStartUp.Start_Jabra). Connect lists the headsets of the Jabra
''' telephony SDK in comboBoxDevice, opens ApplicationDevice (or the first one) for the
''' application and returns "" on success, otherwise the reason; Disconnect closes it.
''' </summary>
Public Class JabraForm
    Inherits System.Windows.Forms.Form

    Public ApplicationName As String = ""
    Public ApplicationVersion As Version
    Public ApplicationDevice As String = ""

    Friend WithEvents comboBoxDevice As New ComboBox
    Private Telephony As New JabraTelephonyAPI.TelephonyAPI

    Public Sub New()
        Text = "Jabra"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        ClientSize = New Size(260, 40)
        comboBoxDevice.DropDownStyle = ComboBoxStyle.DropDownList
        comboBoxDevice.Location = New Point(8, 8)
        comboBoxDevice.Width = 244
        Controls.Add(comboBoxDevice)
    End Sub

    Public Function Connect() As String
        Try
            comboBoxDevice.Items.Clear()
            comboBoxDevice.Items.AddRange(Telephony.GetDevices())
            If comboBoxDevice.Items.Contains(ApplicationDevice) Then
                comboBoxDevice.SelectedItem = ApplicationDevice
            ElseIf comboBoxDevice.Items.Count > 0 Then
                comboBoxDevice.SelectedIndex = 0
            End If
            Return Telephony.Open(ApplicationName, ApplicationVersion, comboBoxDevice.Text)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Sub Disconnect()
        Try
            Telephony.Close()
        Catch
        End Try
    End Sub

End Class
