Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuNewProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecentProfiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents toolstriplblTo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbxToLanguage As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnuUpdateSupportedLanguages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbarStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuContactTechnicalSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbarBuyNow As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialogSecondary As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbarUpdateAvailable As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFileSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuWordsToExclude As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTagsToExclude As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSaveSummaryAndTranslate As System.Windows.Forms.Button
    Friend WithEvents mnuSaveProfileAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuForListView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuOpenDestinationFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpenSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpenOriginalFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuOpenTranslatedFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuCopyTranslatedFileTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuRetranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbxUrl As CustomControls.WheellessComboBox
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
    Friend WithEvents tbarAddFileAndFolder As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbarFileToTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbarFolderToTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwConversion As UtilityClasses.FlickerFreeListView
    Friend WithEvents colCheckedFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSourceFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDestinationFile As System.Windows.Forms.ColumnHeader
End Class
