''' <summary>
''' This user control pairs a message history box (RTFMessage) with an input box (RTFMessageSend),
''' topped by a formatting toolbar and an emoticon menu. One context menu serves both boxes. Its
''' Opening handler enables items based on which box opened it and on that box's selection, and
''' ItemClicked then acts on the same box through SourceControl. The toolbar buttons write styles
''' and colours to the input box's selection, while KeyUp and MouseUp read the selection back, so
''' the buttons follow the caret. The constructor fills in captions, images and renderers, and
''' Resize stacks the controls from the bottom up.
''' </summary>
Public Class UserInstantMessage

    Private Sub ContextMenuInstantMessage_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuInstantMessage.ItemClicked

        ' SourceControl is whichever control the menu was opened over, and the implicit conversion
        ' requires that to be a RichTextBox; any other control would throw here.
        Dim RTF As RichTextBox = ContextMenuInstantMessage.SourceControl


        ' Some cases match a literal name and others a designer item's Name; both compare against
        ' the clicked item's Name, so renaming an item in the designer breaks only the literal
        ' cases.
        Select Case e.ClickedItem.Name

            Case "CutToolStripMenuItem"
                RTF.Cut()

            Case "CopyToolStripMenuItem"
                RTF.Copy()

            Case "PasteToolStripMenuItem"
                RTF.Paste()

            Case "DeleteToolStripMenuItem"
                ' Assigning empty RTF to SelectedRtf removes the selection without touching the
                ' clipboard, unlike Cut.
                RTF.SelectedRtf = ""

            Case ClearWindowToolStripMenuItem.Name
                ' Any exception while clearing is swallowed, so a failed clear shows no error to
                ' the user.
                Try
                    RTF.Text = ""


                    ' delete message history
                    If RTF.Name = RTFMessage.Name Then write_instantmessage("XXX")

                Catch ex As Exception

                End Try

            Case InsertImageToolStripMenuItem.Name
                ' JPG comes first, so with the default FilterIndex of 1 the dialog opens filtered
                ' to .jpg files.
                OpenFileDialog1.Filter = "JPG (*.jpg)|*.jpg|GIF (*.gif)|*.gif|All files (*.*)|*.*"
                ' FileName is cleared first because the ShowDialog result is not checked, so a
                ' cancel passes an empty name on rather than the previously chosen file.
                OpenFileDialog1.FileName = ""

                OpenFileDialog1.ShowDialog()

                clsGeneral.InsertImageIntoRtb(RTF, OpenFileDialog1.FileName)

            ' These five zoom values are exactly the ones the Opening handler compares against,
            ' which is how the matching item gets its check mark next time.
            Case ToolStripMenuItemZoom25.Name
                RTF.ZoomFactor = 0.25

            Case ToolStripMenuItemZoom50.Name
                RTF.ZoomFactor = 0.5

            Case ToolStripMenuItemZoom100.Name
                RTF.ZoomFactor = 1.0

            Case ToolStripMenuItemZoom200.Name
                RTF.ZoomFactor = 2.0

            Case ToolStripMenuItemZoom400.Name
                RTF.ZoomFactor = 4.0


        End Select

    End Sub

    Private Sub ToolStripDropDownEmoticons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDropDownEmoticons.Click

    End Sub

    ''' <summary>
    ''' The emoticon is inserted by putting its image on the clipboard and pasting at the input
    ''' box's caret, which replaces whatever the user had on the clipboard.
    ''' </summary>
    Private Sub ContextMenuEmoticons_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuEmoticons.ItemClicked
        Select Case e.ClickedItem.Name
            Case "lll"

            Case Else

        End Select

        Clipboard.SetImage(e.ClickedItem.Image)
        RTFMessageSend.Paste()
    End Sub

    Private Sub ContextMenuEmoticons_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuEmoticons.Opening
        Try
            ' The menu is rebuilt on every opening from ImageListEmoticons, so it always matches
            ' the image list. The items are image-only, so the click handler works from their
            ' Image.
            ContextMenuEmoticons.Items.Clear()
            For Each item As Image In ImageListEmoticons.Images
                Dim dd As New ToolStripMenuItem

                dd.Image = item
                dd.DisplayStyle = ToolStripItemDisplayStyle.Image

                ContextMenuEmoticons.Items.Add(dd)

            Next
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first because it creates every control touched below. Each
    ''' group of assignments has its own Try, so a failed lookup in one group still leaves the other
    ''' groups applied.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' Add any initialization after the InitializeComponent() call.
            ToolStripButtonBackColor.ToolTipText = arrRes(SettingsBS.resvar, 1404)
            ToolStripButtonForeColor.ToolTipText = arrRes(SettingsBS.resvar, 1405)
            ' The font caption reuses a menu-style resource and strips the ellipsis and
            ' accelerator marker, for example turning "&Font..." into "Font".
            ToolStripButtonFont.ToolTipText = arrRes(SettingsBS.resvar, 653).Replace("...", "").Replace("&", "")
            ToolStripButtonFont.Text = ToolStripButtonFont.ToolTipText
            ToolStripButtonBold.ToolTipText = arrRes(SettingsBS.resvar, 1406)
            ToolStripButtonUnderlined.ToolTipText = arrRes(SettingsBS.resvar, 1407)
            ToolStripButtonItalic.ToolTipText = arrRes(SettingsBS.resvar, 1408)
            ToolStripDropDownEmoticons.ToolTipText = arrRes(SettingsBS.resvar, 1409)

            lblMessage.Text = arrRes(SettingsBS.resvar, 1410)
            lblSend.Text = arrRes(SettingsBS.resvar, 1411)
        Catch ex As Exception

        End Try

        Try
            CutToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1401)
            CopyToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 956)
            PasteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 957)
            DeleteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 75)
            InsertImageToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1403)
            ClearWindowToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1402)
        Catch ex As Exception

        End Try

        Try
            ToolStripDropDownEmoticons.Image = ImageListEmoticons.Images("Smiley1")
            ToolStripButtonBold.Image = ImageListToolbar.Images("BOLD")
            ToolStripButtonUnderlined.Image = ImageListToolbar.Images("UNDERLINED")
            ToolStripButtonItalic.Image = ImageListToolbar.Images("ITALICS")
        Catch ex As Exception

        End Try

        Try

            ToolStripEmoticons.BackColor = Color.WhiteSmoke
            ' Both context menus get the same renderer and background, so they look the same as
            ' the toolbar's WhiteSmoke strip.
            ContextMenuEmoticons.Renderer = New MainForm.myRenderer2
            ContextMenuEmoticons.BackColor = Color.WhiteSmoke


            ContextMenuInstantMessage.Renderer = New MainForm.myRenderer2
            ContextMenuInstantMessage.BackColor = Color.WhiteSmoke
        Catch

        End Try


        Try
            lblMessage.Font = MyFonts.FontNormal
            lblSend.Font = MyFonts.FontNormal

        Catch

        End Try

        Try
            lblSend.Refresh()
            ' This first placement uses a 30 pixel gap after the label; Resize later places the
            ' toolbar again with a 10 pixel gap.
            ToolStripEmoticons.Left = lblSend.Left + lblSend.Width + 30

        Catch

        End Try
    End Sub


    Friend RTFHelper As New RichTextBox

    Private Sub ToolStripButtonUnderlined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUnderlined.Click
        Try


            ' A new Font is built from the selection's font with only the underline bit changed:
            ' Bold|Italic with underline on becomes Bold|Italic|Underline, and off clears just
            ' that bit. A selection with mixed fonts has no SelectionFont, so the exception is
            ' swallowed and nothing changes.
            If ToolStripButtonUnderlined.Checked = True Then
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style Or FontStyle.Underline)

            Else
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style And Not FontStyle.Underline)

            End If
        Catch

        End Try
    End Sub

    Private Sub ToolStripButtonItalic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonItalic.Click
        Try
            ' Same bit toggle as underline, applied to Italic; the other style bits are kept.
            If ToolStripButtonItalic.Checked = True Then
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style Or FontStyle.Italic)

            Else
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style And Not FontStyle.Italic)

            End If
        Catch

        End Try
    End Sub

    Private Sub ToolStripButtonBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonBold.Click
        Try
            ' Same bit toggle as underline, applied to Bold; the other style bits are kept.
            If ToolStripButtonBold.Checked = True Then
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style Or FontStyle.Bold)

            Else
                RTFMessageSend.SelectionFont = New Font(RTFMessageSend.SelectionFont, RTFMessageSend.SelectionFont.Style And Not FontStyle.Bold)

            End If
        Catch

        End Try
    End Sub

    Private Sub ToolStripButtonForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonForeColor.Click
        Try
            ' One ColorDialog serves both colours. It is seeded from the button; a cancel changes
            ' nothing.
            ColorDialogForeColor.Color = ToolStripButtonForeColor.ForeColor
            If ColorDialogForeColor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            ToolStripButtonForeColor.ForeColor = ColorDialogForeColor.Color
            RTFMessageSend.SelectionColor = ToolStripButtonForeColor.ForeColor
        Catch

        End Try
    End Sub

    Private Sub ToolStripButtonBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonBackColor.Click
        Try
            ' The background colour reuses the foreground dialog, seeded from the button's
            ' BackColor, so each button shows the last colour applied through it.
            ColorDialogForeColor.Color = ToolStripButtonBackColor.BackColor
            If ColorDialogForeColor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            ToolStripButtonBackColor.BackColor = ColorDialogForeColor.Color
            RTFMessageSend.SelectionBackColor = ToolStripButtonBackColor.BackColor
        Catch

        End Try
    End Sub

    Private Sub ToolStripButtonFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFont.Click
        Try
            ' A cancel leaves the selection and the button as they are.
            If FontDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            ' The chosen Font replaces the selection's font including its style, but the Bold,
            ' Italic and Underline buttons stay as they were until the next KeyUp or MouseUp syncs
            ' them.
            RTFMessageSend.SelectionFont = FontDialog1.Font
            ToolStripButtonFont.Font = FontDialog1.Font
            ToolStripButtonFont.Text = FontDialog1.Font.Name
        Catch

        End Try
    End Sub

    Private Sub RTFMessageSend_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RTFMessageSend.KeyUp
        Try


            ' Syncs every toolbar control with the font and colours at the caret or selection.
            ' With mixed fonts SelectionFont is Nothing, the first line throws, and none of the
            ' later buttons are updated.
            ToolStripButtonFont.Font = RTFMessageSend.SelectionFont
            ToolStripButtonFont.Text = RTFMessageSend.SelectionFont.Name
            ToolStripButtonBold.Checked = RTFMessageSend.SelectionFont.Bold
            ToolStripButtonUnderlined.Checked = RTFMessageSend.SelectionFont.Underline
            ToolStripButtonItalic.Checked = RTFMessageSend.SelectionFont.Italic
            ToolStripButtonForeColor.ForeColor = RTFMessageSend.SelectionColor
            ToolStripButtonBackColor.BackColor = RTFMessageSend.SelectionBackColor

        Catch

        End Try


    End Sub

    Private Sub RTFMessageSend_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTFMessageSend.MouseUp
        ' The KeyUp handler never reads its event argument, so passing Nothing lets mouse clicks
        ' reuse the same sync.
        RTFMessageSend_KeyUp(sender, Nothing)
    End Sub

    Private Sub ContextMenuInstantMessage_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuInstantMessage.Opening
        Dim f As Single

        Try
            Dim RTF As RichTextBox = ContextMenuInstantMessage.SourceControl


            ' All items are reset before narrowing because the same menu items are shared by both
            ' boxes and keep their state from the last opening.
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
            PasteToolStripMenuItem.Enabled = True
            ClearWindowToolStripMenuItem.Enabled = True
            InsertImageToolStripMenuItem.Enabled = True

            If RTF.SelectionLength > 0 Then
                CopyToolStripMenuItem.Enabled = True
                CutToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            End If

            ' Over the history box only Copy (when text is selected), Clear Window and zoom stay
            ' usable; anything that would change its content is disabled.
            If RTF.Name = RTFMessage.Name Then
                PasteToolStripMenuItem.Enabled = False
                CutToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
                InsertImageToolStripMenuItem.Enabled = False
            End If

            ' All zoom checks are cleared first, so a zoom not in the list of five leaves none
            ' checked.
            ToolStripMenuItemZoom25.Checked = False
            ToolStripMenuItemZoom50.Checked = False
            ToolStripMenuItemZoom100.Checked = False
            ToolStripMenuItemZoom200.Checked = False
            ToolStripMenuItemZoom400.Checked = False

            f = RTF.ZoomFactor

            ' Exact floating-point comparison is reliable here because these values are exactly
            ' what ItemClicked assigns.
            If f = 0.25 Then
                ToolStripMenuItemZoom25.Checked = True

            ElseIf f = 0.5 Then
                ToolStripMenuItemZoom50.Checked = True

            ElseIf f = 1.0 Then
                ToolStripMenuItemZoom100.Checked = True

            ElseIf f = 2.0 Then
                ToolStripMenuItemZoom200.Checked = True

            ElseIf f = 4.0 Then
                ToolStripMenuItemZoom400.Checked = True

            End If

        Catch

        End Try

    End Sub

    Private Sub RTFMessageSend_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTFMessageSend.TextChanged
    End Sub

    Private Sub UserInstantMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub UserInstantMessage_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' The history box fills the width less 1 pixel. Its height is what remains above the
            ' input box and toolbar, e.g. 300 high, input 80, toolbar 25, top 20 gives
            ' 300-80-25-20-3 = 172.
            RTFMessage.Width = Me.Width - RTFMessage.Left - 1
            RTFMessage.Height = Me.Height - RTFMessageSend.Height - ToolStripEmoticons.Height - RTFMessage.Top - 3
            RTFMessageSend.Width = RTFMessage.Width
            ' The input box is pinned 1 pixel above the bottom edge, and the label sits directly
            ' above it.
            RTFMessageSend.Top = Me.Height - RTFMessageSend.Height - 1
            RTFMessageSend.BringToFront()
            lblSend.Top = RTFMessageSend.Top - lblSend.Height


            ToolStripEmoticons.BringToFront()
            ' The height is fixed before Top is computed, so the toolbar lies exactly on the input
            ' box's top edge.
            ToolStripEmoticons.Height = 25
            ToolStripEmoticons.Left = lblSend.Left + lblSend.Width + 10
            ToolStripEmoticons.Top = RTFMessageSend.Top - ToolStripEmoticons.Height
            ToolStripEmoticons.Width = Me.Width - ToolStripEmoticons.Left - 1

            ' When the control is too short for the label, the input box and 25 pixels, the
            ' history box and its label are hidden. With a 15 pixel label and an 80 pixel input
            ' box, this happens below 120.
            If Me.Height < lblSend.Height + RTFMessageSend.Height + 25 Then
                RTFMessage.Visible = False
                lblMessage.Visible = False
            Else
                RTFMessage.Visible = True
                lblMessage.Visible = True
            End If

        Catch

        End Try
    End Sub

End Class
