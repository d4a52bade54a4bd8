' Builds a chart on an Xceed ChartControl from either the visible rows of an Xceed grid or the
' result of the chart's stored SQL, and saves, reloads, exports and scripts that chart. get_data
' fills the private datatab table, and DrawChart then rebuilds the Xceed series and axes before
' ReloadData pushes datatab rows into them through load_series. The AQTChartSeries objects in
' chart_series carry the column positions that get_data sets and load_series reads, so get_data
' must run before DrawChart. Chart definitions round-trip as a "--aqt chart" script through
' ToScript and FromScript, and the labels collection mirrors the chart's header and footer labels
' by position.
Imports Xceed.Grid
Imports Xceed.Chart
Imports System.Drawing.Imaging
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Core


''' <summary>
''' Holds one chart's definition: series, label column, z axis, exclude rules, top-N settings,
''' captions and SQL source. It also holds the working datatab from the last fetch. The constructor
''' copies the given control's existing labels into the labels collection.
''' </summary>
Friend Class AQTChart

    Public LabelColumnName As String = ""
    Public LabelColumnTitle As String = ""
    ''' <summary>
    ''' Position of the label column: the grid column index, or the query column number. A query
    ''' column number of 0 is rejected with "Select a Label column".
    ''' </summary>
    Private LabelColNumber As Int16
    ''' <summary>
    ''' Single-letter type code of the label column. "N" gives a Double datatab column and numeric
    ''' formatting; "D", "T" and "S" give DateTime columns. "S" values are converted with
    ''' TimeStampToDate on the way in. The code also drives X-axis formatting, scaling and label
    ''' conversion.
    ''' </summary>
    Public LabelColType As String = ""
    ''' <summary>
    ''' Working table rebuilt by every successful get_data. Column 0 is "Label", then one column per
    ''' active series at that series' DataTableIndex. Next comes "zaxis" at ZAxisDataColNum when the
    ''' z axis is used, then one column per bubble-size column.
    ''' </summary>
    Private datatab As DataTable
    ''' <summary>
    ''' Read only when a chart holds more than one bar or area series. The values "none",
    ''' "clustered", "stacked" and "stackedperc" pick the multi-series mode; area series treat any
    ''' other value as plain series mode.
    ''' </summary>
    Public stacked_type As String = ""
    ''' <summary>
    ''' AQTChartSeries objects in insertion order. Their SeqNo gives the plotting order used by
    ''' chart_series_sorted, and their Active flag decides whether they are fetched and drawn at
    ''' all.
    ''' </summary>
    Public chart_series As Collection = New Collection
    Public chartname As String = ""
    Public layoutfile As String = ""
    Public saveFileName As String
    Public sql As String = ""
    Public dbname As String = ""
    Public get_data_from_sql As Boolean = False
    Public db As AQTDatabase
    Public querycols As Collection
    Public inc_labelnull As Boolean
    Public ScalingSelected As Boolean = False
    ''' <summary>
    ''' Set by SetScalingMode to ScalingSelected And CanUseScaling, then passed by ReloadData to
    ''' load_series as the doingscale switch. It therefore reflects the state at the last DrawChart,
    ''' not the current selection.
    ''' </summary>
    Private ScalingUsed As Boolean = False
    Public AxisDateFormat As Xceed.Chart.Utilities.ValueFormat = Xceed.Chart.Utilities.ValueFormat.Custom
    Public AxisCustomFormat As String = opt.date_format.value
    Public PreDefinedTextLayout As Int16 = 1
    Public ShowZaxis As Boolean = False
    ''' <summary>
    ''' Recomputed at the start of each get_data from ShowZaxis and CanUseZAxis. It is then cleared
    ''' again when the z column resolves to index 0.
    ''' </summary>
    Public ZAxisUsed As Boolean = False
    Public ZAxisColName As String = ""
    Private ZAxisColNum As Int16 = 0
    Private ZAxisColType As String = 0
    ''' <summary>
    ''' datatab column holding the z values, set while the columns are built. Both fetch loops and
    ''' load_series read it only when ZAxisUsed is True.
    ''' </summary>
    Private ZAxisDataColNum As Int16 = 0
    Friend ZAxisLabelAlignment As Xceed.Chart.Core.PredefinedTextLayout = Xceed.Chart.Core.PredefinedTextLayout.VerticalText

    Public DataTime As String = ""   'store last time chart was updated

    'variables to exclude values
    Public ExcludeVals As Collection = New Collection
    ''' <summary>
    ''' When False, load_series plots only the first ChartNumVals rows that pass the filters, after
    ''' a descending sort on the first data column if ChartHighest is set. With ExcludeUseOther the
    ''' remaining rows are summed per series into one extra point labelled ExcludeOtherString
    ''' instead of being dropped.
    ''' </summary>
    Public ChartAll As Boolean = True
    Public ChartHighest As Boolean = False
    Public ChartNumVals As Int32 = 20
    Public ExcludeUseOther As Boolean = True
    Public ExcludeOtherString As String = "Other"
    ''' <summary>
    ''' When True, a row whose values are null in every active series is skipped in load_series.
    ''' That row still counts toward ChartNumVals.
    ''' </summary>
    Public ExcludeNulls As Boolean = True

    'label options
    Public ChartCaption As String = ""
    Public autolabel As Boolean = True
    ''' <summary>
    ''' Turns every series into a running total. A single series can also do this on its own through
    ''' its cummulative flag; load_series ORs the two.
    ''' </summary>
    Public Cummulative As Boolean = False
    Public ExportFile As String = ""  'automatically export to this file when chart redraw
    Public ExportImageSize As String = ""   'image size

    Public xaxis_logarithmic_scale As Boolean = False
    Public yaxis_logarithmic_scale As Boolean = False
    Public y2axis_logarithmic_scale As Boolean = False
    Public zaxis_logarithmic_scale As Boolean = False

    ''' <summary>
    ''' chart_label entries matching the ChartControl's Labels by position. Replace_All_Chart_Labels
    ''' pairs the nth entry with the nth chart label, so adds and removals must keep both lists in
    ''' the same order.
    ''' </summary>
    Public labels As Collection = New Collection

    ''' <summary>
    ''' LoadLabels runs at construction so that labels already present on the control, for example
    ''' from a loaded layout, have chart_label entries before any auto label or script handling.
    ''' </summary>
    Public Sub New(ByRef chartcontrol As ChartControl)
        'constructor - sets defaults
        LoadLabels(chartcontrol)
    End Sub

    ''' <summary>
    ''' Returns "" on success, or an error or warning text. ZAxisUsed is settled first because both
    ''' fetch paths decide from it whether to add the zaxis column. abort is a shared flag checked
    ''' by the progress loops. It is reset before the fetch so a stale abort does not stop this
    ''' fetch, and after it so the next fetch starts clean.
    ''' </summary>
    Public Function get_data(ByVal xc As ChartControl, ByVal xg As GridControl, ByVal stat As ToolStripStatusLabel, ByVal ca As Button, Optional abortbutton As ToolStripButton = Nothing, Optional getcols As Boolean = False, Optional ByRef qr As AQTQueryReq = Nothing) As String
        'get data from the grid or by running SQL - store data in datatab
        ZAxisUsed = ShowZaxis And CanUseZAxis(xc)
        abort = False
        Dim msg As String
        If get_data_from_sql Then
            'get the data from the database
            msg = get_data_from_query(stat, qr, ca, abortbutton, getcols)
            ' The parameter prompt is switched off on the request after the run, so a qr handed
            ' back into later calls carries that setting.
            If qr IsNot Nothing Then qr.show_parms_dialog = False
            ' Only SQL fetches stamp DataTime. ToScript writes this stamp as the time= clause when
            ' chart info is requested.
            DataTime = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Else
            'get data from the grid - may no longer be in grid if chart started from query
            msg = get_data_from_grid(xg, stat)
        End If
        If msg = "" Then
        Else
            If dbug Then err_msg_debug("AQTChart>getdata", msg, "")
        End If
        abort = False
        Return msg
    End Function

    ''' <summary>
    ''' Resolves each active series, the label column, the optional z column and any bubble-size
    ''' columns to grid column indexes by title. It then builds datatab to match and copies the
    ''' rows. Each lookup failure returns its message at once, leaving the previous datatab in
    ''' place. Any exception is returned as its message text.
    ''' </summary>
    Private Function get_data_from_grid(ByVal xg As Xceed.Grid.GridControl, ByVal stat As ToolStripStatusLabel) As String
        'get data from smart grid and store in datatab
        Dim colno As Int32
        Dim sortcol As Int32
        Try
            'get the data from the selected grid rows
            If xg Is Nothing Then Return ""
            If xg.IsDisposed Then Return "Warning: data no longer available - Data Display window may have been closed"
            'get Data columns
            Dim msg As String = ""
            Dim datacolcount As Int16 = 0
            For Each se As AQTChartSeries In chart_series_sorted()
                ' -1 marks the series as unresolved until its grid column is found.
                se.DataColNo = -1
                Dim gcol As Xceed.Grid.Column = get_data_from_grid_findcol(xg, se.ColName, msg)
                If gcol IsNot Nothing Then
                    se.DataColNo = gcol.Index
                    se.ColType = get_coltype_from_gridcol2(db, gcol)
                    datacolcount = datacolcount + 1
                Else
                    Return msg
                End If
            Next
            ' With no active series the loop above adds nothing, so this is the only way a zero
            ' count arises here.
            If datacolcount = 0 Then Return "Select at least one Data column"
            'get Label column
            Me.LabelColNumber = 0
            Dim c As Xceed.Grid.Column = get_data_from_grid_findcol(xg, LabelColumnName, msg)
            If c IsNot Nothing Then
                LabelColNumber = c.Index
                Me.LabelColType = get_coltype_from_gridcol(c)
            Else
                Return msg
            End If
            'get zaxis
            Me.ZAxisColNum = 0
            If Me.ZAxisUsed Then
                Dim zaxiscol As Xceed.Grid.Column = get_data_from_grid_findcol(xg, Me.ZAxisColName, msg)
                If zaxiscol IsNot Nothing Then
                    ZAxisColNum = zaxiscol.Index
                    Me.ZAxisColType = get_coltype_from_gridcol(zaxiscol)
                Else
                    Return "Zaxis " & msg
                End If
            End If
            ' A z column found at grid index 0 also switches the z axis off, because 0 doubles as
            ' the "not set" value of ZAxisColNum.
            Me.ZAxisUsed = Me.ZAxisUsed And Me.ZAxisColNum > 0

            'get bubble sizes
            For Each se As AQTChartSeries In chart_series_sorted()
                ' Both bubble indexes are reset first, so a series that is no longer a bubble, or
                ' has lost its size column, gets no size data from an earlier fetch.
                se.bubble_sizecolno = 0
                se.bubble_sizecolindex = 0
                If se.SeriesType = "bubble" And se.bubble_sizecol <> "" Then
                    'need to set bubble size column
                    Dim c2 As Xceed.Grid.Column = get_data_from_grid_findcol(xg, se.bubble_sizecol, msg)
                    If c2 IsNot Nothing Then
                        se.bubble_sizecolno = c2.Index
                    Else
                        Return "Size " & msg
                    End If
                End If
            Next

            'set up data columns
            datatab = New DataTable
            ' The label column's .NET type comes from the type code: Double for "N", DateTime for
            ' "D"/"T"/"S", String otherwise.
            Dim dcol As DataColumn = New DataColumn("Label", get_system_type_from_coltype(Me.LabelColType))
            datatab.Columns.Add(dcol)
            'add data columns
            datacolcount = 0
            ' Data columns follow chart_series_sorted, so DataTableIndex runs 1, 2, 3... in SeqNo
            ' order, and the row loop below relies on that same order. A title already in the
            ' table gets the running count appended. For example, two series on a "Sales" column
            ' give "Sales" and "Sales1".
            For Each se As AQTChartSeries In chart_series_sorted()
                colno = se.DataColNo
                Dim newcolname As String = xg.Columns(colno).Title
                For Each dc2 As DataColumn In datatab.Columns
                    If newcolname = dc2.ColumnName Then newcolname = xg.Columns(colno).Title & datacolcount.ToString
                Next
                dcol = New DataColumn(newcolname, xg.Columns(colno).DataType)
                datatab.Columns.Add(dcol)
                datacolcount = datacolcount + 1
                se.DataTableIndex = datacolcount
            Next
            ' The z column goes straight after the data columns. With two series it lands at index
            ' 3, and bubble-size columns then start at 4.
            If Me.ZAxisUsed Then
                dcol = New DataColumn("zaxis", get_system_type_from_coltype(Me.ZAxisColType))
                datatab.Columns.Add(dcol)
                datacolcount = datacolcount + 1
                ZAxisDataColNum = datacolcount
            End If
            'add columns for the bubble sizes
            For Each se As AQTChartSeries In chart_series_sorted()
                ' Only series whose size column was found get a datatab column.
                ' bubble_sizecolindex records its position for the row copy and for load_series.
                If se.bubble_sizecolno <> 0 Then
                    colno = se.bubble_sizecolno
                    Dim newcolname As String = xg.Columns(colno).Title
                    For Each dc2 As DataColumn In datatab.Columns
                        If newcolname = dc2.ColumnName Then newcolname = xg.Columns(colno).Title & datacolcount.ToString
                    Next
                    dcol = New DataColumn(newcolname, xg.Columns(colno).DataType)
                    datatab.Columns.Add(dcol)
                    datacolcount = datacolcount + 1
                    se.bubble_sizecolindex = datacolcount     'store this for when we later add the data
                End If
            Next

            ' SetExcludeCols maps rule column names to datatab ordinals, so it has to run after
            ' every column is added and before load_series reads the rules.
            SetExcludeCols()

            'now add each data row
            Dim newrow(datacolcount) As Object
            Dim rowcount As Int32 = 0
            ' GetSortedDataRows(True) yields rows in the grid's current sort order. Rows whose
            ' Visible is False are left out of the chart.
            For Each dr As Xceed.Grid.DataRow In xg.GetSortedDataRows(True)
                If abort Then Exit For
                If dr.Visible Then
                    'add label and first value col
                    sortcol = LabelColNumber
                    If Me.LabelColType = "S" Then
                        ' Timestamp labels are converted so they fit the DateTime column type
                        ' chosen for code "S".
                        newrow(0) = ModString.TimeStampToDate(dr.Cells(sortcol).Value)
                    Else
                        newrow(0) = dr.Cells(sortcol).Value
                    End If
                    'add rest of datavalues
                    Dim datarowcount As Int32 = 0
                    ' This walks the same sorted list that assigned DataTableIndex, so the counter
                    ' datarowcount equals each series' DataTableIndex.
                    For Each se As AQTChartSeries In chart_series_sorted()
                        datarowcount = datarowcount + 1
                        newrow(datarowcount) = dr.Cells(se.DataColNo).Value
                        'add bubble size if bubble chart
                        If se.bubble_sizecolindex > 0 Then
                            newrow(se.bubble_sizecolindex) = dr.Cells(se.bubble_sizecolno).Value
                        End If
                    Next
                    'add zaxis
                    If Me.ZAxisUsed Then
                        newrow(ZAxisDataColNum) = dr.Cells(Me.ZAxisColNum).Value
                    End If
                    datatab.Rows.Add(newrow)

                    rowcount = rowcount + 1
                    ' Every 100 rows the status label is updated and DoEvents lets the UI run.
                    ' That is when an abort click can set abort and end the loop early; rows
                    ' already added stay in datatab.
                    If rowcount Mod 100 = 0 Then
                        fetch_message(stat, rowcount, False)
                        DoEvents()
                    End If
                End If
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Matches the grid column title case-insensitively and returns the first match. msg is set
    ''' only when nothing matches. An exception returns Nothing without setting msg.
    ''' </summary>
    Private Function get_data_from_grid_findcol(ByVal xg As Xceed.Grid.GridControl, ByVal colname As String, ByRef msg As String) As Xceed.Grid.Column
        Try
            For Each c As Xceed.Grid.Column In xg.Columns
                If StrComp(colname, c.Title, CompareMethod.Text) = 0 Then
                    Return c
                End If
            Next
            msg = "Column " & colname & " not found in grid"
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the aqtcolinfo stored in the column's Tag when present, otherwise type 1. col_type2
    ''' turns the number into the single-letter code used across this class.
    ''' </summary>
    Private Function get_coltype_from_gridcol(ByVal col As Xceed.Grid.Column) As String
        Dim coltype As Int16 = 1
        If col.Tag IsNot Nothing Then
            If TypeOf col.Tag Is aqtdbinterface.aqtcolinfo Then coltype = CType(col.Tag, aqtdbinterface.aqtcolinfo).coltype
        End If
        Return col_type2(coltype)
    End Function

    ''' <summary>
    ''' Returns the database-group-specific type name for the column. It falls back to "CHAR" when
    ''' there is no db or the lookup throws.
    ''' </summary>
    Private Function get_coltype_from_gridcol2(ByVal db As AQTDatabase, ByVal col As Xceed.Grid.Column) As String
        Dim s As String = "CHAR"
        Try
            Dim coltype As Int16 = 1
            If db Is Nothing Then Exit Try
            If col.Tag IsNot Nothing Then
                If TypeOf col.Tag Is aqtdbinterface.aqtcolinfo Then coltype = CType(col.Tag, aqtdbinterface.aqtcolinfo).coltype
            End If
            s = col_type(db.db_group, coltype, False)
        Catch ex As Exception
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Maps the single-letter code to the .NET type of a datatab column. Unknown or empty codes
    ''' fall back to String.
    ''' </summary>
    Private Function get_system_type_from_coltype(ByVal coltype As String) As Type
        Try
            Select Case coltype
                Case "N"
                    Return GetType(Double)
                Case "D", "T", "S"
                    Return GetType(DateTime)
                Case Else
                    Return GetType(String)
            End Select
        Catch ex As Exception
            Return GetType(String)
        End Try
    End Function

    ''' <summary>
    ''' Runs the chart's SQL, then follows the same steps as get_data_from_grid. It resolves columns
    ''' by name in the query's column list, builds datatab and fetches rows one at a time. With
    ''' getcols it only runs the query for its column list and returns before touching datatab.
    ''' Failures end up in mess and are returned. The query is closed on both the success and
    ''' failure paths.
    ''' </summary>
    Private Function get_data_from_query(ByVal stat As ToolStripStatusLabel, ByRef qr As AQTQueryReq, ByVal ca As Button, ByVal abortbutton As ToolStripButton, Optional getcols As Boolean = False) As String
        'get the data table from the query.
        'if successful, copy the important columns to datatab table and return ""
        'if failed, return an error message

        Dim method As String = "AQTChart.get_data_from_query"
        Dim msg2 As String = ""
        Dim mess As String = ""
        Dim query As aqtdbinterface.aqtquery = Nothing
        Dim colno As Int32
        Dim sortcol As Int32
        Dim datacolcount As Int16 = 0

        Dim gotdata As Boolean
        Dim recs As Int16
        Dim selcol() As Int16
        Dim qtab As String = ""
        Dim querytype As String
        Dim se As AQTChartSeries

        Try
            'check that databases are ok
            If db Is Nothing Then
                ' db is looked up by name only when not already set, and the found connection is
                ' kept for later calls.
                db = get_db(Me.dbname)
                If db Is Nothing Then
                    ' In getcols mode a missing database falls through with mess still empty, so
                    ' the caller gets "" instead of an error.
                    If Not getcols Then
                        If Me.dbname = "" Then
                            mess = "Error: no database defined for this Chart"
                        Else
                            mess = "Error: you are not connected to database " & Me.dbname
                        End If
                    End If
                    Exit Try
                End If
            End If

            'run the sql - store result in datatab
            Dim abortles As Int32 = 0
            ' A request created here asks for parameters; get_data turns that prompt off after the
            ' run.
            If qr Is Nothing Then qr = New AQTQueryReq : qr.show_parms_dialog = True
            ' Splits the script on LF. Lines that isaqtcomm recognises are run through
            ' interpret_aqtcomm after dropping a trailing CR, and are left out of the SQL. Every
            ' other line is rejoined with LF into qtab, the text actually sent to do_sql_new.
            Dim lines As Collection = splitup_line_coll(Me.sql, vbLf, True, False, False, "", False, False, False, False, False, False, False, False)
            qtab = ""
            For Each xline As String In lines
                Dim s1 As String
                '------------
                'add until we find an embedded command
                '-----------
                If isaqtcomm(xline) Then
                    s1 = vbCr
                    xline = remove_last_char(xline, s1)
                    msg2 = interpret_aqtcomm(xline, db, db, msg2, stat, ca, abortbutton, Nothing, qr)
                Else
                    s1 = vbLf
                    qtab = concat(qtab, xline, s1)
                End If
            Next

            ' "C" asks do_sql_new for the column list only, "P" for a normal run whose rows are
            ' fetched below.
            If getcols Then querytype = "C" Else querytype = "P"
            do_sql_new(db, qtab, method, opt.maxrows(db), 1000, Nothing, querytype, gotdata, msg2, abortles, False, stat, ca, query,
                       True, False, False, False, False, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False,
                       True, False, False, False, Nothing, False, False, Nothing, querycols, Nothing, abortbutton, Nothing, qr, "", Nothing, True)
            'do_sql may change the sql text, so the SQL in the script is not necessarily the same string as runs the query.
            If Not gotdata Then
                mess = msg2
                Exit Try
            End If
            ' In getcols mode the columns are now available through querycols, and nothing else is
            ' changed.
            If getcols Then Return ""

            'process the columns
            ReDim selcol(Me.chart_series.Count)
            ' Unlike the grid path, this walks chart_series_active in collection order. DataColNo
            ' here holds the query column number, which indexes each fetched row array r2.
            For Each se In chart_series_active()
                colno = 0
                Dim f As aqtdbinterface.aqtcolinfo = get_data_from_query_findcol(query, se.ColName, mess)
                If f IsNot Nothing Then
                    se.DataColNo = f.ColNo
                    se.ColType = col_type(db.db_group, f.coltype, False)
                    datacolcount = datacolcount + 1
                Else
                    Exit Try
                End If
            Next
            If datacolcount = 0 Then
                mess = "Select at least one Data column"
                Exit Try
            End If

            Me.LabelColNumber = 0
            Dim lblcol As aqtdbinterface.aqtcolinfo = get_data_from_query_findcol(query, LabelColumnName, mess)
            If lblcol IsNot Nothing Then
                LabelColNumber = lblcol.ColNo
                LabelColType = col_type2(lblcol.coltype)
            Else
                Exit Try
            End If
            ' Column number 0 is treated as no label column even when the name was found.
            If LabelColNumber = 0 Then
                mess = "Select a Label column"
                Exit Try
            End If

            Me.ZAxisColNum = 0
            If Me.ZAxisUsed Then
                Dim zaxiscol As aqtdbinterface.aqtcolinfo = get_data_from_query_findcol(query, Me.ZAxisColName, mess)
                If zaxiscol IsNot Nothing Then
                    ZAxisColNum = zaxiscol.ColNo
                    Me.ZAxisColType = col_type2(zaxiscol.coltype)
                Else
                    Exit Try
                End If
            End If
            ' As in the grid path, a z column number of 0 turns the z axis off.
            Me.ZAxisUsed = Me.ZAxisUsed And Me.ZAxisColNum > 0

            'get bubble sizes
            For Each se In chart_series_active()
                se.bubble_sizecolno = 0
                If se.SeriesType = "bubble" And se.bubble_sizecol <> "" Then
                    'need to set bubble size column
                    Dim c2 As aqtdbinterface.aqtcolinfo = get_data_from_query_findcol(query, se.bubble_sizecol, mess)
                    If c2 IsNot Nothing Then
                        se.bubble_sizecolno = c2.ColNo
                    Else
                        mess = "Size " & mess
                        Exit Try
                    End If
                End If
            Next

            'set up data columns
            datatab = New DataTable
            Dim dcol As DataColumn = New DataColumn("Label", get_system_type_from_coltype(Me.LabelColType))
            datatab.Columns.Add(dcol)
            'add data columns
            datacolcount = 0
            ' DataTableIndex is numbered in the same active order that the row loop uses, so each
            ' series writes to its own column.
            For Each se In chart_series_active()
                colno = se.DataColNo
                Dim f As aqtdbinterface.aqtcolinfo = CType(query.Columns(colno), aqtdbinterface.aqtcolinfo)
                Dim newcolname As String = f.colname
                For Each dc3 As DataColumn In datatab.Columns
                    If newcolname = dc3.ColumnName Then newcolname = f.colname & datacolcount.ToString
                Next
                dcol = New DataColumn(newcolname, GetSystemTypeFromColtype(f.coltype))
                datatab.Columns.Add(dcol)
                datacolcount = datacolcount + 1
                se.DataTableIndex = datacolcount
            Next
            ' The z column sits after the data columns; ZAxisDataColNum records its index for the
            ' row copy and for load_series.
            If Me.ZAxisUsed Then
                dcol = New DataColumn("zaxis", get_system_type_from_coltype(Me.ZAxisColType))
                datatab.Columns.Add(dcol)
                datacolcount = datacolcount + 1
                ZAxisDataColNum = datacolcount
            End If
            'add columns for the bubble sizes
            For Each se In chart_series_active()
                se.bubble_sizecolindex = 0
                If se.bubble_sizecolno <> 0 Then
                    colno = se.bubble_sizecolno
                    Dim f As aqtdbinterface.aqtcolinfo = CType(query.Columns(colno), aqtdbinterface.aqtcolinfo)
                    Dim newcolname As String = f.colname
                    For Each dc3 As DataColumn In datatab.Columns
                        If newcolname = dc3.ColumnName Then newcolname = f.colname & datacolcount.ToString
                    Next
                    dcol = New DataColumn(newcolname & datacolcount.ToString, GetSystemTypeFromColtype(f.coltype))
                    datatab.Columns.Add(dcol)
                    datacolcount = datacolcount + 1
                    se.bubble_sizecolindex = datacolcount     'store this for when we later add the data
                End If
            Next

            ' Exclude rule columns are resolved against the finished datatab before any row is
            ' loaded.
            SetExcludeCols()

            'now add each data row
            Dim newrow(datacolcount) As Object
            Dim r2(abortles) As String
            ' FetchOne fills r2 with one row and returns 0 when a row was read. The loop ends on
            ' any other return, or when abort is set, for example after the abort button is
            ' pressed during a DoEvents pause.
            recs = query.FetchOne(r2, 1000, Nothing, False, False, False, False, False, True, "", "", "", False, False)
            Dim rows As Int32 = 0
            If abortbutton IsNot Nothing Then abortbutton.Enabled = True
            While recs = 0 And Not abort
                rows = rows + 1
                'add label and first value col
                sortcol = LabelColNumber
                If Me.LabelColType = "S" Then
                    ' Timestamp labels are converted so they fit the DateTime label column.
                    newrow(0) = ModString.TimeStampToDate(r2(sortcol))
                Else
                    newrow(0) = r2(sortcol)
                End If
                'add rest of datavalues
                For Each se In chart_series_active()
                    ' Values are copied by DataTableIndex and query column number rather than by
                    ' loop position. The datacolcount variable is only borrowed here as a
                    ' temporary.
                    colno = se.DataTableIndex
                    datacolcount = se.DataColNo
                    newrow(colno) = r2(datacolcount)
                    If se.bubble_sizecolindex > 0 Then
                        newrow(se.bubble_sizecolindex) = r2(se.bubble_sizecolno)
                    End If
                Next
                'add zaxis
                If Me.ZAxisUsed Then
                    newrow(ZAxisDataColNum) = r2(Me.ZAxisColNum)
                End If
                datatab.Rows.Add(newrow)

                ' Progress and DoEvents every 100 rows, as in the grid path; this is the point
                ' where an abort click can take effect.
                If rows Mod 100 = 0 Then
                    fetch_message(stat, rows, False)
                    DoEvents()
                End If
                recs = query.FetchOne(r2, 1000, Nothing, False, False, False, False, False, True, "", "", "", False, False)
            End While
            query.CloseQuery(method, True)
            If abortbutton IsNot Nothing Then abortbutton.Enabled = False
            Return ""
        Catch ex As Exception
            mess = ex.Message
        End Try
        ' Failure path: the query may already be open, so it is closed before the message is
        ' returned.
        If query IsNot Nothing Then query.CloseQuery(method, True)
        Return mess
    End Function

    ''' <summary>
    ''' Case-insensitive name match against the query's aqtcolinfo list. msg is set only when no
    ''' column matches.
    ''' </summary>
    Private Function get_data_from_query_findcol(ByVal q As aqtdbinterface.aqtquery, ByVal colname As String, ByRef msg As String) As aqtdbinterface.aqtcolinfo
        Try
            For Each col As aqtdbinterface.aqtcolinfo In q.Columns
                If StrComp(colname, col.colname, CompareMethod.Text) = 0 Then
                    Return col
                End If
            Next
            msg = "Column " & colname & " cannot be found in the query"
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds every chart series from chart_series and reloads the data, so datatab must already
    ''' be filled by get_data. Each series is recreated by type, attached to the primary, secondary
    ''' or a custom Y axis, and then the axis titles, X scaling and depth-axis mode are set.
    ''' SetScalingMode must run before ReloadData because load_series reads the ScalingUsed value it
    ''' sets.
    ''' </summary>
    Public Sub DrawChart(ByVal xc As ChartControl)
        'draw the chart from the datatab table.
        'call get_data to store the data in datatab before calling this
        Dim s As AQTChartSeries
        Dim xc_series As Xceed.Chart.Core.Series
        Dim seqno As Int16
        Dim xc_axis As Xceed.Chart.Core.Axis
        Dim axid As Int32

        If xc Is Nothing Then Return
        If xc.Charts.Count = 0 Then Return
        Dim xc_chart As Chart = xc.Charts(0)
        'clear and re-draw chart
        If is_64bit_mode() Then
            If Me.Chart3D(xc) = True Then Me.Chart3D(xc) = False
        End If

        seqno = 0
        Dim se1 As AQTChartSeries = Nothing
        ' Each series with a live Xceed series saves that series' settings first. A series without
        ' one copies the settings of the first series that had one, but only once, guarded by
        ' Init. All links are then dropped because the chart's series are cleared just below.
        For Each s In chart_series
            If s.Series IsNot Nothing Then
                s.SaveSeriesInfo(xc)   'should already be saved, but if cleared, get the ones setup from the chart
                If se1 Is Nothing Then se1 = s
            Else
                If Not s.Init Then s.CopyFrom(se1) : s.Init = True
            End If
            s.Series = Nothing
        Next

        ' Axes(2) is used as the X axis throughout. Its labels are cleared here and refilled row
        ' by row in load_series, and AutoLabels is off so only those labels show.
        Dim xaxis As Axis = CType(xc_chart.Axes(2), Axis)
        xc_chart.Series.Clear()
        xaxis.Labels.Clear()
        xaxis.DimensionScale.AutoLabels = False
        xaxis.SetPredefinedTextLayout(Me.PreDefinedTextLayout)

        ' Moves the two standard Y axis titles 50 pixels outward (left for axis 0, right for axis
        ' 1) and keeps their vertical offsets.
        CType(xc_chart.Axes(0), Axis).TitleText.Offset = New Point(-50, CType(xc_chart.Axes(0), Axis).TitleText.Offset.Y)
        CType(xc_chart.Axes(1), Axis).TitleText.Offset = New Point(50, CType(xc_chart.Axes(1), Axis).TitleText.Offset.Y)

        Dim RightAxis As Boolean = False

        'hide custom axes until we need them
        For Each xc_axis In xc_chart.Axes
            If xc_axis.AxisId > 6 Then
                If dbug Then mod_trace("DrawChart.SetAxisNotVisible", xc_axis.AxisId, "Axis=" & xc_axis.Title, "", "", "", "", "", "")
                xc_axis.Visible = False
            End If
        Next

        'setup the series
        For Each s In chart_series_sorted()
            seqno = seqno + 1
            xc_series = Nothing
            ' A series with no type takes the type of the first Xceed series already created in
            ' this pass, or "bar" when it is the first.
            If s.SeriesType = "" Then
                'use the series type of the first series set up
                If xc_chart.Series.Count > 0 Then
                    s.SeriesType = GetSeriesType(xc_chart.Series(0))
                Else
                    s.SeriesType = "bar"
                End If
            End If

            Select Case s.SeriesType
                Case "bar"
                    xc_series = Me.CreateSeriesBar(xc, xc_chart, s)
                Case "pie"
                    xc_series = Me.CreateSeriesPie(xc, xc_chart, s)
                Case "line"
                    xc_series = Me.CreateSeriesLine(xc, xc_chart, s, Me.ZAxisUsed)
                Case "area"
                    xc_series = Me.CreateSeriesArea(xc, xc_chart, s)
                Case "point"
                    xc_series = Me.CreateSeriesPoint(xc, xc_chart, s, Me.ZAxisUsed)
                Case "bubble"
                    xc_series = Me.CreateSeriesBubble(xc, xc_chart, s, Me.ZAxisUsed)
                Case Else
                    'unknown type
            End Select
            s.Series = xc_series
            If xc_series IsNot Nothing Then xc_series.Name = s.SeriesTitle
            ' An unknown type or a failed creation leaves s.Series as Nothing. load_series and the
            ' axis code then skip that series.
            If xc_series Is Nothing Then Continue For

            SetLegend(xc.Legends(0), s)

            'now attach series to axis
            xc_axis = Nothing
            ' A stored AxisId from 7 up to the axis count reuses that custom axis. Otherwise the
            ' first custom axis no series refers to is used, and a new one is added when none is
            ' free.
            If s.ShowOnCustomAxis Then
                'use existing axis
                If s.AxisId > 6 And s.AxisId < xc.Charts(0).Axes.Count Then
                    xc_axis = CType(xc.Charts(0).Axes(s.AxisId), Xceed.Chart.Core.Axis)
                    If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " using existing axis " & xc_axis.AxisId, "", "", "", "", "", "", "")
                Else
                    xc_axis = Me.GetUnusedCustomAxis(xc_chart)
                    If xc_axis Is Nothing Then
                        'need to add a new axis
                        If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " creating new axis", "", "", "", "", "", "", "")
                        xc_axis = Me.AddCustomAxis(xc_chart, s.ShowOnRightAxis)
                    Else
                        If dbug Then mod_trace("DrawChart.UseExistingAxis", "", "", "", "", "", "", "", "")
                        If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " using axis " & xc_axis.AxisId, "", "", "", "", "", "", "")
                    End If
                End If
                axid = xc_axis.AxisId
                ' Both standard Y axes are switched off for this series so that it is scaled only
                ' against its custom axis.
                xc_series.DisplayOnAxis(StandardAxis.PrimaryY, False)
                xc_series.DisplayOnAxis(StandardAxis.SecondaryY, False)
                xc_series.DisplayOnAxis(axid, True)
                If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " displayed on axis " & axid, "", "", "", "", "", "", "")
            Else
                ' Right-axis series go on the secondary Y axis, all others on the primary.
                If s.ShowOnRightAxis Then
                    xc_series.DisplayOnAxis(StandardAxis.PrimaryY, False)
                    xc_series.DisplayOnAxis(StandardAxis.SecondaryY, True)
                    If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " displayed on axis " & 1, "", "", "", "", "", "", "")
                Else
                    xc_series.DisplayOnAxis(StandardAxis.SecondaryY, False)
                    xc_series.DisplayOnAxis(StandardAxis.PrimaryY, True)
                    RightAxis = True
                    If dbug Then mod_trace("DrawChart", "Series " & s.SeriesTitle & " displayed on axis " & 0, "", "", "", "", "", "", "")
                End If
            End If

            'set the shadow correctly
            s.set_shadow(s.HasShadow)
        Next

        'set axis titles
        Me.ShowHideAxes(xc.Charts(0))
        Me.SetAxisTitles(xc_chart, True, True)

        'set scaling
        SetScalingMode(xaxis, xaxis_logarithmic_scale)

        'setup zaxis format
        If Me.ZAxisUsed Then
            ' A numeric depth axis is needed for the ZValues that load_series adds. Without a z
            ' axis the depth axis goes back to dimension mode.
            xc.Charts(0).Axis(StandardAxis.Depth).ScaleMode = AxisScaleMode.Numeric
            xc.Charts(0).Axis(StandardAxis.Depth).SetPredefinedTextLayout(Me.ZAxisLabelAlignment)
        Else
            xc.Charts(0).Axis(StandardAxis.Depth).ScaleMode = AxisScaleMode.Dimension
        End If

        ReloadData(xc)
    End Sub

    ''' <summary>
    ''' Keeps the chart's auto footer in line with autolabel. When on, the footer text is rebuilt
    ''' from GetAutoLabelText with $date, $time and parameters substituted, and the label is added
    ''' if missing. When off, both the chart label and its chart_label entry are removed. Errors are
    ''' swallowed.
    ''' </summary>
    Public Sub do_auto_label(xc As ChartControl)
        'add the auto label to the chart
        Try
            Dim l As Xceed.Chart.Standard.ChartLabel = GetFooterAuto(xc)
            Dim s As String
            If autolabel Then
                'Create the chart label
                s = GetAutoLabelText()
                ' AddHeaderFooter stores the raw text in both the chart label and a new
                ' chart_label entry. The next lines put the substituted text on the chart label
                ' only.
                If l Is Nothing Then l = AddHeaderFooter(xc, False, s, True)
                s = Replace_Chart_Parms(s)
                l.Text = s
                l.TextProps.TabSizeInSpaces = 1
            Else
                'Remove true auto-label
                If l IsNot Nothing Then xc.Labels.RemoveAsReferense(l)
                xc.Tag = Nothing
                Dim aqt_lbl As chart_label = Nothing
                For Each c As chart_label In Me.labels
                    If c.isauto Then aqt_lbl = c : Exit For
                Next
                If aqt_lbl IsNot Nothing Then RemoveCaption(aqt_lbl)
            End If
            xc.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the stored text of every auto entry in labels. It does not touch the chart's own
    ''' label objects.
    ''' </summary>
    Friend Sub SetAutoLabelText()
        Try
            For Each c As chart_label In Me.labels
                If c.isauto Then c.labeltext = GetAutoLabelText()
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' With ChartAll False, ChartHighest True and ChartNumVals 20 this gives "Top 20 values
    ''' charted. Chart generated at $date $time". The $date and $time placeholders are filled later
    ''' by Replace_Chart_Parms. The AUTO_TEXT part is how IsAutoLabel and chart_label recognise the
    ''' label.
    ''' </summary>
    Private Function GetAutoLabelText() As String
        Dim s1 As String = ""
        If Not Me.ChartAll Then
            If Me.ChartHighest Then s1 = "Top" Else s1 = "First"
            s1 = s1 & " " & Me.ChartNumVals.ToString & " values charted. "
        End If
        Dim s2 As String = "$date $time"

        Return s1 & AUTO_TEXT & s2
    End Function

    ''' <summary>
    ''' 3D here means the control renders with OpenGL, and 2D means GDI+. A failed switch is
    ''' swallowed, so reading the property back is the way to see what took effect.
    ''' </summary>
    Default Public Property Chart3D(ByVal xc As ChartControl) As Boolean
        Get
            Return xc.Settings.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.OpenGL
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Value Then
                    xc.Settings.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.OpenGL
                Else
                    xc.Settings.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.GDIPlus
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Sub SetLegend(ByRef legend As Xceed.Chart.Core.Legend, ByVal cs As AQTChartSeries)
        Try

        Catch ex As Exception
            err_msg_simple("AQTChart > SetLegend: ", ex.Message, "")
        End Try

    End Sub

    Public Sub SaveLegend(ByRef legend As Xceed.Chart.Core.Legend)

    End Sub

    ''' <summary>
    ''' The new series gets SeqNo Count+1 and is placed last in sorted order. It is added before
    ''' colouring, so the colour search also sees its current line colour.
    ''' </summary>
    Public Function AddSeries(ByVal ColumnName As String, ByVal SeriesType As String) As AQTChartSeries
        Dim s As AQTChartSeries
        s = New AQTChartSeries(ColumnName, SeriesType, CStr(chart_series.Count + 1))
        chart_series.Add(s)
        SetChartSeriesColour(s)
        Return s
    End Function

    ''' <summary>
    ''' Loads datatab into the first chart, refreshes the auto footer and the substituted label
    ''' texts, and returns the number of labels in the chart's first series. With no chart it
    ''' returns 0 and does nothing.
    ''' </summary>
    Public Function ReloadData(ByVal xc As ChartControl) As Int32
        Dim numpoints As Int32 = 0
        If xc.Charts.Count > 0 Then
            Dim xc_chart As Chart = xc.Charts(0)
            load_series(xc_chart, Me.LabelColType, Me.ScalingUsed)
            numpoints = GetNumValues(xc_chart)
            Me.do_auto_label(xc)
            Replace_All_Chart_Labels(xc)
        End If
        Return numpoints
    End Function

    ''' <summary>
    ''' Returns the label count of the first series, or 0 when the first chart has no series.
    ''' </summary>
    Public Function NumPoints(ByVal xc As ChartControl) As Int32
        Dim xc_series As Xceed.Chart.Core.Series
        If xc.Charts(0).Series.Count > 0 Then
            xc_series = xc.Charts(0).Series(0)
            Return xc_series.Labels.Count
        End If
        Return 0
    End Function

    Private Sub load_series_unused(ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal series As Xceed.Chart.Core.Series, ByVal seriesnumber As Int16)
        'series has been changed, so reset using datapoints
        'loop through each row, and add value to arrays ValueArray. Also set LabelArray with all the labels
        Dim xc_labels As Xceed.Chart.Core.DataSeries = series.Labels
        Dim xc_values As Xceed.Chart.Core.DataSeries = series.Values
        xc_labels.Clear()
        xc_values.Clear()
        xc_chart.Axes(2).labels.clear()
        Dim labelval As String
        Dim val As Object
        Dim aqtseries As AQTChartSeries = GetSeriesWithSeqNo(seriesnumber)
        Dim othervalue As Double = 0
        For Each dr As System.Data.DataRow In datatab.Rows
            'insert into chart series and also labels
            If dr.IsNull(0) Then
                If Me.inc_labelnull Then
                    labelval = "NULL"
                Else
                    Continue For
                End If
            Else
                labelval = dr(0).ToString
            End If
            If dr.IsNull(seriesnumber) Then
                If aqtseries.ShowNulls Then
                    val = 0
                Else
                    Continue For
                End If
            Else
                val = dr(seriesnumber)
            End If
            xc_values.Add(val)
            xc_labels.Add(labelval)
            xc_chart.Axes(2).Labels.add(labelval)
        Next
        If othervalue > 0 Then
            labelval = "Other"
            xc_labels.Add(labelval)
            xc_values.Add(othervalue)
            xc_chart.Axes(2).Labels.add(labelval)
        End If
    End Sub

    Private Sub load_series_old(ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries)
        'series has been changed, so reset using datapoints
        'loop through each row, and add value to arrays ValueArray. Also set LabelArray with all the labels
        Dim xc_labels As Xceed.Chart.Core.DataSeries
        Dim xc_values As Xceed.Chart.Core.DataSeries
        Dim xc_x_values As Xceed.Chart.Core.DataSeries = Nothing
        Dim labelval As String
        Dim val As Object = Nothing
        Dim xc_series As Xceed.Chart.Core.Series = chartseries.Series
        If xc_series Is Nothing Then Exit Sub
        xc_labels = xc_series.Labels
        xc_values = xc_series.Values
        Dim linexseries As Xceed.Chart.Core.LineSeries = Nothing
        If TypeOf (xc_series) Is Xceed.Chart.Core.LineSeries Then
            linexseries = CType(xc_series, Xceed.Chart.Core.LineSeries)
            linexseries.UseXValues = True
            xc_x_values = linexseries.XValues
        End If

        xc_labels.Clear()
        xc_values.Clear()
        xc_chart.Axes(2).labels.clear()

        Dim othervalue As Double = 0
        Dim valcol As Int16 = chartseries.DataTableIndex
        For Each dr As System.Data.DataRow In datatab.Rows
            'insert into chart series and also labels
            If dr.IsNull(0) Then
                If Me.inc_labelnull Then
                    labelval = "NULL"
                Else
                    Continue For
                End If
            Else
                labelval = dr(0).ToString
            End If

            xc_labels.Add(labelval)
            xc_values.Add(val)
            If linexseries IsNot Nothing And Me.ScalingSelected = True Then
                If IsDate(labelval) Then
                    Dim d As DateTime = CType(labelval, Date)
                    xc_x_values.Add(d.ToOADate)
                End If
            End If
            xc_chart.Axes(2).Labels.add(labelval)
        Next
        If othervalue > 0 Then
            labelval = "Other"
            xc_labels.Add(labelval)
            xc_values.Add(othervalue)
            xc_chart.Axes(2).Labels.add(labelval)
        End If
    End Sub

    ''' <summary>
    ''' Fills each active series' Xceed series from datatab through a DataView. A row is skipped
    ''' when it fails an exclude rule, has a null label (unless inc_labelnull), or has every series
    ''' value null while ExcludeNulls is set. Each surviving row adds one X-axis label and one value
    ''' per series. Errors are reported through err_msg_simple, leaving the chart partly filled.
    ''' </summary>
    Private Sub load_series(ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal labelcoltype As String, ByVal doingscale As Boolean)
        'get the values from datatab and add to the chart
        Dim labelval As String
        Dim dataval As Object
        Dim dataval2 As Object()
        Dim OtherVals() As Double
        Dim xc_seriesx As Xceed.Chart.Core.Series
        Dim seclist As Collection
        Dim maxvaluecol As Int16
        Dim ischartcusm As Boolean
        Dim mydataview As DataView
        Dim rowcounter As Int32 = 0
        Dim OtherFields As Boolean = False

        Try
            mydataview = New DataView(datatab)
            'init arrays for exclude, highest vals and cumm
            ischartcusm = False

            ' The active series, in collection order. With none active the method returns before
            ' clearing anything.
            seclist = chart_series_active()
            xc_seriesx = Nothing
            If seclist.Count = 0 Then Return
            'find highest value col
            maxvaluecol = 0
            Dim se As AQTChartSeries
            For Each se In seclist
                If se.DataTableIndex > maxvaluecol Then
                    maxvaluecol = se.DataTableIndex
                End If
            Next

            ' dataval2 holds the running totals for cumulative series, indexed by datatab column.
            ' It is sized to the highest DataTableIndex plus one so every index fits. Nothing
            ' means no total has been built yet.
            ReDim dataval2(maxvaluecol + 1)

            ' Scaling sorts rows by label ascending so X values increase along the line. This
            ' happens only when column 0 is named Label, as in datatabs built by get_data.
            If doingscale Then
                If mydataview.Table.Columns(0).ColumnName.ToLower = "label" Then
                    mydataview.Sort = String.Format("{0} {1}", mydataview.Table.Columns(0).ColumnName, "ASC")
                End If
            End If

            'find other total for each series
            ReDim OtherVals(seclist.Count)
            For colitem As Int16 = 1 To seclist.Count : OtherVals(colitem) = 0 : Next

            'clear all the labels and values
            For Each s2 As AQTChartSeries In seclist
                xc_seriesx = s2.Series
                If xc_seriesx IsNot Nothing Then
                    xc_seriesx.Labels.Clear()
                    xc_seriesx.Values.Clear()
                    ' Line and area series are switched to explicit X values here. Point and
                    ' bubble series get X values added below without this switch.
                    If doingscale Then
                        If TypeOf xc_seriesx Is Xceed.Chart.Core.LineSeries Then
                            Dim xc_linexx As Xceed.Chart.Core.LineSeries = CType(xc_seriesx, Xceed.Chart.Core.LineSeries)
                            xc_linexx.UseXValues = True
                            xc_linexx.XValues.Clear()
                        End If
                        If TypeOf xc_seriesx Is Xceed.Chart.Core.AreaSeries Then
                            Dim xc_linexx As Xceed.Chart.Core.AreaSeries = CType(xc_seriesx, Xceed.Chart.Core.AreaSeries)
                            xc_linexx.UseXValues = True
                            xc_linexx.XValues.Clear()
                        End If
                    End If
                End If
            Next
            xc_chart.Axes(2).labels.clear()

            ' Sorts descending on datatab column 1, the series with DataTableIndex 1, so the first
            ' ChartNumVals rows are that series' largest values. The new sort replaces any scaling
            ' sort set above.
            If Me.ChartHighest Then
                If mydataview.Table Is Nothing Then
                    err_msg_simple("load_series", "Error loading chart data", "")
                    Return
                End If
                If mydataview.Table.Columns.Count >= 2 Then
                    mydataview.Sort = String.Format("{0} {1}", mydataview.Table.Columns(1), "DESC")
                End If
            End If

            'now process each data line
            Dim rowitem As DataRowView
            Dim DataColumn As Int16
            Dim rowno As Int32 = -1
            For Each rowitem In mydataview
                ' rowno counts every row of the view, including skipped ones, so it stays the view
                ' index that GetAverageValue reads neighbours from.
                rowno = rowno + 1
                OtherFields = False
                'first check does exclude allow this data
                Dim exptr As AQTChartEx
                ' A rule with ExcludeColno -1 (its column is not in datatab) is ignored, and so is
                ' a null in the rule's column. Any matching rule jumps to the next row before
                ' rowcounter, so excluded rows do not use up ChartNumVals.
                For Each exptr In Me.ExcludeVals
                    Dim ExcludeDataColumn As Int16 = exptr.ExcludeColno
                    If ExcludeDataColumn >= 0 Then
                        dataval = rowitem(ExcludeDataColumn)
                        If TypeOf dataval Is DBNull Then
                            'if null in exclude col, then ignore
                        Else
                            If ExcludeDataVal(dataval, exptr) Then GoTo nxtrec
                        End If
                    End If
                Next

                If rowitem(0) Is System.DBNull.Value Then
                    If Me.inc_labelnull Then
                        labelval = "NULL"
                    Else
                        Continue For
                    End If
                Else
                    labelval = rowitem(0).ToString
                End If

                ' format_value turns the label into the display string for its type code. The same
                ' string is later parsed back for X values when scaling.
                labelval = format_value(labelval, labelcoltype)

                ' rowcounter is incremented before the ExcludeNulls check, so an all-null row
                ' still counts. With ChartNumVals 20 and 25 counted rows, rows 21 to 25 are either
                ' summed into Other or end the loop.
                rowcounter = rowcounter + 1
                If Not Me.ChartAll Then
                    If rowcounter > ChartNumVals Then
                        If Me.ExcludeUseOther Then
                            OtherFields = True         'don't exit - just sum the other vals
                        Else
                            Exit For
                        End If
                    End If
                End If

                If Me.ExcludeNulls Then
                    'check if ALL fields are null. If so, get out
                    Dim AllNull As Boolean = True
                    Dim chkse As AQTChartSeries
                    For Each chkse In seclist
                        Dim dataarraycol As Int16 = chkse.DataTableIndex
                        If TypeOf rowitem(dataarraycol) Is DBNull Then
                            'do nothing
                        Else
                            AllNull = False
                        End If
                    Next
                    If AllNull Then
                        Continue For
                    End If
                End If

                ' Rows going into Other add no axis label of their own; one "Other" label is added
                ' after the loop.
                If Not OtherFields Then
                    'add labels
                    xc_chart.Axes(2).labels.add(labelval)
                End If

                DataColumn = 0
                'add data values for each series
                For Each se In seclist
                    Dim usecum As Boolean = Me.Cummulative Or se.cummulative
                    DataColumn = DataColumn + 1
                    xc_seriesx = se.Series
                    If xc_seriesx Is Nothing Then
                        Continue For
                    End If

                    Dim valcol As Int16
                    Dim null_in_data As Boolean = False
                    valcol = se.DataTableIndex

                    dataval = rowitem(valcol)
                    ' DBNull becomes Nothing. ShowNulls turns it into 0, and AverageNulls then
                    ' replaces it with an interpolated value unless the series is cumulative. If
                    ' still Nothing, it is added as DBNull so the point stays empty.
                    If TypeOf dataval Is DBNull Then
                        dataval = Nothing
                        null_in_data = True
                        If se.ShowNulls Then dataval = 0
                        If se.AverageNulls And Not usecum Then
                            'get average
                            Dim avgval As Double
                            If Me.GetAverageValue(mydataview, rowno, valcol, avgval) Then
                                dataval = avgval
                            End If
                        End If
                    End If

                    ' Other rows add only non-null values, through Val, into their series slot.
                    ' ischartcusm records that an Other point must be appended.
                    If OtherFields And Not null_in_data Then
                        OtherVals(DataColumn - 1) = OtherVals(DataColumn - 1) + Val(dataval)
                        ischartcusm = True
                    Else
                        xc_seriesx.Interactivity.TooltipMode = SeriesTooltipMode.CategoryAndValue
                        xc_seriesx.Interactivity.TooltipFormat = "&lt;label&gt;"
                        ' Running totals per datatab column. Values 5, null, 3 plot as 5, 5, 8,
                        ' because a null repeats the current total. A null before any value stays
                        ' Nothing.
                        If usecum Then
                            If null_in_data Then
                                dataval = dataval2(valcol)
                            Else
                                'cumulative data - get value
                                If Not dataval2(valcol) Is Nothing Then dataval = dataval + dataval2(valcol)
                                dataval2(valcol) = dataval
                            End If
                        End If
                        If dataval Is Nothing Then            'allow charting of null data
                            xc_seriesx.Values.Add(System.DBNull.Value)
                        Else
                            xc_seriesx.Values.Add(dataval)
                        End If
                        xc_seriesx.Labels.Add(labelval)

                        ' When scaling, each label is turned into a numeric X value by
                        ' get_series_value_as_double. For example, "12.5" with type "N" gives
                        ' 12.5, and an unparsable date gives 0.
                        If doingscale Then
                            Dim numval As Double = get_series_value_as_double(labelcoltype, labelval)
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.LineSeries Then CType(xc_seriesx, Xceed.Chart.Core.LineSeries).XValues.Add(numval)
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.AreaSeries Then CType(xc_seriesx, Xceed.Chart.Core.AreaSeries).XValues.Add(numval)
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.PointSeries Then CType(xc_seriesx, Xceed.Chart.Core.PointSeries).XValues.Add(numval)
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.BubbleSeries Then CType(xc_seriesx, Xceed.Chart.Core.BubbleSeries).XValues.Add(numval)
                        End If

                        'get zvalues
                        If Me.ZAxisUsed Then
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.PointSeries Then
                                'add zvalue
                                dataval = rowitem(ZAxisDataColNum)
                                Dim LineZ As Double = get_series_value_as_double(Me.ZAxisColType, dataval)
                                CType(xc_seriesx, Xceed.Chart.Core.PointSeries).ZValues.Add(LineZ)
                            End If
                            If TypeOf xc_seriesx Is Xceed.Chart.Core.LineSeries Then
                                'add zvalue
                                dataval = rowitem(ZAxisDataColNum)
                                Dim LineZ As Double = get_series_value_as_double(Me.ZAxisColType, dataval)
                                CType(xc_seriesx, Xceed.Chart.Core.LineSeries).ZValues.Add(LineZ)
                            End If
                        End If

                        If TypeOf xc_seriesx Is Xceed.Chart.Core.BubbleSeries Then
                            'add bubble size
                            Dim bubblesize As Object
                            ' Without a size column every bubble gets size 10. CreateSeriesBubble
                            ' limits the drawn size to between 1 and 5.
                            If se.bubble_sizecolindex = 0 Then
                                bubblesize = 10
                            Else
                                bubblesize = rowitem(se.bubble_sizecolindex)
                            End If
                            CType(xc_seriesx, Xceed.Chart.Core.BubbleSeries).Sizes.Add(bubblesize)
                        End If
                    End If
                Next
