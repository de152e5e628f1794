''' <summary>
''' Displays a message on a custom-painted wait form while other work runs, and declares
''' DeleteStatus as a plain pair of integer properties. The constructor stores the message and a
''' flag, and sets up a visual-style renderer when styles are supported. Load makes the form fully
''' transparent and starts tmrShowForm; the timer's single tick reveals the form unless command-line
''' translation or the registration flag is set. OnPaint fills a vertical gradient and then draws a
''' one-pixel black border. A system colour-preference subscription is added on Load and removed on
''' FormClosed.
''' </summary>
Public Structure DeleteStatus
    Public Property Index() As Integer
    Public Property DeleteLevel() As Integer
End Structure

Public Class WaitForm

#Region "Vars"
    Dim LoadingMessage As String = "Please wait..."
    Dim VisualElement As System.Windows.Forms.VisualStyles.VisualStyleElement
    Dim BarLoaderVE As System.Windows.Forms.VisualStyles.VisualStyleRenderer
    Dim gbr As System.Drawing.Drawing2D.LinearGradientBrush
    Dim rec As Rectangle
    Dim grph As System.Drawing.Graphics
    Dim BIsFormShownAfterRegistration As Boolean = False
#End Region

#Region "Methods"
    Public Sub New(ByVal WaitMessage As String, ByVal formShownAfterRegistration As Boolean)
        ''Required by the Windows Form Designer
        ''--------------------------------------
        InitializeComponent()

        ''Intialize VisualStyleElement and VisualStyleRenderer objects
        ''------------------------------------------------------------
        rec = Me.ClientRectangle
        VisualElement = VisualStyles.VisualStyleElement.ExplorerBar.SpecialGroupBackground.Normal
        If VisualStyles.VisualStyleRenderer.IsSupported Then
            ' BarLoaderVE stays Nothing when visual styles are unsupported; OnPaint then uses the
            ' white-to-gray branch instead.
            BarLoaderVE = New VisualStyles.VisualStyleRenderer(VisualElement)
        End If

        ''initializ the waiting message"...
        ''----------------------------------
        Me.LoadingMessage = WaitMessage

        Me.BIsFormShownAfterRegistration = formShownAfterRegistration

        ' Uses non-short-circuit Or, so both conditions are always evaluated; either one keeps the
        ' form hidden.
        If GLOBALS.CommandLineTranslation Or formShownAfterRegistration Then
            ''hide the window
            ''---------------------
            Me.Visible = False
        End If 

    End Sub

    Private Sub DrawBounds(ByVal graphic As Graphics)
        ' Pens.White has width 1, so penSize is 1 and the right and bottom lines fall inside the
        ' client area; for a 300-pixel-wide form the right line is at x=299.
        Dim penSize As Integer = CInt(Pens.White.Width)

        ''draw the upper line
        ''--------------------
        graphic.DrawLine(Pens.Black, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Width - penSize, Me.ClientRectangle.Top))
        ''draw the left line
        ''-------------------
        graphic.DrawLine(Pens.Black, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Height - penSize))
        ''draw the bottom line
        ''---------------------
        graphic.DrawLine(Pens.Black, New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Height - penSize), New Point(Me.ClientRectangle.Width - penSize, Me.ClientRectangle.Height - penSize))
        ''draw the right line
        ''--------------------
        graphic.DrawLine(Pens.Black, New Point(Me.ClientRectangle.Width - penSize, Me.ClientRectangle.Top), New Point(Me.ClientRectangle.Width - penSize, Me.ClientRectangle.Height - penSize))
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' The gradient brush spans rec, but only the clip rectangle is filled, so a partial repaint
    ''' keeps the same gradient position as a full repaint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ''saves the reference to graph
        ''-----------------------------
        grph = e.Graphics

        ''fill rectangle and draw borders
        ''-------------------------------
        If VisualStyles.VisualStyleRenderer.IsSupported Then
            ' LinearGradientBrush rejects a rectangle with zero width or height, so the fill is
            ' skipped and only the border is drawn.
            If Not (rec.Width = 0 Or rec.Height = 0) Then
                gbr = New System.Drawing.Drawing2D.LinearGradientBrush(rec, Color.WhiteSmoke, BarLoaderVE.GetColor(System.Windows.Forms.VisualStyles.ColorProperty.GradientColor1), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                ' A sigma bell shape with focus 1 places the end colour at the bottom edge with a
                ' smooth falloff.
                gbr.SetSigmaBellShape(1)
                grph.FillRectangle(gbr, e.ClipRectangle)
                gbr.Dispose()
            End If
        Else
            If Not (rec.Width = 0 Or rec.Height = 0) Then
                gbr = New System.Drawing.Drawing2D.LinearGradientBrush(rec, Color.White, Color.Gray, Drawing2D.LinearGradientMode.Vertical)
                gbr.SetSigmaBellShape(1)
                grph.FillRectangle(gbr, e.ClipRectangle)
                gbr.Dispose()
            End If
        End If
        ''draw the bounds
        DrawBounds(grph)
    End Sub

    Private Sub OnUserPreferenceChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.UserPreferenceChangedEventArgs)
        If e.Category = Microsoft.Win32.UserPreferenceCategory.Color Then

            ''reinit...
            ''----------
            If BarLoaderVE Is Nothing Then
                BarLoaderVE = New VisualStyles.VisualStyleRenderer(VisualElement)
            End If
            Me.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Alt+F4 presses that reach this handler are marked handled, so other key handling treats them
    ''' as already processed.
    ''' </summary>
    Private Sub WaitForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Alt Then
            If e.KeyCode = Keys.F4 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub WaitForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If GLOBALS.CommandLineTranslation Then
            ''hide the window
            ''---------------------
            Me.Visible = False
        End If 

        ' The form starts fully transparent; tmrShowForm_Tick later decides whether it becomes
        ' visible.
        Me.Opacity = 0.0
        Me.lblMessage.Text = LoadingMessage
        Me.tmrShowForm.Start()
        ' SystemEvents is static, so this handler stays attached until FormClosed removes it.
        AddHandler Microsoft.Win32.SystemEvents.UserPreferenceChanged, AddressOf OnUserPreferenceChanged
    End Sub

    Private Sub WaitForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler Microsoft.Win32.SystemEvents.UserPreferenceChanged, AddressOf OnUserPreferenceChanged
    End Sub

    Private Sub tmrShowForm_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShowForm.Tick
        If Not (Me.BIsFormShownAfterRegistration) AndAlso Not (GLOBALS.CommandLineTranslation) Then
            ''set opacity
            ''-----------
            Me.Opacity = 100
        End If
        ' Stopping and disposing the timer makes this tick run only once per form.
        Me.tmrShowForm.Stop()
        Me.tmrShowForm.Dispose()
    End Sub

#End Region


End Class
