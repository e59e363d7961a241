' Stands in for the TabPages library (a third-party tab strip control that is not in this repository and that no
' registry serves). PageCollection draws one tab per TabPage in a row, each with a close cross; a click selects the tab
' and raises CurrentPageChanged, the cross raises PageClosing and removes the page unless cancelled, and presses,
' releases and double-clicks on a tab raise PageMouseDown, PageMouseUp and PageDoubleClick. MainForm uses it for the
' call tabs (CommTabPages) and the phone-book tabs (PhonebookTabPages). Written from the callers in SolvoLio/src only.
Namespace TabPages

    ''' <summary>Per-tab flags shared between a phone book and its tab; Checked draws the tab marked.</summary>
    Public Class clsTabParam
        Public Checked As Boolean
    End Class

    ''' <summary>One tab of a PageCollection. The content panel belongs to the caller; the tab carries its caption.</summary>
    Public Class TabPage
        Friend Owner As PageCollection
        Private _text As String = ""
        Public TabParam As New clsTabParam
        ''' <summary>False hides the close cross of this tab.</summary>
        Public CanClose As Boolean = True

        Public Sub New(Optional ByVal text As String = "")
            _text = text
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property
    End Class

    Public Class PageCollection
        Inherits Control

        Public Event CurrentPageChanged(ByVal currentPage As TabPage, ByVal previousPage As TabPage)
        Public Event PageClosing(ByVal page As TabPage, ByRef cancel As Boolean)
        Public Event PageDoubleClick(ByVal page As TabPage)
        Public Event PageMouseDown(ByVal page As TabPage, ByVal e As MouseEventArgs)
        Public Event PageMouseUp(ByVal page As TabPage, ByVal e As MouseEventArgs)

        Private Const CrossSize As Integer = 8
        ''' <summary>The pages in tab order; TabPages(0) is the first tab.</summary>
        Public ReadOnly TabPages As New List(Of TabPage)
        Private _current As TabPage

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Height = 24
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return TabPages.Count
            End Get
        End Property

        ''' <summary>1-based, like a VB Collection (the callers walk Count To 1).</summary>
        Public ReadOnly Property Item(ByVal index As Integer) As TabPage
            Get
                Return TabPages(index - 1)
            End Get
        End Property

        Public Property CurrentPage As TabPage
            Get
                Return _current
            End Get
            Set(value As TabPage)
                If value Is _current Then Return
                Dim previous As TabPage = _current
                _current = value
                Invalidate()
                RaiseEvent CurrentPageChanged(value, previous)
            End Set
        End Property

        Public Sub Add(ByVal page As TabPage)
            page.Owner = Me
            TabPages.Add(page)
            Invalidate()
            If _current Is Nothing Then CurrentPage = page
        End Sub

        Public Sub Remove(ByVal page As TabPage)
            Dim i As Integer = TabPages.IndexOf(page)
            If i < 0 Then Return
            TabPages.RemoveAt(i)
            page.Owner = Nothing
            Invalidate()
            If page Is _current Then CurrentPage = If(TabPages.Count = 0, Nothing, TabPages(Math.Max(0, i - 1)))
        End Sub

        ''' <summary>The tab rectangles from left to right, each as wide as its caption.</summary>
        Private Function TabBounds() As List(Of Rectangle)
            Dim list As New List(Of Rectangle), x As Integer = 0
            Using bold As New Font(Font, FontStyle.Bold)
                For Each p As TabPage In TabPages
                    Dim w As Integer = TextRenderer.MeasureText(p.Text, bold).Width + 12 + If(p.CanClose, CrossSize + 6, 0)
                    list.Add(New Rectangle(x, 0, w, Height - 1))
                    x += w + 2
                Next
            End Using
            Return list
        End Function

        Private Function CrossBounds(ByVal tab As Rectangle) As Rectangle
            Return New Rectangle(tab.Right - CrossSize - 5, tab.Top + (tab.Height - CrossSize) \ 2, CrossSize, CrossSize)
        End Function

        Private Function PageAt(ByVal pt As Point, ByRef onCross As Boolean) As TabPage
            Dim bounds As List(Of Rectangle) = TabBounds()
            For i As Integer = 0 To bounds.Count - 1
                If bounds(i).Contains(pt) Then
                    Dim cross As Rectangle = CrossBounds(bounds(i))
                    cross.Inflate(2, 2)
                    onCross = TabPages(i).CanClose AndAlso cross.Contains(pt)
                    Return TabPages(i)
                End If
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim bounds As List(Of Rectangle) = TabBounds()
            Using bold As New Font(Font, FontStyle.Bold), edge As New Pen(SystemColors.ControlDark), crossPen As New Pen(ForeColor, 1.5F)
                For i As Integer = 0 To bounds.Count - 1
                    Dim p As TabPage = TabPages(i), r As Rectangle = bounds(i)
                    Dim fill As Color = If(p Is _current, SystemColors.Window, If(p.TabParam.Checked, Color.Gold, SystemColors.ControlLight))
                    Using b As New SolidBrush(fill)
                        g.FillRectangle(b, r)
                    End Using
                    g.DrawRectangle(edge, r)
                    Dim textRect As New Rectangle(r.X + 6, r.Y, r.Width - 12 - If(p.CanClose, CrossSize + 6, 0), r.Height)
                    TextRenderer.DrawText(g, p.Text, If(p Is _current, bold, Font), textRect, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
                    If p.CanClose Then
                        Dim c As Rectangle = CrossBounds(r)
                        g.DrawLine(crossPen, c.Left, c.Top, c.Right, c.Bottom)
                        g.DrawLine(crossPen, c.Left, c.Bottom, c.Right, c.Top)
                    End If
                Next
            End Using
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim onCross As Boolean
            Dim page As TabPage = PageAt(e.Location, onCross)
            If page Is Nothing Then Return
            If onCross AndAlso e.Button = MouseButtons.Left Then
                Dim cancel As Boolean = False
                RaiseEvent PageClosing(page, cancel)
                If Not cancel Then Remove(page)
                Return
            End If
            If e.Button = MouseButtons.Left Then CurrentPage = page
            RaiseEvent PageMouseDown(page, e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim page As TabPage = PageAt(e.Location, False)
            If page IsNot Nothing Then RaiseEvent PageMouseUp(page, e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim page As TabPage = PageAt(e.Location, False)
            If page IsNot Nothing Then RaiseEvent PageDoubleClick(page)
        End Sub

    End Class

End Namespace
