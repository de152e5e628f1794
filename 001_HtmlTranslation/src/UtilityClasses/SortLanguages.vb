Imports System.Collections

Namespace UtilityClasses
''' <summary>
''' Orders LanguageInfo items by the text their ToString returns, so sorting a list with this
''' comparer orders it by that text.
''' </summary>
Public Class SortLanguages : Implements IComparer(Of Languages.LanguageInfo)


    Public Function Compare(ByVal x As Languages.LanguageInfo, _
                            ByVal y As Languages.LanguageInfo _
                            ) As Integer Implements _
                IComparer(Of Languages.LanguageInfo).Compare

        ' If x or y is Nothing, ToString throws a NullReferenceException here, so the items being
        ' sorted must not include Nothing.
        Dim xString As String = x.ToString
        Dim yString As String = y.ToString


        ' Compares the ToString text with current culture rules and case-sensitively, and returns
        ' only -1, 0 or 1.
        If String.Compare(xString.ToString, yString.ToString) < 0 Then
            Return -1
        ElseIf String.Compare(xString.ToString, yString.ToString) > 0 Then
            Return 1
        Else
            ' Equal text gives 0, and List.Sort is unstable, so such items may end up in any order
            ' relative to each other.
            Return 0
        End If


    End Function

End Class
End Namespace
