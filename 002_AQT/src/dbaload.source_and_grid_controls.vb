Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form
#Region "WindowsForms Designer"
    ''' <summary>
    ''' Every field here is WithEvents, so a Handles clause on it follows the field. Assigning
    ''' another instance moves those handlers to the new object and detaches them from the old one.
    ''' </summary>
    Friend WithEvents chkidentity As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A ToolStripStatusLabel is drawn only while it sits in the Items of a StatusStrip or another
    ''' ToolStrip, so the field alone puts nothing on screen.
    ''' </summary>
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A SplitContainer holds its child controls in Panel1 and Panel2, and moving the splitter
    ''' resizes both panels at once, so controls docked inside them follow it.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Public members here reach no further than the assembly, because the class itself is Friend.
    ''' </summary>
    Public WithEvents _frm_4 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The _0 and _1 suffixes pair _cmbfile, _comview and _comselfile, but each is a separate field
    ''' with no control array behind it, so a handler shared by a pair must list both fields in its
    ''' Handles clause.
    ''' </summary>
    Public WithEvents _cmbfile_0 As System.Windows.Forms.ComboBox
    Public WithEvents comviewf As System.Windows.Forms.Button
    Public WithEvents chkrowflag As System.Windows.Forms.CheckBox
    Public WithEvents txtsdelim As System.Windows.Forms.TextBox
    Public WithEvents _comview_0 As System.Windows.Forms.Button
    Public WithEvents _comselfile_0 As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents _frm_5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' TextBox.Text is always a String, and it is empty when nothing has been typed, so any numeric
    ''' use of these four boxes needs parsing that copes with empty or non-numeric text.
    ''' </summary>
    Public WithEvents txtecellc As System.Windows.Forms.TextBox
    Public WithEvents txtecellr As System.Windows.Forms.TextBox
    Public WithEvents txtscellc As System.Windows.Forms.TextBox
    Public WithEvents txtscellr As System.Windows.Forms.TextBox
    Public WithEvents _comselfile_1 As System.Windows.Forms.Button
    Public WithEvents _comview_1 As System.Windows.Forms.Button
    Public WithEvents chkrowflag_xl As System.Windows.Forms.CheckBox
    Public WithEvents _cmbfile_1 As System.Windows.Forms.ComboBox
    Public WithEvents cmbsheet As System.Windows.Forms.ComboBox
    Public WithEvents comact As System.Windows.Forms.Button
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtmsg As System.Windows.Forms.TextBox
    Public WithEvents comdown As System.Windows.Forms.Button
    Public WithEvents comup As System.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents comedit As System.Windows.Forms.Button
    Friend WithEvents chkxlnative As System.Windows.Forms.CheckBox
    Public WithEvents btnauto As System.Windows.Forms.Button
    Friend WithEvents chkcommadec As System.Windows.Forms.CheckBox
    Friend WithEvents chkro As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Unless DropDownStyle is DropDownList, the Text of this ComboBox can hold a typed value that
    ''' matches no item, and SelectedItem is Nothing while no item is chosen.
    ''' </summary>
    Friend WithEvents cmbencoding As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents txtmapping As System.Windows.Forms.TextBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grids and their rows are Private, yet they stay visible to every part of this Partial
    ''' class.
    ''' </summary>
    Private WithEvents xgTab As Xceed.Grid.GridControl
    Private WithEvents drtT As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgSource As Xceed.Grid.GridControl
    Private WithEvents drtS As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    ''' <summary>
    ''' CheckBox.Checked is False only in the Unchecked state, so with ThreeState on, the
    ''' Indeterminate state also reads as True.
    ''' </summary>
    Friend WithEvents chkxldates As System.Windows.Forms.CheckBox
    Friend WithEvents gpfunc As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The txtcolfunc and txtcoltype boxes are numbered fields, not an array, so code that walks
    ''' them by number must name each field itself.
    ''' </summary>
    Public WithEvents txtcolfunc4 As System.Windows.Forms.TextBox
    Public WithEvents txtcolfunc3 As System.Windows.Forms.TextBox
    Public WithEvents txtcolfunc2 As System.Windows.Forms.TextBox
    Public WithEvents txtcolfunc1 As System.Windows.Forms.TextBox
    Public WithEvents txtcoltype4 As System.Windows.Forms.TextBox
    Public WithEvents txtcoltype3 As System.Windows.Forms.TextBox
#End Region
End Class
