Namespace TranslationReview
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TranslationResultsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TranslationResultsForm))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lvwResults = New UtilityClasses.FlickerFreeListView()
        Me.colSource = New System.Windows.Forms.ColumnHeader()
        Me.colTarget = New System.Windows.Forms.ColumnHeader()
        Me.colComment = New System.Windows.Forms.ColumnHeader()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'lvwResults
        '
        Me.lvwResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSource, Me.colTarget, Me.colComment})
        Me.lvwResults.FullRowSelect = True
        Me.lvwResults.HideSelection = False
        resources.ApplyResources(Me.lvwResults, "lvwResults")
        Me.lvwResults.MultiSelect = False
        Me.lvwResults.Name = "lvwResults"
        Me.lvwResults.UseCompatibleStateImageBehavior = False
        Me.lvwResults.View = System.Windows.Forms.View.Details
        '
        'colSource
        '
        resources.ApplyResources(Me.colSource, "colSource")
        '
        'colTarget
        '
        resources.ApplyResources(Me.colTarget, "colTarget")
        '
        'colComment
        '
        resources.ApplyResources(Me.colComment, "colComment")
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TranslationResultsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvwResults)
        Me.Controls.Add(Me.lblMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TranslationResultsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lvwResults As UtilityClasses.FlickerFreeListView
    Friend WithEvents colSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTarget As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComment As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
