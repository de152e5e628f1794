Namespace UtilityClasses
''' <summary>
''' Renders status strip texts that do not fit with an ellipsis in the middle of a path, so the
''' start and the end of a long path stay readable.
''' </summary>
Public Class ClippingToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        e.TextFormat = e.TextFormat Or TextFormatFlags.PathEllipsis
        MyBase.OnRenderItemText(e)
    End Sub
End Class
End Namespace
