' Dialog that collects parameter values for a stored procedure, function or package section,
' builds its call statement, runs it, and shows output parameters and returned result sets. A
' routine is loaded by set_proc or by a list, history or typed-name selection, which run
' get_proc_info, setup_screen, load_grid, set_inout and init_fields in that order; load_grid turns
' each entry of parminfo into an xgParms row whose Tag holds that entry. comrun_Click copies the
' grid values into those entries, records history, builds the statement with gen_proc_sql and
' passes it to do_proc, then writes output values back into the grid. Result sets land in tabs
' created by the public get_display_grid, whose counters comrun resets before the run and reads
' afterwards. For PostgreSQL, cursor names that come back are fetched in a second statement inside
' a transaction the form opens when none is active.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Editors
Imports Syncfusion.Windows.Forms
Imports System.ComponentModel
Imports Xceed.Grid.Collections

''' <summary>
''' Callers fill the public fields (db, f, proc_creator, proc_name, proc_id, IsFunction,
''' IsOraclePackage and the section fields) and then call set_proc. Grid columns are fixed by
''' GridSetUp: 0 name, 1 value, 2 data type, 3 parm type text, 4 out file.
''' </summary>
Friend Class dbarunproc
	'=================================================================================
	' dbarunproc
	'
	' This form  gets the values for the parameters needed to run a table,
	' view or procedure.
	' -----------------------------------------------------------------------
	'Local variables:
	Private pc As String 'procedure/table/view creator
	''' <summary>
	''' Owning tab window. Load_Procs builds the routine list from its getxgtab grid and reads its
	''' middle_grid_display_type.
	''' </summary>
	Public f As dbatab 'tabs
	Public db As AQTDatabase 'database
    Public proc_creator As String 'owner of tables/views or creator of procedures (for databases where this means something)
    Public proc_creator_id As String 'owner userid of tables/views or creator of procedures - for internal use (Informix only?)
    Public proc_name As String 'procedure/table/view name
	''' <summary>
	''' set_proc selects the lstproc entry whose second stored value (the last column of the object
	''' grid) equals this id.
	''' </summary>
	Public proc_id As String 'procedure/table/view id - for internal use only
    ''' <summary>
    ''' Third stored value of the chosen list entry. It is saved to and restored from
    ''' ProcHistory.pname_id2.
    ''' </summary>
    Public proc_id2 As String  'procedure/table/view type - for internal use
    ''' <summary>
    ''' menhist_Click clears this before showing dbaprochist and reloads the routine only when it is
    ''' True after the dialog closes.
    ''' </summary>
    Public prochist_return As Boolean 'whether history returned a selection
	''' <summary>
	''' Set by set_history_proc when creator, name, parameters and database all match the current
	''' history record. comrun then writes history only if the result text has changed.
	''' </summary>
	Private history_same As Boolean
	''' <summary>
	''' Collection of aqtparminfo entries, indexed from 1 as VB Collections are. Grid rows are
	''' indexed from 0.
	''' </summary>
	Private parminfo As Collection 'input and output parameters
	Private gridLoading As Boolean
	''' <summary>
	''' A single text box serves as the editor and viewer template for every editable Value cell.
	''' GridSetUp adds a hidden "..." button to it, which the activation handlers show.
	''' </summary>
	Private wtb As New WinTextBox(EnhancedBorderStyle.Default)
	''' <summary>
	''' Shared editor template for the Out File cells, with its own hidden "..." button.
	''' </summary>
	Private wtb_outfile As New WinTextBox(EnhancedBorderStyle.Default)
	'
    Dim dr As DataRow
    ''' <summary>
    ''' Selection helper for xgParms. It is created once in set_proc and reused on later calls.
    ''' </summary>
    Dim gridsel As GridSelection
    '
	Private colWidth As Integer
	Private procname As String
    Public IsOraclePackage As Boolean
    Public SectionName As String
    Public SectionOverload As String
	''' <summary>
	''' Base name used by gen_proc_sql. For a package section, "." &amp; SectionName is appended
	''' there.
	''' </summary>
	Private procnamefull As String 'same as proc_name unless in a package, then it is in the form package.proc
	Private routinecaption As String
    Public IsFunction As Boolean
    '
    Private PreviousCell As Cell
    ''' <summary>
    ''' Most recent result grid from get_display_grid. comrun reads its rows for PostgreSQL cursor
    ''' names, and Clear_Grids resets it.
    ''' </summary>
    Private last_xg As GridControl
    Private last_tab_created As TabPage

    ''' <summary>
    ''' Grid on the currently selected result tab. Context-menu actions act on it and on
    ''' current_grdSel.
    ''' </summary>
    Private current_xg As GridControl
    Private current_grdSel As GridSelection
    '
    Private loading_form As Boolean
    Private dbarow_Window_GUI As dbarownew
    Private colclick As Boolean
    Private procparmdesc As String
    ''' <summary>
    ''' When True, the next get_display_grid call clears the old result tabs and then resets this
    ''' flag, so later result sets of the same run add new tabs.
    ''' </summary>
    Private cleargrids As Boolean
    ''' <summary>
    ''' numresults counts every result set requested during a run. numresults_this_window counts
    ''' only the ones displayed here, which happens when mensgrid is checked.
    ''' </summary>
    Private numresults As Integer
    Private numresults_this_window As Integer
    ''' <summary>
    ''' Together with function_returns_cursor, this decides in comrun whether PostgreSQL cursor
    ''' fetching and an explicit transaction are needed.
    ''' </summary>
    Private hasrefcursor As Boolean
    Private function_returns_cursor As Boolean
    '
    Private Sub gen_proc_sql()
        On Error GoTo err_label
        '
        Dim psql As dbasql
        Dim getvars_sql As String = ""
        '
        If parminfo Is Nothing Then
            Exit Sub
        End If

        ' gen_proc_sql(True, ...) puts one "--aqt parms" line per bound parameter before the call.
        ' getvars_sql comes back non-empty only for MySQL-type OUT parameters, for example "select
        ' @b as b".
        proc_sql = gen_proc_sql(True, getvars_sql)
        If getvars_sql <> "" Then
            ' Each statement gets the database delimiter from put_semidelim, and a line break
            ' separates them, so the window runs the call first and then reads the session
            ' variables.
            proc_sql = proc_sql & " " & ModString.put_semidelim(db) & vbCrLf & getvars_sql & " " & ModString.put_semidelim(db)
        End If
        psql = dbamdi.getsqlform(False, True)
        ' When check_file_save returns True, the sub stops before the script is loaded.
        If psql.check_file_save() Then
            Exit Sub
        End If
        psql.setvars(proc_sql, db, "", "", "", "", "", False, True, True, 0, False, True)
        psql.Show()
        psql.Activate()
        Exit Sub
' Any runtime error above lands here, is reported, and no window is filled.
err_label:
        Call err_msg_simple("gen_proc_sql", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Variant of gen_proc_sql that walks parminfo by position from 1 to procparmnum_disp instead
    ''' of walking grid rows. It has no MySQL variable handling and no refcursor data type
    ''' passthrough.
    ''' </summary>
    Private Function gen_proc_sql_old(ByVal gen_parms As Boolean) As String
        On Error GoTo err_label
        '
        Dim ptype As Short
        Dim parmval, parmtype, parmname As String
        Dim pinfo As aqtparminfo
        ' this function creates  a SQL script to run the existing procedure
        ' the parameter values are put in the SQL script to allow the easy change of the parameter values, so the procedure can be run with a different set
        ' of parameters each time.
        ' the SQL script is executed by running the statement:
        ' exec procname(<parms>), with <parms> replaced by the contents of the comment statement after this particular statement.
        ' This comment has the form:
        ' --aqt parms,parmno=1,value=abc,dtype=char(x),parmtype=IN+OUT
        Dim addparm As Boolean
        Dim proc_statement, psql, pset, pgnew, pgoriginal As String
        Const pstart As String = "<parms>"
        Const pcomment As String = "--aqt parms,parmno="
        Dim procparmnum As Integer
        Dim pstring As String
        '
        procparmnum = xgParms.DataRows.Count
        If parminfo Is Nothing Then
            gen_proc_sql_old = ""
            Exit Function
        End If
        ' For aqt_type values other than "P", the default call is wrapped in braces, giving the
        ' ODBC call escape form "{ call name(...)}".
        addparm = db.aqt_type <> "P"
        '
        Dim procname As String = procnamefull
        If IsOraclePackage Then procname = procname & "." & SectionName
        '
        ptype = 0
        psql = ""
        pstring = ""
        pgnew = ""
        pgoriginal = ""
        pset = ""
        procparmdesc = ""
        set_parm_type()
        If Me.IsFunction Then
            proc_statement = db.db_group.runfunc
        Else
            proc_statement = db.db_group.runproc
            If proc_statement = "" Then
                proc_statement = "call " & procname & "(" & pstart & ")"
                If addparm Then
                    proc_statement = "{ " & proc_statement & "}"
                End If
            End If
        End If
        proc_statement = Replace(proc_statement, "<pname>", procname)
        '
        Dim pstart_value As String = ""
        If procparmnum_disp > 0 Then
            Dim parm_no As Integer = 0
            For ptype = 1 To procparmnum_disp
                ' Pairs parminfo item ptype (1-based) with grid row ptype - 1 (0-based). The two
                ' lists must therefore be in the same order.
                pinfo = parminfo.Item(ptype)
                If Me.IsFunction And pinfo.parmptype = 3 Then
                    Continue For
                End If
                parm_no = parm_no + 1
                '
                Dim dr As DataRow = xgParms.DataRows(ptype - 1)
                pstring = CStr(dr.Cells(1).Value)
                If isnullstring(pstring) Then
                    pset = "Null"
                Else
                    If (InStr(pstring, ",") > 0) Or (pstring = "") Then
                        pset = """" & pstring & """"
                    Else
                        pset = pstring
                    End If
                End If
                pstring = ""
                pgnew = ""
                '
                parmname = CStr(dr.Cells(0).Value)
                If parmname <> "" Then pstring = pstring & ",parmname=" & parmname
                If pinfo.parmptype = 1 Or pinfo.parmptype = 2 Then
                    pstring = pstring & ",value=" & pset
                    If procparmdesc <> "" Then procparmdesc &= ","
                    procparmdesc = procparmdesc & dr.Cells(0).Value & "=" & pset
                End If
                If pinfo.parmptype = 2 Then
                    pstring = pstring & ",ptype=inout"
                ElseIf pinfo.parmptype = 4 Then
                    pstring = pstring & ",ptype=out"
                End If
                '
                pset = col_type(db.db_group, pinfo.parmtype, False)
                If pinfo.parmprec > 0 Then
                    pset = pset & "(" & CStr(pinfo.parmprec) & IIf(pinfo.parmscale > 0, "," & CStr(pinfo.parmscale), "") & ")"
                End If
                If InStr(pset, ",") > 0 Then pset = """" & pset & """"
                pstring = pstring & ",dtype=" & pset
                '
                If IsOutParm(pinfo.parmptype) Then
                    parmval = CStr(dr.Cells(4).Value)
                    If parmval <> "" Then
                        pstring = pstring & ",outfile=" & parmval
                    End If
                End If
                '
                pgnew = pcomment & CStr(parm_no + procparmnum_disp) & pstring

                pstring = pcomment & CStr(parm_no) & pstring
                psql = psql & pstring & vbNewLine
                pgoriginal = pgoriginal & pgnew & vbNewLine
                If pstart_value <> "" Then pstart_value = pstart_value & ","
                pstart_value = pstart_value & "?"
            Next ptype
        Else
            pstart_value = ""
        End If
        If db.db_group.snowflakeprocfix And psql <> "" Then
            'for Snowflake, due to a bug with the ODBC driver that the original parms need to be specified again
            psql = psql & "--For Snowflake, due to a bug with the ODBC Driver, the parms need to be specified twice" & vbNewLine & pgoriginal
            'Alternative fix would be to set the View | SQL Settings | ODBC SQL string parse option
        End If
        ' The "<parms>" placeholder is replaced by one "?" per parameter. For example, "{ call
        ' P(<parms>)}" with two parameters becomes "{ call P(?,?)}".
        gen_proc_sql_old = Replace(proc_statement, pstart, pstart_value)
        If gen_parms Then
            gen_proc_sql_old = psql & gen_proc_sql_old
        End If
        Exit Function
