' Compares ListView items by the text of one column, for ListViewItemSorter-style sorting. The
' base class takes the text at sortColumn and lets a missing sub-item count as empty. It hands two
' nonempty texts to the overridable OnCompare and negates the result when the sort is descending.
' The subclasses change only OnCompare: case-insensitive text, dates, or Int32 values. The date
' and integer comparers fall back to a text comparison when either text does not parse.
Imports System
Imports System.Globalization
Imports System.Windows.Forms

Namespace UtilityClasses
Public Class ListViewTextSort
    Implements IComparer

    Public Sub New(ByVal sortColumn As Integer, ByVal ascending As Boolean)
        Me.sortColumn = sortColumn
        Me.ascending = ascending
    End Sub

    Private sortColumn As Integer
    Private ascending As Boolean

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Dim listViewX As ListViewItem = TryCast(x, ListViewItem)
        Dim listViewY As ListViewItem = TryCast(y, ListViewItem)

        ' Any argument that is not a ListViewItem makes the pair compare as equal.
        If listViewX Is Nothing OrElse listViewY Is Nothing Then
            Return 0
        End If

        Dim subItemsX As ListViewItem.ListViewSubItemCollection = listViewX.SubItems
        Dim subItemsY As ListViewItem.ListViewSubItemCollection = listViewY.SubItems

        Dim xText As String = String.Empty
        If subItemsX.Count > sortColumn Then
            xText = subItemsX(sortColumn).Text
        End If
        Dim yText As String = String.Empty
        If subItemsY.Count > sortColumn Then
            yText = subItemsY(sortColumn).Text
        End If

        Dim compareResult As Integer = 0

        ' Empty text never reaches OnCompare, so subclasses never parse an empty string. The
        ' culture comparison puts an empty cell before any nonempty one when ascending.
        If xText.Length = 0 OrElse yText.Length = 0 Then
            compareResult = String.Compare(xText, yText, False, CultureInfo.CurrentCulture)
        Else
            compareResult = OnCompare(xText, yText)
        End If

        ' Descending flips the sign, so -1 becomes 1. This also applies to the empty-text case
        ' above.
        If Not ascending Then
            compareResult = 0 - compareResult
        End If

        Return compareResult

    End Function

    ''' <summary>
    ''' Default hook: a case-sensitive comparison in the current culture. Subclasses override it.
    ''' </summary>
    Protected Overridable Function OnCompare(ByVal x As String, ByVal y As String) As Integer
        Return String.Compare(x, y, False, CultureInfo.CurrentCulture)
    End Function
End Class


Public Class ListViewTextCaseInsensitiveSort
    Inherits ListViewTextSort

    Public Sub New(ByVal sortColumn As Integer, ByVal ascending As Boolean)
        MyBase.New(sortColumn, ascending)
    End Sub

    Protected Overrides Function OnCompare(ByVal x As String, ByVal y As String) As Integer
        Return String.Compare(x, y, True, CultureInfo.CurrentCulture)
    End Function
End Class


Public Class ListViewDateSort
    Inherits ListViewTextSort

    Public Sub New(ByVal sortColumn As Integer, ByVal ascending As Boolean)
        MyBase.New(sortColumn, ascending)
    End Sub

    Protected Overrides Function OnCompare(ByVal x As String, ByVal y As String) As Integer

        Dim xDate As DateTime
        Dim yDate As DateTime

        ' Parsing uses the current culture. If either text fails to parse, both are compared as
        ' plain text, so a date against a non-date sorts by its characters.
        Dim xIsDate As Boolean = DateTime.TryParse(x, xDate)
        Dim yIsDate As Boolean = DateTime.TryParse(y, yDate)

        If xIsDate AndAlso yIsDate Then
            Return xDate.CompareTo(yDate)
        End If

        Return String.Compare(x, y, False, CultureInfo.CurrentCulture)
    End Function
End Class


Public Class ListViewInt32Sort
    Inherits ListViewTextSort

    Public Sub New(ByVal sortColumn As Integer, ByVal ascending As Boolean)
        MyBase.New(sortColumn, ascending)
    End Sub

    Protected Overrides Function OnCompare(ByVal x As String, ByVal y As String) As Integer

        Dim xInt32 As Integer
        Dim yInt32 As Integer

        ' NumberStyles.Number with the invariant culture accepts group separators, so "1,200"
        ' parses to 1200.
        Dim xIsInt32 As Boolean = Int32.TryParse(x, NumberStyles.Number, CultureInfo.InvariantCulture, xInt32)
        Dim yIsInt32 As Boolean = Int32.TryParse(y, NumberStyles.Number, CultureInfo.InvariantCulture, yInt32)

        If xIsInt32 AndAlso yIsInt32 Then
            ' For example, 7 against 12 gives -1, so 7 sorts first when ascending.
            Return xInt32.CompareTo(yInt32)
        End If

        Return String.Compare(x, y, True, CultureInfo.CurrentCulture)
    End Function
End Class
End Namespace
