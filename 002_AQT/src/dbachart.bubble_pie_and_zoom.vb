' Event handlers for the chart form's design panel copy each control change into the selected
' series or axis (selected_series, selected_axis, chart) and then redraw. Purely visual settings
' use RefreshChart; settings that change series data call do_chart so the values are recalculated.
' Handlers that fire while the form is filling its own controls return early on TabLoading or
' loading_series, so loading never writes values back. Pie slices can be detached by clicking
' them, a menu edits the last label stored in a saved chart file, and the data-zoom toggle
' replaces the control's interactivity tools. Most handlers swallow exceptions without showing a
' message.
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard

Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form

#Region " Connection "
    ''' <summary>
    ''' Uses the main window's connect routine; unlike most handlers here, a failure is reported
    ''' through err_msg_simple.
    ''' </summary>
    Private Sub mendbs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mendbs.Click
        Try
            'this will open the connection dialog and connect to db
            dbamdi.database_connect(Nothing, False, False)
        Catch ex As Exception
            err_msg_simple("dbachart > menconn_Click: ", ex.Message, "")
        End Try
    End Sub
#End Region
#Region "Edit"
    ''' <summary>
    ''' Unchecks the panel menu item and collapses the split container's first panel together, so
    ''' the menu state matches the layout; errors are ignored.
    ''' </summary>
    Public Sub Hide_Design_Panel()
        Try
            menpanel.Checked = False
            sc.Panel1Collapsed = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the shared detail dialog's grid from the chart control through chart.DisplayValues,
    ''' hides its editor, hands over the current db and button_id, and then shows the dialog
    ''' modally.
    ''' </summary>
    Private Sub mendata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mendata.Click
        Try
            Dim cc As AQTChart
            dbadetail.f = Nothing
            cc = xc.Tag
            chart.DisplayValues(xc, dbadetail.xgDetail)
            dbadetail.ToolStripStatusLabel1.Text = ""
            dbadetail.Text = "Data Values"
            dbadetail.xgDetail.Visible = True
            dbadetail.ec.Visible = False
            dbadetail.db = db
            dbadetail.button_id = button_id
            ' db_group is read only when a connection object exists; otherwise dbg keeps whatever
            ' value it already had.
            If Not db Is Nothing Then dbadetail.dbg = db.db_group
            dbadetail.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Passes the source text to the text dialog through the shared txtdetail field; the edited
    ''' text is copied back only when the chart is not read-only, so a read-only chart can be viewed
    ''' but not changed.
    ''' </summary>
    Private Sub btnedsql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnedsql.Click
        txtdetail = txtsource.Text
        dbatxtdetail.ShowDialog()
        If readOnlyChart = False Then txtsource.Text = txtdetail
    End Sub

#End Region

#Region "Design"


#Region "Axis"

    Private Sub chklogarithmic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklogarithmic.CheckedChanged
        Try
            ' TabLoading is set while the tab's controls are being filled from the axis, so the
            ' checkbox state must not be written back and the chart must not be redrawn then.
            If TabLoading = True Then Exit Sub
            If chklogarithmic.Checked Then
                selected_axis.ScaleMode = AxisScaleMode.Logarithmic
            Else
                selected_axis.ScaleMode = AxisScaleMode.Linear
            End If
            RefreshChart()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btncustformat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncustformat.Click
        Try
            ' The text box content is applied as the axis custom format as typed, with no
            ' validation.
            selected_axis.ValueFormatting.CustomFormat = txtcustformat.Text
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

