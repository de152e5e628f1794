''' <summary>
''' What a run translates: files and folders from disk, or a web page.
''' </summary>
Public Enum TranslationType
    FilesAndFolder
    Url
End Enum

''' <summary>
''' The state of one file of a run, as the list shows it and profiles store it.
''' </summary>
Public Enum TranslationStatus
    None
    Pending
    Translating
    Completed
    PartialCompletion
    Failed
    Aborted
    Skipped
    RetryPending
    LanguageNotSupported
    LanguageUnknown
    LimitExceed
    NoTextToTranslate
End Enum

''' <summary>
''' The outcome of detecting a file's language before it is translated. The detector returns
''' the first name of each group; the other names of a group stand for the same outcome.
''' </summary>
Public Enum FileResult
    ''' <summary>The user did not confirm the translation.</summary>
    UserCancelled
    Cancelled = UserCancelled
    TranslationCancelled = UserCancelled
    SourceLanguageUnknown = UserCancelled
    ''' <summary>The language of the text could not be identified.</summary>
    LanguageUnidentidied
    LanguageUnknown = LanguageUnidentidied
    UnknownLanguage = LanguageUnidentidied
    LanguageDetectionFailed = LanguageUnidentidied
    ''' <summary>The file holds no text.</summary>
    NoText
    NoTextToTranslate = NoText
    ''' <summary>The text is already in the target language.</summary>
    LanguageConfirmation
    AlreadyTranslated = LanguageConfirmation
    DestinationAlreadyTranslated = LanguageConfirmation
    SameLanguage = LanguageConfirmation
    NotRegistered = LanguageConfirmation
    ''' <summary>The text is in the source language: it is translated.</summary>
    SLanguage
    ''' <summary>The text is in neither language of the pair.</summary>
    Failure
    LanguageNotSupported = Failure
    NotSupported = Failure
    InvalidHtml
End Enum

Public Enum TokenState
    None
    Created
End Enum

''' <summary>
''' The kind of protected term: a word, or a tag whose content stays untranslated.
''' </summary>
Public Enum TokenType
    None
    Word
    Tag
End Enum

Public Enum ConnectionType
    Direct
    Proxy
End Enum

''' <summary>
''' The languages of the user interface.
''' </summary>
Public Enum LocalizationLanguages
    ENGLISH
    DUTCH
    FRENCH
    GERMAN
    ITALIAN
    POLISH
    PORTUGUESE
    SPANISH
End Enum

Public Enum ComboboxType
    FromLanguage
    ToLanguage
End Enum

''' <summary>
''' Flags of kernel32 SetErrorMode.
''' </summary>
<Flags()> _
Public Enum ErrorMode As Integer
    SEM_FAILCRITICALERRORS = &H1
    SEM_NOOPENFILEERRORBOX = &H8000
End Enum

''' <summary>
''' How ListItemSorter compares the rows; the values are those of ListItemSorter.Sort_Type. The
''' status of a row in the first column is its check box.
''' </summary>
Public Enum SortType
    NormalString = UtilityClasses.ListItemSorter.Sort_Type.Strings
    ByStatus = UtilityClasses.ListItemSorter.Sort_Type.YesNo
End Enum

''' <summary>
''' Command of the browser's ExecWB (OLECMDID).
''' </summary>
Public Enum BrowserExecFlags
    Zoom = 63
End Enum

''' <summary>
''' Option of the browser's ExecWB (OLECMDEXECOPT).
''' </summary>
Public Enum BrowserExecOption
    DontPromptUser = 2
End Enum

Namespace TranslationModels
    ''' <summary>
    ''' What to do with a file whose output exists. The single choices (Overwrite, Skip) are asked
    ''' again for the next file; OverwriteAll and SkipAll are kept for the rest of the run.
    ''' YesToAll (skip every existing output) and No (translate over it) are the same choices
    ''' under the names the folder translator uses, and Cancel is Abort.
    ''' </summary>
    Public Enum ExistingFileAction
        None
        Overwrite
        OverwriteAll
        Skip
        SkipAll
        Abort
        Cancel = Abort
        YesToAll = SkipAll
        No = OverwriteAll
    End Enum
End Namespace

Namespace WriteMode
    ''' <summary>
    ''' How a piece of text is written into the translated output.
    ''' </summary>
    Public Enum PlaceholderStyle
        TranslationFound
        Hash
        Percent
        SourceBold
        SourceItalic
        Token
    End Enum
End Namespace

Namespace Progress
    ''' <summary>
    ''' The part of the progress display that a progress report is for.
    ''' </summary>
    Public Enum ProgressStage
        None
        All
        BeginTimer
        BeginningTranslation
        CancelWork
        FileAndFolder
        FileProgressBar
        Others
        OverallProgressBar
        SingleFileProgressBar
        Start
        Translating
    End Enum
End Namespace
