' Builds the right-click menu entry for one journal (call log) item and handles clicks on it.
' AddDevicesToContextMenu adds one top-level item for the journal tag. Its submenu depends on
' whether the item's phone data has an ID. Without an ID, it lists each local-database or Outlook
' phonebook, and JournalmenuPhonebook_Clicked adds the number to the chosen one. With an ID, one
' item leads to JournalmenuName_Clicked, which opens the existing entry. Each handler gets its
' data back by casting the sender's Tag, so the Tag type set here must match the handler's cast.
Imports SolvoLio.MySpeech
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "OUTLOOK MENU - JOURNAL LOG - RIGHT CLICK ON TIMELINE - AND OTHER EVENTS BASED ON THAT"
    Private Sub AddDevicesToContextMenu(ByVal JournalTag As modJournal.clsJournalTag, ByVal Ctxtmenustrip As ContextMenuStrip)
        Dim tsmi As ToolStripMenuItem = Nothing
        Dim HasID As Boolean

        Try
            tsmi = New System.Windows.Forms.ToolStripMenuItem
            tsmi.Font = MyFonts.FontNormal
            tsmi.Text = Books.UniqueStringTo(JournalTag.PhoneData)
            ' An empty ID means the number is not in any phonebook. If anything in this block
            ' throws before HasID is set, HasID stays False and the menu falls back to the
            ' add-to-phonebook submenu.
            If JournalTag.PhoneData.ID.Length > 0 Then
                Try
                    ' A failed icon lookup is ignored, so the item is still shown, just without an
                    ' image.
                    tsmi.Image = Books.GetAttributeImage(JournalTag.PhoneData.Attribute, True)
                Catch
                End Try

                tsmi.Font = New Font(tsmi.Font, FontStyle.Underline)
                HasID = True
            Else
            End If
        Catch
        End Try
        tsmi.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        tsmi.DropDown.BackColor = Ctxtmenustrip.BackColor

        ' The tag wraps the journal tag so JournalmenuName_Clicked can get it back from the
        ' clicked item.
        Dim sbt As New strucButtonTag
        sbt.UseOtherBackGroundInContextMenu = True
        sbt.MyObject = JournalTag
        sbt.TagType = "LABEL"
        tsmi.Tag = sbt


        Try
            If HasID = False Then
                Dim tsmiOnlyNumber As New ToolStripMenuItem
                tsmiOnlyNumber.Text = arrRes(SettingsBS.resvar, 1093)
                tsmiOnlyNumber.Font = Ctxtmenustrip.Font
                tsmi.DropDownItems.Add(tsmiOnlyNumber)
                tsmiOnlyNumber.DropDown.BackColor = Ctxtmenustrip.BackColor

                Try
                    ContextMenuAddToPhonebook.Items.Clear()

                    ' Only local-database and Outlook phonebooks are offered as targets.
                    ' Phonebooks with any other data source get no submenu item.
                    For Each pb As AllPhoneBooks.strucPhonebook In Books.colPhonebooks
                        Select Case pb.DataSource
                            Case AllPhoneBooks.enumDataSource.LocalDatabase, AllPhoneBooks.enumDataSource.MSOutlook
                                Dim pbdata As New AllPhoneBooks.clsPhonebookAndData
                                pbdata.Data = JournalTag.PhoneData
                                pbdata.Book = pb

                                Dim tsmi2 As New ToolStripMenuItem
                                ' The tag pairs the journal's phone data with the target book.
                                ' JournalmenuPhonebook_Clicked casts it back to
                                ' clsPhonebookAndData.
                                tsmi2.Tag = pbdata
                                tsmi2.Text = pb.Name
                                tsmi2.Name = pb.GUID

                                tsmi2.Font = Ctxtmenustrip.Font
                                tsmi2.BackColor = Color.WhiteSmoke
                                Select Case pb.DataSource
                                    Case AllPhoneBooks.enumDataSource.LocalDatabase

                                    Case AllPhoneBooks.enumDataSource.MSOutlook
                                        tsmi2.Image = ImageListMSOutlook16.Images("CONTACT")
                                End Select
                                tsmiOnlyNumber.DropDownItems.Add(tsmi2)
                                AddHandler tsmi2.Click, AddressOf JournalmenuPhonebook_Clicked
                        End Select
                    Next
                Catch

                End Try
            Else
                'Leggi il numero dalla rubrica cui appartiene
                Dim tsmiOnlyNumber As New ToolStripMenuItem
                tsmiOnlyNumber.Text = arrRes(SettingsBS.resvar, 1092)
                tsmiOnlyNumber.Font = Ctxtmenustrip.Font
                ' The sub-item gets its own tag, holding only the journal tag, because
                ' JournalmenuName_Clicked reads MyObject from it.
                sbt = New strucButtonTag
                sbt.MyObject = JournalTag
                tsmiOnlyNumber.Tag = sbt
                tsmi.DropDownItems.Add(tsmiOnlyNumber)
                AddHandler tsmiOnlyNumber.Click, AddressOf JournalmenuName_Clicked
            End If
        Catch
        End Try

        Try
            Ctxtmenustrip.Items.Add(tsmi)

            ' The top-level item also uses JournalmenuName_Clicked. That handler only opens a
            ' dialog when the phone data has a non-empty ID.
            AddHandler tsmi.Click, AddressOf JournalmenuName_Clicked
        Catch

        End Try

    End Sub

    Public Sub JournalmenuPhonebook_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim tsmi As ToolStripMenuItem

        Dim PbDat As AllPhoneBooks.clsPhonebookAndData
        Dim PBGuid As String
        Try
            ' A failed cast or a missing book makes the Catch exit quietly. An empty GUID also
            ' exits, so nothing is saved.
            tsmi = sender
            PbDat = tsmi.Tag
            PBGuid = PbDat.Book.GUID
            If PBGuid.Length < 1 Then Exit Sub
        Catch
            Exit Sub
        End Try

        Try
            ' ForcedSave is set before either branch runs, so it also holds for the Outlook path.
            PbDat.Data.ForcedSave = True

            Select Case PbDat.Book.DataSource
                Case AllPhoneBooks.enumDataSource.MSOutlook  ' OUTLOOK
                    Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' Connects to Outlook first, because the next line uses gobjNameSpace.
                    OutlookConnect(False, modOutlook.enumOLIntegration.ALL)
                    ' The new contact is created late-bound in the book's Outlook folder, then
                    ' given the journal's name and number as its business phone.
                    Dim objNewContact As Object = gobjNameSpace.GetFolderFromID(PbDat.Book.OutlookFolderID).Items.Add()
                    objNewContact.FullName = PbDat.Data.Name
                    objNewContact.BusinessTelephoneNumber = PbDat.Data.Number
                    objNewContact.Display()
                    Dim objInspector As Object = gobjOutlook.ActiveInspector()
                    objInspector.Display()

                Case AllPhoneBooks.enumDataSource.LocalDatabase

                    Try
                        ' Clears the grid selection first. Any error here is ignored, so the add
                        ' dialog still opens.
                        For Each r As DataGridViewRow In PbDat.Book.DataGrid.Rows
                            r.Selected = False
                        Next
                    Catch
                    End Try
                    ' Clearing the ID makes the dialog treat the data as a new entry rather than
                    ' an edit.
                    PbDat.Data.ID = ""
                    Books.OpenAddDialogbyBookGUID(PbDat.Data, PBGuid)
            End Select

        Catch
        End Try
        ' Runs after either branch, and after a failure, so the wait cursor set for Outlook is
        ' always reset.
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub JournalmenuName_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim tsmi As ToolStripMenuItem = sender
            Dim sbt As strucButtonTag = tsmi.Tag
            Dim JTag As modJournal.clsJournalTag = sbt.MyObject
            Dim PhDat As AllPhoneBooks.strucPhonebookData = JTag.PhoneData
            ' Without phonebook data, a new record is built from the journal's own name and
            ' number.
            If PhDat Is Nothing Then
                PhDat = New AllPhoneBooks.strucPhonebookData
                PhDat.Name = JTag.JournalData.Name
                PhDat.Number = JTag.JournalData.Number
            End If
            If PhDat.ID.Length > 0 Then Books.OpenEditDialogbyDataGUID(PhDat.ID)
        Catch
        End Try
    End Sub

#End Region


End Class
