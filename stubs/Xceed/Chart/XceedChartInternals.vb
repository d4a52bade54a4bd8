' Stand-in for Xceed Chart for WinForms, which can't be had here: the plain drawing, the saved-state format and the
' property editor used by the stand-in's ChartControl (internal helpers, not part of the product's surface).

Namespace Xceed.Chart

    ''' <summary>Shows an object's settings in a property grid; True when the user closes it with OK.</summary>
    Friend NotInheritable Class EditorDialog
        Private Sub New()
        End Sub

        Friend Shared Function Edit(target As Object, title As String) As Boolean
            Using f As New System.Windows.Forms.Form()
                f.Text = title
                f.Size = New System.Drawing.Size(360, 420)
                f.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                Dim grid As New System.Windows.Forms.PropertyGrid()
                grid.Dock = System.Windows.Forms.DockStyle.Fill
                grid.SelectedObject = target
                Dim buttons As New System.Windows.Forms.FlowLayoutPanel()
                buttons.Dock = System.Windows.Forms.DockStyle.Bottom
                buttons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
                buttons.Height = 36
                Dim cancel As New System.Windows.Forms.Button()
                cancel.Text = "Cancel"
                cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Dim ok As New System.Windows.Forms.Button()
                ok.Text = "OK"
                ok.DialogResult = System.Windows.Forms.DialogResult.OK
                buttons.Controls.Add(cancel)
                buttons.Controls.Add(ok)
                f.Controls.Add(grid)
                f.Controls.Add(buttons)
                f.AcceptButton = ok
                f.CancelButton = cancel
                Return f.ShowDialog() = System.Windows.Forms.DialogResult.OK
            End Using
        End Function
    End Class

    ''' <summary>One drawn element: where it is and what it stands for (for HitTest).</summary>
    Friend Class HitRegion
        Friend Bounds As System.Drawing.RectangleF
        Friend Element As Integer          ' 1 = data point, 2 = axis
        Friend Series As Xceed.Chart.Core.Series
        Friend Index As Integer
        ' a pie slice: hit when the point lies within the radius and the slice's angles
        Friend IsSlice As Boolean
        Friend StartAngle As Single
        Friend Sweep As Single

        Friend Function Contains(x As Single, y As Single) As Boolean
            If Not IsSlice Then
                Dim b As System.Drawing.RectangleF = Bounds
                b.Inflate(2, 2)
                Return b.Contains(x, y)
            End If
            Dim cx As Single = Bounds.X + Bounds.Width / 2, cy As Single = Bounds.Y + Bounds.Height / 2
            Dim dx As Double = x - cx, dy As Double = y - cy
            If Math.Sqrt(dx * dx + dy * dy) > Bounds.Width / 2 Then Return False
            Dim a As Double = Math.Atan2(dy, dx) * 180 / Math.PI - StartAngle
            a = ((a Mod 360) + 360) Mod 360
            Return a <= Sweep
        End Function
    End Class

    ''' <summary>Draws the chart model plainly with System.Drawing: bars, lines, areas, points, bubbles, pies.</summary>
    Friend NotInheritable Class Renderer
        Private Sub New()
        End Sub

        Friend Shared Function ToDouble(o As Object, ByRef d As Double) As Boolean
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return False
            If TypeOf o Is DateTime Then d = CDate(o).ToOADate() : Return True
            If TypeOf o Is String Then Return Double.TryParse(CStr(o), d)
            Try
                d = Convert.ToDouble(o, System.Globalization.CultureInfo.InvariantCulture)
                Return Not Double.IsNaN(d)
            Catch
                Return False
            End Try
        End Function

        Friend Shared Function HitTest(ctrl As ChartControl, bounds As System.Drawing.Rectangle, x As Integer, y As Integer) As Xceed.Chart.Core.HitTestResult
            Dim regions As New List(Of HitRegion)
            Using bmp As New System.Drawing.Bitmap(1, 1)
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    Layout(ctrl, g, bounds, regions, False)
                End Using
            End Using
            Dim chart As Xceed.Chart.Core.Chart = If(ctrl.Charts.Count > 0, ctrl.Charts(0), Nothing)
            For i As Integer = regions.Count - 1 To 0 Step -1
                Dim r As HitRegion = regions(i)
                If r.Contains(x, y) Then Return New Xceed.Chart.Core.HitTestResult(chart, r.Element, r.Series, r.Index)
            Next
            Return New Xceed.Chart.Core.HitTestResult(chart, 0, Nothing, -1)
        End Function

        Friend Shared Sub Draw(ctrl As ChartControl, g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle)
            Layout(ctrl, g, bounds, New List(Of HitRegion), True)
        End Sub

        Private Shared Sub Layout(ctrl As ChartControl, g As System.Drawing.Graphics, bounds As System.Drawing.Rectangle, regions As List(Of HitRegion), paint As Boolean)
            If bounds.Width < 10 OrElse bounds.Height < 10 Then Return
            Dim font As System.Drawing.Font = System.Windows.Forms.Control.DefaultFont
            If paint Then
                Using b As New System.Drawing.SolidBrush(ctrl.Background.FillEffect.Color)
                    g.FillRectangle(b, bounds)
                End Using
            End If
            Dim area As System.Drawing.RectangleF = bounds
            ' header and footer labels
            For Each l As Xceed.Chart.Standard.ChartLabel In ctrl.Labels
                Dim lf As System.Drawing.Font = If(l.TextProps.Font, font)
                Dim sz As System.Drawing.SizeF = g.MeasureString(l.Text, lf, CInt(area.Width))
                Dim top As Single
                If l.IsHeader Then
                    top = area.Top : area = New System.Drawing.RectangleF(area.Left, area.Top + sz.Height + 2, area.Width, Math.Max(1, area.Height - sz.Height - 2))
                Else
                    top = area.Bottom - sz.Height : area = New System.Drawing.RectangleF(area.Left, area.Top, area.Width, Math.Max(1, area.Height - sz.Height - 2))
                End If
                If paint Then
                    Using sf As New System.Drawing.StringFormat()
                        sf.Alignment = System.Drawing.StringAlignment.Center
                        g.DrawString(l.Text, lf, System.Drawing.Brushes.Black, New System.Drawing.RectangleF(bounds.Left, top, bounds.Width, sz.Height + 1), sf)
                    End Using
                End If
            Next
            If ctrl.Charts.Count = 0 Then Return
            ' Only the first chart is laid out, drawn and hit-tested, and any further charts in
            ' the collection are ignored. Xceed Chart draws every chart in the control's Charts
            ' collection.
            Dim chart As Xceed.Chart.Core.Chart = ctrl.Charts(0)
            If Not chart.Visible Then Return
            Dim series As New List(Of Xceed.Chart.Core.Series)(chart.Series)

            ' legend at the side it is aligned to
            Dim legend As Xceed.Chart.Core.Legend = If(ctrl.Legends.Count > 0, ctrl.Legends(0), Nothing)
            If legend IsNot Nothing AndAlso legend.Mode <> Xceed.Chart.Core.LegendMode.Disabled AndAlso series.Count > 0 Then
                Dim entries As New List(Of KeyValuePair(Of String, System.Drawing.Color))
                For Each s As Xceed.Chart.Core.Series In series
                    If TypeOf s Is Xceed.Chart.Core.PieSeries Then
                        For i As Integer = 0 To s.Values.Count - 1
                            entries.Add(New KeyValuePair(Of String, System.Drawing.Color)(If(i < s.Labels.Count, Convert.ToString(s.Labels(i)), CStr(i + 1)), PieColor(s, i)))
                        Next
                    Else
                        entries.Add(New KeyValuePair(Of String, System.Drawing.Color)(s.Name, s.DrawColor))
                    End If
                Next
                Dim w As Single = 0
                For Each e As KeyValuePair(Of String, System.Drawing.Color) In entries
                    w = Math.Max(w, g.MeasureString(e.Key, font).Width)
                Next
                w = Math.Min(w + 20, area.Width / 3)
                Dim onLeft As Boolean = legend.HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Left
                Dim lx As Single = If(onLeft, area.Left + 2, area.Right - w)
                Dim ly As Single = area.Top + 4
                If paint Then
                    If legend.Header.Text <> "" Then g.DrawString(legend.Header.Text, font, System.Drawing.Brushes.Black, lx, ly) : ly += font.Height
                    For Each e As KeyValuePair(Of String, System.Drawing.Color) In entries
                        Using b As New System.Drawing.SolidBrush(e.Value)
                            g.FillRectangle(b, lx, ly + 2, 10, 10)
                        End Using
                        g.DrawString(e.Key, font, System.Drawing.Brushes.Black, lx + 14, ly)
                        ly += font.Height + 2
                    Next
                    If legend.Footer.Text <> "" Then g.DrawString(legend.Footer.Text, font, System.Drawing.Brushes.Black, lx, ly)
                End If
                area = New System.Drawing.RectangleF(If(onLeft, area.Left + w + 4, area.Left), area.Top, Math.Max(1, area.Width - w - 4), area.Height)
            End If
            area.Inflate(-6, -6)
            If area.Width < 10 OrElse area.Height < 10 Then Return

            ' a pie takes the whole area
            Dim pie As Xceed.Chart.Core.Series = series.Find(Function(s) TypeOf s Is Xceed.Chart.Core.PieSeries)
            If pie IsNot Nothing Then
                DrawPie(g, pie, area, regions, paint, font)
                Return
            End If

            ' value range
            Dim minV As Double = 0, maxV As Double = 0, d As Double
            Dim n As Integer = 0
            For Each s As Xceed.Chart.Core.Series In series
                n = Math.Max(n, s.Values.Count)
                For Each v As Object In s.Values
                    If ToDouble(v, d) Then minV = Math.Min(minV, d) : maxV = Math.Max(maxV, d)
                Next
            Next
            If maxV = minV Then maxV = minV + 1
            ' Only the primary X and Y axes are drawn. Custom axes and each series' DisplayedAxes
            ' are stored and saved but take no part in the plot.
            Dim yAxis As Xceed.Chart.Core.Axis = chart.Axis(Xceed.Chart.Core.StandardAxis.PrimaryY)
            Dim xAxis As Xceed.Chart.Core.Axis = chart.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX)
            Dim yTextW As Single = 0
            For i As Integer = 0 To 4
                yTextW = Math.Max(yTextW, g.MeasureString(yAxis.ValueFormatting.FormatValue(minV + (maxV - minV) * i / 4), font).Width + 4)
            Next
            yTextW = Math.Min(yTextW, area.Width / 3)
            Dim plot As New System.Drawing.RectangleF(area.Left + yTextW, area.Top, Math.Max(1, area.Width - yTextW), Math.Max(1, area.Height - font.Height * 2 - 4))
            If xAxis.Title <> "" Then plot.Height = Math.Max(1, plot.Height - font.Height)
            ' Values are always mapped linearly between minV and maxV, whatever the Y axis
            ' ScaleMode is. Xceed Chart honours modes such as a logarithmic scale.
            Dim yOf As Func(Of Double, Single) = Function(v) CSng(plot.Bottom - (v - minV) / (maxV - minV) * plot.Height)

            ' axes
            regions.Add(New HitRegion With {.Bounds = New System.Drawing.RectangleF(area.Left, plot.Top, yTextW, plot.Height), .Element = 2, .Index = -1})
            regions.Add(New HitRegion With {.Bounds = New System.Drawing.RectangleF(plot.Left, plot.Bottom, plot.Width, area.Bottom - plot.Bottom), .Element = 2, .Index = -1})
            If paint Then
                g.DrawLine(System.Drawing.Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom)
                g.DrawLine(System.Drawing.Pens.Black, plot.Left, yOf(0), plot.Right, yOf(0))
                For i As Integer = 0 To 4
                    Dim v As Double = minV + (maxV - minV) * i / 4
                    Dim t As String = yAxis.ValueFormatting.FormatValue(v)
                    g.DrawString(t, font, System.Drawing.Brushes.Black, plot.Left - g.MeasureString(t, font).Width - 2, yOf(v) - font.Height / 2.0!)
                Next
                If yAxis.Title <> "" Then g.DrawString(yAxis.Title, font, System.Drawing.Brushes.Black, area.Left, area.Top)
                If xAxis.Title <> "" Then g.DrawString(xAxis.Title, font, System.Drawing.Brushes.Black, plot.Left + plot.Width / 2 - g.MeasureString(xAxis.Title, font).Width / 2, area.Bottom - font.Height)
            End If
            If n = 0 Then Return

            ' category labels: the X axis labels if set, else the first series' labels
            Dim cats As New List(Of String)
            If xAxis.Labels.Count > 0 Then
                cats.AddRange(xAxis.Labels)
            ElseIf series.Count > 0 Then
                For Each o As Object In series(0).Labels
                    cats.Add(Convert.ToString(o))
                Next
            End If
            Dim slot As Single = plot.Width / n
            If paint Then
                Dim every As Integer = Math.Max(1, CInt(Math.Ceiling(n * font.Height * 3 / Math.Max(1, plot.Width))))
                For i As Integer = 0 To Math.Min(n, cats.Count) - 1 Step every
                    Dim t As String = cats(i)
                    g.DrawString(t, font, System.Drawing.Brushes.Black, plot.Left + slot * (i + 0.5!) - g.MeasureString(t, font).Width / 2, plot.Bottom + 2)
                Next
            End If

            Dim bars As List(Of Xceed.Chart.Core.Series) = series.FindAll(Function(s) TypeOf s Is Xceed.Chart.Core.BarSeries)
            For Each s As Xceed.Chart.Core.Series In series
                Dim color As System.Drawing.Color = s.DrawColor
                Using brush As New System.Drawing.SolidBrush(color), pen As New System.Drawing.Pen(color, 2)
                    If TypeOf s Is Xceed.Chart.Core.BarSeries Then
                        Dim k As Integer = bars.IndexOf(s)
                        Dim bw As Single = slot * Math.Max(10, Math.Min(100, s.WidthPercent)) / 100.0! / bars.Count
                        For i As Integer = 0 To s.Values.Count - 1
                            If Not ToDouble(s.Values(i), d) Then Continue For
                            Dim x0 As Single = plot.Left + slot * i + (slot - bw * bars.Count) / 2 + bw * k
                            Dim y0 As Single = Math.Min(yOf(d), yOf(0)), y1 As Single = Math.Max(yOf(d), yOf(0))
                            Dim r As New System.Drawing.RectangleF(x0, y0, Math.Max(1, bw), Math.Max(1, y1 - y0))
                            If paint Then g.FillRectangle(brush, r) : g.DrawRectangle(System.Drawing.Pens.Black, r.X, r.Y, r.Width, r.Height)
                            regions.Add(New HitRegion With {.Bounds = r, .Element = 1, .Series = s, .Index = i})
                        Next
                    Else
                        Dim pts As New List(Of System.Drawing.PointF)
                        For i As Integer = 0 To s.Values.Count - 1
                            If Not ToDouble(s.Values(i), d) Then Continue For
                            ' Points sit at the centre of the slot for their index even when
                            ' UseXValues is set, so XValues never move them. Xceed Chart plots
                            ' such series against their X values.
                            Dim p As New System.Drawing.PointF(plot.Left + slot * (i + 0.5!), yOf(d))
                            pts.Add(p)
                            Dim rad As Single = 4
                            If TypeOf s Is Xceed.Chart.Core.BubbleSeries AndAlso i < s.Sizes.Count Then
                                Dim sz As Double
                                If ToDouble(s.Sizes(i), sz) Then rad = CSng(Math.Max(s.MinSize, Math.Min(s.MaxSize, sz)))
                            End If
                            Dim r As New System.Drawing.RectangleF(p.X - rad, p.Y - rad, rad * 2, rad * 2)
                            If paint AndAlso (TypeOf s Is Xceed.Chart.Core.PointSeries OrElse TypeOf s Is Xceed.Chart.Core.BubbleSeries OrElse s.Markers.Visible) Then g.FillEllipse(brush, r)
                            regions.Add(New HitRegion With {.Bounds = r, .Element = 1, .Series = s, .Index = i})
                        Next
                        If paint AndAlso pts.Count > 1 Then
                            If TypeOf s Is Xceed.Chart.Core.AreaSeries Then
                                Dim poly As New List(Of System.Drawing.PointF)(pts)
                                poly.Add(New System.Drawing.PointF(pts(pts.Count - 1).X, yOf(0)))
                                poly.Add(New System.Drawing.PointF(pts(0).X, yOf(0)))
                                Using ab As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(160, color))
                                    g.FillPolygon(ab, poly.ToArray())
                                End Using
                            ElseIf TypeOf s Is Xceed.Chart.Core.LineSeries Then
                                g.DrawLines(pen, pts.ToArray())
                            End If
                        End If
                    End If
                    If paint AndAlso s.DataLabels.Mode <> Xceed.Chart.Core.DataLabelsMode.None Then
                        Dim every As Integer = Math.Max(1, CInt(s.DataLabels.DrawEvery))
                        For i As Integer = 0 To s.Values.Count - 1 Step every
                            If Not ToDouble(s.Values(i), d) Then Continue For
                            ' DataLabels.Format is not applied here. Labels show either the series
                            ' name or the value formatted by the Y axis, whereas Xceed Chart
                            ' builds the label text from that format string.
                            Dim t As String = If(s.DataLabels.Mode = Xceed.Chart.Core.DataLabelsMode.SeriesName, s.Name, yAxis.ValueFormatting.FormatValue(d))
                            g.DrawString(t, font, System.Drawing.Brushes.Black, plot.Left + slot * (i + 0.5!) - g.MeasureString(t, font).Width / 2, yOf(d) - font.Height - 2)
                        Next
                    End If
                End Using
            Next
        End Sub

        Private Shared Function PieColor(s As Xceed.Chart.Core.Series, i As Integer) As System.Drawing.Color
            Dim fills As List(Of Xceed.Chart.Standard.FillEffect) = s.Appearance.FillEffects.Items
            If fills.Count > 0 Then Return fills(i Mod fills.Count).Color
            Return Xceed.Chart.Core.Chart_Series.Palette(i Mod Xceed.Chart.Core.Chart_Series.Palette.Length)
        End Function

        Private Shared Sub DrawPie(g As System.Drawing.Graphics, s As Xceed.Chart.Core.Series, area As System.Drawing.RectangleF, regions As List(Of HitRegion), paint As Boolean, font As System.Drawing.Font)
            Dim total As Double = 0, d As Double
            For Each v As Object In s.Values
                If ToDouble(v, d) AndAlso d > 0 Then total += d
            Next
            If total <= 0 Then Return
            Dim size As Single = Math.Min(area.Width, area.Height) - 20
            If size < 4 Then Return
            Dim circle As New System.Drawing.RectangleF(area.Left + (area.Width - size) / 2, area.Top + (area.Height - size) / 2, size, size)
            Dim angle As Single = s.BeginAngle
            For i As Integer = 0 To s.Values.Count - 1
                If Not ToDouble(s.Values(i), d) OrElse d <= 0 Then Continue For
                Dim sweep As Single = CSng(d / total * 360)
                Dim r As System.Drawing.RectangleF = circle
                Dim det As Double
                If i < s.Detachments.Count AndAlso ToDouble(s.Detachments(i), det) AndAlso det <> 0 Then
                    Dim mid As Double = (angle + sweep / 2) * Math.PI / 180
                    r.Offset(CSng(Math.Cos(mid) * det), CSng(Math.Sin(mid) * det))
                End If
                If paint Then
                    Using b As New System.Drawing.SolidBrush(PieColor(s, i))
                        g.FillPie(b, r.X, r.Y, r.Width, r.Height, angle, sweep)
                    End Using
                    g.DrawPie(System.Drawing.Pens.Black, r.X, r.Y, r.Width, r.Height, angle, sweep)
                End If
                regions.Add(New HitRegion With {.Bounds = r, .Element = 1, .Series = s, .Index = i, .IsSlice = True, .StartAngle = angle, .Sweep = sweep})
                angle += sweep
            Next
        End Sub
    End Class

    ''' <summary>The saved chart (.xcf or .xml): the model's charts, series values and labels, axes, legend and labels as XML.</summary>
    Friend NotInheritable Class StateXml
        Private Sub New()
        End Sub

        Private Shared ReadOnly Inv As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        Private Shared Sub WriteValues(doc As System.Xml.XmlDocument, parent As System.Xml.XmlElement, name As String, values As Xceed.Chart.Core.DataSeries)
            Dim list As System.Xml.XmlElement = doc.CreateElement(name)
            For Each v As Object In values
                Dim e As System.Xml.XmlElement = doc.CreateElement("v")
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    e.SetAttribute("t", "null")
                ElseIf TypeOf v Is String Then
                    e.SetAttribute("t", "s") : e.InnerText = CStr(v)
                ElseIf TypeOf v Is DateTime Then
                    e.SetAttribute("t", "d") : e.InnerText = CDate(v).ToString("o", Inv)
                Else
                    Dim d As Double
                    If Renderer.ToDouble(v, d) Then
                        e.SetAttribute("t", "n") : e.InnerText = d.ToString("R", Inv)
                    Else
                        e.SetAttribute("t", "s") : e.InnerText = Convert.ToString(v, Inv)
                    End If
                End If
                list.AppendChild(e)
            Next
            parent.AppendChild(list)
        End Sub

        Private Shared Sub ReadValues(parent As System.Xml.XmlElement, name As String, values As Xceed.Chart.Core.DataSeries)
            values.Clear()
            Dim list As System.Xml.XmlElement = CType(parent.SelectSingleNode(name), System.Xml.XmlElement)
            If list Is Nothing Then Return
            For Each e As System.Xml.XmlElement In list.SelectNodes("v")
                Select Case e.GetAttribute("t")
                    Case "null" : values.Add(DBNull.Value)
                    Case "n" : values.Add(Double.Parse(e.InnerText, Inv))
                    Case "d" : values.Add(DateTime.Parse(e.InnerText, Inv, System.Globalization.DateTimeStyles.RoundtripKind))
                    Case Else : values.Add(e.InnerText)
                End Select
            Next
        End Sub

        Private Shared Function ColorText(c As System.Drawing.Color) As String
            Return c.ToArgb().ToString(Inv)
        End Function

        Private Shared Function ColorOf(e As System.Xml.XmlElement, name As String, fallback As System.Drawing.Color) As System.Drawing.Color
            Dim t As String = e.GetAttribute(name)
            If t = "" Then Return fallback
            Return System.Drawing.Color.FromArgb(Integer.Parse(t, Inv))
        End Function

        Friend Shared Function Write(ctrl As ChartControl) As System.Xml.XmlDocument
            Dim doc As New System.Xml.XmlDocument()
            Dim root As System.Xml.XmlElement = doc.CreateElement("XceedChartState")
            doc.AppendChild(root)
            root.SetAttribute("background", ColorText(ctrl.Background.FillEffect.Color))
            For Each l As Xceed.Chart.Standard.ChartLabel In ctrl.Labels
                Dim e As System.Xml.XmlElement = doc.CreateElement("label")
                e.SetAttribute("header", If(l.IsHeader, "1", "0"))
                e.SetAttribute("hmargin", l.HorizontalMargin.ToString(Inv))
                e.SetAttribute("vmargin", l.VerticalMargin.ToString(Inv))
                e.SetAttribute("orientation", l.TextProps.Orientation.ToString(Inv))
                e.SetAttribute("backplane", If(l.TextProps.Backplane.Visible, "1", "0"))
                e.InnerText = l.Text
                root.AppendChild(e)
            Next
            For i As Integer = 0 To ctrl.Legends.Count - 1
                Dim lg As Xceed.Chart.Core.Legend = ctrl.Legends(i)
                Dim e As System.Xml.XmlElement = doc.CreateElement("legend")
                e.SetAttribute("mode", CInt(lg.Mode).ToString(Inv))
                e.SetAttribute("style", lg.PredefinedStyle.ToString(Inv))
                e.SetAttribute("header", lg.Header.Text)
                e.SetAttribute("footer", lg.Footer.Text)
                e.SetAttribute("hmargin", lg.HorizontalMargin.ToString(Inv))
                e.SetAttribute("vmargin", lg.VerticalMargin.ToString(Inv))
                root.AppendChild(e)
            Next
            For Each ch As Xceed.Chart.Core.Chart In ctrl.Charts
                Dim ce As System.Xml.XmlElement = doc.CreateElement("chart")
                ce.SetAttribute("width", ch.Width.ToString("R", Inv))
                ce.SetAttribute("height", ch.Height.ToString("R", Inv))
                ce.SetAttribute("style", CInt(ch.PredefinedChartStyle).ToString(Inv))
                ce.SetAttribute("visible", If(ch.Visible, "1", "0"))
                For Each a As Xceed.Chart.Core.Axis In ch.Axes
                    Dim ae As System.Xml.XmlElement = doc.CreateElement("axis")
                    ae.SetAttribute("id", a.AxisId.ToString(Inv))
                    ae.SetAttribute("title", a.Title)
                    ae.SetAttribute("visible", If(a.Visible, "1", "0"))
                    ae.SetAttribute("scale", CInt(a.ScaleMode).ToString(Inv))
                    ae.SetAttribute("position", CInt(a.PredefinedPosition).ToString(Inv))
                    ae.SetAttribute("offset", a.PositionOffset.ToString("R", Inv))
                    ae.SetAttribute("format", CInt(a.ValueFormatting.Format).ToString(Inv))
                    ae.SetAttribute("customformat", a.ValueFormatting.CustomFormat)
                    ae.SetAttribute("layout", a.TextLayout.ToString(Inv))
                    For Each t As String In a.Labels
                        Dim le As System.Xml.XmlElement = doc.CreateElement("l")
                        le.InnerText = t
                        ae.AppendChild(le)
                    Next
                    ce.AppendChild(ae)
                Next
                For Each s As Xceed.Chart.Core.Series In ch.Series
                    Dim se As System.Xml.XmlElement = doc.CreateElement("series")
                    se.SetAttribute("type", TypeName(s))
                    se.SetAttribute("name", s.Name)
                    se.SetAttribute("color", ColorText(s.DrawColor))
                    Dim ax As New List(Of String)
                    For Each id As Integer In s.DisplayedAxes
                        ax.Add(id.ToString(Inv))
                    Next
                    se.SetAttribute("axes", String.Join(",", ax))
                    se.SetAttribute("datalabels", CInt(s.DataLabels.Mode).ToString(Inv))
                    se.SetAttribute("labelformat", s.DataLabels.Format)
                    se.SetAttribute("legendformat", s.Legend.Format)
                    se.SetAttribute("usex", If(s.UseXValues, "1", "0"))
                    se.SetAttribute("usez", If(s.UseZValues, "1", "0"))
                    WriteValues(doc, se, "values", s.Values)
                    WriteValues(doc, se, "labels", s.Labels)
                    WriteValues(doc, se, "xvalues", s.XValues)
                    WriteValues(doc, se, "zvalues", s.ZValues)
                    WriteValues(doc, se, "sizes", s.Sizes)
                    WriteValues(doc, se, "detachments", s.Detachments)
                    ce.AppendChild(se)
                Next
                root.AppendChild(ce)
            Next
            Return doc
        End Function

        Private Shared Function IntAttr(e As System.Xml.XmlElement, name As String, fallback As Integer) As Integer
            Dim v As Integer
            If Integer.TryParse(e.GetAttribute(name), System.Globalization.NumberStyles.Integer, Inv, v) Then Return v
            Return fallback
        End Function

        Private Shared Function DblAttr(e As System.Xml.XmlElement, name As String, fallback As Double) As Double
            Dim v As Double
            If Double.TryParse(e.GetAttribute(name), System.Globalization.NumberStyles.Float, Inv, v) Then Return v
            Return fallback
        End Function

        Friend Shared Sub Read(ctrl As ChartControl, doc As System.Xml.XmlDocument)
            Dim root As System.Xml.XmlElement = doc.DocumentElement
            If root Is Nothing OrElse root.Name <> "XceedChartState" Then Throw New System.IO.InvalidDataException("Not a chart state file")
            ctrl.Background.FillEffect.Color = ColorOf(root, "background", ctrl.Background.FillEffect.Color)
            ctrl.Labels.Clear()
            For Each e As System.Xml.XmlElement In root.SelectNodes("label")
                Dim l As Xceed.Chart.Standard.ChartLabel = ctrl.Labels.AddLabel(e.InnerText, e.GetAttribute("header") = "1")
                l.HorizontalMargin = IntAttr(e, "hmargin", l.HorizontalMargin)
                l.VerticalMargin = IntAttr(e, "vmargin", l.VerticalMargin)
                l.TextProps.Orientation = IntAttr(e, "orientation", 0)
                l.TextProps.Backplane.Visible = e.GetAttribute("backplane") = "1"
            Next
            Dim li As Integer = 0
            For Each e As System.Xml.XmlElement In root.SelectNodes("legend")
                ' Legends in the file beyond those the control already has are dropped, because no
                ' new legends are created when loading.
                If li >= ctrl.Legends.Count Then Exit For
                Dim lg As Xceed.Chart.Core.Legend = ctrl.Legends(li)
                lg.Mode = CType(IntAttr(e, "mode", CInt(lg.Mode)), Xceed.Chart.Core.LegendMode)
                lg.SetPredefinedLegendStyle(IntAttr(e, "style", 0))
                lg.Header.Text = e.GetAttribute("header")
                lg.Footer.Text = e.GetAttribute("footer")
                lg.HorizontalMargin = IntAttr(e, "hmargin", lg.HorizontalMargin)
                lg.VerticalMargin = IntAttr(e, "vmargin", lg.VerticalMargin)
                li += 1
            Next
            Dim charts As New List(Of Xceed.Chart.Core.Chart)
            For Each ce As System.Xml.XmlElement In root.SelectNodes("chart")
                Dim ch As New Xceed.Chart.Core.Chart()
                ch.Width = DblAttr(ce, "width", ch.Width)
                ch.Height = DblAttr(ce, "height", ch.Height)
                ch.PredefinedChartStyle = CType(IntAttr(ce, "style", 0), Xceed.Chart.Core.PredefinedChartStyle)
                ch.Visible = ce.GetAttribute("visible") <> "0"
                For Each ae As System.Xml.XmlElement In ce.SelectNodes("axis")
                    Dim id As Integer = IntAttr(ae, "id", 0)
                    Dim pos As Xceed.Chart.Core.AxisPredefinedPosition = CType(IntAttr(ae, "position", 0), Xceed.Chart.Core.AxisPredefinedPosition)
                    While ch.Axes.Count <= id
                        ' Any axis id missing from the chart is filled in by adding custom Y axes
                        ' until that id exists, whatever the saved axis is.
                        ch.Axes.AddCustomAxis(Xceed.Chart.Core.AxisOrientation.Y, pos)
                    End While
                    Dim a As Xceed.Chart.Core.Axis = ch.Axes(id)
                    a.Title = ae.GetAttribute("title")
                    a.Visible = ae.GetAttribute("visible") <> "0"
                    a.ScaleMode = CType(IntAttr(ae, "scale", CInt(a.ScaleMode)), Xceed.Chart.Core.AxisScaleMode)
                    a.PredefinedPosition = pos
                    a.PositionOffset = DblAttr(ae, "offset", 0)
                    a.ValueFormatting.Format = CType(IntAttr(ae, "format", 0), Xceed.Chart.Utilities.ValueFormat)
                    a.ValueFormatting.CustomFormat = ae.GetAttribute("customformat")
                    a.SetPredefinedTextLayout(IntAttr(ae, "layout", 0))
                    a.Labels.Clear()
                    For Each le As System.Xml.XmlElement In ae.SelectNodes("l")
                        a.Labels.Add(le.InnerText)
                    Next
                Next
                For Each se As System.Xml.XmlElement In ce.SelectNodes("series")
                    Dim t As Xceed.Chart.Core.SeriesType
                    Select Case se.GetAttribute("type")
                        Case "LineSeries" : t = Xceed.Chart.Core.SeriesType.Line
                        Case "AreaSeries" : t = Xceed.Chart.Core.SeriesType.Area
                        Case "PieSeries" : t = Xceed.Chart.Core.SeriesType.Pie
                        Case "PointSeries" : t = Xceed.Chart.Core.SeriesType.Point
                        Case "BubbleSeries" : t = Xceed.Chart.Core.SeriesType.Bubble
                        ' A type name not listed here, such as a series saved from another kind,
                        ' is loaded as a bar series.
                        Case Else : t = Xceed.Chart.Core.SeriesType.Bar
                    End Select
                    Dim s As Xceed.Chart.Core.Series = ch.Series.Add(t)
                    s.Name = se.GetAttribute("name")
                    s.SetDefaultColor(ColorOf(se, "color", s.DrawColor))
                    s.DisplayedAxes.Clear()
                    For Each part As String In se.GetAttribute("axes").Split(","c)
                        Dim id As Integer
                        If Integer.TryParse(part, System.Globalization.NumberStyles.Integer, Inv, id) Then s.DisplayedAxes.Add(id)
                    Next
                    s.DataLabels.Mode = CType(IntAttr(se, "datalabels", 0), Xceed.Chart.Core.DataLabelsMode)
                    s.DataLabels.Format = se.GetAttribute("labelformat")
                    s.Legend.Format = se.GetAttribute("legendformat")
                    s.UseXValues = se.GetAttribute("usex") = "1"
                    s.UseZValues = se.GetAttribute("usez") = "1"
                    ReadValues(se, "values", s.Values)
                    ReadValues(se, "labels", s.Labels)
                    ReadValues(se, "xvalues", s.XValues)
                    ReadValues(se, "zvalues", s.ZValues)
                    ReadValues(se, "sizes", s.Sizes)
                    ReadValues(se, "detachments", s.Detachments)
                Next
                charts.Add(ch)
            Next
            If charts.Count = 0 Then charts.Add(New Xceed.Chart.Core.Chart())
            ctrl.Charts.Reset(charts)
        End Sub
    End Class

End Namespace
