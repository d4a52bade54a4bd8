Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Math
Imports Microsoft.VisualBasic
Partial Module Module1

    Public ralmevel As Boolean

    Function get_dbname(ByVal db As AQTDatabase) As String
        If db Is Nothing Then
            Return "No database"
        End If
        Return db.name
    End Function

    Function gen_tabsql(ByRef db As AQTDatabase, ByRef slotno As Short, ByRef tabname As String,
                        ByRef hasblob As Boolean, ByRef tabtype As String,
                        ByRef DoNotAddRowID As Boolean, include_hidden_cols As Boolean) As String
        'assumes slotno given is already vetted
        'tabtype is either T,V or P
        ' Resulting sql may or may not strictly be for column display.
        On Error GoTo erh
        Dim sql_final, sql_default As String
        Dim i As Integer
        Dim dpcol, sql_cols As String
        Dim hasspec, hasrowid, modified As Boolean

        ' tabtype is ByRef, so defaulting it to "T" also changes the caller's variable.
        If tabtype = "" Then tabtype = "T"

        hasrowid = opt.showrowid.Item(db) And (db.rowid_name <> "")
        If DoNotAddRowID Then
            hasrowid = False
        End If
        ' For type B and DB2 databases the row id is added only for tables, so views and
        ' procedures use the plain column list.
        If hasrowid And ((db.aqt_type = "B") Or db.db2type) Then
            hasrowid = (tabtype = "T")
        End If

        sql_final = "Select * from " & tabname  'assume returns all cols in proper order

        Dim exclude_blob As Boolean = opt.exclude_blob.Item(db)
        Dim oraclechartype As Boolean = opt.oracle_tochar_tstamp.Item(db)
        Dim as400_show_headers As Boolean = (db.aqt_type = "4" And opt.as400_show_headers.Item(db))

        Dim dbgroup As AQTDBGroup = db.db_group

        'NB: we have two ways of effectively formatting columns to make them suitable for
        'display. The first actually specifies column names and types in a query, the second
        'abstracts away the column specifics using functions. The advantages of the second
        'method are obvious since there is no need for specific column info, but the
        'drawback is its overhead - we invoke this function if we need to change coltypes for
        'display

        If Not hasrowid And (db.aqt_type <> "O") And (db.aqt_type <> "H") And Not exclude_blob And Not as400_show_headers And dbgroup.display_coltypes.Count = 0 And Not opt.DefaultQueryUseAllCols.Item(db) And Not opt.OracleNumberFix.Item(db) Then
            ' When nothing calls for explicit columns, this returns Select * without reading
            ' tabinfo at all.
            gen_tabsql = sql_final
            Exit Function
        End If

        sql_default = "Select "

        If hasrowid Then
            dpcol = db.rowid_name
            ' ":" in rowid_name stands for the table name; for example, "X(:)" with table T gives
            ' "X(T)".
            dpcol = Replace(dpcol, ":", tabname)
            sql_default = "Select " & dpcol & ", "
            hasspec = True
        End If
        ' Informix returns rowid plus * straight away and skips the per-column functions and
        ' hidden-column handling.
        If db.aqt_type = "I" And hasrowid Then ' inf only
            gen_tabsql = "Select rowid,* from " & tabname
            Exit Function
        End If
        If opt.DefaultQueryUseAllCols.Item(db) Then
            hasspec = True
        End If

        ' With no column information it falls back to Select *, which drops the row id even when
        ' hasrowid is set.
        If tabinfo(slotno).cols.Count = 0 Then
            gen_tabsql = sql_final
            Exit Function
        End If

        i = 0
        sql_cols = ""
        Dim infunc_opname As Column_function_type
        Dim addTabIDFields As Boolean
        Dim opname, fmtd_asname As String
        For Each col As column_type In tabinfo(slotno).cols
            i += 1
            modified = False 'hasblob - changes cols as we detect types
            dpcol = format_col_name(db, col.Name, False, False)
            opname = dpcol   'original column name requiring function
            infunc_opname = column_function(db, col, dpcol) 'Handles col type dependent copying
            If infunc_opname IsNot Nothing Then
                'Boolean needs_tabid - applicable only where more than one tabid is possible
                '                      set only for supplied client functions which do this
                hasspec = True
                ' Placeholders are replaced only outside single-quoted literals. For example, a
                ' func of "round(:,<scale>)" for column C with dscale 2 becomes "round(C,2)".
                dpcol = replace_outside_quotes(infunc_opname.func, ":", dpcol, "'")
                dpcol = replace_outside_quotes(dpcol, "<len>", format_column_length(col.len_Renamed), "'")
                dpcol = replace_outside_quotes(dpcol, "<scale>", CStr(col.dscale), "'")
                If infunc_opname.asname <> "" Then
                    ' In asname, ":" stands for the formatted original column name, and the result
                    ' is formatted again before use.
                    fmtd_asname = Replace(infunc_opname.asname, ":", opname)
                    fmtd_asname = format_col_name(db, fmtd_asname, False, False)
                    dpcol = dpcol & " as " & fmtd_asname
                End If
                ' A function needing the table id refers to the alias z, which is appended after
                ' the table name once the loop ends.
                If infunc_opname.needs_tabid Then
                    addTabIDFields = True
                End If
                'Setting needs_tabid means the column length becomes longer by the length of
                'table name. Maybe truncate the table name in such cases to some maximum figure
            End If

            ' Hidden columns are checked after the function step. Including them forces the
            ' explicit list, because Select * would not match; otherwise they are left out with no
            ' stray comma.
            If col.HiddenCol Then
                If include_hidden_cols Then
                    hasspec = True
                Else
                    Continue For
                End If
            End If

            If sql_cols <> "" Then
                sql_cols = sql_cols & ", "
            End If
            sql_cols = sql_cols & dpcol
        Next col
        sql_default = sql_default & sql_cols & " from " & tabname
        If addTabIDFields Then
            sql_default = sql_default & " z"
        End If

        ' When hasspec stays false, every column came through unchanged, so the simpler Select *
        ' is used instead.
        If hasspec Then
            gen_tabsql = sql_default
        Else
            gen_tabsql = sql_final
        End If
        Exit Function
