' Shows a yes/no confirmation dialog with a question icon and caller-supplied text, and returns
' the choice through DialogResult. The window's Close command is disabled and Alt+F4 is marked
' handled, which steers the user to the two buttons. On load the form subscribes to system
' preference changes, and it unsubscribes on closing. Each color or visual-style change recomputes
' a theme mode, which sets both the back color and whether the command panel paints a separator
' line.
Option Strict On
Option Explicit On


Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

Public Class AbortTranslationForm

#Region " Api Declarations "
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwind As IntPtr, ByVal revert As Integer) As IntPtr

    Private Declare Function EnableMenuItem Lib "user32" (ByVal menu As IntPtr, ByVal item As IntPtr, ByVal flags As Integer) As IntPtr
#End Region

#Region " Enumerations "
    Private Enum VisualTheme
        Flat
        Classic3D
        None
    End Enum
#End Region

#Region " Private Variables "
    Private m_BorderStyle As VisualTheme
    ''' <summary>
    ''' Created only when Flat mode is chosen, so it stays Nothing until visual styles are detected.
    ''' </summary>
    Private m_SafePen As Pen
#End Region

    '
    'Class Constructor
    '
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        pbxIcon.Image = SystemIcons.Question.ToBitmap
        Call ApplyUserPreferencedSettings()
    End Sub

#Region " Public Properties "
    Public WriteOnly Property DisplayProperty() As String
        Set(ByVal value As String)
            lblDescription.Text = value
        End Set
    End Property
#End Region

#Region " Forms Events "
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' Setting DialogResult on a modally shown form closes it and hands this value back to the
        ' caller.
        DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub
    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        DialogResult = System.Windows.Forms.DialogResult.No
    End Sub
    Private Sub Form_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'process ALT+F4 key
        If e.Alt AndAlso e.KeyCode = Keys.F4 Then
            ' Marks the Alt+F4 keystroke as handled so it is not processed further.
            e.Handled = True
        End If
    End Sub
    Private Sub Form_UserPreferenceChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.UserPreferenceChangedEventArgs)
        Select Case e.Category
            ' Only color and visual-style changes can alter the theme mode, so other categories
            ' are ignored.
            Case UserPreferenceCategory.Color, _
                 UserPreferenceCategory.VisualStyle
                Call ApplyUserPreferencedSettings()
        End Select
    End Sub
    Private Sub pnlCommandArea_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCommandArea.Paint
        ' Without a pen, as under classic or high-contrast startup, no separator is drawn.
        If IsNothing(m_SafePen) Then
            Exit Sub
        End If
        Dim rectCommandArea As Rectangle
        Select Case m_BorderStyle
            Case VisualTheme.Flat
                rectCommandArea = pnlCommandArea.ClientRectangle
                ' ClientRectangle starts at 0,0, so for a 300-pixel-wide panel this draws from
                ' (0,0) to (300,0), a line along the top edge.
                e.Graphics.DrawLine(m_SafePen, rectCommandArea.X, rectCommandArea.Y, rectCommandArea.Width, 0)
        End Select
    End Sub
    Private Sub Form_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' SystemEvents is static and would keep this form referenced and receiving callbacks after
        ' it closes.
        RemoveHandler SystemEvents.UserPreferenceChanged, AddressOf Form_UserPreferenceChanged
    End Sub
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' Disables the Close button that exists in the top-right 
        ' corner of an .NET application form. It also disables 
        'the Exit menu item that exists in the System Menu.
        '
        EnableMenuItem(GetSystemMenu(Me.Handle, 0), CType(&HF060, IntPtr), &H1)
        ' Subscribed here and removed in FormClosing, so each load/close pair balances.
        AddHandler SystemEvents.UserPreferenceChanged, AddressOf Form_UserPreferenceChanged
    End Sub
#End Region

#Region " Private Methods "
    Private Sub ApplyUserPreferencedSettings()
        '
        'OS Personalization Settings setup
        '
        If SystemInformation.HighContrast = True Then
            ' HighContrast Theme
            m_BorderStyle = VisualTheme.None
        ElseIf VisualStyleRenderer.IsSupported = True Then
            ' XP or later
            m_BorderStyle = VisualTheme.Flat
            ' This runs on every qualifying preference change, so the previous pen is disposed
            ' before being replaced.
            If Not IsNothing(m_SafePen) Then
                m_SafePen.Dispose()
                m_SafePen = Nothing
            End If
            m_SafePen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, 223, 223, 223))
        Else
            ' 2000 or lower
            m_BorderStyle = VisualTheme.Classic3D
        End If

        ApplyOSPersonalizationSettings()

    End Sub
    Private Sub ApplyOSPersonalizationSettings()
        'OS Personalization settings at run-time
        Select Case m_BorderStyle
            Case VisualTheme.Flat
                ' Flat mode pairs a white background with the light gray separator line.
                Me.BackColor = System.Drawing.Color.White
            Case VisualTheme.Classic3D, VisualTheme.None
                Me.BackColor = System.Drawing.SystemColors.Control
        End Select
    End Sub
#End Region

End Class
