' Converts between ODBC column type codes and type names, and fills a tree view or an Xceed grid
' with object lists taken from a query or a prebuilt collection. Type lookups go through the
' database group's ODBC_ColTypes list and fall back to fixed prefix rules. The display routines
' share one pattern: set the wait cursor, clear any caller collection, run do_sql_new to get a
' query object, fetch at most about DLIM rows, then fall into a common exit block. That block
' closes the query, restores the cursor and reports through the ByRef counters, procok and the
' shared errmsg.
Option Strict Off
Option Explicit On

Imports AqtPlugin1
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Xceed.Chart.Core.Styles
Imports Xceed.Chart.Core.Enums
Imports System.Net.Mail
Imports aqtdbinterface
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.BackStageView
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports AqtPlugin2
Imports Microsoft.Win32

Partial Module Module1

    ''' <summary>
    ''' Finds the first ODBC_ColTypes entry whose Name matches s, ignoring case, and returns its
    ''' dtype. A matched dtype of zero becomes SQL_CHAR unless return_zero_if_not_found is True. The
    ''' flag has no effect on names that match no entry; those fall through to the prefix rules
    ''' below.
    ''' </summary>
    Public Function col_type_rev(ByRef dbg As AQTDBGroup, ByVal s As String, Optional ByRef return_zero_if_not_found As Boolean = False) As Short
        Dim c As ODBC_ColType
        Dim rv As Short
        For Each c In dbg.ODBC_ColTypes
            If StrComp(c.Name, s, CompareMethod.Text) = 0 Then
                rv = c.dtype
                If rv = 0 Then
                    If Not return_zero_if_not_found Then
                        rv = SQL_CHAR
                    End If
                End If
                Return rv
            End If

        Next c
        ' Prefix fallback: "CHARACTER" gives Left = "CHAR", which yields SQL_CHAR, and "timestamp"
        ' yields SQL_ROW_UPDATES. Left returns the whole string when it is shorter than the
        ' prefix, so "ch" matches nothing and takes the default.
        If StrComp("char", Left(s, 4), CompareMethod.Text) = 0 Then
            rv = SQL_CHAR
        ElseIf StrComp("timest", Left(s, 6), CompareMethod.Text) = 0 Then
            rv = SQL_ROW_UPDATES
        Else
            If dbug Then
                Call mod_trace("col_type_rev", "unrecognised data type", s, "", "", "", "", "", "")
            End If
            ' Unrecognised names still produce a usable code: they are traced when dbug is on, and
            ' SQL_CHAR is returned.
            rv = SQL_CHAR
        End If
        Return rv

    End Function

    ''' <summary>
    ''' Reverse of col_type_rev: returns disp_name of the first entry whose dtype equals int_type.
    ''' It also sets the ByRef enquote to whether that type has a non-empty literal_prefix. A zero
    ''' type or a missing group returns "" and leaves enquote untouched.
    ''' </summary>
    Public Function col_type(ByRef dbg As AQTDBGroup, ByRef int_type As Short,
                             Optional ByRef enquote As Boolean = False) As String

        Dim rv As String = ""
        Dim ct As ODBC_ColType
        Dim i As Integer

        If int_type = 0 Then
            Return rv
        End If

        If dbg Is Nothing Then
            Return rv
        End If

        i = 0
        For Each ct In dbg.ODBC_ColTypes
            i = i + 1
            If ct.dtype = int_type Then
                rv = ct.disp_name
                enquote = Len(ct.literal_prefix) > 0
                Return rv
            End If
        Next ct
        ' An unknown code falls back to its number as text. Str adds a leading space for
        ' non-negative values, so 93 gives " 93", and enquote keeps the caller's value.
        rv = Str(int_type)
        Return rv

    End Function

    ''' <summary>
    ''' Parses a formatted type name by its upper-cased first four characters, so "integer(10)"
    ''' gives "INTE" and SQL_INTEGER. Any unmatched prefix returns SQL_CHAR.
    ''' </summary>
    Public Function unformat_col_type(ByRef c As String) As Short

        Select Case UCase(Left(c, 4))
            Case "CHAR" : Return SQL_CHAR
            Case "NUME" : Return SQL_NUMERIC
            Case "DECI" : Return SQL_DECIMAL
            Case "INTE" : Return SQL_INTEGER
            Case "SMAL" : Return SQL_SMALLINT
            Case "FLOA" : Return SQL_FLOAT
            Case "REAL" : Return SQL_REAL
            Case "DOUB" : Return SQL_DOUBLE
            ' AQT_DATE and AQT_TIME are compared against the same four-character prefix as the
            ' literal cases.
            Case AQT_DATE : Return SQL_DATE
            Case AQT_TIME : Return SQL_ODBC_VER
            Case "TMES" : Return SQL_ROW_UPDATES
            Case "VARC" : Return SQL_ODBC_SAG_CLI_CONFORMANCE
            Case "LONG" : Return -1
            Case "BINA" : Return SQL_BINARY
            Case "VARB" : Return SQL_VARBINARY
            Case "BIGI" : Return SQL_BIGINT
            Case "TINY" : Return SQL_TINYINT
            ' Matches only when the whole input is "bit" in any case, because a longer name such
            ' as "BITS" keeps four characters and falls to SQL_CHAR.
            Case "BIT" : Return SQL_BIT
            Case "TEXT" : Return -8
            Case "BLOB" : Return SQL_BLOB
            Case "CLOB" : Return SQL_CLOB
            Case Else : Return SQL_CHAR
        End Select

    End Function

    ''' <summary>
    ''' Runs sql and adds one child node under basenode for each fetched row. Column 1 becomes the
    ''' node text and tnn.creator; column 2, when present, becomes tnn.creatorid. The function
    ''' always returns 0; callers learn the outcome from procok, numitems and errmsg.
    ''' </summary>
    Public Function disp_colinfo_tv_new(ByRef db As AQTDatabase,
        ByRef basenode As TreeNode,
        ByRef sql As String,
        ByRef stat As ToolStripStatusLabel,
        ByRef ca As System.Windows.Forms.Button,
        ByVal schemacoll As Collection,
        ByRef numitems As Integer, ByRef procok As Boolean) As Short

        Dim nc As Short
        Dim rv As Short
        Dim newnode As System.Windows.Forms.TreeNode
        Dim ObjInfo() As String
        Dim s As String
        Dim col1name As String
        Dim col2name As String
        Dim sch As schemaobj
        Dim cl As New Collection
        Dim idx As Integer
        Dim ii As Integer
        Dim nu As Short
        Dim q As aqtdbinterface.aqtquery
        Dim fn, mn, t1 As String
        Dim tnn As aqt_objtree
        Dim tms As New aqttimer

        On Error GoTo bye
        procok = False
        s = ""
        q = Nothing
        idx = 0
        ii = 0
        nu = 0

        newnode = Nothing

        numitems = 0
        mn = "disp_colinfo_tv"

        ' Cleared first so schemacoll holds exactly one schemaobj per node added by this call.
        If schemacoll IsNot Nothing Then
            schemacoll.Clear()
        End If
        If dbug Then
            Call mod_trace(mn, "", "", "", "", "", "", "", "")
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        rv = 0

        Rem ------------- execute query

        Call do_sql_new(db, sql, mn, DLIM, 100, Nothing, "P", procok, s, nc, False, stat, ca, q,
                        True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False,
                        False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing,
                        Nothing, Nothing, Nothing, Nothing, "", Nothing, True)

        ' nc is the column count reported by do_sql_new. Zero columns means there is nothing to
        ' fetch.
        If procok = False Or nc = 0 Then
            errmsg = "Query failed with: " & s
            GoTo bye2
        End If

        ' ObjInfo is used 1-based, so it is sized 0 To nc and slot 0 is unused.
        ReDim ObjInfo(0 To nc)
        idx = 0
        ii = nc
        ' Child names reuse the base node name minus its first character: a base "S3" yields
        ' children "C3.1", "C3.2" and so on.
        fn = Mid(basenode.Name, 2)

        ' FetchOne returns 0 while a row was read. The idx < DLIM test caps the node count at
        ' DLIM.
        Do While q.FetchOne(ObjInfo, opt.maxcol(db), "", False, False, True, False, False, True, "", "", "", False, False) = 0 And idx < DLIM

            idx = idx + 1
            col1name = RTrim(ObjInfo(1))

            If ii > 1 Then ' display object's table name
                col2name = RTrim(ObjInfo(2))
            Else
                col2name = col1name
            End If

            If schemacoll IsNot Nothing Then
                sch = New schemaobj
                sch.schemaname = col1name
                sch.db = db
                schemacoll.Add(sch)
            End If

            newnode = New System.Windows.Forms.TreeNode
            newnode.ImageKey = "closed"
            newnode.SelectedImageKey = "open"
            newnode.Name = "C" & fn & "." & CStr(idx)
            newnode.Text = col1name
            basenode.Nodes.Add(newnode)

            tnn = New aqt_objtree
            tnn.creator = col1name
            tnn.creatorid = col2name

            tnn.is_parentitem = False
            tnn.objkey = 0
            newnode.Tag = tnn

        Loop

        ' A message left in s marks the run as failed, even though the nodes already added stay in
        ' the tree.
        If Len(s) > 0 Then
            errmsg = "Query failed with: " & s
            procok = False
            GoTo bye2
        End If

        errmsg = format_word("object", idx, False) & " displayed"
        procok = True
        GoTo bye2

