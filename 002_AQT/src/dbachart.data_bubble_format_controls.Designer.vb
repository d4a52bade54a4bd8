Partial Class dbachart
    Inherits System.Windows.Forms.Form

    Friend WithEvents hsborient As System.Windows.Forms.HScrollBar
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label

    Friend WithEvents gpbmult As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents gpbseries As System.Windows.Forms.GroupBox
    Friend WithEvents gpbData As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbChartOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rbChartAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtDataNum As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblChartTypeMess As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents txtnumvals As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tp8 As System.Windows.Forms.TabPage
    Friend WithEvents rbChartTop As System.Windows.Forms.RadioButton
    Friend WithEvents btnxsave As System.Windows.Forms.Button
    Friend WithEvents btnxdel As System.Windows.Forms.Button
    Friend WithEvents btnxadd As System.Windows.Forms.Button
    Friend WithEvents chklabelnull As System.Windows.Forms.CheckBox
    Friend WithEvents txtother As System.Windows.Forms.TextBox
    Friend WithEvents btnvalgo As System.Windows.Forms.Button
    Friend WithEvents cmbdbs As System.Windows.Forms.ComboBox
    Friend WithEvents chklabauto As System.Windows.Forms.CheckBox
    Friend WithEvents chkcumm As System.Windows.Forms.CheckBox
    Friend WithEvents mendbs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mendata As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtTickEvery As System.Windows.Forms.TextBox
    Friend WithEvents rblab2 As System.Windows.Forms.RadioButton
    Friend WithEvents rblab1 As System.Windows.Forms.RadioButton

    Friend WithEvents xc As Xceed.Chart.ChartControl
    Friend WithEvents xct As Xceed.Chart.ChartToolbarControl
    Friend WithEvents btnedsql As System.Windows.Forms.Button
    Private WithEvents xgex As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents chklogarithmic As System.Windows.Forms.CheckBox
    Friend WithEvents grpformat As System.Windows.Forms.GroupBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents cmbdataformat As System.Windows.Forms.ComboBox
    Friend WithEvents txtcustformat As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents btncustformat As System.Windows.Forms.Button
    Friend WithEvents chkscumm As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents lblaxistit As System.Windows.Forms.Label
    Friend WithEvents meneditinfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tptemp1 As System.Windows.Forms.TabPage
    Friend WithEvents pnlbub As System.Windows.Forms.Panel
    Friend WithEvents gpbbub As System.Windows.Forms.GroupBox
    Friend WithEvents btnbubbord As System.Windows.Forms.Button
    Friend WithEvents btnbubcolor As System.Windows.Forms.Button
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents cmbbubsizze As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents cmbbub As System.Windows.Forms.ComboBox
End Class
