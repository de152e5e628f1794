' Translates a compiled HTML help file as a whole. TranslateFile extracts the file with an
' external tool into a temporary folder and collects its pages and its first contents and index
' files. It orders them as the contents file lists them, then translates or copies each one,
' retries the pages that failed and compiles the output folder back with a second tool into the
' target path. TranslateOneFile puts pages worth another attempt into _folderFiles, and
' TranslateFile works through that queue after the first pass. Results go out as FileStarted
' events, or as console messages when Globals.commandLineTranslation is set, and the Globals page
' counters reset at the start choose the final status. Globals.ChmTranslation is set while pages
' are processed, and every exit from the Try block removes the whole temporary folder.
Imports System.IO

Namespace HtmlTranslation

    Partial Class FileTranslator
        Implements IDisposable


        ''' <summary>
        ''' Handles one help file from start to end and returns nothing; its results are FileStarted
        ''' events, console messages and the Globals counters. The returns before the Try block
        ''' leave nothing to clean up because extraction has not started yet, while every return
        ''' inside the Try runs the Finally block that deletes the temporary root.
        ''' </summary>
        Public Sub TranslateFile(ByVal helpFile As FileToTranslate, ByVal translationKind As TranslationType, Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal workArgs As System.ComponentModel.DoWorkEventArgs = Nothing)

            ' Starts False and is only passed to the TranslationCompleted event; a registered copy
            ' translates its pages only if this is True after that event has been raised.
            Dim signedIn As Boolean

            Globals.WriteLog(StringResources.StringLookup.GetString(7236))
            Globals.WriteLog(StringResources.StringLookup.GetString(14332) + helpFile.OriginalFileName)


            ' A cancellation that is already pending stops this file before anything is extracted
            ' or reported.
            If Not IsNothing(worker) Then
                If worker.CancellationPending Then
                    worker.CancelAsync()
                    Exit Sub
                End If
            End If

            Dim tempSrcFolder As String

            Dim strTempChmInputFolder As String
            Dim strTempChmOutputFolder As String

            Dim compiledChmName As String
            Dim compiledFolder As String

            ' The input, output and compiled folders are all children of tempSrcFolder, so
            ' deleting it in the Finally block removes all three together.
            tempSrcFolder = Path.Combine(Environment.GetEnvironmentVariable(StringResources.StringLookup.GetString(14388)), StringResources.StringLookup.GetString(0))
            ' The input folder name is the help file's name plus a suffix, so help files with
            ' different names extract into different folders under the same root.
            strTempChmInputFolder = Path.Combine(tempSrcFolder, Path.GetFileName(helpFile.OriginalFileName) + StringResources.StringLookup.GetString(14400))
            strTempChmOutputFolder = Path.Combine(tempSrcFolder, StringResources.StringLookup.GetString(14422))

            compiledFolder = Path.Combine(tempSrcFolder, StringResources.StringLookup.GetString(14446))


            ' Used for the project, title and compiled file names; for a help file named guide.chm
            ' this is guide.
            compiledChmName = Path.GetFileNameWithoutExtension(helpFile.OriginalFileName)


            ' _folderFiles is the retry queue that TranslateOneFile fills, so it starts empty for
            ' each help file and iFilesCountBeforeAddingFailedFiles starts at 0.
            _folderFiles.Clear()
            Dim iFilesCountBeforeAddingFailedFiles As Integer = _folderFiles.Count

            ' Page processing raises these Globals counters and the end of this method reads them
            ' to pick the status, so they are reset for every help file.
            Globals.UnSupportedFilesForCHMCount = 0
            Globals.FailedFilesForCHMCount = 0
            Globals.NoTextToTranslateForCHMCount = 0
            _isFirstRun = True

            Globals.WordsAddedForTranslation = 0

            Dim lstFilesToTranslate As List(Of FileToTranslate)
            Dim ProjectFileExists As Boolean
            Dim ProgressCounter As Integer

            ' An existing target is settled before any work. On the command line SkipExistingFiles
            ' alone decides; otherwise StatusChanged is raised with _conflictAction unless an
            ' earlier answer covered all files, and whatever action _conflictAction holds
            ' afterwards is acted on.
            If File.Exists(helpFile.TranslatedFileName) Then

                If (Globals.commandLineTranslation And Globals.SkipExistingFiles) Then
                    _conflictAction = TranslationModels.ExistingFileAction.Skip
                ElseIf (Globals.commandLineTranslation And Not Globals.SkipExistingFiles) Then
                    _conflictAction = TranslationModels.ExistingFileAction.Overwrite
                Else
                    If _conflictAction <> TranslationModels.ExistingFileAction.OverwriteAll And _conflictAction <> TranslationModels.ExistingFileAction.SkipAll Then

                        RaiseEvent StatusChanged(helpFile.TranslatedFileName, _conflictAction, translationKind)

                    End If
                End If

                ' Abort stops this file and requests cancellation of the worker's whole run; the
                ' row is marked aborted only outside command-line mode.
                If _conflictAction = TranslationModels.ExistingFileAction.Abort Then
                    If Not Globals.commandLineTranslation Then
                        RaiseEvent FileStarted(helpFile.index, TranslationStatus.Aborted, Globals.Status.Aborted)
                    End If
                    If IsNothing(worker) Then
                        Exit Sub
                    End If
                    worker.CancelAsync()
                    Exit Sub
                ElseIf _conflictAction = TranslationModels.ExistingFileAction.Skip Or _conflictAction = TranslationModels.ExistingFileAction.SkipAll Then
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Skipped)

                    Else
                        RaiseEvent FileStarted(helpFile.index, TranslationStatus.Skipped, Globals.Status.Skipped)

                    End If
                    Exit Sub
                End If
            End If


            Try


                RaiseEvent FileStarted(helpFile.index, TranslationStatus.Translating, Globals.Status.Pending)

                'extract the archive to a temp folder
                ExtractFile(helpFile.OriginalFileName, strTempChmInputFolder, tempSrcFolder)

                ' Checked again after extraction; leaving here runs the Finally block, which
                ' deletes what was extracted.
                If Not IsNothing(worker) Then
                    If worker.CancellationPending Then
                        worker.CancelAsync()
                        Exit Sub
                    End If
                End If

                'get all the files to translate
                Globals.ChmTranslation = True

                lstFilesToTranslate = New List(Of FileToTranslate)

                ' Fills lstFilesToTranslate with the pages of the extracted folder, each paired
                ' with a path in the output folder.
                Globals.GetFilesToTranslate(strTempChmInputFolder, strTempChmOutputFolder, lstFilesToTranslate)


                Dim fileTitle As FileToTranslate

                Dim iFilesCount As Integer = lstFilesToTranslate.Count - 1
                ' Every page takes the help file's index so that FileStarted events raised while
                ' it is processed report against the help file's row; each entry is read, changed
                ' and stored back into the list.
                For counter As Integer = 0 To iFilesCount Step 1
                    fileTitle = lstFilesToTranslate(counter)
                    fileTitle.index = helpFile.index
                    lstFilesToTranslate(counter) = fileTitle
                Next

                Dim hhcfiles() As String

                ' Only the first top-level match of this string-table pattern is taken, the same
                ' pattern OrderByHtmlIndex reads. It is appended so it goes through
                ' TranslateOneFile like a page, with its target in the output folder.
                hhcfiles = Directory.GetFiles(strTempChmInputFolder, StringResources.StringLookup.GetString(14482), SearchOption.TopDirectoryOnly)
                If Not IsNothing(hhcfiles) AndAlso hhcfiles.Length > 0 Then
                    Dim hhcFile = New FileToTranslate()
                    hhcFile.OriginalFileName = hhcfiles(0)
                    hhcFile.TranslatedFileName = Path.Combine(strTempChmOutputFolder, Path.GetFileName(hhcFile.OriginalFileName))
                    hhcFile.Status = TranslationStatus.Pending
                    hhcFile.index = helpFile.index
                    lstFilesToTranslate.Add(hhcFile)

                End If

                Dim hhkfiles() As String

                ' Same handling for the second pattern; again only the first match is added.
                hhkfiles = Directory.GetFiles(strTempChmInputFolder, StringResources.StringLookup.GetString(14496), SearchOption.TopDirectoryOnly)
                If Not IsNothing(hhkfiles) AndAlso hhkfiles.Length > 0 Then
                    Dim hhkfile = New FileToTranslate()
                    hhkfile.OriginalFileName = hhkfiles(0)
                    hhkfile.TranslatedFileName = Path.Combine(strTempChmOutputFolder, Path.GetFileName(hhkfiles(0)))
                    hhkfile.Status = TranslationStatus.Pending
                    hhkfile.index = helpFile.index
                    lstFilesToTranslate.Add(hhkfile)

                End If
                ' The output folder is emptied and recreated so files left by an earlier run do
                ' not reach the compiled result, which lists every file of this folder.
                If Directory.Exists(strTempChmOutputFolder) Then Directory.Delete(strTempChmOutputFolder, True)
                Directory.CreateDirectory(strTempChmOutputFolder)

                Globals.WriteLog(StringResources.StringLookup.GetString(14510))

                ' copy the images and non-html files  to the output folder.
                Globals.CopyNonTranslatableFiles(strTempChmInputFolder, strTempChmOutputFolder, True, worker)

                Globals.WriteLog(StringResources.StringLookup.GetString(14564))


                ' Pages are reordered to follow the contents file before any translation, so under
                ' the trial limit the pages listed first are the ones that get translated.
                lstFilesToTranslate = OrderByHtmlIndex(strTempChmInputFolder, lstFilesToTranslate)


                ' ProjectFileExists holds the result of the registration check and nothing about a
                ' project file. False selects the 200-word trial path below and the
                ' partial-completion status at the end.
                If Globals.IsRegisteredVersion() Then
                    ProjectFileExists = True

                    RaiseEvent TranslationCompleted(_sourceLanguage, _targetLanguage, helpFile.OriginalFileName, signedIn)
                    If Not signedIn Then
                        Exit Sub
                    End If
                Else
                    ProjectFileExists = False
                End If

                For counter As Integer = 0 To lstFilesToTranslate.Count - 1 Step 1
                    ' The check runs before each entry, so the entry that carries the counter past
                    ' 200 is still translated, and every later entry, contents and index files
                    ' included, is copied untranslated on an unregistered copy.
                    If Not ProjectFileExists And Globals.WordsAddedForTranslation >= 200 Then
                        CopyOriginalFile(lstFilesToTranslate(counter))
                    Else
                        TranslateOneFile(lstFilesToTranslate(counter), worker, workArgs)
                    End If

                    ' If _folderFiles grew, this page was queued for retry and is not counted as
                    ' progress now; the baseline moves up to the new count, and the retry loop
                    ' below counts it instead.
                    If iFilesCountBeforeAddingFailedFiles = _folderFiles.Count Then
                        If translationKind = TranslationType.FilesAndFolder Then
                            If Not IsNothing(worker) Then ProgressCounter += 1

                        End If
                    Else
                        iFilesCountBeforeAddingFailedFiles = _folderFiles.Count
                    End If

                    ' Cancellation is checked after each entry, so the current page finishes
                    ' first, and the Finally block still cleans up.
                    If Not IsNothing(worker) Then
                        If worker.CancellationPending Then
                            worker.CancelAsync()

                            Exit Sub
                        End If
                    End If


                Next

                ' When at least one page is queued, the word counter restarts at 0 before the
                ' retries.
                If _folderFiles.Count > 0 Then
                    Globals.WordsAddedForTranslation = 0
                End If

                Dim tFile As FileToTranslate

                ' Each page queued by TranslateOneFile gets one more pass through
                ' TranslateWithRetry with its own original and target paths.
                For counter As Integer = 0 To _folderFiles.Count - 1 Step 1
                    tFile = _folderFiles(counter)
                    TranslateWithRetry(tFile.index, tFile.OriginalFileName, tFile.TranslatedFileName, worker, workArgs)
                    If Not IsNothing(worker) Then ProgressCounter += 1

                Next

                ' Cleared before compiling; the Finally block clears it again for the paths that
                ' leave early.
                Globals.ChmTranslation = False

                ' Compiles the output folder and copies the result to the target path. This must
                ' happen before the Finally block, which deletes compiledFolder along with the
                ' rest of the temporary root.
                MergeTranslatedProjectFiles(helpFile.OriginalFileName, compiledChmName, _targetLanguage.Name, compiledFolder, strTempChmOutputFolder, strTempChmInputFolder, helpFile.TranslatedFileName)

                If ProjectFileExists Then

                    Dim fileStatus As Globals.Status
                    ' For example, FailedFilesForCHMCount 2 with UnSupportedFilesForCHMCount 0
                    ' gives SkippedInvalidPages; both above zero give
                    ' SkippedInvalidAndUnsupportedPages; both zero give Completed.
                    If Globals.FailedFilesForCHMCount > 0 And Globals.UnSupportedFilesForCHMCount > 0 Then
                        fileStatus = Globals.Status.SkippedInvalidAndUnsupportedPages
                    ElseIf Globals.FailedFilesForCHMCount > 0 Then
                        fileStatus = Globals.Status.SkippedInvalidPages
                    ElseIf Globals.UnSupportedFilesForCHMCount > 0 Then
                        fileStatus = Globals.Status.SkippedUnsupportedLanguagePages

                    Else
                        fileStatus = Globals.Status.Completed
                    End If

                    If Globals.commandLineTranslation Then
                        ' The help file counts as having no text only when every entry, contents
                        ' and index files included, was reported empty; with 12 entries the
                        ' counter must be exactly 12.
                        If Globals.NoTextToTranslateForCHMCount = lstFilesToTranslate.Count Then
                            Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.NoTextToTranslate)
                        Else
                            Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)
                        End If
                        Return

                    Else
                        If Globals.NoTextToTranslateForCHMCount = lstFilesToTranslate.Count Then
                            RaiseEvent FileStarted(helpFile.index, TranslationStatus.NoTextToTranslate, Globals.Status.NoTextToTranslate)
                        Else
                            RaiseEvent FileStarted(helpFile.index, TranslationStatus.Completed, fileStatus)
                        End If
                        Return
                    End If

                Else
                    ' The unregistered path shows partial completion in the interface but success
                    ' on the console, and it adds one to the trial page count unless nothing had
                    ' text.
                    If Globals.commandLineTranslation Then
                        If Globals.NoTextToTranslateForCHMCount = lstFilesToTranslate.Count Then
                            Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.NoTextToTranslate)
                        Else
                            Globals.trialVersionPagesCountForFile += 1
                            Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.TranslatedSuccessfully)

                        End If
                    Else
                        If Globals.NoTextToTranslateForCHMCount = lstFilesToTranslate.Count Then
                            RaiseEvent FileStarted(helpFile.index, TranslationStatus.NoTextToTranslate, Globals.Status.NoTextToTranslate)
                        Else
                            Globals.trialVersionPagesCountForFile += 1
                            RaiseEvent FileStarted(helpFile.index, TranslationStatus.PartialCompletion, Globals.Status.PartialCompletion)
                        End If
                    End If
                End If
                Return

            Catch ex As FileNotFoundException
                ' Only this handler and the general one below log the whole exception; the
                ' handlers in between report without writing to the log.
                Globals.WriteLog(StringResources.StringLookup.GetString(14628) + ex.ToString)
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.Failed, Globals.GetStatusByException(ex))
                    Return
                End If
            Catch ex As DirectoryNotFoundException
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                Else
                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.Failed, Globals.GetStatusByException(ex))
                    Return
                End If
            Catch ex As LanguageNotSupported
                If Globals.commandLineTranslation Then
                    Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                Else

                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.LanguageNotSupported, Globals.Status.LanguageNotSupported)
                    Return
                End If
            Catch ex As FailedToCreateCHM
                ' Thrown by MergeTranslatedProjectFiles when the compiler fails or cannot start;
                ' this status is sent as an event even in command-line mode.
                Globals.WriteLog(StringResources.StringLookup.GetString(14706) + ex.ToString)
                RaiseEvent FileStarted(helpFile.index, TranslationStatus.Failed, Globals.Status.CouldNotCreateCHMFile)
                Return
            Catch ex As TranslationCancelled


                ' TranslateOneFile rethrows TranslationCancelled to reach this handler. The worker
                ' is asked to stop, and the flag on the exception decides whether the row goes
                ' back to Pending or is marked aborted.
                If Not IsNothing(worker) Then
                    worker.CancelAsync()
                End If
                If ex.TranslationCancelledDueToRegistration Then
                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.Pending, Globals.Status.Pending)
                Else
                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.Aborted, Globals.GetStatusByException(ex))
                End If
                Return
            Catch ex As Exception
                Globals.WriteLog(StringResources.StringLookup.GetString(14766) + ex.ToString)
                ' A WebException whose message holds this string-table text goes to the shared
                ' exception delegate and asks the worker to stop; no FileStarted event is raised
                ' for it.
                If TypeOf ex Is System.Net.WebException And ex.Message.Contains(StringResources.StringLookup.GetString(10570)) Then
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Failed)

                    End If

                    Globals.objDelegateProcessException.Invoke(ex)

                    If Not IsNothing(worker) Then worker.CancelAsync()
                    Return

                ElseIf TypeOf ex Is IOException And ex.Message.Contains(StringResources.StringLookup.GetString(7930)) Then

                    ' An IOException holding the other string-table text is reported as
                    ' LowDiskSpace and also asks the worker to stop.
                    If Globals.commandLineTranslation Then
                        Globals.DisplayTranslationStatusOnConsole(helpFile.OriginalFileName, Globals.ConsoleMessageType.Failed)
                    Else
                        RaiseEvent FileStarted(helpFile.index, TranslationStatus.Failed, Globals.Status.LowDiskSpace)
                    End If
                    If Not IsNothing(worker) Then worker.CancelAsync()
                Else
                    ' Any other error lands here and marks the file failed with UnknownError,
                    ' including a nonzero exit from the extraction tool whose output lacks that
                    ' text.
                    RaiseEvent FileStarted(helpFile.index, TranslationStatus.Failed, Globals.Status.UnknownError)


                    Globals.WriteLog(StringResources.StringLookup.GetString(14812) + ex.Message + StringResources.StringLookup.GetString(14874) + ex.StackTrace)
                End If
                Return


            Finally

                ' Runs on every exit from the Try block, including the Exit Sub statements on
                ' cancellation and the returns in the handlers.
                Globals.ChmTranslation = False

                ' Deletion errors, such as a file still held open, are logged and swallowed so
                ' they never replace the outcome already reported.
                Try


                    'delete the temp folders
                    If Directory.Exists(tempSrcFolder) Then
                        Directory.Delete(tempSrcFolder, True)
                    End If


                Catch ex As Exception
                    Globals.WriteLog(StringResources.StringLookup.GetString(14904) + ex.Message + StringResources.StringLookup.GetString(14874) + ex.StackTrace)
                End Try

            End Try


        End Sub

