'ListViewの指定列の文字列で並べ替える（True:昇順、False:降順）
Public Class ListViewItemComparer
    Implements IComparer

    ''' <summary>
    ''' This is the index into SubItems, so 0 is the item's own text; an index past the last
    ''' sub-item throws when items are compared.
    ''' </summary>
    Private column As Integer
    Private ascending As Boolean

    Public Sub New(iColumn As Integer, iAscending As Boolean)
        column = iColumn
        ascending = iAscending
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' String.Compare uses the current culture, so the order follows that culture's text rules
        ' rather than ordinal code points.
        Dim tResult As Integer = String.Compare(CType(x, ListViewItem).SubItems(column).Text, CType(y, ListViewItem).SubItems(column).Text)
        ' Negating the result reverses the order for descending sorts.
        Return If(ascending, tResult, -tResult)
    End Function

End Class
