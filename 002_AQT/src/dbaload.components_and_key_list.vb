''' <summary>
''' Components the designer piece creates but does not declare, and the scrolling flag.
''' </summary>
Partial Class dbaload
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private disable_scrolling As Boolean
End Class

Partial Class dbaload
    ''' <summary>
    ''' Puts the key columns found for the target table (index slot 3) into the update key box.
    ''' </summary>
    Private Sub set_pk_list(Optional ByVal index As Object = Nothing)
        txtkey.Text = pk_setcols(3)
    End Sub
End Class
