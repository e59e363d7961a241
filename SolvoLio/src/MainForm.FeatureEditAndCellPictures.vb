' Event handlers on the main form for the caller-info edit toolbar, the new-communication button,
' the agent-state buttons, the buddy integration menu, the phonebook context menu and the calendar
' and diversion pictures in the buddy cells. Most handlers read and write shared state in
' modApplication (gInfoPhoneData, PinvarTemp, SettingsBS, Books, Buddies) rather than form fields,
' and talk to the server by sending comma-separated text lines ending in a carriage return over
' oTCPConnection.SocketClient. The info-edit save path sends REQINFO, then REQCALLERINFO, closes
' the info view, waits, and sends GETTEXTINFO, all built from gInfoPhoneData, which is cleared
' only at the end. The three agent-state handlers resolve the PIN the same way and differ only in
' the mode number they pass to goTSAPI.SetAgentState. Most handlers wrap their work in empty
' Try/Catch blocks, so a failing step is skipped silently and the remaining steps still run.
Option Strict Off
Option Explicit On

Partial Public Class MainForm
	Inherits System.Windows.Forms.form
#Region "Delegates"



#End Region

#Region "Methods (1)"

    '''----------------------------------------------------------------------
    Private Sub FeatureEditToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles FeatureEditToolStrip.ItemClicked
        ' Filled only on the save path; it carries the same caller-info text to the local settings
        ' and to the REQCALLERINFO request.
        Dim ResponseCallerInfoString As String = ""
        Try
            ' Starts from the values chosen in the predefined-info controls; when the predefined
            ' check box is off, they are replaced below by type "8" with empty text.
            Dim info As strucInfoPredefined = Info_GetPredefinedInfoValues()
            '-----------------------------------------------------------------
            If Not Info_chkPredef.Checked Then
                info.strInfoTyp = "8"
                info.strDateTime_or_Text = ""
            End If


            ' Three Select blocks run one after another, so the order is: send data (save only),
            ' close the info view (save or close), then request fresh text (save only). The edit
            ' button leaves after the first block.
            Select Case e.ClickedItem.Name
                Case Me.FeatureEditButtonSaveClose.Name
                    Try
                        ' The invoke ID goes up before each REQINFO, so every request carries a
                        ' new number; a failed send is swallowed and the caller-info step still
                        ' runs.
                        modApplication.BSInvokeID += 1
                        modApplication.oTCPConnection.SocketClient.Send("REQINFO," & modApplication.strResponseKey & "," & modApplication.gInfoPhoneData.Number & "," & modApplication.gInfoPhoneData.Server & "," & modApplication.BSInvokeID & "," & info.strInfoTyp & "," & info.strDateTime_or_Text & ControlChars.Cr)
                    Catch
                    End Try
                    ResponseCallerInfoString = CallerInfoStringCreate(Me)
                    ' The caller-info text is also applied locally only when the edited phone is
                    ' this client's own device: the numbers must match exactly and the server
                    ' names match ignoring case.
                    If gInfoPhoneData.Number = gDevice.Device And gInfoPhoneData.Server.ToUpper = gDevice.TSAPIComputer.ToUpper Then
                        SettingsBS.strCallerInfo = ResponseCallerInfoString
                        Call OutOfOfficeSet(SettingsBS.strCallerInfo)
                    End If
                    Try
                        modApplication.oTCPConnection.SocketClient.Send("REQCALLERINFO," & modApplication.strResponseKey & "," & modApplication.gInfoPhoneData.Number & "," & modApplication.gInfoPhoneData.Server & "," & ResponseCallerInfoString & ControlChars.Cr)
                    Catch

                    End Try

                ' Close sends nothing here; it only takes part in the closing step below.
                Case Me.FeatureEditButtonClose.Name
                Case Me.FeatureEditButtonEdit.Name

                    ' The Tag works as an on/off flag that flips on every click and is handed to
                    ' InfoBS_EditShow as a Boolean; the save button is shown when editing turns on
                    ' and is not hidden again here.
                    Me.FeatureEditButtonEdit.Tag = Not Me.FeatureEditButtonEdit.Tag
                    InfoBS_EditShow(CType(Me.FeatureEditButtonEdit.Tag, Boolean))
                    If Me.FeatureEditButtonEdit.Tag = True Then
                        Me.FeatureEditButtonSaveClose.Visible = True
                    End If

                    ' Leaving here skips the close step and keeps gInfoPhoneData, so the same
                    ' record stays available while it is edited.
                    Exit Sub
            End Select
            Select Case e.ClickedItem.Name
                Case Me.FeatureEditButtonSaveClose.Name, Me.FeatureEditButtonClose.Name
                    Try
                        Try
                            ' If the info window is visible it is hidden; otherwise the ringing,
                            ' speaking or new communication tab is activated by clicking its
                            ' button.
                            If Not modApplication.InfoWindow Is Nothing AndAlso modApplication.InfoWindow.SmoothVisibility.isVisible = True Then
                                modApplication.InfoWindow.SmoothVisibility.ChangeVisibilty(modApplication.InfoWindow, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.DoNothing)
                            Else
                                modApplication.Communications.GetCommunicationTabRingOrSpeechOrNew().PerformButtonClick()
                            End If
                        Catch
                        End Try
                    Catch
                    End Try
            End Select
            Select Case e.ClickedItem.Name
                Case Me.FeatureEditButtonSaveClose.Name
                    clsGeneral.WaitEvents(1000)  'dont delete wait! ''''''''''
                    ' Built from gInfoPhoneData like the earlier requests, so it must be sent
                    ' before that shared record is cleared below.
                    modApplication.oTCPConnection.SocketClient.Send("GETTEXTINFO," & modApplication.strResponseKey & "," & modApplication.gInfoPhoneData.Number & "," & modApplication.gInfoPhoneData.Server & ControlChars.Cr)
            End Select


            ' Clearing the shared record ends the edit session; it is skipped whenever an
            ' exception jumps to the outer Catch or the edit button exits early.
            modApplication.gInfoPhoneData = Nothing

        Catch
        End Try

    End Sub
    '	'''----------------------------------------------------------------------
    Private Sub Info_chkPredef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Info_chkPredef.Click
        Try

            ' The date and time fields are shown only when predefined info is on and option 8 is
            ' not selected; every other combination hides them.
            If Info_chkPredef.Checked And Not Info_radPredef8.Checked Then
                Info_DateTimePicker1.Visible = True
                Info_lblDateTime.Visible = True
            Else
                Info_DateTimePicker1.Visible = False
                Info_lblDateTime.Visible = False
            End If
        Catch
        End Try

    End Sub

