' Decides for each HTML-like file or web page whether it needs translating, translates it through
' a web service, and reports the outcome by events or on the console. TranslateWithRetry is the
' per-file entry point: it calls DetectTranslationOutcome to classify the file from its detected
' language and the licence state, copies files that need no work, and otherwise hands the file to
' TranslateFile (or TranslateOneFile in CHM runs). TranslateFile parses the document into marked
' units, sends chunks of them through CallTranslate, splits and rejoins the results by marker, and
' writes the output. The fields _passCount, _registeredLanguageName, _sourceLanguage,
' _targetLanguage and _translationType are shared across these calls, and Globals flags such as
' ChmTranslation and commandLineTranslation decide which events fire. SplitIntoBatches groups
' units for unregistered URL translation around a 200-word mark.
Imports Core.Net20
Imports ErrorReporter
Imports GoogleTranslateAPI.Net20
Imports STLicensor
Imports System.IO
Imports System.Xml
Imports System.Web
Imports HtmlAgilityPack
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports AppResources


Namespace HtmlTranslation
Partial Friend Class FileTranslator

#Region " Variables "

#End Region

#Region " Events "

#End Region

#Region " Language Identificaition "

    ''' <summary>
    ''' This function determines the language of a given file and decides
    ''' how the file has to be handled
    ''' </summary>
    ''' <param name="filename">File name, The file can be of Xml or Html Format</param>
    ''' <returns>The Option which tells if the file is not in a supported language, the 
    ''' file is already in the target language, has no text or is translateable</returns>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function DetectTranslationOutcome(ByVal filename As String, ByVal failedAttempts As Integer) As FileResult
        ' The page text is extracted before the branch below, although only the detection path
        ' reads it.
        Dim strFileContent As String = ExtractHtmlText(filename, _fileExtension)
        Dim blnConfirmation As Boolean
        ' Starting value only: each branch below replaces it, and the registered-version check at
        ' the end can turn any outcome that reaches it back into UserCancelled.
        DetectTranslationOutcome = FileResult.UserCancelled

        ' The match is on the whole path, so a folder name containing "cshtml" also takes this
        ' branch when the page names its language; other pages are detected from their text.
        If filename.Contains("cshtml") AndAlso File.ReadAllText(filename).Contains("GlobalLanguage") Then
            Dim projectFileContent As String = File.ReadAllText(filename)
            ' The name holds a character offset, not a line number, and IndexOf finds only the
            ' first occurrence in the file.
            Dim lineNumber As Integer = projectFileContent.IndexOf("GlobalLanguage")
            ' Takes the two characters that begin 17 characters after the start of the 14-letter
            ' name, three past its end; if the match lies within 18 characters of the end of the
            ' file, Substring throws ArgumentOutOfRangeException.
            Dim lineText As String = projectFileContent.Substring(lineNumber + 17, 2)
            ' The two-letter code is turned into a language name so it can be compared with the
            ' Name of the source and target languages below.
            _registeredLanguageName = Languages.Language.GetLanguageNameFromCode(lineText)
        Else
            ' The trimmed text is passed to detection, whose result is either a language name or
            ' the "no_content" value tested below.
            _registeredLanguageName = DetectLanguage(strFileContent.Trim, False, False)
        End If
        ' A detected "zh" or "az", in any case and with surrounding spaces ignored, is reported as
        ' unidentified, and the method returns before the licence check.
        If (String.Compare(_registeredLanguageName.Trim, "zh", True) = 0) Or (String.Compare(_registeredLanguageName.Trim, "az", True) = 0) Then
            RaiseEvent WorkCancelled(Strings2.Message125())
            Return FileResult.LanguageUnidentidied
        End If

        ' With no text the result is NoText; the empty WorkCancelled message is only sent outside
        ' CHM runs.
        If _registeredLanguageName = "no_content" Then
            DetectTranslationOutcome = FileResult.NoText
            If Globals.ChmTranslation = False Then
                RaiseEvent WorkCancelled(String.Empty)
            End If
        Else
            ' A page already in the target language needs no translation; the caller copies it and
            ' reports its status.
            If String.Compare(_targetLanguage.Name, _registeredLanguageName, True) = 0 Then
                DetectTranslationOutcome = FileResult.LanguageConfirmation
                RaiseEvent FileSaved(_registeredLanguageName)
                RaiseEvent WorkCancelled(_registeredLanguageName)
            ElseIf String.Compare(_sourceLanguage.Name, _registeredLanguageName, True) = 0 Then
                DetectTranslationOutcome = FileResult.SLanguage
                RaiseEvent WorkCancelled(_registeredLanguageName)
            Else
                RaiseEvent FileSaved(_registeredLanguageName)
                RaiseEvent WorkCancelled(_registeredLanguageName)
                ' Here the detected language differs from both source and target, so the file is
                ' returned as Failure, which the caller copies unchanged and reports as
                ' unsupported.
                If String.Compare(_sourceLanguage.Name, _registeredLanguageName, True) <> 0 Then
                    Return FileResult.Failure
                End If
                DetectTranslationOutcome = FileResult.SLanguage
            End If
        End If
        ' Only NoText, LanguageConfirmation and SLanguage reach this step. blnConfirmation starts
        ' False and is set True here only in CHM runs. If it is still False after the events
        ' below, even a NoText or SLanguage outcome becomes UserCancelled, and the caller then
        ' throws a cancel for the file.
        If Globals.IsRegisteredVersion() Then
            If DetectTranslationOutcome = FileResult.LanguageConfirmation Then
                ' For a file already in the target language the target is passed as both
                ' languages.
                RaiseEvent TranslationCompleted(_targetLanguage, _targetLanguage, filename, blnConfirmation)
            ElseIf Globals.ChmTranslation Then
                blnConfirmation = True
            Else
                RaiseEvent TranslationCompleted(_sourceLanguage, _targetLanguage, filename, blnConfirmation)
            End If
            If Not blnConfirmation Then
                DetectTranslationOutcome = FileResult.UserCancelled
            End If
        End If
        Globals.WriteLog("CheckLanguage Returning " & DetectTranslationOutcome.ToString)
        Return DetectTranslationOutcome
    End Function

#End Region

#Region " Translate File "

    ''' <summary>
    ''' This function translates a File
    ''' </summary>
    ''' <param name="inputFile">File or Url that we need to translate</param>
    ''' <param name="outputFile">File that receives the translation</param>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub TranslateFile(ByVal inputFile As String, ByVal outputFile As String, Optional ByVal worker As BackgroundWorker = Nothing, Optional ByVal e As DoWorkEventArgs = Nothing)

        ' Cancellation is checked before parsing, after the service calls and before merging, so a
        ' cancel stops the file between these stages rather than within them.
        If Not IsNothing(worker) Then
            If worker.CancellationPending = True Then
                Throw New TranslationCancelled("Translation Cancelled", False)
            End If
        End If
        Dim fi As FileInfo = Nothing
        Dim tc As ParserOutput
        ' URL mode parses the address as given. File mode normalises the path through FileInfo,
        ' whose folder name is later passed to WriteTranslatedFile; fi stays Nothing in URL mode
        ' and is read only in the file branch.
        If Me._translationType = TranslationType.Url Then
            _currentFileName = inputFile
            tc = ParseDocument(inputFile, worker)
        Else
            fi = New FileInfo(inputFile)
            tc = ParseDocument(fi.FullName, worker)
            _currentFileName = fi.FullName
        End If
        ' The limit flag is cleared for each file.
        LimitReached = False
        Dim StringUnits As ArrayList
        Dim ArrUnitstemp As ArrayList
        Dim ArrUnits As ArrayList
        ' This list is created empty and handed to WriteTranslatedFile; nothing in this method
        ' adds to it.
        Dim listTranslationNetworkMapping As New List(Of TranslationMemoryInfo)
        Dim TranslatedUnits As ArrayList = Nothing
        Dim TranslateUnitsCommandResult As ArrayList = Nothing

        ' URL translation in an unregistered version, or for a language pair the licence does not
        ' cover, goes through SplitIntoBatches. Both Globals calls are always evaluated, since And
        ' and Or do not short-circuit.
        If Me._translationType = TranslationType.Url And (Globals.IsRegisteredVersion() = False Or Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) = False) Then
            Dim ArrUnitsArray() As ArrayList = SplitIntoBatches(tc.GetStringUnits)
            ' Both batches are chunked and sent, the first before the second, and their results
            ' are appended in that order, so units stay in document order.
            For index As Integer = 0 To ArrUnitsArray.Length - 1
                StringUnits = SplitIntoChunks(ArrUnitsArray(index))
                TranslateUnitsCommandResult = CallTranslate(StringUnits, _sourceLanguage, _targetLanguage, worker)
                If IsNothing(TranslatedUnits) Then
                    TranslatedUnits = New ArrayList
                End If
                TranslatedUnits.AddRange(TranslateUnitsCommandResult)
            Next
        Else
            ' Otherwise all units are chunked and translated in one pass.
            StringUnits = SplitIntoChunks(tc.GetStringUnits)
            TranslatedUnits = CallTranslate(StringUnits, _sourceLanguage, _targetLanguage, worker)
        End If
        If Not IsNothing(worker) Then
            If worker.CancellationPending = True Then
                Throw New TranslationCancelled("Translation Cancelled", False)
            End If
        End If
        ArrUnitstemp = New ArrayList
        ' Each translated chunk is split back into its marked pieces, in order, ready to be
        ' rejoined by marker index.
        For index As Integer = 0 To TranslatedUnits.Count - 1
            ArrUnitstemp.AddRange(SplitByMarkers(TranslatedUnits(index).ToString))
        Next

        If Not IsNothing(worker) Then
            If worker.CancellationPending = True Then
                Throw New TranslationCancelled("Translation Cancelled", False)
            End If
        End If
        ' Pieces are merged by their marker index into whole units, in the same way CallTranslate
        ' builds the pairs it stores in memory.
        ArrUnits = MergeSegmentsByIndex(ArrUnitstemp)
        If Me._translationType = TranslationType.Url Then
            ' URL output is written with "CHM" in place of a folder name, and UrlTranslated then
            ' reports the output file together with Globals.TranslatedUrl.
            WriteTranslatedFile(ArrUnits, "CHM", tc.IntermediateFile, outputFile, tc.DocumentEncoding, listTranslationNetworkMapping, worker)
            RaiseEvent UrlTranslated(outputFile, Globals.TranslatedUrl)
        Else
            ' File output passes the name of the input's own folder.
            WriteTranslatedFile(ArrUnits, fi.Directory.Name, tc.IntermediateFile, outputFile, tc.DocumentEncoding, listTranslationNetworkMapping, worker)
        End If

    End Sub

    ''' <summary>
    ''' Sends each chunk of marked units to the translation web service and returns the
    ''' translated chunks in the same order, markers included. The chunks and their translations
    ''' are split and merged by their markers into whole units, and these new pairs are saved in
    ''' the translation memory.
    ''' </summary>
    ''' <param name="units">Chunks of marked units, as SplitIntoChunks makes them</param>
    ''' <returns>The translated chunks, one for each chunk in units</returns>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function CallTranslate(ByVal units As ArrayList, ByVal sourceLanguage As Languages.LanguageInfo, ByVal targetLanguage As Languages.LanguageInfo, ByVal worker As BackgroundWorker) As ArrayList
        ' A single translator and one decrypted service key serve every chunk in this call.
        Dim translator As WebReference.Translator = WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
        Dim serviceKey As String = StringEncryption.Decrypt("9bLHHm5qNCBl8BIjxZ9U+A==")
        Dim translatedUnits As New ArrayList
        Dim originalParts As New ArrayList
        Dim translatedParts As New ArrayList
        ' One request is made per chunk, in order. Cancellation is checked before each request, so
        ' a cancel takes effect between requests; the exception leaves before the memory is saved,
        ' and no pairs from this call are stored.
        For Each unit As String In units
            If Not IsNothing(worker) AndAlso worker.CancellationPending Then
                Throw New TranslationCancelled("Translation Cancelled", False)
            End If
            ' Each chunk is sent whole, markers included, and the reply is expected to keep the
            ' same markers so the pieces line up.
            Dim translatedUnit As String = translator.Translate(unit, sourceLanguage.Id, targetLanguage.Id, serviceKey)
            translatedUnits.Add(translatedUnit)
            ' Both sides are split by marker so that original and translated pieces share the same
            ' indices before merging.
            originalParts.AddRange(SplitByMarkers(unit))
            translatedParts.AddRange(SplitByMarkers(translatedUnit))
        Next
        ' Translation memory is written once, after every chunk has succeeded. With no units,
        ' empty merged lists are passed and an empty list is returned.
        AddTranslationUnits(sourceLanguage.Id, targetLanguage.Id, MergeSegmentsByIndex(originalParts), MergeSegmentsByIndex(translatedParts))
        Return translatedUnits
    End Function

