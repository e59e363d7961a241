' Runs the main window's start-up and several of its event handlers: painting, buddy photos on
' hover, the info window, call durations and the To field used for dialing. Load only starts
' StartupForm_timer. Its Elapsed handler passes control to the UI thread, where Initiate_MainForm
' runs the start-up steps in a fixed order and clears DonNotExecutePainEvent so that Main_Paint
' starts drawing. The info window helpers share a four-character date/time code:
' Info_GetPredefinedInfoValues builds it from the picker, Info_SetDateTimeBox loads it back into
' the picker, and Info_GetDateTimeFormatted turns it into display text. The To field takes typed
' text or dragged tree nodes, resolves the entries and can dial on Enter.
Imports System.Web
Imports System.Net
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MCL.ControlList
Imports System.Threading
Imports System.Runtime.InteropServices
Imports MCLTelephonyAPI
Imports MCTelephonyAPI.JabraTelephonyAPI.TelephonyAPI
Imports SpeechListBox
Imports System.Net.Sockets
Imports DirectX.Capture
Imports System.Drawing.Drawing2D


Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region " DECLARATIONS"

	''' <summary>
	''' Shows the buddy's phonebook photo over the cell while the mouse is on it, but only when
	''' BuddyPhotoBehaviour is 3 or 4. The cell's panel carries the buddy record in its Tag, and
	''' Index selects the matching panel and the small picture from the two parallel lists. Any
	''' exception is absorbed, so a bad Tag or index just leaves the cell unchanged.
	''' </summary>
	Private Sub CellPanelList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPanelList.MouseEnter
		Dim Buddy As AllBuddies.strucBuddy
		Dim BuddyPicture As System.Windows.Forms.PictureBox
		Dim BuddyPanel As CustomPanelControl.CustomPanel
		Dim BuddyImage As System.Drawing.Image = Nothing

		Try
			Select Case SettingsBS.BuddyPhotoBehaviour
				Case 3, 4
					BuddyPicture = CType(CellPicLogged(Index), System.Windows.Forms.PictureBox)
					BuddyPanel = CType(CellPanelList(Index), CustomPanelControl.CustomPanel)
					Buddy = CType(BuddyPanel.Tag, AllBuddies.strucBuddy)
					' An empty path leaves the panel unchanged. Otherwise the photo is fetched
					' with WebRequest on every hover, and the handler waits for the response. The
					' panel gets a copy, so the response is closed at once. Any failure leaves
					' BuddyImage as Nothing.
					If Buddy.PhonebookData.PicturePathName.Length > 0 Then
						Try
							BuddyImage = clsGeneral.LoadImage(Buddy.PhonebookData.PicturePathName)
						Catch ex As Exception

						End Try
						' When the photo can't be loaded, any earlier foreground image is cleared
						' and the small picture is left as it was.
						If BuddyImage Is Nothing Then
							BuddyPanel.ForeGroundImage = Nothing
						Else
							' The small picture is hidden so that it does not cover the photo
							' drawn as the panel's foreground.
							BuddyPicture.Visible = False
							BuddyPanel.ForeGroundImage = BuddyImage
							BuddyPanel.Invalidate()
						End If
					End If
			End Select
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Undoes MouseEnter. It also runs for behaviour 0, where a photo may already be shown as the
	''' foreground. It acts only when a foreground image is set, so leaving a cell that shows no
	''' photo costs nothing.
	''' </summary>
	Private Sub CellPanelList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Index As Integer) Handles CellPanelList.MouseLeave
		Dim BuddyPicture As System.Windows.Forms.PictureBox
		Dim BuddyPanel As CustomPanelControl.CustomPanel

		Try
			Select Case SettingsBS.BuddyPhotoBehaviour
				Case 0, 3, 4
					BuddyPanel = CType(CellPanelList(Index), CustomPanelControl.CustomPanel)
					BuddyPicture = CType(CellPicLogged(Index), System.Windows.Forms.PictureBox)
					If Not BuddyPanel.ForeGroundImage Is Nothing Then
						BuddyPanel.ForeGroundImage = Nothing
						' The small picture comes back only if it has an image, so a cell that
						' showed no picture before the hover stays empty.
						If Not BuddyPicture.Image Is Nothing Then BuddyPicture.Visible = True
						BuddyPanel.Invalidate()
					End If
			End Select
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Forces a full repaint so the gradient and border are redrawn when the window loses focus.
	''' </summary>
	Private Sub MainForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
		Me.Invalidate()
	End Sub

	''' <summary>
	''' Paints the window background. An optional two-band gradient covers the client area, then a
	''' gradient band sits behind the status strip, and the border is drawn last.
	''' </summary>
	Private Sub Main_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		' This flag is lowered only near the end of Initiate_MainForm, so no painting happens
		' while start-up is still building the layout.
		If DonNotExecutePainEvent Then Exit Sub

		Dim GradientBrush As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
		Dim GradientBrushPath As System.Drawing.Drawing2D.GraphicsPath = Nothing

		Dim FirstBrushRectangle As Rectangle = Me.ClientRectangle
		Dim SecondBrushRectangle As New Rectangle

		Try

			If SettingsBS.TraceTimes Then log_add("INTERN", "MainWindow Paint Event")

		Catch ex As Exception

		End Try

		Try

			' Only a "1" as the first character of strApplyColorImage turns on the background
			' gradient. An empty setting throws here, and the outer Catch then also skips the
			' status strip band and the border.
			If SettingsBS.strApplyColorImage.Substring(0, 1) = "1" Then
				Try

					' The client area is split into two halves that get mirrored gradients. For
					' example, a 600-pixel-high client gives bands at y=0 and y=300, each 300
					' high.
					FirstBrushRectangle.Height = FirstBrushRectangle.Height / 2
					If False Then
						GradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(FirstBrushRectangle, GUIColor1, GUIColor2, Drawing2D.LinearGradientMode.BackwardDiagonal)
						e.Graphics.FillRectangle(GradientBrush, FirstBrushRectangle)

						FirstBrushRectangle.Location = New Point(FirstBrushRectangle.Left, FirstBrushRectangle.Height)
						GradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(FirstBrushRectangle, GUIColor2, GUIColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
						e.Graphics.FillRectangle(GradientBrush, FirstBrushRectangle)
					Else
						GradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(FirstBrushRectangle, Color.Transparent, GUIColor2, Drawing2D.LinearGradientMode.BackwardDiagonal)
						e.Graphics.FillRectangle(GradientBrush, FirstBrushRectangle)

						' The rectangle has already been halved, so its Height is also the y
						' offset of the lower half.
						FirstBrushRectangle.Location = New Point(FirstBrushRectangle.Left, FirstBrushRectangle.Height)
						GradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(FirstBrushRectangle, GUIColor2, Color.Transparent, Drawing2D.LinearGradientMode.ForwardDiagonal)
						e.Graphics.FillRectangle(GradientBrush, FirstBrushRectangle)
					End If
				Catch

				End Try
			End If

			Try
				SecondBrushRectangle = Me.ClientRectangle
				' The status band is one pixel narrower and one pixel shorter than the strip. It
				' starts at x=1, three pixels above the strip's top. Example: a 600-high client
				' with a 22-high strip gives a band at (1, 575) that is 21 pixels high.
				SecondBrushRectangle.Size = New Drawing.Size(SecondBrushRectangle.Width - 1, StatusStrip1.Height - 1)
				SecondBrushRectangle.Location = New Point(1, Me.ClientRectangle.Height - StatusStrip1.Height - 3)
				' The brush spans the whole client rectangle, so the band shows only its matching
				' slice of a window-wide gradient.
				GradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, GUIColorHeader2, GUIColorHeader1, Drawing2D.LinearGradientMode.ForwardDiagonal)
				e.Graphics.FillRectangle(GradientBrush, SecondBrushRectangle)

				PaintBorder(Me.ClientRectangle, e.Graphics, Me)
				e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
			Catch

			End Try

		Catch

		End Try

		' Clean-up runs in its own Try so that a brush which was never created cannot raise an
		' error out of the paint handler.
		Try
			FirstBrushRectangle = Nothing
			SecondBrushRectangle = Nothing
			If Not GradientBrushPath Is Nothing Then GradientBrushPath.Dispose()
			GradientBrush.Dispose()
		Catch

		End Try

	End Sub

	Private Sub Timer_BLFResize_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_BLFResize.Tick
	End Sub

	#End Region

	#Region "FORM LOAD"

	Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim intVar As Integer
		intVar = intVar
		' The rest of the start-up (Initiate_MainForm) runs once the window is up.
		StartupForm_timer.Start()
	End Sub

	#End Region

