' Runs a file or folder translation from command-line arguments and prints command-line help with
' the language lists. CommandLineTranslate reads the positional arguments, checks the database,
' source access, output folder and both languages, and builds a Profile_Old and a
' TranslationInputForFileFolder. It then calls RunTranslation, which sets the form-level
' activeProfile, prepares the FileTranslator and web proxy, queues the files and processes them
' one by one. Form state such as _translationType, _isTranslating, objGeneralSettings,
' allocateConsole and consoleHandle is shared between these methods. Every rejected input in
' CommandLineTranslate writes a console message, calls Application.Exit and leaves with Exit Sub.
Option Explicit On
Option Strict On

Imports System.IO
Imports AppResources

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Project Commandline Translation"

    ''' <summary>
    ''' This method used for commandline translation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CommandLineTranslate()
        '' 0 ST.exe	           ''  e.g. ST.exe
        '' 1 SourcePath	       ''  e.g. d:\test\file.aspx or d:\test
        '' 2 -fromlangauge	   ''  e.g. -fromlangauge
        '' 3 English	           ''  e.g.English
        '' 4 -tolanguage       ''  e.g. -tolanguages
        '' 5 French; German    ''  e.g. French or French;German

        If IsDatabaseUnavailable() Then
            ' Nothing else runs when the database is unavailable: the message is written before
            ' OnAppLoad or any argument is read.
            System.Console.WriteLine(StringResources.StringLookup.GetString(2244) & Strings2.Message44())
            Application.Exit()
            Exit Sub
        End If

        ' OnAppLoad only opens a profile when there are exactly two arguments; a full translation
        ' command line has at least eight, so here it just sets up the delegates.
        OnAppLoad()
        AddLanguages()

        Dim FromLanguage, ToLanguage, DestinationPath As String
        ' tempProfile gathers the source, the destination and the file-type filters, and later
        ' becomes TranslationInput.ActiveProfile for RunTranslation.
        Dim tempProfile As New Profile_Old

        Dim sourceFilePath As String = String.Empty
        Dim SelectedFileName As String = String.Empty
        Dim TranslationInput As TranslationInputForFileFolder
        Dim tempProfileCmd As FileSettings

        ''(Initialize)
        DestinationPath = String.Empty
        TranslationInput = New TranslationInputForFileFolder

        ''(Validate Destination path if Destination path is invalid then show error messages and then exit)
        sourceFilePath = Environment.GetCommandLineArgs()(1)
        ' The last backslash-separated segment is taken as the selected name, e.g.
        ' "d:\test\file.aspx" gives "file.aspx" and "d:\test" gives "test".
        Dim pathParts() As String = sourceFilePath.Split("\"c)
        If Not IsNothing(pathParts) Then
            SelectedFileName = pathParts(pathParts.Length - 1)
            ' Only when that name starts with the looked-up prefix is the source treated as a
            ' single file: the path is cut and the filters are narrowed to that one extension.
            If SelectedFileName.StartsWith(StringResources.StringLookup.GetString(45930)) Then
                ' The source path keeps the text before the first occurrence of the looked-up
                ' marker; the marker must be present, since an IndexOf result of -1 makes
                ' Substring throw.
                sourceFilePath = sourceFilePath.Substring(0, sourceFilePath.IndexOf(StringResources.StringLookup.GetString(13990)))
                ' ResetFilters(False) runs before the matching flag is set, so the profile ends up
                ' translating only the chosen file type.
                tempProfile.ResetFilters(False)
                tempProfileCmd = tempProfile.ProfileFileSettings
                ' The extension text runs from the first occurrence of the looked-up string to the
                ' end of the name and is mapped to a Globals.FileExtensions value by
                ' GetFileExtension.
                Dim FileExtension As Globals.FileExtensions = GetFileExtension(SelectedFileName.Substring(SelectedFileName.IndexOf(StringResources.StringLookup.GetString(10504))))
                Select Case FileExtension
                    Case Globals.FileExtensions.Ascx
                        tempProfileCmd.TranslateAscx = True
                    Case Globals.FileExtensions.Asp
                        tempProfileCmd.TranslateAsp = True
                    Case Globals.FileExtensions.Aspx
                        tempProfileCmd.TranslateAspx = True
                    Case Globals.FileExtensions.Htm
                        tempProfileCmd.TranslateHtm = True
                    Case Globals.FileExtensions.Html
                        tempProfileCmd.TranslateHtml = True
                    Case Globals.FileExtensions.Php
                        tempProfileCmd.TranslatePhp = True
                    Case Globals.FileExtensions.Php3
                        tempProfileCmd.TranslatePhp3 = True
                    Case Globals.FileExtensions.Phtml
                        tempProfileCmd.TranslatePhtml = True
                    Case Globals.FileExtensions.Resx
                        tempProfileCmd.TranslateResx = True
                    Case Globals.FileExtensions.Xml
                        tempProfileCmd.TranslateXml = True
                    Case Globals.FileExtensions.Chm
                        tempProfileCmd.TranslateChm = True
                    Case Globals.FileExtensions.Xlf
                        tempProfileCmd.TranslateXlf = True
                    ' An extension that GetFileExtension cannot map ends the run here, before any
                    ' path or language is checked.
                    Case Globals.FileExtensions.None
                        Globals.DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message112() & Strings2.Message223())
                        Application.Exit()
                        Exit Sub
                End Select
                ' The edited settings are assigned back so the profile holds them whether
                ' FileSettings is a value type or a reference type.
                tempProfile.ProfileFileSettings = tempProfileCmd
            End If
        End If

        ''(Validate From Language if From language is invalid then show error messages and then exit)
        FromLanguage = Environment.GetCommandLineArgs()(3)
        ' Only indexes 1, 3, 5 and 7 are read; the switches at 2, 4 and 6 are positional and never
        ' checked, and fewer than eight arguments makes this indexing throw
        ' IndexOutOfRangeException.
        ToLanguage = Environment.GetCommandLineArgs()(5)
        DestinationPath = Environment.GetCommandLineArgs()(7)

        Dim outMsg As String = String.Empty

        ' HasReadAccess is called with -1 here, while RunTranslation passes the queue index. When
        ' outMsg equals the looked-up string (ignoring case), only the short message is shown;
        ' otherwise outMsg is appended as detail.
        If HasReadAccess(-1, sourceFilePath, outMsg) = False Then
            If String.Compare(outMsg, StringResources.StringLookup.GetString(45938), True) = 0 Then
                DisplayMessageOnConsole(Strings2.Message118())
            Else
                DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message118() & StringResources.StringLookup.GetString(45968) & outMsg)
            End If
            Application.Exit()
            Exit Sub
        End If

        ' outMsg is cleared so the PrepareOutputFolder result is not compared against text left by
        ' HasReadAccess.
        outMsg = String.Empty

        ' PrepareOutputFolder works on the possibly shortened source path and the destination, and
        ' reports failure with the same short or detailed message rule as the read check.
        If PrepareOutputFolder(-1, sourceFilePath, DestinationPath, outMsg) = False Then
            If String.Compare(outMsg, StringResources.StringLookup.GetString(45938), True) = 0 Then
                DisplayMessageOnConsole(Strings2.Message111())
            Else

                DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message111() & StringResources.StringLookup.GetString(45968) & outMsg)
            End If
            Application.Exit()
            Exit Sub
        End If
        ''(Validate From Language if From language is invalid then show error messages and then exit)
        If String.Compare(FromLanguage, ToLanguage, True) = 0 Then
            ' The language names are compared ignoring case, so "english" and "English" count as
            ' the same language and are rejected before either name is looked up.
            DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message113())
            Application.Exit()
            Exit Sub
        End If

        ' After SelectFromLanguage, the LanguageInfo is read back from
        ' cbxFromLanguage.SelectedItem, so the translation input carries the combo box's own item,
        ' not the typed text.
        If ContainsLanguageName(FromLanguage, ComboboxType.FromLanguage) Then
            SelectFromLanguage(FromLanguage)
            TranslationInput.FromLanguageInfo = CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
        Else
            DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message117())
            Application.Exit()
            Exit Sub
        End If
        ''(Validate To Language if From language is invalid then show error messages and then exit)
        If ContainsLanguageName(ToLanguage, ComboboxType.ToLanguage) Then
            SelectToLanguage(ToLanguage)
            TranslationInput.ToLanguageInfo = CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)
        Else
            DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.Message119())
            Application.Exit()
            Exit Sub
        End If

        ' The profile stores the source as it stands after the earlier shortening; RunTranslation
        ' later decides from this path whether it is a folder or a single file.
        tempProfile.SourcePath = sourceFilePath
        tempProfile.DestinationPath = DestinationPath


        ''(Set the values in TranslationInput object and Call the Translation module for file/folder)
        objGeneralSettings.DestinationFolder = DestinationPath
        TranslationInput.ActiveProfile = tempProfile
        ' _translationType must be FilesAndFolder before RunTranslation, because the queue there
        ' is only filled for that type.
        _translationType = TranslationType.FilesAndFolder
        RunTranslation(TranslationInput)
    End Sub

    ''' <summary>
    ''' this method used for translate the file folder from commandline translation.
    ''' </summary>
    ''' <param name="translationInput">TranslationInputForFileFolder</param>
    ''' <remarks></remarks>
    Private Sub RunTranslation(ByVal translationInput As TranslationInputForFileFolder)
        ' activeProfile is form-level state; ResolveOutputPath and the queue loop below read the
        ' source path and settings from it.
        activeProfile = translationInput.ActiveProfile

        If Not _isTranslating Then
            Try
                ' Language initialization runs only when no translation is in progress. A
                ' WebException here is passed to HandleTranslationError and ends the run; any
                ' other exception propagates to the caller.
                InitializeFormData(translationInput.FromLanguageInfo.Name, translationInput.ToLanguageInfo.Name, Nothing)
                Me._isTranslating = True
            Catch ex As System.Net.WebException
                HandleTranslationError(ex)
                Exit Sub
            Finally
                ' The Finally block runs even when the WebException branch exits, so translationInput
                ' always leaves here holding the language info from _translationInput. The
                ' FileTranslator built below is given translationInput only after this overwrite.
                translationInput.FromLanguageInfo = _translationInput.FromLanguageInfo ''''''''''''Reseting the from and to language code after retrieving the langauges. 
                translationInput.ToLanguageInfo = _translationInput.ToLanguageInfo
            End Try

        End If

        ' The FileTranslator gets the input only after the Finally block has replaced its language
        ' info.
        SetFileTranslator(New HtmlTranslation.FileTranslator(translationInput))

        ''Initialization of web proxy 
        Dim objTranslationProxy As WebReference.Translator
        ' The proxy is set only for the Proxy connection type with a non-empty IP address, and
        ' credentials are added only when LogOnToProxy is set. The GetLanguageId result is
        ' discarded, so the call matters only for whether it throws.
        Try
            objTranslationProxy = New WebReference.Translator
            If objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy AndAlso objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
                objTranslationProxy.Proxy = New Net.WebProxy(objGeneralSettings.CurrentProxySettings.IPAddress, objGeneralSettings.CurrentProxySettings.Port)

                If objGeneralSettings.CurrentProxySettings.LogOnToProxy = True Then
                    Dim myCrendentials As New System.Net.NetworkCredential(objGeneralSettings.CurrentProxySettings.UserName, objGeneralSettings.CurrentProxySettings.Password)
                    objTranslationProxy.Proxy.Credentials = myCrendentials
                End If
            End If
            objTranslationProxy.GetLanguageId(translationInput.FromLanguageInfo.Name)
        Catch webEx As System.Net.WebException
            ' Only a WebException whose message contains one of the three looked-up strings stops
            ' the run; any other WebException is swallowed and translation goes on.
            If webEx.Message.Contains(StringResources.StringLookup.GetString(45976)) = True Or webEx.Message.Contains(StringResources.StringLookup.GetString(46052)) Or webEx.Message.Contains(StringResources.StringLookup.GetString(10570)) Then
                HandleTranslationError(webEx)
                Exit Sub
            End If
        End Try

        ' FileInfo is built for folders too; its Attributes Directory bit is what separates folder
        ' runs from single-file runs below.
        Dim crntSelectedFileInfo As New FileInfo(activeProfile.SourcePath)
        Dim outputFolder As String = ResolveOutputPath(activeProfile.SourcePath)

        Dim objTranslationQueue As New List(Of FileToTranslate)

        If _translationType = TranslationType.FilesAndFolder Then

            If (crntSelectedFileInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                ' For a folder, GetFilesToTranslate fills the queue, and non-translatable files
                ' are copied into the output folder only when CopyFiles is set.
                GetFilesToTranslate(activeProfile.SourcePath, outputFolder, objTranslationQueue)
                Dim tempProfile As FileSettings = activeProfile.ProfileFileSettings
                If tempProfile.CopyFiles = True Then
                    CopyNonTranslatableFiles(activeProfile.SourcePath, outputFolder, activeProfile.ProfileFileSettings.CopyFiles, Nothing, outputFolder)
                End If
            Else

                ' A single file becomes one Pending queue entry at index 0, e.g. source
                ' "d:\test\file.aspx" with output folder "e:\out" gives "e:\out\file.aspx".
                Dim TranslationQueueObject As New FileToTranslate
                TranslationQueueObject.OriginalFileName = activeProfile.SourcePath
                TranslationQueueObject.TranslatedFileName = IO.Path.Combine(outputFolder, crntSelectedFileInfo.Name)
                TranslationQueueObject.Status = TranslationStatus.Pending
                TranslationQueueObject.index = 0
                objTranslationQueue.Add(TranslationQueueObject)
            End If

        End If

        Dim progressPosition As Integer = -1
        Dim lastFolderPath As String = String.Empty

        ' Environment.Exit(0) is needed because Application.Exit alone would not stop this method
        ' from going on with an empty queue.
        If objTranslationQueue.Count = 0 Then
            DisplayMessageOnConsole(StringResources.StringLookup.GetString(2244) & Strings2.NoFilesToTranslate())
            Application.Exit()
            Environment.Exit(0)

        End If

        Dim shallInitialize As Boolean
        Dim folderPath As String = String.Empty
        For fileIndex As Integer = 0 To objTranslationQueue.Count - 1
            Dim crntFileToTranslate As FileToTranslate = objTranslationQueue(fileIndex)

            shallInitialize = True
            ' In folder runs, moving into a new directory first flushes any pending retries from
            ' the previous one through TranslateFiles and then prints a heading for the new
            ' directory. In single-file runs folderPath stays empty.
            If (crntSelectedFileInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                folderPath = IO.Path.GetDirectoryName(crntFileToTranslate.OriginalFileName)
                If lastFolderPath <> folderPath Then
                    If GetFileTranslator().HasRetryPending() Then
                        GetFileTranslator().TranslateFiles(Nothing, Nothing)
                    End If
                    System.Console.WriteLine(String.Format(StringResources.StringLookup.GetString(3774), StringResources.StringLookup.GetString(2244), Strings2.Message290(), folderPath))
                End If
            End If

            ''(If version is trial then give maximum number of pages limitation)
            If (Not IsRegisteredVersion() AndAlso trialVersionPagesCountForFile >= 5) Then
                ' Without a registered version, once trialVersionPagesCountForFile reaches 5, each
                ' remaining file is reported as Skipped; this loop never changes that counter.
                DisplayTranslationStatusOnConsole(crntFileToTranslate.OriginalFileName, ConsoleMessageType.Skipped)
                shallInitialize = False
            Else

                ' lastFolderPath moves on only for files that are not skipped, so the next
                ' processed file in the same directory still counts as a folder change.
                lastFolderPath = folderPath

                ' Files whose extension equals the looked-up string (invariant culture, ignoring
                ' case) go straight to TranslateFile with no read check; all other files are
                ' checked with HasReadAccess and then passed to ProcessFile.
                If String.Compare(Path.GetExtension(crntFileToTranslate.OriginalFileName), StringResources.StringLookup.GetString(1674), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

                    GetFileTranslator().TranslateFile(crntFileToTranslate, _translationType, Nothing, Nothing)
                Else

                    Dim outMsg As String = String.Empty
                    If HasReadAccess(fileIndex, crntFileToTranslate.OriginalFileName, outMsg) = False Then
                        DisplayTranslationStatusOnConsole(crntFileToTranslate.OriginalFileName, ConsoleMessageType.Failed)
                    Else
                        GetFileTranslator().ProcessFile(progressPosition, crntFileToTranslate, Nothing, Nothing)
                    End If
                End If
            End If
        Next

        ' Retries still pending after the last file are flushed here, so those from the final
        ' directory are not lost.
        If GetFileTranslator().HasRetryPending() Then
            GetFileTranslator().TranslateFiles(Nothing, Nothing)
        End If

        If IsRegisteredVersion() Then
            Console.WriteLine(StringResources.StringLookup.GetString(2244) & Strings2.Message294())
        Else
            Console.WriteLine(StringResources.StringLookup.GetString(2244) & Strings2.Message297() & StringResources.StringLookup.GetString(2244) _
                & Strings2.Message130() & StringResources.StringLookup.GetString(46132) & Strings2.Message4())
        End If

        ' With a console of its own, the app waits for Enter so the output stays visible.
        ' Otherwise &H102 is the Win32 WM_CHAR message and &HD a carriage return, which sends the
        ' attached console an Enter keystroke.
        If allocateConsole = True Then
            Console.ReadLine()
        Else
            NativeInterop.DiskSpaceChecker.SendMessage(consoleHandle, &H102, &HD, 2)
        End If

        Application.Exit()
        ' The process always ends with exit code 0, even when files failed or were skipped.
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' This method used for Display Help on console.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisplayCmdLineHelp()

        ''For Commandline Translate:  -s -f -p -t
        ''1) -s orisourcePath
        ''2) -f <FromLanguage>
        ''3) -p <TranslatedFilePath>
        ''4) -t <ToLanguage>

        Dim strUsage As String
        Dim strFormat As String
        Dim strExampleHelp As String
        Dim strSource As String
        Dim strDestination As String
        Dim strFrom As String
        Dim strTo As String
        Dim strExample As String
        Dim strCommandLine As String
        Dim exeName As String

        Dim strOutput As String

        ''Get the lists of supported and unsupported Languages 
        Dim objSupportedLanguage(0) As String
        ' Each array starts with one element, so a group with no rows keeps a single Nothing
        ' entry, which FormatLanguageColumns skips.
        Dim objUnSupportedLanguage(0) As String
        Dim intRowCount As Integer
        Dim intcontSup As Integer
        Dim intcontUsup As Integer

        Dim supportedLanguageText As String = String.Empty
        Dim unSupportedLanguageText As String = String.Empty
        Dim langtable As DataTable

        ' Each row is sorted by its IsSupported column into one of the two name arrays, and ReDim
        ' Preserve grows the array by one for every name.
        langtable = Languages.Language.RetrieveAllLanguages()
        For Each row As DataRow In langtable.Rows
            If CBool(row(AppText.ImageResources.IsSupportedColumn())) = True Then
                ReDim Preserve objSupportedLanguage(intcontSup)

                objSupportedLanguage(intcontSup) = CStr(row(AppText.ImageResources.NameColumn()))
                intcontSup = intcontSup + 1
            Else
                ReDim Preserve objUnSupportedLanguage(intcontUsup)

                objUnSupportedLanguage(intcontUsup) = CStr(row(AppText.ImageResources.NameColumn()))
                intcontUsup = intcontUsup + 1
            End If
            intRowCount = intRowCount + 1
        Next
        ' Both arrays always exist at this point, so the two formatted texts are built from
        ' whatever names were collected.
        If IsNothing(objSupportedLanguage) = False Then
            supportedLanguageText = FormatLanguageColumns(objSupportedLanguage)
        End If

        If IsNothing(objUnSupportedLanguage) = False Then
            unSupportedLanguageText = FormatLanguageColumns(objUnSupportedLanguage)
        End If

        ''Display the Product version and Copyright message
        DisplayCopyRightMsg()

        ' The help text is put together from looked-up format strings and switch names, so
        ' changing a format's placeholders means changing the arguments passed here to match.
        exeName = StringResources.StringLookup.GetString(46144)
        strUsage = String.Format(StringResources.StringLookup.GetString(46192), StringResources.StringLookup.GetString(2244), AppText.ImageResources.CommandName(),
                                 Strings2.Message173(), AppText.ImageResources.SourceSwitch(), Strings2.Message168(), AppText.ImageResources.FromSwitch(),
                                 Strings2.Message288(), AppText.ImageResources.ToSwitch(), Strings2.Message90(), AppText.ImageResources.DestinationSwitch(),
                                 AppText.ImageResources.ExampleSwitch())
        strExampleHelp = String.Format(StringResources.StringLookup.GetString(46318), Strings2.Message30(), Strings2.Message47(), StringResources.StringLookup.GetString(2244))
        strCommandLine = StringResources.StringLookup.GetString(46376)

        strSource = String.Format(StringResources.StringLookup.GetString(46534), AppText.ImageResources.SourceSwitch(), Strings2.Language, Strings2.Message169(), StringResources.StringLookup.GetString(2244))
        strFrom = String.Format(StringResources.StringLookup.GetString(46582), AppText.ImageResources.FromSwitch(), Strings2.Language, Strings2.Message285(), StringResources.StringLookup.GetString(2244))
        strTo = String.Format(StringResources.StringLookup.GetString(46534), AppText.ImageResources.ToSwitch(), Strings2.Message90(), Strings2.Message91(), StringResources.StringLookup.GetString(2244))
        strDestination = String.Format(StringResources.StringLookup.GetString(46636), AppText.ImageResources.DestinationSwitch(),
                                       String.Format(Strings2.DestinationHelp(), StringResources.StringLookup.GetString(2244), exeName), StringResources.StringLookup.GetString(2244))
        strExample = String.Format(StringResources.StringLookup.GetString(46680), AppText.ImageResources.ExampleSwitch(),
                                   String.Format(Strings2.Message107(), StringResources.StringLookup.GetString(2244), exeName), StringResources.StringLookup.GetString(2244))
        strFormat = String.Format(StringResources.StringLookup.GetString(46738), AppText.ImageResources.PathDescription(), AppText.ImageResources.FromLanguageDescription(), Strings2.Message222())
        ' The output order is usage, example help, command line, a separator, and then the source,
        ' from, to, destination and example switch descriptions.
        strOutput = String.Format(StringResources.StringLookup.GetString(46782), strUsage, strExampleHelp, strCommandLine, StringResources.StringLookup.GetString(2244),
                                   strSource, strFrom, strTo, strDestination, strExample)
        System.Console.WriteLine(strOutput)

        System.Console.WriteLine(StringResources.StringLookup.GetString(2244) & Strings2.Message63() & StringResources.StringLookup.GetString(2244))

        System.Console.WriteLine(AppText.ImageResources.SupportedLanguageCodes())

        ''For display supported language code for all language. 
        System.Console.WriteLine()

        System.Console.WriteLine(AppText.ImageResources.LanguageCodeSupportedTitle())
        System.Console.WriteLine(String.Format(StringResources.StringLookup.GetString(46846), StringResources.StringLookup.GetString(2244), Strings2.Message271(), strCommandLine))
        ' The supported list is printed in dark green, and ResetColor puts the console back to its
        ' default colour before the unsupported list is written.
        If Not String.IsNullOrEmpty(supportedLanguageText) Then
            'Display the supported Languages and Codes
            System.Console.ForegroundColor = ConsoleColor.DarkGreen
            System.Console.WriteLine(StringResources.StringLookup.GetString(2244) & supportedLanguageText)
            System.Console.ResetColor()
        End If

        If Not String.IsNullOrEmpty(unSupportedLanguageText) Then
            'Display the Unsupported Languages and Codes
            System.Console.WriteLine(StringResources.StringLookup.GetString(2244) & unSupportedLanguageText)
        End If
        ' The help screen ends the same way as a translation run: it either waits for Enter or
        ' posts an Enter keystroke to the console window.
        If allocateConsole = True Then
            Console.ReadLine()
        Else
            NativeInterop.DiskSpaceChecker.SendMessage(consoleHandle, &H102, &HD, 2)
        End If
    End Sub

    ''' <summary>
    ''' This methos used for given supported language code display on commandline output.
    ''' </summary>
    ''' <param name="languages"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FormatLanguageColumns(ByVal languages() As String) As String
        ' counter counts the names on the current line; each line holds four names before a break
        ' is added.
        Dim counter As Integer
        Dim LanguageToDisplay As String
        Dim strColumnDisplay As String = String.Empty
        Dim intColumn1Alignment As Integer = 7
        Dim intColumn2Alignment As Integer = 7
        Dim intCellAlignment As Integer = 7
        Dim intseperator As Integer
        LanguageToDisplay = StringResources.StringLookup.GetString(46880)
        Dim strLangSpaces As String = String.Empty

        For cont As Integer = 0 To languages.Length - 1
            If Not IsNothing(languages(cont)) Then
                'This condition ,so that the elements should display 2 Columns
                If counter = 4 Then
                    ' After every fourth name, the trailing padding is trimmed and the same
                    ' looked-up string that prefixes the other console lines is appended, so each
                    ' row starts on a new line.
                    strColumnDisplay = strColumnDisplay.TrimEnd() & StringResources.StringLookup.GetString(2244)
                    counter = 0

                End If


                LanguageToDisplay = languages(cont)

                ' Both branches work out to 14 minus the name length, e.g. "French" (6) gets 8 pad
                ' strings and "Portuguese" (10) gets 4. Names of 14 or more characters get none,
                ' because the loop then runs zero times.
                If LanguageToDisplay.Length <= 7 Then
                    intseperator = intColumn1Alignment - LanguageToDisplay.Length + intColumn2Alignment
                Else
                    intseperator = intColumn2Alignment - (LanguageToDisplay.Length - intColumn1Alignment)

                End If

                For count As Integer = 0 To intseperator - 1
                    strLangSpaces = strLangSpaces & StringResources.StringLookup.GetString(8952)
                Next

                strColumnDisplay = strColumnDisplay & languages(cont) & strLangSpaces
                ' The padding buffer is cleared after each name so the next cell's padding does
                ' not pile up on it.
                strLangSpaces = String.Empty
                counter = counter + 1
            End If
        Next

        FormatLanguageColumns = strColumnDisplay
    End Function

#End Region

    ''' <summary>
    ''' This method is Executed when application opened.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnAppLoad()

        '' '(Initialize the Delegate objects)
        objDelegate_OpenProfile = New Delegate_OpenProfile(AddressOf OpenProfile)
        ' The delegates are created before the argument check, so OpenProfile can be invoked right
        ' away below.
        objDelegateProcessException = New Delegate_ProcessException(AddressOf HandleTranslationError)

        ' Exactly two arguments means the second is a profile path, which is opened by invoking
        ' the delegate through the form.
        If Environment.GetCommandLineArgs.Length = 2 Then
            Dim profilePath As String = Environment.GetCommandLineArgs()(1)
            '' (If Any profile send as parameter to application on load then Open that profile)
            If Not IsNothing(objDelegate_OpenProfile) Then
                Me.Invoke(objDelegate_OpenProfile, New Object() {profilePath})
            End If
        End If
    End Sub


#Region " Helper methods "

    ''' <summary>
    ''' Returns Nothing when LanguageList is not loaded. On a match it returns a new LanguageInfo
    ''' initialized from the list entry's fields; when no Id matches, it returns a fresh
    ''' uninitialized LanguageInfo rather than Nothing.
    ''' </summary>
    Private Function FindLanguageById(ByVal langId As Integer) As Languages.LanguageInfo
        If IsNothing(LanguageList) Then
            Exit Function
        End If
        Dim objLang As New Languages.LanguageInfo
        For counter As Integer = 0 To LanguageList.Count - 1
            If LanguageList(counter).Id = langId Then
                objLang.Initialize(LanguageList(counter).Id, LanguageList(counter).Name, LanguageList(counter).Code, _
                                             LanguageList(counter).IsPurchased, LanguageList(counter).IsExpired)
                Return objLang
            End If
        Next
        Return objLang
    End Function

#End Region

End Class
