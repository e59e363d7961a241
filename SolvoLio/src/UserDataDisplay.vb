' Declares the designer side of a user control: a Dispose override that releases the designer's
' component container, child controls wired with WithEvents, and fields holding phonebook data,
' buddy data, view-mode flags, tooltips and a thread. Only ToolTip1 and VerySmallLenght get values
' here; every other field starts as Nothing, False or its structure default.
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class UserDataDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True, that is, on an explicit Dispose
        ' call rather than finalization; components stays Nothing when the designer added none,
        ' hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the control's own resources are released even when
        ' there is no component container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TSButtonAddress As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents Map As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuItem_AddPictureHTTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picFlag As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList

    Public objGetFlag As clsGetFlag
    Public FlagToolTip As System.Windows.Forms.ToolTip
    Public objFlagTooltip_Delegate As FlagTooltip_Delegate


    Private threadStartWebContactLocation As Thread

    Private LastPhoneNumber As String


    Friend CalendarView As UserDataCalendar
    Private CurrentDataTypIntern As enumDataTyp

    Private dataPhoneData As AllPhoneBooks.strucPhonebookData
    Public book_ResultPhonebook As AllPhoneBooks.strucPhonebook

    '*** 11.02.09 New - contact data as old phonebook data of old system format
    Private PhoneData_Interim As AllPhoneBooks.strucPhonebookData
    Private PhoneData_Original As AllPhoneBooks.strucPhonebookData

    Private boolAllowEdit As Boolean
    Private boolViewSmall As Boolean
    Private boolVerySmallMode As Boolean
    Private boolDetailButtonVisible As Boolean
    Private boolNewPhoneDataCreated As Boolean

    Private CustomerIDToolTip As System.Windows.Forms.ToolTip
    Public Buddy As AllBuddies.strucBuddy


    ''' <summary>
    ''' Created at declaration, so this tooltip exists before any constructor code runs, unlike
    ''' FlagToolTip and CustomerIDToolTip.
    ''' </summary>
    Private ToolTip1 As New System.Windows.Forms.ToolTip

#Region "Structure etc."
    Public ComeFrom As enumComeFrom
#End Region

    Public AttributeComplete As Boolean
    ' The very small card's width (SetSmall), at first the small card's 385; the alerting pop-up widens it for long button texts.
    Public VerySmallLenght As Integer = 385

    Public boolVisibleOnlyNumberField As Boolean
End Class
