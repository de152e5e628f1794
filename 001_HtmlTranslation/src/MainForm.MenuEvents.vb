Imports Languages
Imports UtilityClasses
Imports System.IO
Imports System.ComponentModel
Imports TranslationListItems
Imports AppResources

Partial Public Class MainForm
    Inherits Form

#Region "Data Members"

    'Current translation operation.
    'Object to keep the combo strings to translate from and to and also the URL
    'To hold the current state of translation close button click

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fill Languages in Language ComboBox
    ''' </summary>
    Public Sub FillLanguageCombobox(ByVal comboboxToFill As ToolStripComboBox, ByVal type As ComboboxType)
        'If On a background thread, revert the call to Main thread.
        If Me.InvokeRequired Then
            ' Invoke is synchronous, so a background caller waits here until the combo is filled
            ' on the UI thread.
            Dim objDelegate As New DelegateFillLanguageCombobox(AddressOf FillLanguageCombobox)
            Me.Invoke(objDelegate, New Object() {comboboxToFill, type})
        Else
            ' Cleared first so that refilling the same combo does not duplicate entries.
            comboboxToFill.Items.Clear()
            Dim objToken As New LanguageInfo
            'Lists of purchased languages and of all other languages.
            Dim objListOfLanguagesInfoDisplayed As New List(Of LanguageInfo)
            Dim objListOfLanguagesInfoToDisplay As New List(Of LanguageInfo)

            ' With no language list the combo is left empty, and no separator is added because
            ' both groups are empty.
            If Not IsNothing(LanguageList) Then
                'Fetch Object of Type LanguageInfo from the language list & Save in a List.
                For count As Integer = 0 To LanguageList.Count - 1
                    objToken.Id = LanguageList(count).Id
                    objToken.Name = LanguageList(count).Name
                    objToken.Code = LanguageList(count).Code
                    objToken.IsPurchased = LanguageList(count).IsPurchased
                    objToken.IsExpired = LanguageList(count).IsExpired
                    'If we are pouplating the from combo, we need to ignore Detect Language option
                    If Not ContainsLanguageName(objToken.Name, type) Then
                        ' The first group needs all three conditions, so on an unregistered
                        ' version every language goes to the second group. And evaluates every
                        ' operand, so IsRegisteredVersion() is called once per language.
                        If (IsRegisteredVersion()) And (objToken.IsPurchased = True) And (objToken.IsExpired = False) Then
                            objListOfLanguagesInfoDisplayed.Add(objToken)
                        Else
                            objListOfLanguagesInfoToDisplay.Add(objToken)
                        End If
                    End If
                Next
            End If

            'Now Sort LanguagesInfo based on language name.
            objListOfLanguagesInfoDisplayed.Sort(New SortLanguages())
            'Populate the ComboBox with purchased languages followed by non purchased languages.
            For lngcount As Integer = 0 To objListOfLanguagesInfoDisplayed.Count - 1
                comboboxToFill.Items.Add(DirectCast(objListOfLanguagesInfoDisplayed(lngcount), Object))
            Next
            'Add a seperator after purchased languages.
            If comboboxToFill.Items.Count >= 1 And objListOfLanguagesInfoToDisplay.Count > 0 Then
                Dim objSep As New LanguageInfo
                ' The separator is a LanguageInfo like every other item, so code that casts combo
                ' items to LanguageInfo still works on it. Id -1 and an empty Code set it apart
                ' from real languages.
                objSep.Id = -1
                objSep.Name = "------------------------------"
                objSep.Code = String.Empty
                comboboxToFill.Items.Add(DirectCast(objSep, Object))
            End If
            ' Each group is sorted on its own, so purchased languages stay above the separator
            ' whatever their names.
            objListOfLanguagesInfoToDisplay.Sort(New SortLanguages())
            For lngcount As Integer = 0 To objListOfLanguagesInfoToDisplay.Count - 1
                comboboxToFill.Items.Add(DirectCast(objListOfLanguagesInfoToDisplay(lngcount), Object))
            Next

        End If
    End Sub

    ''' <summary>
    ''' Gets languages from DB and used for populating Language ComboBox.
    ''' </summary>
    Public Sub GetLanguagesFromClientDB(ByVal comboboxToFill As ToolStripComboBox, ByVal type As ComboboxType)
        ' Cleared so that reloading replaces the list rather than appending to it.
        LanguageList.Clear()
        'Get all languages from local database.
        Dim objTemp As DataTable = Language.RetrieveAllLanguages()
        Dim objToken As New LanguageInfo
        For lngcount As Integer = 0 To objTemp.Rows.Count - 1
            ' CInt, CStr and CBool throw on a DBNull column. A null in any row stops the load
            ' partway, leaving LanguageList holding only the rows read so far.
            objToken.Id = CInt(objTemp.Rows(lngcount)(STR_ID))
            objToken.Name = CStr(objTemp.Rows(lngcount)(STR_LANGUAGENAME))
            objToken.Code = CStr(objTemp.Rows(lngcount)(STR_LANGUAGECODE))
            objToken.IsPurchased = CBool(objTemp.Rows(lngcount)(STR_ISPURCHASED))
            objToken.IsExpired = CBool(objTemp.Rows(lngcount)(STR_IS_EXPIRED))
            LanguageList.Add(objToken)
        Next
        objTemp = Nothing
        'Call Method to Fill Language Combo.
        FillLanguageComboboxes()
    End Sub

    ''' <summary>
    ''' Remove Item from Recent Profiles DropDown Menu.
    ''' </summary>
    Public Sub RemoveRecentProfilesDropDownItem(ByVal itemToRemove As String)
        Dim intCount As Integer
        ' The loop bound is fixed before any removal, so Exit For is required. Continuing after
        ' RemoveAt would index past the shortened collection. Only the first entry with matching
        ' text is removed.
        For intCount = 0 To mnuRecentProfiles.DropDownItems.Count - 1
            If mnuRecentProfiles.DropDownItems(intCount).Text = itemToRemove Then
                mnuRecentProfiles.DropDownItems.RemoveAt(intCount)
                Exit For
            End If
        Next

        ' Disabled once the last entry is gone so an empty submenu cannot be opened.
        If mnuRecentProfiles.DropDownItems.Count <= 0 Then
            mnuRecentProfiles.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Set language in Combo
    ''' </summary>
    Private Sub SelectLanguageByName(ByVal languageName As String)
        If Me.InvokeRequired Then
            Dim objDelegate As New DelegateSelectLanguageByName(AddressOf SelectLanguageByName)
            Me.Invoke(objDelegate, New Object() {languageName})
        Else
            Dim objToken As LanguageInfo
            Dim intNumLang As Integer

            ' Every item, including the separator, is a LanguageInfo, so this cast holds for every
            ' item. The match ignores case and the first match wins. If nothing matches, neither
            ' the combo nor the display changes.
            For intNumLang = 0 To cbxFromLanguage.Items.Count - 1
                objToken = CType(cbxFromLanguage.Items(intNumLang), LanguageInfo)
                If String.Compare(objToken.Name, languageName, True) = 0 Then
                    ' In CHM translation mode the combo selection is left alone, but the
                    ' from-language display is still updated.
                    If Not ChmTranslation Then
                        cbxFromLanguage.SelectedItem = objToken
                    End If
                    GetFileTranslator().SetLanguage(objToken)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    '''Starts thread to get file path from listview.
    ''' </summary>
    ''' <param name="filesToTranslate"></param>
    ''' <param name="worker"></param>
    Public Sub GetFilesToTranslateAsync(ByRef filesToTranslate As List(Of FileToTranslate), ByVal worker As BackgroundWorker)
        'Call asynchronously to invoke on Main thread.
        If Me.InvokeRequired Then
            Dim objDelegate As New DelegateGetFilesToTranslateAsync(AddressOf GetFilesToTranslateAsync)
            ' The list is a reference type, so items added on the UI thread are seen by the
            ' background caller once Invoke returns.
            Me.Invoke(objDelegate, New Object() {filesToTranslate, worker})
        Else
            ' Cancellation is checked once before the loop and again for each checked item. When
            ' it fires, the method returns and leaves in the list whatever was added so far.
            If worker.CancellationPending Then
                worker.CancelAsync()
                Exit Sub
            End If
            Dim fileToTranslate As New FileToTranslate()
            ' Only checked rows are collected, and each one is queued with status Pending.
            For lngcount As Integer = 0 To lvwConversion.Items.Count - 1
                Try
                    Dim lvi As TranslationListViewItem = CType(lvwConversion.Items(lngcount), TranslationListViewItem)
                    If lvi.Checked Then
                        If worker.CancellationPending Then
                            worker.CancelAsync()
                            Exit Sub
                        End If
                        If Not IsNothing(lvi.GetDestinationFile()) Then
                            fileToTranslate.OriginalFileName = lvi.GetDestinationFile()
                        End If
                        'Get Translated File Path
                        If Not IsNothing(lvi.GetTranslatedFile()) Then
                            fileToTranslate.TranslatedFileName = lvi.GetTranslatedFile()
                        End If
                        fileToTranslate.Status = TranslationStatus.Pending
                        filesToTranslate.Add(fileToTranslate)
                    End If
                Catch ex As Exception
                    ' Only TranslationCancelled escapes the loop. Any other error on a row is
                    ' swallowed, and that row is skipped without stopping the rest.
                    If TypeOf (ex) Is TranslationCancelled Then
                        Throw ex
                    End If
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Create or update DB as per application startup.
    ''' </summary>
    Public Sub CreateOrUpdateDB()
        Dim strDefaultClientDatabase As String
        Dim strBackupDBPath As String = GetDataStorePath()
        strDefaultClientDatabase = Path.Combine(strBackupDBPath, STR_CLIENTDB_NAME)
        'Check if user Database does not exist
        Dim dbSourceFilePath As String = String.Empty
        ' When no client database exists in the data store, this is a first run. The Languages
        ' folder is created and the database is seeded from the working database shipped beside
        ' the executable, with False as the last argument. Otherwise the shipped working database
        ' script brings the existing one up to date, with True as the last argument.
        If Not File.Exists(strDefaultClientDatabase) Then
            If Not Directory.Exists(Path.Combine(strBackupDBPath, "Languages")) Then
                Directory.CreateDirectory(Path.Combine(strBackupDBPath, "Languages"))
            End If
            'Code to update on fresh install.
            dbSourceFilePath = Path.Combine(Application.StartupPath, STR_WORKINGDB_NAME)
            UpdateClientDB(strDefaultClientDatabase, dbSourceFilePath, False)
        Else
            'Code for new versions
            dbSourceFilePath = Path.Combine(Application.StartupPath, STR_WORKINGDB_NAME)
            UpdateClientDB(strDefaultClientDatabase, dbSourceFilePath, True)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the controls and the selected languages.
    ''' </summary>
    Private Sub RefreshLanguageLists(ByVal sender As Object, ByVal e As EventArgs) Handles objSettingsForm.FormClosed
        ' Controls are enabled or disabled before the languages are selected again.
        EnableDisableControls()
        ReSelectLanguages()
    End Sub

