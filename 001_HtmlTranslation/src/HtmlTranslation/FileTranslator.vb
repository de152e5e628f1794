' Translates files and web addresses from a source language to a target language, using a
' profile's protected terms and tags, and reports its work through events. The constructors set up
' the language pair and the URL rewrite lists; the profile-based one also copies protected terms
' and the tag list and looks up the target language's code page. ProcessFile prepares per-file
' state and then hands off to TranslateFile. ProcessUrl picks an output path and classifies the
' page with DetectTranslationOutcome, then reports, rewrites, records or translates it, retrying
' on general failures. Both can run under a BackgroundWorker, and failures in ProcessUrl come back
' as Result False and Cancel True on its DoWorkEventArgs.
Imports System.ComponentModel
Imports System.IO

Namespace HtmlTranslation
Partial Friend Class FileTranslator : Implements IDisposable
    ''' <summary>
    ''' Win32 call that sets the process error mode and returns the previous mode, so a caller can
    ''' restore it afterwards.
    ''' </summary>
    Public Declare Function SetErrorMode Lib "kernel32" (ByVal mode As ErrorMode) As ErrorMode

#Region "Declarations"
    Private _conflictAction As TranslationModels.ExistingFileAction = Nothing
    Private _translationType As TranslationType
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Full setup from a profile, used for file and folder work; it fills the profile-based fields
    ''' that the language-pair constructor below leaves as Nothing.
    ''' </summary>
    Public Sub New(ByVal input As Globals.TranslationInputForFileFolder)
        MyBase.New()

        _activeProfile = input.ActiveProfile
        ' Sized to the word list, so an empty list gives a zero-length array; the copy is a
        ' separate array, so terms added to it later for ResX files never change the profile's
        ' list.
        ProtectedTerms = New Token(_activeProfile.WordList.Count - 1) {}
        input.ActiveProfile.WordList.CopyTo(ProtectedTerms)
        ' Shares the profile's tag list itself rather than a copy.
        _tagList = input.ActiveProfile.TagList
        PlaceholderValues = New ArrayList

        _sourceLanguage = input.FromLanguageInfo
        _targetLanguage = input.ToLanguageInfo

        _currentLanguage = _sourceLanguage

        _absoluteUrls = New ArrayList
        _absoluteUrlReplacements = New ArrayList
        _references = New ArrayList
        _relativeUrlReplacements = New ArrayList
        filesList = New List(Of FileToTranslate)

        ' Stays 0 when the target language name matches no neutral culture's English name.
        _codePage = GetAnsiCodePage(_targetLanguage.Name)
    End Sub

    ''' <summary>
    ''' Language-pair-only setup: profile, protected terms, tag list and code page are left unset
    ''' here.
    ''' </summary>
    Public Sub New(ByVal sourceLanguage As Languages.LanguageInfo, ByVal targetLanguage As Languages.LanguageInfo)
        MyBase.New()

        _sourceLanguage = sourceLanguage
        _targetLanguage = targetLanguage

        _currentLanguage = _sourceLanguage

        PlaceholderValues = New ArrayList

        _absoluteUrls = New ArrayList
        _absoluteUrlReplacements = New ArrayList
        _references = New ArrayList
        _relativeUrlReplacements = New ArrayList
    End Sub

#End Region

#Region "Variables"

#Region "Over-ridable Variables"

    Private ProtectedTerms As Token()

    Private PlaceholderValues As ArrayList

    Private _tagList As List(Of Token)

    Private _activeProfile As Profile_Old

    Private _sourceLanguage As Languages.LanguageInfo

    Private _targetLanguage As Languages.LanguageInfo

    Private _currentLanguage As Languages.LanguageInfo
#End Region


