' Builds the buddy field: a grid of maxrow × maxcol cells in the buddy window's lower panel, where
' each cell can show one buddy. Each cell carries a strucBuddy in its Tag and a set of hidden
' status icons. Cells are created in row-major order, so a cell's zero-based position in
' CellPanelList equals (row − 1) × maxcol + (column − 1). Initiate_BuddyField rebuilds the tree
' and the grid, then matches buddies to cells by their Row and Column. A separate routine builds
' the same grid shape as a TableLayoutPanel, and another fills a phonebook copy/move menu.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing
Imports system.Text
Imports System.Windows.Forms
Imports System.Security.Permissions

Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Imports ATAPI

Imports ATAPI.Constants
Imports BackStage_DDEHelper
Imports System.Management
Imports ATAPI.ATAPI
Imports System.Net.NetworkInformation
Imports RelocatePanel

Imports Microsoft.Win32


Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads the buddy tree from the group collection and rebuilds the cell grid. It then places
    ''' each buddy whose Row and Column fall inside the grid into the matching cell. Buddies
    ''' positioned beyond the current grid size get −1 for row, column and cell index.
    ''' </summary>
    Public Sub Initiate_BuddyField()
        Dim Buddy As AllBuddies.strucBuddy
        Dim CellCount As Integer
        Dim Cell As CustomPanelControl.CustomPanel
        Dim CellFontStyle As FontStyle
        Dim ColumnIndex, CellIndex, RowIndex As Integer
        Dim GroupNode, BuddyNode As TreeNode

        Try
            ' The tree is refilled from gcolBuddyGroups. Errors are swallowed, so a failure part
            ' way leaves only the groups added so far.
            modApplication.MainWindow.BuddyTreeView.Nodes.Clear()
            For Each GroupItem As TreeNode In modApplication.gcolBuddyGroups
                modApplication.MainWindow.BuddyTreeView.Nodes.Add(GroupItem)
            Next
        Catch ex As Exception
        End Try

        ' The panel is hidden while cells are created and resized, so it does not show a
        ' half-built grid.
        modApplication.BuddyWindow.Panel2.Visible = False
        CellsInPanel_Create()
        CellsInPanel_Resize()
        modApplication.BuddyWindow.Panel2.Visible = True

        ' CellCount counts cells in the same row-major order CellsInPanel_Create uses. For
        ' example, with maxcol = 4, row 2, column 3 gives CellCount 7 and CellIndex 6.
        CellCount = 0
        For RowIndex = 1 To modApplication.SettingsBS.maxrow
            For ColumnIndex = 1 To modApplication.SettingsBS.maxcol
                CellCount += 1
                CellIndex = CellCount - 1
                ' Every buddy in every group is checked against each cell, so the work grows with
                ' cells × buddies. If two buddies share a row and column, the one met later
                ' overwrites the cell's Tag and text.
                For Each GroupNode In BuddyTreeView.Nodes
                    For Each BuddyNode In GroupNode.Nodes
                        Try
                            ' A node whose Tag cannot be converted throws here and is skipped by
                            ' the empty Catch.
                            Buddy = CType(BuddyNode.Tag, AllBuddies.strucBuddy)
                            If Buddy.Row = RowIndex AndAlso Buddy.Column = ColumnIndex Then
                                Cell = CType(CellPanelList(CellIndex), CustomPanelControl.CustomPanel)
                                Cell.Tag = Buddy
                                Cell.ForeGroundText = Buddy.BuddyName
                                ' Bold and italic combine as flags. Bold alone gives Bold, italic
                                ' alone gives Regular Or Italic (Italic), and both give Bold Or
                                ' Italic.
                                CellFontStyle = FontStyle.Regular
                                If modApplication.SettingsBS.fontboldvar Then CellFontStyle = FontStyle.Bold
                                If modApplication.SettingsBS.fontitalicvar Then CellFontStyle = CellFontStyle Or FontStyle.Italic
                                Cell.Font = New Font(modApplication.SettingsBS.fontnamevar, modApplication.SettingsBS.fontsizevar, CellFontStyle)
                                Buddy.SetColorOfResolved()
                                Buddy.CellListIndex = CellIndex
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Next
        Next

        ' Runs after placement. A buddy whose Row or Column exceeds the grid, for example after
        ' maxrow was reduced, is marked as unplaced with −1 values.
        For Each GroupNode In BuddyTreeView.Nodes
            For Each BuddyNode In GroupNode.Nodes
                Try
                    Buddy = CType(BuddyNode.Tag, AllBuddies.strucBuddy)
                    If Buddy.Row > modApplication.SettingsBS.maxrow Or Buddy.Column > modApplication.SettingsBS.maxcol Then
                        Buddy.Row = -1
                        Buddy.Column = -1
                        Buddy.CellListIndex = -1
                    End If
                Catch ex As Exception
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the drop-down of tsmiOwner with one item per file-backed phonebook, skipping
    ''' ExcludeThisBook. The owner item is disabled when nothing was added.
    ''' </summary>
    Public Sub FillPhonebooksDropDownCopyMove(ByVal tsmiOwner As ToolStripMenuItem, Optional ByVal ExcludeThisBook As AllPhoneBooks.strucPhonebook = Nothing)
        Dim Book As AllPhoneBooks.strucPhonebook
        Dim BookItem As ToolStripMenuItem

        Try
            tsmiOwner.DropDownItems.Clear()
            ' Copies the back colour of the Phonebook_CopyMove drop-down so every copy/move menu
            ' looks alike.
            tsmiOwner.DropDown.BackColor = Phonebook_CopyMove.DropDown.BackColor
            For Each Book In modApplication.Books.colPhonebooks
                ' IsNot compares references. With the default Nothing no book is excluded, and
                ' only the very same book object as ExcludeThisBook is skipped.
                If Book IsNot ExcludeThisBook Then
                    ' Only books with the File data source are offered. Every other data source
                    ' falls through the Select without adding an item.
                    Select Case Book.DataSource
                        Case AllPhoneBooks.enumDataSource.File
                            BookItem = New ToolStripMenuItem()
                            ' The book's GUID is stored in both Tag and Name, so the click handler
                            ' and a lookup by key can identify the chosen book.
                            BookItem.Tag = Book.GUID
                            BookItem.Text = Book.Name
                            BookItem.Name = Book.GUID
                            tsmiOwner.DropDownItems.Add(BookItem)
                    End Select
                End If
            Next
        Catch ex As Exception
        End Try

        ' Covers both an empty or fully excluded list and a failure in the loop before any item
        ' was added.
        If tsmiOwner.DropDownItems.Count < 1 Then
            tsmiOwner.Enabled = False
        Else
            tsmiOwner.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lays out a TableLayoutPanel with maxrow rows and maxcol columns of equal percentage size.
    ''' Each slot gets a gradient CustomPanel. Unlike CellsInPanel_Create, it does not clamp maxrow
    ''' or maxcol to at least 1.
    ''' </summary>
    Public Sub Initiate_BuddyField2()
        Dim Cell As CustomPanelControl.CustomPanel
        Dim CellToolStrip As ToolStrip = Nothing

        BuddyFieldLayout.SuspendLayout()
        ' Row and column styles are appended to whatever styles the panel already holds. They are
        ' not cleared first.
        BuddyFieldLayout.RowCount = modApplication.SettingsBS.maxrow
        BuddyFieldLayout.ColumnCount = modApplication.SettingsBS.maxcol
        BuddyFieldLayout.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
        BuddyFieldLayout.BackColor = Color.Transparent
        BuddyFieldLayout.AutoSize = False
        BuddyFieldLayout.AutoSizeMode = AutoSizeMode.GrowAndShrink
        BuddyFieldLayout.Dock = DockStyle.Fill
        BuddyFieldLayout.Parent = modApplication.BuddyWindow.Panel2

        Dim ColumnIndex, RowIndex As Integer
        Dim NewColumnStyle As ColumnStyle
        Dim NewRowStyle As RowStyle

        For RowIndex = 0 To modApplication.SettingsBS.maxrow - 1
            NewRowStyle = New RowStyle()
            NewRowStyle.SizeType = SizeType.Percent
            ' Int truncates the share. With maxrow = 3, each row gets 33 percent, not 33.33.
            NewRowStyle.Height = Int(100 / modApplication.SettingsBS.maxrow)
            BuddyFieldLayout.RowStyles.Add(NewRowStyle)
        Next

        For ColumnIndex = 0 To modApplication.SettingsBS.maxcol - 1
            NewColumnStyle = New ColumnStyle()
            NewColumnStyle.SizeType = SizeType.Percent
            NewColumnStyle.Width = Int(100 / modApplication.SettingsBS.maxcol)
            BuddyFieldLayout.ColumnStyles.Add(NewColumnStyle)
        Next

        ' The layout panel stays hidden and layout is suspended while cells are added. It is shown
        ' again only after ResumeLayout.
        BuddyFieldLayout.Visible = False

        For RowIndex = 0 To modApplication.SettingsBS.maxrow - 1
            For ColumnIndex = 0 To modApplication.SettingsBS.maxcol - 1
                Cell = New CustomPanelControl.CustomPanel()
                Cell.Curvature = 2
                Cell.GradientMode = CustomPanelControl.LinearGradientMode.Vertical
                Cell.BackColor = Color.Transparent
                Cell.BackColor2 = Color.PowderBlue
                Cell.BorderStyle = BorderStyle.FixedSingle
                Cell.Dock = DockStyle.Fill
                Cell.BackColorHot = Color.Gold
                Cell.BackColorHot2 = Color.Transparent
                Cell.HotAndClickColorEnabled = True
                Cell.Controls.Add(CellToolStrip)
                ' The overload places the cell in the given column and row instead of the next
                ' free slot.
                BuddyFieldLayout.Controls.Add(Cell, ColumnIndex, RowIndex)
            Next
        Next

        Cell = Nothing
        BuddyFieldLayout.ResumeLayout()
        BuddyFieldLayout.Visible = True
    End Sub

    ''' <summary>
    ''' Clears the six control lists and fills the lower panel with maxrow × maxcol absolutely
    ''' positioned cells, filling each row left to right. Each cell gets its own call-state,
    ''' diversion, info, calendar, ACD checkbox and logged-in controls as children, all but the
    ''' call-state icon hidden. Each cell holds an unplaced placeholder buddy.
    ''' </summary>
    Public Sub CellsInPanel_Create()
        Dim CellLeft As Integer = 0
        Dim CellTop As Integer = 0
        Dim Buddy As AllBuddies.strucBuddy
        Dim CellCount, CellHeight As Integer
        Dim Cell As New CustomPanelControl.CustomPanel()
        Dim CellWidth As Integer
        Dim CheckACD As CheckBox
        Dim ColumnIndex, ControlIndex, RowIndex As Integer
        Dim CellParent As Object
        Dim PicCalendar As PictureBox
        Dim PicCallState As New PictureBox()
        Dim PicDiversion As New PictureBox()
        Dim PicInfo As New PictureBox()
        PicCalendar = New PictureBox()
        Dim PicLogged As New PictureBox()
        CheckACD = New CheckBox()

        ' The lists are emptied first so the cell indices of the new grid start again from the
        ' beginning.
        CellPanelList.RemoveAllControls()
        CellPicCallState.RemoveAllControls()
        CellPicDiversion.RemoveAllControls()
        CellPicInfo.RemoveAllControls()
        CellPicCalendar.RemoveAllControls()
        CellCheckACD.RemoveAllControls()
        CellPicLogged.RemoveAllControls()

        Dim CellToolTip As ToolTip

        ' Zero or negative settings are raised to 1 and written back into the settings. This keeps
        ' the divisions below from dividing by zero.
        If modApplication.SettingsBS.maxrow <= 0 Then modApplication.SettingsBS.maxrow = 1
        If modApplication.SettingsBS.maxcol <= 0 Then modApplication.SettingsBS.maxcol = 1

        ' Integer division here would truncate, but / yields a Double and CInt rounds it half to
        ' even. Panel height 500 with 3 rows gives 166.67 → 167, so the rows total 501. Width 250
        ' with 4 columns gives 62.5 → 62.
        CellHeight = CInt(modApplication.BuddyWindow.Panel2.Height / modApplication.SettingsBS.maxrow)
        CellWidth = CInt(modApplication.BuddyWindow.Panel2.Width / modApplication.SettingsBS.maxcol)

        CellCount = 0
        For RowIndex = 1 To modApplication.SettingsBS.maxrow
            For ColumnIndex = 1 To modApplication.SettingsBS.maxcol
                Try
                    ' Counted before CreateControl, so CellListIndex below is the row-major
                    ' position even when an earlier cell threw.
                    CellCount += 1
                    ControlIndex = CellPanelList.CreateControl(New CustomPanelControl.CustomPanel(), modApplication.BuddyWindow.Panel2)
                    Cell = CType(CellPanelList(ControlIndex), CustomPanelControl.CustomPanel)
                    Cell.Top = CellTop
                    Cell.Left = CellLeft
                    Cell.Width = CellWidth
                    Cell.Height = CellHeight
                    Cell = CType(CellPanelList(ControlIndex), CustomPanelControl.CustomPanel)
                    Cell.BorderStyle = BorderStyle.FixedSingle
                    ' The placeholder has Row and Column −1, meaning no buddy. Its CellListIndex
                    ' is the cell's position, which Initiate_BuddyField later uses to address
                    ' CellPanelList.
                    Buddy = New AllBuddies.strucBuddy()
                    Buddy.Row = -1
                    Buddy.Column = -1
                    Buddy.CellListIndex = CellCount - 1
                    Cell.Tag = Buddy
                    Cell.AllowDrop = True
                    Cell.Curvature = 0
                    Cell.BorderColor = Color.DarkGray
                    Cell.BackColor = Color.Transparent
                    Cell.BackColor2 = Color.Transparent
                    Cell.BackColorHot = Cell.BackColor2
                    Cell.BackColorHot2 = Cell.BackColor
                    Cell.BackColorClicked = modGUI.GUIColorChecked
                    Cell.BackColorClicked2 = Color.WhiteSmoke
                    Cell.HotAndClickColorEnabled = False
                    Cell.Font = modGUI.MyFonts.FontNormal
                    Cell.GradientMode = CustomPanelControl.LinearGradientMode.BackwardDiagonal
                    Cell.Repaint()
                    ' Cell names carry the index returned by CreateControl, for example Cell_0 for
                    ' the first cell.
                    CellPanelList.SetControlName(ControlIndex, "Cell_" & ControlIndex.ToString())

                    ' Every status control below is created with this cell as its parent, so it
                    ' moves and is clipped with the cell.
                    CellParent = CellPanelList(ControlIndex)

                    ControlIndex = CellPicCallState.CreateControl(New PictureBox(), CellParent)
                    PicCallState = CType(CellPicCallState(ControlIndex), PictureBox)
                    PicCallState.Left = 2
                    PicCallState.Width = 32
                    PicCallState.Height = 32
                    ' Anchors the 32×32 call-state icon 2 px above the bottom-left corner. For a
                    ' 167 px cell its Top is 133.
                    PicCallState.Top = Cell.Height - PicCallState.Height - 2
                    PicCallState.BackColor = Color.Transparent
                    PicCallState.BringToFront()
                    PicCallState.Refresh()
                    CellPicCallState.SetControlName(ControlIndex, "PicCallState_" & ControlIndex.ToString())

                    ControlIndex = CellPicDiversion.CreateControl(New PictureBox(), CellParent)
                    PicDiversion = CType(CellPicDiversion(ControlIndex), PictureBox)
                    PicDiversion.Top = PicCallState.Top
                    ' The hidden 24×24 icons form a row on the same top line. Each starts 6 px
                    ' after the previous one, so diversion is at x 6, info at 36 and calendar at
                    ' 66.
                    PicDiversion.Left = 6
                    PicDiversion.Width = 24
                    PicDiversion.Height = 24
                    PicDiversion.BackColor = Color.Transparent
                    PicDiversion.Cursor = Cursors.Hand
                    PicDiversion.Image = ImageListGeneral16.Images("DIVERSION")
                    PicDiversion.BringToFront()
                    PicDiversion.Refresh()
                    PicDiversion.Visible = False
                    CellPicDiversion.SetControlName(ControlIndex, "PicDiversion_" & ControlIndex.ToString())

                    ControlIndex = CellPicInfo.CreateControl(New PictureBox(), CellParent)
                    PicInfo = CType(CellPicInfo(ControlIndex), PictureBox)
                    PicInfo.Top = PicCallState.Top
                    PicInfo.Left = PicDiversion.Left + PicDiversion.Width + 6
                    PicInfo.Width = 24
                    PicInfo.Height = 24
                    PicInfo.BackColor = Color.Transparent
                    PicInfo.Cursor = Cursors.Hand
                    PicInfo.BringToFront()
                    PicInfo.Refresh()
                    PicInfo.Visible = False
                    CellPicInfo.SetControlName(ControlIndex, "PicInfo_" & ControlIndex.ToString())

                    ControlIndex = CellPicCalendar.CreateControl(New PictureBox(), CellParent)
                    PicCalendar = CType(CellPicCalendar(ControlIndex), PictureBox)
                    PicCalendar.Top = PicCallState.Top
                    PicCalendar.Left = PicInfo.Left + PicInfo.Width + 6
                    PicCalendar.Width = 24
                    PicCalendar.Height = 24
                    PicCalendar.BackColor = Color.Transparent
                    PicCalendar.Cursor = Cursors.Hand
                    PicCalendar.BringToFront()
                    PicCalendar.Refresh()
                    PicCalendar.Visible = False
                    CellPicCalendar.SetControlName(ControlIndex, "PicCalendar_" & ControlIndex.ToString())

                    ControlIndex = CellCheckACD.CreateControl(New CheckBox(), CellParent)
                    CheckACD = CType(CellCheckACD(ControlIndex), CheckBox)
                    CheckACD.Top = PicCallState.Top
                    ' The 16×16 ACD checkbox sits at x 8, within the area the diversion icon uses.
                    ' It starts hidden like the other overlays.
                    CheckACD.Left = 8
                    CheckACD.Width = 16
                    CheckACD.Height = 16
                    CheckACD.BackColor = Color.Transparent
                    ' A failure while creating the tooltip is swallowed, so the checkbox is still
                    ' finished and named.
                    Try
                        CellToolTip = New ToolTip()
                        CellToolTip.AutoPopDelay = 5000
                        CellToolTip.InitialDelay = 1000
                        CellToolTip.ReshowDelay = 500
                        CellToolTip.ShowAlways = True
                        ' The tooltip text is resource entry 181 in the selected language, with
                        ' every "&" removed so none shows in the tip.
                        CellToolTip.SetToolTip(CheckACD, modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 181).Replace("&", ""))
                    Catch ex As Exception
                    End Try
                    CheckACD.BringToFront()
                    CheckACD.Refresh()
                    CheckACD.Visible = False
                    CellCheckACD.SetControlName(ControlIndex, "CheckACD_" & ControlIndex.ToString())

                    ControlIndex = CellPicLogged.CreateControl(New PictureBox(), CellParent)
                    PicLogged = CType(CellPicLogged(ControlIndex), PictureBox)
                    PicLogged.Top = Cell.Height - PicLogged.Height - 2
                    PicLogged.Width = 32
                    PicLogged.Height = 32
                    ' After sizing, the 32×32 logged-in icon is placed 6 px past the right edge
                    ' and 5 px past the bottom. The cell clips it, so only its upper-left part
                    ' shows in the corner.
                    PicLogged.Left = Cell.Width - PicLogged.Width + 6
                    PicLogged.Top = Cell.Height - PicLogged.Height + 5
                    PicLogged.BackColor = Color.Transparent
                    Try
                        CellToolTip = New ToolTip()
                        CellToolTip.AutoPopDelay = 5000
                        CellToolTip.InitialDelay = 1000
                        CellToolTip.ReshowDelay = 500
                        CellToolTip.ShowAlways = True
                        ' Same pattern as the ACD tooltip, using resource entry 1076 with
                        ' ampersands stripped.
                        CellToolTip.SetToolTip(PicLogged, modResourceLoad.arrRes(modApplication.SettingsBS.resvar, 1076).Replace("&", ""))
                    Catch ex As Exception
                    End Try
                    PicLogged.BringToFront()
                    PicLogged.Refresh()
                    PicLogged.Visible = False
                    CellPicLogged.SetControlName(ControlIndex, "PicLogged_" & ControlIndex.ToString())

                    ' Advances to the next column. Because this is inside the Try, a cell that
                    ' throws earlier leaves CellLeft unchanged, and the next cell takes its place.
                    CellLeft = CellLeft + CellWidth
                Catch ex As Exception
                End Try
            Next
            ' After each row, the next row starts one cell height lower at the left edge.
            CellTop = CellTop + CellHeight
            CellLeft = 0
        Next

        ' Mouse events on call-state icons go to the same handlers as the cells. The list outlives
        ' a rebuild, so the handlers of the previous call are removed before they are added.
        RemoveHandler CellPicCallState.MouseDown, AddressOf CellPanelList_MouseDown
        RemoveHandler CellPicCallState.MouseEnter, AddressOf CellPanelList_MouseEnter
        RemoveHandler CellPicCallState.MouseLeave, AddressOf CellPanelList_MouseLeave
        AddHandler CellPicCallState.MouseDown, AddressOf CellPanelList_MouseDown
        AddHandler CellPicCallState.MouseEnter, AddressOf CellPanelList_MouseEnter
        AddHandler CellPicCallState.MouseLeave, AddressOf CellPanelList_MouseLeave
    End Sub
End Class
