' Event handlers on the chart-editing form that push control values onto the currently selected
' chart axis or series and then redraw. They share form state such as selected_axis,
' selected_series, DateAxis, Xaxis, TabLoading and loading_series. Many handlers return early
' while that state says controls are being filled from code, so those fills do not re-apply
' settings. Typed axis limits go through SetMinMax, and the auto-limit checkboxes first fill the
' text boxes from the chart's current range. Picking an entry in lstAxes sets selected_axis, which
' the axis handlers read. Series type, Z-axis and point changes rebuild through do_chart, while
' cosmetic edits only call RefreshChart.
Imports Microsoft.win32
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard

Partial Class dbachart
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Toggles the automatic minimum of the selected axis. When auto is switched off, the text box
	''' is first filled from the chart's current minimum and then applied through SetMinMax, so the
	''' manual limit starts from the range already shown.
	''' </summary>
	Private Sub ckbMin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbMin.CheckedChanged
		Try
			' Setting Checked from code while the tab is loading raises this event, so it is
			' ignored then.
			If TabLoading = True Then Exit Sub
            Dim state As Boolean = ckbMin.Checked
            txtMin.Enabled = Not state
            ' The date helper button is enabled only for a date axis with a manual minimum.
            btnMin.Enabled = Not state And DateAxis
            commin.Enabled = Not state
            commin.Enabled = Not state
            If DateAxis Then
                selected_axis.DateTimeScale.AutoMin = state
            Else
                ' A non-date axis gets the flag on both the numeric and the logarithmic scale,
                ' since either may be its active scale mode.
                selected_axis.NumericScale.AutoMin = state
                selected_axis.LogarithmicScale.AutoMin = state
            End If
            If ckbMin.Checked = False Then
                Dim sMin As String
                ' The X axis asks for a label value and any other axis asks for an axis value.
                If Xaxis = True Then
                    sMin = chart.MinMaxLabelValue(xc.Charts(0), True)
                Else
                    sMin = chart.MinMaxAxisValue(xc.Charts(0), selected_axis, True)
                End If
                ' A Nothing result keeps whatever text the box already held.
                If Not sMin Is Nothing Then
                    txtMin.Text = sMin
                End If
                ' An empty box is filled before SetMinMax runs: a date axis calls btnMin_Click to
                ' supply a value, and any other axis gets "0".
                If txtMin.Text = "" Then If DateAxis Then btnMin_Click(Nothing, Nothing) Else txtMin.Text = "0"
                SetMinMax(True)
            End If
            RefreshChart()
        Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same flow as ckbMin_CheckedChanged, applied to the upper limit of the selected axis.
	''' </summary>
	Private Sub ckbMax_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbMax.CheckedChanged
		Try
			If TabLoading = True Then Exit Sub
            Dim state As Boolean = ckbMax.Checked
            txtMax.Enabled = Not state
            btnMax.Enabled = Not state And DateAxis
            commax.Enabled = Not state
            If DateAxis Then
                selected_axis.DateTimeScale.AutoMax = state
            Else
                selected_axis.NumericScale.AutoMax = state
                selected_axis.LogarithmicScale.AutoMax = state
            End If
            If ckbMax.Checked = False Then
                Dim sMax As String
                If Xaxis = True Then
                    sMax = chart.MinMaxLabelValue(xc.Charts(0), False)
                Else
                    sMax = chart.MinMaxAxisValue(xc.Charts(0), selected_axis, False)
                End If
                If Not sMax Is Nothing Then
                    txtMax.Text = sMax
                End If
                ' On a date axis an empty box is filled by btnMax_Click before SetMinMax parses
                ' it.
                If txtMax.Text = "" Then If DateAxis Then btnMax_Click(Nothing, Nothing)
                SetMinMax(False)
            End If
            RefreshChart()
        Catch ex As Exception
		End Try
	End Sub


	Private Sub cmbDateFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
	End Sub

	''' <summary>
	''' Limits how many ticks or labels appear, using the setting that matches the axis's current
	''' scale mode. Numeric and logarithmic scales are switched to DataPoints tick mode first, which
	''' replaces any CustomStep mode set by UpdateNumberOfTicks. A dimension axis uses the count as
	''' the number of data points between labels.
	''' </summary>
	Private Sub UpdateMaxTickCount(ByVal nCount As Integer)
		Try
			If selected_axis IsNot Nothing Then
				Select Case selected_axis.ScaleMode
					Case Xceed.Chart.Core.AxisScaleMode.DateTime
						selected_axis.DateTimeScale.MaxTickCount = nCount
					Case Xceed.Chart.Core.AxisScaleMode.Numeric
                        selected_axis.NumericScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeNumeric.DataPoints
                        selected_axis.NumericScale.MaxTickCount = nCount
					Case Xceed.Chart.Core.AxisScaleMode.Dimension
						selected_axis.DimensionScale.NumberOfDataPointsBetweenLabels = nCount
					Case Xceed.Chart.Core.AxisScaleMode.Logarithmic
                        selected_axis.LogarithmicScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeLogarithmic.DataPoints
                        selected_axis.LogarithmicScale.MaxTickCount = nCount
				End Select
			End If
            RefreshChart()
        Catch
		End Try
    End Sub

    ''' <summary>
    ''' nCount is a step size, not a count: 5 puts major ticks every 5 units on a numeric or
    ''' logarithmic axis. Date and dimension axes are left unchanged. selected_axis must already be
    ''' set, because there is no Nothing check here.
    ''' </summary>
    Public Sub UpdateNumberOfTicks(ByVal nCount As Double)
        If selected_axis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Numeric Then
            selected_axis.NumericScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeNumeric.CustomStep
            selected_axis.NumericScale.CustomStep = nCount
        End If
        If selected_axis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Logarithmic Then
            selected_axis.LogarithmicScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeLogarithmic.CustomStep
            selected_axis.LogarithmicScale.CustomStep = nCount
        End If
    End Sub

	'PURPOSE: Set the new min or max limit for the selected axis
	Private Sub SetMinMax(ByVal min As Boolean)
		Try
			Dim axis As Axis = selected_axis
			' Val reads the leading number of the text, so "12abc" gives 12. The same value goes
			' to both the numeric and the logarithmic scale.
			If DateAxis = False Then
				If min Then
					axis.NumericScale.Min = Val(txtMin.Text)
					axis.LogarithmicScale.Min = Val(txtMin.Text)
				Else
					axis.NumericScale.Max = Val(txtMax.Text)
					axis.LogarithmicScale.Max = Val(txtMax.Text)
				End If
			Else
				' Date text is checked with IsDate before parsing. The limit is stored as an OLE
				' Automation date, a Double whose fraction is the time of day, so noon adds 0.5.
				' Invalid text shows a message and leaves the limit unchanged.
				Dim msg As String = "Value is not a valid Date"
				If min Then
					If IsDate(txtMin.Text) Then
                        axis.DateTimeScale.Min = DateTime.Parse(txtMin.Text).ToOADate
					Else
						MessageBox.Show(msg)
					End If
				Else
					If IsDate(txtMax.Text) Then
                        axis.DateTimeScale.Max = DateTime.Parse(txtMax.Text).ToOADate
					Else
						MessageBox.Show(msg)
					End If
				End If
			End If
            ' The chart is redrawn even when the date text was rejected.
            RefreshChart()
        Catch ex As Exception
            err_msg_simple("dbachart > SetMinMax: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ckbMonthStep_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbMonthStep.CheckedChanged
        Try
            ' Checked means major ticks follow a fixed month step taken from txtMonthStep.
            ' Unchecked returns to DataPoints ticks. txtTickCount is enabled only in DataPoints
            ' mode.
            If ckbMonthStep.Checked Then
                txtMonthStep.Enabled = True
                selected_axis.DateTimeScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeDateTime.DateTime
                selected_axis.DateTimeScale.MonthsStep = txtMonthStep.Value
                txtTickCount.Enabled = False
            Else
                txtMonthStep.Enabled = False
                selected_axis.DateTimeScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeDateTime.DataPoints
                txtTickCount.Enabled = True
            End If
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtMonthStep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMonthStep.ValueChanged
        Try
            ' The step is written on every change. ckbMonthStep_CheckedChanged writes it again
            ' when month stepping is turned on.
            selected_axis.DateTimeScale.MonthsStep = txtMonthStep.Value
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtMin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMin.Leave
        Try
            ' Leaving the box commits the typed minimum, the same as the commin button.
            SetMinMax(True)
        Catch ex As Exception
        End Try
    End Sub

	Private Sub txtMax_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.Leave
		Try
			' Leaving the box commits the typed maximum, the same as the commax button.
			SetMinMax(False)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub cmbseriestype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbseriestype.SelectedIndexChanged
		Try
			' Both loading_series and TabLoading must be clear, so that filling the combo from
			' code does not change the series type.
			If loading_series Then Exit Sub
			If Not (selected_series Is Nothing) And cmbseriestype.SelectedItem IsNot Nothing And TabLoading = False Then
                selected_series.SeriesType = cmbseriestype.SelectedItem
                ' The chart is rebuilt before series info and controls are reloaded, so the reload
                ' reads the series created for the new type.
                do_chart(False, False, True, False, False, False)
                Load_Series_Info()
				Load_SeriesControls()
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ChangeChartType(ByVal seriesType As String)
		Try
			' The selection is cleared first, so a type not in the list leaves nothing selected
			' and does not reload the controls.
			lstcharttype.SelectedItem = Nothing
			If lstcharttype.Items.Contains(seriesType) Then
				lstcharttype.SelectedItem = seriesType
				Load_Controls(tc.SelectedIndex)
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub hsbBorderWidth_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbBorderWidth.Scroll
		Try
            ' The cast fails for a series that is not a LineSeries, and the empty Catch then skips
            ' the redraw.
            Dim ls As LineSeries = selected_series.Series
			If ls IsNot Nothing Then
				' The scrollbar works in tenths: a value of 15 gives a border width of 1.5.
				ls.LineBorder.Width = hsbBorderWidth.Value / 10
            End If
            RefreshChart()
        Catch
		End Try
	End Sub

	Private Sub commin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles commin.Click
		Try
			SetMinMax(True)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub commax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles commax.Click
		Try
			SetMinMax(False)
		Catch ex As Exception
		End Try
	End Sub

    Private Sub ckbPointSeries(sender As Object, e As EventArgs) Handles ckbPoint.CheckedChanged
        Try
            If loading_series = True Then Exit Sub
            ' The checkbox sets the chart's ShowZaxis flag, and the full do_chart rebuild applies
            ' it.
            chart.ShowZaxis = ckbPoint.Checked
            do_chart(False, False, True, False, False, False)
        Catch
        End Try
    End Sub

    Private Sub LoadZAxis()
        Try
        Catch
        End Try
    End Sub

	Private Sub btnHeaderProp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLbelProp.Click
		If selected_label IsNot Nothing Then
            ' The chart is redrawn after the label text editor closes, whatever the editor
            ' returns.
            selected_label.TextProps.ShowEditor()
            RefreshChart()
        End If
	End Sub

	'**********************************************************************************
	' In X/Y charts, we need to give the user the ability to specify a Second Axis
	' We do this by using this checkbox
	'**********************************************************************************
	Private Sub chkSecondAxis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSecondAxis.CheckedChanged
		Try

			' Series on the primary or secondary Y axis are moved between those two. AxisId is
			' updated and the series is shown on exactly one of the two standard Y axes. For any
			' other AxisId, the series' custom axis is repositioned instead. In both cases axis
			' visibility and axis titles are then recomputed and the series info reloaded.
			If loading_series = True Then Exit Sub
            Dim bOn As Boolean = chkSecondAxis.Checked
            If selected_series IsNot Nothing And cmbseriestype.SelectedItem IsNot Nothing And TabLoading = False Then
                Dim s4 As Series = selected_series.Series
                ' A series entry with no chart series object cannot be moved, so the handler stops
                ' here.
                If s4 Is Nothing Then Exit Sub
                Select Case selected_series.AxisId
                    Case AQTAxisId.Y, AQTAxisId.S
                        If bOn Then
                            selected_series.AxisId = AQTAxisId.S
                        Else
                            selected_series.AxisId = AQTAxisId.Y
                        End If
                        s4.DisplayOnAxis(StandardAxis.PrimaryY, Not bOn)
                        s4.DisplayOnAxis(StandardAxis.SecondaryY, bOn)
                        If dbug Then mod_trace("chkSecondAxis_CheckedChanged", "Series " & selected_series.SeriesTitle & " displayed on axis " & CStr(selected_series.AxisId), bOn, "", "", "", "", "", "")
                    Case Else
                        Dim customAxis As Axis = selected_series.GetAxisForSeries(xc.Charts(0))
                        chart.SetCustomAxisPosition(customAxis, bOn)
                End Select
                chart.ShowHideAxes(xc.Charts(0))
                RefreshChart()
                chart.SetAxisTitles(xc.Charts(0), False, True, 0)
                Load_Series_Info()
            End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub menref_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menref.Click
		Try
            ChartRefresh()
		Catch ex As Exception
		End Try
    End Sub

    Private Sub ChartRefresh()
        Try
            ' A new AQTQueryReq replaces the earlier request, with the parameter dialog flag set
            ' before do_chart runs the refresh.
            qr = New AQTQueryReq
            qr.show_parms_dialog = True
            do_chart(True, True, False, False, False, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menpanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menpanel.Click
		Try
			' The left panel collapses when the menu item is unchecked.
			sc.Panel1Collapsed = Not menpanel.Checked
		Catch ex As Exception
		End Try
	End Sub

	Private Sub menced_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menced.Click
		Try
			xc.ShowEditor()
			' Controls are reloaded after the editor closes, so they show any edits made in it.
			Load_Controls(tc.SelectedIndex)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub chklabelnull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklabelnull.CheckedChanged
		Try
            ' Skipped while settingListBoxes is set, so filling the list boxes from code does not
            ' trigger a rebuild.
            If settingListBoxes = True Then Exit Sub
            do_chart(False, False, True, False, False, False)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub chkshadow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkshadow.CheckedChanged
		Try
            If loading_series = False And selected_series IsNot Nothing Then
                selected_series.set_shadow(chkshadow.Checked)
                RefreshChart()
            End If
        Catch ex As Exception
        End Try
	End Sub

	Private Sub menlocked_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menlocked.Click
		Try
			ChartLocked(menlocked.Checked)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ChartLocked(ByVal lock As Boolean)
		Try
			Dim ForcePick As Boolean = False
			' readOnlyChart is set before setControls so that setControls reads the new state.
			' Query columns and list boxes are loaded only when unlocking, with ForcePick false.
			readOnlyChart = lock
			setControls()
			If Not readOnlyChart Then
				load_cols(chart.querycols, ForcePick)
				SetListBoxes()
				' HaveLoadedCols records that columns have been loaded. It stays unchanged when
				' loading throws before this line.
				HaveLoadedCols = True
			End If
		Catch ex As Exception
			err_msg_simple("dbachart > ChartLocked: ", ex.Message, "")
		Finally
			' Menu and toolbar are synced last, so both show the state whichever one triggered it.
			' This step runs even if loading fails.
			menlocked.Checked = lock
			butt_setchecked(ts, "ChartLock", lock)
		End Try
	End Sub

	Private Sub statmsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.Click
		Try
            ' A click opens the full status text in a message box only when it is longer than 30
            ' characters. Shorter messages do nothing.
            If Len(statmsg.Text) > 30 Then msg_box((statmsg.Text), Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch
		End Try
	End Sub

	Private Sub statmsg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles statmsg.TextChanged
		Try
			' Every text change recolors the status item and re-runs the form layout.
			set_toolstrip_color(statmsg)
			do_resize()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub cmbzaxis_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbzaxis.SelectedIndexChanged
		Try
			' A change of Z-axis column rebuilds the chart unless series controls are being
			' loaded.
			If loading_series = False Then
                chart.ZAxisColName = cmbzaxis.SelectedItem
                do_chart(False, False, True, False, False, False)
			End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbPointType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPointType.SelectedIndexChanged
        Try
            Dim ps As PointSeries = selected_series.Series
            ' The combo index is used directly as the point style value, so the combo items must
            ' stay in the same order as the PointStyle values.
            ps.PointStyle = cmbPointType.SelectedIndex
            RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub btnPointsColor_Click(sender As Object, e As EventArgs) Handles btnPointsColor.Click
        Try
            Dim ps As PointSeries = selected_series.Series
            ' ShowEditor's result decides the redraw: the chart is redrawn only when it returns
            ' True.
            If ps.PointFillEffect.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub hsbPointsSize_Scroll(sender As Object, e As ScrollEventArgs) Handles hsbPointsSize.Scroll
        Try
            Dim ps As PointSeries = selected_series.Series
            ' Values below 2 are set to 1, then the value is divided by 10: 1 gives 0.1 and 25
            ' gives 2.5.
            If hsbPointsSize.Value < 2 Then hsbPointsSize.Value = 1
            ps.Size = CSng(hsbPointsSize.Value / 10)
            RefreshChart()
        Catch
        End Try
    End Sub


    Private Sub btnPointsBorder_Click(sender As Object, e As EventArgs) Handles btnPointsBorder.Click
        Try
            Dim ps As PointSeries = selected_series.Series
            If ps.PointBorder.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub btnAreaColor_Click(sender As Object, e As EventArgs) Handles btnAreaColor.Click
        Try
            Dim ps As AreaSeries = selected_series.Series
            If ps.AreaFillEffect.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub hsbAreaDepth_Scroll(sender As Object, e As ScrollEventArgs) Handles hsbAreaDepth.Scroll
        Try
            Dim ps As AreaSeries = selected_series.Series
            ' Values below 2 are set to 1, and the value becomes the depth percent directly: 40
            ' gives 40.
            If hsbAreaDepth.Value < 2 Then hsbAreaDepth.Value = 1
            ps.DepthPercent = CSng(hsbAreaDepth.Value)
            RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub btnAreaBorder_Click(sender As Object, e As EventArgs) Handles btnAreaBorder.Click
        Try
            Dim ps As AreaSeries = selected_series.Series
            If ps.AreaBorder.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub chkDropLines_CheckedChanged(sender As Object, e As EventArgs) Handles chkAreaDropLines.CheckedChanged
        Try
            ' As with the other area handlers, a series that is not an AreaSeries fails the cast
            ' and the empty Catch skips the change.
            Dim ps As AreaSeries = selected_series.Series
            ps.DropLines = chkAreaDropLines.Checked
            RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub btnYAxisText1_Click(sender As Object, e As EventArgs) Handles btnYAxisText1.Click
        Try
            ' An axis must be selected in lstAxes first.
            If selected_axis Is Nothing Then Exit Sub
            If selected_axis.Text.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub btnYaxisTile1_Click(sender As Object, e As EventArgs) Handles btnYaxisTitle1.Click
        Try
            ' An axis must be selected in lstAxes first.
            If selected_axis Is Nothing Then Exit Sub
            If selected_axis.TitleText.ShowEditor Then RefreshChart()
        Catch
        End Try
    End Sub

    Private Sub lstAxes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAxes.SelectedIndexChanged
        Try
            Dim isZ As Boolean = False

            ' The first letter of the list entry chooses the axis. Unknown letters fall back to
            ' the primary Y axis.
            selected_axis_type = Strings.Left(lstAxes.SelectedItem, 1)
            Zaxis = False
            Select Case selected_axis_type
                Case "X"
                    selected_axis = xc.Charts(0).Axis(StandardAxis.PrimaryX)
                    ' isZ is also set for the X axis, because isZ only decides whether the axis
                    ' title label is hidden.
                    isZ = True
                Case "Y"
                    selected_axis = xc.Charts(0).Axis(StandardAxis.PrimaryY)
                Case "S"
                    selected_axis = xc.Charts(0).Axis(StandardAxis.SecondaryY)
                Case "Z"
                    selected_axis = xc.Charts(0).Axis(StandardAxis.Depth)
                    Zaxis = True
                    isZ = True
                Case "E"
                    ' For "E" entries, the text from the tenth character on is read as a number
                    ' and six is added to get the index into Axes: "2" gives index 8. Text that is
                    ' not numeric leaves selected_axis as it was.
                    Dim s As String = Mid(lstAxes.SelectedItem, 10)
                    If IsNumeric(s) Then
                        Dim axisIndex As Object = Val(s) + 6
                        If s >= 0 And s <= xc.Charts(0).Axes.Count Then
                            selected_axis = xc.Charts(0).Axes(axisIndex)
                        End If
                    End If
                Case Else
                    selected_axis = xc.Charts(0).Axis(StandardAxis.PrimaryY)
            End Select

            ' Xaxis depends on list position, not on the letter, so the X entry must be first in
            ' lstAxes.
            Xaxis = (lstAxes.SelectedIndex = 0)
            ' The layout combo is synced to the new axis before Load_Axis_Info fills the remaining
            ' axis controls from selected_axis.
            cmbXLabels.SelectedIndex = chart.Get_PreDefined_TextLayout(selected_axis)
            txtaxistit.Enabled = True
            lblaxistit.Visible = Not isZ
            Load_Axis_Info()
        Catch
        End Try
    End Sub


End Class
