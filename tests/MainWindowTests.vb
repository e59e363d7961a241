Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports SolvoLio
Imports Xunit

' Main window jobs that Mono broke: the buddy field and the video window moved between the right
' panel and a window of their own, the volume ruler opened from the status strip, and the other copies of
' the program that a start finds. The globals are set up as MainApplication (modMain.vb) sets them, per test;
' Dispose puts the previous ones back. Needs xvfb-run under Mono.
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly saved As Object() = {MainWindow, BuddyWindow, VideoWindow, Books, Buddies, Communications, gDevice,
        gBuddy, SettingsBS, protocolvar, appPath, gStartupInProgress}

    Public Sub New()
        SettingsBS = New clsStructINISettings
        CreateProgramObjects()
        BuddyWindow = New BuddyForm
        VideoWindow = New VideoForm
        gStartupInProgress = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The windows are left undisposed: disposing MainForm ends the process (Main_Disposed).
        MainWindow = saved(0) : BuddyWindow = saved(1) : VideoWindow = saved(2) : Books = saved(3) : Buddies = saved(4)
        Communications = saved(5) : gDevice = saved(6) : gBuddy = saved(7) : SettingsBS = saved(8) : protocolvar = saved(9)
        appPath = saved(10) : gStartupInProgress = saved(11)
    End Sub

    ' Undocking the buddy field collapses the right panel and leaves the buddy window its width, a window of
    ' its own; docking it again gives the panel that width back.
    <Fact>
    Public Sub BuddyField_Undocked_KeepsItsWidth_AndDocksBackAtIt()
        Shown(Sub()
                  BuddyWindow.Opacity = 0
                  BuddyWindow.Visible = True
                  MainWindow.BuddyField_ExternIntern(False)
                  Application.DoEvents()
                  Dim docked As Integer = MainWindow.PanelR.Width
                  Assert.True(docked > 100, "docked panel " & docked)

                  MainWindow.BuddyField_ExternIntern(True)
                  Application.DoEvents()
                  Assert.Equal(0, MainWindow.PanelR.Width)
                  Assert.True(BuddyWindow.TopLevel)
                  Assert.True(BuddyWindow.Width > 100, "floating buddy window " & BuddyWindow.Width)

                  MainWindow.BuddyField_ExternIntern(False)
                  Assert.True(MainWindow.PanelR.Width > 100, "docked again " & MainWindow.PanelR.Width)
              End Sub)
    End Sub

    ' A new SMS: once the type is SMS, the call buttons' strip is laid out again, so a click where Send SMS
    ' is drawn lands on it; a text that fills one SMS with the suffix counts as one, with nothing left; F2 sends the SMS.
    <Fact>
    Public Sub NewSms_SendSmsTakesTheClick_F2SendsIt()
        Shown(Sub()
                  load_MainWindow()
                  SetPBXspecificParameters("")
                  With MainWindow
                      .PhoneNewCombo.SelectedIndex = 0
                      .Size = New Drawing.Size(1000, 700) ' the strip laid out by its panel, as after any resize
                      PumpUntil(Function() False, 1)
                      .PhoneNewCombo.SelectedIndex = 2
                      Application.DoEvents()
                      Dim sms As Drawing.Rectangle = .PhoneControlToolStrip_SendSMS.Bounds
                      Assert.Same(.PhoneControlToolStrip_SendSMS, .CommToolStrip1.GetItemAt(sms.X + sms.Width \ 2, sms.Y + sms.Height \ 2))
                      .PhoneRichtTextTo.Text = "001701234567"
                      .PhoneSMSText.Text = New String("x"c, 138 - SettingsBS.SMSDoNotReplyvar.Length)
                      Assert.Contains(":    1. SMS  0 ", .PhoneSMSLabel.Text)
                      .PhoneSMSText.Text = "Hello"
                      GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(MainWindow, {New KeyEventArgs(Keys.F2)})
                  End With
                  Assert.Equal(AllCommunications.enumCommTyp.SMS, Assert.Single(Communications.colCommunications.Cast(Of AllCommunications.clsCommunication)()).CommTyp)
              End Sub)
    End Sub

    ' A phone book opened in select mode from the Diversion page: its Close brings the Diversion page back.
    ' On its first opening the page shows the kinds' box whole, and with the target's fields open it scrolls to Apply.
    <Fact>
    Public Sub PhonebookFromTheDiversionPage_CloseShowsTheDiversionPageAgain()
        Shown(Sub()
                  Start_LoadAllPhonebooks()
                  With MainWindow
                      .ToolStripSplitButtonDiversion.PerformClick()
                      Application.DoEvents()
                      ' The kinds' box reaches the page's right edge, less its own 5 px margin and its cell's.
                      Assert.InRange(.FeatureDiversionLayout.Width - .FeatureDiversionLayout.PointToClient(.Diversion_grpDiversion.PointToScreen(New Drawing.Point(.Diversion_grpDiversion.Width, 0))).X, 0, 10)
                      .Forward_EnableDisable(True) ' as once connected
                      .Diversion_UserData.ToolStripButtonDetail.PerformClick()
                      Application.DoEvents()
                      .FeatureDiversionPanel.ScrollControlIntoView(.FeatureDiversionEditToolStrip)
                      Assert.True(.FeatureDiversionPanel.ClientRectangle.Contains(.FeatureDiversionPanel.RectangleToClient(.FeatureDiversionEditToolStrip.RectangleToScreen(.FeatureDiversionEditToolStrip.ClientRectangle))))
                      PerformItemClick(.Diversion_UserData.ToolStripButtonOpenPhonebook) ' clicked only while shown
                      Assert.False(.FeatureDiversionPanel.Visible)
                      Books.GetResultBook.Bottom_Close.PerformClick()
                      Assert.True(.FeatureDiversionPanel.Visible)
                  End With
              End Sub)
    End Sub

    ' The buddy list's menu on a group, opened with a right click in the list: Rename group edits the group's name,
    ' and Remove (the superuser's password given) offers the phone-book box free to tick and removes the group.
    ' A list without any group shows the help hint.
    <Fact>
    Public Sub BuddyList_GroupMenu_RenamesAndRemovesTheGroup()
        Shown(Sub()
                  BuddyWindow.Opacity = 0
                  BuddyWindow.Visible = True
                  Dim tree As TreeView = MainWindow.BuddyTreeView
                  tree.Nodes.Clear()
                  Dim team As TreeNode = tree.Nodes.Add("Team")
                  team.Tag = New AllBuddies.strucBuddy With {.BuddyName = "Team"}
                  team.Nodes.Add("Anna Berg").Tag = New AllBuddies.strucBuddy With {.BuddyName = "Anna Berg"}
                  tree.Nodes.Add("Other").Tag = New AllBuddies.strucBuddy With {.BuddyName = "Other"}
                  MainWindow.Initiate_BuddyListDataFromPhonebook() ' as the start places the list
                  Application.DoEvents()
                  Dim rightClick As Action = Sub() GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree,
                      {New MouseEventArgs(MouseButtons.Right, 1, team.Bounds.X + 5, team.Bounds.Y + 5, 0)})
                  rightClick()
                  PerformItemClick(MainWindow.Buddylist_RenameGroup)
                  Assert.True(team.IsEditing, "rename")
                  team.EndEdit(True)

                  Dim boxFree As Boolean, status As PasswordForm.enumPWTyp = PasswordStatus
                  PasswordStatus = PasswordForm.enumPWTyp.SUPERUSER ' its password given earlier
                  Dim answer As New Timer With {.Interval = 200, .Enabled = True}
                  AddHandler answer.Tick, Sub()
                                              For Each f As BuddyRemoveForm In Application.OpenForms.OfType(Of BuddyRemoveForm)().ToList()
                                                  answer.Stop() : boxFree = f.chkPhonebook.Visible AndAlso f.chkPhonebook.Enabled
                                                  f.chkPhonebook.Checked = True : f.cmdOK.PerformClick()
                                              Next
                                          End Sub
                  rightClick()
                  Try
                      PerformItemClick(MainWindow.Buddylist_DeleteEntry)
                  Finally
                      answer.Stop() : PasswordStatus = status
                  End Try
                  Assert.True(boxFree, "phone-book box")
                  Assert.False(tree.Nodes.Contains(team))

                  tree.Nodes.Clear()
                  BuddyWindow.HelpCheck()
                  Assert.True(BuddyWindow.lblBuddyHelp.Visible, "hint")
              End Sub)
    End Sub

    ' A click on the window's resize grip that doesn't drag leaves the window's size as it is.
    <Fact>
    Public Sub ResizeGrip_ClickWithoutDrag_KeepsTheSize()
        Shown(Sub()
                  Dim clickKeepsTheSize As Action(Of Form, Control) = Sub(window, grip)
                                                                          Dim size As Drawing.Size = window.Size
                                                                          For Each name As String In {"OnMouseDown", "OnMouseUp"}
                                                                              GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grip, {New MouseEventArgs(MouseButtons.Left, 1, 4, 4, 0)})
                                                                          Next
                                                                          Assert.Equal(size, window.Size)
                                                                      End Sub
                  clickKeepsTheSize(MainWindow, MainWindow.lblGrip)
                  ' The buddy window's grip likewise.
                  clickKeepsTheSize(BuddyWindow, BuddyWindow.lblGrip)
              End Sub)
    End Sub

    ' Runs body with the main window shown (its layout skips hidden controls); the rest of the start-up, which its
    ' Load starts, is not run.
    Private Sub Shown(ByVal body As Action)
        Dim startUp As Timers.Timer = CType(GetType(MainForm).GetProperty("StartupForm_timer", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MainWindow), Timers.Timer)
        startUp.Interval = Integer.MaxValue
        MainWindow.Show()
        startUp.Stop()
        Try
            body()
        Finally
            ' As the program's exit does (WindowsClose_Click): Mono's finalizers of shown controls fail at the end.
            MainWindow.Hide()
            BuddyWindow.Dispose()
            MainWindow.ToolStripSplitTextSearch.Dispose() : MainWindow.StatusProgressBar.Dispose() : MainWindow.PowerDialerProgressBar.Dispose()
        End Try
    End Sub

    ' View > Integrated windows > Video: the buddy field leaves the right panel and the video window fills it,
    ' the panel wide enough for the video.
    <Fact>
    Public Sub IntegrateVideo_ShowsTheVideoInTheRightPanel()
        MainWindow.BuddyField_ExternIntern(False)
        MainWindow.VideoField_ExternIntern(True)
        MainWindow.View_IntegrateVideo.PerformClick()

        Assert.True(MainWindow.View_IntegrateVideo.Checked, "checked")
        Assert.Same(MainWindow.PanelR, VideoWindow.Parent)
        Assert.True(BuddyWindow.TopLevel, "buddy")
        Assert.Equal(DockStyle.Fill, VideoWindow.Dock)
        Assert.True(VideoWindow.Width >= VideoWindow.Video_SIPPanel.Right, "video window " & VideoWindow.Width)
    End Sub

    ' The instant message's font button: a font dialog that is cancelled leaves the selected text's font.
    <Fact>
    Public Sub InstantMessageFont_CancelLeavesTheSelection()
        Shown(Sub()
                  Dim im As UserInstantMessage = MainWindow.PhoneInstantMessage
                  im.RTFMessageSend.Text = "Hello"
                  im.RTFMessageSend.SelectAll()
                  Dim size As Single = im.RTFMessageSend.SelectionFont.Size
                  im.FontDialog1.Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, size + 10)
                  Dim cancel As New Timer With {.Interval = 300}
                  AddHandler cancel.Tick, Sub()
                                              For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                                  If f.Modal Then cancel.Stop() : f.Close()
                                              Next
                                          End Sub
                  cancel.Start()
                  im.ToolStripButtonFont.PerformClick()
                  cancel.Stop()
                  Assert.Equal(size, im.RTFMessageSend.SelectionFont.Size)
              End Sub)
    End Sub

    ' The buddy window docked to the left edge (Preferences' dock style) slides in when the pointer comes to the
    ' edge, also when the pointer rested on that edge as the docking began.
    <Fact>
    Public Sub DockedBuddyWindow_ShowsWhenThePointerComesToTheEdge()
        Cursor.Position = New Drawing.Point(0, 300)
        BuddyDock(clsDockForm.enumDockPosition.LEFT)
        Try
            Cursor.Position = New Drawing.Point(400, 300)
            PumpUntil(Function() False, 1)
            Assert.False(BuddyWindow.Visible)
            Cursor.Position = New Drawing.Point(0, 300)
            Assert.True(PumpUntil(Function() BuddyWindow.Visible, 3))
            ' Docked at the bottom and minimized: the pointer at the bottom edge shows it again.
            BuddyDock(clsDockForm.enumDockPosition.BOTTOM)
            Cursor.Position = New Drawing.Point(400, 300)
            PumpUntil(Function() False, 1)
            BuddyWindow.WindowState = FormWindowState.Minimized
            Cursor.Position = New Drawing.Point(400, Screen.PrimaryScreen.WorkingArea.Height - 1)
            Assert.True(PumpUntil(Function() BuddyWindow.WindowState = FormWindowState.Normal, 3))
        Finally
            BuddyDock(0)
        End Try
    End Sub

    ' SIP: the mouse resting on the left part of the volume item starts the ruler timer (the ruler window
    ' opens on its tick). The item gets the move as Mono's strip hands it on, relative to the strip.
    <Fact>
    Public Sub VolumeItem_MouseMove_StartsTheVolumeRuler()
        protocolvar = enumProtocol.SIP
        Dim item As ToolStripItem = MainWindow.StatusVolumeSelect
        item.AutoSize = False
        item.Width = 80
        MainWindow.StatusStrip1.Width = 600
        MainWindow.StatusStrip1.PerformLayout()
        Assert.True(item.Bounds.X > item.Width, "volume item at " & item.Bounds.ToString)
        Dim onItem As New Drawing.Point(item.Bounds.X + 5, item.Bounds.Y + 5)
        Cursor.Position = MainWindow.StatusStrip1.PointToScreen(onItem)

        GetType(ToolStripItem).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item,
            {New MouseEventArgs(MouseButtons.None, 0, onItem.X, onItem.Y, 0)})
        Try
            Assert.True(MainWindow.timerVolumeRuler.Enabled)
        Finally
            MainWindow.timerVolumeRuler.Stop()
        End Try
    End Sub

    ' A copy of the program that was started as the launcher starts it (Process.Start of the .exe, which Mono
    ' runs under another name than "mono ...") is found as another copy, so /FORCED can end it. The copy has a
    ' name of its own, so that only this test's process is found.
    <Fact>
    Public Sub CopyStartedByTheLauncher_IsFoundAsAnotherCopy()
        Dim exeName As String = "SolvoLio_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".exe"
        Dim dir As String = StartAndSettingsTests.CopyProgram(exeName)
        Dim psi As New ProcessStartInfo(dir & exeName, "/LOCAL") With {.WorkingDirectory = dir, .UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p As Process = Process.Start(psi)
        Try
            Threading.Thread.Sleep(1000)
            Assert.Contains(p.Id, clsGeneral.ProcessFindOthers(exeName, True).Select(Function(o) o.Id))
        Finally
            TestHelpers.EndProcess(p)
        End Try
    End Sub

End Class