#Region "Private Methods"

        Private Sub MoveFileToFront(ByVal strFileName As String, ByRef lstTotranslate As List(Of FileToTranslate))
            Dim iCounter As Integer
            Dim iTempCounter As Integer

            For iCounter = 0 To lstTotranslate.Count - 1
                If String.Compare(Path.GetFileName(lstTotranslate(iCounter).OriginalFileName), strFileName, True) = 0 Then
                    iTempCounter = iCounter
                    Exit For
                End If
            Next

            Dim filetoTranslate As FileToTranslate
            filetoTranslate = lstTotranslate.Item(iTempCounter)
            lstTotranslate.Remove(filetoTranslate)
            lstTotranslate.Insert(0, filetoTranslate)

        End Sub

        ''' <summary>
        ''' Returns a new list with the pages in the order the contents file names them, followed by
        ''' every page it did not name. For example, pages a.htm, b.htm and c.htm with entries c.htm
        ''' and A.HTM give c.htm, a.htm, b.htm, because names compare without case. Only the file
        ''' name of each page is compared, so an entry value that carries a folder part matches
        ''' nothing.
        ''' </summary>
        Private Function OrderByHtmlIndex(ByVal hhcFolder As String, ByVal lstTotranslate As List(Of FileToTranslate)) As List(Of FileToTranslate)
            Dim iCounter As Integer
            Dim iTempCounter As Integer
            Dim hhcfiles() As String

            Dim lstTemp As New List(Of FileToTranslate)

            ' Without a match the pages are returned in their incoming order.
            hhcfiles = Directory.GetFiles(hhcFolder, StringResources.StringLookup.GetString(14482), SearchOption.TopDirectoryOnly)
            Dim fileToTranslate As FileToTranslate
            If hhcfiles.Length > 0 Then
                Dim doc As HtmlAgilityPack.HtmlDocument
                doc = New HtmlAgilityPack.HtmlDocument()
                doc.Load(hhcfiles(0))

                ' The query and the attribute name come from the string table. SelectNodes returns
                ' Nothing when no node matches, hence the check below.
                Dim liNodes As HtmlAgilityPack.HtmlNodeCollection = doc.DocumentNode.SelectNodes(StringResources.StringLookup.GetString(14986))
                Dim strFileName As String = String.Empty
                If liNodes IsNot Nothing Then
                    For Each dNode As HtmlAgilityPack.HtmlNode In liNodes

                        strFileName = dNode.GetAttributeValue(StringResources.StringLookup.GetString(8850), "")

                        ' An entry with no matching page adds nothing, and a page listed again is
                        ' not added a second time.
                        iTempCounter = -1
                        For counter As Integer = 0 To lstTotranslate.Count - 1 Step 1
                            If String.Compare(strFileName, Path.GetFileName(lstTotranslate(counter).OriginalFileName), True) = 0 Then
                                iTempCounter = counter
                                Exit For
                            End If
                        Next

                        If iTempCounter = -1 Then Continue For
                        fileToTranslate = lstTotranslate(iTempCounter)

                        If Not lstTemp.Contains(fileToTranslate) Then lstTemp.Add(fileToTranslate)
                    Next
                End If
            End If
            ' Pages the contents file never named keep their relative order at the end, so no page
            ' is dropped.
            For iCounter = 0 To lstTotranslate.Count - 1
                fileToTranslate = lstTotranslate(iCounter)
                If Not lstTemp.Contains(fileToTranslate) Then
                    lstTemp.Add(fileToTranslate)

                End If
            Next
            Return lstTemp
        End Function

        ''' <summary>
        ''' Translates, copies or queues one entry. It passes up only the errors TranslateFile
        ''' reports itself: cancellation, the marked WebException, a missing file or folder, and the
        ''' marked IOException. Every other failure ends with the page copied untranslated or added
        ''' to _folderFiles for the retry pass.
        ''' </summary>
        Private Sub TranslateOneFile(ByVal sourceFile As FileToTranslate, Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal workArgs As System.ComponentModel.DoWorkEventArgs = Nothing)
            Try
                Globals.WriteLog(StringResources.StringLookup.GetString(15034))
                Globals.WriteLog(StringResources.StringLookup.GetString(15114) + sourceFile.OriginalFileName)
                Dim filePath As String
                ' The outcome is checked before any translation. The exceptions thrown for it are
                ' caught by this method's own handler below, where the two language ones count the
                ' page as unsupported and copy it, and cancellation is passed up.
                Dim outcome As FileResult = DetectTranslationOutcome(sourceFile.OriginalFileName, sourceFile.index)
                If outcome = FileResult.LanguageNotSupported Then
                    Throw New LanguageNotSupported(AppResources.Strings2.LanguageNotSupported())
                End If
                If outcome = FileResult.Cancelled Then
                    Throw New TranslationCancelled(StringResources.StringLookup.GetString(7500), True)
                End If
                ' A page with nothing to translate is copied unchanged and counted; TranslateFile
                ' compares this count with the number of entries to report NoTextToTranslate.
                If outcome = FileResult.NoTextToTranslate Then
                    Globals.NoTextToTranslateForCHMCount += 1
                    CopyOriginalFile(sourceFile)
                    Globals.WriteLog(StringResources.StringLookup.GetString(15180))
                    Return
                End If
                If outcome = FileResult.LanguageUnknown Then
                    Throw New LanguageUnkown(AppResources.Strings2.Message122())
                End If
                ' Invalid markup is copied untranslated unless the file has one of the two
                ' extensions that send it to TranslateNavigationFile below, which still gets a
                ' chance to parse it.
                If outcome = FileResult.InvalidHtml Then
                    Dim extension As String = Path.GetExtension(sourceFile.OriginalFileName)
                    If String.Compare(extension, StringResources.StringLookup.GetString(15246), True) <> 0 AndAlso String.Compare(extension, StringResources.StringLookup.GetString(15258), True) <> 0 Then
                        CopyOriginalFile(sourceFile)
                        Globals.WriteLog(StringResources.StringLookup.GetString(15270))
                        Return
                    End If
                End If
                filePath = sourceFile.OriginalFileName
                Console.WriteLine(StringResources.StringLookup.GetString(15376) + filePath)
                ' Files ending in either string-table extension are handled as navigation files
                ' and return before the counter reset below; TranslateNavigationFile applies its
                ' own limit check.
                If sourceFile.OriginalFileName.EndsWith(StringResources.StringLookup.GetString(15246), StringComparison.CurrentCultureIgnoreCase) Or sourceFile.OriginalFileName.EndsWith(StringResources.StringLookup.GetString(15258), StringComparison.CurrentCultureIgnoreCase) Then
                    TranslateNavigationFile(sourceFile.OriginalFileName, sourceFile.TranslatedFileName, worker, workArgs)
                    Return
                End If
                ' For a registered copy whose language pair is not covered, the word counter is
                ' reset before each page.
                If Globals.IsRegisteredVersion() And Not Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage) Then
                    Globals.WordsAddedForTranslation = 0
                End If
                ' This call passes strings, so it resolves to another TranslateFile overload
                ' rather than back into the help-file method.
                TranslateFile(sourceFile.OriginalFileName, sourceFile.TranslatedFileName, worker, workArgs)
            Catch ex As InvalidOperationException When ex.Message.Contains(StringResources.StringLookup.GetString(7674))
                ' The exception filters pick out specific string-table messages; such pages count
                ' as unsupported and are copied instead of retried.
                Globals.UnSupportedFilesForCHMCount += 1
                CopyOriginalFile(sourceFile)
            Catch ex As ArgumentException When ex.Message.Contains(StringResources.StringLookup.GetString(7742))
                Globals.UnSupportedFilesForCHMCount += 1
                CopyOriginalFile(sourceFile)
            Catch ex As Exception
                Globals.WriteLog(StringResources.StringLookup.GetString(15444) + ex.ToString())
                ' These types are passed up because TranslateFile has its own handling for each;
                ' keeping them here would hide a cancellation, a missing folder or a full disk.
                If TypeOf ex Is TranslationCancelled Then
                    Throw ex
                End If
                If TypeOf ex Is System.Net.WebException And ex.Message.Contains(StringResources.StringLookup.GetString(10570)) Then
                    Throw ex
                End If
                If TypeOf ex Is FileNotFoundException Or TypeOf ex Is DirectoryNotFoundException Then
                    Throw ex
                End If
                If TypeOf ex Is IOException And ex.Message.Contains(StringResources.StringLookup.GetString(7930)) Then
                    Throw ex
                End If
                If TypeOf ex Is LanguageNotSupported OrElse TypeOf ex Is LanguageUnkown Then
                    Globals.UnSupportedFilesForCHMCount += 1
                    Console.WriteLine(StringResources.StringLookup.GetString(15516) + CStr(Globals.UnSupportedFilesForCHMCount) + StringResources.StringLookup.GetString(15576) + sourceFile.OriginalFileName + StringResources.StringLookup.GetString(15652) + sourceFile.TranslatedFileName)
                    CopyOriginalFile(sourceFile)
                ElseIf TypeOf ex Is ArgumentException And ex.Message.Contains(StringResources.StringLookup.GetString(15732)) Then
                    Globals.UnSupportedFilesForCHMCount += 1
                    CopyOriginalFile(sourceFile)
                Else
                    ' With cancellation pending the failure is rethrown instead of queued, so
                    ' TranslateFile's general handler reports the file.
                    If Not IsNothing(worker) AndAlso worker.CancellationPending Then
                        Throw ex
                    End If
                    ' Navigation files are copied rather than queued, so they never reach the
                    ' retry pass.
                    If sourceFile.OriginalFileName.EndsWith(StringResources.StringLookup.GetString(15246), StringComparison.CurrentCultureIgnoreCase) Or sourceFile.OriginalFileName.EndsWith(StringResources.StringLookup.GetString(15258), StringComparison.CurrentCultureIgnoreCase) Then
                        CopyOriginalFile(sourceFile)
                    Else
                        ' Marked RetryPending and queued; TranslateFile works through the queue
                        ' after the first pass.
                        sourceFile.Status = TranslationStatus.RetryPending
                        _folderFiles.Add(sourceFile)
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Decompiles the help file into outputFolder with extract_chmLib (libchm), run from
        ''' tempFolder. The help file's own system entries, whose names start with # or $, are
        ''' removed, so the folder holds the pages, the contents and index files and the other
        ''' files of the help project.
        ''' </summary>
        Private Sub ExtractFile(ByVal chmFile As String, ByVal outputFolder As String, ByVal tempFolder As String)
            Dim toolOutput As String = String.Empty
            ' The folder is created first so the tool has a place to write into.
            Directory.CreateDirectory(outputFolder)
            ' The file and folder are quoted so names with spaces pass as single arguments. A
            ' nonzero exit turns the tool's combined output into an IOException, which
            ' TranslateFile reports as LowDiskSpace if the text matches its string-table check and
            ' as UnknownError otherwise.
            If RunTool("extract_chmLib", String.Format("""{0}"" ""{1}""", chmFile, outputFolder), tempFolder, toolOutput) <> 0 Then
                Throw New IOException(toolOutput)
            End If
            ' Only top-level entries are checked; a matching entry can be a folder or a file,
            ' hence the two delete calls.
            For Each entry As String In Directory.GetFileSystemEntries(outputFolder)
                If Path.GetFileName(entry).StartsWith("#") OrElse Path.GetFileName(entry).StartsWith("$") Then
                    If Directory.Exists(entry) Then Directory.Delete(entry, True) Else File.Delete(entry)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Translates the topic names of a contents (.hhc) or index (.hhk) file. The values of its
        ''' Name parameters go through the same units, chunks and CallTranslate as the text of a
        ''' page, and everything else is written back as it was. Unless the language pair is
        ''' licensed, the names count towards the pages' 200-word trial limit, and the names after
        ''' it are left as they were.
        ''' </summary>
        Private Sub TranslateNavigationFile(ByVal sourceFile As String, ByVal targetFile As String, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal workArgs As System.ComponentModel.DoWorkEventArgs)
            Dim navigation As New HtmlAgilityPack.HtmlDocument()
            Dim topicNames As New List(Of HtmlAgilityPack.HtmlAttribute)
            Dim topics As New ArrayList
            navigation.Load(sourceFile)
            ' Selects every param element whose name attribute is Name and that has a value
            ' attribute; SelectNodes gives Nothing when none match.
            Dim parameters As HtmlAgilityPack.HtmlNodeCollection = navigation.DocumentNode.SelectNodes("//param[@name='Name'][@value]")
            If parameters IsNot Nothing Then
                For Each parameter As HtmlAgilityPack.HtmlNode In parameters
                    ' A licensed pair skips the limit. Otherwise the check runs before each name,
                    ' so the name that carries the counter past 200 is still sent: at 195 words a
                    ' 12-word name is taken (207), and every later name is left unchanged.
                    If Not (Globals.IsRegisteredVersion() AndAlso Globals.CanTranslateForLanguages(_sourceLanguage, _targetLanguage)) AndAlso Globals.WordsAddedForTranslation >= 200 Then Exit For
                    Globals.WordsAddedForTranslation += Globals.WordCountForLimitation(parameter.Attributes("value").Value)
                    ' topicNames holds the attribute objects and topics holds their text in the
                    ' same order, so entry i of the translated list belongs to topicNames(i).
                    topicNames.Add(parameter.Attributes("value"))
                    topics.Add(parameter.Attributes("value").Value)
                Next
            End If
            If topics.Count > 0 Then
                Dim translatedParts As New ArrayList
                For Each translatedChunk As Object In CallTranslate(SplitIntoChunks(BuildChunks(topics)), _sourceLanguage, _targetLanguage, worker)
                    translatedParts.AddRange(SplitByMarkers(translatedChunk.ToString()))
                Next
                ' A topic with an empty name makes no unit, so its entry comes back empty and the
                ' name is left as it was.
                Dim translatedTopics As ArrayList = MergeSegmentsByIndex(translatedParts)
                ' Math.Min keeps the loop inside both lists if the translation comes back with a
                ' different number of entries than were sent.
                For index As Integer = 0 To Math.Min(topicNames.Count, translatedTopics.Count) - 1
                    ' Setting Value on the attribute changes the loaded document, so Save below
                    ' writes the translated names in place.
                    If translatedTopics(index).ToString() <> String.Empty Then topicNames(index).Value = translatedTopics(index).ToString()
                Next
            End If
            ' The target can sit in a subfolder of the output folder that does not exist yet.
            Directory.CreateDirectory(Path.GetDirectoryName(targetFile))
            navigation.Save(targetFile)
        End Sub

        ''' <summary>
        ''' Compiles the translated help file with chmcmd (Free Pascal) from a project file written
        ''' into translatedFolder. The project lists every file of that folder, names its contents
        ''' and index files, takes the first topic of the contents as the default topic and the
        ''' target language as its language. The result is compiled into compiledFolder and copied
        ''' to translatedChm. A compiler that fails or cannot be started raises FailedToCreateCHM.
        ''' </summary>
        Private Sub MergeTranslatedProjectFiles(ByVal originalChm As String, ByVal compiledChmName As String, ByVal targetLanguageName As String, ByVal compiledFolder As String, ByVal translatedFolder As String, ByVal extractedFolder As String, ByVal translatedChm As String)
            ' The project file goes into the translated folder and is named after the help file;
            ' the compiler runs from that folder, so the file list can use paths relative to it.
            Dim projectFile As String = Path.Combine(translatedFolder, compiledChmName & ".hhp")
            Dim compiledChm As String = Path.Combine(compiledFolder, compiledChmName & ".chm")
            ' Read from the translated folder, so these are the translated contents and index
            ' files.
            Dim contentsFiles() As String = Directory.GetFiles(translatedFolder, "*.hhc", SearchOption.TopDirectoryOnly)
            Dim indexFiles() As String = Directory.GetFiles(translatedFolder, "*.hhk", SearchOption.TopDirectoryOnly)
            Dim toolOutput As String = String.Empty

            Directory.CreateDirectory(compiledFolder)
            ' The Using block closes the writer before the compiler starts, so the tool reads a
            ' complete project file.
            Using project As New StreamWriter(projectFile, False)
                project.WriteLine("[OPTIONS]")
                project.WriteLine("Compiled file=" & compiledChm)
                project.WriteLine("Title=" & compiledChmName)
                ' Compares the target language's English name with the neutral cultures, ignoring
                ' case, and writes the LCID of that culture's specific form in hex. French, for
                ' example, gives fr, then fr-FR with LCID 1036, written as Language=0x40c. A name
                ' with no match writes no Language line.
                For Each culture As Globalization.CultureInfo In Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.NeutralCultures)
                    If String.Compare(culture.EnglishName, targetLanguageName, True) = 0 Then project.WriteLine("Language=0x" & Globalization.CultureInfo.CreateSpecificCulture(culture.Name).LCID.ToString("x"))
                Next
                If contentsFiles.Length > 0 Then
                    project.WriteLine("Contents file=" & Path.GetFileName(contentsFiles(0)))
                    Dim contents As New HtmlAgilityPack.HtmlDocument()
                    contents.Load(contentsFiles(0))
                    ' SelectSingleNode takes the first Local parameter in document order, which is
                    ' the first topic listed; a contents file without one writes no Default topic.
                    Dim firstTopic As HtmlAgilityPack.HtmlNode = contents.DocumentNode.SelectSingleNode("//param[@name='Local']")
                    If firstTopic IsNot Nothing Then project.WriteLine("Default topic=" & firstTopic.GetAttributeValue("value", String.Empty))
                End If
                If indexFiles.Length > 0 Then project.WriteLine("Index file=" & Path.GetFileName(indexFiles(0)))
                project.WriteLine()
                project.WriteLine("[FILES]")
                ' Every file below the translated folder, subfolders included, is listed relative
                ' to that folder: out\img\a.png becomes img\a.png once the prefix and the leading
                ' separator are removed. The project file already exists while it is being
                ' written, so it would be found here and is skipped by comparing full paths.
                For Each page As String In Directory.GetFiles(translatedFolder, "*", SearchOption.AllDirectories)
                    If page <> projectFile Then project.WriteLine(page.Substring(translatedFolder.Length).TrimStart(Path.DirectorySeparatorChar))
                Next
            End Using

            Try
                ' A nonzero exit carries the compiler's output into FailedToCreateCHM; a
                ' Win32Exception, which Process.Start raises when the tool cannot be started, is
                ' converted the same way.
                If RunTool("chmcmd", """" & Path.GetFileName(projectFile) & """", translatedFolder, toolOutput) <> 0 Then
                    Throw New FailedToCreateCHM(toolOutput)
                End If
            Catch ex As System.ComponentModel.Win32Exception
                Throw New FailedToCreateCHM(ex.Message)
            End Try
            Directory.CreateDirectory(Path.GetDirectoryName(translatedChm))
            ' Overwrites an existing target, which agrees with an Overwrite choice made in
            ' TranslateFile.
            File.Copy(compiledChm, translatedChm, True)
        End Sub

        ''' <summary>
        ''' Runs a command-line tool in workingFolder and waits for it to end. Returns its exit code,
        ''' with everything it printed in output.
        ''' </summary>
        Private Shared Function RunTool(ByVal toolName As String, ByVal arguments As String, ByVal workingFolder As String, ByRef output As String) As Integer
            ' Using disposes the Process object after the exit code has been read.
            Using tool As New Process()
                tool.StartInfo.FileName = toolName
                tool.StartInfo.Arguments = arguments
                tool.StartInfo.WorkingDirectory = workingFolder
                ' Redirecting the streams requires UseShellExecute False; CreateNoWindow keeps a
                ' console window from appearing.
                tool.StartInfo.UseShellExecute = False
                tool.StartInfo.CreateNoWindow = True
                tool.StartInfo.RedirectStandardOutput = True
                tool.StartInfo.RedirectStandardError = True
                tool.Start()
                ' Standard error is drained in the background while standard output is read to its
                ' end, so a tool that fills one pipe cannot stall while the other is being read.
                Dim errors As Threading.Tasks.Task(Of String) = tool.StandardError.ReadToEndAsync()
                ' Result waits for the error text, so output is all of standard output followed by
                ' all of standard error.
                output = tool.StandardOutput.ReadToEnd() & errors.Result
                ' WaitForExit after both streams close makes sure ExitCode is available.
                tool.WaitForExit()
                Return tool.ExitCode
            End Using
        End Function


#End Region

    End Class
End Namespace
