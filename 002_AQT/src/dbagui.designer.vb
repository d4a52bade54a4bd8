Partial Class dbagui
    Inherits System.Windows.Forms.Form

    Private comb2 As New Xceed.Editors.WinComboBox()
    Private colClick As Boolean = False
    Private windowname As String = "QueryBuilder"

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        MdiParent = My.Forms.dbamdi
        My.Forms.dbamdi.Show()
        Form_Initialize_Renamed()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents statmsgp As System.Windows.Forms.StatusStrip
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _sstab_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents comjdel As System.Windows.Forms.Button
    Public WithEvents commodjoin As System.Windows.Forms.Button
    Public WithEvents comnewjoin As System.Windows.Forms.Button
    Public WithEvents frmjoin As System.Windows.Forms.Panel
    Public WithEvents comexpnew As System.Windows.Forms.Button
    Public WithEvents comexpr As System.Windows.Forms.Button
    Public WithEvents comdeltab As System.Windows.Forms.Button
    Public WithEvents comnewtab As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _sstab_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents chkdistinct As System.Windows.Forms.CheckBox
    Public WithEvents comselnone As System.Windows.Forms.Button
    Public WithEvents comselall As System.Windows.Forms.Button
    Public WithEvents frmsel As System.Windows.Forms.Panel
    Public WithEvents cmbtabs As System.Windows.Forms.ComboBox
    Public WithEvents lstcols As System.Windows.Forms.CheckedListBox
    Public WithEvents commodcol As System.Windows.Forms.Button
    Public WithEvents comdelcol As System.Windows.Forms.Button
    Public WithEvents comnewcol As System.Windows.Forms.Button
    Public WithEvents frmcols As System.Windows.Forms.Panel
    Public WithEvents _sstab_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents _comgroupexp_1 As System.Windows.Forms.Button
    Public WithEvents _opthaving_1 As System.Windows.Forms.RadioButton
    Public WithEvents _opthaving_0 As System.Windows.Forms.RadioButton
    Public WithEvents frmhaving As System.Windows.Forms.GroupBox
    Public WithEvents chkwnum As System.Windows.Forms.CheckBox
    Public WithEvents comwnew As System.Windows.Forms.Button
    Public WithEvents comwdel As System.Windows.Forms.Button
    Public WithEvents comwmod As System.Windows.Forms.Button
    Public WithEvents txtwhere As System.Windows.Forms.TextBox
    Public WithEvents _sstab_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents vsoff1 As System.Windows.Forms.VScrollBar
    Public WithEvents vsoff0 As System.Windows.Forms.VScrollBar
    Public WithEvents txtoff1 As System.Windows.Forms.TextBox
    Public WithEvents txtoff0 As System.Windows.Forms.TextBox
    Public WithEvents vstabid1 As System.Windows.Forms.VScrollBar
    Public WithEvents txttabid1 As System.Windows.Forms.TextBox
    Public WithEvents _opttabid_4 As System.Windows.Forms.RadioButton
    Public WithEvents vstabid0 As System.Windows.Forms.VScrollBar
    Public WithEvents _opttabid_3 As System.Windows.Forms.RadioButton
    Public WithEvents _opttabid_0 As System.Windows.Forms.RadioButton
    Public WithEvents txttabid0 As System.Windows.Forms.TextBox
    Public WithEvents _opttabid_1 As System.Windows.Forms.RadioButton
    Public WithEvents _opttabid_2 As System.Windows.Forms.RadioButton
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents fpopt4 As System.Windows.Forms.GroupBox
    Public WithEvents _comlinb_0 As Button
    Public WithEvents _comlinb_1 As Button
    Public WithEvents _optbcol_0 As RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.sc = New System.Windows.Forms.SplitContainer()
        Me.comabort = New System.Windows.Forms.Button()
        Me.statmsgp = New System.Windows.Forms.StatusStrip()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statdb = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statunion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menconn = New System.Windows.Forms.ToolStripMenuItem()
        Me.menopen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menreopen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensaveas = New System.Windows.Forms.ToolStripMenuItem()
        Me.x2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mensql = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensqlp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopyc = New System.Windows.Forms.ToolStripMenuItem()
        Me.x6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mennew = New System.Windows.Forms.ToolStripMenuItem()
        Me.x7 = New System.Windows.Forms.ToolStripSeparator()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mendispres = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencleargrids = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentbcust = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menshortcut = New System.Windows.Forms.ToolStripMenuItem()
        Me.menquery = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrun = New System.Windows.Forms.ToolStripMenuItem()
        Me.menruna = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensynt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menexport = New System.Windows.Forms.ToolStripMenuItem()
        Me.menref = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentabt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentabadd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentabrel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentabtype = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencache = New System.Windows.Forms.ToolStripMenuItem()
        Me.menunion = New System.Windows.Forms.ToolStripMenuItem()
        Me.menunadd = New System.Windows.Forms.ToolStripMenuItem()
        Me.menunrem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.menunprev = New System.Windows.Forms.ToolStripMenuItem()
        Me.menunnext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.menunsql = New System.Windows.Forms.ToolStripMenuItem()
        Me.xx = New System.Windows.Forms.ToolStripMenuItem()
        Me.menopt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menresults = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.xy = New System.Windows.Forms.ToolStripSeparator()
        Me.menassist = New System.Windows.Forms.ToolStripMenuItem()
        Me.menj = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menjoindet = New System.Windows.Forms.ToolStripMenuItem()
        Me.menjoindel = New System.Windows.Forms.ToolStripMenuItem()
        Me.menjdelim = New System.Windows.Forms.ToolStripSeparator()
        Me.menremem = New System.Windows.Forms.ToolStripMenuItem()
        Me.y = New System.Windows.Forms.ToolStripSeparator()
        Me._menjt_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menjt_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menjt_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menjt_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentab = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mennewtab = New System.Windows.Forms.ToolStripMenuItem()
        Me.menaddr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentabe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.conXglAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.conXgCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.conXgRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.conXgCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SumCellsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToDataDisplayWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mentotals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mengby = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrownum = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.menrevert = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrefG = New System.Windows.Forms.ToolStripMenuItem()
        Me.conec = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menselall = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.menline = New System.Windows.Forms.ToolStripMenuItem()
        Me.menwrap = New System.Windows.Forms.ToolStripMenuItem()
        Me.sstab = New System.Windows.Forms.TabControl()
        Me.ec = New Syncfusion.Windows.Forms.Edit.EditControl()
        Me.tc = New System.Windows.Forms.TabControl()
        Me._sstab_TabPage0 = New System.Windows.Forms.TabPage()
        Me._sstab_TabPage1 = New System.Windows.Forms.TabPage()
        Me._sstab_TabPage2 = New System.Windows.Forms.TabPage()
        Me._sstab_TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me._sstab_TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tbvw = New System.Windows.Forms.TabPage()
        Me.diag = New Syncfusion.Windows.Forms.Diagram.Controls.Diagram(Me.components)
        Me.diagmodel = New Syncfusion.Windows.Forms.Diagram.Model(Me.components)
        Me.pnlvw = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnvwin = New System.Windows.Forms.Button()
        Me.btnvwout = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pictgui = New System.Windows.Forms.Panel()
        Me.bscroll = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.xgtabs = New Xceed.Grid.GridControl()
        Me.xgtabs_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.comnewtab = New System.Windows.Forms.Button()
        Me.comdeltab = New System.Windows.Forms.Button()
        Me.comexpnew = New System.Windows.Forms.Button()
        Me.comexpr = New System.Windows.Forms.Button()
        Me.comexpqb = New System.Windows.Forms.Button()
        Me.comexpedqb = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.xgjoins = New Xceed.Grid.GridControl()
        Me.xgjoin_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow2 = New Xceed.Grid.ColumnManagerRow()
        Me.frmjoin = New System.Windows.Forms.Panel()
        Me.comnewjoin = New System.Windows.Forms.Button()
        Me.commodjoin = New System.Windows.Forms.Button()
        Me.comjdel = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lstcols = New System.Windows.Forms.CheckedListBox()
        Me.frmsel = New System.Windows.Forms.Panel()
        Me.comselall = New System.Windows.Forms.Button()
        Me.comselnone = New System.Windows.Forms.Button()
        Me.chksortcols = New System.Windows.Forms.CheckBox()
        Me.txtcolfilter = New System.Windows.Forms.TextBox()
        Me.cmbtabs = New System.Windows.Forms.ComboBox()
        Me.xgcols = New Xceed.Grid.GridControl()
        Me.xgcols_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow3 = New Xceed.Grid.ColumnManagerRow()
        Me.frmcols = New System.Windows.Forms.Panel()
        Me.comnewcol = New System.Windows.Forms.Button()
        Me.commodcol = New System.Windows.Forms.Button()
        Me.comdelcol = New System.Windows.Forms.Button()
        Me.comcolup = New System.Windows.Forms.Button()
        Me.comcoldown = New System.Windows.Forms.Button()
        Me.chkdistinct = New System.Windows.Forms.CheckBox()
        Me.chksumm = New System.Windows.Forms.CheckBox()
        Me.chkAS = New System.Windows.Forms.CheckBox()
        Me.chkQualCol = New System.Windows.Forms.CheckBox()
        Me.chktypes = New System.Windows.Forms.CheckBox()
        Me.chkdesc = New System.Windows.Forms.CheckBox()
        Me.xgwhere = New Xceed.Grid.GridControl()
        Me.xgwhere_drt = New Xceed.Grid.DataRow()
        Me.xgw_cmr = New Xceed.Grid.ColumnManagerRow()
        Me.frmw = New System.Windows.Forms.Panel()
        Me.comwnew = New System.Windows.Forms.Button()
        Me.comwmod = New System.Windows.Forms.Button()
        Me.comwdel = New System.Windows.Forms.Button()
        Me.comwup = New System.Windows.Forms.Button()
        Me.comwdown = New System.Windows.Forms.Button()
        Me.chkwnum = New System.Windows.Forms.CheckBox()
        Me.chkvw = New System.Windows.Forms.CheckBox()
        Me.frmhaving = New System.Windows.Forms.GroupBox()
        Me._opthaving_0 = New System.Windows.Forms.RadioButton()
        Me._opthaving_1 = New System.Windows.Forms.RadioButton()
        Me._comgroupexp_1 = New System.Windows.Forms.Button()
        Me.txtwhere = New System.Windows.Forms.TextBox()
        Me.scunion = New System.Windows.Forms.SplitContainer()
        Me.xgunion = New Xceed.Grid.GridControl()
        Me.xgunion_drt = New Xceed.Grid.DataRow()
        Me.cmrunion = New Xceed.Grid.ColumnManagerRow()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnUnAdd = New System.Windows.Forms.Button()
        Me.btnUnAddFile = New System.Windows.Forms.Button()
        Me.btnUnDel = New System.Windows.Forms.Button()
        Me.btnungoto = New System.Windows.Forms.Button()
        Me.btnunup = New System.Windows.Forms.Button()
        Me.btnundown = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnUnLBrakI = New System.Windows.Forms.Button()
        Me.btnUnLBrakD = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnUnRBrak = New System.Windows.Forms.Button()
        Me.btnUnRBrakD = New System.Windows.Forms.Button()
        Me.xgunioncols = New Xceed.Grid.GridControl()
        Me.cmrunioncols = New Xceed.Grid.ColumnManagerRow()
        Me.lblunioncols = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chk_type_sel = New System.Windows.Forms.CheckBox()
        Me.chk_type_selinto = New System.Windows.Forms.CheckBox()
        Me.txtselinto = New System.Windows.Forms.TextBox()
        Me.chk_type_view = New System.Windows.Forms.CheckBox()
        Me.txtviewname = New System.Windows.Forms.TextBox()
        Me.chkviewcol = New System.Windows.Forms.CheckBox()
        Me.chk_type_other = New System.Windows.Forms.CheckBox()
        Me.txtwrapper = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chk_use_with = New System.Windows.Forms.CheckBox()
        Me.chkwith_collist = New System.Windows.Forms.CheckBox()
        Me.btneditwith = New System.Windows.Forms.Button()
        Me.btnresetwith = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkallclause = New System.Windows.Forms.CheckBox()
        Me.chktop = New System.Windows.Forms.CheckBox()
        Me.txttop = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtinitial = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtfetch = New System.Windows.Forms.TextBox()
        Me.gbparms = New System.Windows.Forms.GroupBox()
        Me.xgparms = New Xceed.Grid.GridControl()
        Me.cmrparms = New Xceed.Grid.ColumnManagerRow()
        Me.btnaddparm = New System.Windows.Forms.Button()
        Me.btnmodparm = New System.Windows.Forms.Button()
        Me.btndelparm = New System.Windows.Forms.Button()
        Me.gpcomm = New System.Windows.Forms.GroupBox()
        Me.chkcomm = New System.Windows.Forms.CheckBox()
        Me.lblcomm = New System.Windows.Forms.Label()
        Me.txtcomm = New System.Windows.Forms.TextBox()
        Me.tvopt = New System.Windows.Forms.TreeView()
        Me.fpopt0 = New System.Windows.Forms.GroupBox()
        Me.FramePlus2 = New System.Windows.Forms.GroupBox()
        Me.chkbtab = New System.Windows.Forms.CheckBox()
        Me.chkbon = New System.Windows.Forms.CheckBox()
        Me.chkbkey = New System.Windows.Forms.CheckBox()
        Me.chkbwhere = New System.Windows.Forms.CheckBox()
        Me.FramePlus3 = New System.Windows.Forms.GroupBox()
        Me._optbcol_0 = New System.Windows.Forms.RadioButton()
        Me._optbcol_1 = New System.Windows.Forms.RadioButton()
        Me._optbcol_2 = New System.Windows.Forms.RadioButton()
        Me.chkformcase = New System.Windows.Forms.CheckBox()
        Me.chkcommacols = New System.Windows.Forms.CheckBox()
        Me._comlinb_0 = New System.Windows.Forms.Button()
        Me._comlinb_1 = New System.Windows.Forms.Button()
        Me.fpopt1 = New System.Windows.Forms.GroupBox()
        Me.FramePlus5 = New System.Windows.Forms.GroupBox()
        Me._optcolcase_0 = New System.Windows.Forms.RadioButton()
        Me._optcolcase_1 = New System.Windows.Forms.RadioButton()
        Me._optcolcase_2 = New System.Windows.Forms.RadioButton()
        Me._optcolcase_3 = New System.Windows.Forms.RadioButton()
        Me.FramePlus6 = New System.Windows.Forms.GroupBox()
        Me._opttabcase_0 = New System.Windows.Forms.RadioButton()
        Me._opttabcase_1 = New System.Windows.Forms.RadioButton()
        Me._opttabcase_2 = New System.Windows.Forms.RadioButton()
        Me._opttabcase_3 = New System.Windows.Forms.RadioButton()
        Me.FramePlus7 = New System.Windows.Forms.GroupBox()
        Me._optkeycase_0 = New System.Windows.Forms.RadioButton()
        Me._optkeycase_1 = New System.Windows.Forms.RadioButton()
        Me._optkeycase_2 = New System.Windows.Forms.RadioButton()
        Me.fpopt2 = New System.Windows.Forms.GroupBox()
        Me.FramePlus4 = New System.Windows.Forms.GroupBox()
        Me._optinnerjoin_0 = New System.Windows.Forms.RadioButton()
        Me._optinnerjoin_1 = New System.Windows.Forms.RadioButton()
        Me.FramePlus1 = New System.Windows.Forms.GroupBox()
        Me._optouterjoin_0 = New System.Windows.Forms.RadioButton()
        Me._optouterjoin_1 = New System.Windows.Forms.RadioButton()
        Me.fpopt3 = New System.Windows.Forms.GroupBox()
        Me.FramePlus8 = New System.Windows.Forms.GroupBox()
        Me._optordname_0 = New System.Windows.Forms.RadioButton()
        Me._optordname_1 = New System.Windows.Forms.RadioButton()
        Me._optordname_2 = New System.Windows.Forms.RadioButton()
        Me.FramePlus9 = New System.Windows.Forms.GroupBox()
        Me._optgroupname_0 = New System.Windows.Forms.RadioButton()
        Me._optgroupname_1 = New System.Windows.Forms.RadioButton()
        Me._optgroupname_2 = New System.Windows.Forms.RadioButton()
        Me.fpopt4 = New System.Windows.Forms.GroupBox()
        Me._opttabid_0 = New System.Windows.Forms.RadioButton()
        Me._opttabid_1 = New System.Windows.Forms.RadioButton()
        Me.txttabid0 = New System.Windows.Forms.TextBox()
        Me.vstabid0 = New System.Windows.Forms.VScrollBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtoff0 = New System.Windows.Forms.TextBox()
        Me.vsoff0 = New System.Windows.Forms.VScrollBar()
        Me._opttabid_2 = New System.Windows.Forms.RadioButton()
        Me.txttabid1 = New System.Windows.Forms.TextBox()
        Me.vstabid1 = New System.Windows.Forms.VScrollBar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtoff1 = New System.Windows.Forms.TextBox()
        Me.vsoff1 = New System.Windows.Forms.VScrollBar()
        Me._opttabid_3 = New System.Windows.Forms.RadioButton()
        Me._opttabid_4 = New System.Windows.Forms.RadioButton()
        Me.chkshowcorrelfirst = New System.Windows.Forms.CheckBox()
        Me.fpopt5 = New System.Windows.Forms.GroupBox()
        Me.chkselast = New System.Windows.Forms.CheckBox()
        Me.chkqual = New System.Windows.Forms.CheckBox()
        Me.chkqualcase = New System.Windows.Forms.CheckBox()
        Me.chksavepos = New System.Windows.Forms.CheckBox()
        Me.chknewcols = New System.Windows.Forms.CheckBox()
        Me.chksortcol = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtsqlheight = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtsqlwidth = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.comsave = New System.Windows.Forms.Button()
        Me.comdef = New System.Windows.Forms.Button()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        Me.statmsgp.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.menj.SuspendLayout()
        Me.mentab.SuspendLayout()
        Me.ConGrid.SuspendLayout()
        Me.conec.SuspendLayout()
        Me.sstab.SuspendLayout()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tc.SuspendLayout()
        Me._sstab_TabPage0.SuspendLayout()
        Me._sstab_TabPage1.SuspendLayout()
        Me._sstab_TabPage2.SuspendLayout()
        Me._sstab_TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me._sstab_TabPage4.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tbvw.SuspendLayout()
        CType(Me.diag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlvw.SuspendLayout()
        Me.pictgui.SuspendLayout()
        CType(Me.xgtabs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgtabs_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.xgjoins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgjoin_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmjoin.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.frmsel.SuspendLayout()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmcols.SuspendLayout()
        CType(Me.xgwhere, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgwhere_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgw_cmr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmw.SuspendLayout()
        Me.frmhaving.SuspendLayout()
        CType(Me.scunion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scunion.Panel1.SuspendLayout()
        Me.scunion.Panel2.SuspendLayout()
        Me.scunion.SuspendLayout()
        CType(Me.xgunion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgunion_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmrunion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.xgunioncols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmrunioncols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbparms.SuspendLayout()
        CType(Me.xgparms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmrparms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpcomm.SuspendLayout()
        Me.fpopt0.SuspendLayout()
        Me.FramePlus2.SuspendLayout()
        Me.FramePlus3.SuspendLayout()
        Me.fpopt1.SuspendLayout()
        Me.FramePlus5.SuspendLayout()
        Me.FramePlus6.SuspendLayout()
        Me.FramePlus7.SuspendLayout()
        Me.fpopt2.SuspendLayout()
        Me.FramePlus4.SuspendLayout()
        Me.FramePlus1.SuspendLayout()
        Me.fpopt3.SuspendLayout()
        Me.FramePlus8.SuspendLayout()
        Me.FramePlus9.SuspendLayout()
        Me.fpopt4.SuspendLayout()
        Me.fpopt5.SuspendLayout()
        Me.SuspendLayout()
        '
        'sc
        '
        Me.sc.Panel1.Controls.Add(Me.sstab)
        Me.sc.Panel2.Controls.Add(Me.ec)
        Me.sc.Panel2.Controls.Add(Me.tc)
        Me.sc.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.sc.Location = New System.Drawing.Point(0, 30)
        Me.sc.Name = "sc"
        Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sc.Size = New System.Drawing.Size(1000, 638)
        Me.sc.SplitterDistance = 400
        Me.sc.TabIndex = 0
        '
        'comabort
        '
        Me.comabort.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.comabort.Location = New System.Drawing.Point(900, 638)
        Me.comabort.Name = "comabort"
        Me.comabort.Size = New System.Drawing.Size(90, 25)
        Me.comabort.TabIndex = 1
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        Me.comabort.Visible = False
        '
        'statmsgp
        '
        Me.statmsgp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg, Me.statdb, Me.statunion})
        Me.statmsgp.Location = New System.Drawing.Point(0, 678)
        Me.statmsgp.Name = "statmsgp"
        Me.statmsgp.Size = New System.Drawing.Size(1000, 22)
        Me.statmsgp.TabIndex = 2
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 24)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(1000, 25)
        Me.ts.TabIndex = 3
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.menv, Me.menquery, Me.mentabt, Me.menunion, Me.xx, Me.menhelpt})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(1000, 24)
        Me.MainMenu1.TabIndex = 4
        Me.MainMenu1.Visible = False
        '
        'statmsg
        '
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(885, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statdb
        '
        Me.statdb.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statdb.Name = "statdb"
        Me.statdb.Size = New System.Drawing.Size(100, 17)
        '
        'statunion
        '
        Me.statunion.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statunion.Name = "statunion"
        Me.statunion.Size = New System.Drawing.Size(100, 17)
        Me.statunion.Visible = False
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menconn, Me.menopen, Me.menreopen, Me.mensave, Me.mensaveas, Me.x2, Me.mensql, Me.mensqlp, Me.mencopyc, Me.x6, Me.mennew, Me.x7, Me.menclose})
        Me.menfile.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.menfile.MergeIndex = 1
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "&File"
        '
        'menconn
        '
        Me.menconn.Name = "menconn"
        Me.menconn.Size = New System.Drawing.Size(240, 22)
        Me.menconn.Text = "&Connect to Database..."
        '
        'menopen
        '
        Me.menopen.Name = "menopen"
        Me.menopen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.menopen.Size = New System.Drawing.Size(240, 22)
        Me.menopen.Text = "&Open Query..."
        '
        'menreopen
        '
        Me.menreopen.Name = "menreopen"
        Me.menreopen.Size = New System.Drawing.Size(240, 22)
        Me.menreopen.Text = "&Reopen Query"
        '
        'mensave
        '
        Me.mensave.Name = "mensave"
        Me.mensave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mensave.Size = New System.Drawing.Size(240, 22)
        Me.mensave.Text = "&Save Query"
        '
        'mensaveas
        '
        Me.mensaveas.Name = "mensaveas"
        Me.mensaveas.Size = New System.Drawing.Size(240, 22)
        Me.mensaveas.Text = "Save Query &As..."
        '
        'x2
        '
        Me.x2.Name = "x2"
        Me.x2.Size = New System.Drawing.Size(237, 6)
        '
        'mensql
        '
        Me.mensql.Name = "mensql"
        Me.mensql.Size = New System.Drawing.Size(240, 22)
        Me.mensql.Text = "Edit SQL in SQL &Window"
        '
        'mensqlp
        '
        Me.mensqlp.Name = "mensqlp"
        Me.mensqlp.Size = New System.Drawing.Size(240, 22)
        Me.mensqlp.Text = "&Paste SQL into SQL Window"
        '
        'mencopyc
        '
        Me.mencopyc.Name = "mencopyc"
        Me.mencopyc.Size = New System.Drawing.Size(240, 22)
        Me.mencopyc.Text = "&Copy SQL to Windows clipboard"
        '
        'x6
        '
        Me.x6.Name = "x6"
        Me.x6.Size = New System.Drawing.Size(237, 6)
        '
        'mennew
        '
        Me.mennew.Name = "mennew"
        Me.mennew.Size = New System.Drawing.Size(240, 22)
        Me.mennew.Text = "&New Query"
        '
        'x7
        '
        Me.x7.Name = "x7"
        Me.x7.Size = New System.Drawing.Size(237, 6)
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(240, 22)
        Me.menclose.Text = "C&lose"
        '
        'menv
        '
        Me.menv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mendispres, Me.mencleargrids, Me.mentbcust, Me.ToolStripSeparator1, Me.menshortcut})
        Me.menv.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.menv.MergeIndex = 1
        Me.menv.Name = "menv"
        Me.menv.Size = New System.Drawing.Size(44, 20)
        Me.menv.Text = "&View"
        '
        'mendispres
        '
        Me.mendispres.Name = "mendispres"
        Me.mendispres.Size = New System.Drawing.Size(240, 22)
        Me.mendispres.Text = "&Display Results in this Window"
        '
        'mencleargrids
        '
        Me.mencleargrids.Name = "mencleargrids"
        Me.mencleargrids.Size = New System.Drawing.Size(240, 22)
        Me.mencleargrids.Text = "&Clear Result Grids"
        '
        'mentbcust
        '
        Me.mentbcust.Name = "mentbcust"
        Me.mentbcust.Size = New System.Drawing.Size(240, 22)
        Me.mentbcust.Text = "Customise &Toolbar..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        '
        'menshortcut
        '
        Me.menshortcut.Name = "menshortcut"
        Me.menshortcut.Size = New System.Drawing.Size(240, 22)
        Me.menshortcut.Text = "&Shortcut Keys..."
        '
        'menquery
        '
        Me.menquery.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menrun, Me.menruna, Me.mensynt, Me.menexport, Me.menref})
        Me.menquery.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.menquery.MergeIndex = 2
        Me.menquery.Name = "menquery"
        Me.menquery.Size = New System.Drawing.Size(51, 20)
        Me.menquery.Text = "&Query"
        '
        'menrun
        '
        Me.menrun.Name = "menrun"
        Me.menrun.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menrun.Size = New System.Drawing.Size(240, 22)
        Me.menrun.Text = "&Run Query"
        '
        'menruna
        '
        Me.menruna.Name = "menruna"
        Me.menruna.Size = New System.Drawing.Size(240, 22)
        Me.menruna.Text = "Run &Against"
        '
        'mensynt
        '
        Me.mensynt.Name = "mensynt"
        Me.mensynt.Size = New System.Drawing.Size(240, 22)
        Me.mensynt.Text = "Check &Syntax"
        '
        'menexport
        '
        Me.menexport.Name = "menexport"
        Me.menexport.Size = New System.Drawing.Size(240, 22)
        Me.menexport.Text = "&Export Query Results..."
        '
        'menref
        '
        Me.menref.Name = "menref"
        Me.menref.Size = New System.Drawing.Size(240, 22)
        Me.menref.Text = "Re&fresh Results"
        '
        'mentabt
        '
        Me.mentabt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mentabadd, Me.mentabrel, Me.mentabtype, Me.mencache})
        Me.mentabt.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mentabt.MergeIndex = 3
        Me.mentabt.Name = "mentabt"
        Me.mentabt.Size = New System.Drawing.Size(51, 20)
        Me.mentabt.Text = "&Tables"
        '
        'mentabadd
        '
        Me.mentabadd.Name = "mentabadd"
        Me.mentabadd.Size = New System.Drawing.Size(240, 22)
        Me.mentabadd.Text = "&Add Table..."
        '
        'mentabrel
        '
        Me.mentabrel.Name = "mentabrel"
        Me.mentabrel.Size = New System.Drawing.Size(240, 22)
        Me.mentabrel.Text = "Add &Related Tables..."
        '
        'mentabtype
        '
        Me.mentabtype.Name = "mentabtype"
        Me.mentabtype.Size = New System.Drawing.Size(240, 22)
        Me.mentabtype.Text = "&Enter Table Name..."
        '
        'mencache
        '
        Me.mencache.Name = "mencache"
        Me.mencache.Size = New System.Drawing.Size(240, 22)
        Me.mencache.Text = "Refresh &Column Cache"
        '
        'menunion
        '
        Me.menunion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menunadd, Me.menunrem, Me.ToolStripSeparator9, Me.menunprev, Me.menunnext, Me.ToolStripSeparator10, Me.menunsql})
        Me.menunion.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.menunion.MergeIndex = 4
        Me.menunion.Name = "menunion"
        Me.menunion.Size = New System.Drawing.Size(51, 20)
        Me.menunion.Text = "&Union"
        '
        'menunadd
        '
        Me.menunadd.Name = "menunadd"
        Me.menunadd.Size = New System.Drawing.Size(240, 22)
        Me.menunadd.Text = "&Add Statement"
        '
        'menunrem
        '
        Me.menunrem.Name = "menunrem"
        Me.menunrem.Size = New System.Drawing.Size(240, 22)
        Me.menunrem.Text = "&Remove Statement"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(237, 6)
        '
        'menunprev
        '
        Me.menunprev.Name = "menunprev"
        Me.menunprev.Size = New System.Drawing.Size(240, 22)
        Me.menunprev.Text = "&Previous Statement"
        '
        'menunnext
        '
        Me.menunnext.Name = "menunnext"
        Me.menunnext.Size = New System.Drawing.Size(240, 22)
        Me.menunnext.Text = "&Next Statement"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(237, 6)
        '
        'menunsql
        '
        Me.menunsql.CheckOnClick = True
        Me.menunsql.Name = "menunsql"
        Me.menunsql.Size = New System.Drawing.Size(240, 22)
        Me.menunsql.Text = "Show &Full SQL"
        '
        'xx
        '
        Me.xx.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menopt, Me.menresults})
        Me.xx.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.xx.MergeIndex = 5
        Me.xx.Name = "xx"
        Me.xx.Size = New System.Drawing.Size(46, 20)
        Me.xx.Text = "T&ools"
        '
        'menopt
        '
        Me.menopt.Name = "menopt"
        Me.menopt.Size = New System.Drawing.Size(240, 22)
        Me.menopt.Text = "&Options..."
        '
        'menresults
        '
        Me.menresults.Name = "menresults"
        Me.menresults.Size = New System.Drawing.Size(240, 22)
        Me.menresults.Text = "Show &Results Window"
        '
        'menhelpt
        '
        Me.menhelpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp, Me.xy, Me.menassist})
        Me.menhelpt.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.menhelpt.MergeIndex = 100
        Me.menhelpt.Name = "menhelpt"
        Me.menhelpt.Size = New System.Drawing.Size(44, 20)
        Me.menhelpt.Text = "&Help"
        '
        'menhelp
        '
        Me.menhelp.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.menhelp.Name = "menhelp"
        Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menhelp.Size = New System.Drawing.Size(240, 22)
        Me.menhelp.Text = "H&elp"
        '
        'xy
        '
        Me.xy.Name = "xy"
        Me.xy.Size = New System.Drawing.Size(237, 6)
        '
        'menassist
        '
        Me.menassist.Name = "menassist"
        Me.menassist.Size = New System.Drawing.Size(240, 22)
        Me.menassist.Text = "&Assistant"
        '
        'menj
        '
        Me.menj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menjoindet, Me.menjoindel, Me.menjdelim, Me.menremem, Me.y, Me._menjt_0, Me._menjt_1, Me._menjt_2, Me._menjt_3})
        Me.menj.Name = "menj"
        Me.menj.Size = New System.Drawing.Size(200, 170)
        '
        'menjoindet
        '
        Me.menjoindet.Name = "menjoindet"
        Me.menjoindet.Size = New System.Drawing.Size(240, 22)
        Me.menjoindet.Text = "Join &Details..."
        '
        'menjoindel
        '
        Me.menjoindel.Name = "menjoindel"
        Me.menjoindel.Size = New System.Drawing.Size(240, 22)
        Me.menjoindel.Text = "&Delete Join"
        '
        'menjdelim
        '
        Me.menjdelim.Name = "menjdelim"
        Me.menjdelim.Size = New System.Drawing.Size(197, 6)
        '
        'menremem
        '
        Me.menremem.Name = "menremem"
        Me.menremem.Size = New System.Drawing.Size(240, 22)
        Me.menremem.Text = "&Remember Join"
        '
        'y
        '
        Me.y.Name = "y"
        Me.y.Size = New System.Drawing.Size(237, 6)
        '
        '_menjt_0
        '
        Me._menjt_0.Name = "_menjt_0"
        Me._menjt_0.Size = New System.Drawing.Size(240, 22)
        Me._menjt_0.Text = "&Inner Join"
        '
        '_menjt_1
        '
        Me._menjt_1.Name = "_menjt_1"
        Me._menjt_1.Size = New System.Drawing.Size(240, 22)
        Me._menjt_1.Text = "&Left Outer Join"
        '
        '_menjt_2
        '
        Me._menjt_2.Name = "_menjt_2"
        Me._menjt_2.Size = New System.Drawing.Size(240, 22)
        Me._menjt_2.Text = "Ri&ght Outer Join"
        '
        '_menjt_3
        '
        Me._menjt_3.Name = "_menjt_3"
        Me._menjt_3.Size = New System.Drawing.Size(240, 22)
        Me._menjt_3.Text = "&Full Outer Join"
        '
        'mentab
        '
        Me.mentab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mennewtab, Me.menaddr, Me.mentabe})
        Me.mentab.Name = "mentab"
        Me.mentab.Size = New System.Drawing.Size(200, 70)
        '
        'mennewtab
        '
        Me.mennewtab.Name = "mennewtab"
        Me.mennewtab.Size = New System.Drawing.Size(240, 22)
        Me.mennewtab.Text = "&Add Table..."
        '
        'menaddr
        '
        Me.menaddr.Name = "menaddr"
        Me.menaddr.Size = New System.Drawing.Size(240, 22)
        Me.menaddr.Text = "Add &Related Tables..."
        '
        'mentabe
        '
        Me.mentabe.Name = "mentabe"
        Me.mentabe.Size = New System.Drawing.Size(240, 22)
        Me.mentabe.Text = "&Enter Table Name..."
        '
        'ConGrid
        '
        Me.ConGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripSeparator3, Me.conXglAll, Me.conXgCol, Me.conXgRow, Me.ToolStripMenuItem10, Me.ToolStripSeparator4, Me.conXgCell, Me.ToolStripSeparator5, Me.SumCellsToolStripMenuItem, Me.ToolStripSeparator2, Me.CopyToDataDisplayWindowToolStripMenuItem, Me.ToolStripSeparator6, Me.PrintToolStripMenuItem, Me.ToolStripSeparator7, Me.mentotals, Me.mengby, Me.menrownum, Me.menrename, Me.ToolStripSeparator8, Me.menrevert, Me.menrefG})
        Me.ConGrid.Name = "ConGrid"
        Me.ConGrid.Size = New System.Drawing.Size(260, 400)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem3.Text = "&Display Row"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem4.Text = "&Update Row"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem5.Text = "De&lete Row"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem6.Text = "D&uplicate Row"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem7.Text = "&New Row"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(237, 6)
        '
        'conXglAll
        '
        Me.conXglAll.Name = "conXglAll"
        Me.conXglAll.Size = New System.Drawing.Size(240, 22)
        Me.conXglAll.Text = "Select &All"
        '
        'conXgCol
        '
        Me.conXgCol.Name = "conXgCol"
        Me.conXgCol.Size = New System.Drawing.Size(240, 22)
        Me.conXgCol.Text = "Select &Column"
        '
        'conXgRow
        '
        Me.conXgRow.Name = "conXgRow"
        Me.conXgRow.Size = New System.Drawing.Size(240, 22)
        Me.conXgRow.Text = "Select &Row"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(240, 22)
        Me.ToolStripMenuItem10.Text = "&View Cell"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(237, 6)
        '
        'conXgCell
        '
        Me.conXgCell.Name = "conXgCell"
        Me.conXgCell.Size = New System.Drawing.Size(240, 22)
        Me.conXgCell.Text = "&Copy"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(237, 6)
        '
        'SumCellsToolStripMenuItem
        '
        Me.SumCellsToolStripMenuItem.Name = "SumCellsToolStripMenuItem"
        Me.SumCellsToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.SumCellsToolStripMenuItem.Text = "&Sum Cells"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(237, 6)
        '
        'CopyToDataDisplayWindowToolStripMenuItem
        '
        Me.CopyToDataDisplayWindowToolStripMenuItem.Name = "CopyToDataDisplayWindowToolStripMenuItem"
        Me.CopyToDataDisplayWindowToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.CopyToDataDisplayWindowToolStripMenuItem.Text = "Copy to Data Display &Window"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(237, 6)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.PrintToolStripMenuItem.Text = "&Print..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(237, 6)
        '
        'mentotals
        '
        Me.mentotals.Name = "mentotals"
        Me.mentotals.Size = New System.Drawing.Size(240, 22)
        Me.mentotals.Text = "Show &Totals"
        '
        'mengby
        '
        Me.mengby.Name = "mengby"
        Me.mengby.Size = New System.Drawing.Size(240, 22)
        Me.mengby.Text = "Show &Group-By Box"
        '
        'menrownum
        '
        Me.menrownum.Name = "menrownum"
        Me.menrownum.Size = New System.Drawing.Size(240, 22)
        Me.menrownum.Text = "Show Row &Numbers"
        '
        'menrename
        '
        Me.menrename.Name = "menrename"
        Me.menrename.Size = New System.Drawing.Size(240, 22)
        Me.menrename.Text = "R&ename Tab..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(237, 6)
        '
        'menrevert
        '
        Me.menrevert.Name = "menrevert"
        Me.menrevert.Size = New System.Drawing.Size(240, 22)
        Me.menrevert.Text = "Re&vert Query Builder to this SQL"
        '
        'menrefG
        '
        Me.menrefG.Name = "menrefG"
        Me.menrefG.Size = New System.Drawing.Size(240, 22)
        Me.menrefG.Text = "Re&fresh Grid"
        '
        'conec
        '
        Me.conec.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mencopy, Me.menselall, Me.ToolStripSeparator11, Me.menline, Me.menwrap})
        Me.conec.Name = "conec"
        Me.conec.Size = New System.Drawing.Size(180, 100)
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.Size = New System.Drawing.Size(240, 22)
        Me.mencopy.Tag = "copy"
        Me.mencopy.Text = "&Copy"
        '
        'menselall
        '
        Me.menselall.Name = "menselall"
        Me.menselall.Size = New System.Drawing.Size(240, 22)
        Me.menselall.Tag = "selall"
        Me.menselall.Text = "Select &All"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(177, 6)
        '
        'menline
        '
        Me.menline.CheckOnClick = True
        Me.menline.Name = "menline"
        Me.menline.Size = New System.Drawing.Size(240, 22)
        Me.menline.Text = "Show &Line Numbers"
        '
        'menwrap
        '
        Me.menwrap.CheckOnClick = True
        Me.menwrap.Name = "menwrap"
        Me.menwrap.Size = New System.Drawing.Size(240, 22)
        Me.menwrap.Text = "&Word Wrap"
        '
        'sstab
        '
        Me.sstab.Controls.Add(Me._sstab_TabPage0)
        Me.sstab.Controls.Add(Me._sstab_TabPage1)
        Me.sstab.Controls.Add(Me._sstab_TabPage2)
        Me.sstab.Controls.Add(Me._sstab_TabPage3)
        Me.sstab.Controls.Add(Me.TabPage2)
        Me.sstab.Controls.Add(Me.TabPage3)
        Me.sstab.Controls.Add(Me.TabPage4)
        Me.sstab.Controls.Add(Me._sstab_TabPage4)
        Me.sstab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sstab.Location = New System.Drawing.Point(0, 0)
        Me.sstab.Name = "sstab"
        Me.sstab.Size = New System.Drawing.Size(1000, 400)
        Me.sstab.TabIndex = 0
        '
        'ec
        '
        Me.ec.ContextMenuStrip = Me.conec
        Me.ec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ec.Location = New System.Drawing.Point(0, 0)
        Me.ec.Name = "ec"
        Me.ec.Size = New System.Drawing.Size(1000, 209)
        Me.ec.TabIndex = 1
        '
        'tc
        '
        Me.tc.Controls.Add(Me.TabPage1)
        Me.tc.Controls.Add(Me.tbvw)
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "tc"
        Me.tc.Size = New System.Drawing.Size(1000, 209)
        Me.tc.TabIndex = 0
        Me.tc.Visible = False
        '
        '_sstab_TabPage0
        '
        Me._sstab_TabPage0.Controls.Add(Me.pictgui)
        Me._sstab_TabPage0.Location = New System.Drawing.Point(4, 24)
        Me._sstab_TabPage0.Name = "_sstab_TabPage0"
        Me._sstab_TabPage0.Size = New System.Drawing.Size(992, 372)
        Me._sstab_TabPage0.TabIndex = 0
        Me._sstab_TabPage0.Text = "Tables"
        Me._sstab_TabPage0.UseVisualStyleBackColor = True
        '
        '_sstab_TabPage1
        '
        Me._sstab_TabPage1.Controls.Add(Me.Label1)
        Me._sstab_TabPage1.Controls.Add(Me.xgtabs)
        Me._sstab_TabPage1.Controls.Add(Me.Panel1)
        Me._sstab_TabPage1.Controls.Add(Me.Label2)
        Me._sstab_TabPage1.Controls.Add(Me.xgjoins)
        Me._sstab_TabPage1.Controls.Add(Me.frmjoin)
        Me._sstab_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me._sstab_TabPage1.Name = "_sstab_TabPage1"
        Me._sstab_TabPage1.Size = New System.Drawing.Size(992, 372)
        Me._sstab_TabPage1.TabIndex = 1
        Me._sstab_TabPage1.Text = "Table List"
        Me._sstab_TabPage1.UseVisualStyleBackColor = True
        '
        '_sstab_TabPage2
        '
        Me._sstab_TabPage2.Controls.Add(Me.SplitContainer1)
        Me._sstab_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me._sstab_TabPage2.Name = "_sstab_TabPage2"
        Me._sstab_TabPage2.Size = New System.Drawing.Size(992, 372)
        Me._sstab_TabPage2.TabIndex = 2
        Me._sstab_TabPage2.Text = "Columns"
        Me._sstab_TabPage2.UseVisualStyleBackColor = True
        '
        '_sstab_TabPage3
        '
        Me._sstab_TabPage3.Controls.Add(Me.xgwhere)
        Me._sstab_TabPage3.Controls.Add(Me.frmw)
        Me._sstab_TabPage3.Controls.Add(Me.txtwhere)
        Me._sstab_TabPage3.Location = New System.Drawing.Point(4, 24)
        Me._sstab_TabPage3.Name = "_sstab_TabPage3"
        Me._sstab_TabPage3.Size = New System.Drawing.Size(992, 372)
        Me._sstab_TabPage3.TabIndex = 3
        Me._sstab_TabPage3.Text = "Where"
        Me._sstab_TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.scunion)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(992, 372)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "Union"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(992, 372)
        Me.TabPage3.TabIndex = 5
        Me.TabPage3.Text = "Statement Type"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.gbparms)
        Me.TabPage4.Controls.Add(Me.gpcomm)
        Me.TabPage4.Location = New System.Drawing.Point(4, 24)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(992, 372)
        Me.TabPage4.TabIndex = 6
        Me.TabPage4.Text = "Statement Options"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        '_sstab_TabPage4
        '
        Me._sstab_TabPage4.Controls.Add(Me.tvopt)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt0)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt1)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt2)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt3)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt4)
        Me._sstab_TabPage4.Controls.Add(Me.fpopt5)
        Me._sstab_TabPage4.Controls.Add(Me.comsave)
        Me._sstab_TabPage4.Controls.Add(Me.comdef)
        Me._sstab_TabPage4.Location = New System.Drawing.Point(4, 24)
        Me._sstab_TabPage4.Name = "_sstab_TabPage4"
        Me._sstab_TabPage4.Size = New System.Drawing.Size(992, 372)
        Me._sstab_TabPage4.TabIndex = 7
        Me._sstab_TabPage4.Text = "Options"
        Me._sstab_TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(992, 181)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "SQL"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tbvw
        '
        Me.tbvw.Controls.Add(Me.diag)
        Me.tbvw.Controls.Add(Me.pnlvw)
        Me.tbvw.Location = New System.Drawing.Point(4, 24)
        Me.tbvw.Name = "tbvw"
        Me.tbvw.Size = New System.Drawing.Size(992, 181)
        Me.tbvw.TabIndex = 1
        Me.tbvw.Text = "Visual Where"
        Me.tbvw.UseVisualStyleBackColor = True
        '
        'diag
        '
        Me.diag.BackColor = System.Drawing.Color.White
        Me.diag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.diag.Location = New System.Drawing.Point(0, 30)
        Me.diag.Model = Me.diagmodel
        Me.diag.Name = "diag"
        Me.diag.Size = New System.Drawing.Size(992, 151)
        Me.diag.TabIndex = 1
        '
        'pnlvw
        '
        Me.pnlvw.Controls.Add(Me.Label17)
        Me.pnlvw.Controls.Add(Me.btnvwin)
        Me.pnlvw.Controls.Add(Me.btnvwout)
        Me.pnlvw.Controls.Add(Me.Label18)
        Me.pnlvw.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlvw.Location = New System.Drawing.Point(0, 0)
        Me.pnlvw.Name = "pnlvw"
        Me.pnlvw.Size = New System.Drawing.Size(992, 30)
        Me.pnlvw.TabIndex = 0
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(5, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(28, 15)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Zoom"
        '
        'btnvwin
        '
        Me.btnvwin.Location = New System.Drawing.Point(50, 2)
        Me.btnvwin.Name = "btnvwin"
        Me.btnvwin.Size = New System.Drawing.Size(30, 25)
        Me.btnvwin.TabIndex = 1
        Me.btnvwin.Text = "+"
        Me.btnvwin.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnvwin, "Zoom in")
        '
        'btnvwout
        '
        Me.btnvwout.Location = New System.Drawing.Point(84, 2)
        Me.btnvwout.Name = "btnvwout"
        Me.btnvwout.Size = New System.Drawing.Size(30, 25)
        Me.btnvwout.TabIndex = 2
        Me.btnvwout.Text = "-"
        Me.btnvwout.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnvwout, "Zoom out")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(125, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(259, 15)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Double-click a condition to modify it"
        '
        'pictgui
        '
        Me.pictgui.Controls.Add(Me.bscroll)
        Me.pictgui.AutoScroll = True
        Me.pictgui.BackColor = System.Drawing.Color.White
        Me.pictgui.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictgui.ContextMenuStrip = Me.mentab
        Me.pictgui.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pictgui.Location = New System.Drawing.Point(0, 0)
        Me.pictgui.Name = "pictgui"
        Me.pictgui.Size = New System.Drawing.Size(992, 372)
        Me.pictgui.TabIndex = 0
        '
        'bscroll
        '
        Me.bscroll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bscroll.Location = New System.Drawing.Point(0, 0)
        Me.bscroll.Name = "bscroll"
        Me.bscroll.Size = New System.Drawing.Size(2, 2)
        Me.bscroll.TabIndex = 0
        Me.bscroll.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tables"
        '
        'xgtabs
        '
        Me.xgtabs.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgtabs.DataRowTemplate = Me.xgtabs_drt
        Me.xgtabs.Location = New System.Drawing.Point(60, 5)
        Me.xgtabs.Name = "xgtabs"
        Me.xgtabs.Size = New System.Drawing.Size(925, 150)
        Me.xgtabs.TabIndex = 1
        Me.xgtabs.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.comnewtab)
        Me.Panel1.Controls.Add(Me.comdeltab)
        Me.Panel1.Controls.Add(Me.comexpnew)
        Me.Panel1.Controls.Add(Me.comexpr)
        Me.Panel1.Controls.Add(Me.comexpqb)
        Me.Panel1.Controls.Add(Me.comexpedqb)
        Me.Panel1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Location = New System.Drawing.Point(60, 158)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(925, 32)
        Me.Panel1.TabIndex = 2
        '
        'comnewtab
        '
        Me.comnewtab.Location = New System.Drawing.Point(0, 3)
        Me.comnewtab.Name = "comnewtab"
        Me.comnewtab.Size = New System.Drawing.Size(100, 27)
        Me.comnewtab.TabIndex = 0
        Me.comnewtab.Text = "Add Table"
        Me.comnewtab.UseVisualStyleBackColor = True
        '
        'comdeltab
        '
        Me.comdeltab.Location = New System.Drawing.Point(104, 3)
        Me.comdeltab.Name = "comdeltab"
        Me.comdeltab.Size = New System.Drawing.Size(100, 27)
        Me.comdeltab.TabIndex = 1
        Me.comdeltab.Text = "Remove Table"
        Me.comdeltab.UseVisualStyleBackColor = True
        '
        'comexpnew
        '
        Me.comexpnew.Location = New System.Drawing.Point(208, 3)
        Me.comexpnew.Name = "comexpnew"
        Me.comexpnew.Size = New System.Drawing.Size(120, 27)
        Me.comexpnew.TabIndex = 2
        Me.comexpnew.Text = "New Expression"
        Me.comexpnew.UseVisualStyleBackColor = True
        '
        'comexpr
        '
        Me.comexpr.Location = New System.Drawing.Point(332, 3)
        Me.comexpr.Name = "comexpr"
        Me.comexpr.Size = New System.Drawing.Size(120, 27)
        Me.comexpr.TabIndex = 3
        Me.comexpr.Text = "Edit Expression"
        Me.comexpr.UseVisualStyleBackColor = True
        '
        'comexpqb
        '
        Me.comexpqb.Location = New System.Drawing.Point(456, 3)
        Me.comexpqb.Name = "comexpqb"
        Me.comexpqb.Size = New System.Drawing.Size(160, 27)
        Me.comexpqb.TabIndex = 4
        Me.comexpqb.Text = "New in Query Builder"
        Me.comexpqb.UseVisualStyleBackColor = True
        '
        'comexpedqb
        '
        Me.comexpedqb.Location = New System.Drawing.Point(620, 3)
        Me.comexpedqb.Name = "comexpedqb"
        Me.comexpedqb.Size = New System.Drawing.Size(160, 27)
        Me.comexpedqb.TabIndex = 5
        Me.comexpedqb.Text = "Edit in Query Builder"
        Me.comexpedqb.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Joins"
        '
        'xgjoins
        '
        Me.xgjoins.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgjoins.DataRowTemplate = Me.xgjoin_drt
        Me.xgjoins.Location = New System.Drawing.Point(60, 195)
        Me.xgjoins.Name = "xgjoins"
        Me.xgjoins.Size = New System.Drawing.Size(925, 140)
        Me.xgjoins.TabIndex = 4
        Me.xgjoins.FixedHeaderRows.Add(Me.ColumnManagerRow2)
        '
        'frmjoin
        '
        Me.frmjoin.Controls.Add(Me.comnewjoin)
        Me.frmjoin.Controls.Add(Me.commodjoin)
        Me.frmjoin.Controls.Add(Me.comjdel)
        Me.frmjoin.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.frmjoin.Location = New System.Drawing.Point(60, 337)
        Me.frmjoin.Name = "frmjoin"
        Me.frmjoin.Size = New System.Drawing.Size(925, 32)
        Me.frmjoin.TabIndex = 5
        '
        'comnewjoin
        '
        Me.comnewjoin.Location = New System.Drawing.Point(0, 3)
        Me.comnewjoin.Name = "comnewjoin"
        Me.comnewjoin.Size = New System.Drawing.Size(100, 27)
        Me.comnewjoin.TabIndex = 0
        Me.comnewjoin.Text = "New Join"
        Me.comnewjoin.UseVisualStyleBackColor = True
        '
        'commodjoin
        '
        Me.commodjoin.Location = New System.Drawing.Point(104, 3)
        Me.commodjoin.Name = "commodjoin"
        Me.commodjoin.Size = New System.Drawing.Size(100, 27)
        Me.commodjoin.TabIndex = 1
        Me.commodjoin.Text = "Modify Join"
        Me.commodjoin.UseVisualStyleBackColor = True
        '
        'comjdel
        '
        Me.comjdel.Location = New System.Drawing.Point(208, 3)
        Me.comjdel.Name = "comjdel"
        Me.comjdel.Size = New System.Drawing.Size(100, 27)
        Me.comjdel.TabIndex = 2
        Me.comjdel.Text = "Delete Join"
        Me.comjdel.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstcols)
        Me.SplitContainer1.Panel1.Controls.Add(Me.frmsel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtcolfilter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbtabs)
        Me.SplitContainer1.Panel2.Controls.Add(Me.xgcols)
        Me.SplitContainer1.Panel2.Controls.Add(Me.frmcols)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Size = New System.Drawing.Size(992, 372)
        Me.SplitContainer1.SplitterDistance = 250
        Me.SplitContainer1.TabIndex = 0
        '
        'lstcols
        '
        Me.lstcols.CheckOnClick = True
        Me.lstcols.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstcols.IntegralHeight = False
        Me.lstcols.Location = New System.Drawing.Point(0, 46)
        Me.lstcols.Name = "lstcols"
        Me.lstcols.Size = New System.Drawing.Size(250, 294)
        Me.lstcols.TabIndex = 2
        '
        'frmsel
        '
        Me.frmsel.Controls.Add(Me.comselall)
        Me.frmsel.Controls.Add(Me.comselnone)
        Me.frmsel.Controls.Add(Me.chksortcols)
        Me.frmsel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.frmsel.Location = New System.Drawing.Point(0, 340)
        Me.frmsel.Name = "frmsel"
        Me.frmsel.Size = New System.Drawing.Size(250, 32)
        Me.frmsel.TabIndex = 3
        '
        'comselall
        '
        Me.comselall.Location = New System.Drawing.Point(2, 3)
        Me.comselall.Name = "comselall"
        Me.comselall.Size = New System.Drawing.Size(60, 27)
        Me.comselall.TabIndex = 0
        Me.comselall.Text = "All"
        Me.comselall.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.comselall, "Select all columns of the table")
        '
        'comselnone
        '
        Me.comselnone.Location = New System.Drawing.Point(66, 3)
        Me.comselnone.Name = "comselnone"
        Me.comselnone.Size = New System.Drawing.Size(60, 27)
        Me.comselnone.TabIndex = 1
        Me.comselnone.Text = "None"
        Me.comselnone.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.comselnone, "Deselect all columns of the table")
        '
        'chksortcols
        '
        Me.chksortcols.AutoSize = True
        Me.chksortcols.Location = New System.Drawing.Point(134, 7)
        Me.chksortcols.Name = "chksortcols"
        Me.chksortcols.Size = New System.Drawing.Size(52, 19)
        Me.chksortcols.TabIndex = 2
        Me.chksortcols.Text = "Sort"
        '
        'txtcolfilter
        '
        Me.txtcolfilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtcolfilter.Location = New System.Drawing.Point(0, 23)
        Me.txtcolfilter.Name = "txtcolfilter"
        Me.txtcolfilter.Size = New System.Drawing.Size(250, 23)
        Me.txtcolfilter.TabIndex = 1
        '
        'cmbtabs
        '
        Me.cmbtabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbtabs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbtabs.Location = New System.Drawing.Point(0, 0)
        Me.cmbtabs.Name = "cmbtabs"
        Me.cmbtabs.Size = New System.Drawing.Size(250, 23)
        Me.cmbtabs.TabIndex = 0
        '
        'xgcols
        '
        Me.xgcols.DataRowTemplate = Me.xgcols_drt
        Me.xgcols.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgcols.Location = New System.Drawing.Point(0, 0)
        Me.xgcols.Name = "xgcols"
        Me.xgcols.Size = New System.Drawing.Size(738, 308)
        Me.xgcols.TabIndex = 0
        Me.xgcols.FixedHeaderRows.Add(Me.ColumnManagerRow3)
        '
        'frmcols
        '
        Me.frmcols.Controls.Add(Me.comnewcol)
        Me.frmcols.Controls.Add(Me.commodcol)
        Me.frmcols.Controls.Add(Me.comdelcol)
        Me.frmcols.Controls.Add(Me.comcolup)
        Me.frmcols.Controls.Add(Me.comcoldown)
        Me.frmcols.Controls.Add(Me.chkdistinct)
        Me.frmcols.Controls.Add(Me.chksumm)
        Me.frmcols.Controls.Add(Me.chkAS)
        Me.frmcols.Controls.Add(Me.chkQualCol)
        Me.frmcols.Controls.Add(Me.chktypes)
        Me.frmcols.Controls.Add(Me.chkdesc)
        Me.frmcols.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.frmcols.Location = New System.Drawing.Point(0, 308)
        Me.frmcols.Name = "frmcols"
        Me.frmcols.Size = New System.Drawing.Size(738, 64)
        Me.frmcols.TabIndex = 1
        '
        'comnewcol
        '
        Me.comnewcol.Location = New System.Drawing.Point(2, 3)
        Me.comnewcol.Name = "comnewcol"
        Me.comnewcol.Size = New System.Drawing.Size(100, 27)
        Me.comnewcol.TabIndex = 0
        Me.comnewcol.Text = "New Column"
        Me.comnewcol.UseVisualStyleBackColor = True
        '
        'commodcol
        '
        Me.commodcol.Location = New System.Drawing.Point(106, 3)
        Me.commodcol.Name = "commodcol"
        Me.commodcol.Size = New System.Drawing.Size(100, 27)
        Me.commodcol.TabIndex = 1
        Me.commodcol.Text = "Modify Column"
        Me.commodcol.UseVisualStyleBackColor = True
        '
        'comdelcol
        '
        Me.comdelcol.Location = New System.Drawing.Point(210, 3)
        Me.comdelcol.Name = "comdelcol"
        Me.comdelcol.Size = New System.Drawing.Size(100, 27)
        Me.comdelcol.TabIndex = 2
        Me.comdelcol.Text = "Delete Column"
        Me.comdelcol.UseVisualStyleBackColor = True
        '
        'comcolup
        '
        Me.comcolup.Location = New System.Drawing.Point(314, 3)
        Me.comcolup.Name = "comcolup"
        Me.comcolup.Size = New System.Drawing.Size(50, 27)
        Me.comcolup.TabIndex = 3
        Me.comcolup.Text = "Up"
        Me.comcolup.UseVisualStyleBackColor = True
        '
        'comcoldown
        '
        Me.comcoldown.Location = New System.Drawing.Point(368, 3)
        Me.comcoldown.Name = "comcoldown"
        Me.comcoldown.Size = New System.Drawing.Size(50, 27)
        Me.comcoldown.TabIndex = 4
        Me.comcoldown.Text = "Down"
        Me.comcoldown.UseVisualStyleBackColor = True
        '
        'chkdistinct
        '
        Me.chkdistinct.AutoSize = True
        Me.chkdistinct.Location = New System.Drawing.Point(4, 38)
        Me.chkdistinct.Name = "chkdistinct"
        Me.chkdistinct.Size = New System.Drawing.Size(80, 19)
        Me.chkdistinct.TabIndex = 5
        Me.chkdistinct.Text = "Distinct"
        '
        'chksumm
        '
        Me.chksumm.AutoSize = True
        Me.chksumm.Location = New System.Drawing.Point(90, 38)
        Me.chksumm.Name = "chksumm"
        Me.chksumm.Size = New System.Drawing.Size(150, 19)
        Me.chksumm.TabIndex = 6
        Me.chksumm.Text = "Summary (Group By)"
        '
        'chkAS
        '
        Me.chkAS.AutoSize = True
        Me.chkAS.Location = New System.Drawing.Point(240, 38)
        Me.chkAS.Name = "chkAS"
        Me.chkAS.Size = New System.Drawing.Size(66, 19)
        Me.chkAS.TabIndex = 7
        Me.chkAS.Text = "Use AS"
        '
        'chkQualCol
        '
        Me.chkQualCol.AutoSize = True
        Me.chkQualCol.Location = New System.Drawing.Point(320, 38)
        Me.chkQualCol.Name = "chkQualCol"
        Me.chkQualCol.Size = New System.Drawing.Size(129, 19)
        Me.chkQualCol.TabIndex = 8
        Me.chkQualCol.Text = "Qualify Columns"
        '
        'chktypes
        '
        Me.chktypes.AutoSize = True
        Me.chktypes.Location = New System.Drawing.Point(450, 38)
        Me.chktypes.Name = "chktypes"
        Me.chktypes.Size = New System.Drawing.Size(94, 19)
        Me.chktypes.TabIndex = 9
        Me.chktypes.Text = "Show Types"
        '
        'chkdesc
        '
        Me.chkdesc.AutoSize = True
        Me.chkdesc.Location = New System.Drawing.Point(550, 38)
        Me.chkdesc.Name = "chkdesc"
        Me.chkdesc.Size = New System.Drawing.Size(143, 19)
        Me.chkdesc.TabIndex = 10
        Me.chkdesc.Text = "Show Descriptions"
        '
        'xgwhere
        '
        Me.xgwhere.DataRowTemplate = Me.xgwhere_drt
        Me.xgwhere.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgwhere.Location = New System.Drawing.Point(0, 0)
        Me.xgwhere.Name = "xgwhere"
        Me.xgwhere.Size = New System.Drawing.Size(992, 258)
        Me.xgwhere.TabIndex = 0
        Me.xgwhere.FixedHeaderRows.Add(Me.xgw_cmr)
        '
        'frmw
        '
        Me.frmw.Controls.Add(Me.comwnew)
        Me.frmw.Controls.Add(Me.comwmod)
        Me.frmw.Controls.Add(Me.comwdel)
        Me.frmw.Controls.Add(Me.comwup)
        Me.frmw.Controls.Add(Me.comwdown)
        Me.frmw.Controls.Add(Me.chkwnum)
        Me.frmw.Controls.Add(Me.chkvw)
        Me.frmw.Controls.Add(Me.frmhaving)
        Me.frmw.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.frmw.Location = New System.Drawing.Point(0, 258)
        Me.frmw.Name = "frmw"
        Me.frmw.Size = New System.Drawing.Size(992, 44)
        Me.frmw.TabIndex = 1
        '
        'comwnew
        '
        Me.comwnew.Location = New System.Drawing.Point(2, 9)
        Me.comwnew.Name = "comwnew"
        Me.comwnew.Size = New System.Drawing.Size(70, 27)
        Me.comwnew.TabIndex = 0
        Me.comwnew.Text = "New"
        Me.comwnew.UseVisualStyleBackColor = True
        '
        'comwmod
        '
        Me.comwmod.Location = New System.Drawing.Point(76, 9)
        Me.comwmod.Name = "comwmod"
        Me.comwmod.Size = New System.Drawing.Size(70, 27)
        Me.comwmod.TabIndex = 1
        Me.comwmod.Text = "Modify"
        Me.comwmod.UseVisualStyleBackColor = True
        '
        'comwdel
        '
        Me.comwdel.Location = New System.Drawing.Point(150, 9)
        Me.comwdel.Name = "comwdel"
        Me.comwdel.Size = New System.Drawing.Size(70, 27)
        Me.comwdel.TabIndex = 2
        Me.comwdel.Text = "Delete"
        Me.comwdel.UseVisualStyleBackColor = True
        '
        'comwup
        '
        Me.comwup.Location = New System.Drawing.Point(224, 9)
        Me.comwup.Name = "comwup"
        Me.comwup.Size = New System.Drawing.Size(50, 27)
        Me.comwup.TabIndex = 3
        Me.comwup.Text = "Up"
        Me.comwup.UseVisualStyleBackColor = True
        '
        'comwdown
        '
        Me.comwdown.Location = New System.Drawing.Point(278, 9)
        Me.comwdown.Name = "comwdown"
        Me.comwdown.Size = New System.Drawing.Size(50, 27)
        Me.comwdown.TabIndex = 4
        Me.comwdown.Text = "Down"
        Me.comwdown.UseVisualStyleBackColor = True
        '
        'chkwnum
        '
        Me.chkwnum.AutoSize = True
        Me.chkwnum.Location = New System.Drawing.Point(340, 13)
        Me.chkwnum.Name = "chkwnum"
        Me.chkwnum.Size = New System.Drawing.Size(73, 19)
        Me.chkwnum.TabIndex = 5
        Me.chkwnum.Text = "Numbers"
        '
        'chkvw
        '
        Me.chkvw.AutoSize = True
        Me.chkvw.Location = New System.Drawing.Point(430, 13)
        Me.chkvw.Name = "chkvw"
        Me.chkvw.Size = New System.Drawing.Size(108, 19)
        Me.chkvw.TabIndex = 6
        Me.chkvw.Text = "Visual Where"
        '
        'frmhaving
        '
        Me.frmhaving.Controls.Add(Me._opthaving_0)
        Me.frmhaving.Controls.Add(Me._opthaving_1)
        Me.frmhaving.Controls.Add(Me._comgroupexp_1)
        Me.frmhaving.Location = New System.Drawing.Point(560, 0)
        Me.frmhaving.Name = "frmhaving"
        Me.frmhaving.Size = New System.Drawing.Size(250, 42)
        Me.frmhaving.TabIndex = 7
        Me.frmhaving.Text = "Condition for"
        '
        '_opthaving_0
        '
        Me._opthaving_0.AutoSize = True
        Me._opthaving_0.Location = New System.Drawing.Point(10, 17)
        Me._opthaving_0.Name = "_opthaving_0"
        Me._opthaving_0.Size = New System.Drawing.Size(59, 19)
        Me._opthaving_0.TabIndex = 0
        Me._opthaving_0.Text = "WHERE"
        '
        '_opthaving_1
        '
        Me._opthaving_1.AutoSize = True
        Me._opthaving_1.Location = New System.Drawing.Point(90, 17)
        Me._opthaving_1.Name = "_opthaving_1"
        Me._opthaving_1.Size = New System.Drawing.Size(66, 19)
        Me._opthaving_1.TabIndex = 1
        Me._opthaving_1.Text = "HAVING"
        '
        '_comgroupexp_1
        '
        Me._comgroupexp_1.Location = New System.Drawing.Point(190, 13)
        Me._comgroupexp_1.Name = "_comgroupexp_1"
        Me._comgroupexp_1.Size = New System.Drawing.Size(30, 25)
        Me._comgroupexp_1.TabIndex = 2
        Me._comgroupexp_1.Text = "?"
        Me._comgroupexp_1.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me._comgroupexp_1, "Help on WHERE and HAVING")
        '
        'txtwhere
        '
        Me.txtwhere.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtwhere.Location = New System.Drawing.Point(0, 302)
        Me.txtwhere.Multiline = True
        Me.txtwhere.Name = "txtwhere"
        Me.txtwhere.ReadOnly = True
        Me.txtwhere.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtwhere.Size = New System.Drawing.Size(992, 70)
        Me.txtwhere.TabIndex = 2
        '
        'scunion
        '
        Me.scunion.Panel1.Controls.Add(Me.xgunion)
        Me.scunion.Panel1.Controls.Add(Me.Panel2)
        Me.scunion.Panel2.Controls.Add(Me.xgunioncols)
        Me.scunion.Panel2.Controls.Add(Me.lblunioncols)
        Me.scunion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scunion.Location = New System.Drawing.Point(0, 0)
        Me.scunion.Name = "scunion"
        Me.scunion.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.scunion.Size = New System.Drawing.Size(992, 372)
        Me.scunion.SplitterDistance = 190
        Me.scunion.TabIndex = 0
        '
        'xgunion
        '
        Me.xgunion.DataRowTemplate = Me.xgunion_drt
        Me.xgunion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgunion.Location = New System.Drawing.Point(0, 0)
        Me.xgunion.Name = "xgunion"
        Me.xgunion.Size = New System.Drawing.Size(742, 190)
        Me.xgunion.TabIndex = 0
        Me.xgunion.FixedHeaderRows.Add(Me.cmrunion)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnUnAdd)
        Me.Panel2.Controls.Add(Me.btnUnAddFile)
        Me.Panel2.Controls.Add(Me.btnUnDel)
        Me.Panel2.Controls.Add(Me.btnungoto)
        Me.Panel2.Controls.Add(Me.btnunup)
        Me.Panel2.Controls.Add(Me.btnundown)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.btnUnLBrakI)
        Me.Panel2.Controls.Add(Me.btnUnLBrakD)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.btnUnRBrak)
        Me.Panel2.Controls.Add(Me.btnUnRBrakD)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(742, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(250, 190)
        Me.Panel2.TabIndex = 1
        '
        'btnUnAdd
        '
        Me.btnUnAdd.Location = New System.Drawing.Point(5, 3)
        Me.btnUnAdd.Name = "btnUnAdd"
        Me.btnUnAdd.Size = New System.Drawing.Size(115, 27)
        Me.btnUnAdd.TabIndex = 0
        Me.btnUnAdd.Text = "Add Statement"
        Me.btnUnAdd.UseVisualStyleBackColor = True
        '
        'btnUnAddFile
        '
        Me.btnUnAddFile.Location = New System.Drawing.Point(5, 33)
        Me.btnUnAddFile.Name = "btnUnAddFile"
        Me.btnUnAddFile.Size = New System.Drawing.Size(115, 27)
        Me.btnUnAddFile.TabIndex = 1
        Me.btnUnAddFile.Text = "Add from File..."
        Me.btnUnAddFile.UseVisualStyleBackColor = True
        '
        'btnUnDel
        '
        Me.btnUnDel.Location = New System.Drawing.Point(5, 63)
        Me.btnUnDel.Name = "btnUnDel"
        Me.btnUnDel.Size = New System.Drawing.Size(115, 27)
        Me.btnUnDel.TabIndex = 2
        Me.btnUnDel.Text = "Remove"
        Me.btnUnDel.UseVisualStyleBackColor = True
        '
        'btnungoto
        '
        Me.btnungoto.Location = New System.Drawing.Point(5, 93)
        Me.btnungoto.Name = "btnungoto"
        Me.btnungoto.Size = New System.Drawing.Size(115, 27)
        Me.btnungoto.TabIndex = 3
        Me.btnungoto.Text = "Go to Statement"
        Me.btnungoto.UseVisualStyleBackColor = True
        '
        'btnunup
        '
        Me.btnunup.Location = New System.Drawing.Point(128, 3)
        Me.btnunup.Name = "btnunup"
        Me.btnunup.Size = New System.Drawing.Size(115, 27)
        Me.btnunup.TabIndex = 4
        Me.btnunup.Text = "Move Up"
        Me.btnunup.UseVisualStyleBackColor = True
        '
        'btnundown
        '
        Me.btnundown.Location = New System.Drawing.Point(128, 33)
        Me.btnundown.Name = "btnundown"
        Me.btnundown.Size = New System.Drawing.Size(115, 27)
        Me.btnundown.TabIndex = 5
        Me.btnundown.Text = "Move Down"
        Me.btnundown.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(128, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 15)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Left ("
        '
        'btnUnLBrakI
        '
        Me.btnUnLBrakI.Location = New System.Drawing.Point(180, 63)
        Me.btnUnLBrakI.Name = "btnUnLBrakI"
        Me.btnUnLBrakI.Size = New System.Drawing.Size(30, 27)
        Me.btnUnLBrakI.TabIndex = 7
        Me.btnUnLBrakI.Text = "+"
        Me.btnUnLBrakI.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnUnLBrakI, "Add a left bracket")
        '
        'btnUnLBrakD
        '
        Me.btnUnLBrakD.Location = New System.Drawing.Point(213, 63)
        Me.btnUnLBrakD.Name = "btnUnLBrakD"
        Me.btnUnLBrakD.Size = New System.Drawing.Size(30, 27)
        Me.btnUnLBrakD.TabIndex = 8
        Me.btnUnLBrakD.Text = "-"
        Me.btnUnLBrakD.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnUnLBrakD, "Remove a left bracket")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(128, 99)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(49, 15)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Right )"
        '
        'btnUnRBrak
        '
        Me.btnUnRBrak.Location = New System.Drawing.Point(180, 93)
        Me.btnUnRBrak.Name = "btnUnRBrak"
        Me.btnUnRBrak.Size = New System.Drawing.Size(30, 27)
        Me.btnUnRBrak.TabIndex = 10
        Me.btnUnRBrak.Text = "+"
        Me.btnUnRBrak.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnUnRBrak, "Add a right bracket")
        '
        'btnUnRBrakD
        '
        Me.btnUnRBrakD.Location = New System.Drawing.Point(213, 93)
        Me.btnUnRBrakD.Name = "btnUnRBrakD"
        Me.btnUnRBrakD.Size = New System.Drawing.Size(30, 27)
        Me.btnUnRBrakD.TabIndex = 11
        Me.btnUnRBrakD.Text = "-"
        Me.btnUnRBrakD.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnUnRBrakD, "Remove a right bracket")
        '
        'xgunioncols
        '
        Me.xgunioncols.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgunioncols.Location = New System.Drawing.Point(0, 20)
        Me.xgunioncols.Name = "xgunioncols"
        Me.xgunioncols.Size = New System.Drawing.Size(992, 158)
        Me.xgunioncols.TabIndex = 1
        Me.xgunioncols.FixedHeaderRows.Add(Me.cmrunioncols)
        '
        'lblunioncols
        '
        Me.lblunioncols.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblunioncols.Location = New System.Drawing.Point(0, 0)
        Me.lblunioncols.Name = "lblunioncols"
        Me.lblunioncols.Size = New System.Drawing.Size(992, 20)
        Me.lblunioncols.TabIndex = 0
        Me.lblunioncols.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chk_type_sel)
        Me.GroupBox1.Controls.Add(Me.chk_type_selinto)
        Me.GroupBox1.Controls.Add(Me.txtselinto)
        Me.GroupBox1.Controls.Add(Me.chk_type_view)
        Me.GroupBox1.Controls.Add(Me.txtviewname)
        Me.GroupBox1.Controls.Add(Me.chkviewcol)
        Me.GroupBox1.Controls.Add(Me.chk_type_other)
        Me.GroupBox1.Controls.Add(Me.txtwrapper)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.chk_use_with)
        Me.GroupBox1.Controls.Add(Me.chkwith_collist)
        Me.GroupBox1.Controls.Add(Me.btneditwith)
        Me.GroupBox1.Controls.Add(Me.btnresetwith)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(570, 215)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.Text = "Statement Type"
        '
        'chk_type_sel
        '
        Me.chk_type_sel.AutoSize = True
        Me.chk_type_sel.Location = New System.Drawing.Point(10, 22)
        Me.chk_type_sel.Name = "chk_type_sel"
        Me.chk_type_sel.Size = New System.Drawing.Size(66, 19)
        Me.chk_type_sel.TabIndex = 0
        Me.chk_type_sel.Tag = "S"
        Me.chk_type_sel.Text = "SELECT"
        '
        'chk_type_selinto
        '
        Me.chk_type_selinto.AutoSize = True
        Me.chk_type_selinto.Location = New System.Drawing.Point(10, 50)
        Me.chk_type_selinto.Name = "chk_type_selinto"
        Me.chk_type_selinto.Size = New System.Drawing.Size(129, 19)
        Me.chk_type_selinto.TabIndex = 1
        Me.chk_type_selinto.Tag = "I"
        Me.chk_type_selinto.Text = "SELECT ... INTO"
        '
        'txtselinto
        '
        Me.txtselinto.Location = New System.Drawing.Point(200, 48)
        Me.txtselinto.Name = "txtselinto"
        Me.txtselinto.Size = New System.Drawing.Size(355, 23)
        Me.txtselinto.TabIndex = 2
        '
        'chk_type_view
        '
        Me.chk_type_view.AutoSize = True
        Me.chk_type_view.Location = New System.Drawing.Point(10, 78)
        Me.chk_type_view.Name = "chk_type_view"
        Me.chk_type_view.Size = New System.Drawing.Size(101, 19)
        Me.chk_type_view.TabIndex = 3
        Me.chk_type_view.Tag = "V"
        Me.chk_type_view.Text = "CREATE VIEW"
        '
        'txtviewname
        '
        Me.txtviewname.Location = New System.Drawing.Point(200, 76)
        Me.txtviewname.Name = "txtviewname"
        Me.txtviewname.Size = New System.Drawing.Size(355, 23)
        Me.txtviewname.TabIndex = 4
        '
        'chkviewcol
        '
        Me.chkviewcol.AutoSize = True
        Me.chkviewcol.Location = New System.Drawing.Point(200, 102)
        Me.chkviewcol.Name = "chkviewcol"
        Me.chkviewcol.Size = New System.Drawing.Size(199, 19)
        Me.chkviewcol.TabIndex = 5
        Me.chkviewcol.Text = "Generate view column list"
        '
        'chk_type_other
        '
        Me.chk_type_other.AutoSize = True
        Me.chk_type_other.Location = New System.Drawing.Point(10, 130)
        Me.chk_type_other.Name = "chk_type_other"
        Me.chk_type_other.Size = New System.Drawing.Size(129, 19)
        Me.chk_type_other.TabIndex = 6
        Me.chk_type_other.Tag = "O"
        Me.chk_type_other.Text = "Other (wrapper)"
        '
        'txtwrapper
        '
        Me.txtwrapper.Location = New System.Drawing.Point(200, 128)
        Me.txtwrapper.Name = "txtwrapper"
        Me.txtwrapper.Size = New System.Drawing.Size(355, 23)
        Me.txtwrapper.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(200, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(280, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "$sql in the wrapper stands for the query"
        '
        'chk_use_with
        '
        Me.chk_use_with.AutoSize = True
        Me.chk_use_with.Location = New System.Drawing.Point(10, 183)
        Me.chk_use_with.Name = "chk_use_with"
        Me.chk_use_with.Size = New System.Drawing.Size(52, 19)
        Me.chk_use_with.TabIndex = 9
        Me.chk_use_with.Tag = "W"
        Me.chk_use_with.Text = "WITH"
        '
        'chkwith_collist
        '
        Me.chkwith_collist.AutoSize = True
        Me.chkwith_collist.Location = New System.Drawing.Point(80, 183)
        Me.chkwith_collist.Name = "chkwith_collist"
        Me.chkwith_collist.Size = New System.Drawing.Size(101, 19)
        Me.chkwith_collist.TabIndex = 10
        Me.chkwith_collist.Text = "Column list"
        '
        'btneditwith
        '
        Me.btneditwith.Location = New System.Drawing.Point(200, 179)
        Me.btneditwith.Name = "btneditwith"
        Me.btneditwith.Size = New System.Drawing.Size(110, 27)
        Me.btneditwith.TabIndex = 11
        Me.btneditwith.Text = "Edit WITH..."
        Me.btneditwith.UseVisualStyleBackColor = True
        '
        'btnresetwith
        '
        Me.btnresetwith.Location = New System.Drawing.Point(316, 179)
        Me.btnresetwith.Name = "btnresetwith"
        Me.btnresetwith.Size = New System.Drawing.Size(110, 27)
        Me.btnresetwith.TabIndex = 12
        Me.btnresetwith.Text = "Reset WITH"
        Me.btnresetwith.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkallclause)
        Me.GroupBox2.Controls.Add(Me.chktop)
        Me.GroupBox2.Controls.Add(Me.txttop)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtinitial)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtfetch)
        Me.GroupBox2.Location = New System.Drawing.Point(585, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 215)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.Text = "Clauses"
        '
        'chkallclause
        '
        Me.chkallclause.AutoSize = True
        Me.chkallclause.Location = New System.Drawing.Point(10, 22)
        Me.chkallclause.Name = "chkallclause"
        Me.chkallclause.Size = New System.Drawing.Size(45, 19)
        Me.chkallclause.TabIndex = 0
        Me.chkallclause.Text = "ALL"
        '
        'chktop
        '
        Me.chktop.AutoSize = True
        Me.chktop.Location = New System.Drawing.Point(10, 50)
        Me.chktop.Name = "chktop"
        Me.chktop.Size = New System.Drawing.Size(45, 19)
        Me.chktop.TabIndex = 1
        Me.chktop.Text = "TOP"
        '
        'txttop
        '
        Me.txttop.Location = New System.Drawing.Point(70, 48)
        Me.txttop.Name = "txttop"
        Me.txttop.Size = New System.Drawing.Size(70, 23)
        Me.txttop.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(146, 51)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(28, 15)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "rows"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 82)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 15)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "After SELECT"
        '
        'txtinitial
        '
        Me.txtinitial.Location = New System.Drawing.Point(110, 79)
        Me.txtinitial.Name = "txtinitial"
        Me.txtinitial.Size = New System.Drawing.Size(280, 23)
        Me.txtinitial.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 112)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 15)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "At the end"
        '
        'txtfetch
        '
        Me.txtfetch.Location = New System.Drawing.Point(110, 109)
        Me.txtfetch.Name = "txtfetch"
        Me.txtfetch.Size = New System.Drawing.Size(280, 23)
        Me.txtfetch.TabIndex = 7
        '
        'gbparms
        '
        Me.gbparms.Controls.Add(Me.xgparms)
        Me.gbparms.Controls.Add(Me.btnaddparm)
        Me.gbparms.Controls.Add(Me.btnmodparm)
        Me.gbparms.Controls.Add(Me.btndelparm)
        Me.gbparms.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.gbparms.Location = New System.Drawing.Point(5, 5)
        Me.gbparms.Name = "gbparms"
        Me.gbparms.Size = New System.Drawing.Size(570, 360)
        Me.gbparms.TabIndex = 0
        Me.gbparms.Text = "Parameters"
        '
        'xgparms
        '
        Me.xgparms.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgparms.Location = New System.Drawing.Point(10, 22)
        Me.xgparms.Name = "xgparms"
        Me.xgparms.Size = New System.Drawing.Size(550, 295)
        Me.xgparms.TabIndex = 0
        Me.xgparms.FixedHeaderRows.Add(Me.cmrparms)
        '
        'btnaddparm
        '
        Me.btnaddparm.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btnaddparm.Location = New System.Drawing.Point(10, 323)
        Me.btnaddparm.Name = "btnaddparm"
        Me.btnaddparm.Size = New System.Drawing.Size(80, 27)
        Me.btnaddparm.TabIndex = 1
        Me.btnaddparm.Text = "Add"
        Me.btnaddparm.UseVisualStyleBackColor = True
        '
        'btnmodparm
        '
        Me.btnmodparm.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btnmodparm.Location = New System.Drawing.Point(94, 323)
        Me.btnmodparm.Name = "btnmodparm"
        Me.btnmodparm.Size = New System.Drawing.Size(80, 27)
        Me.btnmodparm.TabIndex = 2
        Me.btnmodparm.Text = "Modify"
        Me.btnmodparm.UseVisualStyleBackColor = True
        '
        'btndelparm
        '
        Me.btndelparm.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.btndelparm.Location = New System.Drawing.Point(178, 323)
        Me.btndelparm.Name = "btndelparm"
        Me.btndelparm.Size = New System.Drawing.Size(80, 27)
        Me.btndelparm.TabIndex = 3
        Me.btndelparm.Text = "Delete"
        Me.btndelparm.UseVisualStyleBackColor = True
        '
        'gpcomm
        '
        Me.gpcomm.Controls.Add(Me.chkcomm)
        Me.gpcomm.Controls.Add(Me.lblcomm)
        Me.gpcomm.Controls.Add(Me.txtcomm)
        Me.gpcomm.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gpcomm.Location = New System.Drawing.Point(585, 5)
        Me.gpcomm.Name = "gpcomm"
        Me.gpcomm.Size = New System.Drawing.Size(400, 360)
        Me.gpcomm.TabIndex = 1
        Me.gpcomm.Text = "Comments and Commands"
        '
        'chkcomm
        '
        Me.chkcomm.AutoSize = True
        Me.chkcomm.Location = New System.Drawing.Point(10, 22)
        Me.chkcomm.Name = "chkcomm"
        Me.chkcomm.Size = New System.Drawing.Size(178, 19)
        Me.chkcomm.TabIndex = 0
        Me.chkcomm.Text = "Show Comments/Commands"
        '
        'lblcomm
        '
        Me.lblcomm.AutoSize = True
        Me.lblcomm.Location = New System.Drawing.Point(10, 48)
        Me.lblcomm.Name = "lblcomm"
        Me.lblcomm.Size = New System.Drawing.Size(343, 15)
        Me.lblcomm.TabIndex = 1
        Me.lblcomm.Text = "Comments and commands placed before the statement"
        '
        'txtcomm
        '
        Me.txtcomm.AcceptsReturn = True
        Me.txtcomm.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtcomm.Location = New System.Drawing.Point(10, 68)
        Me.txtcomm.Multiline = True
        Me.txtcomm.Name = "txtcomm"
        Me.txtcomm.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtcomm.Size = New System.Drawing.Size(380, 282)
        Me.txtcomm.TabIndex = 2
        Me.txtcomm.WordWrap = False
        '
        'tvopt
        '
        Me.tvopt.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.tvopt.HideSelection = False
        Me.tvopt.Location = New System.Drawing.Point(5, 5)
        Me.tvopt.Name = "tvopt"
        Me.tvopt.Size = New System.Drawing.Size(180, 325)
        Me.tvopt.TabIndex = 0
        '
        'fpopt0
        '
        Me.fpopt0.Controls.Add(Me.FramePlus2)
        Me.fpopt0.Controls.Add(Me.FramePlus3)
        Me.fpopt0.Controls.Add(Me.chkcommacols)
        Me.fpopt0.Controls.Add(Me._comlinb_0)
        Me.fpopt0.Controls.Add(Me._comlinb_1)
        Me.fpopt0.Location = New System.Drawing.Point(205, 5)
        Me.fpopt0.Name = "fpopt0"
        Me.fpopt0.Size = New System.Drawing.Size(560, 230)
        Me.fpopt0.TabIndex = 1
        Me.fpopt0.Tag = "brk"
        Me.fpopt0.Text = "Line Breaks"
        Me.fpopt0.Visible = False
        '
        'FramePlus2
        '
        Me.FramePlus2.Controls.Add(Me.chkbtab)
        Me.FramePlus2.Controls.Add(Me.chkbon)
        Me.FramePlus2.Controls.Add(Me.chkbkey)
        Me.FramePlus2.Controls.Add(Me.chkbwhere)
        Me.FramePlus2.Location = New System.Drawing.Point(10, 20)
        Me.FramePlus2.Name = "FramePlus2"
        Me.FramePlus2.Size = New System.Drawing.Size(250, 125)
        Me.FramePlus2.TabIndex = 0
        Me.FramePlus2.Text = "New line before"
        '
        'chkbtab
        '
        Me.chkbtab.AutoSize = True
        Me.chkbtab.Location = New System.Drawing.Point(10, 22)
        Me.chkbtab.Name = "chkbtab"
        Me.chkbtab.Size = New System.Drawing.Size(143, 19)
        Me.chkbtab.TabIndex = 0
        Me.chkbtab.Text = "Each table (FROM)"
        '
        'chkbon
        '
        Me.chkbon.AutoSize = True
        Me.chkbon.Location = New System.Drawing.Point(10, 46)
        Me.chkbon.Name = "chkbon"
        Me.chkbon.Size = New System.Drawing.Size(115, 19)
        Me.chkbon.TabIndex = 1
        Me.chkbon.Text = "ON conditions"
        '
        'chkbkey
        '
        Me.chkbkey.AutoSize = True
        Me.chkbkey.Location = New System.Drawing.Point(10, 70)
        Me.chkbkey.Name = "chkbkey"
        Me.chkbkey.Size = New System.Drawing.Size(80, 19)
        Me.chkbkey.TabIndex = 2
        Me.chkbkey.Text = "Keywords"
        '
        'chkbwhere
        '
        Me.chkbwhere.AutoSize = True
        Me.chkbwhere.Location = New System.Drawing.Point(10, 94)
        Me.chkbwhere.Name = "chkbwhere"
        Me.chkbwhere.Size = New System.Drawing.Size(136, 19)
        Me.chkbwhere.TabIndex = 3
        Me.chkbwhere.Text = "WHERE conditions"
        '
        'FramePlus3
        '
        Me.FramePlus3.Controls.Add(Me._optbcol_0)
        Me.FramePlus3.Controls.Add(Me._optbcol_1)
        Me.FramePlus3.Controls.Add(Me._optbcol_2)
        Me.FramePlus3.Controls.Add(Me.chkformcase)
        Me.FramePlus3.Location = New System.Drawing.Point(270, 20)
        Me.FramePlus3.Name = "FramePlus3"
        Me.FramePlus3.Size = New System.Drawing.Size(280, 125)
        Me.FramePlus3.TabIndex = 1
        Me.FramePlus3.Text = "Columns"
        '
        '_optbcol_0
        '
        Me._optbcol_0.AutoSize = True
        Me._optbcol_0.Location = New System.Drawing.Point(10, 22)
        Me._optbcol_0.Name = "_optbcol_0"
        Me._optbcol_0.Size = New System.Drawing.Size(129, 19)
        Me._optbcol_0.TabIndex = 0
        Me._optbcol_0.Tag = "0"
        Me._optbcol_0.Text = "All on one line"
        '
        '_optbcol_1
        '
        Me._optbcol_1.AutoSize = True
        Me._optbcol_1.Location = New System.Drawing.Point(10, 46)
        Me._optbcol_1.Name = "_optbcol_1"
        Me._optbcol_1.Size = New System.Drawing.Size(108, 19)
        Me._optbcol_1.TabIndex = 1
        Me._optbcol_1.Tag = "1"
        Me._optbcol_1.Text = "One per line"
        '
        '_optbcol_2
        '
        Me._optbcol_2.AutoSize = True
        Me._optbcol_2.Location = New System.Drawing.Point(10, 70)
        Me._optbcol_2.Name = "_optbcol_2"
        Me._optbcol_2.Size = New System.Drawing.Size(87, 19)
        Me._optbcol_2.TabIndex = 2
        Me._optbcol_2.Tag = "2"
        Me._optbcol_2.Text = "Formatted"
        '
        'chkformcase
        '
        Me.chkformcase.AutoSize = True
        Me.chkformcase.Location = New System.Drawing.Point(30, 94)
        Me.chkformcase.Name = "chkformcase"
        Me.chkformcase.Size = New System.Drawing.Size(101, 19)
        Me.chkformcase.TabIndex = 3
        Me.chkformcase.Text = "Format case"
        '
        'chkcommacols
        '
        Me.chkcommacols.AutoSize = True
        Me.chkcommacols.Location = New System.Drawing.Point(10, 155)
        Me.chkcommacols.Name = "chkcommacols"
        Me.chkcommacols.Size = New System.Drawing.Size(192, 19)
        Me.chkcommacols.TabIndex = 2
        Me.chkcommacols.Text = "Comma before column name"
        '
        '_comlinb_0
        '
        Me._comlinb_0.Location = New System.Drawing.Point(10, 185)
        Me._comlinb_0.Name = "_comlinb_0"
        Me._comlinb_0.Size = New System.Drawing.Size(130, 27)
        Me._comlinb_0.TabIndex = 3
        Me._comlinb_0.Tag = "0"
        Me._comlinb_0.Text = "No Line Breaks"
        Me._comlinb_0.UseVisualStyleBackColor = True
        '
        '_comlinb_1
        '
        Me._comlinb_1.Location = New System.Drawing.Point(146, 185)
        Me._comlinb_1.Name = "_comlinb_1"
        Me._comlinb_1.Size = New System.Drawing.Size(130, 27)
        Me._comlinb_1.TabIndex = 4
        Me._comlinb_1.Tag = "1"
        Me._comlinb_1.Text = "All Line Breaks"
        Me._comlinb_1.UseVisualStyleBackColor = True
        '
        'fpopt1
        '
        Me.fpopt1.Controls.Add(Me.FramePlus5)
        Me.fpopt1.Controls.Add(Me.FramePlus6)
        Me.fpopt1.Controls.Add(Me.FramePlus7)
        Me.fpopt1.Location = New System.Drawing.Point(205, 5)
        Me.fpopt1.Name = "fpopt1"
        Me.fpopt1.Size = New System.Drawing.Size(560, 230)
        Me.fpopt1.TabIndex = 2
        Me.fpopt1.Tag = "case"
        Me.fpopt1.Text = "Case"
        Me.fpopt1.Visible = False
        '
        'FramePlus5
        '
        Me.FramePlus5.Controls.Add(Me._optcolcase_0)
        Me.FramePlus5.Controls.Add(Me._optcolcase_1)
        Me.FramePlus5.Controls.Add(Me._optcolcase_2)
        Me.FramePlus5.Controls.Add(Me._optcolcase_3)
        Me.FramePlus5.Location = New System.Drawing.Point(10, 20)
        Me.FramePlus5.Name = "FramePlus5"
        Me.FramePlus5.Size = New System.Drawing.Size(170, 125)
        Me.FramePlus5.TabIndex = 0
        Me.FramePlus5.Text = "Column names"
        '
        '_optcolcase_0
        '
        Me._optcolcase_0.AutoSize = True
        Me._optcolcase_0.Location = New System.Drawing.Point(10, 22)
        Me._optcolcase_0.Name = "_optcolcase_0"
        Me._optcolcase_0.Size = New System.Drawing.Size(87, 19)
        Me._optcolcase_0.TabIndex = 0
        Me._optcolcase_0.Tag = "0"
        Me._optcolcase_0.Text = "Unchanged"
        '
        '_optcolcase_1
        '
        Me._optcolcase_1.AutoSize = True
        Me._optcolcase_1.Location = New System.Drawing.Point(10, 46)
        Me._optcolcase_1.Name = "_optcolcase_1"
        Me._optcolcase_1.Size = New System.Drawing.Size(94, 19)
        Me._optcolcase_1.TabIndex = 1
        Me._optcolcase_1.Tag = "1"
        Me._optcolcase_1.Text = "lower case"
        '
        '_optcolcase_2
        '
        Me._optcolcase_2.AutoSize = True
        Me._optcolcase_2.Location = New System.Drawing.Point(10, 70)
        Me._optcolcase_2.Name = "_optcolcase_2"
        Me._optcolcase_2.Size = New System.Drawing.Size(94, 19)
        Me._optcolcase_2.TabIndex = 2
        Me._optcolcase_2.Tag = "2"
        Me._optcolcase_2.Text = "UPPER CASE"
        '
        '_optcolcase_3
        '
        Me._optcolcase_3.AutoSize = True
        Me._optcolcase_3.Location = New System.Drawing.Point(10, 94)
        Me._optcolcase_3.Name = "_optcolcase_3"
        Me._optcolcase_3.Size = New System.Drawing.Size(101, 19)
        Me._optcolcase_3.TabIndex = 3
        Me._optcolcase_3.Tag = "3"
        Me._optcolcase_3.Text = "Capitalised"
        '
        'FramePlus6
        '
        Me.FramePlus6.Controls.Add(Me._opttabcase_0)
        Me.FramePlus6.Controls.Add(Me._opttabcase_1)
        Me.FramePlus6.Controls.Add(Me._opttabcase_2)
        Me.FramePlus6.Controls.Add(Me._opttabcase_3)
        Me.FramePlus6.Location = New System.Drawing.Point(190, 20)
        Me.FramePlus6.Name = "FramePlus6"
        Me.FramePlus6.Size = New System.Drawing.Size(170, 125)
        Me.FramePlus6.TabIndex = 1
        Me.FramePlus6.Text = "Table names"
        '
        '_opttabcase_0
        '
        Me._opttabcase_0.AutoSize = True
        Me._opttabcase_0.Location = New System.Drawing.Point(10, 22)
        Me._opttabcase_0.Name = "_opttabcase_0"
        Me._opttabcase_0.Size = New System.Drawing.Size(87, 19)
        Me._opttabcase_0.TabIndex = 0
        Me._opttabcase_0.Tag = "0"
        Me._opttabcase_0.Text = "Unchanged"
        '
        '_opttabcase_1
        '
        Me._opttabcase_1.AutoSize = True
        Me._opttabcase_1.Location = New System.Drawing.Point(10, 46)
        Me._opttabcase_1.Name = "_opttabcase_1"
        Me._opttabcase_1.Size = New System.Drawing.Size(94, 19)
        Me._opttabcase_1.TabIndex = 1
        Me._opttabcase_1.Tag = "1"
        Me._opttabcase_1.Text = "lower case"
        '
        '_opttabcase_2
        '
        Me._opttabcase_2.AutoSize = True
        Me._opttabcase_2.Location = New System.Drawing.Point(10, 70)
        Me._opttabcase_2.Name = "_opttabcase_2"
        Me._opttabcase_2.Size = New System.Drawing.Size(94, 19)
        Me._opttabcase_2.TabIndex = 2
        Me._opttabcase_2.Tag = "2"
        Me._opttabcase_2.Text = "UPPER CASE"
        '
        '_opttabcase_3
        '
        Me._opttabcase_3.AutoSize = True
        Me._opttabcase_3.Location = New System.Drawing.Point(10, 94)
        Me._opttabcase_3.Name = "_opttabcase_3"
        Me._opttabcase_3.Size = New System.Drawing.Size(101, 19)
        Me._opttabcase_3.TabIndex = 3
        Me._opttabcase_3.Tag = "3"
        Me._opttabcase_3.Text = "Capitalised"
        '
        'FramePlus7
        '
        Me.FramePlus7.Controls.Add(Me._optkeycase_0)
        Me.FramePlus7.Controls.Add(Me._optkeycase_1)
        Me.FramePlus7.Controls.Add(Me._optkeycase_2)
        Me.FramePlus7.Location = New System.Drawing.Point(370, 20)
        Me.FramePlus7.Name = "FramePlus7"
        Me.FramePlus7.Size = New System.Drawing.Size(170, 125)
        Me.FramePlus7.TabIndex = 2
        Me.FramePlus7.Text = "Keywords"
        '
        '_optkeycase_0
        '
        Me._optkeycase_0.AutoSize = True
        Me._optkeycase_0.Location = New System.Drawing.Point(10, 22)
        Me._optkeycase_0.Name = "_optkeycase_0"
        Me._optkeycase_0.Size = New System.Drawing.Size(87, 19)
        Me._optkeycase_0.TabIndex = 0
        Me._optkeycase_0.Tag = "0"
        Me._optkeycase_0.Text = "Unchanged"
        '
        '_optkeycase_1
        '
        Me._optkeycase_1.AutoSize = True
        Me._optkeycase_1.Location = New System.Drawing.Point(10, 46)
        Me._optkeycase_1.Name = "_optkeycase_1"
        Me._optkeycase_1.Size = New System.Drawing.Size(94, 19)
        Me._optkeycase_1.TabIndex = 1
        Me._optkeycase_1.Tag = "1"
        Me._optkeycase_1.Text = "lower case"
        '
        '_optkeycase_2
        '
        Me._optkeycase_2.AutoSize = True
        Me._optkeycase_2.Location = New System.Drawing.Point(10, 70)
        Me._optkeycase_2.Name = "_optkeycase_2"
        Me._optkeycase_2.Size = New System.Drawing.Size(94, 19)
        Me._optkeycase_2.TabIndex = 2
        Me._optkeycase_2.Tag = "2"
        Me._optkeycase_2.Text = "UPPER CASE"
        '
        'fpopt2
        '
        Me.fpopt2.Controls.Add(Me.FramePlus4)
        Me.fpopt2.Controls.Add(Me.FramePlus1)
        Me.fpopt2.Location = New System.Drawing.Point(205, 5)
        Me.fpopt2.Name = "fpopt2"
        Me.fpopt2.Size = New System.Drawing.Size(560, 230)
        Me.fpopt2.TabIndex = 3
        Me.fpopt2.Tag = "join"
        Me.fpopt2.Text = "Join Syntax"
        Me.fpopt2.Visible = False
        '
        'FramePlus4
        '
        Me.FramePlus4.Controls.Add(Me._optinnerjoin_0)
        Me.FramePlus4.Controls.Add(Me._optinnerjoin_1)
        Me.FramePlus4.Location = New System.Drawing.Point(10, 20)
        Me.FramePlus4.Name = "FramePlus4"
        Me.FramePlus4.Size = New System.Drawing.Size(260, 80)
        Me.FramePlus4.TabIndex = 0
        Me.FramePlus4.Text = "Inner joins"
        '
        '_optinnerjoin_0
        '
        Me._optinnerjoin_0.AutoSize = True
        Me._optinnerjoin_0.Location = New System.Drawing.Point(10, 22)
        Me._optinnerjoin_0.Name = "_optinnerjoin_0"
        Me._optinnerjoin_0.Size = New System.Drawing.Size(143, 19)
        Me._optinnerjoin_0.TabIndex = 0
        Me._optinnerjoin_0.Text = "INNER JOIN ... ON"
        '
        '_optinnerjoin_1
        '
        Me._optinnerjoin_1.AutoSize = True
        Me._optinnerjoin_1.Location = New System.Drawing.Point(10, 46)
        Me._optinnerjoin_1.Name = "_optinnerjoin_1"
        Me._optinnerjoin_1.Size = New System.Drawing.Size(185, 19)
        Me._optinnerjoin_1.TabIndex = 1
        Me._optinnerjoin_1.Text = "Join condition in WHERE"
        '
        'FramePlus1
        '
        Me.FramePlus1.Controls.Add(Me._optouterjoin_0)
        Me.FramePlus1.Controls.Add(Me._optouterjoin_1)
        Me.FramePlus1.Location = New System.Drawing.Point(280, 20)
        Me.FramePlus1.Name = "FramePlus1"
        Me.FramePlus1.Size = New System.Drawing.Size(260, 80)
        Me.FramePlus1.TabIndex = 1
        Me.FramePlus1.Text = "Outer joins"
        '
        '_optouterjoin_0
        '
        Me._optouterjoin_0.AutoSize = True
        Me._optouterjoin_0.Location = New System.Drawing.Point(10, 22)
        Me._optouterjoin_0.Name = "_optouterjoin_0"
        Me._optouterjoin_0.Size = New System.Drawing.Size(178, 19)
        Me._optouterjoin_0.TabIndex = 0
        Me._optouterjoin_0.Text = "LEFT OUTER JOIN ... ON"
        '
        '_optouterjoin_1
        '
        Me._optouterjoin_1.AutoSize = True
        Me._optouterjoin_1.Location = New System.Drawing.Point(10, 46)
        Me._optouterjoin_1.Name = "_optouterjoin_1"
        Me._optouterjoin_1.Size = New System.Drawing.Size(122, 19)
        Me._optouterjoin_1.TabIndex = 1
        Me._optouterjoin_1.Text = "Tab1 = Tab2(+)"
        '
        'fpopt3
        '
        Me.fpopt3.Controls.Add(Me.FramePlus8)
        Me.fpopt3.Controls.Add(Me.FramePlus9)
        Me.fpopt3.Location = New System.Drawing.Point(205, 5)
        Me.fpopt3.Name = "fpopt3"
        Me.fpopt3.Size = New System.Drawing.Size(560, 230)
        Me.fpopt3.TabIndex = 4
        Me.fpopt3.Tag = "group"
        Me.fpopt3.Text = "Column References"
        Me.fpopt3.Visible = False
        '
        'FramePlus8
        '
        Me.FramePlus8.Controls.Add(Me._optordname_0)
        Me.FramePlus8.Controls.Add(Me._optordname_1)
        Me.FramePlus8.Controls.Add(Me._optordname_2)
        Me.FramePlus8.Location = New System.Drawing.Point(10, 20)
        Me.FramePlus8.Name = "FramePlus8"
        Me.FramePlus8.Size = New System.Drawing.Size(260, 100)
        Me.FramePlus8.TabIndex = 0
        Me.FramePlus8.Text = "ORDER BY"
        '
        '_optordname_0
        '
        Me._optordname_0.AutoSize = True
        Me._optordname_0.Location = New System.Drawing.Point(10, 22)
        Me._optordname_0.Name = "_optordname_0"
        Me._optordname_0.Size = New System.Drawing.Size(101, 19)
        Me._optordname_0.TabIndex = 0
        Me._optordname_0.Tag = "0"
        Me._optordname_0.Text = "Column name"
        '
        '_optordname_1
        '
        Me._optordname_1.AutoSize = True
        Me._optordname_1.Location = New System.Drawing.Point(10, 46)
        Me._optordname_1.Name = "_optordname_1"
        Me._optordname_1.Size = New System.Drawing.Size(115, 19)
        Me._optordname_1.TabIndex = 1
        Me._optordname_1.Tag = "1"
        Me._optordname_1.Text = "Column number"
        '
        '_optordname_2
        '
        Me._optordname_2.AutoSize = True
        Me._optordname_2.Location = New System.Drawing.Point(10, 70)
        Me._optordname_2.Name = "_optordname_2"
        Me._optordname_2.Size = New System.Drawing.Size(108, 19)
        Me._optordname_2.TabIndex = 2
        Me._optordname_2.Tag = "2"
        Me._optordname_2.Text = "Display name"
        '
        'FramePlus9
        '
        Me.FramePlus9.Controls.Add(Me._optgroupname_0)
        Me.FramePlus9.Controls.Add(Me._optgroupname_1)
        Me.FramePlus9.Controls.Add(Me._optgroupname_2)
        Me.FramePlus9.Location = New System.Drawing.Point(280, 20)
        Me.FramePlus9.Name = "FramePlus9"
        Me.FramePlus9.Size = New System.Drawing.Size(260, 100)
        Me.FramePlus9.TabIndex = 1
        Me.FramePlus9.Text = "GROUP BY"
        '
        '_optgroupname_0
        '
        Me._optgroupname_0.AutoSize = True
        Me._optgroupname_0.Location = New System.Drawing.Point(10, 22)
        Me._optgroupname_0.Name = "_optgroupname_0"
        Me._optgroupname_0.Size = New System.Drawing.Size(101, 19)
        Me._optgroupname_0.TabIndex = 0
        Me._optgroupname_0.Tag = "0"
        Me._optgroupname_0.Text = "Column name"
        '
        '_optgroupname_1
        '
        Me._optgroupname_1.AutoSize = True
        Me._optgroupname_1.Location = New System.Drawing.Point(10, 46)
        Me._optgroupname_1.Name = "_optgroupname_1"
        Me._optgroupname_1.Size = New System.Drawing.Size(115, 19)
        Me._optgroupname_1.TabIndex = 1
        Me._optgroupname_1.Tag = "1"
        Me._optgroupname_1.Text = "Column number"
        '
        '_optgroupname_2
        '
        Me._optgroupname_2.AutoSize = True
        Me._optgroupname_2.Location = New System.Drawing.Point(10, 70)
        Me._optgroupname_2.Name = "_optgroupname_2"
        Me._optgroupname_2.Size = New System.Drawing.Size(108, 19)
        Me._optgroupname_2.TabIndex = 2
        Me._optgroupname_2.Tag = "2"
        Me._optgroupname_2.Text = "Display name"
        '
        'fpopt4
        '
        Me.fpopt4.Controls.Add(Me._opttabid_0)
        Me.fpopt4.Controls.Add(Me._opttabid_1)
        Me.fpopt4.Controls.Add(Me.txttabid0)
        Me.fpopt4.Controls.Add(Me.vstabid0)
        Me.fpopt4.Controls.Add(Me.Label5)
        Me.fpopt4.Controls.Add(Me.txtoff0)
        Me.fpopt4.Controls.Add(Me.vsoff0)
        Me.fpopt4.Controls.Add(Me._opttabid_2)
        Me.fpopt4.Controls.Add(Me.txttabid1)
        Me.fpopt4.Controls.Add(Me.vstabid1)
        Me.fpopt4.Controls.Add(Me.Label6)
        Me.fpopt4.Controls.Add(Me.txtoff1)
        Me.fpopt4.Controls.Add(Me.vsoff1)
        Me.fpopt4.Controls.Add(Me._opttabid_3)
        Me.fpopt4.Controls.Add(Me._opttabid_4)
        Me.fpopt4.Controls.Add(Me.chkshowcorrelfirst)
        Me.fpopt4.Location = New System.Drawing.Point(205, 5)
        Me.fpopt4.Name = "fpopt4"
        Me.fpopt4.Size = New System.Drawing.Size(560, 230)
        Me.fpopt4.TabIndex = 5
        Me.fpopt4.Tag = "tabid"
        Me.fpopt4.Text = "Table Id"
        Me.fpopt4.Visible = False
        '
        '_opttabid_0
        '
        Me._opttabid_0.AutoSize = True
        Me._opttabid_0.Location = New System.Drawing.Point(10, 22)
        Me._opttabid_0.Name = "_opttabid_0"
        Me._opttabid_0.Size = New System.Drawing.Size(171, 19)
        Me._opttabid_0.TabIndex = 0
        Me._opttabid_0.Text = "Letters (a, b, c ...)"
        '
        '_opttabid_1
        '
        Me._opttabid_1.AutoSize = True
        Me._opttabid_1.Location = New System.Drawing.Point(10, 48)
        Me._opttabid_1.Name = "_opttabid_1"
        Me._opttabid_1.Size = New System.Drawing.Size(262, 19)
        Me._opttabid_1.TabIndex = 1
        Me._opttabid_1.Text = "First characters of the table name"
        '
        'txttabid0
        '
        Me.txttabid0.Location = New System.Drawing.Point(30, 74)
        Me.txttabid0.Name = "txttabid0"
        Me.txttabid0.Size = New System.Drawing.Size(35, 23)
        Me.txttabid0.TabIndex = 2
        '
        'vstabid0
        '
        Me.vstabid0.LargeChange = 1
        Me.vstabid0.Location = New System.Drawing.Point(67, 73)
        Me.vstabid0.Maximum = 30
        Me.vstabid0.Minimum = 0
        Me.vstabid0.Name = "vstabid0"
        Me.vstabid0.Size = New System.Drawing.Size(17, 25)
        Me.vstabid0.TabIndex = 3
        Me.vstabid0.Tag = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(90, 77)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(161, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "characters, from offset"
        '
        'txtoff0
        '
        Me.txtoff0.Location = New System.Drawing.Point(250, 74)
        Me.txtoff0.Name = "txtoff0"
        Me.txtoff0.Size = New System.Drawing.Size(35, 23)
        Me.txtoff0.TabIndex = 5
        '
        'vsoff0
        '
        Me.vsoff0.LargeChange = 1
        Me.vsoff0.Location = New System.Drawing.Point(287, 73)
        Me.vsoff0.Maximum = 30
        Me.vsoff0.Minimum = 0
        Me.vsoff0.Name = "vsoff0"
        Me.vsoff0.Size = New System.Drawing.Size(17, 25)
        Me.vsoff0.TabIndex = 6
        Me.vsoff0.Tag = "0"
        '
        '_opttabid_2
        '
        Me._opttabid_2.AutoSize = True
        Me._opttabid_2.Location = New System.Drawing.Point(10, 104)
        Me._opttabid_2.Name = "_opttabid_2"
        Me._opttabid_2.Size = New System.Drawing.Size(325, 19)
        Me._opttabid_2.TabIndex = 7
        Me._opttabid_2.Text = "First and last characters of the table name"
        '
        'txttabid1
        '
        Me.txttabid1.Location = New System.Drawing.Point(30, 130)
        Me.txttabid1.Name = "txttabid1"
        Me.txttabid1.Size = New System.Drawing.Size(35, 23)
        Me.txttabid1.TabIndex = 8
        '
        'vstabid1
        '
        Me.vstabid1.LargeChange = 1
        Me.vstabid1.Location = New System.Drawing.Point(67, 129)
        Me.vstabid1.Maximum = 30
        Me.vstabid1.Minimum = 0
        Me.vstabid1.Name = "vstabid1"
        Me.vstabid1.Size = New System.Drawing.Size(17, 25)
        Me.vstabid1.TabIndex = 9
        Me.vstabid1.Tag = "1"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(90, 133)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(196, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "last characters, from offset"
        '
        'txtoff1
        '
        Me.txtoff1.Location = New System.Drawing.Point(250, 130)
        Me.txtoff1.Name = "txtoff1"
        Me.txtoff1.Size = New System.Drawing.Size(35, 23)
        Me.txtoff1.TabIndex = 11
        '
        'vsoff1
        '
        Me.vsoff1.LargeChange = 1
        Me.vsoff1.Location = New System.Drawing.Point(287, 129)
        Me.vsoff1.Maximum = 30
        Me.vsoff1.Minimum = 0
        Me.vsoff1.Name = "vsoff1"
        Me.vsoff1.Size = New System.Drawing.Size(17, 25)
        Me.vsoff1.TabIndex = 12
        Me.vsoff1.Tag = "1"
        '
        '_opttabid_3
        '
        Me._opttabid_3.AutoSize = True
        Me._opttabid_3.Location = New System.Drawing.Point(10, 160)
        Me._opttabid_3.Name = "_opttabid_3"
        Me._opttabid_3.Size = New System.Drawing.Size(129, 19)
        Me._opttabid_3.TabIndex = 13
        Me._opttabid_3.Text = "Full table name"
        '
        '_opttabid_4
        '
        Me._opttabid_4.AutoSize = True
        Me._opttabid_4.Location = New System.Drawing.Point(10, 184)
        Me._opttabid_4.Name = "_opttabid_4"
        Me._opttabid_4.Size = New System.Drawing.Size(52, 19)
        Me._opttabid_4.TabIndex = 14
        Me._opttabid_4.Text = "None"
        '
        'chkshowcorrelfirst
        '
        Me.chkshowcorrelfirst.AutoSize = True
        Me.chkshowcorrelfirst.Location = New System.Drawing.Point(250, 184)
        Me.chkshowcorrelfirst.Name = "chkshowcorrelfirst"
        Me.chkshowcorrelfirst.Size = New System.Drawing.Size(157, 19)
        Me.chkshowcorrelfirst.TabIndex = 15
        Me.chkshowcorrelfirst.Text = "Show table id first"
        '
        'fpopt5
        '
        Me.fpopt5.Controls.Add(Me.chkselast)
        Me.fpopt5.Controls.Add(Me.chkqual)
        Me.fpopt5.Controls.Add(Me.chkqualcase)
        Me.fpopt5.Controls.Add(Me.chksavepos)
        Me.fpopt5.Controls.Add(Me.chknewcols)
        Me.fpopt5.Controls.Add(Me.chksortcol)
        Me.fpopt5.Controls.Add(Me.Label7)
        Me.fpopt5.Controls.Add(Me.txtsqlheight)
        Me.fpopt5.Controls.Add(Me.Label8)
        Me.fpopt5.Controls.Add(Me.txtsqlwidth)
        Me.fpopt5.Controls.Add(Me.Label9)
        Me.fpopt5.Location = New System.Drawing.Point(205, 5)
        Me.fpopt5.Name = "fpopt5"
        Me.fpopt5.Size = New System.Drawing.Size(560, 230)
        Me.fpopt5.TabIndex = 6
        Me.fpopt5.Tag = "other"
        Me.fpopt5.Text = "Other"
        Me.fpopt5.Visible = False
        '
        'chkselast
        '
        Me.chkselast.AutoSize = True
        Me.chkselast.Location = New System.Drawing.Point(10, 22)
        Me.chkselast.Name = "chkselast"
        Me.chkselast.Size = New System.Drawing.Size(269, 19)
        Me.chkselast.TabIndex = 0
        Me.chkselast.Text = "Use * when all columns are selected"
        '
        'chkqual
        '
        Me.chkqual.AutoSize = True
        Me.chkqual.Location = New System.Drawing.Point(10, 46)
        Me.chkqual.Name = "chkqual"
        Me.chkqual.Size = New System.Drawing.Size(157, 19)
        Me.chkqual.TabIndex = 1
        Me.chkqual.Text = "Qualify table names"
        '
        'chkqualcase
        '
        Me.chkqualcase.AutoSize = True
        Me.chkqualcase.Location = New System.Drawing.Point(10, 70)
        Me.chkqualcase.Name = "chkqualcase"
        Me.chkqualcase.Size = New System.Drawing.Size(192, 19)
        Me.chkqualcase.TabIndex = 2
        Me.chkqualcase.Text = "Apply case to qualifiers"
        '
        'chksavepos
        '
        Me.chksavepos.AutoSize = True
        Me.chksavepos.Location = New System.Drawing.Point(10, 94)
        Me.chksavepos.Name = "chksavepos"
        Me.chksavepos.Size = New System.Drawing.Size(213, 19)
        Me.chksavepos.TabIndex = 3
        Me.chksavepos.Text = "Save table window positions"
        '
        'chknewcols
        '
        Me.chknewcols.AutoSize = True
        Me.chknewcols.Location = New System.Drawing.Point(10, 118)
        Me.chknewcols.Name = "chknewcols"
        Me.chknewcols.Size = New System.Drawing.Size(248, 19)
        Me.chknewcols.TabIndex = 4
        Me.chknewcols.Text = "Select all columns of new tables"
        '
        'chksortcol
        '
        Me.chksortcol.AutoSize = True
        Me.chksortcol.Location = New System.Drawing.Point(10, 142)
        Me.chksortcol.Name = "chksortcol"
        Me.chksortcol.Size = New System.Drawing.Size(227, 19)
        Me.chksortcol.TabIndex = 5
        Me.chksortcol.Text = "Sort columns in table windows"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(300, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Table window height"
        '
        'txtsqlheight
        '
        Me.txtsqlheight.Location = New System.Drawing.Point(430, 22)
        Me.txtsqlheight.Name = "txtsqlheight"
        Me.txtsqlheight.Size = New System.Drawing.Size(60, 23)
        Me.txtsqlheight.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(300, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(126, 15)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Table window width"
        '
        'txtsqlwidth
        '
        Me.txtsqlwidth.Location = New System.Drawing.Point(430, 52)
        Me.txtsqlwidth.Name = "txtsqlwidth"
        Me.txtsqlwidth.Size = New System.Drawing.Size(60, 23)
        Me.txtsqlwidth.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(430, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 15)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "(pixels)"
        '
        'comsave
        '
        Me.comsave.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.comsave.Location = New System.Drawing.Point(5, 338)
        Me.comsave.Name = "comsave"
        Me.comsave.Size = New System.Drawing.Size(180, 27)
        Me.comsave.TabIndex = 7
        Me.comsave.Text = "Save as Default Options"
        Me.comsave.UseVisualStyleBackColor = True
        '
        'comdef
        '
        Me.comdef.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.comdef.Location = New System.Drawing.Point(190, 338)
        Me.comdef.Name = "comdef"
        Me.comdef.Size = New System.Drawing.Size(150, 27)
        Me.comdef.TabIndex = 8
        Me.comdef.Text = "Default Options"
        Me.comdef.UseVisualStyleBackColor = True
        '
        'dbagui
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "Build Query"
        Me.Controls.Add(Me.sc)
        Me.Controls.Add(Me.comabort)
        Me.Controls.Add(Me.statmsgp)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.MainMenu1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "dbagui"
        Me.fpopt5.ResumeLayout(False)
        Me.fpopt5.PerformLayout()
        Me.fpopt4.ResumeLayout(False)
        Me.fpopt4.PerformLayout()
        Me.FramePlus9.ResumeLayout(False)
        Me.FramePlus9.PerformLayout()
        Me.FramePlus8.ResumeLayout(False)
        Me.FramePlus8.PerformLayout()
        Me.fpopt3.ResumeLayout(False)
        Me.fpopt3.PerformLayout()
        Me.FramePlus1.ResumeLayout(False)
        Me.FramePlus1.PerformLayout()
        Me.FramePlus4.ResumeLayout(False)
        Me.FramePlus4.PerformLayout()
        Me.fpopt2.ResumeLayout(False)
        Me.fpopt2.PerformLayout()
        Me.FramePlus7.ResumeLayout(False)
        Me.FramePlus7.PerformLayout()
        Me.FramePlus6.ResumeLayout(False)
        Me.FramePlus6.PerformLayout()
        Me.FramePlus5.ResumeLayout(False)
        Me.FramePlus5.PerformLayout()
        Me.fpopt1.ResumeLayout(False)
        Me.fpopt1.PerformLayout()
        Me.FramePlus3.ResumeLayout(False)
        Me.FramePlus3.PerformLayout()
        Me.FramePlus2.ResumeLayout(False)
        Me.FramePlus2.PerformLayout()
        Me.fpopt0.ResumeLayout(False)
        Me.fpopt0.PerformLayout()
        Me.gpcomm.ResumeLayout(False)
        Me.gpcomm.PerformLayout()
        CType(Me.cmrparms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgparms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbparms.ResumeLayout(False)
        Me.gbparms.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cmrunioncols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgunioncols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.cmrunion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgunion_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgunion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scunion.Panel1.ResumeLayout(False)
        Me.scunion.Panel2.ResumeLayout(False)
        CType(Me.scunion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scunion.ResumeLayout(False)
        Me.frmhaving.ResumeLayout(False)
        Me.frmhaving.PerformLayout()
        Me.frmw.ResumeLayout(False)
        Me.frmw.PerformLayout()
        CType(Me.xgw_cmr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgwhere_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgwhere, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmcols.ResumeLayout(False)
        Me.frmcols.PerformLayout()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmsel.ResumeLayout(False)
        Me.frmsel.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.frmjoin.ResumeLayout(False)
        Me.frmjoin.PerformLayout()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgjoin_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgjoins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgtabs_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgtabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pictgui.ResumeLayout(False)
        Me.pictgui.PerformLayout()
        Me.pnlvw.ResumeLayout(False)
        Me.pnlvw.PerformLayout()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.diag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbvw.ResumeLayout(False)
        Me.tbvw.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me._sstab_TabPage4.ResumeLayout(False)
        Me._sstab_TabPage4.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me._sstab_TabPage3.ResumeLayout(False)
        Me._sstab_TabPage3.PerformLayout()
        Me._sstab_TabPage2.ResumeLayout(False)
        Me._sstab_TabPage2.PerformLayout()
        Me._sstab_TabPage1.ResumeLayout(False)
        Me._sstab_TabPage1.PerformLayout()
        Me._sstab_TabPage0.ResumeLayout(False)
        Me._sstab_TabPage0.PerformLayout()
        Me.tc.ResumeLayout(False)
        CType(Me.ec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sstab.ResumeLayout(False)
        Me.conec.ResumeLayout(False)
        Me.conec.PerformLayout()
        Me.ConGrid.ResumeLayout(False)
        Me.ConGrid.PerformLayout()
        Me.mentab.ResumeLayout(False)
        Me.mentab.PerformLayout()
        Me.menj.ResumeLayout(False)
        Me.menj.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.statmsgp.ResumeLayout(False)
        Me.statmsgp.PerformLayout()
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
