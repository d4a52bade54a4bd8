' Holds one table, or one parenthesized expression, placed in a query, with its columns, its
' correlation name and the joins it can take part in. GetColsForTable fills the column collection
' from the tabinfo entry that get_colinfo returns. RedoCols runs GetColsForTable in refresh mode
' and then calls DeleteCol for columns that disappeared, which also removes the joins and where
' entries that used them. GetAllJoinsForTable collects candidate joins, first from database
' foreign keys through sql_getfks and then from the user-defined relationship file, and caches
' each source using the gotfks, gotudrjoins and file-time fields. SQLName builds the table text
' for generated SQL.
Option Strict Off
Option Explicit On
Friend Class QTab
    ''' <summary>
    ''' Query object that owns this table; DeleteCol prunes its QJoins and QWheres collections, and
    ''' SQLName checks its IsWith flag.
    ''' </summary>
    Private QB As aqtQB
    Public QOpt As QOptions

    Private varservername As String
    Private vardbname, varschema, vartabname As String
    Private varcorrel As String
    Public Property dbname() As String
        Get
            dbname = vardbname
        End Get
        Set(ByVal Value As String)
            vardbname = Value
        End Set
    End Property
    Public Property Schema() As String
        Get
            Schema = varschema
        End Get
        Set(ByVal Value As String)
            varschema = Value
        End Set
    End Property
    Public Property TabName() As String
        Get
            ' For an expression, the display name is the cleaned expression text in parentheses.
            ' The length test uses the raw expression, but the cut is made on the cleaned text.
            ' For example, a 100-character expression shows its first 60 cleaned characters
            ' followed by "...", giving 65 characters in all.
            If IsExpression Then
                If Len(Expression) > 60 Then
                    TabName = "(" & Left(clean_text(Expression, 200), 60) & "...)"
                Else
                    TabName = "(" & clean_text(Expression, 200) & ")"
                End If
            Else
                TabName = vartabname
            End If
        End Get
        Set(Value As String)
            vartabname = Value
        End Set
    End Property
    Public Property Correl() As String
        Get
            Correl = varcorrel
        End Get
        Set(ByVal Value As String)
            varcorrel = Value
        End Set
    End Property
    Public Function Correl_formatted() As String
        ' The correlation name is formatted like a column name for this database, so any quoting
        ' rules that apply to identifiers also apply here.
        Return format_col_name(vdb, varcorrel, True, False)
    End Function

    Private vcols As Collection
    Public Property Cols() As Collection
        Get
            Cols = vcols
        End Get

        Set(ByVal Value As Collection)
            vcols = Value
        End Set
    End Property
    Private sorted_cols() As Short
    ''' <summary>
    ''' Builds a new collection in the requested order and leaves Cols untouched. The new collection
    ''' is keyed by the position text "1", "2", and so on.
    ''' </summary>
    Public ReadOnly Property ColsSorted(Optional ByVal SortByName As Boolean = False, Optional ByVal SortAsc As Boolean = True) As Collection
        Get
            Dim c, i, pos As Short
            Dim newcols As New Collection
            ' Fills sorted_cols with a permutation of the indexes 1..Count. For an empty table,
            ' build_sortlist exits early and the loop below runs zero times, so an empty
            ' collection is returned.
            Call build_sortlist(SortByName, SortAsc)
            c = vcols.Count
            For pos = 1 To c
                i = sorted_cols(pos)
                ' The range check skips any index outside the current column count, so a stale or
                ' zero slot is never passed to Item.
                If i > 0 And i <= c Then newcols.Add(vcols.Item(i), pos.ToString)
            Next
            Return newcols
        End Get
    End Property

    Private varexpression As String
    Public Property Expression() As String
        Get
            Expression = varexpression
        End Get
        Set(ByVal Value As String)
            ' Assigning an expression switches the table into expression mode. The setter only
            ' ever sets the flag to True, and TabName, tabname_quoted, SQLName and ToString all
            ' take their expression branch from then on.
            varexpression = Value
            is_expression = True
        End Set
    End Property
    ''' <summary>
    ''' Wraps the raw expression in parentheses without the cleaning and truncation that TabName
    ''' applies.
    ''' </summary>
    Public ReadOnly Property ExpressionB As String
        Get
            Return "(" & varexpression & ")"
        End Get
    End Property

    Private vquoted As Boolean
    Public Property Quoted() As Boolean
        Get
            Quoted = vquoted
        End Get
        Set(ByVal Value As Boolean)
            vquoted = Value
        End Set
    End Property

    Private vdb As AQTDatabase
    Public Property db() As AQTDatabase
        Get
            db = vdb
        End Get

        Set(ByVal Value As AQTDatabase)
            vdb = Value
        End Set
    End Property

    Private vtabname_quoted As String
    Public Property tabname_quoted() As String
        Get
            ' Expression tables return a fixed placeholder instead of the stored quoted name.
            ' get_UDR_joins_for_table passes this value to udr_check_match, so relationship
            ' lookups see the placeholder for expressions.
            If IsExpression Then
                tabname_quoted = "(expression)"
            Else
                tabname_quoted = vtabname_quoted
            End If
        End Get
        Set(ByVal Value As String)
            vtabname_quoted = Value
        End Set
    End Property

    Private vtname As String
    Public Property tname() As String
        Get
            tname = vtname
        End Get
        Set(ByVal Value As String)
            vtname = Value
        End Set
    End Property

    Private vtname_quoted As String
    Public ReadOnly Property TName_quoted() As String
        Get
            TName_quoted = vtname_quoted
        End Get
    End Property

    ''' <summary>
    ''' Set by GetColsForTable once a tabinfo entry is found, even when that entry has zero columns.
    ''' RedoCols uses this flag to tell whether a refresh completed.
    ''' </summary>
    Private vgot_cols As Boolean

    Private vnumcols As Short

    Private vguitab As dbaguitab

    Private vkey As String

    Private vgotfks As Boolean

    Private vgotudrjoins As Boolean

    ''' <summary>
    ''' Candidate joins for this table, keyed by GetUniqueId. Entries from the database are tagged
    ''' join_source "dbs" and entries from the relationship file are tagged "udr".
    ''' </summary>
    Private vtabjoins As Collection

    Private vgotpks As Boolean

    Private vpos_left As Integer

    Private vpos_width As Integer

    Private vpos_top As Integer

    Private vpos_height As Integer

    Private vgenned As Boolean

    Private vcolinfo_err As String
    Private vsql As String
    Public Deleted As Boolean

    Public ReadOnly Property Key() As String
        Get
            Return vkey
        End Get
    End Property

    Private Property pos_left() As Integer
        Get
            pos_left = vpos_left
        End Get

        Set(ByVal Value As Integer)
            vpos_left = Value
        End Set
    End Property

    Private Property pos_width() As Integer
        Get
            pos_width = vpos_width
        End Get

        Set(ByVal Value As Integer)
            vpos_width = Value
        End Set
    End Property

    Private Property pos_top() As Integer
        Get
            pos_top = vpos_top
        End Get

        Set(ByVal Value As Integer)
            vpos_top = Value
        End Set
    End Property

    Private Property pos_height() As Integer
        Get
            pos_height = vpos_height
        End Get

        Set(ByVal Value As Integer)
            vpos_height = Value
        End Set
    End Property

    Public Property guitab() As dbaguitab
        Get
            Return vguitab
        End Get
        Set(ByVal Value As dbaguitab)
            vguitab = Value
        End Set
    End Property

    Public QBWindow As dbagui

    Private Function pos_right() As Integer
        ' Right edge is left plus width; for example, left 10 and width 100 give 110.
        pos_right = vpos_left + vpos_width
    End Function

    Private Function pos_bottom() As Integer
        ' Bottom edge is top plus height, derived the same way as pos_right.
        pos_bottom = vpos_top + vpos_height
    End Function

    ''' <summary>
    ''' File time of db.udr_filename when relationship joins were last loaded. GetAllJoinsForTable
    ''' reloads those joins whenever the current file time differs from this value.
    ''' </summary>
    Private udr_file_time As String
    ''' <summary>
    ''' Set after the first SetColnoWithoutHidden call, so the hidden-aware numbering is computed
    ''' only once.
    ''' </summary>
    Private havedonecolnohidden As Boolean
    Private vnumcolsnothidden As Short

    ''' <summary>
    ''' Looks up column metadata and loads it into Cols. With refreshcols False, the collection is
    ''' cleared and rebuilt. With refreshcols True, columns are matched by name, existing QTabCol
    ''' objects are kept and marked intab, and only new names are added. setinsql only resets each
    ''' column's insql flag.
    ''' </summary>
    Friend Sub GetColsForTable(ByRef setinsql As Boolean, Optional ByVal refreshcols As Boolean = False, Optional ByVal ExcludeHiddenCols As Boolean = False)

        Dim i As Short
        Dim j As Short
        Dim tabcol1 As QTabCol
        Dim colname As String
        Dim has_func As Boolean
        Dim longname As String

        Dim wtname, wtname_quoted As String

        Try

            vcolinfo_err = ""

            has_func = False

            ' Without a database connection nothing is looked up, and vgot_cols is left unchanged.
            If db Is Nothing Then Exit Sub

            If is_expression Then
                longname = "(" & varexpression & ")"
                ' An expression is looked up by its parenthesized text with no schema or table
                ' qualifiers.
                i = get_colinfo(db, longname, "", "", "", "", "", Nothing, Nothing)
            Else
                ' let's see if it's the owner . tabname

                Dim wowner_ As Boolean = varschema = ""
                Dim wschema_ = varschema

                If varschema = "" Then
                    ' When no schema is given and the database reports an owner, the logged-on
                    ' user name becomes the schema if the qualify option is on. The user name is
                    ' cased according to db.casenames. If the option is off, the schema stays
                    ' blank.
                    If Len(db.dbms_owner) > 0 Then
                        If opt.qualify_unqual_tabname(db) Then
                            Select Case db.casenames
                                Case CaseNames.cameltype : wschema_ = db.dbms_user.ToUpper
                                Case CaseNames.uppercase : wschema_ = db.dbms_user.ToLower
                                Case Else : wschema_ = db.dbms_user
                            End Select
                        Else
                            wschema_ = ""
                        End If
                    End If
                End If

                Dim wis_odbc = db.aqt_type <> "O" And db.aqt_type <> "N"
                ' get_colinfo returns an index into tabinfo, and the code treats 0 as failure,
                ' with colinfo_err holding the message.
                i = get_colinfo(db, vartabname, wschema_, vtname, dbname, "", "", Nothing, Nothing, servername:=servername)
                If wowner_ And i > 0 Then
                    ' When the unqualified lookup returned no columns, a retry is made with a
                    ' fixed schema for aqt_type "O" ("PUBLIC") or "N" ("admin"). The retry passes
                    ' a blank table name and relies on vtname.
                    If tabinfo(i).cols.Count = 0 And db.aqt_type = "O" Then
                        wschema_ = "PUBLIC"
                        i = get_colinfo(db, "", wschema_, vtname, dbname, "", "", Nothing, Nothing, servername:=servername)
                    End If

                    If tabinfo(i).cols.Count = 0 And db.aqt_type = "N" Then
                        wschema_ = "admin"
                        i = get_colinfo(db, "", wschema_, vtname, dbname, "", "", Nothing, Nothing, servername:=servername)
                    End If

                    ' A successful lookup under a derived schema fixes that schema, the table name
                    ' and its quoted form on this table, so later SQL and foreign-key queries use
                    ' them.
                    If tabinfo(i).cols.Count > 0 And wschema_ <> "" Then
                        varschema = wschema_
                        vtname = tabinfo(i).tname
                        vtname_quoted = tabinfo(i).tname_quoted
                    End If
                End If

            End If

            If i = 0 Then
                vcolinfo_err = colinfo_err
                Exit Sub
            End If


            ' This flag is set before the zero-column check. A lookup that returns an empty column
            ' list still counts as done, so RedoCols will then delete every existing column.
            vgot_cols = True

            ' Counts every column in tabinfo, including hidden columns that ExcludeHiddenCols
            ' skips below.
            vnumcols = tabinfo(i).cols.Count
            ' In rebuild mode the collection is cleared before the zero-column exit, so a table
            ' whose lookup returns no columns ends up with none.
            If Not refreshcols Then vcols.Clear()

            If vnumcols = 0 Then
                vcolinfo_err = colinfo_err
                Exit Sub
            End If

            vsql = tabinfo(i).sql

            j = 0
            For Each col1 As column_type In tabinfo(i).cols

                If ExcludeHiddenCols And col1.HiddenCol Then
                    Continue For
                End If

                ' colno counts only the columns that are kept. With ExcludeHiddenCols, if the
                ' second of three columns is hidden, the others are numbered 1 and 2.
                j = j + 1
                colname = col1.Name
                If refreshcols Then
                    tabcol1 = FindCol(colname)
                    If tabcol1 Is Nothing Then tabcol1 = AddCol()
                Else
                    tabcol1 = AddCol()
                End If


                tabcol1.Colname = colname
                tabcol1.coltype = col1.type
                tabcol1.collen = col1.len_Renamed
                tabcol1.scale = col1.dscale
                tabcol1.coldesc = col1.Desc
                tabcol1.colno = j

                If setinsql Then
                    tabcol1.insql = False
                End If
                tabcol1.pkcol = False
                tabcol1.intab = True
                ' Setting intab True is what marks the column as still present for RedoCols.
                ' Columns not reached here stay False and are removed.
                tabcol1.Tab = Me

                tabcol1.HiddenCol = col1.HiddenCol
                Dim colfunc = column_function(vdb, col1, colname)
                If colfunc IsNot Nothing Then
                    tabcol1.DisplayFunc = colfunc.func
                    If tabcol1.DisplayFunc = ":" Then tabcol1.DisplayFunc = "" ' if column stands on its own, and it's typed :, ignore it rather than remember it
                    tabcol1.DisplayName = colfunc.asname
                    ' A display function that needs a table identifier forces the fixed
                    ' correlation name "z", set after the loop, so the function text has an alias
                    ' to refer to.
                    If colfunc.needs_tabid Then has_func = True
                End If
            Next

            If has_func Then
                varcorrel = "z"
            End If

        Catch ex As Exception
            wtname = "QTab.GetColsForTable"
            wtname_quoted = ""
            err_msg_simple(wtname, ex, wtname_quoted)
        End Try

    End Sub

    ''' <summary>
    ''' Fills list with either names or colno text and sets sorted_cols to the identity 1..n, then
    ''' lets do_sort reorder both together. The fourth do_sort argument is True when sorting by
    ''' colno. Slot 0 of both arrays is unused.
    ''' </summary>
    Private Sub build_sortlist(ByVal SortByName As Boolean, ByVal SortAsc As Boolean)

        On Error GoTo err_handler

        Dim ncols As Short = vcols.Count
        If ncols = 0 Then Exit Sub

        Dim times As Short
        ReDim sorted_cols(ncols)

        Dim list(ncols) As String
        Dim col As QTabCol
        For times = 1 To ncols
            col = vcols.Item(times)
            If SortByName Then
                list(times) = col.Colname
            Else
                list(times) = col.colno.ToString
            End If

            sorted_cols(times) = times
        Next

        Call do_sort(ncols, list, sorted_cols, Not SortByName, SortAsc)

        Exit Sub

err_handler:
        Dim msg As String = Err.Description
        Call err_msg_simple("tab_build_sortlist", msg, "")
        Err.Description = msg

    End Sub

    Public Function formatted_name() As String

        ' Uses the display TabName, so expressions appear truncated, and the raw correlation name
        ' rather than the formatted one.
        Return Me.TabName & " " & varcorrel

    End Function

    Public Sub RedoCols()
        Dim tabcol1 As QTabCol

        Try
            ' Clears intab on every column first. GetColsForTable sets it back for each column it
            ' still finds, so any column left False afterwards no longer exists.
            For Each tabcol1 In vcols
                tabcol1.intab = False
            Next tabcol1

            ' The previous flag is saved so it can be restored if the refresh fails to find the
            ' table. In that case columns, joins and where entries are left intact.
            Dim had_cols As Boolean = vgot_cols
            vgot_cols = False
            Call GetColsForTable(False, True, False)

            ' If the lookup did not complete, the columns are kept as they were.
            If Not vgot_cols Then
                vgot_cols = had_cols
                For Each tabcol1 In vcols
                    tabcol1.intab = True
                Next tabcol1
                Exit Sub
            End If

            Dim i As Short

            ' Deletion runs from the last index down because Remove by index shifts the later
            ' items.
            For i = vcols.Count To 1 Step -1
                tabcol1 = vcols.Item(i)
                If Not tabcol1.intab Then Me.DeleteCol(tabcol1)
            Next i

        Catch ex As Exception
            Call err_msg_simple("QTab.RedoCols", ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Removes the column from Cols by its key, which matches the key AddCol used. It then drops
    ''' join columns in this table's joins that reference the column. Any join of this table left
    ''' with no join columns, including one that already had none, is removed from QB.QJoins. Where
    ''' entries on the column are removed as well.
    ''' </summary>
    Public Sub DeleteCol(ByVal col As QTabCol)

        vcols.Remove(col.key)

        Dim i, j As Integer
        Dim join1 As QJoin
        Dim where1 As QWhere

        i = QB.QJoins.Count
        ' Both loops walk backwards so that removing an item by index does not skip the item that
        ' follows it.
        Do While i >= 1
            join1 = QB.QJoins.Item(i)
            If Equals(Me, join1.Table1) Or Equals(Me, join1.Table2) Then
                j = join1.JoinCols.Count
                Dim joincol1 As QJoinCol
                Do While j >= 1
                    joincol1 = join1.JoinCols.Item(j)
                    If Equals(joincol1.TabCol1, col) Or Equals(joincol1.TabCol2, col) Then
                        join1.JoinCols.Remove(j)
                    End If
                    j = j + -1
                Loop

                If join1.JoinCols.Count = 0 Then
                    QB.QJoins.Remove(i)
                End If
            End If
            i = i + -1
        Loop

        i = QB.QWheres.Count
        Do While i >= 1
            where1 = QB.QWheres.Item(i)
            If Equals(where1.tabcol, col) Then
                QB.QWheres.Remove(i)
            End If
            i = i + -1
        Loop

    End Sub

    ''' <summary>
    ''' Exact, case-sensitive name match against Cols. If nothing matches, the function falls
    ''' through and returns Nothing.
    ''' </summary>
    Public Function FindCol(ByVal colname As String) As QTabCol

        For Each c As QTabCol In vcols
            If c.Colname = colname Then
                Return c
            End If
        Next

        If dbug Then
            mod_trace("FindCol", "Column " & colname & " not found in table " & vartabname & " #cols=" & vcols.Count & " Deleted=" & Deleted.ToString, "", "", "", "", "", "", "")
        End If

    End Function

    ''' <summary>
    ''' Foreign keys are queried once per table, tracked by vgotfks, unless the option limits joins
    ''' to relationship-file entries. The FK step clears all joins, so it also resets vgotudrjoins
    ''' to force the relationship joins to be reloaded right after.
    ''' </summary>
    Public Sub GetAllJoinsForTable()

        On Error GoTo err_handler

        Dim newfile_time As String

        ' all bets are off with OpenEdge (Schema Holder approach)
        If Not vgotfks And Not opt.only_look_at_UDRs(db) Then
            vtabjoins.Clear()
            vgotudrjoins = False
            sql_getfks()
        End If

        ' Relationship joins are reloaded when they were never loaded or when the file's time has
        ' changed since the last load.
        newfile_time = FileTime(db.udr_filename)
        If Not vgotudrjoins Or newfile_time <> udr_file_time Then
            Call get_UDR_joins_for_table()
            udr_file_time = newfile_time
        End If

        Exit Sub

