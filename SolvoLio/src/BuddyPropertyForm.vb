''' <summary>
''' A property dialog that lets the user edit one buddy's display name, background colour and, for
''' queue entries, ACD group, and writes the result back to the shared buddy data and the main
''' window's cells. The caller sets Buddy before the form is shown; Load copies its values into the
''' controls, and the OK button copies them back, calls Buddies.ReplaceBuddy and
''' ReplaceBuddyInField, and repaints that buddy's cell. ACD groups are slots in the global
''' garrACDgroups array, where a blank slot is free and a filled slot holds the phone number
''' assigned to it. Closing only hides the form, so an instance can be shown again.
''' </summary>
Public Class BuddyPropertyForm


    ''' <summary>
    ''' Working copy of the edited buddy; its CellListIndex picks which main-window cell, panel and
    ''' ACD checkmark are updated on OK.
    ''' </summary>
    Public Buddy As AllBuddies.strucBuddy

    ''' <summary>
    ''' Hides the form instead of letting it close, so each close request leaves the instance alive.
    ''' </summary>
    Friend SmoothVisibility As New clsSmoothVisibility

    Private Sub BuddyPropertyForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a Windows shutdown or an Application.Exit lets the form really close, so it cannot
        ' block either one.
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        ' Every other close, including Escape, OK and Cancel, is cancelled here and turned into a
        ' hide.
        e.Cancel = True
        SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.DoNothing)
    End Sub

    Private Sub BuddyPropertyForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Close only reaches FormClosing, so Escape hides the form without saving
                    ' anything, just like Cancel.
                    Me.Close()
            End Select
        Catch
        End Try
    End Sub

    Private Sub BuddyPropertyForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim f As Integer
        Dim sBuddy As String

        Try
        Catch
        End Try

        Try
            ToolStripButtonCancel.Text = arrRes(SettingsBS.resvar, 31)
            ToolStripButtonOK.Text = arrRes(SettingsBS.resvar, 30)
            lblACDgroup.Text = arrRes(SettingsBS.resvar, 181) & ":"
            lblBuddyName.Text = arrRes(SettingsBS.resvar, 1311)
            ' The resource text has a trailing ellipsis and an ampersand mnemonic from its menu
            ' use, and both are stripped before the colon is added. For example, "&Colour..."
            ' becomes "Colour:".
            lblBackColor.Text = arrRes(SettingsBS.resvar, 652).Replace("...", "").Replace("&", "") & ":"
        Catch ex As Exception
        End Try

        Try
            ToolStripOKCancel.Font = MyFonts.FontNormal
            ToolStripButtonCancel.Font = MyFonts.FontNormal
            ToolStripButtonOK.Font = MyFonts.FontNormal
        Catch
        End Try

        Try
            Me.cpBackcolor.BackColor = Me.Buddy.ColorBase
            Me.cpBackcolor.Cursor = Cursors.Hand

            Me.txtBuddyName.Text = Me.Buddy.BuddyName

            Me.UserDataDisplay1.ViewSmall = False
            Me.UserDataDisplay1.DetailButtonText = arrRes(SettingsBS.resvar, 1310)
            Me.UserDataDisplay1.DetailButtonVisible = True
            Me.UserDataDisplay1.OpenInPhonebookVisible = True
            Me.UserDataDisplay1.AddToPhonebookVisible = True
            Me.UserDataDisplay1.FillWithData(Me.Buddy.PhonebookData, True)
            ' The phonebook entry is shown read-only here; only the name, colour and ACD group can
            ' be saved from this form.
            Me.UserDataDisplay1.AllowedEdit = False
        Catch
        End Try

        Try
            Me.ToolStripOKCancel.Renderer = New MainForm.Renderer_OKCancel
            Me.ToolStripOKCancel.BackColor = GUIColorToolbar
        Catch
        End Try


        Try
            ' The ACD group box is enabled only for phonebook entries with the Queue attribute.
            Select Case Me.Buddy.PhonebookData.Attribute
                Case AllPhoneBooks.enumAttribute.Queue
                    Me.cboACDgroup.DropDownHeight = 220
                    Me.cboACDgroup.Items.Clear()
                    Me.cboACDgroup.Items.Add("")
                    ' The list holds a blank entry and then the index of each free slot. For
                    ' example, with slots {"", "555", Nothing}, the items are "", "0" and "2".
                    For f = 0 To UBound(garrACDgroups)
                        Try
                            ' A Nothing slot is set to "" in the global array so that Trim cannot
                            ' fail and later code sees it as free.
                            If garrACDgroups(f) Is Nothing Then garrACDgroups(f) = ""
                            If garrACDgroups(f).Trim.Length = 0 Then Me.cboACDgroup.Items.Add(CStr(f))
                        Catch
                        End Try
                    Next

                    ' The buddy's own slot holds its number, so the loop above left it out; it is
                    ' appended here so that the current group can be shown and picked again.
                    If Me.Buddy.ACDgroup.Trim.Length > 0 Then
                        Me.cboACDgroup.Text = Me.Buddy.ACDgroup


                        Dim customerPhonesExists As Boolean = False

                        For Each sBuddy In Me.cboACDgroup.Items
                            If sBuddy = Me.Buddy.ACDgroup Then
                                customerPhonesExists = True
                            End If
                        Next

                        If Not customerPhonesExists Then
                            Me.cboACDgroup.Items.Add(Me.Buddy.ACDgroup)
                        End If
                    Else
                        Try
                            Me.cboACDgroup.Text = ""
                        Catch
                        End Try
                    End If

                    Me.lblACDgroup.Enabled = True
                    Me.cboACDgroup.Enabled = True

                Case Else

                    Me.lblACDgroup.Enabled = False
                    Me.cboACDgroup.Enabled = False

            End Select
        Catch
        End Try
    End Sub


    Private Sub BuddyPropertyForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        '##############################################################################################################################
        '1st line
        '##############################################################################################################################
        Dim lColor2 As New Pen(GUIColor2)
        Dim lColorBorder2 As New Pen(GUIColorBorder2)
        Dim nY As Integer = 0
        ' Each separator is two pixels high, one line in GUIColor2 above one in GUIColorBorder2,
        ' drawn at the top edge and 12 pixels above the OK/Cancel strip.
        e.Graphics.DrawLine(lColor2, 0, nY, Me.Width, nY)
        e.Graphics.DrawLine(lColorBorder2, 0, nY + 1, Me.Width, nY + 1)
        nY = Me.ToolStripOKCancel.Top - 12
        e.Graphics.DrawLine(lColor2, 0, nY, Me.Width, nY)
        e.Graphics.DrawLine(lColorBorder2, 0, nY + 1, Me.Width, nY + 1)
        lColor2.Dispose()
        lColorBorder2.Dispose()
    End Sub

    Private Sub cpBackcolor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cpBackcolor.Click
        Try
            ' The dialog's result is not checked, so setting its colour first makes Cancel give
            ' back the current colour unchanged.
            Me.ColorDialogBack.Color = Me.cpBackcolor.BackColor
            Me.ColorDialogBack.ShowDialog()

            cpBackcolor.BackColor = Me.ColorDialogBack.Color
            ' The hover colour is set to the same value so the swatch keeps the chosen colour
            ' under the mouse.
            cpBackcolor.BackColorHot2 = Me.cpBackcolor.BackColor
            cpBackcolor.Invalidate()

        Catch
        End Try
    End Sub

    Private Sub cpBackcolor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles cpBackcolor.Paint

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ToolStripOKCancel_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripOKCancel.ItemClicked

        Select Case e.ClickedItem.Name
            Case ToolStripButtonOK.Name
                Dim f As Integer
                Dim st As AllBuddies.strucBuddyGraphicsData

                Try
                    ' Each slot holding this buddy's number is cleared first, so choosing a new
                    ' group or the blank entry frees the old slot.
                    For f = 0 To UBound(garrACDgroups)
                        If garrACDgroups(f) = Me.Buddy.PhonebookData.Number Then
                            garrACDgroups(f) = ""
                        End If
                    Next
                Catch
                End Try

                Try
                    If Me.cboACDgroup.Text.Trim.Length > 0 Then
                        ' Val reads the leading number from the text, so "2" gives slot 2 and text
                        ' with no leading digits gives 0. An index past UBound raises, which the
                        ' Catch swallows, so the checkmark is not changed.
                        garrACDgroups(CInt(Val(Me.cboACDgroup.Text.Trim))) = Me.Buddy.PhonebookData.Number

                        ' The checkmark on the buddy's cell shows whether it now has an ACD group.
                        MainWindow.CellCheckACD(Me.Buddy.CellListIndex).Visible = True
                    Else
                        MainWindow.CellCheckACD(Me.Buddy.CellListIndex).Visible = False
                    End If
                Catch
                End Try

                Try
                    ' The trimmed text is stored even if the slot assignment above failed.
                    Me.Buddy.ACDgroup = Me.cboACDgroup.Text.Trim
                Catch
                End Try

                Try
                    ' Brought to front so the checkmark stays visible over the cell's other
                    ' controls.
                    MainWindow.CellCheckACD(Me.Buddy.CellListIndex).BringToFront()
                Catch
                End Try

                Me.Buddy.ColorBase = Me.cpBackcolor.BackColor
                Me.Buddy.BuddyName = Me.txtBuddyName.Text
                Buddies.ReplaceBuddy(Me.Buddy)
                Buddies.ReplaceBuddyInField(Me.Buddy)

                '// Grafik aktualisieren
                Try
                    ' The colours and icon are worked out for the Unknown connection state and do
                    ' not depend on the buddy's current call state.
                    st = Buddies.GetIconAndBackColor(Me.Buddy, AllCommunications.enumConnectionState.Unknown)
                    CType(MainWindow.CellPanelList(Me.Buddy.CellListIndex), CustomPanelControl.CustomPanel).BackColor = st.BackColor
                    ' BackColor2 is set to Transparent so the panel shows only the new base
                    ' colour.
                    CType(MainWindow.CellPanelList(Me.Buddy.CellListIndex), CustomPanelControl.CustomPanel).BackColor2 = Color.Transparent
                    CType(MainWindow.CellPicCallState(Me.Buddy.CellListIndex), PictureBox).Image = MainWindow.ImageListGeneral15_Buddy.Images(st.ImageKey)
                Catch
                End Try

                Me.Close()

            Case ToolStripButtonCancel.Name
                ' Nothing is written back on Cancel; the global slots and the Buddy field keep
                ' their earlier values.
                Me.Close()
        End Select
    End Sub
End Class
