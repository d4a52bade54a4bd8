' Holds catalog and history helpers. View text is cut down to its query body, and the foreign keys
' and indexes of one table are read into the shared f_keys and ix_list collections. SQL and
' procedure history files are converted, searched and loaded into a grid. The key and index
' readers remember the last table and database they loaded (fk_tabname/fk_dbname,
' ix_schema/ix_tabname/ix_dbname), so a caller passing checkcache gets the previous result without
' another driver call. The history writes here go through history_write_one, which reports a
' failing file once, and the last two functions build count phrases for messages.
Partial Module Module1
    'global variables

    'Files

    ' from sqlext.h
    'ODBC 2.0 values for GetInfo options
    Public Const SQL_ROW_UPDATES As Int32 = 11
    Public Const SQL_ODBC_SAG_CLI_CONFORMANCE As Int32 = 12
    Public Const SQL_SERVER_NAME As Int32 = 13
    Public Const SQL_SEARCH_PATTERN_ESCAPE As Int32 = 14
    Public Const SQL_ODBC_SQL_CONFORMANCE As Int32 = 15


    ''' <summary>
    ''' Works on a copy in which each CR, LF, tab and NUL is replaced by one space, so a position
    ''' found in the copy is the same position in the original; the original, with its line breaks,
    ''' is what gets cut and returned.
    ''' </summary>
    Function get_view_text(ByRef db As AQTDatabase, ByVal viewdefn As String) As String
        'remove cr, tabs, nuls
        Dim i As Integer
        Dim res(2) As String
        Dim newviewdefn As String

        i = 0
        init_array(res)

        newviewdefn = ""
        newviewdefn = Replace(viewdefn, vbCr, " ")
        newviewdefn = Replace(newviewdefn, vbCr, " ")
        newviewdefn = Replace(newviewdefn, vbLf, " ")
        newviewdefn = Replace(newviewdefn, vbTab, " ")
        newviewdefn = Replace(newviewdefn, vbNullChar, " ")

        ' Get the original definition of the view
        If db.aqt_type <> "O" And _
            db.aqt_type <> "B" And _
            db.aqt_type <> "4" Then
            ' For aqt_type other than O, B and 4 the text still starts with the CREATE header; the
            ' first " as ", or ")as " when a column list closes right before it, marks the body,
            ' and i + 4 is the first character after that four-character keyword, from which
            ' findnb gives the cut position used on both strings.
            i = InStr(1, newviewdefn, " as ", CompareMethod.Text)
            If i = 0 Then
                i = InStr(1, newviewdefn, ")as ", CompareMethod.Text)
            End If
            If i > 0 Then
                i = findnb(newviewdefn, i + 4, 1, False)
                viewdefn = Trim(Mid(viewdefn, i))
                newviewdefn = Trim(Mid(newviewdefn, i))
            End If
        End If

        'remove with check etc from select def for views
        i = InStrRev(newviewdefn, " with ", , CompareMethod.Text)
        If i > 0 Then
            ' Only the last " with " is tested, so an earlier WITH in the query body is never cut
            ' here; the clause is dropped for "with check option", "with cascaded check option"
            ' (check as second word) and "with read only", e.g. "select a from t with check
            ' option" becomes "select a from t".
            Dim z As String = Mid(newviewdefn, i + 6)
            splitup_line_simple(z, " ", 2, res, True, True, True, True, "", False, False, False)
            If StrComp(res(1), "check", CompareMethod.Text) = 0 Or _
                StrComp(res(2), "check", CompareMethod.Text) = 0 Or _
                StrComp(res(1), "read", CompareMethod.Text) = 0 Then
                ' Left keeps text up to and including the space at position i; the Trim below
                ' removes that space.
                viewdefn = Microsoft.VisualBasic.Left(viewdefn, i)
            End If
        End If


        viewdefn = Trim(viewdefn)

        ' VB Trim removes only spaces, so a trailing CR LF survives it and is stripped here.
        If Microsoft.VisualBasic.Right(viewdefn, 2) = vbCrLf Then
            viewdefn = Trim(Mid(viewdefn, 1, Len(viewdefn) - 2))
        End If
        Return Trim(viewdefn)


    End Function

    'Get Foreign keys for the input table - uses ODBC database functions
    Public Sub getODBCForeignKeys(ByRef db As AQTDatabase, _
            ByVal statmsg As ToolStripStatusLabel, ByRef j As Short, ByRef creator As String, _
            ByRef Tname As String, ByRef ctype_Renamed As String, _
            Optional ByRef checkcache As Boolean = False)
        ' Fills the shared f_keys collection with the foreign keys of one table; ctype "P" is
        ' traced as parent tables and any other value as dependent tables. When the database group
        ' has a positive count for the query, the work is passed to get_FK_system; otherwise the
        ' driver's GetForeignKeys result is copied into fkobj and fkcolobj objects. Errors are
        ' reported and control jumps to Exit_Proc, so the debug summary still lists whatever was
        ' collected.
        On Error GoTo ErrorHandler
        Dim errfunc As String
        Dim errmsg As String
        Dim numfound, x, y As Short
        Dim fk As fkobj
        Dim fkcol As fkcolobj
        Dim tabname, pklist, fklist As String
        Dim dbgrp As AQTDBGroup
        Dim s As String

        dbgrp = db.db_group
        errfunc = ""
        numfound = 0
        x = 0
        y = 0
        tabname = ""
        pklist = ""
        fklist = ""
        errmsg = ""
        errfunc = "getODBCForeignKeys"
        If dbug Then mod_trace(errfunc, get_dbname(db), creator, Tname, ctype_Renamed, "", "", "", "")

        If db Is Nothing Then Exit Sub
        If Not IsDBOpen(db, statmsg) Then
            If dbug Then mod_trace(errfunc, "dbobj is nothing - database may have been closed", "", "", "", "", "", "", "")
            Exit Sub
        End If
        db.last_active = TimeString()
        tabname = get_tabname(db, creator, Tname, False, "", False, False, "")
        ' With checkcache, a repeat request for the same table name and database returns at once
        ' and leaves f_keys unchanged; otherwise the key is recorded and f_keys cleared before any
        ' fetch.
        If checkcache Then
            If fk_tabname = tabname And fk_dbname = db.name Then
                Exit Sub
            End If
        End If
        fk_tabname = tabname
        fk_dbname = db.name
        f_keys.Clear()
        ' A single name passed in creator is moved to Tname so it is used as the table name.
        If creator <> "" And Tname = "" Then
            swap(creator, Tname)
        End If
        ' A positive fktab_query or deptab_query count from the group is handed to get_FK_system
        ' as numfound; zero or less falls through to the driver call.
        If ctype_Renamed = "P" Then
            numfound = dbgrp.fktab_query
        Else
            numfound = dbgrp.deptab_query
        End If
        If numfound > 0 Then
            get_FK_system(db, j, creator, Tname, ctype_Renamed, numfound)
        Else
            Dim fklist1 As Collection
            Dim fkitem As aqtdbinterface.aqtdb_ForeignKey
            Dim fkcolitem As aqtdbinterface.aqtdb_ForeignKeyCol
            ' A MySQL-type driver takes no schema; it looks in the connection's database.
            fklist1 = db.dbobj.GetForeignKeys(If(db.is_mysql_type, "", creator), Tname, ctype_Renamed, errmsg)
            ' On a driver error nothing is added, so f_keys stays empty after the clear above.
            If errmsg <> "" Then
                err_msg_simple(errfunc, errmsg, "")
            Else
                For Each fkitem In fklist1
                    numfound = numfound + 1
                    fk = New fkobj
                    f_keys.Add(fk)
                    fk.pk_dbname = fkitem.pk_dbname
                    fk.pk_schema = fkitem.pk_schema
                    fk.pk_tabname = fkitem.pk_tabname
                    fk.fk_dbname = fkitem.fk_dbname
                    fk.fk_schema = fkitem.fk_schema
                    fk.fk_tabname = fkitem.fk_tabname
                    fk.upd_rule = fkitem.upd_rule
                    fk.del_rule = fkitem.del_rule
                    fk.f_kname = fkitem.f_kname
                    ' A MySQL-type driver gives the database as the catalog; it is the schema here, as in get_FK_system.
                    If db.is_mysql_type Then fk.pk_schema = fk.pk_dbname : fk.pk_dbname = "" : fk.fk_schema = fk.fk_dbname : fk.fk_dbname = ""
                    ' Full names are built after the MySQL-type swap so they are formed from the
                    ' schema fields.
                    fk.pk_fullname = get_tabname(db, fk.pk_schema, fk.pk_tabname, False, "", False, False, "")
                    fk.fk_fullname = get_tabname(db, fk.fk_schema, fk.fk_tabname, False, "", False, False, "")
                    ' For aqt_type "M" the rule text "Restrict" is shown as "No Action".
                    If db.aqt_type = "M" Then
                        If fk.upd_rule = "Restrict" Then fk.upd_rule = "No Action"
                        If fk.del_rule = "Restrict" Then fk.del_rule = "No Action"
                    End If
                    For Each fkcolitem In fkitem.fkcols
                        fkcol = New fkcolobj
                        fkcol.pk_colname = fkcolitem.pkcol
                        fkcol.fk_colname = fkcolitem.fkcol
                        fk.cols.Add(fkcol)
                    Next
                    If dbug Then mod_trace("FK", fk.pk_dbname, fk.pk_schema, fk.pk_tabname, fk.fk_dbname, fk.fk_schema, fk.fk_tabname, "", "")
                Next
            End If
        End If
Exit_Proc:
        ' The header line is always built, but the per-key lines and the trace are only produced
        ' when dbug is on.
        s = "Get " & IIf(ctype_Renamed = "P", "parent ", "dep ") & "tabs for " & fk_tabname & ". Num found=" & f_keys.Count & vbCrLf
        If dbug Then
            y = 0
            For Each fk In f_keys
                y = y + 1
                s = s & y & ": pktab=" & fk.pk_tabname & " fktab=" & fk.fk_tabname & " name=" & fk.f_kname & " numcols=" & fk.cols.Count & " pkcol1=" & fk.pklist & " fkcol1=" & fk.fklist & vbCrLf
            Next
            mod_trace(errfunc, s, "", "", "", "", "", "", "")
        End If
        Exit Sub

ErrorHandler:
        errmsg = Err.Description
        err_msg_simple(errfunc, errmsg, "")
        Err.Description = errmsg
        GoTo Exit_Proc

    End Sub

    'Get Indexes for the selected table (creator, Tname)
    Public Sub getODBCIndexes(ByRef db As AQTDatabase, ByRef creator As String, _
        ByRef Tname As String, Optional ByRef checkcache As Boolean = False)
        ' Fills the shared ix_list from the driver's GetIndexes, one IndexType per index with its
        ' IndexCol entries and a readable column list. Unlike the foreign-key reader, the name
        ' swap happens before the cache check, so the cache key is the schema, table and database
        ' as finally used. Errors are reported and control goes to Exit_Proc for the trace.
        On Error GoTo ErrorHandler
        Dim errfunc As String
        Dim errmsg As String
        Dim s As String
        Dim numfound As Short
        Dim ix_list1 As Collection

        errfunc = ""
        s = ""
        numfound = 0

        errfunc = "getODBCIndexes"
        If dbug Then mod_trace(errfunc, get_dbname(db), creator, Tname, "", "", "", "", "")
        If creator <> "" And Tname = "" Then
            swap(creator, Tname)
        End If
        If checkcache Then
            If ix_schema = creator And ix_tabname = Tname And ix_dbname = db.name Then
                Exit Sub
            End If
        End If
        ix_dbname = db.name
        ix_schema = creator
        ix_tabname = Tname

        ix_list1 = db.dbobj.GetIndexes(creator, Tname, Module1.errmsg)
        ' ix_list is created on first use and then cleared and reused, so code holding it sees the
        ' new contents.
        If IsNothing(ix_list) Then
            ix_list = New Collection
        End If
        ix_list.Clear()
        Dim ixitem As aqtdbinterface.aqtdb_Index
        Dim ixcolitem As aqtdbinterface.aqtdb_IndexColumn
        Dim ix As IndexType
        Dim ixcol As IndexCol
        Dim indexcols As String

        For Each ixitem In ix_list1
            ix = New IndexType
            ix_list.Add(ix)
            ix.Schema = ixitem.IndexSchema
            ' The index schema is blanked for aqt_type "A" and for the DBASE dbms name.
            If db.aqt_type = "A" Then ix.Schema = ""
            If db.dbms_name = "DBASE" Then
                ix.Schema = ""
            End If
            ix.Name = ixitem.IndexName
            If ix.Name = "" Then Continue For
            ix.Unique = ixitem.Unique

            'Get the index column list
            indexcols = ""
            For Each ixcolitem In ixitem.IndexCols
                ixcol = New IndexCol
                ix.Columns.Add(ixcol)
                ixcol.ColName = ixcolitem.IndexColName
                ixcol.Asc = ixcolitem.Ascending
                ixcol.ColPos = ixcolitem.OrdinalPosition
                ' Collist example: column A ascending then B descending give "A, B(desc)".
                indexcols = indexcols & IIf(indexcols <> "", ", ", "") & ixcol.ColName & _
                    IIf(ixcolitem.Ascending, "", "(desc)").ToString
            Next
            ix.Collist = indexcols
        Next

Exit_Proc:
        s = "Indexes for " & ix_tabname & ". Num found=" & ix_list.Count & vbCrLf
        Dim ixitm As IndexType
        For Each ixitm In ix_list
            s = s & numfound & ": schema=" & ixitm.Schema & " name=" & ixitm.Name & " numcols=" & ixitm.Columns.Count & " cols=" & ixitm.Collist
        Next
        If dbug Then
            mod_trace(errfunc, s, "", "", "", "", "", "", "")
        End If
        Exit Sub

ErrorHandler:
        errmsg = Err.Description
        err_msg_simple(errfunc, errmsg, "")
        Err.Description = errmsg
        GoTo Exit_Proc

    End Sub
    ''' <summary>
    ''' Rewrites the SQL history file into history_filename_new: the new file is deleted first, then
    ''' each usable line of the old file is parsed into the shared SQLHistory object and written
    ''' through its To_String with the configured SQL length. Lines starting with an apostrophe,
    ''' blank lines and lines with an empty fifth field are skipped. An error, such as a first field
    ''' CDate cannot read, ends the run at ErrorHandler and keeps the lines already written.
    ''' </summary>
    Sub history_convert()
        'Convert the sql history file to new format
        Dim line As String
        Dim words(10) As String
        Dim f As Collection
        Dim fname As String

        init_array(words)

        If dbug Then
            mod_trace("history_convert", "", "", "", "", "", "", "", "")
        End If

        On Error GoTo ErrorHandler
        ' history files
        fname = history_filename

        f = read_file_lines(fname, "", 0)
        DeleteFile(history_filename_new)
        For Each line In f
            If Left(line, 1) = "'" Then Continue For
            If Trim(line) = "" Then Continue For
            ' Fields are Chr(3)-separated; words(1) to words(9) go to time, elapsed, result,
            ' saved-as, SQL text, databases, query, explain value and query time.
            splitup_line_simple(line, Chr(3), 10, words, True, True, False, False, "", False, False, False)
            If Trim(words(5)) = "" Then Continue For
            SQLHistory.time = CDate(words(1))
            SQLHistory.elapsed = words(2)
            SQLHistory.result = words(3)
            SQLHistory.savedas = words(4)
            SQLHistory.sqltext = words(5)
            SQLHistory.dbs = words(6)
            SQLHistory.query = words(7)
            SQLHistory.expl = words(8)
            SQLHistory.querytime = words(9)
            history_write_one(history_filename_new, SQLHistory.To_String(opt.hist_sql_length.value))
        Next
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Copies the procedure history file line by line into history_filename_proc_new after deleting
    ''' it; lines are not parsed, empty ones are dropped by history_write_one, and any error stops
    ''' the copy without a message.
    ''' </summary>
    Sub historyproc_convert()
        Dim line As String
        Dim fprocnew As Collection

        On Error GoTo ErrorHandler

        fprocnew = read_file_lines(history_filename_proc, "", 0)
        DeleteFile(history_filename_proc_new)

        For Each line In fprocnew
            history_write_one(history_filename_proc_new, line)
        Next
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Loads a tab-separated procedure history file into grid xg, one row per line that is not a
    ''' comment or blank, has a fifth field and starts with a date; n counts those rows and goes
    ''' into cell 11. Cells 0 and 1 show the date in the configured date and time formats while cell
    ''' 10 keeps the original text.
    ''' </summary>
    Sub history_read_proc_xg(ByRef fname As String, ByRef xg As Xceed.Grid.GridControl)
        Dim n As Int32
        Dim dat As Date
        Dim words(11) As String
        Dim q, expr, constraint_name As String
        Dim errfunc, errmsg, s As String
        Dim fproc As Collection
        Dim z As Xceed.Grid.DataRow

        On Error GoTo ErrorHandler
        dat = #12/30/1899#
        expr = ""
        init_array(words)

        fproc = read_file_lines(fname, "", 0)
        n = 0

        For Each s In fproc
            If Left(s, 1) = "'" Then Continue For
            If Trim(s) = "" Then Continue For
            splitup_line_simple(s, vbTab, 11, words, True, True, False, False, "", False, False, False)
            If Trim(words(5)) = "" Then Continue For
            If IsDate(words(1)) = False Then Continue For
            n = n + 1

            dat = CDate(words(1))
            z = xg.DataRows.AddNew
            z.Cells(0).Value = dat.ToString(opt.date_format.value)
            z.Cells(1).Value = dat.ToString(opt.time_format.value)
            z.Cells(2).Value = words(7)
            ' Cell 3 is the table name from fields 4 and 5, then field 9 and, only when field 9 is
            ' set, field 10; e.g. field 9 "P1" with an empty field 10 gives the table name
            ' followed by ".P1".
            constraint_name = get_tabname(dbarunproc.db, words(4), words(5), False, "", False, False, "")
            If words(9) <> "" Then
                constraint_name = constraint_name & "." & words(9)
                If words(10) <> "" Then constraint_name = constraint_name & "." & words(10)
            End If
            z.Cells(3).Value = constraint_name
            ' Cell 4 is a one-line view of field 6 with "|" shown as ","; cell 9 holds the same
            ' field with its line breaks restored.
            z.Cells(4).Value = Replace(words(6), "|", ",")
            z.Cells(5).Value = words(2)
            expr = words(3)
            ' Stored fields carry Chr(1) and Chr(2) where CR and LF were, since the file is read
            ' one line at a time; they are turned back into line breaks for display.
            expr = Replace(expr, Chr(1), vbCr)
            expr = Replace(expr, Chr(2), vbLf)
            z.Cells(6).Value = expr
            z.Cells(7).Value = words(4)
            z.Cells(8).Value = words(5)
            expr = words(6)
            expr = Replace(expr, Chr(1), vbCr)
            expr = Replace(expr, Chr(2), vbLf)
            z.Cells(9).Value = expr
            z.Cells(10).Value = words(1)
            z.Cells(11).Value = n.ToString
            z.Cells(12).Value = words(8)
            z.Cells(13).Value = words(9)
            z.Cells(14).Value = words(10)
            z.Cells(15).Value = words(11)
            ' EndEdit completes the row started by AddNew before the next line is read.
            z.EndEdit()
            z = Nothing
        Next
        q = xg.Columns(11).Index
        Exit Sub

' An error ends the load, leaves the rows already added in the grid, and is reported under the
' name history_read.
ErrorHandler:
        errmsg = Err.Description
        errfunc = "history_read"
        err_msg_simple(errfunc, errmsg, "")
        Err.Description = errmsg

    End Sub

    ''' <summary>
    ''' Returns the SQL text (field 5) of the first line in the new-format history file whose field
    ''' 8 equals explid, or "" when none matches or an error is reported; these are the same field
    ''' positions history_convert reads.
    ''' </summary>
    Function history_get_sql_with_explainid(ByRef explid As String) As String
        On Error GoTo ErrorHandler
        Dim s As String
        Dim errmsg As String
        Dim words(10) As String
        Dim fhist As Collection

        s = ""
        init_array(words)
        errmsg = ""
        history_get_sql_with_explainid = ""

        fhist = read_file_lines(history_filename_new, "", 0)

        For Each s In fhist
            splitup_line_simple(s, Chr(3), 10, words, True, True, False, False, "", False, False, False)
            If words(8) = explid Then
                history_get_sql_with_explainid = words(5)
                Exit For
            End If
        Next
