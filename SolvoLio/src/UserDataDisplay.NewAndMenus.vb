' Builds the constructor and event handlers of a user control that shows and edits one phone
' contact. The constructor styles menus and tool strips, loads localized texts and images, and
' wires mouse handlers, then calls load_UserData last. Picking an attribute from the menu, or
' typing a number, changes the attribute held in PhoneData_Interim and the icon on cmdAttribute.
' Changes to the name or phone refresh the compact name label and the default portrait. Outlook
' recipient lookups and the phonebook menus are passed on to the Outlook helper, Books and
' MainWindow.
Imports TAPI3Lib
Imports System.Web
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports JTSDK

Partial Public Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Each setup step has its own Try so that one failing step does not skip the others. The order
    ''' matters: editing is turned off first, and load_UserData runs only after every control has
    ''' been set up.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            ' cmdAttribute_MouseDown checks boolAllowEdit, so the attribute menu cannot open until
            ' editing is turned on again.
            Me.boolAllowEdit = False
            SetEdit(Me.boolAllowEdit)
            ContextMenuStripAttribute.Renderer = New MainForm.myRenderer2
            ContextMenuStripAttribute.BackColor = Color.GhostWhite

            ContextMenuDuplicateData.Renderer = New MainForm.Renderer_ToolStrip
            ContextMenuDuplicateData.BackColor = Color.GhostWhite


            Try
                ' The server combo gets items only when the global server list exists; otherwise
                ' it stays empty.
                If garrTSAPIServerList IsNot Nothing Then cboServer.Items.AddRange(garrTSAPIServerList)
            Catch
            End Try
        Catch
        End Try
        Try
            ToolStripSwitch.Renderer = New MainForm.myRenderer2
        Catch
        End Try

        Try
            ' The default icon sits at a fixed position over PictureBox1.
            PictureBoxDefaultIcon.Location = New Point(286, 23)
            ' The overlay icon uses the same mouse handlers as PictureBox1, so hovering or
            ' clicking it acts like the picture underneath.
            AddHandler PictureBoxDefaultIcon.MouseEnter, AddressOf PictureBox1_MouseEnter
            AddHandler PictureBoxDefaultIcon.MouseLeave, AddressOf PictureBox1_MouseLeave
            AddHandler PictureBoxDefaultIcon.MouseDown, AddressOf PictureBox1_MouseDown
        Catch
        End Try
        Try
            AddHandler lblDetailName.Click, AddressOf UserDataDisplay_Click
        Catch
        End Try

        Try
            ' Info's image is replaced again later from MainWindow's image list; the later
            ' assignment wins.
            Info.Image = ImageList24.Images.Item("INFO")
            OLContacts.Image = ImageListMSOutlook32.Images.Item("CONTACT")
            OLCalendar.Image = ImageList24.Images.Item("CALENDAR")
            Map.Image = ImageListMSOutlook32.Images.Item("MAP")
        Catch ex As Exception
        End Try


        Try
            ' Replace removes the "&" mnemonic markers that the resource strings carry. The
            ' address label also gets a colon added. The phonebook texts set further down keep
            ' their markers.
            Me.OLContacts.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_OL_PHONEBOOK).Replace("&", "")
            Me.OLCalendar.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_OL_CALENDAR).Replace("&", "")
            Me.Info.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_DET_INFO).Replace("&", "")
            Me.MoreData.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_TOOLTIP_DUPLICATES).Replace("&", "")
            Me.Map.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_TOOLTIP_MAP1).Replace("&", "")
            Me.lblAddress.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_Address).Replace("&", "") & ":"

            Me.TSButtonAddress.ToolTipText = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_Address).Replace("&", "")
            Me.TSButtonGeneral.ToolTipText = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_ATTRIBUTE_GENERAL).Replace("&", "")

        Catch ex As Exception
        End Try
        Try
            ' Menu texts and images come from Books, the same source cmdAttribute uses, so the
            ' menu entries match the button's icon for each attribute.
            Me.BusinessToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Business)
            Me.UndefinedToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Undefined)
            Me.InternToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Intern)
            Me.FaxToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Fax)
            Me.HomeToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Home)
            Me.MobileToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Mobile)
            Me.QueueToolStripMenuItem.Text = Books.GetAttributeText(AllPhoneBooks.enumAttribute.Queue)

            Me.BusinessToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Business, False)
            Me.UndefinedToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Undefined, False)
            Me.InternToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Intern, False)
            Me.FaxToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Fax, False)
            Me.HomeToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Home, False)
            Me.MobileToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Mobile, False)
            Me.QueueToolStripMenuItem.Image = Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Queue, False)
        Catch
        End Try
        Try
            OpenInPhonebook.Font = MyFonts.FontSmall
            Me.AddToPhonebook.Font = MyFonts.FontSmall
        Catch
        End Try
        Try
            OpenInPhonebook.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_TOOLTIP_PHONEBOOK1)
            AddToPhonebook.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_TOOLTIP_PHONEBOOK2)
            lblOptions.Text = arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_TOOLTIP_PHONEBOOK3)

        Catch
        End Try
        Try
            ContextMenuStripDeletePicture.Renderer = New MainForm.myRenderer2
            ContextMenuItem_DeletePicture.Image = MainForm.ImageListGeneral16.Images("DELETE")
            ContextMenuStripDeletePicture.BackColor = Color.GhostWhite
        Catch
        End Try
        Try
            ToolStrip1.Renderer = New MainForm.Renderer_OKCancel
        Catch ex As Exception
        End Try
        Try
            ContextMenuAddToPhonebook.BackColor = Color.WhiteSmoke
            ContextMenuAddToPhonebook.Renderer = New MainForm.myRenderer2
        Catch
        End Try

        Try
            ToolStripDetail.Renderer = New MainForm.myRenderer2
            ToolStripDetail.Font = MyFonts.FontSmallUnderline
            ToolStripButtonDetail.Font = MyFonts.FontSmallUnderline
            ToolStripButtonOpenPhonebook.Font = MyFonts.FontSmallUnderline
        Catch
        End Try
        Try
            ' Lines the right edge of the switch strip up with PictureBox1's right edge, then
            ' moves it 16 px right. For example, picture Left 10 and Width 100 with a switch 50
            ' wide gives 10+100-50+16 = 76.
            ToolStripSwitch.Left = PictureBox1.Left + PictureBox1.Width - ToolStripSwitch.Width + 16
        Catch ex As Exception
        End Try
        Try
            ' Starts in the full view; ToolStripButtonDetail later switches between the two views.
            Me.SetSmall(False)
        Catch
        End Try
        Try
            Info.Enabled = False
        Catch
        End Try

        Try

            lblCustomerID.Text = ""
            ToolStripButtonDetail.Text = ""
        Catch
        End Try
        Try
            lblCustomerID.Font = MyFonts.FontBigBold
        Catch
        End Try

        Try
            lblDetailName.Font = MyFonts.FontBigBold
            lblDetailName.ForeColor = GUIColorText1
        Catch
        End Try


        Try
            CustomPanel2.BackColor2 = Color.Transparent
            CustomPanel2.BackColor = Color.Transparent
            ' The four corner values are added together so that every corner of the panel is
            ' rounded, with a curvature of 5.
            CustomPanel2.CurveMode = CustomPanelControl.CornerCurveMode.TopLeft + CustomPanelControl.CornerCurveMode.TopRight _
                                + CustomPanelControl.CornerCurveMode.BottomLeft + CustomPanelControl.CornerCurveMode.BottomRight

            CustomPanel2.Curvature = 5
            CustomPanel2.GradientMode = CustomPanelControl.LinearGradientMode.ForwardDiagonal
        Catch
        End Try


        Try
            Me.MoreData.Image = MainWindow.ImageListGeneral24.Images.Item("DUPLICATEWARNING")
        Catch ex As Exception
        End Try

        Try
            Me.Info.Image = MainWindow.ImageListGeneral24.Images.Item("INFO")
        Catch ex As Exception
        End Try

        Try
            ' ToolStrip1 is moved onto the control itself so it floats above CustomPanel1. Its
            ' position is converted by adding CustomPanel1's offset: it goes just right of
            ' lblOptions and 10 px higher.
            Me.ToolStrip1.Parent = Me
            Me.ToolStrip1.Font = MyFonts.FontSmall
            Me.ToolStrip1.Left = CustomPanel1.Left + Me.lblOptions.Left + lblOptions.Width
            Me.ToolStrip1.Top = CustomPanel1.Top + Me.lblOptions.Top - 10
            Me.ToolStrip1.BringToFront()
        Catch ex As Exception

        End Try

        ' Loads the record only after all styling and handlers are in place.
        load_UserData(Me)
    End Sub

