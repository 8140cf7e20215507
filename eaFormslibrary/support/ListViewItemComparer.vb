Namespace support

    ''' <summary>Sorts list view items by the text of one column, ignoring case.</summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private _Column As Integer
        ''' <summary>
        ''' Only Descending reverses the order; Ascending and None both sort ascending.
        ''' </summary>
        Private _Order As SortOrder

        Public Sub New(ByVal pColumn As Integer, ByVal pOrder As SortOrder)
            _Column = pColumn
            _Order = pOrder
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim myResult As Integer = String.Compare(columnText(x), columnText(y), StringComparison.CurrentCultureIgnoreCase)
            Return If(_Order = SortOrder.Descending, -myResult, myResult)
        End Function

        Private Function columnText(ByVal pItem As Object) As String
            Dim myItem As ListViewItem = TryCast(pItem, ListViewItem)
            ' A non-ListViewItem, or a column outside 0 to SubItems.Count - 1, gives empty text,
            ' which sorts ahead of any non-empty text when ascending. Sub-item 0 is the item's own
            ' text.
            If myItem Is Nothing OrElse _Column < 0 OrElse _Column >= myItem.SubItems.Count Then Return ""
            Return myItem.SubItems(_Column).Text
        End Function

    End Class

End Namespace
