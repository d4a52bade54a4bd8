' Holds the state of a Windows Forms dialog for a chart: a database reference, a grid, a chart
' with its currently selected series, axis, wall and labels, and the controls for bar, area, pie
' and point styling. The dialog itself declares no logic. Its controls are declared WithEvents so
' that event handlers can bind to them, and a set of Boolean fields gives its methods flags for
' tracking whether the form, a tab, columns, series or a layout are loading, and whether a chart
' draw or redraw is in progress.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class dbachart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This container belongs to the form and gathers its components so they can be disposed
    ''' together with it.
    ''' </summary>
    Dim components As System.ComponentModel.IContainer
    ''' <summary>
    ''' This field is Public without WithEvents, so code outside the form can set it, but no Handles
    ''' clause in the class can bind to its events.
    ''' </summary>
    Public db As AQTDatabase
    Public xg As Xceed.Grid.GridControl
    ''' <summary>
    ''' Under WithEvents, assigning a new control to one of these fields moves every Handles-bound
    ''' handler onto that control. Setting a field to Nothing detaches those handlers.
    ''' </summary>
    Friend WithEvents hsbubmax As System.Windows.Forms.HScrollBar
    Friend WithEvents hsbubmin As System.Windows.Forms.HScrollBar
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents pnlPie As System.Windows.Forms.Panel
    Friend WithEvents gpbPie As System.Windows.Forms.GroupBox
    Friend WithEvents btnpiedet As System.Windows.Forms.Button
    Friend WithEvents txtpiedet As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents chkpiedet As System.Windows.Forms.CheckBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents hsbRotatePie As System.Windows.Forms.HScrollBar
    Friend WithEvents cmbPieStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents pnlArea As System.Windows.Forms.Panel
    Friend WithEvents gpbArea As System.Windows.Forms.GroupBox
    Friend WithEvents chkAreaDropLines As System.Windows.Forms.CheckBox
    Friend WithEvents btnAreaBorder As System.Windows.Forms.Button
    Friend WithEvents btnAreaColor As System.Windows.Forms.Button
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents hsbAreaDepth As System.Windows.Forms.HScrollBar
    Friend WithEvents tptemp2 As System.Windows.Forms.TabPage
    Friend WithEvents gbpZAxis As System.Windows.Forms.GroupBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents cmbzaxis As System.Windows.Forms.ComboBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents ckbPoint As System.Windows.Forms.CheckBox
    Friend WithEvents PnlBar As System.Windows.Forms.Panel
    Friend WithEvents gpbBars As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnBarFill As System.Windows.Forms.Button
    Friend WithEvents hsbDepth As System.Windows.Forms.HScrollBar
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbBarStyle As System.Windows.Forms.ComboBox
    Friend WithEvents hsbBarWidth As System.Windows.Forms.HScrollBar
    Friend WithEvents btnBarBorder As System.Windows.Forms.Button
    Friend WithEvents pnlPoint As System.Windows.Forms.Panel
    Friend WithEvents gpbPointProp As System.Windows.Forms.GroupBox
    Friend WithEvents btnPointsBorder As System.Windows.Forms.Button
    Friend WithEvents btnPointsColor As System.Windows.Forms.Button
    Friend WithEvents hsbPointsSize As System.Windows.Forms.HScrollBar
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents cmbPointType As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents menbatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkdataavg As System.Windows.Forms.CheckBox
    Friend WithEvents chknull As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdditionalAxis As System.Windows.Forms.CheckBox
    Friend WithEvents hsscalepos As System.Windows.Forms.HScrollBar
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents chkshowaxis As System.Windows.Forms.CheckBox
    Friend WithEvents mendz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Like db and xg, this field is Public and not WithEvents, so any event wiring for it has to
    ''' be done with AddHandler.
    ''' </summary>
    Public sbutt As System.Windows.Forms.ToolStripButton

    Dim chart As AQTChart
    ''' <summary>
    ''' There are two separate series references, so one series can stay selected while the other
    ''' changes.
    ''' </summary>
    Dim selected_series As AQTChartSeries
    Dim selected_seriesL As AQTChartSeries
    Dim SaveFileName As String

    Dim readOnlyChart As Boolean
    Dim haveloadedlayout As Boolean
    Dim chartspec As String
    Dim TabLoading As Boolean
    Dim HaveLoadedCols As Boolean
    Dim loading_series As Boolean
    ''' <summary>
    ''' The selection fields hold Xceed chart objects directly rather than copies, so edits made
    ''' through them act on the live chart.
    ''' </summary>
    Dim selected_axis As Xceed.Chart.Core.Axis
    Dim selected_wall As Xceed.Chart.Core.ChartWall
    Dim selected_chart_caption As AQTChart.chart_label
    Dim selected_label As Xceed.Chart.Standard.ChartLabel
    Dim Xaxis As Boolean
    Dim Zaxis As Boolean
    Dim qinfo As query_info
    Public button_id As String

    Dim loading_form As Boolean
    Dim default_toollist As String
    Dim toolbar_id As String
    Dim showcaption As Short
    Dim toollist As String
    Dim parent_butt_id As String
    Dim chart_caption As String
    ''' <summary>
    ''' These editors are held in fields, so one instance of each can be reused rather than built
    ''' again for each use.
    ''' </summary>
    Dim xgex_colname_combo As Xceed.Editors.WinComboBox
    Dim xgex_colop_combo As Xceed.Editors.WinComboBox
    Dim openexistingchart As Boolean
    Dim drawing_chart As Boolean
    Dim redrawing_chart As Boolean
    ''' <summary>
    ''' In this custom .NET format, each # prints a digit only when the value has one, and commas
    ''' group by thousands. So 1234567 gives "$1,234,567", 1234.5 rounds to "$1,235", and 0 gives
    ''' just "$".
    ''' </summary>
    Const CURRENCY_FORMAT As String = "$###,###,###"
    Private qr As AQTQueryReq
End Class
