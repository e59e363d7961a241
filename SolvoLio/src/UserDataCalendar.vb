' Shows one person's calendar for a single day as 48 half-hour rows in ListView1, coloured by that
' person's free/busy string and then filled with appointment subjects. Fill resolves the
' recipient, asks it for free/busy data for the picked date, builds the rows, and then overlays
' the appointments found in the shared calendar folder. Each row is keyed by a "Thh:mm" Tag, and
' arrAppt maps that key to an appointment so a click can open it. The date buttons and the picker
' feed back into Fill through DateTimePicker1_TextChanged, reusing the recipient stored by the
' previous call.
Option Strict Off
Option Explicit On

Imports SolvoLio.MainForm

Public Class UserDataCalendar
    ''' <summary>
    ''' OL_CurrentRecipient holds the recipient from the last Fill, so a date change can redraw the
    ''' same person without a name.
    ''' </summary>
    Dim OL_CurrentRecipient, OL_Folder As Object
    ''' <summary>
    ''' Returns False when no recipient can be resolved or the grid cannot be built, and True once
    ''' rows are drawn. A failed FreeBusy call leaves early without setting the result, so the
    ''' Boolean default False is returned. Appointment, selection and timer errors are swallowed and
    ''' still end in True.
    ''' </summary>
    Public Function Fill(ByVal OL_Receipient As Object, ByVal OL_Name As String, Optional ByVal calendarDate As Date = #12:00:00 AM#) As Boolean
        Dim intTimeBlock As Integer = -1
        Dim plngColor As Drawing.Color
        Dim plngForeColor As Drawing.Color
        Dim ps As String
        Dim textAppointment As String
        Dim pstrBusyText As String
        Dim intColor As Integer
        Dim intLine As Integer
        Dim strLastBusy As String = ""
        Dim lngQuant As Integer

        Dim gobjCalendar As Object
        Dim objCalendar As Object
        Dim pstrWhere As String
        Dim pstrStartDate As String
        Dim pstrEndDate As String
        Dim ptextHour As String
        Dim ptextMinutes As String
        Dim pstrCurrentTime As String
        Dim oAppt As Object ''Outlook.AppointmentItem
        Dim pobjLvItem As ListViewItem
        Dim lviExists As Boolean = False

        Dim myCal As New UserDataCalendar
        ' Cleared first so a click cannot open an appointment left over from an earlier day or
        ' person.
        arrAppt.Clear()

        Try
            If OL_Receipient Is Nothing Then
                If OL_Name.Length = 0 Then
                    Fill = False
                    Exit Function
                Else
                    ' Only used when no recipient object is passed. The name is resolved against
                    ' the address book, and an unresolved name ends with False.
                    OL_Receipient = gobjNameSpace.CreateRecipient(OL_Name)
                    OL_Receipient.Resolve()
                    If OL_Receipient.Resolved = False Then
                        Fill = False
                        Exit Function
                    End If
                End If
            End If
        Catch
            Fill = False
            Exit Function
        End Try

        Try
            OL_CurrentRecipient = OL_Receipient
            Try
                ' The time-only literal is the default-parameter sentinel for "no date given", so
                ' today is used instead.
                If calendarDate = #12:00:00 AM# Then
                    calendarDate = Today
                    DateTimePicker1.Value = calendarDate
                Else
                    ' A changed Value can raise TextChanged, whose handler calls Fill again.
                    ' Skipping an equal value avoids that extra round.
                    If Not calendarDate = DateTimePicker1.Value Then
                        DateTimePicker1.Value = calendarDate
                    End If
                End If
            Catch

            End Try

            Dim intMinutes As Integer = 30
            Try
                ' The 30-minute interval makes each character of the returned string one half-hour
                ' slot, counted from the start of the picked day. Only the first 48 characters are
                ' read below.
                pstrStartDate = OL_Receipient.FreeBusy(DateTimePicker1.Value, intMinutes, True)
            Catch ex As Exception
                log_add("OUTLOOK", "error in COM FreeBusy: " & ex.Message)
                Exit Function
            End Try
            ' Retrieve and display the free/busy status of each 30-minute period in the month
            lngQuant = Int(DateDiff("n", calendarDate, Now) \ intMinutes) + 1

            ' Display calendar
            ListView1.Items.Clear()
            ListView1.Sorting = SortOrder.Ascending
            ListView1.GridLines = True
            ListView1.AutoScrollOffset = New Point(100, 100)

            ' Each i is one half-hour row, so i = 19 gives hour "09" and minutes "30". The zero
            ' padding keeps row text sortable as plain strings.
            For i As Integer = 0 To 47
                ''*
                ''** Format the time of day appropriately
                ''*
                ptextHour = CStr(Int(i / 2)).PadLeft(2, "0"c)
                ptextMinutes = CStr((i Mod 2) * 30).PadLeft(2, "0"c)

                pstrCurrentTime = ptextHour & ":" & ptextMinutes

                textAppointment = "T" & ptextHour & ":" & ptextMinutes

                ''*
                ''** Retrieve the corresponding free/busy status
                ''*
                If intTimeBlock = -1 Then
                    ' Marks the row holding the current clock time, whatever date is shown.
                    ' Minutes 00 to 30 (string comparison on two padded digits) pick the ":00" row
                    ' and 31 to 59 the ":30" row; at 14:45 this gives i = 29.
                    If ptextHour = CStr(Now.Hour).PadLeft(2, "0"c) Then
                        Select Case ptextMinutes
                            Case "00"
                                If CStr(Now.Minute).PadLeft(2, "0"c) <= "30" Then
                                    intTimeBlock = i
                                End If
                            Case "30"
                                If CStr(Now.Minute).PadLeft(2, "0"c) > "30" Then
                                    intTimeBlock = i
                                End If
                            Case Else
                        End Select
                    End If
                End If

                ' Mid is 1-based, so row i reads character i + 1. A string shorter than 48 yields
                ' "", which falls to the Case Else free colours.
                ps = Mid(pstrStartDate, i + 1, 1)
                Select Case ps
                    Case "0"
                        pstrBusyText = ""
                        ' Free time period
                        plngColor = Color.Wheat
                        plngForeColor = Color.Black
                    Case "1"
                        ' Out of office
                        pstrBusyText = arrRes(SettingsBS.resvar, 1431)  ''"Out of office"
                        plngColor = Color.Gold
                        plngForeColor = Color.Black
                    Case "2"
                        ' Busy
                        pstrBusyText = arrRes(SettingsBS.resvar, 1432) ''"Busy"
                        plngColor = Color.IndianRed
                        plngForeColor = Color.WhiteSmoke
                    Case "3"
                        ' In a meeting 
                        pstrBusyText = arrRes(SettingsBS.resvar, 1433)  ''"In a meeting"
                        plngColor = Color.DarkMagenta
                        plngForeColor = Color.WhiteSmoke
                    Case Else
                        pstrBusyText = ""
                        ' Free time period
                        plngColor = Color.Wheat
                        plngForeColor = Color.Black
                End Select

                ''*
                ''** Add a horizontal stripe on every other line
                ''*
                intLine = i Mod 2

                If intLine = 1 Then
                    plngColor = plngColor
                End If

                ''*
                ''** Add this line's information into the listview
                ''*
                pobjLvItem = New ListViewItem

                ''*
                ''** If there is an appointment, get the subject
                ''*
                If Len(pstrBusyText) > 0 Then
                    intColor = -1
                End If

                ' The status text is written only on the first row of a run. With "2" at 09:00 and
                ' 09:30, only 09:00 shows the busy text. Any change of status also flags intColor
                ' for the appointment pass.
                If Not strLastBusy = ps Then
                    ' Substring(1, 5) drops the leading "T", leaving "hh:mm" as the visible time.
                    pobjLvItem.Text = textAppointment.Substring(1, 5) & "   " & pstrBusyText
                    intColor = -1
                Else
                    pobjLvItem.Text = textAppointment.Substring(1, 5)
                End If
                strLastBusy = ps
                pobjLvItem.BackColor = plngColor
                pobjLvItem.ForeColor = plngForeColor
                ' The Tag is the key shared with the appointment pass and with arrAppt, so both
                ' must keep the "Thh:mm" form.
                pobjLvItem.Tag = textAppointment

                ''*
                ''** Add the listview item to the listview
                ''*
                ListView1.Items.Add(pobjLvItem)
            Next

            Me.Validate()
            ' Matches the free-slot colour, so empty space below the rows looks like free time.
            ListView1.BackColor = Color.Wheat

        Catch ex As Exception
            Fill = False
            Exit Function
        End Try

        ' intColor becomes -1 as soon as a row carries a status or starts a new run. The first row
        ' already does this for any non-empty free/busy string, so only an empty string skips the
        ' appointment lookup.
        If intColor = -1 Then

            Try
                ' 9 selects the recipient's shared calendar folder. Any failure here or in the
                ' loop below is swallowed, leaving the coloured grid without subjects.
                OL_Folder = gobjNameSpace.GetSharedDefaultFolder(OL_Receipient, 9) ''olFolderCalendar

                If Not OL_Folder Is Nothing Then
                    gobjCalendar = OL_Folder.Items
                    pstrWhere = "[Start] <= """ & clsGeneral.Quote(Format(calendarDate, "ddddd") & " 11:59 PM") _
                        & " AND [End] > " & clsGeneral.Quote(Format(calendarDate, "ddddd") & " 12:00 AM")
                    ' Keeps items that start by the end of the picked day and end after its start,
                    ' which also catches appointments spanning several days.
                    pstrWhere = "[Start] <= " & clsGeneral.Quote(calendarDate.ToShortDateString & " 11:59 PM") _
                         & " AND [End] > " & clsGeneral.Quote(calendarDate.ToShortDateString & " 12:00 AM")

                    objCalendar = gobjCalendar.Restrict(pstrWhere)

                    For Each oAppt In objCalendar
                        ''*
                        ''** Determine the index for the start time of this appointment
                        ''*
                        pstrCurrentTime = Format(oAppt.Start, "HH:mm")
                        ' Two-digit 24-hour hour, separator and two-digit minutes, whatever the
                        ' culture. "09:45" gives "09" and "45", so the appointment lands on slot
                        ' "T09:30".
                        pstrStartDate = pstrCurrentTime.Substring(0, 2)
                        pstrEndDate = pstrCurrentTime.Substring(3, 2)
                        If Val(pstrEndDate) >= 30 Then
                            textAppointment = "T" & pstrStartDate & ":30"
                        Else
                            textAppointment = "T" & pstrStartDate & ":00"
                        End If


                        ' Times on the picked day are shown short. A start or end on another day
                        ' is converted to its full date and time text.
                        If Format(oAppt.Start, "dd.MM.yyyy") = Format(DateTimePicker1.Value, "dd.MM.yyyy") Then
                            ptextHour = Format(oAppt.Start, "Short Time")
                        Else
                            ptextHour = oAppt.Start
                        End If

                        If Format(oAppt.End, "dd.MM.yyyy") = Format(DateTimePicker1.Value, "dd.MM.yyyy") Then
                            ptextMinutes = Format(oAppt.End, "Short Time") & " "
                        Else
                            ptextMinutes = oAppt.End
                        End If


                        Dim viewItem As New ListViewItem
                        Dim oldLviTime As New ListViewItem
                        lviExists = False

                        ' Finds the row whose Tag matches the appointment's slot. When several
                        ' rows could match, the first one wins.
                        For Each viewItem In ListView1.Items
                            If viewItem.Tag = textAppointment Then
                                oldLviTime = viewItem
                                lviExists = True
                                Exit For
                            End If
                        Next

                        If lviExists Then
                            ' After Exit For, viewItem is the matched row. It is removed here and
                            ' re-added with the subject as its second column.
                            ListView1.Items.Remove(viewItem)
                            ''*
                            ''** Create and populate the listviewitem
                            Dim pstrSubject As String
                            If oAppt.AllDayEvent = True Then
                                pstrSubject = oAppt.Subject & "   " & "All day event"
                            Else
                                pstrSubject = oAppt.Subject & "   " & ptextHour & " - " & ptextMinutes
                            End If
                            oldLviTime.SubItems.Add(pstrSubject)
                            oldLviTime.Tag = textAppointment

                            ' A slot opens the first appointment that starts in it. A later one
                            ' in the same slot leaves that entry, so its row is added back below
                            ' and the loop goes on.
                            If Not arrAppt.ContainsKey(textAppointment) Then arrAppt.Add(textAppointment, oAppt)

                            ' Re-adding puts the row at the end. Sort then restores time order,
                            ' since the row text starts with the padded "hh:mm".
                            ListView1.Items.Add(oldLviTime)
                            ListView1.Sort()
                            ''*
                        End If
                    Next
                End If
            Catch
            End Try
        End If

        ListView1.Refresh()
        ' Lets the rebuilt list paint before the selection and scrolling below.
        Application.DoEvents()

        Try
            ' 16 is the 08:00 row, used as a fallback when no current-time row was marked.
            If intTimeBlock = -1 Then intTimeBlock = 16
            ListView1.Items(intTimeBlock).Selected = True
        Catch
        End Try
        Try
            If intTimeBlock > 47 Then intTimeBlock = 47
            ' Scrolling to the last row first and then back up to the target leaves the target
            ' near the top of the view, not at the bottom edge.
            ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
            ListView1.Items(intTimeBlock).EnsureVisible()
        Catch
        End Try
        Try
            ' Starts repeated 500 ms redraws of the list after each fill.
            Timer_RefreshListView.Interval = 500
            Timer_RefreshListView.Enabled = True
            Timer_RefreshListView.Start()
        Catch
        End Try

        ' Drops the references to the appointment objects once the grid is built.
        oAppt = Nothing
        objCalendar = Nothing
        gobjCalendar = Nothing

        Fill = True
        '' Process complete!'
        Exit Function
    End Function

    Private Sub ListView1_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles ListView1.ColumnWidthChanging
        ' Keeps the close panel pinned one pixel from the list's right edge as columns change.
        WindowsClose.Left = ListView1.Width - WindowsClose.Width - 1
        ListView1.Refresh()
        WindowsClose.Refresh()
    End Sub

    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        Dim ptestForLoop As New ListView
        Dim p As ListViewHitTestInfo = ListView1.HitTest(e.X, e.Y)
        Dim pobjLvItem As System.Windows.Forms.ListViewItem = p.Item
        Dim poAppt As Object

        If pobjLvItem Is Nothing Then
            Exit Sub
        End If

        ' A Hashtable returns Nothing for a missing key. Rows without an appointment, or with a
        ' slot key not in arrAppt, therefore do nothing on click.
        poAppt = arrAppt.Item(pobjLvItem.Tag)
        If poAppt Is Nothing Then
            Exit Sub
        End If
        ' Opens the first appointment stored for that slot.
        poAppt.Display()
    End Sub

    Private Sub ListView1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Resize

    End Sub

    ''' <summary>
    ''' Keys are row Tags such as "T09:30" and values are appointment objects. Each slot holds at
    ''' most one appointment, added in Fill's overlay pass.
    ''' </summary>
    Dim arrAppt As New Hashtable
    Private WithEvents Timer_RefreshListView As New System.Windows.Forms.Timer
    Friend WithEvents lblLogoTop As New System.Windows.Forms.Label
    Friend WithEvents WindowsClose As New CustomPanelControl.CustomPanel

    Public Sub New()

        ' Auf diesen Aufruf darf im Designer nicht verzichtet werden.
        InitializeComponent()
        ' The close panel's painting is routed to WindowsClosePaint here rather than through a
        ' Handles clause.
        AddHandler WindowsClose.Paint, AddressOf WindowsClosePaint
    End Sub

    Private Sub DateTimePicker1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.TextChanged
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        ' An empty name makes Fill reuse the stored recipient. If no recipient was stored yet,
        ' Fill returns False.
        Me.Fill(Me.OL_CurrentRecipient, "", DateTimePicker1.Value)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub UserDataCalendar_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            OL_CurrentRecipient = Nothing
            OL_Folder = Nothing
            ' Clears the references to the stored recipient, the folder and the slot map when the
            ' control goes away.
            arrAppt = Nothing
            Timer_RefreshListView.Dispose()
            WindowsClose.Dispose()
        Catch
        End Try
    End Sub

    Private Sub UserDataCalendar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Controls.Add(WindowsClose)
            WindowsClose.Size = New Size(16, 16)
            ' Must follow Controls.Add, because Parent is only set once the panel has been added.
            ' Before that, this line throws and the Try swallows it.
            WindowsClose.Location = New Point(WindowsClose.Parent.Width - WindowsClose.Width - 1, 1)
            ' The right and top anchor keeps the close panel in the corner when the control is
            ' resized.
            WindowsClose.Anchor = AnchorStyles.Right Or AnchorStyles.Top
            WindowsClose.Name = "WindowsClose"
            WindowsClose.GradientMode = CustomPanelControl.LinearGradientMode.Vertical3
            WindowsClose.BackColor = Color.Transparent
            WindowsClose.BackColor2 = Color.Transparent
            WindowsClose.BackColorHot = Color.Transparent
            WindowsClose.BackColorHot2 = GUIColor1
            WindowsClose.BackColorClicked = GUIColorChecked
            WindowsClose.BackColorClicked2 = Color.Transparent
            WindowsClose.Curvature = 3
            WindowsClose.HotAndClickColorEnabled = True
            WindowsClose.BorderStyle = System.Windows.Forms.BorderStyle.None
            WindowsClose.BorderColor = Color.Gray
            WindowsClose.BorderWidth = 1
            WindowsClose.CurveMode = CustomPanelControl.CornerCurveMode.All
            WindowsClose.BringToFront()
        Catch
        End Try

        Try
            ToolStripCalendarClose.Renderer = New MainForm.myRenderer2
            ' Places the close tool strip in the bottom-right corner, using the sizes known at
            ' load time.
            ToolStripCalendarClose.Left = Me.Width - ToolStripCalendarClose.Width
            ToolStripCalendarClose.Top = Me.Height - ToolStripCalendarClose.Height
            ToolStripButtonCalendarClose.Text = arrRes(SettingsBS.resvar, 32) ''Res_CLOSE
        Catch
        End Try

        Try
            ' Removes the ampersands from the resource text so they are not shown in the column
            ' header.
            ListView1.Columns(0).Text = arrRes(SettingsBS.resvar, 961).Replace("&", "")   ''Res_TIME
            ListView1.Columns(1).Text = arrRes(SettingsBS.resvar, 1434) ''Res_APPOINTMENT
        Catch
        End Try
        Try
            ListView1_Resize(Nothing, Nothing)
        Catch
        End Try
    End Sub

    Private Sub WindowsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WindowsClose.Click
        Me.Dispose()
    End Sub

    Private Sub cmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        ' Changing the picker value flows on through DateTimePicker1_TextChanged to refill the
        ' grid for the new day.
        DateTimePicker1.Value = DateTimePicker1.Value.AddDays(1)
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        DateTimePicker1.Value = DateTimePicker1.Value.AddDays(-1)
    End Sub

    Private Sub ToolStripCalendarClose_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripCalendarClose.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case ToolStripButtonCalendarClose.Name
                    Me.Dispose()
                Case Else
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UserDataCalendar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ListView1.Columns(0).Width = 120
            ' The time column is fixed at 120 pixels, and the appointment column takes the
            ' remaining width less 20.
            ListView1.Columns(1).Width = Me.Width - ListView1.Columns(0).Width - 20
        Catch
        End Try
    End Sub


    Private Sub Timer_RefreshListView_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_RefreshListView.Tick
        Try
            ListView1.Refresh()
            ' Turned on at each tick while the timer runs, alongside the forced repaint.
            Me.DoubleBuffered = True
        Catch
        End Try
    End Sub

End Class
