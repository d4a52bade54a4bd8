''' <summary>
''' The query builder's query: its tables (QTab), selected columns (QCol), joins (QJoin), where
''' and having conditions (QWhere) and the statement's other parts. InterpretSQL reads a SELECT
''' statement into it (through splitsql_queryinfo); GenSQL writes the statement back out.
''' Collections are 1-based Visual Basic Collections.
''' </summary>
Friend Class aqtQB
    ''' <summary>
    ''' Tables in the order they were added, keyed by each QTab's Key; from_clause writes them in
    ''' this order, and a second table with an existing Key makes Collection.Add throw.
    ''' </summary>
    Private vQTabs As New Collection
    ''' <summary>
    ''' Selected columns, including hidden ones (ShowCol False) that InterpretSQL adds for ORDER BY
    ''' items it cannot match; each is keyed by its QCol Key.
    ''' </summary>
    Private vQCols As New Collection
    Private vQJoins As New Collection
    Private vQWheres As New Collection
    Private vQParms As New Collection
    ''' <summary>
    ''' GROUP BY items as InterpretSQL read them. These can be QCol objects that are not in vQCols,
    ''' because unmatched GROUP BY items are created here only.
    ''' </summary>
    Private vGroupCols As New Collection
    ''' <summary>
    ''' The options object is shared with tables, their columns and conditions through the Qopt
    ''' setter, and kw reads its keywords_case.
    ''' </summary>
    Private vQopt As QOptions
    Private vqc As New QueryCommands
    Private vIsUnion As Boolean
    Private vIsWith As Boolean
    ''' <summary>
    ''' The WITH table expressions handed over by splitsql_queryinfo; table_from_text looks names up
    ''' here so that a WITH name becomes that expression as a table.
    ''' </summary>
    Private vWithExprs As Collection
    ''' <summary>
    ''' The raw ORDER BY text. While it is not empty, HasOrderByClause is True even if no column has
    ''' a SortOrder.
    ''' </summary>
    Private vorderby As String = ""

    ''' <summary>
    ''' The text that came before the statement. qc_from_comments scans it for aqt commands, and
    ''' GenSQL puts it back in front of the generated statement.
    ''' </summary>
    Public Comments As String = ""
    Public EndBit As String = ""
    Public SelBit As String = ""
    ''' <summary>
    ''' GenSQL writes this only when StmtType is "I".
    ''' </summary>
    Public IntoClause As String = ""
    ''' <summary>
    ''' Used only when StmtType is "O". Every "$sql" in it, matched without regard to case, is
    ''' replaced by the statement; without a placeholder, the wrapper goes on its own line before
    ''' the statement.
    ''' </summary>
    Public SQLWrapper As String = ""
    ''' <summary>
    ''' Statement kind: "S" select, "V" view, "O" wrapped, "I" into. InterpretSQL maps an empty kind
    ''' or "UNK" to "S".
    ''' </summary>
    Public StmtType As String = "S"
    Public table_positions As String = ""
    Public TopClauseText As String = ""
    ''' <summary>
    ''' InterpretSQL sets this whenever TopClauseText is not empty; GenSQL needs both the flag and
    ''' the text.
    ''' </summary>
    Public UseTopClause As Boolean
    Public viewname As String = ""
    ''' <summary>
    ''' When set and the view has columns, GenSQL adds the column list after the view name.
    ''' </summary>
    Public sql_gen_viewcols As Boolean
    ''' <summary>
    ''' True when the statement had GROUP BY text or splitsql_queryinfo reported a grouped query. In
    ''' GenSQL, with no GroupOrder set on any column, the grouping is derived from the selected
    ''' columns.
    ''' </summary>
    Public GroupBy As Boolean
    Public HasAllClause As Boolean
    Public HasDistinctClause As Boolean

    Public Sub New()
        vQopt = New QOptions
        ' With useAS on, GenSQL writes aliases as "expr AS alias" rather than "expr alias".
        vQopt.useAS = True
    End Sub

#Region " Collections "

    ''' <summary>
    ''' Returns the collection itself, so anything a caller adds or removes changes the query
    ''' directly, without the bookkeeping done by AddTable or DeleteTab.
    ''' </summary>
    Public ReadOnly Property QTabs() As Collection
        Get
            Return vQTabs
        End Get
    End Property

    Public ReadOnly Property QCols() As Collection
        Get
            Return vQCols
        End Get
    End Property

    Public ReadOnly Property QJoins() As Collection
        Get
            Return vQJoins
        End Get
    End Property

    Public ReadOnly Property QWheres() As Collection
        Get
            Return vQWheres
        End Get
    End Property

    ''' <summary>
    ''' The query parameter commands ("--aqt queryparm,...") found in the statement's comments.
    ''' </summary>
    Public ReadOnly Property QParms() As Collection
        Get
            Return vQParms
        End Get
    End Property

    ''' <summary>
    ''' Columns of the GROUP BY clause in its order, selected columns among them.
    ''' </summary>
    Public ReadOnly Property GroupCols() As Collection
        Get
            Return vGroupCols
        End Get
    End Property

    Public Property Qopt() As QOptions
        Get
            Return vQopt
        End Get
        Set(ByVal value As QOptions)
            ' The new options reach every table, each of that table's columns and every condition.
            ' QCol and QJoin objects are not updated here.
            vQopt = value
            For Each t As QTab In vQTabs
                t.QOpt = value
                For Each c As QTabCol In t.Cols
                    c.QOpt = value
                Next
            Next
            For Each w As QWhere In vQWheres
                w.QOpt = value
            Next
        End Set
    End Property

    Public ReadOnly Property qc() As QueryCommands
        Get
            ' The QueryCommands object created with the query; the getter always returns that same
            ' instance.
            Return vqc
        End Get
    End Property

    ''' <summary>
    ''' The selected columns in column order.
    ''' </summary>
    Public ReadOnly Property QColsSorted() As Collection
        Get
            ' The columns are copied into a list so that each can be paired with its original
            ' position ci for a stable sort.
            Dim l As New List(Of QCol)
            For Each c As QCol In vQCols
                l.Add(c)
            Next
            ' A ColOrder of 0 sorts as Short.MaxValue, so unnumbered columns go last; ties keep
            ' insertion order. For example, ColOrder 2, 0, 1 at positions 1, 2, 3 gives the third,
            ' then the first, then the second.
            Dim sorted = l.Select(Function(c, ci) New With {c, ci}).OrderBy(Function(sy) IIf(sy.c.ColOrder = 0, Short.MaxValue, sy.c.ColOrder)).ThenBy(Function(sy) sy.ci)
            ' A new Collection is returned, so removing from it leaves vQCols unchanged, but the
            ' QCol objects in it are the same objects.
            Dim r As New Collection
            For Each sx In sorted
                r.Add(sx.c)
            Next
            Return r
        End Get
    End Property

    ''' <summary>
    ''' The conditions in whereorder.
    ''' </summary>
    Public ReadOnly Property QWheresSorted() As Collection
        Get
            Dim l As New List(Of QWhere)
            For Each w As QWhere In vQWheres
                l.Add(w)
            Next
            Dim r As New Collection
            ' Sorted by whereorder, with ties kept in insertion order. A whereorder of 0 is not
            ' moved to the end, so it sorts before 1.
            For Each wq In l.Select(Function(wx, wi) New With {wx, wi}).OrderBy(Function(y) y.wx.whereorder).ThenBy(Function(y) y.wi)
                r.Add(wq.wx)
            Next
            Return r
        End Get
    End Property

#End Region

