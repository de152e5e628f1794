Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Component accessors"

    Private Function GetErrorProvider() As ErrorProvider
        Return siteTranslatorErrors
    End Function

    Private Sub SetErrorProvider(ByVal value As ErrorProvider)
        siteTranslatorErrors = value
    End Sub

    Private Function GetFolderBrowserDialog() As System.Windows.Forms.FolderBrowserDialog
        Return FolderBrowserDialog
    End Function

    Private Sub SetFolderBrowserDialog(ByVal value As System.Windows.Forms.FolderBrowserDialog)
        FolderBrowserDialog = value
    End Sub

    Private Function GetFileTranslator() As HtmlTranslation.FileTranslator
        Return DocumentTranslator
    End Function

    Private Sub SetFileTranslator(ByVal value As HtmlTranslation.FileTranslator)
        DocumentTranslator = value
    End Sub

    ''' <summary>
    ''' The worker that detects the language of a page while browsing.
    ''' </summary>
    Private Function GetPageLoadWorker() As System.ComponentModel.BackgroundWorker
        Return workerDetectLanguageWhileNavigating
    End Function

    Private Sub SetPageLoadWorker(ByVal value As System.ComponentModel.BackgroundWorker)
        workerDetectLanguageWhileNavigating = value
    End Sub

    ''' <summary>
    ''' A web page is translated by the same worker as files; its DoWork handler follows
    ''' _translationType.
    ''' </summary>
    Private Function GetUrlTranslationWorker() As System.ComponentModel.BackgroundWorker
        Return TranslationBgWorker
    End Function

    Private Sub SetUrlTranslationWorker(ByVal value As System.ComponentModel.BackgroundWorker)
        TranslationBgWorker = value
    End Sub

    Private Function GetToolTipComponent() As ToolTip
        Return NavigationToolTip
    End Function

    ''' <summary>
    ''' The vendor's launch item and its separator, inserted above Exit in the File menu.
    ''' </summary>
    Private Function GetLaunchMenuItem() As ToolStripItem
        Return _launchMenuItem
    End Function

    Private Function GetLaunchSeparator() As ToolStripItem
        Return _launchMenuSeparator
    End Function

    Private Sub SetLaunchMenuItem(ByVal value As ToolStripMenuItem)
        _launchMenuItem = value
    End Sub

    Private Sub SetLaunchSeparator(ByVal value As ToolStripSeparator)
        _launchMenuSeparator = value
    End Sub

#End Region

