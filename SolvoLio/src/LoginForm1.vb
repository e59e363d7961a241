''' <summary>
''' Login window that collects a backstage server, a TSAPI server, a device and a password, then
''' restarts the program with them. Load snapshots the shared SettingsBS, fills the fields from it
''' and sends a UDP server lookup. Detected servers come back through the public delegate fields,
''' and the server and device lists are rebuilt from DeviceList. Logon writes the edited copy with
''' write_ini_boot, restores SettingsBS from the snapshot, tears down the main window and launches a
''' new instance before ending the process.
''' </summary>
Public Class LoginForm1

#Region "VARIABLES"
    Private SaveOK As Boolean = False
    ''' <summary>
    ''' Copy of SettingsBS taken in Load; Logon puts SettingsBS back to it, so the shared object is
    ''' left as it was before the form opened and edits travel only in the copy passed to
    ''' write_ini_boot.
    ''' </summary>
    Dim SettingsBS_Saved As New clsStructINISettings

    'DELEGATES
    Public Delegate Sub BSServerDetection_Delegate(ByVal strBSServer As String)
    ''' <summary>
    ''' Lets code outside the form hand each detected server name to BSServerDetection.
    ''' </summary>
    Public objBSServerDetection_Delegate As New BSServerDetection_Delegate(AddressOf BSServerDetection)

    Public Delegate Sub FillTSAPI_Delegate()
    Public objFillTSAPI_Delegate As New FillTSAPI_Delegate(AddressOf FillTSAPI)

    Public Delegate Sub FillDevice_Delegate()
    Public objFillDevice_Delegate As New FillDevice_Delegate(AddressOf FillDevice)

    Public Phonebook_CtrlPressed As Boolean
    Public Profile_CtrlPressed As Boolean
