''' <summary>
''' Shows a pop-up table of connection states (device, optional tandem, TSAPI or TAPI server, SIP
''' registrar, BackStage server) and a button that either drops the communication or opens a new
''' login window. Load hides all 20 pre-created grid rows, then decides for each entry whether to
''' show it, adding 18 pixels to a running height for each one it shows. It then grows the form step
''' by step until that height fits. Every close request (the close panel, Escape, or losing focus)
''' runs through FormClosing. FormClosing cancels the plain close and hands the form to
''' SmoothVisibility, which hides and then disposes it. Double-clicking a row opens the properties
''' window at the page for that row's kind of connection.
''' </summary>
Public Class ConnectionInfoForm
    ''' <summary>
    ''' Grid column indices. The text label for each row goes in column Device + 1, which is index 2
    ''' and has no member of its own, while the value goes in column 1 and the status image in
    ''' column 0.
    ''' </summary>
    Enum enumCol
        ConnectSymbol = 0
        Device = 1
    End Enum
    ''' <summary>
    ''' Row indices into the fixed set of rows that Load creates; the double-click handler uses the
    ''' same numbers to pick a properties page. H323Gatekeeper is never filled or shown by Load, so
    ''' it stays hidden after the first pass hides every row.
    ''' </summary>
    Enum enumRow
        Device = 0
        Tandem = 1
        TSAPIServer = 2
        TAPIServer = 3
        SIPRegistrar = 4
        BackStageServer = 5
        WIBULicensing = 6
        SoftLicensing = 7
        H323Gatekeeper = 8
    End Enum
    ''' <summary>
    ''' Used only by FormClosing, which hides the form with Dispose mode instead of letting the
    ''' close go ahead directly.
    ''' </summary>
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility
    ''' <summary>
    ''' Close button made in code rather than by the designer; Load gives it a parent, colours and
    ''' position, and its Click handler is also the target of the Escape key.
    ''' </summary>
    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel

    ''' <summary>
    ''' Clicking anywhere outside the pop-up dismisses it; the close still goes through FormClosing
    ''' and its hide-and-dispose path.
    ''' </summary>
    Private Sub ConnectionInfoForm_Deactivate(sender As Object, e As System.EventArgs) Handles Me.Deactivate
        Me.Close()
    End Sub

    Private Sub ConnectionInfoForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' For a Windows shutdown or an application exit, the close goes ahead at once without the
        ' hide step.
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        Try
            ' The close is cancelled so the form stays alive while SmoothVisibility hides it and
            ' then disposes it. If that call throws, the cancel already set stays in effect and
            ' the error is swallowed.
            e.Cancel = True
            SmoothVisibility.ChangeVisibilty(Me, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.Dispose)
            modApplication.MainWindow.BringToFront()
        Catch
        End Try
    End Sub

    Private Sub ConnectionInfoForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            ' The handler gets Nothing for both arguments, which WindowsClose_Click never reads.
            If e.KeyCode = Keys.Escape Then WindowsClose_Click(Nothing, Nothing)
        Catch
        End Try

    End Sub
    Private Sub ConnectionInfoForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    Private Sub ConnectionInfoForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Ypos collects the target client height: 18 for each visible row, then the label height,
        ' then 60 more for the button area.
        Dim Ypos As Integer = 0
        Dim strName As String = ""
        'WindowsClose
        WindowsClose.Parent = Me
        modGUI.WindowsButtonsSet(WindowsClose, Nothing, Nothing, 0)
        WindowsClose.BackColor = Color.Transparent
        WindowsClose.BackColor2 = Color.Transparent
        WindowsClose.BackColorHot = Color.Transparent
        WindowsClose.BackColorHot2 = modGUI.GUIColor1
        WindowsClose.BackColorClicked = modGUI.GUIColorChecked
        WindowsClose.BackColorClicked2 = Color.Transparent
        AddHandler WindowsClose.Paint, AddressOf modGUI.WindowsClosePaint_Communication
        ' Pins the close panel to the top-right corner of the client area.
        WindowsClose.Left = Me.ClientRectangle.Right - WindowsClose.Width
        WindowsClose.Top = 0

        DataGridViewConnection.Font = MyFonts.FontSmall

        ' Cells in column 0 get an image or Nothing. Setting the column's NullValue to Nothing
        ' makes a cell with no value draw blank.
        DataGridViewConnection.Columns.Item(0).DefaultCellStyle.NullValue = Nothing
        DataGridViewConnection.Rows.Clear()
        ' Twenty rows are created up front. Only the ones whose index a block below addresses can
        ' ever become visible; the rest stay hidden by the loop that follows.
        DataGridViewConnection.Rows.Add(20)
        'if allowusertoaddrows is not set to false double row is shown when using NotErasable=toolstripspringtextbox
        DataGridViewConnection.AllowUserToAddRows = False
        DataGridViewConnection.AllowUserToDeleteRows = False
        DataGridViewConnection.AllowUserToOrderColumns = False
        DataGridViewConnection.AllowUserToResizeRows = False

        ' Erase existing rows:
        Try
            ' Hides every row first, so any row a block does not explicitly show adds nothing to
            ' Ypos and does not appear.
            For Each rowx As DataGridViewRow In DataGridViewConnection.Rows
                rowx.Visible = False
            Next
        Catch
        End Try

        '---------------------------------
        Try
            ' The device row is always shown with an OK icon. Its value starts as the stored
            ' device setting and is replaced by device name plus terminal type only if building
            ' that string succeeds.
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.Device)
            row.Height = 18
            row.Visible = True
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            row.Cells(enumCol.Device + 1).Value = "Device"
            row.Cells(enumCol.Device).Value = SettingsBS.devicevar
            Try
                row.Cells(enumCol.Device).Value = gDevice.Device & " (" & goTSAPI.get_TerminalType(gDevice.BPDevicetype, gDevice.BPDevicetypeVersion) & ")"
            Catch ex As Exception
            End Try
            row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            ' Each block adds the row's 18 pixels only when it ended visible; for example, device,
            ' TSAPI server and BackStage server visible gives Ypos = 54.
            If row.Visible Then Ypos += row.Height
            strName = ""
            ' The tooltip is label, two spaces, value, and it is put on all three cells so
            ' hovering anywhere on the row shows it.
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try
        '---------------------------------
        Try
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.Tandem)
            row.Height = 18
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            row.Cells(enumCol.Device + 1).Value = "Tandem"
            row.Cells(enumCol.Device).Value = ""
            Try
                ' Shown only when the device reports isMSU. If reading that throws, the row stays
                ' hidden and adds nothing to Ypos.
                row.Visible = False
                If gDevice.isMSU Then row.Visible = True
            Catch ex As Exception
            End Try
            row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            If row.Visible Then Ypos += row.Height
            strName = ""
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try

        '---------------------------------
        Try
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.TSAPIServer)
            row.Height = 18
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            row.Cells(enumCol.Device + 1).Value = "TSAPIServer"
            row.Cells(enumCol.Device).Value = SettingsBS.servernamevar
            ' The icon reflects the stored connected flag even when the row ends up hidden.
            If ConnectInfo.TSAPIconnected = True Then
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            Else
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
            End If
            ' Shown only for direct control, without the BackStage server, and for one of the
            ' listed protocols; any other protocol, or control via the BackStage server, hides it.
            If SettingsBS.ControlViaBSServer = False Then
                Select Case protocolvar
                    Case enumProtocol.WAVESENDPUB, enumProtocol.WAVESENDPRIV, enumProtocol.SENDKEYSHOOK, enumProtocol.TSAPI, enumProtocol.NFON_TAPI, enumProtocol.NETCONNEXT, enumProtocol.NFON_JTAPI, enumProtocol.JTAPI
                        row.Visible = True
                    Case Else
                        row.Visible = False
                End Select
            Else
                row.Visible = False
            End If
            If row.Visible Then Ypos += row.Height
            strName = ""
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try

        '---------------------------------
        Try
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.TAPIServer)
            row.Height = 18
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            row.Cells(enumCol.Device + 1).Value = "TAPI Server"
            row.Cells(enumCol.Device).Value = SettingsBS.servernamevar
            If ConnectInfo.TAPIconnected = True Then
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            Else
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
            End If
            ' Needs both direct control and the TAPI protocol.
            If SettingsBS.ControlViaBSServer = False And protocolvar = enumProtocol.TAPI Then
                row.Visible = True
            Else
                row.Visible = False
            End If
            If row.Visible Then Ypos += row.Height
            strName = ""
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try
        '---------------------------------
        Try
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.SIPRegistrar)
            row.Height = 18
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            row.Cells(enumCol.Device + 1).Value = "SIP Registrar"
            row.Cells(enumCol.Device).Value = SettingsBS.SIPRegistrar
            If ConnectInfo.SIPConnected = True Then
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            Else
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
            End If
            ' Unlike the server rows, visibility here depends only on the protocol, not on whether
            ' control goes via the BackStage server.
            If protocolvar = enumProtocol.TSAPI_SIP Or protocolvar = enumProtocol.SIP Then
                row.Visible = True
            Else
                row.Visible = False
            End If
            If row.Visible Then Ypos += row.Height
            strName = ""
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try

        '---------------------------------
        'BS-Server
        Try
            Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(enumRow.BackStageServer)
            row.Height = 18
            row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
            ' The label comes from the resource table for the current language, with every
            ' ampersand removed.
            row.Cells(enumCol.Device + 1).Value = arrRes(SettingsBS.resvar, 310).Replace("&", "")
            row.Cells(enumCol.Device).Value = SettingsBS.BSServerNamevar
            If ConnectInfo.BSServerconnected = True Then
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
            Else
                row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
            End If
            ' Shown whenever a BackStage server name is configured. If the name is Nothing, Length
            ' throws, the Catch runs, and the row stays hidden from the first loop.
            If SettingsBS.BSServerNamevar.Length > 0 Then
                row.Visible = True

            Else
                row.Visible = False
            End If

            If row.Visible Then Ypos += row.Height
            strName = ""
            strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
            row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
            row.Cells(enumCol.Device).ToolTipText = strName
            row.Cells(enumCol.Device + 1).ToolTipText = strName
        Catch
        End Try

        '---------------------------------
        If False Then 'only hardware-licenses visible
            Try
                Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(6)
                row.Height = 18
                row.Visible = False
                row.Cells(enumCol.ConnectSymbol).Value = Nothing
                row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
                row.Cells(enumCol.Device + 1).Value = arrRes(SettingsBS.resvar, 1350)
                'lizenzdongle nicht gesteckt

                If ConnectInfo.WIBULicensed Then
                    row.Cells(enumCol.Device).Value = arrRes(SettingsBS.resvar, 1351)
                    row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
                    row.Visible = True
                Else
                    If goTSAPI.BPLicense.intReason = 0 Then
                        row.Cells(enumCol.ConnectSymbol).Value = Nothing
                        row.Cells(enumCol.Device).Value = " "
                    Else
                        row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
                        row.Cells(enumCol.Device).Value = arrRes(SettingsBS.resvar, 1350) & " " & ConnectInfo.WIBUErrText
                        ' "Dongle not connected"
                        row.Visible = True
                    End If
                End If

                If row.Visible Then Ypos += row.Height
                strName = ""
                strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
                row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
                row.Cells(enumCol.Device).ToolTipText = strName
                row.Cells(enumCol.Device + 1).ToolTipText = strName
            Catch
            End Try
            '---------------------------------
            Try
                Dim row As DataGridViewRow = DataGridViewConnection.Rows.Item(7)
                row.Selected = False
                row.Height = 18
                row.Visible = False
                row.Cells(enumCol.ConnectSymbol).Value = Nothing
                row.DefaultCellStyle.BackColor = DataGridViewConnection.BackgroundColor
                row.Cells(enumCol.Device + 1).Value = arrRes(SettingsBS.resvar, 1353)

                Select Case goTSAPI.BPLicense.intReason

                    Case 0
                        row.Cells(enumCol.Device).Value = arrRes(SettingsBS.resvar, 1351) & " " & "(" & arrRes(SettingsBS.resvar, 1354) & " " & goTSAPI.BPLicense.intNumberOfFreeLicenses & ", " & arrRes(SettingsBS.resvar, 1355) & ": " & goTSAPI.BPLicense.intNumberOfLicenses & ")"
                        row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("OK")
                        row.Visible = True
                    Case 9999
                        row.Cells(enumCol.ConnectSymbol).Value = Nothing
                        row.Cells(enumCol.Device).Value = ""
                    Case Else
                        If ConnectInfo.WIBULicensed Then
                            row.Cells(enumCol.ConnectSymbol).Value = Nothing
                            row.Cells(enumCol.Device).Value = ""
                        Else
                            row.Cells(enumCol.ConnectSymbol).Value = MainWindow.ImageListJournal16.Images("WARNING")
                            row.Cells(enumCol.Device).Value = arrRes(SettingsBS.resvar, 1352) & " " & goTSAPI.BPLicense.strReasonText ' "License not accepted"
                            row.Visible = True
                        End If
                End Select

                If row.Visible Then Ypos += row.Height
                strName = ""
                strName = row.Cells(enumCol.Device + 1).Value & "  " & row.Cells(enumCol.Device).Value
                row.Cells(enumCol.ConnectSymbol).ToolTipText = strName
                row.Cells(enumCol.Device).ToolTipText = strName
                row.Cells(enumCol.Device + 1).ToolTipText = strName
            Catch
            End Try
        End If
        Try
            ' Clears any selection the grid set while rows were added, so no row shows
            ' highlighted.
            For Each row As DataGridViewRow In DataGridViewConnection.Rows
                row.Selected = False
            Next
        Catch
        End Try

        ' Fits the grid to its visible rows plus 16 pixels. This also fires
        ' DataGridViewConnection_Resize, which sets the form height once before the grow-in loop
        ' below sets it again.
        DataGridViewConnection.Height = Ypos + 16
        DataGridViewConnection.ReadOnly = True

        '---------------------------------
        lblText.AutoSize = False
        lblText.BringToFront()
        lblText.Dock = DockStyle.Top
        lblText.Height = 100
        ' The reason text fills a framed 100-pixel block at the top. When it is empty, the block
        ' shrinks to 1 pixel with no border, so it takes almost no space.
        lblText.Text = ConnectInfo.ReasonText
        Try
            If lblText.Text.Length > 0 Then
                lblText.BorderStyle = BorderStyle.FixedSingle
                ' Strips one leading line break. A one-character text makes Substring throw; the
                ' Catch keeps that text and the border that is already set.
                If lblText.Text.Substring(0, 2) = vbCrLf Then lblText.Text = lblText.Text.Substring(2)
            Else
                lblText.BorderStyle = BorderStyle.None
                lblText.Height = 1
            End If
        Catch
        End Try
        lblText.BackColor = Color.WhiteSmoke
        lblText.Width = Me.Width
        Me.BackColor = Color.WhiteSmoke
        DataGridViewConnection.BackgroundColor = Color.WhiteSmoke

        ' Example: three visible rows (54) plus an empty reason (1) plus 60 gives a target of 115.
        Ypos += lblText.Height
        Ypos += 60
        'button to connect/disconnect Communication
        cmdConnect.SendToBack()
        ' The Tag records which action the button offers; cmdConnect_Click reads it back rather
        ' than checking the live connection state.
        If ConnectInfo.AllConnected Then
            cmdConnect.Text = arrRes(SettingsBS.resvar, 1572)
            cmdConnect.Tag = "TAG_CONNECTED"
        Else
            cmdConnect.Text = arrRes(SettingsBS.resvar, 1571)
            cmdConnect.Tag = "TAG_DISCONNECTED"
        End If
        Try
            ' Grows the form from height 1 in steps of 3, showing it and letting pending messages
            ' run so each step is painted. The loop stops once the client area's bottom reaches
            ' Ypos.
            Dim starttimer As Double = DateAndTime.Timer
            Dim I As Integer = 1
            For I = 1 To 300 Step 3
                Me.Visible = True
                If DateAndTime.Timer - starttimer > 1 Then I = Ypos
                Me.Height = I
                Threading.Thread.Sleep(2)
                Me.Invalidate()
                Application.DoEvents()
                ' With no timeout, the highest height the loop reaches is 298 (1 + 3 × 99); a
                ' larger Ypos is only reached through the one-second jump.
                If Me.ClientRectangle.Bottom >= Ypos Then Exit For
            Next I
        Catch
        End Try
    End Sub
    Private Sub DataGridViewConnection_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewConnection.CellDoubleClick
        Try
            ' A header double-click gives RowIndex -1, which matches no case and does nothing.
            Select Case e.RowIndex
                Case enumRow.Device, enumRow.Tandem, enumRow.TSAPIServer, enumRow.TAPIServer, enumRow.BackStageServer
                    Me.Cursor = Cursors.WaitCursor
                    OpenPropertiesWindow()
                    PropertiesWindow.SelectNodeWithTag("COMMUNICATION")
                    ' Setting TopMost on and then off raises the properties window above other
                    ' windows without keeping it always on top.
                    PropertiesWindow.TopMost = True
                    PropertiesWindow.TopMost = False

                Case enumRow.H323Gatekeeper
                    Me.Cursor = Cursors.WaitCursor
                    OpenPropertiesWindow()
                    PropertiesWindow.SelectNodeWithTag("H323")
                    PropertiesWindow.TopMost = True
                    PropertiesWindow.TopMost = False

                Case enumRow.SIPRegistrar
                    Me.Cursor = Cursors.WaitCursor
                    OpenPropertiesWindow()
                    PropertiesWindow.SelectNodeWithTag("SIP")
                    PropertiesWindow.TopMost = True
                    PropertiesWindow.TopMost = False


                Case enumRow.WIBULicensing
                    ' Starts the WibuKe32.cpl control-panel applet through rundll32; the process
                    ' id that Shell returns is not used.
                    Dim dummy = Shell("rundll32.exe shell32.dll,Control_RunDLL WibuKe32.cpl", AppWinStyle.NormalFocus)

            End Select
        Catch
        End Try
    End Sub

    Private Sub DataGridViewConnection_Resize(sender As Object, e As System.EventArgs) Handles DataGridViewConnection.Resize
        ' Keeps the form 10 pixels taller than the grid whenever the grid changes size.
        Me.Height = DataGridViewConnection.Height + 10
    End Sub
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub WindowsClose_Click(sender As System.Object, e As System.EventArgs) Handles WindowsClose.Click
        Me.Close()
    End Sub

    Private Sub DataGridViewConnection_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewConnection.CellContentClick

    End Sub

    Private Sub cmdConnect_Click(sender As System.Object, e As System.EventArgs) Handles cmdConnect.Click
        Try
            ' In the connected state: forces a disconnect, then closes and disposes the TCP socket
            ' client, ignoring errors there, and closes the pop-up.
            If cmdConnect.Tag = "TAG_CONNECTED" Then
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                Try 'kill TCP-connection
                    oTCPConnection.SocketClient.mobjClient.Close()
                    oTCPConnection.SocketClient.Dispose()
                Catch
                End Try
                Me.Close()
            Else
                Try
                    ' Any existing login window is closed and disposed before a new one is made,
                    ' so only the newest instance is kept in LoginWindow.
                    If LoginWindow IsNot Nothing Then
                        LoginWindow.Close()
                        LoginWindow.Dispose()
                    End If
                Catch ex As Exception
                End Try
                LoginWindow = New LoginForm1
                LoginWindow.Show()
                ' Toggled like the properties window so the new login window comes to the front
                ' without staying on top.
                LoginWindow.TopMost = True
                LoginWindow.TopMost = False

            End If
        Catch
        End Try
    End Sub
End Class
