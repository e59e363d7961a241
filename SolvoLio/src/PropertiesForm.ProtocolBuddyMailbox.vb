' Handles the Outlook folder picker, keeps the H323 and SIP protocol boxes exclusive, lays out the
' buddy preview panel, drives greeting recording and discovers backstage servers and devices on
' the properties form. The buddy photo mode is stored in intBuddyPhotoBehaviour by the photo combo
' and read later by the panel's mouse-enter and mouse-leave handlers. Greeting control starts in
' UM_Initiate_VoiceMessageControl, which builds and names the toolbar items. Clicks are then
' routed by item name to UM_VoiceMessageControlling, which acts on goTSAPI's UMSessionState and
' UMhavemessagerecorded and finishes through UM_SetGreetingButtons. Server discovery sends UDP
' requests to port 2621 and refills the device combo from the chosen server.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Math

Imports Microsoft.Win32
Imports CustomPanelControl


#End Region


Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form


#Region "Class variables"
#End Region

#Region "Global class-wide variables"

#End Region


#Region "Phonebook - Outlook"
    ''' <summary>
    ''' Stores the picked Outlook folder's EntryID and name in the phonebook text boxes. The pick
    ''' and the assignment are in separate Try blocks, so a failed pick is logged and then reported
    ''' a second time by the assignment block.
    ''' </summary>
    Private Sub Phonebook_cmdOLFolderName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_cmdOLFolderName.Click
        ' Stays Nothing if PickFolder throws. Reading EntryID from Nothing then raises, the second
        ' Catch logs it, and both text boxes keep their old values.
        Dim objNewOLFolder As Object = Nothing

        ' Connects to Outlook on demand, so the picker works even if no session has been opened
        ' yet.
        If gobjNameSpace Is Nothing Then Call OutlookConnect(True, enumOLIntegration.ALL)

        'Pick folder using outlook
        Try
            objNewOLFolder = gobjNameSpace.PickFolder
        Catch err As Exception
            log_add("OUTLOOK", "Cannot pick folder: " & err.Message)
        End Try

        'Assign new folder name and EntryID
        Try
            ' Late-bound access: the folder is typed Object, so EntryID and name are resolved at
            ' run time and a wrong object type fails here rather than at compile time.
            Me.Phonebook_txtOLFolderID.Text = objNewOLFolder.EntryID
            Me.Phonebook_txtOLFolderName.Text = objNewOLFolder.name
        Catch err As Exception
            log_add("OUTLOOK", "Cannot assign folder name or EntryID: " & err.Message)
        End Try
    End Sub


#End Region


    Private Sub Protocol_chkH323_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkH323.CheckedChanged
        ' Only a check acts. Unchecking the other boxes runs their own CheckedChanged handlers
        ' with Checked False, so the If there is skipped and nothing cascades back.
        If CBool(sender.Checked) = True Then
            'uncheck others
            Me.Protocol_chkSIP.Checked = False
            Me.Protocol_chkTAPIModem.Checked = False
            Me.Protocol_chkPhysicalPhone.Checked = False
        End If
    End Sub

    Private Sub Protocol_chkSIP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkSIP.CheckedChanged
        ' Same exclusivity rule as the H323 handler: checking SIP clears H323, TAPI modem and
        ' physical phone.
        If CBool(sender.Checked) = True Then
            'uncheck others 
            Me.Protocol_chkH323.Checked = False
            Me.Protocol_chkTAPIModem.Checked = False
            Me.Protocol_chkPhysicalPhone.Checked = False
        End If
    End Sub

    Private Sub SIP_lblProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIP_lblProxy.Click

    End Sub

    Private Sub SIP_txtProxy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIP_txtProxy.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


#Region "Buddy list"

    ''' <summary>
    ''' Places the status icons at the bottom of the buddy preview panel and sets their images and
    ''' visibility from the first cell of rows 0 to 3 of Buddy_GridVisible. Each block has its own
    ''' Try, so a missing image key or grid row skips only that icon.
    ''' </summary>
    Private Sub Buddy_checkVisibilityIcons()
        Try
            ' Three 24x24 icons run left to right with 6 px gaps. With a panel height of 100, Top
            ' is 100 - 24 - 2 = 74, and the Left values are 6, 36 (6 + 24 + 6) and 66.
            Buddy_picDiversion.Width = 24
            Buddy_picDiversion.Height = 24
            Buddy_picDiversion.Top = Me.Buddy_CustomPanel.Height - Buddy_picDiversion.Height - 2
            Buddy_picDiversion.Left = 6

            Buddy_picInfo.Width = 24
            Buddy_picInfo.Height = 24
            Buddy_picInfo.Top = Buddy_picDiversion.Top
            Buddy_picInfo.Left = Buddy_picDiversion.Left + Buddy_picDiversion.Width + 6

            Buddy_picCalendar.Width = 24
            Buddy_picCalendar.Height = 24
            Buddy_picCalendar.Top = Buddy_picDiversion.Top
            Buddy_picCalendar.Left = Buddy_picInfo.Left + Buddy_picInfo.Width + 6

            Buddy_picLoggedOn.Top = Buddy_picDiversion.Top
            Buddy_picLoggedOn.Width = 32
            Buddy_picLoggedOn.Height = 32
            ' The 32x32 logged-on icon sits at the right and bottom edges. With a 200x100 panel it
            ' gets Left 200 - 32 + 6 = 174 and, from the next line, Top 100 - 32 + 5 = 73, which
            ' overrides the Top copied above.
            Buddy_picLoggedOn.Left = Me.Buddy_CustomPanel.Width - Buddy_picLoggedOn.Width + 6
            Buddy_picLoggedOn.Top = Me.Buddy_CustomPanel.Height - Buddy_picLoggedOn.Height + 5
        Catch
        End Try

        Try
            Buddy_picDiversion.Image = MainWindow.ImageListGeneral24.Images("DIVERSION")
            ' The grid cell value is combined with the backstage-server checkbox, so diversion,
            ' info and logged-on only show when that box is checked. Calendar, in row 2, ignores
            ' it.
            Buddy_picDiversion.Visible = Me.Buddy_GridVisible.Rows(0).Cells(0).Value And Me.Protocol_chkBackStageServer.Checked
            Buddy_picDiversion.Invalidate()
        Catch
        End Try

        Try
            Buddy_picInfo.Image = MainWindow.ImageListGeneral24.Images("INFO")
            Buddy_picInfo.Visible = Me.Buddy_GridVisible.Rows(1).Cells(0).Value And Me.Protocol_chkBackStageServer.Checked
            Buddy_picInfo.Invalidate()
        Catch
        End Try

        Try
            Buddy_picCalendar.Image = MainWindow.ImageListGeneral24.Images("CALENDAR")
            Buddy_picCalendar.Visible = Me.Buddy_GridVisible.Rows(2).Cells(0).Value
        Catch
        End Try

        Try
            Buddy_picLoggedOn.Image = MainWindow.ImageListGeneral15_Buddy.Images("MAN")
            Buddy_picLoggedOn.Visible = Me.Buddy_GridVisible.Rows(3).Cells(0).Value And Me.Protocol_chkBackStageServer.Checked
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Converts the combo text into a photo mode from 0 to 4 by comparing it with the item texts.
    ''' Text that matches no item leaves intBuddyPhotoBehaviour unchanged, and the second Select
    ''' then reapplies the previous mode.
    ''' </summary>
    Private Sub Buddy_cboPhoto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buddy_cboPhoto.SelectedIndexChanged
        Select Case Me.Buddy_cboPhoto.Text
            Case Me.Buddy_cboPhoto.Items(0).ToString
                'no photo
                intBuddyPhotoBehaviour = 0
            Case Me.Buddy_cboPhoto.Items(1).ToString
                'photo: always, stretching
                intBuddyPhotoBehaviour = 1
            Case Me.Buddy_cboPhoto.Items(2).ToString
                'photo: always, zooming
                intBuddyPhotoBehaviour = 2
            Case Me.Buddy_cboPhoto.Items(3).ToString
                'photo: MouseOver, stretching
                intBuddyPhotoBehaviour = 3
            Case Me.Buddy_cboPhoto.Items(4).ToString
                'photo: MouseOver, zooming
                intBuddyPhotoBehaviour = 4
        End Select

        ' Modes 1 and 2 show the sample photo at once. Modes 3 and 4 clear the image but still set
        ' stretch or zoom, so the mouse-enter handler only has to assign the image. Mode 0 keeps
        ' whatever behaviour was set before.
        Select Case intBuddyPhotoBehaviour
            Case 0
                Me.Buddy_CustomPanel.ForeGroundImage = Nothing
            Case 1
                Me.Buddy_CustomPanel.ForeGroundImage = Me.Buddy_picSamplePhoto.Image
                Me.Buddy_CustomPanel.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Stretch
            Case 2
                Me.Buddy_CustomPanel.ForeGroundImage = Me.Buddy_picSamplePhoto.Image
                Me.Buddy_CustomPanel.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Zoom
            Case 3
                Me.Buddy_CustomPanel.ForeGroundImage = Nothing
                Me.Buddy_CustomPanel.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Stretch
            Case 4
                Me.Buddy_CustomPanel.ForeGroundImage = Nothing
                Me.Buddy_CustomPanel.ForeGroundImageBehaviour = CustomPanelControl.CustomPanel.enumBehaviour.Zoom
        End Select
        Me.Buddy_CustomPanel.Repaint()

        Me.Buddy_CustomPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' In the mouse-over modes 3 and 4, hovering shows the sample photo. The matching MouseLeave
    ''' handler removes it again.
    ''' </summary>
    Private Sub Buddy_CustomPanel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_CustomPanel.MouseEnter
        Try
            Select Case intBuddyPhotoBehaviour
                Case 3, 4
                    Me.Buddy_CustomPanel.ForeGroundImage = Me.Buddy_picSamplePhoto.Image
                    Me.Buddy_CustomPanel.Invalidate()
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Maps VoiceCommand (RECORD, STOP, PLAY, DELETE, ACTIVATE) to goTSAPI streaming requests for
    ''' the greeting chosen in Mailbox_cboGreetings. The command sent depends on UMSessionState and
    ''' UMhavemessagerecorded. Everything runs inside one Try with an empty Catch, so an exception
    ''' ends the command partway, possibly before the state reset and button refresh at its end.
    ''' </summary>
    Sub UM_VoiceMessageControlling(ByVal VoiceCommand As String)
        ' Defaults to 0 when the combo text matches none of its first four items. This relies on
        ' the item order built in UM_Initiate_VoiceMessageControl.
        Dim intMailbox As Long
        Dim dblStartSeconds As Double

        Try
            With Me.Mailbox_cboGreetings
                Select Case .Text
                    Case .Items(0).ToString
                        'OGM
                        intMailbox = 0
                    Case .Items(1).ToString
                        'aNa mailbox
                        intMailbox = 1
                    Case .Items(2).ToString
                        'Vacation
                        intMailbox = 2
                    Case .Items(3).ToString
                        'Temp Diverted
                        intMailbox = 3
                End Select
            End With
        Catch
        End Try

        Try
            Select Case VoiceCommand
                Case "RECORD"
                    'set device on same mailbox in case we are NOT in recording mode ATM
                    If goTSAPI.UMSessionState = 0 Then
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.PlayGreeting, ""), 20)
                    End If
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "4", 5, intMailbox, ""), 5)
                Case "STOP"
                    ' Only states 2 and 3 send anything. In state 2 the request depends on whether
                    ' a message has been recorded; state 3 always sends "5". Other states ignore
                    ' STOP.
                    Select Case goTSAPI.UMSessionState
                        Case 2
                            If goTSAPI.UMhavemessagerecorded = True Then
                                goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                            Else
                                goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "2", 5, intMailbox, ""), 5)
                            End If
                        Case 3
                            goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                    End Select
                Case "PLAY"
                    If goTSAPI.UMSessionState = 0 Then
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.PlayGreeting, ""), 20)
                    End If
                    If goTSAPI.UMhavemessagerecorded = True Then
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "6", 5, intMailbox, ""), 5)
                    Else
                        ' With no recorded message, Clear is enabled before playback starts.
                        Me.UMTSI_Clear.Enabled = True
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "1", 5, intMailbox, ""), 5)
                    End If
                Case "DELETE"
                    ' An active session is first stopped the same way as STOP. The loop then waits
                    ' up to 5 seconds of DateAndTime.Timer for state 1, and DoEvents keeps the UI
                    ' pumping so the state can change, before "8" is sent. From state 0 only the
                    ' reset below runs.
                    If goTSAPI.UMSessionState <> 0 Then
                        Select Case goTSAPI.UMSessionState
                            Case 2
                                If goTSAPI.UMhavemessagerecorded = True Then
                                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                                Else
                                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "2", 5, intMailbox, ""), 5)
                                End If
                            Case 3
                                goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                        End Select
                        dblStartSeconds = DateAndTime.Timer
                        While goTSAPI.UMSessionState <> 1 And DateAndTime.Timer - dblStartSeconds < 5
                            Application.DoEvents()
                        End While
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "8", 5, intMailbox, ""), 5)
                    End If
                    ' Always ends by stopping the record stream, forcing state 0 and clearing the
                    ' recorded flag locally, then refreshing the buttons for state 0.
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
                    goTSAPI.UMSessionState = 0
                    goTSAPI.UMhavemessagerecorded = False
                    UM_SetGreetingButtons(goTSAPI.UMSessionState)
                Case "ACTIVATE"
                    ' Only a recorded message is saved, with "14" after the same stop-and-wait
                    ' sequence as DELETE. Either way the session is then reset to state 0.
                    If goTSAPI.UMhavemessagerecorded = True Then
                        Select Case goTSAPI.UMSessionState
                            Case 2
                                If goTSAPI.UMhavemessagerecorded = True Then
                                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                                Else
                                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "2", 5, intMailbox, ""), 5)
                                End If
                            Case 3
                                goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "5", 5, intMailbox, ""), 5)
                        End Select
                        dblStartSeconds = DateAndTime.Timer
                        While goTSAPI.UMSessionState <> 1 And DateAndTime.Timer - dblStartSeconds < 5
                            Application.DoEvents()
                        End While
                        goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "14", 5, intMailbox, ""), 5)       'save
                    End If
                    goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
                    goTSAPI.UMSessionState = 0
                    goTSAPI.UMhavemessagerecorded = False
                    UM_SetGreetingButtons(goTSAPI.UMSessionState)
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets toolbar state from curUMState. State 0 disables Clear and Stop, 1 enables only Clear,
    ''' and 2 or 3 enable both. Save always follows Clear. Values outside 0 to 3 leave the buttons
    ''' unchanged.
    ''' </summary>
    Sub UM_SetGreetingButtons(ByVal curUMState As Long)
        Try
            Select Case curUMState
                Case 0
                    Me.UMTSI_Clear.Enabled = False
                    Me.UMTSI_Stop.Enabled = False
                Case 1
                    Me.UMTSI_Clear.Enabled = True
                    Me.UMTSI_Stop.Enabled = False
                Case 2, 3
                    Me.UMTSI_Clear.Enabled = True
                    Me.UMTSI_Stop.Enabled = True
            End Select
            Me.UMTSI_Save.Enabled = Me.UMTSI_Clear.Enabled
        Catch
        End Try
        Try
            ' State 3 starts the blink timer from RED, so the first tick switches to the orange
            ' image. States 0 to 2 stop the timer and restore the red image, so blinking never
            ' stops on orange.
            Select Case curUMState
                Case 3
                    'recording
                    Me.UMTSI_Record.Tag = "RED"
                    Me.UMTSI_Record_Timer.Start()
                Case 0, 1, 2
                    Me.UMTSI_Record_Timer.Stop()
                    Me.UMTSI_Record.Tag = "RED"
                    Me.UMTSI_Record.Image = MainForm.ImageListGeneral16.Images("RECORD")
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the greeting toolbar and must run before any toolbar click. The click handler matches
    ''' items by the Name values set here.
    ''' </summary>
    Sub UM_Initiate_VoiceMessageControl()
        Me.Mailbox_grpGeneral.Controls.Add(Me.UMToolStrip)
        ' True only when the PBX setting is not "MDE", goTSAPI exists, Mailbox_chkUsed is checked
        ' and the protocol is not SIP. It enables the combo, its label and the toolbar.
        Dim blnActiveMailbox As Boolean = False

        Select Case SettingsBS.strPBX
            Case "MDE"
            Case Else
                If Not goTSAPI Is Nothing Then
                    If Me.Mailbox_chkUsed.Checked = True Then blnActiveMailbox = True
                End If
        End Select

        Select Case protocolvar
            Case enumProtocol.SIP
                blnActiveMailbox = False
        End Select

        ' The order of these four items must stay as it is, because UM_VoiceMessageControlling
        ' maps item indexes 0 to 3 to the mailbox number sent with each request. Every ampersand
        ' is removed from the resource strings.
        Me.Mailbox_cboGreetings.Items.Clear()
        Me.Mailbox_cboGreetings.Items.Add(arrRes(SettingsBS.resvar, 531).Replace("&", ""))
        Me.Mailbox_cboGreetings.Items.Add(arrRes(SettingsBS.resvar, 529).Replace("&", ""))
        Me.Mailbox_cboGreetings.Items.Add(arrRes(SettingsBS.resvar, 530).Replace("&", ""))
        Me.Mailbox_cboGreetings.Items.Add(arrRes(SettingsBS.resvar, 148).Replace("&", ""))

        Me.Mailbox_cboGreetings.SelectedIndex = 0
        Me.Mailbox_cboGreetings.Enabled = blnActiveMailbox
        Me.Mailbox_lblGreetings.Enabled = blnActiveMailbox

        Me.UMToolStrip.Items.Add(Me.UMTSI_Record)
        Me.UMToolStrip.Items.Add(Me.UMTSI_Stop)
        Me.UMToolStrip.Items.Add(Me.UMTSI_Play)
        Me.UMToolStrip.Items.Add(Me.UMTSI_Save)
        Me.UMToolStrip.Items.Add(Me.UMTSI_Clear)
        Me.UMToolStrip.Dock = DockStyle.None
        ' Places the toolbar 30 px to the right of the greeting combo, at the same top. Docking is
        ' switched off first so the Location takes effect.
        Me.UMToolStrip.Location = New Point(Mailbox_cboGreetings.Left + Mailbox_cboGreetings.Width + 30, Mailbox_cboGreetings.Top)
        Me.UMToolStrip.Renderer = New MainForm.Renderer_OKCancel
        Me.UMToolStrip.Enabled = blnActiveMailbox

        Me.UMTSI_Record.Name = "UMTSI_Record"
        Me.UMTSI_Record.Text = "Record" & Chr(34)
        Me.UMTSI_Record.Image = MainForm.ImageListGeneral16.Images("RECORD")
        Me.UMTSI_Record.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.UMTSI_Record.AutoToolTip = True
        Me.UMTSI_Stop.Name = "UMTSI_Stop"
        Me.UMTSI_Stop.Text = "Stop"
        Me.UMTSI_Stop.Image = MainForm.ImageListGeneral16.Images("STOP")
        Me.UMTSI_Stop.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.UMTSI_Stop.AutoToolTip = True
        ' These starting states are not the ones UM_SetGreetingButtons gives for state 0: Clear
        ' starts enabled here, and only Stop and Save start disabled.
        Me.UMTSI_Stop.Enabled = False
        Me.UMTSI_Play.Name = "UMTSI_Play"
        Me.UMTSI_Play.Text = "Play"
        Me.UMTSI_Play.Image = MainForm.ImageListGeneral16.Images("PLAY")
        Me.UMTSI_Play.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.UMTSI_Play.AutoToolTip = True
        Me.UMTSI_Play.Enabled = True
        Me.UMTSI_Save.Name = "UMTSI_Save"
        Me.UMTSI_Save.Text = "Save"
        Me.UMTSI_Save.Image = MainForm.ImageListGeneral16.Images("SAVE")
        Me.UMTSI_Save.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.UMTSI_Save.AutoToolTip = True
        Me.UMTSI_Save.Enabled = False
        Me.UMTSI_Clear.Name = "UMTSI_Clear"
        Me.UMTSI_Clear.Text = "Clear"
        Me.UMTSI_Clear.Image = MainForm.ImageListGeneral16.Images("DELETE")
        Me.UMTSI_Clear.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.UMTSI_Clear.AutoToolTip = True
        Me.UMTSI_Clear.Enabled = True

        ' With a 500 ms tick, the record icon swaps colour twice a second while recording.
        Me.UMTSI_Record_Timer.Interval = 500
    End Sub

    ''' <summary>
    ''' Removes the photo on leave in modes 0, 3 and 4. Modes 1 and 2 keep their always-shown photo.
    ''' </summary>
    Private Sub Buddy_CustomPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_CustomPanel.MouseLeave
        Try
            Select Case intBuddyPhotoBehaviour
                Case 0, 3, 4
                    Me.Buddy_CustomPanel.ForeGroundImage = Nothing
                    Me.Buddy_CustomPanel.Invalidate()
            End Select
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Repaints the tab control after the splitter moves so it redraws at its new size.
    ''' </summary>
    Private Sub SplitContainer2_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        Profile_TabControl.Invalidate()

    End Sub

    Private Sub SplitContainer3_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer3.SplitterMoved
        Phonebook_TabControl.Invalidate()
    End Sub

    Private Sub UMTSI_Record_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UMTSI_Record_Timer.Tick
        Try
            ' The Tag holds the current colour. Each tick swaps both the Tag and the image, so the
            ' two always change together.
            If UMTSI_Record.Tag = "RED" Then
                UMTSI_Record.Tag = "ORANGE"
                UMTSI_Record.Image = MainForm.ImageListGeneral16.Images("RECORDORANGE")
            Else
                UMTSI_Record.Tag = "RED"
                UMTSI_Record.Image = MainForm.ImageListGeneral16.Images("RECORD")
            End If
            UMTSI_Record.Invalidate()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches by item Name. Save sends ACTIVATE and Clear sends DELETE.
    ''' </summary>
    Private Sub UMToolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles UMToolStrip.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case UMTSI_Record.Name
                    UM_VoiceMessageControlling("RECORD")
                Case UMTSI_Play.Name
                    UM_VoiceMessageControlling("PLAY")
                Case UMTSI_Stop.Name
                    UM_VoiceMessageControlling("STOP")
                Case UMTSI_Save.Name
                    UM_VoiceMessageControlling("ACTIVATE")
                Case UMTSI_Clear.Name
                    UM_VoiceMessageControlling("DELETE")
            End Select
        Catch
        End Try
    End Sub

    Private Sub Mailbox_cboGreetings_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mailbox_cboGreetings.SelectionChangeCommitted
        UMTSI_Play.AutoToolTip = True
        UMTSI_Record.AutoToolTip = True
        UMTSI_Clear.AutoToolTip = True
    End Sub

    Private Sub Panel_Mailbox_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel_Mailbox.VisibleChanged

    End Sub

    ''' <summary>
    ''' Clears the server combo and BSServerList before broadcasting LOOKUPRASERVER, so results from
    ''' an earlier detection do not remain.
    ''' </summary>
    Private Sub Protocol_cmdDetectBSServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cmdDetectBSServer.Click
        'Clear previous list before starting new detection
        Try
            Protocol_cboBackStageServer.Items.Clear()
            BSServerList.Clear()
            UDP1.UDP_Send(SettingsBS.DetectBroadcastAddress, 2621, "LOOKUPRASERVER")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every text change, including each typed character. Each time it clears the TSAPI
    ''' server combo and DeviceList and sends GETDEVICELIST to the host named in the text.
    ''' </summary>
    Private Sub Protocol_cboBackStageServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cboBackStageServer.TextChanged
        'If Backstage Server name is changed, refresh list of devices
        Try
            Protocol_cboTSAPIServer.Items.Clear()
            DeviceList.Clear()

            UDP1.UDP_Send(Protocol_cboBackStageServer.Text, 2621, "GETDEVICELIST")

            If Protocol_cboBackStageServer.Text.Trim.Length = 0 Then
                Protocol_cboTSAPIServer.DropDownStyle = ComboBoxStyle.DropDown
            Else
                Protocol_cboTSAPIServer.DropDownStyle = ComboBoxStyle.DropDown
            End If
        Catch
        End Try
    End Sub

    Private Sub Protocol_cboTSAPIServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cboTSAPIServer.SelectedIndexChanged
        Protocol_DeviceEnterShowCheck()
    End Sub


    ''' <summary>
    ''' Both this handler and the SelectedIndexChanged handler call Protocol_DeviceEnterShowCheck,
    ''' so one selection can run the check twice. Here the device combo is refilled first.
    ''' </summary>
    Private Sub Protocol_cboTSAPIServer_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_cboTSAPIServer.SelectedValueChanged
        Try
            Protocol_cboDevice.Items.Clear()
            FillDevice()
        Catch
        End Try
        Protocol_DeviceEnterShowCheck()
    End Sub

    ''' <summary>
    ''' Clears the device combo, then lets modUDP.AddDevicesToCombo fill it for the server named in
    ''' Protocol_cboTSAPIServer. Failures are ignored and may leave the combo empty.
    ''' </summary>
    Private Sub FillDevice()
        Try
            Protocol_cboDevice.Items.Clear()
            modUDP.AddDevicesToCombo(Protocol_cboDevice, Protocol_cboTSAPIServer.Text)
        Catch
        End Try
    End Sub
End Class
