' Declares a custom menu renderer nested in the form, along with delegate types, a structure and
' enums shared with the rest of the form. The renderer draws a background only for the selected
' menu item: a vertical gradient between the GUI colours, filled inside a rounded outline with a
' gray border. Button backgrounds get the base renderer's default painting. The enums include
' alias members whose values equal earlier entries.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Public Class myRenderer
        Inherits ToolStripRenderer
        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

            ' Unselected items get no background at all, because the base method is never called
            ' in this override.
            If e.Item.Selected Then
                e.Item.ForeColor = e.Item.Owner.ForeColor
                Dim myBounds As Rectangle = e.Item.Bounds()
                ' Item bounds are in the owner's coordinates, but e.Graphics draws relative to the
                ' item, so the origin is moved to 0,0.
                myBounds.Location = New Point(0, 0)
                Dim adjustedBounds As Rectangle = myBounds
                ' The gradient covers only 85% of the height (e.g. 22 px gives CInt(18.7) = 19).
                ' The brush's wrap mode decides how the strip below that is filled.
                adjustedBounds.Height = CInt(myBounds.Height * 0.85)
                Dim MyBrush As New System.Drawing.Drawing2D.LinearGradientBrush(adjustedBounds, GUIColor2, GUIColor1, Drawing2D.LinearGradientMode.Vertical)
                ' The path uses the full, unshrunk bounds, so the rounded outline spans the whole
                ' item even though the gradient rectangle is shorter.
                Dim rgPath As Drawing2D.GraphicsPath = modApplication.roundOffRectangle(myBounds, 5)
                e.Graphics.FillPath(MyBrush, rgPath)
                e.Graphics.DrawPath(Pens.Gray, rgPath)
                ' Both GDI objects are created on every paint, so they are released here to avoid
                ' leaking handles.
                rgPath.Dispose()
                MyBrush.Dispose()
            End If
        End Sub

        Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)

            MyBase.OnRenderButtonBackground(e)
        End Sub
    End Class
    Public Delegate Sub WebRequestExecute_Delegate(ByVal strType As String, ByVal strErrorText As String)

    Public Structure strucFlashingParam
        Public Width As Integer
        Public Height As Integer
        Public Enabled As Boolean
        Public UpDown As Boolean
        Public myColor1 As System.Drawing.Color
        Public myColor2 As System.Drawing.Color
    End Structure
    Public Delegate Sub FaxStartTimer_Delegate()
    Public Delegate Sub CheckConnectInfo_Delegate()
    Public Delegate Sub Recording_Delegate(ByVal strsetValue As String, ByVal strRecordState As String)
    Public Delegate Sub Log_Add_Delegate(ByVal strType As String, ByVal strErrorText As String)
    Public Delegate Sub SMSSend_Delegate(ByVal sTarget As String, ByVal sText As String)
    Friend Delegate Sub JournalAddToGridDelegate(ByVal JournalData As modJournal.clsJournalData, ByVal JournalTag As modJournal.clsJournalTag)

    Public Enum enumConnectCommand
        PERFORM_CLICK
        CONNECT
        CONNECT_FORCED
        DISCONNECT
        DISCONNECT_FORCED
        DISCONNECT_FORCED_RELEASENOT

    End Enum
    Public Delegate Sub DataReceivedFromServer_Delegate(ByVal sender As clsSocketClient, ByVal Data As String)
    Public Delegate Sub DataReceivedFromWAP_Delegate(ByVal Data As String)
    Public Delegate Sub DataReceivedFromTAPI_Delegate(ByVal TapiEvent As TAPI3Lib.TAPI_EVENT, ByVal pEvent As Object)
    Public Delegate Sub DataReceivedFromTAPIModem_Delegate(ByVal sender As System.Object, ByVal e As JulMar.Atapi.CallStateEventArgs)

    Public Enum enumNewCommType
        Phone
        SMS
        Message
        InstantMessage
        ' Names of Select_NewCommunicationType for the same entries.
        Telephony = Phone
        eMail = Message
    End Enum

    Public Delegate Sub DDEExecuteCommand_Delegate(ByVal strCommand As String)
End Class
