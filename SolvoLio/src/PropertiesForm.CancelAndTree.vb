' Backs the properties dialog's Cancel button, its page tree and its closing. Selecting a tree
' node hides every control in the right split panel and resets the shared header. It then shows
' the page chosen by the node's Tag string and moves the single HeaderLabel onto that page. Each
' page's controls are adjusted from current settings and from checkboxes on other pages.
' SelectNodeWithTag lets other code open a page by tag, which goes through the same AfterSelect
' path. On close, an active greeting streaming session is stopped before the form disposes itself.
Imports System.Management
Imports System.Threading
#If USE_LAPI2NET = False Then
Imports TAPI3Lib
#End If
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the Cancel result, closes, then disposes, each in its own Try. A failure while setting
    ''' DialogResult still lets Close run, and Dispose runs whatever happened before.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch
        End Try
        Try
            Me.Close()
        Catch
        End Try
        Try
            Me.Dispose()
        Catch
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Show a header, for which the text is the same as the TreeView
        ' node text. All other controls will be invisible to begin with
        Try
            With SplitContainer1.Panel2

                ' Every child of the right panel is hidden, including all pages. A control that
                ' throws is skipped so the loop still finishes.
                For Each c As Control In .Controls

                    Try
                        c.Visible = False
                    Catch
                    End Try
                Next

            End With
            ' The header is rebuilt on every selection: HeaderProperties is cleared and hidden,
            ' and HeaderLabel is restyled as a 38-pixel light gray band docked to the top. Its
            ' 16-point bold font takes only the family name of MyFonts.FontBigBold.
            Try
                With HeaderProperties
                    .TextLabel.Text = ""
                    .Icon.Image = Nothing
                    .TextLabel.Left = 10
                    With HeaderProperties
                        .Visible = False

                    End With
                    With HeaderLabel
                        .Text = ""
                        .AutoSize = False
                        .Dock = DockStyle.Top
                        .Font = New Font(MyFonts.FontBigBold.Name, 16, FontStyle.Bold)
                        .TextAlign = ContentAlignment.TopLeft
                        .Height = 38
                        .BackColor = Color.LightGray

                    End With

                End With
            Catch
            End Try

            ' Tag is compared against fixed upper-case strings, so tags must match exactly. An
            ' unmatched tag leaves every page hidden. In each case the page is made visible and
            ' HeaderLabel is re-parented onto it; because of Dock=Top, the one label sits at the
            ' top of whichever page is current.
            Select Case e.Node.Tag

                Case "LANGUAGE"
                    ' Input language used by UM-Server is defined here
                    Panel_Language.Visible = True
                    HeaderLabel.Parent = Panel_Language

                Case "PHONE"
                    ' Access to phone number aspects is described
                    ' here
                    Panel_Phone.Visible = True
                    HeaderLabel.Parent = Panel_Phone
                Case "MAILBOX"
                    ' UM Voicemail server is selected (if any)
                    Panel_Mailbox.Visible = True
                    Panel_Mailbox.Enabled = True


                    ' Mailbox number is described here

                    HeaderLabel.Parent = Panel_Mailbox
                    ' For the "MDE" PBX value, only the mailbox number fields stay visible, while
                    ' the server group, greetings and type controls are hidden. The type combo
                    ' loses its entry at index 1 when it has at least two, and its first entry is
                    ' selected. For example, items A, B, C become A, C with A selected.
                    If SettingsBS.strPBX = "MDE" Then
                        Mailbox_lblNumber.Visible = True
                        Mailbox_txtNumber.Visible = True
                        Mailbox_grpUMServer.Visible = False
                        UMToolStrip.Visible = False
                        Mailbox_lblGreetings.Visible = False
                        Mailbox_cboGreetings.Visible = False
                        Mailbox_cboType.Visible = False
                        Mailbox_lblType.Visible = False
                        If Mailbox_cboType.Items.Count >= 2 Then
                            Mailbox_cboType.Items.RemoveAt(1)
                        End If
                        Mailbox_cboType.SelectedIndex = 0
                    Else
                        Mailbox_lblNumber.Visible = True
                        Mailbox_txtNumber.Visible = True
                        Mailbox_grpUMServer.Visible = True
                        UMToolStrip.Visible = True
                        Mailbox_lblGreetings.Visible = True
                        Mailbox_cboGreetings.Visible = True
                    End If

                    UMToolStrip.Visible = False
                ' Presence controls follow the backstage server checkbox: they are enabled only
                ' when it is checked.
                Case "BUDDY"
                    ' Presence information is defined here

                    'Presence information is shown here on UM-Server
                    Buddy_lblDeviceState.Enabled = False
                    'Common Icons
                    Buddy_chkUseColor.Enabled = Protocol_chkBackStageServer.Checked
                    Buddy_chkUseIcon.Enabled = Protocol_chkBackStageServer.Checked
                    'DeviceState
                    Buddy_lblDeviceState.Enabled = Protocol_chkBackStageServer.Checked
                    Buddy_cboState.Enabled = Protocol_chkBackStageServer.Checked
                    Buddy_cmdDefaultColors.Enabled = Protocol_chkBackStageServer.Checked
                    Buddy_cmdIcon.Enabled = Protocol_chkBackStageServer.Checked
                    ' Grid rows 0, 1 and 3 are shown only with the backstage server checked, while
                    ' row 2 stays visible. Row 0 takes row 1's height so the grid height can be
                    ' computed from it. With a row height of 22, the grid is 22*4+5 = 93 pixels
                    ' when checked and 22+5 = 27 when not.
                    Buddy_GridVisible.Rows(0).Visible = Protocol_chkBackStageServer.Checked
                    Buddy_GridVisible.Rows(1).Visible = Protocol_chkBackStageServer.Checked
                    Buddy_GridVisible.Rows(3).Visible = Protocol_chkBackStageServer.Checked
                    Buddy_GridVisible.Rows(0).Height = Buddy_GridVisible.Rows(1).Height
                    If Protocol_chkBackStageServer.Checked Then
                        Buddy_GridVisible.Height = Buddy_GridVisible.Rows(0).Height * 4 + 5
                    Else
                        Buddy_GridVisible.Height = Buddy_GridVisible.Rows(0).Height * 1 + 5
                    End If
                    ' Called after the enabled states and row visibility above are set, so it sees
                    ' the current checkbox state.
                    Buddy_checkVisibilityIcons()

                    Panel_Buddy.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Buddy
                Case "PHONEBOOK"
                    Panel_Phonebook.Visible = True
                    ' The same Phonebook_lblNoPhonebookSelected label is given resource entry 1276
                    ' here and entry 1275 on the PROFILE page. Its text therefore depends on which
                    ' of the two pages was opened last.
                    Phonebook_lblNoPhonebookSelected.Text = arrRes(SettingsBS.resvar, 1276)
                    HeaderLabel.Parent = Panel_Phonebook

                Case "NUMBERINGPLAN"
                    Panel_NumberingPlan.Visible = True
                    HeaderLabel.Parent = Panel_NumberingPlan
                Case "IPPHONE"
                    IPPhone_FillPhonebooksCombo(IPPhone_cboPhonebook)
                    Panel_IPPhone.Visible = True
                    HeaderLabel.Parent = Panel_IPPhone
                Case "SMS"
                    SMS_grpGeneral.Height = 120
                    Panel_SMS.Visible = True
                    HeaderLabel.Parent = Panel_SMS
                Case "PASSWORD"
                    Panel_Password.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Password
                Case "PROFILE"

                    Panel_Profile.Visible = True
                    ' Make information box visible
                    Phonebook_lblNoPhonebookSelected.Text = arrRes(SettingsBS.resvar, 1275)
                    ' The whole profile page is usable only when the backstage server checkbox is
                    ' checked.
                    Panel_Profile.Enabled = Protocol_chkBackStageServer.Checked
                    HeaderLabel.Parent = Panel_Profile

                Case "PRESENCEINFO"
                    ' Tabs are rebuilt on each visit. The BS tab is always added. The BP tab is
                    ' added only when both the BP PBX radio button and the TSAPI checkbox are
                    ' checked.
                    PresenceInfo_Tab.TabPages.Clear()
                    If Protocol_radPBX_BP.Checked And Protocol_chkTSAPI.Checked Then
                        PresenceInfo_Tab.Controls.Add(PresenceInfo_TabInfoBS)
                        PresenceInfo_Tab.Controls.Add(PresenceInfo_TabInfoBP)
                    Else
                        PresenceInfo_Tab.Controls.Add(PresenceInfo_TabInfoBS)


                    End If
                    Panel_PresenceInfo.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_PresenceInfo

                Case "APPLICATION"

                    ' The BS info group lives on the presence page but is enabled from here,
                    ' following the backstage server checkbox.
                    PresenceInfo_grpInfoBS.Enabled = Protocol_chkBackStageServer.Checked
                    Panel_Application.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Application

                Case "POWERDIALER"
                    Panel_PowerDialer.Visible = True
                    ' The trunk access radio button shows the access code currently typed on the
                    ' numbering plan page, including edits that are not yet saved.
                    PowerDialer_radTrunkAccess1.Text = Numberingplan_txtAccess.Text
                    HeaderLabel.Parent = Panel_PowerDialer

                Case "COLOR"

                    Panel_Color.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Color

                Case "COMMUNICATION"

                    ' Provides all available communication preferences.

                    Panel_Protocol.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Protocol
                    ' The TSAPI server combo's handler is called directly with Nothing arguments
                    ' to refresh the controls that depend on it, so that handler must accept a
                    ' null sender.
                    Protocol_cboTSAPIServer_SelectedValueChanged(Nothing, Nothing)
                    Try
                        'As soon as TAPI is installed
                        If (SettingsBS.Feature And EnumFeature.TAPI) Then
                            Protocol_chkTAPIModem.Visible = True
                            Protocol_chkBSControl.Visible = True
                            Select Case protocolvar
                                Case enumProtocol.TAPI
                                    If goTAPIModem Is Nothing Then goTAPIModem = New clsTAPIModem
                                Case Else
                            End Select
                        Else
                            Protocol_chkTAPIModem.Visible = False
                            Protocol_chkBSControl.Visible = False
                        End If
                        ProtocolServerListPopulate()

                    Catch
                    End Try
                Case "H323"
                    Try
                        ' A throwaway TAPI object is created only to fill the terminal combos. Its
                        ' TAPI instance is then shut down through the ITTAPI interface. Any
                        ' failure is swallowed and the H323 page is still shown.
                        Dim TapiObject As clsTAPI
                        TapiObject = Nothing
                        If TapiObject Is Nothing Then TapiObject = New clsTAPI
                        With TapiObject
                            .initializeTAPI3()
                            .fillTerminalCombos()
                            CType(.gobjTapiWithEvents, ITTAPI).Shutdown()
                        End With
                        TapiObject = Nothing
                    Catch

                    End Try

                    Panel_H323.Visible = True
                    ' Make information box visible
                    HeaderLabel.Parent = Panel_H323
                Case "SIP"

                    Try
                        ' An existing global SIP object is reused only when it, its window and its
                        ' DM are all present. Otherwise a transient one is created, used to fill
                        ' the combos, then shut down and cleared from the global. A failure is
                        ' logged with its message, and the page is still shown.
                        Dim isTransient As Boolean = False
                        If goSIP Is Nothing OrElse goSIP.SIPWindow Is Nothing OrElse goSIP.SIPWindow.DM Is Nothing Then
                            isTransient = True
                            goSIP = New clsSIP2

                        End If

                        goSIP.fillTerminalCombos()
                        If isTransient Then
                            goSIP.Shutdown()

                            goSIP = Nothing
                        End If
                    Catch EX As Exception
                        Try
                            log_add("SIP", "SIP Cannot create SIP object to fill audio/video device combobox" & EX.Message)
                        Catch
                        End Try
                    End Try
                    Panel_SIP.Visible = True

                    ' Make information box visible
                    HeaderLabel.Parent = Panel_SIP

                Case "UPDATE"
                    Panel_Update.Visible = True

                    ' Make information box visible
                    HeaderLabel.Parent = Panel_Update
                    Try


                        ' Only a superuser can toggle the update checkbox. With AutoCheck off,
                        ' clicks leave its state unchanged.
                        If PasswordStatus = PasswordForm.enumPWTyp.SUPERUSER Then
                            Update_chkOn.AutoCheck = True
                        Else
                            Update_chkOn.AutoCheck = False

                        End If

                    Catch ex As Exception
                    End Try
                    ' The warning label and image are cleared and hidden first, so they stay
                    ' hidden if the principal cast or the role check throws.
                    Try
                        Update_lblUpToDate.Text = ""
                        Update_lblImageUpToDate.Image = Nothing
                        Update_lblUpToDate.Visible = False
                        Update_lblImageUpToDate.Visible = False
                        ' Reads the thread's current principal as a WindowsPrincipal. A
                        ' non-administrator gets resource entry 1536 with the warning icon.
                        Dim objPrincipal As System.Security.Principal.WindowsPrincipal = CType(Thread.CurrentPrincipal, System.Security.Principal.WindowsPrincipal)
                        If Not objPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator) Then
                            Update_lblUpToDate.Text = arrRes(SettingsBS.resvar, 1536)
                            Update_lblImageUpToDate.Image = MainForm.ImageListJournal16.Images("WARNING")

                            Update_lblUpToDate.Visible = True
                            Update_lblImageUpToDate.Visible = True

                        End If
                        Try
                            ' While the non-administrator warning is showing, any open update
                            ' window is closed.
                            If Update_lblUpToDate.Visible = True Then
                                If Not UpdateWindow Is Nothing Then
                                    UpdateWindow.Close()

                                End If

                            End If
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
            End Select
        Catch
        End Try
        ' Runs outside the page Try, so the page is brought to the front and titled with the node
        ' text even if its case failed partway.
        Try
            HeaderLabel.Parent.BringToFront()
            HeaderLabel.Text = e.Node.Text
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Clearing the selection first makes AfterSelect fire even when the matching node is already
    ''' selected. The comparison ignores case and searches only root nodes and their direct
    ''' children, and the first match wins. A null Tag throws on the bare ToUpper call: on a root
    ''' node this skips that node and its children, and on a child it ends the scan of that node's
    ''' remaining children. If nothing matches, no node stays selected.
    ''' </summary>
    Public Sub SelectNodeWithTag(ByVal Tag As String)
        ' This helper function selects a certain node
        TreeView1.SelectedNode = Nothing

        For Each n1 As TreeNode In TreeView1.Nodes

            Try
                n1.Tag.toupper()
                If n1.Tag.toupper() = Tag.ToUpper() Then
                    TreeView1.SelectedNode = n1
                    Exit Sub
                End If
                If n1.Nodes.Count > 0 Then
                    Try
                        For Each n2 As TreeNode In n1.Nodes
                            n2.Tag.toupper()
                            If n2.Tag.toupper() = Tag.ToUpper() Then
                                TreeView1.SelectedNode = n2
                                Exit Sub
                            End If

                        Next

                    Catch

                    End Try


                End If


            Catch

            End Try

        Next

    End Sub

    ''' <summary>
    ''' If a greeting streaming session is active, a stop-greeting request is sent for the current
    ''' device, and the code waits on its response with an argument of 5. The form then disposes
    ''' itself.
    ''' </summary>
    Private Sub PropertiesForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            If goTSAPI.UMSessionState > 0 Then
                goTSAPI.WaitForResponse(goTSAPI.UM_SessionStreaming(gDevice.Device, "", enumStreaming.StopGreeting, enumgreetings.RecordGreeting, ""), 5)
            End If
        Catch
        End Try
        Try
            Me.Dispose()
        Catch
        End Try
    End Sub

End Class
