Partial Module Module2

    Sub lv_sort(ByRef lv As ListView, ByVal Col As Integer, ByVal lvso As ListViewColumnSorter)
        On Error Resume Next

        ' Clicking the sorted column again flips the order; a new column always starts ascending.
        ' Errors are ignored, so a failure leaves the list as it was.
        If Col = lvso.SortColumn Then
            If lvso.Order = SortOrder.Ascending Then
                lvso.Order = SortOrder.Descending
            Else
                lvso.Order = SortOrder.Ascending
            End If
        Else
            lvso.SortColumn = Col
            lvso.Order = SortOrder.Ascending
        End If
        lv.Sort()

    End Sub

    Friend Sub parms_write_global(ByVal fname As String)
        On Error GoTo parms_write_global_err

        Dim s As String
        Dim p As aqt_global_parm
        Dim save_status As Boolean
        Dim num_rows As Integer
        Dim err_str As String

        s = ""
        For Each p In batch_parms
            ' One "name;value" pair per line, the format parms_read splits back apart.
            s = s & p.Name & ";" & p.GetValue & vbCrLf
        Next

        save_file(fname, s, False, True, False, False, False, True)

        ' Reached only when save_file does not raise; on error the handler skips this, and the
        ' parameters stay marked as changed.
        Module1.batch_parms_changed = False

        Exit Sub
parms_write_global_err:
        err_msg_simple("parms_write", Err.Description, "")

    End Sub

    Friend Sub parms_read(ByVal fname As String)
        On Error GoTo parms_read_err
        Dim num_rows As Short
        Dim line1 As String
        Dim v As String
        Dim n As String

        Dim i As Integer
        Dim c As Collection
        Dim err_str As String

        n = ""
        v = ""
        ' read content of file into collection object
        c = read_file_lines(fname, err_str, 0)
        num_rows = c.Count

        ' An empty or unreadable file leaves the current parameters untouched.
        If num_rows = 0 Then
            Exit Sub
        End If
        For Each line1 In c
            Call split_two(line1, ";", n, v, True)

            If n <> "" Then
                Dim pp As aqt_global_parm
                pp = GetGlobalParm(n, True)
                pp.Name = n
                pp.SetValue(v)
                ' The file carries no password flag, so every parameter read back is marked as not
                ' a password.
                pp.pwd = False ' assume not pwd
            End If

        Next


        Exit Sub
parms_read_err:
        err_msg_simple("parms_read", Err.Description, "")

        Exit Sub
    End Sub

    Friend Function parms_replace(ByRef sql As String) As String


        check_parm_character()

        Dim i, j As Short

        parms_replace = sql
        ' Two passes let a value that itself holds a parameter reference be expanded too. Deeper
        ' nesting stays unexpanded. Matching ignores case, so "$ID" and "$id" are both replaced.
        For j = 1 To 2 ' 2 iterations
            For Each bp As aqt_global_parm In batch_parms
                ' A blank name is skipped; replacing just the parm character would insert the
                ' value after every occurrence of it.
                If bp.Name <> "" Then
                    parms_replace = Replace(parms_replace, opt.ParmCharacter.value & bp.Name, bp.Value, , , CompareMethod.Text)
                End If
            Next
        Next

    End Function

    Friend Function parms_replace(ByRef sql As String, ByVal queryparms As Collection) As String


        check_parm_character()

        Dim i, j As Short

        parms_replace = sql
        ' Same two-pass, case-insensitive replacement as the global version, but only the query's
        ' own parameters are applied.
        For j = 1 To 2 ' 2 iterations
            For Each bp As aqt_query_parm In queryparms
                If bp.Name <> "" Then ' i.e., if parm is blank, it might mean a PCL command
                    parms_replace = Replace(parms_replace, opt.ParmCharacter.value & bp.Name, bp.Value, , , CompareMethod.Text)
                End If
            Next
        Next

    End Function

    Friend Sub check_parm_character()
        ' 12/9/05 Make sure that the parm character is only 1 character
        Dim c As String

        c = opt.ParmCharacter.value.Trim
        ' The length is checked after trimming. Anything other than exactly one character is
        ' replaced by "$" in the options themselves, so substitution always uses a one-character
        ' prefix.
        If Len(c) <> 1 Then
            If dbug Then
                Call mod_trace("check_parm_character", "Invalid parm character", c, "", "", "", "", "", "")
            End If

            ' reset opt var
            opt.ParmCharacter.value = "$"
        End If
    End Sub
    Public Sub pk_add(ByRef db As AQTDatabase, ByRef tablename As String, ByRef dbname As String, ByRef indexentry As Short)
        On Error GoTo pk_add_err

        Dim pk_item As pk_type
        Dim status As String

        pk_item = New pk_type ' 12/2/10
        pk_item.Tname = tablename
        pk_item.dbname = dbname
        pk_item.cols = pk_setcols(indexentry)

        db.has_pkfile = True
        status = save_file(db.pk_filename, pk_to_string(pk_item), True, False, False, False, False, True)


        Exit Sub