#Region "internals Communication (1)"
    '''----------------------------------------------------------------------
    Private Sub ToolStripSplitButtonCommunicationNew_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButtonCommunicationNew.ButtonClick
        ' Panels are switched while layout resumes; the second ResumeLayout(True) below then lays
        ' out the new visibility in one pass.
        PanelM1.ResumeLayout()
        Me.PanelCommunicationNew.Visible = True
        Me.PanelCommunicationNew.BringToFront()

        ' Every existing communication panel is hidden and its Tag set False, so only the
        ' new-communication panel stays visible; a failing panel is skipped without stopping the
        ' loop.
        For Each colComm As AllCommunications.clsCommunication In modApplication.Communications.colCommunications
            Try
                colComm.Panel.Visible = False
                colComm.Panel.Tag = False
            Catch
            End Try
        Next colComm
        ' The check and write buttons are enabled according to the state of the new communication,
        ' not the one shown before.
        ButtonEnabledCheck(modApplication.Communications.NewCommunication)
        ButtonEnabledWrite(modApplication.Communications.NewCommunication)
        modApplication.MainWindow.Select_MainPanel("COMMUNICATION")
        ' Records the clicked button as the last selected item, so the main window can track which
        ' item was chosen last.
        modApplication.MainWindow.Form_SetLastSelectedItem(sender)
        Try
            ' Receive labels on the video window are cleared; if that window is missing, the error
            ' is ignored.
            modApplication.VideoWindow.lblReceive.Text = ""
            modApplication.VideoWindow.lblSIPReceive.Text = ""
        Catch
        End Try


        PanelM1.ResumeLayout(True) ' darf nicht weggenommen werden!!!

        Try
            ' Focus goes to the recipient box, and the caret is scrolled into view so typing can
            ' start at once.
            Me.PhoneRichtTextTo.Focus()
            Me.PhoneRichtTextTo.ScrollToCaret()
        Catch
        End Try
    End Sub

#End Region


#Region "ACD (3)"


    Private Sub PhoneNewCombo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneNewCombo.Click
    End Sub
    ''' <summary>
    ''' Sends mode 1 when the button's tag reports Checked and mode 0 otherwise, together with the
    ''' ACD group string.
    ''' </summary>
    Private Sub PhoneControlToolStrip_Ready_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Ready.Click
        Dim PinvarTemp As String = ""
        Dim modeTemp As Integer
        Dim Toggle As strucButtonTag


        Try
            ' PIN lookup order: a PIN already held in modApplication.PinvarTemp is reused, then
            ' the trimmed PIN from settings, then the user is prompted; with PINs turned off the
            ' cached value is cleared.
            If modApplication.SettingsBS.ACDPinUsed Then
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.SettingsBS.ACDPinvar.Trim
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.ACDenterPIN("", arrRes(SettingsBS.resvar, 180) & " " & arrRes(SettingsBS.resvar, 185) & ":")
            Else
                modApplication.PinvarTemp = ""
            End If

            PinvarTemp = modApplication.PinvarTemp
            ' An empty PIN is sent as "***", so the server never gets an empty PIN field; the
            ' shared cache itself stays empty.
            If Len(modApplication.PinvarTemp) = 0 Then PinvarTemp = "***"

            ' Late binding reads the sender's Tag as a strucButtonTag; any other tag type raises
            ' an error that the Catch swallows, and no state is sent.
            Toggle = sender.tag

            If Toggle.Checked Then
                modeTemp = 1
            Else
                modeTemp = 0
            End If

            modApplication.goTSAPI.SetAgentState(modApplication.gDevice.Device, modeTemp, PinvarTemp, modApplication.ACDgetGroupString())

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other two agent-state buttons, this one sends a request only when its tag reports
    ''' Checked, and then always with mode 3.
    ''' </summary>
    Private Sub PhoneControlToolStrip_Clerical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Clerical.Click
        Dim PinvarTemp As String = ""
        Dim modeTemp As Integer
        Dim Toggle As strucButtonTag

        Try
            If modApplication.SettingsBS.ACDPinUsed Then
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.SettingsBS.ACDPinvar.Trim
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.ACDenterPIN("", arrRes(SettingsBS.resvar, 180) & " " & arrRes(SettingsBS.resvar, 185) & ":")
            Else
                modApplication.PinvarTemp = ""
            End If


            PinvarTemp = modApplication.PinvarTemp
            If Len(modApplication.PinvarTemp) = 0 Then PinvarTemp = "***"

            Toggle = sender.tag

            If Toggle.Checked Then
                modeTemp = 3
                ' Chr(1) is passed as the group argument in place of the ACD group string used by
                ' the Ready button.
                modApplication.goTSAPI.SetAgentState(modApplication.gDevice.Device, modeTemp, PinvarTemp, Chr(1))
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Checked sends mode 3 and unchecked sends mode 2, with Chr(1) as the group argument, after
    ''' the same PIN lookup as Ready.
    ''' </summary>
    Private Sub PhoneControlToolStrip_Pause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Pause.Click
        Dim PinvarTemp As String = ""
        Dim modeTemp As Integer
        Dim Toggle As strucButtonTag

        Try
            If modApplication.SettingsBS.ACDPinUsed Then
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.SettingsBS.ACDPinvar.Trim
                If modApplication.PinvarTemp.Length = 0 Then modApplication.PinvarTemp = modApplication.ACDenterPIN("", arrRes(SettingsBS.resvar, 180) & " " & arrRes(SettingsBS.resvar, 185) & ":")

            Else
                modApplication.PinvarTemp = ""
            End If


            PinvarTemp = modApplication.PinvarTemp
            If Len(modApplication.PinvarTemp) = 0 Then PinvarTemp = "***"

            Toggle = sender.tag

            If Toggle.Checked Then
                modeTemp = 3
            Else
                modeTemp = 2
            End If

            modApplication.goTSAPI.SetAgentState(modApplication.gDevice.Device, modeTemp, PinvarTemp, Chr(1))

        Catch
        End Try
    End Sub

#End Region


#Region "Buddy One (3)"


    Private Sub View_IntegrateBuddy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles View_IntegrateBuddy.Click
        ' Late binding reads the sender's name, so only a click from the View_IntegrateBuddy menu
        ' item does anything.
        Select Case sender.name
            Case View_IntegrateBuddy.Name ' menu

                If View_IntegrateBuddy.Checked Then ' menu

                    ' Turning integration on also marks the buddy list visible and external before
                    ' the buddy field is switched.
                    View_BuddyVisible.Checked = True
                    modApplication.SettingsBS.BLFvisiblevar = True
                    modApplication.SettingsBS.BLFexternvar = True
                    BuddyField_ExternIntern(True)

                Else
                    modApplication.SettingsBS.BLFexternvar = False
                    ' When the buddy list is docked (a style above 0), the dock style is reset to
                    ' 0 and redocked before the video and buddy fields are switched back.
                    If modApplication.SettingsBS.BLFDockStylevar > 0 Then
                        modApplication.SettingsBS.BLFDockStylevar = 0
                        modGUI.BuddyDock(0)
                    End If
                    VideoField_ExternIntern(True)
                    BuddyField_ExternIntern(False)

                End If

        End Select

    End Sub

#End Region


#Region "Context Menu Phonebook"


    Private Sub ContextMenuStripPhonebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStripPhonebook.MouseLeave
    End Sub
    ''' <summary>
    ''' Builds the phonebook context menu before it opens: it sets a base state, then changes items
    ''' by the selected book, by the book that owns the selected row, and by that row's e-mail,
    ''' number and attribute.
    ''' </summary>
    Public Sub ContextMenuStripPhonebook_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPhonebook.Opening
        Dim Phonebook As AllPhoneBooks.strucPhonebook = Nothing
        Dim PhonebookParent As AllPhoneBooks.strucPhonebook = Nothing
        Dim PhonebookData As AllPhoneBooks.strucPhonebookData = Nothing
        Dim ToolStripAll As New ArrayList
        Dim ModifierString As String = ""

        Try
            ' Menus opened from the fixed phonebook button show only the Properties item, and
            ' everything below is skipped.
            If modApplication.ToolStripComeFrom = ToolStripSplitButtonPhonebookFixed.Name Then
                For Each item As ToolStripItem In ContextMenuStripPhonebook.Items
                    If (CObj(item) Is Phonebook_Properties) Then
                        item.Visible = True
                    Else
                        item.Visible = False
                    End If
                Next item
                Exit Sub
            End If

            ' Base state: action items start disabled and Synchronize starts hidden; the later
            ' steps turn on only what applies.
            Phonebook_Email.Enabled = False
            Phonebook_Dial.Enabled = False
            Phonebook_SMS.Enabled = False
            Phonebook_CopyMove.Enabled = False
            Phonebook_DeleteEntry.Enabled = False
            Phonebook_Synchronize.Visible = False
            Phonebook_Synchronize.Enabled = False

            Try
                ' If there is no selected book or its grid cannot be read, the Catch disables edit
                ' and show; Phonebook then stays Nothing and the next Select Case hides Add.
                Phonebook = modApplication.Books.GetSelected
                If Phonebook.DataGrid.SelectedRows.Count > 0 Then
                    Phonebook_EditEntry.Enabled = True
                    Phonebook_ShowEntry.Enabled = True
                Else
                    Phonebook_EditEntry.Enabled = False
                    Phonebook_ShowEntry.Enabled = False
                End If
            Catch
                Phonebook_EditEntry.Enabled = False
                Phonebook_ShowEntry.Enabled = False
            End Try


            ' Add is shown only for books that come from an ini file.
            Select Case Phonebook.DataSource
                Case AllPhoneBooks.enumDataSource.Phonebook
                    Phonebook_AddEntry.Visible = False
                Case AllPhoneBooks.enumDataSource.IniFile
                    Phonebook_AddEntry.Visible = True
                Case Else
                    Phonebook_AddEntry.Visible = False
            End Select


            Phonebook_Label1.Visible = True
            Phonebook_Label1Separator.Visible = True
            Dim rowTemp As DataGridViewRow
            ' The owning book is found by the GUID stored in the selected row's Tag; with no
            ' selected row, PhonebookData and PhonebookParent stay Nothing.
            Try
                rowTemp = Phonebook.DataGrid.SelectedRows(0)
                PhonebookData = CType(rowTemp.Tag, AllPhoneBooks.strucPhonebookData)
                PhonebookParent = modApplication.Books.GetBookByGUID(PhonebookData.PhoneBookGUID)
            Catch
            End Try

            ' Without an owning book the selected book is used instead, and the label with its
            ' separator is hidden.
            If PhonebookParent Is Nothing Then

                PhonebookParent = Phonebook
                Phonebook_Label1Separator.Visible = False
                Phonebook_Label1.Visible = False

                PhonebookParent = Phonebook
            Else
                Phonebook_Label1.Text = PhonebookParent.Name

                Try
                    If Phonebook_Label1.Text.Length > 0 Then
                        Phonebook_Label1.Text = Phonebook_Label1.Text
                    End If
                Catch
                End Try
                Phonebook_Label1.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                Dim ToggleContextMenuStrip As New strucButtonTag
                ToggleContextMenuStrip.UseOtherBackGroundInContextMenu = True
                ToggleContextMenuStrip.MyObject = Nothing

                ' The label's tag is typed "LABEL" except in a result phonebook, where TagType
                ' stays empty.
                If Phonebook.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook Then
                    ToggleContextMenuStrip.TagType = ""
                Else
                    ToggleContextMenuStrip.TagType = "LABEL"
                End If
                Phonebook_Label1.ImageScaling = ToolStripItemImageScaling.SizeToFit
                Phonebook_Label1.Image = ImageListGeneral32.Images("BOOK")
                Phonebook_Label1.Tag = ToggleContextMenuStrip
                Phonebook_Label1.Font = modGUI.MyFonts.FontNormal
                Phonebook_Label1.Font = New Drawing.Font(Phonebook_Label1.Font, Drawing.FontStyle.Underline)
            End If

            Phonebook_CopyMove.Visible = True

            Try
                ' The owning book, not the selected one, sets the entry actions: ini books allow
                ' edit, delete and move; server, external and account-based sources allow only
                ' show and synchronize; a result phonebook hides edit, delete and move.
                Select Case PhonebookParent.DataSource
                    Case AllPhoneBooks.enumDataSource.IniFile
                        Phonebook_EditEntry.Visible = True

                        Phonebook_DeleteEntry.Visible = True
                        If PhonebookParent.DataGrid.SelectedRows.Count > 0 Then
                            Phonebook_DeleteEntry.Enabled = True
                        End If

                        Phonebook_Move.Visible = True
                        Phonebook_ShowEntry.Visible = False

                        Phonebook_Synchronize.Visible = True
                        Phonebook_Synchronize.Enabled = True


                    Case AllPhoneBooks.enumDataSource.SolroViaServer, AllPhoneBooks.enumDataSource.SolroViaServerBusinessFamily
                        Phonebook_EditEntry.Visible = False
                        Phonebook_DeleteEntry.Visible = False
                        Phonebook_Move.Visible = False
                        Phonebook_ShowEntry.Visible = True

                        Phonebook_Synchronize.Visible = True
                        ' For server books, Synchronize is enabled here only while connected to
                        ' the server; the queue check at the end of this method can still change
                        ' it.
                        If modApplication.ConnectInfo.BSServerconnected Then
                            Phonebook_Synchronize.Enabled = True
                        Else
                        End If

                    Case AllPhoneBooks.enumDataSource.ExchangeLDAP, _
                              AllPhoneBooks.enumDataSource.ExchangePST, _
                              AllPhoneBooks.enumDataSource.ExchangeInternet, _
                              AllPhoneBooks.enumDataSource.OutlookNative, _
                              AllPhoneBooks.enumDataSource.ACD, _
                              AllPhoneBooks.enumDataSource.GoogleContacts, _
                              AllPhoneBooks.enumDataSource.MSN, _
                              AllPhoneBooks.enumDataSource.iPhone, _
                              AllPhoneBooks.enumDataSource.GoogleTalk, _
                              AllPhoneBooks.enumDataSource.GoogleLatitude, _
                              AllPhoneBooks.enumDataSource.LinkedIn
                        Phonebook_EditEntry.Visible = False
                        Phonebook_DeleteEntry.Visible = False
                        Phonebook_Move.Visible = False
                        Phonebook_ShowEntry.Visible = True

                        Phonebook_Synchronize.Visible = True
                        Phonebook_Synchronize.Enabled = True


                    Case AllPhoneBooks.enumDataSource.ResultPhonebook

                        Phonebook_EditEntry.Visible = False
                        Phonebook_DeleteEntry.Visible = False
                        Phonebook_Move.Visible = False

                End Select

            Catch
            End Try
            ' Both the copy and move submenus are filled for the selected book; when the copy list
            ' ends up empty, the whole copy/move item is hidden.
            FillPhonebooksDropDownCopyMove(Phonebook_Copy, Phonebook)
            FillPhonebooksDropDownCopyMove(Phonebook_Move, Phonebook)

            If modApplication.MainWindow.Phonebook_Copy.DropDownItems.Count = 0 Then
                Phonebook_CopyMove.Visible = False
            End If


            Try
                ' With no row read, PhonebookData is Nothing and reading Email fails; the Catch
                ' then leaves e-mail, dial, SMS and copy/move disabled as set in the base state.
                If PhonebookData.Email.Length > 0 Then
                    Phonebook_Email.Visible = True
                    Phonebook_Email.Enabled = True
                    Phonebook_Email.Text = PhonebookData.Email
                Else
                    Phonebook_Email.Visible = False
                    Phonebook_Email.Enabled = False
                    Phonebook_Email.Text = ""
                End If


                ' Dial is always shown but is enabled only when the entry has a number.
                If PhonebookData.Number.Length > 0 Then
                    Phonebook_Dial.Visible = True
                    Phonebook_Dial.Enabled = True
                Else
                    Phonebook_Dial.Visible = True
                    Phonebook_Dial.Enabled = False
                End If

                ' Every attribute value ends with SMS visible and enabled.
                Select Case PhonebookData.Attribute
                    Case AllPhoneBooks.enumAttribute.Undefined, AllPhoneBooks.enumAttribute.Mobil
                        Phonebook_SMS.Visible = True
                        Phonebook_SMS.Enabled = True
                    Case Else
                        Phonebook_SMS.Visible = True
                        Phonebook_SMS.Enabled = True
                End Select
                Phonebook_CopyMove.Enabled = True

            Catch ex As Exception
            End Try
            Try
                ' Copy/move is disabled for a result phonebook even after the row data enabled it
                ' above.
                If modApplication.Books.GetSelected.DataSource = AllPhoneBooks.enumDataSource.ResultPhonebook Then
                    Phonebook_CopyMove.Enabled = False
                End If
            Catch

            End Try
            Try
                ' This last step sets Synchronize.Enabled for every source: it is enabled only
                ' when no phonebooks are waiting to be initialized, which overrides the
                ' server-connection check above.
                If modApplication.colPhonebooksToBeInitialize.Count = 0 Then
                    Phonebook_Synchronize.Enabled = True
                Else
                    Phonebook_Synchronize.Enabled = False
                End If
            Catch
            End Try

        Catch
        End Try

    End Sub