err_label:
        Call err_msg_simple("gen_proc_sql", Err.Description, "")
        gen_proc_sql_old = Nothing
    End Function
    ''' <summary>
    ''' Returns the call statement with one "?" marker per parameter bound through ODBC. With
    ''' gen_parms True it is preceded by one "--aqt parms" comment line per marker. get_vars_sql
    ''' receives a select of MySQL session variables, or "" when there are none. On error it returns
    ''' Nothing after reporting.
    ''' </summary>
    Private Function gen_proc_sql(ByVal gen_parms As Boolean, ByRef get_vars_sql As String) As String
        On Error GoTo err_label
        '
        Dim parmval, parmtype, parmname As String
        Dim pinfo As aqtparminfo
        ' this function creates  a SQL script to run the existing procedure
        ' the parameter values are put in the SQL script to allow the easy change of the parameter values, so the procedure can be run with a different set
        ' of parameters each time.
        ' the SQL script is executed by running the statement:
        ' exec procname(<parms>), with <parms> replaced by the contents of the comment statement after this particular statement.
        ' This comment has the form:
        ' --aqt parms,parmno=1,value=abc,dtype=char(x),parmtype=IN+OUT
        Dim addparm As Boolean
        Dim proc_statement, psql, pset, pgnew, pgoriginal As String
        Const pstart As String = "<parms>"
        Const pcomment As String = "--aqt parms,parmno="
        Dim procparmnum As Integer
        Dim pstring As String
        '
        procparmnum = xgParms.DataRows.Count
        If parminfo Is Nothing Then
            gen_proc_sql = ""
            Exit Function
        End If
        ' Any aqt_type other than "P" gets the ODBC brace escape around the default call below.
        addparm = db.aqt_type <> "P"
        ' For MySQL-type databases, OUT parameters are passed as @name session variables instead
        ' of markers. They are read afterwards through get_vars_sql.
        Dim is_mysql As Boolean = db.is_mysql_type
        '
        Dim procname As String = procnamefull
        If IsOraclePackage Then procname = procname & "." & SectionName
        '
        psql = ""
        pstring = ""
        pgnew = ""
        pgoriginal = ""
        pset = ""
        get_vars_sql = ""
        procparmdesc = ""
        ' Refreshes each parmptype from the Parm Type column before the types are tested below.
        set_parm_type()
        ' The statement template comes from the database group. A function uses runfunc. A
        ' procedure uses runproc, and when that is empty the default "call name(<parms>)" is used.
        If Me.IsFunction Then
            proc_statement = db.db_group.runfunc
        Else
            proc_statement = db.db_group.runproc
            If proc_statement = "" Then
                proc_statement = "call " & procname & "(" & pstart & ")"
                If addparm Then
                    proc_statement = "{ " & proc_statement & "}"
                End If
            End If
        End If
        ' Templates can carry a "<pname>" placeholder for the routine name, which may include a
        ' package prefix.
        proc_statement = Replace(proc_statement, "<pname>", procname)
        '
        Dim pstart_value As String = ""
        Dim get_vars_sql_values As String = ""
        ' Counts only marker-bound parameters, so the comment numbering skips MySQL OUT variables.
        Dim parm_no As Integer = 0
        If procparmnum_disp > 0 Then
            ' Walks grid rows, not parminfo. Rows that load_grid left out, such as a function's
            ' return value, take no part. Each row's Tag supplies its aqtparminfo.
            For Each dr In xgParms.DataRows
                pinfo = dr.Tag
                pstring = CStr(dr.Cells(1).Value)
                ' Values accepted by isnullstring are written as Null. Text containing a comma, or
                ' empty text, is double-quoted because the comment line itself is comma-separated.
                ' For example, x,y becomes "x,y".
                If isnullstring(pstring) Then
                    pset = "Null"
                Else
                    If (InStr(pstring, ",") > 0) Or (pstring = "") Then
                        pset = """" & pstring & """"
                    Else
                        pset = pstring
                    End If
                End If
                pstring = ""
                pgnew = ""
                '
                parmname = CStr(dr.Cells(0).Value)
                If parmname <> "" Then pstring = pstring & ",parmname=" & parmname
                ' Only parmptype 1 and 2 carry a value. They also build procparmdesc, for example
                ' a=5,b="x,y", which comrun shows in the run caption.
                If pinfo.parmptype = 1 Or pinfo.parmptype = 2 Then
                    pstring = pstring & ",value=" & pset
                    If procparmdesc <> "" Then procparmdesc &= ","
                    procparmdesc = procparmdesc & dr.Cells(0).Value & "=" & pset
                End If
                If pinfo.parmptype = 2 Then
                    pstring = pstring & ",ptype=inout"
                ElseIf pinfo.parmptype = 4 Then
                    pstring = pstring & ",ptype=out"
                End If
                '
                Dim vars_str = ""
                ' A MySQL OUT parameter named b gives the variable @b and the select item "@b as
                ' b". An empty name takes the alias Parm plus the next position. Items are joined
                ' with ", " through ModString.concat.
                If is_mysql And pinfo.parmptype = 4 Then
                    vars_str = "@" & parmname
                    If parmname = "" Then
                        parmname = "Parm" & CStr(parm_no + 1)
                    End If
                    Dim str = vars_str & " as " & parmname
                    get_vars_sql_values = ModString.concat(get_vars_sql_values, str, ", ")
                Else
                    parm_no = parm_no + 1
                End If

                ' Ref cursor types keep their declared text. Other types come from col_type, with
                ' precision and scale appended: precision 10 and scale 2 give "(10,2)", which is
                ' then quoted because of its comma.
                If ModString.IsRefCursor(pinfo.parmdtype) Then
                    pset = pinfo.parmdtype
                Else
                    pset = col_type(db.db_group, pinfo.parmtype, False)
                    If pinfo.parmprec > 0 Then
                        pset = pset & "(" & CStr(pinfo.parmprec) & IIf(pinfo.parmscale > 0, "," & CStr(pinfo.parmscale), "") & ")"
                    End If
                    If InStr(pset, ",") > 0 Then
                        pset = """" & pset & """"
                    End If
                End If
                '
                pstring = pstring & ",dtype=" & pset
                '
                If IsOutParm(pinfo.parmptype) Then
                    parmval = CStr(dr.Cells(4).Value)
                    If parmval <> "" Then
                        pstring = pstring & ",outfile=" & parmval
                    End If
                End If
                '
                pgnew = pcomment & CStr(parm_no + procparmnum_disp) & pstring
                pstring = pcomment & CStr(parm_no) & pstring
                ' The comma is added before the branch, so markers and MySQL variables share one
                ' list. An IN a followed by an OUT b gives "?,@b".
                If pstart_value <> "" Then pstart_value = pstart_value & ","
                If vars_str = "" Then
                    ' Only marker-bound parameters get comment lines. MySQL variables need no
                    ' value from the run.
                    psql = psql & pstring & vbNewLine
                    pgoriginal = pgoriginal & pgnew & vbNewLine
                    pstart_value = pstart_value & "?"
                Else
                    pstart_value = pstart_value & vars_str
                End If
            Next
        Else
            pstart_value = ""
        End If
        If db.db_group.snowflakeprocfix And psql <> "" Then
            'for Snowflake, due to a bug with the ODBC driver that the original parms need to be specified again
            psql = psql & "--For Snowflake, due to a bug with the ODBC Driver, the parms need to be specified twice" & vbNewLine & pgoriginal
            'Alternative fix would be to set the View | SQL Settings | ODBC SQL string parse option
        End If
        ' Example: procedure P with IN a = 5 and OUT b, runproc empty, aqt_type not "P", not
        ' MySQL. The result is "{ call P(?,?)}", preceded by "--aqt
        ' parms,parmno=1,parmname=a,value=5,dtype=..." and "--aqt
        ' parms,parmno=2,parmname=b,ptype=out,dtype=...".
        gen_proc_sql = Replace(proc_statement, pstart, pstart_value)
        ' With no parameters, "()" is kept when runproc0 is 0 and use_brak_for_noparm_proc is set,
        ' when runproc0 is 1, or for functions. Otherwise every "()" is removed, so "{ call P()}"
        ' becomes "{ call P}".
        If pstart_value = "" Then
            Dim ans As Object = (db.db_group.runproc0 = 0 And opt.use_brak_for_noparm_proc(db)) Or db.db_group.runproc0 = 1 Or IsFunction
            If Not ans Then
                gen_proc_sql = Replace(gen_proc_sql, "()", "")
            End If
        End If
        If gen_parms Then
            gen_proc_sql = psql & gen_proc_sql
        End If
        If db.PostgreSQLType And hasrefcursor And gen_parms Then
            'need to check gen_parms else called from check_resultset_for_refcursor
            gen_proc_sql = "--SQL for PostgreSQL routines returning refcursors cannot be generated" & vbCrLf & gen_proc_sql
        End If
        ' The select is returned through the ByRef argument. gen_proc_sql() and comrun pass it on
        ' after the call.
        If get_vars_sql_values <> "" Then
            get_vars_sql = "select " & get_vars_sql_values
        End If
        Exit Function
