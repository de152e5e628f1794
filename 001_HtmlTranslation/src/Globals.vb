Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Delegate of MainForm.OpenProfile(String), used to open a profile on the form's thread.
''' </summary>
Public Delegate Sub Delegate_OpenProfile(ByVal profilePath As String)

''' <summary>
''' Delegate of MainForm.HandleTranslationError, used by the translator to report an exception.
''' </summary>
Public Delegate Sub Delegate_ProcessException(ByVal ex As Exception)

''' <summary>
''' Handler of FileTranslator.FolderStarted, given the folder whose files are started.
''' </summary>
Public Delegate Sub FolderStartedHandler(ByVal folderPath As String)

''' <summary>
''' State shared by the whole program: the settings, the active profile, the licence, the trial
''' counters and the command-line flags.
''' </summary>
Public Module Globals

    Public Enum Status
        None
        Pending
        Completed
        PartialCompletion
        Aborted
        Skipped
        LanguageNotSupported
        LanguageUnknown
        LimitExceeded
        NoTextToTranslate
        FilterNotSupported
        UnSupportedEncoding
        LowDiskSpace
        SkippedUnsupportedLanguagePages
        SkippedInvalidPages
        SkippedInvalidAndUnsupportedPages
        FileNotReadable
        UnknownError
        CouldNotCreateCHMFile
        SourcePathAccessDenied
        SourcePathTooLongException
        SourcePathHasInvalidCharacters
        OutputPathAccessDenied
        OutputPathHasInvalidCharacters
        OutputPathTooLongException
        URIFormatsNotSupported
    End Enum

    ''' <summary>
    ''' The file types the program translates. The names are the extensions without the dot.
    ''' </summary>
    Public Enum FileExtensions
        None
        Htm
        Html
        Asp
        Aspx
        Ascx
        Php
        Php3
        Phtml
        Resx
        Xml
        Xlf
        Chm
    End Enum

    Public Enum ConsoleMessageType
        TranslatedSuccessfully
        Failed
        NoTextToTranslate
        LanguageUnknown
        Skipped
        SkippedLimitExceeded
    End Enum

    ''' <summary>
    ''' The argument of a file and folder translation run.
    ''' </summary>
    Public Class TranslationInputForFileFolder
        Public ActiveProfile As Profile_Old
        Public FromLanguageInfo As Languages.LanguageInfo
        Public ToLanguageInfo As Languages.LanguageInfo
    End Class

    ''' <summary>
    ''' The argument of a web page translation run.
    ''' </summary>
    Public Class TranslationInputForUrl
        Public Url As String
        Public SourceLanguageInfo As Languages.LanguageInfo
        Public TargetLanguageInfo As Languages.LanguageInfo
    End Class

    ''' <summary>
    ''' SHFILEINFO, filled by NativeInterop.DiskSpaceChecker.SHGetFileInfo. Handle is the icon.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure NativeFileData
        Public Handle As IntPtr
        Public IconIndex As Integer
        Public Attributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public DisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public TypeName As String
    End Structure

    Public commandLineTranslation As Boolean
    Public ChmTranslation As Boolean
    Public WordsAddedForTranslation As Integer
    Public trialVersionPagesCountForFile As Integer
    Public trialVersionPagesCountForURL As Integer
    Public objGeneralSettings As New Settings("")
    Public activeProfile As Profile_Old
    Public UnSupportedFilesForCHMCount As Integer
    Public NoTextToTranslateForCHMCount As Integer
    Public FailedFilesForCHMCount As Integer
    Public _currentCultureInfo As CultureInfo
    Public LanguageList As New List(Of Languages.LanguageInfo)
    Public HelpMenu As DSHelpMenu.HelpMenu
    Public LicenseManager As STLicensor.Licensor
    Public translateUrl As Boolean
    Public URLHistoryRecordCount As Integer
    Public SkipExistingFiles As Boolean
    Public includeSubdirectories As Boolean
    Public CopiedFolders As New List(Of String)
    Public objDelegateProcessException As Delegate_ProcessException
    Public objDelegate_OpenProfile As Delegate_OpenProfile
    Public numberFormat As NumberFormatInfo = CultureInfo.InvariantCulture.NumberFormat
    ''' <summary>
    ''' Scheme put before a protocol-relative ("//host") link.
    ''' </summary>
    Public href As String = "http:"
    Public TranslatedUrl As String
    Public PendingFlag As Boolean
    Public PendingMessage As String
    Public consoleHandle As IntPtr
    Public allocateConsole As Boolean
    Public invokedFromStartUpNextInstance As Boolean

    ' Registry key and value that hand over the UI language, the registry texts of the UI
    ' languages, and the culture of each UI language.
    Public RegistryKeyPath As String = "Software\HtmlTranslation"
    Public LanguageValueName As String = "Language"
    Public EnglishRegistryText As String = "ENGLISH"
    Public DutchRegistryText As String = "DUTCH"
    Public FrenchRegistryText As String = "FRENCH"
    Public GermanRegistryText As String = "GERMAN"
    Public ItalianRegistryText As String = "ITALIAN"
    Public PolishRegistryText As String = "POLISH"
    Public PortugueseRegistryText As String = "PORTUGUESE"
    Public SpanishRegistryText As String = "SPANISH"
    Public SpanishCultureName As String = "es-ES"
    Public GermanCultureName As String = "de-DE"
    Public EnglishCultureName As String = "en-US"
    Public FrenchCultureName As String = "fr-FR"
    Public ItalianCultureName As String = "it-IT"
    Public PolishCultureName As String = "pl-PL"
    Public PortugueseCultureName As String = "pt-PT"
    Public DutchCultureName As String = "nl-NL"

    Private ReadOnly logLock As New Object

    ''' <summary>
    ''' Appends a time-stamped line to the log file in the data store. A failure to write is
    ''' ignored, so logging never stops a job.
    ''' </summary>
    Public Sub WriteLog(ByVal message As String)
        Try
            SyncLock logLock
                File.AppendAllText(Path.Combine(GetDataStorePath(), "HtmlTranslation.log"), _
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & message & Environment.NewLine)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prints one line per file of a command-line run.
    ''' </summary>
    Public Sub DisplayTranslationStatusOnConsole(ByVal fileName As String, ByVal messageType As ConsoleMessageType)
        Console.WriteLine(String.Format("{0} : {1}", fileName, SplitName(messageType.ToString())))
    End Sub

    ''' <summary>
    ''' Prints a message of a command-line run. Without a message it prints how to get the usage.
    ''' </summary>
    Public Sub DisplayMessageOnConsole(Optional ByVal message As String = Nothing)
        If message Is Nothing Then
            message = String.Format("Invalid arguments. Run {0} {1} for the usage.", _
                Path.GetFileName(Environment.GetCommandLineArgs()(0)), AppText.ImageResources.HelpOption1())
        End If
        Console.WriteLine(message)
    End Sub

    ''' <summary>
    ''' True when the licence is registered.
    ''' </summary>
    Public Function IsRegisteredVersion() As Boolean
        Return LicenseManager IsNot Nothing AndAlso LicenseManager.IsRegistered()
    End Function

    ''' <summary>
    ''' True when the licence covers both languages: English always, any other language only while
    ''' it is purchased and not expired.
    ''' </summary>
    Public Function CanTranslateForLanguages(ByVal source As Languages.LanguageInfo, ByVal target As Languages.LanguageInfo) As Boolean
        Return IsRegisteredVersion() AndAlso IsLanguageLicensed(source) AndAlso IsLanguageLicensed(target)
    End Function

    Private Function IsLanguageLicensed(ByVal language As Languages.LanguageInfo) As Boolean
        Return String.Compare(language.Name, "English", True) = 0 OrElse (language.IsPurchased AndAlso Not language.IsExpired)
    End Function

    ''' <summary>
    ''' Maps the exception of a failed file to the status shown for it, by the same tests the
    ''' translator applies to the exceptions it catches itself.
    ''' </summary>
    Public Function GetStatusByException(ByVal ex As Exception) As Status
        If TypeOf ex Is TranslationCancelled Then Return Status.Aborted
        If TypeOf ex Is LanguageNotSupported Then Return Status.LanguageNotSupported
        If TypeOf ex Is LanguageUnkown Then Return Status.LanguageUnknown
        If TypeOf ex Is FailedToCreateCHM Then Return Status.CouldNotCreateCHMFile
        If TypeOf ex Is FileFormatNotSupported Then Return Status.FilterNotSupported
        If TypeOf ex Is IOException AndAlso ex.Message.Contains("Cannot complete this function") Then Return Status.LowDiskSpace
        If TypeOf ex Is InvalidOperationException AndAlso ex.Message.Contains("file system") Then Return Status.FileNotReadable
        If TypeOf ex Is ArgumentException AndAlso ex.Message.Contains("not supported") Then Return Status.UnSupportedEncoding
        Return Status.UnknownError
    End Function

    Public Function GetTranslationStatusText(ByVal status As TranslationStatus) As String
        Return SplitName(status.ToString())
    End Function

    Public Function GetStatusMessage(ByVal status As Status) As String
        Return SplitName(status.ToString())
    End Function

    ''' <summary>
    ''' Turns an enum name into words: "PartialCompletion" gives "Partial completion".
    ''' </summary>
    Private Function SplitName(ByVal name As String) As String
        Dim text As New System.Text.StringBuilder
        For i As Integer = 0 To name.Length - 1
            If i > 0 AndAlso Char.IsUpper(name(i)) AndAlso Not Char.IsUpper(name(i - 1)) Then
                text.Append(" "c).Append(Char.ToLower(name(i)))
            Else
                text.Append(name(i))
            End If
        Next
        Return text.ToString()
    End Function

    ''' <summary>
    ''' The folder of the settings, the profiles, the log and the local database, ending with a
    ''' separator so that a file name can be appended directly.
    ''' </summary>
    Public Function GetDataStorePath(Optional ByVal createIfMissing As Boolean = True) As String
        Dim dataStore As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
            GetType(Globals).Assembly.GetName().Name)
        If createIfMissing AndAlso Not Directory.Exists(dataStore) Then
            Directory.CreateDirectory(dataStore)
        End If
        Return dataStore & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Gives the file type of an extension, with or without its dot; None when the program does
    ''' not translate it.
    ''' </summary>
    Public Function GetFileExtension(ByVal extension As String) As FileExtensions
        Dim result As FileExtensions
        If String.IsNullOrEmpty(extension) Then Return FileExtensions.None
        If [Enum].TryParse(extension.TrimStart("."c), True, result) AndAlso _
            result <> FileExtensions.None AndAlso Not IsNumeric(extension.TrimStart("."c)) Then
            Return result
        End If
        Return FileExtensions.None
    End Function

    ''' <summary>
    ''' True when the program translates files with this extension and, for files and folders, the
    ''' profile's filter of that type is on. Without a profile only the type counts. Web pages
    ''' take every type but compiled help.
    ''' </summary>
    Public Function IsFileSupportedAndCanFilter(ByVal extension As String, ByVal type As TranslationType, ByVal profile As Profile_Old) As Boolean
        Dim fileType As FileExtensions = GetFileExtension(extension)
        If fileType = FileExtensions.None Then Return False
        If type = TranslationType.Url Then Return fileType <> FileExtensions.Chm
        If profile Is Nothing Then Return True
        Dim filters As FileSettings = profile.ProfileFileSettings
        Select Case fileType
            Case FileExtensions.Htm : Return filters.TranslateHtm
            Case FileExtensions.Html : Return filters.TranslateHtml
            Case FileExtensions.Asp : Return filters.TranslateAsp
            Case FileExtensions.Aspx : Return filters.TranslateAspx
            Case FileExtensions.Ascx : Return filters.TranslateAscx
            Case FileExtensions.Php : Return filters.TranslatePhp
            Case FileExtensions.Php3 : Return filters.TranslatePhp3
            Case FileExtensions.Phtml : Return filters.TranslatePhtml
            Case FileExtensions.Resx : Return filters.TranslateResx
            Case FileExtensions.Xml : Return filters.TranslateXml
            Case FileExtensions.Xlf : Return filters.TranslateXlf
            Case FileExtensions.Chm : Return filters.TranslateChm
        End Select
        Return False
    End Function

    ''' <summary>
    ''' True when subfolders are taken: always for the pages of a compiled help file, by the
    ''' command-line flag on the command line, else by the active profile.
    ''' </summary>
    Private Function TakeSubfolders() As Boolean
        If ChmTranslation Then Return True
        If commandLineTranslation Then Return includeSubdirectories
        Return activeProfile IsNot Nothing AndAlso activeProfile.ProfileFileSettings.IncludeSubDirectories
    End Function

    ''' <summary>
    ''' Adds every file of the folder that is to be translated, each with its path under the
    ''' destination folder, as Pending. The pages of a compiled help file pass by type alone.
    ''' </summary>
    Public Sub GetFilesToTranslate(ByVal sourceFolder As String, ByVal destinationFolder As String, ByVal files As List(Of FileToTranslate))
        Dim profile As Profile_Old = If(ChmTranslation, Nothing, activeProfile)
        For Each fileName As String In Directory.GetFiles(sourceFolder)
            If IsFileSupportedAndCanFilter(Path.GetExtension(fileName), TranslationType.FilesAndFolder, profile) Then
                Dim item As FileToTranslate
                item.OriginalFileName = fileName
                item.TranslatedFileName = Path.Combine(destinationFolder, Path.GetFileName(fileName))
                item.Status = TranslationStatus.Pending
                item.index = files.Count
                files.Add(item)
            End If
        Next
        If TakeSubfolders() Then
            For Each folder As String In Directory.GetDirectories(sourceFolder)
                GetFilesToTranslate(folder, Path.Combine(destinationFolder, Path.GetFileName(folder)), files)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the files that are not translated (images, styles, scripts...) to the output
    ''' folder, with the subfolders taken as for translation. outputRoot, when it lies inside the
    ''' source, is not copied into itself. Each folder copied is remembered in CopiedFolders.
    ''' </summary>
    Public Sub CopyNonTranslatableFiles(ByVal sourceFolder As String, ByVal destinationFolder As String, ByVal copyFiles As Boolean, ByVal worker As BackgroundWorker, Optional ByVal outputRoot As String = Nothing)
        If Not copyFiles Then Return
        If worker IsNot Nothing AndAlso worker.CancellationPending Then Return
        If outputRoot IsNot Nothing AndAlso String.Compare(Path.GetFullPath(sourceFolder).TrimEnd(Path.DirectorySeparatorChar), _
            Path.GetFullPath(outputRoot).TrimEnd(Path.DirectorySeparatorChar), True) = 0 Then Return

        If CopiedFolders Is Nothing Then CopiedFolders = New List(Of String)
        CopiedFolders.Add(sourceFolder)
        Directory.CreateDirectory(destinationFolder)
        Dim profile As Profile_Old = If(ChmTranslation, Nothing, activeProfile)
        For Each fileName As String In Directory.GetFiles(sourceFolder)
            If Not IsFileSupportedAndCanFilter(Path.GetExtension(fileName), TranslationType.FilesAndFolder, profile) Then
                File.Copy(fileName, Path.Combine(destinationFolder, Path.GetFileName(fileName)), True)
            End If
        Next
        If TakeSubfolders() Then
            For Each folder As String In Directory.GetDirectories(sourceFolder)
                CopyNonTranslatableFiles(folder, Path.Combine(destinationFolder, Path.GetFileName(folder)), copyFiles, worker, outputRoot)
            Next
        End If
    End Sub

    Public Function CheckIfFolderAlreadyCopied(ByVal folder As String) As Boolean
        Return CopiedFolders IsNot Nothing AndAlso CopiedFolders.Exists(Function(copied) String.Compare(copied, folder, True) = 0)
    End Function

    ''' <summary>
    ''' Counts the words of a text, as the trial limit counts them.
    ''' </summary>
    Public Function WordCountForLimitation(ByVal text As String) As Integer
        If String.IsNullOrEmpty(text) Then Return 0
        Return text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    ''' <summary>
    ''' The destination folder used when the settings name none.
    ''' </summary>
    Public Function RetrieveDefaultDestination() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), GetType(Globals).Assembly.GetName().Name)
    End Function

    ''' <summary>
    ''' Creates the help menu component, unless it exists.
    ''' </summary>
    Public Sub InitializeDSAppReg()
        If HelpMenu Is Nothing Then
            HelpMenu = New DSHelpMenu.HelpMenu()
        End If
    End Sub

    Public Function GetLanguageCultureInfo(ByVal language As LocalizationLanguages) As String
        Select Case language
            Case LocalizationLanguages.SPANISH : Return SpanishCultureName
            Case LocalizationLanguages.GERMAN : Return GermanCultureName
            Case LocalizationLanguages.FRENCH : Return FrenchCultureName
            Case LocalizationLanguages.ITALIAN : Return ItalianCultureName
            Case LocalizationLanguages.POLISH : Return PolishCultureName
            Case LocalizationLanguages.PORTUGUESE : Return PortugueseCultureName
            Case LocalizationLanguages.DUTCH : Return DutchCultureName
        End Select
        Return EnglishCultureName
    End Function

    ''' <summary>
    ''' Gives the UI language of a culture's English name, e.g. "German (Germany)"; ENGLISH when
    ''' none matches.
    ''' </summary>
    Public Function GetCurrentLanguageFromCulture(ByVal englishName As String) As LocalizationLanguages
        For Each language As LocalizationLanguages In [Enum].GetValues(GetType(LocalizationLanguages))
            If englishName.StartsWith(New CultureInfo(GetLanguageCultureInfo(language)).EnglishName.Split(" "c)(0), StringComparison.OrdinalIgnoreCase) Then
                Return language
            End If
        Next
        Return LocalizationLanguages.ENGLISH
    End Function

    ''' <summary>
    ''' Seeds a new data store: when the destination does not exist, the files of the newest
    ''' version folder found under the source (this major version or one of the previous ones)
    ''' are copied into it.
    ''' </summary>
    Public Sub CopyApplicationSettings(ByVal sourceFolder As String, ByVal destinationFolder As String, ByVal majorVersion As Short, ByVal previousVersions As Integer)
        If Directory.Exists(destinationFolder) Then Return
        For version As Integer = majorVersion To majorVersion - previousVersions Step -1
            Dim versionFolder As String = Path.Combine(sourceFolder, version.ToString(CultureInfo.InvariantCulture))
            If Directory.Exists(versionFolder) Then
                Directory.CreateDirectory(destinationFolder)
                For Each fileName As String In Directory.GetFiles(versionFolder)
                    File.Copy(fileName, Path.Combine(destinationFolder, Path.GetFileName(fileName)))
                Next
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs an unexpected error and shows it to the user, on the console in a command-line run.
    ''' </summary>
    Public Sub ShowErrorReport(ByVal source As String, ByVal ex As Exception)
        WriteLog(source & " " & ex.ToString())
        If commandLineTranslation Then
            Console.WriteLine(ex.ToString())
        Else
            MessageBox.Show(ex.ToString(), If(String.IsNullOrEmpty(source), GetType(Globals).Assembly.GetName().Name, source), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Public Function GetCurrentVersion() As String
        Return GetType(Globals).Assembly.GetName().Version.ToString()
    End Function

End Module
