Option Strict Off
Option Explicit On

Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Grid
Imports Xceed.Chart
Imports System.Data.SqlClient
Imports Xceed.Chart.Utilities
     
Friend Class AQTChartEx
    Public ExcludeCol, ExcludeVal, ExcludeOp As String
    Public ExcludeColno As Short
    Public Sub New()
        ExcludeCol = ""
        ExcludeColno = 0
        ExcludeVal = ""
        ExcludeOp = ""
    End Sub
    

    Friend Function ToScript() As String
        ' The values are passed through enquote here, as in AQTChartSeries.ToScriptStatement.
        ' Any key FromScript does not recognise is ignored.
        Return "col=" & enquote(ExcludeCol, ",") & ",op=" & enquote(ExcludeOp, ",") & ",val=" & enquote(ExcludeVal, ",")
    End Function
    
   
    ''' <summary>
    ''' Reads the "key=value" items written by ToScript. A key that is missing leaves its field
    ''' unchanged.
    ''' </summary>
    Friend Sub FromScript(ByVal inline As String)
        Dim v, w As String
        v = ""
        w = ""
        Dim sp_coll As Microsoft.VisualBasic.Collection
        sp_coll = splitup_line_coll(inline, ",", True, True)
        For Each la As String In sp_coll
            split_two(la, "=", v, w, True)
            w = dequote(w)
            Select Case v
                Case "col"
                    ExcludeCol = w
                Case "op"
                    ExcludeOp = w
                Case "val"
                    ExcludeVal = w
            End Select
        Next
    End Sub
    
    
