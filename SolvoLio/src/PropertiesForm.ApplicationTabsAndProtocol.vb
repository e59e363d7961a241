' Keeps the application and protocol tabs of the properties form laid out and their options
' consistent. Resize handlers stretch group boxes to fill their tab page, less a fixed margin.
' Checkbox handlers keep the back-stage server controls enabled only while that option is on, and
' turn off the H323, TAPI modem and SIP options when the physical phone is chosen. Nested enums
' and a tag class describe phonebook sources, buddy settings rows and list view item data.
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

#Region "Types"
    Public Enum enumPhonebookPosition
        FILE = 0
        WEB = 1
        ''' <summary>
        ''' Every member has an explicit value, so reordering the members leaves the stored numbers
        ''' unchanged.
        ''' </summary>
        BPINTERN = 998
        CENTRAL = 2
        OLCONTACT = 3
        OLADRESSBOOK = 4
        LOTUSNOTES = 5
        DAVID = 6
        SQL = 7
        LDAP = 8
        EXCEL = 9
        ACCESS = 10
        ODBC = 11
        GOOGLE = 12
    End Enum

    Public Enum enumBuddyGeneralRow
        DiversionAllowed
        IdentificationBeforePickup
    End Enum

    Private Class strucBuddyListViewTag
        Public strTAG As String
        Public BackColor As Color
        Public Icon As Image
        Public IconFile As String
        Public ImageKeyDefault As String
    End Class
#End Region

    Private Sub Application_TabPage2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Application_TabPage2.Resize
        Try
            ' Sender is late-bound, so Height and Width are looked up at run time; a tab of 300 by
            ' 400 gives a group of 285 by 380, and any failure is silently ignored.
            Application_grpDDE.Height = sender.Height - 15
            Application_grpDDE.Width = sender.Width - 20
        Catch
        End Try
    End Sub

    Private Sub Application_TabPage1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Application_TabPage1.Resize
        Try
            Application_grpTrigger.Width = sender.Width - 20
            Application_grpWeb.Width = sender.Width - 20
        Catch

        End Try
    End Sub


    Private Sub Protocol_chkBackStageServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkBackStageServer.CheckedChanged
        Try
            ' Both controls follow the checkbox, so unchecking it also disables detection.
            Protocol_cmdDetectBSServer.Enabled = Protocol_chkBackStageServer.Checked
            Protocol_cboBackStageServer.Enabled = Protocol_chkBackStageServer.Checked
        Catch
        End Try
    End Sub

    Private Sub Protocol_chkPhysicalPhone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protocol_chkPhysicalPhone.CheckedChanged
        ' Only checking clears the other protocols; unchecking leaves them as they are.
        If sender.Checked Then
            Protocol_chkH323.Checked = False
            Protocol_chkTAPIModem.Checked = False
            Protocol_chkSIP.Checked = False
        End If
    End Sub

    Public Delegate Sub UMServerDetection_Delegate(ByVal strUMServer As String)
    Public Delegate Sub BSServerDetection_Delegate(ByVal strBSServer As String)
    Public Delegate Sub FillDevice_Delegate()
    Public Delegate Sub FillTSAPI_Delegate()

    Private Sub Panel_Phone_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Phone.Paint

    End Sub
End Class