nxtrec:     Next       'next data table row

            'add data values of other vals
            If ischartcusm Then
                labelval = ExcludeOtherString
                DataColumn = 0
                For Each s As AQTChartSeries In seclist
                    xc_seriesx = s.Series
                    If xc_seriesx IsNot Nothing Then
                        xc_seriesx.Labels.Add(labelval)
                        xc_seriesx.Values.Add(OtherVals(DataColumn))
                    End If
                    DataColumn = DataColumn + 1
                Next
                xc_chart.Axes(2).labels.add(labelval)
            End If
        Catch ex As Exception
            err_msg_simple("load_series", Err, "")
        End Try
    End Sub

    ''' <summary>
    ''' Converts a label or z value to a Double for X or Z positions. "NULL" and Nothing give 0.
    ''' "D"/"T" give the OLE date number when the text parses as a date, "N" converts directly, and
    ''' "S" goes through TimeStampToDate. Unparsable dates and unknown codes give 0.
    ''' </summary>
    Public Function get_series_value_as_double(ByVal coltype As String, ByVal dataval As String) As Double
        If dataval = "NULL" Or dataval Is Nothing Then Return 0
        Select Case coltype
            Case "D", "T"
                If IsDate(dataval) Then
                    Dim dat As DateTime = CType(dataval, DateTime)
                    Return dat.ToOADate
                End If
            Case "N"
                Return CType(dataval, Double)
            Case "S"
                'convert to date
                Return TimeStampToDate(dataval).ToOADate
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Fills a null by straight-line interpolation between the nearest non-null values before and
    ''' after rowno, looking at most 11 rows each way. For example, rowno 5 with 10 at row 4
    ''' (mincount -1) and 40 at row 7 (maxnt -2) gives 10 + (-1/-3)*30 = 20. It returns False when
    ''' either side has no value.
    ''' </summary>
    Private Function GetAverageValue(ByVal DataView As DataView, ByVal rowno As Int32, ByVal colno As Int16, ByRef avgvalue As Double) As Boolean
        Try
            Dim Val1, Val2 As Object
            Dim mincount As Int32
            Dim maxnt As Int32
            Dim tempcount As Int32

            'get two values
            Val1 = Nothing
            For tempcount = rowno - 1 To 0 Step -1
                Dim rowitem As DataRowView = DataView(tempcount)
                If Not TypeOf rowitem(colno) Is DBNull Then
                    Val1 = rowitem(colno)
                    mincount = tempcount - rowno
                    Exit For
                Else
                    'check we haven't gone too far
                    If tempcount < (rowno - 10) Then
                        Return False
                    End If
                End If
            Next
            Val2 = Nothing
            For tempcount = rowno + 1 To DataView.Count - 1
                Dim rowitem As DataRowView = DataView(tempcount)
                If Not TypeOf rowitem(colno) Is DBNull Then
                    Val2 = rowitem(colno)
                    maxnt = rowno - tempcount
                    Exit For
                Else
                    'check we haven't gone too far
                    If tempcount > (rowno + 10) Then
                        Return False
                    End If
                End If
            Next

            If Val1 IsNot Nothing And Val2 IsNot Nothing Then
                avgvalue = (Val(Val1) + Val(Val2)) / 2
                Dim v1 As Double = Val(Val1)
                Dim v2 As Double = Val(Val2)

                avgvalue = v1 + (mincount / (mincount + maxnt)) * (v2 - v1)

                Return True
            End If

        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Scaling needs a numeric or date label column, and every active series that has an Xceed
    ''' series must be line, area, point or bubble. Series without an Xceed series are not checked.
    ''' </summary>
    Public Function CanUseScaling() As Boolean
        'returns true if data can be scaled for the current series

        'if only one series, then can only use line if data is all numeric
        'if more than one, then must all be points or line chart
        Dim ch_ser As Xceed.Chart.Core.Series
        Dim canusel As Boolean = True

        If Not (Me.LabelColIsNumeric Or Me.LabelColIsDate) Then
            canusel = False
        Else
            For Each s As AQTChartSeries In chart_series_active()
                ch_ser = s.Series
                If ch_ser IsNot Nothing Then
                    If Not (TypeOf ch_ser Is Xceed.Chart.Core.LineSeries Or
                            TypeOf ch_ser Is Xceed.Chart.Core.AreaSeries Or
                            TypeOf ch_ser Is Xceed.Chart.Core.PointSeries Or
                            TypeOf ch_ser Is Xceed.Chart.Core.BubbleSeries) Then
                        canusel = False
                        GoTo exit_canusel
                    End If
                End If
            Next
            canusel = True
        End If
exit_canusel:
        Return canusel
    End Function

    Public Function LabelColIsNumeric() As Boolean
        Return Me.LabelColType = "N"
    End Function

    Public Function LabelColIsDate() As Boolean
        Return Me.LabelColType = "D" Or Me.LabelColType = "T" Or Me.LabelColType = "S"
    End Function

    ''' <summary>
    ''' Logarithmic X needs a numeric label column and no active pie series.
    ''' </summary>
    Public Function CanUseLogarithmicScalingX() As Boolean
        'returns true if data can be scaled for the current series
        'if only one series, then can only use line if data is all numeric
        'if more than one, then must all be points or line chart
        Dim ch_ser As Xceed.Chart.Core.Series
        If Not Me.LabelColIsNumeric Then Return False
        For Each s As AQTChartSeries In chart_series_active()
            ch_ser = s.Series
            If ch_ser IsNot Nothing Then
                If TypeOf ch_ser Is Xceed.Chart.Core.PieSeries Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A z axis needs the 3D renderer, a z column name, and only point or line active series. With
    ''' no active series, the last two checks pass.
    ''' </summary>
    Public Function CanUseZAxis(ByVal xc As ChartControl) As Boolean
        'returns true if a z axis can be used for the current series
        If Not Me.Chart3D(xc) Then Return False
        If ZAxisColName = "" Then Return False
        For Each s As AQTChartSeries In chart_series_active()
            If s.SeriesType <> "point" And s.SeriesType <> "line" Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the value matches the rule and the row should be dropped. String values
    ''' are compared as strings with the rule's operator. Other values are converted to Double and
    ''' compared numerically, but only when ExcludeVal is numeric. An empty ExcludeVal, an unknown
    ''' operator or a failed conversion leaves the row in.
    ''' </summary>
    Private Function ExcludeDataVal(ByVal dataval As Object, ByVal xval As AQTChartEx) As Boolean
        'Check if data value is to be left out of the chart
        Dim ex1 As Boolean = False
        Try
            Dim valstr As String
            Dim valnum As Double
            Dim exval As Double
            If xval.ExcludeVal = "" Then Exit Try
            If TypeOf dataval Is String Then
                valstr = dataval.ToString
                Select Case xval.ExcludeOp
                    Case "<"
                        ex1 = valstr < xval.ExcludeVal
                    Case "<="
                        ex1 = valstr <= xval.ExcludeVal
                    Case ">"
                        ex1 = valstr > xval.ExcludeVal
                    Case ">="
                        ex1 = valstr >= xval.ExcludeVal
                    Case "="
                        ex1 = (valstr = xval.ExcludeVal)
                    Case "<>"
                        ex1 = valstr <> xval.ExcludeVal
                End Select
            Else
                valnum = CType(dataval, Double)
                If Not IsNumeric(xval.ExcludeVal) Then Exit Try Else exval = CType(xval.ExcludeVal, Double)
                Select Case xval.ExcludeOp
                    Case "<"
                        ex1 = valnum < exval
                    Case "<="
                        ex1 = valnum <= exval
                    Case ">"
                        ex1 = valnum > exval
                    Case ">="
                        ex1 = valnum >= exval
                    Case "="
                        ex1 = (valnum = exval)
                    Case "<>"
                        ex1 = (valnum <> exval)
                End Select
            End If
        Catch ex As Exception
        End Try
        Return ex1
    End Function

    Private Sub unused_CreateSeries(ByVal chartseries As AQTChartSeries)
    End Sub

    ''' <summary>
    ''' Maps an Xceed series to the type names used in AQTChartSeries.SeriesType. Any other series
    ''' type gives Nothing.
    ''' </summary>
    Public Function GetSeriesType(ByVal s As Xceed.Chart.Core.Series) As String
        If TypeOf s Is Xceed.Chart.Core.BarSeries Then
            Return "bar"
        ElseIf TypeOf s Is Xceed.Chart.Core.PieSeries Then
            Return "pie"
        ElseIf TypeOf s Is Xceed.Chart.Core.LineSeries Then
            Return "line"
        ElseIf TypeOf s Is Xceed.Chart.Core.AreaSeries Then
            Return "area"
        ElseIf TypeOf s Is Xceed.Chart.Core.PointSeries Then
            Return "point"
        ElseIf TypeOf s Is Xceed.Chart.Core.BubbleSeries Then
            Return "bubble"
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a bar series from the series settings. Any exception is reported and returns
    ''' Nothing, so DrawChart skips the series.
    ''' </summary>
    Private Function CreateSeriesBar(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries) As Xceed.Chart.Core.BarSeries
        Dim xc_barseries As Xceed.Chart.Core.BarSeries
        Try
            xc_barseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Bar), Xceed.Chart.Core.BarSeries)
            With xc_barseries

                .BarStyle = chartseries.bar_Style
                .WidthPercent = chartseries.bar_width
                .DepthPercent = chartseries.bar_depth
                .BarFillEffect = chartseries.FillEffect
                Me.set_datalabels_options(xc_barseries, chartseries)

                xc_barseries.Legend.Format = chartseries.Legend_Format
                'set bar stacked type/Clustered
                If GetNumSeriesOfType(xc_chart, "bar") = 1 Then
                    'only one type of bar series - ignore mode
                    xc_barseries.MultiBarMode = MultiBarMode.Series
                Else
                    ' The new series is already in the chart when counted, so the first bar series
                    ' takes the branch above. Later ones get stacked_type's mode here, with their
                    ' data label format emptied.
                    xc_barseries.DataLabels.Format = ""
                    Select Case Me.stacked_type
                        Case "none"
                            xc_barseries.MultiBarMode = MultiBarMode.Series
                        Case "clustered"
                            xc_barseries.MultiBarMode = MultiBarMode.Clustered
                        Case "stacked"
                            xc_barseries.MultiBarMode = MultiBarMode.Stacked
                        Case "stackedperc"
                            xc_barseries.MultiBarMode = MultiBarMode.StackedPercent

                    End Select
                End If

            End With
            Return xc_barseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesBar: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates an area series in the same way as bars. With more than one area series, stacked_type
    ''' chooses the mode, and any value other than "stacked" or "stackedperc" gives plain series
    ''' mode.
    ''' </summary>
    Private Function CreateSeriesArea(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries) As Xceed.Chart.Core.AreaSeries
        Dim xc_areaseries As Xceed.Chart.Core.AreaSeries
        Dim numseries As Int16
        Try

            xc_areaseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Area), Xceed.Chart.Core.AreaSeries)
            numseries = CType(xc_chart.Series.Count, Int16)
            With xc_areaseries
                .DepthPercent = chartseries.bar_depth
                .AreaFillEffect = chartseries.FillEffect
                Me.set_datalabels_options(xc_areaseries, chartseries)
                xc_areaseries.Legend.Format = chartseries.Legend_Format
                'work out stacked status
                If GetNumSeriesOfType(xc_chart, "area") = 1 Then
                    'only one type of area series - ignore mode
                    xc_areaseries.MultiAreaMode = MultiAreaMode.Series
                Else
                    xc_areaseries.DataLabels.Format = ""
                    Select Case Me.stacked_type
                        Case "none"
                            xc_areaseries.MultiAreaMode = MultiAreaMode.Series
                        Case "stacked"
                            xc_areaseries.MultiAreaMode = MultiAreaMode.Stacked
                        Case "stackedperc"
                            xc_areaseries.MultiAreaMode = MultiAreaMode.StackedPercent
                        Case Else
                            xc_areaseries.MultiAreaMode = MultiAreaMode.Series
                    End Select
                End If
            End With
            Return xc_areaseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesArea: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pie slices take their colours in turn from a fixed 13-colour list, with fill and outline per
    ''' data point. The legend lists one entry per slice.
    ''' </summary>
    Private Function CreateSeriesPie(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries) As Xceed.Chart.Core.PieSeries
        Dim xc_pieseries As Xceed.Chart.Core.PieSeries
        Try
            xc_pieseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Pie), Xceed.Chart.Core.PieSeries)
            With xc_pieseries
                Dim pieColors() As Color = New Color() {Color.MediumPurple, Color.Gold, Color.Red, Color.Green,
                Color.MediumBlue, Color.DarkKhaki, Color.OliveDrab, Color.DarkSeaGreen, Color.MediumSeaGreen, Color.SteelBlue,
                Color.SlateBlue, Color.MediumOrchid, Color.HotPink}
                For Each C As Color In pieColors
                    .Appearance.FillEffects.Add(New Xceed.Chart.Standard.FillEffect(C))
                    .Appearance.LineProperties.Add(New Xceed.Chart.Standard.LineProperties(1, C))
                Next
                .Appearance.FillMode = AppearanceFillMode.DataPoints

                'Set the DataLabels properties
                .LabelMode = chartseries.pie_DataLabelsAlignment
                .DataLabels.Format = chartseries.pie_DatalabelsFormat
                .DataLabels.Mode = chartseries.pie_DataLabelsMode
                .DataLabels.DrawEvery = chartseries.pie_DataLabelsDrawEvery

                'Set the Legend format
                .Legend.Format = chartseries.pie_LegendFormat
                .Legend.Mode = SeriesLegendMode.DataPoints
            End With
            Return xc_pieseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesPie: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a line series from the series' marker, line and border settings. usezvalues lets the
    ''' series take the ZValues added in load_series.
    ''' </summary>
    Private Function CreateSeriesLine(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries, ByVal usezvalues As Boolean) As Xceed.Chart.Core.LineSeries
        Dim xc_lineseries As Xceed.Chart.Core.LineSeries
        Try
            xc_lineseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Line), Xceed.Chart.Core.LineSeries)
            With xc_lineseries

                .Markers.Visible = chartseries.line_markers_visible
                .Markers.Height = chartseries.line_markers_height
                .Markers.Width = chartseries.line_markers_width
                .Markers.Style = chartseries.line_markers_style
                .Markers.FillEffect = chartseries.line_markers_FillEffect
                .Markers.Border.Color = chartseries.line_markers_borderColor

                .LineStyle = chartseries.line_style
                .DepthPercent = chartseries.line_depth
                .LineFillEffect = chartseries.FillEffect
                .LineBorder.Color = chartseries.line_bordercolor
                .LineBorder.Width = chartseries.line_width
                .UseZValues = usezvalues
                Me.set_datalabels_options(xc_lineseries, chartseries)
                xc_lineseries.Legend.Format = chartseries.Legend_Format
            End With
            Return xc_lineseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesLine: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a point series. UseZValues follows the z-axis decision passed in by DrawChart.
    ''' </summary>
    Private Function CreateSeriesPoint(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries, ByVal usezvalues As Boolean) As Xceed.Chart.Core.PointSeries
        Dim xc_pointseries As Xceed.Chart.Core.PointSeries
        Try
            xc_pointseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Point), Xceed.Chart.Core.PointSeries)
            With xc_pointseries
                .PointStyle = chartseries.point_style
                .Size = chartseries.point_size
                .PointFillEffect = chartseries.FillEffect
                Me.set_datalabels_options(xc_pointseries, chartseries)
                xc_pointseries.Legend.Format = chartseries.Legend_Format
                .UseZValues = usezvalues
            End With

            Return xc_pointseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesPoint: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a bubble series. Sizes come from the bubble-size column through load_series, and are
    ''' drawn between MinSize 1 and MaxSize 5.
    ''' </summary>
    Private Function CreateSeriesBubble(ByVal xc As ChartControl, ByVal xc_chart As Xceed.Chart.Core.Chart, ByVal chartseries As AQTChartSeries, ByVal usezvalues As Boolean) As Xceed.Chart.Core.BubbleSeries
        Dim xc_bubbleseries As Xceed.Chart.Core.BubbleSeries
        Try

            xc_bubbleseries = CType(xc_chart.Series.Add(Xceed.Chart.Core.SeriesType.Bubble), Xceed.Chart.Core.BubbleSeries)
            With xc_bubbleseries
                .BubbleStyle = chartseries.point_style
                .BubbleFillEffect = chartseries.FillEffect
                Me.set_datalabels_options(xc_bubbleseries, chartseries)
                xc_bubbleseries.Legend.Format = chartseries.Legend_Format

                'Set the min and max size of the bubbles
                .MinSize = 1
                .MaxSize = 5
            End With
            Return xc_bubbleseries
        Catch ex As Exception
            err_msg_simple("AQTChart > CreateSeriesBubble: ", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 0 before the first fetch, or if the count cannot be read.
    ''' </summary>
    Public Function NumRowsInDataTab() As Int32
        Try
            If datatab Is Nothing Then Return 0
            Return datatab.Rows.Count
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Builds the "--aqt chart" script: comma-separated name=value clauses covering series, label
    ''' column, multi-series mode, headers, footers, time or layout, SQL, database, z column,
    ''' exclude rules, top-N settings, caption and cumulative flag. It saves every series' live
    ''' settings first so the series statements are current. On error it reports and returns "".
    ''' </summary>
    Public Function ToScript(ByVal xc As ChartControl, ByVal ChartInfo As Boolean, ByVal replace_lf As Boolean, ByVal saveas_filename As String) As String
        'returns a string with definition of the chart, including the script statement of each series
        Try
            'save and serialise all the series
            For Each s As AQTChartSeries In Me.chart_series_sorted()
                s.SaveSeriesInfo(xc)
            Next

            Dim s1 As String = "--aqt chart"
            Dim s2 As String
            For Each s As AQTChartSeries In Me.chart_series_sorted()
                s1 = s1 & ",series=(" & s.ToScriptStatement & ")"
            Next
            If Me.LabelColumnName <> "" Then
                s1 = s1 & ",labelcol=" & enquote(Me.LabelColumnName, ",", """", """")
            End If

            'store stacked type
            If chart_series_sorted.Count > 1 Then
                ' The multi-series mode is written only with more than one active series.
                s1 = s1 & ",multseries=" & Me.stacked_type
            End If

            'captions
            For Each lbl As chart_label In Me.labels
                If lbl.isheader Then
                    s2 = lbl.labeltext
                    ' Empty captions and captions equal to "1" are not written; FromScript also
                    ' skips "1".
                    If s2 <> "" And s2 <> "1" Then
                        s1 = s1 & ",header=""" & s2 & """"
                    End If
                End If
            Next
            For Each lbl As chart_label In Me.labels
                If Not lbl.isheader Then
                    s2 = lbl.labeltext
                    If s2 <> "" And s2 <> "1" Then s1 = s1 & ",footer=""" & s2 & """"
                End If
            Next

            'get the date the chart was last drawn
            If ChartInfo Then
                s1 = s1 & ",time=" & DataTime
            Else
                ' A layout file in the query directory is stored by file name only. SaveChart and
                ' ExportChart add that directory back to names without a path.
                Dim st As String = Me.saveFileName
                If StrComp(remove_last_char(file_dir(st), "\"), opt.querydir.value, CompareMethod.Text) = 0 Then st = file_fname(st)
                s1 = s1 & ",layout=" & st
            End If

            ' CR becomes a space and LF becomes <lf>; FromScript turns <lf> back into LF. Quotes
            ' in the SQL are doubled, and FromScript turns them back into one.
            If replace_lf Then
                s2 = Replace(Me.sql, vbCr, " ")
                s2 = Replace(s2, vbLf, "<lf>")
            Else
                s2 = Me.sql
            End If
            ' Embedded quotes are doubled inside the quoted value, so the SQL select "a" is
            ' written as sql="select ""a""".
            s1 = s1 & ",sql=""" & Replace(s2, """", """""") & """"

            If Me.db IsNot Nothing Then
                s2 = Me.db.basename
            Else
                s2 = Me.dbname
            End If
            If s2 <> "" Then s1 = s1 & ",dbs=" & s2

            If Me.ZAxisColName <> "" Then
                s1 = s1 & ",zaxiscol=" & Me.ZAxisColName
            End If

            'store exclude
            For Each xn As AQTChartEx In Me.ExcludeVals
                s1 = s1 & ",exclude=(" & xn.ToScript & ")"
            Next
            'store highest vals
            If Not Me.ChartAll Then
                If Me.ChartHighest Then s1 = s1 & ",charthighest=y"
                s1 = s1 & ",numvals=" & CStr(Me.ChartNumVals)
                If Me.ExcludeUseOther Then s1 = s1 & ",other=""" & Me.ExcludeOtherString & """"
            End If
            'other data
            s1 = s1 & ",caption=""" & Me.ChartCaption & """"
            If Me.Cummulative Then s1 = s1 & ",cumm=y"
            ' The saveas clause is written as a commented hint line, not as part of the statement.
            If saveas_filename <> "" Then
                s1 = s1 & ControlChars.CrLf & ControlChars.CrLf & "-- If running in batch mode, add the following clause to save your chart"
                s1 = s1 & ControlChars.CrLf & "-- ,saveas=" & enquote(saveas_filename, ",", """", """")
            End If
            Return s1
        Catch ex As Exception
            err_msg_simple("AQTChart > ToString: ", ex.Message, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Resets the chart definition and rebuilds it from a script made by ToScript, returning the
    ''' layout file name (or "" on error or an empty script). SQL, database, time and column
    ''' settings are reset and loaded only when load_sql_info is True. autolabel ends True only if a
    ''' footer containing the auto text is read.
    ''' </summary>
    Public Function FromScript(ByVal inline As String, ByVal load_sql_info As Boolean) As String
        'load the object
        Try
            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""
            Dim str As String = ""
            Dim layoutname As String = ""
            Me.labels.Clear()
            Me.LabelColumnName = ""
            Me.ChartAll = True
            Me.ChartHighest = False
            Me.autolabel = False
            Me.ExcludeUseOther = False
            Me.chart_series.Clear()
            Me.ExcludeVals.Clear()
            If load_sql_info Then
                Me.sql = ""
                Me.dbname = ""
                Me.DataTime = ""
                Me.querycols = Nothing
            End If
            If inline = "" Then Return ""
            If Not inline.Trim.StartsWith("--aqt chart") Then
                MessageBox.Show("File is not a AQT Chart file") : Return ""
            End If
            ' Splits the script on commas, then each clause on its first "=". Quote characters are
            ' then stripped from the value before the clause name picks the field.
            Dim lines As Collection = splitup_line_coll(inline, ",", True, True, True, "", False, False, False, False, False, False, False, False)
            Me.labels.Clear()
            For Each line As String In lines
                s2 = "="
                ModString.split_two(line, s2, str, s1, True)
                s2 = """"
                s1 = removechar(s1, s2, False)
                Select Case str.ToLower
                    Case "series"
                        'series definition
                        s3 = removebrak(s1)
                        ' Each series gets SeqNo Count+1, so series keep the order they appear in
                        ' the script.
                        Dim xseries As New AQTChartSeries("", "", CStr(Me.chart_series.Count + 1))
                        xseries.FromScriptStatement(s3)
                        Me.chart_series.Add(xseries)
                        SetChartSeriesColour(xseries)
                    Case "labelcol"
                        Me.LabelColumnName = s1
                    Case "layout"
                        layoutname = s1
                    Case "sql"
                        If load_sql_info Then
                            Me.sql = Replace(s1, """""", """")
                            Me.sql = Replace(Me.sql, "<lf>", vbLf)
                        End If
                    Case "dbs"
                        If load_sql_info Then Me.dbname = s1
                    Case "time"
                        If load_sql_info Then Me.DataTime = s1
                    Case "saveas"
                        Me.saveFileName = s1
                    Case "multseries"
                        Me.stacked_type = s1
                    Case "header"
                        Dim labelinfo As chart_label = New chart_label(s1, True)
                        ' A caption of "1" is skipped, matching ToScript, which does not write it.
                        If labelinfo.labeltext <> "1" Then Me.labels.Add(labelinfo)
                    Case "footer"
                        Dim labelinfo As chart_label = New chart_label(s1, False)
                        If labelinfo.labeltext <> "1" Then
                            If labelinfo.isauto Then Me.autolabel = True
                            Me.labels.Add(labelinfo)
                        End If
                    Case "zaxiscol"
                        Me.ZAxisColName = s1

                    Case "exclude"
                        Dim str1 As String
                        str1 = removebrak(s1)
                        Dim xn As AQTChartEx = New AQTChartEx
                        xn.FromScript(str1)
                        Me.ExcludeVals.Add(xn)
                    Case "charthighest"
                        Me.ChartHighest = is_yes(s1)
                        ' charthighest=y or any numvals clause switches off ChartAll, so a top-N
                        ' script loads as top-N.
                        If Me.ChartHighest Then Me.ChartAll = False
                    Case "numvals"
                        Me.ChartAll = False
                        Me.ChartNumVals = CInt(Val(s1))
                    Case "caption"
                        Me.ChartCaption = s1
                    Case "other"
                        ' Any other clause switches ExcludeUseOther on, using the given label.
                        Me.ExcludeOtherString = removebrak(s1)
                        Me.ExcludeUseOther = True
                    Case "cumm"
                        Me.Cummulative = is_yes(s1)
                    Case "exportfile"
                        Me.ExportFile = removebrak(s1)
                    Case "exportimagesize"
                        Me.ExportImageSize = removebrak(s1)
                End Select
            Next
            Return layoutname
        Catch ex As Exception
            err_msg_simple("AQTChart > FromString: ", ex.Message, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Saves the control's state to saveFileName, as XML when the name ends in "xml" and through
    ''' SaveToFile otherwise. A relative name goes into the query directory. DL files are written to
    ''' their local copy and then sent to the repository. Errors are reported, not returned.
    ''' </summary>
    Public Sub SaveChart(ByVal xc As ChartControl)
        'This will save a chart in XML format
        'Attach the chart as a label to the chart, so it is saved in the same file
        Dim label_added As Boolean = False
        Dim filename As String = Me.saveFileName
        Try
            If filename = "" Then Exit Try
            Dim isdl As String = ""
            If IsDLFile(filename) Then
                isdl = filename
                filename = DLGetLocalFile(filename)
            End If

            If file_dir(filename) = "" Then
                'append query directory in front of filename
                filename = opt.querydir.value & "\" & filename
            End If
            ' The chart script is stored as an extra footer so it is saved in the same file. The
            ' last label is removed again after the save, which relies on AddFooter appending at
            ' the end.
            xc.Labels.AddFooter(Me.ToScript(xc, True, False, ""))
            label_added = True
            If filename.EndsWith("xml", StringComparison.CurrentCultureIgnoreCase) Then
                Dim xml_doc As String = xc.State.SaveStateToXml
                save_file(filename, xml_doc, False, True, False, False, False, False)
            Else
                xc.State.SaveToFile(filename)
            End If

            If isdl <> "" Then
                Dim mymsg As String = ""
                DLSaveFileToRepository(filename, "default", opt.DLProfileName.value, isdl, "", "", "", mymsg, Nothing, Nothing)
                If mymsg <> "" Then MsgBox(mymsg)
            End If

        Catch ex As Exception
            err_msg_simple("AQTChart > SaveChart: ", ex.Message, filename)
        End Try
        'get rid of label
        Try
            If label_added And xc.Labels.Count > 0 Then xc.Labels.RemoveAt(xc.Labels.Count - 1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chart to an image file whose format comes from the extension: jpg, bmp, png, gif,
    ''' tif or wmf. A relative name goes into the query directory. It returns "" on success, or a
    ''' message for a missing name, an unknown extension or an exception.
    ''' </summary>
    Public Function ExportChart(ByVal xc As ChartControl, ByVal filename As String, ByVal imagesize As Size) As String
        'export chart to image file filename
        Try
            If filename = "" Then Return "No file name specified"
            If file_dir(filename) = "" Then
                'append query directory in front of filename
                filename = opt.querydir.value & "\" & filename
            End If
            Dim xcimage As ImageExport = xc.ImageExport
            Dim vFormat As ImageFormat
            Dim ext As String = file_ext(filename)
            Select Case ext.ToLower
                Case "jpg"
                    vFormat = ImageFormat.Jpeg
                Case "bmp"
                    vFormat = ImageFormat.Bmp
                Case "png"
                    vFormat = ImageFormat.Png
                Case "gif"
                    vFormat = ImageFormat.Gif
                Case "tif"
                    vFormat = ImageFormat.Tiff
                Case "wmf"
                    vFormat = ImageFormat.Wmf
                Case Else
                    Return "Unknown file type " & ext
            End Select
            ' The image uses the requested size, or the control's current size when none is given.
            Dim imagecurr As Size = New Size(xc.Width, xc.Height)
            ' The requested size is used only when both sides are positive; otherwise the
            ' control's current size is used.
            If imagesize.Width > 0 And imagesize.Height > 0 Then imagecurr = imagesize
            xcimage.SaveToImageFile(filename, imagecurr, PixelFormat.Format32bppArgb, vFormat, 100, False)
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match on ColName. It returns the first match, or Nothing when none
    ''' matches.
    ''' </summary>
    Public Function GetSeriesWithColName(ByVal colname As String) As AQTChartSeries
        'return the series with the specified column name (the column name in the datatab table, and not the label)
        For Each ch_ser As AQTChartSeries In Me.chart_series
            If ch_ser.ColName = colname Then Return ch_ser
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first series with that SeqNo, inactive ones included, or Nothing.
    ''' </summary>
    Private Function GetSeriesWithSeqNo(ByVal seqno As Int16) As AQTChartSeries
        'return the series with the specified sequence number
        For Each ch_ser As AQTChartSeries In Me.chart_series
            If ch_ser.SeqNo = seqno Then Return ch_ser
        Next
        Return Nothing
    End Function

    Public Function GetNumSeries() As Int16
        'get the number of active series charted
        Return chart_series_active.Count
    End Function

    ''' <summary>
    ''' Counts the Xceed series in the chart whose mapped type name equals seriestype. Series of
    ''' unmapped types are not counted.
    ''' </summary>
    Public Function GetNumSeriesOfType(ByVal ch As Chart, ByVal seriestype As String) As Int16
        'returns the number of series of seriestype in the chart
        Dim numparent As Int16 = 0
        Dim cser As Xceed.Chart.Core.Series
        For Each cser In ch.Series
            If GetSeriesType(cser) = seriestype Then numparent = numparent + 1
        Next
        Return numparent
    End Function

    Public Function GetNumValues(ByVal xc As ChartControl) As Int32
        Dim xc_chart As Chart = xc.Charts(0)
        Return GetNumValues(xc_chart)
    End Function

    ''' <summary>
    ''' Counts labels rather than values; load_series adds exactly one label per value added.
    ''' </summary>
    Public Function GetNumValues(ByVal ch As Chart) As Int32
        'return the number of values in the first series of the chart
        Dim xc_series As Xceed.Chart.Core.Series
        If ch Is Nothing Then Return 0
        If ch.Series.Count = 0 Then Return 0
        xc_series = ch.Series(0)
        Return xc_series.Labels.Count
    End Function

    ''' <summary>
    ''' Tries every SeqNo from 1 to Count and keeps the active series found. A series whose SeqNo is
    ''' outside that range is left out. Where two series share a SeqNo, only the first is kept.
    ''' </summary>
    Public Function chart_series_sorted() As Microsoft.VisualBasic.Collection
        'Return a list of the displayed series sorted in sequence number from 1...
        chart_series_sorted = New Microsoft.VisualBasic.Collection
        For seqno As Int16 = 1 To Me.chart_series.Count
            Dim se As AQTChartSeries = GetSeriesWithSeqNo(seqno)
            If se IsNot Nothing Then
                If se.Active Then
                    chart_series_sorted.Add(se)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Active series in collection order, which can differ from SeqNo order.
    ''' </summary>
    Public Function chart_series_active() As Microsoft.VisualBasic.Collection
        'Return a list of the displayed series
        chart_series_active = New Microsoft.VisualBasic.Collection
        For Each se As AQTChartSeries In Me.chart_series
            If se.Active Then
                chart_series_active.Add(se)
            End If
        Next
    End Function

    ''' <summary>
    ''' Copies the series' data label mode, format, frequency and vertical alignment onto the Xceed
    ''' series.
    ''' </summary>
    Private Sub set_datalabels_options(ByVal series As Xceed.Chart.Core.Series, ByVal chartseries As AQTChartSeries)
        series.DataLabels.Mode = chartseries.DataLabelsMode
        series.DataLabels.Format = chartseries.DatalabelsFormat
        series.DataLabels.DrawEvery = chartseries.DataLabelsDrawEvery
        series.DataLabels.VertAlign = chartseries.DataLabelsAlignment
    End Sub

    ''' <summary>
    ''' Returns the smallest or largest label of the first series, compared by the label type code.
    ''' Dates and numbers compare by value, timestamps by OLE date, and anything else as text.
    ''' "NULL" labels are ignored. The result is formatted back with format_value, or is Nothing
    ''' when there are no labels or an error occurs.
    ''' </summary>
    Public Function MinMaxLabelValue(ByVal xc As Chart, ByVal ReturnMinValue As Boolean) As String
        ' return the minimum or maximum label value of the first series
        Try
            If xc.Series.Count = 0 Then Exit Try
            Dim MinV As Object = Nothing
            Dim MaxV As Object = Nothing
            Dim xs As Xceed.Chart.Core.Series = Nothing

            xs = xc.Series(0)

            Dim dt As DateTime
            Dim s As String
            Dim SearchV As Object
            For Each pt As Object In xs.Labels
                If pt IsNot Nothing And pt <> "NULL" Then
                    Select Case Me.LabelColType
                        Case "D", "T"
                            If IsDate(pt) Then
                                dt = CType(pt, DateTime)
                                If dt < MinV Or MinV Is Nothing Then MinV = dt
                                If dt > MaxV Or MaxV Is Nothing Then MaxV = dt
                            End If
                        Case "N"
                            Dim dbl As Double = CType(pt, Double)
                            If dbl < MinV Or MinV Is Nothing Then MinV = dbl
                            If dbl > MaxV Or MaxV Is Nothing Then MaxV = dbl
                        Case "S"
                            Dim dbl As Double = TimeStampToDate(pt).ToOADate
                            If dbl < MinV Or MinV Is Nothing Then MinV = dbl
                            If dbl > MaxV Or MaxV Is Nothing Then MaxV = dbl
                        Case Else
                            s = CStr(pt)
                            If s < MinV Or MinV Is Nothing Then MinV = s
                            If s > MaxV Or MaxV Is Nothing Then MaxV = s
                    End Select
                End If
            Next

            ' Return the value
            s = Nothing
            If ReturnMinValue Then SearchV = MinV Else SearchV = MaxV
            If SearchV IsNot Nothing Then s = format_value(SearchV, Me.LabelColType)
            Return s
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Combines MinMaxSeriesValue over every series displayed on the axis, taking the lowest
    ''' minimum or the highest maximum. It returns it as text, or "" when no series gives a value.
    ''' </summary>
    Public Function MinMaxAxisValue(ByVal xc As Chart, ByVal axis As Xceed.Chart.Core.Axis, ByVal ReturnMinValue As Boolean) As String
        ' Return the minimum or max values of the plotted not empty pts in the referenced axis
        Dim MinValue As String = ""
        Dim xs As Xceed.Chart.Core.Series
        Try
            Dim MinV As Object = Nothing
            Dim MaxV As Object = Nothing
            Dim SearchV As Object
            For Each xs In xc.Series
                If xs.IsDisplayedOnAxis(axis.AxisId) Then
                    SearchV = MinMaxSeriesValue(xs, ReturnMinValue)
                    If SearchV IsNot Nothing Then
                        If SearchV < MinV Or MinV Is Nothing Then MinV = SearchV
                        If SearchV > MaxV Or MaxV Is Nothing Then MaxV = SearchV
                    End If
                End If
            Next
            If ReturnMinValue Then
                If MinV IsNot Nothing Then MinValue = MinV.ToString()
            Else
                If MaxV IsNot Nothing Then MinValue = MaxV.ToString()
            End If
        Catch
        End Try
        Return MinValue
    End Function

    ''' <summary>
    ''' Scans the series values as Doubles for the minimum or maximum. It returns Nothing for an
    ''' empty series or on any conversion error.
    ''' </summary>
    Public Function MinMaxSeriesValue(ByVal series As Xceed.Chart.Core.Series, ByVal ReturnMinValue As Boolean) As Object
        'return the min or max value for the series
        Try
            Dim MinV As Object = Nothing
            Dim MaxV As Object = Nothing
            Dim yt As Double
            For Each yt In series.Values
                If yt < MinV Or MinV Is Nothing Then MinV = yt
                If yt > MaxV Or MaxV Is Nothing Then MaxV = yt
            Next

            ' Return the Result
            If ReturnMinValue Then
                Return MinV
            Else
                Return MaxV
            End If
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Decides ScalingUsed and sets the X axis mode and format from the label type. With scaling,
    ''' date types get a DateTime scale, and "C"/"N" get a numeric or logarithmic scale. Without
    ''' scaling the axis stays in dimension mode and only the label formatting changes.
    ''' </summary>
    Private Sub SetScalingMode(ByVal axis As Xceed.Chart.Core.Axis, ByVal logarithmic_scale As Boolean)
        'sets X axis mode depending on Scaling value
        Try
            ScalingUsed = Me.ScalingSelected And Me.CanUseScaling
            If ScalingUsed Then
                'scaling is being used, so set scaling and increase marks
                Select Case LabelColType
                    Case "D"
                        axis.ScaleMode = AxisScaleMode.DateTime
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Custom
                        axis.ValueFormatting.CustomFormat = opt.date_format.value
                    Case "S"
                        axis.ScaleMode = AxisScaleMode.DateTime
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Custom
                        ' Timestamp labels show both the date and the time format options joined
                        ' by a space.
                        axis.ValueFormatting.CustomFormat = opt.date_format.value & " " & opt.time_format.value
                    Case "T"
                        axis.ScaleMode = AxisScaleMode.DateTime
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Time
                    Case "C", "N"
                        If logarithmic_scale Then axis.ScaleMode = AxisScaleMode.Logarithmic Else axis.ScaleMode = AxisScaleMode.Numeric
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Numeric
                End Select
            Else
                axis.ScaleMode = AxisScaleMode.Dimension
                axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Numeric
                Select Case LabelColType
                    Case "D"
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Custom
                        axis.ValueFormatting.CustomFormat = opt.date_format.value
                    Case "S"
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Custom
                        axis.ValueFormatting.CustomFormat = opt.date_format.value & " " & opt.time_format.value
                    Case "T"
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Time
                    Case "C", "N"
                        axis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Numeric
                End Select
            End If

        Catch ex As Exception
            err_msg_simple("dbachart > chkScaling: ", ex.Message, "")
        End Try
    End Sub

    Private Sub Unused_SetUseZAxis(ByVal UseZAxis As Boolean)
        'go through each displayed series and set usezvalues to true or false
        For Each se As AQTChartSeries In chart_series_active()
            Dim xcseries As Xceed.Chart.Core.Series = se.Series
            If xcseries IsNot Nothing Then
                If TypeOf xcseries Is Xceed.Chart.Core.PointSeries Then
                    CType(xcseries, Xceed.Chart.Core.PointSeries).UseZValues = UseZAxis
                End If
                If TypeOf xcseries Is Xceed.Chart.Core.LineSeries Then
                    CType(xcseries, Xceed.Chart.Core.LineSeries).UseZValues = UseZAxis
                End If
            End If
        Next
    End Sub

    ''' <summary>
    '''  get a label from the specified index
    ''' </summary>
    Public Function GetHeaderFooterLabel(ByVal xc As ChartControl, ByVal isheader As Boolean, ByVal index As Integer) As Xceed.Chart.Standard.ChartLabel
        ' index counts 1-based among headers only or footers only, as classified by is_header.
        ' Index 0 returns the first of that kind, and Nothing means there is no such label.
        Try
            Dim headercount As Int16
            Dim isadheader As Boolean
            headercount = 0

            For Each l As Xceed.Chart.Standard.ChartLabel In xc.Labels
                isadheader = is_header(l)
                If isadheader And isheader Then
                    headercount = headercount + 1
                    If headercount = index Or index = 0 Then Return l
                End If
                If Not isadheader And Not isheader Then
                    headercount = headercount + 1
                    If headercount = index Or index = 0 Then Return l
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the first chart label whose text contains AUTO_TEXT.
    ''' </summary>
    Public Function GetFooterAuto(ByVal xc As Xceed.Chart.ChartControl) As Xceed.Chart.Standard.ChartLabel
        'returns the autolabel, if it exists
        Try
            For Each l As Xceed.Chart.Standard.ChartLabel In xc.Labels
                If IsAutoLabel(l) Then Return l
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Function IsAutoLabel(ByVal l As Xceed.Chart.Standard.ChartLabel) As Boolean
        Return l.Text.Contains(AUTO_TEXT)
    End Function

    ''' <summary>
    ''' Returns the label's text as currently shown, or Nothing when there is no such label.
    ''' </summary>
    Public Function GetHeaderFooterText(ByVal xc As ChartControl, ByVal getheader As Boolean, ByVal index As Integer) As String
        'get the text of the header or footer specified by header and index
        Try
            Dim l As Xceed.Chart.Standard.ChartLabel = GetHeaderFooterLabel(xc, getheader, index)
            If l IsNot Nothing Then Return l.Text
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Blank text changes nothing. Otherwise the label at that index is updated, or a new one is
    ''' added through AddHeaderFooter, which also records a chart_label entry.
    ''' </summary>
    Public Sub SetHeaderFooterText(ByVal xc As ChartControl, ByVal isheader As Boolean, ByVal text As String, ByVal index As Integer)
        'add the header or footer
        Try
            If text.Trim = "" Then Exit Sub
            Dim l As Xceed.Chart.Standard.ChartLabel = GetHeaderFooterLabel(xc, isheader, index)
            If l Is Nothing Then
                AddHeaderFooter(xc, isheader, text, False)
            Else
                l.Text = text
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetHeaderFooterText_unused(ByVal xc As ChartControl, ByVal text As String, ByVal index As Integer)
        'Set the header/ footer text at the specified index
        Try
            If text.Trim = "" Then Exit Sub
            If index <= xc.Labels.Count Then
                Dim l As Xceed.Chart.Standard.ChartLabel = xc.Labels(index)
                l.Text = text
            Else
                AddHeaderFooter(xc, True, text, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the label with parameters substituted, then sets its text back to the raw text.
    ''' Substituted text appears after Replace_All_Chart_Labels or do_auto_label. The chart_label
    ''' entry is appended last so it stays in position with the new chart label. Blank text adds
    ''' nothing and returns Nothing.
    ''' </summary>
    Public Function AddHeaderFooter(ByVal xc As ChartControl, ByVal setheader As Boolean, ByVal text As String, ByVal is_auto_footer As Boolean) As Xceed.Chart.Standard.ChartLabel
        Dim l As Xceed.Chart.Standard.ChartLabel = Nothing
        'sets header footer text
        Try
            If text.Trim = "" Then Exit Try
            Dim s As String = Replace_Chart_Parms(text)
            If setheader Then l = xc.Labels.AddHeader(s) Else l = xc.Labels.AddFooter(s)
            l.TextProps.Backplane.Visible = False
            l.Text = text
            If is_auto_footer Then
                l.TextProps.Backplane.Visible = False
                l.TextProps.Font = New Font(l.TextProps.Font.FontFamily, 10, FontStyle.Regular)
            End If

            Dim lbl As chart_label = New chart_label(text, setheader)
            lbl.lbl = l
            lbl.isauto = is_auto_footer
            Me.labels.Add(lbl)
            Return l
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies a fixed set of style properties between two series of the same type: line, area, bar
    ''' or point. Mismatched types, other types or a Nothing argument leave toSeries unchanged.
    ''' </summary>
    Public Sub CopyProperties(ByVal fromSeries As Xceed.Chart.Core.Series, ByVal toSeries As Xceed.Chart.Core.Series)
        Try
            If fromSeries Is Nothing Or toSeries Is Nothing Then Exit Sub
            If TypeOf fromSeries Is Xceed.Chart.Core.LineSeries Then
                If Not TypeOf toSeries Is Xceed.Chart.Core.LineSeries Then Exit Sub
                'copy the relevant properties to the new series
                Dim fromSer As Xceed.Chart.Core.LineSeries = CType(fromSeries, Xceed.Chart.Core.LineSeries)
                Dim toSer As Xceed.Chart.Core.LineSeries = CType(toSeries, Xceed.Chart.Core.LineSeries)
                toSer.LineWidth = fromSer.LineWidth
                toSer.LineBorder.Width = fromSer.LineBorder.Width
                toSer.LineStyle = fromSer.LineStyle
                toSer.Markers.Visible = fromSer.Markers.Visible
                toSer.Markers.Style = fromSer.Markers.Style
                toSer.Markers.Width = fromSer.Markers.Width
                toSer.Markers.Depth = fromSer.Markers.Depth

            ElseIf TypeOf fromSeries Is Xceed.Chart.Core.AreaSeries Then
                If Not TypeOf toSeries Is Xceed.Chart.Core.AreaSeries Then Exit Sub
                'copy the relevant properties to the new series
                Dim fromSer As Xceed.Chart.Core.AreaSeries = CType(fromSeries, Xceed.Chart.Core.AreaSeries)
                Dim toSer As Xceed.Chart.Core.AreaSeries = CType(toSeries, Xceed.Chart.Core.AreaSeries)
                toSer.DepthPercent = fromSer.DepthPercent
                toSer.DropLines = fromSer.DropLines

            ElseIf TypeOf fromSeries Is Xceed.Chart.Core.BarSeries Then
                If Not TypeOf toSeries Is Xceed.Chart.Core.BarSeries Then Exit Sub
                'copy the relevant properties to the new series
                Dim fromSer As Xceed.Chart.Core.BarSeries = CType(fromSeries, Xceed.Chart.Core.BarSeries)
                Dim toSer As Xceed.Chart.Core.BarSeries = CType(toSeries, Xceed.Chart.Core.BarSeries)
                toSer.WidthPercent = fromSer.WidthPercent
                toSer.DepthPercent = fromSer.DepthPercent

            ElseIf TypeOf fromSeries Is Xceed.Chart.Core.PointSeries Then
                If Not TypeOf toSeries Is Xceed.Chart.Core.PointSeries Then Exit Sub
                'copy the relevant properties to the new series
                Dim fromSer As Xceed.Chart.Core.PointSeries = CType(fromSeries, Xceed.Chart.Core.PointSeries)
                Dim toSer As Xceed.Chart.Core.PointSeries = CType(toSeries, Xceed.Chart.Core.PointSeries)
                toSer.PointStyle = fromSer.PointStyle
                toSer.Size = fromSer.Size
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the axis text angle back to a predefined layout. 0 degrees is horizontal, or staggered
    ''' on 2 or 3 levels; 45 is tilted right, 90 vertical and 315 tilted left. Any other angle gives
    ''' horizontal.
    ''' </summary>
    Public Function Get_PreDefined_TextLayout(ByVal axis As Xceed.Chart.Core.Axis) As Xceed.Chart.Core.PredefinedTextLayout
        'returns the predefined layout matching the axis text layout
        Try
            Select Case axis.Text.Orientation
                Case 0.0
                    If axis.StaggerTexts Then
                        If axis.StaggerLevels = 2 Then
                            Return Xceed.Chart.Core.PredefinedTextLayout.VTStagger2
                        Else
                            Return Xceed.Chart.Core.PredefinedTextLayout.VTStagger3
                        End If
                    Else
                        Return Xceed.Chart.Core.PredefinedTextLayout.HorizontalText
                    End If
                Case 45.0
                    Return Xceed.Chart.Core.PredefinedTextLayout.TiltedRight
                Case 90.0
                    Return Xceed.Chart.Core.PredefinedTextLayout.VerticalText
                Case 315.0
                    Return Xceed.Chart.Core.PredefinedTextLayout.TiltedLeft
                Case Else
            End Select

        Catch ex As Exception
        End Try
        Return Xceed.Chart.Core.PredefinedTextLayout.HorizontalText
    End Function

    ''' <summary>
    ''' Sets each exclude rule's ExcludeColno to the ordinal of the datatab column with the same
    ''' name, ignoring case, or -1 when there is none. datatab must already exist.
    ''' </summary>
    Public Sub SetExcludeCols()
        For Each c As AQTChartEx In Me.ExcludeVals
            Dim dataarraycol As Int16
            dataarraycol = 0
            c.ExcludeColno = -1
            For Each d As DataColumn In datatab.Columns
                If d.ColumnName.ToLower = c.ExcludeCol.ToLower Then
                    c.ExcludeColno = dataarraycol
                    Exit For
                End If
                dataarraycol = dataarraycol + 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps legend alignment to a style number: left-bottom 1, left-center 0, center-top 2,
    ''' center-center 5, right-top 3, right-center 4. Any other combination gives 0.
    ''' </summary>
    Public Function GetPredefinedLegendStyle(ByVal leg As Legend) As Int16
        Select Case leg.HorzAlign
            Case Xceed.Chart.GraphicsCore.HorzAlign.Left
                Select Case leg.VertAlign
                    Case Xceed.Chart.GraphicsCore.VertAlign.Bottom
                        Return 1
                    Case Xceed.Chart.GraphicsCore.VertAlign.Center
                        Return 0
                End Select
            Case Xceed.Chart.GraphicsCore.HorzAlign.Center
                Select Case leg.VertAlign
                    Case Xceed.Chart.GraphicsCore.VertAlign.Top
                        Return 2
                    Case Xceed.Chart.GraphicsCore.VertAlign.Center
                        Return 5
                End Select
            Case Xceed.Chart.GraphicsCore.HorzAlign.Right
                Select Case leg.VertAlign
                    Case Xceed.Chart.GraphicsCore.VertAlign.Top
                        Return 3
                    Case Xceed.Chart.GraphicsCore.VertAlign.Center
                        Return 4
                End Select
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Fills the grid with what the chart currently shows, all as strings. The columns are Label,
    ''' one per chart series, a size column after each bubble series, and ZAxis when used. Duplicate
    ''' series names get the running column count appended.
    ''' </summary>
    Public Sub DisplayValues(ByVal xc As ChartControl, ByVal xg As GridControl)
        'Display the values in the grid control
        Dim s As Xceed.Chart.Core.Series = Nothing
        Dim i, j, noval_index As Integer
        Dim g As Xceed.Grid.Column
        Dim str As String
        Try
            Dim xch As Chart = xc.Charts(0)

            'setup Grid
            Dim setuplabelcol As Boolean = True
            Dim setformats As Boolean = True
            Grid_setup_xg(xg, setuplabelcol, setformats, "simple")

            'setup grid columns
            str = Me.LabelColumnName
            If str = "" Then str = "Label"
            g = New Xceed.Grid.Column(str, Grid_set_coltype("s"))
            xg.Columns.Add(g)
            i = 1
            For Each s In xch.Series
                str = s.Name
                If str = "" Then str = "Value"
                If xg.Columns(str) IsNot Nothing Then str = str & i.ToString
                g = New Xceed.Grid.Column(str, Grid_set_coltype("s"))
                xg.Columns.Add(g)
                i = i + 1
                'also add bubble size if using bubble
                If TypeOf s Is Xceed.Chart.Core.BubbleSeries Then
                    g = New Xceed.Grid.Column("Bubble size for " & str, Grid_set_coltype("s"))
                    xg.Columns.Add(g)
                    i = i + 1
                End If
            Next
            If Me.ZAxisUsed Then
                g = New Xceed.Grid.Column("ZAxis", Grid_set_coltype("s"))
                xg.Columns.Add(g)
                noval_index = i
                i = i + 1
            End If

            'load label rows
            i = 0
            ' Rows are created from the labels of s, which after the column loop is the chart's
            ' last series.
            For Each l As String In s.Labels
                Dim row As Xceed.Grid.DataRow
                row = xg.DataRows.AddNew
                row.Cells(0).Value = l
                row.EndEdit()
                row = Nothing
            Next

            'load values
            For Each s In xch.Series
                ' The ith series, counting bubble size columns, fills grid column i. The ZAxis
                ' column receives the z values of each point or line series in turn.
                i = i + 1
                If i <= xg.Columns.Count Then
                    j = 0
                    For Each xx As Object In s.Values
                        If j <= xg.DataRows.Count Then
                            CType(xg.DataRows(j), Xceed.Grid.DataRow).Cells(i).Value = xx.ToString
                        End If
                        j = j + 1
                    Next
                End If
                'also load bubble sizes
                If TypeOf s Is Xceed.Chart.Core.BubbleSeries Then
                    i = i + 1
                    If i <= xg.Columns.Count Then
                        j = 0
                        For Each xx As Object In CType(s, Xceed.Chart.Core.BubbleSeries).Sizes
                            If j <= xg.DataRows.Count Then
                                CType(xg.DataRows(j), Xceed.Grid.DataRow).Cells(i).Value = xx.ToString
                            End If
                            j = j + 1
                        Next
                    End If
                End If
                If Me.ZAxisUsed And noval_index > 0 Then
                    j = 0
                    If TypeOf s Is Xceed.Chart.Core.PointSeries Then
                        For Each xx As Object In CType(s, Xceed.Chart.Core.PointSeries).ZValues
                            If j <= xg.DataRows.Count Then
                                CType(xg.DataRows(j), Xceed.Grid.DataRow).Cells(noval_index).Value = xx.ToString
                            End If
                            j = j + 1
                        Next
                    End If
                    If TypeOf s Is Xceed.Chart.Core.LineSeries Then
                        For Each xx As Object In CType(s, Xceed.Chart.Core.LineSeries).ZValues
                            If j <= xg.DataRows.Count Then
                                CType(xg.DataRows(j), Xceed.Grid.DataRow).Cells(noval_index).Value = xx.ToString
                            End If
                            j = j + 1
                        Next
                    End If
                End If
            Next
            GridSetColWidth(xg, 1000, False, -1, False, Nothing)
        Catch ex As Exception
            err_msg_simple("AQTChart > DisplayValues", ex.Message, "")
        End Try
    End Sub

    Public Function GetAxisScale(ByVal ax As Axis) As AxisScale
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the X title from LabelColumnTitle. Each standard Y axis is titled after the first
    ''' sorted series displayed on it and is shown only if some series uses it. A custom axisid
    ''' above 6 takes the name of the series assigned to it. Secondary grid lines show only when the
    ''' primary Y axis is unused.
    ''' </summary>
    Friend Sub SetAxisTitles(ByVal xc As Chart, ByVal setx As Boolean, ByVal sety As Boolean, Optional ByVal axisid As Int32 = 0)
        'set any changes to the titles in the series into the axis
        Dim XSeries As Xceed.Chart.Core.Series
        Dim YAxis, YAxis2 As Axis
        Dim yfirst, y2first As Boolean
        Try
            If setx Then xc.Axis(StandardAxis.PrimaryX).Title = Me.LabelColumnTitle
            If sety Then
                YAxis = xc.Axis(StandardAxis.PrimaryY)
                YAxis2 = xc.Axis(StandardAxis.SecondaryY)
                For Each s As AQTChartSeries In Me.chart_series_sorted()
                    XSeries = s.Series
                    If XSeries.IsDisplayedOnAxis(StandardAxis.PrimaryY) Then
                        If Not yfirst Then YAxis.Title = XSeries.Name
                        yfirst = True
                    Else
                        If XSeries.IsDisplayedOnAxis(StandardAxis.SecondaryY) Then
                            If Not y2first Then YAxis2.Title = XSeries.Name
                            y2first = True
                        End If
                    End If
                    If axisid > 6 And s.AxisId = axisid Then
                        xc.Axis(axisid).Title = XSeries.Name
                    End If
                Next
                YAxis.Visible = yfirst
                YAxis2.Visible = y2first
                YAxis.SetMajorShowAtWall(ChartWallType.Left, yfirst)
                YAxis2.SetMajorShowAtWall(ChartWallType.Left, (y2first And Not yfirst))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Function dump_properties(ByVal ch As Chart) As Object
        Try
            Dim output As String = ""
            Return output
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function dump_properties_one(ByVal ch As Object) As Object
        Dim pl() As Reflection.PropertyInfo = ch.GetType().GetProperties()
        Dim output As String = ""
        For Each pi As Reflection.PropertyInfo In pl
            If pi.GetIndexParameters.Length = 0 Then output = output & pi.Name & "=" & pi.GetValue(ch, Nothing).ToString & ControlChars.CrLf
        Next
        Return output
    End Function

    ''' <summary>
    ''' Writes the substituted text of the nth chart_label onto the nth chart label. Entries beyond
    ''' the chart's label count are ignored.
    ''' </summary>
    Private Sub Replace_All_Chart_Labels(ByVal xc As ChartControl)
        Try

            Dim lbno As Int16 = 0
            For Each lbl As chart_label In Me.labels
                lbno = lbno + 1
                If lbno <= xc.Labels.Count Then
                    xc.Labels(lbno - 1).Text = Replace_Chart_Parms(lbl.labeltext)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Substitutes parameters through parms_replace, then $date as yyyy-MM-dd and $time as HH:mm:ss
    ''' from the current clock.
    ''' </summary>
    Friend Function Replace_Chart_Parms(ByVal s As String) As String
        Try
            s = parms_replace(s)
            s = Replace(s, "$date", Now.ToString("yyyy-MM-dd"))
            s = Replace(s, "$time", Now.ToString("HH:mm:ss"))
        Catch ex As Exception
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Creates one chart_label per existing chart label, in the same order, marking headers and
    ''' auto labels.
    ''' </summary>
    Private Sub LoadLabels(ByVal xc As ChartControl)
        'load from chart label to label collection
        Try
            For Each l As Xceed.Chart.Standard.ChartLabel In xc.Labels
                Dim labelinfo As chart_label = New chart_label(l.Text, is_header(l))
                labelinfo.lbl = l
                labelinfo.isauto = Me.IsAutoLabel(l)
                Me.labels.Add(labelinfo)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes the entry equal to lbl, using Object.Equals, by its 1-based position. If several
    ''' entries match, the last one is removed.
    ''' </summary>
    Friend Sub RemoveCaption(ByVal lbl As chart_label)
        Dim lbno1, lbno2 As Int16
        Try
            If lbl IsNot Nothing Then
                lbno1 = 0
                lbno2 = 0
                For Each l1 As chart_label In Me.labels
                    lbno1 = lbno1 + 1
                    If Object.Equals(lbl, l1) Then lbno2 = lbno1
                Next
                If lbno2 > 0 Then Me.labels.Remove(lbno2)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A label with a vertical margin under 50 counts as a header, anything else as a footer.
    ''' </summary>
    Private Function is_header(ByVal l As Xceed.Chart.Standard.ChartLabel)
        Return l.VerticalMargin < 50
    End Function

    ''' <summary>
    ''' Returns the first custom axis (id above 6) that no series in chart_series refers to, or
    ''' Nothing.
    ''' </summary>
    Friend Function GetUnusedCustomAxis(ByVal xc As Xceed.Chart.Core.Chart) As Xceed.Chart.Core.Axis
        'get the first unused custom axis
        Try
            For Each ax As Xceed.Chart.Core.Axis In xc.Axes
                If ax.AxisId > 6 Then
                    If Not IsAxisUsed(ax) Then Return ax
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a Y custom axis and positions it left or right. An exception returns Nothing, or the
    ''' unpositioned axis when the add succeeded.
    ''' </summary>
    Friend Function AddCustomAxis(ByVal xc As Xceed.Chart.Core.Chart, ByVal ShowOnRightAxis As Boolean) As Xceed.Chart.Core.Axis
        'create a new custom axis and position it
        Dim ax As Xceed.Chart.Core.Axis = Nothing
        Try
            ax = xc.Axes.AddCustomAxis(AxisOrientation.Y, AxisPredefinedPosition.LeftBottom)
            SetCustomAxisPosition(ax, ShowOnRightAxis)
        Catch ex As Exception
        End Try
        Return ax
    End Function

    ''' <summary>
    ''' Custom axes sit 15 pixels outside the right or left edge, with titles shifted 30 pixels
    ''' outward. The offsets start from 0 on every call, so every custom axis on one side gets the
    ''' same offset.
    ''' </summary>
    Friend Sub SetCustomAxisPosition(ByVal ax As Xceed.Chart.Core.Axis, ByVal ShowOnRightAxis As Boolean)
        'set the position and offset of the custom axis ax
        If ax IsNot Nothing Then
            Dim rtoffset As Int32 = 0
            Dim ltOffset As Int32 = 0
            If ax.AxisId > 6 Then
                If ShowOnRightAxis Then
                    ax.PredefinedPosition = AxisPredefinedPosition.RightTop
                    rtoffset = rtoffset + 15
                    ax.PositionOffset = rtoffset
                    ax.TitleText.Offset = New Point(30, ax.TitleText.Offset.Y)
                    If dbug Then mod_trace("SetCustomAxisPosition-right", ax.Title, rtoffset, "", "", "", "", "", "")
                Else
                    ax.PredefinedPosition = AxisPredefinedPosition.LeftBottom
                    ltOffset = ltOffset - 15
                    ax.PositionOffset = ltOffset
                    ax.TitleText.Offset = New Point(-30, ax.TitleText.Offset.Y)
                    If dbug Then mod_trace("SetCustomAxisPosition-left", ax.Title, ltOffset, "", "", "", "", "", "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks 12 line and marker colour pairs and picks the first line colour no series in
    ''' chart_series uses yet. Pair 12 repeats pair 2's line colour, so once the first 11 line
    ''' colours are used the search ends on pair 12.
    ''' </summary>
    Friend Sub SetChartSeriesColour(ByVal series As AQTChartSeries)
        'give the chart series a colour which has not so far been used - only makes 12 colours
        Try
            Dim linecolour, markercolour As Color
            Dim s As AQTChartSeries
            Dim colfound As Boolean
            For colno As Int16 = 1 To 12
                Select Case colno
                    Case 1
                        linecolour = Color.MediumPurple : markercolour = Color.Purple
                    Case 2
                        linecolour = Color.LimeGreen : markercolour = Color.Green
                    Case 3
                        linecolour = Color.Tomato : markercolour = Color.Red
                    Case 4
                        linecolour = Color.MediumBlue : markercolour = Color.Blue
                    Case 5
                        linecolour = Color.Gold : markercolour = Color.Orange
                    Case 6
                        linecolour = Color.Brown : markercolour = Color.Black
                    Case 7
                        linecolour = Color.Yellow : markercolour = Color.Orange
                    Case 8
                        linecolour = Color.Orange : markercolour = Color.DarkOrange
                    Case 9
                        linecolour = Color.Blue : markercolour = Color.BlueViolet
                    Case 10
                        linecolour = Color.Salmon : markercolour = Color.DarkSalmon
                    Case 11
                        linecolour = Color.Pink : markercolour = Color.DeepPink
                    Case 12
                        linecolour = Color.LimeGreen : markercolour = Color.DarkGreen
                    Case Else
                        linecolour = Color.Blue : markercolour = Color.DarkBlue
                End Select
                colfound = False
                For Each s In chart_series
                    If s.line_bordercolor = linecolour Then colfound = True
                Next
                If Not colfound Then Exit For
            Next
            With series
                .FillEffect = New Xceed.Chart.Standard.FillEffect(linecolour)
                .line_bordercolor = linecolour
                .line_markers_FillEffect = New Xceed.Chart.Standard.FillEffect(markercolour)
                .line_markers_borderColor = markercolour
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Standard Y axes (ids 0 and 1) and custom axes (ids above 6) are shown only when some series'
    ''' AxisId matches. Axes 2 to 6 are left as they are.
    ''' </summary>
    Friend Sub ShowHideAxes(ByVal xc As Xceed.Chart.Core.Chart)
        'show the currently required axes and hide the unused ones
        Try
            For Each ax As Xceed.Chart.Core.Axis In xc.Axes
                If ax.AxisId < 2 Or ax.AxisId > 6 Then
                    Dim axisused As Boolean = IsAxisUsed(ax)
                    ax.Visible = axisused
                    If dbug Then mod_trace("HideUnusedAxis", "Axisid=" & CStr(ax.AxisId), ax.Title, "AxisIsUsed=" & CStr(axisused), "", "", "", "", "")
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True when any series in chart_series, active or not, has this AxisId.
    ''' </summary>
    Friend Function IsAxisUsed(ByVal ax As Xceed.Chart.Core.Axis) As Boolean
        'returns if the axis is being used by a series
        Dim axisused As Boolean = False
        For Each ser As AQTChartSeries In chart_series
            If ser.AxisId = ax.AxisId Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' One caption known to AQTChart: its stored text, which may hold $date/$time placeholders, its
    ''' header flag, and the chart label it belongs to. isauto is set when the text contains
    ''' AUTO_TEXT.
    ''' </summary>
    Friend Class chart_label
        Public labeltext As String
        Public isheader As Boolean
        Public isauto As Boolean
        Public lbl As Xceed.Chart.Standard.ChartLabel
        Public Sub New(ByVal labtext As String, ByVal is_header As Boolean)
            Me.labeltext = labtext
            Me.isheader = is_header
            Me.isauto = False
            If labeltext.Contains(AUTO_TEXT) Then
                Me.isauto = True
            Else
                Me.isauto = False
            End If
            Me.lbl = Nothing
        End Sub
        Public Overrides Function ToString() As String
            Return Me.labeltext
        End Function
    End Class

    ''' <summary>
    ''' Marker text placed in the auto footer. IsAutoLabel and chart_label detect the auto label by
    ''' this substring.
    ''' </summary>
    Friend Const AUTO_TEXT As String = "Chart generated at "
End Class
