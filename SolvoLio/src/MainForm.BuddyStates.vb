' Updates the on-screen state of a buddy whenever a telephony event arrives for a device.
' Make_Buddy_States first passes the event to Make_Buddy_States_Special for the own device and for
' matching special accounts, then finds the buddy bound to the device and edits its list of
' communications. From that list and the event state it drives the popup windows kept in
' colBuddyPopUpWindows, the dock bar, the cell panel colours, and the diversion and info
' indicators with their tooltips. Forward and info events carry their details in ParamObject as a
' buddy structure, and the buddy is written back through Buddies.ReplaceBuddy only after all of
' these edits, before the tree view and cell panel are redrawn.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "General"
#End Region

    ''' <summary>
    ''' Runs once for each incoming telephony event on one device: CurComm holds the new connection
    ''' state and call data, oDevice names the device and its server, and ParamObject must hold a
    ''' strucBuddy for the forward and info states. Every step wrapped in an empty Catch fails
    ''' silently, and the method then carries on with the next step.
    ''' </summary>
    Public Sub Make_Buddy_States(ByRef CurComm As AllCommunications.clsCommunication, ByRef oDevice As clsStrucDevice, Optional ByVal ParamObject As Object = Nothing)


        Dim oBuddy As AllBuddies.strucBuddy
        Dim oGraphicsData As AllBuddies.strucBuddyGraphicsData 'saves information about telephony state specific graphics
        Dim oCurComm As AllCommunications.clsCommunication
        Dim oBuddyFound As AllBuddies.strucBuddy
        Dim blnTaxationChecked As Boolean
        Dim oPhonebook As AllPhoneBooks.strucPhonebook = Nothing
        Dim oNodeBuddy As TreeNode = Nothing
        Dim oBuddyPhonebook As AllPhoneBooks.strucPhonebook = Nothing
        Dim oDataphonebook As AllPhoneBooks.strucPhonebookData
        Dim strToolTip As String = ""
        Dim blnAlreadyDone As Boolean = False 'represents boolean state if for a certain com object or phone an combined command had been sent

        ' The own device is passed to Make_Buddy_States_Special with gBuddy. Under TAPI only the
        ' device number is compared, because in that branch the server field holds "TAPI";
        ' otherwise both the number and the server must match the settings.
        If oDevice.TSAPIComputer = "TAPI" And protocolvar = enumProtocol.TAPI Then
            If oDevice.Device = SettingsBS.devicevar Then
                Make_Buddy_States_Special(Nothing, CurComm, oDevice, gBuddy, True, ParamObject)
                ' Marks the event as already applied to the own phone, so the forward branch below
                ' does not call Diversion_SetBoxes a second time.
                blnAlreadyDone = True
            End If
        ElseIf oDevice.Device = SettingsBS.devicevar And SettingsBS.servernamevar = oDevice.TSAPIComputer Then
            Make_Buddy_States_Special(Nothing, CurComm, oDevice, gBuddy, True, ParamObject)
            blnAlreadyDone = True
        End If

#Region "Account setting"

        Try
            ' Each registered special account whose number and server equal the device, ignoring
            ' case, gets its own call with its linked buddy and False. An exception in one entry
            ' is swallowed, so the remaining entries are still checked.
            For Each oUserDataRegister As AllBuddies.clsBuddyUserDataRegister In Buddies.UserDataRegisterList 'For Special accounts
                Try
                    If oUserDataRegister.UserData.PhoneData.Number.ToUpper = oDevice.Device.ToUpper And oUserDataRegister.UserData.PhoneData.Server.ToUpper = oDevice.TSAPIComputer.ToUpper Then
                        Make_Buddy_States_Special(oUserDataRegister.UserData, CurComm, oDevice, oUserDataRegister.Buddy, False, ParamObject)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
