<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindAndReplaceForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FindAndReplaceForm))
        Me.lblFindWhat = New System.Windows.Forms.Label()
        Me.lblReplaceWith = New System.Windows.Forms.Label()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.btnFindAll = New System.Windows.Forms.Button()
        Me.btnReplaceAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cbxFindWhole = New System.Windows.Forms.CheckBox()
        Me.cbxMatchCase = New System.Windows.Forms.CheckBox()
        Me.errFindReplace = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbxFindText = New System.Windows.Forms.TextBox()
        Me.tbarReplaceText = New System.Windows.Forms.TextBox()
        Me.btnReplace = New System.Windows.Forms.Button()
        CType(Me.errFindReplace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFindWhat
        '
        resources.ApplyResources(Me.lblFindWhat, "lblFindWhat")
        Me.lblFindWhat.Name = "lblFindWhat"
        '
        'lblReplaceWith
        '
        resources.ApplyResources(Me.lblReplaceWith, "lblReplaceWith")
        Me.lblReplaceWith.Name = "lblReplaceWith"
        '
        'btnFindNext
        '
        resources.ApplyResources(Me.btnFindNext, "btnFindNext")
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.UseVisualStyleBackColor = True
        '
        'btnFindAll
        '
        resources.ApplyResources(Me.btnFindAll, "btnFindAll")
        Me.btnFindAll.Name = "btnFindAll"
        Me.btnFindAll.UseVisualStyleBackColor = True
        '
        'btnReplaceAll
        '
        resources.ApplyResources(Me.btnReplaceAll, "btnReplaceAll")
        Me.btnReplaceAll.Name = "btnReplaceAll"
        Me.btnReplaceAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbxFindWhole
        '
        resources.ApplyResources(Me.cbxFindWhole, "cbxFindWhole")
        Me.cbxFindWhole.Name = "cbxFindWhole"
        Me.cbxFindWhole.UseVisualStyleBackColor = True
        '
        'cbxMatchCase
        '
        resources.ApplyResources(Me.cbxMatchCase, "cbxMatchCase")
        Me.cbxMatchCase.Name = "cbxMatchCase"
        Me.cbxMatchCase.UseVisualStyleBackColor = True
        '
        'errFindReplace
        '
        Me.errFindReplace.ContainerControl = Me
        '
        'tbxFindText
        '
        resources.ApplyResources(Me.tbxFindText, "tbxFindText")
        Me.tbxFindText.Name = "tbxFindText"
        '
        'tbarReplaceText
        '
        resources.ApplyResources(Me.tbarReplaceText, "tbarReplaceText")
        Me.tbarReplaceText.Name = "tbarReplaceText"
        '
        'btnReplace
        '
        resources.ApplyResources(Me.btnReplace, "btnReplace")
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'FindAndReplaceForm
        '
        Me.AcceptButton = Me.btnFindNext
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.tbarReplaceText)
        Me.Controls.Add(Me.tbxFindText)
        Me.Controls.Add(Me.cbxMatchCase)
        Me.Controls.Add(Me.cbxFindWhole)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnReplaceAll)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.btnFindAll)
        Me.Controls.Add(Me.btnFindNext)
        Me.Controls.Add(Me.lblReplaceWith)
        Me.Controls.Add(Me.lblFindWhat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindAndReplaceForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.errFindReplace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFindWhat As System.Windows.Forms.Label
    Friend WithEvents lblReplaceWith As System.Windows.Forms.Label
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents btnFindAll As System.Windows.Forms.Button
    Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbxFindWhole As System.Windows.Forms.CheckBox
    Friend WithEvents cbxMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents errFindReplace As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbxFindText As System.Windows.Forms.TextBox
    Friend WithEvents tbarReplaceText As System.Windows.Forms.TextBox
    Friend WithEvents btnReplace As System.Windows.Forms.Button
End Class
