' Stand-in for the client proxy of Microsoft Translator's V2 SOAP service (setting
' Site_Translator_BingTranslationService_SoapService), a retired service that cannot be reached
' here: the answers come from the stand-in server in TranslationServer.vb. Languages are given by
' their codes (en, fr, de, ...); an empty source code asks for detection.
Imports StandIns

Namespace BingTranslationService

    ''' <summary>
    ''' Client of the translation service.
    ''' </summary>
    Public Class SoapService

        Public Function Translate(ByVal appId As String, ByVal text As String, ByVal from As String, ByVal [to] As String) As String
            Return TranslationServer.Translate(text, TranslationServer.FindByCode(from), TranslationServer.FindByCode([to]))
        End Function

        ''' <summary>
        ''' Translates each text; each response carries the source language code (detected when
        ''' from is empty, empty when no language is found) and its translation.
        ''' </summary>
        Public Function GetTranslationsArray(ByVal appId As String, ByVal texts As String(), ByVal from As String, ByVal [to] As String, ByVal maxTranslations As Integer, ByVal maxTranslationsSpecified As Boolean, ByVal options As TranslateOptions) As GetTranslationsResponse()
            Dim target As ServedLanguage = TranslationServer.FindByCode([to])
            Dim responses(texts.Length - 1) As GetTranslationsResponse
            For i As Integer = 0 To texts.Length - 1
                Dim source As ServedLanguage = TranslationServer.FindByCode(from)
                If source Is Nothing Then source = TranslationServer.Detect(texts(i))
                responses(i) = New GetTranslationsResponse()
                responses(i).From = If(source Is Nothing, String.Empty, source.Code)
                Dim match As New TranslationMatch()
                match.TranslatedText = TranslationServer.Translate(texts(i), source, target)
                ' The stand-in server knows one translation of each text.
                responses(i).Translations = New TranslationMatch() {match}
            Next
            Return responses
        End Function

        ''' <summary>
        ''' The codes of the languages the service translates.
        ''' </summary>
        Public Function GetLanguagesForTranslate(ByVal appId As String) As String()
            Return Array.ConvertAll(TranslationServer.ServedLanguages, Function(language As ServedLanguage) language.Code)
        End Function

        ''' <summary>
        ''' The names of the languages with the codes given, in the order given (the stand-in
        ''' server names them in English whatever the locale).
        ''' </summary>
        Public Function GetLanguageNames(ByVal appId As String, ByVal locale As String, ByVal languageCodes As String()) As String()
            Return Array.ConvertAll(languageCodes, Function(code As String) TranslationServer.FindByCode(code).Name)
        End Function

    End Class

    ''' <summary>
    ''' Options of GetTranslationsArray.
    ''' </summary>
    Public Class TranslateOptions
        Public ContentType As String
    End Class

    ''' <summary>
    ''' The translations of one text and its source language code.
    ''' </summary>
    Public Class GetTranslationsResponse
        Public From As String
        Public Translations As TranslationMatch()
    End Class

    Public Class TranslationMatch
        Public TranslatedText As String
    End Class

End Namespace
