' Runs catalog and user SQL through do_sql_new and the aqtquery FetchOne/CloseQuery cycle, and
' turns the result rows into collections, Xceed grid rows or single values. It also looks up
' system queries, builds window captions from their labels, and registers or removes the demo
' Access data source through ODBC SQLConfigDataSource. Each fetch routine opens a query, reads
' rows with FetchOne while it returns 0, and then falls into a FINISH label that closes the query.
' disp_colinfo_onecol and disp_colinfo_oneval are thin layers over disp_colinfo_collection, which
' stores every row as a 1-based collection of column strings. Query failures are reported through
' procok and an error message.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Imports Xceed.Grid
Imports Xceed.Grid.Data
Imports Xceed.Grid.Persistence
Imports Xceed.Grid.Reporting
Imports Xceed.Grid.Editors
Imports Xceed.Chart
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Chart.Utilities
Imports System.Web.Services.Protocols
Imports <xmlns:ns="http://www.sablecc.org/AQT/mcc">
Imports System.Net.Mail
Imports Xceed.Utils
Imports Xceed.Tools
Imports Microsoft.VisualBasic.FileIO

Partial Module Module1

    Public Function Get_System_Query(ByVal db As AQTDatabase, ByVal queryno As Short) As ExSysQuery
        'return the SysQuery associated with queryno
        Dim ret As ExSysQuery
        ret = Nothing
        ' Several entries may share one querynum; the first one in sysqueries order whose showif
        ' is empty or passes sysadmin.adm_showif wins, and Nothing is returned when none
        ' qualifies.
        With db.db_group
            Dim s As ExSysQuery
            For Each s In .sysqueries
                If s.querynum = queryno Then
                    If s.showif = "" Then
                        ret = s
                        Exit For
                    Else
                        If sysadmin.adm_showif(db, s.showif) Then
                            ret = s
                            Exit For
                        End If
                    End If
                End If
            Next
        End With
        Return ret
    End Function
    Public Function Get_System_Query_Text(ByVal db As AQTDatabase, ByVal queryno As Short) As String
        'return text of a system query
        Dim syq As ExSysQuery
        syq = Get_System_Query(db, queryno)
        ' A missing or hidden system query yields an empty string rather than Nothing, so callers
        ' can test with = "".
        If syq Is Nothing Then
            Return ""
        End If
        Return syq.text
    End Function
    Public Function GetODBCTables_coll(ByRef db As AQTDatabase, ByRef tabletype As String, ByRef Schema As String, ByRef procok As Boolean) As Collection
        'get list of all tables and views via ODBC
        'tabletype is TABLE or VIEW or both, schema is optional ("admin" is a schema)
        On Error GoTo L0
        Const procname = "GetODBCTablesnew"
        Dim coll As Collection
        ' procok starts True and is cleared only when errmsg comes back non-empty from GetTables
        ' or when a runtime error jumps to L0; in both cases the names gathered so far are still
        ' returned.
        procok = True
        coll = New Collection
        If dbug Then mod_trace(procname, Schema, tabletype)

        Dim RS As Collection
        ' The third argument is True for every aqt_type except "Y"; errmsg is the module-wide
        ' message that GetTables fills on failure.
        RS = db.dbobj.GetTables(Schema, tabletype, db.aqt_type <> "Y", errmsg)
        Dim tbl As aqtdbinterface.aqtdb_Table
        For Each tbl In RS
            coll.Add(tbl.TableName)
        Next
        If errmsg <> "" Then
            procok = False
            Return coll
        End If
        Return coll
