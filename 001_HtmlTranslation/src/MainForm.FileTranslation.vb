' Drives the main form's translation run. A button click or a file-or-folder request validates the
' setup, swaps the GUI into its stop state and starts a fresh BackgroundWorker with
' _translationInput. The worker then calls PickNewFileToTranslate to get, one at a time, the next
' checked list row that is readable, has an output folder and passes the extension filter.
' BuildTranslatedFilePath maps a source file into the output root. The rest handles the licence
' reminder and serial-key dialogs, and the list's select, check, remove and open actions. The
' shared state is _currentOperation, _cancelRequested and _isSingleItemTranslation.
#Region " Imports "

Imports System.IO
Imports System.ComponentModel

Imports TranslationListItems
Imports AppResources


#End Region
Partial Public Class MainForm
    Inherits Form

#Region " Declarations "

    ''' <summary>
    ''' Set to False by HandleTranslateClick and True by StartFileOrFolderTranslation;
    ''' PickNewFileToTranslate reads it to choose between the selected row alone and a scan of all
    ''' checked rows.
    ''' </summary>
    Private _isSingleItemTranslation As Boolean
#End Region

#Region " Methods "

    ''' <summary>
    ''' IsBtnClick True starts a translation and False is the stop request; both paths share the
    ''' cancel flag and _currentOperation with the worker.
    ''' </summary>
    Private Sub HandleTranslateClick(ByVal IsBtnClick As Boolean)

        ' Cleared on every call so that a stop confirmed in an earlier run cannot cut this request
        ' short.
        Me._cancelRequested = False
        Me._isSingleItemTranslation = False
        ' Only a real button click sets this flag; the stop path leaves it as it was.
        If IsBtnClick Then _filePurchasePending = True

        If IsBtnClick Then

            ' A second click while a translation is already marked as running does nothing, so two
            ' runs are never started from the button.
            If (Me._currentOperation = TranslationOperation.Translate) Then
                Exit Sub
            End If

            'Check if translation process is currently on going.
            If Not IsNothing(TranslationBgWorker) AndAlso _
             TranslationBgWorker.IsBusy Then

                ' The old worker is only signalled to stop here; a new worker is created below and
                ' replaces the reference, so the old one is not awaited.
                TranslationBgWorker.CancelAsync()

            End If

            Me._currentOperation = TranslationOperation.Translate

            ' The GUI is disabled before validation, and the Else branch turns it back on when the
            ' setup is rejected.
            SwitchGUIAccess(False)

            If ConfirmTranslationSetup() Then

                StartTranslationGUI()

                ' A new worker is built for each run, with progress and cancellation on, and gets
                ' _translationInput as its argument.
                TranslationBgWorker = New ComponentModel.BackgroundWorker()
                TranslationBgWorker.WorkerSupportsCancellation = True
                TranslationBgWorker.WorkerReportsProgress = True

                TranslationBgWorker.RunWorkerAsync(_translationInput)

            Else

                'Set Current Operation as No Operation.
                Me._currentOperation = TranslationOperation.None

                'Enable the GUI.
                SwitchGUIAccess(True)

            End If

        Else

            'Check if translation process is currently on going.
            If Not IsNothing(TranslationBgWorker) AndAlso _
                TranslationBgWorker.IsBusy Then

                'User clicks cancel, then first ask him if he really want to stop
                If Me._currentOperation = TranslationOperation.Translate Then
                    'Display warning message to end user.
                    ConfirmStopTranslation(String.Format(Strings2.Message238(), String.Empty))
                    ' ConfirmStopTranslation is expected to set _cancelRequested when the user
                    ' agrees; if it is still False the run goes on untouched.
                    If Not _cancelRequested Then
                        Exit Sub
                    End If
                End If
            End If

            ' Reached when no worker is busy, when the operation was not Translate, or after a
            ' confirmed stop, so the mode becomes Cancel in all three cases.
            Me._currentOperation = TranslationOperation.Cancel

            UpdateTranslateButtonMode(TranslateButtonMode.Translate)

        End If


    End Sub

    ''' <summary>
    ''' Starts a translation for one given source and destination path, outside the button flow, and
    ''' marks it as a single-item run.
    ''' </summary>
    Private Sub StartFileOrFolderTranslation(ByVal sourcePath As String, _
                                  ByVal destinationPath As String)

        Me._cancelRequested = False
        Me._isSingleItemTranslation = True

        'Check if translation process is currently on going.
        If Not IsNothing(TranslationBgWorker) AndAlso _
            TranslationBgWorker.IsBusy Then

            ' As in HandleTranslateClick, the busy worker is only signalled and is then replaced
            ' by a new one.
            TranslationBgWorker.CancelAsync()

        End If

        Me._currentOperation = TranslationOperation.Translate

        SwitchGUIAccess(False)

        If ConfirmTranslationSetup() Then

            ' The menu text, the button mode and the two toolbar buttons are switched to their
            ' stop state before the worker starts.
            Me.mnuTranslate.Text = Strings2.Message237()
            UpdateTranslateButtonMode(TranslateButtonMode.StopTranslation) '"Stop Translation"

            tbarTranslate.Visible = False
            tbarStop.Visible = True

            ' The active profile is taken from Globals before its source and destination paths are
            ' overwritten with the paths given to this method.
            Me._translationInput.ActiveProfile = Globals.activeProfile
            Me._translationInput.ActiveProfile.SourcePath = sourcePath
            Me._translationInput.ActiveProfile.DestinationPath = destinationPath

            ' FilesAndFolder is the type that the extension filter in PickNewFileToTranslate
            ' checks against.
            Me._translationType = TranslationType.FilesAndFolder
            TranslationBgWorker = New ComponentModel.BackgroundWorker()
            TranslationBgWorker.WorkerSupportsCancellation = True
            TranslationBgWorker.WorkerReportsProgress = True
            TranslationBgWorker.RunWorkerAsync(_translationInput)

        Else

            ' When the setup is rejected, the same reset as in HandleTranslateClick runs: no
            ' operation, GUI enabled.
            Me._currentOperation = TranslationOperation.None

            SwitchGUIAccess(True)

        End If

    End Sub

    ''' <summary>
    ''' Walks path and adds to totalCount, which is ByRef and so accumulates across the recursion.
    ''' Each file that passes IsFileSupportedAndCanFilter counts as 1, and subfolders are entered
    ''' only when the profile includes subdirectories. Example: a.htm, b.txt and sub\c.htm, with
    ''' subfolders on and only the two .htm files passing the filter, adds 2.
    ''' </summary>
    Private Sub CountSupportedFiles(ByVal path As String, ByRef totalCount As Integer, ByVal tType As TranslationType, ByVal worker As BackgroundWorker)
        ' A pending cancellation ends this level at once, checked both before listing and for each
        ' entry.
        If (worker.CancellationPending) Then
            worker.CancelAsync()
            Exit Sub
        End If
        Dim entries As String() = Nothing
        ' Any error while listing a folder leaves entries as Nothing, so that folder adds nothing
        ' to the count.
        Try
            entries = Directory.GetFileSystemEntries(path)
        Catch ex As Exception
        End Try

        If IsNothing(entries) Then
            Exit Sub
        End If

        For Each entry As String In entries
            If (worker.CancellationPending) Then
                worker.CancelAsync()
                Exit Sub
            End If
            Try
                Dim fInfo As New FileInfo(entry)

                If (fInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                    If Globals.activeProfile.ProfileFileSettings.IncludeSubDirectories Then
                        CountSupportedFiles(fInfo.FullName, totalCount, tType, worker)
                    End If
                Else
                    If Globals.IsFileSupportedAndCanFilter(fInfo.Extension, tType, Globals.activeProfile) Then
                        totalCount += 1
                    End If
                End If

            Catch pex As PathTooLongException

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Returns the next row for the worker to translate, or Nothing when there is none.
    ''' CurrentIndex -1 starts the scan at the first row, and any other value starts it at
    ''' CurrentIndex + 1. Rows that are unchecked, unreadable or without an output folder are passed
    ''' over. Rows whose extension fails the filter are marked Skipped, and the scan goes on.
    ''' </summary>
    Private Function PickNewFileToTranslate(ByVal CurrentIndex As Integer, ByVal IsInterUiThread As Boolean, ByVal worker As BackgroundWorker) As FileToTranslate

        Dim objItemFileToTranslate As FileToTranslate

        ' Called from the worker thread, the method re-enters itself on the UI thread through
        ' Invoke, because it reads and changes the ListView.
        If (Me.InvokeRequired) Then
            Dim GetFileToTranslate As New FileToTranslateProvider(AddressOf PickNewFileToTranslate)
            Dim objRes As Object = Me.Invoke(GetFileToTranslate, _
                            New Object() {CurrentIndex, IsInterUiThread, worker})
            If IsNothing(objRes) Then
                Return Nothing
            Else
                Return DirectCast(objRes, FileToTranslate)
            End If
        End If

        ' An empty list gives Nothing, which tells the caller that no file is left.
        If Me.lvwConversion.Items.Count <= 0 Then Return Nothing

        ' The resolved source root is computed once and is used only by the non-translatable file
        ' copy below.
        Dim sourcePath As String = ResolveOutputPath(Globals.activeProfile.SourcePath)

        If (Me._isSingleItemTranslation) Then
            Dim selectedItem As TranslationListViewItem
            If Not IsNothing(Me.lvwConversion.SelectedItems) Then
                ' In single-item mode the first selected row wins over the CurrentIndex that was
                ' passed in.
                CurrentIndex = Me.lvwConversion.SelectedItems(0).Index
            End If
            selectedItem = CType(Me.lvwConversion.Items.Item(CurrentIndex), TranslationListViewItem)

            objItemFileToTranslate.OriginalFileName = selectedItem.GetDestinationFile()
            objItemFileToTranslate.TranslatedFileName = selectedItem.GetTranslatedFile()
            objItemFileToTranslate.Status = TranslationStatus.Pending
            objItemFileToTranslate.index = CurrentIndex

            ' In single-item mode a failed read check or folder preparation also resets
            ' _currentOperation to None, since no other row will be tried.
            If Not HasReadAccess(CurrentIndex, selectedItem.GetDestinationFile(), "") Then
                _currentOperation = TranslationOperation.None
                Return Nothing
            End If

            If Not PrepareOutputFolder(CurrentIndex, selectedItem.GetDestinationFile(), IO.Path.GetDirectoryName(selectedItem.GetTranslatedFile()), "") Then
                _currentOperation = TranslationOperation.None
                Return Nothing
            End If

            If Not IsNothing(Me.lvwConversion.SelectedItems) Then
                Me.lvwConversion.SelectedItems.Clear()
            End If
            Me.lvwConversion.Items(CurrentIndex).Selected = True
            Me.lvwConversion.Items(CurrentIndex).EnsureVisible()


            ' The row is reset before it is handed back, so it starts this run without its earlier
            ' result.
            Me.ResetItem(CurrentIndex)

            If Not (Globals.activeProfile.ProfileFileSettings.IncludeSubDirectories) And _
                Me.lvwConversion.Items(CurrentIndex).SubItems(MainListViewColumns.ColSourceFile).Text.Contains("\") Then
            ElseIf Not Globals.IsFileSupportedAndCanFilter(System.IO.Path.GetExtension(CType(Me.lvwConversion.Items(CurrentIndex), _
                               TranslationListViewItem).GetDestinationFile()), Me._translationType, Globals.activeProfile) Then
                UpdateItemStatus2(CurrentIndex, TranslationStatus.Skipped, Globals.Status.FilterNotSupported)
                Return Nothing
            End If

            Return objItemFileToTranslate

        End If

        ' Full scan from the top. The first checked row that passes every check is returned, and
        ' the caller passes its index back in to get the one after it.
        If CurrentIndex = -1 Then

            For Each objItem As TranslationListViewItem In Me.lvwConversion.Items

                If objItem.Checked Then
                    If Not HasReadAccess(objItem.Index, objItem.GetDestinationFile(), "") Then
                        Continue For
                    End If

                    If Not PrepareOutputFolder(objItem.Index, objItem.GetDestinationFile(), IO.Path.GetDirectoryName(objItem.GetTranslatedFile()), "") Then
                        Continue For
                    End If

                    ' Non-translatable files are copied only when IsInterUiThread is set, the
                    ' CopyFiles setting is on and the row's source is a folder.
                    ' CheckIfFolderAlreadyCopied keeps each folder from being copied more than
                    ' once.
                    If (IsInterUiThread) Then
                        If (Globals.objGeneralSettings.CurrentFileSettings.CopyFiles) Then
                            Dim fInfo As New FileInfo(objItem.GetSourceFile())
                            If ((fInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory) Then
                                If Not Globals.CheckIfFolderAlreadyCopied(Path.GetDirectoryName(objItem.GetDestinationFile())) Then
                                    Globals.CopyNonTranslatableFiles(Path.GetDirectoryName(objItem.GetDestinationFile()), _
                                    Path.GetDirectoryName(objItem.GetTranslatedFile()), True, worker, _
                                    sourcePath)
                                    Globals.WriteLog("Copy non Translatable by Copy Settings")
                                End If
                            End If
                        End If
                    End If

                    ' The result is filled in before the filter check; if the check fails, the row
                    ' is marked Skipped and the loop moves on.
                    objItemFileToTranslate.OriginalFileName = objItem.GetDestinationFile()
                    objItemFileToTranslate.TranslatedFileName = objItem.GetTranslatedFile()
                    objItemFileToTranslate.Status = TranslationStatus.Pending
                    objItemFileToTranslate.index = objItem.Index

                    ' The chosen row becomes the only selected row and is scrolled into view, so
                    ' the user sees which file is being worked on.
                    If Not IsNothing(Me.lvwConversion.SelectedItems) Then
                        Me.lvwConversion.SelectedItems.Clear()
                    End If

                    objItem.Selected = True
                    objItem.EnsureVisible()

                    If Not Globals.IsFileSupportedAndCanFilter( _
                        System.IO.Path.GetExtension(objItem.GetDestinationFile()), _translationType, Globals.activeProfile) Then

                        UpdateItemStatus2(objItem.Index, _
                                        TranslationStatus.Skipped, Globals.Status.FilterNotSupported)
                        Continue For
                    End If

                    Return objItemFileToTranslate

                End If

            Next
        ElseIf Me.lvwConversion.Items.Count > (CurrentIndex + 1) Then

            For i As Integer = (CurrentIndex + 1) To Me.lvwConversion.Items.Count - 1

                Dim objItem As TranslationListViewItem = CType(Me.lvwConversion.Items(i), TranslationListViewItem)

                If objItem.Checked Then

                    If Not HasReadAccess(objItem.Index, objItem.GetDestinationFile(), "") Then
                        Continue For
                    End If

                    If Not PrepareOutputFolder(objItem.Index, objItem.GetDestinationFile(), IO.Path.GetDirectoryName(objItem.GetTranslatedFile()), "") Then
                        Continue For
                    End If


                    ' Same conditional copy of non-translatable files as in the scan from the top.
                    If (IsInterUiThread) Then
                        If (Globals.objGeneralSettings.CurrentFileSettings.CopyFiles) Then
                            Dim fInfo As New FileInfo(objItem.GetSourceFile())
                            If ((fInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory) Then
                                If Not Globals.CheckIfFolderAlreadyCopied(Path.GetDirectoryName(objItem.GetDestinationFile())) Then
                                    Globals.CopyNonTranslatableFiles(Path.GetDirectoryName(objItem.GetDestinationFile()), _
                                    Path.GetDirectoryName(objItem.GetTranslatedFile()), True, worker, _
                                    sourcePath)
                                    Globals.WriteLog("Copy non Translatable by Copy Settings")
                                End If
                            End If
                        End If
                    End If


                    ' The same fill, select and filter steps as the scan from the top, applied to
                    ' row i.
                    objItemFileToTranslate.OriginalFileName = objItem.GetDestinationFile()
                    objItemFileToTranslate.TranslatedFileName = objItem.GetTranslatedFile()
                    objItemFileToTranslate.Status = TranslationStatus.Pending
                    objItemFileToTranslate.index = objItem.Index

                    If Not IsNothing(Me.lvwConversion.SelectedItems) Then
                        Me.lvwConversion.SelectedItems.Clear()
                    End If

                    objItem.Selected = True
                    objItem.EnsureVisible()

                    If Not Globals.IsFileSupportedAndCanFilter( _
                        System.IO.Path.GetExtension(objItem.GetDestinationFile()), _translationType, Globals.activeProfile) Then

                        UpdateItemStatus2(objItem.Index, _
                            TranslationStatus.Skipped, Globals.Status.FilterNotSupported)
                        Continue For
                    End If

                    Return objItemFileToTranslate

                End If

            Next

        End If
        ' Reached when no checked row after the start point passed all checks.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps TranslatedFile into the output root resolved from SubFilesOrDir. It returns the full
    ''' path in Absolute mode, and in any other mode the part after Globals' DestinationFolder.
    ''' </summary>
    Private Function BuildTranslatedFilePath(ByVal SubFilesOrDir As String, _
                                                         ByVal TranslatedFile As String, _
                                                         ByVal mode As TranslatedFilePathType) As String

        Dim translatedFilePath As String = ResolveOutputPath(SubFilesOrDir)

        'if either sourcefile or destination folder is unknown.
        If String.IsNullOrEmpty(SubFilesOrDir.Trim) OrElse _
            String.IsNullOrEmpty(translatedFilePath.Trim) OrElse _
            String.IsNullOrEmpty(TranslatedFile) Then
            Return String.Empty
        End If

        Dim prefixLength As Integer

        Dim objfileinfo As New System.IO.FileInfo(SubFilesOrDir)

        'check whether sub file actually is a folder.
        If ((objfileinfo.Attributes And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory) Then
            If Not SubFilesOrDir.EndsWith("\") Then
                SubFilesOrDir += "\"
            End If
            prefixLength = SubFilesOrDir.Length
        Else
            'file is a file
            prefixLength = SubFilesOrDir.LastIndexOf("\") + 1
        End If

        If Not translatedFilePath.EndsWith("\") Then
            translatedFilePath += "\"
        End If
        ' This changes the global setting itself, so that its length below matches a prefix that
        ' ends in a backslash.
        If Not (Globals.objGeneralSettings.DestinationFolder).EndsWith("\") Then
            Globals.objGeneralSettings.DestinationFolder &= "\"
        End If

        ' Used only in the relative mode. Example: DestinationFolder "D:\out\" has length 7, so
        ' "D:\out\fr\a.htm" becomes "fr\a.htm".
        Dim TargetPathLen As Integer = (Globals.objGeneralSettings.DestinationFolder).Length

        Dim TargetFileName As String

        ' prefixLength comes from SubFilesOrDir but is cut from TranslatedFile, so TranslatedFile
        ' must start with that same folder prefix. Example: folder "C:\site" becomes "C:\site\"
        ' with prefixLength = 8; "C:\site\a\b.htm" keeps "a\b.htm", which is placed under the
        ' resolved output root.
        TargetFileName = TranslatedFile.Remove(0, prefixLength).Insert(0, translatedFilePath)

        If TargetFileName.ToLower.EndsWith(".docx") Then
            Dim temptargetFile As String = ""
            ' The trailing backslash is dropped so that the text after the last backslash is the
            ' output folder's own name.
            If CStr(translatedFilePath.Chars(translatedFilePath.Length - 1)) = "\" Then
                translatedFilePath = translatedFilePath.Substring(0, translatedFilePath.Length - 1)
            End If

            ' Keeps everything up to and including the first dot of the file name, then adds the
            ' last folder name of the output root. Example: "D:\out\fr\doc.docx" with root
            ' "D:\out\fr" becomes "D:\out\fr\doc.fr.docx".
            temptargetFile = (TargetFileName.Substring(0, TargetFileName.IndexOf(".", TargetFileName.LastIndexOf("\") + 1) + 1) + _
                            translatedFilePath.Substring(translatedFilePath.LastIndexOf("\") + 1) + _
                            ".docx")

            ' Path.Combine returns temptargetFile unchanged when it is already a rooted path, as
            ' it is after the step above.
            TargetFileName = IO.Path.Combine(translatedFilePath, temptargetFile)

        End If

        ' The .ics test is made on the incoming file name and ignores case; such files get the
        ' target language in their name.
        If String.Compare(IO.Path.GetExtension(TranslatedFile), ".ics", True) = 0 Then
            TargetFileName = AppendLanguageSuffix(TargetFileName)
        End If


        If mode = TranslatedFilePathType.Absolute Then
            Return TargetFileName
        Else
            Return TargetFileName.Substring(TargetPathLen)
        End If

    End Function

    ''' <summary>
    ''' Replaces the last extension with the target language code followed by ".ics", keeping only
    ''' the first two letters of a longer code. Example: "D:\out\cal.ics" with "fr-FR" becomes
    ''' "D:\out\cal.fr.ics", and with "de" it becomes "D:\out\cal.de.ics".
    ''' </summary>
    Private Function AppendLanguageSuffix(ByVal filename As String) As String

        filename = filename.Remove(filename.LastIndexOf("."))

        If _translationInput.ToLanguageInfo.Code.Length > 2 Then
            filename += "." + _translationInput.ToLanguageInfo.Code.Substring(0, 2) + _
                            ".ics"
        Else
            filename += "." + _translationInput.ToLanguageInfo.Code + _
                ".ics"
        End If

        Return filename

    End Function

    ''' <summary>
    ''' Returns True when the caller may go on. A registered copy that needs no renewal passes
    ''' without a dialog. Otherwise the purchase reminder is shown, and only the continue choice
    ''' returns True.
    ''' </summary>
    Private Function CheckRegistrationAndReminder() As Boolean

        Dim msg As New DSHelpMenu.PurchaseReminderStrings

        ' An unregistered copy gets the trial set of header, limitation and note texts; a
        ' registered copy due for renewal gets the renewal texts and link descriptions.
        If Not Globals.IsRegisteredVersion() Then

            msg.DialogHeader = Strings2.Message133()
            msg.LimitationString = Strings2.Message130()
            msg.NoteString = Strings2.Message129()

        Else

            'Registered version but not serial key as per license mechanism's point of view thus reminder is shown.
            If Not _
                IsRenewalRequired() Then Return True


            msg.DialogHeader = Strings2.Message191()

            msg.LimitationString = String.Format("Your {0} will work till only {1}", _
                                                   Strings2.Message127(), _
                                                   Strings2.Message182())

            msg.NoteString = Strings2.Message191()

            msg.EnterSerialNumberLinkText = Strings2.Message56()

            msg.BuyNowDesc = Strings2.Message19()
            msg.PurchaseByPhoneDesc = Strings2.Message178()
            msg.EnterSerialNumberDesc = Strings2.Message55()

        End If

        ' The caller acts on the returned choice as mapped below; any result not listed reaches
        ' the end of the function and so returns False.
        Dim objDiaRes As DSHelpMenu.DialogResults = Globals.HelpMenu.ShowPurchaseReminder(msg)

        Select Case objDiaRes
            Case DSHelpMenu.DialogResults.CancelOperation  'Cancel
                Return False
            Case DSHelpMenu.DialogResults.ContinueWithOperation  'Continue without buying
                Return True
            Case DSHelpMenu.DialogResults.Upgrade  'Buy Serial key
                'In case the user wish to purchase or already have License key.
                OpenSerialKeyDialog()
                Return False
            Case DSHelpMenu.DialogResults.BuyNow  'Buy Now
                Return False
        End Select

    End Function

    ''' <summary>
    ''' The whole form is disabled while the serial-key dialog is open and enabled again afterwards,
    ''' whether or not a key was entered.
    ''' </summary>
    Private Sub OpenSerialKeyDialog()

        'Disable the UI.
        Me.Enabled = False

        ' The renewal flag takes the registration state from before the dialog opens.
        Globals.LicenseManager.RenewWorldLanguagePack = Globals.LicenseManager.IsRegistered()

        If Globals.LicenseManager.OpenSerialKeyDlg(Me) Then

            ' After a key is accepted, the title, registration, list rows and button mode are
            ' refreshed in turn.
            UpdateTitleForRegistration()

            'Register the translator with new serial number and update UI accordingly.
            InstallRegistration( _
                True)

            ResetAllItems()

            UpdateTranslateButtonMode(TranslateButtonMode.Translate)

            'Set the Feedback control in order to show LLP again.
            If Globals.HelpMenu IsNot Nothing Then
                ' The help menu is cleared before InitializeDSAppReg and ApplyLocalization run
                ' again.
                Globals.HelpMenu = Nothing
            End If


            Call Globals.InitializeDSAppReg()

            Call ApplyLocalization()


        End If

        'Enable the UI
        Me.Enabled = True

    End Sub

    Private Sub DeactivateLicenseAndExit()

        If Globals.LicenseManager.DeActivateLicense(Me) Then

            ' Application.Exit is followed by Environment.Exit(0), so the process ends even if a
            ' form would keep it open. This happens only when deactivation reports success.
            System.Windows.Forms.Application.Exit()
            System.Environment.Exit(0)

        End If

    End Sub


    ''' <summary>
    ''' Select all the items in the Grid.
    ''' </summary>
    Private Sub SelectAllItems()

        If Not IsNothing(Me.lvwConversion.SelectedItems) Then

            ' Walks all rows and selects the ones not yet selected.
            For i As Integer = 0 To Me.lvwConversion.Items.Count - 1

                Dim ObjItem As TranslationListViewItem = CType(Me.lvwConversion.Items(i), TranslationListViewItem)

                If Not ObjItem.Selected Then
                    ObjItem.Selected = True
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Deselect all the items in the grid.
    ''' </summary>
    Private Sub ClearSelection()

        If Not IsNothing(Me.lvwConversion.SelectedItems) Then
            Me.lvwConversion.SelectedItems.Clear()
        End If
        ' After clearing, the status bar and the source-file label return to their idle texts.
        SetStatusText(String.Format("To {0} click on the appropriate item and for file {1}", _
                                                    Strings2.Message235(), _
                                                    Strings2.Message151()))

        Me.statusStripLblSourceFileName.Text = Strings2.Message151()
    End Sub

    ''' <summary>
    ''' Check all the selected items in the Grid.
    ''' </summary>
    Private Sub CheckSelectedItems()

        If Not IsNothing(Me.lvwConversion.SelectedItems) Then

            ' Only selected rows whose checked state differs are changed; this method and
            ' UncheckSelectedItems are mirror images.
            For i As Integer = 0 To Me.lvwConversion.SelectedItems.Count - 1

                Dim ObjItem As TranslationListViewItem = CType(Me.lvwConversion.SelectedItems(i), TranslationListViewItem)

                If Not ObjItem.Checked Then
                    ObjItem.Checked = True
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Uncheck all the selected items in the Grid.
    ''' </summary>
    Private Sub UncheckSelectedItems()

        If Not IsNothing(Me.lvwConversion.SelectedItems) Then

            For i As Integer = 0 To Me.lvwConversion.SelectedItems.Count - 1

                Dim ObjItem As TranslationListViewItem = CType(Me.lvwConversion.SelectedItems(i), TranslationListViewItem)

                If ObjItem.Checked Then
                    ObjItem.Checked = False
                End If

            Next

        End If
    End Sub

    Private Sub RemoveSelectedItems()


        ' Rows cannot be removed while a translation runs, because the worker reaches them by
        ' index through PickNewFileToTranslate.
        If Me._currentOperation = TranslationOperation.Translate Then
            Exit Sub
        End If

        If Not IsNothing(Me.lvwConversion.SelectedItems) AndAlso (Me.lvwConversion.SelectedItems.Count > 0) Then

            Dim Result As DialogResult = DisplayMessage(Strings2.Message14(), Strings2.Message190(), _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            If Result <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

            ' The selected rows are copied into a list first, since removing rows from Items also
            ' changes SelectedItems while it is being walked.
            Dim objList As New List(Of TranslationListViewItem)

            For i As Integer = 0 To Me.lvwConversion.SelectedItems.Count - 1
                objList.Add(CType(Me.lvwConversion.SelectedItems(i), TranslationListViewItem))
            Next

            ' BeginUpdate and EndUpdate wrap the removals and the status refresh, so the list
            ' redraws once.
            Me.lvwConversion.BeginUpdate()
            For i As Integer = 0 To objList.Count - 1
                Me.lvwConversion.Items.Remove(objList.Item(i))
            Next

            ' An emptied list gets the full view reset. Otherwise saving is enabled for a named
            ' profile and the file counts are refreshed.
            If lvwConversion.Items.Count <= 0 Then
                ResetConversionView()
            Else
                If Not String.IsNullOrEmpty(Globals.activeProfile.Name) Then
                    SetSaveProfileEnabled(True)
                End If
                statusStripLblTotalNoOfFiles.Text = String.Format(MessageDialogText.NoOfFilesLoadedTextFormat, _
                                                                  Strings2.Message283(), _
                                                                  (Me.lvwConversion.Items.Count))
                UpdateSelectedFilesCount()

            End If
            Me.lvwConversion.EndUpdate()
        End If
    End Sub

    Private Sub ClearAllItems()

        ' A confirmed Yes clears everything through ResetConversionView; any other answer leaves
        ' the list as it is.
        Dim Result As DialogResult = DisplayMessage(Strings2.Message13(), Strings2.Message190(), _
                                                     MessageBoxButtons.YesNo, _
                                                     MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

        If Result <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        ResetConversionView()

    End Sub

    Private Sub OpenSourceFile()

        Dim objItem As TranslationListViewItem = CType(Me.lvwConversion.SelectedItems(0), TranslationListViewItem)

        ' This is the same file that PickNewFileToTranslate hands over as OriginalFileName.
        Dim sourcefilename As String = objItem.GetDestinationFile()

        If Not String.IsNullOrEmpty(sourcefilename) Then
            If System.IO.File.Exists(sourcefilename) Then
                ' The column turns dark violet to show that the file was opened; a missing file
                ' gives a warning instead.
                objItem.SubItems(MainListViewColumns.ColSourceFile).ForeColor = Color.DarkViolet
                OpenFile(sourcefilename)
            Else
                DisplayMessage(String.Format(Strings2.Message73(), sourcefilename), _
                                Strings2.Message164(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End If

    End Sub
    Private Sub OpenTranslatedFile()

        Dim objItem As TranslationListViewItem = CType(Me.lvwConversion.SelectedItems(0), TranslationListViewItem)

        ' This is the path that PickNewFileToTranslate hands over as TranslatedFileName; it is
        ' marked and opened in the same way as the source.
        Dim destinationfilename As String = objItem.GetTranslatedFile()
        If Not String.IsNullOrEmpty(destinationfilename) Then
            If System.IO.File.Exists(destinationfilename) Then
                objItem.SubItems(MainListViewColumns.ColDestinationFile).ForeColor = Color.DarkViolet
                OpenFile(destinationfilename)
            Else
                DisplayMessage(String.Format(Strings2.Message73(), destinationfilename), _
                        Strings2.Message166(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End If


    End Sub

#End Region


End Class