#End Region

        ' The special handling above runs even when no buddy is bound to the device; everything
        ' below needs a buddy and stops here without one.
        oBuddy = Buddies.GetBuddyByDevice(oDevice.Device, oDevice.TSAPIComputer)
        If oBuddy Is Nothing Then Exit Sub

        'Pick corresponding Telephony Bubbles List
        Dim oMainBox As CustomPanelControl.CustomPanel = CType(CellPanelList.Item(oBuddy.CellListIndex), CustomPanelControl.CustomPanel)

        Dim oPicBox As PictureBox = Nothing
        ' The picture box is fetched only when a panel exists, and it is used only under the same
        ' panel check further down.
        If Not oMainBox Is Nothing Then oPicBox = CType(CellPicCallState.Item(oBuddy.CellListIndex), PictureBox)

        'Set alerting indicator and remember number of Alerting phone ######################################################
        If CurComm.CallData.ConnectionState = AllCommunications.enumConnectionState.TotalIdle Then oBuddy.colCommunications.Clear()
        Try
            ' Stores the call ID of an alerting call on the pick-up device in its Tag. Any error
            ' here, such as an unset PickUpDevice, is swallowed.
            If CurComm.Device = PickUpDevice.Device AndAlso CurComm.Computer = PickUpDevice.Server AndAlso CurComm.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
                PickUpDevice.Tag = CurComm.CallData.CTI_CallID
            End If
        Catch
        End Try

        '### Handle way of storing communication in list #############
        Select Case CurComm.CallData.ConnectionState
            ' Forward, info and client login events describe the buddy rather than a call, so they
            ' leave the communication list and the bar height untouched.
            Case AllCommunications.enumConnectionState.AlertingCircular, AllCommunications.enumConnectionState.InfoCancelledBP, AllCommunications.enumConnectionState.InfoStartBP, AllCommunications.enumConnectionState.ForwardCancelled, AllCommunications.enumConnectionState.ForwardSet, AllCommunications.enumConnectionState.cPUserLogInB, AllCommunications.enumConnectionState.cPUserLogOutB, AllCommunications.enumConnectionState.InfoStartBS
                    'nothing
            Case Else
                Try 'refresh already known callstate
                    Dim blnFound As Boolean
                    Dim count As Integer
                    Try
                        ' An entry matches when its call ID equals the new one or when either ID
                        ' is zero, so an entry stored without an ID is taken over by the next
                        ' event. count tracks the position of the current entry for Remove.
                        For Each oCurComm In oBuddy.colCommunications
                            count += 1
                            If oCurComm.CallData.CTI_CallID = CurComm.CallData.CTI_CallID Or oCurComm.CallData.CTI_CallID = 0 Or CurComm.CallData.CTI_CallID = 0 Then

                                blnFound = True
                                'remove if released
                                'to prevent several calls to an interval number
                                'COMMUNICATION OBJ HANDLING
                                Select Case CurComm.CallData.ConnectionState
                                    ' An Idle event drops the matched entry and leaves blnFound
                                    ' True, so nothing is added below.
                                    Case AllCommunications.enumConnectionState.Idle
                                        If oBuddy.colCommunications.Count > 0 Then
                                            oBuddy.colCommunications.Remove(count)
                                        End If
                                    Case Else
                                        ' Any other state replaces the matched entry: resetting
                                        ' blnFound lets the add step below store CurComm in its
                                        ' place.
                                        blnFound = False 'stored communcation IDs set to zero 
                                        'overtakes the sent phone numbers
                                        If CurComm.CallData.CTI_Caller.Length < 1 Then
                                            ' Keeps the caller number and phonebook item from the
                                            ' stored entry when the new event brings none, so
                                            ' later state changes do not lose the caller.
                                            CurComm.CallData.CTI_Caller = oCurComm.CallData.CTI_Caller
                                            CurComm.CallData.CTI_Caller_PhonebookItem = oCurComm.CallData.CTI_Caller_PhonebookItem
                                        End If
                                        'NOTE Order is very important here
                                        blnTaxationChecked = True 'set here for Old Command
                                        ' Removing changes the collection being enumerated, so the
                                        ' GoTo leaves the For Each at once instead of moving on to
                                        ' the next element.
                                        oBuddy.colCommunications.Remove(count) 'replace this with the new command below
                                        GoTo AddCommunication
                                End Select
                                ' Only the first matching entry is handled.
                                Exit For 'Exit as soon as first item is found and stop handling
                            End If
                        Next