L0:
        procok = False
        errmsg = Err.Description
        Return coll
    End Function

    Public Function get_window_caption(ByRef db As AQTDatabase, ByRef stmtno As Short, ByRef p1 As String, ByRef p2 As String, Optional ByVal p3 As String = "", Optional ByVal p4 As String = "") As String
        'get window caption given query type and object names
        Dim syq As ExSysQuery
        syq = Get_System_Query(db, stmtno)
        ' Returns an empty caption when the system query is missing or hidden for this database.
        If syq Is Nothing Then
            Return ""
        End If
        Dim caption As String
        caption = syq.label
        ' With no object name the database name is prefixed, e.g. name "MYDB" and label "Tables
        ' within" give "MYDB - Tables within Database". Otherwise the parts are dotted, e.g. p1 "
        ' SCH " and p2 "T1" give "label SCH.T1"; only p1 is trimmed.
        If VB.Len(p1) = 0 Then
            caption = db.name & " - " & caption
            If VB.Right(caption, 6) = "within" Then
                caption = caption & " Database"
            End If
        Else
            caption = caption & " " & Trim(p1)
            If VB.Len(p2) > 0 Then
                caption = caption & "." & p2
            End If
            If VB.Len(p3) > 0 Then
                caption = caption & "." & p3
            End If
            If VB.Len(p4) > 0 Then
                caption = caption & "." & p4
            End If
        End If
        Return caption
    End Function
    Public Sub create_sample_database(ByRef showmsg As Boolean)
        'create the sample database data source
        On Error GoTo L0
        Dim dbdefFile As String
        Dim ret As Short
        Dim odbcdriver As String
        Dim odbcdatabase As String

        ' The driver is chosen by the file pattern it handles, so the Access driver must be
        ' installed for the DSN to be created.
        odbcdriver = Get_Driver_Name_for_File("*.mdb", Database.GetDrivers())
        If odbcdriver = "" Then
            If showmsg Then MsgBox("MS Access Driver not installed")
            Exit Sub
        End If

        dbdefFile = appdir & "\aqtdemo.mdb"
        If Not fileexists(dbdefFile, True) Then
            If showmsg Then MsgBox("Warning: cannot find demo database " & dbdefFile)
            Exit Sub
        End If

        ' ODBC attribute strings are keyword=value pairs, each ended by a null character, with an
        ' extra null ending the whole list.
        odbcdatabase = "DSN=AQTDemo" & Chr(0) & "DBQ=" & dbdefFile & Chr(0) & Chr(0)
        ' Request code 1 is ODBC_ADD_DSN; a return of 0 means the data source was not created.
        ret = ODBC.SQLConfigDataSource(0, 1, odbcdriver, odbcdatabase)

        If ret = 0 Then
            If showmsg Then MsgBox("Warning: unable to create demo database")
        Else
            If showmsg Then MsgBox("Demo database created OK")
        End If
        Exit Sub
