' Edits a call diversion and applies it to the phone system in timed steps. The eight
' predefined-info radio buttons pick a stored format, and the toolbar's Apply button gathers the
' target number and condition checkboxes into the shared fields forwardtarget, forwardinginfo,
' forwardcounter and gForwardTargetPhoneData. Apply then starts ForwardTimer, whose ticks read
' those fields. On SIP setups one tick dials a configured set or reset code. Otherwise each tick
' sends one REQFORWARD line over the TCP connection, and the last tick sends REQFORWARDQUERY.
' Close hides the diversion view and clears the checkboxes and user data.
Imports System.Threading
Imports System.Web.Mail

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Diversion_Edit"

    ''' <summary>
    ''' One handler serves all eight predefined-info buttons. It checks the clicked one, loads the
    ''' format stored for it, and shows either the free-text box or the date/time picker.
    ''' </summary>
    Public Sub Info_radPredef1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Info_radPredef1.Click, Info_radPredef2.Click, Info_radPredef3.Click, Info_radPredef4.Click, Info_radPredef5.Click, Info_radPredef6.Click, Info_radPredef7.Click, Info_radPredef8.Click
        Dim index As Integer = 0
        Dim rb As System.Windows.Forms.RadioButton

        ' While Info_chkPredef is disabled, a click changes nothing: no button is unchecked, no
        ' format is loaded and no control is moved.
        If Info_chkPredef.Enabled Then
            rb = CType(sender, System.Windows.Forms.RadioButton)
            ' All eight are cleared by hand and the sender is checked again, so exactly one stays
            ' checked whatever container the buttons sit in.
            Info_radPredef1.Checked = False
            Info_radPredef2.Checked = False
            Info_radPredef3.Checked = False
            Info_radPredef4.Checked = False
            Info_radPredef5.Checked = False
            Info_radPredef6.Checked = False
            Info_radPredef7.Checked = False
            Info_radPredef8.Checked = False
            rb.Checked = True

            ' The button name gives a zero-based index into SettingsBS.strFixedInfoFormat, for
            ' example Info_radPredef3 gives 2. Index stays 0 if no name matches.
            Select Case sender.name
                Case "Info_radPredef1"
                    index = 0
                Case "Info_radPredef2"
                    index = 1
                Case "Info_radPredef3"
                    index = 2
                Case "Info_radPredef4"
                    index = 3
                Case "Info_radPredef5"
                    index = 4
                Case "Info_radPredef6"
                    index = 5
                Case "Info_radPredef7"
                    index = 6
                Case "Info_radPredef8"
                    index = 7
            End Select

            ' The format for the chosen button is passed with an empty second argument.
            Info_SetDateTimeBox(SettingsBS.strFixedInfoFormat(index), "")

            ' Only the eighth button takes free text, so the date/time controls are hidden while
            ' it is chosen.
            If sender.name = "Info_radPredef8" Then
                Info_FreeMessage.Enabled = True
                Info_FreeMessage.Visible = True
                Info_DateTimePicker1.Visible = False
                Info_lblDateTime.Visible = False
            Else
                Info_FreeMessage.Enabled = False
                Info_FreeMessage.Visible = False
                ' The picker moves level with the clicked button, and its label sits 5 pixels
                ' above it. For a button at top 120 and a label 13 high, the label top is 120 - 13
                ' - 5 = 102.
                Info_DateTimePicker1.Top = sender.top
                Info_lblDateTime.Top = Info_DateTimePicker1.Top - Info_lblDateTime.Height - 5
                Info_DateTimePicker1.Visible = True
                Info_lblDateTime.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Apply snapshots the edited target and conditions into shared fields and starts ForwardTimer,
    ''' which does the actual work. Close tears the view down. Any exception in either is swallowed.
    ''' </summary>
    Private Sub FeatureDiversionEditToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles FeatureDiversionEditToolStrip.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case FeatureDiversionEditButtonApply.Name
                    Dim phoneData As AllPhoneBooks.strucPhonebookData
                    Forward_EnableDisable(False)
                    phoneData = New AllPhoneBooks.strucPhonebookData

                    ' The Save exit behaviour makes the view write its edited values into the new
                    ' phoneData before it is stored globally.
                    Diversion_UserData.GetViewedPhoneData(phoneData, UserDataDisplay.enumExitBehaviour.Save)

                    gForwardTargetPhoneData = Nothing


                    gForwardTargetPhoneData = phoneData


                    ' The dialable target is the number from prepare_number after
                    ' prepare_cutaccesscode has processed it. The ticks send this value, not
                    ' gForwardTargetPhoneData.Number.
                    forwardtarget = prepare_cutaccesscode(prepare_number("", phoneData), True, "")

                    ' If the stored number is too long to be internal but the processed target
                    ' fits, the stored number is replaced and marked Intern, so the tick treats it
                    ' as internal. With intMaxDigitInternalNumber 4, a 5-digit number whose
                    ' processed form has 3 digits becomes Intern.
                    If gForwardTargetPhoneData.Number.Length > SettingsBS.intMaxDigitInternalNumber And forwardtarget.Length <= SettingsBS.intMaxDigitInternalNumber Then
                        gForwardTargetPhoneData.Number = forwardtarget
                        gForwardTargetPhoneData.Attribute = AllPhoneBooks.enumAttribute.Intern
                    End If

                    ' Bits are summed per checked condition. Direct adds 8+64 and then 1+64,
                    ' BusyIntern 16, BusyExtern 2, NoAnswerIntern 32 and NoAnswerExtern 4. Direct
                    ' plus BusyExtern gives 72+65+2 = 139. The tick only tests whether the sum is
                    ' zero.
                    forwardinginfo = 0
                    If Len(forwardtarget) > 0 Then
                        If Diversion_chkDirect.Checked Then
                            forwardinginfo = forwardinginfo + 8 + 64
                        End If
                        If Diversion_chkDirect.Checked Then
                            forwardinginfo = forwardinginfo + 1 + 64
                        End If
                        If Diversion_chkBusyIntern.Checked Then
                            forwardinginfo = forwardinginfo + 16
                        End If
                        If Diversion_chkBusyExtern.Checked Then
                            forwardinginfo = forwardinginfo + 2
                        End If
                        If Diversion_chkNoAnswerIntern.Checked Then
                            forwardinginfo = forwardinginfo + 32
                        End If
                        If Diversion_chkNoAnswerExtern.Checked Then
                            forwardinginfo = forwardinginfo + 4
                        End If
                    Else
                        ' With no target, forwardinginfo stays 0, so on the non-SIP path every
                        ' step is sent with its on/off value 0.
                        forwardtarget = ""
                    End If


                    ' Counter 0 marks the first step. On that tick the extern flag is worked out
                    ' and the line access code is added.
                    forwardcounter = 0
                    ForwardTimer.Interval = 30
                    ForwardTimer.Enabled = True
                    ForwardTimer.Start()

                Case FeatureDiversionEditButtonClose.Name

                    Try


                        ' A visible DiversionWindow is hidden smoothly. Otherwise the
                        ' Communications tab is expanded if needed and the button of its ring,
                        ' speech or new tab is clicked.
                        If Not DiversionWindow Is Nothing AndAlso DiversionWindow.SmoothVisibility.isVisible = True Then
                            DiversionWindow.SmoothVisibility.ChangeVisibilty(DiversionWindow, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.DoNothing)
                        Else
                            If Communications.Expanded = False Then
                                Communications.ExpandTab(True)
                            End If
                            Communications.GetCommunicationTabRingOrSpeechOrNew.PerformButtonClick()
                        End If




                        ' Clearing the checkboxes and user data means the next diversion edit
                        ' starts blank. Failures here are swallowed on their own, so they never
                        ' reach the outer handler.
                        Diversion_chkDirect.Checked = False
                        Diversion_chkBusyIntern.Checked = False
                        Diversion_chkBusyExtern.Checked = False
                        Diversion_chkNoAnswerIntern.Checked = False
                        Diversion_chkNoAnswerExtern.Checked = False
                        Diversion_UserData.ClearData()
                    Catch
                    End Try
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs one step of the diversion sequence per tick, and forwardcounter says which step. The
    ''' SIP path finishes in one tick. The other paths send one request per tick and end by sending
    ''' a query.
    ''' </summary>
    Private Sub ForwardTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ForwardTimer.Tick
        Dim cmax As Integer
        Dim forwtype As Integer
        Dim [friend] As Boolean = True
        Dim pcomm As AllCommunications.clsCommunication = Nothing
        Dim forwmode As Integer

        Dim forwoff As Byte

        Dim forwtarget As String

        Dim temp As Boolean = True

        Dim id As Object


        ' The timer is stopped at entry so a tick cannot start again while this one waits or pumps
        ' messages. A sent request restarts it after its reply, so each step runs after the previous
        ' one's reply; a step that sent nothing restarts it at once.
        ForwardTimer.Stop()

        Try

        Catch
        End Try


        Try
            ' The extern flag is only worked out on the first step and only when
            ' clsGeneral.ContainsDigits accepts the target. Otherwise it keeps the value from an
            ' earlier run.
            If (forwardcounter = 0 And clsGeneral.ContainsDigits(forwardtarget, 1) = True) Then

                If forwardtarget.Length > 0 Then
                    Select Case (gForwardTargetPhoneData.Attribute)
                        Case AllPhoneBooks.enumAttribute.Gast, _
                        AllPhoneBooks.enumAttribute.Hotel, _
                        AllPhoneBooks.enumAttribute.Mobil, _
                        AllPhoneBooks.enumAttribute.Mobil_oGW

                            forwardexternflag = True

                        Case AllPhoneBooks.enumAttribute.Intern, _
                        AllPhoneBooks.enumAttribute.Speed_dial_Intern

                            forwardexternflag = False

                        ' Attributes not listed fall back on length. With
                        ' intMaxDigitInternalNumber 4, a 7-digit number is external and a 3-digit
                        ' one internal.
                        Case Else
                            If Len(gForwardTargetPhoneData.Number) > SettingsBS.intMaxDigitInternalNumber Then
                                forwardexternflag = True
                            Else
                                forwardexternflag = False
                            End If

                    End Select
                End If
            End If


        Catch ex As Exception
        End Try


        Try

            ' On SIP with SIPDiversion on, the diversion is set or reset by dialing a configured
            ' code instead of sending REQFORWARD steps.
            If (protocolvar = enumProtocol.SIP Or protocolvar = enumProtocol.TSAPI_SIP) And SettingsBS.SIPDiversion = True Then

                ' No path in this branch restarts the timer, so the SIP sequence is a single tick.
                ForwardTimer.Stop()

                Try
                    If Diversion_chkDirect.Checked = True And forwardtarget.Length > 0 Then


                        ' The count is taken before dialing so the wait loop below can see the new
                        ' communication appear.
                        cmax = Communications.colCommunications.Count


                        ' The word TARGET in the configured code is replaced by the target. A code
                        ' "XTARGET" with target 305 dials "X305". Only an external set also
                        ' updates gBuddy with type string "10000000" and the target.
                        If forwardexternflag = True Then
                            Phone_Command("DIAL", pcomm, SettingsBS.SIPDiversionSetExtern.Replace("TARGET", forwardtarget), "", Nothing)
                            gBuddy.DiversionTypeString = "10000000"
                            gBuddy.DiversionTarget = forwardtarget
                            gBuddy.DiversionServer = ""

                            ' The ini file is written only when the stored external target
                            ' actually changes, so repeated applies don't rewrite it.
                            If SettingsBS.DiversionExtern <> forwardtarget Then
                                SettingsBS.DiversionExtern = forwardtarget
                                write_ini(False)
                            End If

                        Else
                            Phone_Command("DIAL", pcomm, SettingsBS.SIPDiversionSet.Replace("TARGET", forwardtarget), "", Nothing)
                        End If

                    Else
                        ' Turning off first updates gBuddy through a fresh communication marked
                        ' DiversionEvent. It clears the target and names the TSAPI computer as
                        ' server before dialing the reset code.
                        pcomm = New AllCommunications.clsCommunication
                        pcomm.CallData.ConnectionState = AllCommunications.enumConnectionState.DiversionEvent
                        gBuddy.DiversionTypeString = "00000000"
                        gBuddy.DiversionTarget = ""
                        gBuddy.DiversionServer = gDevice.TSAPIComputer
                        MainWindow.Make_Buddy_States(pcomm, gDevice, gBuddy)
                        ' The count is taken after Make_Buddy_States and before the reset dial, so
                        ' only the dial's communication is waited for.
                        cmax = Communications.colCommunications.Count


                        If forwardexternflag = True Then
                            Phone_Command("DIAL", pcomm, SettingsBS.SIPDiversionResetExtern, "", Nothing)
                            If SettingsBS.DiversionExtern.Length > 0 Then
                                SettingsBS.DiversionExtern = ""
                                write_ini(False)
                            End If

                        Else
                            Phone_Command("DIAL", pcomm, SettingsBS.SIPDiversionReset, "", Nothing)
                        End If

                    End If


                    ' Dialing opens a new communication. This loop waits, at most 5 seconds (or
                    ' until midnight, where Timer starts again at 0), for the collection to grow,
                    ' pumping messages so the new entry can appear. It then clears the newest
                    ' entry, ending the dial call; without a new entry nothing is cleared.
                    Try
                        Dim semtimer As Double = DateAndTime.Timer
                        While Communications.colCommunications.Count = cmax
                            Thread.Sleep(10)
                            Application.DoEvents()
                            If (DateAndTime.Timer - semtimer) > 5 Or DateAndTime.Timer < semtimer Then Exit While
                        End While
                        If Communications.colCommunications.Count > cmax Then Phone_Command("CLEAR", Communications.colCommunications.Item(Communications.colCommunications.Count), "", "", Nothing)

                    Catch

                    End Try

                Catch
                End Try


            Else


                ' The line access code goes in front of an external target once, on the first
                ' step; later steps reuse the prefixed target.
                If forwardexternflag = True And forwardcounter = 0 Then


                    forwardtarget = SettingsBS.strLineAccess & forwardtarget

                End If

                ' The PBX setting, compared without regard to case, picks how the steps are
                ' numbered and how many there are.
                Select Case UCase(SettingsBS.strPBX)

                    Case "xxxMDE"

                        forwmode = forwardcounter * 2
                        forwtype = forwardcounter

                        If forwardcounter <= 2 Then
                            If forwardinginfo = 0 Then
                                forwoff = 0
                            Else
                            End If
                            forwtarget = forwardtarget & Chr(0)
                            WaitForBSInvokeID = BSInvokeID
                        End If

                        forwardcounter = forwardcounter + 1

                    ' On MDE there are at most three steps: counter 0 to 2 map to types 0
                    ' (direct), 1 (busy extern) and 2 (no answer intern).
                    Case "MDE"


                        Dim istrue As Boolean = False

                        ' With direct checked only one step runs. BPlastforwarditem 1 forces type
                        ' 0 below, and the counter then jumps to 5.
                        If Diversion_chkDirect.Checked Then
                            BPlastforwarditem = 1
                            Select Case (forwardcounter)
                                Case 0
                                    forwtype = 0
                                    istrue = Diversion_chkDirect.Checked
                                Case 1
                                    forwtype = 1
                                    istrue = Diversion_chkBusyExtern.Checked
                                Case 2
                                    forwtype = 2
                                    istrue = Diversion_chkNoAnswerIntern.Checked
                            End Select

                        Else
                            ' Without direct, the order is type 1, then type 2, then type 0 last.
                            ' A third tick at counter 3 then only sends the query.
                            BPlastforwarditem = 3
                            Select Case (forwardcounter)
                                Case 2
                                    forwtype = 0
                                    istrue = Diversion_chkDirect.Checked
                                Case 0
                                    forwtype = 1
                                    istrue = Diversion_chkBusyExtern.Checked
                                Case 1
                                    forwtype = 2
                                    istrue = Diversion_chkNoAnswerIntern.Checked

                            End Select

                        End If

                        ' A single-step run always sends the direct type, whatever the counter
                        ' selected above.
                        If BPlastforwarditem = 1 Then
                            forwmode = 0
                            forwtype = 0
                            istrue = Diversion_chkDirect.Checked

                        End If


                        ' The on/off value is 255 only when forwardinginfo is nonzero and this
                        ' step's checkbox is checked. Otherwise it is 0, so unchecked conditions
                        ' are actively switched off.
                        If forwardcounter <= 2 Then
                            If forwardinginfo = 0 Then
                                forwoff = 0
                            Else

                                If istrue Then
                                    forwoff = 255
                                Else
                                    forwoff = 0
                                End If

                            End If
                            forwtarget = forwardtarget
                            If [friend] = True Or istrue = True Or (forwardexternflag = False) Then
                                If True Or (forwtype = 0) Or (Len(forwtarget) <= SettingsBS.intMaxDigitInternalNumber) Then


                                    temp = True


                                    If temp = False Then
                                        forwtarget = forwtarget & Chr(0)

                                        If forwtype = 0 And forwoff = 0 Then
                                            forwtarget = Chr(0)
                                        End If

                                        id = goTSAPI.ForwardingDevice(gForwardPhoneData.Number, forwtarget, forwtype, CBool(forwoff))
                                        log_add("Set Forwarding:   ForwType: " & forwtype & "  OnOff: " & forwoff & "  Target: " & forwtarget, True)
                                        goTSAPI.WaitforInvokeID = id
                                    Else
                                        ' An empty server on the forwarding device falls back to
                                        ' SettingsBS.servernamevar before sending, on MDE only.
                                        If gForwardPhoneData.Server.Length = 0 Then
                                            gForwardPhoneData.Server = SettingsBS.servernamevar
                                        End If

                                        BSInvokeID = BSInvokeID + 1
                                        ' Each request gets a fresh invoke id. For device 200 on
                                        ' server srv, id 17, type 1, on 255 and target 305, the
                                        ' line is REQFORWARD,key,200,srv,17,1,255,305 followed by
                                        ' CR.
                                        oTCPConnection.SocketClient.Send("REQFORWARD," & strResponseKey & "," & gForwardPhoneData.Number & "," & gForwardPhoneData.Server & "," & BSInvokeID & "," & forwtype & "," & forwoff & "," & forwtarget & vbCr)
                                        oTCPConnection.WaitForResponseBS(BSInvokeID, 10)

                                        ForwardTimer.Start()

                                    End If


                                End If
                            End If
                        End If

                        ' The sequence ends once the counter reaches the step count, or early when
                        ' goTSAPI.WaitforInvokeID is negative. The counter and wait id are reset,
                        ' the final state is queried and the timer stops.
                        If forwardcounter >= BPlastforwarditem Or goTSAPI.WaitforInvokeID < 0 Then

                            goTSAPI.WaitforInvokeID = 0
                            forwardcounter = 0

                            temp = True

                            If temp = False Then
                                id = goTSAPI.ForwardingQuery(gForwardPhoneData.Number)
                            Else

                                'Begin TCPIp communication
                                Try
                                    BSInvokeID = BSInvokeID + 1
                                    oTCPConnection.SocketClient.Send("REQFORWARDQUERY," & strResponseKey & "," & gForwardPhoneData.Number & "," & gForwardPhoneData.Server & vbCr)
                                Catch ex As Exception
                                End Try
                            End If


                            ForwardTimer.Stop()

                        End If

                        ' After a query the reset counter still ends at 1, or at 5 in a
                        ' single-step run. Apply sets it back to 0 before the next run.
                        forwardcounter = forwardcounter + 1

                        If BPlastforwarditem = 1 Then
                            forwardcounter = 5
                        End If


                    ' Other PBXs use up to five steps: direct (type 0), busy intern (3), busy
                    ' extern (4), no answer intern (5) and no answer extern (6).
                    Case Else


                        Dim istrue As Boolean = False

                        ' With direct checked, direct moves to the last step (counter 4) and the
                        ' four conditional types go first. Without it, direct is step 0.
                        If Diversion_chkDirect.Checked Then
                            Select Case (forwardcounter)
                                Case 4
                                    forwmode = 0
                                    forwtype = 0
                                    istrue = Diversion_chkDirect.Checked
                                Case 0
                                    forwmode = 2
                                    forwtype = 3
                                    istrue = Diversion_chkBusyIntern.Checked
                                Case 1
                                    forwmode = 3
                                    forwtype = 4
                                    istrue = Diversion_chkBusyExtern.Checked
                                Case 2
                                    forwmode = 4
                                    forwtype = 5
                                    istrue = Diversion_chkNoAnswerIntern.Checked
                                Case 3
                                    forwmode = 5
                                    forwtype = 6
                                    istrue = Diversion_chkNoAnswerExtern.Checked

                            End Select

                        Else
                            Select Case (forwardcounter)
                                Case 0
                                    forwmode = 0
                                    forwtype = 0
                                    istrue = Diversion_chkDirect.Checked
                                Case 1
                                    forwmode = 2
                                    forwtype = 3
                                    istrue = Diversion_chkBusyIntern.Checked
                                Case 2
                                    forwmode = 3
                                    forwtype = 4
                                    istrue = Diversion_chkBusyExtern.Checked
                                Case 3
                                    forwmode = 4
                                    forwtype = 5
                                    istrue = Diversion_chkNoAnswerIntern.Checked
                                Case 4
                                    forwmode = 5
                                    forwtype = 6
                                    istrue = Diversion_chkNoAnswerExtern.Checked
                            End Select

                        End If

                        ' An external target gets only the direct step. An internal one gets all
                        ' five, so the sequence ends at counter 5.
                        If forwardexternflag Then
                            BPlastforwarditem = 1
                        Else
                            BPlastforwarditem = 5
                        End If

                        If BPlastforwarditem = 1 Then
                            forwmode = 0
                            forwtype = 0
                            istrue = Diversion_chkDirect.Checked

                        End If

                        ' The sequence sends for counters 0 to 4. The tick at counter 5 only sends
                        ' the query.
                        If forwardcounter <= 4 Then
                            If forwardinginfo = 0 Then
                                forwoff = 0
                            Else

                                If istrue Then
                                    forwoff = 255
                                Else
                                    forwoff = 0
                                End If

                            End If
                            forwtarget = forwardtarget
                            If [friend] = True Or istrue = True Or (forwardexternflag = False) Then
                                ' Conditional types are sent only for targets short enough to be
                                ' internal. Type 0 is always sent, so a long target sends nothing
                                ' for them and the tick only advances.
                                If (forwtype = 0 Or Len(forwtarget) <= SettingsBS.intMaxDigitInternalNumber) Then


                                    temp = True


                                    If temp = False Then
                                        forwtarget = forwtarget & Chr(0)

                                        If forwtype = 0 And forwoff = 0 Then
                                            forwtarget = Chr(0)
                                        End If

                                        id = goTSAPI.ForwardingDevice(gForwardPhoneData.Number, forwtarget, forwtype, CBool(forwoff))
                                        log_add("Set Forwarding:   ForwType: " & forwtype & "  OnOff: " & forwoff & "  Target: " & forwtarget, True)
                                        goTSAPI.WaitforInvokeID = id

                                    Else

                                        BSInvokeID = BSInvokeID + 1
                                        ' Unlike the MDE case, the device's server is sent as
                                        ' stored, even when it is empty.
                                        oTCPConnection.SocketClient.Send("REQFORWARD," & strResponseKey & "," & gForwardPhoneData.Number & "," & gForwardPhoneData.Server & "," & BSInvokeID & "," & forwtype & "," & forwoff & "," & forwtarget & vbCr)
                                        oTCPConnection.WaitForResponseBS(BSInvokeID, 10)


                                        ForwardTimer.Start()

                                    End If


                                End If
                            End If
                        End If

                        ' Same end rule as MDE. Internal runs stop after five sends, external ones
                        ' after one, or earlier on a negative WaitforInvokeID.
                        If forwardcounter >= BPlastforwarditem Or goTSAPI.WaitforInvokeID < 0 Then

                            goTSAPI.WaitforInvokeID = 0
                            forwardcounter = 0

                            ForwardTimer.Stop()

                            temp = True

                            If temp = False Then
                                id = goTSAPI.ForwardingQuery(gForwardPhoneData.Number)
                            Else
                                'Begin TCPIp communication
                                Try
                                    BSInvokeID = BSInvokeID + 1
                                    oTCPConnection.SocketClient.Send("REQFORWARDQUERY," & strResponseKey & "," & gForwardPhoneData.Number & "," & gForwardPhoneData.Server & vbCr)
                                Catch ex As Exception
                                End Try
                            End If


                        Else
                            ' A step that sent nothing still goes on to the next one.
                            ForwardTimer.Start()
                        End If

                        forwardcounter = forwardcounter + 1

                        ' Jumping to 5 makes the next tick of a single-step run skip sending and
                        ' go straight to the query.
                        If BPlastforwarditem = 1 Then
                            forwardcounter = 5
                        End If

                End Select


            End If

        Catch
        End Try
    End Sub
#End Region

End Class