#Region "Infowindow DATA"

	''' <summary>
	''' Pairs an info type code ("0" to "7") with either a four-character date/time code or free
	''' text, as returned by Info_GetPredefinedInfoValues.
	''' </summary>
	Structure strucInfoPredefined
		Dim strInfoTyp As String
		Dim strDateTime_or_Text As String
	End Structure

	''' <summary>
	''' Sets up the picker for a format code: "0" and "2" make it a short date picker, "1" makes it
	''' an HH:mm time spinner. Any other code leaves the layout unchanged.
	''' </summary>
	Public Sub Info_SetDateTimeBox(ByVal strDateTimeFormat As String, Optional ByVal strValue_4chars As String = "")
		Try
			Select Case strDateTimeFormat
				Case "0", "2"
					Info_DateTimePicker1.Width = 200
					Info_DateTimePicker1.ShowUpDown = False
					Info_DateTimePicker1.Format = DateTimePickerFormat.Short
					Info_lblDateTime.Text = "Date:"
				Case "1"
					Info_DateTimePicker1.Width = 70
					Info_DateTimePicker1.ShowUpDown = True
					Info_DateTimePicker1.CustomFormat = "HH:mm"
					Info_DateTimePicker1.Format = DateTimePickerFormat.Custom
					Info_lblDateTime.Text = "Time:"
			End Select
		Catch ex As Exception

		End Try

		Try
			' Only a four-character value is loaded into the picker. Any other length keeps the
			' picker's current value, and a value that can't be converted is dropped by the Catch.
			If strValue_4chars.Length = 4 Then
				Select Case strDateTimeFormat
					Case "0"
						' Format "0" reads month then day, in the current year. For example,
						' "1224" gives December 24.
						Info_DateTimePicker1.Value = DateSerial(Today.Year, CInt(Val(Strings.Left(strValue_4chars, 2))), CInt(Val(Strings.Right(strValue_4chars, 2))))
					Case "1"
						Info_DateTimePicker1.Value = CDate(CStr(Today.Date) & " " & CStr(TimeSerial(CInt(Val(Strings.Left(strValue_4chars, 2))), CInt(Val(Strings.Right(strValue_4chars, 2))), 0)))
					Case "2"
						' Format "2" reads day then month. For example, "2412" also gives December
						' 24.
						Info_DateTimePicker1.Value = DateSerial(Today.Year, CInt(Val(Strings.Right(strValue_4chars, 2))), CInt(Val(Strings.Left(strValue_4chars, 2))))
				End Select
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Turns a four-character code into display text. For example, "2412" with format "2" gives
	''' "24." followed by the month's full name; "1224" with "0" gives the month name, a comma and
	''' "24"; "0930" with "1" gives "09:30". An unknown format, or a code shorter than four
	''' characters, gives "".
	''' </summary>
	Public Function Info_GetDateTimeFormatted(ByVal strDateTimeFormat As String, ByVal strValue_4chars As String) As String
		Dim strResult As String = ""
		Try
			Select Case strDateTimeFormat
				Case "2"
					strResult = strValue_4chars.Substring(0, 2) & "." & MonthName(CInt(Val(strValue_4chars.Substring(2, 2))), False)
				Case "0"
					strResult = MonthName(CInt(Val(strValue_4chars.Substring(0, 2))), False) & ", " & strValue_4chars.Substring(2, 2)
				Case "1"
					strResult = strValue_4chars.Substring(0, 2) & ":" & strValue_4chars.Substring(2, 2)
			End Select
		Catch ex As Exception

		End Try
		Return strResult
	End Function

	''' <summary>
	''' Shows the info window for gInfoPhoneData and creates the form on first use. The feature
	''' panel is moved into it and the tabs are rebuilt on each call. When both coordinates are -1,
	''' the window opens at the last mouse click in the buddy view.
	''' </summary>
	Public Sub InfoWindowOpen(Optional ByVal wleft As Integer = -1, Optional ByVal wtop As Integer = -1, Optional ByVal allow As Boolean = False)
		Dim DeviceNotInServer As Boolean = False

		' An entry with no server is treated as being on the locally configured server, written in
		' upper case.
		If gInfoPhoneData.Server.Length < 1 Then gInfoPhoneData.Server = UCase(SettingsBS.servernamevar)
		If InfoWindow Is Nothing Then InfoWindow = New InfoForm
		InfoBS_EditShow(True)
		MainWindow.FeatureInfoPanel.Parent = InfoWindow
		InfoWindow.Text = Books.UniqueStringTo(gInfoPhoneData)
		If wleft = -1 And wtop = -1 Then
			InfoWindow.Location = Buddies.LastMouseClickPosition
		Else
			InfoWindow.Location = New Point(wleft, wtop)
		End If
		FeatureInfoPanel.Visible = True
		' This sets the window topmost according to foregroundvar. It is then set topmost again at
		' the end, whatever foregroundvar held.
		InfoWindow.TopMost = SettingsBS.foregroundvar <> 0
		InfoWindow.SmoothVisibility.ChangeVisibilty(InfoWindow, modGUI.clsSmoothVisibility.enumVisibility.Visible, modGUI.clsSmoothVisibility.enumHiddenMode.DoNothing)
		FeatureEditButtonEdit.Visible = SettingsBS.forwardallowedvar

		' If the device check throws, DeviceNotInServer stays False and the BS tab is still shown.
		Try
			Select Case SettingsBS.strPBX
				Case "BP"
					If Not DoesDevicesExistInServer(gInfoPhoneData.Number, gInfoPhoneData.Server) Then DeviceNotInServer = True
				Case Else
					If Not DoesDevicesExistInServer(gInfoPhoneData.Number, gInfoPhoneData.Server) Then
					End If
			End Select
		Catch ex As Exception

		End Try

		FeatureEditButtonSaveClose.Visible = False
		FeatureEditButtonEdit.Tag = False
		' With allow set, the Edit button is hidden and its Tag is set to True. Otherwise Tag is
		' False and the button's visibility follows forwardallowedvar.
		If allow Then
			FeatureEditButtonEdit.Visible = False
			FeatureEditButtonEdit.Tag = True
		End If

		Info_SetBackgroundImage(False)
		InfoBS_TabControl.Controls.Clear()
		' For PBX "BP", the presence tab is always added and the BS tab only when the device
		' exists on the server. For other PBX types, only the BS tab is shown.
		If SettingsBS.strPBX = "BP" Then
			If Not DeviceNotInServer Then InfoBS_TabControl.Controls.Add(BSInfoTab)
			InfoBS_TabControl.Controls.Add(PresenceInfoTab)
		Else
			InfoBS_TabControl.Controls.Add(BSInfoTab)
		End If

		InfoWindow.BringToFront()
		InfoWindow.TopMost = True
	End Sub

	''' <summary>
	''' Reads the checked predefined option. Options 1 to 7 give type "1" to "7" and slot 0 to 6;
	''' option 8 gives type "0", slot 7 and the free text. When several options are checked, the
	''' last one wins. When none is checked, the result is type "0" with slot 0's date/time.
	''' </summary>
	Public Function Info_GetPredefinedInfoValues() As strucInfoPredefined
		Dim InfoValues As strucInfoPredefined
		InfoValues.strDateTime_or_Text = ""
		InfoValues.strInfoTyp = "0"
		Dim intIndex As Integer
		Dim strDateTime As String
		Dim strFormat As String

		If Info_radPredef1.Checked Then
			InfoValues.strInfoTyp = "1"
			intIndex = 0
		End If
		If Info_radPredef2.Checked Then
			InfoValues.strInfoTyp = "2"
			intIndex = 1
		End If
		If Info_radPredef3.Checked Then
			InfoValues.strInfoTyp = "3"
			intIndex = 2
		End If
		If Info_radPredef4.Checked Then
			InfoValues.strInfoTyp = "4"
			intIndex = 3
		End If
		If Info_radPredef5.Checked Then
			InfoValues.strInfoTyp = "5"
			intIndex = 4
		End If
		If Info_radPredef6.Checked Then
			InfoValues.strInfoTyp = "6"
			intIndex = 5
		End If
		If Info_radPredef7.Checked Then
			InfoValues.strInfoTyp = "7"
			intIndex = 6
		End If
		If Info_radPredef8.Checked Then
			InfoValues.strInfoTyp = "0"
			intIndex = 7
		End If

		' Each slot has its own format in strFixedInfoFormat. The string built here is the same
		' four-character code that Info_SetDateTimeBox reads back. For example, December 5 gives
		' "1205" under "0" and "0512" under "2", and 14:07 gives "1407" under "1". Unknown formats
		' fall back to month-day.
		strFormat = SettingsBS.strFixedInfoFormat(intIndex)
		Select Case strFormat
			Case "0"
				strDateTime = Info_DateTimePicker1.Value.Month.ToString.PadLeft(2, "0"c) & Info_DateTimePicker1.Value.Day.ToString.PadLeft(2, "0"c)
			Case "2"
				strDateTime = Info_DateTimePicker1.Value.Day.ToString.PadLeft(2, "0"c) & Info_DateTimePicker1.Value.Month.ToString.PadLeft(2, "0"c)
			Case "1"
				strDateTime = Info_DateTimePicker1.Value.Hour.ToString.PadLeft(2, "0"c) & Info_DateTimePicker1.Value.Minute.ToString.PadLeft(2, "0"c)
			Case Else
				strDateTime = Info_DateTimePicker1.Value.Month.ToString.PadLeft(2, "0"c) & Info_DateTimePicker1.Value.Day.ToString.PadLeft(2, "0"c)
		End Select

		If intIndex = 7 Then
			InfoValues.strDateTime_or_Text = Info_FreeMessage.Text
		Else
			InfoValues.strDateTime_or_Text = strDateTime
		End If
		Return InfoValues
	End Function

