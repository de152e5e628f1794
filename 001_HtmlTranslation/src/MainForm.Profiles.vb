' Loads translation profiles into the main form and keeps a most-recently-used profiles menu. A
' profile is opened in one of two ways. OpenProfile calls Globals.activeProfile.LoadProfile and
' then ApplyActiveProfile. OpenProfileFromXml calls Profile.ReadFromXml and then ApplyProfile,
' which ends in PopulateFileList to rebuild the conversion list view from the profile's file
' entries. The shared state is Globals.activeProfile and _savedProfile: the active profile is
' filled first, _savedProfile is set to a clone of it, and the Save menu item is then disabled.
' The recent-profiles menu is filled from an XML file by LoadRecentProfiles, reordered by
' UpdateRecentProfiles and turned back into a table by BuildRecentProfilesTable for
' SaveRecentProfiles to write.
#Region " Imports "

Imports MessageBoxExLib
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices
Imports AppResources
Imports TranslationListItems
#End Region

Partial Public Class MainForm
    Inherits Form

#Region " Variables "

    ''' <summary>
    ''' Table read from the recent-profiles XML file in LoadRecentProfiles; it has one column, and
    ''' the first cell of each row becomes the text of a menu item.
    ''' </summary>
    Private _objRecentTable As DataTable
#End Region

#Region " P/Invokes "

#Region " Constants "
#End Region

#End Region

