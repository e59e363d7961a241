Imports Microsoft.VisualBasic.FileSystem
Imports System.IO
Public Class TraceForm

#Region "Attributes"


    ''' <summary>
    ''' Shared log writer. Delete and clear-settings close it and set it to Nothing; nothing in this
    ''' class reopens it.
    ''' </summary>
    Public oStreamWriter As StreamWriter

#End Region

#Region "Delegates"

#End Region

#Region "Methods"

    Public Sub ScrollBottom()
        Try
            ' Top index is the item count minus the number of rows that fit. Example: 100 items,
            ' height 200, item height 16 gives 100 - 12.5 = 87.5, which CInt rounds to even, 88.
            ' Any failure is swallowed and the scroll position stays as it was.
            Dim itop As Integer = CInt(lstTrace.Items.Count - lstTrace.Bounds.Height / lstTrace.GetItemHeight(0))
            lstTrace.TopIndex = itop
        Catch

        End Try

    End Sub

    Public Function GetTraceFileSize() As String
        Dim lFileSize As Long = 0
        Dim sngFileSize As Single = 0

        Try
            ' FileLen returns bytes, and dividing by 1024^2 gives MB rounded to two places. For
            ' example, 3,670,016 bytes gives "3.5 MB". A missing file lands in the Catch, so the
            ' result is "0 MB".
            lFileSize = FileLen(appPathData & "SolvoLioLog.txt")
            sngFileSize = CSng(Math.Round(lFileSize / 1024 ^ 2, 2))
        Catch

        End Try

        Return CStr(sngFileSize) & " MB"

    End Function

#End Region

#Region "Properties"

#End Region

