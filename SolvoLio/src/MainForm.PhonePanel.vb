' Builds the interface for a new communication line and switches the BS information area between
' editing and viewing. PhonePanel_Createf registers a hidden video panel in PhoneVideoPanelList.
' It uses the index it gets back to name that panel and a matching "Line" split button on
' ToolStripCommunication, then returns that index to the caller. InfoBS_EditShow does not depend
' on it: it only flips visibility, enabled and read-only flags on the InfoBS and Info controls and
' sets the edit button's caption from arrRes.
Option Explicit On

Imports System.IO.MemoryStream
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports System.Net.Mail
Imports System.Security.Permissions
Imports System.Management
Imports System.Security.Cryptography
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Data.Common
Imports Atapi.XLSImportExport
Imports JabraTelephonyAPI
Imports MCLHotkey

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "CommunicationDo"


    Public Function PhonePanel_Createf() As Integer
        Dim l As Integer
        Dim panel As New CustomPanelControl.CustomPanel, panel1 As New CustomPanelControl.CustomPanel
        Dim button As New Button, label As New Label, textbox As New TextBox
        Dim textbox1 As New TextBox, combo As New ComboBox, panelcomm As New CustomPanelControl.CustomPanel
        panel.Left = (-1000)
        panel.BackColor = GUIColor2
        panel.BackColor2 = Color.Gainsboro
        ' Dock Fill overrides the Left of -1000 set above once the panel sits in a container, so
        ' the panel fills the content area.
        panel.Dock = DockStyle.Fill
        panel.AutoSizeMode = AutoSizeMode.GrowAndShrink
        panel.GradientMode = CustomPanelControl.LinearGradientMode.Horizontal
        panel.HotAndClickColorEnabled = False
        ' panelParent is typed Object, so its Width below and its use as the CreateControl
        ' argument are resolved by late binding.
        Dim panelParent As Object = panel
        Dim pictureboxclose As New CustomPanelControl.CustomPanel
        pictureboxclose.Size = New System.Drawing.Size(16, 16)
        ' Places the 16x16 box 2 px in from the top-right corner at the panel's current width; a
        ' width of 200 gives x = 200 - 16 - 2 = 182. The Right/Top anchor keeps that offset when
        ' the panel resizes.
        pictureboxclose.Location = New System.Drawing.Point(panelParent.Width - pictureboxclose.Width - 2, 2)
        pictureboxclose.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        pictureboxclose.Name = "DelButton"
        pictureboxclose.GradientMode = CustomPanelControl.LinearGradientMode.Horizontal
        pictureboxclose.BackColor = Color.Transparent
        pictureboxclose.BackColor2 = Color.Transparent
        pictureboxclose.BackColorHot = Color.Transparent
        pictureboxclose.BackColorHot2 = GUIColor1
        pictureboxclose.BackColorClicked = GUIColorChecked
        pictureboxclose.BackColorClicked2 = Color.Transparent
        pictureboxclose.Curvature = 3
        pictureboxclose.HotAndClickColorEnabled = True
        pictureboxclose.BorderStyle = BorderStyle.None
        pictureboxclose.BorderColor = Color.Gray
        pictureboxclose.BorderWidth = 1
        pictureboxclose.CurveMode = CustomPanelControl.CornerCurveMode.TL_TR_BL_BR
        pictureboxclose.BringToFront()
        AddHandler pictureboxclose.Paint, AddressOf WindowsClosePaint

        textbox1.SendToBack()
        textbox1.BackColor = Light4Orange
        textbox1.ForeColor = Dark2SteelBlue
        textbox1.Location = New System.Drawing.Point(4, 17)
        ' Left 4 and width minus 8 leave a 4 px margin on each side, and the Left/Right anchor
        ' stretches the box with the panel.
        textbox1.Size = New System.Drawing.Size(panel.Width - 8, 10)
        panel.Font = New Font("Tahoma", 12, FontStyle.Regular)
        textbox1.Anchor = CType(System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
        textbox1.AllowDrop = True

        ' CreateControl returns the list index of the stored panel, and the next line reads the
        ' control back by that index to configure it.
        l = PhoneVideoPanelList.CreateControl(New CustomPanelControl.CustomPanel, panelParent)
        panel1 = CType(PhoneVideoPanelList(l), CustomPanelControl.CustomPanel)
        panel1.BorderStyle = BorderStyle.FixedSingle
        panel1.Curvature = 5
        panel1.BorderWidth = 2
        panel1.BorderColor = GUIColorBorder1
        panel1.BackColor = Color.Transparent
        panel1.BackColor2 = Color.Transparent
        panel1.GradientMode = CustomPanelControl.LinearGradientMode.ForwardDiagonal
        panel1.Location = New Point(0, 0)
        panel1.Size = New Size(1, 1)
        panel1.Anchor = (CType(AnchorStyles.Left Or AnchorStyles.Top, AnchorStyles))
        ' The video panel starts hidden at 1x1 px in the top-left corner of the parent.
        panel1.Visible = False
        panel1.BringToFront()

        PhoneVideoPanelList.SetControlName(l, "PhoneVideoPanel_" & l.ToString)
        Try
            button.FlatStyle = Windows.Forms.FlatStyle.Flat
            button.FlatAppearance.MouseOverBackColor = Color.Transparent
            button.FlatAppearance.BorderSize = 0
            button.Left = 0
            ' panelcomm is a newly created panel, so the button takes that panel's default size,
            ' and the four-side anchor makes it follow panelcomm's size.
            button.Width = panelcomm.Width
            button.Top = 0
            button.Height = panelcomm.Height
            button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            button.BackColor = Color.Transparent
            button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
            button.TextAlign = ContentAlignment.MiddleRight

            ' Exceptions in this block are swallowed. If any earlier step throws, the panel is not
            ' added to the content panel, yet l is still returned.
            ToolStripContainerM1.ContentPanel.Controls.Add(panel)

        Catch
        End Try
        Try

            Dim tsMenuItem1 As ToolStripSplitButton
            Dim objTag As strucButtonTag
            tsMenuItem1 = New ToolStripSplitButton
            objTag = New strucButtonTag
            ' The tag carries the line index, so handlers of the split button can tie it back to
            ' the video panel with the same index.
            objTag.CommIndex = l
            objTag.Name = "Line" & l
            tsMenuItem1.Name = "Line" & l
            ' Index 0 is captioned "New"; every other index is captioned "Line n".
            If l = 0 Then
                tsMenuItem1.Text = GUIBlankoffset4 & "New"
            Else
                tsMenuItem1.Text = GUIBlankoffset4 & "Line" & " " & l
            End If
            tsMenuItem1.Tag = objTag
            tsMenuItem1.Font = MyFonts.FontNormal
            tsMenuItem1.Padding = New System.Windows.Forms.Padding(40, 0, 0, 0)
            ToolStripCommunication.Items.Add(tsMenuItem1)
            tsMenuItem1.AutoSize = False
            tsMenuItem1.TextAlign = ContentAlignment.TopLeft
            tsMenuItem1.Width = Me.PanelL1.Width
            tsMenuItem1.Height = 24
            tsMenuItem1.DoubleClickEnabled = True
            ToolStripCommunication.Items.Add(tsMenuItem1)

        Catch ex As Exception
        End Try
        Return l
    End Function

#End Region

#Region "BS"

    ''' <summary>
    ''' isEdit True shows the text boxes and enables the check boxes for editing; False gives the
    ''' read-only view. Any exception silently skips the remaining steps.
    ''' </summary>
    Sub InfoBS_EditShow(ByVal isEdit As Boolean)
        Try

            InfoBS_llblCallMeOn.Visible = Not isEdit
            InfoBS_llblSMSTo.Visible = Not isEdit
            InfoBS_llblEmailTo.Visible = Not isEdit
            InfoBS_txtCallMeOn.Visible = isEdit
            InfoBS_txtSMSTo.Visible = isEdit
            InfoBS_txtEmailTo.Visible = isEdit
            InfoBS_llblCallMeOn.Visible = isEdit
            InfoBS_llblSMSTo.Visible = isEdit
            InfoBS_llblEmailTo.Visible = isEdit
            InfoBS_chkShowInfo.Visible = isEdit
            InfoBS_txtInfoBS.Visible = isEdit
            InfoBS_chkPopUp.Visible = isEdit

            InfoBS_chkEmailTo.Enabled = isEdit
            InfoBS_chkCallMeOn.Enabled = isEdit
            InfoBS_chkSMSTo.Enabled = isEdit
            InfoBS_chkPopUp.Enabled = isEdit
            InfoBS_chkShowInfo.Enabled = isEdit
            InfoBS_txtInfoBS.ReadOnly = Not isEdit

            ' In view mode each link label, the info text and its check box are visible only when
            ' the matching check box is checked, replacing the values assigned above. In edit mode
            ' all of them stay visible.
            If Not isEdit Then
                InfoBS_llblCallMeOn.Visible = InfoBS_chkCallMeOn.Checked
                InfoBS_llblSMSTo.Visible = InfoBS_chkSMSTo.Checked
                InfoBS_llblEmailTo.Visible = InfoBS_chkEmailTo.Checked
                InfoBS_txtInfoBS.Visible = InfoBS_chkShowInfo.Checked
                InfoBS_chkShowInfo.Visible = InfoBS_chkShowInfo.Checked
            End If
            Info_grpPredefinedInfo.Enabled = True
            ' With AutoCheck off, clicking a radio button does not change its checked state. The
            ' predefined choice therefore stays fixed in view mode while the group remains enabled
            ' and readable.
            Info_radPredef1.AutoCheck = isEdit
            Info_radPredef2.AutoCheck = isEdit
            Info_radPredef3.AutoCheck = isEdit
            Info_radPredef4.AutoCheck = isEdit
            Info_radPredef5.AutoCheck = isEdit
            Info_radPredef6.AutoCheck = isEdit
            Info_radPredef7.AutoCheck = isEdit
            Info_DateTimePicker1.Enabled = True
            Info_chkPredef.Enabled = isEdit
            FeatureEditButtonSaveClose.Visible = isEdit
            If isEdit Then
                ' The caption comes from arrRes with SettingsBS.resvar, using entry 1060 in edit
                ' mode and 1061 otherwise.
                FeatureEditButtonEdit.Text = arrRes(SettingsBS.resvar, 1060)
            Else
                FeatureEditButtonEdit.Text = arrRes(SettingsBS.resvar, 1061)
            End If
        Catch
        End Try
    End Sub

#End Region


End Class
