' Handles the legend, label-format, chart-script and X-axis scaling parts of the chart form. Event
' handlers copy control values into the chart control's first legend, the selected series or the
' primary X axis, then redraw through RefreshChart or do_chart. Many handlers return at once while
' TabLoading is set, so filling controls from a loaded chart neither writes back nor redraws.
' setvars prepares the AQTChart wrapper, save file name and caption; setcols then queries the
' data, fills the label and data lists and draws. Scaling is split: chkScaling records the choice
' and redraws, SetScalingMode picks the axis scale and value format from the label column type,
' and SetXScaleMode sets the date-time or numeric auto scales.
Imports aqtdbinterface

Partial Class dbachart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a legend format string into selections in two combo boxes. A format with a space is
    ''' split by split_two into two tokens. A format without one is a single token. Worked example:
    ''' "&lt;percent&gt;" has no space, so useLabel becomes "percent" after the brackets are
    ''' removed, cmb1 gets index 2 and cmb2 gets index 0.
    ''' </summary>
    Private Sub SetLabelFormatControls(ByVal cmb1 As ComboBox, ByVal cmb2 As ComboBox, ByVal labelFormat As String)
        Try


        Catch ex As Exception
        End Try

        ' An empty format leaves both combos on their current selections.
        If labelFormat = "" Then Exit Sub
        Dim useLabel As String  'what text are we searching for depends on whether labelFormat contains a space which separates two labels
        Dim usevalue As String
        Dim sep As String
        Dim SameLine As Boolean

        Try

            useLabel = ""
            usevalue = ""
            If labelFormat.Contains(" ") Then
                sep = " "
                SameLine = True
                split_two(labelFormat, sep, useLabel, usevalue, SameLine)
            Else
                ' A single token fills only the first combo; usevalue stays empty, so the second
                ' combo later picks index 0.
                useLabel = labelFormat.Trim.ToLower
                usevalue = ""
            End If


            'user msut specify <label> in column 1 text box
            useLabel = useLabel.Replace("<", "") : useLabel = useLabel.Replace(">", "")
            ' Angle brackets are removed so that "<size>" and "size" match the same case below.
            usevalue = usevalue.Replace("<", "") : usevalue = usevalue.Replace(">", "")
            ' cmb1 must list label, value, percent and size in that order at indices 0 to 3. Any
            ' unknown token falls back to label.
            Select Case useLabel.ToLower.Trim
                Case "label" : cmb1.SelectedIndex = 0
                Case "value" : cmb1.SelectedIndex = 1
                Case "percent" : cmb1.SelectedIndex = 2
                Case "size" : cmb1.SelectedIndex = 3
                Case Else : cmb1.SelectedIndex = 0
            End Select

            ' cmb2 is shifted by one because its index 0 means no second part. For example,
            ' "value" is index 2 here but index 1 in cmb1.
            Select Case usevalue.ToLower.Trim
                Case "" : cmb2.SelectedIndex = 0
                Case "label" : cmb2.SelectedIndex = 1
                Case "value" : cmb2.SelectedIndex = 2
                Case "percent" : cmb2.SelectedIndex = 3
                Case "size" : cmb2.SelectedIndex = 4
                Case Else : cmb2.SelectedIndex = 0
            End Select

        Catch ex As Exception
            ' Errors, such as an index beyond a combo's item count, are reported in a message
            ' instead of being raised.
            err_msg_simple("dbachart > SetLabelFormatControls: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the predefined legend style chosen by index. It then reads the legend's margins back
    ''' into the scroll bars so they show the margins that come with that style. If a margin lies
    ''' outside a scroll bar's Minimum/Maximum, setting Value throws and the catch reports it.
    ''' </summary>
    Private Sub cmbLegendPlace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLegendPlace.SelectedIndexChanged
        Try
            If TabLoading Then Exit Sub

            Me.xc.Legends(0).SetPredefinedLegendStyle(cmbLegendPlace.SelectedIndex)
            hsbHor.Value = Me.xc.Legends(0).HorizontalMargin
            hsbVer.Value = Me.xc.Legends(0).VerticalMargin
            ' Applies the rows/columns choice again so it stays in effect after the style change.
            Me.xc.Legends(0).Data.ExpandMode = cmbRowsCols.SelectedIndex

            RefreshChart()

        Catch ex As Exception
            err_msg_simple("dbachart > cmbLegendPlace_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the legend row count. cmbRowsCols enables nudRow only in FixedRowCount mode. Errors
    ''' here are silently ignored.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudRow.ValueChanged
        Try
            If TabLoading Then Exit Sub
            Me.xc.Legends(0).Data.RowCount = nudRow.Value
            RefreshChart()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' No TabLoading check, so each keystroke and any programmatic fill of the box updates the
    ''' legend header and redraws.
    ''' </summary>
    Private Sub txtHeader_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeader.TextChanged
        Try
            Me.xc.Legends(0).Header.Text = txtHeader.Text
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtFooter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFooter.TextChanged
        Try
            Me.xc.Legends(0).Footer.Text = txtFooter.Text
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The scroll bar value is passed straight through as the legend backplane transparency
    ''' percentage.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbTrans.Scroll
        Try
            Me.xc.Legends(0).Backplane.FillEffect.SetTransparencyPercent(hsbTrans.Value)
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The value written here is the same margin that cmbLegendPlace reads back into this scroll
    ''' bar.
    ''' </summary>
    Private Sub hsbHor_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbHor.Scroll
        Try

            Me.xc.Legends(0).HorizontalMargin = hsbHor.Value
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub hsbVer_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbVer.Scroll
        Try
            Me.xc.Legends(0).VerticalMargin = hsbVer.Value
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Must run before setcols, because it creates the AQTChart wrapper around xc that setcols and
    ''' most handlers use. If chartfile is given it becomes the save file; otherwise a name is
    ''' derived from the query or table. In view-only mode the caption is not built, because
    ''' openexistingchart is set.
    ''' </summary>
    Public Sub setvars(ByVal tname As String, ByVal qname As String, ByVal sql As String, _
    ByVal get_data_from_sql As Boolean, ByVal indb As AQTDatabase, ByVal chart_spec As String, _
    ByVal parent_button As String, ByVal ChartCaption As String, _
    Optional ByVal chartfile As String = "", Optional ByVal viewonly As Boolean = False)
        Try
            parent_butt_id = parent_button
            If chartfile <> "" Then
                SaveFileName = chartfile
            Else
                SaveFileName = get_chart_filename(qname, tname)
            End If
            chart = New AQTChart(xc)
            chart.sql = sql
            chart.get_data_from_sql = get_data_from_sql
            chart.db = indb
            ' The abort button is only offered when data is fetched by SQL.
            Me.comabort.Visible = get_data_from_sql
            openexistingchart = viewonly
            If viewonly = False Then
                'caption displayed at top of chart 
                chart_caption = ChartCaption
                ' Caption fallback order: the given ChartCaption, then the query's file name, then
                ' the table name.
                If chart_caption = "" Then
                    If qname <> "" Then
                        Me.chart_caption = file_name(file_fname(qname))
                    Else
                        chart_caption = tname
                    End If
                End If
                'set caption in chart 
                chart.AddHeaderFooter(xc, True, chart_caption, False)
            End If

            chartspec = chart_spec

            ' Clears the query info record before the chart is drawn.
            init_query_info_type(qinfo)

        Catch ex As Exception
            err_msg_simple("dbachart > setvars: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the query and splits its columns between the two lists. The first numgroupbycols
    ''' columns become label choices, and the rest are added as checked data series. Example: five
    ''' columns with numgroupbycols = 2 give two label entries and three checked data entries.
    ''' </summary>
    Public Sub setcols(ByVal sql As String, ByVal numgroupbycols As Int16)
        Dim cmsg As String
        Dim colnum As Int16
        Try
            chart.sql = sql
            chart.get_data_from_sql = True

            cmsg = chart.get_data(xc, Nothing, statmsg, comabort, Nothing, True, qr)
            colnum = 0
            ' settingListBoxes stays True while the lists are rebuilt. It is cleared after the Try
            ' block, so it is reset even when the query or fill fails.
            settingListBoxes = True
            Me.lstdata.Items.Clear()
            Me.lstlabels.Items.Clear()

            ' With no column info from the query, the lists stay empty and no chart is drawn.
            If Not chart.querycols Is Nothing Then
                For Each qc As aqtcolinfo In chart.querycols
                    colnum += 1
                    If colnum <= numgroupbycols Then
                        Me.lstlabels.Items.Add(qc.colname)
                    Else
                        Me.lstdata.Items.Add(qc.colname, True)
                    End If
                Next
                ' Selects the first label column so a label source exists before drawing.
                If Me.lstlabels.Items.Count > 0 Then Me.lstlabels.SelectedIndex = 0

                'if we have a chart mapped to this table then draw it
                do_chart(False, False, True, False, False, False)
            End If
        Catch ex As Exception
            err_msg_simple("dbachart > setcols: ", ex.Message, "")
        End Try
        settingListBoxes = False
    End Sub

    'set name of chart template file 
    Private Function get_chart_filename(ByVal queryname As String, ByVal tabname As String) As String
        ' Builds the .xcf template path. With a query name, it uses the query's directory and file
        ' name. With only a table name, it uses opt.querydir and the table name lowercased, with
        ' spaces and dots turned into underscores. Example: table "My Data.tbl" gives
        ' "my_data_tbl.xcf". With neither name, the result is an empty string.
        Dim filename As String
        Dim dir As String
        Dim pos As Int16
        Dim fname As String

        Try
            dir = opt.querydir.value
            filename = ""
            pos = 0
            fname = ""
            If queryname <> "" Then
                dir = file_dir(queryname)
                ' pos is 0, so Mid starts at character 1 and keeps the whole name.
                filename = Mid(file_name(file_fname(queryname)), pos + 1) & ".xcf"
            ElseIf tabname <> "" Then
                filename = LCase(Replace(tabname, " ", "_"))
                filename = Replace(filename, ".", "_") & ".xcf"
            Else
                filename = "chart.xcf"
                Return fname
            End If
            ' Removing a trailing backslash first ensures the directory and file name are joined
            ' by exactly one separator.
            dir = remove_last_char(dir, "\")
            fname = dir & "\" & filename

        Catch ex As Exception
            err_msg_simple("dabchart > get_chart_filename: ", ex.Message, "")
            fname = ""
        End Try
        get_chart_filename = fname
    End Function

    Private Sub SaveChartAsImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveChartAsImageToolStripMenuItem.Click
        Try
            ' Opens the chart control's own image export dialog.
            Me.xc.ImageExport.ShowDialog()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub OpenChartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menopenchart.Click
        Try
            open_chart(False)
            ' The caption is refreshed after loading so the window reflects the opened chart.
            set_caption()
        Catch ex As Exception
            err_msg_simple("dbachart > OpenChartToolStripMenuItem_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub setControls()
        Dim lInputSource As Boolean
        Try
            ' Refresh needs a data source: either SQL text or a grid (xg).
            lInputSource = IIf(chart.sql <> "" Or Not xg Is Nothing, True, False) 'charts data is either sql or a grid
            Me.gbyData.Enabled = Not readOnlyChart
            Me.gbyLabel.Enabled = Not readOnlyChart

            'chart buttons
            Me.comchart.Enabled = Not readOnlyChart
            Me.menref.Enabled = (Not readOnlyChart) And lInputSource

            'If chart action menu is invoked from data grid side panel then there is a readOnly property & all controls are disabled
            Me.lstcharttype.Enabled = Not readOnlyChart
            Me.cmbseriestype.Enabled = Not readOnlyChart
            Me.lststacked.Enabled = Not readOnlyChart
            Me.txtsource.Enabled = Not readOnlyChart
            Me.cmbdbs.Enabled = Not readOnlyChart
            Me.gpbData.Enabled = Not readOnlyChart
            Me.gpbExc.Enabled = Not readOnlyChart

            ' Toolbar items are looked up by key and skipped when absent, so a toolbar without
            ' them does not raise.
            If ts.Items("charttype") IsNot Nothing Then ts.Items.Item("charttype").Enabled = Not readOnlyChart
            If ts.Items("ChartRefresh") IsNot Nothing Then ts.Items.Item("ChartRefresh").Enabled = Not readOnlyChart

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switches the legend between Automatic and Disabled, then enables or disables the legend
    ''' editing groups to match.
    ''' </summary>
    Private Sub chkShowLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowLegend.CheckedChanged
        Try
            If TabLoading Then Exit Sub
            If chkShowLegend.Checked = True Then
                xc.Legends(0).Mode = Xceed.Chart.Core.LegendMode.Automatic
            Else
                xc.Legends(0).Mode = Xceed.Chart.Core.LegendMode.Disabled
            End If
            SetLegendControls(chkShowLegend.Checked, GetChartType)
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' All legend groups follow showLegend. The label group is also limited to pie charts, matching
    ''' cmbDisplay1_SelectedIndexChanged, which only changes pie series.
    ''' </summary>
    Private Sub SetLegendControls(ByVal showLegend As Boolean, ByVal stype As String)
        Try
            If showLegend = True Then
                gpbLegendLayout.Enabled = True : gpbLegendTitles.Enabled = True : hsbTrans.Enabled = True
                'legend label editing only allowed on pie charts
                If stype = "pie" Then
                    gpbLegendLabels.Enabled = True
                Else
                    gpbLegendLabels.Enabled = False
                End If
            Else
                gpbLegendLayout.Enabled = False : gpbLegendTitles.Enabled = False : hsbTrans.Enabled = False : gpbLegendLabels.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtChartLabel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChartLabel.TextChanged
        Try
            If TabLoading Then Exit Sub
            Dim ltext As String
            ltext = txtChartLabel.Text
            ' An empty box is shown as "label" rather than leaving an invisible label.
            If ltext = "" Then ltext = "label"
            ' The caption object keeps the raw text. The displayed label gets the text after
            ' Replace_Chart_Parms expands it.
            If Not selected_chart_caption Is Nothing Then selected_chart_caption.labeltext = ltext
            ltext = chart.Replace_Chart_Parms(ltext)
            If Not selected_label Is Nothing Then selected_label.Text = ltext
            ' Repaints the label list so its entry shows the new text.
            Me.lstlabel.Refresh()

            RefreshChart()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkother_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkother.Click
        Try
            chart.ExcludeUseOther = Me.chkother.Checked
            ' Redraws so the exclude/other setting takes effect at once.
            do_chart(False, True, False)

        Catch ex As Exception
            err_msg_simple("chkother", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Wired to CheckedChanged. Showing nulls and averaging are exclusive, so checking this box
    ''' unchecks chkdataavg.
    ''' </summary>
    Private Sub chkdatanull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdatanull.CheckedChanged

        Try
            If Not selected_series Is Nothing Then
                selected_series.ShowNulls = chkdatanull.Checked
                If chkdatanull.Checked = True Then chkdataavg.Checked = False
                ' While loading_series is set, the series controls are being filled, so no redraw
                ' happens.
                If Not loading_series Then do_chart(False, True, False)
            End If
        Catch
        End Try
    End Sub

    Private Sub btnup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnup.Click
        Try
            move_lstseries_item(True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btndown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndown.Click
        Try
            move_lstseries_item(False)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the SeqNo of the selected series with its neighbour, then reloads the list selecting
    ''' the neighbour's index, so the selection follows the moved series. Example: with index 2
    ''' selected, moving up swaps the SeqNo of items 2 and 1 and reselects index 1. At either end of
    ''' the list, nothing changes.
    ''' </summary>
    Private Sub move_lstseries_item(ByVal moveup As Boolean)
        Try
            Dim sq As Int16
            Dim aqs1 As AQTChartSeries
            Dim aqs2 As AQTChartSeries
            Dim t As Int16
            sq = Me.lstSeries.SelectedIndex
            If sq < 0 Then Exit Sub
            aqs1 = Me.lstSeries.Items.Item(sq)
            If moveup Then
                sq -= 1
            Else
                sq += 1
            End If
            If sq < 0 Or sq >= Me.lstSeries.Items.Count Then Exit Sub
            aqs2 = Me.lstSeries.Items.Item(sq)
            t = aqs1.SeqNo
            aqs1.SeqNo = aqs2.SeqNo
            aqs2.SeqNo = t
            ' selected_series is cleared before the list is rebuilt from the new order.
            selected_series = Nothing
            load_lstseries(Me.lstSeries, sq)
            do_chart(False, False, True, False, True)
            SetTbSeriesChk(GetChartType)

        Catch ex As Exception
            err_msg_simple("dbachart > move_lstseries_item: ", ex.Message, "")
        End Try
    End Sub

    Private Sub lstseriesL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstseriesL.SelectedIndexChanged
        Try
            If Me.lstseriesL.SelectedItem Is Nothing Then Exit Sub

            ' selected_seriesL is only replaced when the item is an AQTChartSeries. Load_Labels
            ' then uses whatever series was last selected.
            If TypeOf (Me.lstseriesL.SelectedItem) Is AQTChartSeries Then selected_seriesL = CType(Me.lstseriesL.SelectedItem, AQTChartSeries)

            Load_Labels()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbRowsCols_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRowsCols.SelectedIndexChanged
        Try
            If TabLoading Then Exit Sub
            ' The combo index is cast directly to the legend expand mode, so the combo items must
            ' be in the same order as that enum.
            Me.xc.Legends(0).Data.ExpandMode = cmbRowsCols.SelectedIndex
            If Me.xc.Legends(0).Data.ExpandMode = Xceed.Chart.Core.LegendExpandMode.FixedRowCount Then nudRow.Enabled = True Else nudRow.Enabled = False
            RefreshChart()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The index is cast to a predefined text layout. It is stored on the chart for the X and/or Z
    ''' axis, depending on the Xaxis and Zaxis flags, and then applied to selected_axis.
    ''' </summary>
    Private Sub cmbXLabels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbXLabels.SelectedIndexChanged
        Dim selAlign As Xceed.Chart.Core.PredefinedTextLayout
        Try
            If TabLoading Then Exit Sub
            selAlign = CType(cmbXLabels.SelectedIndex, Xceed.Chart.Core.PredefinedTextLayout)
            If Xaxis Then chart.PreDefinedTextLayout = cmbXLabels.SelectedIndex
            If Zaxis Then chart.ZAxisLabelAlignment = selAlign
            selected_axis.SetPredefinedTextLayout(selAlign)
            RefreshChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menscript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menscript.Click
        Try
            Dim sdiff As String
            sdiff = GetChartScript()
            msg_box(sdiff, Me, "Chart script statement")
            Exit Sub

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a one-time reminder that the template must be saved first, since the script refers to
    ''' SaveFileName. The chart's caption is taken from sbutt. On any error the result is an empty
    ''' string.
    ''' </summary>
    Private Function GetChartScript() As String

        Try
            If Not HaveDoneChartMessage Then
                MsgBox("Note: before running your Chart script, you must save the chart template with File > Save Chart")
                HaveDoneChartMessage = True
            End If
            chart.saveFileName = SaveFileName
            chart.ChartCaption = sbutt.Text
            GetChartScript = chart.ToScript(xc, False, True, SaveFileName)
        Catch ex As Exception
            GetChartScript = ""
        End Try
    End Function

    ''' <summary>
    ''' Applies the numeric box to the selected label series' DrawEvery setting for data labels.
    ''' Nothing happens without a selected series that has an underlying chart series.
    ''' </summary>
    Private Sub txtlabelNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtlabelNum.ValueChanged
        Try
            If TabLoading Then Exit Sub
            If Not selected_seriesL Is Nothing Then
                If Not selected_seriesL.Series Is Nothing Then
                    selected_seriesL.Series.DataLabels.DrawEvery = txtlabelNum.Value
                    RefreshChart()
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbachart > selectedindexchanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Both legend combos share this handler. LabelFormat builds the format string from the two
    ''' selections, which is the reverse of SetLabelFormatControls. Only pie series take the format.
    ''' </summary>
    Private Sub cmbDisplay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLegendDisplay1.SelectedIndexChanged, cmbLegendDisplay2.SelectedIndexChanged
        Try
            If TabLoading Then Exit Sub
            If Not selected_series Is Nothing Then
                If Not selected_series.Series Is Nothing Then
                    If selected_series.SeriesType = "pie" Then
                        selected_series.Series.Legend.Format = LabelFormat(cmbLegendDisplay1, cmbLegendDisplay2)
                        RefreshChart()
                    End If
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dabchart > cmbLabelDisplay_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' No TabLoading check: the flag is stored and do_chart is called with its scaling argument set
    ''' whenever the box changes.
    ''' </summary>
    Private Sub chkScaling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaling.CheckedChanged
        chart.ScalingSelected = chkScaling.Checked
        do_chart(False, False, False, False, False, True)

    End Sub

    ''' <summary>
    ''' Scaling is used only when the box is checked and the chart reports CanUseScaling. Type codes
    ''' D, S and T select a date-time scale with DateTime, TimeOfDay or Duration formatting; D also
    ''' uses the configured date format. C and N select a numeric scale. Any other code leaves the
    ''' scale mode unchanged but still sets ScalingSelected. Otherwise the axis goes back to a
    ''' dimension scale with number formatting.
    ''' </summary>
    Private Sub SetScalingMode()
        Dim haxis As Xceed.Chart.Core.Axis
        Dim labeltype As String
        Try

            haxis = xc.Charts(0).Axis(Xceed.Chart.Core.StandardAxis.PrimaryX)
            If chkScaling.Checked And chart.CanUseScaling Then
                labeltype = chart.LabelColType
                Select Case labeltype
                    Case "D"
                        SetXScaleMode(True)
                        haxis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.DateTime
                        haxis.ValueFormatting.CustomFormat = opt.date_format.valueS
                    Case "S"
                        SetXScaleMode(True)
                        haxis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.TimeOfDay
                    Case "T"
                        SetXScaleMode(True)
                        haxis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Duration
                    Case "C", "N"
                        haxis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Number
                        SetXScaleMode(False)
                End Select
                chart.ScalingSelected = True
            Else
                haxis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Dimension
                haxis.ValueFormatting.Format = Xceed.Chart.Utilities.ValueFormat.Number
                chart.ScalingSelected = False
            End If
        Catch ex As Exception
            err_msg_simple("dbachart > chkScaling: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' True selects a date-time scale, and False a numeric scale. The relevant scales use automatic
    ''' min, max and labels so the range follows the data. The False branch also sets the
    ''' logarithmic scale to automatic.
    ''' </summary>
    Private Sub SetXScaleMode(ByVal d As Boolean)
        Dim haxis As Xceed.Chart.Core.Axis
        Try

            haxis = xc.Charts(0).Axis(Xceed.Chart.Core.StandardAxis.PrimaryX)
            If d Then
                haxis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.DateTime
                haxis.DateTimeScale.AutoMax = True : haxis.DateTimeScale.AutoMin = True : haxis.DateTimeScale.AutoLabels = True
            Else
                haxis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Numeric
                haxis.NumericScale.AutoMax = True : haxis.NumericScale.AutoMin = True : haxis.NumericScale.AutoLabels = True
                haxis.LogarithmicScale.AutoMax = True : haxis.LogarithmicScale.AutoMin = True : haxis.LogarithmicScale.AutoLabels = True
            End If
        Catch ex As Exception
            err_msg_simple("dbachart > SetXScaleMode: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the shared date dialog with the current minimum and the label column type. An empty
    ''' dbadate_result leaves the minimum unchanged; otherwise SetMinMax(True) applies the new
    ''' minimum.
    ''' </summary>
    Private Sub btnMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMin.Click
        Try
            dbadate.db = db
            dbadate.indate = txtMin.Text
            dbadate.datatype = chart.LabelColType
            dbadate.ShowDialog()
            If dbadate_result <> "" Then
                txtMin.Text = dbadate_result
                SetMinMax(True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as btnMin using the maximum; SetMinMax(False) applies it. Both buttons read the
    ''' shared dbadate_result, so only the dialog just closed counts.
    ''' </summary>
    Private Sub btnMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMax.Click
        Try
            dbadate.db = db
            dbadate.indate = txtMax.Text
            dbadate.datatype = chart.LabelColType
            dbadate.ShowDialog()
            If dbadate_result <> "" Then
                txtMax.Text = dbadate_result
                SetMinMax(False)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
