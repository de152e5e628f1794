' Runs translation on a BackgroundWorker for two modes, checked files and folders from the
' conversion list or a single URL, and updates the form when the worker reports progress and when
' it finishes. OnTranslationDoWork prepares languages once per session through InitializeFormData,
' builds a FileTranslator, probes the translation service, then either loops over files from
' PickNewFileToTranslate or hands the URL to ProcessUrl. The worker checks CancellationPending
' between nearly every step and returns with e.Cancel set, so a stop request takes effect at the
' next check. OnTranslationProgressChanged moves the progress bars from the counts passed to
' ReportProgress. OnTranslationCompleted resets bars, buttons, handlers, shared copied-folder
' state and dialogs on the UI thread. A second worker detects a page's language while browsing and
' selects it as the source language.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Holds translation operation Translate/cancel/none

    'This variable holds the input for files/folders translation

    'This variable holds the currently running transation type
    ' it is either file folder translation or URL translation

    'Abort translation Dialog form

    'form to show while file conversion or translation is started

    'boolean flag to check whether code has been checked for file translations or not
    Private _blnIsCodeChecking As Boolean

    'Variable to store the index of the file that is being translated.
    Private _index As Integer

#Region "Enumerations"

    ''' <summary>
    ''' Enum to represent listview Columns
    ''' </summary>
    Public Enum MainListViewColumns
        ''' <summary>
        ''' Values are list view subitem positions, so their order must match the order in which the
        ''' columns are created.
        ''' </summary>
        ColFileChecked = 0 'column for check box 
        ColSourceFile = 1
        ColSourceLanguage = 2
        ColDestinationFile = 3
        ColTargetLanguage = 4
        ColStatus = 5
        ''' <summary>
        ''' Columns 6 and 7 hold file names used only as sort keys for the source and destination
        ''' columns.
        ''' </summary>
        ColForSortingSourceFileNames = 6
        ColForSortingDestinationFileNames = 7
    End Enum

    ''' <summary>
    ''' Translate button buttonMode  
    ''' </summary>
    Public Enum TranslateButtonMode
        ''' <summary>
        ''' Translate starts a run, StopTranslation is meant for a run in progress, and
        ''' ExportSummary is set by the worker only after every selected file has been processed.
        ''' </summary>
        Translate
        StopTranslation
        ExportSummary
    End Enum

    Public Enum TranslatedFilePathType
        Absolute
        Relative
    End Enum

    'Enum to  hold Error description and its index
    Public Enum UrlTranslationErrors
        ''' <summary>
        ''' None is 0 so that a zero value means no error; the other members follow in declaration
        ''' order from 1 to 13.
        ''' </summary>
        None = 0 'Not an Error 
        CheckFirewall
        WebsiteNotResponding
        InternetConnectionNotAvailable
        TranslationServerBusy
        TranslationAbortedLanguageNotSupported
        TranslationAbortedLanguageNotIdentified
        PdfTranslationNotSupported
        InvalidUrl
        CannotLoadUrl
        ErrorsOnPage
        FileNotReadable
        UnSupportedEncoding
        SelectProperLanguagesForTranslation
    End Enum

#End Region

    'To hold Translation operation and its type
    Public Enum TranslationOperation
        'No specific operation in progress
        None
        'Translation is in progress
        Translate
        'Translation is being stopped before end
        Cancel
    End Enum

    ''' <summary>
    ''' Mirrors the Win32 LVCOLUMN layout, so the field order, types and packing must not change
    ''' while the structure is passed to native list view calls.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)>
    Public Structure LVCOLUMN
        Public mask As Integer
        Public fmt As Integer
        Public cx As Integer
        ''' <summary>
        ''' Points to an unmanaged text buffer whose size in characters is given by cchTextMax.
        ''' </summary>
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iSubItem As Integer
        Public iImage As Integer
        Public iOrder As Integer
    End Structure

