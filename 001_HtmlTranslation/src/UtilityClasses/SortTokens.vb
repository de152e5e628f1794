' Orders tokens by the length of their ToString text, longest first. For example, "abc" against
' "ab" gives -1, and equal lengths give 0.
Imports System.Collections

Namespace UtilityClasses
Public Class SortTokens : Implements IComparer(Of Token)


    Public Function Compare(ByVal x As Token, _
                            ByVal y As Token _
                            ) As Integer Implements _
                IComparer(Of Token).Compare


        Dim xString As String = x.ToString
        Dim yString As String = y.ToString


        If xString.Length < yString.Length Then
            Return +1
        ElseIf xString.Length > yString.Length Then
            Return -1
        Else
            Return 0
        End If


    End Function

End Class
End Namespace
