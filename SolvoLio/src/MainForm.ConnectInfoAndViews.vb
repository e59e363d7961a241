' Keeps the status-bar connection indicator in step with the connection flags of the chosen
' protocol. It also converts between pixels and twips, builds the recipient text box from
' phonebook entries, and fills the add-to-phonebook menu. The buddy and video windows are docked
' into PanelR or floated as top-level windows, and the buddy tree is resolved against the
' phonebooks. The layout methods share PanelR.Width and the settings flags:
' VideoField_ExternIntern reads BLFexternvar, and BuddyField_ExternIntern reads
' VideoShowAlwaysvar, so the width that PanelR keeps depends on which ran last. Nearly every step
' sits in an empty Catch, so a failure leaves the window partly updated instead of raising.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method only ever raises ConnectInfo.AllConnected to True and never writes False. When no
    ''' condition matches, the indicator below shows whatever value AllConnected already held.
    ''' </summary>
    Public Sub checkConnectInfo()
        Dim connecteditem As String = "TSAPI"

        ' When calls are controlled via the BS server, only that link counts and the protocol is
        ' not examined.
        If SettingsBS.ControlViaBSServer = True Then
            If ConnectInfo.BSServerconnected = True Then ConnectInfo.AllConnected = True
        Else
            '##############################
            '######  CHECK CONNECTION #####
            '##############################
            Select Case protocolvar
                Case enumProtocol.TSAPI, enumProtocol.NFON_TAPI, enumProtocol.NETCONNEXT, enumProtocol.NFON_JTAPI, enumProtocol.JTAPI
                    ' The BS server is needed only when a server name is configured. For example,
                    ' TSAPIconnected True with BSServerNamevar "  " trims to length 0, so
                    ' AllConnected becomes True without a server link.
                    If ConnectInfo.TSAPIconnected = True And (ConnectInfo.BSServerconnected = True Or SettingsBS.BSServerNamevar.Trim.Length = 0) Then
                        ConnectInfo.AllConnected = True
                    End If
                Case enumProtocol.TSAPIandTAPI
                    ' Same as plain TSAPI, plus the goTAPI object must already exist.
                    If ConnectInfo.TSAPIconnected = True And (ConnectInfo.BSServerconnected = True Or SettingsBS.BSServerNamevar.Trim.Length = 0) And Not goTAPI Is Nothing Then
                        ConnectInfo.AllConnected = True
                    End If
                Case enumProtocol.SIP, enumProtocol.ACCESSSIP
                    If ConnectInfo.SIPConnected = True Then
                        ConnectInfo.AllConnected = True
                    Else
                        ' While SIP is down the mute indicator is unchecked and repainted; a
                        ' failure to reach the control is ignored.
                        Try
                            StatusMute.Checked = False
                            StatusMute.Invalidate()
                        Catch

                        End Try
                    End If
                Case enumProtocol.TSAPIandSIP
                    If ConnectInfo.TSAPIconnected = True And ConnectInfo.SIPConnected = True And (ConnectInfo.BSServerconnected = True Or SettingsBS.BSServerNamevar.Trim.Length = 0) Then
                        ConnectInfo.AllConnected = True
                    Else
                        Try
                            StatusMute.Checked = False
                            StatusMute.Invalidate()
                        Catch

                        End Try
                    End If
                Case enumProtocol.TAPI
                    If ConnectInfo.TAPIconnected = True And (ConnectInfo.BSServerconnected = True Or SettingsBS.BSServerNamevar.Trim.Length = 0) Then
                        ConnectInfo.AllConnected = True
                    End If
                ' These protocols depend on H323connected alone, with no BS server condition.
                Case enumProtocol.CTI_TAPI, enumProtocol.H323, enumProtocol.H323V6
                    If ConnectInfo.H323connected = True Then ConnectInfo.AllConnected = True

            End Select
        End If
        ' StatusConnect is hidden in both outcomes, so StatusConnectWarning is the label that
        ' carries the state. Both labels still get the same image and text.
        StatusConnect.Visible = False
        StatusConnectWarning.Visible = True
        If ConnectInfo.AllConnected = True Then
            Try
                ' A login window still open is closed as soon as everything is connected.
                If isLoginWindow() = True Then
                    LoginWindow.Hide()
                    LoginWindow.Close()
                End If
            Catch

            End Try
            StatusConnect.Image = ImageListGeneral15.Images("SQUAREGREEN")
            StatusConnect.Text = arrRes(SettingsBS.resvar, 1030) 'connected
            StatusConnectWarning.Image = ImageListGeneral15.Images("SQUAREGREEN")
            StatusConnectWarning.Text = arrRes(SettingsBS.resvar, 1030) 'connected

            ' This flag records that a connection was reached once. The balloon below is therefore
            ' only raised for a drop after an earlier success, never before the first connection
            ' and never during shutdown.
            wasalreadyconnected = True
        Else
            StatusConnect.Image = ImageListGeneral15.Images("SQUAREGREY")
            StatusConnect.Text = arrRes(SettingsBS.resvar, 1031) 'Not connected
            StatusConnectWarning.Image = ImageListJournal16.Images("WARNING")
            StatusConnectWarning.Text = arrRes(SettingsBS.resvar, 1031) 'Not connected
            If wasalreadyconnected = True And ShutdownInProgress = False Then
                If SettingsBS.NotifyWindowvar = True Then
                    MainWindow.NotifyIconMain.BalloonTipText = arrRes(SettingsBS.resvar, 1031) 'SolvoLio is not connected
                    ' The timeout is 86,400,000 ms, i.e. 24 hours.
                    MainWindow.NotifyIconMain.ShowBalloonTip(86400000)
                    Dim myBalloonInfo As New clsBalloonInfo
                    ' The tray icon's Tag holds a balloon info object whose ID is the text "-20",
                    ' set together with the balloon shown just above.
                    myBalloonInfo.ID = CStr(-20)
                    MainWindow.NotifyIconMain.Tag = myBalloonInfo
                End If

            End If
        End If

        ' The tooltip is only set when a server name is configured but the server link is down;
        ' otherwise it keeps its previous text.
        If ConnectInfo.BSServerconnected = False And SettingsBS.BSServerNamevar.Trim.Length > 0 Then
            StatusConnectWarning.ToolTipText = arrRes(SettingsBS.resvar, 1300)
        Else

        End If
    End Sub

    ''' <summary>
    ''' A Graphics object is created and disposed on each call just to read the screen DPI. Twips
    ''' are 1440 per inch: at 96 dpi the factor is 1440/96 = 15, so 10 px gives 150 twips. The
    ''' Double result is rounded into the Integer fields of Point.
    ''' </summary>
    Function PixelsToTwips(ByVal p As Point) As Point
        Dim newPoint = New Point
        Dim g As Graphics = CreateGraphics()
        newPoint.X = ((1440 / g.DpiX) * p.X)
        newPoint.Y = ((1440 / g.DpiY) * p.Y)
        g.Dispose()
        Return newPoint
    End Function

    ''' <summary>
    ''' Inverse of PixelsToTwips: at 96 dpi, 150 twips gives 150/1440*96 = 10 px. 100 twips gives
    ''' 6.67, which rounds to 7.
    ''' </summary>
    Function TwipsToPixels(ByVal t As Point) As Point
        Dim newPoint = New Point
        Dim g As Graphics = CreateGraphics()
        newPoint.X = ((t.X / 1440) * g.DpiX)
        newPoint.Y = ((t.Y / 1440) * g.DpiY)
        g.Dispose()
        Return newPoint
    End Function

    ''' <summary>
    ''' Appends phonebook entries to the recipient box. When AppendPhoneData is False, both the
    ''' collection and the text are cleared first. A non-Nothing PhoneData replaces the PhoneBook
    ''' argument with a new book holding only that entry, so the book passed in is then ignored.
    ''' </summary>
    Public Sub PhoneRichTextTo_SetData(ByVal PhoneBook As AllPhoneBooks.strucPhonebook, ByVal PhoneData As AllPhoneBooks.strucPhonebookData, Optional ByVal AppendPhoneData As Boolean = True)
        Dim ShowData As String = ""
        Dim pos As Integer
        Dim leavefirst As Boolean
        Dim text As String = ""

        Try
            If AppendPhoneData = False Then
                MainWindow.colPhoneRichtTextTo.Clear()
                MainWindow.PhoneRichtTextTo.Clear()
            End If

            If Not PhoneData Is Nothing Then
                PhoneBook = New AllPhoneBooks.strucPhonebook
                PhoneBook.Data.Add(PhoneData)
            End If
        Catch

        End Try


        ' With neither a book nor an entry there is nothing to append.
        If PhoneBook Is Nothing Then
            Exit Sub
        End If


        Try
            For Each PhoneData In PhoneBook.Data
                Try
                    With MainWindow.PhoneRichtTextTo
                        text = .Text.Trim
                        If text.Length > 0 Then
                            ' A regular black "; " is added before each entry unless the trimmed
                            ' text already ends in ";". For example, "Anna" becomes "Anna; ",
                            ' while "Anna; " trims to "Anna;" and gets no second separator.
                            If text.Substring(text.Length - 1, 1) <> ";" Then
                                pos = .TextLength
                                ShowData = "; "
                                .AppendText(ShowData)
                                .Select(pos, ShowData.Length)
                                .SelectionColor = Color.Black
                                .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                            End If
                        Else
                            leavefirst = True
                        End If

                        ' Each entry is appended underlined, while separators stay regular, so
                        ' names and separators differ by style.
                        ShowData = Books.UniqueStringTo(PhoneData)
                        pos = .TextLength
                        .AppendText(ShowData)
                        .Select(pos, ShowData.Length)
                        .SelectionColor = Color.Black
                        .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Underline)
                    End With
                Catch

                End Try

            Next
            With MainWindow.PhoneRichtTextTo
                ' After the loop ShowData holds the last appended text, and a closing "; " is
                ' added unless that text is itself the separator. With an empty Data list ShowData
                ' is still "", so a lone "; " is appended.
                If ShowData.Trim <> ";" Then
                    pos = .TextLength
                    ShowData = "; "
                    .AppendText(ShowData)
                    .Select(pos, ShowData.Length)
                    .SelectionColor = Color.Black
                    .SelectionFont = New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                End If
            End With

            PhoneData = Nothing

            ' The resolve handler is run directly instead of waiting for the timer. Pending
            ' messages are then processed, and the timer is stopped.
            Phonebook_resolve_timer_Tick(Nothing, Nothing)


            ' Puts the caret at the end of the text.
            PhoneRichtTextTo.SelectionStart = Len(MainWindow.PhoneRichtTextTo.Text)
            Application.DoEvents()
            Phonebook_resolve_timer.Stop()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Only FILE and MSOUTLOOK phonebooks get an entry, and only Outlook ones get the contact icon.
    ''' Each item's Tag carries the book together with the given data, and its Name is the book's
    ''' GUID.
    ''' </summary>
    Public Sub FillDropDownAddToPhonebooks(ByVal Phonedata As AllPhoneBooks.strucPhonebookData)
        Dim MyToolStripMenuItem As ToolStripMenuItem
        Dim myPhonebookAndData As AllPhoneBooks.clsPhonebookAndData
        Dim myPhonebook As AllPhoneBooks.strucPhonebook

        Try
            ContextMenuAddToPhonebook.Items.Clear()
            For Each myPhonebook In Books.colPhonebooks
                Select Case myPhonebook.DataSource
                    Case AllPhoneBooks.enumDataSource.FILE, AllPhoneBooks.enumDataSource.MSOUTLOOK
                        myPhonebookAndData = New AllPhoneBooks.clsPhonebookAndData
                        myPhonebookAndData.Data = Phonedata
                        myPhonebookAndData.Book = myPhonebook

                        MyToolStripMenuItem = New ToolStripMenuItem
                        MyToolStripMenuItem.Tag = myPhonebookAndData
                        MyToolStripMenuItem.Text = myPhonebook.Name
                        MyToolStripMenuItem.Name = myPhonebook.GUID
                        Select Case myPhonebook.DataSource
                            Case AllPhoneBooks.enumDataSource.FILE
                            Case AllPhoneBooks.enumDataSource.MSOUTLOOK
                                MyToolStripMenuItem.Image = ImageListMSOutlook16.Images("CONTACT")
                        End Select
                        ContextMenuAddToPhonebook.Items.Add(MyToolStripMenuItem)
                End Select
            Next
        Catch

        End Try
        ' The menu is disabled when it ends up empty, which also covers an exception that stopped
        ' the loop before any item was added.
        If ContextMenuAddToPhonebook.Items.Count < 1 Then
            ContextMenuAddToPhonebook.Enabled = False
        Else
            ContextMenuAddToPhonebook.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Showing first restores a minimized window to normal size. Setting TopMost to True and back
    ''' to False brings the form to the front without leaving it always on top. The tray menu check
    ''' then mirrors the resulting Visible state.
    ''' </summary>
    Public Sub MainWindow_Visible(ByVal OnOff As Boolean)
        Try
            If OnOff = True Then
                Try
                    If Me.WindowState = FormWindowState.Minimized Then
                        Me.WindowState = FormWindowState.Normal
                    End If
                Catch

                End Try
                Me.Visible = True
                Me.TopMost = True
                Me.TopMost = False
            Else

                Try

                Catch

                End Try
                Me.Visible = False
            End If
            Tray_ViewBackStage.Checked = Me.Visible
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' While the buddy field is integrated in the main window, a hide request is not honoured: the
    ''' field stays marked visible. The choice is kept in BLFvisiblevar.
    ''' </summary>
    Public Sub BuddyField_Visible(ByVal OnOff As Boolean)
        Try
            If View_IntegrateBuddy.Checked = False Then
                If OnOff = True Then
                    SettingsBS.BLFvisiblevar = True
                    View_BuddyVisible.Checked = True
                    Tray_ViewBuddies.Checked = True
                    BuddyWindow.SmoothVisibility.ChangeVisibilty(BuddyWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
                Else
                    View_BuddyVisible.Checked = False
                    SettingsBS.BLFvisiblevar = False
                    Tray_ViewBuddies.Checked = False
                    BuddyWindow.SmoothVisibility.ChangeVisibilty(BuddyWindow, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.DoNothing)
                End If
            Else
                View_BuddyVisible.Checked = True
                SettingsBS.BLFvisiblevar = True
            End If
        Catch

        End Try
    End Sub

    Public Sub DTMFKeyboardOpenClose(Optional ByVal boolOpenForced As Boolean = False)
        Try
            ' If the window is open and not forced, it is hidden, closed and disposed, and the
            ' reference is set to Nothing. Otherwise an existing window is shown again, or a new
            ' KeyboardForm is created if none exists.
            If KeyboardWindow Is Nothing = False And boolOpenForced = False Then
                ' The window is faded out with Close mode, then closed and disposed. It is checked
                ' for Nothing again before Dispose, and the field is cleared so the next call
                ' creates or reopens one.
                KeyboardWindow.SmoothVisibility.ChangeVisibilty(KeyboardWindow, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.Close)
                KeyboardWindow.Close()
                If KeyboardWindow Is Nothing = False Then
                    KeyboardWindow.Dispose()
                End If
                KeyboardWindow = Nothing
            Else
                ' A window that was disposed elsewhere cannot be shown again, so a fresh
                ' KeyboardForm replaces it. A forced open with a live window just shows that
                ' window again, always on top.
                If KeyboardWindow Is Nothing OrElse KeyboardWindow.IsDisposed Then KeyboardWindow = New KeyboardForm
                KeyboardWindow.TopMost = True
                KeyboardWindow.SmoothVisibility.ChangeVisibilty(KeyboardWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' True floats the buddy window as its own top-level window; False docks it to fill PanelR. The
    ''' tree view and splitter are hidden at the start of both branches.
    ''' </summary>
    Public Sub BuddyField_ExternIntern(ByVal isextern As Boolean)
        Dim BuddyFieldvisibleSmooth As Boolean = True

        Try
            BuddyWindow.Panel1.MinimumSize = New Size(0, 0)
            BuddyTreeView.Visible = False
            BuddyWindow.Splitter1.Visible = False

            If isextern = True Then
                BuddyWindow.Padding = New Padding(4, 4, 4, 4)
                ' Undocked first, so the window keeps its width when PanelR collapses.
                BuddyWindow.Dock = DockStyle.None
                ' PanelR collapses to 0 only when the video is not kept in it; otherwise the panel
                ' keeps its room for the video.
                If SettingsBS.VideoShowAlwaysvar = False Then
                    PanelR.Width = 0
                End If
                BuddyWindow.Parent = Me.Parent
                BuddyWindow.TopLevel = True
                ' Mono keeps the window of a form taken out of its parent inside a hidden window: a new
                ' handle makes it a window of its own, as Windows does at once.
                GetType(Control).GetMethod("RecreateHandle", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(BuddyWindow, Nothing)
                BuddyWindow.SetControlsVisibility(True)
                MainWindow.View_IntegrateBuddy.Checked = False
                ' A floating buddy field that is set hidden stays at Opacity 0. Otherwise it fades
                ' in, since BuddyFieldvisibleSmooth is always True here.
                If SettingsBS.BLFvisiblevar = False Then
                    BuddyWindow.Opacity = 0
                Else
                    If SettingsBS.BLFvisiblevar = BuddyFieldvisibleSmooth Then
                        BuddyWindow.SmoothVisibility.ChangeVisibilty(BuddyWindow, clsSmoothVisibility.enumVisibility.Visible, clsSmoothVisibility.enumHiddenMode.DoNothing)
                    End If
                End If

                ' The tree sits just below the buddy caption, and its height is reduced by
                ' WindowCaptionHeight.
                BuddyTreeView.Top = WindowBuddyCaptionHeight - 4
                BuddyTreeView.Left = 0
                BuddyTreeView.Width = BuddyWindow.Panel1.Width
                BuddyTreeView.Height = BuddyWindow.Panel1.Height - WindowCaptionHeight

                ' Panel1 shrinks to the caption height.
                BuddyWindow.Panel1.Height = (WindowBuddyCaptionHeight - 4)
                Try
                    ' A splitter within 10 px of the bottom is moved to Height - 20 and then to 1,
                    ' and 1 is saved. For example, Height 400 and SplitPosition 395 (> 390) ends
                    ' with BuddySplitterBar = 1.
                    If BuddyWindow.Splitter1.SplitPosition > BuddyWindow.Height - 10 Then
                        BuddyWindow.Splitter1.SplitPosition = BuddyWindow.Height - 20
                        BuddyWindow.Splitter1.SplitPosition = 1
                        SettingsBS.BuddySplitterBar = BuddyWindow.Splitter1.SplitPosition
                    End If
                Catch

                End Try
                BuddyWindow.lblGrip.BringToFront()
                MainWindow.View_BuddyVisible.Enabled = True
                MainWindow.Tray_ViewBuddies.Enabled = True

                ' Only the floating window follows the permanent-foreground setting; the docked
                ' branch always clears TopMost.
                If SettingsBS.foregroundvar = enumForeground.Permanent Then
                    BuddyWindow.TopMost = True
                Else
                    BuddyWindow.TopMost = False
                End If
            Else
                ' The window is hidden while it is reparented and shown again at the end.
                BuddyWindow.Visible = False
                BuddyWindow.Padding = New Padding(0, 0, 0, 0)
                ' PanelR takes the floating window's width before docking, so the docked content
                ' keeps its size.
                PanelR.Width = BuddyWindow.Width
                BuddyWindow.SetControlsVisibility(False)
                BuddyWindow.TopLevel = False
                BuddyWindow.Parent = PanelR
                BuddyWindow.Dock = DockStyle.Fill
                BuddyWindow.Panel1.Height = 1

                Try
                    If gStartupInProgress = False Then
                        ' Outside startup, the middle panel keeps about 100 px. If PanelM1 is
                        ' narrower, PanelR becomes form width - PanelL - 100: a 900 px form with a
                        ' 200 px PanelL gives 600.
                        If PanelM1.Width < 100 Then
                            PanelR.Width = Me.Width - PanelL.Width - 100
                        End If
                    End If

                    If gStartupInProgress = False Then
                        If BuddyWindow.Splitter1.SplitPosition > PanelM1.Height Then
                            ' Rescales the split from the window height to PanelR's height; for
                            ' example, 300/600*400 = 200.
                            BuddyWindow.Splitter1.SplitPosition = BuddyWindow.Splitter1.SplitPosition / BuddyWindow.Height * PanelR.Height
                        End If
                    End If

                Catch

                End Try

                ' Whatever the block above computed, the split position ends at 1.
                BuddyWindow.Splitter1.SplitPosition = 1


                BuddyTreeView.Top = 0
                BuddyTreeView.Left = 0
                BuddyTreeView.Width = BuddyWindow.Panel1.Width
                BuddyTreeView.Height = BuddyWindow.Panel1.Height
                MainWindow.View_IntegrateBuddy.Checked = True
                MainWindow.View_BuddyVisible.Checked = True
                ' While the field is integrated, the visibility menu items stay checked and
                ' disabled, matching BuddyField_Visible, which ignores hide requests in this
                ' state.
                MainWindow.View_BuddyVisible.Enabled = False
                MainWindow.Tray_ViewBuddies.Enabled = False
                MainWindow.Tray_ViewBuddies.Checked = True

                Try
                    ' Brings back visibility from the Opacity 0 that a hidden floating field may
                    ' have been given.
                    BuddyWindow.Opacity = 0.99
                Catch

                End Try
                BuddyWindow.Visible = True
                BuddyWindow.TopMost = False

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True floats the video window; False docks it into PanelR. VideoShowAlwaysvar records the
    ''' choice and is read by BuddyField_ExternIntern to decide whether PanelR may collapse. PanelR
    ''' collapses to 0 only when the buddy field also floats.
    ''' </summary>
    Public Sub VideoField_ExternIntern(ByVal isextern As Boolean)
        Try
            If isextern = True Then
                VideoWindow.Visible = False
                If SettingsBS.BLFexternvar Then
                    PanelR.Width = 0
                End If
                MainWindow.View_IntegrateVideo.Checked = False

                VideoWindow.Parent = Me.Parent
                VideoWindow.TopLevel = True
                SettingsBS.VideoShowAlwaysvar = False
            Else
                VideoWindow.Visible = False
                VideoWindow.Padding = New Padding(0, 0, 0, 0)
                ' Windows limits a window to the screen (MaxWindowTrackSize); Mono does not, and paints all of it.
                VideoWindow.Width = Math.Min(10000, SystemInformation.MaxWindowTrackSize.Width)
                VideoWindow.Height = Math.Min(10000, SystemInformation.MaxWindowTrackSize.Height)
                VideoWindow.SetControlsVisibility(False)
                VideoWindow.TopLevel = False
                ' A collapsed PanelR (buddy field floating) opens to the video's width before the video
                ' is docked (Mono loops when a docked form grows from 0 px).
                PanelR.Width = Math.Max(PanelR.Width, 2 * VideoWindow.Video_SIPPanel.Left + VideoWindow.Video_SIPPanel.Width)
                VideoWindow.Parent = PanelR
                VideoWindow.Dock = DockStyle.Fill
                MainWindow.View_IntegrateVideo.Checked = True
                SettingsBS.VideoShowAlwaysvar = True
                ' The mirror menu check is loaded from the saved setting.
                VideoWindow.CMShowMirror.Checked = SettingsBS.VideoShowMirrorvar

                Try
                    VideoWindow.Opacity = 0.99
                Catch

                End Try
                VideoWindow.Visible = True
                VideoWindow.SetOptimalSize()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resolves every buddy node against the phonebooks by its stored ID and then hosts the tree in
    ''' the buddy window's Panel1. Only the second tree level is visited: the group nodes themselves
    ''' and any deeper nodes are left as they are. The duration is logged in seconds.
    ''' </summary>
    Public Sub Initiate_BuddyListDataFromPhonebook()
        Dim timerdebug As Double
        Dim buddy As AllBuddies.strucBuddy
        Dim phonebookdata As AllPhoneBooks.strucPhonebookData
        Dim nodeGroup As TreeNode
        Dim nodeBuddy As TreeNode

        Try
            timerdebug = DateAndTime.Timer
            log_add("FILE", "Start with Initiate_BuddyListDataFromPhonebook")
        Catch

        End Try
        ' A root group is created only when the tree is empty, so repeated calls never add a
        ' second root.
        If MainWindow.BuddyTreeView.Nodes.Count < 1 Then ' PPAPP-2176 create only ONE root element
            nodeGroup = New TreeNode
            nodeGroup.Text = "SolvoLio"
            nodeGroup.ImageKey = "GROUP"
            buddy = New AllBuddies.strucBuddy
            buddy.BuddyName = "SolvoLio"
            nodeGroup.Tag = buddy
            MainWindow.BuddyTreeView.Nodes.Add(nodeGroup)
        End If

        For Each nodeGroup In BuddyTreeView.Nodes
            For Each nodeBuddy In nodeGroup.Nodes
                Try
                    ' Each node's Tag is taken as a buddy. A node whose Tag cannot be used, or
                    ' whose lookup throws, is skipped unchanged by the Catch.
                    buddy = nodeBuddy.Tag
                    phonebookdata = Nothing
                    phonebookdata = Books.GetData(buddy.PhonebookData.ID)
                    If phonebookdata Is Nothing = False Then
                        buddy.isResolved = True 'mark buddy as resolved
                        buddy.PhonebookData = phonebookdata
                    Else
                        buddy.isResolved = False
                        buddy.PhonebookData.Name = buddy.BuddyName.Replace(vbCrLf, " ") 'error during reading phone directory.
                    End If
                    buddy.SetColorOfResolved()
                    ' The icon comes from the phonebook attribute. An empty key falls back to the
                    ' man/woman image chosen from the buddy name.
                    buddy.ImageKey_CallState = Books.GetAttributeImageKey(buddy.PhonebookData.Attribute)
                    If buddy.ImageKey_CallState.Length = 0 Then
                        buddy.ImageKey_CallState = GetManWomanImageKey(buddy.BuddyName)
                    End If
                    ' The updated buddy is written back to both the buddy collection and the buddy
                    ' field.
                    Buddies.ReplaceBuddy(buddy)
                    Buddies.ReplaceBuddyInField(buddy)
                Catch

                End Try


            Next
        Next
        Try
            ' The tree is placed behind Panel1's other controls and anchored on all sides, so it
            ' resizes with the panel.
            BuddyWindow.Panel1.Controls.Add(BuddyTreeView)
            BuddyTreeView.SendToBack()
            BuddyTreeView.Width = BuddyWindow.Panel1.Width
            BuddyTreeView.Height = BuddyWindow.Panel1.Height
            BuddyTreeView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            BuddyTreeView.ExpandAll()
        Catch

        End Try
        Try
            log_add("FILE", "End of Initiate_BuddyListDataFromPhonebook: lasted = " & DateAndTime.Timer - timerdebug)
        Catch

        End Try

    End Sub

End Class
