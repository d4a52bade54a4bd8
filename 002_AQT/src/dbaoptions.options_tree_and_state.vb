''' <summary>
''' The controls that dbaoptions' designer pieces create but do not declare, the form's state
''' flags, the options tree (build_tv) and the database configuration grid (load_config).
''' </summary>
Partial Class dbaoptions
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btncachegoto As System.Windows.Forms.Button
    Friend WithEvents btncachepurge As System.Windows.Forms.Button
    Friend WithEvents chkcentredialog As System.Windows.Forms.CheckBox
    Friend WithEvents chkformatcomma As System.Windows.Forms.CheckBox
    Friend WithEvents chkhistmerge As System.Windows.Forms.CheckBox
    Friend WithEvents chkmysqlqual As System.Windows.Forms.CheckBox
    Friend WithEvents chksavesess As System.Windows.Forms.CheckBox
    Friend WithEvents chkusevisualexplain As System.Windows.Forms.CheckBox
    Friend WithEvents cmbstartsess32 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbstartsess64 As System.Windows.Forms.ComboBox
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents Label113 As System.Windows.Forms.Label
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents Label115 As System.Windows.Forms.Label
    Friend WithEvents lblsqlid As System.Windows.Forms.Label
    Friend WithEvents pnlbot As System.Windows.Forms.Panel
    Friend WithEvents txtlinespacing As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Node name (a panel's Tag) of the page to open with; set by the callers before Show.
    ''' </summary>
    Public Shared start_tab As String = ""

    Private current_opt As Short = 30
    Private havedoneodbcmsg As Boolean
    Private HaveSetHeight As Boolean
    Private unicode_font_changed As Boolean
    Private optedit_changed As Boolean
    Private txtmaxcol_changed As Boolean
    Private txtmaxtab_changed As Boolean
    Private panel_being_displayed As System.Windows.Forms.Panel

    ''' <summary>
    ''' The option pages: every panel of the form with a Tag naming its tree node ("bot" for the
    ''' bottom panel shown with every page).
    ''' </summary>
    Private ReadOnly Property panels() As List(Of System.Windows.Forms.Panel)
        Get
            Dim l As New List(Of System.Windows.Forms.Panel)
            add_panels(Me, l)
            Return l
        End Get
    End Property

    Private Sub add_panels(ByVal parent As Control, ByVal l As List(Of System.Windows.Forms.Panel))
        For Each c As Control In parent.Controls
            If TypeOf c Is System.Windows.Forms.Panel AndAlso c.Tag IsNot Nothing AndAlso CStr(c.Tag) <> "" Then
                l.Add(CType(c, System.Windows.Forms.Panel))
            Else
                add_panels(c, l)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the options tree: one node per page, named by its panel's Tag; the document library
    ''' page only when the library interface is enabled.
    ''' </summary>
    Private Sub build_tv(ByVal enabledl As Boolean)
        Dim sel As String = ""
        If tvopt.SelectedNode IsNot Nothing Then sel = tvopt.SelectedNode.Name
        tvopt.BeginUpdate()
        tvopt.Nodes.Clear()
        tvopt.Nodes.Add("opt", "Options")
        Dim n As TreeNode
        tvopt.Nodes.Add("gen", "General")
        n = tvopt.Nodes.Add("disp", "Display")
        n.Nodes.Add("dispa", "Grid Appearance")
        n.Nodes.Add("data", "Data Format")
        n.Nodes.Add("expdisp", "Explorer Display")
        n.Nodes.Add("tabinfo", "Table Information")
        n.Nodes.Add("unicode", "Unicode")
        n = tvopt.Nodes.Add("win", "Windows")
        n.Nodes.Add("winlist", "Window List")
        n.Nodes.Add("sess", "Save Sessions")
        n = tvopt.Nodes.Add("sql", "Run SQL")
        n.Nodes.Add("stmt", "Statements")
        n.Nodes.Add("synt", "Syntax")
        n.Nodes.Add("int", "Intellisense")
        n.Nodes.Add("explain", "Explain")
        n.Nodes.Add("can", "Cancel")
        n.Nodes.Add("lob", "LOB Data")
        n.Nodes.Add("lim", "Limits")
        n = tvopt.Nodes.Add("edit", "Editing")
        n.Nodes.Add("rowupdate", "Row Update")
        n = tvopt.Nodes.Add("loc", "File Locations")
        n.Nodes.Add("assoc", "File Associations")
        If enabledl Then n.Nodes.Add("dl", "Document Library")
        tvopt.Nodes.Add("hist", "History")
        tvopt.Nodes.Add("aud", "Audit")
        tvopt.Nodes.Add("user", "User Rights")
        tvopt.Nodes.Add("config", "Database Configuration")
        n = tvopt.Nodes.Add("prof", "Option Profiles")
        n.Nodes.Add("profopt", "Profile Options")
        tvopt.Nodes.Add("diag", "Diagnostics")
        tvopt.Nodes.Add("techadv", "Advanced")
        tvopt.EndUpdate()
        If sel <> "" Then
            Dim found() As TreeNode = tvopt.Nodes.Find(sel, True)
            If found.Length > 0 Then tvopt.SelectedNode = found(0)
        End If
    End Sub

    ''' <summary>
    ''' Fills the configuration grid from the stored configuration entries (Inifiles dbs0, type0,
    ''' ini0, adm0, dbs1 ...).
    ''' </summary>
    Private Sub load_config()
        Try
            xgconfig.DataRows.Clear()
            Dim i As Integer = 0
            Do
                Dim dbs As String = Get_Setting(INIFILES, "dbs" & i, "", False, False)
                If dbs = "" Then Exit Do
                Dim r As Xceed.Grid.DataRow = xgconfig.DataRows.AddNew()
                r.Cells(0).Value = dbs
                r.Cells(1).Value = dbxref.GetText(Get_Setting(INIFILES, "type" & i, "", False, False))
                r.Cells(2).Value = Get_Setting(INIFILES, "ini" & i, "", False, False)
                r.Cells(3).Value = Get_Setting(INIFILES, "adm" & i, "", False, False)
                r.EndEdit()
                i += 1
            Loop
            changed_config = True
        Catch ex As Exception
            err_msg_simple("load_config", ex.Message, "")
        End Try
    End Sub
End Class
