Imports System.IO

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

End Class
