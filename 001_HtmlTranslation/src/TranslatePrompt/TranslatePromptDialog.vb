Imports TranslationModels

Namespace TranslatePrompt
''' <summary>
''' Asks what to do with a file whose translated copy already exists. "Do for all" is hidden until
''' the caller shows it for folder-and-file batches.
''' </summary>
Partial Public Class TranslatePromptDialog

#Region "Constructors"

    ''' <summary>
    ''' The message text from the resources holds {0}, which is replaced by the file name.
    ''' </summary>
    Public Sub New(ByVal fileName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.lblMessage.Text = String.Format(Me.lblMessage.Text, fileName)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The action the user chose: Overwrite or Skip, or their "all" forms when "Do for all" is
    ''' ticked. Any other closing gives Cancel.
    ''' </summary>
    Public ReadOnly Property PromptOptionsValue() As ExistingFileAction
        Get
            If Me.DialogResult = DialogResult.Yes Then
                If Me.chbxDoForAll.Checked Then
                    Return ExistingFileAction.OverwriteAll
                End If
                Return ExistingFileAction.Overwrite
            ElseIf Me.DialogResult = DialogResult.No Then
                If Me.chbxDoForAll.Checked Then
                    Return ExistingFileAction.SkipAll
                End If
                Return ExistingFileAction.Skip
            End If
            Return ExistingFileAction.Cancel
        End Get
    End Property

#End Region

End Class
End Namespace