AddCommunication:
                    Catch
                    End Try


                    If Not blnFound Then
                        Select Case CurComm.CallData.ConnectionState
                            Case AllCommunications.enumConnectionState.Idle
                                'nothing
                            Case Else
                                ' An event without a call ID is stored only into an empty list.
                                ' Example: the list holds one entry with ID 0 and a non-Idle event
                                ' with ID 57 arrives; ID 0 matches, that entry is removed, and
                                ' since 57 > 0 the new communication is added, leaving one entry.
                                If CurComm.CallData.CTI_CallID > 0 Or oBuddy.colCommunications.Count = 0 Then
                                    oBuddy.colCommunications.Add(CurComm)
                                End If
                        End Select
                    End If
                Catch
                End Try

                'remide number of alerting connections
                If Not oMainBox Is Nothing Then
                    Try
                        ' For queue buddies the bar height shows how many communications are
                        ' stored. For any other buddy, or if reading the attribute fails, the bar
                        ' height is set to 0.
                        If oBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Queue Then
                            oMainBox.BarHeight = oBuddy.colCommunications.Count
                        Else
                            oMainBox.BarHeight = 0
                        End If
                    Catch
                        oMainBox.BarHeight = 0
                    End Try
                End If
        End Select


        'Popup handling 
        If oBuddy.Popup Then
            Dim oPopupForm As BuddyPopupForm = Nothing
            Try
                ' found is not declared in this method, so it is form state; it is reset before
                ' each search. count ends as the position of this buddy's popup in
                ' colBuddyPopUpWindows.
                found = False
                Dim count As Integer = 0
                For Each oPopupForm In colBuddyPopUpWindows
                    count += 1
                    ' Windows are matched to the buddy by object identity, not by number.
                    If CObj(oBuddy) Is CObj(oPopupForm.Buddy) Then
                        found = True
                        Exit For
                    End If
                Next
                ' Without a match the loop variable still holds the last window, so it is cleared
                ' to make the Nothing tests below work.
                If Not found Then oPopupForm = Nothing

                Select Case CurComm.CallData.ConnectionState

                    Case AllCommunications.enumConnectionState.Alerting
                        ' An alerting call makes the buddy field visible when it is neither
                        ' integrated nor already shown.
                        If Not View_IntegrateBuddy.Checked And Not View_BuddyVisible.Checked Then
                            BuddyField_Visible(True)
                        End If
                        ' The empty branch skips the popup when the buddy field is integrated and
                        ' the back-stage tray option is off. Otherwise a popup is created, but
                        ' only if the buddy has none yet.
                        If View_IntegrateBuddy.Checked And Not Tray_ViewBackStage.Checked Then
                        ElseIf oPopupForm Is Nothing Then
                            oPopupForm = New BuddyPopupForm

                            'add window to array
                            colBuddyPopUpWindows.Add(oPopupForm)

                            oPopupForm.AlertingCommnication = CurComm


                            oPopupForm.Buddy = oBuddy
                            ' The popup is placed over the buddy's cell panel, faded in through
                            ' SmoothVisibility after Initiate, and takes the TopMost setting of
                            ' the buddy window.
                            oPopupForm.Left = CellPanelList.Item(oBuddy.CellListIndex).Left
                            oPopupForm.Top = CellPanelList.Item(oBuddy.CellListIndex).Top
                            oPopupForm.Initiate()

                            oPopupForm.SmoothVisibility.ChangeVisibilty(oPopupForm, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
                            oPopupForm.TopMost = BuddyWindow.TopMost


                        End If

                    ' Idle, TotalIdle, cancelled and conferenced calls close the buddy's popup.
                    ' count is the position found above, so the window is removed from the list
                    ' before it is closed and disposed.
                    Case AllCommunications.enumConnectionState.Idle, AllCommunications.enumConnectionState.TotalIdle, AllCommunications.enumConnectionState.CancelCall, AllCommunications.enumConnectionState.Conferenced
                        Try
                            If found Then
                                colBuddyPopUpWindows.Remove(count)
                                oPopupForm.Close()
                                oPopupForm.Dispose()
                            End If
                        Catch
                        End Try
                End Select
            Catch
            End Try
        End If

        Try
            ' With a dock style above zero, the dock bar stays visible only while at least one
            ' popup window is open.
            If SettingsBS.BLFDockStylevar > 0 Then
                If colBuddyPopUpWindows.Count > 0 Then
                    Dockbar.WindowShow()
                Else
                    Dockbar.WindowHide()
                End If
            End If
        Catch
        End Try

        'Set Icon and Backecolor
        oGraphicsData = Buddies.GetIconAndBackColor(oBuddy, AllCommunications.enumConnectionState.Idle)
        ' GetIconAndBackColor is asked for the Idle look here, not for the incoming state. Its
        ' image-list key is kept on the buddy, while the back color and image go straight to the
        ' cell panel and its picture box.
        oBuddy.ImageKey_CallState = oGraphicsData.ImageKeyList
        If Not oMainBox Is Nothing Then
            oMainBox.BackColor = oGraphicsData.BackColor
            oPicBox.Image = MainWindow.ImageListGeneral15_Buddy.Images.Item(oGraphicsData.ImageKey)
        End If

        '##### Handle different telephony states ######################################################################
        Select Case CurComm.CallData.ConnectionState

#Region "Call related"
            ' Alerting needs no state-specific work here; its popup was handled above.
            Case AllCommunications.enumConnectionState.Alerting

            ' Client login and logout only set the logged-in flag and redraw its indicator.
            Case AllCommunications.enumConnectionState.cPUserLogOutB
                oBuddy.ClientLoggedSet = False
                oBuddy.SetClientLoggedIndicator()

            Case AllCommunications.enumConnectionState.cPUserLogInB
                oBuddy.ClientLoggedSet = True
                oBuddy.SetClientLoggedIndicator()

            Case AllCommunications.enumConnectionState.ForwardSet, AllCommunications.enumConnectionState.ForwardCancelled

                Dim oinfobuddy As AllBuddies.strucBuddy

                ' For forward events the new settings arrive in ParamObject as a strucBuddy; in
                ' this branch it is read only for ForwardCancelled.
                oinfobuddy = ParamObject
                Select Case CurComm.CallData.ConnectionState
                    Case AllCommunications.enumConnectionState.ForwardSet
                        Select Case CurComm.CallData.ConnectionSubState
                            ' On ForwardSet only the sub state decides: Established sets the
                            ' diversion flag, and any other sub state clears it.
                            Case AllCommunications.enumConnectionSubStateForward.Established
                                oBuddy.DiversionSet = True
                            Case Else
                                oBuddy.DiversionSet = False
                        End Select
                    Case AllCommunications.enumConnectionState.ForwardCancelled
                        ' ForwardCancelled carries the full diversion data, which is copied onto
                        ' the buddy.
                        oBuddy.DiversionTypeString = oinfobuddy.DiversionTypeString

                        ' With SIP diversion on under the SIP or TSAPI_SIP protocol, the buddy
                        ' keeps its previous target. Otherwise the target is copied after
                        ' prepare_cutaccesscode is applied.
                        If (protocolvar = enumProtocol.SIP Or protocolvar = enumProtocol.TSAPI_SIP) And SettingsBS.SIPDiversion Then
                        Else
                            oBuddy.DiversionTarget = prepare_cutaccesscode(oinfobuddy.DiversionTarget, False, "")
                        End If
                        oBuddy.DiversionServer = oinfobuddy.DiversionServer
                        ' The first character of the type string is the on/off flag, where "1"
                        ' means the diversion is active.
                        If oBuddy.DiversionTypeString.Substring(0, 1) = "1" Then
                            oBuddy.DiversionSet = True
                        Else
                            oBuddy.DiversionSet = False
                        End If


                        'hold Diversion tooltip
                        Try
                            If oBuddy.DiversionSet Then
                                ' The tooltip is created once per buddy and reused for later
                                ' events.
                                If oBuddy.DiversionToolTip Is Nothing Then
                                    oBuddy.DiversionToolTip = New System.Windows.Forms.ToolTip
                                    oBuddy.DiversionToolTip.IsBalloon = False
                                    oBuddy.DiversionToolTip.InitialDelay = 200
                                    oBuddy.DiversionToolTip.ReshowDelay = 200
                                    oBuddy.DiversionToolTip.ShowAlways = True
                                End If


                                oPhonebook = New AllPhoneBooks.strucPhonebook
                                ' The target is looked up in the phonebooks. Only when the search
                                ' returns exactly 1 are the name and number of data item 1 shown;
                                ' otherwise the raw target is shown.
                                If Books._Search(oBuddy.DiversionTarget, False, True, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, oPhonebook, "", False) = 1 Then
                                    oDataphonebook = oPhonebook.Data.Item(1)
                                    strToolTip = oDataphonebook.Name & " " & oDataphonebook.Number

                                    oPhonebook = Nothing
                                    oDataphonebook = Nothing
                                Else
                                    strToolTip = oBuddy.DiversionTarget
                                End If

                                ' The tooltip is bound to the diversion picture in the buddy's
                                ' cell, while a cleared diversion removes all of its texts
                                ' instead.
                                oBuddy.DiversionToolTip.SetToolTip(MainWindow.CellPicDiversion.Item(oBuddy.CellListIndex), strToolTip)
                                oBuddy.DiversionToolTip.ShowAlways = True
                            Else
                                If Not oBuddy.DiversionToolTip Is Nothing Then oBuddy.DiversionToolTip.RemoveAll()
                            End If


                        Catch
                        End Try


                        Try
                            ' If the own-device call at the start already handled this event, the
                            ' diversion boxes are not set again. Otherwise they are set when this
                            ' buddy is the phone held in gForwardPhoneData, compared by number and
                            ' by server ignoring case.
                            If Not blnAlreadyDone Then 'compare only if not already done
                                If gForwardPhoneData.Number = oBuddy.PhonebookData.Number And gForwardPhoneData.Server.ToUpper = oBuddy.PhonebookData.Server.ToUpper Then
                                    Buddies.Diversion_SetBoxes(oBuddy)
                                End If
                            End If
                        Catch
                        End Try
                        'the alternative indicator


                End Select
                ' The diversion indicator is redrawn for both forward states, after the flag has
                ' been settled.
                oBuddy.SetDiversionIndicator()

            Case AllCommunications.enumConnectionState.InfoStartBP, AllCommunications.enumConnectionState.InfoStartBS, AllCommunications.enumConnectionState.InfoCancelledBP

                Dim oinfobuddy As AllBuddies.strucBuddy

                ' ParamObject is read for InfoCancelledBP and InfoStartBS; InfoStartBP relies on
                ' the sub state alone.
                oinfobuddy = ParamObject
                Select Case CurComm.CallData.ConnectionState
                    Case AllCommunications.enumConnectionState.InfoStartBP
                        Select Case CurComm.CallData.ConnectionSubState
                            Case AllCommunications.enumConnectionSubStateBPInfo.Started
                                oBuddy.InfoBPSet = True
                            Case Else
                                oBuddy.InfoBPSet = False
                        End Select
                    Case AllCommunications.enumConnectionState.InfoCancelledBP
                        ' InfoCancelledBP copies the type, text and flag of the BP info as sent.
                        oBuddy.InfoBPType = oinfobuddy.InfoBPType
                        oBuddy.InfoBPText = oinfobuddy.InfoBPText
                        oBuddy.InfoBPSet = oinfobuddy.InfoBPSet
                    Case AllCommunications.enumConnectionState.InfoStartBS
                        oBuddy.InfoStringBS = oinfobuddy.InfoStringBS
                        ' InfoStartBS stores the raw BS info string and derives its flag from that
                        ' string through isInfoSet_BS.
                        oBuddy.InfoBSSet = Buddies.isInfoSet_BS(oBuddy)
                End Select
                ' InfoSet combines both info kinds and must be set before the indicator is drawn
                ' and the tooltip is built.
                oBuddy.InfoSet = Buddies.isInfoSet_All(oBuddy)

                oBuddy.SetInfoIndicator()

                Select Case CurComm.CallData.ConnectionState

                    Case AllCommunications.enumConnectionState.InfoEventSimpleOnOff
                        oTCPConnection.SocketClient.Send("GETTEXTINFO," & strResponseKey & "," & oBuddy.PhonebookData.Number & "," & oBuddy.PhonebookData.Server & vbCr)

                    Case Else

                        Try
                            If oBuddy.InfoSet Then
                                ' The tooltip starts as a template of placeholder words, and each
                                ' placeholder is replaced with text where data is present.
                                strToolTip = "BSTEXTSPACEBSCALLMEBSSMSBSEMAILSPACEBPTEXT"
                                If oBuddy.InfoToolTip Is Nothing Then
                                    oBuddy.InfoToolTip = New System.Windows.Forms.ToolTip
                                    oBuddy.InfoToolTip.IsBalloon = False
                                    oBuddy.InfoToolTip.InitialDelay = 200
                                    oBuddy.InfoToolTip.ReshowDelay = 200
                                    oBuddy.InfoToolTip.ShowAlways = True
                                End If

                                If Buddies.isInfoSet_BS(oBuddy) Then
                                    Dim arrTemp() As String

                                    ' The BS info string is pipe-separated into pairs of flag and
                                    ' value: fields 0/1 hold the text, 6/7 call-me, 8/9 SMS and
                                    ' 10/11 e-mail, each shown only when its flag is "1". Indexes
                                    ' 0, 6, 8 and 10 are always read, so a shorter string throws
                                    ' and the Catch leaves the tooltip unchanged.
                                    arrTemp = Split(oBuddy.InfoStringBS, "|")
                                    If arrTemp(0) = "1" Then strToolTip = strToolTip.Replace("BSTEXT", arrTemp(1) & vbCrLf)
                                    ' Resource texts 156 to 158 in the current language label the
                                    ' call-me, SMS and e-mail lines, with any "&" removed.
                                    If arrTemp(6) = "1" Then strToolTip = strToolTip.Replace("BSCALLME", arrRes(SettingsBS.resvar, 156).Replace("&", "") & " " & arrTemp(7) & vbCrLf)
                                    If arrTemp(8) = "1" Then strToolTip = strToolTip.Replace("BSSMS", arrRes(SettingsBS.resvar, 157).Replace("&", "") & " " & arrTemp(9) & vbCrLf)
                                    If arrTemp(10) = "1" Then strToolTip = strToolTip.Replace("BSEMAIL", arrRes(SettingsBS.resvar, 158).Replace("&", "") & " " & arrTemp(11) & vbCrLf)

                                End If

                                ' BP text is added only when it is not blank. Type "0" shows the
                                ' text as is, while types "1" to "7" use label and date format n-1
                                ' from the fixed-info settings to format the text as a date and
                                ' time; for example, type "3" uses strFixedInfo(2) and
                                ' strFixedInfoFormat(2).
                                If oBuddy.InfoBPText.Trim.Length > 0 Then
                                    ' This adds a trailing line break after the template, which
                                    ' the final Trim removes again.
                                    strToolTip &= vbCrLf
                                    Select Case oBuddy.InfoBPType
                                        Case "0"
                                            strToolTip = strToolTip.Replace("BPTEXT", oBuddy.InfoBPText)
                                        Case "1"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(0) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(0), oBuddy.InfoBPText))
                                        Case "2"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(1) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(1), oBuddy.InfoBPText))
                                        Case "3"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(2) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(2), oBuddy.InfoBPText))
                                        Case "4"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(3) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(3), oBuddy.InfoBPText))
                                        Case "5"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(4) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(4), oBuddy.InfoBPText))
                                        Case "6"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(5) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(5), oBuddy.InfoBPText))
                                        Case "7"
                                            strToolTip = strToolTip.Replace("BPTEXT", SettingsBS.strFixedInfo(6) & " " & MainWindow.Info_GetDateTimeFormatted(SettingsBS.strFixedInfoFormat(6), oBuddy.InfoBPText))
                                    End Select
                                End If

                                ' Remaining SPACE markers become line breaks and unfilled
                                ' placeholders are blanked. With only BS text "Out" set, the
                                ' result is "Out" followed by line breaks, which Trim cuts to
                                ' "Out".
                                strToolTip = strToolTip.Replace("SPACE", vbCrLf)
                                strToolTip = strToolTip.Replace("BSTEXT", "")
                                strToolTip = strToolTip.Replace("BSCALLME", "")
                                strToolTip = strToolTip.Replace("BSSMS", "")
                                strToolTip = strToolTip.Replace("BSEMAIL", "")
                                strToolTip = strToolTip.Replace("BPTEXT", "")
                                strToolTip = strToolTip.Trim

                                ' The text is bound to the info picture in the buddy's cell; when
                                ' no info is set, all info tooltip texts are removed instead.
                                oBuddy.InfoToolTip.SetToolTip(MainWindow.CellPicInfo.Item(oBuddy.CellListIndex), strToolTip)
                                oBuddy.InfoToolTip.ShowAlways = True
                            Else
                                If Not oBuddy.InfoToolTip Is Nothing Then oBuddy.InfoToolTip.RemoveAll()
                            End If

                        Catch
                        End Try


                End Select

                Try
                    ' If this buddy is the phone held in gInfoPhoneData, the BP info boxes and the
                    ' caller info control are refreshed with its data.
                    If gInfoPhoneData.Number = oBuddy.PhonebookData.Number And gInfoPhoneData.Server.ToUpper = oBuddy.PhonebookData.Server.ToUpper Then
                        Buddies.InfoBP_SetBoxes(oBuddy)
                        CallerInfoControlSet(oBuddy.InfoStringBS, Me)
                    End If
                Catch
                End Try