#End Region


#Region "COMMUNICATION + ACD"

#Region "Calendar (5)"

    Private Sub CellPicCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicCalendar.Click
        Try

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Index selects the buddy cell in CellPanelList; its Tag supplies the buddy that the shared
    ''' context fields point to, marked as coming from the field and not a group.
    ''' </summary>
    Private Sub CellPicCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles CellPicCalendar.MouseDown
        Try
            Dim pb As CustomPanelControl.CustomPanel = CellPanelList(Index)
            BuddyContextBuddy = pb.Tag
            BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.FIELD
            BuddyContextisagroup = False

            ' The click point is stored in screen coordinates, so a menu or window opened later
            ' can be placed at the mouse.
            modApplication.Buddies.LastMouseClickPosition = pb.PointToScreen(e.Location)

            Select Case e.Button


                ' A left click runs the Outlook calendar menu item for this buddy; a right click
                ' goes to the cell panel's own mouse-down handler.
                Case Windows.Forms.MouseButtons.Left
                    PerformItemClick(Buddylist_OLCalendar)
                    Exit Sub
                Case Windows.Forms.MouseButtons.Right
                    CellPanelList_MouseDown(CellPanelList, e, Index)
                    Exit Sub

            End Select

        Catch
        End Try
    End Sub
    Private Sub CellPicCalendar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicCalendar.MouseEnter

        ' Reuses the diversion hover handler to highlight the picture before the tooltip is
        ' prepared.
        CellPicDiversion_MouseEnter(sender, e, Index)
        Try
            Dim strTemp As String = ""
            Dim pb As CustomPanelControl.CustomPanel = CellPanelList(Index)
            Dim BuddyTemp As AllBuddies.strucBuddy = pb.Tag
            ' CalendarBusyStatus values 0 to 3 pick texts 1430 to 1433; any other value leaves the
            ' tooltip empty.
            Select Case BuddyTemp.CalendarBusyStatus
                Case 0
                    strTemp = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1430)
                Case 1
                    strTemp = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1431)
                Case 2
                    strTemp = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1432)
                Case 3
                    strTemp = modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1433)
            End Select
            Try
                ' On first use the buddy gets the main window's shared CalendarToolTipBase with no
                ' balloon and 200 ms delays, so these settings apply to every cell that uses that
                ' shared tooltip.
                If BuddyTemp.CalendarToolTip Is Nothing Then
                    BuddyTemp.CalendarToolTip = New System.Windows.Forms.ToolTip
                    BuddyTemp.CalendarToolTip = modApplication.MainWindow.CalendarToolTipBase
                    BuddyTemp.CalendarToolTip.IsBalloon = False
                    BuddyTemp.CalendarToolTip.InitialDelay = 200
                    BuddyTemp.CalendarToolTip.ReshowDelay = 200
                    BuddyTemp.CalendarToolTip.ShowAlways = True
                End If
                ' The status text, possibly empty, is attached to this cell's calendar picture,
                ' and ShowAlways is set again on each hover.
                BuddyTemp.CalendarToolTip.SetToolTip(modApplication.MainWindow.CellPicCalendar(Index), strTemp)
                BuddyTemp.CalendarToolTip.ShowAlways = True
            Catch
            End Try

        Catch ex As Exception
        End Try
    End Sub
    Private Sub CellPicCalendar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicCalendar.MouseLeave
        ' Removes the highlight through the diversion leave handler, which resets the background
        ' colour.
        CellPicDiversion_MouseLeave(sender, e, Index)
    End Sub

