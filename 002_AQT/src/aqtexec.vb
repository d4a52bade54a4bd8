''' <summary>
''' Holds the query blocks of a compound query, along with small record classes used around running
''' queries. aqtQBall keeps an ordered, 1-based collection of aqtQB_one entries. Each entry wraps
''' one query block, the set operator joining it to the block before, and counts of opening and
''' closing brackets. GenSQL walks that list to build one statement, and Check_ColNums and
''' Check_ColTypes compare the blocks' column lists. The other classes carry per-request, per-grid
''' and per-window settings, a wall-clock timer for repeated events, and a two-way text/code lookup.
''' Most aqtQBall methods catch every exception and return an empty or default result instead of
''' raising.
''' </summary>
Friend Class aqtQBall
    ''' <summary>
    ''' Entries are aqtQB_one objects addressed by 1-based position, and their order is the order
    ''' the blocks appear in the generated SQL.
    ''' </summary>
    Public qblist As Collection
    Public Sub New()
        qblist = New Collection
    End Sub
    ''' <summary>
    ''' Adds a block joined by the operator "union"; any failure is discarded, so the block is then
    ''' simply not added.
    ''' </summary>
    Public Sub AddQB(qb As aqtQB, lbrak As Short, rbrak As Short)
        Try
            AddQB(qb, "union", lbrak, rbrak)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub AddQB(qb As aqtQB, union_op As String, lbrak As Short, rbrak As Short)
        Try
            ' A Nothing block is ignored, so callers can pass a block that was never built without
            ' checking first.
            If Not qb Is Nothing Then
                Dim qbone As New aqtQB_one(qb, union_op)
                qbone.left_brak = lbrak
                qbone.right_brak = rbrak
                qblist.Add(qbone)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new block from SQL text and adds it. Unlike the other overloads, errors are
    ''' rethrown, and since adding is the last step a failed parse adds nothing.
    ''' </summary>
    Public Sub AddQB(db As AQTDatabase, sql As String, Qopt As QOptions, union_op As String, lbrak As Short, rbrak As Short, comments As String, queryparms_string As Collection)
        Dim newqb As aqtQB
        Try
            newqb = New aqtQB
            newqb.Qopt = Qopt
            newqb.InterpretSQL(db, sql, False)
            newqb.Comments = comments
            newqb.QParms.Clear()
            ' Each string is parsed into the block's qc.queryparms, with a flag saying whether its
            ' command word is "queryparm"; other command strings go through the same parser with
            ' the flag off.
            For Each parmstr As String In queryparms_string
                Dim isqueryparm As Boolean
                isqueryparm = (get_aqtcomm_command(parmstr) = "queryparm")
                aqtqueryparm_From_String(parmstr, newqb.qc.queryparms, isqueryparm)
            Next
            AddQB(newqb, union_op, lbrak, rbrak)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Joins all blocks in list order into one SQL string and, when current_stmt names a block,
    ''' reports where that block sits in the result through selstart (1-based) and sellen.
    ''' </summary>
    Public Function GenSQL(db As AQTDatabase, Qopt As QOptions, Optional current_stmt As Short = 0, Optional ByRef selstart As Integer = 0, Optional ByRef sellen As Integer = 0) As String
        Dim sql As String = ""
        Dim stmtno As Short
        Try
            stmtno = 0
            For Each qbone As aqtQB_one In qblist
                stmtno += 1
                ' Every block takes the caller's options before generating, so each block's own
                ' Qopt is replaced for later calls too.
                qbone.qb.Qopt = Qopt
                Dim onesql As String
                onesql = qbone.qb.GenSQL(db, "")
                ' Brackets wrap the block's own text, so they count toward sellen and the
                ' selection.
                onesql = qbone.lb & onesql & qbone.rb
                ' The operator goes only between blocks, never before the first, on its own line
                ' and cased by the keywords_case option.
                If sql <> "" Then
                    sql = sql & vbCrLf & docase(qbone.union_operator, Qopt.keywords_case, False) & vbCrLf
                End If
                ' selstart is taken after the separator is added, so it points at the block's
                ' first bracket or character. Example: a first block "select a" (8 chars) joined
                ' by "union all" leaves 8+2+9+2 = 21 chars, so selstart is 22.
                If stmtno = current_stmt Then
                    selstart = Len(sql) + 1
                    sellen = Len(onesql)
                End If
                sql = sql & onesql
            Next
        Catch ex As Exception
        End Try
        ' On any error, the SQL built up to that point is returned.
        Return sql
    End Function
    Public Function GetQB(queryno As Short) As aqtQB
        Try
            ' Out-of-range numbers, including 0, return Nothing rather than raising.
            If queryno < 1 Or queryno > qblist.Count Then
                Return Nothing
            End If
            Return CType(qblist(queryno), aqtQB_one).qb
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Sub RemoveQB(queryno As Short)
        Try
            ' After removal, later entries shift down one position, so stored position numbers go
            ' stale.
            If queryno >= 1 And queryno <= qblist.Count Then
                qblist.Remove(queryno)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Equals compares by reference here because aqtQB_one does not override it. The loop keeps the
    ''' last match, and an entry not in the list leaves it unchanged.
    ''' </summary>
    Public Sub RemoveQB(qbone As aqtQB_one)
        Try
            Dim found As Short = 0
            Dim i As Short
            For i = 1 To qblist.Count
                If Equals(qblist(i), qbone) Then found = i
            Next
            If found > 0 Then qblist.Remove(found)
        Catch ex As Exception
        End Try
    End Sub
    Public Function NumQBs() As Short
        Return CShort(qblist.Count)
    End Function
    ''' <summary>
    ''' Out-of-range numbers are ignored; the string is stored on that entry's block as given.
    ''' </summary>
    Public Sub SetTablePositions(queryno As Integer, table_positions As String)
        Try
            If queryno < 1 Or queryno > qblist.Count Then Exit Sub
            CType(qblist(queryno), aqtQB_one).qb.table_positions = table_positions
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The first block's column count is the reference, but because 0 means unset, a first block
    ''' with no columns lets the next block set it. Example: blocks with 3, 3 and 4 columns return 1
    ''' at the third block without checking types. An exception returns 0.
    ''' </summary>
    Friend Function Check_ColNums() As Short
        'returns 0 if ok, 1 if the number of columns differs, 2 if the column types differ
        Dim numcols As Short = 0
        Try
            For Each qbone As aqtQB_one In qblist
                If numcols = 0 Then
                    numcols = CShort(qbone.qb.QCols.Count)
                Else
                    If numcols <> qbone.qb.QCols.Count Then
                        Return 1
                    End If
                End If
            Next
            If Not Check_ColTypes() Then
                Return 2
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Compares column types position by position against the first block, using "" where a column
    ''' has no TabCol, so two untyped columns match. coltypes is sized to the first block's count
    ''' and used from index 1; a later block with more columns raises an index error, which returns
    ''' False.
    ''' </summary>
    Friend Function Check_ColTypes() As Boolean
        Dim qbno As Short = 0
        Dim coltypes(1) As String
        Try
            For Each qbone As aqtQB_one In qblist
                Dim colno As Short
                qbno += 1
                With qbone.qb
                    If qbno = 1 Then ReDim coltypes(.QCols.Count)
                    colno = 0
                    For Each col As QCol In .QCols
                        colno += 1
                        Dim coltype As String = ""
                        If Not col.TabCol Is Nothing Then
                            coltype = col_type2_string(col.TabCol.coltype)
                        End If
                        If qbno = 1 Then
                            coltypes(colno) = coltype
                        Else
                            If coltypes(colno) <> coltype Then
                                Return False
                            End If
                        End If
                    Next
                End With
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Swaps only the qb of entry queryno with that of entry queryno+1, so operators and bracket
    ''' counts stay at their positions. The last entry and out-of-range numbers do nothing. Entries
    ''' are reached late-bound, since the Collection is untyped.
    ''' </summary>
    Public Sub MoveUp(queryno As Short)
        Try
            If queryno < 1 Or queryno >= qblist.Count Then Exit Sub
            Dim tmpqb As aqtQB = qblist(queryno + 1).qb
            qblist(queryno + 1).qb = qblist(queryno).qb
            qblist(queryno).qb = tmpqb
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Swaps the qb of entry queryno with that of entry queryno-1 under the same rule, with
    ''' operators and brackets staying put; entry 1 cannot move.
    ''' </summary>
    Public Sub MoveDown(queryno As Short)
        Try
            If queryno < 2 Or queryno > qblist.Count Then Exit Sub
            Dim tmpqb As aqtQB = qblist(queryno - 1).qb
            qblist(queryno - 1).qb = qblist(queryno).qb
            qblist(queryno).qb = tmpqb
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One entry of the list: a block plus how it joins the blocks before it.
    ''' </summary>
    Public Class aqtQB_one
        Public qb As aqtQB
        Public union_operator As String
        Public left_brak As Short
        Public right_brak As Short
        Public Sub New(inqb As aqtQB, in_union_op As String)
            qb = inqb
            union_operator = in_union_op
            left_brak = 0
            right_brak = 0
        End Sub
        ''' <summary>
        ''' Example: left_brak 2 gives "((", and 0 gives an empty string.
        ''' </summary>
        Public ReadOnly Property lb As String
            Get
                Return New String("("c, left_brak)
            End Get
        End Property
        Public ReadOnly Property rb As String
            Get
                Return New String(")"c, right_brak)
            End Get
        End Property
    End Class
End Class

''' <summary>
''' Carries the options and results of one query run between the windows that take part in it.
''' </summary>
Friend Class AQTQueryReq
    Public KeepInvisible As Boolean = False 'if true, don't do our normal make-grid-window-visible if grid found
    Public DoRowFilter As Boolean = False 'if true, will apply row filter after query fetch
    Public datasearch_style As Short
    Public datasearch_string As String = ""
    Public datasearch2_string As String = ""
    Public button_id As String = ""
    Public elap As Single = 0.0!
    Public sql_window As dbasql = Nothing
    Public haslobfiles As Boolean = False
    Public lobfileseq As Short = 0
    Public queryname As String = ""
    Public querytime As String = ""
    Public qb_window As dbagui = Nothing
    Public DisplayGrid As Xceed.Grid.GridControl = Nothing
    Public FullSQL As String = ""
    Public find_window As dbafind = Nothing
    Public show_parms_dialog as boolean = False 'if true, run parms dialog even for REFRESH queries
    Public BuildParmsPanel as boolean= True  'If true, always build the parms panel 
    Public DoingRefresh As Boolean = False
    Public run_setparms as boolean= True    'if true, run setparms commands
    Public qc As QueryCommands             'holds query group settings (like column formattings, grid caption)
    Public has_export_stmt As Boolean                 'if true, the query has an export statement to be done after running query
    Public include_fname As String                     'If has_export_stmt is true, file name to export to
    Public include_delim As String                     'If has_export_stmt is true, field delimitor
    Public include_db As AQTDatabase                   'If has_export_stmt is true, database to use
    Public proc_window As dbarunproc = Nothing
    Public info As String = ""
    Public procname As String = ""
    Public Sub New()
        ResetSettings()
    End Sub
    ''' <summary>
    ''' Clears only the export fields and replaces qc with a fresh QueryCommands. The other fields
    ''' keep their values, so a reused request keeps its window references and flags.
    ''' </summary>
    Public Sub ResetSettings()
        has_export_stmt = False
        include_fname = ""
        include_delim = ""
        include_db = Nothing
        qc = New QueryCommands
    End Sub
