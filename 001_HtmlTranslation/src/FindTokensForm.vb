' A dialog that collects one line of text and hands it back through InputText once it closes with
' OK. The constructor picks a mode by comparing the title with two resource strings. In Word or
' Tag mode, OK checks that the trimmed text is not empty and otherwise shows an error icon. Any
' other title gives None mode, where OK is relabelled and enabled only while the box holds text.
' SetResult stores the text before setting DialogResult, so InputText is meant to be read after
' the dialog returns OK.
Imports AppResources.Strings2
Imports StringResources.StringLookup

Partial Public Class FindTokensForm

#Region "Local variables"

    ''' <summary>
    ''' _input stays Nothing unless SetResult runs, so InputText returns Nothing after Cancel.
    ''' </summary>
    Private _input As String, _inputType As TokenType

#End Region

#Region "Constructors"

    Public Sub New(ByVal title As String, ByVal description As String, ByVal defaultInput As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If title = Message53() Then
            _inputType = TokenType.Word
        ElseIf title = Message52() Then
            _inputType = TokenType.Tag
        Else
            _inputType = TokenType.None

            Me.btnOK.Text = Message85()
            Me.btnOK.Enabled = False
        End If

        Me.Text = title
        Me.lblInfo.Text = description
        ' In None mode a non-empty default raises TextChanged here, which enables the OK button
        ' disabled above.
        Me.tbxInput.Text = defaultInput
    End Sub

#End Region

#Region "Form events"

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        ClearInputError()

        ' Because of the Trim, whitespace-only input counts as empty, and the dialog stays open
        ' with no result.
        If String.IsNullOrEmpty(Me.tbxInput.Text.Trim()) Then

            If _inputType = TokenType.Word Then

                Me.errProForFindForm.SetError(Me.tbxInput, GetString(37974))
            ElseIf _inputType = TokenType.Tag Then

                Me.errProForFindForm.SetError(Me.tbxInput, GetString(38018))
            End If
        Else

            Me.SetResult()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub tbxInput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbxInput.KeyDown

        If e.KeyCode = Keys.Enter Then

            ' Enter in None mode checks only for an empty string, without trimming; other modes
            ' accept any text on Enter.
            If _inputType = TokenType.None Then

                If Me.tbxInput.Text <> "" Then

                    SetResult()
                End If
            Else

                Me.SetResult()
            End If
        End If
    End Sub

    Private Sub tbxInput_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbxInput.TextChanged

        ' Any edit removes the error icon left by a failed OK click.
        ClearInputError()

        If _inputType = TokenType.None Then

            If Me.tbxInput.Text = "" Then

                Me.btnOK.Enabled = False
            Else

                Me.btnOK.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region "Private methods"

    Private Sub SetResult()

        _input = Me.tbxInput.Text
        ' Setting DialogResult closes a modal form, so _input is assigned first.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ClearInputError()

        Me.errProForFindForm.SetError(Me.tbxInput, String.Empty)
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property InputText() As String

        Get
            Return _input
        End Get
    End Property

#End Region

End Class
