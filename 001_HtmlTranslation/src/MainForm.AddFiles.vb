' Builds and manages the file list shown in the conversion list view, and opens, copies or
' summarises the files in it. Dropped files and recursive folder scans become FileToTranslate
' records, which AddFilesToList turns into TranslationListViewItem rows. AddFilesToList reads
' activeProfile.SourcePath, so callers set it before handing over a list. Subitem order in
' AddFilesToList must match the MainListViewColumns indices used when reading rows back. The
' status and progress helpers marshal onto the UI thread with Invoke, so worker threads can call
' them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports TranslationListItems
Imports AppResources

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the folder holding the path stored by SetDestinationFile. For rows added by
    ''' AddFilesToList that is the original file's full path. Needs at least one selected item,
    ''' because SelectedItems(0) is indexed directly.
    ''' </summary>
    Private Sub OpenSelectedItemFolder()

        If (Not IsNothing(CType(lvwConversion.SelectedItems(0), TranslationListViewItem).GetDestinationFile())) Then

            OpenSourceFolder(Path.GetDirectoryName(CType(lvwConversion.SelectedItems(0), TranslationListViewItem).GetDestinationFile()))


        End If
    End Sub
    ''' <summary>
    ''' Opens the folder of the selected row's translated file when that file lies under the
    ''' configured destination folder. Otherwise it opens a folder derived from the destination
    ''' setting, creating folders as needed.
    ''' </summary>
    Private Sub OpenDestinationFolder()

        ' With an empty list or no selection, the method falls back to the configured destination
        ' setting and returns before any directory is created.
        If lvwConversion.Items.Count > 0 Then
            If IsNothing(lvwConversion.SelectedItems()) Then
                OpenSourceFolder(Path.GetDirectoryName(objGeneralSettings.DestinationFolder))

                Exit Sub
            End If
            If lvwConversion.SelectedItems.Count <= 0 Then
                OpenSourceFolder(Path.GetDirectoryName(objGeneralSettings.DestinationFolder))
                Exit Sub
            End If
        Else
            OpenSourceFolder(Path.GetDirectoryName(objGeneralSettings.DestinationFolder))

            Exit Sub
        End If
        ' The trailing backslash lets the prefix test match only whole folder names. It also makes
        ' Path.GetDirectoryName return the folder itself: "C:\Out\" gives "C:\Out", while "C:\Out"
        ' would give "C:\".
        Dim destinationFolder As String = objGeneralSettings.DestinationFolder
        If Not destinationFolder.EndsWith("\") Then
            destinationFolder += "\"
        End If
        Try
            If Directory.Exists(destinationFolder) Then
                Dim destinationFilePath As String = CType(lvwConversion.SelectedItems(0), TranslationListViewItem).GetTranslatedFile()
                ' The match ignores case, so destination "C:\Out\" matches "c:\out\fr\a.htm", and
                ' "c:\out\fr" is created if missing and then opened.
                If Not String.IsNullOrEmpty(destinationFilePath) AndAlso destinationFilePath.ToLower().Contains(destinationFolder.ToLower()) Then
                    If Not Directory.Exists(Path.GetDirectoryName(destinationFilePath)) Then
                        Directory.CreateDirectory(Path.GetDirectoryName(destinationFilePath))
                    End If
                    OpenSourceFolder(Path.GetDirectoryName(destinationFilePath))

                Else
                    OpenSourceFolder(Path.GetDirectoryName(destinationFolder))
                End If
            Else
                If Not Directory.Exists(destinationFolder) Then
                    Directory.CreateDirectory(destinationFolder)
                End If
                OpenSourceFolder(Path.GetDirectoryName(destinationFolder))

            End If

        Catch et As UnauthorizedAccessException

            ' Creating a directory without permission lands here; the folder is not opened and a
            ' warning is shown instead.
            DisplayMessage(Strings2.Message2(), Strings2.Message163(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected row's translated file into a folder the user picks. Nothing happens if
    ''' the dialog is cancelled or the row has no translated path.
    ''' </summary>
    Private Sub CopySelectedFile()

        If (GetFolderBrowserDialog().ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim FilePath As String = CType(lvwConversion.SelectedItems(0), TranslationListViewItem).GetTranslatedFile()
            If Not String.IsNullOrEmpty(FilePath) Then
                Dim translatedFile As System.IO.FileInfo
                translatedFile = New System.IO.FileInfo(FilePath)
                If translatedFile.Exists Then
                    Dim targetPath As String = System.IO.Path.Combine(GetFolderBrowserDialog().SelectedPath, translatedFile.Name)
                    ' A new target is copied directly. An existing one is overwritten only after a
                    ' Yes answer, and the prompt defaults to No.
                    If Not System.IO.File.Exists(targetPath) Then
                        translatedFile.CopyTo(System.IO.Path.Combine(GetFolderBrowserDialog().SelectedPath, translatedFile.Name))
                    ElseIf DisplayMessage(Strings2.FileExistsPrompt(), Strings2.Message192(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        translatedFile.CopyTo(targetPath, True)
                    End If
                Else
                    ' The translated file has not been produced yet, so its full path is reported
                    ' instead of copying.
                    DisplayMessage(String.Format(Strings2.Message72(), translatedFile.FullName), Strings2.Message39(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds a plain-text report with a header, a blank line, then five "label: value" lines and a
    ''' blank line per row, and passes it to SaveSummary.SaveInfo.
    ''' </summary>
    Private Sub BuildSummaryReport()

        Dim strSummary As New StringBuilder
        strSummary.AppendLine(Strings2.Message267())
        strSummary.AppendLine()
        For row As Integer = 0 To lvwConversion.Items.Count - 1
            ' Paths come from the item's stored values, while languages and status come from
            ' subitem text. Those subitem indices depend on the add order in AddFilesToList.
            strSummary.AppendLine(String.Format("{0}: {1}", Strings2.Message262(), CType(lvwConversion.Items(row), TranslationListViewItem).GetDestinationFile()))
            strSummary.AppendLine(String.Format("{0}: {1}", Strings2.Message137(), lvwConversion.Items(row).SubItems(MainListViewColumns.ColSourceLanguage).Text))
            strSummary.AppendLine(String.Format("{0}: {1}", Strings2.Message263(), CType(lvwConversion.Items(row), TranslationListViewItem).GetTranslatedFile()))
            strSummary.AppendLine(String.Format("{0}: {1}", Strings2.Message134(), lvwConversion.Items(row).SubItems(MainListViewColumns.ColTargetLanguage).Text))
            strSummary.AppendLine(String.Format("{0}: {1}", Strings2.Message138(), lvwConversion.Items(row).SubItems(MainListViewColumns.ColStatus).Text))
            strSummary.AppendLine()
        Next
        SaveSummary.SaveInfo(strSummary)
    End Sub

    ''' <summary>
    ''' Adds each supported dropped file as its own one-item batch. Unsupported files are skipped,
    ''' as are files whose processing raises an access or IO error.
    ''' </summary>
    Private Sub AddDroppedFiles(ByVal FileList As String())

        Dim file As String
        Dim relativePath As String
        Dim strTempTranslatedFilePath As String

        Dim tFile As FileToTranslate
        Dim listTFile As List(Of FileToTranslate)
        For Each file In FileList
            If Globals.IsFileSupportedAndCanFilter(Path.GetExtension(file), TranslationType.FilesAndFolder, activeProfile) Then


                ' AddFilesToList reads activeProfile.SourcePath, so it must be set to this file
                ' before the call below.
                activeProfile.SourcePath = file
                ' relativePath is the output folder for this file; the translated name is joined
                ' onto it.
                relativePath = ResolveOutputPath(file)
                Try
                    Dim fInfo As New FileInfo(file)

                    listTFile = New List(Of FileToTranslate)
                    SetStatusText(Strings2.Message11())
                    If IsNothing(listTFile) Then
                        listTFile = New List(Of FileToTranslate)
                    Else
                        listTFile.Clear()
                    End If
                    strTempTranslatedFilePath = Path.Combine(relativePath, fInfo.Name)

                    ' For files ending in the looked-up suffix, the name becomes the part up to
                    ' and including the first dot, then the last segment of relativePath, then the
                    ' suffix. Example: "C:\in\page.x" with relativePath "D:\out\fr" gives "page."
                    ' + "fr" + suffix.
                    If file.ToLower().EndsWith(StringResources.StringLookup.GetString(10206)) Then
                        Dim strTranslatedName As String = ""
                        strTranslatedName = file.Substring(file.LastIndexOf("\") + 1)
                        strTranslatedName = strTranslatedName.Substring(0, strTranslatedName.IndexOf("."c) + 1)
                        strTranslatedName += relativePath.Substring(relativePath.LastIndexOf("\") + 1)

                        strTranslatedName += StringResources.StringLookup.GetString(10206)

                        strTempTranslatedFilePath = Path.Combine(relativePath, strTranslatedName)
                    End If
                    tFile = New FileToTranslate
                    With tFile
                        .OriginalFileName = file
                        .TranslatedFileName = strTempTranslatedFilePath
                        .Status = TranslationStatus.Pending
                    End With

                    listTFile.Add(tFile)
                    _translationType = TranslationType.FilesAndFolder

                    ' Detaching OnItemChecked keeps it from running when AddFilesToList sets
                    ' Checked = True on each new row. It is reattached afterwards.
                    RemoveHandler lvwConversion.ItemChecked, AddressOf OnItemChecked
                    AddFilesToList(listTFile)
                    AddHandler lvwConversion.ItemChecked, AddressOf OnItemChecked


                Catch et As UnauthorizedAccessException
                Catch et As IOException
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns FileToTranslate records into list view rows on the UI thread, re-invoking itself
    ''' through Invoke when called from another thread. A Nothing list does nothing.
    ''' </summary>
    Private Sub AddFilesToList(ByRef listFilesToTranslate As List(Of FileToTranslate))

        If Me.InvokeRequired Then
            Dim d As New AddFilesDelegate(AddressOf AddFilesToList)
            Me.Invoke(d, New Object() {listFilesToTranslate})
        Else
            If IsNothing(listFilesToTranslate) Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim tmpFilePath As String
            ' When SourcePath is a directory, a trailing backslash is added before it is used.
            tmpFilePath = activeProfile.SourcePath
            If Directory.Exists(tmpFilePath) Then
                If Not tmpFilePath.EndsWith("\") Then
                    tmpFilePath += "\"
                End If
            End If
            Dim rootDirInfo As FileInfo = New FileInfo(tmpFilePath)
            Dim nDirectory As Integer = tmpFilePath.LastIndexOf("\") + 1
            ' Loop through them all to populate the ListView.
            Dim MainSourceFile As FileInfo = Nothing
            Dim MainTargetFile As FileInfo = Nothing
            Dim sFile As ListViewItem.ListViewSubItem
            Dim fileIcon As System.Drawing.Icon = Nothing
            ' Disable ListView painting to the screen until we are done.
            lvwConversion.BeginUpdate()
            For index As Integer = 0 To listFilesToTranslate.Count - 1
                Try

                    MainSourceFile = New FileInfo(listFilesToTranslate(index).OriginalFileName)
                    MainTargetFile = New FileInfo(listFilesToTranslate(index).TranslatedFileName)
                    ' Duplicates are detected by the original full path, compared without regard
                    ' to case. Exit Try skips the rest of this item, but the Finally block still
                    ' runs.
                    If IsFileAlreadyListed(MainSourceFile.FullName) Then
                        Exit Try
                    End If
                    ' Shell icons are fetched once per extension and cached in _fileIconList under
                    ' the extension key. A zero handle means no icon is cached.
                    If Me._fileIconList.Images.IndexOfKey(MainSourceFile.Extension) = -1 Then
                        _lastShellResult = NativeInterop.DiskSpaceChecker.SHGetFileInfo(MainSourceFile.FullName, 0,
                           _shellFileInfo, Marshal.SizeOf(_shellFileInfo),
                           257)
                        fileIcon = Nothing
                        If Not (_shellFileInfo.Handle = IntPtr.Zero) Then
                            fileIcon = System.Drawing.Icon.FromHandle(_shellFileInfo.Handle)
                        End If
                        If Not IsNothing(fileIcon) Then
                            Me._fileIconList.Images.Add(MainSourceFile.Extension, fileIcon)
                        End If
                    End If
                    Dim itmFile As TranslationListViewItem
                    ' The row uses the extension as its image key only if the small image list
                    ' holds that key; otherwise it gets no image.
                    If lvwConversion.SmallImageList.Images.IndexOfKey(MainSourceFile.Extension) > -1 Then
                        itmFile = New TranslationListViewItem("", MainSourceFile.Extension)
                    Else
                        itmFile = New TranslationListViewItem("", "")
                    End If
                    ' Per-subitem styling needs this off, or the blue underlined file name below
                    ' would take the row's style.
                    itmFile.UseItemStyleForSubItems = False

                    ' New rows start checked. AddDroppedFiles detaches ItemChecked around this
                    ' call, so no check event runs for it.
                    itmFile.Checked = True
                    'Set the file name
                    sFile = itmFile.SubItems.Add(MainSourceFile.FullName.Substring(MainSourceFile.FullName.LastIndexOf("\") + 1))
                    ' The "destination file" value holds the original file's full path, while the
                    ' "source file" value holds the profile's source path. BuildTranslatedFilePath
                    ' below combines the two.
                    itmFile.SetDestinationFile(MainSourceFile.FullName)
                    itmFile.SetSourceFile(activeProfile.SourcePath)
                    sFile.ForeColor = Color.Blue
                    sFile.Font = New Font(sFile.Font, System.Drawing.FontStyle.Underline)
                    'Set the folder
                    itmFile.SubItems.Add(String.Empty)
                    'Set the source language
                    itmFile.SetSourceLanguage(CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo))
                    'Set the target file
                    itmFile.SubItems.Add(BuildTranslatedFilePath(itmFile.GetSourceFile(), itmFile.GetDestinationFile(), TranslatedFilePathType.Relative))
                    ' The relative form is shown in the grid and the absolute form is stored for
                    ' opening, copying and summaries.
                    itmFile.SetTranslatedFile(BuildTranslatedFilePath(itmFile.GetSourceFile(), itmFile.GetDestinationFile(), TranslatedFilePathType.Absolute))
                    'Set the target language
                    itmFile.SubItems.Add(cbxToLanguage.SelectedItem.ToString)
                    itmFile.SetTargetLanguage(CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo))
                    'Set the status
                    itmFile.SubItems.Add(GetTranslationStatusText(listFilesToTranslate(index).Status))
                    itmFile.SetTranslationStatus(listFilesToTranslate(index).Status)
                    ' Path text containing a backslash gets one leading tab, a bare name gets two.
                    ' For example "fr\a.htm" becomes one tab plus "fr\a.htm", and "a.htm" becomes
                    ' two tabs plus "a.htm".
                    If itmFile.SubItems(MainListViewColumns.ColSourceFile).Text.Contains("\") Then
                        itmFile.SubItems.Add(vbTab & itmFile.SubItems(MainListViewColumns.ColSourceFile).Text)
                    Else
                        itmFile.SubItems.Add(vbTab + vbTab & itmFile.SubItems(MainListViewColumns.ColSourceFile).Text)
                    End If
                    If itmFile.SubItems(MainListViewColumns.ColDestinationFile).Text.Contains("\") Then
                        itmFile.SubItems.Add(vbTab & itmFile.SubItems(MainListViewColumns.ColDestinationFile).Text)
                    Else
                        itmFile.SubItems.Add(vbTab + vbTab + itmFile.SubItems(MainListViewColumns.ColDestinationFile).Text)
                    End If

                    ' The file status starts as Pending, regardless of the status passed in the
                    ' record.
                    itmFile.SetFileStatus(Globals.Status.Pending)
                    Me.lvwConversion.Items.Add(itmFile)


                Catch et As PathTooLongException
                    ' In FilesAndFolder mode a too-long path ends the loop, and the item count,
                    ' selection, cursor and button updates after it still run. In other modes only
                    ' this item is dropped.
                    If Me._translationType = TranslationType.FilesAndFolder Then
                        Exit For
                    Else
                        Exit Try
                    End If

                Finally
                    Me.lvwConversion.EndUpdate()
                End Try
            Next


            ' After the loop the total count, the selected-count display and the selection are
            ' refreshed. Then the last row is selected and scrolled into view, so the newest
            ' addition is visible.
            statusStripLblTotalNoOfFiles.Text = String.Format(StringResources.StringLookup.GetString(7604), Strings2.Message283(), lvwConversion.Items.Count)
            UpdateSelectedFilesCount()

            If Not IsNothing(lvwConversion.SelectedItems) Then
                lvwConversion.SelectedItems.Clear()
            End If
            ' Save, clear, select-all and Translate controls are enabled only when the list is
            ' non-empty.
            If lvwConversion.Items.Count > 0 Then
                lvwConversion.Items(lvwConversion.Items.Count - 1).Selected = True
                lvwConversion.Items(lvwConversion.Items.Count - 1).EnsureVisible()
                SetSaveProfileEnabled(True)

                mnuSaveProfileAs.Enabled = True
                btnClearList.Enabled = True

            End If
            Me.lvwConversion.EndUpdate()
            Me.Cursor = Cursors.Default
            If lvwConversion.Items.Count > 0 Then
                UpdateSelectAllState(True)

                UpdateTranslateButtonMode(TranslateButtonMode.Translate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks whether the list already has this path, using the case-insensitive comparison below.
    ''' It is a linear scan over all rows for each call.
    ''' </summary>
    Private Function IsFileAlreadyListed(ByVal FilePath As String) As Boolean

        If lvwConversion.Items.Count > 0 Then
            Dim itmTest As TranslationListViewItem

            For iCtr As Integer = 0 To lvwConversion.Items.Count - 1
                itmTest = CType(lvwConversion.Items(iCtr), TranslationListViewItem)
                If Not IsNothing(itmTest.GetDestinationFile()) Then
                    If String.Compare(itmTest.GetDestinationFile(), FilePath, True) = 0 Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Walks rootDir and appends a Pending record for every supported file. relativeDir grows by
    ''' one folder name per level: relativeDir "out" and subfolder "img" give "out\img\x.htm" for
    ''' x.htm.
    ''' </summary>
    Private Sub CollectFilesRecursively(ByVal rootDir As String, ByVal relativeDir As String,
                          ByRef listFiles As List(Of FileToTranslate))
        Dim relativePath As String


        Dim strTPath As String
        Dim tFile As FileToTranslate = New FileToTranslate

        Dim fileEntries As String() = Nothing
        Dim fInfo As FileInfo
        Try
            ' If the directory cannot be listed, fileEntries stays Nothing and the folder
            ' contributes no files.
            fileEntries = Directory.GetFileSystemEntries(rootDir)
        Catch ex As Exception

        End Try

        If IsNothing(fileEntries) Then
            Exit Sub
        End If

        Try
            For Each fileEntry As String In fileEntries

                fInfo = New FileInfo(fileEntry)
                If (fInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then

                    ' In command-line mode the includeSubdirectories flag decides whether to
                    ' recurse; otherwise the active profile's setting decides.
                    If commandLineTranslation Then
                        If includeSubdirectories Then
                            relativePath = Path.Combine(relativeDir, fInfo.Name)
                            CollectFilesRecursively(fInfo.FullName, relativePath, listFiles)
                        End If
                    ElseIf activeProfile.ProfileFileSettings.IncludeSubDirectories Then

                        relativePath = Path.Combine(relativeDir, fInfo.Name)
                        CollectFilesRecursively(fInfo.FullName, relativePath, listFiles)
                    End If
                Else

                    If IsFileSupportedAndCanFilter(fInfo.Extension, TranslationType.FilesAndFolder, activeProfile) Then
                        'Set Original filename and translated file name and the status

                        tFile.OriginalFileName = fInfo.FullName
                        strTPath = Path.Combine(relativeDir, fInfo.Name)
                        tFile.TranslatedFileName = strTPath
                        tFile.Status = TranslationStatus.Pending
                        listFiles.Add(tFile)
                    End If

                End If
            Next
        Catch ex As Exception

            ' Other errors stop this folder's scan silently. A TranslationCancelled from a nested
            ' call is rethrown, so cancellation reaches the caller.
            If TypeOf ex Is TranslationCancelled Then
                Throw ex
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads languages from the service, falls back to the client database if none arrived, fills
    ''' both combo boxes and selects the requested languages. Cancellation is polled between steps
    ''' when a worker is supplied.
    ''' </summary>
    Private Sub InitializeFormData(ByVal sourceLanguageName As String, ByVal targetLanguageName As String, Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing)


        Call SyncLanguagesFromService()
        If Not IsNothing(worker) AndAlso worker.CancellationPending = True Then
            Exit Sub
        End If
        ' The client database is consulted only when the service sync left LanguageList empty.
        If LanguageList.Count <= 0 Then
            Call GetLanguagesFromClientDB(cbxFromLanguage, ComboboxType.FromLanguage)
        End If
        If Not IsNothing(worker) AndAlso worker.CancellationPending Then
            Exit Sub
        End If

        ' If both sources yielded no languages, the combo boxes are left untouched.
        If LanguageList.Count > 0 Then


            Call FillLanguageCombobox(cbxFromLanguage, ComboboxType.FromLanguage)

            Call FillLanguageCombobox(cbxToLanguage, ComboboxType.ToLanguage)
            Call SelectFromLanguage(sourceLanguageName)

            Call SelectToLanguage(targetLanguageName)


            If Not IsNothing(worker) AndAlso worker.CancellationPending Then
                Exit Sub
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets the status label on the UI thread. Command-line runs skip it entirely.
    ''' </summary>
    Private Sub SetStatusText(ByVal lblText As String)

        If Me.InvokeRequired Then
            Dim d As New Action(Of String)(AddressOf SetStatusText)
            Me.Invoke(d, New Object() {lblText})
        Else
            If commandLineTranslation Then
                Exit Sub
            End If
            StatusStripForShowingStatus.SuspendLayout()
            lblStatus.Text = lblText
            StatusStripForShowingStatus.ResumeLayout()
        End If
    End Sub
    ''' <summary>
    ''' Marshals to the UI thread before setting the source file name label.
    ''' </summary>
    Private Sub SetSourceFileName(ByVal lblText As String)

        If Me.InvokeRequired Then
            Dim d As New Action(Of String)(AddressOf SetSourceFileName)
            Me.Invoke(d, New Object() {lblText})
        Else
            statusStripLblSourceFileName.Text = lblText
        End If

    End Sub
    ''' <summary>
    ''' Sets a progress bar's range on the UI thread. For the file bar, -1 switches it to marquee
    ''' mode with a maximum of 100, and other negative values are ignored. The overall bar also
    ''' resets its value to 0.
    ''' </summary>
    Private Sub SetProgressMaximum(ByVal progressMaximum As Integer, ByVal bar As Progress.ProgressStage)

        If Me.InvokeRequired Then
            Dim d As New ProgressRangeSetter(AddressOf SetProgressMaximum)
            Me.Invoke(d, New Object() {progressMaximum, bar})
        Else
            If bar = Progress.ProgressStage.FileProgressBar Then
                If progressMaximum >= 0 Then
                    pbarFileProgress.Maximum = progressMaximum
                    pbarFileProgress.Style = ProgressBarStyle.Continuous
                ElseIf progressMaximum = -1 Then
                    pbarFileProgress.Maximum = 100
                    pbarFileProgress.Style = ProgressBarStyle.Marquee
                End If
            ElseIf bar = Progress.ProgressStage.OverallProgressBar Then
                pbarOverAllProgress.Maximum = progressMaximum
                pbarOverAllProgress.Value = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a progress bar's maximum into currentVal on the UI thread. SingleFileProgressBar reads
    ''' the overall bar; other stages leave currentVal unchanged.
    ''' </summary>
    Private Sub GetProgressMaximum(ByRef currentVal As Integer, ByVal bar As Progress.ProgressStage)
        If Me.InvokeRequired Then
            Dim d As New GetProgressMaximumDelegate(AddressOf GetProgressMaximum)
            ' Invoke writes the ByRef result into its argument array, so it is read back from there.
            Dim args As Object() = New Object() {currentVal, bar}
            Me.Invoke(d, args)
            currentVal = CInt(args(0))
        Else
            Select Case bar
                Case Progress.ProgressStage.FileProgressBar
                    currentVal = pbarFileProgress.Maximum
                Case Progress.ProgressStage.OverallProgressBar, Progress.ProgressStage.SingleFileProgressBar
                    currentVal = pbarOverAllProgress.Maximum
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Shows one progress bar and hides the other, or hides both and shows the empty label.
    ''' </summary>
    Private Sub SetProgressVisibility(ByVal bar As Progress.ProgressStage, ByVal style As ProgressBarStyle, ByVal visibleVal As Boolean)

        If Me.InvokeRequired Then
            Dim d As New ProgressBarStateSetter(AddressOf SetProgressVisibility)
            Me.Invoke(d, New Object() {bar, style, visibleVal})
            Exit Sub
        End If
        If visibleVal Then
            statusStripLblEmpty.Visible = False
            ' A visible request for any other stage only hides the empty label and leaves both
            ' bars as they were.
            Select Case bar

                Case Progress.ProgressStage.FileProgressBar
                    pbarFileProgress.Visible = True
                    pbarFileProgress.Style = style
                    pbarOverAllProgress.Visible = False
                Case Progress.ProgressStage.OverallProgressBar
                    pbarFileProgress.Visible = False
                    pbarOverAllProgress.Visible = True
                    pbarOverAllProgress.Style = style

            End Select
        Else
            statusStripLblEmpty.Visible = True
            pbarFileProgress.Visible = False
            pbarOverAllProgress.Visible = False
        End If
    End Sub

End Class
