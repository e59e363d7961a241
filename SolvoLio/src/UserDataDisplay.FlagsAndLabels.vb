' Shows a country flag for the phone number on this caller card and handles its clicks, tooltips
' and layout. A TextChanged on lblPhone calls clsGetFlag.GetFlag, which clears the old flag,
' aborts any running lookup and starts a worker thread running getFlagProc. getFlagProc turns the
' number into "+" form and finds its country code in garrListAreaCodeDomains. It then loads or
' downloads "<code>.png" and sets the image and tooltip back on the control's thread through
' Invoke. The remaining handlers place the customer-ID, second-phone and map labels, swap the
' general and address panels, and open the info window.
Imports System.Data.OleDb
Imports System.Net

Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading

Partial Public Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Per-lookup state holder; GetFlag writes PhoneNumber and objUserData before starting
    ''' threadFlag, and getFlagProc reads them on that thread.
    ''' </summary>
    Public Class clsGetFlag

        ''' <summary>
        ''' Handle of the running lookup, kept so the next GetFlag can abort it and only the newest
        ''' number's flag lands on the control.
        ''' </summary>
        Public threadFlag As Thread
        Public PhoneNumber As String = "" 'Number which requested to get a flag
        ''' <summary>
        ''' Target control; getFlagProc only touches its UI through Invoke because it runs on a
        ''' worker thread.
        ''' </summary>
        Public objUserData As UserDataDisplay
        'getFlagProc gets flag for actual PhoneNumber
        Private Sub getFlagProc()
            ' Created only when a download is needed, so the quits block disposes it only in that
            ' case.
            Dim oWC As WebClient = Nothing 'WebClient

            Dim boolGetFromDisk As Boolean = True
            Dim oNumberPlan As SolvoLioLocatorService.clsNumberPlan = Nothing
            Dim strFile As String
            Dim strFilePath As String
            Dim strURLPath As String
            Dim strURL As String

            Try
                ' The international prefix is swapped for "+", e.g. with prefix "00", "0049211..."
                ' becomes "+49211...".
                If PhoneNumber.StartsWith(SettingsBS.strPredigitsInternational) Then
                    PhoneNumber = "+" & PhoneNumber.Substring(SettingsBS.strPredigitsInternational.Length)
                    boolGetFromDisk = False
                End If


                ' The decision is rebuilt from the leading "+" alone, so only numbers in "+" form
                ' go on; national numbers jump to quits and show no flag.
                boolGetFromDisk = True
                If PhoneNumber.StartsWith("+") Then boolGetFromDisk = False


                If boolGetFromDisk = True Then
                    'Don't display flag
                    GoTo quits
                End If

                'Check number if already loaded
                If garrListAreaCodeDomains.Count = 0 Then read_CountryCodesAndTopLevelDomains()

                ' FlagMode 2 hides the flag for the home country: with strCountryCode "49", any
                ' "+49..." number stops here.
                If SettingsBS.FlagMode = 2 Then
                    If PhoneNumber.StartsWith("+" & SettingsBS.strCountryCode) Then
                        GoTo quits
                    End If
                End If

                'Get Domain out of TelefonNumber
                'Doesn't seem to be really working properly at the moment
                'e.g. works only with "0" in country code, but not with "+"
                'e.g. +49211, then should return only +49, but not +49211

                boolGetFromDisk = True

                Dim o As SolvoLioLocatorService.clsNumberPlan
                ' The first entry whose CountryCode prefixes the number wins, so the list order
                ' decides between overlapping codes such as "+1" and a longer code starting with
                ' "+1".
                For Each o In garrListAreaCodeDomains
                    If PhoneNumber.StartsWith(o.CountryCode) Then
                        boolGetFromDisk = False
                        oNumberPlan = o
                        Exit For
                    End If
                Next o

                If boolGetFromDisk = True Then
                    GoTo quits
                End If

                ' The file name comes from the matched code, not the full number, e.g. "+49"
                ' becomes "49.png" once the "+" is stripped.
                strFile = oNumberPlan.CountryCode & ".png"
                'No "+" in filename
                strFile = strFile.Replace("+", "")

                strURLPath = "http://www.flags-server.example/apps/BackStage/Online/Flags/"
                strURL = strURLPath & strFile
                strFilePath = appPath & "Flags\"
                ' A cached file skips the network; otherwise the folder under appPath is created,
                ' falling back to the temp folder if that fails.
                If Not File.Exists(strFilePath & strFile) Then
                    'Create directory if it doesn't exist
                    Try
                        If Directory.Exists(strFilePath) = False Then
                            Directory.CreateDirectory(strFilePath)
                        End If
                    Catch ex As Exception
                        'Try temp
                        Try
                            ' If even the temp folder cannot be made, the method returns at once
                            ' without a flag or log entry.
                            strFilePath = System.IO.Path.GetTempPath
                            If Directory.Exists(strFilePath) = False Then
                                Directory.CreateDirectory(strFilePath)
                            End If
                        Catch
                            Return
                        End Try
                    End Try

                    oWC = New WebClient

                    Try
                        ' A failed download into the chosen folder is retried once into the temp
                        ' folder; if that fails too, it is swallowed and Image.FromFile below
                        ' throws, which the outer Catch logs.
                        oWC.DownloadFile(strURL, strFilePath & strFile)
                    Catch ex As Exception
                        Try
                            strFilePath = System.IO.Path.GetTempPath
                            oWC.DownloadFile(strURL, strFilePath & strFile)
                        Catch

                        End Try

                    End Try
                End If

                ' The flag, like the tooltip below, is set on the control's thread.
                objUserData.Invoke(New MethodInvoker(Sub() objUserData.picFlag.Image = Image.FromFile(strFilePath & strFile)))

                'Save the name
                objUserData.Invoke(New MethodInvoker(AddressOf objUserData.FlagToolTip.RemoveAll))
                ' The country name goes to the tooltip through the control's
                ' objFlagTooltip_Delegate, after RemoveAll has cleared the old text.
                objUserData.Invoke(objUserData.objFlagTooltip_Delegate, oNumberPlan.Name)
            Catch ex As Exception
                log_add("FILE", "Cannot load country flag: " & ex.Message)
            End Try