err_handler:
        Dim msg As String = Err.Description
        Call err_msg_simple("GetAllJoinsForTable", msg, "")
        Err.Description = msg

    End Sub

    Private Sub get_UDR_joins_for_table()

        On Error GoTo err_handler

        Dim MB As String = "get_UDR_joins_for_table"
        Dim pos As Short

        Dim udr_row, rowcol As Short
        Dim numrows As Short
        Dim udr1 As New udr_type
        Dim matched, un_reversed As Boolean

        Dim jntab As QTabJoin

        pos = 0
        numrows = 0
        matched = False
        un_reversed = False

        ' The flag is set before reading. Even if an error stops the read, GetAllJoinsForTable
        ' retries only after the file time changes, because its caller still records the new time.
        vgotudrjoins = True
        Dim tbjoin_count As Short = vtabjoins.Count
        ' Only previously loaded relationship entries are removed, working backwards. Database
        ' foreign-key joins stay in the collection.
        For udr_row = tbjoin_count To 1 Step -1
            jntab = vtabjoins.Item(udr_row)
            If jntab.join_source = "udr" Then
                vtabjoins.Remove(udr_row)
            End If
        Next

        numrows = udr_code.udr_open(db)

        ' udr_open returns the row count, which becomes the starting cursor for udr_read_one. The
        ' loop ends when udr_read_one returns True.
        pos = numrows

        Do While True
            If udr_code.udr_read_one(db, pos, udr1) Then Exit Do

            matched = udr_code.udr_check_match(db, tabname_quoted, udr1, un_reversed, udr1.tabfrom, udr1.tabto)

            ' A matching relationship is used when the database has no dbsysowner or when the
            ' relationship names the logged-on database.
            If matched And (Len(db.dbsysowner) = 0 Or udr1.database = db.logon_database) Then
                jntab = New QTabJoin(db)

                ' When the relationship reads from this table, the related table is tabto and the
                ' column pairs keep their order. When it is stored the other way round, the
                ' related table is tabfrom, each pair is swapped so this table's column comes
                ' first, and the join condition text is dropped.
                If un_reversed Then
                    jntab.rel_tabname = udr1.tabto
                    jntab.joinwhere = udr1.joinwhere

                    For rowcol = 1 To udr1.numcols
                        jntab.AddJoinCol(udr1.colsfrom(rowcol), udr1.colsto(rowcol))
                    Next rowcol
                Else

                    jntab.rel_tabname = udr1.tabfrom
                    jntab.joinwhere = ""

                    For rowcol = 1 To udr1.numcols
                        jntab.AddJoinCol(udr1.colsto(rowcol), udr1.colsfrom(rowcol))
                    Next rowcol
                End If

                jntab.tab = Me
                jntab.join_type = udr1.jtype
                jntab.udralias = udr1.udralias
                ' Relationships with no join type default to an inner join, the same type used for
                ' foreign-key joins.
                If jntab.join_type = "" Then jntab.join_type = "Inner"
                jntab.join_source = "udr"

                ' Duplicates already in the collection, whether from foreign keys or from earlier
                ' rows, are not added again.
                If Not udr_code.join_already_in_table(db, vtabjoins, jntab) Then
                    AddTabJoin(jntab)
                End If
            End If
        Loop

        If dbug = True Then Call mod_trace(MB, vartabname, "numjoins=" & vtabjoins.Count.ToString, "", "", "", "", "", "")

        Exit Sub

