' Holds part of a record-editing form: its context-menu items and its grid, a check that asks
' before unsaved edits are dropped, a builder that turns the checked grid rows into a SQL WHERE
' clause, and a primary-key loader. do_where reads each grid row's Tag and cells to produce one
' condition per checked row. get_pks fills primary-key slot 3 once per form, tracked by the
' got_pks flag, and only when the database is open.
Imports Xceed.Grid

Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Public WithEvents cm_mencut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menpaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menselall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm_menextend As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menent As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menresize As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm__menvals_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm__menvals_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm__menvals_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_mendate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm_menquotes As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menstype As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_menpk As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm_mensetkey As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm__meninc_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cm__meninc_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cm_menrun As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Each data row stands for one column: Tag carries its column info, and do_where reads cell 1
    ''' (checked), cell 3 (date value) and cell 7 (value text).
    ''' </summary>
    Private WithEvents xg As GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow1 As ColumnManagerRow


    Private Function check_changes() As Boolean
        'check changes
        Dim ans As MsgBoxResult
        ' Defaults to True, so an exception inside the Try still lets the caller continue.
        check_changes = True
        Try
            'check changes
            If has_made_changes And upmode <> "*" Then
                ans = MsgBox("You have some unsaved changes. Do you want to continue and lose the changes?", MsgBoxStyle.Information + MsgBoxStyle.YesNo)
                If ans = vbNo Then
                    check_changes = False
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > check_changes: ", ex.Message, "")
        End Try

    End Function

    Private Function check_dbadata_active() As Boolean
        ' checks to see if dbadata is still active
        Return True
    End Function

    Private Function do_where() As String
        On Error GoTo errhand

        ' Make WHERE clause to search for a record
        Dim getvar As String
        Dim firstime As Short
        Dim colname As String
        Dim t_undercol As String
        Dim t_op As String
        Dim t_coltype As Short
        Dim t_prec As Integer
        Dim aqtcol As aqtdbinterface.aqtcolinfo
        Dim dr As Xceed.Grid.DataRow
        Dim t_colname As String
        getvar = " where "
        firstime = 0
        For Each dr In xg.DataRows
            ' Only rows whose cell 1 is true add a condition; unchecked rows are skipped.
            If DirectCast(dr, Xceed.Grid.CellRow).Cells(1).Value Then
                ' a column has been checked => specify a search range for it
                If TypeOf dr.Tag Is aqtdbinterface.aqtcolinfo Then
                    aqtcol = DirectCast(dr.Tag, aqtdbinterface.aqtcolinfo)
                    t_coltype = aqtcol.coltype
                    t_prec = aqtcol.colprec
                Else
                    aqtcol = Nothing
                    t_coltype = 0
                    t_prec = 0
                End If
                'colname is got later
                If firstime > 0 Then getvar = getvar & " AND "
                firstime = firstime + 1
                t_op = "="
                t_colname = DirectCast(dr, Xceed.Grid.CellRow).Cells(7).Value
                t_undercol = do_disp_nondisp(t_colname, t_coltype, t_prec, db)
                ' A "?" from do_disp_nondisp is put into the clause as is, without literal
                ' formatting.
                If t_undercol <> "?" Then

                    ' add the single quotes if it is a string
                    t_undercol = format_literal(db, t_undercol, t_coltype, 0, False, False, False, "", False)
                End If

                ' For type 11 columns with the date checkbox shown and checked, the date value
                ' from cell 3 replaces the literal built above.
                If chktdate.Visible And chktdate.CheckState = CheckState.Checked And t_coltype = 11 Then
                    t_undercol = format_date_todate(DirectCast(dr, Xceed.Grid.CellRow).Cells(3).Value, db, t_colname, True)
                End If

                ' A "Null" value gives "c is Null" instead of "c=Null"; the padded " is " supplies
                ' the spaces that "=" does not need.
                If t_undercol = "Null" Then t_op = " is "
                colname = get_actual_colname(db, xgdata, aqtcol, "")
                t_colname = format_col_name(db, colname, False, False)
                If db.db2type Then
                    ' only works for one table queries
                    ' for DB2
                    If aqtcol IsNot Nothing AndAlso aqtcol.colname.ToUpper = "RID" Then
                        t_colname = "RID(" & dbarow_tabname_quoted & ")"
                    End If
                End If

                getvar = getvar & t_colname & t_op & t_undercol

            End If
        Next

        ' With no checked rows the user is told and an empty string is returned, the same value
        ' returned on error, so callers should treat "" as no clause.
        If firstime = 0 Then
            MsgBox("You must specify at least one Where column")
            Return ""
        End If


        Return getvar

errhand:
        err_msg_simple("do_where", Err.Description, "")

        Return ""

    End Function

    Private Sub get_pks()
        On Error GoTo errhand
        Dim t_tabname As String
        Dim q_tname As String
        Dim t_schema As String

        ' find the primary keys for the table
        q_tname = ""
        t_schema = ""
        t_tabname = ""
        ' After one run, later calls return at once, even when no key was found.
        If got_pks Then Exit Sub
        ' Returns before got_pks is set, so the lookup is tried again on a later call once the
        ' database is open.
        If Not IsDBOpen(db, statupd) Then Exit Sub
        ' Slot 3 is reloaded only when it holds a different table or database name, compared
        ' without case.
        If StrComp(dbarow_tabname_quoted, index_tabname(3), CompareMethod.Text) <> 0 Or StrComp(db.name, index_dbname(3), CompareMethod.Text) <> 0 Then
            ' get pk with associated noll and atab
            split_tabname(db, dbarow_tabname_quoted, t_tabname, q_tname, False, t_schema, "")
            If dbug Then
                mod_trace("dbarowPK", dbarow_tabname_quoted, t_tabname, q_tname, t_schema, "", "", "", "")
            End If
            get_primary_key(db, 3, t_tabname, q_tname, t_schema, statupd, comabort, False, "", Nothing)
            ' indnum(3) = 0 means get_primary_key found no key columns; only the status text
            ' reports it.
            If indnum(3) = 0 Then
                statupd.Text = "Could not find the Primary Key for " & dbarow_tabname_quoted
            End If
        End If
        got_pks = True

        Exit Sub
' An error skips setting got_pks, so the next call tries the lookup again.
errhand:
        err_msg_simple("get_pks", Err.Description, "")

    End Sub
End Class
