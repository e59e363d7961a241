''' <summary>
''' Shows a pop-up volume slider above the main window's status strip, where it adjusts either the
''' speaker or the microphone level. The choice comes from matching the status volume selector's tag
''' against its first two drop-down items. InitializeTrackerValue loads the current level, and each
''' scroll pushes the new value through goSIP.VolumeSetDirect. The mouse handlers and the close
''' timer share the BlockClose flag: entering or moving over the slider sets it and restores full
''' size. Leaving the slider or calling CloseWindow clears the flag and starts a shrink-and-hide
''' animation, which stops and restores the form if the flag is set again.
''' </summary>
Public Class VolumeControlForm
    ''' <summary>
    ''' The shrink loop polls this on every step, so setting it mid-animation cancels the collapse.
    ''' </summary>
    Public BlockClose As Boolean = True
    ''' <summary>
    ''' This is the full height of both the form and the slider; the form's bottom edge is kept on
    ''' the status strip's top.
    ''' </summary>
    Public WindowsHeight As Integer = 100
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub VolumeTrackBar_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            VolumeTrackBar.MouseEnter

        BlockClose = True
        Application.DoEvents()
        timer_Close.Stop()
        Me.VolumeTrackBar.Height = WindowsHeight
        Me.Height = WindowsHeight
        ' For example, a strip top of 500 with a height of 100 gives a Top of 400.
        Me.Top = MainWindow.StatusStrip1.Top - WindowsHeight
    End Sub
    Private Sub VolumeTrackBar_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            VolumeTrackBar.MouseLeave
        BlockClose = False
        ' Calling the tick handler directly starts the collapse at once instead of waiting for a
        ' timer interval.
        timer_Close_Tick(Nothing, Nothing)
    End Sub
    Private Sub VolumeTrackBar_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
            VolumeTrackBar.MouseMove
        ' Any motion over the slider reruns the enter logic, which keeps the form open and
        ' restores it after a partial shrink.
        VolumeTrackBar_MouseEnter(sender, Nothing)
    End Sub

    Private Sub VolumeTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VolumeTrackBar.Scroll
        Dim ThisTag As strucButtonTag
        Dim VolumeNr As Integer = 0
        Dim TagText As String = ""
        Try
            Try
                ' If this cast fails, the error is ignored, and VolumeNr stays 0 unless TagText
                ' matches a case.
                ThisTag = CType(MainWindow.StatusVolumeSelect.Tag, strucButtonTag)
                TagText = ThisTag.TagText
            Catch
            End Try
            Select Case TagText
                Case MainWindow.StatusVolumeSelect.DropDownItems(0).Tag 'Speaker
                    VolumeNr = 0
                Case MainWindow.StatusVolumeSelect.DropDownItems(1).Tag 'Microphone
                    VolumeNr = 1
            End Select
            ' The slider value is passed unchanged, with index 0 for the first drop-down item and
            ' 1 for the second.
            goSIP.VolumeSetDirect(VolumeTrackBar.Value, VolumeNr)
        Catch
        End Try
    End Sub

    Public Sub InitializeTrackerValue()
        Dim ThisTag As strucButtonTag
        Dim VolumeNr As Integer = 0
        Dim TagText As String = ""
        Try
            Try
                ThisTag = CType(MainWindow.StatusVolumeSelect.Tag, strucButtonTag)
                TagText = ThisTag.TagText
            Catch
            End Try
            Select Case TagText
                Case MainWindow.StatusVolumeSelect.DropDownItems(0).Tag 'Speaker
                    ' The device index is the position of the configured render terminal in the
                    ' render device list.
                    VolumeTrackBar.Value = goSIP.SIPWindow.DM.getAudioOutputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioRenderTerminalvar, goSIP.AudioDeviceRenderList, False))
                Case MainWindow.StatusVolumeSelect.DropDownItems(1).Tag 'Microphone
                    VolumeTrackBar.Value = goSIP.SIPWindow.DM.getAudioInputVolume(clsGeneral.FindPosInArrayList(SettingsBS.SIPAudioCaptureTerminalvar, goSIP.AudioDeviceCaptureList, False))
            End Select
        Catch
        End Try
    End Sub

    Private Sub timer_Close_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer_Close.Tick
        Try
            ' This holds the form's Top, not a size, and serves as the anchor that keeps the
            ' bottom edge fixed.
            Dim OriginalSize As Integer = Me.Top
            If BlockClose = False Then
                timer_Close.Stop()
                If True Then
                    Try
                        Me.AutoSize = False

                        ' Starting from 100, the height goes 95, 90 and so on until it reaches 10,
                        ' taking about 18 steps of 5 ms each.
                        While Me.Height > 10
                            Threading.Thread.Sleep(5)
                            If BlockClose = True Then
                                Me.Height = WindowsHeight
                                Me.Top = MainWindow.StatusStrip1.Top - WindowsHeight
                                Exit Sub
                            End If
                            Me.Height = Me.Height - 5
                            ' With an anchor of 400 and a height of 95, the top becomes 405, so
                            ' the bottom stays at 500.
                            VolumeControlWindow.Top = OriginalSize + WindowsHeight - Me.Height
                            ' Pumping messages here lets the mouse handlers run mid-loop and set
                            ' BlockClose.
                            Application.DoEvents()
                        End While
                        Me.AutoSize = False
                    Catch
                    End Try
                End If
                Me.Visible = False
            End If
        Catch
        End Try
    End Sub
    Public Sub CloseWindow()
        Try
            BlockClose = False
            ' The collapse starts after 300 ms, and the tick handler stops the timer before it
            ' animates.
            timer_Close.Interval = 300
            timer_Close.Start()
        Catch
        End Try
    End Sub

    Private Sub VolumeControlForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        BlockClose = False
    End Sub

    Private Sub VolumeControlForm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        VolumeTrackBar_MouseLeave(Nothing, Nothing)
    End Sub
End Class
