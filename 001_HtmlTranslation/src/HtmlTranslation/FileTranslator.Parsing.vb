' Translates one source file or web page and reports how it ended, and loads HTML into a form
' ready for translation. TranslateFile first settles what to do when the output file already
' exists, using the shared _conflictAction field. It then asks DetectTranslationOutcome for a
' pre-check result and copies the original file for outcomes that cannot be translated; otherwise
' it runs the four-argument TranslateFile overload and reports Completed or PartialCompletion
' depending on registration and language licence. Results go to the UI through FileStarted events,
' or to the console in command-line mode. ParseDocument loads the HTML with HtmlAgilityPack, after
' PreprocessPhpFile and FindPhp have swapped script blocks for numbered tokens kept in
' PlaceholderValues.
Imports HtmlAgilityPack
Imports System.Net
Imports System.IO
Imports System.ComponentModel

Namespace HtmlTranslation

    Partial Friend Class FileTranslator
        Implements IDisposable

#Region "Member Variables"

#End Region

#Region "Methods"
        ''' <summary>
        ''' translates the file passed in the parameter and reports its status.
        ''' </summary>
        ''' <param name="index">index of the file to be translated</param>
        ''' <param name="sourceFile">source file data object corresponding to source file.</param>
        ''' <param name="worker">backgroundworker running this process in separate thread.</param>
        ''' <param name="e">doworkeventargs containing the cancellation status.</param>
        Private Sub TranslateFile(ByVal index As Integer, ByVal sourceFile As FileToTranslate, Optional ByVal worker As BackgroundWorker = Nothing, Optional ByVal e As DoWorkEventArgs = Nothing)
            ' Conflict handling runs only when the output file already exists; otherwise control
            ' goes straight to the Try block below.
            If IO.File.Exists(sourceFile.TranslatedFileName) Then
                ' In command-line mode the SkipExistingFiles flag alone decides the action:
                ' YesToAll when it is set, No when it is not. Either value keeps the StatusChanged
                ' prompt below from being raised.
                If Globals.commandLineTranslation And Globals.SkipExistingFiles Then

                    _conflictAction = TranslationModels.ExistingFileAction.YesToAll

                Else
                    If Globals.commandLineTranslation And Not Globals.SkipExistingFiles Then
                        _conflictAction = TranslationModels.ExistingFileAction.No
                    End If
                End If

                ' For any action other than YesToAll or No, the GUI is notified with StatusChanged
                ' and the branches below then read _conflictAction again. A value of No matches
                ' neither this test nor the ElseIf, so the file is translated again over the
                ' existing output.
                If Not (_conflictAction = TranslationModels.ExistingFileAction.YesToAll OrElse _conflictAction = TranslationModels.ExistingFileAction.No) Then
                    If Not (Globals.commandLineTranslation) Then
                        RaiseEvent StatusChanged(sourceFile.TranslatedFileName, _conflictAction, TranslationType.FilesAndFolder)
                    End If

                    ' Cancel stops the whole batch: the file is reported Aborted and the worker,
                    ' if any, is asked to stop.
                    If _conflictAction = TranslationModels.ExistingFileAction.Cancel Then
                        RaiseEvent FileStarted(index, TranslationStatus.Aborted, Globals.Status.Aborted)
                        If Not IsNothing(worker) Then
                            worker.CancelAsync()
                        End If
                        Exit Sub
                    ElseIf _conflictAction = TranslationModels.ExistingFileAction.Skip Then
                        ' Skip exits without translating; in command-line mode nothing is reported
                        ' for the file.
                        If Globals.commandLineTranslation Then

                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.Skipped, Globals.Status.Skipped)
                        End If

                        Exit Sub

                    ElseIf _conflictAction = TranslationModels.ExistingFileAction.YesToAll Then
                        If Globals.commandLineTranslation Then

                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.Skipped, Globals.Status.Skipped)
                        End If

                        Exit Sub
                    End If
                ElseIf _conflictAction = TranslationModels.ExistingFileAction.YesToAll Then
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Skipped)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.Skipped, Globals.Status.Skipped)
                    End If
                    Exit Sub
                End If
            End If
            Try
                If Not Globals.commandLineTranslation Then
                    ' The GUI row switches to Translating before the pre-check, so every later
                    ' event for this index replaces that status.
                    RaiseEvent FileStarted(index, TranslationStatus.Translating, Globals.Status.Pending)
                End If

                ' The pre-check result decides whether real translation runs; every recognised
                ' non-normal result exits before the translation call.
                Dim checkError As FileResult = DetectTranslationOutcome(sourceFile.OriginalFileName, index)
                If checkError = FileResult.LanguageNotSupported Then
                    ' The original is copied to the output location so the translated set stays
                    ' complete even for untranslatable files.
                    CopyOriginalFile(sourceFile)
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.LanguageNotSupported, Globals.Status.LanguageNotSupported)
                    End If

                    Exit Sub

                ElseIf (checkError = FileResult.SourceLanguageUnknown) Then
                    If Not Globals.commandLineTranslation Then
                        RaiseEvent FileStarted(index, TranslationStatus.Pending, Globals.Status.Pending)
                    End If
                    ' The True flag marks this as TranslationCancelledDueToRegistration; the
                    ' general Catch below then cancels the worker and leaves the row Pending
                    ' instead of Aborted.
                    Throw New TranslationCancelled(AppResources.TranslationCancelledByUser, True)

                ElseIf (checkError = FileResult.NoTextToTranslate) Then
                    CopyOriginalFile(sourceFile)
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.NoTextToTranslate)
                    Else
                        ' During CHM translation the NoTextToTranslate status is not shown for
                        ' individual files.
                        If Globals.ChmTranslation = False Then
                            RaiseEvent FileStarted(index, TranslationStatus.NoTextToTranslate, Globals.Status.NoTextToTranslate)
                        End If
                    End If
                    Exit Sub
                ElseIf checkError = FileResult.LanguageDetectionFailed Then
                    CopyOriginalFile(sourceFile)
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.LanguageUnknown)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.LanguageUnknown, Globals.Status.LanguageUnknown)
                    End If

                    Exit Sub
                ElseIf checkError = FileResult.NotRegistered Then

                    ' The original is copied, yet the outcome is reported like a translated file:
                    ' Completed or PartialCompletion by the same licence rules used after a real
                    ' translation.
                    CopyOriginalFile(sourceFile)
                    If Globals.IsRegisteredVersion Then
                        If Not Globals.CanTranslateForLanguages(_targetLanguage,
                                                            _targetLanguage) Then
                            ' A target whose name matches _registeredLanguageName
                            ' (case-insensitive) and that is purchased and not expired counts as
                            ' Completed; any other target gives PartialCompletion.
                            If (String.Compare(_targetLanguage.Name, _registeredLanguageName,
                                   True) = 0) And
                                   (_targetLanguage.IsPurchased And Not _targetLanguage.IsExpired) Then
                                If Globals.commandLineTranslation Then
                                    Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                                End If
                            Else
                                If Globals.commandLineTranslation Then
                                    Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                End If
                            End If
                        Else
                            If Globals.commandLineTranslation Then
                                Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                            End If
                        End If

                    Else
                        ' Unregistered runs count each processed file in
                        ' trialVersionPagesCountForFile and always report PartialCompletion.
                        Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1

                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                        End If

                    End If
                    Exit Sub
                End If
                ' The actual translation; any failure inside it lands in the Catch clauses below
                ' with the file still at Translating status.
                TranslateFile(sourceFile.OriginalFileName, sourceFile.TranslatedFileName, worker, e)
                ' Outcome table: registered with CanTranslateForLanguages true gives Completed;
                ' registered but false gives Completed only for the purchased, unexpired
                ' registered target, else PartialCompletion; unregistered adds one to the trial
                ' counter and gives PartialCompletion. The console always prints
                ' TranslatedSuccessfully.
                If Globals.IsRegisteredVersion Then

                    If Not Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) Then
                        If (String.Compare(_targetLanguage.Name, _registeredLanguageName, True) = 0) And
                            (_targetLanguage.IsPurchased And Not _targetLanguage.IsExpired) Then
                            If Globals.commandLineTranslation Then
                                Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                            End If
                        Else
                            If Globals.commandLineTranslation Then
                                Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                            End If
                        End If
                    Else
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                        End If
                    End If
                Else
                    Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1

                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                    End If

                End If
            Catch exIO As InvalidOperationException When exIO.Message.Contains(AppResources.ErrorFileNotReadable)
                ' These filtered Catch clauses match on message text from AppResources and come
                ' before the general clause, so an unreadable file is reported as Failed with
                ' FileNotReadable and is not queued for retry.
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.FileNotReadable)
                End If
            Catch ae As ArgumentException When ae.Message.Contains(AppResources.ErrorDuringMapBytes)
                ' A byte-mapping ArgumentException is reported as an unsupported encoding and is
                ' not retried.
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.UnSupportedEncoding)
                End If
            Catch ex As Exception
                ' Every other exception is logged first; the branches below then choose between
                ' aborting, failing, copying or retrying.
                Globals.WriteLog("Thrown in translateFile " & ex.ToString)
                ' Trace of the SourceLanguageUnknown path: TranslationCancelled(…, True) arrives
                ' here, the worker is cancelled, and the flag selects Pending rather than Aborted
                ' with an exception-derived status.
                If TypeOf ex Is TranslationCancelled Then
                    If Not IsNothing(worker) Then
                        worker.CancelAsync()
                    End If
                    If CType(ex, TranslationCancelled).TranslationCancelledDueToRegistration Then
                        RaiseEvent FileStarted(index, TranslationStatus.Pending, Globals.Status.Pending)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.Aborted, Globals.GetStatusByException(ex))
                    End If
                ElseIf TypeOf ex Is WebException And ex.Message.Contains(AppResources.ErrorTargetCodeAndBrowser) Then

                    ' This web error raises no FileStarted event. It is handed to
                    ' objDelegateProcessException and the batch is cancelled.
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    End If
                    Globals.objDelegateProcessException.Invoke(ex)

                    If Not IsNothing(worker) Then
                        worker.CancelAsync()
                    End If

                ElseIf TypeOf ex Is FileNotFoundException Or TypeOf ex Is DirectoryNotFoundException Then
                    ' A missing file or folder fails only this file; the batch continues and the
                    ' file is not requeued.
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.GetStatusByException(ex))
                    End If
                Else
                    ' Low disk space, recognised by message text, fails the file and cancels the
                    ' batch, because later files would hit the same condition.
                    If TypeOf ex Is IOException And ex.Message.Contains(AppResources.disksSpaceLow) Then
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.LowDiskSpace)
                        End If
                        If Not IsNothing(worker) Then
                            worker.CancelAsync()
                        End If
                        Exit Sub

                    End If
                    ' A LanguageNotSupported exception is reported first, and then the original is
                    ' copied to the output, as in the pre-check case.
                    If TypeOf ex Is LanguageNotSupported Then
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(sourceFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.LanguageNotSupported, Globals.Status.LanguageNotSupported)
                        End If

                        CopyOriginalFile(sourceFile)
                    ElseIf Not IsNothing(worker) AndAlso worker.CancellationPending Then
                        If Not Globals.commandLineTranslation Then
                            RaiseEvent FileStarted(index, TranslationStatus.Aborted, Globals.Status.Aborted)
                        End If
                    Else

                        If Globals.commandLineTranslation Then

                        Else
                            ' The GUI row shows RetryPending with a status derived from the
                            ' exception before the file is queued again.
                            RaiseEvent FileStarted(index, TranslationStatus.RetryPending, Globals.GetStatusByException(ex))
                        End If

                        ' The file is queued for retry: it is appended to filesList with
                        ' RetryPending and counted in _pendingFileCount. Command-line mode raises
                        ' no event here but still queues the file.
                        _pendingFileCount =
                        _pendingFileCount + 1
                        sourceFile.Status =
                        TranslationStatus.RetryPending
                        filesList.Add(sourceFile)
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' loads the file or the url into an html document, collects its links and the strings to translate.
        ''' </summary>
        ''' <param name="strFileName">path of the source file or url to translate.</param>
        Private Function ParseDocument(ByVal strFileName As String, Optional ByVal worker As BackgroundWorker = Nothing) As ParserOutput
            ' The ParserOutput is filled at the end with the intermediate text, the chunked
            ' strings, the raw strings and the translation-memory entries.
            Dim result As ParserOutput = New ParserOutput()
            Dim stringsToTranslate As ArrayList
            ' HtmlNode.ElementsFlags is a static HtmlAgilityPack table, so removing entries
            ' changes parsing for every later document in the process. Removing form (ASPX files
            ' only), noscript and iframe makes their content parse as child nodes that WriteNode
            ' can visit.
            If Not _translationType = TranslationType.Url And
               _fileExtension = Globals.FileExtensions.Aspx Then
                HtmlNode.ElementsFlags.Remove(STConstants.Constants.HTML_TAG_FORM)
            End If
            HtmlNode.ElementsFlags.Remove(STConstants.Constants.HTML_TAG_NOSCRIPT)
            HtmlNode.ElementsFlags.Remove(STConstants.Constants.HTML_TAG_IFRAME)
            Dim hd As HtmlAgilityPack.HtmlDocument = New HtmlAgilityPack.HtmlDocument()

            ' With OptionReadEncoding the loader also honours an encoding declared inside the
            ' document, and the True argument to Load adds byte-order-mark detection.
            hd.OptionReadEncoding = True

            If _translationType <> TranslationType.Url Then

                If _fileExtension = Globals.FileExtensions.Php OrElse _fileExtension = Globals.FileExtensions.Php3 OrElse _fileExtension = Globals.FileExtensions.Phtml OrElse _fileExtension = Globals.FileExtensions.Ascx _
                OrElse _fileExtension = Globals.FileExtensions.Asp OrElse _fileExtension = Globals.FileExtensions.Aspx Then
                    Dim fileName As String
                    ' ASP-family files go through PreprocessAspFile and PHP-family files through
                    ' PreprocessPhpFile. The returned path is loaded and then deleted.
                    If _fileExtension = Globals.FileExtensions.Ascx OrElse _fileExtension = Globals.FileExtensions.Asp OrElse _fileExtension = Globals.FileExtensions.Aspx Then

                        ' ASP-family files go to PreprocessAspFile and PHP-family files to
                        ' PreprocessPhpFile; both return a temporary copy with script replaced by
                        ' tokens.
                        fileName = Me.PreprocessAspFile(strFileName)
                    Else
                        fileName = Me.PreprocessPhpFile(strFileName)
                    End If

                    hd.Load(fileName, True)

                    ' On the first CharsetMismatch error the file is reloaded with the
                    ' single-argument Load overload. The loop exits at once because the reload
                    ' replaces the ParseErrors list being iterated.
                    For i As Integer = 0 To hd.ParseErrors.Count - 1

                        If hd.ParseErrors(i).Code = HtmlParseErrorCode.CharsetMismatch Then
                            Globals.WriteLog("Tag" & " " &
                                     hd.ParseErrors(i).Reason & " " & "not closed")
                            hd.Load(fileName)
                            Exit For
                        End If
                    Next
                    ' The temporary copy is no longer needed once HtmlAgilityPack holds the parsed
                    ' document in memory; the source file itself is not touched.
                    File.Delete(fileName)
                Else
                    hd.Load(strFileName, True)

                    For i As Integer = 0 To hd.ParseErrors.Count - 1

                        If hd.ParseErrors(i).Code = HtmlParseErrorCode.CharsetMismatch Then
                            Globals.WriteLog("Tag" & " " &
                                     hd.ParseErrors(i).Reason & " " & "not closed")
                            hd.Load(strFileName)
                            Exit For
                        End If
                    Next
                End If

                ' For files only the references are kept; absolute links are rewritten only in the
                ' URL branch.
                Dim objGetLinks As GetLinks = New GetLinks(hd)
                _references = objGetLinks.References

            Else

                ' HtmlWeb downloads the page. ResponseUri is the address actually answered, after
                ' any redirects, so relative links are resolved against it.
                Dim hw As HtmlWeb = New HtmlWeb()
                hd = hw.Load(strFileName)
                Dim objparseLinks As GetLinks = New GetLinks(hd)
                _absoluteUrls = objparseLinks.Links
                _references = objparseLinks.References
                Dim pg As System.Uri = hw.ResponseUri
                Globals.TranslatedUrl = pg.ToString
                ' Each iteration adds exactly one entry to _absoluteUrlReplacements, so
                ' replacement k always corresponds to _absoluteUrls(k).
                For k As Integer = 0 To _absoluteUrls.Count - 1
                    Dim link As String

                    If Not _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.HTTP_AND_DOT_SLASH) _
               AndAlso Not _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.REPLACING_TEXT) _
               AndAlso Not _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.CGI_BIN) _
               AndAlso Not _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.POUND) Then

                        If Not _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.SLASH) Then
                            ' A link without a leading SLASH is resolved against the page's
                            ' directory: the absolute URI is cut just after its last SLASH and the
                            ' link is appended.
                            link = pg.AbsoluteUri.Substring(0, pg.AbsoluteUri.LastIndexOf(STConstants.Constants.SLASH) + 1) &
                                   _absoluteUrls(k).ToString()
                            _absoluteUrlReplacements.Add(link)
                        ElseIf _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.SLASH_AND_SLASH) Then
                            _absoluteUrlReplacements.Add(
                                String.Format(STConstants.Constants.STRING_FORMAT_3, Globals.href,
                                              _absoluteUrls(k).ToString()))
                        Else

                            ' Authority includes a non-default port and Host does not. A page
                            ' served on port 8080 keeps ":8080" in rebuilt root-relative links,
                            ' while port 80 gives just the host.
                            If Not pg.Port = 80 Then
                                link = pg.Scheme & Uri.SchemeDelimiter & pg.Authority & _absoluteUrls(k).ToString()
                            Else
                                link = pg.Scheme & Uri.SchemeDelimiter & pg.Host & _absoluteUrls(k).ToString()
                            End If

                            _absoluteUrlReplacements.Add(link)
                        End If

                    Else
                        ' Fragment links starting with POUND are prefixed with _outputPath; the
                        ' other excluded prefixes are kept unchanged.
                        If _absoluteUrls(k).ToString().StartsWith(STConstants.Constants.POUND) Then
                            link = _outputPath & _absoluteUrls(k).ToString()
                            _absoluteUrlReplacements.Add(link)
                        Else

                            _absoluteUrlReplacements.Add(_absoluteUrls(k).ToString())
                        End If
                    End If
                Next
                ' Same resolution as above, with a different exclusion list (MAILTO, JAVA_SCRIPT,
                ' POUND, HTTP, CGI_BIN); one entry per reference keeps _relativeUrlReplacements
                ' aligned with _references.
                For k As Integer = 0 To _references.Count - 1
                    Dim link As String

                    If Not _references(k).ToString().StartsWith(STConstants.Constants.MAILTO) _
               AndAlso Not _references(k).ToString().StartsWith(STConstants.Constants.JAVA_SCRIPT) _
               AndAlso Not _references(k).ToString().StartsWith(STConstants.Constants.POUND) _
               AndAlso Not _references(k).ToString().StartsWith(STConstants.Constants.HTTP) _
               AndAlso Not _references(k).ToString().StartsWith(STConstants.Constants.CGI_BIN) Then
                        If Not _references(k).ToString().StartsWith(STConstants.Constants.SLASH) Then
                            link = pg.AbsoluteUri.Substring(0, pg.AbsoluteUri.LastIndexOf(STConstants.Constants.SLASH) + 1) &
                                   _references(k).ToString()
                            _relativeUrlReplacements.Add(link)
                        ElseIf _references(k).ToString().StartsWith(STConstants.Constants.SLASH_AND_SLASH) Then
                            _relativeUrlReplacements.Add(
                                String.Format(STConstants.Constants.STRING_FORMAT_3, Globals.href,
                                              _references(k).ToString()))
                        Else
                            If Not pg.Port = 80 Then
                                link = pg.Scheme & Uri.SchemeDelimiter & pg.Authority & _references(k).ToString()
                            Else
                                link = pg.Scheme & Uri.SchemeDelimiter & pg.Host & _references(k).ToString()
                            End If

                            _relativeUrlReplacements.Add(link)
                        End If


                    Else
                        If _references(k).ToString().StartsWith(STConstants.Constants.POUND) Then
                            link = _outputPath & _references(k).ToString()
                            _relativeUrlReplacements.Add(link)
                        Else

                            _relativeUrlReplacements.Add(_references(k).ToString())
                        End If
                    End If
                Next


            End If

            ' The declared encoding is read but then overwritten, so DocumentEncoding is always
            ' UTF-8 whatever the document declares.
            Dim enc As System.Text.Encoding = hd.DeclaredEncoding
            If IsNothing(enc) Then
                enc = System.Text.Encoding.Unicode
            End If
            enc = System.Text.Encoding.UTF8
            result.DocumentEncoding = enc

            stringsToTranslate = New ArrayList()
            Dim number As Integer = 0
            Dim documentPart As StringWriter
            Dim index As Integer
            ' listTus collects the translation-memory entries that WriteNode finds, and it becomes
            ' StringsToBeUpdated.
            Dim listTus As List(Of TranslationMemoryInfo) = New List(Of TranslationMemoryInfo)()
            documentPart = New StringWriter()

            If Not _translationType = TranslationType.Url Then
                ' Protected terms are ordered with SortTokens before any node is written; URL
                ' translations leave the array in its current order.
                Array.Sort(ProtectedTerms, New UtilityClasses.SortTokens())


            End If
            ' Only top-level nodes are visited here. WriteNode receives the shared writer, string
            ' list, counters and entry list, so output text and collected strings build up across
            ' calls.
            For Each node As HtmlNode In hd.DocumentNode.ChildNodes

                WriteNode(node, documentPart, stringsToTranslate, number, listTus, index,
                                          worker)
            Next

            documentPart.Flush()
            Dim outputString As String = documentPart.ToString()

            ' The entity and padding replacements, and the reset of _currentToken, happen only
            ' when the output contains the FONT constant.
            If outputString.Contains(STConstants.Constants.FONT) Then
                outputString =
                outputString.Replace(STConstants.Constants.HTML_NBSP, STConstants.Constants.SPACE)
                outputString = outputString.Replace(STConstants.Constants.HTML_APOS_VALUE, STConstants.Constants.HTML_APOS_RESTORE_VALUE)
                outputString =
                    outputString.Replace(STConstants.Constants.STR_FINL_MEMB_PADD, STConstants.Constants.HTML_LT_SLASH_P_GT)
                ' The current token is removed from _tagList and cleared, so the next document
                ' does not start with a leftover token.
                Me._tagList.Remove(Me._currentToken)
                Me._currentToken = Nothing
            End If

            result.IntermediateFile = outputString
            ' The same stringsToTranslate list is stored both as chunks built by BuildChunks and
            ' as the flat list.
            result.SetStringUnits(BuildChunks(stringsToTranslate))
            result.SetStringsToTranslate(stringsToTranslate)
            result.StringsToBeUpdated = listTus
            Return result
        End Function


        ''' <summary>
        ''' reads the php file, replaces its script blocks with tokens and writes the result to a temporary file.
        ''' </summary>
        ''' <param name="strFileName">path of the source file.</param>
        ''' <returns>path of the temporary file.</returns>
        Private Function PreprocessPhpFile(ByVal strFileName As String) As String
            Dim strContents As String
            ' The True argument lets StreamReader pick the encoding from a byte order mark, if
            ' there is one.
            Using sr As StreamReader = New StreamReader(strFileName, True)
                strContents = sr.ReadToEnd()
            End Using
            ' An empty file skips token replacement and is written back empty.
            If Not strContents = "" Then
                strContents = FindPhp(strContents)
            End If
            ' GetTempFileName creates a unique empty file. StreamWriter overwrites it using its
            ' default UTF-8 encoding, and ParseDocument deletes it after loading.
            Dim temp As String = System.IO.Path.GetTempFileName()
            Using wfl As StreamWriter = New StreamWriter(temp)
                wfl.Write(strContents)
            End Using
            Return temp
        End Function

        ''' <summary>
        ''' processes php file.
        ''' </summary>
        ''' <param name="strDoc">string containing the entire text of a php source file.
        ''' </param>
        ''' <returns>the text with every php script block replaced by a token, so that no part of the code is translated.
        ''' </returns>
        ''' <remarks>the method calls itself until no script block is left.</remarks>
        Private Function FindPhp(ByRef strDoc As String) As String


            ' cntSub stays empty when no script block is found, which makes the method return its
            ' input unchanged and ends the recursion.
            Dim cntSub As String = String.Empty

            Dim output As String = strDoc
            ' start and end are the first QUESTION_MARK and the first GREATER_THAN in the whole
            ' text; both must exist for the narrowing loop to run.
            Dim start As Integer = output.IndexOf(STConstants.Constants.QUESTION_MARK)
            Dim [end] As Integer = output.IndexOf(STConstants.Constants.GREATER_THAN)

            ' The loop cuts output to begin at the opening marker, then looks for another
            ' QUESTION_MARK from offset 2 up to the first GREATER_THAN. Example: start 10, end 30
            ' gives a 20-character cut with end at 20, and positions 2 to 19 are searched; a hit
            ' at 5 cuts again. It stops at the last opener before the first closer.
            Do While start > -1 And [end] > -1
                output = output.Substring(start)
                [end] = output.IndexOf(STConstants.Constants.GREATER_THAN)
                start = output.IndexOf(STConstants.Constants.QUESTION_MARK, 2, [end] - 2)
            Loop

            If [end] <> -1 Then
                ' The block is taken from the opener through end + 2 characters; in the example
                ' above, with end 20, that is the first 22 characters of output.
                cntSub = output.Substring(0, [end] + 2)
            End If

            ' An opener with no GREATER_THAN anywhere makes the block run from the opener to the
            ' end of the text.
            If start <> -1 And [end] = -1 Then
                cntSub = output.Substring(start)
            End If
            ' A block that is empty or only whitespace counts as nothing found, so the text is
            ' returned as it is.
            If String.IsNullOrEmpty(cntSub.Trim()) Then
                Return strDoc
            Else

                Dim lngIndex As Integer
                Dim myPhpIndex As Integer
                ' Identical blocks share one entry in PlaceholderValues, so repeated script reuses
                ' the same token number; a new block takes the index returned by Add.
                If Not PlaceholderValues.Contains(cntSub) Then
                    myPhpIndex = PlaceholderValues.Add(cntSub)
                Else
                    myPhpIndex = PlaceholderValues.IndexOf(cntSub)
                End If

                ' Only the first occurrence of the block in strDoc is replaced, by
                ' TEMP_TOKEN_SIGN, the placeholder index and STAR_SIGN_PLUS_CURLY; for index 3 the
                ' number in the token is 3.
                lngIndex = strDoc.IndexOf(cntSub)
                strDoc = strDoc.Remove(lngIndex, cntSub.Length)
                strDoc = strDoc.Insert(lngIndex,
                                       STConstants.Constants.TEMP_TOKEN_SIGN & CStr(myPhpIndex) &
                                       STConstants.Constants.STAR_SIGN_PLUS_CURLY)

                output = strDoc
                ' strDoc is ByRef, so each recursive call's replacement reaches this caller's
                ' strDoc and the return value can be ignored. Each level removes one block, so the
                ' recursion depth equals the number of blocks, and the final strDoc holds every
                ' token.
                FindPhp(strDoc)
                Return strDoc
            End If
        End Function


#End Region

    End Class
End Namespace
