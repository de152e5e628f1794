Imports DeleteListItems
Imports TranslationReview
Imports TokenSearch
Imports TranslationMemory
Imports AppResources
Imports System.Text.RegularExpressions
Imports UtilityClasses.MessageBoxExLib
Imports Languages

''' <summary>
''' Find and replace dialog over the project's entry list; column 0 holds the source text and column
''' 1 the target text; the deleted-items list is used only for duplicate checks.
''' </summary>
Public Class FindAndReplaceForm
#Region "Members"
    Private _objListView As UtilityClasses.FlickerFreeListView
    Private _objDeletedItems As UtilityClasses.FlickerFreeListView
    Private _objSourceLanguageInfo As LanguageInfo
    Private _objTargetLanguageInfo As LanguageInfo
    Private _sFindText As String
    Private _sReplaceText As String
    Private _bMatchCase As Boolean
    Private _bFindWholeWordsOnly As Boolean
    Private _bFindSuccessful As Boolean
    Private _iFindLastFoundIndex As Integer
    Private _iReplaceLastFoundIndex As Integer
#End Region

#Region "UI Properties"
    ''' <summary>
    ''' WithEvents lets SelectAtIndex from the results window reach the handler below while that
    ''' window is open.
    ''' </summary>
    Private WithEvents _objDisplayReplaceResultForm As TranslationResultsForm

#End Region

