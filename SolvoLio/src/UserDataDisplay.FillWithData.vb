' Loads one phonebook entry into the contact panel and later reads the edited fields back with a
' save decision. FillWithData keeps PhoneData_Original as the baseline for change detection,
' PhoneData as the working entry and PhoneData_Interim as the copy that GetViewedPhoneData starts
' from. Almost every step sits in its own Try with an empty Catch, so a failing step leaves its
' controls as they were and the next step still runs. SetSmall and SetEdit switch layout and
' editability independently of the loaded data, while the mouse and click handlers add picture
' editing, a calendar overlay and Outlook contact access.
Option Strict Off
Option Explicit On

Imports PhoneNumberFormatter.PhoneNumberFormatter
Imports Microsoft.Win32
Imports System.Web
Imports System.Windows.Forms
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.Contacts

Partial Public Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl
    Public Sub FillWithData(ByVal gotPhoneData As AllPhoneBooks.strucPhonebookData, Optional ByVal UseWebLocator As Boolean = True)
        Try
            ' Every field is blanked first, so a step that later throws shows an empty control
            ' rather than a value from the previously shown entry.
            txtName.Text = ""
            llblPhone.Text = ""
            cboPhone.Text = ""
            txtAddress.Text = ""
            txtEmail.Text = ""
            llblEmail.Text = ""
            cboServer.Text = ""
            cmdAttribute.Image = Nothing
            PictureBox1.Image = Nothing
            ' Tag holds the entry's picture path, also when the picture can't be loaded now;
            ' GetViewedPhoneData reads the saved picture path from Tag, not from PhoneData.
            PictureBox1.Tag = ""

            ' A missing entry becomes a blank one with the Business attribute, so the steps below
            ' always have an object to read.
            If gotPhoneData Is Nothing Then
                gotPhoneData = New AllPhoneBooks.strucPhonebookData
                gotPhoneData.Attribute = AllPhoneBooks.enumAttribute.Business
            End If

            ' PhoneData_Original is taken before the ID check below assigns a GUID, so for a new
            ' entry the baseline ID stays empty; SetEdit relies on this to offer AddToPhonebook
            ' instead of OpenInPhonebook.
            PhoneData = ObjectCopy(gotPhoneData)
            PhoneData_Original = ObjectCopy(PhoneData)

        Catch
        End Try

        Try
            ' The picture path is handed to WebRequest, so any URI scheme it supports works; an
            ' empty or unreachable path throws and the Catch shows the generic MAN icon instead.
            Dim URL As String = PhoneData.PicturePathName
            PictureBox1.Tag = PhoneData.PicturePathName

            Dim Request As System.Net.WebRequest

            Request = System.Net.WebRequest.Create(URL)

            PictureBox1.Image = System.Drawing.Image.FromStream(Request.GetResponse().GetResponseStream)
            ' A loaded picture replaces the default icon, so the icon is cleared here and set only
            ' on failure.
            PictureBoxDefaultIcon.Image = Nothing
        Catch
            PictureBoxDefaultIcon.Image = modApplication.MainWindow.ImageListGeneral48.Images.Item("MAN")
        End Try

        Try
            checkPictureVisibility()
        Catch
        End Try

        Try
        Catch
        End Try

        Try

            ' An empty ID marks an entry not yet in any phonebook: it gets a fresh GUID and the
            ' panel offers adding it. If ID is Nothing, the Length call throws and the flags keep
            ' their previous values.
            If PhoneData.ID.Length < 1 Then
                PhoneData.ID = Guid.NewGuid.ToString
                boolNewPhoneDataCreated = True
                AddToPhonebookVisible = True
                OpenInPhonebookVisible = False
            Else
                boolNewPhoneDataCreated = False
                AddToPhonebookVisible = False
                OpenInPhonebookVisible = True
            End If

        Catch
        End Try

        Try

            txtName.Text = PhoneData.Name

        Catch
        End Try

        Try

            ' Number and email each go to both a link label and an edit control; SetEdit decides
            ' which of the pair is visible.
            llblPhone.Text = PhoneData.Number
            cboPhone.Text = PhoneData.Number

            txtAddress.Text = PhoneData.Address
            txtEmail.Text = PhoneData.Email
            llblEmail.Text = PhoneData.Email
            cboServer.Text = PhoneData.Server

        Catch
        End Try

        Try

            If UseWebLocator And SettingsBS.IntWebLookup Then

                ' The web lookup runs only for an entry with a number but no name and no address,
                ' and never for Queue or Intern entries.
                If txtName.Text.Length = 0 And txtAddress.Text.Length = 0 And PhoneData.Attribute <> AllPhoneBooks.enumAttribute.Queue And PhoneData.Attribute <> AllPhoneBooks.enumAttribute.Intern And cboPhone.Text.Length > 0 Then

                    Try

                        ' LastPhoneNumber is updated below even when no thread starts, so showing
                        ' the same number twice in a row starts the lookup only once.
                        If LastPhoneNumber <> PhoneData.Number Then


                            Try
                                threadStartWebContactLocation.Abort()
                            Catch
                            End Try

                            Try
                                threadStartWebContactLocation = Nothing
                            Catch
                            End Try

                            'jetzt nur mal so
                            threadStartWebContactLocation = New Threading.Thread(AddressOf StartWebContactLocation)

                            threadStartWebContactLocation.Start()

                        End If

                        LastPhoneNumber = PhoneData.Number

                    Catch
                    End Try

                End If

            End If
        Catch ex As Exception
        End Try


        Try
            ' Undefined is normalised to Business; the Catch also forces Business, so from here on
            ' the attribute is never Undefined.
            If PhoneData.Attribute = AllPhoneBooks.enumAttribute.Undefined Then
                PhoneData.Attribute = AllPhoneBooks.enumAttribute.Business
            End If

        Catch
            PhoneData.Attribute = AllPhoneBooks.enumAttribute.Business
        End Try

        Try
            cmdAttribute.Image = modApplication.Books.GetAttributeImage(PhoneData.Attribute, False)
        Catch
        End Try

        Try
            SetAttributeToolTip(PhoneData.Attribute)
            ' The interim copy is taken after the attribute has been normalised, so
            ' GetViewedPhoneData starts from the Business-corrected entry.
            PhoneData_Interim = ObjectCopy(PhoneData)
        Catch
        End Try

        Try
            ' Outlook contact access is enabled only when the entry's phonebook is one of the two
            ' Outlook contact sources; an unknown book GUID throws and ends up disabled.
            Select Case modApplication.Books.GetBookByGUID(PhoneData.PhoneBookGUID).DataSource
                Case AllPhoneBooks.enumDataSource.OutlookPersonalContacts, AllPhoneBooks.enumDataSource.OutlookPublicContacts
                    OLContacts.Enabled = True
                Case Else
                    OLContacts.Enabled = False
            End Select

        Catch
            OLContacts.Enabled = False
        End Try

        Try
            If OLContacts.Enabled Then
                OLCalendar.Enabled = False

                ' Mid counts from 1, so this tests the third character of the mask; a mask shorter
                ' than three characters yields an empty string and skips the resolve.
                If Mid(SettingsBS.BuddyIconMask, 3, 1) = "1" Then
                    OL_GetRecipient.StartResolve(txtName.Text)
                End If
            Else
                OLCalendar.Enabled = False


            End If

        Catch
        End Try

        Try
            If Not ViewSmall Then
                ' The General button's click handler is called directly, so the full view shows
                ' the same page a user click would show.
                TSButtonGeneral_Click(TSButtonGeneral, Nothing)
            End If

        Catch ex As Exception
        End Try

        Try
            SetSmallNameField()
        Catch
        End Try

        Try
            FillDropDownAddToPhonebooks()
        Catch
        End Try

        Try

            Me.Invalidate()

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Resets the server and phone combos to their locked state, then unlocks them only for Intern
    ''' and Mobile, and finally refreshes the attribute button caption, tooltip and the attribute
    ''' menu entries.
    ''' </summary>
    Private Sub SetAttributeToolTip(ByVal Attribute As AllPhoneBooks.enumAttribute)

        ' Each call starts from the locked state, so changing from Mobile back to Business
        ' disables the server combo and empties its list again.
        cboServer.Enabled = False
        cboPhone.DropDownStyle = ComboBoxStyle.Simple
        cboServer.Items.Clear()

        Try
            ToolTip1.RemoveAll()
        Catch
        End Try

        Dim strText As String

        Try
            Select Case Attribute
                ' VB cases never fall through, so Business, Fax, Home, Queue and Undefined keep
                ' the locked defaults set above.
                Case AllPhoneBooks.enumAttribute.Business
                Case AllPhoneBooks.enumAttribute.Fax
                Case AllPhoneBooks.enumAttribute.Home
                Case AllPhoneBooks.enumAttribute.Intern
                    If boolAllowEdit Then cboServer.Enabled = True
                    cboPhone.DropDownStyle = ComboBoxStyle.DropDown

                    Try
                        AddTSAPIServersToCombo(cboServer, "ALL")
                    Catch
                    End Try

                    Try
                        If boolAllowEdit Then
                            ' Only for Intern, in edit mode, an empty server is replaced by the
                            ' first listed server; with an empty list SelectedIndex = 0 throws and
                            ' the Catch leaves the server blank.
                            If cboServer.Text.Trim.Length = 0 Then cboServer.SelectedIndex = 0
                        End If

                    Catch ex As Exception
                    End Try

                    Exit Select
                Case AllPhoneBooks.enumAttribute.Mobile
                    If boolAllowEdit Then cboServer.Enabled = True
                    cboPhone.DropDownStyle = ComboBoxStyle.DropDown

                    Try
                        AddTSAPIServersToCombo(cboServer, "ALL")
                    Catch
                    End Try

                    Exit Select
                Case AllPhoneBooks.enumAttribute.Queue
                Case AllPhoneBooks.enumAttribute.Undefined
            End Select

            ' The label follows the combo so both look disabled together.
            lblServer.Enabled = cboServer.Enabled


            strText = modApplication.Books.GetAttributeText(Attribute)
            ToolTip1.SetToolTip(cmdAttribute, strText)
            cmdAttribute.Text = strText

        Catch
        End Try

        Try

            ' Every menu item is relabelled and given its icon on each call, not just the one for
            ' the current attribute.
            BusinessToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Business)
            UndefinedToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Undefined)
            InternToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Intern)
            FaxToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Fax)
            HomeToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Home)
            MobileToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Mobile)
            QueueToolStripMenuItem.Text = modApplication.Books.GetAttributeText(AllPhoneBooks.enumAttribute.Queue)

            BusinessToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Business, False)
            UndefinedToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Undefined, False)
            InternToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Intern, False)
            FaxToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Fax, False)
            HomeToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Home, False)
            MobileToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Mobile, False)
            QueueToolStripMenuItem.Image = modApplication.Books.GetAttributeImage(AllPhoneBooks.enumAttribute.Queue, False)

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Switches between the compact and the full layout. In compact mode the control is sized
    ''' around CustomPanel2 below the detail tool strip; in full mode it takes a fixed 385 by 160
    ''' and shows CustomPanel1.
    ''' </summary>
    Private Sub SetSmall(ByVal smallMode As Boolean)

        Dim deltaY As Integer

        Try
            ' If the tool strip cannot be read, deltaY stays 0 and the panels are placed at the
            ' top edge.
            deltaY = ToolStripDetail.Height + 0
        Catch
        End Try


        ToolStripButtonPlusMinus.Visible = False


        Try
            If smallMode Then

                'ausführlichen anzeige verbergen
                ToolStripSwitch.Visible = False

                If boolVerySmallMode Then
                    CustomPanel2.Location = New Point(27, deltaY - 8)
                    ' Example: with ToolStripDetail.Height = 25 and CustomPanel2.Height = 60, the
                    ' panel sits at (27, 17) and the control is 75 high in very small mode, 85
                    ' high otherwise.
                    Me.Size = New Size(VerySmallLenght, CustomPanel2.Height + deltaY - 10)

                Else
                    CustomPanel2.Location = New Point(27, deltaY - 8)
                    Me.Size = New Size(385, CustomPanel2.Height + deltaY)
                End If
                CustomPanel2.Width = Me.Width - CustomPanel2.Left

                ' Because the panel was just sized to reach the right edge, this is true whenever
                ' Me.Width exceeds PictureBox1.Left. Example: Me.Width 385 and PictureBox1.Left
                ' 330 give 358, which is cut to 330 - 27 - 2 = 301.
                If (CustomPanel2.Width + CustomPanel2.Left) > PictureBox1.Left Then
                    CustomPanel2.Width = PictureBox1.Left - CustomPanel2.Left - 2
                End If

                CustomPanel1.Visible = False
                CustomPanel2.Visible = True

                PictureBox1.Visible = False
                PictureBoxDefaultIcon.Visible = True
                PictureBoxDefaultIcon.BringToFront()

                ToolStripButtonPlusMinus.Text = "+"
                ToolStrip1.Visible = False

            Else
                ToolStripSwitch.Visible = True

                ' PerformClick raises the General button's click event, so the full view always
                ' reopens on that page.
                TSButtonGeneral.PerformClick()

                CustomPanel1.Visible = True
                CustomPanel2.Visible = False

                CustomPanel1.Location = New Point(0, deltaY + 5)
                Me.Size = New Size(385, 160)

                PictureBox1.Visible = True

                ' The default icon appears only while no picture is loaded; checkPictureVisibility
                ' runs last and may still override both picture boxes.
                If PictureBox1.Image Is Nothing Then
                    PictureBoxDefaultIcon.Visible = True

                Else
                    PictureBoxDefaultIcon.Visible = False

                End If


                ToolStripButtonPlusMinus.Text = "-"
                ToolStrip1.Visible = True

            End If

            checkPictureVisibility()

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Switches between editable controls and read-only link labels for name, phone, server, email
    ''' and address.
    ''' </summary>
    Private Sub SetEdit(ByVal editMode As Boolean)

        If editMode Then
            txtName.BorderStyle = BorderStyle.Fixed3D
            txtEmail.BorderStyle = BorderStyle.Fixed3D

            txtName.ReadOnly = False
            cboPhone.Enabled = True
            cboServer.Enabled = True
            txtEmail.ReadOnly = False

            OpenInPhonebook.Visible = False
            AddToPhonebook.Visible = False

            llblPhone.Visible = False
            cboPhone.Visible = True

            llblEmail.Visible = False
            txtEmail.Visible = True

        Else
            txtName.BorderStyle = BorderStyle.None
            txtEmail.BorderStyle = BorderStyle.None


            txtName.ReadOnly = True
            cboPhone.Enabled = False
            cboServer.Enabled = False
            txtEmail.ReadOnly = True

            ' Outside edit mode the phonebook button depends on the baseline ID: an entry that
            ' arrived without an ID offers AddToPhonebook even though FillWithData has since given
            ' PhoneData a GUID.
            If PhoneData_Original.ID.Length > 0 Then
                OpenInPhonebook.Visible = True
                AddToPhonebook.Visible = False
            Else
                OpenInPhonebook.Visible = False
                AddToPhonebook.Visible = True
            End If


            llblPhone.Visible = True
            cboPhone.Visible = False

            llblEmail.Visible = True
            txtEmail.Visible = False

        End If

        txtAddress.ReadOnly = Not editMode

    End Sub

    ''' <summary>
    ''' Builds the entry as currently shown and returns True when the caller should save it;
    ''' newPhoneData always receives either the edited entry or PhoneData_Original. Reading the data
    ''' also disposes any open calendar overlay.
    ''' </summary>
    Public Function GetViewedPhoneData(ByRef newPhoneData As AllPhoneBooks.strucPhonebookData, ByVal ExitBehavior As enumExitBehaviour) As Boolean
        newPhoneData = New AllPhoneBooks.strucPhonebookData
        Dim changedPhoneData As AllPhoneBooks.strucPhonebookData

        ' The class is a reference type (it is tested with Is Nothing), so changedPhoneData is the
        ' PhoneData_Interim instance itself and the edits below are written into it.
        changedPhoneData = PhoneData_Interim
        ' getAddresstype decides whether the two fields were filled the wrong way round. Example:
        ' name "0301234567" and phone "Anna" are saved as name "Anna", number "0301234567".
        If getAddresstype(txtname.text) = enumAddressType.Phonenumber AndAlso getAddresstype(cboPhone.Text) <> enumAddressType.Phonenumber Then
            changedPhoneData.Name = cboPhone.Text
            changedPhoneData.number = txtname.text
        Else
            changedPhoneData.Name = txtname.text
            changedPhoneData.number = cboPhone.Text
        End If
        changedPhoneData.Email = txtEmail.Text
        changedPhoneData.Attribute = PhoneData_Interim.Attribute
        changedPhoneData.Server = cboServer.Text
        changedPhoneData.Address = txtAddress.Text

        Try
            changedPhoneData.PicturePathName = PictureBox1.Tag
        Catch
        End Try

        Try
            CalendarView.Dispose()
        Catch
        End Try


        ' The exact, case-sensitive comparison with the baseline decides whether anything changed;
        ' ForcedSave makes an unchanged entry count as changed.
        If changedPhoneData.Name <> PhoneData_Original.Name _
        Or changedPhoneData.Number <> PhoneData_Original.Number _
        Or changedPhoneData.Email <> PhoneData_Original.Email _
        Or changedPhoneData.Address <> PhoneData_Original.Address _
        Or changedPhoneData.Attribute <> PhoneData_Original.Attribute _
        Or changedPhoneData.Server <> PhoneData_Original.Server _
        Or changedPhoneData.PicturePathName <> PhoneData_Original.PicturePathName _
        Or changedPhoneData.ForcedSave Then

            'dann müssen die Daten gespeichert werden
            newPhoneData = changedPhoneData


            ' Commas become spaces, so "Smith, John" is stored as "Smith  John". newPhoneData and
            ' changedPhoneData are the same object here, so the replacement is seen through both.
            newPhoneData.Name = newPhoneData.Name.Replace(",", " ")
            newPhoneData.Number = newPhoneData.Number.Replace(",", " ")
            newPhoneData.Email = newPhoneData.Email.Replace(",", " ")
            newPhoneData.Server = newPhoneData.Server.Replace(",", " ")
            newPhoneData.UniqueName = newPhoneData.UniqueName.Replace(",", " ")

            Try
                ' This comparison trims and ignores case, so changing only "abc " to "ABC" counts
                ' as a change above but does not trigger the buddy lookup for Mobile or Intern
                ' entries.
                If changedPhoneData.Number.Trim.ToUpper <> PhoneData_Original.Number.Trim.ToUpper _
                Or changedPhoneData.Server.Trim.ToUpper <> PhoneData_Original.Server.Trim.ToUpper Then

                    Select Case changedPhoneData.Attribute
                        Case AllPhoneBooks.enumAttribute.Mobile, AllPhoneBooks.enumAttribute.Intern
                            Buddy = Buddies.GetBuddyByID(newPhoneData.ID)

                    End Select

                End If
            Catch

            End Try

            ' No_Save returns the baseline and False; Force_save returns True with the edited
            ' entry. Any other value leaves the Select and the function ends with its default
            ' result, False, while newPhoneData holds the edited entry.
            Select Case ExitBehavior
                Case enumExitBehaviour.No_Save
                    newPhoneData = PhoneData_Original
                    Return False
                Case enumExitBehaviour.Ask_for_save
                    Select Case MsgBox(arrRes(SettingsBS.resvar, 47), MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                            newPhoneData = changedPhoneData
                            Return True
                        Case MsgBoxResult.No
                            newPhoneData = PhoneData_Original
                            Return False
                        Case Else
                            Return True 'egal was, wenns net gespeichert werden soll
                    End Select
                Case enumExitBehaviour.Force_save
                    Return True
                Case Else
            End Select


        Else

            ' Nothing changed: the caller still receives the shown data, but the result tells it
            ' not to save.
            newPhoneData = changedPhoneData
            Return False

        End If


    End Function

    ''' <summary>
    ''' Shows the MoreData button only when the result phonebook holds more than one record. When
    ''' the book is Nothing, reading Data throws and the Catch hides the button; the duplicate
    ''' drop-down is refilled in every case.
    ''' </summary>
    Private Sub SetMoreDataAvailable()

        Dim found As Boolean

        Try
            If book_ResultPhonebook Is Nothing Then
                found = False
            End If

            If book_ResultPhonebook.Data.Count > 1 Then
                found = True
            End If

        Catch
            found = False
        End Try


        MoreData.Visible = found

        FillDropDownDuplicateData()

    End Sub

    Private Sub setDataTypButtonText()
        ' The MoreData caption copies the menu item of the current data type; any other value
        ' leaves the caption unchanged.
        Select Case CurrentDataTyp
            Case UserDataDisplay.enumDataTyp.Caller
                MoreData.Text = CallerItem.Text
            Case UserDataDisplay.enumDataTyp.Called
                MoreData.Text = CalledItem.Text
            Case UserDataDisplay.enumDataTyp.LastRedirection
                MoreData.Text = LastRedirectionItem.Text
        End Select

    End Sub

    Private Sub llName_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Beep()
    End Sub

    ''' <summary>
    ''' Clicking the control's background reports the current working entry, not the interim or
    ''' original copy.
    ''' </summary>
    Private Sub UserDataDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        RaiseEvent NameClicked(PhoneData)
    End Sub

    Private Sub UserDataDisplay_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'fieses hack, damit intellisense funzt
        Dim Dummy As Control = New Control

        ' Types are matched by their exact name, so classes derived from Label or LinkLabel keep
        ' their fonts; only direct children of CustomPanel1 and of the control itself are changed,
        ' not controls nested deeper.
        For Each Dummy In Me.CustomPanel1.Controls
            Select Case Dummy.GetType.ToString
                Case "System.Windows.Forms.Label"
                    Dummy.Font = New Font("Tahoma", 7, FontStyle.Regular)
                Case "System.Windows.Forms.LinkLabel"
                    Dummy.Font = New Font("Tahoma", 8, FontStyle.Regular)


            End Select
        Next

        For Each Dummy In Me.Controls
            Select Case Dummy.GetType.ToString
                Case "System.Windows.Forms.Label"
                    Dummy.Font = New Font("Tahoma", 7, FontStyle.Regular)
                Case "System.Windows.Forms.LinkLabel"
                    Dummy.Font = New Font("Tahoma", 8, FontStyle.Regular)

            End Select
        Next


        'ziemlich verwurstete sache deshalb
        ToolStrip1.Font = MyFonts.FontNormal
    End Sub

    ''' <summary>
    ''' Replaces any previous calendar view with a new one, attaches it hidden, docks it over the
    ''' area and shows it after Fill has run.
    ''' </summary>
    Private Sub OLCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OLCalendar.Click

        Me.Cursor = Cursors.WaitCursor

        Try
            CalendarView.Dispose()
        Catch
        End Try

        CalendarView = New UserDataCalendar


        CalendarView.Visible = False

        CalendarView.Margin = New Padding(10, 10, 10, 10)
        CalendarView.BorderStyle = BorderStyle.None

        ' Each DoEvents loop lets pending window messages finish before the next step changes the
        ' new view's parent, dock or z-order.
        For i As Integer = 1 To 100
            Application.DoEvents()
        Next


        ' Inside a TableLayoutPanel the calendar is hosted in this control itself; otherwise it is
        ' placed in the parent and, docked to fill, covers the parent's whole client area.
        If Me.Parent.GetType.ToString = "System.Windows.Forms.TableLayoutPanel" Then
            CalendarView.Parent = Me
        Else
            CalendarView.Parent = Me.Parent
        End If


        For i As Integer = 1 To 100
            Application.DoEvents()
        Next

        CalendarView.Dock = DockStyle.Fill

        CalendarView.BringToFront()

        For i As Integer = 1 To 100
            Application.DoEvents()
        Next

        ' The result of Fill is not used; the calendar is made visible whether or not it found
        ' anything.
        If CalendarView.Fill(Nothing, txtName.Text, Nothing) Then


        Else


        End If

        CalendarView.Visible = True

        CalendarView.BringToFront()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub OLContacts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OLContacts.Click
        ' The interim copy is passed, so Outlook gets the entry including the attribute correction
        ' made in FillWithData.
        OpenContactOrAddressIteminOutlook(PhoneData_Interim, Nothing)
    End Sub

    Private Sub PictureBox1_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles PictureBox1.LoadCompleted

    End Sub

    ''' <summary>
    ''' Picture editing works only while AllowedEdit is set: a left click opens the file dialog, a
    ''' right click opens the menu with Delete enabled only when a picture is loaded.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        If AllowedEdit = False Then Exit Sub
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                OpenFileDialogPicture()

            Case Windows.Forms.MouseButtons.Right
                If PictureBox1.Image Is Nothing Then
                    ContextMenuItem_DeletePicture.Enabled = False
                Else
                    ContextMenuItem_DeletePicture.Enabled = True
                End If
                ContextMenuStripDeletePicture.Show(PictureBox1, e.Location)

        End Select

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        If AllowedEdit Then
            ' The hand cursor and the sunken border appear only when the picture can be edited;
            ' MouseLeave resets both unconditionally.
            sender.Cursor = Cursors.Hand
            PictureBox1.BorderStyle = BorderStyle.Fixed3D
        End If
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        sender.Cursor = Cursors.Arrow
        PictureBox1.BorderStyle = BorderStyle.None
    End Sub

End Class
