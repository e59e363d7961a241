' Copies the phonebook and profile editors' controls back into their data objects and manages the
' list views that hold them. The save methods write into the passed object, then find the list
' item with the same GUID and swap its Tag and text. Adding, copying and removing work on the list
' views directly, keyed by GUID. The detection callbacks add discovered servers to combo boxes.
' PresenceInfo_FillGrid fills the presence grid's combo cells with resource text.
Imports System.IO
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

#Region "Phonebook"

    ''' <summary>
    ''' Overwrites every edited field of book from the controls, then updates the list item whose
    ''' GUID matches. Nothing is written when PhonebookCurrent is Nothing, whatever book holds.
    ''' </summary>
    Public Sub Phonebook_SaveOpenPhonebookData(ByRef book As AllPhoneBooks.strucPhonebook)
        If PhonebookCurrent Is Nothing Then Exit Sub
        Dim PBFields As New ArrayList
        Dim tmpStruc As AllPhoneBooks.strucPhonebook
        Dim tmpFields As AllPhoneBooks.clsFieldPhoneData

        With book
            .Name = Phonebook_txtPhonebookName.Text
            .Speech = Phonebook_chkSpeech.Checked
            .FileName = clsGeneral.CompleteFileName(Phonebook_cboFilename.Text, appPathData)
            .URL = Phonebook_txtUrl.Text
            .URLSearch = Phonebook_txtUrlSearch.Text
            .URLSearchName = Phonebook_txtUrlSearchName.Text
            .AutoLink = Phonebook_chkAutolink.Checked
            .ACDLoggedOn = Phonebook_chkACDLoggedOn.Checked
            .OpenBrowser = Phonebook_chkOpenBrowser.Checked
            .OutlookFolderID = Phonebook_txtOLFolderID.Text
            .OutlookFolderName = Phonebook_txtOLFolderName.Text
            .LotusNotesFolderName = Phonebook_txtLNFolderName.Text
            .DavidFolderName = Phonebook_txtDavidFolderName.Text
            .SynchAtStartup = Phonebook_chkSynch.Checked
            .PopUp = Phonebook_chkPopup.Checked
            .SQLUser = Phonebook_txtSQLUser.Text
            .SQLPW = Phonebook_txtSQLPW.Text
            .SQLServerName = Phonebook_cboSQLServer.Text
            .SQLDatabase = Phonebook_cboSQLDatabase.Text
            .SQLTable = Phonebook_cboSQLTable.Text
            .LDAPUser = Phonebook_txtLDAPUser.Text
            .LDAPPW = Phonebook_txtLDAPPW.Text
            .LDAPServerName = Phonebook_txtLDAPServer.Text
            .LDAPDN = Phonebook_txtLDAPDN.Text
            ' Val reads only the leading numeric part of the text, so "389x" gives 389 and an
            ' empty box gives 0; CInt then rounds any fraction.
            .LDAPPort = CInt(Val(Phonebook_txtLDAPPort.Text))
            .LDAPFilter = Phonebook_txtLDAPFilter.Text
            .LDAPSizeLimit = CInt(Val(Phonebook_txtLDAPSizeLimit.Text))
            .LDAPPageSize = CInt(Val(Phonebook_txtLDAPPageSize.Text))
            .CutTrunkAccessCode = Phonebook_chkCutTrunkAccessCode.Checked
            .ODBCUser = Phonebook_txtODBCUser.Text
            .ODBCPW = Phonebook_txtODBCPW.Text
            .ODBCName = Phonebook_cboODBCName.Text
            .ODBCTableName = Phonebook_cboODBCTableName.Text
            .ExcelFileName = Phonebook_cboExcelFileName.Text
            .ExcelSheetName = Phonebook_cboExcelSheetName.Text
            .AccessFileName = Phonebook_cboAccessFileName.Text
            .AccessTableName = Phonebook_cboAccessTableName.Text
            .FieldName1 = Phonebook_cboFieldName1.Text
            .FieldName2 = Phonebook_cboFieldName2.Text
            .FieldName3 = Phonebook_cboFieldName3.Text
            .FieldAddress1 = Phonebook_cboFieldAddress1.Text
            .FieldAddress2 = Phonebook_cboFieldAddress2.Text
            .FieldAddress3 = Phonebook_cboFieldAddress3.Text
            .FieldAddress4 = Phonebook_cboFieldAddress4.Text
            .GoogleUser = Phonebook_txtGoogleUser.Text
            .GooglePW = Phonebook_txtGooglePW.Text
            ' The phone field list and its string form are rebuilt from the list view on every
            ' save, so rows removed in the UI drop out.
            .arrFieldPhoneList.Clear()
            .FieldPhone = ""

            ' Each item's Tag carries a clsFieldPhoneData. An item that throws is silently skipped
            ' and the loop goes on.
            For Each lvi As ListViewItem In Phonebook_lviewFieldPhone.Items
                Try
                    tmpFields = New AllPhoneBooks.clsFieldPhoneData
                    tmpFields = CType(lvi.Tag, AllPhoneBooks.clsFieldPhoneData)
                    .arrFieldPhoneList.Add(tmpFields)
                    ' Each entry is encoded as "FieldName||Attribute", with the attribute as an
                    ' integer. Tags "Mobile"/2 and "Office"/0 end up as "Mobile||2,Office||0"
                    ' after the Join below.
                    PBFields.Add(tmpFields.FieldName & "||" & CStr(CInt(tmpFields.Attribute)))
                Catch
                End Try
            Next
            .FieldPhone = Join(PBFields.ToArray, ",")

            .FieldEmail = Phonebook_cboFieldEmail.Text
            .FieldTSAPIServer = Phonebook_cboFieldTSAPIServer.Text
            .FieldID = Phonebook_cboFieldID.Text

            ' The data source is chosen by matching the combo's display text against item
            ' positions 0 to 12, so those items must stay in this order. If the text matches no
            ' case, DataSource keeps its earlier value. The first matching case wins.
            Select Case Phonebook_cboType.Text
                Case Phonebook_cboType.Items(0).ToString : .DataSource = AllPhoneBooks.enumDataSource.File
                ' A web phonebook always has Speech turned off, overriding the checkbox read
                ' above.
                Case Phonebook_cboType.Items(1).ToString : .DataSource = AllPhoneBooks.enumDataSource.Web : .Speech = False
                Case "hjghfhfjhgfhjfjghfhgfhjfgzjhf" : .DataSource = AllPhoneBooks.enumDataSource.BSServerBMS
                Case Phonebook_cboType.Items(2).ToString : .DataSource = AllPhoneBooks.enumDataSource.BSServerCentral
                Case Phonebook_cboType.Items(3).ToString : .DataSource = AllPhoneBooks.enumDataSource.OutlookContacts
                Case Phonebook_cboType.Items(4).ToString : .DataSource = AllPhoneBooks.enumDataSource.OutlookAdressList
                Case Phonebook_cboType.Items(5).ToString : .DataSource = AllPhoneBooks.enumDataSource.LotusNotesContacts
                Case Phonebook_cboType.Items(6).ToString : .DataSource = AllPhoneBooks.enumDataSource.DavidContacts
                Case Phonebook_cboType.Items(7).ToString : .DataSource = AllPhoneBooks.enumDataSource.SQL
                Case Phonebook_cboType.Items(8).ToString : .DataSource = AllPhoneBooks.enumDataSource.LDAP
                Case Phonebook_cboType.Items(9).ToString : .DataSource = AllPhoneBooks.enumDataSource.Excel
                Case Phonebook_cboType.Items(10).ToString : .DataSource = AllPhoneBooks.enumDataSource.Access
                Case Phonebook_cboType.Items(11).ToString : .DataSource = AllPhoneBooks.enumDataSource.ODBC
                Case Phonebook_cboType.Items(12).ToString : .DataSource = AllPhoneBooks.enumDataSource.Google
            End Select
        End With

        ' Matching by GUID rather than position puts the edited data into the right list item even
        ' after the list has been reordered. The trimmed name becomes the visible text.
        For Each lvi As ListViewItem In Phonebook_lviewPhonebooks.Items
            tmpStruc = CType(lvi.Tag, AllPhoneBooks.strucPhonebook)
            If tmpStruc.GUID = book.GUID Then
                lvi.Tag = book
                lvi.Text = book.Name.Trim
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates a file-type phonebook with an empty file name that syncs at startup without a popup.
    ''' It adds it checked and selects it.
    ''' </summary>
    Private Sub Phonebook_AddNew(ByVal PhonebookName As String)
        Dim lvi As ListViewItem
        Dim tmpStruc As New AllPhoneBooks.strucPhonebook
        lvi = New ListViewItem
        ' A fresh GUID is what the save and remove methods later use to find this entry.
        tmpStruc.GUID = Guid.NewGuid.ToString
        tmpStruc.Name = PhonebookName
        tmpStruc.FileName = ""
        tmpStruc.DataSource = AllPhoneBooks.enumDataSource.File
        tmpStruc.SynchAtStartup = True
        tmpStruc.PopUp = False
        lvi.Text = tmpStruc.Name
        lvi.Tag = tmpStruc
        lvi.Checked = True
        Phonebook_lviewPhonebooks.Items.Add(lvi)
        lvi.Selected = True
    End Sub

    ''' <summary>
    ''' Removes the first list item whose Tag has the same GUID. Errors, such as an item without a
    ''' phonebook Tag, are swallowed.
    ''' </summary>
    Private Sub Phonebook_Remove(ByVal PhonebookToDelete As AllPhoneBooks.strucPhonebook)
        Dim tmpStruc As New AllPhoneBooks.strucPhonebook
        Try
            For Each lvi As ListViewItem In Phonebook_lviewPhonebooks.Items
                tmpStruc = CType(lvi.Tag, AllPhoneBooks.strucPhonebook)
                If tmpStruc.GUID = PhonebookToDelete.GUID Then
                    ' Exit For straight after Remove is needed because the For Each would fail if
                    ' it went on over the changed collection.
                    Phonebook_lviewPhonebooks.Items.Remove(lvi)
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