bye:    Call err_msg_simple(mn & " " & fn, Err.Description, "")

        procok = False

bye2:

        ' Both the error path and the normal path reach here, so the query is closed whichever way
        ' the loop ended.
        If q IsNot Nothing Then
            q.CloseQuery(mn, True)
            q = Nothing
            If dbug Then
                Call mod_trace_spacer()
            End If
        End If

        Windows.Forms.Cursor.Current = Cursors.Default

        If dbug Then
            t1 = tms.GetElapsed()
            Call mod_trace(mn, t1, "", "", "", "", "", "", "")
        End If

        ' numitems reports the rows actually added, including on failure.
        numitems = idx

        Return rv

    End Function

    ''' <summary>
    ''' Builds the same child nodes as disp_colinfo_tv_new, but from incoll without running a query.
    ''' Each element is a Collection whose item 1 is the name and whose optional item 2 is the
    ''' creatorid.
    ''' </summary>
    Public Sub disp_colinfo_tv_coll(ByRef db As AQTDatabase,
        ByRef basenode As TreeNode,
        ByRef incoll As Collection,
        ByVal schemacoll As Collection,
        ByRef numitems As Integer, ByRef procok As Boolean)

        Dim tran As TreeNode
        Dim idx As Integer
        Dim col1name As String
        Dim col2name As String
        Dim sch As schemaobj
        Dim cl As New Collection
        Dim item1 As Collection
        Dim fn As String
        Dim tms As New aqttimer
        Dim tnn As aqt_objtree
        Dim mn As String
        Dim fn_stem As String

        mn = "disp_colinfo_tv_coll"

        procok = False

        On Error GoTo bye

        idx = 0
        numitems = 0
        tran = Nothing

        If schemacoll IsNot Nothing Then
            schemacoll.Clear()
        End If
        Windows.Forms.Cursor.Current = Cursors.WaitCursor


        If dbug Then
            With basenode
                Call mod_trace(mn, .Name, incoll.Count, "", "", "", "", "", "")
            End With
        End If

        fn_stem = Mid(basenode.Name, 2)
        For Each item1 In incoll
            ' The check runs before idx is incremented, so up to DLIM + 1 items are added; with
            ' DLIM at 100, item 101 is added and item 102 stops the loop.
            If idx > DLIM Then
                Exit For
            End If

            idx = idx + 1
            col1name = RTrim(CStr(item1.Item(1)))
            ' A single-element item uses its own name as creatorid, matching the one-column case
            ' of the query version.
            If item1.Count > 1 Then ' display object's table name
                col2name = RTrim(CStr(item1.Item(2)))
            Else
                col2name = col1name
            End If

            If schemacoll IsNot Nothing Then
                sch = New schemaobj
                sch.schemaname = col1name
                sch.db = db
                schemacoll.Add(sch)
            End If



            tran = New System.Windows.Forms.TreeNode
            tran.ImageKey = "closed"
            tran.SelectedImageKey = "open"
            tran.Name = "C" & fn_stem & "." & CStr(idx)
            tran.Text = col1name
            basenode.Nodes.Add(tran)

            tnn = New aqt_objtree
            tnn.creator = col1name
            tnn.creatorid = col2name

            tnn.is_parentitem = False
            tnn.objkey = 0
            tran.Tag = tnn


        Next
        procok = True

        GoTo bye2
bye:

        ' Errors still reach bye2, so the cursor is restored and numitems reflects the nodes added
        ' before the failure.
        Call err_msg_simple(mn & fn_stem, Err.Description, "")
        procok = False
bye2:
        If dbug Then
            fn = tms.GetElapsed()
            Call mod_trace(mn, fn, "", "", "", "", "", "", "")
        End If

        Windows.Forms.Cursor.Current = Cursors.Default


        numitems = idx

    End Sub

    ''' <summary>
    ''' Runs system query queryno and loads its rows into xg. It applies per-column functions from
    ''' the Get_System_Query definition, tags and icons each row by object type, and optionally
    ''' fills tabcoll with schematab entries. Finally it filters the grid and sizes its columns.
    ''' With appendmode, existing rows and tabcoll are kept and missing columns are added. Returns 1
    ''' unless the user aborts, in which case it returns SQL_ODBC_SAG_CLI_CONFORMANCE.
    ''' </summary>
    Public Function disp_colinfo_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl,
