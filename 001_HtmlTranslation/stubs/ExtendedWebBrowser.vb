' Stand-in for the ExtendedWebBrowser control (a WebBrowser that passes on the NewWindow2 and
' NewWindow3 events of Internet Explorer's DWebBrowserEvents2), which is Windows only. Here both
' events are raised from the WebBrowser's own NewWindow event.
Imports System.ComponentModel

Namespace ExtendedWebBrowser

    ''' <summary>
    ''' A WebBrowser that raises NewWindow3 and then, unless it was cancelled, NewWindow2 when a
    ''' page asks for a new window. Cancelling either cancels the new window.
    ''' </summary>
    Public Class WebBrowser2
        Inherits WebBrowser

        ' Flags of NewWindow3: the request comes from the user, and it is the first one.
        Private Const NewWindowUserInitiated As Integer = 2
        Private Const NewWindowFirst As Integer = 4

        Public Event NewWindow2 As EventHandler(Of NewWindow2EventArgs)
        Public Event NewWindow3 As EventHandler(Of NewWindow3EventArgs)

        ''' <summary>
        ''' The link the status bar shows is the one asked for; a request made while a link is
        ''' shown comes from the user clicking it.
        ''' </summary>
        Protected Overrides Sub OnNewWindow(ByVal e As CancelEventArgs)
            MyBase.OnNewWindow(e)
            If e.Cancel Then Return

            Dim url As String = Me.StatusText
            Dim flags As Integer = 0
            If Not String.IsNullOrEmpty(url) Then flags = NewWindowUserInitiated Or NewWindowFirst
            Dim e3 As New NewWindow3EventArgs(url, flags)
            RaiseEvent NewWindow3(Me, e3)
            If e3.Cancel Then
                e.Cancel = True
                Return
            End If

            Dim e2 As New NewWindow2EventArgs()
            RaiseEvent NewWindow2(Me, e2)
            e.Cancel = e2.Cancel
        End Sub

    End Class

    ''' <summary>
    ''' Arguments of NewWindow2: setting Cancel stops the new window.
    ''' </summary>
    Public Class NewWindow2EventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>
    ''' Arguments of NewWindow3: the address asked for and the flags of the request.
    ''' </summary>
    Public Class NewWindow3EventArgs
        Inherits CancelEventArgs

        Private ReadOnly _url As String
        Private ReadOnly _userContext As Integer

        Public Sub New(ByVal url As String, ByVal userContext As Integer)
            _url = url
            _userContext = userContext
        End Sub

        Public ReadOnly Property Url As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property UserContext As Integer
            Get
                Return _userContext
            End Get
        End Property

    End Class

End Namespace
