<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TranslationMemoryForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TranslationMemoryForm))
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.tbxSearch = New System.Windows.Forms.TextBox()
        Me.lblFrequency = New System.Windows.Forms.Label()
        Me.nudFrequency = New System.Windows.Forms.NumericUpDown()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lvwTranslations = New UtilityClasses.FlickerFreeListView()
        Me.colSource = New System.Windows.Forms.ColumnHeader()
        Me.colTarget = New System.Windows.Forms.ColumnHeader()
        Me.lvwDeletedItems = New UtilityClasses.FlickerFreeListView()
        Me.colDeletedSource = New System.Windows.Forms.ColumnHeader()
        Me.colDeletedTarget = New System.Windows.Forms.ColumnHeader()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.tbxTargetText = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnFindReplace = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSearch
        '
        resources.ApplyResources(Me.lblSearch, "lblSearch")
        Me.lblSearch.Name = "lblSearch"
        '
        'tbxSearch
        '
        resources.ApplyResources(Me.tbxSearch, "tbxSearch")
        Me.tbxSearch.Name = "tbxSearch"
        '
        'lblFrequency
        '
        resources.ApplyResources(Me.lblFrequency, "lblFrequency")
        Me.lblFrequency.Name = "lblFrequency"
        '
        'nudFrequency
        '
        resources.ApplyResources(Me.nudFrequency, "nudFrequency")
        Me.nudFrequency.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudFrequency.Name = "nudFrequency"
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lvwTranslations
        '
        Me.lvwTranslations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSource, Me.colTarget})
        Me.lvwTranslations.CheckBoxes = True
        Me.lvwTranslations.FullRowSelect = True
        Me.lvwTranslations.HideSelection = False
        resources.ApplyResources(Me.lvwTranslations, "lvwTranslations")
        Me.lvwTranslations.Name = "lvwTranslations"
        Me.lvwTranslations.UseCompatibleStateImageBehavior = False
        Me.lvwTranslations.View = System.Windows.Forms.View.Details
        '
        'colSource
        '
        resources.ApplyResources(Me.colSource, "colSource")
        '
        'colTarget
        '
        resources.ApplyResources(Me.colTarget, "colTarget")
        '
        'lvwDeletedItems
        '
        Me.lvwDeletedItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDeletedSource, Me.colDeletedTarget})
        resources.ApplyResources(Me.lvwDeletedItems, "lvwDeletedItems")
        Me.lvwDeletedItems.Name = "lvwDeletedItems"
        Me.lvwDeletedItems.UseCompatibleStateImageBehavior = False
        Me.lvwDeletedItems.View = System.Windows.Forms.View.Details
        '
        'colDeletedSource
        '
        resources.ApplyResources(Me.colDeletedSource, "colDeletedSource")
        '
        'colDeletedTarget
        '
        resources.ApplyResources(Me.colDeletedTarget, "colDeletedTarget")
        '
        'lblTarget
        '
        resources.ApplyResources(Me.lblTarget, "lblTarget")
        Me.lblTarget.Name = "lblTarget"
        '
        'tbxTargetText
        '
        resources.ApplyResources(Me.tbxTargetText, "tbxTargetText")
        Me.tbxTargetText.Name = "tbxTargetText"
        '
        'btnUpdate
        '
        resources.ApplyResources(Me.btnUpdate, "btnUpdate")
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnFindReplace
        '
        resources.ApplyResources(Me.btnFindReplace, "btnFindReplace")
        Me.btnFindReplace.Name = "btnFindReplace"
        Me.btnFindReplace.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TranslationMemoryForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnFindReplace)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.tbxTargetText)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.lvwDeletedItems)
        Me.Controls.Add(Me.lvwTranslations)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.nudFrequency)
        Me.Controls.Add(Me.lblFrequency)
        Me.Controls.Add(Me.tbxSearch)
        Me.Controls.Add(Me.lblSearch)
        Me.MinimizeBox = False
        Me.Name = "TranslationMemoryForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents tbxSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblFrequency As System.Windows.Forms.Label
    Friend WithEvents nudFrequency As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lvwTranslations As UtilityClasses.FlickerFreeListView
    Friend WithEvents colSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTarget As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwDeletedItems As UtilityClasses.FlickerFreeListView
    Friend WithEvents colDeletedSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDeletedTarget As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents tbxTargetText As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnFindReplace As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