' Reached by every GoTo skip and by normal completion; disposing here frees the WebClient whether
' or not a download happened.
quits:
            'Dispose
            Try
                If Not oWC Is Nothing Then oWC.Dispose()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Entry point, called from lblPhone_TextChanged; it ends at once when FlagMode is 0, and
        ''' for an empty number it only clears the flag.
        ''' </summary>
        Public Sub GetFlag(ByVal strPhoneNumber As String, ByRef UserData As UserDataDisplay)
            If SettingsBS.FlagMode = 0 Then
                'Nothing shall be displayed
                Exit Sub
            End If

            'reset current Image
            Try
                ' This clears the control from the previous call, since objUserData is set only
                ' further down; on the first call it is still Nothing, and the empty Catch
                ' swallows the error.
                objUserData.picFlag.Image = Nothing

                If objUserData.FlagToolTip Is Nothing Then objUserData.FlagToolTip = New System.Windows.Forms.ToolTip
                'remove current tooltip
                objUserData.FlagToolTip.RemoveAll()

            Catch ex As Exception
                'ignore
            End Try

            'Kill thread if being already run
            Try
                If Not threadFlag Is Nothing Then
                    ' Aborting the old lookup keeps a slow download for an earlier number from
                    ' overwriting the flag for the current one.
                    threadFlag.Abort()
                    'Reset handle
                    threadFlag = Nothing
                End If
            Catch
            End Try

            'Get flag - in thread
            Try
                ' Both shared fields must be set before Start, because getFlagProc reads them on
                ' the new thread.
                PhoneNumber = strPhoneNumber

                objUserData = UserData
                If PhoneNumber.Length = 0 Then
                    'Nothing more to do
                    Exit Sub
                End If
                threadFlag = New Thread(AddressOf getFlagProc)
                threadFlag.Start()
            Catch
            End Try
        End Sub
    End Class

    Private Delegate Sub FillWithData_Delegate(ByVal gotPhoneData As AllPhoneBooks.strucPhonebookData, ByVal UseWebLocator As Boolean)
    Private Delegate Sub AddtoPhoneBookWhenNotExisting_Delegate(ByVal gotPhoneData As AllPhoneBooks.strucPhonebookData)
    Private Delegate Sub OL_EnableIcons_Delegate()
    Public Delegate Sub FlagTooltip_Delegate(ByVal strCaption As String)

    Public Enum enumDataTyp
        Caller = 0
        Called = 1
        LastRedirection = 2
    End Enum

    Public Enum enumComeFrom
        Diversion = 0
        DiversionWindow = 1
        DeflectionWindow = 2
        ProfileRoutingBase = 3
        ProfileRoutingTarget = 4
        ' The names the phone book's Select/Close buttons use for the same callers.
        MainWindow = Diversion
        AlertWindow = DeflectionWindow
        PropertiesProfile = ProfileRoutingBase
        PropertiesFeature = ProfileRoutingTarget
    End Enum

    Public Enum enumExitBehaviour
        Cancel = 0
        CancelQuestion = 1
        Save = 2
        ' The editor's names for the same three behaviours.
        No_Save = Cancel
        Ask_for_save = CancelQuestion
        Force_save = Save
    End Enum

    Public Delegate Sub NameClickedEventHandler(ByVal PhoneData As AllPhoneBooks.strucPhonebookData)