Exit_Proc:
        Exit Function

ErrorHandler:
        errmsg = Err.Description
        err_msg_simple("history_explainid", errmsg, "")
        Err.Description = errmsg
    End Function

    ''' <summary>
    ''' Stores the grid's column titles in their current visible order, each followed by ";", so
    ''' titles A then B give "A;B;"; errors are ignored.
    ''' </summary>
    Sub history_save_column_order(ByVal xghist As Xceed.Grid.GridControl)
        Dim i As Int32
        Dim order As String
        On Error GoTo ErrorHandler

        order = ""
        For i = 0 To xghist.Columns.Count - 1
            order = order & xghist.Columns.GetColumnAtVisibleIndex(i).Title & ";"
        Next
        Save_Setting(ZALVITRA, OPTIONS, order, False, False, False)

Exit_Proc:
        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Reads the saved "hist_cols" list and gives visible index i to the column keyed by the
    ''' (i+1)th saved word, passing over names for which Columns returns Nothing; any error leaves
    ''' the order as set so far. words and words_count are not declared here, so the split fills
    ''' storage shared outside this procedure, up to 15 names.
    ''' </summary>
    Sub history_set_column_order(ByVal xghist As Xceed.Grid.GridControl)
        Dim i As Int32
        Dim s As String

        On Error GoTo ErrorHandler
        s = Get_Setting(ZALVITRA, OPTIONS, "hist_cols", False, False)
        If s = "" Then Exit Sub
        words_count = splitup_line_simple(s, ";", 15, words, True, False, False, False, "", False, False, False)
        For i = 0 To xghist.Columns.Count - 1
            If xghist.Columns(words(i + 1)) Is Nothing Then
            Else
                xghist.Columns(words(i + 1)).VisibleIndex = i
            End If
        Next
