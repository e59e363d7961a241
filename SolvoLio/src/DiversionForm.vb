Friend Class DiversionForm
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Width = MainWindow.Diversion_UserData.Width
        ' It never gets narrower than the diversion kinds' box as designed (FeatureDiversionPanel2, 300 wide)
        ' with the layout's margins and the 10 that FeatureDiversionLayout_Resize adds, so Apply/Close stay on the strip.
        MinimumSize = New Size(316, 0)
        ' Height is fixed here and overrides the designer size; only the width follows the stored
        ' diversion data.
        Height = 390

    End Sub

    ''' <summary>
    ''' Closing is cancelled, but for Windows' shut-down or the application's exit; the form is
    ''' kept for reuse and fades to hidden instead.
    ''' </summary>
    Private Sub DiversionForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        gForwardPhoneData = Nothing
        e.Cancel = True

        SmoothVisibility.ChangeVisibilty(Me, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.DoNothing)
    End Sub

    Private Sub DiversionForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try

            Select Case e.KeyCode
                Case Keys.Escape
                    ' KeyPreview lets Escape arrive from any child control; it ends in the
                    ' cancelled close above.
                    Me.Close()
            End Select

        Catch
        End Try
    End Sub
    
    Private Sub DiversionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
