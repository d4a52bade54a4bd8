' Lists environment variables for the scope picked by three radio buttons (machine, user, or
' process if neither of the first two is checked) in a two-column grid, and lets the user set or
' delete one in that same scope. Load builds the grid columns once, then fills the rows. Every
' radio change and every successful write refills the grid from scratch. Selecting a row copies
' its name and value into the edit boxes. The Set and Delete buttons both write that box name back
' with UpdateEnvironmentVariable.
#Region "Imports"
Imports System.Windows.Forms
Imports Xceed.Grid
Imports Xceed.Utils
Imports Xceed.Grid.Collections
#End Region

Public Class dbaenv
    Private Sub dbaenv_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Uses the same leading arguments as the window_setpos_simple call in Load.
        window_savepos_simple(Me, 3, 40, False, 0, 0)
    End Sub

    Private Sub dbaenv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Call initialise_form(Me, False)
            ' The edit panel starts hidden and is shown only while chkup is checked.
            sc.Panel2Collapsed = True

            Call window_setpos_simple(Me, 3, 40, "EnvVars", False, False, 0, 0, 0, 0, False, False)

            setup_grid()
            load_grid()
        Catch ex As Exception

        End Try
    End Sub
    'Setup grid
    Sub setup_grid()
        Try
            Dim gb As ColumnManagerRow
            ' Reuses an existing column manager row if the grid already has one, so repeated setup
            ' does not add a second header.
            gb = grid_get_column_manager_row(xg)
            If gb Is Nothing Then
                gb = New Xceed.Grid.ColumnManagerRow()
                xg.FixedHeaderRows.Add(gb)
            End If

            grid_setup_xg(xg, True, True, "simple")
            grid_setcols_xg(xg, "Variable,Value (double click to show full value)", "150,5000", False, "s,s", "t,t", "t,t", True, "", False, "")
            xg.RowSelectorPane.Visible = True
            If gb IsNot Nothing Then
                gb.Visible = True
                gb.AllowSort = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Sub load_grid()
        Try
            Dim col As New Collection
            Dim de As DictionaryEntry
            Dim v As System.EnvironmentVariableTarget
            ' This scope choice is repeated in UpdateEnvironmentVariable, so reads and writes
            ' always use the same target.
            If rb1.Checked Then
                v = EnvironmentVariableTarget.Machine
            ElseIf rb2.Checked Then
                v = EnvironmentVariableTarget.User
            Else
                v = EnvironmentVariableTarget.Process
            End If
            Dim rec As env_var
            For Each de In System.Environment.GetEnvironmentVariables(v)
                rec = New env_var
                rec.envname = de.Key
                rec.envvalue = de.Value
                col.Add(rec)
            Next

            ' The records are gathered into a collection first so they can go through
            ' collection_sort2 before any grid row is created.
            col = collection_sort2(col, True)
            ' Clearing first keeps each reload from appending duplicates of the previous rows.
            xg.DataRows.Clear()

            For Each rec In col
                Dim dr As Xceed.Grid.DataRow
                dr = xg.DataRows.AddNew()
                dr.Cells(0).Value = rec.envname
                Dim s As String
                ' The two replaces put a line break after every semicolon, so a list such as
                ' "C:\a;C:\b" is shown as "C:\a;" then "C:\b" on its own line. Any Chr(0) already
                ' in the value also gets the same treatment.
                s = Replace(rec.envvalue, ";", Chr(0))
                s = Replace(s, Chr(0), ";" + vbCrLf)
                dr.Cells(1).Value = s
                dr.EndEdit()
                dr = Nothing
            Next
            Call GridSetColWidth(xg, 2000, False, -1, False, Nothing)
            Call grid_resize_lastcol(xg)
            grid_set_rowheights_xg(xg, True, 20, 200)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg.MouseDoubleClick
        On Error GoTo l_error
        Dim Cell As Xceed.Grid.Cell

        Cell = xg.CurrentCell
        ' Guards against double clicks on an empty grid, on no cell, or on a header row.
        If xg.DataRows.Count < 1 Then Exit Sub
        If Cell Is Nothing Then Exit Sub
        If Not TypeOf xg.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub
        Dim str As String
        str = Cell.GetDisplayText()

        msg_box(str, Me, "Detail of Data Value", True, True, , , xg)
        Exit Sub
l_error:
        err_msg_simple("grid_dclick", Err.Description)
    End Sub

    Private Sub dbaenv_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Centres a button assumed to be 100 wide, e.g. a form width of 500 gives Left 200.
        btnok.Left = (Me.Width - 100) / 2
        grid_resize_lastcol(xg)
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons, so any scope change reloads the list.
    ''' </summary>
    Private Sub rb1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1.CheckedChanged, rb2.CheckedChanged, rb3.CheckedChanged
        load_grid()
    End Sub

    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow
            dr = xg.CurrentRow
            If dr Is Nothing = False Then
                ' The value still holds the line breaks added in load_grid, and
                ' UpdateEnvironmentVariable strips them back out.
                Me.txtname.Text = dr.Cells(0).Value
                Me.txtval.Text = dr.Cells(1).Value
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bntsetval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntsetval.Click
        Call UpdateEnvironmentVariable(txtval.Text)

    End Sub
    ''' <summary>
    ''' The variable name comes from txtname, not from the selected grid row, so an edited name
    ''' creates or changes that variable instead.
    ''' </summary>
    Sub UpdateEnvironmentVariable(ByVal txt As String)
        Try
            Dim v As System.EnvironmentVariableTarget
            If rb1.Checked Then
                v = EnvironmentVariableTarget.Machine
            ElseIf rb2.Checked Then
                v = EnvironmentVariableTarget.User
            Else
                v = EnvironmentVariableTarget.Process
            End If
            Dim newval As String
            ' Removes the display line breaks, turning "C:\a;" + CRLF + "C:\b" back into
            ' "C:\a;C:\b".
            newval = Replace(txt, vbCrLf, "")
            System.Environment.SetEnvironmentVariable(txtname.Text, newval, v)
            Call flash_caption(bntsetval)
            Call load_grid()

        Catch ex As Exception
            ' Any exception from the write is shown, and the grid is not reloaded.
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub chkup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkup.CheckedChanged
        Me.sc.Panel2Collapsed = Not (Me.chkup.Checked)
    End Sub

    Private Sub btndel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndel.Click
        ' Passing an empty string to SetEnvironmentVariable deletes the variable from the chosen
        ' scope.
        UpdateEnvironmentVariable("")
    End Sub
End Class