err_handler:
        Dim msg As String = Err.Description
        Call err_msg_simple(MB, msg, "")
        Err.Description = msg

    End Sub

    ''' <summary>
    ''' Treats a join as a duplicate when an existing join links the same table to the same related
    ''' name with identical column pairs, functions and operators in order. A join stored in the
    ''' mirrored direction also counts, with each pair compared crosswise. Returns False when
    ''' nothing matches.
    ''' </summary>
    Private Function join_already_in_table_unused(ByVal newTabJoin As QTabJoin) As Boolean
        On Error GoTo err_handler

        Dim DupTabJoin As QTabJoin
        Dim jcol1 As QTabJoinCol, jcol2 As QTabJoinCol
        Dim cnt1 As Integer


        For Each DupTabJoin In vtabjoins
            If Equals(DupTabJoin.tab, newTabJoin.tab) And DupTabJoin.rel_tabname = newTabJoin.rel_tabname Then
                If DupTabJoin.numcols <> newTabJoin.numcols Then GoTo GetNextJoin

                For cnt1 = 1 To newTabJoin.numcols
                    jcol1 = DupTabJoin.JoinCols.Item(cnt1)
                    jcol2 = newTabJoin.JoinCols.Item(cnt1)
                    If jcol1.colname <> jcol2.colname Then GoTo GetNextJoin
                    If jcol1.rel_colname <> jcol2.rel_colname Then GoTo GetNextJoin
                    If jcol1.func <> jcol2.func Then GoTo GetNextJoin
                    If jcol1.relfunc <> jcol2.relfunc Then GoTo GetNextJoin
                    If jcol1.joinop <> jcol2.joinop Then GoTo GetNextJoin
                Next
                Return True
            ElseIf DupTabJoin.tab.TabName = newTabJoin.rel_tabname And DupTabJoin.rel_tabname = newTabJoin.tab.TabName Then
                If DupTabJoin.numcols <> newTabJoin.numcols Then GoTo GetNextJoin

                For cnt1 = 1 To newTabJoin.numcols
                    jcol1 = DupTabJoin.JoinCols.Item(cnt1)
                    jcol2 = newTabJoin.JoinCols.Item(cnt1)
                    If jcol1.colname <> jcol2.rel_colname Then GoTo GetNextJoin
                    If jcol1.rel_colname <> jcol2.colname Then GoTo GetNextJoin
                    If jcol1.func <> jcol2.relfunc Then GoTo GetNextJoin
                    If jcol1.relfunc <> jcol2.func Then GoTo GetNextJoin
                    If jcol1.joinop <> jcol2.joinop Then GoTo GetNextJoin
                Next
                Return True
            End If