#End Region

#Region "Diversion (5)"

    Private Sub CellPicDiversion_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicDiversion.Click
        Try

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sets the same buddy context and click position as the calendar picture, so both pictures
    ''' give a later context menu the same data.
    ''' </summary>
    Private Sub CellPicDiversion_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByRef Index As Integer) Handles CellPicDiversion.MouseDown
        Try
            Dim pb As CustomPanelControl.CustomPanel = CellPanelList(Index)
            BuddyContextBuddy = pb.Tag
            BuddyContextcomefrom = BuddyRemoveForm.enmuComeFrom.FIELD
            BuddyContextisagroup = False

            modApplication.Buddies.LastMouseClickPosition = pb.PointToScreen(e.Location)
            Select Case e.Button


                Case Windows.Forms.MouseButtons.Left
                    ' A left click does nothing further for SIP or TSAPI_SIP with SIP diversion
                    ' enabled; for other setups the Select also ends here with no action.
                    If (protocolvar = enumProtocol.TSAPI_SIP Or protocolvar = enumProtocol.SIP) And SettingsBS.SIPDiversion Then
                        Exit Sub
                    End If
                Case Windows.Forms.MouseButtons.Right
                    ' A right click is forwarded to the cell panel's mouse-down handler with the
                    ' same Index, which handles the context menu for the cell.
                    CellPanelList_MouseDown(CellPanelList, e, Index)


            End Select


        Catch
        End Try
    End Sub
    Private Sub CellPicDiversion_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicDiversion.MouseEnter
        ' The highlight colour is set through late binding on the sender, so any picture control
        ' with a backcolor can share this handler.
        sender.backcolor = modGUI.GUIColor1
    End Sub
    Private Sub CellPicDiversion_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicDiversion.MouseLeave
        ' Transparent lets the cell background show through again once the pointer leaves.
        sender.backcolor = Color.Transparent
    End Sub
#End Region

#Region "Info"
    Private Sub CellPicInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPicInfo.Click


    End Sub
#End Region
#End Region
#End Region

End Class
