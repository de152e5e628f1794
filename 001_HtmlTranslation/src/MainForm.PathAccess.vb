Imports System.IO
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports System.Security.Principal

Partial Public Class MainForm
    Inherits Form


#Region " Private Methods "
    Private Sub BrowseSourceFolder()
        tbctrlSiteTranslator.SuspendLayout()
        tbctrlSiteTranslator.SelectedIndex = 0
        tbctrlSiteTranslator.ResumeLayout()

        ' Both languages must be chosen before a source can be picked; otherwise the user is
        ' warned and the profile is left unchanged.
        If IsNothing(cbxFromLanguage.SelectedItem) OrElse IsNothing(cbxToLanguage.SelectedItem) Then
            DisplayMessage(AppResources.Strings2.Message216(), AppResources.Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If

        'Launch the the Folder Browser
        If Not IsNothing(activeProfile.SourcePath) Then
            ' A stored file path opens the dialog at its folder. An unset or missing path falls
            ' back to My Documents.
            If File.Exists(activeProfile.SourcePath) Then
                GetFolderBrowserDialog().SelectedPath = Path.GetDirectoryName(activeProfile.SourcePath)
            ElseIf Directory.Exists(activeProfile.SourcePath) Then
                GetFolderBrowserDialog().SelectedPath = activeProfile.SourcePath
            Else
                GetFolderBrowserDialog().SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
        Else
            GetFolderBrowserDialog().SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        GetFolderBrowserDialog().Description = AppResources.Strings2.Message211()

        If GetFolderBrowserDialog().ShowDialog = DialogResult.OK Then
            Dim strSelectedFilePath As String = GetFolderBrowserDialog().SelectedPath
            activeProfile.SourcePath = strSelectedFilePath
            'Start the add to filesKB in background
            If Not IsNothing(AddFilesToKnowledgebaseBackgroundWorker) Then
                ' CancelAsync only requests cancellation. The old worker keeps running until it
                ' checks CancellationPending, so it can overlap with the new one.
                If AddFilesToKnowledgebaseBackgroundWorker.IsBusy Then
                    AddFilesToKnowledgebaseBackgroundWorker.CancelAsync()
                End If
            End If
            ' A new worker is created for each pick, because a BackgroundWorker that is still busy
            ' cannot be started again.
            AddFilesToKnowledgebaseBackgroundWorker = New BackgroundWorker()
            AddFilesToKnowledgebaseBackgroundWorker.WorkerSupportsCancellation = True
            AddFilesToKnowledgebaseBackgroundWorker.RunWorkerAsync()
        End If
    End Sub

    Private Function ResolveOutputPath(ByVal filePath As String) As String
        ' cbxToLanguage may only be read on the UI thread. Calls from another thread are
        ' re-entered through Invoke and block until the UI thread returns the path.
        If Me.InvokeRequired Then
            'Need to do invoke call from GO thread to access cbxtoLanguage
            Dim d As New ResolvePathCallback(AddressOf ResolveOutputPath)
            Return CStr(Me.Invoke(d, New Object() {filePath}))
        Else

            'Need to copy the selected folder structure with language code
            If String.IsNullOrEmpty(filePath) Then Return String.Empty

            'Initialize the properties and variables
            Dim langCode As String = String.Empty
            If Not IsNothing(cbxToLanguage.SelectedItem) Then
                'Read only the two character culture code
                langCode = (CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)).Code
                ' Only the first two characters are kept, e.g. "fr-FR" becomes "fr". With no
                ' target language, langCode stays empty and Path.Combine(x, "") returns x, so no
                ' language level is added.
                If langCode.Length > 2 Then langCode = langCode.Substring(0, 2)
            End If
            Dim AccessDenied As Boolean = False
            Dim outputfile As String = String.Empty
            Dim outputPath As String = objGeneralSettings.DestinationFolder


            If Directory.Exists(filePath) Then

                'Create the directory info from selected file path
                Dim folderInfo As New DirectoryInfo(filePath)

                'First iterate through the drive
                For Each drive As DriveInfo In My.Computer.FileSystem.Drives
                    ' For a drive root, DirectoryInfo.Name is the root itself (e.g. "D:\"), which
                    ' equals DriveInfo.Name. AccessDenied only marks that case here; the output
                    ' goes under a folder built from the drive letter instead of the root name.
                    If drive.Name.ToLower = folderInfo.Name.ToLower Then
                        AccessDenied = True
                        outputfile = Path.Combine(Path.Combine(outputPath, String.Format(Constants.LANGUAGE_FOLDER_DRIVE, drive.Name(0), AppText.ImageResources.DriveLetterFolderName())), langCode)
                        Exit For
                    End If
                Next

                If Not AccessDenied Then
                    'Save the file in the path, just at one level above the OutputPath.
                    If folderInfo.Name.ToLower = AppText.ImageResources.EnUsFolderName().ToLower Then
                        outputfile = Path.Combine(outputPath, langCode)
                    ElseIf folderInfo.Name.ToLower = langCode.ToLower Then
                        outputfile = Path.Combine(outputPath, folderInfo.Name)
                    Else
                        outputfile = Path.Combine(Path.Combine(outputPath, folderInfo.Name), langCode)
                    End If
                End If
            ElseIf File.Exists(filePath) Then
                'Create the file info from selected file path
                Dim fileInfo As New FileInfo(filePath)

                'Iterate through Drives to check the access
                For Each drive As DriveInfo In My.Computer.FileSystem.Drives
                    ' For a file, the parent directory's name decides, with the same rules as the
                    ' folder branch. A file directly in a drive root maps to the drive-letter
                    ' folder.
                    If drive.Name.ToLower = fileInfo.Directory.Name.ToLower Then
                        AccessDenied = True
                        outputfile = Path.Combine(Path.Combine(outputPath, String.Format(Constants.LANGUAGE_FOLDER_DRIVE, drive.Name(0), AppText.ImageResources.DriveLetterFolderName())), langCode)
                        Exit For
                    End If
                Next

                If Not AccessDenied Then
                    'Save the file in the path, just at one level above the OutputPath.
                    If fileInfo.Directory.Name.ToLower = AppText.ImageResources.EnUsFolderName().ToLower Then
                        outputfile = Path.Combine(outputPath, langCode)
                    ElseIf fileInfo.Directory.Name.ToLower = langCode.ToLower Then
                        outputfile = Path.Combine(outputPath, fileInfo.Directory.Name)
                    Else
                        outputfile = Path.Combine(Path.Combine(outputPath, fileInfo.Directory.Name), langCode)
                    End If
                End If
            End If
            ' A path that is neither an existing folder nor an existing file yields an empty
            ' string.
            Return outputfile
        End If
    End Function

    Private Function HasReadAccess(ByVal itemIndex As Integer, ByVal outputFilePath As String, Optional ByRef exceptionString As String = "") As Boolean
        ' The check always runs for the current Windows identity; status updates for itemIndex
        ' happen inside CheckReadAccess.
        If CheckReadAccess(WindowsIdentity.GetCurrent(), outputFilePath, itemIndex, exceptionString) = False Then Return False
        Return True
    End Function

    ''' <summary>
    '''     Method to check whether the logged in user has read access to the file path
    ''' </summary>
    ''' <param name="user">
    '''     The windows identity corresponding to the logged in user.
    ''' </param>
    ''' <param name="filePath">
    '''     The complete file path.
    ''' </param>
    ''' <param name="MessageString">
    '''     An error message if there is any exception.
    ''' </param>
    ''' <param name="itemIndex">Index of the translation or download item to be used to reset translation status
    ''' in case if any exceptions</param>
    ''' <remarks>We need to use this method to check if the user does not have read permission over the files.</remarks>
    Public Function CheckReadAccess _
    (ByVal user As WindowsIdentity, ByVal filePath As String, ByVal itemIndex As Integer, _
     Optional ByRef MessageString As String = "") As Boolean
        ' Every failing path sets the item to Failed and fills MessageString before returning
        ' False.
        Dim rules As AuthorizationRuleCollection = Nothing
        Dim hasAccess As Boolean = False
        Dim hasAccessDeny As Boolean = False

        'defining dir,fileinfo outside the try block as incase a path is too long to create a dir or file it
        'throws an error and goes to catch and variable is unassigned
        Dim dir As DirectoryInfo = Nothing

        Try
            dir = New DirectoryInfo(filePath)
        Catch ex As ArgumentException
            ' Classification relies on the exception message containing these constants. Any other
            ' ArgumentException is mapped through GetStatusByException.
            If ex.Message.Contains(Constants.NOT_VALID_FORMATS) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.URIFormatsNotSupported)
                MessageString = GetStatusMessage(Status.URIFormatsNotSupported)
            ElseIf ex.Message.Contains(Constants.INVALID_FORMATS) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathHasInvalidCharacters)
                MessageString = GetStatusMessage(Status.SourcePathHasInvalidCharacters)
            Else
                'If you have an unforeseen ArgumentException you need to handle that too.
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, GetStatusByException(ex))
                MessageString = GetStatusMessage(GetStatusByException(ex))
            End If
            Return False
        Catch ex As PathTooLongException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathTooLongException)
            MessageString = GetStatusMessage(Status.SourcePathTooLongException)
            Return False
        Catch ex As NotSupportedException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
            MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
            Return False
        End Try

        Dim fle As FileInfo = Nothing
        Try
            fle = New FileInfo(filePath)
        Catch ex As PathTooLongException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathTooLongException)
            MessageString = GetStatusMessage(Status.SourcePathTooLongException)
            Return False
        End Try

        ' Only an IOException whose message starts with ERROR_FORMAT_FILE_NOT_FOUND fails the item
        ' here. Other IOExceptions are ignored and the existence checks below decide.
        Try
            If Not IsNothing(fle) Then
                'If we have corrupted shortcut the stream doesn't have an extention
                If (fle.Attributes And FileAttributes.Directory) <> FileAttributes.Directory Then
                    If Not (Globals.IsFileSupportedAndCanFilter(fle.Extension, TranslationType.FilesAndFolder, activeProfile)) Then
                        UpdateItemStatus2(itemIndex, TranslationStatus.Failed, GetStatusByName(AppResources.Strings2.Message76()))
                        MessageString = GetStatusMessage(GetStatusByName(AppResources.Strings2.Message76()))
                        Return False
                    End If
                End If
            End If
        Catch ex As IOException
            'Added for 4713
            If ex.Message.StartsWith(Constants.ERROR_FORMAT_FILE_NOT_FOUND) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, GetStatusByException(ex))
                MessageString = GetStatusMessage(GetStatusByException(ex))
                Return False
            End If
        Catch ex As UnauthorizedAccessException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
            MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
            Return False
        End Try

        ' A path that is neither a directory nor a file fails here, after the extension check has
        ' already run.
        If Directory.Exists(filePath) = False Then
            If File.Exists(filePath) = False Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, GetStatusByName(AppResources.Strings2.Message71()))
                MessageString = GetStatusMessage(GetStatusByName(AppResources.Strings2.Message71()))
                Return False
            Else
                'for a file on clicking it,the code was attempting to translate and this was causing errors as
                'the file was being used by 3rd party app(e.g.word)
                'till the time 3rd party app is using the file,it could not be translated and the file remains locked
                'so translate only if the file can be accessed
                Dim fs As Stream = Nothing
                ' Opening for read detects a file locked by another application. A sharing failure
                ' lands in the general handler as UnknownError, not as access denied. The Finally
                ' closes the stream on every return path.
                Try
                    'this statement will throw an exception if the file is not accessible
                    fs = New FileStream(filePath, FileMode.Open, FileAccess.Read)
                    If fs.CanRead = False Then
                        UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
                        MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
                        Return False
                    End If

                Catch ex As UnauthorizedAccessException
                    UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
                    MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
                    Return False
                Catch ex As Exception
                    'Catching the exception if there is some error other than access denied which is handled sepaartely.
                    UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.UnknownError)
                    MessageString = GetStatusMessage(Status.UnknownError)
                    Return False
                Finally
                    If Not fs Is Nothing Then
                        'close the stream
                        fs.Close()
                        fs = Nothing
                    End If
                End Try
            End If
        End If

        ' dir was built from the same path, so a file reports no Directory attribute and returns
        ' True here. For files, the open test above is the whole check.
        If (dir.Attributes And FileAttributes.Directory) <> FileAttributes.Directory Then
            Return True
        Else
            'Code added for the bug number 888 on 09-Mar-2010
            'Added a try catch to when the directories are there and there is no access to the directories which do not have any access to these dirs on fileserver SourceFiles.

            Try
                ' Rules are read as NTAccount, so user.Name and the constants are compared as
                ' account name strings with case-sensitive Equals. GetDirectories forces a real
                ' listing, which raises UnauthorizedAccessException even when the ACL itself could
                ' be read. If GetAccessControl fails with another exception, rules stays Nothing
                ' and the method ends in the access-denied failure.
                rules = dir.GetAccessControl.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount))
                dir.GetDirectories()
            Catch ex As UnauthorizedAccessException
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
                MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
                Return False
            Catch ex As Exception
            End Try

            If Not IsNothing(rules) Then
                Dim iCount As Integer = 0
                For iCount = 0 To rules.Count - 1
                    Dim rl As FileSystemAccessRule = CType(rules.Item(iCount), FileSystemAccessRule)
                    ' Under the C_DRIVE_PATH prefix the identity is not checked at all: the first
                    ' Allow rule of any account grants read access.
                    If filePath.StartsWith(Constants.C_DRIVE_PATH) Then

                        If rl.AccessControlType = AccessControlType.Allow Then
                            Return True
                        End If

                    ElseIf (user.Name.Equals(rl.IdentityReference.Value) OrElse rl.IdentityReference.Value.Equals(Constants.USER_SID_EVERYONE)) Then
                        If rl.AccessControlType.Equals(AccessControlType.Deny) Then
                            ' Not binds looser than <>, so this reads as "the deny rule covers
                            ' ReadData". A matching deny then outweighs any allow for the same
                            ' path, whichever comes first in the list.
                            If Not (rl.FileSystemRights And FileSystemRights.ReadData) <> FileSystemRights.ReadData Then
                                hasAccessDeny = True
                            End If
                        ElseIf rl.AccessControlType.Equals(AccessControlType.Allow) Then
                            If (rl.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                                hasAccess = True
                            End If
                        End If
                    End If
                Next

                ' The BUILTINUSERS pass runs only when no rule for the user name or the Everyone
                ' constant mentioned ReadData. It stops at the first BUILTINUSERS rule, whether
                ' allow or deny.
                If Not hasAccess AndAlso Not hasAccessDeny Then
                    iCount = 0
                    For iCount = 0 To rules.Count - 1
                        Dim rl As FileSystemAccessRule = CType(rules.Item(iCount), FileSystemAccessRule)
                        If filePath.StartsWith(Constants.C_DRIVE_PATH) Then

                            If rl.AccessControlType = AccessControlType.Allow Then
                                Return True
                            End If

                        ElseIf rl.IdentityReference.Value.Equals(Constants.USER_SID_BUILTINUSERS) Then
                            If rl.AccessControlType.Equals(AccessControlType.Deny) Then
                                ' A deny on this group blocks only when it covers every Read bit.
                                ' A narrower deny ends the search without setting either flag, so
                                ' the item still fails as access denied at the bottom.
                                If (rl.FileSystemRights And FileSystemRights.Read) <> FileSystemRights.Read Then
                                    Exit For
                                Else
                                    hasAccessDeny = True
                                    Exit For
                                End If
                            ElseIf rl.AccessControlType.Equals(AccessControlType.Allow) Then
                                If (rl.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                                    hasAccess = True
                                End If
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            'Remember if you have only deny access to readData then you cannot have it
            If hasAccess And Not hasAccessDeny Then
                Return True
            End If


        End If
        'End if of Code added for the bug number 888 on 09-Mar-2010
        UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.SourcePathAccessDenied)
        MessageString = GetStatusMessage(Status.SourcePathAccessDenied)
        Return False

    End Function

    ''' <summary>
    ''' Zero counts as not positive.
    ''' </summary>
    Private Shared Function IsPositiveIndex(ByVal pathNameIndex As Integer) As Boolean
        If pathNameIndex <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Function IsPositiveNumber(ByVal importColIndex As Integer) As Boolean
        If importColIndex <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function


    Private Function PrepareOutputFolder(ByVal itemIndex As Integer, ByVal sourcePath As String, ByVal outPath As String, Optional ByRef exceptionString As String = "") As Boolean

        Dim fsOutput As FileStream = Nothing
        Dim outFullPath As String = String.Empty
        Dim tempOutputpath As String = String.Empty
        Dim dirOutput As DirectoryInfo = Nothing
        Dim outputFileInfo As FileInfo
        Dim createdDirectory As DirectoryInfo

        Try

            'Check whether the source path has illegal characters
            If Path.GetExtension(sourcePath) <> String.Empty Then
                Try
                    ' The FileInfo is built only so that an over-long combined output file path is
                    ' reported as OutputPathTooLongException.
                    outputFileInfo = New FileInfo(Path.Combine(outPath, Path.GetFileName(sourcePath)))

                Catch ex As PathTooLongException
                    UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathTooLongException)
                    exceptionString = GetStatusMessage(Status.OutputPathTooLongException)
                    Return False
                End Try
            End If
            'Check whether the output path has illegal characters


            For Each invalidpaths As String In outPath.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries)
                ' Any backslash-separated segment that is blank once the INVALID_PATH text is
                ' removed fails the item.
                If invalidpaths.Replace(Constants.INVALID_PATH, String.Empty).Trim() = String.Empty Then
                    UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathHasInvalidCharacters)
                    exceptionString = GetStatusMessage(Status.OutputPathHasInvalidCharacters)
                    Return False
                End If
            Next
            'changes are made to ensure that .. are not created for the GO_1762 in GP_874
            If Not outPath.EndsWith(Constants.BACK_SLASH) Then
                ' HasWriteAccess trims this separator again and appends TEMP_TEXT_FILE_NAME
                ' directly to the result.
                outPath = outPath & Constants.BACK_SLASH
            End If


            'Createing OutUPutRomPath

            If Not Directory.Exists(outPath) Then
                Try
                    ' Only UnauthorizedAccessException is reported here as OutputPathAccessDenied;
                    ' other failures reach the outer handlers.
                    createdDirectory = Directory.CreateDirectory(outPath)

                Catch ex As UnauthorizedAccessException
                    UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathAccessDenied)
                    exceptionString = GetStatusMessage(Status.OutputPathAccessDenied)
                    Return False
                End Try
            End If
            ''End of code to create output directory 


            'Check whether we have write access for the output root path.
            'fixing issue 409
            If Not (HasWriteAccess(outPath)) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathAccessDenied)
                exceptionString = GetStatusMessage(Status.OutputPathAccessDenied)
                Return False
            End If

        Catch ex As PathTooLongException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathTooLongException)
            exceptionString = GetStatusMessage(Status.OutputPathTooLongException)
            Return False
        Catch ex As UnauthorizedAccessException
            UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathAccessDenied)
            exceptionString = GetStatusMessage(Status.OutputPathAccessDenied)
            Return False
        Catch ex As ArgumentException
            If ex.Message.Contains(Constants.NOT_VALID_FORMATS) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.URIFormatsNotSupported)
                exceptionString = GetStatusMessage(Status.URIFormatsNotSupported)
            ElseIf ex.Message.Contains(Constants.INVALID_FORMATS) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathHasInvalidCharacters)
                exceptionString = GetStatusMessage(Status.OutputPathHasInvalidCharacters)
            End If
            Return False
        Catch ex As Exception
            ' This message returns False without changing the item status or exceptionString.
            If ex.Message = Constants.PROCESS_RUNNING_EXCEPTION_MSG Then
                Return False
            ElseIf ex.Message.Contains(Constants.INVALID_FORMATS) Then
                UpdateItemStatus2(itemIndex, TranslationStatus.Failed, Status.OutputPathHasInvalidCharacters)
                exceptionString = GetStatusMessage(Status.OutputPathHasInvalidCharacters)
            End If
            Return False
        Finally
            Try
                If Not IsNothing(fsOutput) Then
                    fsOutput.Close()
                    fsOutput = Nothing
                    File.Delete(tempOutputpath)
                End If
                If Not IsNothing(dirOutput) Then
                    dirOutput = Nothing
                    Directory.Delete(outFullPath)
                End If

            Catch ex As Exception

            End Try

        End Try
        Return True
    End Function
    ''' <summary>
    ''' Check whether we have write access for the directory or not.
    ''' </summary>
    ''' <param name="dirPath"></param>
    ''' <returns></returns>
    Private Shared Function HasWriteAccess(ByVal dirPath As String) As Boolean
        'Validate the path
        If String.IsNullOrEmpty(dirPath) Then Return False
        Dim fs As FileStream = Nothing
        Dim hasWriteAcces As Boolean = False
        Dim users As AuthorizationRuleCollection = Nothing

        Dim userIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()

        Try
            'First loop through the rules to find whether the user have permission or not for a  user, a user group or for Everyone
            Dim directoryInfo As DirectorySecurity = Directory.GetAccessControl(dirPath, AccessControlSections.Access)
            ' Rules are read as SecurityIdentifier so each IdentityReference can be cast below and
            ' compared with the token's user and group SIDs.
            users = directoryInfo.GetAccessRules(True, True, GetType(SecurityIdentifier))
            For Each account As FileSystemAccessRule In users
                Dim sid As SecurityIdentifier = CType(account.IdentityReference, SecurityIdentifier)
                    If (account.FileSystemRights And FileSystemRights.WriteData) = FileSystemRights.WriteData _
                        Or (account.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                        ' An account SID must equal the current user; any other SID counts when it
                        ' is among the token's groups. The first matching rule decides: a deny
                        ' returns False, and an allow ends the loop.
                        If (sid.IsAccountSid() AndAlso userIdentity.User = sid) _
                           Or (Not sid.IsAccountSid() AndAlso userIdentity.Groups.Contains(sid)) Then
                            'Checks whether user is in group of denied user then return false
                            If account.AccessControlType = AccessControlType.Deny Then
                                Return False
                            Else
                                hasWriteAcces = True
                                Exit For
                            End If
                        End If

                    End If
            Next
            If Not hasWriteAcces Then
                Return hasWriteAcces
            Else

                ' The ACL result is confirmed by actually creating a file. The constant is
                ' appended right after the trimmed path, so it needs its own leading separator for
                ' the file to land inside dirPath. A failed create throws and returns False
                ' through the Catch.
                fs = New FileStream(dirPath.TrimEnd("\"c) & Constants.TEMP_TEXT_FILE_NAME, FileMode.Create, FileAccess.ReadWrite)
                If fs.CanWrite Then
                    hasWriteAcces = True
                Else
                    hasWriteAcces = False
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs.Dispose()
                End If

                'End of Code to check whether we really have write access

                'delete the temp file which is created 
                If File.Exists(dirPath.TrimEnd("\"c) & Constants.TEMP_TEXT_FILE_NAME) Then
                    File.Delete(dirPath.TrimEnd("\"c) & Constants.TEMP_TEXT_FILE_NAME)
                End If


                If hasWriteAcces Then
                    ' FolderAllowsAccess is consulted only after both the ACL and the probe file
                    ' succeeded.
                    hasWriteAcces = FolderAllowsAccess(dirPath)
                End If

            End If
            Return hasWriteAcces
        Catch
            Return False
        End Try

    End Function
#End Region

End Class
