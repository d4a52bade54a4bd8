' Lets the user review and rename the column list used for an insert. Load splits the shared
' dbainsertc_colnames string into one grid row per column, with brackets stripped. OK joins the
' edited names back into that same field, each passed through format_col_name for db. Callers must
' therefore set db and dbainsertc_colnames before showing the form, then read the field after it
' closes. Cancel closes without touching the field, and the copy button overwrites the names by
' position with those of a table picked in the shared table dialog.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Partial Friend Class dbainsertc
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Database used both to split the incoming list on load and to format each name on OK.
    ''' </summary>
    Public db As AQTDatabase
    Public dbainsertc_colnames As String
    Public numcols As Short

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    Private Sub comcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcopy.Click
        On Error GoTo err_Renamed
        Dim counter As Short
        Dim colinf As column_type
        ' The picker is configured through shared module-level fields and its own properties
        ' before it is shown; dbanewtab_type is cleared so a value left from an earlier use does
        ' not carry over.
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "S"
        With dbanewtab
            .db = db
            .dbg = db.db_group
            .title = "Select Table"
            .showdblist = True
            .showcopy = False
            .allow_diffdb = False
        End With
        dbanewtab_type = ""

        dbanewtab.ShowDialog(dbamdi)
        ' An empty table name after the dialog closes means no table was chosen, so the grid is
        ' left as it was.
        If Len(dbanewtab_tabname) = 0 Then Exit Sub
        ' get_colinfo returns an index into tabinfo, with 0 meaning the table was not found; a
        ' found entry with no columns is reported as the same failure.
        Dim tabno As Short = get_colinfo(dbanewtab_db, dbanewtab_tabname, "", "", "", "", "", ToolStripStatusLabel1, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
        Dim error1, error2 As Boolean
        error1 = (tabno = 0)
        If Not error1 Then error2 = (tabinfo(tabno).cols.Count = 0)
        If error1 OrElse error2 Then
            MsgBox("Could not find table " + dbanewtab_tabname + " in database " + dbanewtab_db.name)
            Exit Sub
        End If

        Dim difference As String
        ' A count mismatch only warns; the copy still goes ahead.
        If tabinfo(tabno).cols.Count > xgcols.DataRows.Count Then
            difference = "more"
        ElseIf tabinfo(tabno).cols.Count < xgcols.DataRows.Count Then
            difference = "less"
        Else
            difference = ""
        End If
        If difference <> "" Then
            MsgBox("Warning: table has " + difference + " columns than being inserted.")
        End If
        ' Names are matched by position: table columns are 1-based while grid rows are 0-based.
        ' With 5 grid rows and a 3-column table, rows 0 to 2 get the table's names and rows 3 and
        ' 4 are blanked.
        For counter = 1 To xgcols.DataRows.Count
            If counter <= tabinfo(tabno).cols.Count Then
                colinf = tabinfo(tabno).cols.Item(counter)
                CType(xgcols.DataRows(counter - 1), Xceed.Grid.CellRow).Cells(1).Value = colinf.name
            Else
                CType(xgcols.DataRows(counter - 1), Xceed.Grid.CellRow).Cells(1).Value = ""
            End If
        Next

        Exit Sub
err_Renamed:
        Dim sErrorTitle As String = "comcopy_Click"
        Dim msg As String = Err.Description
        Dim sLabel2 As String = ""
        err_msg_simple(sErrorTitle, msg, sLabel2)
        Err.Description = msg

    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Try

            Dim counter As Short
            Dim tempcol As String

            ' The list is rebuilt from scratch in grid row order, comma-separated with no leading
            ' comma.
            dbainsertc_colnames = ""
            For counter = 1 To xgcols.DataRows.Count
                tempcol = CType(xgcols.DataRows(counter - 1), Xceed.Grid.CellRow).Cells(1).Value
                dbainsertc_colnames = dbainsertc_colnames & IIf(counter = 1, "", ",") & format_col_name(db, tempcol, False, False)
            Next counter
            Me.Close()
        Catch ex As Exception
            err_msg_simple("dbainsertc > comok_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub dbainsertc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_Renamed

        Dim column_list As Collection

        Call initialise_form(Me, False)

        Call grid_setup_xg(xgcols, True, True, "simple")
        Call grid_setcols_xg(xgcols, "1,2", "10,320", False, "", "f,t", "t,f", True, "1,Column Name (double-click to change)", False, "")

        Call Grid_Add_Numbers(xgcols)

        ' Brackets are removed for display only; comok reformats every name through
        ' format_col_name when the list is rebuilt.
        column_list = splitup_collist(dbainsertc_colnames, db)
        xgcols.DataRows.Clear()
        xgcols.Visible = False
        For Each col As String In column_list
            Dim row As Xceed.Grid.DataRow = xgcols.DataRows.AddNew
            CType(row, Xceed.Grid.CellRow).Cells(1).Value = removebrak(col)
            CType(row, Xceed.Grid.CellRow).EndEdit()
        Next col
        xgcols.Visible = True
        xgcols.RowSelectorPane.Visible = True

        SetRowSelectorWidth(xgcols)
        Exit Sub
err_Renamed:
        Dim sErrorTitle As String = "Form_Load"
        Dim msg As String = Err.Description
        Dim sLabel2 As String = ""
        err_msg_simple(sErrorTitle, msg, sLabel2)
        Err.Description = msg

    End Sub
    Private Sub dataRowTemplate1_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.EditEnded
        ' A blank name is replaced with Col plus the row's zero-based index, so a blanked third
        ' row becomes Col2, keeping every entry non-empty for the joined list.
        If (xgcols.CurrentCell.Value = "") Then
            CType(xgcols.DataRows(xgcols.DataRows.IndexOf(xgcols.CurrentRow)), Xceed.Grid.CellRow).Cells(1).Value = "Col" & xgcols.DataRows.IndexOf(xgcols.CurrentRow)
            MsgBox("Column name cannot be blank", MsgBoxStyle.Information)
        End If
    End Sub
End Class
