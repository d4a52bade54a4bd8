' Dialog that lets the user pick one relationship row from the xgrel grid. OK or a double-click
' puts that row's QTabJoin Tag in dbaselrel_return and closes, and Cancel sets it to Nothing, so
' the caller reads dbaselrel_return after the form closes.
Imports aqtinterface

Friend Class dbaselrel
    Inherits System.Windows.Forms.Form

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        dbaselrel_return = Nothing
        Me.Close()

    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        ' With no row selected, OK does nothing and the dialog stays open.
        If xgrel.CurrentRow Is Nothing Then Exit Sub
        dbaselrel_return = CType(xgrel.CurrentRow.Tag, QTabJoin)
        CloseMe()
    End Sub
    Private Sub CloseMe()
        ' Any error raised while closing is ignored.
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub dbaselrel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
    End Sub
    Private Sub xgrel_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles xgrel.MouseDoubleClick
        If xgrel.CurrentRow Is Nothing Then Exit Sub
        dbaselrel_return = CType(xgrel.CurrentRow.Tag, QTabJoin)
        CloseMe()
    End Sub
End Class
