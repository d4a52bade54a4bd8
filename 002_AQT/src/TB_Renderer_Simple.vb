''' <summary>
''' Plain toolbar renderer (init_ts_simple): the strip's back colour with no gradient and no
''' border, and a flat highlight behind a button under the mouse or pressed.
''' </summary>
Friend Class TB_Renderer_Simple
    Inherits ToolStripSystemRenderer

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        Using b As New SolidBrush(e.ToolStrip.BackColor)
            e.Graphics.FillRectangle(b, e.AffectedBounds)
        End Using
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        ' no border
    End Sub

    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        Dim item As ToolStripItem = e.Item
        Dim checked As Boolean = TypeOf item Is ToolStripButton AndAlso CType(item, ToolStripButton).Checked
        If item.Selected Or item.Pressed Or checked Then
            Dim r As New Rectangle(0, 0, item.Width - 1, item.Height - 1)
            Dim back As Color = IIf(item.Pressed Or checked, Color.FromArgb(204, 232, 255), Color.FromArgb(229, 243, 255))
            Using b As New SolidBrush(back)
                e.Graphics.FillRectangle(b, r)
            End Using
            Using p As New Pen(Color.FromArgb(153, 209, 255))
                e.Graphics.DrawRectangle(p, r)
            End Using
        End If
    End Sub
End Class