#End Region

#Region "Form Handling"


    Private Sub Info_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Info.Click
        Dim objBuddy As AllBuddies.strucBuddy = Nothing

        Dim boolFound As Boolean = False
        Dim BudyObject As AllBuddies.clsBuddyUserDataRegister = Nothing

        Try
            'Get buddy object
            For Each BudyObject In Buddies.UserDataRegisterList
                ' The buddy is found by reference: the registration whose UserData is this very
                ' control.
                If BudyObject.UserData Is Me Then
                    boolFound = True
                    Exit For
                End If
            Next
            ' If no registration matches, objBuddy stays at its initial Nothing and is passed on
            ' that way to InfoBP_SetBoxes and CallerInfoControlSet.
            If boolFound = True Then objBuddy = BudyObject.Buddy
        Catch
        End Try

        Try

            'InfoPhoneData, or left PhoneData
            gInfoPhoneData = Me.PhoneData

            'Open Window 'Call Information'
            MainWindow.InfoWindowOpen(-1, -1, False)

            'Get text infos and set textboxes
            '---------------------------------
            'For Vodafone Business Portal

            Try
                'PBX: Vodafone Portal
                If SettingsBS.strPBX = "BP" Then
                    ' Sent only when strPBX is "BP": a comma-separated
                    ' "GETTEXTINFO,<key>,<number>,<server>" line ending in a carriage return.
                    oTCPConnection.SocketClient.Send("GETTEXTINFO," & strResponseKey & "," & gInfoPhoneData.Number & "," & gInfoPhoneData.Server & ControlChars.Cr)
                End If
            Catch
            End Try

            'Get all the infos over the same/reverse lookup in thread
            'Histories, Address, MAP
            'so far done in InfoBP_SetBoxes

            'Set Profile Button Name and Shortcuts
            Buddies.InfoBP_SetBoxes(objBuddy)

            'Display all Profile Buttons next to the window
            CallerInfoControlSet(objBuddy.InfoStringBS, MainWindow)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Info_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Info.MouseDown
        Try
            'Get the absolute position of the click (needed for the CallerRoutingMenu Window that pops up when the user clicks on a Name)
            'x and y in screen pixels where the user clicked
            Buddies.LastMouseClickPosition = Me.PointToScreen(e.Location)
        Catch

        End Try
    End Sub

    Private Sub ContextMenuItem_AddPicture_Click(sender As System.Object, e As System.EventArgs) Handles ContextMenuItem_AddPicture.Click
        OpenFileDialogPicture()
    End Sub

    Private Sub PictureBox1_Resize(sender As Object, e As System.EventArgs) Handles PictureBox1.Resize

    End Sub

    Private Sub PictureBox1_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles PictureBox1.Validating

    End Sub

    Private Sub UserDataDisplay_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Keeps the control inside the working area, e.g. Left 1800 and Width 300 on a
            ' 1920-wide area move Left to 1620.
            If (Me.Left + Me.Width) > clsGeneral.ScreenAllWorkingAreaSize().Width Then
                Me.Left = clsGeneral.ScreenAllWorkingAreaSize().Width - Me.Width
            End If

            If (Me.Top + Me.Height) > clsGeneral.ScreenAllWorkingAreaSize().Height Then
                Me.Top = clsGeneral.ScreenAllWorkingAreaSize().Height - Me.Height
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub lblCustomerID_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustomerID.MouseEnter
        'Show Tooltip (not disappearing until mouse leaves)
        Try
            ' Tooltip text is entry 984 of arrRes for SettingsBS.resvar with every "&" removed.
            CustomerIDToolTip.SetToolTip(lblCustomerID, arrRes(SettingsBS.resvar, 984).Replace("&", ""))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lblCustomerID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCustomerID.TextChanged
        Try
            ' Any non-blank ID rebuilds the tooltip with ShowAlways and shows it at once; a blank
            ' or whitespace-only ID just hides the label.
            If lblCustomerID.Text.Trim.Length > 0 Then
                'reinitialize
                Try
                    CustomerIDToolTip.Dispose()
                Catch ex As Exception

                End Try
                CustomerIDToolTip = New System.Windows.Forms.ToolTip
                CustomerIDToolTip.ShowAlways = True

                CustomerIDToolTip.SetToolTip(lblCustomerID, arrRes(SettingsBS.resvar, 984).Replace("&", ""))
                CustomerIDToolTip.Show(arrRes(SettingsBS.resvar, 984).Replace("&", ""), lblCustomerID)

                lblCustomerID.Visible = True
                lblCustomerID.BackColor = Color.Transparent
                lblCustomerID.BorderStyle = BorderStyle.None

                Try
                Catch ex As Exception

                End Try
            Else
                lblCustomerID.Visible = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lblCustomerID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustomerID.Click
        'Try to copy CustomerID to clipboard
        Try
            System.Windows.Forms.Clipboard.SetDataObject(lblCustomerID.Text)
            ' Confirmation stays for 3000 ms.
            CustomerIDToolTip.Show("Copied to Clipboard", lblCustomerID, 3000)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub lblCustomerID_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustomerID.Resize
        'Movefrom right to left
        'dynamicly only visible, if the name fits into the box

        Try
            If lblCustomerID.Text.Length > 15 And SettingsBS.resvar = 3 Then
                ' Right-aligns the label to txtName's right edge, e.g. panel 10, txtName.Left 5,
                ' width 200 and label width 80 give 10+5+200-80+6 = 141; the offset is 20 instead
                ' of 6 when the text is longer than 15 characters and resvar is 3.
                lblCustomerID.Left = CustomPanel1.Left + txtName.Left + txtName.Width - lblCustomerID.Width + 20
            Else
                lblCustomerID.Left = CustomPanel1.Left + txtName.Left + txtName.Width - lblCustomerID.Width + 6
            End If

            'Set Font
            lblCustomerID.Font = MyFonts.FontNormalBold
        Catch
        End Try
    End Sub

    Private Sub llblPhone2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llblPhone2.TextChanged
        Try
            If llblPhone2.Text.Length > 0 Then
                'Move to the right
                llblPhone2.Top = llblPhone.Top
                ' Puts the second number on the same row as the first, 15 pixels to its right; an
                ' empty text hides it instead.
                llblPhone2.Left = llblPhone.Left + llblPhone.Width + 15

                'Enable it
                llblPhone2.Visible = True
            Else
                llblPhone2.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lblDetailName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDetailName.TextChanged
    End Sub

    Private Sub TSButtonGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSButtonGeneral.Click
        Try
            ' sender is late-bound; the clicked button is checked and disabled so only the other
            ' tab can be pressed next.
            sender.checked = True
            TSButtonAddress.Checked = False
            sender.enabled = False
            TSButtonAddress.Enabled = True

            Panel2.Visible = False
            CustomPanel1.Visible = True
            picFlag.Visible = True
            ToolStrip1.Visible = True
            checkPictureVisibility()
        Catch
        End Try
    End Sub

    Private Sub TSButtonAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSButtonAddress.Click
        Try
            sender.checked = True
            TSButtonGeneral.Checked = False
            sender.enabled = False
            TSButtonGeneral.Enabled = True

            ' The address panel takes the general panel's place, 5 pixels higher, and fills the
            ' rest of the control's height and width.
            Panel2.Location = CustomPanel1.Location
            Panel2.Top = CustomPanel1.Top - 5
            Panel2.Height = Me.Height - Panel2.Top
            Panel2.Width = Me.Width - Panel2.Left - 2
            Panel2.Visible = True
            CustomPanel1.Visible = False
            picFlag.Visible = False
            ToolStrip1.Visible = False
            checkPictureVisibility()
        Catch
        End Try
    End Sub

    Private Sub txtAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress.TextChanged
        Try
            ' The map caption is entry 1531 for resvar with "&" removed, then a blank line and the
            ' address; the link shows only when the address is not blank.
            Map.Text = arrRes(SettingsBS.resvar, 1531).Replace("&", "") & vbNewLine & vbNewLine & txtAddress.Text
        Catch
        End Try

        Try
            If txtAddress.Text.Trim.Length > 0 Then
                Map.Visible = True
            Else
                Map.Visible = False
            End If
        Catch
            Map.Visible = False
        End Try
    End Sub

    Private Sub Map_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Map.Click
        'Call GoogleMaps
        Try
            Dim strTemp As String
            strTemp = txtAddress.Text
            ' CRLF pairs are replaced first so each becomes one space; lone CRs left over are then
            ' replaced too, before the text fills the [ADDRESS] placeholder of SettingsBS.URLMap.
            strTemp = strTemp.Replace(vbNewLine, " ")
            strTemp = strTemp.Replace(vbCr, " ")

            clsGeneral.ShellExecute(SettingsBS.URLMap.Replace("[ADDRESS]", strTemp), False)
        Catch

        End Try
    End Sub

    Private Sub ContextMenuItem_AddPictureHTTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuItem_AddPictureHTTP.Click
        OpenURLDialogPicture()
    End Sub

    ''' <summary>
    ''' Its signature matches FlagTooltip_Delegate, so it can be called through Invoke with one
    ''' caption string.
    ''' </summary>
    Private Sub SetFlagToolTip(ByVal strCaption As String)
        Dim objectToolTip(0) As Object

        Try
            FlagToolTip.SetToolTip(Me.picFlag, strCaption)
        Catch
        End Try
    End Sub

    Private Sub lblPhone_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPhone.TextChanged
        Try
            ' Any change of the label's text starts a new lookup, but the number passed is
            ' cboPhone's text, not lblPhone's.
            objGetFlag.GetFlag(cboPhone.Text, Me)
        Catch
        End Try
    End Sub

End Class
