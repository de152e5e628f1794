''' <summary>
''' Lists the languages that an update of the supported languages added or removed. The main form
''' fills lbxLanguages while it updates, and shows the form afterwards.
''' </summary>
Public Class DisplayAddedLanguagesForm

End Class
