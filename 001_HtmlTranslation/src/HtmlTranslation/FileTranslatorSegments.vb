' Translates a list of text segments with one batch call to the Bing SOAP translation service and
' works out the source language from what the service reports for each segment. Before the call,
' the two special tokens become named markers, MaskRepeatedMatches masks other parts and records
' them in originalArr, and the numbers 10 and 11 become placeholders. After the call, each of
' these steps is undone on the translated strings. The detected language is passed back through
' ByRef parameters. If the target is unsupported, the call fails or no single language leads, the
' given source language is passed back instead and the error flag is set. The partial class also
' declares callback delegate types and an IDisposable pattern that disposes Editor once.
Imports System.ComponentModel
Imports HtmlAgilityPack
Imports FirebirdSql.Data.FirebirdClient
Imports AutomatedBrowser
Imports System.Web
Imports ErrorReporter
Imports Core

Namespace HtmlTranslation
Partial Class FileTranslator
    Implements IDisposable

#Region "Member Variables"
#End Region

#Region "Delegates"
    Public Delegate Sub DetectedLanguageHandler(ByVal detectedSourceLanguage As String)
    Public Delegate Sub FileTranslatedHandler(ByVal fileName As String, ByVal url As String, ByVal sourceLanguage As Integer, ByVal targetLanguage As Integer)
    Public Delegate Sub FileSavedHandler(ByVal languageName As String)
    Public Delegate Sub ProgressChangedHandler(ByVal maxValue As Integer, ByVal type As Progress.ProgressStage)
    Public Delegate Sub UrlTranslatedHandler(ByVal translatedFile As String, ByVal translatedUrl As String)
    Public Delegate Sub ListViewItemHandler(ByVal listViewItemIndex As Integer)
    Public Delegate Sub FileStartingHandler(ByVal index As Integer)
    Public Delegate Sub FileStartedHandler(ByVal index As Integer, ByVal status As TranslationStatus, ByVal translationError As Globals.Status)
    Public Delegate Sub LogMessageHandler(ByVal status As String)
    ''' <summary>
    ''' maxValue is ByRef, so a handler can change the value the caller then goes on to use, unlike
    ''' ProgressChangedHandler, which only receives it.
    ''' </summary>
    Public Delegate Sub RefProgressHandler(ByRef maxValue As Integer, ByVal type As Progress.ProgressStage)
    ''' <summary>
    ''' The handler chooses what to do with an existing translated file by assigning action, and the
    ''' caller reads that choice back after the call.
    ''' </summary>
    Public Delegate Sub ExistingFileHandler(ByVal translatedFileName As String, ByRef action As TranslationModels.ExistingFileAction, ByVal type As TranslationType)
    ''' <summary>
    ''' result is ByRef, so the handler hands its text back through the argument.
    ''' </summary>
    Public Delegate Sub ItemSkippedHandler(ByRef result As String)
    ''' <summary>
    ''' A Sub delegate has no return value, so the handler answers the language check by setting
    ''' result.
    ''' </summary>
    Public Delegate Sub LanguageCheckHandler(ByVal sourceLanguageInfo As Languages.LanguageInfo, ByVal targetLanguageInfo As Languages.LanguageInfo, ByVal fileName As String, ByRef result As Boolean)
    Public Delegate Sub ErrorRaisedHandler(ByVal type As Progress.ProgressStage)
#End Region

#Region "Methods"

    ''' <summary>
    ''' An extra call to the Bing translation service to solve the problem once and for all
    ''' of replacing the extra elements to be translated
    ''' </summary>
    ''' <param name="arr">the list containing the translated elements</param>
    ''' <param name="sourceLanguageInfo">the source language information</param>
    ''' <param name="targetLanguageInfo">the target language information</param>
    ''' <returns>The translated version of the elements after the extra call</returns>
    Private Function TranslateSegments(ByVal arr As List(Of String), ByVal sourceLanguageInfo As Languages.LanguageInfo, ByVal targetLanguageInfo As Languages.LanguageInfo,
                                       ByRef detectedSourceLanguage As Languages.LanguageInfo,
                                       ByRef languageDetectionError As Boolean) As List(Of String)
        'counts, for each source language detected by the Bing translation service, how many elements were detected in it
        Dim dictDetectedSourceLanguagesStats As Dictionary(Of String, Integer)
        Dim detectedLanguage As String

        ' Highest number of segments credited to any one detected language so far. A language only
        ' takes the lead by exceeding this value, so ties are settled later by counting every
        ' language that reaches it.
        Dim maxLanguage As Integer = 0

        Dim strTranslatedText As String = String.Empty
        'how many times have we got multiple source language detection?
        Dim nMultipleLanguagesDetected As Integer

        ' Result list, filled in the same order as arr with one entry per response. It stays empty
        ' on the unsupported-target return and when the response count does not match.
        Dim translatedArr As New List(Of String)
        Dim firstMarker As String
        Dim secondMarker As String

        ' Named markers stand in for the two special tokens during translation. The same strings,
        ' plus variant layouts built from the token names, are searched for afterwards to put the
        ' tokens back.
        firstMarker = String.Format(TranslationMarkers.MarkerFormat, TranslationMarkers.MarkerStart, TranslationMarkers.FirstTokenName, TranslationMarkers.MarkerEnd)
        secondMarker = String.Format(TranslationMarkers.MarkerFormat, TranslationMarkers.MarkerStart, TranslationMarkers.SecondTokenName, TranslationMarkers.MarkerEnd)

        ' This check runs before arr is touched. An unsupported target therefore leaves the
        ' caller's list unmodified and returns an empty list, with the error flag set and the
        ' given source language passed back.
        If (Not Languages.Language.IsLanguageSupportedByBingTranslationService(targetLanguageInfo.Name)) Then
            languageDetectionError = True
            detectedSourceLanguage = sourceLanguageInfo
            Globals.WriteLog("The language is not supported by bing translation service")
            Return translatedArr
        End If

        'stores the original elements
        Dim originalArr As New List(Of String)

        'replace the bad elements
        For i As Integer = 0 To arr.Count - 1
            ' arr is the caller's list, so these replacements change it in place. The untrimmed
            ' token is replaced first, so wherever the whole token is present it is consumed as
            ' one piece before the shorter trimmed forms are searched for.
            arr(i) = arr(i).Replace(TranslationMarkers.FirstToken, firstMarker).Replace(TranslationMarkers.FirstToken.TrimEnd(), firstMarker).Replace(TranslationMarkers.FirstToken.TrimStart(), firstMarker).Replace(TranslationMarkers.FirstToken.Trim(), firstMarker)
            arr(i) = arr(i).Replace(TranslationMarkers.SecondToken, secondMarker).Replace(TranslationMarkers.SecondToken.TrimEnd(), secondMarker).Replace(TranslationMarkers.SecondToken.TrimStart(), secondMarker).Replace(TranslationMarkers.SecondToken.Trim(), secondMarker)

            ' originalArr is passed as the list object, so whatever this call adds to it is what
            ' the final loop looks for inside markers and restores. If originalArr stays empty,
            ' that restoration does nothing.
            arr(i) = MaskRepeatedMatches(arr(i), originalArr)

            'Get the multiple digit numbers into single digit format
            arr(i) = arr(i).Replace("10", TranslationMarkers.TenPlaceholder).Replace("11", TranslationMarkers.ElevenPlaceholder)

        Next

        ' Only the target is given as a Bing code. The source language is not sent, and the
        ' service reports what it detects in each response's From value.
        Dim targetLang As String = Languages.Language.GetLanguageCodeForBing(targetLanguageInfo.Name)


        ' Keyed by the Bing language code returned in From, valued by how many segments were
        ' detected in that language.
        dictDetectedSourceLanguagesStats = New Dictionary(Of String, Integer)

        Try
            Dim translator As New BingTranslationService.SoapService
            Dim translateOptions As New BingTranslationService.TranslateOptions
            ' Segments are sent as plain text rather than as HTML.
            translateOptions.ContentType = "text/plain"

            'Call the Bing translation service
            Dim tmpTranslations As BingTranslationService.GetTranslationsResponse() = translator.GetTranslationsArray(String.Empty,
                                                                                                                      arr.ToArray(),
                                                                                                                      String.Empty,
                                                                                                                      targetLang,
                                                                                                                      2,
                                                                                                                      True,
                                                                                                                      translateOptions)
            ' Responses are used only when there is exactly one per input segment, which keeps
            ' indexes aligned. Otherwise nothing is counted, the check below finds zero leading
            ' languages, and the error branch is taken.
            If Not IsNothing(tmpTranslations) AndAlso tmpTranslations.Length = arr.Count Then
                Dim translation As BingTranslationService.TranslationMatch()
                For i As Integer = 0 To tmpTranslations.Length - 1
                    ' Reset for each segment, so a response with no translations adds an empty
                    ' string instead of the previous segment's text. This keeps translatedArr the
                    ' same length as arr.
                    strTranslatedText = String.Empty
                    translation = tmpTranslations(i).Translations
                    'Get first translation which corresponds to the line translation
                    If Not IsNothing(translation) AndAlso translation.Length >= 1 Then
                        strTranslatedText = translation(0).TranslatedText
                    End If
                    'Check/update translation statistics for each detected language
                    If (dictDetectedSourceLanguagesStats.ContainsKey(tmpTranslations(i).From)) Then
                        dictDetectedSourceLanguagesStats(tmpTranslations(i).From) += 1
                        If (maxLanguage < dictDetectedSourceLanguagesStats(tmpTranslations(i).From)) Then
                            maxLanguage = dictDetectedSourceLanguagesStats(tmpTranslations(i).From)
                            detectedLanguage = tmpTranslations(i).From
                        End If
                    Else
                        dictDetectedSourceLanguagesStats.Add(tmpTranslations(i).From, 1)
                        If (maxLanguage < 1) Then
                            maxLanguage = 1
                            detectedLanguage = tmpTranslations(i).From
                        End If
                    End If
                    'Add the translation to the list of translated elements
                    translatedArr.Add(strTranslatedText)
                Next
            End If

            'track the source language
            Dim mostAppearedLanguage As String = String.Empty
            ' Counts how many languages share the top count. For en=2, fr=1 only en matches, so
            ' nMultipleLanguagesDetected is 1. For en=1, fr=1 both match, the count is 2, and
            ' mostAppearedLanguage holds whichever key came last.
            For Each lang As String In dictDetectedSourceLanguagesStats.Keys()

                If (dictDetectedSourceLanguagesStats(lang) = maxLanguage) Then
                    mostAppearedLanguage = lang
                    nMultipleLanguagesDetected = nMultipleLanguagesDetected + 1
                End If
            Next

            'Exactly one language detected 
            Dim detectedSrcLangInfo As New Languages.LanguageInfo
            ' The detection is accepted only when one language leads alone and its Bing code maps
            ' to a language name supported as a source. Otherwise the given source language is
            ' passed back with the error flag. The log then says multiple languages even when the
            ' cause was zero usable responses or an unsupported code.
            If nMultipleLanguagesDetected = 1 AndAlso
                Languages.Language.IsLanguageSupported(Languages.Language.GetLanguageNameFromBingLangCode(mostAppearedLanguage),
                                                       Languages.LanguageType.Source,
                                                       detectedSrcLangInfo) Then
                detectedSourceLanguage = detectedSrcLangInfo
            Else
                languageDetectionError = True
                detectedSourceLanguage = sourceLanguageInfo
                Globals.WriteLog("Multiple languages detected by Bing Translation Service")
            End If
        Catch ex As Exception
            ' Any exception from the call or the counting falls back to the given source language.
            ' translatedArr keeps whatever entries were added before the exception, and those
            ' still go through the restoration loop below.
            Globals.WriteLog("Exception while detecting language using translating service : " + ex.ToString())
            languageDetectionError = True
            detectedSourceLanguage = sourceLanguageInfo
        End Try

        ' Undoes the masking on each translated string. Every stored original is searched for in
        ' four marker layouts (the standard format, variants A and B, and bare start-text-end),
        ' and each of these shapes found in the output is turned back into the original text.
        For i As Integer = 0 To translatedArr.Count - 1
            For j As Integer = 0 To originalArr.Count - 1

                translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormat, TranslationMarkers.MarkerStart, originalArr(j), TranslationMarkers.MarkerEnd), originalArr(j))
                translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantA, TranslationMarkers.MarkerStart, originalArr(j), TranslationMarkers.MarkerEnd), originalArr(j))
                translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantB, TranslationMarkers.MarkerStart, originalArr(j), TranslationMarkers.MarkerEnd), originalArr(j))
                translatedArr(i) = translatedArr(i).Replace(String.Format("{0}{1}{2}", TranslationMarkers.MarkerStart, originalArr(j), TranslationMarkers.MarkerEnd), originalArr(j))
            Next

            ' The two special tokens are restored the same way: the exact marker first, then the
            ' variant and bare layouts built from the token names.
            translatedArr(i) = translatedArr(i).Replace(firstMarker, TranslationMarkers.FirstToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantA, TranslationMarkers.MarkerStart, TranslationMarkers.FirstTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.FirstToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantB, TranslationMarkers.MarkerStart, TranslationMarkers.FirstTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.FirstToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format("{0}{1}{2}", TranslationMarkers.MarkerStart, TranslationMarkers.FirstTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.FirstToken)

            translatedArr(i) = translatedArr(i).Replace(secondMarker, TranslationMarkers.SecondToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantA, TranslationMarkers.MarkerStart, TranslationMarkers.SecondTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.SecondToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format(TranslationMarkers.MarkerFormatVariantB, TranslationMarkers.MarkerStart, TranslationMarkers.SecondTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.SecondToken)
            translatedArr(i) = translatedArr(i).Replace(String.Format("{0}{1}{2}", TranslationMarkers.MarkerStart, TranslationMarkers.SecondTokenName, TranslationMarkers.MarkerEnd), TranslationMarkers.SecondToken)

            ' The last step reverses the number masking done before the call, turning the
            ' placeholders back into 10 and 11.
            translatedArr(i) = translatedArr(i).Replace(TranslationMarkers.TenPlaceholder, "10").Replace(TranslationMarkers.ElevenPlaceholder, "11")

        Next

        ' Holds one entry per segment when the response was usable. It is empty on the
        ' unsupported-target return or a count mismatch, and may be short after an exception, so
        ' callers should not assume its length equals arr.Count.
        Return translatedArr
    End Function

    ''' <summary>
    ''' Dispose method.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(isDisposing As Boolean)
        ' After the first call _isDisposed is True, so any repeated call skips disposing Editor.
        If Not Me._isDisposed Then
            ' Editor is released only when isDisposing is True; a call with False leaves it alone.
            ' Setting it to Nothing drops the reference to the disposed instance.
            If isDisposing AndAlso Editor IsNot Nothing Then
                Editor.Dispose()
                Editor = Nothing
            End If
        End If
        ' Set even when isDisposing is False, so a later Dispose(True) will not dispose Editor.
        Me._isDisposed = True
    End Sub

    ''' <summary>
    ''' Dispose method.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Disposes through the shared overload, then GC.SuppressFinalize tells the runtime this
        ' instance needs no finalization.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