#End Region

#Region "Mainform Initialization"

	''' <summary>
	''' This Elapsed event comes from a System.Timers timer, so it fires off the UI thread. The
	''' timer is stopped first so start-up runs only once, and BeginInvoke queues the start-up
	''' delegate onto the form's thread without waiting for it.
	''' </summary>
	Private Sub StartupForm_timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles StartupForm_timer.Elapsed
		StartupForm_timer.Stop()
		StartupForm_timer.Enabled = False
		Me.BeginInvoke(objInitiate_FormMain_Delegate)
	End Sub

	''' <summary>
	''' Each step is logged before it runs, so the log's last "Start-up:" line shows the step that
	''' was reached.
	''' </summary>
	Public Sub Initiate_MainForm()
		BuddyWindow.DoNotResizeCells = False
		Journal_GridCreate()
		log_add("INTERN", "Start-up: load_MainWindow")
		load_MainWindow()
		log_add("INTERN", "Start-up: clsGeneral.OS_Version")
		clsGeneral.OS_Version()
		log_add("INTERN", "Start-up: Start_ReadFemaleNames")
		Start_ReadFemaleNames()
		log_add("INTERN", "Start-up: Start_VideoMirror")
		Start_VideoMirror()
		log_add("INTERN", "Start-up: Journal_Filter_SetSelection")
		Journal_Filter_SetSelection()
		log_add("INTERN", "Start-up: read_journal")
		read_journal()
		' The server requests below (journal, server books) go through the BS server connection.
		If SettingsBS.BSServerNamevar.Trim.Length > 0 And SettingsBS.devicevar.Length > 0 Then oTCPConnection.StartUpServer()
		log_add("INTERN", "Start-up: Start_JournalServerRequest")
		Start_JournalServerRequest()

		' gDevice takes the configured device, its server computer and the shared Communications
		' collection.
		Try
			gDevice.Device = SettingsBS.devicevar
			gDevice.TSAPIComputer = SettingsBS.servernamevar
			gDevice.Communications = Communications
		Catch ex As Exception

		End Try

		' gBuddy describes the user's own device as an internal phonebook entry, with the server
		' name in upper case.
		gBuddy.PhonebookData = New AllPhoneBooks.strucPhonebookData
		gBuddy.PhonebookData.Attribute = AllPhoneBooks.enumAttribute.Intern
		gBuddy.PhonebookData.Number = SettingsBS.devicevar
		gBuddy.PhonebookData.Server = SettingsBS.servernamevar.ToUpper()

		log_add("INTERN", "Start-up: Journal_ColumnOrderApply")
		Journal_ColumnOrderApply()
		log_add("INTERN", "Start-up: Start_LoadAllPhonebooks")
		Start_LoadAllPhonebooks()
		' The central and BMS server phonebooks are requested only when such a book type is
		' available, which is checked after Start_LoadAllPhonebooks has run.
		If Books.isBookTypeAvailable(AllPhoneBooks.enumDataSource.BSServerCentral) Then Start_PhonebookServerRequest_Central()
		If Books.isBookTypeAvailable(AllPhoneBooks.enumDataSource.BSServerBMS) Then Start_PhonebookServerRequest_Intern()
		log_add("INTERN", "Start-up: Start_Hotkeys")
		Start_Hotkeys()
		log_add("INTERN", "Start-up: Start_DDE")
		Start_DDE()
		log_add("INTERN", "Start-up: Color_Set")
		Color_Set(SettingsBS.intColorType, SettingsBS.strBackgroundImageFile, SettingsBS.intLayout, SettingsBS.strApplyColorImage)
		log_add("INTERN", "Start-up: Start_BuddyLoadIconsAndColors")
		Start_BuddyLoadIconsAndColors()
		log_add("INTERN", "Start-up: Initiate_BuddyField")
		Initiate_BuddyField()
		log_add("INTERN", "Start-up: Initiate_BuddyListDataFromPhonebook")
		Initiate_BuddyListDataFromPhonebook()
		log_add("INTERN", "Start-up: Buddy_SetIconsAndPictureVisibilityAll")
		Buddy_SetIconsAndPictureVisibilityAll()
		log_add("INTERN", "Start-up: Start_GUISplitterbars")
		Start_GUISplitterbars()
		log_add("INTERN", "Start-up: Start_GUIGetSizeAndPositionOfWindows")
		Start_GUIGetSizeAndPositionOfWindows()
		' Painting is enabled only after the splitters and window sizes have been applied.
		DonNotExecutePainEvent = False
		log_add("INTERN", "Start-up: Start_OutlookCalendarTimer")
		Start_OutlookCalendarTimer()
		log_add("INTERN", "Start-up: Start_OtherParameters")
		Start_OtherParameters()
		log_add("INTERN", "Start-up: Start_EnterDeviceAndComputer")
		Start_EnterDeviceAndComputer()
		log_add("INTERN", "Start-up: Start_Jabra")
		Start_Jabra()
		BuddyWindow.DoNotResizeCells = False
		ToolStripContainerM1.Visible = False
		log_add("INTERN", "Start-up: Select_MainPanel(COMMUNICATION)")
		Select_MainPanel("COMMUNICATION")

		Try
			PhoneNewCombo.ResumeLayout()
			PhoneNewCombo.Text = ""
			' Index 0 of PhoneNewCombo is the mode in which Enter in the To field resolves entries
			' before dialing (see the KeyPress handler).
			PhoneNewCombo.SelectedIndex = 0
		Catch ex As Exception

		End Try

		Try
			If Not PropertiesWindow Is Nothing Then
				PropertiesWindow.BringToFront()
			Else
				MainWindow.BringToFront()
			End If
		Catch ex As Exception

		End Try

		' A failure in the asynchronous phonebook load is absorbed, so gStartupInProgress is still
		' cleared below.
		Try
			Start_LoadAsychPhonebooks()
		Catch ex As Exception

		End Try

		gStartupInProgress = False
		log_add("INTERN", "Start-up: Initiate_MainForm done")
	End Sub

#End Region

#Region "Timers"

	''' <summary>
	''' Refreshes the duration label of each communication whose label is visible, as H:MM:SS. For
	''' example, 1 hour 2 minutes 5 seconds shows as "1:02:05", because only minutes and seconds are
	''' padded. An exception ends the pass for that tick.
	''' </summary>
	Private Sub Date_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Date_Timer.Tick
		Dim Communication As AllCommunications.clsCommunication
		Dim CallDuration As TimeSpan

		Try
			For Each Communication In Communications.colCommunications
				If Communication.Duration.Visible Then
					CallDuration = DateTime.Now.Subtract(Communication.StartTime).TimeOfDay
					Communication.Duration.Text = CallDuration.Hours.ToString & ":" & CallDuration.Minutes.ToString.PadLeft(2, "0"c) & ":" & CallDuration.Seconds.ToString.PadLeft(2, "0"c)
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	Private Sub Buddy_Resize_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buddy_Resize_timer.Tick
	End Sub

