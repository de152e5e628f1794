Imports System.ComponentModel
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoryForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer.
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoryForm))
        Me.pnlCommandHolder = New System.Windows.Forms.Panel()
        Me.lvwHistory = New UtilityClasses.FlickerFreeListView()
        Me.colURL = New System.Windows.Forms.ColumnHeader()
        Me.lblSizingGrip = New HistoryForm.SizingGripLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pnlCommandHolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCommandHolder
        '
        Me.pnlCommandHolder.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCommandHolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCommandHolder.Controls.Add(Me.lvwHistory)
        Me.pnlCommandHolder.Controls.Add(Me.lblSizingGrip)
        resources.ApplyResources(Me.pnlCommandHolder, "lblCommandPanel")
        Me.pnlCommandHolder.Name = "lblCommandPanel"
        '
        'lvwHistory
        '
        Me.lvwHistory.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwHistory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colURL})
        Me.lvwHistory.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwHistory.FullRowSelect = True
        Me.lvwHistory.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        resources.ApplyResources(Me.lvwHistory, "lvwHistory")
        Me.lvwHistory.Name = "lvwHistory"
        Me.lvwHistory.UseCompatibleStateImageBehavior = False
        Me.lvwHistory.View = System.Windows.Forms.View.Details
        '
        'colURL
        '
        resources.ApplyResources(Me.colURL, "colURL")
        '
        'lblSizingGrip
        '
        Me.lblSizingGrip.BackColor = System.Drawing.Color.Transparent
        Me.lblSizingGrip.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        resources.ApplyResources(Me.lblSizingGrip, "lblSizingGrip")
        Me.lblSizingGrip.Name = "lblSizingGrip"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'HistoryForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Button1
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.pnlCommandHolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "HistoryForm"
        Me.ShowInTaskbar = False
        Me.pnlCommandHolder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblSizingGrip As HistoryForm.SizingGripLabel
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Friend WithEvents lvwHistory As UtilityClasses.FlickerFreeListView
    Friend WithEvents colURL As System.Windows.Forms.ColumnHeader
    Private pnlCommandHolder As System.Windows.Forms.Panel
End Class
