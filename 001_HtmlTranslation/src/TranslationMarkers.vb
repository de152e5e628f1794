''' <summary>
''' The marker texts that stand for the two line-break tokens while text goes through the Bing
''' translation service, and the forms the service may return them in.
''' </summary>
Public Module TranslationMarkers
    ''' <summary>The marker as it is sent: start, token name and end.</summary>
    Public Const MarkerFormat As String = "{0} {1} {2}"
    ''' <summary>The marker with the space before the end dropped.</summary>
    Public Const MarkerFormatVariantA As String = "{0} {1}{2}"
    ''' <summary>The marker with the space after the start dropped.</summary>
    Public Const MarkerFormatVariantB As String = "{0}{1} {2}"
    Public Const MarkerStart As String = "[["
    Public Const MarkerEnd As String = "]]"
    Public Const FirstTokenName As String = "T1"
    Public Const SecondTokenName As String = "T2"
    ''' <summary>The first token as it stands in the text: the line-break token.</summary>
    Public Const FirstToken As String = Crlf
    ''' <summary>The second token as it stands in the text: the escaped line break.</summary>
    Public Const SecondToken As String = slashCrlf
    Public Const TenPlaceholder As String = "[[T10]]"
    Public Const ElevenPlaceholder As String = "[[T11]]"
End Module