End Class

     
Friend Class AQTChartSeries
    Public ColName As String 'name of column in the database
    Friend ColType As String 'type of column in the database
    Public SeriesTitle As String 'caption of the series, by default equal to collabel..can be modified
    Public SeriesType As String 'type of series

    Public Series As Series 'the Xceed series 
    Public FillEffect As Xceed.Chart.Standard.FillEffect 'fill for series
    Public Init As Boolean
    Public cummulative As Boolean
    Public lineBorderColor As Color     'Holds border color
    Public ShowNulls As Boolean 'should we show null values?
    Public AverageNulls As Boolean 'should we place null values as ave. of before and after values?
    Public SeqNo As Short 'if swapping needed 
    Public Active As Boolean ' whether Series is to be shown or not
    Public ShowOnRightAxis As Boolean ' whether series is plotted on right axis or not
    Public HasShadow As Boolean 'whether series has a shadow or not
    Public ShowZAxis As Boolean 'whether series is plotted to show z-axis dimension

    Public ZAxisCol As String 'name of column to be used as z-axis value (bubble charts only)

    Public vShowOnCustomAxis As Boolean ' whether series is plotted on custom axis or not
    Public AxisId As Short ' custom axis number

    'legend settings for this series
    Public Legend_Style As Xceed.Chart.Core.PredefinedLegendStyle
    Public Legend_Format As String
    Public Legend_HorMargin As Integer
    Public Legend_VerMargin As Integer
    Public Legend_ExpandMode As Xceed.Chart.Core.LegendExpandMode
    Public Legend_RowCount As Integer
    Public Legend_Header As String
    Public Legend_Footer As String
    Public Legend_Trans As Integer


    'the data table and column from which the data of this series are retrieved
    Friend DataColNo As Short  'the original column number of column in database (to manipulate available DCs)
    Friend DataTableIndex As Short  'index of the data table, used to retrieve the data ..
    Friend DataTableColname As String 'name of data column in temp table..

    
    Public DataLabelsMode As Xceed.Chart.Core.DataLabelsMode
    Public DataLabelsAlignment As Xceed.Chart.GraphicsCore.VertAlign
    Public DatalabelsFormat As String
    Public DataLabelsDrawEvery As Integer

    ' Series specific information for Bar
    Public bar_Style As Xceed.Chart.Core.BarStyle
    Public bar_width As Integer
    Public bar_depth As Integer
    Public bar_Legend As Xceed.Chart.Core.LegendMode

    ' Series specific information for Pie
    Public pie_Legend As Xceed.Chart.Core.LegendMode
    Public pie_Style As Xceed.Chart.Core.PieStyle
    Public pie_LegendFormat As String
    Public pie_DataLabelsMode As Xceed.Chart.Core.DataLabelsMode
    Public pie_DataLabelsAlignment As Xceed.Chart.Core.PieLabelMode
    Public pie_DatalabelsFormat As String
    Public pie_DataLabelsDrawEvery As Integer
    Public pie_rotate As Short


    ' Series specific information for Line
    Public line_Legend As Xceed.Chart.Core.LegendMode
    Public line_style As Xceed.Chart.Core.LineSeriesStyle
    Public line_depth As Integer
    Public line_bordercolor As Drawing.Color
    Public line_width As Integer
    Public line_markers_visible As Boolean
    Public line_markers_height As Single
    Public line_markers_width As Single
    Public line_markers_style As Xceed.Chart.Core.PointStyle
    Public line_markers_FillEffect As Xceed.Chart.Standard.FillEffect
    Public line_markers_borderColor As System.Drawing.Color

    ' Series specific information for Point
    Public point_style As Xceed.Chart.Core.PointStyle
    Public point_size As Short

    ' Series speciric information for Bubble
    Public bubble_sizecol As String 'zsize column name
    Public bubble_sizecolno As Integer ' column number of zsize column
    Public bubble_sizecolindex As Integer 'index in colinfo of size column

    '------------------------------------------------------------------------------


    Public Sub New(ByVal Column_Name As String, ByVal Series_Type As String, ByVal Series_Seqno As String)
        ColName = Column_Name
        ' The title defaults to the column name. ToScriptStatement depends on this to leave the
        ' title out when it is unchanged.
        SeriesTitle = Column_Name
        SeriesType = Series_Type
        Series = Nothing
        FillEffect = Nothing
        ShowNulls = False
        AverageNulls = False
        ' CShort throws if the sequence string is not numeric or lies outside the Short range.
        SeqNo = CShort(Series_Seqno)
        DataColNo = 0
        Active = True
        ShowOnRightAxis = False
        ShowZAxis = False
        HasShadow = True
        Init = True
        AxisId = 0
        'setting default values for data labels
        DataLabelsMode = Xceed.Chart.Core.DataLabelsMode.None
        DataLabelsAlignment = Xceed.Chart.GraphicsCore.VertAlign.Center
        DatalabelsFormat = "<value>"
        DataLabelsDrawEvery = 1

        'setting default values for bar series
        bar_Style = Xceed.Chart.Core.BarStyle.Bar
        bar_width = 50
        bar_depth = 50
        bar_Legend = Xceed.Chart.Core.LegendMode.Manual

        'setting default values for line series
        line_style = Xceed.Chart.Core.LineSeriesStyle.Line
        line_depth = 50
        line_width = 2
        line_markers_visible = True
        line_markers_height = 1
        line_markers_width = 1
        line_markers_style = PointStyle.Sphere
        line_Legend = Xceed.Chart.Core.LegendMode.Manual
        cummulative = False

        ' setting default values for pie series
        pie_Style = Xceed.Chart.Core.PieStyle.Pie
        pie_Legend = Xceed.Chart.Core.LegendMode.Automatic
        pie_LegendFormat = "<label> <percent>"
        pie_DataLabelsMode = Xceed.Chart.Core.DataLabelsMode.Every
        pie_DataLabelsAlignment = Xceed.Chart.Core.PieLabelMode.Spider
        pie_DatalabelsFormat = "<label> <percent>"
        pie_DataLabelsDrawEvery = 1
        pie_rotate = 0

        ' setting default values for point series
        point_style = PointStyle.Sphere
        point_size = 3

        ' settings default values for the legend
        Legend_Style = PredefinedLegendStyle.Right
        Legend_Format = "<label>"
        Legend_ExpandMode = LegendExpandMode.RowsOnly

        bubble_sizecol = ""

    End Sub

    Public Overrides Function ToString() As String
        Return ColName
    End Function

    ''' <summary>
    ''' Only the column, the title, the right-axis flag and the cumulative flag go into the script.
    ''' The style, label and legend fields are not written.
    ''' </summary>
    Public Function ToScriptStatement() As String
        Dim df As String
        'the column for the chart series.......
        df = "col=" & enquote(ColName, ",")

        'the title of the series if different from default
        If SeriesTitle <> ColName Then
            df = df & ",title=" & enquote(SeriesTitle, ",")
        End If

        'the right axis display
        If ShowOnRightAxis Then
            df = df & ",rightaxis=Yes"
        End If
        If cummulative Then
            df = df & ",cumm=Yes"
        End If

    
        Return df

    End Function

    Public Sub FromScriptStatement(ByVal inline As String)
        Dim v, w As String
        v = ""
        w = ""
        Dim sp_coll As Microsoft.VisualBasic.Collection
        sp_coll = splitup_line_coll(inline, ",")
        For Each la As String In sp_coll
            split_two(la, "=", v, w, True)

            Select Case v
                Case "col"
                    ColName = w
                    ' A "col" item overwrites any title read earlier on the same line. A later
                    ' "title" item then replaces it.
                    SeriesTitle = ColName

                Case "title"
                    SeriesTitle = w

                Case "rightaxis"
                    ' A flag is set only when its key is present. Missing keys keep the current
                    ' value rather than becoming False.
                    ShowOnRightAxis = is_yes(w)
                Case "cumm"
                    cummulative = is_yes(w)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Copies the live chart state back into these fields. It does nothing when no Xceed series is
    ''' attached. It reads xc.Legends(0), so the chart must have at least one legend.
    ''' </summary>
    Friend Sub SaveSeriesInfo(ByVal xc As Xceed.Chart.ChartControl)
        'saves the info currently defined in the series object
        Dim isline As Boolean = False
        Dim EmptyDataLabels As Boolean = True

        If Series Is Nothing Then
            Exit Sub
        End If

        ShowOnRightAxis = Series.IsDisplayedOnAxis(Xceed.Chart.Core.StandardAxis.SecondaryY)
        ' has_shadow returns False instead of failing when the series has no readable shadow.
        HasShadow = has_shadow()

        If TypeOf Series Is BarSeries Then
            With CType(Series, BarSeries)
                bar_Style = .BarStyle
                bar_width = .WidthPercent
                bar_depth = .DepthPercent
                bar_Legend = xc.Legends(0).Mode
                FillEffect = .BarFillEffect
            End With

        ElseIf TypeOf Series Is LineSeries Then
            With CType(Series, LineSeries)
                line_style = .LineStyle
                line_depth = .DepthPercent
                line_bordercolor = .LineBorder.Color
                line_width = .LineBorder.Width
                line_Legend = xc.Legends(0).Mode
                FillEffect = .LineFillEffect
                isline = True
            End With

        ElseIf TypeOf Series Is PieSeries Then
            With CType(Series, PieSeries)
                pie_DataLabelsAlignment = .LabelMode
                pie_DatalabelsFormat = .DataLabels.Format
                pie_DataLabelsMode = .DataLabels.Mode
                pie_DataLabelsDrawEvery = .DataLabels.DrawEvery
                pie_Legend = xc.Legends(0).Mode
                pie_LegendFormat = .Legend.Format
                pie_rotate = .BeginAngle
                ' Pie data labels stay in the pie_ fields and skip the shared DataLabels block
                ' below. Pie series can mix label modes per data point.
                EmptyDataLabels = False
            End With

        ElseIf TypeOf Series Is PointSeries Then
            With CType(Series, PointSeries)
                point_style = .PointStyle
                point_size = .Size
                FillEffect = .PointFillEffect
            End With

        ElseIf TypeOf Series Is AreaSeries Then
            With CType(Series, AreaSeries)
                ' Area series have no field of their own for depth, so it is stored in bar_depth.
                bar_depth = .DepthPercent
                FillEffect = .AreaFillEffect
            End With

        ElseIf TypeOf Series Is BubbleSeries Then
            With CType(Series, BubbleSeries)
                FillEffect = .BubbleFillEffect
            End With

        End If

        Legend_HorMargin = xc.Legends(0).HorizontalMargin
        Legend_VerMargin = xc.Legends(0).VerticalMargin

        ' This overwrites SeriesTitle with the name shown on the chart. Renames made in the chart
        ' are kept.
        SeriesTitle = CType(Series, SeriesBase).Name

        ' Markers are read only for line series. For other series types the line_markers_ fields
        ' keep their previous values.
        If isline Then ' we need to get the marker information only ..only for line series
            line_markers_visible = Series.Markers.Visible
            line_markers_height = Series.Markers.Height
            line_markers_width = Series.Markers.Width
            line_markers_style = Series.Markers.Style
            line_markers_FillEffect = Series.Markers.FillEffect
            line_markers_borderColor = Series.Markers.Border.Color
        End If
        If EmptyDataLabels Then
            ' we do not want to do it for pie series, as pie series can have mixture of mode per data point..
            DataLabelsMode = Series.DataLabels.Mode
            DatalabelsFormat = Series.DataLabels.Format
            DataLabelsDrawEvery = Series.DataLabels.DrawEvery
            DataLabelsAlignment = Series.DataLabels.VertAlign
        End If
    End Sub

    ''' <summary>
    ''' Any error, for example when Series is Nothing, is reported through err_msg_simple and not
    ''' rethrown.
    ''' </summary>
    Public Sub set_shadow(ByVal show_shadow As Boolean)
        Try
            If show_shadow Then

                Series.Shadow.Type = Xceed.Chart.GraphicsCore.ShadowType.GaussianBlur
                Series.Shadow.Offset = New PointF(3, 3)
                Series.Shadow.FadeArea = 5
                ' Alpha 55 out of 255 gives a faint black shadow, offset 3 by 3 points.
                Series.Shadow.Color = Color.FromArgb(55, 0, 0, 0)
            Else
                Series.Shadow.Type = Xceed.Chart.GraphicsCore.ShadowType.None
            End If
        Catch ex As Exception
            err_msg_simple("AQTChartSeries > set_shadow: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Returns False whenever Series or its shadow cannot be read.
    ''' </summary>
    Public Function has_shadow() As Boolean
        has_shadow = False
        Try
            If Series.Shadow.Type <> Xceed.Chart.GraphicsCore.ShadowType.None Then
                has_shadow = True
            End If
        Catch ex As Exception
            'could be raised if series is dynamicbar as dynamicbar series does not have shadow property .....
        End Try
    End Function
    ''' <summary>
    ''' Copies only the shadow flag and the bar, line and point style numbers. Column, title, fill
    ''' effects, colours, pie and legend settings are not copied. A Nothing source leaves everything
    ''' unchanged.
    ''' </summary>
    Public Sub CopyFrom(ByVal FromChartSeries As AQTChartSeries)
        If FromChartSeries Is Nothing Then
            Exit Sub
        End If
        HasShadow = FromChartSeries.HasShadow
        ' copies series specific styles from another series, usually to save it for the next time.....

        bar_Style = FromChartSeries.bar_Style
        bar_width = FromChartSeries.bar_width
        bar_depth = FromChartSeries.bar_depth

        line_style = FromChartSeries.line_style
        line_depth = FromChartSeries.line_depth
        line_width = FromChartSeries.line_width
        line_markers_visible = FromChartSeries.line_markers_visible
        line_markers_height = FromChartSeries.line_markers_height
        line_markers_width = FromChartSeries.line_markers_width
        line_markers_style = FromChartSeries.line_markers_style

        point_style = FromChartSeries.point_style
        point_size = FromChartSeries.point_size

    End Sub
    Friend Function DataColumnIsCurrency() As Boolean
        ' This is an exact, case-sensitive match on "CURRENCY".
        Return (ColType = "CURRENCY")
    End Function

    ''' <summary>
    ''' Returns Nothing when no axis matches or an error is raised, for example when Series is
    ''' Nothing.
    ''' </summary>
    Friend Function GetAxisForSeries(ByVal ch As Xceed.Chart.Core.Chart) As Xceed.Chart.Core.Axis
        Dim ls_ax As Xceed.Chart.Core.Axis
        ls_ax = Nothing
        'determines which axis a certain series is assigned to and returns the axis
        Try

            For Each a As Xceed.Chart.Core.Axis In ch.Axes
                ' Axis ids 2 through 6 are skipped. The result is the first axis with id 0, 1 or
                ' above 6 that the series is shown on.
                If a.AxisId < 2 Or a.AxisId > 6 Then
                    If Series.IsDisplayedOnAxis(a.AxisId) Then
                        ls_ax = a
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return ls_ax


    End Function
    Public ReadOnly Property ShowOnCustomAxis() As Boolean
        Get
            ShowOnCustomAxis = False
            ' Only ids above 6 count as custom axes, matching the range GetAxisForSeries accepts
            ' above 6.
            If AxisId > 6 Then ShowOnCustomAxis = True
        End Get
    End Property
End Class
Friend Class AQTComp
    ' mode=0 --> we compare files..
    ' mode=1 --> we compare databases..
    Public mode As Short = 0

    ' these two variables contain the object definitions for the databases being compared
    Public db1 As New AQTDatabase
    Public db2 As New AQTDatabase

    ' the schema to be used in database if any
    Public schema1 As String = ""
    Public schema2 As String = ""
    Public tabname1 As String = ""
    Public tabname2 As String = ""
    Public dbname2 As String = ""

    ' tells what the query results to be compared by: Column=0, Row=1...
    Public compareby As Short = 0

    ' this holds the grid holding result FIRST after doing comparison
    Public xg As Xceed.Grid.GridControl

End Class
Class AQTComparer : Implements System.Collections.IComparer

    Private ignore_case As Boolean

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements System.Collections.IComparer.Compare

        ' CType converts the object to a String. A Nothing entry stays Nothing and, by
        ' String.Compare, sorts before any string.
        Dim xs As String = CType(x, String)
        Dim ys As String = CType(y, String)

        ' With ignore_case set, strings that differ only in letter case compare as equal, and
        ' their order after sorting is not fixed.
        Compare = String.Compare(xs, ys, ignore_case)
    End Function

    Public Sub New(ByVal IgnoreCase As Boolean)

        ignore_case = IgnoreCase
    End Sub

End Class
Friend Class AQTCompList
    ' these two variables contain the object definitions for the databases being compared
    Public db1 As New AQTDatabase ' NOTE: IN CASE OF COMPARE FILES, WE STORE THE FIRST FILE NAME IN DB1.DBNAME, AND SIMILARLY FOR DB2
    Public db2 As New AQTDatabase

    ' the schema to be used in database if any
    Public schema1 As String = ""
    Public schema2 As String = ""

    ' the definition of the query 1 queries
    Public query1 As String = ""
    Public query2 As String = ""
    Public dbname2 As String = ""

    ' the menu definition number (if any) for the 2nd file/database
    Public menu2_query As Short = 0

    ' a condition to apply to limit the row found above
    Public filter_Renamed As String = ""

    ' Should we compare columns
    Public compcols As Boolean = False

    ' should we compare by column or row
    Public compbycol As Boolean = False

    ' the output file name
    Public file As String = ""

    ' should it be a file replace or added to the existing file
    Public filerep As Boolean = False

    ' value of the reportall flag. if true, then output all lines else only those lines that do not match
    Public reportall As Boolean = False

End Class
