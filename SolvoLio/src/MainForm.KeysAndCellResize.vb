' Drives the buddy-list context menu, the form's keyboard shortcuts and the grid layout of buddy
' cells, plus a shared helper that copies a control's on-screen pixels into a bitmap.
' BuddyTreeviewFieldOpenContext rebuilds ContextMenuStripBuddylist on every call. It disables
' nearly everything, re-enables items for the buddy, its calls and server features, and stores the
' buddy and group flag. CellsInPanel_Resize walks the grid with one running index into
' CellPanelList and its parallel icon lists, and writes CellListIndex back to each buddy. The menu
' reads that index to decide whether the popup option is offered.
Imports System.Web

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Imports System.Net.NetworkInformation

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' open the buddylist context menu and sets the enabled of the items contained in it
    ''' </summary>
    Public Sub BuddyTreeviewFieldOpenContext(ByVal Buddy As AllBuddies.strucBuddy, ByVal isGroupNode As Boolean, ByVal MouseScreenLocation As System.Drawing.Point, _
                                        Optional ByVal BuddyNode As Windows.Forms.TreeNode = Nothing)
        Try
            ' The same strip is reused, so clearing it removes entries from the previous opening,
            ' including the designer items that are re-added further down.
            Me.ContextMenuStripBuddylist.Items.Clear()

            Try
                ' So in LogOn Text is
                ' LogOn: Agent_Named_1 / Agent_Named_2

                If Buddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Queue Then
                    Dim tsmiLoggedOnHeader As Windows.Forms.ToolStripMenuItem = New Windows.Forms.ToolStripMenuItem
                    tsmiLoggedOnHeader.Text = arrRes(SettingsBS.resvar, 1535) & ":"
                    ' Fallback for a missing resource text: an empty resource leaves just ":",
                    ' which has length 1, so the English label is used.
                    If tsmiLoggedOnHeader.Text.Length < 3 Then tsmiLoggedOnHeader.Text = "Logged On:"

                    Dim btLoggedOnHeader As strucButtonTag = New strucButtonTag
                    btLoggedOnHeader.UseOtherBackGroundInContextMenu = True
                    ' The LABEL tag is what lets the enabling loop below keep this header enabled
                    ' while the other items are disabled.
                    btLoggedOnHeader.TagType = "LABEL"

                    tsmiLoggedOnHeader.Tag = btLoggedOnHeader
                    Me.ContextMenuStripBuddylist.Items.Add(tsmiLoggedOnHeader)

                    Dim Phonedata As New AllPhoneBooks.strucPhonebook
                    Dim jt As New clsJournalTag
                    ' A negative result means the number is not found as an ACD group; the section
                    ' then keeps only its header.
                    Dim numOpenQueue As Integer = ACDgetGroupFromNumber(Buddy.PhonebookData.Number)

                    If numOpenQueue > -1 Then
                        ' The log-on entry is split on "/" and element 0, the text before the
                        ' first slash, is skipped. For example, "X/2001/2002" yields the devices
                        ' 2001 and 2002.
                        Dim arr() As String = Split(garrACDgroupLogOn(numOpenQueue), "/")
                        Dim listp As Integer
                        Dim ul As Boolean = False
                        Dim intLastIndex As Integer = UBound(arr)

                        For listp = 1 To intLastIndex
                            ' Each device has its own Try, so a failed lookup drops only that
                            ' device and the loop goes on.
                            Try
                                jt = New clsJournalTag

                                ' A positive result means a phonebook match, and the entry at
                                ' index 1 is shown. Otherwise a bare record carrying only the
                                ' number is built.
                                If Books._SearchDevice(arr(listp), SettingsBS.servernamevar, Phonedata) > 0 Then
                                    jt.PhoneData = Phonedata.Data(1)
                                Else
                                    jt.PhoneData = New AllPhoneBooks.strucPhonebookData
                                    jt.PhoneData.Number = arr(listp)
                                End If
                                ' Entries that end up with an empty number are skipped and do not
                                ' set ul.
                                If jt.PhoneData.Number.Length > 0 Then
                                    AddDevicesToContextMenu(jt, Me.ContextMenuStripBuddylist)
                                    ul = True
                                End If

                            Catch
                            End Try
                        Next listp
                        ' With no device added, the header is hidden rather than removed.
                        ' Otherwise a separator divides the devices from the standard items.
                        If Not ul Then
                            tsmiLoggedOnHeader.Visible = False
                        Else
                            Me.ContextMenuStripBuddylist.Items.Add(New Windows.Forms.ToolStripSeparator)
                        End If
                    End If
                End If

            Catch ex As Exception
            End Try

            Try
                ' Re-adds the designer-created items in a fixed order after any queue section.
                Me.ContextMenuStripBuddylist.Items.AddRange(New Windows.Forms.ToolStripItem() {Me.Buddylist_BuddyLabel, Me.Buddylist_BuddyLabelSeparator, _
                                              Me.Buddylist_Dial, _
                                              Me.Buddylist_SMSTo, _
                                              Me.Buddylist_Pickup, Me.Buddylist_DeflectFrom, Me.Buddylist_DeflectTo, _
                                              New Windows.Forms.ToolStripSeparator, _
                                              Me.Buddylist_Communications, _
                                              Me.Buddylist_Diversion, _
                                              Me.Buddylist_Info, _
                                              New Windows.Forms.ToolStripSeparator, _
                                              Me.Buddylist_Email, _
                                              Me.Buddylist_OLCalendar, _
                                              Me.Buddylist_OLContact, _
                                              New Windows.Forms.ToolStripSeparator, _
                                              Me.Buddylist_PopUp, Me.Buddylist_AddGroup, Me.Buddylist_RenameGroup, Me.Buddylist_DeleteEntry, _
                                              New Windows.Forms.ToolStripSeparator, _
                                              Me.Buddylist_EditEntry})
            Catch
            End Try

            ' Baseline: separators are enabled and every other item is disabled, and the Select
            ' Case below enables only what applies. An item whose Tag is not a strucButtonTag
            ' makes CType throw, and the Catch leaves it disabled. Only LABEL-tagged items are
            ' re-enabled here.
            For Each Item As Windows.Forms.ToolStripItem In Me.ContextMenuStripBuddylist.Items
                If Item.GetType.Name = "ToolStripSeparator" Then
                    Item.Enabled = True
                Else
                    Item.Enabled = False
                End If
                Try
                    Dim btag As strucButtonTag = Nothing
                    btag = CType(Item.Tag, strucButtonTag)

                    If Not btag Is Nothing And btag.TagType = "LABEL" Then
                        Item.Enabled = True
                    End If
                Catch
                End Try
            Next
            ' Clears the italic "mixed" marker that a previous group opening may have set.
            Buddylist_PopUp.Font = New System.Drawing.Font(Buddylist_PopUp.Font, System.Drawing.FontStyle.Regular)
            Me.Buddylist_RenameGroup.Visible = False

            ' There are three cases: no buddy and no group node, which only allows adding a group;
            ' a group node; or a single buddy.
            Select Case True
                Case Buddy Is Nothing And Not isGroupNode
                    BuddyContextisagroup = False
                    Me.Buddylist_AddGroup.Enabled = True

                Case Else
                    Me.Buddylist_SMSTo.Enabled = True
                    If isGroupNode Then
                        BuddyContextisagroup = True
                        Me.Buddylist_DeleteEntry.Enabled = True
                        Me.Buddylist_AddGroup.Enabled = True
                        Me.Buddylist_RenameGroup.Enabled = True
                        Me.Buddylist_RenameGroup.Visible = True

                        Try
                            Me.Buddylist_PopUp.Enabled = True
                            Dim intPopupOnCount As Integer
                            Dim intPopupOffCount As Integer
                            ' Popup is shown as a tri-state by counting the child nodes with popup
                            ' on and off. For example, with 3 children, 2 on and 1 off, neither
                            ' count equals 3, so Checked keeps its earlier value and the text
                            ' turns italic. An empty group has both counts equal to 0, which is
                            ' the Count, and so ends unchecked.
                            For Each Nodex As Windows.Forms.TreeNode In BuddyNode.Nodes
                                If Nodex.Tag.popup = True Then intPopupOnCount += 1
                                If Nodex.Tag.popup = False Then intPopupOffCount += 1
                            Next
                            If intPopupOnCount = BuddyNode.Nodes.Count Then
                                Me.Buddylist_PopUp.Checked = True
                            End If
                            If intPopupOffCount = BuddyNode.Nodes.Count Then
                                Me.Buddylist_PopUp.Checked = False
                            End If
                            If Not intPopupOnCount = BuddyNode.Nodes.Count And Not intPopupOffCount = BuddyNode.Nodes.Count Then
                                Me.Buddylist_PopUp.Font = New System.Drawing.Font(Buddylist_PopUp.Font, System.Drawing.FontStyle.Italic)
                            End If
                        Catch
                        End Try
                        ' A group with calls enables the communications, pickup and deflect-from
                        ' items. Pickup and deflect-from can still be disabled further down when
                        ' no call is alerting.
                        If Buddy.colCommunications.Count > 0 Then
                            Me.Buddylist_Communications.Visible = True
                            Me.Buddylist_Communications.Enabled = True
                            Me.Buddylist_Pickup.Enabled = True
                            Me.Buddylist_DeflectFrom.Enabled = True
                        End If

                    ElseIf Not Buddy Is Nothing And Not isGroupNode Then
                        BuddyContextisagroup = False

                        ' The popup toggle is enabled only when the buddy occupies a grid cell;
                        ' CellsInPanel_Resize assigns CellListIndex from 0 upward.
                        Me.Buddylist_PopUp.Checked = Buddy.Popup
                        If Buddy.CellListIndex >= 0 Then Me.Buddylist_PopUp.Enabled = True
                        Me.Buddylist_Info.Enabled = True
                        Me.Buddylist_DeleteEntry.Enabled = True
                        Me.Buddylist_Diversion.Enabled = True
                        Me.Buddylist_OLCalendar.Enabled = True
                        Me.Buddylist_Dial.Enabled = True
                        Me.Buddylist_Pickup.Enabled = True
                        Me.Buddylist_DeflectFrom.Enabled = True
                        Me.Buddylist_DeflectTo.Enabled = True
                        Me.Buddylist_EditEntry.Enabled = True
                        Me.Buddylist_AddGroup.Enabled = True
                        ' The e-mail item shows the address itself as its text and is hidden when
                        ' the buddy has none.
                        If Buddy.PhonebookData.Email.Length > 0 Then
                            Me.Buddylist_Email.Enabled = True
                            Me.Buddylist_Email.Text = Buddy.PhonebookData.Email
                            Me.Buddylist_Email.Visible = True
                        Else
                            Me.Buddylist_Email.Visible = False
                        End If

                        ' The contact item is offered only for buddies from MAPI or
                        ' OpenLooksContacts phonebooks. If no book is found for the GUID, the item
                        ' is left as it was.
                        Dim checkbook As AllPhoneBooks.strucPhonebook = Books.GetBookByGUID(Buddy.PhonebookData.PhoneBookGUID)

                        If Not checkbook Is Nothing Then
                            Select Case checkbook.DataSource
                                Case AllPhoneBooks.enumDataSource.MAPI, AllPhoneBooks.enumDataSource.OpenLooksContacts
                                    Me.Buddylist_OLContact.Enabled = True
                                    Me.Buddylist_OLContact.Visible = True
                                Case Else
                                    Me.Buddylist_OLContact.Visible = False
                            End Select
                        End If
                    End If
            End Select

            ' Icons mark which of diversion, info and calendar are set for this buddy. Assigning
            ' Nothing clears an icon left over from a previous buddy.
            If Buddy.DiversionSet Then
                Me.Buddylist_Diversion.Image = ImageListGeneral16.Images("DIVERSION")
            Else
                Me.Buddylist_Diversion.Image = Nothing
            End If
            If Buddy.InfoSet Then
                Me.Buddylist_Info.Image = ImageListGeneral16.Images("INFO")
            Else
                Me.Buddylist_Info.Image = Nothing
            End If
            If Buddy.CalendarSet Then
                Me.Buddylist_OLCalendar.Image = ImageListGeneral16.Images("CALENDAR")
            Else
                Me.Buddylist_OLCalendar.Image = Nothing
            End If
            ' Resets the pickup and deflect-from captions to their base text, so a caller appended
            ' for another buddy does not remain.
            Me.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071)
            Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17)
            Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17)
            If Buddy.colCommunications.Count > 0 Then
                Me.Buddylist_Communications.Visible = True
                Me.Buddylist_Communications.Enabled = True

                ' With showpickupnamevar set, the caller of each alerting call is resolved through
                ' the phonebook once and cached in CTI_Caller_PhonebookItem; later openings read
                ' the cache. When several calls are alerting, the last one processed sets the
                ' captions.
                If SettingsBS.showpickupnamevar Then
                    Dim Comm As AllCommunications.clsCommunication
                    For Each comm In Buddy.colCommunications
                        If comm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                            If comm.CallData.CTI_Caller_PhonebookItem Is Nothing Then
                                Dim callerdat As AllPhoneBooks.strucPhonebook
                                Dim sd As AllPhoneBooks.strucPhonebookData

                                ' On a match the entry at index 1 is used. With no match, a record
                                ' holding only the caller number is built, so the cache at the end
                                ' of this block is filled either way.
                                Books._Search(comm.CallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, callerdat, "", False)
                                If Not callerdat Is Nothing Then
                                    Try
                                        sd = callerdat.Data(1)
                                    Catch
                                    End Try
                                    Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17) & "  " & Books.UniqueStringTo(sd)
                                    Me.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071) & "  " & Books.UniqueStringTo(sd)
                                Else
                                    sd = New AllPhoneBooks.strucPhonebookData
                                    sd.Number = comm.CallData.CTI_Caller
                                    Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17) & "  " & sd.Number
                                    Me.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071) & "  " & sd.Number
                                End If
                                comm.CallData.CTI_Caller_PhonebookItem = sd

                            Else
                                ' A cached entry shows as "name (number)", for example "<pickup
                                ' text>  <name> (2001)", or as the number alone when the name is
                                ' empty.
                                If comm.CallData.CTI_Caller_PhonebookItem.Name.Length > 0 Then
                                    Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17) & "  " & _
                                                    comm.CallData.CTI_Caller_PhonebookItem.Name & " (" & comm.CallData.CTI_Caller_PhonebookItem.Number & ")"
                                    Me.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071) & "  " & _
                                                    comm.CallData.CTI_Caller_PhonebookItem.Name & " (" & comm.CallData.CTI_Caller_PhonebookItem.Number & ")"

                                Else
                                    Me.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17) & "  " & comm.CallData.CTI_Caller_PhonebookItem.Number
                                    Me.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071) & "  " & comm.CallData.CTI_Caller_PhonebookItem.Number
                                End If

                            End If
                        End If
                    Next
                End If

            End If

            Try
                Me.Buddylist_DeflectTo.Text = arrRes(SettingsBS.resvar, 1070) & "  " & Books.UniqueStringTo(Buddy.PhonebookData)
                ' Deflect-to needs a selected communication of type LINE, PARKPAGE or RECORDER in
                ' the Connected or disconnected state. Any other case, or no selection, leaves
                ' cdeflect False.
                Dim cc As AllCommunications.clsCommunication = Communications.GetSelected
                Dim cdeflect As Boolean

                If Not cc Is Nothing Then
                    Select Case cc.CommTyp
                        Case AllCommunications.enumCommTyp.LINE, AllCommunications.enumCommTyp.PARKPAGE, AllCommunications.enumCommTyp.RECORDER
                            Select Case cc.CallData.ConnectionState
                                Case AllCommunications.enumConnectionState.Connected, AllCommunications.enumConnectionState.disconnected
                                    cdeflect = True
                            End Select
                    End Select
                End If

                ' Deflect-to stays enabled only if it was enabled above, which happens in the
                ' single-buddy case, and cdeflect holds.
                If Not cdeflect Or Not Me.Buddylist_DeflectTo.Enabled Then _
                Me.Buddylist_DeflectTo.Enabled = False
            Catch
            End Try
            ' Pickup and deflect-from are forced off unless the buddy has at least one alerting
            ' call, whatever the cases above set. An exception during the scan also leaves them
            ' off.
            Dim blnHasAlertingCall As Boolean

            Try
                For Each Comm As AllCommunications.clsCommunication In Buddy.colCommunications
                    If Comm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                        blnHasAlertingCall = True
                        Exit For
                    End If
                Next
            Catch
            End Try
            If Not blnHasAlertingCall Then
                Me.Buddylist_Pickup.Enabled = False
                Me.Buddylist_DeflectFrom.Enabled = False

            End If


            Try
                Dim tt As AllPhoneBooks.enumAttribute = Buddy.PhonebookData.Attribute
                ' Queue entries never get pickup, even when a call is alerting.
                If tt = AllPhoneBooks.enumAttribute.Queue Then
                    Me.Buddylist_Pickup.Enabled = False
                End If
            Catch
            End Try

            Try
                Select Case Buddy.PhonebookData.Attribute
                    ' Agents and supervisors always show the communications item.
                    Case AllPhoneBooks.enumAttribute.Agent, AllPhoneBooks.enumAttribute.Supervisor
                        Me.Buddylist_Communications.Visible = True
                        Me.Buddylist_Communications.Enabled = True
                End Select

            Catch
            End Try

            ' This is the final rule for communications: the item stays enabled only while
            ' showpickupnamevar is set.
            If Me.Buddylist_Communications.Enabled Then Me.Buddylist_Communications.Enabled = SettingsBS.showpickupnamevar


            BuddyContextBuddy = Buddy
        Catch
        End Try
        Try

            ' An unresolved buddy gets a red warning label at the top of the menu, with text from
            ' resource 1314. A resolved one hides the label and its separator.
            If Not Buddy.isResolved Then
                Buddylist_BuddyLabel.Text = arrRes(SettingsBS.resvar, 1314)
                Buddylist_BuddyLabel.Enabled = True
                Buddylist_BuddyLabel.ForeColor = Drawing.Color.Red
                Buddylist_BuddyLabel.Visible = True
                Buddylist_BuddyLabelSeparator.Visible = True
            Else
                Buddylist_BuddyLabel.Visible = False
                Buddylist_BuddyLabelSeparator.Visible = False
            End If
        Catch
        End Try

        ' Hidden regardless of the enabled states set in the cases above.
        Buddylist_AddGroup.Visible = False
        ' Diversion availability follows the server's feature support and overrides the case logic
        ' above.
        Me.Buddylist_Diversion.Enabled = gFeatureDataSupportedByServer.Diversion

        Try
            ' A Point compared with Nothing means (0,0). Passing Nothing or the origin therefore
            ' updates the menu state and the stored buddy without showing the menu.
            If Not MouseScreenLocation = Nothing Then
                Me.ContextMenuStripBuddylist.Show(MouseScreenLocation)
            End If

        Catch
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Copies a control's on-screen pixels into a new bitmap. GraphObject is late bound and must
    ''' offer CreateGraphics and ClientRectangle. The bitmap is width by height and compatible with
    ''' the control's graphics. The copy starts at (left, top) in the control, is sized from
    ''' ClientRectangle and lands at the bitmap's origin. Any failure returns Nothing.
    ''' </summary>
    Public Shared Function getBitmap(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal GraphObject As Object) As System.Drawing.Bitmap
        Dim g2 As System.Drawing.Graphics = Nothing
        Dim g1 As System.Drawing.Graphics = Nothing
        Dim bm As System.Drawing.Bitmap

        Dim dest2 As IntPtr
        Dim src2 As IntPtr

        Try
            g2 = GraphObject.CreateGraphics()

            bm = New System.Drawing.Bitmap(width, height, g2)

            g1 = System.Drawing.Graphics.FromImage(bm)

            ' dest2 is the control's device context and src2 is the bitmap's. BitBlt writes into
            ' its first handle, so the copy runs from the control to the bitmap.
            dest2 = g2.GetHdc()
            src2 = g1.GetHdc()

            Try
                BitBlt(src2, 0, 0, GraphObject.ClientRectangle.Width, GraphObject.ClientRectangle.Height, dest2, left, top, &HCC0020)

                Return bm
            Catch

                Return Nothing
            End Try
        Catch
            Return Nothing
        Finally
            ' Device contexts are released before their Graphics are disposed. This block runs
            ' before bm reaches the caller, so the bitmap's context is handed back first.
            If src2 <> IntPtr.Zero Then g1.ReleaseHdc(src2)
            If dest2 <> IntPtr.Zero Then g2.ReleaseHdc(dest2)
            If Not g1 Is Nothing Then g1.Dispose()
            If Not g2 Is Nothing Then g2.Dispose()
        End Try

    End Function

    Private Sub MainForm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Repaints the whole form when it regains focus.
        Me.Invalidate()
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try


            ' Shift or Alt with A asks the first TSAPI entry for a snapshot of the configured
            ' device. Other keys with these modifiers do nothing here, apart from Alt+F9 below.
            If e.Shift Or e.Alt Then
                Select Case e.KeyCode
                    Case Keys.A
                        Dim tt As clsTSAPI = CType(TSAPIs(1), clsTSAPI)
                        tt.SnapshotDevice(SettingsBS.devicevar)
                End Select

            Else
                Select Case e.KeyCode
                    ' Escape closes whichever edit panels are open, each through its own close
                    ' button, so that button's click handling runs.
                    Case Keys.Escape
                        If Me.PhonebookPanel2Edit.Visible Then PerformItemClick(Me.PhonebookEditButtonClose)
                        If Me.FeatureDiversionPanel.Visible Then PerformItemClick(Me.FeatureDiversionEditButtonClose)
                        If Me.FeatureInfoPanel.Visible Then PerformItemClick(Me.FeatureEditButtonClose)
                    Case Keys.Delete
                        If Me.PhonebookPanel2Edit.Visible Then
                            If UserDataEdit.txtName.SelectionLength > 0 Or UserDataEdit.cboPhone.SelectionLength > 0 Or UserDataEdit.cboServer.SelectionLength > 0 Or _
                               UserDataEdit.txtEmail.SelectionLength > 0 Then
                            Else
                            End If
                        End If

                    ' F2 performs Up and then also the SMS or UM send button, whichever is
                    ' visible.
                    Case Keys.F2
                        PerformItemClick(Me.PhoneControlToolStrip_Up)
                        If Me.PhoneControlToolStrip_SendSMS.Visible Then
                            PerformItemClick(Me.PhoneControlToolStrip_SendSMS)

                        End If
                        If Me.PhoneControlToolStrip_SendUM.Visible Then PerformItemClick(Me.PhoneControlToolStrip_SendUM)

                    Case Keys.F3
                        PerformItemClick(Me.PhoneControlToolStrip_Down)

                    Case Keys.F5
                        PerformItemClick(Me.PhoneControlToolStrip_Transfer)

                    Case Keys.F6
                        PerformItemClick(Me.Help_Trace)
                    Case Keys.F7
                        ' F7 to F10 trigger the fixed split buttons; F11 and F12 toggle the DTMF
                        ' keyboard and the buddy field, the latter to the opposite of its menu
                        ' check.
                        Me.ToolStripSplitButtonCommunicationFixed.PerformButtonClick()

                    Case Keys.F8
                        Me.ToolStripSplitButtonJournalFixed.PerformButtonClick()

                    Case Keys.F9
                        Me.ToolStripSplitButtonPhonebookFixed.PerformButtonClick()
                    Case Keys.F10
                        Me.ToolStripSplitButtonFeatureFixed.PerformButtonClick()
                    Case Keys.F11
                        Me.DTMFKeyboardOpenClose(False)
                    Case Keys.F12
                        Me.BuddyField_Visible(Not Me.View_BuddyVisible.Checked)

                End Select
            End If

            ' Checked outside the modifier branch: Alt+F9 opens FeatureForm modally. With Alt
            ' held, the F9 case above is never reached.
            If e.Alt And e.KeyCode = Keys.F9 Then
                FeatureForm.ShowDialog()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the buddy cells as a maxrow by maxcol grid filling BuddyWindow.Panel2 and places
    ''' each cell's icons. Cells are taken in row-major order, and all the Cell* lists must share
    ''' the same indexing as CellPanelList.
    ''' </summary>
    Public Sub CellsInPanel_Resize()
        ' Keeps its value across calls and counts them for the debug output.
        Static rcount As Integer

        Dim row As Integer
        Dim col As Integer
        Dim bcell As AllBuddies.strucBuddy

        Dim dackpanel As New PictureBox
        Dim paintpanel As New PictureBox
        Dim ci As New PictureBox
        Dim cipic As New PictureBox

        Dim CellHeight As Integer
        Dim CellWidth As Integer

        Try
            If CellPanelList.IsEmpty Then Exit Sub

            ' The "/" yields a Double that is rounded to Integer. A Panel2 500 wide with maxcol 3
            ' gives 166.67, so 167; one 300 high with maxrow 4 gives 75.
            CellHeight = (BuddyWindow.Panel2.Height / SettingsBS.maxrow)
            CellWidth = (BuddyWindow.Panel2.Width / SettingsBS.maxcol)
            rcount += 1
            Debug.WriteLine("Buddy Cell Resize Start")
            Debug.WriteLine(rcount)

            Dim cellCount As Integer
            Dim actCellIndex As Integer
            Dim xWidth As Integer
            Dim xHeight As Integer
            Dim workingCellList As CustomPanelControl.CustomPanel
            Dim workingCellIcon As PictureBox

            For row = 1 To SettingsBS.maxrow
                For col = 1 To SettingsBS.maxcol

                    Try
                        ' The index is row-major: with maxcol 3, row 2 column 1 is the fourth
                        ' cell, index 3.
                        cellCount += 1
                        actCellIndex = cellCount - 1
                        workingCellList = CellPanelList(actCellIndex)
                        workingCellIcon = CellPicCallState(actCellIndex)

                        workingCellList.SuspendLayout()

                        workingCellList.Size = New System.Drawing.Size(CellWidth, CellHeight)
                        ' xHeight carries the horizontal offset and xWidth the vertical one. With
                        ' the sizes above, index 3 sits at (0, 75).
                        workingCellList.Location = New System.Drawing.Point(xHeight, xWidth)


                        CellPicCallState(actCellIndex).Location = New System.Drawing.Point(-1, 1)

                        cipic = CellPicDiversion(actCellIndex)

                        ' The diversion, info, calendar and ACD icons share one bottom line: the
                        ' cell height minus the height of the diversion icon.
                        cipic.Top = workingCellList.Height - CellPicDiversion(actCellIndex).Height
                        CellPicInfo(actCellIndex).Top = cipic.Top
                        CellPicCalendar(actCellIndex).Top = cipic.Top
                        CellCheckACD(actCellIndex).Top = cipic.Top
                        ' The logged-on icon sits 6 pixels past the bottom edge. In the last cell
                        ' its right side ends 9 pixels inside the cell; elsewhere it extends 5
                        ' pixels beyond.
                        If row = SettingsBS.maxrow And col = SettingsBS.maxcol Then
                            CellPicLogged(actCellIndex).Top = workingCellList.Height - CellPicLogged(actCellIndex).Height + 6
                            CellPicLogged(actCellIndex).Left = workingCellList.Width - CellPicLogged(actCellIndex).Width - 9
                        Else
                            CellPicLogged(actCellIndex).Top = workingCellList.Height - CellPicLogged(actCellIndex).Height + 6
                            CellPicLogged(actCellIndex).Left = workingCellList.Width - CellPicLogged(actCellIndex).Width + 5
                        End If

                        workingCellList.Repaint()

                        Try
                            ' strucBuddy is a reference type, as the Is Nothing checks show, so
                            ' these writes update the buddy held in the cell's Tag. A cell without
                            ' a buddy throws here, and its position is not recorded.
                            bcell = CellPanelList(actCellIndex).Tag()
                            bcell.Column = col
                            bcell.Row = row
                            bcell.CellListIndex = actCellIndex
                        Catch
                        End Try

                        ' Advances one column. After each row this offset returns to 0 and the
                        ' vertical offset grows by one cell height.
                        xHeight += CellWidth
                        CellPanelList(actCellIndex).ResumeLayout()
                    Catch
                    End Try

                Next
                xWidth += CellHeight

                xHeight = 0
            Next
        Catch
        End Try
        Debug.WriteLine("Buddy Cell Resize End")
    End Sub

End Class
