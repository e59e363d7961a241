' Serves the property form's events for phonebook sources, web links, settings that switch other
' controls on or off, and the IP phone phonebook. Drop-downs for workbook sheets, database tables
' and ODBC sources rebuild their lists each time they open, and file pickers put a shortened path
' back into the combo. The IP phone upload runs on the UI thread: it logs in, posts one record per
' grid row, logs out, then restores the progress controls and cursor. The progress bar's Tag is
' the one piece of state shared between the upload loop and the bar's click handler, which sets it
' to stop the upload. PasswordStatus is shared with the other handlers of this form, so one
' superuser password entry unlocks all the guarded controls.
Option Explicit On

Imports System.Management
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Net


Imports BackStage_DDEHelper

#If CONFIG <> "basic" Then
Imports Microsoft.Win32
#End If

Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Password Excel etc."

    ''' <summary>
    ''' The sheet list is rebuilt from the file named in Phonebook_cboExcelFileName each time the
    ''' list opens. If reading the file throws, Clear has not run yet, so the old entries stay.
    ''' </summary>
    Private Sub Phonebook_cboExcelSheetName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phonebook_cboExcelSheetName.DropDown
        Try
            ' This local arrRes hides the resource lookup of the same name for the rest of the
            ' method.
            Dim arrRes As ArrayList = modLotusNotes.ExcelGetSheetList(Phonebook_cboExcelFileName.Text)

            Dim strSheet As String
            Phonebook_cboExcelSheetName.Items.Clear()

            For Each strSheet In arrRes
                Phonebook_cboExcelSheetName.Items.Add(strSheet)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works like the sheet drop-down above, but lists the tables of the file in
    ''' Phonebook_cboAccessFileName.
    ''' </summary>
    Private Sub Phonebook_cboAccessTableName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phonebook_cboAccessTableName.DropDown
        Try
            Dim arrRes As ArrayList = modLotusNotes.AccessGetTableList(Phonebook_cboAccessFileName.Text)

            Dim strSheet As String
            Phonebook_cboAccessTableName.Items.Clear()

            For Each strSheet In arrRes
                Phonebook_cboAccessTableName.Items.Add(strSheet)
            Next
        Catch
        End Try
    End Sub

    Private Sub Phonebook_cboAccessFileName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phonebook_cboAccessFileName.DropDown
        Dim OFD As New OpenFileDialog
        Dim Extention As String = "*.mdb"

        Try
            ' The pattern is also the "nothing chosen" marker: if FileName still equals it after
            ' the dialog, the combo text is left alone.
            OFD.FileName = Extention
            OFD.InitialDirectory = appPathData

            OFD.ShowDialog(Me)
            If (OFD.FileName = Extention) Then
                'Cancel button pressed.
            Else
                ' The path is stored relative to appPathData when it lies below that folder.
                Phonebook_cboAccessFileName.Text = clsGeneral.ShortenFileName(OFD.FileName, appPathData)
            End If

        Catch
        End Try

        sender.focus()
        SendKeys.SendWait("{END}")

        ' Switching the style closes the list, in the same way as the other drop-down file
        ' pickers.
        sender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        sender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
    End Sub

#End Region

#Region "Protocols and Presence Information"

    Private Sub Protocol_chkBSControl_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Protocol_chkBSControl.CheckedChanged
        ' Fills the server list again, as FillTSAPI does when the page is first filled.
        ProtocolServerListPopulate()
    End Sub

#End Region

#Region "Color"

    Private Sub Color_picBackground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Color_picBackground.Click
        ' The preview picture opens the same file picker as the combo. That handler ignores its
        ' arguments, so Nothing is enough.
        Color_cboMyImg_DropDown(Nothing, Nothing)
    End Sub

    Private Sub Color_llMoreBackground_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Color_llMoreBackground.LinkClicked
        Try
            Dim url As String = modApplication.SettingsBS.URLUpdate
            ' The background page is derived from the update URL by swapping its tail, for example
            ' ".../Update/Update.xml" becomes ".../BackgroundPictures/Index.html". If the tail is
            ' not present, Replace changes nothing and the update URL itself is opened.
            url = url.Replace("/Update/Update.xml", "/BackgroundPictures/Index.html")
            clsGeneral.ShellExecute(url, False)
        Catch
        End Try
    End Sub

#End Region

#Region "Phonebooks"

