' Event handlers for the main form cover several areas: switching the new-communication composer
' between call, unified messaging, SMS and instant message; the help menu and tray actions;
' toolbar button sizing; buddy double-click dialling; and reading a fax journal from a web
' request. Fax data arrives in text chunks through myWebRequest_Data_Received. The chunks are
' gathered in XMLSum until they parse as XML. Each record is then filtered by type, user and
' state, given a name from the phonebook, and added to colFaxData. A request error logs the
' message and restarts FaxStartTimer after five seconds. Most handlers swallow exceptions with an
' empty Catch.
Imports System.Xml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Form Events"

    Private Sub PhoneNewCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneNewCombo.SelectedIndexChanged
        Try
            'Select the UI elements according to the selected item
            Communications.NewCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
            PhoneSMSLabel.Visible = False
            PhoneSMSText.Visible = False
            NewUMgrp.Visible = False
            PhoneInstantMessage.Visible = False

            Select Case PhoneNewCombo.Text
                Case PhoneNewComboSelections(0)
                    Communications.NewCommunication.CommTyp = AllCommunications.enumCommTyp.Phone_CTI
                    PhonebookTo.Visible = True
                Case PhoneNewComboSelections(1)
                    Communications.NewCommunication.CommTyp = AllCommunications.enumCommTyp.UMMessage
                    NewUMgrp.Visible = True
                    PhonebookTo.Visible = True
                Case PhoneNewComboSelections(2)
                    Communications.NewCommunication.CommTyp = AllCommunications.enumCommTyp.SMS
                    PhonebookTo.Visible = True
                    PhoneSMSLabel.Visible = True
                    PhoneSMSText.Visible = True
                Case PhoneNewComboSelections(3)
                    Communications.NewCommunication.CommTyp = AllCommunications.enumCommTyp.InstantMessage
                    PhoneInstantMessage.Visible = True
                    ' The caret is moved to the end and scrolled into view so the newest
                    ' instant-message text is visible, and focus goes to the send control.
                    PhoneInstantMessage.RTFMessage.SelectionStart = PhoneInstantMessage.RTFMessage.TextLength
                    PhoneInstantMessage.RTFMessage.ScrollToCaret()
                    PhoneInstantMessage.RTFMessageSend.Focus()
                Case Else
                    PhonebookTo.Visible = False
            End Select
            PhonebookTo.Invalidate()
            PhoneSMSLabel.Invalidate()
            PhoneSMSText.Invalidate()

            ' This runs after CommTyp is set, so both button checks see the newly chosen type.
            ButtonEnabledCheck(Communications.NewCommunication)
            ButtonEnabledWrite(Communications.NewCommunication)
        Catch
        End Try
    End Sub

    Private Sub ToolStrip2SplitButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStrip2SplitButtonHelp.Click
        ' The menu opens on the owning tool strip at the button's left edge, offset by the
        ' button's height so it drops below the button. sender is used late-bound.
        ContextMenuStripHelp.Show(sender.owner, sender.bounds.left, sender.bounds.height)
    End Sub

    Private Sub ContextMenuStripHelp_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripHelp.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case Help_Help.Name
                    HelpDirectoryPrepare()
                Case Help_HelpOnline.Name
                    ' The [LANGUAGE] placeholder in the configured help URL is replaced with the
                    ' current HelpSuffix.
                    clsGeneral.ShellExecute(SettingsBS.URLHelp.Replace("[LANGUAGE]", HelpSuffix()), False)
                Case Help_QuickReferenceGuide.Name
                    ' The guide path is built from the application folder and the language suffix,
                    ' giving PDF\QRG_BSPL<suffix>.pdf.
                    clsGeneral.ShellExecute(appPath & "PDF\QRG_BSPL" & HelpSuffix() & ".pdf", False)
                Case Help_Trace.Name 'Trace
                    TraceWindow.Text = ApplicationName & " Trace"
                    TraceWindow.Show()
                    TraceWindow.BringToFront()
                    ' Setting TopMost to True and then back to False raises the trace window above
                    ' other windows without leaving it pinned there. Normal state restores it if
                    ' it was minimised.
                    TraceWindow.TopMost = True
                    TraceWindow.TopMost = False
                    TraceWindow.WindowState = FormWindowState.Normal
                Case Help_About.Name
                    Splash.showOKButton = True
                    Splash.SmoothVisibility.ChangeVisibilty(Splash, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
                    Splash.TopMost = True
            End Select
        Catch
        End Try
    End Sub

    Private Sub NewUMTSI_Record_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles NewUMTSI_Record_Timer.Tick
        Try
            ' Each tick swaps Tag and image between RED and ORANGE, which makes the record button
            ' blink. Any Tag other than "RED", including an unset one, leads to the RED image.
            If NewUMTSI_Record.Tag = "RED" Then
                NewUMTSI_Record.Tag = "ORANGE"
                NewUMTSI_Record.Image = ImageListGeneral16.Images("RECORDORANGE")
            Else
                NewUMTSI_Record.Tag = "RED"
                NewUMTSI_Record.Image = ImageListGeneral16.Images("RECORD")
            End If
            NewUMTSI_Record.Invalidate()
        Catch
        End Try
    End Sub

    Private Sub Tray_ViewBuddies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tray_ViewBuddies.Click
        Try
            ' The inverse of the current checked state is passed, so each click toggles the buddy
            ' list.
            BuddyField_Visible(View_BuddyVisible.Checked = False)
        Catch
        End Try
    End Sub

    Private Sub Tray_ViewBackStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tray_ViewBackStage.Click
        Try
            ' Passing the inverse of Visible toggles the main window between shown and hidden.
            MainWindow_Visible(Me.Visible = False)
        Catch
        End Try

    End Sub

    Private Sub LabelToMeasure_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelToMeasure.SizeChanged
        Try
            ' The label's current width becomes the common width for every button in the four tool
            ' strips and for the four fixed split buttons.
            Dim ButtonWidth As Integer = LabelToMeasure.Width

            Dim Button As ToolStripSplitButton
            ' The loop variable is typed ToolStripSplitButton, so an item of another type throws.
            ' The Catch then skips every width assignment after that point.
            For Each Button In ToolStripPhonebook.Items
                Button.Width = ButtonWidth
            Next
            For Each Button In ToolStripCommunication.Items
                Button.Width = ButtonWidth
            Next
            For Each Button In ToolStripFeature.Items
                Button.Width = ButtonWidth
            Next
            For Each Button In ToolStripJournal.Items
                Button.Width = ButtonWidth
            Next

            ToolStripSplitButtonPhonebookFixed.Width = ButtonWidth
            ToolStripSplitButtonCommunicationFixed.Width = ButtonWidth
            ToolStripSplitButtonFeatureFixed.Width = ButtonWidth
            ToolStripSplitButtonJournalFixed.Width = ButtonWidth

        Catch
        End Try
    End Sub

#End Region

#Region "Trace Window"

    Private Sub BuddyDoubleClickDetectionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuddyDoubleClickDetectionTimer.Tick
        ' The timer works as a one-shot window: when it fires, the double-click flag is cleared
        ' and the timer stops until it is started again.
        BuddyDoubleClickFlag = False
        BuddyDoubleClickDetectionTimer.Stop()
    End Sub

    Private Sub BuddyTreeView_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles BuddyTreeView.NodeMouseDoubleClick
        Try
            ' Only nodes whose Tag holds a strucBuddy get through the cast. Other nodes throw, and
            ' the double-click is ignored.
            Dim Buddy As AllBuddies.strucBuddy = CType(e.Node.Tag, AllBuddies.strucBuddy)
            PhoneRichTextTo_SetData(Nothing, Buddy.PhonebookData, False)
            ' The buddy becomes the recipient, the composer is set to its first entry (a call),
            ' and the Up action is invoked as if its button had been clicked.
            PhoneNewCombo.Text = PhoneNewComboSelections(0)
            PhoneControlToolStrip_Up_Click(Nothing, Nothing)
        Catch
        End Try
    End Sub

#End Region

#Region "JOURNAL"

    Private Sub FaxStartTimerNow()
        Try
            ' Stopping before setting Interval makes the 5000 ms (five seconds) count start again
            ' from zero, even when the timer was already running.
            FaxStartTimer.Stop()
            FaxStartTimer.Interval = 5000
            FaxStartTimer.Start()
        Catch
        End Try
    End Sub

    Private Sub myWebRequest_Data_Error(ByVal strMessage As String) Handles myWebRequest.Data_Error
        Dim myLog_Add_Delegate As New Log_Add_Delegate(AddressOf modApplication.log_add)
        Dim myFaxStartTimer_Delegate As New FaxStartTimer_Delegate(AddressOf FaxStartTimerNow)
        Try
            ' Invoke runs each delegate on the thread that owns the form. The log call and the
            ' timer restart have separate Try blocks, so a failed log still restarts the timer.
            Invoke(myLog_Add_Delegate, New String() {"TCP", strMessage})
        Catch
        End Try
        Try
            Invoke(myFaxStartTimer_Delegate)
        Catch
        End Try
    End Sub

    Public Sub myWebRequest_Data_Received(ByVal strData As String) Handles myWebRequest.Data_Received
        Dim rspfilter As String = ""
        Dim tsi As String
        Dim FaxData As New strucFaxJournal
        Dim UIDflag As Integer
        Dim xLine As XmlDocument = New XmlDocument
        Dim stopflag As Integer
        Dim directionx As Integer
        Dim DialledNumber As String
        Dim CallerNumber As String
        Dim CSI As String
        Dim strName As String
        Dim callerName As String = ""
        Dim kind As String = ""
        Dim Type As String

        Try
            Dim filterstring As String
            Dim NewDate As DateTime
            Dim PhonebookAnsw As AllPhoneBooks.strucPhonebook

            ' XMLSum holds the chunks received so far, and the closing tag is added only to the
            ' parse copy. If neither parse succeeds, the method exits with XMLSum kept, so the
            ' next chunk is appended to it.
            If XMLSum.Length = 0 Then XMLSum = XMLSum & "<Document>"
            XMLSum = XMLSum & strData
            rspfilter = XMLSum & "</Document>"

            ' A null resolver stops LoadXml from fetching any external resources the data refers
            ' to.
            xLine.XmlResolver = Nothing
            Try
                xLine.LoadXml(rspfilter)
            Catch
                ' A record that never parses would hold back every later one, so a chunk that
                ' parses on its own is taken without the buffer.
                Try
                    xLine.LoadXml("<Document>" & strData & "</Document>")
                Catch
                    Exit Sub
                End Try
            End Try

            ' The buffer is emptied after any successful parse. This includes the fallback parse
            ' of the chunk alone, and then earlier buffered text is discarded.
            XMLSum = ""
            filterstring = ""
            For Each MyNode As XmlNode In xLine.ChildNodes
                For Each MyNode2 As XmlNode In MyNode.ChildNodes
                    Try
                        ' FaxData and the per-record strings are reused for every record, so they
                        ' are reset here. Otherwise values from the previous record would carry
                        ' over into one that lacks those children.
                        strName = ""
                        CSI = ""
                        tsi = ""
                        stopflag = 0
                        Type = ""
                        callerName = ""
                        CallerNumber = ""
                        DialledNumber = ""
                        FaxData.Caller = ""
                        FaxData.PhoneData = Nothing
                        FaxData.FaxDate = Nothing
                        FaxData.ID = ""
                        FaxData.Name = ""
                        FaxData.Status = ""
                        FaxData.Device = devicevar
                        directionx = 0

                        ' Record elements are expected to have names starting with UID, and that
                        ' name becomes the fax ID. A name shorter than three characters makes
                        ' Substring throw, and the outer Catch skips the record.
                        If MyNode2.Name.Substring(0, 3).ToUpper = "UID" Then FaxData.ID = MyNode2.Name
                        filterstring = ""
                        ' UIDflag starts at -1 and becomes 0 only when a STATE child with a known
                        ' value is read. Records without one are never added.
                        UIDflag = -1
                        For Each MyNode3 As XmlNode In MyNode2.ChildNodes
                            Try
                                Select Case MyNode3.Name.ToUpper
                                    Case "TYPE"
                                        If UCase(MyNode3.InnerText) <> "FAX" Then
                                            directionx = -1
                                            Exit For
                                        End If
                                    Case "USER"
                                        FaxData.Device = MyNode3.InnerText
                                        ' Device is stored before the check, but a record whose
                                        ' USER differs from this device (compared in upper case)
                                        ' is marked with directionx = -1 and skipped.
                                        If UCase(MyNode3.InnerText) <> gDevice.Device Then
                                            directionx = -1
                                            Exit For
                                        End If
                                    Case "TIMESTAMP"

                                        ' TIMESTAMP is read as Unix seconds. For example, 3600
                                        ' gives 1970-01-01 01:00. ToLocalTime treats the
                                        ' unspecified-kind date as UTC and converts it to local
                                        ' time.
                                        NewDate = DateSerial(1970, 1, 1)
                                        FaxData.FaxDate = NewDate.AddSeconds(Val(MyNode3.InnerText))
                                        FaxData.FaxDate = FaxData.FaxDate.ToLocalTime
                                    Case "DIRECTION"
                                        Type = MyNode3.InnerText.ToUpper
                                    Case "CALLING_NUMBER"
                                        CallerNumber = MyNode3.InnerText
                                    Case "CALLED_NUMBER"
                                        DialledNumber = prepare_cutaccesscode(MyNode3.InnerText.ToUpper, False, "")
                                    Case "TSI"
                                        tsi = MyNode3.InnerText.ToUpper
                                    Case "CSI"
                                        CSI = MyNode3.InnerText.ToUpper
                                    Case "STATE"
                                        FaxData.Status = "NEW"
                                        ' The STATE value is mapped to a journal status as
                                        ' follows: OUTGOING becomes SENDING, NEW stays NEW, READ
                                        ' becomes RECEIVED, SENT stays SENT, DELETED becomes KILL,
                                        ' and FAILED stays FAILED. INCOMING faxes are excluded.
                                        ' The caller and kind picked here depend on which children
                                        ' came before STATE.
                                        filterstring = "STATE =" & UCase((MyNode3.InnerText.ToUpper))
                                        Select Case MyNode3.InnerText.ToUpper
                                            Case "INCOMING"
                                                directionx = -1
                                            Case "OUTGOING"
                                                UIDflag = 0
                                                FaxData.Status = "SENDING"
                                                callerName = DialledNumber
                                                Kind = CSI
                                            Case "NEW"
                                                UIDflag = 0
                                                FaxData.Status = "NEW"
                                                callerName = CallerNumber
                                                Kind = tsi
                                            Case "READ"
                                                UIDflag = 0
                                                FaxData.Status = "RECEIVED"
                                                callerName = CallerNumber
                                                Kind = tsi
                                            Case "SENT"
                                                UIDflag = 0
                                                FaxData.Status = "SENT"
                                                callerName = DialledNumber
                                                Kind = CSI
                                            Case "DELETED"
                                                UIDflag = 0
                                                FaxData.Status = "KILL"
                                            Case "FAILED"
                                                UIDflag = 0
                                                FaxData.Status = "FAILED"
                                        End Select
                                    Case "SUBSTATE"
                                End Select
                            Catch
                            End Try
                        Next
                        ' An outgoing direction combined with a READ state, or an incoming
                        ' direction combined with a FAILED state, excludes the record.
                        If Type = "OUTGOING" And FaxData.Status = "RECEIVED" Then directionx = -1
                        If Type = "INCOMING" And FaxData.Status = "FAILED" Then directionx = -1

                        ' False converts to 0 here, so only records where both flags are still 0
                        ' go on: not excluded, and with a recognised state.
                        If directionx = False And UIDflag = False Then

                            ' The caller and kind are chosen again from the final status because
                            ' CALLED_NUMBER, CALLING_NUMBER, TSI or CSI may come after STATE.
                            ' Received faxes use the calling number and TSI. Sending, sent and
                            ' failed faxes use the dialled number and CSI.
                            Select Case FaxData.Status
                                Case "NEW" : callerName = CallerNumber : Kind = tsi
                                Case "RECEIVED" : callerName = CallerNumber : Kind = tsi
                                Case "SENDING" : callerName = DialledNumber : Kind = CSI
                                Case "SENT" : callerName = DialledNumber : Kind = CSI
                                Case "FAILED" : callerName = DialledNumber : Kind = CSI
                                Case "KILL" : GoTo NextFaxKind
                                Case "KILLOUTQUEUE"
                            End Select

                            'get phonebook data
NextFaxKind:
                            ' For KILL records the jump lands here with callerName and Kind as the
                            ' state handling left them. For DELETED these are the reset empty
                            ' strings.
                            FaxData.Caller = prepare_number_incoming("%" & callerName, False, False)

                            PhonebookAnsw = Nothing
                            Try
                                ' A search returning a count above zero gives its first hit in
                                ' Data(1). That entry supplies the phone data and the display
                                ' name.
                                If Books._Search(FaxData.Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, PhonebookAnsw, "", False) > 0 Then
                                    FaxData.PhoneData = PhonebookAnsw.Data(1)
                                    strName = FaxData.PhoneData.Name
                                End If

                                ' If the number found no name, the TSI or CSI is searched as well,
                                ' but only when Val reads it as a non-zero number. A value such as
                                ' "FAXSERVER" gives 0 and is not searched.
                                If strName = "" And Val(Kind) <> 0 Then
                                    If Books._Search(Kind, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, PhonebookAnsw, "", False) > 0 Then
                                        FaxData.PhoneData = PhonebookAnsw.Data(1)
                                        strName = FaxData.PhoneData.Name
                                    End If
                                End If
                            Catch
                            End Try

                            Try
                                ' If preparing the caller number gave an empty string, a numeric
                                ' TSI or CSI is used as the caller instead.
                                If FaxData.Caller = "" Then
                                    If Val(Kind) <> 0 Then FaxData.Caller = prepare_number_incoming(Kind, False, False)
                                End If
                            Catch
                            End Try

                            Try
                                If strName <> "" Then
                                    ' The name is shown with the fax identifier in brackets. For
                                    ' example, a phonebook name "Sales" with TSI "0301234" gives
                                    ' "Sales [0301234]". Without a name, only "[0301234]" is
                                    ' shown.
                                    FaxData.Name = strName & " [" & Kind & "]"
                                Else
                                    FaxData.Name = "[" & Kind & "]"
                                End If
                            Catch
                            End Try

                            Try
                                colFaxData.Add(FaxData)
                                filterstring = filterstring
                            Catch
                            End Try
                        End If
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Sub

#End Region

#Region "Other GUI"

    Private Sub Hotkey3_HotkeyPressed(sender As Object, e As EventArgs) Handles Hotkey3.HotkeyPressed
        Try
            ' The hotkey sends a TRANSFER command for the currently selected communication.
            Phone_Command("TRANSFER", gDevice.Communications.GetSelected, "", "", Nothing)
        Catch
        End Try
    End Sub

    Private Sub PanelCommunicationNew_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelCommunicationNew.Paint
        Try
            ' A 2-pixel frame in GUIColor1 is drawn around the recipient box's bounds. Using
            ' disposes the pen after each paint.
            Using softBlackPen As New Pen(GUIColor1, 2)
                e.Graphics.DrawRectangle(softBlackPen, PhoneRichtTextTo.Bounds)
            End Using
        Catch
        End Try
    End Sub

    Private Sub Tray_NewCommunication_Click(sender As Object, e As EventArgs) Handles Tray_NewCommunication.Click
        Try
            ' The stored foreground window is raised and events are processed for 100 ms. The
            ' Hotkey1 handler is called outside the Try, so it runs even if raising the window
            ' fails.
            SetForegroundWindow(globhwndForeground2)
            BringWindowToTop(globhwndForeground2)
            clsGeneral.WaitEvents(100)
        Catch
        End Try
        Hotkey1_HotkeyPressed(sender, Nothing)
    End Sub

    Private Sub FeatureDiversionLayout_Resize(sender As Object, e As EventArgs) Handles FeatureDiversionLayout.Resize
        If DiversionWindow Is Nothing Then Exit Sub
        ' The window height is the layout height plus the header height plus 34 pixels. For
        ' example, a layout of 200 and a header of 30 give 264. For the width, a layout of 180
        ' gives 190, which rises to a MinimumSize width of 250 if that is larger.
        DiversionWindow.Height = FeatureDiversionLayout.Height + HeaderDiversion.Height + 34
        ' Mono does not hold a width set here to the window's MinimumSize, so the width takes it itself.
        DiversionWindow.Width = Math.Max(FeatureDiversionLayout.Width + 10, DiversionWindow.MinimumSize.Width)
    End Sub

    Private Sub InfoBS_llblCallMeOn_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles InfoBS_llblCallMeOn.LinkClicked
        Try
            ' The link's text is dialled as the number, and the info window is closed afterwards
            ' if one is open.
            Phone_Command("DIAL", Nothing, InfoBS_llblCallMeOn.Text, "", Nothing)
            If Not InfoWindow Is Nothing Then InfoWindow.Close()
        Catch
        End Try
    End Sub

#End Region

End Class
