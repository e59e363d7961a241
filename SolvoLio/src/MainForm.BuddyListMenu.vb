' Runs the buddy list's tree view and its right-click menu on the main form. A mouse-down on the
' tree records the click point in screen coordinates and stores the hit node, its tagged buddy and
' its group flag in form fields. The context-menu handler later reads that shared state to decide
' which buddy or group a command acts on. Most commands either open a helper window placed at the
' recorded click point, send a comma-separated request line ending in a carriage return over the
' TCP connection, or hand off to existing phone routines. The Delete key repeats the right-click
' setup and goes straight to the removal dialog.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic

Imports System.Net.Sockets
Imports System.Drawing.Graphics
Imports System.Web
Imports Microsoft.Win32
Imports SolvoLio.Crypto
Imports SolvoLio.MCLHotkey

Partial Public Class MainForm
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Picks the command by comparing the clicked item's Name with each menu item's Name, so every
  ''' item needs a distinct name. BuddyContextBuddy, BuddyTreeNode, BuddyContextisagroup and
  ''' BuddyContextcomefrom must already be set before the menu opens, usually by
  ''' BuddyTreeView_MouseDown. The whole body sits in one Try with an empty Catch, so an exception
  ''' in any command, such as a Nothing node, ends the handler without a message.
  ''' </summary>
  Private Sub ContextMenuStripBuddylist_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripBuddylist.ItemClicked


    Dim objBuddy As AllBuddies.strucBuddy = Nothing
    Dim colCommunication As AllCommunications.clsCommunication

    Dim tvGroupBuddy As TreeNode = Nothing
    Dim tvBuddy As TreeNode
    Dim tvNode As TreeNode = Nothing
    Dim BuddyCommunication As BuddyCommunicationForm
    Dim Buddy As AllBuddies.strucBuddy


    Dim Phonebook As AllPhoneBooks.strucPhonebook
    Dim Phonebookdata As AllPhoneBooks.strucPhonebookData


    ' When no node was recorded, the node is looked up from the context buddy; a failed lookup is
    ' ignored and leaves BuddyTreeNode as Nothing.
    If (Me.BuddyTreeNode Is Nothing) Then
      Try
        Me.BuddyTreeNode = modApplication.Buddies.getNodeFromBuddy(Me.BuddyContextBuddy)
      Catch
      End Try
    End If
    Try
      ' objBuddy is set for FIELD, LIST and NULL. tvGroupBuddy is assigned only for a group's node.
      Select Case Me.BuddyContextcomefrom
        Case BuddyRemoveForm.enmuComeFrom.LIST, BuddyRemoveForm.enmuComeFrom.FIELD
          objBuddy = Me.BuddyContextBuddy
          If Me.BuddyContextisagroup Then tvGroupBuddy = Me.BuddyTreeNode
        Case BuddyRemoveForm.enmuComeFrom.NULL
          ' With origin NULL and no node there is no buddy to act on, so only adding a group is
          ' allowed to continue.
          If (Me.BuddyTreeNode Is Nothing) Then
            Select Case e.ClickedItem.Name
              Case Me.Buddylist_AddGroup.Name
              Case Else
                Exit Sub
            End Select
          Else
            objBuddy = Me.BuddyContextBuddy
            ' Top-level nodes (Level 0) are groups and their children are buddies, so here the
            ' group flag comes from the tree depth rather than from the caller.
            If Me.BuddyTreeNode.Level < 1 Then
              'its a group
              Me.BuddyContextisagroup = True
              tvGroupBuddy = Me.BuddyTreeNode
            Else
              Me.BuddyContextisagroup = False
            End If
          End If
      End Select

      Select Case e.ClickedItem.Name
        Case Me.Buddylist_RenameGroup.Name
          ' Relies on tvGroupBuddy, which is only assigned when the context node is a group.
          tvGroupBuddy.BeginEdit()
        Case Me.Buddylist_EditEntry.Name
          ' A new property window is created on every click and stored in the shared
          ' modApplication field; its title is the phonebook entry's unique string and it opens at
          ' the last click point.
          modApplication.BuddyPropertyWindow = New BuddyPropertyForm
          modApplication.BuddyPropertyWindow.Buddy = objBuddy
          modApplication.BuddyPropertyWindow.Text = modApplication.Books.UniqueStringTo(objBuddy.PhoneBookData)
          modApplication.BuddyPropertyWindow.Location = modApplication.Buddies.LastMouseClickPosition
          modApplication.BuddyPropertyWindow.SmoothVisibility.ChangeVisibilty(modApplication.BuddyPropertyWindow, modGUI.clsSmoothVisibility.enumVisibility.Visible, modGUI.clsSmoothVisibility.enumHiddenMode.Close)
        Case Me.Buddylist_AddGroup.Name
          Dim aBuddy As New AllBuddies.strucBuddy

          tvBuddy = New TreeNode
          ' The shown text comes from the resource table, while the tagged record below carries
          ' its own placeholder name.
          tvBuddy.Text = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1077)
          tvBuddy.ImageKey = "GROUP"
          tvBuddy.SelectedImageKey = tvBuddy.ImageKey

          aBuddy = New AllBuddies.strucBuddy
          aBuddy.BuddyName = "New Group"

          ' Other handlers cast node.Tag to strucBuddy, so every node, including a group, needs a
          ' buddy record in its Tag.
          tvBuddy.Tag = aBuddy


          ' Added at the root, so its Level is 0 and later handlers treat it as a group; Sort puts
          ' it in order among the existing groups.
          Me.BuddyTreeView.Nodes.Add(tvBuddy)
          Me.BuddyTreeView.Sort()
        Case Me.Buddylist_DeleteEntry.Name 'deleting an buddy entry

          ' At least one group has to remain. With two root nodes, deleting a group goes ahead;
          ' with only one, a resource message is shown and nothing is removed.
          If BuddyContextisagroup And BuddyTreeView.Nodes.Count <= 1 Then
            MsgBox(modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1303))
            Exit Sub
          End If

          ' Removal itself is left to BuddyRemoveForm, shown modally over the buddy window, which
          ' receives the origin, the group flag, the buddy and the group node.
          modApplication.BuddyRemoveWindow = New BuddyRemoveForm
          modApplication.BuddyRemoveWindow.comefrom = BuddyContextcomefrom
          modApplication.BuddyRemoveWindow.isagroup = BuddyContextisagroup
          modApplication.BuddyRemoveWindow.BuddyRemove = objBuddy
          modApplication.BuddyRemoveWindow.GroupTreeNode = tvGroupBuddy
          modApplication.BuddyRemoveWindow.ShowDialog(modApplication.BuddyWindow)
        Case Me.Buddylist_Dial.Name
          ' Puts the buddy's phone data into the recipient field, selects the first new-call
          ' option and then runs the up-button click handler to start the call.
          PhoneRichTextTo_SetData(Nothing, objBuddy.PhonebookData, False)
          PhoneNewCombo.Text = modApplication.PhoneNewComboSelections(0)
          PhoneControlToolStrip_Up_Click(Nothing, Nothing)
        Case Me.Buddylist_PopUp.Name 'Toggle PopUp
          ' The check mark is flipped first and its new state is then copied to the targets, so
          ' the menu and the stored flags stay in step; write_ini persists the change in both
          ' branches.
          Me.Buddylist_PopUp.Checked = Not Me.Buddylist_PopUp.Checked
          If Me.BuddyContextisagroup Then
            For Each tvNode In Me.BuddyTreeNode.Nodes
              ' The Tag is typed Object, so this Popup assignment is late-bound and depends on
              ' Option Strict Off.
              tvNode.Tag.Popup = Me.Buddylist_PopUp.Checked
            Next
            modApplication.write_ini(False)
          Else
            objBuddy.Popup = Me.Buddylist_PopUp.Checked
            modApplication.write_ini(False)
          End If
        Case Me.Buddylist_Pickup.Name 'pickup
          colCommunication = Nothing

          ' Pickup looks for the buddy's first communication in the Alerting state. The shared
          ' modProfile.found flag records the result, and an exception while looping leaves it
          ' False so no PICKUP is sent.
          modProfile.found = False
          Try
            For Each colCommunication In objBuddy.colCommunications
              If colCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                modProfile.found = True
                Exit For
              End If
            Next
          Catch
          End Try
          If modProfile.found Then
            ' Marks the call as picked up through a buddy before passing it, with the currently
            ' selected communication, to the PICKUP command.
            colCommunication.isPickupviaBuddy = True
            modApplication.Phone_Command("PICKUP", modApplication.Communications.GetSelected, colCommunication, "", Nothing)
          End If
        Case Me.Buddylist_DeflectFrom.Name
          Dim BuddyColCommunication As AllCommunications.clsCommunication
          Dim ownColCommunication As AllCommunications.clsCommunication = Nothing

          ' Deflect-from uses the buddy's first alerting call; this loop has no own Try, so a
          ' failure here ends the whole handler through the outer Catch.
          For Each BuddyColCommunication In objBuddy.colCommunications
            If BuddyColCommunication.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
              ownColCommunication = BuddyColCommunication
              Exit For
            End If
          Next
          If Not ownColCommunication Is Nothing Then
            ' This branch runs only when the PBX setting, upper-cased, equals the tested value and
            ' the call has no CTI call ID yet. PickUpDevice is loaded with the device and server
            ' and its Tag is cleared, so the snapshot reply can leave the call ID there.
            If modApplication.SettingsBS.strPBX.ToUpper = "MDE" And ownColCommunication.CallData.CTI_CallID = 0 Then 'bei MDE geht deflect sonst nicht !!??
              modApplication.PickUpDevice.Device = ownColCommunication.Device
              modApplication.PickUpDevice.Server = ownColCommunication.Computer

              modApplication.PickUpDevice.Tag = Nothing

              '*************************************************************************************************************************
              '// Ursache: MDE benötigt die CTI_CallID,
              '//           diese steht zu diesem Zeitpunkt (innerhalb Pickup)
              '//           aber noch nicht zur Verfügung
              '//           Man muss für Pickup die CTI_CallID KENNEN!!!!)
              '//
              '// Daher wird cstaSnapshotDeviceReq gesendet und auf die Antwort gewartet.
              Dim intReturn As Integer

              ' The invoke ID returned by the snapshot request is registered with the device and
              ' request name, so the reply can be matched before WaitForResponse gives up after
              ' its limit of 10.
              intReturn = clsTSAPI.cstaSnapshotDeviceReq(goTSAPI.ACShandle, goTSAPI.InvokeID, ownColCommunication.Device, Nothing)

              goTSAPI.add_ID(intReturn, ownColCommunication.Device, "cstaSnapshotDeviceReq", "")
              goTSAPI.WaitForResponse(intReturn, 10)

              ' The call ID is read back from PickUpDevice.Tag, so whatever handles the snapshot
              ' reply has to store it there before the wait ends.
              ownColCommunication.CallData.CTI_CallID = modApplication.PickUpDevice.Tag  'holt die CTI_CallID

              ' A non-positive ID abandons the deflect before PickUpDevice is reset.
              If ownColCommunication.CallData.CTI_CallID <= 0 Then Exit Sub

              modApplication.PickUpDevice.Device = ""
              modApplication.PickUpDevice.Server = ""
              modApplication.PickUpDevice.Tag = Nothing
            End If
            Try
              ' Builds REQDEFLECT,key,source,server,own device,call ID followed by a CR. For a
              ' group the alerting call's own device and computer are used; for a single buddy,
              ' the buddy's number and this device's TSAPI computer. With call ID 4711 the line
              ' ends in ",4711" and a CR. Send errors are ignored.
              If Me.BuddyContextisagroup Then
                oTCPConnection.SocketClient.Send("REQDEFLECT" & "," & strResponseKey & "," & ownColCommunication.Device & "," & ownColCommunication.Computer & "," & gDevice.Device & "," & CStr(ownColCommunication.CallData.CTI_CallID) & vbCr)
              Else
                oTCPConnection.SocketClient.Send("REQDEFLECT" & "," & strResponseKey & "," & objBuddy.PhonebookData.Number & "," & gDevice.TSAPIComputer & "," & gDevice.Device & "," & CStr(ownColCommunication.CallData.CTI_CallID) & vbCr)
              End If
            Catch

            End Try

          End If
        Case Me.Buddylist_DeflectTo.Name 'Deflect on Buddy

          ' Deflect-to passes the selected communication and the buddy's phone data to the shared
          ' deflect-or-transfer routine.
          modApplication.Phone_DeflectOrTransferToPhoneData(gDevice.Communications.GetSelected, objBuddy.PhonebookData)

        Case Me.Buddylist_Diversion.Name 'Diversion
          Cursor.Current = Cursors.WaitCursor
          Try
            ' gForwardPhoneData is the global diversion target. An empty server is replaced by the
            ' configured server name in upper case, so the query below always names a server.
            gForwardPhoneData = objBuddy.PhonebookData
            If gForwardPhoneData.Server.Length < 1 Then
              gForwardPhoneData.Server = UCase(SettingsBS.servernamevar)
            End If
            ' The diversion window is created only once and then reused.
            If modApplication.DiversionWindow Is Nothing Then
              modApplication.DiversionWindow = New DiversionForm
            End If

            Me.FeatureDiversionPanel2.Width = Me.FeatureDiversionPanel2.Parent.Width

            ' The buddy's PBX type sets the layout. For the tested type the busy and no-answer
            ' boxes are hidden and the group box is 50 high; otherwise they are shown and it is
            ' 160 high. The width fills the panel minus the box's left offset and 5 pixels, so a
            ' 400-wide panel with Left 10 gives 385.
            Select Case modApplication.Buddies.getBuddyPBX(objBuddy)
              Case "BCM"
                Me.Diversion_chkBusyIntern.Visible = False 'Rückfall bei BusyCall
                Me.Diversion_chkBusyExtern.Visible = False 'Rückfall bei BusyCall
                Me.Diversion_chkNoAnswerIntern.Visible = False
                Me.Diversion_chkNoAnswerExtern.Visible = False
                Me.Diversion_grpDiversion.Size = New Size(Me.FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 50)
              Case Else
                Me.Diversion_chkBusyIntern.Visible = True 'Rückfall bei BusyCall
                Me.Diversion_chkBusyExtern.Visible = True 'Rückfall bei BusyCall
                Me.Diversion_chkNoAnswerIntern.Visible = True
                Me.Diversion_chkNoAnswerExtern.Visible = True
                Me.Diversion_grpDiversion.Size = New Size(Me.FeatureDiversionPanel2.Width - Me.Diversion_grpDiversion.Left - 5, 160)
            End Select

            ' The same feature panel is moved into the diversion window by changing its Parent,
            ' not copied.
            FeatureDiversionPanel.Parent = modApplication.DiversionWindow
            modApplication.DiversionWindow.Text = modApplication.Books.UniqueStringTo(gForwardPhoneData)

            modApplication.DiversionWindow.Location = modApplication.Buddies.LastMouseClickPosition
            FeatureDiversionPanel.Visible = True
            ' TopMost first follows the foreground setting and is then forced on after
            ' BringToFront, so the window ends up topmost either way.
            modApplication.DiversionWindow.TopMost = (SettingsBS.foregroundvar <> 0)
            FeatureDiversionEditButtonApply.Visible = SettingsBS.forwardallowedvar
            modApplication.DiversionWindow.SmoothVisibility.ChangeVisibilty(modApplication.DiversionWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
            modApplication.DiversionWindow.BringToFront()
            modApplication.DiversionWindow.TopMost = True


            ' The previous target's number and check boxes are cleared before the new state is
            ' loaded.
            Diversion_UserData.ClearData()


            Diversion_UserData.AttributeComplete = True
            Diversion_UserData.VisibleOnlyNumberField = True
            Diversion_chkDirect.Checked = False
            Diversion_chkBusyIntern.Checked = False
            Diversion_chkBusyExtern.Checked = False
            Diversion_chkNoAnswerIntern.Checked = False
            Diversion_chkNoAnswerExtern.Checked = False
            Diversion_UserData.ComeFrom = UserDataDisplay.enumComeFrom.DiversionWindow

            ' For SIP or TSAPI_SIP with SIP diversion turned on, the boxes are filled locally from
            ' gBuddy. Otherwise BSInvokeID is raised and a REQFORWARDQUERY with number and server
            ' is sent, so the boxes are filled when the reply comes in.
            If ((protocolvar = enumProtocol.SIP) Or (protocolvar = enumProtocol.TSAPI_SIP)) And SettingsBS.SIPDiversion Then
              modApplication.Buddies.Diversion_SetBoxes(gBuddy)
            Else
              BSInvokeID = BSInvokeID + 1
              oTCPConnection.SocketClient.Send("REQFORWARDQUERY" & "," & strResponseKey & "," & gForwardPhoneData.Number & "," & gForwardPhoneData.Server & vbCr)
            End If
          Catch
          End Try
          ' Placed after the Catch, so the wait cursor is reset even when a step above failed.
          Cursor.Current = Cursors.Default

        Case Me.Buddylist_Info.Name 'Info
          Cursor.Current = Cursors.WaitCursor
          Try
            ' Stores the info target globally, opens the info window and sends GETTEXTINFO. The
            ' boxes are then filled from the buddy's stored data, and a send failure also skips
            ' that filling because it is in the same inner Try.
            modApplication.gInfoPhoneData = objBuddy.PhonebookData
            Me.InfoWindowOpen(-1, -1, False)
            Try
              oTCPConnection.SocketClient.Send("GETTEXTINFO" & "," & strResponseKey & "," & gInfoPhoneData.Number & "," & gInfoPhoneData.Server & vbCr)
              modApplication.Buddies.InfoBP_SetBoxes(objBuddy)
              modProfile.CallerInfoControlSet(objBuddy.InfoStringBS, Me)
            Catch ex As Exception

            End Try
          Catch ex As Exception

          End Try
          Cursor.Current = Cursors.Default
        Case Me.Buddylist_OLCalendar.Name 'Outlook Calendar
          Try
            Try
              ' Any existing calendar window is disposed and replaced; when none exists the
              ' failure is ignored.
              modApplication.CalendarWindow.Dispose()
              modApplication.CalendarWindow = Nothing
            Catch

            End Try
            Cursor.Current = Cursors.WaitCursor

            modApplication.CalendarWindow = New CalendarForm

            ' The window is first made visible off-screen at zero opacity, then moved to the click
            ' point and filled, and only then shown by the smooth-visibility helper.
            modApplication.CalendarWindow.Left = -10000
            modApplication.CalendarWindow.Visible = True
            modApplication.CalendarWindow.Opacity = 0
            modApplication.CalendarWindow.Text = modApplication.Books.UniqueStringTo(objBuddy.PhonebookData) & "  -  MS Outlook Calendar"
            modApplication.CalendarWindow.Location = modApplication.Buddies.LastMouseClickPosition

            ' Fills the calendar for the buddy's calendar recipient and name, with Date.MinValue
            ' as the date argument.
            modApplication.CalendarWindow.UserDataCalendar1.Fill(objBuddy.OLRecipient, objBuddy.PhonebookData.Name, Date.MinValue)

            modApplication.CalendarWindow.SmoothVisibility.ChangeVisibilty(modApplication.CalendarWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.Close)

            Me.Cursor = Cursors.Default
          Catch ex As Exception
          End Try
          Cursor.Current = Cursors.Default
        Case Me.Buddylist_SMSTo.Name
          ' The recipients go into a new phonebook: for a group node every child's phone data,
          ' skipping any child that fails, otherwise only the buddy's own data. NewCommType 0
          ' selects SMS and any other value selects instant message, then the new-communication
          ' button is clicked.
          Phonebook = New AllPhoneBooks.strucPhonebook

          Try
            If Not BuddyTreeNode Is Nothing AndAlso BuddyTreeNode.Level < 1 Then
              For Each tvNode In Me.BuddyTreeNode.Nodes
                Try
                  Buddy = tvNode.Tag
                  Phonebookdata = Buddy.PhonebookData

                  Phonebook.Data.Add(Phonebookdata, Nothing, Nothing, Nothing)
                Catch

                End Try
              Next
            Else
              Phonebook.Data.Add(objBuddy.PhonebookData, Nothing, Nothing, Nothing)
            End If
          Catch
          End Try
          Me.PhoneRichTextTo_SetData(Phonebook, Nothing, False)
          If SettingsBS.NewCommType = 0 Then
            Select_NewCommunicationType(enumNewCommType.SMS)
          Else
            Select_NewCommunicationType(enumNewCommType.InstantMessage)
          End If
          Me.ToolStripSplitButtonCommunicationNew.PerformButtonClick()


        Case Me.Buddylist_OLContact.Name
          OpenContactOrAddressIteminOutlook(objBuddy.PhonebookData, Nothing)
        Case Me.Buddylist_Email.Name

          clsGeneral.MailOpen(objBuddy.PhonebookData.Email)
        Case Me.Buddylist_Communications.Name
          ' The buddy is fetched again by ID, linked to this window and written back with
          ' ReplaceBuddy, so the stored buddy holds the open window.
          BuddyCommunication = New BuddyCommunicationForm
          BuddyCommunication.TopMost = False

          BuddyCommunication.colBuddyCommunication = objBuddy.colCommunications
          BuddyCommunication.Buddy = modApplication.Buddies.GetBuddyByID(objBuddy.PhonebookData.ID)

          BuddyCommunication.Buddy.BuddyCommunication = BuddyCommunication

          modApplication.Buddies.ReplaceBuddy(BuddyCommunication.Buddy)
     
          BuddyCommunication.Location = modApplication.Buddies.LastMouseClickPosition

          BuddyCommunication.Text = Me.Buddylist_Communications.Text.Replace("...", "").Replace("&", "") & " - " & modApplication.Books.UniqueStringTo(objBuddy.PhonebookData)
          BuddyCommunication.Opacity = 99.99
          BuddyCommunication.Show()
          ' DoEvents lets the new window show before its TopMost is copied from the buddy window.
          Application.DoEvents()

          BuddyCommunication.TopMost = modApplication.BuddyWindow.TopMost

      End Select
    Catch
    End Try


  End Sub

  ''' <summary>
  ''' Delete sets up the same context state as a right-click but never assigns Position, so the
  ''' default point (0,0) is passed. It then opens the removal dialog with origin LIST and passes
  ''' the selected node as the group node, whether or not it is a group.
  ''' </summary>
  Private Sub BuddyTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BuddyTreeView.KeyDown
    Dim objBuddy As AllBuddies.strucBuddy
    Dim isagroup As Boolean
    Dim tvnode As TreeNode
    Dim Position As Point
    Try
      Select Case e.KeyCode
        Case Keys.Delete
          tvnode = Me.BuddyTreeView.SelectedNode
          If tvnode Is Nothing Then
            objBuddy = Nothing
            isagroup = False
          Else
            objBuddy = tvnode.Tag
            If tvnode.Level < 1 Then
              'its a group
              isagroup = True
            Else
              isagroup = False
            End If
          End If
          Me.BuddyTreeView.SelectedNode = tvnode
          Me.BuddyContextBuddy = objBuddy
          Me.BuddyTreeNode = tvnode
          Me.BuddyTreeviewFieldOpenContext(objBuddy, isagroup, Position, tvnode)

          ' Same rule as in the menu: the last remaining group cannot be deleted.
          If isagroup And Me.BuddyTreeView.Nodes.Count <= 1 Then
            MsgBox(modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1303))
            Exit Sub
          End If
          modApplication.BuddyRemoveWindow = New BuddyRemoveForm
          modApplication.BuddyRemoveWindow.comefrom = BuddyRemoveForm.enmuComeFrom.LIST
          modApplication.BuddyRemoveWindow.isagroup = isagroup
          modApplication.BuddyRemoveWindow.BuddyRemove = objBuddy
          modApplication.BuddyRemoveWindow.GroupTreeNode = tvnode

          modApplication.BuddyRemoveWindow.ShowDialog(modApplication.BuddyWindow)
      End Select
    Catch
    End Try
  End Sub

  Private Sub BuddyTreeView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BuddyTreeView.MouseClick
    If e.Button = Windows.Forms.MouseButtons.Right Then
      Me.BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.LIST
    End If
  End Sub

  ''' <summary>
  ''' Hit-tests the point, so clicking empty space gives a Nothing node and no buddy.
  ''' </summary>
  Private Sub BuddyTreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BuddyTreeView.MouseDown
    Dim objBuddy As AllBuddies.strucBuddy = Nothing
    Dim isagroup As Boolean, tvnode As TreeNode
    Dim hti As TreeViewHitTestInfo
    hti = Me.BuddyTreeView.HitTest(e.Location)
    tvnode = hti.Node

    ' Recorded for every mouse button, in screen coordinates; the windows opened from the menu use
    ' this point as their location.
    modApplication.Buddies.LastMouseClickPosition = Me.BuddyTreeView.PointToScreen(e.Location)

    Try
      If e.Button = Windows.Forms.MouseButtons.Right Then
        Me.BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.LIST
        If tvnode Is Nothing Then
          objBuddy = Nothing
          isagroup = False
        Else
          objBuddy = tvnode.Tag

          If tvnode.Level < 1 Then
            'its a group
            isagroup = True
          Else
            isagroup = False
          End If
        End If

        ' The clicked node becomes the selection and, together with its buddy, the shared context
        ' state the menu handler reads later.
        Me.BuddyTreeView.SelectedNode = tvnode
        Me.BuddyContextBuddy = objBuddy
        Me.BuddyTreeNode = tvnode
        Me.BuddyTreeviewFieldOpenContext(objBuddy, isagroup, modApplication.Buddies.LastMouseClickPosition, tvnode)
      End If
    Catch

    End Try
  End Sub

  Private Sub BuddyTreeView_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuddyTreeView.MouseEnter
    ' Entering the tree starts the help-text timer; leaving stops it and calls HelpCheck(False).
    modApplication.BuddyWindow.Timer_HelpText.Enabled = True
    modApplication.BuddyWindow.Timer_HelpText.Start()

    Try


    Catch

    End Try
  End Sub

  Private Sub BuddyTreeView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuddyTreeView.MouseLeave
    modApplication.BuddyWindow.Timer_HelpText.Stop()
    modApplication.BuddyWindow.HelpCheck(False)
  End Sub

  Private Sub BuddyTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles BuddyTreeView.NodeMouseClick


  End Sub


  Private Sub ToolStripSplitTextSearch_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitTextSearch.MouseLeave
    ' A blank or whitespace-only box gets the resource placeholder back in gray italic, and the
    ' search picture shows again unless the box still has focus.
    If Me.ToolStripSplitTextSearch.Text.Trim = "" Then
      Me.ToolStripSplitTextSearch.Text = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1020) '"Suchen..."
      Me.ToolStripSplitTextSearch.Font = MyFonts.FontNormalItalic
      Me.ToolStripSplitTextSearch.ForeColor = Color.Gray
    End If
    If Not Me.ToolStripSplitTextSearch.Focused Then
      Me.ToolStripSplitPictureSearch.Visible = True
    End If
  End Sub
End Class
