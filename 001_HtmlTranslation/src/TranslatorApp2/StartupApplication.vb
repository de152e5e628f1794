' Starts the Windows Forms application and uses the command line to choose among four paths: open
' the main window, print help, run a translation without the window, or pass a message to the
' window. Main sets text rendering and calls Run, which raises Startup. Startup either lets the
' main form open or sets e.Cancel so the process ends after its console work. Flags taken from the
' arguments, such as commandLineTranslation and SkipExistingFiles, are set before MainForm is
' created. Because only one instance may run, a second launch goes to StartupNextInstance, which
' opens a file in the running window, and unhandled exceptions end in a report and an exit.
Imports Microsoft.VisualBasic.ApplicationServices
Namespace TranslatorApp2
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "10.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
Friend Class StartupApplication
    Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    <Global.System.STAThreadAttribute()> _
    Friend Shared Sub Main(ByVal args() As String)
        Try

            Application.SetCompatibleTextRenderingDefault(UseCompatibleTextRendering)

        Finally
        End Try

        ' Run hands control to the framework, which raises Startup and, unless Startup cancels,
        ' creates the main form through OnCreateMainForm.
        Call New StartupApplication().Run(args)
    End Sub

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles MyBase.Startup

        ' Only checks whether a named mutex already exists; if it does, a warning is shown and
        ' startup is cancelled, so the process ends without a window.
        If (Is_already_running()) Then
            MessageBox.Show(Global.AppResources.Strings2.Message29(), Global.StringResources.StringLookup.GetString(0), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
            Return
        End If

        ' If attaching or getting the console throws and the OS version is major 5, minor 1,
        ' allocateConsole is set so a console is allocated later, just before help or translation
        ' output is written.
        Try
            Global.NativeInterop.DiskSpaceChecker.AttachConsole(-1)
            consoleHandle = Global.NativeInterop.DiskSpaceChecker.GetConsoleHandle()
        Catch ex As Exception
            If Environment.OSVersion.Version.Major = 5 And _
                Environment.OSVersion.Version.Minor = 1 Then
                allocateConsole = True
            End If
        End Try

        Try
            ' GetCommandLineArgs puts the executable path at index 0, so a length of 2 means
            ' exactly one user argument. It must match one of three help options, compared without
            ' regard to case; any other single argument, or any exception while showing help,
            ' prints the usage message and cancels startup.
            If Environment.GetCommandLineArgs.Length = 2 Then
                If String.Compare(Environment.GetCommandLineArgs(1), Global.AppText.ImageResources.HelpOption1(), True) = 0 Or _
                    String.Compare(Environment.GetCommandLineArgs(1), Global.AppText.ImageResources.HelpOption2(), True) = 0 Or _
                    String.Compare(Environment.GetCommandLineArgs(1), Global.AppText.ImageResources.HelpOption3(), True) = 0 Then

                    If allocateConsole Then
                        Global.NativeInterop.DiskSpaceChecker.AllocateConsole()
                    End If
                    commandLineTranslation = True

                    Dim objMainForm As MainForm = New MainForm()
                    objMainForm.DisplayCmdLineHelp()

                    Global.NativeInterop.DiskSpaceChecker.FreeConsole()

                    e.Cancel = True
                    Return
                Else
                    DisplayMessageOnConsole()
                    e.Cancel = True
                    Return
                End If
            End If
        Catch ex As Exception
            DisplayMessageOnConsole()
            e.Cancel = True
            Return
        End Try

        ' With two user arguments, the run option lets the window open normally, and the message
        ' option stores the second argument in PendingMessage and also lets startup continue. Any
        ' other pair falls through to the next check, where a count below 8 prints the usage
        ' message.
        If Environment.GetCommandLineArgs.Length = 3 Then

            If String.Compare(Environment.GetCommandLineArgs(1), Global.AppText.ImageResources.RunOption(), True) = 0 Then
                e.Cancel = False
                Return
            ElseIf String.Compare(Environment.GetCommandLineArgs(1), Global.AppText.ImageResources.MessageOption(), True) = 0 Then
                PendingFlag = True
                PendingMessage = Environment.GetCommandLineArgs(2)
                Return
            End If
        End If

        If Environment.GetCommandLineArgs.Length > 2 Then

            ' A translation needs 7 to 9 user arguments. Indexes 2, 4 and 6 must be the three
            ' fixed options, each followed by its value at 3, 5 and 7; index 1 is not compared
            ' here. Example: 9 entries in total means one trailing flag at index 8.
            If Environment.GetCommandLineArgs.Length < 8 Or Environment.GetCommandLineArgs.Length > 10 Then
                DisplayMessageOnConsole()
                e.Cancel = True
                Return
            End If

            commandLineTranslation = True

            If String.Compare(Environment.GetCommandLineArgs(2), Global.AppText.ImageResources.FirstOption(), True) <> 0 Then
                DisplayMessageOnConsole()
                e.Cancel = True
                Return
            End If

            If String.Compare(Environment.GetCommandLineArgs(4), Global.AppText.ImageResources.SecondOption(), True) <> 0 Then
                DisplayMessageOnConsole()
                e.Cancel = True
                Return
            End If

            If String.Compare(Environment.GetCommandLineArgs(6), Global.AppText.ImageResources.ThirdOption(), True) <> 0 Then
                DisplayMessageOnConsole()
                e.Cancel = True
                Return
            End If

            If Environment.GetCommandLineArgs.Length = 9 Then
                If String.Compare(Environment.GetCommandLineArgs(8), Global.AppText.ImageResources.SkipExistingOption(), True) = 0 Then
                    SkipExistingFiles = True
                ElseIf String.Compare(Environment.GetCommandLineArgs(8), Global.AppText.ImageResources.SubdirectoriesOption(), True) = 0 Then
                    includeSubdirectories = True
                Else
                    DisplayMessageOnConsole()
                    e.Cancel = True
                    Return
                End If
            ElseIf Environment.GetCommandLineArgs.Length = 10 Then
                ' With 10 entries, both index 8 and index 9 are flags; each may be skip-existing
                ' or subdirectories in either order, and the same flag twice is accepted.
                If String.Compare(Environment.GetCommandLineArgs(8), Global.AppText.ImageResources.SkipExistingOption(), True) = 0 Then
                    SkipExistingFiles = True
                ElseIf String.Compare(Environment.GetCommandLineArgs(8), Global.AppText.ImageResources.SubdirectoriesOption(), True) = 0 Then
                    includeSubdirectories = True
                Else
                    DisplayMessageOnConsole()
                    e.Cancel = True
                    Return
                End If

                If String.Compare(Environment.GetCommandLineArgs(9), Global.AppText.ImageResources.SkipExistingOption(), True) = 0 Then
                    SkipExistingFiles = True
                ElseIf String.Compare(Environment.GetCommandLineArgs(9), Global.AppText.ImageResources.SubdirectoriesOption(), True) = 0 Then
                    includeSubdirectories = True
                Else
                    DisplayMessageOnConsole()
                    e.Cancel = True
                    Return
                End If
            End If

            If allocateConsole Then
                Global.NativeInterop.DiskSpaceChecker.AllocateConsole()
            End If

            ' The form only runs the translation; e.Cancel then stops the framework from showing a
            ' main window, so the process exits once CommandLineTranslate returns.
            Dim objMainForm As MainForm = New MainForm()
            objMainForm.CommandLineTranslate()
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' e.CommandLine holds only the second launch's arguments, without the executable path, so a
    ''' count of 2 means a keyword and a file.
    ''' </summary>
    Private Sub Application_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles MyBase.StartupNextInstance
        Dim cmdFile As String = String.Empty
        If e.CommandLine.Count = 2 Then
            If String.Compare(e.CommandLine(0), Global.StringResources.StringLookup.GetString(34), True) = 0 Then

                cmdFile = e.CommandLine(1)

                ' If the first instance has no main form yet, the request is dropped.
                If IsNothing(Me.MainForm) Then Exit Sub

                ' The flag is set before the call; Invoke runs objDelegate_OpenProfile with the
                ' file on the form's UI thread and waits for it to finish.
                invokedFromStartUpNextInstance = True
                Me.MainForm.Invoke(objDelegate_OpenProfile, cmdFile)
            End If
        End If
    End Sub

    Private Sub UnHandled_Exception(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles MyBase.UnhandledException

        ' Exceptions whose messages start with either of two resource strings get a plain warning
        ' and no report; all others show an error report and try to send it to the web service.
        ' Both paths call Environment.Exit(0), so the process ends with code 0 whatever failed.
        If e.Exception.Message.StartsWith(Global.StringResources.StringLookup.GetString(68)) OrElse _
            e.Exception.Message.StartsWith(Global.StringResources.StringLookup.GetString(166)) Then
            MessageBox.Show(Global.AppResources.Strings2.Message109(), Global.AppResources.Strings2.Message110(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            e.ExitApplication = True
            Environment.Exit(0)
        Else
            ShowErrorReport(String.Empty, e.Exception)

            ' Any failure while sending the report is swallowed, so the process still exits. With no
            ' inner exception, no details are sent.
            Try
                Dim objWebReferenceTranslator As WebReference.Translator = WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
                objWebReferenceTranslator.InsertError(e.Exception.Message, e.Exception.InnerException?.ToString())
            Catch ex As Exception
            End Try

            e.ExitApplication = True
            Environment.Exit(0)
        End If

    End Sub

    ''' <summary>
    ''' OpenExisting throws when no mutex with that name exists, so any exception is read as not
    ''' running.
    ''' </summary>
    Private Function Is_already_running() As Boolean
        Dim mtx As Threading.Mutex = Nothing
        Try
            mtx = Threading.Mutex.OpenExisting(Global.StringResources.StringLookup.GetString(304))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Sub New()
        ' IsSingleInstance is what routes second launches to StartupNextInstance; with
        ' AfterMainFormCloses the process ends when MainForm closes, even if other forms are still
        ' open.
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = True
        Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Protected Overrides Sub OnCreateMainForm()
        ' Uses the default MainForm instance from My.Forms, which then serves as Me.MainForm for
        ' the Invoke call in StartupNextInstance.
        Me.MainForm = Global.My.MyProject.Forms.MainForm
    End Sub
End Class
End Namespace
