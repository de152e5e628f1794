Imports Google.API.Translate
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports StringResources
Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable

#Region "Private Members"

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Detect language of the given text using google translate
    ''' </summary>
    ''' <param name="text">Text to be Translated</param>
    ''' <param name="IsUseYahooTranslation">Use Yahoo Translation</param>
    ''' <param name="IsFullFreeVersion">Is Full Free Version</param>
    ''' <returns>The code for the detected language or "auto" if an error occur</returns>
    Public Shared Function DetectLanguage(ByVal text As String, ByVal IsUseYahooTranslation As Boolean, ByVal IsFullFreeVersion As Boolean) As String
        Try
            SetErrorMode(ErrorMode.SEM_FAILCRITICALERRORS Or ErrorMode.SEM_NOOPENFILEERRORBOX)

            If text = String.Empty OrElse ReplaceMarkupTokens(text, String.Empty).Trim() = String.Empty Then
                Return "Auto"
            End If

            Dim translated As String, detectedLanguageCode As String
            Using process As New Process()
                process.StartInfo.FileName = "DTextTranslator.exe"
                process.StartInfo.WorkingDirectory = Application.StartupPath
                process.StartInfo.ErrorDialog = False
                process.StartInfo.CreateNoWindow = True
                process.StartInfo.RedirectStandardError = True
                process.StartInfo.RedirectStandardOutput = True
                process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                process.StartInfo.UseShellExecute = False
                process.StartInfo.Arguments = "ParseTranslate[" & text & "]"
                process.Start()
                ' The error stream is drained in the background and the output read before waiting,
                ' so a helper that fills either pipe cannot block while this waits for its exit.
                process.BeginErrorReadLine()
                translated = process.StandardOutput.ReadToEnd()
                process.WaitForExit()
            End Using
            If translated.StartsWith("OUTPUT[") Then
                detectedLanguageCode = translated.Substring(translated.IndexOf("[") + 1, translated.IndexOf("]") - translated.IndexOf("[") - 1)
                Dim resultFlag As Integer = 0
                If detectedLanguageCode = "FAILSAFE" Then
                    If translated.Contains(text) Then
                        translated = text
                        resultFlag += 1
                    End If
                    resultFlag += 1
                ElseIf String.Compare(detectedLanguageCode, "INPUT", True) = 0 Then
                    translated = text
                    resultFlag += 1
                ElseIf translated.Contains(text) Then 'Failsafe, 50% of output and input
                    translated = text
                    resultFlag += 1
                End If
                If resultFlag = 0 Then 'Failed
                    translated = detectedLanguageCode
                End If
            End If

            If ((String.Compare(translated.Trim, "Auto", True) = 0) AndAlso (Not IsUseYahooTranslation)) OrElse
                ((String.Compare(translated.Trim, "Indonesian", True) = 0) AndAlso (Not IsFullFreeVersion)) Then

                Dim service As New TranslateClient("")
                Dim lang As Google.API.Translate.Language, res As Boolean, conf As Double
                lang = service.Detect(text, res, conf)
                Globals.WriteLog("Google Detect Language : " & lang.Value & " ( " & lang.Name & " )")
                translated = lang.Name
            Else
                Globals.WriteLog("DTextTranslator Detect Language : " & translated)
            End If
            Return translated
        Catch ex As Exception
            Dim client As New DSHelpServiceProxy.Translator
            Dim mReturnString As String = String.Empty
            mReturnString = client.OnDetectLanguage(text)
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 3000 Then
                text = text.Substring(0, 3000)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 2000 Then
                text = text.Substring(0, 2000)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 1000 Then
                text = text.Substring(0, 1000)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 500 Then
                text = text.Substring(0, 500)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 400 Then
                text = text.Substring(0, 400)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 300 Then
                text = text.Substring(0, 300)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 200 Then
                text = text.Substring(0, 200)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 100 Then
                text = text.Substring(0, 100)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Equals(String.Empty) AndAlso text.Length > 50 Then
                text = text.Substring(0, 50)
                mReturnString = client.OnDetectLanguage(text)
            End If
            If mReturnString.Length > 2 Then mReturnString = mReturnString.Substring(0, 2)
            If mReturnString = "zh" Then
                mReturnString = "zh-CHS"
            End If
            mReturnString = Languages.Language.GetLanguageNameFromCode(mReturnString)
            Return mReturnString
        End Try
    End Function

    ''' <summary>
    ''' Detect whether the Text is already translated or not
    ''' </summary>
    ''' <param name="text">Text to be detected</param>
    Public Shared Function MatchesPattern(ByVal text As String) As Boolean
        Dim matched As Match
        Dim strPattern As String = "\b(&#[0-9]*;)\B"
        matched = Regex.Match(text, strPattern)
        Return matched.Success
    End Function

    ''' <param name="info">LanguageInfo variables to set</param>
    Sub SetLanguage(ByVal info As Languages.LanguageInfo)
        _sourceLanguage = info
    End Sub