#Region "Gigaset IP Phone"

    ''' <summary>
    ''' Uploads the phonebook chosen in IPPhone_cboPhonebook to the phone at IPPhone_txtIPAddress,
    ''' one HTTP POST per row. Every step has its own Try, so a failed login or a failed record does
    ''' not stop the later steps, and cleanup always runs.
    ''' </summary>
    Private Sub IPPhone_cmdSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IPPhone_cmdSend.Click
        Dim phb As AllPhoneBooks.strucPhonebook = Nothing
        Dim phbItem As ListViewItem
        Dim strURL As String
        Dim strNumber As String
        Dim strName As String
        Dim postStream As Stream

        Dim POSTstr As String = ""
        Dim POSTdata() As Byte

        Dim request As HttpWebRequest = Nothing
        Dim requestUse As Net.HttpWebRequest = Nothing
        Dim response As HttpWebResponse = Nothing
        Dim responseUse As Net.HttpWebResponse = Nothing

        Dim dgrow As DataGridViewRow
        Dim myTip As New ToolTip

        Me.Cursor = Cursors.WaitCursor
        Try
            'Set phb to the selected phonebook 
            Try
                ' An empty choice ends the method before any request is sent, and restores the
                ' cursor itself because the cleanup below is skipped.
                If IPPhone_cboPhonebook.Text.Length = 0 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' The match is on display text. If several list items share that text, the last
                ' one wins.
                For Each phbItem In Phonebook_lviewPhonebooks.Items
                    If phbItem.Text = IPPhone_cboPhonebook.Text Then
                        phb = CType(phbItem.Tag, AllPhoneBooks.strucPhonebook)
                    End If
                Next
                ' phb stays Nothing when no item matched, and then nothing is sent.
                If phb Is Nothing Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            Catch
            End Try

            Try
                'Before sending be sure to save the current phonebook
                Phonebook_SaveOpenPhonebookData(PhonebookCurrent)
                Phonebook_SaveListViewToCollection()
                clsGeneral.WaitEvents(100)
            Catch ex As Exception
                modApplication.log_add("INTERN", "Error when saving Phonebooks: " & ex.Message)
            End Try


            '*****************************************************************************************
            '*      LOGIN                                                                            *
            '*****************************************************************************************

            Try
                'The Password needs to be set in cell adress 
                strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/checkpasswd.asp?passw=" & IPPhone_txtPassword.Text & "&subbut=Log+on"
                ' The password goes in the query string of the login URL. With a 500 ms timeout, a
                ' login that fails or is slow is ignored and the records are sent anyway.
                request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)
                request.Method = "POST"
                request.Timeout = 500
                response = CType(request.GetResponse(), HttpWebResponse)

            Catch ex As Exception
                'nothing to do
            End Try

            Thread.Sleep(500)

            '*****************************************************************************************
            '*    GO TO PHONEBOOK MASK                                                               *
            '*****************************************************************************************

            'set Progress bar to 0
            Try
                ' Clearing Tag resets any stop request left from an earlier run. Maximum is the
                ' row count, so Value reaches Maximum on the last row.
                IPPhone_ProgressBar.Tag = Nothing
                IPPhone_ProgressBar.Value = 0
                IPPhone_ProgressBar.Maximum = phb.DataGrid.Rows.Count
                IPPhone_ProgressBar.Visible = True
                IPPhone_lblProgress.Text = ""
                IPPhone_lblProgress.Visible = True
                Try
                    myTip.RemoveAll()
                    myTip.SetToolTip(IPPhone_ProgressBar, modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 860))
                Catch
                End Try
            Catch
            End Try

            '*****************************************************************************************
            '*    SEND DATA                                                                          *
            '*****************************************************************************************

            '************************************************
            'SEND PHONEBOOK DATA
            Dim i As Integer
            Dim pbdata As AllPhoneBooks.strucPhonebookData

            Try
                i = 0
                ' i counts rows from 1. It is used for the label, for the bar value and for the
                ' pause every 50 rows.
                For Each dgrow In phb.DataGrid.Rows
                    i += 1
                    Try
                        ' The stop flag is checked only at the start of each row, so the record
                        ' being sent is finished first. The logout below still runs after a stop.
                        If Not IPPhone_ProgressBar.Tag Is Nothing AndAlso IPPhone_ProgressBar.Tag = "STOP" Then
                            Exit For
                        End If
                        IPPhone_lblProgress.Text = i & " (" & phb.DataGrid.Rows.Count & ")"
                        IPPhone_ProgressBar.Value = i
                    Catch ex As Exception
                    End Try


                    Try
                        ' A row whose Tag is not phonebook data throws here, and the outer row
                        ' Catch skips that row.
                        pbdata = CType(dgrow.Tag, AllPhoneBooks.strucPhonebookData)
                        Select Case pbdata.Attribute
                            ' Only home, business, mobile and fax numbers are normalised by
                            ' prepare_number. Other attributes are sent as stored.
                            Case AllPhoneBooks.enumAttribute.Home, AllPhoneBooks.enumAttribute.Business, AllPhoneBooks.enumAttribute.Mobile, AllPhoneBooks.enumAttribute.Fax
                                strNumber = modApplication.prepare_number(pbdata.Number, Nothing)
                            Case Else
                                strNumber = pbdata.Number
                        End Select
                        strName = pbdata.Name
                        ' Both fields are cut to 24 characters before URL encoding, so the limit
                        ' applies to the raw text. A 30-character name keeps its first 24.
                        If strNumber.Length > 24 Then strNumber = strNumber.Substring(0, 24)
                        If strName.Length > 24 Then strName = strName.Substring(0, 24)
                        strName = clsGeneral.URLEncode(strName, False)

                        ' The body has the form
                        ' Pname=<name>&Pnumber=<number>&Add_phb=Add+to+contacts, with both values
                        ' URL-encoded.
                        POSTstr = "Pname=" & strName & "&Pnumber=" & clsGeneral.URLEncode(strNumber, False) & "&Add_phb=Add+to+contacts"

                        '*****************************************************************************************
                        '*    SEND RECORD VIA POST                                                               *
                        '*****************************************************************************************
                        'Make a Request via a stream
                        Try
                            ' ASCII encoding turns any non-ASCII character that is still in the
                            ' string into "?".
                            POSTdata = System.Text.Encoding.ASCII.GetBytes(POSTstr)
                            strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/addToPhoneBook.asp"
                            request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)
                            request.Timeout = 2000
                            request.ContentType = "application/x-www-form-urlencoded"
                            request.Method = "POST"
                            ' ContentLength must equal the number of bytes written, or the stream
                            ' write fails.
                            request.ContentLength = POSTdata.Length
                            postStream = request.GetRequestStream
                            postStream.Write(POSTdata, 0, POSTdata.Length)
                            ' No response is read for a record. The body is written and the
                            ' request is aborted after the short wait below.
                            postStream.Close()

                        Catch wex As WebException
                            'request may not have been initialized
                            Debug.Print("Webexception 1: " & wex.Status.ToString & "---" & wex.Message)
                            ' After a send error, the loop waits 500 ms and then goes on to the
                            ' next row.
                            System.Threading.Thread.Sleep(500)
                        End Try

                        clsGeneral.WaitEvents(50)
                        'During the thread.sleep the request must not aborted, why ever
                        Try
                            ' If Create failed, request is Nothing here. The resulting
                            ' NullReferenceException is not a WebException, so the row Catch takes
                            ' it and the pause check for that row is skipped.
                            request.Abort()
                            request = Nothing
                        Catch wex As WebException
                            Debug.Print("Webexception 2: " & wex.Status.ToString & "---" & wex.Message)
                            System.Threading.Thread.Sleep(500)
                        End Try
                        Debug.Print(CStr(i))
                        ' Adds a longer pause after rows 50, 100, 150 and so on.
                        If i Mod 50 = 0 Then clsGeneral.WaitEvents(2000)

                    Catch
                    End Try
                Next
            Catch
            End Try

            '*****************************************************************************************
            '*      LOGOUT                                                                           *
            '*****************************************************************************************

            Thread.Sleep(500)
            Try
                ' Logout is attempted whether the loop finished, was stopped or failed.
                strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/logout.asp"
                request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)

                request.Timeout = 1000
                response = CType(request.GetResponse(), HttpWebResponse)
            Catch
                'nothing to do
            End Try

        Catch

        End Try
        Try
            myTip.RemoveAll()
        Catch
        End Try

        ' request is often Nothing after the loop, and response is Nothing if no GET succeeded.
        ' The resulting exceptions are swallowed.
        Try
            request.Abort()
            response.Close()
        Catch
        End Try

        ' The progress controls are hidden in every case once the method gets past the
        ' empty-choice and not-found exits.
        IPPhone_lblProgress.Text = ""
        IPPhone_lblProgress.Visible = False
        IPPhone_ProgressBar.Visible = False

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears the phone's phonebook using the same login and logout sequence as the upload. The
    ''' delete call gets a 5000 ms timeout, and a failure in any step still lets the later steps
    ''' run.
    ''' </summary>
    Private Sub IPPhone_cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IPPhone_cmdClear.Click
        Dim strURL As String
        Dim request As HttpWebRequest = Nothing
        Dim response As HttpWebResponse = Nothing

        Me.Cursor = Cursors.WaitCursor
        Try
            'LOGIN-------------------------------------------

            Try
                'The Password needs to be set in cell adress
                strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/checkpasswd.asp?passw=" & IPPhone_txtPassword.Text & "&subbut=Log+on"
                request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)
                request.Method = "POST"
                request.Timeout = 500
                response = CType(request.GetResponse(), HttpWebResponse)

            Catch ex As Exception
            End Try

            'CLEAR PHONEBOOK-----------------------------------------------

            Thread.Sleep(500)
            Try
                strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/deletephonebookcont.asp"
                request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)
                request.Timeout = 5000
                response = CType(request.GetResponse(), HttpWebResponse)
            Catch
                'nothing to do
            End Try

            'LOGOUT-----------------------------------

            Thread.Sleep(500)
            Try
                strURL = "http://" & IPPhone_txtIPAddress.Text.Trim & "/logout.asp"
                request = CType(System.Net.HttpWebRequest.Create(strURL), HttpWebRequest)
                request.Timeout = 1000
                response = CType(request.GetResponse(), HttpWebResponse)
            Catch
                'nothing to do
            End Try

        Catch

        End Try
        Try
            request.Abort()
            response.Close()
        Catch
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub IPPhone_ProgressBar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IPPhone_ProgressBar.Click
        Try
            ' Sets the flag that the upload loop checks before each row.
            IPPhone_ProgressBar.Tag = "STOP"
        Catch
        End Try
    End Sub

