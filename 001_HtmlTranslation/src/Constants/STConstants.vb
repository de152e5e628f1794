Namespace STConstants

    ''' <summary>
    ''' Markup and link texts used when a page is parsed and its links are rewritten.
    ''' </summary>
    Public Class Constants

        Public Const CGI_BIN As String = "cgi-bin"
        Public Const FONT As String = "<font"
        Public Const GREATER_THAN As String = "?>"
        Public Const QUESTION_MARK As String = "<?"
        Public Const HTML_APOS_VALUE As String = "&apos;"
        Public Const HTML_APOS_RESTORE_VALUE As String = "'"
        Public Const HTML_LT_SLASH_P_GT As String = "</p>"
        Public Const STR_FINL_MEMB_PADD As String = "</P>"
        Public Const HTML_NBSP As String = "&nbsp;"
        Public Const SPACE As String = " "
        Public Const HTML_TAG_FORM As String = "form"
        Public Const HTML_TAG_IFRAME As String = "iframe"
        Public Const HTML_TAG_NOSCRIPT As String = "noscript"
        Public Const HTTP As String = "http"
        Public Const HTTP_AND_DOT_SLASH As String = "http://"
        Public Const JAVA_SCRIPT As String = "javascript:"
        Public Const MAILTO As String = "mailto:"
        Public Const POUND As String = "#"
        Public Const REPLACING_TEXT As String = "file:"
        Public Const SLASH As String = "/"
        Public Const SLASH_AND_SLASH As String = "//"
        ''' <summary>{0} scheme, {1} protocol-relative link.</summary>
        Public Const STRING_FORMAT_3 As String = "{0}{1}"
        ''' <summary>A PHP block is replaced by TEMP_TOKEN_SIGN, its number and STAR_SIGN_PLUS_CURLY.</summary>
        Public Const TEMP_TOKEN_SIGN As String = "#tag !"
        Public Const STAR_SIGN_PLUS_CURLY As String = ""

    End Class

End Namespace
