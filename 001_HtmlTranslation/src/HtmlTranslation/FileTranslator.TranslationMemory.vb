' Moves translation pairs between in-memory lists, the translation memory repository and database
' stored procedures, and provides helpers for writing attribute text and copying the source file.
' AddTranslationUnits and SaveTranslationMemory prepare each pair the same way before storing it:
' they rewrite line-break markers, skip source text matching a symbol-only pattern, decode HTML
' entities and trim. The three stored-procedure helpers share a pattern: they open a connection
' from DatabaseManager, send the _sourceLanguage and _targetLanguage Ids with the text, and close
' the connection. WriteAttributeValue reads _fileExtension, which belongs to another part of this
' partial class.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports HtmlAgilityPack
Imports StringResources
Imports TranslationMemory

Namespace HtmlTranslation
Partial Friend Class FileTranslator
#Region " Class Scope Variables "

#End Region

#Region " Public "

#Region " Public Methods "

    ''' <summary>
    ''' Stores matching entries of two parallel lists as translation records. The first loop
    ''' rewrites line-break markers in both lists in place. The second loop filters each pair and
    ''' saves the ones that survive, so the caller's ArrayLists are changed even for pairs that are
    ''' not saved.
    ''' </summary>
    Public Sub AddTranslationUnits(ByVal currentSystemSourceLanguageID As Long, ByVal currentSystemTargetLanguageID As Long, ByVal originalTextArray As System.Collections.ArrayList, ByVal translatedTextArray As System.Collections.ArrayList)
        Dim originalText As String = String.Empty
        Dim translatedText As String = String.Empty

        ' Both loops run to the translated list's count and index the original list at the same
        ' position. originalTextArray must therefore hold at least as many entries as
        ' translatedTextArray, or indexing throws. A Nothing element throws on ToString.
        For index As Integer = 0 To translatedTextArray.Count - 1
            ' An empty Char array passed to TrimStart, TrimEnd or Trim trims white space. Each
            ' Crlf replace chain therefore matches the marker as stored, then without leading
            ' white space, without trailing white space, and with both trimmed. Every match is
            ' replaced with lookup string 8920.
            originalTextArray(index) = originalTextArray(index).ToString.Replace(Crlf, StringLookup.GetString(8920)).Replace(Crlf.TrimStart(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.TrimEnd(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.Trim, StringLookup.GetString(8920))
            translatedTextArray(index) = translatedTextArray(index).ToString.Replace(Crlf, StringLookup.GetString(8920)).Replace(Crlf.TrimStart(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.TrimEnd(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.Trim, StringLookup.GetString(8920))

            ' Repeats the four Crlf forms in lower case, so both casings of the marker are caught.
            originalTextArray(index) = originalTextArray(index).ToString.Replace(Crlf.ToLower, StringLookup.GetString(8920)).Replace(Crlf.ToLower.TrimStart(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.ToLower.TrimEnd(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.ToLower.Trim, StringLookup.GetString(8920))
            translatedTextArray(index) = translatedTextArray(index).ToString.Replace(Crlf.ToLower, StringLookup.GetString(8920)).Replace(Crlf.ToLower.TrimStart(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.ToLower.TrimEnd(New Char() {}), StringLookup.GetString(8920)).Replace(Crlf.ToLower.Trim, StringLookup.GetString(8920))

            ' The slashCrlf forms, in original and lower case, become Environment.NewLine. This
            ' runs after the Crlf pass, so it sees text that pass has already rewritten.
            originalTextArray(index) = originalTextArray(index).ToString.Replace(slashCrLf, Environment.NewLine).Replace(slashCrlf.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.Trim, Environment.NewLine)
            originalTextArray(index) = originalTextArray(index).ToString.Replace(slashCrlf.ToLower, Environment.NewLine).Replace(slashCrlf.ToLower.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.Trim, Environment.NewLine)

            translatedTextArray(index) = translatedTextArray(index).ToString.Replace(slashCrlf, Environment.NewLine).Replace(slashCrlf.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.Trim, Environment.NewLine)
            translatedTextArray(index) = translatedTextArray(index).ToString.Replace(slashCrlf.ToLower, Environment.NewLine).Replace(slashCrlf.ToLower.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.Trim, Environment.NewLine)
        Next

        For i As Integer = 0 To translatedTextArray.Count - 1
            ' Skips entries made only of ASCII letters, digits and the listed symbols, with no
            ' space, period or comma. For example "Submit" and "&amp;" are skipped, while "Save
            ' file" is kept. An empty string also matches and is skipped. The test runs before
            ' DeEntitize, so it sees the still-encoded text.
            If Regex.IsMatch(originalTextArray(i).ToString, "^[-a-zA-Z0-9~!@#$%^&*()_=+[\]\\{}|;:<>/?]*$") Then Continue For

            ' Decoding happens after the symbol filter, and Trim runs on the decoded text, so
            ' entities that decode to white space at either end are removed too.
            originalText = HtmlEntity.DeEntitize(originalTextArray(i).ToString).Trim()
            translatedText = HtmlEntity.DeEntitize(translatedTextArray(i).ToString).Trim()

            ' A pair is saved only when both sides are non-empty after decoding and trimming. A
            ' source that decodes to nothing, or a missing translation, is dropped silently. The
            ' date argument is today's date with no time part.
            If Not String.IsNullOrEmpty(originalText) AndAlso Not String.IsNullOrEmpty(translatedText) Then _
                TranslationMemoryRepository.SaveTranslationRecord(currentSystemSourceLanguageID, currentSystemTargetLanguageID, originalText, translatedText, 1, Now.Date, TranslationMemoryRepository.ThirtyDaysFromNow(), False)
        Next
    End Sub

    ''' <summary>
    ''' Applies server-supplied translation memory to the local repository. It walks a list of lists
    ''' and skips entries flagged IgnoreTranslation. Each kept entry is copied into a local
    ''' TranslationMemoryInfo, given the same marker rewriting, symbol filter, decoding and trimming
    ''' as AddTranslationUnits, and passed to UpdateTranslation when both texts are non-empty.
    ''' </summary>
    Public Sub SaveTranslationMemory(ByVal serverTranslationMemoryList As List(Of List(Of WebReference.ServerTranslationMemoryInfo)))
        ' One instance is reused for every entry. Each pass overwrites all seven copied fields
        ' before use, so no value carries over between entries.
        Dim memoryInfo As New TranslationMemoryInfo

        For index As Integer = 0 To serverTranslationMemoryList.Count - 1
            Dim serverTranslationMemory As List(Of WebReference.ServerTranslationMemoryInfo) = serverTranslationMemoryList.Item(index)

            For memoryIndex As Integer = 0 To serverTranslationMemory.Count - 1
                If serverTranslationMemory.Item(memoryIndex).IgnoreTranslation Then Continue For

                With serverTranslationMemory.Item(memoryIndex)
                    memoryInfo.SourceLanguageId = .SourceLanguageId
                    memoryInfo.TargetLanguageId = .TargetLanguageId
                    memoryInfo.SourceText = .SourceText
                    memoryInfo.TargetText = .TargetText
                    memoryInfo.NextUpdateDate = .NextUpdateDate
                    memoryInfo.LastUpdatedDate = .LastUpdatedDate
                    memoryInfo.LockTranslation = .LockTranslation
                End With

                ' Here Crlf forms become lookup string 8952, not the 8920 used in
                ' AddTranslationUnits. Text stored by the two paths can therefore differ for the
                ' same input. A Nothing SourceText or TargetText throws on Replace.
                memoryInfo.SourceText = memoryInfo.SourceText.Replace(Crlf, StringLookup.GetString(8952)).Replace(Crlf.TrimStart(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.TrimEnd(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.Trim, StringLookup.GetString(8952))
                memoryInfo.SourceText = memoryInfo.SourceText.Replace(Crlf.ToLower, StringLookup.GetString(8952)).Replace(Crlf.ToLower.TrimStart(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.ToLower.TrimEnd(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.ToLower.Trim, StringLookup.GetString(8952))

                memoryInfo.SourceText = memoryInfo.SourceText.Replace(slashCrLf, Environment.NewLine).Replace(slashCrlf.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.Trim, Environment.NewLine)
                memoryInfo.SourceText = memoryInfo.SourceText.Replace(slashCrlf.ToLower, Environment.NewLine).Replace(slashCrlf.ToLower.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.Trim, Environment.NewLine)

                memoryInfo.TargetText = memoryInfo.TargetText.Replace(Crlf, StringLookup.GetString(8952)).Replace(Crlf.TrimStart(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.TrimEnd(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.Trim, StringLookup.GetString(8952))
                memoryInfo.TargetText = memoryInfo.TargetText.Replace(Crlf.ToLower, StringLookup.GetString(8952)).Replace(Crlf.ToLower.TrimStart(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.ToLower.TrimEnd(New Char() {}), StringLookup.GetString(8952)).Replace(Crlf.ToLower.Trim, StringLookup.GetString(8952))

                memoryInfo.TargetText = memoryInfo.TargetText.Replace(slashCrLf, Environment.NewLine).Replace(slashCrlf.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.Trim, Environment.NewLine)
                memoryInfo.TargetText = memoryInfo.TargetText.Replace(slashCrlf.ToLower, Environment.NewLine).Replace(slashCrlf.ToLower.TrimStart(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.TrimEnd(New Char() {}), Environment.NewLine).Replace(slashCrlf.ToLower.Trim, Environment.NewLine)

                ' Same pattern as in AddTranslationUnits, applied after the line-break rewriting
                ' and before entity decoding. Symbol-only or empty sources are skipped.
                If Regex.IsMatch(memoryInfo.SourceText, "^[-a-zA-Z0-9~!@#$%^&*()_=+[\]\\{}|;:<>/?]*$") Then Continue For

                memoryInfo.SourceText = HtmlEntity.DeEntitize(memoryInfo.SourceText).Trim()
                memoryInfo.TargetText = HtmlEntity.DeEntitize(memoryInfo.TargetText).Trim()

                ' After Trim neither text can be Nothing, so comparing with String.Empty is a
                ' plain emptiness test on both sides.
                If Not memoryInfo.SourceText = String.Empty AndAlso Not memoryInfo.TargetText = String.Empty Then _
                    TranslationMemoryRepository.UpdateTranslation(memoryInfo)
            Next
        Next
    End Sub

#End Region

#End Region

#Region " Private "

#Region " Private Methods "

    ''' <summary>
    ''' Returns True only for a one-character string that matches one of 17 lookup strings. Nothing,
    ''' an empty string, or any string of two or more characters returns False before any lookup
    ''' runs.
    ''' </summary>
    Private Shared Function IsSingleSymbol(ByVal stringValue As String) As Boolean
        If String.IsNullOrEmpty(stringValue) Then Return False

        If stringValue.Length > 1 Then Return False

        ' Or, unlike OrElse, evaluates every StartsWith call even after a match. With a
        ' one-character value, StartsWith succeeds only when the lookup entry is that same
        ' character.
        If _
            stringValue.StartsWith(StringLookup.GetString(10796)) Or stringValue.StartsWith(StringLookup.GetString(3856)) Or stringValue.StartsWith(StringLookup.GetString(12972)) Or _
            stringValue.StartsWith(StringLookup.GetString(2492)) Or stringValue.StartsWith(StringLookup.GetString(13990)) Or stringValue.StartsWith(StringLookup.GetString(7668)) Or _
            stringValue.StartsWith(StringLookup.GetString(5188)) Or stringValue.StartsWith(StringLookup.GetString(5194)) Or stringValue.StartsWith(StringLookup.GetString(12966)) Or _
            stringValue.StartsWith(StringLookup.GetString(13996)) Or stringValue.StartsWith(StringLookup.GetString(14002)) Or stringValue.StartsWith(StringLookup.GetString(14008)) Or _
            stringValue.StartsWith(StringLookup.GetString(14014)) Or stringValue.StartsWith(StringLookup.GetString(14020)) Or stringValue.StartsWith(StringLookup.GetString(14026)) Or _
            stringValue.StartsWith(StringLookup.GetString(14032)) Or stringValue.StartsWith(StringLookup.GetString(10504)) Then Return True

        Return False
    End Function

    Private Function FindStoredTranslation(ByVal stringToTranslate As String) As String
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString

            Using command As DbCommand = providerFactory.CreateCommand()
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "dbo.gt_GetTranslation"
                command.Connection = connection

                Dim parameter As DbParameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@SystemSourceLanguageID"
                parameter.DbType = DbType.Int32
                parameter.Value = _sourceLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@SystemTargetLanguageID"
                parameter.DbType = DbType.Int32
                parameter.Value = _targetLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@OriginalText"
                parameter.DbType = DbType.String
                parameter.Value = stringToTranslate
                command.Parameters.Add(parameter)

                ' The last parameter created is the output, and the variable parameter still
                ' refers to it after the loop of additions. That is why the value is read from
                ' parameter after execution.
                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@TranslatedText"
                parameter.DbType = DbType.String
                parameter.Direction = ParameterDirection.Output
                command.Parameters.Add(parameter)

                connection.Open()
                command.ExecuteNonQuery()
                ' Output parameter values stay on the parameter object after ExecuteNonQuery, so
                ' they can be read after the connection is closed.
                connection.Close()

                ' DBNull means no stored translation. The caller receives an empty string rather
                ' than Nothing, so an empty result is the only "not found" signal.
                If IsDBNull(parameter.Value) Then Return String.Empty

                Return CType(parameter.Value, String)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes an original and translated text pair for the current language pair through a stored
    ''' procedure. It returns nothing and reads no output.
    ''' </summary>
    Private Sub SaveStoredTranslation(ByVal stringToTranslate As String, ByVal translatedText As String)
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString

            Using command As DbCommand = providerFactory.CreateCommand()
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "dbo.gt_UpdateGoogleTranslation"
                command.Connection = connection

                Dim parameter As DbParameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@SystemSourceLanguageID"
                parameter.DbType = DbType.Int32
                parameter.Value = _sourceLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@SystemTargetLanguageID"
                parameter.DbType = DbType.Int32
                parameter.Value = _targetLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@OriginalText"
                parameter.DbType = DbType.String
                parameter.Value = stringToTranslate
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@TranslatedText"
                parameter.DbType = DbType.String
                parameter.Value = translatedText
                command.Parameters.Add(parameter)

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs a stored procedure with the language pair and original text only, with no translated
    ''' text and no output read back.
    ''' </summary>
    Private Sub RemoveStoredTranslation(ByVal stringToTranslate As String)
        Dim providerFactory As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using connection As DbConnection = providerFactory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString

            Using command As DbCommand = providerFactory.CreateCommand()
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "dbo.gt_UpdateGoogleTranslationCount"
                command.Connection = connection

                Dim parameter As DbParameter = providerFactory.CreateParameter()
                ' Unlike the other two procedure helpers, the two language parameter names here
                ' come from the lookup table rather than literals. The procedure depends on those
                ' entries giving the names it expects.
                parameter.ParameterName = StringLookup.GetString(14230)
                parameter.DbType = DbType.Int32
                parameter.Value = _sourceLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = StringLookup.GetString(14264)
                parameter.DbType = DbType.Int32
                parameter.Value = _targetLanguage.Id
                command.Parameters.Add(parameter)

                parameter = providerFactory.CreateParameter()
                parameter.ParameterName = "@OriginalText"
                parameter.DbType = DbType.String
                parameter.Value = stringToTranslate
                command.Parameters.Add(parameter)

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prepares the translated output location by copying the original file there. The copy happens
    ''' only when no file exists yet, so an existing translated file is never overwritten.
    ''' </summary>
    Private Sub CopyOriginalFile(ByVal translationFile As FileToTranslate)
        Dim directoryName As String = Path.GetDirectoryName(translationFile.TranslatedFileName)
        Dim originalFile As New FileInfo(translationFile.OriginalFileName)

        ' CreateDirectory does nothing when the folder exists and creates missing parents
        ' otherwise. If TranslatedFileName has no directory part, GetDirectoryName gives an empty
        ' string and CreateDirectory throws ArgumentException.
        Directory.CreateDirectory(directoryName)

        ' CopyTo without overwrite would throw if the target existed, so the existence check also
        ' avoids that exception. A file appearing between the check and the copy would still make
        ' it throw.
        If Not File.Exists(translationFile.TranslatedFileName) Then originalFile.CopyTo(translationFile.TranslatedFileName)
    End Sub

    ''' <summary>
    ''' Counts the bytes the string would take in UTF-8, not its character count. For example, "abc"
    ''' gives 3 and "é" gives 2. A Nothing argument throws ArgumentNullException.
    ''' </summary>
    Private Shared Function GetUtf8ByteCount(ByVal stringValue As String) As Integer
        Dim utf8 As New UTF8Encoding()
        Return utf8.GetByteCount(stringValue)
    End Function

    ''' <summary>
    ''' Wraps the tag id in a placeholder chosen by style and writes the attribute with that value
    ''' to writer.
    ''' </summary>
    Private Shared Sub WriteAttributeByMode(ByVal htmlNodeAttribute As HtmlAttribute, ByVal tagId As Integer, ByVal writer As StringWriter, ByVal style As WriteMode.PlaceholderStyle)
        Dim segmentValue As String = String.Empty

        ' SourceBold formats htmlTags with wordSegment on both sides of the tag id. SourceItalic
        ' uses italicSegment before it and wordSegment after it.
        Select Case style
            Case WriteMode.PlaceholderStyle.SourceBold
                segmentValue = FormatAttributeWithValue(htmlNodeAttribute, String.Format(htmlTags, wordSegment, tagId, wordSegment))
            Case WriteMode.PlaceholderStyle.SourceItalic
                segmentValue = FormatAttributeWithValue(htmlNodeAttribute, String.Format(htmlTags, italicSegment, tagId, wordSegment))
        End Select

        ' For any other style segmentValue stays empty, so an empty string is written and the
        ' attribute is omitted.
        writer.Write(segmentValue)
    End Sub

    ''' <summary>
    ''' Writes an attribute with the given value. For XML files, or when Globals.ChmTranslation is
    ''' set, greaterThanSymbol is first replaced with greaterThanText, then lessThanSymbol with
    ''' lessThanText. Every other case writes the value unchanged.
    ''' </summary>
    Private Sub WriteAttributeValue(ByVal htmlNodeAttribute As HtmlAttribute, ByVal segmentValue As String, ByVal writer As StringWriter)
        Dim stringValue As String = String.Empty

        If _fileExtension = Globals.FileExtensions.Xml Or Globals.ChmTranslation Then
            stringValue = FormatAttributeWithValue(htmlNodeAttribute, segmentValue.Replace(greaterThanSymbol, greaterThanText).Replace(lessThanSymbol, lessThanText))
        Else
            stringValue = FormatAttributeWithValue(htmlNodeAttribute, segmentValue)
        End If

        writer.Write(stringValue)
    End Sub
#End Region

#Region " Private Properties "

#End Region

#End Region
End Class
End Namespace