Exit_Proc:
        Exit Sub

ErrorHandler:

    End Sub

    'Write line to history file
    Sub history_write_one(ByRef fname As String, ByRef outline As String)
        ' Empty lines are not written. history_error remembers the last file that failed, so
        ' repeated failures on the same file show the message once and a failure on another file
        ' shows it again.
        Dim errmsg As String
        On Error GoTo ErrorHandler
        If Len(outline) > 0 Then
            errmsg = save_file_history(fname, outline)
            If errmsg <> "" Then
                If history_error <> fname Then
                    history_error = fname
                    errmsg = "Error writing to history file " & fname & vbCrLf & errmsg
                    err_msg(errmsg)
                End If
            End If
        End If
        Exit Sub

ErrorHandler:
    End Sub

    'Pluralizes txt and prefixes the count, or "No" when num is 0
    Function format_word(ByRef txt As String, ByRef num As Integer, Optional ByRef lcaseno As Boolean = False) As String
        Dim tmp As String = txt
        ' Examples: ("index", 2) gives "2 indexes", ("query", 3) gives "3 queries", ("row", 1)
        ' gives "1 row", ("row", 0) gives "No rows", or "no rows" with lcaseno; any num other than
        ' 1, negatives included, takes the plural.
        If num <> 1 Then
            If Microsoft.VisualBasic.Right(txt, 1) = "x" Then
                tmp = tmp & "es"
            ElseIf Microsoft.VisualBasic.Right(txt, 1) = "y" Then
                tmp = Microsoft.VisualBasic.Left(tmp, Len(tmp) - 1) & "ies"
            Else
                tmp = tmp & "s"
            End If
        End If
        If num = 0 Then
            Return IIf(lcaseno, "no ", "No ") & tmp
        Else
            Return num & " " & tmp
        End If
    End Function

    ''' <summary>
    ''' A num of 0 gives "are", agreeing with the plural format_word uses for zero.
    ''' </summary>
    Function isare(ByVal num As Integer) As String
        'Adds is or are strings to word to indicate singular/plural status
        If num = 1 Then
            Return "is"
        Else
            Return "are"
        End If
    End Function

End Module
