' Sets up an MDI chart window: it registers a toolbar button with the parent, builds the toolbar
' and the list boxes, and fills the label and numeric data column lists from a grid or from query
' column info. It then takes one of three paths: open an existing chart for viewing, build one
' from a script in chartspec, or load a saved chart file and start a new one if there is none.
' Each path ends with do_chart. do_chart checks the list box choices with check_chart_options,
' turns them into active series with set_chart_options, fetches data through the shared chart
' object and draws into xc. New resets chartspec, openexistingchart and HaveLoadedCols, so a
' caller must set them after construction and before the form loads. Flags such as loading_form,
' drawing_chart and settingListBoxes mark work in progress.
Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Xceed.Chart.Standard
Imports System.Drawing.Drawing2D
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Shared
Imports Syncfusion.Drawing
Imports Xceed.Grid
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Chart.Utilities
Imports Xceed.Editors.TextBox
Imports Xceed.Editors
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Drawing.BoundsConverter
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

#Region "Dbachart"
Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here: the toolbar, defaults, list boxes and grid are built before any columns
    ''' or chart file are loaded, because the later steps fill and read those controls. An exception
    ''' in any step goes to err_msg_simple and skips the steps after it.
    ''' </summary>
    Sub dbachart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim is3d As Boolean
        Dim havecols As Boolean
        Try
            loading_form = True
            Call initialise_form(Me)
            Call set_backcolor(Me, db)
            sc.BackColor = Me.BackColor
            sc.SplitterDistance = 300
            SetBoxColors(System.Drawing.Color.LightGray)
            showcaption = 0
            Dim header As String = "Chart results"
            ' dbachart_seq grows by one for every chart window loaded, so each window passes its
            ' own sequence number to add_button.
            dbachart_seq = dbachart_seq + 1
            button_id = dbamdi.add_button(Me, "chart", header, "G", dbachart_seq, sbutt, parent_butt_id)
            HaveDoneChartMessage = False
            lblmsg.Text = do_msg()
            Call init_ts(ts)
            default_toollist = "ChartLock,save,print,,charttype:a,,chart3d,charthor,,chartdzoom,,ChartRefresh,abort"
            toolbar_id = "chart"
            Call show_toolbar()
            Call set_defaults()
            Call load_charttype_listboxes()
            Call setup_grid()
            ' Both temporary tab pages are taken out of the tab control each time, so the user
            ' never sees them.
            tc.TabPages.Remove(tptemp1)
            tc.TabPages.Remove(tptemp2)


            ' havecols goes ByRef into the collection overload of load_cols, which sets it True
            ' only when running the query returned error text. Despite its name, it flags an SQL
            ' error, not the presence of columns.
            havecols = False
            ' Columns are loaded up front only for a brand-new chart. A source grid takes priority
            ' over the query column collection.
            If Not openexistingchart And chartspec = "" Then
                ' The grid overload has no error flag, so havecols stays False on this path.
                If Not xg Is Nothing Then
                    Call load_cols(xg)
                Else
                    Call load_cols(chart.querycols, havecols)

                End If
                HaveLoadedCols = True
                ' The "no numeric columns" warning is skipped when load_cols has already shown an
                ' SQL error, so the user is not given two messages for one failure.
                If lstdata.Items.Count = 0 And Not havecols Then
                    MsgBox("Your table does not have any numeric columns; as a result it cannot be charted", MsgBoxStyle.Exclamation)
                End If
            End If

            ' This is the three-way choice: an existing chart opened for viewing, a chart built
            ' from a script spec, or a chart file under SaveFileName that is loaded if present and
            ' otherwise started fresh.
            If openexistingchart Then
                Call open_chart_for_viewing(SaveFileName)
            ElseIf chartspec <> "" Then
                SetupChartNum(False)
                ' FromScript both builds the chart from the spec and returns the chart's file
                ' name. That name is needed for load_chart_file below.
                SaveFileName = chart.FromScript(chartspec, True)  ' need this to get chart info
                'all chart specs sent from AQT should have a path, but just in case they also are sent as just a file name
                If file_dir(SaveFileName) = "" Then SaveFileName = opt.querydir.value & "\" & SaveFileName  ' since it does not contain info about where are they are
                ' If FromScript left querycols as Nothing, load_cols runs the query itself to get
                ' the column info.
                Call load_cols(chart.querycols, havecols)
                Call load_chart_file(SaveFileName, False, True, False, False, True)
                Call SetListBoxes()
                ' Only fullrefresh is True, but do_chart fetches data when getdata Or fullrefresh,
                ' so this call still fetches, then draws.
                Call do_chart(False, False, True, False, False, False)

                haveloadedlayout = True
            Else
                ' fileexists decides between reloading a saved layout and drawing a new chart from
                ' the current list box choices.
                If fileexists(SaveFileName, True) Then
                    SetupChartNum(False)
                    load_chart_file(SaveFileName, False, True, True, False, True)
                    Call SetListBoxes()
                    Call do_chart(False, False, True, False, False, False)
                Else
                    SetupChartNum(True)
                    Call do_chart(False, False, True, False, False, False)
                End If
            End If

            Call set_caption()
            '' if the charts are being opened load chart series and set chart starting point

            is3d = (xc.Charts(0).PredefinedChartStyle = PredefinedChartStyle.HorizontalLeft)
            ' is3d holds whether the first chart's style is PredefinedChartStyle.HorizontalLeft.
            ' It feeds the horizontal setting: a new or loaded chart has it applied through
            ' ChartHorizontal, while an opened chart only has its checkbox and toolbar button
            ' synced.
            If Not openexistingchart Then
                Call load_lstseries(lstSeries, 0)
                Call Load_Series_Info()
                Call ChartHorizontal(is3d)
            Else
                chkhoriz.Checked = is3d
                Call butt_setchecked(ts, "charthor", is3d)
            End If
            '' if charts are being opened set scaling option 
            chkScaling.Checked = chart.ScalingSelected
            ' The 3D setting is reapplied on every path, after the scaling checkbox has been
            ' synced from the chart.
            Call Chart3d(chart(xc))
            '' set the show toolbar menu item here
            If Not menToolbar Is Nothing Then menToolbar.Checked = xct.Visible
            Me.Show()

            Call do_resize()


        Catch ex As Exception
            Call err_msg_simple("dbachart > Load: ", ex.Message, "")
        End Try

        ' The flag is cleared outside the Try, so it goes back to False even when a load step
        ' throws.
        loading_form = False
    End Sub
    Public Sub SetupChartNum(ByVal NewChart As Boolean)
        Try
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes the caption as header text on xc through the chart object, with True and index 0
    ''' passed along.
    ''' </summary>
    Public Sub SetHeader(ByVal caption As String)
        chart.SetHeaderFooterText(xc, True, caption, 0)
    End Sub
    ''' <summary>
    ''' Failures here, including in InitializeComponent, are swallowed, so the form is still built
    ''' and the three state fields may be left unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            Me.MdiParent = dbamdi
            dbamdi.Show()
            chartspec = ""
            openexistingchart = False
            HaveLoadedCols = False
        Catch ex As Exception
        End Try

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' The tool list comes from saved toolbar settings, with default_toollist as fallback. The
    ''' abort button starts disabled, and do_chart enables it only while data is being fetched.
    ''' </summary>
    Private Sub show_toolbar()
        Dim ddbut As ToolStripDropDownButton
        Dim item As ToolStripMenuItem

        Try
            toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
            Call setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)
            butt_setenabled(ts, "abort", False)
            ' The user's tool list may leave out the chart type dropdown. It is cleared before its
            ' six items are added, so a repeat call does not duplicate them. Each new item gets
            ' its own MenuItemClicked handler.
            If ts.Items("charttype") Is Nothing = False Then
                ddbut = ts.Items("charttype")
                ddbut.DropDownItems.Clear()
                add_toolbar_dropdownitem(ddbut, "Bar", "chartbar", "chartbar", False, "", True, "")
                add_toolbar_dropdownitem(ddbut, "Line", "chartline", "chartline", False, "", True, "")
                add_toolbar_dropdownitem(ddbut, "Pie", "chartpie", "chartpie", False, "", True, "")
                add_toolbar_dropdownitem(ddbut, "Area", "chartarea", "chartarea", False, "", True, "")
                add_toolbar_dropdownitem(ddbut, "Point", "chartpoint", "chartpoint", False, "", True, "")
                add_toolbar_dropdownitem(ddbut, docase("bubble", 3, False), "chartbubble", "chartbubble", False, "", True, "")
                For Each item In ddbut.DropDownItems
                    AddHandler item.Click, AddressOf MenuItemClicked
                Next

            End If


        Catch ex As Exception
            Call err_msg_simple("dbachart > show_toolbar: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' The item's Name picks the chart type. Any name not listed changes nothing, but the check
    ''' marks are still updated.
    ''' </summary>
    Private Sub MenuItemClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'should only be called by toolbar
        Dim lastpart As String
        Try
            Dim item As ToolStripMenuItem
            item = CType(sender, ToolStripMenuItem)
            Select Case item.Name
                Case "chartbar"
                    Call ChangeChartType("bar")
                Case "chartline"
                    Call ChangeChartType("line")
                Case "chartpie"
                    Call ChangeChartType("pie")
                Case "chartarea"
                    Call ChangeChartType("area")
                Case "chartpoint"
                    Call ChangeChartType("point")
                Case "chartbubble"
                    Call ChangeChartType("bubble")
            End Select
            'now indicate which menu item has been selected 
            lastpart = item.Name.Replace("chart", "")
            Call SetTbSeriesChk(lastpart)
        Catch
        End Try
    End Sub
    '' This subroutine unchecks all other items but the one that was clicked on
    Private Sub SetTbSeriesChk(ByVal chartType As String)
        Dim ddbut As ToolStripDropDownButton
        Dim item As ToolStripMenuItem
        Try
            ' Exits quietly when the user's toolbar has no chart type dropdown.
            If ts.Items("charttype") Is Nothing Then Exit Sub
            ddbut = ts.Items("charttype")
            For Each item In ddbut.DropDownItems
                item.Checked = False
                If item.Text.ToLower.Trim = chartType.ToLower.Trim Then
                    item.Checked = True
                End If
            Next
        Catch
        End Try

    End Sub
    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Every grid column title goes into the labels list. Only columns whose Tag is an aqtcolinfo
    ''' with col_type2 equal to "N" go into the data list, so an untagged column can be a label but
    ''' never data. Errors are swallowed with no message.
    ''' </summary>
    Private Sub load_cols(ByVal xg As Xceed.Grid.GridControl)
        Dim acol As Xceed.Grid.Column
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Const numeric As String = "N"

        Try
            Me.lstlabels.Items.Clear()
            For Each acol In xg.Columns
                Me.lstlabels.Items.Add(acol.Title)
            Next
            lstdata.Items.Clear()
            For Each acol In xg.Columns
                If Not TypeOf acol.Tag Is aqtdbinterface.aqtcolinfo Then Continue For
                colinfo = acol.Tag
                Select Case col_type2(colinfo.coltype)
                    Case numeric
                        lstdata.Items.Add(acol.Title)
                End Select
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A Nothing qcols makes get_data run the query to obtain chart.querycols. If that is still
    ''' Nothing, the status bar shows the returned error text or "No column info" and the method
    ''' exits with both lists untouched. has_sqlerr becomes True only when error text came back.
    ''' </summary>
    Public Sub load_cols(ByVal qcols As VB.Collection, ByRef has_sqlerr As Boolean)
        Dim acol As aqtdbinterface.aqtcolinfo
        Const numeric As String = "N"
        Dim res As String

        Try
            has_sqlerr = False
            If qcols Is Nothing Then
                res = chart.get_data(xc, Nothing, statmsg, comabort, Nothing, True, qr)
                ' qcols is ByVal, so this reassignment only affects the local copy used for the
                ' loops below.
                qcols = chart.querycols
                If qcols Is Nothing Then
                    If res <> "" Then
                        statmsg.Text = "Error processing query" & res
                        has_sqlerr = True
                        MsgBox(res)
                    Else
                        statmsg.Text = "No column info"
                    End If
                    Exit Sub
                End If

            End If
            lstlabels.Items.Clear()
            For Each acol In qcols
                lstlabels.Items.Add(acol.colname)
            Next
            lstdata.Items.Clear()
            For Each acol In qcols
                Select Case col_type2(acol.coltype)
                    Case numeric
                        lstdata.Items.Add(acol.colname)
                End Select
            Next
        Catch ex As Exception
            Call err_msg_simple("dbachart > load_cols: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the lists from the chart itself: the labels list holds only the label column,
    ''' auto-selected, and the data list holds each active series, added already checked.
    ''' settingListBoxes is True while this runs and is reset after the Try even on error.
    ''' </summary>
    Private Sub load_cols_from_AQTChart()
        Dim acol As AQTChartSeries
        settingListBoxes = True
        Try
            lstlabels.Items.Clear()
            'load the labels box just wih the label column name
            If chart.LabelColumnName <> "" Then
                lstlabels.Items.Add(chart.LabelColumnName)
                lstlabels.SelectedIndex = 0  ' automatically select it

            End If
            lstdata.Items.Clear()
            'load each active series
            For Each acol In chart.chart_series_active
                lstdata.Items.Add(acol.ColName, True)
            Next
        Catch
        End Try
        settingListBoxes = False
    End Sub
    ''' <summary>
    ''' Six chart types, with cmbseriestype copied from lstcharttype so both lists have the same
    ''' items in the same order. The defaults are "bar" (index 0) and "clustered" (index 1).
    ''' </summary>
    Private Sub load_charttype_listboxes()
        Try
            lstcharttype.Items.Clear()
            lstcharttype.Items.Add("bar")
            lstcharttype.Items.Add("pie")
            lstcharttype.Items.Add("line")
            lstcharttype.Items.Add("area")
            lstcharttype.Items.Add("point")
            lstcharttype.Items.Add("bubble")
            '' set up stack options 
            lststacked.Items.Clear()
            lststacked.Items.Add("none")
            lststacked.Items.Add("clustered")
            lststacked.Items.Add("stacked")
            lststacked.Items.Add("stackedperc")
            lstcharttype.SelectedItem = lstcharttype.Items(0)
            lststacked.SelectedItem = lststacked.Items(1)
            cmbseriestype.Items.Clear()
            For Each opt As Object In lstcharttype.Items
                cmbseriestype.Items.Add(opt)
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Bar gets all four stacking options. Area has no "clustered". Any other type leaves the list
    ''' empty, since it is cleared first.
    ''' </summary>
    Private Sub Load_lststacked(ByVal chartT As String)
        Try
            lststacked.Items.Clear()
            Select Case chartT
                Case "bar"
                    lststacked.Items.Add("none")
                    lststacked.Items.Add("clustered")
                    lststacked.Items.Add("stacked")
                    lststacked.Items.Add("stackedperc")
                Case "area"
                    lststacked.Items.Add("none")
                    lststacked.Items.Add("stacked")
                    lststacked.Items.Add("stackedperc")
            End Select
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The list holds the AQTChartSeries objects themselves, in chart_series_sorted order. selitem
    ''' is selected only if that index exists, so an empty series set leaves nothing selected.
    ''' </summary>
    Private Sub load_lstseries(ByVal lst As System.Windows.Forms.ListBox, ByVal selitem As Short)

        Dim s As AQTChartSeries
        Try
            lst.Items.Clear()
            For Each s In chart.chart_series_sorted
                lst.Items.Add(s)
            Next
            If lst.Items.Count > selitem Then
                lst.SelectedItem = lst.Items(selitem)
            End If
        Catch ex As Exception
            Call err_msg_simple("dbachart > load_lstseries: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Copies legend 0's settings into the legend tab controls. cmbRowsCols takes the integer value
    ''' of ExpandMode as its index, so its items must follow that enum's order. The pie label format
    ''' controls are loaded only when the selected series is a PieSeries.
    ''' </summary>
    Private Sub Load_Legend()
        Try
            chkShowLegend.Checked = (xc.Legends(0).Mode = LegendMode.Automatic)
            cmbRowsCols.SelectedIndex = CInt(xc.Legends(0).Data.ExpandMode)
            If Not selected_series Is Nothing Then
                If TypeOf (selected_series.Series) Is PieSeries Then
                    SetLabelFormatControls(cmbLegendDisplay1, cmbLegendDisplay2, selected_series.pie_LegendFormat)
                End If
            End If
            cmbLegendPlace.SelectedIndex = chart.GetPredefinedLegendStyle(xc.Legends(0))
            nudRow.Value = xc.Legends(0).Data.RowCount
            txtHeader.Text = xc.Legends(0).Header.Text
            txtFooter.Text = xc.Legends(0).Footer.Text


            hsbHor.Value = xc.Legends(0).HorizontalMargin
            hsbVer.Value = xc.Legends(0).VerticalMargin
            SetLegendControls(chkShowLegend.Checked, GetChartType())
            RefreshChart()
        Catch ex As Exception
            Call err_msg_simple("dbachart > Load_Legend: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' X and Y always appear. Secondary Y appears only when visible, and Z only when
    ''' chart.ZAxisUsed. Axes with AxisId above 6 are numbered from 1, e.g. AxisId 7 becomes
    ''' "ExtraAxis1". The X axis is then selected and its details loaded.
    ''' </summary>
    Public Sub Load_Axes()
        Try
            lstAxes.Items.Clear()

            lstAxes.Items.Add("X Axis (horizontal)")
            lstAxes.Items.Add("Y Axis (vertical)")
            If xc.Charts(0).Axis(StandardAxis.SecondaryY).Visible Then
                lstAxes.Items.Add("Secondary Y Axis (right)")
            End If
            If chart.ZAxisUsed Then lstAxes.Items.Add("Z Axis")
            Dim extraAxis As Xceed.Chart.Core.Axis
            For Each extraAxis In xc.Charts(0).Axes
                If extraAxis.AxisId > 6 Then 'Avoid the 6 default axes
                    lstAxes.Items.Add("ExtraAxis" & (extraAxis.AxisId - 6).ToString)
                End If
            Next

            lstAxes.SelectedIndex = 0
            selected_axis_type = "X"
            selected_axis = xc.Charts(0).Axis(StandardAxis.PrimaryX)
            Xaxis = True
            cmbXLabels.SelectedIndex = chart.Get_PreDefined_TextLayout(selected_axis)
            Load_Axis_Info()
        Catch ex As Exception
            Call err_msg_simple("dbachart > Load_Axes: ", ex.Message, "")
        End Try
    End Sub
    Private Sub comchart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comchart.Click
        Try
            ' Fetches and reloads the data without the full refresh, so set_chart_options and
            ' DrawChart are not run from this button.
            Call do_chart(True, True, False)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Three guards make this a no-op while a tab is loading, for a read-only chart, or while a
    ''' draw is already running. drawing_chart blocks re-entry and is cleared at the end on every
    ''' path. getdata fetches fresh data, loaddata reloads it into xc, and fullrefresh reapplies the
    ''' list box choices and redraws.
    ''' </summary>
    Private Sub do_chart(ByVal getdata As Boolean, ByVal loaddata As Boolean, ByVal fullrefresh As Boolean, Optional ByVal SetXAxisTitle As Boolean = False, Optional ByVal SetYAxisTitle As Boolean = False, Optional ByVal RedrawChart As Boolean = False)
        Dim msg As String
        Dim n As Integer
        Try
            n = 0
            If TabLoading Then Exit Sub
            If readOnlyChart Then Exit Sub
            If drawing_chart Then Exit Sub
            drawing_chart = True
            ' A non-empty message means a required choice is missing. The chart is hidden and the
            ' message is shown instead.
            msg = check_chart_options()
            If msg <> "" Then
                xc.Visible = False
                statmsg.Text = msg
                lblmsg.Visible = True
            Else 'need to set chart default values ie background colorscales 
                'if fullrefresh then need to relppy options 

                If fullrefresh Then
                    Call set_chart_options()

                End If

                ' Reloading with an empty data tab would chart nothing, so zero rows forces a
                ' fetch first.
                If loaddata And Not getdata Then
                    If chart.NumRowsInDataTab = 0 Then
                        getdata = True
                    End If
                End If
                If getdata Or fullrefresh Then
                    butt_setenabled(ts, "abort", True)
                    ' With no source grid, data comes from the query, with a wait cursor and the
                    ' toolbar abort button passed in. With a grid, get_data reads from the grid.
                    If xg Is Nothing Then
                        statmsg.Text = "Fetching data, please wait....."
                        Cursor.Current = Cursors.WaitCursor
                        msg = chart.get_data(xc, Nothing, statmsg, comabort, ts.Items("abort"), False, qr)
                    Else
                        msg = chart.get_data(xc, xg, statmsg, comabort, Nothing, False, qr)
                    End If
                    butt_setenabled(ts, "abort", False)

                    If msg <> "" Then
                        statmsg.Text = msg
                        lblmsg.Visible = True
                        ' Leaves the Try early and skips drawing. The lines after End Try still
                        ' reset the cursor and drawing_chart.
                        Exit Try
                    Else
                        statmsg.Text = ""
                    End If
                End If
                statmsg.Text = "Drawing chart...."
                'chart options
                If loaddata Then
                    n = chart.ReloadData(xc)
                End If
                If fullrefresh Or RedrawChart Then  ' if reset mapping then load data points
                    'set data points and options
                    chart.DrawChart(xc)
                End If
                ' n stays 0 when no reload ran or when the reload returned 0, so the status count
                ' then comes from the chart's own point count.
                If n = 0 Then n = chart.NumPoints(xc)
                statmsg.Text = format_word("value", n, False) & " charted"
                xc.Visible = True
                RefreshChart()
                ' Tab index 6 is the Data tab. Its controls are reloaded so they show the newly
                ' charted data.
                If tc.SelectedIndex = 6 Then   ' on the Data tab
                    Load_Controls(tc.SelectedIndex)
                End If
                lblmsg.Visible = False
                Cursor.Current = Cursors.Default
                drawing_chart = False
            End If
        Catch ex As Exception
            Call err_msg_simple("dbachart > do_chart: ", ex.Message, "")

        End Try
        Cursor.Current = Cursors.Default
        drawing_chart = False
    End Sub
    ''' <summary>
    ''' Checks data first, so when both are missing only the data message is returned. An empty
    ''' string means the chart can be drawn.
    ''' </summary>
    Private Function check_chart_options() As String

        Try
            If lstdata.CheckedItems.Count = 0 Then
                Return ("Select a Data column")
            End If
            If lstlabels.SelectedItems.Count = 0 Then
                Return ("Select a Label column")
            End If
        Catch
        End Try


        Return ("")
    End Function
    ''' <summary>
    ''' Every series is set inactive first, so only the checked data columns end up active. A
    ''' checked column with no series gets a new one of the current chart type, with Init False.
    ''' Existing series are reactivated as they are.
    ''' </summary>
    Private Sub set_chart_options()
        Dim Aqts As AQTChartSeries = Nothing
        Dim s As AQTChartSeries
        Dim charttype As String
        Dim colname As String
        Try

            ' first set all the series as inactive
            For Each s In chart.chart_series
                s.Active = False
            Next
            charttype = GetChartType()
            Aqts = Nothing
            For Each colname In lstdata.CheckedItems
                s = chart.GetSeriesWithColName(colname)
                If s Is Nothing Then
                    s = chart.AddSeries(colname, charttype)
                    s.Init = False
                Else
                    If Aqts Is Nothing Then
                        'this current chart type will be assigned to all series to be added and will determine whether the orignal chart type
                        ' for this series remains or not
                        Aqts = s
                    End If
                End If
                s.Active = True
                ' activating this series will change the chart type to whatever is in this combox 
            Next

            If lstlabels.SelectedItem Is Nothing = False Then
                chart.LabelColumnName = lstlabels.SelectedItem
            Else
                chart.LabelColumnName = ""
            End If
            ' With no stacking option selected, "clustered" is used.
            If lststacked.SelectedItem Is Nothing Then
                chart.stacked_type = "clustered"  'actually should not be called here
            Else
                chart.stacked_type = lststacked.SelectedItem.ToString
            End If
            chart.inc_labelnull = chklabelnull.Checked

        Catch ex As Exception
            Call err_msg_simple("dbachart > set_chart_options: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' The legend margins set here (vertical 10, horizontal 90) are later read back into hsbVer and
    ''' hsbHor by Load_Legend.
    ''' </summary>
    Private Sub set_defaults()

        Try
            xc.Background.FillEffect.Color = System.Drawing.Color.Lavender
            sc.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
            With xc.Legends(0)
                .VerticalMargin = 10
                .HorizontalMargin = 90
            End With

        Catch
        End Try

    End Sub

#Region "Declarations"
    ''' <summary>
    ''' True only while load_cols_from_AQTChart refills the label and data lists.
    ''' </summary>
    Dim settingListBoxes As Boolean = False
    Public DateAxis As Boolean = True
    ''' <summary>
    ''' Load_Axes sets this to "X" when it selects the primary X axis.
    ''' </summary>
    Public selected_axis_type As String = ""
    Public ChartLoading As Boolean = False
    Private horzChanged As Boolean = False

#End Region
End Class
#End Region
