Imports System.Reflection

''' <summary>
''' The dialogs that the main form opens: each is opened under Xvfb and what it changes is read
''' afterwards. Saving the settings and every step of the translation memory editor stop at a
''' hidden string; the tests say where.
''' </summary>
Public Class DialogsTests

    ''' <summary>
    ''' Clicks a button of a dialog that is shown modally by the code under test, as soon as it is
    ''' open; before that, prepare gets the dialog.
    ''' </summary>
    Private Shared Sub AnswerDialog(ByVal formName As String, ByVal prepare As Action(Of Form), ByVal buttonName As String)
        Dim timer As New Timer()
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms(formName)
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                   timer.Stop()
                                   prepare(dialog)
                                   FindControl(Of Button)(dialog, buttonName).PerformClick()
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function FindControl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub TokenEditDialogAddsWordsThroughFindTokensFormOnlyOnOk()
        Globals.activeProfile = New Profile_Old()
        Dim saved As Profile_Old = Globals.activeProfile.Clone()

        Using dialog As New TokenEditor.TokenEditDialog(TokenType.Word)
            dialog.Show()
            AnswerDialog("FindTokensForm", Sub(f) FindControl(Of TextBox)(f, "tbxInput").Text = " Contoso ", "btnOK")
            FindControl(Of Button)(dialog, "btnAdd").PerformClick()
            FindControl(Of Button)(dialog, "btnOK").PerformClick()
        End Using
        Assert.Equal(New String() {"Contoso"}, Globals.activeProfile.WordList.Select(Function(token) token.Value).ToArray())
        Assert.False(Globals.activeProfile.Equals(saved))

        ' A tag is stored as <name>; Cancel leaves the profile as it was.
        Using dialog As New TokenEditor.TokenEditDialog(TokenType.Tag)
            dialog.Show()
            AnswerDialog("FindTokensForm", Sub(f) FindControl(Of TextBox)(f, "tbxInput").Text = "code", "btnOK")
            FindControl(Of Button)(dialog, "btnAdd").PerformClick()
            Assert.Equal("<code>", DirectCast(FindControl(Of ListBox)(dialog, "lbxTokens").Items(0), Token).Value)
            FindControl(Of Button)(dialog, "btnCancel").PerformClick()
        End Using
        Assert.Empty(Globals.activeProfile.TagList)
    End Sub

    <Fact>
    Public Sub TranslatePromptDialogReturnsTheChosenAction()
        Using dialog As New TranslatePrompt.TranslatePromptDialog("a.htm")
            dialog.Show()
            Assert.Contains("a.htm", FindControl(Of Label)(dialog, "lblMessage").Text)
            FindControl(Of Button)(dialog, "btnOverwrite").PerformClick()
            Assert.Equal(TranslationModels.ExistingFileAction.Overwrite, dialog.PromptOptionsValue)
            FindControl(Of CheckBox)(dialog, "chbxDoForAll").Checked = True
            FindControl(Of Button)(dialog, "btnSkip").PerformClick()
            Assert.Equal(TranslationModels.ExistingFileAction.SkipAll, dialog.PromptOptionsValue)
            FindControl(Of Button)(dialog, "btnCancel").PerformClick()
            Assert.Equal(TranslationModels.ExistingFileAction.Cancel, dialog.PromptOptionsValue)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayAddedLanguagesFormListsTheLanguagesGiven()
        Using form As New DisplayAddedLanguagesForm()
            Dim languages As ListBox = FindControl(Of ListBox)(form, "lbxLanguages")
            languages.Items.Add("Basque")
            languages.Items.Add("Welsh")
            form.Show()
            Assert.Equal(New String() {"Basque", "Welsh"}, languages.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Replace All refuses both rows, because each new source text exists already; the results
    ''' window lists them, and selecting its second row selects that row of the searched list.
    ''' </summary>
    <Fact>
    Public Sub TranslationResultsFormSelectsTheRefusedRowInTheSearchedList()
        Dim english As New Languages.LanguageInfo()
        english.Initialize(1, "English", "en", False, False)
        Dim french As New Languages.LanguageInfo()
        french.Initialize(2, "French", "fr", False, False)
        Dim entries As New UtilityClasses.FlickerFreeListView()
        For Each pair As String() In {New String() {"Hello A", "Bonjour A"}, New String() {"Hello B", "Bonjour B"}, New String() {"Hi A", "Salut A"}, New String() {"Hi B", "Salut B"}}
            Dim item As New DeleteListItems.DeleteListViewItem()
            item.Text = pair(0)
            item.SubItems.Add(pair(1))
            entries.Items.Add(item)
        Next

        Dim listed As String() = Nothing
        Using form As New FindAndReplaceForm(entries, New UtilityClasses.FlickerFreeListView(), english, french)
            form.Controls.Add(entries)
            form.Show()
            FindControl(Of TextBox)(form, "tbxFindText").Text = "Hello"
            FindControl(Of TextBox)(form, "tbarReplaceText").Text = "Hi"
            AnswerDialog("TranslationResultsForm", Sub(results)
                                      Dim rows As ListView = FindControl(Of ListView)(results, "lvwResults")
                                      listed = rows.Items.Cast(Of ListViewItem)().Select(Function(row) row.Text).ToArray()
                                      rows.Items(1).Selected = True
                                  End Sub, "btnClose")
            FindControl(Of Button)(form, "btnReplaceAll").PerformClick()
        End Using
        Assert.Equal(New String() {"Hello A", "Hello B"}, listed)
        Assert.Equal(New Integer() {1}, entries.SelectedIndices.Cast(Of Integer)().ToArray())
        Assert.Equal("Hello B", entries.Items(1).Text)
    End Sub

    ''' <summary>
    ''' The new settings are in force at once; writing the settings file stops at the hidden file
    ''' name (offset 1232).
    ''' </summary>
    <Fact>
    Public Sub SettingsDialogAppliesTheSettingsAndStopsAtTheHiddenFileName()
        Dim previous As Settings = Globals.objGeneralSettings
        Try
            Using dialog As New SettingsDialog()
                dialog.Show()
                FindControl(Of TextBox)(dialog, "tbxDestinationFolder").Text = "/tmp/out"
                FindControl(Of CheckBox)(dialog, "chbxChm").Checked = False
                FindControl(Of RadioButton)(dialog, "rbtnProxy").Checked = True
                FindControl(Of TextBox)(dialog, "tbxProxyAddress").Text = "localhost"
                FindControl(Of NumericUpDown)(dialog, "nudProxyPort").Value = 3128
                FindControl(Of ComboBox)(dialog, "cbxLanguage").SelectedIndex = LocalizationLanguages.GERMAN
                Dim ex As Exception = Assert.Throws(Of NotSupportedException)(Sub() FindControl(Of Button)(dialog, "btnOK").PerformClick())
                Assert.Contains("1232", ex.Message)
            End Using
            Dim settings As Settings = Globals.objGeneralSettings
            Assert.Equal("/tmp/out", settings.DestinationFolder)
            Assert.False(settings.CurrentFileSettings.TranslateChm)
            Assert.True(settings.CurrentFileSettings.TranslateHtm)
            Assert.Equal(ConnectionType.Proxy, settings.CurrentConnectionType)
            Assert.Equal("localhost", settings.CurrentProxySettings.IPAddress)
            Assert.Equal(3128, settings.CurrentProxySettings.Port)
            Assert.Equal(LocalizationLanguages.GERMAN, settings.CurrentLocalizationLanguage)
        Finally
            Globals.objGeneralSettings = previous
        End Try
    End Sub

    ''' <summary>
    ''' The settings file holds the proxy password encrypted for the user, and reads it back; a
    ''' file that still holds it in clear text reads as before.
    ''' </summary>
    <Fact>
    Public Sub ProxyPasswordIsWrittenEncryptedAndReadBack()
        Dim settings As New Settings("")
        settings.CurrentProxySettings.Password = "Secret42"
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Settings))
        Dim file As New IO.StringWriter()
        serializer.Serialize(file, settings)
        Assert.DoesNotContain("Secret42", file.ToString())
        Dim read As Settings = DirectCast(serializer.Deserialize(New IO.StringReader(file.ToString())), Settings)
        Assert.Equal("Secret42", read.CurrentProxySettings.Password)
        Dim oldFile As String = Text.RegularExpressions.Regex.Replace(file.ToString(), "<ProtectedPassword>.*</ProtectedPassword>", "<Password>Secret42</Password>")
        Assert.Equal("Secret42", DirectCast(serializer.Deserialize(New IO.StringReader(oldFile)), Settings).CurrentProxySettings.Password)
    End Sub

    ''' <summary>
    ''' A symbol typed with a shifted digit key gives back the digits typed before it.
    ''' </summary>
    <Fact>
    Public Sub NumberBoxTakesBackOnlyTheSymbolTyped()
        Using form As New Form()
            Dim box As New UtilityClasses.NumericTextBox()
            form.Controls.Add(box)
            form.Show()
            box.Text = "12"
            box.Text = "12*"
            Assert.Equal("12", box.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Picking an entry while an earlier one is still selected asks for the entry picked only.
    ''' </summary>
    <Fact>
    Public Sub HistoryListAsksToTranslateOnlyTheEntryPicked()
        EnsureClientDatabase()
        Dim asked As New List(Of String)
        Using form As New HistoryForm()
            AddHandler form.TranslateUrl, Sub(source, target, url) asked.Add(url)
            form.Show()
            Dim history As ListView = FindControl(Of ListView)(form, "lvwHistory")
            history.Items.Clear()
            history.Items.Add(New UtilityClasses.CustomHistoryListViewItem With {.Text = "http://localhost/a.html"})
            history.Items.Add(New UtilityClasses.CustomHistoryListViewItem With {.Text = "http://localhost/b.html"})
            history.Items(0).Selected = True
            ' A click on the second entry leaves the first and selects the second.
            history.Items(0).Selected = False
            history.Items(1).Selected = True
        End Using
        Assert.Equal(New String() {"http://localhost/a.html", "http://localhost/b.html"}, asked.ToArray())
    End Sub

    ''' <summary>
    ''' Listing the memory of a pair stops at the hidden name of its stored procedure.
    ''' </summary>
    <Fact>
    Public Sub TranslationMemoryFormStopsAtTheHiddenProcedureName()
        Dim english As New Languages.LanguageInfo()
        english.Initialize(1, "English", "en", False, False)
        Dim french As New Languages.LanguageInfo()
        french.Initialize(2, "French", "fr", False, False)
        ' Windows Forms hands an exception of the Load event to Application.ThreadException.
        Dim failure As Exception = Nothing
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
        AddHandler Application.ThreadException, handler
        Try
            Using form As New TranslationMemoryForm(english, french)
                form.Show()
            End Using
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        Assert.Contains("OjWNoQgI42c8NecpJsrINBgqMN+y8jrI", failure.Message)
    End Sub

End Class