#End Region

    ''' <summary>
    ''' Each name is appended, but only the first one fills an empty text box, so a name from saved
    ''' settings or typed by the user is kept.
    ''' </summary>
    Public Sub BSServerDetection(ByVal strBSServer As String)
        Try
            Protocol_cboBackStageServer.Items.Add(strBSServer)
            If Protocol_cboBackStageServer.Text.Length = 0 Then Protocol_cboBackStageServer.Text = strBSServer
        Catch
        End Try
    End Sub
    Private Sub FillDevice()
        Try
            Protocol_cboDevice.Items.Clear()
            AddDevicesToCombo(Protocol_cboDevice, Protocol_cboTSAPIServer.Text)
        Catch
        End Try
    End Sub
    Private Sub FillTSAPI()
        ProtocolServerListPopulate()
    End Sub
    ''' <summary>
    ''' The list is filled twice, once with an empty filter and once with "BCM", so both kinds of
    ''' server appear together.
    ''' </summary>
    Public Sub ProtocolServerListPopulate()
        Try
            Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer(0)
            Protocol_cboTSAPIServer.Items.Clear()
            AddTSAPIServersToCombo(Protocol_cboTSAPIServer, "")
            AddTSAPIServersToCombo(Protocol_cboTSAPIServer, "BCM")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Keeps devices whose Computer equals strServer ignoring case, e.g. server "pbx1" matches
    ''' Computer "PBX1"; a failing entry is skipped by its own Try.
    ''' </summary>
    Public Sub AddDevicesToCombo(ByRef cbo As ComboBox, ByVal strServer As String)

        cbo.Items.Clear()
        For Each clsDevice As clsstrucDeviceList In DeviceList
            Try
                If UCase(clsDevice.Computer) = UCase(strServer) Then
                    cbo.Items.Add(clsDevice.Device)
                End If
            Catch
            End Try
        Next
        Try
            If cbo.Text.Length = 0 Then
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Order matters: the edited copy comes from the current SettingsBS before SettingsBS is reset
    ''' to the snapshot, and the ini is written before any teardown starts.
    ''' </summary>
    Private Sub Protocol_cmdLogon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cmdLogon.Click
        Try
            Dim SettingsBS_tmp As New clsStructINISettings
            SettingsBS_tmp = CType(SettingsBS.Clone, clsStructINISettings)
            SettingsBS = CType(SettingsBS_Saved.Clone, clsStructINISettings)

            SettingsBS_tmp.devicevar = Protocol_cboDevice.Text.Trim
            SettingsBS_tmp.BSServerNamevar = Protocol_cboBackStageServer.Text.Trim
            ' Only the TSAPI server name is upper-cased; the other fields are just trimmed.
            SettingsBS_tmp.servernamevar = Protocol_cboTSAPIServer.Text.Trim.ToUpper
            SettingsBS_tmp.LogonPassword = Protocol_txtPassword.Text.Trim
            Me.Hide()

            write_ini_boot(SettingsBS_tmp)

            OutlookDisconnectAll()

            Try
            Catch
            End Try


            Try
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                ' DateAndTime.Timer counts seconds, so this pumps messages for about 0.2 s,
                ' roughly 20 passes of 10 ms, letting the forced disconnect be processed.
                Dim dTimer As Double = DateAndTime.Timer
                While DateAndTime.Timer - dTimer < 0.2
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                End While
            Catch
            End Try

            Try
                ' Clearing and disposing the tray icon before End keeps it from lingering in the
                ' tray after the process exits.
                MainWindow.NotifyIconMain.Icon = Nothing
                MainWindow.NotifyIconMain.Dispose()
            Catch
            End Try

            Try
                ' The path is quoted so spaces in it survive; style 1 shows the new instance
                ' normally with focus.
                Shell("""" & Reflection.Assembly.GetExecutingAssembly.Location & """ /FORCED2", 1)
            Catch
            End Try

            Try
                MainWindow.Dispose()
            Catch
            End Try


            End
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Whenever the form loses activation it forces itself back on top.
    ''' </summary>
    Private Sub LoginForm1_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
            Me.TopMost = True
            Me.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Escape closes the form without writing anything.
    ''' </summary>
    Private Sub LoginForm1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The snapshot must be taken first, before anything here can touch SettingsBS.
    ''' </summary>
    Private Sub LoginForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SettingsBS_Saved = New clsStructINISettings
        SettingsBS_Saved = CType(SettingsBS.Clone, clsStructINISettings)

        load_LoginWindow()

        Try
        Catch
        End Try


        Protocol_cmdDetectBSServer.Image = MainWindow.ImageListGeneral16.Images.Item("SEARCH")


        Try

            ' Setting this text fires Protocol_cboBackStageServer_TextChanged, which clears
            ' DeviceList and sends GETDEVICELIST.
            Protocol_cboBackStageServer.Text = SettingsBS.BSServerNamevar
            Protocol_cboTSAPIServer.Text = SettingsBS.servernamevar
            Protocol_cboDevice.Text = SettingsBS.devicevar
            Protocol_txtPassword.Text = SettingsBS.LogonPassword


        Catch
        End Try

        ' Runs the detect handler so a server lookup is broadcast as the form opens.
        LoginWindow.Protocol_cmdDetectBSServer.PerformClick()

        ProtocolServerListPopulate()

        Try
            Protocol_cboDevice.Items.Clear()
            FillDevice()
        Catch
        End Try

        TopMost = True
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Every text change, including each keystroke, clears the TSAPI list and the global DeviceList
    ''' and sends GETDEVICELIST to the named host on UDP port 2621.
    ''' </summary>
    Private Sub Protocol_cboBackStageServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboBackStageServer.TextChanged
        Try

            Protocol_cboTSAPIServer.Items.Clear()
            DeviceList.Clear()
            UDP1.UDP_Send(Protocol_cboBackStageServer.Text, 2621, "GETDEVICELIST")

            If Protocol_cboBackStageServer.Text.Trim.Length = 0 Then
                Protocol_cboTSAPIServer.DropDownStyle = ComboBoxStyle.DropDown

            Else
                Protocol_cboTSAPIServer.DropDownStyle = ComboBoxStyle.DropDown
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends LOOKUPRASERVER to the configured broadcast address on port 2621; replies are expected
    ''' through BSServerDetection.
    ''' </summary>
    Private Sub Protocol_cmdDetectBSServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cmdDetectBSServer.Click
        Try

            Protocol_cboBackStageServer.Items.Clear()
            UDP1.UDP_Send(SettingsBS.DetectBroadcastAddress, 2621, "LOOKUPRASERVER")


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both selecting and typing a TSAPI server (see the TextChanged handler) rebuild the device
    ''' list.
    ''' </summary>
    Private Sub Protocol_cboTSAPIServer_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboTSAPIServer.SelectedValueChanged
        Try
            Protocol_cboDevice.Items.Clear()
            FillDevice()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Protocol_txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Protocol_txtPassword.KeyPress
    End Sub

    ''' <summary>
    ''' Enter in the password box starts the logon.
    ''' </summary>
    Private Sub Protocol_txtPassword_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Protocol_txtPassword.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter   'execute
                Protocol_cmdLogon.PerformClick()
        End Select
    End Sub

    Private Sub Protocol_cboTSAPIServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboTSAPIServer.TextChanged
        Try
            Protocol_cboDevice.Items.Clear()
            FillDevice()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Protocol_cboBackStageServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Protocol_cboBackStageServer.SelectedIndexChanged

    End Sub
End Class
