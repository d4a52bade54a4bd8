' Stand-in for Xceed Chart for WinForms (namespace Xceed.Chart.Core), which can't be had here: the chart model keeps what is set and gives it back.

Namespace Xceed.Chart.Core

#Region "Enums"
    Public Enum AxisPredefinedPosition
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
        Depth = 4
        LeftBottom = 5
        RightTop = 6
        TopRight = 7
    End Enum

    Public Enum AxisScaleMode
        Dimension = 0
        Numeric = 1
        DateTime = 2
        Logarithmic = 3
        Category = 4
        Linear = 5
    End Enum

    Public Enum BarStyle
        Bar = 0
    End Enum

    Public Enum ChartWallType
        BackWall = 0
        BottomWall = 1
        FrontWall = 2
        LeftWall = 3
        RightWall = 4
        Left = 3
    End Enum

    Public Enum DataLabelsMode
        None = 0
        Every = 1
        SeriesName = 2
    End Enum

    Public Enum DataSeriesMask
        None = 0
    End Enum

    Public Enum DataSeriesType
        [Double] = 0
    End Enum

    Public Enum LegendExpandMode
        RowsOnly = 0
        FixedRowCount = 1
    End Enum

    Public Enum LegendMode
        Disabled = 0
        Automatic = 1
        Manual = 2
    End Enum

    Public Enum LineSeriesStyle
        Line = 0
        Line2D = 1
        Line3D = 2
        Ribbon = 3
        [Step] = 4
    End Enum

    Public Enum MajorTickModeDateTime
        DataPoints = 0
        DateTime = 1
        CustomDateStep = 2
    End Enum

    Public Enum MajorTickModeLogarithmic
        DataPoints = 0
        CustomStep = 1
    End Enum

    Public Enum MajorTickModeNumeric
        DataPoints = 0
        CustomStep = 1
    End Enum

    Public Enum PieLabelMode
        Center = 0
        Inside = 1
        Mixed = 2
        Outside = 3
        Rim = 4
        Spider = 5
    End Enum

    Public Enum PieStyle
        Pie = 0
    End Enum

    Public Enum PointStyle
        Sphere = 0
    End Enum

    Public Enum PredefinedChartStyle
        Vertical = 0
        HorizontalLeft = 1
        Cylinder_Bar_Horizontal = 2
        Cylinder_Bar_Horizontal_Stacked = 3
    End Enum

    Public Enum MultiBarMode
        Series = 0
        Clustered = 1
        Stacked = 2
        StackedPercent = 3
    End Enum

    Public Enum MultiAreaMode
        Series = 0
        Stacked = 1
        StackedPercent = 2
    End Enum

    Public Enum SeriesTooltipMode
        CategoryAndValue = 1
    End Enum

    Public Enum SeriesLegendMode
        DataPoints = 1
    End Enum

    Public Enum AppearanceFillMode
        DataPoints = 1
    End Enum

    Public Enum AxisOrientation
        Y = 1
    End Enum

    Public Enum ChartElement
        Data = 1
        Axis = 2
    End Enum

    Public Enum PredefinedLegendStyle
        Right = 4
    End Enum

    Public Enum PredefinedTextLayout
        HorizontalText = 0
        VerticalText = 1
        TiltedLeft = 2
        TiltedRight = 3
        TiltedSide = 4
        TiltedStandard = 5
        VTStagger2 = 6
        VTStagger3 = 7
    End Enum

    Public Enum SeriesType
        Bar = 0
        Line = 1
        Area = 2
        Pie = 3
        Point = 4
        Bubble = 5
    End Enum

    ' Standard axis ids are the indexes of the standard axes in Chart.Axes (0..6); custom axes follow.
    Public Enum StandardAxis
        PrimaryY = 0
        SecondaryY = 1
        PrimaryX = 2
        Depth = 4
    End Enum
#End Region

