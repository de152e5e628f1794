Namespace StringResources

    ''' <summary>
    ''' Reads the program's hidden strings by their offset in the string store. The store is not
    ''' part of the code, so no string is decoded: every call raises an exception that names the
    ''' offset asked for.
    ''' </summary>
    Public Class StringLookup

        Public Shared Function GetString(ByVal offset As Integer) As String
            Throw HiddenString(offset)
        End Function

        Public Shared Function ReadFromResourceString(ByVal offset As Integer) As String
            Throw HiddenString(offset)
        End Function

        Friend Shared Function HiddenString(ByVal key As Object) As NotSupportedException
            Return New NotSupportedException(String.Format("Hidden string {0} is not decoded.", key))
        End Function

    End Class

End Namespace
