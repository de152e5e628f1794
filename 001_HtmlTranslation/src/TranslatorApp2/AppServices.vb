Namespace TranslatorApp
    ''' <summary>
    ''' The application object and the default main form that StartupApplication runs, in place of
    ''' the My.Application and My.Forms of the generated application code.
    ''' </summary>
    Friend Module AppServices
        Private _application As TranslatorApp2.StartupApplication
        Private ReadOnly _forms As New FormCollection

        Friend ReadOnly Property Application() As TranslatorApp2.StartupApplication
            Get
                If _application Is Nothing Then
                    _application = New TranslatorApp2.StartupApplication()
                End If
                Return _application
            End Get
        End Property

        Friend ReadOnly Property Forms() As FormCollection
            Get
                Return _forms
            End Get
        End Property

        ''' <summary>
        ''' Holds the default instance of the main form, created on first use and again after it
        ''' was disposed.
        ''' </summary>
        Friend NotInheritable Class FormCollection
            Private _mainForm As MainForm

            Public ReadOnly Property MainForm() As MainForm
                Get
                    If _mainForm Is Nothing OrElse _mainForm.IsDisposed Then
                        _mainForm = New MainForm()
                    End If
                    Return _mainForm
                End Get
            End Property
        End Class
    End Module
End Namespace
