' Handles dragging, dropping and clicking on the grid of buddy cell panels, where each panel's Tag
' holds the buddy shown in that field. DragOver and DragDrop recognise the same four payloads, all
' passed as arrays: tree nodes from the buddy tree, another cell panel, phonebook grid rows and
' communications. Depending on the payload, DragDrop places a tree buddy in the field, swaps two
' fields along with their parallel pictures, checkboxes and bars, hands a call to the field's
' buddy, or creates a new buddy from a grid row. MouseDown starts a panel drag on the left button,
' treats two quick left clicks as a call action, and opens the field context menu for other
' buttons. Any change to the fields ends in write_ini(False).
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Net
Imports System.IO
Imports System.Drawing.Printing
Imports System.Threading
Imports Google.GData.Calendar
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports System.Security.Cryptography
Imports System.Web.HttpUtility


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Buddy Cellpanel"

#Region "Buddy List Cellpanel Events"

    ''' <summary>
    ''' Index is the cell the drop landed on. Tree node drops are handled outside any catch-all, but
    ''' every other payload runs inside one Try whose empty Catch swallows all errors. An exception
    ''' in the middle of a swap can therefore leave the two fields only partly exchanged.
    ''' </summary>
    Private Sub CellPanelList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles CellPanelList.DragDrop
        Dim SourceFieldBuddy As AllBuddies.strucBuddy
        Dim TargetFieldBuddy As AllBuddies.strucBuddy
        Dim TransitBuddy As AllBuddies.strucBuddy
        Dim tmp As String
        Dim SourceWidth As Integer
        Dim TargetWidth As Integer
        Dim TransitCheckMarkSource As CheckBox
        Dim TransitCheckMarkTarget As CheckBox
        Dim SourceCheckMark As Boolean
        Dim TargetCheckMark As Boolean
        Dim SourceCustomPanelColor As Color
        Dim TargetCustomPanelColor As Color
        Dim SourceCheckMarkEnabled As Boolean
        Dim TargetCheckMarkEnabled As Boolean
        Dim SourceCustomCellPictureImage As Image
        Dim TargetCustomCellPictureImage As Image
        Dim SourceCustomPanel As CustomPanelControl.CustomPanel
        Dim TargetCustomPanel As CustomPanelControl.CustomPanel
        Dim SourceCustomCellPicture As Object
        Dim TargetCustomCellPicture As Object
        Dim SourceCheckMarkVisible As Boolean
        Dim TargetCheckMarkVisible As Boolean
        ' These one-element arrays exist only so GetType yields the array type used as the data
        ' format. Payloads are arrays, as MouseDown shows when it passes a CustomPanel array to
        ' DoDragDrop.
        Dim mytreenode As TreeNode() = New TreeNode() {Nothing}
        Dim mycommunication As AllCommunications.clsCommunication() = New AllCommunications.clsCommunication() {Nothing}
        Dim myCellPanels As CustomPanelControl.CustomPanel() = New CustomPanelControl.CustomPanel() {Nothing}
        Dim mydatagridviewrow As DataGridViewRow() = New DataGridViewRow() {Nothing}


        Dim TargetPicture As PictureBox
        Dim SourceCustomPanels As CustomPanelControl.CustomPanel
        Dim TargetCustomPanels As CustomPanelControl.CustomPanel
        TargetCustomPanels = CellPanelList.Item(Index)

        SourceFieldBuddy = Nothing
        TargetFieldBuddy = Nothing
        TransitBuddy = Nothing
        Dim UpdatedIndicator As Boolean
        UpdatedIndicator = False

        TransitCheckMarkSource = New CheckBox
        TransitCheckMarkTarget = New CheckBox

        'if moving a treenode from buddy treeview to a specific field of buddy list
        If e.Data.GetDataPresent(mytreenode.GetType) = True Then
            mytreenode = e.Data.GetData(mytreenode.GetType)
            Dim mytransitTreenode As TreeNode
            mytransitTreenode = mytreenode(0)
            SourceFieldBuddy = mytransitTreenode.Tag
            TargetFieldBuddy = TargetCustomPanels.Tag
            ' A buddy may appear in only one field. The buddy window's TopMost is lifted so the
            ' message box is not hidden behind it, and it is restored only when the foreground
            ' setting is Permanent.
            If Buddies.IsExistingInField(SourceFieldBuddy) Then
                Try
                    If BuddyWindow.TopMost Then
                        BuddyWindow.TopMost = False
                    End If

                Catch
                End Try
                MsgBox(arrRes(SettingsBS.resvar, 1301))
                Try
                    If SettingsBS.foregroundvar = enumForeground.Permanent Then
                        BuddyWindow.TopMost = True
                    End If

                Catch
                End Try
                Exit Sub
            End If
            'if buddy is not existing in fields, replace the old buddy of the specific field, with this new buddy
            Try
                ' The new buddy takes over the grid row and column of the buddy it replaces. If
                ' the field was empty, the late-bound read throws and the buddy keeps its own
                ' coordinates.
                SourceFieldBuddy.Row = TargetFieldBuddy.Row
                SourceFieldBuddy.Column = TargetFieldBuddy.Column
            Catch
            End Try
            SourceFieldBuddy.CellListIndex = Index
            TargetPicture = CellPicCallState(Index)
            ' The panel now refers to the dropped buddy, and its caption is taken from the tree
            ' node text.
            TargetCustomPanels.Tag = SourceFieldBuddy
            TargetCustomPanels.ForeGroundText = mytransitTreenode.Text
            Buddy_SetIconsAndPictureVisibilitySingle(SourceFieldBuddy)
            SourceFieldBuddy.SetDiversionIndicator()
            SourceFieldBuddy.SetInfoIndicator()
            SourceFieldBuddy.SetCalendarIndicator()
            SourceFieldBuddy.SetClientLoggedIndicator()
            Try
                ' Only queue buddies show a bar, and its height equals their communication count.
                ' For example, a queue with 3 communications gets BarHeight 3. Any other
                ' attribute, or missing phonebook data, gives 0.
                If SourceFieldBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Queue Then
                    TargetCustomPanels.BarHeight = SourceFieldBuddy.colCommunications.Count
                Else
                    TargetCustomPanels.BarHeight = 0
                End If
            Catch
                TargetCustomPanels.BarHeight = 0
            End Try

            'save all coordinates in ini file
            UpdatedIndicator = True
        Else
            Try
                'if moving a cellpanel from cellpanellist to another cellpanel of the buddy list, exchange the buddies
                If e.Data.GetDataPresent(myCellPanels.GetType) = True Then
                    myCellPanels = e.Data.GetData(myCellPanels.GetType)
                    SourceCustomPanels = myCellPanels(0)

                    ' Dropping a panel on itself does nothing. DragOver already shows None for
                    ' this case.
                    If SourceCustomPanels Is TargetCustomPanels Then Exit Sub
                    Try
                        ' Late-bound access through Tag compiles only because Option Strict is
                        ' Off. If the Tag is Nothing, the call throws, the error is ignored, and
                        ' SourceFieldBuddy stays Nothing.
                        SourceFieldBuddy = Buddies.GetBuddyByID(SourceCustomPanels.Tag.phonebookdata.id)

                    Catch
                    End Try
                    If SourceFieldBuddy Is Nothing Then Exit Sub
                    Try
                        TargetFieldBuddy = Buddies.GetBuddyByID(TargetCustomPanels.Tag.phonebookdata.id)

                    Catch
                    End Try
                    ' TransitBuddy keeps the target panel's raw Tag, even when Buddies has no
                    ' entry for it, so its coordinates can be reused below.
                    Try
                        TransitBuddy = TargetCustomPanels.Tag
                    Catch ex As Exception

                    End Try
                    ' When the target field has no registered buddy, a placeholder is built for
                    ' it. It gets the drop Index and coordinates of -1, or the coordinates of
                    ' whatever the Tag held, so the swap still has a partner.
                    If TargetFieldBuddy Is Nothing Then
                        TargetFieldBuddy = New AllBuddies.strucBuddy
                        TargetFieldBuddy.CellListIndex = Index
                        TargetFieldBuddy.Row = -1
                        TargetFieldBuddy.Column = -1
                        Try
                            TargetFieldBuddy.Row = TransitBuddy.Row
                            TargetFieldBuddy.Column = TransitBuddy.Column
                        Catch
                        End Try
                        If TargetFieldBuddy Is Nothing Then TargetFieldBuddy = TargetCustomPanels.Tag
                    End If

                    Dim SourceRow As Integer
                    Dim SourceColumn As Integer
                    Dim SourceIndex As Integer
                    Dim TargetRow As Integer
                    Dim TargetColumn As Integer
                    Dim TargetIndex As Integer

                    'save coordinates before replacement
                    SourceRow = SourceFieldBuddy.Row
                    SourceColumn = SourceFieldBuddy.Column
                    SourceIndex = SourceFieldBuddy.CellListIndex
                    TargetRow = TargetFieldBuddy.Row
                    TargetColumn = TargetFieldBuddy.Column
                    TargetIndex = TargetFieldBuddy.CellListIndex

                    'Row Column inverse
                    SourceFieldBuddy.Row = TargetRow
                    SourceFieldBuddy.Column = TargetColumn
                    SourceFieldBuddy.CellListIndex = TargetIndex
                    TargetFieldBuddy.Row = SourceRow
                    TargetFieldBuddy.Column = SourceColumn
                    TargetFieldBuddy.CellListIndex = SourceIndex

                    'exchange the buddies
                    Buddies.ReplaceBuddy(SourceFieldBuddy)
                    Buddies.ReplaceBuddy(TargetFieldBuddy)

                    ' Tags are reassigned through the swapped indices. This relies on each buddy's
                    ' stored CellListIndex matching the panel that actually shows it.
                    Me.CellPanelList.Item(TargetIndex).Tag = SourceFieldBuddy
                    Me.CellPanelList.Item(SourceIndex).Tag = TargetFieldBuddy


                    'exchange text
                    tmp = SourceCustomPanels.ForeGroundText
                    SourceCustomPanels.ForeGroundText = TargetCustomPanels.ForeGroundText
                    TargetCustomPanels.ForeGroundText = tmp

                    'exchange colors
                    SourceCustomPanel = Me.CellPanelList.Item(SourceIndex)
                    SourceCustomPanelColor = SourceCustomPanel.BackColor
                    TargetCustomPanel = Me.CellPanelList.Item(TargetIndex)
                    TargetCustomPanelColor = TargetCustomPanel.BackColor
                    SourceCustomPanel.BackColor = TargetCustomPanelColor
                    SourceCustomPanel.BackColorHot2 = SourceCustomPanel.BackColor
                    TargetCustomPanel.BackColor = SourceCustomPanelColor
                    TargetCustomPanel.BackColorHot2 = TargetCustomPanel.BackColor

                    ' CellPicCallState runs parallel to CellPanelList, using the same index for
                    ' the same field. The pictures are typed Object, so Image is accessed
                    ' late-bound.
                    SourceCustomCellPicture = CellPicCallState.Item(SourceIndex)
                    SourceCustomCellPictureImage = SourceCustomCellPicture.Image
                    TargetCustomCellPicture = CellPicCallState.Item(TargetIndex)
                    TargetCustomCellPictureImage = TargetCustomCellPicture.Image
                    SourceCustomCellPicture.Image = TargetCustomCellPictureImage
                    TargetCustomCellPicture.Image = SourceCustomCellPictureImage

                    'exchange checkmarks
                    TransitCheckMarkSource = CellCheckACD.Item(SourceIndex)
                    SourceCheckMarkEnabled = TransitCheckMarkSource.Enabled
                    SourceCheckMarkVisible = TransitCheckMarkSource.Visible
                    SourceCheckMark = TransitCheckMarkSource.Checked
                    TransitCheckMarkTarget = CellCheckACD.Item(TargetIndex)
                    TargetCheckMarkEnabled = TransitCheckMarkTarget.Enabled
                    TargetCheckMarkVisible = TransitCheckMarkTarget.Visible
                    TargetCheckMark = TransitCheckMarkTarget.Checked


                    TransitCheckMarkSource.Enabled = TargetCheckMarkEnabled
                    TransitCheckMarkSource.Visible = TargetCheckMarkVisible
                    TransitCheckMarkSource.Checked = TargetCheckMark
                    TransitCheckMarkTarget.Enabled = SourceCheckMarkEnabled
                    TransitCheckMarkTarget.Visible = SourceCheckMarkVisible
                    TransitCheckMarkTarget.Checked = SourceCheckMark
                    TransitCheckMarkTarget.BringToFront()
                    TransitCheckMarkSource.BringToFront()

                    'exchange queue flags

                    SourceWidth = SourceCustomPanels.BarHeight
                    TargetWidth = TargetCustomPanels.BarHeight
                    TargetCustomPanels.BarHeight = SourceWidth
                    SourceCustomPanels.BarHeight = TargetWidth


                    'have backbars updated

                    Buddy_SetIconsAndPictureVisibilitySingle(SourceFieldBuddy)
                    Buddy_SetIconsAndPictureVisibilitySingle(TargetFieldBuddy)

                    SourceFieldBuddy.SetDiversionIndicator()
                    TargetFieldBuddy.SetDiversionIndicator()
                    SourceFieldBuddy.SetInfoIndicator()
                    TargetFieldBuddy.SetInfoIndicator()
                    SourceFieldBuddy.SetCalendarIndicator()
                    TargetFieldBuddy.SetCalendarIndicator()
                    SourceFieldBuddy.SetClientLoggedIndicator()
                    TargetFieldBuddy.SetClientLoggedIndicator()

                    ' After the swap, each panel shows the picture of the buddy it now holds: the
                    ' source panel gets the target buddy's image. A failed load leaves the panel
                    ' with no image.
                    Try
                        SourceCustomPanels.ForeGroundImage = clsGeneral.LoadImage(TargetFieldBuddy.PhonebookData.PicturePathName)

                    Catch
                        SourceCustomPanels.ForeGroundImage = Nothing
                    End Try
                    Try
                        TargetCustomPanels.ForeGroundImage = clsGeneral.LoadImage(SourceFieldBuddy.PhonebookData.PicturePathName)

                    Catch
                        TargetCustomPanels.ForeGroundImage = Nothing
                    End Try


                    ' Both panels are invalidated so they repaint with the swapped colours, text,
                    ' images and bars.
                    Me.CellPanelList.Item(TargetIndex).Invalidate()
                    Me.CellPanelList.Item(SourceIndex).Invalidate()
                    UpdatedIndicator = True

                    'if a call is dropped on a field, deflect or transfer it to this buddy
                ElseIf e.Data.GetDataPresent(mycommunication.GetType) = True Then
                    mycommunication = e.Data.GetData(mycommunication.GetType)
                    TargetFieldBuddy = TargetCustomPanels.Tag
                    TargetFieldBuddy = Buddies.GetBuddyByID(TargetFieldBuddy.PhonebookData.ID)
                    Phone_DeflectOrTransferToPhoneData(mycommunication(0), TargetFieldBuddy.PhonebookData)
                Else
                    Dim NewBuddy As AllBuddies.strucBuddy
                    Dim NewNodeAdded As Boolean
                    Dim ExistingBuddy As AllBuddies.strucBuddy
                    Dim NewNode As TreeNode
                    Dim TransitBook As AllPhoneBooks.strucPhonebookData
                    Dim StartUpItem As clsStartUpItemViaBSServer
                    Dim RootNode As TreeNode

                    NewNodeAdded = False
                    'check if datagridviewrows are dropped
                    If e.Data.GetDataPresent(mydatagridviewrow.GetType) = True Then
                        ' Only the first row is read. DragOver allows a drop only when the array
                        ' holds exactly one row.
                        mydatagridviewrow = e.Data.GetData(mydatagridviewrow.GetType)
                        NewBuddy = New AllBuddies.strucBuddy
                        TransitBook = mydatagridviewrow(0).Tag
                        NewBuddy.PhonebookData = TransitBook
                        If Buddies.IsExistingInField(NewBuddy) Then
                            Try
                                If BuddyWindow.TopMost Then
                                    BuddyWindow.TopMost = False
                                End If

                            Catch
                            End Try
                            MsgBox(arrRes(SettingsBS.resvar, 1301))
                            Try
                                If SettingsBS.foregroundvar = enumForeground.Permanent Then
                                    BuddyWindow.TopMost = True
                                End If

                            Catch
                            End Try
                            Exit Sub
                        End If
                        ' Any buddy already registered under this phonebook ID is removed from the
                        ' list before the check below. Errors during removal are ignored.
                        Try
                            ExistingBuddy = Buddies.GetBuddyByID(TransitBook.ID)
                            If Not ExistingBuddy Is Nothing Then Buddies.RemoveList(ExistingBuddy)
                        Catch
                        End Try
                        ' The buddy name is the phonebook name, three spaces, then the number.
                        NewBuddy.BuddyName = TransitBook.Name & "   " & TransitBook.Number
                        If Buddies.GetBuddyByID(TransitBook.ID) Is Nothing Then
                            ' If the password check fails, the drop is abandoned before anything
                            ' is added.
                            If Not PasswordCheckUser(TransitBook) Then Exit Sub
                            NewNode = New TreeNode
                            NewNode.Text = NewBuddy.BuddyName.Replace(vbCrLf, " ")
                            NewNode.Tag = NewBuddy
                            ' Intern and Queue entries get fixed image keys. Undefined entries get
                            ' a key derived from the buddy name, and any other attribute gets its
                            ' key from Books. A failed lookup leaves the key empty.
                            Select Case NewBuddy.PhonebookData.Attribute
                                Case AllPhoneBooks.enumAttribute.Intern
                                    NewNode.ImageKey = "INTERN"
                                Case AllPhoneBooks.enumAttribute.Queue
                                    NewNode.ImageKey = "QUEUE"
                                Case Else
                                    Try
                                        If NewBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Undefined Then
                                            NewNode.ImageKey = GetManWomanImageKey(NewBuddy.BuddyName)
                                        Else
                                            NewNode.ImageKey = Books.GetAttributeImageKey(NewBuddy.PhonebookData.Attribute)
                                        End If
                                    Catch
                                    End Try
                            End Select
                            NewNode.SelectedImageKey = NewNode.ImageKey
                            ' The node is added under the first root node, and that root is
                            ' expanded when the new node is its only child.
                            RootNode = BuddyTreeView.Nodes(0)
                            RootNode.Nodes.Add(NewNode)
                            If RootNode.Nodes.Count = 1 Then RootNode.Expand()
                            NewNodeAdded = True
                            ' Only Intern and Queue entries start a clsStartUpItemViaBSServer with
                            ' their phonebook data.
                            Select Case NewBuddy.PhonebookData.Attribute
                                Case AllPhoneBooks.enumAttribute.Intern, AllPhoneBooks.enumAttribute.Queue
                                    StartUpItem = New clsStartUpItemViaBSServer
                                    StartUpItem.Start(NewBuddy.PhonebookData)
                            End Select
                        Else
                            Try
                                If BuddyWindow.TopMost Then
                                    BuddyWindow.TopMost = False
                                End If

                            Catch
                            End Try
                            ' A buddy still registered under this ID is reported with resource
                            ' text 1302, and the drop ends without changing the field.
                            MsgBox(NewBuddy.BuddyName & vbCrLf & vbCrLf & arrRes(SettingsBS.resvar, 1302), MsgBoxStyle.Information)
                            Try
                                If SettingsBS.foregroundvar = enumForeground.Permanent Then
                                    BuddyWindow.TopMost = True
                                End If

                            Catch
                            End Try
                            BuddyWindow.HelpCheck(False)
                            Exit Sub
                        End If
                        ' The tree is re-sorted so the new node takes its sorted place.
                        If NewNodeAdded Then BuddyTreeView.Sort()
                        BuddyWindow.HelpCheck(False)
                        Try
                            NewBuddy.CellListIndex = Index
                            TargetPicture = CellPicCallState(Index)
                        Catch
                        End Try
                        Try
                            ' The new buddy inherits the row and column of the buddy previously in
                            ' the field. On an empty field, the late-bound read throws and the
                            ' coordinates stay at their defaults.
                            NewBuddy.Row = TargetCustomPanels.Tag.row
                            NewBuddy.Column = TargetCustomPanels.Tag.column
                        Catch
                        End Try
                        Try
                            TargetCustomPanels.Tag = NewBuddy
                            TargetCustomPanels.ForeGroundText = NewNode.Text
                        Catch
                        End Try
                        Buddy_SetIconsAndPictureVisibilitySingle(NewBuddy)
                        NewBuddy.SetDiversionIndicator()
                        NewBuddy.SetInfoIndicator()
                        NewBuddy.SetCalendarIndicator()
                        NewBuddy.SetClientLoggedIndicator()
                        UpdatedIndicator = True
                    End If
                End If
            Catch
            End Try
        End If

        ' Settings are written once per successful placement or swap, and a failed write is
        ' ignored.
        Try
            If UpdatedIndicator Then write_ini(False)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: tree node, cell panel, grid rows, then communication. The first
    ''' match sets the effect and exits. Anything unmatched, or any exception, gets None or leaves
    ''' the effect as it was.
    ''' </summary>
    Private Sub CellPanelList_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles CellPanelList.DragOver
        Dim CellPanelListImage As CustomPanelControl.CustomPanel
        Dim mytreenode As TreeNode() = New TreeNode() {Nothing}
        Dim mycommunication As AllCommunications.clsCommunication() = New AllCommunications.clsCommunication() {Nothing}
        Dim myCellPanels As CustomPanelControl.CustomPanel() = New CustomPanelControl.CustomPanel() {Nothing}
        Dim mydatagridviewrow As DataGridViewRow() = New DataGridViewRow() {Nothing}
        CellPanelListImage = CellPanelList.Item(Index)
        Try



            If e.Data.GetDataPresent(mytreenode.GetType) = True Then
                mytreenode = e.Data.GetData(mytreenode.GetType)
                Dim mytransitTreenode As TreeNode
                mytransitTreenode = mytreenode(0)


                ' Level 0 is a root node, which does not represent a single buddy, so only deeper
                ' nodes may be copied into a field.
                If mytransitTreenode.Level < 1 Then

                    e.Effect = DragDropEffects.None

                Else
                    e.Effect = DragDropEffects.Copy

                End If
                Exit Sub
            End If
            If e.Data.GetDataPresent(myCellPanels.GetType) = True Then
                myCellPanels = e.Data.GetData(myCellPanels.GetType)
                If myCellPanels(0) Is CellPanelListImage Then

                    e.Effect = DragDropEffects.None
                Else
                    e.Effect = DragDropEffects.Move
                End If
                Exit Sub

            End If
            If e.Data.GetDataPresent(mydatagridviewrow.GetType) Then
                mydatagridviewrow = e.Data.GetData(mydatagridviewrow.GetType)

                ' UBound 0 means exactly one row. For example, two selected rows give UBound 1,
                ' and the drop is refused.
                If UBound(mydatagridviewrow) = 0 Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
                Exit Sub
            End If
            If e.Data.GetDataPresent(mycommunication.GetType) = True Then
                mycommunication = e.Data.GetData(mycommunication.GetType)
                e.Effect = DragDropEffects.Move
                Exit Sub
            End If
            e.Effect = System.Windows.Forms.DragDropEffects.None
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Every click records its screen position in Buddies.LastMouseClickPosition before the button
    ''' is examined.
    ''' </summary>
    Private Sub CellPanelList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles CellPanelList.MouseDown
        Dim FieldBuddy As AllBuddies.strucBuddy
        Dim CellPanelListImage As CustomPanelControl.CustomPanel
        Dim myCellPanels As CustomPanelControl.CustomPanel() = New CustomPanelControl.CustomPanel() {Nothing}
        FieldBuddy = Nothing
        Dim TransitBook As AllPhoneBooks.strucPhonebookData = Nothing

        Try
            CellPanelListImage = CellPanelList.Item(Index)

            Buddies.LastMouseClickPosition = CellPanelListImage.PointToScreen(e.Location)

            If e.Button = Windows.Forms.MouseButtons.Left Then

                'doubleclick on cp to pick up and deflect calls

                Try
                    ' Double-click detection uses a shared flag and a timer. The first left click
                    ' sets the flag and starts a 300 ms timer. A second click while the flag is
                    ' still set stops the timer, loads the field buddy's phonebook data into the
                    ' phone target, selects the first combo entry and runs the Up toolstrip
                    ' action. It then exits without starting a drag.
                    If BuddyDoubleClickFlag = True Then
                        BuddyDoubleClickFlag = False
                        BuddyDoubleClickDetectionTimer.Stop()
                        Try
                            FieldBuddy = CellPanelListImage.Tag
                            TransitBook = FieldBuddy.PhonebookData
                            FieldBuddy = Buddies.GetBuddyByID(TransitBook.ID)
                            PhoneRichTextTo_SetData(Nothing, FieldBuddy.PhonebookData, False)
                            Me.PhoneNewCombo.Text = PhoneNewComboSelections(0)

                            PhoneControlToolStrip_Up_Click(Nothing, Nothing)
                        Catch
                        End Try
                        Exit Sub

                    Else
                        BuddyDoubleClickFlag = True
                        BuddyDoubleClickDetectionTimer.Interval = 300
                        BuddyDoubleClickDetectionTimer.Start()
                    End If

                Catch

                End Try


                ' After the first click, a drag starts with a one-element panel array, the type
                ' that DragOver and DragDrop test for. DoDragDrop does not return until the drag
                ' ends.
                myCellPanels(0) = CellPanelList.Item(Index)

                myCellPanels(0).DoDragDrop(myCellPanels, DragDropEffects.Move)
                Exit Sub
            End If

            ' For any other button, the field's buddy is re-fetched by ID. An empty or
            ' unregistered field opens no menu, and the context menu opens at the click point
            ' marked as coming from a field.
            FieldBuddy = CellPanelList.Item(Index).Tag
            FieldBuddy = Buddies.GetBuddyByID(FieldBuddy.PhonebookData.ID)
            If FieldBuddy Is Nothing Then Exit Sub
            BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.FIELD
            BuddyTreeviewFieldOpenContext(FieldBuddy, False, CellPanelListImage.PointToScreen(e.Location), Nothing)

        Catch

        End Try

    End Sub

#End Region

#End Region


End Class
