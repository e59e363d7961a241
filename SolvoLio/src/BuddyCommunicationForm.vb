' Shows one buddy's current communications as a table with one row per entry in
' colBuddyCommunication, and lets the user act on each call. Initiate builds the rows on Load, so
' Buddy and colBuddyCommunication must be set before the form is shown. Each row's buttons share a
' clsCommunicationActionStore through their Tag, and the click handlers read it to send a PICKUP
' command or a REQDEFLECT/REQREORDER text line over the TCP socket. A user close is cancelled: the
' form is hidden, the row displays are unregistered, and the buddy's BuddyCommunication is
' cleared. Resizing the table resizes the form and rebuilds its rounded region, and the caption
' label drags the window.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ToolStripManager
Imports TabPages
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports AxPortSIPCoreLibLib

Public Class BuddyCommunicationForm

    ''' <summary>
    ''' Used by FormClosing to hide the form with a visibility change instead of letting it close.
    ''' </summary>
    Friend SmoothVisibility As New modGUI.clsSmoothVisibility

    Public BuddyPhonebook As AllPhoneBooks.strucPhonebook
    ''' <summary>
    ''' Holds clsCommunication objects; Initiate makes one table row for each, so it must be filled
    ''' before Load runs Initiate.
    ''' </summary>
    Public colBuddyCommunication As New Collection
    ''' <summary>
    ''' Its PhonebookData gives the Number sent in deflect and reorder requests, the Server sent in
    ''' reorder, the Attribute that hides pickup for queues, and the ID used to find the buddy again
    ''' on close.
    ''' </summary>
    Public Buddy As AllBuddies.strucBuddy

    ''' <summary>
    ''' One instance per row, placed in the Tag of all three buttons of that row, so a click handler
    ''' can recover the communication its row belongs to.
    ''' </summary>
    Class clsCommunicationActionStore

        Public Communication As AllCommunications.clsCommunication
        Public OppositePhoneData As AllPhoneBooks.strucPhonebookData

    End Class

    ''' <summary>
    ''' UserDataDisplay controls created by Initiate, kept so Unregister can detach them from server
    ''' events and dispose them.
    ''' </summary>
    Private colUserData As New Collection
    ''' <summary>
    ''' Docked at the top, it serves as the title bar: TextChanged copies the form's Text into it,
    ''' and its mouse events drag the window.
    ''' </summary>
    Private WithEvents lblCaption As New Label

    ''' <summary>
    ''' Custom caption buttons; Initiate hides minimize and maximize, so only close is visible.
    ''' </summary>
    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMinimize As New CustomPanelControl.CustomPanel
    Friend WithEvents WindowsMaximize As New CustomPanelControl.CustomPanel

    Private Sub SplitContainer1_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Reads the store from sender.tag through late binding, so the sender must carry a
    ''' clsCommunicationActionStore. The flag is set before the PICKUP command is issued together
    ''' with the currently selected communication. If anything throws, including the command, the
    ''' flag is reset so the communication is not left marked as picked up via the buddy.
    ''' </summary>
    Private Sub PickUpClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Store As New clsCommunicationActionStore
        Dim Communication As AllCommunications.clsCommunication
        Try
            Store = sender.tag
            Communication = Store.Communication
            Communication.isPickupviaBuddy = True
            Phone_Command("PICKUP", modApplication.Communications.GetSelected, Communication, "", Nothing)
        Catch Ex As Exception
            If Communication IsNot Nothing Then Communication.isPickupviaBuddy = False
        End Try
    End Sub

    ''' <summary>
    ''' Sends one comma-separated line ending in a carriage return: REQDEFLECT, response key, the
    ''' buddy's number (not the caller's), TSAPI computer, own device, CTI call id. A missing Tag or
    ''' a failed send is caught and only recorded in blnERROR.
    ''' </summary>
    Private Sub DeflectFromClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim BuddyPhoneData As AllPhoneBooks.strucPhonebookData
        Dim Store As clsCommunicationActionStore
        Dim Communication As AllCommunications.clsCommunication
        Dim blnERROR As Boolean
        Try
            Store = sender.tag
            BuddyPhoneData = Me.Buddy.PhonebookData
            Communication = Store.Communication
            oTCPConnection.SocketClient.Send("REQDEFLECT," & _
            strResponseKey & "," & _
            BuddyPhoneData.Number & "," & _
            gDevice.TSAPIComputer & "," & _
            gDevice.Device & "," & _
            Communication.CallData.CTI_CallID & _
            vbCr)
        Catch ex As Exception
            blnERROR = True
        End Try
        If blnERROR = False Then
            Try
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each display is unregistered from server events before it is disposed, then the collection
    ''' is cleared so a later Initiate or close does not touch the same controls again. An exception
    ''' part way leaves the remaining items unprocessed and the collection uncleared.
    ''' </summary>
    Private Sub Unregister()
        Try
            Dim UserData As UserDataDisplay = Nothing
            For Each UserData In Me.colUserData
                UserData.UnRegisterForBSServerEvents()
                UserData.Dispose()
            Next
            Me.colUserData.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Increments the global BSInvokeID so each request carries a new id (41 becomes 42), then
    ''' sends REQREORDER with response key, buddy number, buddy server, that id and the CTI call id,
    ''' ending in a carriage return. The form is disposed only if the send did not throw.
    ''' </summary>
    Private Sub ACDReorderClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim BuddyPhoneData As AllPhoneBooks.strucPhonebookData
        Dim Store As clsCommunicationActionStore
        Dim Communication As AllCommunications.clsCommunication
        Dim blnERROR As Boolean
        Try
            Store = sender.tag
            BuddyPhoneData = Me.Buddy.PhonebookData
            Communication = Store.Communication
            BSInvokeID = BSInvokeID + 1
            oTCPConnection.SocketClient.Send("REQREORDER," & _
            strResponseKey & "," & _
            BuddyPhoneData.Number & "," & _
            BuddyPhoneData.Server & "," & _
            BSInvokeID & "," & _
            Communication.CallData.CTI_CallID & _
            vbCr)
        Catch ex As Exception
            blnERROR = True
        End Try
        If blnERROR = False Then
            Try
                Me.Dispose()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Activation changes trigger a repaint so the Paint handler redraws the caption and border.
    ''' </summary>
    Private Sub BuddyCommunicationForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Invalidate()
    End Sub

    Private Sub BuddyCommunicationForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Reached only when FormClosing did not cancel, which it allows just for Windows shutdown and
    ''' application exit calls.
    ''' </summary>
    Private Sub BuddyCommunicationForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            Me.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any other close reason, such as Escape, the close buttons or the caption X, is cancelled.
    ''' The form is hidden, its displays are unregistered, and the buddy fetched by ID has
    ''' BuddyCommunication cleared and is written back with ReplaceBuddy.
    ''' </summary>
    Private Sub BuddyCommunicationForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Shutdown and exit pass through uncancelled so the application can actually quit.
        If e.CloseReason = CloseReason.WindowsShutDown Or e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        ' Cancel Close
        e.Cancel = True
        SmoothVisibility.ChangeVisibilty(Me, clsSmoothVisibility.enumVisibility.Hidden, clsSmoothVisibility.enumHiddenMode.DoNothing)
        Unregister()
        Try
            Dim Buddy As AllBuddies.strucBuddy = modApplication.Buddies.GetBuddyByID(Me.Buddy.PhonebookData.ID)
            Buddy.BuddyCommunication = Nothing
            modApplication.Buddies.ReplaceBuddy(Buddy)
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Escape goes through Close and therefore through the hide-and-unregister path in FormClosing.
    ''' </summary>
    Private Sub BuddyCommunicationForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole content: background, caption, caption buttons, then one row per
    ''' communication. The form stays hidden while it is built and is shown at the end. Old rows are
    ''' unregistered and disposed first, so calling it again refreshes the form instead of
    ''' duplicating rows.
    ''' </summary>
    Public Sub Initiate()
        Dim BuddyPhoneData As AllPhoneBooks.strucPhonebookData = Nothing
        Dim Communication As AllCommunications.clsCommunication
        Dim Store As clsCommunicationActionStore
        Dim Row As Integer
        Dim Row2 As RowStyle
        Dim UserDataPanel As Panel
        Dim UserData As UserDataDisplay
        Dim BuddyCommPanel As Panel
        Dim PictureCommunicationState As PictureBox
        Dim LabelCommunicationStateDescription As Label
        Dim ButtonPickup As Button
        Dim ButtonDeflect As Button
        Dim ButtonReorder As Button
        Dim LabelWidth As Integer = 0
        Try
            Me.Hide()
            ' The character at index 3 of strApplyColorImage switches the background image on; a
            ' string shorter than four characters throws and ends with no image. Paint reads index
            ' 2 of the same string.
            If SettingsBS.strApplyColorImage.Substring(3, 1) = "1" Then
                MainBackgroundImage = clsGeneral.LoadImage(clsGeneral.CompleteFileName(SettingsBS.strBackgroundImageFile, appPath))
                Me.BackgroundImage = MainBackgroundImage
                Me.BackgroundImageLayout = CType(SettingsBS.intLayout, ImageLayout)
            Else
                MainBackgroundImage = Nothing
            End If
        Catch ex As Exception
            MainBackgroundImage = Nothing
        End Try
        Try
            lblCaption.BackColor = Color.Transparent
            lblCaption.TextAlign = ContentAlignment.MiddleLeft
            lblCaption.Font = MyFonts.FontSmallBold
            lblCaption.ForeColor = modGUI.GUIColorLogo
            Me.Controls.Add(lblCaption)
            lblCaption.Margin = New Padding(10, 0, 0, 0)
            lblCaption.Dock = DockStyle.Top
            lblCaption.BringToFront()
        Catch ex As Exception

        End Try

        Try
            ' Copies transparency key and back color from the main buddy window so both windows
            ' look alike.
            Me.TransparencyKey = modApplication.BuddyWindow.TransparencyKey
            Me.BackColor = modApplication.BuddyWindow.BackColor
        Catch ex As Exception
        End Try
        Try
            WindowsMinimize.Visible = False
            WindowsMaximize.Visible = False
            Me.Controls.Add(WindowsClose)
            Me.Controls.Add(WindowsMinimize)
            Me.Controls.Add(WindowsMaximize)
            AddHandler WindowsClose.Paint, AddressOf WindowsClosePaint
            ' Places the caption buttons relative to WindowBuddyCaptionHeight; LayoutComms_Resize
            ' repeats this because the form width changes with the table.
            WindowsButtonsSet(WindowsClose, WindowsMaximize, WindowsMinimize, WindowBuddyCaptionHeight)
        Catch ex As Exception
        End Try
        Try
            ' The table starts just below the caption label.
            Me.LayoutComms.Location = New Point(4, Me.lblCaption.Top + Me.lblCaption.Height)
        Catch ex As Exception
        End Try

        Me.ToolStripGeneral.BackColor = modGUI.GUIColorToolbar
        Me.ToolStripGeneral.Font = modGUI.MyFonts.FontNormal
        ' Disposing a control removes it from its parent's Controls, so the loop runs from the
        ' last index down to keep the remaining indexes valid.
        Try
            Me.Unregister()
            For i As Integer = Me.LayoutComms.Controls.Count - 1 To 0 Step -1
                Me.LayoutComms.Controls(i).Dispose()
            Next
            Me.LayoutComms.Controls.Clear()
        Catch ex As Exception
        End Try
        Me.LayoutComms.RowCount = 0
        Try
            Me.Padding = New Padding(4, 4, 4, 4)
            Me.LayoutComms.BackColor = Color.Transparent
            Me.LayoutComms.AutoSize = True
            ' Height 1 with GrowAndShrink lets the table shrink to exactly the rows added below.
            Me.LayoutComms.Height = 1
            Me.LayoutComms.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Me.LayoutComms.RowCount = 0
            Me.LayoutComms.AutoScroll = False
        Catch ex As Exception
        End Try
        Try
            Me.ToolStripGeneral.Renderer = New MainForm.Renderer_OKCancel

            Me.ToolStripButtonClose.Text = arrRes(modApplication.SettingsBS.resvar, 32)
        Catch ex As Exception
        End Try
        ' Row counts from 1 and each row's controls go to table row Row - 1.
        Row = 0
        For Each Communication In colBuddyCommunication
            Row += 1
            Row2 = New RowStyle
            Row2.SizeType = SizeType.AutoSize
            Row2.Height = 20
            LayoutComms.RowStyles.Add(Row2)
            UserData = New UserDataDisplay
            ' A phonebook item already attached to the call is shown directly. Otherwise the
            ' caller number is searched, and the first hit, Data(1), is shown. No hit or a null
            ' result gives a placeholder holding only the number, e.g. an unknown caller 123 shows
            ' just 123. OppositePhoneData is set only on the attached-item and placeholder paths.
            ' A failing search leaves the display empty.
            BuddyPhoneData = Communication.CallData.CTI_Caller_PhonebookItem
            If BuddyPhoneData Is Nothing Then
                Try
                    Dim ResultPhonebook As AllPhoneBooks.strucPhonebook = Nothing
                    Books._Search(Communication.CallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, ResultPhonebook, "", False)
                    UserData.ResultPhonebook = ResultPhonebook
                    If Not ResultPhonebook Is Nothing Then
                        If ResultPhonebook.Data.Count > 0 Then
                            UserData.FillWithData(ResultPhonebook.Data(1), True)
                        Else
                            BuddyPhoneData = New AllPhoneBooks.strucPhonebookData
                            BuddyPhoneData.Number = Communication.CallData.CTI_Caller
                            UserData.FillWithData(BuddyPhoneData, True)
                        End If
                    Else
                        BuddyPhoneData = New AllPhoneBooks.strucPhonebookData
                        BuddyPhoneData.Number = Communication.CallData.CTI_Caller
                        UserData.FillWithData(BuddyPhoneData, True)
                    End If
                Catch ex As Exception
                End Try
            Else
                UserData.FillWithData(BuddyPhoneData, True)
            End If
            UserData.DetailButtonVisible = True
            UserData.ViewVerySmallMode = True
            UserData.ViewSmall = True
            ' The detail button caption depends on direction: resource 1025 when this user placed
            ' the call, 1026 otherwise.
            If Communication.CallData.IamTheCaller Then
                UserData.ToolStripButtonDetail.Text = arrRes(modApplication.SettingsBS.resvar, 1025)
            Else
                UserData.ToolStripButtonDetail.Text = arrRes(modApplication.SettingsBS.resvar, 1026)
            End If

            ' The display is registered now and unregistered later through colUserData. DoEvents
            ' processes pending window messages, so other events, including clicks, can run in the
            ' middle of the build.
            UserData.RegisterForBSServerEvents(Nothing)
            System.Windows.Forms.Application.DoEvents()
            Me.colUserData.Add(UserData)
            Store = New clsCommunicationActionStore
            Store.OppositePhoneData = BuddyPhoneData
            Store.Communication = Communication

            UserDataPanel = New Panel()
            UserDataPanel.Dock = DockStyle.Fill


            ButtonPickup = New Button
            ButtonPickup.Text = arrRes(modApplication.SettingsBS.resvar, 17)
            ButtonPickup.Tag = Store
            ButtonPickup.Dock = DockStyle.Top
            Try
                ' Pickup is hidden when the buddy is a queue. The attribute is read inside Try, so
                ' missing buddy data leaves the button visible.
                Select Case Me.Buddy.PhonebookData.Attribute
                    Case AllPhoneBooks.enumAttribute.Queue
                        ButtonPickup.Visible = False
                    Case Else
                        ButtonPickup.Visible = True
                End Select
            Catch ex As Exception
            End Try
            AddHandler ButtonPickup.Click, AddressOf Me.PickUpClick

            ButtonDeflect = New Button
            ButtonDeflect.Text = arrRes(modApplication.SettingsBS.resvar, 1071)
            ButtonDeflect.Dock = DockStyle.Top
            ButtonDeflect.Tag = Store
            AddHandler ButtonDeflect.Click, AddressOf Me.DeflectFromClick

            ButtonReorder = New Button
            ButtonReorder.Text = arrRes(modApplication.SettingsBS.resvar, 1071)
            ButtonReorder.Dock = DockStyle.Top
            ButtonReorder.Tag = Store
            Try
                Select Case Me.Buddy.PhonebookData.Attribute
                    Case AllPhoneBooks.enumAttribute.Queue
                        ButtonReorder.Visible = True
                    Case Else
                        ButtonReorder.Visible = False
                End Select
            Catch ex As Exception
            End Try
            ' Only the Alerting state keeps deflect and pickup at their earlier visibility; every
            ' other connection state hides both.
            Select Case Communication.CallData.ConnectionState
                Case AllCommunications.enumConnectionState.Alerting
                Case Else
                    ButtonDeflect.Visible = False
                    ButtonPickup.Visible = False
            End Select
            ButtonReorder.Visible = False
            AddHandler ButtonReorder.Click, AddressOf Me.ACDReorderClick

            BuddyCommPanel = New Panel()

            PictureCommunicationState = New PictureBox
            LabelCommunicationStateDescription = New Label

            Try
                ' The icon key comes from the connection state. The state label sits at y 31 under
                ' the icon, and the widest label over all rows is kept in LabelWidth to size
                ' column 0.
                PictureCommunicationState.Image = MainForm.ImageListGeneral15.Images(modApplication.Communications.GetConnectionStateIconKey(Communication.CallData.ConnectionState))
                PictureCommunicationState.Location = New Point(0, 0)
                PictureCommunicationState.SizeMode = PictureBoxSizeMode.AutoSize

                BuddyCommPanel.Controls.Add(PictureCommunicationState)
            Catch ex As Exception
            End Try
            Try
                LabelCommunicationStateDescription.Text = modApplication.Communications.getConnectionStateString(Communication.CallData.ConnectionState)
                LabelCommunicationStateDescription.Location = New Point(0, 31)
                LabelCommunicationStateDescription.Visible = True
                LabelCommunicationStateDescription.AutoSize = True
                LabelCommunicationStateDescription.BackColor = Color.Transparent
                LabelCommunicationStateDescription.Font = modGUI.MyFonts.FontNormal
                BuddyCommPanel.Controls.Add(LabelCommunicationStateDescription)
                If LabelCommunicationStateDescription.Width > LabelWidth Then
                    LabelWidth = LabelCommunicationStateDescription.Width
                End If
            Catch ex As Exception
            End Try
            Me.LayoutComms.AutoSizeMode = AutoSizeMode.GrowAndShrink
            ' Adds another AutoSize row style when the table's RowCount has not yet reached this
            ' row.
            If Me.LayoutComms.RowCount < Row Then
                Me.LayoutComms.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            End If
            ' Column 0 holds the state panel, column 1 the button panel, column 2 the caller
            ' display, all in row Row - 1.
            Me.LayoutComms.Controls.Add(UserData, 2, Row - 1)
            Me.LayoutComms.Controls.Add(UserDataPanel, 1, Row - 1)
            UserDataPanel.Controls.Add(ButtonReorder)
            UserDataPanel.Controls.Add(ButtonPickup)
            UserDataPanel.Controls.Add(ButtonDeflect)
            Me.LayoutComms.Controls.Add(BuddyCommPanel, 0, Row - 1)

        Next
        Try
            ' With no communications the table is hidden. Otherwise column 0 is fixed to the
            ' widest state label, e.g. labels of 60 and 85 pixels give 85. This relies on column
            ' style 0 existing, and an exception is caught.
            If Me.LayoutComms.Controls.Count = 0 Then
                Me.LayoutComms.Visible = False
            Else
                Me.LayoutComms.Visible = True
                Me.LayoutComms.ColumnStyles.Item(0).SizeType = SizeType.Absolute
                Me.LayoutComms.ColumnStyles.Item(0).Width = LabelWidth
            End If
        Catch ex As Exception
        End Try

        Me.LayoutComms.Refresh()
        Me.LayoutComms.Invalidate()
        ' Calls the resize handler directly so form size, buttons and region fit the new table
        ' even when the table's size did not change.
        LayoutComms_Resize(Nothing, Nothing)
        Me.Show()
    End Sub

    Private Sub BuddyCommunicationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Initiate()
    End Sub

    ''' <summary>
    ''' Close runs the FormClosing path (hide and unregister), then Dispose destroys the form.
    ''' </summary>
    Private Sub ToolStripButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonClose.Click
        Try
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the form around the table: height is table height plus 56 for caption and button
    ''' strip, width is table width plus the 4-pixel left and right padding. A 300 by 120 table
    ''' gives a 308 by 176 form. The OK/Close panel sits 13 pixels above the bottom, and the
    ''' toolstrip is right-aligned 20 pixels from the edge.
    ''' </summary>
    Private Sub LayoutComms_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles LayoutComms.Resize
        Dim Height As Integer = 0
        Dim rounded As Drawing2D.GraphicsPath
        Dim RoundRegion As Region

        Try
            Me.LayoutComms.Location = New Point(4, Me.lblCaption.Top + Me.lblCaption.Height)
        Catch ex As Exception
        End Try

        Height = Me.LayoutComms.Height
        Try
            Me.Height = Height + 56
            Me.Width = Me.LayoutComms.Width + Me.Padding.Left + Me.Padding.Right
            Me.Panel_OK_Close.Height = Me.ToolStripButtonClose.Height
            ' With a 176-pixel form and a 25-pixel button, the panel top is 176 - 25 - 13 = 138.
            Me.Panel_OK_Close.Top = Me.Height - Me.Panel_OK_Close.Height - 13
            Me.Panel_OK_Close.Width = Me.LayoutComms.Width
            Me.Panel_OK_Close.BringToFront()
            Me.ToolStripGeneral.Left = Me.Width - Me.ToolStripGeneral.Width - 20
            Me.ToolStripGeneral.Top = 3
        Catch ex As Exception
        End Try
        Try
            WindowsButtonsSet(WindowsClose, WindowsMaximize, WindowsMinimize, WindowBuddyCaptionHeight)
        Catch ex As Exception
        End Try
        Try
            ' The region is rebuilt from the current client rectangle because the form size just
            ' changed. The path is disposed once the Region is built, and the old region is
            ' disposed only after the new one is assigned, so the form never holds a disposed
            ' region.
            rounded = modApplication.roundOffRectangle(Me.ClientRectangle, modGUI.gGUIRadius)
            RoundRegion = New Region(rounded)
            rounded.Dispose()
            Dim OldRegion As Region = Me.Region
            Me.Region = RoundRegion
            If OldRegion IsNot Nothing Then OldRegion.Dispose()
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Screen positions of the outline frame during an outline drag. rect is the frame itself, and
    ''' MouseDown, MouseMove and MouseUp share all of these.
    ''' </summary>
    Private frmLastX As Integer
    Private frmLastY As Integer
    Private frmX As Integer
    Private frmY As Integer
    Private rect As New Rectangle

    ''' <summary>
    ''' When index 2 of strApplyColorImage is "1", the client area gets two diagonal gradients:
    ''' transparent to header colour over the upper half, and the reverse over the lower half. The
    ''' caption strip, WindowBuddyCaptionHeight tall, is then filled with a brush spanning the whole
    ''' client rectangle, so it shows only the top slice of that gradient. The local rect shadows
    ''' the drag field.
    ''' </summary>
    Private Sub BuddyCommunicationForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim captionBrush As LinearGradientBrush
        Try
            Dim WorkRect As Rectangle = Me.ClientRectangle
            Dim rect As New Rectangle(0, 0, sender.width, WindowBuddyCaptionHeight)
            Try
                If (SettingsBS.strApplyColorImage.Substring(2, 1) = "1") Then
                    ' Height / 2 is a Double rounded back to Integer: 177 gives 88.5, which rounds
                    ' to 88, so the lower half starts at y 88.
                    WorkRect.Height = WorkRect.Height / 2
                    captionBrush = New LinearGradientBrush(WorkRect, Color.Transparent, GUIColorHeader2, LinearGradientMode.BackwardDiagonal)
                    e.Graphics.FillRectangle(captionBrush, WorkRect)
                    captionBrush.Dispose()
                    WorkRect.Location = New Point(WorkRect.Left, WorkRect.Height)
                    captionBrush = New LinearGradientBrush(WorkRect, GUIColorHeader2, Color.Transparent, LinearGradientMode.ForwardDiagonal)
                    e.Graphics.FillRectangle(captionBrush, WorkRect)
                    captionBrush.Dispose()
                End If
            Catch ex As Exception
            End Try

            captionBrush = New LinearGradientBrush(Me.ClientRectangle, GUIColorHeader1, GUIColorHeader2, LinearGradientMode.BackwardDiagonal)

            e.Graphics.FillRectangle(captionBrush, rect)
            captionBrush.Dispose()

            PaintBorder(Me.ClientRectangle, e.Graphics, Me)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the form inside the working area. A right edge past the width moves the form left,
    ''' e.g. left 1800 and width 308 on a 1920 area gives left 1612. A bottom edge past the height
    ''' moves it up, but not above 0, and the height is then capped to the area.
    ''' </summary>
    Private Sub BuddyCommunicationForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.Left + Me.Width > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                Me.Left = clsGeneral.ScreenAllWorkingAreaSize.Width - Me.Width
            End If
            If Me.Top + Me.Height > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                Me.Top = clsGeneral.ScreenAllWorkingAreaSize.Height - Me.Height
                If Me.Top < 0 Then
                    Me.Top = 0
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If Me.Height > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                Me.Height = clsGeneral.ScreenAllWorkingAreaSize.Height
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BuddyCommunicationForm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Me.lblCaption.Text = Me.Text
    End Sub

    ''' <summary>
    ''' Drag state: offsetX and offsetY are the grab point inside the caption label, and the form
    ''' moves by the mouse's distance from that point.
    ''' </summary>
    Private dragging As Boolean
    Private offsetX As Integer
    Private offsetY As Integer

    ''' <summary>
    ''' Records the grab point. Whether full-window dragging is on is read from the registry
    ''' setting. With it off, an outline frame is drawn in screen coordinates at the form's current
    ''' position, since e.X - offsetX is zero here.
    ''' </summary>
    Private Sub lblCaption_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                dragging = True
                offsetX = e.X
                offsetY = e.Y

                gDragFullWindows = modApplication.GetRegistry_DragFullWindows
                If Not gDragFullWindows Then
                    frmX = e.X + Me.Left - offsetX
                    frmY = e.Y + Me.Top - offsetY
                    frmLastX = frmX
                    frmLastY = frmY
                    With rect
                        .Location = New Point(frmX, frmY)
                        .Size = Me.Size
                    End With
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                Else

                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In outline mode the previous frame is drawn again at its last position, which erases it
    ''' because reversible frames invert, then drawn at the new position; the form itself does not
    ''' move until MouseUp. In full-window mode the form moves on each event, e.g. grab at 50 and
    ''' mouse at 70 moves it 20 pixels right.
    ''' </summary>
    Private Sub lblCaption_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseMove
        Try
            If dragging Then
                If Not gDragFullWindows Then
                    If frmLastX = 0 Then frmLastX = frmX
                    If frmLastY = 0 Then frmLastY = frmY
                    With rect
                        .Location = New Point(frmLastX, frmLastY)
                        .Size = Me.Size
                    End With
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                    frmX = e.X + Me.Left - offsetX
                    frmY = e.Y + Me.Top - offsetY
                    With rect
                        .Location = New Point(frmX, frmY)
                    End With
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                    frmLastX = frmX
                    frmLastY = frmY
                Else
                    Me.Left = e.X + Me.Left - offsetX
                    Me.Top = e.Y + Me.Top - offsetY
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Erases the last outline frame, then moves the form by the mouse's distance from the grab
    ''' point. In outline mode the form has not moved yet, so this applies the whole drag at once.
    ''' </summary>
    Private Sub lblCaption_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Not gDragFullWindows Then
                    ControlPaint.DrawReversibleFrame(rect, Color.Empty, FrameStyle.Thick)
                End If
                Me.Left = e.X + Me.Left - offsetX
                Me.Top = e.Y + Me.Top - offsetY
                dragging = False
                dragging = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The caption close button takes the same path as the toolstrip close button.
    ''' </summary>
    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsClose.Click
        ToolStripButtonClose_Click(Nothing, Nothing)
    End Sub
End Class
