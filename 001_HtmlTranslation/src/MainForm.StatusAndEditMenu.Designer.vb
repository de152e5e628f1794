Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbarWordsToExclude As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbarTagsToExclude As System.Windows.Forms.ToolStripButton
    Friend WithEvents separator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusStripForFileFolderName As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusStripForShowingProgress As System.Windows.Forms.StatusStrip
    Friend WithEvents statusStripLblSourceFileNameHeader As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusStripLblDestinationFolderHeader As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusStripLblDestinationFolder As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pbarOverAllProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents pbarFileProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents statusStripLblTotalNoOfFiles As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusStripLblEmpty As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents colSourceLanguage As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTargetLanguage As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnuAddFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAddFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuUnselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuCheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuUncheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuRemoveAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddFilesToTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddFolderToTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenTranslatedFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpenSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenDestinationFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopyTranslatedFileTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusStripLblSourceFileName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSupportedFilesInfo As System.Windows.Forms.Label
    Friend WithEvents separator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon

End Class