' Errors are recorded in errmsg and shown only when showmsg is set.
L0:
        errmsg = Err.Description
        If showmsg Then MsgBox("Warning: unable to create demo database: " & Err.Description)
    End Sub
    Public Sub remove_sample_database()
        Dim odbcdriver As String
        Dim odbcdatabase As String
        Dim ret As Short
        'try to remove the sample data source
        Try


            odbcdriver = Get_Driver_Name_for_File("*.mdb", Database.GetDrivers())
            If odbcdriver = "" Then
                Exit Sub
            End If
            odbcdatabase = "DSN=aqtdemo" & Chr(0)
            ' Request code 3 is ODBC_REMOVE_DSN, which removes the user data source; any failure
            ' is ignored because removal is best effort.
            ret = ODBC.SQLConfigDataSource(IntPtr.Zero, 3, odbcdriver, odbcdatabase)

            'remove it from the System DSN section also
            ret = ODBC.SQLConfigDataSource(IntPtr.Zero, 6, odbcdriver, odbcdatabase)

        Catch ex As Exception
        End Try
    End Sub
    '
    Public Sub disp_access_grid_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef sgrid As Boolean, ByRef sql As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByVal objtype As String)
        'used for changed blocks
        On Error GoTo ERRORS
        Dim k As Integer ' dim as integer for performance
        Dim p() As String
        Dim j As Integer ' dim as integer for performance
        Dim icol As Integer
        Dim maxcols As Integer
        Dim sqlerrmsg As String = ""
        Dim procok As Boolean
        Dim lastowner As String = ""
        Dim lastobj As String = ""
        Dim curowner As String = ""
        Dim curobj As String = ""
        Dim colname As String = ""
        Dim maxknownrows As Integer
        Dim xrow As Xceed.Grid.DataRow
        Dim qt_columncount As Integer
        Dim hidecolumns As Short
        Dim newobjtype As String
        Dim procname As String
        Dim stepno As Integer
        Dim last_obj_type As String
        Dim last_obj_icon As String
        Dim last_obj_icon_image As System.Drawing.Bitmap
        last_obj_type = ""
        last_obj_icon = ""
        last_obj_icon_image = Nothing

        procname = "disp_access_grid"

        If dbug Then mod_trace(procname, sql, xg.Name)
        Dim qt As aqtdbinterface.aqtquery
        qt = Nothing
        stepno = 0
        maxknownrows = 0
        ' Fetch size 1000 is passed here, and the loop below also stops after 1000 fetched rows;
        ' maxknownrows receives the column count that sizes p.
        do_sql_new(db, sql, procname, opt.maxrows(db), 1000, Nothing, "P", procok, sqlerrmsg, maxknownrows, False, stat, ca, qt, True)
        stepno = 1
        ' A zero column count is treated as a failure; FINISH still closes qt if do_sql_new opened
        ' it.
        If procok = False Or maxknownrows = 0 Then
            errmsg = "Query failed with: " & sqlerrmsg
            GoTo FINISH
        End If
        ' p is 1-based: p(1) owner, p(2) object, p(3) column name, p(4) flag, and the trailing
        ' query columns feed hidden link columns.
        ReDim p(maxknownrows)
        stepno = 2
        For k = 0 To xg.Columns.Count() - 1
            xg.Columns(k).HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
        Next
        stepno = 3
        'loop thru all columns
        k = 0
        lastowner = ""
        maxcols = xg.Columns.Count() - 1
        hidecolumns = 0
        qt_columncount = qt.Columns.Count()
        ' A hidden last grid column marks one link column, which is filled from the last query
        ' column instead of acting as a flag column.
        If Not xg.Columns(xg.Columns.Count() - 1).Visible Then
            hidecolumns = 1
        End If

        lastobj = ""
        stepno = 4

        xg.DataRows.Clear()
        xrow = Nothing

        ' stepno is updated through the loop so that any runtime error message names the last step
        ' reached.
        While qt.FetchOne(p, opt.maxcol(db), , , , True) = 0 And k < 1000
            k = k + 1
            curowner = p(1)
            curobj = p(2)

            ' Rows must arrive sorted by owner and object: one grid row is built per consecutive
            ' run of the same pair, and a pair that reappears later starts a second row.
            If curowner <> lastowner Or curobj <> lastobj Or xrow Is Nothing Then
                'start a new row
                lastowner = curowner
                lastobj = curobj
                xrow = xg.DataRows.AddNew()
                With xrow
                    .Cells(0).Value = curowner
                    .Cells(1).Value = curobj
                    'set object type which is in the grid name property
                    newobjtype = get_objtype_fromgrid(db.db_group, objtype, 2, p)
                    xrow.Tag = newobjtype
                    If newobjtype <> "" Then
                        'set icon image only if it changed (CAUSE MEMORY PROBLEMS IF JOIN ON OBJNAME)
                        If last_obj_type <> newobjtype Or last_obj_type = "" Then
                            last_obj_icon = ModGrid.grid_get_cell_icon_xg(db.db_group, newobjtype).ToLower
                            last_obj_type = newobjtype
                            last_obj_icon_image = Nothing
                        End If

                        ModGrid.grid_set_image(xrow.Cells(0), last_obj_icon, last_obj_icon_image)
                    End If

                    'initialize the flag columns
                    For icol = 2 To maxcols - hidecolumns
                        .Cells(icol).Value = "N"
                    Next
                    stepno = 5
                    'load link column values to hidden columns
                    For icol = 1 To hidecolumns
                        .Cells(maxcols - hidecolumns + icol).Value = p(qt_columncount - hidecolumns + icol)
                    Next
                    .EndEdit()
                End With
                stepno = 6
            End If

            'populate columns
            colname = UCase(p(3))
            icol = 0
            For j = 2 To maxcols
                If colname = UCase(xg.Columns(j).Title) Then
                    icol = j
                    Exit For
                End If
            Next
            stepno = 7
            If icol > 0 Then
                ' A matched column is marked "G" when p(4) starts with Y and "Y" otherwise; names
                ' with no matching title are skipped.
                If UCase(Left(p(4), 1)) = "Y" Then
                    xrow.Cells(icol).Value = "G"
                Else
                    xrow.Cells(icol).Value = "Y"
                End If
            End If
            stepno = 8
        End While

        If Len(sqlerrmsg) > 0 Then
            errmsg = "Query failed with: " & sqlerrmsg
        End If
        stepno = 9
        GoTo FINISH
