' Lets the user pick the source and target database and schema for a multi-table compare, and
' lists the source tables in the grid. Both picker routines configure the shared dbanewtab dialog
' and show it modally. They then copy its dbanewtab_db and dbanewtab_tabname results into the
' shared datacomp_options_mult object and mirror them into the text boxes. After each pick, the
' schema collections, source-table existence check and resync description are refreshed. setvars
' seeds the source side from a caller, prompts for a target if none is set, then loads saved
' options and the grid.
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Microsoft.Win32
Imports Syncfusion.Edit.Windows
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Xceed.Chart.Core.Data.DatumBased
Imports Xceed.Chart.Standard.Charting
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Partial Class dbadatacompM
	Inherits System.Windows.Forms.Form

	Private WithEvents xg As Xceed.Grid.GridControl
	Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
	Private WithEvents cmr As Xceed.Grid.ColumnManagerRow
	Private WithEvents xgopts As Xceed.Grid.GridControl
	Private WithEvents DataRow1 As Xceed.Grid.DataRow
	Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow

#Region "Form Handlers"
    Private Sub btnsel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnsel1.Click
        prompt_for_database1()
    End Sub
    Private Sub btnsel2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnsel2.Click
        prompt_for_database2()
    End Sub
    Public Sub prompt_for_database1()
        Try
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C"
            dbanewtab.db = datacomp_options_mult.dbs1
            If datacomp_options_mult.dbs1 IsNot Nothing Then
                dbanewtab.dbg = datacomp_options_mult.dbs1.db_group
            End If
            dbanewtab.title = "Select Schema for Tables to Compare"
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True
            dbanewtab_type = ""
            dbanewtab.ShowDialog()
            ' An empty or Nothing name (Len returns 0 for both) leaves the options, text boxes and
            ' grid untouched.
            If Len(dbanewtab_tabname) > 0 Then
                With datacomp_options_mult
                    .dbs1 = dbanewtab_db
                    .dbname1 = dbanewtab_db.name
                    .schema1 = dbanewtab_tabname.Trim
                    txtdbs1.Text = .dbname1
                    txtschema1.Text = .schema1
                End With
                ' Only the source pick recolours the form and rebuilds the grid, because the grid
                ' lists the schema1_coll tables. get_schema1_coll runs first since LoadTablesGrid
                ' reads that collection.
                Me.BackColor = get_background_color(datacomp_options_mult.dbs1)
                get_schema1_coll(False)
                Call LoadTablesGrid()
                CheckSourceTablesExist(False)
                SetResyncDesc()
            End If
        Catch ex As Exception
            err_msg_simple("datacompM>prompt_for_database1", ex.Message, "")
        End Try
    End Sub
    Public Sub prompt_for_database2()
        Try
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C"
            Dim db As AQTDatabase
            ' With no target chosen yet, the dialog opens on the source database instead.
            If datacomp_options_mult.dbs2 IsNot Nothing Then
                db = datacomp_options_mult.dbs2
            Else
                db = datacomp_options_mult.dbs1
            End If
            dbanewtab.db = db
            If db IsNot Nothing Then
                dbanewtab.dbg = db.db_group
            End If
            dbanewtab.title = "Select Schema for Tables to Compare to"
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True
            dbanewtab_type = ""
            dbanewtab.ShowDialog()
            If Len(dbanewtab_tabname) > 0 Then
                With datacomp_options_mult
                    .dbs2 = dbanewtab_db
                    .dbname2 = dbanewtab_db.name
                    .schema2 = dbanewtab_tabname.Trim
                    txtdbs2.Text = .dbname2
                    txtschema2.Text = .schema2
                End With
                get_schema2_coll(False)
                CheckSourceTablesExist(False)
                SetResyncDesc()
            End If
        Catch ex As Exception
            err_msg_simple("datacompM>prompt_for_database2", ex.Message, "")
        End Try
    End Sub
    Public Sub setvars(ByVal indb As AQTDatabase, ByVal inschema As String, ByVal intabname As String, ByVal inxg As Xceed.Grid.GridControl, ByVal filter As String)
        ' The options object is created only when missing, so values from an earlier call, such as
        ' dbs2, carry over and can skip the target prompt.
        If datacomp_options_mult Is Nothing Then
            datacomp_options_mult = New AQTCompOptionsM
        End If
        running_compare = False
        datacomp_options_mult.dbs1 = indb
        ' indb must not be Nothing, because its name is read here without a check.
        datacomp_options_mult.dbname1 = indb.name
        datacomp_options_mult.schema1 = inschema
        datacomp_options_mult.filter = filter

        Me.BackColor = get_background_color(datacomp_options_mult.dbs1)

        get_schema1_coll(False)
        set_screen_variables_from_options()

        If datacomp_options_mult.dbs2 Is Nothing Then
            prompt_for_database2()

        End If
        ' This runs even if the user closed the target prompt without choosing.
        get_schema2_coll(False)

        Dim v As String = Get_Setting("Settings", "datacompoptM", "", False, False)
        LoadOptions(v)
        LoadTablesGrid()
        CheckSourceTablesExist(False)
        form_loaded = True
    End Sub
    Private Sub LoadTablesGrid()
        Dim r As Xceed.Grid.DataRow
        Dim ttemp As aqttimer = New aqttimer(1)
        ' Any runtime error jumps to L1, which makes the grid visible again, reports the error and
        ' then falls into the same L0 cleanup as a normal run.
        On Error GoTo L1
        statmsg.Text = "Loading grid - please wait"
        Dim temp_filter As String = datacomp_options_mult.filter
        Cursor.Current = Cursors.WaitCursor
        Call DoEvents()
        xg.DataRows.Clear()
        r = Nothing
        ' When schema1_coll is Nothing, a message is shown and the run skips to cleanup, leaving
        ' the grid empty.
        If schema1_coll Is Nothing Then
            MsgBox("Unable to find any tables")
            GoTo L0
        End If
        ' The grid is hidden during the bulk add so it is not redrawn for each row. The
        ' loading_grid flag stays True while the rows are created.
        xg.Visible = False
        loading_grid = True
        For Each tn As String In schema1_coll
            r = xg.DataRows.AddNew
            ' Column 0 holds the checked state (every table starts selected) and column 1 holds
            ' the table name.
            r.Cells(0).Value = True
            r.Cells(1).Value = tn
            r.EndEdit()
            r = Nothing
        Next
        loading_grid = False
        Call SetRowSelectorWidth(xg)
        ' The placeholder text "Filter objects" counts as no filter, the same as an empty or
        ' Nothing value.
        If Len(temp_filter) > 0 And temp_filter <> "Filter objects" Then
            Call do_filter_xg(temp_filter, xg, statmsg, 1, 0, "object", -1, -1, "")
        End If
        SetSourceTableNamesFromMask()
        GridSetColWidth(xg, 1000, False, -1, False, Nothing)
        ' chkreset is ticked only on the success path, because the error and no-tables paths
        ' bypass this line.
        chkreset.Checked = True
L0:
        If schema1_coll IsNot Nothing Then
            If dbug Then
                Call mod_trace("datacompM>LoadTables", "Total " & ttemp.GetElapsed, CStr(schema1_coll.Count), "", "", "", "", "", "")
            End If
        End If

        statmsg.Text = ""
        Cursor.Current = Cursors.Default
        xg.Visible = True
        ' menlast is disabled on every exit from the routine.
        menlast.Enabled = False
        Call DoEvents()
        Exit Sub

L1:
        xg.Visible = True
        err_msg_simple("datacompM>LoadTables", Err.Description, "")
        GoTo L0
    End Sub

#End Region
End Class
