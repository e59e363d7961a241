Public Class clsToolStripEx
    Inherits ToolStrip

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ParamArray items() As ToolStripItem)
        MyBase.New(items)
    End Sub
    '
    '   ToolStrip.WndProc, does not wants focus when MouseDown, FUU**king M$
    '
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' &H21 is WM_MOUSEACTIVATE; take focus here so the first click also reaches the
            ' buttons.
            If m.Msg = &H21 AndAlso Me.CanFocus AndAlso Not Me.Focused Then
                Me.Focus()
            End If
        Catch
        End Try
        ' Every message is still passed on, whether or not focus was taken. It runs outside the
        ' Try, so an error of an item's handler is reported as on any other tool strip.
        MyBase.WndProc(m)
    End Sub


End Class