#Region "Messages and errors"

    ''' <summary>
    ''' Shows a message box owned by the form. A call from a worker thread is run on the UI thread.
    ''' </summary>
    Private Function DisplayMessage(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        If InvokeRequired Then
            Return CType(Invoke(New MessageBoxShower(AddressOf DisplayMessage), New Object() {text, caption, buttons, icon, defaultButton}), DialogResult)
        End If
        Return MessageBox.Show(Me, text, caption, buttons, icon, defaultButton)
    End Function

    Private Sub HandleUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Globals.ShowErrorReport("MainForm", DirectCast(e.ExceptionObject, Exception))
    End Sub

    Private Sub HandleThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Globals.ShowErrorReport("MainForm", e.Exception)
    End Sub

    ''' <summary>
    ''' Writes the title and version of this start into the log.
    ''' </summary>
    Private Sub WriteAllStartUpParagraph()
        Globals.WriteLog(String.Format("{0} {1}", Text, Globals.GetCurrentVersion()))
    End Sub

    Private Sub DisplayCopyRightMsg()
        Console.WriteLine(String.Format("{0} {1}", My.Application.Info.ProductName, My.Application.Info.Version))
        Console.WriteLine(My.Application.Info.Copyright)
    End Sub

    ''' <summary>
    ''' Maps a status text, as GetStatusMessage gives it, back to its status.
    ''' </summary>
    Private Function GetStatusByName(ByVal name As String) As Globals.Status
        For Each value As Globals.Status In [Enum].GetValues(GetType(Globals.Status))
            If String.Compare(Globals.GetStatusMessage(value), name, True) = 0 Then
                Return value
            End If
        Next
        Return Globals.Status.UnknownError
    End Function

#End Region

#Region "Tray icon"

    Private Sub SetNotifyIconText()
        ' A tray icon text holds at most 63 characters.
        If Text.Length > 63 Then
            NotifyIcon.Text = Text.Substring(0, 63)
        Else
            NotifyIcon.Text = Text
        End If
    End Sub

    Private Sub ApplyResourceForNotifyIcon()
        NotifyIcon.Icon = Icon
        SetNotifyIconText()
    End Sub

#End Region

#Region "Registration"

    Private Sub LetsLicenseDotNet()
        Globals.InitializeDSAppReg()
    End Sub

    Private Sub CheckAppRegInfo(ByVal registered As Boolean)
        If registered Then
            EnableDisableControls()
        End If
    End Sub

    ''' <summary>
    ''' Updates the form after a serial number was entered: the registration commands, and the
    ''' purchased languages of a registered copy.
    ''' </summary>
    Private Sub InstallRegistration(ByVal registered As Boolean)
        EnableDisableControls()
        If registered Then
            UpdateDB(False)
        End If
    End Sub

    ''' <summary>
    ''' Buying is offered only to an unregistered copy, deactivating only to a registered one.
    ''' </summary>
    Private Sub EnableDisableControls()
        tbarBuyNow.Visible = Not Globals.IsRegisteredVersion()
        mnuDeactivateST.Visible = Globals.IsRegisteredVersion()
    End Sub

    ''' <summary>
    ''' A registered copy needs a renewal once a purchased language has expired.
    ''' </summary>
    Private Function IsRenewalRequired() As Boolean
        Return Globals.LanguageList.Exists(Function(language) language.IsPurchased AndAlso language.IsExpired)
    End Function

    Private Function TitleShowsUnregisteredSuffix() As Boolean
        Return Text.Contains(AppText.ImageResources.TrialVersionTitle())
    End Function

#End Region

#Region "Languages"

    Private Sub FillLanguageComboboxes()
        FillLanguageCombobox(cbxFromLanguage, ComboboxType.FromLanguage)
        FillLanguageCombobox(cbxToLanguage, ComboboxType.ToLanguage)
    End Sub

    ''' <summary>
    ''' Selects again the languages of the current job after the combos were refilled.
    ''' </summary>
    Private Sub ReSelectLanguages()
        SelectFromLanguageById(_translationInput.FromLanguageInfo.Id)
        SelectToLanguageById(_translationInput.ToLanguageInfo.Id)
    End Sub

    ''' <summary>
    ''' Makes sure the database holds a language pair for every two languages of the list.
    ''' </summary>
    Private Sub UpdateLanguagePairs()
        For Each source As Languages.LanguageInfo In Globals.LanguageList.ToArray()
            For Each target As Languages.LanguageInfo In Globals.LanguageList.ToArray()
                If source.Id <> target.Id Then
                    GetLanguagePairId(String.Format("{0}-{1}", source.Code, target.Code))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores the languages of the list that the local database does not hold yet.
    ''' </summary>
    Private Sub InsertMissingLanguageEncodings()
        Dim storedLanguages As DataTable = Languages.Language.RetrieveAllLanguages()
        For Each language As Languages.LanguageInfo In Globals.LanguageList.ToArray()
            If storedLanguages.Select(String.Format("{0} = {1}", STR_ID, language.Id)).Length = 0 Then
                Languages.Language.Add(language)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads the supported languages from the translation service and lists the languages that
    ''' were added or removed. With force the list is loaded whole instead of merged.
    ''' </summary>
    Private Sub UpdateDB(ByVal force As Boolean)
        _addedLanguagesForm = New DisplayAddedLanguagesForm()
        Try
            Cursor = Cursors.WaitCursor
            If force Then
                Globals.LanguageList.Clear()
            End If
            SyncLanguagesFromService()
            FillLanguageComboboxes()
            ReSelectLanguages()
            Cursor = Cursors.Default
            If _addedLanguagesForm.lbxLanguages.Items.Count > 0 Then
                _addedLanguagesForm.ShowDialog(Me)
            End If
        Catch ex As System.Net.WebException
            HandleTranslationError(ex)
        Finally
            Cursor = Cursors.Default
            _addedLanguagesForm.Dispose()
            _addedLanguagesForm = Nothing
        End Try
    End Sub

#End Region