#Region "Attribute Handling"
    ''' <summary>
    ''' Matches the clicked item's name to an attribute. Any other name, including the Undefined
    ''' item, gives Undefined. Only PhoneData_Interim changes here, while cboPhone_KeyUp sets both
    ''' PhoneData and PhoneData_Interim.
    ''' </summary>
    Private Sub ContextMenuStripAttribute_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripAttribute.ItemClicked

        Dim s As String = e.ClickedItem.Name

        If s = Me.BusinessToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Business
        ElseIf s = Me.MobileToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Mobile
        ElseIf s = Me.HomeToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Home
        ElseIf s = Me.FaxToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Fax
        ElseIf s = Me.InternToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Intern
        ElseIf s = Me.QueueToolStripMenuItem.Name Then
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Queue
        Else
            PhoneData_Interim.Attribute = AllPhoneBooks.enumAttribute.Undefined
        End If

        Me.cmdAttribute.Image = Books.GetAttributeImage(PhoneData_Interim.Attribute, False)
        SetAttributeToolTip(PhoneData_Interim.Attribute)
    End Sub


    ''' <summary>
    ''' Opens the attribute menu at the click point on the button, but only while editing is
    ''' allowed.
    ''' </summary>
    Private Sub cmdAttribute_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAttribute.MouseDown
        If boolAllowEdit Then
            ContextMenuStripAttribute.Show(CType(sender, Control), e.Location)
        End If
    End Sub
    Private Sub cmdAttribute_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAttribute.MouseEnter
        ' The hand cursor appears only when AllowedEdit is true; MouseLeave always puts the arrow
        ' back.
        If AllowedEdit = True Then
            sender.Cursor = Cursors.Hand
        End If
    End Sub
    Private Sub cmdAttribute_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAttribute.MouseLeave
        sender.Cursor = Cursors.Arrow
    End Sub
#End Region

#Region "SetSmall"
    ''' <summary>
    ''' Picks the label text in this order: name, then phone number, then the localized "no name"
    ''' text between dashes. Any exception leaves the label blank.
    ''' </summary>
    Private Sub SetSmallNameField()
        ' Fill the Detail Name & Number
        Try
            If Me.txtName.Text.Length > 0 Then
                Me.lblDetailName.Text = Me.txtName.Text
            ElseIf Me.cboPhone.Text.Length > 0 Then
                Me.lblDetailName.Text = Me.cboPhone.Text
            Else
                Me.lblDetailName.Text = "--- " & arrRes(SettingsBS.resvar, resResourceLoader.LangEnum.RT_AllData_NoName) & " ---"
            End If
        Catch
            Me.lblDetailName.Text = ""
        End Try
    End Sub
#End Region

#Region "Text Changed"


    ''' <summary>
    ''' The portrait depends on the name, so both the label and the picture are refreshed on every
    ''' name change.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        SetSmallNameField()
        checkPictureVisibility()
    End Sub

