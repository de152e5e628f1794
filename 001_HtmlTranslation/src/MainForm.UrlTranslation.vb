' Handles URL translation on the main form and keeps the translation list view's status column in
' step with results. A click on the URL translate button validates the address and the chosen
' languages, switches the UI into a stop state and starts a BackgroundWorker with the input.
' Worker threads call back through methods that check InvokeRequired and re-enter on the UI thread
' through Invoke. Several fields are shared across these calls: _abortForm, _pauseEvent,
' _cancelRequested, _currentOperation, translateUrl, _lastKnownUrl and _cachedFiles. While the
' abort form is open, and after the user answers Yes in it, _abortForm stays set, and the
' overwrite prompt then returns Cancel without asking.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MessageBoxExLib
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports AppResources
Imports AppText
Imports Progress
Imports TranslatePrompt
Imports TranslationData
Imports TranslationListItems
Imports TranslationModels

Partial Public Class MainForm

#Region " Declarations "

    'operation to be done after navigation
    'what type of translation is happening
    'form to confirm if user wants to close after aborting translation
    'ManualResetEvent to block main thread if pop up for replacing file is coming
    'previous content of the url text box
    'since Url Translation is recursive in nature, litle cache
    'dpi setting of system
#End Region


    'update the translation result after current translation result is obtained
    Private Sub UpdateItemStatus2(ByVal lvwItemIndex As Integer, ByVal transStatus As TranslationStatus, ByVal fileStatus As Status)
        ' Workers call this from their own threads. Invoke runs the same method synchronously on
        ' the UI thread with the same three arguments, so the caller waits until the row has been
        ' updated.
        If InvokeRequired Then
            Dim updateTranslationResult As New FileStatusUpdater(AddressOf UpdateItemStatus2)
            Invoke(updateTranslationResult, New Object() {lvwItemIndex, transStatus, fileStatus})
        Else
            ' In a command-line run nothing below runs, including the save-profile menu check at
            ' the end.
            If commandLineTranslation Then
                Return
            End If

            ' The index must address an existing row, and the cast expects that row to be a
            ' TranslationListViewItem.
            Dim currentItem As TranslationListViewItem = CType(lvwConversion.Items(lvwItemIndex), TranslationListViewItem)
            ' An aborted run puts the shared button back into Translate mode so a new run can be
            ' started.
            If transStatus = TranslationStatus.Aborted Then
                UpdateTranslateButtonMode(TranslateButtonMode.Translate)
            End If
            ' All text, colour and font changes are made between BeginUpdate and EndUpdate, so the
            ' list redraws once.
            lvwConversion.BeginUpdate()
            ' When the status subitem reads as Nothing, the text is added as a new subitem;
            ' otherwise the existing subitem is overwritten. Both branches choose the same text.
            If IsNothing(currentItem.SubItems(MainListViewColumns.ColStatus)) Then
                ' Hard failures and the three skipped-pages file states use the error format
                ' string, which combines the status text with the file message. Skipped alone
                ' shows only the file message, and every other status shows only its status text.
                If transStatus = TranslationStatus.Failed OrElse transStatus = TranslationStatus.RetryPending OrElse fileStatus = Status.SkippedInvalidPages OrElse fileStatus = Status.SkippedUnsupportedLanguagePages OrElse fileStatus = Status.SkippedInvalidAndUnsupportedPages Then
                    currentItem.SubItems.Add(String.Format(SR.GetString("Strings_ListView_ErrorText"), Globals.GetTranslationStatusText(transStatus), Globals.GetStatusMessage(fileStatus)))
                ElseIf transStatus = TranslationStatus.Skipped Then 'soft error
                    currentItem.SubItems.Add(Globals.GetStatusMessage(fileStatus))
                Else
                    currentItem.SubItems.Add(Globals.GetTranslationStatusText(transStatus))
                End If
            Else
                If transStatus = TranslationStatus.Failed OrElse transStatus = TranslationStatus.RetryPending OrElse fileStatus = Status.SkippedInvalidPages OrElse fileStatus = Status.SkippedUnsupportedLanguagePages OrElse fileStatus = Status.SkippedInvalidAndUnsupportedPages Then
                    currentItem.SubItems(MainListViewColumns.ColStatus).Text = String.Format(SR.GetString("Strings_ListView_ErrorText"), Globals.GetTranslationStatusText(transStatus), Globals.GetStatusMessage(fileStatus))
                ElseIf transStatus = TranslationStatus.Skipped Then 'soft error
                    currentItem.SubItems(MainListViewColumns.ColStatus).Text = Globals.GetStatusMessage(fileStatus)
                Else
                    currentItem.SubItems(MainListViewColumns.ColStatus).Text = Globals.GetTranslationStatusText(transStatus)
                End If
            End If
            ' The status values are stored on the item as well, so later code can read them back
            ' without parsing the column text.
            currentItem.SetTranslationStatus(transStatus)
            currentItem.SetFileStatus(fileStatus)
            currentItem.EnsureVisible()
            ' Colour code: green for full success; blue and underlined for partial success and
            ' soft errors; red for hard failures; black for neutral states.
            With currentItem.SubItems(MainListViewColumns.ColStatus)
                Select Case transStatus
                    Case TranslationStatus.Completed, TranslationStatus.PartialCompletion
                        If transStatus = TranslationStatus.PartialCompletion Then 'give blue color to partial completion
                            .ForeColor = Color.Blue
                            ' Each New Font wraps the current font with the underline style and
                            ' creates a new Font object.
                            .Font = New Font(.Font, FontStyle.Underline)
                        Else
                            .ForeColor = Color.Green
                        End If
                        ' On success the destination column is styled as a link and the row is
                        ' unchecked, so it no longer counts among the checked items shown in the
                        ' status strip.
                        currentItem.SubItems(MainListViewColumns.ColDestinationFile).ForeColor = Color.Blue
                        currentItem.SubItems(MainListViewColumns.ColDestinationFile).Font = New Font(currentItem.SubItems(MainListViewColumns.ColDestinationFile).Font, FontStyle.Underline)
                        currentItem.Checked = False

                    Case TranslationStatus.Aborted, TranslationStatus.Failed, TranslationStatus.RetryPending
                        ' UnSupportedEncoding under a failure status is shown in blue as a soft
                        ' error instead of red.
                        If fileStatus = Status.UnSupportedEncoding Then 'soft error
                            .ForeColor = Color.Blue
                            .Font = New Font(.Font, FontStyle.Underline)
                        Else
                            .ForeColor = Color.Red
                        End If
                    Case TranslationStatus.Translating, TranslationStatus.NoTextToTranslate
                        .ForeColor = Color.Black
                    Case TranslationStatus.Skipped
                        If fileStatus = Status.FilterNotSupported Then 'soft error
                            .ForeColor = Color.Blue
                            .Font = New Font(.Font, FontStyle.Underline)
                        Else
                            .ForeColor = Color.Black
                        End If
                    Case TranslationStatus.LimitExceed
                        .ForeColor = Color.Blue
                        .Font = New Font(.Font, FontStyle.Underline)

                    ' The language cases leave the colours alone. They replace the row's source
                    ' language with a placeholder whose Id is -1 and whose name is the localized
                    ' text.
                    Case TranslationStatus.LanguageNotSupported : Dim language As New Languages.LanguageInfo : language.Id = -1 : language.Name = SR.GetString("Strings_ListView_LanguageNotSupported") : currentItem.SetSourceLanguage(language)
                    Case TranslationStatus.LanguageUnknown : Dim language As New Languages.LanguageInfo : language.Id = -1 : language.Name = SR.GetString("Strings_ListView_LanguageUnknown") : currentItem.SetSourceLanguage(language)
                End Select
            End With
            lvwConversion.EndUpdate()
            'update the save profile menu if file is translated
            If Not String.IsNullOrEmpty(activeProfile.Name) AndAlso Not Me.mnuSaveProfile.Enabled AndAlso IsRegisteredVersion() AndAlso Not IsProfileSaved() Then
                SetSaveProfileEnabled(True)
            End If
        End If
    End Sub

    'if the folder and file translation found a file with same name ask for overwriting
    Private Function ShowFileTranslationDialog(ByVal [source] As String, ByVal promptOptionsType As TranslationType) As ExistingFileAction
        ' Waits until _pauseEvent is set. This runs before the Invoke, so on a worker thread it
        ' holds the worker, not the UI thread.
        _pauseEvent.WaitOne()
        ' _abortForm is set while the abort form is open and stays set after the user answers Yes
        ' there. In either case Cancel is returned without prompting.
        If Not IsNothing(_abortForm) Then 'user already pressed Cancel Translation
            Return ExistingFileAction.Cancel
        End If
        If InvokeRequired Then
            Dim promptOverWrite As New ShowFileDialogHandler(AddressOf ShowFileTranslationDialog)
            ' The call through Invoke repeats the wait and the abort check on the UI thread before
            ' showing the dialog.
            Return CType(Invoke(promptOverWrite, New Object() {[source], promptOptionsType}), ExistingFileAction)
        Else
            Dim promptDialog As New TranslatePromptDialog(Path.GetFileName([source]))
            ' The apply-to-all checkbox appears only for folder-and-file runs.
            If promptOptionsType = TranslationType.FilesAndFolder Then
                promptDialog.chbxDoForAll.Visible = True
            End If
            ' A minimized window is maximized first so the modal prompt can be seen.
            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Maximized
            End If
            ' Closing with Cancel maps to ExistingFileAction.Cancel; any other result returns the
            ' option the dialog reports.
            If promptDialog.ShowDialog(Me) = DialogResult.Cancel Then
                Return ExistingFileAction.Cancel
            Else
                Return promptDialog.PromptOptionsValue
            End If
        End If
    End Function


    'Handle checking of checkboxes in list view
    Private Sub UpdateSelectedFilesCount()
        Dim noOfItems As Integer
        ' An empty list shows a count of 0 without looping.
        If lvwConversion.Items.Count <= 0 Then
            statusStripLblNoOfFilesSelected.Text = String.Format(SR.GetString("Strings_Status_FilesSeleted"), Strings2.Message161(), 0)
        Else
            For index As Integer = 0 To lvwConversion.Items.Count - 1
                ' Only checked rows are counted. The count goes into the format string after
                ' Message161.
                If Not IsNothing(lvwConversion.Items(index)) AndAlso lvwConversion.Items(index).Checked Then
                    noOfItems += 1
                End If
            Next
            statusStripLblNoOfFilesSelected.Text = String.Format(SR.GetString("Strings_Status_FilesSeleted"), Strings2.Message161(), noOfItems)
        End If
    End Sub
    'to change translate button while resizing
    Private Sub UpdateTranslateButtonMode(ByVal mode As TranslateButtonMode)
        If InvokeRequired Then
            Invoke(New Action(Of TranslateButtonMode)(AddressOf UpdateTranslateButtonMode), New Object() {mode})
        Else
            ' The mode is stored so other code can tell which role the shared button is playing.
            _translateButtonMode = mode
            With btnSaveSummaryAndTranslate
                .SuspendLayout()
                Select Case mode
                    Case TranslateButtonMode.Translate
                        .Text = Strings2.Message286()
                    Case TranslateButtonMode.StopTranslation
                        .Text = Strings2.Message237()
                    Case TranslateButtonMode.ExportSummary
                        .Text = Strings2.SaveSummary()
                End Select
                ' Captions differ in width, so after a text change the button is placed left of
                ' btnClearList with a 7-pixel gap scaled by DPI. Example: btnClearList at X 400,
                ' width 90, _dpiScale 1.5 gives 400 - 90 - 10.5 = 299.5, and CInt rounds that to
                ' 300.
                .Location = New Point(CInt(btnClearList.Location.X - .Width - (7.0F * _dpiScale)), btnClearList.Location.Y)
                .ResumeLayout()
            End With
        End If
    End Sub



    'returns true if user confirms
    Private Function ConfirmStopTranslation() As Boolean
        If InvokeRequired Then
            ' From another thread the question is asked on the UI thread, and the Boolean answer
            ' is passed back through Invoke.
            Return CBool(Invoke(New BoolQuery(AddressOf ConfirmStopTranslation)))
        End If
        ' Button2 (No) is the default, so pressing Enter declines.
        If DisplayMessage(String.Format(Strings2.Message37(), SR.GetString("Strings_Initial_SiteTranslator")), Strings2.Message38(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            Return False
        End If
        Return True
    End Function

    'asks with the given text in the abort form; Yes stops the running translation
    Private Function ConfirmStopTranslation(ByVal message As String) As Boolean
        ' The form is stored in the field before it is shown, so an overwrite prompt arriving
        ' while it is open returns Cancel.
        _abortForm = New AbortTranslationForm()
        _abortForm.DisplayProperty = message
        If _abortForm.ShowDialog(Me) = DialogResult.Yes Then
            ' The form stays set until the run ends, so the overwrite prompt knows the run is
            ' being cancelled.
            CancelTranslation()
            Return True
        End If
        ' Declining clears the field so later overwrite prompts are shown again.
        _abortForm = Nothing
        Return False
    End Function


    'writing word in combo box..adding to combo box below goes to site
    Private Sub AddUrlToHistory(ByVal url As String)
        'if avoid repeatation of the urls
        If Not cbxUrl.Items.Contains(url) Then
            ' Contains compares exact strings, so addresses differing only in case or a trailing
            ' slash become separate entries.
            cbxUrl.Items.Add(url)
        End If
    End Sub


    'show go button
    Private Sub UpdateGoRefreshButtons()
        ' The buttons change only while the address box has focus; nothing here restores them when
        ' focus leaves.
        If cbxUrl.Focused Then
            btnGo.Visible = True
            btnRefresh.Visible = False
        End If
    End Sub



#Region "Filepath to Url"

    'isUrlValid..on Webbrowser Navigation to check valid url or not
    Private Shared Function IsValidUrl(ByVal uriString As String) As Boolean
        Dim uriResult As Uri = Nothing
        If System.Text.RegularExpressions.Regex.IsMatch(uriString, "^(https?://)((([0-9]{1,3}\.){3}[0-9]{1,3})|(www.))(/?\S*)+(\.\S+)+\z") Then
            ' The address must also parse as an absolute Uri to count as valid.
            If Uri.TryCreate(uriString, UriKind.Absolute, uriResult) Then
                Return True
            End If
        End If
        Return False
    End Function
    'do Url Translation
    Private Sub TranslateUrlButtonClick(ByVal input As Globals.TranslationInputForUrl)
        Dim sourceURI As Uri
        ClearUrlError()
        'when the translation is translating and it is performing recursive
        If Not IsNothing(GetPageLoadWorker()) AndAlso GetPageLoadWorker().IsBusy Then
            GetPageLoadWorker().CancelAsync()
        End If
        _cancelRequested = False 'initially aborted false
        ' The button caption picks the branch. When it matches the Translate caption, ignoring
        ' case, a new run is validated and started; otherwise the click is a stop request.
        If String.Compare(btnUrlTranslate.Text, Strings2.Message286(), True) = 0 Then
            Try
                'initially make sure the languages selected are not null
                If IsNothing(cbxFromLanguage.SelectedItem) OrElse IsNothing(cbxToLanguage.SelectedItem) Then
                    ShowUrlError(UrlTranslationErrors.SelectProperLanguagesForTranslation)
                    Return
                End If
                'if pdf translation check if it is supported or not
                If input.Url.EndsWith(".pdf", StringComparison.InvariantCultureIgnoreCase) Then
                    ShowUrlError(UrlTranslationErrors.PdfTranslationNotSupported)
                    Return
                End If
                ' Set to Translate here and reset to None on each early return below.
                _currentOperation = TranslationOperation.Translate 'for url get the type of operation here
                If String.IsNullOrEmpty(cbxUrl.Text.Trim) Then
                    _currentOperation = TranslationOperation.None
                    ShowUrlError(UrlTranslationErrors.InvalidUrl)
                    Return
                Else
                    'check if the url code does not start with http:// or https://
                    If Not input.Url.Trim.StartsWith("http://") AndAlso Not input.Url.Trim.StartsWith("https://") Then
                        input.Url = "http://" & input.Url 'add http and move on
                        cbxUrl.Text = input.Url.ToString
                    End If
                End If
                If Not IsValidUrl(input.Url) Then 'if the url is invalid
                    _currentOperation = TranslationOperation.None
                    ShowUrlError(UrlTranslationErrors.InvalidUrl)
                    ' On an invalid address the box goes back to the last known address, if there
                    ' is one.
                    If Not String.IsNullOrEmpty(_lastKnownUrl) Then
                        cbxUrl.Text = _lastKnownUrl
                    End If
                    Return
                End If
                Dim [language] As Languages.LanguageInfo
                [language] = input.SourceLanguageInfo
                ' When the source Id fails IsPositiveIndex, input takes the combo's selection, but
                ' the method still returns without translating.
                If Not IsPositiveIndex([language].Id) Then
                    If Not IsNothing(cbxFromLanguage.SelectedItem) Then
                        input.SourceLanguageInfo = CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
                    End If
                    _currentOperation = TranslationOperation.None
                    If Not String.IsNullOrEmpty(_lastKnownUrl) Then
                        cbxUrl.Text = _lastKnownUrl
                    End If
                    Return
                End If
                [language] = input.TargetLanguageInfo
                If Not IsPositiveNumber([language].Id) Then
                    If Not IsNothing(cbxToLanguage.SelectedItem) Then
                        input.TargetLanguageInfo = CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)
                    End If
                    _currentOperation = TranslationOperation.None
                    If Not String.IsNullOrEmpty(_lastKnownUrl) Then
                        cbxUrl.Text = _lastKnownUrl
                    End If
                    Return
                Else
                    ' check if both languages are supported
                    If Not AllowTranslation(CType(cbxFromLanguage.Items(cbxFromLanguage.SelectedIndex), Languages.LanguageInfo), CType(cbxToLanguage.Items(cbxToLanguage.SelectedIndex), Languages.LanguageInfo), TranslationType.Url) Then
                        _currentOperation = TranslationOperation.None
                        If Not String.IsNullOrEmpty(_lastKnownUrl) Then
                            cbxUrl.Text = _lastKnownUrl
                        End If
                        Return
                    End If
                End If
                If input.Url = "pdf" Then
                    _currentOperation = TranslationOperation.None
                    Return
                Else
                    ' An address the Uri constructor rejects raises UriFormatException, which the
                    ' Catch below handles.
                    sourceURI = New System.Uri(input.Url)
                End If
                _translationType = TranslationType.Url
                'change the translation option to stop translation
                btnUrlTranslate.Text = Strings2.Message237()
                mnuTranslate.Text = Strings2.Message237()
                tbarTranslate.Visible = False
                tbarStop.Visible = True
                lblStatus.Visible = True

                'set up progress bar
                SetProgressVisibility(ProgressStage.Translating, ProgressBarStyle.Marquee, True)
                ' translateUrl is cleared before the run; NavigateToUrl and NavigateFromAddressBar
                ' clear it too.
                translateUrl = False

                'Start the asynchronous operation to get the translation of the contents of the first page.
                SetControlsEnabled(False)
                'Disable all the buttons except translate button
                btnRefresh.Image = ImageResources.StopImage()
                ' The refresh and navigating handlers are detached for the run, so refresh clicks
                ' and browser navigation don't reach them, and the refresh button shows the stop
                ' image.
                RemoveHandler btnRefresh.Click, AddressOf OnRefreshPageClicked
                RemoveHandler webBrowser.Navigating, AddressOf OnBrowserNavigating


                'initialize the back ground worker
                SetUrlTranslationWorker(New BackgroundWorker())
                GetUrlTranslationWorker().WorkerSupportsCancellation = True
                GetUrlTranslationWorker().WorkerReportsProgress = True
                GetUrlTranslationWorker().RunWorkerAsync(input)


            Catch ex As TranslationCancelled
                ' If TranslationCancelled is raised, the address text is restored, any worker is
                ' asked to cancel and the operation is reset.
                RestoreUrlText()
                If Not IsNothing(GetUrlTranslationWorker()) Then
                    GetUrlTranslationWorker().CancelAsync()
                End If
                _currentOperation = TranslationOperation.None
            Catch ex As UriFormatException
                ShowUrlError(UrlTranslationErrors.InvalidUrl)
                _currentOperation = TranslationOperation.None
            End Try
        Else 'wants to cancel the translation
            ' Confirmation is asked only while the worker is busy in a Translate run. The Boolean
            ' result is not used; _cancelRequested, cleared at the top, decides whether to carry
            ' on.
            If Not IsNothing(GetUrlTranslationWorker()) AndAlso GetUrlTranslationWorker().IsBusy AndAlso _currentOperation = TranslationOperation.Translate Then
                ConfirmStopTranslation(String.Format(Strings2.Message238(), SR.GetString("Strings_Initial_SiteTranslator")))
                If Not _cancelRequested Then
                    Exit Sub
                End If
            End If
            ' Reached after a confirmed stop, or when no translation worker is busy.
            _currentOperation = TranslationOperation.Cancel
        End If
    End Sub

    'restore the previous content of the url text box
    Private Sub RestoreUrlText()
        cbxUrl.Text = _lastKnownUrl
    End Sub

#End Region


#Region "Web Browser Navigation"


    'a little helper function to do to work of blockingNavigation for different event calls
    Private Sub SetControlsEnabled(ByVal status As Boolean)
        ' One flag toggles the language pickers, the navigation and address controls, and the menu
        ' and toolbar items for activation, adding files or folders, quick start and upgrade
        ' checks. The translate controls are not part of the list.
        cbxFromLanguage.Enabled = status
        cbxToLanguage.Enabled = status
        btnback.Enabled = status
        btnforward.Enabled = status
        btnHistory.Enabled = status
        cbxUrl.Enabled = status
        btnGo.Enabled = status
        mnuEnterSerialNumber.Enabled = status
        tbarActivate.Enabled = status
        mnuDeactivateST.Enabled = status
        mnuQuickStart.Enabled = status
        mnuAddFilesToTranslate.Enabled = status
        mnuAddFolderToTranslate.Enabled = status
        tbarFileToTranslate.Enabled = status
        tbarFolderToTranslate.Enabled = status
        mnuCheckUpgrade.Enabled = status
    End Sub
    'this function is helpful to navigate from different form for the retoration of the previous content on the web browser control
    Private Sub NavigateToUrl(ByVal url As String, ByVal text As String)
        ' Calls from other threads are moved to the UI thread before touching the browser.
        If InvokeRequired Then
            Invoke(New NavigateUrlHandler(AddressOf NavigateToUrl), New Object() {url, text})
        Else
            'change the value of which allows to navigate in the previous pages to true
            translateUrl = False
            ' The translate controls are disabled around Navigate and turned back on right after
            ' it, because Navigate returns before the page loads.
            btnUrlTranslate.Enabled = False
            mnuTranslate.Enabled = False
            tbarTranslate.Enabled = False
            webBrowser.Navigate(url)
            cbxUrl.Text = text
            btnUrlTranslate.Enabled = True
            mnuTranslate.Enabled = True
            tbarTranslate.Enabled = True
            ' Back and forward reflect the browser history at this moment, which can change once
            ' the page finishes loading.
            btnback.Enabled = webBrowser.CanGoBack
            btnforward.Enabled = webBrowser.CanGoForward
        End If
    End Sub
#End Region


    Private Sub NavigateFromAddressBar()
        Try
            ClearUrlError()
            Dim urlToNavigate As String = cbxUrl.Text.Trim
            'proper url transformation
            If Not urlToNavigate.StartsWith("http://") And Not urlToNavigate.StartsWith("https://") Then
                urlToNavigate = "http://" & urlToNavigate
            End If
            If Not IsValidUrl(urlToNavigate) Then
                ShowUrlError(UrlTranslationErrors.InvalidUrl)
                Return
            End If
            cbxUrl.Text = urlToNavigate
            translateUrl = False
            webBrowser.Navigate(urlToNavigate)
            ' The address is added to history only after Navigate returns without throwing.
            AddUrlToHistory(urlToNavigate.Trim)
        Catch ex As Exception
            ShowUrlError(UrlTranslationErrors.CannotLoadUrl)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a local file URL back to the web address recorded in _cachedFiles, or returns
    ''' String.Empty when nothing matches.
    ''' </summary>
    Private Function GetCachedFileUrl(ByVal url As String) As String
        If url.StartsWith("file:///") Then
            url = url.Remove(0, 8)
        End If
        url = url.Replace("%20", " ").Replace("/", "\")
        Dim indexOfEndInstanceAnchor As Integer = url.IndexOf("#")
        If indexOfEndInstanceAnchor > -1 Then
            url = url.Substring(0, indexOfEndInstanceAnchor)
        End If
        Dim implicitPagePath As String = Path.Combine(GetDataStorePath(), "ImplicitPages")
        ' Only the file name is kept, placed under the ImplicitPages store folder and compared
        ' case-sensitively with each entry. The first match wins.
        For index As Integer = 0 To _cachedFiles.Count - 1
            Dim currentItem As FileUrlMapping = _cachedFiles(index)
            If currentItem.GetFileName() = Path.Combine(implicitPagePath, Path.GetFileName(url)) Then
                Return currentItem.URL
            End If
        Next
        Return String.Empty
    End Function

    Private Sub DisableBrowserScriptErrors()

        ' Late-bound call on the browser's ActiveX object: ExecWB sends the zoom command with
        ' argument 2 and does not prompt the user.
        Dim activeX As Object = webBrowser.ActiveXInstance
        activeX.ExecWB(BrowserExecFlags.Zoom, BrowserExecOption.DontPromptUser, 2, IntPtr.Zero)

    End Sub

    'to get which url option should be enabled when write something
    Private Sub UpdateUrlButtonsEnabled()
        ' With an empty address the URL translate button is disabled. The toolbar translate button
        ' is disabled only while tab index 1 is selected, and enabled otherwise.
        If String.IsNullOrEmpty(cbxUrl.Text.Trim()) Then
            btnUrlTranslate.Enabled = False
            If tbctrlSiteTranslator.SelectedIndex = 1 Then
                tbarTranslate.Enabled = False
            Else
                tbarTranslate.Enabled = True
            End If
        Else
            btnUrlTranslate.Enabled = True
            tbarTranslate.Enabled = True
        End If
    End Sub
    'function to start url translation on page load
    Private Sub StartUrlWorker(ByVal input As String)
        ' Nothing or an empty string starts no worker.
        If String.IsNullOrEmpty(input) Then
            Exit Sub
        End If
        ' Each call replaces the stored page-load worker with a new one; TranslateUrlButtonClick
        ' cancels it through GetPageLoadWorker while it is busy.
        SetPageLoadWorker(New BackgroundWorker())
        GetPageLoadWorker().WorkerSupportsCancellation = True
        GetPageLoadWorker().RunWorkerAsync(input)
    End Sub
End Class