#End Region


    Private Sub chkscumm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkscumm.CheckedChanged
        Try
            ' The cumulative setting changes the series values, so this calls the same do_chart
            ' flags that the null-exclusion handler relies on to recalculate, not just
            ' RefreshChart.
            If loading_series = False Then
                If Not selected_series Is Nothing Then
                    selected_series.cummulative = chkscumm.Checked
                    do_chart(False, True, False, False, False, False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetDefaultDataFormat(ByVal s As AQTChartSeries, ByVal ax As Axis)
        Try
            ' Currency formatting is chosen when the series' data column is currency; every other
            ' column type gets plain number formatting.
            If s.DataColumnIsCurrency() Then
                ax.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Currency

            Else
                ax.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Number
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' Bubble chart
    Private Sub cmbbub_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbbub.SelectedIndexChanged
        Try
            Dim bubs As BubbleSeries
            bubs = selected_series.Series
            ' The selected index is assigned directly as the BubbleStyle value, so the combo items
            ' must stay in the same order as that enumeration.
            bubs.BubbleStyle = cmbbub.SelectedIndex
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub hsbubmin_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbubmin.Scroll
        Try
            Dim bubs As BubbleSeries
            bubs = selected_series.Series
            ' The scroll bar works in tenths, so a value of 25 gives a minimum bubble size of 2.5.
            If Not bubs Is Nothing Then bubs.MinSize = hsbubmin.Value / 10
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub hsmaxsize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbubmax.Scroll
        Try
            Dim bubs As BubbleSeries
            bubs = selected_series.Series
            ' Uses the same tenths scale as the minimum, so a value of 80 gives a maximum size of
            ' 8.0.
            If Not bubs Is Nothing Then bubs.MaxSize = hsbubmax.Value / 10
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbbubsizze_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbbubsizze.SelectedIndexChanged
        Try
            ' Changing the column that sizes the bubbles needs new data, so do_chart is called
            ' with its third flag rather than just redrawing.
            selected_series.bubble_sizecol = cmbbubsizze.SelectedItem
            do_chart(False, False, True, False, False, False)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnbubcolor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbubcolor.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bubs As BubbleSeries
            bubs = selected_series.Series
            If Not bubs Is Nothing Then
                ' The chart is redrawn only when the fill editor's ShowEditor call returns True.
                If bubs.BubbleFillEffect.ShowEditor Then
                    RefreshChart()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnbubbord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbubbord.Click
        Try
            If selected_series Is Nothing Then Exit Sub
            Dim bubs As BubbleSeries
            bubs = selected_series.Series
            If Not bubs Is Nothing Then
                ' Works like the fill button: the chart is redrawn only when the border editor
                ' returns True.
                If bubs.BubbleBorder.ShowEditor Then
                    RefreshChart()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Special"
    ''' <summary>
    ''' Hit-tests the mouse position. Axis hits are recognised but do nothing; only a data-point hit
    ''' on a pie series, with chkpiedet checked, changes the chart.
    ''' </summary>
    Private Sub xc_MouseDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xc.MouseDown
        Try
            'detachments
            Dim hit As HitTestResult = xc.HitTest(e.X, e.Y)
            Dim point_index As Integer
            Dim s As Series
            Dim value As Object

            If hit.ChartElement = ChartElement.Axis Then
                ' An axis was clicked!
            ElseIf (hit.ChartElement = ChartElement.Data) Then
                ' A data point was clicked! 
                ' If you need to identify a particular data point...
                point_index = hit.DataPointIndex
                s = hit.Series
                value = s.Values(point_index)
                Dim ch As Xceed.Chart.Core.Chart
                ch = hit.Chart

                If TypeOf (s) Is PieSeries And chkpiedet.Checked = True Then
                    Dim valser As Xceed.Chart.Core.DataSeries
                    Dim pies As PieSeries
                    pies = s
                    ' When the pie has no detachment values yet, a new data series holding one
                    ' zero per slice is built, so every slice index can be addressed afterwards.
                    If pies.Detachments.Count = 0 Then
                        Dim v As Object
                        valser = New Xceed.Chart.Core.DataSeries(CType(0, Xceed.Chart.Core.DataSeriesType), "detach", CType(8192, Xceed.Chart.Core.DataSeriesMask))
                        For Each v In s.Values
                            valser.Add(0)
                        Next v
                        pies.Detachments = valser
                    End If
                    ' Toggles the slice. For example, with txtpiedet set to 15, the first click
                    ' sets the slice to 15 and the second click sets it back to 0. Val returns 0
                    ' for non-numeric text, in which case the slice stays in place.
                    If pies.Detachments.Item(point_index) = 0 Then
                        pies.Detachments.Item(point_index) = Val(txtpiedet.Text)
                    Else
                        pies.Detachments.Item(point_index) = 0
                    End If
                    xc.Refresh()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Resets each detachment to 0 but keeps the entries, so the per-slice series built on click
    ''' can be reused; series that are not pies are ignored.
    ''' </summary>
    Private Sub Pie_Clear_Detachments(ByVal s As Series)
        Try
            Dim p As PieSeries
            Dim i As Integer
            If TypeOf (s) Is PieSeries Then
                p = s
                For i = 0 To p.Detachments.Count - 1
                    p.Detachments.Item(i) = 0
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnpiedet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpiedet.Click
        Try
            ' Clears the selected series' slices and then redraws the control directly.
            Pie_Clear_Detachments(selected_series.Series)
            xc.Refresh()
        Catch ex As Exception

        End Try
    End Sub


#End Region

    'LOAD CHART FROM FILE
    Private Sub meneditinfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles meneditinfo.Click
        Try
            Dim FileName As String = opt.querydir.value

            FileName = get_open_file_name(SaveFileName, "Chart Files (*.xcf)|*.xcf", 1, "Open Chart", Nothing, "")
            ' An empty name ends the handler without opening anything.
            If FileName = "" Then Exit Sub
            Try
                ' The file is loaded into a temporary ChartControl that the Using block disposes,
                ' so the form's own chart xc is not touched.
                Using chart0 As Xceed.Chart.ChartControl = New Xceed.Chart.ChartControl
                chart0.State.LoadFromFile(FileName)
                Dim i As Short = chart0.Labels.Count
                ' The last label is treated as the chart's info text. A file with no labels is
                ' loaded and released without showing the dialog.
                If i > 0 Then
                    'assume last label
                    Dim sconn As String = chart0.Labels.Item(i - 1).Text
                    txtdetail = sconn
                    ' flag1 is reset here and read after the dialog closes. The file is saved back
                    ' only when flag1 is True and the text differs from what was loaded, so an
                    ' unchanged file is not rewritten.
                    flag1 = False
                    dbatxtdetail.Text = "Chart Info for " & FileName
                    dbatxtdetail.ShowDialog()
                    dbatxtdetail.Text = "Detail"
                    If flag1 = True Then
                        If txtdetail <> sconn Then
                            chart0.Labels.Item(i - 1).Text = txtdetail
                            chart0.State.SaveToFile(FileName)
                        End If
                    End If

                End If
                End Using
            Catch ex As Exception
                ' Load and save errors are reported here; the outer Catch only covers the file
                ' dialog.
                err_msg_simple("dbachart > meneditinfo_Click: ", ex.Message, "")
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the y position 5 pixels below a control's bottom edge; for example, Top 10 and
    ''' Height 20 give 35.
    ''' </summary>
    Private Function AfterControl(ByVal ctl As Control) As Integer
        AfterControl = ctl.Top + ctl.Height + 5
    End Function
    Private Sub menbatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menbatch.Click
        Try
            Dim sql As String
            sql = GetChartScript()
            ' The generated chart script is prefixed with a SQL comment note and a blank line
            ' before it is handed to the batch dialog.
            sql = "--Note: the chart will be created in the file specified in the saveas clause" & vbCrLf & vbCrLf & GetChartScript()
            ShowBatchAdd(db, Nothing, sql, "")
        Catch ex As Exception

        End Try
    End Sub


    Private Sub chkdataavg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdataavg.CheckedChanged
        Try

            If Not selected_series Is Nothing Then
                selected_series.AverageNulls = chkdataavg.Checked
                ' Averaging nulls and the chkdatanull option are kept mutually exclusive, so
                ' turning this on clears the other box.
                If chkdataavg.Checked Then
                    chkdatanull.Checked = False
                End If
                ' While loading_series is set, the series property is still updated but no
                ' recalculation runs.
                If loading_series = False Then do_chart(False, True, False, False, False, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chknull_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chknull.CheckedChanged
        Try
            If TabLoading = True Then Exit Sub
            ' ExcludeNulls is a setting of the whole chart, not of the selected series.
            If Not chart Is Nothing Then
                chart.ExcludeNulls = chknull.Checked
                'It is important that this does a recalculate as each data series has to be recalculated to remove the nulls. If the
                'nulls property is set to exclude nulls, it will not calculate mins and maxes properly.
                do_chart(False, True, False, False, False, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkAdditionalAxis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdditionalAxis.CheckedChanged
        Try
            'If using a seperate y axis.
            If loading_series Then Exit Sub
            ' Binds the selected series to exactly one axis: a custom axis when the box is
            ' checked, otherwise axis 1 or axis 0 depending on chkSecondAxis. The series is then
            ' shown on that axis only.
            If Not selected_series Is Nothing And cmbseriestype.SelectedItem IsNot Nothing And TabLoading = False Then
                Dim a As Axis, s As Series

                s = selected_series.Series

                If s Is Nothing Then Exit Sub

                If chkAdditionalAxis.Checked Then
                    ' A stored AxisId above 6 that is still a valid index into the axes collection
                    ' is reused as it is. Otherwise an unused custom axis is taken, or a new one
                    ' is added on the side chosen by chkSecondAxis.
                    If selected_series.AxisId > 6 And selected_series.AxisId < xc.Charts.Item(0).Axes.Count Then
                        a = xc.Charts.Item(0).Axes.Item(selected_series.AxisId)
                    Else
                        a = chart.GetUnusedCustomAxis(xc.Charts.Item(0))
                        If a Is Nothing Then
                            If dbug Then mod_trace("chkAdditionalAxis_CheckedChanged", "Series " & selected_series.SeriesTitle & " creating new axis", "", "", "", "", "", "", "")
                            a = chart.AddCustomAxis(xc.Charts.Item(0), chkSecondAxis.Checked)
                        Else
                            If dbug Then mod_trace("chkAdditionalAxis_CheckedChanged", "Series " & selected_series.SeriesTitle & " using existing axis " & a.AxisId, "", "", "", "", "", "", "")
                        End If
                        ' Only a newly chosen axis stores its id on the series and takes the
                        ' series title; a reused axis keeps its current title.
                        selected_series.AxisId = a.AxisId
                        a.Title = selected_series.SeriesTitle
                    End If
                    ' The position is reapplied in both cases, so toggling chkSecondAxis moves a
                    ' reused axis as well.
                    chart.SetCustomAxisPosition(a, chkSecondAxis.Checked)
                Else
                    If chkSecondAxis.Checked Then
                        selected_series.AxisId = 1
                    Else
                        selected_series.AxisId = 0
                    End If
                End If


                For Each a In xc.Charts.Item(0).Axes
                    ' Axis ids 2 to 6 are skipped. For every other axis, display is turned on only
                    ' where the id equals the series' AxisId; for example, AxisId 7 turns display
                    ' on for axis 7 and off for 0, 1 and any other id above 6.
                    If a.AxisId < 2 Or a.AxisId > 6 Then
                        Dim d As Boolean
                        d = a.AxisId = selected_series.AxisId
                        s.DisplayOnAxis(a.AxisId, d)
                        If dbug And d = True Then mod_trace("chkAdditionalAxis_CheckedChanged", "Series " & s.Name & " displayed on axis " & a.AxisId, "", "", "", "", "", "", "")
                        ' The target axis is made visible here; hiding unused axes is left to
                        ' ShowHideAxes below.
                        If d = True Then a.Visible = True
                    End If
                Next


                ' The chart is refreshed before axis visibility and titles are reset, and
                ' Load_Series_Info then reloads the panel from the new binding.
                RefreshChart()
                chart.ShowHideAxes(xc.Charts.Item(0))
                chart.SetAxisTitles(xc.Charts.Item(0), False, True, 0)
                Load_Series_Info()

            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Axis"
    Private Sub hsscalepos_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsscalepos.Scroll
        Try
            ' The scroll value is used directly as the axis position offset, with no scaling.
            selected_axis.PositionOffset = hsscalepos.Value
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkshowaxis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkshowaxis.CheckedChanged
        Try
            ' Skipped during TabLoading, like the other axis checkboxes, so filling the tab does
            ' not hide or show the axis.
            If TabLoading = True Then Exit Sub
            selected_axis.Visible = chkshowaxis.Checked
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub mendz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mendz.Click
        ' The menu item's current check state decides whether zoom is turned on or off.
        ChartDataZoom(mendz.Checked)
    End Sub
    Private Sub ChartDataZoom(ByVal active As Boolean)
        'set the control manually
        'set the datapan too
        Try
            ' Sets the menu check and the "chartdzoom" toolbar button from the same flag, so both
            ' stay in step whichever one triggered the change.
            mendz.Checked = active
            butt_setchecked(Me.ts, "chartdzoom", active)
            ' Clearing first stops tools from piling up when zoom is turned on repeatedly; turning
            ' zoom off leaves no interactivity tools at all.
            xc.InteractivityOperations.Clear()
            If active Then
                Dim op As Object
                ' Zoom and pan are always added together, so a zoomed chart can also be dragged.
                op = New DataZoomTool()

                xc.InteractivityOperations.Add(op)
                op = New DataPanTool()
                xc.InteractivityOperations.Add(op)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