#Region " Flags "

    Public ReadOnly Property HasOrderByClause() As Boolean
        Get
            ' True for either the raw ORDER BY text or any column with a positive SortOrder.
            If vorderby <> "" Then Return True
            For Each c As QCol In vQCols
                If c.SortOrder > 0 Then Return True
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property IsUnion() As Boolean
        Get
            Return vIsUnion
        End Get
    End Property

    Public ReadOnly Property IsWith() As Boolean
        Get
            Return vIsWith
        End Get
    End Property

    ''' <summary>
    ''' One table, plain columns, no grouping, joins, union or other statement type.
    ''' </summary>
    Public ReadOnly Property IsSimpleQuery() As Boolean
        Get
            ' More than one table, a union, a WITH, grouping or DISTINCT each make the query not
            ' simple.
            If vQTabs.Count <> 1 Or vIsUnion Or vIsWith Or GroupBy Or HasDistinctClause Then Return False
            If StmtType <> "S" Then Return False
            For Each c As QCol In vQCols
                ' A column that is an expression (no TabCol) or that is wrapped in a function also
                ' rules it out.
                If c.TabCol Is Nothing Or c.Func <> "" Then Return False
            Next
            Return True
        End Get
    End Property

#End Region

#Region " Tables "

    ''' <summary>
    ''' Adds a table. spec is a QTabJoin (its related table is added), a table name or "(select
    ''' ...)" expression (then p2 is a flag), or the server name with p2 the database, p3 the
    ''' schema, p4 the table and p5 the correlation name. The table's columns are read from the
    ''' database. Returns Nothing when the table has no columns.
    ''' </summary>
    Public Function AddTable(ByVal db As AQTDatabase, ByVal spec As Object, Optional ByVal p2 As Object = Nothing,
                             Optional ByVal schema As String = "", Optional ByVal tname As String = "", Optional ByVal correl As String = "",
                             Optional ByVal setinsql As Boolean = True, Optional ByVal getcols As Boolean = True) As QTab
        ' The table keeps a reference back to this query.
        Dim t As New QTab(Me)
        Dim server As String = "", dbname As String = ""
        Try
            t.QOpt = vQopt
            t.db = db
            ' For a relation, the database, schema and name come from the related table; server
            ' stays empty and p2 is not used.
            If TypeOf spec Is QTabJoin Then
                Dim j As QTabJoin = CType(spec, QTabJoin)
                dbname = j.rel_dbname
                schema = j.rel_schema
                tname = j.rel_tname
            ElseIf TypeOf p2 Is Boolean OrElse p2 Is Nothing Then
                Dim s As String = Trim(CStr(spec))
                ' An expression table loses its outer brackets, gets its columns through
                ' GetColsForTable and is added even when no columns came back, unlike a named
                ' table.
                If s.StartsWith("(") Then
                    t.Expression = remove_enclosing_brackets(s)
                    t.Correl = correl
                    t.GetColsForTable(setinsql)
                    vQTabs.Add(t, t.Key)
                    Return t
                End If
                Dim c As String = "", n As String = ""
                ' split_tabname takes the schema, name, database and server out of the text, so
                ' any schema and tname passed in are overwritten.
                split_tabname(db, s, c, n, False, dbname, server)
                schema = c
                tname = n
            Else
                server = CStr(spec)
                dbname = CStr(p2)
            End If
            t.servername = server
            t.dbname = dbname
            t.Schema = schema
            t.tname = tname
            ' The two names differ only in the quoting flag passed to get_tabname.
            t.TabName = get_tabname(db, schema, tname, False, dbname, False, False, server)
            t.tabname_quoted = get_tabname(db, schema, tname, True, dbname, False, False, server)
            t.Correl = correl
            ' When both getcols and setinsql are False, the table is added without reading its
            ' columns and without the empty check.
            If getcols Or setinsql Then
                t.GetColsForTable(setinsql)
                ' A table with no columns is not added; table_from_text then builds a bare QTab
                ' itself.
                If t.Cols.Count = 0 Then Return Nothing
            End If
            vQTabs.Add(t, t.Key)
            Return t
        Catch ex As Exception
            err_msg_simple("aqtQB.AddTable", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes a table with its selected columns, joins and conditions.
    ''' </summary>
    Public Sub DeleteTab(ByVal tab As QTab)
        If tab Is Nothing Then Exit Sub
        ' Columns go first, because DeleteCol closes the sort and group gaps and renumbers the
        ' rest while the table is still in the query.
        DeleteAllColsForTable(tab)
        ' Each removal loop counts down so that removing item i does not shift the items still to
        ' be checked.
        For i As Integer = vQJoins.Count To 1 Step -1
            Dim j As QJoin = vQJoins(i)
            If j.Table1 Is tab Or j.Table2 Is tab Then vQJoins.Remove(i)
        Next
        For i As Integer = vQWheres.Count To 1 Step -1
            Dim w As QWhere = vQWheres(i)
            ' Conditions with no table column, such as the free-text ones InterpretSQL adds, are
            ' kept.
            If w.tabcol IsNot Nothing AndAlso w.tabcol.Tab Is tab Then vQWheres.Remove(i)
        Next
        For i As Integer = vQTabs.Count To 1 Step -1
            If vQTabs(i) Is tab Then vQTabs.Remove(i)
        Next
        ' Deleted is set for code that still holds this QTab after it leaves the query.
        tab.Deleted = True
    End Sub

    Public Sub SetTableCorrelid(ByVal tab As QTab, ByVal correl As String)
        If tab IsNot Nothing Then tab.Correl = correl
    End Sub

    ''' <summary>
    ''' Gives the tables correlation names when the query has more than one table (or always with
    ''' force): letters a, b, c... (tabid_opt 0), the first tabid_numchars characters of the table
    ''' name (1), or those plus its last tabid_numchars_end characters (2). Names already given
    ''' are kept; duplicates get a number.
    ''' </summary>
    Public Sub SetTableCorrelids(ByVal force As Boolean)
        If vQTabs.Count = 0 Then Exit Sub
        ' One table gets no correlation name unless force is set.
        If vQTabs.Count = 1 And Not force Then Exit Sub
        Dim used As New List(Of String)
        For Each t As QTab In vQTabs
            ' Names already in use are collected in lower case; the generated ids are lower case
            ' too, so the clash check ignores case.
            If t.Correl <> "" Then used.Add(LCase(t.Correl))
        Next
        Dim letter As Integer = 0
        For Each t As QTab In vQTabs
            If t.Correl <> "" Then Continue For
            ' With force and a single table, only an expression table gets an id; a named table is
            ' still skipped.
            If vQTabs.Count = 1 And Not t.IsExpression Then Continue For
            Dim id As String
            ' Expression tables take "x" as their base name.
            Dim n As String = IIf(t.IsExpression, "x", LCase(t.tname & ""))
            Select Case vQopt.tabid_opt
                Case 1
                    ' Option 1 takes the leading characters: "Orders" with tabid_numchars 3 gives
                    ' "ord". At least one character is taken even when the setting is 0.
                    id = Left(n, Math.Max(1, vQopt.tabid_numchars))
                Case 2
                    ' Option 2 adds the trailing characters: "Orders" with 3 leading and 2
                    ' trailing gives "ord" & "rs" = "ordrs".
                    id = Left(n, Math.Max(1, vQopt.tabid_numchars)) & Right(n, Math.Max(0, vQopt.tabid_numchars_end))
                Case Else
                    id = ""
            End Select
            ' Only lower-case letters, digits and underscores stay; "my-tab" becomes "mytab".
            id = System.Text.RegularExpressions.Regex.Replace(id, "[^a-z0-9_]", "")
            ' An empty id, or one not starting with a letter, takes the next free letter instead.
            ' The letter counter is shared across tables.
            If id = "" OrElse Not Char.IsLetter(id(0)) Then
                Do
                    ' Counter 0 to 25 gives "a" to "z", 26 gives "a1", 27 gives "b1" and 52 gives
                    ' "a2".
                    id = Chr(Asc("a") + (letter Mod 26)) & IIf(letter >= 26, CStr(letter \ 26), "")
                    letter += 1
                Loop While used.Contains(id)
            End If
            Dim base As String = id
            Dim k As Integer = 1
            ' A letter id already in use is avoided by the loop above, but a name-based id can
            ' still clash. It then gets a number from 2: with opt 1 and 3 characters, "orders" and
            ' "orderlines" become "ord" and "ord2".
            Do While used.Contains(id)
                k += 1
                id = base & k.ToString
            Loop
            used.Add(id)
            t.Correl = id
        Next
    End Sub

#End Region

#Region " Columns "

    Public Function AddCol(Optional ByVal col As QCol = Nothing) As QCol
        Dim c As New QCol(Me)
        ' A new QCol is built and the given one's values are copied into it, so the argument
        ' itself is not what gets stored.
        If col IsNot Nothing Then c.SetValue(col)
        ' An unnumbered column goes at the end: with three columns it gets ColOrder 4.
        If c.ColOrder = 0 Then c.ColOrder = vQCols.Count + 1
        ' The table column is flagged as used in the SQL. AddAllColsForTable sets TabCol after
        ' this call, so it flags the column itself.
        If c.TabCol IsNot Nothing Then c.TabCol.insql = True
        vQCols.Add(c, c.Key)
        Return c
    End Function

    Public Sub DeleteCol(ByVal col As QCol)
        If col Is Nothing Then Exit Sub
        ' Positions after this column's sort and group positions move up by one before it leaves.
        If col.SortOrder > 0 Then DecreaseSortorder(col.SortOrder)
        If col.GroupOrder > 0 Then DecreaseGrouporder(col.GroupOrder)
        For i As Integer = vQCols.Count To 1 Step -1
            If vQCols(i) Is col Then vQCols.Remove(i)
        Next
        ' The table column loses its insql flag only when its QueryCol is Nothing.
        If col.TabCol IsNot Nothing AndAlso col.TabCol.QueryCol Is Nothing Then col.TabCol.insql = False
        ' ColOrder is renumbered from 1 in the current sorted order: orders 1, 3, 4 after deleting
        ' 2 become 1, 2, 3.
        Dim n As Short = 0
        For Each c As QCol In QColsSorted
            n += 1
            c.ColOrder = n
        Next
    End Sub

    Public Sub AddAllColsForTable(ByVal tab As QTab, ByVal includehidden As Boolean)
        If tab Is Nothing Then Exit Sub
        For Each tc As QTabCol In tab.Cols
            ' Hidden columns are skipped unless asked for, and columns already in the SQL are
            ' skipped, so "*" after a named column does not add it twice.
            If tc.HiddenCol And Not includehidden Then Continue For
            If tc.insql Then Continue For
            Dim c As QCol = AddCol()
            c.TabCol = tc
            c.colname = tc.Colname
            ' The table column's display function and display name become the new column's
            ' function and alias when set.
            If tc.DisplayFunc <> "" Then c.Func = tc.DisplayFunc
            If tc.DisplayName <> "" Then c.asname = tc.DisplayName
            tc.insql = True
        Next
    End Sub

    Public Sub DeleteAllColsForTable(ByVal tab As QTab)
        ' Counts down because DeleteCol removes from vQCols. Each call also renumbers ColOrder.
        For i As Integer = vQCols.Count To 1 Step -1
            Dim c As QCol = vQCols(i)
            If c.TabCol IsNot Nothing AndAlso c.TabCol.Tab Is tab Then DeleteCol(c)
        Next
        ' Every column of the table is then unflagged, whatever DeleteCol decided for each.
        For Each tc As QTabCol In tab.Cols
            tc.insql = False
        Next
    End Sub

    ''' <summary>
    ''' A sort position was freed: the later sort positions move up by one.
    ''' </summary>
    Public Sub DecreaseSortorder(ByVal sortorder As Short)
        ' For example, SortOrder 1, 2, 3 after freeing 2 become 1, 2, with the old 3 now 2.
        ' Columns with SortOrder 0 are not touched.
        For Each c As QCol In vQCols
            If c.SortOrder > sortorder Then c.SortOrder -= 1
        Next
    End Sub

    Public Sub DecreaseGrouporder(ByVal grouporder As Short)
        For Each c As QCol In vQCols
            ' Same as DecreaseSortorder for GROUP BY positions.
            If c.GroupOrder > grouporder Then c.GroupOrder -= 1
        Next
    End Sub

#End Region

#Region " Joins "

    ''' <summary>
    ''' Adds a join: either a QJoin already made (first argument), or a new one between two tables
    ''' with its type ("Inner", "Left", ...) and source.
    ''' </summary>
    Public Function AddJoin(ByVal tab1 As Object, Optional ByVal tab2 As QTab = Nothing, Optional ByVal jointype As String = "Inner",
                            Optional ByVal joinsource As String = "") As QJoin
        Dim j As QJoin
        ' A QJoin already in the collection, compared by reference, is returned without being
        ' added again; any other QJoin object is added.
        If TypeOf tab1 Is QJoin Then
            j = CType(tab1, QJoin)
            For Each jj As QJoin In vQJoins
                If jj Is j Then Return j
            Next
        Else
            j = New QJoin
            j.Table1 = CType(tab1, QTab)
            j.Table2 = tab2
            ' An empty join type becomes "Inner".
            j.jointype = IIf(jointype = "", "Inner", jointype)
            j.joinsource = joinsource
        End If
        ' A join whose Key is already in the collection makes Collection.Add throw; this method
        ' has no handler.
        vQJoins.Add(j, j.Key)
        Return j
    End Function

    Public Sub DeleteJoin(ByVal join As QJoin)
        For i As Integer = vQJoins.Count To 1 Step -1
            If vQJoins(i) Is join Then vQJoins.Remove(i)
        Next
    End Sub

    ''' <summary>
    ''' Joins two columns: adds the pair to the join between their tables, or makes that join.
    ''' </summary>
    Public Sub sql_addjoin_onecol(ByVal col1 As QTabCol, ByVal col2 As QTabCol, ByVal jointype As String)
        If col1 Is Nothing Or col2 Is Nothing Then Exit Sub
        Dim j As QJoin = Nothing
        For Each jj As QJoin In vQJoins
            ' A join in either direction is reused. When it runs the other way, the two columns
            ' are swapped so that TabCol1 belongs to the join's Table1.
            If (jj.Table1 Is col1.Tab And jj.Table2 Is col2.Tab) Then
                j = jj
                Exit For
            End If
            If (jj.Table1 Is col2.Tab And jj.Table2 Is col1.Tab) Then
                j = jj
                Dim t As QTabCol = col1 : col1 = col2 : col2 = t
                Exit For
            End If
        Next
        ' With no join between the two tables yet, a new one is made with source "user".
        If j Is Nothing Then j = AddJoin(col1.Tab, col2.Tab, jointype, "user")
        Dim jc As QJoinCol = j.AddJoinCol()
        jc.TabCol1 = col1
        jc.TabCol2 = col2
        ' Pairs added this way always use "=".
        jc.JoinOp = "="
    End Sub

    ''' <summary>
    ''' True when the query joins the relation's table to the related table on its columns.
    ''' </summary>
    Public Function JoinIsInQuery(ByVal tj As QTabJoin) As Boolean
        If tj Is Nothing Then Return False
        For Each j As QJoin In vQJoins
            Dim other As QTab = Nothing
            ' tj.tab is the relation's own table; the other side of a join touching it is the
            ' candidate.
            If j.Table1 Is tj.tab Then other = j.Table2
            If j.Table2 Is tj.tab Then other = j.Table1
            ' Expression tables never match a related table.
            If other Is Nothing OrElse other.IsExpression Then Continue For
            If LCase(other.tname) <> LCase(tj.rel_tname) Then Continue For
            ' Only the table name and, when both are known, the schema are compared, ignoring
            ' case. The join's columns are not looked at.
            If tj.rel_schema <> "" And other.Schema <> "" And LCase(tj.rel_schema) <> LCase(other.Schema) Then Continue For
            Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Forgets the lines drawn for the joins; the window redraws them.
    ''' </summary>
    Public Sub RemoveAllJoinLines()
        For Each j As QJoin In vQJoins
            ' Only the references are cleared; the joins and their columns stay.
            j.JoinLine = Nothing
        Next
    End Sub

    Private Function join_condition(ByVal j As QJoin) As String
        Dim s As String = ""
        For Each jc As QJoinCol In j.JoinCols
            ' A side with no table column uses its Func text. A table column is formatted with its
            ' function through formatted_name.
            Dim c1 As String = IIf(jc.TabCol1 Is Nothing, jc.Func1, If(jc.TabCol1 IsNot Nothing, jc.TabCol1.formatted_name(jc.Func1), ""))
            Dim c2 As String = IIf(jc.TabCol2 Is Nothing, jc.Func2, If(jc.TabCol2 IsNot Nothing, jc.TabCol2.formatted_name(jc.Func2), ""))
            ' An empty operator means "=". "in" gets spaces around it, so that a column pair with
            ' "in" reads "a.x in b.y" and not "a.xinb.y".
            Dim op As String = IIf(jc.JoinOp = "", "=", jc.JoinOp)
            If LCase(op) = "in" Then op = " " & op & " "
            ' Pairs are joined with AND in keyword case, for example "a.id=b.aid and a.k=b.k".
            s = concat(s, c1 & op & c2, " " & kw("and") & " ")
        Next
        ' Extra ON terms follow the pairs, each either a QWhere's clause or plain text as read
        ' from the statement.
        If j.JoinWhere IsNot Nothing Then
            For Each w As Object In j.JoinWhere
                If TypeOf w Is QWhere Then
                    s = concat(s, CType(w, QWhere).GenWhereClause(), " " & kw("and") & " ")
                Else
                    s = concat(s, CStr(w), " " & kw("and") & " ")
                End If
            Next
        End If
        Return s
    End Function

#End Region

#Region " Where "

    Public Function AddWhere(Optional ByVal w As QWhere = Nothing) As QWhere
        If w Is Nothing Then w = New QWhere
        ' Every condition gets this query's options, including one passed in.
        w.QOpt = vQopt
        ' An unnumbered condition goes last: with two conditions it gets whereorder 3.
        If w.whereorder = 0 Then w.whereorder = vQWheres.Count + 1
        vQWheres.Add(w, w.Key)
        Return w
    End Function

    Public Sub DeleteWhere(ByVal w As QWhere)
        For i As Integer = vQWheres.Count To 1 Step -1
            If vQWheres(i) Is w Then vQWheres.Remove(i)
        Next
    End Sub

    ''' <summary>
    ''' The first condition on the column, or Nothing.
    ''' </summary>
    Public Function GetWhere(ByVal tc As QTabCol) As QWhere
        For Each w As QWhere In vQWheres
            ' This is the first condition in collection order, not in whereorder, and the match is
            ' by reference.
            If w.tabcol Is tc Then Return w
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The where (or with having, the having) conditions in order.
    ''' </summary>
    Public Function GetWhereColl(ByVal having As Boolean) As Collection
        Dim r As New Collection
        For Each w As QWhere In QWheresSorted
            ' Where and having conditions share one collection and are told apart only by their
            ' having flag.
            If w.having = having Then r.Add(w)
        Next
        Return r
    End Function

    ''' <summary>
    ''' The text of the where (or having) conditions, one a line, each after its and/or and with its
    ''' brackets; with numbers each line starts with its number. Commented-out conditions are left
    ''' out unless withnumbers. prefix goes before each line, indent spaces before that.
    ''' </summary>
    Public Function GenWhereText(ByVal db As AQTDatabase, ByVal withnumbers As Boolean, Optional ByVal indent As Integer = 0,
                                 Optional ByVal prefix As String = "", Optional ByVal having As Boolean = False) As String
        Dim s As String = ""
        Dim n As Integer = 0
        Dim first As Boolean = True
        For Each w As QWhere In GetWhereColl(having)
            ' n counts commented-out conditions too, so that numbers stay the same whether or not
            ' they are shown.
            n += 1
            If w.CommentedOut And Not withnumbers Then Continue For
            Dim line As String = ""
            ' The first line written gets no connector, even when earlier conditions were skipped
            ' as commented out.
            If Not first Then
                ' An empty prevop is written as "and".
                line = kw(IIf(w.prevop = "", "and", w.prevop)) & " "
            End If
            ' NOT is written here only for a condition with no table column.
            If w.opnot And w.tabcol Is Nothing Then line &= kw("not") & " "
            ' leftbrak 2 and rightbrak 0 give "((" before the clause and nothing after; negative
            ' counts write nothing.
            line &= New String("("c, Math.Max(0, CInt(w.leftbrak))) & w.GenWhereClause() & New String(")"c, Math.Max(0, CInt(w.rightbrak)))
            ' With numbers, a commented-out condition reads like "3: --and x = 1".
            If withnumbers Then line = n.ToString & ": " & IIf(w.CommentedOut, "--", "") & line
            ' Lines are joined by CRLF, and each starts with the indent spaces and then the
            ' prefix.
            s = concat(s, Space(indent) & prefix & line, vbCrLf)
            first = False
        Next
        Return s
    End Function

#End Region

#Region " CASE "

    ''' <summary>
    ''' Reads "CASE [expr] WHEN a THEN b ... [ELSE c] END" (or a bare column/expression) into a
    ''' QBCase, tying the expression to a query column when it names one.
    ''' </summary>
    Public Function interpret_case_clause(ByVal sql As String) As QBCase
        Dim qc As New QBCase
        Dim s As String = Trim(sql & "")
        Dim u As String = UCase(s)
        ' Text that is not a CASE is taken as a plain column or expression, and HasCaseExpression
        ' is True whether or not a column was found.
        If Not u.StartsWith("CASE") Then
            qc.HasCaseExpression = True
            find_column(s, qc.tab, qc.col, qc.func)
            Return qc
        End If
        ' Mid from 5 drops the leading four-letter keyword, and a trailing END is cut off, matched
        ' without regard to case.
        s = Trim(Mid(s, 5))
        If UCase(s).EndsWith("END") Then s = Trim(Left(s, Len(s) - 3))
        ' "CASE status WHEN 1 THEN 'a' ELSE 'b' END" gives the parts "status", "WHEN 1", "THEN
        ' 'a'" and "ELSE 'b'".
        Dim parts As List(Of String) = split_keywords(s, New String() {"WHEN", "THEN", "ELSE"})
        ' parts: [expr] , WHEN x, THEN y, ..., ELSE z
        Dim wc As QBCase.WhenClause = Nothing
        For Each p As String In parts
            Dim pu As String = UCase(p)
            ' Each WHEN opens a new clause; its THEN stays empty until a THEN part follows.
            If pu.StartsWith("WHEN ") Then
                wc = New QBCase.WhenClause
                wc.whenpart = Trim(Mid(p, 5))
                wc.thenpart = ""
                qc.whenclauses.Add(wc)
            ElseIf pu.StartsWith("THEN ") Then
                ' A THEN that comes before any WHEN is dropped.
                If wc IsNot Nothing Then wc.thenpart = Trim(Mid(p, 5))
            ElseIf pu.StartsWith("ELSE ") Then
                qc.elsepart = Trim(Mid(p, 5))
            ElseIf Trim(p) <> "" Then
                ' A non-keyword part is the CASE operand and is looked up as a column; a later one
                ' would overwrite an earlier one.
                find_column(Trim(p), qc.tab, qc.col, qc.func)
            End If
        Next
        ' A searched CASE has no operand, so col and func stay empty and the flag is False.
        qc.HasCaseExpression = (qc.col IsNot Nothing Or qc.func <> "")
        Return qc
    End Function

    ''' <summary>
    ''' Splits s before each of the keywords where they stand as words outside quotes and brackets.
    ''' </summary>
    Private Function split_keywords(ByVal s As String, ByVal keywords() As String) As List(Of String)
        Dim r As New List(Of String)
        Dim depth As Integer = 0
        Dim inq As Char = Nothing
        Dim start As Integer = 0
        ' Characters are scanned one by one: quoted text is skipped whole, and keywords count only
        ' at bracket depth 0.
        For i As Integer = 0 To s.Length - 1
            Dim ch As Char = s(i)
            ' Inside quotes, everything up to the same quote character is ignored. A doubled quote
            ' closes and reopens, so the state ends up the same.
            If inq <> Nothing Then
                If ch = inq Then inq = Nothing
                Continue For
            End If
            If ch = "'"c Or ch = """"c Then inq = ch : Continue For
            If ch = "("c Then depth += 1
            ' A stray ")" drives depth below 0, and no keyword after it is found.
            If ch = ")"c Then depth -= 1
            If depth <> 0 Then Continue For
            ' A keyword must start the text or follow whitespace, and must be followed by
            ' whitespace or the end, so "ELSEWHERE" does not split.
            If i > 0 AndAlso Not Char.IsWhiteSpace(s(i - 1)) Then Continue For
            For Each k As String In keywords
                If i + k.Length <= s.Length AndAlso String.Compare(s.Substring(i, k.Length), k, True) = 0 AndAlso
                   (i + k.Length = s.Length OrElse Char.IsWhiteSpace(s(i + k.Length))) Then
                    ' Each part runs up to the next keyword and is trimmed; empty text before the
                    ' first keyword is not added.
                    If i > start Then r.Add(s.Substring(start, i - start).Trim)
                    start = i
                    Exit For
                End If
            Next
        Next
        ' The last part is always added, so empty input gives one empty string.
        r.Add(s.Substring(start).Trim)
        Return r
    End Function

    ''' <summary>
    ''' Finds the query table column that the text (col, corr.col or func(col)) names. When a
    ''' function wraps it, func gets the text with ":" in the column's place.
    ''' </summary>
    Private Function find_column(ByVal text As String, ByRef tab As QTab, ByRef col As QTabCol, ByRef func As String) As Boolean
        ' All outputs are reset, so a failed lookup never leaves stale values.
        tab = Nothing : col = Nothing : func = ""
        Dim inner As String = text
        Dim p1 As Integer = InStr(text, "(")
        ' "upper(a.name)" gives inner "a.name". This needs a "(" somewhere and a ")" at the very
        ' end.
        If p1 > 0 And text.EndsWith(")") Then inner = Trim(Mid(text, p1 + 1, Len(text) - p1 - 1))
        Dim tc As QTabCol = find_tabcol(inner)
        ' For "round(price, 2)", inner "price, 2" contains a space and fails, so the first
        ' argument "price" is tried instead.
        If tc Is Nothing And inner <> text Then
            ' func(col, ...) : the first argument may be the column
            Dim first As String = Trim(text_before(inner, ","))
            tc = find_tabcol(first)
            If tc IsNot Nothing Then inner = first
        End If
        If tc Is Nothing Then
            ' When no column is found, the whole text goes into func and False is returned;
            ' set_col_from_text then treats it as an expression.
            func = text
            Return False
        End If
        col = tc
        tab = tc.Tab
        ' Only the first occurrence of the column text becomes ":": "round(price, 2)" gives func
        ' "round(:, 2)".
        If inner <> text Then func = Replace(text, inner, ":", 1, 1)
        Return True
    End Function

    ''' <summary>
    ''' The table column that a name ([correl.|table.|withname.]col, quoted or not) stands for, or
    ''' Nothing. A WITH table's columns go by the names of its WITH column list.
    ''' </summary>
    Private Function find_tabcol(ByVal name As String) As QTabCol
        Dim n As String = Trim(name)
        ' Text with a space or bracket is never a plain column name, so expressions give Nothing.
        If n = "" Or n.Contains(" ") Or n.Contains("(") Then Return Nothing
        Dim qual As String = ""
        ' Only the last dot splits the name: "db.s.t.col" gives qualifier "db.s.t" and name "col".
        Dim p As Integer = InStrRev(n, ".")
        If p > 0 Then
            qual = unquote(Left(n, p - 1))
            n = Mid(n, p + 1)
        End If
        n = unquote(n)
        For Each t As QTab In vQTabs
            If qual <> "" Then
                Dim tq As String = LCase(qual)
                Dim tqlast As String = tq
                If tq.Contains(".") Then tqlast = Mid(tq, InStrRev(tq, ".") + 1)
                ' The qualifier may be the correlation name, the full table name, the WITH name,
                ' or have its last part match tname; all comparisons are in lower case.
                If Not (LCase(t.Correl & "") = tq Or LCase(t.tname & "") = tqlast Or LCase(t.TabName & "") = tq Or LCase(t.WithID & "") = tq) Then Continue For
            End If
            For Each c As QTabCol In t.Cols
                ' The first table in table order with a matching column wins. In WITH queries a
                ' column's AliasName, when set, is used instead of its name.
                If String.Compare(IIf(vIsWith And c.AliasName & "" <> "", c.AliasName, c.Colname), n, True) = 0 Then Return c
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function unquote(ByVal s As String) As String
        s = Trim(s)
        ' One outer pair of double quotes, square brackets or backticks is removed.
        If s.Length >= 2 AndAlso ((s.StartsWith("""") And s.EndsWith("""")) Or (s.StartsWith("[") And s.EndsWith("]")) Or (s.StartsWith("`") And s.EndsWith("`"))) Then
            s = s.Substring(1, s.Length - 2)
        End If
        ' Inner quoted separators become plain dots: "[dbo].[t]" becomes "dbo.t".
        Return s.Replace(""".""", ".").Replace("].[", ".")
    End Function

#End Region

#Region " Interpret "

    ''' <summary>
    ''' Reads a statement into the query: splitsql_queryinfo splits it into its clauses, then the
    ''' tables (with their columns read from the database), the joins written with JOIN ... ON,
    ''' the select list, the where and having conditions, GROUP BY and ORDER BY become the query's
    ''' objects. Text the builder cannot take apart stays as expressions. quiet is accepted for
    ''' the callers and has no effect.
    ''' </summary>
    Public Sub InterpretSQL(ByVal db As AQTDatabase, ByVal sql As String, ByVal quiet As Boolean)
        Dim q As New query_info
        Try
            ' Everything read from an earlier statement is cleared first, so each call rebuilds
            ' the whole query.
            vQTabs.Clear() : vQCols.Clear() : vQJoins.Clear() : vQWheres.Clear() : vQParms.Clear() : vGroupCols.Clear()
            vorderby = ""
            If sql Is Nothing Then sql = ""
            If vQopt Is Nothing Then vQopt = New QOptions
            ' splitsql_queryinfo fills q with the statement's clauses, which the steps below turn
            ' into objects.
            splitsql_queryinfo(db, sql, q)

            Comments = q.Comments & ""
            EndBit = q.EndBit & ""
            SelBit = q.SelBit & ""
            TopClauseText = q.TopClauseText & ""
            ' A TOP clause read from the statement switches UseTopClause on.
            UseTopClause = TopClauseText <> ""
            HasDistinctClause = q.distinct
            HasAllClause = q.has_all_clause
            IntoClause = q.into & ""
            StmtType = IIf(q.stmt_type = "" Or q.stmt_type = "UNK", "S", q.stmt_type)
            SQLWrapper = q.wrapper & ""
            vIsUnion = q.is_union
            vIsWith = q.is_with
            vWithExprs = q.tabexpressions
            ' This must come after Comments is set, since it reads them.
            qc_from_comments()

            ' tables, and the joins written in the FROM clause
            interpret_tables(db, q.tablist)

            ' select list
            interpret_collist(q.collist)

            ' conditions
            Dim wtext As String = Trim(q.Where & "")
            ' A leading WHERE is removed only as a whole word: "where x=1" gives "x=1", while a
            ' word such as "whereas" is kept.
            If wtext.StartsWith("where", StringComparison.OrdinalIgnoreCase) AndAlso (wtext.Length = 5 OrElse Not Char.IsLetterOrDigit(wtext(5))) Then wtext = Trim(Mid(wtext, 6))
            ' The whole WHERE text becomes one condition; it is not split on AND.
            If wtext <> "" Then add_condition(wtext, False)
            If Trim(q.having) <> "" Then add_condition(q.having, True)

            ' group by
            GroupBy = Trim(q.group) <> "" Or q.groupquery
            If Trim(q.group) <> "" Then
                Dim g As Short = 0
                For Each item As String In splitup_line_coll(q.group, ",", True, True, True)
                    If item = "" Then Continue For
                    g += 1
                    ' An item that names no selected column becomes a new, hidden QCol. It is
                    ' stored only in vGroupCols, not in vQCols.
                    Dim c As QCol = match_col(item)
                    If c Is Nothing Then
                        c = New QCol(Me)
                        set_col_from_text(c, item)
                        c.ShowCol = False
                    End If
                    vGroupCols.Add(c)
                    ' GroupOrder is the item's position in the list, starting at 1.
                    c.GroupOrder = g
                Next
            End If

            ' order by
            If Trim(q.order) <> "" Then
                Dim o As Short = 0
                For Each item As String In splitup_line_coll(q.order, ",", True, True, True)
                    If item = "" Then Continue For
                    o += 1
                    Dim asc As Boolean = True
                    Dim t As String = item
                    ' "2 desc" gives asc False and t "2"; a trailing ASC is removed too.
                    If UCase(t).EndsWith(" DESC") Then
                        asc = False
                        t = Trim(Left(t, Len(t) - 5))
                    ElseIf UCase(t).EndsWith(" ASC") Then
                        t = Trim(Left(t, Len(t) - 4))
                    End If
                    Dim c As QCol = Nothing
                    ' A number within the column count picks that column in column order: "2" is
                    ' the second selected column. A number out of range goes to match_col.
                    If IsNumeric(t) AndAlso CInt(t) >= 1 AndAlso CInt(t) <= vQCols.Count Then
                        c = QColsSorted(CInt(t))
                    Else
                        c = match_col(t)
                    End If
                    ' An ORDER BY item that names no selected column becomes a hidden column added
                    ' to vQCols, unlike an unmatched GROUP BY item.
                    If c Is Nothing Then
                        c = AddCol()
                        set_col_from_text(c, t)
                        c.ShowCol = False
                    End If
                    c.SortOrder = o
                    c.SortAsc = asc
                Next
                ' The raw text is kept, so HasOrderByClause stays True.
                vorderby = q.order
            End If
        Catch ex As Exception
            ' An error leaves the query filled as far as the failing step.
            err_msg_simple("aqtQB.InterpretSQL", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The "--aqt queryparm/setparm" commands among the comments.
    ''' </summary>
    Private Sub qc_from_comments()
        If Comments = "" Then Exit Sub
        ' CRs are dropped and the text is split on LF, so CRLF and LF line ends both work.
        For Each l As String In Split(Replace(Comments, vbCr, ""), vbLf)
            Dim t As String = Trim(l)
            If t = "" Then Continue For
            If isaqtcomm(t) Then
                Dim cmd As String = LCase(get_aqtcomm_command(t))
                ' Only queryparm and setparm commands are kept, each stored as its trimmed comment
                ' line.
                If cmd = "queryparm" Or cmd = "setparm" Then vQParms.Add(t)
            End If
        Next
    End Sub

    Private Sub interpret_tables(ByVal db As AQTDatabase, ByVal tablist As String)
        If Trim(tablist & "") = "" Then Exit Sub
        ' Each comma item is a chain of JOINs, and its first table gets no join.
        For Each piece As String In splitup_line_coll(tablist, ",", True, True, True)
            If Trim(piece) = "" Then Continue For
            ' piece: t1 [a] [type] JOIN t2 [b] ON cond [type] JOIN ...
            Dim prev As QTab = Nothing
            Dim rest As String = Trim(piece)
            ' jtype is the type read before this table's JOIN; it starts as Inner for the first
            ' table.
            Dim jtype As String = "Inner"
            Do While rest <> ""
                ' The result is used as the 1-based position of " JOIN " in the upper-cased text,
                ' with 0 meaning no more joins.
                Dim p As Integer = findstring(AQTUcase(rest, True), 1, outlen, " JOIN ", True, "", False, "", False, False, False, False, True)
                Dim tabpart As String
                Dim nexttype As String = "Inner"
                If p = 0 Then
                    tabpart = rest
                    rest = ""
                Else
                    tabpart = Trim(Left(rest, p))
                    ' p + 6 skips the six characters of " JOIN ".
                    rest = Trim(Mid(rest, p + 6))
                    ' the join type words stand at the end of this part
                    Dim words() As String = tabpart.Split(" "c)
                    Dim cut As Integer = words.Length
                    ' Join-type words at the end belong to the next JOIN: "orders o LEFT OUTER"
                    ' leaves "orders o" and sets nexttype "Left". At least one word is always
                    ' kept.
                    Do While cut > 1
                        Dim w As String = UCase(words(cut - 1))
                        If w = "INNER" Or w = "OUTER" Or w = "LEFT" Or w = "RIGHT" Or w = "FULL" Or w = "CROSS" Then
                            ' INNER and OUTER leave the type as Inner; LEFT, RIGHT, FULL and CROSS
                            ' become "Left", "Right", "Full" and "Cross".
                            If w <> "OUTER" And w <> "INNER" Then nexttype = StrConv(w, VbStrConv.ProperCase)
                            cut -= 1
                        Else
                            Exit Do
                        End If
                    Loop
                    tabpart = String.Join(" ", words, 0, cut)
                End If
                ' split off ON condition
                Dim cond As String = ""
                ' The ON condition belongs to this table, because it followed its JOIN: "customers
                ' c ON c.id = o.cid" gives "customers c" and "c.id = o.cid".
                Dim po As Integer = findstring(UCase(tabpart), 1, outlen, " ON ", True, "", False, "", False, False, False, False, True)
                If po > 0 Then
                    cond = Trim(Mid(tabpart, po + 4))
                    tabpart = Trim(Left(tabpart, po))
                End If
                Dim t As QTab = table_from_text(db, tabpart)
                If t IsNot Nothing And prev IsNot Nothing Then
                    ' The join is first made with the previous table; Table1 is then reset to the
                    ' table that the ON condition actually names.
                    Dim j As QJoin = AddJoin(prev, t, jtype, "sql")
                    j.Table1 = find_join_table(cond, t, prev)
                    If cond <> "" Then add_join_condition(j, cond, t)
                End If
                ' When no table comes back, prev stays, so the next table joins to the one before.
                If t IsNot Nothing Then prev = t
                jtype = nexttype
            Loop
        Next
    End Sub

    ''' <summary>
    ''' The table that the ON condition joins t to: the one (other than t) its column names refer
    ''' to first, else the previous table.
    ''' </summary>
    Private Function find_join_table(ByVal cond As String, ByVal t As QTab, ByVal prev As QTab) As QTab
        ' The condition is split on AND, "=", "<" and ">", and each piece is tried as a column.
        ' With t customers, "c.id = o.cid" gives the orders table through "o.cid".
        For Each part As String In System.Text.RegularExpressions.Regex.Split(cond, "\s+and\s+|=|<|>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim tc As QTabCol = find_tabcol(Trim(part))
            If tc IsNot Nothing AndAlso tc.Tab IsNot t Then Return tc.Tab
        Next
        Return prev
    End Function

    Private Sub add_join_condition(ByVal j As QJoin, ByVal cond As String, ByVal t As QTab)
        For Each part As String In System.Text.RegularExpressions.Regex.Split(cond, "\s+and\s+", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' The operator is matched at the first position where one fits, with two-character
            ' operators tried before single ones, so "a>=b" gives "a", ">=" and "b".
            Dim m = System.Text.RegularExpressions.Regex.Match(part, "^\s*(.+?)\s*(<>|!=|>=|<=|=|<|>)\s*(.+?)\s*$")
            Dim c1 As QTabCol = Nothing, c2 As QTabCol = Nothing
            If m.Success Then
                c1 = find_tabcol(m.Groups(1).Value)
                c2 = find_tabcol(m.Groups(3).Value)
            End If
            If c1 IsNot Nothing And c2 IsNot Nothing Then
                ' The pair is ordered so that the new table t's column comes second: "c.id =
                ' o.cid" with t customers stores o.cid then c.id.
                If c1.Tab Is t And c2.Tab IsNot t Then
                    Dim x As QTabCol = c1 : c1 = c2 : c2 = x
                End If
                Dim jc As QJoinCol = j.AddJoinCol()
                jc.TabCol1 = c1
                jc.TabCol2 = c2
                jc.JoinOp = m.Groups(2).Value
            Else
                ' A term that is not column-operator-column, such as "c.active = 1", is kept as
                ' text in JoinWhere.
                j.JoinWhere.Add(Trim(part))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the table that "name [AS] correl" or "(select ...) correl" names.
    ''' </summary>
    Private Function table_from_text(ByVal db As AQTDatabase, ByVal text As String) As QTab
        Dim s As String = Trim(text)
        Dim correl As String = ""
        If s.StartsWith("(") Then
            Dim depth As Integer = 0, i As Integer
            ' The scan stops at the bracket that closes the first one; the text after it is the
            ' correlation name, with an optional AS.
            For i = 0 To s.Length - 1
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then depth -= 1
                If depth = 0 Then Exit For
            Next
            ' If the brackets never close, i ends at the length, the whole text becomes the
            ' expression and the correlation name is empty.
            Dim expr As String = s.Substring(0, Math.Min(i + 1, s.Length))
            correl = Trim(s.Substring(Math.Min(i + 1, s.Length)))
            If UCase(correl).StartsWith("AS ") Then correl = Trim(Mid(correl, 4))
            Return AddTable(db, expr, True, "", "", correl)
        End If
        ' The name is a run of quoted parts or non-space characters, followed by an optional "[AS]
        ' correl": "dbo.orders AS o" gives "dbo.orders" and "o". Text that does not fit is taken
        ' whole as the name.
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "^((?:""[^""]*""|\[[^\]]*\]|`[^`]*`|[^\s""\[`])+)(?:\s+(?:as\s+)?(\S+))?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim name As String = s
        If m.Success Then
            name = m.Groups(1).Value
            correl = m.Groups(2).Value
        End If
        ' a name of the WITH clause is its table expression, known by that name
        If vIsWith And vWithExprs IsNot Nothing Then
            For Each w As QWith In vWithExprs
                ' WITH names are compared without regard to case; the first match becomes an
                ' expression table carrying the WITH name and its column list aliases.
                If StrComp(w.AliasName, name, CompareMethod.Text) <> 0 Then Continue For
                Dim tw As QTab = AddTable(db, "(" & w.Expression & ")", True, "", "", correl)
                If tw IsNot Nothing Then tw.WithID = w.AliasName : tw.WithColList = w.collist : tw.ApplyWithAliases()
                ' The result is returned even when AddTable gave Nothing.
                Return tw
            Next
        End If
        Dim c As String = "", n As String = "", d As String = "", srv As String = ""
        split_tabname(db, name, c, n, True, d, srv)
        Dim t As QTab = AddTable(db, srv, d, c, n, correl, True, True)
        ' A table whose columns could not be read is still kept, with no columns, and the name as
        ' written is used for both its plain and quoted forms.
        If t Is Nothing Then
            ' keep the table in the query even when its columns could not be read
            t = New QTab(Me)
            t.QOpt = vQopt
            t.db = db
            t.servername = srv : t.dbname = d : t.Schema = c : t.tname = n
            t.TabName = name
            t.tabname_quoted = name
            t.Correl = correl
            vQTabs.Add(t, t.Key)
        End If
        ' In a WITH statement every named table gets its name as WithID, so find_tabcol can match
        ' that name as a qualifier.
        If vIsWith Then t.WithID = name
        Return t
    End Function

    Private Sub interpret_collist(ByVal collist As String)
        If Trim(collist & "") = "" Then Exit Sub
        For Each item As String In splitup_line_coll(collist, ",", True, True, True)
            Dim s As String = Trim(item)
            If s = "" Then Continue For
            ' "*" adds every non-hidden column of every table read so far that is not already in
            ' the SQL.
            If s = "*" Then
                For Each t As QTab In vQTabs
                    AddAllColsForTable(t, False)
                Next
                Continue For
            End If
            If s.EndsWith(".*") Then
                ' For "o.*" the qualifier is compared in lower case with the correlation name,
                ' tname and TabName.
                Dim qual As String = LCase(unquote(Left(s, Len(s) - 2)))
                For Each t As QTab In vQTabs
                    If LCase(t.Correl & "") = qual Or LCase(t.tname & "") = qual Or LCase(t.TabName & "") = qual Then AddAllColsForTable(t, False)
                Next
                Continue For
            End If
            Dim c As QCol = AddCol()
            set_col_from_text(c, s)
            c.ShowCol = True
        Next
    End Sub

    ''' <summary>
    ''' Fills a column from "expr [[AS] alias]": a table column (maybe inside a function) or an
    ''' expression.
    ''' </summary>
    Private Sub set_col_from_text(ByVal c As QCol, ByVal s As String)
        Dim expr As String = s
        Dim asname As String = ""
        ' A trailing alias is split off when one follows: "o.id AS order_id" gives "o.id" and
        ' "order_id", and "sum(x) total" gives "sum(x)" and "total".
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "^(.*?)\s+(?:as\s+)?(""[^""]*""|\[[^\]]*\]|`[^`]*`|[A-Za-z_][\w$#]*)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        If m.Success Then
            Dim e As String = m.Groups(1).Value.Trim
            Dim a As String = m.Groups(2).Value
            ' an alias follows a complete expression only (not "case ... end" ends, not operators)
            If e <> "" AndAlso brackets_balanced(e) AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(e, "([+\-*/|,=<>]|\b(case|when|then|else|and|or|not|distinct|as))$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) AndAlso
               UCase(a) <> "END" Then
                expr = e
                asname = unquote(a)
            End If
        End If
        Dim tab As QTab = Nothing, tc As QTabCol = Nothing, func As String = ""
        ' A column, bare or in a function, is linked to its table column and flagged for the SQL;
        ' other text becomes an expression named by its alias or by itself.
        If find_column(expr, tab, tc, func) Then
            c.TabCol = tc
            c.colname = tc.Colname
            c.Func = func
            tc.insql = True
        Else
            c.TabCol = Nothing
            c.colname = IIf(asname <> "", asname, expr)
            c.Expression = expr
        End If
        ' The alias is kept in both cases.
        c.asname = asname
    End Sub

    Private Shared Function brackets_balanced(ByVal s As String) As Boolean
        Dim d As Integer = 0
        ' Only the net count is checked, so ")(" counts as balanced.
        For Each ch As Char In s
            If ch = "("c Then d += 1
            If ch = ")"c Then d -= 1
        Next
        Return d = 0
    End Function

    ''' <summary>
    ''' The selected column that a GROUP BY or ORDER BY item names: by alias, expression or column.
    ''' </summary>
    Private Function match_col(ByVal item As String) As QCol
        Dim t As String = Trim(item)
        For Each c As QCol In vQCols
            ' An alias match comes first, so "ORDER BY total" finds "sum(x) total".
            If c.asname <> "" AndAlso String.Compare(c.asname, unquote(t), True) = 0 Then Return c
        Next
        For Each c As QCol In vQCols
            ' Next comes an expression column whose text matches, ignoring case.
            If c.TabCol Is Nothing AndAlso String.Compare(Trim(c.Expression & ""), t, True) = 0 Then Return c
        Next
        Dim tc As QTabCol = find_tabcol(t)
        If tc IsNot Nothing Then
            For Each c As QCol In vQCols
                ' Last, a table column selected without a function; "name" does not match
                ' "upper(name)".
                If c.TabCol Is tc And c.Func = "" Then Return c
            Next
        End If
        Return Nothing
    End Function

    Private Sub add_condition(ByVal text As String, ByVal having As Boolean)
        Dim w As New QWhere
        w.value1 = Trim(text)
        w.having = having
        ' Each condition read from the statement is joined with "and".
        w.prevop = "and"
        AddWhere(w)
    End Sub

#End Region

#Region " Generate "

    Private Function kw(ByVal s As String) As String
        ' Keywords are cased as the options' keywords_case says.
        Return docase(s, vQopt.keywords_case, False)
    End Function

    ''' <summary>
    ''' The statement: comments, then SELECT [ALL|DISTINCT] [top] columns [INTO ...] FROM tables
    ''' and joins, WHERE, GROUP BY, HAVING, ORDER BY and the end text; wrapped as a view ("V"), in
    ''' the wrapper ("O"). indent is put before every line.
    ''' </summary>
    Public Function GenSQL(ByVal db As AQTDatabase, ByVal indent As String) As String
        ' Each clause starts on a new line followed by the indent.
        Dim nl As String = vbCrLf & indent
        Dim sql As String = ""
        Try
            numtabs = CShort(vQTabs.Count)
            ' select list
            Dim cols As String = ""
            Dim viewcols As String = ""
            For Each c As QCol In QColsSorted
                ' Hidden columns, such as those added for ORDER BY, stay out of the select list.
                If Not c.ShowCol Then Continue For
                Dim e As String = col_sql(c)
                Dim a As String = c.asname & ""
                ' An alias is written when it differs from the column name, or the column has a
                ' function, or it is an expression. "name" aliased as "name" gets no alias.
                If a <> "" And a <> c.colname Or (a <> "" And c.Func <> "") Or (a <> "" And c.TabCol Is Nothing) Then
                    ' Without useAS, only a space separates expression and alias; the alias goes
                    ' through format_col_name.
                    e = e & IIf(vQopt.useAS, " " & kw("as") & " ", " ") & format_col_name(db, a)
                End If
                cols = concat(cols, e, ", ")
                ' The view column list uses each alias, or else the column name, without
                ' formatting.
                viewcols = concat(viewcols, IIf(a <> "", a, c.colname), ", ")
            Next
            ' With no shown columns the select list is "*".
            If cols = "" Then cols = "*"

            sql = kw("select") & " "
            ' DISTINCT is written before ALL, and both can appear.
            If HasDistinctClause Then sql &= kw("distinct") & " "
            If HasAllClause Then sql &= kw("all") & " "
            If UseTopClause And TopClauseText <> "" Then sql &= kw("top") & " " & TopClauseText & " "
            If SelBit <> "" Then sql &= SelBit & " "
            sql &= cols
            If StmtType = "I" And IntoClause <> "" Then sql &= nl & kw("into") & " " & IntoClause

            ' from
            If vQTabs.Count > 0 Then sql &= nl & kw("from") & " " & from_clause(nl)

            Dim where As String = GenWhereText(db, False, 0, "", False)
            ' Continuation lines get two more spaces: "where a = 1", then "  and b = 2".
            If where <> "" Then sql &= nl & kw("where") & " " & Replace(where, vbCrLf, nl & "  ")

            Dim group As String = ""
            If GroupBy Then
                Dim gl As New List(Of QCol)
                ' Grouped columns come from the selected ones and then from the GROUP BY items not
                ' selected, ordered by GroupOrder.
                For Each c As QCol In vQCols
                    If c.GroupOrder > 0 Then gl.Add(c)
                Next
                For Each c As QCol In vGroupCols
                    If c.GroupOrder > 0 And Not gl.Contains(c) Then gl.Add(c)
                Next
                For Each c As QCol In gl.OrderBy(Function(x) x.GroupOrder)
                    group = concat(group, col_sql(c), ", ")
                Next
                ' For "select dept, count(*)" with grouping on and no GroupOrder set, this gives
                ' "group by dept".
                If group = "" Then
                    ' group by every selected column that is not an aggregate
                    For Each c As QCol In QColsSorted
                        If c.ShowCol AndAlso Not is_aggregate(col_sql(c)) Then group = concat(group, col_sql(c), ", ")
                    Next
                End If
                If group <> "" Then sql &= nl & kw("group by") & " " & group
            End If

            Dim having As String = GenWhereText(db, False, 0, "", True)
            ' Having lines are indented like the where lines.
            If having <> "" Then sql &= nl & kw("having") & " " & Replace(having, vbCrLf, nl & "  ")

            Dim order As String = ""
            Dim sl As New List(Of QCol)
            For Each c As QCol In vQCols
                If c.SortOrder > 0 Then sl.Add(c)
            Next
            For Each c As QCol In sl.OrderBy(Function(x) x.SortOrder)
                Dim e As String
                ' With ordnames 0 the expression is used. Otherwise a shown column's alias is used
                ' when it has one, and hidden columns always use the expression.
                If c.ShowCol And vQopt.ordnames = 0 Then
                    e = col_sql(c)
                ElseIf c.ShowCol And c.asname <> "" Then
                    e = format_col_name(db, c.asname)
                Else
                    e = col_sql(c)
                End If
                If Not c.SortAsc Then e &= " " & kw("desc")
                order = concat(order, e, ", ")
            Next
            If order <> "" Then sql &= nl & kw("order by") & " " & order

            ' The end text comes after ORDER BY.
            If EndBit <> "" Then sql &= nl & EndBit

            ' the WITH clause: each table expression by its name and column list
            Dim withs As String = ""
            For Each t As QTab In vQTabs
                ' Each WITH expression table is written as "name (cols) as (expr)"; the list is
                ' then put before the SELECT.
                If vIsWith And t.IsExpression And t.WithID <> "" Then withs = concat(withs, t.WithID & IIf(t.WithColList <> "", " (" & t.WithColList & ")", "") & " " & kw("as") & " (" & t.Expression & ")", ", ")
            Next
            If withs <> "" Then sql = kw("with") & " " & withs & nl & sql

            Select Case StmtType
                Case "V"
                    ' Without a view name, a view statement stays a plain SELECT. With columns it
                    ' reads "create view v (a, b) as", followed by the select.
                    If viewname <> "" Then
                        sql = kw("create view") & " " & viewname & IIf(sql_gen_viewcols And viewcols <> "", " (" & viewcols & ")", "") & " " & kw("as") & nl & sql
                    End If
                Case "O"
                    If SQLWrapper <> "" Then
                        If InStr(SQLWrapper, "$sql", CompareMethod.Text) > 0 Then
                            ' A count of -1 replaces every "$sql" in the wrapper.
                            sql = Replace(SQLWrapper, "$sql", sql, 1, -1, CompareMethod.Text)
                        Else
                            sql = SQLWrapper & nl & sql
                        End If
                    End If
            End Select

            ' The comments go first, with their trailing line ends cut, followed by a CRLF and the
            ' indent.
            If Comments <> "" Then sql = Comments.TrimEnd(vbCr, vbLf) & vbCrLf & indent & sql
            ' The indent is also put before the first line, so it lines up with the others.
            Return indent & sql
        Catch ex As Exception
            err_msg_simple("aqtQB.GenSQL", ex.Message, "")
            ' On error, the part built so far is returned.
            Return sql
        End Try
    End Function

    Private Shared Function is_aggregate(ByVal e As String) As Boolean
        ' Only an aggregate call at the start counts: "sum(x) + 1" matches, "1 + sum(x)" does not.
        Return System.Text.RegularExpressions.Regex.IsMatch(e, "^\s*(count|sum|min|max|avg|stddev\w*|variance|var_\w+|listagg|string_agg|group_concat)\s*\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Function col_sql(ByVal c As QCol) As String
        ' A table column is formatted with its function; a function with no expression is used as
        ' it stands; otherwise the expression is used, or "" when there is none.
        If c.TabCol IsNot Nothing Then Return c.TabCol.formatted_name(c.Func)
        If c.Func <> "" And c.Expression = "" Then Return c.Func
        Return c.Expression & ""
    End Function

    ''' <summary>
    ''' The tables: each table joined to tables before it is written as "type JOIN t ON ...", the
    ''' rest separated by commas.
    ''' </summary>
    Private Function from_clause(ByVal nl As String) As String
        Dim done As New List(Of QTab)
        Dim usedjoins As New List(Of QJoin)
        Dim s As String = ""
        ' Each table not written yet starts a new comma-separated item, and the loop below then
        ' adds every table joined to it.
        For Each t As QTab In vQTabs
            If done.Contains(t) Then Continue For
            If s <> "" Then s &= ", "
            s &= t.SQLName
            done.Add(t)
            ' add every table joined to the tables written so far
            Dim added As Boolean = True
            ' Passes over the joins repeat until one adds nothing, so chains like a-b, b-c come
            ' out in any join order.
            Do While added
                added = False
                For Each j As QJoin In vQJoins
                    If usedjoins.Contains(j) Then Continue For
                    Dim other As QTab = Nothing
                    If done.Contains(j.Table1) And Not done.Contains(j.Table2) Then other = j.Table2
                    If done.Contains(j.Table2) And Not done.Contains(j.Table1) Then other = j.Table1
                    ' A join whose tables are both written, or neither, is passed over in this
                    ' pass.
                    If other Is Nothing Then
                        If done.Contains(j.Table1) And done.Contains(j.Table2) And Not usedjoins.Contains(j) Then
                            ' both tables already written: the condition goes to the last join's ON
                            Continue For
                        End If
                        Continue For
                    End If
                    Dim jt As String = j.jointypefull
                    ' With customers LEFT JOIN orders, if orders was written first the text reads
                    ' "orders right outer join customers", so the direction is swapped.
                    If j.Table2 Is done(0) And other Is j.Table1 Then
                        If UCase(j.jointype) = "LEFT" Then jt = "Right Outer" Else If UCase(j.jointype) = "RIGHT" Then jt = "Left Outer"
                    End If
                    If jt = "0 Outer" Or jt = "" Then jt = "Inner"
                    Dim cond As String = join_condition(j)
                    ' conditions of further joins between tables already written
                    For Each j2 As QJoin In vQJoins
                        If j2 Is j Or usedjoins.Contains(j2) Then Continue For
                        If (j2.Table1 Is other And done.Contains(j2.Table2)) Or (j2.Table2 Is other And done.Contains(j2.Table1)) Then
                            cond = concat(cond, join_condition(j2), " " & kw("and") & " ")
                            usedjoins.Add(j2)
                        End If
                    Next
                    ' The type goes through kw in lower case with " join", for example "left outer
                    ' join".
                    s &= nl & "  " & kw(LCase(jt) & " join") & " " & other.SQLName
                    If cond <> "" Then
                        s &= " " & kw("on") & " " & cond
                    ElseIf UCase(j.jointype) <> "CROSS" Then
                        ' A non-cross join with no condition gets "on 1=1".
                        s &= " " & kw("on") & " 1=1"
                    End If
                    usedjoins.Add(j)
                    done.Add(other)
                    ' The new table joins done, so later joins in this and the next passes can
                    ' attach to it.
                    added = True
                Next
            Loop
        Next
        Return s
    End Function

#End Region

End Class