#Region "Profiles"

    Private Function IsProfileSaved() As Boolean
        Return Globals.activeProfile.Equals(_savedProfile)
    End Function

    Private Sub NewProfile()
        Globals.activeProfile = New Profile_Old()
        _savedProfile = Globals.activeProfile.Clone()
        Text = _appliedTitleSuffix
        ResetConversionView()
    End Sub

    Private Sub SaveProfile()
        If String.IsNullOrEmpty(Globals.activeProfile.Name) Then
            SaveAs()
        Else
            SavedProfile()
        End If
    End Sub

    Private Sub SaveAs()
        SaveFileDialog.Filter = AppText.ImageResources.ProfilesFilter()
        SaveFileDialog.DefaultExt = AppText.ImageResources.ProfileExtension()
        SaveFileDialog.FileName = System.IO.Path.GetFileName(Globals.activeProfile.Name)
        If SaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Globals.activeProfile.Name = SaveFileDialog.FileName
            SavedProfile()
            Text = _appliedTitleSuffix & AppText.ImageResources.TitleSeparator() & System.IO.Path.GetFileNameWithoutExtension(Globals.activeProfile.Name)
        End If
    End Sub

    ''' <summary>
    ''' Writes the active profile, with the list rows and the selected languages, to the file its
    ''' name gives. The rows keep the meaning of PopulateFileList: SourceFile is the item's
    ''' destination file and DestinationFile its translated file.
    ''' </summary>
    Private Sub SavedProfile()
        Dim profileToSave As New Profile(String.Empty)
        profileToSave.Name = Globals.activeProfile.Name
        profileToSave.WordList = Globals.activeProfile.WordList
        profileToSave.TagList = Globals.activeProfile.TagList
        profileToSave.ProfileFileSettings = Globals.activeProfile.ProfileFileSettings
        profileToSave.DestinationFolderPath = Globals.objGeneralSettings.DestinationFolder
        If Not IsNothing(cbxFromLanguage.SelectedItem) Then
            profileToSave.SourceLanguageInfo = CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
        End If
        If Not IsNothing(cbxToLanguage.SelectedItem) Then
            profileToSave.TargetLanguageInfo = CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)
        End If
        For Each item As TranslationListItems.TranslationListViewItem In lvwConversion.Items
            Dim fileInfo As New ProfileFileInfo
            fileInfo.SourcePath = item.GetSourceFile()
            fileInfo.SourceFile = item.GetDestinationFile()
            fileInfo.SourceLanguageInfo = item.GetSourceLanguage()
            fileInfo.DestinationFile = item.GetTranslatedFile()
            fileInfo.IsChecked = item.Checked
            fileInfo.Status = item.GetTranslationStatus()
            fileInfo.StatusBarStatus = item.GetFileStatus()
            profileToSave.ProfileFileInfoList.Add(fileInfo)
        Next
        profileToSave.WriteToXML()

        _savedProfile = Globals.activeProfile.Clone()
        SetSaveProfileEnabled(False)
        UpdateRecentProfiles()
    End Sub

    Private Function HistoryChanged(ByVal oldTable As DataTable, ByVal newTable As DataTable) As Boolean
        If oldTable.Rows.Count <> newTable.Rows.Count Then
            Return True
        End If
        For index As Integer = 0 To newTable.Rows.Count - 1
            If oldTable.Rows(index)(0).ToString() <> newTable.Rows(index)(0).ToString() Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Keeps the recent profiles, top first, under the program's registry key.
    ''' </summary>
    Private Sub WriteMRUListToRegistry()
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Globals.RegistryKeyPath)
            For index As Integer = 0 To mnuRecentProfiles.DropDownItems.Count - 1
                key.SetValue("MRU" & index, mnuRecentProfiles.DropDownItems(index).Text)
            Next
        End Using
    End Sub

#End Region