#Region "Charts"
    Public Class ChartCollection
        Implements IEnumerable(Of Chart)

        Private ReadOnly _items As New List(Of Chart)

        Public Sub New()
            _items.Add(New Chart())
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Chart
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Friend Sub Reset(charts As IEnumerable(Of Chart))
            _items.Clear()
            _items.AddRange(charts)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Chart) Implements IEnumerable(Of Chart).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Chart
        Private ReadOnly _axes As New Chart_Axes()
        Private ReadOnly _series As New Chart_Series()
        Private ReadOnly _lightModel As New Chart_LightModel()
        Private ReadOnly _walls As New Dictionary(Of ChartWallType, ChartWall)

        Public ReadOnly Property Axes As Chart_Axes
            Get
                Return _axes
            End Get
        End Property

        Public Function Axis(id As Object) As Axis
            Return _axes(id)
        End Function

        Public Property Height As Double = 50
        Public Property Width As Double = 50
        Public Property PredefinedChartStyle As PredefinedChartStyle = PredefinedChartStyle.Vertical
        Public Property Visible As Boolean = True

        Public ReadOnly Property LightModel As Chart_LightModel
            Get
                Return _lightModel
            End Get
        End Property

        Public ReadOnly Property Series As Chart_Series
            Get
                Return _series
            End Get
        End Property

        Public Function Wall(type As ChartWallType) As ChartWall
            Dim w As ChartWall = Nothing
            If Not _walls.TryGetValue(type, w) Then
                w = New ChartWall()
                _walls(type) = w
            End If
            Return w
        End Function
    End Class

    Public Class Chart_Axes
        Implements IEnumerable(Of Axis)

        Private ReadOnly _items As New List(Of Axis)

        Public Sub New()
            For i As Integer = 0 To 6
                Dim a As New Axis(i)
                Select Case i
                    Case StandardAxis.PrimaryY : a.PredefinedPosition = AxisPredefinedPosition.Left
                    Case StandardAxis.SecondaryY : a.PredefinedPosition = AxisPredefinedPosition.Right : a.Visible = False
                    Case StandardAxis.PrimaryX : a.PredefinedPosition = AxisPredefinedPosition.Bottom
                    Case StandardAxis.Depth : a.PredefinedPosition = AxisPredefinedPosition.Depth : a.ScaleMode = AxisScaleMode.Dimension
                    Case Else : a.PredefinedPosition = AxisPredefinedPosition.Top : a.Visible = False
                End Select
                _items.Add(a)
            Next
        End Sub

        Default Public ReadOnly Property Item(id As Object) As Axis
            Get
                Return _items(CInt(id))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>Adds a custom axis; its id is its index in the collection.</summary>
        Public Function AddCustomAxis(orientation As AxisOrientation, position As AxisPredefinedPosition) As Axis
            Dim a As New Axis(_items.Count)
            a.PredefinedPosition = position
            _items.Add(a)
            Return a
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Axis) Implements IEnumerable(Of Axis).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Chart_LightModel
        Friend Scheme As Xceed.Chart.GraphicsCore.LightScheme

        Public Sub SetPredefinedScheme(scheme As Xceed.Chart.GraphicsCore.LightScheme)
            Me.Scheme = scheme
        End Sub
    End Class

    Public Class Chart_Series
        Implements IEnumerable(Of Series)

        Private ReadOnly _items As New List(Of Series)

        Default Public ReadOnly Property Item(index As Integer) As Series
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>Adds a series of the given type and returns it.</summary>
        Public Function Add(type As SeriesType) As Series
            Dim s As Series
            Select Case type
                Case SeriesType.Bar : s = New BarSeries()
                Case SeriesType.Line : s = New LineSeries()
                Case SeriesType.Area : s = New AreaSeries()
                Case SeriesType.Pie : s = New PieSeries()
                Case SeriesType.Point : s = New PointSeries()
                Case SeriesType.Bubble : s = New BubbleSeries()
                Case Else : Throw New ArgumentException("Unknown series type " & CInt(type).ToString())
            End Select
            s.SetDefaultColor(Palette(_items.Count Mod Palette.Length))
            _items.Add(s)
            Return s
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub

        Friend Shared ReadOnly Palette As System.Drawing.Color() = {
            System.Drawing.Color.SteelBlue, System.Drawing.Color.IndianRed, System.Drawing.Color.SeaGreen,
            System.Drawing.Color.Goldenrod, System.Drawing.Color.MediumPurple, System.Drawing.Color.DarkOrange,
            System.Drawing.Color.CadetBlue, System.Drawing.Color.Olive}

        Public Function GetEnumerator() As IEnumerator(Of Series) Implements IEnumerable(Of Series).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class ChartWall
        Public ReadOnly Property Border As New ChartWall_Border()
        Public ReadOnly Property FillEffect As New ChartWall_FillEffect()
        Public Property Visible As Boolean = True
    End Class

    Public Class ChartWall_Border
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property Width As Integer = 1

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Wall border")
        End Sub
    End Class

    Public Class ChartWall_FillEffect
        Public Property Color As System.Drawing.Color = System.Drawing.Color.White

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Wall fill")
        End Sub
    End Class

    Public Class Settings
        Public Property RenderDevice As Xceed.Chart.GraphicsCore.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.GDIPlus
    End Class

    Public Class HitTestResult
        Friend Sub New(chart As Chart, element As Integer, series As Series, index As Integer)
            _chart = chart : _element = element : _series = series : _index = index
        End Sub

        Private ReadOnly _chart As Chart
        Private ReadOnly _element As ChartElement
        Private ReadOnly _series As Series
        Private ReadOnly _index As Integer

        Public ReadOnly Property Chart As Chart
            Get
                Return _chart
            End Get
        End Property

        ''' <summary>0 = nothing, 1 = a data point, 2 = an axis.</summary>
        Public ReadOnly Property ChartElement As ChartElement
            Get
                Return _element
            End Get
        End Property

        Public ReadOnly Property DataPointIndex As Integer
            Get
                Return _index
            End Get
        End Property

        Public ReadOnly Property Series As Series
            Get
                Return _series
            End Get
        End Property
    End Class

    Public Class InteractivityOperationsCollection
        Private ReadOnly _items As New List(Of Object)

        Public Sub Add(operation As Object)
            _items.Add(operation)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
    End Class

    Public Class DataZoomTool
    End Class

    Public Class DataPanTool
    End Class
#End Region

#Region "Legends"
    Public Class LegendCollection
        Private ReadOnly _items As New List(Of Legend)

        Public Sub New()
            _items.Add(New Legend())
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Legend
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
    End Class

    Public Class Legend
        Public ReadOnly Property Backplane As New Legend_Backplane()
        Public ReadOnly Property Data As New Legend_Data()
        Public ReadOnly Property Footer As New Legend_Footer()
        Public ReadOnly Property Header As New Legend_Header()
        Public Property HorizontalMargin As Integer = 2
        Public Property VerticalMargin As Integer = 2
        Public Property HorzAlign As Xceed.Chart.GraphicsCore.HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Right
        Public Property VertAlign As Xceed.Chart.GraphicsCore.VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center
        Public Property Mode As LegendMode = LegendMode.Automatic
        Friend PredefinedStyle As Integer = PredefinedLegendStyle.Right

        ''' <summary>Keeps the style number and aligns the legend to match it: 0 left, 1 left bottom, 2 top, 3 right top, 4 right, 5 centre.</summary>
        Public Sub SetPredefinedLegendStyle(style As Integer)
            PredefinedStyle = style
            Select Case style
                Case 0 : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Left : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center
                Case 1 : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Left : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Bottom
                Case 2 : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Center : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Top
                Case 3 : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Right : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Top
                Case 5 : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Center : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center
                Case Else : HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Right : VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center
            End Select
        End Sub
    End Class

    Public Class Legend_Backplane
        Public ReadOnly Property FillEffect As New Legend_Backplane_FillEffect()
    End Class

    Public Class Legend_Backplane_FillEffect
        Friend TransparencyPercent As Integer

        Public Sub SetTransparencyPercent(percent As Integer)
            TransparencyPercent = percent
        End Sub
    End Class

    Public Class Legend_Data
        Public Property ExpandMode As Object = LegendExpandMode.RowsOnly
        Public Property RowCount As Decimal = 1
    End Class

    Public Class Legend_Footer
        Public Property Text As String = ""
    End Class

    Public Class Legend_Header
        Public Property Text As String = ""
    End Class