#End Region

#Region "Private Methods"
    Private Shared Sub ExtractText(ByVal m_node As HtmlNode, ByRef XMLContent As String, ByVal FileExtension As Globals.FileExtensions)
        Dim mXMLText As String
        Select Case m_node.NodeType
            Case HtmlNodeType.Text
                If HtmlNode.IsCDataElement(m_node.ParentNode.Name) Then
                    Return
                End If

                Dim textNode As HtmlTextNode = DirectCast(m_node, HtmlTextNode)
                mXMLText = textNode.Text

                mXMLText = mXMLText.Trim()
                mXMLText = HtmlEntity.DeEntitize(mXMLText)

                If Not String.IsNullOrEmpty(mXMLText.Trim()) Then
                    If mXMLText.Contains("{") And mXMLText.Contains("}") Or mXMLText.Contains("type") Or (mXMLText.StartsWith("<") And mXMLText.EndsWith(">")) Then
                        Exit Select
                    ElseIf FileExtension = Globals.FileExtensions.Resx Then
                        If String.Compare(m_node.ParentNode.Name, StringLookup.GetString(8850)) = 0 And String.Compare(m_node.ParentNode.ParentNode.Name, "data") = 0 Then
                            If Not HasTranslatableAttribute(m_node.ParentNode.ParentNode, "name") And Not HasTranslatableAttribute(m_node.ParentNode.ParentNode, StringLookup.GetString(8896)) AndAlso Not HasTranslatableAttribute(m_node.ParentNode.ParentNode, StringLookup.GetString(8908)) Then
                                mXMLText = NormalizeSegments(mXMLText)
                                mXMLText = mXMLText.Replace("&", String.Empty).Replace(Environment.NewLine, String.Empty).Replace("''", String.Empty)
                                mXMLText &= "."

                                If (XMLContent.Length + mXMLText.Length) < 1024 Then
                                    If Not IsSingleSymbol(mXMLText.Trim()) Then
                                        XMLContent += mXMLText.Trim().TrimEnd("."c) & "."
                                    End If
                                Else
                                    If XMLContent.Length >= 1024 Then Exit Select
                                    If mXMLText.Length > (1024 - XMLContent.Length) Then
                                        XMLContent += mXMLText.Substring(0, (1024 - XMLContent.Length)).Trim().TrimEnd("."c) & "."
                                        XMLContent = NormalizeSegments(XMLContent)
                                        XMLContent = XMLContent.Replace("&", String.Empty).Replace(Environment.NewLine, String.Empty).Replace("''", String.Empty)
                                    End If
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        mXMLText = NormalizeSegments(mXMLText)
                        mXMLText = mXMLText.Replace("&", String.Empty).Replace(Environment.NewLine, String.Empty).Replace("''", String.Empty)
                        mXMLText &= "."
                        If IsPhpExtension(FileExtension) Then
                            If Not IsSingleSymbol(mXMLText.Trim()) Then
                                XMLContent += mXMLText.Trim().TrimEnd("."c) & "."
                            End If
                        ElseIf (XMLContent.Length + mXMLText.Length) < 1024 Then
                            If Not IsSingleSymbol(mXMLText.Trim()) Then
                                XMLContent += mXMLText.Trim().TrimEnd("."c) & "."
                            End If
                        Else
                            If XMLContent.Length >= 1024 Then Exit Select
                            If mXMLText.Length > (1024 - XMLContent.Length) Then
                                XMLContent += mXMLText.Substring(0, (1024 - XMLContent.Length)).Trim().TrimEnd("."c) & "."
                                XMLContent = NormalizeSegments(XMLContent)
                                XMLContent = XMLContent.Replace("&", String.Empty).Replace(Environment.NewLine, String.Empty).Replace("''", String.Empty)
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            Case HtmlNodeType.Element
                Dim AttributeValue As String = GetElementPrefix(m_node)
                If Not String.IsNullOrEmpty(AttributeValue) Then XMLContent += GetElementPrefix(m_node).Trim().TrimEnd("."c) & "."
                For Each SubNode As HtmlNode In m_node.ChildNodes
                    ExtractText(SubNode, XMLContent, FileExtension)
                Next
        End Select
    End Sub

    Private Shared Function GetElementPrefix(ByVal m_node As HtmlNode) As String
        Dim AttributeAvailable As New List(Of String)
        Dim LocalName As String = EncodeForCurrentCulture(m_node.Name)
        AttributeAvailable.Add("title")
        AttributeAvailable.Add("alt")

        If String.Compare(LocalName, "img", True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            If HasAttributeValue(m_node, StringLookup.GetString(8896), "image") Then
                AttributeAvailable.Add(StringLookup.GetString(8850))
            ElseIf HasAttributeValue(m_node, StringLookup.GetString(8896), "binary") Then
                AttributeAvailable.Add(StringLookup.GetString(8850))
            End If
        ElseIf String.Compare(LocalName, "a", True) = 0 Then
            If HasAttributeValue(m_node, StringLookup.GetString(8908), "xref") Then
                AttributeAvailable.Add("href")
            ElseIf HasAttributeValue(m_node, StringLookup.GetString(8908), "link") Then
                AttributeAvailable.Add("href")
            End If
        ElseIf String.Compare(LocalName, "meta", True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add("value")
        ElseIf String.Compare(LocalName, "MadCap:conceptualText", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "MadCap:concept", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "MadCap:term", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "MadCap:keyword", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "MadCap:glossaryItem", True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add("value")
            AttributeAvailable.Add(StringLookup.GetString(9414))
        ElseIf String.Compare(LocalName, "MadCap:variable", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "MadCap:Screen", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9482), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9510), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9532), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9560), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9586), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9612), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9640), True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add(StringLookup.GetString(9414))
        ElseIf String.Compare(LocalName, "MadCap:snippetText", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, "XRefIncludeReplacedText", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9742), True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add(StringLookup.GetString(9782))
            AttributeAvailable.Add(StringLookup.GetString(9806))
        ElseIf String.Compare(LocalName, "NotTranslated", True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(9872), True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add(StringLookup.GetString(9782))
            AttributeAvailable.Add(StringLookup.GetString(9806))
            AttributeAvailable.Add(StringLookup.GetString(9414))
        ElseIf String.Compare(LocalName, "XRefUntranslatedText", True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add("value")
            AttributeAvailable.Add(StringLookup.GetString(9980))
            AttributeAvailable.Add(StringLookup.GetString(10000))
            AttributeAvailable.Add(StringLookup.GetString(10024))
            AttributeAvailable.Add(StringLookup.GetString(10048))
        ElseIf String.Compare(LocalName, StringLookup.GetString(10072), True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(LocalName, StringLookup.GetString(10094), True, Globalization.CultureInfo.InvariantCulture) = 0 Then
            AttributeAvailable.Add(StringLookup.GetString(10128))
        End If

        Return FormatAttributes(m_node, AttributeAvailable)
    End Function

    Private Shared Function FormatAttributes(ByVal m_node As HtmlNode, ByVal AttributeAvailable As List(Of String)) As String
        Dim AttributeValue As String = String.Empty
        Dim X As Integer
        For Each m_attribute As HtmlAttribute In m_node.Attributes
            For X = 0 To AttributeAvailable.Count - 1
                If String.Compare(m_attribute.Name, AttributeAvailable(X), True, Globalization.CultureInfo.CurrentCulture) = 0 Then
                    If (Not (m_attribute.Value = "")) Then
                        AttributeValue = String.Format("{0}{1}", AttributeValue, m_attribute.Value.Trim().TrimEnd("."c))
                        Exit For
                    End If
                End If
            Next
        Next
        Return AttributeValue
    End Function

    Private Sub CollectAttributeValues(ByVal m_node As HtmlNode, ByRef m_HashBuffer As String)
        Select Case m_node.NodeType
            Case HtmlNodeType.Element
                If m_node.HasAttributes Then
                    For Each m_attribute As HtmlAttribute In m_node.Attributes
                        If String.Compare(EncodeForCurrentCulture(m_node.Name), "FlareStream", True) = 0 And HasAttributeValue(m_node, "value", StringLookup.GetString(8908)) And String.Compare(m_attribute.Name, StringLookup.GetString(8850), True) = 0 Then
                            m_HashBuffer &= String.Format("{0}|", m_attribute.Value)
                        End If
                    Next
                End If
                If m_node.HasChildNodes Then
                    For Each SubNode As HtmlNode In m_node.ChildNodes
                        CollectAttributeValues(SubNode, m_HashBuffer)
                    Next
                End If
        End Select

    End Sub
#End Region
End Class
End Namespace
