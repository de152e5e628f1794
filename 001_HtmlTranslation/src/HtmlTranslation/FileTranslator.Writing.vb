' Writes translated text and numbered placeholders into output writers, with formatting that
' depends on the current file extension and the CHM translation flag, and syncs translation-memory
' entries with a remote service. WriteNumberedPlaceholder marks each translatable block with its
' index while output is built. ReplacePlaceholders later swaps each index marker for the matching
' block's target text. SyncTranslationMemory sends local changes to the server, stores each
' returned record in the local repository and falls back to the input list on any error. The
' writer methods share the same extension checks, so they need to change together.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Net
Imports HtmlAgilityPack
Imports StringResources

Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable

#Region " Member Variables "

#End Region

#Region " Methods "

#Region " File Writing Operations "

    ''' <summary>
    ''' Runs the text through EncodeForCurrentCulture first. For Htm and Html output it then
    ''' upper-cases the result with the invariant culture. Every other extension gets the encoded
    ''' text as it is. The ByRef writer is only written to, never reassigned.
    ''' </summary>
    Private Sub WriteEncodedText(ByVal strToInsert As String, ByRef siteWriter As StringWriter)
        If (_fileExtension = Globals.FileExtensions.Htm) Or (_fileExtension = Globals.FileExtensions.Html) Then
            siteWriter.Write(EncodeForCurrentCulture(strToInsert).ToUpper(System.Globalization.CultureInfo.InvariantCulture))
        Else
            siteWriter.Write(EncodeForCurrentCulture(strToInsert))
        End If
    End Sub

    ''' <summary>
    ''' Same rule as WriteEncodedText but for a StreamWriter, so a change to one branch should be
    ''' mirrored in the other method.
    ''' </summary>
    Private Sub WriteEncodedToStream(ByVal strToInsert As String, ByRef siteWriter As StreamWriter)
        If (_fileExtension = Globals.FileExtensions.Htm) Or (_fileExtension = Globals.FileExtensions.Html) Then
            siteWriter.Write(EncodeForCurrentCulture(strToInsert).ToUpper(System.Globalization.CultureInfo.InvariantCulture))
        Else
            siteWriter.Write(EncodeForCurrentCulture(strToInsert))
        End If
    End Sub

    Private Shared Function EncodeForCurrentCulture(ByVal sourceString As String) As String
        ' The current culture's English name is tested for a looked-up prefix, ignoring case. Only
        ' on a match are the two substitutions applied, in order, and the second one runs on the
        ' output of the first.
        If System.Globalization.CultureInfo.CurrentCulture.EnglishName.StartsWith(StringLookup.GetString(4320), StringComparison.InvariantCultureIgnoreCase) Then
            Return sourceString.Replace(StringLookup.GetString(14308), StringLookup.GetString(14314)).Replace(StringLookup.GetString(14320), StringLookup.GetString(14326))
        Else
            Return sourceString
        End If
    End Function
#End Region

    ''' <summary>
    ''' Writes the block index wrapped in delimiters chosen by style. For index 3 in Hash style the
    ''' output is lookup 13920, then "3", then lookup 13920 again. A style not listed in the Select
    ''' Case writes the bare "3".
    ''' </summary>
    Private Sub WriteNumberedPlaceholder(ByRef siteWriter As StringWriter, ByVal index As Integer _
        , ByVal addEnterToLine As Boolean, ByVal encapsulationType As WriteMode.PlaceholderStyle)
        Dim textToWrite As String = index.ToString()

        Select Case encapsulationType
            Case WriteMode.PlaceholderStyle.Hash
                textToWrite = StringLookup.GetString(13920) + CType(index, String) + StringLookup.GetString(13920)
            ' Percent style produces exactly the marker that ReplacePlaceholders searches for:
            ' lookup 14298, then the index, then lookup 13920.
            Case WriteMode.PlaceholderStyle.Percent
                textToWrite = StringLookup.GetString(14298) + CType(index, String) + StringLookup.GetString(13920)
        End Select

        If addEnterToLine Then
            ' Xml, Resx and CHM output end the line with lookup 8952, and all other output uses
            ' 8920. WriteWithLineEnding applies the same rule.
            If (_fileExtension = Globals.FileExtensions.Xml) Or (_fileExtension = Globals.FileExtensions.Resx) Or Globals.ChmTranslation Then
                siteWriter.Write(textToWrite + StringLookup.GetString(8952))
            Else
                siteWriter.Write(textToWrite + StringLookup.GetString(8920))
            End If
        Else
            siteWriter.Write(textToWrite)
        End If
    End Sub

    ''' <summary>
    ''' Writes the text as given, adding the extension-dependent line ending only when
    ''' addEnterToLine is True, which is not the default.
    ''' </summary>
    Private Sub WriteWithLineEnding(ByRef siteWriter As StringWriter, ByVal text As String, Optional ByVal addEnterToLine As Boolean = False)
        If addEnterToLine Then
            If (_fileExtension = Globals.FileExtensions.Xml) Or (_fileExtension = Globals.FileExtensions.Resx) Or Globals.ChmTranslation Then
                siteWriter.Write(text + StringLookup.GetString(8952))
            Else
                siteWriter.Write(text + StringLookup.GetString(8920))
            End If
        Else
            siteWriter.Write(text)
        End If
    End Sub

    ''' <summary>
    ''' Returns the translated string, replacing the encapsulated source strings with translated strings
    ''' </summary>
    Private Function ReplacePlaceholders(ByRef sourceString As String, ByVal blocks As List(Of TranslationMemoryInfo)) As String
        ' The ByRef argument is never reassigned, so the caller's string stays unchanged and all
        ' edits go into toReturn.
        Dim toReturn As String = CType(sourceString.Clone, String)

        Dim i As Integer

        ' Marker i is paired with blocks(i), so the list order must match the indices written by
        ' WriteNumberedPlaceholder. With two blocks the method replaces every occurrence of the
        ' markers for "0" and "1".
        If (_fileExtension = Globals.FileExtensions.Resx) Or (_fileExtension = Globals.FileExtensions.Xml) Or Globals.ChmTranslation Then
            For i = 0 To blocks.Count - 1
                ' For Xml, Resx and CHM the target text is de-entitized by HtmlAgilityPack, then
                ' passed through five further substitutions in order, before it goes into the
                ' marker's place.
                toReturn = toReturn.Replace(StringLookup.GetString(14298) _
                                            + CType(i, String) + StringLookup.GetString(13920), _
                                            HtmlAgilityPack.HtmlEntity.DeEntitize(blocks(i).TargetText) _
                                                .Replace(StringLookup.GetString(12916), StringLookup.GetString(11568)) _
                                                .Replace(StringLookup.GetString(5194), StringLookup.GetString(12050)) _
                                                .Replace(StringLookup.GetString(5188), StringLookup.GetString(12062)) _
                                                .Replace(StringLookup.GetString(12966), StringLookup.GetString(8936)) _
                                                .Replace(StringLookup.GetString(12972), StringLookup.GetString(13926)))

            Next i
        Else
            ' Other formats insert TargetText exactly as stored, with no entity or character
            ' conversion.
            For i = 0 To blocks.Count - 1
                toReturn = toReturn.Replace(StringLookup.GetString(14298) _
                                            + CType(i, String) + StringLookup.GetString(13920), _
                                            blocks(i).TargetText)
            Next i
        End If

        Return toReturn
    End Function

#Region " TM Update "

    ''' <summary>
    ''' An empty input returns a new empty list without contacting the server. Otherwise all entries
    ''' go out in one UpdateLocalTranslations call, and the result holds the records the server
    ''' returned, not the input.
    ''' </summary>
    Private Function SyncTranslationMemory(ByVal memoryUpdates As List(Of TranslationMemoryInfo)) As List(Of TranslationMemoryInfo)
        'convert memory updates to work type
        Dim toReturn As New List(Of TranslationMemoryInfo)
        If memoryUpdates.Count = 0 Then Return toReturn

        Dim serverTMUpdates As WebReference.ServerTranslationMemoryInfo

        Try
            Dim objTranslator As New WebReference.Translator
            ' A proxy is set only when the connection type is Proxy and an address is configured.
            ' Credentials are added only when LogOnToProxy is set.
            If Globals.objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy AndAlso Globals.objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
                objTranslator.Proxy = New WebProxy(Globals.objGeneralSettings.CurrentProxySettings.IPAddress, _
                                                                    Globals.objGeneralSettings.CurrentProxySettings.Port)
                If Globals.objGeneralSettings.CurrentProxySettings.LogOnToProxy Then
                    Dim cred As New NetworkCredential(Globals.objGeneralSettings.CurrentProxySettings.UserName, _
                                                      Globals.objGeneralSettings.CurrentProxySettings.Password)
                    objTranslator.Proxy.Credentials = cred
                End If

                ' 120000 ms is a two-minute timeout, applied only inside the proxy branch.
                objTranslator.Timeout = 120000
            End If

            ' VB array bounds are inclusive, so an upper bound of Count - 1 gives exactly Count
            ' slots, one per update.
            Dim tmUpdates(memoryUpdates.Count - 1) As Object
            Dim i As Integer

            ' Each local entry is copied field by field into the server type, and the slot order
            ' follows the input order.
            For i = 0 To memoryUpdates.Count - 1
                serverTMUpdates = New WebReference.ServerTranslationMemoryInfo

                With memoryUpdates(i)
                    serverTMUpdates.Id = .Id
                    serverTMUpdates.SourceLanguageId = .SourceLanguageId
                    serverTMUpdates.TargetLanguageId = .TargetLanguageId

                    serverTMUpdates.SourceText = .SourceText
                    serverTMUpdates.TargetText = .TargetText

                    serverTMUpdates.NextUpdateDate = .NextUpdateDate
                    serverTMUpdates.LastUpdatedDate = .LastUpdatedDate

                    serverTMUpdates.Frequency = .Frequency
                    serverTMUpdates.AddedOrModifiedByUser = .AddedOrModifiedByUser
                End With

                tmUpdates(i) = serverTMUpdates
            Next i

            Dim tmUpdates1(memoryUpdates.Count) As Object
            Dim updateInfo As WebReference.UpdateTranslationsOutput = _
                objTranslator.UpdateLocalTranslations(tmUpdates)
            Dim toInsert As New TranslationMemoryInfo
            Dim j As Integer
            ' The loop runs over the server's UpdatedStrings, so the number of returned records
            ' can differ from the number sent.
            For j = 0 To updateInfo.UpdatedStrings.Length - 1
                serverTMUpdates = CType(updateInfo.UpdatedStrings(j), WebReference.ServerTranslationMemoryInfo)

                With toInsert
                    .Id = serverTMUpdates.Id
                    .SourceLanguageId = serverTMUpdates.SourceLanguageId
                    .TargetLanguageId = serverTMUpdates.TargetLanguageId

                    .SourceText = serverTMUpdates.SourceText
                    .TargetText = serverTMUpdates.TargetText

                    .NextUpdateDate = serverTMUpdates.NextUpdateDate
                    .LastUpdatedDate = serverTMUpdates.LastUpdatedDate

                    .Frequency = serverTMUpdates.Frequency
                    .AddedOrModifiedByUser = serverTMUpdates.AddedOrModifiedByUser
                End With
                serverTMUpdates = Nothing
                ' Each returned record is written to the local repository before it is added to
                ' the result. If an exception occurs partway, earlier records are already stored
                ' locally.
                TranslationMemory.TranslationMemoryRepository.UpdateTranslationText(toInsert)
                toReturn.Add(toInsert)
            Next j
        Catch ex As Exception
            ' On any exception the caller gets back the same list it passed in, not a copy.
            toReturn = memoryUpdates

        End Try

        Return toReturn
    End Function

