' Fills the preferences window from the current settings object SettingsBS when the form loads,
' one settings page after another: protocol, H.323, SIP, phone, mailbox, presence, buddy,
' phonebook, numbering plan, SMS, profile, power dialer, application, colour, language and update.
' It first sizes the window from where the email group ends. It then sends a GETPROFILE request
' over the shared TCP connection and keeps a clone of SettingsBS in SettingsBS_Saved, and after
' that writes each stored value into its control. The loading flag is True from the start until
' the pages are filled. Nearly every step sits in a Try with an empty Catch, so a failing step is
' skipped and loading goes on; one large Try wraps most pages, so an exception not caught inside
' it skips every page after it.
Imports System.Net

Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the form's Load event and is where the controls get their starting values. It reads
    ''' SettingsBS and writes its values into the controls. It also sets loading,
    ''' ProfileDataReceived, SettingsBS_Saved and two buddy fields, and it writes back into
    ''' SettingsBS when the stored font size is zero.
    ''' </summary>
    Private Sub PropertiesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' FontsizeFactor is used as the window width in pixels, not as a font factor: 1000 when
        ' large fonts are detected, 800 otherwise.
        Dim FontsizeFactor As Integer
        Dim newheight As Integer
        Dim MainheigthProperties As Integer = 0
        Dim boolLargeFonts As Boolean = False
        Dim GridRow As DataGridViewRow = Nothing
        Dim fontstyle As FontStyle

        ' loading is set before any control is touched and reset to False near the end, so it is
        ' True while the many Checked, Text and SelectedIndex assignments below run.
        loading = True

        ' Only the first top-level node tagged OTHERS is removed; Exit For right after Remove
        ' stops the For Each before it moves on over a collection that has just changed.
        For Each nodeM As TreeNode In TreeView1.Nodes
            If nodeM.Tag = "OTHERS" Then
                nodeM.Remove()
                Exit For
            End If
        Next

        Dim boolPowerDialer As Boolean = False
        If boolPowerDialer Then
            Try
                If (modApplication.SettingsBS.Feature And EnumFeature.POWERDIALER) Then
                Else
                    For Each nodeM As TreeNode In TreeView1.Nodes
                        If nodeM.Tag = "OTHERS" Then
                            For Each node As TreeNode In nodeM.Nodes
                                If node.Tag = "POWERDIALER" Then
                                    node.Remove()
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            Try
                Select Case modApplication.SettingsBS.strPBX
                    Case "BCM"
                        For Each nodeM As TreeNode In TreeView1.Nodes
                            If nodeM.Tag = "PHONE" Then
                                For Each node As TreeNode In nodeM.Nodes
                                    If node.Tag = "MAILBOX" Then
                                        node.Remove()
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Case Else
                End Select
            Catch

            End Try
        End If

        ' Value 0 shows the device, codec and quality groups; value 1 shows the security and
        ' audio/video groups instead. Any other value leaves visibility as the designer set it.
        Select Case modApplication.SettingsBS.SIPInternalMethod
            Case 0
                SIP_grpAudioVideoDevice.Visible = True
                SIP_grpCodec.Visible = True
                SIP_grpQuality.Visible = True
                SIP_grpSecurity.Visible = False
                SIP_grpAudioVideo.Visible = False
            Case 1
                SIP_grpAudioVideoDevice.Visible = False
                SIP_grpCodec.Visible = False
                SIP_grpQuality.Visible = False
                SIP_grpSecurity.Visible = True
                SIP_grpAudioVideo.Visible = True

        End Select

        ' The TLG checkbox is disabled on every load, whatever the stored settings are.
        SIP_chkTLG.Enabled = False

        Try
            Me.Text = "Preferences"
            ' The captions of the two PBX radio buttons depend on the brand; brands not listed
            ' here keep the designer captions.
            Select Case modApplication.Brand
                Case modApplication.enumBrand.BRAND_AASTRA

                    Protocol_radPBX_MDE.Text = "Aastra MD Evolution"
                    Protocol_radPBX_BP.Text = "Aastra BusinessPhone"

                Case modApplication.enumBrand.BRAND_ERICSSON


                    Protocol_radPBX_MDE.Text = "Ericsson MD Evolution"
                    Protocol_radPBX_BP.Text = "Ericsson BusinessPhone"

            End Select

        Catch

        End Try

        Try


            ' The logged font size is read from one label and only goes to the internal log; the
            ' size decision below uses the layout instead.
            modApplication.log_add("INTERN", "Properties Font Size = " & Phone_lblHotkeyDial.Font.Size)


            ' The bottom edge of the email group measures how tall the phone page's layout came
            ' out; past 520 pixels the layout is treated as large fonts.
            MainheigthProperties = Phone_grpEmail.Top + Phone_grpEmail.Height

            If MainheigthProperties > 520 Then
                boolLargeFonts = True

                FontsizeFactor = 1000


            Else
                FontsizeFactor = 800

            End If

            ' The height is that bottom plus 150 pixels. Example: bottom 560 gives width 1000 and
            ' height 710; bottom 480 gives width 800 and height 630.
            newheight = MainheigthProperties + 110 + 40
            modApplication.log_add("INTERN", "Bottom of  Phone_grpEmail = " & MainheigthProperties & "  -->large fonts = " & boolLargeFonts)

        Catch

        End Try

        Try


            ' ProfileDataReceived is cleared before the GETPROFILE request goes out. The request
            ' carries the response key, device and server name, separated by commas and ended by a
            ' carriage return.
            ProfileDataReceived = False
            oTCPConnection.SocketClient.Send("GETPROFILE," & modApplication.strResponseKey & "," & SettingsBS.devicevar & "," & SettingsBS.servernamevar & Chr(13))
        Catch ex As Exception


            ' If sending throws, the flag is set back to True, so it does not stay False while
            ' waiting for a reply that was never requested.
            ProfileDataReceived = True
        End Try

        ' This Try spans almost every page below. Any exception not caught by an inner Try ends it
        ' and skips all later pages, but the splitter and panel colour steps after it still run.
        Try

            ' If the sizing Try above failed, FontsizeFactor and newheight still hold their
            ' default 0 when used here.
            Me.Size = New Drawing.Size(FontsizeFactor, newheight)


            SettingsBS_Saved = New clsStructINISettings
            ' The clone of SettingsBS is stored before any page is filled; the object created on
            ' the line above is replaced at once.
            SettingsBS_Saved = CType(SettingsBS.Clone(), clsStructINISettings)



            HeaderProperties.Visible = True

            ' Every page control in the right panel except CustomPanel1 is hidden and docked to
            ' fill, so whichever page is shown later takes up the whole panel.
            For Each c As Control In Me.SplitContainer1.Panel2.Controls
                If c.Name <> "CustomPanel1" Then

                    c.Visible = False

                    c.Dock = DockStyle.Fill
                End If


            Next

            ' The tree gets the normal font and is fully expanded before the localized texts are
            ' loaded.
            Me.TreeView1.Font = MyFonts.FontNormal
            Me.TreeView1.ExpandAll()
            modResourceLoad.load_PropertiesWindow()

            Me.ResumeLayout()


            Try

                ' The three context menus take the main window's renderer and background colour.
                ' This inner Try keeps a failure here from ending the outer Try.
                Profile_ContextMenuStrip.Renderer = New MainForm.myRenderer2

                Profile_ContextMenuStrip.BackColor = modApplication.MainWindow.ContextMenuStripView.BackColor

                Profile_ContextMenuStripCopy.Renderer = New MainForm.myRenderer2

                Profile_ContextMenuStripCopy.BackColor = modApplication.MainWindow.ContextMenuStripView.BackColor

                Phonebook_ContextMenuStrip.Renderer = New MainForm.myRenderer2

                Phonebook_ContextMenuStrip.BackColor = modApplication.MainWindow.ContextMenuStripView.BackColor

            Catch

            End Try

            Protocol_cboDevice.Text = SettingsBS.devicevar
            ' The label is moved into Panel_Protocol. The combo's Left and Top are relative to the
            ' server group, so the group's offset must be added to place the label next to the
            ' combo.
            Protocol_lblEnterDevice.Parent = Panel_Protocol
            ' Example: group Left 10, combo Left 100 and Width 150 give 265, which is five pixels
            ' right of the combo. The label's Top is placed five pixels above the combo's top.
            Protocol_lblEnterDevice.Left = Protocol_grpServer.Left + Protocol_cboDevice.Left + Protocol_cboDevice.Width + 5
            Protocol_lblEnterDevice.Top = Protocol_grpServer.Top + Protocol_cboDevice.Top - 5
            Protocol_lblEnterDevice.Width = 250
            Protocol_lblEnterDevice.BringToFront()

            Protocol_chkBackStageServer.Checked = SettingsBS.UseRAServer


            ' The device combo can be edited only when the password status is SUPERUSER; every
            ' other status locks it.
            If modApplication.PasswordStatus = PasswordForm.enumPWTyp.SUPERUSER Then
                Protocol_cboDevice.Enabled = True
            Else
                Protocol_cboDevice.Enabled = False

            End If

            Protocol_cmdDetectBSServer.Image = modApplication.MainWindow.ImageListGeneral16.Images("SEARCH")



            ' Only "MDE" selects the MDE radio; any other value, including an empty one, selects
            ' the BP radio.
            Select Case SettingsBS.strPBX
                Case "MDE"
                    Protocol_radPBX_MDE.Checked = True
                    Protocol_radPBX_BP.Checked = False

                Case Else
                    Protocol_radPBX_BP.Checked = True
                    Protocol_radPBX_MDE.Checked = False

            End Select


            Select Case protocolvar
                ' OK_Button_Click writes TSAPI for TSAPI alone and TAPI for the TAPI modem
                ' (PropertiesForm.OK.vb), so those are the values read back here.
                Case enumProtocol.TSAPI
                    Protocol_chkTSAPI.Checked = True
                    Protocol_chkH323.Checked = False
                    Protocol_chkSIP.Checked = False
                    Protocol_chkTAPIModem.Checked = False
                Case enumProtocol.H323
                    Protocol_chkTSAPI.Checked = False
                    Protocol_chkH323.Checked = True
                    Protocol_chkSIP.Checked = False
                    Protocol_chkTAPIModem.Checked = False
                Case enumProtocol.SIP
                    Protocol_chkTSAPI.Checked = False
                    Protocol_chkH323.Checked = False
                    Protocol_chkSIP.Checked = True
                    Protocol_chkTAPIModem.Checked = False
                Case enumProtocol.TAPIH323
                    Protocol_chkTSAPI.Checked = True
                    Protocol_chkH323.Checked = True
                    Protocol_chkSIP.Checked = False
                    Protocol_chkTAPIModem.Checked = False
                Case enumProtocol.TAPISIP
                    Protocol_chkTSAPI.Checked = True
                    Protocol_chkH323.Checked = False
                    Protocol_chkSIP.Checked = True
                    Protocol_chkTAPIModem.Checked = False
                Case enumProtocol.TAPIMODEM, enumProtocol.TAPI
                    Protocol_chkTSAPI.Checked = False
                    Protocol_chkH323.Checked = False
                    Protocol_chkSIP.Checked = False
                    Protocol_chkTAPIModem.Checked = True

            End Select

            ' This checkbox is checked only for plain TAPI with ControlViaBSServer set; in every
            ' other case it keeps its designer state.
            If protocolvar = enumProtocol.TAPI And SettingsBS.ControlViaBSServer Then
                Protocol_chkBSControl.Checked = True
            End If

            Protocol_chkAutorestart.Checked = SettingsBS.webdialervar

            Protocol_cboBackStageServer.Text = SettingsBS.BSServerNamevar

            'TSAPI Server ComboBox
            Protocol_cboTSAPIServer.Text = SettingsBS.servernamevar

            Mailbox_cboUMServer.Text = SettingsBS.SUMServernamevar
            Mailbox_cboFax.Text = SettingsBS.SUMServerFaxnamevar

            Mailbox_cmdDetectUMServer.Image = modApplication.MainWindow.ImageListGeneral16.Images("SEARCH")

            'H.323 
            H323_txtGatekeeper.Text = SettingsBS.GatekeeperAddressvar
            H323_txtPassword.Text = SettingsBS.GatekeeperLogonvar

            H323_cboAudioIn.Text = SettingsBS.AudioCaptureTerminalvar
            H323_cboAudioOut.Text = SettingsBS.AudioRenderTerminalvar
            H323_cboVideoIn.Text = SettingsBS.VideoCaptureTerminalvar

            ' The tooltips spell out the four quality abbreviations shown on the SIP checkboxes.
            TT_SIP_chkQualityAEC.SetToolTip(SIP_chkQualityAEC, "Acoustic Echo Cancellation")
            TT_SIP_chkQualityAGC.SetToolTip(SIP_chkQualityAGC, "Automatic Gain Control")
            TT_SIP_chkQualityCNG.SetToolTip(SIP_chkQualityCNG, "Comfort Noice Generator")
            TT_SIP_chkQualityVAD.SetToolTip(SIP_chkQualityVAD, "Voice Activity Detection")

            SIP_txtRegistrar.Text = SettingsBS.SIPRegistrar
            SIP_chkProxyRegistrar.Checked = SettingsBS.SIPRegistrarIsProxy
            SIP_txtProxy.Text = SettingsBS.SIPProxy
            SIP_txtPassword.Text = SettingsBS.SIPPassword

            ' FindInStringList searches the comma-separated SIPCodecs string, and a result above 0
            ' counts as found. Boxes are only ever set to True here, so codecs not in the list
            ' keep the designer state.
            If clsGeneral.FindInStringList("G.711 aLaw", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecG711a.Checked = True
            If clsGeneral.FindInStringList("G.711 uLaw", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecG711u.Checked = True

            If clsGeneral.FindInStringList("G.723.1", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecG723_1.Checked = True
            If clsGeneral.FindInStringList("G.729", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecG729.Checked = True
            If clsGeneral.FindInStringList("GSM 6.10", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecGSM610.Checked = True

            If clsGeneral.FindInStringList("iLBC", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodeciLBC.Checked = True

            If clsGeneral.FindInStringList("H.263", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecH263.Checked = True
            If clsGeneral.FindInStringList("H.263_1998", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecH263_1998.Checked = True
            If clsGeneral.FindInStringList("H.264", SettingsBS.SIPCodecs, False, ",") > 0 Then SIP_chkCodecH264.Checked = True


            ' The same found-means-checked rule applies to the four quality flags stored in
            ' SIPQuality.
            If clsGeneral.FindInStringList("AEC", SettingsBS.SIPQuality, False, ",") > 0 Then SIP_chkQualityAEC.Checked = True
            If clsGeneral.FindInStringList("VAD", SettingsBS.SIPQuality, False, ",") > 0 Then SIP_chkQualityVAD.Checked = True
            If clsGeneral.FindInStringList("CNG", SettingsBS.SIPQuality, False, ",") > 0 Then SIP_chkQualityCNG.Checked = True
            If clsGeneral.FindInStringList("AGC", SettingsBS.SIPQuality, False, ",") > 0 Then SIP_chkQualityAGC.Checked = True

            SIP_cboAudioIn.Text = SettingsBS.SIPAudioCaptureTerminalvar

            SIP_cboAudioOut.Text = SettingsBS.SIPAudioRenderTerminalvar
            SIP_cboVideoIn.Text = SettingsBS.SIPVideoCaptureTerminalvar


            'General
            Phone_cboAudioExtern.Text = clsGeneral.ShortenFileName(SettingsBS.ringsignalexternvar, appPath)
            ' Ring signal paths are shown through ShortenFileName with appPath as the base.
            Phone_cboAudioIntern.Text = clsGeneral.ShortenFileName(SettingsBS.ringsignalvar, appPath)

            Try

                ' The advanced audio button is hidden when goTones.DX is Nothing. An exception
                ' while reading it is ignored and leaves the button visible.
                If goTones.DX Is Nothing Then

                    Phone_cmdAudioAdvanced.Visible = False

                End If

            Catch

            End Try

            Phone_chkAutoSelectCommunication.Checked = SettingsBS.AutoSelectCommunication

            Dim i As Integer
            Phone_cboLoop.Items.Clear()
            ' The ring period choices are 0 to 20, which is 21 items; the stored value is then
            ' shown as text.
            For i = 0 To 20
                Phone_cboLoop.Items.Add(i)

            Next

            Phone_cboLoop.Text = SettingsBS.RingPeriodvar.ToString

            ' The call-clears combo shows index 1 when minimizevar is set, otherwise index 0.
            If SettingsBS.minimizevar Then

                Phone_cboCallClears.Text = CStr(Phone_cboCallClears.Items(1))
            Else
                Phone_cboCallClears.Text = CStr(Phone_cboCallClears.Items(0))
            End If

            ' The call-arrives combo shows index 1 for maximizevar, otherwise index 0.
            If SettingsBS.maximizevar Then

                Phone_cboCallArrives.Text = CStr(Phone_cboCallArrives.Items(1))
            Else
                Phone_cboCallArrives.Text = CStr(Phone_cboCallArrives.Items(0))
            End If

            ' When popupimmediatevar is False, this line replaces either choice above with index
            ' 2, so this setting takes precedence over maximizevar.
            If SettingsBS.popupimmediatevar = False Then Phone_cboCallArrives.Text = CStr(Phone_cboCallArrives.Items(2))

            Dim shift As String

            Try

                ' Each hotkey combo gets 25 items: an empty entry, F1 to F12, then F1 to F12
                ' prefixed by resource text 375 and a space.
                Phone_cboHotkeyDial.Items.Clear()
                Phone_cboHotkeyAnswer.Items.Clear()
                Phone_cboHotkeyTransfer.Items.Clear()
                Phone_cboHotkeyDial.Items.Add("")
                Phone_cboHotkeyAnswer.Items.Add("")
                Phone_cboHotkeyTransfer.Items.Add("")
                For i = 1 To 12
                    Phone_cboHotkeyDial.Items.Add("F" & CStr(i))
                    Phone_cboHotkeyAnswer.Items.Add("F" & CStr(i))
                    Phone_cboHotkeyTransfer.Items.Add("F" & CStr(i))
                Next
                For i = 1 To 12
                    Phone_cboHotkeyDial.Items.Add(arrRes(SettingsBS.resvar, 375) & " F" & CStr(i))
                    Phone_cboHotkeyAnswer.Items.Add(arrRes(SettingsBS.resvar, 375) & " F" & CStr(i))
                    Phone_cboHotkeyTransfer.Items.Add(arrRes(SettingsBS.resvar, 375) & " F" & CStr(i))
                Next
                shift = ""

                ' A shift value of 2 adds that prefix. Example: hotkeyshiftvar 2 and hotkeycodevar
                ' "F5" give the prefixed F5 entry; any other shift value gives plain "F5".
                If SettingsBS.hotkeyshiftvar = 2 Then shift = arrRes(SettingsBS.resvar, 375) & " "
                Phone_cboHotkeyDial.Text = shift & SettingsBS.hotkeycodevar
                ' The text is assigned before the style is switched to DropDownList; the answer
                ' and transfer combos follow the same order.
                Phone_cboHotkeyDial.DropDownStyle = ComboBoxStyle.DropDownList
                shift = ""

                If SettingsBS.hotkeyshiftclearvar = 2 Then shift = arrRes(SettingsBS.resvar, 375) & " "
                Phone_cboHotkeyAnswer.Text = shift & SettingsBS.hotkeycodeclearvar
                Phone_cboHotkeyAnswer.DropDownStyle = ComboBoxStyle.DropDownList
                shift = ""
                If SettingsBS.hotkeyshifttransfervar = 2 Then shift = arrRes(SettingsBS.resvar, 375) & " "
                Phone_cboHotkeyTransfer.Text = shift & SettingsBS.hotkeycodetransfervar
                Phone_cboHotkeyTransfer.DropDownStyle = ComboBoxStyle.DropDownList
            Catch

            End Try


            Try

                ' Each SelectedIndex assignment sits in its own Try, so an out-of-range stored
                ' index leaves that one combo unset without stopping the next.
                Phone_cboDoubleClick.SelectedIndex = SettingsBS.MouseDoubleClick
                Phone_cboDoubleClick.DropDownStyle = ComboBoxStyle.DropDownList


            Catch

            End Try


            Try

                Phone_cboFlag.SelectedIndex = SettingsBS.FlagMode

            Catch

            End Try

            Try
                Phone_cboClose.SelectedIndex = SettingsBS.ExitModevar

            Catch

            End Try


            Phone_txtACDPin.Text = SettingsBS.ACDPinvar
            Phone_chkACDPin.Checked = SettingsBS.ACDPinUsed


            Phone_txtEmail.Text = SettingsBS.strMissedEmailAddress
            Phone_chkEmailMissed.Checked = SettingsBS.boolMissedEmailActive

            'Mailbox

            Mailbox_cboType.Items.Clear()
            Mailbox_cboType.Items.Add(arrRes(SettingsBS.resvar, 132))
            Mailbox_cboType.Items.Add(arrRes(SettingsBS.resvar, 133))

            ' Types 0 and 1 leave the mailbox unused; 2 and 3 mark it used and pick the first or
            ' second type entry. Other values change neither control.
            Select Case SettingsBS.intMailboxType
                Case 0, 1 'None

                    Mailbox_chkUsed.Checked = False

                Case 2 'Type 1

                    Mailbox_chkUsed.Checked = True

                    Mailbox_cboType.Text = CStr(Mailbox_cboType.Items(0))

                Case 3 'Type 2

                    Mailbox_chkUsed.Checked = True

                    Mailbox_cboType.Text = CStr(Mailbox_cboType.Items(1))

            End Select

            Mailbox_txtAuthority.Text = SettingsBS.strMailboxPassword
            Mailbox_txtNumber.Text = SettingsBS.strMailbox

            UM_Initiate_VoiceMessageControl()


            Try

                IPPhone_txtIPAddress.Text = SettingsBS.IPPhoneAddress
                IPPhone_txtPassword.Text = SettingsBS.IPPhonePassword
            Catch

            End Try

            ' Entry 6 of strFixedInfo also fills the free message box. The grid loop below writes
            ' entries 0 up to the grid's row count minus one.
            PresenceInfo_txtFreeMessage.Text = SettingsBS.strFixedInfo(6)
            PresenceInfo_FillGrid()
            Dim iR As Integer
            ' The Try is per row, so a row with no matching array entry or no combo cell skips
            ' only that row.
            For iR = 0 To PresenceInfo_Grid.RowCount - 1

                Try
                    PresenceInfo_Grid.Rows(iR).Cells(1).Value = SettingsBS.strFixedInfo(iR)

                    Dim strT As String = ""
                    Dim cbo2 As DataGridViewComboBoxCell
                    cbo2 = DirectCast(PresenceInfo_Grid.Rows(iR).Cells(2), DataGridViewComboBoxCell)

                    ' Format "0", "1" or "2" picks the combo item with the same index; any other
                    ' value writes an empty string into the cell.
                    Select Case SettingsBS.strFixedInfoFormat(iR)
                        Case "0"
                            strT = CStr(cbo2.Items(0))

                        Case "1"
                            strT = CStr(cbo2.Items(1))

                        Case "2"
                            strT = CStr(cbo2.Items(2))

                    End Select

                    PresenceInfo_Grid.Rows(iR).Cells(2).Value = strT
                Catch

                End Try
            Next

            Try

                ' BS1 is the default. A "1" at character 0 or 1 of outlookoutofofficevar selects
                ' BS2 or BS3. A string shorter than two characters throws in Substring and leaves
                ' whichever radio was set last.
                PresenceInfo_radBS1.Checked = True

                If SettingsBS.outlookoutofofficevar.Substring(0, 1) = "1" Then PresenceInfo_radBS2.Checked = True
                If SettingsBS.outlookoutofofficevar.Substring(1, 1) = "1" Then PresenceInfo_radBS3.Checked = True

            Catch

            End Try


            ' The style starts as Regular; bold replaces it and italic is combined with Or, so
            ' both flags give Bold Or Italic.
            fontstyle = FontStyle.Regular
            If SettingsBS.fontboldvar Then fontstyle = FontStyle.Bold
            If SettingsBS.fontitalicvar Then fontstyle = fontstyle Or FontStyle.Italic
            ' A stored size of 0 is replaced with the normal font's size, and the new size is
            ' written into SettingsBS itself.
            If SettingsBS.fontsizevar = 0 Then SettingsBS.fontsizevar = CInt(MyFonts.FontNormal.Size)
            Try
                ' If building the font throws, the buddy font falls back to the normal font.
                FontDialogBuddy.Font = New Font(SettingsBS.fontnamevar, SettingsBS.fontsizevar, fontstyle)
            Catch
                FontDialogBuddy.Font = MyFonts.FontNormal
            End Try

            Buddy_chkUseColor.Checked = SettingsBS.blfusecolorvar
            Buddy_chkUseIcon.Checked = SettingsBS.blfuseiconvar

            ' foregroundvar 1 checks the on-top box and 0 clears it; other values leave it as
            ' designed.
            Select Case SettingsBS.foregroundvar
                Case 1
                    Buddy_chkOnTop.Checked = True
                Case 0
                    Buddy_chkOnTop.Checked = False

            End Select

            Try

                Buddy_cboDocked.SelectedIndex = SettingsBS.BLFDockStylevar


            Catch

            End Try


            Try

                ' Character 2 of strApplyColorImage is the same flag as the buddy colour checkbox
                ' on the colour page. "1" paints the preview with GUIColor2 and GUIColor1, and
                ' anything else makes it transparent. A string that is too short throws and leaves
                ' the designer colours.
                If SettingsBS.strApplyColorImage.Substring(2, 1) = "1" Then
                    Buddy_CustomPanel.BackColor = GUIColor2
                    Buddy_CustomPanel.BackColor2 = GUIColor1
                Else
                    Buddy_CustomPanel.BackColor = Color.Transparent
                    Buddy_CustomPanel.BackColor2 = Color.Transparent
                End If

            Catch
            End Try
            ' Both hot colours are copied from the BackColor chosen just above, so they follow the
            ' same flag.
            Buddy_CustomPanel.BackColorHot2 = Buddy_CustomPanel.BackColor
            Buddy_CustomPanel.BackColorHot = Buddy_CustomPanel.BackColor

            ' The preview panel shows a fixed sample caption, with its foreground from
            ' forecolorvar through ColorFromRGBvalue and its font from the buddy font dialog.
            Buddy_CustomPanel.ForeGroundText = "Nelson Mandela"
            Buddy_CustomPanel.BackColorClicked = GUIColorChecked
            Buddy_CustomPanel.BackColorClicked2 = GUIColor1
            Buddy_CustomPanel.ForeColor = clsGeneral.ColorFromRGBvalue(SettingsBS.forecolorvar)

            Buddy_CustomPanel.Font = FontDialogBuddy.Font
            Buddy_picSample.Image = Nothing


            Buddy_lstviewColor.Items.Clear()
            Buddy_cboState.Items.Clear()

            Dim l As ListViewItem
            ' Four state entries are added to both the list view and the state combo in the same
            ' order, so index i in one matches index i in the other. Each Tag is a
            ' strucBuddyListViewTag holding the state key, default image key, colour and icon
            ' file.
            Dim item1 As New strucBuddyListViewTag

            l = New ListViewItem()
            l.Text = arrRes(SettingsBS.resvar, 663) & " 1"

            item1.strTAG = "ALERTING"
            item1.ImageKeyDefault = "BUTTONRED"
            ' The blfcolor and blficon slots used are 2 for the first alerting state, 4 for the
            ' second, 3 for busy and 1 for idle; slot 0 is not read here.
            item1.BackColor = clsGeneral.ColorFromRGBvalue(SettingsBS.blfcolor(2))
            item1.IconFile = SettingsBS.blficon(2)
            l.Tag = item1


            Buddy_lstviewColor.Items.Add(l)
            Buddy_cboState.Items.Add(l.Text)

            Dim item2 As New strucBuddyListViewTag

            l = New ListViewItem()
            l.Text = arrRes(SettingsBS.resvar, 663) & " 2"

            item2.strTAG = "ALERTING2"
            item2.ImageKeyDefault = "BUTTONRED2"
            item2.BackColor = clsGeneral.ColorFromRGBvalue(SettingsBS.blfcolor(4))
            item2.IconFile = SettingsBS.blficon(4)
            l.Tag = item2


            Buddy_lstviewColor.Items.Add(l)
            Buddy_cboState.Items.Add(l.Text)

            Dim item3 As New strucBuddyListViewTag

            l = New ListViewItem()
            l.Text = arrRes(SettingsBS.resvar, 664)

            item3.strTAG = "BUSY"
            item3.ImageKeyDefault = "BUTTONYELLOW"
            item3.BackColor = clsGeneral.ColorFromRGBvalue(SettingsBS.blfcolor(3))
            item3.IconFile = SettingsBS.blficon(3)
            l.Tag = item3


            Buddy_lstviewColor.Items.Add(l)
            Buddy_cboState.Items.Add(l.Text)

            Dim item4 As New strucBuddyListViewTag

            l = New ListViewItem()
            l.Text = arrRes(SettingsBS.resvar, 662)

            item4.strTAG = "IDLE"
            item4.ImageKeyDefault = "BUTTONGREY"
            l.Tag = item4
            item4.BackColor = clsGeneral.ColorFromRGBvalue(SettingsBS.blfcolor(1))
            item4.IconFile = SettingsBS.blficon(1)
            Buddy_lstviewColor.Items.Add(l)
            Buddy_cboState.Items.Add(l.Text)

            ' The first state, alerting 1, starts selected in both the list view and the combo.
            Buddy_lstviewColor.Items(0).Selected = True
            Buddy_cboState.Text = CStr(Buddy_cboState.Items(0))

            ' Row and column choices run from 1 to 33; the stored maxrow and maxcol are then shown
            ' as text.
            For i = 1 To 33
                Buddy_cboRow.Items.Add(i)
                Buddy_cboCol.Items.Add(i)
            Next

            Buddy_cboRow.Text = CStr(SettingsBS.maxrow)
            Buddy_cboCol.Text = CStr(SettingsBS.maxcol)

            intBuddyPhotoBehaviour = SettingsBS.BuddyPhotoBehaviour

            Buddy_cboPhoto.Items.Clear()
            Buddy_cboPhoto.Items.Add(arrRes(SettingsBS.resvar, 1211))
            Buddy_cboPhoto.Items.Add(arrRes(SettingsBS.resvar, 1212))
            Buddy_cboPhoto.Items.Add(arrRes(SettingsBS.resvar, 1213))
            Buddy_cboPhoto.Items.Add(arrRes(SettingsBS.resvar, 1214))
            Buddy_cboPhoto.Items.Add(arrRes(SettingsBS.resvar, 1215))
            ' The stored behaviour is an index into the five entries. A value outside 0 to 4
            ' throws here, outside any inner Try, so the outer Try ends and the later pages stay
            ' unfilled.
            Buddy_cboPhoto.Text = CStr(Buddy_cboPhoto.Items(SettingsBS.BuddyPhotoBehaviour))

            intBuddyTextAlignment = SettingsBS.BuddyTextAlignment

            Buddy_cboText.Items.Clear()
            ' Replace strips any '&' mnemonic markers from the resource texts. The stored
            ' alignment must be 0 or 1, under the same outer-Try rule as the photo combo above.
            Buddy_cboText.Items.Add(arrRes(SettingsBS.resvar, 436).Replace("&", ""))
            Buddy_cboText.Items.Add(arrRes(SettingsBS.resvar, 437).Replace("&", ""))
            Buddy_cboText.Text = CStr(Buddy_cboText.Items(SettingsBS.BuddyTextAlignment))


            Try

                Buddy_GridGeneral.Width = 450

                Buddy_GridGeneral.Rows.Clear()
                ' Two rows are created: forward allowed and show pickup name. Column 0 is a
                ' 22-pixel checkbox column and column 1 fills the rest.
                Buddy_GridGeneral.Rows.Add(2)

                Buddy_GridGeneral.Columns(0).Resizable = DataGridViewTriState.NotSet
                Buddy_GridGeneral.Columns(0).Width = 22

                Buddy_GridGeneral.Columns(1).FillWeight = 100
                Buddy_GridGeneral.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                Buddy_GridVisible.SelectionMode = DataGridViewSelectionMode.CellSelect

                Try


                    GridRow = Buddy_GridGeneral.Rows(0)

                    GridRow.DefaultCellStyle.BackColor = Buddy_GridGeneral.BackgroundColor

                    GridRow.Cells(1).Value = arrRes(SettingsBS.resvar, 658).Replace("&", "")
                    ' The checkbox cells take forwardallowedvar and showpickupnamevar. Both cells
                    ' are read-only and the grid is disabled below, so the grid only displays
                    ' these values.
                    GridRow.Cells(0).Value = SettingsBS.forwardallowedvar
                    GridRow.Cells(0).ReadOnly = True
                    GridRow.Cells(1).ReadOnly = True
                Catch

                End Try

                Try


                    GridRow = Buddy_GridGeneral.Rows(1)

                    GridRow.DefaultCellStyle.BackColor = Buddy_GridGeneral.BackgroundColor

                    GridRow.Cells(1).Value = arrRes(SettingsBS.resvar, 644).Replace("&", "") & "/" & arrRes(SettingsBS.resvar, 1075).Replace("&", "").Replace("...", "")
                    GridRow.Cells(0).Value = SettingsBS.showpickupnamevar
                    GridRow.Cells(0).ReadOnly = True
                    GridRow.Cells(1).ReadOnly = True
                Catch

                End Try

                ' The height is the row height times the row count plus one pixel per row; GridRow
                ' is the last row set. Example: two rows of 22 pixels give 22*2+2 = 46.
                Buddy_GridGeneral.Height = GridRow.Height * Buddy_GridGeneral.Rows.Count + Buddy_GridGeneral.Rows.Count

                ' The group height adds the grid's Top twice, giving equal margins above and
                ' below. Example: a grid at Top 18 and 46 high gives 82.
                Buddy_grpGeneral.Height = Buddy_GridGeneral.Height + 2 * Buddy_GridGeneral.Top
                Buddy_GridGeneral.Enabled = False
                Buddy_grpGeneral.Enabled = True


            Catch

            End Try

            Try

                Buddy_GridVisible.Rows.Clear()
                ' Four rows are created, each with a 22-pixel checkbox column, a 36-pixel icon
                ' column and a text column that fills the rest; each row is set to 28 pixels.
                Buddy_GridVisible.Rows.Add(4)

                Buddy_GridVisible.Columns(0).Resizable = DataGridViewTriState.NotSet
                Buddy_GridVisible.Columns(0).Width = 22
                Buddy_GridVisible.Columns(1).Resizable = DataGridViewTriState.NotSet
                Buddy_GridVisible.Columns(1).Width = 36
                Buddy_GridVisible.Columns(2).FillWeight = 100
                Buddy_GridVisible.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                Try
                    GridRow = Buddy_GridVisible.Rows(0)
                    GridRow.DefaultCellStyle.BackColor = Buddy_GridVisible.BackgroundColor
                    GridRow.Height = 28
                    GridRow.Cells(1).Value = modApplication.MainWindow.ImageListGeneral24.Images("DIVERSION")
                    GridRow.Cells(2).Value = arrRes(SettingsBS.resvar, 22).Replace("&", "")


                    ' Characters 0 to 3 of BuddyIconMask map to the diversion, info, calendar and
                    ' MAN icon rows. "1" checks the row; any other character leaves it unchecked.
                    ' A mask too short for a row throws only inside that row's Try, after its text
                    ' and icon are set.
                    If SettingsBS.BuddyIconMask.Substring(0, 1) = "1" Then
                        GridRow.Cells(0).Value = True

                    End If
                Catch
                End Try

                Try

                    GridRow = Buddy_GridVisible.Rows(1)
                    GridRow.Height = 28

                    GridRow.DefaultCellStyle.BackColor = Buddy_GridVisible.BackgroundColor
                    GridRow.Cells(2).Value = arrRes(SettingsBS.resvar, 99).Replace("&", "")
                    GridRow.Cells(1).Value = modApplication.MainWindow.ImageListGeneral24.Images("INFO")

                    If SettingsBS.BuddyIconMask.Substring(1, 1) = "1" Then
                        GridRow.Cells(0).Value = True

                    End If
                Catch
                End Try


                Try

                    GridRow = Buddy_GridVisible.Rows(2)
                    GridRow.Height = 28

                    GridRow.DefaultCellStyle.BackColor = Buddy_GridVisible.BackgroundColor
                    GridRow.Cells(2).Value = arrRes(SettingsBS.resvar, 826).Replace("&", "")
                    GridRow.Cells(1).Value = modApplication.MainWindow.ImageListGeneral24.Images("CALENDAR")

                    If SettingsBS.BuddyIconMask.Substring(2, 1) = "1" Then
                        GridRow.Cells(0).Value = True

                    End If
                Catch
                End Try
                Try

                    GridRow = Buddy_GridVisible.Rows(3)
                    GridRow.Height = 28

                    GridRow.DefaultCellStyle.BackColor = Buddy_GridVisible.BackgroundColor
                    GridRow.Cells(2).Value = arrRes(SettingsBS.resvar, 1076).Replace("&", "")
                    GridRow.Cells(1).Value = modApplication.MainWindow.ImageListGeneral24.Images("MAN")


                    If SettingsBS.BuddyIconMask.Substring(3, 1) = "1" Then
                        GridRow.Cells(0).Value = True

                    End If
                Catch
                End Try

                ' GridRow is row 3 here, so four rows of 28 give 28*4+4 = 116 pixels.
                Buddy_GridVisible.Height = GridRow.Height * Buddy_GridVisible.Rows.Count + Buddy_GridVisible.Rows.Count

                Buddy_checkVisibilityIcons()


            Catch

            End Try

            Try


                ' i3 defaults to 0, which is the empty entry, so a stored book name that matches
                ' no entry selects the empty one.
                Dim i3 As Integer = 0

                Phonebook_chkIntWeb.Checked = SettingsBS.IntWebLookup

                Phonebook_cboIntWebBook.Items.Clear()


                Phonebook_cboIntWebBook.Items.Add("")
                Dim pb As AllPhoneBooks.strucPhonebook
                ' Only phonebooks whose data source is File are offered for internal web lookup.
                For Each pb In Books.colPhonebooks

                    If pb.DataSource = AllPhoneBooks.enumDataSource.File Then Phonebook_cboIntWebBook.Items.Add(pb.Name)

                Next

                For i = 0 To Phonebook_cboIntWebBook.Items.Count - 1

                    If Phonebook_cboIntWebBook.Items(i) = SettingsBS.IntWebLookupBook Then
                        i3 = i
                        Exit For
                    End If


                Next

                Phonebook_cboIntWebBook.SelectedIndex = i3

            Catch

            End Try

            Numberingplan_txtAccess.Text = SettingsBS.strLineAccess
            Numberingplan_txtArea.Text = SettingsBS.strAreaCode
            Numberingplan_txtArea2.Text = SettingsBS.strAreaCodeAlternative
            Numberingplan_txtSubscriber.Text = SettingsBS.strOwnPublic
            Numberingplan_txtNational.Text = SettingsBS.strPredigitsNational
            Numberingplan_txtInternational.Text = SettingsBS.strPredigitsInternational
            Numberingplan_txtMaxDigits.Text = SettingsBS.intMaxDigitInternalNumber
            Numberingplan_txtMobile.Text = SettingsBS.strSMSMobile

            ' The country list is filled only when it has fewer than 200 entries, so a list
            ' already filled is not appended again.
            If Me.Numberingplan_cboCountry.Items.Count < 200 Then FillCountryCode(Numberingplan_cboCountry)

            Numberingplan_cboCountry.Text = SettingsBS.strCountryCodeName


            ' For each of these booleans, True shows entry 1 and False shows entry 0.
            If SettingsBS.boolMakeFullNumber Then
                Numberingplan_cboComplete.Text = CStr(Numberingplan_cboComplete.Items(1))
            Else
                Numberingplan_cboComplete.Text = CStr(Numberingplan_cboComplete.Items(0))
            End If

            If SettingsBS.boolCutAccessCode Then
                Numberingplan_cboAccessDelivered.Text = CStr(Numberingplan_cboAccessDelivered.Items(1))
            Else
                Numberingplan_cboAccessDelivered.Text = CStr(Numberingplan_cboAccessDelivered.Items(0))
            End If

            EmergencyList_Fill()

            Numberingplan_chkCOLP.Checked = SettingsBS.boolCOLP
            Numberingplan_chkCutAccessRingback.Checked = SettingsBS.boolCOLPCutAccessCodeDelivered
            Numberingplan_chkCutAccessEstablished.Checked = SettingsBS.boolCOLPCutAccessCode

            'Facility digits
            Try


                Dim s() As String
                ' strFacilityDigits holds four comma-separated indexes. Example: "1,0,2,0" selects
                ' camp-on 1, callback 0, pickup 2 and intrusion 0. Fewer than four fields or a
                ' non-number throws and leaves the remaining combos unset.
                s = Split(SettingsBS.strFacilityDigits, ",")


                Numberingplan_cboCampOn.SelectedIndex = CInt(s(0))
                Numberingplan_cboCallback.SelectedIndex = CInt(s(1))
                Numberingplan_cboPickup.SelectedIndex = CInt(s(2))
                Numberingplan_cboIntrusion.SelectedIndex = CInt(s(3))
            Catch

            End Try

            'Sound

            Try


                ' The tone variables are initiated only when the ringback tone has an empty audio
                ' device description.
                If goTones.ToneRingback.AudioDeviceDescription.Length = 0 Then goTones.InitiateTonesVariable()
            Catch

            End Try

            'SMS

            Try

                SMS_txtFooter.Text = SettingsBS.SMSDoNotReplyvar

                SMS_chkDirectMessageRetrieval.Checked = SettingsBS.boolDirectMessageRetrieval

                ' A True reminder setting shows entry 1 of the Outlook reminder combo; False shows
                ' entry 0.
                Dim bool As Boolean = SettingsBS.SMSRemindervar

                If bool Then
                    SMS_cboOutlookReminder.Text = CStr(SMS_cboOutlookReminder.Items(1))

                Else
                    SMS_cboOutlookReminder.Text = CStr(SMS_cboOutlookReminder.Items(0))

                End If


                ' The three notification modes map to indexes 0 to 2; any other value leaves the
                ' selection unchanged.
                Select Case SettingsBS.intSMSNotification
                    Case enumSMSNotification.AllCallsNoSMS

                        SMS_cboNotify.SelectedIndex = 0
                    Case enumSMSNotification.NotificationAfterCallNoResponse

                        SMS_cboNotify.SelectedIndex = 1
                    Case enumSMSNotification.AllCallsSMS

                        SMS_cboNotify.SelectedIndex = 2
                End Select
                Try

                    ' The stored value is 1-based: 1 selects index 0 and 2 selects index 1; other
                    ' values leave the combo as it was.
                    Select Case SettingsBS.SMSLocalServervar - 1

                        Case 0

                            SMS_cboSendvia.SelectedIndex = 0
                        Case 1

                            SMS_cboSendvia.SelectedIndex = 1
                    End Select
                Catch

                End Try

                Try


                    ' Ports 1 to 20 sit at indexes 0 to 19. SMSSerialPortvar is used directly as
                    ' the index, so a stored 3 selects the entry showing 4.
                    For i = 1 To 20

                        SMS_cboCOMPort.Items.Add(i)
                    Next

                    SMS_cboCOMPort.SelectedIndex = SettingsBS.SMSSerialPortvar
                Catch

                End Try

                Try

                    ' ToUpper makes the match case-insensitive: "never", "startup", "1" and "10"
                    ' map to indexes 0 to 3, and anything else maps to 0.
                    Dim str As String = SettingsBS.SMSReadPeriodvar.ToUpper

                    Select Case str
                        Case "NEVER"
                            SMS_cboRead.SelectedIndex = 0

                        Case "STARTUP"
                            SMS_cboRead.SelectedIndex = 1
                        Case "1"

                            SMS_cboRead.SelectedIndex = 2
                        Case "10"

                            SMS_cboRead.SelectedIndex = 3
                        Case Else
                            SMS_cboRead.SelectedIndex = 0
                    End Select
                Catch

                End Try

            Catch

            End Try

            'Profile

            Profile_FillListView()

            Try
                Profile_cboInfoText.Items.Clear()
                ' The profile info combo gets entries 0 to 7 of strFixedInfo, which is eight
                ' texts.
                For i = 0 To 7
                    Profile_cboInfoText.Items.Add(SettingsBS.strFixedInfo(i))
                Next

            Catch

            End Try

            'Power Dialer

            Try
                PowerDialer_cboInterval.Items.Clear()
                ' Values 1 to 120 sit at indexes 0 to 119; the stored value is the seconds shown
                ' (OK stores index plus one), so 5 selects index 4.
                For i = 1 To 120
                    PowerDialer_cboInterval.Items.Add(i)

                Next

                PowerDialer_cboInterval.SelectedIndex = SettingsBS.PowerDialerInterval - 1


                PowerDialer_cboAttempts.Items.Clear()
                For i = 0 To 99
                    PowerDialer_cboAttempts.Items.Add(i)

                Next

                ' Attempts run from 0 to 99, so here the index equals the stored value.
                PowerDialer_cboAttempts.SelectedIndex = SettingsBS.PowerDialerAttempts

                PowerDialer_chkIntervalActive.Checked = SettingsBS.PowerDialerAutomatic

                ' Mode 0 selects the first radio and mode 1 the second; other values select
                ' neither.
                Select Case SettingsBS.PowerDialerMode

                    Case 0
                        PowerDialer_radAfter1.Checked = True
                    Case 1
                        PowerDialer_radAfter2.Checked = True

                End Select

                ' This is a Select Case on a Boolean: True selects the first trunk access radio,
                ' and anything else selects the second.
                Select Case SettingsBS.PowerDialerTrunkAccessDefault

                    Case True
                        PowerDialer_radTrunkAccess1.Checked = True
                    Case Else
                        PowerDialer_radTrunkAccess2.Checked = True

                End Select

                PowerDialer_txtTrunkAccess.Text = SettingsBS.PowerDialerTrunkAccessCode
                PowerDialer_txtCampaign.Text = SettingsBS.PowerDialerCampaign

            Catch

            End Try
            'Application

            Application_chkKeyStrokeActive.Checked = SettingsBS.codeactivevar
            Application_txtKeyStrokeCode.Text = SettingsBS.codevar

            Application_chkDDEActive.Checked = SettingsBS.ddescriptactivevar
            Application_txtDDEApplication.Text = SettingsBS.startmacrovar
            Application_txtDDETopic.Text = SettingsBS.macrotopicvar
            Application_txtDDECommand.Text = SettingsBS.macrocommandvar

            Application_chkIncoming.Checked = SettingsBS.incommingvar
            Application_chkOutgoing.Checked = SettingsBS.outgoingvar

            Application_txtPort.Text = CStr(SettingsBS.WebServerPort)
            Application_chkWebActive.Checked = SettingsBS.WebServer

            'Color

            Color_cboColor.Items.Clear()
            ' Sorting is turned off so items keep their insertion order and index intColorType
            ' matches the theme's position among the nine.
            Color_cboColor.Sorted = False
            Color_cboColor.Items.Add("SolvoLio")
            Color_cboColor.Items.Add("Mocca")
            Color_cboColor.Items.Add("Black & White")
            Color_cboColor.Items.Add("Fresh")
            Color_cboColor.Items.Add("Orange")
            Color_cboColor.Items.Add("Bamboo")
            Color_cboColor.Items.Add("Yellow Cab")
            Color_cboColor.Items.Add("Silver Bird")
            Color_cboColor.Items.Add("Aubergine")

            Try


                ' An index outside the nine themes throws and falls back to the first theme.
                Color_cboColor.Text = Color_cboColor.Items(SettingsBS.intColorType).ToString
            Catch
                Color_cboColor.Text = Color_cboColor.Items(0).ToString

            End Try
            Color_cboMyImg.Text = clsGeneral.ShortenFileName(SettingsBS.strBackgroundImageFile, appPath)

            Color_cboLayout.Items.Clear()
            Color_cboLayout.Items.Add(arrRes(SettingsBS.resvar, 1237))
            Color_cboLayout.Items.Add(arrRes(SettingsBS.resvar, 1238))
            Color_cboLayout.Items.Add(arrRes(SettingsBS.resvar, 1239))
            Color_cboLayout.Items.Add(arrRes(SettingsBS.resvar, 1240))
            Color_cboLayout.Items.Add(arrRes(SettingsBS.resvar, 1241))


            Try


                ' The layout index selects one of five entries; an out-of-range value falls back
                ' to index 2, the middle entry.
                Color_cboLayout.Text = Color_cboLayout.Items(SettingsBS.intLayout).ToString
            Catch
                Color_cboLayout.Text = Color_cboLayout.Items(2).ToString

            End Try

            Try

                ' Characters 0 to 3 of strApplyColorImage are the main colour, main image, buddy
                ' colour and buddy image flags. The boxes are only set to True, and a short string
                ' stops at its first missing character.
                If SettingsBS.strApplyColorImage.Substring(0, 1) = "1" Then Color_chkColorMain.Checked = True
                If SettingsBS.strApplyColorImage.Substring(1, 1) = "1" Then Color_chkImageMain.Checked = True
                If SettingsBS.strApplyColorImage.Substring(2, 1) = "1" Then Color_chkColorBuddy.Checked = True
                If SettingsBS.strApplyColorImage.Substring(3, 1) = "1" Then Color_chkImageBuddy.Checked = True


            Catch

            End Try

            Try

                ' The picture loads from the full path built by CompleteFileName with appPath,
                ' while the text box above shows the shortened name; any failure clears the
                ' picture.
                Color_picBackground.Image = clsGeneral.LoadImage(clsGeneral.CompleteFileName(SettingsBS.strBackgroundImageFile, appPath))

            Catch
                Color_picBackground.Image = Nothing

            End Try
            'Language


            AddHandler Language_Rad1.Click, AddressOf Language_Rad0_CheckedChanged

            ' Clicks on Rad1 to Rad6 are routed to the same handler as Rad0.
            AddHandler Language_Rad2.Click, AddressOf Language_Rad0_CheckedChanged
            AddHandler Language_Rad3.Click, AddressOf Language_Rad0_CheckedChanged
            AddHandler Language_Rad4.Click, AddressOf Language_Rad0_CheckedChanged
            AddHandler Language_Rad5.Click, AddressOf Language_Rad0_CheckedChanged
            AddHandler Language_Rad6.Click, AddressOf Language_Rad0_CheckedChanged


            ' resvar 0 to 12 selects the matching language radio; any other value selects Rad0.
            ' The same resvar indexes arrRes for every localized text above.
            Select Case SettingsBS.resvar

                Case 0
                    Language_Rad0.Checked = True
                Case 1
                    Language_Rad1.Checked = True
                Case 2
                    Language_Rad2.Checked = True
                Case 3
                    Language_Rad3.Checked = True
                Case 4
                    Language_Rad4.Checked = True
                Case 5
                    Language_Rad5.Checked = True
                Case 6
                    Language_Rad6.Checked = True
                Case 7
                    Language_Rad7.Checked = True
                Case 8
                    Language_Rad8.Checked = True
                Case 9
                    Language_Rad9.Checked = True

                Case 10
                    Language_Rad10.Checked = True
                Case 11
                    Language_Rad11.Checked = True
                Case 12
                    Language_Rad12.Checked = True



                Case Else
                    Language_Rad0.Checked = True
            End Select

            'Update
            AddHandler Update_radMode1.Click, AddressOf Update_radMode0_CheckedChanged
            ' UpdateMode 0 or 1 picks the matching radio; any other value leaves both as designed.
            Select Case SettingsBS.UpdateMode
                Case 0

                    Update_radMode0.Checked = True

                Case 1
                    Update_radMode1.Checked = True

            End Select
            Update_chkOn.Checked = SettingsBS.UpdateOn

            'Phonebook

            Dim li As New ListViewItem

            Try
                Phonebook_lviewFieldPhone.SmallImageList = modApplication.MainWindow.ImageListAttributeSmall
            Catch
            End Try

            For Each book As AllPhoneBooks.strucPhonebook In Books.colPhonebooks

                ' Books with blank or whitespace-only names and result phonebooks are skipped.
                ' Each item's Tag holds the book itself, and Checked mirrors the book's Active
                ' flag.
                If book.Name.Trim.Length > 0 And book.DataSource <> AllPhoneBooks.enumDataSource.ResultPhonebook Then

                    li = New ListViewItem
                    li.Text = book.Name
                    If book.Active Then
                        li.Checked = True
                    Else
                        li.Checked = False
                    End If
                    li.Tag = book

                    Phonebook_lviewPhonebooks.Items.Add(li)
                End If
            Next



        Catch

        End Try

        Try
            ' Both inner splitters give 300 pixels to the first panel and keep at least 25 pixels
            ' for the second.
            SplitContainer2.Panel1.Width = 300

            SplitContainer2.Panel2MinSize = 25
        Catch
        End Try


        Try
            SplitContainer3.Panel1.Width = 300
            SplitContainer3.Panel2MinSize = 25
        Catch
        End Try

        Try

            ' The tree pane on the left is set to 220 pixels.
            SplitContainer1.SplitterDistance = 220
        Catch
        End Try
        Try
            ' The nine named pages share a WhiteSmoke background.
            Dim backcolor As Color = Color.WhiteSmoke

            Panel_Language.BackColor = backcolor
            Panel_H323.BackColor = backcolor
            Panel_Protocol.BackColor = backcolor
            Panel_SIP.BackColor = backcolor
            Panel_Password.BackColor = backcolor
            Panel_Update.BackColor = backcolor
            Panel_Color.BackColor = backcolor
            Panel_SMS.BackColor = backcolor
            Panel_Phone.BackColor = backcolor
        Catch ex As Exception
        End Try

        ' loading is cleared only after all page values are in place, so changes made by the user
        ' from here on happen with the flag False.
        loading = False

        ' The cursor is reset to the default once loading has finished.
        Me.Cursor = Cursors.Default


    End Sub

End Class