#End Region

#Region "Axes"
    Public Class Axis
        Private ReadOnly _id As Integer
        Private ReadOnly _showAtWall As New Dictionary(Of ChartWallType, Boolean)

        Friend Sub New(id As Integer)
            _id = id
        End Sub

        Public ReadOnly Property AxisId As Integer
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property DateTimeScale As New Axis_DateTimeScale()
        Public ReadOnly Property DimensionScale As New Axis_DimensionScale()
        Public ReadOnly Property LogarithmicScale As New Axis_LogarithmicScale()
        Public ReadOnly Property NumericScale As New Axis_NumericScale()
        Public ReadOnly Property Labels As New Axis_Labels()
        Public ReadOnly Property Text As New Axis_Text()
        Public ReadOnly Property TitleText As New Axis_TitleText()
        Public ReadOnly Property ValueFormatting As New Axis_ValueFormatting()
        Public Property PositionOffset As Double
        Public Property PredefinedPosition As AxisPredefinedPosition
        Public Property ScaleMode As AxisScaleMode = AxisScaleMode.Numeric
        Public Property Title As String = ""
        Public Property Visible As Boolean = True

        Public Function GetMajorShowAtWall(wall As ChartWallType) As Boolean
            Dim v As Boolean = False
            _showAtWall.TryGetValue(wall, v)
            Return v
        End Function

        Public Sub SetMajorShowAtWall(wall As ChartWallType, show As Boolean)
            _showAtWall(wall) = show
        End Sub

        Friend ReadOnly Property ShowAtWalls As Dictionary(Of ChartWallType, Boolean)
            Get
                Return _showAtWall
            End Get
        End Property

        Friend TextLayout As Integer

        ''' <summary>Keeps the layout and sets the text angle and staggering that go with it.</summary>
        Public Sub SetPredefinedTextLayout(layout As Object)
            TextLayout = CInt(layout)
            Select Case CType(TextLayout, PredefinedTextLayout)
                Case PredefinedTextLayout.VerticalText : Text.Angle = 90 : StaggerTextsValue = False : StaggerLevelsValue = 1
                Case PredefinedTextLayout.TiltedRight, PredefinedTextLayout.TiltedStandard : Text.Angle = 45 : StaggerTextsValue = False : StaggerLevelsValue = 1
                Case PredefinedTextLayout.TiltedLeft, PredefinedTextLayout.TiltedSide : Text.Angle = 315 : StaggerTextsValue = False : StaggerLevelsValue = 1
                Case PredefinedTextLayout.VTStagger2 : Text.Angle = 0 : StaggerTextsValue = True : StaggerLevelsValue = 2
                Case PredefinedTextLayout.VTStagger3 : Text.Angle = 0 : StaggerTextsValue = True : StaggerLevelsValue = 3
                Case Else : Text.Angle = 0 : StaggerTextsValue = False : StaggerLevelsValue = 1
            End Select
        End Sub

        Friend StaggerLevelsValue As Integer = 1
        Friend StaggerTextsValue As Boolean

        Public ReadOnly Property StaggerLevels As Integer
            Get
                Return StaggerLevelsValue
            End Get
        End Property

        Public ReadOnly Property StaggerTexts As Boolean
            Get
                Return StaggerTextsValue
            End Get
        End Property
    End Class

    Public Class AxisScale
    End Class

    Public Class Axis_DateTimeScale
        Public Property AutoLabels As Boolean = True
        Public Property AutoMax As Boolean = True
        Public Property AutoMin As Boolean = True
        Public Property MajorTickMode As MajorTickModeDateTime = MajorTickModeDateTime.DataPoints
        Public Property Max As Double
        Public Property Min As Double
        Public Property MaxTickCount As Decimal = 10
        Public Property MonthsStep As Decimal = 1
    End Class

    Public Class Axis_DimensionScale
        Public Property AutoLabels As Boolean = True
        Public Property NumberOfDataPointsBetweenLabels As Decimal = 1
    End Class

    Public Class Axis_Labels
        Implements IEnumerable(Of String)

        Private ReadOnly _items As New List(Of String)

        Public Sub Add(text As String)
            _items.Add(text)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As String
            Get
                Return _items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Axis_LogarithmicScale
        Public Property AutoLabels As Boolean = True
        Public Property AutoMax As Boolean = True
        Public Property AutoMin As Boolean = True
        Public Property CustomStep As Double = 10
        Public Property MajorTickMode As MajorTickModeLogarithmic = MajorTickModeLogarithmic.DataPoints
        Public Property Max As Double = 100
        Public Property Min As Double = 1
        Public Property MaxTickCount As Integer = 10
    End Class

    Public Class Axis_NumericScale
        Public Property AutoLabels As Boolean = True
        Public Property AutoMax As Boolean = True
        Public Property AutoMin As Boolean = True
        Public Property CustomStep As Double = 1
        Public Property MajorTickMode As MajorTickModeNumeric = MajorTickModeNumeric.DataPoints
        Public Property Max As Double
        Public Property Min As Double
        Public Property MaxTickCount As Integer = 10
    End Class

    Public Class Axis_Text
        Friend Angle As Double
        Public Property Font As System.Drawing.Font = System.Windows.Forms.Control.DefaultFont

        Public ReadOnly Property Orientation As Double
            Get
                Return Angle
            End Get
        End Property

        Public ReadOnly Property ShowEditor As Boolean
            Get
                Return Xceed.Chart.EditorDialog.Edit(Me, "Axis text")
            End Get
        End Property
    End Class

    Public Class Axis_TitleText
        Public Property Offset As System.Drawing.Point
        Public Property Font As System.Drawing.Font = System.Windows.Forms.Control.DefaultFont

        Public ReadOnly Property ShowEditor As Boolean
            Get
                Return Xceed.Chart.EditorDialog.Edit(Me, "Axis title")
            End Get
        End Property
    End Class

    Public Class Axis_ValueFormatting
        Public Property CustomFormat As String = ""
        Public Property Format As Xceed.Chart.Utilities.ValueFormat = Xceed.Chart.Utilities.ValueFormat.Default

        ''' <summary>Formats a value the way this axis shows it.</summary>
        Friend Function FormatValue(v As Double) As String
            Select Case Format
                Case Xceed.Chart.Utilities.ValueFormat.Custom, Xceed.Chart.Utilities.ValueFormat.CustomString
                    If CustomFormat <> "" Then Return v.ToString(CustomFormat)
                Case Xceed.Chart.Utilities.ValueFormat.Currency : Return v.ToString("C")
                Case Xceed.Chart.Utilities.ValueFormat.Percentage : Return v.ToString("P")
                Case Xceed.Chart.Utilities.ValueFormat.Scientific : Return v.ToString("E")
                Case Xceed.Chart.Utilities.ValueFormat.Number, Xceed.Chart.Utilities.ValueFormat.Numeric : Return v.ToString("N")
                Case Xceed.Chart.Utilities.ValueFormat.DateTime, Xceed.Chart.Utilities.ValueFormat.Timestamp : Return DateTime.FromOADate(v).ToString()
                Case Xceed.Chart.Utilities.ValueFormat.Time, Xceed.Chart.Utilities.ValueFormat.LongTime, Xceed.Chart.Utilities.ValueFormat.TimeOfDay : Return DateTime.FromOADate(v).ToLongTimeString()
                Case Xceed.Chart.Utilities.ValueFormat.Duration : Return TimeSpan.FromDays(v).ToString()
            End Select
            Return v.ToString()
        End Function
    End Class