err_label:
        Call err_msg_simple("gen_proc_sql", Err.Description, "")
        gen_proc_sql = Nothing
    End Function
    ''' <summary>
    ''' Clears the value of every row whose Parm Type text is OUT, RC, RETURN or RESULT, in both the
    ''' grid and its aqtparminfo, so earlier outputs are neither shown nor sent again. INOUT rows
    ''' are not in that text list and keep their values.
    ''' </summary>
    Private Sub init_fields()
        'Set parameter/return values to "" or add new fields
        Dim pinfo As aqtparminfo
        '
        On Error GoTo err_label
        If Not parminfo Is Nothing Then
            For Each dr As DataRow In xgParms.DataRows
                If Me.IsOutParm(CStr(dr.Cells(3).Value)) Then
                    pinfo = dr.Tag
                    pinfo.parmvalue = ""
                    dr.Cells(1).Value = ""
                End If
            Next
        End If
        Exit Sub
err_label:
        Call err_msg_simple("init_fields", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Builds a pipe-joined string of parameter values and compares it with ProcHistory. On a full
    ''' match it sets history_same and leaves the record as it is. Otherwise it overwrites the
    ''' record and blanks result and elapsed, which comrun fills after the run.
    ''' </summary>
    Private Sub set_history_proc()
        On Error GoTo err_label
        '
        Dim i As Integer
        Dim parmstr As String = ""
        Dim pinfo As aqtparminfo
        history_same = False
        '
        For i = 1 To procparmnum
            pinfo = parminfo.Item(i)
            parmstr = parmstr & Replace(pinfo.parmvalue, "|", Chr(4)) & "|"
        Next
        If ProcHistory.pcreator = proc_creator And ProcHistory.pname = proc_name And ProcHistory.Parms = parmstr And ProcHistory.dbs = db.name Then
            history_same = True
            Exit Sub
        End If
        '
        ProcHistory.pcreator = proc_creator
        ProcHistory.pname = proc_name
        ProcHistory.dbs = db.name
        ProcHistory.time = Now
        ProcHistory.elapsed = ""
        ProcHistory.Parms = parmstr
        ProcHistory.result = ""
        ProcHistory.pname_id = proc_id
        ProcHistory.pname_id2 = proc_id2
        ProcHistory.SectionName = SectionName
        ProcHistory.Overload = SectionOverload
        Exit Sub
