''' <summary>
''' <para>A form to manage the selection of projects' translation languages.</para>
''' </summary>
Partial Public Class SelectTranslationLanguageForm

#Region "Methods"
    ''' <summary>
    ''' Initializes a new instance of SelectTranslationLanguageForm.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Event Delegates"

    ''' <summary>
    ''' Handles the OK Button Click event, and closes the form.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Returning without setting DialogResult keeps the modal dialog open so the user can pick
        ' a language.
        If cbxLanguages.SelectedItem Is Nothing Then
            errProForLanguage.SetError(cbxLanguages, AppResources.Strings2.Message260())
            Return
        End If
        ' btnOK has no DialogResult of its own, so only this line closes the dialog with OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub    'btnOK_Click

    ''' <summary>
    ''' Handles the Cancel Button Click event, and closes the form.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub    'btnCancel_Click

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the language selected by the user among those available.
    ''' </summary>
    Public ReadOnly Property SelectedLanguage() As Languages.LanguageInfo
        Get
            Dim emptyLanguageInfo As Languages.LanguageInfo

            If cbxLanguages.SelectedItem Is Nothing Then
                ' The unassigned local gives the type's default value when nothing is chosen.
                Return emptyLanguageInfo
            End If
            ' Every combo item must be a LanguageInfo, or this cast throws.
            Return CType(cbxLanguages.SelectedItem, Languages.LanguageInfo)
        End Get
    End Property

#End Region

End Class    'SelectTranslationLanguageForm