ERRORS:
        ' Falls through to FINISH, so the query is closed and the grid resized even after an
        ' error.
        err_msg_simple(procname, Err.Description & " Error Num: " & stepno.ToString(), "")
FINISH:
        'release the query here
        If Not qt Is Nothing Then
            qt.CloseQuery(procname, True)
            qt = Nothing
            If dbug Then mod_trace_spacer()
        End If

        Call resize_grid_xg(xg, 1.4)
        ModGrid.grid_resize_rows_xg(xg, db)

    End Sub
    Public Function get_data_into_collection(ByRef db As AQTDatabase, ByRef sql As String, ByRef maxrows As Integer, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef procok As Boolean, Optional ByVal ConcatVals As Boolean = False) As Collection
        'execute the supplied SQL and build the first column into a collection
        Dim cc As Short
        On Error GoTo ERRORS
        Dim i As Integer
        Dim p() As String
        Dim qt As aqtdbinterface.aqtquery
        Dim procname As String
        Dim coll As New Collection
        Dim val As String
        Dim cc2 As Short
        Dim val2 As String
        Dim errmsg2 As String
        errmsg2 = ""
        errmsg = ""
        ' procok is then set by do_sql_new, and the collection is returned even on failure,
        ' possibly empty.
        procok = False  'initialize to not OK
        i = 0
        qt = Nothing

        procname = "get_data_into_collection"

        ' errmsg here is the module-wide variable; it is reset above so stale messages do not
        ' survive this call.
        If dbug Then mod_trace(procname, "db=" & get_dbname(db), sql, sql_parms_value(1) & "+" & sql_parms_value(2) & "+" & sql_parms_value(3) & "+" & sql_parms_value(4))
        If db Is Nothing Then
            errmsg = "db is zero"
            GoTo FINISH
        End If

        Cursor.Current = Cursors.WaitCursor

        ' cc receives the column count, which sizes p and bounds the ConcatVals loop.
        do_sql_new(db, sql, procname, maxrows, MAXCOLSLIMIT, Nothing, "P", procok, errmsg2, cc, False, stat, ca, qt, True, , , , , , , , , , , , , , True, True)

        If procok = False Then
            errmsg = "Query failed with: " & errmsg2
            GoTo FINISH
        End If

        If cc = 0 Then
            'shouldn't happen
            errmsg = "Query returned no data"
            GoTo FINISH
        End If

        ReDim p(cc)

        Cursor.Current = Cursors.WaitCursor

        While qt.FetchOne(p, , Nothing, , , , , , , , , True) = 0
            i = i + 1
            ' A null first column is kept as Nothing, while other columns are trimmed and null
            ' becomes "".
            If p(1) Is Nothing Then
                val = Nothing
            Else
                val = p(1).Trim()
            End If

            ' With ConcatVals each entry joins all columns with tabs, e.g. row ("A ", Nothing,
            ' "C") becomes "A" & vbTab & "" & vbTab & "C".
            If ConcatVals Then
                For cc2 = 2 To cc
                    If p(cc2) Is Nothing Then
                        val2 = ""
                    Else
                        val2 = p(cc2).Trim()
                    End If
                    val = val & vbTab & val2
                Next
            End If

            coll.Add(val)
        End While
        'end of fetch loop
        If Len(errmsg2) > 0 Then
            errmsg = "Query failed with: " & errmsg2
        End If
        GoTo FINISH
