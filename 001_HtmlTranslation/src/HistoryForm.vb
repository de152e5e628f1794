' Loads every translation-history row through a stored procedure while the form is being
' constructed and shows each row's URL in a list view. Hovering an entry highlights it, and
' selecting one hides the form and raises TranslateUrl with that row's language codes and URL.
' Dragging the grip label resizes the form and then rebuilds the layout. A close request is always
' cancelled, so the form is only hidden: when the list loses focus or an entry is chosen.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Xml.XPath
Imports UtilityClasses


Public Class HistoryForm
    Inherits System.Windows.Forms.Form
    Dim intMinWidth As Integer = 200
    Dim intMaxSize As Integer = 500

    ''' <summary>
    ''' Not a screen position but the cursor's offset from the bottom-right corner, captured at
    ''' MouseDown and read by MouseMove.
    ''' </summary>
    Dim ptLastMousePosition As Point
    Public obDelLostFocus As LostFocusHandler
    ''' <summary>
    ''' Nothing until the first hover, so the first hover has no highlight to undo.
    ''' </summary>
    Private prevItem As ListViewItem
    Dim fontUnderline As New Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Dim fontRegular As New Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ''' <summary>
    ''' The database read runs inside the constructor, so a failed query surfaces as an exception
    ''' from New.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        GetHistory()
        AddHandler lblSizingGrip.MouseDown, AddressOf lblSizingGrip_MouseDown
    End Sub

    ''' <summary>
    ''' Keeps the grip 1 pixel in from the bottom-right corner. For a 300x200 form and a 16x16 grip
    ''' this gives Top 183 and Left 283. It must run after every size change.
    ''' </summary>
    Private Sub ResizeForm()
        With Me.lblSizingGrip
            .Top = Me.Height - .Height - 1
            .Left = Me.Width - .Width - 1
        End With
    End Sub

    Private Sub lblSizingGrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Keeps the distance from the cursor to the form's bottom-right corner, which MouseMove
        ' adds back, so the corner follows the cursor without a jump.
        ptLastMousePosition = New Point(Me.Width - (Cursor.Position.X - Me.Location.X), Me.Height - (Cursor.Position.Y - Me.Location.Y))
    End Sub

    Private Sub lblSizingGrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSizingGrip.MouseMove
        ''//Handles the resizing of the form.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Example: with the form at X 100 and width 300, a MouseDown at cursor X 390 stores
            ' 10. Moving the cursor to X 450 then gives 350 + 10 = 360 as the new width.
            Dim intWidth As Integer = Cursor.Position.X - Me.Location.X
            intWidth += ptLastMousePosition.X
            Dim intHeight As Integer = Cursor.Position.Y - Me.Location.Y
            intHeight += ptLastMousePosition.Y

            If intWidth < 200 Then
                intWidth = 200
            End If
            If intHeight < 100 Then
                intHeight = 100
            End If

            ' Width and height are both capped at intMaxSize (500), after the floors of 200 wide
            ' and 100 tall.
            If intWidth > intMaxSize Then
                intWidth = intMaxSize
            End If
            If intHeight > intMaxSize Then
                intHeight = intMaxSize
            End If
            Me.Size = New System.Drawing.Size(intWidth, intHeight)
            pnlCommandHolder.Size = Me.Size
            ' Both dimensions subtract the grip's width, which leaves a margin for the grip.
            Me.lvwHistory.Size = New System.Drawing.Size(Me.Size.Width - Me.lblSizingGrip.Width, Me.Size.Height - Me.lblSizingGrip.Width)
            ' During a drag the URL column is made 50 pixels wider than the list; at load it
            ' matches the list width.
            Me.colURL.Width = Me.lvwHistory.Width + 50
            ResizeForm()

        End If

    End Sub

    Private Sub GetHistory()
        Dim resultCount As Integer
        Dim dt As DataTable = fetchRecords()
        ' The array is sized to the row count. With zero rows it is empty and AddRange adds
        ' nothing.
        Dim ListViewItems As CustomHistoryListViewItem() = New CustomHistoryListViewItem(dt.Rows.Count - 1) {}
        For Each oRow As DataRow In dt.Rows
            Dim lvi As New CustomHistoryListViewItem()
            ' A DBNull in any of these four columns makes CInt or CStr throw and stops the load.
            lvi.Id = CInt(oRow("Id"))
            lvi.Text = CStr(oRow("Url"))
            lvi.SourceLanguage = CInt(oRow("FromLanguage"))
            lvi.TargetLanguage = CInt(oRow("ToLanguage"))
            ListViewItems(resultCount) = lvi
            resultCount += 1
        Next
        Me.lvwHistory.Items.AddRange(ListViewItems)
        ListViewItems = Nothing
    End Sub

    ''' <summary>
    ''' The provider-neutral factory builds the connection, command and adapter. Fill opens the
    ''' closed connection itself and closes it again. The returned table stays usable after both
    ''' Using blocks dispose.
    ''' </summary>
    Private Function fetchRecords() As DataTable
        Dim factory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = factory.CreateConnection()
            connection.ConnectionString = DatabaseManager.ConnectionString
            Using command As DbCommand = factory.CreateCommand()
                command.CommandType = System.Data.CommandType.StoredProcedure

                command.CommandText = "spHistory_GetRecords"
                command.Connection = connection
                Dim result As New DataTable()
                result.Locale = CultureInfo.InvariantCulture
                Dim adapter As DbDataAdapter = factory.CreateDataAdapter()
                adapter.SelectCommand = command
                adapter.Fill(result)
                fetchRecords = result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Sets up the same layout as a drag so the first display matches later resizes.
    ''' </summary>
    Private Sub HistoryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pnlCommandHolder.Size = Me.Size
        Me.lvwHistory.Size = New System.Drawing.Size(Me.Size.Width - Me.lblSizingGrip.Width, Me.Size.Height - Me.lblSizingGrip.Width)

        Me.colURL.Width = Me.lvwHistory.Width
        ResizeForm()
        Me.lvwHistory.FullRowSelect = False
    End Sub

    Private Sub HistoryForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Cancelling every close keeps the form alive so it can be shown again.
            e.Cancel = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lvwHistory_ItemMouseHover(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles lvwHistory.ItemMouseHover

        If Not IsNothing(prevItem) Then
            prevItem.ForeColor = Color.Black
            prevItem.Font = fontRegular

        End If
        e.Item.ForeColor = Color.Blue
        e.Item.Font = fontUnderline
        prevItem = e.Item
    End Sub

    Private Sub lvwHistory_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHistory.LostFocus
        Me.Hide()
    End Sub

    Private Sub lvwHistory_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwHistory.ItemSelectionChanged
        ' The entry left by a new selection raises this too; only the entry picked is translated.
        If Not e.IsSelected Then Exit Sub
        ' The cast holds because GetHistory adds only CustomHistoryListViewItem entries.
        Dim item As CustomHistoryListViewItem = DirectCast(e.Item, CustomHistoryListViewItem)
        ' The form is hidden before the event fires, so it is already out of view while the
        ' handler runs.
        Me.Hide()
        RaiseEvent TranslateUrl(item.SourceLanguage, item.TargetLanguage, item.Text)
    End Sub

    Public Event TranslateUrl(ByVal sourceLanguage As Integer, ByVal targetLanguage As Integer, ByVal url As String)

    ''' <summary>
    ''' Paints a size-grip glyph over its whole area. The double-buffering styles keep it from
    ''' flickering while it is repainted.
    ''' </summary>
    Private Class SizingGripLabel
        Inherits System.Windows.Forms.Label

        Sub New()
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)

            ControlPaint.DrawSizeGrip(e.Graphics, Color.Black, 1, 0, Me.Size.Width, Me.Size.Height)
        End Sub
    End Class

    ''' <summary>
    ''' The type of obDelLostFocus.
    ''' </summary>
    Public Delegate Sub LostFocusHandler()

End Class
