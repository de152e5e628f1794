''' <summary>
''' Named texts of the file list and the status bar, read from SR.resx.
''' </summary>
Friend Class SR

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("SR", GetType(SR).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Friend Shared Function GetString(ByVal name As String) As String
        Return ResourceManager.GetString(name)
    End Function

End Class
