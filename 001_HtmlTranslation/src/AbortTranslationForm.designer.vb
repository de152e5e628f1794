<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AbortTranslationForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing AndAlso m_SafePen IsNot Nothing Then m_SafePen.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbortTranslationForm))
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.pbxIcon = New System.Windows.Forms.PictureBox()
        Me.pnlCommandArea = New System.Windows.Forms.Panel()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCommandArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.Name = "lblDescription"
        '
        'btnNo
        '
        resources.ApplyResources(Me.btnNo, "btnNo")
        Me.btnNo.Name = "btnNo"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'btnYes
        '
        resources.ApplyResources(Me.btnYes, "btnYes")
        Me.btnYes.Name = "btnYes"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'pbxIcon
        '
        resources.ApplyResources(Me.pbxIcon, "pbxIcon")
        Me.pbxIcon.Name = "pbxIcon"
        Me.pbxIcon.TabStop = False
        '
        'pnlCommandArea
        '
        resources.ApplyResources(Me.pnlCommandArea, "pnlCommandArea")
        Me.pnlCommandArea.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommandArea.Controls.Add(Me.btnYes)
        Me.pnlCommandArea.Controls.Add(Me.btnNo)
        Me.pnlCommandArea.Name = "pnlCommandArea"
        '
        'AbortTranslationForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlCommandArea)
        Me.Controls.Add(Me.pbxIcon)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AbortTranslationForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCommandArea.ResumeLayout(False)
        Me.pnlCommandArea.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCommandArea As System.Windows.Forms.Panel
End Class
