<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsDialog))
        Me.grpDestination = New System.Windows.Forms.GroupBox()
        Me.tbxDestinationFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.grpFileTypes = New System.Windows.Forms.GroupBox()
        Me.chbxHtm = New System.Windows.Forms.CheckBox()
        Me.chbxHtml = New System.Windows.Forms.CheckBox()
        Me.chbxAsp = New System.Windows.Forms.CheckBox()
        Me.chbxAspx = New System.Windows.Forms.CheckBox()
        Me.chbxAscx = New System.Windows.Forms.CheckBox()
        Me.chbxPhp = New System.Windows.Forms.CheckBox()
        Me.chbxPhp3 = New System.Windows.Forms.CheckBox()
        Me.chbxPhtml = New System.Windows.Forms.CheckBox()
        Me.chbxResx = New System.Windows.Forms.CheckBox()
        Me.chbxXlf = New System.Windows.Forms.CheckBox()
        Me.chbxXml = New System.Windows.Forms.CheckBox()
        Me.chbxChm = New System.Windows.Forms.CheckBox()
        Me.chbxIncludeSubDirectories = New System.Windows.Forms.CheckBox()
        Me.chbxCopyFiles = New System.Windows.Forms.CheckBox()
        Me.grpConnection = New System.Windows.Forms.GroupBox()
        Me.rbtnDirect = New System.Windows.Forms.RadioButton()
        Me.rbtnProxy = New System.Windows.Forms.RadioButton()
        Me.lblProxyAddress = New System.Windows.Forms.Label()
        Me.tbxProxyAddress = New System.Windows.Forms.TextBox()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.nudProxyPort = New System.Windows.Forms.NumericUpDown()
        Me.chbxLogOnToProxy = New System.Windows.Forms.CheckBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.tbxUserName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.tbxPassword = New System.Windows.Forms.TextBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cbxLanguage = New System.Windows.Forms.ComboBox()
        Me.chbxShowQuickStart = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.fbdDestination = New System.Windows.Forms.FolderBrowserDialog()
        Me.grpDestination.SuspendLayout()
        Me.grpFileTypes.SuspendLayout()
        Me.grpConnection.SuspendLayout()
        CType(Me.nudProxyPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDestination
        '
        Me.grpDestination.Controls.Add(Me.tbxDestinationFolder)
        Me.grpDestination.Controls.Add(Me.btnBrowse)
        resources.ApplyResources(Me.grpDestination, "grpDestination")
        Me.grpDestination.TabStop = False
        Me.grpDestination.Name = "grpDestination"
        '
        'tbxDestinationFolder
        '
        resources.ApplyResources(Me.tbxDestinationFolder, "tbxDestinationFolder")
        Me.tbxDestinationFolder.Name = "tbxDestinationFolder"
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.UseVisualStyleBackColor = True
        Me.btnBrowse.Name = "btnBrowse"
        '
        'grpFileTypes
        '
        Me.grpFileTypes.Controls.Add(Me.chbxHtm)
        Me.grpFileTypes.Controls.Add(Me.chbxHtml)
        Me.grpFileTypes.Controls.Add(Me.chbxAsp)
        Me.grpFileTypes.Controls.Add(Me.chbxAspx)
        Me.grpFileTypes.Controls.Add(Me.chbxAscx)
        Me.grpFileTypes.Controls.Add(Me.chbxPhp)
        Me.grpFileTypes.Controls.Add(Me.chbxPhp3)
        Me.grpFileTypes.Controls.Add(Me.chbxPhtml)
        Me.grpFileTypes.Controls.Add(Me.chbxResx)
        Me.grpFileTypes.Controls.Add(Me.chbxXlf)
        Me.grpFileTypes.Controls.Add(Me.chbxXml)
        Me.grpFileTypes.Controls.Add(Me.chbxChm)
        Me.grpFileTypes.Controls.Add(Me.chbxIncludeSubDirectories)
        Me.grpFileTypes.Controls.Add(Me.chbxCopyFiles)
        resources.ApplyResources(Me.grpFileTypes, "grpFileTypes")
        Me.grpFileTypes.TabStop = False
        Me.grpFileTypes.Name = "grpFileTypes"
        '
        'chbxHtm
        '
        resources.ApplyResources(Me.chbxHtm, "chbxHtm")
        Me.chbxHtm.UseVisualStyleBackColor = True
        Me.chbxHtm.Name = "chbxHtm"
        '
        'chbxHtml
        '
        resources.ApplyResources(Me.chbxHtml, "chbxHtml")
        Me.chbxHtml.UseVisualStyleBackColor = True
        Me.chbxHtml.Name = "chbxHtml"
        '
        'chbxAsp
        '
        resources.ApplyResources(Me.chbxAsp, "chbxAsp")
        Me.chbxAsp.UseVisualStyleBackColor = True
        Me.chbxAsp.Name = "chbxAsp"
        '
        'chbxAspx
        '
        resources.ApplyResources(Me.chbxAspx, "chbxAspx")
        Me.chbxAspx.UseVisualStyleBackColor = True
        Me.chbxAspx.Name = "chbxAspx"
        '
        'chbxAscx
        '
        resources.ApplyResources(Me.chbxAscx, "chbxAscx")
        Me.chbxAscx.UseVisualStyleBackColor = True
        Me.chbxAscx.Name = "chbxAscx"
        '
        'chbxPhp
        '
        resources.ApplyResources(Me.chbxPhp, "chbxPhp")
        Me.chbxPhp.UseVisualStyleBackColor = True
        Me.chbxPhp.Name = "chbxPhp"
        '
        'chbxPhp3
        '
        resources.ApplyResources(Me.chbxPhp3, "chbxPhp3")
        Me.chbxPhp3.UseVisualStyleBackColor = True
        Me.chbxPhp3.Name = "chbxPhp3"
        '
        'chbxPhtml
        '
        resources.ApplyResources(Me.chbxPhtml, "chbxPhtml")
        Me.chbxPhtml.UseVisualStyleBackColor = True
        Me.chbxPhtml.Name = "chbxPhtml"
        '
        'chbxResx
        '
        resources.ApplyResources(Me.chbxResx, "chbxResx")
        Me.chbxResx.UseVisualStyleBackColor = True
        Me.chbxResx.Name = "chbxResx"
        '
        'chbxXlf
        '
        resources.ApplyResources(Me.chbxXlf, "chbxXlf")
        Me.chbxXlf.UseVisualStyleBackColor = True
        Me.chbxXlf.Name = "chbxXlf"
        '
        'chbxXml
        '
        resources.ApplyResources(Me.chbxXml, "chbxXml")
        Me.chbxXml.UseVisualStyleBackColor = True
        Me.chbxXml.Name = "chbxXml"
        '
        'chbxChm
        '
        resources.ApplyResources(Me.chbxChm, "chbxChm")
        Me.chbxChm.UseVisualStyleBackColor = True
        Me.chbxChm.Name = "chbxChm"
        '
        'chbxIncludeSubDirectories
        '
        resources.ApplyResources(Me.chbxIncludeSubDirectories, "chbxIncludeSubDirectories")
        Me.chbxIncludeSubDirectories.UseVisualStyleBackColor = True
        Me.chbxIncludeSubDirectories.Name = "chbxIncludeSubDirectories"
        '
        'chbxCopyFiles
        '
        resources.ApplyResources(Me.chbxCopyFiles, "chbxCopyFiles")
        Me.chbxCopyFiles.UseVisualStyleBackColor = True
        Me.chbxCopyFiles.Name = "chbxCopyFiles"
        '
        'grpConnection
        '
        Me.grpConnection.Controls.Add(Me.rbtnDirect)
        Me.grpConnection.Controls.Add(Me.rbtnProxy)
        Me.grpConnection.Controls.Add(Me.lblProxyAddress)
        Me.grpConnection.Controls.Add(Me.tbxProxyAddress)
        Me.grpConnection.Controls.Add(Me.lblProxyPort)
        Me.grpConnection.Controls.Add(Me.nudProxyPort)
        Me.grpConnection.Controls.Add(Me.chbxLogOnToProxy)
        Me.grpConnection.Controls.Add(Me.lblUserName)
        Me.grpConnection.Controls.Add(Me.tbxUserName)
        Me.grpConnection.Controls.Add(Me.lblPassword)
        Me.grpConnection.Controls.Add(Me.tbxPassword)
        resources.ApplyResources(Me.grpConnection, "grpConnection")
        Me.grpConnection.TabStop = False
        Me.grpConnection.Name = "grpConnection"
        '
        'rbtnDirect
        '
        resources.ApplyResources(Me.rbtnDirect, "rbtnDirect")
        Me.rbtnDirect.TabStop = True
        Me.rbtnDirect.UseVisualStyleBackColor = True
        Me.rbtnDirect.Name = "rbtnDirect"
        '
        'rbtnProxy
        '
        resources.ApplyResources(Me.rbtnProxy, "rbtnProxy")
        Me.rbtnProxy.UseVisualStyleBackColor = True
        Me.rbtnProxy.Name = "rbtnProxy"
        '
        'lblProxyAddress
        '
        resources.ApplyResources(Me.lblProxyAddress, "lblProxyAddress")
        Me.lblProxyAddress.Name = "lblProxyAddress"
        '
        'tbxProxyAddress
        '
        resources.ApplyResources(Me.tbxProxyAddress, "tbxProxyAddress")
        Me.tbxProxyAddress.Name = "tbxProxyAddress"
        '
        'lblProxyPort
        '
        resources.ApplyResources(Me.lblProxyPort, "lblProxyPort")
        Me.lblProxyPort.Name = "lblProxyPort"
        '
        'nudProxyPort
        '
        resources.ApplyResources(Me.nudProxyPort, "nudProxyPort")
        Me.nudProxyPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudProxyPort.Name = "nudProxyPort"
        '
        'chbxLogOnToProxy
        '
        resources.ApplyResources(Me.chbxLogOnToProxy, "chbxLogOnToProxy")
        Me.chbxLogOnToProxy.UseVisualStyleBackColor = True
        Me.chbxLogOnToProxy.Name = "chbxLogOnToProxy"
        '
        'lblUserName
        '
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'tbxUserName
        '
        resources.ApplyResources(Me.tbxUserName, "tbxUserName")
        Me.tbxUserName.Name = "tbxUserName"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'tbxPassword
        '
        resources.ApplyResources(Me.tbxPassword, "tbxPassword")
        Me.tbxPassword.UseSystemPasswordChar = True
        Me.tbxPassword.Name = "tbxPassword"
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        '
        'cbxLanguage
        '
        resources.ApplyResources(Me.cbxLanguage, "cbxLanguage")
        Me.cbxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLanguage.FormattingEnabled = True
        Me.cbxLanguage.Name = "cbxLanguage"
        '
        'chbxShowQuickStart
        '
        resources.ApplyResources(Me.chbxShowQuickStart, "chbxShowQuickStart")
        Me.chbxShowQuickStart.UseVisualStyleBackColor = True
        Me.chbxShowQuickStart.Name = "chbxShowQuickStart"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.UseVisualStyleBackColor = True
        Me.btnOK.Name = "btnOK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Name = "btnCancel"
        '
        'SettingsDialog
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chbxShowQuickStart)
        Me.Controls.Add(Me.cbxLanguage)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.grpConnection)
        Me.Controls.Add(Me.grpFileTypes)
        Me.Controls.Add(Me.grpDestination)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.grpDestination.ResumeLayout(False)
        Me.grpDestination.PerformLayout()
        Me.grpFileTypes.ResumeLayout(False)
        Me.grpFileTypes.PerformLayout()
        Me.grpConnection.ResumeLayout(False)
        Me.grpConnection.PerformLayout()
        CType(Me.nudProxyPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDestination As System.Windows.Forms.GroupBox
    Friend WithEvents tbxDestinationFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents grpFileTypes As System.Windows.Forms.GroupBox
    Friend WithEvents chbxHtm As System.Windows.Forms.CheckBox
    Friend WithEvents chbxHtml As System.Windows.Forms.CheckBox
    Friend WithEvents chbxAsp As System.Windows.Forms.CheckBox
    Friend WithEvents chbxAspx As System.Windows.Forms.CheckBox
    Friend WithEvents chbxAscx As System.Windows.Forms.CheckBox
    Friend WithEvents chbxPhp As System.Windows.Forms.CheckBox
    Friend WithEvents chbxPhp3 As System.Windows.Forms.CheckBox
    Friend WithEvents chbxPhtml As System.Windows.Forms.CheckBox
    Friend WithEvents chbxResx As System.Windows.Forms.CheckBox
    Friend WithEvents chbxXlf As System.Windows.Forms.CheckBox
    Friend WithEvents chbxXml As System.Windows.Forms.CheckBox
    Friend WithEvents chbxChm As System.Windows.Forms.CheckBox
    Friend WithEvents chbxIncludeSubDirectories As System.Windows.Forms.CheckBox
    Friend WithEvents chbxCopyFiles As System.Windows.Forms.CheckBox
    Friend WithEvents grpConnection As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnDirect As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnProxy As System.Windows.Forms.RadioButton
    Friend WithEvents lblProxyAddress As System.Windows.Forms.Label
    Friend WithEvents tbxProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPort As System.Windows.Forms.Label
    Friend WithEvents nudProxyPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents chbxLogOnToProxy As System.Windows.Forms.CheckBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents tbxUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents tbxPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cbxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents chbxShowQuickStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents fbdDestination As System.Windows.Forms.FolderBrowserDialog
End Class
