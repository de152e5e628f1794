' Stand-in for the vendor's licensing library STLicensor (serial key dialog, activation,
' registration), which no registry here serves. This copy is never registered: no key,
' setting or date registers it, the serial key dialog and deactivation refuse, and the trial
' runs.

Namespace STLicensor

    ''' <summary>
    ''' Licence of the program: always unregistered, with no serial number.
    ''' </summary>
    Public Class Licensor

        Private ReadOnly _version As String

        Public Sub New(ByVal productKey As String, ByVal version As String)
            _version = version
        End Sub

        ''' <summary>
        ''' Whether a registration being renewed is the world language pack.
        ''' </summary>
        Public Property RenewWorldLanguagePack As Boolean

        ''' <summary>
        ''' True ends the program at start. No licence dialog asks for that: the trial runs.
        ''' </summary>
        Public Function CanClose() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Whether a registration dialog was shown at start: none is.
        ''' </summary>
        Public Function RegistrationDlgLoaded() As Boolean
            Return False
        End Function

        Public Function IsRegistered() As Boolean
            Return SerialNumber() <> String.Empty
        End Function

        ''' <summary>
        ''' The serial number this copy is registered with: none.
        ''' </summary>
        Public Function SerialNumber() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' The serial key dialog: no serial key can be activated, so it tells the user and
        ''' refuses (False).
        ''' </summary>
        Public Function OpenSerialKeyDlg(ByVal owner As IWin32Window) As Boolean
            MessageBox.Show(owner, "No serial key can be activated: this copy of version " & _version & " runs as a trial.", "Serial key", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Function

        ''' <summary>
        ''' Deactivation: with no licence active it tells the user and refuses (False).
        ''' </summary>
        Public Function DeActivateLicense(ByVal owner As IWin32Window) As Boolean
            MessageBox.Show(owner, "No licence is active on this copy, so none can be deactivated.", "Deactivate licence", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Function

    End Class

End Namespace

Namespace STLicensor.common

    ''' <summary>
    ''' Format strings of the licensing library.
    ''' </summary>
    Public Class CoreResources

        ''' <summary>
        ''' {0} status of a translation, {1} the reason.
        ''' </summary>
        Public Shared ReadOnly Property ST_STATUS_MAIN_GRID_TRANSLATION_MESSAGE As String
            Get
                Return "{0} ({1})"
            End Get
        End Property

        ''' <summary>
        ''' {0} label, {1} number of files.
        ''' </summary>
        Public Shared ReadOnly Property ST_STATUS_STRIP_LBL_TOTAL_NO_OF_FILES_TEXT As String
            Get
                Return "{0} {1}"
            End Get
        End Property

    End Class

End Namespace
