' Handles the buddy tree and its window chrome: splitter hover colours, gradient painting of the
' main panel, the view drop-down menu, renaming buddies, and dragging onto the tree. Dragging uses
' three payload types, each an array: phonebook grid rows, tree nodes and communications. ItemDrag
' wraps a node in a one-element array so that it matches the type DragOver and DragDrop test for.
' DragOver picks the allowed effect from the node under the cursor. DragDrop then either adds new
' buddies, moves existing buddy nodes between groups, or hands a call to a buddy. A rename is
' written to the node tag, the Buddies store, any cell panel showing that buddy, and the ini file.
Option Explicit On

Imports Microsoft.Win32
Imports System

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hovering swaps the splitter to the highlight colour and leaving restores it; the colour is
    ''' set through a late-bound call on sender.
    ''' </summary>
    Private Sub SplitterU_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterU.MouseEnter
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub SplitterU_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitterU.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub
    ''' <summary>
    ''' Painting is delegated to SplitterL_Paint so that every splitter shares one drawing routine.
    ''' </summary>
    Private Sub SplitterU_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitterU.Paint
        SplitterL_Paint(sender, e)
    End Sub
    Private Sub Splitter1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.MouseEnter
        sender.backcolor = GUISplitterbarColor2
    End Sub
    Private Sub Splitter1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.MouseLeave
        sender.backcolor = GUISplitterbarColor
    End Sub
    Private Sub Splitter1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint
        SplitterL_Paint(sender, e)
    End Sub
    ''' <summary>
    ''' Any exception while painting is swallowed, so a bad colour or size leaves the panel partly
    ''' painted rather than raising an error.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim rectBackground As System.Drawing.Rectangle
        Dim rectBackgroundHeader As System.Drawing.Rectangle
        Dim brush As Drawing2D.LinearGradientBrush
        Dim rect As Drawing.Rectangle
        ' The rectangle starts at (0,0) in panel coordinates. A panel sized 200x300 is filled
        ' from (0,0) with 400x300 after the width is doubled.
        rectBackground = New Drawing.Rectangle(New Drawing.Point(0, 0), sender.size)
        rect = New Drawing.Rectangle(New Drawing.Point(0, 0), sender.size)
        rectBackgroundHeader = New Drawing.Rectangle(0, 0, sender.width, WindowCaptionHeight)
        Dim rectClient As Drawing.Rectangle = Me.ClientRectangle
        Try
            rect.Height = rect.Height * 1
            ' The gradient rectangle is twice the panel width, so the visible half shows only part
            ' of the colour sweep.
            rect.Width = rect.Width * 2
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, GUIColor1, GUIColor2, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(brush, rect)
            brush.Dispose()
            ' The second fill starts at a y equal to the rectangle's height, directly under the
            ' first area, with the colours reversed and the diagonal mirrored.
            rect.Location = New Drawing.Point(rect.Left, rect.Height)
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, GUIColor2, GUIColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, rect)
            brush.Dispose()
            ' The header brush spans the form's whole client area, but only the caption-high band
            ' at the top of the panel is filled, so the header gradient is scaled to the form
            ' rather than to the band.
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(rectClient, GUIColorHeader1, GUIColorHeader2, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(brush, rectBackgroundHeader)
            brush.Dispose()
            rect = rectBackground
            Dim path As Drawing2D.GraphicsPath = roundOffRectangle(rect, gGUIRadius)
            If path IsNot Nothing Then path.Dispose()
        Catch
        End Try
    End Sub
    Private Sub lblGrip_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblGrip.Paint
    End Sub
    Private Sub ToolStrip2SplitButtonView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip2SplitButtonView.Click
        ' The menu opens relative to the tool strip, at the button's left edge, with y equal to
        ' the button's height.
        Me.ContextMenuStripView.Show(sender.owner, sender.bounds.left, sender.bounds.height)

    End Sub

    Private Sub BuddyTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles BuddyTreeView.AfterLabelEdit
        Dim BuddyData As AllBuddies.strucBuddy = Nothing
        Dim PanelTaggedBuddy As AllBuddies.strucBuddy = Nothing
        Dim PanelData As CustomPanelControl.CustomPanel
        ' Label is Nothing when the user ends editing without changing the text, so there is
        ' nothing to store.
        If e.CancelEdit OrElse e.Label Is Nothing Then Return
        Try
            ' The renamed record is written back to the node's tag and then to Buddies, so the
            ' tree and the store agree; if that fails, no panel or ini update follows.
            BuddyData = e.Node.Tag
            BuddyData.BuddyName = e.Label
            e.Node.Tag = BuddyData
            Buddies.ReplaceBuddyInField(BuddyData)
        Catch
            Return
        End Try
        ' Scans the cell panel indices and updates each panel whose tagged buddy has the same
        ' phonebook ID, so grid cells show the new name; indices with no panel are swallowed by
        ' the Try.
        For iPanel As Integer = 0 To SettingsBS.maxrow * SettingsBS.maxcol
            PanelData = Nothing
            Try
                PanelData = MainWindow.CellPanelList.Item(iPanel)
                PanelTaggedBuddy = PanelData.Tag
            Catch
            End Try
            Try
                If PanelTaggedBuddy.PhonebookData.ID = BuddyData.PhonebookData.ID Then
                    PanelData.ForeGroundText = BuddyData.BuddyName
                    PanelData.Tag = BuddyData
                End If
            Catch
            End Try
        Next
        ' Persists the rename once, after all panels are updated.
        write_ini(False)
    End Sub

    Private Sub BuddyTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles BuddyTreeView.DragDrop
        Dim bBuddyAdded As Boolean
        Dim BuddyData As AllBuddies.strucBuddy
        Dim NodeData As TreeNode
        Dim arrRows(0) As System.Windows.Forms.DataGridViewRow
        Dim arrNodes(0) As Windows.Forms.TreeNode
        Dim arrCommunications(0) As AllCommunications.clsCommunication
        Dim PhonebookData As AllPhoneBooks.strucPhonebookData
        Dim rowPhoneBook As DataGridViewRow
        Dim tv As TreeView = CType(sender, TreeView)
        Dim nodeAtDrop As TreeNode
        Dim Startup As clsStartUpItemViaBSServer
        Try
            ' Drop coordinates are in screen space and must be converted to tree client space
            ' before hit-testing; a drop on empty space does nothing.
            nodeAtDrop = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
            If nodeAtDrop Is Nothing Then Exit Sub

            If e.Data.GetDataPresent(arrRows.GetType) Then
                'Must be from NewCommunication
                arrRows = e.Data.GetData(arrRows.GetType)
                For Each rowPhoneBook In arrRows
                    PhonebookData = rowPhoneBook.Tag
                    BuddyData = New AllBuddies.strucBuddy
                    BuddyData.PhonebookData = PhonebookData
                    ' The display name joins name and number with three spaces, e.g. "Ann" and
                    ' "200" give "Ann   200".
                    BuddyData.BuddyName = PhonebookData.Name & "   " & PhonebookData.Number
                    ' Only phonebook entries with no existing buddy of that ID are added;
                    ' duplicates trigger the message below instead.
                    If Buddies.GetBuddyByID(PhonebookData.ID) Is Nothing Then
                        ' A failed password check ends the whole drop: rows added earlier stay,
                        ' but the sort and HelpCheck below are skipped.
                        If Not PasswordCheckUser(PhonebookData) Then Exit Sub
                        NodeData = New TreeNode
                        ' Carriage-return/line-feed pairs are flattened to spaces so that the node
                        ' text stays on one line.
                        NodeData.Text = BuddyData.BuddyName.Replace(Chr(13) & Chr(10), " ")
                        NodeData.Tag = BuddyData
                        Select Case BuddyData.PhonebookData.Attribute
                            Case AllPhoneBooks.enumAttribute.Intern
                                NodeData.ImageKey = "INTERN"
                            Case AllPhoneBooks.enumAttribute.Queue
                                NodeData.ImageKey = "QUEUE"
                            Case Else
                                If BuddyData.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Undefined Then
                                    NodeData.ImageKey = GetManWomanImageKey(BuddyData.BuddyName)
                                Else
                                    NodeData.ImageKey = Books.GetAttributeImageKey(BuddyData.PhonebookData.Attribute)
                                End If
                        End Select
                        NodeData.SelectedImageKey = NodeData.ImageKey
                        nodeAtDrop.Nodes.Add(NodeData)
                        ' Expanding only when the group has just gained its first child shows the
                        ' new buddy without reopening groups the user collapsed.
                        If nodeAtDrop.Nodes.Count = 1 Then nodeAtDrop.Expand()
                        bBuddyAdded = True
                        ' Intern and queue entries get a startup item started for their phonebook
                        ' data; other attributes do not.
                        Select Case BuddyData.PhonebookData.Attribute
                            Case AllPhoneBooks.enumAttribute.Intern
                                Startup = New clsStartUpItemViaBSServer
                                Startup.Start(BuddyData.PhonebookData)
                            Case AllPhoneBooks.enumAttribute.Queue
                                Startup = New clsStartUpItemViaBSServer
                                Startup.Start(BuddyData.PhonebookData)
                        End Select
                    Else
                        Try
                            ' TopMost is dropped so the message box is not hidden behind the buddy
                            ' window, and is restored only when the foreground setting is
                            ' Permanent.
                            If BuddyWindow.TopMost = True Then BuddyWindow.TopMost = False
                        Catch
                        End Try
                        MsgBox(BuddyData.BuddyName & Chr(13) & Chr(10) & Chr(13) & Chr(10) & arrRes(SettingsBS.resvar, 1302), MsgBoxStyle.Information)
                        Try
                            If SettingsBS.foregroundvar = enumForeground.Permanent Then BuddyWindow.TopMost = True
                        Catch
                        End Try
                    End If
                Next
                If bBuddyAdded Then BuddyTreeView.Sort()
                BuddyWindow.HelpCheck(False)
                Exit Sub
            End If

            If e.Data.GetDataPresent(arrNodes.GetType) Then
                'Must be from NewBuddies
                arrNodes = e.Data.GetData(arrNodes.GetType)
                For Each NodeData In arrNodes
                    ' A node must be detached from its current parent before it can be added under
                    ' another, because a TreeNode can belong to only one collection.
                    NodeData.Remove()
                    nodeAtDrop.Nodes.Add(NodeData)
                    bBuddyAdded = True
                Next
                ' Checked after all nodes are moved, so a group that already had children is not
                ' expanded.
                If nodeAtDrop.Nodes.Count = 1 Then nodeAtDrop.Expand()
                If bBuddyAdded Then BuddyTreeView.Sort()
                BuddyWindow.HelpCheck(False)
                Exit Sub
            End If

            If e.Data.GetDataPresent(arrCommunications.GetType) Then
                arrCommunications = e.Data.GetData(arrCommunications.GetType)
                ' The target node's tag is read as a buddy record, and only the first
                ' communication in the array is deflected or transferred to it.
                BuddyData = nodeAtDrop.Tag()
                Phone_DeflectOrTransferToPhoneData(arrCommunications(0), BuddyData.PhonebookData)
            End If

        Catch
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Node-array payloads start with the source's allowed effect and every other payload starts at
    ''' None; DragOver then sets the effect for each position.
    ''' </summary>
    Private Sub BuddyTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles BuddyTreeView.DragEnter
        Dim bCheckboxChecked As Boolean
        Dim arrNodes(0) As Windows.Forms.TreeNode
        If e.Data.GetDataPresent(arrNodes.GetType) Then
            arrNodes = e.Data.GetData(arrNodes.GetType)
            If bCheckboxChecked = False Then
                e.Effect = e.AllowedEffect
                Exit Sub
            End If
        End If

        e.Effect = DragDropEffects.None
        arrNodes = Nothing
    End Sub


    Private Sub BuddyTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles BuddyTreeView.DragOver
        Dim tv As TreeView = CType(sender, TreeView)
        Dim arrRows(0) As System.Windows.Forms.DataGridViewRow
        Dim arrNodes(0) As Windows.Forms.TreeNode
        Dim arrCommunications(0) As AllCommunications.clsCommunication
        Dim nodeAtDrop As TreeNode
        Try
            nodeAtDrop = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
            If nodeAtDrop IsNot Nothing Then
                ' Level 0 nodes are groups: they accept phonebook rows, and buddy nodes from
                ' another position, but not a group node or the node being dragged.
                If nodeAtDrop.Level < 1 Then
                    If e.Data.GetDataPresent(arrRows.GetType) Then
                        e.Effect = DragDropEffects.Copy
                        Exit Sub
                    End If
                    If e.Data.GetDataPresent(arrNodes.GetType) Then
                        arrNodes = e.Data.GetData(arrNodes.GetType)
                        ' And evaluates both sides; an empty array or a missing node throws, and
                        ' the Catch leaves the effect at None.
                        If Not arrNodes(0) Is nodeAtDrop And arrNodes(0).Level > 0 Then
                            e.Effect = DragDropEffects.Copy
                            Exit Sub
                        End If
                    End If
                Else
                    ' Nodes below the top level are buddies, and they only accept communications,
                    ' which are dropped as a move.
                    If e.Data.GetDataPresent(arrCommunications.GetType) Then
                        arrCommunications = e.Data.GetData(arrCommunications.GetType)
                        e.Effect = DragDropEffects.Move
                        Exit Sub
                    End If
                End If
            End If
        Catch
        End Try
        ' Reached whenever no rule above matched or an exception occurred, so the cursor shows
        ' that the drop is refused.
        e.Effect = DragDropEffects.None
    End Sub


    Private Sub BuddyTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles BuddyTreeView.ItemDrag
        Dim arrNode As TreeNode()
        ' The node goes into a one-element TreeNode array because DragOver and DragDrop test for
        ' that array type; only Copy is offered, though DragDrop relocates the node.
        arrNode = New TreeNode() {DirectCast(e.Item, TreeNode)}
        BuddyTreeView.DoDragDrop(arrNode, DragDropEffects.Copy)
    End Sub

End Class