#End Region

#End Region

#Region "Dial"

    Private Sub PowerDialer_radTrunkAccess2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PowerDialer_radTrunkAccess2.CheckedChanged
        ' The trunk access text can only be edited while the second radio button is selected.
        PowerDialer_txtTrunkAccess.Enabled = PowerDialer_radTrunkAccess2.Checked
    End Sub

#End Region

#Region "Application"

    Private Sub Application_txtPort_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Application_txtPort.KeyPress
        Try
            ' Digits pass through. Printable characters (code 32 and up) are replaced by NUL with
            ' a beep, while control characters such as Backspace (8) pass so editing still works.
            ' For example, "a" (97) is blocked.
            Select Case e.KeyChar
                Case "0"C To "9"C
                    'allowed
                Case Else
                    If Asc(e.KeyChar) >= 32 Then
                        e.KeyChar = ChrW(0)
                        Beep()
                    End If
            End Select
        Catch
        End Try
    End Sub

    Private Sub Application_txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Application_txtPort.TextChanged
    End Sub

    Private Sub Application_chkWebActive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Application_chkWebActive.CheckedChanged
        ' The port label and box follow the web-active checkbox.
        Application_lblPort.Enabled = Application_chkWebActive.Checked
        Application_txtPort.Enabled = Application_chkWebActive.Checked
    End Sub

    Private Sub Application_llWebExample_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Application_llWebExample.LinkClicked
        Try
            ' The example page is a file in the application folder, opened with the shell.
            Dim url As String = modApplication.appPath & "SolvoLio.html"
            clsGeneral.ShellExecute(url, False)
        Catch
        End Try
    End Sub

