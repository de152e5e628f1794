Namespace AppResources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module ErrorTexts

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ErrorTexts", GetType(ErrorTexts).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Translation cancelled by the user..
        '''</summary>
        Friend ReadOnly Property TranslationCancelledByUser() As String
            Get
                Return ResourceManager.GetString("TranslationCancelledByUser", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stream was not readable.
        '''</summary>
        Friend ReadOnly Property ErrorFileNotReadable() As String
            Get
                Return ResourceManager.GetString("ErrorFileNotReadable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to is not a supported encoding name.
        '''</summary>
        Friend ReadOnly Property ErrorDuringMapBytes() As String
            Get
                Return ResourceManager.GetString("ErrorDuringMapBytes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The remote server returned an error.
        '''</summary>
        Friend ReadOnly Property ErrorTargetCodeAndBrowser() As String
            Get
                Return ResourceManager.GetString("ErrorTargetCodeAndBrowser", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There is not enough space on the disk.
        '''</summary>
        Friend ReadOnly Property disksSpaceLow() As String
            Get
                Return ResourceManager.GetString("disksSpaceLow", resourceCulture)
            End Get
        End Property
    End Module

End Namespace