GetNextJoin:
        Next


        Exit Function
err_handler:
        Dim msg As String = Err.Description
        Call err_msg_simple("do_add_join", msg, "")
        Err.Description = msg

    End Function

    Private Sub sql_getfks()
        On Error GoTo err_handler

        Dim dependency As fkobj
        Dim num_deps As Short

        ' Set first so that repeated calls do not query again, even when the queries below raise
        ' an error.
        vgotfks = True

        ' --- Let's try get them.

        getODBCForeignKeys(db, Nothing, 3 _
                                           , varschema _
                                           , vtname _
                                           , "D" _
                                           , False _
                                           )

        ' do dependent info
        For Each dependency In f_keys
            Call add_tabjoin_from_fkey(dependency, "D")
        Next
        ' The dependent count is saved before the second query, so the trace can report dependent
        ' and parent counts separately.
        num_deps = f_keys.Count

        ' --- do parent information

        getODBCForeignKeys(db, Nothing, 3 _
                                           , varschema _
                                           , vtname _
                                           , "P" _
                                           , False _
                                           )

        For Each dependency In f_keys
            Call add_tabjoin_from_fkey(dependency, "P")
        Next

        If dbug Then
            Call mod_trace("sql_getfks", db.ToString, vartabname, varschema, vtname _
                                       , " dep=" & num_deps & " parent=" & f_keys.Count, "", "", "")
        End If

        Exit Sub