#End Region

    ''' <summary>
    ''' Any key other than "WOMAN", including an empty key after a failure, gives the man image. In
    ''' the small view the image is assigned but hidden. With the general tab checked, the overlay
    ''' shows only when PictureBox1 has no picture, sized 7 px narrower and 6 px shorter than it
    ''' (100x120 becomes 93x114). Otherwise both pictures are hidden.
    ''' </summary>
    Public Sub checkPictureVisibility()

        Dim imgToUse As Image
        Dim strKey As String = ""

        Try
            strKey = GetManWomanImageKey(txtName.Text)

            Select Case strKey
                Case "WOMAN"
                    imgToUse = MainWindow.imgWoman.Image
                Case Else
                    imgToUse = MainWindow.imgMan.Image
            End Select


            PictureBoxDefaultIcon.MaximumSize = PictureBox1.Size
            PictureBoxDefaultIcon.SizeMode = PictureBoxSizeMode.StretchImage

            If boolViewSmall Then
                PictureBoxDefaultIcon.Image = imgToUse
                PictureBoxDefaultIcon.Visible = False
                PictureBoxDefaultIcon.BringToFront()
            ElseIf TSButtonGeneral.Checked Then
                Me.PictureBox1.Visible = True
                PictureBoxDefaultIcon.Size = PictureBox1.Size
                PictureBoxDefaultIcon.Height -= 6
                PictureBoxDefaultIcon.Width -= 7

                If PictureBox1.Image Is Nothing Then
                    PictureBoxDefaultIcon.Image = imgToUse
                    PictureBoxDefaultIcon.Visible = True
                    PictureBoxDefaultIcon.BringToFront()
                Else
                    PictureBoxDefaultIcon.Image = Nothing
                    PictureBoxDefaultIcon.Visible = False
                End If
            Else
                Me.PictureBoxDefaultIcon.Visible = False
                Me.PictureBox1.Visible = False
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The window is shown and the dialog opened in separate Try blocks, so the edit dialog for the
    ''' original record's ID is still tried if showing the window fails.
    ''' </summary>
    Private Sub OpenInPhonebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenInPhonebook.Click
        Try
            MainWindow.MainWindow_Visible(True)
        Catch
        End Try
        Try
            Books.OpenEditDialogbyDataGUID(PhoneData_Original.ID)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The clicked item's Tag holds a phonebook-and-data pair. The values now on screen are written
    ''' into its Data with Save behaviour, and then the click is passed on to Books' own handler.
    ''' </summary>
    Private Sub ContextMenuAddToPhonebook_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuAddToPhonebook.ItemClicked

        Try
            Dim mED As AllPhoneBooks.clsPhonebookAndData
            mED = CType(e.ClickedItem.Tag, AllPhoneBooks.clsPhonebookAndData)

            GetViewedPhoneData(mED.Data, enumExitBehaviour.Save)
            e.ClickedItem.Tag = mED
            Books.ContextMenuAddToPhonebook_ItemClicked(sender, e)

        Catch
        End Try


    End Sub
    Private Sub AddToPhonebook_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AddToPhonebook.MouseDown
        Try
            ' e is relative to the tool strip item, so the item's bounds are added to place the
            ' menu on the owning strip under the cursor.
            ContextMenuAddToPhonebook.Show(sender.owner, e.X + AddToPhonebook.Bounds.Left, e.Y + AddToPhonebook.Bounds.Top)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Flips boolViewSmall and applies the new value through SetSmall.
    ''' </summary>
    Private Sub ToolStripButtonDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDetail.Click
        If boolViewSmall Then
            boolViewSmall = False
            Me.SetSmall(False)
        Else
            boolViewSmall = True
            Me.SetSmall(True)
        End If

    End Sub

    Private Sub MoreData_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MoreData.MouseDown
        Try
            ContextMenuDuplicateData.Show(sender.owner, e.X + MoreData.Bounds.Left, e.Y + MoreData.Bounds.Top)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each duplicate entry carries its record in Tag. A Tag of another type fails the cast and is
    ''' ignored, and an empty Tag does nothing.
    ''' </summary>
    Private Sub ContextMenuDuplicateData_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuDuplicateData.ItemClicked
        Dim lDBdata As AllPhoneBooks.strucPhonebookData

        Try
            lDBdata = CType(e.ClickedItem.Tag, AllPhoneBooks.strucPhonebookData)
            If Not lDBdata Is Nothing Then
                FillWithData(lDBdata, True)
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts the main window into phonebook select mode on the phonebook panel, stores this control
    ''' in gUserData, keeps the window on top and focuses its search box.
    ''' </summary>
    Private Sub ToolStripButtonOpenPhonebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonOpenPhonebook.Click

        Try
            MainWindow.MainWindow_Visible(True)
            PhonebookSelectMode = True
            MainWindow.Select_MainPanel("PHONEBOOK")
            gUserData = Me
            MainWindow.TopMost = True
            MainWindow.BringToFront()

            MainWindow.ToolStripSplitTextSearch.Focus()

        Catch
        End Try

    End Sub

#Region "OUTLOOK"
    ''' <summary>
    ''' Helper that raises Receipient_Resolved once an Outlook recipient lookup finishes.
    ''' </summary>
    Private WithEvents OL_GetRecipient As New clsOutlookGetRecipient

    Private OL_EnableIconsTimer As New Windows.Forms.Timer
    Private boolOL_CalendarEnabled As Boolean = False
    Private boolOL_ContactEnabled As Boolean = False
    ''' <summary>
    ''' The delegate is created once and reused for every BeginInvoke.
    ''' </summary>
    Private objOL_EnableIcons_Delegate As New OL_EnableIcons_Delegate(AddressOf OL_EnableIcons_Event)

    ''' <summary>
    ''' The flags are set before BeginInvoke, so OL_EnableIcons_Event reads them when it runs on the
    ''' control's UI thread. A Nothing recipient leaves the icons as they are.
    ''' </summary>
    Private Sub OL_GetRecipient_Receipient_Resolved(ByVal OL_Recipient As Object) Handles OL_GetRecipient.Receipient_Resolved

        Try
            If OL_Recipient IsNot Nothing Then
                boolOL_CalendarEnabled = True
                boolOL_ContactEnabled = True
                Me.BeginInvoke(objOL_EnableIcons_Delegate)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the stored flags to both Outlook buttons and calls Invalidate so each repaints in
    ''' its new state.
    ''' </summary>
    Private Sub OL_EnableIcons_Event()

        Try
            Try
                OLCalendar.Enabled = boolOL_CalendarEnabled
            Catch
            End Try

            OLCalendar.Invalidate()
        Catch
        End Try

        Try
            Try
                OLContacts.Enabled = boolOL_ContactEnabled
            Catch
            End Try

            OLContacts.Invalidate()
        Catch
        End Try
    End Sub
#End Region

    Private Sub llblEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llblEmail.Click
        Me.llblEmail.Show()
    End Sub

    Private Sub llblEmail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblEmail.LinkClicked
        ' Passes the link label's text, the shown address, to the general mail opener.
        clsGeneral.MailOpen(llblEmail.Text)
    End Sub

    ''' <summary>
    ''' Clears the picture and its Tag, shows the default icon, then runs the name-change handler.
    ''' That handler picks the man or woman image again through checkPictureVisibility.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuItem_DeletePicture.Click
        Try
            Try
                PictureBox1.Tag = ""
                PictureBox1.Image = Nothing
            Catch
            End Try

            PictureBoxDefaultIcon.Visible = True

            txtName_TextChanged(Nothing, Nothing)
        Catch
        End Try
    End Sub