#End Region

#Region "FormEvents"

    ''' <summary>
    ''' Event raised when Form Closing is requested.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ConfirmClosing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.FormClosing

        ' _forceClose skips every check. While _isClosing is set, each further close request is
        ' cancelled without prompting. Otherwise the form closes only if ConfirmExit returns True.
        If Not _forceClose Then
            If Not _isClosing Then
                If Not ConfirmExit() Then
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Form Load event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub InitializeMainForm(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Ratio of the screen's horizontal DPI to the 96 DPI baseline. For example, 120 DPI gives
        ' 1.25 and 144 DPI gives 1.5.
        Using dpiGraphics As Graphics = Me.CreateGraphics
            _dpiScale = dpiGraphics.DpiX / 96
        End Using
        'Create Delegate to be used to communicate with Main Thread.
        objDelegate_OpenProfile = New Delegate_OpenProfile(AddressOf OpenProfile)
        objDelegateProcessException = New Delegate_ProcessException(AddressOf HandleTranslationError)

        'Disable Save Profile.
        SetSaveProfileEnabled(False)
        'Disable Save Summary
        mnuSaveSummary.Enabled = False
        'Update Select All state.
        UpdateSelectAllState(True)

        'Disable browser key event
        AddHandler DirectCast(webBrowser, WebBrowser).Navigating, AddressOf OnBrowserNavigating
        'Listview control events handlers
        AddHandler lvwConversion.ItemChecked, AddressOf OnItemChecked
        'Enable Disable disabled Controls.
        EnableDisableControls()
        'Enable or disable the URL buttons.
        UpdateUrlButtonsEnabled()
        'Reset the conversion view.
        ResetConversionView()
        'Set Progress Seetings when initializing controls in def
        SetProgressVisibility(Progress.ProgressStage.None, ProgressBarStyle.Continuous, False)
        'Code to set Labels and UI
        statusStripLblDestinationFolder.Text = objGeneralSettings.DestinationFolder
        statusStripLblSourceFileName.Text = Strings2.Message312()
        statusStripLblEmpty.Text = Strings2.Message248()
        'Initial visibility of Busy Animation
        If tbctrlSiteTranslator.SelectedTab.Name = tbpageSite.Name Then
            tlstrplblBrowserStatus.Visible = False
        End If

        'Add an entry in the log file with translator webservice endpoint URL.
        Dim translator As WebReference.Translator = Nothing
        ' The translator is created here only so its endpoint URL can be written to the log.
        translator = WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
        WriteLog("Web Reference URL: " & translator.Url)
    End Sub

    ''' <summary>
    ''' Form Shown Event Handler.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleFormShown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Paints the form before the synchronous language loading that follows.
        Me.Refresh()
        'Add Languages in Language ComboBox, We will add languages to comboBox here only to avoid timing issue(error copying resource when commanline profile run).
        AddLanguages()
        'Get the records count in URLHistory.
        URLHistoryRecordCount = UrlTranslation.GetHistoryCount()
        ' Runs after AddLanguages so that the languages list is already loaded.
        InsertMissingLanguageEncodings()

        'Initialize the languages supported by Bing.
        Language.InitializeLanguagesSupportedByBingAsync()
        'Open Project if file is passed in command line.
        If System.Environment.GetCommandLineArgs().Length = 3 AndAlso String.Compare(System.Environment.GetCommandLineArgs()(1), "-o", True) = 0 Then
            Dim strCMDLineFileName As String
            strCMDLineFileName = System.Environment.GetCommandLineArgs()(2)
            ' Invoke on the UI thread runs the delegate in place. Both operands of And are
            ' evaluated.
            If (Not IsNothing(objDelegate_OpenProfile)) And _currentOperation <> TranslationOperation.Translate Then
                Me.Invoke(objDelegate_OpenProfile, New Object() {strCMDLineFileName})
            Else
                ' This returns from the whole handler, so the launch item and its separator are
                ' not inserted and the browser is not sent to the start page.
                Exit Sub
            End If
        Else
            'Check the registration and show the reminder.
            CheckRegistrationAndReminder()
            If objGeneralSettings.ShowQuickStartOnStartUp = True Then
                ShowHelpTopics()
            End If
        End If
        'Temp var to get index of the new item insertion point.
        Dim exitIndex As Integer
        exitIndex = mnuFile.DropDownItems.IndexOf(mnuExit)
        'Insert new items to the menu.
        If exitIndex > 0 Then
            SetLaunchMenuItem(HelpMenu.GetLaunchToolStripMenuItem())
            SetLaunchSeparator(New ToolStripSeparator())
            mnuFile.DropDownItems.Insert(exitIndex, GetLaunchMenuItem())
            mnuFile.DropDownItems.Insert(exitIndex + 1, GetLaunchSeparator())
        End If

        'Navigate the browser to the start page.

        Try
            ' Only InvalidOperationException from setting Url is caught and logged. Any other
            ' exception, including a malformed start page URI, propagates.
            DirectCast(webBrowser, WebBrowser).Url = New Uri(STR_BINGSTARTPAGEURL, UriKind.Absolute)
        Catch ex As InvalidOperationException
            WriteLog(STR_EXCEPTION_GIT_WEBBROWSER_LOAD_URL + ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' MainForm activated event handler.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub RefreshUnlessCommandLine(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        'Refresh when activated only if profile passed via commandline was not translated
        If Not commandLineTranslation Then
            ' Skipped after a command-line profile translation, so activation does not repaint the
            ' form.
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Event fired when user hits F1 key.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleHelpKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelpTopics()
        End If
    End Sub

    ''' <summary>
    ''' Event raised when tab selection changed and sets flag.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleTabChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbctrlSiteTranslator.SelectedIndexChanged
        SetCurrentTab()
    End Sub

    ''' <summary>
    ''' Event raised when tab selection changing.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ConfirmTabChange(ByVal sender As Object, ByVal e As TabControlCancelEventArgs) Handles tbctrlSiteTranslator.Selecting
        'Set Message showing that translation is taking place and we cant change tabs
        If _currentOperation = TranslationOperation.Translate Then
            ' The message appears on every attempt during a translation. The tab change is allowed
            ' only once a cancel has been requested.
            SetStatusText(String.Format(Strings2.Message238(), STR_EMPTY))
            'Cancel the tab change
            If _cancelRequested = False Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "EnableDisableMenuItems"

    ''' <summary>
    ''' Event raised when File Menu opens.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UpdateFileMenuState(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile.DropDownOpening

        ' Add Files To Translate menu
        If CanAddFiles() Then
            mnuAddFilesToTranslate.Enabled = True
            mnuAddFolderToTranslate.Enabled = True
        Else
            mnuAddFilesToTranslate.Enabled = False
            mnuAddFolderToTranslate.Enabled = False
        End If

        ' Open Source File / Open Source Folder
        If CanOpenOriginalFile() Then
            mnuOpenSourceFile.Enabled = True
            mnuOpenSourceFolder.Enabled = True
        Else
            mnuOpenSourceFile.Enabled = False
            mnuOpenSourceFolder.Enabled = False
        End If

        ' Open Destination Folder menu
        If tbctrlSiteTranslator.SelectedIndex = 1 Then
            mnuOpenDestinationFolder.Enabled = False
        Else
            mnuOpenDestinationFolder.Enabled = True

        End If

        ' Open Translated File / Copy translated file to:
        If CanOpenTranslatedFile() Then
            mnuOpenTranslatedFile.Enabled = True
            mnuCopyTranslatedFileTo.Enabled = True
        Else
            mnuOpenTranslatedFile.Enabled = False
            mnuCopyTranslatedFileTo.Enabled = False

        End If
    End Sub

#End Region

#Region "ToolBarMenu"

    ''' <summary>
    ''' Event fired when Add Files menu item clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleAddFilesToTranslateClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAddFilesToTranslate.Click
        PromptForSourceFiles()
    End Sub

    ''' <summary>
    ''' Event fired when Add Folder menu item clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleAddFolderToTranslateClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles mnuAddFolderToTranslate.Click
        BrowseSourceFolder()
    End Sub

    ''' <summary>
    ''' Event fired when translation starts.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleTranslateClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTranslate.Click

        ' Index 0 is the file tab and index 1 is the site tab.
        If tbctrlSiteTranslator.SelectedIndex = 0 Then
            'File tab is selected
            If String.Compare(mnuTranslate.Text, Strings2.Message286(), True) = 0 Then
                HandleTranslateClick(True)
            Else
                HandleTranslateClick(False)
            End If
        ElseIf tbctrlSiteTranslator.SelectedIndex = 1 Then
            'Site Tab is selected
            Dim objtranslationInfo As New TranslationInputForUrl
            ' _translationInput must already hold both languages. The URL is taken from the combo
            ' text as typed.
            objtranslationInfo.SourceLanguageInfo = _translationInput.FromLanguageInfo
            objtranslationInfo.TargetLanguageInfo = _translationInput.ToLanguageInfo
            objtranslationInfo.Url = cbxUrl.Text
            TranslateUrlButtonClick(objtranslationInfo)
        End If
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open source file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenSourceFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenSourceFile.Click
        OpenSourceFile()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open translated file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenTranslatedFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenTranslatedFile.Click
        OpenTranslatedFile()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open source folder Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenSourceFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenSourceFolder.Click
        OpenSelectedItemFolder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open destination  file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenDestinationFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenDestinationFolder.Click
        OpenDestinationFolder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks copy file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleCopyTranslatedFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyTranslatedFileTo.Click
        CopySelectedFile()
    End Sub

#End Region

#Region "File-NewOpenSaveSaveAsRecentProfilesExit"

    ''' <summary>
    ''' Event fired when New profile Menu is clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleNewProfileClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewProfile.Click
        NewProfile()
    End Sub

    ''' <summary>
    ''' Event fired when Open profile Menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenProfileClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpenProfile.Click
        BrowseAndOpenProfile()
    End Sub

    ''' <summary>
    ''' Event fired when Save Profile Menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSaveProfileClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveProfile.Click
        SaveProfile()
    End Sub

    ''' <summary>
    ''' Event fired when SaveAs Menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSaveProfileAsClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveProfileAs.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' Event raised when Recent Profile Clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleRecentProfileClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles mnuRecentProfiles.DropDownItemClicked
        mnuFile.HideDropDown()
        OpenProfile(e.ClickedItem.Text)
    End Sub

    ''' <summary>
    ''' Event raised when WordsToExclude menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleWordTokenClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWordsToExclude.Click
        OpenExclusionDialog(TokenType.Word)
    End Sub

    ''' <summary>
    ''' Event raised when TagsToExclude menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleTagTokenClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTagsToExclude.Click
        OpenExclusionDialog(TokenType.Tag)
    End Sub

    ''' <summary>
    ''' Builds the summary report.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSaveSummaryClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSaveSummary.Click
        BuildSummaryReport()
    End Sub

    ''' <summary>
    ''' Event fired when Exit Menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        ConfirmExit()
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Event raised when edit menu opens.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UpdateEditMenuState(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEdit.DropDownOpening

        ' Select All menu
        If CanSelectAll() Then
            mnuSelectAll.Enabled = True
        Else
            mnuSelectAll.Enabled = False
        End If

        ' UnSelect All menu
        If CanUnselectAll() Then
            mnuUnselectAll.Enabled = True
        Else
            mnuUnselectAll.Enabled = False
        End If

        ' Remove selected files menu
        If CanRemove() Then
            mnuRemove.Enabled = True
        Else
            mnuRemove.Enabled = False
        End If

        ' Remove All Files Menu
        If CanRemoveAll() Then
            mnuRemoveAll.Enabled = True
        Else
            mnuRemoveAll.Enabled = False
        End If

        ' Clear Status menu
        If HasFinishedItems() Then
            mnuClearStatus.Enabled = True
        Else
            mnuClearStatus.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Event raised when select all menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSelectAllClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSelectAll.Click
        SelectAllItems()
    End Sub

    ''' <summary>
    ''' Event raised when unselect all menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuUnselectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUnselectAll.Click
        ClearSelection()
    End Sub

    ''' <summary>
    ''' Event raised when remove a file menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleRemoveClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemove.Click

        RemoveSelectedItems()
    End Sub

    ''' <summary>
    ''' Event raised when remove all menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleRemoveAllClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemoveAll.Click
        ClearAllItems()
    End Sub

    ''' <summary>
    ''' Event fired when clear status menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleClearStatusClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearStatus.Click
        ResetAllItems()
    End Sub


#End Region

#Region "View"

    ''' <summary>
    ''' Event fired when show status bar menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleStatusBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuView.Click
        ' mnuView is the Status Bar item of the Tools menu, so each click on it toggles the
        ' status bar.
        ShowOrHideStatusBar()
    End Sub


#End Region

#Region "Help"

    ''' <summary>
    ''' Event raised when update menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleUpdateLanguagesClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUpdateSupportedLanguages.Click
        UpdateDB(False)
    End Sub

    ''' <summary>
    ''' Event raised when General setting menu clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSettingsClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGeneralSetting.Click
        DisplaySettingsForm()
    End Sub

    ''' <summary>
    ''' Event fired when User selects Help from Menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandleHelpTopicClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    mnuSiteTranslatorHelp.Click
        ShowHelpTopics()
    End Sub

    ''' <summary>
    ''' Shows the quick start guide.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleQuickStartClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuickStart.Click
        ShowHelpTopics()
    End Sub

    ''' <summary>
    ''' Shows the language support.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleLanguageSupportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHelpTopics()
    End Sub

    ''' <summary>
    ''' Event fired when Purchase button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandlePurchaseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    mnuPurchaseSiteTranslator.Click
        CheckRegistrationAndReminder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks Enter Serial number.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleEnterSerialNumberClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnterSerialNumber.Click

        ' The serial number dialog is blocked during a translation unless a cancel has been
        ' requested. The status message is shown either way.
        If _currentOperation = TranslationOperation.Translate Then
            'Set Message showing that translation is taking place
            SetStatusText(String.Format(Strings2.Message241(), STR_EMPTY))
            'Do not open the serial number dialog while translating.

            If _cancelRequested = False Then
                Exit Sub
            End If
        End If

        OpenSerialKeyDialog()

    End Sub

    ''' <summary>
    ''' Event fired when OnlineResources Menu is clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOnlineResourcesClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOnlineResources.Click
        HelpMenu.OpenOnlineResources()
    End Sub

    ''' <summary>
    ''' Event fired when Suppor forums clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleSupportForumsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSupportForums.Click
        HelpMenu.OpenSupportForums()
    End Sub

    ''' <summary>
    '''Event fired when Contact Technical support menu is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleContactSupportClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContactTechnicalSupport.Click
        HelpMenu.OpenContactTechSupport()
    End Sub

    ''' <summary>
    ''' Event fired when Newsletter menu is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleNewsletterClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTalnevelNewsLetter.Click
        HelpMenu.OpenNewsLetter()
    End Sub

    ''' <summary>
    ''' Event fired when check update is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleCheckUpdateClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCheckUpgrade.Click
        HelpMenu.CheckForUpdate()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks About Dialog box Menu.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleShowAboutClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAboutSiteTranslator.Click
        HelpMenu.ShowAboutDialog()
    End Sub

    ''' <summary>
    ''' Deactivates the license and exits.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleDeactivateClick(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDeactivateST.Click
        DeactivateLicenseAndExit()
    End Sub

#End Region

#Region "ContextMenu"

    ''' <summary>
    ''' Event fired when context menu opened.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleContextMenuOpening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmnuForListView.Opening
        'Update the state of the shortcut menu items.
        UpdateMenuState()
    End Sub

    ''' <summary>
    ''' Event fired when Add menu item clicked in FileTab.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleAddFilesMenuClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAddFiles.Click
        PromptForSourceFiles()
    End Sub

    ''' <summary>
    ''' Event fired when Add menu Add Folder menu item clicked in FileTab.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmnuAddFolder_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles cmnuAddFolder.Click
        BrowseSourceFolder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open original file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenOriginalFileMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpenOriginalFile.Click
        OpenSourceFile()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open translated file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenTranslatedFileMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpenTranslatedFile.Click
        OpenTranslatedFile()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open source folder Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenSourceFolderMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpenSourceFolder.Click
        OpenSelectedItemFolder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks open destination  file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleOpenDestinationFolderMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuOpenDestinationFolder.Click
        OpenDestinationFolder()
    End Sub

    ''' <summary>
    ''' Event raised when user clicks copy file Menu item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleCopyTranslatedFileMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopyTranslatedFileTo.Click
        CopySelectedFile()
    End Sub

#End Region

End Class