#End Region

        End Select

#Region "Set everthing in List"
        Try
            ' The buddy's communication view is handed the buddy's current list and itself, then
            ' rebuilt by Initiate.
            If Not oBuddy.BuddyCommunication Is Nothing Then
                oBuddy.BuddyCommunication.colBuddyCommunication = oBuddy.colCommunications
                oBuddy.BuddyCommunication.Buddy = oBuddy
                oBuddy.BuddyCommunication.Initiate()
            End If
        Catch
        End Try

        ' Writes the edited buddy back through Buddies.ReplaceBuddy before its group node is
        ' looked up.
        Buddies.ReplaceBuddy(oBuddy)

        oNodeBuddy = Buddies.getGroupNodeFromBuddy(oBuddy) 'get corresponding TreeviewNode for BuddyItem
        ' The buddy kept in the group's tree node ends with at most one communication: the
        ' alerting one found for the group, or none. Invalidate then repaints the tree with it.
        Dim oComm As AllCommunications.clsCommunication = Buddies.getAlertingCommFromTNodeGroup(oNodeBuddy)
        Dim oBuddyNew As AllBuddies.strucBuddy = oNodeBuddy.Tag
        oBuddyNew.colCommunications.Clear()
        If Not oComm Is Nothing Then oBuddyNew.colCommunications.Add(oComm)

        BuddyTreeView.Invalidate()

        'Make color and text visible 
        Try
            ' oMainBox is Nothing when the buddy has no cell panel, and the empty Catch absorbs
            ' the resulting exception.
            oMainBox.Refresh()
        Catch
        End Try
#End Region

    End Sub

End Class
