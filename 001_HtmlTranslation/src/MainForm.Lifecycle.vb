' Starts up and shuts down the main translation window, reports translation failures and selects
' languages in it. The constructor allows only one running instance through a named mutex. It then
' loads settings, culture, licensing and the database before it builds the file list images,
' profiles and tooltips. It ends the process early if the mutex is already held or the licensor
' reports it can close. A background worker checks for updates and hands its result back to the UI
' thread, and translation errors from any thread are passed to the UI thread in the same way
' before they become a message box or a URL error. ConfirmExit saves the profile and
' recent-profile history, writes the MRU list and then terminates the process.
Imports System.Net
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel
Imports System.IO
Imports System.Data.Common
Imports System.Web.Services.Protocols
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of the recent-profile history taken at startup; ConfirmExit compares it with a
    ''' freshly built table and writes only when the two differ.
    ''' </summary>
    Dim _historyProfile As DataTable
    ''' <summary>
    ''' Created signalled, so any WaitOne on it returns at once until something calls Reset.
    ''' </summary>
    Dim _pauseEvent As New ManualResetEvent(True)
    Friend WithEvents NavigationToolTip As New ToolTip()
    Friend WithEvents ProgressToolTip As New ToolTip()
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on CheckForUpdate and OnUpdateCheckCompleted
    ''' attach to whatever worker StartUpdateCheck assigns here.
    ''' </summary>
    Friend WithEvents _bgChecker As BackgroundWorker
    Friend WithEvents TranslationBgWorker As BackgroundWorker
    ''' <summary>
    ''' -1 matches the ComboBox convention for no selection, meaning no earlier source-language
    ''' index has been recorded yet.
    ''' </summary>
    Dim previousFromLanguageSelectionIndex As Integer = -1

    Public Sub New()
        MyBase.New()

        ' WaitOne(0) does not block: it returns False at once when another process already owns
        ' the named mutex, and this instance then shuts down before any window is built.
        _singleInstanceMutex = New Mutex(False, StringResources.StringLookup.GetString(304))
        If Not _singleInstanceMutex.WaitOne(0, False) Then
            ' close the mutex and dispose
            _singleInstanceMutex.Close()
            _singleInstanceMutex = Nothing
            ' quit application
            End
        End If

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Lets a Windows logoff or shutdown close the form without going through the normal exit
        ' prompts.
        AddHandler SystemEvents.SessionEnding, AddressOf Me.Window_SessionEnding

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Me.HandleUnhandledException

        'for windows form exceptions
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Me.HandleThreadException

        ' Copies shared settings from the common application data folder into the per-user data
        ' store, passing the major version of the running assembly.
        Globals.CopyApplicationSettings(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringResources.StringLookup.GetString(43360)), Globals.GetDataStorePath(False), CShort(My.Application.Info.Version.Major), 5)

        'If application date store path does not exist, then create one
        If Directory.Exists(Globals.GetDataStorePath()) = False Then
            ' CreateDirectory also creates any missing parent folders, so the settings and
            ' database code that follow can write here.
            Directory.CreateDirectory(Globals.GetDataStorePath())
        End If

        ' ReadFromXml returns the settings object, and that result replaces the one in Globals.
        Globals.objGeneralSettings = Globals.objGeneralSettings.ReadFromXml()
        If Globals.objGeneralSettings.DestinationFolder = Nothing Then
            ' A missing destination folder falls back to the default destination, so later code
            ' can rely on it being set.
            Globals.objGeneralSettings.DestinationFolder = Globals.RetrieveDefaultDestination()
        End If
        If Globals.PendingFlag = True Then
            ' A pending language change is applied now and written back to XML at once, so it
            ' becomes the stored language from this start on.
            Globals.objGeneralSettings.CurrentLocalizationLanguage = ParseLanguage(Globals.PendingMessage)
            Globals.objGeneralSettings.WriteToXml()
        End If
        Icon = AppText.ImageResources.ApplicationIcon()

        ' The culture is built from the stored localization language before ApplyCurrentCulture,
        ' so the UI text that follows loads in that language.
        Globals._currentCultureInfo = New System.Globalization.CultureInfo(Globals.GetLanguageCultureInfo(Globals.objGeneralSettings.CurrentLocalizationLanguage))
        ApplyCurrentCulture()

        ApplyLanguageCulture(Globals.objGeneralSettings.CurrentLocalizationLanguage)
        LetsLicenseDotNet()
        CreateOrUpdateDB()

        ' The four images are added in a fixed order, so their indexes 0 to 3 are the image
        ' indexes the conversion list view uses for file status.
        _fileIconList = New System.Windows.Forms.ImageList
        _fileIconList.ColorDepth = ColorDepth.Depth32Bit
        _fileIconList.ImageSize = New Size(16, 16)
        _fileIconList.Images.Add(AppText.ImageResources.FileStatusImage1())
        _fileIconList.Images.Add(AppText.ImageResources.FileStatusImage2())
        _fileIconList.Images.Add(AppText.ImageResources.FileStatusImage3())
        _fileIconList.Images.Add(AppText.ImageResources.FileStatusImage4())
        Me.lvwConversion.SmallImageList = _fileIconList
        ' Runs before the registration state is read for the title and the update check, and may
        ' end the process.
        CheckLicense()
        Globals.InitializeDSAppReg()
        ' Command-line translation runs without the title change and without the background update
        ' check.
        If Globals.commandLineTranslation = False Then
            UpdateTitleForRegistration()
            StartUpdateCheck()
        End If
        ' The active and saved profiles start as separate empty objects, so they can later be
        ' compared to decide whether the Save Profile menu applies.
        Globals.activeProfile = New Profile_Old()
        _savedProfile = New Profile_Old()
        _cachedFiles = New List(Of TranslationData.FileUrlMapping)
        _currentOperation = TranslationOperation.None
        ' Must exist before LoadRecentProfiles so there is a baseline for the history comparison
        ' made on exit.
        _historyProfile = New DataTable(StringResources.StringLookup.GetString(4628))
        LoadRecentProfiles()
        NavigationToolTip.ShowAlways = True
        ProgressToolTip.ShowAlways = True
        NavigationToolTip.SetToolTip(btnback, AppResources.Strings2.Message15())
        NavigationToolTip.SetToolTip(btnforward, AppResources.Strings2.Message92())
        NavigationToolTip.SetToolTip(btnHistory, AppResources.Strings2.Message105())
        NavigationToolTip.SetToolTip(btnGo, AppResources.Strings2.Message104())
        NavigationToolTip.SetToolTip(btnRefresh, AppResources.Strings2.Message188())
        ProgressToolTip.SetToolTip(pbarOverAllProgress.Control, AppResources.Strings2.Message172())
        ' Each of the three status strips gets its own renderer instance.
        StatusStripForFileFolderName.Renderer = New UtilityClasses.ClippingToolStripRenderer
        StatusStripForShowingProgress.Renderer = New UtilityClasses.ClippingToolStripRenderer
        StatusStripForShowingStatus.Renderer = New UtilityClasses.ClippingToolStripRenderer
        ' The number format is copied from a fixed culture and then given an explicit decimal
        ' separator, so number formatting does not follow the user's regional settings.
        Globals.numberFormat = New CultureInfo(StringResources.StringLookup.GetString(3546)).NumberFormat
        Globals.numberFormat.NumberDecimalSeparator = StringResources.StringLookup.GetString(10504)

        SetMessageToStatusBar()
    End Sub

    ''' <summary>
    ''' Tries to open a connection with the configured provider and connection string and returns
    ''' True on any exception, after logging it. On success it returns False, and the Using block
    ''' closes and disposes the connection either way.
    ''' </summary>
    Private Shared Function IsDatabaseUnavailable() As Boolean
        Dim dbProviderFac As DbProviderFactory = DatabaseManager.DBProviderFactory

        Using connection As DbConnection = dbProviderFac.CreateConnection()

            connection.ConnectionString = DatabaseManager.ConnectionString

            Try
                connection.Open()
            Catch connectionError As Exception
                Globals.WriteLog(StringResources.StringLookup.GetString(43416) & connectionError.ToString())
                Return True
            End Try

            Return False
        End Using
    End Function

    Private Sub InitializeListSorting()
        ' Passes two sorter types to the sort manager for lvwConversion, both of them plain text
        ' sorts.
        Me._listSortManager = New UtilityClasses.ListViewSortManager(lvwConversion, New Type() {GetType(UtilityClasses.ListViewTextSort), GetType(UtilityClasses.ListViewTextSort)})
    End Sub

    Private Sub Window_SessionEnding(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        ' Sets the force-close flag before exiting, so form-closing code can tell that this is a
        ' session end and not a user close.
        _forceClose = True
        Application.Exit()
        ' prevents message box showing on close
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels at any prompt and resets _isClosing so the form stays
    ''' usable. When the user goes on, the profile is saved if wanted, the history and MRU list are
    ''' written, and the process then ends. _isClosing is set first so close-related handlers can
    ''' see that an exit is in progress.
    ''' </summary>
    Private Function ConfirmExit() As Boolean
        _isClosing = True
        If _currentOperation = TranslationOperation.Translate Then
            ' The default button is No, so pressing Enter keeps the translation running and
            ' cancels the exit.
            Dim result = DisplayMessage(AppResources.Strings2.Message242(), AppResources.Strings2.Message247(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If result = DialogResult.Yes Then
                ' CancelAsync only requests cancellation and does not wait, so shutdown goes on
                ' while the worker may still be running.
                TranslationBgWorker.CancelAsync()
            Else
                _isClosing = False
                Return False
            End If
        End If

        'MessageBox asking you save profile before closing.
        If Not Globals.activeProfile Is Nothing AndAlso Not String.IsNullOrEmpty(Globals.activeProfile.Name) AndAlso mnuSaveProfile.Enabled Then
            Dim saveAnswer As DialogResult = _
            DisplayMessage(String.Format(AppResources.Strings2.Message199(), StringResources.StringLookup.GetString(2244)), AppResources.Strings2.Message201(), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Select Case saveAnswer
                Case DialogResult.Yes
                    Try
                        SavedProfile()
                    Catch ex As Exception
                        ' If the save fails, the user may still exit; No, the default, keeps the
                        ' application open.
                        Dim result As DialogResult = DisplayMessage(String.Format(AppResources.Strings2.Message299(), StringResources.StringLookup.GetString(2244)), AppResources.Strings2.Message201(), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                        If result = DialogResult.No Then
                            _isClosing = False
                            Return False
                        End If
                    End Try

                    ' The clone is taken whenever the user chose Yes, including after a failed
                    ' save that the user accepted, so the profile no longer counts as changed.
                    _savedProfile = Globals.activeProfile.Clone()
                Case DialogResult.Cancel
                    _isClosing = False
                    Return False
            End Select
        End If
        ' The current recent-profile list is rebuilt and written only if it differs from the
        ' startup snapshot, which avoids a needless save.
        Dim SavedHistoryTable As DataTable = BuildRecentProfilesTable()

        If HistoryChanged(_historyProfile, SavedHistoryTable) Then
            SaveRecentProfiles(SavedHistoryTable)
        End If

        WriteMRUListToRegistry()

        ' The purchase reminder appears only for unregistered copies running interactively.
        If Globals.IsRegisteredVersion() = False AndAlso Globals.commandLineTranslation = False Then
            Dim appPRColorInfoClosing As DSHelpMenu.AppClosingPRColorInfo
            appPRColorInfoClosing.HeaderBackgroundColor = Color.FromArgb(51, 169, 171)
            appPRColorInfoClosing.ContentAreaBackgroundColor = Color.FromArgb(208, 237, 243)
            Globals.HelpMenu.ShowAppClosingPurchaseReminder(appPRColorInfoClosing)
        End If
        ' Application.Exit asks the open forms to close, and Environment.Exit then ends the
        ' process with code 0 straight away.
        Application.Exit()
        ' prevents message box showing on close
        Environment.Exit(0)
        Return True
    End Function

    ''' <summary>
    ''' Keeps the window title in step with the registration state. _appliedTitleSuffix holds the
    ''' text last written into the title, and Replace swaps it for the new text. For example, after
    ''' registering, a title holding the trial text becomes the plain title text, and that plain
    ''' text is stored as the new suffix.
    ''' </summary>
    Private Sub UpdateTitleForRegistration()
        If Globals.IsRegisteredVersion() Then
            If String.IsNullOrEmpty(Me.Text) Then
                Text = StringResources.StringLookup.GetString(0)
            Else
                Text = Text.Replace(_appliedTitleSuffix, StringResources.StringLookup.GetString(0))
            End If
            _appliedTitleSuffix = StringResources.StringLookup.GetString(0)

        Else
            If String.IsNullOrEmpty(Text) Then
                Text = StringResources.StringLookup.GetString(0) + AppText.ImageResources.TrialVersionTitle()
            Else
                Text = Text.Replace(_appliedTitleSuffix, StringResources.StringLookup.GetString(0) + AppText.ImageResources.TrialVersionTitle())
            End If
            _appliedTitleSuffix = StringResources.StringLookup.GetString(0) + AppText.ImageResources.TrialVersionTitle()

        End If
        WriteAllStartUpParagraph()

    End Sub

    ''' <summary>
    ''' Each call creates a new worker. Assigning it to the WithEvents field attaches the DoWork and
    ''' RunWorkerCompleted handlers to it.
    ''' </summary>
    Private Sub StartUpdateCheck()
        _bgChecker = New BackgroundWorker()
        _bgChecker.WorkerSupportsCancellation = True
        _bgChecker.RunWorkerAsync()
    End Sub

    Private Sub ShowUpdateAvailable()
        ' Called from the update worker thread. Invoke runs this method again on the UI thread and
        ' blocks until it finishes, because controls may only be changed on the thread that
        ' created them.
        If Me.InvokeRequired = True Then
            Me.Invoke(New UpdateNoticeInvoker(AddressOf ShowUpdateAvailable))
        Else
            Me.tbarUpdateAvailable.Visible = True
            _updateAvailable = True
        End If
    End Sub

    Private Sub CheckForUpdate(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _bgChecker.DoWork
        ' Worker threads do not inherit the form's UI culture, so it is set here for any resources
        ' loaded during the check.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' Cancellation is checked only once, before the update query starts, so a request made
        ' later does not stop a query that is already running.
        If worker.CancellationPending = True Then
            e.Cancel = True
            Return
        Else
            ' Only registered copies ask whether an update is available; unregistered copies
            ' finish the worker without doing anything.
            If Globals.IsRegisteredVersion() = True Then
                If Globals.HelpMenu.IsUpdateAvailable() = True Then
                    ShowUpdateAvailable()
                End If
            End If

        End If

    End Sub

    Private Sub OnUpdateCheckCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _bgChecker.RunWorkerCompleted
        ' An exception thrown in CheckForUpdate arrives here in e.Error, and in neither case does
        ' the handler show anything.
        If Not e.Error Is Nothing Then
            Return
        End If
    End Sub

    Private Sub CheckLicense()
        ' The licensor is created with an empty first argument and the current version as a
        ' string.
        Globals.LicenseManager = New STLicensor.Licensor(String.Empty, CStr(Globals.GetCurrentVersion()))
        ' When the licensor reports that the application can close, the process ends before the
        ' constructor finishes.
        If Globals.LicenseManager.CanClose() = True Then
            Application.Exit()
            ' prevents message box showing on close
            Environment.Exit(0)
        Else
            Activate()
            Me.Focus()
            ' The registration info is checked again only when the copy is registered and the
            ' registration dialog was loaded during licensing.
            If Globals.IsRegisteredVersion() AndAlso Globals.LicenseManager.RegistrationDlgLoaded() Then
                CheckAppRegInfo(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a translation exception to user feedback on the UI thread. URL translations get a
    ''' ShowUrlError code, and other translations get a message box. Unrecognised exceptions are
    ''' reported to the error service and then the error report is shown.
    ''' </summary>
    Private Sub HandleTranslationError(ByVal e As Exception)

        If InvokeRequired = True Then
            ' Invoke runs this method again on the UI thread with the same exception and blocks
            ' the calling thread until it completes.
            Invoke(New ExceptionHandler(AddressOf HandleTranslationError), e)
            Exit Sub
        End If
        ' The cancel flag and the log entry are set before the command-line check, so batch runs
        ' still stop and record the error while showing no UI.
        _cancelRequested = True
        Globals.WriteLog(StringResources.StringLookup.GetString(43472) & e.ToString() & StringResources.StringLookup.GetString(2244))
        If Globals.commandLineTranslation = True Then
            Return
        End If
        SetProgressVisibility(Progress.ProgressStage.BeginningTranslation, ProgressBarStyle.Continuous, False)
        Dim openErrorAlert As Boolean

        openErrorAlert = True
        ' While _waitForm2 exists, no alert is shown, but the URL text and status are still
        ' restored below.
        If Not IsNothing(_waitForm2) Then
            openErrorAlert = False
        End If
        If openErrorAlert = True Then
            ' The custom exception types are tested before the InvalidOperationException and
            ' ArgumentException branches, which match only on message text.
            If TypeOf e Is FileFormatNotSupported Then
                DisplayMessage(e.Message, AppResources.Strings2.Message76(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            ElseIf TypeOf e Is NoFilesToTranslate Then
                DisplayMessage(e.Message, AppResources.Strings2.Message62(), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ElseIf TypeOf e Is WebException Then
                Dim webError As WebException = CType(e, WebException)
                ' Response is Nothing when the request failed before any HTTP response arrived,
                ' and that case is treated below as no internet connection.
                Dim httpResponse As System.Net.HttpWebResponse = CType(webError.Response, System.Net.HttpWebResponse)
                Dim message As String = String.Empty
                Dim errorType As UrlTranslationErrors
                If Not httpResponse Is Nothing Then
                    ' Only 400, 500 and 403 get their own error types. Any other status, such as
                    ' 404, is reported as no internet connection.
                    Select Case httpResponse.StatusCode
                        Case HttpStatusCode.BadRequest
                            message = String.Format(AppResources.Strings2.Message88(), StringResources.StringLookup.GetString(2244))
                            errorType = MainForm.UrlTranslationErrors.CheckFirewall
                        Case HttpStatusCode.InternalServerError
                            message = AppResources.Strings2.Message270()
                            errorType = MainForm.UrlTranslationErrors.WebsiteNotResponding
                        Case HttpStatusCode.Forbidden
                            message = AppResources.Strings2.Message61()
                            errorType = MainForm.UrlTranslationErrors.ErrorsOnPage
                        Case Else
                            message = String.Format(AppResources.Strings2.Message35(), StringResources.StringLookup.GetString(2244))
                            errorType = MainForm.UrlTranslationErrors.InternetConnectionNotAvailable
                    End Select
                Else
                    message = String.Format(AppResources.Strings2.Message35(), StringResources.StringLookup.GetString(2244))
                    errorType = MainForm.UrlTranslationErrors.InternetConnectionNotAvailable
                End If

                ' The message text built above is used only for non-URL translations; URL
                ' translations show the error type instead.
                If (_translationType = TranslationType.Url) Then
                    ShowUrlError(errorType)
                Else
                    DisplayMessage(message, AppResources.Strings2.Message34(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If

            ElseIf TypeOf e Is SoapException Then

                If _translationType = TranslationType.Url Then
                    ShowUrlError(MainForm.UrlTranslationErrors.TranslationServerBusy)
                Else
                    DisplayMessage(AppResources.Strings2.Message70(), AppResources.Strings2.Message292(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If

            ElseIf TypeOf e Is LanguageNotSupported Then

                If _translationType = TranslationType.Url Then
                    ShowUrlError(UrlTranslationErrors.TranslationAbortedLanguageNotSupported)
                Else
                    If Globals.commandLineTranslation = False Then
                        DisplayMessage(AppResources.Strings2.Message96(), AppResources.Strings2.Message265(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                End If
            ElseIf TypeOf e Is LanguageUnkown Then

                If _translationType = TranslationType.Url Then
                    ShowUrlError(UrlTranslationErrors.TranslationAbortedLanguageNotIdentified)
                Else
                    DisplayMessage(AppResources.Strings2.Message122(), AppResources.Strings2.Message125(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            ElseIf TypeOf e Is InvalidOperationException AndAlso e.Message.Contains(StringResources.StringLookup.GetString(7674)) Then

                If _translationType = TranslationType.Url Then
                    ShowUrlError(UrlTranslationErrors.FileNotReadable)
                Else
                    DisplayMessage(AppResources.Strings2.Message75(), AppResources.Strings2.Message265(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            ElseIf TypeOf e Is ArgumentException AndAlso e.Message.Contains(StringResources.StringLookup.GetString(7742)) Then

                If _translationType = TranslationType.Url Then
                    ShowUrlError(UrlTranslationErrors.UnSupportedEncoding)
                Else
                    DisplayMessage(AppResources.Strings2.Message305(), AppResources.Strings2.Message265(), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' Errors not matched above are sent to the web error service with the inner
                ' exception text when there is one. A failure to send is logged and ignored so the
                ' error report still appears.
                Try
                    Dim errorService = WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
                    If Not e.InnerException Is Nothing Then
                        errorService.InsertError(e.Message, e.InnerException.ToString())
                    Else
                        errorService.InsertError(e.Message, String.Empty)
                    End If
                Catch ex As Exception
                    Globals.WriteLog(StringResources.StringLookup.GetString(43518) & ex.ToString())
                End Try
                Globals.ShowErrorReport("MainForm", e)
            End If
        End If
        ' Runs whether or not an alert was shown, so a failed URL translation always puts back the
        ' URL text and clears the status.
        If _translationType = TranslationType.Url Then
            RestoreUrlText()
            SetStatusText(String.Empty)
        End If
    End Sub

    Private Sub CancelTranslation()
        ' The worker is Nothing if no translation has been started; the cancel flag is set either
        ' way.
        If Not IsNothing(TranslationBgWorker) Then
            TranslationBgWorker.CancelAsync()
        End If
        _cancelRequested = True
    End Sub

    ''' <summary>
    ''' Selects the source language whose Name matches, ignoring case, and switches to the UI thread
    ''' first if needed. Every item is cast to LanguageInfo, so the list must hold only LanguageInfo
    ''' objects.
    ''' </summary>
    Private Sub SelectFromLanguage(ByVal LanguageToSelect As String)
        If Me.InvokeRequired = True Then
            Dim selectOnUiThread As FromLanguageHandler = AddressOf SelectFromLanguage
            Invoke(selectOnUiThread, New Object() {LanguageToSelect})
            Exit Sub
        End If
        Dim FromLanguageInfo As Languages.LanguageInfo
        Dim i As Integer
        ' BeginUpdate and EndUpdate stop the combo box from redrawing while the index changes.
        cbxFromLanguage.BeginUpdate()
        For i = 0 To cbxFromLanguage.Items.Count - 1 Step 1

            FromLanguageInfo = CType(cbxFromLanguage.Items(i), Languages.LanguageInfo)

            If String.Compare(FromLanguageInfo.Name, LanguageToSelect, True) = 0 Then

                cbxFromLanguage.SelectedIndex = i
                Exit For

            End If

        Next

        ' After a For loop finishes without Exit For, i is one past the last index. For example,
        ' with 3 items and no match, i is 3 and the first entry is selected. An empty list leaves
        ' i at 0, so nothing is selected.
        If i = cbxFromLanguage.Items.Count AndAlso i <> 0 Then

            cbxFromLanguage.SelectedIndex = 0

        End If

        cbxFromLanguage.EndUpdate()

    End Sub

    ''' <summary>
    ''' Does the same as SelectFromLanguage for the target-language combo box, including the
    ''' fallback to the first entry when no name matches.
    ''' </summary>
    Private Sub SelectToLanguage(ByVal LanguageToSelect As String)

        If Me.InvokeRequired = True Then

            Dim selectOnUiThread As SetToLanguageHandler = AddressOf SelectToLanguage

            Invoke(selectOnUiThread, New Object() {LanguageToSelect})

            Exit Sub

        End If

        Dim ToLanguageInfo As Languages.LanguageInfo

        Dim i As Integer

        cbxToLanguage.BeginUpdate()

        For i = 0 To cbxToLanguage.Items.Count - 1 Step 1

            ToLanguageInfo = CType(cbxToLanguage.Items(i), Languages.LanguageInfo)

            If String.Compare(ToLanguageInfo.Name, LanguageToSelect, True) = 0 Then

                cbxToLanguage.SelectedIndex = i

                Exit For

            End If

        Next

        If i = cbxToLanguage.Items.Count AndAlso i <> 0 Then

            cbxToLanguage.SelectedIndex = 0

        End If

        cbxToLanguage.EndUpdate()

    End Sub

    ''' <summary>
    ''' Matches on Id, not Name. There is no InvokeRequired check, so it must be called on the UI
    ''' thread.
    ''' </summary>
    Private Sub SelectToLanguageById(ByVal LanguageID As Integer)

        Dim ToLanguageInfo As Languages.LanguageInfo

        Dim i As Integer

        For i = 0 To cbxToLanguage.Items.Count - 1 Step 1

            ToLanguageInfo = CType(cbxToLanguage.Items(i), Languages.LanguageInfo)

            If ToLanguageInfo.Id = LanguageID Then

                cbxToLanguage.SelectedIndex = i

                Exit For

            End If

        Next

        ' As for the source language, an Id not in the list selects the first entry.
        If i = cbxToLanguage.Items.Count AndAlso i <> 0 Then

            cbxToLanguage.SelectedIndex = 0

        End If

    End Sub

    ''' <summary>
    ''' Selects the source language by Id with the same first-entry fallback as the other helpers.
    ''' It has no InvokeRequired check, so it must be called on the UI thread.
    ''' </summary>
    Private Sub SelectFromLanguageById(ByVal LanguageID As Integer)

        Dim FromLanguageInfo As Languages.LanguageInfo

        Dim i As Integer

        For i = 0 To cbxFromLanguage.Items.Count - 1 Step 1

            FromLanguageInfo = CType(cbxFromLanguage.Items(i), Languages.LanguageInfo)

            If FromLanguageInfo.Id = LanguageID Then

                cbxFromLanguage.SelectedIndex = i

                Exit For

            End If

        Next

        ' With no match, i ends equal to Count. For example, 5 items and an unknown Id select
        ' index 0.
        If i = cbxFromLanguage.Items.Count AndAlso i <> 0 Then

            cbxFromLanguage.SelectedIndex = 0

        End If

    End Sub

End Class
