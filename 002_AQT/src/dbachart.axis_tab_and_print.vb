' Drives the axis, wall, series and print settings of the chart form, working on the Xceed chart
' held in `xc` and the `chart` object. `Load_Axis_Info` copies the `selected_axis` settings into
' the tab's controls: title slider, offset slider, scale limits, tick options, gridlines and value
' format. The control event handlers write edits back to that same axis and call `RefreshChart`.
' `TabLoading` is set while controls are being filled, so that handlers which test it skip their
' write-back. `LoadDataFormat` must fill the format combo before `SetDataFormat` picks an index,
' because the indexes depend on the list order.
Option Strict Off
Option Explicit On

Imports AQT
Imports aqtinterface
Imports Syncfusion.Edit.Windows
Imports Syncfusion.Edit
Imports System.ComponentModel
Imports Syncfusion.Diagram
Imports Syncfusion.DiagramCommand
Imports Xceed.Chart.Core


Partial Friend Class dbachart
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Reads `selected_axis` into the controls. Any exception is silently dropped, and `TabLoading`
	''' is cleared after the `Try` block so it resets even when loading fails part way.
	''' </summary>
	Private Sub Load_Axis_Info()
		Try
			Dim c0 As Xceed.Chart.Core.Axis
			Dim nv As System.Double
			Dim datatype As String
			
			' While this is True, `cmbdataformat_SelectedIndexChanged` and
			' `chkgridmaj_CheckedChanged` ignore the changes this routine makes to their controls.
			TabLoading = True

			c0 = selected_axis
			datatype = ""
			DateAxis = False
			
			txtaxistit.Text = selected_axis.Title


            Dim scalable As Boolean = Not Xaxis Or chart.CanUseScaling() And chkScaling.Checked

			' The slider holds a positive distance. Top axes store it in Offset.Y, Right axes in
			' Offset.X, and Left axes as a negated Offset.X. An out-of-range offset is reset to
			' the slider minimum and written back to the axis. Example: a Left offset X of -15
			' with range 0..50 sets the slider to 15. Bottom and other positions leave the slider
			' at its previous value.
			Select Case selected_axis.PredefinedPosition
				Case Xceed.Chart.Core.AxisPredefinedPosition.Top
					If selected_axis.TitleText.Offset.Y < hsbtitlepos.Minimum Or selected_axis.TitleText.Offset.Y > hsbtitlepos.Maximum Then
						hsbtitlepos.Value = hsbtitlepos.Minimum
						selected_axis.TitleText.Offset = New System.Drawing.Point(selected_axis.TitleText.Offset.X, hsbtitlepos.Value)
					Else
						hsbtitlepos.Value = selected_axis.TitleText.Offset.Y
					End If
				Case Xceed.Chart.Core.AxisPredefinedPosition.Left
					If Math.Abs(selected_axis.TitleText.Offset.X) < hsbtitlepos.Minimum Or Math.Abs(selected_axis.TitleText.Offset.X) > hsbtitlepos.Maximum Then
						hsbtitlepos.Value = hsbtitlepos.Minimum
						selected_axis.TitleText.Offset = New System.Drawing.Point((hsbtitlepos.Value * -1), selected_axis.TitleText.Offset.Y)
					Else
						hsbtitlepos.Value = Math.Abs(selected_axis.TitleText.Offset.X)
					End If
				Case Xceed.Chart.Core.AxisPredefinedPosition.Right
					If selected_axis.TitleText.Offset.X < hsbtitlepos.Minimum Or selected_axis.TitleText.Offset.X > hsbtitlepos.Maximum Then
						hsbtitlepos.Value = hsbtitlepos.Minimum
						selected_axis.TitleText.Offset = New System.Drawing.Point(hsbtitlepos.Value, selected_axis.TitleText.Offset.Y)
					Else
						hsbtitlepos.Value = selected_axis.TitleText.Offset.X
					End If

				Case Else
					'find out what to do if the axis is bottom. We probably need to allow user to rotate the title
			End Select

			' `CInt` rounds the offset. If the offset falls outside the slider range, that range
			' is widened by 20 past it so the Value assignment stays legal. Example: offset -35
			' with Minimum -20 gives Minimum -55 and Value -35.
			nv = selected_axis.PositionOffset
			Dim strt As Integer = CInt(nv)
			If strt < 0 Then 'we want negative numbers in the scrollbar
				If strt < hsscalepos.Minimum Then
					hsscalepos.Minimum = strt - 20
				End If
			Else
				If strt > hsscalepos.Maximum Then
					hsscalepos.Maximum = strt + 20
				End If
			End If
			hsscalepos.Value = strt

			'***************END SET GAP OFFSET

			chkshowaxis.Checked = selected_axis.Visible
			' Defaults the button caption word. The T and S label types below replace it, and it
			' is used only for the Min/Max button text.
			datatype = "Date"
			
			chklogarithmic.Checked = c0.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Logarithmic


            ' Logarithmic scale is offered for value axes, and for the X axis only when scaling is
            ' on.
            chklogarithmic.Enabled = Not Xaxis Or chkScaling.Checked

            ' For a scaled X axis, the label column type letter (D, T, S) decides whether it is a
            ' date axis. The unconditional X-axis `Select` further down repeats this
            ' classification, so its result is what holds.
            If chkScaling.Checked And Xaxis Then
                gpbAxesScaling.Enabled = True
                setScalingControls(True)

				DateAxis = True
				Select Case chart.LabelColType
					Case "D"
						'it's date - short format
						ckbMonthStep.Enabled = True
					Case "T"
						'it's time
						datatype = "Time"
						ckbMonthStep.Enabled = False
					Case "S"
						datatype = "Timestamp"
						ckbMonthStep.Enabled = True
						
					Case Else
						DateAxis = False
						ckbMonthStep.Enabled = False
						
				End Select
			Else
                gpbAxesScaling.Enabled = True
                setScalingControls(False)
            End If

			' This enable state is recomputed further down, and that later assignment wins.
			grpformat.Enabled = chkScaling.Checked Or Not Xaxis

            ' Classifies every X axis by label column type, scaled or not. As a result, DateAxis
            ' is True for date, time or timestamp label columns even without scaling.
            If Xaxis Then

                Select Case chart.LabelColType
                    Case "D"
                        'it's date - short format
                        ckbMonthStep.Enabled = True
                        DateAxis = True
                    Case "T"
                        'it's time
                        datatype = "Time"
                        ckbMonthStep.Enabled = False
                        DateAxis = True
                    Case "S"
                        datatype = "Timestamp"
                        ckbMonthStep.Enabled = True
                        DateAxis = True

                    Case Else
                        DateAxis = False
                        ckbMonthStep.Enabled = False

                End Select

            Else
                ckbMonthStep.Enabled = False


            End If


            ' Final rule: the format group is enabled for value axes, scaled X axes and date-typed
            ' X axes.
            grpformat.Enabled = chkScaling.Checked Or DateAxis Or Not Xaxis

            ' Produces captions such as "Select Time" and copies them to both buttons.
            If datatype <> "" Then btnMin.Text = "Select " & datatype

			btnMax.Text = btnMin.Text
			btnMin.Enabled = DateAxis
			btnMax.Enabled = DateAxis
			gbyScaleDate.Enabled = DateAxis
			' `DateTimeScale` Min/Max are OLE Automation doubles. Zero is treated as unset and
			' shown as an empty text box. The month-step handler is then called directly with
			' Nothing arguments to sync its dependent controls.
			If DateAxis Then
                With c0.DateTimeScale
                    ckbMin.Checked = .AutoMin
                    ckbMax.Checked = .AutoMax
                    ckbMonthStep.Checked = c0.DateTimeScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeDateTime.CustomDateStep

                    If .Max <> 0 Then txtMax.Text = Date.FromOADate(.Max).ToString Else txtMax.Text = ""
                    If .Min <> 0 Then txtMin.Text = Date.FromOADate(.Min).ToString Else txtMin.Text = ""

                    txtMonthStep.Value = c0.DateTimeScale.MonthsStep
                    txtTickCount.Value = .MaxTickCount
                    ckbMonthStep_CheckedChanged(Nothing, Nothing)
                End With
            Else
                ' For numeric scales, a CustomStep tick mode selects `rblab2` and any other mode
                ' selects `rblab1`. The step value is shown in every case.
                With c0.NumericScale
                    ckbMin.Checked = .AutoMin
                    ckbMax.Checked = .AutoMax
                    txtMax.Text = .Max.ToString
                    txtMin.Text = .Min.ToString
                    If c0.NumericScale.MajorTickMode = Xceed.Chart.Core.MajorTickModeNumeric.CustomStep Then rblab2.Checked = True Else rblab1.Checked = True
                    txtTickEvery.Text = CStr(c0.NumericScale.CustomStep)
                End With

            End If

            ' Value axes always get the scaling controls enabled, overriding the disabled state
            ' set earlier for an unscaled X axis.
            If Not Xaxis Then
				gpbAxesScaling.Enabled = True
				setScalingControls(True)
			End If

			' The Z axis draws major gridlines on the back wall and the other axes on the bottom
			' wall. `chkgridmaj_CheckedChanged` writes to the same walls.
			If selected_axis_type = "Z" Then
				chkgridmaj.Checked = selected_axis.GetMajorShowAtWall(ChartWallType.BackWall)
            Else
                Dim y As Boolean = selected_axis.GetMajorShowAtWall(ChartWallType.BottomWall)
				chkgridmaj.Checked = y
			End If
			
			btnMax.Enabled = DateAxis
			btnMin.Enabled = DateAxis
			
			' Runs the Auto checkbox handlers so the Min/Max inputs match the flags just loaded.
			ckbMin_CheckedChanged(Nothing, Nothing)
			ckbMax_CheckedChanged(Nothing, Nothing)

            ' This section drive the initiation of the data format options, the type of format selected for
            ' the data, and whether to hide or show the data format combobox

            ' local var
            Dim frmt As String

            ' The format kind is "d" (date), "n" (numeric) or "s" (string). Value axes are always
            ' numeric.
            If (Xaxis) Then
                If chart.LabelColIsDate() Then
                    frmt = "d"
                ElseIf chart.LabelColIsNumeric() Then
                    frmt = "n"
                Else
                    frmt = "s"

                End If
            Else
                frmt = "n"
            End If

            ' Show/Hide the group that contains the data format
            If (frmt = "s") Then
                grpformat.Visible = False
                gbyScaleDate.Top = AfterControl(gpbAxesScaling)

            Else
                grpformat.Visible = True

                LoadDataFormat(frmt)
                SetDataFormat(frmt, c0.ValueFormatting.Format)
                gbyScaleDate.Top = AfterControl(grpformat)
            End If

        Catch ex As Exception

        End Try
        ' Outside the `Try` so it always runs, even after a caught exception.
        TabLoading = False

    End Sub

    ''' <summary>
    ''' Rebuilds the format list, with "Default" at index 0 and "Custom" last (index 5) for both
    ''' kinds. Each item's second value is the code that `cmbdataformat_SelectedIndexChanged`
    ''' switches on. Reordering items requires matching changes in `SetDataFormat`. Any other
    ''' datatype leaves only Default.
    ''' </summary>
    Private Sub LoadDataFormat(ByVal datatype As String)

        Try
            cmbdataformat.Items.Clear()
            cmbdataformat.Items.Add(New twovals("Default", "d"))

            If datatype = "d" Then
                cmbdataformat.Items.Add(New twovals("Short Date", "s"))
                cmbdataformat.Items.Add(New twovals("Long Date", "l"))
                cmbdataformat.Items.Add(New twovals("Timestamp", "ts"))
                cmbdataformat.Items.Add(New twovals("Time", "t"))
                cmbdataformat.Items.Add(New twovals("Custom", "cd"))
            ElseIf datatype = "n" Then
                cmbdataformat.Items.Add(New twovals("Currency", "c"))
                cmbdataformat.Items.Add(New twovals("Currency2", "c2"))
                cmbdataformat.Items.Add(New twovals("Scientific", "sc"))
                cmbdataformat.Items.Add(New twovals("Percent", "p"))
                cmbdataformat.Items.Add(New twovals("Custom", "cn"))
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Maps the axis's current ValueFormat back to a combo index, mirroring the handler's mapping.
    ''' The "Long Date" entry stores Timestamp and the "Timestamp" entry stores LongTime, so
    ''' Timestamp selects index 2 and LongTime selects index 3.
    ''' </summary>
    Private Sub SetDataFormat(ByVal datatype As String, ByVal fmt As Xceed.Chart.Utilities.ValueFormat)


        Try
            txtcustformat.Text = ""

            If datatype = "d" Then
                Select Case fmt

                    Case Xceed.Chart.Utilities.ValueFormat.Default 'default
                        cmbdataformat.SelectedIndex = 0
                    Case Xceed.Chart.Utilities.ValueFormat.CustomString
                        ' A CustomString equal to the global date format is taken as Short Date.
                        ' Any other custom string is shown as Custom, with its pattern in the text
                        ' box.
                        If selected_axis.ValueFormatting.CustomFormat = opt.date_format.value Then
                            cmbdataformat.SelectedIndex = 1  'short
                        Else
                            cmbdataformat.SelectedIndex = 5  'custom
                            txtcustformat.Text = selected_axis.ValueFormatting.CustomFormat
                        End If
                    Case Xceed.Chart.Utilities.ValueFormat.Timestamp
                        cmbdataformat.SelectedIndex = 2
                    Case Xceed.Chart.Utilities.ValueFormat.LongTime
                        cmbdataformat.SelectedIndex = 3
                    Case Xceed.Chart.Utilities.ValueFormat.Time
                        cmbdataformat.SelectedIndex = 4
                    Case Else
                        cmbdataformat.SelectedIndex = 0
                End Select
            ElseIf datatype = "n" Then
                Select Case fmt
                    Case Xceed.Chart.Utilities.ValueFormat.Default 'default
                        cmbdataformat.SelectedIndex = 0
                    Case Xceed.Chart.Utilities.ValueFormat.Currency
                        cmbdataformat.SelectedIndex = 1
                    Case Xceed.Chart.Utilities.ValueFormat.Scientific
                        cmbdataformat.SelectedIndex = 3
                    Case Xceed.Chart.Utilities.ValueFormat.Percentage
                        cmbdataformat.SelectedIndex = 4
                    Case Xceed.Chart.Utilities.ValueFormat.Number
                        ' Number with `CURRENCY_FORMAT` is Currency2. Any other Number pattern is
                        ' Custom. Example: choosing "cn" stores "###,###,###.00", which reloads as
                        ' index 5 with that text.
                        If selected_axis.ValueFormatting.CustomFormat = CURRENCY_FORMAT Then
                            cmbdataformat.SelectedIndex = 2
                        Else
                            cmbdataformat.SelectedIndex = 5
                            txtcustformat.Text = selected_axis.ValueFormatting.CustomFormat
                        End If
                    Case Else
                        cmbdataformat.SelectedIndex = 0
                End Select

            End If
        Catch ex As Exception

            ' Unlike the other routines here, errors in this routine are shown to the user.
            MsgBox(ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Turns the chosen item code into a ValueFormat and applies it to the axis. It does nothing
    ''' while the tab is loading or when nothing is selected.
    ''' </summary>
    Private Sub cmbdataformat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbdataformat.SelectedIndexChanged
        Try
            Dim cf As Boolean = False

            Dim chartformat As Xceed.Chart.Utilities.ValueFormat

            If cmbdataformat.SelectedItem Is Nothing Then Exit Sub
            If TabLoading Then Exit Sub

            Dim twv As twovals = (CType(cmbdataformat.SelectedItem, twovals))

            Select Case twv.s2
                Case "s"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.CustomString
                    ' The "s", "cd", "c2" and "cn" codes set `chart.AxisCustomFormat`. Other codes
                    ' leave it as it was.
                    chart.AxisCustomFormat = opt.date_format.value
                Case "l"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Timestamp
                Case "ts"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.LongTime
                Case "t"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Time
                Case "cd"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.CustomString
                    ' The Custom choices seed the text box with a starting pattern, and set `cf`
                    ' to True so the custom editing controls become usable.
                    txtcustformat.Text = opt.date_format.value
                    cf = True
                    chart.AxisCustomFormat = txtcustformat.Text
                Case "sc"

                    chartformat = Xceed.Chart.Utilities.ValueFormat.Scientific
                Case "p"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Percentage
                Case "c"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Currency
                Case "c2"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Number
                    chart.AxisCustomFormat = CURRENCY_FORMAT
                Case "cn"
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Number
                    txtcustformat.Text = "###,###,###.00"
                    chart.AxisCustomFormat = txtcustformat.Text
                    cf = True
                Case Else
                    chartformat = Xceed.Chart.Utilities.ValueFormat.Default

            End Select


            selected_axis.ValueFormatting.Format = chartformat

            ' Only CustomString and Number formats use a pattern. Example: "cn" applies
            ' "###,###,###.00", so 1234.5 displays as 1,234.50.
            If chartformat = Xceed.Chart.Utilities.ValueFormat.CustomString Or chartformat = Xceed.Chart.Utilities.ValueFormat.Number Then
                selected_axis.ValueFormatting.CustomFormat = chart.AxisCustomFormat
            End If

            txtcustformat.Enabled = cf
            btncustformat.Enabled = cf
            Me.Label54.Enabled = cf

            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets every control in the scaling group to the `scaling` flag. The tick count spinner, the
    ''' label frequency button and `rblab1` are then forced back on, so they stay usable in both
    ''' states.
    ''' </summary>
    Private Sub setScalingControls(ByVal scaling As Boolean)
        Dim ctrl As System.Windows.Forms.Control

        Try
            For Each ctrl In gpbAxesScaling.Controls
                ctrl.Enabled = scaling
            Next ctrl

            txtTickCount.Enabled = True
            btnLabelFreq.Enabled = True
            rblab1.Enabled = True

            If selected_axis IsNot Nothing Then

                ' The meaning of the spinner depends on the axis. For a scaled or value axis it
                ' edits MaxTickCount of the active DateTime or Numeric scale. For a category X
                ' axis it edits the number of data points between labels. Other scale modes leave
                ' the spinner value as it was.
                If chart.ScalingSelected Or Not Xaxis Then 'if there is scaling or we are looking at the y axis

                    rblab1.Text = "Tick count"

                    Select Case selected_axis.ScaleMode
                        Case Xceed.Chart.Core.AxisScaleMode.DateTime
                            txtTickCount.Value = CDec(selected_axis.DateTimeScale.MaxTickCount.ToString)

                        Case Xceed.Chart.Core.AxisScaleMode.Numeric

                            txtTickCount.Value = CDec(selected_axis.NumericScale.MaxTickCount.ToString)
                    End Select


                Else
                    rblab1.Text = "Label frequency"
                    If (selected_axis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Category) Then

                        txtTickCount.Value = CDec(selected_axis.DimensionScale.NumberOfDataPointsBetweenLabels.ToString)
                    End If


                End If
            End If


        Catch ex As Exception
            err_msg_simple("dbachart > setScalingControls: ", ex.Message, "")
        End Try

    End Sub

	''' <summary>
	''' An X axis title is also saved as the chart's label column title. There is no `TabLoading`
	''' check, so setting the text during loading rewrites the same title and refreshes.
	''' </summary>
	Private Sub txtaxistit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtaxistit.TextChanged
		Try
			If Xaxis Then
				chart.LabelColumnTitle = txtaxistit.Text
			End If
			selected_axis.Title = txtaxistit.Text

			RefreshChart()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub menprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menprint.Click
        PrintChart()
    End Sub
    ''' <summary>
    ''' Opens the Xceed print manager dialog for the chart control.
    ''' </summary>
    Private Sub PrintChart()
        xc.PrintManager.ShowDialog()
    End Sub
    ''' <summary>
    ''' Inverse of the mapping used at load. A Left axis stores the negated value, while Bottom,
    ''' Right and Depth axes store the value in Offset.X. Other positions change nothing but still
    ''' refresh.
    ''' </summary>
    Private Sub hsbtitlepos_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles hsbtitlepos.Scroll

        Try
            Select Case selected_axis.PredefinedPosition
                Case Xceed.Chart.Core.AxisPredefinedPosition.Top
                    selected_axis.TitleText.Offset = New System.Drawing.Point(selected_axis.TitleText.Offset.X, hsbtitlepos.Value)
                Case Xceed.Chart.Core.AxisPredefinedPosition.Left
                    selected_axis.TitleText.Offset = New System.Drawing.Point((hsbtitlepos.Value * -1), selected_axis.TitleText.Offset.Y)
                Case Xceed.Chart.Core.AxisPredefinedPosition.Bottom, Xceed.Chart.Core.AxisPredefinedPosition.Right
                    selected_axis.TitleText.Offset = New System.Drawing.Point(hsbtitlepos.Value, selected_axis.TitleText.Offset.Y)
                Case Xceed.Chart.Core.AxisPredefinedPosition.Depth
                    selected_axis.TitleText.Offset = New System.Drawing.Point(hsbtitlepos.Value, selected_axis.TitleText.Offset.Y)
                Case Else

            End Select

            RefreshChart()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub sc_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sc.SplitterMoved

    End Sub
    ''' <summary>
    ''' Index 0 means no wall, so the visibility checkbox is disabled. Indexes 1 to 5 pick walls of
    ''' the first chart. Setting Checked can fire `chkwallvis_CheckedChanged`, which writes the same
    ''' visibility back. An index outside 0..5 keeps the previous wall.
    ''' </summary>
    Private Sub lstback_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstback.SelectedIndexChanged
        chkwallvis.Enabled = True
        Select Case lstback.SelectedIndex
            Case 0
                selected_wall = Nothing
                chkwallvis.Enabled = False
            Case 1
                selected_wall = xc.Charts(0).Wall(ChartWallType.BottomWall)
            Case 2
                selected_wall = xc.Charts(0).Wall(ChartWallType.FrontWall)
            Case 3
                selected_wall = xc.Charts(0).Wall(ChartWallType.LeftWall)
            Case 4
                selected_wall = xc.Charts(0).Wall(ChartWallType.BackWall)
            Case 5
                selected_wall = xc.Charts(0).Wall(ChartWallType.RightWall)
        End Select
        If selected_wall IsNot Nothing Then
            chkwallvis.Checked = selected_wall.Visible
        End If
        btnwallbord.Enabled = Not selected_wall Is Nothing
    End Sub
    ''' <summary>
    ''' Ignored when no wall is selected, for example after choosing list index 0.
    ''' </summary>
    Private Sub chkwallvis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkwallvis.CheckedChanged
        If Not selected_wall Is Nothing Then

            selected_wall.Visible = chkwallvis.Checked
            RefreshChart()
        End If
    End Sub
	''' <summary>
	''' Opens the border editor of the selected wall, then redraws whether or not a wall was
	''' selected.
	''' </summary>
	Private Sub btnwallbord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnwallbord.Click
		Try
			
			If selected_wall Is Nothing = False Then selected_wall.Border.ShowEditor()
			
			RefreshChart()
			
		Catch ex As Exception
			
		End Try
		
	End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Resets the Numeric, DateTime and Logarithmic scales to automatic limits, with Min and Max
    ''' set to zero. This way the axis autoscales whichever ScaleMode is active.
    ''' </summary>
    Private Sub reset_scale(ByVal axis As Xceed.Chart.Core.Axis)
        'makes sure the vertical axis is reset
        With axis.NumericScale

            .AutoMax = True
            .AutoMin = True
            .Min = 0
            .Max = 0
        End With


        With axis.DateTimeScale

            .AutoMax = True
            .AutoMin = True
            .Min = 0
            .Max = 0

        End With
        With axis.LogarithmicScale
            .AutoMax = True
            .AutoMin = True
            .Min = 0
            .Max = 0
        End With

    End Sub
    ''' <summary>
    ''' Copies null handling, the shadow setting and chart properties from the selected series to
    ''' every active series. Exits without redrawing when no series is selected. Errors stop the
    ''' loop, but the redraw still runs.
    ''' </summary>
    Private Sub btnapplyall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnapplyall.Click

        Try
            If selected_series Is Nothing Then
                Exit Sub
            End If
            Dim c As AQTChartSeries
            For Each c In chart.chart_series_active()
                With c
                    .ShowNulls = selected_series.ShowNulls
                    .AverageNulls = selected_series.AverageNulls
                End With
                c.set_shadow(selected_series.has_shadow())
                chart.CopyProperties(selected_series.Series, c.Series)

            Next

        Catch ex As Exception

        End Try
        RefreshChart()

    End Sub
	''' <summary>
	''' Builds the window and button captions.
	''' </summary>
	Private Sub set_caption()
		Dim strcap As String
        Dim capt As String = ""
        Dim t As String = ""

        ' Re-parses the SQL into `qinfo` only when it has changed.
        If qinfo.sql <> chart.sql Then
            splitsql_queryinfo(db, chart.sql, qinfo, False, False)
        End If

        'Sets the caption for the graph
        If chart.ChartCaption <> "" Then
            t = chart.ChartCaption
        Else
            t = get_query_caption(db, qinfo, 0, capt, "")
        End If

        If t = "" Then t = chart.GetHeaderFooterText(Me.xc, True, 1)
        If t = "" Then t = "Chart"
        If capt = "" Then capt = t

        ' Example: with no captions at all, the window text becomes "Charting - Chart", followed
        ' by " - " and the database name when a database is set.
        strcap = "Charting - " & t
        If db IsNot Nothing Then strcap = strcap & " - " & db.name
        Me.Text = strcap
        ' The MDI button exists only for some windows. When present, it gets the short caption,
        ' and its tooltip gets the full window text.
        If sbutt IsNot Nothing Then

			dbamdi.set_button_caption(sbutt, capt, False)
			sbutt.ToolTipText = Me.Text
			
		End If
		
	End Sub

    Private Sub Load_ZAxis_cols()
        loadcols(cmbzaxis, chart.ZAxisColName)
    End Sub
    ''' <summary>
    ''' Refills a combo with the same items as `lstdata`, then tries to select `selectedvalue` among
    ''' them. Any exception is ignored.
    ''' </summary>
    Private Sub loadcols(ByVal cmb As ComboBox, ByVal selectedvalue As String)
        Try
            cmb.Items.Clear()
            For Each x In lstdata.Items
                cmb.Items.Add(x)
            Next

            cmb.SelectedItem = selectedvalue
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Saves the gridline choice to the same wall that `Load_Axis_Info` reads: the back wall for
    ''' the Z axis, the bottom wall for the others. Skipped while loading.
    ''' </summary>
    Private Sub chkgridmaj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkgridmaj.CheckedChanged

        Try
            If TabLoading = True Then Exit Sub
            If selected_axis_type = "Z" Then
                selected_axis.SetMajorShowAtWall(ChartWallType.BackWall, chkgridmaj.Checked)
            Else
                selected_axis.SetMajorShowAtWall(ChartWallType.BottomWall, chkgridmaj.Checked)
            End If

            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns multi-line help text joined with `vbCrLf`, through assignment to the function name.
    ''' </summary>
    Private Function do_msg() As String
        'makes a message the user can read to instruct on what to do with charts

        do_msg = "How charting works....." & vbCrLf & "a) There will be one point on the chart per row in your table" & vbCrLf & "b) The Data Column specifies the (numeric) value you want charted" & vbCrLf & "c) you can have multiple Data Columns if you want to chart multiple values" & vbCrLf & "d) the Label Column is used to identify your values (these are shown on the horizontal axis)" & vbCrLf & "e) if your Label Column is numeric or date, you can specify the Scaling option to scale the horizontal axis correctly" & vbCrLf & vbCrLf & "Charting will be slow if your table has a large number of rows! In this case you may wish to summarise your table before charting it" & vbCrLf & vbCrLf & "To proceed, please select a Data Column and a Label Column"

    End Function

End Class
