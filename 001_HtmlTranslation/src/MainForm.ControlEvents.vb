Imports GoogleTranslateAPI.Net20
Imports HtmlHelp.ChmDecoding
Imports System.IO
Imports System.Runtime.InteropServices
Imports UtilityClasses
Imports Core.Net20

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "Fields"


    Private _webNavigatingBack As Boolean
    ''' <summary>
    ''' Index of the list item being translated, or -1 for none.
    ''' </summary>
    Private _currentTranslationItem As Integer

    Friend WithEvents HistoryMenu As HistoryForm
#End Region


#Region "Form events"

    ''' <summary>
    ''' Invokes the event handler function for the select all mnu item
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnSelectAllClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSelectAll.Click

        SelectAllItems()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the Unselect all mnu item 
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnUnselectAllClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuUnselectAll.Click

        ClearSelection()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the check mnu item 
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnCheckClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCheck.Click

        CheckSelectedItems()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the uncheck mnu item 
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnUncheckClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuUncheck.Click

        UncheckSelectedItems()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the remove mnu item
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnRemoveClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRemove.Click

        RemoveSelectedItems()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the remove all mnu item
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnRemoveAllClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRemoveAll.Click

        ClearAllItems()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the retranslate mnu item
    ''' in the listview context menu
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnRetranslateClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRetranslate.Click

        ' Uses the first selected item. The menu must only be used with a selection, since
        ' SelectedItems(0) throws when nothing is selected.
        Dim item As TranslationListItems.TranslationListViewItem = CType(lvwConversion.SelectedItems(0), TranslationListItems.TranslationListViewItem)

        StartFileOrFolderTranslation(item.GetSourceFile(), item.GetTranslatedFile())

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the file translation tbar button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnAddFilesClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarFileToTranslate.Click

        PromptForSourceFiles()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the directory translation tbar button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub tbarFolderToTranslate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarFolderToTranslate.Click

        BrowseSourceFolder()

    End Sub

    ''' <summary>
    ''' Checks for the combo selection whether the userselection is upward or downward from keyboard
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnFromLanguageKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbxFromLanguage.KeyDown
        If Not cbxFromLanguage.SelectedItem Is Nothing Then

            Dim sourceLanguageInfo As Languages.LanguageInfo = CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
            Dim destinationLanguageInfo As Languages.LanguageInfo
            If e.KeyCode = Keys.Down Then

                ' At the last or first item there is no neighbour to look at, so the key is left
                ' to the combo's default handling.
                If (cbxFromLanguage.SelectedIndex >= cbxFromLanguage.Items.Count - 1) Then
                    Return
                End If

                destinationLanguageInfo = CType(cbxFromLanguage.Items(cbxFromLanguage.SelectedIndex + 1), Languages.LanguageInfo)
            ElseIf e.KeyCode = Keys.Up Then
                If cbxFromLanguage.SelectedIndex = 0 Then
                    Return
                End If

                destinationLanguageInfo = CType(cbxFromLanguage.Items(cbxFromLanguage.SelectedIndex - 1), Languages.LanguageInfo)
            Else
                Return
            End If

            Dim previousSelectedIndex As Integer = cbxFromLanguage.SelectedIndex

            ' Items with an Id of 0 or less are placeholder rows that must not be selected. Moving
            ' two steps from the current index skips the single placeholder next to it.
            If (destinationLanguageInfo.Id <= 0) Then
                If (e.KeyCode = Keys.Down) Then

                    cbxFromLanguage.SelectedIndex = cbxFromLanguage.SelectedIndex + 2
                ElseIf (e.KeyCode = Keys.Up) Then
                    cbxFromLanguage.SelectedIndex = cbxFromLanguage.SelectedIndex - 2
                End If
                e.Handled = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the from languagae selection change
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnFromLanguageChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxFromLanguage.SelectedIndexChanged
        If cbxFromLanguage.SelectedItem Is Nothing Then
            Return
        End If

        Dim sourceLanguageSelected As Languages.LanguageInfo = CType(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)

        ' Only real languages (Id 1 or more) are remembered, so a placeholder can always be
        ' undone.
        If sourceLanguageSelected.Id >= 1 Then
            _lastValidFromLanguage = sourceLanguageSelected
        End If

        If (sourceLanguageSelected.Id <= 0) Then

            ' Selecting a placeholder reverts to the last real language. This raises
            ' SelectedIndexChanged again, and that pass takes the Else branch. If no real language
            ' was picked yet, the selection becomes Nothing and the early return ends the second
            ' pass.
            cbxFromLanguage.SelectedItem = _lastValidFromLanguage
        Else

            OnFromLanguageChanged()

        End If

    End Sub

    ''' <summary>
    ''' Checks for the combo selection whether the userselection is upward or downward from keyboard
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnToLanguageKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbxToLanguage.KeyDown
        If Not cbxToLanguage.SelectedItem Is Nothing Then

            Dim targetLanguageInfo As Languages.LanguageInfo = CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)
            Dim destinationLanguageInfo As Languages.LanguageInfo
            If e.KeyCode = Keys.Down Then

                If (cbxToLanguage.SelectedIndex >= cbxToLanguage.Items.Count - 1) Then
                    Return
                End If

                destinationLanguageInfo = CType(cbxToLanguage.Items(cbxToLanguage.SelectedIndex + 1), Languages.LanguageInfo)
            ElseIf e.KeyCode = Keys.Up Then
                If cbxToLanguage.SelectedIndex = 0 Then
                    Return
                End If

                destinationLanguageInfo = CType(cbxToLanguage.Items(cbxToLanguage.SelectedIndex - 1), Languages.LanguageInfo)
            Else
                Return
            End If

            Dim previousSelectedIndex As Integer = cbxToLanguage.SelectedIndex

            If (destinationLanguageInfo.Id <= 0) Then
                If (e.KeyCode = Keys.Down) Then

                    cbxToLanguage.SelectedIndex = cbxToLanguage.SelectedIndex + 2
                ElseIf (e.KeyCode = Keys.Up) Then
                    cbxToLanguage.SelectedIndex = cbxToLanguage.SelectedIndex - 2
                End If
                e.Handled = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the to language selection change
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub cbxToLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxToLanguage.SelectedIndexChanged
        If cbxToLanguage.SelectedItem Is Nothing Then
            Return
        End If


        Dim targetLanguageSelected As Languages.LanguageInfo = CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo)

        Dim languageChanged As Boolean

        ' The change is measured against the previous real target before _lastValidToLanguage is
        ' overwritten below. With no previous target, any choice counts as a change.
        If Not IsNothing(_lastValidToLanguage) Then
            If targetLanguageSelected.Id <> _lastValidToLanguage.Id Then
                languageChanged = True
            Else
                languageChanged = False
            End If
        Else
            languageChanged = True
        End If

        If targetLanguageSelected.Id >= 1 Then
            _lastValidToLanguage = targetLanguageSelected
        End If

        If (targetLanguageSelected.Id <= 0) Then

            ' A placeholder target is replaced by the last real target, the same way as the source
            ' combo.
            cbxToLanguage.SelectedItem = _lastValidToLanguage
        Else
            OnToLanguageChanged()

            ' Destination paths are rebuilt and every file re-checked only on the files tab (index
            ' 0), and only when the target differs from both the previous selection and
            ' _previousTargetLanguage. _previousTargetLanguage.Id is read here, so it has to be
            ' assigned before a real target is picked on that tab.
            If (languageChanged AndAlso tbctrlSiteTranslator.SelectedIndex = 0 AndAlso _previousTargetLanguage.Id <> targetLanguageSelected.Id) Then
                UpdateDestinationFilePath()
                SetAllChecked(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Invokes the event handler function for Tranlation Memory toolbar item
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnTranslationMemoryClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarTranslationMemory.Click

        DisplayTranslationMemoryForm()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for Words to Exclude toolbar item
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub tbarWordsToExclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarWordsToExclude.Click

        OpenExclusionDialog(TokenType.Word)

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for Tags to Exclude toolbar item
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnTagFilterClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarTagsToExclude.Click

        OpenExclusionDialog(TokenType.Tag)

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the settings toolbar item
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnSettingsClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarSettings.Click

        DisplaySettingsForm()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the files translation button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub tbarTranslate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarTranslate.Click

        ' Tab 0 holds the file and folder list and tab 1 the web page. Any other tab index does
        ' nothing. The languages come from _translationInput, not directly from the combos.
        If tbctrlSiteTranslator.SelectedIndex = 0 Then

            HandleTranslateClick(True)
        ElseIf tbctrlSiteTranslator.SelectedIndex = 1 Then

            Dim inputForUrl As New Globals.TranslationInputForUrl
            inputForUrl.SourceLanguageInfo = _translationInput.FromLanguageInfo
            inputForUrl.TargetLanguageInfo = _translationInput.ToLanguageInfo
            inputForUrl.Url = cbxUrl.Text

            TranslateUrlButtonClick(inputForUrl)
        End If
    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the files translation Cancel button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnStopClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarStop.Click
        ' Behaves like the translate button, except files are handled with False. The URL branch
        ' is identical to the translate button's.
        If tbctrlSiteTranslator.SelectedIndex = 0 Then

            HandleTranslateClick(False)
        ElseIf tbctrlSiteTranslator.SelectedIndex = 1 Then

            Dim inputForUrl As New Globals.TranslationInputForUrl
            inputForUrl.SourceLanguageInfo = _translationInput.FromLanguageInfo
            inputForUrl.TargetLanguageInfo = _translationInput.ToLanguageInfo
            inputForUrl.Url = cbxUrl.Text

            TranslateUrlButtonClick(inputForUrl)
        End If

    End Sub

    Private Sub OnSaveSummaryClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        BuildSummaryReport()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the help tbar button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnHelpTopicsClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarHelp.Click

        ShowHelpTopics()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the buy now tbar button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnBuyNowClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBuyNow.Click

        CheckRegistrationAndReminder()

    End Sub

    ''' <summary>
    ''' Invokes the event handler function for the update available tbar button
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>
    Private Sub OnCheckUpdateClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarUpdateAvailable.Click

        Globals.HelpMenu.CheckForUpdate()

    End Sub

    Private Sub OnActivateClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarActivate.Click

        ' While a translation is running, the user is asked to stop it first. The code continues
        ' only if _cancelRequested is set after the prompt.
        If _currentOperation = TranslationOperation.Translate Then
            ConfirmStopTranslation(String.Format(AppResources.Strings2.Message241(), ""))
            If Not _cancelRequested Then
                Return
            End If
        End If

        OpenSerialKeyDialog()

    End Sub

    ''' <summary>
    ''' Event that gets called when Summary And Translate button is clicked.
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    ''' <remarks></remarks>

    Private Sub OnSaveSummaryAndTranslateClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSummaryAndTranslate.Click

        ' The button's caption picks the action. The SaveSummary test ignores case, while the
        ' Message286 test is case-sensitive. Any other caption translates with False, so the
        ' captions in AppResources must match these strings.
        If (String.Compare(btnSaveSummaryAndTranslate.Text, AppResources.Strings2.SaveSummary(), True) = 0) Then
            BuildSummaryReport()
        ElseIf (String.Compare(btnSaveSummaryAndTranslate.Text, AppResources.Strings2.Message286()) = 0) Then
            HandleTranslateClick(True)
        Else
            HandleTranslateClick(False)
        End If

    End Sub

    Private Sub OnClearListClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearList.Click

        ClearAllItems()

    End Sub

    Private Sub OnColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwConversion.ColumnClick


        ' Sorting and toggling are blocked while a translation runs, because item order and check
        ' state are in use.
        If _currentOperation = TranslationOperation.Translate Then
            Return
        End If

        'if user clicks on checkbox
        If e.Column = 0 Then

            If lvwConversion.Items.Count > 0 Then
                If (_allChecked) Then
                    SetAllChecked(False)
                Else
                    SetAllChecked(True)
                End If
                Return
            End If
        Else

            Dim HeaderClicked As ColumnHeader = lvwConversion.Columns(e.Column)
            Dim sortDirection As SortOrder

            ' _sortAscending holds whether the current sort column is ascending. A first click on any
            ' column sorts ascending, and another click on the same column flips the direction.
            If _sortColumn Is Nothing Then
                sortDirection = SortOrder.Ascending
                _sortAscending = True
            Else
                If HeaderClicked.Equals(_sortColumn) Then
                    If _sortAscending Then

                        sortDirection = SortOrder.Descending
                        _sortAscending = False
                    Else
                        sortDirection = SortOrder.Ascending
                        _sortAscending = True
                    End If
                Else
                    sortDirection = SortOrder.Ascending
                    _sortAscending = True
                End If

                'if column clicked clear icon from previous one
                If _sortColumnIndex <> 0 Then

                    Dim lvcol As ImageHandler.LVCOLUMN
                    lvcol = ImageHandler.RemoveSortIcon(_sortColumnIndex)

                    ' LVM_SETCOLUMN (4122, LVM_FIRST + 26) is sent straight to the native list
                    ' view to change the header image, which the ListView class does not expose.
                    NativeInterop.DiskSpaceChecker.SendMessage(lvwConversion.Handle.ToInt32(), LVM_SETCOLUMN, _sortColumnIndex, lvcol)
                End If
            End If

            _sortColumn = HeaderClicked

            If sortDirection = System.Windows.Forms.SortOrder.Ascending Then

                'To insert an icon to a column
                Dim lvcol As ImageHandler.LVCOLUMN
                lvcol = ImageHandler.AssignSortIcon(ImageHandler.ArrowType.UpArrow, 0)

                NativeInterop.DiskSpaceChecker.SendMessage(lvwConversion.Handle.ToInt32(), LVM_SETCOLUMN, e.Column, lvcol)

            Else

                'To insert an icon to a column
                Dim lvcol As ImageHandler.LVCOLUMN
                lvcol = ImageHandler.AssignSortIcon(ImageHandler.ArrowType.DownArrow, 0)

                NativeInterop.DiskSpaceChecker.SendMessage(lvwConversion.Handle.ToInt32(), LVM_SETCOLUMN, e.Column, lvcol)

            End If

            ' Columns 1 and 3 sort on subitems 6 and 7 rather than on the text shown. Columns 2, 4
            ' and 5 sort on their own text.
            If e.Column = 1 Then
                lvwConversion.ListViewItemSorter = New UtilityClasses.ListItemSorter(SortType.NormalString, sortDirection, MainListViewColumns.ColForSortingSourceFileNames)
            ElseIf e.Column = 3 Then
                lvwConversion.ListViewItemSorter = New UtilityClasses.ListItemSorter(SortType.NormalString, sortDirection, MainListViewColumns.ColForSortingDestinationFileNames)
            ElseIf (e.Column = 2 Or e.Column = 4 Or e.Column = 5) Then
                lvwConversion.ListViewItemSorter = New UtilityClasses.ListItemSorter(SortType.NormalString, sortDirection, e.Column)
            ElseIf e.Column = 0 Then
                lvwConversion.ListViewItemSorter = New UtilityClasses.ListItemSorter(SortType.ByStatus, sortDirection, e.Column)
            End If
            lvwConversion.Sort()

            ' The previous sort column's alignment is reset to Left when a different column takes
            ' over.
            If e.Column <> _sortColumnIndex AndAlso _sortColumnIndex <> 0 Then
                lvwConversion.Columns(_sortColumnIndex).TextAlign = Windows.Forms.HorizontalAlignment.Left
            End If
            _sortColumnIndex = e.Column
        End If

    End Sub



    Private Sub OnColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvwConversion.ColumnWidthChanged
        Dim measureGraphics As Graphics
        'Temporarily store a graphics object for measure text size in pixels
        measureGraphics = Graphics.FromHwnd(lvwConversion.Handle())

        ' The minimum width is the header text width plus 11 px. For example, text measuring 52.6
        ' px gives CInt 53, so the minimum is 64. Column 0 is fixed at 40.
        Dim minimumColumnWidth As Integer = CInt(measureGraphics.MeasureString(lvwConversion.Columns(e.ColumnIndex).Text, Font).Width()) + 11
        If e.ColumnIndex = 0 Then
            minimumColumnWidth = 40
        End If
        If lvwConversion.Columns(e.ColumnIndex).Width < minimumColumnWidth Then
            ' Setting Width here raises ColumnWidthChanged again. The second pass finds the width
            ' at the minimum and changes nothing.
            lvwConversion.Columns(e.ColumnIndex).Width = minimumColumnWidth
        End If

        'Clear objects from memory

        If (Not IsNothing(measureGraphics)) Then
            measureGraphics.Dispose()
            measureGraphics = Nothing
        End If
    End Sub

    Private Sub OnColumnWidthChanging(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles lvwConversion.ColumnWidthChanging
        Dim measureGraphics As Graphics
        'Temporarily store a graphics object for measure text size in pixels
        measureGraphics = Graphics.FromHwnd(lvwConversion.Handle())

        Dim minimumColumnWidth As Integer = CInt(measureGraphics.MeasureString(lvwConversion.Columns(e.ColumnIndex).Text, Font).Width()) + 11
        If e.ColumnIndex = 0 Then
            minimumColumnWidth = 40
        End If
        If e.NewWidth < minimumColumnWidth Then
            e.NewWidth = minimumColumnWidth
            ' Cancel stops the drag from going below the minimum width.
            e.Cancel = True
            measureGraphics.Dispose()
        Else
            If (Not IsNothing(measureGraphics)) Then
                measureGraphics.Dispose()
                measureGraphics = Nothing
            End If
        End If
    End Sub

    Private Sub OnConversionContextKey(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwConversion.KeyDown
        If (e.KeyCode = Keys.Apps) AndAlso (lvwConversion.SelectedItems.Count > 0) Then

            ' The Apps key has no mouse position, so the menu opens at a fixed offset (100, 10)
            ' from the first selected item.
            Dim pointOfItem As Point = lvwConversion.SelectedItems(0).Position
            pointOfItem.X += 100
            pointOfItem.Y += 10

            cmnuForListView.Show(lvwConversion, pointOfItem)
        End If
    End Sub

    Private Sub OnItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)

        Dim conversionListItem As TranslationListItems.TranslationListViewItem
        conversionListItem = CType(e.Item, TranslationListItems.TranslationListViewItem)

        Dim itemTranslationStatus As TranslationStatus = conversionListItem.GetTranslationStatus()

        'if already translation started
        If ((_currentOperation = TranslationOperation.Translate) And (e.Item.Index = _currentTranslationItem) And
            (itemTranslationStatus <> TranslationStatus.PartialCompletion) And (itemTranslationStatus <> TranslationStatus.Completed)) Then

            ' The handler is detached while the current item is re-checked, because setting
            ' Checked raises ItemChecked again and would re-enter this method.
            RemoveHandler lvwConversion.ItemChecked, AddressOf OnItemChecked

            ' A value of -1 means no item is being translated, so nothing is re-checked.
            If (_currentTranslationItem <> -1) And (Not IsNothing(lvwConversion.Items(_currentTranslationItem))) Then
                lvwConversion.Items(_currentTranslationItem).Checked = True
            End If

            AddHandler lvwConversion.ItemChecked, AddressOf OnItemChecked

        Else
            If e.Item.Checked Then

                UpdateSelectAllState(True)

                If _currentOperation = TranslationOperation.Translate Then
                    ' Checking an item during a translation adds one unit to the overall progress
                    ' maximum, so newly checked files are counted.
                    pbarOverAllProgress.Maximum += 1
                End If
            Else
                UpdateSelectAllState(False)
                If ((_currentOperation = TranslationOperation.Translate) AndAlso (pbarOverAllProgress.Maximum > 0)) Then

                    Dim item As TranslationListItems.TranslationListViewItem = CType(e.Item, TranslationListItems.TranslationListViewItem)
                    ' Only items not yet Completed or PartialCompletion are taken off the maximum,
                    ' so finished work keeps its share of the bar.
                    If (item.GetTranslationStatus() <> TranslationStatus.PartialCompletion) AndAlso (item.GetTranslationStatus() <> TranslationStatus.Completed) Then
                        pbarOverAllProgress.Maximum -= 1
                    End If
                End If

            End If
        End If

        ' Saving the profile is offered only when a named profile is active.
        If Not String.IsNullOrEmpty(Globals.activeProfile.Name) Then
            SetSaveProfileEnabled(True)
        End If

        UpdateSelectedFilesCount()
    End Sub

    Private Sub OnConversionMouseDown(ByVal e As System.Object, ByVal o As System.Windows.Forms.MouseEventArgs) Handles lvwConversion.MouseClick
        If o.Button = Windows.Forms.MouseButtons.Left Then

            Dim p_ht_Hit As Windows.Forms.ListViewHitTestInfo
            Dim v_n_ColumnIndex As Integer

            p_ht_Hit = lvwConversion.HitTest(o.Location)

            If (Not p_ht_Hit.Item Is Nothing) AndAlso (Not p_ht_Hit.SubItem Is Nothing) Then

                v_n_ColumnIndex = p_ht_Hit.Item.SubItems.IndexOf(p_ht_Hit.SubItem)

                ' Underlined subitems act as links. Column 1 opens the destination file and column
                ' 3 the translated file. DarkViolet marks a link as visited.
                If v_n_ColumnIndex < 5 AndAlso p_ht_Hit.SubItem.Font.Underline Then
                    Dim partialFileName As String
                    Dim item As TranslationListItems.TranslationListViewItem

                    Select Case v_n_ColumnIndex
                        Case 1
                            item = CType(p_ht_Hit.Item, TranslationListItems.TranslationListViewItem)
                            partialFileName = item.GetDestinationFile()
                        Case 3
                            item = CType(p_ht_Hit.Item, TranslationListItems.TranslationListViewItem)
                            partialFileName = item.GetTranslatedFile()
                        Case Else
                            partialFileName = String.Empty
                    End Select
                    p_ht_Hit.SubItem.ForeColor = Color.DarkViolet
                    OpenFile(partialFileName)

                Else
                    ' The status column (5) is a link only for these statuses, and each one opens
                    ' the matching reminder, settings or help.
                    If (v_n_ColumnIndex = 5) Then

                        Dim extendedItem As TranslationListItems.TranslationListViewItem = CType(p_ht_Hit.Item, TranslationListItems.TranslationListViewItem)

                        If extendedItem.GetTranslationStatus() = TranslationStatus.LimitExceed Then
                            ShowTrialReminder(extendedItem.GetSourceLanguage(), extendedItem.GetTargetLanguage())
                            p_ht_Hit.SubItem.ForeColor = Color.DarkViolet
                        ElseIf extendedItem.GetTranslationStatus() = TranslationStatus.PartialCompletion Then
                            CheckRegistrationAndReminder()
                            p_ht_Hit.SubItem.ForeColor = Color.DarkViolet
                        ElseIf (extendedItem.GetTranslationStatus() = TranslationStatus.Skipped) AndAlso (extendedItem.GetFileStatus() = Globals.Status.FilterNotSupported) Then
                            DisplaySettingsForm()
                            p_ht_Hit.SubItem.ForeColor = Color.DarkViolet
                        ElseIf (extendedItem.GetTranslationStatus() = TranslationStatus.Failed) AndAlso (extendedItem.GetFileStatus() = Globals.Status.UnSupportedEncoding) Then
                            Globals.HelpMenu.OpenHelp(Application.StartupPath, "", Me)
                            p_ht_Hit.SubItem.ForeColor = Color.DarkViolet
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub OnConversionMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwConversion.MouseMove


        Dim hitInfo As Windows.Forms.ListViewHitTestInfo

        hitInfo = lvwConversion.HitTest(e.Location)

        ' The hand cursor is shown only over underlined (link) subitems.
        If (Not hitInfo Is Nothing) AndAlso (Not hitInfo.SubItem Is Nothing) AndAlso hitInfo.SubItem.Font.Underline Then

            lvwConversion.Cursor = Cursors.Hand
        Else

            lvwConversion.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub OnSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwConversion.SelectedIndexChanged

        ' Selection changes are ignored during a translation so the statistics and status bar are
        ' not redrawn mid-run.
        If _currentOperation = TranslationOperation.Translate Then
            Return
        End If

        UpdateSelectedFilesCount()

        If (lvwConversion.SelectedItems.Count > 0) Then

            Dim item As TranslationListItems.TranslationListViewItem = CType(lvwConversion.SelectedItems(0), TranslationListItems.TranslationListViewItem)

            ' The status bar keeps its previous text when the item has no destination file.
            If (Not String.IsNullOrEmpty(item.GetDestinationFile())) Then

                statusStripLblSourceFileName.Text = item.GetDestinationFile()

            End If
        End If

        PopulateLanguagesInStatusBar()

    End Sub

#End Region


#Region "URL translation event functions"

    Private Sub OnOpenDestinationClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statusStripLblDestinationFolder.Click

        OpenSourceFolder(Globals.objGeneralSettings.DestinationFolder)

    End Sub

    Private Sub OnGoClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click


        NavigateFromAddressBar()

    End Sub

    Private Sub OnBackNavigationClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click

        ' Back, forward, refresh and Ctrl+Enter all clear Globals.translateUrl before navigating.
        Globals.translateUrl = False

        _webNavigatingBack = True

        webBrowser.GoBack()

    End Sub

    Private Sub OnForwardNavigationClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnforward.Click
        Globals.translateUrl = False

        _isFirstRun = True

        webBrowser.GoForward()

    End Sub

    Private Sub OnHistoryClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHistory.Click


        ' A new history form is created on every click.
        HistoryMenu = New HistoryForm

        HistoryMenu.Height = 220

        HistoryMenu.Width = 250
        HistoryMenu.TopMost = True
        Dim LeftBotomPoint As New Point(btnHistory.Location.X, btnHistory.Location.Y + btnHistory.Height)
        HistoryMenu.Show()
        HistoryMenu.BringToFront()
        ' Location is set after Show, because before Show a form with the default StartPosition
        ' ignores the Location it was given. The point is the button's bottom-left corner
        ' converted to screen coordinates.
        HistoryMenu.Location = pnlUrlToolbar.PointToScreen(LeftBotomPoint)
    End Sub


    Private Sub OnRefreshPageClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        Globals.translateUrl = False

        SetProgressVisibility(Progress.ProgressStage.Start, ProgressBarStyle.Continuous, True)
        ' Refresh runs only when a real page is loaded, not for an empty or about:blank browser.
        If Not IsNothing(Me.webBrowser.Url) AndAlso Not Me.webBrowser.Url.Equals("about:blank") Then
            Me.webBrowser.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Starts Url translation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnTranslateUrlClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUrlTranslate.Click

        Dim inputForUrl As New Globals.TranslationInputForUrl

        inputForUrl.SourceLanguageInfo = _translationInput.FromLanguageInfo
        inputForUrl.TargetLanguageInfo = _translationInput.ToLanguageInfo
        inputForUrl.Url = cbxUrl.Text

        TranslateUrlButtonClick(inputForUrl)
    End Sub

    Private Sub OnUrlKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbxUrl.KeyDown
        Try
            ' Ctrl+Enter has to be tested before plain Enter, since the Enter branch would match
            ' it as well.
            If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Control Then
                Dim input As String = cbxUrl.Text.Trim().ToString()
                If Not input.StartsWith("http://") Then
                    input = "http://www." & input.Replace("http://", String.Empty).Replace("www.", String.Empty).Replace("www", String.Empty)

                End If
                cbxUrl.Text = input
                ' The Uri is built only to validate the text. A malformed address throws here,
                ' before any navigation, and is reported as CannotLoadUrl.
                Dim url As Uri = New Uri(input)


                Globals.translateUrl = False


                ClearUrlError()

                webBrowser.Navigate(cbxUrl.Text)

            ElseIf e.KeyCode = Keys.Enter Then
                NavigateFromAddressBar()
            End If

        Catch ex As Exception
            ShowUrlError(UrlTranslationErrors.CannotLoadUrl)
        End Try
    End Sub

    Private Sub OnUrlTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxUrl.TextChanged
        UpdateGoRefreshButtons()
        UpdateUrlButtonsEnabled()

    End Sub

    Private Sub webBrowser_CanGoBackChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles webBrowser.CanGoBackChanged
        ' Keeps the back button enabled only while the browser has history to go back to.
        btnback.Enabled = webBrowser.CanGoBack()
    End Sub

    Private Sub UpdateForwardButtonState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles webBrowser.CanGoForwardChanged
        ' Keeps the forward button enabled only while the browser can go forward.
        btnforward.Enabled = webBrowser.CanGoForward()
    End Sub
#End Region


End Class
