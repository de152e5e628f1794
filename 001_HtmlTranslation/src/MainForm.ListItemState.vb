' Manages the translation list view of the main form: it exports a status report, selects and
' resets rows, opens source files and folders through the shell, decides which context-menu
' commands are enabled, checks the language setup before a translation and counts or toggles the
' check marks. Every row is treated as a TranslationListViewItem, which carries the translation
' status, file status, target language and file paths next to the visible sub-items. Most enable
' rules share two gates: tab index 1 of tbctrlSiteTranslator turns the list commands off, and
' _currentOperation being Translate blocks edits. Methods that touch rows from a worker thread
' re-enter themselves on the UI thread through Invoke with a matching delegate. CountCheckedItems
' can call SetAllChecked, which in turn refreshes _allChecked and the column icon through
' UpdateSelectAllState.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports UtilityClasses.MessageBoxExLib
Imports TranslationListItems
Imports AppResources

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

    ''' <summary>
    ''' Builds the report in memory, one line per row in list order, then writes it in one go. Each
    ''' line holds three double-quoted fields: the value from GetDestinationFile, the value from
    ''' GetTranslatedFile and the status column text. For example, two rows give two lines, and an
    ''' empty list writes an empty file.
    ''' </summary>
    Private Sub SaveReport(ByVal strPath As String)

        Dim strOriginCSV As String
        Dim strTranslatedCSV As String
        Dim strStatus As String
        Dim strFinalStr As New StringBuilder
        Dim index As Integer = 0

        For index = 0 To lvwConversion.Items.Count - 1
            strOriginCSV = DirectCast((lvwConversion.Items(index)), TranslationListViewItem).GetDestinationFile()
            strTranslatedCSV = DirectCast((lvwConversion.Items(index)), TranslationListViewItem).GetTranslatedFile()
            ' The status is taken as the text shown in the column, not as the stored
            ' TranslationStatus value, so the report matches what the user sees.
            strStatus = lvwConversion.Items(index).SubItems(MainListViewColumns.ColStatus).Text
            strFinalStr.AppendFormat("""{0}"",""{1}"",""{2}""" + Environment.NewLine, strOriginCSV, strTranslatedCSV, strStatus)
        Next

        Dim Sw As StreamWriter
        ' The StreamWriter constructor that takes only a path creates the file or overwrites an
        ' existing one.
        Sw = New StreamWriter(strPath)
        Sw.Write(strFinalStr.ToString())
        Sw.Close()

    End Sub

#Region " Select Item "

    ''' <summary>
    ''' Makes the given row the only selected row and scrolls it into view. When the index is at or
    ''' beyond the item count, the current selection is still cleared but nothing is selected.
    ''' </summary>
    Private Sub SelectItem(ByVal intIndex As Integer)

        If Me.InvokeRequired = True Then

            '' The selection of the ListView item can be changed 
            '' only by the main thread. Hence the following:
            Dim d As New IndexHandler(AddressOf SelectItem)

            ' Invoke blocks the calling thread until the UI thread has run this same method with
            ' the same index.
            Me.Invoke(d, New Object() {intIndex})

        Else

            ' BeginUpdate and EndUpdate keep the list from repainting between clearing the old
            ' selection and setting the new one.
            lvwConversion.BeginUpdate()

            If Not IsNothing(lvwConversion.SelectedItems) Then
                lvwConversion.SelectedItems.Clear()
            End If

            If lvwConversion.Items.Count > intIndex Then
                lvwConversion.Items(intIndex).Selected = True
                lvwConversion.Items(intIndex).EnsureVisible()
            End If

            lvwConversion.EndUpdate()

        End If

    End Sub

#End Region

