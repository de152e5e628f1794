Imports AppResources

Namespace TokenEditor
''' <summary>
''' Edits the active profile's words or tags that are not to be translated. Changes are made to a
''' copy and reach the profile only through OK.
''' </summary>
Partial Public Class TokenEditDialog

#Region "Local variables"

    Private _tokenType As TokenType

#End Region

#Region "Constructors"

    Public Sub New(ByVal type As TokenType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _tokenType = type
        Dim tokens As List(Of Token)
        If _tokenType = TokenType.Word Then
            Me.Text = Strings2.WordsToExclude()
            tokens = Globals.activeProfile.WordList
        Else
            Me.Text = Strings2.TagsToExclude()
            tokens = Globals.activeProfile.TagList
        End If

        ' The list box shows each token through ToString, which gives its DisplayValue.
        If Not IsNothing(tokens) Then
            For Each item As Token In tokens
                Me.lbxTokens.Items.Add(item)
            Next
        End If
        Me.btnRemove.Enabled = False
    End Sub

#End Region

#Region "Form events"

    ''' <summary>
    ''' FindTokensForm takes the new entry; its title tells it whether a word or a tag is asked for.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Dim findForm As FindTokensForm
        If _tokenType = TokenType.Word Then
            findForm = New FindTokensForm(Strings2.Message53(), Strings2.EnterWordToExclude(), String.Empty)
        Else
            findForm = New FindTokensForm(Strings2.Message52(), Strings2.EnterTagToExclude(), String.Empty)
        End If

        If findForm.ShowDialog(Me) = DialogResult.OK Then
            Dim newToken As New Token
            Dim input As String = findForm.InputText.Trim()
            If _tokenType = TokenType.Word Then
                newToken.Value = input
                newToken.DisplayValue = input
            Else
                ' A tag is kept as <name>, which Token.GetOriginalTag turns back into the name
                ' that the translator compares with the document's tags.
                newToken.Value = Token.GetFormattedTag(input)
                newToken.DisplayValue = Token.GetDisplayValueForTag(input)
            End If
            newToken.Index = Me.lbxTokens.Items.Count
            Me.lbxTokens.SelectedIndex = Me.lbxTokens.Items.Add(newToken)
        End If
        findForm.Dispose()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        If Me.lbxTokens.SelectedIndex >= 0 Then
            Me.lbxTokens.Items.RemoveAt(Me.lbxTokens.SelectedIndex)
        End If
    End Sub

    Private Sub lbxTokens_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbxTokens.SelectedIndexChanged
        Me.btnRemove.Enabled = (Me.lbxTokens.SelectedIndex >= 0)
    End Sub

    ''' <summary>
    ''' The profile gets a new list; the main form compares it with its saved copy of the profile.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim tokens As New List(Of Token)
        For Each item As Token In Me.lbxTokens.Items
            tokens.Add(item)
        Next

        If _tokenType = TokenType.Word Then
            Globals.activeProfile.WordList = tokens
        Else
            Globals.activeProfile.TagList = tokens
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

End Class
End Namespace
