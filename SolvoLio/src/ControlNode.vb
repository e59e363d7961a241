' Wraps one Windows Forms control in a node of a singly linked chain and re-raises the control's
' events as the node's own events. Each re-raised event carries an extra Index argument that says
' which node's control raised it. The constructor adds the control to a parent container and
' stores the successor node and the index. For a control whose type is exactly ListView or
' WebBrowser, it also keeps a second, typed reference so that type-specific events can be handled.
' Because the successor is held in a WithEvents field, each node also listens to its successor's
' events and raises them again unchanged, so events bubble from the tail toward the head, and a
' subscriber on the head hears the relayed events of every control in the chain. Each constructor
' takes its successor, so nodes are built tail first or linked later through NextNode.
Imports System.Windows.Forms
Public Class ControlNode

    ''' <summary>
    ''' The wrapped control is declared WithEvents, so the assignment in New binds all the mControl
    ''' handlers below. It is set only in the constructor and Data is read-only, so that binding
    ''' holds for the life of the node.
    ''' </summary>
    Private WithEvents mControl As Control
    ''' <summary>
    ''' Because the successor is held WithEvents, assigning it, here or through NextNode, detaches
    ''' the mNextNode handlers from the old successor and attaches them to the new one. Nothing
    ''' marks the tail, and a node holding Nothing relays nothing from further down.
    ''' </summary>
    Private WithEvents mNextNode As ControlNode
    ''' <summary>
    ''' Refers to the same object as mControl when the control's runtime type name is exactly
    ''' ListView, and stays Nothing otherwise. It lets ListView-only events such as ItemDrag and
    ''' ColumnClick be handled. Being Public and WithEvents, code elsewhere that assigns it moves
    ''' those handlers to another ListView.
    ''' </summary>
    Public WithEvents mListView As ListView
    ''' <summary>
    ''' Same arrangement for a control whose runtime type name is exactly WebBrowser; only the
    ''' Navigating and Navigated handlers below are bound to it.
    ''' </summary>
    Public WithEvents mWebBrowser As WebBrowser
    ''' <summary>
    ''' Backing store for MyControlName. Nothing in this class assigns it, so it stays Nothing until
    ''' set through that property.
    ''' </summary>
    Private MyName As String
    ''' <summary>
    ''' The position reported to subscribers for events raised by this node's own control. The
    ''' caller chooses it and nothing checks it, so two nodes given the same value can only be told
    ''' apart by sender. It also does not change when nodes are relinked.
    ''' </summary>
    Friend MyIndex As Integer
    ''' <summary>
    ''' Parent is typed Object and its Controls.Add is called late bound, so any container exposing
    ''' that member works, such as a Form or Panel. A parent without that member fails only at run
    ''' time. nextNodeValue may be Nothing for the last node of the chain.
    ''' </summary>
    Public Sub New(ByVal dataValue As Control, ByVal Parent As Object, ByVal nextNodeValue As ControlNode, ByVal Index As Integer)
        ' mControl is assigned before the control is added to Parent, so its handlers are already
        ' live when Add raises events such as ParentChanged. Those raised events reach no
        ' subscriber, because none can attach to this node before New returns.
        mControl = dataValue
        ' Under ControlCollection.Add, a control that already belongs to another container is
        ' moved into this one rather than shared.
        Parent.controls.add(mControl)
        ' Hooks this node onto the successor's events at once, so anything the successor relays
        ' passes through this node from here on.
        mNextNode = nextNodeValue
        ' MyIndex is set after Add, so an event the control raised during Add carried the default
        ' 0; with no subscribers yet, that value goes unseen.
        MyIndex = Index
        ' The test compares the exact runtime type name, so a class derived from ListView does not
        ' match, and its ItemDrag events are not relayed.
        If dataValue.GetType.Name = "ListView" Then
            ' mListView and mControl now refer to the same object. Ordinary Control events such as
            ' Click still arrive only once, through the mControl handlers, because the mListView
            ' handlers cover only ItemDrag and ColumnClick.
            mListView = CType(mControl, ListView)
            mListView.Name = dataValue.Name
        End If
        If dataValue.GetType.Name = "WebBrowser" Then
            ' As with ListView, a class derived from WebBrowser does not match the name test, and
            ' mWebBrowser stays Nothing for it.
            mWebBrowser = CType(mControl, WebBrowser)
        End If
        Dim MyType = dataValue.GetType.Name
    End Sub

    ''' <summary>
    ''' A plain stored string with no side effects: it neither reads nor changes the wrapped
    ''' control's Name.
    ''' </summary>
    Friend Property MyControlName() As String               'Retrieves the old control name
        Get
            Return MyName
        End Get
        Set(ByVal value As String)
            MyName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the wrapped control itself, which is the same object passed as sender in the events
    ''' this node's control raises.
    ''' </summary>
    Public ReadOnly Property Data() As Control
        Get
            Return mControl
        End Get
    End Property

    ''' <summary>
    ''' Setting this inserts or removes nodes after construction, and the WithEvents field rewires
    ''' relaying at once, so a node relays events only from the nodes currently reachable through
    ''' NextNode. The chain must not loop back on itself: with a cycle, each event would be
    ''' re-raised around the loop without end.
    ''' </summary>
    Public Property NextNode() As ControlNode
        Get
            Return mNextNode
        End Get
        Set(ByVal Value As ControlNode)
            mNextNode = Value
        End Set
    End Property


    ''' <summary>
    ''' This handler is empty, so a ListView column click is not re-raised as a node event and
    ''' subscribers to the node never see it.
    ''' </summary>
    Public Sub mlistview_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles mListView.ColumnClick

    End Sub

    ''' <summary>
    ''' Navigation events from a WebBrowser are received here and not passed on; the node declares
    ''' no event for them.
    ''' </summary>
    Public Sub mwebbrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles mWebBrowser.Navigating

    End Sub
    Public Sub mwebbrowser_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles mWebBrowser.Navigated

    End Sub