err_handler:
        Dim msg As String = Err.Description
        Call err_msg_simple("sql_getfks", msg, "")
        Err.Description = msg
    End Sub

    ''' <summary>
    ''' Turns one foreign key into a candidate join, always listing this table's column first in
    ''' each pair. With "D", this table is the parent: for example, a key from orders.customer_id to
    ''' this customers table gives related table orders and the pair (id, customer_id). With "P",
    ''' the related table is the parent and the pair is (customer_id, id).
    ''' </summary>
    Private Sub add_tabjoin_from_fkey(ByVal fk As fkobj, ByVal jtype As String)

        Dim tabjoin As QTabJoin = AddTabJoin()

        ' Only joins to a parent table are flagged as foreign-key joins.
        tabjoin.isfkjoin = jtype = "P"

        tabjoin.join_source = "dbs"
        tabjoin.tab = Me

        tabjoin.del_rule = fk.del_rule
        tabjoin.f_kname = fk.f_kname
        tabjoin.upd_rule = fk.upd_rule
        tabjoin.join_type = "Inner"

        If jtype = "D" Then
            tabjoin.rel_dbname = fk.fk_dbname
            tabjoin.rel_schema = fk.fk_schema
            tabjoin.rel_tname = fk.fk_tabname
            For Each col As fkcolobj In fk.cols
                tabjoin.AddJoinCol(col.pk_colname, col.fk_colname)
            Next
        Else
            tabjoin.rel_dbname = fk.pk_dbname
            tabjoin.rel_schema = fk.pk_schema
            tabjoin.rel_tname = fk.pk_tabname
            For Each col As fkcolobj In fk.cols
                tabjoin.AddJoinCol(col.fk_colname, col.pk_colname)
            Next

        End If

    End Sub

    Public Function AddTabJoin() As QTabJoin
        Dim join1 As New QTabJoin(db)
        ' Each join gets a fresh unique key, so adding the same relationship twice creates two
        ' entries unless the caller checks first.
        vtabjoins.Add(join1, GetUniqueId())
        AddTabJoin = join1
    End Function

    Public Sub AddTabJoin(ByVal TabJoin As QTabJoin)
        vtabjoins.Add(TabJoin, GetUniqueId())
    End Sub

    Public Function AddCol() As QTabCol


        Dim col1 As New QTabCol(QB)

        ' The column is keyed by its own key, which DeleteCol later uses to remove it.
        vcols.Add(col1, col1.key)
        AddCol = col1

    End Function

    Public ReadOnly Property SQLName() As String
        Get
            On Error GoTo err_handler
            SQLName = ""
            Dim db_name_in_sql As Boolean
            Dim corr, wtabname As String

            ' Qualification is forced by the query option. Otherwise the name is qualified only
            ' when the schema differs, ignoring case, from the logged-on user. For example, schema
            ' "SALES" with user "sales" stays unqualified. A missing schema or database also
            ' forces qualification.
            If QOpt.qual Then
                db_name_in_sql = True
            Else
                If Me.Schema IsNot Nothing And db IsNot Nothing Then
                    db_name_in_sql = Me.Schema.ToLower <> db.dbms_user.ToLower
                Else
                    db_name_in_sql = True
                End If
            End If

            ' In a WITH query, every table of that query is named by its WithID, and the
            ' expression and qualification branches are skipped.
            If QB.IsWith Then
                SQLName = WithID
            ElseIf Me.is_expression Then

                SQLName = "(" & varexpression & ")"

            Else
                ' With the MySQL qualify option on and no database set, the name is built against
                ' the logon database instead of being left unqualified.
                If opt.Qualify_MySQL_Tables.Item(db) And db.MySQLType And Me.dbname = "" Then
                    Dim not_wanted As Boolean = True
                    wtabname = get_tabname(db, "", vtname, not_wanted, db.logon_database, False, False, "")
                Else
                    If db_name_in_sql And Len(Me.TabName) > 0 Then
                        wtabname = tabname_quoted
                    Else
                        wtabname = get_tabname(db, "", vtname, True, dbname, False, False, "")
                    End If
                End If

                ' The chosen name is recased according to the query's table-name setting and
                ' trimmed.
                SQLName = Trim(docase(wtabname, QOpt.tabnames, False))
            End If

            corr = Correl_formatted()
            ' The correlation name is appended only when it is set and differs from the name
            ' itself, so "emp emp" is never produced.
            If corr <> "" And corr <> SQLName Then Return SQLName & " " & corr


            Return SQLName

