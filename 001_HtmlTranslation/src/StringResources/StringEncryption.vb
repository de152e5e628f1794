''' <summary>
''' Decrypts the program's encrypted strings. No key is part of the code, so nothing is
''' decrypted: every call raises an exception that names the cipher text asked for.
''' </summary>
Public Class StringEncryption

    Public Shared Function Decrypt(ByVal cipherText As String) As String
        Throw StringResources.StringLookup.HiddenString("""" & cipherText & """")
    End Function

End Class
