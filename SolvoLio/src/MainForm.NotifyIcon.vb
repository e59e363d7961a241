' Reacts to clicks on the tray icon's balloon tip and icon. A balloon click restores the form and
' reads the clsBalloonInfo kept in NotifyIconMain.Tag; its ID picks the target. -10 opens the
' instant-message composer for the sender, -20 shows the main window, and any other ID opens the
' journal on the matching entry. A left mouse-down on the icon toggles the window through
' MainWindow_Visible.
Imports System.Windows.Forms
Imports System.IO.File
Imports Microsoft.Office.Interop
Imports SolvoLio.modPhoneNumbers
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Web.HttpServerUtility
Imports DirectX.Capture
Imports Usb.Events
Imports Usb.Devices
Imports System.ComponentModel
Imports Usb.Core
Imports System.Drawing.Drawing2D
Imports System.Management
Imports SAPI51Samples
Imports System.Speech.Recognition
Imports System.Globalization.CultureInfo
Imports System.Speech.Synthesis
Imports Microsoft.Speech.Synthesis
Imports Microsoft.Speech.Recognition
Imports SpeechLib
Imports Microsoft.Win32.TaskScheduler
Imports mshtml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    Private Sub NotifyIconMain_BalloonTipClicked(sender As Object, e As EventArgs) Handles NotifyIconMain.BalloonTipClicked

        'Open the form and navigate to the requested function
        Try
            If Not Me.Visible Then Me.Visible = True

            If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Dim BalloonInfo As clsBalloonInfo
            ' The Tag must already hold the clsBalloonInfo of the balloon being shown, so whatever
            ' code raises a balloon has to set it first.
            BalloonInfo = NotifyIconMain.Tag


            ' Negative IDs are reserved action codes. Any other value is taken as a journal
            ' entry's Prev_ID.
            Select Case CInt(BalloonInfo.ID)
                Case -10        'A voice note has been sent. Position the cursor at the end of the message
                    ' If the composer is already open on the instant-message choice, the recipient
                    ' is filled only when empty, so an address the user typed is kept. Otherwise
                    ' it is replaced.
                    If MainWindow.Visible AndAlso PhoneNewCombo.Text = PhoneNewComboSelections(3) Then
                        If PhoneRichtTextTo.Text.Length = 0 Then PhoneRichtTextTo.Text = BalloonInfo.UniqueName
                    Else
                        PhoneRichtTextTo.Text = BalloonInfo.UniqueName
                    End If

                    ' The new-communication view is opened before the combo is switched to instant
                    ' message.
                    ToolStripSplitButtonCommunicationNew.PerformButtonClick()
                    PhoneNewCombo.Text = PhoneNewComboSelections(3)
                    ' The caret is moved to the end of the text before scrolling, so the latest
                    ' message is what comes into view.
                    PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength


                    PhoneInstantMessage.RTFMessage.ScrollToCaret()


                    PhoneInstantMessage.RTFMessageSend.Focus()


                Case -20
                    'Open the main window by calling MainWindow_Visible
                    MainWindow_Visible(True)

                Case Else
                    'Open journal
                    'Search for the note
                    ToolStripSplitButtonJournalFixed.PerformButtonClick()

                    ' Only rows whose Prev_ID equals the balloon ID stay selected. If several
                    ' match, the last one is scrolled to the top.
                    For Each row As DataGridViewRow In JournalGridView.Rows
                        Dim MyTag As clsJournalTag = row.Tag
                        Dim JournalData As clsJournalData = MyTag.JournalData
                        If JournalData.Prev_ID = BalloonInfo.ID Then
                            row.Selected = True
                            JournalGridView.FirstDisplayedScrollingRowIndex = row.Index
                        Else
                            row.Selected = False
                        End If
                    Next

            End Select


        Catch
        End Try
    End Sub

    Private Sub NotifyIconMain_MouseDown(sender As Object, e As MouseEventArgs) Handles NotifyIconMain.MouseDown
        Try
            ' Toggles the window: a hidden form is shown and a visible one is hidden.
            If e.Button = MouseButtons.Left Then MainWindow_Visible(Not Me.Visible)

        Catch
        End Try
    End Sub
    Public WithEvents Jabra As SolvoLio.JabraForm
    Public WithEvents SpeechListBox1 As SpeechListBox
End Class
