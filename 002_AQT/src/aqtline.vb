''' <summary>
''' Draws a three-segment connector straight onto the panel's surface and keeps only its end points
''' and bends, so erasing means redrawing the same path in white.
''' </summary>
Friend Class aqtline
    Private pan As Panel
    Private spoint, epoint As Point
    Private line_colour As Color
    Private line_style As Short
    Private p1, p2 As Point

    Public Sub New(ByVal BackgroundPanel As Panel, ByVal StartPoint As Point, ByVal EndPoint As Point, ByVal StraightLine As Boolean)
        pan = BackgroundPanel
        spoint = StartPoint
        epoint = EndPoint
        ' True selects style 0, the bracket; False selects style 1, the flowchart.
        If StraightLine Then line_style = 0 Else line_style = 1
        drawline(spoint, epoint, Color.Black)
    End Sub

    Private Sub drawline(ByVal start_point As Point, ByVal end_point As Point, ByVal colour As Color)
        Dim dp As Integer
        Select Case line_style
            Case 0 'Straight Line
                dp = 15
                ' The vertical leg sits 15 pixels left of the leftmost end, e.g. start (100,50),
                ' end (300,200) bends at (85,50) and (85,200).
                If start_point.X < end_point.X Then
                    p1 = New Point(start_point.X - dp, start_point.Y)
                    p2 = New Point(start_point.X - dp, end_point.Y)
                Else
                    p1 = New Point(end_point.X - dp, start_point.Y)
                    p2 = New Point(end_point.X - dp, end_point.Y)
                End If
                ' p1 and p2 are kept in fields because DistanceFromLine measures against the last
                ' drawn bends.
                draw(start_point, p1, colour)
                draw(p1, p2, colour)
                draw(p2, end_point, colour)
            Case 1 'Flowchart between 2 points
                dp = 15
                ' The bends are 15 pixels inside each end, so the middle leg runs diagonally, e.g.
                ' (100,50) to (300,200) bends at (115,50) and (285,200).
                p1 = New Point(start_point.X + dp, start_point.Y)
                p2 = New Point(end_point.X - dp, end_point.Y)
                draw(start_point, p1, colour)
                draw(p1, p2, colour)
                draw(p2, end_point, colour)
        End Select
    End Sub

    Public Sub MoveLine(ByVal NewStartPoint As Point, ByVal NewEndPoint As Point, ByVal StraightLine As Boolean)
        ' The old path is painted white before the points change, because the erase has to retrace
        ' exactly the old segments.
        Dim c As Color = line_colour
        drawline(spoint, epoint, Color.White)
        spoint = NewStartPoint
        epoint = NewEndPoint
        If StraightLine Then line_style = 0 Else line_style = 1
        drawline(spoint, epoint, c)
    End Sub

    Public Property Colour() As Color
        Get
            Colour = line_colour
        End Get
        Set(ByVal Value As Color)
            ' The line is redrawn only when the colour differs; draw records each colour it uses,
            ' so the getter returns the last colour painted.
            If Value <> line_colour Then
                Call drawline(spoint, epoint, Color.White)
                Call drawline(spoint, epoint, Value)

            End If
        End Set
    End Property

    Private Sub draw(ByVal StartPoint As Point, ByVal EndPoint As Point, ByVal col As Color)
        Dim mypen As New Pen(Color.Blue)
        Dim linePoints(1) As Point
        Dim mypen2 As New Pen(Color.Red)
        ' Graphics from CreateGraphics paints directly, so the line vanishes whenever the panel
        ' repaints itself.
        Dim mygraphics As Graphics = pan.CreateGraphics
        mypen.Width = 2
        mypen.Color = col
        linePoints(0) = StartPoint
        linePoints(1) = EndPoint
        line_colour = col
        ' A two-point polygon renders as the single segment between them.
        mygraphics.DrawPolygon(mypen, linePoints)
        mygraphics.Dispose()
        mypen.Dispose()
        mypen2.Dispose()
    End Sub

    Public Function DistanceFromLine(ByVal FromPoint As Point) As Integer
        'Return the distance of the a point from the line
        Dim dist As Integer
        Dim leng As Integer
        Dim dL As Single
        ' Any runtime error shows its message and returns the 100 already set below.
        On Error GoTo L1

        ' 100 means the point is not near this line.
        DistanceFromLine = 100

        'Hold the largest distance at 100 i.e. this line is not near the point

        Dim p As Point = FromPoint
        Dim a = p.X, b = p.Y

        Select Case line_style
            Case 0 'If being drawn straightline or flowchart, we only need to pick one less, because we know it is the shortest from either horizonatl or vertical lines.
                'First we check if the point is in a rectangle  of p1, p2 (P1 the starting point of the 2nd line and P2 the ending point of the first line)
                'The closest line is the shortest distance to a vertical or horizontal line.

                Dim distfirstline As Integer
                Dim distsecondline As Integer

                leng = 0
                distfirstline = 100 'Maximum distance from the line
                distsecondline = 100

                'If the perpendicular is within the rectangle find the closest line and the distance from it
                If ((b - p1.Y) * (b - p2.Y)) < 0 Then
                    'This is a given we know that it is within the zones
                    distfirstline = Math.Abs(a - p1.X)
                End If

                ' Only the long horizontal leg, the one ending at the rightmost point, is tested;
                ' a product below zero means strictly between the two X values.
                If spoint.X < epoint.X Then
                    If ((a - p2.X) * (a - epoint.X)) < 0 Then
                        distsecondline = Math.Abs(b - epoint.Y)
                    End If
                Else
                    If ((a - p1.X) * (a - spoint.X)) < 0 Then
                        distsecondline = Math.Abs(b - spoint.Y)
                    End If
                End If
                dist = mins(distfirstline, distsecondline)
            Case 1 'If it is being drawn in flowchart style, then we only care about the first line drawn from the start point to half way.
                ' A point outside the p1-p2 box returns 100; a point on its edge still counts.
                If ((a - p1.X) * (p2.X - a)) < 0 Then Exit Function 'X out of range
                If ((b - p1.Y) * (p2.Y - b)) < 0 Then Exit Function 'Y out of range
                'We only care about the line from and to p1-p2

                'Get deltax , delta y
                Dim dx = p1.X - p2.X
                Dim dy = p1.Y - p2.Y

                ' A vertical or horizontal middle leg skips the angle maths, which divides by dx
                ' and by the sine of the angle.
                If dx = 0 Then 'Line is vertical
                    If b > maxs(p1.Y, p2.Y) Or b < mins(p1.Y, p2.Y) Then Exit Function 'Not close to this vertical line
                    dist = a - p1.X
                    GoTo L0
                End If

                If dy = 0 Then ' Line is horizontal
                    If a > maxs(p1.X, p2.X) Or a < mins(p1.X, p2.X) Then Exit Function 'Not closer to this horizontal line
                    dist = b - p1.Y
                    GoTo L0
                End If

                'Calculate the angle between the two drawing points and the angle between the point and the line
                Dim angle2 As Single = System.Math.Atan(dy / dx)
                ' leng is the signed length of p1-p2, e.g. dx 30, dy 40 gives 50, and dx -30, dy
                ' -40 gives -50.
                leng = CInt(dy / System.Math.Sin(angle2))
                Dim angle1 As Single = System.Math.Atan((p1.Y - b) / (p1.X - a))

                'Calculate the angle the between the line and the perpendicular
                Dim angle3 As Single = angle2 - angle1

                'Calculate the leg of the angle
                Dim x As Single = If(p1.X = a, (p1.Y - b) / System.Math.Sin(angle1), (p1.X - a) / System.Math.Cos(angle1))

                dist = CInt((System.Math.Sin(angle3)) * x)
                dL = System.Math.Cos(angle3) * x

        End Select
        ' Making leng positive and flipping dL with it keeps the range test below valid for either
        ' direction.
        If leng < 0 Then
            dL = dL * -1
            leng = leng * -1
        End If
        ' A perpendicular foot beyond either end of the segment returns 100; style 0 leaves both
        ' at 0 and always passes.
        If dL < 0 Or dL > leng Then Exit Function 'Is the perpendicular within the line or outside
L0:     Return Math.Abs(dist)
L1:     MsgBox(Err.Description)
    End Function

    Private Sub clearline()

    End Sub

    Private Function maxs(ByVal v1 As Integer, ByVal v2 As Integer) As Integer
        If v1 > v2 Then
            Return v1
        Else
            Return v2
        End If
    End Function

    Private Function mins(ByVal v1 As Integer, ByVal v2 As Integer) As Integer
        If v1 < v2 Then
            Return v1
        Else
            Return v2
        End If
    End Function
End Class