#Region " Profiles related Functions "

    ''' <summary>
    ''' Check if the selected recent profiles item exists.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OpenProfile(ByVal selectedRecentProfilesItem As String)
        Dim profileLoadResult As LoadProfileResult
        ' LoadProfile fills Globals.activeProfile itself and reports one of the three outcomes
        ' handled below; any other result value leaves the form unchanged.
        profileLoadResult = Globals.activeProfile.LoadProfile(selectedRecentProfilesItem)

        Select Case profileLoadResult
            ' The active profile already holds the loaded data, so the recent list can be updated
            ' before applying it; the clone is taken before ApplyActiveProfile so it matches the
            ' freshly loaded state.
            Case LoadProfileResult.LoadSuccessful
                UpdateRecentProfiles()
                _savedProfile = Globals.activeProfile.Clone
                ApplyActiveProfile()
            Case LoadProfileResult.ProfileNotFound

                ' Item not found - Remove from the menu? 
                If RecentProfilesDropDownItemExists(selectedRecentProfilesItem) Then
                    ' The user is asked only when the missing path is still listed in the menu;
                    ' answering Yes drops it from the menu without touching any file.
                    If DisplayMessage(String.Format(Strings2.Message176(), selectedRecentProfilesItem, Program.SiteTranslator), Strings2.Message258(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        RemoveRecentProfilesDropDownItem(selectedRecentProfilesItem)
                    End If
                End If
            Case LoadProfileResult.UnableToLoad

                ' No error on load, just unable to load.. prompt to remove.
                If DisplayMessage(String.Format(Strings2.Message21(), selectedRecentProfilesItem, Program.SiteTranslator), Strings2.LoadProfileFailedCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' Yes deletes the profile file itself from disk; if the delete throws, an
                    ' information message is shown and both the file and its menu entry stay.
                    Try
                        File.Delete(selectedRecentProfilesItem)
                    Catch ex As Exception
                        DisplayMessage(Strings2.Message268(), Strings2.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Check if profile exists or readable. Prompts delete if it is unable to read (and possibly corrupted).
    ''' </summary>
    ''' <param name="filename">Profile file to load.</param>
    ''' <remarks></remarks>
    Private Sub OpenProfileFromXml(ByVal filename As String)
        ' A read counts as successful when the result has a non-null Name; otherwise the same path
        ' is handed to OpenProfile, which tries again through LoadProfile and may offer to delete
        ' the file.
        Dim profileLoaded As Profile = Profile.ReadFromXml(filename)
        If Not IsNothing(profileLoaded.Name) Then
            ' Order matters: ApplyProfile sets Globals.activeProfile.Name and UpdateRecentProfiles
            ' reads that name, so the recent menu is updated only after the profile has been
            ' applied.
            _savedProfile = Globals.activeProfile.Clone
            ApplyProfile(profileLoaded)
            UpdateRecentProfiles()
        Else
            OpenProfile(filename)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Lets the user pick a profile file; only a file whose extension equals the profile extension
    ''' resource is opened, and any other choice just shows a warning.
    ''' </summary>
    Private Sub BrowseAndOpenProfile()
        ' Set the dialog settings.
        OpenFileDialog.Filter = AppText.ImageResources.ProfilesFilter()
        OpenFileDialog.Title = Strings2.Message212()
        ' Cleared so the dialog does not preselect the previously chosen file.
        OpenFileDialog.FileName = String.Empty

        If OpenFileDialog.ShowDialog = DialogResult.OK Then
            ' Filter the dialog result
            Dim filename As String = OpenFileDialog.FileName
            If Path.GetExtension(filename) = AppText.ImageResources.ProfileExtension() Then
                OpenProfileFromXml(filename)
            Else
                DisplayMessage(Strings2.Message218(), Strings2.Message116(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the file list based on the profile file info list passed.
    ''' Avoids flicker whenever possible.
    ''' </summary>
    ''' <param name="profileFileInfos"></param>
    ''' <param name="profileFileName"></param>
    ''' <remarks></remarks>
    Private Sub PopulateFileList(ByVal profileFileInfos As List(Of ProfileFileInfo), ByVal profileFileName As String)
        ' Set below to True when the application is not registered, or when it is registered and
        ' TitleShowsUnregisteredSuffix returns True; it stays False otherwise.
        Dim blnIsRegisteredVersion As Boolean

        Try

            Dim currentFileInfo As ProfileFileInfo
            Dim imageFetched As Icon = Nothing

            ' The trailing backslash makes the folder length include the separator, so the
            ' Substring on each destination path below yields a relative path. Example: "C:\Out\"
            ' has length 7, so "C:\Out\site\a.htm" becomes "site\a.htm".
            If Not Globals.objGeneralSettings.DestinationFolder.EndsWith("\") Then
                Globals.objGeneralSettings.DestinationFolder += "\"
            End If

            Dim iDestinationTextLength As Integer = Globals.objGeneralSettings.DestinationFolder.Length

            ' Prepare the listview for a flickerfree update.
            lvwConversion.BeginUpdate()
            ' Repainting was suspended on the line above and has to be resumed by EndUpdate, which
            ' both the normal path and the catch block call.
            ResetConversionView()

            ' Items are collected into an array and added with one AddRange call; with an empty
            ' file list the upper bound is -1 and the array is empty.
            Dim items(profileFileInfos.Count - 1) As TranslationListViewItem
            Dim objLstItem As TranslationListViewItem
            Dim objSubItem As ListViewItem.ListViewSubItem

            If Not Globals.IsRegisteredVersion() OrElse (Globals.IsRegisteredVersion AndAlso TitleShowsUnregisteredSuffix()) Then
                blnIsRegisteredVersion = True
            End If

            For index As Integer = 0 To profileFileInfos.Count - 1
                currentFileInfo = profileFileInfos(index)

                ' The status is reset to Pending when the flag is True, when the status is
                ' PartialCompletion, or when it is LimitExceed; a stored status survives only when
                ' the flag is False and the status is neither of those two.
                If Not (blnIsRegisteredVersion = False AndAlso currentFileInfo.Status <> TranslationStatus.PartialCompletion) Or currentFileInfo.Status = TranslationStatus.LimitExceed Then
                    currentFileInfo.Status = TranslationStatus.Pending
                    currentFileInfo.StatusBarStatus = Globals.Status.Pending
                End If

                ' If the icon is not here.
                If _fileIconList.Images.IndexOfKey(Path.GetExtension(currentFileInfo.SourceFile)) = -1 Then
                    ' Cleared so an icon fetched for an earlier row is not added under this row's
                    ' extension.
                    imageFetched = Nothing
                    ' Shell icons are cached in _fileIconList keyed by extension, so the shell is
                    ' queried only for extensions not yet in the list; if no handle comes back,
                    ' nothing is added.
                    _lastShellResult = NativeInterop.DiskSpaceChecker.SHGetFileInfo(currentFileInfo.SourceFile, 0, _shellFileInfo, Marshal.SizeOf(_shellFileInfo), 257)
                    If Not _shellFileInfo.Handle = IntPtr.Zero Then
                        imageFetched = Icon.FromHandle(_shellFileInfo.Handle)
                    End If
                    ' Insert the new image.
                    If Not IsNothing(imageFetched) Then
                        _fileIconList.Images.Add(Path.GetExtension(currentFileInfo.SourceFile), imageFetched)
                    End If
                End If

                ' Assign the image key to the listview item.
                If lvwConversion.SmallImageList.Images.IndexOfKey(Path.GetExtension(currentFileInfo.SourceFile)) > -1 Then
                    ' The extension is used as the image key only when the list view's small image
                    ' list has that key; otherwise the row gets an empty key.
                    objLstItem = New TranslationListViewItem(String.Empty, Path.GetExtension(currentFileInfo.SourceFile))
                Else
                    objLstItem = New TranslationListViewItem(String.Empty, String.Empty)
                End If

                ' Assign other data
                objLstItem.Checked = currentFileInfo.IsChecked
                ' Turned off so the per-subitem colors and underlined fonts set below take effect.
                objLstItem.UseItemStyleForSubItems = False
                'Store source
                objSubItem = objLstItem.SubItems.Add(Path.GetFileName(currentFileInfo.SourceFile))

                objLstItem.SetSourceFile(currentFileInfo.SourcePath)
                objLstItem.SetDestinationFile(currentFileInfo.SourceFile)
                objSubItem.ForeColor = Color.Blue
                objSubItem.Font = New Font(objSubItem.Font, FontStyle.Underline)

                'Store source encoding
                objLstItem.SubItems.Add(String.Empty)
                ' Assign the source language.
                objLstItem.SetSourceLanguage(currentFileInfo.SourceLanguageInfo)

                'Store target
                objSubItem = objLstItem.SubItems.Add(currentFileInfo.DestinationFile.Substring(iDestinationTextLength))

                objLstItem.SetTranslatedFile(currentFileInfo.DestinationFile)
                ' The destination cell gets the blue underline only when translation produced
                ' output, that is, when it completed or partially completed.
                If currentFileInfo.Status = TranslationStatus.PartialCompletion OrElse currentFileInfo.Status = TranslationStatus.Completed Then
                    objSubItem.ForeColor = Color.Blue
                    objSubItem.Font = New Font(objSubItem.Font, FontStyle.Underline)
                End If

                ' Every row takes the target language currently selected in the combo box, not one
                ' stored per file; with no selection, SelectedItem is Nothing and this call throws
                ' into the catch block.
                objLstItem.SubItems.Add(cbxToLanguage.SelectedItem.ToString)
                ' Assign the target language
                objLstItem.SetTargetLanguage(CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo))
                objLstItem.SetTranslationStatus(currentFileInfo.Status)
                objLstItem.SetFileStatus(currentFileInfo.StatusBarStatus)

                ' For failed and retry-pending rows, and for the three skipped-page file statuses,
                ' the cell combines the translation status text and the file status message
                ' through StatusFormat. Plain skipped rows show only the file status message, and
                ' every other row shows only the translation status text.
                If objLstItem.GetTranslationStatus = TranslationStatus.Failed OrElse objLstItem.GetTranslationStatus = TranslationStatus.RetryPending OrElse objLstItem.GetFileStatus = Globals.Status.SkippedInvalidPages OrElse objLstItem.GetFileStatus = Globals.Status.SkippedUnsupportedLanguagePages OrElse objLstItem.GetFileStatus = Globals.Status.SkippedInvalidAndUnsupportedPages Then
                    objSubItem = objLstItem.SubItems.Add(String.Format(MessageDialogText.StatusFormat, Globals.GetTranslationStatusText(objLstItem.GetTranslationStatus), Globals.GetStatusMessage(objLstItem.GetFileStatus)))
                ElseIf objLstItem.GetTranslationStatus = TranslationStatus.Skipped Then
                    objSubItem = objLstItem.SubItems.Add(Globals.GetStatusMessage(objLstItem.GetFileStatus))
                Else
                    objSubItem = objLstItem.SubItems.Add(Globals.GetTranslationStatusText(objLstItem.GetTranslationStatus))
                End If

                ' objSubItem now refers to the status cell just added, so the colors below apply
                ' to that cell.
                Select Case objLstItem.GetTranslationStatus
                    Case TranslationStatus.Completed
                        objSubItem.ForeColor = Color.Green
                    Case TranslationStatus.PartialCompletion, TranslationStatus.LimitExceed
                        objSubItem.ForeColor = Color.Blue
                        objSubItem.Font = New Font(objSubItem.Font, FontStyle.Underline)
                    Case TranslationStatus.Aborted, TranslationStatus.Failed, TranslationStatus.RetryPending
                        objSubItem.ForeColor = Color.Red
                    Case TranslationStatus.Translating
                        objSubItem.ForeColor = Color.Black
                    Case TranslationStatus.Skipped
                        ' Special case for skipped files - not really an error, but avoid green color as well. 
                        If objLstItem.GetFileStatus = Globals.Status.FilterNotSupported Then
                            objSubItem.ForeColor = Color.Blue
                            objSubItem.Font = New Font(objSubItem.Font, FontStyle.Underline)
                        Else
                            objSubItem.ForeColor = Color.Black
                        End If
                    Case TranslationStatus.LanguageNotSupported
                        ' An unsupported or unknown source language replaces the row's source
                        ' language with a placeholder whose Id is -1 and whose name is a display
                        ' label.
                        objLstItem.SetSourceLanguage(New Languages.LanguageInfo With {.Id = -1, .Name = MessageDialogText.LanguageNotSupported})
                    Case TranslationStatus.LanguageUnknown
                        objLstItem.SetSourceLanguage(New Languages.LanguageInfo With {.Id = -1, .Name = ApplicationText.LanguageUnknown})
                End Select

                ' Two more subitems are appended, one for the source cell and one for the
                ' destination cell. Each is prefixed by SourceFileColumn when that cell's text
                ' contains a backslash and by TranslatedFileColumn otherwise. Example:
                ' "site\a.htm" gets the SourceFileColumn prefix, and "a.htm" gets
                ' TranslatedFileColumn.
                If objLstItem.SubItems(MainListViewColumns.ColSourceFile).Text.Contains("\") Then
                    objLstItem.SubItems.Add(String.Concat(MessageDialogText.SourceFileColumn, objLstItem.SubItems(MainListViewColumns.ColSourceFile).Text))
                Else
                    objLstItem.SubItems.Add(String.Concat(MessageDialogText.TranslatedFileColumn, objLstItem.SubItems(MainListViewColumns.ColSourceFile).Text))
                End If

                If objLstItem.SubItems(MainListViewColumns.ColDestinationFile).Text.Contains("\") Then
                    objLstItem.SubItems.Add(String.Concat(MessageDialogText.SourceFileColumn, objLstItem.SubItems(MainListViewColumns.ColDestinationFile).Text))
                Else
                    objLstItem.SubItems.Add(String.Concat(MessageDialogText.TranslatedFileColumn, objLstItem.SubItems(MainListViewColumns.ColDestinationFile).Text))
                End If

                items(index) = objLstItem
            Next

            lvwConversion.Items.AddRange(items)
            statusStripLblTotalNoOfFiles.Text = String.Format(MessageDialogText.NoOfFilesLoadedTextFormat, Strings2.Message283(), lvwConversion.Items.Count)
            UpdateSelectedFilesCount()
            ' Any selection is cleared so that only the last row ends up selected and scrolled
            ' into view.
            If Not IsNothing(lvwConversion.SelectedItems) Then lvwConversion.SelectedItems.Clear()
            If lvwConversion.Items.Count > 0 Then
                lvwConversion.Items(lvwConversion.Items.Count - 1).Selected = True
                lvwConversion.Items(lvwConversion.Items.Count - 1).EnsureVisible()
                ' A freshly loaded list matches the saved profile, so Save stays off while Save As
                ' and Clear List become available.
                SetSaveProfileEnabled(False)
                mnuSaveProfileAs.Enabled = True
                btnClearList.Enabled = True
            End If

            lvwConversion.EndUpdate()

            ' Runs after EndUpdate and only when rows exist.
            If lvwConversion.Items.Count > 0 Then
                UpdateSelectAllState(True)
            End If

        Catch ex As Exception
            ' The list was frozen by BeginUpdate above; it repaints again before the message.
            lvwConversion.EndUpdate()
            ' Same prompt-and-delete sequence as the UnableToLoad case in OpenProfile. Afterwards
            ' the list is refreshed and Save is disabled whether or not the file was deleted.
            If DisplayMessage(String.Format(Strings2.Message21(), profileFileName, Program.SiteTranslator), Strings2.ErrorCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Try
                    File.Delete(profileFileName)
                Catch deleteEx As Exception
                    DisplayMessage(Strings2.Message268(), Strings2.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End Try
            End If
            RefreshFileList(False)
            SetSaveProfileEnabled(False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies a profile read from XML into the form and into Globals.activeProfile, then rebuilds
    ''' the list from its file entries.
    ''' </summary>
    Private Sub ApplyProfile(ByVal profileToApply As Profile)
        Text = _appliedTitleSuffix & AppText.ImageResources.TitleSeparator() & Path.GetFileNameWithoutExtension(profileToApply.Name)
        Globals.objGeneralSettings.DestinationFolder = profileToApply.DestinationFolderPath
        statusStripLblDestinationFolder.Text = Globals.objGeneralSettings.DestinationFolder
        SelectFromLanguageById(profileToApply.SourceLanguageInfo.Id)
        SelectToLanguageById(profileToApply.TargetLanguageInfo.Id)

        ' Set to active profile values
        Globals.activeProfile.Clear()
        ' After Clear, only the word list, tag list, file settings and name are copied into the
        ' active profile; the destination and languages go to the general settings and combo boxes
        ' instead.
        Globals.activeProfile.WordList = profileToApply.WordList
        Globals.activeProfile.TagList = profileToApply.TagList
        Globals.activeProfile.ProfileFileSettings = profileToApply.ProfileFileSettings
        Globals.activeProfile.Name = profileToApply.Name
        ' The snapshot is taken after copying, so it reflects the profile just applied.
        _savedProfile = Globals.activeProfile.Clone

        tbctrlSiteTranslator.SuspendLayout()
        tbctrlSiteTranslator.SelectedIndex = 0
        tbctrlSiteTranslator.ResumeLayout()

        ' PopulateFileList reads cbxToLanguage for every row, so the target language must already
        ' be selected, as done above, before this call.
        PopulateFileList(profileToApply.ProfileFileInfoList, profileToApply.Name)
        SetSaveProfileEnabled(False)
    End Sub

    ''' <summary>
    ''' Applies a profile already loaded into Globals.activeProfile; when the profile has no
    ''' destination path, it falls back to the default destination.
    ''' </summary>
    Private Sub ApplyActiveProfile()
        Text = _appliedTitleSuffix & AppText.ImageResources.TitleSeparator() & Path.GetFileNameWithoutExtension(Globals.activeProfile.Name)
        If String.IsNullOrEmpty(Globals.activeProfile.DestinationPath) Then
            Globals.objGeneralSettings.DestinationFolder = Globals.RetrieveDefaultDestination
            statusStripLblDestinationFolder.Text = Globals.RetrieveDefaultDestination
        Else
            Globals.objGeneralSettings.DestinationFolder = Globals.activeProfile.DestinationPath
            statusStripLblDestinationFolder.Text = Globals.activeProfile.DestinationPath
        End If
        ' The list is cleared here and not filled in this method. The background worker started
        ' below runs asynchronously, so this method returns before that work finishes.
        ResetConversionView()

        tbctrlSiteTranslator.SuspendLayout()
        tbctrlSiteTranslator.SelectedIndex = 0
        tbctrlSiteTranslator.ResumeLayout()
        ' A new worker is created on each call, with cancellation allowed.
        RefreshProfileBackGroundWorker = New BackgroundWorker
        RefreshProfileBackGroundWorker.WorkerSupportsCancellation = True
        RefreshProfileBackGroundWorker.RunWorkerAsync()
        SetSaveProfileEnabled(False)
    End Sub

#Region " Recent Profiles related functions "

    ''' <summary>
    ''' Load Recent Profiles List
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRecentProfiles()
        Dim dataStorePath As String = Globals.GetDataStorePath()
        ' The recent list file lives in the data store folder; when it does not exist, the menu is
        ' simply disabled.
        Dim fnRecentFilesPath As String = Path.Combine(dataStorePath, FileFormat.recentProfilesListFilename)

        If File.Exists(fnRecentFilesPath) Then
            Dim intIndex As Integer
            Dim menu As ToolStripMenuItem

            Try
                ' The table name and column must match what BuildRecentProfilesTable writes, since
                ' ReadXml maps the file's rows onto them.
                _objRecentTable = New DataTable(AppText.ImageResources.RecentProfilesTableName())
                _objRecentTable.Locale = System.Globalization.CultureInfo.InvariantCulture

                _objRecentTable.Columns.Add(AppText.ImageResources.RecentProfilesColumnName())
                _objRecentTable.ReadXml(fnRecentFilesPath)

                ' Rows whose first cell is empty produce no menu item; a file with no rows
                ' disables the menu.
                If _objRecentTable.Rows.Count <> 0 Then
                    For intIndex = 0 To _objRecentTable.Rows.Count - 1
                        menu = New ToolStripMenuItem(_objRecentTable.Rows(intIndex).Item(0).ToString)

                        If Not String.IsNullOrEmpty(menu.Text) Then
                            mnuRecentProfiles.DropDownItems.Add(menu)
                        End If
                    Next

                Else
                    mnuRecentProfiles.Enabled = False
                End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is System.Xml.XmlException
                ' An unreadable or malformed list file is deleted so the next start begins with an
                ' empty menu.
                File.Delete(fnRecentFilesPath)
                ' Only IOException and XmlException are handled here; any other exception from
                ' reading propagates to the caller.
                mnuRecentProfiles.Enabled = False
            End Try

        Else
            mnuRecentProfiles.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the menu item with the given text to the top of the recent profiles list.
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Private Sub MoveRecentProfileToTop(ByVal item As String)
        ' Every item whose text matches is reinserted at index 0, while a matching item with empty
        ' text is not moved.
        For intIndex As Integer = 0 To mnuRecentProfiles.DropDownItems.Count - 1
            If mnuRecentProfiles.DropDownItems(intIndex).Text = item Then
                Dim menu As ToolStripMenuItem = CType(mnuRecentProfiles.DropDownItems(intIndex), ToolStripMenuItem)
                If Not String.IsNullOrEmpty(menu.Text) Then
                    mnuRecentProfiles.DropDownItems.Insert(0, menu)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sort the list, adding "Item" to front of list, deleting oldest item if necessary.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateRecentProfiles()
        ' When a new name arrives, the list is kept at six entries or fewer. With 6 items, the
        ' last one (index 5) is removed and the new one inserted at index 0, so the count stays 6.
        ' With 3 items, the new one is inserted at index 0 and the count becomes 4.
        mnuRecentProfiles.Enabled = True

        If mnuRecentProfiles.DropDownItems.Count < 6 Then
            If RecentProfilesDropDownItemExists(Globals.activeProfile.Name) = False AndAlso Not String.IsNullOrEmpty(Globals.activeProfile.Name) Then
                Dim menu As New ToolStripMenuItem(Globals.activeProfile.Name)
                If Not String.IsNullOrEmpty(menu.Text) Then
                    mnuRecentProfiles.DropDownItems.Insert(0, menu)
                End If
            Else
                ' Also reached when the active profile name is empty, not only when it already
                ' exists in the menu.
                MoveRecentProfileToTop(Globals.activeProfile.Name)
            End If

        Else

            If RecentProfilesDropDownItemExists(Globals.activeProfile.Name) = True Then
                MoveRecentProfileToTop(Globals.activeProfile.Name)
            Else
                mnuRecentProfiles.DropDownItems.RemoveAt(mnuRecentProfiles.DropDownItems.Count - 1)
                Dim menu As New ToolStripMenuItem(Globals.activeProfile.Name)
                If Not String.IsNullOrEmpty(menu.Text) Then
                    mnuRecentProfiles.DropDownItems.Insert(0, menu)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per menu item in menu order, using the same table name and column that
    ''' LoadRecentProfiles reads back.
    ''' </summary>
    Private Function BuildRecentProfilesTable() As DataTable
        Dim intIndex As Integer
        Dim dtTemp As New DataTable(AppText.ImageResources.RecentProfilesTableName())
        dtTemp.Columns.Add(AppText.ImageResources.RecentProfilesColumnName())
        dtTemp.Locale = System.Globalization.CultureInfo.InvariantCulture

        For intIndex = 0 To mnuRecentProfiles.DropDownItems.Count - 1
            dtTemp.Rows.Add(mnuRecentProfiles.DropDownItems(intIndex).Text)
        Next

        Return dtTemp
    End Function

    ''' <summary>
    ''' Shared because it uses only its argument and Globals. The data store folder is recreated if
    ''' missing, then WriteXml overwrites the list file.
    ''' </summary>
    Private Shared Sub SaveRecentProfiles(ByVal dtTemp As DataTable)
        Dim dataStorePath As String = Globals.GetDataStorePath()
        Dim fnProfilePath As String

        ' If for some reason the store Path getting deleted
        If Not Directory.Exists(dataStorePath) Then
            Directory.CreateDirectory(dataStorePath)
        End If

        fnProfilePath = Path.Combine(dataStorePath, FileFormat.recentProfilesListFilename)
        dtTemp.WriteXml(fnProfilePath)
    End Sub

    ''' <summary>
    ''' Returns true if an item of the same text already exists in the menu.
    ''' Does a case-sensitive check.
    ''' </summary>
    ''' <param name="itemToCheck"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RecentProfilesDropDownItemExists(ByVal itemToCheck As String) As Boolean
        ' Linear scan that returns on the first match; an empty menu gives False.
        For x As Integer = 0 To mnuRecentProfiles.DropDownItems.Count - 1
            If mnuRecentProfiles.DropDownItems(x).Text = itemToCheck Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub SetSaveProfileEnabled(ByVal blnStatus As Boolean)
        ' Enabling is refused while the list is empty; disabling always goes through.
        If blnStatus AndAlso lvwConversion.Items.Count = 0 Then
            mnuSaveProfile.Enabled = False
        Else
            mnuSaveProfile.Enabled = blnStatus
        End If
    End Sub

    ''' <summary>
    ''' Attaches _fileIconList to the list view's header and shows the image at imageIndex in column
    ''' 0.
    ''' </summary>
    Private Sub SetColumnIcon(ByVal imageIndex As Integer)
        Dim lvc As New LVCOLUMN
        Dim headerHandle As IntPtr, result As IntPtr
        ' LVM_GETHEADER returns the handle of the header control, which is then sent
        ' HDM_SETIMAGELIST.
        headerHandle = NativeInterop.DiskSpaceChecker.SendMessage(lvwConversion.Handle, LVM_GETHEADER, 0, 0)
        result = NativeInterop.DiskSpaceChecker.SendMessage(headerHandle, HDM_SETIMAGELIST, 0, _fileIconList.Handle.ToInt32)
        ' The mask limits LVM_SETCOLUMN to the format and image index, so the zeroed width, text
        ' and order fields are not applied.
        lvc.mask = LVCF_FMT Or LVCF_IMAGE
        lvc.fmt = LVCFMT_IMAGE
        lvc.iImage = imageIndex
        lvc.cchTextMax = 0
        lvc.cx = 0
        lvc.iOrder = 0
        lvc.iSubItem = 0
        lvc.pszText = CType(0, IntPtr)
        result = SendMessage(lvwConversion.Handle, LVM_SETCOLUMN, 0, lvc)
    End Sub
#End Region

#Region " Add files / Open Folder "

    ''' <summary>
    ''' File open dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PromptForSourceFiles() As Boolean
        ' Switches to the first tab before any prompt.
        tbctrlSiteTranslator.SuspendLayout()
        tbctrlSiteTranslator.SelectedIndex = 0
        tbctrlSiteTranslator.ResumeLayout()

        'Warn user to select both the source and the target language.
        If IsNothing(cbxFromLanguage.SelectedItem) OrElse IsNothing(cbxToLanguage.SelectedItem) Then
            ' Both languages are required before files can be added, and the method returns False
            ' without opening the dialog.
            DisplayMessage(Strings2.Message216(), Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' The initial folder is the folder of the profile's source path when that path is a file,
        ' the path itself when it is a folder, and the Documents folder otherwise.
        If Not String.IsNullOrEmpty(Globals.activeProfile.SourcePath) Then
            If File.Exists(Globals.activeProfile.SourcePath) Then
                ' To allow OpenDialog/AddFolder to populate with the current profile ...
                OpenFileDialogSecondary.InitialDirectory = Path.GetDirectoryName(Globals.activeProfile.SourcePath)
            ElseIf Directory.Exists(Globals.activeProfile.SourcePath) Then
                ' To allow OpenDialog/AddFolder to populate with the current profile ...
                OpenFileDialogSecondary.InitialDirectory = Globals.activeProfile.SourcePath
            Else
                OpenFileDialogSecondary.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
        Else
            ' To allow OpenDialog/AddFolder to populate with the current directory having documents.
            OpenFileDialogSecondary.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        ' Cleared so no earlier selection is preselected.
        OpenFileDialogSecondary.FileName = String.Empty
        OpenFileDialogSecondary.Filter = String.Format(MessageDialogText.NoOfFilesLoadedTextFormat, Strings2.Message249(), AppText.ImageResources.AllFilesFilterFormat())

        OpenFileDialogSecondary.Title = Strings2.OpenFileTitle()

        ' Shown modally with the form as owner; cancelling returns False without adding files.
        If OpenFileDialogSecondary.ShowDialog(Me) = DialogResult.OK Then
            AddDroppedFiles(OpenFileDialogSecondary.FileNames)
        Else
            Return False
        End If

        ' The result reflects whether the list has any rows after adding, so it is also True when
        ' the list already had rows before the dialog.
        If lvwConversion.Items.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