#Region "Global Variables"

    Private _absoluteUrls As ArrayList

    Private _absoluteUrlReplacements As ArrayList

    Private _references As ArrayList

    Private _relativeUrlReplacements As ArrayList

    Private _folderFiles As New List(Of FileToTranslate)

    Private _pendingFileCount As Integer

    Private _fileExtension As Globals.FileExtensions

    ''' <summary>
    ''' Shared, so all instances see the file name set by the most recent ProcessFile call.
    ''' </summary>
    Private Shared _currentFileName As String

    Private _isRunning As Boolean

    Private LimitReached As Boolean

    Private _completedFileCount As Integer

    Private Editor As New RichTextBox

    Private _passCount As Integer = 1

    Private _outputPath As String = Nothing

    Private _elapsed As UtilityClasses.TimeDiff

    Private _registeredLanguageName As String

    Private CountedTranslations As New ArrayList

    Private _isFirstRun As Boolean = True

    Private _codePage As Integer

    Private _retryCount As Integer = 0

    Private EncodeEntities As Boolean

    Private _currentToken As Token

    Private LastUpdateCheck As Date

    Private _isDisposed As Boolean

    Private _randomSource As Random

#End Region

#End Region

#Region "Events"

    Public Event StatusChanged As ExistingFileHandler

    Public Event FileTranslated As FileStartingHandler

    ''' <summary>
    ''' Shared event, so one handler receives log messages from every instance, including those
    ''' raised in ProcessUrl.
    ''' </summary>
    Public Shared Event LogMessage As LogMessageHandler

    Public Event ProgressChanged As ProgressChangedHandler

    Public Event WordsCounted As RefProgressHandler

    Public Event UrlTranslated As UrlTranslatedHandler

    Public Event ErrorRaised As ErrorRaisedHandler

    Public Event FileStarted As FileStartedHandler

    Public Event FolderStarted As FolderStartedHandler

    Public Event FileSaved As FileSavedHandler

    Public Event TranslationCompleted As LanguageCheckHandler

    Public Event MappingSaved As FileTranslatedHandler

    Public Event ItemSkipped As ItemSkippedHandler

    Public Event WorkCancelled As DetectedLanguageHandler

    ''' <summary>
    ''' The Shared LogMessage event takes its handlers through this method.
    ''' </summary>
    Public Shared Sub AddLogMessage(ByVal handler As LogMessageHandler)
        AddHandler LogMessage, handler
    End Sub

    Public Sub AddProgressChanged(ByVal handler As ProgressChangedHandler)
        AddHandler ProgressChanged, handler
    End Sub

    Public Sub AddUrlTranslated(ByVal handler As UrlTranslatedHandler)
        AddHandler UrlTranslated, handler
    End Sub

#End Region

