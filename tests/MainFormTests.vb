Imports System.IO
Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' The main form, built by MainFormParts.CreateForm; its own members are called as the program
''' calls them.
''' </summary>
Public Class MainFormTests

    Private Shared Function NewRow(ByVal root As String, ByVal sourceFile As String, ByVal translatedFile As String, ByVal isChecked As Boolean) As TranslationListItems.TranslationListViewItem
        Dim row As New TranslationListItems.TranslationListViewItem(String.Empty, String.Empty)
        row.SetSourceFile(root)
        row.SetDestinationFile(sourceFile)
        row.SetTranslatedFile(translatedFile)
        row.SetSourceLanguage(NewLanguage(1, "English", "en"))
        row.SetTranslationStatus(TranslationStatus.Completed)
        row.SetFileStatus(Globals.Status.Completed)
        row.Checked = isChecked
        Return row
    End Function

    <Fact>
    Public Sub SaveProfileWritesTheListAndLanguagesThatProfileReadsBack()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "MainFormTests" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim previousProfile As Profile_Old = Globals.activeProfile
        Dim previousDestination As String = Globals.objGeneralSettings.DestinationFolder
        Try
            Using form As MainForm = CreateForm()
                Dim fromCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxFromLanguage")
                Dim toCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxToLanguage")
                fromCombo.Items.Add(NewLanguage(1, "English", "en"))
                toCombo.Items.Add(NewLanguage(2, "French", "fr"))
                fromCombo.SelectedIndex = 0
                toCombo.SelectedIndex = 0
                Dim list As ListView = Part(Of ListView)(form, "lvwConversion")
                list.Items.Add(NewRow(folder, Path.Combine(folder, "a.htm"), Path.Combine(folder, "fr", "a.htm"), True))
                list.Items.Add(NewRow(folder, Path.Combine(folder, "b.htm"), Path.Combine(folder, "fr", "b.htm"), False))
                Globals.objGeneralSettings.DestinationFolder = folder
                Globals.activeProfile = New Profile_Old()
                Globals.activeProfile.Name = Path.Combine(folder, "site.xml")
                Globals.activeProfile.SourcePath = folder

                CallMember(form, "SaveProfile")

                Dim saved As Profile = Profile.ReadFromXml(Globals.activeProfile.Name)
                Assert.Equal(2, saved.ProfileFileInfoList.Count)
                Assert.Equal(Path.Combine(folder, "a.htm"), saved.ProfileFileInfoList(0).SourceFile)
                Assert.Equal(Path.Combine(folder, "fr", "a.htm"), saved.ProfileFileInfoList(0).DestinationFile)
                Assert.Equal(folder, saved.ProfileFileInfoList(0).SourcePath)
                Assert.True(saved.ProfileFileInfoList(0).IsChecked)
                Assert.False(saved.ProfileFileInfoList(1).IsChecked)
                Assert.Equal(Globals.Status.Completed, saved.ProfileFileInfoList(1).StatusBarStatus)
                Assert.Equal(1, saved.SourceLanguageInfo.Id)
                Assert.Equal(2, saved.TargetLanguageInfo.Id)
                Assert.Equal(folder, saved.DestinationFolderPath)

                ' The saved state is remembered: the profile counts as saved until it changes.
                Assert.True(CBool(CallMember(form, "IsProfileSaved")))
                Assert.False(Part(Of ToolStripMenuItem)(form, "mnuSaveProfile").Enabled)
                Globals.activeProfile.SourcePath = Path.Combine(folder, "other")
                Assert.False(CBool(CallMember(form, "IsProfileSaved")))
                Assert.Equal(Globals.activeProfile.Name, Part(Of ToolStripMenuItem)(form, "mnuRecentProfiles").DropDownItems(0).Text)
            End Using
        Finally
            Globals.activeProfile = previousProfile
            Globals.objGeneralSettings.DestinationFolder = previousDestination
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub JoinedLookupsFollowTheRulesTheirCallersExpect()
        Using form As MainForm = CreateForm()
            ' The read-access check names its failures by their texts; each maps back to its
            ' status, and an unknown text is an unknown error.
            Assert.Equal(Globals.Status.FilterNotSupported, CType(CallMember(form, "GetStatusByName", ResourceText("Message76")), Globals.Status))
            Assert.Equal(Globals.Status.FileNotReadable, CType(CallMember(form, "GetStatusByName", ResourceText("Message71")), Globals.Status))
            Assert.Equal(Globals.Status.UnknownError, CType(CallMember(form, "GetStatusByName", "no such status"), Globals.Status))

            ' The recent-profiles list counts as changed when a row differs or is added.
            Dim before As New DataTable("Recent")
            before.Columns.Add("Profile")
            before.Rows.Add("a.xml")
            before.Rows.Add("b.xml")
            Dim same As DataTable = before.Copy()
            Dim reordered As DataTable = before.Clone()
            reordered.Rows.Add("b.xml")
            reordered.Rows.Add("a.xml")
            Assert.False(CBool(CallMember(form, "HistoryChanged", before, same)))
            Assert.True(CBool(CallMember(form, "HistoryChanged", before, reordered)))
            same.Rows.Add("c.xml")
            Assert.True(CBool(CallMember(form, "HistoryChanged", before, same)))

            ' A target language that is not listed selects the first entry.
            Dim toCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxToLanguage")
            toCombo.Items.Add(NewLanguage(2, "French", "fr"))
            toCombo.Items.Add(NewLanguage(3, "German", "de"))
            CallMember(form, "SelectToLanguageById", 3)
            Assert.Equal(1, toCombo.SelectedIndex)
            CallMember(form, "SelectToLanguageById", 99)
            Assert.Equal(0, toCombo.SelectedIndex)
        End Using
    End Sub

    ''' <summary>
    ''' A recent-profiles list that is not well-formed XML is deleted at the start, and the menu
    ''' starts empty.
    ''' </summary>
    <Fact>
    Public Sub MalformedRecentProfilesListIsDeletedAndTheMenuStartsEmpty()
        Dim list As String = Path.Combine(Globals.GetDataStorePath(), FileFormat.recentProfilesListFilename)
        Dim previous As Byte() = If(File.Exists(list), File.ReadAllBytes(list), Nothing)
        File.WriteAllText(list, "<RecentProfiles><Profile>a.xml</Profile>")
        Try
            Using form As MainForm = CreateForm()
                CallMember(form, "LoadRecentProfiles")
                Assert.False(File.Exists(list))
                Assert.False(Part(Of ToolStripMenuItem)(form, "mnuRecentProfiles").Enabled)
            End Using
        Finally
            If previous IsNot Nothing Then
                File.WriteAllBytes(list, previous)
            ElseIf File.Exists(list) Then
                File.Delete(list)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub ARunLocksItsControlsAndOneWorkerServesBothJobs()
        Using form As MainForm = CreateForm()
            ' A file run locks the web page's translate button with the file controls.
            CallMember(form, "SwitchGUIAccess", False)
            Assert.False(Part(Of Button)(form, "btnUrlTranslate").Enabled)
            CallMember(form, "SwitchGUIAccess", True)
            ' A web page run locks the browser controls but leaves its translate button, the stop
            ' button of the run.
            CallMember(form, "SetControlsEnabled", False)
            For Each name As String In New String() {"cbxFromLanguage", "cbxToLanguage", "mnuAddFilesToTranslate", "tbarActivate", "btnback", "btnforward", "btnHistory", "cbxUrl", "btnGo"}
                Dim locked As Object = Part(Of Object)(form, name)
                Assert.False(CBool(locked.GetType().GetProperty("Enabled").GetValue(locked)), name)
            Next
            Assert.True(Part(Of Button)(form, "btnUrlTranslate").Enabled)

            ' The web page worker is the translation worker, so stopping cancels either job.
            Dim worker As New System.ComponentModel.BackgroundWorker()
            CallMember(form, "SetUrlTranslationWorker", worker)
            Assert.Same(worker, Part(Of System.ComponentModel.BackgroundWorker)(form, "TranslationBgWorker"))
        End Using
    End Sub

    ''' <summary>
    ''' The engine asks for a bar's maximum from its worker thread; the form's thread answers it.
    ''' </summary>
    <Fact>
    Public Sub ProgressMaximumIsAnsweredToTheWorkerThread()
        Using form As MainForm = CreateForm()
            Part(Of ToolStripProgressBar)(form, "pbarOverAllProgress").Maximum = 42
            ' The handle ties the form to this thread, so the worker's call is invoked here.
            Assert.NotEqual(IntPtr.Zero, form.Handle)
            Dim args As Object() = New Object() {0, Progress.ProgressStage.OverallProgressBar}
            Dim method As MethodInfo = GetType(MainForm).GetMethod("GetProgressMaximum", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim worker As New Threading.Thread(Sub() method.Invoke(form, args))
            worker.Start()
            While Not worker.Join(10)
                Application.DoEvents()
            End While
            Assert.Equal(42, CInt(args(0)))
        End Using
    End Sub

    Private Shared Sub SetField(ByVal form As MainForm, ByVal name As String, ByVal value As Object)
        GetType(MainForm).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, value)
    End Sub

    ''' <summary>
    ''' Job J1 with languages in the local database: both boxes list them in one group without a
    ''' separator on an unregistered copy, from English to the interface language.
    ''' </summary>
    <Fact>
    Public Sub LanguagesAreLoadedFromTheLocalDatabaseIntoBothBoxes()
        EnsureClientDatabase()
        Dim stored As New Languages.LanguageInfo
        stored.Initialize(9011, "English", "en", False, False)
        Languages.Language.Add(stored)
        stored.Initialize(9012, "Testish", "tt", True, False)
        Languages.Language.Add(stored)
        Dim previous As New List(Of Languages.LanguageInfo)(Globals.LanguageList)
        Globals.LanguageList.Clear()
        Try
            Using form As MainForm = CreateForm()
                CallMember(form, "AddLanguages")
                Assert.Equal(Languages.Language.RetrieveLanguagesCount(), Globals.LanguageList.Count)
                For Each name As String In New String() {"cbxFromLanguage", "cbxToLanguage"}
                    Dim combo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, name)
                    Dim listed As Languages.LanguageInfo() = combo.Items.Cast(Of Languages.LanguageInfo)().ToArray()
                    Assert.Contains(listed, Function(language) language.Id = 9012)
                    Assert.DoesNotContain(listed, Function(language) language.Id = -1)
                    Assert.Equal("English", CType(combo.SelectedItem, Languages.LanguageInfo).Name)
                Next
            End Using
        Finally
            Globals.LanguageList.Clear()
            Globals.LanguageList.AddRange(previous)
            Using connection As New FbConnection(DatabaseManager.ConnectionString())
                connection.Open()
                Using command As New FbCommand("DELETE FROM LANGUAGES WHERE ID IN (9011, 9012)", connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' A language sync on a worker thread, as a translation run starts one, lists a language the
    ''' service no longer serves in the added-languages form on the form's own thread.
    ''' </summary>
    <Fact>
    Public Sub LanguagesSyncedOnAWorkerAreListedOnTheFormThread()
        EnsureClientDatabase()
        Dim previous As New List(Of Languages.LanguageInfo)(Globals.LanguageList)
        Globals.LanguageList.Clear()
        For Each served As WebReference.SupportedLanguage In WebReferenceTranslatorProvider.CreateWebreferenceTranslator().GetTranslatableLanguages(String.Empty)
            Dim language As New Languages.LanguageInfo
            language.Initialize(served.Id, served.Name, served.Code, served.IsPurchased, served.IsExpired)
            Globals.LanguageList.Add(language)
        Next
        Globals.LanguageList.Add(NewLanguage(9013, "Testish", "tt"))
        Try
            Using form As MainForm = CreateForm()
                Using added As New DisplayAddedLanguagesForm()
                    SetField(form, "_addedLanguagesForm", added)
                    Assert.NotEqual(IntPtr.Zero, form.Handle)
                    Assert.NotEqual(IntPtr.Zero, added.lbxLanguages.Handle)
                    ' The list box formats an item for display on the thread that adds it.
                    Dim addingThreads As New List(Of Integer)
                    AddHandler added.lbxLanguages.Format, Sub() addingThreads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                    Dim sync As Task = Task.Run(Sub() CallMember(form, "SyncLanguagesFromService"))
                    While Not sync.IsCompleted
                        Application.DoEvents()
                    End While
                    sync.Wait()
                    Assert.Equal("Testish", added.lbxLanguages.Items.Cast(Of String)().Single())
                    Dim formThread As Integer = Threading.Thread.CurrentThread.ManagedThreadId
                    Assert.NotEmpty(addingThreads)
                    Assert.All(addingThreads, Sub(id) Assert.Equal(formThread, id))
                End Using
            End Using
        Finally
            Globals.LanguageList.Clear()
            Globals.LanguageList.AddRange(previous)
        End Try
    End Sub

    ''' <summary>
    ''' Job K3. No texts are written for German, so the vendor check refuses it: the warning is
    ''' shown and the culture and setting roll back. English is taken, and the controls' texts and
    ''' tooltips are read again from the resources.
    ''' </summary>
    <Fact>
    Public Sub SwitchingTheLanguageRefusesOneWithoutTextsAndReappliesEnglish()
        Dim culture As Globalization.CultureInfo = Globals._currentCultureInfo
        Dim threadCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim threadUICulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Dim language As LocalizationLanguages = Globals.objGeneralSettings.CurrentLocalizationLanguage
        Globals._currentCultureInfo = New Globalization.CultureInfo("en-US")
        Globals.InitializeDSAppReg()
        Try
            Using form As MainForm = CreateForm()
                Dim fileMenu As ToolStripMenuItem = Part(Of ToolStripMenuItem)(form, "mnuFile")
                Dim text As String = fileMenu.Text
                fileMenu.Text = "changed"
                ' With an empty list the status bar is reset through the hidden count format.
                Dim row As New TranslationListItems.TranslationListViewItem(String.Empty, String.Empty)
                row.SubItems.AddRange(New String() {"a.htm", "", "fr\a.htm", "French", "changed"})
                row.SetTranslationStatus(TranslationStatus.Pending)
                Part(Of ListView)(form, "lvwConversion").Items.Add(row)
                Globals.objGeneralSettings.CurrentLocalizationLanguage = LocalizationLanguages.GERMAN
                Dim caption As Func(Of String) = AnswerNextDialog(DialogResult.OK)
                CallMember(form, "ApplyLocalization")
                Assert.Equal(ResourceText("Language"), caption())
                Assert.Equal("en-US", Globals._currentCultureInfo.Name)
                Assert.Equal("en-US", AppText.ImageResources.Culture.Name)
                Assert.Equal(LocalizationLanguages.ENGLISH, Globals.objGeneralSettings.CurrentLocalizationLanguage)
                Assert.Equal("changed", fileMenu.Text)

                CallMember(form, "ApplyLocalization")
                Assert.Equal(text, fileMenu.Text)
                Assert.Equal("Pending", row.SubItems(5).Text)
                Assert.Equal(ResourceText("Message15"), Part(Of ToolTip)(form, "NavigationToolTip").GetToolTip(Part(Of Button)(form, "btnback")))
            End Using
        Finally
            Globals._currentCultureInfo = culture
            Threading.Thread.CurrentThread.CurrentCulture = threadCulture
            Threading.Thread.CurrentThread.CurrentUICulture = threadUICulture
            Globals.objGeneralSettings.CurrentLocalizationLanguage = language
        End Try
    End Sub

    ''' <summary>
    ''' Job K4: during a run the tab change is refused with a status text, until a stop is asked.
    ''' </summary>
    <Fact>
    Public Sub TabChangeIsRefusedDuringARunUntilAStopIsAsked()
        Using form As MainForm = CreateForm()
            Dim tabs As TabControl = Part(Of TabControl)(form, "tbctrlSiteTranslator")
            SetField(form, "_currentOperation", MainForm.TranslationOperation.Translate)
            Dim change As New TabControlCancelEventArgs(tabs.TabPages(0), 0, False, TabControlAction.Selecting)
            CallMember(form, "ConfirmTabChange", tabs, change)
            Assert.True(change.Cancel)
            Assert.Equal(String.Format(ResourceText("Message238"), ""), Part(Of ToolStripStatusLabel)(form, "lblStatus").Text)

            SetField(form, "_cancelRequested", True)
            change = New TabControlCancelEventArgs(tabs.TabPages(0), 0, False, TabControlAction.Selecting)
            CallMember(form, "ConfirmTabChange", tabs, change)
            Assert.False(change.Cancel)
        End Using
    End Sub

End Class
