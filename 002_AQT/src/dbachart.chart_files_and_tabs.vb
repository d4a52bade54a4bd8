' Handles chart-type selection, saving and opening chart files, the horizontal and 3D toggles, and
' per-tab control loading for a charting form built on Xceed Chart. Event handlers change settings
' on the shared chart object (series types, top-N filtering for pies, label column) and then
' redraw through do_chart or RefreshChart. Load_Controls fills the controls of the currently
' selected tab from chart state and sets TabLoading, so handlers fired by those assignments do not
' write values back. The settingListBoxes and horzChanged flags likewise stop handlers from
' reacting while code itself changes the list boxes or the horizontal check box. Most handlers
' swallow exceptions silently, while the save and open paths report them through err_msg_simple.
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Grid
Imports Xceed.Editors
Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form

    ' =============================================================================
    Private Sub lstcharttype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstcharttype.SelectedIndexChanged
        Try
            ' When the list has no selection (for example after it is cleared), the handler exits
            ' before changing any visibility or chart state.
            If lstcharttype.SelectedItem Is Nothing Then Exit Sub

            ' The options group is hidden first and shown again only for bar and area, the two
            ' types that call Load_lststacked.
            gpbmult.Visible = False  ' hide bar options
            Dim chartype As String = lstcharttype.SelectedItem.ToString
            ' Only bar and area take any action here; the other listed types fall through with no
            ' extra controls.
            Select Case chartype
                Case "bar"
                    Load_lststacked(chartype)
                    gpbmult.Visible = True
                Case "pie"
                Case "line"
                Case "area"
                    Load_lststacked(chartype)
                    gpbmult.Visible = True
                Case "point"
                Case "bubble"
                Case Else
            End Select

            Dim mes As String = ""
            ' A pie chart is limited to its highest 10 values. With 3 series, mes also warns that
            ' only the first is charted. Any other type resets to charting all values, so
            ' switching away from pie undoes the limit.
            If chartype = "pie" Then   ' force highest 10 
                If chart.chart_series.Count > 1 Then mes = "For a Pie chart, only the first series will be charted." & vbCrLf & vbCrLf
                mes = mes + "By default, only the highest 10 values will be included in the Pie Chart. This can be changed on the Data tab"
                chart.ChartAll = False
                chart.ChartHighest = True
                chart.ChartNumVals = 10
            Else
                chart.ChartAll = True
                chart.ChartHighest = False
            End If
            ' Called after ChartAll and ChartHighest are set, so it sees the new filtering flags.
            chart.SetAutoLabelText()

            ' The message label is visible only when mes is non-empty, which happens only for pie.
            Dim MakeMessVisible As Boolean = mes <> ""
            lblChartTypeMess.Text = mes
            lblChartTypeMess.Visible = MakeMessVisible
            ' The message and the options group both sit just below GroupBox2. Pie never shows
            ' gpbmult, and bar or area never produce a message, so the two never appear together.
            If MakeMessVisible Then lblChartTypeMess.Top = AfterControl(GroupBox2)
            If gpbmult.Visible Then gpbmult.Top = AfterControl(GroupBox2)

            SetTbSeriesChk(chartype)
            ' Load_Controls sets TabLoading and then assigns lstcharttype.SelectedItem, which
            ' fires this handler. Exiting here keeps that load from retyping every series and
            ' redrawing, though the series check boxes above are still updated.
            If TabLoading Then Exit Sub
            ' Every series gets the same type, so a chart never mixes types through this list.
            For Each s As AQTChartSeries In chart.chart_series
                s.SeriesType = chartype
            Next
            do_chart(False, False, True, False, False, False)
        Catch ex As System.Exception
        End Try
    End Sub
    ' ===========================================================================
    Function GetChartType() As String
        ' chart types retrun the same function type for all series, so 
        ' just get the series type from the first series
        Dim chartype As String = ""
        Try
            ' The type is taken from the first series actually on the chart. The list box is
            ' consulted only when the chart has no series.
            If xc.Charts(0).Series.Count > 0 Then
                chartype = chart.GetSeriesType(xc.Charts(0).Series.Item(0))  ' first series would otherwisebe bar
            Else
                If lstcharttype.SelectedItem IsNot Nothing Then chartype = lstcharttype.SelectedItem.ToString
            End If
        Catch ex As System.Exception
        End Try
        ' An empty result, whether from no series and no selection or from a caught exception,
        ' defaults to bar.
        If chartype = "" Then chartype = "bar"
        Return chartype
    End Function
    ' =======================================================================
    Private Sub lststats_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstdata.SelectedIndexChanged, lstlabels.SelectedIndexChanged
        Dim boxlabel As Boolean
        Dim boxdata As Boolean
        Try
            ' SetListBoxes and the layout loader set settingListBoxes while they change selections
            ' and checks, so no redraw runs for each item.
            If settingListBoxes Then Exit Sub
            ' Captured before set_chart_options runs, so the comparison below is made against the
            ' old label column.
            Dim PreviousLabelColumnName As String = chart.LabelColumnName

            set_chart_options()

            If sender Is lstdata Then   ' data checked boxes
                boxdata = True
            Else     ' via labels 
                boxlabel = True
                Dim LabelColumnName As String = CType(sender, ListBox).SelectedItem
                ' The title is overwritten only when a different column was picked, so selecting
                ' the same column again keeps the current title.
                If LabelColumnName <> PreviousLabelColumnName Then
                    chart.LabelColumnTitle = LabelColumnName
                End If
            End If

            ' The X scale is reset because the data or label columns feeding it have changed.
            reset_scale(xc.Charts(0).Axis(StandardAxis.PrimaryX))
            ' Exactly one of boxlabel and boxdata is true, telling do_chart which list triggered
            ' the change.
            do_chart(False, False, True, boxlabel, boxdata, False)

            ' Whether scaling can be used depends on the data just charted, so it is checked after
            ' the redraw.
            Dim success As Boolean = chart.CanUseScaling
            chkScaling.Enabled = success

        Catch ex As System.Exception
        End Try
    End Sub
    ' ==============================================================================
    Private Sub comcback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles comcback.Click
        Try
            ' When no wall is selected, the fill editor opens for the whole chart background.
            If selected_wall Is Nothing Then
                xc.Background.FillEffect.ShowEditor()  ' edit char background fill
            Else
                selected_wall.FillEffect.ShowEditor()  ' edit char background fill
            End If
            ' Refreshes so that any fill change made in the editor appears on the chart.
            RefreshChart()
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub mensave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensave.Click
        Try
            SaveChart()
        Catch ex As System.Exception
            err_msg_simple("dbachart > mensave_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub SaveChart()
        Try
            ' SaveFileName seeds the dialog. An empty result means the user cancelled.
            Dim SaveName As String = get_save_file_name(SaveFileName, "Chart Files (*.xcf)|*.xcf", 1, "Save Chart", opt.querydir.value, True)
            If SaveName = "" Then Exit Sub
            ' A name that already ends in xcf is kept unchanged; otherwise ".xcf" is appended, so
            ' "sales" becomes "sales.xcf".
            If SaveName.EndsWith("xcf") = False Then SaveName = SaveName & ".xcf"
            ' Remembered so that later save and open dialogs start from this name.
            SaveFileName = SaveName
            ' The caption is copied from sbutt before saving so that it is written with the chart.
            chart.ChartCaption = sbutt.Text
            chart.saveFileName = SaveFileName
            chart.SaveChart(xc)

        Catch ex As Exception
            err_msg_simple("dbachart > SaveChart: ", ex.Message, "")
        End Try
    End Sub
    Private Sub SaveChartXML_unused()
    End Sub
    Private Sub menload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menload.Click
        open_chart(True)
    End Sub
    ''' <summary>
    ''' With ApplyToData true (the menu path), only the file's layout is applied to the current
    ''' data, and the chart, SQL and script settings are left alone. With it false, the file is
    ''' opened for viewing and its name is remembered.
    ''' </summary>
    Private Sub open_chart(ByVal ApplyToData As Boolean)
        Try
            Dim ChartDir As String = opt.querydir.value
            Dim fname As String = get_open_file_name(SaveFileName, "Chart Files (*.xcf)|*.xcf", 1, "Open Chart", Nothing, "")
            If fname = "" Then Exit Sub
            ' The existence check is skipped for names that IsDLFile accepts.
            If IsDLFile(fname) = False Then
                If fileexists(fname, True) = False Then Exit Sub
            End If

            If ApplyToData Then
                chart.LoadLayoutFile(xc, fname, SetChart:=False, SetSQL:=False, SetScriptAttributes:=False)
                do_chart(False, False, True, False, False, False)
            Else
                open_chart_for_viewing(fname)
                SaveFileName = fname
            End If
            ' Both branches end by reloading the current tab's controls and the caption.
            Load_Controls(tc.SelectedIndex)
            set_caption()
        Catch ex As Exception
            err_msg_simple("dabchart > menload: ", ex.Message, "")
        End Try
    End Sub
    Private Sub unused_load_layout_file(ByVal fname As String)
    End Sub

    ''' <summary>
    ''' If the file is missing, loading the layout is skipped, but the column and list-box steps
    ''' below still run.
    ''' </summary>
    Private Overloads Sub load_chart_file(ByVal chartfile As String, ByVal GetColInfo As Boolean, ByVal RedoListBoxes As Boolean, ByVal LoadChartInfo As Boolean, ByVal LoadSQLInfo As Boolean, ByVal SetScriptAttributes As Boolean)
        If fileexists(chartfile, True) Then
            chart.LoadLayoutFile(xc, chartfile, LoadChartInfo, LoadSQLInfo, SetScriptAttributes)
        End If
        If GetColInfo Then
            ' querycols is cleared first and then refilled by load_cols, which receives it by
            ' reference.
            chart.querycols = Nothing
            Dim samecols As Boolean
            load_cols(chart.querycols, samecols)
        End If
        If RedoListBoxes Then SetListBoxes()
    End Sub
    Private Sub unused_load_layout_string(ByVal inline As String, ByVal layoutdir As String, ByVal LoadCheckBoxes As Boolean)
        Try
            ' FromScript yields a file name. A name with no directory part is resolved against
            ' layoutdir.
            Dim fname As String = chart.FromScript(inline, False)
            If file_dir(fname) = "" Then
                fname = layoutdir & "\" & fname
            End If
            load_chart_file(fname, False, True, False, False, True)
            SetListBoxes()

            If LoadCheckBoxes Then

                ' for all controls that have values on a tab - set the form values right now
                ' otherwise the values will show up togehter with the chart when changing
                ' chart types

                ' lstStacked will be set in Load_Controls

                settingListBoxes = True

                ' settingListBoxes is set above, so rebuilding these lists does not fire redraws
                ' through lststats_SelectedIndexChanged. Each series column is added already
                ' checked.
                lstdata.Items.Clear()
                For Each cs As AQTChartSeries In chart.chart_series
                    lstdata.Items.Add(cs.ColName, True)
                Next

                lstlabels.Items.Clear()
                ' A label column is added and selected only when one is set, so an empty name
                ' leaves the label list empty.
                If chart.LabelColumnName <> "" Then
                    lstlabels.Items.Add(chart.LabelColumnName)
                    lstlabels.SelectedIndex = 0
                End If

                settingListBoxes = False

                Dim ax As Core.Axis = xc.Charts(0).Axis(Core.StandardAxis.PrimaryX)
                Dim c As ValueFormat = ax.ValueFormatting.Format
                ' The axis date format is copied into chart settings only when the axis format is
                ' not Custom.
                If c <> ValueFormat.Custom Then
                    chart.AxisDateFormat = c
                    chart.AxisCustomFormat = ax.ValueFormatting.CustomFormat
                End If

                do_chart(True, True, False, False, False, False)
            End If

            Load_Controls(tc.SelectedIndex)  ' and reload current

        Catch ex As Exception
            err_msg_simple("dbachart > load_layout_string: ", ex.Message, "")
            ' The flag is cleared in the handler so that a failure does not leave the list boxes
            ' ignored afterwards.
            settingListBoxes = False
        End Try
    End Sub
    Private Sub SetListBoxes()
        Try
            settingListBoxes = True
            Dim i As Short
            Dim found As Boolean

            ' Selects the first label item equal to the chart's label column and stops there.
            For i = 0 To lstlabels.Items.Count - 1
                If lstlabels.Items(i) = chart.LabelColumnName Then
                    lstlabels.SetSelected(i, True) : found = True : Exit For

                End If
            Next
            ' If the label column is missing from the list, for example "Region", it is appended
            ' and selected.
            If Not found AndAlso chart.LabelColumnName <> "" Then
                lstlabels.Items.Add(chart.LabelColumnName)
                lstlabels.SelectedItem = chart.LabelColumnName
            End If

            Dim s As AQTChartSeries
            ' Each data item is checked when it matches any series ColName. Items that match
            ' nothing keep their current check state and are not unchecked.
            For i = 0 To lstdata.Items.Count - 1
                For Each s In chart.chart_series
                    If lstdata.Items(i) = s.ColName Then lstdata.SetItemChecked(i, True)
                Next
            Next
            settingListBoxes = False
        Catch ex As System.Exception
        End Try

    End Sub
    ' -------------------------------------------------------------------------------
    ' -------------------------------------------------------------------------------
    Private Sub chkhoriz_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkhoriz.CheckedChanged
        ' if horzChanged is set, then don't fire event, just watch for the user to do it
        ' if we need to change the value on the chart
        Try
            ' ChartHorizontal sets horzChanged while it assigns chkhoriz.Checked, so the event
            ' that assignment raises returns here instead of recursing.
            If horzChanged Then Exit Sub
            ChartHorizontal(chkhoriz.Checked)
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub ChartHorizontal(ByVal hor As Boolean)
        Try

            Dim ch As Core.Chart = xc.Charts(0)
            horzChanged = True
            Dim TickLabelsInside As Integer = CInt(chart.Get_PreDefined_TextLayout(ch.Axis(Core.StandardAxis.PrimaryX)))
            Dim cat_tickslayout As Integer = CInt(chart.Get_PreDefined_TextLayout(ch.Axis(Core.StandardAxis.PrimaryY)))
            Dim ValueX_tickLabelsLayout As Integer = CInt(chart.Get_PreDefined_TextLayout(ch.Axis(Core.StandardAxis.SecondaryY)))
            Dim ValueY_tickLabelsLayout As Integer = CInt(chart.Get_PreDefined_TextLayout(ch.Axis(Core.StandardAxis.Depth)))

            ' Horizontal mode uses side-tilted text on the X axis and standard text on both Y
            ' axes; vertical mode reverses this.
            If hor Then
                ch.PredefinedChartStyle = Xceed.Chart.Core.PredefinedChartStyle.HorizontalLeft
                ch.Axes(StandardAxis.PrimaryX).SetPredefinedTextLayout(PredefinedTextLayout.TiltedSide)
                ch.Axes(StandardAxis.PrimaryY).SetPredefinedTextLayout(PredefinedTextLayout.TiltedStandard)
                ch.Axes(StandardAxis.SecondaryY).SetPredefinedTextLayout(PredefinedTextLayout.TiltedStandard)
            Else
                ch.PredefinedChartStyle = Xceed.Chart.Core.PredefinedChartStyle.Vertical
                ch.Axes(StandardAxis.PrimaryX).SetPredefinedTextLayout(PredefinedTextLayout.TiltedStandard)
                ch.Axes(StandardAxis.PrimaryY).SetPredefinedTextLayout(PredefinedTextLayout.TiltedSide)
                ch.Axes(StandardAxis.SecondaryY).SetPredefinedTextLayout(PredefinedTextLayout.TiltedSide)
            End If

            chkhoriz.Checked = hor
            ' Keeps the toolbar button in step with the check box.
            butt_setchecked(ts, "charthor", hor)
            RefreshChart()
            horzChanged = False
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub lststacked_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lststacked.SelectedIndexChanged
        Try
            do_chart(False, False, True, False, False, False)
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub chk3d_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3d.CheckedChanged
        Try
            Chart3d(chk3d.Checked)
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' ThreeD is passed ByRef so that a request forced off in 64-bit mode is reported back as
    ''' false.
    ''' </summary>
    Private Sub Chart3d(ByRef threeD As Boolean)
        Try
            ' In a 64-bit process a 3D request is turned into 2D with a message. Setting
            ' chk3d.Checked to false then fires chk3d_CheckedChanged again with false, which
            ' passes without a message.
            If is_64bit_mode() And threeD Then
                MsgBox("3D charts are not available in 64-bit AQT")
                threeD = False
            End If
            chart.Chart3d(xc) = threeD
            chk3d.Checked = threeD
            butt_setchecked(ts, "chart3d", threeD)
            ' The current tab is reloaded because 3D changes what it shows, such as the shadow
            ' option and the list of walls.
            Load_Controls(tc.SelectedIndex)  ' set all controls on current tab
        Catch ex As System.Exception
            MsgBox("Error drawing chart " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both tab events are handled, so a single tab change can load the controls twice.
    ''' </summary>
    Private Sub tc_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.TabIndexChanged, tc.SelectedIndexChanged
        Try
            Load_Controls(tc.SelectedIndex)  ' set all controls on current tab
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' TabLoading is cleared after the Try block, so an exception while loading does not leave it
    ''' set.
    ''' </summary>
    Public Overloads Sub Load_Controls(ByVal tabindex As Short)
        ' Load all the controls for the current tabindex with the current box default values

        TabLoading = True  'very important in preventing tab_selectedcchanged from meessing up check boxes
        Try
            ' Tab 6 is the data tab and tab 7 the general tab, although the cases below list 7
            ' first.
            Select Case tabindex
                Case 0 ' General 
                    If chart IsNot Nothing Then
                        chkScaling.Enabled = chart.CanUseScaling
                    End If

                Case 1  ' Chart Type
                    ' This assignment fires the chart-type handler, which returns early because
                    ' TabLoading is set.
                    lstcharttype.SelectedItem = GetChartType()
                    chk3d.Checked = chart.Chart3d(xc)

                    chkhoriz.Checked = xc.Charts(0).PredefinedChartStyle = Xceed.Chart.Core.PredefinedChartStyle.HorizontalLeft
                    lststacked.SelectedItem = chart.stacked_type
                    chkcumm.Checked = chart.Cummulative
                Case 2  ' series
                    ' The series selection is cleared so that the series tab starts with nothing
                    ' selected.
                    selected_series = Nothing
                    load_lstseries(lstSeries, 0)
                    Load_ZAxis_cols()   ' only for bubble chart
                    Load_SeriesControls()  ' set values on controls

                Case 3  ' labels
                    selected_seriesL = Nothing
                    load_lstseries(lstseriesL, 0)
                    Load_Labels()

                Case 4  ' legend
                    Load_Legend()

                Case 5 ' axis and scales
                    Load_Axes()
                Case 7
                    Load_General()
                Case 6
                    load_Data_Tab()
            End Select

        Catch ex As System.Exception
        End Try
        TabLoading = False
    End Sub
    Private Sub Load_SeriesControls()

        Try
            ' Shadows are offered only for 2D charts.
            chkshadow.Enabled = chart.Chart3d(xc) = False

            If selected_axis IsNot Nothing Then
            End If

            chkSecondAxis.Enabled = True
            ' Any pie series on the chart disables the secondary-axis option.
            For Each s As Series In xc.Charts(0).Series
                If TypeOf s Is PieSeries Then
                    chkSecondAxis.Enabled = False
                    Exit For
                End If
            Next

        Catch ex As System.Exception
        End Try
    End Sub
    ' ==========================================================================================================
    '                                     Labels
    ' ==========================================================================================================

    Private Sub Load_Labels()
        Try
            ' Set again here because this method also runs outside Load_Controls. When called from
            ' Load_Controls, it clears the flag itself before returning.
            TabLoading = True

            ' The combos are rebuilt before SetLabelFormatControls selects from them. The second
            ' combo starts with a blank entry so it can show no second field.
            Load_Label_combos(cmbLabelDisplay, False)
            Load_Label_combos(cmbLabelDisplay2, True)

            If selected_seriesL IsNot Nothing Then
                If selected_seriesL.Series IsNot Nothing Then
                    Dim s As Series = selected_seriesL.Series
                    ' Labels count as shown only when the mode is Every.
                    chkShowLabel.Checked = (s.DataLabels.Mode = DataLabelsMode.Every)
                    txtlabelNum.Value = CDec(s.DataLabels.DrawEvery.ToString)
                    SetLabelFormatControls(cmbLabelDisplay, cmbLabelDisplay2, s.DataLabels.Format)

                    ' The alignment index means Spider, Rim or Center for pie series, and Top,
                    ' Center or Bottom for all others.
                    If TypeOf s Is PieSeries Then
                        Select Case DirectCast(s, PieSeries).LabelMode
                            Case PieLabelMode.Spider : cmbAlignment.SelectedIndex = 0
                            Case PieLabelMode.Rim : cmbAlignment.SelectedIndex = 1
                            Case PieLabelMode.Center : cmbAlignment.SelectedIndex = 2
                        End Select

                    Else
                        Select Case s.DataLabels.VertAlign
                            Case GraphicsCore.VertAlign.Top : cmbAlignment.SelectedIndex = 0
                            Case GraphicsCore.VertAlign.Center : cmbAlignment.SelectedIndex = 1
                            Case GraphicsCore.VertAlign.Bottom : cmbAlignment.SelectedIndex = 2
                        End Select
                    End If
                End If
            End If

            ' When no series is selected, the check state left from before decides whether the
            ' four label controls are enabled.
            If chkShowLabel.Checked Then
                cmbAlignment.Enabled = True
                txtlabelNum.Enabled = True
                cmbLabelDisplay.Enabled = True
                cmbLabelDisplay2.Enabled = True
            Else
                cmbAlignment.Enabled = False
                txtlabelNum.Enabled = False
                cmbLabelDisplay.Enabled = False
                cmbLabelDisplay2.Enabled = False
            End If

            TabLoading = False
        Catch ex As Exception
            err_msg_simple("dbachart > Load_Labels: ", ex.Message, "")
            TabLoading = False
        End Try

    End Sub
    Private Sub Load_Label_combos(ByVal cmb As ComboBox, ByVal addspace As Boolean)
        Try
            cmb.Items.Clear()
            If addspace Then cmb.Items.Add("")
            cmb.Items.Add("Label")
            cmb.Items.Add("Value")
            cmb.Items.Add("Percent")

            If selected_seriesL IsNot Nothing Then
                ' Size is offered only for bubble series.
                If selected_seriesL.SeriesType = "bubble" Then cmb.Items.Add("Size")
            End If
            ' Selects the first item, which is the blank entry in the combo built with addspace.
            cmb.SelectedIndex = 0

        Catch ex As System.Exception
        End Try
    End Sub
    ' =======================================================================================================================
    '                                Load General tab
    ' =======================================================================================================================    
    Private Sub Load_General()
        Try
            Load_Listheader(False)
            chklabauto.Checked = chart.autolabel
            lstback.Items.Clear()
            lstback.Items.Add("Background")
            lstback.Items.Add("Back wall")
            Dim is3d As Boolean = chart.Chart3d(xc)
            ' A 2D chart lists only the background and the back wall; 3D adds the floor and three
            ' more walls.
            If is3d Then
                lstback.Items.Add("Floor")
                lstback.Items.Add("Front wall")
                lstback.Items.Add("Left wall")
                lstback.Items.Add("Right wall")
            End If
            cmbLightScheme.Enabled = is3d
            ' The light scheme defaults to index 1 only when 3D is on and nothing is chosen yet.
            If is3d = True And cmbLightScheme.SelectedItem Is Nothing Then cmbLightScheme.SelectedIndex = 1  ' default to moderate

        Catch ex As Exception
        End Try

    End Sub
    ' ---------------------------------------------------------------------------------------------------------------
    '          ----- verify and control SQL source; database, and source --- 
    ' - ------------------------------------------------------------------------------------------------

    Public Sub load_Data_Tab()
        Try

            Dim myget As Boolean = chart.get_data_from_sql
            If myget Then optsource2.Checked = True Else optsource1.Checked = True
            ' Both source options are enabled only when xg exists and the SQL text is non-empty.
            myget = xg IsNot Nothing
            optsource1.Enabled = myget And chart.sql <> ""
            optsource2.Enabled = myget And chart.sql <> ""
            txtsource.Text = chart.sql
            load_cmbdbs()
            If chart.db IsNot Nothing Then cmbdbs.Text = chart.db.name Else cmbdbs.Text = chart.dbname
            txtdatatime.Text = chart.DataTime

            txtnumvals.Text = chart.GetNumValues(xc).ToString
            ' ChartAll wins over ChartHighest; when neither is set, the "only" option is selected.
            If chart.ChartAll Then rbChartAll.Checked = True Else If chart.ChartHighest Then rbChartTop.Checked = True Else rbChartOnly.Checked = True
            txtDataNum.Text = chart.ChartNumVals
            chkother.Checked = chart.ExcludeUseOther
            txtother.Text = chart.ExcludeOtherString

            xgex_colname_combo.Items.Clear()
            ' The exclusion column combo lists the checked data columns, then the selected label
            ' columns, each wrapped as a one-element row array.
            For Each i In lstdata.CheckedItems
                xgex_colname_combo.Items.Add(New Object() {i})
            Next
            For Each i In lstlabels.SelectedItems
                xgex_colname_combo.Items.Add(New Object() {i})  ' sort by colname
            Next
            ' The grid is rebuilt from ExcludeVals, with cells 0, 1 and 2 holding the column,
            ' operator and value.
            xgex.DataRows.Clear()
            For Each ex As AQTChartEx In chart.ExcludeVals
                With xgex.DataRows.AddNew
                    .Cells(0).Value = ex.ExcludeCol
                    .Cells(1).Value = ex.ExcludeOp
                    .Cells(2).Value = ex.ExcludeVal
                    .EndEdit()
                End With
            Next
            ' Column widths are set only when at least one exclusion row exists.
            If xgex.DataRows.Count > 0 Then GridSetColWidth(xgex, 200, False, -1, False, Nothing)
        Catch ex As Exception
        End Try

    End Sub
    ' ----------------------------------------------------------
    Private Sub lstSeries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSeries.SelectedIndexChanged
        Try
            ' Refreshes the series details each time the selection in the series list changes.
            Load_Series_Info()
        Catch ex As Exception
        End Try
    End Sub

End Class
