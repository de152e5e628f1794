Namespace AppText

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class ImageResources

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ImageResources", GetType(ImageResources).Assembly)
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
        '''  Looks up a localized string similar to |*.*.
        '''</summary>
        Friend Shared ReadOnly Property AllFilesFilterFormat() As String
            Get
                Return ResourceManager.GetString("AllFilesFilterFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend Shared ReadOnly Property ApplicationIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ApplicationIcon", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property BackImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BackImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to HtmlTranslation.
        '''</summary>
        Friend Shared ReadOnly Property CommandName() As String
            Get
                Return ResourceManager.GetString("CommandName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -destination.
        '''</summary>
        Friend Shared ReadOnly Property DestinationSwitch() As String
            Get
                Return ResourceManager.GetString("DestinationSwitch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Drive.
        '''</summary>
        Friend Shared ReadOnly Property DriveLetterFolderName() As String
            Get
                Return ResourceManager.GetString("DriveLetterFolderName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to en-US.
        '''</summary>
        Friend Shared ReadOnly Property EnUsFolderName() As String
            Get
                Return ResourceManager.GetString("EnUsFolderName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Example.
        '''</summary>
        Friend Shared ReadOnly Property ExampleSwitch() As String
            Get
                Return ResourceManager.GetString("ExampleSwitch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property FileStatusImage1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileStatusImage1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property FileStatusImage2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileStatusImage2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property FileStatusImage3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileStatusImage3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property FileStatusImage4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FileStatusImage4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -fromlanguage.
        '''</summary>
        Friend Shared ReadOnly Property FirstOption() As String
            Get
                Return ResourceManager.GetString("FirstOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ForwardImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ForwardImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The language of the source files, e.g. English..
        '''</summary>
        Friend Shared ReadOnly Property FromLanguageDescription() As String
            Get
                Return ResourceManager.GetString("FromLanguageDescription", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -fromlanguage.
        '''</summary>
        Friend Shared ReadOnly Property FromSwitch() As String
            Get
                Return ResourceManager.GetString("FromSwitch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property GoImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GoImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to /?.
        '''</summary>
        Friend Shared ReadOnly Property HelpOption1() As String
            Get
                Return ResourceManager.GetString("HelpOption1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -?.
        '''</summary>
        Friend Shared ReadOnly Property HelpOption2() As String
            Get
                Return ResourceManager.GetString("HelpOption2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -help.
        '''</summary>
        Friend Shared ReadOnly Property HelpOption3() As String
            Get
                Return ResourceManager.GetString("HelpOption3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property HistoryImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HistoryImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to IsSupported.
        '''</summary>
        Friend Shared ReadOnly Property IsSupportedColumn() As String
            Get
                Return ResourceManager.GetString("IsSupportedColumn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Languages and their codes:.
        '''</summary>
        Friend Shared ReadOnly Property LanguageCodeSupportedTitle() As String
            Get
                Return ResourceManager.GetString("LanguageCodeSupportedTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuAddImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuAddImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuGeneralSettingImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuGeneralSettingImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuHelpImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuHelpImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuNewProfileImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuNewProfileImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuOpenProfileImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuOpenProfileImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuSaveProfileImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuSaveProfileImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuTagsToExcludeImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuTagsToExcludeImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuTranslateImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuTranslateImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuViewImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuViewImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property MenuWordsToExcludeImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MenuWordsToExcludeImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -m.
        '''</summary>
        Friend Shared ReadOnly Property MessageOption() As String
            Get
                Return ResourceManager.GetString("MessageOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend Shared ReadOnly Property NameColumn() As String
            Get
                Return ResourceManager.GetString("NameColumn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The file or folder to translate, e.g. "C:\My Site"..
        '''</summary>
        Friend Shared ReadOnly Property PathDescription() As String
            Get
                Return ResourceManager.GetString("PathDescription", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to .prf.
        '''</summary>
        Friend Shared ReadOnly Property ProfileExtension() As String
            Get
                Return ResourceManager.GetString("ProfileExtension", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Profiles (*.prf)|*.prf.
        '''</summary>
        Friend Shared ReadOnly Property ProfilesFilter() As String
            Get
                Return ResourceManager.GetString("ProfilesFilter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Profile.
        '''</summary>
        Friend Shared ReadOnly Property RecentProfilesColumnName() As String
            Get
                Return ResourceManager.GetString("RecentProfilesColumnName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to RecentProfiles.
        '''</summary>
        Friend Shared ReadOnly Property RecentProfilesTableName() As String
            Get
                Return ResourceManager.GetString("RecentProfilesTableName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property RefreshImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RefreshImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -o.
        '''</summary>
        Friend Shared ReadOnly Property RunOption() As String
            Get
                Return ResourceManager.GetString("RunOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -tolanguage.
        '''</summary>
        Friend Shared ReadOnly Property SecondOption() As String
            Get
                Return ResourceManager.GetString("SecondOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -skipexisting.
        '''</summary>
        Friend Shared ReadOnly Property SkipExistingOption() As String
            Get
                Return ResourceManager.GetString("SkipExistingOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to &lt;source&gt;.
        '''</summary>
        Friend Shared ReadOnly Property SourceSwitch() As String
            Get
                Return ResourceManager.GetString("SourceSwitch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property StopImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StopImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -subdirectories.
        '''</summary>
        Friend Shared ReadOnly Property SubdirectoriesOption() As String
            Get
                Return ResourceManager.GetString("SubdirectoriesOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Give each language by its English name, as listed below..
        '''</summary>
        Friend Shared ReadOnly Property SupportedLanguageCodes() As String
            Get
                Return ResourceManager.GetString("SupportedLanguageCodes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -destination.
        '''</summary>
        Friend Shared ReadOnly Property ThirdOption() As String
            Get
                Return ResourceManager.GetString("ThirdOption", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  - .
        '''</summary>
        Friend Shared ReadOnly Property TitleSeparator() As String
            Get
                Return ResourceManager.GetString("TitleSeparator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -tolanguage.
        '''</summary>
        Friend Shared ReadOnly Property ToSwitch() As String
            Get
                Return ResourceManager.GetString("ToSwitch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarActivateImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarActivateImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarAddImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarAddImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarBuyNowImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarBuyNowImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarHelpImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarHelpImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarSettingsImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarSettingsImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarStopImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarStopImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarTagsToExcludeImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarTagsToExcludeImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarTranslateImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarTranslateImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarTranslationMemoryImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarTranslationMemoryImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarUpdateAvailableImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarUpdateAvailableImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property ToolbarWordsToExcludeImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolbarWordsToExcludeImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  (Trial Version).
        '''</summary>
        Friend Shared ReadOnly Property TrialVersionTitle() As String
            Get
                Return ResourceManager.GetString("TrialVersionTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property brefresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brefresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Class

End Namespace
