Imports TranslationMemory
Imports DeleteListItems

''' <summary>
''' Editor of the translation memory for one language pair. A ticked row is a locked translation.
''' Deleted rows move to a hidden list, which Find and Replace reads so that no replacement
''' brings a deleted source text back.
''' </summary>
Public Class TranslationMemoryForm

#Region "Local variables"

    Private _sourceLanguageInfo As Languages.LanguageInfo
    Private _targetLanguageInfo As Languages.LanguageInfo
    ''' <summary>
    ''' Set while the list is filled, so that ticks set from the memory are not written back.
    ''' </summary>
    Private _isLoading As Boolean

#End Region

#Region "Constructors"

    Public Sub New(ByVal sourceLanguageInfo As Languages.LanguageInfo, ByVal targetLanguageInfo As Languages.LanguageInfo)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _sourceLanguageInfo = sourceLanguageInfo
        _targetLanguageInfo = targetLanguageInfo
        Me.colSource.Text = sourceLanguageInfo.Name
        Me.colTarget.Text = targetLanguageInfo.Name
        EnableEntryControls()
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' The columns are read under the names that TranslationMemoryRepository uses for them. Each
    ''' row keeps its DataRow in Tag for the values the list does not show.
    ''' </summary>
    Private Sub ShowEntries(ByVal entries As DataTable)
        _isLoading = True
        Me.lvwTranslations.BeginUpdate()
        Me.lvwTranslations.Items.Clear()
        For Each row As DataRow In entries.Rows
            Dim item As New DeleteListViewItem()
            item.Id = CLng(row.Item(StringEncryption.Decrypt("JEz7C1y4X7+dY425+dPIpJkf4wXyv7S8gpC4SKUuZ/M=")))
            item.Text = CStr(row.Item(StringEncryption.Decrypt("Ndqf2s5VVHr89AP0/bNyCA==")))
            item.SubItems.Add(CStr(row.Item(StringEncryption.Decrypt("5GNrTuRysOYZX8hwv3mxYQ=="))))
            item.Checked = CBool(row.Item(StringEncryption.Decrypt("+oRQ9pstIdCCns1A4auGVqO3ZrKF/nq302XAGYJSoJM=")))
            item.Tag = row
            Me.lvwTranslations.Items.Add(item)
        Next
        Me.lvwTranslations.EndUpdate()
        _isLoading = False
        EnableEntryControls()
    End Sub

    ''' <summary>
    ''' The texts come from the list, which Update and Find and Replace may have changed.
    ''' </summary>
    Private Function GetTranslationMemoryInfo(ByVal item As DeleteListViewItem) As TranslationMemoryInfo
        Dim row As DataRow = DirectCast(item.Tag, DataRow)
        Dim info As New TranslationMemoryInfo
        info.Id = item.Id
        info.SourceLanguageId = _sourceLanguageInfo.Id
        info.TargetLanguageId = _targetLanguageInfo.Id
        info.SourceText = item.SubItems(0).Text
        info.TargetText = item.SubItems(1).Text
        info.LastUpdatedDate = CDate(row.Item(StringEncryption.Decrypt("lHqSf5QtgZXm8t26mgXpGA==")))
        info.NextUpdateDate = CDate(row.Item(StringEncryption.Decrypt("QHZzlbcNK73cD0RfUjpfDA==")))
        info.Frequency = CInt(row.Item(StringEncryption.Decrypt("9OyWOTBOPaojp/YWbuT0Xw==")))
        info.AddedOrModifiedByUser = CBool(row.Item(StringEncryption.Decrypt("BPN3vxRgsEIHch57RtHpab0xsHtCH/ALk0iiuMMJ3l4=")))
        info.LockTranslation = item.Checked
        Return info
    End Function

    Private Sub EnableEntryControls()
        Dim hasSelection As Boolean = (Me.lvwTranslations.SelectedItems.Count > 0)
        Me.tbxTargetText.Enabled = hasSelection
        Me.btnUpdate.Enabled = hasSelection
        Me.btnDelete.Enabled = hasSelection
        Me.btnFindReplace.Enabled = (Me.lvwTranslations.Items.Count > 0)
    End Sub

#End Region

#Region "Form events"

    Private Sub TranslationMemoryForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ShowEntries(TranslationMemoryRepository.LoadTranslationTable(_sourceLanguageInfo.Id, _targetLanguageInfo.Id))
    End Sub

    ''' <summary>
    ''' An empty search text lists the whole memory of the pair again.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        If Me.tbxSearch.Text = String.Empty Then
            ShowEntries(TranslationMemoryRepository.LoadTranslationTable(_sourceLanguageInfo.Id, _targetLanguageInfo.Id))
        Else
            ShowEntries(TranslationMemoryRepository.SearchTranslationTable(_sourceLanguageInfo.Id, _targetLanguageInfo.Id, Me.tbxSearch.Text, CInt(Me.nudFrequency.Value)))
        End If
    End Sub

    Private Sub lvwTranslations_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwTranslations.SelectedIndexChanged
        If Me.lvwTranslations.SelectedItems.Count > 0 Then
            Me.tbxTargetText.Text = Me.lvwTranslations.SelectedItems(0).SubItems(1).Text
        Else
            Me.tbxTargetText.Text = String.Empty
        End If
        EnableEntryControls()
    End Sub

    Private Sub lvwTranslations_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvwTranslations.ItemChecked
        If Not _isLoading Then
            TranslationMemoryRepository.UpdateTranslation(GetTranslationMemoryInfo(DirectCast(e.Item, DeleteListViewItem)))
        End If
    End Sub

    ''' <summary>
    ''' The new translation is stored as changed by the user, the same way Find and Replace stores it.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        Dim item As DeleteListViewItem = DirectCast(Me.lvwTranslations.SelectedItems(0), DeleteListViewItem)
        item.SubItems(1).Text = Me.tbxTargetText.Text
        TranslationMemoryRepository.UpdateEntryFlags(item.Id, item.SubItems(0).Text, item.SubItems(1).Text, True)
    End Sub

    ''' <summary>
    ''' Each entry is deleted, then PurgeByText removes what the memory still keeps under its
    ''' source text.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        ' The selection is copied first, because removing a row changes SelectedItems.
        Dim selectedItems(Me.lvwTranslations.SelectedItems.Count - 1) As ListViewItem
        Me.lvwTranslations.SelectedItems.CopyTo(selectedItems, 0)
        For Each item As DeleteListViewItem In selectedItems
            TranslationMemoryRepository.DeleteTranslation(item.Id)
            TranslationMemoryRepository.PurgeByText(item.SubItems(0).Text)
            Me.lvwTranslations.Items.Remove(item)
            Me.lvwDeletedItems.Items.Add(item)
        Next
        EnableEntryControls()
    End Sub

    Private Sub btnFindReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindReplace.Click
        Dim findForm As New FindAndReplaceForm(Me.lvwTranslations, Me.lvwDeletedItems, _sourceLanguageInfo, _targetLanguageInfo)
        findForm.ShowDialog(Me)
        findForm.Dispose()
    End Sub

#End Region

End Class
