' Handles main-form events for a toolbar split button, a correlation timer and the journal grid,
' and most handlers swallow any exception. The split button keeps a pressed flag and the last
' mouse position in its Tag, which the button's painting can read. The timer compares the alerting
' state of the two correlation lists in modApplication and answers the current call after a
' mismatch lasts long enough. The journal handlers toggle the sort direction saved in SettingsBS,
' re-stripe rows after sorting, turn two quick left presses into a dial or fax-show action, and
' map Delete and Escape keys.
#Region "References"
Imports AllCommunications
Imports AllCommunications.clsCommunication
Imports System.math
Imports CustomPanel.CustomPanel
Imports System.Drawing.Text
Imports System.media
Imports Microsoft.Win32
#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#Region "GUI"

#End Region
#End Region
#Region "Search History Menu"

    Private Sub ToolStripSplitButtonSearchFixed_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonSearchFixed.DropDownOpening
        ' The sender is late-bound, so Owner and Bounds are resolved at run time. The menu opens
        ' at the button's left edge and at the button's height, which places it just below a
        ' button at the top of its strip.
        Me.ContextMenuSearch.Show(sender.owner, sender.bounds.left, sender.bounds.height)
    End Sub
    Private Sub ToolStripSplitButtonSearchFixed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonSearchFixed.MouseDown
        Try
            ' If the Tag is Nothing or has no Checked member, the late-bound call throws and the
            ' press is ignored.
            sender.tag.Checked = True
        Catch
        End Try
    End Sub
    Private Sub ToolStripSplitButtonSearchFixed_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonSearchFixed.MouseLeave
        Try
            Dim tTag As strucButtonTag = sender.tag
            If tTag Is Nothing Then tTag = New strucButtonTag
            ' Clearing the position lets painting tell that the pointer has left the button.
            tTag.MousePosition = Nothing
            sender.tag = tTag
        Catch
        End Try
    End Sub
    Private Sub ToolStripSplitButtonSearchFixed_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonSearchFixed.MouseMove
        Try
            Dim tTag As strucButtonTag = sender.tag
            If tTag Is Nothing Then tTag = New strucButtonTag
            tTag.MousePosition = e.Location
            sender.tag = tTag
            ' Forces a repaint so the newly stored position is drawn at once.
            sender.Invalidate()
        Catch
        End Try
    End Sub
    Private Sub ToolStripSplitButtonSearchFixed_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripSplitButtonSearchFixed.MouseUp
        Try
            sender.tag.Checked = False
        Catch
        End Try
    End Sub
#End Region
#Region "Correlation Timer"
    Private Sub CorrelationTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles CorrelationTimer.Tick
        Dim goTAPI_ITCallInfo As TAPI3Lib.ITBasicCallControl
        Dim alerting_was = False
        Dim alerting_is = False
        Dim w As clsCommunication = Nothing
        Dim tsapiPos As Integer
        Dim TAPIPos As Integer
        Dim v As clsCommunication = Nothing

        Try

            ' The lists are indexed from 1 to Count and scanned from the end. The GoTo leaves the
            ' loop at the first alerting entry.
            For TAPIPos = modApplication.Comm_TAPI_Correlation.Count To 1 Step -1
                v = modApplication.Comm_TAPI_Correlation(TAPIPos)
                If v.CallData.ConnectionState = enumConnectionState.Alerting Then
                    alerting_was = True
                    GoTo ende
                End If

            Next TAPIPos
ende:

            If alerting_was Then
                ' The second list is checked only when the first list has an alerting call, so
                ' alerting_is stays False otherwise.
                For tsapiPos = modApplication.Comm_TSAPI_Correlation.Count To 1 Step -1
                    w = modApplication.Comm_TSAPI_Correlation(tsapiPos)
                    If w.CallData.ConnectionState = enumConnectionState.Alerting Then
                        alerting_is = True
                        GoTo ende2
                    End If
                Next tsapiPos
            End If
