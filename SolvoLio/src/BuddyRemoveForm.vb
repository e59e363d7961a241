''' <summary>
''' Confirms and carries out the removal of either one buddy or a whole group of buddies from the
''' tree. The caller fills the public fields before showing the form: BuddyRemove for a single
''' entry, GroupTreeNode and isagroup for a group, and comefrom for where the request started. Load
''' sets the captions and decides which check boxes show. OK performs the removals through Buddies,
''' refreshes the help and closes the form.
''' </summary>
Public Class BuddyRemoveForm

    Public BuddyRemove As AllBuddies.strucBuddy
    Public GroupTreeNode As TreeNode
    Public comefrom As enmuComeFrom
    Public isagroup As Boolean

    Enum enmuComeFrom

        [FIELD]
        [LIST]
        [NULL]

    End Enum

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If isagroup Then

            ' One password check, made with the phonebook data of the buddy set by the caller,
            ' guards the whole group removal; if it fails, nothing is removed.
            If PasswordCheckUser(BuddyRemove.PhonebookData) Then

                For Each Group As TreeNode In GroupTreeNode.Nodes

                    ' Each child node's Tag holds its buddy record, and this field is reused, so
                    ' after the loop it holds the last child's record.
                    BuddyRemove = Group.Tag

                    Buddies.RemoveField(BuddyRemove)

                    If chkPhonebook.Checked Then
                        Buddies.RemovePhonebook(BuddyRemove)
                    End If

                Next

                ' The group node leaves the tree only after all of its children have been
                ' processed.
                MainWindow.BuddyTreeView.Nodes.Remove(GroupTreeNode)

            End If

        Else

            Buddies.RemoveField(BuddyRemove)

            If chkPhonebook.Enabled And chkPhonebook.Checked Then
                Buddies.RemovePhonebook(BuddyRemove)
            End If

            ' And binds tighter than Or, so this runs for any LIST request, or for a FIELD request
            ' with the list box checked, which Load sets for single entries.
            If comefrom = enmuComeFrom.LIST Or comefrom = enmuComeFrom.FIELD And chkList.Checked Then
                If PasswordCheckUser(BuddyRemove.PhonebookData) Then
                    Buddies.RemoveList(BuddyRemove)
                End If
            End If

        End If

        BuddyWindow.HelpCheck(0)

        Me.Close()

    End Sub

    Private Sub BuddyRemoveForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblBuddy.MaximumSize = New Size((Me.Width - 20), 100)

        Try
            ' A missing resource entry is swallowed and leaves the designer captions; the title
            ' borrows the delete menu item's text, without its ampersand and trailing ellipsis.
            Me.Text = arrRes(SettingsBS.resvar, 1310) & " - " & MainWindow.Buddylist_DeleteEntry.Text.Replace("&", "").Replace("...", "")
            chkList.Text = arrRes(SettingsBS.resvar, 1308)
            chkPhonebook.Text = arrRes(SettingsBS.resvar, 1309)
            cmdOK.Text = arrRes(SettingsBS.resvar, 30)
            cmdCancel.Text = arrRes(SettingsBS.resvar, 31)
        Catch
        End Try

        If isagroup Then

            chkList.Visible = True

            ' The resource text carries an xx1 placeholder, which is replaced with the group's
            ' name.
            lblBuddy.Text = arrRes(SettingsBS.resvar, 1305).Replace("xx1", GroupTreeNode.Text)

            chkList.Visible = False

            If GroupTreeNode.Nodes.Count > 0 Then

                chkPhonebook.Visible = True
                ' No list box is offered for a group, so nothing else enables this one.
                chkPhonebook.Enabled = True

                lblBuddy.Text = lblBuddy.Text & vbCrLf & vbCrLf & arrRes(SettingsBS.resvar, 1306)

            Else

                chkPhonebook.Visible = False

            End If

        Else

            chkList.Visible = False
            ' Checking the hidden box raises CheckedChanged when the value changes, and that
            ' enables the phonebook box, which OK tests before removing phonebook data.
            chkList.Checked = True
            chkPhonebook.Visible = True


        End If

    End Sub

    Private Sub chkList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkList.CheckedChanged

        chkPhonebook.Enabled = chkList.Checked

    End Sub
End Class
