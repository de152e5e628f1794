''' <summary>
''' Texts of the file list.
''' </summary>
Public Class MessageDialogText
    Public Const LanguageNotSupported As String = "Language not supported"
    ''' <summary>{0} label, {1} count (also label and pattern of a file filter).</summary>
    Public Const NoOfFilesLoadedTextFormat As String = "{0} {1}"
    Public Const SourceFileColumn As String = "Source: "
    ''' <summary>{0} status, {1} detail.</summary>
    Public Const StatusFormat As String = "{0}: {1}"
    Public Const TranslatedFileColumn As String = "Translated: "
End Class

Public Class ApplicationText
    Public Const LanguageUnknown As String = "Language unknown"
End Class

Public Class ConstantsString
    Public Const File As String = "File"
    ''' <summary>{0} message, {1} affected languages, {2} supported file types.</summary>
    Public Const NoFilesToTranslate As String = "{0} {1}. {2}"
    Public Const affectedLanguages As String = "for the selected languages"
    ''' <summary>Results of a language detection that found no language.</summary>
    Public Const NotIdentified As String = "Unknown"
    Public Const NotDetermined As String = "Auto"
End Class

Public Class Program
    ''' <summary>Product name shown in messages.</summary>
    Public Const SiteTranslator As String = "HTML Translator"
End Class

''' <summary>
''' Language names that mark a folder problem in the file list.
''' </summary>
Public Class ColumnNames
    Public Const FolderNotFound As String = "FolderNotFound"
    Public Const SourceFolderEmpty As String = "SourceFolderEmpty"
End Class

Public Class FileFormat
    ''' <summary>Recent-profiles list in the data store.</summary>
    Public Const recentProfilesListFilename As String = "RecentProfiles.xml"
End Class

''' <summary>
''' Progress messages of a translation.
''' </summary>
Public Class rmCommonStrings
    ''' <summary>{0} Translating, {1} file, {2} on, {3} pass, {4} pass number, {5} of, {6} passes.</summary>
    Public Const msg_Translating_X_on_Y_File_Z_Of_Total_A_PleaseWait_B_C As String = "{0} {1} {2} {3} {4} {5} {6}. Please wait..."
    ''' <summary>{0} Translating, {1} URL, {2} pass, {3} pass number, {4} of, {5} passes.</summary>
    Public Const msg_SpiderTranslating_X_From_Y_Into_Z_PleaseWait_A_B_C As String = "{0} {1}, {2} {3} {4} {5}. Please wait..."
End Class
