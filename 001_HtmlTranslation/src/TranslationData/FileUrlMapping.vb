' Holds one translated file name with its URL and its source and target language ids. Only URL is
' an auto-property; the other three go through Get/Set methods. Being a Structure, it is copied on
' assignment.
Namespace TranslationData
Friend Structure FileUrlMapping
#Region "Member Variables"
    Private _fileName As String
    Private _sourceLanguageId As Integer
    Private _targetLanguageId As Integer
    Public Property URL As String
#End Region

    Public Function GetFileName() As String
        Return _fileName
    End Function

    Public Sub SetFileName(value As String)
        _fileName = value
    End Sub

    Public Function GetSourceLanguageId() As Integer
        Return _sourceLanguageId
    End Function

    Public Sub SetSourceLanguageId(value As Integer)
        _sourceLanguageId = value
    End Sub

    Public Function GetTargetLanguageId() As Integer
        Return _targetLanguageId
    End Function

    Public Sub SetTargetLanguageId(value As Integer)
        _targetLanguageId = value
    End Sub
End Structure

End Namespace
