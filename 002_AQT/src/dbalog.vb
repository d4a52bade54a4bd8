''' <summary>
''' Script log window: holds a list of SQL statements (from a file, from script text or from a
''' collection), runs them one by one on the database through do_sql_new and shows each
''' statement's result. setvars gives the database and the caller, loadgrid_xg the statements.
''' An admin form that handed its statements over gets their results back after each run.
''' </summary>
Friend Class dbalog
    Inherits Form

    Private db As AQTDatabase
    Private smode As String = "S"
    Private parent_sql As dbasql
    Private button_id As String = ""
    Private short_qname As String = ""
    Private qname As String = ""
    Private sql_syntax As Boolean
    Private qr As AQTQueryReq
    Private parent_admtab As admtab
    Private parent_admsing As admsing
    Private parent_admmult As admmult
    Private parent_admauth As admauth
    Private run_when_shown As Boolean
    Private running As Boolean
    Private abort_run As Boolean

    Private WithEvents dg As New DataGridView
    Private WithEvents comrun As New Button
    Private WithEvents comrunsel As New Button
    Private WithEvents comabort As New Button
    Private WithEvents comclose As New Button
    Private WithEvents chkstop As New CheckBox
    Private ss As New StatusStrip
    Private WithEvents stat As New ToolStripStatusLabel

    Public Sub New()
        MyBase.New()
        Text = "Run SQL Statements"
        ClientSize = New Size(760, 460)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False

        ' The panel takes the window's width before Close is anchored to its right edge.
        Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 40, .Width = ClientSize.Width}
        comrun.Text = "Run All"
        comrun.SetBounds(8, 8, 90, 25)
        comrunsel.Text = "Run Selected"
        comrunsel.SetBounds(104, 8, 100, 25)
        comabort.Text = "Abort"
        comabort.Enabled = False
        comabort.SetBounds(210, 8, 80, 25)
        chkstop.Text = "Stop on error"
        chkstop.Checked = True
        chkstop.SetBounds(300, 11, 120, 22)
        comclose.Text = "Close"
        comclose.SetBounds(660, 8, 90, 25)
        comclose.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        pnl.Controls.AddRange(New Control() {comrun, comrunsel, comabort, chkstop, comclose})

        dg.Dock = DockStyle.Fill
        dg.AllowUserToAddRows = False
        dg.AllowUserToDeleteRows = True
        dg.RowHeadersVisible = False
        dg.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dg.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dg.Columns.Add("no", "#")
        dg.Columns.Add("sql", "Statement")
        dg.Columns.Add("result", "Result")
        dg.Columns(0).Width = 40
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).Width = 420
        dg.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dg.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dg.Columns(2).ReadOnly = True
        dg.Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ss.Items.Add(stat)
        Controls.Add(dg)
        Controls.Add(pnl)
        Controls.Add(ss)
        CancelButton = comclose
    End Sub

    ''' <summary>
    ''' The database to run on, the run mode and the window that asked for the run.
    ''' </summary>
    Public Sub setvars(ByVal db As AQTDatabase, ByVal smode As String, Optional ByVal dbasql_form As dbasql = Nothing,
                       Optional ByVal button_id As String = "", Optional ByVal short_qname As String = "",
                       Optional ByVal qname As String = "", Optional ByVal sql_syntax As Boolean = False,
                       Optional ByVal qr As AQTQueryReq = Nothing, Optional ByVal admtab_form As admtab = Nothing,
                       Optional ByVal admsing_form As admsing = Nothing, Optional ByVal admmult_form As admmult = Nothing,
                       Optional ByVal admauth_form As admauth = Nothing)
        Me.db = db
        Me.smode = IIf(smode = "", "S", smode)
        parent_sql = dbasql_form
        Me.button_id = button_id
        Me.short_qname = short_qname
        Me.qname = qname
        Me.sql_syntax = sql_syntax
        Me.qr = qr
        parent_admtab = admtab_form
        parent_admsing = admsing_form
        parent_admmult = admmult_form
        parent_admauth = admauth_form
        If db IsNot Nothing Then Text = "Run SQL Statements on " & db.name
        If qname <> "" Then Text = Text & " - " & qname
    End Sub

    ''' <summary>
    ''' Loads the statements. delim_or_text is the statement delimiter; with fromtext the script
    ''' is the calling SQL window's text (its selection, if any), split as that window splits it;
    ''' otherwise the script is the file filename from line startline on, or the collection coll
    ''' (one statement an entry). append keeps the statements already loaded; runnow runs them
    ''' when the window is shown.
    ''' </summary>
    Public Sub loadgrid_xg(ByVal delim_or_text As String, Optional ByVal append As Boolean = False,
                           Optional ByVal fromtext As Boolean = False, Optional ByVal filename As String = "",
                           Optional ByVal startline As Integer = 1, Optional ByVal coll As Collection = Nothing,
                           Optional ByVal runnow As Boolean = False)
        Dim stmts As New Collection
        Dim delim As String = delim_or_text
        Try
            If Not append Then dg.Rows.Clear()
            run_when_shown = runnow
            If coll IsNot Nothing Then
                For Each s As Object In coll
                    If s IsNot Nothing AndAlso s.ToString.Trim <> "" Then stmts.Add(s)
                Next
            ElseIf fromtext Then
                For Each l As file_sql_line In splitup_sql_ec(db, parent_sql.ec, delim, False, "", Nothing, 0, Nothing, Nothing, False, opt.remove_comments(db))
                    stmts.Add(l.sql)
                Next
            Else
                Dim text As String
                If filename <> "" Then
                    Dim errmsg As String = ""
                    Dim lines As Collection = read_file_lines(filename, errmsg)
                    If errmsg <> "" Then
                        stat.Text = errmsg
                        Exit Sub
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim n As Integer = 0
                    For Each l As String In lines
                        n += 1
                        If n >= startline Then sb.Append(l).Append(vbCrLf)
                    Next
                    text = sb.ToString
                Else
                    text = ""
                End If
                If delim = "" Then delim = ";"
                If opt.remove_comments(db) Then text = remove_comments(text, True)
                For Each s As String In splitup_line_coll(text, delim, True, True)
                    If s.Trim <> "" Then stmts.Add(s.Trim)
                Next
            End If
            ' Each row keeps its entry (an admin form's AQT_adm_sql) in its Tag, for the results.
            For Each s As Object In stmts
                Dim i As Integer = dg.Rows.Add()
                dg.Rows(i).Cells(0).Value = (i + 1).ToString
                dg.Rows(i).Cells(1).Value = s.ToString.Trim
                dg.Rows(i).Tag = s
                dg.Rows(i).Cells(2).Value = ""
            Next
            stat.Text = format_word("statement", dg.Rows.Count) & " loaded"
        Catch ex As Exception
            err_msg_simple("dbalog > loadgrid_xg", ex.Message, "")
        End Try
    End Sub

    Private Sub dbalog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If run_when_shown Then run_rows(False)
    End Sub

    ''' <summary>
    ''' Runs the statements in grid order (only the selected rows with onlyselected), writing each
    ''' result in its row; rows a statement returns are shown as the run mode shows them (a data
    ''' window for "S"). Each entry's result ("OK" for a statement that ran) goes back to the
    ''' admin form that handed the statements over, which processes them as after a single
    ''' statement (admmult takes a Y/N per row). Returns the number that failed.
    ''' </summary>
    Public Function run_rows(ByVal onlyselected As Boolean) As Integer
        Dim failed As Integer = 0, ran As Integer = 0
        Dim yn As String = ""
        If db Is Nothing Then
            stat.Text = "No database"
            Return 0
        End If
        running = True
        abort_run = False
        set_buttons()
        For Each r As DataGridViewRow In dg.Rows
            If abort_run Then Exit For
            If onlyselected And Not r.Selected Then Continue For
            Dim sql As String = CStr(r.Cells(1).Value)
            If sql Is Nothing OrElse sql.Trim = "" Then Continue For
            Dim procok As Boolean = False
            Dim result As String = ""
            Dim ncols As Integer = 0
            stat.Text = "Running statement " & (r.Index + 1).ToString
            do_sql_new(db, sql, "dbalog", opt.maxrows(db), opt.maxcol(db), Nothing, smode, procok, result, ncols, False, stat, Nothing,
                       Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False,
                       Nothing, False, True, Nothing, Nothing, Nothing, Nothing, Nothing, qr)
            ran += 1
            If TypeOf r.Tag Is AQT_adm_sql Then CType(r.Tag, AQT_adm_sql).result = IIf(procok, "OK", result)
            yn = yn.PadRight(r.Index) & IIf(procok, "Y", "N")
            If procok Then
                r.Cells(2).Value = IIf(result = "", "OK", result)
                r.Cells(2).Style.ForeColor = Color.DarkGreen
            Else
                failed += 1
                r.Cells(2).Value = "Error: " & result
                r.Cells(2).Style.ForeColor = Color.Red
                If chkstop.Checked Then Exit For
            End If
            Application.DoEvents()
        Next
        running = False
        set_buttons()
        ' Results go back only to a form that is still open.
        If parent_admtab IsNot Nothing AndAlso Not parent_admtab.IsDisposed Then parent_admtab.process_results()
        If parent_admsing IsNot Nothing AndAlso Not parent_admsing.IsDisposed Then parent_admsing.process_results()
        If parent_admmult IsNot Nothing AndAlso Not parent_admmult.IsDisposed Then parent_admmult.process_results(yn, True)
        If parent_admauth IsNot Nothing AndAlso Not parent_admauth.IsDisposed Then parent_admauth.process_results()
        stat.Text = format_word("statement", ran) & " run, " & failed.ToString & " failed" & IIf(abort_run, " (aborted)", "")
        Return failed
    End Function

    Private Sub set_buttons()
        comrun.Enabled = Not running
        comrunsel.Enabled = Not running
        comclose.Enabled = Not running
        comabort.Enabled = running
    End Sub

    Private Sub comrun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comrun.Click
        run_rows(False)
    End Sub

    Private Sub comrunsel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comrunsel.Click
        run_rows(True)
    End Sub

    Private Sub comabort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comabort.Click
        abort_run = True
    End Sub

    Private Sub comclose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comclose.Click
        Close()
    End Sub
End Class
