Imports System.Drawing.Drawing2D

''' <summary>
''' Look of the program's own windows: colour scheme, fonts, caption buttons, logo, border, the
''' docking of the buddy window and the fading of forms (clsSmoothVisibility).
''' </summary>
Public Module modGUI

    Public Class clsMyFonts
        Public FontSmallest As New Font(FontFamily.GenericSansSerif, 7)
        Public FontSmall As New Font(FontFamily.GenericSansSerif, 8)
        Public FontSmallBold As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Bold)
        Public FontSmallUnderline As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Underline)
        Public FontNormal As New Font(FontFamily.GenericSansSerif, 9)
        Public FontNormalBold As New Font(FontFamily.GenericSansSerif, 9, FontStyle.Bold)
        Public FontNormalItalic As New Font(FontFamily.GenericSansSerif, 9, FontStyle.Italic)
        Public FontBig As New Font(FontFamily.GenericSansSerif, 12)
        Public FontBigBold As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
    End Class

    Public MyFonts As New clsMyFonts

    ' Colour scheme; Color_Set replaces the scheme colours.
    Public GUIColor1 As Color = Color.FromArgb(200, 220, 240)
    Public GUIColor2 As Color = Color.FromArgb(150, 185, 225)
    Public GUIColorHeader1 As Color = Color.FromArgb(70, 110, 160)
    Public GUIColorHeader2 As Color = Color.FromArgb(150, 185, 225)
    Public GUIColorChecked As Color = Color.FromArgb(255, 200, 120)
    Public GUIColorText1 As Color = Color.FromArgb(20, 40, 80)
    Public GUIColorText2 As Color = Color.White
    Public GUIColorToolbar As Color = Color.FromArgb(225, 235, 248)
    Public GUISplitterbarColor As Color = Color.FromArgb(150, 185, 225)
    Public GUISplitterbarColor2 As Color = Color.FromArgb(225, 235, 248)
    Public GUIColorLogo As Color = Color.FromArgb(20, 40, 80)
    Public GUIColorList1 As Color = Color.White
    Public GUIColorList2 As Color = Color.FromArgb(235, 242, 250)
    Public GUIColorBorder1 As Color = Color.FromArgb(70, 110, 160)
    Public GUIColorBorder2 As Color = Color.FromArgb(70, 110, 160)
    Public GUIColorFill As Color = Color.FromArgb(150, 185, 225)
    Public Dark1SteelBlue As Color = Color.FromArgb(50, 80, 120)
    Public Dark2SteelBlue As Color = Color.FromArgb(30, 55, 90)
    Public Light4Orange As Color = Color.FromArgb(255, 245, 230)

    Public gGUIRadius As Integer = 10
    Public WindowCaptionHeight As Integer = 22
    Public WindowBuddyCaptionHeight As Integer = 22
    Public LeftBuddyLogoOffset As Integer = 4
    ' Leading blanks that leave room for the icon in front of button and menu texts.
    Public GUIBlankoffset1 As String = Space(1)
    Public GUIBlankoffset2 As String = Space(2)
    Public GUIBlankoffset3 As String = Space(3)
    Public GUIBlankoffset4 As String = Space(4)
    Public GUIBlankoffset5 As String = Space(5)
    Public MainBackgroundImage As Image
    ''' <summary>Windows' "show window contents while dragging"; read by the drag code.</summary>
    Public gDragFullWindows As Boolean

    ''' <summary>State of the split panels of the main window and the last toolbar page.</summary>
    Public Class clsGUISplitState
        Public Journal_Split2Panel1 As Boolean, Journal_Split2Panel2 As Boolean, Journal_SplitPanelDistance As Integer
        Public Buddy_Split2Panel1 As Boolean, Buddy_Split2Panel2 As Boolean, Buddy_SplitPanelDistance As Integer
        Public Phonebook_Split2Panel1 As Boolean, Phonebook_Split2Panel2 As Boolean, Phonebook_SplitPanelDistance As Integer
        Public LastSelectedToolbar As String = ""
    End Class

    Public GUI_SplitState As New clsGUISplitState

    ''' <summary>Auto-hide docking of the buddy window (BuddyDock).</summary>
    Public Dockbar As clsDockForm

    ''' <summary>
    ''' Scheme ColorType (0 SolvoLio, 1 Mocca, 2 Black &amp; White, 3 Fresh, 4 Orange, the order of
    ''' Color_cboColor) and the background picture. ApplyColorImage: character 2 = picture in the
    ''' main window, 4 = picture in the buddy windows (1-based; 1 and 3 switch the gradients where
    ''' the windows paint). Layout is the ImageLayout of the picture.
    ''' </summary>
    Public Sub Color_Set(ByVal ColorType As Integer, ByVal ImageFile As String, ByVal Layout As Integer, ByVal ApplyColorImage As String)
        ' light, middle, dark, checked, text of each scheme
        Dim schemes(,) As Integer = {
            {&HC8DCF0, &H96B9E1, &H466EA0, &HFFC878, &H142850},
            {&HEFE4D6, &HC8AF94, &H6E5036, &HF0C878, &H3C2814},
            {&HF0F0F0, &HC0C0C0, &H404040, &HFFE080, &H0},
            {&HDCF0DC, &HA0D2A0, &H3C783C, &HFFD278, &H143C14},
            {&HFFE6C8, &HFFBE78, &HC86414, &HFFE696, &H502800}}
        Dim t As Integer = If(ColorType >= 0 AndAlso ColorType <= 4, ColorType, 0)
        Dim c(4) As Color
        For i As Integer = 0 To 4
            c(i) = Color.FromArgb(&HFF000000 Or schemes(t, i))
        Next
        GUIColor1 = c(0) : GUIColor2 = c(1) : GUIColorFill = c(1)
        GUIColorHeader1 = c(2) : GUIColorHeader2 = c(1)
        GUIColorChecked = c(3)
        GUIColorText1 = c(4) : GUIColorLogo = c(4)
        GUIColorBorder1 = c(2) : GUIColorBorder2 = c(2)
        GUISplitterbarColor = c(1) : GUISplitterbarColor2 = c(0)
        GUIColorToolbar = ControlPaint.Light(c(0))
        GUIColorList2 = ControlPaint.LightLight(c(0))

        MainBackgroundImage = Nothing
        Try
            If Mid(ApplyColorImage, 2, 1) = "1" OrElse Mid(ApplyColorImage, 4, 1) = "1" Then
                MainBackgroundImage = clsGeneral.LoadImage(clsGeneral.CompleteFileName(ImageFile, appPath))
            End If
        Catch
        End Try
        Try
            MainWindow.BackgroundImage = If(Mid(ApplyColorImage, 2, 1) = "1", MainBackgroundImage, Nothing)
            MainWindow.BackgroundImageLayout = CType(Layout, ImageLayout)
            MainWindow.Refresh()
        Catch
        End Try
        Try
            BuddyWindow.BackgroundImage = If(Mid(ApplyColorImage, 4, 1) = "1", MainBackgroundImage, Nothing)
            BuddyWindow.Refresh()
        Catch
        End Try
    End Sub

    ''' <summary>Docks the buddy window to an edge (clsDockForm.enumDockPosition); 0 undocks it.</summary>
    Public Sub BuddyDock(ByVal DockStyle As Integer)
        If Dockbar IsNot Nothing Then
            Dockbar.Dispose()
            Dockbar = Nothing
        End If
        If DockStyle > 0 Then
            Dockbar = New clsDockForm
            Dockbar.DockStyle = CType(DockStyle, clsDockForm.enumDockPosition)
            Dockbar.DockWindow = BuddyWindow
        End If
    End Sub

    ''' <summary>
    ''' Puts the caption buttons into the top right corner of their parent, close outermost, then
    ''' maximize and minimize (either may be Nothing). The buttons are squares of the caption height
    ''' less 4 (16 when CaptionHeight is 0) and stay anchored top right.
    ''' </summary>
    Public Sub WindowsButtonsSet(ByVal ButtonClose As Control, ByVal ButtonMaximize As Control, ByVal ButtonMinimize As Control, ByVal CaptionHeight As Integer)
        Dim size As Integer = If(CaptionHeight > 4, CaptionHeight - 4, 16)
        Dim right As Integer = If(ButtonClose.Parent Is Nothing, ButtonClose.Right, ButtonClose.Parent.ClientSize.Width - 2)
        For Each b As Control In New Control() {ButtonClose, ButtonMaximize, ButtonMinimize}
            If b Is Nothing Then Continue For
            b.Size = New Size(size, size)
            b.Location = New Point(right - size, Math.Max(0, (CaptionHeight - size) \ 2))
            b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            b.BringToFront()
            right -= size + 2
        Next
    End Sub

    ''' <summary>
    ''' Caption of the program's windows: icon Logo at LeftOffset, the title lblLogoTop beside it,
    ''' the licensee text LogoLabel and the brand picture LogoPicture below the caption at the left.
    ''' </summary>
    Public Sub LogoParameterSet(ByVal Logo As PictureBox, ByVal LogoLabel As Label, ByVal lblLogoTop As Label, ByVal CaptionHeight As Integer, ByVal LeftOffset As Integer, ByVal LogoPicture As PictureBox)
        Logo.SizeMode = PictureBoxSizeMode.StretchImage
        Logo.Size = New Size(16, 16)
        Logo.Location = New Point(LeftOffset + 4, Math.Max(0, (CaptionHeight - 16) \ 2))
        Logo.BackColor = Color.Transparent
        lblLogoTop.AutoSize = False
        lblLogoTop.Location = New Point(Logo.Right + 4, Math.Max(0, (CaptionHeight - 15) \ 2))
        lblLogoTop.Size = New Size(100, 15)
        lblLogoTop.Font = MyFonts.FontSmallBold
        lblLogoTop.ForeColor = GUIColorText2
        lblLogoTop.BackColor = Color.Transparent
        LogoLabel.AutoSize = True
        LogoLabel.Location = New Point(LeftOffset + 4, CaptionHeight + 2)
        LogoLabel.Font = MyFonts.FontSmallest
        LogoLabel.ForeColor = GUIColorLogo
        LogoLabel.BackColor = Color.Transparent
        LogoPicture.SizeMode = PictureBoxSizeMode.Zoom
        LogoPicture.Location = New Point(LeftOffset + 4, LogoLabel.Bottom + 2)
        LogoPicture.BackColor = Color.Transparent
        For Each c As Control In New Control() {Logo, lblLogoTop, LogoLabel, LogoPicture}
            c.BringToFront()
        Next
    End Sub

    ''' <summary>Frame of the program's borderless windows, rounded by gGUIRadius.</summary>
    Public Sub PaintBorder(ByVal Rect As Rectangle, ByVal g As Graphics, ByVal frm As Form)
        Dim r As New Rectangle(Rect.X, Rect.Y, Rect.Width - 1, Rect.Height - 1)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Using p As New Pen(GUIColorBorder1, 2)
            If frm.WindowState = FormWindowState.Maximized Then
                g.DrawRectangle(p, r)
            Else
                g.DrawPath(p, roundOffRectangle(r, gGUIRadius))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Clicks a tool-strip item as .NET's PerformClick does: an enabled, available item raises its
    ''' owner's ItemClicked, then its Click. Mono's PerformClick raises only Click, and the menus and
    ''' tool strips of the main window tell their items apart in ItemClicked.
    ''' </summary>
    Public Sub PerformItemClick(ByVal Item As ToolStripItem)
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Item.PerformClick()
        ElseIf Item.Enabled AndAlso Item.Available Then
            If Not Item.Owner Is Nothing Then GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Item.Owner, New Object() {New ToolStripItemClickedEventArgs(Item)})
            Item.PerformClick()
        End If
    End Sub

    ''' <summary>Rounds the corners of a control (the volume window, the tool strip).</summary>
    Public Sub roundOffLabel(ByVal ctrl As Control, Optional ByVal Radius As Integer = -1)
        If Radius < 0 Then Radius = gGUIRadius
        ctrl.Region = New Region(roundOffRectangle(New Rectangle(0, 0, ctrl.Width, ctrl.Height), Radius))
    End Sub