#Region "Methods"
    ''' <summary>
    ''' Each mControl handler in this group follows one pattern. It re-raises the control event as
    ''' the node event of the same name, passes sender and e through unchanged, and adds this node's
    ''' MyIndex.
    ''' </summary>
    Private Sub mControl_Control_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.BackColorChanged
        ' Index is ByRef and MyIndex is a field passed directly. A subscriber that assigns to
        ' Index therefore writes back, through each relaying node, into the MyIndex of the node
        ' whose control raised the event.
        RaiseEvent Control_BackColorChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.BackgroundImageChanged
        RaiseEvent Control_BackgroundImageChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.BindingContextChanged
        RaiseEvent Control_BindingContextChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.CausesValidationChanged
        RaiseEvent Control_CausesValidationChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs) Handles mControl.ChangeUICues
        RaiseEvent Control_ChangeUICues(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Click
        RaiseEvent Control_Click(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.ContextMenuChanged
        RaiseEvent Control_ContextMenuChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.CursorChanged
        RaiseEvent Control_CursorChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.DockChanged
        RaiseEvent Control_DockChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' The node event is spelled Control_Doubleclick. Visual Basic names are not case-sensitive, so
    ''' it matches the DoubleClick spelling used in the handler names.
    ''' </summary>
    Private Sub mControl_Control_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.DoubleClick
        RaiseEvent Control_Doubleclick(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mControl.DragDrop
        RaiseEvent Control_DragDrop(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mControl.DragEnter
        RaiseEvent Control_DragEnter(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.DragLeave
        RaiseEvent Control_DragLeave(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' The same DragEventArgs object is handed to every subscriber, so an Effect set by a handler
    ''' on the head node is the one the drag operation sees for the originating control.
    ''' </summary>
    Private Sub mControl_Control_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mControl.DragOver
        RaiseEvent Control_DragOver(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.EnabledChanged
        RaiseEvent Control_EnabledChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' Enter and Leave carry different Index values when focus moves between two wrapped controls,
    ''' which lets a single subscriber on the head track which node holds focus.
    ''' </summary>
    Private Sub mControl_Control_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Enter
        RaiseEvent Control_Enter(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.FontChanged
        RaiseEvent Control_FontChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.ForeColorChanged
        RaiseEvent Control_ForeColorChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles mControl.GiveFeedback
        RaiseEvent Control_GiveFeedback(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles mControl.HelpRequested
        RaiseEvent Control_HelpRequested(sender, hlpevent, MyIndex)
    End Sub

    Private Sub mControl_Control_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.ImeModeChanged
        RaiseEvent Control_ImeModeChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' This handler is bound through mListView rather than mControl because ItemDrag is declared on
    ''' ListView, not on Control. It therefore fires only when the wrapped control's type is exactly
    ''' ListView.
    ''' </summary>
    Private Sub mlistview_Control_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles mListView.ItemDrag
        RaiseEvent Control_ItemDrag(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' The KeyEventArgs instance is shared with the control, so a subscriber that sets Handled or
    ''' SuppressKeyPress changes how the originating control treats the key.
    ''' </summary>
    Private Sub mControl_Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mControl.KeyDown
        RaiseEvent Control_KeyDown(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mControl.KeyPress
        RaiseEvent Control_KeyPress(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mControl.KeyUp
        RaiseEvent Control_KeyUp(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles mControl.Layout
        RaiseEvent Control_Layout(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Leave
        RaiseEvent Control_Leave(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' LocationChanged and Move are both relayed, so a subscriber handling both hears one position
    ''' change twice, once per event.
    ''' </summary>
    Private Sub mControl_Control_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.LocationChanged
        RaiseEvent Control_LocationChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' The mouse coordinates in e are relative to the originating control, which sender identifies,
    ''' not to the control wrapped by the node the subscriber is attached to.
    ''' </summary>
    Private Sub mControl_Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseDown
        RaiseEvent Control_MouseDown(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.MouseEnter
        RaiseEvent Control_MouseEnter(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.MouseHover
        RaiseEvent Control_MouseHover(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.MouseLeave
        RaiseEvent Control_MouseLeave(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseMove
        RaiseEvent Control_MouseMove(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mControl.MouseUp
        RaiseEvent Control_MouseUp(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Move
        RaiseEvent Control_Move(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' Paint and the mouse-move events fire often, and every node between the source and the head
    ''' raises each one again, so handlers on these events should stay cheap.
    ''' </summary>
    Private Sub mControl_Control_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mControl.Paint
        RaiseEvent Control_Paint(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.ParentChanged
        RaiseEvent Control_ParentChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles mControl.QueryAccessibilityHelp
        RaiseEvent Control_QueryAccessibilityHelp(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles mControl.QueryContinueDrag
        RaiseEvent Control_QueryContinueDrag(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' As with LocationChanged and Move, Resize and SizeChanged are both relayed for one change of
    ''' size.
    ''' </summary>
    Private Sub mControl_Control_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Resize
        RaiseEvent Control_Resize(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.RightToLeftChanged
        RaiseEvent Control_RightToLeftChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.SizeChanged
        RaiseEvent Control_SizeChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.StyleChanged
        RaiseEvent Control_StyleChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.SystemColorsChanged
        RaiseEvent Control_SystemColorsChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.TabIndexChanged
        RaiseEvent Control_TabIndexChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.TabStopChanged
        RaiseEvent Control_TabStopChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' sender is the originating control, so a subscriber on the head reads the new text from
    ''' sender rather than from the head's Data.
    ''' </summary>
    Private Sub mControl_Control_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.TextChanged
        RaiseEvent Control_TextChanged(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.Validated
        RaiseEvent Control_Validated(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' Setting Cancel in a subscriber cancels validation of the originating control, because the
    ''' same CancelEventArgs object travels all the way up the chain.
    ''' </summary>
    Private Sub mControl_Control_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mControl.Validating
        RaiseEvent Control_Validating(sender, e, MyIndex)
    End Sub

    Private Sub mControl_Control_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mControl.VisibleChanged
        RaiseEvent Control_VisibleChanged(sender, e, MyIndex)
    End Sub

    ''' <summary>
    ''' Each mNextNode handler in this group relays an event that the successor raised, whether it
    ''' came from the successor's own control or from further down, and keeps the incoming sender, e
    ''' and Index. For example, with A linked to B, B linked to C, and indexes 0, 1 and 2, a
    ''' BackColor change on C's control reaches a subscriber on A with sender set to C's control and
    ''' Index 2.
    ''' </summary>
    Private Sub mNextNode_Control_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_BackColorChanged
        RaiseEvent Control_BackColorChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_BackgroundImageChanged
        RaiseEvent Control_BackgroundImageChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_BindingContextChanged
        RaiseEvent Control_BindingContextChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_CausesValidationChanged
        RaiseEvent Control_CausesValidationChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs, ByRef Index As Integer) Handles mNextNode.Control_ChangeUICues
        RaiseEvent Control_ChangeUICues(sender, e, Index)
    End Sub

    ''' <summary>
    ''' A subscriber that attaches one handler to several nodes hears the event once for each of
    ''' those nodes between the source and the head. For example, with the handler on both A and B,
    ''' a click on C's control is handled twice.
    ''' </summary>
    Private Sub mNextNode_Control_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Click
        RaiseEvent Control_Click(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_ContextMenuChanged
        RaiseEvent Control_ContextMenuChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_CursorChanged
        RaiseEvent Control_CursorChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_DockChanged
        RaiseEvent Control_DockChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Doubleclick
        RaiseEvent Control_Doubleclick(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles mNextNode.Control_DragDrop
        RaiseEvent Control_DragDrop(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles mNextNode.Control_DragEnter
        RaiseEvent Control_DragEnter(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_DragLeave
        RaiseEvent Control_DragLeave(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer) Handles mNextNode.Control_DragOver
        RaiseEvent Control_DragOver(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_EnabledChanged
        RaiseEvent Control_EnabledChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Enter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Enter
        RaiseEvent Control_Enter(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_FontChanged
        RaiseEvent Control_FontChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_ForeColorChanged
        RaiseEvent Control_ForeColorChanged(sender, e, Index)
    End Sub

    ''' <summary>
    ''' GiveFeedback is raised on the drag source. A subscriber that sets UseDefaultCursors on these
    ''' shared args changes the cursor shown for that drag.
    ''' </summary>
    Private Sub mNextNode_Control_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs, ByRef Index As Integer) Handles mNextNode.Control_GiveFeedback
        RaiseEvent Control_GiveFeedback(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs, ByRef Index As Integer) Handles mNextNode.Control_HelpRequested
        RaiseEvent Control_HelpRequested(sender, hlpevent, Index)
    End Sub

    Private Sub mNextNode_Control_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_ImeModeChanged
        RaiseEvent Control_ImeModeChanged(sender, e, Index)
    End Sub

    ''' <summary>
    ''' ItemDrag is relayed from the successor whether or not this node wraps a ListView, because
    ''' this handler listens to the successor node's event, not to a ListView.
    ''' </summary>
    Private Sub mNextNode_Control_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs, ByRef Index As Integer) Handles mNextNode.Control_ItemDrag
        RaiseEvent Control_ItemDrag(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer) Handles mNextNode.Control_KeyDown
        RaiseEvent Control_KeyDown(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByRef Index As Integer) Handles mNextNode.Control_KeyPress
        RaiseEvent Control_KeyPress(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer) Handles mNextNode.Control_KeyUp
        RaiseEvent Control_KeyUp(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs, ByRef Index As Integer) Handles mNextNode.Control_Layout
        RaiseEvent Control_Layout(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Leave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Leave
        RaiseEvent Control_Leave(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_LocationChanged
        RaiseEvent Control_LocationChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseDown
        RaiseEvent Control_MouseDown(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseEnter
        RaiseEvent Control_MouseEnter(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseHover
        RaiseEvent Control_MouseHover(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseLeave
        RaiseEvent Control_MouseLeave(sender, e, Index)
    End Sub

    ''' <summary>
    ''' Relaying is synchronous: RaiseEvent runs every subscriber before this handler returns to the
    ''' successor, so a slow MouseMove handler on the head delays each move for the whole chain.
    ''' </summary>
    Private Sub mNextNode_Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseMove
        RaiseEvent Control_MouseMove(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles mNextNode.Control_MouseUp
        RaiseEvent Control_MouseUp(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Move(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Move
        RaiseEvent Control_Move(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByRef Index As Integer) Handles mNextNode.Control_Paint
        RaiseEvent Control_Paint(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_ParentChanged
        RaiseEvent Control_ParentChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs, ByRef Index As Integer) Handles mNextNode.Control_QueryAccessibilityHelp
        RaiseEvent Control_QueryAccessibilityHelp(sender, e, Index)
    End Sub

    ''' <summary>
    ''' The Action a subscriber sets on the shared QueryContinueDragEventArgs decides whether the
    ''' source's drag continues, drops or is cancelled.
    ''' </summary>
    Private Sub mNextNode_Control_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs, ByRef Index As Integer) Handles mNextNode.Control_QueryContinueDrag
        RaiseEvent Control_QueryContinueDrag(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Resize(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Resize
        RaiseEvent Control_Resize(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_RightToLeftChanged
        RaiseEvent Control_RightToLeftChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_SizeChanged
        RaiseEvent Control_SizeChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_StyleChanged
        RaiseEvent Control_StyleChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_SystemColorsChanged
        RaiseEvent Control_SystemColorsChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_TabIndexChanged
        RaiseEvent Control_TabIndexChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_TabStopChanged
        RaiseEvent Control_TabStopChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_TextChanged
        RaiseEvent Control_TextChanged(sender, e, Index)
    End Sub

    Private Sub mNextNode_Control_Validated(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_Validated
        RaiseEvent Control_Validated(sender, e, Index)
    End Sub

    ''' <summary>
    ''' Index arrives ByRef and is passed on ByRef, so the write-back into the originating node's
    ''' MyIndex also crosses this relaying step.
    ''' </summary>
    Private Sub mNextNode_Control_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByRef Index As Integer) Handles mNextNode.Control_Validating
        RaiseEvent Control_Validating(sender, e, Index)
    End Sub

    ''' <summary>
    ''' This is the last relayed event. A node event added to the Events region needs both an
    ''' mControl handler and an mNextNode handler like these; otherwise it is heard only on the node
    ''' whose control raised it.
    ''' </summary>
    Private Sub mNextNode_Control_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles mNextNode.Control_VisibleChanged
        RaiseEvent Control_VisibleChanged(sender, e, Index)
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is bound to this node's own ListView ColumnClick, the same
    ''' event as mlistview_ColumnClick, and does nothing, so column clicks are not relayed from the
    ''' successor.
    ''' </summary>
    Private Sub mNextNode_Control_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles mListView.ColumnClick

    End Sub

#End Region

#Region "Events"

    'All the events were performed to enable them to run within the children classes. This has the dual benefit of being able to pass
    'definite values from the child classes and to have a single handler that performs the same action for all prolific classes regardless of sender.

    'These events occur when the backcolor has changed/changing
    Public Event Control_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the backgroundimage has changed/changing
    Public Event Control_BackgroundImageChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the bindingcontext has changed/changing
    Public Event Control_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the causesvalidation has changed/changing
    Public Event Control_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the changeUIcues has changed/changing
    Public Event Control_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs, ByRef Index As Integer)

    'These events occur when a Click occurs
    Public Event Control_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the contextmenu has changed/changing
    Public Event Control_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the Cursor has changed/changing
    Public Event Control_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when the Dock has changed/changing
    Public Event Control_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when a DoubleClick occurs
    Public Event Control_Doubleclick(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur during window dragging
    Public Event Control_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)
    ''' <summary>
    ''' For DragEnter and DragOver, the Effect a subscriber sets on the shared DragEventArgs decides
    ''' whether a drop is allowed on the originating control.
    ''' </summary>
    Public Event Control_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)
    Public Event Control_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)
    Public Event Control_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByRef Index As Integer)

    'These events occur when an EnabledChanged occurs
    Public Event Control_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when focus has been set to a control
    Public Event Control_Enter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when a font has changed/changing
    Public Event Control_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when a forecolor has changed/changing
    Public Event Control_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when a GiveFeedback occurs
    Public Event Control_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs, ByRef Index As Integer)

    'These events occur when helprequested occurs
    Public Event Control_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs, ByRef Index As Integer)

    'These events occur when ImeModeChanged occurs
    Public Event Control_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when ItemDrag occurs
    Public Event Control_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs, ByRef Index As Integer)

    'These events occur when KeyDown occurs on a control
    Public Event Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer)

    'These events occur when KeyPress occurs in a control
    Public Event Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByRef Index As Integer)

    'These events occur when KeyUp occurs to a control
    Public Event Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByRef Index As Integer)

    'These events occur when there has been a Layout change
    Public Event Control_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs, ByRef Index As Integer)

    'These events occur when a control has been left
    Public Event Control_Leave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when a control has been moved
    Public Event Control_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when MouseDown occurs within a particular control
    Public Event Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)
    ''' <summary>
    ''' Raised when the pointer enters a wrapped control; like the other mouse events, Index
    ''' identifies which node's control it entered.
    ''' </summary>
    Public Event Control_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when MouseHover occurs within a particular control
    Public Event Control_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when MouseLeave occurs within a particular control
    Public Event Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when MouseMove occurs within a particular control
    Public Event Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)

    'These events occur when MouseUp occurs within a particular control
    Public Event Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer)

    'These events occur when a Move event occurs
    Public Event Control_Move(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when Paint occurs
    Public Event Control_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByRef Index As Integer)
    ''' <summary>
    ''' Also raised by the Controls.Add call in the constructor, which runs before any subscriber
    ''' can attach to the node.
    ''' </summary>
    Public Event Control_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when QueryaccessabilityHelp occurs
    Public Event Control_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs, ByRef Index As Integer)

    'These events occur when QueryContinueDrag occurs
    Public Event Control_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs, ByRef Index As Integer)

    'These events occur when Resize occurs
    Public Event Control_Resize(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when RightToLeftChanged occurs
    Public Event Control_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when SizeChanged occurs
    Public Event Control_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when StyleChanged occurs
    Public Event Control_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when SystemColorsChanged occurs
    Public Event Control_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when TabIndexChanged occurs
    Public Event Control_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when TabStopChanged occurs
    Public Event Control_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when TextChanged occurs
    Public Event Control_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when Validated occurs
    Public Event Control_Validated(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

    'These events occur when Validating occurs
    Public Event Control_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByRef Index As Integer)

    'These events occur when VisibleChanged occurs
    Public Event Control_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer)

#End Region

End Class