#End Region

#Region "Phone To Field"

	''' <summary>
	''' The double-clicked selection, usually a word, is searched for with a Contains match across
	''' the phonebooks, and the phonebook panel is then shown. sender is used late-bound here.
	''' </summary>
	Private Sub PhoneRichtTextTo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneRichtTextTo.DoubleClick
		If sender.SelectedText.Length > 0 Then
			Books._Search(CStr(sender.SelectedText), False, False, AllPhoneBooks.enumAnalysis.Contains, Nothing, "", False)
			Select_MainPanel("PHONEBOOK")
		End If
	End Sub

	''' <summary>
	''' Accepts a TreeNode array from a tree drag and uses only its first node. A top-level node
	''' (Level 0) adds the phonebook data of every child buddy; a deeper node adds just its own
	''' buddy.
	''' </summary>
	Private Sub PhoneRichtTextTo_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PhoneRichtTextTo.DragDrop
		Dim Phonebook As AllPhoneBooks.strucPhonebook
		Dim Buddy As AllBuddies.strucBuddy
		Dim Nodes(0) As TreeNode
		Dim DraggedNode As TreeNode
		Dim ChildNode As TreeNode

		If e.Data.GetDataPresent(Nodes.GetType()) Then
			Nodes = CType(e.Data.GetData(Nodes.GetType()), TreeNode())
			DraggedNode = Nodes(0)
			If DraggedNode.Level < 1 Then
				Phonebook = New AllPhoneBooks.strucPhonebook
				For Each ChildNode In DraggedNode.Nodes
					Buddy = CType(ChildNode.Tag, AllBuddies.strucBuddy)
					Phonebook.Data.Add(Buddy.PhonebookData)
				Next
				PhoneRichTextTo_SetData(Phonebook, Nothing, True)
			Else
				Buddy = CType(DraggedNode.Tag, AllBuddies.strucBuddy)
				PhoneRichTextTo_SetData(Nothing, Buddy.PhonebookData, True)
			End If
		End If
	End Sub

	''' <summary>
	''' The Copy effect is set only when a TreeNode array is offered. Any other data keeps the
	''' default effect, so the drop is refused and DragDrop is not raised.
	''' </summary>
	Private Sub PhoneRichtTextTo_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PhoneRichtTextTo.DragEnter
		Dim Nodes(0) As TreeNode
		Try
			If e.Data.GetDataPresent(Nodes.GetType()) Then
				Nodes = CType(e.Data.GetData(Nodes.GetType()), TreeNode())
				e.Effect = DragDropEffects.Copy
			End If
		Catch ex As Exception

		End Try
	End Sub

	Private Sub PhoneRichtTextTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PhoneRichtTextTo.KeyPress
		Dim DialNow As Boolean = False
		Try
			Dim intIndex As Integer
			' Typing ";" resolves the entry at once, and the semicolon itself is dropped from the
			' text.
			If e.KeyChar = ";" Then
				Phonebook_resolve_timer_Tick(Nothing, Nothing)
				e.KeyChar = Chr(0)
			End If
			If e.KeyChar = Chr(13) Then
				If False Then
					If PhoneRichtTextTo.Text.Trim.Substring(PhoneRichtTextTo.Text.Trim.Length - 1, 1) = ";" Then
						Phonebook_resolve_timer_Tick(Nothing, Nothing)
						If PhoneNewCombo.SelectedIndex = 0 Then PhoneControlToolStrip_Up.PerformClick()
						e.KeyChar = Chr(0)
					Else
						Phonebook_resolve_timer_Tick(Nothing, Nothing)
					End If
				Else
					' In mode 0, Enter first resolves the text. Other modes press the dial button
					' straight away, without resolving.
					intIndex = PhoneNewCombo.SelectedIndex
					If intIndex = 0 Then
						' With empty text this Substring throws, and the Catch then ignores the
						' key. A trailing ";" means the entry was already closed: Enter resolves,
						' dials only when the text holds exactly one ";" (a single recipient), and
						' is then discarded.
						If PhoneRichtTextTo.Text.Trim.Substring(PhoneRichtTextTo.Text.Trim.Length - 1, 1) = ";" Then
							Phonebook_resolve_timer_Tick(Nothing, Nothing)
							If clsGeneral.CountDelimiter(PhoneRichtTextTo.Text, ";") = 1 Then DialNow = True
							e.KeyChar = Chr(0)
						Else
							Phonebook_resolve_timer_Tick(Nothing, Nothing)
							' Without a trailing ";", Enter dials only when DialAfterEnter is on
							' and the resolved text holds exactly one ";".
							If SettingsBS.DialAfterEnter AndAlso clsGeneral.CountDelimiter(PhoneRichtTextTo.Text, ";") = 1 Then DialNow = True
						End If
						If DialNow Then PerformItemClick(PhoneControlToolStrip_Up)
					Else
						PerformItemClick(PhoneControlToolStrip_Up)
					End If
				End If
			End If
		Catch ex As Exception

		End Try
	End Sub

#End Region

End Class
