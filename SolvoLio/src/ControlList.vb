' Keeps Windows Forms controls in a singly linked list of ControlNode objects, ordered by
' ascending index. Each new control gets the smallest free index, and callers can look a control
' up by that index or by a name that ignores case. CreateControl asks GetNextIndex for both the
' index and the node to insert after, which keeps the indices sorted and unique. RemoveControl and
' RemoveAllControls unlink nodes and also take each control out of its parent's Controls
' collection. The list-walking methods share firstNode and lastNode and lock on the instance; the
' monitor is re-entrant, so they can call IsEmpty or GetNextIndex while holding the lock. Events
' from the node held in firstNode are raised again under the list's own event names with the same
' arguments.
Option Explicit On
Option Strict On

Public Class ControlList
    ''' <summary>
    ''' Head of the list. Because it is declared WithEvents, the Handles clauses in the events
    ''' region attach to whichever node it refers to at the moment. Assigning a new head moves those
    ''' handlers to the new node, and setting it to Nothing drops them.
    ''' </summary>
    Private WithEvents firstNode As ControlNode
    ''' <summary>
    ''' Tail of the list. It moves when a node is added after the old last node or when the tail
    ''' node is removed.
    ''' </summary>
    Private lastNode As ControlNode
    ''' <summary>
    ''' List name, returned by Name and written into the debug message when a lookup finds the list
    ''' empty.
    ''' </summary>
    Private mName As String

    ''' <summary>
    ''' Sentinel returned by GetControlNameFromIndex when no node holds the requested index, so
    ''' callers compare against this instead of testing for Nothing.
    ''' </summary>
    Public Const CONTROL_NAME_NOT_FOUND As String = "CONTROLNAMENOTFOUND"
    ''' <summary>
    ''' Sentinel returned by SetControlName when any node already holds the name, ignoring case.
    ''' </summary>
    Public Const CONTROL_NAME_IS_DUPLICATE As String = "CONTROLNAMEISDUPLICATE"

    ' listname = name of control list
    Public Sub New(ByVal listName As String)
        'Creat So Events  from firstNode Can Be Transfered to Event Handler and module------
        'Creats Object <control> with argument listName
        'User Must Remove Reference to Object <Control> to  Remove from Memory
        mName = listName
        ' Starting with no head makes IsEmpty true, so the first CreateControl receives index 0
        ' from GetNextIndex.
        firstNode = Nothing
        lastNode = Nothing
    End Sub
    ''' <summary>
    ''' Delegates to the named constructor, so both constructors leave the list in the same empty
    ''' state.
    ''' </summary>
    Public Sub New()

        'Creats Object <control> with Defalut Name  <Control List>
        'User Can Remove Reference to Object <Control> to  Remove from Memory
        Me.New("Control List")
    End Sub
    ' Purpose: Creates a control node and maintains both its links
    '            with the previous and next controls  in the list
    ' Inputs: insertItem: The control which will be inserted in the
    '                     control list
    '         Parent:     Container Of New Handle
    ' Returns: Index Of New Handle
    Public Function CreateControl(ByVal insertItem As Object, ByVal Parent As Object) As Integer
        ' Choosing a free index and linking the node happen under one lock; otherwise two threads
        ' could receive the same free index.
        SyncLock Me
            Dim nodeInfo As NewNode

            ' On an empty list GetNextIndex returns index 0 and no position, and the single new
            ' node becomes both head and tail.
            If (Me.IsEmpty) Then
                nodeInfo = GetNextIndex()
                ' With Option Strict on, CType throws InvalidCastException when insertItem is not
                ' a Control, before any link is changed.
                lastNode = New ControlNode(CType(insertItem, System.Windows.Forms.Control), Parent, Nothing, nodeInfo.NewIndex)
                'If ControlNode has data set idex value
                firstNode = lastNode
            Else

                ' The list is not empty, so the returned position decides between a head insert
                ' and an insert after an existing node.
                nodeInfo = GetNextIndex()
                ' insert at the FIRST or ONLY position in list
                If (nodeInfo.NewPosition Is Nothing) Then
                    ' A position of Nothing here means the head holds an index above 0, so the new
                    ' node takes index 0 and links to the old head. Example: indices 2,3 get a new
                    ' node 0 in front, and lastNode stays on 3.
                    firstNode = New ControlNode(CType(insertItem, System.Windows.Forms.Control), Parent, firstNode, nodeInfo.NewIndex)
                Else
                    ' insert at any other position in the list
                    nodeInfo.NewPosition.NextNode =
                New ControlNode(CType(insertItem, System.Windows.Forms.Control), Parent, nodeInfo.NewPosition.NextNode, nodeInfo.NewIndex)
                    ' The new node becomes the tail only when nothing follows it. Example: with
                    ' indices 0,1 the new node 2 goes after 1 with no successor, so lastNode moves
                    ' to it. A gap insert such as 2 between 1 and 3 leaves lastNode alone.
                    If (nodeInfo.NewPosition.NextNode.NextNode Is Nothing) Then lastNode = nodeInfo.NewPosition.NextNode
                End If
            End If
            ' Callers keep this index to use with Handle, Item, RemoveControl, SetControlName and
            ' GetControlNameFromIndex.
            Return nodeInfo.NewIndex
        End SyncLock
    End Function
    ''' <summary>
    ''' Unlinks the node whose index matches and removes its control from that control's parent. An
    ''' empty list or an unknown index changes nothing. The freed index is handed out again once it
    ''' is the lowest gap: with indices 0,1,2, removing 1 makes the next CreateControl return 1.
    ''' </summary>
    Public Sub RemoveControl(ByVal Index As Integer)
        SyncLock Me

            Dim currentNode As ControlNode
            Dim prevoiseNode As ControlNode

            currentNode = Nothing
            prevoiseNode = Nothing
            If Me.IsEmpty Then
                'List is Empty 
                Exit Sub
            End If
            currentNode = firstNode
            ' The head is removed here only while it still holds index 0.
            If Index = 0 And currentNode.MyIndex = 0 Then
                firstNode = currentNode.NextNode
                ' The stored control must still have a Parent, because its Parent's Controls
                ' collection is used directly.
                currentNode.Data.Parent.Controls.Remove(currentNode.Data)
                currentNode = Nothing
            Else
                ' General case: walk the list while remembering the previous node, so the match
                ' can be bypassed.
                Do While Not (currentNode Is Nothing)
                    If currentNode.MyIndex = Index Then
                        currentNode.Data.Parent.Controls.Remove(currentNode.Data)
                        ' No previous node means the match is the head, so the head moves forward;
                        ' firstNode's event handlers follow it.
                        If prevoiseNode Is Nothing Then
                            firstNode = currentNode.NextNode
                        Else
                            prevoiseNode.NextNode = currentNode.NextNode
                        End If
                        ' When the tail is removed, the previous node becomes the tail. That is
                        ' Nothing when the list had only this node.
                        If currentNode Is lastNode Then
                            lastNode = prevoiseNode
                            If Not lastNode Is Nothing Then lastNode.NextNode = Nothing
                        End If
                        currentNode = Nothing
                        ' Indices are unique, so the first match is the only one.
                        Exit Sub
                    End If
                    prevoiseNode = currentNode
                    currentNode = currentNode.NextNode
                Loop
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' The list is empty exactly when it has no head. Other methods call this while already holding
    ''' the lock.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        SyncLock Me
            If firstNode Is Nothing Then Return True
            Return False
        End SyncLock
    End Function
    ''' <summary>
    ''' Default property, so list(3) returns the control with index 3, or Nothing when no node holds
    ''' that index.
    ''' </summary>
    Default Public ReadOnly Property Handle(ByVal Index As Integer) As System.Windows.Forms.Control
        Get
            Return GetHandleAsControl(Index)
        End Get
    End Property

    ''' <summary>
    ''' The same lookup as the default property Handle, under the name the callers write.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Index As Integer) As System.Windows.Forms.Control
        Get
            Return GetHandleAsControl(Index)
        End Get
    End Property

    ''' <summary>
    ''' The same lookup returned as Object, for callers that work with untyped values.
    ''' </summary>
    Public Function GetControlAsObject(ByVal Index As Integer) As Object
        Return GetHandleAsControl(Index)
    End Function
    ''' <summary>
    ''' SetControlName stores names upper-cased, so upper-casing the argument makes the match ignore
    ''' case. Example: after SetControlName(i, "okButton"), a lookup for "OKBUTTON" or "okbutton"
    ''' finds it. The first match wins, and Nothing comes back when no name matches.
    ''' </summary>
    Public Function GetControlFromControlName(ByVal ControlName As String) As System.Windows.Forms.Control
        SyncLock Me
            Dim currentNode As ControlNode

            currentNode = firstNode
            ControlName = UCase(ControlName)
            Do While (Not currentNode Is Nothing)
                If currentNode.MyControlName = ControlName Then
                    Return currentNode.Data
                End If
                currentNode = currentNode.NextNode
            Loop
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the stored upper-cased form, not the casing that was passed to SetControlName.
    ''' </summary>
    Public Function GetControlNameFromIndex(ByVal Index As Integer) As String
        SyncLock Me
            Dim currentNode As ControlNode
            currentNode = firstNode
            Do While (Not currentNode Is Nothing)
                If currentNode.MyIndex = Index Then
                    Return currentNode.MyControlName
                End If
                currentNode = currentNode.NextNode
            Loop
            Return CONTROL_NAME_NOT_FOUND
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the caller's name on success, CONTROL_NAME_IS_DUPLICATE when any node already has it
    ''' ignoring case, and an empty string when no node holds Index. The duplicate check runs first
    ''' and includes the target node. So giving a node its current name again returns the duplicate
    ''' sentinel, and an unknown index with a used name also reports a duplicate, not an empty
    ''' string.
    ''' </summary>
    Public Function SetControlName(ByVal Index As Integer, ByVal ControlName As String) As String
        SyncLock Me
            Dim currentNode As ControlNode

            currentNode = firstNode
            Dim CName As String
            CName = ""
            ' Duplicate test over every node, done before the target is searched for.
            If IsNameDuplicate(ControlName) Then
                CName = CONTROL_NAME_IS_DUPLICATE
            Else
                Do While (Not currentNode Is Nothing)
                    If currentNode.MyIndex = Index Then
                        ' Stored upper-cased so that every name lookup and the duplicate test can
                        ' compare after a single UCase of the argument.
                        currentNode.MyControlName = UCase(ControlName)
                        ' The caller's original casing is returned, while the stored copy is
                        ' upper-cased.
                        CName = ControlName
                        Exit Do
                    End If
                    currentNode = currentNode.NextNode
                Loop
            End If
            Return CName
        End SyncLock
    End Function
    ''' <summary>
    ''' True when any node already holds the name, ignoring case. Runs under a lock that
    ''' SetControlName already holds.
    ''' </summary>
    Private Function IsNameDuplicate(ByVal ContName As String) As Boolean
        SyncLock Me
            Dim currentNode As ControlNode

            currentNode = firstNode
            ContName = UCase(ContName)
            Do While (Not currentNode Is Nothing)
                If currentNode.MyControlName = ContName Then
                    Return True
                End If
                currentNode = currentNode.NextNode
            Loop
            Return False
        End SyncLock
    End Function
    ''' <summary>
    ''' Renames the list.
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            ' ToString on Value means Value must not be Nothing.
            mName = Value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' Shared lookup behind Handle, Item and GetControlAsObject. It walks from the head comparing
    ''' indices, so the cost grows with the list length. Any exception during the walk is written to
    ''' debug output with Err.Source, and the method then returns whatever was found before it,
    ''' usually Nothing.
    ''' </summary>
    Private Function GetHandleAsControl(ByVal Index As Integer) As System.Windows.Forms.Control
        SyncLock Me
            Dim currentNode As ControlNode
            Dim ContHandle As System.Windows.Forms.Control
            ContHandle = Nothing
            Try
                If Me.IsEmpty Then
                    ' Writes the list name into the debug output so the empty list can be
                    ' identified; the result is Nothing.
                    System.Diagnostics.Debug.WriteLine("Empty " & mName)
                    Return Nothing
                End If
                currentNode = firstNode
                Do While (Not currentNode Is Nothing)
                    If currentNode.MyIndex = Index Then
                        ContHandle = currentNode.Data
                        Exit Do
                    End If
                    currentNode = currentNode.NextNode
                Loop
            Catch
                System.Diagnostics.Debug.Write("Error ")
                System.Diagnostics.Debug.WriteLine(Err.Source)
            End Try
            Return ContHandle
        End SyncLock
    End Function
    ''' <summary>
    ''' Finds the smallest unused index and the node after which it belongs, keeping the list
    ''' sorted. Position Nothing means insert at the head. Examples: an empty list gives 0; indices
    ''' 2,3 give 0 at the head; indices 0,1,3 give 2 after node 1; indices 0,1,2 give 3 after node
    ''' 2.
    ''' </summary>
    Private Function GetNextIndex() As NewNode
        SyncLock Me
            Dim CurrentNode As ControlNode
            Dim result As NewNode
            Dim NextNode As ControlNode

            If Me.IsEmpty Then
                result.NewIndex = 0
                result.NewPosition = Nothing
                Return result
            End If

            'List Is Not Empty So Check If Index 0 Is Empty
            If firstNode.MyIndex <> 0 Then
                ' The sorted list's smallest index is above 0, so 0 is free and belongs in front
                ' of the head.
                result.NewIndex = 0
                result.NewPosition = Nothing
                Return result
            End If

            CurrentNode = firstNode
            NextNode = firstNode.NextNode
            ' Consecutive used indices differ by exactly 1, so any larger difference marks a gap
            ' just after CurrentNode.
            Do Until (NextNode Is Nothing)
                ' Example: CurrentNode 1 and NextNode 3 differ by 2, so 2 is free and goes between
                ' them.
                If NextNode.MyIndex - CurrentNode.MyIndex <> 1 Then
                    'Gap Found So insert Between CurrentNode and NextNode
                    result.NewIndex = CurrentNode.MyIndex + 1
                    result.NewPosition = CurrentNode
                    Return result
                End If
                CurrentNode = NextNode
                NextNode = NextNode.NextNode
            Loop
            ' No gap was found, so the next index follows the last node, which CurrentNode now
            ' holds.
            result.NewIndex = CurrentNode.MyIndex + 1
            result.NewPosition = CurrentNode
            Return result
        End SyncLock
    End Function
    ''' <summary>
    ''' Takes every control out of its parent's Controls collection, then drops all nodes; each
    ''' stored control must still have a Parent. No Return statement is reached, so the Boolean
    ''' result is its default, False.
    ''' </summary>
    Public Function RemoveAllControls() As Boolean
        SyncLock Me
            Dim currentNode As ControlNode
            Dim prevoiseNode As ControlNode

            currentNode = firstNode
            prevoiseNode = Nothing


            Do Until currentNode Is Nothing
                ' Each control leaves its container before the walk moves on; the nodes themselves
                ' are unlinked only by clearing the head below.
                currentNode.Data.Parent.Controls.Remove(currentNode.Data)
                prevoiseNode = currentNode
                currentNode = currentNode.NextNode
                prevoiseNode = Nothing
            Loop

            ' Clearing the head empties the list and detaches the WithEvents handlers. The next
            ' CreateControl starts again at index 0.
            firstNode = Nothing
            lastNode = firstNode
        End SyncLock
    End Function
#Region "Control_List Events"
    ''' <summary>
    ''' Each event mirrors a ControlNode event named with a Control_ prefix and adds a ByRef Index
    ''' argument.
    ''' </summary>
    Public Event BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs, ByRef Index As Integer)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event DockChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Doubleclick(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)
    Public Event DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)
    Public Event DragLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)
    Public Event EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Enter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event FontChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs, ByRef Index As Integer)
    Public Event HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs, ByRef Index As Integer)
    Public Event ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs, ByRef Index As Integer)
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer)
    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByRef Index As Integer)
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer)
    Public Event Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs, ByRef Index As Integer)
    Public Event Leave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)
    Public Event MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)
    Public Event Move(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByRef Index As Integer)
    Public Event ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs, ByRef Index As Integer)
    Public Event QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs, ByRef Index As Integer)
    Public Event Resize(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Validated(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByRef Index As Integer)
    Public Event VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)


    ''' <summary>
    ''' Each handler here raises the list event of the matching name with the same sender, arguments
    ''' and Index. Index is ByRef and is passed straight on, so a value a subscriber assigns to it
    ''' is written back through to the variable the node raised with. Only the node currently in
    ''' firstNode is wired to these handlers.
    ''' </summary>
    Private Sub firstNode_Control_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_BackColorChanged
        RaiseEvent BackColorChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_BackgroundImageChanged
        RaiseEvent BackgroundImageChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_BindingContextChanged
        RaiseEvent BindingContextChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_CausesValidationChanged
        RaiseEvent CausesValidationChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs, ByRef Index As Integer) Handles firstNode.Control_ChangeUICues
        RaiseEvent ChangeUICues(sender, e, Index)
    End Sub
    Private Sub firstNode_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Click
        RaiseEvent Click(sender, e, Index)
    End Sub
    Private Sub firstNode_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_ContextMenuChanged
        RaiseEvent ContextMenuChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_CursorChanged
        RaiseEvent CursorChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_DockChanged
        RaiseEvent DockChanged(sender, e, Index)
    End Sub
    ''' <summary>
    ''' Handles Control_Doubleclick and raises Doubleclick; the capitalization differs from the
    ''' method name, which Visual Basic ignores.
    ''' </summary>
    Private Sub firstNode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Doubleclick
        RaiseEvent Doubleclick(sender, e, Index)
    End Sub
    Private Sub firstNode_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles firstNode.Control_DragDrop
        RaiseEvent DragDrop(sender, e, Index)
    End Sub
    Private Sub firstNode_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles firstNode.Control_DragEnter
        RaiseEvent DragEnter(sender, e, Index)
    End Sub
    Private Sub firstNode_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_DragLeave
        RaiseEvent DragLeave(sender, e, Index)
    End Sub
    Private Sub firstNode_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles firstNode.Control_DragOver
        RaiseEvent DragOver(sender, e, Index)
    End Sub
    Private Sub firstNode_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_EnabledChanged
        RaiseEvent EnabledChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_Enter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Enter
        RaiseEvent Enter(sender, e, Index)
    End Sub
    Private Sub firstNode_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_FontChanged
        RaiseEvent FontChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_ForeColorChanged
        RaiseEvent ForeColorChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs, ByRef Index As Integer) Handles firstNode.Control_GiveFeedback
        RaiseEvent GiveFeedback(sender, e, Index)
    End Sub
    ''' <summary>
    ''' The argument is named hlpevent, not e, and is passed on unchanged.
    ''' </summary>
    Private Sub firstNode_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs, ByRef Index As Integer) Handles firstNode.Control_HelpRequested
        RaiseEvent HelpRequested(sender, hlpevent, Index)
    End Sub
    Private Sub firstNode_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_ImeModeChanged
        RaiseEvent ImeModeChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs, ByRef Index As Integer) Handles firstNode.Control_ItemDrag
        RaiseEvent ItemDrag(sender, e, Index)
    End Sub
    Private Sub firstNode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer) Handles firstNode.Control_KeyDown
        RaiseEvent KeyDown(sender, e, Index)
    End Sub
    Private Sub firstNode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByRef Index As Integer) Handles firstNode.Control_KeyPress
        RaiseEvent KeyPress(sender, e, Index)
    End Sub
    Private Sub firstNode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer) Handles firstNode.Control_KeyUp
        RaiseEvent KeyUp(sender, e, Index)
    End Sub
    Private Sub firstNode_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs, ByRef Index As Integer) Handles firstNode.Control_Layout
        RaiseEvent Layout(sender, e, Index)
    End Sub
    Private Sub firstNode_Leave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Leave
        RaiseEvent Leave(sender, e, Index)
    End Sub
    Private Sub firstNode_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_LocationChanged
        RaiseEvent LocationChanged(sender, e, Index)
    End Sub

    Private Sub firstNode_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseDown
        RaiseEvent MouseDown(sender, e, Index)
    End Sub
    Private Sub firstNode_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseEnter
        RaiseEvent MouseEnter(sender, e, Index)
    End Sub
    Private Sub firstNode_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseHover
        RaiseEvent MouseHover(sender, e, Index)
    End Sub
    Private Sub firstNode_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseLeave
        RaiseEvent MouseLeave(sender, e, Index)
    End Sub
    Private Sub firstNode_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseMove
        RaiseEvent MouseMove(sender, e, Index)
    End Sub
    Private Sub firstNode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles firstNode.Control_MouseUp
        RaiseEvent MouseUp(sender, e, Index)
    End Sub
    Private Sub firstNode_Move(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Move
        RaiseEvent Move(sender, e, Index)
    End Sub
    Private Sub firstNode_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByRef Index As Integer) Handles firstNode.Control_Paint
        RaiseEvent Paint(sender, e, Index)
    End Sub
    Private Sub firstNode_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_ParentChanged
        RaiseEvent ParentChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs, ByRef Index As Integer) Handles firstNode.Control_QueryAccessibilityHelp
        RaiseEvent QueryAccessibilityHelp(sender, e, Index)
    End Sub
    Private Sub firstNode_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs, ByRef Index As Integer) Handles firstNode.Control_QueryContinueDrag
        RaiseEvent QueryContinueDrag(sender, e, Index)
    End Sub
    Private Sub firstNode_Resize(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Resize
        RaiseEvent Resize(sender, e, Index)
    End Sub
    Private Sub firstNode_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_RightToLeftChanged
        RaiseEvent RightToLeftChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_SizeChanged
        RaiseEvent SizeChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_StyleChanged
        RaiseEvent StyleChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_SystemColorsChanged
        RaiseEvent SystemColorsChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_TabIndexChanged
        RaiseEvent TabIndexChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_TabStopChanged
        RaiseEvent TabStopChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_TextChanged
        RaiseEvent TextChanged(sender, e, Index)
    End Sub
    Private Sub firstNode_Validated(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_Validated
        RaiseEvent Validated(sender, e, Index)
    End Sub
    ''' <summary>
    ''' The same CancelEventArgs object is passed on, so a subscriber that sets Cancel changes what
    ''' the node's raiser sees.
    ''' </summary>
    Private Sub firstNode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByRef Index As Integer) Handles firstNode.Control_Validating
        RaiseEvent Validating(sender, e, Index)
    End Sub
    Private Sub firstNode_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles firstNode.Control_VisibleChanged
        RaiseEvent VisibleChanged(sender, e, Index)
    End Sub

#End Region

    ''' <summary>
    ''' Result of GetNextIndex, which CreateControl uses to place a node.
    ''' </summary>
    Private Structure NewNode
        ''' <summary>
        ''' Index the new node will hold.
        ''' </summary>
        Dim NewIndex As Integer
        ''' <summary>
        ''' Node after which the new node is linked. Nothing means the new node becomes the head.
        ''' </summary>
        Dim NewPosition As ControlNode
    End Structure 'NewNode

End Class 'ControlList