#End Region

#Region " Helper Functions "

    ''' <summary>
    ''' True only for the Php, Php3 and Phtml extensions.
    ''' </summary>
    Private Shared Function IsPhpExtension(ByVal fileExtension As Globals.FileExtensions) As Boolean
        Return fileExtension = Globals.FileExtensions.Php OrElse fileExtension = Globals.FileExtensions.Php3 OrElse _
            fileExtension = Globals.FileExtensions.Phtml
    End Function

    ''' <summary>
    ''' Applies 17 token replacements, each using the same replacement string.
    ''' </summary>
    Private Shared Function ReplaceMarkupTokens(ByVal catchPhrase As String, ByVal replacement As String) As String
        ' The tokens are replaced one after another with the same replacement string, so a later
        ' token can match text that an earlier replacement produced.
        Return catchPhrase.Replace(StringLookup.GetString(10796), replacement) _
            .Replace(StringLookup.GetString(3856), replacement) _
            .Replace(StringLookup.GetString(12972), replacement) _
            .Replace(StringLookup.GetString(2492), replacement) _
            .Replace(StringLookup.GetString(13990), replacement) _
            .Replace(StringLookup.GetString(7668), replacement) _
            .Replace(StringLookup.GetString(5188), replacement) _
            .Replace(StringLookup.GetString(5194), replacement) _
            .Replace(StringLookup.GetString(12966), replacement) _
            .Replace(StringLookup.GetString(13996), replacement) _
            .Replace(StringLookup.GetString(14002), replacement) _
            .Replace(StringLookup.GetString(14008), replacement) _
            .Replace(StringLookup.GetString(14014), replacement) _
            .Replace(StringLookup.GetString(14020), replacement) _
            .Replace(StringLookup.GetString(14026), replacement) _
            .Replace(StringLookup.GetString(14032), replacement) _
            .Replace(StringLookup.GetString(10504), replacement)
    End Function

#End Region

#End Region

End Class
End Namespace
