Namespace TranslationTexts

    ''' <summary>
    ''' Texts written into translated pages.
    ''' </summary>
    Public Class Resources

        ''' <summary>Keywords put into the pages of a trial translation.</summary>
        Public Const PRODUCT_KEYWORDS As String = "HTML Translator, machine translation, website translation"
        Public Const ALT_ATT As String = "alt"
        ''' <summary>{0} base name, {1} number, {2} extension.</summary>
        Public Const TOOLS_FILE_FORMAT As String = "{0}{1}{2}"
        Public Const HTML_EXT As String = ".htm"
        Public Const TRANSLATION_COMPLEATE As String = "Translation complete."

    End Class

End Namespace
