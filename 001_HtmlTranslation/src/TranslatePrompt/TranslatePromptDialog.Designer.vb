Namespace TranslatePrompt
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TranslatePromptDialog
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TranslatePromptDialog))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.chbxDoForAll = New System.Windows.Forms.CheckBox()
        Me.btnOverwrite = New System.Windows.Forms.Button()
        Me.btnSkip = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'chbxDoForAll
        '
        resources.ApplyResources(Me.chbxDoForAll, "chbxDoForAll")
        Me.chbxDoForAll.Name = "chbxDoForAll"
        Me.chbxDoForAll.UseVisualStyleBackColor = True
        '
        'btnOverwrite
        '
        Me.btnOverwrite.DialogResult = System.Windows.Forms.DialogResult.Yes
        resources.ApplyResources(Me.btnOverwrite, "btnOverwrite")
        Me.btnOverwrite.Name = "btnOverwrite"
        Me.btnOverwrite.UseVisualStyleBackColor = True
        '
        'btnSkip
        '
        Me.btnSkip.DialogResult = System.Windows.Forms.DialogResult.No
        resources.ApplyResources(Me.btnSkip, "btnSkip")
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TranslatePromptDialog
        '
        Me.AcceptButton = Me.btnOverwrite
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.btnOverwrite)
        Me.Controls.Add(Me.chbxDoForAll)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TranslatePromptDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents chbxDoForAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnOverwrite As System.Windows.Forms.Button
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
