''' <summary>
''' Edits the general settings: destination folder, file types, subfolders and copying, the
''' connection, the interface language and the quick start. OK puts them into
''' Globals.objGeneralSettings and writes the settings file.
''' </summary>
Public Class SettingsDialog

#Region "Constructors"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        For Each language As LocalizationLanguages In [Enum].GetValues(GetType(LocalizationLanguages))
            Me.cbxLanguage.Items.Add(StrConv(language.ToString(), VbStrConv.ProperCase))
        Next
        ShowSettings(Globals.objGeneralSettings)
    End Sub

#End Region

#Region "Private methods"

    Private Sub ShowSettings(ByVal settings As Settings)
        Me.tbxDestinationFolder.Text = settings.DestinationFolder

        With settings.CurrentFileSettings
            Me.chbxHtm.Checked = .TranslateHtm
            Me.chbxHtml.Checked = .TranslateHtml
            Me.chbxAsp.Checked = .TranslateAsp
            Me.chbxAspx.Checked = .TranslateAspx
            Me.chbxAscx.Checked = .TranslateAscx
            Me.chbxPhp.Checked = .TranslatePhp
            Me.chbxPhp3.Checked = .TranslatePhp3
            Me.chbxPhtml.Checked = .TranslatePhtml
            Me.chbxResx.Checked = .TranslateResx
            Me.chbxXlf.Checked = .TranslateXlf
            Me.chbxXml.Checked = .TranslateXml
            Me.chbxChm.Checked = .TranslateChm
            Me.chbxIncludeSubDirectories.Checked = .IncludeSubDirectories
            Me.chbxCopyFiles.Checked = .CopyFiles
        End With

        Me.rbtnDirect.Checked = (settings.CurrentConnectionType = ConnectionType.Direct)
        Me.rbtnProxy.Checked = (settings.CurrentConnectionType = ConnectionType.Proxy)
        With settings.CurrentProxySettings
            Me.tbxProxyAddress.Text = .IPAddress
            Me.nudProxyPort.Value = .Port
            Me.chbxLogOnToProxy.Checked = .LogOnToProxy
            Me.tbxUserName.Text = .UserName
            Me.tbxPassword.Text = .Password
        End With
        EnableProxyControls()

        ' The combo lists the languages in the order of their values.
        Me.cbxLanguage.SelectedIndex = CInt(settings.CurrentLocalizationLanguage)
        Me.chbxShowQuickStart.Checked = settings.ShowQuickStartOnStartUp
    End Sub

    Private Sub EnableProxyControls()
        Me.tbxProxyAddress.Enabled = Me.rbtnProxy.Checked
        Me.nudProxyPort.Enabled = Me.rbtnProxy.Checked
        Me.chbxLogOnToProxy.Enabled = Me.rbtnProxy.Checked
        Me.tbxUserName.Enabled = Me.rbtnProxy.Checked AndAlso Me.chbxLogOnToProxy.Checked
        Me.tbxPassword.Enabled = Me.rbtnProxy.Checked AndAlso Me.chbxLogOnToProxy.Checked
    End Sub

#End Region

#Region "Form events"

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Me.fbdDestination.SelectedPath = Me.tbxDestinationFolder.Text
        If Me.fbdDestination.ShowDialog(Me) = DialogResult.OK Then
            Me.tbxDestinationFolder.Text = Me.fbdDestination.SelectedPath
        End If
    End Sub

    Private Sub OnConnectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnProxy.CheckedChanged, chbxLogOnToProxy.CheckedChanged
        EnableProxyControls()
    End Sub

    ''' <summary>
    ''' The new settings are in force before the file is written, so they hold for this session
    ''' even when writing fails.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim settings As Settings = Globals.objGeneralSettings
        settings.DestinationFolder = Me.tbxDestinationFolder.Text

        Dim fileSettings As FileSettings = settings.CurrentFileSettings
        fileSettings.TranslateHtm = Me.chbxHtm.Checked
        fileSettings.TranslateHtml = Me.chbxHtml.Checked
        fileSettings.TranslateAsp = Me.chbxAsp.Checked
        fileSettings.TranslateAspx = Me.chbxAspx.Checked
        fileSettings.TranslateAscx = Me.chbxAscx.Checked
        fileSettings.TranslatePhp = Me.chbxPhp.Checked
        fileSettings.TranslatePhp3 = Me.chbxPhp3.Checked
        fileSettings.TranslatePhtml = Me.chbxPhtml.Checked
        fileSettings.TranslateResx = Me.chbxResx.Checked
        fileSettings.TranslateXlf = Me.chbxXlf.Checked
        fileSettings.TranslateXml = Me.chbxXml.Checked
        fileSettings.TranslateChm = Me.chbxChm.Checked
        fileSettings.IncludeSubDirectories = Me.chbxIncludeSubDirectories.Checked
        fileSettings.CopyFiles = Me.chbxCopyFiles.Checked
        settings.CurrentFileSettings = fileSettings

        If Me.rbtnProxy.Checked Then
            settings.CurrentConnectionType = ConnectionType.Proxy
        Else
            settings.CurrentConnectionType = ConnectionType.Direct
        End If
        settings.CurrentProxySettings.IsProxyEnabled = Me.rbtnProxy.Checked
        settings.CurrentProxySettings.IPAddress = Me.tbxProxyAddress.Text
        settings.CurrentProxySettings.Port = CInt(Me.nudProxyPort.Value)
        settings.CurrentProxySettings.LogOnToProxy = Me.chbxLogOnToProxy.Checked
        settings.CurrentProxySettings.UserName = Me.tbxUserName.Text
        settings.CurrentProxySettings.Password = Me.tbxPassword.Text

        settings.CurrentLocalizationLanguage = CType(Me.cbxLanguage.SelectedIndex, LocalizationLanguages)
        settings.ShowQuickStartOnStartUp = Me.chbxShowQuickStart.Checked

        Globals.objGeneralSettings = settings
        settings.WriteToXml()
        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

End Class
