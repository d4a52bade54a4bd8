Partial Module ModComp

    ''' <summary>
    ''' Compares the data of two tables or queries as datacomp_options describes them (dbs1/dbs2,
    ''' tab1/tab2 or query1/query2, pk1/pk2, cols1/cols2, filter1/filter2). Rows are matched on the
    ''' key columns (the given ones, else the table's primary key). Each pair goes through
    ''' compare_row; the results are counted in datacomp_options, written to the grids (xg0 with the
    ''' status in cell 0, xg1), to the report file, to the diff file and to the resync scripts. With
    ''' twopass the differing rows are read again by compare_data_two_pass. compare_rc is 0 when
    ''' the compare ran to its end (with or without differences), 1 when it was aborted, 4 when no
    ''' key was found, 12 when the tables could not be set up and 16 after an error. Returns the
    ''' summary or the error text.
    ''' </summary>
    Function compare_data(ByVal bat_mode As Boolean, ByRef compare_rc As Short, ByVal stat As ToolStripStatusLabel,
                          ByVal ca As Button, ByVal xg0 As Xceed.Grid.GridControl, ByVal xg1 As Xceed.Grid.GridControl,
                          ByVal abortbutton As ToolStripButton) As String
        Const fm As String = "compare_data"
        Dim co As datacomp_options_type = datacomp_options
        ' Each of these pairs holds side 0 (table 1) and side 1 (table 2), and the same index
        ' selects the database, column slot, statement, name, statement delimiter and open query
        ' throughout.
        Dim db(1) As AQTDatabase
        Dim slotno(1) As Short
        Dim sql(1) As String
        Dim tabname(1) As String
        Dim delim(1) As String
        Dim q(1) As aqtdbinterface.aqtquery
        Dim frpt As System.IO.StreamWriter = Nothing
        Dim fdiff As System.IO.StreamWriter = Nothing
        ' Four script writers, handed to compare_gen_sql_changes for each differing row and closed
        ' before the second pass and again in Finally.
        Dim fw(3) As System.IO.StreamWriter
        Dim outstatus As String = ""
        Dim summary As String = ""
        Dim aborted As Boolean = False
        Dim i, k As Integer
        ' Timer counts seconds since midnight; the difference taken at the end gives the elapsed
        ' time shown in the summary.
        Dim starttime As Double = DateAndTime.Timer

        compare_rc = 0
        ' Counters start from zero on each run, since the summary and the second-pass arithmetic
        ' read them directly.
        co.reset_counts()
        ' The shared abort flag is cleared before the buttons are enabled, so an abort from an
        ' earlier run cannot stop this one; the read loops poll it every 100 rows.
        abort = False
        If ca IsNot Nothing Then ca.Enabled = True
        If abortbutton IsNot Nothing Then abortbutton.Enabled = True
        Try
            If dbug Then mod_trace(fm, co.To_String(True))
            '--- databases
            For i = 0 To 1
                Dim n As String = co.dbname(i)
                ' Table 2 falls back to the first database name: with dbs1=PROD and no dbs2, both
                ' tables are read from PROD.
                If n = "" And i = 1 Then n = co.dbname(0)
                If n = "" Then
                    compare_rc = 12
                    Return finish_compare(co, compare_rc, "No database given for table " & (i + 1).ToString & " (dbs" & (i + 1).ToString & ")", ca, abortbutton)
                End If
                db(i) = get_db(n)
                If db(i) Is Nothing Then
                    compare_rc = 12
                    Return finish_compare(co, compare_rc, "Database " & n & " is not connected", ca, abortbutton)
                End If
                ' The statement delimiter of each side defaults to a semicolon; it is passed on to
                ' the script generator.
                delim(i) = opt.semidelim(db(i))
                If delim(i) = "" Then delim(i) = ";"
            Next

            '--- the two tables or queries and their columns
            For i = 0 To 1
                Dim c As String = "", t As String = "", d As String = "", srv As String = ""
                If co.comp_table(i) Then
                    tabname(i) = co.table(i)
                    ' An empty tab2 reuses tab1, so comparing the same table in two databases
                    ' needs only one table name.
                    If tabname(i) = "" And i = 1 Then tabname(i) = co.table(0)
                    If tabname(i) = "" Then
                        compare_rc = 12
                        Return finish_compare(co, compare_rc, "No table given for table " & (i + 1).ToString, ca, abortbutton)
                    End If
                    ' The name is split into its parts and rebuilt in full form, so get_colinfo
                    ' receives a qualified name for this database.
                    split_tabname(db(i), tabname(i), c, t, False, d, srv)
                    Dim full As String = get_tabname(db(i), c, t, True, d, False, False, srv)
                    slotno(i) = get_colinfo(db(i), full, c, t, d, "", "", stat, ca, True, False, False, fm, abortbutton, True, "T", True, srv)
                Else
                    If co.query(i) = "" Then
                        compare_rc = 12
                        Return finish_compare(co, compare_rc, "No query given for table " & (i + 1).ToString, ca, abortbutton)
                    End If
                    ' The query text is wrapped in parentheses so it can stand in the from clause
                    ' as a derived table; the alias aqtcq is added when the statement is built.
                    tabname(i) = "(" & co.query(i) & ")"
                    slotno(i) = get_colinfo(db(i), tabname(i), "", "", d, "", "", stat, ca, True, False, False, fm, abortbutton, True, "T", True)
                End If
                ' A slot of 0 and an empty column list both mean the table or query could not be
                ' described, which ends the run with rc 12 before any file is opened.
                If slotno(i) = 0 OrElse tabinfo(slotno(i)).cols.Count = 0 Then
                    compare_rc = 12
                    Return finish_compare(co, compare_rc, "Cannot get the columns of " & tabname(i) & IIf(colinfo_err <> "", ": " & colinfo_err, ""), ca, abortbutton)
                End If
            Next
            ' get_colinfo keeps several tables; make sure the first is still in its slot
            If tabinfo(slotno(0)).cols.Count = 0 Then
                compare_rc = 12
                Return finish_compare(co, compare_rc, "Cannot get the columns of " & tabname(0), ca, abortbutton)
            End If
            Dim ncols1 As Integer = tabinfo(slotno(0)).cols.Count
            Dim ncols2 As Integer = tabinfo(slotno(1)).cols.Count

            '--- compared columns: cols1/cols2, else every column of table 1 found by name in table 2
            Dim names1 As New List(Of String), names2 As New List(Of String)
            ' Explicit column lists are split at commas and unquoted; table 2's list pairs with
            ' table 1's by position, not by name.
            If co.cols(0) <> "" Then
                For Each s As String In splitup_line_coll(co.cols(0), ",", True, True)
                    names1.Add(unquote_name(s))
                Next
            Else
                For Each col As column_type In tabinfo(slotno(0)).cols
                    If Not col.HiddenCol Then names1.Add(col.Name)
                Next
            End If
            If co.cols(1) <> "" Then
                For Each s As String In splitup_line_coll(co.cols(1), ",", True, True)
                    names2.Add(unquote_name(s))
                Next
            Else
                ' Without cols2, table 2 uses the same names, so each column is looked up in table
                ' 2 by its table-1 name.
                names2.AddRange(names1)
            End If
            ' Upper bound for the 1-based column arrays: it covers the widest table and the
            ' longest name list, plus one so that index 0 can stay unused.
            Dim maxcols As Integer = Math.Max(Math.Max(ncols1, ncols2), names1.Count) + 1
            Dim compcols(1, maxcols) As Short
            Dim diffcol(maxcols) As Boolean
            Dim numcols As Short = 0
            For i = 0 To names1.Count - 1
                If names1(i).StartsWith("*") Then Continue For ' a leading "*" marks an unticked column, left out of the compare
                Dim k1 As Integer = find_colno(slotno(0), names1(i))
                Dim k2 As Integer = 0
                ' Index i selects the partner in names2 even when names1(i) is skipped, so the two
                ' lists stay aligned by position.
                If i < names2.Count Then k2 = find_colno(slotno(1), names2(i))
                If k1 = 0 Then
                    compare_rc = 12
                    Return finish_compare(co, compare_rc, "Column " & names1(i) & " not found in " & tabname(0), ca, abortbutton)
                End If
                ' Without cols2, a table-1 column absent from table 2 does not stop the run; it is
                ' kept with 0 as its table-2 column number.
                If k2 = 0 And co.cols(1) <> "" Then
                    compare_rc = 12
                    Return finish_compare(co, compare_rc, "Column " & names2(i) & " not found in " & tabname(1), ca, abortbutton)
                End If
                ' compcols(0,n) and compcols(1,n) hold the column numbers of the n-th compared
                ' pair; e.g. cols1=A,C against cols2=X,Z in tables (A,B,C) and (X,Y,Z) give the
                ' pairs (1,1) and (3,3).
                numcols += 1
                compcols(0, numcols) = k1
                compcols(1, numcols) = k2
            Next
            ' This is reached when every name carries the leading star, or when a list holds no
            ' names at all.
            If numcols = 0 Then
                compare_rc = 12
                Return finish_compare(co, compare_rc, "No columns to compare", ca, abortbutton)
            End If

            '--- key columns
            Dim pk1 As List(Of String) = compare_get_keys(db(0), slotno(0), co.pklist(0), co.comp_table(0), tabname(0), stat, ca)
            Dim pk2 As List(Of String)
            ' pk2 is taken as given if present; otherwise from pk1 translated through the column
            ' pairs; only when no key was found for table 1 is table 2's own key fetched.
            If co.pklist(1) <> "" Then
                pk2 = compare_get_keys(db(1), slotno(1), co.pklist(1), co.comp_table(1), tabname(1), stat, ca)
            ElseIf pk1.Count > 0 Then
                ' the key of table 2 is the columns paired with table 1's key
                pk2 = New List(Of String)
                ' Each table-1 key column takes the name of its compared partner in table 2; e.g.
                ' pk1=ID with ID paired to CUST_ID gives pk2=CUST_ID. An unpaired key column keeps
                ' its own name.
                For Each p As String In pk1
                    Dim n As String = p
                    Dim k1 As Integer = find_colno(slotno(0), p)
                    For i = 1 To numcols
                        If compcols(0, i) = k1 And compcols(1, i) > 0 Then n = CType(tabinfo(slotno(1)).cols(compcols(1, i)), column_type).Name
                    Next
                    pk2.Add(n)
                Next
            Else
                pk2 = compare_get_keys(db(1), slotno(1), "", co.comp_table(1), tabname(1), stat, ca)
            End If
            ' Both sides need the same number of key columns, since compare_key joins them
            ' position by position; a mismatch is reported like a missing key, with rc 4.
            If pk1.Count = 0 Or pk1.Count <> pk2.Count Then
                compare_rc = 4
                co.comp_rc = 4
                Return finish_compare(co, compare_rc, "No primary key for " & tabname(0) & ". Give the key columns (pk1=(...)) to compare the data", ca, abortbutton)
            End If
            Dim num_pkcols As Short = CShort(pk1.Count)
            ' pkcols(side,k) holds the column number of the k-th key column on each side; index 0
            ' is unused.
            Dim pkcols(1, num_pkcols) As Short
            For k = 1 To num_pkcols
                pkcols(0, k) = find_colno(slotno(0), pk1(k - 1))
                pkcols(1, k) = find_colno(slotno(1), pk2(k - 1))
                If pkcols(0, k) = 0 Or pkcols(1, k) = 0 Then
                    compare_rc = 4
                    co.comp_rc = 4
                    Return finish_compare(co, compare_rc, "Key column " & pk1(k - 1) & " not found", ca, abortbutton)
                End If
            Next

            '--- statements: every column of the table (so the data index is the column number)
            For i = 0 To 1
                Dim collist As String = ""
                For Each col As column_type In tabinfo(slotno(i)).cols
                    collist = concat(collist, format_col_name(db(i), col.Name, False, False), ", ")
                Next
                ' Rows are ordered by the key on both sides unless an order-by mask is given,
                ' which replaces the key order entirely; matching itself goes through the key
                ' dictionary, so the order only decides the order of the output.
                Dim orderby As String = ""
                For k = 1 To num_pkcols
                    orderby = concat(orderby, format_col_name(db(i), CType(tabinfo(slotno(i)).cols(pkcols(i, k)), column_type).Name, False, False), ", ")
                Next
                If co.orderby_mask(i) <> "" Then orderby = co.orderby_mask(i)
                ' Filters apply only to tables; a query side is read unchanged under the alias
                ' aqtcq.
                If co.comp_table(i) Then
                    sql(i) = "select " & collist & " from " & tabname(i)
                    If co.whereclause(i) <> "" Then sql(i) &= " where " & co.whereclause(i)
                Else
                    sql(i) = "select " & collist & " from " & tabname(i) & " aqtcq"
                End If
                sql(i) &= " order by " & orderby
            Next

            '--- files
            Dim tn1 As String = IIf(co.comp_table(0), co.table(0), "query")
            If co.do_report Then
                co.actual_reportfile = load_data_replace_tname(db(0), co.report_filename, tn1)
                Create_Dir_If_Doesnt_Exist(file_dir(co.actual_reportfile), True)
                ' file_open returns an error text, empty on success; a failure here ends the run
                ' with rc 16.
                outstatus = file_open(frpt, co.actual_reportfile, co.appendmode, opt.do_unicode.value)
                If outstatus <> "" Then compare_rc = 16 : Return finish_compare(co, compare_rc, outstatus, ca, abortbutton)
                file_write(frpt, "Data compare started " & Now.ToString)
                file_write(frpt, "Table 1: " & tabname(0) & " in " & IIf(db(0).name <> "", db(0).name, db(0).basename) & IIf(co.whereclause(0) <> "" And co.comp_table(0), " where " & co.whereclause(0), ""))
                file_write(frpt, "Table 2: " & tabname(1) & " in " & IIf(db(1).name <> "", db(1).name, db(1).basename) & IIf(co.whereclause(1) <> "" And co.comp_table(1), " where " & co.whereclause(1), ""))
                file_write(frpt, "Key: " & String.Join(",", pk1.ToArray) & " / " & String.Join(",", pk2.ToArray))
                file_write(frpt, New String("-"c, 60))
            End If
            If co.gen_sql_flag <> 0 Then
                For i = 0 To 3
                    co.actual_gen_filename(i) = load_data_replace_tname(db(0), co.gen_filename(i), tn1)
                    If co.actual_gen_filename(i) <> "" Then Create_Dir_If_Doesnt_Exist(file_dir(co.actual_gen_filename(i)), True)
                    ' a fresh compare starts fresh script files
                    If Not co.appendmode And co.actual_gen_filename(i) <> "" Then
                        ' Deletion errors are ignored, and the old file then stays in place.
                        Try
                            If System.IO.File.Exists(co.actual_gen_filename(i)) Then System.IO.File.Delete(co.actual_gen_filename(i))
                        Catch
                        End Try
                    End If
                Next
            End If
            ' The diff file is also needed for twopass, because the second pass reads the
            ' differing rows back from it.
            If co.gen_diff Or co.twopass Then
                co.actual_diff_file = load_data_replace_tname(db(0), co.diff_file, tn1)
                Create_Dir_If_Doesnt_Exist(file_dir(co.actual_diff_file), True)
                ' The diff file is always overwritten, even in append mode.
                outstatus = file_open(fdiff, co.actual_diff_file, False, opt.do_unicode.value)
                If outstatus <> "" Then compare_rc = 16 : Return finish_compare(co, compare_rc, outstatus, ca, abortbutton)
            End If

            '--- grids: xg0 = status + table 1 columns, xg1 = table 2 columns
            If xg0 IsNot Nothing Then
                xg0.Columns.Clear()
                xg0.DataRows.Clear()
                ' xg0 has a leading image column for the row status, so its data columns sit one
                ' position further right than xg1's.
                xg0.Columns.Add(New Xceed.Grid.Column("status", GetType(System.Drawing.Image)))
                xg0.Columns(0).Title = ""
                For Each col As column_type In tabinfo(slotno(0)).cols
                    ' unique_colname keeps field names distinct; e.g. a table column called status
                    ' becomes status_2 next to the status image column.
                    xg0.Columns.Add(New Xceed.Grid.Column(unique_colname(xg0, col.Name), GetType(String)))
                    xg0.Columns(xg0.Columns.Count - 1).Title = col.Name
                Next
            End If
            If xg1 IsNot Nothing Then
                xg1.Columns.Clear()
                xg1.DataRows.Clear()
                For Each col As column_type In tabinfo(slotno(1)).cols
                    xg1.Columns.Add(New Xceed.Grid.Column(unique_colname(xg1, col.Name), GetType(String)))
                    xg1.Columns(xg1.Columns.Count - 1).Title = col.Name
                Next
            End If

            '--- read table 2 into memory, keyed
            Dim rows2 As New Dictionary(Of String, String())
            Dim order2 As New List(Of String)
            Dim re As Boolean, sqloge As String = "", nres1 As Integer = 0, nres2 As Integer = 0
            If stat IsNot Nothing Then stat.Text = "Reading " & tabname(1)
            do_sql_new(db(1), sql(1), fm, co.maxrows, 10000, Nothing, "P", re, sqloge, nres2, False,
                    stat, ca, q(1), True, False, False, True, True,
                    Nothing, Nothing, True, True, 2, False, 1, False, False, True, False, True,
                    co.compare_blobs, False, False, Nothing, False, False, Nothing, Nothing,
                    Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
            If Not re Or q(1) Is Nothing Then
                outstatus = "Error reading table 2: " & sqloge
                GoTo outx
            End If
            Dim rc As Integer
            Do
                ' A new array is made for each row, since the dictionary keeps a reference to it;
                ' it is sized so that index n holds column n.
                Dim data2(ncols2 + 1) As String
                rc = q(1).FetchOne(data2, 10000, Nothing, True, False, co.compare_blobs, False, False, opt.right_trim.value, "", "", "", False, False)
                ' FetchOne returns 100 at the end of the data and any other nonzero code on error.
                If rc = 100 Then Exit Do
                If rc <> 0 Then outstatus = "Error reading table 2: " & errmsg : GoTo outx
                co.rows_read2 += 1
                Dim key As String = compare_key(data2, slotno(1), pkcols, 1, num_pkcols)
                ' With a duplicate key only the first row is kept; later ones are still counted in
                ' rows_read2 but are never compared.
                If Not rows2.ContainsKey(key) Then
                    rows2.Add(key, data2)
                    order2.Add(key)
                End If
                If co.maxrows > 0 AndAlso co.rows_read2 >= co.maxrows Then Exit Do
                If co.rows_read2 Mod 100 = 0 Then
                    DoEvents()
                    If abort Then aborted = True : GoTo outx
                End If
            Loop
            q(1).CloseQuery("CompData2", True)
            q(1) = Nothing

            '--- stream table 1 and compare
            If stat IsNot Nothing Then stat.Text = "Reading " & tabname(0)
            do_sql_new(db(0), sql(0), fm, co.maxrows, 10000, Nothing, "P", re, sqloge, nres1, False,
                    stat, ca, q(0), True, False, False, True, True,
                    Nothing, Nothing, True, True, 1, False, 1, False, False, True, False, True,
                    co.compare_blobs, False, False, Nothing, False, False, Nothing, Nothing,
                    Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
            If Not re Or q(0) Is Nothing Then
                outstatus = "Error reading table 1: " & sqloge
                GoTo outx
            End If
            ' Binary compares values case-sensitively and Text ignores case; the choice is passed
            ' down to compare_row.
            Dim compare_type As Short = IIf(co.matchcase, CompareMethod.Binary, CompareMethod.Text)
            Dim insert_col_list(1) As String
            insert_col_list(0) = "" : insert_col_list(1) = ""
            ' An all-Nothing row, passed as data2 when a table-1 row has no match.
            Dim empty2(ncols2 + 1) As String
            Dim numdiff As Integer = 0
            Do
                Dim data1(ncols1 + 1) As String
                rc = q(0).FetchOne(data1, 10000, Nothing, True, False, co.compare_blobs, False, False, opt.right_trim.value, "", "", "", False, False)
                If rc = 100 Then Exit Do
                If rc <> 0 Then outstatus = "Error reading table 1: " & errmsg : GoTo outx
                co.rows_read1 += 1
                Dim key As String = compare_key(data1, slotno(0), pkcols, 0, num_pkcols)
                Dim data2 As String() = Nothing
                ' Removing the match leaves only the rows found in table 2 alone in rows2; a
                ' second table-1 row with the same key then finds nothing and is counted as only
                ' in table 1.
                If rows2.TryGetValue(key, data2) Then rows2.Remove(key)
                ' out1 is always True here; out2 tells compare_one_pair whether a partner row
                ' exists.
                outstatus = compare_one_pair(co, True, data2 IsNot Nothing, data1, IIf(data2 Is Nothing, empty2, data2), key, numcols, compcols, slotno,
                                             compare_type, diffcol, num_pkcols, pkcols, db, delim, fw, insert_col_list, frpt, fdiff, xg0, xg1,
                                             ncols1, ncols2, nres1, nres2, numdiff)
                If outstatus <> "" Then GoTo outx
                If co.maxrows > 0 AndAlso co.rows_read1 >= co.maxrows Then Exit Do
                ' numdiff counts every kind of difference, including rows found on one side only.
                If co.maxdiffs > 0 AndAlso numdiff >= co.maxdiffs Then Exit Do
                If co.rows_read1 Mod 100 = 0 Then
                    If stat IsNot Nothing Then stat.Text = "Compared " & co.rows_read1 & " rows. Differences=" & numdiff
                    DoEvents()
                    If abort Then aborted = True : GoTo outx
                End If
            Loop
            q(0).CloseQuery("CompData1", True)
            q(0) = Nothing

            '--- rows only in table 2
            Dim empty1(ncols1 + 1) As String
            ' Rows still in rows2 had no partner in table 1; they go out in their read order with
            ' an empty table-1 row and out1 False.
            For Each key As String In order2
                If Not rows2.ContainsKey(key) Then Continue For
                ' The same maxdiffs limit spans both phases, so a limit already reached in the
                ' main loop writes none of these rows.
                If co.maxdiffs > 0 AndAlso numdiff >= co.maxdiffs Then Exit For
                outstatus = compare_one_pair(co, False, True, empty1, rows2(key), key, numcols, compcols, slotno,
                                             compare_type, diffcol, num_pkcols, pkcols, db, delim, fw, insert_col_list, frpt, fdiff, xg0, xg1,
                                             ncols1, ncols2, nres1, nres2, numdiff)
                If outstatus <> "" Then GoTo outx
            Next

            '--- second pass
            If co.twopass And numdiff > 0 And fdiff IsNot Nothing Then
                file_close(fdiff)
                fdiff = Nothing
                ' The optional delay waits twopass_delay seconds before the rows are read again,
                ' sleeping 100 ms at a time and checking abort.
                If co.twopass_delay > 0 Then
                    Dim until As Double = DateAndTime.Timer + co.twopass_delay
                    Do While DateAndTime.Timer < until
                        DoEvents()
                        System.Threading.Thread.Sleep(100)
                        If abort Then aborted = True : GoTo outx
                    Loop
                End If
                Dim sqlp(1) As String
                For i = 0 To 1
                    Dim w As String = ""
                    For k = 1 To num_pkcols
                        w = concat(w, format_col_name(db(i), CType(tabinfo(slotno(i)).cols(pkcols(i, k)), column_type).Name, False, False) & "=?", " and ")
                    Next
                    ' Each statement loses its order by and gets a parameterized key filter; e.g.
                    ' select A, B from T where X=1 order by A becomes select A, B from T where X=1
                    ' and A=?, while a query side becomes select ... from (q) aqtcq where A=?.
                    sqlp(i) = Left(sql(i), InStrRev(sql(i), " order by ") - 1)
                    ' The comp_table test keeps a where inside a wrapped query text from being
                    ' taken as the outer statement's filter.
                    If InStr(sqlp(i), " where ", CompareMethod.Text) > 0 And co.comp_table(i) Then
                        sqlp(i) = sqlp(i) & " and " & w
                    Else
                        sqlp(i) = sqlp(i) & " where " & w
                    End If
                Next
                Dim diff_in As String = co.actual_diff_file
                ' The second pass writes its own diff file, named by file_addtoname from the first
                ' one with "2".
                Dim diff_out As String = file_addtoname(co.actual_diff_file, "2")
                ' the first pass's script statements are replaced by the second pass's
                For i = 0 To 3
                    ' Writers are closed before their files are deleted, since an open writer
                    ' holds its file.
                    file_close(fw(i))
                    fw(i) = Nothing
                    If co.gen_sql_flag <> 0 AndAlso co.actual_gen_filename(i) <> "" AndAlso System.IO.File.Exists(co.actual_gen_filename(i)) Then System.IO.File.Delete(co.actual_gen_filename(i))
                Next
                Dim nd As Integer = numdiff
                ' ds refers to the same array as diffcol, not a copy, so the second pass works on
                ' the flags the first pass left.
                Dim ds() As Boolean = diffcol
                outstatus = compare_data_two_pass(diff_in, diff_out, co.do_report, frpt, xg0, xg1, db, sqlp, numcols, num_pkcols, pkcols,
                                                  CShort(ncols1), CShort(ncols2), compare_type, ds, delim, compcols, slotno, stat, ca, nd)
                If outstatus <> "" Then GoTo outx
                ' the second pass's count replaces the first pass's differences
                co.rows_different = nd
                co.rows_in_tab1_not_in_tab2 = 0
                co.rows_in_tab2_not_in_tab1 = 0
                ' Every table-1 row not found different again counts as the same; e.g. 1000 rows
                ' read and nd=3 give 997.
                co.rows_compared_ok = co.rows_read1 - nd
                numdiff = nd
            End If

' Reached at the normal end and by GoTo after read errors, write errors and aborts; queries still
' open from an interrupted loop are closed here, ignoring close errors.
outx:
            For i = 0 To 1
                If q(i) IsNot Nothing Then
                    Try
                        q(i).CloseQuery("CompData" & i, True)
                    Catch
                    End Try
                    q(i) = Nothing
                End If
            Next
            Dim elapsed As Double = DateAndTime.Timer - starttime
            ' Timer restarts at midnight, so a run across midnight can give zero or less; the
            ' floor keeps the reported time positive.
            If elapsed <= 0 Then elapsed = 0.1
            ' An abort takes precedence over an error text; only a run with neither gets the
            ' counted summary and keeps rc 0.
            If aborted Then
                compare_rc = 1
                summary = "Compare aborted after " & co.rows_read1 & " rows"
            ElseIf outstatus <> "" Then
                compare_rc = 16
                summary = outstatus
            Else
                summary = "Compare complete. Rows read: " & co.rows_read1 & " (table 1), " & co.rows_read2 & " (table 2). " &
                          "Rows the same=" & co.rows_compared_ok & ", different=" & co.rows_different &
                          ", only in table 1=" & co.rows_in_tab1_not_in_tab2 & ", only in table 2=" & co.rows_in_tab2_not_in_tab1 &
                          ". Elapsed=" & format_elapsed(elapsed) & " secs"
                ' Only the first script file's name is reported, together with the total statement
                ' count.
                If co.gen_sql_flag <> 0 And co.num_script_statements > 0 Then summary &= ". " & format_word("statement", co.num_script_statements) & " written to " & co.actual_gen_filename(0)
            End If
            If frpt IsNot Nothing Then
                file_write(frpt, New String("-"c, 60))
                file_write(frpt, summary)
            End If
        Catch ex As Exception
            ' Any unexpected exception ends the run with rc 16 and its message as the summary.
            compare_rc = 16
            summary = "Processing error at compare_data: " & ex.Message
            err_msg_simple(fm, ex.Message, "")
        Finally
            ' Finally also runs for the early Returns inside Try, so the report, diff and script
            ' files are closed on every path.
            file_close(frpt)
            file_close(fdiff)
            For i = 0 To 3
                file_close(fw(i))
            Next
        End Try
        Return finish_compare(co, compare_rc, summary, ca, abortbutton)
    End Function

    ''' <summary>
    ''' Records the rc in the options object and disables the compare and abort buttons; every exit
    ''' of compare_data passes through here, for early failures and for finished runs alike.
    ''' </summary>
    Private Function finish_compare(ByVal co As datacomp_options_type, ByVal rc As Short, ByVal msg As String, ByVal ca As Button, ByVal abortbutton As ToolStripButton) As String
        co.comp_rc = rc
        If ca IsNot Nothing Then ca.Enabled = False
        If abortbutton IsNot Nothing Then abortbutton.Enabled = False
        If dbug Then mod_trace("compare_data", msg, "rc=" & rc)
        Return msg
    End Function

    ''' <summary>
    ''' Compares one pair of rows (either may be missing), counts the result and writes it to the
    ''' grids, report, diff file and scripts. Returns "" or an error text.
    ''' </summary>
    Private Function compare_one_pair(ByVal co As datacomp_options_type, ByVal out1 As Boolean, ByVal out2 As Boolean,
                                      ByVal data1() As String, ByVal data2() As String, ByVal key As String,
                                      ByVal numcols As Short, ByVal compcols(,) As Short, ByVal slotno() As Short,
                                      ByVal compare_type As Short, ByVal diffcol() As Boolean, ByVal num_pkcols As Short, ByVal pkcols(,) As Short,
                                      ByVal db() As AQTDatabase, ByVal delim() As String, ByVal fw() As System.IO.StreamWriter, ByVal insert_col_list() As String,
                                      ByVal frpt As System.IO.StreamWriter, ByVal fdiff As System.IO.StreamWriter, ByVal xg0 As Xceed.Grid.GridControl, ByVal xg1 As Xceed.Grid.GridControl,
                                      ByVal ncols1 As Integer, ByVal ncols2 As Integer, ByVal nres1 As Integer, ByVal nres2 As Integer,
                                      ByRef numdiff As Integer) As String
        Dim diff As String = "", diff2 As String = "", rowstatus As String = ""
        Dim gen_insert, gen_delete, gen_update As Boolean
        Dim res As String
        ' compare_row fills the difference texts, the row status and the gen flags telling which
        ' kind of script statement the row calls for; the rest of this method routes those
        ' results.
        compare_row(out1, out2, data1, data2, numcols, compcols, slotno, compare_type, diffcol, diff, diff2, rowstatus,
                    gen_insert, gen_delete, gen_update, co.ignore_diff_in_tstamp_scale)
        ' The four status values map to the four counters; any other status is counted nowhere but
        ' still counts as a difference below.
        Select Case rowstatus
            Case "ok" : co.rows_compared_ok += 1
            Case "tab1" : co.rows_in_tab1_not_in_tab2 += 1
            Case "tab2" : co.rows_in_tab2_not_in_tab1 += 1
            Case "notok" : co.rows_different += 1
        End Select
        If rowstatus <> "ok" Then numdiff += 1

        Dim gridrow1 As Integer = -1, gridrow2 As Integer = -1
        ' With showdiff, matching rows are left out of the grids; both grids must be present for
        ' any row to be added, so their row numbers stay in step.
        If xg0 IsNot Nothing And xg1 IsNot Nothing And Not (rowstatus = "ok" And co.showdiff) Then
            Dim r0 As Xceed.Grid.DataRow = xg0.DataRows.AddNew()
            ' Each new grid row is committed empty at once, then found by its index as the last
            ' row and filled by compare_row_write_grid.
            r0.EndEdit()
            Dim r1 As Xceed.Grid.DataRow = xg1.DataRows.AddNew()
            r1.EndEdit()
            gridrow1 = xg0.DataRows.Count - 1
            gridrow2 = xg1.DataRows.Count - 1
            compare_row_write_grid(xg0, xg1, out1, out2, data1, data2, CShort(ncols1), CShort(ncols2), compcols, diffcol, gridrow1, gridrow2, rowstatus, False)
        End If

        ' Only differing rows reach the report and the diff file.
        If rowstatus <> "ok" Then
            If frpt IsNot Nothing Then
                res = compare_row_report(frpt, diff, key, diff2)
                If res <> "" Then Return res
                co.report_rows_written += 1
            End If
            If fdiff IsNot Nothing Then
                ' Without grids the row numbers stay at -1, and 0 is written instead.
                res = compare_row_diff(fdiff, Math.Max(gridrow1, 0), Math.Max(gridrow2, 0), key, diff)
                If res <> "" Then Return res
            End If
        End If

        If co.gen_sql_flag <> 0 And (gen_insert Or gen_delete Or gen_update) Then
            Dim gen_ok As Boolean = False
            ' The checks run in this order, so when several flags are set the update option
            ' decides over the insert option, and insert over delete.
            If gen_delete Then gen_ok = co.gen_deletes
            If gen_insert Then gen_ok = co.gen_inserts
            If gen_update Then gen_ok = co.gen_updates
            If gen_ok Then
                Dim as_del_ins As Boolean = False
                ' An update written as delete plus insert is split into two calls: the first
                ' writes the delete, the second the insert, and the insert is skipped if the
                ' delete returned an error.
                If co.gen_updates_as_delete_insert And gen_update Then
                    gen_update = False
                    gen_delete = True
                    as_del_ins = True
                End If
                Dim thisrow As Xceed.Grid.DataRow = Nothing
                ' thisrow is the xg0 row of this pair, or Nothing when no grid row was added.
                If xg0 IsNot Nothing AndAlso gridrow1 >= 0 Then thisrow = xg0.DataRows(gridrow1)
                res = compare_gen_sql_changes(fw, gen_delete, gen_update, gen_insert, insert_col_list, data1, data2, num_pkcols, pkcols, db, slotno,
                                              numcols, compcols, CShort(ncols1), CShort(ncols2), diffcol, delim, thisrow)
                If res = "" And as_del_ins Then
                    res = compare_gen_sql_changes(fw, False, False, True, insert_col_list, data1, data2, num_pkcols, pkcols, db, slotno,
                                                  numcols, compcols, CShort(ncols1), CShort(ncols2), diffcol, delim, thisrow)
                End If
                If res <> "" Then Return res
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The row's key: its key column values joined by ChrW(1). Numbers are written in one form, so
    ''' 1.50 and 1.5 give the same key; character values lose trailing blanks.
    ''' </summary>
    Private Function compare_key(ByVal data() As String, ByVal slot As Short, ByVal pkcols(,) As Short, ByVal side As Integer, ByVal num_pkcols As Short) As String
        Dim parts(num_pkcols - 1) As String
        For k As Integer = 1 To num_pkcols
            Dim v As String = data(pkcols(side, k))
            ' A null value becomes ChrW(2), so it never matches an empty string.
            If v Is Nothing Then
                v = ChrW(2)
            Else
                Dim d As Decimal
                ' Text that parses as a number is normalized; e.g. 007 and 7.00 both give 7, and
                ' 1E3 gives 1000. Other text keeps its leading blanks, so ' A' and 'A' differ.
                If Decimal.TryParse(v.Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                    v = d.ToString("0.############################", Globalization.CultureInfo.InvariantCulture)
                Else
                    v = v.TrimEnd(" "c)
                End If
            End If
            parts(k - 1) = v
        Next
        ' The parts are joined with ChrW(1); e.g. ID=10.0 and NAME='AB  ' give 10, ChrW(1), AB.
        Return String.Join(ChrW(1), parts)
    End Function

    ''' <summary>
    ''' The 1-based number of the column name in the table's column list, or 0.
    ''' </summary>
    Private Function find_colno(ByVal slot As Short, ByVal name As String) As Integer
        ' The name is unquoted and compared case-insensitively; if two columns share a name, the
        ' first one wins.
        Dim n As String = unquote_name(name)
        Dim i As Integer = 0
        For Each col As column_type In tabinfo(slot).cols
            i += 1
            If String.Compare(col.Name, n, True) = 0 Then Return i
        Next
        Return 0
    End Function

    Private Function unquote_name(ByVal s As String) As String
        ' s & "" turns Nothing into an empty string; one pair of double quotes, square brackets or
        ' backticks is removed, e.g. [Order Date] gives Order Date, while a mixed pair such as [A"
        ' stays as it is.
        s = Trim(s & "")
        If s.Length >= 2 AndAlso ((s.StartsWith("""") And s.EndsWith("""")) Or (s.StartsWith("[") And s.EndsWith("]")) Or (s.StartsWith("`") And s.EndsWith("`"))) Then
            s = s.Substring(1, s.Length - 2)
        End If
        Return s
    End Function

    Private Function unique_colname(ByVal xg As Xceed.Grid.GridControl, ByVal name As String) As String
        Dim n As String = name
        Dim k As Integer = 1
        ' Field names are compared case-insensitively; suffixes start at _2 and count up until one
        ' is free, e.g. Name, Name_2, Name_3.
        Do While True
            Dim found As Boolean = False
            For Each c As Xceed.Grid.Column In xg.Columns
                If String.Compare(c.FieldName, n, True) = 0 Then found = True : Exit For
            Next
            If Not found Then Return n
            k += 1
            n = name & "_" & k.ToString
        Loop
        Return n
    End Function

    ''' <summary>
    ''' The key columns of one side: the given list, else the table's primary key (user-defined
    ''' or from the database).
    ''' </summary>
    Private Function compare_get_keys(ByVal db As AQTDatabase, ByVal slot As Short, ByVal pklist As String, ByVal is_table As Boolean,
                                      ByVal tabname As String, ByVal stat As ToolStripStatusLabel, ByVal ca As Button) As List(Of String)
        Dim r As New List(Of String)
        ' An explicit list wins, and empty entries between commas are dropped.
        If pklist <> "" Then
            For Each s As String In splitup_line_coll(pklist, ",", True, True)
                If s <> "" Then r.Add(unquote_name(s))
            Next
            Return r
        End If
        ' A query has no catalog key, so without a list it yields an empty list and compare_data
        ' stops with rc 4.
        If Not is_table Then Return r
        ' get_primary_key fills row 3 of indnum and indname, which are read back here.
        get_primary_key(db, 3, "", "", "", stat, ca, False, tabname, Nothing)
        For k As Integer = 1 To indnum(3)
            r.Add(indname(3, k))
        Next
        Return r
    End Function

End Module
