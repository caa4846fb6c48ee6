''' <summary>
''' The Tag of a result row: the ids and logo that the visible cells leave out.
''' </summary>
Public Structure NodeData
    Public ItemID As Integer
    Public RecordID As Integer
    Public TableID As Integer
    Public RecordOwnerID As Integer
    Public TMLogo As String
    Public IsCurrentRecord As String
End Structure

''' <summary>
''' Sorts result rows by the text of one column, ignoring case; SortOrder.None leaves them as they
''' are.
''' </summary>
Public Class ListViewSort
    Implements IComparer

    Public Property Column As Integer = 0
    Public Property Order As SortOrder = SortOrder.None

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If Order = SortOrder.None Then Return 0

        Dim strX As String = CType(x, ListViewItem).SubItems(Column).Text
        Dim strY As String = CType(y, ListViewItem).SubItems(Column).Text
        Dim intResult As Integer = String.Compare(strX, strY, StringComparison.CurrentCultureIgnoreCase)

        Return If(Order = SortOrder.Ascending, intResult, -intResult)
    End Function

End Class
