' Orders file-system entries so that files come before directories, returning 1 when only x is a
' directory. Only attributes equal to Directory alone count as a directory. Two files, or two
' directories, compare as equal.
Imports System.Collections
Imports System.IO

Namespace UtilityClasses
Public Class SortFilesAndDirectories : Implements IComparer(Of FileSystemInfo)


    Public Function Compare(ByVal x As FileSystemInfo, _
                            ByVal y As FileSystemInfo _
                            ) As Integer Implements _
                IComparer(Of FileSystemInfo).Compare

        If x.Attributes = FileAttributes.Directory And Not (y.Attributes = FileAttributes.Directory) Then
            Return +1
        ElseIf Not (x.Attributes = FileAttributes.Directory) And y.Attributes = FileAttributes.Directory Then
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
End Namespace
