' A ListView that double buffers its painting, drops its selection while it lacks the focus and
' puts it back when the focus returns. LostFocus writes the index of the first selected item into
' m_PreviousSelectedIndex, and GotFocus reads it back. The PreviousSelectedIndex property lets
' callers set or read that index in between. The draw handlers run only when the list is owner
' drawn: header text is left aligned and vertically centred, and sub-items are painted with their
' own highlight.
Namespace UtilityClasses
Public Class ListViewEx
    Inherits ListView
    Private m_Flag As Boolean = False
    ''' <summary>
    ''' Starts at 0, so a list that has items selects its first item on its first focus.
    ''' </summary>
    Private m_PreviousSelectedIndex As Integer = 0

    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Property PreviousSelectedIndex() As Integer
        Get
            Return m_PreviousSelectedIndex
        End Get
        Set(ByVal value As Integer)
            m_PreviousSelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Restores only an index that still lies below Items.Count. For example, with 5 saved and 3
    ''' items left, nothing is selected, and an empty list is skipped.
    ''' </summary>
    Private Sub ListViewEx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Restore the selection that was cleared when the list lost the focus
        If m_PreviousSelectedIndex < Items.Count Then
            Items(m_PreviousSelectedIndex).Selected = True
            Items(m_PreviousSelectedIndex).Focused = True
            Items(m_PreviousSelectedIndex).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Only the first selected index is kept. Refresh repaints at once so the highlight disappears
    ''' as the focus leaves.
    ''' </summary>
    Private Sub ListViewEx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Remember the selection and clear it
        If SelectedItems.Count > 0 Then
            m_PreviousSelectedIndex = SelectedIndices(0)
            SelectedIndices.Clear()
            Me.Refresh()
        End If
    End Sub

    Private Sub ListViewEx_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles Me.DrawColumnHeader
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        Try
            e.DrawBackground()
            e.Graphics.DrawString(e.Header.Text, Me.Font, Brushes.Black, e.Bounds, sf)
        Finally
            sf.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each cell's background is filled first, with the highlight when selected, then the text is
    ''' drawn white on it or black otherwise. Columns from index 2 on get only the background.
    ''' </summary>
    Private Sub ListViewEx_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles Me.DrawSubItem
        If e.Item.Selected Then
            Dim brHighlight As New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(brHighlight, e.Bounds)
            brHighlight.Dispose()
        Else
            Dim brBack As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(brBack, e.Bounds)
            brBack.Dispose()
        End If

        Select Case e.ColumnIndex
            Case 0
                Dim strFirst As String = e.Item.SubItems(0).Text
                If e.Item.Selected Then
                    e.Graphics.DrawString(strFirst, Me.Font, Brushes.White, e.Bounds)
                Else
                    e.Graphics.DrawString(strFirst, Me.Font, Brushes.Black, e.Bounds)
                End If
            Case 1
                Dim strSecond As String = e.Item.SubItems(1).Text
                If e.Item.Selected Then
                    e.Graphics.DrawString(strSecond, Me.Font, Brushes.White, e.Bounds)
                Else
                    e.Graphics.DrawString(strSecond, Me.Font, Brushes.Black, e.Bounds)
                End If
            Case 2
        End Select
    End Sub
End Class
End Namespace