#End Region

#Region "Passwords"

    Private Sub Password_txtUser_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtUser.TextChanged
    End Sub

    Private Sub Password_txtUserNew_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtUserNew.TextChanged
    End Sub

    Private Sub Password_txtUserNewConfirm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtUserNewConfirm.TextChanged
    End Sub

    Private Sub Password_lblUserNewConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblUserNewConfirm.Click
    End Sub

    Private Sub Password_lblUserNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblUserNew.Click
    End Sub

    Private Sub Password_lblUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblUser.Click
    End Sub

    Private Sub Password_txtSuperUser_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtSuperUser.TextChanged
    End Sub

    Private Sub Password_txtSuperUserNew_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtSuperUserNew.TextChanged
    End Sub

    Private Sub Password_txtSuperUserNewConfirm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_txtSuperUserNewConfirm.TextChanged
    End Sub

    Private Sub Password_lblSuperUserNewConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblSuperUserNewConfirm.Click
    End Sub

    Private Sub Password_lblSuperUserNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblSuperUserNew.Click
    End Sub

    Private Sub Password_lblSuperUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_lblSuperUser.Click
    End Sub

#End Region

#Region "Aktenzeichen"

#Region "ODBC"

    Private Sub Phonebook_cboODBCTableName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phonebook_cboODBCTableName.DropDown
        ' Cursor.Current shows the wait cursor during the lookup. The data source name, user and
        ' password are read from the text boxes at the moment the list opens.
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim arrRes As ArrayList = modLotusNotes.ODBCGetTableList(Phonebook_cboODBCName.Text, Phonebook_txtODBCUser.Text, Phonebook_txtODBCPW.Text)

            Dim strSheet As String
            Phonebook_cboODBCTableName.Items.Clear()
            For Each strSheet In arrRes
                Phonebook_cboODBCTableName.Items.Add(strSheet)
            Next
        Catch
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Phonebook_cboODBCName_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Phonebook_cboODBCName.DropDown
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Clear runs only after the list call returns, so a failed lookup leaves the previous
            ' entries in place.
            Dim arrRes As ArrayList = modLotusNotes.ODBCGetList(True)

            Dim strSheet As String
            Phonebook_cboODBCName.Items.Clear()
            For Each strSheet In arrRes
                Phonebook_cboODBCName.Items.Add(strSheet)
            Next
        Catch
        End Try
        Cursor.Current = Cursors.Default
    End Sub
