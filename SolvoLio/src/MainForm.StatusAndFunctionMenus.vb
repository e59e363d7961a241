' Event handlers of the main form for the connect status button, the contact editor toolbar, the
' communication and function menus, the chat send button and the search toolbar layout. Most menu
' handlers compare the clicked item's Name with known items and then either pass a command string
' to Phone_Command for the selected communication or open a window at a given node. The editor
' toolbar reads the displayed contact from UserDataEdit, stores it in a phonebook, writes that
' book and then closes the editor. Option Strict Off is what allows the late-bound sender.owner
' and sender.bounds calls below.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolvoLio.Enumerations
Imports System.Security.Permissions


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Declarations Events Objects "

    'TO LINK RICHTEXTBOX-CONTROLS TO CONTEXT-MENU-STRIPS
#End Region



    ''' <summary>
    ''' Any open login window is closed and disposed first, with errors ignored, so only one login
    ''' window exists before a new one is shown.
    ''' </summary>
    Private Sub StatusConnect_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusConnect.ButtonClick
        Try
            Try
                If Not LoginWindow Is Nothing Then
                    LoginWindow.Close()
                    LoginWindow.Dispose()
                End If
            Catch ex As Exception : End Try

            LoginWindow = New LoginForm1
            LoginWindow.Show()
        Catch ex As Exception
        End Try

        ' This runs outside the Try, so communications start even if creating the login window
        ' failed.
        Me.InitializeCommunications(enumConnectCommand.PERFORM_CLICK)

    End Sub

    Private Sub PhonebookEditToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles PhonebookEditToolStrip.ItemClicked
        Dim setPhoneData As New AllPhoneBooks.strucPhonebookData
        ' The clicked item's Name decides the action by matching it against the editor buttons'
        ' Name properties.
        Dim strModeButton As String = e.ClickedItem.Name

        Select Case strModeButton
            Case PhonebookEditButtonSaveClose.Name

                Try
                    ' When this returns True, setPhoneData holds the edited contact and is saved;
                    ' otherwise nothing is stored but the editor still closes.
                    If UserDataEdit.GetViewedPhoneData(setPhoneData, UserDataDisplay.enumExitBehaviour.Save) = True Then
                        Dim setBook As AllPhoneBooks.strucPhonebook

                        ' The book is chosen in order: the book whose GUID the contact carries,
                        ' then the last selected book, then the selected book. If all three are
                        ' Nothing, AddPhoneData throws and the error is logged below.
                        setBook = Books.GetBookByGUID(setPhoneData.PhoneBookGUID)

                        If setBook Is Nothing Then setBook = Books.LastSelectedPhonebook
                        If setBook Is Nothing Then setBook = Books.GetSelected

                        If UserDataEdit.NewPhoneDataCreated = True Then
                            'Add new phonedata
                            setBook.AddPhoneData(setPhoneData)
                        Else
                            'Modify existing phonedata
                            Books.ReplaceData(setPhoneData, True)
                            ' The buddy list keeps its own copy of the contact, so it is updated
                            ' along with the phonebook.
                            Buddies.ReplacePhonedataInBuddy(setPhoneData)
                        End If

                        ' Only the in-memory book changed so far; this writes it out.
                        Call Books.WriteBook(setBook.GUID)

                        ' Buddy update errors are swallowed here so they cannot skip closing the
                        ' editor.
                        Try
                            If Not UserDataEdit.Buddy Is Nothing Then
                                UserDataEdit.Buddy.PhonebookData = setPhoneData
                                Dim setStartUpItem As New clsStartUpItemViaBSServer
                                setStartUpItem.Start(UserDataEdit.Buddy.PhonebookData)
                            End If
                        Catch : End Try

                    End If
                    Call PhonebookEditClose_Click(Nothing, Nothing)
                Catch ex As Exception
                    log_add("FILE", "Error while saving contact(s). " & ex.Message)
                End Try


            Case PhonebookEditButtonClose.Name
                Try
                    ' With CancelQuestion, a True result means the user chose to keep the changes.
                    ' These go into the selected book, not the book found by GUID as in the save
                    ' branch.
                    If UserDataEdit.GetViewedPhoneData(setPhoneData, UserDataDisplay.enumExitBehaviour.CancelQuestion) = True Then
                        If UserDataEdit.NewPhoneDataCreated = True Then
                            'Add new phonedata
                            Books.GetSelected.AddPhoneData(setPhoneData)
                        Else
                            'Modify existing phonedata
                            Books.ReplaceData(setPhoneData, True)
                            Buddies.ReplacePhonedataInBuddy(setPhoneData)
                        End If

                        Call Books.WriteBook(Books.GetSelected.GUID)

                        Try
                            ' Speech data is reloaded after saving; failures are ignored.
                            SpeechDataLoad()
                        Catch
                        End Try

                    End If
                    Call PhonebookEditClose_Click(Nothing, Nothing)
                Catch ex As Exception
                    log_add("FILE", "Error while closing contact(s). " & ex.Message)
                End Try

            Case PhonebookEditButtonRemove.Name
                Try
                    ' RemoveData takes an array, so the single contact is wrapped in a one-element
                    ' array.
                    Dim arrDeleteData(0) As AllPhoneBooks.strucPhonebookData
                    Dim strUniqueString As String
                    ' The return value is ignored; the call is only used to fill setPhoneData with
                    ' the displayed contact.
                    Call UserDataEdit.GetViewedPhoneData(setPhoneData, UserDataDisplay.enumExitBehaviour.Cancel)
                    arrDeleteData(0) = setPhoneData
                    strUniqueString = Books.UniqueStringTo(setPhoneData)
                    ' Resource text 487 gets "xx1" replaced by the contact's unique string. Only
                    ' OK deletes and closes the editor; Cancel leaves it open.
                    If MsgBox(arrRes(SettingsBS.resvar, 487).Replace("xx1", strUniqueString), MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton1, ApplicationName) = MsgBoxResult.Ok Then
                        Books.RemoveData(arrDeleteData)
                        Call PhonebookEditClose_Click(Nothing, Nothing)
                    End If
                Catch ex As Exception
                    log_add("FILE", "Error while deleting contact(s). " & ex.Message)
                End Try

        End Select

    End Sub

    Private Sub ContextMenuStripCommunication_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripCommunication.ItemClicked
        Dim strModeButton As String = e.ClickedItem.Name

        Select Case strModeButton

            Case Communication_Properties.Name
                Me.Cursor = Cursors.WaitCursor
                Me.Cursor = Cursors.WaitCursor
                Call OpenPropertiesWindow()
                ' The properties window opens with the node tagged COMMUNICATION selected.
                PropertiesWindow.SelectNodeWithTag("COMMUNICATION")
                Me.Cursor = Cursors.Default

        End Select

    End Sub

    Private Sub ToolStripSplitButtonPhonebookFixed_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonPhonebookFixed.DropDownOpening
        ' The menu is placed in the owner's coordinates at the button's left edge, with a vertical
        ' offset equal to the button height. A 25-pixel button puts it 25 pixels down.
        Call ContextMenuStripPhonebook.Show(sender.owner, sender.bounds.left, sender.bounds.height)
    End Sub


    Private Sub MessageSendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageSendButton.Click
        With MessageRichText
            ' The message is prefixed with "Max: " and ends with CRLF, so each message takes its
            ' own line.
            Dim strMessageSendString As String = "Max: " & MessageTextInput.Text & vbCrLf
            ' The start is captured before appending so the selection covers only the new text.
            ' With 40 existing characters and "Max: hi" plus CRLF (9 chars), characters 40 to 48
            ' are colored.
            Dim intStart As Integer = .TextLength
            .AppendText(strMessageSendString)
            .Select(intStart, strMessageSendString.Length)
            .SelectionColor = Dark1SteelBlue
        End With
        MessageTextInput.Text = ""
    End Sub


    Private Sub ToolStripSplitButtonCommunicationFixed_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles ToolStripSplitButtonCommunicationFixed.DragEnter
        Dim bSubMenuClosed As Boolean
        Dim setObject(0) As ToolStripButton
        ' The drag is accepted with its allowed effect only when the data holds a ToolStripButton
        ' array; anything else gets DragDropEffects.None.
        If e.Data.GetDataPresent(setObject.GetType) Then
            setObject = e.Data.GetData(setObject.GetType)
            If Not bSubMenuClosed Then
                e.Effect = e.AllowedEffect
                Exit Sub
            End If
        End If

        e.Effect = DragDropEffects.None
        setObject = Nothing
    End Sub


    Private Sub ToolStripSplitButtonCommunicationFixed_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonCommunicationFixed.DropDownOpening
        Call ContextMenuStripCommunication.Show(sender.owner, sender.bounds.left, sender.bounds.height)
    End Sub


    Private Sub CommStrip1Function_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommStrip1Function.Click
        ' Subtracting the menu height from the button height opens the menu above the strip. A
        ' 25-pixel button and a 200-pixel menu give y = -175.
        Call ContextMenuStripFunction1.Show(sender.owner, sender.bounds.left, sender.bounds.height - ContextMenuStripFunction1.Height)
    End Sub

    Private Sub ContextMenuStripFunction1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripFunction1.ItemClicked
        ' The whole handler sits in a Try with an empty Catch, so a failing command ends silently.
        Try

            Dim strMode As String
            Dim strModeButton As String = e.ClickedItem.Name
            Dim setCom As AllCommunications.clsCommunication
            Select Case strModeButton

                Case Comm_Strip1Callback.Name
                    strMode = "CALLBACK"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Campon.Name
                    strMode = "CAMPON"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Conference.Name
                    strMode = "CONFERENCE"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1DTMF.Name
                    ' On an idle communication DTMF is sent as a command; during a call the DTMF
                    ' keyboard is opened instead.
                    If Communications.GetSelected.CallData.ConnectionState = AllCommunications.enumConnectionState.Idle Then
                        strMode = "DTMF"
                        Phone_Command(strMode, gDevice.Communications.GetSelected)
                    Else
                        DTMFKeyboardOpenClose(True)
                    End If

                Case Comm_Strip1Deflect.Name

                    ' Deflection works by marking a new UserDataDisplay as coming from the
                    ' deflection window, storing it in gUserData and switching the main panel to
                    ' the phonebook in select mode, where the target contact is picked.
                    Dim setUserData As New UserDataDisplay
                    Try
                        With setUserData
                            .ComeFrom = UserDataDisplay.enumComeFrom.DeflectionWindow
                            gUserData = setUserData
                            PhonebookSelectMode = True
                            MainWindow.Select_MainPanel("PHONEBOOK")
                        End With
                    Catch
                    End Try

                Case Comm_Strip1Down.Name
                    strMode = "CLEAR"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Hold.Name
                    strMode = "HOLD"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Intrusion.Name
                    strMode = "INTRUSION"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Pickup.Name
                    ' Pickup passes an extra communication whose Device is the number parsed from
                    ' PhoneRichtTextTo and whose Computer is the server name.
                    setCom = New AllCommunications.clsCommunication
                    setCom.Device = Books.GetNumberFromRichText(PhoneRichtTextTo.Text)
                    setCom.Computer = SettingsBS.servernamevar
                    setCom.isPickupviaBuddy = False
                    strMode = "PICKUP"
                    Phone_Command(strMode, gDevice.Communications.GetSelected, setCom)

                Case Comm_Strip1Recording.Name
                    Call VoiceRecord_Press(False, False)

                Case Comm_Strip1Transfer.Name
                    strMode = "TRANSFER"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1Up.Name
                    strMode = "DIAL"
                    Phone_Command(strMode, gDevice.Communications.GetSelected)

                Case Comm_Strip1MSUDial.Name
                    ' MSUControlSlavevar holds two flag characters: the first for dial, the second
                    ' for answer. Checking dial on "01" gives "11". With fewer than two
                    ' characters, Substring throws: the check mark has already toggled but the
                    ' setting stays unchanged.
                    Comm_Strip1MSUDial.Checked = Not Comm_Strip1MSUDial.Checked

                    If Comm_Strip1MSUDial.Checked = True Then
                        SettingsBS.MSUControlSlavevar = "1" + SettingsBS.MSUControlSlavevar.Substring(1, 1)
                    Else
                        SettingsBS.MSUControlSlavevar = "0" + SettingsBS.MSUControlSlavevar.Substring(1, 1)
                    End If

                Case Comm_Strip1MSUAnswer.Name
                    Comm_Strip1MSUAnswer.Checked = Not Comm_Strip1MSUAnswer.Checked

                    If Comm_Strip1MSUAnswer.Checked = True Then
                        ' Only the second character changes; unchecking answer on "11" gives "10".
                        SettingsBS.MSUControlSlavevar = SettingsBS.MSUControlSlavevar.Substring(0, 1) + "1"
                    Else
                        SettingsBS.MSUControlSlavevar = SettingsBS.MSUControlSlavevar.Substring(0, 1) + "0"
                    End If


                Case Comm_Strip1MSUTransfer.Name
                    ' The target contact carries only this device's own number, so the selected
                    ' communication is moved to this device.
                    Dim setTo As New AllPhoneBooks.strucPhonebookData
                    setTo.Number = gDevice.Device
                    Phone_DeflectOrTransferToPhoneData(Communications.GetSelected, setTo)

                Case Comm_Strip1Mailbox.Name
                    ' When no mailbox number is stored, the properties window opens at the
                    ' MAILBOX node instead of dialing.
                    If SettingsBS.strMailbox.Trim.Length = 0 Then
                        Me.Cursor = Cursors.WaitCursor
                        Call OpenPropertiesWindow()
                        PropertiesWindow.SelectNodeWithTag("MAILBOX")
                        Me.Cursor = Cursors.Default
                    Else
                        ' The mailbox number is dialed without a selected communication, and the
                        ' DTMF keyboard is opened.
                        strMode = "DIAL"
                        Phone_Command(strMode, Nothing, SettingsBS.strMailbox)

                        MainWindow.DTMFKeyboardOpenClose(True)

                        Dim setComParam As New clsCommandParameter
                        ' The keyboard is given the mailbox password followed by "1", to be sent
                        ' as DTMF once connected, and the communication is flagged as a mailbox
                        ' call.
                        setComParam.SendAsDTMFWhenConnected = SettingsBS.strMailboxPassword + "1"
                        setComParam.isMailboxComm = True
                        KeyboardWindow.CommandParameter = setComParam
                    End If


            End Select
        Catch
        End Try
    End Sub


    Private Sub Panel2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Resize
        ' The whole form is repainted whenever Panel2 changes size.
        Me.Invalidate()
    End Sub


    Private Sub Logo1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logo1.DoubleClick
        ' Double-clicking the logo runs the same handler as the window close button.
        WindowsClose_Click(Nothing, Nothing)
    End Sub

    Private Sub Logo1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logo1.MouseEnter
    End Sub

    Private Sub Logo1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logo1.MouseLeave
    End Sub


