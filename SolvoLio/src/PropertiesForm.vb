<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropertiesForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Starts False, like any Boolean field, until code sets it.
    ''' </summary>
    Private loading As Boolean

    '---Multi threading ---


    ''' <summary>
    ''' Both flags start False and change only when assigned. They are Public, so code outside the
    ''' form can set them too.
    ''' </summary>
    Public Phonebook_CtrlPressed As Boolean
    Public Profile_CtrlPressed As Boolean
    ''' <summary>
    ''' HitTestInfo reports RowIndex and ColumnIndex of -1 when the point hit no cell, such as a
    ''' header or an empty area. Check both before indexing Rows or Cells. The field itself is
    ''' Nothing until a hit test result is stored.
    ''' </summary>
    Public ProfileGridHT As DataGridView.HitTestInfo

    'BS History

    'Personal Profiles
    ''' <summary>
    ''' ProfileLastSelectedIndex above starts at 0, which is also the index of the first list item.
    ''' Until it is assigned, it cannot tell "first profile" from "nothing selected yet".
    ''' </summary>
    Private ProfileCurrent As clsStrucProfile

    'Phonebooks
    ''' <summary>
    ''' PhonebookLastSelectedIndex above likewise starts at 0, a valid item index, not -1.
    ''' </summary>
    Private PhonebookCurrent As AllPhoneBooks.strucPhonebook
End Class
