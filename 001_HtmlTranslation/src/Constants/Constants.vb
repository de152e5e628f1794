''' <summary>
''' Constants of the program that the code uses by name, with or without the module name.
''' </summary>
Public Module Constants

#Region "Paths and access checks"
    ''' <summary>
    ''' Output folder for a drive-root source: {0} is the drive letter, {1} the folder name.
    ''' </summary>
    Public Const LANGUAGE_FOLDER_DRIVE As String = "{0}_{1}"
    ''' <summary>Part of the ArgumentException message for a path given as a URI.</summary>
    Public Const NOT_VALID_FORMATS As String = "URI formats are not supported"
    ''' <summary>Part of the ArgumentException message for a path with illegal characters.</summary>
    Public Const INVALID_FORMATS As String = "Illegal characters in path"
    ''' <summary>Start of the IOException message for a file that cannot be found.</summary>
    Public Const ERROR_FORMAT_FILE_NOT_FOUND As String = "Could not find file"
    Public Const C_DRIVE_PATH As String = "C:\"
    ''' <summary>Account names as the access rules give them (NTAccount).</summary>
    Public Const USER_SID_EVERYONE As String = "Everyone"
    Public Const USER_SID_BUILTINUSERS As String = "BUILTIN\Users"
    ''' <summary>A path segment made of nothing but this text (e.g. "..") is not valid.</summary>
    Public Const INVALID_PATH As String = "."
    Public Const BACK_SLASH As String = "\"
    Public Const PROCESS_RUNNING_EXCEPTION_MSG As String = "The process cannot access the file because it is being used by another process."
    ''' <summary>File created and deleted again to probe write access; appended to a folder path.</summary>
    Public Const TEMP_TEXT_FILE_NAME As String = "\TempText.txt"
#End Region

#Region "Summary in Notepad and tokens"
    Public Const C_NOTEPAD As String = "notepad.exe"
    Public Const C_EDIT As String = "Edit"
    ''' <summary>{0} opening tag, {1} text, {2} closing tag.</summary>
    Public Const P_INVISIBLE_TOKEN As String = "{0}{1}{2}"
    Public Const T_TAG_PREFIX As String = "<"
    Public Const T_TAG_SUFFIX As String = ">"
    Public Const T_CLOSE_TAG_PREFIX As String = "</"
#End Region

#Region "Translated text"
    ''' <summary>Line break as the translation service gives it back.</summary>
    Public Const Crlf As String = " CRLF "
    ''' <summary>Escaped line break as the translation service gives it back.</summary>
    Public Const slashCrlf As String = " \r\n "
    Public Const greaterThanSymbol As String = ">"
    Public Const greaterThanText As String = "&gt;"
    Public Const lessThanSymbol As String = "<"
    Public Const lessThanText As String = "&lt;"
    ''' <summary>{0} segment kind, {1} tag id, {2} segment kind.</summary>
    Public Const htmlTags As String = "{0}{1}{2}"
    Public Const wordSegment As String = "b"
    Public Const italicSegment As String = "i"
    Public Const FileChmExtension As String = ".chm"
    ''' <summary>Number of the next saved page of a URL translation.</summary>
    Public translateUrlFileCount As Integer
#End Region

#Region "Main form"
    ''' <summary>Appended to a control's name to give the resource name of its text.</summary>
    Public Const TextResourceSuffix As String = ".Text"
    ''' <summary>Tool strip item left alone when the language changes.</summary>
    Public Const UpdateAvailableItemName As String = "tbarUpdateAvailable"
    Public Const STR_BINGSTARTPAGEURL As String = "http://localhost/"
    Public Const STR_CLIENTDB_NAME As String = "ClientDB.fdb"
    Public Const STR_WORKINGDB_NAME As String = "WorkingDB.sql"
    Public Const STR_EMPTY As String = ""
    Public Const STR_EXCEPTION_GIT_WEBBROWSER_LOAD_URL As String = "The start page could not be loaded: "
    Public Const STR_ID As String = "Id"
    Public Const STR_LANGUAGENAME As String = "Name"
    Public Const STR_LANGUAGECODE As String = "Code"
    Public Const STR_ISPURCHASED As String = "IsPurchased"
    Public Const STR_IS_EXPIRED As String = "IsExpired"
#End Region

End Module
