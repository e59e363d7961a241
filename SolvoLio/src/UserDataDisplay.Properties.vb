' Partial class of a user control that shows one phone book contact, with its picture, duplicates
' and server status. Most property setters store a value in a backing field or a child control and
' then call Invalidate so the control repaints. The control adds itself to the shared
' Buddies.UserDataRegisterList and sends requests over oTCPConnection, and
' UnRegisterForBSServerEvents takes it out of that list again. StartWebContactLocation runs a
' reverse lookup on the shown number, fills PhoneData from the result and uses Invoke for the
' steps that touch the control and the phone book.
#Region " Imports "

Imports System.Windows.Forms
Imports System.Threading
Imports Google.Contacts
Imports Google.GData

#End Region

Partial Public Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl

#Region " Start and Trace "

#Region " Declarations "

    Public Event NameClicked As NameClickedEventHandler

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting the type only stores it and repaints, and the painting code reads
    ''' CurrentDataTypIntern.
    ''' </summary>
    Public Property CurrentDataTyp() As enumDataTyp
        Get
            Return CurrentDataTypIntern
        End Get
        Set(ByVal value As enumDataTyp)
            CurrentDataTypIntern = value
            Me.Invalidate()
        End Set
    End Property

    Public Property AddToPhonebookVisible() As Boolean
        Get
            Return AddToPhonebook.Visible
        End Get
        Set(ByVal value As Boolean)
            AddToPhonebook.Visible = value
            Me.Invalidate()
        End Set
    End Property

    Public Property OpenInPhonebookVisible() As Boolean
        Get
            Return OpenInPhonebook.Visible
        End Get
        Set(ByVal value As Boolean)
            OpenInPhonebook.Visible = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' SetEdit runs only when the value changes, so setting the same value again only repaints.
    ''' </summary>
    Public Property AllowedEdit() As Boolean
        Get
            Return boolAllowEdit
        End Get
        Set(ByVal value As Boolean)
            If value <> boolAllowEdit Then SetEdit(value)
            boolAllowEdit = value
            Me.Invalidate()
        End Set
    End Property

    Public Property DetailButtonText() As String
        Get
            Return ToolStripButtonDetail.Text
        End Get
        Set(ByVal value As String)
            ToolStripButtonDetail.Text = value
            Try
            Catch ex As Exception

            End Try
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The setter also refreshes the more-data state from the new book through
    ''' SetMoreDataAvailable, and any error from that call is ignored so the assignment still holds.
    ''' </summary>
    Public Property ResultPhonebook() As AllPhoneBooks.strucPhonebook
        Get
            Return book_ResultPhonebook
        End Get
        Set(ByVal value As AllPhoneBooks.strucPhonebook)
            book_ResultPhonebook = value
            Try
                SetMoreDataAvailable()
            Catch ex As Exception

            End Try
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' BringToFront keeps the detail strip above sibling controls once it is shown.
    ''' </summary>
    Public Property DetailButtonVisible() As Boolean
        Get
            Return boolDetailButtonVisible
        End Get
        Set(ByVal value As Boolean)
            boolDetailButtonVisible = value
            ToolStripDetail.Visible = value
            ToolStripDetail.BringToFront()
            Me.Invalidate()
        End Set
    End Property

    Public Property OpenPhonebookButtonVisible() As Boolean
        Get
            Return ToolStripButtonOpenPhonebook.Visible
        End Get
        Set(ByVal value As Boolean)
            ToolStripButtonOpenPhonebook.Visible = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' SetSmall is called only when the value actually changes.
    ''' </summary>
    Public Property ViewSmall() As Boolean
        Get
            Return boolViewSmall
        End Get
        Set(ByVal value As Boolean)
            If value <> boolViewSmall Then
                boolViewSmall = value
                SetSmall(value)
            End If
            boolViewSmall = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Unlike ViewSmall, SetSmall runs on every assignment, even if the value is the same.
    ''' </summary>
    Public Property ViewVerySmallMode() As Boolean
        Get
            Return boolVerySmallMode
        End Get
        Set(ByVal value As Boolean)
            boolVerySmallMode = value
            SetSmall(value)
            Me.Invalidate()
        End Set
    End Property

    Public Property VisibleOnlyNumberField() As Boolean
        Get
            Return boolVisibleOnlyNumberField
        End Get
        Set(ByVal value As Boolean)
            boolVisibleOnlyNumberField = value
            SetVisibleOnlyNumberField(value)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Shares boolVerySmallMode with ViewVerySmallMode but only stores the flag, with no SetSmall
    ''' call and no repaint.
    ''' </summary>
    Public Property ViewVerySmallMode2() As Boolean
        Get
            Return boolVerySmallMode
        End Get
        Set(ByVal value As Boolean)
            boolVerySmallMode = value

        End Set
    End Property


    Public Property NewPhoneDataCreated() As Boolean
        Get
            Return boolNewPhoneDataCreated
        End Get
        Set(ByVal value As Boolean)
            boolNewPhoneDataCreated = value
        End Set
    End Property

    Public Property PhoneData() As AllPhoneBooks.strucPhonebookData
        Get
            Return dataPhoneData
        End Get
        Set(ByVal value As AllPhoneBooks.strucPhonebookData)
            dataPhoneData = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#End Region


