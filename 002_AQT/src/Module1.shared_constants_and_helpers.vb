''' <summary>
''' Program-wide names that the other pieces use: the object type codes of the configuration,
''' the line-break stand-ins of the history file, and small shared routines (primary key lookup,
''' saving a join as a user-defined relationship, connection string passwords, tab and combo box
''' helpers).
''' </summary>
Partial Module Module1

    ' Object type codes that get_objtype_fromgrid gives for a row of the object list. AQT_SQL_Err
    ' marks a list whose type is read from the row; AQT_Query_Err is the answer when that fails.
    Public Const AQT_SQL_Err As String = "?"
    Public Const AQT_Query_Err As String = ""
    Public Const AQT_SQL_Table As String = "T"
    Public Const AQT_SQL_View As String = "V"
    Public Const AQT_SQL_Alias As String = "A"
    Public Const AQT_SQL_Sub As String = "F"
    Public Const AQT_SCRIPT_ID As String = "P"
    Public Const AQT_SCRIPT_SUB As String = "K"

    ' CR and LF are written as these into one line of the procedure history file.
    Public Const cntlA As String = ChrW(1)
    Public Const chr2 As String = ChrW(2)

    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const vbHelp As MsgBoxStyle = MsgBoxStyle.MsgBoxHelp

    ''' <summary>
    ''' Removes every tab page but the first, empties the first and returns it (Nothing when the
    ''' control has no page).
    ''' </summary>
    Public Function Clear_TabControl_Except_First(ByVal tc As TabControl) As TabPage
        If tc Is Nothing OrElse tc.TabPages.Count = 0 Then Return Nothing
        Do While tc.TabPages.Count > 1
            Dim tp As TabPage = tc.TabPages(tc.TabPages.Count - 1)
            tc.TabPages.Remove(tp)
            tp.Dispose()
        Loop
        Dim first As TabPage = tc.TabPages(0)
        Do While first.Controls.Count > 0
            Dim c As Control = first.Controls(0)
            first.Controls.Remove(c)
            c.Dispose()
        Loop
        tc.SelectedIndex = 0
        Return first
    End Function

    ''' <summary>
    ''' True when a routine gave back a collection.
    ''' </summary>
    Public Function CollectionGood(ByVal coll As Collection) As Boolean
        Return coll IsNot Nothing
    End Function

    ''' <summary>
    ''' Asks for a file name, starting in startdir.
    ''' </summary>
    Public Function cfname(ByVal startdir As String, Optional ByVal caption As Object = Nothing, Optional ByVal filterindex As Object = Nothing,
                           Optional ByVal filter As String = "All Files (*.*)|*.*") As String
        Dim f As String = ""
        Dim cap As String = IIf(caption Is Nothing, "", CStr(caption))
        Dim idx As Short = IIf(filterindex Is Nothing, 1, CShort(Val(CStr(filterindex))))
        If idx < 1 Then idx = 1
        Return get_open_file_name(f, filter, idx, cap, Nothing, startdir)
    End Function

    Public Sub err_msg_phil(ByVal place As String, ByVal desc As String, ByVal data As String)
        err_msg_simple(place, desc, data)
    End Sub

    ''' <summary>
    ''' The text of an object (a grid row's Tag), "" for Nothing.
    ''' </summary>
    Public Function obj_value(ByVal o As Object) As String
        If o Is Nothing OrElse IsDBNull(o) Then Return ""
        Return o.ToString
    End Function

    ''' <summary>
    ''' The database of the item chosen in a combo box filled by AQTDatabases.LoadComboBox.
    ''' </summary>
    Public Function GetComboItem(ByVal cmb As ComboBox) As AQTDatabase
        If cmb Is Nothing OrElse cmb.SelectedItem Is Nothing Then Return Nothing
        If TypeOf cmb.SelectedItem Is ListItemObj Then Return TryCast(CType(cmb.SelectedItem, ListItemObj).Data, AQTDatabase)
        If TypeOf cmb.SelectedItem Is AQTDatabase Then Return CType(cmb.SelectedItem, AQTDatabase)
        Return Databases.GetDBWithName(cmb.Text)
    End Function

    ''' <summary>
    ''' Shows the text box's text in the larger text window for editing; an empty box starts with
    ''' defaulttext.
    ''' </summary>
    Public Sub TextShowDetail(ByVal txt As TextBox, ByVal defaulttext As String)
        Try
            txtdetail = IIf(txt.Text = "", defaulttext, txt.Text)
            dbatxtdetail.ShowDialog()
            txt.Text = txtdetail
        Catch ex As Exception
            err_msg_simple("TextShowDetail", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' True for a parameter the database gives a value back in: output, input/output or return
    ''' value.
    ''' </summary>
    Public Function is_out_parm(ByVal db As AQTDatabase, ByVal p As aqtdbinterface.aqtparminfo) As Boolean
        If p Is Nothing Then Return False
        Return p.parmptype = SQL_PARAM_OUTPUT Or p.parmptype = SQL_PARAM_INPUT_OUTPUT Or p.parmptype = 5
    End Function

    ''' <summary>
    ''' Reads the primary key of a table into index slot j (indname(j, 1..indnum(j))): a key the
    ''' user stored for it (pk file) first, else the database's own. The table is creator.tname in
    ''' database dbname, or fulltabname when that is given. With checkcache the slot is kept when it
    ''' already holds the key of this table.
    ''' </summary>
    Public Sub get_primary_key(ByVal db As AQTDatabase, ByVal j As Short, Optional ByVal creator As String = "", Optional ByVal tname As String = "",
                               Optional ByVal dbname As String = "", Optional ByVal stat As ToolStripStatusLabel = Nothing,
                               Optional ByVal ca As Button = Nothing, Optional ByVal checkcache As Boolean = False,
                               Optional ByVal fulltabname As String = "", Optional ByVal abortbutton As ToolStripButton = Nothing)
        Try
            If db Is Nothing Then indnum(j) = 0 : Exit Sub
            If fulltabname <> "" Then
                Dim c As String = "", t As String = "", d As String = ""
                split_tabname(db, fulltabname, c, t, False, d, "")
                creator = c : tname = t : dbname = d
            End If
            If tname = "" And creator <> "" Then tname = creator : creator = ""
            If tname = "" Then indnum(j) = 0 : Exit Sub
            Dim full As String = get_tabname(db, creator, tname, True, dbname, True)
            If checkcache AndAlso index_tabname(j) = full AndAlso index_dbname(j) = db.name AndAlso indnum(j) > 0 Then Exit Sub
            If stat IsNot Nothing Then stat.Text = "Getting the primary key of " & full
            Dim cols As String = ""
            If db.pk_filename <> "" AndAlso fileexists(db.pk_filename, False) Then
                If pk_get(db, full, dbname, cols) OrElse pk_get(db, get_tabname(db, creator, tname, False, dbname, True), dbname, cols) Then
                    pk_splitcols(cols, j, db, full)
                    indunique(j) = True
                    If stat IsNot Nothing Then stat.Text = ""
                    Exit Sub
                End If
            End If
            getODBCprimaryindex(db, j, creator, tname, dbname, False)
            If stat IsNot Nothing Then stat.Text = ""
        Catch ex As Exception
            indnum(j) = 0
            err_msg_simple("get_primary_key", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a join of the query builder to the database's user-defined relationships, so it is
    ''' offered again for these tables.
    ''' </summary>
    Public Sub sql_save_join(ByVal db As AQTDatabase, ByVal j As QJoin)
        Try
            If db Is Nothing Or j Is Nothing Then Exit Sub
            If j.Table1 Is Nothing Or j.Table2 Is Nothing Or j.JoinCols.Count = 0 Then
                MsgBox("The join has no columns to save")
                Exit Sub
            End If
            If db.udr_filename = "" Then
                MsgBox("No file for user-defined relationships is set for this database")
                Exit Sub
            End If
            Dim u As New udr_type
            u.tabfrom = IIf(j.Table1.tabname_quoted <> "", j.Table1.tabname_quoted, j.Table1.TabName)
            u.tabto = IIf(j.Table2.tabname_quoted <> "", j.Table2.tabname_quoted, j.Table2.TabName)
            u.udralias = j.Table2.Correl & ""
            u.jtype = IIf(j.jointype = "" Or j.jointype = "0", "Inner", j.jointype)
            If Len(db.dbsysowner) > 0 Then u.database = db.logon_database
            u.Desc = Replace(j.desc & "", ";", ",")
            Dim fromcols As String = "", tocols As String = "", fromfunc As String = "", tofunc As String = "", ops As String = ""
            Dim n As Short = 0
            For Each jc As QJoinCol In j.JoinCols
                n += 1
                If n > udr_type.MAXCOLS Then Exit For
                u.colsfrom(n) = IIf(jc.TabCol1 Is Nothing, jc.Func1, If(jc.TabCol1 IsNot Nothing, jc.TabCol1.Colname, ""))
                u.colsto(n) = IIf(jc.TabCol2 Is Nothing, jc.Func2, If(jc.TabCol2 IsNot Nothing, jc.TabCol2.Colname, ""))
                fromfunc &= IIf(n > 1, ",", "") & add_delim(IIf(jc.TabCol1 Is Nothing, "", jc.Func1 & ""), ",")
                tofunc &= IIf(n > 1, ",", "") & add_delim(IIf(jc.TabCol2 Is Nothing, "", jc.Func2 & ""), ",")
                ops &= IIf(n > 1, ",", "") & add_delim(jc.JoinOp & "", ",")
            Next
            u.numcols = n
            u.setvalues(fromfunc, u.colsfromfunc)
            u.setvalues(tofunc, u.colstofunc)
            u.setvalues(ops, u.joinoperator)
            System.IO.File.AppendAllText(db.udr_filename, u.ToString & vbCrLf)
        Catch ex As Exception
            err_msg_simple("sql_save_join", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' With encrypt, the password of a connection string (PWD= or PASSWORD=) is written encrypted
    ''' as EPWD= / EPASSWORD=, for saving; without it such encrypted passwords are decrypted back.
    ''' dbname, when empty, gets the data source (DSN=) or database name of the string.
    ''' </summary>
    Public Function EncConnectionString(ByVal conn As String, ByVal encrypt As Boolean, ByRef dbname As String, ByRef errtext As String) As String
        Dim result As String = conn & ""
        errtext = ""
        Try
            If encrypt Then
                Dim parts As New List(Of String)
                For Each el As String In Split(result, ";")
                    If el = "" Then Continue For
                    Dim p As Integer = InStr(el, "=")
                    If p > 0 Then
                        Dim key As String = Trim(Left(el, p - 1))
                        If String.Compare(key, "PWD", True) = 0 Or String.Compare(key, "PASSWORD", True) = 0 Then
                            el = "E" & key & "=" & do_enc(Mid(el, p + 1), 2)
                        End If
                    End If
                    parts.Add(el)
                Next
                result = String.Join(";", parts.ToArray) & IIf(parts.Count > 0, ";", "")
            Else
                result = Replace_Pwd(result, "EPWD")
                result = Replace_Pwd(result, "EPASSWORD")
            End If
            If dbname = "" Then
                For Each el As String In Split(result, ";")
                    Dim p As Integer = InStr(el, "=")
                    If p = 0 Then Continue For
                    Dim key As String = Trim(Left(el, p - 1))
                    If String.Compare(key, "DSN", True) = 0 Then dbname = Mid(el, p + 1) : Exit For
                    If String.Compare(key, "DATABASE", True) = 0 And dbname = "" Then dbname = Mid(el, p + 1)
                Next
            End If
        Catch ex As Exception
            errtext = "Error in the connection string: " & ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs a query and puts its result into query_results(row, col) (1-based), with
    ''' query_results_rows and query_results_cols; errmsg holds the failure. trimdata right-trims
    ''' the values. With concat_mode the first column of all rows is joined (concat_delim between
    ''' them) into query_results(1, 1), as for a view text stored over several rows. querycols
    ''' gets the result's column information. maxrows -1 takes up to query_results_row_limit
    ''' rows (500 when unset). returnresult gets the statement's message. With hexcheck a value
    ''' written as hexadecimal (0x...) is turned into its text; with applyreplace the query
    ''' parameters are put into the text first.
    ''' </summary>
    Public Sub disp_colinfo_array_new(ByVal db As AQTDatabase, ByVal sql As String, ByVal stat As ToolStripStatusLabel, ByVal ca As Button,
                                      Optional ByVal trimdata As Boolean = True, Optional ByVal concat_mode As String = "",
                                      Optional ByVal concat_delim As String = "", Optional ByVal query_flag As String = "",
                                      Optional ByRef querycols As Collection = Nothing, Optional ByVal abortbutton As ToolStripButton = Nothing,
                                      Optional ByVal maxrows As Integer = -1, Optional ByRef returnresult As String = "",
                                      Optional ByVal hexcheck As Boolean = False, Optional ByVal ascii As Boolean = False,
                                      Optional ByVal tag As Object = Nothing, Optional ByVal keep_abort As Boolean = False,
                                      Optional ByVal applyreplace As Boolean = False)
        Const thisproc As String = "disp_colinfo_array_new"
        Dim q As aqtdbinterface.aqtquery = Nothing
        Dim success As Boolean = False
        Dim msg As String = ""
        Dim ncols As Integer = 0
        Dim rows As New List(Of String())
        errmsg = ""
        query_results_rows = 0
        query_results_cols = 0
        Try
            If dbug Then mod_trace(thisproc, sql, "", "", "", "", "", "", "")
            If db Is Nothing Then
                errmsg = "Not connected"
                Exit Try
            End If
            If applyreplace Then sql = replace_parms(sql, sql_parms_value, 0, False)
            Dim limit As Integer = maxrows
            If limit <= 0 Then limit = IIf(query_results_row_limit > 0, query_results_row_limit, 500)
            Cursor.Current = Cursors.WaitCursor
            do_sql_new(db, sql, thisproc, limit, 10000, Nothing, "P", success, msg,
                ncols, False, stat, ca, q, True, False, False, True, False,
                Nothing, Nothing, True, True, 2, False, 1, False,
                False, keep_abort, True, True, False, False, False,
                Nothing, False, False, Nothing, Nothing,
                Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
            returnresult = msg
            If Not success Then
                errmsg = "Query failed with: " & msg
                Exit Try
            End If
            If q Is Nothing Or ncols = 0 Then Exit Try
            querycols = q.Columns
            Dim cdi(ncols) As String
            Do While rows.Count < limit
                If q.FetchOne(cdi, 10000, "", False, False, False, False, False, trimdata, "", "", "", False, False) <> 0 Then Exit Do
                Dim r(ncols) As String
                For c As Integer = 1 To ncols
                    Dim v As String = cdi(c)
                    If v IsNot Nothing Then
                        If trimdata Then v = RTrim(v)
                        If hexcheck AndAlso v.StartsWith("0x", StringComparison.OrdinalIgnoreCase) AndAlso v.Length Mod 2 = 0 Then v = hex_to_text(Mid(v, 3))
                    End If
                    r(c) = v
                Next
                rows.Add(r)
                If abort Then Exit Do
            Loop
            If concat_mode <> "" Then
                Dim sb As New System.Text.StringBuilder
                For Each r As String() In rows
                    If sb.Length > 0 Then sb.Append(concat_delim)
                    sb.Append(r(1))
                Next
                rows.Clear()
                Dim one(ncols) As String
                one(1) = sb.ToString
                rows.Add(one)
                ncols = 1
            End If
            Dim nr As Integer = rows.Count
            Dim rowdim As Integer = Math.Max(nr, query_results_row_limit)
            Dim coldim As Integer = Math.Max(ncols, query_results_col_limit)
            ReDim query_results(rowdim, coldim)
            For i As Integer = 1 To nr
                For c As Integer = 1 To ncols
                    query_results(i, c) = rows(i - 1)(c)
                Next
            Next
            query_results_rows = CShort(Math.Min(nr, Short.MaxValue))
            query_results_cols = CShort(ncols)
        Catch ex As Exception
            errmsg = ex.Message
            err_msg_simple(thisproc, ex.Message, "")
        Finally
            Cursor.Current = Cursors.Default
            If q IsNot Nothing Then
                q.CloseQuery(thisproc, True)
                q = Nothing
            End If
        End Try
        If errmsg <> "" And stat IsNot Nothing Then stat.Text = errmsg
    End Sub

    Private Function hex_to_text(ByVal h As String) As String
        Try
            Dim b(h.Length \ 2 - 1) As Byte
            For i As Integer = 0 To b.Length - 1
                b(i) = Convert.ToByte(h.Substring(i * 2, 2), 16)
            Next
            Return System.Text.Encoding.Default.GetString(b)
        Catch
            Return h
        End Try
    End Function

End Module
