' Stand-in for the client proxy of the program's translation web service (translator.asmx,
' setting Site_Translator_WebReference_Translator) and its data classes. No such service can be
' reached here: the answers come from the stand-in server in TranslationServer.vb.
Imports System.Net
Imports StandIns

Namespace WebReference

    ''' <summary>
    ''' Client of the translation web service: languages, translation, translation memory updates
    ''' and error reports.
    ''' </summary>
    Public Class Translator

        ''' <summary>
        ''' Address of the service, from the settings as a generated proxy has it. Nothing is sent
        ''' to it.
        ''' </summary>
        Public Property Url As String = My.Settings.Site_Translator_WebReference_Translator
        Public Property Proxy As IWebProxy
        Public Property Timeout As Integer = 100000

        ''' <summary>
        ''' The languages the service translates. No serial number is a paid one: every language
        ''' comes back not purchased and not expired.
        ''' </summary>
        Public Function GetTranslatableLanguages(ByVal serialNumber As String) As SupportedLanguage()
            Dim supported(TranslationServer.ServedLanguages.Length - 1) As SupportedLanguage
            For i As Integer = 0 To supported.Length - 1
                supported(i) = New SupportedLanguage()
                supported(i).Id = TranslationServer.ServedLanguages(i).Id
                supported(i).Name = TranslationServer.ServedLanguages(i).Name
                supported(i).Code = TranslationServer.ServedLanguages(i).Code
                supported(i).IsPurchased = False
                supported(i).IsExpired = False
            Next
            Return supported
        End Function

        ''' <summary>
        ''' Id of a served language by its name, 0 for a language not served.
        ''' </summary>
        Public Function GetLanguageId(ByVal languageName As String) As Integer
            Dim language As ServedLanguage = TranslationServer.FindByName(languageName)
            If language Is Nothing Then Return 0
            Return language.Id
        End Function

        ''' <summary>
        ''' Whether the purchase of a language has expired for a serial number. No language is
        ''' purchased on any serial number, so none has expired.
        ''' </summary>
        Public Function IsExpiredLanguage(ByVal serialNumber As String, ByVal languageId As Integer) As Boolean
            Return False
        End Function

        Public Function GetServerDate() As Date
            Return Date.Now
        End Function

        ''' <summary>
        ''' Translates text between two served languages given by id.
        ''' </summary>
        Public Function Translate(ByVal text As String, ByVal sourceLanguageId As Integer, ByVal targetLanguageId As Integer, ByVal key As String) As String
            Return TranslationServer.Translate(text, TranslationServer.FindById(sourceLanguageId), TranslationServer.FindById(targetLanguageId))
        End Function

        ''' <summary>
        ''' Takes the local translation memory entries (ServerTranslationMemoryInfo) and returns
        ''' those whose translation on the server differs from the local one, with the server's
        ''' translation and dates. Entries added or changed by the user are kept as they are.
        ''' </summary>
        Public Function UpdateLocalTranslations(ByVal updates As Object()) As UpdateTranslationsOutput
            Dim updated As New List(Of Object)
            For Each update As Object In updates
                Dim entry As ServerTranslationMemoryInfo = CType(update, ServerTranslationMemoryInfo)
                If Not entry.AddedOrModifiedByUser Then
                    Dim serverText As String = Translate(entry.SourceText, entry.SourceLanguageId, entry.TargetLanguageId, String.Empty)
                    If String.Compare(serverText, entry.TargetText) <> 0 Then
                        entry.TargetText = serverText
                        entry.LastUpdatedDate = GetServerDate().Date
                        entry.NextUpdateDate = entry.LastUpdatedDate.AddDays(30)
                        updated.Add(entry)
                    End If
                End If
            Next

            Dim output As New UpdateTranslationsOutput()
            output.UpdatedStrings = updated.ToArray()
            Return output
        End Function

        ''' <summary>
        ''' Records an error report; the stand-in server keeps it in the program's log.
        ''' </summary>
        Public Sub InsertError(ByVal message As String, ByVal details As String)
            Globals.WriteLog("Error report: " & message & If(String.IsNullOrEmpty(details), String.Empty, Environment.NewLine & details))
        End Sub

    End Class

    ''' <summary>
    ''' A language the service translates.
    ''' </summary>
    Public Class SupportedLanguage
        Public Id As Integer
        Public Name As String
        Public Code As String
        Public IsPurchased As Boolean
        Public IsExpired As Boolean
    End Class

    ''' <summary>
    ''' A translation memory entry as the service exchanges it.
    ''' </summary>
    Public Class ServerTranslationMemoryInfo
        Public Id As Long
        Public SourceLanguageId As Integer
        Public TargetLanguageId As Integer
        Public SourceText As String
        Public TargetText As String
        Public NextUpdateDate As Date
        Public LastUpdatedDate As Date
        Public Frequency As Integer
        Public AddedOrModifiedByUser As Boolean
        Public LockTranslation As Boolean
        Public IgnoreTranslation As Boolean
    End Class

    ''' <summary>
    ''' A unit of text to translate with its memory entry and its place in the translated list.
    ''' </summary>
    Public Class ToTranslateInfo
        Public IndexInTranslatedList As Integer
        Public StringUnitNumber As Double
        Public ServerTranslationMemoryInfo As ServerTranslationMemoryInfo
    End Class

    ''' <summary>
    ''' Reply of UpdateLocalTranslations: the updated entries (ServerTranslationMemoryInfo).
    ''' </summary>
    Public Class UpdateTranslationsOutput
        Public UpdatedStrings As Object()
    End Class

End Namespace
