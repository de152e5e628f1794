Namespace TranslationListItems
    ''' <summary>
    ''' A row of the file list with the data of its file. The names keep the meaning the form
    ''' gives them: SourceFile holds the root path of the profile, DestinationFile the full path
    ''' of the file to translate and TranslatedFile the full path of its translation.
    ''' </summary>
    Public Class TranslationListViewItem
        Inherits ListViewItem

        Private _sourceFile As String
        Private _destinationFile As String
        Private _translatedFile As String
        Private _translationStatus As TranslationStatus
        Private _fileStatus As Globals.Status
        Private _sourceLanguage As Languages.LanguageInfo
        Private _targetLanguage As Languages.LanguageInfo

        Public Sub New(ByVal text As String, ByVal imageKey As String)
            MyBase.New(text, imageKey)
        End Sub

        Public Function GetSourceFile() As String
            Return _sourceFile
        End Function
        Public Sub SetSourceFile(ByVal value As String)
            _sourceFile = value
        End Sub

        Public Function GetDestinationFile() As String
            Return _destinationFile
        End Function
        Public Sub SetDestinationFile(ByVal value As String)
            _destinationFile = value
        End Sub

        Public Function GetTranslatedFile() As String
            Return _translatedFile
        End Function
        Public Sub SetTranslatedFile(ByVal value As String)
            _translatedFile = value
        End Sub

        Public Function GetTranslationStatus() As TranslationStatus
            Return _translationStatus
        End Function
        Public Sub SetTranslationStatus(ByVal value As TranslationStatus)
            _translationStatus = value
        End Sub

        Public Function GetFileStatus() As Globals.Status
            Return _fileStatus
        End Function
        Public Sub SetFileStatus(ByVal value As Globals.Status)
            _fileStatus = value
        End Sub

        Public Function GetSourceLanguage() As Languages.LanguageInfo
            Return _sourceLanguage
        End Function
        Public Sub SetSourceLanguage(ByVal value As Languages.LanguageInfo)
            _sourceLanguage = value
        End Sub

        Public Function GetTargetLanguage() As Languages.LanguageInfo
            Return _targetLanguage
        End Function
        Public Sub SetTargetLanguage(ByVal value As Languages.LanguageInfo)
            _targetLanguage = value
        End Sub
    End Class
End Namespace

Namespace DeleteListItems
    ''' <summary>
    ''' A row of the find and replace results, with the id of its translation memory entry.
    ''' </summary>
    Public Class DeleteListViewItem
        Inherits ListViewItem

        Public Property Id As Long
    End Class
End Namespace

Namespace UtilityClasses
    ''' <summary>
    ''' A row of the web page history, with the ids of its entry and of its two languages.
    ''' </summary>
    Public Class CustomHistoryListViewItem
        Inherits ListViewItem

        Public Property Id As Integer
        Public Property SourceLanguage As Integer
        Public Property TargetLanguage As Integer
    End Class
End Namespace
