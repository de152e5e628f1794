' Part of the stand-in for the program's translation web service (see WebReference.vb): gives
' the client of that service set up with the proxy of the program's connection settings.

''' <summary>
''' Creates WebReference.Translator clients configured from the general settings.
''' </summary>
Public Class WebReferenceTranslatorProvider

    ''' <summary>
    ''' A client with the proxy (and its log-on) of the general settings when the connection
    ''' type is Proxy and an address is given, as the other callers of the service set it.
    ''' </summary>
    Public Shared Function CreateWebreferenceTranslator() As WebReference.Translator
        Dim translator As New WebReference.Translator
        If Globals.objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy AndAlso Globals.objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
            translator.Proxy = New Net.WebProxy(Globals.objGeneralSettings.CurrentProxySettings.IPAddress, Globals.objGeneralSettings.CurrentProxySettings.Port)
            If Globals.objGeneralSettings.CurrentProxySettings.LogOnToProxy Then
                translator.Proxy.Credentials = New Net.NetworkCredential(Globals.objGeneralSettings.CurrentProxySettings.UserName, Globals.objGeneralSettings.CurrentProxySettings.Password)
            End If
            translator.Timeout = 120000
        End If
        Return translator
    End Function

End Class
