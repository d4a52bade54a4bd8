' Stand-in for Syncfusion's Diagram control (Syncfusion.Windows.Forms.Diagram), which can't be had here.
' A plain diagram: the Model keeps the nodes, links and labels the code adds and gives them back; the control draws them simply.

Namespace Syncfusion.Windows.Forms.Diagram

    Public Enum AlignmentType
        None = 0
    End Enum

    Public Enum ConnectorTool
        OrgLineConnectorTool = 5
    End Enum

    <Flags()>
    Public Enum Constraints
        None = 0
        Move = 1
        Resize = 2
    End Enum

    Public Enum DecoratorShape
        None = 0
        DiamondSolid = 1
    End Enum

    Public Enum FillStyleType
        Solid = 0
    End Enum

    Public Enum LabelOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum MeasureUnits
        Pixel = 0
    End Enum

    Public Enum PathGradientBrushStyle
        [Default] = 1
    End Enum

    Public Enum Position
        Center = 0
        TopCenter = 1
        BottomCenter = 2
    End Enum

    Public Enum ZoomType
        Center = 0
        Custom = 1
        Fit = 2
    End Enum

    ''' <summary>The designer's data binding settings (kept).</summary>
    Public Class Binding
        Public Property DefaultConnector As Object
        Public Property DefaultNode As Object
        Public Property Diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
        Public Property Id As Object
        Public Property Label As System.Collections.Generic.List(Of String)
        Public Property ParentId As Object
    End Class

    ''' <summary>A port of a node: where a link end is attached.</summary>
    Public Class ConnectionPoint
        Friend Owner As Node
        Friend IsCentral As Boolean

        Public Property Position As Position = Position.Center
        Public Property Tag As Object
        Public Property Visible As Boolean = True

        ''' <summary>Attaches a link end (the tail or head end point of a LineConnector) to this port.</summary>
        Public Sub TryConnect(ByVal endPoint As Object)
            If TypeOf endPoint Is LineConnector_TailEndPoint Then
                DirectCast(endPoint, LineConnector_TailEndPoint).Port = Me
            ElseIf TypeOf endPoint Is LineConnector_HeadEndPoint Then
                DirectCast(endPoint, LineConnector_HeadEndPoint).Port = Me
            End If
        End Sub

        ''' <summary>Where the port is, from its node's bounds.</summary>
        Friend Function Location() As System.Drawing.PointF
            If Owner Is Nothing Then Return System.Drawing.PointF.Empty
            Dim r As System.Drawing.RectangleF = Owner.BoundingRectangle
            Select Case Position
                Case Position.TopCenter
                    Return New System.Drawing.PointF(r.X + r.Width / 2, r.Top)
                Case Position.BottomCenter
                    Return New System.Drawing.PointF(r.X + r.Width / 2, r.Bottom)
                Case Else
                    Return New System.Drawing.PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
            End Select
        End Function
    End Class

    Public Class Decorator
        Private ReadOnly _fill As New Decorator_FillStyle()
        Private ReadOnly _line As New Decorator_LineStyle()

        Public Property DecoratorShape As DecoratorShape
        Public Property Size As System.Drawing.SizeF = New System.Drawing.SizeF(8, 8)

        Public ReadOnly Property FillStyle As Decorator_FillStyle
            Get
                Return _fill
            End Get
        End Property

        Public ReadOnly Property LineStyle As Decorator_LineStyle
            Get
                Return _line
            End Get
        End Property
    End Class

    Public Class Decorator_FillStyle
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
    End Class

    Public Class Decorator_LineStyle
        Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black
    End Class

    ''' <summary>Prints the diagram, fitted to the page.</summary>
    Public Class DiagramPrintDocument
        Inherits System.Drawing.Printing.PrintDocument

        Private ReadOnly _diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram

        Friend Sub New(ByVal diagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)
            _diagram = diagram
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Using img As System.Drawing.Image = _diagram.ExportDiagramAsImage(False)
                Dim m As System.Drawing.Rectangle = e.MarginBounds
                Dim scale As Single = Math.Min(1.0F, Math.Min(CSng(m.Width) / Math.Max(1, img.Width), CSng(m.Height) / Math.Max(1, img.Height)))
                e.Graphics.DrawImage(img, m.Left, m.Top, img.Width * scale, img.Height * scale)
            End Using
            e.HasMorePages = False
        End Sub
    End Class

    ''' <summary>Lays nodes out as a tree that follows the links (late-bound members: spacing, UpdateLayout).</summary>
    Public Class DirectedTreeLayoutManager
        Friend Model As Model
        Friend Rotation As Integer

        Public Sub New()
        End Sub

        Public Property HorizontalSpacing As Single = 20
        Public Property VerticalSpacing As Single = 20
        ''' <summary>
        ''' AutoLayout is only stored and nothing here reads it. The layout runs only when
        ''' UpdateLayout is called. In Syncfusion, a layout manager with AutoLayout set arranges the
        ''' nodes again as the model changes.
        ''' </summary>
        Public Property AutoLayout As Boolean

        ''' <summary>Places the nodes level by level from the roots (nodes no link points at).</summary>
        Public Function UpdateLayout(ByVal context As Object) As Boolean
            If Model Is Nothing Then Return False
            Model.ArrangeLayered(Model, HorizontalSpacing, VerticalSpacing, Rotation)
            Return True
        End Function
    End Class

    Public Class HierarchicLayoutManager
        Friend Model As Model
        Friend Rotation As Integer

        Public Sub New(ByVal model As Model, ByVal rotation As Integer, ByVal horizontalSpacing As Integer, ByVal verticalSpacing As Integer)
            Me.Model = model
            Me.Rotation = rotation
            Me.HorizontalSpacing = horizontalSpacing
            Me.VerticalSpacing = verticalSpacing
        End Sub

        Public Property HorizontalSpacing As Single
        Public Property VerticalSpacing As Single
        Public Property AutoLayout As Boolean

        Public Function UpdateLayout(ByVal context As Object) As Boolean
            If Model Is Nothing Then Return False
            Model.ArrangeLayered(Model, HorizontalSpacing, VerticalSpacing, Rotation)
            Return True
        End Function
    End Class

    ''' <summary>The layered layout both layout managers use.</summary>
    Partial Public Class Model
        ''' <summary>
        ''' Both layout managers share this one placement, which packs each level's nodes from the
        ''' edge in list order. Syncfusion's directed-tree and hierarchic layouts are separate
        ''' algorithms, so node positions here will not match the library's.
        ''' </summary>
        Friend Shared Sub ArrangeLayered(ByVal model As Model, ByVal hs As Single, ByVal vs As Single, ByVal rotation As Integer)
            Dim nodes As New System.Collections.Generic.List(Of Node)
            Dim links As New System.Collections.Generic.List(Of LineConnector)
            For Each o As Model_Nodes_Item In model.Nodes.List
                If TypeOf o Is Node Then
                    Dim n As Node = DirectCast(o, Node)
                    Dim fp As FilledPath = TryCast(n, FilledPath)
                    If fp IsNot Nothing AndAlso fp.ExcludeFromLayout Then Continue For
                    nodes.Add(n)
                ElseIf TypeOf o Is LineConnector Then
                    links.Add(DirectCast(o, LineConnector))
                End If
            Next
            If nodes.Count = 0 Then Return
            Dim children As New System.Collections.Generic.Dictionary(Of Node, System.Collections.Generic.List(Of Node))
            Dim hasParent As New System.Collections.Generic.HashSet(Of Node)
            For Each n As Node In nodes
                children(n) = New System.Collections.Generic.List(Of Node)
            Next
            For Each l As LineConnector In links
                Dim a As Node = l.TailNode
                Dim b As Node = l.HeadNode
                If a Is Nothing OrElse b Is Nothing OrElse a Is b Then Continue For
                If Not children.ContainsKey(a) OrElse Not children.ContainsKey(b) Then Continue For
                children(a).Add(b)
                hasParent.Add(b)
            Next
            Dim level As New System.Collections.Generic.Dictionary(Of Node, Integer)
            Dim queue As New System.Collections.Generic.Queue(Of Node)
            For Each n As Node In nodes
                If Not hasParent.Contains(n) Then
                    level(n) = 0
                    queue.Enqueue(n)
                End If
            Next
            If queue.Count = 0 Then
                level(nodes(0)) = 0
                queue.Enqueue(nodes(0))
            End If
            While queue.Count > 0
                Dim n As Node = queue.Dequeue()
                For Each c As Node In children(n)
                    If Not level.ContainsKey(c) Then
                        level(c) = level(n) + 1
                        queue.Enqueue(c)
                    End If
                Next
            End While
            Dim maxLevel As Integer = 0
            For Each n As Node In nodes
                If Not level.ContainsKey(n) Then level(n) = 0
                maxLevel = Math.Max(maxLevel, level(n))
            Next
            Dim horizontal As Boolean = rotation = -90 OrElse rotation = 90 OrElse rotation = 270
            Dim pos As Single = 20
            ' levels one after another; nodes of a level side by side
            For lv As Integer = 0 To maxLevel
                Dim row As New System.Collections.Generic.List(Of Node)
                For Each n As Node In nodes
                    If level(n) = lv Then row.Add(n)
                Next
                If row.Count = 0 Then Continue For
                Dim across As Single = 20
                Dim depth As Single = 0
                For Each n As Node In row
                    Dim r As System.Drawing.RectangleF = n.BoundingRectangle
                    If horizontal Then
                        n.MoveTo(pos, across)
                        across += r.Height + vs
                        depth = Math.Max(depth, r.Width)
                    Else
                        n.MoveTo(across, pos)
                        across += r.Width + hs
                        depth = Math.Max(depth, r.Height)
                    End If
                Next
                pos += depth + If(horizontal, hs, vs) * 2
            Next
        End Sub
    End Class

    ''' <summary>Something the Model holds (a node or a link); the Model's Nodes gives these back.</summary>
    Public Class Model_Nodes_Item
        Friend Overridable ReadOnly Property Bounds As System.Drawing.RectangleF
            Get
                Return System.Drawing.RectangleF.Empty
            End Get
        End Property

        Public ReadOnly Property BoundingRectangle As System.Drawing.RectangleF
            Get
                Return Bounds
            End Get
        End Property

        Friend Overridable Sub Draw(ByVal g As System.Drawing.Graphics)
        End Sub
    End Class

    ''' <summary>A node with a place and size, ports and a tag.</summary>
    Public Class Node
        Inherits Model_Nodes_Item

        Friend Rect As System.Drawing.RectangleF
        Private ReadOnly _central As New ConnectionPoint()
        Private ReadOnly _ports As Node_Ports

        Friend Sub New(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Rect = New System.Drawing.RectangleF(x, y, w, h)
            _central.Owner = Me
            _central.IsCentral = True
            _ports = New Node_Ports(Me)
        End Sub

        Friend Overrides ReadOnly Property Bounds As System.Drawing.RectangleF
            Get
                Return Rect
            End Get
        End Property

        Friend Sub MoveTo(ByVal x As Single, ByVal y As Single)
            Rect.X = x
            Rect.Y = y
        End Sub

        Public ReadOnly Property CentralPort As ConnectionPoint
            Get
                Return _central
            End Get
        End Property

        ''' <summary>The node's centre (a PointF).</summary>
        Public ReadOnly Property PinPoint As Object
            Get
                Return New System.Drawing.PointF(Rect.X + Rect.Width / 2, Rect.Y + Rect.Height / 2)
            End Get
        End Property

        Public ReadOnly Property Ports As Node_Ports
            Get
                Return _ports
            End Get
        End Property

        Public Property Tag As Object
    End Class

    Public Class Node_Ports
        Private ReadOnly _owner As Node
        Friend ReadOnly List As New System.Collections.Generic.List(Of ConnectionPoint)

        Friend Sub New(ByVal owner As Node)
            _owner = owner
        End Sub

        Public Sub Add(ByVal port As ConnectionPoint)
            port.Owner = _owner
            List.Add(port)
        End Sub
    End Class

    ''' <summary>A filled shape: fill, outline, labels, edit settings.</summary>
    Public Class FilledPath
        Inherits Node

        Private ReadOnly _edit As New FilledPath_EditStyle()
        Private ReadOnly _fill As New FilledPath_FillStyle()
        Private ReadOnly _labels As New FilledPath_Labels()
        Private ReadOnly _line As New FilledPath_LineStyle()
        Private ReadOnly _shadow As New FilledPath_ShadowStyle()

        Friend Sub New(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            MyBase.New(x, y, w, h)
        End Sub

        Public ReadOnly Property EditStyle As FilledPath_EditStyle
            Get
                Return _edit
            End Get
        End Property

        Public Property ExcludeFromLayout As Boolean

        Public ReadOnly Property FillStyle As FilledPath_FillStyle
            Get
                Return _fill
            End Get
        End Property

        Public ReadOnly Property Labels As FilledPath_Labels
            Get
                Return _labels
            End Get
        End Property

        Public ReadOnly Property LineStyle As FilledPath_LineStyle
            Get
                Return _line
            End Get
        End Property

        Public ReadOnly Property ShadowStyle As FilledPath_ShadowStyle
            Get
                Return _shadow
            End Get
        End Property

        Public Property ToolTipText As String

        Friend Overridable Sub AddShape(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal r As System.Drawing.RectangleF)
            path.AddRectangle(r)
        End Sub

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim r As System.Drawing.RectangleF = Rect
            Using path As New System.Drawing.Drawing2D.GraphicsPath()
                AddShape(path, r)
                If _shadow.Visible Then
                    Using sp As New System.Drawing.Drawing2D.GraphicsPath()
                        AddShape(sp, New System.Drawing.RectangleF(r.X + 4, r.Y + 4, r.Width, r.Height))
                        Using sb As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(80, 0, 0, 0))
                            g.FillPath(sb, sp)
                        End Using
                    End Using
                End If
                Using b As New System.Drawing.SolidBrush(_fill.Color)
                    g.FillPath(b, path)
                End Using
                Using p As New System.Drawing.Pen(_line.LineColor, Math.Max(1, _line.LineWidth))
                    p.LineJoin = _line.LineJoin
                    g.DrawPath(p, path)
                End Using
            End Using
            For Each l As Label In _labels.List
                l.DrawIn(g, r)
            Next
        End Sub
    End Class

    Public Class FilledPath_EditStyle
        Public Property AllowChangeHeight As Boolean = True
        Public Property AllowChangeWidth As Boolean = True
        Public Property AllowMoveX As Boolean = True
        Public Property AllowMoveY As Boolean = True
        Public Property AllowRotate As Boolean = True
        Public Property AllowSelect As Boolean = True
        Public Property AllowVertexEdit As Boolean = True
    End Class

    Public Class FilledPath_FillStyle
        Public Property Color As System.Drawing.Color = System.Drawing.Color.White
        Public Property ForeColor As System.Drawing.Color = System.Drawing.Color.Black
        Public Property Type As FillStyleType
    End Class

    Public Class FilledPath_Labels
        Friend ReadOnly List As New System.Collections.Generic.List(Of Label)

        Public Sub Add(ByVal label As Label)
            List.Add(label)
        End Sub
    End Class

    Public Class FilledPath_LineStyle
        Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black
        Public Property LineJoin As System.Drawing.Drawing2D.LineJoin
        Public Property LineWidth As Integer = 1
    End Class

    Public Class FilledPath_ShadowStyle
        Public Property Visible As Boolean
    End Class

    Public Class Ellipse
        Inherits FilledPath

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            MyBase.New(x, y, width, height)
        End Sub

        Friend Overrides Sub AddShape(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal r As System.Drawing.RectangleF)
            path.AddEllipse(r)
        End Sub
    End Class

    Public Class Rectangle
        Inherits FilledPath

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            MyBase.New(x, y, width, height)
        End Sub
    End Class

    Public Class RoundRect
        Inherits FilledPath

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
            MyBase.New(x, y, width, height)
        End Sub

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal units As MeasureUnits)
            MyBase.New(x, y, width, height)
        End Sub

        Friend Overrides Sub AddShape(ByVal path As System.Drawing.Drawing2D.GraphicsPath, ByVal r As System.Drawing.RectangleF)
            Dim d As Single = Math.Max(1, Math.Min(12, Math.Min(r.Width, r.Height) / 2))
            path.AddArc(r.X, r.Y, d, d, 180, 90)
            path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
        End Sub
    End Class

    Public Class Header
        Public Property Visible As Boolean
    End Class

    ''' <summary>A text label on a node or a link.</summary>
    Public Class Label
        Private ReadOnly _color As New Label_FontColorStyle()
        Private ReadOnly _font As New Label_FontStyle()

        Public ReadOnly Property FontColorStyle As Label_FontColorStyle
            Get
                Return _color
            End Get
        End Property

        Public ReadOnly Property FontStyle As Label_FontStyle
            Get
                Return _font
            End Get
        End Property

        Public Property HorizontalAlignment As System.Drawing.StringAlignment = System.Drawing.StringAlignment.Center
        Public Property Orientation As LabelOrientation
        Public Property Position As Position = Position.Center
        Public Property SizeToNode As Boolean
        Public Property Text As String = ""
        Public Property VerticalAlignment As System.Drawing.StringAlignment = System.Drawing.StringAlignment.Center
        Public Property WrapText As Boolean = True

        Friend Sub DrawIn(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.RectangleF)
            If String.IsNullOrEmpty(Text) Then Return
            Dim fnt As System.Drawing.Font
            Try
                fnt = New System.Drawing.Font(If(String.IsNullOrEmpty(_font.Family), "Arial", _font.Family), Math.Max(1, _font.Size))
            Catch
                fnt = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, Math.Max(1, _font.Size))
            End Try
            Using fnt
                Using sf As New System.Drawing.StringFormat()
                    sf.Alignment = HorizontalAlignment
                    sf.LineAlignment = VerticalAlignment
                    Select Case Position
                        Case Position.TopCenter
                            sf.LineAlignment = System.Drawing.StringAlignment.Near
                        Case Position.BottomCenter
                            sf.LineAlignment = System.Drawing.StringAlignment.Far
                    End Select
                    If Not WrapText Then sf.FormatFlags = System.Drawing.StringFormatFlags.NoWrap
                    If Orientation = LabelOrientation.Vertical Then sf.FormatFlags = sf.FormatFlags Or System.Drawing.StringFormatFlags.DirectionVertical
                    Using b As New System.Drawing.SolidBrush(_color.Color)
                        g.DrawString(Text, fnt, b, r, sf)
                    End Using
                End Using
            End Using
        End Sub
    End Class

    Public Class Label_FontColorStyle
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
    End Class

    Public Class Label_FontStyle
        Public Property Family As String = "Arial"
        Public Property Size As Integer = 8
    End Class

    ''' <summary>A straight link between two points or two ports.</summary>
    Public Class LineConnector
        Inherits Model_Nodes_Item

        Private ReadOnly _p0 As System.Drawing.PointF
        Private ReadOnly _p1 As System.Drawing.PointF
        Private ReadOnly _headDec As New LineConnector_HeadDecorator()
        Private ReadOnly _tailDec As New Decorator()
        Private ReadOnly _head As New LineConnector_HeadEndPoint()
        Private ReadOnly _tail As New LineConnector_TailEndPoint()
        Private ReadOnly _labels As New LineConnector_Labels()
        Private ReadOnly _line As New LineConnector_LineStyle()

        Public Sub New(ByVal tailPoint As Object, ByVal headPoint As Object)
            _p0 = ToPoint(tailPoint)
            _p1 = ToPoint(headPoint)
        End Sub

        Private Shared Function ToPoint(ByVal p As Object) As System.Drawing.PointF
            If TypeOf p Is System.Drawing.PointF Then Return DirectCast(p, System.Drawing.PointF)
            If TypeOf p Is System.Drawing.Point Then
                Dim q As System.Drawing.Point = DirectCast(p, System.Drawing.Point)
                Return New System.Drawing.PointF(q.X, q.Y)
            End If
            Return System.Drawing.PointF.Empty
        End Function

        Public Property AllowLabelDrag As Boolean = True

        Public ReadOnly Property HeadDecorator As LineConnector_HeadDecorator
            Get
                Return _headDec
            End Get
        End Property

        Public ReadOnly Property HeadEndPoint As LineConnector_HeadEndPoint
            Get
                Return _head
            End Get
        End Property

        Public ReadOnly Property Labels As LineConnector_Labels
            Get
                Return _labels
            End Get
        End Property

        Public ReadOnly Property LineStyle As LineConnector_LineStyle
            Get
                Return _line
            End Get
        End Property

        Public ReadOnly Property TailDecorator As Decorator
            Get
                Return _tailDec
            End Get
        End Property

        Public ReadOnly Property TailEndPoint As LineConnector_TailEndPoint
            Get
                Return _tail
            End Get
        End Property

        ''' <summary>The node the link starts at (through its tail port), if attached.</summary>
        Friend ReadOnly Property TailNode As Node
            Get
                Return If(_tail.Port Is Nothing, Nothing, _tail.Port.Owner)
            End Get
        End Property

        Friend ReadOnly Property HeadNode As Node
            Get
                Return If(_head.Port Is Nothing, Nothing, _head.Port.Owner)
            End Get
        End Property

        Friend ReadOnly Property TailLocation As System.Drawing.PointF
            Get
                Return If(_tail.Port Is Nothing, _p0, _tail.Port.Location())
            End Get
        End Property

        Friend ReadOnly Property HeadLocation As System.Drawing.PointF
            Get
                Return If(_head.Port Is Nothing, _p1, _head.Port.Location())
            End Get
        End Property

        Friend Overrides ReadOnly Property Bounds As System.Drawing.RectangleF
            Get
                Dim a As System.Drawing.PointF = TailLocation
                Dim b As System.Drawing.PointF = HeadLocation
                Return System.Drawing.RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
            End Get
        End Property

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim a As System.Drawing.PointF = TailLocation
            Dim b As System.Drawing.PointF = HeadLocation
            Using p As New System.Drawing.Pen(_line.LineColor, Math.Max(1, _line.LineWidth))
                g.DrawLine(p, a, b)
            End Using
            DrawDecorator(g, b, a, _headDec.DecoratorShape, _headDec.Size, _headDec.FillStyle.Color, _headDec.LineStyle.LineColor)
            DrawDecorator(g, a, b, _tailDec.DecoratorShape, _tailDec.Size, _tailDec.FillStyle.Color, _tailDec.LineStyle.LineColor)
            Dim mid As New System.Drawing.RectangleF((a.X + b.X) / 2 - 60, (a.Y + b.Y) / 2 - 10, 120, 20)
            For Each l As Label In _labels.List
                l.DrawIn(g, mid)
            Next
        End Sub

        Private Shared Sub DrawDecorator(ByVal g As System.Drawing.Graphics, ByVal at As System.Drawing.PointF, ByVal from As System.Drawing.PointF, ByVal shape As DecoratorShape, ByVal size As System.Drawing.SizeF, ByVal fill As System.Drawing.Color, ByVal line As System.Drawing.Color)
            If shape = DecoratorShape.None Then Return
            Dim dx As Single = at.X - from.X
            Dim dy As Single = at.Y - from.Y
            Dim len As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            If len < 0.001 Then Return
            dx /= len : dy /= len
            Dim w As Single = Math.Max(2, size.Width)
            Dim h As Single = Math.Max(2, size.Height) / 2
            Dim back As New System.Drawing.PointF(at.X - dx * w, at.Y - dy * w)
            Dim midp As New System.Drawing.PointF(at.X - dx * w / 2, at.Y - dy * w / 2)
            Dim pts() As System.Drawing.PointF = {at, New System.Drawing.PointF(midp.X - dy * h, midp.Y + dx * h), back, New System.Drawing.PointF(midp.X + dy * h, midp.Y - dx * h)}
            Using b As New System.Drawing.SolidBrush(fill)
                g.FillPolygon(b, pts)
            End Using
            Using p As New System.Drawing.Pen(line)
                g.DrawPolygon(p, pts)
            End Using
        End Sub
    End Class

    Public Class LineConnector_HeadDecorator
        Private ReadOnly _fill As New LineConnector_HeadDecorator_FillStyle()
        Private ReadOnly _line As New LineConnector_HeadDecorator_LineStyle()

        Public Property DecoratorShape As DecoratorShape
        Public Property Size As System.Drawing.SizeF = New System.Drawing.SizeF(8, 8)

        Public ReadOnly Property FillStyle As LineConnector_HeadDecorator_FillStyle
            Get
                Return _fill
            End Get
        End Property

        Public ReadOnly Property LineStyle As LineConnector_HeadDecorator_LineStyle
            Get
                Return _line
            End Get
        End Property
    End Class

    Public Class LineConnector_HeadDecorator_FillStyle
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
    End Class

    Public Class LineConnector_HeadDecorator_LineStyle
        Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black
    End Class

    Public Class LineConnector_HeadEndPoint
        Friend Port As ConnectionPoint
        Public Property AllowMoveX As Boolean = True
        Public Property AllowMoveY As Boolean = True
    End Class

    Public Class LineConnector_TailEndPoint
        Friend Port As ConnectionPoint
        Public Property AllowMoveX As Boolean = True
        Public Property AllowMoveY As Boolean = True
    End Class

    Public Class LineConnector_Labels
        Friend ReadOnly List As New System.Collections.Generic.List(Of Label)

        Public Sub Add(ByVal label As Label)
            List.Add(label)
        End Sub
    End Class

    Public Class LineConnector_LineStyle
        Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black
        Public Property LineWidth As Integer = 1
    End Class

    Public Class MeasureSize
        Public Property DisplayName As String
        Public Property Height As Single = 1
        Public Property Width As Single = 1
    End Class

    ''' <summary>The diagram's document: the nodes and links the code appends, and page settings.</summary>
    Partial Public Class Model
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly _background As New Model_BackgroundStyle()
        Private ReadOnly _scale As New MeasureSize()
        Private ReadOnly _size As New Model_DocumentSize()
        Private ReadOnly _hf As New Model_HeaderFooterData()
        Private ReadOnly _line As New Model_LineStyle()
        Private ReadOnly _nodes As New Model_Nodes()
        Private ReadOnly _shadow As New Model_ShadowStyle()
        Friend Event Changed As System.EventHandler

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property AlignmentType As AlignmentType

        ''' <summary>Adds a node or a link to the diagram.</summary>
        Public Sub AppendChild(ByVal child As Object)
            Dim item As Model_Nodes_Item = TryCast(child, Model_Nodes_Item)
            If item Is Nothing Then Return
            _nodes.List.Add(item)
            RaiseEvent Changed(Me, System.EventArgs.Empty)
        End Sub

        Public ReadOnly Property BackgroundStyle As Model_BackgroundStyle
            Get
                Return _background
            End Get
        End Property

        Public Property BottomMargin As Integer
        Public Property BoundaryConstraintsEnabled As Boolean

        Public Sub Clear()
            _nodes.List.Clear()
            RaiseEvent Changed(Me, System.EventArgs.Empty)
        End Sub

        Public ReadOnly Property DocumentScale As MeasureSize
            Get
                Return _scale
            End Get
        End Property

        Public ReadOnly Property DocumentSize As Model_DocumentSize
            Get
                Return _size
            End Get
        End Property

        Public ReadOnly Property HeaderFooterData As Model_HeaderFooterData
            Get
                Return _hf
            End Get
        End Property

        Public ReadOnly Property LineStyle As Model_LineStyle
            Get
                Return _line
            End Get
        End Property

        Public Property LogicalSize As System.Drawing.SizeF

        Public ReadOnly Property Nodes As Model_Nodes
            Get
                Return _nodes
            End Get
        End Property

        Public Property Padding As System.Windows.Forms.Padding
        Public Property RightMargin As Integer

        Public ReadOnly Property ShadowStyle As Model_ShadowStyle
            Get
                Return _shadow
            End Get
        End Property

        Public Property SizeToContent As Boolean

        ''' <summary>The area all nodes and links take, with the margins.</summary>
        Friend Function ContentBounds() As System.Drawing.RectangleF
            Dim r As System.Drawing.RectangleF = System.Drawing.RectangleF.Empty
            Dim first As Boolean = True
            For Each n As Model_Nodes_Item In _nodes.List
                Dim b As System.Drawing.RectangleF = n.BoundingRectangle
                If first Then
                    r = b
                    first = False
                Else
                    r = System.Drawing.RectangleF.Union(r, b)
                End If
            Next
            If first Then Return System.Drawing.RectangleF.Empty
            Return System.Drawing.RectangleF.FromLTRB(Math.Min(0, r.Left), Math.Min(0, r.Top), r.Right + RightMargin + 10, r.Bottom + BottomMargin + 10)
        End Function
    End Class

    Public Class Model_BackgroundStyle
        Public Property PathBrushStyle As PathGradientBrushStyle
    End Class

    Public Class Model_DocumentSize
        Public Property Height As Single
        Public Property Width As Single
    End Class

    Public Class Model_HeaderFooterData
        Private ReadOnly _header As New Header()

        Public ReadOnly Property Header As Header
            Get
                Return _header
            End Get
        End Property
    End Class

    Public Class Model_LineStyle
        Public Property DashPattern As Object
        Public Property LineColor As System.Drawing.Color
    End Class

    ''' <summary>The nodes and links of a Model, in the order they were appended.</summary>
    Public Class Model_Nodes
        Friend ReadOnly List As New System.Collections.Generic.List(Of Model_Nodes_Item)

        Default Public ReadOnly Property Item(ByVal index As Integer) As Model_Nodes_Item
            Get
                Return List(index)
            End Get
        End Property

        Public Sub Clear()
            List.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public Class Model_ShadowStyle
        Public Property Color As System.Drawing.Color
        Public Property ForeColor As System.Drawing.Color
    End Class

    Public Class NodeMouseEventArgs
        Inherits System.EventArgs

        Private ReadOnly _node As Node

        Friend Sub New(ByVal node As Node)
            _node = node
        End Sub

        Public ReadOnly Property Node As Node
            Get
                Return _node
            End Get
        End Property
    End Class

    Public Class NodeSelectedEventArgs
        Inherits System.EventArgs

        Private ReadOnly _node As FilledPath

        Friend Sub New(ByVal node As FilledPath)
            _node = node
        End Sub

        Public ReadOnly Property Node As FilledPath
            Get
                Return _node
            End Get
        End Property
    End Class

    ''' <summary>A tool of the diagram's controller.</summary>
    Public Class Tool
        Friend Controller As Syncfusion.Windows.Forms.Diagram.Controls.Diagram_Controller
    End Class

    ''' <summary>While active, dragging the mouse moves the view.</summary>
    Public Class PanTool
        Inherits Tool

        Public Sub New(ByVal controller As Syncfusion.Windows.Forms.Diagram.Controls.Diagram_Controller)
            Me.Controller = controller
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Diagram.Controls

    ''' <summary>The diagram control: shows its Model's nodes and links, raises node events.</summary>
    Public Class Diagram
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private _model As Syncfusion.Windows.Forms.Diagram.Model
        Private ReadOnly _controller As New Diagram_Controller()
        Private ReadOnly _view As Diagram_View
        Private ReadOnly _sink As New Diagram_EventSink()
        Private _layout As Object
        Private _selected As Syncfusion.Windows.Forms.Diagram.FilledPath
        Private _dragFrom As System.Drawing.Point
        Private _dragOrigin As System.Drawing.Point
        Private _dragging As Boolean
        Private ReadOnly _tip As New System.Windows.Forms.ToolTip()
        Private _tipNode As Syncfusion.Windows.Forms.Diagram.Node

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            _view = New Diagram_View(Me)
            _view.Controller = _controller
            Me.DoubleBuffered = True
            Me.SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' These scrolling and sizing settings are only stored. This stub shows no scroll bars, and
        ''' the view moves only through View.Origin. Syncfusion's control shows scroll bars when
        ''' HScroll or VScroll is set.
        ''' </summary>
        Public Property AutoScrolling As Boolean
        ''' <summary>
        ''' The binding is kept but never read, so no nodes are built from bound data. Syncfusion's
        ''' binding creates nodes and connectors from its data source.
        ''' </summary>
        Public Property Binding As Syncfusion.Windows.Forms.Diagram.Binding
        Public Property BorderStyle As System.Windows.Forms.BorderStyle
        Public Property EnableTouchMode As Boolean
        Public Property HScroll As Boolean
        Public Property ScrollVirtualBounds As System.Drawing.RectangleF
        Public Property SmartSizeBox As Boolean
        Public Property VScroll As Boolean

        Public ReadOnly Property Controller As Diagram_Controller
            Get
                Return _controller
            End Get
        End Property

        Public ReadOnly Property EventSink As Diagram_EventSink
            Get
                Return _sink
            End Get
        End Property

        Public ReadOnly Property View As Diagram_View
            Get
                Return _view
            End Get
        End Property

        Public Property Model As Syncfusion.Windows.Forms.Diagram.Model
            Get
                Return _model
            End Get
            Set(ByVal value As Syncfusion.Windows.Forms.Diagram.Model)
                If _model IsNot Nothing Then RemoveHandler _model.Changed, AddressOf ModelChanged
                _model = value
                If _model IsNot Nothing Then AddHandler _model.Changed, AddressOf ModelChanged
                Invalidate()
            End Set
        End Property

        Private Sub ModelChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Invalidate()
        End Sub

        ''' <summary>A layout manager; given one, it works on this diagram's Model.</summary>
        Public Property LayoutManager As Object
            Get
                Return _layout
            End Get
            Set(ByVal value As Object)
                _layout = value
                If TypeOf value Is Syncfusion.Windows.Forms.Diagram.DirectedTreeLayoutManager Then
                    DirectCast(value, Syncfusion.Windows.Forms.Diagram.DirectedTreeLayoutManager).Model = _model
                End If
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property CreatePrintDocument As Syncfusion.Windows.Forms.Diagram.DiagramPrintDocument
            Get
                Return New Syncfusion.Windows.Forms.Diagram.DiagramPrintDocument(Me)
            End Get
        End Property

        ''' <summary>The whole diagram drawn into a bitmap (at actual size).</summary>
        Public Function ExportDiagramAsImage(ByVal transparent As Boolean) As System.Drawing.Image
            Dim r As System.Drawing.RectangleF = If(_model Is Nothing, System.Drawing.RectangleF.Empty, _model.ContentBounds())
            Dim w As Integer = Math.Max(1, CInt(Math.Ceiling(r.Right)))
            Dim h As Integer = Math.Max(1, CInt(Math.Ceiling(r.Bottom)))
            Dim bmp As New System.Drawing.Bitmap(w, h)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                g.Clear(If(transparent, System.Drawing.Color.Transparent, _view.BackgroundColor))
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                DrawItems(g)
            End Using
            Return bmp
        End Function

        Friend Sub DrawItems(ByVal g As System.Drawing.Graphics)
            If _model Is Nothing Then Return
            For Each it As Syncfusion.Windows.Forms.Diagram.Model_Nodes_Item In _model.Nodes.List
                If TypeOf it Is Syncfusion.Windows.Forms.Diagram.LineConnector Then it.Draw(g)
            Next
            For Each it As Syncfusion.Windows.Forms.Diagram.Model_Nodes_Item In _model.Nodes.List
                If Not TypeOf it Is Syncfusion.Windows.Forms.Diagram.LineConnector Then it.Draw(g)
            Next
            If _selected IsNot Nothing Then
                Using p As New System.Drawing.Pen(System.Drawing.Color.DodgerBlue, 2)
                    p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                    Dim r As System.Drawing.RectangleF = _selected.BoundingRectangle
                    g.DrawRectangle(p, r.X - 2, r.Y - 2, r.Width + 4, r.Height + 4)
                End Using
            End If
        End Sub

        ''' <summary>Scale from diagram units to pixels.</summary>
        Friend Function CurrentScale() As Single
            If _view.ZoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Fit AndAlso _model IsNot Nothing Then
                Dim r As System.Drawing.RectangleF = _model.ContentBounds()
                If r.Width > 0 AndAlso r.Height > 0 AndAlso Me.Width > 0 AndAlso Me.Height > 0 Then
                    Return Math.Min(1.0F, Math.Min(Me.Width / r.Right, Me.Height / r.Bottom))
                End If
            End If
            Return Math.Max(0.05F, _view.Magnification / 100.0F)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            e.Graphics.Clear(_view.BackgroundColor)
            Dim s As Single = CurrentScale()
            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.ScaleTransform(s, s)
            e.Graphics.TranslateTransform(-_view.Origin.X, -_view.Origin.Y)
            DrawItems(e.Graphics)
            e.Graphics.ResetTransform()
            If BorderStyle <> System.Windows.Forms.BorderStyle.None Then
                System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, System.Drawing.SystemColors.ControlDark, System.Windows.Forms.ButtonBorderStyle.Solid)
            End If
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>The topmost node under a control point.</summary>
        Private Function NodeAt(ByVal p As System.Drawing.Point) As Syncfusion.Windows.Forms.Diagram.Node
            If _model Is Nothing Then Return Nothing
            Dim s As Single = CurrentScale()
            Dim dp As New System.Drawing.PointF(p.X / s + _view.Origin.X, p.Y / s + _view.Origin.Y)
            For i As Integer = _model.Nodes.List.Count - 1 To 0 Step -1
                Dim n As Syncfusion.Windows.Forms.Diagram.Node = TryCast(_model.Nodes.List(i), Syncfusion.Windows.Forms.Diagram.Node)
                If n IsNot Nothing AndAlso n.BoundingRectangle.Contains(dp) Then Return n
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' A press here only starts a pan (when a tool is active), changes the selection or raises
        ''' click events. Nodes cannot be moved, resized or rotated with the mouse, and no EditStyle
        ''' flag other than AllowSelect is read. Syncfusion's control lets the user drag and resize
        ''' nodes within those flags.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            Me.Focus()
            If _controller.ActiveTool IsNot Nothing AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                _dragging = True
                _dragFrom = e.Location
                _dragOrigin = _view.Origin
                Return
            End If
            Dim n As Syncfusion.Windows.Forms.Diagram.Node = NodeAt(e.Location)
            Dim fp As Syncfusion.Windows.Forms.Diagram.FilledPath = TryCast(n, Syncfusion.Windows.Forms.Diagram.FilledPath)
            If fp IsNot Nothing AndAlso Not fp.EditStyle.AllowSelect Then fp = Nothing
            If fp IsNot _selected Then
                If _selected IsNot Nothing Then _sink.RaiseDeselected(New Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs(_selected))
                _selected = fp
                If fp IsNot Nothing Then _sink.RaiseSelected(New Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs(fp))
                Invalidate()
            End If
            If n IsNot Nothing Then _sink.RaiseClick(New Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs(n))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _dragging Then
                Dim s As Single = CurrentScale()
                _view.Origin = New System.Drawing.Point(CInt(_dragOrigin.X - (e.X - _dragFrom.X) / s), CInt(_dragOrigin.Y - (e.Y - _dragFrom.Y) / s))
                Return
            End If
            Dim n As Syncfusion.Windows.Forms.Diagram.Node = NodeAt(e.Location)
            If n IsNot _tipNode Then
                _tipNode = n
                Dim fp As Syncfusion.Windows.Forms.Diagram.FilledPath = TryCast(n, Syncfusion.Windows.Forms.Diagram.FilledPath)
                _tip.SetToolTip(Me, If(fp Is Nothing, "", fp.ToolTipText))
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            _dragging = False
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim n As Syncfusion.Windows.Forms.Diagram.Node = NodeAt(e.Location)
            If n IsNot Nothing Then _sink.RaiseDoubleClick(New Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs(n))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class Diagram_Controller
        Friend ActiveTool As Syncfusion.Windows.Forms.Diagram.Tool

        Public Sub ActivateTool(ByVal tool As Syncfusion.Windows.Forms.Diagram.Tool)
            ActiveTool = tool
        End Sub

        Public Sub DeactivateTool(ByVal tool As Syncfusion.Windows.Forms.Diagram.Tool)
            If ActiveTool Is tool Then ActiveTool = Nothing
        End Sub

        Public Property Constraint As Syncfusion.Windows.Forms.Diagram.Constraints
        Public Property DefaultConnectorTool As Syncfusion.Windows.Forms.Diagram.ConnectorTool
        Public Property PasteOffset As System.Drawing.SizeF
    End Class

    Public Class Diagram_EventSink
        Public Event NodeClick(ByVal evtArgs As Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs)
        Public Event NodeDeselected(ByVal evtArgs As Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs)
        Public Event NodeDoubleClick(ByVal evtArgs As Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs)
        Public Event NodeSelected(ByVal evtArgs As Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs)

        Friend Sub RaiseClick(ByVal e As Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs)
            RaiseEvent NodeClick(e)
        End Sub

        Friend Sub RaiseDoubleClick(ByVal e As Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs)
            RaiseEvent NodeDoubleClick(e)
        End Sub

        Friend Sub RaiseSelected(ByVal e As Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs)
            RaiseEvent NodeSelected(e)
        End Sub

        Friend Sub RaiseDeselected(ByVal e As Syncfusion.Windows.Forms.Diagram.NodeSelectedEventArgs)
            RaiseEvent NodeDeselected(e)
        End Sub
    End Class

    ''' <summary>The diagram's view: origin, zoom, background.</summary>
    Public Class Diagram_View
        Private ReadOnly _owner As Diagram
        Private ReadOnly _grid As New Diagram_View_Grid()
        Private _origin As System.Drawing.Point
        Private _mag As Integer = 100
        Private _bg As System.Drawing.Color = System.Drawing.Color.White

        Friend Sub New(ByVal owner As Diagram)
            _owner = owner
        End Sub

        Public Property BackgroundColor As System.Drawing.Color
            Get
                Return _bg
            End Get
            Set(ByVal value As System.Drawing.Color)
                _bg = value
                _owner.Invalidate()
            End Set
        End Property

        ''' <summary>The part of the diagram shown (RectangleF, diagram units).</summary>
        Public ReadOnly Property Bounds As Object
            Get
                Dim s As Single = _owner.CurrentScale()
                Return New System.Drawing.RectangleF(_origin.X, _origin.Y, _owner.Width / s, _owner.Height / s)
            End Get
        End Property

        Public Property ClientRectangle As System.Drawing.Rectangle
        Public Property Controller As Diagram_Controller

        Public ReadOnly Property Grid As Diagram_View_Grid
            Get
                Return _grid
            End Get
        End Property

        ''' <summary>Zoom in percent.</summary>
        Public Property Magnification As Integer
            Get
                Return _mag
            End Get
            Set(ByVal value As Integer)
                _mag = Math.Max(5, Math.Min(2000, value))
                _owner.Invalidate()
            End Set
        End Property

        Public Property Origin As System.Drawing.Point
            Get
                Return _origin
            End Get
            Set(ByVal value As System.Drawing.Point)
                _origin = value
                _owner.Invalidate()
            End Set
        End Property

        Public Property ScrollVirtualBounds As System.Drawing.RectangleF
        Public Property ZoomIncrement As Integer = 10

        Private _zoomType As Syncfusion.Windows.Forms.Diagram.ZoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Custom
        Public Property ZoomType As Syncfusion.Windows.Forms.Diagram.ZoomType
            Get
                Return _zoomType
            End Get
            Set(ByVal value As Syncfusion.Windows.Forms.Diagram.ZoomType)
                _zoomType = value
                _owner.Invalidate()
            End Set
        End Property

        Private Sub FixZoom()
            If _zoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Fit Then
                _mag = CInt(_owner.CurrentScale() * 100)
                _zoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Custom
            End If
        End Sub

        Public Sub ZoomIn()
            FixZoom()
            Magnification = _mag + Math.Max(1, ZoomIncrement)
        End Sub

        Public Sub ZoomOut()
            FixZoom()
            Magnification = _mag - Math.Max(1, ZoomIncrement)
        End Sub

        Public Sub ZoomToActual()
            _zoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Custom
            Magnification = 100
        End Sub
    End Class

    Public Class Diagram_View_Grid
        ''' <summary>
        ''' Grid settings are only stored, and this stub draws no grid. Syncfusion's view draws one
        ''' when Visible is set.
        ''' </summary>
        Public Property MinPixelSpacing As Single
        Public Property Visible As Boolean
    End Class

    ''' <summary>A small whole-diagram picture of another Diagram.</summary>
    Public Class OverviewControl
        Inherits System.Windows.Forms.Control

        Private _diagram As Diagram

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.DoubleBuffered = True
            Me.SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property BorderStyle As System.Windows.Forms.BorderStyle

        Public Property Diagram As Diagram
            Get
                Return _diagram
            End Get
            Set(ByVal value As Diagram)
                If _diagram IsNot Nothing Then RemoveHandler _diagram.Paint, AddressOf DiagramPainted
                _diagram = value
                If _diagram IsNot Nothing Then AddHandler _diagram.Paint, AddressOf DiagramPainted
                Invalidate()
            End Set
        End Property

        Private Sub DiagramPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            Invalidate()
        End Sub

        ''' <summary>
        ''' This stub only draws the whole diagram scaled to fit. It shows no frame for the part the
        ''' diagram currently displays and cannot be dragged to pan it, both of which Syncfusion's
        ''' overview control does.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            e.Graphics.Clear(System.Drawing.Color.White)
            If _diagram IsNot Nothing AndAlso _diagram.Model IsNot Nothing Then
                Dim r As System.Drawing.RectangleF = _diagram.Model.ContentBounds()
                If r.Right > 0 AndAlso r.Bottom > 0 Then
                    Dim s As Single = Math.Min(Me.Width / r.Right, Me.Height / r.Bottom)
                    e.Graphics.ScaleTransform(s, s)
                    _diagram.DrawItems(e.Graphics)
                    e.Graphics.ResetTransform()
                End If
            End If
            If BorderStyle <> System.Windows.Forms.BorderStyle.None Then
                System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, System.Drawing.SystemColors.ControlDark, System.Windows.Forms.ButtonBorderStyle.Solid)
            End If
            MyBase.OnPaint(e)
        End Sub
    End Class

End Namespace
