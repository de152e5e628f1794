' Stand-in for the COM interface IHTMLScriptElement of Internet Explorer's MSHTML interop
' assembly (Microsoft.mshtml), which is Windows only and served by no registry here.

Namespace mshtml

    ''' <summary>
    ''' A script element of an HTML document: its script text.
    ''' </summary>
    Public Interface IHTMLScriptElement
        Property text As String
    End Interface

End Namespace