#End Region

#Region "Profile"

    ''' <summary>
    ''' Writes the profile editor's controls into prof, then replaces the Tag and text of the list
    ''' item with the same GUID.
    ''' </summary>
    Public Sub Profile_SaveOpenProfileData(ByRef prof As clsStrucProfile)
        If prof Is Nothing Then Exit Sub
        Dim i As Int32
        With prof
            .Name = Profile_txtProfileName.Text
            .Device = gDevice.Device
            ' The execution condition is stored as the combo item's index, "0" to "3". Unmatched
            ' text leaves LoggedOff as it was.
            Select Case Profile_cboExecutionCondition.Text
                Case Profile_cboExecutionCondition.Items(0).ToString
                    .LoggedOff = "0"
                Case Profile_cboExecutionCondition.Items(1).ToString
                    .LoggedOff = "1"
                Case Profile_cboExecutionCondition.Items(2).ToString
                    .LoggedOff = "2"
                Case Profile_cboExecutionCondition.Items(3).ToString
                    .LoggedOff = "3"
            End Select
            ' DataList is always rebuilt. What goes in depends on the profile type, and the type
            ' codes are not in combo order: item 0 is "1", item 1 is "4", item 2 is "3" and item 3
            ' is "2".
            .DataList.Clear()
            Select Case Profile_cboType.Text
                Case Profile_cboType.Items(0).ToString
                    .DataType = "1"
                    For i = 0 To Profile_DataGrid.RowCount - 1
                        Try
                            Dim DataListElement As String = ""
                            ' Each grid row becomes "column0/column1", so "100" and "200" give
                            ' "100/200". A row whose cells are both empty gives "/" and is
                            ' skipped. A row with a Nothing cell throws and is skipped too.
                            DataListElement = Profile_DataGrid.Rows(i).Cells(0).Value.ToString & "/" & Profile_DataGrid.Rows(i).Cells(1).Value.ToString
                            If DataListElement <> "/" Then .DataList.Add(DataListElement)
                        Catch

                        End Try
                    Next i
                Case Profile_cboType.Items(1).ToString
                    .DataType = "4"
                    .DataList.Add(Profile_txtDiversion.Text)
                Case Profile_cboType.Items(2).ToString
                    .DataType = "3"
                    ' Start and end codes are kept as a single "start/end" entry.
                    .DataList.Add(Profile_txtStartCode.Text & "/" & Profile_txtEndCode.Text)
                Case Profile_cboType.Items(3).ToString
                    .DataType = "2"
                    .DataList.Add(Profile_cboInfoText.Text)
            End Select

            .DefaultTarget = Profile_txtDefaultTarget.Text
            ' Only a checked radio button sets a value, so if none in a group is checked, Align or
            ' Type keeps its earlier value. Type codes: caller 0, last redirection 1, customer ID
            ' 2, called 3.
            If Profile_radAlignLeft.Checked = True Then .Align = "0"
            If Profile_radAlignRight.Checked = True Then .Align = "1"
            If Profile_radExact.Checked = True Then .Align = "2"
            If Profile_radCaller.Checked = True Then .Type = "0"
            If Profile_radLastRedirection.Checked = True Then .Type = "1"
            If Profile_radCalled.Checked = True Then .Type = "3"
            If Profile_radCustomerID.Checked = True Then .Type = "2"
            ' Weekdays become a string of digits, Monday 0 through Sunday 6, in that order.
            ' Monday, Wednesday and Friday give "024", and no days give an empty string.
            .WeekDay = ""
            If Profile_chkMonday.Checked = True Then .WeekDay = .WeekDay & "0"
            If Profile_chkTuesday.Checked = True Then .WeekDay = .WeekDay & "1"
            If Profile_chkWednesday.Checked = True Then .WeekDay = .WeekDay & "2"
            If Profile_chkThursday.Checked = True Then .WeekDay = .WeekDay & "3"
            If Profile_chkFriday.Checked = True Then .WeekDay = .WeekDay & "4"
            If Profile_chkSaturday.Checked = True Then .WeekDay = .WeekDay & "5"
            If Profile_chkSunday.Checked = True Then .WeekDay = .WeekDay & "6"

            ' Only the first combo item means "always", stored as "1". Any other text stores "2".
            Select Case Profile_cboTime.Text
                Case Profile_cboTime.Items(0).ToString
                    .TimeAlways = "1"
                Case Else
                    .TimeAlways = "2"
            End Select
            Select Case Profile_cboDate.Text
                Case Profile_cboDate.Items(0).ToString
                    .DateAlways = "1"
                Case Else
                    .DateAlways = "2"
            End Select
            ' Times are stored as HHmm, so 9:05 becomes "0905".
            .StartTime = Profile_pickStartTime.Value.Hour.ToString.PadLeft(2, "0"c) & Profile_pickStartTime.Value.Minute.ToString.PadLeft(2, "0"c)
            .EndTime = Profile_pickEndTime.Value.Hour.ToString.PadLeft(2, "0"c) & Profile_pickEndTime.Value.Minute.ToString.PadLeft(2, "0"c)
            ' Dates are stored as year, month and day concatenated, with month and day padded to
            ' two digits. This gives yyyyMMdd for four-digit years.
            .StartDate = Profile_pickStartDate.Value.Year.ToString.PadLeft(2, "0"c) & Profile_pickStartDate.Value.Month.ToString.PadLeft(2, "0"c) & Profile_pickStartDate.Value.Day.ToString.PadLeft(2, "0"c)
            .EndDate = Profile_pickEndDate.Value.Year.ToString.PadLeft(4, "0"c) & Profile_pickEndDate.Value.Month.ToString.PadLeft(2, "0"c) & Profile_pickEndDate.Value.Day.ToString.PadLeft(2, "0"c)
            ' The caller info string is built by CallerInfoStringCreate from this form's current
            ' state.
            .CallerInfo = CallerInfoStringCreate(Me)

        End With

        For Each lvi As ListViewItem In Profile_lviewProfiles.Items
            Dim tmpStruc As clsStrucProfile
            tmpStruc = CType(lvi.Tag, clsStrucProfile)
            If tmpStruc.GUID = prof.GUID Then
                lvi.Tag = prof
                lvi.Text = prof.Name.Trim
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the profile list from colProfiles. Profiles with blank or whitespace-only names are
    ''' left out. An item is checked only when Active is exactly "1".
    ''' </summary>
    Public Sub Profile_FillListView()
        Try
            Profile_lviewProfiles.Items.Clear()
            ' Each item's Tag holds the profile object itself, which the save and remove methods
            ' read back. A failure on one profile skips only that profile.
            For Each tmpStruc As clsStrucProfile In colProfiles
                Try
                    If Len(Trim(tmpStruc.Name)) > 0 Then
                        Dim lvi As New ListViewItem
                        lvi.Text = tmpStruc.Name
                        If tmpStruc.Active = "1" Then
                            lvi.Checked = True
                        Else
                            lvi.Checked = False
                        End If
                        lvi.Tag = tmpStruc
                        Profile_lviewProfiles.Items.Add(lvi)
                    End If
                Catch
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Defaults for a new profile: active, all weekdays, DataType "3", LoggedOff "0". Times and
    ''' dates hold now and today as the HHmm and yyyyMMdd text that Profile_SaveOpenProfileData writes.
    ''' </summary>
    Private Sub Profile_AddNew(ByVal ProfileName As String)
        Dim lvi As ListViewItem
        Dim tmpStruc As New clsStrucProfile
        lvi = New ListViewItem
        tmpStruc.GUID = Guid.NewGuid.ToString
        tmpStruc.Active = "1"
        tmpStruc.Name = ProfileName
        tmpStruc.Align = "0"
        tmpStruc.DataType = "3"
        tmpStruc.DateAlways = "1"
        tmpStruc.Device = gDevice.Device
        tmpStruc.LoggedOff = "0"
        tmpStruc.Type = "0"
        tmpStruc.WeekDay = "0123456"
        tmpStruc.InternExtern = "2"
        tmpStruc.TimeAlways = "0"
        tmpStruc.StartTime = Format(Now, "HHmm")
        tmpStruc.EndTime = Format(Now, "HHmm")
        tmpStruc.StartDate = Format(Today, "yyyyMMdd")
        tmpStruc.EndDate = Format(Today, "yyyyMMdd")
        lvi.Text = tmpStruc.Name
        lvi.Tag = tmpStruc
        lvi.Checked = True
        Profile_lviewProfiles.Items.Add(lvi)
        lvi.Selected = True
    End Sub

    ''' <summary>
    ''' Builds a new active profile with its own GUID and the default new-profile name, copying the
    ''' base profile's settings field by field. The copy is added checked and selected. Any failure
    ''' is logged under "PROFILE" and nothing is added.
    ''' </summary>
    Private Sub Profile_CreateACopy(ByVal BaseProfile As clsStrucProfile)
        Dim lvi As ListViewItem
        Dim tmpStruc As New clsStrucProfile
        lvi = New ListViewItem
        Try
            tmpStruc.GUID = Guid.NewGuid.ToString
            tmpStruc.Active = "1"
            tmpStruc.Name = arrRes(SettingsBS.resvar, 934)
            tmpStruc.Align = BaseProfile.Align
            tmpStruc.DataType = BaseProfile.DataType
            tmpStruc.DateAlways = BaseProfile.DateAlways
            tmpStruc.TimeAlways = BaseProfile.TimeAlways
            tmpStruc.Device = BaseProfile.Device
            tmpStruc.LoggedOff = BaseProfile.LoggedOff
            tmpStruc.Type = BaseProfile.Type
            tmpStruc.WeekDay = BaseProfile.WeekDay
            tmpStruc.InternExtern = BaseProfile.InternExtern
            tmpStruc.StartTime = BaseProfile.StartTime
            tmpStruc.EndTime = BaseProfile.EndTime
            tmpStruc.StartDate = BaseProfile.StartDate
            tmpStruc.EndDate = BaseProfile.EndDate
            tmpStruc.DefaultTarget = BaseProfile.DefaultTarget
            tmpStruc.CallerInfo = BaseProfile.CallerInfo
            tmpStruc.InternExtern = BaseProfile.InternExtern
            tmpStruc.WindowsLocked = BaseProfile.WindowsLocked
            Try
                ' The copy gets its own ArrayList, so clearing or refilling one profile's DataList
                ' later does not change the other. The elements themselves are the same objects.
                tmpStruc.DataList = New ArrayList
                For Each DataListElement As Object In BaseProfile.DataList
                    tmpStruc.DataList.Add(DataListElement)
                Next
            Catch
            End Try
            lvi.Text = tmpStruc.Name
            lvi.Tag = tmpStruc
            lvi.Checked = True
            Profile_lviewProfiles.Items.Add(lvi)
            lvi.Selected = True
        Catch ex As Exception
            log_add("PROFILE", "Exception while copying a profile: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first profile item with the same GUID. Exit For must follow Remove, as with
    ''' phonebooks.
    ''' </summary>
    Private Sub Profile_Remove(ByVal ProfileToDelete As clsStrucProfile)
        Dim tmpStruc As New clsStrucProfile
        Try
            For Each lvi As ListViewItem In Profile_lviewProfiles.Items
                tmpStruc = CType(lvi.Tag, clsStrucProfile)
                If tmpStruc.GUID = ProfileToDelete.GUID Then
                    Profile_lviewProfiles.Items.Remove(lvi)
                    ' Resetting the stored index to -1 marks that no earlier selection remains
                    ' once the list has shrunk.
                    ProfileLastSelectedIndex = -1
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

#End Region

#Region "Backstage: Protocol Info"

    ''' <summary>
    ''' Each detected server is added as a combo entry, and repeated calls add duplicates. Only the
    ''' first server fills an empty box, so an existing choice is kept.
    ''' </summary>
    Public Sub BSServerDetection(ByVal strBSServer As String)
        Try
            Protocol_cboBackStageServer.Items.Add(strBSServer)
            If Protocol_cboBackStageServer.Text.Length = 0 Then Protocol_cboBackStageServer.Text = strBSServer
        Catch : End Try
    End Sub

#End Region

#Region "Backstage: Mailbox info"

    ''' <summary>
    ''' The same server is offered to both the UM and fax combos. Each has its own Try, so a failure
    ''' on one does not stop the other.
    ''' </summary>
    Public Sub UMServerDetection(ByVal strUMServer As String)

        Try
            Mailbox_cboUMServer.Items.Add(strUMServer)
            If Mailbox_cboUMServer.Text.Length = 0 Then Mailbox_cboUMServer.Text = strUMServer
        Catch : End Try

        Try
            Mailbox_cboFax.Items.Add(strUMServer)
            If Mailbox_cboFax.Text.Length = 0 Then Mailbox_cboFax.Text = strUMServer
        Catch : End Try

    End Sub

#End Region

#Region "MENUS"

#Region "   SmartObjectListboxContextMenu"

    Private Sub AddNewProfileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewProfileToolStripMenuItem.Click
        ' New profiles start with resource text 934 as their name, which is also the name
        ' Profile_CreateACopy gives copies.
        Profile_AddNew(arrRes(SettingsBS.resvar, 934))
    End Sub

#End Region

#End Region

#Region "FUNCTIONS"

#Region "   PresenceInfo"

    ''' <summary>
    ''' Makes sure the presence grid has rows, numbers them in column 0, and fills the message and
    ''' activity combo cells. Placeholders are added only to empty combo lists, so repeated calls
    ''' overwrite the entries in place instead of appending.
    ''' </summary>
    Private Sub PresenceInfo_FillGrid()
        ' An empty grid gets seven rows, one for each message slot filled below.
        If PresenceInfo_Grid.RowCount < 1 Then PresenceInfo_Grid.Rows.Add(7)
        Dim j As Int32
        For i As Integer = 0 To PresenceInfo_Grid.RowCount - 1
            With PresenceInfo_Grid.Rows(i)
                .Cells(0).Value = CStr(i)
                ' Only the first seven rows get a message list: six resource texts (160–165) plus
                ' the trimmed free-message text as the seventh entry. Both cell 1 and cell 2 must
                ' be combo cells, or the cast throws.
                If i < 7 Then
                    Dim cboMessage As DataGridViewComboBoxCell = CType(.Cells(1), DataGridViewComboBoxCell)
                    If cboMessage.Items.Count < 1 Then
                        For j = 0 To 6
                            cboMessage.Items.Add("")
                        Next
                    End If
                    cboMessage.Items(0) = arrRes(SettingsBS.resvar, 160)
                    cboMessage.Items(1) = arrRes(SettingsBS.resvar, 161)
                    cboMessage.Items(2) = arrRes(SettingsBS.resvar, 162)
                    cboMessage.Items(3) = arrRes(SettingsBS.resvar, 163)
                    cboMessage.Items(4) = arrRes(SettingsBS.resvar, 164)
                    cboMessage.Items(5) = arrRes(SettingsBS.resvar, 165)
                    cboMessage.Items(6) = PresenceInfo_txtFreeMessage.Text.Trim
                End If
                Try
                    .Cells(0).Value = CStr(i)
                Catch
                End Try
                Dim cboActivity As DataGridViewComboBoxCell = CType(.Cells(2), DataGridViewComboBoxCell)
                If cboActivity.Items.Count < 1 Then
                    For j = 0 To 2
                        cboActivity.Items.Add("")
                    Next
                End If
                ' Every row, including any beyond the seventh, gets the three activity texts from
                ' resources 175–177.
                cboActivity.Items(0) = arrRes(SettingsBS.resvar, 175)
                cboActivity.Items(1) = arrRes(SettingsBS.resvar, 176)
                cboActivity.Items(2) = arrRes(SettingsBS.resvar, 177)
            End With
        Next
    End Sub

#End Region

#End Region


End Class
