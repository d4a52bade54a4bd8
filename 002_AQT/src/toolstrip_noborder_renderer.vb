''' <summary>
''' System-style toolbar renderer that draws no border line under the strip.
''' </summary>
Friend Class toolstrip_noborder_renderer
    Inherits ToolStripSystemRenderer

    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        ' no border
    End Sub
End Class