pk_add_err:
        err_msg_simple("pk_add", Err.Description, "")

    End Sub
    Public Function pk_get(ByRef db As AQTDatabase, ByRef tablename As String, ByRef dbname As String, ByRef cols As String) As Boolean
        ' retrieve stored PK entry for tablename
        On Error GoTo pk_get_err

        Dim inline As String
        Dim pk_item As pk_type
        Dim ln As Integer

        Dim c As Collection
        Dim err_str As String

        pk_item = New pk_type ' 12/2/10
        pk_get = False

        ' read content of file into collection object
        c = read_file_lines(db.pk_filename, err_str, 0)


        For Each inline In c

            pk_item.FromString(inline)
            ' The table name is compared without regard to case and the db name exactly. The first
            ' matching line wins.
            If pk_item.Tname.ToLower = tablename.ToLower And pk_item.dbname = dbname Then
                pk_get = True
                cols = removebrak(pk_item.cols)
                Exit Function
            End If
        Next

        Exit Function

pk_get_err:
        err_msg_simple("pk_get", Err.Description, "")

    End Function

    Public Sub pk_remove(ByRef db As AQTDatabase, ByRef tablename As String, ByRef dbname As String)
        'removes the pk from the pk's controlfile for the given table
        On Error GoTo pk_remove_err

        Dim FileNameField As String
        Dim inline As String
        Dim ln As Integer
        Dim pk_obj As pk_type
        Dim status As String

        Dim c As Collection
        Dim err_str As String

        FileNameField = ""
        pk_obj = New pk_type

        ' read content of file into collection object
        c = read_file_lines(db.pk_filename, err_str, 0)


        For Each inline In c
            ' if the name doesn't match, add it to the "new list"
            pk_obj.FromString(inline)
            ' Here both table and db name are compared exactly. Every non-matching line is kept,
            ' and the file is rewritten with only those; if none remain it is written empty.
            If pk_obj.Tname <> tablename Or pk_obj.dbname <> dbname Then
                FileNameField = concat(FileNameField, inline, vbCrLf)
            End If

        Next

        save_file(db.pk_filename, FileNameField, False, True, False, False, False, False)


        Exit Sub