#Region " Server Event Registration "

    ''' <summary>
    ''' Walks the list from the end so that RemoveAt does not shift entries not yet visited. Every
    ''' entry that refers to this control is removed, not just the first.
    ''' </summary>
    Public Sub UnRegisterForBSServerEvents()
        'NEW: Remove self from the registerlist
        Try
            Dim clsDataRegister As AllBuddies.clsBuddyUserDataRegister
            For i As Integer = Buddies.UserDataRegisterList.Count - 1 To 0 Step -1
                Try
                    clsDataRegister = Buddies.UserDataRegisterList.Item(i)
                    If clsDataRegister.UserData Is Me Then
                        Buddies.UserDataRegisterList.RemoveAt(i)
                    End If
                Catch
                End Try
            Next
        Catch ex As Exception
            log_add("BUDDY", "Cannot remove UserData from UserDataRegisterList. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Registration needs a phone and a server text and an Intern attribute. If these checks throw,
    ''' the exception is swallowed and registration continues anyway.
    ''' </summary>
    Public Sub RegisterForBSServerEvents(Optional ByVal Buddy As AllBuddies.strucBuddy = Nothing)
        Try
            Try
                If cboPhone.Text.Length = 0 Then Exit Sub
                If cboServer.Text.Length = 0 Then Exit Sub
                Select Case PhoneData.Attribute
                    Case AllPhoneBooks.enumAttribute.Intern
                    Case Else
                        Exit Sub
                End Select
            Catch

            End Try

            Dim clsDataRegister As AllBuddies.clsBuddyUserDataRegister
            ' The control is registered at most once, so a second call does nothing and sends no
            ' requests.
            For Each clsDataRegister In Buddies.UserDataRegisterList
                'Check if its me
                If clsDataRegister.UserData Is Me Then
                    Exit Sub
                End If
            Next
            clsDataRegister = New AllBuddies.clsBuddyUserDataRegister
            clsDataRegister.UserData = Me
            ' With no buddy given, a new default strucBuddy is stored so the register entry always
            ' has one.
            If Buddy Is Nothing Then Buddy = New AllBuddies.strucBuddy
            clsDataRegister.Buddy = Buddy
            Buddies.UserDataRegisterList.Add(clsDataRegister)
            ' Requests are comma-separated fields ending in a carriage return. GETTEXTINFO is sent
            ' only when strPBX is "BP", while GETCALLERINFO is always sent. Send failures are
            ' ignored, and the entry stays in the list.
            Try
                If SettingsBS.strPBX = "BP" Then
                    oTCPConnection.SocketClient.Send("GETTEXTINFO," & strResponseKey & "," & cboPhone.Text & "," & cboServer.Text & vbCr)
                End If
                oTCPConnection.SocketClient.Send("GETCALLERINFO," & strResponseKey & "," & gDevice.Device & "," & gDevice.TSAPIComputer & "," & cboPhone.Text & "," & cboServer.Text & vbCr)
            Catch
            End Try

        Catch ex As Exception
            log_add("BUDDY", "Cannot add UserData to UserDataRegisterList. " & ex.Message)
        End Try
    End Sub


#End Region

#Region " Load Dialogs "

    ''' <summary>
    ''' PictureBox1.Tag holds the last picture URL or path and is offered as the default answer.
    ''' </summary>
    Public Sub OpenURLDialogPicture()
        Dim strHTTP As String = ""
        Dim strDefaultHTTP As String = ""
        Try

            Try
                strDefaultHTTP = PictureBox1.Tag
            Catch ex As Exception

            End Try
            strHTTP = InputBox(arrRes(SettingsBS.resvar, 295), Me.ContextMenuItem_AddPictureHTTP.Text, strDefaultHTTP)
            ' An empty answer leaves the picture unchanged.
            If strHTTP.Length > 0 Then
                PictureBox1.Tag = strHTTP
                Cursor = Cursors.WaitCursor
                ' DoEvents lets the wait cursor appear before LoadImage blocks.
                Application.DoEvents()
                PictureBox1.Image = clsGeneral.LoadImage(strHTTP)
                Cursor = Cursors.Default
                ' The default icon is shown whenever no image could be loaded, so the picture area
                ' never stays blank.
                If PictureBox1.Image IsNot Nothing Then
                    PictureBoxDefaultIcon.Visible = False
                Else
                    PictureBoxDefaultIcon.Visible = True
                End If
            End If
        Catch
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. After a cancel, FileName keeps the value preset from Tag,
    ''' so the current picture is loaded again.
    ''' </summary>
    Public Sub OpenFileDialogPicture()

        Dim d As New OpenFileDialog

        Try
            d.FileName = PictureBox1.Tag
            ' With CheckFileExists off, any typed name is accepted. A load that throws ends in the
            ' Catch, which shows the default icon.
            d.CheckFileExists = False
            d.ShowDialog(Me)
            PictureBox1.Tag = d.FileName
            PictureBox1.Image = clsGeneral.LoadImage(d.FileName)
            If PictureBox1.Image IsNot Nothing Then
                PictureBoxDefaultIcon.Visible = False
            Else
                PictureBoxDefaultIcon.Visible = True
            End If

        Catch
            PictureBoxDefaultIcon.Visible = True
        End Try
        Try
            d.Dispose()
        Catch
        End Try
    End Sub

#End Region

#Region " DropDownItems "


    ''' <summary>
    ''' Builds one menu item for each entry in the result phone book. The item's Tag carries the
    ''' full contact data and its Name the contact ID, so a click handler can get back the contact.
    ''' An exception stops the loop, which can leave a partial menu.
    ''' </summary>
    Public Sub FillDropDownDuplicateData()
        Try
            ContextMenuDuplicateData.Items.Clear()
            For Each ContactData As AllPhoneBooks.strucPhonebookData In book_ResultPhonebook.Data


                Dim ToolStripMenuItem As New ToolStripMenuItem
                ToolStripMenuItem.Tag = ContactData
                ToolStripMenuItem.Text = Books.UniqueStringTo(ContactData)
                ToolStripMenuItem.Name = ContactData.ID

                ContextMenuDuplicateData.Items.Add(ToolStripMenuItem)

            Next
        Catch
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' The display is emptied first, then the data is reset. Resetting ResultPhonebook also runs
    ''' SetMoreDataAvailable through its setter.
    ''' </summary>
    Public Sub ClearData()
        Try
            FillWithData(Nothing, True)
            PhoneData = Nothing
            ResultPhonebook = Nothing
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' In number-only mode, name and email are disabled rather than hidden, and the address button
    ''' is hidden.
    ''' </summary>
    Private Sub SetVisibleOnlyNumberField(ByVal boolVisible As Boolean)
        Try
            txtName.Enabled = Not boolVisible
            txtEmail.Enabled = Not boolVisible
            lblName.Enabled = Not boolVisible
            lblEmail.Enabled = Not boolVisible
            TSButtonAddress.Visible = Not boolVisible
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless a lookup book name is configured. The book name is matched without
    ''' regard to case, only the first match is used, and the book is written only when the contact
    ''' was actually added.
    ''' </summary>
    Private Sub AddtoPhoneBookWhenNotExisting(ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Try
            If SettingsBS.IntWebLookupBook.Length > 0 Then
                Dim Book As AllPhoneBooks.strucPhonebook
                For Each Book In Books.colPhonebooks
                    If Book.Name.ToUpper = SettingsBS.IntWebLookupBook.ToUpper Then
                        If Not Book.isNumberAndNameExisting(Me.PhoneData) Then
                            Book.AddPhoneData(Me.PhoneData)
                            Books.WriteBook(Book.GUID, Nothing)
                        End If
                        Exit Sub
                    End If
                Next
            End If
        Catch

        End Try
    End Sub

    Public Sub StartWebContactLocation()


        Dim strNamePart1 As String
        Dim strNamePart2 As String
        Dim ReverseLookupResult As ArrayList
        Dim BSContact As clsNavigate.clsContact = Nothing
        Dim SingleContact As clsNavigate.clsContact
        Dim boolWebResult As Boolean = False
        Dim intNumberOfIdenticalResults As Integer = 0
        Dim strNumber As String = prepare_number_incoming(Me.cboPhone.Text, True, True)
        ' Numbers no longer than the internal-number digit limit are not looked up at all.
        If strNumber.Length <= SettingsBS.intMaxDigitInternalNumber Then
        Else
            ReverseLookupResult = GetContactMain(strNumber, "")
            Try
                Select Case ReverseLookupResult.Count
                    Case 0
                        boolWebResult = False
                    Case 1
                        boolWebResult = True
                    ' With several results, each later result is compared with the first one on
                    ' the first three characters of NameTotal. The match is accepted once the
                    ' share of matches, counting the first result, is above 0.75. For example,
                    ' with 5 results the first sets the count to 1, and three more matches give
                    ' 4/5 = 0.8, which is accepted. With 4 results, all 4 must match, because 3/4
                    ' is not above 0.75.
                    Case Else
                        'Look for best result in lookup
                        '...until now just for the first three characters in the name
                        For Each SingleContact In ReverseLookupResult
                            If BSContact Is Nothing Then
                                BSContact = New clsNavigate.clsContact
                                BSContact = SingleContact
                                intNumberOfIdenticalResults = 1
                            Else
                                Try
                                    ' A name shorter than three characters makes Substring throw,
                                    ' and that result is then just not counted.
                                    strNamePart1 = BSContact.NameTotal.Substring(0, 3)
                                    strNamePart2 = SingleContact.NameTotal.Substring(0, 3)
                                    If strNamePart1 = strNamePart2 Then
                                        intNumberOfIdenticalResults = intNumberOfIdenticalResults + 1
                                        If (intNumberOfIdenticalResults / ReverseLookupResult.Count) > 0.75 Then
                                            boolWebResult = True
                                            Exit For
                                        End If
                                    End If
                                Catch
                                End Try
                            End If

                        Next
                End Select
            Catch
            End Try
            ' The first lookup result is always the one used, even when the matches came from
            ' later entries.
            If boolWebResult Then
                Dim ResultContact As clsNavigate.clsContact
                ResultContact = ReverseLookupResult(0)
                PhoneData.Name = ResultContact.NameTotal
                PhoneData.Address = ResultContact.AddressTotal
                ' Marking the data Business also means RegisterForBSServerEvents will no longer
                ' register for this data, because it requires Intern.
                PhoneData.Attribute = AllPhoneBooks.enumAttribute.Business
                Try
                    Dim Delegate_Method As New AddtoPhoneBookWhenNotExisting_Delegate(AddressOf AddtoPhoneBookWhenNotExisting)
                    Dim ObjectArray(0) As Object
                    ObjectArray(0) = PhoneData
                    ' Invoke runs the phone book update on the thread that owns the control's
                    ' handle, and it waits for it to finish before the display is refilled.
                    Me.Invoke(Delegate_Method, ObjectArray)
                Catch
                End Try
                Try
                    Dim Delegate_Method As New FillWithData_Delegate(AddressOf FillWithData)
                    Dim ObjectArray(1) As Object
                    ObjectArray(0) = PhoneData
                    ' Passes False as the second FillWithData argument, whereas ClearData passes
                    ' True.
                    ObjectArray(1) = False
                    Me.Invoke(Delegate_Method, ObjectArray)
                Catch
                End Try
            End If
        End If
    End Sub


End Class
