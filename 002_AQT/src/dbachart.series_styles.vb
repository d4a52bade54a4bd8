' Fills the series style controls from the series picked in lstSeries and writes each control
' change back to the chart series, redrawing it with RefreshChart. Load_Series_Info sets
' selected_series and then calls one Set...Controls method, which fills the panel for that series
' kind. It shows only that panel and stacks the apply-all button and the Z axis group beneath it.
' Most handlers act on selected_series, so Load_Series_Info has to run first. The label handlers
' act on selected_seriesL instead and skip their work while TabLoading is set. loading_series is
' True while the controls are being filled, and cmbLineStyle_SelectedIndexChanged checks it so
' that filling the controls does not reset the line depth.
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore
Imports aqtdbinterface

Partial Class dbachart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' loading_series stays True for the whole load, and the Finally block clears it even after an
    ''' early Exit Sub. Of the handlers here, only cmbLineStyle_SelectedIndexChanged checks it. The
    ''' Catch block is empty, so an exception partway through leaves the remaining controls as they
    ''' were.
    ''' </summary>
    Private Sub Load_Series_Info()
        Dim pnlObject As Panel = Nothing
        Dim prev_ax As Boolean
        Try
            pnlObject = Nothing
            loading_series = True
            ' This check comes before the panels are hidden, so with nothing selected the
            ' previously shown panel stays visible.
            If Me.lstSeries.SelectedItem Is Nothing Then Exit Sub

            ' A series at the top cannot move up and one at the bottom cannot move down. For
            ' example, with 3 items and index 2 selected, only btnup stays enabled.
            btnup.Enabled = (lstSeries.SelectedIndex > 0)
            btndown.Enabled = (lstSeries.SelectedIndex < lstSeries.Items.Count - 1)

            ' If the selected item is not an AQTChartSeries, selected_series keeps its earlier
            ' value and the controls show that earlier series.
            If TypeOf (lstSeries.SelectedItem) Is AQTChartSeries Then
                selected_series = CType(lstSeries.SelectedItem, AQTChartSeries)
            End If
            ' All six kind-specific panels are hidden first so that only the one chosen below is
            ' shown.
            PnlBar.Visible = False
            pnlPie.Visible = False
            pnlLine.Visible = False
            pnlPoint.Visible = False
            pnlArea.Visible = False
            pnlbub.Visible = False

            ' Apply-all starts enabled only when the first chart has more than one series. The pie
            ' branch turns it off again.
            btnapplyall.Enabled = (xc.Charts(0).Series.Count > 1)
            If selected_series Is Nothing Then Exit Sub
            If selected_series.Series Is Nothing Then Exit Sub

            Dim ser As Series = selected_series.Series
            Me.cmbseriestype.SelectedItem = chart.GetSeriesType(ser)
            txtstitle.Text = ser.Name

            ' prev_ax is set only for line and point series, and it decides whether the Z axis
            ' group can be shown.
            If TypeOf (ser) Is BarSeries Then
                pnlObject = PnlBar
                Call SetBarControls(CType(ser, BarSeries))
            ElseIf TypeOf (ser) Is LineSeries Then
                pnlObject = pnlLine
                Call SetLineControls(CType(ser, LineSeries))
                prev_ax = True
            ElseIf TypeOf (ser) Is PieSeries Then
                pnlObject = pnlPie
                Call SetPieControls(CType(ser, PieSeries))
                btnapplyall.Enabled = False
            ElseIf TypeOf (ser) Is AreaSeries Then
                pnlObject = pnlArea
                Call SetAreaControls(CType(ser, AreaSeries))
            ElseIf TypeOf (ser) Is PointSeries Then
                ' The Z axis column is preselected only when a column name is stored.
                If chart.ZAxisColName <> "" Then cmbzaxis.SelectedItem = chart.ZAxisColName
                pnlObject = pnlPoint
                Call SetPointControls(CType(ser, PointSeries))
                prev_ax = True
            ElseIf TypeOf (ser) Is BubbleSeries Then
                pnlObject = pnlbub
                Call SetBubbleControls(CType(ser, BubbleSeries))
            End If

            ' The chosen panel is moved onto tp3 directly below gpbseries with the same left edge
            ' and width, and the apply-all button goes below it. If the series matched none of the
            ' six kinds, no panel is placed and btnapplyall keeps its old position.
            If pnlObject Is Nothing = False Then
                pnlObject.Visible = True
                pnlObject.Width = gpbseries.Width
                pnlObject.Top = AfterControl(Me.gpbseries)
                pnlObject.Left = Me.gpbseries.Left
                pnlObject.Parent = Me.tp3
                btnapplyall.Top = AfterControl(pnlObject)
            End If

            Dim prev_obj As Control
            ' The Z axis group goes below the apply-all button when there are several series,
            ' otherwise below the panel, and below gpbseries when there is no panel.
            If lstSeries.Items.Count > 1 Then
                btnapplyall.Visible = True
                prev_obj = btnapplyall
            Else
                btnapplyall.Visible = False
                prev_obj = pnlObject
            End If
            If prev_obj Is Nothing Then prev_obj = Me.gpbseries
            gbpZAxis.Top = AfterControl(prev_obj)
            gbpZAxis.Width = gpbseries.Width
            gbpZAxis.Left = gpbseries.Left
            ' The Z axis group is visible only when chart(xc) is true and the series is a line or
            ' point series.
            gbpZAxis.Visible = chart(xc) And prev_ax

            chkdatanull.Checked = selected_series.ShowNulls
            chkdataavg.Checked = selected_series.AverageNulls

            chkshadow.Checked = selected_series.has_shadow()

            SetTbSeriesChk(GetChartType())
            ' An AxisId above 6 is treated as an additional axis, and chkSecondAxis then shows
            ' whether that axis sits at TopRight. If GetAxisForSeries returns Nothing,
            ' chkSecondAxis keeps its previous state.
            If selected_series.AxisId > 6 Then
                chkAdditionalAxis.Checked = True
                Dim ax As Axis = selected_series.GetAxisForSeries(xc.Charts(0))
                If ax Is Nothing = False Then
                    chkSecondAxis.Checked = ax.PredefinedPosition = AxisPredefinedPosition.TopRight
                End If
            Else
                chkSecondAxis.Checked = selected_series.Series.IsDisplayedOnAxis(StandardAxis.SecondaryY)
                chkAdditionalAxis.Checked = False
            End If

            chkscumm.Checked = selected_series.cummulative

        Catch ex As Exception

        Finally
            loading_series = False
        End Try

    End Sub

    ''' <summary>
    ''' Fills the point panel. The Z axis group is enabled only when chart(xc) is true. The style
    ''' combo index is the PointStyle enum value, so the combo items must follow the enum order. The
    ''' size is scaled by 10 for the scrollbar: a size of 2.5 gives 25. A value outside the
    ''' scrollbar range throws, and the error is reported.
    ''' </summary>
    Private Sub SetPointControls(point As PointSeries)
        Try
            If point Is Nothing Then Exit Sub

            If chart(xc) Then
                gbpZAxis.Enabled = True
            Else
                gbpZAxis.Enabled = False
            End If

            cmbPointType.SelectedIndex = CType(point.PointStyle, Integer)
            hsbPointsSize.Value = CInt(point.Size * 10)
        Catch ex As Exception
            err_msg_simple("dbachart > SetPointControls: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The bubble sizes are scaled by 10 inside their own Try, so an out-of-range size does not
    ''' stop the style and the size column from loading. For example, a MinSize of 1.2 gives 12.
    ''' </summary>
    Private Sub SetBubbleControls(bubb As BubbleSeries)
        Try
            If bubb Is Nothing Then Exit Sub
            Try
                hsbubmin.Value = CInt(bubb.MinSize * 10)
                hsbubmax.Value = CInt(bubb.MaxSize * 10)
            Catch ex As Exception

            End Try

            cmbbub.SelectedIndex = CType(bubb.BubbleStyle, Integer)
            ' This reads selected_series, so it relies on Load_Series_Info having set it before
            ' this call.
            loadcols(cmbbubsizze, selected_series.bubble_sizecol)

        Catch ex As Exception
            err_msg_simple("dbachart > SetBubbleControls: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' The depth scrollbar is filled only when chart(xc) is true. Otherwise it is disabled and
    ''' keeps whatever value it last showed.
    ''' </summary>
    Private Sub SetAreaControls(area As AreaSeries)
        Try
            If area Is Nothing Then Exit Sub
            If chart(xc) Then
                Me.hsbAreaDepth.Enabled = True
                Me.hsbAreaDepth.Value = area.DepthPercent
            Else
                Me.hsbAreaDepth.Enabled = False

            End If
            chkAreaDropLines.Checked = area.DropLines

        Catch ex As Exception
            err_msg_simple("dbachart > SetAreaControls: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' The bar style index is the BarStyle enum value. Width and depth percents go to the
    ''' scrollbars unscaled, and depth is editable only when chart(xc) is true.
    ''' </summary>
    Private Sub SetBarControls(bar As BarSeries)
        Try
            If bar Is Nothing Then Exit Sub
            Me.cmbBarStyle.SelectedIndex = CType(bar.BarStyle, Integer)
            Me.hsbBarWidth.Value = bar.WidthPercent
            If chart(xc) Then
                Me.hsbDepth.Enabled = True
                Me.hsbDepth.Value = bar.DepthPercent
            Else
                Me.hsbDepth.Enabled = False

            End If

        Catch ex As Exception
            err_msg_simple("dbachart > SetBarControls: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' There is no Nothing check here, so a Nothing argument raises an exception that is caught and
    ''' reported. The begin angle is copied to the rotate scrollbar unscaled.
    ''' </summary>
    Private Sub SetPieControls(pie As PieSeries)
        Try
            Me.cmbPieStyle.SelectedIndex = CType(pie.PieStyle, Integer)
            Me.hsbRotatePie.Value = pie.BeginAngle
        Catch ex As Exception
            err_msg_simple("dbachart > SetBarControls: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the line panel and then redraws. The two branches differ in which styles disable depth
    ''' and fill: when chart(xc) is true only Line2D disables them, otherwise both Line2D and Line3D
    ''' do. The border width is scaled by 10, so 1.5 gives 15.
    ''' </summary>
    Private Sub SetLineControls(line As LineSeries)

        Try
            If chart(xc) Then
                Me.hsbLineDepth.Enabled = True
                Me.cmbLineStyle.Enabled = True
                cmbLineStyle.SelectedIndex = CType(line.LineStyle, Integer)
                hsbLineDepth.Value = line.DepthPercent
                hsbBorderWidth.Value = line.LineBorder.Width * 10
                Me.btnLineFill.Enabled = True
                If line.LineStyle = LineSeriesStyle.Line2D Then
                    Me.hsbLineDepth.Enabled = False
                    Me.btnLineFill.Enabled = False
                End If
            Else
                cmbLineStyle.SelectedIndex = CType(line.LineStyle, Integer)
                hsbLineDepth.Value = line.DepthPercent
                hsbBorderWidth.Value = line.LineBorder.Width * 10
                Me.hsbLineDepth.Enabled = True
                Me.cmbLineStyle.Enabled = True
                Me.btnLineFill.Enabled = True
                If line.LineStyle = LineSeriesStyle.Line2D Or line.LineStyle = LineSeriesStyle.Line3D Then
                    Me.hsbLineDepth.Enabled = False
                    Me.btnLineFill.Enabled = False
                End If
            End If
            Me.chkShowPoints.Checked = line.Markers.Visible
            Me.cmbPointStyle.SelectedIndex = CType(line.Markers.Style, Integer)
            ' The marker height is scaled by 20, the inverse of hsbPointStyle_Scroll: a height of
            ' 0.4 gives 8.
            Me.hsbPointStyle.Value = CType(line.Markers.Height * 20, Integer)
            Call RefreshChart()
        Catch ex As Exception
            err_msg_simple("dbachart > SetBarControls: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Resets the label controls to defaults: label shown, alignment index 1, label number 1 and
    ''' the first display choice. Each assignment that changes a value raises its handler, and those
    ''' handlers skip their work while TabLoading is set.
    ''' </summary>
    Private Sub SetLabels()
        Try
            Me.chkShowLabel.Checked = True
            Me.cmbAlignment.Enabled = True
            Me.cmbAlignment.SelectedIndex = 1
            txtlabelNum.Enabled = True
            txtlabelNum.Text = CType(1, String)
            cmbLabelDisplay.SelectedIndex = 0

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a display choice exists, then calls the format and show-label handlers directly
    ''' with Nothing arguments. This way selected_seriesL gets its label format and mode even when
    ''' no selection change raised the events.
    ''' </summary>
    Private Sub DisplayLabels()
        Try
            Me.cmbLabelDisplay.Enabled = True
            If cmbLabelDisplay.SelectedIndex = -1 Then
                cmbLabelDisplay.SelectedIndex = 0
                cmbLabelDisplay_SelectedIndexChanged(Nothing, Nothing)
            Else
                cmbLabelDisplay_SelectedIndexChanged(Nothing, Nothing)
            End If
            chkShowLabel_CheckedChanged(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' SeriesTitle is stored even when the chart series is Nothing. Otherwise the series name is
    ''' updated and the axis titles for its AxisId are rebuilt. Setting txtstitle in
    ''' Load_Series_Info also runs this and writes the same name back.
    ''' </summary>
    Private Sub txtstitle_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtstitle.TextChanged
        Try
            If Me.selected_series Is Nothing Then Exit Sub
            selected_series.SeriesTitle = txtstitle.Text
            If selected_series.Series Is Nothing Then Exit Sub
            selected_series.Series.Name = txtstitle.Text
            Call chart.SetAxisTitles(xc.Charts(0), False, True, selected_series.AxisId)
            Me.RefreshChart()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The editor is chosen by the SeriesType string: "bar" opens the bar fill, "line" opens the
    ''' line fill and "pie" opens nothing. The chart redraws whatever the editor returns.
    ''' </summary>
    Private Sub comscolor_Click(sender As System.Object, e As System.EventArgs)
        Try
            If Me.selected_series Is Nothing Then Exit Sub
            If selected_series.Series Is Nothing Then Exit Sub
            Select Case selected_series.SeriesType
                Case "bar"
                    Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
                    bar.BarFillEffect.ShowEditor()
                Case "line"
                    Dim line As LineSeries = CType(selected_series.Series, LineSeries)
                    line.LineFillEffect.ShowEditor()
                Case "pie"

            End Select
            Me.RefreshChart()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The vertical alignment is computed before the series checks. Index 0 maps to Bottom, 1 to
    ''' Center and 2 to Top, and any other index leaves the enum's default value. Pie series map the
    ''' same indexes to Inside, Outside and Mixed label modes instead. This handler acts on
    ''' selected_seriesL, not selected_series.
    ''' </summary>
    Private Sub cmbAlignment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAlignment.SelectedIndexChanged
        Dim align As VertAlign
        Try
            If TabLoading Then Exit Sub
            Select Case cmbAlignment.SelectedIndex
                Case 0
                    align = VertAlign.Bottom
                Case 1
                    align = VertAlign.Center
                Case 2
                    align = VertAlign.Top
            End Select
            If Me.selected_seriesL Is Nothing Then Exit Sub
            If selected_seriesL.Series Is Nothing Then Exit Sub
            Select Case selected_seriesL.SeriesType
                Case "pie"
                    Dim pie As PieSeries = CType(selected_seriesL.Series, PieSeries)
                    Select Case cmbAlignment.SelectedIndex
                        Case Is = 0
                            pie.LabelMode = PieLabelMode.Inside
                        Case Is = 1
                            pie.LabelMode = PieLabelMode.Outside
                        Case Is = 2
                            pie.LabelMode = PieLabelMode.Mixed
                    End Select
                Case Else
                    selected_seriesL.Series.DataLabels.VertAlign = align
            End Select
            Me.RefreshChart()
        Catch ex As Exception
            err_msg_simple("dbachart > selectedindexchanged: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' CType of a Nothing series gives Nothing, which the check below handles. A series of another
    ''' kind throws InvalidCastException, which is swallowed. The combo index is cast straight to
    ''' BarStyle.
    ''' </summary>
    Private Sub cmbBarStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBarStyle.SelectedIndexChanged
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
            If bar Is Nothing = False Then
                bar.BarStyle = CType(cmbBarStyle.SelectedIndex, BarStyle)
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The editor's result is ignored and the chart always redraws.
    ''' </summary>
    Private Sub btnBarFill_Click(sender As System.Object, e As System.EventArgs) Handles btnBarFill.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
            If bar Is Nothing = False Then
                bar.BarFillEffect.ShowEditor()
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' As with the fill editor, the chart redraws whether or not the border editor reports a
    ''' change.
    ''' </summary>
    Private Sub btnBarBorder_Click(sender As System.Object, e As System.EventArgs) Handles btnBarBorder.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
            If bar Is Nothing = False Then
                bar.BarBorder.ShowEditor()
            End If

            Me.RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The handler listens to Scroll rather than ValueChanged, so setting Value in SetBarControls
    ''' does not write back to the series.
    ''' </summary>
    Private Sub hsbBarWidth_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles hsbBarWidth.Scroll
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
            If bar Is Nothing = False Then
                bar.WidthPercent = hsbBarWidth.Value
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each style gets a fixed depth: Line2D 0, Line3D 50, Ribbon 10 and Step 10. SetLineControls
    ''' then updates which controls are enabled and redraws, so the chart is refreshed twice.
    ''' </summary>
    Private Sub cmbLineStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLineStyle.SelectedIndexChanged
        Try
            If selected_series Is Nothing Then Exit Sub
            If loading_series Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            Select Case cmbLineStyle.SelectedIndex
                Case Is = 0
                    line.LineStyle = LineSeriesStyle.Line2D
                    line.DepthPercent = 0
                Case Is = 1
                    line.LineStyle = LineSeriesStyle.Line3D
                    line.DepthPercent = 50
                Case Is = 2
                    line.LineStyle = LineSeriesStyle.Ribbon
                    line.DepthPercent = 10
                Case Is = 3
                    line.LineStyle = LineSeriesStyle.Step
                    line.DepthPercent = 10
            End Select
            Call SetLineControls(line)
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This works only for a line series. Any other kind fails the cast and the exception is
    ''' swallowed.
    ''' </summary>
    Private Sub btnLineFill_Click(sender As System.Object, e As System.EventArgs) Handles btnLineFill.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                line.LineFillEffect.ShowEditor()
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The depth is kept at 1 or more: a scrollbar value of 0 stores 1.
    ''' </summary>
    Private Sub hsbLineDepth_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles hsbLineDepth.Scroll
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                If hsbLineDepth.Value < 1 Then
                    line.DepthPercent = 1
                Else
                    line.DepthPercent = hsbLineDepth.Value
                End If
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The marker fill editor redraws the chart only when it returns True.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnPointcolor.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                If line.Markers.FillEffect.ShowEditor() Then
                    Me.RefreshChart()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The marker border editor also redraws only when it returns True.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btnPointBorder.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                If line.Markers.Border.ShowEditor() Then
                    Me.RefreshChart()
                End If

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Height and width both get the scrollbar value divided by 20, so 30 gives markers of 1.5 by
    ''' 1.5.
    ''' </summary>
    Private Sub hsbPointStyle_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles hsbPointStyle.Scroll
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                line.Markers.Height = CType(hsbPointStyle.Value / 20, Single)
                line.Markers.Width = CType(hsbPointStyle.Value / 20, Single)
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The combo index is cast straight to PointStyle, so the items must follow that enum's order.
    ''' </summary>
    Private Sub cmbPointStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPointStyle.SelectedIndexChanged
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                line.Markers.Style = CType(cmbPointStyle.SelectedIndex, PointStyle)
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The marker controls follow the checkbox. If the series is not a line series, the failed cast
    ''' skips the enabling lines. If there is no series at all, CType gives Nothing and the lines
    ''' still run.
    ''' </summary>
    Private Sub chkShowPoints_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkShowPoints.CheckedChanged
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                line.Markers.Visible = chkShowPoints.Checked
            End If
            btnPointBorder.Enabled = chkShowPoints.Checked
            btnPointcolor.Enabled = chkShowPoints.Checked
            hsbPointStyle.Enabled = chkShowPoints.Checked
            Me.cmbPointStyle.Enabled = chkShowPoints.Checked
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The bar depth percent is copied from the scrollbar unscaled.
    ''' </summary>
    Private Sub hsbDepth_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles hsbDepth.Scroll
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bar As BarSeries = CType(selected_series.Series, BarSeries)
            If bar Is Nothing = False Then
                bar.DepthPercent = hsbDepth.Value
            End If
            Me.RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The line border editor redraws only when it returns True.
    ''' </summary>
    Private Sub btnBorder_Click(sender As System.Object, e As System.EventArgs) Handles btnBorder.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim line As LineSeries = CType(selected_series.Series, LineSeries)
            If line Is Nothing = False Then
                If line.LineBorder.ShowEditor() Then RefreshChart()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When checked, the labels switch to SeriesName mode and the chosen format is reapplied. When
    ''' unchecked, the mode becomes None. The label controls are enabled or disabled even when there
    ''' is no selected_seriesL.
    ''' </summary>
    Private Sub chkShowLabel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkShowLabel.CheckedChanged
        Try
            If TabLoading Then Exit Sub
            Dim pieviz As Boolean = True
            If selected_seriesL Is Nothing = False Then
                Dim ser As Series = selected_seriesL.Series
                If ser Is Nothing = False Then
                    If chkShowLabel.Checked = True Then
                        ser.DataLabels.Mode = DataLabelsMode.SeriesName
                        cmbLabelDisplay_SelectedIndexChanged(Nothing, Nothing)
                    Else
                        ser.DataLabels.Mode = DataLabelsMode.None
                    End If
                    RefreshChart()
                End If
            End If


            If chkShowLabel.Checked Then
                Me.cmbAlignment.Enabled = True
                Me.txtlabelNum.Enabled = True
                Me.cmbLabelDisplay.Enabled = True
                Me.cmbLabelDisplay2.Enabled = True

            Else
                Me.cmbAlignment.Enabled = False
                Me.txtlabelNum.Enabled = False
                Me.cmbLabelDisplay.Enabled = False
                Me.cmbLabelDisplay2.Enabled = False
            End If

        Catch ex As Exception

            err_msg_simple("dbachart > chkShowLabel_CheckedChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The combo index is cast straight to PieStyle, and the chart redraws only when a pie series
    ''' is present.
    ''' </summary>
    Private Sub cmbPieStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPieStyle.SelectedIndexChanged
        Try
            If selected_series Is Nothing Then Exit Sub
            If selected_series.Series Is Nothing Then Exit Sub
            Dim ser As PieSeries = CType(selected_series.Series, PieSeries)
            If ser Is Nothing = False Then
                ser.PieStyle = CType(cmbPieStyle.SelectedIndex, PieStyle)
                Me.RefreshChart()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This has no Handles clause, so it runs only if it is wired elsewhere.
    ''' </summary>
    Private Sub btnPieFill_Click(sender As System.Object, e As System.EventArgs)
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim ser As PieSeries = CType(selected_series.Series, PieSeries)
            If ser Is Nothing = False Then
                ser.PieFillEffect.ShowEditor()
                Me.RefreshChart()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both display combos, and the format is always built from both of them.
    ''' </summary>
    Private Sub cmbLabelDisplay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLabelDisplay2.SelectedIndexChanged, cmbLabelDisplay.SelectedIndexChanged
        Try
            If TabLoading Then Exit Sub
            If selected_seriesL Is Nothing = False Then
                If selected_seriesL.Series Is Nothing = False Then
                    selected_seriesL.Series.DataLabels.Format = LabelFormat(cmbLabelDisplay, cmbLabelDisplay2)
                    RefreshChart()
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dabchart > cmbLabelDisplay_SelectedIndexChanged: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the label format from the lowercased item texts. When cmb2 is at index 0 or has no
    ''' selection, only one tag is used. For example, "Value" with "Percent" at index 2 gives
    ''' "&lt;value&gt; &lt;percent&gt;". If cmb1 has no selection, or an item text contains braces
    ''' that String.Format rejects, the exception is swallowed and "" is returned.
    ''' </summary>
    Private Function LabelFormat(ByVal cmb1 As ComboBox, ByVal cmb2 As ComboBox) As String
        Try
            '<series> <percentage>
            Dim lblformat As String = ""
            If cmb2.SelectedIndex < 1 Then
                lblformat = String.Format("<" + cmb1.SelectedItem.ToString.ToLower + ">")
            Else
                lblformat = String.Format("<" + cmb1.SelectedItem.ToString.ToLower + "> <" + cmb2.SelectedItem.ToString.ToLower + ">")
            End If
            Return lblformat
        Catch ex As Exception

        End Try
        Return ""
    End Function

End Class
