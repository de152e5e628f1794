Imports System.IO
Imports System.Threading
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' The local database through the program's own classes, against the Firebird server that
''' .ci/firebird.sh starts. As at the program's start, the client database in the data store is
''' made from the script shipped beside the executable when it is missing.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    Private Shared ReadOnly ScriptPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, STR_WORKINGDB_NAME)

    Public Sub New()
        EnsureClientDatabase()
        UrlTranslation.DeleteBrowsingHistory()
        UrlTranslation.DeleteFileUrlMappings()
        TranslationHistory.DeleteTranslatedFileHistory()
        RemoveTestLanguages()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveTestLanguages()
    End Sub

    <Fact>
    Public Sub UrlHistoryIsAddedCountedListedAndDeleted()
        UrlTranslation.AddHistoryRecordInDB("http://localhost/a.html", 1, 2)
        UrlTranslation.AddHistoryRecordInDB("http://localhost/b.html", 1, 3)
        Assert.Equal(2, UrlTranslation.GetHistoryCount())

        Using form As New HistoryForm()
            Dim items As ListView.ListViewItemCollection = DirectCast(form.Controls.Find("lvwHistory", True)(0), ListView).Items
            Assert.Equal(New String() {"http://localhost/b.html", "http://localhost/a.html"}, items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray())
        End Using

        UrlTranslation.DeleteBrowsingHistory()
        Assert.Equal(0, UrlTranslation.GetHistoryCount())
    End Sub

    <Fact>
    Public Sub UrlMappingIsFoundOnlyForItsFileAndLanguagePair()
        UrlTranslation.AddMapping("http://localhost/a.html", "/tmp/out/a.html", 1, 2)
        Assert.Equal("http://localhost/a.html", UrlTranslation.GetMappedUrl("/tmp/out/a.html", 1, 2))
        Assert.Equal("", UrlTranslation.GetMappedUrl("/tmp/out/a.html", 1, 3))

        UrlTranslation.DeleteFileUrlMappings()
        Assert.Equal("", UrlTranslation.GetMappedUrl("/tmp/out/a.html", 1, 2))
    End Sub

    <Fact>
    Public Sub EngineFindsTheTranslationItKeptForItsLanguagePair()
        Dim engineType As Type = GetType(Languages.LanguageInfo).Assembly.GetType("HtmlTranslation.FileTranslator", True)
        Dim source As New Languages.LanguageInfo()
        source.Initialize(9001, "Testish", "tt", False, False)
        Dim target As New Languages.LanguageInfo()
        target.Initialize(9002, "Otherish", "ot", False, False)
        Dim engine As Object = Activator.CreateInstance(engineType, source, target)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

        engineType.GetMethod("SaveStoredTranslation", flags).Invoke(engine, New Object() {"Good morning", "Bonjour"})
        Assert.Equal("Bonjour", engineType.GetMethod("FindStoredTranslation", flags).Invoke(engine, New Object() {"Good morning"}))
        Assert.Equal("", engineType.GetMethod("FindStoredTranslation", flags).Invoke(engine, New Object() {"Good evening"}))
    End Sub

    <Fact>
    Public Sub TranslationHistoryIsInsertedSelectedCountedAndDeleted()
        Dim firstId As Long = TranslationHistory.AddTranslationHistory("/tmp/in/x.htm", "/tmp/out/x.htm")
        Dim secondId As Long = TranslationHistory.AddTranslationHistory("/tmp/in/y.htm", "/tmp/out/y.htm")
        Assert.True(secondId > firstId)

        Dim records As DataTable = TranslationHistory.GetHistoryRecords()
        Assert.Equal(New String() {"/tmp/in/y.htm", "/tmp/in/x.htm"}, records.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("SourcePath"))).ToArray())
        Assert.Equal("/tmp/out/y.htm", CStr(records.Rows(0)("DestinationPath")))
        Assert.Equal(2, TranslationHistory.GetFileHistoryCount())

        TranslationHistory.DeleteTranslatedFileHistory()
        Assert.Equal(0, TranslationHistory.GetFileHistoryCount())
    End Sub

    <Fact>
    Public Sub LanguagePairKeepsItsId()
        Dim pairId As Long = MainForm.GetLanguagePairId("English-French")
        Assert.Equal(pairId, MainForm.GetLanguagePairId("English-French"))
        Assert.NotEqual(pairId, MainForm.GetLanguagePairId("English-German"))
    End Sub

    <Fact>
    Public Sub LanguagesAreStoredAndLookedUp()
        Dim count As Integer = Languages.Language.RetrieveLanguagesCount()
        Dim language As New Languages.LanguageInfo
        language.Initialize(9001, "Testish", "tt", True, False)
        Languages.Language.Add(language)
        language.Initialize(9002, "Otherish", "ot", False, False)
        Languages.Language.Add(language)
        ' Adding a language with a stored id updates its row.
        language.Initialize(9002, "Otherish", "ot", True, True)
        Languages.Language.Add(language)
        Assert.Equal(count + 2, Languages.Language.RetrieveLanguagesCount())

        Dim row As DataRow = Languages.Language.RetrieveAllLanguages().Select(STR_ID & " = 9002")(0)
        Assert.Equal("Otherish", CStr(row(STR_LANGUAGENAME)))
        Assert.Equal("ot", CStr(row(STR_LANGUAGECODE)))
        Assert.True(CBool(row(STR_ISPURCHASED)) AndAlso CBool(row(STR_IS_EXPIRED)))

        Assert.Equal(9001, Languages.Language.GetLanguageInfoFromName("TESTISH").Id)
        Assert.Equal("Testish", Languages.Language.GetLanguageNameFromCode("tt"))
        Assert.Equal("zz", Languages.Language.GetLanguageNameFromCode("zz"))

        Dim found As Languages.LanguageInfo
        Assert.True(Languages.Language.IsLanguageSupported("Testish", Languages.LanguageType.Source, found))
        Assert.Equal("tt", found.Code)
        Assert.False(Languages.Language.IsLanguageSupported("Otherish", Languages.LanguageType.Source))
        Assert.False(Languages.Language.IsLanguageSupported("Unknownish", Languages.LanguageType.Source))
    End Sub

    <Fact>
    Public Sub BingLanguagesComeFromTheService()
        Languages.Language.InitializeLanguagesSupportedByBingAsync()
        For attempt As Integer = 1 To 100
            If Languages.Language.IsLanguageSupportedByBingTranslationService("French") Then Exit For
            Thread.Sleep(100)
        Next
        Assert.Equal("fr", Languages.Language.GetLanguageCodeForBing("french"))
        Assert.Equal("German", Languages.Language.GetLanguageNameFromBingLangCode("de"))
        Assert.False(Languages.Language.IsLanguageSupportedByBingTranslationService("Unknownish"))
    End Sub

    <Fact>
    Public Sub ClientDatabaseIsCreatedFromTheScriptAndKeptOnUpgrade()
        Dim database As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".fdb")
        MainForm.UpdateClientDB(database, ScriptPath, False)
        Assert.True(File.Exists(database))
        Try
            Using connection As New FbConnection(DatabaseManager.ConnectionString(database))
                connection.Open()
                Using command As New FbCommand("INSERT INTO LANGUAGES (ID, LANGUAGENAME, LANGUAGECODE, ISPURCHASED, ISEXPIRED) VALUES (1, 'English', 'en', TRUE, FALSE)", connection)
                    command.ExecuteNonQuery()
                End Using
            End Using

            MainForm.UpdateClientDB(database, ScriptPath, True)

            Using connection As New FbConnection(DatabaseManager.ConnectionString(database))
                connection.Open()
                Using command As New FbCommand("SELECT COUNT(*) FROM LANGUAGES", connection)
                    Assert.Equal(1, CInt(command.ExecuteScalar()))
                End Using
            End Using
        Finally
            FbConnection.ClearAllPools()
            FbConnection.DropDatabase(DatabaseManager.ConnectionString(database))
        End Try
    End Sub

    Private Shared Sub RemoveTestLanguages()
        Using connection As New FbConnection(DatabaseManager.ConnectionString())
            connection.Open()
            Using command As New FbCommand("DELETE FROM LANGUAGES WHERE ID IN (9001, 9002)", connection)
                command.ExecuteNonQuery()
            End Using
            Using command As New FbCommand("DELETE FROM GOOGLETRANSLATIONS WHERE SYSTEMSOURCELANGUAGEID = 9001", connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