#Region "Constructors"
    Public Sub New(ByVal listView As UtilityClasses.FlickerFreeListView, ByVal deletedItems As UtilityClasses.FlickerFreeListView, ByVal sourceLanguageInfo As LanguageInfo, ByVal targetLanguageInfo As LanguageInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _objListView = listView
        ' Entries in this list still count as existing, so a replacement may not recreate them.
        _objDeletedItems = deletedItems
        _objSourceLanguageInfo = sourceLanguageInfo
        _objTargetLanguageInfo = targetLanguageInfo
    End Sub

#End Region

#Region "Private Methods"
    Private Sub ClearFindReplaceTextBoxes(ByVal selectedText As String)

    End Sub
    Private Sub UseSelectedTextForFind(ByVal sText As String)

    End Sub
    ''' <summary>
    ''' Finds the next row at or after _iFindLastFoundIndex whose source or target contains the find
    ''' text, selects it and scrolls it into view.
    ''' </summary>
    Private Sub HighlightTextAndScrollIntoView()
        _objListView.HideSelection = False
        _objListView.SelectedItems.Clear()

        Dim i As Integer
        For i = _iFindLastFoundIndex To _objListView.Items.Count - 1

            If ItemTextMatches(i, _bMatchCase) Then
                _objListView.Items(i).Selected = True

                _objListView.Items(i).EnsureVisible()
                ' The next Find Next resumes after this row: a hit at row 3 starts the next search
                ' at row 4.
                _iFindLastFoundIndex = i + 1
                _bFindSuccessful = True

                'Need to set the focus so the selected texts will show up as "selected"
                'when the user loses focus.
                _objListView.Focus()
                Exit Sub
            End If
        Next

        'Get here because we got to the end of the search set and didn't find
        'a next occurrence of the searched-for text.
        If Not _bFindSuccessful Then
            ShowMessageBoxWithWarningFormat(Strings2.Message155(), Strings2.Message82(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            _iFindLastFoundIndex = 0
        Else
            ' The scan reached the end after at least one earlier hit, so the user is offered a
            ' wrap to the top.
            If i = _objListView.Items.Count Then
                _iFindLastFoundIndex = 0
                Dim response As DialogResult

                response = ShowMessageBoxWithWarningFormat(String.Format(Strings2.Message203(), "'" & _sFindText & "'"), Strings2.Message82(), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If response = DialogResult.Yes Then
                    ' Clearing the flag lets the restarted pass from row 0 report "not found" if
                    ' nothing matches any more.
                    _bFindSuccessful = False
                    HighlightTextAndScrollIntoView()
                End If
            End If
            ' Keeps the start index inside the list so the next scan never begins past the last
            ' row.
            If _iFindLastFoundIndex >= _objListView.Items.Count Then
                _iFindLastFoundIndex = 0
            End If
        End If
    End Sub
    Private Sub DeselectSelectedItemsInTheListView()
        If _objListView.SelectedItems.Count <> 0 Then
            For i As Integer = _objListView.SelectedItems.Count - 1 To 0 Step -1
                _objListView.SelectedItems(i).Selected = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the source or the target cell of the row contains the find text; otherwise
    ''' it falls through and returns False.
    ''' </summary>
    Private Function ItemTextMatches(ByVal lviIndex As Integer, ByVal bMatchCase As Boolean) As Boolean
        Dim objTempRichTextBox As New RichTextBox
        Dim firstFoundPosition As Integer
        Dim secondFoundPosition As Integer

        If Not _bFindWholeWordsOnly Then
            If _bMatchCase Then
                firstFoundPosition = _objListView.Items(lviIndex).SubItems(0).Text.IndexOf(_sFindText, StringComparison.CurrentCulture)
                secondFoundPosition = _objListView.Items(lviIndex).SubItems(1).Text.IndexOf(_sFindText, StringComparison.CurrentCulture)
            Else
                firstFoundPosition = _objListView.Items(lviIndex).SubItems(0).Text.IndexOf(_sFindText, StringComparison.CurrentCultureIgnoreCase)
                secondFoundPosition = _objListView.Items(lviIndex).SubItems(1).Text.IndexOf(_sFindText, StringComparison.CurrentCultureIgnoreCase)
            End If

            ' IndexOf returns -1 when the text is absent, so any other value is a hit.
            If firstFoundPosition <> -1 Then Return True
            If secondFoundPosition <> -1 Then Return True
        Else
            'If this application's user asks for 'find whole words only', we can
            'accomplish that by using an in-line richtextbox to do the searching with.
            'It provides RichTextBoxFinds methods to do that.
            'We can put the cell content into the box and specify whether we want a match case
            'found and that WholeWordsOnly method invoked.
            Dim sourceText As String
            Dim targetText As String
            sourceText = _objListView.Items(lviIndex).SubItems(0).Text
            targetText = _objListView.Items(lviIndex).SubItems(1).Text

            ' The same RichTextBox is reused for both cells; setting Text replaces the previous
            ' cell before each Find.
            objTempRichTextBox.Text = sourceText
            If _bMatchCase Then
                If objTempRichTextBox.Find(_sFindText, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord) <> -1 Then
                    Return True
                End If
            Else
                If objTempRichTextBox.Find(_sFindText, RichTextBoxFinds.WholeWord) <> -1 Then
                    Return True
                End If
            End If

            objTempRichTextBox.Text = targetText
            If _bMatchCase Then
                If objTempRichTextBox.Find(_sFindText, RichTextBoxFinds.MatchCase Or RichTextBoxFinds.WholeWord) <> -1 Then
                    Return True
                End If
            Else
                If objTempRichTextBox.Find(_sFindText, RichTextBoxFinds.WholeWord) <> -1 Then
                    Return True
                End If
            End If

        End If

        objTempRichTextBox = Nothing
    End Function
    ''' <summary>
    ''' Selects every matching row in one pass and scrolls only to the last one.
    ''' </summary>
    Private Sub HighlightAllTextInstances()

        Dim lastIndexFound = -1

        ' Static keeps this value between calls on this form instance.
        Static iStaticStartingSearchIndex As Integer = 0
        Dim i As Integer
        'We have to suspend the layout so each highlighted cell doesn't
        'have to be scrolled into view: doing so can be rough on the eyes
        _objListView.SuspendLayout()
        _objListView.SelectedItems.Clear()
        _objListView.HideSelection = False

        For i = iStaticStartingSearchIndex To _objListView.Items.Count - 1
            If ItemTextMatches(i, _bMatchCase) Then
                lastIndexFound = i
                _objListView.Items(i).Selected = True
                iStaticStartingSearchIndex = i + 1
                _bFindSuccessful = True
            End If
        Next

        'and then allow the listview to be redrawn
        If lastIndexFound <> -1 Then
            _objListView.Items(lastIndexFound).EnsureVisible()
        End If
        ' Each call scans through to the last row, leaving i equal to Items.Count, so the starting
        ' index is set back to 0 and the next Find All rescans from the top.
        If i = _objListView.Items.Count Then
            iStaticStartingSearchIndex = 0
        End If

        ' _bFindSuccessful is cleared only when the find text or an option changes, so this
        ' message depends on whether any match was seen since then.
        If Not _bFindSuccessful Then
            ShowMessageBoxWithWarningFormat(Strings2.Message187(), Strings2.Message82(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            iStaticStartingSearchIndex = 0
        End If
        _objListView.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Replaces in the next matching row, source first and then target, writing each change to the
    ''' translation store.
    ''' </summary>
    Private Sub ReplaceSelectedText(ByVal sSearchedFor As String, ByVal sReplaceWith As String)
        'Essentially this is a FindFirst.  The only difference is that
        'the text is replaced for whatever is found.
        HighlightTextAndScrollIntoView()

        ' A hit always leaves _iFindLastFoundIndex at least 1 (the hit row plus one), so zero
        ' means this pass selected nothing to replace.
        If _iFindLastFoundIndex = 0 Then Exit Sub

        If _objListView.SelectedItems.Count <> 0 Then
            Dim iItemIndex As Integer = _objListView.SelectedIndices.Item(0)
            Dim lvi As DeleteListViewItem = CType(_objListView.Items(iItemIndex), DeleteListViewItem)
            Dim lID As Long = lvi.Id
            Dim iResultIndex, iDeletedResultIndex As Integer
            Dim sOldSourceText As String = lvi.SubItems(0).Text
            Dim sOldTargetText As String = lvi.SubItems(1).Text
            Dim sNewTextForSource As String
            Dim sNewTextForTarget As String

            iResultIndex = -1
            iDeletedResultIndex = -1

            sNewTextForSource = ReplaceTextInString(sOldSourceText, sSearchedFor, sReplaceWith)
            'Case sensitive
            If Not ItemTextExists(sNewTextForSource, iItemIndex, True) Then
                If Not DeletedItemTextExists(sNewTextForSource, iResultIndex) Then
                    _objListView.Items(iItemIndex).SubItems(0).Text = sNewTextForSource
                    ' This first write stores the new source with the old target; the target is
                    ' updated in a second write below.
                    TranslationMemoryRepository.UpdateEntryFlags(lID, sNewTextForSource, sOldTargetText, True)
                Else
                    errFindReplace.SetError(tbarReplaceText, String.Format(Strings2.Message278(), sNewTextForSource))

                    'We need to decrement the position here so the item is replaced next time for find/replace
                    _iFindLastFoundIndex -= 1
                    Exit Sub
                End If

            Else
                errFindReplace.SetError(tbarReplaceText, String.Format(Strings2.Message277(), sNewTextForSource))
                _iFindLastFoundIndex -= 1
                Exit Sub
            End If

            ' The target is replaced only after the new source has passed both duplicate checks;
            ' the target itself is not checked for duplicates.
            sNewTextForTarget = ReplaceTextInString(sOldTargetText, sSearchedFor, sReplaceWith)
            ' Re-read the cell, which now holds the new source, so the second store write keeps
            ' the updated source next to the new target.
            sOldSourceText = _objListView.Items(iItemIndex).SubItems(0).Text
            _objListView.Items(iItemIndex).SubItems(1).Text = sNewTextForTarget
            TranslationMemoryRepository.UpdateEntryFlags(lID, sOldSourceText, sNewTextForTarget, True)

        Else
            ShowMessageBoxWithWarningFormat(Strings2.Message155(), Strings2.Message192(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    'We need to replace in a case-insensitive way unless this
    'form's checkbox indicates the search is to be case sensitive

    Private Function ReplaceTextInString(ByVal originalString As String, ByVal searchedForText As String,
                                         ByVal replaceWithText As String) As String
        'This function replaces all instances of searchedForText with replaceWithText.
        Dim replacementText As String

        'Is match case checked?
        If _bMatchCase Then
            ' Every occurrence in the string is replaced, not only the first one.
            replacementText = originalString.Replace(searchedForText, replaceWithText)
        Else
            ' Regex.Escape makes the search text match literally, so characters such as '.' or '('
            ' are not treated as a pattern.
            replacementText = Regex.Replace(originalString, Regex.Escape(searchedForText), replaceWithText,
                                 RegexOptions.IgnoreCase)
        End If

        Return replacementText
    End Function
    ''' <summary>
    ''' Replaces in every matching row; rows whose new source would duplicate a live or deleted
    ''' entry are left unchanged and listed in a results window.
    ''' </summary>
    Private Sub ReplaceInAllItems(ByVal sSearchedFor As String, ByVal sReplaceWith As String)
        Dim alSource As New List(Of TranslationEntry)()
        Dim oReplacementInfo As New TranslationEntry

        Dim lvi As DeleteListViewItem

        ' Find All selects every matching row first; only the selected rows are then replaced.
        HighlightAllTextInstances()
        Dim i As Integer
        Dim iItemIndex As Integer

        For i = 0 To _objListView.SelectedItems.Count - 1
            iItemIndex = _objListView.SelectedIndices.Item(i)
            lvi = CType(_objListView.Items(iItemIndex), DeleteListViewItem)
            Dim lID As Long = lvi.Id
            Dim sOldSourceText As String = lvi.SubItems(0).Text
            Dim sOldTargetText As String = lvi.SubItems(1).Text
            Dim iResultIndex As Integer = -1
            Dim sNewTextForSource As String = ReplaceTextInString(sOldSourceText, sSearchedFor, sReplaceWith)
            Dim sNewTextForTarget As String = ReplaceTextInString(sOldTargetText, sSearchedFor, sReplaceWith)

            'Case sensitive
            If Not ItemTextExists(sNewTextForSource, iItemIndex, False) Then
                If Not DeletedItemTextExists(sNewTextForSource, iResultIndex) Then
                    _objListView.Items(iItemIndex).SubItems(1).Text = sNewTextForTarget
                    _objListView.Items(iItemIndex).SubItems(0).Text = sNewTextForSource
                    TranslationMemoryRepository.UpdateEntryFlags(lID, sNewTextForSource, sNewTextForTarget, True)
                Else
                    oReplacementInfo.SourceText = sOldSourceText
                    oReplacementInfo.TargetText = sOldTargetText
                    oReplacementInfo.SetOffset(iItemIndex)
                    oReplacementInfo.SetComment(String.Format(Strings2.Message278(), sNewTextForSource))
                    alSource.Add(oReplacementInfo)
                End If
            Else
                oReplacementInfo.SourceText = sOldSourceText
                oReplacementInfo.TargetText = sOldTargetText
                oReplacementInfo.SetOffset(iItemIndex)
                oReplacementInfo.SetComment(String.Format(Strings2.Message277(), sNewTextForSource))
                alSource.Add(oReplacementInfo)
            End If
        Next

        ' The results window opens only when at least one row was refused; each entry's offset is
        ' the row index, which SelectAtIndex uses to reselect that row.
        If alSource.Count > 0 Then
            _objDisplayReplaceResultForm = New TranslationResultsForm(alSource, _objSourceLanguageInfo.Name, _objTargetLanguageInfo.Name)
            _objDisplayReplaceResultForm.ShowDialog(Me)
            _objDisplayReplaceResultForm.Dispose()
            _objDisplayReplaceResultForm = Nothing
        End If
        alSource.Clear()
    End Sub
    ''' <summary>
    ''' Case-sensitive, culture-aware comparison against both the live and the deleted lists.
    ''' </summary>
    Public Function SourceExists(ByVal sourceText As String) As Boolean
        For Each item As ListViewItem In _objListView.Items
            If String.Compare(item.SubItems(0).Text, sourceText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                Return True
            End If
        Next

        For Each item As ListViewItem In _objDeletedItems.Items
            If String.Compare(item.SubItems(0).Text, sourceText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function TargetExists(ByVal targetText As String) As Boolean
        For Each item As ListViewItem In _objListView.Items
            If String.Compare(item.SubItems(1).Text, targetText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                Return True
            End If
        Next

        For Each item As ListViewItem In _objDeletedItems.Items
            If String.Compare(item.SubItems(1).Text, targetText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' iLastFound is the row to skip; pass -1 to compare against every row.
    ''' </summary>
    Private Function ItemTextExists(ByVal sSearchForText As String, ByVal iLastFound As Integer, Optional ByVal bSetItemSelected As Boolean = True) As Boolean
        For iIndex As Integer = 0 To _objListView.Items.Count - 1
            If iIndex <> iLastFound Then
                Dim lvi As ListViewItem = _objListView.Items.Item(iIndex)
                If String.Compare(lvi.SubItems(0).Text, sSearchForText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                    If bSetItemSelected Then
                        _objListView.SelectedItems.Clear()
                        _objListView.Items(iIndex).Selected = True
                    End If
                    Return True
                End If
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' iIndex is set only on a hit and keeps the caller's value otherwise.
    ''' </summary>
    Private Function DeletedItemTextExists(ByVal sSourceText As String, ByRef iIndex As Integer) As Boolean

        For i As Integer = 0 To _objDeletedItems.Items.Count - 1
            Dim lvi As ListViewItem = _objDeletedItems.Items(i)
            If String.Compare(lvi.SubItems(0).Text, sSourceText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                iIndex = i
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Selects the first row whose target matches, replacing any earlier selection.
    ''' </summary>
    Private Function TargetTextExists(ByVal sSearchForText As String) As Boolean
        For i As Integer = 0 To _objListView.Items.Count - 1
            Dim lvi As ListViewItem = _objListView.Items(i)
            If String.Compare(lvi.SubItems(1).Text, sSearchForText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                _objListView.SelectedItems.Clear()
                _objListView.Items(i).Selected = True
                Return True
            End If
        Next

        Return False
    End Function

    Private Function DeletedTargetTextExists(ByVal sTargetText As String, ByRef iIndex As Integer) As Boolean

        For i As Integer = 0 To _objDeletedItems.Items.Count - 1
            Dim lvi As ListViewItem = _objDeletedItems.Items(i)
            If String.Compare(lvi.SubItems(1).Text, sTargetText, False, Globalization.CultureInfo.CurrentCulture) = 0 Then
                iIndex = i
                Return True
            End If
        Next

        Return False

    End Function
    Private Function ShowMessageBoxWithWarningFormat(ByVal sMessage As String, ByVal sCaption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult

        ' A minimized owner is maximized first so that the message box appears in front of a
        ' visible window.
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Maximized
        End If
        Dim dr As DialogResult
        If Not IsNothing(defaultButton) Then
            dr = MessageBoxExWrapper.Show(Me, sMessage, sCaption, buttons, icon, defaultButton)
        Else
            dr = MessageBoxExWrapper.Show(Me, sMessage, sCaption, buttons, icon)
        End If

        Return dr
    End Function

    Private Sub _objDisplayReplaceResultForm_SelectAtIndex(ByVal iIndex As Integer) Handles _objDisplayReplaceResultForm.SelectAtIndex
        ' The index comes from the results window, so it is range-checked against the current list
        ' before use.
        If iIndex >= 0 AndAlso _objListView.Items.Count > iIndex Then
            _objListView.SelectedItems.Clear()
            _objListView.Items(iIndex).Selected = True
            _objListView.Items(iIndex).EnsureVisible()
        End If

    End Sub

    Private Sub ResetErrorProviderText()
        errFindReplace.SetError(tbarReplaceText, String.Empty)
    End Sub
#End Region

#Region "Private Event Methods"
    Private Sub FindAndReplaceForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        tbxFindText.Focus()
    End Sub
    Private Sub cbxMatchCase_CheckedChanged(sender As Object, e As EventArgs) Handles cbxMatchCase.CheckedChanged
        ResetErrorProviderText()
        If cbxMatchCase.Checked = True Then
            _bMatchCase = True
        Else
            _bMatchCase = False
        End If
        _bFindSuccessful = False
        ' Step back one row so the current hit is checked again under the new option: an index of
        ' 5 restarts the search at row 4.
        If _iFindLastFoundIndex <> 0 Then
            _iFindLastFoundIndex -= 1
        End If
    End Sub
    Private Sub cbxFindWhole_CheckedChanged(sender As Object, e As EventArgs) Handles cbxFindWhole.CheckedChanged
        ResetErrorProviderText()
        If cbxFindWhole.Checked = True Then
            _bFindWholeWordsOnly = True
        Else
            _bFindWholeWordsOnly = False
        End If
        _bFindSuccessful = False
        ' Same step back as for Match Case, so the current hit is rechecked with the whole-word
        ' setting.
        If _iFindLastFoundIndex <> 0 Then
            _iFindLastFoundIndex -= 1
        End If
    End Sub
    Private Sub tbxFindText_TextChanged(sender As Object, e As EventArgs) Handles tbxFindText.TextChanged
        ResetErrorProviderText()
        ' Whitespace-only input counts as empty; when the box is cleared, _sFindText keeps its
        ' last value but the find and replace buttons are disabled.
        If Not String.IsNullOrEmpty(tbxFindText.Text.Trim()) Then
            _sFindText = tbxFindText.Text.Trim
            _bFindSuccessful = False
            btnFindNext.Enabled = True
            btnFindAll.Enabled = True
        Else
            btnFindNext.Enabled = False
            btnFindAll.Enabled = False
            btnReplace.Enabled = False
            btnReplaceAll.Enabled = False
        End If
        If Not String.IsNullOrEmpty(tbxFindText.Text.Trim()) AndAlso
           Not String.IsNullOrEmpty(tbarReplaceText.Text.Trim()) Then
            _sReplaceText = tbarReplaceText.Text.Trim
            btnReplace.Enabled = True
            btnReplaceAll.Enabled = True
        End If
    End Sub
    Private Sub tbarReplaceText_TextChanged(sender As Object, e As EventArgs) Handles tbarReplaceText.TextChanged
        ResetErrorProviderText()
        If Not String.IsNullOrEmpty(tbxFindText.Text.Trim()) AndAlso
           Not String.IsNullOrEmpty(tbarReplaceText.Text.Trim()) Then
            _sReplaceText = tbarReplaceText.Text.Trim
            btnReplace.Enabled = True
            btnReplaceAll.Enabled = True
        Else
            btnReplace.Enabled = False
            btnReplaceAll.Enabled = False
        End If
    End Sub
    Private Sub btnFindNext_Click(sender As Object, e As EventArgs) Handles btnFindNext.Click
        ResetErrorProviderText()
        HighlightTextAndScrollIntoView()
    End Sub
    Private Sub btnFindAll_Click(sender As Object, e As EventArgs) Handles btnFindAll.Click
        ResetErrorProviderText()
        HighlightAllTextInstances()
    End Sub

    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        ResetErrorProviderText()
        ReplaceSelectedText(_sFindText, _sReplaceText)
    End Sub

    Private Sub btnReplaceAll_Click(sender As Object, e As EventArgs) Handles btnReplaceAll.Click
        ResetErrorProviderText()
        ReplaceInAllItems(_sFindText, _sReplaceText)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

#End Region

End Class
