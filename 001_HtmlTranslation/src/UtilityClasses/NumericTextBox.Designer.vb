Namespace UtilityClasses
Partial Class NumericTextBox
    Inherits System.Windows.Forms.TextBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.ttipForPort Is Nothing Then
            Me.ttipForPort.Dispose()
            Me.ttipForPort = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ttipForPort = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ttipForPort
        '
        Me.ttipForPort.IsBalloon = True
        Me.ttipForPort.ShowAlways = True
        Me.ttipForPort.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Error
        Me.ttipForPort.ToolTipTitle = My.Resources.strError
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ttipForPort As System.Windows.Forms.ToolTip

End Class
End Namespace