#Region "Caption button glyphs (Paint handlers of the caption buttons)"
    Private Function GlyphRect(ByVal sender As Object, ByVal Margin As Integer) As Rectangle
        Dim r As Rectangle = CType(sender, Control).ClientRectangle
        r.Inflate(-Margin, -Margin)
        Return r
    End Function

    Private Sub DrawCross(ByVal e As PaintEventArgs, ByVal r As Rectangle, ByVal c As Color, ByVal w As Single)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Using p As New Pen(c, w)
            e.Graphics.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom)
            e.Graphics.DrawLine(p, r.Left, r.Bottom, r.Right, r.Top)
        End Using
    End Sub

    Public Sub WindowsClosePaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        DrawCross(e, GlyphRect(sender, 5), GUIColorText2, 2)
    End Sub

    ''' <summary>Close cross of the video window, drawn in the text colour.</summary>
    Public Sub WindowsClosePaint2(ByVal sender As Object, ByVal e As PaintEventArgs)
        DrawCross(e, GlyphRect(sender, 5), GUIColorText1, 2)
    End Sub

    ''' <summary>Small close cross of the pop-ups.</summary>
    Public Sub WindowsClosePaint_Communication(ByVal sender As Object, ByVal e As PaintEventArgs)
        DrawCross(e, GlyphRect(sender, 4), GUIColorText1, 1.5F)
    End Sub

    Public Sub WindowsMinimizePaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim r As Rectangle = GlyphRect(sender, 5)
        Using p As New Pen(GUIColorText2, 2)
            e.Graphics.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom)
        End Using
    End Sub

    Public Sub WindowsMaximizePaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim r As Rectangle = GlyphRect(sender, 5)
        Using p As New Pen(GUIColorText2, 1)
            e.Graphics.DrawRectangle(p, r)
            e.Graphics.DrawLine(p, r.Left, r.Top + 1, r.Right, r.Top + 1)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Fades a form in or out with a timer. Visible shows the form at opacity 0 and raises it to 1;
    ''' VisibleImmediate shows it at once. Hidden lowers the opacity to 0 and then applies the
    ''' hidden mode: Hide hides the form, Close closes it, Dispose disposes it, DoNothing leaves it
    ''' shown at opacity 0 (the callers treat opacity 0 as hidden). isVisible tells the last state
    ''' asked for. A FormClosing handler may cancel and call ChangeVisibilty again: Dispose and
    ''' DoNothing raise no further FormClosing, and a call made during our own Close is ignored.
    ''' A Notice is shown without taking the keyboard focus: the focused control keeps it.
    ''' </summary>
    Public Class clsSmoothVisibility
        Public Enum enumVisibility
            Hidden
            Visible
            VisibleImmediate
        End Enum

        Public Enum enumHiddenMode
            DoNothing
            Hide
            Close
            Dispose
        End Enum

        Public isVisible As Boolean
        Private Const FadeStep As Double = 0.1
        Private WithEvents FadeTimer As New Timer With {.Interval = 15}
        Private FadeForm As Form
        Private FadeTarget As enumVisibility
        Private FadeMode As enumHiddenMode
        Private InClose As Boolean

        Public Sub ChangeVisibilty(ByVal frm As Form, ByVal Visibility As enumVisibility, ByVal HiddenMode As enumHiddenMode, Optional ByVal Notice As Boolean = False)
            ' A FormClosing handler that cancels our own Close and asks again would loop.
            If InClose Then Exit Sub
            FadeTimer.Stop()
            FadeForm = frm
            FadeTarget = Visibility
            FadeMode = HiddenMode
            Select Case Visibility
                Case enumVisibility.VisibleImmediate
                    isVisible = True
                    frm.Opacity = 1
                    If Not frm.Visible Then frm.Show()
                Case enumVisibility.Visible
                    isVisible = True
                    If Not frm.Visible Then
                        frm.Opacity = 0
                        Dim focused As Control = If(Notice, FocusedControl(), Nothing)
                        frm.Show()
                        ' Show focuses the form it shows (Mono does so even for ShowWithoutActivation).
                        If focused IsNot Nothing AndAlso Not focused.Focus() Then focused.TopLevelControl.Focus()
                    End If
                    FadeTimer.Start()
                Case Else
                    isVisible = False
                    If frm.Visible AndAlso Not frm.IsDisposed Then FadeTimer.Start() Else FadeDone()
            End Select
        End Sub

        Private Sub FadeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FadeTimer.Tick
            Try
                If FadeTarget = enumVisibility.Visible Then
                    FadeForm.Opacity = Math.Min(1, FadeForm.Opacity + FadeStep)
                    If FadeForm.Opacity >= 1 Then FadeTimer.Stop()
                Else
                    FadeForm.Opacity = Math.Max(0, FadeForm.Opacity - FadeStep)
                    If FadeForm.Opacity <= 0 Then
                        FadeTimer.Stop()
                        FadeDone()
                    End If
                End If
            Catch
                FadeTimer.Stop()
            End Try
        End Sub

        ''' <summary>The control of the program's windows that holds the keyboard focus, or Nothing.</summary>
        Private Shared Function FocusedControl() As Control
            For Each f As Form In Application.OpenForms
                Dim c As Control = f
                Do While c IsNot Nothing AndAlso Not c.Focused AndAlso c.ContainsFocus
                    c = c.Controls.Cast(Of Control).FirstOrDefault(Function(child) child.ContainsFocus)
                Loop
                If c IsNot Nothing AndAlso c.Focused Then Return c
            Next
            Return Nothing
        End Function

        Private Sub FadeDone()
            Try
                Select Case FadeMode
                    Case enumHiddenMode.Hide : FadeForm.Hide()
                    Case enumHiddenMode.Close
                        InClose = True
                        FadeForm.Close()
                    Case enumHiddenMode.Dispose : FadeForm.Dispose()
                    Case enumHiddenMode.DoNothing
                        ' Mono on X11 can draw a form at Opacity 0, and it still takes clicks there.
                        If Type.GetType("Mono.Runtime") IsNot Nothing Then FadeForm.Hide()
                End Select
            Catch
            End Try
            InClose = False
        End Sub
    End Class

End Module