End Class

Friend Class QueryCommands
    Public queryparms As Collection = Nothing
    Private vGridCaption As String = ""
    Public WindowCaption As String = ""
    Public layoutfile As String = ""
    Public ColumnFormattings As Collection = Nothing
    Public GridOptions As aqtGridOptions = Nothing
    Public Property GridCaption As String
        Get
            GridCaption = vGridCaption
        End Get
        Set(value As String)
            vGridCaption = value
        End Set
    End Property
    ''' <summary>
    ''' No return type is declared, so the string comes back typed as Object.
    ''' </summary>
    Friend Function GetWindowCaption()
        'returns window-caption, with parms substituted if required
        If WindowCaption = "" Then Return ""
        Return parms_replace(WindowCaption)
    End Function
    ''' <summary>
    ''' Parameters are detected by substitution: if parms_replace changes the text, the caption
    ''' counts as having parameters.
    ''' </summary>
    Friend Function WindowCaptionHasParms() As Boolean
        If WindowCaption = "" Then Return False
        Return (WindowCaption <> parms_replace(WindowCaption))
    End Function
End Class

Friend Class AQTCfgListQuery
    Public title As String = ""
    Public sql As String = ""
End Class

''' <summary>
''' Per-grid record of the query that filled a grid, its run details and display settings.
''' </summary>
Friend Class aqtsqlgridinfo
    Public grid_sql As String = ""
    Public grid_numparms As Short = 0
    Public vgrid_queryinfo As query_info = Nothing
    Public grid_procparms As Collection = Nothing
    Public grid_diagrec As String = ""
    Public grid_elap As String = ""
    Public grid_queryname As String = ""
    Public grid_querytime As String = ""
    Public grid_lobfileseq As Short = 0
    Public grid_haslobfiles As Boolean = False
    Public grid_history_key As String = ""
    Public grid_dbname As String = ""
    Public grdsel As GridSelection = Nothing
    Public q As aqtdbinterface.aqtquery = Nothing
    Public FullSQL As String = ""
    Public QB As aqtQB = Nothing
    Public MousePosition As Short = 0
    Public hidden_cols As Collection = Nothing
    Public grid_runtime As String = ""
    Public button_caption As String = ""
    Public grid_caption as String = ""
    Public session_gridno As Short = 0
    Public session_have_exported_grid As Boolean = False
    Public stylesheet As String = ""
    Public search1 As String = ""
    Public search2 As String = ""
    Public info As String = ""
    ''' <summary>
    ''' Wraps the public field vgrid_queryinfo, so both names read and write the same value.
    ''' </summary>
    Friend Property grid_queryinfo As query_info
        Get
            Return vgrid_queryinfo
        End Get
        Set(value As query_info)
            vgrid_queryinfo = value
        End Set
    End Property
End Class

Friend Class AQTSummCol
    Private Db As AQTDatabase
    Public tabcol As QTabCol
    Public func As String = ""
    Public aliasname As String = ""
    Public Sub New(indb As AQTDatabase, tc As QTabCol)
        Db = indb
        tabcol = tc
    End Sub
    ''' <summary>
    ''' Renders the column through formatted_name with func, then adds " as " and the alias
    ''' formatted for Db; an empty aliasname adds no alias clause.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String
        s = tabcol.formatted_name(func)
        If aliasname <> "" Then
            s = s & " as " & format_col_name(Db, aliasname, True, False)
        End If
        Return s
    End Function