ByRef sql As String, ByRef queryno As Short, ByRef gridno As Short,
ByRef objtype As String, ByRef result As String,
ByRef stat As ToolStripStatusLabel,
ByRef ca As System.Windows.Forms.Button,
ByVal filter_Renamed As String,
Optional ByVal tabcoll As Collection = Nothing,
Optional abortbutton As System.Windows.Forms.ToolStripButton = Nothing,
Optional ByRef sqlstate As String = "",
Optional appendmode As Boolean = False) As Short

        On Error GoTo bye

        Dim procok As Boolean
        Dim idx As Integer
        Dim i, num_rows As Integer
        Dim last_idx, num_cols As Short
        Dim rv As Short
        Dim objtype0 As String
        Dim dbg As AQTDBGroup
        Dim ObjInfo() As String
        Dim item1 As String
        Dim q As aqtdbinterface.aqtquery

        num_rows = 0

        Dim col_types() As String
        Dim mn As String
        Dim t1, t2, t3, t4 As Single
        Dim exs As ExSysQuery
        Dim excol As ExSysQueryCol
        Dim ibm As System.Drawing.Bitmap
        Dim objtype_save, current_icon As String

        current_icon = ""
        objtype_save = ""
        sqlstate = ""
        ibm = Nothing
        Dim grid_resystem As Boolean
        grid_resystem = False

        idx = 0
        i = 0
        num_cols = 0
        objtype0 = ""
        item1 = ""
        rv = 1

        t1 = 0
        t2 = DateAndTime.Timer

        ReDim col_types(0 To 1)

        mn = "disp_colinfo_xg"
        Cursor.Current = Cursors.WaitCursor

        dbg = db.db_group

        ' tabcoll is rebuilt only on a fresh load. In append mode the rows already collected stay.
        If tabcoll IsNot Nothing And Not appendmode Then
            tabcoll.Clear()
        End If

        Dim ascii_conv As Boolean

        If dbug Then
            Call mod_trace(mn, CStr(gridno), appendmode, "", "", "", "", "", "")
        End If

        result = ""
        ' The grid is hidden while rows are added and shown again at the end of bye2.
        xg.Visible = False
        If Not appendmode Then
            xg.DataRows.Clear()
        End If

        ' The cancel and abort controls are enabled only for the duration of the query; bye2
        ' disables them and clears their Tag.
        If ca IsNot Nothing Then
            ca.Enabled = True
        End If

        If abortbutton IsNot Nothing Then
            abortbutton.Enabled = True
        End If

        Call do_sql_new(db, sql, mn, DLIM, 10000, Nothing, "P", procok, result, last_idx, False, stat, ca, q,
                        True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False,
                        False, True, True, True, False, False, False, Nothing, False, False, Nothing, Nothing,
                        Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)

        If procok = False Then
            errmsg = mn & " failed with: " & result
            GoTo bye2
        End If

        ' last_idx receives the result's column count, not a row count.
        If last_idx = 0 Then
            errmsg = "Query returned no data"
            GoTo bye2
        End If

        ReDim ObjInfo(0 To last_idx)

        ' Columns are rebuilt from q.Columns unless rows are being appended to a grid that already
        ' has them.
        If (appendmode = False) Or (xg.DataRows.Count = 0) Then

            Call setup_system_grid_xg(xg, queryno, db, q.Columns, appendmode)

        End If

        ' col_types is indexed from 1 and gives grid_set_cell_value the type of each column.
        Call grid_coltype_info(xg, col_types) '

        Call grid_resize_rows_xg(xg, db)

        idx = 0
        num_cols = last_idx
        ascii_conv = False

        ' ASCII conversion in FetchOne is switched on if any column definition uses the "ascii"
        ' function.
        exs = Get_System_Query(db, queryno)
        For Each excol In exs.cols
            If excol.func = "ascii" Then ascii_conv = True

        Next excol

        If appendmode Then

            ' Extra result columns get a title from the matching definition column, or "ColN"
            ' beyond it. A 3-column grid, 5 result columns and 4 definitions give one titled
            ' column and "Col5".
            If num_cols > xg.Columns.Count Then
                For i = xg.Columns.Count + 1 To num_cols
                    If i <= exs.cols.Count Then
                        excol = exs.cols(i)
                        item1 = excol.title
                    Else
                        item1 = "Col" & CStr(i)
                    End If
                    Call grid_setcols_xg(xg, item1, "", False, "s", "", "", True, "", True, "")
                Next i

                ' col_types is re-read so its entries cover the columns just added.
                Call grid_coltype_info(xg, col_types) '
            End If

            For i = 1 To num_cols
                If i > exs.cols.Count Then Exit For
                excol = exs.cols(i)
                If excol.visible Then
                    If i <= xg.Columns.Count Then
                        xg.Columns(i - 1).Visible = True
                    End If

                End If
            Next i

        End If

        ' Clamping keeps .Cells(i - 1) within the grid when the result is wider than the grid.
        If num_cols > xg.Columns.Count Then
            num_cols = xg.Columns.Count
        End If

        Do While q.FetchOne(ObjInfo, opt.maxcol(db), Nothing, False, False, True, False, ascii_conv, True, "", "", "", opt.ebcdic.value, False) = 0 And idx < DLIM

            ' The global abort flag is reset here, so the next query starts unaborted.
            If q.IsAborted() Then
                abort = False
                rv = SQL_ODBC_SAG_CLI_CONFORMANCE
                errmsg = "Display aborted after fetching " & CStr(idx) & " rows"
                GoTo bye2

            End If

            objtype0 = ""
            t4 = DateAndTime.Timer

            With xg.DataRows.AddNew()
                Dim cval As String


                ' Column functions are applied before any cell is set, because
                ' get_objtype_fromgrid reads the whole transformed ObjInfo row.
                For i = 1 To num_cols
                    If i > exs.cols.Count Then Exit For
                    excol = exs.cols(i)
                    If excol.func <> "" And ObjInfo(i) IsNot Nothing Then
                        ObjInfo(i) = do_func(db, ObjInfo(i), excol.func)
                    End If
                Next i

                For i = 1 To num_cols

                    cval = ObjInfo(i)

                    Call grid_set_cell_value(.Cells(i - 1), cval, col_types(i))

                    ' The object type is worked out once per row, on the first column, and stored
                    ' in the row Tag. The icon is looked up again only when the type differs from
                    ' the previous row; otherwise the cached current_icon is reused and ibm is
                    ' cleared only on a change.
                    If i = 1 Then
                        objtype0 = get_objtype_fromgrid(dbg, objtype, gridno, ObjInfo)
                        .Tag = objtype0
                        If objtype0 <> "" Then
                            If objtype0 <> objtype_save Or objtype_save = "" Then
                                current_icon = grid_get_cell_icon_xg(dbg, objtype0).ToLower()
                                objtype_save = objtype0
                                ibm = Nothing
                            End If
                            Call grid_set_image(.Cells(0), current_icon, ibm)

                        End If
                        ' Each row adds one schematab holding its first-column value and the icon
                        ' name chosen for it.
                        If tabcoll IsNot Nothing And Not appendmode Then
                            Dim tab1 As schematab
                            tab1 = New schematab
                            tab1.tabname = ObjInfo(1)
                            tab1.imagename = current_icon
                            tabcoll.Add(tab1)

                        End If
                    End If
                Next i
                .EndEdit()
            End With

            idx = idx + 1
            t1 = t1 + (DateAndTime.Timer - t4)

            ' Every 100 rows the message loop runs, so the abort button can be clicked, and the
            ' status label is updated.
            If idx Mod 100 = 0 Then
                System.Windows.Forms.Application.DoEvents()
                Call fetch_message(stat, idx, False)
            End If

            ' Columns are sized once after 100 rows, and grid_resystem makes the final sizing use
            ' GridSetColWidthH instead of a full GridSetColWidth.
            If idx = 100 Then
                grid_resystem = True

                Call GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)

            End If

        Loop

        If dbug Then
            Call mod_trace(mn & " end fetch", "", "", "", "", "", "", "", "")
        End If

        If Len(result) > 0 Then
            errmsg = "Query failed with: " & result
            GoTo bye2
        End If

        ' idx is reset on success only; the return value still comes from rv.
        idx = 0
        GoTo bye2

