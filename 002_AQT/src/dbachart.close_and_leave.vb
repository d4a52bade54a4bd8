' Passes this chart form to dbamdi.do_unload once it has closed, and its Leave handler does
' nothing.
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form

    Private Sub dbachart_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Any exception from the unload call is caught and discarded, so it never escapes the
        ' FormClosed handler.
        Try
            dbamdi.do_unload(Me)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub dbachart_Leave(sender As Object, e As System.EventArgs) Handles Me.Leave
    End Sub


End Class