' On any error the message is shown and the plain Select * is returned, so callers always get
' usable SQL.
erh:
        err_msg_simple("gen_tabsql", Err.Description, "")
        gen_tabsql = sql_final
    End Function

    Function gen_tabsql_old(ByRef db As AQTDatabase, ByRef slotno As Short, ByRef tabname As String,
                            ByRef hasblob As Boolean, ByRef tabtype As String, ByRef DoNotAddRowID As Boolean) As String
        'assumes slotno given is already vetted
        'tabtype is either T,V or P
        'OLD VERSION OF THIS FUNCTION
        'This function takes into account lots of databases and the various
        'product type options etc. It is not currently used.
        ' Resulting sql may or may not strictly be for column display.
        On Error GoTo erh
        Dim sql_final, sql_default As String
        Dim i As Integer
        Dim dpcol, col_part, sql_cols As String
        Dim hasspec, hasrowid, isoracle, modified As Boolean

        If tabtype = "" Then tabtype = "T"

        hasrowid = opt.showrowid.Item(db) And (db.rowid_name <> "")
        If DoNotAddRowID Then
            hasrowid = False
        End If
        If hasrowid And ((db.aqt_type = "B") Or db.db2type) Then
            hasrowid = (tabtype = "T")
        End If
        isoracle = (db.aqt_type = "O")

        sql_final = "Select * from " & tabname  'assume returns all cols in proper order

        Dim exclude_blob As Boolean = opt.exclude_blob.Item(db)
        Dim oraclechartype As Boolean = opt.oracle_tochar_tstamp.Item(db)
        Dim as400_show_headers As Boolean = (db.aqt_type = "4" And opt.as400_show_headers.Item(db))

        Dim dbgroup As AQTDBGroup = db.db_group

        'NB: we have two ways of effectively formatting columns to make them suitable for
        'display. The first actually specifies column names and types in a query, the second
        'abstracts away the column specifics using functions. The advantages of the second
        'method are obvious since there is no need for specific column info, but the
        'drawback is its overhead - we invoke this function if we need to change coltypes for
        'display

        If Not hasrowid And Not isoracle And db.aqt_type <> "H" And Not exclude_blob And Not as400_show_headers And dbgroup.display_coltypes.Count = 0 Then
            gen_tabsql_old = sql_final
            Exit Function
        End If

        sql_default = "Select "

        If hasrowid Then
            dpcol = db.rowid_name
            dpcol = Replace(dpcol, ":", tabname)
            sql_default = "Select " & dpcol & ", "
            hasspec = True
        End If
        If db.aqt_type = "I" Then ' inf only
            gen_tabsql_old = "Select rowid,* from " & tabname
            Exit Function
        End If


        If tabinfo(slotno).cols.Count = 0 Then
            gen_tabsql_old = sql_final
            Exit Function
        End If

        i = 0
        sql_cols = ""
        Dim xmlpresent As Boolean
        Dim opname As String
        For Each col As column_type In tabinfo(slotno).cols
            i += 1
            modified = False 'hasblob - changes cols as we detect types
            dpcol = format_col_name(db, col.Name, False, False)
            opname = dpcol   'original column name requiring function
            col_part = col.type
            If db.aqt_type = "O" Then
                col_part = removeinbrak(col_part)
            End If

            'NB: we need to allow the user to chose what happens with notnull cols
            'with obvious limitations
            If exclude_blob Then
                If (islobtype(db, col_part, col.len_Renamed)) Then
                    hasspec = True
                    dpcol = "'(LOB value, not displayed)' as " & dpcol
                    GoTo findcoltyp_done
                End If
            End If
            If isoracle Then
                If StrComp(col_part, "nclob", CompareMethod.Text) = 0 Then
                    'problem currently with clob2data, clob2string etc, so ...
                    dpcol = "to_clob(" & dpcol & ") as " & dpcol
                    hasspec = True
                End If
                If oraclechartype Then
                    If InStr(1, col_part, AQT_TIMESTAMP, CompareMethod.Text) > 0 Or InStr(1, col.type, "interval", CompareMethod.Text) > 0 Then
                        dpcol = "to_char(" & dpcol & ") as " & dpcol
                        hasspec = True
                    End If
                End If
                If StrComp(col_part, "xmltype", CompareMethod.Text) = 0 Then
                    dpcol = "a." & dpcol & ".getClobval() as " & dpcol
                    xmlpresent = True
                    modified = True
                    hasspec = True
                End If
                If col.type_schema <> "" And Not modified Then
                    dpcol = "'(user-defined type, not displayed)' as " & dpcol
                    hasspec = True
                End If
            End If
            If as400_show_headers Then
                If (col.type_schema <> "") And (col.type_schema <> dpcol) Then
                    dpcol = dpcol & " as """ & clean_text3(col.type_schema, SQL_MAX_COLUMN_NAME_LEN, False) & """"
                    hasspec = True
                End If
            End If

            'note that for e.g. logformttype, coltum n in column mapping will
            'specify both func and displaytype to make it more general. Case for all
            'other custom dbs will be type=func
            For Each ctyp As display_coltype In dbgroup.display_coltypes
                If StrComp(col_part, ctyp.coltype, CompareMethod.Text) = 0 Then
                    dpcol = replace_outside_quotes(ctyp.func, ":", opname, "'")
                    dpcol = dpcol & " as " & opname
                    hasspec = True
                    Exit For
                End If
            Next ctyp

findcoltyp_done:
            If sql_cols <> "" Then
                sql_cols = sql_cols & ", "
            End If
            sql_cols = sql_cols & dpcol
        Next col
        sql_default = sql_default & sql_cols & " from " & tabname
        If xmlpresent Then
            sql_default = sql_default & " a"
        End If

        If hasspec Then
            gen_tabsql_old = sql_default
        Else
            gen_tabsql_old = sql_final
        End If
        Exit Function
erh:
        err_msg_simple("gen_tabsql", Err.Description, "")
        gen_tabsql_old = sql_final
    End Function

    Sub get_sqlmx_catschema(db As AQTDatabase, instancename As String)
        'the system xxx tables used in listing database objects are tricky in sql/mx, since
        'they mutate with time. To avoid querying multiple tables in multiple schemas at
        'runtime, at startup we check the instancename coltype is indeed version 1200
        'and simply mutate the sql to a constant version
        Dim sql As String
        Dim lpos As Integer
        Dim nodename As String
        ' The fixed schema name stays in place when the lookup fails or returns no rows.
        db.sqlmx_catschema = "DEFINITION_SCHEMA_VERSION_1200"
        db.sqlmx_node_catalog = ""
        ' The node name runs from the second character up to "(". For example, for "\ABC(x)", lpos
        ' is 5 and Mid gives "ABC".
        lpos = InStr(instancename, "(")
        If lpos > 2 Then
            nodename = Mid(instancename, 2, lpos - 2)
        Else
            nodename = InputBox("AQT was unable to determine your SQL/MX node name. Please enter this now")
            ' Cancelling the prompt leaves the node catalog empty and the catalog schema at its
            ' default.
            If nodename = "" Then Exit Sub
        End If
        db.sqlmx_node_catalog = "NONSTOP_SQLMX_" + nodename
        sql = "SELECT DISTINCT SCHEMA_NAME " &
              "FROM " & db.sqlmx_node_catalog & ".SYSTEM_SCHEMA.SCHEMATA " &
              "WHERE SCHEMA_NAME LIKE 'DEFINITION_SCHEMA_VERSION%'"
        Dim statuslabel As ToolStripStatusLabel = Nothing
        Dim cancelbutton As Button = Nothing
        Dim no_messages As Boolean = True
        Dim insertnames As String = ""
        Dim errmsg As String = ""
        Dim col_names As String = ""
        Dim comm_col As Collection = Nothing
        Dim planno As Integer = -1
        Dim qryid As String = ""

        disp_colinfo_array_new(db, sql, statuslabel, cancelbutton, no_messages, errmsg, insertnames, col_names, comm_col, Nothing, _
                        planno, qryid, False, False, Nothing, False)
        If (query_results_cols > 0) And (query_results_rows > 0) Then
            ' Results are 1-based, so this takes the first column of the first row only.
            db.sqlmx_catschema = query_results(1, 1)
        End If
        If dbug Then
            mod_trace("sqlmx_nodecat", instancename, _
                db.sqlmx_node_catalog, db.sqlmx_catschema, "", "", "", "", "")
        End If
    End Sub

    Function amend_sqlmx_system_query(db As AQTDatabase, sql As String) As String
        Dim amended_sql As String
        amended_sql = Replace(sql, "<defschema>", db.sqlmx_catschema)
        amended_sql = Replace(amended_sql, "<nodecatalog>", db.sqlmx_node_catalog)
        ' On these databases the node catalog prefix is removed, so queries name objects without
        ' it.
        If ralmevel And (Left(db.name, 7) = "HPSQLMX") Then
            amended_sql = Replace(amended_sql, db.sqlmx_node_catalog + ".", "")
        End If
        amend_sqlmx_system_query = amended_sql
    End Function

    Function gen_key_date(ByRef udate As String, Optional ByRef style As Short = 0) As String
        'udate comes in as yyyymmdd and goes out as year-mmddxxxx where xxxx uniquely but
        'imperceptibly represents udate
        Dim dout, modi, daynos, divstr As String
        Dim div, dno, dividor As Integer
        Dim daysell As Short
        dividor = 6523
        modi = "41"
        dout = ""
        dno = 0
        gen_key_date = ""
        ' dno is a weighted sum of the first six character codes, each multiplied by its position.
        ' udate must hold at least six characters, because Asc on an empty Mid raises an error and
        ' this function has no handler.
        For daysell = 1 To 6
            dno = dno + Asc(Mid(udate, daysell, 1)) * daysell
        Next daysell
        daynos = udate & udate
        For daysell = 1 To 12
            ' Each of the 12 rounds mixes one character of udate repeated twice with the last two
            ' digits of the previous round. The third-last digit of the result goes into dout and
            ' the last two digits carry forward, so changing any step changes every later
            ' character of the key.
            div = (Asc(Mid(daynos, daysell, 1)) + CDbl(modi) + daysell * daysell) * dividor - dno
            divstr = Right(Str(div), 3)
            dout = dout & Left(divstr, 1)
            modi = Right(divstr, 2)
        Next daysell
        Select Case style
            Case 0
                ' Interleaves the month, the first and second halves of the year and slices of
                ' dout; dout character 4 appears twice. A style other than 0 or 1 returns an empty
                ' string.
                gen_key_date = TEMP_REG & Mid(udate, 5, 2) & Mid(dout, 4, 4) & Mid(udate, 1, 2) & Mid(dout, 1, 4) & _
                            Mid(udate, 3, 2) & Mid(dout, 9, 2)
            Case 1
                gen_key_date = Mid(udate, 5, 2) & Mid(dout, 4, 4) & "-" & Mid(udate, 1, 2) & Mid(dout, 1, 4) & "-" & _
                            Mid(udate, 3, 2) & "-" & Mid(dout, 9, 2)
        End Select
    End Function

    Function gen_ddl_comm(ByRef db As AQTDatabase, ByRef slotno As Short, ByRef tabname As String,
                           ByRef ttype As String, ByRef tabcomm As String) As String
        Dim ddl_str As String
        On Error GoTo erh
        ddl_str = ""
        For Each col As column_type In tabinfo(slotno).cols
            If col.Desc <> "" Then
                ' Single quotes in the description are doubled so the literal stays valid, and
                ' columns without a description produce no statement.
                ddl_str = ddl_str + "Comment on Column " & tabname & "." & col.Name & " is '" & Replace(col.Desc, "'", "''") & "';" & vbCrLf
            End If
        Next col
        gen_ddl_comm = ddl_str

        Exit Function
erh:
        err_msg_simple("gen_ddl_comm", Err.Description, "")
        gen_ddl_comm = ""
    End Function

    Function unused_get_icon_fromval(ByRef testval As String, ByRef obj_type As String) As Short
        Return 0
    End Function

    Function unused_get_icon_number(ByRef dbg As AQTDBGroup, ByRef objtype As String) As Short
        Return 0
    End Function

    Sub window_setpos_simple(ByRef f As Form, ByRef fType As Short, ByRef num As Short,
                             Optional ByRef tabkey As String = "", Optional ByRef never_maximised As Boolean = False,
                             Optional ByRef check_valid_pos As Boolean = False, Optional ByRef Dividor1 As Integer = 0,
                             Optional ByRef Dividor2 As Integer = 0, Optional ByRef min_width As Integer = 0,
                             Optional ByRef min_height As Integer = 0, Optional is_dbamdi_form As Boolean = False,
                             Optional set_default_width As Boolean = False)
        Dim left, top, width, height As Integer
        Dim w As Form = Nothing
        Dim defwinid As Short
        Dim max_area As Integer
        Dim wname As String
        Dim wi As AQTWindowInfo
        Dim new_win_initialised As Boolean = False
        Dim fname As String = "window_setpos"
        Dim maximised As Boolean = False
        On Error GoTo erh
        ' Index 0 of window_info is never used, and num must lie between 1 and the upper bound.
        If num < 1 Or num > window_info.GetUpperBound(0) Then
            If ralmevel Then MsgBox("Num invalid", MsgBoxStyle.OkOnly, fname)
            Exit Sub
        End If
        If ralmevel And fType = 3 Then
            If Not f.ShowInTaskbar Then
                MsgBox("Window " & f.Name & " has ShowInTaskbar=False")
            End If
        End If
        wi = window_info(num)  'non-active version - can have as many colmapped versions as you like
        'now we initialise active window with it if it is new (should not call twice for same num)
        If Not wi.Initialized And Len(tabkey) <> 0 Then
            Dim acstrpos As String
            acstrpos = Get_Setting(SCREENPOS, tabkey, "", False, False)
            If dbug And ralmevel Then mod_trace("===>divpos,getsetting", acstrpos, "", "", "", "", "", "", "")
            wi.FromString(acstrpos)
            wi.Initialized = True
            wi.fType = fType
            wi.tabkey = tabkey
            If acstrpos = "" Then new_win_initialised = True
        End If
        left = wi.LeftPos
        top = wi.Top
        height = wi.Height
        width = wi.Width
        If wi.IsDefault And set_default_width Then
            height = 600
            width = 900
        End If
        ' This check runs after the default-width step, so an MDI child takes the main window's
        ' size minus 150 even when set_default_width is set.
        If wi.IsDefault And f.IsMdiChild Then
            height = dbamdi.Height - 150
            width = dbamdi.Width - 150
        End If

        If min_width <> 0 And width < min_width Then
            width = min_width
        End If
        If min_height <> 0 And height < min_height Then
            height = min_height
        End If
        Dim minleft As Integer
        minleft = dbamdi.Left
        ' A minimised window reports a position near -32000, so any such value is treated as 0 to
        ' avoid pushing forms off screen.
        If minleft < -20000 Then minleft = 0
        'Form pos relative to screen - guaranteed to be absolute pos
        If fType <> 2 And num <> SQL_ODBC_SAG_CLI_CONFORMANCE Then
            'dbamdi preferences are always absolute
            left = left + minleft
            ' Converts the stored offset to screen coordinates by adding the main window's origin.
            ' MDI children (fType 2) and the SQL_ODBC_SAG_CLI_CONFORMANCE entry keep their stored
            ' values unchanged.
            top = top + dbamdi.Top
        End If

        ' Sizes below 100 high or 200 wide fall back to the form's current size. This runs after
        ' the minimums, so it catches only values that are still too small.
        If height < 100 Then height = f.Height
        If width < 200 Then width = f.Width
        'widths and heights - not default to current form values if these are invalid
        'now the FromString will handle this
        If (left = 0 And top = 0) Or new_win_initialised Then
            ' A 0,0 position or a missing saved setting means centre. The
            ' SQL_ODBC_SAG_CLI_CONFORMANCE entry centres on the primary screen and the rest on the
            ' main window. For example, a main window 1200 wide and a form 800 wide give left 200.
            If num = SQL_ODBC_SAG_CLI_CONFORMANCE Then
                left = (Screen.PrimaryScreen.Bounds.Width - width) / 2
                top = (Screen.PrimaryScreen.Bounds.Height - height) / 2
            Else
                If num = SQL_MAX_COLUMN_NAME_LEN Then
                    height = 520
                    width = 500
                End If
                left = (dbamdi.Width - width) / 2
                top = (dbamdi.Height - height) / 2
                If Not f.IsMdiChild Then
                    left = minleft + left
                    top = dbamdi.Top + top
                Else
                    top = top - 50
                End If
            End If
        End If

        ' These ByRef parameters only return the saved divider positions, and whatever the caller
        ' passes in is overwritten.
        Dividor1 = wi.Dividor1
        Dividor2 = wi.Dividor2

        'NB: Dividor1 and 2 will be relative to the program window
        If fType = 3 And opt.CentreDialogForms.value Then  'not DBAMDI child
            top = dbamdi.Top + (dbamdi.Height - height) / 2
            left = minleft + (dbamdi.Width - width) / 2
        End If
        Dim right_limit, left_limit As Integer
        left_limit = 0
        right_limit = 0
        ' left_limit starts at 0, so it is never positive, and right_limit is the furthest right
        ' screen edge minus 200. Together these stop a saved position from hiding the form beyond
        ' every monitor.
        For Each scr As Screen In Screen.AllScreens
            If scr.Bounds.Left < left_limit Then _
                 left_limit = scr.Bounds.Left
            If scr.Bounds.Right - 200 > right_limit Then _
                      right_limit = scr.Bounds.Right - 200
        Next scr
        ' Keeps at least 200 pixels of the form on screen at the left. For example, with
        ' left_limit 0, width 800 and left -700, the test gives -100 < 0, so left becomes -600.
        If left + width - 200 < left_limit Then
            left = left_limit - width + 200
        End If
        If left > right_limit Then
            left = right_limit
        End If

        Dim min_visible_height As Integer = 200
        ' The bottom limit uses the primary screen's height even when the form is on another
        ' screen.
        If top > Screen.PrimaryScreen.Bounds.Height - min_visible_height Then
            top = Screen.PrimaryScreen.Bounds.Height - min_visible_height
        End If
        'do now - 200 etc checks above
        If fType = 3 Or is_dbamdi_form Then 'popups and dbamdi
            'do this only for non-mdi child   - i.e. all window types other than fType=2
            'concerned with making sure form is only visible on one screen at a time
            'we calculate which screen it should be on and adjust its position to be totally
            'visible on one or no screen. We prefer no screen(!) or the primary screen
            '' iterate through all screens. if form not visible on at least 200 x 200 pixels(?) then default
            ' 1. if rectangle of x by y at (left,top) is completely visible on this screen then return this screen
            ' 2. otherwise get a count of screen which has rectangle intersecting with the largest area. if no such screen exists then return primary
            ' note largest area of visible window is ((width - dexcess))* (height - abs(dexcess))
            ' 3. if (left, top) is not a valid position for any screen and is in fact further than form width's distance from all screens then return primary
            'see link for screen.workingarea
            'http://www.codeproject.com/Articles/17395/Doing-it-the-NET-WAY-%E2%80%93-Working-with-Multiple-Screens
            Dim mainrect As Rectangle = New System.Drawing.Rectangle(left, top, width, height)
            Dim pos As Point = New Point(left, top)
            Dim leftscr, areascr, winscr As Screen
            Dim screens As Screen()
            leftscr = Nothing
            areascr = Nothing
            screens = Screen.AllScreens
            ' A screen containing the top-left point wins over the screen with the largest
            ' overlap; if several contain it, the last one is kept. Because max_area starts at 0,
            ' areascr is set only when some overlap is non-empty.
            For Each scr As Screen In screens
                If scr.WorkingArea.Contains(pos) Then
                    leftscr = scr
                End If
                Dim intersectrect As Rectangle
                intersectrect = New Rectangle(scr.WorkingArea.Location, scr.WorkingArea.Size)
                intersectrect.Intersect(mainrect)
                Dim area = intersectrect.Height * intersectrect.Width
                If area > max_area Then
                    max_area = area
                    areascr = scr
                End If
            Next
            winscr = Nothing
            If Not leftscr Is Nothing Then
                winscr = leftscr
            ElseIf Not areascr Is Nothing Then
                winscr = areascr
            Else
                ' With no overlap at all, popups are re-centred on the main window and skip the
                ' 50-pixel margin below. Other forms are pinned to the primary screen.
                If fType = 3 Then
                    top = dbamdi.Top + (dbamdi.Height - height) / 2
                    left = minleft + (dbamdi.Width - width) / 2
                Else
                    winscr = Screen.PrimaryScreen
                End If
            End If
            If Not (winscr Is Nothing) Then
                ' The margin is measured from Bounds, not WorkingArea, so it is 50 pixels from the
                ' screen edge even when a taskbar is there.
                If top < winscr.Bounds.Top + 50 Then
                    top = winscr.Bounds.Top + 50
                End If
                If left < winscr.Bounds.Left + 50 Then
                    left = winscr.Bounds.Left + 50
                End If
            End If
        End If

        If fType = 2 Then  'rel to dbamdi
            wname = f.Name
            ' Another open form with the same Name shifts this one by 15 pixels so the two
            ' instances do not sit exactly on top of each other.
            For Each uk As Form In My.Application.OpenForms
                If uk.Name = wname And Not Object.Equals(uk, f) Then
                    w = uk
                End If
            Next
            If Not w Is Nothing Then
                defwinid = 15
            End If
            'keep default position for multiple instances
        End If

        'Dividor1 - if present is permanently kept
        'If rel dbamdi form. negative divs OK because positive top rel dbamdi. Otherwise
        'must use absolute divider for forms
        'Now absolute divider2 being less than zero must also be prevented

        'prevents exactly title from being on one line
        If check_valid_pos Then   'checks a position is on screen
            If top > Screen.PrimaryScreen.Bounds.Height - 50 Then
                top = Screen.PrimaryScreen.Bounds.Height / 2
            End If
            If height < 5 Then height = 20 'note - do not modify without checking why req'd
            If width < 5 Then width = 20
        End If
        'note that dbamdi has zoomable height and space at top must be
        'accounted for
        'if starting height - when top is negative - is actually dbamdi zoomed height
        'signified by top<0?
        If is_dbamdi_form Then
            If top < 0 Then top = 0
        Else
            If top < 10 Then top = 10
        End If
        'normal non-mdi child forms may be relative to screen if that screen can
        'currently be shown, otherwise relative to self
        f.Top = top + defwinid
        f.Left = left + defwinid    'works almost but for dbamdi win maximised

        Select Case fType  'For other win types we supercede formname not passed information about width and top to use
            Case 2 'Fully reliant on settings. If we exceed screen use it!!
                If width > 0 Then f.Width = width
                If height > 0 Then f.Height = height
                'mdi child will be maximised if and only if dbamdi itself is maximised
                If dbamdi.MdiChildren.Length = 1 Then
                    If mdimax Then
                        f.WindowState = FormWindowState.Maximized
                        maximised = True
                    End If
                End If
            Case 3 'should generate a default width and height if none
                If width > 0 Then f.Width = width
                If height > 0 Then f.Height = height
                ' never_maximised overrides a saved maximised state. Forms whose fType is not 2 or
                ' 3 get only their position set here.
                If wi.Maximised And Not never_maximised Then
                    f.WindowState = FormWindowState.Maximized
                    maximised = True
                Else
                    f.WindowState = FormWindowState.Normal
                End If
        End Select
        If dbug Then
            mod_trace(fname, num.ToString, fType.ToString, "top=" + top.ToString,
                                   "left=" + left.ToString, "width=" + width.ToString,
                                   "height=" + height.ToString, "max=" + maximised.ToString, "")
        End If

        Exit Sub
erh:
        ' An error ends the routine partway through, and any properties already set on f stay as
        ' they are.
        err_msg_simple(fname, Err.Description, CStr(num))
    End Sub

End Module
