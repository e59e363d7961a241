' Loads a localized string table from a resource file into the shared array arrRes and then copies
' those strings into the captions, tooltips, column headers and combo lists of the application's
' forms. read_resource has to run first: it clears arrRes and fills it, keyed by a row number and
' a string id. Every load_* routine then reads arrRes(SettingsBS.resvar, id), so changing
' SettingsBS.resvar and calling the loaders again switches every caption to another row.
' load_MainWindow also calls load_UserData, load_VideoWindow, load_BuddyWindow and
' load_JournalStates, and load_PropertiesWindow walks its settings tree through the recursive
' SetNodes. Errors are caught group by group so that one missing control or string does not stop
' the rest, and most loaders write a single log line when any group failed.
Imports System.IO

Module modResourceLoad

    ''' <summary>
    ''' Shared string table with 21 rows (0 to 20) and 2001 columns (0 to 2000). read_resource takes
    ''' the row from the leading digits of an entry's key and the column from the key's last four
    ''' digits. Every loader reads row SettingsBS.resvar, so that value must stay within 0..20.
    ''' After read_resource has cleared the table, an id with no entry gives "" rather than Nothing.
    ''' </summary>
    Public arrRes(20, 2000) As String

    ''' <summary>
    ''' Sets the login form's title, server, device and password labels and logon button from row
    ''' SettingsBS.resvar. It needs read_resource to have run and modApplication.LoginWindow to
    ''' exist. A failure at any assignment skips the rest of the block.
    ''' </summary>
    Public Sub load_LoginWindow()

        Dim blnError As Boolean = False

        Try

            Dim f = modApplication.LoginWindow

            ' String 1571 is used both here in the window title, after the application name, and
            ' below as the logon button caption.
            f.Text = modApplication.ApplicationName & " - " & arrRes(SettingsBS.resvar, 1571)

            f.Protocol_lblBackStageServer.Text = arrRes(SettingsBS.resvar, 310) & ":"
            ' Label text is built from string 310 plus a colon, then every occurrence of
            ' "BackStage" in it is rewritten to "RemoteAgent". For example, "BackStage Server:"
            ' becomes "RemoteAgent Server:".
            f.Protocol_lblBackStageServer.Text = f.Protocol_lblBackStageServer.Text.Replace("BackStage", "RemoteAgent")
            ' No colon is appended here, because load_TSAPI_TAPIServer returns string 626 exactly
            ' as stored, only adjusted for the current protocol.
            f.Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer()
            f.Protocol_lblDevice.Text = arrRes(SettingsBS.resvar, 252) & ":"
            f.Protocol_lblPassword.Text = arrRes(SettingsBS.resvar, 680) & ":"

            f.Protocol_cmdLogon.Text = arrRes(SettingsBS.resvar, 1571)

            ' Clears only the local reference; the form itself stays alive.
            f = Nothing

        Catch
            blnError = True
        End Try

    End Sub

    ''' <summary>
    ''' Copies the seven entries SettingsBS.strFixedInfo(0) to (6) into the predefined-info radio
    ''' buttons 1 to 7. The eighth button gets a resource string in load_MainWindow instead. If
    ''' strFixedInfo has fewer than seven elements, the indexing throws, the remaining buttons keep
    ''' their old text, and the error is logged below.
    ''' </summary>
    Public Sub load_InfoPredefined()

        Dim blnError As Boolean = False

        Try
            Dim f = MainWindow

            f.Info_radPredef1.Text = SettingsBS.strFixedInfo(0)
            f.Info_radPredef2.Text = SettingsBS.strFixedInfo(1)
            f.Info_radPredef3.Text = SettingsBS.strFixedInfo(2)
            f.Info_radPredef4.Text = SettingsBS.strFixedInfo(3)
            f.Info_radPredef5.Text = SettingsBS.strFixedInfo(4)
            f.Info_radPredef6.Text = SettingsBS.strFixedInfo(5)
            f.Info_radPredef7.Text = SettingsBS.strFixedInfo(6)

            f = Nothing

        Catch
            blnError = True
        End Try

        ' A single log entry covers any failure in the block above; the exception itself is not
        ' kept.
        If blnError Then log_add("FILE", "Error while loading resources in load_InfoPredefined")

    End Sub

    ''' <summary>
    ''' Parses the resource file line by line into arrRes. Comment lines, blank lines and block
    ''' keywords are skipped. Each remaining line is read as "key value", where the key's last four
    ''' digits are the column and any digits before them are the row. When an END closes a block
    ''' whose entries went to row 0, row 0 is copied into rows 1 to 9. Every error on a line is
    ''' swallowed, so a bad line is simply dropped.
    ''' </summary>
    Public Sub read_resource() 'read the resource file and fill the array

        Dim strEntry As String = ""
        Dim lngDialogBox As Integer
        Dim s As Boolean = True
        Dim arrHelp() As String
        Dim lngLanguage As Integer
        Dim blnBeginBlock As Boolean = False
        Dim blnContinue As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' The literal contains no backslash, so the first branch always runs and appPath is put in
        ' front of it. Because the two are joined directly, appPath must already end with a path
        ' separator.
        Dim strFileName As String = "SolvoLio.rc"
        If InStr(strFileName, "\") = 0 Then
            strFileName = appPath & strFileName
        Else
            strFileName = strFileName
        End If
        Dim objStreamReader As StreamReader
        Try
            ' The True argument lets the reader pick the encoding from a byte order mark. If the
            ' file cannot be opened, the sub returns before the table is cleared, so earlier
            ' contents stay. On a first call that means every entry is still Nothing, and the
            ' loaders' .Replace, .Trim and .Length calls will throw.
            objStreamReader = New StreamReader(strFileName, True)
        Catch ex As Exception
            Exit Sub
        End Try
        ' Blanks every cell before parsing. Ids missing from the file then read as "" instead of
        ' Nothing or leftovers from an earlier load, which keeps the string operations in the
        ' loaders from throwing.
        For i = 0 To UBound(arrRes)
            For j = 0 To UBound(arrRes, 2)
                arrRes(i, j) = ""
            Next j
        Next i

        ' The loop condition is only a guard; the real exit is the Exit Sub when ReadLine returns
        ' Nothing at end of file.
        While Not (strEntry Is Nothing)
            blnContinue = False
            Try
                strEntry = ""
                strEntry = objStreamReader.ReadLine()
                If strEntry Is Nothing Then Exit Sub
                ' Trimming first lets indented comment markers and keywords be recognized by their
                ' first characters and by whole-line matches.
                strEntry = strEntry.Trim() 'leading and trailing space and its also the remark check
                blnContinue = False
                If strEntry.Length = 0 Then
                    blnContinue = True
                End If

                If Not blnContinue Then
                    Try
                        ' A leading ";", "/" or "\" marks the line as a comment. The line is
                        ' non-empty here, so Substring(0, 1) cannot fail.
                        If strEntry.Substring(0, 1) = ";" Or strEntry.Substring(0, 1) = "/" Or strEntry.Substring(0, 1) = "\" Then
                            blnContinue = True
                        End If
                    Catch
                    End Try
                    Try
                        ' REM lines are skipped case-insensitively. On a line shorter than three
                        ' characters Substring throws, the empty Catch swallows it, and the line
                        ' goes on to parsing instead.
                        If strEntry.Substring(0, 3).ToUpper = "REM" Then
                            blnContinue = True
                        End If
                    Catch
                    End Try
                End If

                If Not blnContinue Then

                    ' BEGIN and STRINGTABLE DISCARDABLE only open a block and carry no entry. The
                    ' match is on the whole trimmed line in upper case, so "Begin" also matches
                    ' but "BEGIN x" does not.
                    Select Case strEntry.ToUpper
                        Case "BEGIN", "STRINGTABLE DISCARDABLE"
                            blnContinue = True
                        Case "END"
                            blnContinue = True
                            ' When a block closes while blnBeginBlock is set, rows 1 to 9 are
                            ' overwritten with row 0, giving those rows row 0's strings as
                            ' defaults. A row-0 block that ends after a block for rows 1 to 9
                            ' therefore wipes those entries, so such blocks must come later in the
                            ' file. Rows 10 to 20 are never touched by this copy.
                            If blnBeginBlock Then
                                For i = 1 To 9
                                    For k = 0 To UBound(arrRes, 2)
                                        arrRes(i, k) = arrRes(0, k)
                                    Next k
                                Next i
                            End If
                    End Select

                End If

                ' Updated on every line, but before this line's own key is parsed. At an END it
                ' therefore reflects the row of the entry before the block's last entry, or 0 if
                ' no entry has been read yet. For a block whose entries all use row 0, the copy
                ' above runs.
                If lngDialogBox = 0 Then
                    blnBeginBlock = True
                Else
                    blnBeginBlock = False
                End If

                If Not blnContinue Then

                    arrHelp = strEntry.Split(CChar(" "))
                    ' The row comes from every character of the key except the last four. A
                    ' four-character key gives an empty prefix, and Val("") is 0, so row 0. A key
                    ' shorter than four characters makes Substring throw, and the line is dropped.
                    lngDialogBox = CInt(Val(arrHelp(0).Substring(0, arrHelp(0).Length - 4)))
                    ' The column comes from the key's last four characters. Val stops at the first
                    ' non-numeric character. A row above 20 or a column above 2000 throws
                    ' IndexOutOfRange, which the Catch swallows, so the entry is lost.
                    lngLanguage = CInt(Val(arrHelp(0).Substring(arrHelp(0).Length - 4, 4)))
                    ' The value is read from a fixed offset of 7 rather than from after the split
                    ' token, so the key and its spacing must fill exactly seven characters. Every
                    ' double quote in the value is removed, including any inside the text.
                    arrRes(lngDialogBox, lngLanguage) = Replace(strEntry.Substring(7).Trim, """", "")

                End If

            Catch
            End Try
        End While

    End Sub

    ''' <summary>
    ''' Returns the server label string 626 for the active protocol. With the default argument of
    ''' 99, TAPI selects case 1 and any other protocol selects case 0. Any other argument picks the
    ''' case directly. Only case 1 changes the text; 0 and every other value return it unchanged.
    ''' </summary>
    Public Function load_TSAPI_TAPIServer(Optional ByVal boolSelection As Integer = 99) As String

        Dim intSelection As Integer

        ' 99 works as a "not given" marker despite the parameter's name. It is the only value that
        ' consults protocolvar.
        If boolSelection = 99 Then
            If protocolvar = enumProtocol.TAPI Then
                intSelection = 1
            Else
                intSelection = 0
            End If
        Else
            intSelection = boolSelection
        End If

        Select Case intSelection
            Case 0
                Return arrRes(SettingsBS.resvar, 626) 'TSAPI Server
            Case 1
                ' Rewrites each "TSAPI" in the string. If string 626 reads "TSAPI Server:", the
                ' result is "TAPI Server:". A translation without that substring comes back
                ' unchanged.
                Return arrRes(SettingsBS.resvar, 626).Replace("TSAPI", "TAPI") 'TAPI Server
            Case Else
                Return arrRes(SettingsBS.resvar, 626)
        End Select

    End Function

    ''' <summary>
    ''' Localizes the labels and picture context menu of the UserDataDisplay control passed in.
    ''' load_MainWindow calls it for its UserDataEdit control. The email label is a fixed literal
    ''' and is not taken from the table.
    ''' </summary>
    Public Sub load_UserData(ByVal UserData As UserDataDisplay)

        Dim blnError As Boolean = False

        Try

            Dim f = UserData

            f.lblName.Text = arrRes(SettingsBS.resvar, 485) & ":"
            f.lblPhone.Text = arrRes(SettingsBS.resvar, 486) & ":"
            f.lblEmail.Text = "Email:"

            f.lblServer.Text = load_TSAPI_TAPIServer()

            f.ContextMenuItem_DeletePicture.Text = arrRes(SettingsBS.resvar, 1091) 'Remove picture
            ' Combines strings 1090 and 60, with ampersands removed from 60. For example, "Add
            ' picture" and "&File" give "Add picture (File) ...". String 1090 keeps its ampersand
            ' here but loses it on the URL item below.
            f.ContextMenuItem_AddPicture.Text = arrRes(SettingsBS.resvar, 1090) & " (" & arrRes(SettingsBS.resvar, 60).Replace("&", "") & ") ..." 'Add picture from file
            f.ContextMenuItem_AddPictureHTTP.Text = arrRes(SettingsBS.resvar, 1090).Replace("&", "") & " (URL) ..." 'Add picture from URL

            f = Nothing

        Catch
            blnError = True
        End Try

        If blnError Then log_add("FILE", "Error while loading resources in load_UserData")

    End Sub

    ''' <summary>
    ''' Recomputes each journal row's status text for the current language and writes it into grid
    ''' cell 16, which load_MainWindow labels with the Action header. A row whose Tag is not a
    ''' modJournal.clsJournalTag, or whose data is missing, throws and is skipped on its own.
    ''' </summary>
    Public Sub load_JournalStates()

        For Each objGridViewRow As DataGridViewRow In MainWindow.JournalGridView.Rows
            Try
                ' The row's Tag holds the journal data; the status is derived from its TypFine and
                ' StatusID values, not read from the grid.
                Dim jRow As modJournal.clsJournalTag = objGridViewRow.Tag
                jRow.JournalData.Status = JournalGetValue_Status(jRow.JournalData.TypFine, jRow.JournalData.StatusID)
                ' The status is written both into the tag's data and into the visible cell, so
                ' both show the same text.
                objGridViewRow.Cells(16).Value = jRow.JournalData.Status
            Catch
            End Try
        Next


        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Localizes the video window's context menu, toolbar and send/receive labels. It is called
    ''' from load_MainWindow, and any failure skips the assignments after it.
    ''' </summary>
    Public Sub load_VideoWindow()

        Dim blnError As Boolean = False

        Try

            Dim f = VideoWindow

            'Context menu
            f.CMSendVideo.Text = arrRes(SettingsBS.resvar, 289) 'Never send video
            f.CMShowMirror.Text = arrRes(SettingsBS.resvar, 297) 'Always show mirror image

            ' Joins the video string 282 with properties string 624, removing ampersands from 624
            ' only, so a mnemonic marker in 282 stays active in this menu caption.
            f.CMVideoFormat.Text = arrRes(SettingsBS.resvar, 282) & " " & arrRes(SettingsBS.resvar, 624).Replace("&", "") 'Video properties

            f.VideoToolStrip1Settings.Text = arrRes(SettingsBS.resvar, 624) 'Video properties

            f.lblSend.Text = arrRes(SettingsBS.resvar, 1017) 'Send
            f.lblSIPSend.Text = arrRes(SettingsBS.resvar, 1017) 'Send

            ' The ampersand is removed here because these are plain labels, where the mnemonic
            ' marker from the menu string is not wanted.
            f.lblVideoReceive.Text = arrRes(SettingsBS.resvar, 282).Replace("&", "") 'Video
            f.lblVideoSend.Text = arrRes(SettingsBS.resvar, 282).Replace("&", "") 'Video

            f = Nothing

        Catch
            blnError = True
        End Try

    End Sub

    ''' <summary>
    ''' Localizes the buddy-list context menu on MainWindow and two controls on
    ''' modApplication.BuddyWindow. Each group has its own Try, so a failure in one still lets the
    ''' next run. Any failure sets blnError, and one log line follows.
    ''' </summary>
    Public Sub load_BuddyWindow()

        Dim blnError As Boolean = False

        Try

            Dim f = MainWindow

            Try
                f.Buddylist_AddGroup.Text = arrRes(SettingsBS.resvar, 1074) 'Add new group
                f.Buddylist_Communications.Text = arrRes(SettingsBS.resvar, 1075) 'Communications
                f.Buddylist_DeflectFrom.Text = arrRes(SettingsBS.resvar, 1071) 'Deflect from
                f.Buddylist_DeflectTo.Text = arrRes(SettingsBS.resvar, 1070) 'Deflect to
                f.Buddylist_DeleteEntry.Text = arrRes(SettingsBS.resvar, 173) 'Remove
                f.Buddylist_Dial.Text = arrRes(SettingsBS.resvar, 11) 'Dial
                f.Buddylist_Diversion.Text = arrRes(SettingsBS.resvar, 22) & "..." 'Diversion
                f.Buddylist_EditEntry.Text = arrRes(SettingsBS.resvar, 624) 'Properties
                f.Buddylist_RenameGroup.Text = arrRes(SettingsBS.resvar, 1078) 'Rename group
                f.Buddylist_Info.Text = arrRes(SettingsBS.resvar, 99) & "..." 'Info...
                f.Buddylist_OLCalendar.Text = arrRes(SettingsBS.resvar, 826) & "..." 'Outlook Calendar...
                f.Buddylist_OLContact.Text = arrRes(SettingsBS.resvar, 381) 'Outlook Contact
                f.Buddylist_Pickup.Text = arrRes(SettingsBS.resvar, 17) 'Pickup
                f.Buddylist_PopUp.Text = arrRes(SettingsBS.resvar, 1072) 'Pop-up
                f.Buddylist_SMSTo.Text = arrRes(SettingsBS.resvar, 1012) 'SMS

                ' This caption is set again at the end of this method from string 933, and that
                ' later value is the one left on the button.
                modApplication.BuddyWindow.cmdProperties.Text = arrRes(SettingsBS.resvar, 65) 'properties
            Catch
                blnError = True
            End Try

            Try
                ' Help label kept in its own Try so that a missing BuddyWindow control does not
                ' stop the menu captions above from being applied.
                modApplication.BuddyWindow.lblBuddyHelp.Text = arrRes(SettingsBS.resvar, 1304)
            Catch
                blnError = True
            End Try

            f = Nothing

            Try
                modApplication.BuddyWindow.cmdProperties.Text = arrRes(SettingsBS.resvar, 933) 'Open profile 
            Catch
                blnError = True
            End Try

            ' Logged inside the outer Try. An unexpected error in the outer block is swallowed
            ' without any log entry.
            If blnError Then log_add("FILE", "Error while loading resources in load_BuddyWindow")

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Localizes the main window in independent Try groups: menus, toolbars, status bar, search
    ''' options, phone and function buttons, power dialer, info, diversion, phonebooks, journal and
    ''' tray. A failure ends only its own group, sets blnError, and leads to one log line.
    ''' Afterwards it refreshes tooltips and calls the video, buddy and journal-state loaders.
    ''' Several captions are copied from controls set earlier, so the order of assignments matters.
    ''' </summary>
    Public Sub load_MainWindow()


        Dim blnError As Boolean = False

        Try

            Dim f = MainWindow

            ' Within one group, the first failing assignment skips every later line in the same
            ' group. Independent captions are therefore split into separate groups.
            Try
                f.ToolStrip2SplitButtonView.Text = arrRes(SettingsBS.resvar, 62)
                f.View_VolumeVisible.Text = arrRes(SettingsBS.resvar, 25)
                f.View_IntegratedWindows.Text = arrRes(SettingsBS.resvar, 1016)
                f.ToolStrip2SplitButtonSettings.Text = arrRes(SettingsBS.resvar, 65)
                ' The leading "&" makes the first character of string 1310 the menu mnemonic.
                f.View_IntegrateBuddy.Text = "&" & arrRes(SettingsBS.resvar, 1310)
                f.View_IntegrateVideo.Text = arrRes(SettingsBS.resvar, 282) 'Video
                ' This literal is replaced later in this method by string 1500. It stays only if
                ' the power dialer group fails before that assignment.
                f.View_IntegratePowerDialer.Text = "Power Dialer"
                f.ToolStrip2SplitButtonHelp.Text = arrRes(SettingsBS.resvar, 80)
                f.Help_Help.Text = arrRes(SettingsBS.resvar, 81)
                ' Online help caption built as string 81 with string 802 in parentheses, for
                ' example "Help (Online)".
                f.Help_HelpOnline.Text = arrRes(SettingsBS.resvar, 81) & " (" & arrRes(SettingsBS.resvar, 802) & ")"
                f.Help_QuickReferenceGuide.Text = arrRes(SettingsBS.resvar, 510)
                f.Help_About.Text = arrRes(SettingsBS.resvar, 82)
                f.View_BuddyVisible.Text = arrRes(SettingsBS.resvar, 1312)
                f.Help_Trace.Text = arrRes(SettingsBS.resvar, 1385)

            Catch
                blnError = True
            End Try

            ' Tooltip failures here are ignored and do not set blnError.
            Try
                f.ToolStripSplitButtonSearchFixed.ToolTipText = arrRes(SettingsBS.resvar, 1020)
            Catch
            End Try

            Try
                f.ToolStripSplitButtonCommunicationFixed.Text = arrRes(SettingsBS.resvar, 1010) 'Communications
                ' GUIBlankoffset4 is placed in front of the caption, as it is for the other
                ' split-button texts in this method.
                f.ToolStripSplitButtonCommunicationNew.Text = GUIBlankoffset4 & arrRes(SettingsBS.resvar, 1011) 'New Communications
                Try 'if language resources is not showing correctly occur an exception
                    f.CommTabPages.TabPages(0).Text = arrRes(SettingsBS.resvar, 1011)
                Catch
                End Try

                f.ToolStripSplitButtonJournalFixed.Text = arrRes(SettingsBS.resvar, 450) 'Journal
                f.ToolStripSplitButtonPhonebookFixed.Text = arrRes(SettingsBS.resvar, 92) 'Phonebooks
                f.ToolStripSplitButtonFeatureFixed.Text = arrRes(SettingsBS.resvar, 1050) 'Commands

                ' AutoSize is turned on while the new text is set and the strip is refreshed, so
                ' each item takes its width from the translated caption. AutoSize is then turned
                ' off so that the forced height of 40 below can hold.
                f.ToolStrip3Communication.AutoSize = True
                f.ToolStrip3Phonebooks.AutoSize = True
                f.ToolStrip3Journal.AutoSize = True

                f.ToolStrip3Communication.Text = arrRes(SettingsBS.resvar, 1010) 'Communications
                f.ToolStrip3Phonebooks.Text = arrRes(SettingsBS.resvar, 92) 'Phonebooks

                f.ToolStrip3Journal.Text = arrRes(SettingsBS.resvar, 450) 'Journal

                f.ToolStrip3.Refresh()

                f.ToolStrip3Communication.AutoSize = False
                f.ToolStrip3Phonebooks.AutoSize = False
                f.ToolStrip3Journal.AutoSize = False

                f.ToolStrip3Communication.Height = 40
                f.ToolStrip3Phonebooks.Height = 40
                f.ToolStrip3Journal.Height = 40

                f.StatusProfile.ToolTipText = arrRes(SettingsBS.resvar, 930) 'Profile
                f.StatusInfo.ToolTipText = arrRes(SettingsBS.resvar, 99) 'Info
                f.StatusForward.ToolTipText = arrRes(SettingsBS.resvar, 200) 'Diversion

                Try
                    ' GetResultBook is called three times to set the search-results book's name,
                    ' tab and header. A failure here is swallowed without setting blnError.
                    modApplication.Books.GetResultBook().Name = arrRes(SettingsBS.resvar, 1024) 'Search results
                    modApplication.Books.GetResultBook().Tab.Text = GUIBlankoffset4 & arrRes(SettingsBS.resvar, 1024) 'Search results
                    modApplication.Books.GetResultBook().Header.TextLabel.Text = arrRes(SettingsBS.resvar, 1024) 'Search results
                Catch ex As Exception
                End Try

            Catch
                blnError = True
            End Try
            'Status
            Try
                f.StatusVolumeSelect.Text = arrRes(SettingsBS.resvar, 8) 'Volume 
                f.StatusVolumeUp.ToolTipText = arrRes(SettingsBS.resvar, 26) 'Volume up
                f.StatusVolumeDown.ToolTipText = arrRes(SettingsBS.resvar, 27) 'Volume down
                f.StatusVolumeSelect.DropDownItems(0).Text = arrRes(SettingsBS.resvar, 286) 'Headphone
                f.StatusVolumeSelect.DropDownItems(1).Text = arrRes(SettingsBS.resvar, 287) 'Handset
                Try
                    f.StatusMute.Text = arrRes(SettingsBS.resvar, 284) 'Mute
                Catch
                End Try
                ' Falls back to the literal "Mute" when string 284 is blank, so the button never
                ' shows empty.
                If f.StatusMute.Text.Trim.Length = 0 Then f.StatusMute.Text = "Mute"

                f.StatusProgressBar.ToolTipText = arrRes(SettingsBS.resvar, 860) 'Statusbar
            Catch
                blnError = True
            End Try

            Try
                f.Search_InString.Text = arrRes(SettingsBS.resvar, 1021)
                f.Search_MatchCase.Text = arrRes(SettingsBS.resvar, 1022)
                f.Search_Immediate.Text = arrRes(SettingsBS.resvar, 1023)
                f.Search_BestMatch.Text = arrRes(SettingsBS.resvar, 1019) 'best match
            Catch
                blnError = True
            End Try

            Try
                Try
                    f.CutToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 1401) 'Cut
                    f.CopyToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 956) 'Copy
                    f.PasteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 957) 'Paste
                    f.DeleteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 75) 'Delete
                Catch ex As Exception
                End Try

                'Transfer
                f.PhoneNewCombo.Items.Clear()
                ' Four items are added, the last using PhoneNewComboSelections(3). If any of these
                ' calls throws, the Clear and SetPBXspecificParameters below are skipped and
                ' blnError is set.
                f.PhoneNewCombo.Items.Add(New ComboBoxIconItem(arrRes(SettingsBS.resvar, 97), GUIEnumNewCommunicationSelection.newPhone)) 'To Phone
                f.PhoneNewCombo.Items.Add(New ComboBoxIconItem("BusinessPhone " & arrRes(SettingsBS.resvar, 100), GUIEnumNewCommunicationSelection.newBusinessPhone)) 'Business phone
                f.PhoneNewCombo.Items.Add(New ComboBoxIconItem("SMS", GUIEnumNewCommunicationSelection.newSMS)) 'SMS
                f.PhoneNewCombo.Items.Add(New ComboBoxIconItem(PhoneNewComboSelections(3), GUIEnumNewCommunicationSelection.newFax)) 'Fax
                ' Clears the list again, so what the combo holds after this group depends only on
                ' SetPBXspecificParameters with SettingsBS.strPBX.
                f.PhoneNewCombo.Items.Clear()
                SetPBXspecificParameters(SettingsBS.strPBX)

            Catch
                blnError = True
            End Try

            Try
                ' The header removes both the ampersand and the trailing ellipsis, so a menu
                ' string like "&New communication..." shows as "New communication".
                f.HeaderNewCommunication.TextLabel.Text = arrRes(SettingsBS.resvar, 1012).Replace("&", "").Replace("...", "") 'new communication 
                f.NewTSI_Resolve.Text = arrRes(SettingsBS.resvar, 1015) 'To Search (Resolve)
                f.PhonebookTo.Text = arrRes(SettingsBS.resvar, 1014) & ":" 'To Phonebook

                ' Answer and Dial strings joined with a slash into one caption. The copies below
                ' reuse this text.
                f.PhoneControlToolStrip_Up.Text = arrRes(SettingsBS.resvar, 10) & "/" & arrRes(SettingsBS.resvar, 11) 'Answer/Dial
                f.PhoneControlToolStrip_Down.Text = arrRes(SettingsBS.resvar, 13) 'Down
                f.PhoneControlToolStrip_Transfer.Text = arrRes(SettingsBS.resvar, 12) 'transfer
                f.PhoneControlToolStrip_SendUM.Text = arrRes(SettingsBS.resvar, 1001) 'Send UM
                ' Send UM and Send IM both use string 1001.
                f.PhoneControlToolStrip_SendIM.Text = arrRes(SettingsBS.resvar, 1001) 'Send IM
                f.PhoneControlToolStrip_SendSMS.Text = arrRes(SettingsBS.resvar, 1000) 'Send SMS
                f.PhoneControlToolStrip_Ready.Text = arrRes(SettingsBS.resvar, 183) 'ready
                f.PhoneControlToolStrip_Pause.Text = arrRes(SettingsBS.resvar, 184) 'pause
                f.PhoneControlToolStrip_Clerical.Text = arrRes(SettingsBS.resvar, 182) 'clerical
                f.PhoneControlToolStrip_Mailbox.Text = arrRes(SettingsBS.resvar, 262) 'mailbox

                'Function Buttons
                f.CommStrip1Function.Text = arrRes(SettingsBS.resvar, 63) 'Function
                f.Comm_Strip1Campon.Text = arrRes(SettingsBS.resvar, 16) 'camp on
                f.Comm_Strip1Callback.Text = arrRes(SettingsBS.resvar, 14) 'callback
                f.Comm_Strip1Conference.Text = arrRes(SettingsBS.resvar, 18) 'conference
                f.Comm_Strip1DTMF.Text = arrRes(SettingsBS.resvar, 19) 'DTMF
                f.Comm_Strip1Deflect.Text = arrRes(SettingsBS.resvar, 37) 'deflect
                f.Comm_Strip1Recording.Text = arrRes(SettingsBS.resvar, 24) 'recording
                f.Comm_Strip1Pickup.Text = arrRes(SettingsBS.resvar, 17) 'pickup
                f.Comm_Strip1Intrusion.Text = arrRes(SettingsBS.resvar, 15) 'intrusion
                f.Comm_Strip1Hold.Text = arrRes(SettingsBS.resvar, 36) 'hold
                f.Comm_Strip1MSUDial.Text = arrRes(SettingsBS.resvar, 86) 'make second call 
                f.Comm_Strip1MSUAnswer.Text = arrRes(SettingsBS.resvar, 87) 'answer second call
                f.Comm_Strip1MSUTransfer.Text = arrRes(SettingsBS.resvar, 84)

                'Phone control
                f.Comm_Strip1Down.Text = f.PhoneControlToolStrip_Down.Text
                ' Copies the captions just set on PhoneControlToolStrip. This only works because
                ' those assignments come first in this same group.
                f.Comm_Strip1Up.Text = f.PhoneControlToolStrip_Up.Text
                f.Comm_Strip1Transfer.Text = f.PhoneControlToolStrip_Transfer.Text
                f.Comm_Strip1Mailbox.Text = f.PhoneControlToolStrip_Mailbox.Text

                'View Menu
                f.View_FunctionsVisible.Text = arrRes(SettingsBS.resvar, 63) & "..." 'Functions

                'Toolbar
                f.Toolbar_Strip1Campon.Text = f.Comm_Strip1Campon.Text
                ' The toolbar copies read from Comm_Strip1 captions set earlier in this group, so
                ' reordering these lines would copy stale text.
                f.Toolbar_Strip1Callback.Text = f.Comm_Strip1Callback.Text
                f.Toolbar_Strip1Conference.Text = f.Comm_Strip1Conference.Text
                f.Toolbar_Strip1DTMF.Text = f.Comm_Strip1DTMF.Text
                f.Toolbar_Strip1Deflect.Text = f.Comm_Strip1Deflect.Text
                f.Toolbar_Strip1Recording.Text = f.Comm_Strip1Recording.Text

                f.Toolbar_Strip1Pickup.Text = f.Comm_Strip1Pickup.Text
                f.Toolbar_Strip1Intrusion.Text = f.Comm_Strip1Intrusion.Text
                f.Toolbar_Strip1Hold.Text = f.Comm_Strip1Hold.Text
                f.Toolbar_Strip1MSUDial.Text = f.Comm_Strip1MSUDial.Text
                f.Toolbar_Strip1MSUAnswer.Text = f.Comm_Strip1MSUAnswer.Text
                f.Toolbar_Strip1MSUTransfer.Text = f.Comm_Strip1MSUTransfer.Text
                f.Toolbar_Strip1Mailbox.Text = f.Comm_Strip1Mailbox.Text

                'Function Buttons
                f.PhoneControlToolStrip_Campon.Text = f.Comm_Strip1Campon.Text
                ' The PhoneControlToolStrip function buttons also mirror Comm_Strip1, so one
                ' resource id drives three sets of buttons.
                f.PhoneControlToolStrip_Callback.Text = f.Comm_Strip1Callback.Text
                f.PhoneControlToolStrip_Conference.Text = f.Comm_Strip1Conference.Text
                f.PhoneControlToolStrip_DTMF.Text = f.Comm_Strip1DTMF.Text
                f.PhoneControlToolStrip_Deflect.Text = f.Comm_Strip1Deflect.Text
                f.PhoneControlToolStrip_Recording.Text = f.Comm_Strip1Recording.Text

                f.PhoneControlToolStrip_Pickup.Text = f.Comm_Strip1Pickup.Text
                f.PhoneControlToolStrip_Intrusion.Text = f.Comm_Strip1Intrusion.Text
                f.PhoneControlToolStrip_Hold.Text = f.Comm_Strip1Hold.Text
                f.PhoneControlToolStrip_MSUDial.Text = f.Comm_Strip1MSUDial.Text
                f.PhoneControlToolStrip_MSUAnswer.Text = f.Comm_Strip1MSUAnswer.Text
                f.PhoneControlToolStrip_MSUTransfer.Text = f.Comm_Strip1MSUTransfer.Text
            Catch
                blnError = True
            End Try

            ' This group replaces the earlier literal "Power Dialer" caption with string 1500.
            Try
                'Power Dialer
                f.View_IntegratePowerDialer.Text = arrRes(SettingsBS.resvar, 1500) 'Power Dialer
                f.PowerDialerToolStrip_Properties.Text = arrRes(SettingsBS.resvar, 624) 'properties
                f.PowerDialerToolStrip_Start.Text = arrRes(SettingsBS.resvar, 1508) 'start power dialer
                f.PowerDialerToolStrip_Stop.Text = arrRes(SettingsBS.resvar, 1509) 'stop power dialer
                Try
                    ' Only columns 0, 2, 3, 4, 5 and 7 are labelled, with column 0 fixed to "#". A
                    ' grid with fewer columns throws, and the inner Catch ignores it without
                    ' flagging an error.
                    modApplication.MainWindow.PowerDialerGridView.Columns(0).HeaderText = "#" 'index
                    modApplication.MainWindow.PowerDialerGridView.Columns(2).HeaderText = arrRes(SettingsBS.resvar, 486) 'phone
                    modApplication.MainWindow.PowerDialerGridView.Columns(3).HeaderText = arrRes(SettingsBS.resvar, 485) 'name
                    modApplication.MainWindow.PowerDialerGridView.Columns(4).HeaderText = arrRes(SettingsBS.resvar, 1004) 'action
                    modApplication.MainWindow.PowerDialerGridView.Columns(5).HeaderText = arrRes(SettingsBS.resvar, 1501) 'attempts
                    modApplication.MainWindow.PowerDialerGridView.Columns(7).HeaderText = arrRes(SettingsBS.resvar, 1520)
                Catch ex As Exception
                End Try
            Catch
                blnError = True
            End Try

            Try
                f.NewUMgrp.Text = arrRes(SettingsBS.resvar, 1003) 'Callback config, please select
                f.NewUMradCallback.Text = arrRes(SettingsBS.resvar, 102) 'DoCallback
                f.NewUMradText.Text = arrRes(SettingsBS.resvar, 103) 'InstantMessage
                f.NewUMradVoice.Text = arrRes(SettingsBS.resvar, 106) 'Voice Mail
            Catch
                blnError = True
            End Try

            Try
                ' GUIBlankoffset4 is put in front of the split-button caption. The header label
                ' below gets the bare string.
                f.ToolStripSplitButtonInfo.Text = GUIBlankoffset4 & arrRes(SettingsBS.resvar, 99) 'Info
                f.HeaderInfo.TextLabel.Text = arrRes(SettingsBS.resvar, 99) 'Info
                'Info
                f.BSInfoTab.Text = arrRes(SettingsBS.resvar, 947).Replace("&", "") 'Info
                f.InfoBS_grpPreferredCommunication.Text = arrRes(SettingsBS.resvar, 167) 'preferred communication
                f.InfoBS_chkShowInfo.Text = arrRes(SettingsBS.resvar, 155) 'show info to caller
                f.InfoBS_chkCallMeOn.Text = arrRes(SettingsBS.resvar, 156) 'call me on
                f.InfoBS_chkSMSTo.Text = arrRes(SettingsBS.resvar, 157) 'SMS to
                f.InfoBS_chkEmailTo.Text = arrRes(SettingsBS.resvar, 158) 'Email to
                f.InfoBS_chkPopUp.Text = arrRes(SettingsBS.resvar, 159) 'Pop-up

                f.PresenceInfoTab.Text = arrRes(SettingsBS.resvar, 948).Replace("&", "") 'Presence Info
                f.Info_grpPredefinedInfo.Text = arrRes(SettingsBS.resvar, 152) 'predefined info
                ' The eighth radio button is the "no predefined information" choice. Buttons 1 to
                ' 7 come from load_InfoPredefined.
                f.Info_radPredef8.Text = arrRes(SettingsBS.resvar, 166) 'no predefined information

                f.FeatureEditButtonSaveClose.Text = arrRes(SettingsBS.resvar, 30) 'ok
                f.FeatureEditButtonClose.Text = arrRes(SettingsBS.resvar, 31) 'cancel
                f.Info_chkPredef.Text = arrRes(SettingsBS.resvar, 356) 'active
            Catch
                blnError = True
            End Try

            Try
                f.ToolStripSplitButtonDiversion.Text = GUIBlankoffset4 & arrRes(SettingsBS.resvar, 200) 'Diversion
                f.HeaderDiversion.TextLabel.Text = arrRes(SettingsBS.resvar, 200) 'Diversion

                f.lbl_DiversionDirect.Text = arrRes(SettingsBS.resvar, 201) 'direct
                f.lbl_DiversionOnBusy.Text = arrRes(SettingsBS.resvar, 202) 'on busy
                f.lbl_DiversionNoAnwser.Text = arrRes(SettingsBS.resvar, 203) 'on no answer
                f.Diversion_chkDirect.Text = arrRes(SettingsBS.resvar, 209) 'direct active
                f.Diversion_chkBusyIntern.Text = arrRes(SettingsBS.resvar, 204) 'on busy intern
                f.Diversion_chkBusyExtern.Text = arrRes(SettingsBS.resvar, 205) 'on busy extern
                ' The no-answer checkboxes reuse the intern and extern strings 204 and 205 from
                ' the busy checkboxes above.
                f.Diversion_chkNoAnswerIntern.Text = arrRes(SettingsBS.resvar, 204) 'on no answer intern
                f.Diversion_chkNoAnswerExtern.Text = arrRes(SettingsBS.resvar, 205) 'on no answer extern

                ' Colons are removed from string 206 before it is used as the detail button text.
                f.Diversion_UserData.DetailButtonText = arrRes(SettingsBS.resvar, 206).Replace(":", "") 'diverted to

                f.FeatureDiversionEditButtonApply.Text = arrRes(SettingsBS.resvar, 207) 'apply change on server
                f.FeatureDiversionEditButtonClose.Text = arrRes(SettingsBS.resvar, 32)
            Catch
                blnError = True
            End Try

            Try
                f.ToolStripSplitButtonProfile.Text = GUIBlankoffset4 & arrRes(SettingsBS.resvar, 930) 'Profile
            Catch
                blnError = True
            End Try

            Try
                f.Phonebook_AddEntry.Text = arrRes(SettingsBS.resvar, 481) 'Add Entry
                f.Phonebook_EditEntry.Text = arrRes(SettingsBS.resvar, 482) 'Properties
                f.Phonebook_DeleteEntry.Text = arrRes(SettingsBS.resvar, 173) 'remove
                f.Phonebook_ShowEntry.Text = arrRes(SettingsBS.resvar, 263) 'Show
                f.Phonebook_Synchronize.Text = arrRes(SettingsBS.resvar, 1043) 'Synchronize
                f.Phonebook_Dial.Text = arrRes(SettingsBS.resvar, 11) 'Dial
                f.Phonebook_SMS.Text = arrRes(SettingsBS.resvar, 1012) 'SMS
                f.Phonebook_CopyMove.Text = arrRes(SettingsBS.resvar, 1040) 'Copy/Move
                f.Phonebook_Copy.Text = arrRes(SettingsBS.resvar, 1041) 'Copy
                f.Phonebook_Move.Text = arrRes(SettingsBS.resvar, 1042) 'Move
                ' Built from the phonebook split-button caption set earlier in this method, plus
                ' properties string 624.
                f.Phonebook_Properties.Text = f.ToolStripSplitButtonPhonebookFixed.Text & " " & arrRes(SettingsBS.resvar, 624) 'properties
            Catch
                blnError = True
            End Try

            Try
                ' Relabels each open phonebook. Column headers and bottom buttons are in separate
                ' Trys, so a book missing a column still gets its buttons localized.
                For Each item As AllPhoneBooks.strucPhonebook In Books.colPhonebooks
                    Try
                        item.DataGrid.Columns.Item(1).HeaderText = arrRes(SettingsBS.resvar, 485) 'name
                        item.DataGrid.Columns.Item(2).HeaderText = arrRes(SettingsBS.resvar, 486) 'phonenumber
                        item.DataGrid.Columns.Item(3).HeaderText = "Email" 'email
                        ' Column 9 shows the protocol-specific server label with the colon
                        ' removed, since it is a grid header.
                        item.DataGrid.Columns.Item(9).HeaderText = load_TSAPI_TAPIServer().Replace(":", "")
                    Catch
                    End Try
                    Try
                        ' Bottom buttons are optional per book, so each is checked for Nothing
                        ' before its caption is set.
                        If Not item.Bottom_Back Is Nothing Then item.Bottom_Back.Text = arrRes(SettingsBS.resvar, 1268)
                        If Not item.Bottom_Close Is Nothing Then item.Bottom_Close.Text = arrRes(SettingsBS.resvar, 32)
                        If Not item.Bottom_Dial Is Nothing Then item.Bottom_Dial.Text = arrRes(SettingsBS.resvar, 11)
                        If Not item.Bottom_Home Is Nothing Then item.Bottom_Home.Text = arrRes(SettingsBS.resvar, 1267)
                        If Not item.Bottom_CreateContact Is Nothing Then item.Bottom_CreateContact.Text = arrRes(SettingsBS.resvar, 1093)
                        If Not item.Bottom_Select Is Nothing Then item.Bottom_Select.Text = arrRes(SettingsBS.resvar, 1269)

                        ' Invalidate makes the bottom strip repaint with the new captions.
                        item.ToolStripBottom.Invalidate()
                    Catch ex As Exception
                    End Try
                Next
            Catch
                blnError = True
            End Try

            Try
                ' The embedded user-data editor is localized through load_UserData. That method
                ' logs its own failures, so they do not set blnError here.
                load_UserData(f.UserDataEdit)
                f.PhonebookEditButtonSaveClose.Text = arrRes(SettingsBS.resvar, 30) 'ok
                f.PhonebookEditButtonClose.Text = arrRes(SettingsBS.resvar, 31) 'cancel
                ' The remove button copies the phonebook delete caption set in the phonebook group
                ' above.
                f.PhonebookEditButtonRemove.Text = f.Phonebook_DeleteEntry.Text
            Catch
                blnError = True
            End Try

            Try
                f.CMS_Journal_Delete.Text = arrRes(SettingsBS.resvar, 173) ' delete
                f.CMS_Journal_DeleteAll.Text = arrRes(SettingsBS.resvar, 451) 'Delete all
                f.CMS_Journal_Dial.Text = arrRes(SettingsBS.resvar, 11) 'dial
                f.CMS_Journal_FaxSave.Text = arrRes(SettingsBS.resvar, 886) 'save fax 
                f.CMS_Journal_FaxShow.Text = arrRes(SettingsBS.resvar, 885) 'show fax
                f.CMS_Journal_NewCommunication.Text = arrRes(SettingsBS.resvar, 1012) 'Send New communication
                f.CMS_Journal_Copy.Text = arrRes(SettingsBS.resvar, 418) 'Copy number
                f.CMS_Journal_Export.Text = "Export..." 'Export
                f.CMS_Journal_Filter.Text = arrRes(SettingsBS.resvar, 1540) & "..." 'Filter
                f.CMS_Journal_Filter_CallIntern.Text = arrRes(SettingsBS.resvar, 264) 'Intern
                f.CMS_Journal_Filter_CallExtern.Text = arrRes(SettingsBS.resvar, 265) 'Extern
                f.CMS_Journal_Filter_CallIn.Text = arrRes(SettingsBS.resvar, 609) 'Calls in
                f.CMS_Journal_Filter_CallOut.Text = arrRes(SettingsBS.resvar, 610) 'Calls out

                Try
                    ' The literal "Export..." stays unless string 1530 is non-empty. If 1530 is
                    ' Nothing, .Length throws, the inner Catch ignores it, and the literal is
                    ' kept.
                    If arrRes(SettingsBS.resvar, 1530).Length > 0 Then f.CMS_Journal_Export.Text = arrRes(SettingsBS.resvar, 1530)
                Catch
                End Try
                f.CMS_Journal_Export_Excel.Text = "MS Excel (.xls)..."
                f.CMS_Journal_Export_File.Text = "Comma Separated File (.csv)..."
                f.CMS_Journal_VoicePlay.Text = arrRes(SettingsBS.resvar, 107) 'voice play
                f.CMS_Journal_VoicePlaySelect1.Text = arrRes(SettingsBS.resvar, 115) 'play right speaker
                f.CMS_Journal_VoicePlaySelect2.Text = arrRes(SettingsBS.resvar, 116) 'play left speaker
                f.CMS_Journal_VoicePlaySelect3.Text = arrRes(SettingsBS.resvar, 117) 'play both speaker
                f.CMS_Journal_VoiceStop.Text = arrRes(SettingsBS.resvar, 108) 'stop playing

            Catch
                blnError = True
            End Try

            Try
                f.HeaderJournal.TextLabel.Text = f.ToolStripSplitButtonJournalFixed.Text

                ' Journal columns are addressed by fixed index: 8 name, 7 phone, 14 email, 9
                ' date/time, 6 call, 10 wait. A different column layout would put these texts on
                ' the wrong headers.
                f.JournalGridView.Columns(8).HeaderText = arrRes(SettingsBS.resvar, 485) 'name
                f.JournalGridView.Columns(8).ToolTipText = arrRes(SettingsBS.resvar, 485) 'name
                f.JournalGridView.Columns(7).HeaderText = arrRes(SettingsBS.resvar, 486) 'Phone
                f.JournalGridView.Columns(7).ToolTipText = arrRes(SettingsBS.resvar, 486) 'Phone
                f.JournalGridView.Columns(14).HeaderText = "Email" 'Email
                f.JournalGridView.Columns(14).ToolTipText = "Email" 'Email
                f.JournalGridView.Columns(9).HeaderText = arrRes(SettingsBS.resvar, 454) 'Date/Time
                f.JournalGridView.Columns(9).ToolTipText = arrRes(SettingsBS.resvar, 454) 'Date/Time
                f.JournalGridView.Columns(6).HeaderText = arrRes(SettingsBS.resvar, 452) 'Call
                f.JournalGridView.Columns(6).ToolTipText = arrRes(SettingsBS.resvar, 452) 'Call
                f.JournalGridView.Columns(10).HeaderText = arrRes(SettingsBS.resvar, 456) 'Wait
                f.JournalGridView.Columns(10).ToolTipText = arrRes(SettingsBS.resvar, 456) 'Wait
                ' Columns 18, 0, 2 and 4 get an empty header with only a tooltip, so they show no
                ' header text.
                f.JournalGridView.Columns(18).HeaderText = ""
                f.JournalGridView.Columns(18).ToolTipText = arrRes(SettingsBS.resvar, 1102) 'voice mail
                f.JournalGridView.Columns(0).HeaderText = ""
                f.JournalGridView.Columns(0).ToolTipText = arrRes(SettingsBS.resvar, 1100) 'state
                ' Column 16 is the cell load_JournalStates fills with each row's status.
                f.JournalGridView.Columns(16).HeaderText = arrRes(SettingsBS.resvar, 1004) 'Action
                f.JournalGridView.Columns(16).ToolTipText = arrRes(SettingsBS.resvar, 1004) 'Action
                f.JournalGridView.Columns(2).HeaderText = ""
                f.JournalGridView.Columns(2).ToolTipText = arrRes(SettingsBS.resvar, 1004) 'Action
                f.JournalGridView.Columns(4).HeaderText = ""
                f.JournalGridView.Columns(4).ToolTipText = arrRes(SettingsBS.resvar, 1101)

            Catch
                blnError = True
            End Try

            Try
                f.Tray_Dial.Text = arrRes(SettingsBS.resvar, 11) 'dial
                f.Tray_NewCommunication.Text = arrRes(SettingsBS.resvar, 1012) 'New communication
                f.Tray_ViewBackStage.Text = arrRes(SettingsBS.resvar, 79) 'Show RemoteAgent Window
                f.Tray_Exit.Text = arrRes(SettingsBS.resvar, 61)
                f.Tray_ViewBuddies.Text = arrRes(SettingsBS.resvar, 1313) 'select or buddy
            Catch
                blnError = True
            End Try

            ' Only the local reference is dropped. The calls below reach the forms through their
            ' own references.
            f = Nothing

            'calculate feature mode use => conditions
            Call ToolTipForMainFunctionButtons()

            ' Called after the main window groups, and outside them, so their failures do not stop
            ' these loaders. load_JournalStates runs last, after the journal headers are set.
            Call load_VideoWindow()
            Call load_BuddyWindow()
            Call load_JournalStates()

            ' One log line for all groups in this method. The chained loaders report their own
            ' errors separately.
            If blnError Then log_add("FILE", "Error while loading resources in load_MainMenu")

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Walks a tree node collection depth first and renames each node from the table according to
    ''' its Tag. After every node, ampersands and ellipses are removed. A node's children are
    ''' processed even if renaming the node itself failed.
    ''' </summary>
    Public Sub SetNodes(ByVal nodes As TreeNodeCollection)

        For Each node As TreeNode In nodes
            Try
                ' Tags are matched as whole uppercase strings. A node with any other Tag, or none,
                ' keeps its current text but still goes through the cleanup below.
                Select Case node.Tag
                    Case "LANGUAGE" 'Common => Language
                        node.Text = arrRes(SettingsBS.resvar, 270)
                    Case "PHONE" 'Common => Phone
                        node.Text = arrRes(SettingsBS.resvar, 97)
                    Case "MAILBOX" 'Common => Mailbox
                        node.Text = arrRes(SettingsBS.resvar, 262)
                    ' BUDDY nodes keep their existing text.
                    Case "BUDDY"
                    Case "PHONEBOOK" 'Common => Phonebook
                        node.Text = arrRes(SettingsBS.resvar, 480)
                    Case "NUMBERINGPLAN" 'Common => Numbering Plan
                        node.Text = arrRes(SettingsBS.resvar, 230)
                    Case "IPPHONE" 'Common => IP Phone
                        node.Text = "IP " & arrRes(SettingsBS.resvar, 251).Replace("&", "")
                    Case "SMS" 'Common => SMS 
                        node.Text = "SMS"
                    Case "PASSWORD" 'Common => Password
                        node.Text = arrRes(SettingsBS.resvar, 680)
                    Case "PROFILE" 'Profile
                        node.Text = arrRes(SettingsBS.resvar, 930)
                    Case "PRESENCEINFO" 'PresenceInfo
                        node.Text = arrRes(SettingsBS.resvar, 99)
                    Case "APPLICATION" 'Applications
                        node.Text = arrRes(SettingsBS.resvar, 69)
                    Case "COLOR" 'Color profiles
                        node.Text = arrRes(SettingsBS.resvar, 1200)
                    Case "COMMUNICATION" 'Communication
                        node.Text = arrRes(SettingsBS.resvar, 1010)
                    Case "H323" 'H.323
                        node.Text = "H.323"
                    Case "SIP" 'SIP
                        node.Text = "SIP"
                    Case "UPDATE" 'Update
                        node.Text = arrRes(SettingsBS.resvar, 1250)
                    Case "OTHERS" 'Others
                        node.Text = arrRes(SettingsBS.resvar, 1245)
                End Select
                ' Cleanup applies to every node. For example, "&Language..." becomes "Language".
                node.Text = node.Text.Replace("&", "").Replace("...", "")
            Catch
            End Try
            ' The recursive call sits outside the Try, so a failing node does not stop its
            ' children from being renamed.
            SetNodes(node.Nodes)
        Next

    End Sub

    ''' <summary>
    ''' Localizes the properties window: the tree nodes through SetNodes, then one Try group per
    ''' settings page. Several combo boxes are cleared and refilled, and their item order must match
    ''' the positions the rest of the program reads. Any group failure sets blnError, and one log
    ''' line follows.
    ''' </summary>
    Public Sub load_PropertiesWindow()

        ' Not initialized explicitly, so it starts False as the Boolean default.
        Dim blnError As Boolean
        Dim arrTypes() As String

        Try
            Dim f = PropertiesWindow

            ' Ampersands are removed so the mnemonic marker in string 65 does not show in the
            ' window title.
            f.Text = arrRes(SettingsBS.resvar, 65).Replace("&", "") 'properties

            'Tree nodes
            SetNodes(f.TreeView1.Nodes)

            'Language
            Try
                f.Language_grpLanguage.Text = arrRes(SettingsBS.resvar, 270) 'Language
            Catch
                blnError = True
            End Try

            'Protocol
            Try
                f.Protocol_grpServer.Text = arrRes(SettingsBS.resvar, 1373) 'server 
                f.Protocol_lblBackStageServer.Text = arrRes(SettingsBS.resvar, 310) & ":" 'RemoteAgent Server:
                f.Protocol_lblTSAPIServer.Text = load_TSAPI_TAPIServer()
                f.Protocol_lblDevice.Text = arrRes(SettingsBS.resvar, 252) & ":" 'Device:
                ' "xx1" marks a line break in string 1185. For example, "Enter devicexx1number"
                ' becomes two lines.
                f.Protocol_lblEnterDevice.Text = arrRes(SettingsBS.resvar, 1185).Replace("xx1", vbNewLine)  'enter device
                f.Protocol_cmdDeviceChange.Text = arrRes(SettingsBS.resvar, 126) 'change
                f.Protocol_grpProtocol.Text = arrRes(SettingsBS.resvar, 330) 'Protocol ...
                ' Joins the autostart and on-logon strings, with two spaces before the
                ' parenthesis.
                f.Protocol_chkAutorestart.Text = arrRes(SettingsBS.resvar, 301) & "  (" & arrRes(SettingsBS.resvar, 314) & ")" 'autostart, onlogon
                f.Protocol_chkBSControl.Text = arrRes(SettingsBS.resvar, 1585) & " RemoteAgent Server" 'control softphone
                f.Protocol_chkPhysicalPhone.Text = "Hardware (" & arrRes(SettingsBS.resvar, 1586) & ")" 'with control
            Catch
                blnError = True
            End Try

            'SIP
            Try
                f.SIP_grpServer.Text = arrRes(SettingsBS.resvar, 1175)  'server 
                f.SIP_lblRegistrar.Text = arrRes(SettingsBS.resvar, 1176) & ":" ' registrar:
                f.SIP_lblProxy.Text = arrRes(SettingsBS.resvar, 1177) & ":" 'proxy:
                f.SIP_chkProxyRegistrar.Text = arrRes(SettingsBS.resvar, 1178) 'use same server for proxy and registrar
                f.SIP_grpSecurity.Text = arrRes(SettingsBS.resvar, 1180) 'security
                f.SIP_chkTLG.Text = "TLG" 'SIP Connect  use TLS, SRTP and G.729
                f.SIP_grpLogon.Text = arrRes(SettingsBS.resvar, 1179) 'logon
                f.SIP_lblPassword.Text = arrRes(SettingsBS.resvar, 342) 'password
                f.SIP_cmdTuning.Text = arrRes(SettingsBS.resvar, 1181) 'DTMF/latency
                ' Each "&" is doubled so the group box shows a literal ampersand instead of
                ' treating it as a mnemonic marker. For example, "Audio & Video" stays as written.
                f.SIP_grpAudioVideoDevice.Text = arrRes(SettingsBS.resvar, 280).Replace("&", "&&") 'audio/Video device
                f.SIP_grpAudioVideo.Text = arrRes(SettingsBS.resvar, 280).Replace("&", "&&") 'audio/Video
                f.SIP_lblAudioIn.Text = arrRes(SettingsBS.resvar, 336) 'audio in
                f.SIP_lblAudioOut.Text = arrRes(SettingsBS.resvar, 337) 'audio out
                f.SIP_lblVideoIn.Text = arrRes(SettingsBS.resvar, 338) 'Video in
                f.SIP_grpCodec.Text = "Codecs"
                f.SIP_grpQuality.Text = "Quality"
            Catch
                blnError = True
            End Try

            'H.323
            Try
                f.H323_grpGatekeeper.Text = arrRes(SettingsBS.resvar, 340)  'gatekeeper 
                f.H323_lblGatekeeper.Text = arrRes(SettingsBS.resvar, 341) 'Gatekeeper
                f.H323_lblPassword.Text = arrRes(SettingsBS.resvar, 342) 'password
                f.Video_grpAudio.Text = arrRes(SettingsBS.resvar, 280).Replace("&", "&&") 'audio device
                f.H323_lblAudioIn.Text = arrRes(SettingsBS.resvar, 336) 'audio in
                f.H323_lblAudioOut.Text = arrRes(SettingsBS.resvar, 337) 'audio out
                f.H323_lblVideoIn.Text = arrRes(SettingsBS.resvar, 338) 'Video in
            Catch
                blnError = True
            End Try

            'SMS
            Try
                ' The general group box gets no caption.
                f.SMS_grpGeneral.Text = ""
                f.SMS_lblFooter.Text = arrRes(SettingsBS.resvar, 444) & ":" 'footer:
                f.SMS_lblNotify.Text = arrRes(SettingsBS.resvar, 448) & ":" 'notify:
                f.SMS_lblOutlookReminder.Text = arrRes(SettingsBS.resvar, 445) 'outlook reminder
                f.SMS_chkDirectMessageRetrieval.Text = arrRes(SettingsBS.resvar, 469) 'direct message retrieval
                f.SMS_lblCOMPort.Text = arrRes(SettingsBS.resvar, 443) & ":" 'COM port:
                f.SMS_cboCOMPort.Items.Clear()
                ' The COM port list gets only the "none" entry here.
                f.SMS_cboCOMPort.Items.Add(arrRes(SettingsBS.resvar, 39)) 'none

                f.SMS_lblRead.Text = arrRes(SettingsBS.resvar, 992) & ":" 'read
                f.SMS_cboRead.Items.Clear()
                ' The Read combo items are added in a fixed order: none, messages, last 24h, all.
                ' The settings code reads them by position, so ids must not be reordered.
                f.SMS_cboRead.Items.Add(arrRes(SettingsBS.resvar, 468)) 'not
                f.SMS_cboRead.Items.Add(arrRes(SettingsBS.resvar, 993)) '.... messages
                f.SMS_cboRead.Items.Add(arrRes(SettingsBS.resvar, 994)) 'from the last 24h
                f.SMS_cboRead.Items.Add(arrRes(SettingsBS.resvar, 995)) 'all
                f.SMS_lblSendvia.Text = arrRes(SettingsBS.resvar, 440) & ":" 'send via
                f.SMS_cboSendvia.Items.Clear()
                f.SMS_cboSendvia.Items.Add(arrRes(SettingsBS.resvar, 442).Replace("&", "")) 'mobile phone
                f.SMS_cboSendvia.Items.Add(arrRes(SettingsBS.resvar, 441).Replace("&", "")) 'SMS SMTP service

                f.SMS_cboNotify.Items.Clear()
                f.SMS_cboNotify.Items.Add(arrRes(SettingsBS.resvar, 468)) 'no
                f.SMS_cboNotify.Items.Add(arrRes(SettingsBS.resvar, 467)) 'short (number)
                f.SMS_cboNotify.Items.Add(arrRes(SettingsBS.resvar, 466)) 'long (name, number)
            Catch
                blnError = True
            End Try

            'Phone
            Try
                f.Phone_lblInternal.Text = arrRes(SettingsBS.resvar, 258) & " - " & arrRes(SettingsBS.resvar, 264) & ":" 'DTMF - Intern:
                f.Phone_lblExternal.Text = arrRes(SettingsBS.resvar, 258) & " - " & arrRes(SettingsBS.resvar, 265) & ":" 'DTMF - Extern:
                f.Phone_cmdInternTest.Text = arrRes(SettingsBS.resvar, 260)
                f.Phone_cmdExternTest.Text = arrRes(SettingsBS.resvar, 260)
                f.Phone_lblLoop.Text = arrRes(SettingsBS.resvar, 1192) 'audio loop
                f.Phone_cmdAudioAdvanced.Text = arrRes(SettingsBS.resvar, 1245) & "..." 'audio advanced
                f.Phone_chkAutoSelectCommunication.Text = arrRes(SettingsBS.resvar, 1193) 'automatic select new communication
                ' The checkbox is shown only when string 1193 gives non-empty text, so resource
                ' files without that string hide the option.
                If f.Phone_chkAutoSelectCommunication.Text.Length > 0 Then
                    f.Phone_chkAutoSelectCommunication.Visible = True
                Else
                    f.Phone_chkAutoSelectCommunication.Visible = False
                End If

                f.Phone_grpAction.Text = arrRes(SettingsBS.resvar, 1194) 'On Action
                f.Phone_lblCallArrives.Text = arrRes(SettingsBS.resvar, 254) & ":" 'call arrives
                f.Phone_cboCallArrives.Items.Clear()
                ' Call-arrives choices in order: never, always, only if no other call is active.
                ' Ampersands are removed because these are combo items.
                f.Phone_cboCallArrives.Items.Add(arrRes(SettingsBS.resvar, 34).Replace("&", "")) '   never
                f.Phone_cboCallArrives.Items.Add(arrRes(SettingsBS.resvar, 256).Replace("&", "")) '   always
                f.Phone_cboCallArrives.Items.Add(arrRes(SettingsBS.resvar, 257).Replace("&", "")) '   Only if no other call is active
                f.Phone_lblCallClears.Text = arrRes(SettingsBS.resvar, 255) & ":" 'call ends 
                f.Phone_cboCallClears.Items.Clear()
                f.Phone_cboCallClears.Items.Add(arrRes(SettingsBS.resvar, 34).Replace("&", "")) '   Never
                f.Phone_cboCallClears.Items.Add(arrRes(SettingsBS.resvar, 33).Replace("&", "")) '   always
                f.Phone_grpHotkey.Text = arrRes(SettingsBS.resvar, 373) 'Hotkey
                f.Phone_lblHotkeyAnswer.Text = arrRes(SettingsBS.resvar, 377) & ":" 'answer:
                f.Phone_lblHotkeyDial.Text = arrRes(SettingsBS.resvar, 376) & ":" 'dial:
                f.Phone_lblHotkeyTransfer.Text = arrRes(SettingsBS.resvar, 12) & ":" 'Transfer:
                Try
                    f.Phone_grpFlag.Text = arrRes(SettingsBS.resvar, 1195) 'flag key
                    f.Phone_cboFlag.Items.Clear()
                    f.Phone_cboFlag.Items.Add(arrRes(SettingsBS.resvar, 34).Replace("&", "")) 'never
                    f.Phone_cboFlag.Items.Add(arrRes(SettingsBS.resvar, 33).Replace("&", "")) 'always
                    ' The third flag-key choice is "always" with string 1196 in parentheses.
                    f.Phone_cboFlag.Items.Add(arrRes(SettingsBS.resvar, 33).Replace("&", "") & " (" & arrRes(SettingsBS.resvar, 1196) & ")") 'always except for transfer
                Catch ex As Exception
                End Try

                Try
                    f.Phone_grpClose.Text = arrRes(SettingsBS.resvar, 1197) 'close key
                    f.Phone_cboClose.Items.Clear()
                    f.Phone_cboClose.Items.Add(arrRes(SettingsBS.resvar, 34).Replace("&", "")) 'never
                    ' String 257 is reused for the close key's "if no call active" choice.
                    f.Phone_cboClose.Items.Add(arrRes(SettingsBS.resvar, 257).Replace("&", "")) 'if no call active
                    f.Phone_cboClose.Items.Add(arrRes(SettingsBS.resvar, 1198).Replace("&", "")) 'only if no second call active
                Catch ex As Exception
                End Try
                f.Phone_grpACD.Text = arrRes(SettingsBS.resvar, 180)
                f.Phone_chkACDPin.Text = arrRes(SettingsBS.resvar, 185) & ":" 'pin:
                f.Phone_grpEmail.Text = arrRes(SettingsBS.resvar, 605) 'missed
                f.Phone_chkEmailMissed.Text = arrRes(SettingsBS.resvar, 158).Replace("&", "") 'email missed calls
                f.Phone_grpOther.Text = arrRes(SettingsBS.resvar, 1190) 'others
                f.Phone_lblDoubleClick.Text = arrRes(SettingsBS.resvar, 1191) & ":" 'Double-Click on logged-out user
                f.Phone_cboDoubleClick.Items.Clear()
                f.Phone_cboDoubleClick.Items.Add(arrRes(SettingsBS.resvar, 11).Replace("&", "")) 'dial
                f.Phone_cboDoubleClick.Items.Add(arrRes(SettingsBS.resvar, 482).Replace("&", "")) 'properties
            Catch
                blnError = True
            End Try

            'Mailbox
            Try
                f.Mailbox_grpGeneral.Text = arrRes(SettingsBS.resvar, 249).Replace("&", "") 'general
                f.Mailbox_lblAuthority.Text = arrRes(SettingsBS.resvar, 125) & ":" 'authority:
                f.Mailbox_lblNumber.Text = arrRes(SettingsBS.resvar, 262) & ":" 'number:
                f.Mailbox_lblType.Text = arrRes(SettingsBS.resvar, 131) & ":" 'type
                f.Mailbox_chkUsed.Text = arrRes(SettingsBS.resvar, 356) 'used
                f.Mailbox_lblGreetings.Text = arrRes(SettingsBS.resvar, 528) 'greetings
                f.Mailbox_grpUMServer.Text = arrRes(SettingsBS.resvar, 318) 'um server
                f.Mailbox_lblUMServer.Text = arrRes(SettingsBS.resvar, 318) 'um
                f.Mailbox_lblFAXServer.Text = arrRes(SettingsBS.resvar, 881) & ":" 'fax
            Catch
                blnError = True
            End Try

            'Numbering Plan
            Try
                f.Numberingplan_grpNumbers.Text = ""
                f.Numberingplan_lblAccess.Text = arrRes(SettingsBS.resvar, 231) & ":" 'access
                f.Numberingplan_lblCountry.Text = arrRes(SettingsBS.resvar, 236) & ":" 'country
                f.Numberingplan_lblInternational.Text = arrRes(SettingsBS.resvar, 232) & ":" 'international
                f.Numberingplan_lblNational.Text = arrRes(SettingsBS.resvar, 233) & ":" 'national
                f.Numberingplan_lblArea.Text = arrRes(SettingsBS.resvar, 234) & ":" 'area
                f.Numberingplan_lblArea2.Text = arrRes(SettingsBS.resvar, 235) & ":" 'area 2
                f.Numberingplan_lblMobile.Text = arrRes(SettingsBS.resvar, 822) & ":" 'mobile
                f.Numberingplan_lblSubscriber.Text = arrRes(SettingsBS.resvar, 238) & ":" 'subscriber
                f.Numberingplan_lblMaxDigits.Text = arrRes(SettingsBS.resvar, 237) & ":" 'max length
                f.Numberingplan_lblComplete.Text = arrRes(SettingsBS.resvar, 240) & ":" 'complete
                f.Numberingplan_lblAccessDelivered.Text = arrRes(SettingsBS.resvar, 239) & ":" 'access
                ' The emergency group shows string 241 without its ellipsis.
                f.Numberingplan_grpEmergency.Text = arrRes(SettingsBS.resvar, 241).Replace("...", "") 'number
                f.Numberingplan_lblEmergencyList.Text = arrRes(SettingsBS.resvar, 242) & ":" 'emergency
                f.Numberingplan_lblEmergencyNew.Text = arrRes(SettingsBS.resvar, 620) & ":" 'new number:
                ' The add and remove buttons get arrows in front of their strings, and the add
                ' caption loses its ellipsis.
                f.NumberingPlan_cmdAdd.Text = "--> " & arrRes(SettingsBS.resvar, 481).Replace("...", "") 'add
                f.NumberingPlan_cmdRemove.Text = "<-- " & arrRes(SettingsBS.resvar, 173) 'remove
                f.Numberingplan_grpCOLP.Text = arrRes(SettingsBS.resvar, 1160) 'connected line presentation
                f.Numberingplan_chkCOLP.Text = arrRes(SettingsBS.resvar, 1161) 'dynamic display of the caller name and number in the phone display
                f.Numberingplan_chkCutAccessRingback.Text = arrRes(SettingsBS.resvar, 1162) & " (" & arrRes(SettingsBS.resvar, 553) & ")" 'cut trunk access code
                f.Numberingplan_chkCutAccessEstablished.Text = arrRes(SettingsBS.resvar, 1162) & " (" & arrRes(SettingsBS.resvar, 554) & ")" 'cut trunk access code
                f.Numberingplan_lblCampOn.Text = arrRes(SettingsBS.resvar, 16) 'camp on
                f.Numberingplan_lblCallback.Text = arrRes(SettingsBS.resvar, 14) 'callback
                f.Numberingplan_lblPickup.Text = arrRes(SettingsBS.resvar, 17) 'pickup
                f.Numberingplan_lblIntrusion.Text = arrRes(SettingsBS.resvar, 15) 'intrusion
                ' Tab captions remove ellipses and ampersands. Tab 0 reuses string 249.
                f.Numberingplan_Tab.TabPages(0).Text = arrRes(SettingsBS.resvar, 249).Replace("...", "").Replace("&", "") 'numbering plan
                f.Numberingplan_Tab.TabPages(1).Text = arrRes(SettingsBS.resvar, 1163).Replace("...", "").Replace("&", "") 'feature access codes
            Catch
                blnError = True
            End Try

            'IP Phone
            Try
                ' Password and phonebook labels remove ampersands and add a colon. The IP address
                ' label reuses string 341 without a colon.
                f.IPPhone_lblPassword.Text = arrRes(SettingsBS.resvar, 679).Replace("&", "") & ":" 'password
                f.IPPhone_lblPhonebook.Text = arrRes(SettingsBS.resvar, 480).Replace("&", "") & ":" 'phonebook
                f.IPPhone_lblIPAddress.Text = arrRes(SettingsBS.resvar, 341).Replace("&", "") 'ip address
                f.IPPhone_grpGeneral.Text = "IP " & arrRes(SettingsBS.resvar, 251).Replace("&", "") 'IP Phone
                f.IPPhone_grpContacts.Text = arrRes(SettingsBS.resvar, 810).Replace("&", "") 'contacts
                f.IPPhone_cmdSend.Text = arrRes(SettingsBS.resvar, 104) 'send
                f.IPPhone_cmdClear.Text = arrRes(SettingsBS.resvar, 622) 'clear
            Catch
                blnError = True
            End Try

            'Buddy properties
            Try
                f.Buddy_tabPage1.Text = arrRes(SettingsBS.resvar, 677).Replace("&", "") 'general
                f.Buddy_grpGeneral.Text = ""
                ' Ampersands are removed from these label and checkbox strings.
                f.Buddy_chkOnTop.Text = arrRes(SettingsBS.resvar, 647).Replace("&", "") 'always on top, don't show icon in taskbar
                f.Buddy_lblRows.Text = arrRes(SettingsBS.resvar, 641).Replace("&", "") & ":" 'rows
                f.Buddy_lblCols.Text = arrRes(SettingsBS.resvar, 642).Replace("&", "") & ":" 'columns
                f.Buddy_lblPasswordProtected.Text = arrRes(SettingsBS.resvar, 1202) 'password protected
                f.Buddy_cmdAllow.Text = arrRes(SettingsBS.resvar, 1203) 'allow
                f.Buddy_tabPage2.Text = arrRes(SettingsBS.resvar, 1200).Replace("&", "") 'color
                f.Buddy_grpColor.Text = ""
                f.Buddy_lblGeneral.Text = arrRes(SettingsBS.resvar, 677).Replace("&", "") 'general
                f.Buddy_cmdTextColor.Text = arrRes(SettingsBS.resvar, 651) 'text color
                f.Buddy_cmdTextFont.Text = arrRes(SettingsBS.resvar, 653) 'font
                f.Buddy_lblCellStyle.Text = arrRes(SettingsBS.resvar, 1204) 'cell style:
                ' The checkboxes remove ampersands and ellipses, while the matching buttons below
                ' keep them, so one string serves both.
                f.Buddy_chkUseColor.Text = arrRes(SettingsBS.resvar, 652).Replace("&", "").Replace("...", "") 'use color
                f.Buddy_chkUseIcon.Text = arrRes(SettingsBS.resvar, 678).Replace("&", "").Replace("...", "") 'use icon
                f.Buddy_cmdColor.Text = arrRes(SettingsBS.resvar, 652) 'Color
                f.Buddy_cmdIcon.Text = arrRes(SettingsBS.resvar, 678) & "..." 'Icon
                f.Buddy_lblDeviceState.Text = arrRes(SettingsBS.resvar, 1208) 'device state
                f.Buddy_lblState.Text = arrRes(SettingsBS.resvar, 1207) 'state states
                f.Buddy_cmdDefaultColors.Text = arrRes(SettingsBS.resvar, 669) 'default colors
                f.Buddy_lblPhoto.Text = arrRes(SettingsBS.resvar, 1210) 'photo
                f.Buddy_lblOtherIcons.Text = arrRes(SettingsBS.resvar, 1220) 'other icons
                f.Buddy_lblText.Text = arrRes(SettingsBS.resvar, 103) 'text:

                Try
                    f.Buddy_cboDocked.Items.Clear()
                    ' Dock choices in order: none, left, top, right, bottom. A failure here leaves
                    ' the combo only partly filled.
                    f.Buddy_cboDocked.Items.Add(arrRes(SettingsBS.resvar, 39)) 'none
                    f.Buddy_cboDocked.Items.Add(arrRes(SettingsBS.resvar, 1221)) 'left
                    f.Buddy_cboDocked.Items.Add(arrRes(SettingsBS.resvar, 1222)) 'Top
                    f.Buddy_cboDocked.Items.Add(arrRes(SettingsBS.resvar, 1223)) 'Right
                    f.Buddy_cboDocked.Items.Add(arrRes(SettingsBS.resvar, 1224)) 'Bottom
                    f.Buddy_lblDocked.Text = arrRes(SettingsBS.resvar, 1225) 'Docked:
                Catch
                End Try

                ' If string 1221 is blank, the combo and label are replaced with English literals.
                ' If 1221 is Nothing, .Trim throws and the combo keeps what the block above
                ' managed to add.
                Try
                    'hotfix for standard resource file + developer version resource <> selected language
                    If arrRes(SettingsBS.resvar, 1221).Trim.Length = 0 Then
                        f.Buddy_cboDocked.Items.Clear()
                        f.Buddy_cboDocked.Items.Add("not used")
                        f.Buddy_cboDocked.Items.Add("Left")
                        f.Buddy_cboDocked.Items.Add("Top")
                        f.Buddy_cboDocked.Items.Add("Right")
                        f.Buddy_cboDocked.Items.Add("Bottom")
                        f.Buddy_lblDocked.Text = "Dock style:"
                    End If
                Catch
                End Try
            Catch
                blnError = True
            End Try

            'Applications
            Try
                f.Application_TabPage1.Text = arrRes(SettingsBS.resvar, 249).Replace("...", "").Replace("&", "") 'general
                f.Application_grpTrigger.Text = arrRes(SettingsBS.resvar, 351) 'trigger
                f.Application_chkIncoming.Text = arrRes(SettingsBS.resvar, 352) 'incoming
                f.Application_chkOutgoing.Text = arrRes(SettingsBS.resvar, 353) 'outgoing
                ' The web group caption is "http-" followed by string 442 without ampersands.
                f.Application_grpWeb.Text = "http-" & arrRes(SettingsBS.resvar, 442).Replace("&", "") 'mobile
                ' String 356 is the "active" caption shared by the web, keystroke and DDE
                ' checkboxes.
                f.Application_chkWebActive.Text = arrRes(SettingsBS.resvar, 356) 'active
                f.Application_lblPort.Text = arrRes(SettingsBS.resvar, 405).Replace("&", "") & ":" 'port
                f.Application_lblSample.Text = arrRes(SettingsBS.resvar, 1560).Replace("&", "") & ":" 'sample
                f.Application_TabPage3.Text = arrRes(SettingsBS.resvar, 355).Replace("&", "") 'keystroke
                f.Application_grpKeystroke.Text = arrRes(SettingsBS.resvar, 355) 'keystroke
                f.Application_lblKeyStrokeCode.Text = arrRes(SettingsBS.resvar, 357) 'code
                f.Application_chkKeyStrokeActive.Text = arrRes(SettingsBS.resvar, 356) 'active
                f.Application_TabPage2.Text = arrRes(SettingsBS.resvar, 363).Replace("&", "") 'dde
                f.Application_grpDDE.Text = arrRes(SettingsBS.resvar, 363) 'dde dynamic data exchange
                f.Application_chkDDEActive.Text = arrRes(SettingsBS.resvar, 356) 'active
                f.Application_lblDDEApplication.Text = arrRes(SettingsBS.resvar, 364) 'application
                f.Application_lblDDETopic.Text = arrRes(SettingsBS.resvar, 365) 'topic
                f.Application_lblDDECommand.Text = arrRes(SettingsBS.resvar, 366) 'Command
                f.Application_cmdMSACCESS.Text = arrRes(SettingsBS.resvar, 367) 'Access
                f.Application_cmdMSEXCEL.Text = arrRes(SettingsBS.resvar, 378) 'excel
            Catch
                blnError = True
            End Try

            'Password
            Try
                f.Password_grpUser.Text = arrRes(SettingsBS.resvar, 683) 'user group
                f.Password_lblUser.Text = arrRes(SettingsBS.resvar, 681) 'current password
                f.Password_lblUserNew.Text = arrRes(SettingsBS.resvar, 686) 'new password
                f.Password_lblUserNewConfirm.Text = arrRes(SettingsBS.resvar, 687) 'confirm new password
                f.Password_cmdUserChange.Text = arrRes(SettingsBS.resvar, 685) 'change password
                f.Password_cmdUserOK.Text = arrRes(SettingsBS.resvar, 30) 'ok
                f.Password_grpSuperUser.Text = arrRes(SettingsBS.resvar, 684) 'administrator group
                f.Password_lblSuperUser.Text = arrRes(SettingsBS.resvar, 681) 'current password
                f.Password_lblSuperUserNew.Text = arrRes(SettingsBS.resvar, 686) 'new password
                f.Password_lblSuperUserNewConfirm.Text = arrRes(SettingsBS.resvar, 687) 'confirm new password
                f.Password_cmdSuperUserChange.Text = arrRes(SettingsBS.resvar, 685) 'change password
                f.Password_cmdSuperUserOK.Text = arrRes(SettingsBS.resvar, 30) 'ok
            Catch
                blnError = True
            End Try

            'Presence Info
            Try
                f.PresenceInfo_grpInfoBS.Text = arrRes(SettingsBS.resvar, 1280) 'RemoteAgent Server Info
                f.PresenceInfo_lblBSRemark.Text = arrRes(SettingsBS.resvar, 1281) 'Note:
                f.PresenceInfo_lblBSRemarkText.Text = arrRes(SettingsBS.resvar, 1282) 'You can enter an information text
                f.PresenceInfo_TabInfoBS.Text = arrRes(SettingsBS.resvar, 947).Replace("&", "") 'info
                f.PresenceInfo_radBS1.Text = arrRes(SettingsBS.resvar, 39) 'none
                f.PresenceInfo_TabInfoBP.Text = arrRes(SettingsBS.resvar, 948).Replace("&", "") 'presence info
                ' Column 0 header is a fixed literal. Colons are removed from the other headers.
                f.PresenceInfo_Grid.Columns(0).HeaderText = "Position"
                f.PresenceInfo_Grid.Columns(1).HeaderText = arrRes(SettingsBS.resvar, 152).Replace(":", "") 'Predefined info
                f.PresenceInfo_Grid.Columns(2).HeaderText = arrRes(SettingsBS.resvar, 170).Replace(":", "") 'Info text
                f.PresenceInfo_lblFreeMessage.Text = arrRes(SettingsBS.resvar, 172) 'free info for all BP
            Catch
                blnError = True
            End Try

            'Power Dialer
            Try
                ' String 677 without ampersands, also used for the buddy general tab.
                f.PowerDialer_grpGeneral.Text = arrRes(SettingsBS.resvar, 677).Replace("&", "") 'general
                f.PowerDialer_grpInterval.Text = arrRes(SettingsBS.resvar, 1503) 'Pause Interval
                f.PowerDialer_lblAttempts.Text = arrRes(SettingsBS.resvar, 1501) & ":" 'attempts:
                f.PowerDialer_lblInterval.Text = arrRes(SettingsBS.resvar, 1507) 'If the caller does not answer a call:
                f.PowerDialer_radAfter1.Text = arrRes(SettingsBS.resvar, 1505) '   Abort calling after:
                f.PowerDialer_radAfter2.Text = arrRes(SettingsBS.resvar, 1506) '  Proceed to the next call after:
                f.PowerDialer_cmdLoadFile.Text = arrRes(SettingsBS.resvar, 1502) 'Load file (.CSV)
                f.PowerDialer_chkIntervalActive.Text = arrRes(SettingsBS.resvar, 1504) 'active
                f.PowerDialer_grpTrunkAccess.Text = arrRes(SettingsBS.resvar, 231) 'access
                f.PowerDialer_lblCampaign.Text = arrRes(SettingsBS.resvar, 1510) 'campaign:
            Catch
                blnError = True
            End Try

            'color
            Try
                ' Color group and label share string 1231. The main and buddy checkboxes reuse
                ' 1233 and 1234 for both color and image.
                f.Color_grpColor.Text = arrRes(SettingsBS.resvar, 1231)
                f.Color_lblColor.Text = arrRes(SettingsBS.resvar, 1231) & ":"
                f.Color_chkColorMain.Text = arrRes(SettingsBS.resvar, 1233)
                f.Color_chkColorBuddy.Text = arrRes(SettingsBS.resvar, 1234)
                f.Color_lblWarning.Text = arrRes(SettingsBS.resvar, 1242)
                f.Color_grpImage.Text = arrRes(SettingsBS.resvar, 1232)
                f.Color_lblImage.Text = arrRes(SettingsBS.resvar, 1235)
                f.Color_lblLayout.Text = arrRes(SettingsBS.resvar, 1236)
                f.Color_chkImageMain.Text = arrRes(SettingsBS.resvar, 1233)
                f.Color_chkImageBuddy.Text = arrRes(SettingsBS.resvar, 1234)
                f.Color_llMoreBackground.Text = arrRes(SettingsBS.resvar, 268)
            Catch
                blnError = True
            End Try

            Try
                f.Update_chkOn.Text = arrRes(SettingsBS.resvar, 154) 'active
                f.Update_grpUpdate.Text = arrRes(SettingsBS.resvar, 1251) 'update
                f.Update_radMode0.Text = arrRes(SettingsBS.resvar, 1252) 'update auto
                f.Update_radMode1.Text = arrRes(SettingsBS.resvar, 1253) 'download auto
                f.Update_cmdUpdateNow.Text = arrRes(SettingsBS.resvar, 1254) 'check now
                f.Update_cmdDownloadNow.Text = arrRes(SettingsBS.resvar, 1255) 'download and install
                f.Update_lblUpToDate.Text = arrRes(SettingsBS.resvar, 1244) 'up to date
            Catch
                blnError = True
            End Try

            Try
                'Profile Menu
                f.AddNewProfileToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 481) 'add new profile
                ' Copy profile and the context Copy/Paste/Delete items; delete reuses the remove
                ' string 483.
                f.CopyProfileToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 932)
                f.RemoveProfileToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 483)
                f.CopyToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 956)
                f.PasteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 957)
                f.DeleteToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 483)
                f.Profile_lviewProfiles.Columns(0).Text = arrRes(SettingsBS.resvar, 931) 'name

                'Profile New Layout
                f.Profile_TabControl.TabPages(0).Text = arrRes(SettingsBS.resvar, 941).Replace("&", "") 'properties
                f.Profile_lblProfileName.Text = arrRes(SettingsBS.resvar, 931) & ":" 'Profilname
                f.Profile_lblProfileType.Text = arrRes(SettingsBS.resvar, 942) & ":" 'Profiltyp
                ' Cleared here, then set again from string 953 later in this group. It stays empty
                ' only if the group fails in between.
                f.Profile_lblStartCode.Text = "" 'Startcode
                f.Profile_lblStartDate.Text = arrRes(SettingsBS.resvar, 965) & ":" 'start date
                f.Profile_lblStartTime.Text = arrRes(SettingsBS.resvar, 962) & ":" 'start time
                f.Profile_lblTime.Text = arrRes(SettingsBS.resvar, 961) & ":" 'time
                f.Profile_lblDate.Text = arrRes(SettingsBS.resvar, 964) & ":" 'date
                f.Profile_lblExecutionCondition.Text = arrRes(SettingsBS.resvar, 988) & ":" 'execute profile if...
                f.Profile_cboType.Items.Clear()
                ' Profile type items in order 943, 944, 945, 948. The last has ampersands removed.
                f.Profile_cboType.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 943), _
                                                arrRes(SettingsBS.resvar, 944), _
                                                arrRes(SettingsBS.resvar, 945), _
                                                arrRes(SettingsBS.resvar, 948).Replace("&", "")})

                f.Profile_cboExecutionCondition.Items.Clear()
                ' The execution condition items are added in this positional order. String 979 is
                ' last.
                f.Profile_cboExecutionCondition.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 989), _
                                                arrRes(SettingsBS.resvar, 990), _
                                                arrRes(SettingsBS.resvar, 991), _
                                                arrRes(SettingsBS.resvar, 979)})

                f.Profile_TabControl.TabPages(1).Text = arrRes(SettingsBS.resvar, 947).Replace("&", "") 'informationen
                f.Profile_chkShowInfo.Text = arrRes(SettingsBS.resvar, 155) 'show info to callers
                f.Profile_grpPreferredCommunication.Text = arrRes(SettingsBS.resvar, 167) 'preferred communication
                f.Profile_chkCallMeOn.Text = arrRes(SettingsBS.resvar, 156) 'call me on
                f.Profile_chkSMSTo.Text = arrRes(SettingsBS.resvar, 157) 'SMS to:
                f.Profile_chkEmailTo.Text = arrRes(SettingsBS.resvar, 158) 'Email to:
                f.Profile_chkPopUp.Text = arrRes(SettingsBS.resvar, 159) 'Pop-up

                ' "&&" is protected as "||", single mnemonic ampersands are removed, then "||"
                ' becomes "&". For example, "Programme && &Automatic..." becomes "Programme &
                ' Automatic". Any "||" already in the string would also turn into "&".
                f.Profile_TabControl.TabPages(2).Text = arrRes(SettingsBS.resvar, 960).Replace("&&", "||").Replace("&", "").Replace("||", "&").Replace("...", "") 'Programme automatic
                f.Profile_lblEndTime.Text = arrRes(SettingsBS.resvar, 963) & ":" 'Endzeit:
                f.Profile_lblEndDate.Text = arrRes(SettingsBS.resvar, 966) & ":" 'Enddatum
                f.Profile_lblStartCode.Text = arrRes(SettingsBS.resvar, 953) & ":" 'Start ...code
                f.Profile_lblEndCode.Text = arrRes(SettingsBS.resvar, 954) & ":" 'End...code
                f.Profile_lblDiversion.Text = arrRes(SettingsBS.resvar, 951) & ":" 'diversion (...diverted to number
                f.Profile_lbInfoText.Text = arrRes(SettingsBS.resvar, 952) & ":"  'Information (predefined ...
                f.Profile_grpWeekday.Text = arrRes(SettingsBS.resvar, 970) 'wochentag
                f.Profile_chkMonday.Text = arrRes(SettingsBS.resvar, 971) 'montag
                f.Profile_chkTuesday.Text = arrRes(SettingsBS.resvar, 972) 'dienstag
                f.Profile_chkWednesday.Text = arrRes(SettingsBS.resvar, 973) 'mittwoch
                f.Profile_chkThursday.Text = arrRes(SettingsBS.resvar, 974) 'donnerstag
                f.Profile_chkFriday.Text = arrRes(SettingsBS.resvar, 975) 'freitag
                f.Profile_chkSaturday.Text = arrRes(SettingsBS.resvar, 976) 'samstag
                f.Profile_chkSunday.Text = arrRes(SettingsBS.resvar, 977) 'sonntag
                f.Profile_cboDate.Items.Clear()
                ' The date and time combos get the same two items, strings 967 and 968.
                f.Profile_cboDate.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 967), arrRes(SettingsBS.resvar, 968)})
                f.Profile_cboTime.Items.Clear()
                f.Profile_cboTime.Items.AddRange(New Object() {arrRes(SettingsBS.resvar, 967), arrRes(SettingsBS.resvar, 968)})
                ' Same ampersand handling as the tab above, applied to tab 3 and, below, to tab 4.
                f.Profile_TabControl.TabPages(3).Text = arrRes(SettingsBS.resvar, 424).Replace("&&", "||").Replace("&", "").Replace("||", "&").Replace("...", "")
                f.Profile_DataGrid.Columns(0).HeaderText = "Base"
                f.Profile_DataGrid.Columns(1).HeaderText = arrRes(SettingsBS.resvar, 955) 'diverted to:
                f.Profile_lblDefaultTarget.Text = arrRes(SettingsBS.resvar, 950) & ":" 'default target
                f.Profile_TabControl.TabPages(4).Text = arrRes(SettingsBS.resvar, 980).Replace("&&", "||").Replace("&", "").Replace("||", "&").Replace("...", "")
                f.Profile_grpMatch.Text = arrRes(SettingsBS.resvar, 425) 'benutzt fuer
                f.Profile_radCaller.Text = arrRes(SettingsBS.resvar, 981) 'anrufer
                f.Profile_radLastRedirection.Text = arrRes(SettingsBS.resvar, 982) 'umleitung des anrufers
                f.Profile_radCalled.Text = arrRes(SettingsBS.resvar, 983) 'angerufene Nummer
                f.Profile_radCustomerID.Text = arrRes(SettingsBS.resvar, 984) 'Kundennummer
                f.Profile_grpAlignment.Text = arrRes(SettingsBS.resvar, 435) 'ausrichtung
                f.Profile_radAlignLeft.Text = arrRes(SettingsBS.resvar, 985) 'links
                f.Profile_radAlignRight.Text = arrRes(SettingsBS.resvar, 986) 'rechts
                f.Profile_radExact.Text = arrRes(SettingsBS.resvar, 987) 'exact
                f.Profile_lblNoProfileSelected.Text = arrRes(SettingsBS.resvar, 1275) 'no profile selected
            Catch
                blnError = True
            End Try

            'Phonebook 
            Try
                f.AddPhonebookToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 481)
                f.RemovePhonebookToolStripMenuItem.Text = arrRes(SettingsBS.resvar, 483)

                f.Phonebook_lblPhonebookName.Text = arrRes(SettingsBS.resvar, 1266) 'name
                f.Phonebook_lblType.Text = arrRes(SettingsBS.resvar, 942) & ":" 'typ
                f.Phonebook_chkSpeech.Text = arrRes(SettingsBS.resvar, 1265) 'speech
                f.Phonebook_chkCutTrunkAccessCode.Text = arrRes(SettingsBS.resvar, 1162) 'cut area code
                f.Phonebook_lblFilename.Text = arrRes(SettingsBS.resvar, 1262) 'file --only save information
                f.Phonebook_lblExcelFileName.Text = arrRes(SettingsBS.resvar, 1262) 'file
                ' String 1287 is split on "/". The part before the first slash becomes the Excel
                ' sheet label. For example, "Table/Sheet" gives "Table:". With no slash, the whole
                ' string is used.
                arrTypes = Split(arrRes(SettingsBS.resvar, 1287), "/")
                f.Phonebook_lblExcelSheetName.Text = arrTypes(0) & ":" 'table -- for excel/access only -- sheetname
                f.Phonebook_lblAccessFileName.Text = arrRes(SettingsBS.resvar, 1262) 'file
                ' The Access table label copies the sheet label just built, so it must come after
                ' that line.
                f.Phonebook_lblAccessTableName.Text = f.Phonebook_lblExcelSheetName.Text 'table
                f.Phonebook_lblLNFolderName.Text = arrRes(SettingsBS.resvar, 1264) 'LN Folder
                ' Every period is removed from string 74 before the colon is added.
                f.Phonebook_lblOLFolderName.Text = arrRes(SettingsBS.resvar, 74).Replace(".", "") & ":" 'folder
                f.Phonebook_lblUrl.Text = arrRes(SettingsBS.resvar, 1260) 'URL
                ' Colons are removed from string 1261, then the phone or name string is added in
                ' parentheses. For example, "Search preset:" gives "Search preset (Phone):".
                f.Phonebook_lblUrlSearch.Text = arrRes(SettingsBS.resvar, 1261).Replace(":", "") & " (" & arrRes(SettingsBS.resvar, 486) & "):" 'search preset(phone)
                f.Phonebook_lblUrlSearchName.Text = arrRes(SettingsBS.resvar, 1261).Replace(":", "") & " (" & arrRes(SettingsBS.resvar, 485) & "):" 'search preset(name)
                f.Phonebook_chkAutolink.Text = arrRes(SettingsBS.resvar, 1271) 'auto link
                f.Phonebook_chkACDLoggedOn.Text = arrRes(SettingsBS.resvar, 1272) 'LoggedOn show always
                f.Phonebook_chkOpenBrowser.Text = arrRes(SettingsBS.resvar, 816) & " Internet Explorer" 'open browser
                f.Phonebook_llWebBooks.Text = arrRes(SettingsBS.resvar, 80) 'help
                f.Phonebook_cmdOLFolderName.Text = arrRes(SettingsBS.resvar, 812) 'get folders
                f.Phonebook_lblDavidFolderName.Text = "David-" & arrRes(SettingsBS.resvar, 811) 'David_Address book
                f.Phonebook_grpGeneral.Text = arrRes(SettingsBS.resvar, 1270) 'General
                f.Phonebook_chkSynch.Text = arrRes(SettingsBS.resvar, 862) 'synchronize to RemoteAgent
                f.Phonebook_chkPopup.Text = arrRes(SettingsBS.resvar, 816) 'open browser if call arrives
                f.Phonebook_lblNoPhonebookSelected.Text = arrRes(SettingsBS.resvar, 1276) 'no phonebook selected

                Try
                    f.Phonebook_lblSQLDatabase.Text = arrRes(SettingsBS.resvar, 1286) & ":" 'SQL database
                    f.Phonebook_lblSQLServer.Text = arrRes(SettingsBS.resvar, 1285) & ":" 'SQL server
                    ' The SQL table label uses all of string 1287, slash included, unlike the
                    ' Excel label above.
                    f.Phonebook_lblSQLTable.Text = arrRes(SettingsBS.resvar, 1287) & ":" 'Table
                    f.Phonebook_lblSQLUser.Text = arrRes(SettingsBS.resvar, 683) & ":" 'user name
                    f.Phonebook_lblSQLPW.Text = arrRes(SettingsBS.resvar, 680) & ":" 'password
                    f.Phonebook_lblFieldName.Text = arrRes(SettingsBS.resvar, 485) & ":" 'name
                    f.Phonebook_lblFieldAddress.Text = arrRes(SettingsBS.resvar, 417) & ":" 'Address
                    f.Phonebook_lblFieldPhone.Text = arrRes(SettingsBS.resvar, 486) & ":" 'phone 
                    f.Phonebook_lblEmail.Text = "Email:" 'email
                    ' The field-mapping server label uses the protocol-specific text, including
                    ' its colon.
                    f.Phonebook_lblFieldTSAPIServer.Text = load_TSAPI_TAPIServer()
                    f.Phonebook_lblID.Text = arrRes(SettingsBS.resvar, 1289) & ":" 'id
                    f.Phonebook_cmdFieldAdd.Text = arrRes(SettingsBS.resvar, 481) 'Add field correspondence
                    f.Phonebook_cmdFieldRemove.Text = arrRes(SettingsBS.resvar, 173) 'remove
                    f.FieldPage.Text = arrRes(SettingsBS.resvar, 1288)
                Catch ex As Exception
                End Try

                Try
                    f.Phonebook_lblLDAPServer.Text = arrRes(SettingsBS.resvar, 1290) & ":" 'LDAP server
                    f.Phonebook_lblLDAPUser.Text = arrRes(SettingsBS.resvar, 683) & ":" 'user name
                    f.Phonebook_lblLDAPPW.Text = arrRes(SettingsBS.resvar, 680) & ":" 'password
                    f.Phonebook_lblLDAPSizeLimit.Text = arrRes(SettingsBS.resvar, 1292) & ":" 'maximal search entries
                    f.Phonebook_lblLDAPPageSize.Text = arrRes(SettingsBS.resvar, 1291) & ":" 'total number of entries per page
                    f.Phonebook_lblLDAPFilter.Text = arrRes(SettingsBS.resvar, 1293) & ":" 'filter
                Catch ex As Exception

                End Try

                Try
                    f.Phonebook_lblGoogleUser.Text = arrRes(SettingsBS.resvar, 683) & ":" 'user name
                    f.Phonebook_lblGooglePW.Text = arrRes(SettingsBS.resvar, 680) & ":" 'password
                Catch ex As Exception
                End Try


                Try
                    f.Phonebook_lblODBCName.Text = "ODBC " & arrRes(SettingsBS.resvar, 458) & ":" 'ODBC name
                    f.Phonebook_lblODBCTableName.Text = arrRes(SettingsBS.resvar, 1287) & ":" 'Table name
                    f.Phonebook_lblODBCUser.Text = arrRes(SettingsBS.resvar, 683) & ":" 'user name
                    f.Phonebook_lblODBCPW.Text = arrRes(SettingsBS.resvar, 680) & ":" 'password
                Catch ex As Exception
                End Try

                Try
                    f.Phonebook_chkIntWeb.Text = arrRes(SettingsBS.resvar, 356)
                    f.Phonebook_lblIntWebBook.Text = arrRes(SettingsBS.resvar, 1581)
                    ' Tab captions are in an inner Try, so a control without these pages does not
                    ' flag an error.
                    f.phonebook_TabControlMain.TabPages(0).Text = arrRes(SettingsBS.resvar, 1580)
                    f.phonebook_TabControlMain.TabPages(1).Text = arrRes(SettingsBS.resvar, 1163)
                Catch
                End Try

                ' These remark labels reuse the presence-info strings 1281 and 1282.
                f.Phonebook_lblRemark.Text = arrRes(SettingsBS.resvar, 1281)
                f.Phonebook_lblRemarkText.Text = arrRes(SettingsBS.resvar, 1282)
            Catch
                blnError = True
            End Try

            f = Nothing

            ' One log line covers every settings page group in this method.
            If blnError Then log_add("FILE", "Error while loading resources in load_PropertiesWindow")

        Catch
        End Try


    End Sub

End Module