ende2:

            If alerting_was And alerting_is Then
                modApplication.Comm_TAPI_Correlation.Clear()
                modApplication.Comm_TSAPI_Correlation.Clear()
                modApplication.AlertingAvailableCounter = 0
            End If

            If Not alerting_was And Not alerting_is Then
                modApplication.Comm_TAPI_Correlation.Clear()
                modApplication.Comm_TSAPI_Correlation.Clear()
                modApplication.AlertingAvailableCounter = 0
            End If

            ' Only the case "first list alerting, second not" counts up, so the counter measures
            ' consecutive mismatched ticks.
            If alerting_was And Not alerting_is Then
                modApplication.AlertingAvailableCounter = modApplication.AlertingAvailableCounter + 1
            Else
                modApplication.AlertingAvailableCounter = 0
            End If

            ' The counter passes 4 only on the fifth mismatched tick in a row (1, 2, 3, 4, 5).
            ' Then both lists are cleared and the call is answered.
            If modApplication.AlertingAvailableCounter > 4 Then
                modApplication.Comm_TAPI_Correlation.Clear()
                modApplication.Comm_TSAPI_Correlation.Clear()
                modApplication.AlertingAvailableCounter = 0

                Try
                    goTAPI_ITCallInfo = goTAPI.gobjITCallInfo

                    ' If there is no call object or Answer fails, the error is swallowed and the
                    ' reference is still released.
                    goTAPI_ITCallInfo.Answer()

                    goTAPI_ITCallInfo = Nothing
                Catch
                    goTAPI_ITCallInfo = Nothing
                End Try
            End If

        Catch

        End Try

    End Sub
#End Region
#Region "Journal"
    Private Sub JournalGridView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles JournalGridView.ColumnHeaderMouseClick
        Try
            ' The clicked display column is first passed through JournalGetSortedColumnReal.
            ' Journal_SortNow receives both that result and the original display index.
            Dim col As Integer = JournalGetSortedColumnReal(e.ColumnIndex)
            Dim sort As Integer

            ' The stored direction is inverted, so a saved 1 (ascending) requests 0, and anything
            ' else requests 1.
            If SettingsBS.journalsortascendingvar = 1 Then
                sort = 0
            Else
                sort = 1
            End If

            Journal_SortNow(col, sort, e.ColumnIndex)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub JournalGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles JournalGridView.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    ' Runs the context menu's Opening handler before clicking its delete item, the
                    ' same order as when the menu is opened with the mouse.
                    Call MainWindow.ContextMenuStripJournal_Opening(Nothing, Nothing)
                    PerformItemClick(CMS_Journal_Delete)

                Case Keys.Escape
                    For Each row As DataGridViewRow In JournalGridView.Rows
                        row.Selected = False
                    Next
            End Select
        Catch
        End Try

    End Sub
    Private Sub JournalGridView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles JournalGridView.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Try
                    ' A left press while the flag is set counts as the second press of a
                    ' double-click. The first press sets the flag and starts a 300 ms timer.
                    If DoubleClickJournalFlag Then
                        DoubleClickJournalFlag = False
                        DoubleClickDetectionJournalTimer.Stop()
                        Try
                            ' With no selected row, SelectedRows(0) throws and the double-click
                            ' does nothing.
                            Dim tag = CType(JournalGridView.SelectedRows(0).Tag, clsJournalTag)
                            Select Case tag.JournalData.TypRough
                                Case enumJournalTypRough.Fax
                                    ' The fax item is enabled first because it is clicked
                                    ' directly, without the menu's normal opening.
                                    CMS_Journal_FaxShow.Enabled = True
                                    PerformItemClick(CMS_Journal_FaxShow)
                                Case Else
                                    PerformItemClick(CMS_Journal_Dial)
                            End Select
                        Catch
                        End Try
                    Else
                        DoubleClickJournalFlag = True
                        DoubleClickDetectionJournalTimer.Interval = 300
                        DoubleClickDetectionJournalTimer.Enabled = True
                        DoubleClickDetectionJournalTimer.Start()
                    End If
                Catch
                End Try
        End Select

    End Sub
    Private Sub JournalGridView_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalGridView.MouseEnter
        Try

        Catch
        End Try

    End Sub
    Private Sub JournalGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles JournalGridView.Sorted
        Try
            ' Sorting moves rows, so the stripes are reapplied by the new position: even rows get
            ' GUIColorList1 and odd rows get GUIColorList2.
            For i As Integer = 0 To JournalGridView.RowCount - 1

                If i Mod 2 = 0 Then
                    JournalGridView.Rows(i).DefaultCellStyle.BackColor = GUIColorList1
                Else
                    JournalGridView.Rows(i).DefaultCellStyle.BackColor = GUIColorList2
                End If

            Next

        Catch
        End Try

        Try
            If JournalGridView.SortOrder = SortOrder.Ascending Then
                SettingsBS.journalsortascendingvar = 1
            Else
                SettingsBS.journalsortascendingvar = 0
            End If
            SettingsBS.journalcolsortvar = JournalGridView.SortedColumn.Index
        Catch
        End Try

    End Sub
#End Region

End Class
