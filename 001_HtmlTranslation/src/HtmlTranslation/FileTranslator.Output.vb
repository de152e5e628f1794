' Turns a parsed HTML page and its translated text back into an output file. AnalyzeNode writes
' one node's attributes to a StringWriter, rewriting meta content, alt text and URLs along the
' way. SplitIntoChunks groups texts into packages of at most 800 UTF-8 bytes, while SplitByMarkers
' and MergeSegmentsByIndex cut apart and rejoin text by its numbered markers. WriteTranslatedFile
' then fills the template's "~n~" slots with packages, restores placeholders and protected
' segments, may insert a notice, and writes the result in the given encoding. PlaceholderValues is
' shared state: RestoreProtectedSegments reads it before WriteTranslatedFile clears it for the
' next file.
Imports System.Text
Imports System.IO
Imports System.ComponentModel

Namespace HtmlTranslation
Partial Class FileTranslator

#Region "Fields"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Writes the attributes of one node into sw. The first block runs only when sw already holds
    ''' "Page_Language_between_head_tags" and the node is a meta element with attributes. In that
    ''' case the content attribute is re-added with the target language code, and any code
    ''' containing "zh" becomes just "zh". An http-equiv value that equals a known language code
    ''' sets _sourceLanguage.
    ''' </summary>
    Private Sub AnalyzeNode(ByVal CurrentNode As HtmlAgilityPack.HtmlNode, ByRef sw As IO.StringWriter, ByRef textsToTranslate As ArrayList, ByRef textIndex As Integer, ByRef translationMemories As List(Of TranslationMemoryInfo), ByRef intNumberOfTranslationManual As Integer)
        If sw.ToString.Contains("Page_Language_between_head_tags") AndAlso CurrentNode.HasAttributes AndAlso CurrentNode.Name.ToLower.Equals("meta") Then
            Dim att As HtmlAgilityPack.HtmlAttribute
            ' Iterating over a ToList copy lets Remove and Append change the live collection
            ' without breaking the loop. Re-appending moves content to the end of the attribute
            ' list.
            For Each att In CurrentNode.Attributes.ToList()
                If att.Name.Equals("content") Then
                    CurrentNode.Attributes.Remove(att)
                    If _targetLanguage.Code.Contains("zh") Then
                        att.Value = "zh"
                    Else
                        att.Value = _targetLanguage.Code
                    End If
                    CurrentNode.Attributes.Append(att)
                End If
                If att.Name.Equals("http-equiv") Then
                    Dim langInf As Languages.LanguageInfo
                    For Each langInf In LanguageList
                        If langInf.Code = att.Value Then _sourceLanguage = langInf
                    Next
                End If
            Next
        End If

        ' Each attribute goes through exactly one branch that builds its text in attTrans, and
        ' that text is then written to sw.
        If CurrentNode.HasAttributes Then
            Dim content As String = String.Empty
            Dim att As HtmlAgilityPack.HtmlAttribute
            For Each att In CurrentNode.Attributes
                Dim attTrans As String = ""
                'Check if it is a meta node. In that case, translate contents="..."
                If String.Compare(CurrentNode.Name, "meta", True, Globalization.CultureInfo.InvariantCulture) = 0 AndAlso String.Compare(att.Name, "content", True) = 0 Then
                    ' Meta content is cut at the first PRODUCT_KEYWORDS and the keyword is
                    ' appended again, so everything after it is dropped. For example, "a, b KW
                    ' tail" becomes "a, b KW".
                    Dim posOfKeyWordsInAtt As Integer = att.Value.IndexOf(TranslationTexts.Resources.PRODUCT_KEYWORDS)
                    If (posOfKeyWordsInAtt <> -1) Then
                        Dim substr As String = att.Value.Substring(0, posOfKeyWordsInAtt)
                        substr = substr + TranslationTexts.Resources.PRODUCT_KEYWORDS
                        attTrans = FormatAttributeWithValue(att, substr)
                    Else
                        attTrans = GetAttributeAsString(att)
                    End If
                ElseIf String.Compare(CurrentNode.Name, "a", True, Globalization.CultureInfo.InvariantCulture) = 0 AndAlso String.Compare(EncodeForCurrentCulture(att.Name), TranslationTexts.Resources.ALT_ATT, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                    attTrans = FormatAttributeWithValue(att, TranslationTexts.Resources.PRODUCT_KEYWORDS)
                ElseIf String.Compare(EncodeForCurrentCulture(att.Name), TranslationTexts.Resources.ALT_ATT, True, Globalization.CultureInfo.InvariantCulture) = 0 AndAlso (att.Value <> "") Then
                    WriteAttribute(att, sw, textsToTranslate, textIndex, translationMemories, intNumberOfTranslationManual)
                ElseIf _translationType = TranslationType.Url Then
                    If _isRunning Then
                        Dim i As Integer
                        For i = 0 To _absoluteUrls.Count - 1
                            If att.Value = _absoluteUrls(i).ToString Then
                                att.Value = _absoluteUrlReplacements(i).ToString
                            End If
                        Next i
                        Dim k As Integer
                        For k = 0 To _references.Count - 1
                            If att.Value = _references(k).ToString Then
                                att.Value = _relativeUrlReplacements(k).ToString
                            End If
                        Next k
                    End If
                    attTrans = GetAttributeAsString(att)
                Else
                    attTrans = GetAttributeAsString(att)
                End If

                ' The attribute whose name equals the last attribute's name loses its final
                ' character. Texts of length 0 or 1 are left alone.
                If attTrans.Length > 1 Then
                    If CurrentNode.Attributes(CurrentNode.Attributes.Count() - 1).Name = att.Name Then
                        attTrans = attTrans.Substring(0, attTrans.Length - 1)
                    End If
                End If

                sw.Write(attTrans)

            Next
            ' After a head element's attributes, a keywords meta tag carrying PRODUCT_KEYWORDS is
            ' written.
            If String.Compare(CurrentNode.Name.ToLower(), "head", True, Globalization.CultureInfo.InvariantCulture) = 0 Then sw.Write("<META NAME=""keywords"" CONTENT = """ + TranslationTexts.Resources.PRODUCT_KEYWORDS + """ >")
        End If

    End Sub

    ''' <summary>
    ''' Writes every attribute unchanged, formatted by GetAttributeAsString.
    ''' </summary>
    Private Shared Sub WriteAttributes(ByVal CurrentNode As HtmlAgilityPack.HtmlNode, ByRef sw As IO.StringWriter)
        Dim content As String = String.Empty
        Dim att As HtmlAgilityPack.HtmlAttribute
        For Each att In CurrentNode.Attributes
            sw.Write(GetAttributeAsString(att))
        Next
    End Sub

    ''' <summary>
    ''' Walks the marker chain: it skips two characters, parses the number up to ";", then jumps
    ''' past the first "P&lt;n&gt;;". After the loop it returns txt from ";P&lt;n&gt;;" of the last
    ''' number. For example, "xx3;ab;P3;" ends with number 3 and returns ";P3;". A last number of 0
    ''' returns an empty string.
    ''' </summary>
    Private Shared Function ExtractMarkedText(ByVal txt As String) As String
        Dim posOfColonDoubleChar As Double
        Dim txtWorker2 As String = txt
        ExtractMarkedText = String.Empty
        While txtWorker2.Length > 0
            txtWorker2 = txtWorker2.Substring(2)
            posOfColonDoubleChar = Double.Parse(txtWorker2.Substring(0, txtWorker2.IndexOf(";")))
            Dim posOfTheFirstCombinationString As Integer = txtWorker2.IndexOf(String.Format("P{0};", posOfColonDoubleChar.ToString))
            txtWorker2 = txtWorker2.Substring(posOfTheFirstCombinationString + String.Format("P{0};", posOfColonDoubleChar.ToString).Length)
        End While
        If posOfColonDoubleChar <> 0 Then
            ExtractMarkedText = txt.Substring(txt.IndexOf(String.Format(";P{0};", posOfColonDoubleChar.ToString)))
        End If
    End Function

    ''' <summary>
    ''' Packs items greedily into strings of at most 800 UTF-8 bytes. When the next item would
    ''' overflow, the current pack is closed and k is stepped back so the item is tried again
    ''' against an empty pack. An item over 800 bytes on its own becomes its own package. For items
    ''' of 500, 400 and 900 bytes the packages are 500, 400 and 900. A Nothing list yields an empty
    ''' list.
    ''' </summary>
    Private Function SplitIntoChunks(ByVal list As ArrayList) As ArrayList
        Dim Packages As New ArrayList
        Dim nextPack As String = String.Empty

        If Not IsNothing(list) Then
            Dim k As Integer
            For k = 0 To list.Count - 1

                If (GetUtf8ByteCount(nextPack) + GetUtf8ByteCount(list(k).ToString)) <= 800 Then
                    nextPack = nextPack + list(k).ToString
                Else
                    If Not String.IsNullOrEmpty(nextPack) Then
                        Packages.Add(nextPack)
                        nextPack = String.Empty
                        k = k - 1
                    Else
                        Packages.Add(list(k).ToString)
                    End If
                End If
            Next k

            If Not String.IsNullOrEmpty(nextPack) Then Packages.Add(nextPack)
        End If

        Return Packages
    End Function

    ''' <summary>
    ''' Splits the text into segments. Each segment reads its number after its first two characters
    ''' and ends at the first "P&lt;n&gt;;" after those two characters. The input must keep that
    ''' shape, or Substring throws.
    ''' </summary>
    Private Shared Function SplitByMarkers(ByVal nextPack As String) As ArrayList
        Dim posOfColon As Integer
        Dim FinList As New ArrayList
        Dim workerString2 As String = nextPack
        While nextPack.Length > 0
            workerString2 = workerString2.Substring(2)
            Dim numberOfItem As String = workerString2.Substring(0, workerString2.IndexOf(";"))
            Dim itemDescription As String = "P" & numberOfItem & ";"
            ' The search starts at index 2, so the segment's own two leading characters are never
            ' matched. For example, "AB5;helloP5;CD6;xP6;" splits into "AB5;helloP5;" and
            ' "CD6;xP6;".
            posOfColon = nextPack.IndexOf(itemDescription, 2)
            FinList.Add(nextPack.Substring(0, posOfColon + itemDescription.Length))
            nextPack = nextPack.Substring(posOfColon + itemDescription.Length)
            workerString2 = nextPack
        End While
        Return FinList
    End Function

    ''' <summary>
    ''' Groups parts by the number after their first two characters, keeping the text between the
    ''' first ";" and the first CRLF, trimmed. When a part's number differs from the expected index,
    ''' the group so far is stored, the index advances and the part is retried. Gaps therefore leave
    ''' empty entries, so output position equals segment number: parts numbered 0, 0, 2 give ["ab",
    ''' "", "c"]. Numbers must not decrease, and each matched part needs a CRLF after its ";".
    ''' </summary>
    Private Function MergeSegmentsByIndex(ByVal listOfParts As ArrayList) As ArrayList
        Dim nextPack As String = String.Empty
        Dim corrected As New ArrayList
        Dim nextPackageListParts As Integer
        Dim curPackageListParts As Integer = -1

        nextPackageListParts = 0

        Dim i As Integer
        For i = 0 To listOfParts.Count - 1
            Dim part As String = listOfParts(i).ToString
            If Not String.IsNullOrEmpty(part) Then
                part = part.Substring(2)
                curPackageListParts = Integer.Parse(part.Substring(0, part.IndexOf(";")))

                If (curPackageListParts = nextPackageListParts) Then
                    part = part.Substring(part.IndexOf(";") + 1)
                    part = part.Substring(0, part.IndexOf(vbCrLf))
                    nextPack += part.Trim
                Else
                    corrected.Add(nextPack)
                    nextPackageListParts += 1
                    nextPack = String.Empty
                    i -= 1
                End If
            End If
        Next i

        corrected.Add(nextPack)
        Return corrected
    End Function


    ''' <summary>
    ''' Each call formats a name with the current counter and then increments it, so successive
    ''' calls yield successive numbers.
    ''' </summary>
    Private Function NextTranslateUrlFileName() As String
        Dim fName As String = String.Format(TranslationTexts.Resources.TOOLS_FILE_FORMAT, "translate_url", translateUrlFileCount, TranslationTexts.Resources.HTML_EXT)
        translateUrlFileCount += 1
        Return fName
    End Function

    ''' <summary>
    ''' The order matters. Unit markers are filled first, then placeholders, then escapes and
    ''' newlines, then CHM keywords, and protected segments are restored last. Only after that is
    ''' PlaceholderValues cleared.
    ''' </summary>
    Private Sub WriteTranslatedFile(ByVal Packages As ArrayList, ByVal documentText As String, ByRef templateFile As String, _
                                        ByVal outputFileName As String, ByVal enc As Encoding, _
                            ByVal translationMemory As List(Of TranslationMemoryInfo), Optional ByVal backWorker As BackgroundWorker = Nothing)

        Dim Contents As String = ReplaceUnitMarkers(templateFile, Packages)
        Contents = ReplacePlaceholders(Contents, translationMemory)

        ' Each "<" directly followed by a quote becomes "&lt;" followed by the quote.
        Contents = Contents.Replace("<""", "&lt;""")
        Contents = Contents.Replace("<""".TrimStart(), "&lt;""")
        Contents = Contents.Replace("<""".TrimEnd(), "&lt;""")
        Contents = Contents.Replace("<""".Trim(), "&lt;""")
        Contents = Contents.Replace("<""".ToLower, "&lt;""")
        Contents = Contents.Replace("<""".ToLower.TrimStart(), "&lt;""")
        Contents = Contents.Replace("<""".ToLower.TrimEnd(), "&lt;""")
        Contents = Contents.Replace("<""".ToLower.Trim(), "&lt;""")

        ' Each "û" is turned into Environment.NewLine.
        Contents = Contents.Replace("û", Environment.NewLine)
        Contents = Contents.Replace("û".TrimStart(), Environment.NewLine)
        Contents = Contents.Replace("û".TrimEnd(), Environment.NewLine)
        Contents = Contents.Replace("û".Trim(), Environment.NewLine)
        Contents = Contents.Replace("û".ToLower(), Environment.NewLine)
        Contents = Contents.Replace("û".ToLower().TrimStart(), Environment.NewLine)
        Contents = Contents.Replace("û".ToLower().TrimEnd(), Environment.NewLine)
        Contents = Contents.Replace("û".ToLower().Trim(), Environment.NewLine)

        ' In CHM mode every "&lt;" followed by a quote, including those produced above, becomes a
        ' keywords meta tag.
        If ChmTranslation Then
            Contents = Contents.Replace("&lt;""", "<META NAME=""keywords"" CONTENT = """ + TranslationTexts.Resources.PRODUCT_KEYWORDS + """ >")
        End If

        Contents = RestoreProtectedSegments(Contents)

        ' Cleared after restoration so the next file starts with no stored values. The notice is
        ' inserted afterwards, so its text is never subject to placeholder restoration.
        PlaceholderValues.Clear()
        InsertTrialNotice(Contents)

        ' The output directory is created if it is missing, and StreamWriter with False overwrites
        ' any existing file.
        Directory.CreateDirectory(Path.GetDirectoryName(outputFileName))
        Dim sw As New StreamWriter(outputFileName, False, enc)
        ' On IOException the writer is closed before the rethrow, so _isRunning is reset and the
        ' completion log written only after a successful write.
        Try
            sw.Write(Contents)
            sw.Close()
        Catch ioex As IOException
            sw.Close()
            sw = Nothing
            Throw ioex
        End Try
        _isRunning = False
        WriteLog(TranslationTexts.Resources.TRANSLATION_COMPLEATE)
    End Sub

    ''' <summary>
    ''' Skipped for Resx and Xml files. The notice, wrapped in "&lt;!--Code inserted--&gt;"
    ''' comments, is inserted before the first "&lt;form" or appended when there is none.
    ''' Unregistered CHM runs insert it only on the first file, since _isFirstRun is then cleared,
    ''' while non-CHM runs insert it in every file.
    ''' </summary>
    Private Sub InsertTrialNotice(ByRef fileText As String)
        If Not _fileExtension = FileExtensions.Resx And Not _fileExtension = FileExtensions.Xml Then
            Dim i As Integer = fileText.IndexOf("<form")
            Dim messageBoxText As String
            If Not IsRegisteredVersion() Then
                messageBoxText = "</head><body><p>This translation was carried out by the Trial mode of <A href={0}>Site " + _
                AppResources.Strings2.Message130() + "</A> and includes watermarks. To register " + _
                AppResources.Strings2.Message303() + " to the latest version visit our" + _
                "<A href=""http://www.html2chm.example/"">Html2chm</A><BR>" + _
                                     "</p></body></html><br /><br /><p><center>"

                messageBoxText = String.Format(messageBoxText, HelpMenu.GetPricingPageLink(), "</center></p><!--Code inserted-->")

                If ChmTranslation And _isFirstRun Then
                    If i >= 0 Then
                        fileText = fileText.Insert(i, "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->")
                    Else
                        fileText = fileText + "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->"
                    End If
                    _isFirstRun = False
                ElseIf Not ChmTranslation Then
                    If i >= 0 Then
                        fileText = fileText.Insert(i, "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->")
                    Else
                        fileText = fileText + "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->"
                    End If
                End If
            Else
                ' A registered version still gets a notice when CanTranslateForLanguages rejects
                ' the source and target pair.
                If Not CanTranslateForLanguages(_sourceLanguage, _targetLanguage) Then
                    Dim linkToPayPage = String.Format("<A href={0}>{1}</A>", HelpMenu.GetPricingPageLink(), AppResources.Strings2.Message318())
                    messageBoxText = "</head><body><p>" + String.Format(AppResources.Strings2.Message123(), linkToPayPage) +
                                    "</p></body></html><B><CENTER> To remove this text click" + _
                                    "</CENTER></B>"

                    If i >= 0 Then
                        fileText = fileText.Insert(i, "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->")
                    Else
                        fileText = fileText + "<!--Code inserted-->" + messageBoxText + "<!--Code inserted-->"
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces each "~i~" with package i after DeEntitize and these swaps: "＄" becomes "&amp;#",
    ''' ";" becomes "_semicl_", ":" becomes "_Col_", "請" becomes "_ocb_" and "｝" becomes "_ccb_".
    ''' The surrounding tildes keep "~1~" from matching inside "~11~". The template itself is not
    ''' changed.
    ''' </summary>
    Private Function ReplaceUnitMarkers(ByRef fileText As String, ByVal packages As ArrayList) As String
        Dim contentWorker As String = DirectCast(fileText.Clone, String)

        Dim i As Integer
        For i = 0 To packages.Count - 1
            contentWorker = contentWorker.Replace("~" & i & "~", HtmlAgilityPack.HtmlEntity.DeEntitize(packages(i).ToString).Replace("＄", "&#").Replace(";", "_semicl_").Replace(":", "_Col_").Replace("請", "_ocb_").Replace("｝", "_ccb_"))
        Next
        Return contentWorker
    End Function

    ''' <summary>
    ''' Restores stored values into marker variants that differ in spacing and trailing characters,
    ''' in two passes. Indexes run downward so that "#tag !12" is replaced before "#tag !1" could
    ''' match its prefix. Because fileText is ByRef, the caller's string changes too.
    ''' </summary>
    Private Function RestoreProtectedSegments(ByRef fileText As String) As String
        Dim i As Integer
        For i = PlaceholderValues.Count - 1 To 0 Step -1
            fileText = fileText.Replace("#tag !" & i & "", PlaceholderValues(i).ToString).Replace("# tag !" & i & "", PlaceholderValues(i).ToString).Replace(" #tag !" & i & "#", PlaceholderValues(i).ToString)
        Next i

        Dim j As Integer
        For j = PlaceholderValues.Count - 1 To 0 Step -1
            fileText = fileText.Replace("#tag!" & j & "", PlaceholderValues(j).ToString).Replace("#tag !" & j & "#", PlaceholderValues(j).ToString).Replace("! #tag !" & j & "", PlaceholderValues(j).ToString).Replace("# tag !" & j & "#", PlaceholderValues(j).ToString).Replace(" #tag !" & j & "", PlaceholderValues(j).ToString)
        Next j
        Return fileText
    End Function

#End Region

End Class
End Namespace