#Region " Open Source Folder And File "

    ''' <summary>
    ''' If the directory is missing, a message is shown. Otherwise a shell process is started on the
    ''' parent directory of strPath, and after a short wait the last path segment is typed as
    ''' keystrokes into whichever window has focus.
    ''' </summary>
    Private Sub OpenSourceFolder(ByVal strPath As String)

        If Not Directory.Exists(strPath) Then

            DisplayMessage(String.Format(Strings2.Message48(), strPath), Strings2.Message163(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        Else

            Try
                ' One looked-up string in the path is replaced with another before the path is
                ' split into its parent directory and its name.
                strPath = strPath.Replace(StringResources.StringLookup.GetString(10796), StringResources.StringLookup.GetString(3856))
                Dim objFileInfo As New FileInfo(strPath)
                Dim objStartInfo As New ProcessStartInfo(StringResources.StringLookup.GetString(45144))
                objStartInfo.WindowStyle = ProcessWindowStyle.Normal
                objStartInfo.UseShellExecute = True
                objStartInfo.FileName = objFileInfo.Directory.FullName
                objStartInfo.Verb = StringResources.StringLookup.GetString(45172)

                Try
                    Process.Start(objStartInfo)
                    ' The 500 ms pause gives the new window time to appear and take focus. If it
                    ' is slower than that, the keystrokes go to whatever window has focus instead.
                    Thread.Sleep(500)
                    ' Braces make SendKeys type its command characters (+ ^ % ~ ( ) { } [ ]) as they are.
                    SendKeys.SendWait(System.Text.RegularExpressions.Regex.Replace(objFileInfo.Name, "[+^%~(){}\[\]]", "{$0}"))
                Catch ex As Exception
                    ' The exception is rethrown with its message unchanged, because the outer
                    ' handler decides what to do by comparing that message text.
                    Throw New Exception(ex.Message, ex)
                End Try

            Catch ex As Exception
                ' Only an exception whose message equals one particular looked-up string leads to
                ' the Shell fallback with the path appended. Any other exception is swallowed
                ' without feedback.
                If ex.Message = StringResources.StringLookup.GetString(45184) Then
                    Shell(StringResources.StringLookup.GetString(45330) & strPath, AppWinStyle.MinimizedFocus)
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens the file by passing its path to Process.Start, so the shell's file association decides
    ''' the program. A missing file shows a message, and a start failure uses the same
    ''' message-matched Shell fallback as OpenSourceFolder.
    ''' </summary>
    Private Sub OpenFile(ByVal strFilePath As String)

        If Not File.Exists(strFilePath) Then

            DisplayMessage(String.Format(Strings2.Message73(), strFilePath), Strings2.Message162(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        Else

            Try
                Process.Start(strFilePath)
            Catch ex As Exception
                If ex.Message = StringResources.StringLookup.GetString(45184) Then
                    Shell(StringResources.StringLookup.GetString(45330) & strFilePath, AppWinStyle.MinimizedFocus)
                End If
            End Try

        End If

    End Sub

#End Region

#Region " Update Context Menu Items "

    ''' <summary>
    ''' Sets Enabled on each context-menu item from its predicate. Nothing here keeps the menu
    ''' current on its own, so the state reflects only the moment of the call. Paired items, such as
    ''' Open Original File and Open Source Folder, always share one predicate.
    ''' </summary>
    Private Sub UpdateMenuState()

        ''Translate
        If CanAddFiles() = True Then
            cmnuAddFiles.Enabled = True
            cmnuAddFolder.Enabled = True
        Else
            cmnuAddFiles.Enabled = False
            cmnuAddFolder.Enabled = False
        End If

        '' Open Original File
        If CanOpenOriginalFile() = True Then
            cmnuOpenOriginalFile.Enabled = True
            cmnuOpenSourceFolder.Enabled = True
        Else
            cmnuOpenOriginalFile.Enabled = False
            cmnuOpenSourceFolder.Enabled = False
        End If

        '' Open Translated File
        If CanOpenTranslatedFile() = True Then
            cmnuOpenTranslatedFile.Enabled = True
            cmnuCopyTranslatedFileTo.Enabled = True
        Else
            cmnuOpenTranslatedFile.Enabled = False
            cmnuCopyTranslatedFileTo.Enabled = False
        End If

        '' Remove
        If CanRemove() = True Then
            cmnuRemove.Enabled = True
        Else
            cmnuRemove.Enabled = False
        End If

        '' Remove All Files
        If CanRemoveAll() = True Then
            cmnuRemoveAll.Enabled = True
        Else
            cmnuRemoveAll.Enabled = False
        End If

        '' Check
        If CanCheck() = True Then
            cmnuCheck.Enabled = True
        Else
            cmnuCheck.Enabled = False
        End If

        '' Uncheck
        If CanUncheck() = True Then
            cmnuUncheck.Enabled = True
        Else
            cmnuUncheck.Enabled = False
        End If

        ''Select All
        If CanSelectAll() = True Then
            cmnuSelectAll.Enabled = True
        Else
            cmnuSelectAll.Enabled = False
        End If

        ''UnSelect All
        If CanUnselectAll() = True Then
            cmnuUnselectAll.Enabled = True
        Else
            cmnuUnselectAll.Enabled = False
        End If

        ''ReTranslate
        If PerformReTranslate() = True Then
            cmnuRetranslate.Enabled = True
        Else
            cmnuRetranslate.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Adding files is blocked only while a translation is running. Unlike the other predicates, it
    ''' ignores which tab is active.
    ''' </summary>
    Private Function CanAddFiles() As Boolean

        '' Return false if translation is already in process 
        If _currentOperation = TranslationOperation.Translate Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' True when the list is not on tab 1 and at least one row is selected. The selected row's
    ''' status plays no part.
    ''' </summary>
    Private Function CanOpenOriginalFile() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    Return True

                End If

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Only the first selected row is examined. It must have status Completed or PartialCompletion
    ''' and a non-Nothing translated file path. For example, if the first selected row is Pending,
    ''' the result is False even when another selected row is Completed.
    ''' </summary>
    Private Function CanOpenTranslatedFile() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    Dim strDestinationFolder As String = objGeneralSettings.DestinationFolder
                    Dim eStatus As TranslationStatus = DirectCast((lvwConversion.SelectedItems(0)), TranslationListViewItem).GetTranslationStatus()

                    Select Case eStatus
                        Case TranslationStatus.Completed, TranslationStatus.PartialCompletion

                            If IsNothing(DirectCast((lvwConversion.SelectedItems(0)), TranslationListViewItem).GetTranslatedFile()) = False Then

                                Return True

                            End If

                    End Select

                End If

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' True when no translation is running and not every row is selected. For example, 3 of 5 rows
    ''' selected gives True and 5 of 5 gives False. When SelectedItems is Nothing, it returns True
    ''' without checking the operation.
    ''' </summary>
    Private Function CanSelectAll() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If _currentOperation <> TranslationOperation.Translate Then

                    If lvwConversion.SelectedItems.Count <> lvwConversion.Items.Count Then

                        Return True

                    End If

                End If

            Else
                Return True
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' True when at least one row is selected and no translation is running.
    ''' </summary>
    Private Function CanUnselectAll() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    If _currentOperation <> TranslationOperation.Translate Then

                        Return True

                    End If

                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any selected row is unchecked, so Check stays enabled while at least
    ''' one selected row would change. For example, with two selected rows, one checked and one not,
    ''' the result is True.
    ''' </summary>
    Private Function CanCheck() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    If _currentOperation <> TranslationOperation.Translate Then

                        For index As Integer = 0 To lvwConversion.SelectedItems.Count - 1
                            Dim item_files As TranslationListViewItem = DirectCast(lvwConversion.SelectedItems(index), TranslationListViewItem)
                            If item_files.Checked = False Then
                                Return True
                            End If
                        Next

                    End If

                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Mirror of CanCheck: returns True as soon as any selected row is checked.
    ''' </summary>
    Private Function CanUncheck() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    If _currentOperation <> TranslationOperation.Translate Then

                        For index As Integer = 0 To lvwConversion.SelectedItems.Count - 1
                            Dim item_files As TranslationListViewItem = DirectCast(lvwConversion.SelectedItems(index), TranslationListViewItem)
                            If item_files.Checked = True Then
                                Return True
                            End If
                        Next

                    End If

                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' True when at least one row is selected, no translation is running and the list is not on tab
    ''' 1.
    ''' </summary>
    Private Function CanRemove() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count > 0 Then

                    If _currentOperation <> TranslationOperation.Translate Then

                        Return True

                    End If

                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Unlike CanRemove, this needs no selection: any row is enough, provided no translation is
    ''' running and the tab is not 1.
    ''' </summary>
    Private Function CanRemoveAll() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If _currentOperation <> TranslationOperation.Translate Then

                Return True

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Retranslate needs exactly one selected row whose status is anything but Pending, and no
    ''' translation running. This predicate does not check the active tab.
    ''' </summary>
    Private Function PerformReTranslate() As Boolean

        If lvwConversion.Items.Count > 0 Then

            If IsNothing(lvwConversion.SelectedItems) = False Then

                If lvwConversion.SelectedItems.Count = 1 Then

                    If _currentOperation <> TranslationOperation.Translate Then

                        Dim eTranslateStatus As TranslationStatus = DirectCast((lvwConversion.SelectedItems(0)), TranslationListViewItem).GetTranslationStatus()
                        If eTranslateStatus <> TranslationStatus.Pending Then

                            Return True

                        End If

                    End If

                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Scans every row and returns True at the first one whose translation status is not Pending.
    ''' It returns False on tab 1, on an empty list or while translating.
    ''' </summary>
    Private Function HasFinishedItems() As Boolean

        If Me.tbctrlSiteTranslator.SelectedIndex = 1 Then
            Return False
        End If

        If lvwConversion.Items.Count > 0 Then

            If _currentOperation <> TranslationOperation.Translate Then

                For intItemIndex = 0 To lvwConversion.Items.Count - 1
                    Dim objItem As TranslationListViewItem = DirectCast(lvwConversion.Items(intItemIndex), TranslationListViewItem)
                    Dim TranslatedStatus As TranslationStatus = objItem.GetTranslationStatus()
                    If TranslatedStatus <> TranslationStatus.Pending Then
                        Return True
                    End If
                Next

            End If

        End If

        Return False
    End Function

#End Region

#Region " Reset All Status "

    ''' <summary>
    ''' Puts every row back to Pending, both in its stored translation and file status and in the
    ''' status text, and restores black, regular styling on the status and destination columns. The
    ''' early exit on an empty list comes before BeginUpdate, so no update is left open.
    ''' </summary>
    Private Sub ResetAllItems()

        If Me.InvokeRequired = True Then

            '' The status of the ListView item can be updated 
            '' only by the main thread. Hence the following:
            Me.Invoke(New MethodInvoker(AddressOf ResetAllItems))

        Else

            If lvwConversion.Items.Count <= 0 Then

                Exit Sub

            End If

            lvwConversion.BeginUpdate()

            For intIndex As Integer = 0 To lvwConversion.Items.Count - 1

                With DirectCast(lvwConversion.Items(intIndex), TranslationListViewItem)
                    .SubItems(MainListViewColumns.ColStatus).ForeColor = Drawing.Color.Black
                    ' A new Font built from the current one with FontStyle.Regular drops any bold
                    ' or other style set when the status was shown.
                    .SubItems(MainListViewColumns.ColStatus).Font = New Drawing.Font(.SubItems(MainListViewColumns.ColStatus).Font, FontStyle.Regular)
                    ' The text, the translation status and the file status are all set to Pending
                    ' together, so the displayed text and the stored states agree.
                    .SubItems(MainListViewColumns.ColStatus).Text = GetTranslationStatusText(TranslationStatus.Pending)
                    .SetTranslationStatus(TranslationStatus.Pending)
                    .SetFileStatus(Status.Pending)
                    .SubItems(MainListViewColumns.ColDestinationFile).ForeColor = Drawing.Color.Black
                    .SubItems(MainListViewColumns.ColDestinationFile).Font = New Drawing.Font(.SubItems(MainListViewColumns.ColDestinationFile).Font, FontStyle.Regular)
                End With

            Next

            ' The status strip is refreshed after all rows are reset and before the list repaints.
            UpdateStatusStripSelectedWebsite()

            lvwConversion.EndUpdate()

        End If

    End Sub

#End Region

#Region " Reset Status "

    ''' <summary>
    ''' Resets a single row the same way as ResetAllItems, and also stamps the currently selected
    ''' target language onto that row. The caller must pass an index inside the list. An empty list
    ''' returns at once.
    ''' </summary>
    Private Sub ResetItem(ByVal intIndex As Integer)

        If Me.InvokeRequired = True Then

            '' The status of the ListView item can be updated 
            '' only by the main thread. Hence the following:
            Dim d As New ItemIndexHandler(AddressOf ResetItem)

            Me.Invoke(d, intIndex)

        Else

            If lvwConversion.Items.Count <= 0 Then

                Exit Sub

            End If

            lvwConversion.BeginUpdate()

            Dim objItem As TranslationListViewItem = DirectCast(lvwConversion.Items(intIndex), TranslationListViewItem)

            objItem.SubItems(MainListViewColumns.ColStatus).ForeColor = Drawing.Color.Black
            objItem.SubItems(MainListViewColumns.ColStatus).Font = New Drawing.Font(objItem.SubItems(MainListViewColumns.ColStatus).Font, FontStyle.Regular)
            objItem.SubItems(MainListViewColumns.ColStatus).Text = GetTranslationStatusText(TranslationStatus.Pending)
            objItem.SetTranslationStatus(TranslationStatus.Pending)
            objItem.SetFileStatus(Status.Pending)
            objItem.SubItems(MainListViewColumns.ColDestinationFile).ForeColor = Drawing.Color.Black
            objItem.SubItems(MainListViewColumns.ColDestinationFile).Font = New Drawing.Font(objItem.SubItems(MainListViewColumns.ColDestinationFile).Font, FontStyle.Regular)

            ' The target language is only overwritten when the target combo box has a selection,
            ' so the row keeps its old language otherwise.
            If Not IsNothing(cbxToLanguage.SelectedItem) Then
                objItem.SubItems(MainListViewColumns.ColTargetLanguage).Text = cbxToLanguage.SelectedItem.ToString
                objItem.SetTargetLanguage(CType(cbxToLanguage.SelectedItem, Languages.LanguageInfo))
            End If

            lvwConversion.EndUpdate()

        End If

    End Sub

#End Region

#Region " Confirm Translation Setup "

    ''' <summary>
    ''' Runs a series of gates and returns False at the first one that fails; it returns True only
    ''' when all pass. The gates are: a non-empty file list (offering to add files), both languages
    ''' chosen with valid ids, different source and target (offering another target), and finally
    ''' AllowTranslation.
    ''' </summary>
    Private Function ConfirmTranslationSetup() As Boolean

        If lvwConversion.Items.Count <= 0 Then

            ' The custom buttons are registered on the wrapper before Show. Only the button mapped
            ' to DialogResult.OK leads on to the file prompt.
            MessageBoxExWrapper.AddButton(Strings2.Message7(), DialogResult.OK, False)
            MessageBoxExWrapper.AddButton(Strings2.Message20(), DialogResult.Cancel, True)

            If MessageBoxExWrapper.Show(Me, Strings2.Message276(), Strings2.Message8(), MessageBoxButtons.OK, MessageBoxIcon.Information) = DialogResult.OK Then
                If Not PromptForSourceFiles() Then
                    Return False
                End If
                ' After files are picked, the list is rebuilt so that the later steps see the new
                ' rows.
                RefreshFileList(False)
            Else
                Return False
            End If

        End If

        If IsNothing(cbxFromLanguage.SelectedItem) OrElse IsNothing(cbxToLanguage.SelectedItem) Then
            DisplayMessage(Strings2.Message216(), Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' This check reads the source language stored on _translationInput, not the combo box
        ' selection.
        If Not IsPositiveIndex(_translationInput.FromLanguageInfo.Id) Then
            DisplayMessage(Strings2.Message216(), Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        Dim objFromLanguage As Languages.LanguageInfo = DirectCast(cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
        Dim objToLanguage As Languages.LanguageInfo = DirectCast(cbxToLanguage.SelectedItem, Languages.LanguageInfo)

        If objFromLanguage.Id = objToLanguage.Id Then

            Using frmSelectLanguage As New SelectTranslationLanguageForm()

                ' The candidates are every target language except the source and any whose name
                ' starts with a looked-up prefix.
                For Each objLanguage As Languages.LanguageInfo In cbxToLanguage.Items
                    If objLanguage.Id <> objFromLanguage.Id AndAlso Not objLanguage.Name.StartsWith(StringResources.StringLookup.GetString(15852)) Then
                        frmSelectLanguage.cbxLanguages.Items.Add(objLanguage)
                    End If
                Next

                ' The first candidate is preselected so the dialog opens with a choice already
                ' made.
                frmSelectLanguage.cbxLanguages.SelectedIndex = 0

                If frmSelectLanguage.ShowDialog(Me) = DialogResult.OK Then
                    Me.SelectToLanguageById(frmSelectLanguage.SelectedLanguage.Id)
                Else
                    Return False
                End If

            End Using

        End If

        If Not IsPositiveNumber(_translationInput.ToLanguageInfo.Id) Then
            DisplayMessage(Strings2.Message216(), Strings2.Language, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' The languages are read again from the combo boxes here, so a target changed by the
        ' dialog above is the one passed on.
        If Not Me.AllowTranslation(DirectCast(cbxFromLanguage.Items(cbxFromLanguage.SelectedIndex), Languages.LanguageInfo), DirectCast(cbxToLanguage.Items(cbxToLanguage.SelectedIndex), Languages.LanguageInfo), TranslationType.FilesAndFolder) Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Count Checked Items "

    ''' <summary>
    ''' Counts the checked rows on the UI thread. A worker-thread call is marshalled with Invoke,
    ''' and the boxed result is converted back with CInt. If rows exist but none is checked, the
    ''' user is asked whether to check all. For example, with 4 unchecked rows and the answer Yes,
    ''' every row is checked and 4 is returned.
    ''' </summary>
    Private Function CountCheckedItems(ByVal worker As BackgroundWorker) As Integer

        Dim intCheckedCount As Integer
        Dim objItem As TranslationListViewItem
        Dim d As CountCheckedHandler
        Dim intItemIndex As Integer
        Dim strMessage As String

        If Me.InvokeRequired = True Then

            d = New CountCheckedHandler(AddressOf CountCheckedItems)
            Return CInt(Me.Invoke(d, New Object() {worker}))

        End If

        For intItemIndex = 0 To lvwConversion.Items.Count - 1
            objItem = DirectCast(lvwConversion.Items(intItemIndex), TranslationListViewItem)
            If objItem.Checked Then
                intCheckedCount += 1
            End If
        Next

        If intCheckedCount <= 0 AndAlso lvwConversion.Items.Count > 0 Then

            strMessage = Strings2.Message204()
            strMessage = String.Format(strMessage, StringResources.StringLookup.GetString(2244))

            ' If the worker has been cancelled, the function exits without asking, and its Integer
            ' result falls back to the default 0.
            If worker.CancellationPending Then
                Exit Function
            End If

            If DisplayMessage(strMessage, Strings2.Message205(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                SetAllChecked(True)
                ' The return value is the full row count, not a recount after SetAllChecked.
                Return lvwConversion.Items.Count
            End If

        End If

        Return intCheckedCount

    End Function

#End Region

#Region " Check Uncheck All Files "

    ''' <summary>
    ''' Sets the check mark on every row except those whose status text contains the Translating
    ''' text, so rows in progress keep their state. It then refreshes the select-all state, enables
    ''' saving the profile and, when checking, shows the total row count in the status strip.
    ''' </summary>
    Private Sub SetAllChecked(ByVal blnCheckOrUncheck As Boolean)

        Dim objItem As TranslationListViewItem
        Dim d As EnableSetter
        Dim intItemIndex As Integer

        If Me.InvokeRequired = True Then

            '' The status of the ListView item can be updated 
            '' only by the main thread. Hence the following:
            d = New EnableSetter(AddressOf SetAllChecked)

            Me.Invoke(d, New Object() {blnCheckOrUncheck})

        Else

            lvwConversion.BeginUpdate()

            For intItemIndex = 0 To lvwConversion.Items.Count - 1

                objItem = DirectCast(lvwConversion.Items(intItemIndex), TranslationListViewItem)
                If Not objItem.SubItems(MainListViewColumns.ColStatus).Text.Contains(GetTranslationStatusText(TranslationStatus.Translating)) Then
                    objItem.Checked = blnCheckOrUncheck
                End If

            Next

            UpdateSelectAllState(blnCheckOrUncheck)
            SetSaveProfileEnabled(True)

            If blnCheckOrUncheck = True Then

                ' The label is only updated when checking. Unchecking leaves the previous text in
                ' place.
                statusStripLblNoOfFilesSelected.Text = String.Format(StringResources.StringLookup.GetString(7604), Strings2.Message161(), lvwConversion.Items.Count)

            End If

            lvwConversion.EndUpdate()

        End If

    End Sub

#End Region

#Region " Select All State "

    ''' <summary>
    ''' Keeps _allChecked and the column icon in step. Icon 2 with True is used only when every row
    ''' is checked. Icon 3 with False is used when unchecking, when the list is empty, or when the
    ''' scan finds any unchecked row.
    ''' </summary>
    Private Sub UpdateSelectAllState(ByVal blnCheckState As Boolean)

        Dim blnHasUnchecked As Boolean

        If Not blnCheckState Then

            _allChecked = False
            SetColumnIcon(3)

        Else

            If lvwConversion.Items.Count <= 0 Then
                _allChecked = False
                SetColumnIcon(3)
                Exit Sub
            End If

            lvwConversion.BeginUpdate()

            For intCount As Integer = 0 To lvwConversion.Items.Count - 1
                Dim objItem As TranslationListViewItem = DirectCast(lvwConversion.Items(intCount), TranslationListViewItem)
                ' The scan stops at the first unchecked row, since one is enough to rule out the
                ' all-checked state.
                If Not IsNothing(objItem) AndAlso Not objItem.Checked Then
                    blnHasUnchecked = True
                    Exit For
                End If
            Next

            lvwConversion.EndUpdate()

            If Not blnHasUnchecked Then
                _allChecked = True
                SetColumnIcon(2)
            Else
                _allChecked = False
                SetColumnIcon(3)
            End If

        End If

    End Sub

#End Region

#Region " Translate Button Mode "

    ''' <summary>
    ''' Switches the UI into its running state: the menu text changes, the translate button turns
    ''' into a stop button and the toolbar shows Stop instead of Translate. It also records the
    ''' active profile and the files-and-folder translation type for the run. _currentOperation is
    ''' not changed here.
    ''' </summary>
    Private Sub StartTranslationGUI()

        mnuTranslate.Text = Strings2.Message237()
        UpdateTranslateButtonMode(TranslateButtonMode.StopTranslation)
        tbarTranslate.Visible = False
        tbarStop.Visible = True

        _translationInput.ActiveProfile = activeProfile
        _translationType = TranslationType.FilesAndFolder

    End Sub

#End Region

End Class
