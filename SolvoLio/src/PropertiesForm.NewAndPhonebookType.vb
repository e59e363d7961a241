' Partial form code that edits phonebook definitions. Selecting a phonebook in the list first
' saves the book being edited. It then clears every source-specific input and fills the inputs for
' the new book's data source. It also picks the matching entry in the type combo, which lays out
' the general group for that type through the type combo's handler. The two handlers share
' PhonebookCurrent and PhonebookLastSelectedIndex, and the field-mapping tab is added only for
' sources that map database or directory columns.
Imports System.Management
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Web
Imports System.ComponentModel
Imports JabraTelephonyAPI
Imports DirectX.Capture
Imports SolvoLio.AllPhoneBooks
Imports Google.Contacts
Imports Google.GData.Client
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

    Dim HeaderProperties As New clsHeaderTemplate
    Dim HeaderLabel As New Label
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to the events of this toolbar and of
    ''' the record timer below.
    ''' </summary>
    Public WithEvents UMToolStrip As New clsToolStripEx
    Dim UMTSI_Record As New System.Windows.Forms.ToolStripButton
    Dim UMTSI_Stop As New System.Windows.Forms.ToolStripButton
    Dim UMTSI_Play As New System.Windows.Forms.ToolStripButton
    Dim UMTSI_Save As New System.Windows.Forms.ToolStripButton
    Dim UMTSI_Clear As New System.Windows.Forms.ToolStripButton
    Public WithEvents UMTSI_Record_Timer As New System.Windows.Forms.Timer
    Dim TT_SIP_chkQualityAEC As New System.Windows.Forms.ToolTip
    Dim TT_SIP_chkQualityAGC As New System.Windows.Forms.ToolTip
    Dim TT_SIP_chkQualityCNG As New System.Windows.Forms.ToolTip
    Dim TT_SIP_chkQualityVAD As New System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Each delegate is created once with the form and wraps one of the form's detection or fill
    ''' methods, so that method can be passed on or invoked through the delegate.
    ''' </summary>
    Public objBSServerDetection_Delegate As New BSServerDetection_Delegate(AddressOf BSServerDetection)
    Dim objUMServerDetection_Delegate As New UMServerDetection_Delegate(AddressOf UMServerDetection)
    Public objFillTSAPI_Delegate As New FillTSAPI_Delegate(AddressOf FillTSAPI)
    Dim objFillDevice_Delegate As New FillDevice_Delegate(AddressOf FillDevice)
    Dim SettingsBS_Saved As New clsStructINISettings

    Dim intBuddyPhotoBehaviour As Integer = 0
    Dim intBuddyTextAlignment As Integer = 1

    'Phonebook
    Dim ProfileLastSelectedIndex As Integer = -1
    ''' <summary>
    ''' A value of -1 means no book has been loaded into the editor yet, so a first selection of
    ''' index 0 is not mistaken for a repeat of the same item.
    ''' </summary>
    Dim PhonebookLastSelectedIndex As Integer = -1

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads the selected phonebook into the editor. The order matters: save the outgoing book,
    ''' remember the new index, reset all inputs, then fill only the inputs that belong to the new
    ''' book's data source. The book itself comes from the Tag of the list item.
    ''' </summary>
    Private Sub Phonebook_lviewPhonebooks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_lviewPhonebooks.SelectedIndexChanged
        Dim phb As AllPhoneBooks.strucPhonebook
        Dim FieldPhoneData As AllPhoneBooks.clsFieldPhoneData
        Dim i As Integer = 0
        Dim lwItem As ListViewItem
        Dim lwSelected As ListViewItem

        ' With nothing selected, the whole editor is hidden and the remove command is disabled.
        ' PhonebookLastSelectedIndex keeps its old value here.
        If Phonebook_lviewPhonebooks.SelectedItems.Count <= 0 Then
            Phonebook_TabControl.Visible = False
            Phonebook_ContextMenuStrip.Items("RemovePhonebookToolStripMenuItem").Enabled = False
        Else
            Phonebook_TabControl.Visible = True
            Phonebook_ContextMenuStrip.Items("RemovePhonebookToolStripMenuItem").Enabled = True

            lwSelected = Phonebook_lviewPhonebooks.SelectedItems(0)
            ' Re-selecting the same row returns early, so any edits still on screen are neither
            ' saved twice nor overwritten by a reload.
            If PhonebookLastSelectedIndex = lwSelected.Index Then
                Exit Sub
            End If

            'save the old phonebook data if necessary
            If PhonebookCurrent IsNot Nothing Then
                ' The outgoing book's on-screen values are written back before any input is reset
                ' below; reversing the order would save the cleared values instead.
                Phonebook_SaveOpenPhonebookData(PhonebookCurrent)
            End If

            ' Switching always starts on the first tab, because the field tab may be removed when
            ' the type changes.
            Phonebook_TabControl.SelectTab(0)
            PhonebookLastSelectedIndex = lwSelected.Index

            phb = lwSelected.Tag

            PhonebookCurrent = phb

            Try
                ' Speech is enabled only when the main window's speech list exists. If reading it
                ' throws, speech is disabled and the book's Speech flag is cleared before it is
                ' shown. If it is merely Nothing, the checkbox keeps its current Enabled state.
                If MainWindow.SpeechListBox1 IsNot Nothing Then
                    Phonebook_chkSpeech.Enabled = True
                End If
            Catch ex As Exception
                Phonebook_chkSpeech.Enabled = False
                phb.Speech = False
            End Try

            Phonebook_txtPhonebookName.Text = phb.Name
            Phonebook_chkSpeech.Checked = phb.Speech
            Phonebook_chkSynch.Checked = phb.SynchAtStartup
            Phonebook_chkPopup.Checked = phb.PopUp

            ' Every source-specific input is reset to its default first, so no value from the
            ' previously shown book survives when the new book uses another source. The LDAP port
            ' defaults to 389, the standard LDAP port.
            Phonebook_cboFilename.Text = ""
            Phonebook_txtUrl.Text = ""
            Phonebook_txtUrlSearch.Text = ""
            Phonebook_txtUrlSearchName.Text = ""
            Phonebook_txtOLFolderID.Text = ""
            Phonebook_txtOLFolderName.Text = ""
            Phonebook_txtLNFolderName.Text = ""
            Phonebook_txtDavidFolderName.Text = ""

            Phonebook_txtLDAPUser.Text = ""
            Phonebook_txtLDAPPW.Text = ""
            Phonebook_txtLDAPServer.Text = ""
            Phonebook_txtLDAPPort.Text = "389"
            Phonebook_txtLDAPDN.Text = ""
            Phonebook_txtLDAPFilter.Text = ""
            Phonebook_txtLDAPSizeLimit.Text = "0"
            Phonebook_txtLDAPPageSize.Text = "0"

            Phonebook_chkCutTrunkAccessCode.Checked = False

            Phonebook_cboExcelFileName.Text = ""
            Phonebook_cboExcelSheetName.Text = ""
            Phonebook_cboExcelSheetName.Items.Clear()

            Phonebook_cboODBCName.Items.Clear()
            ' Each combo's Text is reset inside its own Try, so a failure on one combo does not
            ' stop the remaining inputs from being cleared.
            Try
                Phonebook_cboODBCName.Text = ""
            Catch ex As Exception
            End Try

            Phonebook_cboODBCTableName.Items.Clear()
            Try
                Phonebook_cboODBCTableName.Text = ""
            Catch ex As Exception
            End Try


            Phonebook_txtODBCUser.Text = ""
            Phonebook_txtODBCPW.Text = ""

            Phonebook_cboSQLServer.Items.Clear()
            Try
                Phonebook_cboSQLServer.Text = ""
            Catch ex As Exception

            End Try

            Phonebook_cboSQLDatabase.Items.Clear()
            Try
                Phonebook_cboSQLDatabase.Text = ""
            Catch ex As Exception
            End Try

            Phonebook_cboSQLTable.Items.Clear()
            Try
                Phonebook_cboSQLTable.Text = ""
            Catch ex As Exception
            End Try

            Phonebook_txtSQLUser.Text = ""
            Phonebook_txtSQLPW.Text = ""

            Phonebook_cboFieldName1.Text = ""
            Phonebook_cboFieldName2.Text = ""
            Phonebook_cboFieldName3.Text = ""
            Phonebook_cboFieldAddress1.Text = ""
            Phonebook_cboFieldAddress2.Text = ""
            Phonebook_cboFieldAddress3.Text = ""
            Phonebook_cboFieldAddress4.Text = ""
            Phonebook_cboFieldEmail.Text = ""
            Phonebook_cboFieldTSAPIServer.Text = ""
            Phonebook_cboFieldID.Text = ""
            Phonebook_lviewFieldPhone.Items.Clear()

            Phonebook_cmdFieldRemove.Enabled = False

            ' The data source picks a type-combo entry by position: 0 file, 1 URL, 2 GmailCOM, 3
            ' Outlook, 4 Outlook Express, 5 Lotus Notes, 6 DavidSphone, 7 SQL Server, 8 LDAP, 9
            ' Excel, 10 Access, 11 ODBC, 12 Google. Setting Text to an entry's text selects that
            ' entry; when the index changes, this runs the type handler that lays out the group.
            Select Case phb.DataSource
                Case enumDataSource.Filename
                    Phonebook_cboType.Text = Phonebook_cboType.Items(0).ToString
                    ' The stored file path is shown shortened relative to the application data
                    ' folder rather than as the full path.
                    Phonebook_cboFilename.Text = clsGeneral.ShortenFileName(phb.FileName, appPathData)

                Case enumDataSource.Url
                    Phonebook_cboType.Text = Phonebook_cboType.Items(1).ToString
                    Phonebook_txtUrl.Text = phb.URL
                    Phonebook_txtUrlSearch.Text = phb.URLSearch
                    Phonebook_txtUrlSearchName.Text = phb.URLSearchName
                    Phonebook_chkAutolink.Checked = phb.AutoLink
                    Phonebook_chkACDLoggedOn.Checked = phb.ACDLoggedOn
                    Phonebook_chkOpenBrowser.Checked = phb.OpenBrowser
                Case enumDataSource.GmailCOM
                    Phonebook_cboType.Text = Phonebook_cboType.Items(2).ToString
                Case enumDataSource.SQLServerCE
                    ' Position BPINTERN (998, PropertiesForm.ApplicationTabsAndProtocol.vb) is not in the type list, so no
                    ' type is selected; saving then keeps the book's data source (.6.vb:89-104).
                    Phonebook_cboType.SelectedIndex = -1
                    Phonebook_chkCutTrunkAccessCode.Checked = phb.CutTrunkAccessCode

                Case enumDataSource.msOutlook
                    Phonebook_cboType.Text = Phonebook_cboType.Items(3).ToString
                    Phonebook_txtOLFolderID.Text = phb.OutlookFolderID
                    Phonebook_txtOLFolderName.Text = phb.OutlookFolderName

                Case enumDataSource.OutlookExpress
                    Phonebook_cboType.Text = Phonebook_cboType.Items(4).ToString
                    Phonebook_txtOLFolderID.Text = phb.OutlookFolderID
                    Phonebook_txtOLFolderName.Text = phb.OutlookFolderName
                Case enumDataSource.msLotusNotes
                    Phonebook_cboType.Text = Phonebook_cboType.Items(5).ToString
                    Phonebook_txtLNFolderName.Text = phb.LotusNotesFolderName
                Case enumDataSource.DavidSphone
                    Phonebook_cboType.Text = Phonebook_cboType.Items(6).ToString
                    Phonebook_txtDavidFolderName.Text = phb.DavidFolderName
                Case enumDataSource.msSQLServer
                    Phonebook_cboType.Text = Phonebook_cboType.Items(7).ToString
                    Phonebook_cboSQLServer.Text = phb.SQLServerName
                    Phonebook_cboSQLDatabase.Text = phb.SQLDatabase
                    Phonebook_cboSQLTable.Text = phb.SQLTable
                    Phonebook_txtSQLUser.Text = phb.SQLUser
                    Phonebook_txtSQLPW.Text = phb.SQLPW

                    Phonebook_cboFieldName1.Text = phb.FieldName1
                    Phonebook_cboFieldName2.Text = phb.FieldName2
                    Phonebook_cboFieldName3.Text = phb.FieldName3
                    Phonebook_cboFieldAddress1.Text = phb.FieldAddress1
                    Phonebook_cboFieldAddress2.Text = phb.FieldAddress2
                    Phonebook_cboFieldAddress3.Text = phb.FieldAddress3
                    Phonebook_cboFieldAddress4.Text = phb.FieldAddress4
                    Phonebook_cboFieldEmail.Text = phb.FieldEmail
                    Phonebook_cboFieldTSAPIServer.Text = phb.FieldTSAPIServer
                    Phonebook_cboFieldID.Text = phb.FieldID

                    Phonebook_chkCutTrunkAccessCode.Checked = phb.CutTrunkAccessCode

                Case enumDataSource.LDAPServer
                    Phonebook_cboType.Text = Phonebook_cboType.Items(8).ToString
                    Phonebook_txtLDAPServer.Text = phb.LDAPServerName
                    Phonebook_txtLDAPDN.Text = phb.LDAPDN
                    Phonebook_txtLDAPPort.Text = phb.LDAPPort
                    Phonebook_txtLDAPFilter.Text = phb.LDAPFilter
                    Phonebook_txtLDAPUser.Text = phb.LDAPUser
                    Phonebook_txtLDAPPW.Text = phb.LDAPPW
                    ' A stored limit of 0 is shown as an empty box rather than 0. For example,
                    ' page size 0 shows blank, and page size 500 shows 500.
                    If phb.LDAPSizeLimit = 0 Then
                        Phonebook_txtLDAPSizeLimit.Text = ""
                    Else
                        Phonebook_txtLDAPSizeLimit.Text = phb.LDAPSizeLimit
                    End If
                    If phb.LDAPPageSize = 0 Then
                        Phonebook_txtLDAPPageSize.Text = ""
                    Else
                        Phonebook_txtLDAPPageSize.Text = phb.LDAPPageSize
                    End If


                    ' The column-name mapping is filled only for the sources that read named
                    ' columns or attributes: SQL Server, LDAP, Excel, Access and ODBC.
                    Phonebook_cboFieldName1.Text = phb.FieldName1
                    Phonebook_cboFieldName2.Text = phb.FieldName2
                    Phonebook_cboFieldName3.Text = phb.FieldName3
                    Phonebook_cboFieldAddress1.Text = phb.FieldAddress1
                    Phonebook_cboFieldAddress2.Text = phb.FieldAddress2
                    Phonebook_cboFieldAddress3.Text = phb.FieldAddress3
                    Phonebook_cboFieldAddress4.Text = phb.FieldAddress4
                    Phonebook_cboFieldEmail.Text = phb.FieldEmail
                    Phonebook_cboFieldTSAPIServer.Text = phb.FieldTSAPIServer
                    Phonebook_cboFieldID.Text = phb.FieldID

                Case enumDataSource.MSExcel
                    Phonebook_cboType.Text = Phonebook_cboType.Items(9).ToString
                    Phonebook_cboExcelFileName.Text = phb.ExcelFileName
                    Phonebook_cboExcelSheetName.Text = phb.ExcelSheetName

                    Phonebook_cboFieldName1.Text = phb.FieldName1
                    Phonebook_cboFieldName2.Text = phb.FieldName2
                    Phonebook_cboFieldName3.Text = phb.FieldName3
                    Phonebook_cboFieldAddress1.Text = phb.FieldAddress1
                    Phonebook_cboFieldAddress2.Text = phb.FieldAddress2
                    Phonebook_cboFieldAddress3.Text = phb.FieldAddress3
                    Phonebook_cboFieldAddress4.Text = phb.FieldAddress4
                    Phonebook_cboFieldEmail.Text = phb.FieldEmail
                    Phonebook_cboFieldTSAPIServer.Text = phb.FieldTSAPIServer
                    Phonebook_cboFieldID.Text = phb.FieldID

                Case enumDataSource.MSAccess
                    Phonebook_cboType.Text = Phonebook_cboType.Items(10).ToString

                    Phonebook_cboAccessFileName.Text = phb.AccessFileName
                    Phonebook_cboAccessTableName.Text = phb.AccessTableName
                    Phonebook_cboFieldName1.Text = phb.FieldName1
                    Phonebook_cboFieldName2.Text = phb.FieldName2
                    Phonebook_cboFieldName3.Text = phb.FieldName3
                    Phonebook_cboFieldAddress1.Text = phb.FieldAddress1
                    Phonebook_cboFieldAddress2.Text = phb.FieldAddress2
                    Phonebook_cboFieldAddress3.Text = phb.FieldAddress3
                    Phonebook_cboFieldAddress4.Text = phb.FieldAddress4
                    Phonebook_cboFieldEmail.Text = phb.FieldEmail
                    Phonebook_cboFieldTSAPIServer.Text = phb.FieldTSAPIServer
                    Phonebook_cboFieldID.Text = phb.FieldID

                Case enumDataSource.ODBC
                    Phonebook_cboType.Text = Phonebook_cboType.Items(11).ToString
                    Phonebook_cboODBCName.Text = phb.ODBCName
                    Phonebook_cboODBCTableName.Text = phb.ODBCTableName
                    Phonebook_txtODBCUser.Text = phb.ODBCUser
                    Phonebook_txtODBCPW.Text = phb.ODBCPW
                    Phonebook_cboFieldName1.Text = phb.FieldName1
                    Phonebook_cboFieldName2.Text = phb.FieldName2
                    Phonebook_cboFieldName3.Text = phb.FieldName3
                    Phonebook_cboFieldAddress1.Text = phb.FieldAddress1
                    Phonebook_cboFieldAddress2.Text = phb.FieldAddress2
                    Phonebook_cboFieldAddress3.Text = phb.FieldAddress3
                    Phonebook_cboFieldAddress4.Text = phb.FieldAddress4
                    Phonebook_cboFieldEmail.Text = phb.FieldEmail
                    Phonebook_cboFieldTSAPIServer.Text = phb.FieldTSAPIServer
                    Phonebook_cboFieldID.Text = phb.FieldID
                Case enumDataSource.GoogleContacts
                    Phonebook_cboType.Text = Phonebook_cboType.Items(12).ToString
                    Phonebook_txtGoogleUser.Text = phb.GoogleUser
                    Phonebook_txtGooglePW.Text = phb.GooglePW

                ' An unrecognised data source falls back to the first type entry, the file type.
                Case Else
                    Phonebook_cboType.Text = Phonebook_cboType.Items(0).ToString
            End Select

            Try
                ' The phone-field list is rebuilt only for the same column-mapped sources. Each
                ' item keeps its field object in Tag so later edits or removal can reach it. The
                ' icon and tooltip come from the field's attribute. Any exception, for example
                ' from a list that is Nothing, stops the loop and leaves the items added so far.
                Select Case phb.DataSource
                    Case enumDataSource.LDAPServer, enumDataSource.msSQLServer, enumDataSource.MSExcel, enumDataSource.MSAccess, enumDataSource.ODBC
                        For Each FieldPhoneData In phb.arrFieldPhoneList
                            lwItem = New ListViewItem
                            lwItem.Tag = FieldPhoneData
                            lwItem.Text = FieldPhoneData.FieldName

                            lwItem.ImageKey = Books.GetAttributeImageKey(FieldPhoneData.Attribute)
                            lwItem.ToolTipText = Books.GetAttributeText(FieldPhoneData.Attribute)

                            Phonebook_lviewFieldPhone.Items.Add(lwItem)
                        Next
                End Select
            Catch ex As Exception
            End Try

        End If
    End Sub

    Private Sub Phonebook_cmdBrowseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Re-lays out the general group whenever the phonebook type changes. Rows sit 47 pixels apart,
    ''' each label 16 pixels above its input: label/input pairs at y 21/37, 68/84, 115/131 and
    ''' 162/178, then extra inputs at y 199 and 220. Each branch shows only its own controls and
    ''' places them in these slots.
    ''' </summary>
    Private Sub Phonebook_cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phonebook_cboType.SelectedIndexChanged
        Dim ctrl As Control
        Dim ptLabel1 As New Point(11, 21)
        Dim ptControl1 As New Point(13, 37)
        Dim ptLabel2 As New Point(11, 68)
        Dim ptControl2 As New Point(13, 84)
        Dim ptLabel3 As New Point(11, 115)
        Dim ptControl3 As New Point(13, 131)
        Dim ptLabel4 As New Point(11, 162)
        Dim ptControl4 As New Point(13, 178)
        Dim ptControl5 As New Point(13, 199)
        Dim ptControl6 As New Point(13, 220)
        Dim strControlName As String
        Dim pntTemp As Point

        Phonebook_cmdOLFolderName.Visible = False

        ' Every control in the group is first re-enabled and hidden, and the group itself is
        ' hidden, so each branch starts from a blank layout and shows only what it needs.
        For Each ctrl In Phonebook_grpGeneral.Controls
            ctrl.Enabled = True
            ctrl.Visible = False
        Next

        Phonebook_grpGeneral.Visible = False
        Phonebook_chkSpeech.Enabled = True

        Try
            ' The field-mapping tab is removed here and added back only by the column-mapped
            ' branches. Any exception from the removal is ignored.
            Phonebook_TabControl.TabPages.Remove(FieldPage)
        Catch ex As Exception
        End Try

        strControlName = Phonebook_cboType.Text

        ' The selected type is matched by comparing the combo's text with each entry's text by
        ' position. There is no branch for entry 2. Neither is there one for a text that matches
        ' no entry, such as an empty one, so in those cases the group stays hidden.
        If strControlName = Phonebook_cboType.Items(0).ToString Then
            Phonebook_lblFilename.Visible = True
            Phonebook_lblFilename.Location = ptLabel1
            Phonebook_cboFilename.Visible = True
            Phonebook_cboFilename.Location = ptControl1

            Phonebook_grpGeneral.Visible = True
        ElseIf strControlName = Phonebook_cboType.Items(1).ToString Then
            Phonebook_lblUrl.Visible = True
            Phonebook_lblUrl.Location = ptLabel1
            Phonebook_txtUrl.Visible = True
            Phonebook_txtUrl.Location = ptControl1

            Phonebook_lblUrlSearch.Visible = True
            Phonebook_lblUrlSearch.Location = ptLabel2
            Phonebook_txtUrlSearch.Visible = True
            Phonebook_txtUrlSearch.Location = ptControl2

            Phonebook_lblUrlSearchName.Visible = True
            Phonebook_lblUrlSearchName.Location = ptLabel3

            Phonebook_chkAutolink.Visible = True
            Phonebook_chkAutolink.Location = ptControl4
            ' The ACD checkbox shares slot y 199 with the open-browser checkbox but is kept
            ' hidden. Its Enabled state still follows the PBX setting, true only when strPBX is
            ' "BP".
            Phonebook_chkACDLoggedOn.Visible = False
            Phonebook_chkACDLoggedOn.Location = ptControl5

            If SettingsBS.strPBX = "BP" Then
                Phonebook_chkACDLoggedOn.Enabled = True
            Else
                Phonebook_chkACDLoggedOn.Enabled = False
            End If


            Phonebook_chkOpenBrowser.Visible = True
            Phonebook_chkOpenBrowser.Location = ptControl5

            Phonebook_txtUrlSearchName.Visible = True
            Phonebook_txtUrlSearchName.Location = ptControl3


            Phonebook_llWebBooks.Visible = True
            ' The web-books link is right-aligned under the search-name box. With a box 300 wide
            ' and 20 high and a link 80 wide, it lands at x 13+300-80 = 233, y 131+20+2 = 153.
            pntTemp = New Point(ptControl3.X + Phonebook_txtUrlSearchName.Width - Phonebook_llWebBooks.Width, ptControl3.Y + Phonebook_txtUrlSearchName.Height + 2)
            Phonebook_llWebBooks.Location = pntTemp

            ' Speech output is not offered for URL phonebooks. The other branches keep it enabled
            ' because of the reset at the top.
            Phonebook_chkSpeech.Enabled = False

            Phonebook_grpGeneral.Visible = True

            'Outlook
        ElseIf strControlName = Phonebook_cboType.Items(3).ToString Then
            Phonebook_lblOLFolderName.Visible = True
            Phonebook_lblOLFolderName.Location = ptLabel1
            Phonebook_txtOLFolderName.Visible = True
            Phonebook_txtOLFolderName.Location = ptControl1
            Phonebook_cmdOLFolderName.Visible = True
            ' The folder-picker button takes the second label slot, and the synch and popup
            ' checkboxes follow at y 115 and 136. This stacks them tightly rather than using the
            ' 47-pixel rows.
            Phonebook_cmdOLFolderName.Location = ptLabel2
            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel3
            Phonebook_chkPopup.Visible = True
            Phonebook_chkPopup.Location = New Point(11, 136)

            Phonebook_grpGeneral.Visible = True

            'Outlook Express
        ElseIf strControlName = Phonebook_cboType.Items(4).ToString Then
            Phonebook_lblOLFolderName.Visible = True
            Phonebook_lblOLFolderName.Location = ptLabel1

            Phonebook_txtOLFolderName.Visible = True
            Phonebook_txtOLFolderName.Location = ptControl1

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel2

            Phonebook_chkPopup.Visible = True
            Phonebook_chkPopup.Location = New Point(11, 88)
            Phonebook_lblRemark.Visible = True
            Phonebook_lblRemarkText.Visible = True
            ' The underline is applied by creating a new Font from the current one each time this
            ' branch runs. The remark text is limited to the group width minus 90 pixels; a height
            ' of 0 leaves it free to grow downward.
            Phonebook_lblRemark.Font = New Font(Phonebook_lblRemark.Font, FontStyle.Underline)
            Phonebook_lblRemark.Location = New Point(6, 200)
            Phonebook_lblRemarkText.Location = New Point(8, 220)
            Phonebook_lblRemarkText.MaximumSize = New Size(Phonebook_grpGeneral.Width - 90, 0)

            Phonebook_grpGeneral.Visible = True

            'Lotus Notes
        ElseIf strControlName = Phonebook_cboType.Items(5).ToString Then
            Phonebook_lblLNFolderName.Visible = True
            Phonebook_lblLNFolderName.Location = ptLabel1

            Phonebook_txtLNFolderName.Visible = True
            Phonebook_txtLNFolderName.Location = ptControl1

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel2

            Phonebook_grpGeneral.Visible = True

            'DavidSphone
        ElseIf strControlName = Phonebook_cboType.Items(6).ToString Then
            Phonebook_lblDavidFolderName.Visible = True
            Phonebook_lblDavidFolderName.Location = ptLabel1

            Phonebook_txtDavidFolderName.Visible = True
            Phonebook_txtDavidFolderName.Location = ptControl1

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel2

            Phonebook_grpGeneral.Visible = True

            'SQL
        ElseIf strControlName = Phonebook_cboType.Items(7).ToString Then
            ' For the panel-based types, the panel is docked to the top of the group with a fixed
            ' height, and the checkboxes are moved below it. For SQL Server, with a panel 220
            ' high, the cut-trunk checkbox goes to y 250 and synch to y 270.
            ptLabel1 = New Point(15, 250)
            Phonebook_chkCutTrunkAccessCode.Location = ptLabel1
            Phonebook_chkCutTrunkAccessCode.Visible = True

            ptLabel2 = New Point(15, 270)
            ' Only the column-mapped types (SQL Server, LDAP, Excel, Access and ODBC) add the
            ' field-mapping tab back after the removal above.
            Phonebook_TabControl.TabPages.Add(FieldPage)

            Phonebook_PanelSQL1.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)
            Phonebook_PanelSQL1.Height = 220
            Phonebook_PanelSQL1.Dock = DockStyle.Top
            Phonebook_PanelSQL1.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel2

            Phonebook_grpGeneral.Visible = True

            'LDAP
        ElseIf strControlName = Phonebook_cboType.Items(8).ToString Then

            ' The LDAP panel is 230 high, so the synch checkbox is placed at y 260, just below it.
            ptLabel1 = New Point(15, 260)
            Phonebook_TabControl.TabPages.Add(FieldPage)


            Phonebook_PanelLDAP1.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)
            Phonebook_PanelLDAP1.Height = 230
            Phonebook_PanelLDAP1.Dock = DockStyle.Top
            Phonebook_PanelLDAP1.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel1

            Phonebook_grpGeneral.Visible = True

            'Excel
        ElseIf strControlName = Phonebook_cboType.Items(9).ToString Then
            ' The Excel panel is only 100 high, so the synch checkbox moves up to y 130.
            ptLabel1 = New Point(15, 130)
            Phonebook_TabControl.TabPages.Add(FieldPage)


            Phonebook_PanelExcel1.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)
            Phonebook_PanelExcel1.Height = 100
            Phonebook_PanelExcel1.Dock = DockStyle.Top
            Phonebook_PanelExcel1.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel1

            Phonebook_grpGeneral.Visible = True

            'Access
        ElseIf strControlName = Phonebook_cboType.Items(10).ToString Then
            ptLabel1 = New Point(15, 130)
            Phonebook_TabControl.TabPages.Add(FieldPage)

            Phonebook_PanelAccess1.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)
            Phonebook_PanelAccess1.Height = 100
            Phonebook_PanelAccess1.Dock = DockStyle.Top
            Phonebook_PanelAccess1.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel1

            Phonebook_grpGeneral.Visible = True

            'ODBC
        ElseIf strControlName = Phonebook_cboType.Items(11).ToString Then
            ' The ODBC panel is 180 high, and the synch checkbox is placed at y 220 below it.
            ptLabel1 = New Point(15, 220)
            Phonebook_TabControl.TabPages.Add(FieldPage)

            Phonebook_PanelODBC1.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)
            Phonebook_PanelODBC1.Height = 180
            Phonebook_PanelODBC1.Dock = DockStyle.Top
            Phonebook_PanelODBC1.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel1

            Phonebook_grpGeneral.Visible = True

            'Google Contacts
        ElseIf strControlName = Phonebook_cboType.Items(12).ToString Then

            ' Google is the only panel moved into the group in code. It gets no field tab, and its
            ' synch checkbox uses the third label slot at y 115, just under the 90-high panel,
            ' rather than the point assigned on this line.
            ptLabel1 = New Point(15, 220)

            Phonebook_PanelGoogle.Margin = New System.Windows.Forms.Padding(0, 20, 0, 0)

            Phonebook_PanelGoogle.Dock = DockStyle.Top
            Phonebook_PanelGoogle.Height = 90
            Phonebook_PanelGoogle.Parent = Phonebook_grpGeneral
            Phonebook_PanelGoogle.Visible = True

            Phonebook_chkSynch.Visible = True
            Phonebook_chkSynch.Location = ptLabel3

            Phonebook_grpGeneral.Visible = True
        Else
        End If

    End Sub

End Class
