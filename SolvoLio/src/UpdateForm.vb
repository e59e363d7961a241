' Checks a web server for newer program files and lets the user download the ones they choose. The
' constructor builds the update-list URL, creates the grid columns and fills the grid. Filling
' downloads an XML list, compares each FILE entry with the local file's version or date, and
' stores a clsWebUpdateFile in each row's Tag. Web_UpdateDownload later reads each row's checkbox
' and Tag, downloads the checked files, and may start the boot program and end the process. When
' the properties window is visible, the form embeds itself in that window's update panel instead
' of standing alone.
Imports System.Net
Imports System.ComponentModel
Imports System.Xml
Imports System.Security.Principal

Partial Public Class UpdateForm
    ''' <summary>
    ''' Shared client for all downloads. Web_UpdateFillGrid disposes it, and Web_UpdateDownload
    ''' creates a new instance for each file, so code that runs after filling must not rely on the
    ''' first instance.
    ''' </summary>
    Private WC As New System.Net.WebClient
    ''' <summary>
    ''' Cell indices in the order the columns are passed to AddRange in Web_UpdateGrid_Create. Later
    ''' code also uses the raw numbers 0 to 4, so that order must not change.
    ''' </summary>
    Private Enum enumWeb_UpdateGrid_Column
        CHECKBOX = 0
        FILENAME = 1
        PATH = 2
        NEW_VERSION = 3
        EXISTING_VERSION = 4
    End Enum
    ''' <summary>
    ''' The update-list URL, with the vendor folder applied if needed. Each file URL in
    ''' Web_UpdateDownload is made by replacing "Update.xml" in this string, so it is expected to
    ''' contain that name.
    ''' </summary>
    Private URLUpdateModified As String = ""
    ''' <summary>
    ''' Sets the URL before the grid is filled, because Web_UpdateFillGrid downloads from it. Each
    ''' step has its own Try, so a failure in one step does not stop the later steps.
    ''' </summary>
    Sub New()
        Dim MyPrincipal As WindowsPrincipal
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            URLUpdateModified = SettingsBS.URLUpdate
            If MyVendor.ToUpper <> "SOLVOLIO" Then
                ' Every "/Update/" segment gets the vendor suffix. For vendor "Acme",
                ' ".../Update/Update.xml" becomes ".../Update_Acme/Update.xml".
                URLUpdateModified = URLUpdateModified.Replace("/Update/", "/Update_" & MyVendor & "/")
            End If
        Catch
        End Try
        Try
            ' Ampersands are removed because Windows Forms treats them as access-key markers in
            ' menu text, and they are not wanted in a window title.
            Me.Text = ApplicationName & ", " & arrRes(SettingsBS.resvar, 1250).Replace("&", "")
        Catch
        End Try
        Try
            Me.ToolStripGeneral.Renderer = New MainForm.Renderer_OKCancel
            ' The columns must exist before rows are added. Web_UpdateFillGrid may already show,
            ' embed, or close and dispose this form before the constructor returns.
            Web_UpdateGrid_Create()
            Web_UpdateFillGrid()
        Catch
        End Try
        ' Check admin rights
        Try
            ' If the thread principal is not a WindowsPrincipal, the conversion throws and the
            ' warning is skipped. Missing admin rights are only logged and never block the update.
            MyPrincipal = Threading.Thread.CurrentPrincipal
            If MyPrincipal.IsInRole(WindowsBuiltInRole.Administrator) = False Then
                log_add("FILE", "Warning: You do not have administration rights. The Software Update may fail")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Clears both columns and rows before rebuilding, so calling this again always leaves an empty
    ''' grid with fresh headers.
    ''' </summary>
    Public Sub Web_UpdateGrid_Create()
        Try
            ' Clear grid.
            Try
            Catch
            End Try
            Web_UpdateGrid.Columns.Clear()
            Web_UpdateGrid.Rows.Clear()
            ' Erste Spalte
            Dim CheckCol As New DataGridViewCheckBoxColumn
            CheckCol.HeaderText = arrRes(SettingsBS.resvar, 1255)
            CheckCol.ToolTipText = ""
            CheckCol.DefaultCellStyle.NullValue = Nothing
            CheckCol.Width = 70
            ' Programmatic sort mode ignores header clicks. Row order comes only from the Sort
            ' call in Web_UpdateFillGrid.
            CheckCol.SortMode = DataGridViewColumnSortMode.Programmatic

            Dim TextCol1 As New DataGridViewTextBoxColumn
            TextCol1.HeaderText = arrRes(SettingsBS.resvar, 1246)
            TextCol1.DefaultCellStyle.NullValue = ""

            TextCol1.SortMode = DataGridViewColumnSortMode.Programmatic
            ' The file-name column takes the remaining width, and the other columns keep fixed
            ' widths.
            TextCol1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            TextCol1.Visible = True
            ' The text columns are read-only, so the checkbox is the only cell the user can
            ' change.
            TextCol1.ReadOnly = True

            Dim TextCol2 As New DataGridViewTextBoxColumn
            TextCol2.HeaderText = arrRes(SettingsBS.resvar, 1247)
            TextCol2.DefaultCellStyle.NullValue = ""
            TextCol2.SortMode = DataGridViewColumnSortMode.Programmatic
            TextCol2.Width = 200
            TextCol2.Visible = True
            TextCol2.ReadOnly = True

            Dim TextCol0 As New DataGridViewTextBoxColumn
            TextCol0.HeaderText = arrRes(SettingsBS.resvar, 1248)
            TextCol0.DefaultCellStyle.NullValue = ""
            TextCol0.SortMode = DataGridViewColumnSortMode.Programmatic
            TextCol0.Width = 70
            TextCol0.Visible = True
            TextCol0.ReadOnly = True

            Dim TextCol5 As New DataGridViewTextBoxColumn
            TextCol5.HeaderText = arrRes(SettingsBS.resvar, 1249)
            TextCol5.DefaultCellStyle.NullValue = ""
            TextCol5.SortMode = DataGridViewColumnSortMode.Programmatic
            TextCol5.Width = 70
            TextCol5.Visible = True
            TextCol5.ReadOnly = True

            ' The position here, not the variable name, sets each column's index: checkbox 0, file
            ' name 1, path 2, new version 3, existing version 4.
            Web_UpdateGrid.Columns.AddRange(New DataGridViewColumn() {CheckCol, TextCol1, TextCol2, TextCol0, TextCol5})

            Web_UpdateGrid.RowHeadersVisible = False
            Web_UpdateGrid.BackgroundColor = Color.WhiteSmoke

            ToolStripButtonClose.Text = arrRes(SettingsBS.resvar, 32)
            ' The update button reuses the checkbox column's header text.
            ToolStripUpdate.Text = arrRes(SettingsBS.resvar, 1255)

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Downloads the list to a temporary file, reads it into a string, deletes it, and parses it.
    ''' It then adds one row per FILE entry, marks the rows that need updating, and finally decides
    ''' whether to show, embed or discard the form.
    ''' </summary>
    Public Sub Web_UpdateFillGrid()
        Dim sResponse As String = ""
        Dim myXmlDoc As New XmlDocument
        ' NoCacheNoStore forces a fresh copy of the list instead of a cached one.
        Dim clReqPolicy As New System.Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.NoCacheNoStore)
        Dim NewVersionFound As Boolean = False
        Dim CompareResult As Integer
        Dim WebUpdateFile As clsWebUpdateFile = Nothing
        Dim CounterWebUpdateFile As Integer = 0
        Dim strFILE_PATH As String = appPath
        Dim FVI As FileVersionInfo = Nothing
        Dim File_FI As System.IO.FileInfo = Nothing
        Dim IsTimeToDownload As Boolean = False
        Dim Web_UpdateReadOnly As Boolean = True
        Dim UpdateNotPossible As String = ""
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' A leftover list from an earlier run is deleted first, so the file read below can
            ' only come from this run's download.
            System.IO.File.Delete(appPath & "Update.xml")
        Catch
        End Try
        Try
            ' An empty proxy user clears the credentials on the client's proxy instead of sending
            ' blank ones.
            If SettingsBS.ProxyUser.Length > 0 Then
                WC.Proxy.Credentials = New System.Net.NetworkCredential(SettingsBS.ProxyUser, SettingsBS.ProxyPassword)
            Else
                WC.Proxy.Credentials = Nothing
            End If
            WC.CachePolicy = clReqPolicy
            WC.DownloadFile(URLUpdateModified, appPath & "Update.xml")
        Catch ex As Exception
            Try
                log_add("UPDATE", "Cannot download: " & URLUpdateModified & ". " & ex.Message)
                MsgBox(ex.Message)
            Catch
            End Try
            ' HTTP 407 means proxy authentication is required, and security exceptions are handled
            ' the same way. The user is asked for credentials once and the download is tried once
            ' more. A second failure is logged, shown, and ends the method. Any other error ends
            ' the method at once with an empty grid.
            If ex.Message.Contains("(407)") Or ex.GetType.ToString.Contains("Security") Then
                ' Benutzerdaten korrigieren oder löschen
                Try
                    Try
                        ' Any earlier login window is closed and disposed before a new one is
                        ' created. Errors when none exists are ignored.
                        LoginWindowProxy.Close()
                        If LoginWindowProxy Is Nothing = False Then LoginWindowProxy.Dispose()
                    Catch
                    End Try
                    LoginWindowProxy = New LoginFormProxy
                    LoginWindowProxy.Text = "Proxy Authentification"
                    LoginWindowProxy.UsernameLabel.Text = arrRes(SettingsBS.resvar, 322)
                    LoginWindowProxy.PasswordLabel.Text = arrRes(SettingsBS.resvar, 323)
                    LoginWindowProxy.UsernameTextBox.Text = SettingsBS.ProxyUser
                    LoginWindowProxy.Cancel.Text = arrRes(SettingsBS.resvar, 31)
                    LoginWindowProxy.OK.Text = arrRes(SettingsBS.resvar, 30)
                    ' ShowDialog blocks until the dialog closes. The retry then reads the proxy
                    ' values from SettingsBS again, so it uses whatever the dialog left there.
                    LoginWindowProxy.ShowDialog()

                    If SettingsBS.ProxyUser.Length > 0 Then
                        WC.Proxy.Credentials = New System.Net.NetworkCredential(SettingsBS.ProxyUser, SettingsBS.ProxyPassword)
                    Else
                        WC.Proxy.Credentials = Nothing
                    End If
                    WC.DownloadFile(URLUpdateModified, appPath & "Update.xml")
                Catch ex2 As Exception
                    log_add("UPDATE", "Cannot download: " & URLUpdateModified & ". " & ex2.Message)
                    MsgBox(ex2.Message)
                    WC.Dispose()
                    Exit Sub
                End Try
            Else
                WC.Dispose()
                Exit Sub
            End If

        End Try
        Try
            ' The client is disposed once the list is downloaded. Web_UpdateDownload creates its
            ' own clients.
            WC.Dispose()
        Catch ex As Exception
        End Try

        Try
            ' If reading fails, sResponse stays empty, LoadXml throws, and the parse-failure
            ' branch below logs the error and returns.
            Dim FileReader As New System.IO.StreamReader(appPath & "Update.xml")
            sResponse = FileReader.ReadToEnd
            FileReader.Close()
            FileReader.Dispose()
        Catch
        End Try

        ' Delete file
        Try
            System.IO.File.Delete(appPath & "Update.xml")
        Catch
        End Try

        Try

            Try
                ' With no resolver, the document cannot pull in external DTDs or entities while
                ' loading.
                myXmlDoc.XmlResolver = Nothing
                myXmlDoc.LoadXml(sResponse)
            Catch
                log_add("UPDATE", "Update XML-Parsing failed")
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End Try


            ' Only two levels are walked: the document's children, then their children. The root
            ' element's name is never checked. The expected shape is a root containing FILE
            ' elements, each holding fields such as FILE_NAME and FILE_VERSION.
            For Each myXmlNode As XmlNode In myXmlDoc.ChildNodes
                For Each subXmlNode As XmlNode In myXmlNode.ChildNodes
                    If subXmlNode.Name.ToUpper = "FILE" Then
                        WebUpdateFile = New clsWebUpdateFile
                        ' Restart defaults to 1 unless the entry has a RESTART element.
                        WebUpdateFile.Restart = 1
                        NewVersionFound = True
                        ' Get File-Data
                        Try
                            For Each subsubXmlNode As XmlNode In subXmlNode.ChildNodes
                                Try
                                    ' Field names match case-insensitively. Unknown names and
                                    ' MIN_SERVER_VERSION are ignored, and a failing field does not
                                    ' stop the other fields.
                                    Select Case subsubXmlNode.Name.ToUpper
                                        Case "FILE_NAME"
                                            WebUpdateFile.FileName = subsubXmlNode.InnerText
                                        Case "FILE_VERSION"
                                            WebUpdateFile.FileVersion = subsubXmlNode.InnerText
                                        Case "FILE_DATE"
                                            WebUpdateFile.FileDate = String2Date(subsubXmlNode.InnerText)
                                        Case "FILE_PATH"
                                            ' The path is upper-cased before the placeholders are
                                            ' checked. APPPATHDATA is tested first because
                                            ' "APPPATH" is its prefix; replacing APPPATH first
                                            ' would leave "DATA" behind. For example,
                                            ' "AppPath\Plugins\" becomes appPath & "\PLUGINS\".
                                            ' Any other value falls back to appPath.
                                            strFILE_PATH = subsubXmlNode.InnerText.ToUpper
                                            If InStr(strFILE_PATH, "APPPATHDATA\") > 0 Then
                                                strFILE_PATH = strFILE_PATH.Replace("APPPATHDATA", appPathData)
                                            Else
                                                If InStr(strFILE_PATH, "APPPATH\") > 0 Then
                                                    strFILE_PATH = strFILE_PATH.Replace("APPPATH", appPath)
                                                Else
                                                    strFILE_PATH = appPath
                                                End If
                                            End If
                                            WebUpdateFile.FilePath = strFILE_PATH
                                        Case "MIN_SERVER_VERSION"
                                        Case "RESTART"
                                            ' Val returns 0 for non-numeric text, so such a value
                                            ' turns restart off.
                                            WebUpdateFile.Restart = Val(subsubXmlNode.InnerText)
                                    End Select
                                Catch
                                End Try
                            Next
                            ' Check for Update
                            Web_UpdateGrid.Rows.Add(1)
                            ' The grid is not sorted until after the loop, so the last row is
                            ' always the one just added.
                            Dim Row As DataGridViewRow = Web_UpdateGrid.Rows(Web_UpdateGrid.Rows.Count - 1)
                            Row.Cells(enumWeb_UpdateGrid_Column.FILENAME).Value = WebUpdateFile.FileName
                            Row.Cells(enumWeb_UpdateGrid_Column.PATH).Value = WebUpdateFile.FilePath
                            Row.Cells(enumWeb_UpdateGrid_Column.NEW_VERSION).Value = WebUpdateFile.FileVersion
                            ' Web_UpdateDownload reads the Restart flag from this Tag.
                            Row.Tag = WebUpdateFile
                            ' Check for necessity to update
                            Try
                                Try
                                    FVI = Nothing
                                    ' The local path is FilePath followed directly by FileName, so
                                    ' FilePath needs a trailing separator.
                                    FVI = FileVersionInfo.GetVersionInfo(WebUpdateFile.FilePath & WebUpdateFile.FileName)
                                Catch
                                End Try
                                Try
                                    File_FI = Nothing
                                    File_FI = New System.IO.FileInfo(WebUpdateFile.FilePath & WebUpdateFile.FileName)
                                Catch
                                End Try
                                Try
                                    Dim FV1 As String = "0.0.0.0"
                                    Try
                                        FV1 = FVI.FileVersion
                                        If FV1 Is Nothing Then FV1 = "0.0.0.0"
                                    Catch
                                    End Try
                                    ' The Select below treats 1 as "server is newer", -1 as "local
                                    ' is newer" and 0 as "equal", in which case the dates decide.
                                    CompareResult = CompareVersion1IsBigger(WebUpdateFile.FileVersion, FV1)
                                Catch
                                    CompareResult = 0
                                End Try
                                Select Case CompareResult
                                    Case 1
                                        NewVersionFound = True
                                        Row.Cells(4).Value = FVI.FileVersion
                                    Case -1
                                        NewVersionFound = False
                                        Row.Cells(4).Value = FVI.FileVersion
                                    Case 0
                                        Try
                                            If WebUpdateFile.FileDate > File_FI.LastWriteTime Then
                                                NewVersionFound = True
                                            Else
                                                NewVersionFound = False
                                            End If
                                        Catch
                                            NewVersionFound = False
                                        End Try
                                        Row.Cells(4).Value = File_FI.LastWriteTime.ToString
                                        Row.Cells(3).Value = WebUpdateFile.FileDate.ToString
                                End Select
                            Catch
                                ' Any failure while checking the local file counts as needing an
                                ' update.
                                NewVersionFound = True
                            End Try
                            ' One row needing an update is enough to make the whole form worth
                            ' showing.
                            If NewVersionFound = True Then
                                IsTimeToDownload = True
                            Else
                                Row.DefaultCellStyle.ForeColor = Color.Gray
                                Row.DefaultCellStyle.BackColor = Color.DarkGray
                            End If
                            ' Rows that need updating start checked. Up-to-date rows start
                            ' unchecked, are greyed and are locked.
                            Row.Cells(0).Value = NewVersionFound
                            Row.ReadOnly = Not (NewVersionFound)

                        Catch
                        End Try
                    End If

                Next
            Next

            Try
                ' Sorting the checkbox column in descending order puts True before False, so
                ' checked rows come first.
                Web_UpdateGrid.Sort(Web_UpdateGrid.Columns.Item(0), ListSortDirection.Descending)
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Catch
            End Try

            ' In embedded mode the properties window's update panel and labels reflect the result.
            ' Otherwise the form stands alone.
            If PropertiesWindow IsNot Nothing AndAlso PropertiesWindow.Visible Then
                PropertiesWindow.Update_cmdDownloadNow.Enabled = IsTimeToDownload
                Try
                    PropertiesWindow.Update_lblUpToDate.Text = ""
                    PropertiesWindow.Update_lblUpToDate.Visible = False
                    PropertiesWindow.Update_lblImageUpToDate.Visible = False
                    PropertiesWindow.Update_lblImageUpToDate.Image = Nothing
                Catch
                End Try
                If IsTimeToDownload = True Then
                    Web_UpdateReadOnly = True
                    If Web_UpdateReadOnly = True Then
                        Web_UpdateGrid.BackColor = PropertiesWindow.Panel_Update.BackColor
                        Web_UpdateGrid.BackgroundColor = PropertiesWindow.Panel_Update.BackColor
                        ' A form must stop being top-level before Windows Forms allows it to
                        ' become a child control of the panel.
                        Me.TopLevel = False
                        Me.Parent = PropertiesWindow.Panel_Update
                        ' The form sits 7 pixels in from the panel's left edge, and the width
                        ' minus 14 leaves the same margin on the right.
                        Me.Left = 7
                        Me.Top = 200
                        Web_UpdateGrid.BorderStyle = BorderStyle.FixedSingle
                        Me.Width = PropertiesWindow.Panel_Update.Width - 14
                        Me.Height = 200
                        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                        ToolStripButtonClose.Visible = False
                        ToolStripGeneral.Visible = False

                        Me.Show()
                        Me.Invalidate()
                    Else
                        Web_UpdateGrid.Visible = False
                        PropertiesWindow.Update_lblUpToDate.Text = UpdateNotPossible
                        PropertiesWindow.Update_lblUpToDate.Visible = True
                        PropertiesWindow.Update_lblImageUpToDate.Visible = True
                        PropertiesWindow.Update_lblImageUpToDate.Image = MainForm.ImageListJournal16.Images("WARNING")

                    End If
                Else
                    Try
                        ' With nothing to update, the panel shows the up-to-date text and OK
                        ' image, and this form is closed and disposed.
                        PropertiesWindow.Update_lblUpToDate.Text = arrRes(SettingsBS.resvar, 1244)
                    Catch
                    End Try
                    PropertiesWindow.Update_lblUpToDate.Visible = True
                    PropertiesWindow.Update_lblImageUpToDate.Visible = True
                    PropertiesWindow.Update_lblImageUpToDate.Image = MainForm.ImageListJournal16.Images("OK")
                    Try
                        Close()
                    Catch
                    End Try
                    Try
                        Dispose()
                    Catch
                    End Try
                End If
            Else
                ' The standalone form appears only if some file needs updating, and TopMost keeps
                ' it above other windows.
                If IsTimeToDownload = True Then
                    ToolStripButtonClose.Visible = True
                    Me.TopLevel = True
                    Me.Show()
                    Me.TopMost = True

                Else
                    Try
                        ' With nothing to update, the form is disposed without ever being shown.
                        Close()
                    Catch
                    End Try
                    Try
                        Dispose()
                    Catch
                    End Try
                End If
            End If


        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Downloads every checked row's file next to its target path, counts selections and successes,
    ''' reports the result, and, if all succeeded and a restart was asked for, launches the boot
    ''' program and ends the process.
    ''' </summary>
    Public Sub Web_UpdateDownload()
        Dim Updatefile_URL As String = ""
        Dim Updatefile_LocalPath As String = ""
        Dim clReqPolicy As New System.Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.NoCacheNoStore)
        Dim CountSelected As Integer = 0
        Dim CountSuccess As Integer = 0
        Dim IsDownloaded As Boolean = False
        Dim ReadmeFound As Boolean = False
        Dim Readme As String = ""
        Dim WebUpdateFile As clsWebUpdateFile = Nothing
        Dim Restart As Boolean = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
        Catch
        End Try

        ' Daten downladen
        ' =====================================================================================
        ' Download Files
        ' =====================================================================================
        Try
            Try
                ' Commits a checkbox the user just toggled so that its cell Value reflects the
                ' click; an edit still in progress may not be in Value yet.
                Web_UpdateGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Catch
            End Try
            For Each Row As DataGridViewRow In Web_UpdateGrid.Rows

                ' Read File Data from RowTag Property
                Try
                    WebUpdateFile = Nothing
                    ' The Tag holds the clsWebUpdateFile that Web_UpdateFillGrid stored.
                    WebUpdateFile = Row.Tag
                Catch
                End Try

                Dim CheckBoxcell As DataGridViewCheckBoxCell

                Try
                    ' Check Cell[×]
                    CheckBoxcell = Nothing
                    CheckBoxcell = Row.Cells(0)
                    If CheckBoxcell.Value = True Then
                        CountSelected = CountSelected + 1
                        ' Try to Download File
                        Try
                            Updatefile_URL = ""
                            ' For a list at ".../Update/Update.xml" and file "a.dll", the file URL
                            ' is ".../Update/a.dll". The replacement is case-sensitive.
                            Updatefile_URL = URLUpdateModified.Replace("Update.xml", Row.Cells(1).Value)
                            Updatefile_LocalPath = ""
                            ' Files are saved beside their targets with a "Download_" prefix, for
                            ' example appPath & "Download_a.dll". The two replacements below
                            ' change that for two names: the incorporate text file gets an .ini
                            ' extension, and the boot executable keeps its real name, so the Shell
                            ' call later runs the newly downloaded copy.
                            Updatefile_LocalPath = Row.Cells(2).Value & "Download_" & Row.Cells(1).Value
                            Updatefile_LocalPath = Updatefile_LocalPath.Replace("SolvoLio_incorporate.txt", "SolvoLio_incorporate.ini")
                            Updatefile_LocalPath = Updatefile_LocalPath.Replace("Download_SolvoLio_Boot.exe", "SolvoLio_Boot.exe")
                        Catch
                        End Try

                        ' A target that resolves outside both appPath and appPathData, for example
                        ' through "..\" in the name or path, is logged and skipped. It was already
                        ' counted as selected, so success no longer equals selection and the
                        ' partial-result message appears.
                        If Not (IsPathInsideFolder(Updatefile_LocalPath, appPath) OrElse IsPathInsideFolder(Updatefile_LocalPath, appPathData)) Then
                            Try
                                log_add("UPDATE", "Invalid target path: " & Updatefile_LocalPath)
                            Catch
                            End Try
                            Continue For
                        End If

                        ' The previous download is deleted, so a failed download cannot leave an
                        ' old copy in place.
                        Try
                            ' Alte Datei löschen
                            System.IO.File.Delete(Updatefile_LocalPath)
                        Catch
                        End Try
                        Try
                            WC.Dispose()
                        Catch
                        End Try
                        Try
                            IsDownloaded = False
                            ' Each file gets a fresh client with the current proxy credentials,
                            ' because the previous client was disposed just above.
                            WC = New System.Net.WebClient
                            WC.CachePolicy = clReqPolicy
                            If SettingsBS.ProxyUser.Length > 0 Then
                                WC.Proxy.Credentials = New System.Net.NetworkCredential(SettingsBS.ProxyUser, SettingsBS.ProxyPassword)
                            Else
                                WC.Proxy.Credentials = Nothing
                            End If
                            WC.DownloadFile(Updatefile_URL, Updatefile_LocalPath)
                            CountSuccess = CountSuccess + 1
                            IsDownloaded = True
                        Catch ex As Exception
                            Try
                                ' If the plain URL fails, the same name with ".bin" appended is
                                ' tried and saved under the same local name.
                                WC.DownloadFile(Updatefile_URL & ".bin", Updatefile_LocalPath)
                                CountSuccess = CountSuccess + 1
                                IsDownloaded = True
                            Catch ex2 As Exception
                            End Try
                        End Try

                        ' Restart to execute?
                        Try
                            If IsDownloaded = True Then
                                ' README.txt?
                                If Row.Cells(1).Value.ToString.ToUpper = "README.TXT" Then
                                    ReadmeFound = True
                                    Readme = Updatefile_LocalPath
                                End If
                            End If
                            ' The restart flag is taken from every checked row, even one whose
                            ' download failed. The restart itself runs only when every selected
                            ' file succeeded.
                            If WebUpdateFile.Restart = 1 Then Restart = True
                        Catch
                        End Try
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Try

            ' With no checked rows, no message is shown at all.
            If CountSelected > 0 Then
                If CountSuccess = CountSelected Then
                    If Restart = True Then
                        MessageBox.Show(arrRes(SettingsBS.resvar, 1256) & vbCrLf & arrRes(SettingsBS.resvar, 1257) & " " & CountSelected & vbCrLf & vbCrLf & arrRes(SettingsBS.resvar, 1258), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
                    Else
                        MessageBox.Show(arrRes(SettingsBS.resvar, 1256) & vbCrLf & arrRes(SettingsBS.resvar, 1257) & " " & CountSelected, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
                    End If
                    Try
                        If ReadmeFound = True Then
                            If MessageBox.Show(arrRes(SettingsBS.resvar, 1420), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False) = DialogResult.Yes Then
                                ' The path is quoted so that folders containing spaces still open
                                ' in Notepad.
                                Shell("notepad """ & Readme & """", AppWinStyle.NormalFocus)
                            End If
                        End If
                    Catch
                    End Try

                    Try
                        If Restart = True Then
                            ' Beenden aufrufen
                            OutlookDisconnectAll()
                            Try
                                ' After a forced disconnect, messages are pumped for 0.2 seconds
                                ' so the disconnect can be processed before the process ends.
                                MainWindow.InitializeCommunications(SolvoLio.MainForm.enumConnectCommand.DISCONNECT_FORCED)
                                Dim Timer As Double = Microsoft.VisualBasic.Timer
                                Do While Microsoft.VisualBasic.Timer - Timer < 0.2
                                    Application.DoEvents()
                                    Threading.Thread.Sleep(10)
                                Loop
                            Catch
                            End Try

                            ' The boot program is started hidden. The tray icon is then cleared
                            ' and disposed so it does not linger, and End stops this process.
                            Shell(appPath & "SolvoLio_Boot.exe", AppWinStyle.Hide)
                            Try
                                MainWindow.NotifyIconMain.Icon = Nothing
                                MainWindow.NotifyIconMain.Dispose()
                            Catch
                            End Try
                            Try
                                MainWindow.Dispose()
                            Catch
                            End Try
                            End
                        End If
                    Catch
                    End Try
                Else
                    ' On a partial result only the counts are reported: no restart happens and the
                    ' README is not offered.
                    MessageBox.Show(arrRes(SettingsBS.resvar, 1259) & " " & CountSuccess & " from " & CountSelected, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
                End If
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Normalizes both paths to full form and gives the base exactly one trailing separator, so
    ''' "C:\App" does not match "C:\AppOther\x.dll". An empty base means the current directory, and
    ''' any exception gives False.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal filePath As String, ByVal baseFolder As String) As Boolean
        Try
            If String.IsNullOrEmpty(filePath) Then Return False
            Dim fullBase As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
            fullBase = fullBase.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim fullPath As String = System.IO.Path.GetFullPath(filePath)
            Return fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function
    Private Sub ToolStripButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The update button starts the download of the checked rows.
    ''' </summary>
    Private Sub ToolStripUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripUpdate.Click
        Web_UpdateDownload()
    End Sub
End Class
