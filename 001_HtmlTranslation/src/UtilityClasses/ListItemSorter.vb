Imports System.Windows.Forms
Imports System.Collections
Namespace UtilityClasses
''' <summary>
''' Orders list rows by the text of one column, read according to the sort type given at
''' construction.
''' </summary>
Public Class ListItemSorter
    Implements IComparer
    Private m_Type As Integer
    Private m_SortOrder As SortOrder
    Private m_ColumnNumber As Integer
    ' Class constructor
    ' Accepts the type of sort and the sort order
    Public Sub New(ByVal sortType As Integer, ByVal sort_order As SortOrder, ByVal columnNumber As Integer)
        m_Type = sortType
        m_SortOrder = sort_order
        m_ColumnNumber = columnNumber
    End Sub

    ' This method is inherited from the IComparer interface
    ' Compares the objects passed using a switch statement
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim lviX As ListViewItem = CType(x, ListViewItem)
        Dim lviY As ListViewItem = CType(y, ListViewItem)
        Select Case m_Type
            Case (Sort_Type.Strings) 'Compare all other columns as string sort
                ' If either row lacks the column, the Select falls through and the function
                ' returns 0, so the two rows compare equal.
                If m_ColumnNumber < lviX.SubItems.Count AndAlso m_ColumnNumber < lviY.SubItems.Count Then

                    Dim s1 As String = lviX.SubItems(m_ColumnNumber).Text
                    Dim s2 As String = lviY.SubItems(m_ColumnNumber).Text

                    ' With Ascending, s2 is compared to s1, so text runs from highest to lowest.
                    If ((m_SortOrder = SortOrder.Ascending)) Then
                        Return String.Compare(s2, s1)
                    Else
                        Return String.Compare(s1, s2)
                    End If
                End If
            Case (Sort_Type.Dates)
                ' A row whose cell is not a date sorts after the other row in either order. This
                ' case does not check the column count, so the column must exist in both rows.
                If Not IsDate(lviX.SubItems(m_ColumnNumber).Text) Then
                    Return 1
                End If

                If Not IsDate(lviY.SubItems(m_ColumnNumber).Text) Then
                    Return -1
                End If

                ' Implicit String to Date conversion. IsDate has already accepted both texts.
                Dim date1 As Date = lviX.SubItems(m_ColumnNumber).Text
                Dim date2 As Date = lviY.SubItems(m_ColumnNumber).Text
                If ((m_SortOrder = SortOrder.Ascending)) Then
                    Return Date.Compare(date1, date2)
                Else
                    Return Date.Compare(date2, date1)
                End If
                'Compare as Number by reversing order - lowest number first
            Case (Sort_Type.Number)
                'Remove the formatting first and
                Dim dbl1 As Double
                Dim dbl2 As Double
                ' A text that is still not a number once strMS is removed, or an empty cell, counts
                ' as 0.
                Double.TryParse(lviX.SubItems(m_ColumnNumber).Text.Replace(My.Resources.strMS, ""), Globalization.NumberStyles.Number, Nothing, dbl1)
                Double.TryParse(lviY.SubItems(m_ColumnNumber).Text.Replace(My.Resources.strMS, ""), Globalization.NumberStyles.Number, Nothing, dbl2)
                ' Equal numbers give 0. Otherwise, with Ascending, 5 against 3 gives -1, so larger
                ' numbers come first.
                If dbl1 = dbl2 Then Return 0
                If ((m_SortOrder = SortOrder.Ascending)) Then
                    If dbl1 > dbl2 Then
                        Return -1
                    Else
                        Return 1
                    End If
                Else
                    If dbl1 > dbl2 Then
                        Return 1
                    Else
                        Return -1
                    End If
                End If
            Case (Sort_Type.YesNo)
                ' CInt(True) is -1 in VB and False is 0. A checked row therefore has the smaller
                ' value, and with Ascending unchecked rows come first.
                Dim b1 As Integer = CInt(lviX.Checked)
                Dim b2 As Integer = CInt(lviY.Checked)


                If b1 = b2 Then Return 0
                If ((m_SortOrder = SortOrder.Ascending)) Then
                    If b1 > b2 Then
                        Return -1
                    Else
                        Return 1
                    End If
                Else
                    If b1 > b2 Then
                        Return 1
                    Else
                        Return -1
                    End If
                End If

        End Select


    End Function
    ''' <summary>
    ''' None and Priority have no case in Compare, so they always return 0.
    ''' </summary>
    Public Enum Sort_Type
        Strings
        Dates
        Number
        None
        Priority
        YesNo
    End Enum

End Class


End Namespace
