Namespace UtilityClasses
''' <summary>
''' Sorts a list view when a column header is clicked, with the comparer type given for that
''' column (a ListViewTextSort or a subclass). A second click on the same column reverses the
''' order. Columns without a comparer type are not sorted.
''' </summary>
Public Class ListViewSortManager
    Private ReadOnly _listView As ListView
    Private ReadOnly _comparerTypes As Type()
    Private _sortColumn As Integer = -1
    Private _ascending As Boolean

    Public Sub New(ByVal listView As ListView, ByVal comparerTypes As Type())
        _listView = listView
        _comparerTypes = comparerTypes
        AddHandler _listView.ColumnClick, AddressOf OnColumnClick
    End Sub

    Private Sub OnColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        If e.Column >= _comparerTypes.Length Then Return
        _ascending = Not (e.Column = _sortColumn AndAlso _ascending)
        _sortColumn = e.Column
        _listView.ListViewItemSorter = CType(Activator.CreateInstance(_comparerTypes(e.Column), e.Column, _ascending), IComparer)
        _listView.Sort()
    End Sub
End Class
End Namespace
