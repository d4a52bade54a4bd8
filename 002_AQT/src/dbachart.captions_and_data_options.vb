' These are the chart form's event handlers for its captions tab and its data-options tab. Caption
' controls edit selected_label, which the caption list's selection handler sets, and then call
' RefreshChart to redraw. Data controls write settings onto the shared chart object, and most of
' them rebuild through do_chart. Many handlers return early while TabLoading is set, so filling
' controls from saved settings does not write those values back. RefreshChart guards itself
' against re-entry with redrawing_chart and does nothing while loading_series is set.
Option Strict Off
Option Explicit On

Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Reporting
Imports Xceed.Chart.Utilities
Imports System.Management
Imports System
Imports System.Data.SqlClient
Imports System.Data


Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The tooltip shows the scroll value even when no caption is selected. The margin is applied
    ''' only when selected_label exists, and any exception is ignored.
    ''' </summary>
    Private Sub hsbLabelVpos_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbLabelVpos.Scroll
        Try

            tt.SetToolTip(hsbLabelVpos, hsbLabelVpos.Value.ToString)
            If selected_label Is Nothing Then Exit Sub
            selected_label.VerticalMargin = hsbLabelVpos.Value
            RefreshChart()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Horizontal counterpart of hsbLabelVpos_Scroll. It sets the selected caption's
    ''' HorizontalMargin from the scroll value and redraws.
    ''' </summary>
    Private Sub hsbLabelHpos_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbLabelHpos.Scroll
        Try

            tt.SetToolTip(hsbLabelHpos, hsbLabelHpos.Value.ToString)
            If selected_label Is Nothing Then Exit Sub

            selected_label.HorizontalMargin = hsbLabelHpos.Value
            RefreshChart()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnLabelFreq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelFreq.Click
        Try
            ' With rblab2 checked, the interval typed in txtTickEvery is used; otherwise the
            ' numeric txtTickCount value drives the axis.
            If rblab2.Checked Then
                If Not IsNumeric(txtTickEvery.Text) Then
                    MessageBox.Show("Enter a number")
                    Exit Sub
                End If
                ' IsNumeric is checked first so that text such as "abc" gets a message instead of
                ' failing in CDbl and being silently ignored.
                UpdateNumberOfTicks(CDbl(txtTickEvery.Text))
            Else
                ' A tick count is used for scaled axes or when Xaxis is not set. A dimension X
                ' axis instead puts labels every N data points. Non-numeric interval text is
                ' reported to the user and nothing is applied.
                If chart.ScalingSelected Or Not Xaxis Then
                    UpdateMaxTickCount(CInt(txtTickCount.Value))
                Else
                    If selected_axis IsNot Nothing Then
                        If selected_axis.ScaleMode = Xceed.Chart.Core.AxisScaleMode.Dimension Then
                            ' Axes in any other scale mode are left untouched, so in that case the
                            ' click only redraws the chart.
                            selected_axis.DimensionScale.NumberOfDataPointsBetweenLabels = txtTickCount.Value
                        End If
                    End If
                End If

            End If
            ' The redraw runs on every path except the early exit for non-numeric interval text.
            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Customize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customize.Click
        Try
            ' The toolbar is rebuilt only when show_toolbar_customise returns True. do_resize runs
            ' after show_toolbar because it reads showcaption to choose the toolbar height.
            If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
                show_toolbar()
                do_resize()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ChartToolbarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menToolbar.Click

        Try
            ' Toggles the toolbar's visibility and keeps the menu item's check mark in step with
            ' it.
            xct.Visible = Not xct.Visible
            menToolbar.Checked = xct.Visible
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds lstlabel from chart.labels and binds each caption to the chart label at the same
    ''' position. setlast selects the last entry, which the add and remove handlers use; otherwise
    ''' the first entry is selected. Either selection fires lstlabel_SelectedIndexChanged, which
    ''' loads the editing controls.
    ''' </summary>
    Private Sub Load_Listheader(ByVal setlast As Boolean)


        Dim i As Short

        Try
            i = 0
            lstlabel.Items.Clear()
            For Each o As AQTChart.chart_label In chart.labels
                i = i + 1
                ' i counts from 1, so caption i pairs with xc.Labels(i-1). For example, with 3
                ' captions and 2 chart labels, the first two are bound and the third keeps
                ' whatever lbl it already had.
                If i <= xc.Labels.Count Then
                    'bound label
                    o.lbl = xc.Labels.Item(i - 1)
                End If

                lstlabel.Items.Add(o)
            Next

            ' When the list is empty, no index is set here, so selected_label is not replaced by
            ' this method.
            If lstlabel.Items.Count() > 0 Then
                If setlast Then
                    lstlabel.SelectedIndex = lstlabel.Items.Count() - 1
                Else
                    lstlabel.SelectedIndex = 0
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnaddh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnaddH.Click

        Try
            ' True requests a header. The list is then reloaded with its last entry selected, and
            ' focus moves to txtHeader.
            chart.AddHeaderFooter(xc, True, "Header", False)
            Load_Listheader(True)
            txtHeader.Focus()
            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The caption text falls back from the stored labeltext, to the bound label's own Text, to
    ''' "Label". Auto captions (isauto) are shown read-only. Setting scroll bar Values in code does
    ''' not raise their Scroll events, so loading does not write back. A margin outside a scroll
    ''' bar's range throws, and the remaining controls are then not updated.
    ''' </summary>
    Private Sub lstlabel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstlabel.SelectedIndexChanged

        Dim s As String
        Try
            If lstlabel.SelectedItem Is Nothing Then
                Exit Sub
            End If
            selected_chart_caption = CType(lstlabel.SelectedItem, AQTChart.chart_label)

            selected_label = selected_chart_caption.lbl

            ' If the caption has no bound label, selected_chart_caption still changes but the
            ' controls keep the previous caption's values.
            If selected_label Is Nothing Then Exit Sub

            s = selected_chart_caption.labeltext
            If s = "" Then
                s = selected_label.Text
            End If
            If s = "" Then s = "Label"

            txtChartLabel.Text = s
            txtChartLabel.ReadOnly = selected_chart_caption.isauto
            hsbLabelVpos.Value = selected_label.VerticalMargin
            hsbLabelHpos.Value = selected_label.HorizontalMargin

            chkLabelBord.Checked = selected_label.TextProps.Backplane.Visible
            hsborient.Value = selected_label.TextProps.Orientation
        Catch ex As Exception

        End Try


    End Sub


    Private Sub btnaddF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnaddF.Click

        Try
            ' Footer counterpart of btnaddh_Click. It passes False to AddHeaderFooter and also
            ' focuses txtHeader.
            chart.AddHeaderFooter(xc, False, "Footer", False)
            Load_Listheader(True)
            txtHeader.Focus()
            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub btmlabelrem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmlabelrem.Click

        Try
            ' The label is removed from both the chart's label collection and the caption list, so
            ' the two lists stay paired by position for Load_Listheader.
            If selected_label IsNot Nothing Then
                xc.Labels.RemoveAsReferense(selected_label)

                chart.RemoveCaption(selected_chart_caption)
            End If
            RefreshChart()
            ' Reloading after the redraw selects the last remaining caption, which resets
            ' selected_label through the selection handler.
            Load_Listheader(True)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub chkLabelBord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelBord.CheckedChanged
        ' Without this guard, setting Checked from the selection handler or during tab loading
        ' would re-apply the value and force a redraw.
        If TabLoading Then Exit Sub
        Try
            If selected_label Is Nothing Then Exit Sub

            selected_label.TextProps.Backplane.Visible = chkLabelBord.Checked

            RefreshChart()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub hsborient_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsborient.Scroll

        Try
            tt.SetToolTip(hsborient, hsborient.Value.ToString)
            If selected_label Is Nothing Then Exit Sub

            ' The scroll bar value is passed straight to the label's text Orientation.
            selected_label.TextProps.Orientation = hsborient.Value

            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub cmbLightScheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLightScheme.SelectedIndexChanged

        Try
            Dim ls As LightScheme
            If TabLoading Then Exit Sub
            ' The combo index is converted straight to LightScheme, which Option Strict Off
            ' allows, so the combo items must be listed in the enum's order. Only the first
            ' chart's light model is changed.
            ls = cmbLightScheme.SelectedIndex
            xc.Charts(0).LightModel.SetPredefinedScheme(ls)
            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub gbyData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbyData.Enter
        ' Highlights the data group box while focus is inside it; gbyData_Leave restores the
        ' transparent background.
        gbyData.BackColor = Color.WhiteSmoke
    End Sub

    Private Sub gbyData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbyData.Leave
        gbyData.BackColor = Color.Transparent

    End Sub
    ''' <summary>
    ''' Applies the box styling to every tab page through the recursive overload.
    ''' </summary>
    Private Sub SetBoxColors(ByVal bc As System.Drawing.Color)
        Dim t As TabPage
        Try
            For Each t In tc.TabPages
                SetBoxColors(t, bc)
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Group boxes get the colour, a width of 275 and a bold font. Their direct children are reset
    ''' to a regular font so they do not inherit the bold. Panels are searched recursively, but
    ''' group boxes are not, so a group box nested inside another keeps its own styling.
    ''' </summary>
    Private Sub SetBoxColors(ByVal c As Control, ByVal bc As System.Drawing.Color)
        Dim ct As Control

        For Each ct In c.Controls
            If TypeOf ct Is GroupBox Then
                ct.BackColor = bc
                ct.Width = 275
                ct.Font = New Font(ct.Font, FontStyle.Bold)
                For Each c2 As Control In ct.Controls
                    c2.Font = New Font(c2.Font, FontStyle.Regular)
                Next
            End If
            If TypeOf ct Is Panel Then
                SetBoxColors(ct, bc)

            End If
        Next

    End Sub


    Private Sub rbChartAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChartAll.CheckedChanged

        Try

            If TabLoading Then Exit Sub

            ' CheckedChanged fires both for the radio button being cleared and for the one being
            ' set, so only the newly checked button acts. The flags here are All=True,
            ' Highest=False, and the count field is disabled.
            If Not rbChartAll.Checked Then Exit Sub
            If chart IsNot Nothing Then
                chart.ChartAll = True
                chart.ChartHighest = False
                txtDataNum.Enabled = False
                chart.SetAutoLabelText()
                do_chart(False, True, True, False, False, False)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub rbChartOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChartOnly.CheckedChanged

        Try
            If TabLoading Then Exit Sub

            ' The blank count is filled with 20 before the Checked test, so this also happens when
            ' the button is being cleared. The assignment raises txtDataNum_TextChanged, which
            ' stores 20 in ChartNumVals.
            If txtDataNum.Text = "" Then txtDataNum.Text = 20
            If Not rbChartOnly.Checked Then Exit Sub
            If chart IsNot Nothing Then
                ' Charting only a set number of values uses All=False, Highest=False;
                ' rbChartTop_CheckedChanged differs only in Highest=True.
                chart.ChartAll = False
                chart.ChartHighest = False

                txtDataNum.Enabled = True
                chart.SetAutoLabelText()
                do_chart(False, True, True, False, False, False)
            End If
    
    
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtDataNum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDataNum.TextChanged

        Try

            If TabLoading Then Exit Sub
            If txtDataNum.Text = "" Then Exit Sub

            ' Only whole numbers within the Integer range are accepted; other text is reported to
            ' the user. This handler stores the count but does not redraw.
            Dim n As Integer
            ' For example, "3.5" or "abc" fails TryParse and shows the message, while "25" sets
            ' ChartNumVals to 25.
            If Integer.TryParse(txtDataNum.Text, n) Then
                chart.ChartNumVals = n
            Else
                MessageBox.Show("Enter a number")
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub txtsource_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsource.TextChanged

        If TabLoading Then Exit Sub
        ' Stores the SQL text on the chart without redrawing.
        chart.sql = txtsource.Text

    End Sub

    Private Sub optsource1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optsource1.CheckedChanged

        ' A checked optsource1 means the data does not come from the typed SQL, so the SQL box is
        ' disabled. There is no TabLoading guard here, so this also runs while settings are being
        ' loaded.
        txtsource.Enabled = Not optsource1.Checked
        chart.get_data_from_sql = Not optsource1.Checked


    End Sub

    Private Sub dbachart_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        do_resize()
    End Sub

    Private Sub do_resize()
        On Error Resume Next
        Dim sub_tb_height As Short
        ' The toolbar is taken as 45 pixels tall with captions (showcaption = 1) and 25 pixels
        ' without.
        If showcaption = 1 Then
            sub_tb_height = 45
        Else
            sub_tb_height = 25
        End If

        ' Example: with ts.Top 0, captions shown, a form height of 600 and a status strip of 22,
        ' sc.Top is 50 and sc.Height is 600-22-50-40 = 488. Errors are skipped through On Error
        ' Resume Next.
        sc.Top = ts.Top + sub_tb_height + 5
        sc.Height = Me.Height - stat.Height - sc.Top - 40
        sc.Left = 5
        sc.Width = Me.Width - 25
    End Sub


    Private Sub GPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gbox As GroupBox = CType(sender, GroupBox)

        ' A zero-height rectangle is skipped because LinearGradientBrush throws on an empty
        ' rectangle. Otherwise the group box is filled with a vertical lavender-to-white gradient,
        ' and the brush is disposed after use.
        If gbox.DisplayRectangle.Height = 0 Then Exit Sub
        Dim myLinearGradientBrush As New System.Drawing.Drawing2D.LinearGradientBrush( _
            gbox.DisplayRectangle, _
            Color.Lavender, Color.White, _
            Drawing2D.LinearGradientMode.Vertical)

        e.Graphics.FillRectangle(myLinearGradientBrush, gbox.DisplayRectangle)

        myLinearGradientBrush.Dispose()

    End Sub


    Public Sub HideToolbar()
        menpanel.Checked = False
        ' Collapses the split container's first panel and clears the matching menu check.
        sc.Panel1Collapsed = True
    End Sub

    Public Sub RefreshChart()
        Try

            Dim orig_statmsg As String
            orig_statmsg = statmsg.Text

            ' Exiting here leaves redrawing_chart as it was, so a redraw already in progress keeps
            ' ownership of the flag.
            If redrawing_chart Then Exit Sub
            If loading_series Then Exit Sub
            redrawing_chart = True
            statmsg.Text = "Note: redrawing chart...."
            ' DoEvents lets the status note paint, but it can also run other handlers that call
            ' RefreshChart, which the flag turns away. DoEvents is skipped while the form is
            ' loading.
            If Not loading_form Then DoEvents()

            xc.Refresh()
            ' The original status text is restored only when Refresh succeeds.
            statmsg.Text = orig_statmsg
        Catch ex As Exception

        End Try
        ' The flag is cleared after the Try block so that an exception during Refresh does not
        ' block later redraws.
        redrawing_chart = False
    End Sub

    Public Sub setup_grid()

        ' Sets up the three-column exclusion grid (column name, operator, value). The first two
        ' columns use combo editors; the column-name combo starts empty here.
        grid_setup_xg(xgex, True, True, "simple")
        grid_setcols_xg(xgex, "Colname,Op,Value", "120,40,60", False, "", "", "", True, "", False, "")

        xgex_colname_combo = New WinComboBox
        xgex_colop_combo = New WinComboBox

        CType(xgex.DataRowTemplate, Xceed.Grid.DataRow).MinHeight = 20
        With xgex
            .ReadOnly = False
            .Columns(0).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(xgex_colname_combo)
            .Columns(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(xgex_colop_combo)
        End With
        xgex_colop_combo.Items.Clear()
        xgex_colop_combo.Items.Add("<")
        xgex_colop_combo.Items.Add("<=")
        xgex_colop_combo.Items.Add(">")
        xgex_colop_combo.Items.Add(">=")
        xgex_colop_combo.Items.Add("=")
        xgex_colop_combo.Items.Add("<>")
    End Sub

    Private Sub btnxsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnxsave.Click

        Try

            ' Rebuilds ExcludeVals from scratch, keeping only rows whose three cells are all
            ' filled, so partially filled rows are dropped.
            chart.ExcludeVals.Clear()
            For Each r As Xceed.Grid.DataRow In xgex.DataRows
                If r.Cells(0).Value IsNot Nothing And r.Cells(0).Value <> "" _
                And r.Cells(1).Value IsNot Nothing And r.Cells(1).Value <> "" _
                And r.Cells(2).Value IsNot Nothing And r.Cells(2).Value <> "" Then
                    Dim v As New AQTChartEx
                    ' The entry is added to the list before its fields are set, and those fields
                    ' are then filled on the same instance.
                    chart.ExcludeVals.Add(v)
                    v.ExcludeCol = r.Cells(0).Value
                    v.ExcludeOp = r.Cells(1).Value
                    v.ExcludeVal = r.Cells(2).Value

                End If
            Next

            do_chart(False, True, True, False, False, False)
            ' After the redraw, the number of charted values is shown so the effect of the
            ' exclusions is visible.
            txtnumvals.Text = chart.GetNumValues(xc).ToString

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnxadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnxadd.Click
        Try


            Dim xgrow As Xceed.Grid.DataRow

            xgrow = xgex.DataRows.AddNew()
            ' EndEdit commits the new blank row. The column name then defaults to the first
            ' element of the combo's first item, if there is one.
            xgrow.EndEdit()

            If xgex_colname_combo.Items.Count > 0 Then
                xgrow.Cells(0).Value = xgex_colname_combo.Items.Item(0)(0).ToString
            End If
            xgex.SingleClickEdit = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnxdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnxdel.Click

        Try
            Dim r As Xceed.Grid.DataRow
            r = xgex.CurrentRow
            ' Only the grid row is removed; ExcludeVals keeps the old rules until btnxsave_Click
            ' rebuilds them.
            If r IsNot Nothing Then r.Remove()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub rbChartTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChartTop.CheckedChanged

        Try
            If TabLoading Then Exit Sub

            If txtDataNum.Text = "" Then txtDataNum.Text = 20
            If Not rbChartTop.Checked Then Exit Sub
            If chart IsNot Nothing Then
                chart.ChartAll = False
                chart.ChartHighest = True
                txtDataNum.Enabled = True
                chart.SetAutoLabelText()
                do_chart(False, True, True, False, False, False)
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Stores the text on the chart without a TabLoading guard and without redrawing.
    ''' </summary>
    Private Sub txtother_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtother.TextChanged

        chart.ExcludeOtherString = txtother.Text


    End Sub

    Private Sub btnvalgo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvalgo.Click

        Try
            If chart IsNot Nothing Then
                chart.SetAutoLabelText()
                ' Unlike the other rebuilds in this form, this one passes False as do_chart's
                ' second argument.
                do_chart(False, False, True, False, False, False)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub open_chart_for_viewing(ByVal fname As String)
        Try
            ' Loads the layout file and clears chart.db, so the opened chart is not tied to any
            ' database.
            chart.LoadLayoutFile(xc, fname, True, True, False)
            chart.db = Nothing
            xc.Visible = True
            RefreshChart()

            ' The chart is opened locked, and the menu check and the ChartLock toolbar button are
            ' set to match.
            readOnlyChart = True
            menlocked.Checked = readOnlyChart
            butt_setchecked(ts, "ChartLock", readOnlyChart)

            setControls()
            load_cols_from_AQTChart()
            ' HaveLoadedCols is reset after load_cols_from_AQTChart has run.
            HaveLoadedCols = False
            xc.Visible = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub xgex_CurrentColumnChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgex.CurrentColumnChanged

        Try
            ' Only the operator column (index 1) gets the auto-open behaviour.
            If xgex.CurrentColumn.Index <> 1 Then
                Exit Sub
            End If
            If TypeOf xgex.CurrentCell.CellEditorManager.TemplateControl Is WinComboBox Then
                ' The handler is removed before it is added so that repeated column changes attach
                ' it only once.
                RemoveHandler xgex.CurrentCell.CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
                AddHandler xgex.CurrentCell.CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the combo's drop-down as soon as its editor activates. It then unsubscribes, so the
    ''' drop-down opens automatically once per entry into the column.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try

            If TypeOf e.Control Is WinComboBox Then
                CType(e.Control, WinComboBox).OpenDropDown()
            End If

            'Unsubscribe from the ActivatingControl event.
            RemoveHandler e.Cell.CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl

        Catch ex As Exception
            err_msg_simple("dbachart > CellEditorManager_ActivatingControl: ", ex.Message, "")

        End Try

    End Sub

    Private Sub load_cmbdbs()
        Try
            cmbdbs.Items.Clear()

            ' Each item in the combo is the database object itself, which
            ' cmbdbs_SelectedIndexChanged relies on.
            For Each adb As AQTDatabase In Databases.Databases
                cmbdbs.Items.Add(adb)

            Next


        Catch ex As Exception

        End Try
    End Sub


    Private Sub cmbdbs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbdbs.SelectedIndexChanged

        Try
            If TabLoading Then Exit Sub
            If cmbdbs.SelectedItem Is Nothing Then Exit Sub
            ' A database object becomes chart.db. Any other item clears db and is stored as dbname
            ' through an implicit conversion.
            If TypeOf cmbdbs.SelectedItem Is AQTDatabase Then
                chart.db = cmbdbs.SelectedItem
            Else
                chart.db = Nothing
                chart.dbname = cmbdbs.SelectedItem
            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub hsbRotatePie_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbRotatePie.Scroll
        Try
            If selected_series Is Nothing Then Exit Sub
            If selected_series.Series Is Nothing Then Exit Sub

            Dim s As PieSeries
            ' If the selected series is not a pie, CType throws, the exception is ignored, and
            ' nothing changes.
            s = CType(selected_series.Series, PieSeries)
            If s Is Nothing Then Exit Sub
            s.BeginAngle = hsbRotatePie.Value


            RefreshChart()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub chklabauto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklabauto.CheckedChanged
        ' There is no TabLoading guard here, so loading the checkbox also re-runs auto labelling
        ' and reloads the caption list.
        chart.autolabel = chklabauto.Checked
        chart.do_auto_label(xc)
        Load_Listheader(True)
    End Sub

    Private Sub ts_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Try
            ' Dispatches on the clicked toolbar item's Name, and names not listed are ignored.
            Select Case e.ClickedItem.Name
                Case "save"
                    SaveChart()
                Case "print"
                    PrintChart()
                Case "chart3d"
                    ' In 64-bit mode, 3D charts are refused with a message.
                    If is_64bit_mode() Then
                        MsgBox("3D Charts are not available in 64-bit AQT", MsgBoxStyle.Information)
                    Else
                        Chart3d(Not chart.Chart3d(xc))
                    End If

                Case "charthor"
                    ' If the first chart currently has either horizontal cylinder style, the click
                    ' turns horizontal off; otherwise it turns horizontal on.
                    If xc.Charts(0).PredefinedChartStyle = PredefinedChartStyle.Cylinder_Bar_Horizontal Or _
                    xc.Charts(0).PredefinedChartStyle = PredefinedChartStyle.Cylinder_Bar_Horizontal_Stacked Then
                        ChartHorizontal(False)
                    Else
                        ChartHorizontal(True)
                    End If
                Case "ChartRefresh"
                    ChartRefresh()
                Case "ChartLock"
                    ChartLocked(Not readOnlyChart)
                Case "abort"
                    ' This only sets the abort flag.
                    abort = True
                Case "chartdzoom"
                    Dim tb As ToolStripButton
                    tb = CType(e.ClickedItem, System.Windows.Forms.ToolStripButton)
                    ' Passes the inverse of the button's current Checked state.
                    ChartDataZoom(Not tb.Checked)


            End Select

        Catch ex As Exception

        End Try


    End Sub

    Private Sub menhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menhelp.Click
        show_help(1401, Me)
    End Sub

    Private Sub chkcumm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcumm.CheckedChanged
        ' Stores the cumulative setting and rebuilds at once, passing False as do_chart's third
        ' argument, unlike the data-selection handlers.
        chart.Cummulative = chkcumm.Checked
        do_chart(False, True, False, False, False, False)
    End Sub
End Class
