' Turns parsed HTML and raw text into pieces for translation and writes the pieces that must stay
' unchanged straight to the output writer. A node tree is serialized back to markup recursively.
' Text is cut with lookup-supplied regex patterns, and whitespace around the looked-up marker
' string is collapsed. Tags matched by regex are swapped for numbered tokens, and each token
' number is the tag's position in the class-level PlaceholderValues list, so repeated tag text
' reuses its token. Text found between markup runs is passed to one of two translation paths,
' chosen by registration and language-pair checks.
Imports System.IO
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack

Namespace HtmlTranslation
    Partial Friend Class FileTranslator
        Implements IDisposable

#Region "Private functions"

        ''' <summary>
        ''' Recursive serializer that visits children in document order. Node types other than
        ''' comment, text and element, such as a document node, fall through the Select and write
        ''' nothing, so none of their children are visited either.
        ''' </summary>
        Private Sub WriteHtmlNode(ByVal startNode As HtmlNode, ByRef strWriter As StringWriter)
            Dim st As HtmlNode
            Select Case startNode.NodeType
                Case HtmlNodeType.Comment
                    strWriter.Write(startNode.InnerHtml)

                ' A text node holding only whitespace is dropped entirely rather than written
                ' as-is.
                Case HtmlNodeType.Text
                    Dim text As String = DirectCast(startNode, HtmlTextNode).Text

                    If text.Trim.Length > 0 Then
                        strWriter.Write([text])
                    End If

                Case HtmlNodeType.Element
                    ' The marker is appended after the element name only when attributes follow,
                    ' so an element with no attributes gets nothing between its name and the
                    ' closing string.
                    If startNode.Attributes.Count > 0 Then
                        WriteEncodedText(StringResources.StringLookup.GetString(5188) & startNode.Name & StringResources.StringLookup.GetString(8952), strWriter)
                    Else
                        WriteEncodedText(StringResources.StringLookup.GetString(5188) & startNode.Name, strWriter)
                    End If

                    WriteAttributes(startNode, strWriter)

                    strWriter.Write(StringResources.StringLookup.GetString(5194))

                    For Each st In startNode.ChildNodes
                        WriteHtmlNode(st, strWriter)
                    Next

                    ' A closing tag is written when HtmlNode.IsClosedElement reports false for the
                    ' name, or when the element is the one named by lookup 10646 and has
                    ' attributes. Each closing tag is followed by a newline.
                    If Not HtmlNode.IsClosedElement(startNode.Name) Or (startNode.Name = StringResources.StringLookup.GetString(10646) AndAlso startNode.HasAttributes) Then

                        WriteEncodedText(StringResources.StringLookup.GetString(5200) & startNode.Name & StringResources.StringLookup.GetString(5194), strWriter)
                        strWriter.Write(Environment.NewLine)

                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Copies text up to each marker, appends the marker, and then strips only literal space
        ''' characters from what follows it. Leading text is left alone, and only the end of the
        ''' result is trimmed.
        ''' </summary>
        Private Shared Function TrimAroundSpaceMarkers(ByVal strText As String) As String

            Dim newStr As String = String.Empty

            While strText.Contains(StringResources.StringLookup.GetString(8952))

                Dim indexOfFirstSpace As Integer = strText.IndexOf(StringResources.StringLookup.GetString(8952), StringComparison.Ordinal)
                newStr += (strText.Substring(0, indexOfFirstSpace)) & StringResources.StringLookup.GetString(8952)

                strText = strText.Substring(indexOfFirstSpace)
                strText = strText.TrimStart(New Char() {" "c})

            End While

            newStr += (strText)

            newStr = newStr.TrimEnd()
            Return newStr
        End Function

        ''' <summary>
        ''' Works like TrimAroundSpaceMarkers, but first turns the lookup 8208 and 8214 strings into
        ''' the marker. Text before each marker is trimmed, all whitespace after it is trimmed, and
        ''' both ends of the result are trimmed.
        ''' </summary>
        Private Shared Function NormalizeSegments(ByVal strText As String) As String

            Dim newStr As String = String.Empty
            strText = strText.Replace(StringResources.StringLookup.GetString(8208), StringResources.StringLookup.GetString(8952))
            strText = strText.Replace(StringResources.StringLookup.GetString(8214), StringResources.StringLookup.GetString(8952))

            strText = strText.Trim()
            While strText.Contains(StringResources.StringLookup.GetString(8952))

                Dim indexOfFirstSpace As Integer = strText.IndexOf(StringResources.StringLookup.GetString(8952), StringComparison.Ordinal)
                newStr += (strText.Substring(0, indexOfFirstSpace)).Trim() & StringResources.StringLookup.GetString(8952)

                strText = strText.Substring(indexOfFirstSpace)
                strText = strText.TrimStart()
            End While

            newStr += (strText)
            newStr = newStr.Trim()

            Return newStr
        End Function

        ''' <summary>
        ''' Peels markup runs off the front of the string. Each run ends two characters past the
        ''' first lookup 8834 occurrence, so that length must match the closing string. The loop
        ''' stops once either delimiter is absent, and whatever is left is sent to translation.
        ''' </summary>
        Private Sub WriteMarkedSegments(ByVal HTMLString As String, ByRef strWriter As StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)
            Dim HTMLsubstring As String
            Dim plainText As String = String.Empty

            'Finding all the html code at start of text(example:"<book>Example text</book>" >> "<book>" is the html code at the start of text).

            While HTMLString.Contains(StringResources.StringLookup.GetString(8826)) AndAlso HTMLString.Contains((StringResources.StringLookup.GetString(8834)))
                ' This is the text before the first lookup 8826 occurrence, for example the
                ' leading words ahead of the first tag.
                plainText = HTMLString.Substring(0, HTMLString.IndexOf(StringResources.StringLookup.GetString(8826), StringComparison.Ordinal))

                If plainText.Trim.Length > 0 Then
                    'Defining the plain text so that we know wich is html code and wich is plain text
                    TranslateSegment(plainText, strWriter, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual) 'Adding the plain text to the list for translation
                    HTMLString = HTMLString.Substring(plainText.Length)
                    ' The first lookup 8834 occurrence is searched again on the shortened string,
                    ' so the run begins at the opening delimiter that was found.
                    HTMLsubstring = HTMLString.Substring(0, HTMLString.IndexOf(StringResources.StringLookup.GetString(8834), StringComparison.Ordinal) + 2) 'Defining the html code
                    strWriter.Write(StringResources.StringLookup.GetString(8952) & HTMLsubstring & StringResources.StringLookup.GetString(8952)) 'Adding the html code to the final document so it won't be translated and deleted
                    HTMLString = HTMLString.Substring(HTMLsubstring.Length) 'Removing the html code from the start of the text
                Else
                    'In case there is no plain text before the html code
                    'Defining the html code
                    HTMLsubstring = HTMLString.Substring(0, HTMLString.IndexOf(StringResources.StringLookup.GetString(8834), StringComparison.Ordinal) + 2)
                    strWriter.Write(StringResources.StringLookup.GetString(8952) & HTMLsubstring & StringResources.StringLookup.GetString(8952)) 'Adding the html code to the final document so it won't be translated and deleted
                    HTMLString = HTMLString.Substring(HTMLsubstring.Length) 'Removing the html code from the start of the text

                End If

            End While

            If HTMLString.Trim.Length > 0 Then
                'If there is html code at the middle or the end of the text
                'So the process will be the same as the while route:
                'Add the plain text to the list so that do not delete it
                'Add the html code to the final document so it won't be translated
                TranslateSegment(HTMLString, strWriter, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
            End If

        End Sub

        ''' <summary>
        ''' Splits on the regex from lookup 11862, turns newlines inside each piece into the marker
        ''' and skips empty pieces, so the list can be shorter than the split result.
        ''' </summary>
        Private Function SplitIntoLines(ByVal strText As String) As ArrayList
            Dim delimPatern As String
            Dim textList As ArrayList
            Dim strText_Modified As String = strText

            textList = New ArrayList

            delimPatern = StringResources.StringLookup.GetString(11862)
            Dim arr As String() = Regex.Split(strText_Modified, delimPatern)

            For i As Integer = 0 To arr.Length - 1
                Dim sTemp As String = arr(i).Replace(Environment.NewLine, StringResources.StringLookup.GetString(8952))

                If Not String.IsNullOrEmpty(sTemp) Then
                    textList.Add(sTemp)
                End If

            Next

            Return textList
        End Function

        Private Function SplitIntoSegments(strText As String) As ArrayList
            Dim delimPatern As String
            Dim ReturnList As ArrayList
            Dim strText_modified As String = strText

            ' The lookup 12050 and 12062 strings are swapped for the 5194 and 5188 strings before
            ' splitting, so the split pattern sees them in that form. They are swapped back for
            ' each piece afterwards, which also converts any 5194 or 5188 strings that were in the
            ' original text.
            strText_modified = strText_modified.Replace(StringResources.StringLookup.GetString(12050), StringResources.StringLookup.GetString(5194)).Replace(StringResources.StringLookup.GetString(12062), StringResources.StringLookup.GetString(5188))
            ReturnList = New ArrayList
            delimPatern = StringResources.StringLookup.GetString(12074)
            Dim arr As String() = Regex.Split(strText_modified, delimPatern)

            For i As Integer = 0 To arr.Length - 1
                Dim sTemp As String = arr(i)
                sTemp = sTemp.Replace(Environment.NewLine, StringResources.StringLookup.GetString(8952))
                sTemp = sTemp.Replace(StringResources.StringLookup.GetString(5194), StringResources.StringLookup.GetString(12050)).Replace(StringResources.StringLookup.GetString(5188), StringResources.StringLookup.GetString(12062))

                If Not String.IsNullOrEmpty(sTemp) Then
                    ReturnList.Add(sTemp)
                End If
            Next

            Return ReturnList
        End Function

        ''' <summary>
        ''' Returns True only when the first occurrence of the name is directly followed by the
        ''' marker, the 8208, 8214 or 2244 string, or a tab. It returns False for an empty string,
        ''' an empty name, a missing name or a name at the very end, for example when pos plus
        ''' length equals str.Length.
        ''' </summary>
        Private Function HasBoundaryAfter(str As String, ditaAttributeName As String) As Boolean

            If String.IsNullOrEmpty(str) Then Return False
            str = str.Replace(Environment.NewLine, StringResources.StringLookup.GetString(8952))

            If Not String.IsNullOrEmpty(ditaAttributeName) Then 'This is added to make the check real and make difference between tags that have content and tags that do not have content ( example: "<lq></lq>")
                If str.Contains(ditaAttributeName) Then
                    Dim pos As Integer = str.IndexOf(ditaAttributeName)
                    If str.Length > pos + ditaAttributeName.Length Then

                        ' Only the first occurrence of the name is examined, and the character
                        ' tested is the one right after it, at pos + length. Newlines were turned
                        ' into the marker first, so a line break there counts as a boundary.
                        Dim c As Char = str(pos + ditaAttributeName.Length)

                        If String.Compare(CStr(c), StringResources.StringLookup.GetString(8952)) = 0 Or CStr(c) = StringResources.StringLookup.GetString(8208) Or CStr(c) = StringResources.StringLookup.GetString(8214) Or CStr(c) = StringResources.StringLookup.GetString(2244) Or c = ControlChars.Tab Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' The lookup 12330 pattern takes priority, and the 12288 pattern is tried only when it
        ''' finds nothing. Only the first match is replaced. When nothing matches, strPlaceHolder
        ''' keeps the caller's value.
        ''' </summary>
        Private Function ReplaceFirstTagWithPlaceholder(ByVal str As String, ByRef strPlaceHolder As String) As String

            Dim mc As Match

            Dim pattern As String = StringResources.StringLookup.GetString(12288)
            Dim anotherPattern As String = StringResources.StringLookup.GetString(12330)

            mc = Regex.Match(str, anotherPattern)

            If mc.Success = False Then
                mc = Regex.Match(str, pattern)
            End If

            If mc.Success Then
                Dim retIndex As Integer

                ' PlaceholderValues.Add returns the new item's index, so identical tag text shares
                ' one index and maps back to the same value.
                If Not PlaceholderValues.Contains(mc.Value) Then
                    retIndex = PlaceholderValues.Add(mc.Value)
                Else
                    retIndex = PlaceholderValues.IndexOf(mc.Value)
                End If

                str = str.Remove(mc.Index, mc.Value.Length)
                str = str.Insert(mc.Index, StringResources.StringLookup.GetString(12384) & retIndex & StringResources.StringLookup.GetString(12394))
                strPlaceHolder = StringResources.StringLookup.GetString(12384) & retIndex & StringResources.StringLookup.GetString(12394)
            End If

            Return str
        End Function

        Private Function ReplaceAllTagsWithPlaceholders(ByVal str As String, ByRef strPlaceHolder As String) As String

            ' The matches come from the original string, but each replacement position is found
            ' again with IndexOf on the already modified string. Two identical tags therefore
            ' replace the first and then the second remaining occurrence, and both get the same
            ' index.
            Dim matchList As MatchCollection = Regex.Matches(str, StringResources.StringLookup.GetString(12402))
            Dim matchIndex As Integer = -1
            Dim retIndex As Integer

            For Each m As Match In matchList
                If Not PlaceholderValues.Contains(m.Value) Then
                    retIndex = PlaceholderValues.Add(m.Value)
                Else
                    retIndex = PlaceholderValues.IndexOf(m.Value)
                End If

                matchIndex = str.IndexOf(m.Value)

                If matchIndex <> -1 Then
                    str = str.Remove(matchIndex, m.Value.Length)
                    str = str.Insert(matchIndex, StringResources.StringLookup.GetString(12384) & retIndex & StringResources.StringLookup.GetString(12394))
                    ' Only the token from the last replaced match is left in strPlaceHolder.
                    strPlaceHolder = StringResources.StringLookup.GetString(12384) & retIndex & StringResources.StringLookup.GetString(12394)
                End If
            Next

            Return str
        End Function

        ''' <summary>
        ''' Adds each distinct match of the lookup 12586 pattern to the caller's list without
        ''' duplicates, so the list builds up across calls. Each value is wrapped once everywhere it
        ''' appears.
        ''' </summary>
        Private Function MaskRepeatedMatches(ByVal str As String, ByRef lstPlaceHolders As List(Of String)) As String

            Dim matchList As MatchCollection = Regex.Matches(str, StringResources.StringLookup.GetString(12586))
            Dim matchIndex As Integer = -1
            Dim lstAlreadyAdded As New List(Of String)

            For Each m As Match In matchList
                If Not lstPlaceHolders.Contains(m.Value) Then
                    lstPlaceHolders.Add(m.Value)
                End If

                ' The wrapped text still contains the match, so a second Replace for a repeated
                ' value would wrap it again. The local list prevents that.
                If Not lstAlreadyAdded.Contains(m.Value) Then
                    str = str.Replace(m.Value, String.Format(StringResources.StringLookup.GetString(3736), StringResources.StringLookup.GetString(12608), m.Value, StringResources.StringLookup.GetString(12664)))
                    lstAlreadyAdded.Add(m.Value)
                End If
            Next

            lstAlreadyAdded.Clear()
            lstAlreadyAdded = Nothing

            Return str
        End Function

        ''' <summary>
        ''' The unrestricted path runs only when the registration check and the language-pair check
        ''' both pass. Every other case goes through the limited path with the same arguments.
        ''' </summary>
        Private Sub TranslateSegment(ByVal segmentText As String, ByRef strWriter As StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)
            If Globals.IsRegisteredVersion() AndAlso Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) Then
                TranslateSegments(segmentText, strWriter, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                Return
            End If

            TranslateSegmentsWithLimit(segmentText, strWriter, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
        End Sub

#End Region

    End Class
End Namespace
