' Sorts ListView items by the text of one subitem column using String.Compare, negating the result
' for descending order; the default constructor sorts column 0 ascending.
Option Strict Off

Class ListViewItemComparer
    Implements IComparer
    Private col As Integer
    Private order As SortOrder
    Public Sub New()
        col = 0
        order = SortOrder.Ascending
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        col = column
        Me.order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim returnVal As Integer = -1
        ' Both arguments must be ListViewItems that have a subitem at index col, otherwise the
        ' cast or the index throws.
        returnVal = [String].Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
        If order = SortOrder.Descending Then
            returnVal = returnVal * -1
        End If
        Return returnVal
    End Function

End Class
