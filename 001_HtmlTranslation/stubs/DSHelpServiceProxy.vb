' Stand-in for the client proxy of the help service (setting
' Site_Translator_DSHelpServiceProxy_Translator): translation and language detection. No such
' service can be reached here: the answers come from the stand-in server in TranslationServer.vb.
Imports StandIns

Namespace DSHelpServiceProxy

    ''' <summary>
    ''' Client of the help service's translation and language detection.
    ''' </summary>
    Public Class Translator

        ''' <summary>
        ''' Translates text from the source language into the target language (each found by
        ''' code, else by name, else by id). When the words of the text show another served
        ''' language than the source given, it is translated from that one, correctedLanguage
        ''' receives it and isLanguageUpdated is set.
        ''' </summary>
        Public Function TranslateFromGoogle(ByVal text As String, ByVal sourceLanguage As LanguageInfo, ByVal targetLanguage As LanguageInfo, ByVal clientId As String, ByRef correctedLanguage As LanguageInfo, ByRef isLanguageUpdated As Boolean) As String
            Dim source As ServedLanguage = Find(sourceLanguage)
            Dim confidence As Double
            Dim detected As ServedLanguage = TranslationServer.Detect(text, confidence)
            If detected IsNot Nothing AndAlso confidence > 0 AndAlso detected IsNot source Then
                source = detected
                correctedLanguage = New LanguageInfo()
                correctedLanguage.Code = detected.Code
                correctedLanguage.Name = detected.Name
                correctedLanguage.LangId = detected.Id
                isLanguageUpdated = True
            End If
            Return TranslationServer.Translate(text, source, Find(targetLanguage))
        End Function

        ''' <summary>
        ''' The code of the language the text is written in, or an empty string when no served
        ''' language is found in it.
        ''' </summary>
        Public Function OnDetectLanguage(ByVal text As String) As String
            Dim detected As ServedLanguage = TranslationServer.Detect(text)
            If detected Is Nothing Then Return String.Empty
            Return detected.Code
        End Function

        Private Shared Function Find(ByVal language As LanguageInfo) As ServedLanguage
            If language Is Nothing Then Return Nothing
            Dim served As ServedLanguage = TranslationServer.FindByCode(language.Code)
            If served Is Nothing Then served = TranslationServer.FindByName(language.Name)
            If served Is Nothing Then served = TranslationServer.FindById(language.LangId)
            Return served
        End Function

    End Class

    ''' <summary>
    ''' A language as the help service exchanges it.
    ''' </summary>
    Public Class LanguageInfo
        Public Code As String
        Public Name As String
        Public LangId As Integer
    End Class

End Namespace
