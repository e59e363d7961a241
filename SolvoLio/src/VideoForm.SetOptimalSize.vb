Partial Public Class VideoForm

    ''' <summary>
    ''' Lays out the video frames at the checked zoom (CM25 to CM400 of a 320x240 picture, 50 %
    ''' when none is checked): the received picture under its label, the self view under its
    ''' label below it while the mirror is shown. Video_SIPPanel takes their size, and a floating
    ''' (not docked) window its client size around the panel and the tool panel.
    ''' </summary>
    Public Sub SetOptimalSize()
        Try
            Dim percent As Integer = 50
            If CM25.Checked Then percent = 25
            If CM100.Checked Then percent = 100
            If CM200.Checked Then percent = 200
            If CM400.Checked Then percent = 400
            Dim frame As New Size(320 * percent \ 100, 240 * percent \ 100)

            lblSIPReceive.Location = New Point(0, 0)
            VideoReceiveLocation = New Point(0, lblSIPReceive.Bottom)
            VideoReceiveSize = frame
            lblSIPSend.Location = New Point(0, VideoReceiveLocation.Y + frame.Height + 4)
            VideoSendLocation = New Point(0, lblSIPSend.Bottom)
            VideoSendSize = frame

            Dim panelHeight As Integer = VideoReceiveLocation.Y + frame.Height + 2
            If CMShowMirror.Checked Then panelHeight = VideoSendLocation.Y + frame.Height + 2
            Video_SIPPanel.Size = New Size(frame.Width + 2, panelHeight)
            If Dock = DockStyle.None Then
                ClientSize = New Size(2 * Video_SIPPanel.Left + Video_SIPPanel.Width, Video_SIPPanel.Bottom + PanelTools.Height + 5)
            End If
            Video_SIPPanel.Invalidate()
        Catch
        End Try
    End Sub

End Class
