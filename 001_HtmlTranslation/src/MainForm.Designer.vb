Partial Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.tbarAddFileAndFolder = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbarFileToTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbarFolderToTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarLblTranslateFrom = New System.Windows.Forms.ToolStripLabel()
        Me.cbxFromLanguage = New System.Windows.Forms.ToolStripComboBox()
        Me.toolstriplblTo = New System.Windows.Forms.ToolStripLabel()
        Me.cbxToLanguage = New System.Windows.Forms.ToolStripComboBox()
        Me.separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarTranslate = New System.Windows.Forms.ToolStripButton()
        Me.tbarStop = New System.Windows.Forms.ToolStripButton()
        Me.separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarWordsToExclude = New System.Windows.Forms.ToolStripButton()
        Me.tbarTagsToExclude = New System.Windows.Forms.ToolStripButton()
        Me.separator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarTranslationMemory = New System.Windows.Forms.ToolStripButton()
        Me.separator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarSettings = New System.Windows.Forms.ToolStripButton()
        Me.separator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarHelp = New System.Windows.Forms.ToolStripButton()
        Me.separator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarBuyNow = New System.Windows.Forms.ToolStripButton()
        Me.tbarUpdateAvailable = New System.Windows.Forms.ToolStripButton()
        Me.tbarActivate = New System.Windows.Forms.ToolStripButton()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddFilesToTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddFolderToTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpenSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenTranslatedFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpenSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenDestinationFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyTranslatedFileTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveProfileAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecentProfiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuWordsToExclude = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTagsToExclude = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSaveSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUnselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClearStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateSupportedLanguages = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGeneralSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSiteTranslatorHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVideoTutorial = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQuickStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPurchaseSiteTranslator = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEnterSerialNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeactivateST = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOnlineResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSupportForums = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContactTechnicalSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTalnevelNewsLetter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckUpgrade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAboutSiteTranslator = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStripForShowingStatus = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlstrplblBrowserStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SetFolderBrowserDialog(New System.Windows.Forms.FolderBrowserDialog())
        Me.SetErrorProvider(New System.Windows.Forms.ErrorProvider(Me.components))
        Me.btnback = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnforward = New System.Windows.Forms.Button()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.btnUrlTranslate = New System.Windows.Forms.Button()
        Me.tbctrlSiteTranslator = New System.Windows.Forms.TabControl()
        Me.tbpageSite = New System.Windows.Forms.TabPage()
        Me.btnClearList = New System.Windows.Forms.Button()
        Me.lblSupportedFilesInfo = New System.Windows.Forms.Label()
        Me.lvwConversion = New UtilityClasses.FlickerFreeListView()
        Me.colCheckedFile = New System.Windows.Forms.ColumnHeader()
        Me.colSourceFile = New System.Windows.Forms.ColumnHeader()
        Me.colSourceLanguage = New System.Windows.Forms.ColumnHeader()
        Me.colDestinationFile = New System.Windows.Forms.ColumnHeader()
        Me.colTargetLanguage = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.cmnuForListView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuAddFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAddFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuOpenOriginalFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuOpenTranslatedFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuOpenSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuOpenDestinationFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuCopyTranslatedFileTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuUnselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuUncheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuRetranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSaveSummaryAndTranslate = New System.Windows.Forms.Button()
        Me.tbpageUrl = New System.Windows.Forms.TabPage()
        Me.pnlWebBrowser = New System.Windows.Forms.Panel()
        Me.webBrowser = New ExtendedWebBrowser.WebBrowser2()
        Me.pnlUrlToolbar = New System.Windows.Forms.TableLayoutPanel()
        Me.cbxUrl = New CustomControls.WheellessComboBox()
        Me.StatusStripForShowingProgress = New System.Windows.Forms.StatusStrip()
        Me.statusStripLblTotalNoOfFiles = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStripLblNoOfFilesSelected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStripLblEmpty = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pbarOverAllProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.pbarFileProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusStripForFileFolderName = New System.Windows.Forms.StatusStrip()
        Me.statusStripLblSourceFileNameHeader = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStripLblSourceFileName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStripLblDestinationFolderHeader = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusStripLblDestinationFolder = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogSecondary = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ToolStripMain.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.StatusStripForShowingStatus.SuspendLayout()
        CType(Me.GetErrorProvider(), System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbctrlSiteTranslator.SuspendLayout()
        Me.tbpageSite.SuspendLayout()
        Me.cmnuForListView.SuspendLayout()
        Me.tbpageUrl.SuspendLayout()
        Me.pnlWebBrowser.SuspendLayout()
        Me.pnlUrlToolbar.SuspendLayout()
        Me.StatusStripForShowingProgress.SuspendLayout()
        Me.StatusStripForFileFolderName.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripMain
        '
        resources.ApplyResources(Me.ToolStripMain, "ToolStripMain")
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarAddFileAndFolder, Me.separator1, Me.tbarLblTranslateFrom, Me.cbxFromLanguage, Me.toolstriplblTo, Me.cbxToLanguage, Me.separator2, Me.tbarTranslate, Me.tbarStop, Me.separator3, Me.tbarWordsToExclude, Me.tbarTagsToExclude, Me.separator4, Me.tbarTranslationMemory, Me.separator5, Me.tbarSettings, Me.separator6, Me.tbarHelp, Me.separator7, Me.tbarBuyNow, Me.tbarUpdateAvailable, Me.tbarActivate})
        Me.ToolStripMain.Name = "ToolStripMain"
        '
        'tbarAddFileAndFolder
        '
        Me.tbarAddFileAndFolder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarFileToTranslate, Me.tbarFolderToTranslate})
        Me.tbarAddFileAndFolder.Image = AppText.ImageResources.ToolbarAddImage()
        resources.ApplyResources(Me.tbarAddFileAndFolder, "tbarAddFileAndFolder")
        Me.tbarAddFileAndFolder.Name = "tbarAddFileAndFolder"
        '
        'tbarFileToTranslate
        '
        Me.tbarFileToTranslate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbarFileToTranslate.Name = "tbarFileToTranslate"
        resources.ApplyResources(Me.tbarFileToTranslate, "tbarFileToTranslate")
        '
        'tbarFolderToTranslate
        '
        Me.tbarFolderToTranslate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbarFolderToTranslate.Name = "tbarFolderToTranslate"
        resources.ApplyResources(Me.tbarFolderToTranslate, "tbarFolderToTranslate")
        '
        'separator1
        '
        Me.separator1.Name = "separator1"
        resources.ApplyResources(Me.separator1, "separator1")
        '
        'tbarLblTranslateFrom
        '
        Me.tbarLblTranslateFrom.Name = "tbarLblTranslateFrom"
        resources.ApplyResources(Me.tbarLblTranslateFrom, "tbarLblTranslateFrom")
        '
        'cbxFromLanguage
        '
        Me.cbxFromLanguage.BackColor = System.Drawing.SystemColors.Window
        Me.cbxFromLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxFromLanguage, "cbxFromLanguage")
        Me.cbxFromLanguage.Name = "cbxFromLanguage"
        '
        'toolstriplblTo
        '
        Me.toolstriplblTo.Name = "toolstriplblTo"
        resources.ApplyResources(Me.toolstriplblTo, "toolstriplblTo")
        '
        'cbxToLanguage
        '
        Me.cbxToLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxToLanguage, "cbxToLanguage")
        Me.cbxToLanguage.Name = "cbxToLanguage"
        '
        'separator2
        '
        Me.separator2.Name = "separator2"
        resources.ApplyResources(Me.separator2, "separator2")
        '
        'tbarTranslate
        '
        Me.tbarTranslate.Image = AppText.ImageResources.ToolbarTranslateImage()
        resources.ApplyResources(Me.tbarTranslate, "tbarTranslate")
        Me.tbarTranslate.Name = "tbarTranslate"
        '
        'tbarStop
        '
        Me.tbarStop.Image = AppText.ImageResources.ToolbarStopImage()
        resources.ApplyResources(Me.tbarStop, "tbarStop")
        Me.tbarStop.Name = "tbarStop"
        '
        'separator3
        '
        Me.separator3.Name = "separator3"
        resources.ApplyResources(Me.separator3, "separator3")
        '
        'tbarWordsToExclude
        '
        Me.tbarWordsToExclude.Image = AppText.ImageResources.ToolbarWordsToExcludeImage()
        resources.ApplyResources(Me.tbarWordsToExclude, "tbarWordsToExclude")
        Me.tbarWordsToExclude.Name = "tbarWordsToExclude"
        '
        'tbarTagsToExclude
        '
        Me.tbarTagsToExclude.Image = AppText.ImageResources.ToolbarTagsToExcludeImage()
        resources.ApplyResources(Me.tbarTagsToExclude, "tbarTagsToExclude")
        Me.tbarTagsToExclude.Name = "tbarTagsToExclude"
        '
        'separator4
        '
        Me.separator4.Name = "separator4"
        resources.ApplyResources(Me.separator4, "separator4")
        '
        'tbarTranslationMemory
        '
        Me.tbarTranslationMemory.Image = AppText.ImageResources.ToolbarTranslationMemoryImage()
        resources.ApplyResources(Me.tbarTranslationMemory, "tbarTranslationMemory")
        Me.tbarTranslationMemory.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.tbarTranslationMemory.Name = "tbarTranslationMemory"
        '
        'separator5
        '
        Me.separator5.Name = "separator5"
        resources.ApplyResources(Me.separator5, "separator5")
        '
        'tbarSettings
        '
        Me.tbarSettings.Image = AppText.ImageResources.ToolbarSettingsImage()
        resources.ApplyResources(Me.tbarSettings, "tbarSettings")
        Me.tbarSettings.Name = "tbarSettings"
        '
        'separator6
        '
        Me.separator6.Name = "separator6"
        resources.ApplyResources(Me.separator6, "separator6")
        '
        'tbarHelp
        '
        Me.tbarHelp.Image = AppText.ImageResources.ToolbarHelpImage()
        resources.ApplyResources(Me.tbarHelp, "tbarHelp")
        Me.tbarHelp.Name = "tbarHelp"
        '
        'separator7
        '
        Me.separator7.Name = "separator7"
        resources.ApplyResources(Me.separator7, "separator7")
        '
        'tbarBuyNow
        '
        Me.tbarBuyNow.Image = AppText.ImageResources.ToolbarBuyNowImage()
        resources.ApplyResources(Me.tbarBuyNow, "tbarBuyNow")
        Me.tbarBuyNow.Name = "tbarBuyNow"
        '
        'tbarUpdateAvailable
        '
        Me.tbarUpdateAvailable.Image = AppText.ImageResources.ToolbarUpdateAvailableImage()
        resources.ApplyResources(Me.tbarUpdateAvailable, "tbarUpdateAvailable")
        Me.tbarUpdateAvailable.Name = "tbarUpdateAvailable"
        '
        'tbarActivate
        '
        Me.tbarActivate.Image = AppText.ImageResources.ToolbarActivateImage()
        resources.ApplyResources(Me.tbarActivate, "tbarActivate")
        Me.tbarActivate.Name = "tbarActivate"
        '
        'MenuStripMain
        '
        resources.ApplyResources(Me.MenuStripMain, "MenuStripMain")
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuTools, Me.mnuHelp})
        Me.MenuStripMain.Name = "MenuStripMain"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuFileSeparator1, Me.mnuTranslate, Me.mnuFileSeparator2, Me.mnuOpenSourceFile, Me.mnuOpenTranslatedFile, Me.mnuFileSeparator3, Me.mnuOpenSourceFolder, Me.mnuOpenDestinationFolder, Me.mnuCopyTranslatedFileTo, Me.mnuFileSeparator4, Me.mnuNewProfile, Me.mnuOpenProfile, Me.mnuSaveProfile, Me.mnuSaveProfileAs, Me.mnuRecentProfiles, Me.mnuFileSeparator5, Me.mnuWordsToExclude, Me.mnuTagsToExclude, Me.mnuFileSeparator6, Me.mnuSaveSummary, Me.mnuFileSeparator7, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        '
        'mnuAdd
        '
        Me.mnuAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddFilesToTranslate, Me.mnuAddFolderToTranslate})
        Me.mnuAdd.Image = AppText.ImageResources.MenuAddImage()
        Me.mnuAdd.Name = "mnuAdd"
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        '
        'mnuAddFilesToTranslate
        '
        Me.mnuAddFilesToTranslate.Name = "mnuAddFilesToTranslate"
        resources.ApplyResources(Me.mnuAddFilesToTranslate, "mnuAddFilesToTranslate")
        '
        'mnuAddFolderToTranslate
        '
        Me.mnuAddFolderToTranslate.Name = "mnuAddFolderToTranslate"
        resources.ApplyResources(Me.mnuAddFolderToTranslate, "mnuAddFolderToTranslate")
        '
        'mnuFileSeparator1
        '
        Me.mnuFileSeparator1.Name = "mnuFileSeparator1"
        resources.ApplyResources(Me.mnuFileSeparator1, "mnuFileSeparator1")
        '
        'mnuTranslate
        '
        Me.mnuTranslate.Image = AppText.ImageResources.MenuTranslateImage()
        Me.mnuTranslate.Name = "mnuTranslate"
        resources.ApplyResources(Me.mnuTranslate, "mnuTranslate")
        '
        'mnuFileSeparator2
        '
        Me.mnuFileSeparator2.Name = "mnuFileSeparator2"
        resources.ApplyResources(Me.mnuFileSeparator2, "mnuFileSeparator2")
        '
        'mnuOpenSourceFile
        '
        Me.mnuOpenSourceFile.Name = "mnuOpenSourceFile"
        resources.ApplyResources(Me.mnuOpenSourceFile, "mnuOpenSourceFile")
        '
        'mnuOpenTranslatedFile
        '
        Me.mnuOpenTranslatedFile.Name = "mnuOpenTranslatedFile"
        resources.ApplyResources(Me.mnuOpenTranslatedFile, "mnuOpenTranslatedFile")
        '
        'mnuFileSeparator3
        '
        Me.mnuFileSeparator3.Name = "mnuFileSeparator3"
        resources.ApplyResources(Me.mnuFileSeparator3, "mnuFileSeparator3")
        '
        'mnuOpenSourceFolder
        '
        Me.mnuOpenSourceFolder.Name = "mnuOpenSourceFolder"
        resources.ApplyResources(Me.mnuOpenSourceFolder, "mnuOpenSourceFolder")
        '
        'mnuOpenDestinationFolder
        '
        Me.mnuOpenDestinationFolder.Name = "mnuOpenDestinationFolder"
        resources.ApplyResources(Me.mnuOpenDestinationFolder, "mnuOpenDestinationFolder")
        '
        'mnuCopyTranslatedFileTo
        '
        Me.mnuCopyTranslatedFileTo.Name = "mnuCopyTranslatedFileTo"
        resources.ApplyResources(Me.mnuCopyTranslatedFileTo, "mnuCopyTranslatedFileTo")
        '
        'mnuFileSeparator4
        '
        Me.mnuFileSeparator4.Name = "mnuFileSeparator4"
        resources.ApplyResources(Me.mnuFileSeparator4, "mnuFileSeparator4")
        '
        'mnuNewProfile
        '
        Me.mnuNewProfile.Image = AppText.ImageResources.MenuNewProfileImage()
        Me.mnuNewProfile.Name = "mnuNewProfile"
        resources.ApplyResources(Me.mnuNewProfile, "mnuNewProfile")
        '
        'mnuOpenProfile
        '
        Me.mnuOpenProfile.Image = AppText.ImageResources.MenuOpenProfileImage()
        Me.mnuOpenProfile.Name = "mnuOpenProfile"
        resources.ApplyResources(Me.mnuOpenProfile, "mnuOpenProfile")
        '
        'mnuSaveProfile
        '
        Me.mnuSaveProfile.Image = AppText.ImageResources.MenuSaveProfileImage()
        Me.mnuSaveProfile.Name = "mnuSaveProfile"
        resources.ApplyResources(Me.mnuSaveProfile, "mnuSaveProfile")
        '
        'mnuSaveProfileAs
        '
        Me.mnuSaveProfileAs.Name = "mnuSaveProfileAs"
        resources.ApplyResources(Me.mnuSaveProfileAs, "mnuSaveProfileAs")
        '
        'mnuRecentProfiles
        '
        Me.mnuRecentProfiles.Name = "mnuRecentProfiles"
        resources.ApplyResources(Me.mnuRecentProfiles, "mnuRecentProfiles")
        '
        'mnuFileSeparator5
        '
        Me.mnuFileSeparator5.Name = "mnuFileSeparator5"
        resources.ApplyResources(Me.mnuFileSeparator5, "mnuFileSeparator5")
        '
        'mnuWordsToExclude
        '
        Me.mnuWordsToExclude.Image = AppText.ImageResources.MenuWordsToExcludeImage()
        Me.mnuWordsToExclude.Name = "mnuWordsToExclude"
        resources.ApplyResources(Me.mnuWordsToExclude, "mnuWordsToExclude")
        '
        'mnuTagsToExclude
        '
        Me.mnuTagsToExclude.Image = AppText.ImageResources.MenuTagsToExcludeImage()
        Me.mnuTagsToExclude.Name = "mnuTagsToExclude"
        resources.ApplyResources(Me.mnuTagsToExclude, "mnuTagsToExclude")
        '
        'mnuFileSeparator6
        '
        Me.mnuFileSeparator6.Name = "mnuFileSeparator6"
        resources.ApplyResources(Me.mnuFileSeparator6, "mnuFileSeparator6")
        '
        'mnuSaveSummary
        '
        Me.mnuSaveSummary.Name = "mnuSaveSummary"
        resources.ApplyResources(Me.mnuSaveSummary, "mnuSaveSummary")
        '
        'mnuFileSeparator7
        '
        Me.mnuFileSeparator7.Name = "mnuFileSeparator7"
        resources.ApplyResources(Me.mnuFileSeparator7, "mnuFileSeparator7")
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        resources.ApplyResources(Me.mnuExit, "mnuExit")
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectAll, Me.mnuUnselectAll, Me.mnuEditSeparator1, Me.mnuRemove, Me.mnuRemoveAll, Me.mnuEditSeparator2, Me.mnuClearStatus})
        Me.mnuEdit.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        resources.ApplyResources(Me.mnuSelectAll, "mnuSelectAll")
        '
        'mnuUnselectAll
        '
        Me.mnuUnselectAll.Name = "mnuUnselectAll"
        resources.ApplyResources(Me.mnuUnselectAll, "mnuUnselectAll")
        '
        'mnuEditSeparator1
        '
        Me.mnuEditSeparator1.Name = "mnuEditSeparator1"
        resources.ApplyResources(Me.mnuEditSeparator1, "mnuEditSeparator1")
        '
        'mnuRemove
        '
        Me.mnuRemove.Name = "mnuRemove"
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        '
        'mnuRemoveAll
        '
        Me.mnuRemoveAll.Name = "mnuRemoveAll"
        resources.ApplyResources(Me.mnuRemoveAll, "mnuRemoveAll")
        '
        'mnuEditSeparator2
        '
        Me.mnuEditSeparator2.Name = "mnuEditSeparator2"
        resources.ApplyResources(Me.mnuEditSeparator2, "mnuEditSeparator2")
        '
        'mnuClearStatus
        '
        Me.mnuClearStatus.Name = "mnuClearStatus"
        resources.ApplyResources(Me.mnuClearStatus, "mnuClearStatus")
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuView, Me.mnuUpdateSupportedLanguages, Me.mnuToolsSeparator1, Me.mnuGeneralSetting})
        Me.mnuTools.Name = "mnuTools"
        resources.ApplyResources(Me.mnuTools, "mnuTools")
        '
        'mnuView
        '
        Me.mnuView.Image = AppText.ImageResources.MenuViewImage()
        Me.mnuView.Name = "mnuView"
        resources.ApplyResources(Me.mnuView, "mnuView")
        '
        'mnuUpdateSupportedLanguages
        '
        Me.mnuUpdateSupportedLanguages.Name = "mnuUpdateSupportedLanguages"
        resources.ApplyResources(Me.mnuUpdateSupportedLanguages, "mnuUpdateSupportedLanguages")
        '
        'mnuToolsSeparator1
        '
        Me.mnuToolsSeparator1.Name = "mnuToolsSeparator1"
        resources.ApplyResources(Me.mnuToolsSeparator1, "mnuToolsSeparator1")
        '
        'mnuGeneralSetting
        '
        Me.mnuGeneralSetting.Image = AppText.ImageResources.MenuGeneralSettingImage()
        Me.mnuGeneralSetting.Name = "mnuGeneralSetting"
        resources.ApplyResources(Me.mnuGeneralSetting, "mnuGeneralSetting")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSiteTranslatorHelp, Me.mnuVideoTutorial, Me.mnuQuickStart, Me.mnuHelpSeparator1, Me.mnuPurchaseSiteTranslator, Me.mnuEnterSerialNumber, Me.mnuDeactivateST, Me.mnuHelpSeparator2, Me.mnuOnlineResources, Me.mnuSupportForums, Me.mnuContactTechnicalSupport, Me.mnuTalnevelNewsLetter, Me.mnuCheckUpgrade, Me.mnuHelpSeparator3, Me.mnuAboutSiteTranslator})
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuSiteTranslatorHelp
        '
        Me.mnuSiteTranslatorHelp.Image = AppText.ImageResources.MenuHelpImage()
        Me.mnuSiteTranslatorHelp.Name = "mnuSiteTranslatorHelp"
        resources.ApplyResources(Me.mnuSiteTranslatorHelp, "mnuSiteTranslatorHelp")
        '
        'mnuVideoTutorial
        '
        Me.mnuVideoTutorial.Name = "mnuVideoTutorial"
        resources.ApplyResources(Me.mnuVideoTutorial, "mnuVideoTutorial")
        '
        'mnuQuickStart
        '
        Me.mnuQuickStart.Name = "mnuQuickStart"
        resources.ApplyResources(Me.mnuQuickStart, "mnuQuickStart")
        '
        'mnuHelpSeparator1
        '
        Me.mnuHelpSeparator1.Name = "mnuHelpSeparator1"
        resources.ApplyResources(Me.mnuHelpSeparator1, "mnuHelpSeparator1")
        '
        'mnuPurchaseSiteTranslator
        '
        Me.mnuPurchaseSiteTranslator.Name = "mnuPurchaseSiteTranslator"
        resources.ApplyResources(Me.mnuPurchaseSiteTranslator, "mnuPurchaseSiteTranslator")
        '
        'mnuEnterSerialNumber
        '
        Me.mnuEnterSerialNumber.Name = "mnuEnterSerialNumber"
        resources.ApplyResources(Me.mnuEnterSerialNumber, "mnuEnterSerialNumber")
        '
        'mnuDeactivateST
        '
        Me.mnuDeactivateST.Name = "mnuDeactivateST"
        resources.ApplyResources(Me.mnuDeactivateST, "mnuDeactivateST")
        '
        'mnuHelpSeparator2
        '
        Me.mnuHelpSeparator2.Name = "mnuHelpSeparator2"
        resources.ApplyResources(Me.mnuHelpSeparator2, "mnuHelpSeparator2")
        '
        'mnuOnlineResources
        '
        Me.mnuOnlineResources.Name = "mnuOnlineResources"
        resources.ApplyResources(Me.mnuOnlineResources, "mnuOnlineResources")
        '
        'mnuSupportForums
        '
        Me.mnuSupportForums.Name = "mnuSupportForums"
        resources.ApplyResources(Me.mnuSupportForums, "mnuSupportForums")
        '
        'mnuContactTechnicalSupport
        '
        Me.mnuContactTechnicalSupport.Name = "mnuContactTechnicalSupport"
        resources.ApplyResources(Me.mnuContactTechnicalSupport, "mnuContactTechnicalSupport")
        '
        'mnuTalnevelNewsLetter
        '
        Me.mnuTalnevelNewsLetter.Name = "mnuTalnevelNewsLetter"
        resources.ApplyResources(Me.mnuTalnevelNewsLetter, "mnuTalnevelNewsLetter")
        '
        'mnuCheckUpgrade
        '
        Me.mnuCheckUpgrade.Name = "mnuCheckUpgrade"
        resources.ApplyResources(Me.mnuCheckUpgrade, "mnuCheckUpgrade")
        '
        'mnuHelpSeparator3
        '
        Me.mnuHelpSeparator3.Name = "mnuHelpSeparator3"
        resources.ApplyResources(Me.mnuHelpSeparator3, "mnuHelpSeparator3")
        '
        'mnuAboutSiteTranslator
        '
        Me.mnuAboutSiteTranslator.Name = "mnuAboutSiteTranslator"
        resources.ApplyResources(Me.mnuAboutSiteTranslator, "mnuAboutSiteTranslator")
        '
        'StatusStripForShowingStatus
        '
        resources.ApplyResources(Me.StatusStripForShowingStatus, "StatusStripForShowingStatus")
        Me.StatusStripForShowingStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.tlstrplblBrowserStatus})
        Me.StatusStripForShowingStatus.Name = "StatusStripForShowingStatus"
        Me.StatusStripForShowingStatus.ShowItemToolTips = True
        Me.StatusStripForShowingStatus.SizingGrip = False
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Spring = True
        '
        'tlstrplblBrowserStatus
        '
        resources.ApplyResources(Me.tlstrplblBrowserStatus, "tlstrplblBrowserStatus")
        Me.tlstrplblBrowserStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tlstrplblBrowserStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.tlstrplblBrowserStatus.Name = "tlstrplblBrowserStatus"
        '
        'ErrorProvider
        '
        Me.GetErrorProvider().ContainerControl = Me
        '
        'btnback
        '
        resources.ApplyResources(Me.btnback, "btnback")
        Me.btnback.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Window
        Me.btnback.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Window
        Me.btnback.Image = AppText.ImageResources.BackImage()
        Me.btnback.Name = "btnback"
        Me.btnback.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Image = AppText.ImageResources.RefreshImage()
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnGo
        '
        resources.ApplyResources(Me.btnGo, "btnGo")
        Me.btnGo.Image = AppText.ImageResources.GoImage()
        Me.btnGo.Name = "btnGo"
        Me.btnGo.TabStop = False
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnforward
        '
        resources.ApplyResources(Me.btnforward, "btnforward")
        Me.btnforward.Image = AppText.ImageResources.ForwardImage()
        Me.btnforward.Name = "btnforward"
        Me.btnforward.UseVisualStyleBackColor = True
        '
        'btnHistory
        '
        resources.ApplyResources(Me.btnHistory, "btnHistory")
        Me.btnHistory.Image = AppText.ImageResources.HistoryImage()
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.UseVisualStyleBackColor = True
        '
        'btnUrlTranslate
        '
        resources.ApplyResources(Me.btnUrlTranslate, "btnUrlTranslate")
        Me.btnUrlTranslate.Name = "btnUrlTranslate"
        Me.btnUrlTranslate.UseVisualStyleBackColor = True
        '
        'tbctrlSiteTranslator
        '
        Me.tbctrlSiteTranslator.Controls.Add(Me.tbpageSite)
        Me.tbctrlSiteTranslator.Controls.Add(Me.tbpageUrl)
        resources.ApplyResources(Me.tbctrlSiteTranslator, "tbctrlSiteTranslator")
        Me.tbctrlSiteTranslator.HotTrack = True
        Me.tbctrlSiteTranslator.Name = "tbctrlSiteTranslator"
        Me.tbctrlSiteTranslator.SelectedIndex = 0
        '
        'tbpageSite
        '
        Me.tbpageSite.Controls.Add(Me.btnClearList)
        Me.tbpageSite.Controls.Add(Me.lblSupportedFilesInfo)
        Me.tbpageSite.Controls.Add(Me.lvwConversion)
        Me.tbpageSite.Controls.Add(Me.btnSaveSummaryAndTranslate)
        resources.ApplyResources(Me.tbpageSite, "tbpageSite")
        Me.tbpageSite.Name = "tbpageSite"
        Me.tbpageSite.UseVisualStyleBackColor = True
        '
        'btnClearList
        '
        resources.ApplyResources(Me.btnClearList, "btnClearList")
        Me.btnClearList.Name = "btnClearList"
        Me.btnClearList.UseVisualStyleBackColor = True
        '
        'lblSupportedFilesInfo
        '
        resources.ApplyResources(Me.lblSupportedFilesInfo, "lblSupportedFilesInfo")
        Me.lblSupportedFilesInfo.Name = "lblSupportedFilesInfo"
        '
        'lvwConversion
        '
        resources.ApplyResources(Me.lvwConversion, "lvwConversion")
        Me.lvwConversion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwConversion.CheckBoxes = True
        Me.lvwConversion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCheckedFile, Me.colSourceFile, Me.colSourceLanguage, Me.colDestinationFile, Me.colTargetLanguage, Me.colStatus})
        Me.lvwConversion.ContextMenuStrip = Me.cmnuForListView
        Me.lvwConversion.FullRowSelect = True
        Me.lvwConversion.GridLines = True
        Me.lvwConversion.HideSelection = False
        Me.lvwConversion.Name = "lvwConversion"
        Me.lvwConversion.ShowItemToolTips = True
        Me.lvwConversion.UseCompatibleStateImageBehavior = False
        Me.lvwConversion.View = System.Windows.Forms.View.Details
        '
        'colCheckedFile
        '
        resources.ApplyResources(Me.colCheckedFile, "colCheckedFile")
        '
        'colSourceFile
        '
        resources.ApplyResources(Me.colSourceFile, "colSourceFile")
        '
        'colSourceLanguage
        '
        resources.ApplyResources(Me.colSourceLanguage, "colSourceLanguage")
        '
        'colDestinationFile
        '
        resources.ApplyResources(Me.colDestinationFile, "colDestinationFile")
        '
        'colTargetLanguage
        '
        resources.ApplyResources(Me.colTargetLanguage, "colTargetLanguage")
        '
        'colStatus
        '
        resources.ApplyResources(Me.colStatus, "colStatus")
        '
        'cmnuForListView
        '
        Me.cmnuForListView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAddFiles, Me.cmnuAddFolder, Me.cmnuSeparator1, Me.cmnuOpenOriginalFile, Me.cmnuOpenTranslatedFile, Me.cmnuSeparator2, Me.cmnuOpenSourceFolder, Me.cmnuOpenDestinationFolder, Me.cmnuCopyTranslatedFileTo, Me.cmnuSeparator3, Me.cmnuSelectAll, Me.cmnuUnselectAll, Me.cmnuSeparator4, Me.cmnuCheck, Me.cmnuUncheck, Me.cmnuSeparator5, Me.cmnuRemove, Me.cmnuRemoveAll, Me.cmnuSeparator6, Me.cmnuRetranslate})
        Me.cmnuForListView.Name = "cmnuForListView"
        resources.ApplyResources(Me.cmnuForListView, "cmnuForListView")
        '
        'cmnuAddFiles
        '
        Me.cmnuAddFiles.Name = "cmnuAddFiles"
        resources.ApplyResources(Me.cmnuAddFiles, "cmnuAddFiles")
        '
        'cmnuAddFolder
        '
        Me.cmnuAddFolder.Name = "cmnuAddFolder"
        resources.ApplyResources(Me.cmnuAddFolder, "cmnuAddFolder")
        '
        'cmnuSeparator1
        '
        Me.cmnuSeparator1.Name = "cmnuSeparator1"
        resources.ApplyResources(Me.cmnuSeparator1, "cmnuSeparator1")
        '
        'cmnuOpenOriginalFile
        '
        Me.cmnuOpenOriginalFile.Name = "cmnuOpenOriginalFile"
        resources.ApplyResources(Me.cmnuOpenOriginalFile, "cmnuOpenOriginalFile")
        '
        'cmnuOpenTranslatedFile
        '
        Me.cmnuOpenTranslatedFile.Name = "cmnuOpenTranslatedFile"
        resources.ApplyResources(Me.cmnuOpenTranslatedFile, "cmnuOpenTranslatedFile")
        '
        'cmnuSeparator2
        '
        Me.cmnuSeparator2.Name = "cmnuSeparator2"
        resources.ApplyResources(Me.cmnuSeparator2, "cmnuSeparator2")
        '
        'cmnuOpenSourceFolder
        '
        Me.cmnuOpenSourceFolder.Name = "cmnuOpenSourceFolder"
        resources.ApplyResources(Me.cmnuOpenSourceFolder, "cmnuOpenSourceFolder")
        '
        'cmnuOpenDestinationFolder
        '
        Me.cmnuOpenDestinationFolder.Name = "cmnuOpenDestinationFolder"
        resources.ApplyResources(Me.cmnuOpenDestinationFolder, "cmnuOpenDestinationFolder")
        '
        'cmnuCopyTranslatedFileTo
        '
        Me.cmnuCopyTranslatedFileTo.Name = "cmnuCopyTranslatedFileTo"
        resources.ApplyResources(Me.cmnuCopyTranslatedFileTo, "cmnuCopyTranslatedFileTo")
        '
        'cmnuSeparator3
        '
        Me.cmnuSeparator3.Name = "cmnuSeparator3"
        resources.ApplyResources(Me.cmnuSeparator3, "cmnuSeparator3")
        '
        'cmnuSelectAll
        '
        Me.cmnuSelectAll.Name = "cmnuSelectAll"
        resources.ApplyResources(Me.cmnuSelectAll, "cmnuSelectAll")
        '
        'cmnuUnselectAll
        '
        Me.cmnuUnselectAll.Name = "cmnuUnselectAll"
        resources.ApplyResources(Me.cmnuUnselectAll, "cmnuUnselectAll")
        '
        'cmnuSeparator4
        '
        Me.cmnuSeparator4.Name = "cmnuSeparator4"
        resources.ApplyResources(Me.cmnuSeparator4, "cmnuSeparator4")
        '
        'cmnuCheck
        '
        Me.cmnuCheck.Name = "cmnuCheck"
        resources.ApplyResources(Me.cmnuCheck, "cmnuCheck")
        '
        'cmnuUncheck
        '
        Me.cmnuUncheck.Name = "cmnuUncheck"
        resources.ApplyResources(Me.cmnuUncheck, "cmnuUncheck")
        '
        'cmnuSeparator5
        '
        Me.cmnuSeparator5.Name = "cmnuSeparator5"
        resources.ApplyResources(Me.cmnuSeparator5, "cmnuSeparator5")
        '
        'cmnuRemove
        '
        Me.cmnuRemove.Name = "cmnuRemove"
        resources.ApplyResources(Me.cmnuRemove, "cmnuRemove")
        '
        'cmnuRemoveAll
        '
        Me.cmnuRemoveAll.Name = "cmnuRemoveAll"
        resources.ApplyResources(Me.cmnuRemoveAll, "cmnuRemoveAll")
        '
        'cmnuSeparator6
        '
        Me.cmnuSeparator6.Name = "cmnuSeparator6"
        resources.ApplyResources(Me.cmnuSeparator6, "cmnuSeparator6")
        '
        'cmnuRetranslate
        '
        Me.cmnuRetranslate.Name = "cmnuRetranslate"
        resources.ApplyResources(Me.cmnuRetranslate, "cmnuRetranslate")
        '
        'btnSaveSummaryAndTranslate
        '
        resources.ApplyResources(Me.btnSaveSummaryAndTranslate, "btnSaveSummaryAndTranslate")
        Me.btnSaveSummaryAndTranslate.Name = "btnSaveSummaryAndTranslate"
        Me.btnSaveSummaryAndTranslate.UseVisualStyleBackColor = True
        '
        'tbpageUrl
        '
        Me.tbpageUrl.Controls.Add(Me.pnlWebBrowser)
        Me.tbpageUrl.Controls.Add(Me.pnlUrlToolbar)
        resources.ApplyResources(Me.tbpageUrl, "tbpageUrl")
        Me.tbpageUrl.Name = "tbpageUrl"
        Me.tbpageUrl.UseVisualStyleBackColor = True
        '
        'pnlWebBrowser
        '
        Me.pnlWebBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWebBrowser.Controls.Add(Me.webBrowser)
        resources.ApplyResources(Me.pnlWebBrowser, "pnlWebBrowser")
        Me.pnlWebBrowser.Name = "pnlWebBrowser"
        Me.pnlWebBrowser.TabStop = True
        '
        'webBrowser
        '
        Me.webBrowser.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.webBrowser.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.webBrowser, "webBrowser")
        Me.webBrowser.IsWebBrowserContextMenuEnabled = False
        Me.webBrowser.Name = "webBrowser"
        Me.webBrowser.ScriptErrorsSuppressed = True
        Me.webBrowser.WebBrowserShortcutsEnabled = False
        '
        'pnlUrlToolbar
        '
        resources.ApplyResources(Me.pnlUrlToolbar, "pnlUrlToolbar")
        Me.pnlUrlToolbar.Controls.Add(Me.btnback, 0, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.btnRefresh, 4, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.btnUrlTranslate, 6, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.btnGo, 5, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.btnforward, 1, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.btnHistory, 2, 0)
        Me.pnlUrlToolbar.Controls.Add(Me.cbxUrl, 3, 0)
        Me.pnlUrlToolbar.Name = "pnlUrlToolbar"
        '
        'cbxUrl
        '
        resources.ApplyResources(Me.cbxUrl, "cbxUrl")
        Me.cbxUrl.FormattingEnabled = True
        Me.cbxUrl.Name = "cbxUrl"
        '
        'StatusStripForShowingProgress
        '
        Me.StatusStripForShowingProgress.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusStripLblTotalNoOfFiles, Me.statusStripLblNoOfFilesSelected, Me.statusStripLblEmpty, Me.pbarOverAllProgress, Me.pbarFileProgress})
        resources.ApplyResources(Me.StatusStripForShowingProgress, "StatusStripForShowingProgress")
        Me.StatusStripForShowingProgress.Name = "StatusStripForShowingProgress"
        Me.StatusStripForShowingProgress.SizingGrip = False
        '
        'statusStripLblTotalNoOfFiles
        '
        resources.ApplyResources(Me.statusStripLblTotalNoOfFiles, "statusStripLblTotalNoOfFiles")
        Me.statusStripLblTotalNoOfFiles.Name = "statusStripLblTotalNoOfFiles"
        '
        'statusStripLblNoOfFilesSelected
        '
        resources.ApplyResources(Me.statusStripLblNoOfFilesSelected, "statusStripLblNoOfFilesSelected")
        Me.statusStripLblNoOfFilesSelected.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.statusStripLblNoOfFilesSelected.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.statusStripLblNoOfFilesSelected.Name = "statusStripLblNoOfFilesSelected"
        '
        'statusStripLblEmpty
        '
        Me.statusStripLblEmpty.Name = "statusStripLblEmpty"
        resources.ApplyResources(Me.statusStripLblEmpty, "statusStripLblEmpty")
        '
        'pbarOverAllProgress
        '
        Me.pbarOverAllProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.pbarOverAllProgress.Name = "pbarOverAllProgress"
        resources.ApplyResources(Me.pbarOverAllProgress, "pbarOverAllProgress")
        Me.pbarOverAllProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'pbarFileProgress
        '
        Me.pbarFileProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.pbarFileProgress.Name = "pbarFileProgress"
        resources.ApplyResources(Me.pbarFileProgress, "pbarFileProgress")
        Me.pbarFileProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'StatusStripForFileFolderName
        '
        Me.StatusStripForFileFolderName.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusStripLblSourceFileNameHeader, Me.statusStripLblSourceFileName, Me.statusStripLblDestinationFolderHeader, Me.statusStripLblDestinationFolder})
        resources.ApplyResources(Me.StatusStripForFileFolderName, "StatusStripForFileFolderName")
        Me.StatusStripForFileFolderName.Name = "StatusStripForFileFolderName"
        Me.StatusStripForFileFolderName.ShowItemToolTips = True
        Me.StatusStripForFileFolderName.SizingGrip = False
        '
        'statusStripLblSourceFileNameHeader
        '
        Me.statusStripLblSourceFileNameHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.statusStripLblSourceFileNameHeader.Name = "statusStripLblSourceFileNameHeader"
        resources.ApplyResources(Me.statusStripLblSourceFileNameHeader, "statusStripLblSourceFileNameHeader")
        '
        'statusStripLblSourceFileName
        '
        resources.ApplyResources(Me.statusStripLblSourceFileName, "statusStripLblSourceFileName")
        Me.statusStripLblSourceFileName.AutoToolTip = True
        Me.statusStripLblSourceFileName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.statusStripLblSourceFileName.Name = "statusStripLblSourceFileName"
        '
        'statusStripLblDestinationFolderHeader
        '
        Me.statusStripLblDestinationFolderHeader.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusStripLblDestinationFolderHeader.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.statusStripLblDestinationFolderHeader.Name = "statusStripLblDestinationFolderHeader"
        resources.ApplyResources(Me.statusStripLblDestinationFolderHeader, "statusStripLblDestinationFolderHeader")
        '
        'statusStripLblDestinationFolder
        '
        resources.ApplyResources(Me.statusStripLblDestinationFolder, "statusStripLblDestinationFolder")
        Me.statusStripLblDestinationFolder.AutoToolTip = True
        Me.statusStripLblDestinationFolder.IsLink = True
        Me.statusStripLblDestinationFolder.Name = "statusStripLblDestinationFolder"
        Me.statusStripLblDestinationFolder.Spring = True
        '
        'SaveFileDialog
        '
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "openFileDialog1"
        '
        'OpenFileDialogSecondary
        '
        Me.OpenFileDialogSecondary.FileName = "openFileDialog1"
        Me.OpenFileDialogSecondary.Multiselect = True
        Me.OpenFileDialogSecondary.RestoreDirectory = True
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.tbctrlSiteTranslator)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.StatusStripForFileFolderName)
        Me.Controls.Add(Me.StatusStripForShowingProgress)
        Me.Controls.Add(Me.StatusStripForShowingStatus)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "MainForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.StatusStripForShowingStatus.ResumeLayout(False)
        Me.StatusStripForShowingStatus.PerformLayout()
        CType(Me.GetErrorProvider(), System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbctrlSiteTranslator.ResumeLayout(False)
        Me.tbpageSite.ResumeLayout(False)
        Me.tbpageSite.PerformLayout()
        Me.cmnuForListView.ResumeLayout(False)
        Me.tbpageUrl.ResumeLayout(False)
        Me.pnlWebBrowser.ResumeLayout(False)
        Me.pnlUrlToolbar.ResumeLayout(False)
        Me.StatusStripForShowingProgress.ResumeLayout(False)
        Me.StatusStripForShowingProgress.PerformLayout()
        Me.StatusStripForFileFolderName.ResumeLayout(False)
        Me.StatusStripForFileFolderName.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
