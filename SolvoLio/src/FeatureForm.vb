''' <summary>
''' Lets the user switch optional features on or off. On load, the three check boxes mirror the bit
''' flags in SettingsBS.Feature. OK rebuilds that flag set from the boxes, shows or hides the main
''' window's power dialer panels, then reloads the main window and writes the settings.
''' </summary>
Public Class FeatureForm


    Public Sub setFeature()

        ' Starting from NONE clears the flags of unchecked boxes; each checked box then ORs its
        ' own bit back in.
        SettingsBS.Feature = EnumFeature.NONE

        If chkInstantMessaging.Checked Then
            SettingsBS.Feature = SettingsBS.Feature Or EnumFeature.INSTANTMESSAGE
        End If


        If chkPowerDialer.Checked Then
            SettingsBS.Feature = SettingsBS.Feature Or EnumFeature.POWERDIALER

            SettingsBS.PowerDialer = True
            SettingsBS.PowerDialerSplitterBar = 200
            MainWindow.PhonebookPanel2Edit.Visible = False
            MainWindow.PowerDialerPanel.Visible = True
            MainWindow.View_IntegratePowerDialer.Checked = True
        Else
            MainWindow.PowerDialerPanel.Visible = False
            MainWindow.View_IntegratePowerDialer.Checked = False
        End If

        Try
            If chkTAPI.Checked Then
                ' The modem object is created once and reused on later OKs.
                If goTAPIModem Is Nothing Then
                    goTAPIModem = New clsTAPIModem
                End If
                SettingsBS.Feature = SettingsBS.Feature Or EnumFeature.TAPI
            End If
        Catch ex As Exception
            chkTAPI.Checked = False
            MsgBox(ex.Message)
        End Try

        setFeatureGlobal(EnumFeature.POWERDIALER, chkPowerDialer.Checked)

        load_MainWindow()
        write_ini(False)

    End Sub

    Private Sub FeatureForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A box is checked when its bit is set, so a Feature holding POWERDIALER and TAPI
            ' leaves only chkInstantMessaging clear.
            chkInstantMessaging.Checked = ((SettingsBS.Feature And EnumFeature.INSTANTMESSAGE) <> 0)
            chkPowerDialer.Checked = ((SettingsBS.Feature And EnumFeature.POWERDIALER) <> 0)
            chkTAPI.Checked = ((SettingsBS.Feature And EnumFeature.TAPI) <> 0)

            cmdOK.Text = arrRes(SettingsBS.resvar, 30)
            cmdCancel.Text = arrRes(SettingsBS.resvar, 31)
        Catch
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        setFeature()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    End Sub
End Class
