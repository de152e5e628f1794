' Stand-in for the outside library "Google Translate API for .NET" (GoogleTranslateAPI.dll),
' which no registry here serves and whose service cannot be reached: detection comes from the
' stand-in server in TranslationServer.vb.
Imports StandIns

Namespace Google.API.Translate

    ''' <summary>
    ''' Client of the translation service.
    ''' </summary>
    Public Class TranslateClient

        Public Sub New(ByVal referrer As String)
        End Sub

        ''' <summary>
        ''' The language of the text. confidence is the share of the language's score in the
        ''' scores of all languages; the result is reliable when that share is over a half.
        ''' With no language found the result is an unknown language with an empty code.
        ''' </summary>
        Public Function Detect(ByVal text As String, ByRef isReliable As Boolean, ByRef confidence As Double) As Language
            Dim detected As ServedLanguage = TranslationServer.Detect(text, confidence)
            isReliable = confidence > 0.5
            If detected Is Nothing Then Return New Language(String.Empty, "Unknown")
            Return New Language(detected.Code, detected.Name)
        End Function

    End Class

    ''' <summary>
    ''' A language: its code (Value) and its name.
    ''' </summary>
    Public Class Language

        Private ReadOnly _value As String
        Private ReadOnly _name As String

        Friend Sub New(ByVal value As String, ByVal name As String)
            _value = value
            _name = name
        End Sub

        Public ReadOnly Property Value As String
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

    End Class

End Namespace
