''' <summary>
''' Lets the user choose an existing profile to base a new one on, and reports the choice through
''' the shared gProfileBase and gProfileBaseOK. Load clears both values and fills the combo with a
''' resource-text entry followed by each name in colProfiles. OK copies the profile whose name
''' matches, giving the copy a new GUID. The first entry or an unmatched name sets gProfileBase to
''' Nothing, and Cancel clears both values. On close, a gProfileBase that is still Nothing is
''' replaced by a default profile.
''' </summary>
Public Class ProfileBaseForm

    Private Sub ProfileBaseForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' OK and Cancel both call Close, so this also runs after them; a Nothing left by
            ' either becomes this default, and only gProfileBaseOK then tells the two apart.
            If gProfileBase Is Nothing Then
                gProfileBase = New clsStrucProfile
                gProfileBase.GUID = System.Guid.NewGuid.ToString
                gProfileBase.Name = "Profile Base"
                gProfileBase.Active = "1"
                gProfileBase.Align = "0"
                gProfileBase.DataType = "3"
                gProfileBase.DateAlways = "1"
                gProfileBase.TimeAlways = "1"
                gProfileBase.Device = gDevice.Device
                gProfileBase.LoggedOff = "0"
                gProfileBase.Type = "0"
                gProfileBase.WeekDay = "0123456"
                gProfileBase.InternExtern = "2"
                gProfileBase.StartTime = CStr(Now)
                gProfileBase.EndTime = CStr(Now)
                gProfileBase.StartDate = CStr(Today)
                gProfileBase.EndDate = CStr(Today)
            End If
        Catch
        End Try
    End Sub

    Private Sub ProfileBaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sProfile As clsStrucProfile
        gProfileBase = Nothing
        gProfileBaseOK = False
        Try
            Me.Text = arrRes(SettingsBS.resvar, 958)
            Me.cboProfileBase.Items.Add(arrRes(SettingsBS.resvar, 937))
            Try
                For Each sProfile In colProfiles
                    Me.cboProfileBase.Items.Add(sProfile.Name)
                Next
            Catch
            End Try
            Me.cboProfileBase.SelectedIndex = 0
        Catch
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        gProfileBaseOK = False
        gProfileBase = Nothing
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim blnInit, blnOK As Boolean
        Dim sProfile As clsStrucProfile = Nothing
        ' This is set before matching, so it stays True even when no name matches and gProfileBase
        ' ends as Nothing.
        gProfileBaseOK = True
        Try
            ' Entry 0 is the resource text added in Load, not a profile; choosing it means
            ' starting from defaults.
            If Me.cboProfileBase.Text = Me.cboProfileBase.Items(0).ToString Then
                blnInit = True
            Else
                For Each sProfile In colProfiles
                    ' Matches by name, so with duplicate names the first in colProfiles wins.
                    If Me.cboProfileBase.Text = sProfile.Name Then
                        blnOK = True
                        Exit For
                    End If
                Next
            End If
            ' Without a match, sProfile still holds the last item looped over, so blnOK keeps that
            ' item from being copied.
            If Not blnInit And blnOK Then
                gProfileBase = New clsStrucProfile
                gProfileBase = CType(clsGeneral.ObjectCopy(sProfile), clsStrucProfile)
                ' The copy gets its own GUID so it is not confused with its source profile.
                gProfileBase.GUID = System.Guid.NewGuid.ToString
            Else
                gProfileBase = Nothing
            End If
        Catch
        End Try
        Me.Close()
    End Sub

End Class
