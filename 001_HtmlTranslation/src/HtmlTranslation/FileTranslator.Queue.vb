' Runs the queue of files waiting for translation. TranslateFiles walks filesList and handles only
' entries in RetryPending status. For each one it asks DetectTranslationOutcome how the file
' should be handled, then copies the original, translates the file, or records a failure, writing
' the new status back into filesList. Results go out through FileStarted, ProgressChanged and
' LogMessage events, console messages in command-line mode, and BackgroundWorker progress reports,
' and CHM mode suppresses most of them. After each pass HasRetryPending decides whether
' TranslateFiles runs again; _passCount caps this at two passes and is reset to 1 afterwards.
#Region "Imports"
Imports HtmlAgilityPack
Imports System.IO
Imports System.Threading
Imports GoogleTranslateAPI.Net20
Imports System.ComponentModel
#End Region

Namespace HtmlTranslation
Partial Friend Class FileTranslator
    Implements IDisposable

#Region "Variables/Properties"

    ''' <summary>
    ''' The queue that TranslateFiles walks, whose Status values decide which files a pass handles
    ''' and whether another pass runs. Each FileToTranslate read from it is assigned back by index
    ''' after its status changes, so later scans see the new status. A Nothing list makes every
    ''' method here throw NullReferenceException.
    ''' </summary>
    Private filesList As List(Of FileToTranslate)

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns true, if at least one occurance of retry pending files is found,otherwise returns false
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function HasRetryPending() As Boolean
        ' Scans the list in order and stops at the first RetryPending entry. TranslateFiles calls
        ' this after each pass to decide whether to recurse, and an empty list gives False.
        For index As Integer = 0 To Me.filesList.Count - 1

            ' Only the exact RetryPending status counts. Files marked Failed, Completed or
            ' LimitExceed never trigger another pass.
            If Me.filesList(index).Status = TranslationStatus.RetryPending Then


                Return True
            End If

        Next

        Return False
    End Function

    '''<summary>
    '''Returns true, if at least one occurance of failed task found, otherwise false
    '''</summary>

    Private Function HasFailedFiles() As Boolean
        ' Same linear scan as HasRetryPending but looking for Failed entries; an empty list
        ' returns False.
        For i As Integer = 0 To Me.filesList.Count - 1

            If Me.filesList(i).Status = TranslationStatus.Failed Then
                'Return true, if atleast one occurance found of task with status faild
                Return True
            End If

        Next

        Return False

    End Function


    ''' <summary>
    '''   Main function will starts here (General translation) it is ran in background thread
    '''   can be translation of project, folder and file
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub TranslateFiles(Optional ByVal bwTranslateFilesOrFolders As BackgroundWorker = Nothing, Optional ByVal e As DoWorkEventArgs = Nothing)
        ' The two-second pause happens only on the first pass when exactly one file is pending and
        ' the run is of type FilesAndFolder. Any other combination starts immediately.
        If Me._passCount = 1 And Me._pendingFileCount = 1 And Me._translationType = TranslationType.FilesAndFolder Then
            Thread.Sleep(2000)
        End If

        ' Receives the FileResult from DetectTranslationOutcome, which decides which branch below
        ' handles the current file.
        Dim exceptionOrStatus As FileResult


        If Not Globals.ChmTranslation Then
            ' Raised at the start of every pass, including the recursive retry pass, with the full
            ' list count rather than the number of RetryPending entries.
            RaiseEvent ProgressChanged(Me.filesList.Count, Progress.ProgressStage.BeginTimer)
        End If
        'loop for translating retry pending files
        For fileIndex As Integer = 0 To Me.filesList.Count - 1


            ' Only RetryPending entries are processed, so files already settled in an earlier pass
            ' (Completed, Failed, skipped) are left alone on the retry pass.
            If Me.filesList(fileIndex).Status = TranslationStatus.RetryPending Then

                Dim currentFileNode As FileToTranslate = Me.filesList(fileIndex)
                Dim strFileExt As String = System.IO.Path.GetExtension(currentFileNode.OriginalFileName)
                ' Stores the classified extension in the shared _fileExtension field before any
                ' translation call, so the later translation steps work with the current file's
                ' type.
                Me._fileExtension = Globals.GetFileExtension(strFileExt)
                Globals.WriteLog("Translating files")
                Globals.WriteLog("file to be translated :" & currentFileNode.OriginalFileName)


                'Resets the word counter.
                If Not Globals.ChmTranslation Then
                    ' The word counter is cleared per file only outside CHM mode. In CHM mode the
                    ' count keeps accumulating across files.
                    Globals.WordsAddedForTranslation = 0
                End If
                Try
                    ' Trial limit: the counter rises by one for each file completed or already
                    ' translated in an unregistered run. Once it equals 5, every later file is
                    ' marked LimitExceed and skipped. For example, after five trial files are
                    ' finished, files six onward all take this branch.
                    If Not Globals.IsRegisteredVersion AndAlso Globals.trialVersionPagesCountForFile = 5 Then
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.SkippedLimitExceeded)
                        Else
                            RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.LimitExceed, Globals.Status.LimitExceeded)

                        End If
                        If Not IsNothing(bwTranslateFilesOrFolders) AndAlso Not Globals.ChmTranslation Then
                            ' Progress is reported as fileIndex + 1 here, while successful files
                            ' report _completedFileCount.
                            bwTranslateFilesOrFolders.ReportProgress(fileIndex + 1)
                        End If
                        currentFileNode.Status = TranslationStatus.LimitExceed
                        ' Writes the LimitExceed status back so HasRetryPending no longer sees
                        ' this file and it is not retried.
                        Me.filesList(fileIndex) = currentFileNode
                        Continue For
                    End If
                    If (Not IsNothing(bwTranslateFilesOrFolders)) AndAlso bwTranslateFilesOrFolders.CancellationPending Then
                        ' The False flag marks a user cancellation. The catch below then reports
                        ' the file as Aborted rather than Pending.
                        Throw New TranslationCancelled("Operation cancelled by user", False)

                    End If

                    RaiseEvent FileTranslated(currentFileNode.index)

                    If Not Globals.commandLineTranslation And Not Globals.ChmTranslation Then
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Translating, Globals.Status.Pending)
                        RaiseEvent LogMessage(String.Format("{0} {1} {2} {3} {4} {5}", AppResources.Strings2.Message259(), currentFileNode.OriginalFileName, AppResources.Strings2.Message250(), Me._passCount, AppResources.Strings2.Message257(), 2))
                    End If

                    ' DetectTranslationOutcome classifies the file before any translation is
                    ' attempted. Each special result below ends with Continue For, and only files
                    ' that match none of them reach the translation call.
                    exceptionOrStatus = DetectTranslationOutcome(currentFileNode.OriginalFileName, currentFileNode.index)

                    If exceptionOrStatus = FileResult.LanguageNotSupported Then
                        ' For unsupported, unknown or empty sources the original is copied, so the
                        ' output location still contains a file. The status is then set so the
                        ' file is not retried.
                        CopyOriginalFile(currentFileNode)
                        currentFileNode.Status = TranslationStatus.LanguageNotSupported
                        Me.filesList(fileIndex) = currentFileNode
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.Failed)
                            ' In command-line mode only the console message is written and no
                            ' FileStarted event is raised.
                            Continue For
                        End If
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.LanguageNotSupported, Globals.Status.LanguageNotSupported)
                        Continue For
                    End If
                    If exceptionOrStatus = FileResult.TranslationCancelled Then
                        ' A cancellation reported by DetectTranslationOutcome carries True, so the
                        ' TranslationCancelled handler marks the file Pending instead of Aborted.
                        Throw New TranslationCancelled("Operation cancelled by user", True)

                    End If
                    If exceptionOrStatus = FileResult.NoTextToTranslate Then
                        CopyOriginalFile(currentFileNode)
                        currentFileNode.Status = TranslationStatus.NoTextToTranslate
                        Me.filesList(fileIndex) = currentFileNode
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.NoTextToTranslate)
                            Continue For
                        End If
                        If Not Globals.ChmTranslation Then
                            ' Outside command-line mode this event is raised only when not in CHM
                            ' mode, so CHM runs record the status silently.
                            RaiseEvent FileStarted(fileIndex, TranslationStatus.NoTextToTranslate, Globals.Status.NoTextToTranslate)
                        End If
                        Continue For
                    End If
                    If exceptionOrStatus = FileResult.LanguageUnknown Then
                        CopyOriginalFile(currentFileNode)
                        currentFileNode.Status = TranslationStatus.LanguageUnknown
                        Me.filesList(fileIndex) = currentFileNode
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.LanguageUnknown)
                            Continue For

                        End If

                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.LanguageUnknown, Globals.Status.LanguageUnknown)

                        Continue For

                    End If

                    ' The destination already holds a translation: the original is copied and the
                    ' file counts as Completed. It is not retranslated, and _pendingFileCount and
                    ' _completedFileCount are not changed.
                    If exceptionOrStatus = FileResult.DestinationAlreadyTranslated Then
                        If Globals.ChmTranslation Then
                            CopyOriginalFile(currentFileNode)
                            currentFileNode.Status = TranslationStatus.Completed
                            Me.filesList(fileIndex) = currentFileNode
                            ' CHM mode records Completed without any event or console output.
                            Continue For
                        Else
                            CopyOriginalFile(currentFileNode) '' last one
                            currentFileNode.Status = TranslationStatus.Completed
                            Me.filesList(fileIndex) = currentFileNode

                            If Globals.IsRegisteredVersion Then
                                ' For registered users the reported status depends on the language
                                ' check. It is Completed when CanTranslateForLanguages allows the
                                ' pair, or when the target matches the registered language name
                                ' (case-insensitive) and is purchased and not expired; otherwise
                                ' it is PartialCompletion.
                                If Not Globals.CanTranslateForLanguages(Me._targetLanguage, Me._targetLanguage) Then
                                    If (String.Compare(Me._targetLanguage.Name, Me._registeredLanguageName, True) = 0) And (Me._targetLanguage.IsPurchased And (Not Me._targetLanguage.IsExpired)) Then
                                        If Globals.commandLineTranslation Then
                                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                        Else
                                            RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Completed, Globals.Status.Completed)
                                        End If
                                    Else
                                        If Globals.commandLineTranslation Then
                                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                        Else
                                            RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                        End If
                                    End If
                                Else
                                    If Globals.commandLineTranslation Then
                                        Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                    Else
                                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Completed, Globals.Status.Completed)
                                    End If

                                End If
                            Else

                                ' An unregistered run counts already-translated files toward the
                                ' trial limit as well and reports them as PartialCompletion.
                                Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1
                                If Globals.commandLineTranslation Then
                                    Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                End If
                            End If
                            Continue For
                        End If
                    End If
                    If Globals.ChmTranslation Then
                        ' CHM runs pass the whole node to TranslateOneFile, while other runs pass
                        ' the source and destination file names to TranslateFile, which writes the
                        ' translated output.
                        TranslateOneFile(currentFileNode, bwTranslateFilesOrFolders, e)
                    Else
                        TranslateFile(currentFileNode.OriginalFileName, currentFileNode.TranslatedFileName, bwTranslateFilesOrFolders, e) '''''' Translated file is written
                    End If
                    ' Reached only if translation returned without throwing. The file moves from
                    ' pending to completed, and the completed count becomes the BackgroundWorker
                    ' progress value.
                    currentFileNode.Status = TranslationStatus.Completed
                    Me.filesList(fileIndex) = currentFileNode
                    Me._pendingFileCount = Me._pendingFileCount - 1
                    Me._completedFileCount = Me._completedFileCount + 1

                    If Not IsNothing(bwTranslateFilesOrFolders) AndAlso Not Globals.ChmTranslation Then
                        bwTranslateFilesOrFolders.ReportProgress(Me._completedFileCount)
                    End If
                    If Not Globals.ChmTranslation Then
                        If Globals.IsRegisteredVersion Then
                            ' Unlike the already-translated branch, this check uses the source and
                            ' target pair. The same registered-language and purchase test then
                            ' chooses between Completed and PartialCompletion.
                            If Not Globals.CanTranslateForLanguages(Me._sourceLanguage, Me._targetLanguage) Then
                                If (String.Compare(Me._targetLanguage.Name, Me._registeredLanguageName, True) = 0) And (Me._targetLanguage.IsPurchased And (Not Me._targetLanguage.IsExpired)) Then
                                    If Globals.commandLineTranslation Then
                                        Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                    Else
                                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Completed, Globals.Status.Completed)
                                    End If
                                Else
                                    If Globals.commandLineTranslation Then
                                        Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                    Else
                                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                                    End If
                                End If
                            Else
                                If Globals.commandLineTranslation Then
                                    Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                                Else
                                    RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Completed, Globals.Status.Completed)
                                End If

                            End If
                        Else

                            ' Each file translated in an unregistered run adds one toward the
                            ' limit of 5 checked at the top of the loop, and its status is shown
                            ' as PartialCompletion.
                            Globals.trialVersionPagesCountForFile = Globals.trialVersionPagesCountForFile + 1

                            If Globals.commandLineTranslation Then
                                Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                            Else
                                RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                            End If

                        End If
                    End If

                Catch ex As TranslationCancelled
                    ' Cancellation stops the whole run: the worker is asked to cancel and Exit Sub
                    ' leaves without a retry pass, even if other files are still RetryPending.
                    If Not IsNothing(bwTranslateFilesOrFolders) Then
                        bwTranslateFilesOrFolders.CancelAsync()
                    End If
                    ' True comes from a FileResult.TranslationCancelled outcome and puts the file
                    ' back to Pending. False comes from a user cancellation and reports Aborted
                    ' with a status derived from the exception.
                    If ex.TranslationCancelledDueToRegistration Then
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Pending, Globals.Status.Pending)
                    Else
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Aborted, Globals.GetStatusByException(ex))

                    End If
                    Exit Sub

                Catch ex2 As IO.IOException When ex2.Message.Contains("Cannot complete this function")
                    'IO exception thrown if file is open and free sapce is less than 1 MB; other IO errors go to the general handler below
                    If ex2.Message.Contains("Cannot complete this function") Then
                        ' This handler covers only IOExceptions whose message contains the filter
                        ' text. They mark the file Failed and end the run, since the filter text
                        ' is matched as the low-disk-space case.
                        If Globals.commandLineTranslation Then
                            Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.Failed)
                        Else
                            RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Failed, Globals.Status.LowDiskSpace)

                        End If
                        If Not IsNothing(bwTranslateFilesOrFolders) Then
                            bwTranslateFilesOrFolders.CancelAsync()
                        End If
                        ''update list
                        currentFileNode.Status = TranslationStatus.Failed
                        Me.filesList(fileIndex) = currentFileNode
                        ' Like cancellation, this leaves without the retry check, so no second
                        ' pass runs.
                        Exit Sub
                    End If
                Catch ex3 As InvalidOperationException When ex3.Message.Contains("file system") 'raised when any file is not readable
                    ' Unreadable files fail at once, without a retry, and the loop carries on with
                    ' the next file.
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Failed, Globals.Status.FileNotReadable)

                    End If

                    currentFileNode.Status = TranslationStatus.Failed
                    Me.filesList(fileIndex) = currentFileNode
                Catch ex4 As ArgumentException When ex4.Message.Contains("not supported") 'raised when any encoding is unsupported

                    ' ArgumentExceptions whose message contains the filter text are treated as an
                    ' unsupported encoding. The file fails without a retry and the loop continues.
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Failed, Globals.Status.UnSupportedEncoding)
                    End If
                    'update list
                    currentFileNode.Status = TranslationStatus.Failed
                    Me.filesList(fileIndex) = currentFileNode
                Catch ex5 As Exception

                    ' Any other error is logged in full. What happens next depends on which pass
                    ' this is.
                    Globals.WriteLog("exception e" & ex5.ToString())

                    ' On the second pass the file is marked Failed. In CHM mode the original is
                    ' copied instead of raising an event. Example: a timeout on pass 1 leaves the
                    ' file RetryPending, and a second timeout on pass 2 makes it Failed.
                    If Me._passCount >= 2 Then
                        currentFileNode.Status = TranslationStatus.Failed
                        Me.filesList(fileIndex) = currentFileNode

                        If Not Globals.ChmTranslation Then
                            If Globals.commandLineTranslation Then
                                Globals.DisplayTranslationStatusOnConsole(currentFileNode.OriginalFileName, Globals.ConsoleMessageType.Failed)
                            Else
                                RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.Failed, Globals.GetStatusByException(ex5))
                            End If
                        Else
                            CopyOriginalFile(currentFileNode)
                        End If
                    Else
                        If Not Globals.ChmTranslation Then
                            ' On the first pass the status is not changed, so the file stays
                            ' RetryPending and HasRetryPending triggers the second pass. The event
                            ' only shows the retry state in the UI.
                            RaiseEvent FileStarted(currentFileNode.index, TranslationStatus.RetryPending, Globals.GetStatusByException(ex5))

                        End If
                    End If
                End Try
            End If


        Next

        ' At most two passes run: pass 1 may recurse once with _passCount = 2, and on pass 2 any
        ' still-pending files are left as they are and the count is reset.
        If Me.HasRetryPending Then ' If any file is there to retry
            If _passCount < 2 Then
                _passCount = _passCount + 1 'Controls the no of repititions of entire cycle for retrying files.
                ' The recursive call raises BeginTimer again and processes only the remaining
                ' RetryPending entries.
                TranslateFiles(bwTranslateFilesOrFolders, e)

            Else
                ' The count is reset so the next call to TranslateFiles starts at pass 1.
                _passCount = 1
            End If
        Else
            _passCount = 1

        End If
    End Sub


    ''' <summary>
    ''' Copies the two language descriptions into the service proxy's LanguageInfo type and returns
    ''' the service's translation of s. On any exception the text comes back unchanged, and the
    ''' ByRef outputs are set so the caller can tell.
    ''' </summary>
    Public Shared Function TranslateWithGoogle(ByVal s As String, _
                                      ByVal sourceLang As Languages.LanguageInfo, _
                                      ByVal tarLang As Languages.LanguageInfo, _
                                      ByVal clientUser As String, _
                                      Optional ByRef correctedLanguage As Languages.LanguageInfo = Nothing, _
                                      Optional ByRef bIsLanguageUpdated As Boolean = False) As String

        'modifiedLangauge corrected variable is used in case there is a requirement to switch the languages because of updated language naming
        'etc in the service.
        Dim translatedString As String = String.Empty
        Dim translator As New DSHelpServiceProxy.Translator

        Dim srcLanguage As New DSHelpServiceProxy.LanguageInfo
        srcLanguage.Code = sourceLang.Code
        srcLanguage.Name = sourceLang.Name
        srcLanguage.LangId = sourceLang.Id
        Dim dstLanguage As New DSHelpServiceProxy.LanguageInfo
        dstLanguage.LangId = tarLang.Id
        dstLanguage.Code = tarLang.Code
        dstLanguage.Name = tarLang.Name


        Try

            ' Any failure from the service call is caught below, so callers never see an exception
            ' from this function, only the original text.
            translatedString = translator.TranslateFromGoogle(s, srcLanguage, dstLanguage, "YOUR_CLIENT_ID", srcLanguage, False)

        Catch exx As Exception

            ' The inner exception's message is included when present, followed by the full
            ' exception text.
            Globals.WriteLog("Exception occured while converting text." & "<br />" & If(exx.InnerException IsNot Nothing, exx.InnerException.Message, String.Empty) & "<br />" & "and exception is as follows:" & exx.ToString())

            ' Returning s means the caller gets its input back untranslated. bIsLanguageUpdated =
            ' True together with correctedLanguage = sourceLang is the only sign that the call
            ' failed.
            translatedString = s
            correctedLanguage = sourceLang 'As of now do not use
            bIsLanguageUpdated = True
        End Try


        Return translatedString

    End Function


    ''' <summary>
    ''' Maps a tag name, case-insensitively, to a fixed integer code by testing each known name in
    ''' turn. Any name not listed, including an empty string, returns 0.
    ''' </summary>
    Private Shared Function GetTagId(ByVal pstrInput As String) As Integer
        If String.Compare(pstrInput, "base", True) = 0 Then

            Return 23

        End If
        If String.Compare(pstrInput, "bgsound", True) = 0 Then

            Return 13

        End If
        If String.Compare(pstrInput, "col", True) = 0 Then

            Return 18

        End If
        If String.Compare(pstrInput, "embed", True) = 0 Then

            Return 19

        End If
        If String.Compare(pstrInput, "hr", True) = 0 Then

            Return 22

        End If
        If String.Compare(pstrInput, "img", True) = 0 Then

            Return 20

        End If
        If String.Compare(pstrInput, "input", True) = 0 Then

            Return 26

        End If
        If String.Compare(pstrInput, "link", True) = 0 Then

            Return 27

        End If
        If String.Compare(pstrInput, "meta", True) = 0 Then

            Return 28

        End If
        If String.Compare(pstrInput, "param", True) = 0 Then

            Return 31

        End If
        If String.Compare(pstrInput, "area", True) = 0 Then

            Return 37

        End If
        If String.Compare(pstrInput, "br", True) = 0 Then

            Return 39

        End If
        If String.Compare(pstrInput, "ContentType", True) = 0 Then

            Return 41

        End If
        If String.Compare(pstrInput, "frame", True) = 0 Then

            Return 59

        End If
        If String.Compare(pstrInput, "isindex", True) = 0 Then

            Return 63

        End If
        If String.Compare(pstrInput, "nextid", True) = 0 Then

            Return 64

        End If
        If String.Compare(pstrInput, "range", True) = 0 Then

            Return 74

        End If
        If String.Compare(pstrInput, "spacer", True) = 0 Then

            Return 76

        End If
        If String.Compare(pstrInput, "wbr", True) = 0 Then

            Return 83

        End If

        ' Zero is the fallback for every name not matched above.
        Return 0

    End Function


    ''' <summary>
    ''' format the output to look like original unparsed file
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="file_extension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Shared Function ExtractHtmlText(ByVal strData As String, ByVal file_extension As Globals.FileExtensions) As String
        ' strData is passed to HtmlWeb.Load, so it must be a path or URL to load, not HTML markup.
        ' The new document assigned on this line is replaced by the loaded one.
        Dim Document As New HtmlAgilityPack.HtmlDocument
        Dim objWeb As New HtmlAgilityPack.HtmlWeb
        Document = objWeb.Load(strData)
        Dim result As String = String.Empty
        ' Only the document's top-level child nodes are passed to ExtractText, each with the same
        ' result string and file type.
        For Each node As HtmlNode In Document.DocumentNode.ChildNodes

            ExtractText(node, result, file_extension)

        Next


        ' Entities are decoded after all text has been gathered. Line breaks are then removed, so
        ' text from separate lines is joined without a separator.
        result = HtmlEntity.DeEntitize(result)

        result = result.Replace(Environment.NewLine, String.Empty)
        ' The two "saved from url" comment markers are stripped only if they match these exact
        ' strings after decoding and newline removal.
        result = result.Replace("<!-- saved from url=(0014)about:internet -->", String.Empty)
        result = result.Replace("<!-- saved from url=(0028)http://www.sample-site.example -->", String.Empty)


        ' Leading and trailing whitespace is trimmed. A page with no extractable text gives an
        ' empty string.
        Return result.Trim
    End Function


#End Region


End Class
End Namespace