End Class
''' <summary>
''' Measures wall-clock time from UtcNow ticks. It tracks total time since construction or
''' ResetTimer, and time per numbered event summed over repeated BeforeEvent/AfterEvent pairs.
''' </summary>
Public Class aqttimer
    Private start_time As TimeSpan
    Private event_time() As Double
    Private event_start() As TimeSpan
    Private NumEvents As Short
    Public Sub New(Optional NumberOfEvents As Short = 1)
        Dim i As Short
        start_time = New TimeSpan(DateTime.UtcNow.Ticks)
        ' At least one event slot is kept. The arrays are sized N+1 and used from index 1.
        If NumberOfEvents < 1 Then NumberOfEvents = 1
        ReDim event_time(NumberOfEvents)
        ReDim event_start(NumberOfEvents)
        For i = 1 To NumberOfEvents
            event_time(i) = 0.0
        Next
        NumEvents = NumberOfEvents
    End Sub
    Public Sub ResetTimer()
        start_time = New TimeSpan(DateTime.UtcNow.Ticks)
    End Sub
    Public Function GetElapsed() As String
        Return "elapsed=" & GetElapsedSecsF()
    End Function
    Public Function GetElapsedSecs() As Double
        Dim end_time As TimeSpan

        end_time = New TimeSpan(DateTime.UtcNow.Ticks)
        end_time = end_time.Subtract(start_time)
        Return end_time.TotalSeconds()
    End Function
    Public Function GetElapsedSecsF() As String
        ' Example: 3.14159 seconds formats as "3.14", and 0.5 as "0.50", because the last integer
        ' digit is a 0 placeholder.
        Return GetElapsedSecs().ToString("####0.00")
    End Function
    Public Sub BeforeEvent(Optional EventNumber As Short = 1)
        ' Event numbers above the count are ignored.
        If EventNumber > NumEvents Then Exit Sub
        event_start(EventNumber) = New TimeSpan(DateTime.UtcNow.Ticks)
    End Sub
    ''' <summary>
    ''' Adds the time since this event's last BeforeEvent, so each AfterEvent must follow a
    ''' BeforeEvent with the same number; repeated pairs add up.
    ''' </summary>
    Public Sub AfterEvent(Optional EventNumber As Short = 1)
        If EventNumber > NumEvents Then Exit Sub
        Dim end_time As TimeSpan
        end_time = New TimeSpan(DateTime.UtcNow.Ticks)
        end_time = end_time.Subtract(event_start(EventNumber))
        event_time(EventNumber) = event_time(EventNumber) + end_time.TotalSeconds
    End Sub
    Public Function EventTime(Optional EventNumber As Short = 1) As Double
        ' Event numbers above the count read as 0 seconds.
        If EventNumber > NumEvents Then
            EventTime = 0
        Else
            EventTime = event_time(EventNumber)
        End If
    End Function
