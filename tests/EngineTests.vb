Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' The translation engine, HtmlTranslation.FileTranslator (a Friend class, reached by reflection):
''' the compiled help job, the retry pass, the marker rules of translated units and the attribute
''' writer. The engine stops at the first hidden string it needs; the tests say where.
''' </summary>
Public Class EngineTests
    Implements IDisposable

    Private Shared ReadOnly EngineType As Type = GetType(Languages.LanguageInfo).Assembly.GetType("HtmlTranslation.FileTranslator", True)

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "EngineTests" & Guid.NewGuid().ToString("N"))
    Private _engine As Object
    Private ReadOnly _statuses As New List(Of TranslationStatus)

    Public Sub New()
        Dim english As New Languages.LanguageInfo()
        english.Initialize(1, "English", "en", False, False)
        Dim french As New Languages.LanguageInfo()
        french.Initialize(2, "French", "fr", False, False)
        _engine = Activator.CreateInstance(EngineType, english, french)
    End Sub

    ''' <summary>
    ''' Handler of the engine's FileStarted event.
    ''' </summary>
    Public Sub RecordStatus(ByVal index As Integer, ByVal status As TranslationStatus, ByVal reason As Globals.Status)
        _statuses.Add(status)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    Private Function Invoke(ByVal name As String, ByVal ParamArray arguments() As Object) As Object
        Try
            Return EngineType.GetMethod(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).Invoke(_engine, arguments)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

    Private Function InFolder(ByVal ParamArray names() As String) As String
        Return Path.Combine(_folder, Path.Combine(names))
    End Function

    Private Function WriteFile(ByVal name As String, ByVal text As String) As String
        Dim fileName As String = InFolder(name)
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, text)
        Return fileName
    End Function

    ''' <summary>
    ''' An engine for the files and folder job, with its FileStarted event recorded.
    ''' </summary>
    Private Sub UseFileEngine(ByVal input As Globals.TranslationInputForFileFolder)
        _engine = Activator.CreateInstance(EngineType, input)
        Dim fileStarted As EventInfo = EngineType.GetEvent("FileStarted")
        fileStarted.AddEventHandler(_engine, [Delegate].CreateDelegate(fileStarted.EventHandlerType, Me, "RecordStatus"))
    End Sub

    ''' <summary>
    ''' Puts a file in the engine's list as a failed first try queues it.
    ''' </summary>
    Private Sub QueueForRetry(ByVal originalFileName As String, ByVal translatedName As String)
        Dim queued As New FileToTranslate With {.OriginalFileName = originalFileName, .TranslatedFileName = InFolder("out", translatedName), .Status = TranslationStatus.RetryPending}
        CType(EngineType.GetField("filesList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(_engine), List(Of FileToTranslate)).Add(queued)
    End Sub

    <Fact>
    Public Sub CompiledHelpIsExtractedAndRebuiltAndItsTopicNamesStopAtAHiddenString()
        Dim pageA As String = "<html><body><p>First page</p></body></html>"
        Dim contents As String = "<html><body><ul><li><object type=""text/sitemap""><param name=""Name"" value=""First""><param name=""Local"" value=""a.htm""></object></ul></body></html>"
        WriteFile("src/a.htm", pageA)
        WriteFile("src/b.htm", "<html><body><p>Second page</p></body></html>")
        WriteFile("src/toc.hhc", contents)
        WriteFile("src/help.hhp", "[OPTIONS]" & vbLf & "Compiled file=help.chm" & vbLf & "Contents file=toc.hhc" & vbLf & vbLf & "[FILES]" & vbLf & "a.htm" & vbLf & "b.htm" & vbLf)
        Process.Start(New ProcessStartInfo("chmcmd", "help.hhp") With {.WorkingDirectory = InFolder("src"), .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}).WaitForExit()

        ' Extraction gives back the pages and the contents file, without the help file's system entries.
        Invoke("ExtractFile", InFolder("src", "help.chm"), InFolder("work", "extracted"), InFolder("work"))
        Assert.Equal(pageA, File.ReadAllText(InFolder("work", "extracted", "a.htm")))
        Assert.True(File.Exists(InFolder("work", "extracted", "b.htm")))
        Assert.Equal(contents, File.ReadAllText(InFolder("work", "extracted", "toc.hhc")))
        Assert.DoesNotContain(Directory.GetFileSystemEntries(InFolder("work", "extracted")), Function(entry) Path.GetFileName(entry).StartsWith("#"))

        ' The topic names go through the page units, whose format is a hidden string.
        Dim hidden As Exception = Assert.Throws(Of NotSupportedException)(Sub() Invoke("TranslateNavigationFile", InFolder("work", "extracted", "toc.hhc"), InFolder("work", "translated", "toc.hhc"), Nothing, Nothing))
        Assert.Contains("11480", hidden.Message)

        ' The folder is compiled again, and a second extraction gives back its pages.
        Invoke("MergeTranslatedProjectFiles", InFolder("src", "help.chm"), "help", "French", InFolder("work", "compiled"), InFolder("work", "extracted"), InFolder("work", "extracted"), InFolder("out", "fr", "help.chm"))
        Invoke("ExtractFile", InFolder("out", "fr", "help.chm"), InFolder("work", "again"), InFolder("work"))
        Assert.Equal(pageA, File.ReadAllText(InFolder("work", "again", "a.htm")))
        Assert.True(File.Exists(InFolder("work", "again", "b.htm")))
        Assert.Equal(contents, File.ReadAllText(InFolder("work", "again", "toc.hhc")))
    End Sub

    <Fact>
    Public Sub HelpFileThatCannotBeWrittenRaisesFailedToCreateCHM()
        WriteFile("pages/a.htm", "<html><body><p>Page</p></body></html>")
        Directory.CreateDirectory(InFolder("compiled", "help.chm"))
        Assert.Throws(Of FailedToCreateCHM)(Sub() Invoke("MergeTranslatedProjectFiles", "help.chm", "help", "French", InFolder("compiled"), InFolder("pages"), InFolder("pages"), InFolder("out", "help.chm")))
    End Sub

    <Fact>
    Public Sub RetryPassGivesAQueuedFileOneMoreTryAndThenFailsIt()
        Dim input As New Globals.TranslationInputForFileFolder()
        input.ActiveProfile = New Profile_Old()
        UseFileEngine(input)
        Assert.False(CBool(Invoke("HasRetryPending")))

        ' A file queued by a failed first try. Its language detection stops at a hidden string.
        QueueForRetry(WriteFile("a.htm", "<html><body><p>Hello</p></body></html>"), "a.htm")
        Assert.True(CBool(Invoke("HasRetryPending")))
        Invoke("TranslateFiles", Nothing, Nothing)
        Assert.Equal(New TranslationStatus() {TranslationStatus.Translating, TranslationStatus.RetryPending, TranslationStatus.Translating, TranslationStatus.Failed}, _statuses.ToArray())
        Assert.False(CBool(Invoke("HasRetryPending")))
    End Sub

    <Fact>
    Public Sub QueuedFileWhoseOriginalIsGoneIsRetriedAndThenFailed()
        Dim input As New Globals.TranslationInputForFileFolder()
        input.ActiveProfile = New Profile_Old()
        UseFileEngine(input)

        ' The file was removed after it was listed: reading it is an IO error like any other failure.
        QueueForRetry(InFolder("gone.htm"), "gone.htm")
        Invoke("TranslateFiles", Nothing, Nothing)
        Assert.Equal(New TranslationStatus() {TranslationStatus.Translating, TranslationStatus.RetryPending, TranslationStatus.Translating, TranslationStatus.Failed}, _statuses.ToArray())
        Assert.False(CBool(Invoke("HasRetryPending")))
    End Sub

    ''' <summary>
    ''' A file whose detection outcome ends it with a copy of the original is done: no second
    ''' pass takes it up again.
    ''' </summary>
    <Fact>
    Public Sub QueuedFileCopiedForItsDetectionOutcomeIsNotTakenUpAgain()
        EnsureClientDatabase()
        Dim input As New Globals.TranslationInputForFileFolder()
        input.ActiveProfile = New Profile_Old()
        UseFileEngine(input)

        Dim page As String = WriteFile(Path.Combine("cshtml", "qz.htm"), "<!-- GlobalLanguage = qz -->")
        QueueForRetry(page, "qz.htm")
        Invoke("TranslateFiles", Nothing, Nothing)
        Assert.Equal(New TranslationStatus() {TranslationStatus.Translating, TranslationStatus.LanguageNotSupported}, _statuses.ToArray())
        Assert.False(CBool(Invoke("HasRetryPending")))
    End Sub

    Private _answer As TranslationModels.ExistingFileAction

    ''' <summary>
    ''' Handler of the engine's StatusChanged event: the answer to the overwrite prompt.
    ''' </summary>
    Public Sub AnswerPrompt(ByVal translatedFileName As String, ByRef action As TranslationModels.ExistingFileAction, ByVal type As TranslationType)
        action = _answer
    End Sub

    ''' <summary>
    ''' Each detection outcome reaches the list as its own status, with the original copied as the
    ''' output, and an existing output goes by the user's answer. Under a path holding "cshtml" the
    ''' page names its language (GlobalLanguage), so detection needs no hidden string.
    ''' </summary>
    <Fact>
    Public Sub EachDetectionOutcomeAndOverwriteAnswerGivesItsStatus()
        EnsureClientDatabase()
        Dim input As New Globals.TranslationInputForFileFolder()
        input.ActiveProfile = New Profile_Old()
        input.FromLanguageInfo.Name = "Qy"
        input.ToLanguageInfo.Name = "Qx"
        UseFileEngine(input)
        Dim statusChanged As EventInfo = EngineType.GetEvent("StatusChanged")
        statusChanged.AddEventHandler(_engine, [Delegate].CreateDelegate(statusChanged.EventHandlerType, Me, "AnswerPrompt"))
        Dim translate As MethodInfo = EngineType.GetMethod("TranslateFile", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {GetType(Integer), GetType(FileToTranslate), GetType(ComponentModel.BackgroundWorker), GetType(ComponentModel.DoWorkEventArgs)}, Nothing)
        Dim pages As Integer = Globals.trialVersionPagesCountForFile
        Dim expected As New List(Of TranslationStatus)

        ' Chinese is never translated; a page in the target language is a trial page when
        ' unregistered; a page in neither language is not supported.
        For Each outcome As KeyValuePair(Of String, TranslationStatus) In New Dictionary(Of String, TranslationStatus) From {{"zh", TranslationStatus.LanguageUnknown}, {"qx", TranslationStatus.PartialCompletion}, {"qz", TranslationStatus.LanguageNotSupported}}
            Dim page As String = WriteFile(Path.Combine("cshtml", outcome.Key & ".htm"), "<!-- GlobalLanguage = " & outcome.Key & " -->")
            translate.Invoke(_engine, New Object() {0, New FileToTranslate With {.OriginalFileName = page, .TranslatedFileName = InFolder("out", outcome.Key & ".htm")}, Nothing, Nothing})
            Assert.Equal(File.ReadAllText(page), File.ReadAllText(InFolder("out", outcome.Key & ".htm")))
            expected.AddRange({TranslationStatus.Translating, outcome.Value})
        Next
        Assert.Equal(expected.ToArray(), _statuses.ToArray())
        Assert.Equal(pages + 1, Globals.trialVersionPagesCountForFile)

        ' Outputs that exist now: Skip and Cancel end the file before detection.
        _statuses.Clear()
        For Each answer As TranslationModels.ExistingFileAction In New TranslationModels.ExistingFileAction() {TranslationModels.ExistingFileAction.Skip, TranslationModels.ExistingFileAction.Cancel}
            _answer = answer
            translate.Invoke(_engine, New Object() {0, New FileToTranslate With {.OriginalFileName = InFolder("missing.htm"), .TranslatedFileName = InFolder("out", "zh.htm")}, Nothing, Nothing})
        Next
        Assert.Equal(New TranslationStatus() {TranslationStatus.Skipped, TranslationStatus.Aborted}, _statuses.ToArray())
    End Sub

    ''' <summary>
    ''' Under a path holding "cshtml", a page that does not name its language is detected from
    ''' its text like any other page. A page of comments only has no text, which the language
    ''' service does not recognize: its language is not supported.
    ''' </summary>
    <Fact>
    Public Sub PageUnderCshtmlPathThatNamesNoLanguageIsDetectedFromItsText()
        EnsureClientDatabase()
        Dim page As String = WriteFile(Path.Combine("cshtml", "menu.htm"), "<!-- Menu -->")
        Assert.Equal(FileResult.Failure, CType(Invoke("DetectTranslationOutcome", page, 0), FileResult))
    End Sub

    ''' <summary>
    ''' Text the language service does not recognize (it answers an empty code) has no language
    ''' name: an empty one.
    ''' </summary>
    <Fact>
    Public Sub TextOfNoKnownLanguageIsDetectedAsNoLanguage()
        EnsureClientDatabase()
        Assert.Equal(String.Empty, Invoke("DetectLanguage", "1, 2, 3", False, False))
    End Sub

    <Fact>
    Public Sub UnitsArePackedIntoChunksAndTranslationsSplitByMarkersAndMergedByIndex()
        ' Up to 800 UTF-8 bytes to a chunk, in order; a longer unit is a chunk of its own.
        Dim chunks As ArrayList = CType(Invoke("SplitIntoChunks", New ArrayList From {New String("a"c, 500), New String("b"c, 400), New String("c"c, 300), New String("é"c, 500)}), ArrayList)
        Assert.Equal(New Integer() {500, 700, 500}, chunks.Cast(Of String)().Select(Function(chunk) chunk.Length).ToArray())

        Dim parts As ArrayList = CType(Invoke("SplitByMarkers", "<#0;Hello" & vbCrLf & "P0;<#0;World" & vbCrLf & "P0;<#2;Bye" & vbCrLf & "P2;"), ArrayList)
        Assert.Equal(New Object() {"<#0;Hello" & vbCrLf & "P0;", "<#0;World" & vbCrLf & "P0;", "<#2;Bye" & vbCrLf & "P2;"}, parts.ToArray())
        ' Parts of one index are joined, and an index with no part gives an empty entry.
        Assert.Equal(New Object() {"HelloWorld", "", "Bye"}, CType(Invoke("MergeSegmentsByIndex", parts), ArrayList).ToArray())

        ' The web service call itself needs the service key, an encrypted string.
        Dim hidden As Exception = Assert.Throws(Of NotSupportedException)(Sub() Invoke("CallTranslate", parts, New Languages.LanguageInfo(), New Languages.LanguageInfo(), Nothing))
        Assert.Contains("9bLHHm5qNCBl8BIjxZ9U+A==", hidden.Message)
    End Sub

    <Fact>
    Public Sub TextTooLongForAChunkIsCutAtTheByteLimit()
        ' 500 two-byte characters: the first 400 make 800 UTF-8 bytes.
        Assert.Equal(New String("é"c, 400), Invoke("FindUtf8CutLength", New String("é"c, 500), 0))
    End Sub

    <Fact>
    Public Sub EachSegmentEndsAtItsClosingMarkerEvenWhenItsOpeningHoldsTheSameLetters()
        ' The closing "P0;" is looked for after the opening's first two characters.
        Dim parts As ArrayList = CType(Invoke("SplitByMarkers", "<P0;Hello" & vbCrLf & "P0;<P1;Bye" & vbCrLf & "P1;"), ArrayList)
        Assert.Equal(New Object() {"<P0;Hello" & vbCrLf & "P0;", "<P1;Bye" & vbCrLf & "P1;"}, parts.ToArray())
    End Sub

    <Fact>
    Public Sub AttributesAreWrittenThroughTheAttributeFormatWhichIsAHiddenString()
        Dim document As New HtmlAgilityPack.HtmlDocument()
        document.LoadHtml("<p title='Hello'>text</p>")
        ' A parsed attribute: the character before its value is read from the document's text
        ' and compared with the hidden quote strings.
        Dim hidden As Exception = Assert.Throws(Of NotSupportedException)(Sub() Invoke("WriteAttributes", document.DocumentNode.FirstChild, New StringWriter()))
        Assert.Contains("12966", hidden.Message)
        ' An attribute made in code has no place in the text, so the plain format is asked for.
        Dim made As HtmlAgilityPack.HtmlNode = document.CreateElement("p")
        made.SetAttributeValue("title", "Hello")
        hidden = Assert.Throws(Of NotSupportedException)(Sub() Invoke("WriteAttributes", made, New StringWriter()))
        Assert.Contains("12942", hidden.Message)
    End Sub

    <Fact>
    Public Sub MetaContentAfterTheLanguageMarkerTakesTheTargetLanguageCode()
        Dim document As New HtmlAgilityPack.HtmlDocument()
        document.LoadHtml("<meta name='language' content='en'>")
        Dim meta As HtmlAgilityPack.HtmlNode = document.DocumentNode.FirstChild
        Dim written As New StringWriter()
        written.Write("Page_Language_between_head_tags")
        ' The attributes are then written, and their names pass a culture test on a hidden string.
        Dim hidden As Exception = Assert.Throws(Of NotSupportedException)(Sub() Invoke("AnalyzeNode", meta, written, New ArrayList(), 0, New List(Of TranslationMemoryInfo), 0))
        Assert.Contains("4320", hidden.Message)
        Assert.Equal("fr", meta.GetAttributeValue("content", ""))
    End Sub

    <Fact>
    Public Sub TopicNamesPastTheTrialWordLimitAreLeftAsTheyWere()
        Dim contents As String = WriteFile("toc.hhc", "<html><body><ul><li><object type=""text/sitemap""><param name=""Name"" value=""First""><param name=""Local"" value=""a.htm""></object></ul></body></html>")
        Dim words As Integer = Globals.WordsAddedForTranslation
        Try
            ' An unregistered copy that has used up its 200 words sends no name to translation.
            Globals.WordsAddedForTranslation = 200
            Invoke("TranslateNavigationFile", contents, InFolder("out", "toc.hhc"), Nothing, Nothing)
            Assert.Contains("<param name=""Name"" value=""First"">", File.ReadAllText(InFolder("out", "toc.hhc")))
        Finally
            Globals.WordsAddedForTranslation = words
        End Try
    End Sub

End Class
