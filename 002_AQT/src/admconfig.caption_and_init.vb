' Keeps the window title in step with the loaded ini file and its unsaved state, points the add
' and delete buttons at the chosen grid, and loads the form's data.
Option Explicit On
Imports Xceed.Grid, Xceed.Editors, Xceed.Chart.Core, Xceed.Chart.Standard, System.IO
Partial Friend Class admconfig
    Inherits System.Windows.Forms.Form

    Private Sub do_caption()
        If Not db Is Nothing Then
            ' Appends "*" when either filechanged or somethingchanged is True.
            Text = "Administration Configuration " & db.adm_inifile & IIf(filechanged Or somethingchanged, "*", "")
        End If
    End Sub
    Private Sub set_current_grid(ByVal g As GridControl, ByVal gridname As String)
        Try
            ' Later add and delete actions act on currentgrid, so it is set before the buttons are
            ' relabelled.
            currentgrid = g
            comadd.Text = "Add row to " & gridname
            comdel.Text = "Delete row from " & gridname
            Panel1.Enabled = True
        Catch ex As Exception
            err_msg_simple("admconfig > set_current_grid: ", ex.Message, "")
        End Try
    End Sub
    Private Sub init(ByVal is_reloading As Boolean)
        Try
            ' On reload, combos and grids are kept as they are, and only queries and ddl are
            ' refreshed.
            If Not is_reloading Then
                load_cmb()
                init_grids()
            End If
            load_queries()
            load_ddl()
            ' If cmbotype has no items, this throws and the catch reports it.
            cmbotype.SelectedIndex = 0
        Catch ex As Exception
            err_msg_simple("admconfig > init: ", ex.Message, "")
        End Try
    End Sub
End Class
