Namespace UtilityClasses
Public Class FlickerFreeListView
    Inherits ListView
    Public Sub New()
        'Double buffering avoids flickering,
        'especially on startup when resizing the window

        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' Painting only in WM_PAINT skips the separate background erase that flickers.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub
End Class
End Namespace
