' Handles the form's embedded browser and the events raised by the document translator, the
' history menu and two background workers. Browser navigation, status-text and document-completed
' events keep the address box, the progress bar and the Go, Refresh, Back and Forward buttons in
' step with the page shown. Addresses of locally cached translated files are mapped back to their
' source URL through GetCachedFileUrl. A navigation can be cancelled and turned into a URL
' translation when translateUrl is set, which a click in the page does. File and folder
' translation is prepared on a background worker, which fills the list view, and its completion
' starts the translation only if the preparing status text is still shown.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports StringResources
Imports AppResources
Imports TranslationData
Imports TranslationListItems

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Cleared on every completed document and read in OnBrowserNavigating, where, together with
    ''' _isFirstRun, it lets a navigation to a local cached file be treated as a translated page.
    ''' </summary>
    Private _translationNavigation As Boolean

    ''' <summary>
    ''' Row in lvwConversion that SetLanguageItemName updates; -1 means there is no row to update.
    ''' </summary>
    Private _currentItemIndex As Integer

    ''' <summary>
    ''' While no translation is running, mirrors the browser's status text into the form's status
    ''' bar, and only while the second tab is selected. When the text points at a cached file, the
    ''' cached part is replaced by its source URL and the tail from the marker onward is kept.
    ''' </summary>
    Private Sub OnBrowserStatusChanged(ByVal sender As Object, ByVal e As EventArgs) Handles webBrowser.StatusTextChanged
        If _currentOperation <> TranslationOperation.Translate Then
            Dim urlInStatusText = webBrowser.StatusText
            Dim startIndex As Integer = urlInStatusText.IndexOf(StringLookup.GetString(10790))
            If urlInStatusText.Contains(StringLookup.GetString(45648)) And
               startIndex > -1 Then
                Dim url As String = GetCachedFileUrl(urlInStatusText)
                If Not String.IsNullOrEmpty(url) Then
                    If tbctrlSiteTranslator.SelectedIndex = 1 Then
                        SetStatusText(String.Concat(url, urlInStatusText.Substring(startIndex)))
                    End If
                End If
            Else
                If tbctrlSiteTranslator.SelectedIndex = 1 Then
                    SetStatusText(webBrowser.StatusText)
                End If
            End If
        End If
    End Sub

    Private Sub OnBrowserProgressChanged(ByVal sender As Object, ByVal e As WebBrowserProgressChangedEventArgs) Handles webBrowser.ProgressChanged
        ' Make sure that the value does not stray outside the valid range. 
        If e.MaximumProgress > 0 Then
            ' Progress is scaled to a percentage, e.g. 50 of 200 becomes 25. A value above the
            ' bar's Maximum or below 0 (the -1 sent when the download completes) would throw, so
            ' it is skipped. The MaximumProgress > 0 check keeps the division from yielding
            ' infinity, which CInt cannot convert.
            If e.CurrentProgress >= 0 AndAlso CInt((e.CurrentProgress * 100) / e.MaximumProgress) <= pbarFileProgress.Maximum Then
                pbarFileProgress.Value = CInt((e.CurrentProgress * 100) / e.MaximumProgress)
            End If
        End If
        ' Once the bar is full, the load is treated as finished: the bar is reset and hidden so
        ' the next download starts from zero.
        If pbarFileProgress.Value = pbarFileProgress.Maximum Then
            pbarFileProgress.Value = 0
            SetProgressVisibility(Progress.ProgressStage.CancelWork, ProgressBarStyle.Continuous, False)
        End If
    End Sub

    ''' <summary>
    ''' Resets a bar left full by a previous load, so the next progress events start from zero.
    ''' </summary>
    Private Sub OnBrowserNavigated(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs) Handles webBrowser.Navigated
        If pbarFileProgress.Maximum = pbarFileProgress.Value Then
            pbarFileProgress.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs after each page load and keeps the address box and _lastKnownUrl on the page's real
    ''' address.
    ''' </summary>
    Private Sub OnDocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles webBrowser.DocumentCompleted
        ' Without a document nothing can be inspected or injected, so only the event's URL is
        ' recorded.
        If webBrowser.Document Is Nothing Then
            WriteLog(StringLookup.GetString(47332))
            cbxUrl.Text = e.Url.ToString
            _lastKnownUrl = cbxUrl.Text
            Exit Sub
        End If
        btnGo.Visible = False
        btnRefresh.Visible = True
        SetProgressVisibility(Progress.ProgressStage.CancelWork, ProgressBarStyle.Continuous, False)
        ' Cached translated files are shown by their source URL; addresses with the excluded
        ' prefix leave the address box unchanged; any other address is shown as is.
        If webBrowser.Document.Url.ToString.Contains(StringLookup.GetString(45648)) Then
            Dim url As String = GetCachedFileUrl(webBrowser.Document.Url.ToString)
            If Not String.IsNullOrEmpty(url) Then
                cbxUrl.Text = url
                _lastKnownUrl = cbxUrl.Text
            End If
        ElseIf Not webBrowser.Document.Url.ToString.StartsWith(StringLookup.GetString(47470)) Then
            cbxUrl.Text = webBrowser.Document.Url.ToString()
            _lastKnownUrl = cbxUrl.Text
        End If

        ' Assigning doc rewires the Click handler (OnHtmlElementClicked) to the newly loaded
        ' document.
        doc = DirectCast(sender, WebBrowser).Document
        ' Back and Forward stay as they are while a translation is running.
        If _currentOperation <> TranslationOperation.Translate Then
            btnback.Enabled = webBrowser.CanGoBack
            btnforward.Enabled = webBrowser.CanGoForward
        End If
        _isFirstRun = False
        _translationNavigation = False
        ' A Static local keeps its value across calls, so script errors are disabled on the first
        ' completed document only.
        Static _initializationPending As Boolean = True
        If _initializationPending Then
            _initializationPending = False
            DisableBrowserScriptErrors()
        End If
        ' Injects a script element, built from looked-up tag names and text, into the first
        ' matching element of each loaded page.
        Dim head As HtmlElement = webBrowser.Document.GetElementsByTagName(StringLookup.GetString(11622))(0)
        Dim scriptEl As HtmlElement = webBrowser.Document.CreateElement(StringLookup.GetString(47486))
        Dim element As mshtml.IHTMLScriptElement = DirectCast(scriptEl.DomElement, mshtml.IHTMLScriptElement)
        element.text = StringLookup.GetString(47502)
        head.AppendChild(scriptEl)
    End Sub

    ''' <summary>
    ''' Decides whether a navigation goes ahead, is cancelled, or is turned into a translation of
    ''' the target address.
    ''' </summary>
    Private Sub OnBrowserNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
        ClearUrlError()
        Dim urlInput As New Globals.TranslationInputForUrl
        urlInput.SourceLanguageInfo = _translationInput.FromLanguageInfo
        urlInput.TargetLanguageInfo = _translationInput.ToLanguageInfo
        ' A URL containing a character that is invalid in a path cannot be handed to the Path
        ' methods below, so the navigation proceeds untouched.
        Dim invalids As Char() = System.IO.Path.GetInvalidPathChars
        For i As Integer = 0 To invalids.Length - 1
            If e.Url.ToString.Contains(invalids(i)) Then
                Return
            End If
        Next
        ' Navigations whose extension matches a looked-up list are cancelled outright. The
        ' comparison is ordinal and case-sensitive, so an extension differing only in case is not
        ' matched.
        If System.IO.Path.HasExtension(e.Url.ToString) Then
            Dim fileExtension = System.IO.Path.GetExtension(e.Url.ToString)
            If fileExtension <> String.Empty Then
                If String.Compare(fileExtension, StringLookup.GetString(47566)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47578)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47592)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47604)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47618)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47630)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47618)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47642)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47654)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47666)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47678)) = 0 Or
                    String.Compare(fileExtension, StringLookup.GetString(47692)) = 0 Then

                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        ' URLs with either of two endings, with the excluded start, or equal to one fixed address
        ' skip all the handling below.
        If Not e.Url.ToString.EndsWith(StringLookup.GetString(47704), StringComparison.CurrentCultureIgnoreCase) AndAlso
                Not e.Url.ToString.EndsWith(StringLookup.GetString(47716), StringComparison.CurrentCultureIgnoreCase) AndAlso
                Not e.Url.ToString.StartsWith(StringLookup.GetString(10850)) AndAlso
                Not e.Url.ToString.Equals(StringLookup.GetString(42578)) Then
            ' Navigation to this prefix is blocked, which matches OnDocumentCompleted never
            ' showing such an address.
            If e.Url.ToString.StartsWith(StringLookup.GetString(47470)) Then
                e.Cancel = True
            ElseIf Not e.Url.ToString.StartsWith(StringLookup.GetString(47728)) Then
                cbxUrl.Text = e.Url.ToString
                urlInput.Url = cbxUrl.Text
            ElseIf _translationNavigation Or _isFirstRun Then
                ' The local path is recovered by dropping the first eight characters, cutting at
                ' the marker if present and replacing one separator with another. Only when no
                ' such file exists is the cached-file mapping consulted, and a hit marks the
                ' navigation for translation.
                Dim endIndex As Integer = e.Url.ToString.IndexOf(StringLookup.GetString(10790))
                Dim urlInProcess As String
                If endIndex > -1 Then
                    urlInProcess = e.Url.ToString.Remove(endIndex).Remove(0, 8).Replace(StringLookup.GetString(10796), StringLookup.GetString(3856))
                Else
                    urlInProcess = e.Url.ToString.Remove(0, 8).Replace(StringLookup.GetString(10796), StringLookup.GetString(3856))
                End If
                If Not File.Exists(urlInProcess) Then
                    Dim url As String = GetCachedFileUrl(e.Url.ToString)
                    If Not String.IsNullOrEmpty(url) Then
                        cbxUrl.Text = url
                        urlInput.Url = cbxUrl.Text
                        translateUrl = True
                    End If
                End If
            End If
            ' translateUrl is set here or by a click in the page. An address with the looked-up
            ' ending shows the unsupported error; otherwise, while no translation runs, the
            ' navigation is cancelled and the translation started instead.
            If translateUrl Then
                If urlInput.Url IsNot Nothing AndAlso urlInput.Url.EndsWith(StringLookup.GetString(45636), StringComparison.InvariantCultureIgnoreCase) Then
                    ShowUrlError(UrlTranslationErrors.PdfTranslationNotSupported)
                ElseIf Not IsNothing(urlInput.Url) Then
                    If _currentOperation <> TranslationOperation.Translate Then
                        e.Cancel = True
                        TranslateUrlButtonClick(urlInput)
                    End If
                End If
            Else
                ' A plain user navigation, outside a translation, the first run or a translation
                ' navigation, hands the address box text to the URL worker, unless it has the
                ' ending that the translate branch rejects.
                If _currentOperation <> TranslationOperation.Translate AndAlso
                        Not _translationNavigation AndAlso
                        Not _isFirstRun AndAlso
                        Not cbxUrl.Text.Trim().EndsWith(StringLookup.GetString(45636), StringComparison.InvariantCultureIgnoreCase) Then
                    StartUrlWorker(cbxUrl.Text)
                End If
            End If
        End If
    End Sub

    Private Sub OnCancelRequested(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles webBrowser.NewWindow
    End Sub

    ''' <summary>
    ''' Pop-up windows are blocked unless the status text, which shows the link under the pointer,
    ''' is exactly the pricing-page link.
    ''' </summary>
    Private Sub OnNewWindow2(sender As Object, e As ExtendedWebBrowser.NewWindow2EventArgs) Handles webBrowser.NewWindow2
        If (String.Compare(webBrowser.StatusText, HelpMenu.GetPricingPageLink()) = 0) Then
            Return
        End If
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The pop-up is always cancelled, but when the flags carry both bit 2 and bit 4 the URL opens
    ''' in this browser instead. For example, 6 navigates, while 2 or 4 alone does not.
    ''' </summary>
    Private Sub OnNewWindow3(ByVal sender As Object, ByVal e As ExtendedWebBrowser.NewWindow3EventArgs) Handles webBrowser.NewWindow3
        If (String.Compare(webBrowser.StatusText, HelpMenu.GetPricingPageLink()) = 0) Then
            Return
        End If
        e.Cancel = True
        If (CInt(e.UserContext) And 2) = 2 AndAlso (CInt(e.UserContext) And 4) = 4 Then
            ' Navigate to the requested Url.
            webBrowser.Navigate(e.Url)
        End If
    End Sub

    ''' <summary>
    ''' While translating, returning False swallows clicks in the page. Otherwise the click marks
    ''' the following navigation as one to translate.
    ''' </summary>
    Private Sub OnHtmlElementClicked(ByVal sender As Object, e As HtmlElementEventArgs) Handles doc.Click
        If _currentOperation = TranslationOperation.Translate Then
            e.ReturnValue = False
        Else
            translateUrl = True
        End If
    End Sub

    ''' <summary>
    ''' The ByRef result is handed back to the raiser of the event, which reads it once the handler
    ''' returns.
    ''' </summary>
    Private Sub CheckLanguagePair(ByVal fromLanguage As Languages.LanguageInfo, ByVal toLanguage As Languages.LanguageInfo, ByVal text As String, ByRef isValid As Boolean) Handles DocumentTranslator.TranslationCompleted
        isValid = ValidateLanguagePair(fromLanguage, toLanguage, text)
    End Sub

    Private Sub SelectDetectedLanguage(ByVal languageName As String) Handles DocumentTranslator.FileSaved
        SelectLanguageByName(languageName)
    End Sub

    ''' <summary>
    ''' The choice made in the dialog returns to the translator through the ByRef action.
    ''' </summary>
    Private Sub AskExistingFileAction(ByVal filePath As String, ByRef action As TranslationModels.ExistingFileAction, ByVal kind As TranslationType) Handles DocumentTranslator.StatusChanged
        action = ShowFileTranslationDialog(filePath, kind)
    End Sub

    Private Sub ShowMarqueeProgress(ByVal stage As Progress.ProgressStage) Handles DocumentTranslator.ErrorRaised
        SetProgressVisibility(stage, ProgressBarStyle.Marquee, True)
    End Sub

    ''' <summary>
    ''' Fills the ByRef value with the progress maximum for the given stage.
    ''' </summary>
    Private Sub ReadProgressMaximum(ByRef value As Integer, ByVal stage As Progress.ProgressStage) Handles DocumentTranslator.WordsCounted
        GetProgressMaximum(value, stage)
    End Sub

    Private Sub SelectListItem(ByVal index As Integer) Handles DocumentTranslator.FileTranslated
        SelectItem(index)
    End Sub

    ''' <summary>
    ''' Records which local file holds the translation of a URL and for which language pair.
    ''' Contains relies on FileUrlMapping's equality to skip an entry already held.
    ''' </summary>
    Private Sub AddUrlEntry(ByVal fileName As String, ByVal url As String, ByVal sourceLanguageId As Integer, ByVal targetLanguageId As Integer) Handles DocumentTranslator.MappingSaved
        Dim entry As New FileUrlMapping
        entry.SetFileName(fileName)
        entry.URL = url
        entry.SetSourceLanguageId(sourceLanguageId)
        entry.SetTargetLanguageId(targetLanguageId)
        If Not _cachedFiles.Contains(entry) Then
            _cachedFiles.Add(entry)
        End If
    End Sub

    Private Sub UpdateItemStatus(ByVal index As Integer, ByVal status As TranslationStatus, ByVal fileStatus As Globals.Status) Handles DocumentTranslator.FileStarted
        UpdateItemStatus2(index, status, fileStatus)
    End Sub

    Private Sub SetLanguageItemName(ByVal languageName As String) Handles DocumentTranslator.WorkCancelled
        ' The event may be raised off the UI thread, so the call is marshalled onto it before the
        ' list view is touched.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf SetLanguageItemName), New Object() {languageName})
            Return
        End If
        ' URL translations have no list row, and -1 means no current row. The name is title-cased
        ' with a looked-up culture before it is shown and stored on the row.
        If _translationType <> TranslationType.Url AndAlso _currentItemIndex <> -1 Then
            lvwConversion.Items(_currentItemIndex).SubItems(MainListViewColumns.ColSourceLanguage).Text = New CultureInfo(StringLookup.GetString(3546), False).TextInfo.ToTitleCase(languageName)
            DirectCast(lvwConversion.Items(_currentItemIndex), TranslationListViewItem).SetSourceLanguage(Languages.Language.GetLanguageInfoFromName(languageName))
        End If
    End Sub

    Private Sub DisableHistoryButton()
        btnHistory.Enabled = False
    End Sub

    Private Sub ApplyLocalization()
        ChangeLanguage(GetLanguageCultureInfo(objGeneralSettings.CurrentLocalizationLanguage))
    End Sub

    ''' <summary>
    ''' Restores the history entry's URL and both language selections in the UI before starting the
    ''' translation with the same values.
    ''' </summary>
    Private Sub StartUrlTranslation(ByVal fromLanguageId As Integer, ByVal toLanguageId As Integer, ByVal url As String) Handles HistoryMenu.TranslateUrl
        Dim urlInput As New Globals.TranslationInputForUrl
        urlInput.SourceLanguageInfo = FindLanguageById(fromLanguageId)
        urlInput.TargetLanguageInfo = FindLanguageById(toLanguageId)
        urlInput.Url = url
        cbxUrl.Text = url
        SelectFromLanguageById(fromLanguageId)
        SelectToLanguageById(toLanguageId)
        TranslateUrlButtonClick(urlInput)
    End Sub

    ''' <summary>
    ''' Shared by two workers. Copying the form's UI culture keeps messages built on this thread in
    ''' the chosen interface language.
    ''' </summary>
    Private Sub OnPrepareFilesDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles AddFilesToKnowledgebaseBackgroundWorker.DoWork, RefreshProfileBackGroundWorker.DoWork
        Thread.CurrentThread.CurrentUICulture = _currentCultureInfo
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Try
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            ' A folder source is scanned recursively into an output folder named after it; a
            ' single file becomes one pending item whose output keeps its file name.
            Dim outputPath As String = ResolveOutputPath(activeProfile.SourcePath)
            Dim sourceInfo As New FileInfo(activeProfile.SourcePath)
            Dim files As New List(Of FileToTranslate)
            ' This status text later tells the completion handler whether preparation succeeded.
            SetStatusText(Strings2.Message11())
            If (sourceInfo.Attributes And FileAttributes.Directory) = FileAttributes.Directory Then
                files.Clear()
                CollectFilesRecursively(activeProfile.SourcePath, Path.Combine(outputPath, sourceInfo.Name), files)
                _translationType = TranslationType.FilesAndFolder
            Else
                If IsNothing(files) Then
                    files = New List(Of FileToTranslate)
                Else
                    files.Clear()
                End If
                Dim translatedFileName As String = Path.Combine(outputPath, sourceInfo.Name)
                Dim fileItem As New FileToTranslate
                fileItem.OriginalFileName = activeProfile.SourcePath
                fileItem.TranslatedFileName = translatedFileName
                fileItem.Status = TranslationStatus.Pending
                files.Add(fileItem)
                _translationType = TranslationType.FilesAndFolder
            End If
            ' The ItemChecked handler is detached while rows are added, so adding rows does not
            ' run it, and attached again afterwards.
            RemoveHandler lvwConversion.ItemChecked, AddressOf OnItemChecked
            AddFilesToList(files)
            AddHandler lvwConversion.ItemChecked, AddressOf OnItemChecked
        Catch ex As UnauthorizedAccessException
            ' The error replaces the preparing text, so the completion starts no translation.
            SetStatusText(ex.Message)
        Catch ex As IOException
            SetStatusText(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the knowledge-base worker's completion starts a translation; the refresh worker's does
    ''' not.
    ''' </summary>
    Private Sub OnPrepareFilesCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles AddFilesToKnowledgebaseBackgroundWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            Globals.ShowErrorReport("MainForm", e.Error)
            SetStatusText(String.Empty)
            Return
        End If
        ' The case-insensitive match holds only while the preparing text is still shown, so a
        ' failure whose message replaced it starts nothing.
        If String.Compare(lblStatus.Text, Strings2.Message11(), True) = 0 Then
            HandleTranslateClick(True)
        End If
    End Sub

End Class
