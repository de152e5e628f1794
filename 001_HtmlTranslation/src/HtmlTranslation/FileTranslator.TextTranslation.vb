' Each block of source text is split into lines, or into segments for resx, and each piece gets
' one of three outcomes: it is written unchanged, it is replaced by a stored translation from the
' translation memory, or it is queued in textsToTranslate with a numbered placeholder written in
' its place in strEditor. Protected terms are swapped for indexed placeholders backed by the
' shared PlaceholderValues list. Queued texts are de-duplicated, so a repeated text reuses its
' list position while a new one takes textIndex; the two numbers agree only while textIndex tracks
' the list's count. TranslateSegmentsWithLimit follows the same path but caps queued words through
' the shared Globals.WordsAddedForTranslation counter.
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports System.IO
Imports Languages
Imports TranslationMemory

Namespace HtmlTranslation
Partial Friend Class FileTranslator

    Implements IDisposable

#Region "Private"

    ''' <summary>
    ''' Results go out through the caller's strEditor and textsToTranslate. textIndex advances only
    ''' when a new, non-empty text is queued, so the caller sees how many placeholders were
    ''' numbered.
    ''' </summary>
    Private Sub TranslateSegments(ByVal allText As String, ByRef strEditor As IO.StringWriter, _
                                ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, _
                                ByRef translationmemories As List(Of TranslationMemoryInfo), _
                                ByRef intNumberOfTranslationManual As Integer)
        ' The protected-term loop sets this flag, and it is cleared once that line has been
        ' queued, so it never carries over into the next line.
        Dim placeholderAdded As Boolean
        Dim indexOfStringInStringArray As Integer
        Dim count As Integer
        ' Pre-cleaning runs only when the output written so far already contains resource 10874.
        ' Resource 12682 is dropped, then resource 11568 is removed everywhere except inside
        ' occurrences of resource 12688 or 12786.
        If strEditor.ToString.Contains(StringResources.StringLookup.GetString(10874)) Then
            If allText.Contains(StringResources.StringLookup.GetString(12682)) Then
                allText = allText.Replace(StringResources.StringLookup.GetString(12682), "")
            End If
            If allText.Contains(StringResources.StringLookup.GetString(12688)) Then
                ' 12688 is parked as 12706 so that removing 11568 cannot cut into it, then it is
                ' restored. Any 12706 already in the text also comes back as 12688.
                allText = allText.Replace(StringResources.StringLookup.GetString(12688), StringResources.StringLookup.GetString(12706))
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
                allText = allText.Replace(StringResources.StringLookup.GetString(12706), StringResources.StringLookup.GetString(12688))
            ElseIf allText.Contains(StringResources.StringLookup.GetString(12786)) Then
                ' Same parking swap as above, using resource 12802 to protect 12786.
                allText = allText.Replace(StringResources.StringLookup.GetString(12786), StringResources.StringLookup.GetString(12802))
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
                allText = allText.Replace(StringResources.StringLookup.GetString(12802), StringResources.StringLookup.GetString(12786))
            Else
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
            End If
        End If

        ' For PHP, ASCX, ASP and ASPX files, the block may be empty once every match of pattern
        ' 12586 is stripped and the rest trimmed. In that case the whole block is written as it
        ' stands with the flag False, and nothing is queued.
        If IsPhpExtension(_fileExtension) OrElse
        _fileExtension = Globals.FileExtensions.Ascx OrElse
        _fileExtension = Globals.FileExtensions.Asp OrElse
        _fileExtension = Globals.FileExtensions.Aspx Then
            If Regex.Replace(allText, StringResources.StringLookup.GetString(12586), String.Empty).Trim = String.Empty Then
                WriteWithLineEnding(strEditor, allText, False)
                Exit Sub
            End If
        End If


        Dim txt, TrText, formmatedText As String
        Dim blnTranslate As Boolean
        Dim DeEntitizedText As String
        Dim translation_From_Db As TranslationMemoryInfo = Nothing
        DeEntitizedText = String.Empty
        TrText = String.Empty
        Dim fileLines As ArrayList

        ' Every item of fileLines is handled on its own below. A text split across two items is
        ' looked up and queued as two texts.
        If _fileExtension = Globals.FileExtensions.Resx Then
            fileLines = SplitIntoSegments(allText)
        Else
            fileLines = SplitIntoLines(allText)
        End If
        For lineIndex As Integer = 0 To fileLines.Count - 1
            Dim currentLine = CStr(fileLines(lineIndex))
            txt = currentLine
            ' The flag is computed against the whole allText, not just this line, and is passed on
            ' to every write made for this line.
            blnTranslate = HasBoundaryAfter(allText, currentLine)
            txt = NormalizeSegments(txt)
            ' Entities are decoded before the protected-term search so that terms match plain
            ' characters rather than their entity forms.
            txt = HtmlAgilityPack.HtmlEntity.DeEntitize(txt)
            ' URL translations skip protected-term substitution entirely and go straight to the
            ' memory lookup.
            If _translationType <> TranslationType.Url Then
                If Not String.IsNullOrEmpty(txt) Then
                    DeEntitizedText = txt
                    ' Editor holds the same text as txt, so the offsets that Find returns can be
                    ' used directly on txt. Terms equal to resource 7552 or 7546 are searched with
                    ' no options; every other term must match as a whole word.
                    Editor.Text = txt
                    For todoIndex As Integer = 0 To ProtectedTerms.Length - 1
                        Dim thisLocation As Integer
                        If String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7546)) = 0 Then
                            thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.None)
                        Else
                            thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.WholeWord)
                        End If
                        ' Find returns -1 when the term is absent. After each replacement Editor
                        ' is reloaded and searched again from the start, so the loop ends only
                        ' once the term no longer occurs, and the placeholder text must never
                        ' contain the term.
                        Do While thisLocation > -1
                            Dim strToDoText = txt.Substring(thisLocation, ProtectedTerms(todoIndex).ToString.Length)
                            ' The matched text is re-entitized and given the same two replacements
                            ' as the whole line gets later, so the stored value is in the form
                            ' that will be written back.
                            strToDoText = HtmlAgilityPack.HtmlEntity.Entitize(strToDoText, False).Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050))
                            ' Identical protected text always maps to one index. For example, a
                            ' term already stored at position 2 gets placeholder 2 again instead
                            ' of a new entry.
                            If Not PlaceholderValues.Contains(strToDoText) Then
                                indexOfStringInStringArray = PlaceholderValues.Add(strToDoText)
                            Else
                                indexOfStringInStringArray = PlaceholderValues.IndexOf(strToDoText)
                            End If

                            txt = txt.Remove(thisLocation, ProtectedTerms(todoIndex).ToString.Length)
                            ' The placeholder is resource 12384, then the decimal index, then
                            ' resource 12394. Index 3, for instance, gives those two strings
                            ' around the character 3.
                            txt = txt.Insert(thisLocation, StringResources.StringLookup.GetString(12384) & indexOfStringInStringArray & StringResources.StringLookup.GetString(12394))
                            placeholderAdded = True

                            'remove current text and go to the next one
                            Editor.Text = txt
                            If String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7546)) = 0 Then
                                thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.None)
                            Else
                                thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.WholeWord)
                            End If

                        Loop
                    Next
                    ' The same two replacements that were applied to each protected match are
                    ' applied to the rest of the line.
                    txt = txt.Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050))
                    DeEntitizedText = txt
                End If
                ' A line that holds any protected term is queued whole, as modified, and skips the
                ' memory lookup and the tag handling below.
                If placeholderAdded Then
                    If Not textsToTranslate.Contains(DeEntitizedText) Then
                        ' A text that is empty once resource 12910 is removed is neither queued
                        ' nor written, so nothing at all reaches strEditor for that line.
                        If Not String.IsNullOrEmpty(DeEntitizedText.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                            textsToTranslate.Add(DeEntitizedText)
                            WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                            textIndex = textIndex + 1
                        End If

                    Else

                        ' A repeated text reuses the index of its first occurrence, so one
                        ' translation fills every placeholder that carries that number.
                        count = textsToTranslate.IndexOf(DeEntitizedText)
                        WriteNumberedPlaceholder(strEditor, count, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                    End If
                    placeholderAdded = False
                    Continue For
                End If
            End If

            ' A line that ends in trimmed resource 1686 and has other content besides is treated
            ' as a boundary line even when HasBoundaryAfter said it was not.
            If Not blnTranslate AndAlso
                Not String.IsNullOrEmpty(txt.Replace(StringResources.StringLookup.GetString(1686).Trim, String.Empty).Trim) AndAlso
                txt.EndsWith(StringResources.StringLookup.GetString(1686).Trim) Then
                blnTranslate = True
            End If

            ' CleanText produces the lookup key. An empty key means there is nothing to translate,
            ' so the original line is written.
            formmatedText = CleanText(txt)
            If formmatedText = String.Empty Then
                WriteWithLineEnding(strEditor, txt, blnTranslate)
                Continue For
            Else
                ' FindTranslation is keyed on the source and target language ids plus the cleaned
                ' text. A miss is recognised by a Nothing SourceText, so the returned object
                ' itself is expected to be non-null.
                translation_From_Db = TranslationMemoryRepository.FindTranslation(_sourceLanguage.Id, _targetLanguage.Id, formmatedText)
            End If

            If IsNothing(translation_From_Db.SourceText) Then
                Dim platToTex = String.Empty
                ' ReplaceFirstTagWithPlaceholder returns the placeholder it used through
                ' platToTex. If the line is nothing but that placeholder, it is pure markup and is
                ' written unchanged.
                Dim NOHTMLTags = ReplaceFirstTagWithPlaceholder(txt, platToTex)
                If Not String.IsNullOrEmpty(platToTex) AndAlso NOHTMLTags.Replace(platToTex, String.Empty) = String.Empty Then
                    WriteWithLineEnding(strEditor, txt, blnTranslate)
                    Continue For
                Else
                    platToTex = String.Empty
                    ' The next pass replaces every remaining tag. If only placeholders are left,
                    ' the once-replaced text is written rather than the original.
                    Dim plainTextReserved = ReplaceAllTagsWithPlaceholders(NOHTMLTags, platToTex)

                    If Not String.IsNullOrEmpty(platToTex) AndAlso plainTextReserved.Replace(platToTex, String.Empty) = String.Empty Then
                        WriteWithLineEnding(strEditor, NOHTMLTags, blnTranslate)
                        Continue For
                    Else
                        NOHTMLTags = plainTextReserved
                        ' Newlines are swapped for resource 11582 so that the queued text is a
                        ' single line.
                        NOHTMLTags = NOHTMLTags.Replace(Environment.NewLine, StringResources.StringLookup.GetString(11582))
                        If blnTranslate Then
                            ' On boundary lines, TrimEnd removes the whole trailing run of the
                            ' characters in trimmed resource 1686, not just one copy.
                            If NOHTMLTags.EndsWith(StringResources.StringLookup.GetString(1686).Trim) Then
                                NOHTMLTags = NOHTMLTags.TrimEnd(StringResources.StringLookup.GetString(1686).Trim.ToCharArray)
                            End If
                        End If
                        If Not textsToTranslate.Contains(NOHTMLTags) Then

                            If Not String.IsNullOrEmpty(NOHTMLTags.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                                textsToTranslate.Add(NOHTMLTags)
                                WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                                textIndex = textIndex + 1
                            End If

                        Else
                            indexOfStringInStringArray = textsToTranslate.IndexOf(NOHTMLTags)
                            WriteNumberedPlaceholder(strEditor, indexOfStringInStringArray, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                        End If
                    End If
                End If
            Else
                ' LastUpdateCheck is loaded once, and only when first needed, before any
                ' NextUpdateDate comparison.
                If LastUpdateCheck = Nothing Then InitializeServerDate()

                ' A stored entry is queued again only when it is not locked, was not added or
                ' modified by the user, and LastUpdateCheck is on or after its NextUpdateDate.
                ' Otherwise its TargetText is written directly.
                If Not translation_From_Db.LockTranslation AndAlso Not translation_From_Db.AddedOrModifiedByUser AndAlso TranslationMemoryRepository.IsOnOrAfter(LastUpdateCheck, translation_From_Db.NextUpdateDate) Then
                    ' The entry's own SourceText is what gets queued and de-duplicated, not the
                    ' cleaned key or the current line.
                    If Not textsToTranslate.Contains(translation_From_Db.SourceText) Then

                        If Not String.IsNullOrEmpty(translation_From_Db.SourceText.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                            textsToTranslate.Add(translation_From_Db.SourceText)
                            WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                            textIndex = textIndex + 1
                        End If

                    Else
                        count = textsToTranslate.IndexOf(translation_From_Db.SourceText)
                        WriteNumberedPlaceholder(strEditor, count, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                    End If
                    ' An entry queued again is deleted; its new translation is saved in its place.
                    ' An entry written from memory is kept.
                    TranslationMemoryRepository.DeleteTranslation(translation_From_Db.Id)
                Else
                    'translated from local db 
                    Dim finalTxt = translation_From_Db.TargetText
                    ' With EncodeEntities on, the stored text is entitized. Otherwise only three
                    ' replacements are made, mapping resource 12916 to 11568 and reversing the two
                    ' replacements made on input.
                    If EncodeEntities Then
                        finalTxt = HtmlAgilityPack.HtmlEntity.Entitize(finalTxt, False)
                    Else
                        finalTxt = finalTxt.Replace(StringResources.StringLookup.GetString(12916), StringResources.StringLookup.GetString(11568)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050)).Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062))
                    End If
                    WriteWithLineEnding(strEditor, finalTxt, blnTranslate)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This routine behaves like TranslateSegments but stops adding text once
    ''' Globals.WordsAddedForTranslation, which is shared across calls, reaches the word limit.
    ''' Memory hits count toward the limit as well as queued texts.
    ''' </summary>
    Private Sub TranslateSegmentsWithLimit(ByVal allText As String, ByRef strEditor As IO.StringWriter, _
                                ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, _
                                ByRef translationmemories As List(Of TranslationMemoryInfo), _
                                ByRef intNumberOfTranslationManual As Integer)
        Dim placeholderAdded As Boolean
        ' Both counters are declared once per call and are used only by the line-cutting loops
        ' below.
        Dim wordCounter, wordIndex As Integer
        If strEditor.ToString.Contains(StringResources.StringLookup.GetString(10874)) Then
            If allText.Contains(StringResources.StringLookup.GetString(12682)) Then
                allText = allText.Replace(StringResources.StringLookup.GetString(12682), "")
            End If
            If allText.Contains(StringResources.StringLookup.GetString(12688)) Then
                allText = allText.Replace(StringResources.StringLookup.GetString(12688), StringResources.StringLookup.GetString(12706))
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
                allText = allText.Replace(StringResources.StringLookup.GetString(12706), StringResources.StringLookup.GetString(12688))
            ElseIf allText.Contains(StringResources.StringLookup.GetString(12786)) Then
                allText = allText.Replace(StringResources.StringLookup.GetString(12786), StringResources.StringLookup.GetString(12802))
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
                allText = allText.Replace(StringResources.StringLookup.GetString(12802), StringResources.StringLookup.GetString(12786))
            Else
                allText = allText.Replace(StringResources.StringLookup.GetString(11568), "")
            End If
        End If

        If IsPhpExtension(_fileExtension) OrElse
        _fileExtension = Globals.FileExtensions.Ascx OrElse
        _fileExtension = Globals.FileExtensions.Asp OrElse
        _fileExtension = Globals.FileExtensions.Aspx Then
            If Regex.Replace(allText, StringResources.StringLookup.GetString(12586), String.Empty).Trim = String.Empty Then
                WriteWithLineEnding(strEditor, allText, False)
                Exit Sub
            End If
        End If


        Dim TrText As String
        Dim blnTranslate As Boolean
        Dim DeEntitizedText As String
        Dim translation_From_Db As TranslationMemoryInfo = Nothing
        DeEntitizedText = String.Empty
        TrText = String.Empty
        Dim remainingText As String = String.Empty
        Dim currentLine As String
        Dim fileLines As ArrayList
        Dim txt As String
        Dim wordLimit As Integer
        ' URL translations allow 300 words and everything else allows 200. Both values are
        ' compared against the running total in Globals.WordsAddedForTranslation.
        If _translationType = TranslationType.Url Then
            wordLimit = 300
        Else
            wordLimit = 200
        End If

        If _fileExtension = Globals.FileExtensions.Resx Then
            fileLines = SplitIntoSegments(allText)
        Else
            fileLines = SplitIntoLines(allText)
        End If
        For lineIndex As Integer = 0 To fileLines.Count - 1
            currentLine = CStr(fileLines(lineIndex))
            txt = currentLine
            ' Resource 8920 is turned into 1686 before counting, so the word count and the later
            ' split see the same text.
            txt = txt.Replace(StringResources.StringLookup.GetString(8920), StringResources.StringLookup.GetString(1686))
            blnTranslate = HasBoundaryAfter(allText, currentLine)
            txt = NormalizeSegments(txt)
            ' The count is taken on the normalized but still entitized text, because DeEntitize
            ' only runs after the cutting step.
            Dim wordCount As Integer = Globals.WordCountForLimitation(txt)
            ' For example, with a limit of 200, 150 words already added and an 80-word line, 230
            ' exceeds the limit and the remaining room is 50. Since 50 is more than 30, the line
            ' is cut to its first 50 counted words. A room of 30 or less sets LimitReached
            ' instead.
            If Globals.WordsAddedForTranslation + wordCount > wordLimit Then
                If wordLimit - Globals.WordsAddedForTranslation > 30 Then
                    ' Pieces come from splitting on pattern 12586's neighbour, resource 1712. Each
                    ' piece is appended with resource 8952 after it, but pieces that are empty or
                    ' equal to resource 1686 do not count toward wordCounter.
                    Dim words As String() = Regex.Split(txt, StringResources.StringLookup.GetString(1712))
                    Dim partialText As String = String.Empty
                    Do While wordCounter < wordLimit - Globals.WordsAddedForTranslation
                        partialText = partialText & words(wordIndex) & StringResources.StringLookup.GetString(8952)
                        If words(wordIndex) <> StringResources.StringLookup.GetString(1686) AndAlso Not String.IsNullOrEmpty(words(wordIndex)) Then
                            wordCounter = wordCounter + 1
                        End If
                        wordIndex = wordIndex + 1
                    Loop
                    ' The pieces past the cut are gathered into remainingText with resource 8952
                    ' before each one.
                    Do While wordIndex < words.Length
                        remainingText = remainingText & StringResources.StringLookup.GetString(8952) & words(wordIndex)
                        wordIndex = wordIndex + 1
                    Loop
                    txt = partialText
                    ' wordCount is set to exactly the remaining room, so adding it later brings
                    ' the running total to the limit.
                    wordCount = wordLimit - Globals.WordsAddedForTranslation
                Else
                    ' Resx, XML and CHM translations write the line raw, with no line-ending
                    ' handling, and keep going so that the rest of the file is preserved. Every
                    ' other type stops processing the remaining lines here.
                    LimitReached = True
                    If Not (_fileExtension = Globals.FileExtensions.Resx Or _fileExtension = Globals.FileExtensions.Xml Or Globals.ChmTranslation) Then
                        Exit For
                    End If
                    strEditor.Write(txt)
                    Continue For
                End If
            End If
            txt = HtmlAgilityPack.HtmlEntity.DeEntitize(txt)
            If _translationType <> TranslationType.Url Then
                If Not String.IsNullOrEmpty(txt) Then
                    DeEntitizedText = txt
                    Editor.Text = txt
                    ' The protected-term substitution here is the same as in TranslateSegments:
                    ' Find offsets index into txt, and each match is replaced until none remains.
                    For todoIndex As Integer = 0 To ProtectedTerms.Length - 1
                        Dim thisLocation As Integer
                        If String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7546)) = 0 Then
                            thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.None)
                        Else
                            thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.WholeWord)
                        End If
                        Do While thisLocation > -1
                            Dim strToDoText = txt.Substring(thisLocation, ProtectedTerms(todoIndex).ToString.Length)
                            strToDoText = HtmlAgilityPack.HtmlEntity.Entitize(strToDoText, False).Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050))
                            Dim indexOfStringInStringArray As Integer
                            ' The same protected text always reuses its PlaceholderValues index.
                            If Not PlaceholderValues.Contains(strToDoText) Then
                                indexOfStringInStringArray = PlaceholderValues.Add(strToDoText)
                            Else
                                indexOfStringInStringArray = PlaceholderValues.IndexOf(strToDoText)
                            End If

                            txt = txt.Remove(thisLocation, ProtectedTerms(todoIndex).ToString.Length)
                            txt = txt.Insert(thisLocation, StringResources.StringLookup.GetString(12384) & indexOfStringInStringArray & StringResources.StringLookup.GetString(12394))
                            placeholderAdded = True

                            'remove current text and go to the next one
                            Editor.Text = txt
                            If String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(todoIndex).ToString, StringResources.StringLookup.GetString(7546)) = 0 Then
                                thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.None)
                            Else
                                thisLocation = Editor.Find(ProtectedTerms(todoIndex).ToString, RichTextBoxFinds.WholeWord)
                            End If

                        Loop
                    Next
                    txt = txt.Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050))
                    DeEntitizedText = txt
                End If
                ' As in TranslateSegments, a line holding a protected term is queued whole and
                ' bypasses the memory lookup.
                If placeholderAdded Then
                    If Not textsToTranslate.Contains(DeEntitizedText) Then
                        If Not String.IsNullOrEmpty(DeEntitizedText.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                            textsToTranslate.Add(DeEntitizedText)
                            ' Words are charged to the limit only when a text is newly queued. A
                            ' repeat reuses an index and adds nothing.
                            Globals.WordsAddedForTranslation = Globals.WordsAddedForTranslation + wordCount
                            WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                            textIndex = textIndex + 1
                        End If

                    Else

                        Dim count As Integer = textsToTranslate.IndexOf(DeEntitizedText)
                        WriteNumberedPlaceholder(strEditor, count, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                    End If
                    placeholderAdded = False
                    Continue For
                End If
            End If

            ' This is the same trailing-resource-1686 boundary rule as in TranslateSegments.
            If Not blnTranslate AndAlso
                Not String.IsNullOrEmpty(txt.Replace(StringResources.StringLookup.GetString(1686).Trim, String.Empty).Trim) AndAlso
                txt.EndsWith(StringResources.StringLookup.GetString(1686).Trim) Then
                blnTranslate = True
            End If

            Dim formmatedText As String = CleanText(txt)
            If formmatedText = String.Empty Then
                WriteWithLineEnding(strEditor, txt, blnTranslate)
                Continue For
            Else
                ' This memory lookup behaves exactly as it does in TranslateSegments.
                translation_From_Db = TranslationMemoryRepository.FindTranslation(_sourceLanguage.Id, _targetLanguage.Id, formmatedText)
            End If

            If IsNothing(translation_From_Db.SourceText) Then
                Dim platToTex = String.Empty
                ' Pure-markup lines are written unchanged and cost no words.
                Dim NOHTMLTags = ReplaceFirstTagWithPlaceholder(txt, platToTex)
                If Not String.IsNullOrEmpty(platToTex) AndAlso NOHTMLTags.Replace(platToTex, String.Empty) = String.Empty Then
                    WriteWithLineEnding(strEditor, txt, blnTranslate)
                    Continue For
                Else
                    platToTex = String.Empty
                    Dim plainTextReserved = ReplaceAllTagsWithPlaceholders(NOHTMLTags, platToTex)

                    If Not String.IsNullOrEmpty(platToTex) AndAlso plainTextReserved.Replace(platToTex, String.Empty) = String.Empty Then
                        WriteWithLineEnding(strEditor, NOHTMLTags, blnTranslate)
                        Continue For
                    Else
                        NOHTMLTags = plainTextReserved
                        NOHTMLTags = NOHTMLTags.Replace(Environment.NewLine, StringResources.StringLookup.GetString(11582))
                        If blnTranslate Then
                            If NOHTMLTags.EndsWith(StringResources.StringLookup.GetString(1686).Trim) Then
                                NOHTMLTags = NOHTMLTags.TrimEnd(StringResources.StringLookup.GetString(1686).Trim.ToCharArray)
                            End If
                        End If
                        If Not textsToTranslate.Contains(NOHTMLTags) Then

                            If Not String.IsNullOrEmpty(NOHTMLTags.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                                textsToTranslate.Add(NOHTMLTags)
                                ' Only newly queued tag-stripped texts are charged to the limit.
                                Globals.WordsAddedForTranslation = Globals.WordsAddedForTranslation + wordCount
                                WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                                textIndex = textIndex + 1
                            End If

                        Else
                            Dim existingIndex As Integer = textsToTranslate.IndexOf(NOHTMLTags)
                            WriteNumberedPlaceholder(strEditor, existingIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                        End If
                    End If
                End If
            Else
                ' A memory hit is charged once for each distinct TargetText, tracked through
                ' CountedTranslations. The Add runs on every hit, whether or not that text was
                ' already counted.
                If Not CountedTranslations.Contains(translation_From_Db.TargetText) Then
                    Globals.WordsAddedForTranslation = Globals.WordsAddedForTranslation + wordCount
                End If
                CountedTranslations.Add(translation_From_Db.TargetText)

                If LastUpdateCheck = Nothing Then InitializeServerDate()

                ' This is the same refresh test as in TranslateSegments: an unlocked entry that
                ' the user has not edited, and whose NextUpdateDate has been reached, is queued
                ' again.
                If (Not translation_From_Db.LockTranslation AndAlso Not translation_From_Db.AddedOrModifiedByUser) And TranslationMemoryRepository.IsOnOrAfter(LastUpdateCheck, translation_From_Db.NextUpdateDate) Then
                    If Not textsToTranslate.Contains(translation_From_Db.SourceText) Then

                        If Not String.IsNullOrEmpty(translation_From_Db.SourceText.Replace(StringResources.StringLookup.GetString(12910).ToString, String.Empty)) Then
                            textsToTranslate.Add(translation_From_Db.SourceText)
                            WriteNumberedPlaceholder(strEditor, textIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                            textIndex = textIndex + 1
                        End If

                    Else
                        Dim sourceIndex As Integer = textsToTranslate.IndexOf(translation_From_Db.SourceText)
                        WriteNumberedPlaceholder(strEditor, sourceIndex, blnTranslate, WriteMode.PlaceholderStyle.TranslationFound)
                    End If
                    ' Here the entry is deleted only when it is queued again, as in TranslateSegments.
                    TranslationMemoryRepository.DeleteTranslation(translation_From_Db.Id)
                Else
                    'translated from local db 
                    Dim finalTxt = translation_From_Db.TargetText
                    ' Output encoding for stored translations matches TranslateSegments: either
                    ' full entitizing or the three reverse replacements.
                    If EncodeEntities Then
                        finalTxt = HtmlAgilityPack.HtmlEntity.Entitize(finalTxt, False)
                    Else
                        finalTxt = finalTxt.Replace(StringResources.StringLookup.GetString(12916), StringResources.StringLookup.GetString(11568)).Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050)).Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062))
                    End If
                    WriteWithLineEnding(strEditor, finalTxt, blnTranslate)
                End If
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