#End Region

#Region "Data"
    ''' <summary>A list of data values (numbers, labels, or Nothing/DBNull for empty points).</summary>
    Public Class DataSeries
        Implements IEnumerable(Of Object)

        Private ReadOnly _items As New List(Of Object)
        Friend ReadOnly Name As String = ""

        Public Sub New()
        End Sub

        Public Sub New(type As DataSeriesType, name As String, mask As DataSeriesMask)
            Me.Name = name
        End Sub

        Default Public Property Item(index As Integer) As Object
            Get
                Return _items(index)
            End Get
            Set(value As Object)
                _items(index) = value
            End Set
        End Property

        Public Sub Add(value As Object)
            _items.Add(value)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class BubbleSeries_Sizes
        Inherits DataSeries
    End Class

    Public Class PointSeries_ZValues
        Inherits DataSeries
    End Class
#End Region

#Region "Series"
    Public Class SeriesBase
        Public Property Name As String = ""
    End Class

    ''' <summary>
    ''' A series: its values, labels and the look the code sets. The series kinds (bar, line, area, pie, point, bubble)
    ''' are told apart by their class, as the code does with TypeOf; the settings all sit here.
    ''' </summary>
    Public Class Series
        Inherits SeriesBase

        Private ReadOnly _axes As New HashSet(Of Integer) From {CInt(StandardAxis.PrimaryY)}

        Friend Sub SetDefaultColor(c As System.Drawing.Color)
            BarFillEffect = New Xceed.Chart.Standard.FillEffect(c)
            LineFillEffect = New Xceed.Chart.Standard.FillEffect(c)
            AreaFillEffect = New Xceed.Chart.Standard.FillEffect(c)
            PointFillEffect = New Xceed.Chart.Standard.FillEffect(c)
            BubbleFillEffect = New Xceed.Chart.Standard.FillEffect(c)
            Markers.FillEffect = New Xceed.Chart.Standard.FillEffect(c)
        End Sub

        ' common
        Public ReadOnly Property DataLabels As New Series_DataLabels()
        Public ReadOnly Property Interactivity As New Series_Interactivity()
        Public ReadOnly Property Labels As New DataSeries()
        Public ReadOnly Property Legend As New Series_Legend()
        Public ReadOnly Property Markers As New Series_Markers()
        Public ReadOnly Property Shadow As New Series_Shadow()
        Public ReadOnly Property Values As New DataSeries()

        Public Sub DisplayOnAxis(axisId As Object, display As Boolean)
            If display Then _axes.Add(CInt(axisId)) Else _axes.Remove(CInt(axisId))
        End Sub

        Public Function IsDisplayedOnAxis(axisId As Object) As Boolean
            Return _axes.Contains(CInt(axisId))
        End Function

        Friend ReadOnly Property DisplayedAxes As HashSet(Of Integer)
            Get
                Return _axes
            End Get
        End Property

        ' point
        Public ReadOnly Property PointBorder As New PointSeries_PointBorder()
        Public Property PointFillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property PointStyle As Object = Xceed.Chart.Core.PointStyle.Sphere
        Public Property Size As Single = 2.5!
        Public Property UseZValues As Boolean
        Public ReadOnly Property XValues As New DataSeries()
        Public ReadOnly Property ZValues As New PointSeries_ZValues()

        ' pie
        Public ReadOnly Property Appearance As New PieSeries_Appearance()
        Public Property BeginAngle As Integer
        Public Property Detachments As New DataSeries()
        Public Property LabelMode As PieLabelMode = PieLabelMode.Rim
        Public ReadOnly Property PieFillEffect As New PieSeries_PieFillEffect()
        Public Property PieStyle As PieStyle = PieStyle.Pie

        ' line
        Public Property DepthPercent As Single = 50
        Public ReadOnly Property LineBorder As New LineSeries_LineBorder()
        Public Property LineFillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property LineStyle As LineSeriesStyle = LineSeriesStyle.Line
        Public Property LineWidth As Object = 1
        Public Property UseXValues As Boolean

        ' bubble
        Public ReadOnly Property BubbleBorder As New BubbleSeries_BubbleBorder()
        Public Property BubbleFillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property BubbleStyle As Object = Xceed.Chart.Core.PointStyle.Sphere
        Public Property MaxSize As Double = 20
        Public Property MinSize As Double = 5
        Public ReadOnly Property Sizes As New BubbleSeries_Sizes()

        ' bar
        Public ReadOnly Property BarBorder As New BarSeries_BarBorder()
        Public Property BarFillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property BarStyle As BarStyle = BarStyle.Bar
        Public Property MultiBarMode As MultiBarMode = MultiBarMode.Series
        Public Property WidthPercent As Integer = 70

        ' area
        Public ReadOnly Property AreaBorder As New AreaSeries_AreaBorder()
        Public Property AreaFillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property DropLines As Boolean
        Public Property MultiAreaMode As MultiAreaMode = MultiAreaMode.Series

        ''' <summary>The colour the series is drawn with.</summary>
        Friend Overridable ReadOnly Property DrawColor As System.Drawing.Color
            Get
                Return BarFillEffect.Color
            End Get
        End Property
    End Class

    Public Class PointSeries
        Inherits Series

        Friend Overrides ReadOnly Property DrawColor As System.Drawing.Color
            Get
                Return PointFillEffect.Color
            End Get
        End Property
    End Class

    Public Class PieSeries
        Inherits Series
    End Class

    Public Class LineSeries
        Inherits Series

        Friend Overrides ReadOnly Property DrawColor As System.Drawing.Color
            Get
                Return LineFillEffect.Color
            End Get
        End Property
    End Class

    Public Class BubbleSeries
        Inherits Series

        Friend Overrides ReadOnly Property DrawColor As System.Drawing.Color
            Get
                Return BubbleFillEffect.Color
            End Get
        End Property
    End Class

    Public Class BarSeries
        Inherits Series
    End Class

    Public Class AreaSeries
        Inherits Series

        Friend Overrides ReadOnly Property DrawColor As System.Drawing.Color
            Get
                Return AreaFillEffect.Color
            End Get
        End Property
    End Class

    Public Class Series_DataLabels
        Public Property DrawEvery As Decimal = 1
        Public Property Format As String = "<value>"
        Public Property Mode As DataLabelsMode = DataLabelsMode.None
        Public Property VertAlign As Object = Xceed.Chart.GraphicsCore.VertAlign.Top
    End Class

    Public Class Series_Interactivity
        Public Property TooltipFormat As String = ""
        Public Property TooltipMode As SeriesTooltipMode
    End Class

    Public Class Series_Legend
        Public Property Format As String = "<label>"
        Public Property Mode As SeriesLegendMode
    End Class

    Public Class Series_Markers
        Public ReadOnly Property Border As New Series_Markers_Border()
        Public Property Depth As Object = 2.5!
        Public Property FillEffect As New Xceed.Chart.Standard.FillEffect()
        Public Property Height As Single = 2.5!
        Public Property Style As PointStyle = PointStyle.Sphere
        Public Property Visible As Boolean
        Public Property Width As Single = 2.5!
    End Class

    Public Class Series_Markers_Border
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public Function ShowEditor() As Boolean
            Return Xceed.Chart.EditorDialog.Edit(Me, "Marker border")
        End Function
    End Class

    Public Class Series_Shadow
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Gray
        Public Property FadeArea As Integer
        Public Property Offset As System.Drawing.PointF
        Public Property Type As Xceed.Chart.GraphicsCore.ShadowType = Xceed.Chart.GraphicsCore.ShadowType.None
    End Class

    Public Class PointSeries_PointBorder
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public ReadOnly Property ShowEditor As Boolean
            Get
                Return Xceed.Chart.EditorDialog.Edit(Me, "Point border")
            End Get
        End Property
    End Class

    Public Class PieSeries_Appearance
        Public ReadOnly Property FillEffects As New PieSeries_Appearance_FillEffects()
        Public ReadOnly Property LineProperties As New PieSeries_Appearance_LineProperties()
        Public Property FillMode As AppearanceFillMode
    End Class

    Public Class PieSeries_Appearance_FillEffects
        Friend ReadOnly Items As New List(Of Xceed.Chart.Standard.FillEffect)

        Public Sub Add(fill As Xceed.Chart.Standard.FillEffect)
            Items.Add(fill)
        End Sub
    End Class

    Public Class PieSeries_Appearance_LineProperties
        Friend ReadOnly Items As New List(Of Xceed.Chart.Standard.LineProperties)

        Public Sub Add(line As Xceed.Chart.Standard.LineProperties)
            Items.Add(line)
        End Sub
    End Class

    Public Class PieSeries_PieFillEffect
        Public Property Color As System.Drawing.Color = System.Drawing.Color.SteelBlue

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Pie fill")
        End Sub
    End Class

    Public Class LineSeries_LineBorder
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property Width As Double = 1

        Public Function ShowEditor() As Boolean
            Return Xceed.Chart.EditorDialog.Edit(Me, "Line border")
        End Function
    End Class

    Public Class BubbleSeries_BubbleBorder
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public ReadOnly Property ShowEditor As Boolean
            Get
                Return Xceed.Chart.EditorDialog.Edit(Me, "Bubble border")
            End Get
        End Property
    End Class

    Public Class BarSeries_BarBorder
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Bar border")
        End Sub
    End Class

    Public Class AreaSeries_AreaBorder
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public ReadOnly Property ShowEditor As Boolean
            Get
                Return Xceed.Chart.EditorDialog.Edit(Me, "Area border")
            End Get
        End Property
    End Class
#End Region

End Namespace
