' Fills pick lists with the distinct values of one table column, and loads and matches option
' profiles kept in the registry. The fetch routines build a SELECT DISTINCT query, run it through
' do_sql_new, and read rows one at a time up to a row limit. Each value is turned into display
' text and the result is reported on the status label. Every path, including errors and aborts,
' passes through one shared exit label that closes the query. The get_vals_extended routines first
' show the dbavals dialog. Between calls they keep the last table, column, filter and row limit in
' module-level get_vals_* variables, then hand those to the fetch routines. Option profiles are
' read into the module-level OptionProfiles collection, and GetProfileForDbs later picks one of
' them for a connection.
Imports System.Data.SqlClient
Imports System.Management

Imports Microsoft.Win32

Imports aqtdbinterface
Imports Xceed.Editors
Imports Xceed.Chart
Imports Xceed.Chart.Standard

Partial Module Module1

    ''' <summary>
    ''' Returns the distinct values of one column as a Collection of strings, sorted by the query's
    ''' ORDER BY 1. It holds at most numrows entries; a null becomes opt.null_display(db) and
    ''' trailing spaces are trimmed. The type and precision of the first result column come back
    ''' through return_coltype and return_collen. After an error or abort, any values already
    ''' fetched are still returned.
    ''' </summary>
    Public Function get_vals_coll(ByRef db As AQTDatabase, ByRef cname As String, ByRef stat As ToolStripStatusLabel, _
                                  ByRef comabort As Button, ByRef valtname As String, Optional ByRef wclause As String = "", _
                                  Optional ByRef numrows As Integer = 500, _
                                  Optional ByVal coltype As String = "", _
                                  Optional ByRef return_coltype As Short = 0, _
                                  Optional ByVal use_colname_asis As Boolean = False, _
                                  Optional ByVal abortbutton As ToolStripButton = Nothing, _
                                  Optional ByRef return_collen As Integer = 0, _
                                  Optional ByVal alt_msg As Boolean = False, _
                                  Optional ByVal actual_colname As String = "") _
                                  As Microsoft.VisualBasic.Collection
        ' Any run-time error jumps to errexit, which reports it and then falls through to the same
        ' cleanup as the normal path.
        On Error GoTo errexit
        Dim values_coll As New Collection
        Dim routine_name As String = "get_vals_coll"
        Dim errtext As String = ""
        Dim query As aqtquery = Nothing
        Dim values() As String
        Dim numcols As Short
        Dim okay As Boolean = False
        Dim actual_cname As String = ""
        Dim n As Integer = 0
        Dim ttname As String = ""

        Cursor.Current = Cursors.WaitCursor
        Dim msg As String
        If opt.asyncmode(db) Then msg = ". Click on Abort to cancel." Else msg = ""
        stat.Text = "Getting values for column " & cname & " in table " & valtname & msg
        ' Lets the status text repaint before the query blocks the UI thread.
        DoEvents()

        If dbug Then mod_trace(routine_name, cname, valtname, "", "", "", "", "", "")

        ' abort is checked on every fetched row; clearing it here keeps an abort left over from an
        ' earlier operation from stopping this fetch.
        abort = False
        ttname = valtname
        ' A name starting with "(" is a derived table, so it gets the correlation name a: "(select
        ' x from t)" becomes "(select x from t) a ".
        If Microsoft.VisualBasic.Left(ttname, 1) = "(" Then ttname &= " a "

        '' only quote the column name if we can't use "as is"
        If Not use_colname_asis Then
            actual_cname = format_col_name(db, cname, False, False)
        Else
            actual_cname = cname
        End If

        actual_cname = format_col_name_add_function(db, actual_cname, coltype)
        ' Ignoring any quoting, cname city, valtname cust and wclause "WHERE x > 1" give "SELECT
        ' DISTINCT city FROM cust WHERE x > 1 ORDER BY 1". wclause is pasted in verbatim, so it
        ' must be empty or a complete clause that includes its keyword.
        Dim sqls As String = "SELECT DISTINCT " & actual_cname & " FROM " & ttname & " " & wclause & " ORDER BY 1"
        ' do_sql_new reports its outcome only through the ByRef arguments okay, errtext, numcols
        ' and query; numrows is passed on as the row limit.
        do_sql_new(db, sqls, routine_name, numrows, opt.maxcol(db), Nothing, "P", okay, errtext, numcols, False, stat, comabort, query, _
               True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True, _
               False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
        ' A result with no columns also counts as failure, because the loop reads values(1).
        If Not okay Or numcols = 0 Then
            stat.Text = "Get Values failed with: " & errtext
            GoTo err_exit
        Else
            ' The array is zero-based with numcols + 1 slots, so the first column is read from
            ' index 1.
            ReDim values(numcols)
        End If
        return_coltype = CType(query.Columns(1), aqtcolinfo).coltype
        return_collen = CType(query.Columns(1), aqtcolinfo).colprec
        If comabort IsNot Nothing Then comabort.Enabled = True
        n = 0
        ' FetchOne returns 0 while it delivers a row. Because And does not short-circuit, one more
        ' FetchOne call is made even after n reaches numrows.
        Do While query.FetchOne(values, opt.maxcol(db), Nothing, True, False, True, False, False, True, "", "", "", False, False) = 0 And n < numrows
            If abort Then
                abort = False
                stat.Text = "Get Values aborted after " & n & " rows"
                GoTo err_exit
            End If
            n += 1
            Dim rds As String
            ' Right-trimming collapses padded fixed-length values, so "abc   " is stored as "abc".
            If values(1) Is Nothing Then
                rds = opt.null_display(db)
            Else
                rds = RTrim(values(1))
            End If
            values_coll.Add(rds)
        Loop
        ' A non-empty errtext after the loop means fetching stopped on an error rather than at the
        ' end of the data.
        If Len(errtext) > 0 Then
            stat.Text = errtext
            GoTo err_exit
        ElseIf n < numrows Then
            stat.Text = format_word("value", n, False)
        Else
            stat.Text = "First " & numrows & " values"
        End If
        stat.Text = stat.Text & " retrieved for column "
        ' With alt_msg, the message names actual_colname and shows the column qualified by its
        ' table, valtname.cname.
        If alt_msg Then
            stat.Text = stat.Text & actual_colname & " from " & valtname & "." & cname
        Else
            stat.Text = stat.Text & cname
        End If
        GoTo err_exit
errexit:
        err_msg_simple(routine_name, Err.Description, "")
        stat.Text = "Get Values failed with: " & errmsg
err_exit:
        ' Runs on every exit path, so the query is closed, the cursor is restored and the abort
        ' button is disabled however the routine ended.
        If Not query Is Nothing Then
            query.CloseQuery(routine_name, True)
            If dbug Then mod_trace_spacer()
        End If
        Cursor.Current = Cursors.Default
        If comabort IsNot Nothing Then comabort.Enabled = False
        Return values_coll
    End Function
    ''' <summary>
    ''' Shows the dbavals dialog and then loads the chosen values into a ListBox, or into cbe when
    ''' one is given. If the table and column match the previous call, the dialog is seeded with the
    ''' cached val1, val2 and opt. Otherwise opt is set to 0 and the dialog's load fills them in.
    ''' After the modal dialog closes, the fetch uses the get_vals_* variables rather than the
    ''' arguments. coltype is handed back from get_vals_coltype.
    ''' </summary>
    Public Sub get_vals_extended(ByRef db As AQTDatabase, ByRef cname As String, ByRef lstval As ListBox, ByRef stat As ToolStripStatusLabel, _
                        ByRef comabort As Button, ByRef valtname As String, ByRef frm As Form, _
                        Optional ByRef cbe As Xceed.Editors.WinComboBox = Nothing, _
                        Optional ByRef coltype As String = "", _
                        Optional ByVal abortbutton As ToolStripButton = Nothing)
        If get_vals_tname = valtname And get_vals_cname = cname Then
            ''still in cache
            dbavals.val1 = get_vals_val1
            dbavals.val2 = get_vals_val2
            dbavals.opt = get_vals_opt
        Else
            ''load gets it
            dbavals.opt = 0
        End If
        dbavals.db = db
        dbavals.cname = cname
        dbavals.ToolStripStatusLabel1 = stat
        dbavals.comabort = comabort
        dbavals.valtname = valtname
        ' Clearing the filter before the dialog opens keeps a where clause from an earlier call
        ' from being reused unless the dialog sets it again.
        get_vals_where = ""
        dbavals.ShowDialog()
        coltype = get_vals_coltype
        ' If get_vals_db is still Nothing after the dialog, nothing is fetched and the list is
        ' left unchanged.
        If Not get_vals_db Is Nothing Then
            If cbe Is Nothing Then
                get_vals(get_vals_db, get_vals_cname, lstval, stat, comabort, get_vals_tname, get_vals_where, _
                    get_vals_numitems, coltype, abortbutton, False, "")
            Else
                get_vals_xg(get_vals_db, get_vals_cname, cbe, stat, comabort, get_vals_tname, get_vals_where, _
                    get_vals_numitems, coltype, abortbutton, False, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' ComboBox overload with the same dialog and cache handling; only the target control and the
    ''' arguments passed to the ComboBox version of get_vals differ.
    ''' </summary>
    Public Sub get_vals_extended(ByRef db As AQTDatabase, ByRef cname As String, ByRef lstval As ComboBox, ByRef stat As ToolStripStatusLabel, _
                        ByRef comabort As Button, ByRef valtname As String, ByRef frm As Form, _
                        Optional ByRef cbe As Xceed.Editors.WinComboBox = Nothing, _
                        Optional ByRef coltype As String = "", _
                        Optional ByVal abortbutton As ToolStripButton = Nothing)
        If get_vals_tname = valtname And get_vals_cname = cname Then
            ''still in cache
            dbavals.val1 = get_vals_val1
            dbavals.val2 = get_vals_val2
            dbavals.opt = get_vals_opt
        Else
            ''load gets it
            dbavals.opt = 0
        End If
        dbavals.db = db
        dbavals.cname = cname
        dbavals.ToolStripStatusLabel1 = stat
        dbavals.comabort = comabort
        dbavals.valtname = valtname
        get_vals_where = ""
        dbavals.ShowDialog()
        coltype = get_vals_coltype
        If Not get_vals_db Is Nothing Then
            If cbe Is Nothing Then
                get_vals(get_vals_db, get_vals_cname, lstval, stat, comabort, get_vals_tname, get_vals_where, _
                    get_vals_numitems, coltype, abortbutton, 0)
            Else
                get_vals_xg(get_vals_db, get_vals_cname, cbe, stat, comabort, get_vals_tname, get_vals_where, _
                    get_vals_numitems, coltype, abortbutton, False, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dialog-driven version that returns the values instead of filling a control. It returns
    ''' Nothing when get_vals_db is Nothing after the dialog. The omitted arguments keep their
    ''' defaults, so the column name is always formatted and the returned type and length are
    ''' discarded.
    ''' </summary>
    Public Function get_vals_extended_coll(ByRef db As AQTDatabase, ByRef cname As String, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef valtname As String, _
                        ByRef frm As Form, _
                        Optional ByRef coltype As String = "", _
                        Optional ByVal abortbutton As ToolStripButton = Nothing, _
                        Optional ByVal alt_msg As Boolean = False, _
                        Optional ByVal actual_colname As String = "") As Collection
        If get_vals_tname = valtname And get_vals_cname = cname Then
            ''still in cache
            dbavals.val1 = get_vals_val1
            dbavals.val2 = get_vals_val2
            dbavals.opt = get_vals_opt
        Else
            ''load gets it
            dbavals.opt = 0
        End If
        dbavals.db = db
        dbavals.cname = cname
        dbavals.ToolStripStatusLabel1 = stat
        dbavals.comabort = comabort
        dbavals.valtname = valtname
        get_vals_where = ""
        dbavals.ShowDialog()
        coltype = get_vals_coltype
        If Not get_vals_db Is Nothing Then
            Return get_vals_coll(get_vals_db, get_vals_cname, stat, comabort, get_vals_tname, get_vals_where, _
                get_vals_numitems, coltype, , , abortbutton, , alt_msg, actual_colname)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Fills an Xceed WinComboBox with a column's distinct values. numrows goes to do_sql_new as
    ''' the query limit, but the fetch loop and the status message use a fixed cap of 500 rows.
    ''' </summary>
    Public Sub get_vals_xg(ByRef db As AQTDatabase, ByRef cname As String, ByRef cbe As Xceed.Editors.WinComboBox, ByRef stat As ToolStripStatusLabel, _
                       ByRef comabort As Button, ByRef valtname As String, _
                       Optional ByRef wclause As String = "", _
                       Optional ByRef numrows As Integer = 200, _
                       Optional ByVal coltype As String = "", _
                       Optional ByVal abortbutton As ToolStripButton = Nothing, _
                       Optional ByVal alt_msg As Boolean = False, _
                       Optional ByVal actual_colname As String = "")
        Dim routine_name As String = "get_vals_xg"
        On Error GoTo errexit
        Dim errtext As String = ""
        Dim query As aqtquery = Nothing
        Dim values() As String
        Dim numcols As Short
        Dim okay As Boolean = False
        Dim actual_cname As String = ""
        Dim n As Integer = 0
        Dim ttname As String = ""

        Cursor.Current = Cursors.WaitCursor
        If dbug Then mod_trace("get_vals", cname, valtname, "", "", "", "", "", "")

        abort = False
        ttname = valtname
        ' The combo is emptied first, so items from an earlier call do not stay if the query
        ' fails.
        cbe.Items.Clear()
        If Microsoft.VisualBasic.Left(ttname, 1) = "(" Then ttname &= " a "

        ' Unlike get_vals_coll, there is no as-is option here; the column name is always passed
        ' through format_col_name.
        actual_cname = format_col_name(db, cname, False, False)

        actual_cname = format_col_name_add_function(db, actual_cname, coltype)
        Dim sqls As String = "SELECT DISTINCT " & actual_cname & " FROM " & ttname & " " & wclause & " ORDER BY 1"
        do_sql_new(db, sqls, routine_name, numrows, opt.maxcol(db), Nothing, "P", okay, errtext, numcols, False, stat, comabort, query, _
               True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True, _
               False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
        If Not okay Or numcols = 0 Then
            stat.Text = "Get Values failed with: " & errtext
            GoTo err_exit
        Else
            ReDim values(numcols)
        End If
        n = 0
        Do While query.FetchOne(values, opt.maxcol(db), Nothing, True, False, True, False, False, True, "", "", "", False, False) = 0 And n < 500
            If abort Then
                abort = False
                stat.Text = "Get Values aborted after " & n & " rows"
                GoTo err_exit
            End If
            n += 1
            ' The abort button becomes clickable only once the first row has arrived.
            If n = 1 Then comabort.Enabled = True
            Dim rds As String
            If values(1) Is Nothing Then
                rds = opt.null_display(db)
            Else
                rds = RTrim(values(1))
            End If
            ' Empty or all-space values are listed as "(blank)" so they remain visible and
            ' selectable in the combo.
            If Len(Trim(rds)) = 0 Then
                cbe.Items.Add("(blank)")
            Else
                cbe.Items.Add(rds)
            End If
            ' Lets pending UI events, such as an abort click, run between rows; abort is tested at
            ' the top of the next iteration.
            Application.DoEvents()
        Loop
        ''in case user closed form in the middle of this
        If stat Is Nothing Then
            Exit Sub
        End If
        If Len(errtext) > 0 Then
            stat.Text = errtext
            GoTo err_exit
        ElseIf n < 500 Then
            stat.Text = format_word("value", n, False)
        Else
            stat.Text = "First 500 values"
        End If
        stat.Text = stat.Text & " retrieved for column "
        If alt_msg Then
            stat.Text = stat.Text & actual_colname & " from " & valtname & "." & cname
        Else
            stat.Text = stat.Text & cname
        End If
        GoTo err_exit
errexit:
        err_msg_simple(routine_name, Err.Description, "")
        ' stat is checked here because the form owning it may have closed during the fetch.
        If Not stat Is Nothing Then
            stat.Text = "Get Values failed with: " & errmsg
        End If
err_exit:
        If Not query Is Nothing Then
            query.CloseQuery(routine_name, True)
            query = Nothing
            If dbug Then mod_trace_spacer()
        End If
        Cursor.Current = Cursors.Default
        ' comabort is used without a Nothing check in this routine, so callers must pass a button.
        comabort.Enabled = False
    End Sub


    ''' <summary>
    ''' Resets a query_info to empty strings, zeros and False. A Nothing argument is replaced by a
    ''' new instance, and because qi is ByRef the caller's variable then points at it. table_list
    ''' gets a new empty Collection rather than being cleared.
    ''' </summary>
    Public Sub init_query_info_type(ByRef qi As query_info)
        If qi Is Nothing Then qi = New query_info
        qi.sql = ""
        qi.db = Nothing
        qi.stmt_type = ""
        qi.type = ""
        qi.procquery = False
        qi.procname = ""
        qi.tabname = ""
        qi.tabname_quoted = ""
        qi.wrapper = ""
        qi.tabs_count = 0
        qi.groupquery = False
        qi.distinct = False
        qi.into = ""
        qi.tablist = ""
        qi.collist = ""
        qi.Where = ""
        qi.group = ""
        qi.having = ""
        qi.order = ""
        qi.numtabs = 0
        qi.ReadOnly_Renamed = False
        qi.tab1 = ""
        qi.tab1_quoted = ""
        qi.pos_sel = 0
        qi.pos_from = 0
        qi.pos_having = 0
        qi.pos_order = 0
        qi.pos_where = 0
        qi.pos_group = 0
        qi.pos_collist = 0
        qi.table_list = New Collection
    End Sub
    ''' <summary>
    ''' Same reset pattern for tablist_type: creates the instance when needed, blanks every field,
    ''' and gives cols a fresh Collection.
    ''' </summary>
    Public Sub unused_init_tablist_type(ByRef tt As tablist_type)
        If tt Is Nothing Then tt = New tablist_type
        tt.dbname = ""
        tt.correl = ""
        tt.tabname = ""
        tt.tabname_quoted = ""
        tt.unqual_tabname = ""
        tt.unqualified_tabname = ""
        tt.quoted = False
        tt.got_cols = False
        tt.got_pks = False
        tt.got_fks = False
        tt.Left_Renamed = 0
        tt.Width = 0
        tt.Top = 0
        tt.Height = 0
        tt.f = Nothing
        tt.deleted_flag = False
        tt.qual_tabname = ""
        tt.subselect = ""
        tt.genned = False
        tt.db = Nothing
        tt.cols = New Collection
    End Sub
    ''' <summary>
    ''' Unlike the other initialisers, this one does not create an instance when passed Nothing; it
    ''' only resets the five fields.
    ''' </summary>
    Public Sub init_sql_tabs(ByRef st As sqlcolumn_type)
        st.colname = ""
        st.coltype = ""
        st.coldesc = ""
        st.pkcol = False
        st.insql = False
    End Sub
    ''' <summary>
    ''' Creates the DB_list_type when needed and clears its connection fields, so connect_on_start
    ''' starts as False.
    ''' </summary>
    Public Sub init_DB_list_type(ByRef db As DB_list_type)
        If db Is Nothing Then db = New DB_list_type
        db.dbs = ""
        db.uid = ""
        db.pwd = ""
        db.database = ""
        db.prompt_type = 0
        db.oracle_priv = ""
        db.Desc = ""
        db.connect_string = ""
        db.connect_on_start = False

    End Sub
    Public Sub unused_init_colexpression_type(ByRef ce As String)
    End Sub

    ''' <summary>
    ''' Flattens the tree depth-first, adding each node before its descendants. A root A with
    ''' children B (which has child C) and D yields A, B, C, D. Entries are added without keys.
    ''' </summary>
    Public Function get_all_nodes(ByVal tv As TreeView) As Collection
        Dim c As New Collection
        For Each nd As TreeNode In tv.Nodes
            c.Add(nd)
            get_all_nodes_of_node(nd, c)
        Next
        Return c
    End Function
    Private Sub get_all_nodes_of_node(ByVal nod As TreeNode, ByVal coll As Collection)
        For Each nd As TreeNode In nod.Nodes
            coll.Add(nd)
            get_all_nodes_of_node(nd, coll)
        Next
    End Sub
    ''' <summary>
    ''' Profiles come from the Profiles key under HKEY_LOCAL_MACHINE when it exists, and are then
    ''' marked locked; HKEY_CURRENT_USER is not read at all in that case. Otherwise the current
    ''' user's key is used unlocked. If neither key exists, OptionProfiles stays empty. Each
    ''' registry value becomes one profile, built from the value's string and keyed by its name.
    ''' Errors are reported, and profiles loaded before the error stay in the collection.
    ''' </summary>
    Public Sub LoadOptionProfiles()
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Try
            OptionProfiles = New Collection
            OptionProfiles_Locked = False
            Dim opt_prof As AQTOptionProfile
            Dim regname As String = "Profiles"
            Dim keyname As String = LocalMachineRegName & "\" & regname
            ''first get any set up in HKEY_LOCAL_MACHINE
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyname)
            If key Is Nothing Then
                keyname = CurrentUserRegName & "\" & regname
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname)
                ' key is Nothing on this path, so leaving here needs no Close.
                If key Is Nothing Then Exit Sub
                OptionProfiles_Locked = False
            Else
                OptionProfiles_Locked = True
            End If

            Dim num_values As Short = key.ValueCount
            If num_values > 0 Then
                Dim value_names() As String = key.GetValueNames()
                Dim index As Short
                Dim profile_value_name As String
                For index = 0 To num_values - 1
                    profile_value_name = value_names(index)
                    ' Skips the key's default value, whose name is empty.
                    If profile_value_name <> "" Then
                        ''create a profile object from the value
                        opt_prof = New AQTOptionProfile(CStr(key.GetValue(profile_value_name)), OptionProfiles_Locked)
                        opt_prof.LoadProfileOptions()
                        ''add to collection
                        OptionProfiles.Add(opt_prof, profile_value_name)
                    End If
                Next
            End If
            key.Close()
        Catch ex As Exception
            If key IsNot Nothing Then key.Close()
            err_msg_simple("Code > LoadOptionProfiles: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Removes every named value under the current user's Profiles key. CreateSubKey opens the key,
    ''' or creates it if missing. HKEY_LOCAL_MACHINE and the in-memory OptionProfiles collection are
    ''' not touched.
    ''' </summary>
    Public Sub DeleteOptionProfiles()
        ''cleanup current user
        Try
            Dim keyname As String = CurrentUserRegName & "\Profiles"
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
            If key Is Nothing Then Exit Sub

            Dim num_values As Short = key.ValueCount
            If num_values > 0 Then


                Dim value_names() As String = key.GetValueNames()
                Dim index As Short
                For index = 0 To num_values - 1
                    If value_names(index) <> "" Then
                        key.DeleteValue(value_names(index))
                    End If
                Next
            End If

            key.Close()

        Catch ex As Exception
            err_msg_simple("Code > DelOptProf: ", ex.Message, "")

        End Try
    End Sub
    ''' <summary>
    ''' Returns the first profile, in load order, whose non-empty fields all match the connection,
    ''' compared without regard to case. A blank field matches anything, so a profile with DSN
    ''' "Sales" and every other field blank matches a connection named "SALES" of any type or user,
    ''' and an all-blank profile matches every connection. Returns Nothing when nothing matches; an
    ''' exception is only traced and also yields Nothing.
    ''' </summary>
    Public Function GetProfileForDbs(ByVal db As AQTDatabase) As AQTOptionProfile
        Dim opt_prof As AQTOptionProfile = Nothing
        Try
            For Each ap As AQTOptionProfile In OptionProfiles
                Dim bValid As Boolean = True
                If ap.DSN <> "" Then
                    bValid = (StrComp(ap.DSN, db.dsn_name, CompareMethod.Text) = 0)
                End If
                If ap.DBType <> "" Then
                    bValid = bValid And (StrComp(ap.DBType, db.aqt_type, CompareMethod.Text) = 0)
                End If
                If ap.Database <> "" Then
                    bValid = bValid And (StrComp(ap.Database, db.logon_database, CompareMethod.Text) = 0)
                End If
                If ap.UserId <> "" Then
                    bValid = bValid And (StrComp(ap.UserId, db.uid, CompareMethod.Text) = 0)
                End If
                If ap.OraclePriv <> "" Then
                    bValid = bValid And (StrComp(ap.OraclePriv, db.oracleuser, CompareMethod.Text) = 0)
                End If
                If bValid Then
                    opt_prof = ap
                    Exit For
                End If
            Next
        Catch ex As Exception
            If dbug Then mod_trace("GetProfForDBs", ex.Message, "", "", "", "", "", "", "")
        End Try
        Return opt_prof
    End Function
    ''' <summary>
    ''' Returns an empty string when the connection or its profile is missing.
    ''' </summary>
    Public Function GetProfileName(ByVal db As AQTDatabase) As String
        Dim profname As String = ""
        If Not db Is Nothing Then
            If Not db.OptProfile Is Nothing Then
                profname = db.OptProfile.ProfileName
            End If
        End If
        Return profname
    End Function
    ''' <summary>
    ''' Shows the chart control and loads the layout file into it. Any exception is discarded, so
    ''' the caller gets no sign that loading failed.
    ''' </summary>
    Public Sub do_chart(ByVal xc As Xceed.Chart.ChartControl, ByVal chartfile As String)
        Try
            Dim ach As New AQTChart(xc)
            xc.Visible = True
            ach.LoadLayoutFile(xc, chartfile, True, True, False)
        Catch ex As Exception
        End Try
    End Sub
End Module
