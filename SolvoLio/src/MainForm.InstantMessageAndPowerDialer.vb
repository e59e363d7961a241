' Handles main-window events for toolbar visibility, fax journaling, the status-bar volume and
' mute controls, instant messages and the power dialer. Toolbar choices are kept as single "0"/"1"
' characters at fixed positions in SettingsBS.toolbarviewvar, and the buttons are recomputed for
' the selected communication afterwards. Volume and mute act only when protocolvar is SIP or
' SCCPInclwiretap, and VolumeControlWindow is created once and then reused for later hovers.
' Instant messages are sent as one comma-separated line over oTCPConnection. Most handlers end in
' empty Catch blocks, so a failing step stops that handler without any message.
Imports System.Data.Sql
Imports DirectX.Capture
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each menu item owns one fixed position in the flag string: Hold 2, Conference 3, Callback 4,
    ''' Campon 5, Intrusion 6, Pickup 7, Deflect 8, DTMF 9, Recording 10, Dial 11, Answer 12,
    ''' Transfer 13, Mailbox 14. Unchecking Hold in "11111111111111" gives "10111111111111".
    ''' </summary>
    Private Sub View_FunctionsVisible_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles View_FunctionsVisible.DropDownItemClicked
        Dim oMenuItem As ToolStripMenuItem = Nothing
        Try
            ' A clicked item that is not a ToolStripMenuItem makes DirectCast throw, and the empty
            ' Catch then skips every following step.
            oMenuItem = DirectCast(e.ClickedItem, ToolStripMenuItem)
            ' The check mark is flipped first, so the flag written below always matches the item's
            ' new state.
            oMenuItem.Checked = Not oMenuItem.Checked
            Select Case oMenuItem.Name
                Case Toolbar_Strip1MSUDial.Name
                    If oMenuItem.Checked Then
                        ' The Mid$ statement overwrites one character in place. If the string is
                        ' shorter than the position, it throws, and the button refresh below does
                        ' not run.
                        Mid$(SettingsBS.toolbarviewvar, 11, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 11, 1) = "0"
                    End If
                Case Toolbar_Strip1MSUAnswer.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 12, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 12, 1) = "0"
                    End If
                Case Toolbar_Strip1MSUTransfer.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 13, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 13, 1) = "0"
                    End If
                Case Toolbar_Strip1Hold.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 2, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 2, 1) = "0"
                    End If

                Case Toolbar_Strip1Deflect.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 8, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 8, 1) = "0"
                    End If

                Case Toolbar_Strip1DTMF.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 9, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 9, 1) = "0"
                    End If
                Case Toolbar_Strip1Conference.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 3, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 3, 1) = "0"
                    End If
                Case Toolbar_Strip1Pickup.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 7, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 7, 1) = "0"
                    End If
                Case Toolbar_Strip1Callback.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 4, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 4, 1) = "0"
                    End If
                Case Toolbar_Strip1Campon.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 5, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 5, 1) = "0"
                    End If
                Case Toolbar_Strip1Intrusion.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 6, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 6, 1) = "0"
                    End If
                Case Toolbar_Strip1Recording.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 10, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 10, 1) = "0"
                    End If
                Case Toolbar_Strip1Mailbox.Name
                    If oMenuItem.Checked Then
                        Mid$(SettingsBS.toolbarviewvar, 14, 1) = "1"
                    Else
                        Mid$(SettingsBS.toolbarviewvar, 14, 1) = "0"
                    End If
            End Select


            ' Button state is recomputed for the currently selected communication, so the changed
            ' flag takes effect at once.
            ButtonEnabledCheck(Communications.GetSelected)
            ButtonEnabledWrite(Communications.GetSelected)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Every queued entry is journaled and then the whole list is cleared. The clear has its own
    ''' Try, so it runs even if a Fax_Journal call throws, and any entries after the failing one are
    ''' dropped without being journaled.
    ''' </summary>
    Private Sub FaxAddtoJournal_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FaxAddtoJournal_timer.Tick
        Try
            Dim oJournal As strucFaxJournal
            For Each oJournal In colFaxData
                Fax_Journal(oJournal)
            Next oJournal
        Catch
        End Try
        Try
            colFaxData.Clear()
        Catch : End Try
    End Sub

    Private Sub StatusVolumeSelect_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusVolumeSelect.MouseLeave
        ' Leaving the volume item is treated like leaving the connect item, and the pending
        ' volume-ruler timer is cancelled.
        Me.StatusConnect_MouseLeave(sender, e)
        timerVolumeRuler.Stop()
    End Sub
    ''' <summary>
    ''' Hovering the volume item starts a 400 ms timer, but only for the SIP and SCCPInclwiretap
    ''' protocols. Any other protocol leaves the handler before the timer is touched.
    ''' </summary>
    Private Sub StatusVolumeSelect_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusVolumeSelect.MouseMove
        Me.StatusConnect_MouseMove(sender, e)
        Dim p As New Point
        Try
            Select Case protocolvar
                Case enumProtocol.SIP, enumProtocol.SCCPInclwiretap
                Case Else
                    Exit Sub
            End Select
            ' The mouse point relative to the item: e.Location is that on Windows, but relative to the
            ' whole status strip under Mono, so it is taken from the cursor.
            p = StatusStrip1.PointToClient(Cursor.Position) - New Size(Me.StatusVolumeSelect.Bounds.Location)
            ' The rightmost 15 pixels are excluded. For an item 100 pixels wide, X of 86 or more
            ' leaves without starting the timer.
            If p.X > Me.StatusVolumeSelect.Width - 15 Then ' do not block stopbutton .... 
                Exit Sub
            End If
            timerVolumeRuler.Start()
            timerVolumeRuler.Interval = 400
        Catch
        End Try
    End Sub
    Private Sub StatusProgressBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusProgressBar.Click
        Try
            ' Clicking the progress bar only raises the shared gStopSynchronization flag; the
            ' click itself stops nothing directly.
            gStopSynchronization = True
        Catch : End Try
    End Sub

    ' instant messaging ###############################################################################

    Private Sub PhoneControlToolStrip_SendIM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_SendIM.Click
        ' Each recipient is resolved to "number$$SERVER". A phone number is used as typed. A name
        ' is searched in the phone books: no hit ends the whole send silently, one hit uses that
        ' record, and several hits use Books.UniqueStringFrom.
        Dim newbookitem As New SolvoLio.AllPhoneBooks.strucPhonebook
        Dim newphonebookrecord As New SolvoLio.AllPhoneBooks.strucPhonebookData
        Dim strarray As String()
        Dim arrQueryOptions As New ArrayList
        Dim colPhoneNumbers As New ArrayList
        Dim strMessage As String = ""
        Dim bItself As Boolean = False

        Dim oCommunication As AllCommunications.clsCommunication = Communications.GetSelected
        ' Recipients come from the SMS grid rows whose cell 5 is True, read from cell 3, when the
        ' communication has a grid. Otherwise they come from the semicolon-separated To text.
        If oCommunication.SMSGrid IsNot Nothing Then
            For Each oRow As DataGridViewRow In oCommunication.SMSGrid.Rows
                If oRow.Cells(5).Value = True Then
                    arrQueryOptions.Add(oRow.Cells(3).Value.ToString)
                End If
            Next
            ' With no checked rows, Join gives "" and Split gives one empty element. That element
            ' is skipped by the length test, so the "no recipient" message appears.
            strarray = Join(arrQueryOptions.ToArray, ";").Split(CType(";", Char()))
        Else
            strarray = PhoneRichtTextTo.Text.Split(CType(";", Char()))
        End If

        Try
            For i As Integer = 0 To UBound(strarray, 1)
                Dim szNumber As String = strarray(i).Trim
                If szNumber.Length > 0 Then
                    If clsGeneral.getAddresstype(szNumber) = clsGeneral.enumAddressType.Phonenumber Then
                        newphonebookrecord = New SolvoLio.AllPhoneBooks.strucPhonebookData
                        newphonebookrecord.Number = szNumber
                    Else
                        Books._Search(szNumber, True, False, SolvoLio.AllPhoneBooks.enumAnalysis.NameNumber, newbookitem, "", False)
                        Select Case newbookitem.Data.Count
                            Case 0
                                ' A single unresolved name abandons the entire send, including
                                ' recipients that were already resolved, and no message is shown.
                                Exit Sub
                            Case 1
                                newphonebookrecord = New SolvoLio.AllPhoneBooks.strucPhonebookData
                                ' Data is read at index 1 for the single hit, so it is indexed
                                ' from 1 here.
                                newphonebookrecord = CType(newbookitem.Data(1), SolvoLio.AllPhoneBooks.strucPhonebookData)
                            Case Else
                                ' With two or more hits, the number of the unique phonebook
                                ' string is taken, as the SMS send does; without one the name is
                                ' skipped.
                                newphonebookrecord = Books.UniqueStringFrom(szNumber)
                        End Select
                    End If


                    ' A record without a server is taken to be on the configured own server, in
                    ' upper case.
                    If newphonebookrecord.Server = "" Then
                        newphonebookrecord.Server = SettingsBS.servernamevar.ToUpper
                    End If

                    If newphonebookrecord.Number.Length > 0 Then
                        ' The number must match the own device and the server must match the own
                        ' server, ignoring case. When both match, the sender is already in the
                        ' list and is not appended again below.
                        If newphonebookrecord.Number = SettingsBS.devicevar And newphonebookrecord.Server.ToUpper = SettingsBS.servernamevar.ToUpper Then
                            bItself = True
                        End If
                        ' For example, number "201" on server "srv1" becomes "201$$SRV1".
                        colPhoneNumbers.Add(newphonebookrecord.Number & "$$" & newphonebookrecord.Server.ToUpper)
                    End If
                End If
            Next

            If colPhoneNumbers.Count = 0 Then
                MsgBox(arrRes(SettingsBS.resvar, 1415))
                Exit Sub
            End If

            If Not bItself Then
                ' Unless already present, the sender's own device is appended last, so the sender
                ' also receives the message.
                colPhoneNumbers.Add(SettingsBS.devicevar & "$$" & SettingsBS.servernamevar)
            End If

            ' For example, entries "201$$SRV1" and "202$$SRV1" are joined into
            ' "201$$SRV1||202$$SRV1".
            strMessage = Join(colPhoneNumbers.ToArray, "||")

        Catch
            ' Without its whole recipient list the message isn't sent.
            Exit Sub
        End Try

        Try
            ' Empty plain text is refused before any size check or send.
            If PhoneInstantMessage.RTFMessageSend.Text.Length = 0 Then
                MsgBox(arrRes(SettingsBS.resvar, 1416))
                Exit Sub
            End If
            ' The limit is checked against the length of the RTF markup, not the visible text.
            ' Resource text 1417 gets the limit in place of xx1 and the actual length in place of
            ' xx2.
            If PhoneInstantMessage.RTFMessageSend.Rtf.Length > SettingsBS.IMMaxSize Then
                Dim series As String = arrRes(SettingsBS.resvar, 1417)
                MsgBox(series.Replace("xx1", CStr(SettingsBS.IMMaxSize)).Replace("xx2", CStr(PhoneInstantMessage.RTFMessageSend.Rtf.Length)))
                Exit Sub
            End If

            Try
                Cursor.Current = Cursors.WaitCursor
                ' The fields are command, response key, own device, own server, an empty field,
                ' the recipient list, and the prepared RTF, terminated by a carriage return.
                oTCPConnection.SocketClient.Send("SENDINSTANTMESSAGE," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & ",," & strMessage & "," & clsGeneral.prepareToSend(PhoneInstantMessage.RTFMessageSend.Rtf) & vbCr)
            Catch
                Try
                    Cursor.Current = Cursors.Default
                    ' Only the part of resource text 58 before its "xx1" placeholder is shown when
                    ' the send throws.
                    Dim szsplit As String() = Split(arrRes(SettingsBS.resvar, 58), "xx1")
                    MsgBox(szsplit(0).Trim)
                Catch : End Try
            End Try

            ' The cursor is reset here after a successful send; the failure path resets it itself.
            Cursor.Current = Cursors.Default

        Catch : End Try

    End Sub

    Private Sub PhoneControlToolStrip_DeleteIM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_DeleteIM.Click
        Try
            PhoneInstantMessage.RTFMessage.Text = ""
            write_instantmessage("XXX")
        Catch : End Try
    End Sub
    Private Sub PanelR_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelR.Resize
        Try
            ' The video window is redrawn on resize only when it exists, is visible and is hosted
            ' in PanelR.
            If Not VideoWindow Is Nothing Then
                If VideoWindow.Visible Then
                    If VideoWindow.Parent Is PanelR Then
                        VideoWindow.Refresh()
                    End If
                End If
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' The anchor point is the status strip's top edge at the X of the volume-up item. The popup is
    ''' placed WindowsHeight above it and 27 pixels to its left. For strip Top 500 and WindowsHeight
    ''' 120, Top becomes 380.
    ''' </summary>
    Private Sub StatusVolumeUp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusVolumeUp.MouseMove
        Dim p As New Point
        Try
            Select Case protocolvar
                Case enumProtocol.SIP, enumProtocol.SCCPInclwiretap
                Case Else
                    Exit Sub
            End Select
            p = New Point(StatusStrip1.Left + StatusVolumeUp.Bounds.X, StatusStrip1.Top + 0)
            Try
            Catch : End Try
            Try
                ' The popup is created only once, as a non-top-level child of MainWindow, and
                ' later hovers reuse it.
                If VolumeControlWindow Is Nothing Then
                    VolumeControlWindow = New VolumeControlForm
                    VolumeControlWindow.TopLevel = False
                    VolumeControlWindow.Parent = MainWindow
                    VolumeControlWindow.Opacity = 1
                    roundOffLabel(VolumeControlWindow)
                End If

                ' BlockClose is set True on every hover. The outer Catch clears it, but each later
                ' step has its own Try, so only a failure up to the anchor computation reaches
                ' that Catch.
                VolumeControlWindow.BlockClose = True
                VolumeControlWindow.Height = VolumeControlWindow.WindowsHeight
                VolumeControlWindow.VolumeTrackBar.Height = VolumeControlWindow.WindowsHeight
                VolumeControlWindow.VolumeTrackBar.BackColor = GUIColorToolbar
                VolumeControlWindow.TopMost = True
                VolumeControlWindow.BringToFront()
                VolumeControlWindow.Visible = True
                VolumeControlWindow.Parent = MainWindow
                VolumeControlWindow.Top = p.Y - VolumeControlWindow.WindowsHeight
                VolumeControlWindow.Left = p.X - 27

                VolumeControlWindow.Invalidate()
            Catch : End Try
            Try
                VolumeControlWindow.InitializeTrackerValue()
                VolumeControlWindow.Visible = True
            Catch : End Try
            Try
                ' The track bar stays disabled unless goSIP.SIPWindow.DM is set. An exception
                ' while checking this leaves it disabled and ends the handler.
                VolumeControlWindow.VolumeTrackBar.Enabled = False
                Select Case protocolvar
                    Case enumProtocol.SIP, enumProtocol.SCCPInclwiretap
                        Try
                            If Not goSIP.SIPWindow.DM Is Nothing Then
                                VolumeControlWindow.VolumeTrackBar.Enabled = True
                            End If

                        Catch : Exit Sub
                        End Try
                    Case Else
                        Exit Sub
                End Select
            Catch ex As Exception
            End Try

        Catch
            Try
                VolumeControlWindow.BlockClose = False
            Catch : End Try
        End Try
    End Sub
    Private Sub StatusVolumeDown_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusVolumeDown.MouseMove
        ' Hovering volume-down opens the same popup at the volume-up position.
        Me.StatusVolumeUp_MouseMove(sender, e)
    End Sub

    Private Sub StatusMute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusMute.Click
        Try
            ' The check mark is flipped before muting, so Checked is the new state. The microphone
            ' is muted with 1 and unmuted with 0, and for other protocols only the mark changes.
            StatusMute.Checked = Not StatusMute.Checked
            Select Case protocolvar
                Case enumProtocol.SIP, enumProtocol.SCCPInclwiretap
                    If StatusMute.Checked Then
                        goSIP.SIPWindow.SIP.muteMicrophone(1)
                    Else
                        goSIP.SIPWindow.SIP.muteMicrophone(0)
                    End If

            End Select

        Catch : End Try
    End Sub
    Private Sub StatusMute_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusMute.VisibleChanged
        Try
            ' Both separators follow the mute button's visibility, so none is left without its
            ' button.
            StatusMuteSeparator1.Visible = StatusMute.Visible
            StatusMuteSeparator2.Visible = StatusMute.Visible
        Catch : End Try
    End Sub

    Sub TreeViewCopy(ByVal TV As TreeView)
        Dim szGroup As String
        For Each Tn As System.Windows.Forms.TreeNode In TV.Nodes
            szGroup = Tn.Text

        Next Tn
    End Sub

    Private Sub View_IntegratePowerDialer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles View_IntegratePowerDialer.Click
        Try
            ' The menu check drives three things together: the saved setting, the panel's
            ' visibility and the splitter height.
            View_IntegratePowerDialer.Checked = Not View_IntegratePowerDialer.Checked
            SettingsBS.PowerDialer = View_IntegratePowerDialer.Checked
            PowerDialerPanel.Visible = View_IntegratePowerDialer.Checked
            If View_IntegratePowerDialer.Checked Then
                ' A MaximumSize of (0,0) lifts any height limit, so the saved height can be
                ' applied in full.
                MainWindow.PanelM2.MaximumSize = New Size(0, 0)

                ' A saved height below 3 pixels is replaced by 200 and stored back. For example, 0
                ' becomes 200, while 150 is kept.
                If SettingsBS.PowerDialerSplitterBar < 3 Then
                    SettingsBS.PowerDialerSplitterBar = 200
                End If

                MainWindow.PanelM2.Height = SettingsBS.PowerDialerSplitterBar
            Else
                ' Hiding sets the height to 0 but does not overwrite the saved
                ' PowerDialerSplitterBar, so showing the panel again restores it.
                MainWindow.PanelM2.Height = 0


            End If
        Catch : End Try

    End Sub

    Private Sub PowerDialerGridView_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PowerDialerGridView.CellClick
        Try
            Select Case e.ColumnIndex
                ' Clicking the position, position picture or phone cell moves the single "RECORD"
                ' marker to that row. The picture is first cleared from every row. A header click
                ' has a row index of -1, so it throws and is ignored.
                Case enumPDColumn.POSITION, enumPDColumn.POSITIONPIC, enumPDColumn.PHONE
                    For Each oRecord As DataGridViewRow In PowerDialerGridView.Rows
                        oRecord.Cells(CInt(enumPDColumn.POSITIONPIC)).Value = Nothing
                    Next

                    PowerDialerGridView.Rows(e.RowIndex).Cells(CInt(enumPDColumn.POSITIONPIC)).Value = ImageListGeneral16.Images("RECORD")
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PowerDialerGridView_CellContentDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PowerDialerGridView.CellContentDoubleClick
    End Sub

    Private Sub PowerDialerGridView_CellMouseEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PowerDialerGridView.CellMouseEnter
        Try
            Select Case e.ColumnIndex
                ' The hand cursor over the NOTE column is undone by the matching CellMouseLeave
                ' handler.
                Case enumPDColumn.NOTE
                    Me.Cursor = Cursors.Hand
            End Select
        Catch : End Try

    End Sub

    Private Sub PowerDialerGridView_CellMouseLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PowerDialerGridView.CellMouseLeave
        Try
            Select Case e.ColumnIndex
                Case enumPDColumn.NOTE
                    Me.Cursor = Cursors.Default
            End Select
        Catch : End Try

    End Sub

    Private Sub PowerDialerGridView_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PowerDialerGridView.CellValueChanged
        Try
            ' Writing STATEPIC raises CellValueChanged again, but for the STATEPIC column, which
            ' matches no Case, so the handler does not recurse.
            Select Case e.ColumnIndex
                Case enumPDColumn.STATE
                    ' Column STATEPIC shows the picture for the state in column STATE and is refreshed
                    ' whenever that state changes.
                    PowerDialerGridView.Rows(e.RowIndex).Cells(CInt(enumPDColumn.STATEPIC)).Value = getPDPicKey(getPDStateValue(PowerDialerGridView.Rows(e.RowIndex).Cells(CInt(enumPDColumn.STATE)).Value))
                    ' Selecting the NAME cell moves the grid selection to the row whose state just
                    ' changed.
                    PowerDialerGridView.Rows(e.RowIndex).Cells(CInt(enumPDColumn.NAME)).Selected = True

            End Select
        Catch : End Try

    End Sub

    Private Sub PowerDialerToolStrip_Start_Click(sender As System.Object, e As System.EventArgs) Handles PowerDialerToolStrip_Start.Click
        ' A forced connect is tried once. If the connection is still incomplete afterwards,
        ' dialing is not started.
        If Not ConnectInfo.AllConnected Then
            InitializeCommunications(MainForm.enumConnectCommand.CONNECT_FORCED)
        End If
        If Not ConnectInfo.AllConnected Then
            Exit Sub
        End If
        ' In automatic mode, the Checked values taken from the Stop and Start button tags are set
        ' to False and True, and both buttons are invalidated so they repaint. In manual mode
        ' PowerDialerTimerStop is called instead.
        If SettingsBS.PowerDialerAutomatic Then
            Try
                Dim oTag As strucButtonTag = MainWindow.PowerDialerToolStrip_Stop.Tag
                oTag.Checked = False
                MainWindow.PowerDialerToolStrip_Stop.Invalidate()
            Catch : End Try

            Try
                Dim oTag As strucButtonTag = MainWindow.PowerDialerToolStrip_Start.Tag
                oTag.Checked = True
                MainWindow.PowerDialerToolStrip_Start.Invalidate()
            Catch : End Try
        Else
            PowerDialerTimerStop()
        End If
        ' The stopped flag is cleared before PowerDialerDial runs, in both modes.
        PowerDialerIsStopped = False
        PowerDialerDial()
    End Sub

End Class