ERRORS:
        err_msg_simple(procname, Err.Description, "")
        procok = False
FINISH:
        Cursor.Current = Cursors.Default

        'release the query here
        If Not qt Is Nothing Then
            qt.CloseQuery(procname, True)
            qt = Nothing
            If dbug Then mod_trace_spacer()
        End If
        If dbug Then
            mod_trace(procname, "Rows=" & i.ToString, errmsg)
        End If
        Return coll
    End Function

    ''' <summary>
    ''' Here errmsg is this optional ByRef parameter, not the module-wide variable, so messages set
    ''' in this function go back only through the argument.
    ''' </summary>
    Public Function disp_colinfo_collection(ByRef db As AQTDatabase, ByRef sql As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef numrows As Integer, ByRef numcols As Short, ByRef procok As Boolean, Optional ByRef trimdata As Boolean = True, Optional ByRef querycols As Collection = Nothing, Optional ByRef errmsg As String = "", Optional ByVal do_sqlserver_explain As Boolean = False, Optional abortbutton As ToolStripButton = Nothing) As Collection
        'execute the supplied SQL and put all data values in a collection
        Dim i As Integer
        Dim j As Short
        Dim sqlerrmsg As String
        Dim p() As String
        Dim qt As aqtdbinterface.aqtquery
        Dim procname As String
        Dim coll As New Collection
        Dim colldata As Collection
        Dim testmode As New aqttimer(1)
        Dim msg As String

        On Error GoTo ERRORS

        sqlerrmsg = ""
        qt = Nothing
        i = 0 'rowcount
        j = 0 'column number
        msg = ""
        Dim val As String = ""

        errmsg = ""
        procname = "disp_colinfo_collection"

        Dim selrow As Boolean
        selrow = False
        If dbug Then mod_trace(procname, sql, sql_parms_value(1), sql_parms_value(2), sql_parms_value(3), sql_parms_value(4), selrow.ToString)
        'show the 1st value
        Cursor.Current = Cursors.WaitCursor
        ' With no database an empty collection is returned before numrows, numcols or procok are
        ' touched.
        If db Is Nothing Then
            Return coll
        End If

        numrows = 0
        numcols = 0
        errmsg = ""
        Cursor.Current = Cursors.WaitCursor

        do_sql_new(db, sql, procname, MAXROWSLIMIT, 10000, Nothing, "P", procok, sqlerrmsg, numcols, False, stat, ca, qt, True, , , False, , , , , , , , , , do_sqlserver_explain, True, True, , , , , , , , , , , abortbutton)
        ' querycols is handed back before procok is checked, so callers get column metadata
        ' whenever a query object exists.
        If Not qt Is Nothing Then
            querycols = qt.Columns
        End If
        If procok = False Then
            errmsg = "Query failed with: " & sqlerrmsg
            GoTo FINISH
        End If
        If numcols = 0 Then
            errmsg = "Query returned no data"
            procok = False
            GoTo FINISH
        End If

        ReDim p(numcols)
        'first fetch row
        i = 0

        Cursor.Current = Cursors.WaitCursor
        ' Each row becomes its own collection of numcols values (1-based), right-trimmed when
        ' trimdata is set.
        While qt.FetchOne(p, , , , , , selrow, , trimdata) = 0
            ' The module-level abort flag is checked once per row; stopping keeps the rows already
            ' collected.
            If abort Then Exit While
            i = i + 1

            colldata = New Collection
            For j = 1 To numcols
                If trimdata Then
                    val = RTrim(p(j))
                Else
                    val = p(j)
                End If
                colldata.Add(val)
            Next j
            ' The timer measures only the time spent adding rows to coll, which is reported in the
            ' trace at FINISH.
            testmode.BeforeEvent(1)
            coll.Add(colldata)
            testmode.AfterEvent(1)

            ' Every 100 rows the UI is pumped so the status label and abort control stay
            ' responsive.
            If i Mod 100 = 0 Then
                Application.DoEvents()
                Database.fetch_message(stat, i)  'show 100 rows message

            End If
        End While
        'end of fetch loop
