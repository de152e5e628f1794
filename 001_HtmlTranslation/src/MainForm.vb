' Partial declaration of a Windows Forms main window that holds its designer-managed components
' and the fields shared by the rest of the class. It declares Win32 list-view and header message
' constants and a SendMessage import for changing column headers through native messages.
' Background workers, dialogs, tooltips and the browser control are WithEvents fields, so handlers
' elsewhere in the class can attach to them with Handles clauses.
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Threading
Imports FirebirdSql.Data.FirebirdClient
Imports UtilityClasses
Imports System.Web
Imports HtmlTranslation
Imports System.ComponentModel
Imports GoogleTranslateAPI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer code is kept out of the debugger's user code, so stepping skips this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Child components are released only on an explicit Dispose, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if a component throws while
            ' being disposed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Container that owns designer-created components; Dispose releases everything registered in
    ''' it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FolderBrowserDialogDestination As FolderBrowserDialog
    Friend WithEvents errproSiteTranslator As ErrorProvider
    Friend WithEvents OpenFileDialogForProfile As OpenFileDialog
    Friend WithEvents OpenFileDialogForFiles As OpenFileDialog
    Friend WithEvents ttipForMainForm As ToolTip
    Friend WithEvents mnuSaveSummary As ToolStripMenuItem
    Friend WithEvents statusStripLblNoOfFilesSelected As ToolStripStatusLabel
    Friend WithEvents mnuQuickStart As ToolStripMenuItem
    Friend WithEvents separator7 As ToolStripSeparator
    Friend WithEvents mnuDeactivateST As ToolStripMenuItem
    Friend WithEvents tlstrplblBrowserStatus As ToolStripStatusLabel
    Friend WithEvents webBrowser As ExtendedWebBrowser.WebBrowser2
    Friend WithEvents tbarActivate As ToolStripButton
    Friend WithEvents btnClearList As Button
    Friend WithEvents mnuVideoTutorial As ToolStripMenuItem

#Region "Win32 SendMessage Code"

#Region " Win32 Structures and constants "
    ''' <summary>
    ''' Standard Win32 message codes: 4127 is LVM_FIRST (4096) plus 31, returning the list view's
    ''' header control handle.
    ''' </summary>
    Public Const LVM_GETHEADER As Integer = 4127
    ''' <summary>
    ''' 4616 is HDM_FIRST (4608) plus 8, assigning an image list to a header control.
    ''' </summary>
    Public Const HDM_SETIMAGELIST As Integer = 4616

    ''' <summary>
    ''' 4096 plus 26; sent with an LVCOLUMN passed by reference, whose mask says which members are
    ''' read.
    ''' </summary>
    Public Const LVM_SETCOLUMN As Integer = 4122
    ''' <summary>
    ''' Mask bits are combined with Or: LVCF_FMT Or LVCF_IMAGE gives 17, so both the format and the
    ''' image index are applied.
    ''' </summary>
    Public Const LVCF_FMT As Integer = 1
    Public Const LVCF_IMAGE As Integer = 16
    ''' <summary>
    ''' Format flag telling the column to draw an image from the header's image list.
    ''' </summary>
    Public Const LVCFMT_IMAGE As Integer = 2048
#End Region

    'This 'dll import' statement gives you access to the SendMessage API
    Public Declare Auto Function SendMessage Lib "user32" ( _
        ByVal hWnd As IntPtr, _
        ByVal msg As Integer, _
        ByVal wParam As Integer, _
        ByRef lParam As LVCOLUMN) As IntPtr

#End Region


    Friend WithEvents _launchMenuItem As ToolStripMenuItem
    Friend WithEvents _launchMenuSeparator As ToolStripSeparator

#Region "Declaration of Variables and Objects"
    Private _fileIconList As ImageList

    ''' <summary>
    ''' Kept in a field so the Mutex object stays referenced for as long as the form exists.
    ''' </summary>
    Private _singleInstanceMutex As Mutex

    Private _savedProfile As Profile_Old

    Private dtbSourceFolders As DataTable


    Private _waitForm As WaitForm
    Private _waitForm2 As WaitForm

    Private _currentOperation As TranslationOperation

    ''' <summary>
    ''' Created together with the form, so it is not Nothing unless it is reassigned later.
    ''' </summary>
    Private _translationInput As New Globals.TranslationInputForFileFolder
    Private _translationType As TranslationType

    Friend WithEvents DocumentTranslator As FileTranslator

    Private _cancelRequested As Boolean

    Private _isWaitFormVisible As Boolean


    Private _isFirstRun As Boolean

    Private _abortForm As AbortTranslationForm

    ''' <summary>
    ''' WithEvents fields re-bind their Handles clauses whenever a new instance is assigned.
    ''' </summary>
    Friend WithEvents objHistoryForm As HistoryForm
    Friend WithEvents objSettingsForm As SettingsDialog

    ''' <summary>
    ''' Document displayed in Browser.
    ''' </summary>
    Friend WithEvents doc As HtmlDocument

    Friend WithEvents ttipForUrl As ToolTip
    Friend WithEvents ttipOverAllProgress As ToolTip
    ''' <summary>
    ''' Each worker is a separate field so its DoWork and completion events can be handled
    ''' independently.
    ''' </summary>
    Friend WithEvents WorkerNewUpdate As BackgroundWorker
    Friend WithEvents _backgroundWorker As BackgroundWorker
    Friend WithEvents AddFilesToKnowledgebaseBackgroundWorker As BackgroundWorker
    Friend WithEvents RefreshProfileBackGroundWorker As BackgroundWorker
    Friend WithEvents translationWorker As BackgroundWorker
    Friend WithEvents workerDetectLanguageWhileNavigating As BackgroundWorker

    Private _addedLanguagesForm As DisplayAddedLanguagesForm
    Private _appliedTitleSuffix As String
    ''' <summary>
    ''' The column, its index and the direction together record the list's current sort state.
    ''' </summary>
    Private _sortColumn As ColumnHeader
    Private _sortColumnIndex As Integer
    Private _sortAscending As Boolean
    Private _currentLanguage As Languages.LanguageInfo
    Private _lastValidFromLanguage As Languages.LanguageInfo
    Private _lastValidToLanguage As Languages.LanguageInfo
    Private _previousSourceLanguage As Languages.LanguageInfo
    Private _previousTargetLanguage As Languages.LanguageInfo
    Private _selectedLanguage As Languages.LanguageInfo
    Private _defaultLanguage As Languages.LanguageInfo
    Private _isTranslating As Boolean
    Private _isClosing As Boolean
    Private _forceClose As Boolean
    Private _internalFlag As Boolean
    Private _isUpdateChecked As Boolean
    Private _filePurchasePending As Boolean
    Private _lastKnownUrl As String
    Private _cachedFiles As List(Of TranslationData.FileUrlMapping)
    Private _itemCounter As Integer
    Private _listSortManager As UtilityClasses.ListViewSortManager
    Private _allChecked As Boolean
    Private _translateButtonMode As TranslateButtonMode
    Private _lastUrlError As UrlTranslationErrors
    Private _updateAvailable As Boolean
    ''' <summary>
    ''' A Single field starts at 0 until code assigns it, so it must be set before being used as a
    ''' multiplier.
    ''' </summary>
    Private _dpiScale As Single
    ''' <summary>
    ''' IntPtr fields start as IntPtr.Zero until a native call stores a handle or result.
    ''' </summary>
    Private _lastShellResult As IntPtr
    Private _previousWindowHandle As IntPtr
    Private _shellFileInfo As Globals.NativeFileData
#End Region
End Class
