' Shows each query held by every connection in dbenv.Connections as one grid row, with elapsed
' time, datasource, SQL text, status, fetch and execution counts and thread state. On load the
' form is initialised, the grid columns are set up, then rows are filled; the refresh button
' clears and rebuilds all rows. Each row's Tag keeps its query object, which the cancel button
' reads back to call AbortQuery on the current row's query.
Imports aqtdbinterface

Friend Class dbaqueries
    Private Sub comref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comref.Click
        get_data()
    End Sub

    Private Sub setup_grid()
        grid_setup_xg(xg, True, True, "simple")
        grid_setcols_xg(xg, "Elapsed,Database,SQL Text,Status,Rows Read,Executions,Thread State", "", False, "s,s,s,s,s", "", "", True, "", False, "")
        With xg
            .ReadOnly = True
            .RowSelectorPane.Visible = True
            ' Column index 2 is SQL Text, so long statements are cut with an ellipsis.
            .Columns(2).Trimming = StringTrimming.EllipsisCharacter
        End With
    End Sub
    Private Sub get_data()

        ' Any error jumps to L0 and leaves only the rows added so far.
        On Error GoTo L0

        Dim dr As Xceed.Grid.DataRow

        Dim q As aqtquery
        Dim d As aqtdb

        xg.DataRows.Clear()
        ' Stays disabled until a row becomes current, which xg_CurrentRowChanged detects.
        comcan.Enabled = False

        For Each d In dbenv.Connections
            For Each q In d.Queries
                dr = xg.DataRows.AddNew
                dr.Cells(0).Value = q.GetQueryTime.ToString
                dr.Cells(1).Value = d.Properties.Datasource
                dr.Cells(2).Value = q.sql
                dr.Cells(3).Value = q.GetStatus
                dr.Cells(4).Value = q.GetNumFetches.ToString
                dr.Cells(5).Value = q.GetNumExecs.ToString
                Dim t As Threading.Thread = q.GetThread
                If t Is Nothing Then
                    dr.Cells(6).Value = ""
                Else
                    dr.Cells(6).Value = t.ThreadState.ToString

                End If
                ' Lets comcan_Click recover this row's query to abort it.
                dr.Tag = q
                dr.EndEdit()
                dr = Nothing
                GridSetColWidth(xg, opt.maxwidthSys.value, False, -1, False, Nothing)
            Next
        Next
Exit Sub
L0:
    End Sub

    Private Sub dbaqueries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, Nothing)
        setup_grid()
        get_data()
    End Sub

    Private Sub comclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comclose.Click
        Me.Close()
    End Sub

    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        comcan.Enabled = True
    End Sub

    Private Sub comcan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comcan.Click
        If xg.CurrentRow Is Nothing Then Exit Sub
        ' The type check skips rows whose Tag holds no query.
        If TypeOf xg.CurrentRow.Tag Is aqtquery Then
            Dim q As aqtquery = xg.CurrentRow.Tag
            q.AbortQuery()
            MsgBox("Cancel command for query has been issued. The query may take a while to cancel")
        End If
    End Sub

    Private Sub comkt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comkt.Click
    End Sub
End Class
