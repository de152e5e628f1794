Namespace AppResources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Strings2

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Strings2", GetType(Strings2).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Access to the selected folder is denied. Please choose another folder..
        '''</summary>
        Friend Shared ReadOnly Property Message2() As String
            Get
                Return ResourceManager.GetString("Message2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to To translate without limits, buy the full version..
        '''</summary>
        Friend Shared ReadOnly Property Message4() As String
            Get
                Return ResourceManager.GetString("Message4", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add Files.
        '''</summary>
        Friend Shared ReadOnly Property Message7() As String
            Get
                Return ResourceManager.GetString("Message7", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No Files to Translate.
        '''</summary>
        Friend Shared ReadOnly Property Message8() As String
            Get
                Return ResourceManager.GetString("Message8", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Adding files to the list. Please wait....
        '''</summary>
        Friend Shared ReadOnly Property Message11() As String
            Get
                Return ResourceManager.GetString("Message11", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to remove all files from the list?.
        '''</summary>
        Friend Shared ReadOnly Property Message13() As String
            Get
                Return ResourceManager.GetString("Message13", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to remove the selected files from the list?.
        '''</summary>
        Friend Shared ReadOnly Property Message14() As String
            Get
                Return ResourceManager.GetString("Message14", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Back.
        '''</summary>
        Friend Shared ReadOnly Property Message15() As String
            Get
                Return ResourceManager.GetString("Message15", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy the full version online now..
        '''</summary>
        Friend Shared ReadOnly Property Message19() As String
            Get
                Return ResourceManager.GetString("Message19", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cancel.
        '''</summary>
        Friend Shared ReadOnly Property Message20() As String
            Get
                Return ResourceManager.GetString("Message20", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The profile "{0}" could not be loaded by {1}. The file may be damaged or not a profile. Do you want ....
        '''</summary>
        Friend Shared ReadOnly Property Message21() As String
            Get
                Return ResourceManager.GetString("Message21", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The page could not be loaded..
        '''</summary>
        Friend Shared ReadOnly Property Message22() As String
            Get
                Return ResourceManager.GetString("Message22", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The program is already running..
        '''</summary>
        Friend Shared ReadOnly Property Message29() As String
            Get
                Return ResourceManager.GetString("Message29", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to To translate all pages of a folder from English into French and German:.
        '''</summary>
        Friend Shared ReadOnly Property Message30() As String
            Get
                Return ResourceManager.GetString("Message30", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Connection Error.
        '''</summary>
        Friend Shared ReadOnly Property Message34() As String
            Get
                Return ResourceManager.GetString("Message34", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The translation service could not be reached.{0}Please check your network connection and try again..
        '''</summary>
        Friend Shared ReadOnly Property Message35() As String
            Get
                Return ResourceManager.GetString("Message35", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Continue Trial.
        '''</summary>
        Friend Shared ReadOnly Property Message36() As String
            Get
                Return ResourceManager.GetString("Message36", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} is translating. Do you want to stop the translation?.
        '''</summary>
        Friend Shared ReadOnly Property Message37() As String
            Get
                Return ResourceManager.GetString("Message37", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stop Translation.
        '''</summary>
        Friend Shared ReadOnly Property Message38() As String
            Get
                Return ResourceManager.GetString("Message38", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copy Failed.
        '''</summary>
        Friend Shared ReadOnly Property Message39() As String
            Get
                Return ResourceManager.GetString("Message39", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The local database is not available. Please make sure the database server is running..
        '''</summary>
        Friend Shared ReadOnly Property Message44() As String
            Get
                Return ResourceManager.GetString("Message44", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Deactivate.
        '''</summary>
        Friend Shared ReadOnly Property Message46() As String
            Get
                Return ResourceManager.GetString("Message46", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to (the language names are those listed below).
        '''</summary>
        Friend Shared ReadOnly Property Message47() As String
            Get
                Return ResourceManager.GetString("Message47", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The folder "{0}" was not found..
        '''</summary>
        Friend Shared ReadOnly Property Message48() As String
            Get
                Return ResourceManager.GetString("Message48", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Find Tags.
        '''</summary>
        Friend Shared ReadOnly Property Message52() As String
            Get
                Return ResourceManager.GetString("Message52", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Find Words.
        '''</summary>
        Friend Shared ReadOnly Property Message53() As String
            Get
                Return ResourceManager.GetString("Message53", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter Serial Number....
        '''</summary>
        Friend Shared ReadOnly Property Message54() As String
            Get
                Return ResourceManager.GetString("Message54", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the serial number you received when you bought the program..
        '''</summary>
        Friend Shared ReadOnly Property Message55() As String
            Get
                Return ResourceManager.GetString("Message55", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter serial number.
        '''</summary>
        Friend Shared ReadOnly Property Message56() As String
            Get
                Return ResourceManager.GetString("Message56", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The page has errors or access to it is forbidden..
        '''</summary>
        Friend Shared ReadOnly Property Message61() As String
            Get
                Return ResourceManager.GetString("Message61", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No Files to Translate.
        '''</summary>
        Friend Shared ReadOnly Property Message62() As String
            Get
                Return ResourceManager.GetString("Message62", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Supported languages:.
        '''</summary>
        Friend Shared ReadOnly Property Message63() As String
            Get
                Return ResourceManager.GetString("Message63", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The translation server is busy. Please try again later..
        '''</summary>
        Friend Shared ReadOnly Property Message70() As String
            Get
                Return ResourceManager.GetString("Message70", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File not readable.
        '''</summary>
        Friend Shared ReadOnly Property Message71() As String
            Get
                Return ResourceManager.GetString("Message71", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file "{0}" does not exist or could not be copied..
        '''</summary>
        Friend Shared ReadOnly Property Message72() As String
            Get
                Return ResourceManager.GetString("Message72", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file "{0}" was not found..
        '''</summary>
        Friend Shared ReadOnly Property Message73() As String
            Get
                Return ResourceManager.GetString("Message73", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file could not be read..
        '''</summary>
        Friend Shared ReadOnly Property Message75() As String
            Get
                Return ResourceManager.GetString("Message75", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Filter not supported.
        '''</summary>
        Friend Shared ReadOnly Property Message76() As String
            Get
                Return ResourceManager.GetString("Message76", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Source:.
        '''</summary>
        Friend Shared ReadOnly Property Message77() As String
            Get
                Return ResourceManager.GetString("Message77", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Find and Replace.
        '''</summary>
        Friend Shared ReadOnly Property Message82() As String
            Get
                Return ResourceManager.GetString("Message82", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Find.
        '''</summary>
        Friend Shared ReadOnly Property Message85() As String
            Get
                Return ResourceManager.GetString("Message85", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The server rejected the request.{0}Please check your firewall and proxy settings..
        '''</summary>
        Friend Shared ReadOnly Property Message88() As String
            Get
                Return ResourceManager.GetString("Message88", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Language(s).
        '''</summary>
        Friend Shared ReadOnly Property Message90() As String
            Get
                Return ResourceManager.GetString("Message90", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The languages to translate into, separated by semicolons..
        '''</summary>
        Friend Shared ReadOnly Property Message91() As String
            Get
                Return ResourceManager.GetString("Message91", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Forward.
        '''</summary>
        Friend Shared ReadOnly Property Message92() As String
            Get
                Return ResourceManager.GetString("Message92", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language is not supported..
        '''</summary>
        Friend Shared ReadOnly Property Message96() As String
            Get
                Return ResourceManager.GetString("Message96", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Go.
        '''</summary>
        Friend Shared ReadOnly Property Message104() As String
            Get
                Return ResourceManager.GetString("Message104", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to History.
        '''</summary>
        Friend Shared ReadOnly Property Message105() As String
            Get
                Return ResourceManager.GetString("Message105", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {1} "C:\My Site" -fromlanguage English -tolanguage French -destination "C:\Translated"{0}translates ....
        '''</summary>
        Friend Shared ReadOnly Property Message107() As String
            Get
                Return ResourceManager.GetString("Message107", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The program could not continue because of a problem with the system. Please restart it..
        '''</summary>
        Friend Shared ReadOnly Property Message109() As String
            Get
                Return ResourceManager.GetString("Message109", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Notice.
        '''</summary>
        Friend Shared ReadOnly Property Message110() As String
            Get
                Return ResourceManager.GetString("Message110", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The destination folder is not valid or cannot be written to..
        '''</summary>
        Friend Shared ReadOnly Property Message111() As String
            Get
                Return ResourceManager.GetString("Message111", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file type is not supported. .
        '''</summary>
        Friend Shared ReadOnly Property Message112() As String
            Get
                Return ResourceManager.GetString("Message112", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The source and target languages are the same..
        '''</summary>
        Friend Shared ReadOnly Property Message113() As String
            Get
                Return ResourceManager.GetString("Message113", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wrong File Type.
        '''</summary>
        Friend Shared ReadOnly Property Message116() As String
            Get
                Return ResourceManager.GetString("Message116", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The source language is not valid..
        '''</summary>
        Friend Shared ReadOnly Property Message117() As String
            Get
                Return ResourceManager.GetString("Message117", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The source path cannot be read..
        '''</summary>
        Friend Shared ReadOnly Property Message118() As String
            Get
                Return ResourceManager.GetString("Message118", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The target language is not valid..
        '''</summary>
        Friend Shared ReadOnly Property Message119() As String
            Get
                Return ResourceManager.GetString("Message119", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The address is not a valid URL..
        '''</summary>
        Friend Shared ReadOnly Property Message121() As String
            Get
                Return ResourceManager.GetString("Message121", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language of the source could not be identified..
        '''</summary>
        Friend Shared ReadOnly Property Message122() As String
            Get
                Return ResourceManager.GetString("Message122", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This language pair is not included in your licence. To translate it, see {0}..
        '''</summary>
        Friend Shared ReadOnly Property Message123() As String
            Get
                Return ResourceManager.GetString("Message123", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Language unknown.
        '''</summary>
        Friend Shared ReadOnly Property Message125() As String
            Get
                Return ResourceManager.GetString("Message125", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to licence.
        '''</summary>
        Friend Shared ReadOnly Property Message127() As String
            Get
                Return ResourceManager.GetString("Message127", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your Licence.
        '''</summary>
        Friend Shared ReadOnly Property Message128() As String
            Get
                Return ResourceManager.GetString("Message128", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy the full version to translate without limits..
        '''</summary>
        Friend Shared ReadOnly Property Message129() As String
            Get
                Return ResourceManager.GetString("Message129", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to (the trial version translates only the first 5 pages).
        '''</summary>
        Friend Shared ReadOnly Property Message130() As String
            Get
                Return ResourceManager.GetString("Message130", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your licence does not include this language..
        '''</summary>
        Friend Shared ReadOnly Property Message131() As String
            Get
                Return ResourceManager.GetString("Message131", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The trial version translates only the first 5 pages..
        '''</summary>
        Friend Shared ReadOnly Property Message132() As String
            Get
                Return ResourceManager.GetString("Message132", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Trial Version.
        '''</summary>
        Friend Shared ReadOnly Property Message133() As String
            Get
                Return ResourceManager.GetString("Message133", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translated File.
        '''</summary>
        Friend Shared ReadOnly Property Message134() As String
            Get
                Return ResourceManager.GetString("Message134", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Target Language.
        '''</summary>
        Friend Shared ReadOnly Property Message135() As String
            Get
                Return ResourceManager.GetString("Message135", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File.
        '''</summary>
        Friend Shared ReadOnly Property Message136() As String
            Get
                Return ResourceManager.GetString("Message136", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Source Language.
        '''</summary>
        Friend Shared ReadOnly Property Message137() As String
            Get
                Return ResourceManager.GetString("Message137", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Status.
        '''</summary>
        Friend Shared ReadOnly Property Message138() As String
            Get
                Return ResourceManager.GetString("Message138", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to none selected.
        '''</summary>
        Friend Shared ReadOnly Property Message151() As String
            Get
                Return ResourceManager.GetString("Message151", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no files to translate.
        '''</summary>
        Friend Shared ReadOnly Property Message153() As String
            Get
                Return ResourceManager.GetString("Message153", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The search text was not found..
        '''</summary>
        Friend Shared ReadOnly Property Message155() As String
            Get
                Return ResourceManager.GetString("Message155", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The languages {0} and {1} are included automatically..
        '''</summary>
        Friend Shared ReadOnly Property Message156() As String
            Get
                Return ResourceManager.GetString("Message156", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Folder not found.
        '''</summary>
        Friend Shared ReadOnly Property Message160() As String
            Get
                Return ResourceManager.GetString("Message160", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Selected files:.
        '''</summary>
        Friend Shared ReadOnly Property Message161() As String
            Get
                Return ResourceManager.GetString("Message161", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File Not Found.
        '''</summary>
        Friend Shared ReadOnly Property Message162() As String
            Get
                Return ResourceManager.GetString("Message162", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Folder Error.
        '''</summary>
        Friend Shared ReadOnly Property Message163() As String
            Get
                Return ResourceManager.GetString("Message163", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Source File Not Found.
        '''</summary>
        Friend Shared ReadOnly Property Message164() As String
            Get
                Return ResourceManager.GetString("Message164", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translated File Not Found.
        '''</summary>
        Friend Shared ReadOnly Property Message166() As String
            Get
                Return ResourceManager.GetString("Message166", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to (a file or a folder).
        '''</summary>
        Friend Shared ReadOnly Property Message168() As String
            Get
                Return ResourceManager.GetString("Message168", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The path of the file or folder to translate..
        '''</summary>
        Friend Shared ReadOnly Property Message169() As String
            Get
                Return ResourceManager.GetString("Message169", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Overall progress.
        '''</summary>
        Friend Shared ReadOnly Property Message172() As String
            Get
                Return ResourceManager.GetString("Message172", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Usage:.
        '''</summary>
        Friend Shared ReadOnly Property Message173() As String
            Get
                Return ResourceManager.GetString("Message173", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PDF documents cannot be translated..
        '''</summary>
        Friend Shared ReadOnly Property Message174() As String
            Get
                Return ResourceManager.GetString("Message174", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The profile "{0}" was not found by {1}. Do you want to remove it from the list of recent profiles?.
        '''</summary>
        Friend Shared ReadOnly Property Message176() As String
            Get
                Return ResourceManager.GetString("Message176", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy both languages to translate between them..
        '''</summary>
        Friend Shared ReadOnly Property Message177() As String
            Get
                Return ResourceManager.GetString("Message177", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy the full version by phone..
        '''</summary>
        Friend Shared ReadOnly Property Message178() As String
            Get
                Return ResourceManager.GetString("Message178", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy the language to translate it..
        '''</summary>
        Friend Shared ReadOnly Property Message180() As String
            Get
                Return ResourceManager.GetString("Message180", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to the end of its subscription period.
        '''</summary>
        Friend Shared ReadOnly Property Message182() As String
            Get
                Return ResourceManager.GetString("Message182", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter the address of a web page and click Translate..
        '''</summary>
        Friend Shared ReadOnly Property Message186() As String
            Get
                Return ResourceManager.GetString("Message186", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No entry contains the search text..
        '''</summary>
        Friend Shared ReadOnly Property Message187() As String
            Get
                Return ResourceManager.GetString("Message187", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Refresh.
        '''</summary>
        Friend Shared ReadOnly Property Message188() As String
            Get
                Return ResourceManager.GetString("Message188", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The program cannot be shown in this language..
        '''</summary>
        Friend Shared ReadOnly Property Message189() As String
            Get
                Return ResourceManager.GetString("Message189", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Remove Files.
        '''</summary>
        Friend Shared ReadOnly Property Message190() As String
            Get
                Return ResourceManager.GetString("Message190", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Renew Your Licence.
        '''</summary>
        Friend Shared ReadOnly Property Message191() As String
            Get
                Return ResourceManager.GetString("Message191", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Confirm.
        '''</summary>
        Friend Shared ReadOnly Property Message192() As String
            Get
                Return ResourceManager.GetString("Message192", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The profile has changed.{0}Do you want to save it before closing?.
        '''</summary>
        Friend Shared ReadOnly Property Message199() As String
            Get
                Return ResourceManager.GetString("Message199", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Profile.
        '''</summary>
        Friend Shared ReadOnly Property Message201() As String
            Get
                Return ResourceManager.GetString("Message201", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No more occurrences of {0} were found. Do you want to search again from the beginning?.
        '''</summary>
        Friend Shared ReadOnly Property Message203() As String
            Get
                Return ResourceManager.GetString("Message203", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No file in the list is checked.{0}Do you want to check all files and translate them?.
        '''</summary>
        Friend Shared ReadOnly Property Message204() As String
            Get
                Return ResourceManager.GetString("Message204", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No File Checked.
        '''</summary>
        Friend Shared ReadOnly Property Message205() As String
            Get
                Return ResourceManager.GetString("Message205", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select the folder to translate..
        '''</summary>
        Friend Shared ReadOnly Property Message211() As String
            Get
                Return ResourceManager.GetString("Message211", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Open Profile.
        '''</summary>
        Friend Shared ReadOnly Property Message212() As String
            Get
                Return ResourceManager.GetString("Message212", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please select proper source and target languages..
        '''</summary>
        Friend Shared ReadOnly Property Message216() As String
            Get
                Return ResourceManager.GetString("Message216", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected file is not a profile..
        '''</summary>
        Friend Shared ReadOnly Property Message218() As String
            Get
                Return ResourceManager.GetString("Message218", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language or languages to translate into, e.g. French or French;German..
        '''</summary>
        Friend Shared ReadOnly Property Message222() As String
            Get
                Return ResourceManager.GetString("Message222", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Supported file types: .htm, .html, .asp, .aspx, .ascx, .php, .jsp, .xml, .resx, .xlf, .chm..
        '''</summary>
        Friend Shared ReadOnly Property Message223() As String
            Get
                Return ResourceManager.GetString("Message223", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy {0} to {1}.
        '''</summary>
        Friend Shared ReadOnly Property Message231() As String
            Get
                Return ResourceManager.GetString("Message231", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Buy {0}.
        '''</summary>
        Friend Shared ReadOnly Property Message233() As String
            Get
                Return ResourceManager.GetString("Message233", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Loading languages. Please wait....
        '''</summary>
        Friend Shared ReadOnly Property Message234() As String
            Get
                Return ResourceManager.GetString("Message234", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to open a file.
        '''</summary>
        Friend Shared ReadOnly Property Message235() As String
            Get
                Return ResourceManager.GetString("Message235", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stop Translation.
        '''</summary>
        Friend Shared ReadOnly Property Message237() As String
            Get
                Return ResourceManager.GetString("Message237", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A translation is running. Please wait until it has finished. {0}.
        '''</summary>
        Friend Shared ReadOnly Property Message238() As String
            Get
                Return ResourceManager.GetString("Message238", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A translation is running. Please stop it first. {0}.
        '''</summary>
        Friend Shared ReadOnly Property Message241() As String
            Get
                Return ResourceManager.GetString("Message241", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A translation is running. Do you want to stop it and exit?.
        '''</summary>
        Friend Shared ReadOnly Property Message242() As String
            Get
                Return ResourceManager.GetString("Message242", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Exit.
        '''</summary>
        Friend Shared ReadOnly Property Message247() As String
            Get
                Return ResourceManager.GetString("Message247", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to .
        '''</summary>
        Friend Shared ReadOnly Property Message248() As String
            Get
                Return ResourceManager.GetString("Message248", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to All Files (*.*).
        '''</summary>
        Friend Shared ReadOnly Property Message249() As String
            Get
                Return ResourceManager.GetString("Message249", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to pass.
        '''</summary>
        Friend Shared ReadOnly Property Message250() As String
            Get
                Return ResourceManager.GetString("Message250", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The page could not be reached. Please check your firewall and proxy settings..
        '''</summary>
        Friend Shared ReadOnly Property Message252() As String
            Get
                Return ResourceManager.GetString("Message252", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to on.
        '''</summary>
        Friend Shared ReadOnly Property Message254() As String
            Get
                Return ResourceManager.GetString("Message254", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No network connection is available..
        '''</summary>
        Friend Shared ReadOnly Property Message255() As String
            Get
                Return ResourceManager.GetString("Message255", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to of.
        '''</summary>
        Friend Shared ReadOnly Property Message257() As String
            Get
                Return ResourceManager.GetString("Message257", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Profile Not Found.
        '''</summary>
        Friend Shared ReadOnly Property Message258() As String
            Get
                Return ResourceManager.GetString("Message258", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translating.
        '''</summary>
        Friend Shared ReadOnly Property Message259() As String
            Get
                Return ResourceManager.GetString("Message259", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please select a language..
        '''</summary>
        Friend Shared ReadOnly Property Message260() As String
            Get
                Return ResourceManager.GetString("Message260", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Source file.
        '''</summary>
        Friend Shared ReadOnly Property Message262() As String
            Get
                Return ResourceManager.GetString("Message262", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translated file.
        '''</summary>
        Friend Shared ReadOnly Property Message263() As String
            Get
                Return ResourceManager.GetString("Message263", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation aborted.
        '''</summary>
        Friend Shared ReadOnly Property Message265() As String
            Get
                Return ResourceManager.GetString("Message265", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The translation server is busy. Please try again later..
        '''</summary>
        Friend Shared ReadOnly Property Message266() As String
            Get
                Return ResourceManager.GetString("Message266", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation summary.
        '''</summary>
        Friend Shared ReadOnly Property Message267() As String
            Get
                Return ResourceManager.GetString("Message267", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The profile could not be deleted..
        '''</summary>
        Friend Shared ReadOnly Property Message268() As String
            Get
                Return ResourceManager.GetString("Message268", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The website is not responding..
        '''</summary>
        Friend Shared ReadOnly Property Message270() As String
            Get
                Return ResourceManager.GetString("Message270", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Language codes:.
        '''</summary>
        Friend Shared ReadOnly Property Message271() As String
            Get
                Return ResourceManager.GetString("Message271", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no files in the list. Do you want to add files to translate?.
        '''</summary>
        Friend Shared ReadOnly Property Message276() As String
            Get
                Return ResourceManager.GetString("Message276", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The text "{0}" already exists in the translation memory..
        '''</summary>
        Friend Shared ReadOnly Property Message277() As String
            Get
                Return ResourceManager.GetString("Message277", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The text "{0}" already exists among the deleted entries..
        '''</summary>
        Friend Shared ReadOnly Property Message278() As String
            Get
                Return ResourceManager.GetString("Message278", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ....
        '''</summary>
        Friend Shared ReadOnly Property Message279() As String
            Get
                Return ResourceManager.GetString("Message279", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total files:.
        '''</summary>
        Friend Shared ReadOnly Property Message283() As String
            Get
                Return ResourceManager.GetString("Message283", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language of the source files..
        '''</summary>
        Friend Shared ReadOnly Property Message285() As String
            Get
                Return ResourceManager.GetString("Message285", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translate.
        '''</summary>
        Friend Shared ReadOnly Property Message286() As String
            Get
                Return ResourceManager.GetString("Message286", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;language&gt;.
        '''</summary>
        Friend Shared ReadOnly Property Message288() As String
            Get
                Return ResourceManager.GetString("Message288", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translating: .
        '''</summary>
        Friend Shared ReadOnly Property Message289() As String
            Get
                Return ResourceManager.GetString("Message289", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Folder:.
        '''</summary>
        Friend Shared ReadOnly Property Message290() As String
            Get
                Return ResourceManager.GetString("Message290", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation Server Error.
        '''</summary>
        Friend Shared ReadOnly Property Message292() As String
            Get
                Return ResourceManager.GetString("Message292", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation finished..
        '''</summary>
        Friend Shared ReadOnly Property Message294() As String
            Get
                Return ResourceManager.GetString("Message294", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation finished with the trial version..
        '''</summary>
        Friend Shared ReadOnly Property Message297() As String
            Get
                Return ResourceManager.GetString("Message297", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The profile could not be saved.{0}Do you want to close anyway?.
        '''</summary>
        Friend Shared ReadOnly Property Message299() As String
            Get
                Return ResourceManager.GetString("Message299", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to or upgrade.
        '''</summary>
        Friend Shared ReadOnly Property Message303() As String
            Get
                Return ResourceManager.GetString("Message303", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The encoding of the page is not supported..
        '''</summary>
        Friend Shared ReadOnly Property Message305() As String
            Get
                Return ResourceManager.GetString("Message305", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Connecting to the translation service....
        '''</summary>
        Friend Shared ReadOnly Property Message307() As String
            Get
                Return ResourceManager.GetString("Message307", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} To buy more languages, see {1}..
        '''</summary>
        Friend Shared ReadOnly Property Message310() As String
            Get
                Return ResourceManager.GetString("Message310", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The trial version translates only the first 5 pages. To buy the full version, see {0}..
        '''</summary>
        Friend Shared ReadOnly Property Message311() As String
            Get
                Return ResourceManager.GetString("Message311", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ready.
        '''</summary>
        Friend Shared ReadOnly Property Message312() As String
            Get
                Return ResourceManager.GetString("Message312", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to buy this language pair.
        '''</summary>
        Friend Shared ReadOnly Property Message318() As String
            Get
                Return ResourceManager.GetString("Message318", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The folder the translated files are written to.{0}Example: {1} ... -destination "C:\Translated".
        '''</summary>
        Friend Shared ReadOnly Property DestinationHelp() As String
            Get
                Return ResourceManager.GetString("DestinationHelp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error.
        '''</summary>
        Friend Shared ReadOnly Property ErrorCaption() As String
            Get
                Return ResourceManager.GetString("ErrorCaption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file already exists in the destination folder. Do you want to replace it?.
        '''</summary>
        Friend Shared ReadOnly Property FileExistsPrompt() As String
            Get
                Return ResourceManager.GetString("FileExistsPrompt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Language.
        '''</summary>
        Friend Shared ReadOnly Property Language() As String
            Get
                Return ResourceManager.GetString("Language", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language is not supported..
        '''</summary>
        Friend Shared ReadOnly Property LanguageNotSupported() As String
            Get
                Return ResourceManager.GetString("LanguageNotSupported", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to English.
        '''</summary>
        Friend Shared ReadOnly Property Language_Id() As String
            Get
                Return ResourceManager.GetString("Language_Id", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Profile Not Loaded.
        '''</summary>
        Friend Shared ReadOnly Property LoadProfileFailedCaption() As String
            Get
                Return ResourceManager.GetString("LoadProfileFailedCaption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no files to translate..
        '''</summary>
        Friend Shared ReadOnly Property NoFilesToTranslate() As String
            Get
                Return ResourceManager.GetString("NoFilesToTranslate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add Files.
        '''</summary>
        Friend Shared ReadOnly Property OpenFileTitle() As String
            Get
                Return ResourceManager.GetString("OpenFileTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Save Summary.
        '''</summary>
        Friend Shared ReadOnly Property SaveSummary() As String
            Get
                Return ResourceManager.GetString("SaveSummary", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language {0} is included automatically..
        '''</summary>
        Friend Shared ReadOnly Property SingleLanguageIncludes() As String
            Get
                Return ResourceManager.GetString("SingleLanguageIncludes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Words to Exclude.
        '''</summary>
        Friend Shared ReadOnly Property WordsToExclude() As String
            Get
                Return ResourceManager.GetString("WordsToExclude", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Tags to Exclude.
        '''</summary>
        Friend Shared ReadOnly Property TagsToExclude() As String
            Get
                Return ResourceManager.GetString("TagsToExclude", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a word that is not to be translated:.
        '''</summary>
        Friend Shared ReadOnly Property EnterWordToExclude() As String
            Get
                Return ResourceManager.GetString("EnterWordToExclude", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enter a tag whose text is not to be translated, e.g. code:.
        '''</summary>
        Friend Shared ReadOnly Property EnterTagToExclude() As String
            Get
                Return ResourceManager.GetString("EnterTagToExclude", resourceCulture)
            End Get
        End Property
    End Class

End Namespace
