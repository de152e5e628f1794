Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Reflection

''' <summary>
''' The file list of the main form: where a source's translations go, adding a folder, opening a
''' profile, and what each finished file shows. Output paths are built with Windows separators by
''' the program, so they are compared with "/" for "\".
''' </summary>
Public Class FileListTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "FileListTests" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _destination As String = Globals.objGeneralSettings.DestinationFolder
    Private ReadOnly _profile As Profile_Old = Globals.activeProfile

    Public Sub New()
        Globals.objGeneralSettings.DestinationFolder = InRoot("out")
        Globals.activeProfile = New Profile_Old()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Globals.objGeneralSettings.DestinationFolder = _destination
        Globals.activeProfile = _profile
        If Directory.Exists(_root) Then Directory.Delete(_root, True)
    End Sub

    Private Function InRoot(ByVal ParamArray names() As String) As String
        Return Path.Combine(_root, Path.Combine(names))
    End Function

    Private Sub WriteFiles(ByVal ParamArray names() As String)
        For Each name As String In names
            Directory.CreateDirectory(Path.GetDirectoryName(InRoot(name)))
            File.WriteAllText(InRoot(name), "<html><body><p>Hello</p></body></html>")
        Next
    End Sub

    Private Shared Function Slashed(ByVal value As Object) As String
        Return CStr(value).Replace("\", "/")
    End Function

    ''' <summary>
    ''' A form whose target language is French (fr-FR) and whose icon list already holds the icons
    ''' of .htm and .php files, as the shell would have given them.
    ''' </summary>
    Private Shared Function CreateFileForm() As MainForm
        Dim form As MainForm = CreateForm()
        Dim icons As ImageList = CType(GetType(MainForm).GetField("_fileIconList", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), ImageList)
        icons.Images.Add(".htm", New Bitmap(16, 16))
        icons.Images.Add(".php", New Bitmap(16, 16))
        Part(Of ListView)(form, "lvwConversion").SmallImageList = icons
        Dim fromCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxFromLanguage")
        Dim toCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxToLanguage")
        fromCombo.Items.Add(NewLanguage(1, "English", "en"))
        toCombo.Items.Add(NewLanguage(2, "French", "fr-FR"))
        fromCombo.SelectedIndex = 0
        toCombo.SelectedIndex = 0
        Return form
    End Function

    Private Shared Function Cells(ByVal row As ListViewItem, ByVal ParamArray columns() As Integer) As String()
        Return Array.ConvertAll(columns, Function(column) Slashed(row.SubItems(column).Text))
    End Function

    <Fact>
    Public Sub OutputPathKeepsTheSourceFolderUnderTheTwoLetterTargetCode()
        WriteFiles(Path.Combine("site", "sub", "p.php"), Path.Combine("site", "cal.ics"), Path.Combine("en-US", "a.htm"), Path.Combine("fr", "b.htm"))
        Using form As MainForm = CreateFileForm()
            Assert.Equal(InRoot("out", "site", "fr"), CallMember(form, "ResolveOutputPath", InRoot("site")))
            ' For a file its folder decides; an en-US folder gives way to the target code, and a
            ' folder already named by that code is kept once.
            Assert.Equal(InRoot("out", "site", "fr"), CallMember(form, "ResolveOutputPath", InRoot("site", "cal.ics")))
            Assert.Equal(InRoot("out", "fr"), CallMember(form, "ResolveOutputPath", InRoot("en-US")))
            Assert.Equal(InRoot("out", "fr"), CallMember(form, "ResolveOutputPath", InRoot("fr", "b.htm")))
            Assert.Equal("", CallMember(form, "ResolveOutputPath", InRoot("missing")))

            ' A listed file keeps its path below the added folder; a calendar gets the code too.
            Assert.Equal("site/fr/sub/p.php", Slashed(CallMember(form, "BuildTranslatedFilePath", InRoot("site"), InRoot("site", "sub", "p.php"), MainForm.TranslatedFilePathType.Relative)))
            Assert.Equal(Slashed(InRoot("out", "site", "fr", "cal.fr.ics")), Slashed(CallMember(form, "BuildTranslatedFilePath", InRoot("site"), InRoot("site", "cal.ics"), MainForm.TranslatedFilePathType.Absolute)))
            Assert.Equal("", CallMember(form, "BuildTranslatedFilePath", InRoot("missing"), InRoot("missing", "a.htm"), MainForm.TranslatedFilePathType.Relative))
        End Using
    End Sub

    ''' <summary>
    ''' A Word file is renamed after the first dot of its own name; a dot in a folder name is no
    ''' part of it. (The code added there is the output root's last folder after a "\", which
    ''' Mono's paths lack, so only the part kept is compared.)
    ''' </summary>
    <Fact>
    Public Sub WordFileIsRenamedInItsOwnNameUnderADottedFolder()
        WriteFiles(Path.Combine("v1.2", "doc.docx"))
        Using form As MainForm = CreateFileForm()
            Assert.StartsWith(Slashed(InRoot("out", "v1.2", "fr", "doc.")), Slashed(CallMember(form, "BuildTranslatedFilePath", InRoot("v1.2"), InRoot("v1.2", "doc.docx"), MainForm.TranslatedFilePathType.Absolute)))
        End Using
    End Sub

    ''' <summary>
    ''' Job C2. The folder's translatable files are listed as Pending, checked, with their targets;
    ''' the file count in the status bar is a hidden format (offset 7604).
    ''' </summary>
    <Fact>
    Public Sub AddingAFolderListsItsTranslatableFilesUpToTheHiddenCountFormat()
        WriteFiles(Path.Combine("site", "index.htm"), Path.Combine("site", "sub", "p.php"), Path.Combine("site", "img.png"))
        Globals.activeProfile.SourcePath = InRoot("site")
        Dim filters As FileSettings = Globals.activeProfile.ProfileFileSettings
        filters.IncludeSubDirectories = True
        Globals.activeProfile.ProfileFileSettings = filters
        Dim culture As Globalization.CultureInfo = Globals._currentCultureInfo
        Globals._currentCultureInfo = Globalization.CultureInfo.CurrentUICulture
        Try
            Using form As MainForm = CreateFileForm()
                Dim hidden As Exception = Assert.Throws(Of NotSupportedException)(Sub() CallMember(form, "OnPrepareFilesDoWork", New BackgroundWorker(), New DoWorkEventArgs(Nothing)))
                Assert.Contains("7604", hidden.Message)
                Assert.Equal(ResourceText("Message11"), Part(Of ToolStripStatusLabel)(form, "lblStatus").Text)
                Dim rows As ListViewItem() = Part(Of ListView)(form, "lvwConversion").Items.Cast(Of ListViewItem)().OrderBy(Function(row) row.SubItems(1).Text).ToArray()
                Assert.Equal(2, rows.Length)
                Assert.Equal(New String() {"site/fr/index.htm", "French", "Pending"}, Cells(rows(0), 3, 4, 5))
                Assert.Equal("site/fr/sub/p.php", Cells(rows(1), 3)(0))
                Assert.Equal(InRoot("site", "sub", "p.php"), CType(rows(1), TranslationListItems.TranslationListViewItem).GetDestinationFile())
                Assert.True(rows(1).Checked)
            End Using
        Finally
            Globals._currentCultureInfo = culture
        End Try
    End Sub

    ''' <summary>
    ''' An error that ends the preparation of the added folder is shown, and the status no longer
    ''' says the files are being prepared.
    ''' </summary>
    <Fact>
    Public Sub AFailedPreparationIsShownAndClearsThePreparingText()
        Using form As MainForm = CreateFileForm()
            Dim status As ToolStripStatusLabel = Part(Of ToolStripStatusLabel)(form, "lblStatus")
            status.Text = ResourceText("Message11")
            Dim caption As Func(Of String) = AnswerNextDialog(DialogResult.OK)
            CallMember(form, "OnPrepareFilesCompleted", New BackgroundWorker(), New RunWorkerCompletedEventArgs(Nothing, New IOException("The device is not ready."), False))
            Assert.Equal("MainForm", caption())
            Assert.Equal("", status.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Job F2. The profile's title, destination, languages and lists are applied; the file list
    ''' is then cleared through the hidden count format (offset 7604), which the program takes for
    ''' an unreadable profile: it offers to delete the file, and No keeps it.
    ''' </summary>
    <Fact>
    Public Sub OpeningAProfileAppliesItUpToTheHiddenCountFormatAndKeepsTheFileOnNo()
        Dim saved As New Profile("")
        saved.Name = InRoot("site.prf")
        saved.DestinationFolderPath = InRoot("out")
        saved.SourceLanguageInfo = NewLanguage(1, "English", "en")
        saved.TargetLanguageInfo = NewLanguage(2, "French", "fr-FR")
        saved.WordList.Add(New Token With {.Value = "Contoso", .DisplayValue = "Contoso"})
        Directory.CreateDirectory(_root)
        saved.WriteToXML()

        Using form As MainForm = CreateFileForm()
            Dim toCombo As ToolStripComboBox = Part(Of ToolStripComboBox)(form, "cbxToLanguage")
            toCombo.Items.Insert(0, NewLanguage(3, "German", "de"))
            toCombo.SelectedIndex = 0
            Dim prompt As Func(Of String) = AnswerNextDialog(DialogResult.No)
            CallMember(form, "OpenProfileFromXml", saved.Name)

            Assert.Equal(ResourceText("ErrorCaption"), prompt())
            Assert.True(File.Exists(saved.Name))
            ' The list is no longer frozen for the update (Mono keeps BeginUpdate in "updating").
            Assert.False(CBool(GetType(ListView).GetField("updating", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Part(Of ListView)(form, "lvwConversion"))))
            Assert.EndsWith(" - site", form.Text)
            Assert.Equal("French", toCombo.SelectedItem.ToString())
            Assert.Equal(InRoot("out"), Part(Of ToolStripStatusLabel)(form, "statusStripLblDestinationFolder").Text)
            Assert.Equal(saved.Name, Globals.activeProfile.Name)
            Assert.Equal("Contoso", Globals.activeProfile.WordList(0).Value)
        End Using
    End Sub

    Private Shared Function NewRow(ByVal list As ListView, ByVal name As String) As TranslationListItems.TranslationListViewItem
        Dim row As New TranslationListItems.TranslationListViewItem(String.Empty, String.Empty)
        For Each cell As String In New String() {name, "", "fr\" & name, "French", "Translating"}
            row.SubItems.Add(cell)
        Next
        row.SetDestinationFile(name)
        row.SetTranslatedFile("fr\" & name)
        row.Checked = True
        list.Items.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' The engine reports each file through FileStarted; the form's handler shows the status in
    ''' the list, and the CSV report (job E2) carries what the list shows.
    ''' </summary>
    <Fact>
    Public Sub EachReportedStatusIsShownInItsColourAndTheReportCarriesIt()
        Using form As MainForm = CreateFileForm()
            Dim list As ListView = Part(Of ListView)(form, "lvwConversion")
            Dim done As TranslationListItems.TranslationListViewItem = NewRow(list, "a.htm")
            Dim failed As TranslationListItems.TranslationListViewItem = NewRow(list, "b.htm")
            Dim filtered As TranslationListItems.TranslationListViewItem = NewRow(list, "c.htm")
            Dim unknown As TranslationListItems.TranslationListViewItem = NewRow(list, "d.htm")
            CallMember(form, "UpdateItemStatus", 0, TranslationStatus.Completed, Globals.Status.Completed)
            CallMember(form, "UpdateItemStatus", 1, TranslationStatus.Failed, Globals.Status.FileNotReadable)
            CallMember(form, "UpdateItemStatus", 2, TranslationStatus.Skipped, Globals.Status.FilterNotSupported)
            CallMember(form, "UpdateItemStatus", 3, TranslationStatus.LanguageUnknown, Globals.Status.LanguageUnknown)

            ' A completed file is green and unchecked, so a new run leaves it alone.
            Assert.Equal(Color.Green, done.SubItems(5).ForeColor)
            Assert.False(done.Checked)
            Assert.Equal(Color.Blue, done.SubItems(3).ForeColor)
            Assert.Equal("Failed: File not readable", failed.SubItems(5).Text)
            Assert.Equal(Color.Red, failed.SubItems(5).ForeColor)
            Assert.True(failed.Checked)
            ' A file left out by the type filter is a link to the settings.
            Assert.Equal("Filter not supported", filtered.SubItems(5).Text)
            Assert.True(filtered.SubItems(5).Font.Underline)
            Assert.Equal(-1, unknown.GetSourceLanguage().Id)

            Dim report As String = InRoot("report.csv")
            Directory.CreateDirectory(_root)
            CallMember(form, "SaveReport", report)
            Assert.Equal("""a.htm"",""fr\a.htm"",""Completed""", File.ReadAllLines(report)(0))
            Assert.Equal(4, File.ReadAllLines(report).Length)
        End Using
    End Sub

    ''' <summary>
    ''' An output folder with a character that paths refuse (on Mono only NUL) fails its row with
    ''' the reason, which a command-line run prints.
    ''' </summary>
    <Fact>
    Public Sub OutputFolderWithAnIllegalCharacterFailsItsRowWithTheReason()
        Using form As MainForm = CreateFileForm()
            Dim row As TranslationListItems.TranslationListViewItem = NewRow(Part(Of ListView)(form, "lvwConversion"), "a.htm")
            Dim args As Object() = {0, InRoot("a.htm"), InRoot("out") & ChrW(0), ""}
            Assert.False(CBool(GetType(MainForm).GetMethod("PrepareOutputFolder", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, args)))
            Assert.Equal(Globals.Status.OutputPathHasInvalidCharacters, row.GetFileStatus())
            Assert.Equal(TranslationStatus.Failed, row.GetTranslationStatus())
            Assert.Equal("Output path has invalid characters", args(3))
        End Using
    End Sub

    ''' <summary>
    ''' Job D17: the list's context menu offers what the selected rows allow, and nothing of the
    ''' list on the web page tab.
    ''' </summary>
    <Fact>
    Public Sub ContextMenuOffersWhatTheSelectedRowsAllow()
        Using form As MainForm = CreateFileForm()
            Dim list As ListView = Part(Of ListView)(form, "lvwConversion")
            Dim done As TranslationListItems.TranslationListViewItem = NewRow(list, "a.htm")
            done.SetTranslationStatus(TranslationStatus.Completed)
            Dim pending As TranslationListItems.TranslationListViewItem = NewRow(list, "b.htm")
            pending.SetTranslationStatus(TranslationStatus.Pending)
            Part(Of TabControl)(form, "tbctrlSiteTranslator").SelectedIndex = 0
            Dim offered As Func(Of String, Boolean) = Function(name) Part(Of ToolStripMenuItem)(form, name).Enabled

            done.Selected = True
            CallMember(form, "UpdateMenuState")
            Assert.True(offered("cmnuOpenTranslatedFile") AndAlso offered("cmnuRetranslate") AndAlso offered("cmnuSelectAll"))
            ' Re-translation takes one finished row; Select All needs a row left to select.
            pending.Selected = True
            CallMember(form, "UpdateMenuState")
            Assert.False(offered("cmnuRetranslate") OrElse offered("cmnuSelectAll"))
            done.Selected = False
            CallMember(form, "UpdateMenuState")
            Assert.False(offered("cmnuOpenTranslatedFile") OrElse offered("cmnuRetranslate"))
            Assert.True(offered("cmnuOpenOriginalFile"))

            Part(Of TabControl)(form, "tbctrlSiteTranslator").SelectedIndex = 1
            CallMember(form, "UpdateMenuState")
            Assert.False(offered("cmnuOpenOriginalFile"))
        End Using
    End Sub

    ''' <summary>
    ''' Job D6: the file name column sorts on its key column 6, not on the name shown, and a second
    ''' click turns the order round; the target column sorts on its key column 7.
    ''' </summary>
    <Fact>
    Public Sub HeaderClicksSortTheFileListOnTheKeyColumns()
        Using form As MainForm = CreateFileForm()
            Dim list As ListView = Part(Of ListView)(form, "lvwConversion")
            For Each keys As String() In New String()() {New String() {"a.htm", "2", "3"}, New String() {"b.htm", "3", "1"}, New String() {"c.htm", "1", "2"}}
                NewRow(list, keys(0)).SubItems.AddRange(New String() {keys(1), keys(2)})
            Next
            Dim order As Func(Of String) = Function() String.Concat(list.Items.Cast(Of ListViewItem)().Select(Function(row) row.SubItems(1).Text(0)))
            CallMember(form, "OnColumnClick", list, New ColumnClickEventArgs(1))
            Dim first As String = order()
            Assert.Contains(first, New String() {"cab", "bac"})
            CallMember(form, "OnColumnClick", list, New ColumnClickEventArgs(1))
            Assert.Equal(StrReverse(first), order())
            CallMember(form, "OnColumnClick", list, New ColumnClickEventArgs(3))
            Assert.Equal(If(first = "cab", "bca", "acb"), order())
        End Using
    End Sub

    ''' <summary>
    ''' Job D7: Yes on the warning removes the selected rows and shows the new total.
    ''' </summary>
    <Fact>
    Public Sub RemovingTheSelectedRowsAsksAndKeepsTheOthers()
        Using form As MainForm = CreateFileForm()
            Dim list As ListView = Part(Of ListView)(form, "lvwConversion")
            For Each name As String In New String() {"a.htm", "b.htm", "c.htm"}
                NewRow(list, name)
            Next
            list.Items(0).Selected = True
            list.Items(2).Selected = True
            Dim caption As Func(Of String) = AnswerNextDialog(DialogResult.Yes)
            CallMember(form, "RemoveSelectedItems")
            Assert.Equal(ResourceText("Message190"), caption())
            Assert.Equal("b.htm", list.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
            Assert.Equal(ResourceText("Message283") & " 1", Part(Of ToolStripStatusLabel)(form, "statusStripLblTotalNoOfFiles").Text)
        End Using
    End Sub

    ''' <summary>
    ''' Job I1: an address gets http:// when it has no scheme, and only hosts starting with www. or
    ''' an IPv4 address are taken; any other shows the invalid address status.
    ''' </summary>
    <Fact>
    Public Sub AddressBarTakesOnlyWwwAndIPv4Hosts()
        Using form As MainForm = CreateForm()
            Part(Of ComboBox)(form, "cbxUrl").Text = "example.com"
            CallMember(form, "NavigateFromAddressBar")
            Assert.Equal(ResourceText("Message121"), Part(Of ToolStripStatusLabel)(form, "tlstrplblBrowserStatus").Text)
            Assert.Equal("example.com", Part(Of ComboBox)(form, "cbxUrl").Text)
            Assert.True(CBool(CallMember(form, "IsValidUrl", "http://www.example.com")))
            Assert.True(CBool(CallMember(form, "IsValidUrl", "https://127.0.0.1/a.html")))
            Assert.False(CBool(CallMember(form, "IsValidUrl", "ftp://www.example.com")))
        End Using
    End Sub

    ''' <summary>
    ''' Ctrl+Enter completes a bare domain in the address bar to its www address.
    ''' </summary>
    <Fact>
    Public Sub CtrlEnterPutsWwwBeforeABareDomain()
        Using form As MainForm = CreateForm()
            Dim address As ComboBox = Part(Of ComboBox)(form, "cbxUrl")
            address.Text = "example.com"
            CallMember(form, "OnUrlKeyDown", address, New KeyEventArgs(Keys.Control Or Keys.Enter))
            Assert.Equal("http://www.example.com", address.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The sort manager of the file list: a first click on a column sorts it ascending, a second
    ''' descending, and a column without a comparer leaves the order alone.
    ''' </summary>
    <Fact>
    Public Sub ColumnClicksSortAscendingThenDescending()
        Using list As New ListView()
            For Each name As String In New String() {"b", "c", "a"}
                list.Items.Add(New ListViewItem(New String() {name, name}))
            Next
            ' Mono's list view sorts only once it has a window.
            list.CreateControl()
            Dim manager As New UtilityClasses.ListViewSortManager(list, New Type() {GetType(UtilityClasses.ListViewTextSort)})
            Dim click As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim order As Func(Of String) = Function() String.Concat(list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text))
            click.Invoke(list, New Object() {New ColumnClickEventArgs(0)})
            Assert.Equal("abc", order())
            click.Invoke(list, New Object() {New ColumnClickEventArgs(0)})
            Assert.Equal("cba", order())
            click.Invoke(list, New Object() {New ColumnClickEventArgs(1)})
            Assert.Equal("cba", order())
        End Using
    End Sub

End Class
