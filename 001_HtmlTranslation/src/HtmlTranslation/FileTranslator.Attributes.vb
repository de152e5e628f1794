' Decides, element by element, which HTML attributes go through translation, and writes every
' attribute of a node to a StringWriter. ProcessNode picks a list of attribute names from the tag
' name, and for some tags from attribute values, then hands the node to TranslateAttributes or
' AnalyzeNode. TranslateAttributes sends each listed, non-empty attribute to WriteAttribute, which
' picks one of two translation routines; every other attribute is serialized by
' GetAttributeAsString, with URL rewriting in Url mode. The texts list, running index, memory list
' and manual-translation count are passed ByRef down every call, so all routines share and advance
' the same state. CleanText separately normalizes an HTML fragment into plain text.
Imports System.IO
Imports HtmlAgilityPack


Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable


#Region " Members "


#End Region ' Members


#Region " Methods "

    ''' <summary>
    ''' Replaces one looked-up marker with a second looked-up string, then a third looked-up marker
    ''' with Environment.NewLine. For each marker the untrimmed form is replaced first, then its
    ''' TrimStart, TrimEnd and Trim forms, so the trimmed forms only catch leftover occurrences
    ''' whose surrounding whitespace differs. Entities are decoded only after the replacements, so
    ''' entity-encoded copies of a marker are not replaced. Leading and trailing whitespace is then
    ''' trimmed, so a result made only of whitespace comes back as an empty string.
    ''' </summary>
    Private Function CleanText(ByVal sHTML As String) As String
        Dim returnedHTML As String = sHTML.Replace(StringResources.StringLookup.GetString(1686), StringResources.StringLookup.GetString(8952)).Replace(StringResources.StringLookup.GetString(1686).TrimStart, StringResources.StringLookup.GetString(8952)).Replace(StringResources.StringLookup.GetString(1686).TrimEnd, StringResources.StringLookup.GetString(8952)).Replace(StringResources.StringLookup.GetString(1686).Trim, StringResources.StringLookup.GetString(8952))
        returnedHTML = returnedHTML.Replace(StringResources.StringLookup.GetString(11582), Environment.NewLine).Replace(StringResources.StringLookup.GetString(11582).TrimStart, Environment.NewLine).Replace(StringResources.StringLookup.GetString(11582).TrimEnd, Environment.NewLine).Replace(StringResources.StringLookup.GetString(11582).Trim, Environment.NewLine)

        returnedHTML = HtmlEntity.DeEntitize(returnedHTML).Trim()
        Return returnedHTML
    End Function


    ''' <summary>
    ''' Routes one node by its tag name, compared without regard to case. Each branch builds a fresh
    ''' attribute-name list, so the two defaults that TranslateAttributes appends never leak between
    ''' nodes. Tags matched by no branch, and "a" or "span" nodes without the attribute values
    ''' tested here, go to AnalyzeNode instead of attribute translation. The ByRef counters are
    ''' passed on unchanged, so the index and counts the caller sees include whatever the chosen
    ''' routine advanced.
    ''' </summary>
    Private Sub ProcessNode(ByVal node As HtmlNode, ByRef output As StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)

        Dim strNodeName As String = EncodeForCurrentCulture(node.Name)
        Dim allAttributesToReplace As List(Of String) = New List(Of String)

        ' An "a" element is handled by attribute translation only when the attribute named by one
        ' lookup holds exactly one of two looked-up values, with case ignored. For example, a node
        ' whose attribute value differs from both goes to AnalyzeNode.
        If String.Compare(strNodeName, "a", True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            If (HasAttributeValue(node, StringResources.StringLookup.GetString(8896), StringResources.StringLookup.GetString(9012)) OrElse HasAttributeValue(node, StringResources.StringLookup.GetString(8896), StringResources.StringLookup.GetString(9028))) Then

                allAttributesToReplace.Add("roleconfirm")
                TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

            Else

                AnalyzeNode(node, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

            End If

        ElseIf String.Compare(strNodeName, "span", True) = 0 Then
            ' A span takes the attribute path only when its href equals one of two looked-up
            ' values, with case ignored. Any other href sends the whole node to AnalyzeNode.
            If (HasAttributeValue(node, "href", StringResources.StringLookup.GetString(9056)) OrElse HasAttributeValue(node, "href", StringResources.StringLookup.GetString(9094))) Then

                allAttributesToReplace.Add("datatitle")
                TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

            Else

                AnalyzeNode(node, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

            End If

        ElseIf String.Compare(strNodeName, "abbr", True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then


            ' For abbr elements the title is always translated, along with the two defaults added
            ' later, with no check on attribute values.
            allAttributesToReplace.Add("title")

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)


        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(9140), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9196), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9236), True, System.Globalization.CultureInfo.InvariantCulture) = 0 _
                    OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9300), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9344), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            ' Every tag in this group gets the same two attribute names. The second name also
            ' appears in the next two groups, so a change to it affects three branches.
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9386))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9414))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(9426), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9458), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9482), True, System.Globalization.CultureInfo.InvariantCulture) = 0 _
                    OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9510), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9532), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9560), True, System.Globalization.CultureInfo.InvariantCulture) = 0 _
                    OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9586), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9612), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9640), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9414))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(9670), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9708), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9742), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9782))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9806))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(9830), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(9872), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9782))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9806))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9414))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(9910), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            ' This single tag carries the longest list, five names plus the two defaults. Each
            ' name is matched against the node's attributes on its own.
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9956))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(9980))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(10000))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(10024))
            allAttributesToReplace.Add(StringResources.StringLookup.GetString(10048))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        ElseIf String.Compare(strNodeName, StringResources.StringLookup.GetString(10072), True, System.Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(strNodeName, StringResources.StringLookup.GetString(10094), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

            allAttributesToReplace.Add(StringResources.StringLookup.GetString(10128))

            TranslateAttributes(node, output, allAttributesToReplace, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        Else

            AnalyzeNode(node, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)

        End If

    End Sub

    ''' <summary>
    ''' Scans the node's attributes and returns True on the first one whose name and value both
    ''' equal the given strings, ignoring case under the current culture. For example, name "HREF"
    ''' with value "X" matches attrName "href" and attrVal "x". A node with no attributes returns
    ''' False.
    ''' </summary>
    Private Shared Function HasAttributeValue(ByVal node As HtmlNode, ByVal attrName As String, ByVal attrVal As String) As Boolean
        Dim attr As HtmlAttribute

        For Each attr In node.Attributes
            If String.Compare(attr.Name, attrName, True, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                If String.Compare(attr.Value, attrVal, True, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    Return True
                End If
            End If
        Next attr
        Return False
    End Function

    ''' <summary>
    ''' For "href" the match also requires the value to start with "javascript:", a case-sensitive
    ''' prefix test. For any other name, an attribute with that name is enough, whatever its value.
    ''' </summary>
    Private Shared Function HasTranslatableAttribute(ByVal node As HtmlNode, ByVal attrName As String) As Boolean
        Dim attr As HtmlAttribute

        For Each attr In node.Attributes
            If String.Compare(attrName, "href", True) = 0 Then
                If String.Compare(attr.Name, attrName, True) = 0 And attr.Value.StartsWith("javascript:") Then
                    Return True
                End If
            Else
                If String.Compare(attr.Name, attrName, True) = 0 Then
                    Return True
                End If
            End If
        Next attr
        Return False
    End Function


    ''' <summary>
    ''' Adds two looked-up default names to the caller's list if they are missing, so every node
    ''' routed here also considers them. The list is modified in place. Attributes are written in
    ''' document order. Each one is either translated through WriteAttribute or written back as it
    ''' stands, so every attribute of the node reaches output exactly once.
    ''' </summary>
    Private Sub TranslateAttributes(ByVal node As HtmlNode, ByRef output As StringWriter, ByVal allAttributesToReplace As List(Of String), ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)

        Dim flag As Boolean

        If allAttributesToReplace.Contains(StringResources.StringLookup.GetString(8966)) = False Then allAttributesToReplace.Add(StringResources.StringLookup.GetString(8966))
        If allAttributesToReplace.Contains(StringResources.StringLookup.GetString(8980)) = False Then allAttributesToReplace.Add(StringResources.StringLookup.GetString(8980))

        Dim attr As HtmlAttribute
        Dim i As Integer

        For Each attr In node.Attributes

            flag = False

            For i = 0 To allAttributesToReplace.Count - 1

                ' The first list entry that equals the attribute name, ignoring case, wins. An
                ' attribute with that name but an empty or null value is not translated and falls
                ' through to the verbatim path below.
                If String.Compare(attr.Name, allAttributesToReplace(i), True, System.Globalization.CultureInfo.CurrentCulture) = 0 AndAlso String.IsNullOrEmpty(attr.Value) = False Then
                    WriteAttribute(attr, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                    flag = True
                    Exit For
                End If
            Next i

            If flag = False Then
                ' In Url mode, while _isRunning is set, the attribute value is compared with
                ' exact, case-sensitive equality. It is first compared against _absoluteUrls and
                ' replaced with the _absoluteUrlReplacements entry at the same index, then against
                ' _references, replaced from _relativeUrlReplacements. The paired lists must
                ' therefore stay index-aligned. Both scans run, so a value already replaced by the
                ' first can match again in the second. For example, if the value equals
                ' _absoluteUrls(2), it becomes _absoluteUrlReplacements(2). The attribute in the
                ' parsed document is changed as well, not only the output.
                If _translationType = TranslationType.Url Then
                    If _isRunning Then
                        For j As Integer = 0 To _absoluteUrls.Count - 1
                            If attr.Value = _absoluteUrls.Item(j).ToString Then
                                attr.Value = _absoluteUrlReplacements.Item(j).ToString
                                Exit For
                            End If
                        Next
                        For j As Integer = 0 To _references.Count - 1
                            If attr.Value = _references.Item(j).ToString Then
                                attr.Value = _relativeUrlReplacements.Item(j).ToString
                                Exit For
                            End If
                        Next
                    End If
                    output.Write(GetAttributeAsString(attr))
                Else
                    output.Write(GetAttributeAsString(attr))
                End If

            End If
        Next attr

    End Sub

    ''' <summary>
    ''' Serializes an attribute with its current value. When ValueStartIndex is 0, a two-argument
    ''' format of name and value is used. Otherwise the character just before the value in the owner
    ''' document's source text is read. If it equals either of two looked-up strings, that character
    ''' is passed as an extra format argument; otherwise a third format is used. Because the
    ''' attribute's own source position drives the choice, the value written out may differ from the
    ''' one in the source.
    ''' </summary>
    Private Shared Function GetAttributeAsString(ByVal attr As HtmlAttribute) As String
        Dim prev As Char

        With attr
            If .ValueStartIndex = 0 Then
                Return String.Format(StringResources.StringLookup.GetString(12942), .Name, .Value)
            Else
                prev = .OwnerDocument.Text(.ValueStartIndex - 1)
                If CStr(prev) = StringResources.StringLookup.GetString(12966) OrElse CStr(prev) = StringResources.StringLookup.GetString(12972) Then
                    Return String.Format(StringResources.StringLookup.GetString(12978), .Name, prev, .Value)
                Else
                    Return String.Format(StringResources.StringLookup.GetString(13010), .Name, .Value)
                End If
            End If
        End With

    End Function

    ''' <summary>
    ''' Uses the same format selection as GetAttributeAsString, but writes the supplied value
    ''' instead of attr.Value. The formatting therefore follows the original source position while
    ''' the text can be new, for example a translation.
    ''' </summary>
    Private Shared Function FormatAttributeWithValue(ByVal attr As HtmlAttribute, ByVal value As String) As String
        Dim prev As Char

        With attr
            If .ValueStartIndex = 0 Then
                Return String.Format(StringResources.StringLookup.GetString(12942), .Name, value)
            Else
                prev = .OwnerDocument.Text(.ValueStartIndex - 1)
                If CStr(prev) = StringResources.StringLookup.GetString(12966) OrElse CStr(prev) = StringResources.StringLookup.GetString(12972) Then
                    Return String.Format(StringResources.StringLookup.GetString(12978), .Name, prev, value)
                Else
                    Return String.Format(StringResources.StringLookup.GetString(13010), .Name, value)
                End If
            End If
        End With

    End Function

    ''' <summary>
    ''' Uses TranslateAttribute only when Globals reports a registered version and allows the
    ''' current source and target language pair. In every other case it falls back to
    ''' TranslateAttributeWithWordLimit. Both receive the same shared ByRef state.
    ''' </summary>
    Private Sub WriteAttribute(ByVal attr As HtmlAttribute, ByRef output As StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)
        If Globals.IsRegisteredVersion() AndAlso Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) Then
            TranslateAttribute(attr, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
        Else
            TranslateAttributeWithWordLimit(attr, output, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
        End If
    End Sub

#End Region ' Methods

End Class
End Namespace
