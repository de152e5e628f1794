Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Runtime.Serialization

''' <summary>
''' MainForm's constructor stops at the hidden name of its single-instance mutex, so the tests
''' build the form without it: the Form part is constructed, the fields that the constructor would
''' set are set, and the designer code runs. The form's own members are then called as the program
''' calls them.
''' </summary>
Friend Module MainFormParts

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    Friend Function CreateForm() As MainForm
        Dim form As MainForm = DirectCast(FormatterServices.GetUninitializedObject(GetType(MainForm)), MainForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(form, Nothing)
        GetType(MainForm).GetField("_translationInput", Flags).SetValue(form, New Globals.TranslationInputForFileFolder())
        GetType(MainForm).GetField("_fileIconList", Flags).SetValue(form, New ImageList())
        GetType(MainForm).GetProperty("NavigationToolTip", Flags).SetValue(form, New ToolTip())
        CallMember(form, "InitializeComponent")
        ' On the file tab a new target language rebuilds the list's status texts, which are
        ' hidden strings; the web page tab leaves them alone.
        Part(Of TabControl)(form, "tbctrlSiteTranslator").SelectedIndex = 1
        Return form
    End Function

    ''' <summary>
    ''' Calls a member of the form; an exception it raises is raised as it is.
    ''' </summary>
    Friend Function CallMember(ByVal form As MainForm, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Try
            Return GetType(MainForm).GetMethod(name, Flags, Nothing, Type.GetTypeArray(args), Nothing).Invoke(form, args)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The designer's controls and the texts are Friend, so the tests reach them by name.
    ''' </summary>
    Friend Function Part(Of T)(ByVal form As MainForm, ByVal name As String) As T
        Return DirectCast(GetType(MainForm).GetProperty(name, Flags).GetValue(form), T)
    End Function

    Friend Function ResourceText(ByVal name As String) As String
        Return CStr(GetType(MainForm).Assembly.GetType("AppResources.Strings2").GetProperty(name, BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing))
    End Function

    ''' <summary>
    ''' Answers the next modal dialog with the given result; the function handed back gives its
    ''' caption once answered.
    ''' </summary>
    Friend Function AnswerNextDialog(ByVal answer As DialogResult) As Func(Of String)
        Dim caption As String = Nothing
        Dim timer As New Timer()
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If open.Modal Then
                                           timer.Stop()
                                           caption = open.Text
                                           open.DialogResult = answer
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return Function() caption
    End Function

    ''' <summary>
    ''' Creates the client database from the shipped script on the first run, as the program does.
    ''' </summary>
    Friend Sub EnsureClientDatabase()
        Dim clientDatabase As String = IO.Path.Combine(Globals.GetDataStorePath(), STR_CLIENTDB_NAME)
        If Not IO.File.Exists(clientDatabase) Then
            MainForm.UpdateClientDB(clientDatabase, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, STR_WORKINGDB_NAME), False)
        End If
    End Sub

    Friend Function NewLanguage(ByVal id As Integer, ByVal name As String, ByVal code As String) As Languages.LanguageInfo
        Dim language As New Languages.LanguageInfo
        language.Initialize(id, name, code, True, False)
        Return language
    End Function

End Module
