' Stand-in for Xceed Chart for WinForms (namespace Xceed.Chart), which can't be had here: a plain chart control that keeps its model and draws it simply.

Namespace Xceed.Chart

    ''' <summary>The chart control: holds the chart model and draws it plainly (series as bars, lines or points).</summary>
    Public Class ChartControl
        Inherits System.Windows.Forms.Control

        Private _background As New Xceed.Chart.Standard.Background()
        Private _charts As New Xceed.Chart.Core.ChartCollection()
        Private _operations As New Xceed.Chart.Core.InteractivityOperationsCollection()
        Private _labels As New Xceed.Chart.Standard.ChartLabelCollection()
        Private _legends As New Xceed.Chart.Core.LegendCollection()
        Private _settings As New Xceed.Chart.Core.Settings()
        Private _watermarks As New Xceed.Chart.Standard.WatermarkCollection()
        Private _imageExport As Xceed.Chart.Standard.ImageExport
        Private _printManager As ChartControl_PrintManager
        Private _state As ChartControl_State

        Public Sub New()
            Me.SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw Or System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer Or System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or System.Windows.Forms.ControlStyles.UserPaint, True)
            _imageExport = New Xceed.Chart.Standard.ImageExport(Me)
            _printManager = New ChartControl_PrintManager(Me)
            _state = New ChartControl_State(Me)
        End Sub

        ' The designer hands in the collections from the form's resources; a missing resource
        ' (Nothing) leaves the control's own model in place.
        Public Property Background As Xceed.Chart.Standard.Background
            Get
                Return _background
            End Get
            Set(value As Xceed.Chart.Standard.Background)
                If value IsNot Nothing Then _background = value : Invalidate()
            End Set
        End Property

        Public Property Charts As Xceed.Chart.Core.ChartCollection
            Get
                Return _charts
            End Get
            Set(value As Xceed.Chart.Core.ChartCollection)
                If value IsNot Nothing Then _charts = value : Invalidate()
            End Set
        End Property

        Public Property InteractivityOperations As Xceed.Chart.Core.InteractivityOperationsCollection
            Get
                Return _operations
            End Get
            Set(value As Xceed.Chart.Core.InteractivityOperationsCollection)
                If value IsNot Nothing Then _operations = value
            End Set
        End Property

        Public Property Labels As Xceed.Chart.Standard.ChartLabelCollection
            Get
                Return _labels
            End Get
            Set(value As Xceed.Chart.Standard.ChartLabelCollection)
                If value IsNot Nothing Then _labels = value : Invalidate()
            End Set
        End Property

        Public Property Legends As Xceed.Chart.Core.LegendCollection
            Get
                Return _legends
            End Get
            Set(value As Xceed.Chart.Core.LegendCollection)
                If value IsNot Nothing Then _legends = value : Invalidate()
            End Set
        End Property

        Public Property Settings As Xceed.Chart.Core.Settings
            Get
                Return _settings
            End Get
            Set(value As Xceed.Chart.Core.Settings)
                If value IsNot Nothing Then _settings = value
            End Set
        End Property

        Public Property Watermarks As Xceed.Chart.Standard.WatermarkCollection
            Get
                Return _watermarks
            End Get
            Set(value As Xceed.Chart.Standard.WatermarkCollection)
                If value IsNot Nothing Then _watermarks = value
            End Set
        End Property

        Public ReadOnly Property ImageExport As Xceed.Chart.Standard.ImageExport
            Get
                Return _imageExport
            End Get
        End Property

        Public ReadOnly Property PrintManager As ChartControl_PrintManager
            Get
                Return _printManager
            End Get
        End Property

        Public ReadOnly Property State As ChartControl_State
            Get
                Return _state
            End Get
        End Property

        ''' <summary>Finds what lies under the point, from the layout the last drawing used.</summary>
        Public Function HitTest(x As Integer, y As Integer) As Xceed.Chart.Core.HitTestResult
            Return Renderer.HitTest(Me, New System.Drawing.Rectangle(0, 0, Math.Max(1, Width), Math.Max(1, Height)), x, y)
        End Function

        ''' <summary>Shows the chart model in a property editor.</summary>
        Public Sub ShowEditor()
            If _charts.Count > 0 Then EditorDialog.Edit(_charts(0), "Chart")
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            Renderer.Draw(Me, e.Graphics, Me.ClientRectangle)
        End Sub
    End Class

    ''' <summary>Prints the chart as drawn by the control.</summary>
    Public Class ChartControl_PrintManager
        Private ReadOnly _owner As ChartControl

        Friend Sub New(owner As ChartControl)
            _owner = owner
        End Sub

        Public Sub ShowDialog()
            Using doc As New System.Drawing.Printing.PrintDocument()
                AddHandler doc.PrintPage, Sub(s As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                                              Renderer.Draw(_owner, e.Graphics, e.MarginBounds)
                                              e.HasMorePages = False
                                          End Sub
                Using dlg As New System.Windows.Forms.PrintDialog()
                    dlg.Document = doc
                    dlg.UseEXDialog = True
                    If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then doc.Print()
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>Saves and loads the chart model (.xcf files hold the model as XML).</summary>
    Public Class ChartControl_State
        Private ReadOnly _owner As ChartControl

        Friend Sub New(owner As ChartControl)
            _owner = owner
        End Sub

        Public Sub LoadFromFile(fileName As String)
            Dim doc As New System.Xml.XmlDocument()
            doc.Load(fileName)
            StateXml.Read(_owner, doc)
            _owner.Invalidate()
        End Sub

        Public ReadOnly Property SaveStateToXml As String
            Get
                Return StateXml.Write(_owner).OuterXml
            End Get
        End Property

        Public Sub SaveToFile(fileName As String)
            StateXml.Write(_owner).Save(fileName)
        End Sub
    End Class

    Public Enum ChartToolbarButtons
        None = 0
    End Enum

    ''' <summary>The chart toolbar: keeps its button list and step sizes and the chart it serves.</summary>
    Public Class ChartToolbarControl
        Inherits System.Windows.Forms.Control

        Private ReadOnly _buttons As New ChartToolbarControl_ButtonsConfig()

        Public ReadOnly Property ButtonsConfig As ChartToolbarControl_ButtonsConfig
            Get
                Return _buttons
            End Get
        End Property

        Public Property ChartControl As ChartControl
        Public Property ChartSizeStep As Single
        Public Property ElevationStep As Single
        Public Property OffsetStep As Single
        Public Property RotationStep As Single
        Public Property ZoomStep As Single
    End Class

    Public Class ChartToolbarControl_ButtonsConfig
        Private ReadOnly _items As New List(Of ChartToolbarButtons)

        Public Sub Add(button As ChartToolbarButtons)
            _items.Add(button)
        End Sub
    End Class

    Public Class Licenser
        Public Shared Property LicenseKey As String
    End Class

End Namespace