End Class
''' <summary>
''' Window position, size and divider positions, saved to and restored from a comma-separated
''' string.
''' </summary>
Friend Class AQTWindowInfo
    Public LeftPos As Integer = 0
    Public Top As Integer = 0
    Public Height As Integer = 0
    Public Width As Integer = 0
    Public fType As Integer = 0
    Public tabkey As String = ""
    Public Maximised As Boolean = False
    Public changed As Boolean = False
    Public Dividor1 As Integer = 0
    Public Dividor2 As Integer = 0
    Public Initialized As Boolean = False
    Public IsDefault As Boolean = False
    Public Sub New()
        init()
    End Sub
    ''' <summary>
    ''' tabkey is not reset here; its only empty value is its initializer.
    ''' </summary>
    Public Sub init()
        LeftPos = 0
        Top = 0
        Height = 0
        Width = 0
        fType = 0
        Maximised = False
        changed = False
        Dividor1 = 0
        Dividor2 = 0
        Initialized = False
        IsDefault = False
    End Sub
    Public Overrides Function ToString() As String
        Dim s As String
        ' The order is height, width, top, left, then Y or N for maximised, with dividers appended
        ' only when either is nonzero. Example: "400,600,10,20,N" or "400,600,10,20,Y,150,0".
        s = Height.ToString & "," & Width.ToString & "," & Top.ToString & "," & LeftPos.ToString & "," & IIf(Maximised, "Y", "N")
        If Dividor1 <> 0 Or Dividor2 <> 0 Then
            s = s & "," & Dividor1.ToString & "," & Dividor2.ToString
        End If
        Return s
    End Function
    Public Sub FromString(windowsettings As String)
        ' Index 0 is unused; fields 1 to 7 follow the ToString order.
        Dim numbers(7) As String
        Call splitup_line_simple(windowsettings, ",", 7, numbers, True, True, False, False, "", False, False, False)
        Height = Val(numbers(1))
        Width = Val(numbers(2))
        Top = Val(numbers(3))
        LeftPos = Val(numbers(4))
        Maximised = (numbers(5) = "Y")
        Dividor1 = Val(numbers(6))
        Dividor2 = Val(numbers(7))
        ' A zero height or width, as from an empty or short string, is replaced by 50 so the
        ' window keeps a visible size.
        If Height = 0 Then
            Height = 50
        End If
        If Width = 0 Then
            Width = 50
        End If
        ' Only an empty settings string marks the window as default.
        IsDefault = (windowsettings = "")
    End Sub
End Class

''' <summary>
''' Two-way lookup between display text and code. With duplicates, the first pair added wins in both
''' directions.
''' </summary>
Friend Class aqtxref
    Public items As Collection
    Public Sub New()
        items = New Collection
    End Sub
    Public Sub additem(text As String, code As String)
        Dim i As New aqtxref_item
        i.text = text
        i.code = code
        items.Add(i)
    End Sub
    Public Function GetText(code As String) As String
        Dim i As aqtxref_item
        Dim ret As String
        i = New aqtxref_item
        ret = ""
        For Each i In items
            If i.code = code Then
                ret = i.text
                Return ret
            End If
        Next
        ' An unmatched code starting with "obj" is returned as its own text; any other unmatched
        ' code gives an empty string.
        If code.StartsWith("obj") Then ret = code
        Return ret
    End Function
    Public Function GetCode(text As String) As String
        Dim i As aqtxref_item
        Dim ret As String
        i = New aqtxref_item
        ret = ""
        ' Nothing gives an empty code before StartsWith is reached; otherwise the same "obj"
        ' fallback applies as in GetText.
        If text Is Nothing Then
            ret = ""
        Else
            For Each i In items
                If i.text = text Then
                    ret = i.code
                    Return ret
                End If
            Next
            If text.StartsWith("obj") Then ret = text
        End If
        Return ret
    End Function
End Class
Friend Class aqtxref_item
    Public text As String
    Public code As String
End Class
