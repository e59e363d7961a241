' Lets the user edit three tone setting strings (ringback, busy and ringing) through one shared
' four-row grid, an enable check box and an audio device combo. Edits go into three interim
' strings, which are seeded from SettingsBS on load. Switching the tone combo first writes the
' grid back into the string of the tone last shown, then loads the newly chosen one. OK saves the
' shown tone, copies the interim strings into SettingsBS and has the shared goTones object parse
' them. Cancel only closes, dropping the interim edits, and Test and Default work on the interim
' strings alone.
Option Strict On
Option Explicit On

Public Class PropertiesTonesForm

    ''' <summary>
    ''' Working copies of the three tone strings, changed only by this form until OK copies them
    ''' into SettingsBS; tone combo indexes 0, 1 and 2 map to these three in this order.
    ''' </summary>
    Private interimToneRingback As String = ""
    Private interimToneBusy As String = ""
    Private interimToneRinging As String = ""

    Private Sub PropertiesTonesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' goTones is used outside this form and is created here only if nothing has made it
            ' yet, since the combo fill, OK, Test and Default all call into it.
            If goTones Is Nothing Then goTones = New clsTones
        Catch ex As Exception
            log_add("INTERN", "Cannot create goTones: " & ex.Message)
        End Try
        ' LANG
        Try
            ' All captions come from the resource table for the current language; if this fails,
            ' the remaining captions keep their design values and loading goes on.
            Me.Text = arrRes(SettingsBS.resvar, 1245) & "  -  " & arrRes(SettingsBS.resvar, 1330)
            grpTones.Text = arrRes(SettingsBS.resvar, 1330)
            lblAudioDeviceTone.Text = arrRes(SettingsBS.resvar, 337)
            lblAudioOutGeneral.Text = arrRes(SettingsBS.resvar, 337)
            chkTones.Text = arrRes(SettingsBS.resvar, 356)
            cmdCancel.Text = arrRes(SettingsBS.resvar, 31)
            cmdOK.Text = arrRes(SettingsBS.resvar, 30)
            cmdTest.Text = arrRes(SettingsBS.resvar, 260)
            cmdDefault.Text = arrRes(SettingsBS.resvar, 669)
        Catch ex As Exception
        End Try
        ' just in case, fill the interim variables with settings
        interimToneRingback = SettingsBS.ToneRingback
        interimToneBusy = SettingsBS.ToneBusy
        interimToneRinging = SettingsBS.ToneRinging
        ' fill dataGrid
        TonesData_FillGrid()
        ' fill audio device combos
        Try
            ' Both combos get their device list from goTones, but only the text of
            ' cboAudioDeviceTone goes into a tone string.
            goTones.FillAudioDeviceCombo(cboAudioDeviceTone)
            goTones.FillAudioDeviceCombo(cboAudioDevice)
        Catch ex As Exception
        End Try
        ' fill tone selection combo
        Try
            cboTones.Items.Clear()
            cboTones.Items.Add(arrRes(SettingsBS.resvar, 553)) ' ringback
            cboTones.Items.Add(arrRes(SettingsBS.resvar, 552)) ' busy
            cboTones.Items.Add(arrRes(SettingsBS.resvar, 560)) ' ringing
            ' Setting the index raises SelectedIndexChanged, which shows the ringback string in
            ' the grid. That works only because the interim strings and the grid rows are already
            ' in place above. On this first change cboTonesLastIndex is still -1, so nothing is
            ' written back.
            cboTones.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the interim string for a tone combo index: 0 ringback, 1 busy, 2 ringing. Any other
    ''' index, including -1 before the first selection, gives an empty string.
    ''' </summary>
    Public Function GetInterimToneStringByIndex(ByVal index As Integer) As String
        Try
            Select Case index
                Case 0 : Return (interimToneRingback)
                Case 1 : Return (interimToneBusy)
                Case 2 : Return (interimToneRinging)
            End Select
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a fixed grid of five columns and four rows. Column 0 holds read-only row labels, and
    ''' columns 1 to 4 hold integers. Each tone string segment after the flag maps to one numbered
    ''' column, and its four comma values fill rows 0 to 3 from top to bottom.
    ''' </summary>
    Private Sub TonesData_FillGrid()
        ' prepare the data grid where the user should be able to enter the tone data
        Dim cX As DataGridViewColumn
        Dim cR As DataGridViewRow
        ' columns
        Try
            DataGridViewTone.Columns.Clear()
            ' column 0
            cX = New DataGridViewTextBoxColumn
            cX.SortMode = DataGridViewColumnSortMode.NotSortable
            cX.DefaultCellStyle.NullValue = ""
            cX.Width = 130
            cX.HeaderText = ""
            DataGridViewTone.Columns.Add(cX)
            ' column 1
            cX = New DataGridViewTextBoxColumn
            ' With ValueType Integer the grid refuses text it cannot convert and raises DataError
            ' below; NullValue 0 makes a cell with no value show 0.
            cX.DefaultCellStyle.NullValue = 0
            cX.ValueType = GetType(Integer)
            cX.SortMode = DataGridViewColumnSortMode.NotSortable
            cX.Width = 50
            cX.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            cX.HeaderText = arrRes(SettingsBS.resvar, 1331) & " 1"
            DataGridViewTone.Columns.Add(cX)
            ' column 2
            cX = New DataGridViewTextBoxColumn
            cX.DefaultCellStyle.NullValue = 0
            cX.ValueType = GetType(Integer)
            cX.SortMode = DataGridViewColumnSortMode.NotSortable
            cX.Width = 50
            cX.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            cX.HeaderText = arrRes(SettingsBS.resvar, 1331) & " 2"
            DataGridViewTone.Columns.Add(cX)
            ' column 3
            cX = New DataGridViewTextBoxColumn
            cX.DefaultCellStyle.NullValue = 0
            cX.ValueType = GetType(Integer)
            cX.SortMode = DataGridViewColumnSortMode.NotSortable
            cX.Width = 50
            cX.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            cX.HeaderText = arrRes(SettingsBS.resvar, 1331) & " 3"
            DataGridViewTone.Columns.Add(cX)
            ' column 4
            cX = New DataGridViewTextBoxColumn
            cX.DefaultCellStyle.NullValue = 0
            cX.ValueType = GetType(Integer)
            cX.SortMode = DataGridViewColumnSortMode.NotSortable
            cX.Width = 50
            cX.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            cX.HeaderText = arrRes(SettingsBS.resvar, 1331) & " 4"
            DataGridViewTone.Columns.Add(cX)
        Catch ex As Exception
        End Try
        ' rows
        Try
            DataGridViewTone.Rows.Clear()
            DataGridViewTone.Rows.Add(4)
            ' Without a placeholder row for new entries the grid keeps exactly four rows, so the
            ' fixed row indexes 0 to 3 used in the string conversion and in DataError stay valid.
            DataGridViewTone.AllowUserToAddRows = False
            ' row 0
            cR = DataGridViewTone.Rows(0)
            cR.Cells(0).Value = arrRes(SettingsBS.resvar, 1332)
            cR.Cells(0).ReadOnly = True
            cR.Cells(0).Style.Font = MyFonts.FontSmallBold
            cR.Cells(1).Value = 0
            cR.Cells(2).Value = 0
            cR.Cells(3).Value = 0
            cR.Cells(4).Value = 0
            ' row 1
            cR = DataGridViewTone.Rows(1)
            ' Every space in the label text gets the number inserted, not only the first, so rows
            ' 1 and 2 share one resource and are told apart by 1 and 2.
            cR.Cells(0).Value = arrRes(SettingsBS.resvar, 1333).Replace(" ", " 1 ") ' default || replace for ring and busy
            cR.Cells(0).ReadOnly = True
            cR.Cells(0).Style.Font = MyFonts.FontSmallBold
            cR.Cells(1).Value = 0
            cR.Cells(2).Value = 0
            cR.Cells(3).Value = 0
            cR.Cells(4).Value = 0
            ' row 2
            cR = DataGridViewTone.Rows(2)
            cR.Cells(0).Value = arrRes(SettingsBS.resvar, 1333).Replace(" ", " 2 ") ' default || replace for ring and busy
            cR.Cells(0).ReadOnly = True
            cR.Cells(0).Style.Font = MyFonts.FontSmallBold
            cR.Cells(1).Value = 0
            cR.Cells(2).Value = 0
            cR.Cells(3).Value = 0
            cR.Cells(4).Value = 0
            ' row 3
            cR = DataGridViewTone.Rows(3)
            cR.Cells(0).Value = arrRes(SettingsBS.resvar, 1334) ' default || replace for ring and busy
            cR.Cells(0).ReadOnly = True
            cR.Cells(0).Style.Font = MyFonts.FontSmallBold
            ' Row 3 starts at -10, the same value DataError puts back when a cell in this row gets
            ' text it cannot convert.
            cR.Cells(1).Value = -10
            cR.Cells(2).Value = -10
            cR.Cells(3).Value = -10
            cR.Cells(4).Value = -10
        Catch ex As Exception
            log_add("INTERN", "Cannot fill tones datagrid: " & ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing without touching SettingsBS or goTones discards every interim edit, including
        ' unsaved changes in the grid now shown.
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The grid holds the shown tone's latest edits, which are not yet in its interim string,
        ' so they are written back first or they would be lost. goTones then parses each settings
        ' string into the tone objects it keeps.
        ToneData_GridToString(CType(cboTonesLastIndex, clsTones.enumToneTyp))
        SettingsBS.ToneRingback = interimToneRingback
        SettingsBS.ToneBusy = interimToneBusy
        SettingsBS.ToneRinging = interimToneRinging
        goTones.ToneRingback = goTones.ToneData_StringToVariable(SettingsBS.ToneRingback)
        goTones.ToneBusy = goTones.ToneData_StringToVariable(SettingsBS.ToneBusy)
        goTones.ToneRinging = goTones.ToneData_StringToVariable(SettingsBS.ToneRinging)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Index of the tone whose data the grid currently shows. It is -1 until the first selection,
    ''' and ToneData_GridToString treats that as nothing to save.
    ''' </summary>
    Private cboTonesLastIndex As Integer = -1
    Private Sub cboTones_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTones.SelectedIndexChanged
        ' Order matters: the grid still holds the old tone's values here, so they are saved under
        ' the last index before the new tone overwrites the grid, and only then does the last
        ' index move on.
        ToneData_GridToString(CType(cboTonesLastIndex, clsTones.enumToneTyp))
        ToneData_StringToGrid(CType(cboTones.SelectedIndex, clsTones.enumToneTyp))
        cboTonesLastIndex = cboTones.SelectedIndex
    End Sub

    ''' <summary>
    ''' Loads one interim string into the check box, the four value columns and the tone audio
    ''' combo. Each part has its own Try, so a short or malformed string fills what it can and
    ''' leaves the rest of the grid as it was.
    ''' </summary>
    Public Sub ToneData_StringToGrid(ByVal ToneTyp As clsTones.enumToneTyp)
        ' fill the grid with the data of the selected tone (supports gui language)
        Dim strTone As String = ""
        Dim tmp() As String
        Dim tmp2() As String
        Try
            If ToneTyp < 0 Then Exit Sub
            Select Case CInt(ToneTyp)
                Case 0 : strTone = interimToneRingback
                Case 1 : strTone = interimToneBusy
                Case 2 : strTone = interimToneRinging
            End Select
            ' honour the tone settings string save the showing of the tones settings to be used
            ' by outgoing calls setSolvoLioLine
            ' valid, volume, freq1 (in Hz), ramp(ms), repeat, squelch||,||freq2 (in Hz), ramp(ms),||freq3 (in Hz), ramp(ms), repeat,||
            ' default strings for ringback and busy (can be used only with all values the same throughout)
            ' ringback  1||425,2000,3000,200                             ||425,200                                        ||425,200                                           ||425,200
            ' busy      1||425,500,500,10                               ||425,250,250,10                                 ||425,250,250,10                                    ||425,250,250,10
            ' ringing   1||R425,-10,0,200                                ||R425,-60,0,200                                 ||-10,0,0,0                                         ||-10,0,0,0
            tmp = Split(strTone, "||")
            Try
                ' Only the exact text "1" checks the box; anything else, "0" included, clears it.
                chkTones.Checked = (tmp(0) = "1")
            Catch : End Try
            Try
                tmp2 = Split(tmp(1), ",")
                ' Val reads the leading number of the text and gives 0 when there is none, so a
                ' value that is not numeric shows as 0 instead of stopping the load.
                DataGridViewTone.Rows(0).Cells(1).Value = Val(tmp2(0))
                DataGridViewTone.Rows(1).Cells(1).Value = Val(tmp2(1))
                DataGridViewTone.Rows(2).Cells(1).Value = Val(tmp2(2))
                DataGridViewTone.Rows(3).Cells(1).Value = Val(tmp2(3))
            Catch : End Try
            Try
                tmp2 = Split(tmp(2), ",")
                DataGridViewTone.Rows(0).Cells(2).Value = Val(tmp2(0))
                DataGridViewTone.Rows(1).Cells(2).Value = Val(tmp2(1))
                DataGridViewTone.Rows(2).Cells(2).Value = Val(tmp2(2))
                DataGridViewTone.Rows(3).Cells(2).Value = Val(tmp2(3))
            Catch : End Try
            Try
                tmp2 = Split(tmp(3), ",")
                DataGridViewTone.Rows(0).Cells(3).Value = Val(tmp2(0))
                DataGridViewTone.Rows(1).Cells(3).Value = Val(tmp2(1))
                DataGridViewTone.Rows(2).Cells(3).Value = Val(tmp2(2))
                DataGridViewTone.Rows(3).Cells(3).Value = Val(tmp2(3))
            Catch : End Try
            Try
                tmp2 = Split(tmp(4), ",")
                DataGridViewTone.Rows(0).Cells(4).Value = Val(tmp2(0))
                DataGridViewTone.Rows(1).Cells(4).Value = Val(tmp2(1))
                DataGridViewTone.Rows(2).Cells(4).Value = Val(tmp2(2))
                DataGridViewTone.Rows(3).Cells(4).Value = Val(tmp2(3))
            Catch : End Try
            Try
                ' The sixth segment is the device name; goTones selects the matching entry in the
                ' tone device combo.
                goTones.SelectAudioDeviceCombo(cboAudioDeviceTone, tmp(5))
            Catch : End Try
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Writes the grid back into the interim string of the given tone, in the layout
    ''' ToneData_StringToGrid reads: the flag, then each value column as four comma-separated rows,
    ''' then the trimmed device name, all joined by ||. For example, a checked box with 425, 2000,
    ''' 3000 and 200 in column 1 starts "1||425,2000,3000,200||". A negative type, as before the
    ''' first selection, saves nothing.
    ''' </summary>
    Public Sub ToneData_GridToString(ByVal ToneTyp As clsTones.enumToneTyp)
        Dim strTone As String = ""
        Dim strResult As New System.Text.StringBuilder
        If ToneTyp < 0 Then Exit Sub
        ' honour the tone settings string save the showing of the tones settings to be used
        ' by outgoing calls setSolvoLioLine
        Try
            If chkTones.Checked Then strResult.Append("1") Else strResult.Append("0")
            strResult.Append("||")
            strResult.Append(DataGridViewTone.Rows(0).Cells(1).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(1).Cells(1).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(2).Cells(1).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(3).Cells(1).Value.ToString)
            strResult.Append("||")
            strResult.Append(DataGridViewTone.Rows(0).Cells(2).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(1).Cells(2).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(2).Cells(2).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(3).Cells(2).Value.ToString)
            strResult.Append("||")
            strResult.Append(DataGridViewTone.Rows(0).Cells(3).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(1).Cells(3).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(2).Cells(3).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(3).Cells(3).Value.ToString)
            strResult.Append("||")
            strResult.Append(DataGridViewTone.Rows(0).Cells(4).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(1).Cells(4).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(2).Cells(4).Value.ToString) : strResult.Append(",")
            strResult.Append(DataGridViewTone.Rows(3).Cells(4).Value.ToString)
            strResult.Append("||")
            strResult.Append(cboAudioDeviceTone.Text.Trim())
        Catch : End Try
        Try
            ' The tone type picks which interim string gets the result; a type outside 0 to 2
            ' matches no case and leaves all three unchanged.
            Select Case CInt(ToneTyp)
                Case 0 : interimToneRingback = strResult.ToString
                Case 1 : interimToneBusy = strResult.ToString
                Case 2 : interimToneRinging = strResult.ToString
            End Select
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Plays the tone as currently edited. The grid is saved to its interim string, and that string
    ''' is parsed and played without changing SettingsBS.
    ''' </summary>
    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Dim cT As clsTones.clsTone
        ToneData_GridToString(CType(cboTonesLastIndex, clsTones.enumToneTyp))
        cT = goTones.ToneData_StringToVariable(GetInterimToneStringByIndex(cboTonesLastIndex))
        goTones.PlayTone(cT, False)
    End Sub

    Private Sub DataGridViewTone_CellErrorTextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewTone.CellErrorTextChanged
        MsgBox("error")
    End Sub

    ''' <summary>
    ''' Raised when a cell cannot take the entered text as an Integer. The message shows the row
    ''' label and the range for that row, and the cell is reset to its starting value: 0 for rows 0
    ''' to 2 and -10 for row 3. The ranges are only shown to the user; an integer outside them
    ''' converts normally and does not reach this handler.
    ''' </summary>
    Private Sub DataGridViewTone_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridViewTone.DataError
        Try
            e.Cancel = True
            Select Case e.RowIndex
                Case 0
                    MsgBox(DataGridViewTone.Rows(e.RowIndex).Cells(0).Value.ToString & ": 0 - 10000")
                    DataGridViewTone.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
                Case 1, 2
                    MsgBox(DataGridViewTone.Rows(e.RowIndex).Cells(0).Value.ToString & ": 0 - 20000")
                    DataGridViewTone.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
                Case 3
                    MsgBox(DataGridViewTone.Rows(e.RowIndex).Cells(0).Value.ToString & ": -60 to 10")
                    DataGridViewTone.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = -10
            End Select
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Replaces all three interim strings with the defaults goTones gives for the configured
    ''' country code, then redraws the grid for the selected tone. Unsaved grid edits are
    ''' overwritten too, and nothing reaches SettingsBS until OK.
    ''' </summary>
    Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        Dim d As clsTones.strucTonesString
        d = goTones.GetTonesString(SettingsBS.strCountryCode)
        interimToneRingback = d.ToneRingback
        interimToneBusy = d.ToneBusy
        interimToneRinging = d.ToneRinging
        ToneData_StringToGrid(CType(cboTones.SelectedIndex, clsTones.enumToneTyp))
    End Sub
End Class
