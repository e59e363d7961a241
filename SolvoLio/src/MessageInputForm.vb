''' <summary>
''' A small text-input dialog. OK copies the textbox into ResultString and sets Confirmed before
''' closing. Cancel and Escape close the dialog and leave both fields at their defaults. The caller
''' reads the two fields after the form closes.
''' </summary>
Public Class MessageInputForm
    ''' <summary>
    ''' Defaults mean any close other than OK leaves an empty string and False.
    ''' </summary>
    Public ResultString As String = ""
    Public Confirmed As Boolean = False
    Private Sub MessageInputForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' The form-level KeyDown sees keys pressed inside child controls only if KeyPreview is
            ' enabled. Enter reuses the OK click path through PerformClick.
            Select Case e.KeyCode
                Case Keys.Enter
                    ToolStripButtonOK.PerformClick()
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MessageInputForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try

            Me.Text = modApplication.ApplicationName
            ToolStripButtonOK.Text = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 30) 'OK
            ToolStripButtonCancel.Text = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 31) 'Cancel
            ToolStripGeneral.Renderer = New MainForm.Renderer_OKCancel

            ToolStripGeneral.BackColor = GUIColorToolbar

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonOK.Click

        ' Confirmed is set before Close, so it is already True when the caller resumes.
        Confirmed = True
        ResultString = txtInputString.Text
        Me.Close()
    End Sub

    Private Sub ToolStripButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCancel.Click
        Me.Close()
    End Sub
End Class
