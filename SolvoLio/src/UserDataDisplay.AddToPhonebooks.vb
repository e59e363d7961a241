Partial Public Class UserDataDisplay

    ''' <summary>
    ''' Offers the target books of MainForm.FillDropDownAddToPhonebooks (its rule and items, each
    ''' carrying the entry shown here) in this control's ContextMenuAddToPhonebook.
    ''' </summary>
    Public Sub FillDropDownAddToPhonebooks()
        MainWindow.FillDropDownAddToPhonebooks(PhoneData)
        Dim items(MainWindow.ContextMenuAddToPhonebook.Items.Count - 1) As ToolStripItem
        MainWindow.ContextMenuAddToPhonebook.Items.CopyTo(items, 0)
        ContextMenuAddToPhonebook.Items.Clear()
        ' An item belongs to one menu, so adding them here moves them out of MainForm's.
        ContextMenuAddToPhonebook.Items.AddRange(items)
        ContextMenuAddToPhonebook.Enabled = (items.Length > 0)
    End Sub

End Class
