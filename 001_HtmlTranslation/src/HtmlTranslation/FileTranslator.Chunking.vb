Imports System.IO

Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable

#Region " Class Level Variables "

#End Region

#Region "Private Methods"

    '''<summary>
    '''Creates a clean copy of the file being translated, with its markup replaced by placeholders.
    '''</summary>
    '''<param name="filename">Name of the file before sanitizing.</param>
    '''<returns>The name of the newly sanitized file.</returns>
    Private Function PreprocessAspFile(ByVal filename As String) As String

        ' The second argument makes the reader honour a byte order mark. The temp copy is written
        ' with StreamWriter's default UTF-8, whatever the input encoding was.
        Dim fileContents As String
        Using filestream As StreamReader = New StreamReader(filename, True)
            fileContents = filestream.ReadToEnd()
        End Using

        ' An empty file skips protection but still yields an empty temp file.
        If (String.IsNullOrEmpty(fileContents) = False) Then
            fileContents = ProtectMarkup(fileContents)
        End If

        ' GetTempFileName creates the file on disk, and nothing here deletes it.
        Dim newFilename As String = Path.GetTempFileName()
        Using fs As StreamWriter = New StreamWriter(newFilename)
            fs.Write(fileContents)
        End Using

        Return newFilename

    End Function

    ''' <summary>
    ''' Replaces the parts of a string that match the markup patterns with placeholders.
    ''' </summary>
    ''' <param name="raw">String to sanitize.</param>
    Private Function ProtectMarkup(ByVal raw As String) As String

        Dim sanitized As String = raw

        ' Singleline lets "." match line breaks, so this pattern and regex3 can cover markup that
        ' spans several lines, while regex2 and regex4 cannot.
        Dim regex As New System.Text.RegularExpressions.Regex(StringResources.StringLookup.GetString(11074), System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim regex2 As New System.Text.RegularExpressions.Regex(StringResources.StringLookup.GetString(11122))
        Dim regex3 As New System.Text.RegularExpressions.Regex(StringResources.StringLookup.GetString(11332), System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim regex4 As New System.Text.RegularExpressions.Regex(StringResources.StringLookup.GetString(11406))

        ' Order matters: each later pattern runs over text that already holds the placeholders
        ' written by the earlier ones, not the markup they replaced.
        sanitized = ReplaceMatches(sanitized, regex)
        sanitized = ReplaceMatches(sanitized, regex2)
        sanitized = ReplaceMatches(sanitized, regex3)
        sanitized = ReplaceMatches(sanitized, regex4)

        Return sanitized

    End Function

    ''' <summary>
    ''' Replaces every match of the regex in the raw string with its placeholder.
    ''' </summary>
    ''' <param name="raw">Raw string to sanitize.</param>
    ''' <param name="regex">Regex to sanitize</param>
    Private Function ReplaceMatches(ByVal raw As String, ByVal regex As System.Text.RegularExpressions.Regex) As String

        Dim sanitized As String = raw
        Dim index As Integer
        Dim usedContents As New List(Of String)

        ' Matches are collected once from the string as it was before the loop, so the
        ' replacements below do not change which matches are visited.
        For Each match As System.Text.RegularExpressions.Match In regex.Matches(sanitized)

            ' The first Replace of a value already replaced every copy of it, so a repeated match
            ' has nothing left to replace and is skipped. ArrayList.Add returns the new element's
            ' position, which becomes the placeholder number.
            If usedContents.Contains(match.Value) Then Continue For
            usedContents.Add(match.Value)

            'get index of match value
            index = PlaceholderValues.IndexOf(match.Value)
            'If we cannot find the index, then add the match value at the end of the array and adjust the index.
            If (index = -1) Then index = PlaceholderValues.Add(match.Value)

            'Now we need to replace ALL match value in the raw with the index value.
            sanitized = sanitized.Replace(match.Value, String.Format(StringResources.StringLookup.GetString(11444), index))

        Next

        usedContents.Clear()
        usedContents = Nothing

        Return sanitized

    End Function

    ''' <summary>
    ''' Replaces the segments between the start and end terms with placeholders.
    ''' </summary>
    ''' <param name="raw"></param>
    Private Function TagSegments(ByVal raw As String) As String

        Dim sanitized As String = raw
        Dim startIndex As Integer = -1


        Dim contentsToSanitize As String
        Dim index As Integer
        Dim endIndex As Integer = -1

        Dim searchTerm As String = StringResources.StringLookup.GetString(11464)
        Dim closingSearchTerm As String = StringResources.StringLookup.GetString(11472)

        ' raw works as a cursor that is cut forward past each segment, while sanitized keeps the
        ' whole text and receives the placeholders. The close is searched for only from the start
        ' onward, so a close before the first start is ignored.
        startIndex = raw.IndexOf(searchTerm, StringComparison.CurrentCultureIgnoreCase)
        'Start from the search term if found. 
        If (startIndex <> -1) Then raw = raw.Substring(startIndex)

        endIndex = raw.IndexOf(closingSearchTerm, StringComparison.CurrentCultureIgnoreCase)

        ' Ends as soon as either term is missing from the rest of the text, so a start with no
        ' close after it is left untouched.
        While ((startIndex <> -1) And (endIndex <> -1))

            ' The segment runs from the start term to two characters past where the close term
            ' begins, so the close is taken as two characters long.
            contentsToSanitize = raw.Substring(0, endIndex + 2)

            Dim posIndex As Integer

            'Now find the positive index of the content to sanitize.
            'if its not there, then add the content at the end of the array and adjust the index.
            If (PlaceholderValues.Contains(contentsToSanitize) = False) Then
                posIndex = PlaceholderValues.Add(contentsToSanitize)
            Else
                posIndex = PlaceholderValues.IndexOf(contentsToSanitize)
            End If

            'Now find in the sanitized string, the contentsToSanitize and remove it.
            index = sanitized.IndexOf(contentsToSanitize)
            ' IndexOf finds the first copy still present, because copies already replaced are
            ' gone. Identical segments are therefore replaced one per pass, in order, and share
            ' one placeholder number.
            sanitized = sanitized.Remove(index, contentsToSanitize.Length)

            'Insert index number.
            sanitized = sanitized.Insert(index, StringResources.StringLookup.GetString(11052) & posIndex & StringResources.StringLookup.GetString(11064))

            'search for the next start term.
            'If its not present, then end loop
            'Else redo while loop.
            raw = raw.Substring(endIndex + 2)
            startIndex = raw.IndexOf(searchTerm, StringComparison.CurrentCultureIgnoreCase)
            'Start from the search term if found. 
            If (startIndex <> -1) Then raw = raw.Substring(startIndex)
            endIndex = raw.IndexOf(closingSearchTerm, StringComparison.CurrentCultureIgnoreCase)

        End While

        Return sanitized

    End Function

    ''' <summary>
    ''' Replaces the segments that run from the start term to the end of a line with placeholders.
    ''' </summary>
    ''' <param name="raw"></param>
    Private Function ExtractLineSegments(ByVal raw As String) As String

        Dim contentsToSanitize As String
        Dim closingSearchTerm As String
        Dim endIndex As Integer
        Dim closingLength As Integer
        Dim alternateClosingTerm As String
        Dim index As Integer
        Dim sanitized As String
        Dim searchTerm As String = StringResources.StringLookup.GetString(10802)
        closingSearchTerm = Environment.NewLine
        alternateClosingTerm = StringResources.StringLookup.GetString(8214)
        closingLength = closingSearchTerm.Length
        Dim startIndex As Integer = -1
        endIndex = -1
        sanitized = raw

        startIndex = raw.IndexOf(searchTerm, StringComparison.CurrentCultureIgnoreCase)
        'Start from the search term if found. 
        If (startIndex <> -1) Then raw = raw.Substring(startIndex)

        ' The segment normally ends at a line break. Only when no Environment.NewLine follows the
        ' start does the alternate term close it, and closingLength then switches to that term's
        ' length.
        endIndex = raw.IndexOf(closingSearchTerm, StringComparison.CurrentCultureIgnoreCase)
        If (endIndex = -1) Then
            endIndex = raw.IndexOf(alternateClosingTerm, StringComparison.CurrentCultureIgnoreCase)
            closingLength = alternateClosingTerm.Length
        End If

        ' A start with neither closing term after it stays unreplaced.
        While ((startIndex <> -1) And (endIndex <> -1))

            ' The closing term is kept inside the segment, so the line break becomes part of the
            ' placeholder's value.
            contentsToSanitize = raw.Substring(0, endIndex + closingLength)

            Dim posIndex As Integer

            If (PlaceholderValues.Contains(contentsToSanitize) = False) Then
                posIndex = PlaceholderValues.Add(contentsToSanitize)
            Else
                posIndex = PlaceholderValues.IndexOf(contentsToSanitize)
            End If

            'Now find in the sanitized string, the contentsToSanitize and remove it.
            index = sanitized.IndexOf(contentsToSanitize)
            sanitized = sanitized.Remove(index, contentsToSanitize.Length)

            'Insert index number.
            sanitized = sanitized.Insert(index, StringResources.StringLookup.GetString(11052) & posIndex & StringResources.StringLookup.GetString(11064))

            raw = raw.Substring(endIndex + closingLength)
            startIndex = raw.IndexOf(searchTerm, StringComparison.CurrentCultureIgnoreCase)
            If (startIndex <> -1) Then raw = raw.Substring(startIndex)
            endIndex = raw.IndexOf(closingSearchTerm, StringComparison.CurrentCultureIgnoreCase)
            If (endIndex = -1) Then
                endIndex = raw.IndexOf(alternateClosingTerm, StringComparison.CurrentCultureIgnoreCase)
                closingLength = alternateClosingTerm.Length
            End If

        End While

        Return sanitized

    End Function

    ''' <summary>
    ''' Returns the arraylist of items to translate with the placeholders.
    ''' </summary>
    ''' <param name="itemsToTranslate">Items before translation.</param>
    Private Function BuildChunks(ByVal itemsToTranslate As ArrayList) As ArrayList

        Dim preparedItems As New ArrayList

        'Returns the item to translate inserted into a string format. 
        If Not IsNothing(itemsToTranslate) Then
            ' i is the item's position in itemsToTranslate and becomes the index in every chunk
            ' made from that item. A Nothing list gives an empty result.
            For i As Integer = 0 To itemsToTranslate.Count - 1
                preparedItems.AddRange(ChunkSegment(itemsToTranslate(i).ToString(), i))
            Next
        End If

        Return preparedItems

    End Function

    ''' <summary>
    ''' Prepares each items to translate with the index number.
    ''' </summary>
    ''' <param name="itemToTranslate"></param>
    Private Function ChunkSegment(ByVal itemToTranslate As String, ByVal index As Integer) As ArrayList

        Dim preparedItems As New ArrayList

        Dim counter As Integer = 1
        Dim bufferLength As Integer = 12
        ' Bytes reserved for the wrapper WrapChunk adds: twice the digit count of index and
        ' counter, plus 12. For index 5 and counter 1 that is (1 + 1) * 2 + 12 = 16, so the text
        ' must stay under 784 UTF-8 bytes. For index 123 and counter 10 it is 22, leaving 778.
        Dim maxBufferLength As Integer = ((index.ToString().Length + counter.ToString().Length) * 2)
        maxBufferLength += bufferLength

        ' 800 is the byte limit each wrapped chunk must stay under. Empty text passes this test
        ' but produces no chunk.
        If (GetUtf8ByteCount(itemToTranslate) < (800 - maxBufferLength)) Then
            'In this case we do not worry about new lines.
            If (String.IsNullOrEmpty(itemToTranslate) = False) Then
                preparedItems.Add(WrapChunk(itemToTranslate, index, counter))
            End If
        Else
            ' localRaw is passed ByRef, so each splitter removes what it packed from the front and
            ' leaves the rest for the next. counter is also shared ByRef, so subindexes keep
            ' rising across all three splitters. Whatever is left after the last one already fits
            ' and becomes the final chunk.
            Dim localRaw As String = itemToTranslate
            preparedItems.AddRange(SplitBySentence(localRaw, index, counter, bufferLength))
            preparedItems.AddRange(SplitByLine(localRaw, index, counter, bufferLength))
            preparedItems.AddRange(SplitByLength(localRaw, index, counter, bufferLength))
            If (String.IsNullOrEmpty(localRaw) = False) Then

                preparedItems.Add(WrapChunk(localRaw, index, counter))

            End If
        End If

        Return preparedItems

    End Function

    ''' <summary>
    ''' Splits the item into chunks at sentence delimiters.
    ''' </summary>
    ''' <param name="itemToTranslate"></param>
    ''' <param name="index"></param>
    Private Function SplitBySentence(ByRef itemToTranslate As String, ByVal index As Integer, ByRef counter As Integer, ByVal bufferLength As Integer) As ArrayList

        Dim preparedItems As New ArrayList
        Dim preparedContent As String = String.Empty
        Dim maxBufferLength As Integer = ((index.ToString().Length + counter.ToString().Length) * 2)
        maxBufferLength += bufferLength
        ' The piece taken runs through one character past the delimiter's start. With no
        ' delimiter, Substring(0, 0) gives an empty piece and the loop does not run, so the text
        ' comes back unchanged.
        Dim indexOfNewLine As Integer = itemToTranslate.IndexOf(StringResources.StringLookup.GetString(10504))
        Dim substringResult As String = itemToTranslate.Substring(0, indexOfNewLine + 1)

        While indexOfNewLine <> -1

            ' Pieces are packed while the running total stays under the limit, and only a packed
            ' piece is cut from itemToTranslate.
            If GetUtf8ByteCount(preparedContent) + GetUtf8ByteCount(substringResult) < 800 - maxBufferLength Then
                preparedContent += substringResult
                itemToTranslate = itemToTranslate.Substring(indexOfNewLine + 1)
            Else
                ' On overflow the buffer is flushed but the text is not advanced, so the same
                ' piece is tried again against an empty buffer on the next pass.
                If (String.IsNullOrEmpty(preparedContent) = False) Then
                    'Add the current content into an element in the array and reset the buffer length.
                    preparedItems.Add(WrapChunk(preparedContent, index, counter))
                    'Change index of counter
                    counter += 1
                    'reset maxbufferlength intializer
                    maxBufferLength = ((index.ToString().Length + counter.ToString().Length) * 2)
                    ' Recomputed after each increment: when counter goes from 9 to 10 it gains a
                    ' digit and the reserve grows by 2.
                    maxBufferLength += bufferLength
                    preparedContent = String.Empty
                    substringResult = String.Empty
                End If
            End If

            indexOfNewLine = itemToTranslate.IndexOf(StringResources.StringLookup.GetString(10504))
            substringResult = itemToTranslate.Substring(0, indexOfNewLine + 1)

            ' A single piece that alone exceeds the limit cannot be packed. The buffer is flushed
            ' first so the chunks stay in order, then the piece is split at line delimiters.
            If GetUtf8ByteCount(substringResult) > 800 - maxBufferLength Then
                'In this case the substring length itself is longer.

                If (preparedContent <> String.Empty) Then
                    'If there is already some content then we make an item for that content.
                    preparedItems.Add(WrapChunk(preparedContent, index, counter))
                    'Change index of counter
                    counter += 1
                    'reset maxbufferlength intializer
                    maxBufferLength = ((index.ToString().Length + counter.ToString().Length) * 2)
                    maxBufferLength += bufferLength
                End If
                'Other appraoch is to add to the preparedItems list and then continue looping.
                preparedContent = String.Empty
                preparedItems.AddRange(SplitByLine(substringResult, index, counter, bufferLength))
            End If

        End While

        ' Remaining content becomes the last chunk. counter is advanced so the next splitter
        ' starts on a fresh subindex.
        If (String.IsNullOrEmpty(preparedContent) = False) Then
            preparedItems.Add(WrapChunk(preparedContent, index, counter))
            'Change index of counter
            counter += 1

        End If

        Return preparedItems

    End Function

    ''' <summary>
    ''' Splits the item into chunks at line delimiters.
    ''' </summary>
    ''' <param name="itemToTranslate"></param>
    ''' <param name="index"></param>
    Private Function SplitByLine(ByRef itemToTranslate As String, ByVal index As Integer, ByRef counter As Integer, ByVal bufferLength As Integer) As ArrayList

        Dim preparedItems As New ArrayList
        Dim preparedContent As String = String.Empty
        Dim maxBufferLength As Integer = ((index.ToString().Length + counter.ToString().Length) * 2)
        maxBufferLength += bufferLength
        ' Same packing as SplitBySentence but at a different delimiter. Lines that are too long on
        ' their own fall through to SplitByLength.
        Dim indexOfNewLine As Integer = itemToTranslate.IndexOf(StringResources.StringLookup.GetString(8952))
        Dim substringResult As String = itemToTranslate.Substring(0, indexOfNewLine + 1)

        While indexOfNewLine <> -1

            If GetUtf8ByteCount(preparedContent) + GetUtf8ByteCount(substringResult) < 800 - maxBufferLength Then
                preparedContent += substringResult
                itemToTranslate = itemToTranslate.Substring(indexOfNewLine + 1)
            Else
                If (String.IsNullOrEmpty(preparedContent) = False) Then
                    'Add the current content into an element in the array and reset the buffer length.
                    preparedItems.Add(WrapChunk(preparedContent, index, counter))
                    'Change index of counter
                    counter += 1
                    'reset maxbufferlength intializer
                    maxBufferLength = ((index.ToString().Length + counter.ToString().Length) * 2)
                    maxBufferLength += bufferLength
                    preparedContent = String.Empty
                    substringResult = String.Empty
                End If
            End If

            indexOfNewLine = itemToTranslate.IndexOf(StringResources.StringLookup.GetString(8952))
            substringResult = itemToTranslate.Substring(0, indexOfNewLine + 1)

            If GetUtf8ByteCount(substringResult) > 800 - maxBufferLength Then
                'In this case the substring length itself is longer.

                If (preparedContent <> String.Empty) Then
                    'If there is already some content then we make an item for that content.
                    preparedItems.Add(WrapChunk(preparedContent, index, counter))
                    'Change index of counter
                    counter += 1
                    'reset maxbufferlength intializer
                    maxBufferLength = ((index.ToString().Length + counter.ToString().Length) * 2)
                    maxBufferLength += bufferLength
                End If
                'Other appraoch is to add to the preparedItems list and then continue looping.
                preparedContent = String.Empty
                preparedItems.AddRange(SplitByLength(substringResult, index, counter, bufferLength))
            End If

        End While

        If (String.IsNullOrEmpty(preparedContent) = False) Then
            preparedItems.Add(WrapChunk(preparedContent, index, counter))
            'Change index of counter
            counter += 1
        End If

        Return preparedItems

    End Function

    ''' <summary>
    ''' resolves cases where the substring is longer than the 
    ''' length provided by google or microsoft translation engine.
    ''' </summary>
    ''' <param name="itemToTranslate"></param>
    Private Function SplitByLength(ByRef itemToTranslate As String, ByVal index As Integer, ByRef counter As Integer, ByVal bufferLength As Integer) As ArrayList

        Dim preparedItems As New ArrayList
        Dim itemToPrepare As String = String.Empty
        Dim preparedContent As String = String.Empty
        Dim maxBufferLength As Integer = ((index.ToString().Length + counter.ToString().Length) * 2)
        maxBufferLength += bufferLength

        ' Cuts chunks off the front until the rest fits. The remainder that fits stays in
        ' itemToTranslate for the caller to wrap.
        While GetUtf8ByteCount(itemToTranslate) > (800 - maxBufferLength)

            itemToPrepare = FindUtf8CutLength(itemToTranslate, maxBufferLength)
            preparedItems.Add(WrapChunk(itemToPrepare, index, counter))
            'Change index of counter
            counter += 1
            'reset maxbufferlength intializer
            maxBufferLength = ((index.ToString().Length + counter.ToString().Length) * 2)
            maxBufferLength += bufferLength
            'Remove the added content from the itemtotranslate.
            itemToTranslate = itemToTranslate.Substring(itemToPrepare.Length)

        End While

        Return preparedItems

    End Function

    ''' <summary>
    ''' Split items by bytes
    ''' </summary>
    Private Function FindUtf8CutLength(ByVal itemToSubstring As String, ByVal upperbound As Integer) As String

        Dim l As Integer = itemToSubstring.Length
        ' l starts at the full length and drops by one character until the UTF-8 byte count of the
        ' first l characters is no more than 800 minus upperbound. The result is the first l
        ' characters. upperbound is the caller's reserve, not a length.
        While System.Text.Encoding.UTF8.GetByteCount(itemToSubstring.ToCharArray, 0, l) > (800 - upperbound)
            l -= 1
        End While

        Return itemToSubstring.Substring(0, l)

    End Function

    ''' <summary>
    ''' Makes an item appropriate for mathching to its index number.
    ''' </summary>
    ''' <param name="itemToMake"></param>
    Private Function WrapChunk(ByVal itemToMake As String, ByVal index As Integer, ByVal subindex As Integer) As String

        Dim tag As String
        tag = StringResources.StringLookup.GetString(11480)
        ' Format arguments are {0} index, {1} subindex and {2} text, and the splitters' reserve
        ' counts the digits of the first two.
        tag = String.Format(tag, index, subindex, itemToMake)
        Return tag

    End Function

    ''' <summary>
    ''' Matches a tag to its index number.
    ''' </summary>
    ''' <param name="indexNumber"></param>
    ''' <param name="indexTag"></param>
    Private Function WrapWithTag(ByVal indexNumber As String, ByVal indexTag As String) As String

        ' indexTag fills {0} and indexNumber fills {1}, the reverse of the parameter order.
        Return String.Format(StringResources.StringLookup.GetString(11532), indexTag, indexNumber)

    End Function

    ''' <summary>
    ''' Writes a node and its children to the output, queuing their text for translation.
    ''' </summary>
    Private Sub WriteNode(ByVal node As HtmlAgilityPack.HtmlNode, ByRef output As StringWriter, _
                    ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, _
                    ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer, _
                    Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing)

        ' Checked on every call, including each recursive child, so a cancel request stops the
        ' walk at the next node by throwing.
        If (Not IsNothing(worker)) Then
            If worker.CancellationPending Then
                Throw New TranslationCancelled(StringResources.StringLookup.GetString(7500), False)
            End If
        End If

        If node.NodeType = HtmlAgilityPack.HtmlNodeType.Comment Then
            ' Once LimitReached is set, nodes of files that are not Resx, Xml or CHM are left out
            ' of the output entirely. And and AndAlso share precedence and group left to right, so
            ' the three file tests are combined before LimitReached is tested.
            If (_fileExtension <> Globals.FileExtensions.Resx) And _
                (_fileExtension <> Globals.FileExtensions.Xml) And _
                (Globals.ChmTranslation = False) AndAlso _
                LimitReached Then
                Return
            End If

            ' CHM translation drops comments from the output.
            If (Globals.ChmTranslation = False) Then output.Write(node.InnerHtml)

        ElseIf (node.NodeType = HtmlAgilityPack.HtmlNodeType.Text) Then

            If (_fileExtension <> Globals.FileExtensions.Resx) And _
               (_fileExtension <> Globals.FileExtensions.Xml) And _
               (Globals.ChmTranslation = False) AndAlso _
               LimitReached Then
                Return
            End If

            Dim text As String = CType(node, HtmlAgilityPack.HtmlTextNode).Text

            If (HtmlAgilityPack.HtmlNode.IsOverlappedClosingElement(text)) Then Exit Sub

            ' Whitespace-only text nodes are not written at all.
            If text.Trim().Length > 0 Then

                If (_fileExtension = Globals.FileExtensions.Resx) Then
                    ' In Resx files, text is translated only when it sits under the two named
                    ' ancestors and the grandparent has none of the three attributes. All other
                    ' Resx text is written as it is.
                    If String.Compare(node.ParentNode.Name, StringResources.StringLookup.GetString(8850)) = 0 AndAlso _
                    String.Compare(node.ParentNode.ParentNode.Name, StringResources.StringLookup.GetString(8864)) = 0 AndAlso _
                    HasTranslatableAttribute(node.ParentNode.ParentNode, StringResources.StringLookup.GetString(8876)) = False AndAlso _
                    HasTranslatableAttribute(node.ParentNode.ParentNode, StringResources.StringLookup.GetString(8896)) = False AndAlso _
                        HasTranslatableAttribute(node.ParentNode.ParentNode, StringResources.StringLookup.GetString(8908)) = False Then
                        text = text.Replace(StringResources.StringLookup.GetString(11568), String.Empty).Replace(Environment.NewLine, StringResources.StringLookup.GetString(11582))
                        TranslateSegment(text, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                    Else
                        output.Write(text)
                    End If
                ElseIf (HtmlAgilityPack.HtmlNode.IsCDataElement(node.ParentNode.Name)) Then
                    ' Text inside CDATA-type elements is written untranslated.
                    text = TrimAroundSpaceMarkers(text)
                    output.Write(text)
                ElseIf (text.Contains(StringResources.StringLookup.GetString(11612))) Then
                    output.Write(text)
                ElseIf (text.Contains(StringResources.StringLookup.GetString(8826)) And text.Contains(StringResources.StringLookup.GetString(8834))) Then
                    ' Text holding both markers is handed to WriteMarkedSegments instead of being
                    ' translated whole.
                    WriteMarkedSegments(text, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                ElseIf (String.IsNullOrEmpty(text) = False) Then
                    TranslateSegment(text, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                End If

            End If

        ElseIf (node.NodeType = HtmlAgilityPack.HtmlNodeType.Element) Then
            If (_fileExtension <> Globals.FileExtensions.Resx) And _
               (_fileExtension <> Globals.FileExtensions.Xml) And _
               (Globals.ChmTranslation = False) AndAlso _
               LimitReached Then
                Return
            End If

            Dim titleNode As HtmlAgilityPack.HtmlNode = Nothing

            If String.Compare(node.Name, StringResources.StringLookup.GetString(11622), True) = 0 Then
                titleNode = node.SelectSingleNode(StringResources.StringLookup.GetString(11634))
                ' _isRunning changes only when an element of this name is met, and it follows
                ' whether the selected child was missing.
                If IsNothing(titleNode) Then _isRunning = True Else _isRunning = False
            End If

            ' Once DisplayValue holds a string, later elements skip this block, so the token is
            ' added at most once while it stays in place.
            If (output.ToString().Contains(StringResources.StringLookup.GetString(10874)) AndAlso _
               IsNothing(_currentToken.DisplayValue)) Then
                _currentToken = New Token()
                _currentToken.Value = StringResources.StringLookup.GetString(11646)
                _currentToken.DisplayValue = StringResources.StringLookup.GetString(11666)

                ' Only the last assignments stand, so the token is added with state None and index
                ' TagList.Count + 1.
                _currentToken.State = TokenState.Created
                _currentToken.Index = Globals.activeProfile.TagList.Count
                ' A new Random seeded from the clock, so the ID differs from run to run.
                _randomSource = New Random
                _currentToken.ID = _randomSource.Next()
                _currentToken.State = TokenState.None
                _currentToken.Index = Globals.activeProfile.TagList.Count + 1
                _tagList.Add(_currentToken)
            End If

            ' Tags that match a token are written whole through WriteHtmlNode instead of being
            ' rebuilt here.
            If IsTokenTag(node.Name) = False Then


                If (node.Attributes.Count > 0) Then
                    WriteEncodedText(StringResources.StringLookup.GetString(5188) & node.Name & StringResources.StringLookup.GetString(8952), output)
                Else
                    WriteEncodedText(StringResources.StringLookup.GetString(5188) & node.Name, output)
                End If

                If (_fileExtension = Globals.FileExtensions.Resx) Then
                    ' Resx attributes are copied as they are. Other files go through ProcessNode,
                    ' which also gets the translation queue and counters.
                    WriteAttributes(node, output)
                Else
                    ProcessNode(node, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                End If

                ' The element named here gets neither a start-tag ending nor an end tag. After its
                ' children a fixed string is written instead.
                If (node.Name <> StringResources.StringLookup.GetString(11780)) Then
                    ' The end-tag test below leaves out most of these same names, so changing one
                    ' list means checking the other.
                    If (String.Compare(node.Name, StringResources.StringLookup.GetString(11792), True) = 0 Or _
                        String.Compare(node.Name, StringResources.StringLookup.GetString(9044), True) = 0 Or _
                        String.Compare(EncodeForCurrentCulture(node.Name), StringResources.StringLookup.GetString(1516), True) = 0 Or _
                        String.Compare(EncodeForCurrentCulture(node.Name), StringResources.StringLookup.GetString(9120), True) = 0) Or _
                      (String.Compare(node.Name, StringResources.StringLookup.GetString(10646), True) = 0 AndAlso node.HasAttributes = False) Then
                        output.Write(StringResources.StringLookup.GetString(11800))
                    Else
                        output.Write(StringResources.StringLookup.GetString(5194))
                    End If

                    ' This runs only for URL translation, only for the element named above when it
                    ' lacks the selected child, and only when the current file name holds the
                    ' marker. Markup built from the name up to its last marker is then written
                    ' after the start tag.
                    If (_translationType = TranslationType.Url) AndAlso _
                       (IsNothing(titleNode) And node.Name = StringResources.StringLookup.GetString(11622)) AndAlso _
                       _currentFileName.LastIndexOf(StringResources.StringLookup.GetString(10796)) <> -1 Then
                        'That is the file is being translated using the url translation

                        Dim href As String = StringResources.StringLookup.GetString(11808) & _
                                 _currentFileName.Substring(0, _currentFileName.LastIndexOf(StringResources.StringLookup.GetString(10796))) & _
                                 StringResources.StringLookup.GetString(11836)
                        output.Write(href)
                    End If

                    'For Formatting reasons if there is a newline at the end of the last tag
                    'then add a new line at the end.
                    Try
                        ' Keeps the source's line break after the start tag. If the character
                        ' after the first tag end in OuterHtml is the first character of
                        ' Environment.NewLine or LF, a line break is written. Exceptions are
                        ' swallowed so layout checks never stop the output.
                        Dim i As Integer = node.OuterHtml.IndexOf(StringResources.StringLookup.GetString(5194))
                        If ((i <> -1) And node.OuterHtml.Length > i + 1) Then
                            If (Asc(node.OuterHtml(i + 1)) = Asc(Environment.NewLine)) Or _
                                (Asc(node.OuterHtml(i + 1)) = &HA) Then 'Unix xml files have A as carriage return
                                output.Write(Environment.NewLine)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                End If

                ' Children share the same output, queue and counters ByRef, and the same worker
                ' for cancellation.
                For Each childNode As HtmlAgilityPack.HtmlNode In node.ChildNodes
                    WriteNode(childNode, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual, worker)
                Next

                'For formating reasons we need to add a newline after the end of an element too.
                If node.Name = StringResources.StringLookup.GetString(11780) Then
                    output.Write(StringResources.StringLookup.GetString(11844))
                Else
                    ' An end tag is written for elements IsClosedElement does not report, and for
                    ' the named one when it has attributes, except for the three excluded names.
                    If ((HtmlAgilityPack.HtmlNode.IsClosedElement(node.Name) = False) Or _
                        (String.Compare(node.Name, StringResources.StringLookup.GetString(10646), True) = 0 AndAlso node.HasAttributes = True)) And _
                    (String.Compare(node.Name, StringResources.StringLookup.GetString(9044), True) <> 0) And _
                    (String.Compare(EncodeForCurrentCulture(node.Name), StringResources.StringLookup.GetString(1516), True) <> 0) And _
                    (String.Compare(EncodeForCurrentCulture(node.Name), StringResources.StringLookup.GetString(9120), True) <> 0) Then
                        WriteEncodedText(StringResources.StringLookup.GetString(5200) & node.Name & StringResources.StringLookup.GetString(11854), output)
                        ' Every end tag is followed by a line break, and the check below may add a
                        ' second one.
                        output.Write(Environment.NewLine)

                        'For Formatting reasons if there is a newline at the end of the last tag
                        'then add a new line at the end.
                        Try
                            ' LastIndexOf looks at the tag end nearest the close of OuterHtml. A
                            ' tab after it also counts here.
                            Dim i As Integer = node.OuterHtml.LastIndexOf(StringResources.StringLookup.GetString(5194))

                            If ((i <> -1) And node.OuterHtml.Length > i + 1) Then
                                If (Asc(node.OuterHtml(i + 1)) = Asc(Environment.NewLine)) Or _
                                    (Asc(node.OuterHtml(i + 1)) = &HA) Or _
                                    (Asc(node.OuterHtml(i + 1)) = &H9) Or _
                                    (node.OuterHtml(i + 1) = Chr(13)) Then 'Unix xml files have A as carriage return

                                    output.Write(Environment.NewLine)
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Else
                WriteHtmlNode(node, output)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Compares if the name of the tag exists in the collection of tokens.
    ''' </summary>
    ''' <param name="tagName"></param>
    Private Function IsTokenTag(ByVal tagName As String) As Boolean

        ' A missing tag list means no tag is a token.
        If (IsNothing(_tagList) = False) Then

            For i As Integer = 0 To _tagList.Count - 1
                ' Compared without case under the current culture against each token's original
                ' tag.
                If (String.Compare(tagName, Token.GetOriginalTag(_tagList(i).Value), True, System.Globalization.CultureInfo.CurrentCulture) = 0) Then Return True

            Next
        End If

        Return False

    End Function

#End Region

End Class
End Namespace
