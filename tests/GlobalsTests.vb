Imports System.IO
Imports UtilityClasses

''' <summary>
''' The rules of module Globals that the file and folder jobs rest on: which files a run takes
''' and copies, the profile load paths, the status of a failed file, and the list sorters. The
''' tests share Globals' state, so they run in one collection.
''' </summary>
<Collection("Globals")>
Public Class GlobalsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "GlobalsTests" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' source\a.htm, b.txt, c.xml and sub\d.html, sub\e.png; a profile with subfolders off and
    ''' the xml filter off.
    ''' </summary>
    Public Sub New()
        For Each name As String In New String() {"a.htm", "b.txt", "c.xml", Path.Combine("sub", "d.html"), Path.Combine("sub", "e.png")}
            Dim fileName As String = InRoot("source", name)
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.WriteAllText(fileName, name)
        Next
        Globals.commandLineTranslation = False
        Globals.ChmTranslation = False
        Globals.includeSubdirectories = False
        Globals.CopiedFolders = New List(Of String)
        Globals.activeProfile = New Profile_Old()
        Dim filters As FileSettings = Globals.activeProfile.ProfileFileSettings
        filters.IncludeSubDirectories = False
        filters.TranslateXml = False
        Globals.activeProfile.ProfileFileSettings = filters
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Globals.commandLineTranslation = False
        Globals.ChmTranslation = False
        If Directory.Exists(_root) Then Directory.Delete(_root, True)
    End Sub

    Private Function InRoot(ByVal ParamArray names() As String) As String
        Return Path.Combine(_root, Path.Combine(names))
    End Function

    Private Function Queue() As List(Of FileToTranslate)
        Dim files As New List(Of FileToTranslate)
        Globals.GetFilesToTranslate(InRoot("source"), InRoot("out"), files)
        Return files
    End Function

    Private Sub SetSubfolders(ByVal include As Boolean)
        Dim filters As FileSettings = Globals.activeProfile.ProfileFileSettings
        filters.IncludeSubDirectories = include
        Globals.activeProfile.ProfileFileSettings = filters
    End Sub

    <Fact>
    Public Sub FilesToTranslateFollowTheFiltersAndTheSubfolderRule()
        Dim files As List(Of FileToTranslate) = Queue()
        Assert.Equal(1, files.Count)
        Assert.Equal(InRoot("source", "a.htm"), files(0).OriginalFileName)
        Assert.Equal(InRoot("out", "a.htm"), files(0).TranslatedFileName)
        Assert.Equal(TranslationStatus.Pending, files(0).Status)

        SetSubfolders(True)
        files = Queue()
        Assert.Equal(New String() {InRoot("out", "a.htm"), InRoot("out", "sub", "d.html")}, files.ConvertAll(Function(f) f.TranslatedFileName).ToArray())
        Assert.Equal(1, files(1).index)

        ' On the command line the switch decides, not the profile.
        Globals.commandLineTranslation = True
        Assert.Equal(1, Queue().Count)
        Globals.includeSubdirectories = True
        Assert.Equal(2, Queue().Count)

        ' The pages of a compiled help file pass by type alone, from every subfolder.
        Globals.commandLineTranslation = False
        SetSubfolders(False)
        Globals.ChmTranslation = True
        Assert.Equal(3, Queue().Count)
    End Sub

    <Fact>
    Public Sub FileSupportDependsOnTypeFilterAndJob()
        Assert.True(Globals.IsFileSupportedAndCanFilter(".HTM", TranslationType.FilesAndFolder, Globals.activeProfile))
        Assert.False(Globals.IsFileSupportedAndCanFilter(".xml", TranslationType.FilesAndFolder, Globals.activeProfile))
        Assert.False(Globals.IsFileSupportedAndCanFilter(".txt", TranslationType.FilesAndFolder, Nothing))
        Assert.False(Globals.IsFileSupportedAndCanFilter("", TranslationType.FilesAndFolder, Nothing))
        Assert.True(Globals.IsFileSupportedAndCanFilter(".xml", TranslationType.FilesAndFolder, Nothing))
        ' Web pages take every translated type but compiled help, whatever the filters.
        Assert.True(Globals.IsFileSupportedAndCanFilter(".xml", TranslationType.Url, Globals.activeProfile))
        Assert.False(Globals.IsFileSupportedAndCanFilter(".chm", TranslationType.Url, Nothing))
        Assert.Equal(Globals.FileExtensions.Php3, Globals.GetFileExtension(".php3"))
        Assert.Equal(Globals.FileExtensions.None, Globals.GetFileExtension(".1"))
    End Sub

    <Fact>
    Public Sub NonTranslatableFilesAreCopiedOnceAndNotIntoTheOutputInsideTheSource()
        Globals.CopyNonTranslatableFiles(InRoot("source"), InRoot("out"), False, Nothing)
        Assert.False(Directory.Exists(InRoot("out")))

        Globals.CopyNonTranslatableFiles(InRoot("source"), InRoot("out"), True, Nothing)
        Assert.Equal(New String() {"b.txt", "c.xml"}, Array.ConvertAll(Directory.GetFiles(InRoot("out")), Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.False(Directory.Exists(InRoot("out", "sub")))
        Assert.True(Globals.CheckIfFolderAlreadyCopied(InRoot("source")))
        Assert.False(Globals.CheckIfFolderAlreadyCopied(InRoot("source", "sub")))

        ' With subfolders, an output folder inside the source is left out.
        SetSubfolders(True)
        Dim inner As String = InRoot("source", "sub")
        Globals.CopyNonTranslatableFiles(InRoot("source"), InRoot("out2"), True, Nothing, inner)
        Assert.False(Directory.Exists(InRoot("out2", "sub")))
        Globals.CopyNonTranslatableFiles(InRoot("source"), InRoot("out3"), True, Nothing, InRoot("out3"))
        Assert.True(File.Exists(InRoot("out3", "sub", "e.png")))
        Assert.False(File.Exists(InRoot("out3", "sub", "d.html")))
    End Sub

    <Fact>
    Public Sub ProfileLoadReportsMissingAndUnreadableFilesAndReadsBackWhatWasWritten()
        Dim active As Profile_Old = Globals.activeProfile
        Assert.Equal(LoadProfileResult.ProfileNotFound, active.LoadProfile(InRoot("none.xml")))
        File.WriteAllText(InRoot("bad.xml"), "<not a profile")
        Assert.Equal(LoadProfileResult.UnableToLoad, active.LoadProfile(InRoot("bad.xml")))
        Assert.Equal("", active.Name)

        Dim written As New Profile("")
        written.Name = InRoot("good.xml")
        written.DestinationFolderPath = InRoot("out")
        written.WordList.Add(New Token With {.Value = "Acme", .DisplayValue = "Acme"})
        Dim info As New ProfileFileInfo
        info.SourcePath = InRoot("source")
        written.ProfileFileInfoList.Add(info)
        Dim french As New Languages.LanguageInfo
        french.Initialize(2, "French", "fr", True, False)
        written.TargetLanguageInfo = french
        written.WriteToXML()

        Assert.Equal(LoadProfileResult.LoadSuccessful, active.LoadProfile(InRoot("good.xml")))
        Assert.Equal(InRoot("source"), active.SourcePath)
        Assert.Equal(InRoot("out"), active.DestinationPath)
        Assert.Equal("Acme", active.WordList(0).Value)
        Assert.Equal(french, Profile.ReadFromXml(InRoot("good.xml")).TargetLanguageInfo)

        ' A clone is equal until its lists change: that is how unsaved changes are found.
        Dim saved As Profile_Old = active.Clone()
        Assert.True(active.Equals(saved))
        saved.TagList.Add(New Token With {.Value = "code"})
        Assert.False(active.Equals(saved))
        Assert.Equal(0, active.TagList.Count)
    End Sub

    <Fact>
    Public Sub FailedFileStatusFollowsTheTranslatorsExceptionRules()
        Assert.Equal(Globals.Status.LowDiskSpace, Globals.GetStatusByException(New IOException("Cannot complete this function")))
        Assert.Equal(Globals.Status.UnknownError, Globals.GetStatusByException(New IOException("other")))
        Assert.Equal(Globals.Status.FileNotReadable, Globals.GetStatusByException(New InvalidOperationException("the file system refused")))
        Assert.Equal(Globals.Status.UnSupportedEncoding, Globals.GetStatusByException(New ArgumentException("encoding not supported")))
        Assert.Equal(Globals.Status.LanguageUnknown, Globals.GetStatusByException(New LanguageUnkown("x")))
        Assert.Equal(Globals.Status.Aborted, Globals.GetStatusByException(New TranslationCancelled("x")))
    End Sub

    Private Shared Function Row(ByVal ParamArray cells() As String) As ListViewItem
        Return New ListViewItem(cells)
    End Function

    <Fact>
    Public Sub NumberSortTakesAnEmptyCellAsZero()
        Dim byNumber As New ListItemSorter(ListItemSorter.Sort_Type.Number, SortOrder.Ascending, 0)
        Assert.True(byNumber.Compare(Row(""), Row("5 ms")) > 0)
    End Sub

    <Fact>
    Public Sub ListSortersOrderAsTheListsShowThem()
        ' ListItemSorter puts the higher text first when ascending, and rows lacking the column
        ' compare equal.
        Dim byText As New ListItemSorter(SortType.NormalString, SortOrder.Ascending, 1)
        Assert.True(byText.Compare(Row("", "b"), Row("", "a")) < 0)
        Assert.True(New ListItemSorter(SortType.NormalString, SortOrder.Descending, 1).Compare(Row("", "b"), Row("", "a")) > 0)
        Assert.Equal(0, byText.Compare(Row(""), Row("", "a")))
        ' By status, the check box: unchecked rows first when ascending.
        Dim checkedRow As ListViewItem = Row("")
        checkedRow.Checked = True
        Assert.True(New ListItemSorter(SortType.ByStatus, SortOrder.Ascending, 0).Compare(Row(""), checkedRow) < 0)

        Assert.True(New SortTokens().Compare(New Token With {.DisplayValue = "long"}, New Token With {.DisplayValue = "ab"}) < 0)
        Dim english As New Languages.LanguageInfo
        english.Name = "English"
        Dim french As New Languages.LanguageInfo
        french.Name = "French"
        Assert.Equal(-1, New SortLanguages().Compare(english, french))
        Assert.Equal(0, New SortLanguages().Compare(french, french))
    End Sub
End Class
