' Event handlers for the main form's phone panel: a recipient rich text box holding
' semicolon-separated entries, an SMS text box with a segment counter, and dial, hang-up and
' transfer buttons. Clicking in the recipient box selects the entry under the mouse, and a right
' click then looks that selection up in the phone books and opens its edit dialog. Each text
' change restarts a 3-second timer whose tick runs the box's RTF through Books.RichTextAnalyse, so
' entries are resolved only after typing pauses. The dial button resolves the first entry through
' the phone books before sending DIAL, or answers instead when the selected communication is
' alerting.
Imports System.Xml.Serialization
Imports DirectX.Capture
Imports System.Threading
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub PhoneRichtTextTo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PhoneRichtTextTo.MouseDown
        If PhoneRichtTextTo.Text.Length = 0 Then Exit Sub

        Try
            Dim mousepos As New Point(e.X, e.Y)
            Dim auswahlstart As Integer = 0
            Dim auswahlende As Integer = 0
            Dim i As Integer
            Dim strnumber As String

            i = PhoneRichtTextTo.GetCharIndexFromPosition(mousepos)

            ' Scans backward from the clicked character for a semicolon; if none is found the
            ' start stays 0, so the first entry begins at the start of the text.
            For x As Integer = i To 0 Step -1

                If PhoneRichtTextTo.Text.Substring(x, 1) = ";" Then
                    auswahlstart = x + 1
                    Exit For
                End If

            Next

            ' Scans forward for the semicolon that closes the entry.
            For y As Integer = i To PhoneRichtTextTo.Text.Length - 1

                If PhoneRichtTextTo.Text.Substring(y, 1) = ";" Then
                    auswahlende = y
                    Exit For
                End If

            Next

            ' With no closing semicolon the end stays 0 and nothing is selected. E.g. in
            ' "Anna;Bob;", a click on index 6 finds ';' at 4 and 8 and selects "Bob" from 5,
            ' length 3.
            If auswahlende = 0 Then Exit Sub

            strnumber = PhoneRichtTextTo.Text.Substring(auswahlstart, auswahlende - auswahlstart)

            ' MouseUp reads this selection when the button is released.
            PhoneRichtTextTo.SelectionStart = auswahlstart
            PhoneRichtTextTo.SelectionLength = auswahlende - auswahlstart
        Catch
        End Try

    End Sub

    Private Sub PhoneRichtTextTo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PhoneRichtTextTo.MouseUp
        Dim selectionText As String
        Dim myPhonebook As New AllPhoneBooks.strucPhonebook

        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Depends on the selection that MouseDown set just before.
                selectionText = PhoneRichtTextTo.Text.Substring(PhoneRichtTextTo.SelectionStart, PhoneRichtTextTo.SelectionLength).Trim
                Books._Search(selectionText, False, False, AllPhoneBooks.enumAnalysis.NameNumber, myPhonebook, "", False)
                ' The collection is indexed from 1; when the search finds nothing, the exception
                ' from Item(1) is swallowed by the Catch and no dialog opens.
                Dim mydat As AllPhoneBooks.strucPhonebookData = myPhonebook.Data.Item(1)

                Books.OpenEditDialogbyDataGUID(mydat.ID)

                Exit Sub
            End If
        Catch
        End Try
    End Sub

    Private Sub PhoneRichtTextTo_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PhoneRichtTextTo.Resize
        Try
            PhoneNewCombo.Width = 180
        Catch
        End Try
    End Sub

    Private Sub PhoneRichtTextTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneRichtTextTo.TextChanged
        ' Stopping and restarting resets the countdown, so the tick fires 3000 ms after the last
        ' change.
        MainWindow.Phonebook_resolve_timer.Stop()
        MainWindow.Phonebook_resolve_timer.Interval = 3000
        MainWindow.Phonebook_resolve_timer.Enabled = True
        MainWindow.Phonebook_resolve_timer.Start()
        Dim richtbox As New RichTextBox
        ' A cleared box gets a single space in FontBig, black and regular, which drops formatting
        ' left by earlier resolution. Setting Rtf re-enters this handler, but the text then has
        ' length 1, so it stops there.
        If PhoneRichtTextTo.Text.Length = 0 Then
            richtbox.Clear()
            richtbox.ForeColor = Color.Black
            richtbox.Font = MyFonts.FontBig
            With richtbox
                .AppendText(" ")
                .Select()
                .SelectionColor = Color.Black
                Using selFont As New Font(.Font.Name, .Font.Size, FontStyle.Regular)
                    .SelectionFont = selFont
                End Using
            End With

            PhoneRichtTextTo.Rtf = richtbox.Rtf
        End If
        richtbox.Dispose()

    End Sub

    Private Sub PhoneSMSText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneSMSText.Resize
        Try
            ' The border control sits one pixel outside the SMS box on every side and behind it,
            ' so it shows as a frame in GUIColor1.
            PhoneSMSTextBorder.BackColor = GUIColor1
            PhoneSMSTextBorder.Location = PhoneSMSText.Location
            PhoneSMSTextBorder.Size = PhoneSMSText.Size
            PhoneSMSTextBorder.Left -= 1
            PhoneSMSTextBorder.Top -= 1
            PhoneSMSTextBorder.Width += 2
            PhoneSMSTextBorder.Height += 2
            PhoneSMSTextBorder.SendToBack()
        Catch
        End Try

    End Sub

    Private Sub PhoneSMSText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneSMSText.TextChanged
        Dim max As Integer = 140
        Dim text_length As Integer = PhoneSMSText.Text.Length

        If text_length = 0 Then
            PhoneSMSLabel.Text = arrRes(SettingsBS.resvar, 103) & ":"
            Exit Sub
        End If
        ' The SMSDoNotReplyvar text plus 2 characters are counted as part of the message.
        Dim Text_Expres As Integer = text_length + SettingsBS.SMSDoNotReplyvar.Length + 2


        ' Segments of 140 characters, rounded up. E.g. 100 typed plus a 20-character suffix gives
        ' 122: Int(121/140)+1 = 1 SMS, and (140 - 122) Mod 140 = 18 characters left. At 280 the
        ' result is 2 SMS and 0 left.
        Dim Text_sms As Integer = CInt(Int((Text_Expres - 1) / max) + 1)
        Dim Text_rest As Integer = (max - Text_Expres Mod max) Mod max
        PhoneSMSLabel.Text = arrRes(SettingsBS.resvar, 103) & ":    " & Text_sms & ". SMS  " & Text_rest & " " & arrRes(SettingsBS.resvar, 111)
    End Sub


    'this function use the number (RichtextBoxTo) and dial out (most or all time, so the common number)
    Public Sub PhoneControlToolStrip_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Up.Click
        Dim myPhonebook As New AllPhoneBooks.strucPhonebook
        Dim cs As AllPhoneBooks.strucPhonebookData = Nothing
        Dim dialnumber As String = ""

        Dim CmdTextSplitter() As String
        Dim tmp_dialnumber As String
        Dim Pick As AllCommunications.clsCommunication

        Pick = Communications.GetSelected
        If Pick Is Nothing Then Exit Sub
        Try
            Books.SelectWindow.Dispose()
        Catch
        End Try

        ' An incoming alerting call is answered rather than a new number being dialed.
        If Pick.CallData.ConnectionState = AllCommunications.enumConnectionState.Alerting Then
            Phone_Command("ANSWER", Pick, "", "", Nothing)
            Exit Sub
        End If

        ' Only the text before the first semicolon is dialed.
        CmdTextSplitter = PhoneRichtTextTo.Text.Split(";"c)
        tmp_dialnumber = CmdTextSplitter(0).Trim
        If tmp_dialnumber.Length > 0 Then
            Books._Search(tmp_dialnumber, True, False, AllPhoneBooks.enumAnalysis.NameNumber, myPhonebook, "", False)
            ' A single match supplies its number. Otherwise UniqueStringFrom is tried, and failing
            ' that the raw text is dialed with no phone book entry.
            If myPhonebook.Data.Count = 1 Then
                cs = DirectCast(myPhonebook.Data.Item(1), AllPhoneBooks.strucPhonebookData)
                dialnumber = cs.Number
            Else
                cs = Books.UniqueStringFrom(tmp_dialnumber)
                If Not cs Is Nothing AndAlso cs.Number.Length > 0 Then
                    dialnumber = cs.Number
                Else
                    dialnumber = tmp_dialnumber
                    cs = Nothing
                End If
            End If
            Phone_Command("DIAL", Nothing, prepare_number(dialnumber, cs), cs, CommandParameter)
        End If


    End Sub

    Private Sub PhoneControlToolStrip_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Down.Click
        ' Sends CLEAR for the currently selected communication.
        Phone_Command("CLEAR", Communications.GetSelected, "", "", Nothing)
    End Sub

    Private Sub PhoneControlToolStrip_Transfer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneControlToolStrip_Transfer.Click
        Phone_Command("TRANSFER", Communications.GetSelected, "", "", Nothing)
    End Sub

    Private Sub Phonebook_resolve_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_resolve_timer.Tick
        Dim myselection_Start As Integer
        Try
            ' Setting Rtf fires TextChanged, which restarts the timer. The Stop below therefore
            ' has to come after it, so the analysis runs once per pause.
            PhoneRichtTextTo.Rtf = Books.RichTextAnalyse(PhoneRichtTextTo.Rtf, myselection_Start)
            ' Puts the caret at the end so typing continues after the resolved entries.
            PhoneRichtTextTo.SelectionStart = Len(PhoneRichtTextTo.Text)
            MainWindow.Phonebook_resolve_timer.Stop()
        Catch
        End Try
    End Sub
End Class
