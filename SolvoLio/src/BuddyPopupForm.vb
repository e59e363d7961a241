' A popup that shows who is calling on an alerting call, positioned over a buddy's cell panel,
' where clicking the caller's name picks up that call. Callers set AlertingCommnication and Buddy
' before calling Initiate, which uses both. Initiate resolves the caller's phonebook data, places
' a UserDataDisplay in TableLayoutPanel1, then positions the form on screen. The form's size
' follows TableLayoutPanel1 through its Resize handler. The close panel fades the form out and
' disposes it, while a name click sends PICKUP and closes at once.
Imports System
Imports Microsoft.VisualBasic

Public Class BuddyPopupForm
    Inherits System.Windows.Forms.Form
    Friend SmoothVisibility As New SolvoLio.modGUI.clsSmoothVisibility
    Public AlertingCommnication As AllCommunications.clsCommunication
    Public Buddy As AllBuddies.strucBuddy
    Friend WithEvents UserData As SolvoLio.UserDataDisplay
    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel
    Public Sub Initiate()
        Dim myQueueItem As AllPhoneBooks.strucPhonebookData = Nothing
        Dim myBook As New AllPhoneBooks.strucPhonebook

        Try
            ' With the setting on, a phonebook item already cached on the call is reused.
            ' Otherwise the caller number is searched and the entry at index 1 is taken, or a bare
            ' entry holding only the number is made. Either way the result is written back to the
            ' call data, so later lookups skip the search.
            If SettingsBS.showpickupnamevar Then
                If AlertingCommnication.CallData.CTI_Caller_PhonebookItem Is Nothing Then
                    Books._Search(AlertingCommnication.CallData.CTI_Caller, False, False, AllPhoneBooks.enumAnalysis.NumberWithAnalysis, myBook, "", False)
                    If Not myBook Is Nothing AndAlso myBook.Data.Count > 0 Then
                        myQueueItem = DirectCast(myBook.Data(1), AllPhoneBooks.strucPhonebookData)
                    Else
                        myQueueItem = New SolvoLio.AllPhoneBooks.strucPhonebookData
                        myQueueItem.Number = AlertingCommnication.CallData.CTI_Caller
                    End If
                Else
                    myQueueItem = AlertingCommnication.CallData.CTI_Caller_PhonebookItem
                End If
                AlertingCommnication.CallData.CTI_Caller_PhonebookItem = myQueueItem
            Else
                ' With the setting off, the caller is shown with an empty number and resource
                ' string 1062 as the name.
                myQueueItem = New SolvoLio.AllPhoneBooks.strucPhonebookData
                myQueueItem.Number = ""
                myQueueItem.Name = arrRes(SettingsBS.resvar, 1062)
            End If
        Catch
        End Try
        Try

            UserData = New UserDataDisplay
            UserData.PhoneData = myQueueItem
            UserData.FillWithData(myQueueItem, True)
            Me.TableLayoutPanel1.BackColor = Color.Transparent
            Me.TableLayoutPanel1.Controls.Add(UserData, 0, 0)
            ' Without docking, the panel sizes to its content, so its Resize event can drive the
            ' form's size.
            Me.TableLayoutPanel1.Dock = DockStyle.None

            UserData.ViewVerySmallMode = True
            UserData.ViewSmall = True

            UserData.DetailButtonVisible = True
            UserData.DetailButtonText = arrRes(SettingsBS.resvar, 1026)

            UserData.Location = New System.Drawing.Point(0, 0)
            UserData.Visible = True
        Catch
        End Try
        Try

            Dim myCellPanel As CustomPanelControl.CustomPanel = Nothing
            Dim myX As Integer = 0
            Dim myY As Integer = 0


            ' The popup is anchored 24 pixels right of and below the top-left corner of the
            ' buddy's cell panel, converted to screen coordinates.
            myCellPanel = MainWindow.CellPanelList.Item(Buddy.CellListIndex)
            myX = 24
            myY = 24
            Me.Location = myCellPanel.PointToScreen(New Point(myX, myY))
            ' Invalidating and pumping messages lets the layout settle before the resize handler
            ' is called directly to size the form from the panel.
            Me.UserData.Invalidate()
            System.Windows.Forms.Application.DoEvents()
            Me.TableLayoutPanel1.Invalidate()
            System.Windows.Forms.Application.DoEvents()
            Me.TableLayoutPanel1_Resize(Nothing, Nothing)

            ' Only the right and bottom edges are pulled back inside the working area. For
            ' example, Left 1900, Width 200 and a working width of 1920 give Left 1720.
            If Me.Left + Me.Width > clsGeneral.ScreenAllWorkingAreaSize.Width Then
                Me.Left = clsGeneral.ScreenAllWorkingAreaSize.Width - Me.Width
            End If
            If Me.Top + Me.Height > clsGeneral.ScreenAllWorkingAreaSize.Height Then
                Me.Top = clsGeneral.ScreenAllWorkingAreaSize.Height - Me.Height
            End If
            If BuddyWindow.TopMost Then Me.TopMost = True
        Catch
        End Try
        UserData.lblDetailName.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub


    Private Sub BuddyPopupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowsClose.Parent = Me
        WindowsButtonsSet(WindowsClose, Nothing, Nothing, 0)
        WindowsClose.BackColor = Color.Transparent
        WindowsClose.BackColor2 = Color.Transparent
        WindowsClose.BackColorHot = Color.Transparent
        WindowsClose.BackColorHot2 = GUIColor1
        WindowsClose.BackColorClicked = GUIColorChecked
        WindowsClose.BackColorClicked2 = Color.Transparent
        AddHandler WindowsClose.Paint, AddressOf WindowsClosePaint_Communication
        ' Aligns the close panel with the top-right corner of the client area.
        WindowsClose.Left = Me.ClientRectangle.Right - WindowsClose.Width
        WindowsClose.Top = 0
    End Sub

    Private Sub BuddyPopupForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim myRect As Rectangle = Me.ClientRectangle
            Dim myRect2 As New Rectangle(0, 0, sender.width, 0)
            Dim myBrush As Drawing2D.LinearGradientBrush
            Try
                ' The client area is split into two horizontal bands. For example, a height of 120
                ' gives a band at y=0 and one at y=60, each 60 pixels high. The gradients run in
                ' opposite directions, so the colour is strongest where the bands meet.
                myRect.Height = myRect.Height / 2
                myBrush = New Drawing2D.LinearGradientBrush(myRect, Color.Transparent, GUIColorChecked, Drawing2D.LinearGradientMode.BackwardDiagonal)
                e.Graphics.FillRectangle(myBrush, myRect)
                myBrush.Dispose()
                myRect.Location = New Point(myRect.Left, myRect.Height)
                myBrush = New Drawing2D.LinearGradientBrush(myRect, GUIColorChecked, Color.Transparent, Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(myBrush, myRect)
                myBrush.Dispose()
            Catch
            End Try
        Catch
        End Try
    End Sub
    Private Sub UserData_NameClicked(ByVal PhoneData As AllPhoneBooks.strucPhonebookData) Handles UserData.NameClicked
        Try
            ' The call is flagged as picked up via a buddy before the PICKUP command is issued for
            ' it.
            AlertingCommnication.isPickupviaBuddy = True
            Phone_Command("PICKUP", Nothing, AlertingCommnication, "", Nothing)
        Catch
        End Try
        Try
            Me.Close()
            Me.Dispose()
        Catch
        End Try

    End Sub

    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsClose.Click
        ' Fades the form out and disposes it through SmoothVisibility, instead of closing it
        ' directly as a name click does.
        SmoothVisibility.ChangeVisibilty(Me, modGUI.clsSmoothVisibility.enumVisibility.Hidden, modGUI.clsSmoothVisibility.enumHiddenMode.Dispose)

    End Sub
    Private Sub TableLayoutPanel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel1.Resize
        Dim tmpHeight As Integer = 0
        tmpHeight = Me.TableLayoutPanel1.Height
        Try
            ' Keeps the form 8 pixels taller and wider than the panel.
            Me.Height = tmpHeight + 8
            Me.Width = Me.TableLayoutPanel1.Width + 8

        Catch
        End Try

    End Sub


End Class
