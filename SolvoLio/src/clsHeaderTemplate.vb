' Builds a header bar, docked to the top of its parent, that holds an icon label, a bold title
' label and a small corner label. Pressing the left button on the bar, its icon or its title
' starts a move drag of the communication tied to the parent panel, but only when that parent is
' named "CommunicationPanel". Hovering over the bar or its icon shows a hand cursor while that
' communication is established or dialing. The Resize handlers keep the corner label pinned to the
' bottom-right corner. Every handler swallows its own exceptions.
Option Explicit On 
Option Strict Off

Imports CustomPanelControl
Public Class clsHeaderTemplate
    Inherits CustomPanel
    Public WithEvents Icon As New System.Windows.Forms.Label 'ICON PANEL
    Public WithEvents TextLabel As New System.Windows.Forms.Label 'HEADER PANEL
    Public WithEvents TextLabelCorner As New System.Windows.Forms.Label 'HEADER PANEL
    Public Sub New()
        Try
            ' The 50-pixel left padding matches TextLabel.Left, which leaves room for the icon
            ' label at Left 10.
            MyBase.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
            MyBase.AutoSize = False
            MyBase.Size = New System.Drawing.Size(10, 39)
            MyBase.BackColor = modGUI.GUIColor1
            MyBase.BackColor2 = Color.Transparent
            MyBase.Curvature = 5
            MyBase.CurveMode = CType(12, CornerCurveMode)
            MyBase.GradientMode = CType(2, LinearGradientMode)
            MyBase.Dock = DockStyle.Top

            Icon.AutoSize = False
            Icon.Left = 10
            Icon.Top = 1
            Icon.Height = MyBase.Height
            Icon.BackColor = Color.Transparent
            Icon.Text = ""
            Icon.Parent = Me
            Icon.ImageAlign = ContentAlignment.MiddleLeft
            Icon.Visible = True
            Icon.BringToFront()

            TextLabel.Font = MyFonts.FontBigBold
            TextLabel.AutoSize = True
            TextLabel.TextAlign = ContentAlignment.MiddleLeft
            TextLabel.FlatStyle = FlatStyle.Flat
            TextLabel.BackColor = Color.Transparent
            TextLabel.Left = 50
            TextLabel.Top = 9

            TextLabel.Parent = Me
            TextLabel.Visible = True
            TextLabel.BringToFront()

            TextLabelCorner.Font = MyFonts.FontSmallest
            TextLabelCorner.AutoSize = True
            TextLabelCorner.TextAlign = ContentAlignment.BottomRight
            TextLabelCorner.FlatStyle = FlatStyle.Flat
            TextLabelCorner.BackColor = Color.Transparent
            ' The corner label is right-aligned to the bar and sits 3 pixels above its bottom
            ' edge. At this point the bar is only 10 pixels wide, so both Resize handlers
            ' recompute this position once docking widens it.
            TextLabelCorner.Location = New Point(MyBase.Width - TextLabelCorner.Width, MyBase.Height - TextLabelCorner.Height - 3)
            TextLabelCorner.Parent = Me
            TextLabelCorner.Visible = True
            TextLabelCorner.BringToFront()
            TextLabelCorner.Text = ""
        Catch
        End Try
    End Sub

    Private Sub clsHeaderTemplate_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim objCommunications(0) As AllCommunications.clsCommunication
        Dim objCommunication As AllCommunications.clsCommunication = Nothing
        Try
            Dim objToPanel As System.Windows.Forms.Panel
            If e.Button = MouseButtons.Left Then
                ' sender.parent is late-bound. If the parent is not a Panel, the DirectCast
                ' throws, and the empty Catch means no drag starts.
                objToPanel = DirectCast(sender.parent, Panel)
                If objToPanel.Name = "CommunicationPanel" Then
                    objCommunications(0) = Communications.GetCommunicationFromPanel(objToPanel)
                    ' The drag data is a one-element array of clsCommunication, so drop targets
                    ' must unpack an array.
                    sender.DoDragDrop(objCommunications, DragDropEffects.Move)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub Icon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Icon.MouseDown
        ' Me is passed instead of the label, so the parent lookup finds the bar's parent rather
        ' than the bar itself.
        Call clsHeaderTemplate_MouseDown(Me, e)
    End Sub
    Private Sub TextLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextLabel.MouseDown
        Call clsHeaderTemplate_MouseDown(Me, e)
    End Sub

    Private Sub clsHeaderTemplate_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Dim objToPanel As System.Windows.Forms.Panel
        Dim objCommunications(0) As AllCommunications.clsCommunication
        Dim objCommunication As AllCommunications.clsCommunication = Nothing
        Try
            objToPanel = DirectCast(sender.parent, Panel)
            If objToPanel.Name = "CommunicationPanel" Then
                objCommunications(0) = Communications.GetCommunicationFromPanel(objToPanel)
                ' If no communication comes back, reading CallData throws and the empty Catch
                ' leaves the cursor unchanged.
                Select Case objCommunications(0).CallData.ConnectionState
                    Case AllCommunications.enumConnectionState.ESTABLISHED, AllCommunications.enumConnectionState.DIALING
                        sender.Cursor = Cursors.Hand
                    Case Else
                        sender.Cursor = Cursors.Default
                End Select
            Else
                sender.Cursor = Cursors.Default
            End If
        Catch
        End Try
    End Sub

    Private Sub Icon_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Icon.MouseEnter
        ' Passing Me means the cursor is set on the bar, not on the icon label.
        Call clsHeaderTemplate_MouseEnter(Me, e)
    End Sub

    Private Sub clsHeaderTemplate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            TextLabelCorner.Location = New Point(MyBase.Width - TextLabelCorner.Width, MyBase.Height - TextLabelCorner.Height - 3)
        Catch
        End Try
    End Sub

    Private Sub TextLabelCorner_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextLabelCorner.Resize
        ' With AutoSize on, the corner label changes size whenever its text changes, so it has to
        ' be repositioned against the bar's edges.
        Call clsHeaderTemplate_Resize(Nothing, Nothing)
    End Sub

End Class
