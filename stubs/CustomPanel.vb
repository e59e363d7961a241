' Stands in for the CustomPanelControl library (a third-party custom-painted panel/button control that is not in this
' repository and that no registry serves). CustomPanel is a Panel that paints what its members say: a two-colour
' gradient (BackColor -> BackColor2) with rounded corners (Curvature, CurveMode), a border (BorderStyle, BorderColor,
' BorderWidth), a foreground image and text, a queue bar (BarHeight), and hot/clicked colours under the mouse.
' Written from the callers in SolvoLio/src only.
Imports System.Drawing.Drawing2D

Namespace CustomPanelControl

    ''' <summary>Corners that Curvature rounds; the callers add them up (TopLeft + TopRight + ...).</summary>
    <Flags()> Public Enum CornerCurveMode
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = 15
        TL_TR_BL_BR = 15
    End Enum

    ''' <summary>
    ''' Kept in a module: a file that imports both System.Drawing.Drawing2D and CustomPanelControl then still binds an
    ''' unqualified LinearGradientMode to Drawing2D's, while CustomPanelControl.LinearGradientMode.X binds here.
    ''' The first four values equal Drawing2D's.
    ''' </summary>
    Public Module CustomPanelEnums
        Public Enum LinearGradientMode
            Horizontal = 0
            Vertical = 1
            ForwardDiagonal = 2
            BackwardDiagonal = 3
            ''' <summary>Top to bottom in three bands: colour 1, colour 2, colour 1.</summary>
            Vertical3 = 4
        End Enum
    End Module

    Public Class CustomPanel
        Inherits Panel

        Public Enum enumAlignment
            AlignLeft
            CENTER
            AlignRight
            ''' <summary>Centred, with the font shrunk until the text fits.</summary>
            Fit
        End Enum

        Public Enum enumBehaviour
            ''' <summary>Natural size, centred (written Center and CENTER by the callers).</summary>
            Center
            ''' <summary>Shrunk to the area keeping its proportions, never enlarged.</summary>
            Fit
            Stretch
            ''' <summary>Scaled to the area keeping its proportions.</summary>
            Zoom
        End Enum

        Private _backColor2 As Color = Color.Transparent
        Private _backColorHot, _backColorHot2, _backColorClicked, _backColorClicked2 As Color
        Private _hotAndClick As Boolean
        Private _gradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Private _curvature As Integer
        Private _curveMode As CornerCurveMode = CornerCurveMode.All
        Private _borderStyle As BorderStyle = BorderStyle.None
        Private _borderColor As Color = Color.Gray
        Private _borderWidth As Integer = 1
        Private _text As String = ""
        Private _textAlignment As enumAlignment = enumAlignment.CENTER
        Private _textMaxSize As Size
        Private _image As Image
        Private _imageBehaviour As enumBehaviour = enumBehaviour.Center
        Private _imageOffset As Padding
        Private _barHeight As Integer
        Private _mouseOver, _mouseDown As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property BackColor2 As Color
            Get
                Return _backColor2
            End Get
            Set(value As Color)
                _backColor2 = value : Invalidate()
            End Set
        End Property

        ''' <summary>Colours while the mouse is over the panel (when HotAndClickColorEnabled).</summary>
        Public Property BackColorHot As Color
            Get
                Return _backColorHot
            End Get
            Set(value As Color)
                _backColorHot = value : Invalidate()
            End Set
        End Property

        Public Property BackColorHot2 As Color
            Get
                Return _backColorHot2
            End Get
            Set(value As Color)
                _backColorHot2 = value : Invalidate()
            End Set
        End Property

        ''' <summary>Colours while a mouse button is held down on the panel (when HotAndClickColorEnabled).</summary>
        Public Property BackColorClicked As Color
            Get
                Return _backColorClicked
            End Get
            Set(value As Color)
                _backColorClicked = value : Invalidate()
            End Set
        End Property

        Public Property BackColorClicked2 As Color
            Get
                Return _backColorClicked2
            End Get
            Set(value As Color)
                _backColorClicked2 = value : Invalidate()
            End Set
        End Property

        Public Property HotAndClickColorEnabled As Boolean
            Get
                Return _hotAndClick
            End Get
            Set(value As Boolean)
                _hotAndClick = value : Invalidate()
            End Set
        End Property

        Public Property GradientMode As LinearGradientMode
            Get
                Return _gradientMode
            End Get
            Set(value As LinearGradientMode)
                _gradientMode = value : Invalidate()
            End Set
        End Property

        ''' <summary>Corner radius in pixels (0 = square corners).</summary>
        Public Property Curvature As Integer
            Get
                Return _curvature
            End Get
            Set(value As Integer)
                _curvature = value : Invalidate()
            End Set
        End Property

        Public Property CurveMode As CornerCurveMode
            Get
                Return _curveMode
            End Get
            Set(value As CornerCurveMode)
                _curveMode = value : Invalidate()
            End Set
        End Property

        ''' <summary>Any style but None draws the panel's own rounded border in BorderColor and BorderWidth.</summary>
        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyle)
                _borderStyle = value : Invalidate()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value : Invalidate()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return _borderWidth
            End Get
            Set(value As Integer)
                _borderWidth = value : Invalidate()
            End Set
        End Property

        Public Property ForeGroundText As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "") : Invalidate()
            End Set
        End Property

        Public Property ForeGroundTextAlignment As enumAlignment
            Get
                Return _textAlignment
            End Get
            Set(value As enumAlignment)
                _textAlignment = value : Invalidate()
            End Set
        End Property

        ''' <summary>Largest area the text may take, centred in the panel; 0 in a dimension = no limit.</summary>
        Public Property ForeGroundTextMaxSize As Size
            Get
                Return _textMaxSize
            End Get
            Set(value As Size)
                _textMaxSize = value : Invalidate()
            End Set
        End Property

        Public Property ForeGroundImage As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value : Invalidate()
            End Set
        End Property

        Public Property ForeGroundImageBehaviour As enumBehaviour
            Get
                Return _imageBehaviour
            End Get
            Set(value As enumBehaviour)
                _imageBehaviour = value : Invalidate()
            End Set
        End Property

        ''' <summary>Space kept free around the image.</summary>
        Public Property ForeGroundImageOffset As Padding
            Get
                Return _imageOffset
            End Get
            Set(value As Padding)
                _imageOffset = value : Invalidate()
            End Set
        End Property

        ''' <summary>Length of the bar along the bottom edge, in steps of 4 pixels (the callers put a queue's waiting calls here).</summary>
        Public Property BarHeight As Integer
            Get
                Return _barHeight
            End Get
            Set(value As Integer)
                _barHeight = value : Invalidate()
            End Set
        End Property

        Public Sub Repaint()
            Invalidate(True)
        End Sub

        ''' <summary>The outline of the panel inside rectangle r, with the corners of CurveMode rounded by Curvature.</summary>
        Private Function Outline(r As Rectangle) As GraphicsPath
            Dim p As New GraphicsPath
            Dim d As Integer = Math.Min(_curvature * 2, Math.Min(r.Width, r.Height))
            If d <= 0 Then p.AddRectangle(r) : Return p
            If (_curveMode And CornerCurveMode.TopLeft) <> 0 Then p.AddArc(r.X, r.Y, d, d, 180, 90) Else p.AddLine(r.X, r.Y, r.X, r.Y)
            If (_curveMode And CornerCurveMode.TopRight) <> 0 Then p.AddArc(r.Right - d, r.Y, d, d, 270, 90) Else p.AddLine(r.Right, r.Y, r.Right, r.Y)
            If (_curveMode And CornerCurveMode.BottomRight) <> 0 Then p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90) Else p.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            If (_curveMode And CornerCurveMode.BottomLeft) <> 0 Then p.AddArc(r.X, r.Bottom - d, d, d, 90, 90) Else p.AddLine(r.X, r.Bottom, r.X, r.Bottom)
            p.CloseFigure()
            Return p
        End Function

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If BackColor.A < 255 OrElse Parent Is Nothing Then
                MyBase.OnPaintBackground(e) ' transparent: the parent shows through
            Else
                ' rounded corners show the parent's colour
                e.Graphics.Clear(If(Parent.BackColor.A = 255, Parent.BackColor, SystemColors.Control))
            End If
            If Width <= 0 OrElse Height <= 0 Then Return
            Dim c1 As Color = BackColor, c2 As Color = _backColor2
            If _hotAndClick AndAlso _mouseDown Then
                c1 = _backColorClicked : c2 = _backColorClicked2
            ElseIf _hotAndClick AndAlso _mouseOver Then
                c1 = _backColorHot : c2 = _backColorHot2
            End If
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
            Using path As GraphicsPath = Outline(r)
                Dim mode As Drawing2D.LinearGradientMode = If(_gradientMode = LinearGradientMode.Vertical3, Drawing2D.LinearGradientMode.Vertical, CType(CInt(_gradientMode), Drawing2D.LinearGradientMode))
                Using brush As New LinearGradientBrush(New Rectangle(0, 0, Width, Height), c1, c2, mode)
                    If _gradientMode = LinearGradientMode.Vertical3 Then
                        Dim blend As New ColorBlend(3)
                        blend.Colors = New Color() {c1, c2, c1}
                        blend.Positions = New Single() {0.0F, 0.5F, 1.0F}
                        brush.InterpolationColors = blend
                    End If
                    e.Graphics.FillPath(brush, path)
                End Using
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim area As Rectangle = ClientRectangle

            If _image IsNot Nothing Then
                Dim box As New Rectangle(area.X + _imageOffset.Left, area.Y + _imageOffset.Top,
                                         area.Width - _imageOffset.Horizontal, area.Height - _imageOffset.Vertical)
                Dim sz As SizeF = _image.Size
                Select Case _imageBehaviour
                    Case enumBehaviour.Stretch
                        sz = box.Size
                    Case enumBehaviour.Zoom, enumBehaviour.Fit
                        Dim f As Single = Math.Min(box.Width / CSng(Math.Max(1, _image.Width)), box.Height / CSng(Math.Max(1, _image.Height)))
                        If _imageBehaviour = enumBehaviour.Fit Then f = Math.Min(f, 1.0F)
                        sz = New SizeF(_image.Width * f, _image.Height * f)
                End Select
                g.DrawImage(_image, box.X + (box.Width - sz.Width) / 2, box.Y + (box.Height - sz.Height) / 2, sz.Width, sz.Height)
            End If

            If _text.Length > 0 Then
                Dim tr As Rectangle = area
                If _textMaxSize.Width > 0 AndAlso _textMaxSize.Width < tr.Width Then tr.X += (tr.Width - _textMaxSize.Width) \ 2 : tr.Width = _textMaxSize.Width
                If _textMaxSize.Height > 0 AndAlso _textMaxSize.Height < tr.Height Then tr.Y += (tr.Height - _textMaxSize.Height) \ 2 : tr.Height = _textMaxSize.Height
                Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis
                Select Case _textAlignment
                    Case enumAlignment.AlignLeft : flags = flags Or TextFormatFlags.Left
                    Case enumAlignment.AlignRight : flags = flags Or TextFormatFlags.Right
                    Case Else : flags = flags Or TextFormatFlags.HorizontalCenter
                End Select
                Dim textFont As Font = Font
                If _textAlignment = enumAlignment.Fit Then
                    Do While textFont.Size > 6 AndAlso TextRenderer.MeasureText(_text, textFont).Width > tr.Width
                        Dim smaller As New Font(Font.FontFamily, textFont.Size - 0.5F, Font.Style)
                        If textFont IsNot Font Then textFont.Dispose()
                        textFont = smaller
                    Loop
                End If
                TextRenderer.DrawText(g, _text, textFont, tr, ForeColor, flags)
                If textFont IsNot Font Then textFont.Dispose()
            End If

            If _barHeight > 0 Then
                Dim h As Integer = Math.Min(_barHeight * 4, Height)
                Dim state As GraphicsState = g.Save()
                Using b As New SolidBrush(Color.FromArgb(160, ForeColor)), clip As GraphicsPath = Outline(New Rectangle(0, 0, Width - 1, Height - 1))
                    g.SetClip(clip, CombineMode.Intersect)
                    g.FillRectangle(b, 0, Height - h, Width, h)
                End Using
                g.Restore(state)
            End If

            If _borderStyle <> BorderStyle.None AndAlso _borderWidth > 0 Then
                Dim half As Integer = _borderWidth \ 2
                Using pen As New Pen(_borderColor, _borderWidth), path As GraphicsPath = Outline(New Rectangle(half, half, Width - 1 - 2 * half, Height - 1 - 2 * half))
                    g.DrawPath(pen, path)
                End Using
            End If

            MyBase.OnPaint(e) ' raises Paint, so the callers' handlers draw on top
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            _mouseOver = True : If _hotAndClick Then Invalidate()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _mouseOver = False : _mouseDown = False : If _hotAndClick Then Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            _mouseDown = True : If _hotAndClick Then Invalidate()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _mouseDown = False : If _hotAndClick Then Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

    End Class

End Namespace
