<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaitForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Public WithEvents lblMessage As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WaitForm))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tmrShowForm = New System.Windows.Forms.Timer(Me.components)
        Me.pbxBarLoader = New System.Windows.Forms.PictureBox()
        CType(Me.pbxBarLoader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoEllipsis = true
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'tmrShowForm
        '
        Me.tmrShowForm.Interval = 1000
        '
        'pbxBarLoader
        '
        Me.pbxBarLoader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbxBarLoader, "pbxBarLoader")
        Me.pbxBarLoader.Name = "pbxBarLoader"
        Me.pbxBarLoader.TabStop = false
        '
        'WaitForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.pbxBarLoader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "WaitForm"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        CType(Me.pbxBarLoader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents tmrShowForm As System.Windows.Forms.Timer
    Friend WithEvents pbxBarLoader As System.Windows.Forms.PictureBox
End Class
