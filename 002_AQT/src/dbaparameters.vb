' Form for editing named batch parameters in a grid, along with the parameter-enable flag, the
' parameter character and the remember-parameters option. On load the grid is built by setup_grid
' and filled from batch_parms by load_parms. Rows can be added through the insertion row or
' deleted, but nothing reaches batch_parms until OK. OK rebuilds batch_parms from the grid rows,
' writes it out and saves the options before closing.
Partial Friend Class dbaparameters
    Inherits System.Windows.Forms.Form
    Private Sub load_parms()
        Dim gp As aqt_global_parm
        Dim newrow As Xceed.Grid.DataRow

        Try
            xg.DataRows.Clear()
            ' Each entry becomes one row: its name goes in column 0 and its value in column 3,
            ' while columns 1 and 2 get fixed text.
            For Each gp In batch_parms
                newrow = xg.DataRows.AddNew()
                newrow.Cells(0).Value = gp.Name
                newrow.Cells(1).Value = "xx"
                newrow.Cells(2).Value = "xx"
                newrow.Cells(3).Value = gp.GetValue
                newrow.EndEdit()
                newrow = Nothing
            Next
            GridSetColWidth(xg, 500)
            resize_lastcol(xg)
        Catch ex As Exception
            err_msg_simple("load_parms", ex.Message)
        End Try
    End Sub
    Private Sub setup_grid()
        On Error GoTo L0
        grid_setup_xg(xg, True, True, "simple")
        ' The four columns get widths 100, 1, 1 and 300, so Desc and Pwd are kept almost hidden;
        ' resize_lastcol later stretches Value to fill the form.
        grid_setcols_xg(xg, "Name,Desc,Pwd,Value", "100,1,1,300", False, "", "t,f,f,t", "f,f,f,f", True, "", False, "")
        set_font_xg(xg, opt.dbadata_fontname.defaultval, opt.dbadata_fontsize.defaultval, True, True, opt.dbadata_fontscript.value)
        xg.RowSelectorPane.Visible = True
        InsertionRow1.ReadOnly = False
        Exit Sub
L0:
        err_msg_simple("setup_grid", Err.Description)
    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        show_help(2471, Me)
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Dim newrow As Xceed.Grid.DataRow
        Dim newparm As aqt_global_parm
        Dim str_parmname As String

        Try
            ' batch_parms is emptied before the loop, so an entry with no grid row is not carried
            ' over from it.
            batch_parms.Clear()
            For Each newrow In xg.DataRows
                ' A row with no name is looked up under the empty string rather than passing
                ' Nothing to GetGlobalParm.
                str_parmname = CType(newrow.Cells(0).Value, String) : If (str_parmname) Is Nothing Then str_parmname = ""

                newparm = GetGlobalParm(str_parmname, True)
                ' Column 3 holds the value, matching where load_parms put it.
                newparm.SetValue(CType(newrow.Cells(3).Value, String))
            Next
            parms_write_global(batch_parms_filename)
            If AqtSession IsNot Nothing Then AqtSession.SaveSessionParameters()

            opt_enable_parms = chkparms.CheckState = CheckState.Checked
            Save_Setting("Options", "parms", set_yn(opt_enable_parms))
            opt.ParmCharacter.value = cmbind.Text
            ' check_parm_character runs after the new character is assigned and before SaveValue,
            ' so the value saved is the one left after the check.
            check_parm_character()
            opt.ParmCharacter.SaveValue("Options")
            Me.Close()
        Catch ex As Exception
            err_msg_simple("comok", ex.Message)
        End Try
    End Sub

    Private Sub dbaparameters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me)
            window_setpos_simple(Me, 3, 50, "ShowParms")

            ' IIf yields 1 or 0, which map to Checked and Unchecked.
            chkparms.CheckState = IIf(opt_enable_parms, 1, 0)
            setup_grid()
            load_parms()
            ' setup the drop-down list of parameter characters
            With cmbind
                .Items.Clear()
                .Items.Add("$")
                .Items.Add(":")
                .Items.Add("@")
                .Text = opt.ParmCharacter.value
            End With
            ' Setting Checked here raises CheckedChanged, but that handler only saves when the
            ' value differs, so loading writes nothing.
            chksave.Checked = opt.RememberParms.value
            ' The handler is attached after setup_grid and load_parms. EndRowEdit then blocks
            ' committing a new row until its name cell has a value.
            AddHandler DirectCast(InsertionRow1, Xceed.Grid.CellRow).EndingEdit, New System.ComponentModel.CancelEventHandler(AddressOf EndRowEdit)
        Catch ex As Exception
            err_msg_simple("Form_Load", ex.Message)
        End Try
    End Sub

    Private Sub EndRowEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If TypeOf sender Is Xceed.Grid.InsertionRow Then
                Dim newrow As Xceed.Grid.InsertionRow = CType(sender, Xceed.Grid.InsertionRow)
                If newrow.Cells(0).Value Is Nothing Then
                    e.Cancel = True
                    ' Focus goes back to the name cell so the user can fill it in before the row
                    ' can be committed.
                    xg.CurrentCell = newrow.Cells(0)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub comdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdel.Click
        Try
            ' If the current row is not a DataRow, the cast throws and the empty Catch ends the
            ' click with no change.
            Dim datarow As Xceed.Grid.DataRow = CType(xg.CurrentRow, Xceed.Grid.DataRow)
            If datarow Is Nothing Then Exit Sub
            Dim parmname As String = CType(datarow.Cells(0).Value, String)
            Dim i As Integer
            Dim gp As aqt_global_parm
            ' batch_parms is indexed from 1. The grid row goes only when an entry with a matching
            ' name exists; batch_parms itself is rebuilt from the grid on OK, so Cancel keeps it.
            For i = batch_parms.Count To 1 Step -1
                gp = CType(batch_parms.Item(i), aqt_global_parm)
                If gp.Name = parmname Then
                    datarow.Remove()
                    Exit Sub
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chksave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksave.CheckedChanged
        Try
            ' This comparison skips a save when the box already matches the stored option.
            If opt.RememberParms.value <> chksave.Checked Then
                opt.RememberParms.value = chksave.Checked
                opt.SaveOptions()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dbaparameters_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The arguments 3 and 50 match the ones used by window_setpos_simple in the Load handler.
        window_savepos_simple(Me, 3, 50, False, 0, 0)
    End Sub


    Public Sub resize_lastcol(ByVal xg As Xceed.Grid.GridControl)
        Dim newwidth As Long
        On Error Resume Next
        ' The name column, the row selector and a 20-pixel margin are subtracted from the grid
        ' width. For example, a width of 600 with widths of 100 and 20 gives 460, which is
        ' applied. A width of 200 gives 60, which is not above 100, so the column keeps its width.
        newwidth = xg.Width - xg.Columns(0).Width - xg.RowSelectorPane.Width - 20
        If newwidth > 100 Then xg.Columns(xg.Columns.Count - 1).Width = newwidth
    End Sub

    Private Sub dbaparameters_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        resize_lastcol(xg)
    End Sub
End Class
