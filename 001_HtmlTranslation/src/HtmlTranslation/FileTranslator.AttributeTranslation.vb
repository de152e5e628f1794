' The code decides, for one HTML attribute, whether its value is written back unchanged, written
' from a stored translation, or replaced by a numbered reference into a list of phrases queued for
' translation. Both methods follow the same path. Values already split into marked segments go to
' WriteMarkedSegments. Protected terms are swapped for indexed placeholders using the Editor
' search, and the cleaned text is then looked up in the translation memory. The phrase list, its
' running index, PlaceholderValues and the memory repository are shared across calls, so the
' numbers written depend on the order of calls. The second method also keeps a per-run word budget
' in Globals.WordsAddedForTranslation.
Imports System.IO
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports StringResources
Imports TranslationMemory
Imports WriteMode

Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable

#Region "Tokens Protection"

    ''' <summary>
    ''' If the specified value is mapped to another Token
    ''' then it replace it in the text and add a new instance just for it
    ''' </summary>
    ''' <param name="attr">Attribute of which text will be replaced with a token number</param>
    ''' <param name="output">Stream that is used for writing HTML</param>
    ''' <param name="textsToTranslate">List of phrases that need translation</param>
    ''' <remarks></remarks>
    Private Sub TranslateAttribute(ByVal attr As HtmlAttribute, ByRef output As StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)
        'if the file is a PHP, .aspx, .ascx or .asp file
        If IsPhpExtension(_fileExtension) OrElse _
        _fileExtension = Globals.FileExtensions.Ascx OrElse _
        _fileExtension = Globals.FileExtensions.Asp OrElse _
        _fileExtension = Globals.FileExtensions.Aspx Then
            ' In PHP and ASP-family files, a value that is blank once the lookup pattern is
            ' removed by Regex is written back verbatim, and nothing is queued for it.
            If Regex.Replace(attr.Value, StringLookup.GetString(12586), String.Empty).Trim() = String.Empty Then
                WriteAttributeValue(attr, attr.Value, output)
                Return
            End If
        End If
        Dim attributeStart As String = String.Empty 'used to set value of token to this variable for mapping of tokens
        Dim value As String = attr.Value.Trim()
        Dim Target As String = String.Empty
        Dim Source As String = String.Empty

        ' placeholderAdded becomes True once any protected term is replaced, and it alone selects
        ' the early queuing path below.
        Dim placeholderAdded As Boolean
        Dim foundIndex As Integer
        Dim placeholderIndex As Integer
        Dim sourceIndex As Integer
        Dim storedTranslation As TranslationMemoryInfo = Nothing

        ' The working copy gets one lookup replacement and NormalizeSegments before the marker
        ' test, so that test sees normalized text rather than the raw attribute value.
        Dim TempTokenValue As String = value
        TempTokenValue = TempTokenValue.Replace(StringLookup.GetString(8920), StringLookup.GetString(1686))
        TempTokenValue = NormalizeSegments(TempTokenValue)

        'if the value has to be tokenize and the value has not been tokenize before (if the value exists in the token list)
        If TempTokenValue.Contains(StringLookup.GetString(8826)) AndAlso TempTokenValue.Contains(StringLookup.GetString(8834)) Then
            ' When both marker strings are present, the value is already segmented. The attribute
            ' name and opening text are written here, and WriteMarkedSegments emits the body,
            ' doing its own queuing with the same list and index. The method then closes the value
            ' and returns.
            attributeStart &= attr.Name & StringLookup.GetString(13030)
            'write the transalated char to the file
            output.Write(attributeStart)
            attributeStart = String.Empty
            WriteMarkedSegments(TempTokenValue, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
            output.Write(StringLookup.GetString(12966))
            output.Write(StringLookup.GetString(8952))
            Return
        End If

        'remove &nbsp; from the string, coz han sb ni change krny k bd issh jota ni hona, topic files ma this is done by the api. This is done for other file types.
        TempTokenValue = HtmlEntity.DeEntitize(TempTokenValue)

        ' Protected-term substitution runs for every translation type except Url. Url values skip
        ' straight to the memory lookup.
        If _translationType <> TranslationType.Url Then
            If Not String.IsNullOrEmpty(TempTokenValue) Then
                Source = TempTokenValue

                Editor.Text = TempTokenValue
                Dim i As Integer
                ' Each protected term is searched with Editor.Find, whole-word, except for two
                ' specific terms that are matched anywhere. Each hit is entitized and stored once
                ' in PlaceholderValues: Add returns the new index, and a duplicate reuses IndexOf.
                ' The hit is then replaced in the text by a numbered placeholder, so a term stored
                ' at index 3 becomes the two lookup strings around 3.
                For i = 0 To ProtectedTerms.Length - 1
                    If String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7546)) = 0 Then
                        foundIndex = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.None)  'to allow to find & symbol.
                    Else
                        foundIndex = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.WholeWord)
                    End If
                    Do While foundIndex > -1
                        ' foundIndex is a position in Editor.Text, which was just set from
                        ' TempTokenValue, so it is used directly as an offset into TempTokenValue.
                        Dim termText As String = TempTokenValue.Substring(foundIndex, ProtectedTerms(i).ToString().Length)
                        termText = HtmlEntity.Entitize(termText, False).Replace(StringLookup.GetString(5188), StringLookup.GetString(12062)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050))
                        If Not PlaceholderValues.Contains(termText) Then
                            placeholderIndex = PlaceholderValues.Add(termText)
                        Else
                            placeholderIndex = PlaceholderValues.IndexOf(termText)
                        End If
                        TempTokenValue = TempTokenValue.Remove(foundIndex, ProtectedTerms(i).ToString().Length)
                        TempTokenValue = TempTokenValue.Insert(foundIndex, StringLookup.GetString(12384) & placeholderIndex & StringLookup.GetString(12394))
                        placeholderAdded = True
                        ' Editor.Text is reset after every replacement, so the next Find sees the
                        ' replaced text. Find then returns -1 once no occurrence of the term is
                        ' left.
                        Editor.Text = TempTokenValue
                        If String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7546)) = 0 Then
                            foundIndex = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.None)
                        Else
                            foundIndex = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.WholeWord)
                        End If
                    Loop
                Next
                ' The same pair of replacements already applied to each term is applied to the
                ' whole text, so the queued phrase matches the stored placeholder values.
                TempTokenValue = TempTokenValue.Replace(StringLookup.GetString(5188), StringLookup.GetString(12062)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050))
                Source = TempTokenValue
            End If
            ' Once any term was replaced, the text is queued in its placeholder form and
            ' translation memory is never consulted. A new phrase gets the current textIndex and
            ' is appended. A phrase already queued reuses its position. A phrase that is empty
            ' once lookup 12910 is removed is neither written nor queued.
            If placeholderAdded Then
                If Not textsToTranslate.Contains(Source) Then
                    If Not String.IsNullOrEmpty(Source.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                        WriteAttributeByMode(attr, textIndex, output, PlaceholderStyle.Token)
                        ' textIndex goes up with every textsToTranslate.Add, so the number written
                        ' for a phrase stays equal to its position in textsToTranslate for as long
                        ' as textIndex and textsToTranslate.Count start out equal.
                        textIndex += 1
                        textsToTranslate.Add(Source)
                    End If
                Else
                    ' Identical texts in different attributes share one queue entry, because the
                    ' existing position from IndexOf is written instead of a new index.
                    foundIndex = textsToTranslate.IndexOf(Source)
                    WriteAttributeByMode(attr, foundIndex, output, PlaceholderStyle.Token)
                End If
                Return
            End If
        End If
        ' CleanText produces the memory lookup key. If it is empty, the de-entitized value is
        ' written back unchanged.
        Dim valueNew = CleanText(TempTokenValue)
        If valueNew = String.Empty Then
            WriteAttributeValue(attr, TempTokenValue, output)
            Return
        End If

        ' The key is looked up for the current source and target language ids. A result whose
        ' SourceText is Nothing is treated as a miss.
        storedTranslation = TranslationMemoryRepository.FindTranslation(_sourceLanguage.Id, _targetLanguage.Id, valueNew)

        If IsNothing(storedTranslation.SourceText) Then
            Dim Extracted As String = String.Empty
            ' On a miss, the first tag is swapped for a placeholder. If nothing is left once the
            ' extracted text is removed, the value was only markup and is written back as it was.
            Dim RemovedHtmlTags = ReplaceFirstTagWithPlaceholder(TempTokenValue, Extracted)
            If Not String.IsNullOrEmpty(Extracted) AndAlso RemovedHtmlTags.Replace(Extracted, String.Empty) = String.Empty Then
                WriteAttributeValue(attr, TempTokenValue, output)
                Return
            End If
            Extracted = String.Empty
            ' The second pass swaps all remaining tags. If again nothing else remains, the
            ' first-pass text is written back. Otherwise the fully placeholdered text becomes the
            ' phrase to queue.
            Dim RemovedTagsBetweenPuncs = ReplaceAllTagsWithPlaceholders(RemovedHtmlTags, Extracted)
            If Not String.IsNullOrEmpty(Extracted) AndAlso RemovedTagsBetweenPuncs.Replace(Extracted, String.Empty) = String.Empty Then
                WriteAttributeValue(attr, RemovedHtmlTags, output)
                Return
            Else
                RemovedHtmlTags = RemovedTagsBetweenPuncs
                ' Newlines are replaced before queuing, so both the duplicate check and the queued
                ' entry use the single-line form.
                RemovedHtmlTags = RemovedHtmlTags.Replace(System.Environment.NewLine, StringLookup.GetString(11582))
                If Not textsToTranslate.Contains(RemovedHtmlTags) Then
                    If Not String.IsNullOrEmpty(RemovedHtmlTags.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                        WriteAttributeByMode(attr, textIndex, output, PlaceholderStyle.Token)
                        textIndex += 1
                        textsToTranslate.Add(RemovedHtmlTags)
                    End If
                Else
                    foundIndex = textsToTranslate.IndexOf(RemovedHtmlTags)
                    WriteAttributeByMode(attr, foundIndex, output, PlaceholderStyle.Token)
                End If
            End If
            Return
        Else

            'if current date & time exceeds next update date
            If LastUpdateCheck = DateTime.MinValue Then
                ' LastUpdateCheck at MinValue means the server date has not been loaded yet. It is
                ' loaded lazily here, before the first date comparison.
                InitializeServerDate()
            End If
            ' A stored entry is refreshed only when it is neither locked nor user-edited and
            ' LastUpdateCheck is on or after its NextUpdateDate. Because And joins the last test,
            ' IsOnOrAfter is evaluated on every hit. A refreshed entry has its SourceText queued,
            ' or its existing index reused, and is then deleted from the repository.
            If Not (storedTranslation.LockTranslation) AndAlso Not (storedTranslation.AddedOrModifiedByUser) And TranslationMemoryRepository.IsOnOrAfter(LastUpdateCheck, storedTranslation.NextUpdateDate) Then
                'otherwise if the source text is not in the list of phrases that need translation 
                If Not textsToTranslate.Contains(storedTranslation.SourceText) Then
                    'if the source translation is not empty after being stripped of &nbsp; and whitespaces/spaces
                    If Not String.IsNullOrEmpty(storedTranslation.SourceText.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                        WriteAttributeByMode(attr, textIndex, output, PlaceholderStyle.Token)
                        textIndex += 1
                        textsToTranslate.Add(storedTranslation.SourceText)
                    End If
                Else
                    sourceIndex = textsToTranslate.IndexOf(storedTranslation.SourceText)
                    WriteAttributeByMode(attr, sourceIndex, output, PlaceholderStyle.Token)
                End If
                TranslationMemoryRepository.DeleteTranslation(storedTranslation.Id)
            Else
                ' A stored translation that is still current is written straight into the
                ' attribute after three lookup replacements, and no queue entry is made.
                Dim tempValue As String = storedTranslation.TargetText
                tempValue = tempValue.Replace(StringLookup.GetString(12916), StringLookup.GetString(11568)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050)).Replace(StringLookup.GetString(5188), StringLookup.GetString(12062))
                WriteAttributeValue(attr, tempValue, output)
            End If
        End If

    End Sub
#End Region

#Region "Tokens Protection (Count Limitation)"

    ''' <summary>
    ''' If the specified value is mapped to another Token
    ''' then it replace it in the text and add a new instance just for it
    ''' </summary>
    ''' <param name="e">Event arguments of which text will be replaced with a token number</param>
    ''' <param name="o">Stream that is used for writing HTML</param>
    ''' <param name="p">List of phrases that need translation</param>
    ''' <remarks></remarks>
    Private Sub TranslateAttributeWithWordLimit(ByVal e As HtmlAttribute, ByRef o As StringWriter, ByRef p As ArrayList, ByRef x As Integer, ByRef y As List(Of TranslationMemoryInfo), ByRef ag As Integer)
        'if the file is a PHP, .aspx, .ascx or .asp file
        If IsPhpExtension(_fileExtension) OrElse _
        _fileExtension = Globals.FileExtensions.Ascx OrElse _
        _fileExtension = Globals.FileExtensions.Asp OrElse _
        _fileExtension = Globals.FileExtensions.Aspx Then
            ' Apart from the word budget, this method follows TranslateAttribute step by step. Its
            ' parameters line up with that method's by position: o is the writer, p the phrase
            ' list, x the running index, y the memories and ag the manual count.
            If Regex.Replace(e.Value, StringLookup.GetString(12586), String.Empty).Trim() = String.Empty Then
                WriteAttributeValue(e, e.Value, o)
                Return
            End If
        End If
        Dim temp2 As String = String.Empty 'used to set value of token to this variable for mapping of tokens
        Dim value As String = e.Value.Trim()
        Dim Target As String = String.Empty
        Dim Source As String = String.Empty

        ' bb records whether a protected term was replaced. dd holds Find and IndexOf positions,
        ' ee a placeholder index and ff a queue position.
        Dim bb As Boolean
        Dim dd As Integer
        Dim ee As Integer
        Dim ff As Integer

        Dim D As TranslationMemoryInfo = Nothing
        Dim RemainingText As String = String.Empty
        Dim WordsCount As Integer

        ' WordsCount is the run's word budget: 300 for Url translation and 200 otherwise. It is
        ' compared with the running total in Globals.WordsAddedForTranslation.
        If _translationType = TranslationType.Url Then
            WordsCount = 300
        Else
            WordsCount = 200
        End If

        Dim TempTokenValue As String = value
        TempTokenValue = TempTokenValue.Replace(StringLookup.GetString(8920), StringLookup.GetString(1686))
        TempTokenValue = NormalizeSegments(TempTokenValue)

        'if the value has to be tokenize and the value has not been tokenize before (if the value exists in the token list)
        If TempTokenValue.Contains(StringLookup.GetString(8826)) AndAlso TempTokenValue.Contains(StringLookup.GetString(8834)) Then
            temp2 &= e.Name & StringLookup.GetString(13030)
            'write the transalated char to the file
            o.Write(temp2)
            temp2 = String.Empty
            WriteMarkedSegments(TempTokenValue, o, p, x, y, ag)
            o.Write(StringLookup.GetString(12966))
            o.Write(StringLookup.GetString(8952))
            Return
        End If

        'count limitation code
        Dim WordsAdded As Integer = Globals.WordCountForLimitation(TempTokenValue)
        ' Suppose the budget is 200, 150 words are used and this value has 80. Since 230 exceeds
        ' 200 and the 50 words left exceed 30, the value is split by the lookup regex. The first
        ' 50 counted pieces are kept, and WordsAdded becomes 50. With 30 or fewer words left,
        ' truncation is not tried.
        If Globals.WordsAddedForTranslation + WordsAdded > WordsCount Then
            If (WordsCount - Globals.WordsAddedForTranslation) > 30 Then
                Dim str() As String
                str = Regex.Split(TempTokenValue, StringLookup.GetString(1712))

                Dim hoer As String = String.Empty
                Dim j As Integer = 0
                Dim CountName As Integer = 0
                ' Pieces that are empty or equal to lookup 1686 are appended to the kept text but
                ' not counted, so j counts only real words. Each kept piece is followed by lookup
                ' 8952.
                While j < (WordsCount - Globals.WordsAddedForTranslation)
                    hoer += str(CountName) & StringLookup.GetString(8952)
                    If str(CountName) <> StringLookup.GetString(1686) AndAlso String.IsNullOrEmpty(str(CountName)) = False Then
                        j += 1
                    End If
                    CountName = CountName + 1
                End While
                While CountName < str.Length
                    RemainingText &= StringLookup.GetString(8952) & str(CountName)
                    CountName = CountName + 1
                End While
                TempTokenValue = hoer
                WordsAdded = WordsCount - Globals.WordsAddedForTranslation
            Else
                ' With the budget nearly spent, LimitReached is set and the attribute is not
                ' queued. For Resx, Xml or CHM translation it is written back with its current
                ' text. For other files nothing is written for it.
                LimitReached = True
                If _fileExtension = Globals.FileExtensions.Resx Or _fileExtension = Globals.FileExtensions.Xml Or Globals.ChmTranslation Then
                    temp2 = temp2 & e.Name & StringLookup.GetString(13030)
                    temp2 = temp2 & TempTokenValue & StringLookup.GetString(12966)
                    temp2 = temp2 & StringLookup.GetString(8952)
                    o.Write(temp2)
                    temp2 = String.Empty
                    Return
                End If
                Return
            End If
        End If

        'remove &nbsp; from the string, coz it's not going to be changed in any case, whereas in the topic files it is done by the api. This is for other files.
        TempTokenValue = HtmlEntity.DeEntitize(TempTokenValue)

        If _translationType <> TranslationType.Url Then
            If Not String.IsNullOrEmpty(TempTokenValue) Then
                Source = TempTokenValue

                Editor.Text = TempTokenValue
                Dim i As Integer
                For i = 0 To ProtectedTerms.Length - 1
                    If String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7546)) = 0 Then
                        dd = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.None)  'to allow to find & symbol.
                    Else
                        dd = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.WholeWord)
                    End If
                    Do While dd > -1
                        Dim sb As String = TempTokenValue.Substring(dd, ProtectedTerms(i).ToString().Length)
                        sb = HtmlEntity.Entitize(sb, False).Replace(StringLookup.GetString(5188), StringLookup.GetString(12062)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050))
                        If Not PlaceholderValues.Contains(sb) Then
                            ee = PlaceholderValues.Add(sb)
                        Else
                            ee = PlaceholderValues.IndexOf(sb)
                        End If
                        TempTokenValue = TempTokenValue.Remove(dd, ProtectedTerms(i).ToString().Length)
                        TempTokenValue = TempTokenValue.Insert(dd, StringLookup.GetString(12384) & ee & StringLookup.GetString(12394))
                        bb = True
                        Editor.Text = TempTokenValue
                        If String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7552)) = 0 Or String.Compare(ProtectedTerms(i).ToString(), StringLookup.GetString(7546)) = 0 Then
                            dd = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.None)
                        Else
                            dd = Editor.Find(ProtectedTerms(i).ToString(), RichTextBoxFinds.WholeWord)
                        End If
                    Loop
                Next
                TempTokenValue = TempTokenValue.Replace(StringLookup.GetString(5188), StringLookup.GetString(12062)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050))
                Source = TempTokenValue
            End If
            ' This follows the same placeholder path as the first method, but the word total grows
            ' only when a non-empty phrase is actually queued. In Url mode, words from an owner
            ' node whose name matches lookup 9044 are not charged.
            If bb = True Then
                If Not p.Contains(Source) Then
                    If Not String.IsNullOrEmpty(TempTokenValue) Then
                        WriteAttributeByMode(e, x, o, PlaceholderStyle.Token)
                        If Not String.IsNullOrEmpty(Source.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                            p.Add(Source)
                            If _translationType = TranslationType.Url Then
                                If String.Compare(e.OwnerNode.Name, StringLookup.GetString(9044)) <> 0 Then
                                    Globals.WordsAddedForTranslation += WordsAdded
                                End If
                            Else
                                Globals.WordsAddedForTranslation += WordsAdded
                            End If
                        End If
                        x += 1
                        Return
                    End If
                Else
                    dd = p.IndexOf(Source)
                    WriteAttributeByMode(e, dd, o, PlaceholderStyle.Token)
                End If
                Return
            End If
        End If

        ' An empty CleanText key again writes the value back unchanged, and no words are charged.
        Dim valueNew = CleanText(TempTokenValue)
        If valueNew = String.Empty Then
            WriteAttributeValue(e, TempTokenValue, o)
            Return
        End If

        D = TranslationMemoryRepository.FindTranslation(_sourceLanguage.Id, _targetLanguage.Id, valueNew)

        ' The miss handling repeats the two tag-placeholder passes of the first method. The word
        ' total grows only when a new phrase is appended.
        If IsNothing(D.SourceText) Then
            Dim Extracted As String = String.Empty
            Dim RemovedHtmlTags = ReplaceFirstTagWithPlaceholder(TempTokenValue, Extracted)
            If Not String.IsNullOrEmpty(Extracted) AndAlso RemovedHtmlTags.Replace(Extracted, String.Empty) = String.Empty Then
                WriteAttributeValue(e, TempTokenValue, o)
                Return
            End If

            Extracted = String.Empty
            Dim RemovedTagsBetweenPuncs = ReplaceAllTagsWithPlaceholders(RemovedHtmlTags, Extracted)
            If Not String.IsNullOrEmpty(Extracted) AndAlso RemovedTagsBetweenPuncs.Replace(Extracted, String.Empty) = String.Empty Then
                WriteAttributeValue(e, RemovedHtmlTags, o)
                Return
            Else
                RemovedHtmlTags = RemovedTagsBetweenPuncs
                RemovedHtmlTags = RemovedHtmlTags.Replace(System.Environment.NewLine, StringLookup.GetString(11582))
                If Not p.Contains(RemovedHtmlTags) Then
                    If Not String.IsNullOrEmpty(RemovedHtmlTags.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                        WriteAttributeByMode(e, x, o, PlaceholderStyle.Token)
                        p.Add(RemovedHtmlTags)
                        If _translationType = TranslationType.Url Then
                            If String.Compare(e.OwnerNode.Name, StringLookup.GetString(9044)) <> 0 Then
                                Globals.WordsAddedForTranslation += WordsAdded
                            End If
                        Else
                            Globals.WordsAddedForTranslation += WordsAdded
                        End If
                        x += 1
                    End If
                Else
                    dd = p.IndexOf(RemovedHtmlTags)
                    WriteAttributeByMode(e, dd, o, PlaceholderStyle.Token)
                End If
            End If
            Return
        Else

            ' On a memory hit, words are charged only the first time a target text appears in
            ' CountedTranslations. A stored translation reused many times therefore costs the
            ' budget once, with the same Url owner-node exception as above.
            If Not CountedTranslations.Contains(D.TargetText) Then
                If _translationType = TranslationType.Url Then
                    If String.Compare(e.OwnerNode.Name, StringLookup.GetString(9044)) <> 0 Then
                        Globals.WordsAddedForTranslation += WordsAdded
                    End If
                Else
                    Globals.WordsAddedForTranslation += WordsAdded
                End If
            End If
            'add the translated text in the list
            CountedTranslations.Add(D.TargetText)

            'if current date & time exceeds next update date
            If LastUpdateCheck = DateTime.MinValue Then
                InitializeServerDate()
            End If
            ' This applies the same refresh rule as the first method. Stale, unlocked, non-user
            ' entries are queued again and deleted, and anything else is written from the stored
            ' target.
            If Not (D.LockTranslation) AndAlso Not (D.AddedOrModifiedByUser) And TranslationMemoryRepository.IsOnOrAfter(LastUpdateCheck, D.NextUpdateDate) Then
                'otherwise if the source text is not in the list of phrases that need translation 
                If Not p.Contains(D.SourceText) Then
                    'if the source translation is not empty after being stripped of &nbsp; and whitespaces/spaces
                    If Not String.IsNullOrEmpty(D.SourceText.Replace(StringLookup.GetString(12910).ToString(), String.Empty)) Then
                        WriteAttributeByMode(e, x, o, PlaceholderStyle.Token)
                        x += 1
                        p.Add(D.SourceText)
                    End If
                Else
                    ff = p.IndexOf(D.SourceText)
                    WriteAttributeByMode(e, ff, o, PlaceholderStyle.Token)
                End If
                TranslationMemoryRepository.DeleteTranslation(D.Id)
            Else

                'otherwise replace the Tokens in the main source string
                Dim tempValue As String = D.TargetText
                ' The stored target is written with the same three replacements as in
                ' TranslateAttribute.
                tempValue = tempValue.Replace(StringLookup.GetString(12916), StringLookup.GetString(11568)).Replace(StringLookup.GetString(5194), StringLookup.GetString(12050)).Replace(StringLookup.GetString(5188), StringLookup.GetString(12062))
                WriteAttributeValue(e, tempValue, o)
                If Not String.IsNullOrEmpty(D.TargetText) Then
                    o.Write(temp2)
                Else
                    temp2 = String.Empty
                End If
                temp2 = String.Empty
            End If
        End If

    End Sub

#End Region

End Class
End Namespace