#Region "Delegates"

    Private Delegate Sub UpdateNoticeInvoker()

    Private Delegate Function ResolvePathCallback(ByVal sourcePath As String) _
        As String

    Private Delegate Function BoolQuery() As Boolean

    ''' <summary>
    ''' previousIndex is the list index of the last file handed out, starting at -1; the returned
    ''' item's index becomes the next call's previousIndex.
    ''' </summary>
    Private Delegate Function FileToTranslateProvider(ByVal previousIndex As Integer, _
                                                      ByVal copyFiles As Boolean, ByVal worker As BackgroundWorker) _
        As FileToTranslate

    Private Delegate Function ShowFileDialogHandler(ByVal translatedFileName As String,
                                                    ByVal type As TranslationType) _
        As TranslationModels.ExistingFileAction

    Private Delegate Sub ExceptionHandler(ByVal ex As Exception)

    Private Delegate Sub IndexHandler(ByVal index As Integer)

    Private Delegate Sub NoArgAction()

    Private Delegate Sub FileStatusUpdater(ByVal index As Integer,
                                           ByVal status As TranslationStatus, ByVal err As Globals.Status)

    Private Delegate Sub ProgressRangeSetter(ByVal maxValue As Integer,
                                             ByVal type As Progress.ProgressStage)

#End Region

    Private Delegate Sub SetToLanguageHandler(ByVal toLanguage As String)

    Private Delegate Sub FromLanguageHandler(ByVal fromLanguage As String)

    ''' <summary>
    ''' The maximum is passed back through the ByRef parameter instead of a return value.
    ''' </summary>
    Private Delegate Sub GetProgressMaximumDelegate(ByRef maxValue As Integer,
                                                    ByVal type As Progress.ProgressStage)

    Private Delegate Sub EnableSetter(ByVal enable As Boolean)

    Private Delegate Sub ProgressBarStateSetter(ByVal type As Progress.ProgressStage,
                                                ByVal style As ProgressBarStyle,
                                                ByVal canShow As Boolean)

    Private Delegate Function MessageBoxShower(ByVal text As String,
                                               ByVal caption As String,
                                               ByVal msgboxBtns As MessageBoxButtons,
                                               ByVal icon As MessageBoxIcon,
                                               ByVal defaultButton As MessageBoxDefaultButton) _
        As DialogResult

    Private Delegate Sub ItemIndexHandler(ByVal itemIndex As Integer)

    Private Delegate Sub DelegateSelectLanguageByName(ByVal languageName As String)

    Private Delegate Sub NavigateUrlHandler(ByVal fileName As String, _
                                            ByVal translatedUrl As String)

    ''' <summary>
    ''' The list is passed ByRef, so the handler can replace the caller's list as well as add to it.
    ''' </summary>
    Private Delegate Sub AddFilesDelegate(ByRef filesToTranslate _
                                          As List(Of FileToTranslate))

    Public Delegate Sub DelegateFillLanguageCombobox(ByVal comboboxToFill As ToolStripComboBox,
                                                     ByVal type As ComboboxType)

    Public Delegate Sub DelegateGetFilesToTranslateAsync(ByRef filesToTranslate As List(Of FileToTranslate),
                                                         ByVal worker As BackgroundWorker)

    Private Delegate Function LanguagePairCheck(ByVal sourceLanguageInfo _
                                                As Languages.LanguageInfo,
                                                ByVal targetLanguageInfo _
                                                As Languages.LanguageInfo,
                                                ByVal fileName As String) _
        As Boolean

    Private Delegate Function CountCheckedHandler(ByVal worker _
                                                  As BackgroundWorker) _
        As Integer


