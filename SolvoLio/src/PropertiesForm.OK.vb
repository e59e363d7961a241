' Copies every page of the properties dialog into the shared settings object SettingsBS when OK is
' pressed, then restarts the affected subsystems, writes the ini files and closes the dialog. Most
' groups of settings are saved inside their own Try block, so an error in one group is logged (or
' ignored) and the later groups are still saved. Many subsystems are restarted only when a new
' value differs from the matching field of SettingsBS_Saved, so the comparisons must run after
' SettingsBS has been updated. A change of device or TSAPI server takes a separate path: it writes
' a boot ini, launches a new instance of the program and ends the process before any group is
' saved.
Imports System.Threading
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Drawing.Imaging
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs in a fixed order: restart check, profiles, phonebooks, protocol pages, phone, mailbox,
    ''' presence, buddy, numbering plan, SMS, power dialer, application, colours, language, update,
    ''' and the dependent restarts; then write_ini(False), the Start_ calls and Close.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' Holds the value of DateAndTime.Timer (seconds since midnight) at the start of the 0.2
        ' second message pump on the restart path.
        Dim watchdog As Double
        Dim intBuilder As Integer
        Dim strDialogscanner As String
        Dim strDialogstatus As String
        Dim lvDialogItem As ListViewItem
        Dim strStateTag As String
        ' Reused for each of the three hotkey combo texts, so each split replaces the previous
        ' result.
        Dim strTemp() As String
        Dim strTempArray() As String

        ' Set before any saving, so the dialog reports OK even when later groups fail or the
        ' restart path ends the process.
        DialogResult = System.Windows.Forms.DialogResult.OK

        'Check for necessary restart
        Try
            ' The check runs only when a backstage server name is entered. The device is compared
            ' exactly after trimming, and the server name without regard to case: saved "srv1" and
            ' typed " SRV1 " trigger no restart. grestart is only ever set to True here, so a
            ' restart requested earlier stays requested.
            If Protocol_cboBackStageServer.Text.Length > 0 Then
                If SettingsBS_Saved.devicevar <> Protocol_cboDevice.Text.Trim Then grestart = True
                If SettingsBS_Saved.servernamevar.ToUpper <> Protocol_cboTSAPIServer.Text.Trim.ToUpper Then grestart = True
            End If
        Catch ex As Exception
            ' A failure here is only logged; grestart keeps the value it had before the check.
            log_add("INTERN", "Error when saving checking for restart conditions: " & ex.Message)
        End Try

        ' This path never returns to the saving code below: it ends with End.
        If grestart = True Then
            Dim SettingsBSNew As New clsStructINISettings
            ' The New instance created on the line above is replaced by this clone of the live
            ' settings. SettingsBS is then rolled back to the saved copy, so the running instance
            ' keeps its old connection values. The new copy gets only the three connection fields
            ' below, because the other pages have not yet been copied into SettingsBS at this
            ' point.
            SettingsBSNew = SettingsBS.Clone
            SettingsBS = SettingsBS_Saved.Clone
            SettingsBSNew.devicevar = Protocol_cboDevice.Text.Trim
            SettingsBSNew.BSServerNamevar = Protocol_cboBackStageServer.Text.Trim
            SettingsBSNew.servernamevar = Protocol_cboTSAPIServer.Text.Trim.ToUpper
            'MESSAGE: A parameter of the Connection Type will not be changed without restart until you agree.
            If Not grestartnoquestion Then MsgBox(arrRes(SettingsBS.resvar, 55).Replace("xx1", vbNewLine))
            ' The dialog is hidden before the boot ini is written and the connections are torn
            ' down.
            Me.Hide()
            ' The new copy is written, not SettingsBS, so the next instance starts with the new
            ' device and server names.
            write_ini_boot(SettingsBSNew)
            OutlookDisconnectAll()

            'DoEvents so that MW can process the previous action
            Try
                ' After the forced disconnect, messages are pumped for 0.2 seconds with a 10 ms
                ' sleep per pass (about 20 passes), so the main window can handle the disconnect
                ' before the process is replaced.
                MainWindow.InitializeCommunications(MainForm.enumConnectCommand.DISCONNECT_FORCED)
                watchdog = Microsoft.VisualBasic.DateAndTime.Timer
                Do While ((Microsoft.VisualBasic.DateAndTime.Timer - watchdog) < 0.2)
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(10)
                Loop
            Catch
            End Try

            Try
                ' The tray icon is cleared and disposed explicitly because End below skips normal
                ' form shutdown.
                MainWindow.NotifyIconMain.Icon = Nothing
                MainWindow.NotifyIconMain.Dispose()
            Catch
            End Try
            Try
                ' Starts a new copy of the running executable (style 1 is a normal, focused
                ' window) without waiting for it; the current process then disposes the main
                ' window and ends.
                Shell(System.Reflection.Assembly.GetExecutingAssembly.Location, 1, False)
            Catch
            End Try
            ' Every step of the shutdown has its own empty Catch, so one failing step does not
            ' keep the later ones, or the End statement, from running.
            Try
                MainWindow.Dispose()
            Catch
            End Try
            End
        End If

        ' The wait cursor is not reset in this method; the dialog closes at the end.
        Me.Cursor = Cursors.WaitCursor

        'SAVING THE VARIOUS GROUPS - No event must be called from within thisform!!! Otherwise recursively

        'Profiles
        Try
            'Save open profile info eventually
            Profile_SaveOpenProfileData(ProfileCurrent)

            'Save listview to profile preset array (necessary for multiselect)
            Profile_SaveListViewToCollection()

            'Write of the single INI files of this resource
            write_profile_single()

            'Immediately send new ini file to web server
            send_profile_single()

            'Perform checks for contacts without profile and vice versa (THIS MUST BE THE LAST ACTION HERE - IT RELADS THE PREDEFINED PROFILES!)
            profile_check()
        Catch ex As Exception
            ' An exception stops the remaining profile steps, including profile_check, but saving
            ' continues with the phonebooks.
            log_add("INTERN", "Error when saving Profile: " & ex.Message)
        End Try

        'Phonebooks
        Try
            ' The condition is constant, so this block always runs.
            If 1 = 1 Then
                'Save open phonebok info eventually
                Phonebook_SaveOpenPhonebookData(PhonebookCurrent)

                'Save listview to phonebook preset array (necessary for multiselect)
                Phonebook_SaveListViewToCollection()

                'Load the selectedbooks into the speechlistboxes of the MW
                MainWindow.SpeechDataLoad()
            End If
        Catch ex As Exception
            log_add("INTERN", "Error when saving Phonebooks: " & ex.Message)
        End Try

        Try
            ' Both web lookup values are stored before LoadVBCode runs, and any error in this
            ' block is ignored without logging.
            SettingsBS.IntWebLookup = Phonebook_chkIntWeb.Checked
            SettingsBS.IntWebLookupBook = Phonebook_cboIntWebBook.Text
            LoadVBCode()
        Catch
        End Try

        'Communications
        Try
            ' These values are stored untrimmed, unlike the trimmed values used in the restart
            ' check above.
            SettingsBS.devicevar = Protocol_cboDevice.Text
            SettingsBS.servernamevar = Protocol_cboTSAPIServer.Text
            SettingsBS.UseRAServer = True
            ' Only five check box combinations assign a protocol. H.323 alone also maps to
            ' TSAPI_H323. Any other combination (none checked, all three, or H.323 with SIP)
            ' leaves protocolvar unchanged.
            If Protocol_chkTSAPI.Checked = True And Protocol_chkH323.Checked = False And Protocol_chkSIP.Checked = False Then protocolvar = SolvoLio.enumProtocol.TSAPI
            If Protocol_chkTSAPI.Checked = True And Protocol_chkH323.Checked = True And Protocol_chkSIP.Checked = False Then protocolvar = SolvoLio.enumProtocol.TSAPI_H323
            If Protocol_chkTSAPI.Checked = True And Protocol_chkH323.Checked = False And Protocol_chkSIP.Checked = True Then protocolvar = SolvoLio.enumProtocol.TSAPI_SIP
            If Protocol_chkTSAPI.Checked = False And Protocol_chkH323.Checked = True And Protocol_chkSIP.Checked = False Then protocolvar = SolvoLio.enumProtocol.TSAPI_H323
            If Protocol_chkTSAPI.Checked = False And Protocol_chkH323.Checked = False And Protocol_chkSIP.Checked = True Then protocolvar = SolvoLio.enumProtocol.SIP

            ' Control through the BS server needs both the TAPI modem and the BS control boxes;
            ' either one alone turns it off.
            If Protocol_chkTAPIModem.Checked = True And Protocol_chkBSControl.Checked = True Then
                SettingsBS.ControlViaBSServer = True
            Else
                SettingsBS.ControlViaBSServer = False
            End If
            'To encapsulate PBX specific settings
            If Protocol_radPBX_BP.Checked Then SettingsBS.strPBX = "BP"
            ' If neither PBX radio button is checked, strPBX keeps its previous value.
            If Protocol_radPBX_MDE.Checked Then SettingsBS.strPBX = "MDE"
            ' Runs after the protocol and PBX lines on purpose: the TAPI modem box overrides both,
            ' forcing TAPI and "BCM" before SetPBXspecificParameters reads strPBX.
            If Protocol_chkTAPIModem.Checked Then
                protocolvar = SolvoLio.enumProtocol.TAPI
                SettingsBS.strPBX = "BCM"
            End If
            SetPBXspecificParameters(SettingsBS.strPBX)
            ' webdialervar is stored from the autorestart check box.
            SettingsBS.webdialervar = Protocol_chkAutorestart.Checked
            SettingsBS.BSServerNamevar = Protocol_cboBackStageServer.Text
            SettingsBS.SUMServernamevar = Mailbox_cboUMServer.Text
            SettingsBS.SUMServerFaxnamevar = Mailbox_cboFax.Text

            ' Button availability is recomputed for the current communication after the protocol
            ' settings above have changed.
            ButtonEnabledCheck(Communications.GetSelected)
            ButtonEnabledWrite(Communications.GetSelected)
        Catch ex As Exception
            log_add("INTERN", "Error when saving Communications: " & ex.Message)
        End Try

        'Communications-H.323
        Try
            SettingsBS.GatekeeperAddressvar = H323_txtGatekeeper.Text
            SettingsBS.GatekeeperLogonvar = H323_txtPassword.Text
            SettingsBS.AudioCaptureTerminalvar = H323_cboAudioIn.Text
            SettingsBS.AudioRenderTerminalvar = H323_cboAudioOut.Text
            SettingsBS.VideoCaptureTerminalvar = H323_cboVideoIn.Text

            Try
                ' Registry keys are written only when H.323 is enabled. A False result shows a
                ' message and saving continues, and an exception is ignored.
                If Protocol_chkH323.Checked Then
                    If Not SetRegistryKeysForH323() Then
                        'MESSAGE: Error setting the registry keys Webdialer and GatekeeperOCS
                        MsgBox(arrRes(SettingsBS.resvar, 1186).Replace("xx1", vbNewLine))
                    End If
                End If
            Catch
            End Try
        Catch ex As Exception
            log_add("INTERN", "Error when saving H.323: " & ex.Message)
        End Try

        'Communications-SIP
        Try
            SettingsBS.SIPRegistrar = SIP_txtRegistrar.Text
            SettingsBS.SIPRegistrarIsProxy = SIP_chkProxyRegistrar.Checked
            SettingsBS.SIPProxy = SIP_txtProxy.Text
            SettingsBS.SIPPassword = SIP_txtPassword.Text
            ' Each checked codec adds its name in a fixed order, and Join builds a comma list:
            ' G.711 aLaw and G.729 checked give "G.711 aLaw,G.729", and none checked gives an
            ' empty string.
            Dim arrCodecs = New ArrayList
            Dim arrQuality = New ArrayList
            If SIP_chkCodecG711a.Checked Then arrCodecs.Add("G.711 aLaw")
            If SIP_chkCodecG711u.Checked Then arrCodecs.Add("G.711 uLaw")
            If SIP_chkCodecG723_1.Checked Then arrCodecs.Add("G.723.1")
            If SIP_chkCodecG729.Checked Then arrCodecs.Add("G.729")
            If SIP_chkCodecGSM610.Checked Then arrCodecs.Add("GSM 6.10")
            If SIP_chkCodeciLBC.Checked Then arrCodecs.Add("iLBC")
            If SIP_chkCodecH263.Checked Then arrCodecs.Add("H.263")
            If SIP_chkCodecH263_1998.Checked Then arrCodecs.Add("H.263_1998")
            If SIP_chkCodecH264.Checked Then arrCodecs.Add("H.264")

            SettingsBS.SIPCodecs = Join(arrCodecs.ToArray, ",")

            If SIP_chkQualityAEC.Checked Then arrQuality.Add("AEC")
            If SIP_chkQualityVAD.Checked Then arrQuality.Add("VAD")
            If SIP_chkQualityCNG.Checked Then arrQuality.Add("CNG")
            If SIP_chkQualityAGC.Checked Then arrQuality.Add("AGC")

            ' Built the same way: AEC and AGC checked give "AEC,AGC".
            SettingsBS.SIPQuality = Join(arrQuality.ToArray, ",")

            SettingsBS.SIPAudioCaptureTerminalvar = SIP_cboAudioIn.Text.Trim
            SettingsBS.SIPAudioRenderTerminalvar = SIP_cboAudioOut.Text.Trim
            SettingsBS.SIPVideoCaptureTerminalvar = SIP_cboVideoIn.Text.Trim
        Catch ex As Exception
            log_add("INTERN", "Error when saving SIP: " & ex.Message)
        End Try

        'Phone
        Try
            ' Both ring sound paths go through ShortenFileName with appPath before they are
            ' stored.
            SettingsBS.ringsignalexternvar = ShortenFileName(Phone_cboAudioExtern.Text, appPath)
            SettingsBS.ringsignalvar = ShortenFileName(Phone_cboAudioIntern.Text, appPath)
            ' Val reads the leading number, so "3" gives 3 and a 3000 ms timer interval, and text
            ' without a leading number gives 0. The inner Try keeps a rejected interval from
            ' aborting the rest of the Phone group.
            SettingsBS.RingPeriodvar = Val(Phone_cboLoop.Text)
            Try
                RingPlay_Timer.Interval = (SettingsBS.RingPeriodvar) * 1000
            Catch
            End Try
            SettingsBS.AutoSelectCommunication = Phone_chkAutoSelectCommunication.Checked
            ' Compared by item text, so minimization is on only when the second entry is chosen.
            ' The combo must have at least two items, or the exception skips the rest of the Phone
            ' group.
            If Phone_cboCallClears.Text = Phone_cboCallClears.Items(1) Then
                SettingsBS.minimizevar = True
            Else
                SettingsBS.minimizevar = False
            End If
            Dim strTest As String
            strTest = Phone_cboCallArrives.Text
            ' The three arrival entries map to (no maximize, popup), (maximize, popup) and
            ' (maximize, no popup). Text matching none of them leaves both flags unchanged.
            If strTest = Phone_cboCallArrives.Items(0) Then
                SettingsBS.maximizevar = False
                SettingsBS.popupimmediatevar = True
            ElseIf strTest = Phone_cboCallArrives.Items(1) Then
                SettingsBS.maximizevar = True
                SettingsBS.popupimmediatevar = True

            ElseIf strTest = Phone_cboCallArrives.Items(2) Then
                SettingsBS.maximizevar = True
                SettingsBS.popupimmediatevar = False
            End If

            Phone_cboHotkeyDial.DropDownStyle = ComboBoxStyle.DropDown
            Phone_cboHotkeyAnswer.DropDownStyle = ComboBoxStyle.DropDown
            Phone_cboHotkeyTransfer.DropDownStyle = ComboBoxStyle.DropDown
            ' A text with a space stores the second word as the key with modifier &H2, and any
            ' other text stores the whole word with &H0. For example, "Ctrl F9" gives "F9" and 2,
            ' and "F9" gives "F9" and 0. Words after the second are ignored, and an empty text
            ' gives an empty key with 0.
            strTemp = Phone_cboHotkeyDial.Text.Split(New [Char]() {" "c})
            If UBound(strTemp) > 0 Then
                SettingsBS.hotkeycodevar = strTemp(1).Trim
                SettingsBS.hotkeyshiftvar = &H2
            Else
                SettingsBS.hotkeycodevar = strTemp(0).Trim
                SettingsBS.hotkeyshiftvar = &H0
            End If

            ' Same parsing rule as the dial hotkey, stored in the clear fields.
            strTemp = Phone_cboHotkeyAnswer.Text.Split(New [Char]() {" "c})
            If UBound(strTemp) > 0 Then
                SettingsBS.hotkeycodeclearvar = strTemp(1).Trim
                SettingsBS.hotkeyshiftclearvar = &H2
            Else
                SettingsBS.hotkeycodeclearvar = strTemp(0).Trim
                SettingsBS.hotkeyshiftclearvar = &H0
            End If

            ' Same parsing rule again, stored in the transfer fields.
            strTemp = Phone_cboHotkeyTransfer.Text.Split(New [Char]() {" "c})
            If UBound(strTemp) > 0 Then
                SettingsBS.hotkeycodetransfervar = strTemp(1).Trim
                SettingsBS.hotkeyshifttransfervar = &H2
            Else
                SettingsBS.hotkeycodetransfervar = strTemp(0).Trim
                SettingsBS.hotkeyshifttransfervar = &H0
            End If

            ' Called only after all three hotkey pairs are stored, so it sees the complete new
            ' set.
            Start_Hotkeys()

            ' The selected indexes are stored directly; with no selection the stored value is -1.
            SettingsBS.MouseDoubleClick = Phone_cboDoubleClick.SelectedIndex
            SettingsBS.FlagMode = Phone_cboFlag.SelectedIndex
            SettingsBS.ExitModevar = Phone_cboClose.SelectedIndex

            SettingsBS.ACDPinvar = Phone_txtACDPin.Text
            SettingsBS.ACDPinUsed = Phone_chkACDPin.Checked

            'Email for missed calls
            SettingsBS.strMissedEmailAddress = Phone_txtEmail.Text
            SettingsBS.boolMissedEmailActive = Phone_chkEmailMissed.Checked
        Catch ex As Exception
            log_add("INTERN", "Error when saving Phone: " & ex.Message)
        End Try

        'Mailbox
        Try
            ' Mailbox type 0 means unused, 2 means the first type entry, and 3 means any other
            ' entry.
            If Not Mailbox_chkUsed.Checked Then
                SettingsBS.intMailboxType = 0
            ElseIf Mailbox_cboType.Text = Mailbox_cboType.Items(0) Then
                SettingsBS.intMailboxType = 2
            Else
                SettingsBS.intMailboxType = 3
            End If
            SettingsBS.strMailboxPassword = Mailbox_txtAuthority.Text
            SettingsBS.strMailbox = Mailbox_txtNumber.Text

        Catch ex As Exception
            log_add("INTERN", "Error when saving Mailbox: " & ex.Message)
        End Try

        'PresenceInfo
        Try
            ' Exactly eight grid rows (0 to 7) are read. Each row has its own Try, so a missing
            ' row, an empty cell or an empty status skips only that row and leaves its three
            ' entries unchanged. The format is the first character of the status: status "Busy"
            ' with text "Meeting" gives format "B" and complete text "B - Meeting".
            For intBuilder = 0 To 7
                strDialogscanner = ""
                strDialogstatus = ""
                Try
                    strDialogscanner = PresenceInfo_Grid.Rows(intBuilder).Cells(1).Value.ToString
                    strDialogstatus = PresenceInfo_Grid.Rows(intBuilder).Cells(2).Value.ToString.Substring(0, 1)
                    SettingsBS.strFixedInfo(intBuilder) = strDialogscanner
                    SettingsBS.strFixedInfoFormat(intBuilder) = strDialogstatus
                    SettingsBS.strFixedInfoComplete(intBuilder) = strDialogstatus & " - " & strDialogscanner
                Catch
                End Try
            Next
            ' The predefined infos are rebuilt only after all eight arrays are updated.
            Start_InitiatePredefinedInfos()
            load_InfoPredefined()

            ' The three radio buttons map to the two-character codes "00", "10" and "01"; with
            ' none checked the previous code stays.
            If PresenceInfo_radBS1.Checked = True Then SettingsBS.outlookoutofofficevar = "00"
            If PresenceInfo_radBS2.Checked = True Then SettingsBS.outlookoutofofficevar = "10"
            If PresenceInfo_radBS3.Checked = True Then SettingsBS.outlookoutofofficevar = "01"
        Catch ex As Exception
            log_add("INTERN", "Error when saving Presence Info: " & ex.Message)
        End Try

        'IPPhone
        Try
            ' Errors in the IP phone group are ignored without logging.
            SettingsBS.IPPhoneAddress = IPPhone_txtIPAddress.Text
            SettingsBS.IPPhonePassword = IPPhone_txtPassword.Text
        Catch

        End Try

        'Buddy
        Dim enumdialoglistviewTAG As New strucBuddyListViewTag
        Try
            SettingsBS.blfuseiconvar = Buddy_chkUseIcon.Checked
            SettingsBS.blfusecolorvar = Buddy_chkUseColor.Checked
            ' Val turns non-numeric text into 0 for the row and column counts.
            SettingsBS.maxrow = Val(Buddy_cboRow.Text)
            SettingsBS.maxcol = Val(Buddy_cboCol.Text)
            Dim ontop As Boolean = Buddy_chkOnTop.Checked
            ' Any state other than Permanent is stored as 0.
            If ontop Then
                SettingsBS.foregroundvar = enumForeground.Permanent
            Else
                SettingsBS.foregroundvar = 0
            End If
            SettingsBS.BLFDockStylevar = Buddy_cboDocked.SelectedIndex

            'The color for every state is read from the listview control
            For Each lvDialogItem In Buddy_lstviewColor.Items
                ' Each item's Tag must hold a strucBuddyListViewTag. The states map to fixed
                ' slots: IDLE 1, ALERTING 2, BUSY 3, ALERTING2 4. Unknown tags are skipped, and
                ' slot 0 is never written here.
                enumdialoglistviewTAG = lvDialogItem.Tag
                strStateTag = enumdialoglistviewTAG.strTAG
                Select Case strStateTag
                    Case "IDLE"
                        SettingsBS.blfcolor(1) = ColorToRGBvalue(enumdialoglistviewTAG.BackColor)
                        SettingsBS.blficon(1) = enumdialoglistviewTAG.IconFile
                    Case "ALERTING"
                        SettingsBS.blfcolor(2) = ColorToRGBvalue(enumdialoglistviewTAG.BackColor)
                        SettingsBS.blficon(2) = enumdialoglistviewTAG.IconFile
                    Case "ALERTING2"
                        SettingsBS.blfcolor(4) = ColorToRGBvalue(enumdialoglistviewTAG.BackColor)
                        SettingsBS.blficon(4) = enumdialoglistviewTAG.IconFile
                    Case "BUSY"
                        SettingsBS.blfcolor(3) = ColorToRGBvalue(enumdialoglistviewTAG.BackColor)
                        SettingsBS.blficon(3) = enumdialoglistviewTAG.IconFile
                End Select
            Next
            ' After icons and colours are reloaded, the tree view's ImageList is set to Nothing
            ' and back so the view rebinds to the list.
            Start_BuddyLoadIconsAndColors()

            MainWindow.BuddyTreeView.ImageList = Nothing
            MainWindow.BuddyTreeView.ImageList = MainWindow.ImageListGeneral15_Buddy

            'FontDialog
            SettingsBS.fontnamevar = FontDialogBuddy.Font.Name
            ' The font size is stored as text, not as a number.
            SettingsBS.fontsizevar = FontDialogBuddy.Font.Size.ToString
            SettingsBS.fontboldvar = FontDialogBuddy.Font.Bold
            SettingsBS.fontitalicvar = FontDialogBuddy.Font.Italic

            'Forecolor
            SettingsBS.forecolorvar = ColorToRGBvalue(Buddy_CustomPanel.ForeColor)

            'Icon visible
            If Buddy_GridVisible.Rows(0).Cells(0).Value = True Then
                ' BuddyIconMask holds one "1"/"0" flag for each of grid rows 0 to 3 in characters
                ' 1 to 4; rows checked, unchecked, checked, checked give "1011". The Mid statement
                ' replaces characters in place, so the mask must already be at least four
                ' characters long.
                Mid(SettingsBS.BuddyIconMask, 1, 1) = "1"
            Else
                Mid(SettingsBS.BuddyIconMask, 1, 1) = "0"
            End If
            If Buddy_GridVisible.Rows(1).Cells(0).Value = True Then
                Mid(SettingsBS.BuddyIconMask, 2, 1) = "1"
            Else
                Mid(SettingsBS.BuddyIconMask, 2, 1) = "0"
            End If
            If Buddy_GridVisible.Rows(2).Cells(0).Value = True Then
                ' Row 2 also switches the Outlook calendar on or off, in addition to setting its
                ' mask flag.
                SettingsBS.outlookcalendaractivevar = True
                Mid(SettingsBS.BuddyIconMask, 3, 1) = "1"
            Else
                SettingsBS.outlookcalendaractivevar = False
                Mid(SettingsBS.BuddyIconMask, 3, 1) = "0"
            End If
            If Buddy_GridVisible.Rows(3).Cells(0).Value = True Then
                Mid(SettingsBS.BuddyIconMask, 4, 1) = "1"
            Else
                Mid(SettingsBS.BuddyIconMask, 4, 1) = "0"
            End If

            'General
            SettingsBS.forwardallowedvar = CBool(Buddy_GridGeneral.Rows(0).Cells(0).Value)
            ' CBool of an empty cell gives False.
            SettingsBS.showpickupnamevar = CBool(Buddy_GridGeneral.Rows(1).Cells(0).Value)

            ' Both values are taken from the form-level fields, not read from a control here.
            SettingsBS.BuddyPhotoBehaviour = intBuddyPhotoBehaviour
            SettingsBS.BuddyTextAlignment = intBuddyTextAlignment
            ' The buddy field is rebuilt only when the row or column count changed, but its data
            ' is reloaded from the phonebook on every OK.
            If SettingsBS.maxrow <> SettingsBS_Saved.maxrow Or SettingsBS.maxcol <> SettingsBS_Saved.maxcol Then MainWindow.Initiate_BuddyField()
            MainWindow.Initiate_BuddyListDataFromPhonebook()
            Buddy_SetIconsAndPictureVisibilityAll()

            ' The docking is reapplied only when the dock style changed.
            If SettingsBS.BLFDockStylevar <> SettingsBS_Saved.BLFDockStylevar Then BuddyDock(SettingsBS.BLFDockStylevar)
        Catch ex As Exception
            log_add("INTERN", "Error when saving Buddy: " & ex.Message)
        End Try

        'Numbering plan
        Try
            SettingsBS.strLineAccess = Numberingplan_txtAccess.Text.Trim
            SettingsBS.strAreaCode = Numberingplan_txtArea.Text.Trim
            SettingsBS.strAreaCodeAlternative = Numberingplan_txtArea2.Text.Trim
            SettingsBS.strOwnPublic = Numberingplan_txtSubscriber.Text.Trim
            SettingsBS.strPredigitsNational = Numberingplan_txtNational.Text.Trim
            SettingsBS.strPredigitsInternational = Numberingplan_txtInternational.Text.Trim
            ' Val reads the leading number, so a blank field gives 0.
            SettingsBS.intMaxDigitInternalNumber = Val(Numberingplan_txtMaxDigits.Text.Trim)
            SettingsBS.strSMSMobile = Numberingplan_txtMobile.Text.Trim
            SettingsBS.strCountryCodeName = Numberingplan_cboCountry.Text
            Try
                ' The country code is the last space-separated word with "+" removed: "Sample +12"
                ' gives "12". An empty text gives an empty code, and an error keeps the previous
                ' code.
                strTempArray = Numberingplan_cboCountry.Text.Trim.Split(New [Char]() {" "c})
                SettingsBS.strCountryCode = strTempArray(strTempArray.Length - 1).Trim
                SettingsBS.strCountryCode = SettingsBS.strCountryCode.Replace("+", "")
            Catch
            End Try
            ' Only the first entry turns full numbers off; any other text, including an empty one,
            ' turns them on.
            Select Case Numberingplan_cboComplete.Text
                Case Numberingplan_cboComplete.Items(0)
                    SettingsBS.boolMakeFullNumber = False
                Case Else
                    SettingsBS.boolMakeFullNumber = True
            End Select
            ' Same rule: only the first entry keeps the access code.
            Select Case Numberingplan_cboAccessDelivered.Text
                Case Numberingplan_cboAccessDelivered.Items(0)
                    SettingsBS.boolCutAccessCode = False
                Case Else
                    SettingsBS.boolCutAccessCode = True
            End Select

            EmergencyList_Read()

            SettingsBS.boolCOLP = Numberingplan_chkCOLP.Checked
            SettingsBS.boolCOLPCutAccessCodeDelivered = Numberingplan_chkCutAccessRingback.Checked
            SettingsBS.boolCOLPCutAccessCode = Numberingplan_chkCutAccessEstablished.Checked

            ' The four combo texts are stored in a fixed order (camp-on, callback, pickup,
            ' intrusion), so empty fields still keep their comma slots, as in ",,,".
            SettingsBS.strFacilityDigits = Numberingplan_cboCampOn.Text & "," & Numberingplan_cboCallback.Text & "," & Numberingplan_cboPickup.Text & "," & Numberingplan_cboIntrusion.Text
        Catch ex As Exception
            log_add("INTERN", "Error when saving Numbering plan: " & ex.Message)
        End Try

        'SMS
        Try
            SettingsBS.SMSDoNotReplyvar = SMS_txtFooter.Text.Trim
            SettingsBS.boolDirectMessageRetrieval = SMS_chkDirectMessageRetrieval.Checked
            ' The reminder is on only when the second entry is chosen.
            Select Case SMS_cboOutlookReminder.Text
                Case SMS_cboOutlookReminder.Items(1)
                    SettingsBS.SMSRemindervar = True
                Case Else
                    SettingsBS.SMSRemindervar = False
            End Select

            ' With no selection or an index above 2, the notification mode keeps its previous
            ' value.
            Select Case SMS_cboNotify.SelectedIndex
                Case 0
                    SettingsBS.intSMSNotification = enumSMSNotification.AllCallsNoSMS
                Case 1
                    SettingsBS.intSMSNotification = enumSMSNotification.NotificationAfterCallNoResponse
                Case 2
                    SettingsBS.intSMSNotification = enumSMSNotification.AllCallsSMS
            End Select
            ' Index 0 maps to 1 and index 1 to 2; any other index keeps the previous value.
            Select Case SMS_cboSendvia.SelectedIndex
                Case 0
                    SettingsBS.SMSLocalServervar = 1
                Case 1
                    SettingsBS.SMSLocalServervar = 2
            End Select
            Try
                SettingsBS.SMSSerialPortvar = SMS_cboCOMPort.SelectedIndex
            Catch
            End Try
            ' The stored read period is a string ("NEVER", "STARTUP", "1", "10"), and the read
            ' timer is reinitialised only when it differs from the saved value.
            Select Case SMS_cboRead.SelectedIndex
                Case 0
                    SettingsBS.SMSReadPeriodvar = "NEVER"
                Case 1
                    SettingsBS.SMSReadPeriodvar = "STARTUP"
                Case 2
                    SettingsBS.SMSReadPeriodvar = "1"
                Case 3
                    SettingsBS.SMSReadPeriodvar = "10"
            End Select

            If SettingsBS.SMSReadPeriodvar <> SettingsBS_Saved.SMSReadPeriodvar Then SMSInitiateReadMessageTimer()
        Catch ex As Exception
            log_add("INTERN", "Error when saving SMS: " & ex.Message)
        End Try

        'Powerdialer
        Try
            ' The interval is stored one-based (the first entry gives 1), while the attempts index
            ' is stored as it is.
            SettingsBS.PowerDialerInterval = PowerDialer_cboInterval.SelectedIndex + 1
            SettingsBS.PowerDialerAutomatic = PowerDialer_chkIntervalActive.Checked
            SettingsBS.PowerDialerAttempts = PowerDialer_cboAttempts.SelectedIndex
            ' With neither radio button checked, the mode keeps its previous value.
            If PowerDialer_radAfter1.Checked Then SettingsBS.PowerDialerMode = 0
            If PowerDialer_radAfter2.Checked Then SettingsBS.PowerDialerMode = 1

            SettingsBS.PowerDialerTrunkAccessDefault = PowerDialer_radTrunkAccess1.Checked
            SettingsBS.PowerDialerTrunkAccessCode = PowerDialer_txtTrunkAccess.Text

            SettingsBS.PowerDialerCampaign = PowerDialer_txtCampaign.Text.Trim
            ' A non-empty campaign name is shown in the main window header; an empty one hides the
            ' header.
            If SettingsBS.PowerDialerCampaign.Length > 0 Then
                MainWindow.HeaderPowerDialer.TextLabel.Text = SettingsBS.PowerDialerCampaign
                MainWindow.HeaderPowerDialer.Visible = True
            Else
                MainWindow.HeaderPowerDialer.Visible = False
            End If
            MainWindow.PowerDialerHeaderTrunkAccessCode.Text = PowerDialer_txtTrunkAccess.Text.Trim
            ' The Tag carries the default trunk access choice alongside the code text.
            MainWindow.PowerDialerHeaderTrunkAccessCode.Tag = PowerDialer_radTrunkAccess1.Checked

            PowerDialerSetButtonsVisibility()
        Catch

        End Try

        'Application
        Try
            SettingsBS.codeactivevar = Application_chkKeyStrokeActive.Checked
            SettingsBS.codevar = Application_txtKeyStrokeCode.Text
            SettingsBS.ddescriptactivevar = Application_chkDDEActive.Checked
            SettingsBS.startmacrovar = Application_txtDDEApplication.Text
            SettingsBS.macrotopicvar = Application_txtDDETopic.Text
            SettingsBS.macrocommandvar = Application_txtDDECommand.Text
            SettingsBS.incommingvar = Application_chkIncoming.Checked
            SettingsBS.outgoingvar = Application_chkOutgoing.Checked
            SettingsBS.WebServerPort = Val(Application_txtPort.Text)
            SettingsBS.WebServer = Application_chkWebActive.Checked

            ' The web server is restarted only when the port or the active flag changed; Val gives
            ' 0 for a non-numeric port.
            If SettingsBS_Saved.WebServerPort <> SettingsBS.WebServerPort Or SettingsBS_Saved.WebServer <> SettingsBS.WebServer Then
                Start_WebServer()
            End If
        Catch ex As Exception
            log_add("INTERN", "Error when saving Application: " & ex.Message)
        End Try

        'COLOR

        Try
            Dim i As Integer
            ' The colour type is the index of the item whose text equals the combo text; with no
            ' match the previous value stays.
            For i = 0 To Color_cboColor.Items.Count - 1
                If Color_cboColor.Text = Color_cboColor.Items(i).ToString Then SettingsBS.intColorType = i
            Next
            SettingsBS.strBackgroundImageFile = ShortenFileName(Color_cboMyImg.Text, appPathData)
            For i = 0 To Color_cboLayout.Items.Count - 1
                If Color_cboLayout.Text = Color_cboLayout.Items(i).ToString Then SettingsBS.intLayout = i
            Next
            SettingsBS.strBackgroundImageFile = ShortenFileName(Color_cboMyImg.Text, appPath)
            ' Color_Set receives the colour type, image, layout and apply string just stored.
            SettingsBS.strApplyColorImage = Color_BuildTheColorImageApplyString()
            Color_Set(SettingsBS.intColorType, SettingsBS.strBackgroundImageFile, SettingsBS.intLayout, SettingsBS.strApplyColorImage)
        Catch ex As Exception
            log_add("INTERN", "Error when saving Colors: " & ex.Message)
        End Try

        'LANGUAGES
        Try
            ' Each checked button sets its index from 0 to 12; with none checked resvar keeps its
            ' previous value.
            If Language_Rad0.Checked = True Then SettingsBS.resvar = 0
            If Language_Rad1.Checked = True Then SettingsBS.resvar = 1
            If Language_Rad2.Checked = True Then SettingsBS.resvar = 2
            If Language_Rad3.Checked = True Then SettingsBS.resvar = 3
            If Language_Rad4.Checked = True Then SettingsBS.resvar = 4
            If Language_Rad5.Checked = True Then SettingsBS.resvar = 5
            If Language_Rad6.Checked = True Then SettingsBS.resvar = 6
            If Language_Rad7.Checked = True Then SettingsBS.resvar = 7
            If Language_Rad8.Checked = True Then SettingsBS.resvar = 8
            If Language_Rad9.Checked = True Then SettingsBS.resvar = 9
            If Language_Rad10.Checked = True Then SettingsBS.resvar = 10
            If Language_Rad11.Checked = True Then SettingsBS.resvar = 11
            If Language_Rad12.Checked = True Then SettingsBS.resvar = 12
        Catch ex As Exception
            log_add("INTERN", "Error when saving Language: " & ex.Message)
        End Try

        'UPDATE
        Try
            ' With neither radio button checked, the update mode keeps its previous value.
            If Update_radMode0.Checked Then SettingsBS.UpdateMode = enumUpdateMode.Background
            If Update_radMode1.Checked Then SettingsBS.UpdateMode = 1
            SettingsBS.UpdateOn = Update_chkOn.Checked

        Catch
        End Try
        'JABRA
        Try
            ' The error counter is reset on every OK, but Start_Jabra runs only when the H.323 or
            ' SIP capture device changed.
            MainWindow.JabraErrorCounter = 0
            If SettingsBS_Saved.AudioCaptureTerminalvar <> SettingsBS.AudioCaptureTerminalvar _
            Or SettingsBS_Saved.SIPAudioCaptureTerminalvar <> SettingsBS.SIPAudioCaptureTerminalvar Then
                Start_Jabra()
            End If
        Catch
        End Try
        'FAX

        Try
            ' The fax restarts only when the server name changed (ignoring case) and is not empty;
            ' clearing the name does not call Fax_Start.
            If SettingsBS_Saved.SUMServerFaxnamevar.ToUpper <> SettingsBS.SUMServerFaxnamevar.ToUpper And SettingsBS.SUMServerFaxnamevar.Length > 0 Then
                Fax_Start(False)
            End If
        Catch
        End Try

        'NEU TOOLTIPS
        ToolTipForMainFunctionButtons()

        'LANGUAGES
        Try
            ' Resources and the main window are reloaded only after resvar has been set above and
            ' differs from the saved language.
            If SettingsBS_Saved.resvar <> SettingsBS.resvar Then
                read_resource()
                load_MainWindow()
            End If
        Catch ex As Exception
            log_add("INTERN", "Error when loading resources: " & ex.Message)
        End Try

        'Save window parameters
        MainWindow.Save_WindowsParameter()

        'WRITE OF THE NON-GROUPED INI FILES
        write_ini(False)

        ' These start calls run on every OK, unlike the subsystems above that restart only on a
        ' change.
        Start_DDE()
        Start_OutlookCalendarTimer()
        Start_AutoStartConnection()
        ' Closes the dialog after all saving; the wait cursor set earlier is not restored here.
        Me.Close()
    End Sub


End Class