bye:
        Call err_msg_simple(mn, Err.Description, "")
bye2:
        Cursor.Current = Cursors.Default

        If ca IsNot Nothing Then
            ca.Enabled = False
            ca.Tag = ""
        End If

        If abortbutton IsNot Nothing Then
            abortbutton.Enabled = False
            abortbutton.Tag = ""
        End If

        System.Windows.Forms.Application.DoEvents()

        If dbug Then
            Call mod_trace(String.Concat(mn, " ended"), "", "", "", "", "", "", "", "")

        End If


        ' The SQL state is read before CloseQuery releases q.
        If q IsNot Nothing Then sqlstate = q.GetSQLState()
        If q IsNot Nothing Then
            q.CloseQuery(mn, True)
            q = Nothing
            If dbug Then
                Call mod_trace_spacer()
            End If
        End If

        ' num_rows is not set anywhere else, so without a filter xg.Tag is 0.
        If Len(filter_Renamed) > 0 Then
            Call do_filter_xg(filter_Renamed, xg, stat, 0, num_rows, "object", -1, -1, "")
        End If
        xg.Tag = num_rows

        t3 = DateAndTime.Timer
        If Not grid_resystem Then
            Call GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
        Else
            Call GridSetColWidthH(xg, opt.maxwidthSys(db))
        End If

        xg.CurrentRow = Nothing

        xg.Visible = True

        t3 = DateAndTime.Timer - t3

        ' t2 is the total time, t1 the time spent adding rows, and t3 the time spent resizing
        ' columns.
        t2 = DateAndTime.Timer - t2
        If dbug Then
            Call mod_trace(mn & " elap=" & t2.ToString() & " addrows=" & t1.ToString() & " resize=" & t3.ToString(), "", "", "", "", "", "", "", "")

        End If

        Return rv

    End Function

End Module