#Region "Methods"

    Public Sub ProcessFile(ByVal fileIndex As Integer, ByVal item As FileToTranslate, Optional ByVal worker As BackgroundWorker = Nothing, Optional ByVal e As DoWorkEventArgs = Nothing)
        Globals.WriteLog(StringResources.StringLookup.GetString(7236))
        Globals.WriteLog(StringResources.StringLookup.GetString(7450) & item.OriginalFileName)
        ' The worker is optional; with no worker, cancellation is never checked here.
        If Not IsNothing(worker) AndAlso worker.CancellationPending Then
            Throw New TranslationCancelled(StringResources.StringLookup.GetString(7500), False)
        End If
        ' Resets a global counter at the start of each file.
        Globals.WordsAddedForTranslation = 0
        _fileExtension = Globals.GetFileExtension(Path.GetExtension(item.OriginalFileName))
        If _fileExtension = Globals.FileExtensions.Resx Then
            ' Grows the array to WordList.Count + 2 entries and fills the last two; with 5 profile
            ' words the length becomes 7 and indexes 5 and 6 are set. Because the size comes from
            ' the profile count, repeated ResX files overwrite the same two slots instead of
            ' growing the array.
            ReDim Preserve ProtectedTerms(_activeProfile.WordList.Count + 1)
            ProtectedTerms(ProtectedTerms.Length - 2) = New Token With {.Value = StringResources.StringLookup.GetString(7546), .DisplayValue = .Value, .IsDefault = True}
            ProtectedTerms(ProtectedTerms.Length - 1) = New Token With {.Value = StringResources.StringLookup.GetString(7552), .DisplayValue = .Value, .IsDefault = True}
        End If
        _translationType = TranslationType.FilesAndFolder
        _currentFileName = item.OriginalFileName
        TranslateFile(fileIndex, item, worker, e)
    End Sub

    ''' <summary>
    ''' Results and failures come back through e: Result False with Cancel True on any handled error
    ''' or cancellation.
    ''' </summary>
    Public Sub ProcessUrl(ByVal url As String, ByVal worker As BackgroundWorker, ByVal e As DoWorkEventArgs)
        Dim outcome As FileResult
        Dim dataFolder As String
        Try
            If worker.CancellationPending Then
                e.Cancel = True
            End If
            ' Creates the storage subfolder on first use so the output path below can be written.
            dataFolder = Path.Combine(Globals.GetDataStorePath(), StringResources.StringLookup.GetString(1788))
            If Not Directory.Exists(dataFolder) Then
                Directory.CreateDirectory(dataFolder)
            End If
            Globals.WriteLog(StringResources.StringLookup.GetString(7236))
            Globals.WriteLog(StringResources.StringLookup.GetString(7558) & url)
            RaiseEvent LogMessage(String.Format(StringResources.StringLookup.GetString(7604), AppResources.Strings2.Message289(), url))
            _translationType = TranslationType.Url
            ' Chosen before detection so that both the already-translated branch and the full
            ' translation record the same output path in their mappings.
            _outputPath = Path.Combine(dataFolder, NextTranslateUrlFileName())
            outcome = DetectTranslationOutcome(url, -1)
            ' Thrown inside the outer Try, so it ends in the outer handler and is reported through
            ' the global exception delegate, not to the caller.
            If outcome = FileResult.NotSupported Then
                Throw New LanguageNotSupported(AppResources.Strings2.LanguageNotSupported())
            End If
            If outcome = FileResult.Cancelled Then
                e.Result = False
                e.Cancel = True
                Exit Sub
            End If
            ' Source and target match, so the URL is reported unchanged and nothing is stored.
            If outcome = FileResult.SameLanguage Then
                RaiseEvent UrlTranslated(url, url)
                Exit Sub
            End If
            ' For addresses containing this marker, no page is translated: the target language
            ' code is placed after one of two query markers, or appended, and the result is raised
            ' as both event arguments. The method exits without saving a mapping or history
            ' record, and without reaching the unknown-language check below.
            If url.ToLower().Contains(StringResources.StringLookup.GetString(7622)) Then
                If url.Contains(StringResources.StringLookup.GetString(7644)) Then
                    Dim prefix As String = url.Substring(0, url.IndexOf(StringResources.StringLookup.GetString(7644)))
                    ' The suffix starts six characters past the marker's position, so that many
                    ' characters are dropped before the target code is inserted.
                    Dim suffix As String = url.Substring(url.IndexOf(StringResources.StringLookup.GetString(7644)) + 6)
                    RaiseEvent UrlTranslated(prefix & StringResources.StringLookup.GetString(7644) & _targetLanguage.Code & suffix, prefix & StringResources.StringLookup.GetString(7644) & _targetLanguage.Code & suffix)
                ElseIf url.Contains(StringResources.StringLookup.GetString(7656)) Then
                    Dim prefix As String = url.Substring(0, url.IndexOf(StringResources.StringLookup.GetString(7656)))
                    Dim suffix As String = url.Substring(url.IndexOf(StringResources.StringLookup.GetString(7656)) + 6)
                    RaiseEvent UrlTranslated(prefix & StringResources.StringLookup.GetString(7656) & _targetLanguage.Code & suffix, prefix & StringResources.StringLookup.GetString(7656) & _targetLanguage.Code & suffix)
                ElseIf url.Contains(StringResources.StringLookup.GetString(7668)) Then
                    RaiseEvent UrlTranslated(url & StringResources.StringLookup.GetString(7656) & _targetLanguage.Code, url & StringResources.StringLookup.GetString(7656) & _targetLanguage.Code)
                Else
                    RaiseEvent UrlTranslated(url & StringResources.StringLookup.GetString(7644) & _targetLanguage.Code, url & StringResources.StringLookup.GetString(7644) & _targetLanguage.Code)
                End If
                Exit Sub
            End If
            If outcome = FileResult.UnknownLanguage Then
                Throw New LanguageUnkown(AppResources.Strings2.Message122())
            End If
            ' The URL is reported as is, but a mapping and history record are still saved and the
            ' global count goes up, as after a real translation.
            If outcome = FileResult.AlreadyTranslated Then
                RaiseEvent UrlTranslated(url, url)
                RaiseEvent MappingSaved(_outputPath, url, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddMapping(url, _outputPath, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddHistoryRecordInDB(url, _sourceLanguage.Id, _targetLanguage.Id)
                Globals.URLHistoryRecordCount += 1
                Exit Sub
            End If
            ' A successful translation is followed by the same mapping, history and count steps as
            ' the already-translated branch.
            Try
                TranslateFile(url, _outputPath, worker, e)
                RaiseEvent MappingSaved(_outputPath, url, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddMapping(url, _outputPath, _sourceLanguage.Id, _targetLanguage.Id)
                UrlTranslation.AddHistoryRecordInDB(url, _sourceLanguage.Id, _targetLanguage.Id)
                Globals.URLHistoryRecordCount += 1
            Catch ex As LanguageNotSupported
                ' Rethrown to the outer handler, which reports it and cancels.
                Throw ex
            Catch ex As TranslationCancelled
                e.Result = False
                e.Cancel = True
            Catch ex As InvalidOperationException When ex.Message.Contains(StringResources.StringLookup.GetString(7674))
                e.Result = False
                e.Cancel = True
                Globals.objDelegateProcessException.Invoke(ex)
            Catch ex As ArgumentException When ex.Message.Contains(StringResources.StringLookup.GetString(7742))
                e.Result = False
                e.Cancel = True
                Globals.objDelegateProcessException.Invoke(ex)
            Catch ex As Exception
                ' Any other failure is retried, starting from attempt 0 and using the same output
                ' path.
                TranslateWithRetry(0, url, _outputPath, worker, e)
            End Try
        Catch ex As Exception
            e.Result = False
            e.Cancel = True
            Globals.objDelegateProcessException.Invoke(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ANSI code page of the language with this English name, for example 1252 for
    ''' French and 1251 for Russian, or 0 when no culture has that name.
    ''' </summary>
    Private Shared Function GetAnsiCodePage(ByVal languageName As String) As Integer
        ' Only neutral cultures are searched, the comparison ignores case, and the first match
        ' wins.
        For Each culture As Globalization.CultureInfo In Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.NeutralCultures)
            If String.Compare(culture.EnglishName, languageName, True) = 0 Then Return culture.TextInfo.ANSICodePage
        Next
        Return 0
    End Function

#End Region
End Class
End Namespace