#Region "ComboBox with PhoneNumbers"
    ''' <summary>
    ''' When AttributeComplete is set, the length of the number decides the attribute. For example,
    ''' with intMaxDigitInternalNumber at 4, "12345" is Business and "1234" is Intern. Business
    ''' clears and disables the server; Intern sets the default server.
    ''' </summary>
    Private Sub cboPhone_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPhone.KeyUp
        Try
            If Me.AttributeComplete Then

                Dim intAttribute As AllPhoneBooks.enumAttribute
                If Me.cboPhone.Text.Length > SettingsBS.intMaxDigitInternalNumber Then
                    intAttribute = AllPhoneBooks.enumAttribute.Business

                    ' Setting cboServer.Text raises cboServer_TextChanged, which reloads the
                    ' devices in cboPhone.
                    Me.cboServer.Text = ""
                    Me.cboServer.Enabled = False
                Else
                    intAttribute = AllPhoneBooks.enumAttribute.Intern

                    Me.cboServer.Text = SettingsBS.servernamevar
                    Me.cboServer.Enabled = True

                End If

                PhoneData.Attribute = intAttribute
                PhoneData_Interim.Attribute = intAttribute
                Me.cmdAttribute.Image = Books.GetAttributeImage(intAttribute, False)
                Me.cmdAttribute.Text = Books.GetAttributeText(intAttribute)
                SetAttributeToolTip(PhoneData_Interim.Attribute)

                ' Prevent overwriting
                Me.cboPhone.SelectionStart = Me.cboPhone.Text.Length
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The phone number is the name label's fallback, so the label is refreshed. The number is then
    ''' passed to the flag lookup together with this control.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhone.TextChanged
        SetSmallNameField()
        Try
            objGetFlag.GetFlag(cboPhone.Text, Me)
        Catch
        End Try
    End Sub

    Private Sub cboServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboServer.TextChanged
        Try
            ' Fills the phone combo with the devices of the server just chosen.
            AddDevicesToCombo(cboPhone, Me.cboServer.Text)
        Catch
        End Try
    End Sub

    Private Sub llblPhone_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblPhone.LinkClicked
        Try
            ' Loads PhoneData into the main window, selects the first phone entry, then sends DIAL
            ' with the number prepared from PhoneData.
            MainWindow.PhoneRichTextTo_SetData(Nothing, PhoneData, False)
            ' If the phone combo has no items, this line throws and the Catch skips the dial.
            MainWindow.PhoneNewCombo.Text = MainWindow.PhoneNewCombo.Items(0).ToString
            Phone_Command("DIAL", Nothing, prepare_number("", PhoneData), "", Nothing)
        Catch
        End Try
    End Sub

#End Region
End Class
