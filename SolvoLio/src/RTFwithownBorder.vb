''' <summary>
''' A RichTextBox that keeps a border color, black by default, and invalidates itself whenever
''' SetBorderColor changes it.
''' </summary>
Public Class RTFwithownBorder
    Inherits System.Windows.Forms.RichTextBox
    Dim m_BorderColor As Color = Color.Black
    Public Function GetBorderColor() As Color
        Return m_BorderColor
    End Function
    Public Function SetBorderColor(ByVal clrBorder As Color) As Boolean
        m_BorderColor = clrBorder
        Invalidate()
    End Function
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

    End Sub
End Class