#End Region

#End Region

#Region "Web Phonebooks"

    Private Sub Phonebook_llWebBooks_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Phonebook_llWebBooks.LinkClicked
        Try
            Dim url As String = modApplication.SettingsBS.URLHelp
            ' The placeholder tail of the help URL is replaced with a fixed page name, for example
            ' ".../[LANGUAGE]/index.html" becomes ".../WebphonebooksSolvoLio.html". A URL without
            ' that tail is opened unchanged.
            url = url.Replace("[LANGUAGE]/index.html", "WebphonebooksSolvoLio.html")
            clsGeneral.ShellExecute(url, False)
        Catch
        End Try
    End Sub

#End Region

#Region "Language"

    Private Sub Language_llMore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Language_llMore.LinkClicked
        Try
            Dim url As String = modApplication.SettingsBS.URLHelp
            ' Same substitution as the web phonebook link, aimed at the translation page.
            url = url.Replace("[LANGUAGE]/index.html", "Translate.html")
            clsGeneral.ShellExecute(url, False)
        Catch
        End Try
    End Sub

#End Region

#Region "Update"

    Private Sub Update_chkOn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Update_chkOn.CheckedChanged
        Try
            ' The mode radios and the Update now button are enabled only while updates are
            ' switched on.
            Update_radMode0.Enabled = Update_chkOn.Checked
            Update_radMode1.Enabled = Update_chkOn.Checked
            Update_cmdUpdateNow.Enabled = Update_chkOn.Checked
        Catch
        End Try
    End Sub

    Private Sub Update_chkOn_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Update_chkOn.MouseDown
        Dim prf As New PasswordForm
        Try
            ' MouseDown comes before the checkbox changes, so the password is asked before the
            ' click can change the box. After one successful entry, PasswordStatus skips this
            ' prompt for the rest of the form's use.
            If PasswordStatus <> PasswordForm.enumPWTyp.SUPERUSER Then
                prf.PWTyp = PasswordForm.enumPWTyp.SUPERUSER
                prf.ShowDialog()
                If prf.Password_OK Then
                    e = Nothing
                    ' On success the checkbox state is changed here, and AutoCheck is turned on so
                    ' later clicks change it directly.
                    Update_chkOn.Checked = Not Update_chkOn.Checked
                    PasswordStatus = prf.PWTyp
                    Update_chkOn.AutoCheck = True
                    MsgBox(modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 682))
                Else
                    ' On a wrong password, AutoCheck is turned off so the click does not change
                    ' the box.
                    Update_chkOn.AutoCheck = False
                    MsgBox(modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 689))
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Buddy"

    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is attached with AddHandler.
    ''' </summary>
    Private Sub Buddy_chkCalendar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Buddy_checkVisibilityIcons()
    End Sub

#End Region

#Region "Resize"

    Private Sub Application_TabPage4_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Application_TabPage4.Resize
        Try
            ' This resizes the same group as PresenceInfo_TabInfoBS_Resize, using a different
            ' formula. Whichever handler runs last sets the size. For example, a page 600 by 400
            ' gives 580 by 385.
            PresenceInfo_grpInfoBS.Height = sender.Height - 15
            PresenceInfo_grpInfoBS.Width = sender.Width - 20
        Catch
        End Try
    End Sub

    Private Sub Application_TabPage3_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Application_TabPage3.Resize
        Try
            ' The keystroke group fills the page, leaving 20 px of width and 15 px of height. For
            ' example, a page 500 by 300 gives 480 by 285.
            Application_grpKeystroke.Height = sender.Height - 15
            Application_grpKeystroke.Width = sender.Width - 20
        Catch
        End Try
    End Sub


#End Region


End Class
