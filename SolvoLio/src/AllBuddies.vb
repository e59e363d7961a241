' Keeps the buddy list: each buddy is a strucBuddy held as the Tag of a child node under a
' top-level group node in BuddyTreeView, and it may also sit in a grid cell of CellPanelList
' addressed by its CellListIndex. Lookups walk the tree by phonebook ID or by device, while
' ReplaceBuddy and ReplaceBuddyInField push changed buddy data back into tree nodes and cells.
' GetIconAndBackColor turns a buddy's communications and the settings into an icon key and a back
' color. CreateStringfromBuddy and CreateBuddyfromString convert a buddy to and from a
' "||"-separated record, and a 500 ms timer started in the constructor blinks alerting calls.
Imports System.Drawing
Imports System.IO
Imports System.Web
Imports System.Threading
Imports System.Collections
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Security
Imports System.Security.Cryptography
Imports System.Globalization

Public Class AllBuddies
    '############################ CLASSES #####################################################################
    Public Structure strucBuddyGraphicsData
        Public ImageKey As String
        Public ImageKeyList As String
        ''' <summary>
        ''' Holds the derived connection state even when no icon or color was chosen for it, so
        ''' callers can still tell Connected or Alerting apart.
        ''' </summary>
        Public IconConnectionState As AllCommunications.enumConnectionState
        Public BackColor As Color
    End Structure
    ''' <summary>
    ''' The members follow the same order as the fields CreateStringfromBuddy writes: row, column,
    ''' color, name, number, ID, ACD group and popup flag.
    ''' </summary>
    Public Enum enumBuddyField
        ROW
        COLUMN
        COLORBASE
        NAME
        NUMBER
        ID
        ACDGROUP
        POPUP
    End Enum
    ''' <summary>
    ''' Declared as a class, so the instance is shared by reference: the tree node Tag and the cell
    ''' Tag can point at the same object, and RemoveField finds a buddy's cell by that reference
    ''' identity.
    ''' </summary>
    Public Class strucBuddy
        Public PhonebookData As AllPhoneBooks.strucPhonebookData
        ''' <summary>
        ''' A VB Collection, so it is 1-based; the blink timer reads item 1 as the first
        ''' communication, and GetIconAndBackColor scans it to derive the call state.
        ''' </summary>
        Public colCommunications As New Collection
        ''' <summary>
        ''' Row, Column and CellListIndex stay at -1 while the buddy has no grid cell; RemoveField
        ''' puts all three back to -1, and the indicator code only touches cells when CellListIndex
        ''' is 0 or more.
        ''' </summary>
        Public Row As Integer = -1
        Public Column As Integer = -1
        Public CellListIndex As Integer = -1
        ''' <summary>
        ''' Key into ImageListGeneral15_Buddy; ReplaceBuddy copies it to the tree node only when it
        ''' is not empty, and ReplaceBuddyInField shows it in the cell's call-state picture.
        ''' </summary>
        Public ImageKey_CallState As String = ""
        Public SimpleCallState As Integer
        ''' <summary>
        ''' Plain black, compared channel by channel including alpha, means no custom color: with
        ''' color signalling off, GetIconAndBackColor and the blink timer then show the cell
        ''' transparent instead of black.
        ''' </summary>
        Public ColorBase As Color
        Public BuddyName As String = ""
        Public ACDgroup As String = ""
        Public Popup As Boolean = False
        ''' <summary>
        ''' When False, SetColorOfResolved paints the node and the cell text red and adds a tooltip.
        ''' </summary>
        Public isResolved As Boolean = True
        Public OLRecipient As Object = Nothing
        Public BuddyCommunication As BuddyCommunicationForm = Nothing

        ''' <summary>
        ''' Split on "|" by isInfoSet_BS, which treats fields 0, 6, 8 and 10 as flags where "1"
        ''' means set.
        ''' </summary>
        Public InfoStringBS As String = ""
        ''' <summary>
        ''' "254" means no message, a text whose Val is 0 means free text held in InfoBPText, and 1
        ''' to 7 select a predefined message whose format is strFixedInfoFormat at index type minus
        ''' 1.
        ''' </summary>
        Public InfoBPType As String = ""
        Public InfoBPText As String = ""
        Public InfoBPSet As Boolean = False
        Public InfoBSSet As Boolean = False
        Public InfoSet As Boolean = False
        Public InfoToolTip As System.Windows.Forms.ToolTip = Nothing

        Public DiversionSet As Boolean = False
        ''' <summary>
        ''' A run of "0"/"1" flags read by Diversion_SetBoxes at positions 0 to 6, so it needs at
        ''' least seven characters for all boxes to be set.
        ''' </summary>
        Public DiversionTypeString As String = ""
        Public DiversionTarget As String = ""
        Public DiversionServer As String = ""
        Public DiversionTextExternMXONE As String = ""
        Public DiversionToolTip As System.Windows.Forms.ToolTip = Nothing

        Public ClientLoggedSet As Boolean = False
        Public CalendarSet As Boolean = False
        Public CalendarBusyStatus As Integer = 0
        Public CalendarToolTip As System.Windows.Forms.ToolTip = Nothing
        Public ACDSet As Boolean = False 'indicates if an ACD is set up by this buddy
        ''' <summary>
        ''' Offers Copy only over a top-level node, and only for either an array of grid rows or an
        ''' array of tree nodes whose first node is a child node other than the target itself; every
        ''' other case, including any exception, ends with no effect.
        ''' </summary>
        Private Sub BuddyFieldPanel_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            ' These one-element arrays are never filled here; they only supply the array types
            ' DataGridViewRow() and TreeNode() that the drag data is tested and read as.
            Dim myDataGridViewRow() As DataGridViewRow = New DataGridViewRow(0) {}
            Dim myTreeNode() As TreeNode = New TreeNode(0) {}
            Dim oTreeView As TreeView = CType(sender, TreeView)
            Dim myNode As TreeNode

            Try
                ' Drag coordinates are in screen space, so they are turned into client coordinates
                ' before the node hit test.
                myNode = oTreeView.GetNodeAt(oTreeView.PointToClient(New Point(e.X, e.Y)))
                If Not myNode Is Nothing Then
                    If myNode.Level < 1 Then
                        If e.Data.GetDataPresent(myDataGridViewRow.GetType) Then
                            e.Effect = DragDropEffects.Copy
                            Exit Sub
                        End If

                        If e.Data.GetDataPresent(myTreeNode.GetType) Then
                            myTreeNode = CType(e.Data.GetData(myTreeNode.GetType), TreeNode())
                            ' Only the first dragged node is checked, and And evaluates both
                            ' sides, so a missing first node throws and lands in the empty Catch.
                            If (Not myTreeNode(0) Is myNode) And (myTreeNode(0).Level > 0) Then
                                e.Effect = DragDropEffects.Copy
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Catch
            End Try

            ' Reached whenever no accepted case left early, and also after any exception above.
            e.Effect = DragDropEffects.None
        End Sub

        ''' <summary>
        ''' Handles two drops onto a node: grid rows become new buddies under that node, and dragged
        ''' tree nodes are moved under it; exceptions are swallowed, so a failure part way leaves
        ''' the earlier items added.
        ''' </summary>
        Private Sub BuddyFieldPanel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            Dim myBuddy As strucBuddy
            Dim myDataGridViewRow() As DataGridViewRow = New DataGridViewRow(0) {}
            Dim myTreeNode() As TreeNode = New TreeNode(0) {}
            Dim myNewNode As TreeNode
            Dim oTreeView As TreeView = CType(sender, TreeView)
            Dim strName As String = ""
            Dim myPhonedata As AllPhoneBooks.strucPhonebookData
            Dim myNode As TreeNode

            Try
                myNode = oTreeView.GetNodeAt(oTreeView.PointToClient(New Point(e.X, e.Y)))
                If Not myNode Is Nothing Then
                    'CASE drop from datagridview
                    If e.Data.GetDataPresent(myDataGridViewRow.GetType) Then
                        ' Each grid row carries its phonebook entry in its Tag, and each row
                        ' yields one new buddy.
                        myDataGridViewRow = CType(e.Data.GetData(myDataGridViewRow.GetType), DataGridViewRow())
                        For Each myDataGridViewRow_ As DataGridViewRow In myDataGridViewRow
                            myPhonedata = CType(myDataGridViewRow_.Tag, AllPhoneBooks.strucPhonebookData)
                            myBuddy = New AllBuddies.strucBuddy
                            myBuddy.PhonebookData = myPhonedata
                            ' The display name is name, three spaces, number: Name "Ann" and
                            ' Number "201" give "Ann   201".
                            strName = myPhonedata.Name & "   " & myPhonedata.Number
                            myBuddy.BuddyName = strName

                            'check for uniqueness
                            If modApplication.Buddies.GetBuddyByID(myPhonedata.ID) Is Nothing Then
                                myNewNode = New TreeNode
                                myNewNode.Text = strName
                                myNewNode.Tag = myBuddy
                                myNewNode.ImageKey = modApplication.GetManWomanImageKey(strName)
                                myNewNode.SelectedImageKey = myNewNode.ImageKey
                                myNode.Nodes.Add(myNewNode)
                                myNode.Expand()
                                ' Monitoring is started only for a buddy that was really added; a
                                ' duplicate gets the message box instead.
                                modApplication.oTCPConnection.Start_Monitor_Buddies_Single(myBuddy)
                            Else
                                MsgBox("Buddy already exists. It cannot be added twice.")
                            End If
                        Next
                        Exit Sub
                    End If
                    If e.Data.GetDataPresent(myTreeNode.GetType) Then
                        myTreeNode = CType(e.Data.GetData(myTreeNode.GetType), TreeNode())
                        For Each myNewNode_ As TreeNode In myTreeNode
                            ' A tree node can belong to only one parent, so it is detached first;
                            ' adding a node that is still attached to a tree throws.
                            myNewNode_.Remove()
                            myNode.Nodes.Add(myNewNode_)
                        Next
                        Exit Sub
                    End If
                End If
            Catch
            End Try
        End Sub 'drag and drop a subscriber to create a new buddy

        ''' <summary>
        ''' Looks up the buddy's node by phonebook ID rather than by reference, and fetches the cell
        ''' in its own Try so that a missing cell (for example CellListIndex -1) still lets the tree
        ''' node be recolored.
        ''' </summary>
        Public Sub SetColorOfResolved()
            Dim myNode As TreeNode = Nothing
            Dim myCustomPanel As CustomPanelControl.CustomPanel = Nothing
            Try
                myNode = modApplication.Buddies.getNodeFromBuddy(Me)
                If myNode Is Nothing Then Exit Sub
                Try
                    ' A failed lookup leaves myCustomPanel as Nothing, which the checks below
                    ' skip.
                    myCustomPanel = modApplication.MainWindow.CellPanelList(Me.CellListIndex)
                Catch
                End Try
                If Me.isResolved Then
                    myNode.ForeColor = modGUI.GUIColorText1
                    myNode.ToolTipText = ""
                    If Not myCustomPanel Is Nothing Then
                        myCustomPanel.ForeColor = clsGeneral.ColorFromRGBvalue(modApplication.SettingsBS.forecolorvar)
                        myCustomPanel.Invalidate()
                    End If

                Else
                    myNode.ForeColor = Color.Red
                    ' Tooltip text comes from the localized resource table for the configured
                    ' language.
                    myNode.ToolTipText = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1314)
                    If Not myCustomPanel Is Nothing Then
                        myCustomPanel.ForeColor = Color.Red
                        myCustomPanel.Invalidate()
                    End If
                End If
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' BuddyIconMask is read one character per indicator with 1-based Mid: 1 diversion, 2 info,
        ''' 3 calendar, 4 logged client. With mask "0100" only the info box shows; Mid past the end
        ''' of a shorter mask gives "" and counts as off.
        ''' </summary>
        Public Sub SetInfoIndicator()
            Try
                Dim myPictureBox As PictureBox = CType(modApplication.MainWindow.CellPicInfo(Me.CellListIndex), PictureBox)


                If Mid(modApplication.SettingsBS.BuddyIconMask, 2, 1) = "1" Then
                    ' With the mask bit on, the box stays visible and only turns empty and
                    ' disabled when no info is set; with the bit off it is hidden altogether.
                    If Me.InfoSet Then
                        myPictureBox.Image = modApplication.MainWindow.ImageListGeneral24.Images("INFO")
                        myPictureBox.Enabled = True
                    Else
                        myPictureBox.Image = Nothing
                        myPictureBox.Enabled = False
                    End If
                    myPictureBox.Visible = True
                Else
                    myPictureBox.Image = Nothing
                    myPictureBox.Visible = False
                End If
                myPictureBox.Invalidate()
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Same pattern as SetInfoIndicator, driven by mask position 1 and DiversionSet; any
        ''' failure in the cell lookup leaves the box untouched.
        ''' </summary>
        Public Sub SetDiversionIndicator()
            Try
                Dim myPictureBox As PictureBox = CType(modApplication.MainWindow.CellPicDiversion(Me.CellListIndex), PictureBox)


                If Mid(modApplication.SettingsBS.BuddyIconMask, 1, 1) = "1" Then
                    If Me.DiversionSet Then
                        myPictureBox.Image = modApplication.MainWindow.ImageListGeneral24.Images("DIVERSION")
                        myPictureBox.Enabled = True
                    Else
                        myPictureBox.Image = Nothing
                        myPictureBox.Enabled = False
                    End If
                    myPictureBox.Visible = True
                Else
                    myPictureBox.Image = Nothing
                    myPictureBox.Visible = False
                End If
                myPictureBox.Invalidate()
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Same pattern, driven by mask position 3 and CalendarSet.
        ''' </summary>
        Public Sub SetCalendarIndicator()
            Try
                Dim myPictureBox As PictureBox = CType(modApplication.MainWindow.CellPicCalendar(Me.CellListIndex), PictureBox)

                If Mid(modApplication.SettingsBS.BuddyIconMask, 3, 1) = "1" Then
                    If Me.CalendarSet Then
                        myPictureBox.Image = modApplication.MainWindow.ImageListGeneral24.Images("CALENDAR")
                        myPictureBox.Enabled = True
                    Else
                        myPictureBox.Image = Nothing
                        myPictureBox.Enabled = False
                    End If
                    myPictureBox.Visible = True
                Else
                    myPictureBox.Image = Nothing
                    myPictureBox.Visible = False
                End If
                myPictureBox.Invalidate()
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the other three indicators, this box is hidden rather than shown disabled when
        ''' the client is not logged on; the image is a man or woman icon picked from the buddy's
        ''' name.
        ''' </summary>
        Public Sub SetClientLoggedIndicator()
            Dim myPictureBox As PictureBox = Nothing
            Dim myCustomPanel As CustomPanelControl.CustomPanel
            Dim strName As String = ""
            Try
                myPictureBox = CType(modApplication.MainWindow.CellPicLogged(Me.CellListIndex), PictureBox)
                If Mid(modApplication.SettingsBS.BuddyIconMask, 4, 1) = "1" Then
                    If Me.ClientLoggedSet Then
                        Try
                            ' The phonebook name is preferred; the Try keeps a failing read from
                            ' aborting the method, and an empty name falls back to the buddy's
                            ' display name.
                            strName = Me.PhonebookData.Name
                        Catch
                        End Try
                        If strName.Length = 0 Then strName = Me.BuddyName
                        myPictureBox.Image = modApplication.MainWindow.ImageListGeneral15_Buddy.Images(modApplication.GetManWomanImageKey(strName))
                        Try
                            myCustomPanel = modApplication.MainWindow.CellPanelList(Me.CellListIndex)
                            ' BackColor is only written when it differs, so an already transparent
                            ' box gets no extra property change.
                            If myPictureBox.BackColor <> Color.Transparent Then myPictureBox.BackColor = Color.Transparent
                        Catch
                        End Try
                        myPictureBox.Visible = True
                    Else
                        myPictureBox.Image = Nothing
                        If myPictureBox.BackColor <> Color.Transparent Then myPictureBox.BackColor = Color.Transparent
                        myPictureBox.Visible = False
                    End If
                Else
                    myPictureBox.Image = Nothing
                    myPictureBox.Visible = False
                End If
                myPictureBox.Invalidate()
            Catch
            End Try
        End Sub
    End Class

    '############################ VARIABLES AND CONSTANTS #####################################################################

    Public Expanded As Integer
    Public BuddyField As enumBuddyField
    Public LastMouseClickPosition As New Point
    ''' <summary>
    ''' WithEvents wires Tick to AlertingBlinkTimer_Tick; the constructor starts it at 500 ms. A
    ''' Windows Forms timer ticks on the UI thread, so the handler may touch controls directly.
    ''' </summary>
    Public WithEvents AlertingBlinkTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Blink phase flipped on every tick, so each visible or hidden phase lasts one interval and a
    ''' full blink takes one second.
    ''' </summary>
    Private RingIconVisible As Boolean = False
    Public UserDataRegisterList As New ArrayList
    ''' <summary>
    ''' Pairs a user data display with the buddy it shows.
    ''' </summary>
    Public Class clsBuddyUserDataRegister
        Public UserData As UserDataDisplay
        Public Buddy As strucBuddy
    End Class

    ''' <summary>
    ''' gCOLORRED is the idle color and also one phase of the alerting blink, gCOLORRED2 the other
    ''' phase, gCOLORYELLOW away and gCOLORGREY unavailable.
    ''' </summary>
    Public gCOLORRED As Color
    Public gCOLORRED2 As Color
    Public gCOLORYELLOW As Color
    Public gCOLORGREY As Color

    '############################ FUNCTIONS #####################################################################
    Public Sub Diversion_SetBoxes(ByVal Buddy As strucBuddy)
        ' Fills the diversion panel for a buddy: clears the five check boxes, resolves the
        ' diversion target to a phonebook entry, then checks boxes from DiversionTypeString. The
        ' entry comes from a device search on target and server, else a number search with
        ' analysis, else a new entry built from target and server; any exception ends the method
        ' with the boxes filled so far.
        Dim myPhonedata As AllPhoneBooks.strucPhonebookData
        Dim myPhonebook As New AllPhoneBooks.strucPhonebook

        With modApplication.MainWindow

            Try
                .Diversion_chkDirect.Checked = False
                .Diversion_chkBusyIntern.Checked = False
                .Diversion_chkBusyExtern.Checked = False
                .Diversion_chkNoAnswerIntern.Checked = False
                .Diversion_chkNoAnswerExtern.Checked = False

                'get Userdata
                Try
                    Dim myPBX As String = modApplication.Buddies.getBuddyPBX(Buddy)
                    ' For a BCM PBX the diversion server is forced to "TAPI" before the search;
                    ' for other PBXs DiversionServer is left as it is.
                    If myPBX = "BCM" Then Buddy.DiversionServer = "TAPI" Else
                Catch ex As Exception
                End Try

                'check if number exists in phonebook
                If modApplication.Books._SearchDevice(Buddy.DiversionTarget, Buddy.DiversionServer, myPhonebook) > 0 Then
                    myPhonedata = myPhonebook.Data.Item(1)
                    .Diversion_UserData.FillWithData(myPhonedata, True)
                    .Diversion_UserData.OpenInPhonebookVisible = True
                    .Diversion_UserData.AddToPhonebookVisible = False
                Else
                    myPhonebook = New AllPhoneBooks.strucPhonebook
                    If modApplication.Books._Search(Buddy.DiversionTarget, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, myPhonebook) > 0 Then
                        myPhonedata = myPhonebook.Data.Item(1)
                        .Diversion_UserData.OpenInPhonebookVisible = True
                        .Diversion_UserData.AddToPhonebookVisible = False
                    Else
                        myPhonedata = New AllPhoneBooks.strucPhonebookData
                        myPhonedata.Number = Buddy.DiversionTarget
                        myPhonedata.Server = Buddy.DiversionServer
                        ' An empty server falls back to the configured default server name before
                        ' the entry is evaluated.
                        If myPhonedata.Server.Length = 0 Then myPhonedata.Server = modApplication.SettingsBS.servernamevar
                        modApplication.Books.EvaluatePhonedata(myPhonedata)
                    End If
                    .Diversion_UserData.FillWithData(myPhonedata, True)
                    .Diversion_UserData.OpenInPhonebookVisible = False
                    .Diversion_UserData.AddToPhonebookVisible = True
                End If

                .Diversion_UserData.AllowedEdit = True
                .Diversion_UserData.ViewSmall = True

                ' Position 0 is direct, 1 busy for both internal and external, 2 no answer for
                ' both, and 3 to 6 set the four boxes one by one. For "0100001" the busy boxes are
                ' both checked and, from position 6, no-answer external too.
                If Buddy.DiversionTypeString.Substring(0, 1) = "1" Then
                    .Diversion_chkDirect.Checked = True
                End If

                If Buddy.DiversionTypeString.Substring(1, 1) = "1" Then
                    .Diversion_chkBusyIntern.Checked = True
                    .Diversion_chkBusyExtern.Checked = True
                End If
                If Buddy.DiversionTypeString.Substring(2, 1) = "1" Then
                    .Diversion_chkNoAnswerIntern.Checked = True
                    .Diversion_chkNoAnswerExtern.Checked = True
                End If
                ' A string shorter than seven characters throws at the first missing position,
                ' keeping the boxes already checked and skipping Forward_EnableDisable.
                If Buddy.DiversionTypeString.Substring(3, 1) = "1" Then .Diversion_chkBusyIntern.Checked = True
                If Buddy.DiversionTypeString.Substring(4, 1) = "1" Then .Diversion_chkBusyExtern.Checked = True
                If Buddy.DiversionTypeString.Substring(5, 1) = "1" Then .Diversion_chkNoAnswerIntern.Checked = True
                If Buddy.DiversionTypeString.Substring(6, 1) = "1" Then .Diversion_chkNoAnswerExtern.Checked = True
                .Forward_EnableDisable(True)
            Catch

            End Try
        End With
    End Sub
    ''' <summary>
    ''' Sets the info editor from the buddy's InfoBPType, then makes it editable only when the buddy
    ''' is the user's own extension, matched case-insensitively on number and server against gBuddy.
    ''' </summary>
    Public Sub InfoBP_SetBoxes(ByVal Buddy As strucBuddy)
        modApplication.MainWindow.InfoBS_EditShow(True)
        Try


            Dim myStr As String
            Select Case Buddy.InfoBPType
                Case "254" 'no message set
                    modApplication.MainWindow.Info_chkPredef.Checked = False
                    modApplication.MainWindow.Info_FreeMessage.Text = ""
                    modApplication.MainWindow.Info_FreeMessage.Visible = False
                    modApplication.MainWindow.Info_radPredef8.Checked = True
                    ' The click handler is called directly with the radio button as sender so the
                    ' panel reacts exactly as for a user click; button 8 is unchecked afterwards
                    ' so nothing stays selected.
                    modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef8, Nothing)
                    modApplication.MainWindow.Info_radPredef8.Checked = False

                Case Else
                    modApplication.MainWindow.Info_chkPredef.Checked = True
                    ' Val of a non-numeric text is 0, so any such type is shown as free text.
                    If Val(Buddy.InfoBPType) = 0 Then
                        modApplication.MainWindow.Info_FreeMessage.Text = Buddy.InfoBPText
                        modApplication.MainWindow.Info_FreeMessage.Visible = True
                        modApplication.MainWindow.Info_radPredef8.Checked = True
                        modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef8, Nothing)
                    Else

                        Select Case Val(Buddy.InfoBPType)
                            Case 1
                                modApplication.MainWindow.Info_radPredef1.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef1, Nothing)
                            Case 2
                                modApplication.MainWindow.Info_radPredef2.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef2, Nothing)
                            Case 3
                                modApplication.MainWindow.Info_radPredef3.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef3, Nothing)
                            Case 4
                                modApplication.MainWindow.Info_radPredef4.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef4, Nothing)
                            Case 5
                                modApplication.MainWindow.Info_radPredef5.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef5, Nothing)
                            Case 6
                                modApplication.MainWindow.Info_radPredef6.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef6, Nothing)
                            Case 7
                                modApplication.MainWindow.Info_radPredef7.Checked = True
                                modApplication.MainWindow.Info_radPredef1_Click(modApplication.MainWindow.Info_radPredef7, Nothing)
                        End Select
                        ' Type n uses format index n - 1: type "3" reads strFixedInfoFormat(2) and
                        ' fills the date/time box with InfoBPText.
                        myStr = modApplication.SettingsBS.strFixedInfoFormat(Val(Buddy.InfoBPType) - 1)
                        modApplication.MainWindow.Info_SetDateTimeBox(myStr, Buddy.InfoBPText)
                    End If
            End Select
            Try
                If modApplication.gBuddy.PhonebookData.Number.ToUpper = Buddy.PhonebookData.Number.ToUpper And modApplication.gBuddy.PhonebookData.Server.ToUpper = Buddy.PhonebookData.Server.ToUpper Then
                    modApplication.MainWindow.InfoBS_EditShow(True)
                Else
                    modApplication.MainWindow.InfoBS_EditShow(False)
                End If
            Catch
            End Try
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' True when either the phone info or the BS info flag is set; a Nothing buddy throws into the
    ''' Catch and gives False.
    ''' </summary>
    Public Function isInfoSet_All(ByVal Buddy As strucBuddy) As Boolean
        Try
            If Buddy.InfoBPSet Or Buddy.InfoBSSet Then Return True
        Catch
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Needs at least 11 fields; Or evaluates every comparison before returning, so even "1|0" with
    ''' a leading "1" throws on arr(6) and returns False.
    ''' </summary>
    Public Function isInfoSet_BS(ByVal Buddy As strucBuddy) As Boolean
        Try
            Dim arr() As String = Split(Buddy.InfoStringBS, "|")
            If arr(0) = "1" Or arr(6) = "1" Or arr(8) = "1" Or arr(10) = "1" Then Return True
        Catch
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Turns a 0-based cell index into a 1-based row: with maxcol 5, index 7 gives Int(1.4) + 1 =
    ''' row 2. A zero maxcol makes the arithmetic throw and yields -1.
    ''' </summary>
    Public Function getBuddyRowByIndex(ByVal index As Integer) As Integer
        Try
            getBuddyRowByIndex = Int(index / SettingsBS.maxcol) + 1
            Exit Function
        Catch
        End Try
        getBuddyRowByIndex = -1
    End Function
    ''' <summary>
    ''' Matching 1-based column: with maxcol 5, index 7 gives 7 Mod 5 + 1 = column 3.
    ''' </summary>
    Public Function getBuddyColByIndex(ByVal index As Integer) As Integer
        Try
            getBuddyColByIndex = index Mod SettingsBS.maxcol + 1
            Exit Function
        Catch
        End Try
        getBuddyColByIndex = -1
    End Function
    ''' <summary>
    ''' Returns the PBX of the first DeviceList entry whose device and computer match the buddy's
    ''' number and server, ignoring case; "" when nothing matches or a read fails.
    ''' </summary>
    Public Function getBuddyPBX(ByVal Buddy As strucBuddy) As String
        Try
            Dim oDeviceList As clsstrucDeviceList

            For Each oDeviceList In DeviceList
                Try
                    If oDeviceList.Device.ToUpper = Buddy.PhonebookData.Number.ToUpper And oDeviceList.Computer.ToUpper = Buddy.PhonebookData.Server.ToUpper Then
                        Return oDeviceList.PBX
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Derives the call state from the buddy's communications: any Alerting call wins at once,
    ''' otherwise an active state (connected, connecting, hold, transferring, dialing, conference)
    ''' becomes Connected, otherwise the default stays. Idle, Unavailable and Away then map to red,
    ''' grey and yellow colors and keys. For a phone buddy with one call on Hold and color
    ''' signalling off: Hold gives Connected, no mapping applies, so ImageKey is "" and the back
    ''' color is the buddy's own ColorBase unless that is black.
    ''' </summary>
    Public Function GetIconAndBackColor(ByVal Buddy As strucBuddy, Optional ByVal DefaultConnectionState As AllCommunications.enumConnectionState = AllCommunications.enumConnectionState.Unknown) As strucBuddyGraphicsData
        Dim isFound As Boolean = False
        Dim IconConnectionState As AllCommunications.enumConnectionState
        GetIconAndBackColor.BackColor = Color.Transparent
        GetIconAndBackColor.IconConnectionState = AllCommunications.enumConnectionState.Unknown
        GetIconAndBackColor.ImageKey = ""
        GetIconAndBackColor.ImageKeyList = ""


        Try
            IconConnectionState = DefaultConnectionState
            isFound = False
            For Each myCommunication As AllCommunications.clsCommunication In Buddy.colCommunications
                If myCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                    IconConnectionState = myCommunication.CallData.ConnectionState
                    ' Leaving the loop on the first alerting call keeps later calls from
                    ' mattering; alerting has priority over every active state.
                    Exit For
                End If
                'if call is in connected state - set connected only if no alert is present
                Select Case myCommunication.CallData.ConnectionState
                    Case AllCommunications.enumConnectionState.Connected, AllCommunications.enumConnectionState.Connecting, _
                    AllCommunications.enumConnectionState.Hold, AllCommunications.enumConnectionState.Transfering, _
                    AllCommunications.enumConnectionState.Dialing, AllCommunications.enumConnectionState.Conference
                        isFound = True
                End Select
            Next

            If (IconConnectionState <> AllCommunications.enumConnectionState.Alerting) And (isFound) Then
                IconConnectionState = AllCommunications.enumConnectionState.Connected
            End If
        Catch
        End Try

        'set idle state dependent on Device
        Select Case Buddy.PhonebookData.Attribute
            ' Only phone and VoIP entries fall back to Idle; other attributes keep Unknown and get
            ' their attribute image further down.
            Case AllPhoneBooks.enumAttribute.Phone, AllPhoneBooks.enumAttribute.VoIP
                If IconConnectionState = AllCommunications.enumConnectionState.Unknown Then IconConnectionState = AllCommunications.enumConnectionState.Idle
        End Select



        'set connectionstate, backcolor, icon
        Try
            GetIconAndBackColor.IconConnectionState = IconConnectionState
            Select Case IconConnectionState
                Case AllCommunications.enumConnectionState.Idle
                    Try
                        If modApplication.SettingsBS.blfusecolorvar = True Then GetIconAndBackColor.BackColor = modApplication.Buddies.gCOLORRED Else GetIconAndBackColor.BackColor = Color.Transparent
                    Catch
                    End Try
                    ' The icon key obeys the icon setting, but ImageKeyList is always filled for
                    ' this state.
                    If modApplication.SettingsBS.blfuseiconvar = True Then GetIconAndBackColor.ImageKey = "BUTTONRED" Else GetIconAndBackColor.ImageKey = ""
                    GetIconAndBackColor.ImageKeyList = "BUTTONRED"
                Case AllCommunications.enumConnectionState.Unavailable
                    Try
                        If modApplication.SettingsBS.blfusecolorvar = True Then GetIconAndBackColor.BackColor = modApplication.Buddies.gCOLORGREY Else GetIconAndBackColor.BackColor = Color.Transparent
                    Catch
                    End Try
                    If modApplication.SettingsBS.blfuseiconvar = True Then GetIconAndBackColor.ImageKey = "BUTTONGREY" Else GetIconAndBackColor.ImageKey = ""
                    GetIconAndBackColor.ImageKeyList = "BUTTONGREY"
                Case AllCommunications.enumConnectionState.Away
                    Try
                        If modApplication.SettingsBS.blfusecolorvar = True Then GetIconAndBackColor.BackColor = modApplication.Buddies.gCOLORYELLOW Else GetIconAndBackColor.BackColor = Color.Transparent
                    Catch
                    End Try
                    If modApplication.SettingsBS.blfuseiconvar = True Then GetIconAndBackColor.ImageKey = "BUTTONYELLOW" Else GetIconAndBackColor.ImageKey = ""
                    GetIconAndBackColor.ImageKeyList = "BUTTONYELLOW"
            End Select
        Catch
        End Try

        'override for attendant and ACD
        Try
            ' Still Unknown means no call and no idle fallback: the icon becomes the attribute's
            ' own image, except for attendant and queue entries, which keep an empty key.
            Select Case IconConnectionState
                Case AllCommunications.enumConnectionState.Unknown
                    Select Case Buddy.PhonebookData.Attribute
                        Case AllPhoneBooks.enumAttribute.Attendant, AllPhoneBooks.enumAttribute.Queue
                            'don't subsitute the image
                        Case Else
                            GetIconAndBackColor.ImageKey = modApplication.Books.GetAttributeImageKey(Buddy.PhonebookData.Attribute)
                            GetIconAndBackColor.BackColor = Color.Transparent
                    End Select
            End Select
        Catch
        End Try

        'if backcolor is set different then switch off color 
        Try
            ' With color signalling off, any back color chosen above is replaced by the buddy's
            ' own color, or transparent when that is black.
            If modApplication.SettingsBS.blfusecolorvar = False Then
                If Buddy.ColorBase.A = Color.Black.A And Buddy.ColorBase.R = Color.Black.R And Buddy.ColorBase.G = Color.Black.G And Buddy.ColorBase.B = Color.Black.B Then
                    GetIconAndBackColor.BackColor = Color.Transparent
                Else
                    GetIconAndBackColor.BackColor = Buddy.ColorBase
                End If
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns the first child node's buddy whose ACD group equals the text exactly, case included;
    ''' "" matches a buddy with no group. An exception on any node ends the whole search with
    ''' Nothing.
    ''' </summary>
    Public Function ACDgetBuddyFromGroup(ByVal strGroup As String) As strucBuddy
        Dim Buddy As strucBuddy = Nothing
        Try
            For Each myNode As TreeNode In modApplication.MainWindow.BuddyTreeView.Nodes
                For Each myNode2 As TreeNode In myNode.Nodes
                    Buddy = myNode2.Tag
                    If Buddy.ACDgroup = strGroup Then Return Buddy
                Next
            Next
        Catch
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Clears the calendar, diversion and info flags and the Outlook recipient for buddies that
    ''' have a cell, and hides those three boxes; the logged-client box and buddies without a cell
    ''' are left as they are.
    ''' </summary>
    Public Sub ClearAllIndicators()
        Dim Buddy As strucBuddy = Nothing
        Try
            For Each myNode As TreeNode In modApplication.MainWindow.BuddyTreeView.Nodes
                For Each myNode2 As TreeNode In myNode.Nodes
                    Try
                        Buddy = myNode2.Tag

                        If Buddy.CellListIndex >= 0 Then
                            Buddy.CalendarSet = False
                            Buddy.DiversionSet = False
                            Buddy.InfoSet = False
                            Buddy.OLRecipient = Nothing
                            modApplication.MainWindow.CellPicDiversion(Buddy.CellListIndex).Visible = False
                            modApplication.MainWindow.CellPicInfo(Buddy.CellListIndex).Visible = False
                            modApplication.MainWindow.CellPicCalendar(Buddy.CellListIndex).Visible = False
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Finds the queue buddy whose number and server match the device and computer, ignoring case,
    ''' with the default server when none is given; returns Nothing rather than "" when no queue
    ''' matches.
    ''' </summary>
    Public Function ACDgetGroupFromDevice(ByVal strACDDevice As String, Optional ByVal strComputer As String = "") As String
        Dim Buddy As strucBuddy = Nothing
        If strComputer.Length = 0 Then strComputer = modApplication.SettingsBS.servernamevar

        Try
            For Each myNode As TreeNode In modApplication.MainWindow.BuddyTreeView.Nodes
                For Each myNode2 As TreeNode In myNode.Nodes
                    Try
                        Buddy = myNode2.Tag
                        If Buddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Queue AndAlso _
                           Buddy.PhonebookData.Server.ToUpper = strComputer.ToUpper AndAlso _
                           Buddy.PhonebookData.Number.ToUpper = strACDDevice.ToUpper Then
                            Return Buddy.ACDgroup
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes row, column, RGB color, escaped name, number, ID, ACD group and popup flag joined by
    ''' "||", e.g. row 1 and column 2 start the record "1||2||". Only the name is escaped, so a "||"
    ''' inside number, ID or group would shift fields when read back; on an exception the partial
    ''' string is returned.
    ''' </summary>
    Public Function CreateStringfromBuddy(ByVal myBuddy As strucBuddy) As String
        CreateStringfromBuddy = ""
        Try
            CreateStringfromBuddy = CreateStringfromBuddy & myBuddy.Row & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & myBuddy.Column & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & clsGeneral.ColorToRGBvalue(myBuddy.ColorBase) & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & clsGeneral.prepareControlCharsToString(myBuddy.BuddyName) & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & myBuddy.PhonebookData.Number & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & myBuddy.PhonebookData.ID & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & myBuddy.ACDgroup & "||"
            CreateStringfromBuddy = CreateStringfromBuddy & clsGeneral.yesno(myBuddy.Popup)
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reverses CreateStringfromBuddy; fewer than six fields throws and gives Nothing, while a
    ''' missing group or popup field is skipped by its own Try. "1||2||0||Ann||201||" parses with an
    ''' empty ID, so a new GUID is assigned; text that is not numeric reads as 0 through Val.
    ''' </summary>
    Public Function CreateBuddyfromString(ByVal strBuddy As String) As strucBuddy
        Dim myPhonebookData As New AllPhoneBooks.strucPhonebookData
        CreateBuddyfromString = New strucBuddy
        Dim arr() As String = Split(strBuddy, "||")
        Try
            CreateBuddyfromString.Row = Val(arr(0))
            CreateBuddyfromString.Column = Val(arr(1))
            CreateBuddyfromString.ColorBase = clsGeneral.ColorFromRGBvalue(Val(arr(2)))
            CreateBuddyfromString.BuddyName = clsGeneral.prepareStringToControlChars(arr(3))
            ' The phonebook name gets the stored text as read, while BuddyName gets it back
            ' through prepareStringToControlChars.
            myPhonebookData.Name = arr(3)
            myPhonebookData.Number = arr(4)
            myPhonebookData.ID = arr(5)
            Try
                CreateBuddyfromString.ACDgroup = arr(6)
            Catch
            End Try
            Try
                CreateBuddyfromString.Popup = clsGeneral.inv_yesno(arr(7))
            Catch
            End Try

            ' A blank ID would clash with every other blank ID in the ID lookups, so each record
            ' without one gets a fresh GUID.
            If myPhonebookData.ID = "" Then myPhonebookData.ID = Guid.NewGuid.ToString
            CreateBuddyfromString.PhonebookData = myPhonebookData
        Catch
            CreateBuddyfromString = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Searches only buddy nodes below the top-level groups, walking groups and their children from
    ''' last to first, so with duplicate IDs the one nearest the end of the tree is returned;
    ''' Nothing when nothing matches.
    ''' </summary>
    Public Function GetBuddyByID(ByVal ID As String) As strucBuddy
        Dim Buddy As strucBuddy = Nothing
        GetBuddyByID = Nothing
        Try
            For indNode As Integer = modApplication.MainWindow.BuddyTreeView.Nodes.Count - 1 To 0 Step -1
                Dim myNode2 As TreeNode = modApplication.MainWindow.BuddyTreeView.Nodes(indNode)

                For indNode2 As Integer = myNode2.Nodes.Count - 1 To 0 Step -1
                    Dim myNode3 As TreeNode = myNode2.Nodes(indNode2)
                    Buddy = myNode3.Tag
                    Try
                        If ID = Buddy.PhonebookData.ID Then
                            Return Buddy
                        End If
                    Catch
                    End Try


                Next
            Next
        Catch


        End Try
    End Function
    ''' <summary>
    ''' For a BCM PBX only the number must match; for other PBXs number and server must both match
    ''' exactly, case included. Each candidate costs a scan of DeviceList through getBuddyPBX.
    ''' </summary>
    Public Function GetBuddyByDevice(ByVal Device As String, ByVal Computer As String) As strucBuddy
        Dim Buddy As strucBuddy = Nothing
        Dim myPBX As String
        GetBuddyByDevice = Nothing
        Try
            For indNode As Integer = modApplication.MainWindow.BuddyTreeView.Nodes.Count - 1 To 0 Step -1
                Dim myNode2 As TreeNode = modApplication.MainWindow.BuddyTreeView.Nodes(indNode)

                For indNode2 As Integer = myNode2.Nodes.Count - 1 To 0 Step -1
                    Dim myNode3 As TreeNode = myNode2.Nodes(indNode2)
                    Buddy = myNode3.Tag
                    Try
                        myPBX = modApplication.Buddies.getBuddyPBX(Buddy)
                        If myPBX = "BCM" Then
                            If Device = Buddy.PhonebookData.Number Then
                                Return Buddy
                            End If
                        Else
                            If Device = Buddy.PhonebookData.Number And Computer = Buddy.PhonebookData.Server Then
                                Return Buddy
                            End If
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Function
    'update buddies
    Public Sub setAllBuddySpecialIcons()
        ' Refreshes every buddy: first the four indicator boxes, then the cell's back color and
        ' call-state image from GetIconAndBackColor. The two steps have separate Try blocks, so a
        ' failure in the indicators does not stop the cell update.
        Dim myBuddy As strucBuddy = Nothing
        Dim myBuddyGraphicsData As strucBuddyGraphicsData
        Dim myCustomPanel As CustomPanelControl.CustomPanel = Nothing
        Dim myPictureBox As PictureBox = Nothing
        Try
            For Each myNode As TreeNode In modApplication.MainWindow.BuddyTreeView.Nodes
                For Each myNode2 As TreeNode In myNode.Nodes
                    Try
                        myBuddy = myNode2.Tag
                        myBuddy.SetCalendarIndicator()
                        myBuddy.SetClientLoggedIndicator()
                        myBuddy.SetDiversionIndicator()
                        myBuddy.SetInfoIndicator()

                    Catch
                    End Try

                    'view Buddy in field
                    Try
                        myBuddyGraphicsData = New AllBuddies.strucBuddyGraphicsData
                        myBuddyGraphicsData = modApplication.Buddies.GetIconAndBackColor(myBuddy)

                        ' A buddy without a cell, or whose cell lookup fails, is skipped by the
                        ' Nothing check or the Catch.
                        myCustomPanel = modApplication.MainWindow.CellPanelList(myBuddy.CellListIndex)
                        If Not myCustomPanel Is Nothing Then
                            myCustomPanel.BackColor = myBuddyGraphicsData.BackColor
                            myPictureBox = modApplication.MainWindow.CellPicCallState(myBuddy.CellListIndex)
                            ' ImageList returns no image for an empty or unknown key, so an empty
                            ' ImageKey clears the picture.
                            myPictureBox.Image = modApplication.MainWindow.ImageListGeneral15_Buddy.Images(myBuddyGraphicsData.ImageKey)

                        End If

                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Called after a phonebook entry changed: finds the buddy by ID, stores the new data,
    ''' refreshes its tree node and, when it has a cell, the cell text and the foreground picture.
    ''' </summary>
    Public Sub ReplacePhonedataInBuddy(ByVal PhoneData As AllPhoneBooks.strucPhonebookData)
        Try
            Dim o As strucBuddy
            Dim myCustomPanel As CustomPanelControl.CustomPanel

            o = modApplication.Buddies.GetBuddyByID(PhoneData.ID)
            If o Is Nothing Then Exit Sub
            o.PhonebookData = PhoneData
            modApplication.Buddies.ReplaceBuddy(o)
            If o.CellListIndex >= 0 Then
                'replace buddy in field and all other buddies
                modApplication.Buddies.ReplaceBuddyInField(o)

                myCustomPanel = modApplication.MainWindow.CellPanelList(o.CellListIndex)
                Try
                    ' A picture that cannot be loaded leaves the cell without a foreground image.
                    myCustomPanel.ForeGroundImage = clsGeneral.LoadImage(o.PhonebookData.PicturePathName)
                Catch
                    myCustomPanel.ForeGroundImage = Nothing
                End Try
                Try
                    myCustomPanel.Repaint()
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub 'updates a buddy from phonebook after change
    ''' <summary>
    ''' RemoveData takes an array, so the single entry is wrapped in a one-element array.
    ''' </summary>
    Public Sub RemovePhonebook(ByVal Buddy As strucBuddy)
        Dim myPhonedatas() As AllPhoneBooks.strucPhonebookData = New AllPhoneBooks.strucPhonebookData(0) {}
        Try
            myPhonedatas(0) = Buddy.PhonebookData
            modApplication.Books.RemoveData(myPhonedatas)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Empties every cell whose Tag is this exact buddy instance: the cell gets a fresh blank buddy
    ''' that keeps its row and column, and the buddy loses its placement and ACD group. The loop
    ''' runs from maxrow * maxcol down to 0 and does not stop at the first match; indices with no
    ''' cell just throw into the inner Catch.
    ''' </summary>
    Public Sub RemoveField(ByVal Buddy As strucBuddy)
        Try
            Dim i As Integer
            Dim myCP As CustomPanelControl.CustomPanel
            Dim myObject As Object
            Dim myCheckbox As CheckBox
            For i = SettingsBS.maxrow * modApplication.SettingsBS.maxcol To 0 Step -1
                Try
                    myCP = CType(modApplication.MainWindow.CellPanelList(i), CustomPanelControl.CustomPanel)
                    If Buddy Is myCP.Tag Then
                        myCP.SuspendLayout()
                        ' The blank placeholder keeps the cell addressable by row and column,
                        ' taken from the cell index i through the two helpers.
                        myCP.Tag = New AllBuddies.strucBuddy
                        myCP.BackColor = Color.Transparent
                        myCP.BackColorHot2 = myCP.BackColor
                        myCP.ForeGroundText = ""
                        myCP.ForeGroundImage = Nothing
                        myCP.BarHeight = 0
                        myCP.Tag.Row = modApplication.Buddies.getBuddyRowByIndex(i)
                        myCP.Tag.Column = modApplication.Buddies.getBuddyColByIndex(i)
                        Buddy.Row = -1
                        Buddy.Column = -1
                        Buddy.CellListIndex = -1
                        Buddy.ACDgroup = ""
                        modApplication.Buddies.ReplaceBuddyInField(Buddy)


                        'REMOVE ACD from list
                        Try
                            If Buddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Queue Then
                                ' Matching ACD entries are blanked instead of removed, so the
                                ' positions of the other groups in the array stay the same.
                                For indGroups As Integer = 0 To UBound(modApplication.garrACDgroups)
                                    If Buddy.PhonebookData.Number.Length > 0 Then
                                        If modApplication.garrACDgroups(indGroups) = Buddy.PhonebookData.Number Then
                                            modApplication.garrACDgroups(indGroups) = ""
                                        End If
                                    End If
                                Next
                            End If
                        Catch
                        End Try

                        'remove call state indication
                        Try
                            ' Declared as Object, so Image and enabled are resolved at run time
                            ' and each picture box is cleared the same way.
                            myObject = modApplication.MainWindow.CellPicCallState(i)
                            myObject.Image = Nothing
                            myObject.enabled = False
                        Catch
                        End Try

                        'remove diversion indication
                        Try
                            myObject = modApplication.MainWindow.CellPicDiversion(i)
                            myObject.Image = Nothing
                            myObject.enabled = False
                        Catch
                        End Try

                        'remove Info indication
                        Try
                            myObject = modApplication.MainWindow.CellPicInfo(i)
                            myObject.Image = Nothing
                            myObject.enabled = False
                        Catch
                        End Try


                        'remove calendar indication
                        Try
                            myObject = modApplication.MainWindow.CellPicCalendar(i)
                            myObject.Image = Nothing
                            myObject.enabled = False
                        Catch
                        End Try

                        'remove logged indication
                        Try
                            myObject = modApplication.MainWindow.CellPicLogged(i)
                            myObject.Image = Nothing
                            myObject.enabled = False
                        Catch
                        End Try

                        'remove ACD checkbox
                        Try
                            myCheckbox = modApplication.MainWindow.CellCheckACD(i)
                            myCheckbox.Visible = False
                        Catch
                        End Try

                        ' Layout was suspended while the cell was emptied so all changes are
                        ' applied in one layout pass before the repaint.
                        myCP.ResumeLayout(True)
                        myCP.Refresh()
                    End If

                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Takes the buddy out of the tree: the node is looked up by ID first, the cleared row and
    ''' column are pushed through ReplaceBuddy, then the node is removed. Failures here are written
    ''' to the log under "BUDDY" instead of being swallowed silently.
    ''' </summary>
    Public Sub RemoveList(ByVal Buddy As strucBuddy)
        Dim myNode As TreeNode = Nothing
        Try
            myNode = modApplication.Buddies.getNodeFromBuddy(Buddy)
            Buddy.Row = -1
            Buddy.Column = -1
            modApplication.Buddies.ReplaceBuddy(Buddy)
            If Not myNode Is Nothing Then
                Try
                    modApplication.MainWindow.BuddyTreeView.Nodes.Remove(myNode)
                Catch ex As Exception
                    modApplication.log_add("BUDDY", "Error: Could not remove single Buddy from list. " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            modApplication.log_add("BUDDY", "Error: Could not remove Buddy from list. " & ex.Message)
        End Try
    End Sub

    'list
    Public Function ReplaceBuddy(ByVal newBuddyData As strucBuddy) As Boolean
        ' Updates the first buddy node, searched from the end of the tree, whose ID matches: its
        ' text and icon change, but its Tag is left as it is. Returns True on a match and False
        ' otherwise.
        Dim Buddy As strucBuddy
        Dim strTemp As String
        ReplaceBuddy = False
        Try
            For indNode As Integer = modApplication.MainWindow.BuddyTreeView.Nodes.Count - 1 To 0 Step -1
                Dim myNode2 As TreeNode = modApplication.MainWindow.BuddyTreeView.Nodes(indNode)
                For indNode2 As Integer = myNode2.Nodes.Count - 1 To 0 Step -1
                    Dim myNode3 As TreeNode = myNode2.Nodes(indNode2)
                    Buddy = myNode3.Tag
                    Try
                        If Buddy.PhonebookData.ID = newBuddyData.PhonebookData.ID Then

                            Buddy = newBuddyData
                            ' Tree nodes show one line, so CR/LF in the name becomes a space; an
                            ' empty name falls back to "name   number".
                            myNode3.Text = Buddy.BuddyName.Replace(Chr(13) & Chr(10), " ")
                            If myNode3.Text.Length < 1 Then myNode3.Text = Buddy.PhonebookData.Name & "   " & Buddy.PhonebookData.Number
                            strTemp = myNode3.ImageKey
                            If newBuddyData.ImageKey_CallState.Length > 0 Then myNode3.ImageKey = newBuddyData.ImageKey_CallState
                            myNode3.SelectedImageKey = myNode3.ImageKey
                            ' The tree is repainted only when the icon key changed, avoiding a
                            ' refresh on every update.
                            If strTemp <> newBuddyData.ImageKey_CallState Then modApplication.MainWindow.BuddyTreeView.Refresh()
                            Return True

                        End If
                    Catch
                    End Try
                Next
            Next

        Catch
        End Try
    End Function
    ''' <summary>
    ''' True when any cell holds a buddy with the same ID; the scan covers indices 0 to maxrow *
    ''' maxcol and continues after a match.
    ''' </summary>
    Public Function IsExistingInField(ByVal BuddyData_target As strucBuddy) As Boolean
        Dim i As Integer
        IsExistingInField = False
        For i = 0 To SettingsBS.maxrow * modApplication.SettingsBS.maxcol
            Dim Field As CustomPanelControl.CustomPanel = Nothing
            Try
                Field = modApplication.MainWindow.CellPanelList(i)
            Catch
            End Try
            Try
                If Not Field Is Nothing Then
                    If Field.Tag.phonebookdata.id = BuddyData_target.PhonebookData.ID Then
                        IsExistingInField = True
                    End If
                End If
            Catch
            End Try
        Next

    End Function
    ''' <summary>
    ''' Points every cell that holds the target's ID at the target instance and redraws its text and
    ''' call-state image; returns True when at least one cell was updated. The cell text is the raw
    ''' name, so unlike the tree it may keep line breaks.
    ''' </summary>
    Public Function ReplaceBuddyInField(ByVal BuddyData_target As strucBuddy) As Boolean
        Dim Buddy As strucBuddy
        Dim Field As CustomPanelControl.CustomPanel
        Dim myPictureBox As PictureBox = Nothing
        Dim i As Integer
        Dim StringTemp As String = ""
        ReplaceBuddyInField = False
        For i = 0 To SettingsBS.maxrow * modApplication.SettingsBS.maxcol
            Field = Nothing
            Try
                Field = modApplication.MainWindow.CellPanelList(i)
                myPictureBox = modApplication.MainWindow.CellPicCallState(i)
            Catch
            End Try

            Try
                If Not Field Is Nothing Then
                    Buddy = Field.Tag
                    If Not Buddy Is Nothing Then

                        If Field.Tag.phonebookdata.id = BuddyData_target.PhonebookData.ID Then
                            Field.Tag = BuddyData_target

                            Field.ForeGroundText = BuddyData_target.BuddyName
                            If Field.ForeGroundText.Length < 1 Then Field.ForeGroundText = BuddyData_target.PhonebookData.Name & "   " & BuddyData_target.PhonebookData.Number
                            ' Hot color follows the current back color so that hovering does not
                            ' show a stale color.
                            Field.BackColorHot2 = Field.BackColor

                            myPictureBox.Image = MainForm.ImageListGeneral15_Buddy.Images(BuddyData_target.ImageKey_CallState)
                            Field.Invalidate()
                            ReplaceBuddyInField = True
                        End If
                    End If
                End If
            Catch
            End Try
        Next
    End Function
    ''' <summary>
    ''' Checks the top-level nodes as well as their children, walking forward, so with duplicate IDs
    ''' it can return a different node than the backward GetBuddyByID search; Nothing when no node
    ''' matches.
    ''' </summary>
    Public Function getNodeFromBuddy(ByVal BuddyData As strucBuddy) As TreeNode
        Dim Buddy As strucBuddy
        getNodeFromBuddy = Nothing
        For Each myNode As TreeNode In modApplication.MainWindow.BuddyTreeView.Nodes
            Buddy = myNode.Tag
            Try
                If Buddy.PhonebookData.ID = BuddyData.PhonebookData.ID Then
                    Return myNode
                End If
            Catch
            End Try
            For Each myNode2 As TreeNode In myNode.Nodes
                Buddy = myNode2.Tag
                Try
                    If Buddy.PhonebookData.ID = BuddyData.PhonebookData.ID Then
                        Return myNode2
                    End If
                Catch
                End Try
            Next
        Next
    End Function
    ''' <summary>
    ''' Returns the first alerting communication among the buddies of one group node; it has no
    ''' exception handling, so a child without a buddy Tag throws to the caller.
    ''' </summary>
    Public Function getAlertingCommFromTNodeGroup(ByVal TNodeGroup As TreeNode) As AllCommunications.clsCommunication
        Dim myNode As TreeNode
        Dim Buddy As strucBuddy
        For Each myNode In TNodeGroup.Nodes
            Buddy = myNode.Tag
            For Each oComm As AllCommunications.clsCommunication In Buddy.colCommunications
                If oComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then Return oComm
            Next
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the top-level group of a buddy: a buddy under group "Sales" at level 0 gives
    ''' "Sales", while a buddy under a deeper node gives its own node. A top-level buddy has no
    ''' parent, so reading Level throws and the result is Nothing.
    ''' </summary>
    Public Function getGroupNodeFromBuddy(ByVal BuddyData As strucBuddy) As TreeNode
        Dim Node1, Node2 As TreeNode
        Node1 = Nothing
        Node2 = Nothing
        Try
            getGroupNodeFromBuddy = Nothing
            Node1 = getNodeFromBuddy(BuddyData)
            If Node1 Is Nothing Then
                getGroupNodeFromBuddy = Nothing
                Exit Function
            End If
            Node2 = Node1.Parent
            If Node2.Level > 0 Then
                getGroupNodeFromBuddy = Node1
                Exit Function
            End If
            getGroupNodeFromBuddy = Node2
            Exit Function
        Catch
        End Try
        getGroupNodeFromBuddy = Nothing
    End Function
    ''' <summary>
    ''' Runs every 500 ms: flips the blink phase, blinks group nodes and buddies with an alerting
    ''' call in the tree and the grid, then sets the blink flag of each call tab and switches the
    ''' tray icon between normal and two red variants.
    ''' </summary>
    Private Sub AlertingBlinkTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlertingBlinkTimer.Tick
        Dim foundAlerting As Boolean = False
        Dim foundActiveCalls As Boolean
        Dim myBuddy As strucBuddy
        Dim myComm As AllCommunications.clsCommunication = Nothing
        Dim myCustomPanel As CustomPanelControl.CustomPanel
        Dim oComm As AllCommunications.clsCommunication
        Dim myPictureBox As PictureBox = Nothing
        myCustomPanel = Nothing
        Dim myNode As TreeNode
        Dim myNode2 As TreeNode
        Dim myNode3 As New TreeNode
        Dim myButtontag As strucButtonTag
        ' Xor with True inverts the phase on each tick.
        RingIconVisible = RingIconVisible Xor True

        '---------------------------------------------------------
        'update colors and status dependent on alerting call state
        '---------------------------------------------------------
        Try
            For Each myNode In modApplication.MainWindow.BuddyTreeView.Nodes
                'get alerting buddy and change color of groupnode

                Try
                    If myNode.Tag Is Nothing Then
                        myComm = Nothing
                    ElseIf myNode.Tag.colCommunications Is Nothing Then
                        myComm = Nothing
                    ElseIf myNode.Tag.colCommunications.count = 0 Then
                        myComm = Nothing
                    Else
                        ' First communication of the node's own Tag, since a VB Collection starts
                        ' at 1; only that one decides whether the group icon blinks.
                        myComm = myNode.Tag.colCommunications(1)
                    End If

                Catch
                    myComm = Nothing
                End Try
                Try
                    If Not myComm Is Nothing Then
                        If myComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                            If RingIconVisible Then
                                myNode.ImageKey = "GROUP"
                            Else
                                myNode.ImageKey = "BUTTONRED"
                            End If
                        Else
                            myNode.ImageKey = "GROUP"
                        End If
                        myNode.SelectedImageKey = myNode.ImageKey
                    Else
                        myNode.ImageKey = "GROUP"
                        myNode.SelectedImageKey = myNode.ImageKey
                    End If
                Catch
                End Try
                For Each myNode2 In myNode.Nodes
                    Try
                        myBuddy = myNode2.Tag

                        'display alerting calls
                        For Each oComm In myBuddy.colCommunications
                            If oComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                                myPictureBox = Nothing
                                myCustomPanel = Nothing
                                If myBuddy.CellListIndex > -1 Then
                                    myCustomPanel = modApplication.MainWindow.CellPanelList(myBuddy.CellListIndex)
                                    myPictureBox = modApplication.MainWindow.CellPicCallState(myBuddy.CellListIndex)

                                End If
                                myNode3 = New TreeNode

                                If RingIconVisible Then
                                    If Not myCustomPanel Is Nothing Then
                                        If modApplication.SettingsBS.blfusecolorvar Then
                                            ' Visible phase: gCOLORRED2 with color signalling on,
                                            ' otherwise the buddy's own color, or transparent when
                                            ' that is black.
                                            myCustomPanel.BackColor = modApplication.Buddies.gCOLORRED2
                                        Else
                                            If myBuddy.ColorBase.A = Color.Black.A And myBuddy.ColorBase.R = Color.Black.R And myBuddy.ColorBase.G = Color.Black.G And myBuddy.ColorBase.B = Color.Black.B Then
                                                myCustomPanel.BackColor = Color.Transparent
                                            Else
                                                myCustomPanel.BackColor = myBuddy.ColorBase
                                            End If

                                        End If
                                        myCustomPanel.Invalidate()
                                    End If
                                    If Not myPictureBox Is Nothing Then
                                        If modApplication.SettingsBS.blfuseiconvar Then
                                            myPictureBox.Image = modApplication.MainWindow.ImageListGeneral15_Buddy.Images("BUTTONRED2")
                                        Else
                                            myPictureBox.Image = Nothing
                                        End If
                                    End If
                                    ' Reuses the buddy's real tree node, so the icon change shows
                                    ' in the tree itself.
                                    myNode3 = myNode2
                                    myNode3.ImageKey = "BUTTONRED2"
                                Else
                                    If Not myCustomPanel Is Nothing Then
                                        If modApplication.SettingsBS.blfusecolorvar Then
                                            myCustomPanel.BackColor = modApplication.Buddies.gCOLORRED
                                        Else
                                            If myBuddy.ColorBase.A = Color.Black.A And myBuddy.ColorBase.R = Color.Black.R And myBuddy.ColorBase.G = Color.Black.G And myBuddy.ColorBase.B = Color.Black.B Then
                                                myCustomPanel.BackColor = Color.Transparent
                                            Else
                                                myCustomPanel.BackColor = myBuddy.ColorBase
                                            End If
                                        End If
                                        myCustomPanel.Invalidate()
                                    End If
                                    If Not myPictureBox Is Nothing Then
                                        If modApplication.SettingsBS.blfuseiconvar Then
                                            myPictureBox.Image = modApplication.MainWindow.ImageListGeneral15_Buddy.Images("BUTTONRED")
                                        Else
                                            myPictureBox.Image = Nothing
                                        End If
                                    End If
                                    myNode3 = myNode2
                                    myNode3.ImageKey = "BUTTONRED"
                                End If
                                myNode3.SelectedImageKey = myNode3.ImageKey
                                modApplication.MainWindow.BuddyTreeView.Refresh()
                                ' Only the first alerting call of each buddy is shown; one is
                                ' enough to drive the blink.
                                Exit For
                            End If
                        Next

                    Catch
                    End Try
                Next
            Next
        Catch


        End Try

        '--------------------------------------------------------------------
        'update colors and status dependent on alerting call state of Button
        '--------------------------------------------------------------------
        Try
            For Each oComm In modApplication.Communications.colCommunications
                myButtontag = Nothing
                Try
                    myButtontag = oComm.Tab.Tag
                Catch
                End Try
                If oComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                    foundAlerting = True
                    foundActiveCalls = True
                    myButtontag.Blink = RingIconVisible
                    oComm.Tab.Invalidate()
                Else
                    ' Tabs of calls that are not alerting keep their blink flag on, so they do not
                    ' flicker.
                    myButtontag.Blink = True
                End If
            Next
            If foundAlerting And foundActiveCalls Then
                If RingIconVisible Then
                    If modApplication.NotifyIconMainIcon(1) Is Nothing Then
                        modApplication.NotifyIconMainIcon(1) = clsGeneral.ImageToIcon(MainForm.ImageListGeneral15.Images("BUTTONRED"))
                    End If
                    ' The three tray icons are built once and cached in NotifyIconMainIcon;
                    ' NotifyIconMainState (0 normal, 1 red, 2 red2) keeps the icon from being
                    ' reassigned when it has not changed.
                    If modApplication.NotifyIconMainState <> 1 Then modApplication.MainWindow.NotifyIconMain.Icon = modApplication.NotifyIconMainIcon(1)
                    modApplication.NotifyIconMainState = 1
                Else
                    If modApplication.NotifyIconMainIcon(2) Is Nothing Then
                        modApplication.NotifyIconMainIcon(2) = clsGeneral.ImageToIcon(MainForm.ImageListGeneral15.Images("BUTTONRED2"))
                    End If
                    If modApplication.NotifyIconMainState <> 2 Then modApplication.MainWindow.NotifyIconMain.Icon = modApplication.NotifyIconMainIcon(2)
                    modApplication.NotifyIconMainState = 2
                End If
            Else
                ' The normal tray icon comes from the application's embedded resource.
                If modApplication.NotifyIconMainIcon(0) Is Nothing Then modApplication.NotifyIconMainIcon(0) = clsGeneral.ImageToIcon(My.Resources.SolvoLio.SOLVOLIO.ToBitmap)
                If modApplication.NotifyIconMainState <> 0 Then modApplication.MainWindow.NotifyIconMain.Icon = modApplication.NotifyIconMainIcon(0)
                modApplication.NotifyIconMainState = 0
            End If
        Catch


        End Try
        Try
            myBuddy = Nothing
            myNode = Nothing
            myNode2 = Nothing
            oComm = Nothing
            myComm = Nothing

        Catch


        End Try
    End Sub
    ''' <summary>
    ''' Starts the blink timer as soon as the buddy manager exists, ticking every 500 ms.
    ''' </summary>
    Public Sub New()
        AlertingBlinkTimer.Interval = 500
        AlertingBlinkTimer.Enabled = True
        AlertingBlinkTimer.Start()
    End Sub
End Class
