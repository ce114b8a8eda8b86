''' <summary>
''' Sorts a ListView's items by the text of one column. The constructor attaches the sorter as the
''' list's ListViewItemSorter, so callers only call Sort. A column uses the comparer given with
''' SetColumnComparer (it receives the two texts), otherwise a case-insensitive text compare.
''' Clicking a column header sorts by that column; clicking it again reverses the order.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Private WithEvents _ListView As ListView
    Private _Column As Integer
    Private _Order As SortOrder = SortOrder.Ascending
    Private _Comparers As New Dictionary(Of Integer, IComparer)

    Public Sub New(ByVal ListView As ListView, ByVal Column As Integer)
        _Column = Column
        _ListView = ListView
        _ListView.ListViewItemSorter = Me
    End Sub

    Public Sub SetColumnComparer(ByVal Column As Integer, ByVal Comparer As IComparer)
        _Comparers(Column) = Comparer
    End Sub

    Public Property Column As Integer
        Get
            Return _Column
        End Get
        Set(ByVal value As Integer)
            _Column = value
        End Set
    End Property

    Public Property Order As SortOrder
        Get
            Return _Order
        End Get
        Set(ByVal value As SortOrder)
            _Order = value
        End Set
    End Property

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim Result As Integer
        Dim X1 As String = ColumnText(CType(x, ListViewItem))
        Dim Y1 As String = ColumnText(CType(y, ListViewItem))

        If _Comparers.ContainsKey(_Column) Then
            Result = _Comparers(_Column).Compare(X1, Y1)
        Else
            Result = String.Compare(X1, Y1, StringComparison.CurrentCultureIgnoreCase)
        End If

        If _Order = SortOrder.Descending Then
            Return -Result
        Else
            Return Result
        End If
    End Function

    ''' <summary>
    ''' An item with fewer sub-items than the column gives an empty text.
    ''' </summary>
    Private Function ColumnText(ByVal Item As ListViewItem) As String
        If _Column < Item.SubItems.Count Then
            Return Item.SubItems(_Column).Text
        Else
            Return String.Empty
        End If
    End Function

    Private Sub _ListView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles _ListView.ColumnClick
        ' A sorter replaced by a newer one on the same list leaves the clicks to that one.
        If _ListView.ListViewItemSorter IsNot Me Then Exit Sub

        If e.Column = _Column Then
            If _Order = SortOrder.Ascending Then
                _Order = SortOrder.Descending
            Else
                _Order = SortOrder.Ascending
            End If
        Else
            _Column = e.Column
            _Order = SortOrder.Ascending
        End If
        _ListView.Sort()
    End Sub
End Class