#Region "File list"

    ''' <summary>
    ''' Updates the file counts of the status bar; without keepSelection the selection is cleared.
    ''' </summary>
    Private Sub RefreshFileList(ByVal keepSelection As Boolean)
        statusStripLblTotalNoOfFiles.Text = String.Format(MessageDialogText.NoOfFilesLoadedTextFormat, AppResources.Strings2.Message283(), lvwConversion.Items.Count)
        UpdateSelectedFilesCount()
        If Not keepSelection Then
            lvwConversion.SelectedItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Builds each row's target again for the selected target language.
    ''' </summary>
    Private Sub UpdateDestinationFilePath()
        lvwConversion.BeginUpdate()
        For Each item As TranslationListItems.TranslationListViewItem In lvwConversion.Items
            Dim relativePath As String = BuildTranslatedFilePath(item.GetSourceFile(), item.GetDestinationFile(), TranslatedFilePathType.Relative)
            item.SetTranslatedFile(BuildTranslatedFilePath(item.GetSourceFile(), item.GetDestinationFile(), TranslatedFilePathType.Absolute))
            item.SubItems(MainListViewColumns.ColDestinationFile).Text = relativePath
            item.SubItems(MainListViewColumns.ColTargetLanguage).Text = cbxToLanguage.SelectedItem.ToString()
            item.SetTargetLanguage(CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo))
            If relativePath.Contains("\") Then
                item.SubItems(MainListViewColumns.ColForSortingDestinationFileNames).Text = vbTab & relativePath
            Else
                item.SubItems(MainListViewColumns.ColForSortingDestinationFileNames).Text = vbTab + vbTab & relativePath
            End If
        Next
        lvwConversion.EndUpdate()
    End Sub

    ''' <summary>
    ''' Shows the source file of the selected row in the status bar.
    ''' </summary>
    Private Sub UpdateStatusStripSelectedWebsite()
        If lvwConversion.SelectedItems.Count > 0 Then
            statusStripLblSourceFileName.Text = CType(lvwConversion.SelectedItems(0), TranslationListItems.TranslationListViewItem).GetDestinationFile()
        End If
    End Sub

    ''' <summary>
    ''' Shows the languages of the selected row in the status bar.
    ''' </summary>
    Private Sub PopulateLanguagesInStatusBar()
        If lvwConversion.SelectedItems.Count > 0 Then
            Dim item As TranslationListItems.TranslationListViewItem = CType(lvwConversion.SelectedItems(0), TranslationListItems.TranslationListViewItem)
            SetStatusText(String.Format("{0} - {1}", item.GetSourceLanguage().Name, item.GetTargetLanguage().Name))
        End If
    End Sub

#End Region

#Region "User interface"

    Private Sub SetMessageToStatusBar()
        SetStatusText(AppResources.Strings2.Message312())
    End Sub

    ''' <summary>
    ''' The browser status shows only on the web page tab.
    ''' </summary>
    Private Sub SetCurrentTab()
        tlstrplblBrowserStatus.Visible = (tbctrlSiteTranslator.SelectedTab Is tbpageUrl)
        UpdateUrlButtonsEnabled()
    End Sub

    Private Sub ShowOrHideStatusBar()
        StatusStripForShowingStatus.Visible = Not StatusStripForShowingStatus.Visible
        mnuView.Checked = StatusStripForShowingStatus.Visible
    End Sub

    Private Sub ShowHelpTopics()
        Globals.HelpMenu.OpenHelp(Application.StartupPath, String.Empty, Me)
    End Sub

    Private Sub DisplaySettingsForm()
        Dim previousLanguage As LocalizationLanguages = Globals.objGeneralSettings.CurrentLocalizationLanguage
        objSettingsForm = New SettingsDialog()
        If objSettingsForm.ShowDialog(Me) = DialogResult.OK Then
            statusStripLblDestinationFolder.Text = Globals.objGeneralSettings.DestinationFolder
            If Globals.objGeneralSettings.CurrentLocalizationLanguage <> previousLanguage Then
                ApplyLocalization()
            End If
        End If
        objSettingsForm.Dispose()
    End Sub

    Private Sub DisplayTranslationMemoryForm()
        Dim memoryForm As New TranslationMemoryForm(CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo), CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo))
        memoryForm.ShowDialog(Me)
        memoryForm.Dispose()
    End Sub

    Private Sub ManageBackForwardButtons()
        btnback.Enabled = webBrowser.CanGoBack
        btnforward.Enabled = webBrowser.CanGoForward
    End Sub

    ''' <summary>
    ''' Gives the controls back after a file run; a completed run shows the ready status.
    ''' </summary>
    Private Sub PrepareUiForTranslationEnd(ByVal completed As Boolean)
        SwitchGUIAccess(True)
        UpdateSelectedFilesCount()
        If completed Then
            SetStatusText(AppResources.Strings2.Message312())
        End If
    End Sub

    Private Sub PlaySoundOnTranslationEnd()
        System.Media.SystemSounds.Asterisk.Play()
    End Sub

#End Region

End Class
