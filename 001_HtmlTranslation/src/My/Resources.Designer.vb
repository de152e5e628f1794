Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to Error.
        '''</summary>
        Friend ReadOnly Property strError() As String
            Get
                Return ResourceManager.GetString("strError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  ms.
        '''</summary>
        Friend ReadOnly Property strMS() As String
            Get
                Return ResourceManager.GetString("strMS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Only digits can be entered here..
        '''</summary>
        Friend ReadOnly Property strWrongKey() As String
            Get
                Return ResourceManager.GetString("strWrongKey", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The clipboard text is not a number and cannot be pasted here..
        '''</summary>
        Friend ReadOnly Property strClipBoardWarning() As String
            Get
                Return ResourceManager.GetString("strClipBoardWarning", resourceCulture)
            End Get
        End Property
    End Module

End Namespace