err_handler:
            Dim msg As String = Err.Description
            Call err_msg_simple("gen_sql_tabname", msg, "")
            Err.Description = msg
            ' On error, returns whatever name text had been built before the failure, possibly
            ' empty.
            Return SQLName
        End Get
    End Property

    Friend Sub ApplyWithAliases()

        Try
            ' Assigns the comma-separated WITH column list to the columns by position. For
            ' example, "a,b" over three columns aliases the first two and leaves the third
            ' unchanged. Any error is ignored.
            If WithColList <> "" Then
                Dim parts = Module1.splitup_line_coll(WithColList, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                Dim col1ctr As Integer = 0

                For Each c As QTabCol In Cols
                    col1ctr = col1ctr + 1
                    If Not col1ctr > parts.Count Then c.AliasName = parts(col1ctr)
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub

    Public ReadOnly Property ColinfoErr() As String
        Get
            ColinfoErr = vcolinfo_err
        End Get
    End Property

    Public ReadOnly Property SQL() As String
        Get
            Return vsql
        End Get
    End Property

    Public Property servername() As String
        Get
            servername = varservername
        End Get
        Set(ByVal Value As String)
            varservername = Value
        End Set
    End Property

    Private vWithID As String
    Public Property WithID() As String
        Get
            Return vWithID
        End Get
        Set
            vWithID = Value
        End Set
    End Property

    Private vWithColList As String
    Public Property WithColList() As String
        Get
            Return vWithColList
        End Get
        Set
            vWithColList = Value
        End Set
    End Property

    ''' <summary>
    ''' Numbers visible columns 1, 2, 3 in collection order and gives hidden columns 0. For example,
    ''' a hidden second column yields 1, 0, 2.
    ''' </summary>
    Friend Sub SetColnoWithoutHidden()
        If havedonecolnohidden Then Exit Sub
        Dim ctr As Short

        For Each col As QTabCol In Cols
            If col.HiddenCol Then
                col.ColNoExclHidden = 0
            Else
                ctr = ctr + 1
                col.ColNoExclHidden = ctr
            End If
        Next
        havedonecolnohidden = True
    End Sub

    Friend Function NumColsNotHidden() As Short

        ' A stored value of 0 means the count is not yet known, so a table whose columns are all
        ' hidden is recounted on every call.
        If vnumcolsnothidden = 0 Then

            For Each c As QTabCol In Cols
                If c.HiddenCol = False Then
                    vnumcolsnothidden += 1
                End If
            Next
        End If
        Return vnumcolsnothidden

    End Function

    Public Overrides Function ToString() As String
        If IsExpression Then
            Return "(expression)"
        Else
            ' The result keeps a trailing space when no correlation name is set.
            Return vartabname & " " & varcorrel
        End If

    End Function

    Private got_cols As Boolean = False

    Private got_fks As Boolean = False

    Private got_pks As Boolean = False

    Private qual_tabname As String = ""

    Private Left_Renamed As Integer = 0

    Private Top As Integer = 0

    Private is_expression As Boolean

    Public ReadOnly Property IsExpression() As Boolean
        Get
            Return is_expression
        End Get
    End Property

    Public ReadOnly Property TabJoins() As Collection
        Get
            Return vtabjoins
        End Get
    End Property


    Public Property gotfks() As Boolean
        Get
            Return vgotfks
        End Get
        Set
            vgotfks = Value
        End Set
    End Property


    Public Property gotudrjoins() As Boolean
        Get
            Return vgotudrjoins
        End Get
        Set
            vgotudrjoins = Value
        End Set
    End Property

    Public Property gotpks() As Boolean
        Get
            Return vgotpks
        End Get
        Set
            vgotpks = Value
        End Set
    End Property

    Public Property genned() As Boolean
        Get
            Return vgenned
        End Get
        Set
            vgenned = Value
        End Set
    End Property

    ''' <summary>
    ''' Every table gets a unique key and empty join and column collections at construction, so Cols
    ''' and TabJoins are never Nothing when the other methods run.
    ''' </summary>
    Public Sub New(ByVal inqb As aqtQB)
        gotfks = False
        vkey = GetUniqueId()
        vgotpks = False
        vgenned = False
        vtabjoins = New Collection
        vcols = New Collection
        vgotudrjoins = False
        vcolinfo_err = ""
        vsql = ""
        Deleted = False
        udr_file_time = ""
        WithID = ""
        QB = inqb
    End Sub
End Class