#Region "Translate Background Worker Methods"

    ''' <summary>
    ''' Run Worker is called asynchronously to begin translation
    ''' </summary>
    ''' <param name="sender">Worker</param>
    ''' <param name="e">WorkerDoEventArg object containing  state of work 
    ''' for translate </param>
    ''' <remarks></remarks>
    Private Sub OnTranslationDoWork(ByVal sender As Object, _
                                    ByVal e As DoWorkEventArgs) Handles TranslationBgWorker.DoWork

        ' Sets the worker thread's UI culture so that resource strings fetched on this thread use
        ' the application's chosen culture.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo

        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)

        ' A cancellation already requested before the work began ends the run without touching any
        ' state.
        If (worker.CancellationPending) Then
            e.Cancel = True
        Else
            'If translation type is folder and file only
            If (_translationType = TranslationType.FilesAndFolder) Then
                'Initializes Input for file folder translation
                Dim translationInput As Globals.TranslationInputForFileFolder = _
                    CType(e.Argument, Globals.TranslationInputForFileFolder)
                Dim itemsSelectedCount As Integer
                Dim fileCount As Integer
                Dim currentFile As FileToTranslate

                If (Not _blnIsCodeChecking) Then

                    ' The count comes from the checked items in the list; with nothing checked the
                    ' worker cancels itself and exits before any setup is done.
                    itemsSelectedCount = CountCheckedItems(worker)

                    If (itemsSelectedCount = 0) Then
                        worker.CancelAsync()
                        e.Cancel = True
                        Return
                    End If

                End If

                ' Language setup through InitializeFormData runs only once per session;
                ' _isTranslating is set only after setup succeeds, so a failed setup is retried on
                ' the next run.
                If (Not _isTranslating) Then
                    Try

                        InitializeFormData(translationInput.FromLanguageInfo.Name, _
                                           translationInput.ToLanguageInfo.Name, _
                                           worker)

                        If (worker.CancellationPending) Then
                            e.Cancel = True
                            Return
                        End If

                        _isTranslating = True
                    Catch wex As System.Net.WebException
                        Dim response As System.Net.WebResponse
                        Dim webStatus As System.Net.WebExceptionStatus

                        response = wex.Response
                        webStatus = wex.Status

                        HandleTranslationError(wex)

                        e.Cancel = True

                        Return
                    Finally
                        ' Runs on success, cancellation and failure alike, so the input always
                        ' carries the language infos chosen during setup instead of the ones
                        ' originally passed in.
                        translationInput.FromLanguageInfo = _translationInput.FromLanguageInfo
                        translationInput.ToLanguageInfo = _translationInput.ToLanguageInfo
                    End Try
                End If

                If (worker.CancellationPending) Then
                    e.Cancel = True
                    Return

                End If

                'Create a new file translator & set the props of the Document
                'translator
                DocumentTranslator = New HtmlTranslation.FileTranslator(translationInput)

                If (worker.CancellationPending) Then
                    e.Cancel = True
                End If

                ' Log messages from FileTranslator are routed to the status bar, and its progress
                ' changes set the bar maximum through SetProgressMaximum.
                HtmlTranslation.FileTranslator.AddLogMessage( _
                    New HtmlTranslation.FileTranslator.LogMessageHandler(AddressOf SetStatusText))

                DocumentTranslator.AddProgressChanged( _
                    New HtmlTranslation.FileTranslator.ProgressChangedHandler(AddressOf SetProgressMaximum))

                SetStatusText(AppResources.Strings2.Message307())

                Dim webreferenceTranslator As WebReference.Translator
                Try
                    ' The language id lookup's result is discarded; the call makes any network
                    ' failure show up as a WebException before any file is processed.
                    webreferenceTranslator = WebReferenceTranslatorProvider. _
                        CreateWebreferenceTranslator()

                    webreferenceTranslator.GetLanguageId(translationInput.FromLanguageInfo. _
                                                         Name)

                Catch wex As System.Net.WebException

                    ' Only these three message fragments, for SSL/TLS channel failures and an
                    ' unresolved host name, stop the run with an error shown; any other
                    ' WebException is caught here and the run goes on.
                    If (wex.Message.Contains("Could not establish trust relationship for " _
                                             & "the SSL/TLS secure channel") Or _
                        wex.Message.Contains("The remote name could not be resolved: 'trans" & _
                                             "late.google.com'") Or _
                        wex.Message.Contains("The request was aborted: Could not create SSL/TLS secure " & _
                                             "channel.")) Then
                        If (worker.CancellationPending) Then
                            e.Cancel = True
                        Else
                            HandleTranslationError(wex)
                            worker.CancelAsync()
                        End If

                        ' Exit Sub leaves before any file is processed; CancelAsync has only
                        ' raised the worker's cancellation flag.
                        Exit Sub
                    End If
                End Try

                If (worker.CancellationPending) Then
                    e.Cancel = True
                    Return
                End If
                ' Starts at -1 so that the first PickNewFileToTranslate call begins from the first
                ' list item.
                Dim index As Integer = -1
                Try

                    'If no file selected to translate then throw 
                    ' NoFilesToTranslateException
                    If (lvwConversion.Items.Count <= 0) Then
                        If (worker.CancellationPending) Then
                            e.Cancel = True
                            Return

                        End If

                        'throw new exception is processed bythe catch block
                        Throw _
                            New NoFilesToTranslate( _
                                String.Format(ConstantsString.NoFilesToTranslate, _
                                              AppResources.Strings2.Message153(),
                                              ConstantsString.affectedLanguages,
                                              AppResources.Strings2.Message223()))

                    End If

                Catch ex As Exception
                    If (worker.CancellationPending) Then
                        e.Cancel = True
                        Return
                    Else
                        e.Result = False
                        e.Cancel = True

                        Globals.objDelegateProcessException.Invoke(ex)
                        Return
                    End If
                End Try

                Dim copyFiles As Boolean

                If (lvwConversion.Items.Count > 0) Then
                    ' copyFiles starts from the active profile setting and may be switched off
                    ' below for this run only, leaving the profile unchanged.
                    copyFiles = Globals.activeProfile.ProfileFileSettings.CopyFiles

                    If (Globals.activeProfile.ProfileFileSettings.CopyFiles) Then
                        Dim rootPath As String = Path.GetPathRoot( _
                            Globals.objGeneralSettings.DestinationFolder)

                        If (Not String.IsNullOrEmpty(rootPath)) Then

                            Dim spaceRequired As ULong
                            Dim availableFreeSpace As ULong
                            Dim totalHardDiskSpace As ULong

                            ' GetAvailableSpace fills the three ByRef values for the drive root of
                            ' the destination folder; the first of them is the one tested below.
                            NativeInterop.DiskSpaceChecker.GetAvailableSpace( _
                                Path.GetPathRoot(Globals.objGeneralSettings.DestinationFolder),
                                spaceRequired, _
                                availableFreeSpace,
                                totalHardDiskSpace)

                            ' Divides bytes by 2^30 to get gigabytes; for example 536870912 bytes
                            ' gives 0.5, which passes the 1 GB test below.
                            Dim spaceRequiredInGigaBytes As Double = _
                                    (spaceRequired / 1073741824) '1024 * 1024 * 1024

                            If (spaceRequiredInGigaBytes <= 1) Then

                                If (worker.CancellationPending) Then
                                    e.Cancel = True
                                    Return
                                End If

                                ' In interactive runs, when ConfirmStopTranslation returns False,
                                ' file copying is turned off but translation continues;
                                ' command-line runs skip the prompt and keep copying.
                                If ((Not Globals.commandLineTranslation) AndAlso
                                    (Not ConfirmStopTranslation())) Then
                                    copyFiles = False
                                End If

                            End If

                        End If

                    End If

                    'Initialise the list of copied folders
                    If (Not (IsNothing(Globals.CopiedFolders))) Then
                        ' The shared list of copied folders must start empty for each run, since
                        ' CopyNonTranslatableFiles is skipped for folders already listed.
                        Globals.CopiedFolders.Clear()
                    Else
                        Globals.CopiedFolders = New List(Of String)()
                    End If

                    ' The overall bar maximum is the number of checked items, matching the file
                    ' counts later passed to ReportProgress.
                    SetProgressMaximum(itemsSelectedCount, Progress.ProgressStage.Others)


                    If (worker.CancellationPending) Then
                        e.Cancel = True
                        Return

                    End If
                    SetProgressVisibility(Progress.ProgressStage.Others, ProgressBarStyle.Continuous, _
                                          True)

                    If (worker.CancellationPending) Then
                        e.Cancel = True
                        Return
                    End If
                Else

                    ' if total number of items are 0 then show progress bar as Marquee
                    SetProgressVisibility(Progress.ProgressStage.FileAndFolder, _
                                          ProgressBarStyle.Marquee, True)


                End If

                ' PickNewFileToTranslate returns an item whose OriginalFileName is Nothing when no
                ' file remains, and that ends the loop.
                currentFile = PickNewFileToTranslate(index, copyFiles, worker)
                index = currentFile.index

                'Loops untill the file to be translated is nothing that 
                ' means no more file is present to be translated.
                While (Not IsNothing(currentFile.OriginalFileName))
                    ' fileCount counts every file handed out, including those skipped by the trial
                    ' limit, so the overall bar and the final comparison with itemsSelectedCount
                    ' stay in step.
                    fileCount += 1

                    'Initializes Canconvert boolean variable to True which provides
                    ' the permission to translate the file
                    Dim canConvert As Boolean = True

                    If (worker.CancellationPending) Then
                        ' Only the file in progress is marked Aborted; files not yet reached keep
                        ' their current status.
                        UpdateItemStatus2(index, TranslationStatus.Aborted, _
                                          Globals.Status.Aborted)

                        e.Cancel = True
                        Return

                    End If

                    If (Not Globals.commandLineTranslation) Then
                        'Displays the status of translation progress
                        SetStatusText(String.Format(ConstantsString.File & "... {0}{1}",
                                                    AppResources.Strings2.Message289(),
                                                    currentFile.OriginalFileName))
                        SetSourceFileName(currentFile.OriginalFileName)
                    End If

                    'If limit reached for current translation setup then provides the 
                    ' permission to translate the file as false
                    If (Not Globals.IsRegisteredVersion() AndAlso Globals.trialVersionPagesCountForFile >= 5) Then

                        If (Not Globals.commandLineTranslation) Then

                            UpdateItemStatus2(index, TranslationStatus.LimitExceed, _
                                              Globals.Status.LimitExceeded)
                        End If

                        ' Progress is still reported for a skipped file so the overall bar
                        ' advances past it.
                        worker.ReportProgress(fileCount)
                        canConvert = False

                    End If

                    If (worker.CancellationPending) Then
                        UpdateItemStatus2(index, TranslationStatus.Aborted, _
                                          Globals.Status.Aborted)
                        e.Cancel = True
                        Return
                    End If


                    'Checks if the currently translated file can be translated or not
                    If (canConvert) Then
                        _index = currentFile.index

                        ' Compiled help (.chm) files are recognised only by extension, compared without regard to
                        ' case, and take a separate translation path.
                        If (String.Compare(Path.GetExtension(currentFile.OriginalFileName), FileChmExtension, True) = 0) Then

                            ' Both translation paths receive the worker and event args, so they
                            ' can observe cancellation and set e.Cancel themselves.
                            DocumentTranslator.TranslateFile(currentFile, _translationType, worker, e)

                        Else
                            'If translation is other than chm
                            DocumentTranslator.ProcessFile(index, currentFile, worker, e)

                        End If

                        worker.ReportProgress(fileCount)
                    End If


                    If (worker.CancellationPending) Then
                        e.Cancel = True
                        Return
                    End If

                    'file is taken from next index of lvwconversion.items
                    currentFile = New FileToTranslate()

                    If (Not _blnIsCodeChecking) Then

                        'Gets a new file to translate 
                        currentFile = PickNewFileToTranslate(index, copyFiles, worker)

                        index = currentFile.index

                    End If

                End While

                If (worker.CancellationPending) Then
                    e.Cancel = True
                Else

                    If (_translationType = TranslationType.FilesAndFolder) Then
                        ' Files deferred by FileTranslator for another attempt are translated
                        ' together after the main loop.
                        If (DocumentTranslator.HasRetryPending()) Then
                            DocumentTranslator.TranslateFiles(worker, e)
                        End If
                    End If

                    If (Not String.IsNullOrEmpty(translationInput.ActiveProfile.SourcePath) AndAlso _
                        Directory.Exists(translationInput.ActiveProfile.SourcePath)) Then
                        ' Files that are not translated are copied from the profile's source
                        ' folder to the resolved output path, once per folder per run, guarded by
                        ' CopiedFolders.
                        Dim sourceDirectory As New DirectoryInfo(translationInput.ActiveProfile.SourcePath)

                        If ((sourceDirectory.Attributes And FileAttributes.Directory) = FileAttributes.Directory) Then
                            Dim outputPath As String = ResolveOutputPath(Globals.activeProfile.SourcePath)

                            If (Not Globals.CheckIfFolderAlreadyCopied(translationInput.ActiveProfile.SourcePath)) Then
                                Globals.CopyNonTranslatableFiles(translationInput.ActiveProfile.SourcePath, _
                                                                 ResolveOutputPath(translationInput.ActiveProfile.SourcePath), _
                                                                 copyFiles, _
                                                                 worker, _
                                                                 outputPath)
                            End If
                        End If
                    End If

                    ' For example 4 checked items and 4 files handed out switch the button to
                    ' ExportSummary; a run that hit the file limit also counts its skipped files,
                    ' so it switches too.
                    If (fileCount = itemsSelectedCount) Then
                        UpdateTranslateButtonMode(TranslateButtonMode.ExportSummary)
                    End If
                End If

            ElseIf (_translationType = TranslationType.Url) Then
                Dim translationInput As Globals.TranslationInputForUrl = _
                    DirectCast(e.Argument, Globals.TranslationInputForUrl)
                Try
                    ' Same service probe and message-based error filter as in the file branch,
                    ' done before the language setup for URLs.
                    Dim webreferenceTranslator As WebReference.Translator = _
                        WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
                    webreferenceTranslator.GetLanguageId(translationInput. _
                                                         SourceLanguageInfo.Name)

                Catch wex As System.Net.WebException

                    If (wex.Message.Contains("Could not establish trust relationship for " _
                                             & "the SSL/TLS secure channel") Or _
                        wex.Message.Contains("The remote name could not be resolved: 'trans" & _
                                             "late.google.com'") Or _
                        wex.Message.Contains("The request was aborted: Could not create SSL/TLS secure " & _
                                             "channel.")) Then
                        If (worker.CancellationPending) Then
                            e.Cancel = True
                        Else
                            HandleTranslationError(wex)
                            worker.CancelAsync()
                        End If

                        Exit Sub
                    End If
                End Try

                If (Not _isTranslating) Then
                    Try

                        ' Setup uses the language infos stored on the form in _translationInput
                        ' rather than the URL input's own values.
                        InitializeFormData(_translationInput. _
                                           FromLanguageInfo.Name, _
                                           _translationInput. _
                                           ToLanguageInfo.Name, worker)

                        If (worker.CancellationPending) Then
                            e.Cancel = True
                            Return
                        End If

                        _isTranslating = True

                    Catch wex As System.Net.WebException
                        HandleTranslationError(wex)
                        e.Cancel = True
                        Return
                    Finally
                        If (_translationType = TranslationType.Url) Then
                            ' Copies the resolved languages into the URL input even when setup
                            ' failed or was cancelled, so the translator below is built from them.
                            translationInput.SourceLanguageInfo = _
                                _translationInput.FromLanguageInfo
                            translationInput.TargetLanguageInfo = _
                                _translationInput.ToLanguageInfo
                        End If
                    End Try
                End If

                'set the props of the Document
                ' translator
                DocumentTranslator = New HtmlTranslation.FileTranslator(translationInput. _
                                                                        SourceLanguageInfo,
                                                                        translationInput. _
                                                                        TargetLanguageInfo)

                ' Each translated URL is passed to NavigateToUrl, together with the same status
                ' and progress routing used for files.
                DocumentTranslator.AddUrlTranslated( _
                    New HtmlTranslation.FileTranslator.UrlTranslatedHandler(AddressOf NavigateToUrl))

                HtmlTranslation.FileTranslator.AddLogMessage( _
                    New HtmlTranslation.FileTranslator.LogMessageHandler(AddressOf SetStatusText))

                DocumentTranslator.AddProgressChanged( _
                    New HtmlTranslation.FileTranslator.ProgressChangedHandler(AddressOf SetProgressMaximum))

                ' ProcessUrl handles the whole page and receives the worker and event args to
                ' observe and report cancellation.
                DocumentTranslator.ProcessUrl(translationInput.Url, worker, e)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Backgroundworker's call back method raised whenever the progress event 
    ''' is raised in the 
    ''' background code
    ''' </summary>
    ''' <param name="sender">Worker sending the event  </param>
    ''' <param name="e">WorkerReportProgressEventArg object containing progress 
    ''' percentage to be  used for displaying status</param>
    ''' <remarks></remarks>
    Private Sub OnTranslationProgressChanged(ByVal sender As Object, _
                                             ByVal e As ProgressChangedEventArgs) Handles TranslationBgWorker.ProgressChanged

        ' ProgressPercentage carries a file count for file translation, so it drives the overall
        ' bar; for URL translation it drives the file bar.
        If (_translationType = TranslationType.FilesAndFolder) Then

            ' The value is assigned only when it does not exceed Maximum, since ProgressBar.Value
            ' throws for out-of-range values; with Maximum 10, a report of 11 is ignored.
            If (pbarOverAllProgress.Maximum >= e.ProgressPercentage) Then

                pbarOverAllProgress.Value = e.ProgressPercentage
            End If
        ElseIf _
            ((_translationType = TranslationType.FilesAndFolder) Or _
             (_translationType = _
              TranslationType.Url)) Then


            If (pbarFileProgress.Maximum >= e.ProgressPercentage) Then


                pbarFileProgress.Value = e.ProgressPercentage
            End If
        End If

    End Sub


    ''' <summary>
    ''' Callback function raised when the backgroundworker completes the processing
    ''' </summary>
    ''' <param name="sender">Background worker</param>
    ''' <param name="e">Runworker completed event argument </param>
    ''' <remarks></remarks>
    Private Sub OnTranslationCompleted(ByVal sender As Object, _
                                       ByVal e As RunWorkerCompletedEventArgs) Handles TranslationBgWorker.RunWorkerCompleted


        ' Runs on the UI thread after DoWork has returned, whether it ended normally, was
        ' cancelled or threw.
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)

        ' An exception thrown in DoWork arrives here through e.Error and is shown by
        ' HandleTranslationError.
        If (e.Error IsNot Nothing) Then
            'if translation is stopped due to some issue then send the message
            '  box for the error to be shown
            HandleTranslationError(e.Error)
        ElseIf e.Cancelled Then
            SetProgressVisibility(Progress.ProgressStage.All, ProgressBarStyle.Continuous, _
                                  False)
        Else
            SetProgressVisibility(Progress.ProgressStage.All, ProgressBarStyle.Continuous, _
                                  False)
        End If

        'Brings current dialog box into focus
        If (Not Globals.commandLineTranslation) Then
            Me.Activate()
        End If

        ' Clearing and setting the shared list to Nothing ends its use for this run; DoWork
        ' creates a new list when it finds Nothing.
        If (Not (IsNothing(Globals.CopiedFolders))) Then
            Globals.CopiedFolders.Clear()
            Globals.CopiedFolders = Nothing
        End If


        If (_translationType = TranslationType.Url) Then

            ' The URL button and menu item get the Message286 text back, and the form controls are
            ' enabled again.
            btnUrlTranslate.Text = AppResources.Strings2.Message286()
            'Change the translate menu item in the menu 
            mnuTranslate.Text = AppResources.Strings2.Message286()

            'Enables the controls of the form
            SetControlsEnabled(True)
            btnRefresh.Image = AppText.ImageResources.brefresh

            'Enable Navigation buttons of the browser 
            btnback.Enabled = DirectCast(webBrowser, WebBrowser).CanGoBack
            ' Back and forward buttons follow the browser's own navigation history.
            btnforward.Enabled = DirectCast(webBrowser, WebBrowser).CanGoForward

            'set the back forward buttons of the toolbar
            ManageBackForwardButtons()

            'adds the event handlers
            AddHandler btnRefresh.Click, AddressOf OnRefreshPageClicked
            ' The refresh click and browser navigation handlers are attached here once the URL run
            ' has ended.
            AddHandler DirectCast(webBrowser, WebBrowser).Navigating, AddressOf OnBrowserNavigating
            'To add the url translated to the orginal translation count
            If (Not (Globals.IsRegisteredVersion())) Then

                ' A URL translation counts toward the trial page limit only when the source and
                ' target languages in the combo boxes have different ids.
                Dim selectedLanguage As Languages.LanguageInfo = _
                        DirectCast(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
                If (selectedLanguage.Id <> _
                    (DirectCast(cbxToLanguage.SelectedItem, Languages.LanguageInfo).Id)) Then

                    Globals.trialVersionPagesCountForURL += 1
                End If
            End If

        Else
            'Change the translate menu item in the menu 
            mnuTranslate.Text = AppResources.Strings2.Message286()

            ' Compared without regard to case; when the button does not already read SaveSummary
            ' it returns to Translate mode, so an ExportSummary state set by the worker is kept.
            If (String.Compare(btnSaveSummaryAndTranslate.Text, AppResources.Strings2.SaveSummary(), True) <> 0) Then

                UpdateTranslateButtonMode(TranslateButtonMode.Translate)
            End If

            'making sure that form is brought into focus
            If _currentOperation <> TranslationOperation.Cancel AndAlso _
                Not _cancelRequested AndAlso _
               (lvwConversion.Items.Count <> 0) Then
                If (Not Globals.commandLineTranslation) Then
                    Activate()

                End If
                ' An unregistered copy that has just reached the 5-page limit restores a minimized
                ' window only in interactive runs; in every other case a minimized window is
                ' maximized.
                If (Not (Globals.IsRegisteredVersion())) Then
                    If (Globals.trialVersionPagesCountForFile = 5) Then
                        If (Not Globals.commandLineTranslation) Then
                            If _
                                Me.WindowState = _
                                FormWindowState.Minimized Then
                                Me.WindowState = _
                                    FormWindowState.Maximized
                            End If
                        End If
                    Else
                        If Me.WindowState = FormWindowState.Minimized Then
                            Me.WindowState = FormWindowState.Maximized
                        End If
                    End If
                Else
                    If Me.WindowState = FormWindowState.Minimized Then
                        Me.WindowState = FormWindowState.Maximized
                    End If
                End If
            End If

            'Displays messages after translation completes in background and UI is active as desired
            PrepareUiForTranslationEnd(True)

        End If

        ' Every progress bar is hidden and both bars are set to 0, so the next run starts from an
        ' empty bar.
        SetProgressVisibility(Progress.ProgressStage.All, ProgressBarStyle.Continuous, False)

        pbarFileProgress.Value = 0
        pbarOverAllProgress.Value = 0
        ' The operation returns to None and the toolbar shows Translate instead of Stop.
        _currentOperation = TranslationOperation.None

        tbarTranslate.Visible = True
        tbarStop.Visible = False

        ' The flag is left True after every run, whatever the outcome.
        _cancelRequested = True

        'Reset the total words added count to zero once after the completion of the translation process
        Globals.WordsAddedForTranslation = 0

        ' The abort dialog is closed and released; the wait form is only closed.
        If (Not (_abortForm Is Nothing)) Then
            _abortForm.Close()
            _abortForm = Nothing
        End If

        If (Not (_waitForm2 Is Nothing)) Then
            _waitForm2.Close()
        End If

        ' Command-line runs end with ConfirmExit; interactive file runs play the
        ' end-of-translation sound, URL runs play nothing.
        If (Globals.commandLineTranslation) Then
            ConfirmExit()
        Else
            If (_translationType <> TranslationType.Url) Then
                PlaySoundOnTranslationEnd()
            End If
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Runs while browsing: extracts text from the file named in e.Argument, detects its language
    ''' and selects it as the source language when the result is usable.
    ''' </summary>
    Private Sub OnSourceLanguageDetectDoWork(ByVal sender As Object,
                                             ByVal e As DoWorkEventArgs) Handles workerDetectLanguageWhileNavigating.DoWork

        ' Sets the worker thread's UI culture, as the translation worker does, so resource strings
        ' here follow the application's culture.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo

        Dim worker As BackgroundWorker = _
                DirectCast(sender, BackgroundWorker)

        If (worker.CancellationPending) Then
            e.Cancel = True
            Return
        End If

        Dim extractedText As String
        Dim filename As String = CStr(e.Argument)

        ' No extension hint is given, so the file is read as plain HTML; an empty or null result
        ' skips detection and changes nothing.
        extractedText = HtmlTranslation.FileTranslator. _
            ExtractHtmlText(filename, Globals.FileExtensions.None)

        If (Not String.IsNullOrEmpty(extractedText)) Then

            Dim detectedLanguage As String = HtmlTranslation.FileTranslator.DetectLanguage _
                (extractedText, False, False)

            ' Detection may take time, so cancellation is checked again before the result is used.
            If (worker.CancellationPending) Then
                e.Cancel = True
                Return
            End If

            ' The trimmed result is compared without regard to case against the NotIdentified and
            ' NotDetermined markers; either one leaves the source language unchanged.
            If (Not (String.Compare(detectedLanguage.Trim(), _
                                    ConstantsString.NotIdentified, _
                                    True) = 0) And Not (String.Compare(detectedLanguage.Trim(), _
                                                                        ConstantsString. _
                                                                            NotDetermined, _
                                                                        True) = 0)) Then


                'Checks the permission of the language as a Source Language for the file
                If (Languages.Language.IsLanguageSupported(detectedLanguage, Languages.LanguageType.Source)) Then
                    ' Only languages allowed as a source are selected, so a detected language that
                    ' is target-only is ignored.
                    SelectFromLanguage(detectedLanguage)
                End If

            End If
        End If
    End Sub

End Class