pk_remove_err:
        err_msg_simple("pk_rem", Err.Description, "")
    End Sub

    Public Sub pk_splitcols(ByRef cols As String, ByRef indexnum As Short, ByRef db As AQTDatabase, ByRef tabname As String)
        ' split the comma separated list of columns into an array of names (ParseIcolumns imported from crosstab)
        ' also create list of index names to qualify properly with table name

        Dim i As Short


        ' At most 40 names are taken from the list, and quotes are stripped from each.
        indnum(indexnum) = splitup_line_simple(cols, ",", 40, words, True, False, True, False, "", False, False, False)

        For i = 1 To indnum(indexnum)
            indname(indexnum, i) = removechar(words(i), """", False)
        Next

        index_tabname(indexnum) = tabname
        index_dbname(indexnum) = db.name

    End Sub


    Public Function pk_to_string(ByRef pk As pk_type) As String
        ' Produces e.g. "table=EMP;db=HR;cols=(ID,DEPT);". The db part is left out when dbname is
        ' empty.
        pk_to_string = "table=" & add_delim(pk.Tname, ";") & ";"
        If pk.dbname <> "" Then
            pk_to_string = pk_to_string & "db=" & add_delim(pk.dbname, ";") & ";"
        End If
        pk_to_string = pk_to_string & "cols=(" & pk.cols & ");"

    End Function

    Public Function unused_recent_dbs_flatten(ByRef recdbs As DB_list_type) As String
        ' turn dblist object into string for save to file
        If recdbs.connect_string <> "" Then

            ' The connect-string form writes dbs followed by six semicolons, so positions 2 to 6
            ' are empty and Desc, connect string and Y/N land in positions 7, 8 and 9 as unflatten
            ' expects. The connect string is wrapped in quotes, which unflatten removes.
            unused_recent_dbs_flatten = recdbs.dbs & New String(";", 6) & Replace(recdbs.Desc, ";", " ") & ";""" & recdbs.connect_string & """;" & set_yn(recdbs.connect_on_start, False) & ";"
        Else


            ' Semicolons in Desc become spaces so they cannot shift later fields. Position 8 stays
            ' empty because this form has no connect string.
            unused_recent_dbs_flatten = recdbs.dbs & ";" & recdbs.uid & ";" & recdbs.pwd & ";" & recdbs.database & ";" & recdbs.prompt_type & ";" & recdbs.oracle_priv & ";" & Replace(recdbs.Desc, ";", " ") & ";;" & set_yn(recdbs.connect_on_start, False) & ";" ' make sure and pad with space - (ProcessDBs) split won't like NULL in the desc
        End If

    End Function


    Public Function unused_recent_dbs_unflatten(ByRef s As String) As DB_list_type

        Dim words(10) As String
        Dim rdb As DB_list_type


        rdb = New DB_list_type
        Call splitup_line_simple(s, ";", 10, words, True, True, True, False, "", False, False, False)

        rdb.dbs = words(1)
        rdb.uid = words(2)
        rdb.pwd = words(3)
        rdb.database = words(4)
        rdb.prompt_type = Val(words(5))
        rdb.oracle_priv = words(6)
        rdb.Desc = removechar(words(7), """", False)
        rdb.connect_string = removechar(words(8), """", False)
        rdb.connect_on_start = (words(9) = "Y")
        ' The key is not stored in the string; each unflatten assigns a new one.
        rdb.key = GetUniqueId



        Return rdb

    End Function

    Function saved_results_sql(ByRef fname As String, ByRef inc_layout As Boolean, Optional ByRef tabname As String = "", Optional ByRef dbname As String = "", Optional ByRef numrows As Integer = 0, Optional ByRef numcols As Integer = 0, Optional ByRef queryname As String = "", Optional ByRef gridcaption As String = "", Optional ByRef buttoncaption As String = "", Optional ByRef runat As String = "", Optional ByRef queryparms As String = "", Optional ByRef querysql As String = "") As String
        ' get lines from file. Each line will be for a different saved grid
        ' Note: format will be column names for grid, followed by contents of grid (tab separated)
        Dim bb As String
        Dim q As String

        Dim ntabs As Short
        Dim reftabname As String
        Dim reffile As String


        q = ""

        saved_results_sql = ""

        ' this gets first lines
        Dim c As Collection
        Dim w As Collection


        Dim err_str As String

        ' read content of file into collection object
        c = read_file_lines(fname, err_str, 1)
        If c.Count = 0 Then Exit Function

        bb = c(1) ' the actual layout data

        w = splitup_line_coll(bb, vbTab, True, False, False, "", False, False, False, False, False, False, False, False) ' tabspace
        ' Padding to 20 entries lets the fixed positions below, up to w(19), be read even from a
        ' short line.
        collection_pad_to_size(w, 20)
        reftabname = Trim(w(12))
        ' note: w(1) is numrows
        If reftabname <> "" And inc_layout Then
            ' The layout marker line is added only when field 12 names a file and the caller asked
            ' for layout.
            saved_results_sql = "--aqt layout,file=" & reftabname & vbCrLf
        End If


        saved_results_sql = saved_results_sql & w(11)

        numrows = Val(w(1))
        numcols = Val(w(2))
        tabname = w(3)
        dbname = w(4)
        queryname = w(9)
        gridcaption = w(19)
        buttoncaption = w(6)
        runat = w(5)
        queryparms = w(16)
        querysql = w(15)

    End Function



    Public Sub select_text(ByRef tbox As TextBox)
        On Error Resume Next

        tbox.SelectAll()

    End Sub

    Public Function unused_get_next_sql(ByRef inline As String, ByRef spos As String, ByRef have_stmt As Boolean, ByRef get_next_line As Boolean) As String
        Return ""
    End Function

    Public Function get_objdesc_from_type(ByRef dbg As AQTDBGroup, ByRef objtype As String) As String
        ' see what the objdesc is given objtype
        Dim msg2 As String

        If Not dbg Is Nothing Then
            For Each o As AQTCfgObjectTypes In dbg.object_types
                If o.Type = objtype Then
                    Return o.Desc
                End If
            Next
        End If
        ' if not found, need to check general types

        If objtype = "Z" Then
            Return "tabview" ' name of dbamdichild (for component file)
        ElseIf objtype = "query" Then
            Return "squery"
        ElseIf objtype = "grd" Then
            Return objtype
        ElseIf objtype = "xcf" Then
            Return objtype
        ElseIf objtype = "" Then
            Return ""
        End If

        msg2 = "get_objdesc_from_type: Cannot find an object with type " & objtype & ". This needs to be added to cfg file"

        ' The message box appears only when philc is set; otherwise the caller just receives
        ' "unknown".
        If Module1.philc Then
            MsgBox(msg2)
        End If
        If dbug Then
            Call mod_trace(msg2, "", "", "", "", "", "", "", "")
        End If

        get_objdesc_from_type = "unknown"

    End Function


    Public Sub show_saved_results(ByRef fname As String, ByVal statmsg As ToolStripStatusLabel, Optional ByVal sessFile As Boolean = False, Optional setwidths As Boolean = False)
        Dim aqdw As dbadata
        Dim btabname As String = ""
        Dim layoutfile As String

        If sessFile Then
            aqdw = dbamdi.getform(True, "", "", "", btabname)
        Else
            aqdw = dbamdi.getform(False, "", "", "", btabname)
        End If

        ' Note: maxrowcnt will be set because results are stored in file, not db


        If aqdw Is Nothing Then
            MsgBox("Unable to create a new Data Display window")
        Else

            aqdw.cleanup_lobfiles()

            aqdw.dbadata_locked = opt.newdatawindow.value

            ' The window is detached from any SQL or GUI source, since its rows come from the
            ' file.
            aqdw.dbadata_dbasql = Nothing

            aqdw.dbadata_dbagui = Nothing

            layoutfile = file_name(fname) & "_layout.txt"

            ' Now pass qinfo record to dbadata window - this will inherit sql_str for this window etc.
            ' layout file will now be saved (if not checked out)
            If aqdw.grid_read(fname, layoutfile, aqdw.qinfo, statmsg, setwidths, True, False) Then

                ' The grid's Tag holds the grid info, and its caption is passed on to the window.
                Dim l As aqtsqlgridinfo = aqdw.GetXG.Tag ' 2/20/13

                aqdw.setvars(Nothing, aqdw.db, 0, "", False, "", True, Nothing, False, l.grid_caption, Nothing, False, "")

                aqdw.setcols(Nothing)
                aqdw.Show()
                aqdw.Activate()
            Else
                ' A failed read closes the newly created window instead of leaving it empty.
                aqdw.Close()
            End If

        End If


        'NOTE: do not set row_count here - needs to be the same as the original

    End Sub

    Function interpret_aqtcomm_closexl() As String

        On Error GoTo interpret_aqtcomm_closexl_err

        Dim class1 As Object
        Dim MyXL As Object

        interpret_aqtcomm_closexl = ""


        ' set interface object
        MyXL = GetObject(, "Excel.Application")
        If MyXL Is Nothing Then Exit Function

        MyXL.Quit()


        Exit Function


interpret_aqtcomm_closexl_err:

        ' do nothing

    End Function
    Function interpret_aqtcomm_closexl_file(parmvalue() As String) As String

        On Error GoTo interpret_aqtcomm_closexl_err

        Dim class1 As Object
        Dim MyXL As Object

        interpret_aqtcomm_closexl_file = ""


        ' set interface object
        MyXL = GetObject(, "Excel.Application")
        If MyXL Is Nothing Then Exit Function

        For Each book In MyXL.Workbooks
            ' The workbook's full path must equal the given name. It is saved before closing so
            ' Excel does not prompt.
            If book.fullname = parmvalue(1) Then
                book.Save()
                book.Close()
            End If

        Next

        Exit Function


interpret_aqtcomm_closexl_err:

        ' do nothing

    End Function
    Public Function format_elapsed_old(ByRef etime As Double) As String
        format_elapsed_old = ""
    End Function

    Sub unused_grid_fonts_save(ByRef dbadata_fontname As String, ByRef dbadata_fontsize As Short)

    End Sub

    Sub grid_set_options_xg(ByVal db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef datagrid As Boolean)
        ' if NOT datagrid this is a reportwindows control

        Dim xgo As SortedList
        xgo = New SortedList


        xgo.Add("groupby", opt.showgby(db)) ' 10/20/06 added. showgbynotice no longer used (due to forms update)
        With xg
            .ReadOnly = True ' 5.6c avoids nasty effect of being able to switch from row to col. This option will not be saved because it could be a default. 9/18/14 Wow, this blew up tabview display
            If datagrid Then
                .Trimming = StringTrimming.None
            End If
        End With

    End Sub

    Function gen_table_create(ByRef sql As String, ByRef tablename As String, ByRef tablespace As String, ByRef source_db As AQTDatabase, ByRef target_db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button) As String
        On Error GoTo gen_create_err

        Dim qname, qid, idx, tabid, s, ts As String
        Dim cols() As String
        Dim coldefs() As String
        Dim tabnum As Short
        Dim num_cols, ai, ai2, aj As Short


        If sql = "" Then ' 11/05
            MsgBox("Query is blank")
            Exit Function
        End If

        tabnum = get_colinfo(source_db, "(" & sql & ")", "", "", qname, idx, tabid, stat, ca, False, False, False, "", Nothing, False, "T", True, "", False)
        stat.Text = ""
        ' NOTE: tabname set to NULL grid because table variable needs to be directly created. (USETABNAME set to 0).
        gen_table_create = "Error: unable to obtain information on query columns" & vbCrLf & errmsg

        ' The error text set above is what the caller gets when no column information is
        ' available.
        If tabnum = 0 Then Exit Function

        ' IMPORTANT:
        ' These tabinfo attributes will have been changed by get_colinfo to reflect the datatypes suitable for a table create in the query's db. THAT's why this function needs to understand the datatypes for all databases


        ' check for 0 cols 2/14/07
        If tabinfo(tabnum).cols.Count = 0 Then
            ' A query with no columns also returns the error text.
            Exit Function
        End If
        num_cols = tabinfo(tabnum).cols.Count

        ReDim cols(num_cols)
        ReDim coldefs(num_cols)

        ' Cleared only once there are columns to build the statement from.
        gen_table_create = ""


        ' get length
        aj = 0 ' col number
        For Each ci As column_type In tabinfo(tabnum).cols
            aj = aj + 1


            ts = convert_coltype(source_db.db_group, target_db.db_group, ci.Type)

            coldefs(aj) = format_col_type(ts, ci.len_Renamed, ci.dscale)

            cols(aj) = ci.Name
            ' make sure we don't have any dup column names 2/22/09
            ai = 0
            ' Renames a repeated column name by appending a counter until it is unique, e.g. ID,
            ' ID, ID becomes ID, ID1, ID2. It gives up after 100 attempts.
            Do While True
                ai = ai + 1
                For ai2 = 1 To aj - 1
                    If cols(aj) = cols(ai2) Then
                        cols(aj) = ci.Name & CStr(ai)
                        If ai < 100 Then GoTo NEXTAI ' don't go forever
                    End If
                Next
                Exit Do
NEXTAI:
            Loop

        Next

        s = "create table " & tablename & " ("

        For aj = 1 To num_cols
            ' A column whose type could not be converted falls back to varchar(255).
            If coldefs(aj) = "" Then
                coldefs(aj) = "varchar(255)"
            End If
            ' Every column but the last is followed by a comma.
            s = s & vbCrLf & vbTab & format_col_name(target_db, cols(aj), True, False) & " " & coldefs(aj) & IIf(aj < num_cols, ",", "")

        Next

        s = s & ")"

        If tablespace <> "" Then
            ' The tablespace clause keyword depends on the target type: "in" for D, 3 and 4,
            ' "tablespace" for O, "on" for S and M. Other types drop the tablespace.
            Select Case target_db.aqt_type
                Case "D", "3", "4"
                    ts = "in"
                Case "O"

                    ts = "tablespace"
                Case "S", "M"
                    ts = "on"
                Case Else
                    ts = ""
            End Select
            ' if tablespace NOT specified, its viewed as using the default
            If ts <> "" Then
                s = s & vbCrLf & ts & " " & tablespace
            End If

        End If

        Return s

gen_create_err:
        err_msg_simple("gen_create", Err.Description, "")

    End Function

    Public Sub purge_database_list(ByRef startkey As Short)
        ' 1/31/23 removed setting within program - compatibility mode not allowed..
        ' remove saved database signon specs
        ' 5/20/05 maybe should NOT purge all the databases any more. "recent-ness" is figured out when a signon takes place
        ' starting with startkey, remove all vals from list (set to nothing). Then when program resets dblist they will show up as blank even if they had vals in the global var
        Dim x As Short

        On Error Resume Next ' ignore errors

        ' Removes entries after startkey up to the configured count, e.g. startkey 3 with 10
        ' recent entries deletes dbs4 to dbs10. Only non-blank entries are deleted, and errors are
        ' ignored.
        For x = startkey + 1 To opt_num_recent_databases
            If GetSetting("Zalvitra", recent_signon_entry, "dbs" & CStr(x)) <> "" Then
                DeleteSetting("Zalvitra", recent_signon_entry, "dbs" & CStr(x))
            End If
        Next

    End Sub

    Public Sub unused_gen_output_ctl(ByRef db As AQTDatabase, ByRef do_insert_stuff As Boolean)
        ' gen visual basic code to be placed into vb code to incorporate def_db as a control on a VB form (ODBC version only)
    End Sub


End Module
