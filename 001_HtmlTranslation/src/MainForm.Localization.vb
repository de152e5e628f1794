' Localizes the main form at run time and shows URL translation errors in its status bar.
' ReadFromRegistry reads a one-time language value from the current user's registry key, maps it
' through ParseLanguage and deletes it, and ApplyLanguageCulture turns such a language into thread
' cultures. ChangeLanguage is the main path. It switches the shared culture in
' Globals._currentCultureInfo and checks that the resource strings follow it, rolling back if they
' do not. It then walks the form's controls, context menu and tab pages through LocalizeControl
' and LocalizeToolStripItem to reload their texts from the form's resources. ShowUrlError stores
' the last error in _lastUrlError so the status strip can show it again in the new language.
Imports System.ComponentModel
Imports System.Threading
Imports System.Globalization
Imports Microsoft.Win32
Imports AppResources
Imports TranslationListItems

Partial Public Class MainForm
    Inherits Form

#Region "Private variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Storing the error in _lastUrlError lets the StatusStrip branch of LocalizeControl show it
    ''' again after a language change. An enum value with no case below leaves the text unchanged
    ''' but still turns it red.
    ''' </summary>
    Private Sub ShowUrlError(ByVal urlError As UrlTranslationErrors)
        _lastUrlError = urlError

        Select Case urlError
            Case UrlTranslationErrors.CannotLoadUrl
                tlstrplblBrowserStatus.Text = Strings2.Message22()
            Case UrlTranslationErrors.CheckFirewall
                tlstrplblBrowserStatus.Text = Strings2.Message252()
            Case UrlTranslationErrors.InternetConnectionNotAvailable
                tlstrplblBrowserStatus.Text = Strings2.Message255()
            Case UrlTranslationErrors.InvalidUrl
                tlstrplblBrowserStatus.Text = Strings2.Message121()
            Case UrlTranslationErrors.PdfTranslationNotSupported
                tlstrplblBrowserStatus.Text = Strings2.Message174()
            Case UrlTranslationErrors.TranslationAbortedLanguageNotIdentified
                ' These cases build their text from a shared format string that joins a common
                ' prefix message with a case-specific reason.
                tlstrplblBrowserStatus.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Strings2.Message265(), Strings2.Message122())
            Case UrlTranslationErrors.TranslationAbortedLanguageNotSupported
                tlstrplblBrowserStatus.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Strings2.Message265(), Strings2.Message96())
            Case UrlTranslationErrors.TranslationServerBusy
                tlstrplblBrowserStatus.Text = Strings2.Message266()
            Case UrlTranslationErrors.WebsiteNotResponding
                tlstrplblBrowserStatus.Text = Strings2.Message270()
            Case UrlTranslationErrors.ErrorsOnPage
                tlstrplblBrowserStatus.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Strings2.Message265(), Strings2.Message61())
            Case UrlTranslationErrors.FileNotReadable
                tlstrplblBrowserStatus.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Strings2.Message265(), Strings2.Message75())
            Case UrlTranslationErrors.UnSupportedEncoding
                tlstrplblBrowserStatus.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Strings2.Message265(), Strings2.Message305())
            Case UrlTranslationErrors.SelectProperLanguagesForTranslation
                tlstrplblBrowserStatus.Text = Strings2.Message216()
            Case UrlTranslationErrors.None
                tlstrplblBrowserStatus.Text = String.Empty
        End Select

        ' The colour is set for every case, including None; the empty text is what hides it then.
        tlstrplblBrowserStatus.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Clearing goes through ShowUrlError so that _lastUrlError is reset to None as well, and a
    ''' later relocalization does not bring an old error back.
    ''' </summary>
    Private Sub ClearUrlError()
        ShowUrlError(UrlTranslationErrors.None)
    End Sub

    ''' <summary>
    ''' The key is opened writable (second argument True) because the value is deleted after it is
    ''' read. A missing key or an empty value leaves the current language setting as it is.
    ''' </summary>
    Public Sub ReadFromRegistry()
        Dim strLanguageValue As String = String.Empty
        Dim objRegKey As RegistryKey
        Dim strReg As String = Globals.RegistryKeyPath
        Dim regLang As String = Globals.LanguageValueName
        objRegKey = Registry.CurrentUser.OpenSubKey(strReg, True)


        If IsNothing(objRegKey) Then
            Exit Sub
        End If
        ' GetValue returns the given default "" when the value is absent, which the check below
        ' treats as no request.
        strLanguageValue = CStr(objRegKey.GetValue(regLang, ""))

        If Not String.IsNullOrEmpty(strLanguageValue) Then

            Globals.objGeneralSettings.CurrentLocalizationLanguage = ParseLanguage(strLanguageValue)
            Globals.WriteLog("Language = " & Globals.objGeneralSettings.CurrentLocalizationLanguage)
            ' Deleting the value after applying it makes it a one-time request, so the next start
            ' does not apply it again unless it is written anew.
            objRegKey.DeleteValue(regLang)

            objRegKey.Flush()

        End If
        ' The key is closed on both paths past the null check; the early exit above has no key to
        ' close.
        objRegKey.Close()
    End Sub

    ''' <summary>
    ''' Comparisons ignore case (third argument True), so a value that differs from
    ''' Globals.GermanRegistryText only in letter case still gives GERMAN. Any unmatched text falls
    ''' back to ENGLISH, so callers always get a listed language.
    ''' </summary>
    Private Function ParseLanguage(ByVal regValue As String) As LocalizationLanguages
        If String.Compare(regValue, Globals.EnglishRegistryText, True) = 0 Then
            Return LocalizationLanguages.ENGLISH
        ElseIf String.Compare(regValue, Globals.DutchRegistryText, True) = 0 Then
            Return LocalizationLanguages.DUTCH
        ElseIf String.Compare(regValue, Globals.FrenchRegistryText, True) = 0 Then
            Return LocalizationLanguages.FRENCH
        ElseIf String.Compare(regValue, Globals.GermanRegistryText, True) = 0 Then
            Return LocalizationLanguages.GERMAN
        ElseIf String.Compare(regValue, Globals.ItalianRegistryText, True) = 0 Then
            Return LocalizationLanguages.ITALIAN
        ElseIf String.Compare(regValue, Globals.PolishRegistryText, True) = 0 Then
            Return LocalizationLanguages.POLISH
        ElseIf String.Compare(regValue, Globals.PortugueseRegistryText, True) = 0 Then
            Return LocalizationLanguages.PORTUGUESE
        ElseIf String.Compare(regValue, Globals.SpanishRegistryText, True) = 0 Then
            Return LocalizationLanguages.SPANISH
        Else
            Return LocalizationLanguages.ENGLISH
        End If
    End Function

    ''' <summary>
    ''' Sets both CurrentCulture (number and date formatting) and CurrentUICulture (resource lookup)
    ''' on the calling thread only. It does not update Globals._currentCultureInfo, so
    ''' ApplyCurrentCulture would overwrite these settings.
    ''' </summary>
    Private Sub ApplyLanguageCulture(ByVal lang As LocalizationLanguages)


        Select Case lang

            Case LocalizationLanguages.SPANISH
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.SpanishCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.SpanishCultureName)
            Case LocalizationLanguages.GERMAN
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.GermanCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.GermanCultureName)
            Case LocalizationLanguages.ENGLISH
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.EnglishCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.EnglishCultureName)
            Case LocalizationLanguages.FRENCH
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.FrenchCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.FrenchCultureName)

            Case LocalizationLanguages.ITALIAN
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.ItalianCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.ItalianCultureName)
            Case LocalizationLanguages.POLISH
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.PolishCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.PolishCultureName)
            Case LocalizationLanguages.PORTUGUESE
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.PortugueseCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.PortugueseCultureName)
            Case LocalizationLanguages.DUTCH
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Globals.DutchCultureName)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Globals.DutchCultureName)
            Case Else
                ' CultureInfo("") is the invariant culture, reached only for enum values not
                ' listed above.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("")
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("")
        End Select


    End Sub

    ''' <summary>
    ''' An invalid cultureName makes the CultureInfo constructor throw after the image resource
    ''' cache is released but before any culture is changed.
    ''' </summary>
    Private Sub ChangeLanguage(ByVal cultureName As String)

        ' Dropping the cached resource sets forces later lookups to load the sets for the new
        ' culture.
        AppText.ImageResources.ResourceManager.ReleaseAllResources()
        Dim newCultureInfo As New CultureInfo(cultureName)
        ' The manager reads the resources built for this form's type; the lookups below pass
        ' newCultureInfo explicitly, so they do not depend on the thread culture.
        Dim resources As ComponentResourceManager = New ComponentResourceManager(Me.[GetType]())

        ' Make copies of the old culture before you change it...
        Dim oldCultureInfo As CultureInfo = Globals._currentCultureInfo

        ' Set language for the application resources
        AppText.ImageResources.Culture = newCultureInfo

        ' Saving language for application based on selection in Support Menu
        Globals._currentCultureInfo = newCultureInfo

        ' This must run before the check below, because Strings2.Language_Id is read under the
        ' thread's UI culture. The switch is accepted only when that localized text is a prefix of
        ' the new culture's English name.
        Me.ApplyCurrentCulture()

        ' Update the locale of the help menu
        Globals.HelpMenu.UpdateLocale()

        ' If DS does not allow us to switch to the culture
        ' then get back and terminate method
        If Not Globals._currentCultureInfo.EnglishName.StartsWith(Strings2.Language_Id) Then
            ' DS does not allow us to switch to this culture
            System.Threading.Thread.CurrentThread.CurrentUICulture = oldCultureInfo
            ' The rollback restores the thread cultures, the image resource culture and the help
            ' menu locale, reversing each step of the forward switch.
            System.Threading.Thread.CurrentThread.CurrentCulture = oldCultureInfo
            AppText.ImageResources.Culture = oldCultureInfo
            Globals.HelpMenu.UpdateLocale()
            ' The warning is shown after the old cultures are restored, so its text comes from the
            ' old language.
            DisplayMessage(Strings2.Message189(), Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Warning _
                                            , MessageBoxDefaultButton.Button1)



            ' CurrentLocalizationLanguage is recomputed from the restored culture's English name,
            ' so the saved setting matches the language that is actually active.
            Globals._currentCultureInfo = oldCultureInfo
            Globals.objGeneralSettings.CurrentLocalizationLanguage = Globals.GetCurrentLanguageFromCulture(Globals._currentCultureInfo.EnglishName)

            ' No control text has been touched before this exit, so the whole form stays in the
            ' old language.
            Exit Sub

        End If

        ' Localization - WinFormsLoc
        For Each formControl As Control In Me.Controls

            ' Only the form's top-level controls are visited here; LocalizeControl recurses into
            ' containers.
            LocalizeControl(formControl, resources, newCultureInfo)

        Next

        ' The context menu is not part of Me.Controls, so its items are walked separately.
        For Each menuItem As ToolStripItem In cmnuForListView.Items

            LocalizeToolStripItem(menuItem, resources, newCultureInfo)
        Next

        ' Controls on the tab pages may also be reached through the TabControl branch of
        ' LocalizeControl; localizing them twice sets the same text.
        For Each tabControlObj As Control In tbctrlSiteTranslator.Controls
            For Each tabPageControl As Control In tabControlObj.Controls
                LocalizeControl(tabPageControl, resources, newCultureInfo)

            Next
        Next

        'Reset the tooltips
        GetToolTipComponent().SetToolTip(Me.btnback, Strings2.Message15())
        ' Tooltips are not visited by the walks above, so they are set again from Strings2 under
        ' the new UI culture.
        GetToolTipComponent().SetToolTip(Me.btnforward, Strings2.Message92())
        GetToolTipComponent().SetToolTip(Me.btnHistory, Strings2.Message105())
        GetToolTipComponent().SetToolTip(Me.btnGo, Strings2.Message104())
        GetToolTipComponent().SetToolTip(Me.btnRefresh, Strings2.Message188())

        SetNotifyIconText()

        ' Globals.HelpMenu is dereferenced at the launch menu rebuild below, so that step relies
        ' on InitializeDSAppReg setting it again.
        If Not Globals.HelpMenu Is Nothing Then

            Globals.HelpMenu = Nothing
        End If

        Globals.InitializeDSAppReg()

        ' The separator is removed and then inserted at the index of mnuExit, placing it directly
        ' above the exit item once the launch item is replaced.
        If Not Me._launchMenuSeparator Is Nothing AndAlso Not Me.mnuExit Is Nothing Then
            Me.mnuFile.DropDownItems.Remove(Me._launchMenuSeparator)
            Me.SetLaunchMenuItem(Globals.HelpMenu.GetLaunchToolStripMenuItem())
            Me.mnuFile.DropDownItems.Insert(Me.mnuFile.DropDownItems.IndexOf(Me.mnuExit), Me._launchMenuSeparator)
        End If
        ' so we can show update available menu item when needed
        Me.tbarUpdateAvailable.Visible = _updateAvailable

    End Sub

    ''' <summary>
    ''' Copies the shared Globals culture to both thread cultures, keeping formatting and resource
    ''' lookup on the same language.
    ''' </summary>
    Public Sub ApplyCurrentCulture()
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals._currentCultureInfo
    End Sub

    ''' <summary>
    ''' Branch order matters because TypeOf also matches subclasses. StatusStrip and MenuStrip
    ''' derive from ToolStrip, so they must be tested before the ToolStrip branch or they would lose
    ''' their special handling. Text resources are looked up under the control's Name followed by
    ''' TextResourceSuffix.
    ''' </summary>
    Private Sub LocalizeControl(ByVal control As Control, ByVal resource As ComponentResourceManager, ByVal cultureInfo As CultureInfo)
        ' Status strip texts are rebuilt rather than loaded by name. For example, with 3 items the
        ' total label is formatted from Message283 and the count 3.
        If TypeOf control Is System.Windows.Forms.StatusStrip Then
            Me.statusStripLblSourceFileNameHeader.Text = Strings2.Message77()
            Me.statusStripLblDestinationFolderHeader.Text = resource.GetString(Me.statusStripLblDestinationFolderHeader.Name & TextResourceSuffix, cultureInfo)
            If lvwConversion.Items.Count = 0 Then
                Me.ResetConversionView()
            Else
                UpdateSelectedFilesCount()


                ' Show the total number of documents
                Me.statusStripLblTotalNoOfFiles.Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_STRIP_LBL_TOTAL_NO_OF_FILES_TEXT, Strings2.Message283(), Me.lvwConversion.Items.Count)
            End If

            ' Index 0 is the first tab; only there does the status strip show the selected item's
            ' source.
            If tbctrlSiteTranslator.SelectedIndex = 0 Then

                ' Only in translate tab update the source (first column) of selected item
                If lvwConversion.Items.Count > 0 Then UpdateStatusStripSelectedWebsite()
            Else
                'Reset the status text
                SetStatusText(Strings2.Message186())

            End If

            ' Shows the last URL error again so that it appears in the new language.
            ShowUrlError(_lastUrlError)


        ElseIf TypeOf control Is System.Windows.Forms.MenuStrip Then
            Dim menuStripObj As MenuStrip = CType(control, MenuStrip)
            For Each tlstrip As ToolStripMenuItem In menuStripObj.Items

                LocalizeToolStripItem(tlstrip, resource, cultureInfo)
            Next

        ElseIf TypeOf control Is ListView Then

            If control.Name Is lvwConversion.Name Then
                Me.lvwConversion.Columns(MainListViewColumns.ColSourceFile).Text = Strings2.Message136()
                Me.lvwConversion.Columns(MainListViewColumns.ColDestinationFile).Text = Strings2.Message135()
                Me.lvwConversion.Columns(MainListViewColumns.ColStatus).Text = Strings2.Message138()

                Me.lvwConversion.Columns(MainListViewColumns.ColSourceLanguage).Text = Strings2.Message137()
                Me.lvwConversion.Columns(MainListViewColumns.ColTargetLanguage).Text = Strings2.Message134()
                ' Failed, retry-pending and invalid or unsupported skipped files show the
                ' translation status and the file status joined by the format string. A plain
                ' Skipped item shows only its file status, and any other item shows only its
                ' translation status.
                For i As Integer = 0 To Me.lvwConversion.Items.Count - 1
                    Dim listItemObj As TranslationListViewItem = CType(Me.lvwConversion.Items(i), TranslationListViewItem)

                    If listItemObj.GetTranslationStatus() = TranslationStatus.Failed OrElse _
                        listItemObj.GetTranslationStatus() = TranslationStatus.RetryPending OrElse _
                        listItemObj.GetFileStatus() = Globals.Status.SkippedInvalidPages OrElse _
                        listItemObj.GetFileStatus() = Globals.Status.SkippedUnsupportedLanguagePages OrElse _
                        listItemObj.GetFileStatus() = Globals.Status.SkippedInvalidAndUnsupportedPages Then
                        listItemObj.SubItems(MainListViewColumns.ColStatus).Text = String.Format(STLicensor.common.CoreResources.ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE, Globals.GetTranslationStatusText(listItemObj.GetTranslationStatus()), Globals.GetStatusMessage(listItemObj.GetFileStatus()))
                    ElseIf listItemObj.GetTranslationStatus() = TranslationStatus.Skipped Then
                        listItemObj.SubItems(MainListViewColumns.ColStatus).Text = Globals.GetStatusMessage(listItemObj.GetFileStatus())

                    Else
                        listItemObj.SubItems(MainListViewColumns.ColStatus).Text = Globals.GetTranslationStatusText(listItemObj.GetTranslationStatus())

                    End If
                    ' Only the two marker names are replaced with localized text; real language
                    ' names stay as they are.
                    If listItemObj.GetSourceLanguage().Name = ColumnNames.FolderNotFound Then
                        listItemObj.SubItems(MainListViewColumns.ColSourceLanguage).Text = Strings2.Message160()
                    ElseIf listItemObj.GetSourceLanguage().Name = ColumnNames.SourceFolderEmpty Then
                        listItemObj.SubItems(MainListViewColumns.ColSourceLanguage).Text = Strings2.Message125()
                    End If
                Next
            End If
        ElseIf TypeOf control Is TableLayoutPanel Then
            For Each ctrl As Control In control.Controls
                LocalizeControl(ctrl, resource, cultureInfo)
            Next
        ElseIf TypeOf control Is Button Then
            ' The translate button's text depends on its current mode, so
            ' UpdateTranslateButtonMode sets it again instead of reading the resource file.
            If control.Name = Me.btnSaveSummaryAndTranslate.Name Then
                If _translateButtonMode = TranslateButtonMode.ExportSummary Then
                    UpdateTranslateButtonMode(TranslateButtonMode.ExportSummary)
                Else
                    UpdateTranslateButtonMode(TranslateButtonMode.Translate)
                End If


            Else
                control.Text = resource.GetString(control.Name & TextResourceSuffix, cultureInfo)
            End If
        ElseIf TypeOf control Is CheckBox Then
            control.Text = resource.GetString(control.Name & TextResourceSuffix, cultureInfo)

        ElseIf TypeOf control Is Label Then
            control.Text = resource.GetString(control.Name & TextResourceSuffix, cultureInfo)

        ElseIf TypeOf control Is ToolStrip Then
            Dim tlstrip As ToolStrip = CType(control, ToolStrip)
            For i As Integer = 0 To tlstrip.Items.Count - 1
                ' The update-available button is never touched. ApplyResources sets only the item itself,
                ' so drop-down buttons are walked separately to reach their children.
                If Not tlstrip.Items(i).Name = UpdateAvailableItemName Then
                    resource.ApplyResources(tlstrip.Items(i), tlstrip.Items(i).Name, cultureInfo)
                    If TypeOf tlstrip.Items(i) Is ToolStripDropDownButton Then
                        LocalizeToolStripItem(tlstrip.Items(i), resource, cultureInfo)
                    End If
                End If
            Next
        ElseIf TypeOf control Is ComboBox Then

        ElseIf TypeOf control Is GroupBox Then

            ' A GroupBox gets its own caption from resources and then has each child localized.
            control.Text = resource.GetString(control.Name & TextResourceSuffix, cultureInfo)
            For Each childControl As Control In control.Controls
                LocalizeControl(childControl, resource, cultureInfo)
            Next

        ElseIf TypeOf control Is TabControl Then
            ' This loops over tbctrlSiteTranslator rather than the control passed in, so any
            ' TabControl that reaches this branch relocalizes that one tab control.
            For Each tabPage As Control In tbctrlSiteTranslator.Controls

                tabPage.Text = resource.GetString(tabPage.Name & TextResourceSuffix, cultureInfo)
                For Each childControl As Control In tabPage.Controls
                    LocalizeControl(childControl, resource, cultureInfo)
                Next
            Next

        Else
            ' This class of Controls are assigned resources that have the same name 
            For Each childControl As Control In control.Controls
                ' Plain containers get no text of their own here; only their children are
                ' localized.
                LocalizeControl(childControl, resource, cultureInfo)
            Next
        End If
        ' These lines run at the end of every call, recursive ones included, so they repeat many
        ' times per language change and set the same text each time.
        mnuEnterSerialNumber.Text = Strings2.Message54()
        mnuDeactivateST.Text = Strings2.Message46()
        ApplyResourceForNotifyIcon()


    End Sub

    ''' <summary>
    ''' Apply Culture info specific resources to the ToolStripItem
    ''' </summary>
    Private Sub LocalizeToolStripItem(ByVal toolStripItem As ToolStripItem, ByVal resource As ComponentResourceManager, ByVal cultureInfo As CultureInfo)
        ' ApplyResources sets every localized property stored under the item's name, then
        ' drop-down children are walked recursively. A drop-down button reached from the ToolStrip
        ' branch has this applied twice, with the same result.
        resource.ApplyResources(toolStripItem, toolStripItem.Name, cultureInfo)
        ' Check if you are working with ToolStripMenuItem 
        If TypeOf toolStripItem Is ToolStripMenuItem Then
            Dim parentItem As ToolStripMenuItem = CType(toolStripItem, ToolStripMenuItem)

            For Each menuItem As ToolStripItem In parentItem.DropDownItems
                LocalizeToolStripItem(menuItem, resource, cultureInfo)

            Next

        End If
        If TypeOf toolStripItem Is ToolStripDropDownButton Then
            Dim parentItem As ToolStripDropDownButton = CType(toolStripItem, ToolStripDropDownButton)

            For Each menuItem As ToolStripItem In parentItem.DropDownItems
                LocalizeToolStripItem(menuItem, resource, cultureInfo)

            Next

        End If
    End Sub

#End Region

End Class