FINISH:

        Cursor.Current = Cursors.Default

        'release the query here
        If Not qt Is Nothing Then
            qt.CloseQuery(procname, True)
            qt = Nothing
        End If
        msg = testmode.GetElapsed() & " coll=" & testmode.EventTime(1).ToString("####0.00")
        If dbug Then
            mod_trace(procname & END_MODULE, msg)
            mod_trace_spacer()
        End If
        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = False
        End If
        ' numrows is set only at FINISH, so after an error it counts the rows fetched before the
        ' failure.
        numrows = i
        Return coll
ERRORS:


        err_msg_simple(procname, Err.Description, "")
        errmsg = Err.Description
        procok = False
        ' After logging, control returns to FINISH so the query is closed and the partial
        ' collection is returned.
        GoTo FINISH
    End Function

    Public Function disp_colinfo_onecol(ByRef db As AQTDatabase, ByRef sql As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef numrows As Integer, ByRef colno As Short, ByRef procok As Boolean, Optional ByRef trimdata As Boolean = True, Optional ByRef querycols As Collection = Nothing, Optional ByRef errmsg As String = "") As Collection
        'return array of data for 1 column
        Dim numcols As Short
        Dim val As String
        Dim col1coll As New Collection
        Dim coll As Collection
        Dim colcoll As Collection


        Try

            coll = disp_colinfo_collection(db, sql, stat, ca, numrows, numcols, procok, trimdata, querycols, errmsg)

            If procok = False Then
                GoTo FINISH
            End If

            ' colno must be between 1 and the returned column count; otherwise an empty collection
            ' is returned with errmsg set.
            If colno < 1 Or colno > numcols Then
                errmsg = "Invalid column number=" & colno
                GoTo FINISH
            End If
            'return the requested value
            For Each colcoll In coll
                ' Null values become "", so the result has exactly one string per fetched row.
                val = colcoll(colno)
                If val Is Nothing Then val = ""
                col1coll.Add(val)
            Next
        Catch ex As Exception
        End Try
FINISH:
        Return col1coll

    End Function
    Public Function disp_colinfo_oneval(ByRef db As AQTDatabase, ByRef sql As String, Optional ByRef stat As ToolStripStatusLabel = Nothing, Optional ByRef ca As Button = Nothing, Optional ByRef numrows As Integer = 0, Optional ByRef colno As Short = 1, Optional ByRef procok As Boolean = False, Optional ByRef trimdata As Boolean = True, Optional ByRef querycols As Collection = Nothing, Optional ByRef errmsg As String = "") As String
        'execute the supplied SQL and return the value of the requested column in the last row
        Dim numcols As Short
        Dim val As String
        Dim coll As Collection
        Dim colcoll As Collection
        val = Nothing
        ' abort is cleared first so a stop requested during an earlier query does not cut this
        ' fetch short.
        abort = False

        Try

            coll = disp_colinfo_collection(db, sql, stat, ca, numrows, numcols, procok, trimdata, querycols, errmsg)

            If procok = False Then
                GoTo FINISH
            End If

            If colno < 1 Or colno > numcols Then
                errmsg = "Invalid column number=" & colno
                GoTo FINISH
            End If
            'return the requested value
            For Each colcoll In coll
                val = colcoll(colno)
            Next
        Catch ex As Exception
        End Try
FINISH:
        Return val
    End Function

End Module