#Region "Events"

    Private Sub cmdClearTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearTrace.Click
        Try
            lstTrace.Items.Clear()
        Catch
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub TraceForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ScrollBottom()
    End Sub

    Private Sub TraceForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close goes ahead only for a Windows shutdown or Application.Exit. Every other close,
        ' including Escape and cmdClose, is cancelled and the form is hidden, so it and its list
        ' contents survive to be shown again.
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        Try
            e.Cancel = True
            Me.Hide()
        Catch
        End Try

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim selecteditem As String
        Dim selecteditemtext As String
        Dim alSelected As New ArrayList

        Try
            ' Each selected item is taken as a String. Clipboard.SetText throws on an empty
            ' string, so with nothing selected the Catch swallows the error and the clipboard is
            ' left unchanged.
            For Each selecteditem In lstTrace.SelectedItems
                alSelected.Add(selecteditem)
            Next

            selecteditemtext = Join(alSelected.ToArray, vbNewLine)

            Clipboard.SetText(selecteditemtext)
        Catch

        End Try
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        Dim index As Integer

        Try
            ' Selecting every index one by one works only when the list box allows multiple
            ' selection; any error is swallowed.
            For index = 0 To lstTrace.Items.Count - 1
                lstTrace.SetSelected(index, True)
            Next
        Catch

        End Try

    End Sub

    Private Sub chkTraceFile_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkTraceFile.MouseUp
        Try
            ' write_ini runs only while the form is visible. Otherwise the change stays in
            ' SettingsBS alone.
            SettingsBS.TraceOn = chkTraceFile.Checked
            If Me.Visible Then write_ini(False)
        Catch

        End Try
    End Sub

    Private Sub TraceForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Close()
                Case Keys.F6
                    ' Hidden shortcut, Ctrl+Alt+Shift+F6. Any existing Window2 is closed, disposed
                    ' and set to Nothing. Each step has its own Try, so a failure in one step
                    ' still lets the reference be cleared before a fresh Form2 is created and
                    ' shown.
                    If e.Alt = True And e.Shift = True And e.Control = True Then
                        Try
                            If Window2 Is Nothing Then
                            Else
                                Window2.Close()
                                Window2.Dispose()
                            End If
                        Catch
                        End Try
                        Try
                            If Window2 Is Nothing Then
                            Else
                                Window2.Dispose()
                                Window2 = Nothing
                            End If
                        Catch
                        End Try
                        If Window2 Is Nothing Then Window2 = New Form2
                        Window2.Visible = True
                        Window2.WindowState = FormWindowState.Normal
                        Window2.Show()
                    End If
            End Select
        Catch
        End Try

    End Sub

	Private Sub TraceForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			' Uses MainForm's renderer for the context menu; if the form has no context menu, the
			' error is ignored.
			Me.ContextMenuStrip.Renderer = New MainForm.myRenderer2
		Catch
		End Try
		Try
			' Setting chkTimes.Checked here raises chkTimes_CheckedChanged, which writes the same
			' value back to SettingsBS.
			chkTraceFile.Checked = SettingsBS.TraceOn
			chkTimes.Checked = SettingsBS.TraceTimes
			txtTraceScroll.Text = CStr(SettingsBS.TraceScrollLines)
		Catch
		End Try

	End Sub

    Private Sub txtTraceScroll_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTraceScroll.KeyUp
        Try
            ' Val reads the leading number and CInt rounds it to even. "25abc" gives 25, "abc"
            ' gives 0 and "12.5" gives 12.
            SettingsBS.TraceScrollLines = CInt(Val(txtTraceScroll.Text))
            If Me.Visible Then write_ini(False)
        Catch

        End Try
    End Sub

    Private Sub TracePanel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TracePanel1.Paint
        Try
            Dim boxFill As New Pen(GUIColor2)
            Dim boxBorder As New Pen(GUIColorBorder2)
            Dim yPos As Integer

            yPos = cmdClose.Top - 8
            boxFill.Dispose()
            boxBorder.Dispose()

        Catch

        End Try
    End Sub

    Private Sub cmdOpenTraceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenTraceFile.Click
        Try
            ' Opens the trace file in Notepad; launch errors are swallowed.
            Shell("notepad " & appPathData & "SolvoLioLog.txt", AppWinStyle.NormalFocus)
        Catch

        End Try
    End Sub

    Private Sub FileSize_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSize_Timer.Tick
        Try
            ' Refreshes the size label on every timer tick.
            lblFileSize.Text = GetTraceFileSize()
        Catch

        End Try
    End Sub

    Private Sub cmdDeleteTraceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteTraceFile.Click
        Try
            If MsgBox("Do you want to delete the trace file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    ' The writer is closed first so its handle on the file is released before the
                    ' delete. File.Create returns an open stream, which is disposed at once, so an
                    ' empty log file exists and nothing holds it open.
                    oStreamWriter.Close()
                    oStreamWriter.Dispose()
                Catch

                End Try

                oStreamWriter = Nothing
                File.Delete(appPathData & "SolvoLioLog.txt")
                File.Create(appPathData & "SolvoLioLog.txt").Dispose()

            End If
        Catch

        End Try
    End Sub

    Private Sub cmdGarbageCollect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGarbageCollect.Click
        Try
            ' DateAndTime.Timer counts seconds since midnight, and the difference gives the
            ' elapsed time of the collection. GetTotalMemory(False) reads the heap size without
            ' forcing a collection of its own.
            Dim dblTime As Double = DateAndTime.Timer

            log_add("SYSTEM", "Memory before Collecting: " & GC.GetTotalMemory(False))

            GC.Collect()
            GC.WaitForPendingFinalizers()

            log_add("SYSTEM", "Memory after Collecting: " & GC.GetTotalMemory(False))

            log_add("SYSTEM", "Collection lastet: " & CStr(DateAndTime.Timer - dblTime) & " sec")
        Catch ex As Exception

            log_add("SYSTEM", "Error while Collecting " & ex.Message)

        End Try

    End Sub

    Private Sub txtTraceScroll_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTraceScroll.TextChanged

    End Sub

    Private Sub chkTimes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTimes.CheckedChanged
        Try
            SettingsBS.TraceTimes = chkTimes.Checked
            If Me.Visible Then write_ini(False)
        Catch

        End Try

    End Sub

    Private Sub cmdClearSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearSettings.Click
        Try
            ' The command is comma separated and ends with a carriage return. If Send throws, for
            ' example when oTCPConnection is Nothing, the outer Catch shows the message and the
            ' application keeps running.
            oTCPConnection.SocketClient.Send("SETTINGSDATA," & strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & ",DELETE" & Chr(13))
            Cursor.Current = Cursors.WaitCursor
            WaitEvents(1000)

            Try
                Try
                    ' Teardown. Each step sits in its own Try, so one failure does not stop the
                    ' steps after it.
                    MainWindow.OutlookAddressListBackGroundWorker.CancelAsync()
                Catch

                End Try
                Try
                    MainWindow.OutlookCalendarVisibilityBackGroundWorker.CancelAsync()
                Catch

                End Try
                Try
                    ConnectionInfoWindow.Dispose()
                Catch
                End Try
                Try
                    MainWindow.InitializeCommunications((MainForm.enumConnectCommand.DISCONNECT_FORCED))

                    Dim dblTime As Double = DateAndTime.Timer
                    'sit it out

                    Do While DateAndTime.Timer - dblTime < 0.1
                        ' Pumps messages for about 0.1 s after the forced disconnect. Sleep(10)
                        ' keeps the loop from spinning the CPU.
                        Application.DoEvents()
                        Threading.Thread.Sleep(10)
                    Loop
                Catch

                End Try

                Try
                    If Not (goSIP Is Nothing) Then
                        ' SIP is unregistered before shutdown and the global is cleared
                        ' afterwards.
                        goSIP.Unregister()
                        goSIP.Shutdown()
                        goSIP = Nothing
                    End If
                Catch

                End Try
                Try
                    If Not (VideoWindow Is Nothing) Then VideoWindow.Dispose()
                Catch

                End Try

                OutlookDisconnectAll()
                Try
                    oStreamWriter.Close()
                    oStreamWriter = Nothing
                Catch
                End Try
                Try
                    ' isFinalizing is set before Dispose is called on the TCP connection.
                    oTCPConnection.isFinalizing = True
                    oTCPConnection.Dispose()
                Catch
                End Try
                Try
                    oTCPConnection = Nothing
                Catch
                End Try
                Try
                    System.Threading.Thread.Sleep(1000)
                Catch
                End Try
                Try
                    ' The tray icon's image is cleared before the NotifyIcon is disposed.
                    MainWindow.NotifyIconMain.Icon = Nothing
                    MainWindow.NotifyIconMain.Dispose()
                Catch
                End Try
                Try
                Catch
                End Try
                Try
                    BuddyWindow.Close()
                    BuddyWindow.Dispose()
                Catch

                End Try
                Try
                    If SettingsBS.VideoShowMirrorvar Then VideoMirrorStop()
                Catch

                End Try
                WaitEvents(300)

                ' After the cursor is restored, the End that follows ends the process at once,
                ' even when some teardown steps failed.
                Cursor.Current = Cursors.Default
            Catch

            End Try
            End
        Catch
            ' Reached only when the send, or a step before the inner teardown block, throws; in
            ' that case the process does not end.
            MsgBox("No connection to RemoteAgent Server. Therefore the setting for this device were not deleted on the RemoteAgent Server.")

        End Try
    End Sub

#End Region

End Class
