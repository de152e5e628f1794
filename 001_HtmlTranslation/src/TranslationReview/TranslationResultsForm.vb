Imports TokenSearch

Namespace TranslationReview
''' <summary>
''' Lists the entries that a Replace All left unchanged, with the reason for each. Selecting a row
''' raises SelectAtIndex with the entry's offset, the row index in the list that was searched.
''' </summary>
Friend Class TranslationResultsForm

#Region "Events"
    Public Event SelectAtIndex(ByVal index As Integer)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' The column headers take the language names; each row keeps its entry's offset in Tag.
    ''' </summary>
    Public Sub New(ByVal results As List(Of TranslationEntry), ByVal sourceLanguageName As String, ByVal targetLanguageName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.colSource.Text = sourceLanguageName
        Me.colTarget.Text = targetLanguageName

        For Each entry As TranslationEntry In results
            Dim lvi As New ListViewItem(entry.SourceText)
            lvi.SubItems.Add(entry.TargetText)
            lvi.SubItems.Add(entry.GetComment())
            lvi.Tag = entry.GetOffset()
            Me.lvwResults.Items.Add(lvi)
        Next
    End Sub
#End Region

#Region "Form events"
    Private Sub lvwResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwResults.SelectedIndexChanged
        If Me.lvwResults.SelectedItems.Count > 0 Then
            RaiseEvent SelectAtIndex(CInt(Me.lvwResults.SelectedItems(0).Tag))
        End If
    End Sub
#End Region

End Class
End Namespace