#Region " Toolstrip and search "
    Private Sub ToolStripSearch_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSearch.LocationChanged
        ' The search picture sits over the right end of the search text box, 20 pixels in from its
        ' edge. With the strip at left 100, the box at 10 and width 150, it lands at 240.
        ' BringToFront keeps it above the strip.
        ToolStripSplitPictureSearch.Left = sender.Left + ToolStripSplitTextSearch.Bounds.Left + ToolStripSplitTextSearch.Bounds.Width - 20
        ToolStripSplitPictureSearch.Top = ToolStripSearch.Top + 5
        ToolStripSplitPictureSearch.BringToFront()
        Panel3.Invalidate()
    End Sub

    Private Sub ToolStripSearch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSearch.Resize
        ' Resize and SizeChanged both re-place the picture and start a 20 ms timer.
        ToolStripSearch_LocationChanged(sender, Nothing)
        Searchbutton_Timer.Interval = 20
        Searchbutton_Timer.Enabled = True
        Searchbutton_Timer.Start()
    End Sub

    Private Sub ToolStripSearch_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSearch.SizeChanged
        ToolStripSearch_LocationChanged(sender, Nothing)
        Searchbutton_Timer.Interval = 20
        Searchbutton_Timer.Enabled = True
        Searchbutton_Timer.Start()
    End Sub

    Private Sub Searchbutton_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Searchbutton_Timer.Tick
        ' The timer stops on its first tick, so each start produces a single tick.
        Searchbutton_Timer.Stop()
    End Sub

#End Region

End Class