err_label:
        Call err_msg_simple("set_history_proc", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Entry point once the public fields are set. It builds the grid columns, fills lstproc,
    ''' selects the entry matching proc_id (or shows proc_name as text), then loads parameter info,
    ''' caption and rows. set_inout(True) fills inputs with "(null)" and init_fields clears outputs.
    ''' </summary>
    Public Sub set_proc()
        '
        Try
            procname = ""
            '
            If gridsel Is Nothing Then
                gridsel = New GridSelection(False)
                gridsel.SetGrid(xgParms)
                gridsel.StartSel()
            End If
            ' For a function, the result grid panel is switched on.
            If Me.IsFunction Then mensgrid.Checked = True
            ' Kept True while rows are rebuilt, so the CurrentCellChanged handler of xgParms and
            ' its column and row change handlers do nothing during loading.
            gridLoading = True
            Call GridSetUp()
            pc = proc_creator
            lblc.Text = pc
            comresult = ""
            Call Load_Procs("")
            statlabel.Text = ""
            '
            Dim item As ListItemObj
            If proc_id <> "" Then
                For Each item In lstproc.Items
                    If CType(item.Data, threevals).s2 = proc_id Then
                        lstproc.SelectedItem = item
                        Exit For
                    End If
                Next
            End If
            If lstproc.SelectedIndex < 0 Then
                lstproc.Text = proc_name
            End If
            Call get_proc_info()
            '
            Call setup_screen()
            Call load_grid()
            '
            Call set_inout(True)
            Call init_fields()
            gridLoading = False
            comabort.Enabled = False
            xgParms.Focus()
            If xgParms.DataRows.Count > 0 Then
                xgParms.CurrentCell = xgParms.DataRows(0).Cells("Value")
                gridsel.StartSel()
            End If
            '
            For Each col As Xceed.Grid.Column In xgParms.Columns()
                ' Each column gets its fitted width plus 20 pixels, and the Value column is kept
                ' at least 120 pixels wide.
                col.Width = col.GetFittedWidth + 20
            Next
            If xgParms.Columns(1).Width < 120 Then xgParms.Columns(1).Width = 120
            '
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > Set_proc(): ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Output rows by parm-type text (OUT, RC, RETURN, RESULT) get a read-only, cleared Value cell.
    ''' Only OUT and INOUT rows get an editable Out File cell; other rows have it read-only, cleared
    ''' and gray.
    ''' </summary>
    Private Sub set_row_style(ByVal dr As DataRow, ByRef parmtype As String)
        If Me.IsOutParm(parmtype) Then
            dr.Cells(1).ReadOnly = True
            dr.Cells(1).Value = "" 'reset value
        Else
            dr.Cells(1).ReadOnly = False
        End If
        If parmtype = "OUT" Or parmtype = "INOUT" Then
            dr.Cells(4).ReadOnly = False
            dr.Cells(4).ResetBackColor()
        Else
            dr.Cells(4).ReadOnly = True
            dr.Cells(4).Value = "" 'reset value
            dr.Cells(4).BackColor = Color.LightGray
        End If
    End Sub
    ''' <summary>
    ''' Sets the caption word and the panel height: 75 pixels for a package, where the section list
    ''' is shown, and 45 otherwise. For database DEV, package PKG and overload 2 the title reads
    ''' "DEV - Run Package Section PKG.2".
    ''' </summary>
    Private Sub setup_screen()
        On Error GoTo err_label
        '
        If IsOraclePackage Then
            routinecaption = "Package"
            Panel1.Height = 75
        Else
            If IsFunction Then
                routinecaption = "Function"
                Panel1.Height = 45
            Else
                routinecaption = "Procedure"
                Panel1.Height = 45
            End If
        End If
        procname = proc_name
        Me.Text = db.name & " - Run " & routinecaption & " "
        If IsOraclePackage Then
            Me.Text = Me.Text + "Section " & procname
            If SectionOverload <> "" Then Me.Text = Me.Text + "." & SectionOverload
        Else
            Me.Text = Me.Text + procname
        End If
        Me.label1.Text = routinecaption
        Label3.Visible = IsOraclePackage
        lstsection.Visible = IsOraclePackage
        Call do_resize()
        Exit Sub
err_label:
        Call err_msg_simple("setup_screen", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Rebuilds xgParms from parminfo. Function return rows (parmptype 3) are skipped, as are
    ''' Snowflake return rows. Types 1 and 2 get the shared value editor with validation handlers.
    ''' Types above 2 get a grayed value cell. Every type except 1 gets the Out File editor.
    ''' </summary>
    Private Sub load_grid()
        On Error GoTo err_label
        Dim err_no As Integer
        Dim err_str, txt As String
        Dim pinfo As aqtparminfo
        Dim dr As DataRow
        Dim addrow, addresultset, hasoutparm As Boolean

        hasoutparm = False
        gridLoading = True
        Me.xgParms.DataRows.Clear()

        If Not parminfo Is Nothing Then
            For Each col As aqtparminfo In parminfo
                addrow = True
                If db.aqt_type = "SF" And col.parmptype = 3 Then 'Snowflake returns the return value for a function as a named parameter, which we don't want to display
                    addrow = False
                End If
                If Me.IsFunction And col.parmptype = 3 Then
                    addrow = False
                End If
                '
                If addrow Then
                    ' Cell 3 holds the type as text from format_parm_type. set_parm_type later
                    ' turns it back into parmptype with unformat_parm_type.
                    dr = xgParms.DataRows.AddNew()
                    With dr
                        .Cells(0).Value = col.parmname
                        .Cells(0).BackColor = Color.LightBlue
                        .Cells(2).Value = col.parmdtype
                        txt = format_parm_type(col.parmptype)
                        .Cells(3).Value = txt
                        .Cells(1).Value = col.parmvalue
                        '
                        If col.parmptype > 2 Then
                            .Cells(1).BackColor = SystemColors.InactiveCaption 'gray out out parameters
                        Else
                            With .Cells(1)
                                .CellEditorManager = New Xceed.Grid.Editors.TextEditor(wtb)
                                .CellViewerManager = New Xceed.Grid.Viewers.TextViewer(wtb)
                                AddHandler .CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
                                AddHandler .CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingControl
                            End With
                        End If
                        If col.parmptype <> 1 Then
                            With .Cells(4)
                                .CellEditorManager = New Xceed.Grid.Editors.TextEditor(wtb_outfile)
                                .CellViewerManager = New Xceed.Grid.Viewers.TextViewer(wtb_outfile)
                                AddHandler .CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl2
                                AddHandler .CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingControl2
                            End With
                        End If
                        ' The row keeps its aqtparminfo in Tag. comrun, set_parm_type, set_inout
                        ' and set_parm_comment all read it from there.
                        .Tag = col
                        ' Ends the row's edit once all cells are filled.
                        .EndEdit()
                    End With
                    ' Uses the numeric overload (types 2, 4 and 5). The result decides whether the
                    ' Out File column is shown at all.
                    If IsOutParm(col.parmptype) Then
                        hasoutparm = True
                    End If
                    set_row_style(dr, txt)
                End If
            Next
        End If
        Call GridSetColWidth(xgParms, 1000, False, -1, False, Nothing)
        ' The Out File column stays hidden when no displayed parameter is an output.
        xgParms.Columns(4).Visible = hasoutparm
        Call SetRowSelectorWidth(xgParms)
        resize_grid()
        gridLoading = False
        Exit Sub
err_label:
        Call err_msg_simple("setup_screen", Err.Description, "")
    End Sub
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' Sets the abort flag. comabort is also handed to do_proc and do_sql_new during a run.
        abort = True
    End Sub
    Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
        '
        proc_rc = 0
        Me.Close()
    End Sub
    ''' <summary>
    ''' set_inout(False) resets inputs to type-based defaults instead of "(null)".
    ''' </summary>
    Private Sub comdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdef.Click
        Dim setnull As Boolean = False
        Call set_inout(setnull)
    End Sub
    ''' <summary>
    ''' For rows that are not outputs by parm-type text, sets the value to "(null)" when setnull is
    ''' True. Otherwise it sets a default from the col_type2 letter: C gives "", N, B and Y give
    ''' "0", D gives the current date in db.dformat, T the current time in db.tformat, and S the
    ''' date, db.tsdelim and time. t is declared outside the loop, and Case Else leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub set_inout(ByRef setnull As Boolean)
        'Set In/Inout parms to default
        Dim t As String = ""
        Dim pinfo As aqtparminfo
        Dim i As Integer = 0
        '
        For Each dr As DataRow In xgParms.DataRows
            pinfo = dr.Tag
            If Not Me.IsOutParm(CStr(dr.Cells(3).Value)) Then
                If setnull Then
                    dr.Cells(1).Value = "(null)"
                Else
                    Select Case col_type2(pinfo.parmtype) 'set not null variables to 0 or "" as may cause runtime error otherwise
                        Case "C" 'char and varchar
                            t = ""
                        Case "N" 'numeric
                            t = CStr(0)
                        Case "D"
                            t = VB6Format(Now, db.dformat)
                        Case "T"
                            t = VB6Format(Now, db.tformat)
                        Case "S"
                            t = VB6Format(Now, db.dformat) & db.tsdelim & VB6Format(Now, db.tformat)
                        Case "B"
                            t = CStr(0)
                        Case "Y"
                            t = CStr(0)
                        Case Else
                    End Select
                    dr.Cells(1).Value = t
                End If
            End If
        Next
    End Sub
    Private Sub comgo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comgo.Click
        ' Rebuilds the list with the filter text, blanks the selection text, and reports the count
        ' with format_word.
        Call Load_Procs(txtfilter.Text)
        lstproc.Text = " "
        statlabel.Text = "Listbox rebuilt with " & format_word("procedure", lstproc.Items.Count, False)
    End Sub
    Private Sub Load_Procs(ByVal filt As String)
        '
        Dim p1, p2, p3 As String
        ' Routines come from the object list grid of the owning tab window, taking only visible
        ' rows whose Tag passes is_proctype. p1 is the first column (the second in a Find Objects
        ' result, whose first is the schema) and p2 the last. p3 is the column before the last when
        ' the row has more than two cells.
        Dim xg As GridControl = f.getxgtab
        Dim item As ListItemObj
        '
        lstproc.Items.Clear()
        For Each dr As DataRow In xg.DataRows
            If dr.Visible Then
                ' Only rows whose Tag text is_proctype accepts for this database are listed.
                If Not is_proctype(db, CStr(dr.Tag)) Then Continue For
                p1 = Trim(CStr(dr.Cells.Item(IIf(f.middle_grid_display_type = 3, 1, 0)).Value))
                p2 = Trim(CStr(dr.Cells.Item(xg.Columns.Count - 1).Value))
                If dr.Cells.Count > 2 Then
                    p3 = Trim(CStr(dr.Cells.Item(xg.Columns.Count - 2).Value))
                Else
                    p3 = ""
                End If
                '
                Dim display_txt As String = p1
                ' For aqt_type "3", the third value is shown in brackets, for example "PROC1
                ' (FUNCTION)".
                If db.aqt_type = "3" And p3 <> "" Then 'add procedure type to text displayed
                    display_txt = p1 & " (" & p3 & ")"
                End If
                ' The filter is a case-insensitive substring match on the routine name.
                If Len(filt) = 0 Then
                    item = New ListItemObj(display_txt, New threevals(p1, p2, p3))
                    lstproc.Items.Add(item)
                Else
                    If InStr(1, p1, txtfilter.Text, CompareMethod.Text) > 0 Then
                        item = New ListItemObj(display_txt, New threevals(p1, p2, p3))
                        lstproc.Items.Add(item)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lists the sections of package proc_name through the pkgsections system query, with the
    ''' creator and name passed in sql_parms_value(1) and (2). disp_colinfo_array_new fills
    ''' query_results. Column 1 is the section and column 2 its overload. Each entry stores
    ''' (package, section, overload) for lstsection_SelectedIndexChanged.
    ''' </summary>
    Private Sub Load_Sections(ByVal filt As String)
        Dim sno As String
        Dim p1, p2, p3 As String
        Dim item As ListItemObj
        '
        '
        lstsection.Items.Clear()
        sql_parms_value(1) = proc_creator
        sql_parms_value(2) = proc_name
        Dim sc As ExSysQuery = Get_System_Query(db, db.db_group.pkgsections)
        If sc Is Nothing Then Exit Sub
        sno = sc.text
        sno = amend_system_query(db, sno, "", "")
        '
        Call disp_colinfo_array_new(db, sno, statlabel, comabort, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
        ' A failed query leaves errmsg set. The message is shown on one line in the status bar and
        ' the list stays empty.
        If errmsg <> "" Then
            statlabel.Text = "Error: unable to get package sections. " & Replace(errmsg, vbCrLf, " ")
            Exit Sub
        End If

        For l As Short = 1 To query_results_rows
            '
            p1 = proc_name
            p2 = query_results(l, 1)
            p3 = query_results(l, 2)
            If isnullstring(p3) Then p3 = ""
            Dim display_txt As String = p2
            ' An overloaded section is shown as name.overload, for example "GET_ROW.2".
            If p3 <> "" Then display_txt = display_txt & "." & p3
            If Len(filt) = 0 Then
                item = New ListItemObj(display_txt, New threevals(p1, p2, p3))
                lstsection.Items.Add(item)
            Else
                If InStr(1, p1, txtfilter.Text, CompareMethod.Text) > 0 Then
                    item = New ListItemObj(display_txt, New threevals(p1, p2, p3))
                    lstsection.Items.Add(item)
                End If
            End If
        Next l
    End Sub
    Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
        ' This function gets any info for the parms needed from the grid and runs the procedure
        '
        Dim pinfo As aqtparminfo
        Dim parmval, errstring, newval As String
        Dim elap As String
        Dim calling_window As Object
        Dim addgrid As Boolean
        Dim proc_sql_all, proc_sql_reduced As String
        Dim procresult As String
        Dim result_return As Boolean
        Dim elapsedsecs As Integer

        On Error GoTo err_label

        Const myname As String = "dbarunproc.comrun"
        '
        proc_rc = 2 'reset run command (program error publishing table)
        '
        procresult = ""
        ' Commits text still being typed in the active cell, so it is included in the values read
        ' below.
        If Not xgParms.CurrentCell Is Nothing Then
            If xgParms.CurrentCell.IsBeingEdited Then
                xgParms.CurrentCell.LeaveEdit(True)
            End If
        End If
        If Not CheckData() Then
            Exit Sub
        End If
        Call init_fields()
        '
        For Each dr As DataRow In xgParms.DataRows
            pinfo = dr.Tag
            parmval = CStr(dr.Cells(1).Value)
            If isnullstring(parmval) Or parmval Is Nothing Then 'NOT a Null VALUE BUT AN EMPTY STRING OR UNASSIGNED
                parmval = "NULL"
            End If
            If db.is_postgresql_type And ModString.IsRefCursor(pinfo.parmdtype) And (parmval = "") Then
                parmval = "NULL"
            End If
            pinfo.parmvalue = parmval
            If IsOutParm(pinfo.parmptype) Then
                pinfo.OutFile = CStr(dr.Cells(4).Value)
            Else
                pinfo.OutFile = ""
            End If
        Next
        '
        Call set_parm_type()
        Call set_history_proc()
        If dbug Then
            parmval = "Numparms=" & CStr(parminfo.Count)
            For Each pinfo In parminfo
                parmval = parmval & ";Name=" & pinfo.parmname & ",parmtype=" & CStr(pinfo.parmptype) _
                & ",coltype=" & CStr(pinfo.parmtype) & "=" & pinfo.parmdtype & ",prec=" & CStr(pinfo.parmprec) & ",scale=" & CStr(pinfo.parmscale)
            Next pinfo
            Call mod_trace("Runproc > Parminfo", parmval, "", "", "", "", "", "", "")
        End If
        '
        'Check if any parameter has a hex value to put in - eg. needed if a parameter is binary
        For i As Integer = 1 To procparmnum_disp
            pinfo = parminfo.Item(i)
            newval = pinfo.parmvalue.Trim
            If newval.ToLower.StartsWith("x'") And newval.EndsWith("'") Then
                parmval = Mid(newval, 3, Len(newval) - 3)
                parmval = HexToStr(parmval)
                pinfo.parmvalue = parmval
            End If
        Next i
        Dim runparms As Collection
        runparms = parminfo
        ' For a function, the return-value entry (parmptype 3) is left out of the bound
        ' parameters. Its value comes back through retval instead.
        If IsFunction Then
            runparms = New Collection
            For Each p As aqtparminfo In parminfo
                If p.parmptype <> 3 Then
                    runparms.Add(p)
                End If
            Next
        End If
        '
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        statlabel.Text = "Running procedure - please wait"
        comcancel.Enabled = False
        numresults_this_window = 0
        Dim getvars_sql As String = ""
        proc_sql_all = gen_proc_sql(False, getvars_sql)
        Dim qr = New AQTQueryReq()
        qr.proc_window = Me
        qr.info = procname & IIf(procparmdesc <> "", " (" & procparmdesc & ")", "")
        qr.procname = procname
        Dim retval = ""
        ' Unless multiple grids are allowed, the first result grid of this run replaces earlier
        ' result tabs.
        If Not menmultgrids.Checked Then
            cleargrids = True
        End If
        numresults = 0
        numresults_this_window = 0
        Dim startedtran As Boolean = False
        Dim hascursor As Boolean = db.PostgreSQLType And (hasrefcursor Or (Me.IsFunction And function_returns_cursor))
        ' PostgreSQL closes cursor portals when a transaction ends, so the form opens one when
        ' none is active. It only commits when it opened the transaction itself, leaving a user's
        ' transaction alone.
        If hascursor And Not db.dbobj.InTransaction() Then
            db.dbobj.SetTransMode(True)
            startedtran = True
        End If
        ' do_proc returns the status text. retval receives a function's return value, and
        ' getvars_sql lets MySQL OUT variables be read afterwards.
        procresult = do_proc(db, proc_sql_all, runparms, statlabel, comabort, qr, Me.IsOraclePackage, Me.IsFunction, retval, getvars_sql)

        ' Several result sets have their status lines joined with ", ". No result set adds ". No
        ' results returned.".
        If Me.numresults > 1 Then
            procresult = Replace(procresult, vbCrLf, ", ")
        Else
            If Me.numresults = 0 Then
                procresult = procresult & ". No results returned."
            End If
        End If

        'Postgres returns results as names of database cursors for refcursors - these need to be fetched - create a SQL statement to fetch these
        Dim postgressql As String = ""
        If db.PostgreSQLType And numresults = 1 And Not last_xg Is Nothing Then
            'last_xg is the last grid generated. Postres only return one result set ("unnamed portal.."), so this should be the only result set.
            For Each dr As DataRow In last_xg.DataRows
                Dim cellcount As Integer
                For Each dc As DataCell In dr.Cells
                    cellcount += 1
                    Dim cellval As String = CStr(dc.Value)
                    Dim addref As Boolean = False
                    If Me.IsFunction And Me.function_returns_cursor Then 'if a function returning a cursor
                        addref = True
                    Else
                        Dim c As Integer = 0
                        For Each pinfo In runparms
                            If IsOutParm(pinfo.parmptype) Then
                                c += 1
                                If c = cellcount Then
                                    pinfo.parmvalue = cellval
                                    If ModString.IsRefCursor(pinfo.parmdtype) Then 'find the corresponding cursor parameter defined for the proc, if an output cursor 
                                        addref = True
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Fetching only happens when hascursor is True. Unnamed portals are fetched
                    ' even without a matching cursor parameter.
                    If cellval IsNot Nothing And cellval <> "" And hascursor Then
                        If cellval.StartsWith("<unnamed portal", StringComparison.CurrentCultureIgnoreCase) Then addref = True 'add even if cursor not defined
                        If addref Then
                            postgressql = postgressql & "fetch all from " & Chr(34) & cellval & Chr(34) & ";" & vbNewLine
                        End If
                    End If
                Next
            Next
            If postgressql <> "" Then
                ' Runs the fetch statements through do_sql_new with the same qr, so their data is
                ' shown as further result grids of this run.
                do_sql_new(db, postgressql, myname, opt.maxrows(db), opt.maxcol(db), Nothing, "S", result_return, procresult, elapsedsecs,
                  False, statlabel, comabort, Nothing, False, False, False, True, True, Nothing, Nothing, False, False, 1, False, 1, False,
                  False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, qr, "", Nothing, True)
            End If
        End If
        '
        If startedtran Then
            db.dbobj.Commit()
            db.dbobj.SetTransMode(False)
        End If
        comcancel.Enabled = True
        Me.Activate()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        '
        If mensgrid.Checked Then
            sc.Panel2Collapsed = (numresults_this_window = 0)
            If numresults_this_window > 0 And sc.Panel2.Height < 80 Then
                sc.SplitterDistance = CInt(sc.Height * 0.75)
            End If
        Else
            sc.Panel2Collapsed = True
        End If

        addgrid = False
        For Each dr As DataRow In xgParms.DataRows
            pinfo = dr.Tag
            ' Non-cursor outputs, optionally passed through replace_hex00, are shown in the Value
            ' column. Cursor outputs are left alone because their data appears in the result
            ' grids.
            If is_out_parm(db, pinfo) And Not ModString.IsRefCursor(pinfo.parmdtype) Then
                If opt.replace_hex00(db) Or opt.replace_nonprintable.value Then
                    pinfo.parmvalue = replace_hex00(pinfo.parmvalue)
                End If
                dr.Cells(1).Value = pinfo.parmvalue
                addgrid = True
            End If
            ' A function's return value goes into its return row, with replace_hex00 always
            ' applied.
            If Me.IsFunction And pinfo.parmptype = 3 Then
                dr.Cells(1).Value = replace_hex00(retval)
            End If

        Next
        '
        elap = qr.elap.ToString("F2")
        ' A history line is written for a new history entry or for a repeat run whose result text
        ' differs.
        If history_same = False Or ProcHistory.result <> procresult Then
            ProcHistory.result = procresult
            ProcHistory.elapsed = elap
            history_write_one(history_filename_proc_new, history_proc_record_to_string())
        End If
        Dim s As String = ""
        If numresults > 1 Then
            s = CStr(numresults) & " sets of data returned"
        End If
        ' The status combines the result text, the elapsed seconds to two decimals, and "3 sets of
        ' data returned" when more than one set came back.
        comresult = procresult & " (" & elap & " secs). " & s
        statlabel.Text = comresult
        Exit Sub
err_label:
        Call err_msg_simple(myname, Err.Description, "")
        ' After reporting, execution resumes after the failing statement, so later steps such as
        ' restoring the cursor and buttons still run.
        Resume Next
    End Sub
    ''' <summary>
    ''' A package run needs a section selected first. Both Run and Show SQL check this.
    ''' </summary>
    Function CheckData() As Boolean
        If Me.IsOraclePackage And lstsection.SelectedItem Is Nothing Then
            MsgBox("Select a Section")
            lstsection.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub comsql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsql.Click
        If Not CheckData() Then
            Exit Sub
        End If
        Call gen_proc_sql()
    End Sub
    Private Sub dbarunproc_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Transaction menus are refreshed from db's state every time the form is activated.
        setmode()
    End Sub
	Private Sub dbarunproc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ss As Integer
        '
        initialise_form(Me, False)
        ' Restores the window position under the key "RunProcedure" and returns the saved splitter
        ' distance in ss, which is applied after resizing.
        window_setpos_simple(Me, 3, 23, "RunProcedure", False, False, ss, 0, 0, 0, False, False)
        Me.BackColor = opt.backcolor(db)
        Call do_resize()
        set_splitter_distance(ss)
        loading_form = True
        ' The grid options load from settings, ProcShowGrid defaulting to Y and ProcMultGrids to
        ' N. loading_form keeps their click handlers from saving during this.
        mensgrid.Checked = is_yes(Get_Setting("Options", "ProcShowGrid", "Y", False, False))
        menmultgrids.Checked = is_yes(Get_Setting("Options", "ProcMultGrids", "N", False, False))
        loading_form = False
    End Sub
    ''' <summary>
    ''' Defines the five parameter columns and rows of 22 to 200 pixels that fit their editors. Name
    ''' and Parm Type are read-only. A drop-down of IN, INOUT and OUT goes on column index 2. Hidden
    ''' "..." buttons are added to both shared editor text boxes.
    ''' </summary>
    Private Sub GridSetUp()
        Try
            xgParms.DataRows.Clear()
            xgParms.Columns.Clear()
            grid_setup_xg(xgParms, True, True, "simple")
            grid_setcols_xg(xgParms, "Parameter Name,Value,Data Type,Parm Type,Out File", "160,300,100,100,100", False, "", "", "", True, "", False, "")
            With xgParms.DataRowTemplate
                .MinHeight = 22
                .MaxHeight = 200
                .AutoHeightMode = Xceed.Grid.AutoHeightMode.Limited
                .FitHeightToEditors = True
            End With
            GridSetHotStyle(xgParms)
            xgParms.SingleClickEdit = True
            xgParms.RowSelectorPane.Visible = True
            xgParms.WordWrap = False
            xgParms.Trimming = StringTrimming.EllipsisWord
            ColumnManagerRow1.AllowColumnReorder = False
            ColumnManagerRow1.AllowSort = False
            xgParms.Columns(0).Fixed = True
            xgParms.Columns(0).BackColor = Color.LightBlue
            xgParms.Columns(0).ReadOnly = True
            xgParms.Columns(3).ReadOnly = True 'type is in & set when data entered into the value and is automatic

            Dim ComboEditor As New Xceed.Grid.Editors.ComboBoxEditor()
            ComboEditor.Items.Add(New Object() {"IN"})
            ComboEditor.Items.Add(New Object() {"INOUT"})
            ComboEditor.Items.Add(New Object() {"OUT"})
            xgParms.Columns(2).CellEditorManager = ComboEditor
            CType(ComboEditor.TemplateControl, WinTextBox).DropDownSize = New Size(100, 150)
            xgParms.Columns(2).ReadOnly = False
            wtb.Name = "wtb1"

            'cell editor for out file column
            Dim but As New Button 'text editor has option to show a button for the dropdown window
            Dim c As Xceed.Grid.Column = xgParms.Columns("Value")
            but.Visible = False
            but.Text = "..."
            but.Width = 20
            but.BackColor = System.Drawing.Color.LightGray
            but.Visible = False
            wtb.Controls.Add(but)
            '
            Dim but2 As New Button 'text editor has option to show a button for the dropdown window
            Dim c2 As Xceed.Grid.Column = xgParms.Columns(4)
            but2.Text = "..."
            but2.Width = 20
            but2.BackColor = System.Drawing.Color.LightGray
            but2.Visible = False
            c2.ReadOnly = False
            wtb_outfile.Controls.Add(but2)
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > GridSetUp: ", ex.Message, "")
        End Try
    End Sub
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        ' The "..." button is the editor's second child control, the one GridSetUp added. It is
        ' shown and wired to CellButtonClick while the cell is being edited.
        Dim but As Button = CType(CType(e.Control, WinTextBox).Controls.Item(1), Button)
        but.Visible = True
        AddHandler but.Click, AddressOf CellButtonClick
        If TypeOf e.Control Is WinTextBox Then
            With CType(e.Control, WinTextBox)
                ' Live text changes drive set_parm_comment validation, and Enter clears a "(null)"
                ' placeholder.
                AddHandler .TextBoxArea.TextChanged, AddressOf editor_TextChanged
                AddHandler .TextBoxArea.Enter, AddressOf Me.editor_Enter
            End With
        End If

    End Sub
    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        ' Removes the same handlers the activation added, so each editing session leaves no extra
        ' subscriptions on the shared text box.
        Dim but As Button = CType(CType(e.Control, WinTextBox).Controls.Item(1), Button)
        but.Visible = False
        RemoveHandler but.Click, AddressOf CellButtonClick
        With CType(e.Control, WinTextBox)
            RemoveHandler .TextBoxArea.TextChanged, AddressOf editor_TextChanged
            RemoveHandler .TextBoxArea.Enter, AddressOf Me.editor_Enter
        End With
    End Sub
    ''' <summary>
    ''' Out File editor variant: only the "..." button, with no validation handlers.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl2(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Dim but As Button = CType(CType(e.Control, WinTextBox).Controls.Item(1), Button)
        AddHandler but.Click, AddressOf CellButtonClick
        but.Visible = True
    End Sub
    Private Sub CellEditorManager_DeactivatingControl2(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Dim but As Button = CType(CType(e.Control, WinTextBox).Controls.Item(1), Button)
        but.Visible = False
        RemoveHandler but.Click, AddressOf CellButtonClick
    End Sub
    ''' <summary>
    ''' Runs only for the Value column. It reads the text being typed when an editor is active,
    ''' otherwise the stored cell value, and passes it to set_parm_comment. CellButtonClick also
    ''' calls it with Nothing to refresh after a change.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As String
        Dim dr As DataRow
        Dim tex As String
        Try
            If Not xgParms.Columns.IndexOf(Me.xgParms.CurrentColumn) = 1 Then Exit Sub
            If xgParms.DataRows.Count < 1 Then Exit Sub
            If xgParms.CurrentRow Is Nothing Then Exit Sub
            dr = xgParms.CurrentRow
            t = ""
            '
            PreviousCell = Me.xgParms.CurrentCell

            If Not xgParms.CurrentCell Is Nothing Then
                Dim iw As Integer

                If Not xgParms.CurrentCell.CellEditorControl Is Nothing Then
                    tex = CType(xgParms.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Text
                Else
                    iw = xgParms.CurrentColumn.Width
                    tex = xgParms.CurrentCell.Value.ToString
                End If
                If Not xgParms.CurrentCell.CellEditorControl Is Nothing Then

                    set_parm_comment(dr, CType(xgParms.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Text)
                Else
                    set_parm_comment(dr, xgParms.CurrentCell.Value.ToString)
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("dbarow2 > editor_TextChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' When editing starts on a cell showing "(null)", the text is cleared so typing replaces the
    ''' placeholder. Errors are ignored.
    ''' </summary>
    Private Sub editor_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim prevval As String
        Try
            If Not xgParms.CurrentCell Is Nothing Then
                If Not xgParms.CurrentCell.CellEditorControl Is Nothing Then
                    prevval = CType(xgParms.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Text
                    If prevval = "(null)" Then
                        CType(xgParms.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub editor_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub ResetValueUnused(c As Cell)
    End Sub
    Private Sub set_cell_colour(ByRef dr As DataRow, ByRef setwhite As Boolean, Optional ByVal txt As String = "")
    End Sub
    Private Sub dbarunproc_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Saves the window position together with the splitter distance before handing focus back
        ' to the main window.
        window_savepos_simple(Me, 3, 23, False, sc.SplitterDistance, 0)
        On Error Resume Next
        dbamdi.Activate()
    End Sub
    ''' <summary>
    ''' Stores the list entry's name, id and type. A package loads its sections and stops, and its
    ''' parameters load when a section is chosen; a single section is selected at once. Other
    ''' routines reload the same way set_proc does.
    ''' </summary>
    Private Sub lstproc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstproc.SelectedIndexChanged
        Dim item As ListItemObj
        Try
            item = CType(lstproc.SelectedItem, ListItemObj)
            proc_name = CType(item.Data, threevals).s1
            proc_id = CType(item.Data, threevals).s2
            proc_id2 = CType(item.Data, threevals).s3
            proc_creator = pc
            If IsOraclePackage Then
                Call Load_Sections("")
                If lstsection.Items.Count = 1 Then
                    lstsection.SelectedIndex = 0
                Else
                    lstsection.Text = ""
                End If
                Exit Sub
            End If
            '
            Call get_proc_info()
            Call setup_screen()
            Call load_grid()
            Call set_inout(True)
            Call init_fields()
            '
            For Each col As Xceed.Grid.Column In xgParms.Columns()
                col.Width = col.GetFittedWidth + 20
            Next
            If xgParms.Columns(1).Width < 100 Then xgParms.Columns(1).Width = 100
            '
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > lstproc_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub
	Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
		Call show_help(2198, Me)
	End Sub
	''' <summary>
	''' Restores a routine from the history dialog. Creator, name, ids and section come from
	''' ProcHistory. IsOraclePackage is True for aqt_type "O" with a section. lstproc is cleared
	''' when the creator differs from the one the list was built for.
	''' </summary>
	Private Sub menhist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhist.Click
        Dim pinfo As aqtparminfo
        Dim collresults As Collection
        '
        Dim newprocid, sectionstring, pstring As String
        Dim isresult, check_single_line, check_bracketed, remove_quotes As Boolean
        Dim returnstring As String
        '
        Try
            prochist_return = False
            dbaprochist.ShowDialog()
            If prochist_return Then
                'Got procedure from history window
                proc_creator = ProcHistory.pcreator
                proc_name = ProcHistory.pname
                proc_id = ProcHistory.pname_id
                proc_id2 = ProcHistory.pname_id2
                SectionName = ProcHistory.SectionName
                SectionOverload = ProcHistory.Overload
                IsOraclePackage = db.aqt_type = "O" And SectionName <> ""
                lblc.Text = proc_creator
                If proc_creator = pc Then
                    lstproc.Text = proc_name
                Else
                    lstproc.Items.Clear()
                    lstproc.Text = proc_name
                End If
                DoEvents()
                If IsOraclePackage Then
                    Load_Sections("")
                    If SectionName <> "" Then
                        sectionstring = SectionName
                        If SectionOverload <> "" Then sectionstring = sectionstring + "." + SectionOverload
                        lstsection.Text = sectionstring
                    End If
                End If
                Call get_proc_info()
                Call setup_screen()
                '
                pstring = ProcHistory.Parms
                remove_quotes = False
                check_single_line = True
                check_bracketed = False
                returnstring = ""
                ' Splits the stored string on "|" and turns Chr(4) back into "|". "5|a" & Chr(4) &
                ' "b|" gives 5 and a|b. Extra values are ignored, and missing ones leave earlier
                ' values in place.
                collresults = splitup_line_coll(pstring, "|", remove_quotes, check_single_line, check_bracketed, returnstring, False, False, False, False, False, False, False, False)

                For i As Integer = 1 To procparmnum
                    If i > collresults.Count Then
                        Exit For
                    End If
                    pinfo = parminfo.Item(i)
                    pinfo.parmvalue = Replace(CStr(collresults.Item(i)), Chr(4), "|")
                    If pinfo.parmvalue Is Nothing Then pinfo.parmvalue = ""
                Next
                setup_screen()

                ' load_grid is called without set_inout, so the restored values stay in the grid.
                load_grid()
            End If
        Catch ex As Exception
            Call err_msg_simple("dabrunproc > menhist_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub menpname_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpname.Click
        Dim p2 As String

        Dim tabname As String
        '
        Try
            tabname = ""
            ' A name such as schema.proc is split by split_tabname into pc and the routine name.
            ' The list is cleared when the schema changes, and the selection handler is then
            ' called directly to load the routine.
            p2 = InputBox("Enter Procedure name")
            If p2 = "" Then Exit Sub
            Call split_tabname(db, p2, pc, tabname, False, "", "")
            If pc <> proc_creator Then
                lstproc.Items.Clear()
            End If
            proc_creator = pc
            proc_creator_id = ""
            lblc.Text = pc
            Call set_proc()
            lstproc.Text = tabname
            lstproc_SelectedIndexChanged(lstproc, New System.EventArgs())
        Catch ex As Exception
            Call err_msg_simple("dabrunproc > menpname_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub mentrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentrans.Click
        'User wants to start a transaction
        On Error GoTo err_label
        ' db_trans returns error text, and any non-empty return shows errmsg and leaves the menus
        ' unchanged.
        If Len(db_trans(db, True, True)) > 0 Then
            MsgBox(errmsg)
            Exit Sub
        End If
        setmode()
        MsgBox("System put into Transaction mode." & vbCr & "Changes will not be committed until Commit or Rollback is selected.")
        Exit Sub
err_label:
        Call err_msg_simple("BeginTran", Err.Description, "")
    End Sub
    Private Sub setmode()
        If db Is Nothing Then Exit Sub
        If Not db.dbobj.InTransaction() Then
            mentransc.Enabled = False
            mentransr.Enabled = False
            mentrans.Enabled = True
        Else
            mentransc.Enabled = True
            mentransr.Enabled = True
            mentrans.Enabled = False
        End If
    End Sub
    Private Sub mentransc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentransc.Click
        'User wants to commit a transaction
        Try
            If Len(db_commit(db, True, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
            ' With the autocommit option, the connection is taken back out of transaction mode
            ' after the commit.
            If opt.autocommit(db) Then
                If Len(db_trans(db, False, True)) > 0 Then
                    MsgBox(errmsg)
                    Exit Sub
                End If
            End If
            Call setmode()
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > mentransc_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub mentransr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentransr.Click
        'User wants to rollback a transaction
        Try
            If Len(db_rollback(db, True, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
            ' After the rollback, the same autocommit handling as the commit applies.
            If opt.autocommit(db) Then
                If Len(db_trans(db, False, True)) > 0 Then
                    MsgBox(errmsg)
                    Exit Sub
                End If
            End If
            Call setmode()
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > mentransr_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub mr2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mr2.Click
        comrun_Click(comrun, New EventArgs)
    End Sub
    Private Sub dataRowTemplate1_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.EditEnded
        Dim dr As DataRow
        '
        Try
            dr = xgParms.CurrentRow
            ' After an edit in column index 2 the row is revalidated with the cell's value. Errors
            ' are ignored.
            If xgParms.CurrentColumn.Index = 2 Then
                set_parm_comment(dr, xgParms.CurrentCell.Value)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For the Value column, opens the detail editor, read-only when the cell is, and writes the
    ''' edited text back. OUT rows show their value in a message box instead. Column 3 restyles the
    ''' row. Column 4 asks for a save file name: an empty name defaults to defdir\outparm.txt, and a
    ''' bare name such as out.txt is placed under defdir. Cancelling keeps the old name.
    ''' </summary>
    Private Sub CellButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As String
        Dim dr As DataRow
        Dim pinfo As aqtparminfo
        Dim newval As String
        '
        Try
            dr = CType(xgParms.CurrentRow, DataRow)
            If dr Is Nothing Then Exit Sub
            If Me.xgParms.CurrentColumn.Index = 1 Then
                dbatxtdetail.Text = "Parameter Detail"
                dbatxtdetail.txtvalue.ReadOnly = dr.Cells(1).ReadOnly
                If dr.Cells(1).IsBeingEdited Then dr.Cells(1).LeaveEdit(True)
                txtdetail = dr.Cells(1).Value.ToString
                '
                f = CStr(dr.Cells(3).Value)
                If f.ToUpper = "OUT" Then
                    msg_box(txtdetail, Me, "Parameter Value", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
                    Exit Sub
                End If
                dbatxtdetail.Recognize_Hex_Literal = True
                dbatxtdetail.ShowDialog()
                dr.Cells(1).Value = txtdetail
            End If
            If Me.xgParms.CurrentColumn.Index = 3 Then
                Call set_row_style(dr, dr.Cells(3).Value)
            End If
            If Me.xgParms.CurrentColumn.Index = 4 Then
                f = CStr(dr.Cells(4).Value)
                If f = "" Then f = opt.defdir.value & "\outparm.txt"
                If file_dir(f) = "" Then f = opt.defdir.value & "\" & f
                f = get_save_file_name(f, "All Files (*.*)|*.*", 1, "Output Parm to File", "", True)
                If f = "" Then Exit Sub
                dr.Cells(4).Value = f
                CType(dr.Cells(4).CellEditorControl, WinTextBox).TextBoxArea.Text = f
                Call GridSetColWidthOne(xgParms.Columns(4), 1000)
            End If
            Call editor_TextChanged(Nothing, Nothing)
            '
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > CellButtonClick: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' btnEditParm is enabled only on the Value column. Holding Shift extends the selection, and
    ''' otherwise a new one starts.
    ''' </summary>
    Private Sub xgParms_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgParms.CurrentCellChanged
        If Me.gridLoading Then Exit Sub
        gridsel.StartSel()
        If xgParms.CurrentColumn.Index = 1 Then
            Me.btnEditParm.Enabled = True
        Else
            Me.btnEditParm.Enabled = False
        End If
        If gridsel Is Nothing Then Exit Sub
        If My.Computer.Keyboard.ShiftKeyDown Then
            gridsel.EndSelection()
        Else
            gridsel.StartSel()
        End If
    End Sub
    ''' <summary>
    ''' Entering the Value column revalidates the current row's value.
    ''' </summary>
    Private Sub xgParms_CurrentColumnChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgParms.CurrentColumnChanged
        Dim dr As DataRow
        Dim txt As String
        Dim ce As Cell

        Try
            If Not Me.gridLoading Then
                If xgParms.CurrentColumn.Index = 1 Then
                    dr = CType(xgParms.CurrentRow, DataRow)
                    ce = dr.Cells(1)
                    txt = CStr(ce.Value)
                    set_parm_comment(dr, txt)
                    ce.Value = txt
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > xgParms_CurrentColumnChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Changing rows while on the Value column revalidates the new row.
    ''' </summary>
    Private Sub xgParms_CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgParms.CurrentRowChanged
        Dim dr As DataRow
        Dim txt As String
        Dim ce As Cell
        '
        Try
            If Not Me.gridLoading Then
                If xgParms.CurrentColumn Is Nothing Then Exit Sub
                If xgParms.CurrentColumn.Index = 1 Then
                    dr = CType(xgParms.CurrentRow, DataRow)
                    ce = dr.Cells(1)
                    txt = CStr(ce.Value)
                    set_parm_comment(dr, txt)
                    ce.Value = txt
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > xgParms_CurrentRowChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statlabel.Click
        ' Status text longer than 30 characters is shown in full in a message box.
        If Len(statlabel.Text) > 30 Then
            msg_box(statlabel.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Shows the text length, or "Parameter is NULL", in the status bar and marks the value red
    ''' when it fails its type check. An N type must be numeric. A C type must fit: with parmprec 5
    ''' and a length of 7 it turns red, and parmprec 0 skips the check.
    ''' </summary>
    Private Sub set_parm_comment(ByVal dr As DataRow, ByRef txt As String)
        Dim pinfo As aqtparminfo
        Dim valid As Boolean
        Dim parmlen As Integer
        '
        Try
            valid = True
            pinfo = dr.Tag
            If pinfo Is Nothing Then
            ElseIf isnullstring(txt) Then 'NOT a Null VALUE BUT AN EMPTY STRING OR UNASSIGNED
                statlabel.Text = "Parameter is NULL"
            Else
                parmlen = GetParmTextLength(txt)
                statlabel.Text = "Text length: " & format_word("character", parmlen, True)
                ' Type 4 and 5 rows get no hint about entering NULL for empty text.
                If Len(txt) = 0 And pinfo.parmptype <> 4 And pinfo.parmptype <> 5 Then ' out parm types of RC, RETURN don't need a parm value to be entered
                    statlabel.Text = statlabel.Text & " . Note: to pass a NULL value, enter NULL"
                End If
                Select Case col_type2(pinfo.parmtype)
                    Case "N"     'numeric
                        If Not IsNumeric(txt) Then
                            valid = False
                            statlabel.Text = statlabel.Text & ". Warning: value is not numeric"
                        End If
                    Case "C"    'char and varchar
                        Dim cprec As Integer = pinfo.parmprec
                        If cprec < parmlen And cprec <> 0 Then
                            valid = False
                            statlabel.Text = statlabel.Text & ".  Warning: value is too long."
                        End If
                    Case Else
                End Select
            End If
            If valid Then
                dr.Cells(1).ResetForeColor()
            Else
                dr.Cells(1).ForeColor = Color.Red
            End If
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > set_parm_comment: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Converts each row's Parm Type text back into parmptype, so edits to that column reach the
    ''' statement and the run. Rows without a Tag are skipped.
    ''' </summary>
    Private Sub set_parm_type()
        Dim pinfo As aqtparminfo
        Dim t As String
        Try
            For Each dr As DataRow In xgParms.DataRows
                pinfo = dr.Tag
                If Not pinfo Is Nothing Then
                    pinfo.parmptype = unformat_parm_type(dr.Cells(3).Value)
                End If
            Next
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > set_parm_type: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub statlabel_TextChanged(sender As Object, e As EventArgs) Handles statlabel.TextChanged
        Try
            set_toolstrip_color(statlabel)
        Catch
        End Try
    End Sub
    Private Sub do_resize()
        '
        On Error Resume Next
        If xgParms.Columns.Count > 0 Then
            resize_grid()
        End If
        '
    End Sub
    ''' <summary>
    ''' The Value column takes what the other visible columns leave, less 50 pixels, with at least
    ''' 100. A 900 pixel grid with a 160 pixel name column and three 100 pixel columns gives 900 -
    ''' 460 - 50 = 390.
    ''' </summary>
    Private Sub resize_grid()
        Try
            Dim p As Integer
            p = xgParms.Columns(0).Width
            For i As Short = 2 To 4
                Dim c As Xceed.Grid.Column = xgParms.Columns(i)
                If c.Visible Then
                    p += c.Width
                End If
            Next
            p = xgParms.Width - p - 50
            If p < 100 Then p = 100
            '
            xgParms.Columns(1).Width = p
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the splitter between 30 and 80 percent of the container height. At height 400 a saved
    ''' 50 becomes 120, and 350 becomes 320.
    ''' </summary>
    Public Sub set_splitter_distance(sdist As Integer)
        Try
            Dim h = Me.sc.Height
            If sdist < h * 0.3 Then sdist = h * 0.3
            If sdist > h * 0.8 Then sdist = h * 0.8
            sc.SplitterDistance = sdist
        Catch
        End Try
    End Sub
    Private Sub dbarunproc_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Call do_resize()
    End Sub
    Private Sub menprnt_Click(sender As Object, e As EventArgs) Handles menprnt.Click
        Call Grid_Print(xgParms)
    End Sub
    Private Sub btnEditParm_Click(sender As Object, e As EventArgs) Handles btnEditParm.Click
        Try
            CellButtonClick(Nothing, Nothing)
        Catch
        End Try
    End Sub
    Private Sub btnview_Click(sender As Object, e As EventArgs) Handles btnview.Click
        Dim f As String
        Dim dr As DataRow
        Try
            dr = CType(xgParms.CurrentRow, DataRow)
            If dr Is Nothing Then Exit Sub
            If dr.Cells(4).Value <> "" Then
                f = CStr(dr.Cells(4).Value)
                If file_dir(f) = "" Then f = opt.defdir(db) & "\" & f
                If Not fileexists(f, True) Then
                    MsgBox("File " & f & " does not exist")
                    Exit Sub
                End If
                '
                f = "<aqtfile>" & f
                msg_box(f, Me, "Detail of Parameter", True, True, False, True, Nothing, True, Nothing, False, 0, False, False, "", False, False, Nothing)
                Exit Sub
            End If
            f = dr.Cells(1).GetDisplayText
            msg_box(f, Me, "Detail of Parameter", True, True, False, True, xgParms, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            '
        Catch ex As Exception
            Call err_msg_simple("dbarunproc > CellButtonClick: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Numeric form: types 2, 4 and 5 count as outputs, so INOUT (2) is included. The text overload
    ''' below does not include INOUT.
    ''' </summary>
    Private Function IsOutParm(ByVal ptype As Short) As Boolean
        Return (ptype = 2) Or (ptype = 4) Or (ptype = 5)
    End Function
    ''' <summary>
    ''' Stores the package, section and overload of the chosen entry and reloads parameters for that
    ''' section.
    ''' </summary>
    Private Sub lstsection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstsection.SelectedIndexChanged
        Dim item As ListItemObj
        Try
            item = CType(lstsection.SelectedItem, ListItemObj)
            proc_name = CType(item.Data, threevals).s1
            SectionName = CType(item.Data, threevals).s2
            SectionOverload = CType(item.Data, threevals).s3
            Call get_proc_info()
            Call setup_screen()
            Call load_grid()
            Call set_inout(True)
            Call init_fields()
        Catch ex As Exception
            Call err_msg_simple("dabrunproc > lstsection_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Called once per result set. It counts the set and, when grids are shown, returns
    ''' qr.DisplayGrid if one is set, or else a new grid on a tab captioned with the routine and
    ''' section. It returns Nothing when mensgrid is off.
    ''' </summary>
    Public Function get_display_grid(ByVal getnew As Boolean, ByVal query_caption As String, ByVal button_caption As String,
                                    ByRef fdata As dbadata, qr As AQTQueryReq) As GridControl
        numresults += 1
        If mensgrid.Checked Then
            numresults_this_window += 1
            sc.Panel2Collapsed = False
            If qr IsNot Nothing Then
                If qr.DisplayGrid IsNot Nothing Then Return qr.DisplayGrid
            End If
            fdata = Nothing
            Dim tp As TabPage = Nothing
            ' Clear_TabControl_Except_First returns a tab to reuse, whose controls are cleared.
            ' When it returns Nothing, a new tab is added.
            If cleargrids Then
                tp = Clear_TabControl_Except_First(tc)
                cleargrids = False
            End If
            If tp Is Nothing Then
                tp = New TabPage
                tc.TabPages.Add(tp)
            Else
                tp.Controls.Clear()
            End If
            ' The tab caption is always the routine name plus any section, whatever button_caption
            ' was passed in.
            button_caption = proc_name + AddSectionName()
            tp.Text = set_tabcontrol_button_name(button_caption)

            Dim xg As New GridControl
            tp.Controls.Add(xg)
            tp.Tag = xg
            tp.ToolTipText = query_caption
            tp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Call setup_new_grid(xg)
            tc.SelectedTab = tp
            get_display_grid = xg

            current_xg = xg
            ' Depends on setup_new_grid having stored an aqtsqlgridinfo in the grid's Tag.
            current_grdSel = CType(current_xg.Tag, aqtsqlgridinfo).grdsel
            Call Grid_Add_Numbers(xg)
            xg.RowSelectorPane.Visible = False
            ' comrun reads last_xg after the run to find PostgreSQL cursor names.
            last_tab_created = tp
            last_xg = xg
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Prepares a result grid with the shared context menu, a hidden group-by row and a column
    ''' header row. Its aqtsqlgridinfo, holding its own GridSelection, goes in Tag, and the handlers
    ''' for sorting, cell change and double-click are attached.
    ''' </summary>
    Private Sub setup_new_grid(xg As GridControl)
        Dim gchr As ColumnManagerRow = New ColumnManagerRow
        Dim gdro As GroupByRow = New GroupByRow
        '
        Call grid_setup_xg(xg, True, True, "simple")
        With xg
            .ContextMenuStrip = ConGrid
            .Dock = DockStyle.Fill
            .BorderStyle = System.Windows.Forms.BorderStyle.None
            .FixedHeaderRows.Add(gdro)
            .FixedHeaderRows.Add(gchr)
        End With
        gdro.Visible = False
        Dim gs As New GridSelection(False)
        Dim agi As New aqtsqlgridinfo
        gs.SetGrid(xg)
        agi.grdsel = gs
        xg.Tag = agi
        AddHandler xg.SortedColumnsChanged, AddressOf xg_SortedColumnsChanged
        AddHandler xg.CurrentCellChanged, AddressOf xg_CurrentCellChanged
        AddHandler xg.MouseDoubleClick, AddressOf xg_MouseDoubleClick
        '
    End Sub
    ''' <summary>
    ''' Shows the double-clicked cell's value, or its NullText when empty, in a detail box.
    ''' </summary>
    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        '
        On Error GoTo err_label
        Dim c As Xceed.Grid.Cell
        Dim t As String
        c = Me.current_xg.CurrentCell
        If current_xg.DataRows.Count < 1 Then Exit Sub
        If c Is Nothing Then Exit Sub
        If Not TypeOf current_xg.CurrentRow Is Xceed.Grid.DataRow Then
            Exit Sub
        End If
        If IsNothing(c.Value) Then
            t = c.NullText
        Else
            t = c.Value.ToString
        End If
        '
        msg_box(t, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Exit Sub
err_label:
        Call err_msg_simple("dbasql_new > xg_MouseDoubleClick: ", Err.Description, "")
    End Sub
    Private Sub mensgrid_Click(sender As Object, e As EventArgs) Handles mensgrid.Click
        Try
            If loading_form Then Exit Sub
            ' Shows or hides the result panel and saves the choice as ProcShowGrid.
            sc.Panel2Collapsed = Not (mensgrid.Checked)
            Save_Setting("Options", "ProcShowGrid", set_yn(mensgrid.Checked, False), False, False, False)
        Catch
        End Try
    End Sub
    Private Sub menclearG_Click(sender As Object, e As EventArgs) Handles menclearG.Click
        Try
            Call Clear_Grids()
            sc.Panel2Collapsed = True
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Empties each result tab's grid, detaches it, and removes all tabs. last_xg and
    ''' last_tab_created are reset.
    ''' </summary>
    Private Sub Clear_Grids()
        Try
            last_xg = Nothing
            For Each tp As TabPage In tc.TabPages
                Call ClearOneTab(tp)
            Next
            tc.SelectedTab = Nothing
            last_tab_created = Nothing
            tc.TabPages.Clear()
        Catch
        End Try
    End Sub
    Private Sub ClearOneTab(tp As TabPage)
        Try
            If TypeOf (tp.Tag) Is GridControl Then
                Dim xg As GridControl = CType(tp.Tag, GridControl)
                xg.Clear()
                tp.Tag = Nothing
                tp.Controls.Remove(xg)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A middle click removes the selected tab without clearing its grid. A left click within 20
    ''' pixels of the selected tab's right edge clears and removes it: Left 100, Width 80 and a
    ''' click at X 165 give 15, which closes it.
    ''' </summary>
    Private Sub tc_MouseClick(sender As Object, e As MouseEventArgs) Handles tc.MouseClick
        Dim x As Short
        Dim p As Point = e.Location
        Dim ro As System.Drawing.Rectangle
        Dim p1 As Point = New Point(13, 2)
        Dim p2 As Point = New Point(15, 5)
        '
        If e.Button = MouseButtons.Middle Then
            Dim tp As TabPage
            tp = tc.TabPages(tc.SelectedIndex)
            tc.TabPages.Remove(tp)
            Exit Sub
        End If
        If e.Button = MouseButtons.Right Then Exit Sub
        ro = tc.GetTabRect(tc.SelectedIndex)
        x = ro.Left + ro.Width - e.X
        If x < 20 Then
            Dim tp As TabPage
            tp = tc.TabPages.Item(tc.SelectedIndex)
            Call ClearOneTab(tp)
            tc.TabPages.Remove(tp)
        End If
    End Sub
    Private Sub tc_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles tc.DrawItem
        TabControl_DrawButton(tc, e, Nothing)
    End Sub
    Private Sub tp_MouseMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tc.MouseMove
        TabControl_MouseMove(tc, ToolTip1)
    End Sub
    Private Sub tc_MouseLeave(sender As Object, e As EventArgs) Handles tc.MouseLeave
        TabControl_ResetImages(tc, Nothing)
        ToolTip1.Hide(Me)
    End Sub
    Private Sub menmultgrids_Click(sender As Object, e As EventArgs) Handles menmultgrids.Click
        If loading_form Then Exit Sub
        Save_Setting("Options", "ProcMultGrids", set_yn(menmultgrids.Checked, False), False, False, False)
    End Sub
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        OpenDbarowWindow(0, db, current_xg, dbarow_Window_GUI, Me, "", False, True)
    End Sub
    Private Sub PrintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles menprint.Click
        Grid_Print(current_xg)
    End Sub
    Private Sub menrownum_Click(sender As Object, e As EventArgs) Handles menrownum.Click
        Try
            If current_xg IsNot Nothing Then current_xg.RowSelectorPane.Visible = Not (current_xg.RowSelectorPane.Visible)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Copies the current result grid and the query info stored with it into a new data window,
    ''' taking the routine name as caption.
    ''' </summary>
    Private Sub mencopytodisplay_Click(sender As Object, e As EventArgs) Handles mencopytodisplay.Click
        '
        Dim new_data As dbadata = Nothing
        Dim button_caption As String = ""
        Dim query_caption As String = ""
        '
        On Error GoTo err_label
        '
        If current_xg Is Nothing Then
            Exit Sub
        End If
        Dim gi As aqtsqlgridinfo = current_xg.Tag
        Dim qi As query_info = gi.grid_queryinfo
        button_caption = proc_name
        If dbug Then
            Call mod_trace("CopyToDataDisplayWindow", button_caption, "", "", "", "", "", "", "")
        End If

        If new_data Is Nothing Then
            new_data = dbamdi.getform(False, button_caption, gi.grid_sql, button_caption, "")
        End If
        If new_data Is Nothing Then
            Exit Sub
        End If
        new_data.grid_copy_xg(current_xg, gi.q)
        new_data.set_gridinfo(gi)
        new_data.dbadata_locked = opt.newdatawindow.value 'lock if a new window
        new_data.num_parms = odbc_numparms
        new_data.dbadata_dbasql = Nothing
        new_data.dbadata_dbagui = Nothing
        new_data.more_rows = False
        new_data.set_qinfo()
        new_data.setcols(gi.q.Columns) 'gets the columns for the query
        new_data.aqtq = Nothing
        new_data.startrow = 1
        new_data.sqlsave_entry = gi.grid_history_key
        new_data.setvars(gi.q, db, gi.grid_elap, button_caption, False, "", False, Nothing, False, "", Nothing, False, "")
        new_data.GridSetOptionsD()
        On Error Resume Next
        new_data.Show()
        new_data.Activate()
        Exit Sub
err_label:
        Call err_msg_simple("mencopygrid", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Switching tabs points current_xg and current_grdSel at the new tab's grid and shows its info
    ''' text. With no tab selected, both are Nothing.
    ''' </summary>
    Private Sub tc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tc.SelectedIndexChanged
        Try
            Dim tp As TabPage = tc.SelectedTab
            If tp Is Nothing Then
                current_xg = Nothing
                current_grdSel = Nothing
            Else
                current_xg = tp.Tag
                If tp.Tag Is Nothing Then
                    current_grdSel = Nothing
                Else
                    Dim ginfo As aqtsqlgridinfo = CType(Me.current_xg.Tag, aqtsqlgridinfo)
                    current_grdSel = ginfo.grdsel
                    statlabel.Text = ginfo.info
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ConGrid_Opening(sender As Object, e As CancelEventArgs) Handles ConGrid.Opening
        Try
            If current_xg Is Nothing Then Exit Sub
            ' The Row Numbers menu check mirrors the current grid's row selector.
            menrownum.Checked = current_xg.RowSelectorPane.Visible
        Catch
        End Try
    End Sub
    Private Sub mentotals_Click(sender As Object, e As EventArgs) Handles mentotals.Click
        Try
            mentotals.Checked = Not (mentotals.Checked)
            grid_show_totals(current_xg, mentotals.Checked, True)
        Catch
        End Try
    End Sub
    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        'Open view (View in another window)
        If (current_xg.CurrentCell Is Nothing) = False Then
            msg_box(CStr(current_xg.CurrentCell.Value()), Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub
    Private Sub conXglAll_Click(sender As Object, e As EventArgs) Handles conXglAll.Click
        If Me.current_grdSel Is Nothing Then Exit Sub
        Me.current_grdSel.SelectAll()
    End Sub
    Private Sub conXgCell_Click(sender As Object, e As EventArgs) Handles conXgCell.Click
        do_copy_new_xg(current_xg, statlabel, dbamdi, False, current_grdSel, False, False, False, False, "", Nothing)
    End Sub
    ''' <summary>
    ''' Ignored while a column header is pressed (colclick) or while the grid is loading. Holding
    ''' Shift extends the selection, and otherwise a new one starts.
    ''' </summary>
    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim xg As GridControl
        '
        Try
            If colclick Then Exit Sub
            xg = CType(sender, GridControl)
            If gridLoading Then Exit Sub
            If xg.CurrentCell Is Nothing Then
                Exit Sub
            End If
            If Not current_grdSel Is Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    current_grdSel.EndSelection()
                Else
                    current_grdSel.StartSel()
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("dbasql_new > xg_CurrentCellChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Sorting resets the selection, because selected positions no longer match the reordered rows.
    ''' </summary>
    Private Sub xg_SortedColumnsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If current_grdSel IsNot Nothing Then
                current_grdSel.ResetSelection()
            End If
        Catch
        End Try
    End Sub
    Private Sub ColumnManagerRow1_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
        colclick = True
    End Sub
    Private Sub ColumnManagerRow1_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        colclick = False
    End Sub
    Private Sub conXgCol_Click(sender As Object, e As EventArgs) Handles conXgCol.Click
        If current_xg.CurrentColumn IsNot Nothing Then
            current_grdSel.SelectColumn(current_xg.CurrentColumn)
        End If
    End Sub
    Private Sub conXgRow_Click(sender As Object, e As EventArgs) Handles conXgRow.Click
        If current_xg.CurrentRow IsNot Nothing Then
            current_grdSel.SelectRow(CType(current_xg.CurrentRow, DataRow))
        End If
    End Sub
    ''' <summary>
    ''' Adds ".SectionName" to tab captions for package runs only.
    ''' </summary>
    Private Function AddSectionName() As String
        If IsOraclePackage Then
            Return "." + SectionName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Text form used with the Parm Type column. INOUT is not in this list.
    ''' </summary>
    Private Function IsOutParm(ByVal parmtype As String) As Boolean
        Return (parmtype = "OUT") Or (parmtype = "RC") Or (parmtype = "RETURN") Or (parmtype = "RESULT")
    End Function
End Class