#End Region

#Region " Batching Functions "

    ''' <summary>
    ''' This Function takes input as an arraylist having string units and divides them into two parts
    ''' where the first part holds less than 200 words so that it can be translated for the
    ''' unregistered versions, and the second part holds the rest
    ''' </summary>
    ''' <param name="StringUnits">ArrayList of string units</param>
    ''' <returns>Array of two ArrayLists</returns>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function SplitIntoBatches(ByVal StringUnits As ArrayList) As ArrayList()
        ' Each unit is counted from the text after its first "]" up to its first "#". A unit
        ' without "]" keeps its whole text, because IndexOf returns -1 and Remove(0, 0) removes
        ' nothing; a unit without "#" makes Substring throw ArgumentOutOfRangeException.
        Dim prunedText As String
        Dim WordCount As Integer
        Dim WordCountStr As String
        Dim ResultArrays(1) As ArrayList
        Dim WordsAdded As Integer = 0
        ResultArrays(0) = New ArrayList
        ResultArrays(1) = New ArrayList
        For index As Integer = 0 To StringUnits.Count - 1
            prunedText = StringUnits(index).ToString()
            prunedText = prunedText.Remove(0, prunedText.IndexOf("]") + 1)
            WordCountStr = prunedText.Substring(0, prunedText.IndexOf("#"))
            ' Line feeds are removed before the words are counted.
            WordCount = Globals.WordCountForLimitation(WordCountStr.Replace(vbLf, String.Empty))
            ' The running total grows in both branches, so once a unit lifts it to 200 or more,
            ' every later unit goes to the second list, however short. For counts 150, 60 and 10,
            ' the first unit goes to list 0 (150), the second to list 1 (210) and the third to
            ' list 1 (220). Because the test is strict, a total of exactly 200 also goes to list
            ' 1.
            If (WordsAdded + WordCount) < 200 Then
                ResultArrays(0).Add(StringUnits(index))
                WordsAdded = WordsAdded + WordCount
            Else
                WordsAdded = WordsAdded + WordCount
                ResultArrays(1).Add(StringUnits(index))
            End If
        Next
        Return ResultArrays
    End Function

#End Region

#Region " Translate With Retry "

    ''' <summary>
    ''' This function translates a single file, reports its status
    ''' and tries once more if the translation fails
    ''' </summary>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Sub TranslateWithRetry(ByVal index As Integer, ByVal inputFile As String, ByVal outputFile As String, Optional ByVal worker As BackgroundWorker = Nothing, Optional ByVal DoWorkEventArgs As DoWorkEventArgs = Nothing)

        Try
            ' Every attempt for a file, including a retry, passes through here and logs again.
            Globals.WriteLog("BrowseDirectory Started")
            Globals.WriteLog("_inputFile - " & inputFile)
            If Not IsNothing(worker) Then
                If worker.CancellationPending = True Then
                    Throw New TranslationCancelled("Translation Cancelled", False)
                End If
            End If
            ' The per-file word counter is reset for each file, except in CHM runs, where it
            ' builds up across files.
            If Globals.ChmTranslation = False Then
                Globals.WordsAddedForTranslation = 0
            End If
            ' In folder runs the status row and the progress message are shown only outside
            ' command-line and CHM runs; URL runs always log their own message.
            If Me._translationType = TranslationType.FilesAndFolder Then
                If Globals.commandLineTranslation = False And Globals.ChmTranslation = False Then
                    RaiseEvent FileStarted(index, TranslationStatus.Translating, Globals.Status.Pending)
                    RaiseEvent LogMessage(String.Format(rmCommonStrings.msg_Translating_X_on_Y_File_Z_Of_Total_A_PleaseWait_B_C, Strings2.Message259(), inputFile, Strings2.Message254(), Strings2.Message250(), _passCount, Strings2.Message257(), 2))
                End If
            ElseIf _translationType = TranslationType.Url Then
                RaiseEvent LogMessage(String.Format(rmCommonStrings.msg_SpiderTranslating_X_From_Y_Into_Z_PleaseWait_A_B_C, Strings2.Message259(), inputFile, Strings2.Message250(), _passCount, Strings2.Message257(), 2))
            End If


            ' Detection runs again on each attempt, so its events and any confirmation step repeat
            ' on a retry.
            Dim Parsedresult As FileResult = DetectTranslationOutcome(inputFile, index)

            ' For an unsupported language the original is copied to the output, overwriting any
            ' file already there, before the status is reported.
            If Parsedresult = FileResult.Failure Then
                File.Copy(inputFile, outputFile, True)
                If Globals.commandLineTranslation = True Then
                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.Failed)
                Else
                    If Globals.ChmTranslation = False Then
                        RaiseEvent FileStarted(index, TranslationStatus.LanguageNotSupported, Globals.Status.LanguageNotSupported)
                    Else
                        File.Copy(inputFile, outputFile, True)
                    End If
                End If

                Exit Sub
            End If

            ' The cancel is thrown with True as its second argument. The general handler below
            ' reads TranslationCancelledDueToRegistration and, in folder runs, reports Pending
            ' rather than Aborted when that property is set.
            If Parsedresult = FileResult.UserCancelled Then
                Throw New TranslationCancelled("Translation Cancelled", True)
            ElseIf Parsedresult = FileResult.NoText Then

                File.Copy(inputFile, outputFile, True)
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.NoTextToTranslate)
                Else
                    If Globals.ChmTranslation = False Then
                        RaiseEvent FileStarted(index, TranslationStatus.NoTextToTranslate, Globals.Status.NoTextToTranslate)
                    End If
                End If
                Exit Sub
            ElseIf Parsedresult = FileResult.LanguageUnidentidied Then
                ' Unlike the NoText case, the unknown-language status is raised in CHM runs as
                ' well.
                File.Copy(inputFile, outputFile, True)
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.LanguageUnknown)
                Else
                    RaiseEvent FileStarted(index, TranslationStatus.LanguageUnknown, Globals.Status.LanguageUnknown)
                End If
                Exit Sub
            ElseIf Parsedresult = FileResult.LanguageConfirmation Then
                Dim confirmedFile As FileToTranslate
                confirmedFile.OriginalFileName = inputFile
                confirmedFile.TranslatedFileName = outputFile
                CopyOriginalFile(confirmedFile)
                If Globals.ChmTranslation = False Then
                    If Globals.IsRegisteredVersion() = True Then
                        If Globals.CanTranslateForLanguages(_targetLanguage, _targetLanguage) = False Then
                            If String.Compare(_targetLanguage.Name, _registeredLanguageName, True) = 0 And (_targetLanguage.IsPurchased = True And _targetLanguage.IsExpired = False) Then
                                'Language already Detected and LanguageConfirmation set so we can translate 
                                If Globals.commandLineTranslation = True Then
                                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                                End If
                            Else
                                'Language already Detected and LanguageConfirmation set so we can translate fit for trial
                                If Globals.commandLineTranslation = True Then
                                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                End If
                            End If
                        Else
                            If Globals.commandLineTranslation = True Then
                                Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                            End If
                        End If
                    Else
                        ' In an unregistered version each such file counts as one trial page.
                        Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1
                        If Globals.commandLineTranslation = True Then
                            Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                        End If
                    End If
                End If
                Exit Sub
            End If
            ' Only the SLanguage outcome gets this far. CHM files carry their index into
            ' TranslateOneFile, and all others go through TranslateFile.
            If Globals.ChmTranslation Then
                Dim chmFile As FileToTranslate
                chmFile.OriginalFileName = inputFile
                chmFile.TranslatedFileName = outputFile
                chmFile.index = index
                TranslateOneFile(chmFile, worker, DoWorkEventArgs)
            Else
                TranslateFile(inputFile, outputFile, worker, DoWorkEventArgs)
            End If
            ' The status ladder matches the one for confirmed files, but here the licence is
            ' checked for the source-to-target pair.
            If Me._translationType = TranslationType.FilesAndFolder Then
                If Globals.ChmTranslation = False Then
                    If Globals.IsRegisteredVersion() = True Then
                        If Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) = False Then
                            If String.Compare(_targetLanguage.Name, _registeredLanguageName, True) = 0 And (_targetLanguage.IsPurchased = True And _targetLanguage.IsExpired = False) Then
                                'Language already Detected and LanguageConfirmation set so we can translate
                                If Globals.commandLineTranslation = True Then
                                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                                End If
                            Else
                                'Language already Detected and LanguageConfirmation set so we can translate
                                If Globals.commandLineTranslation = True Then
                                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                End If
                            End If
                        Else
                            If Globals.commandLineTranslation = True Then
                                Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.Completed, Globals.Status.Completed)
                            End If
                        End If
                    Else
                        Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1
                        If Globals.commandLineTranslation = True Then
                            Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.TranslatedSuccessfully)
                        Else
                            RaiseEvent FileStarted(index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                        End If
                    End If
                End If
            ElseIf _translationType = TranslationType.Url Then
                ' A translated URL is recorded through an event, a stored mapping and a history
                ' record, and the history count goes up by one.
                RaiseEvent MappingSaved(outputFile, inputFile, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddMapping(inputFile, outputFile, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddHistoryRecordInDB(inputFile, _sourceLanguage.Id, _targetLanguage.Id)
                Globals.URLHistoryRecordCount = Globals.URLHistoryRecordCount + 1
            End If
            _passCount = 1
        Catch ex As InvalidOperationException When ex.Message.Contains("Stream was not readable")
            If Me._translationType = TranslationType.FilesAndFolder Then
                If Globals.ChmTranslation = True Then
                    ' In CHM runs an unreadable file is counted as unsupported and copied
                    ' unchanged, so the output set stays complete.
                    Globals.UnSupportedFilesForCHMCount = Globals.UnSupportedFilesForCHMCount + 1
                    Dim unreadableFile As FileToTranslate
                    unreadableFile.OriginalFileName = inputFile
                    unreadableFile.TranslatedFileName = outputFile
                    CopyOriginalFile(unreadableFile)
                Else
                    If Globals.commandLineTranslation = True Then
                        Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.FileNotReadable)
                    End If
                End If

            ElseIf Me._translationType = TranslationType.Url Then
                Globals.objDelegateProcessException(ex)
            End If
        Catch ex As ArgumentException When ex.Message.Contains("Code page")
            If Globals.ChmTranslation = True Then
                Globals.UnSupportedFilesForCHMCount = Globals.UnSupportedFilesForCHMCount + 1
                Dim unsupportedFile As FileToTranslate
                unsupportedFile.OriginalFileName = inputFile
                unsupportedFile.TranslatedFileName = outputFile
                CopyOriginalFile(unsupportedFile)
            Else
                If Globals.commandLineTranslation = True Then
                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.UnSupportedEncoding)
                End If
            End If

        Catch ex As Exception
            Globals.WriteLog("Exception: BrowseDirectory" & ex.ToString)
            ' A cancel stops the background worker, so the remaining files are not processed; a
            ' status is raised only in folder runs.
            If TypeOf ex Is TranslationCancelled Then
                If Not IsNothing(worker) Then
                    worker.CancelAsync()
                End If
                If Me._translationType = TranslationType.FilesAndFolder Then
                    If DirectCast(ex, TranslationCancelled).TranslationCancelledDueToRegistration = True Then
                        RaiseEvent FileStarted(index, TranslationStatus.Pending, Globals.Status.Pending)
                    Else
                        RaiseEvent FileStarted(index, TranslationStatus.Aborted, Globals.GetStatusByException(ex))
                    End If
                End If
            ElseIf TypeOf ex Is IOException And ex.Message.Contains("Not enough disk space") Then
                If Globals.commandLineTranslation = True Then
                    Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.Status.LowDiskSpace)
                End If
                If Not IsNothing(worker) Then
                    worker.CancelAsync()
                End If
            Else
                ' A general failure reruns the whole method, including language detection and
                ' status events. However an attempt ends, _passCount is set back to 1 (Finally
                ' below), so each later file gets exactly one retry. It is also shown as the attempt
                ' number in the log message, out of 2.
                If (_passCount < 2) Then
                    _passCount = _passCount + 1
                    TranslateWithRetry(index, inputFile, outputFile, worker, DoWorkEventArgs)
                Else
                    ' After the second failure the file is given up: outside CHM runs it is marked
                    ' failed with a status taken from the exception, and in CHM runs it is counted
                    ' and copied unchanged.
                    _passCount = 1
                    If Me._translationType = TranslationType.FilesAndFolder Then
                        If Globals.ChmTranslation = False Then
                            If Globals.commandLineTranslation = True Then
                                Globals.DisplayTranslationStatusOnConsole(inputFile, Globals.ConsoleMessageType.Failed)
                            Else
                                RaiseEvent FileStarted(index, TranslationStatus.Failed, Globals.GetStatusByException(ex))
                            End If
                        Else
                            Globals.FailedFilesForCHMCount = Globals.FailedFilesForCHMCount + 1
                            File.Copy(inputFile, outputFile, True)
                        End If
                    ElseIf Me._translationType = TranslationType.Url Then
                        ' In URL runs the exception is passed to the shared exception delegate
                        ' instead of a status row.
                        Globals.objDelegateProcessException(ex)
                    End If
                End If
            End If
        Finally
            ' Whichever way this attempt ends, the next file starts again at attempt 1.
            _passCount = 1
        End Try
    End Sub

#End Region

#Region " Next Available Path "

    ''' <summary>
    ''' Finds a file name that does not exist yet by putting a number before the extension
    ''' </summary>
    ''' <param name="filename">The file name to start from</param>
    ''' <returns>The first file name that does not exist</returns>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function NextAvailablePath(ByVal filename As String) As String
        ' Inserts ".N" before the last dot in the path and counts N up from 1 until no file of
        ' that name exists: if "page.html" and "page.1.html" both exist, the result is
        ' "page.2.html".
        Dim i As Integer = 1
        Dim bResult As Boolean
        Dim output As String = String.Empty
        While bResult = False
            ' LastIndexOf searches the whole path, so for "docs.v2\readme" the number goes into
            ' the folder part, giving "docs.1.v2\readme". A path with no dot at all makes
            ' Substring throw ArgumentOutOfRangeException.
            Dim strArr() As String = {filename.Substring(0, filename.LastIndexOf(".")), ".", CStr(i), ".", filename.Substring(filename.LastIndexOf(".") + 1)}

            output = String.Concat(strArr)
            ' Only existence is checked; the name is returned without the file being created.
            If System.IO.File.Exists(output) Then
                i = i + 1
            Else
                bResult = True
            End If
        End While
        Return output
    End Function

#End Region

End Class
End Namespace
