' Sets up and runs a comparison of two database schemas, shows the result in the grid xgcomp, and
' lets the user open a column-level comparison for one matched pair of objects. The settings live
' in the shared complist object, which the load handler reads into the controls and which the
' option buttons, filter box, database combo and schema dialog write back into. comdoit checks the
' inputs and passes those settings to do_tablist_compare, which fills xgcomp. Selecting a row that
' names an object on both sides enables comthis, which builds the shared comp object through
' set_compare and opens dbacomp. mengen turns the same complist settings into a batch statement.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.IO.Directory
Imports Xceed.Grid
Imports Xceed
Imports Syncfusion.Windows.Forms.Tools

''' <summary>
''' Form holding both the comparison setup tab (index 0) and the results tab (index 1) of the same
''' SSTab control.
''' </summary>
Friend Class dbacomplist
    Inherits System.Windows.Forms.Form
    Private result As String
    Private eof1 As Boolean
    Private eof2 As Boolean

    Private stmt1 As Integer
    Private stmt2 As Integer
    ''' <summary>
    ''' Labels for the two compared objects, taken from complist.query1 and query2 on load and
    ''' passed to do_tablist_compare; title2 is replaced when the schema dialog returns a query
    ''' name.
    ''' </summary>
    Private title1 As String
    Private title2 As String

    ''' <summary>
    ''' Tracks shift-click range selection on xgcomp for select-all and copy; it is created in the
    ''' load handler after the grid exists.
    ''' </summary>
    Private gridsel As GridSelection
    Private loading_grid As Boolean    'flag not to do stuff if we are loading

    ''' <summary>
    ''' Builds each side's label as "schema in database" when that database has a dbms_owner, else
    ''' just the database name. For example, schema1 "HR" with db1.name "PROD" gives "HR in PROD",
    ''' and without an owner gives "PROD". The labels go into the form title and the headers of grid
    ''' columns 0 and 2.
    ''' </summary>
    Private Sub set_caption()
        Dim schema1, schema2 As String

        schema1 = ""
        schema2 = ""
        If Len(complist.db1.dbms_owner) > 0 Then schema1 = complist.schema1 & " in "
        schema1 = schema1 & complist.db1.name
        ' db2 can still be Nothing here, in which case the right-hand label stays empty and the
        ' title ends with "to ".
        If Not complist.db2 Is Nothing Then
            If Len(complist.db2.dbms_owner) > 0 Then schema2 = complist.schema2 & " in "
            schema2 = schema2 & complist.db2.name
        End If
        Me.Text = "Compare Schemas: " & schema1 & " to " & schema2
        xgcomp.Columns(0).Title = schema1
        xgcomp.Columns(2).Title = schema2
    End Sub

    ''' <summary>
    ''' Fills a new shared comp object for dbacomp from the chosen result row. Cell 0 and cell 2
    ''' hold the object names on the first and second side. This must run before dbacomp is shown,
    ''' because dbacomp reads its settings from comp.
    ''' </summary>
    Public Sub set_compare(ByRef dr As Xceed.Grid.DataRow)
        comp = New AQTComp

        comp.mode = 1 ' for schema, part 2 of comp, comparing specific tables
        comp.db1 = complist.db1
        comp.db2 = complist.db2
        comp.schema1 = complist.schema1
        comp.schema2 = complist.schema2
        comp.tabname1 = dr.Cells(0).Value
        comp.tabname2 = dr.Cells(2).Value
        ' compareby is 0 when the first compare option button is checked and 1 otherwise.
        comp.compareby = VB.IIf(_optcomp_0.Checked = True, CShort(0), CShort(1))
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.dbname2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        comp.dbname2 = complist.dbname2
        ' The results grid itself is handed over, so the detail comparison works against this
        ' form's xgcomp.
        comp.xg = xgcomp

    End Sub

    ''' <summary>
    ''' Unlike set_caption, a side whose database has no dbms_owner gets an empty header here;
    ''' set_caption later overwrites the headers of columns 0 and 2.
    ''' </summary>
    Private Sub setup_grid()
        Dim schema1, schema2 As String
        schema1 = ""
        schema2 = ""
        If Len(complist.db1.dbms_owner) > 0 Then schema1 = complist.schema1 & " in " & complist.db1.name
        If Not complist.db2 Is Nothing Then 'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.dbms_owner. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Len(complist.db2.dbms_owner) > 0 Then schema2 = complist.schema2 & " in " & complist.db2.name
        End If
        grid_setup_xg(xgcomp, True, True, "simple")
        ' Five columns are defined: object name and column count for each side, then the
        ' comparison text. Other code reads the object names by position from columns 0 and 2.
        grid_setcols_xg(xgcomp, "Objects1,Cols1,Objects2,Cols2,Compare", "200,40,200,40,200", False, "", "", "", True, schema1 & ",Cols," & schema2 & ",Cols2,Compare", False, "")
        xgcomp.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub
    ''' <summary>
    ''' Takes the second database from the combo. The target schema box and the schema picker are
    ''' enabled only when that database has a dbms_owner, so schemas apply only to such databases.
    ''' The load handler calls this directly to apply the same rules to the initial db2.
    ''' </summary>
    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.SelectedIndexChanged

        complist.db2 = GetComboItem(cmbdbs)
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.dbms_owner. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        _txts_1.Enabled = Len(complist.db2.dbms_owner) > 0
        comsel.Enabled = _txts_1.Enabled
        set_caption()
    End Sub

    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' Sets the shared abort flag; the abort button is also passed into do_tablist_compare.
        abort = True
    End Sub

    ''' <summary>
    ''' Checks the inputs in order: first a target schema name where the target database uses
    ''' schemas, then a file name when file output is chosen. It then switches to the results tab
    ''' and runs the list comparison.
    ''' </summary>
    Private Sub comdoit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdoit.Click
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.dbms_owner. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If Len(complist.db2.dbms_owner) > 0 And Len(_txts_1.Text) = 0 Then
            MsgBox("Specify a TO schema name")
            Exit Sub
        End If
        If _optout_1.Checked And Len(txtfile.Text) = 0 Then
            MsgBox("Specify a File Name")
            Exit Sub
        End If
        SSTab.SelectedIndex = 1
        comthis.Enabled = False
        set_caption()
        Cursor.Current = Cursors.WaitCursor

        ' The first "what" option leaves compcols False through optwhat_CheckedChanged, so only
        ' object lists are compared and the warning explains the missing column detail.
        If _optwhat_0.Checked = True Then
            lblwarn.Text = "(*) note: column detail has not been compared"
        Else
            lblwarn.Text = ""
        End If

        ToolStripStatusLabel1.Text = ""
        ' errmsg is shared state that is checked right after the call and shown in the status bar
        ' when it is not empty.
        Call do_tablist_compare(complist.db1, title1, complist.schema1, complist.filter_Renamed, complist.db2, title2, complist.schema2, complist.dbname2, complist.compcols, complist.compbycol, comabort, ToolStripStatusLabel1, _optout_1.Checked, txtfile.Text, _optfopt_0.Checked, _opts_0.Checked, xgcomp)
        Cursor.Current = Cursors.Default
        If errmsg <> "" Then ToolStripStatusLabel1.Text = errmsg

        ' Clearing the current row leaves comthis disabled until xgcomp_CurrentRowChanged sees a
        ' row with both object names.
        xgcomp.SelectedRows.Clear()
        xgcomp.CurrentRow = Nothing
        comthis.Enabled = False
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Comok_0.Click, _Comok_1.Click

        ' Both OK buttons close the form; the tag index does not change the outcome.
        Dim Index As Short = CShort(VB.Val(eventSender.tag))
        If Index = 0 Then
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared dbanewtab dialog in schema-only mode, allowing a different database, to
    ''' choose the target schema. The dialog is set up through shared variables before ShowDialog
    ''' and returns its choice through shared variables afterwards.
    ''' </summary>
    Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsel.Click
        If complist.db2 Is Nothing Then
            MsgBox("Select a database first")
            Exit Sub
        End If
        dbanewtab_tabonly = False
        dbanewtab_schemaonly = True
        dbanewtab_comfrom = "C"

        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        dbanewtab.db = complist.db2
        dbanewtab.showdblist = True
        dbanewtab.allow_diffdb = True
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.db_group. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        dbanewtab.dbg = complist.db2.db_group
        dbanewtab.title = "Select Schema for compare"

        dbanewtab_type = ""
        dbanewtab.ShowDialog()

        ' A non-empty dbanewtab_tabname means a schema was chosen. In that case the database,
        ' schema and database name are copied into complist and the target controls are refreshed.
        If Len(dbanewtab_tabname) > 0 Then
            'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            complist.db2 = dbanewtab_db
            'UPGRADE_WARNING: Couldn't resolve default property of object complist.schema2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            complist.schema2 = dbanewtab_tabname
            'UPGRADE_WARNING: Couldn't resolve default property of object complist.dbname2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            complist.dbname2 = dbanewtab_dbname
            schema_comp = dbanewtab_tabname
            'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            cmbdbs.Text = complist.db2.name
            _txts_1.Text = get_schemaname(complist.db2, complist.schema2, complist.dbname2)
            'UPGRADE_WARNING: Couldn't resolve default property of object dbanewtab_query. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Dim newtitle As String
            newtitle = dbanewtab_query
            ' title2 is replaced only when the dialog returned a query name; otherwise the earlier
            ' label is kept.
            If newtitle <> "" Then title2 = newtitle
            frmto.Text = "To " & title2
            set_caption()
        End If
        Exit Sub
    End Sub

    Private Sub comselfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comselfile.Click
        'UPGRADE_WARNING: Err object was not fully converted to Err object. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="G004B8348"'
        On Error GoTo ctrap
        dlgSave.Filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt"
        dlgSave.FileName = txtfile.Text
        ' FilterIndex is 1-based, so 2 preselects the "Text Files" entry.
        dlgSave.FilterIndex = 2
        dlgSave.ShowDialog()
        txtfile.Text = dlgSave.FileName
        Exit Sub
ctrap:
    End Sub

    '    'the 2nd part of schema compare
    '     ' do a detailed comparison of columns for 2 selected objects
    Private Sub comthis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comthis.Click
        ' Opens the column-level comparison for the current row. It stops without a message when
        ' there are no rows, no current row, the current row is not a data row, or either object
        ' name is blank, meaning the object exists on only one side. Any exception is shown in a
        ' message box.
        Try

            If xgcomp.DataRows.Count < 1 Then Exit Sub
            If xgcomp.CurrentRow Is Nothing Then Exit Sub
            If Not TypeOf xgcomp.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub

            Dim dr As Xceed.Grid.DataRow = xgcomp.CurrentRow

            If dr.Cells(0).Value = "" Or dr.Cells(2).Value = "" Then Exit Sub

            set_compare(dr)

            dbacomp.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Exit Sub
    End Sub

    Private Sub comview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comview.Click
        ' Opens the output file named in txtfile.
        show_file(txtfile.Text, Me, True)
    End Sub

    ''' <summary>
    ''' Resets the form's private state to empty strings, False and zero.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        result = ""
        eof1 = False
        eof2 = False

        stmt1 = 0
        stmt2 = 0

        title1 = ""
        title2 = ""

    End Sub

    ''' <summary>
    ''' Restores the saved window position under the same ids that dbacomplist_FormClosed saves to.
    ''' It builds the grid, then loads the controls from complist.
    ''' </summary>
    Private Sub dbacomplist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        window_setpos_simple(Me, 3, 13, "CompareSchemas", False, False, 0, 0, 0, 0, False, False)
        initialise_form(Me, False)
        setup_grid()

        _txts_0.Text = complist.schema1
        _txts_1.Text = get_schemaname(complist.db2, complist.schema2, complist.dbname2)
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db1.name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        _txtd_0.Text = complist.db1.name

        ' The combo is filled before the change handler is called, so GetComboItem returns the
        ' current db2.
        Call load_cmbdbs(cmbdbs, complist.db2)
        title1 = complist.query1
        title2 = complist.query2
        cmbdbs_SelectedIndexChanged(cmbdbs, New System.EventArgs())
        frmfrom.Text = "Comparing " & title1
        txtfilter.Text = complist.filter_Renamed
        frmto.Text = "To " & title2
        ' No row is selected yet, so the detail comparison starts disabled.
        comthis.Enabled = False

        'UPGRADE_WARNING: Couldn't resolve default property of object Me. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        set_backcolor(Me, Nothing)
        SSTab.BackColor = Me.BackColor
        SSTab.SelectedTab = SSTab.TabPages.Item(0)

        ' gridsel is bound to xgcomp only after setup_grid has created the grid columns.
        gridsel = New GridSelection(False)
        gridsel.SetGrid(xgcomp)

    End Sub

    Private Sub dbacomplist_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    Private Sub dbacomplist_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the window position under the ids that the load handler reads.
        window_savepos_simple(Me, 3, 13, False, 0, 0)
    End Sub

    Public Sub menec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menec.Click
        ' Copies grid contents, using gridsel to decide which rows count as selected.
        do_copy_new_xg(xgcomp, ToolStripStatusLabel1, Me, False, gridsel, False, False, False, False, "", Nothing)
    End Sub

    Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a batch command that repeats this comparison and shows it in a window without running
    ''' it. Schema parts are added only for databases with a dbms_owner. For example, compcols True
    ''' and compbycol False append ",method=full,colmethod=name"; with compcols False only
    ''' ",method=fast" is appended. Output always goes to compschema.txt in opt.defdir in replace
    ''' mode.
    ''' </summary>
    Public Sub mengen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengen.Click
        Dim cmd As String
        cmd = "--aqt compschema,dbs1=" & complist.db1.basename _
                & ",object1=" & complist.query1

        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db1.dbms_owner. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If complist.db1.dbms_owner <> "" Then cmd = cmd & ",schema1=" & complist.schema1
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.basename. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmd = cmd & ",dbs2=" & complist.db2.basename _
                & ",object2=" & complist.query2
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.db2.dbms_owner. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If complist.db2.dbms_owner <> "" Then cmd = cmd & ",schema2=" & complist.schema2
        If complist.filter_Renamed <> "" Then cmd = cmd & ",filter=" & complist.filter_Renamed
        cmd = cmd & ",method=" & VB.IIf(complist.compcols = True, "full", "fast")
        If complist.compcols = True Then cmd = cmd & ",colmethod=" & VB.IIf(complist.compbycol = True, "colno", "name")
        'UPGRADE_WARNING: Couldn't resolve default property of object complist.dbname2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If complist.dbname2 <> "" Then cmd = cmd & ",dbname2=" & complist.dbname2
        'UPGRADE_WARNING: Couldn't resolve default property of object opt.defdir.value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmd = cmd & ",file=" & opt.defdir.value & "\" & "compschema.txt,filemode=replace"

        'putting it in a window like this keeps the form active and avoids that
        'odd flashing shown when a messagebox shows before full grid load
        msg_box(cmd, Me, "Batch Control Statement", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Exit Sub
    End Sub

    Public Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
        show_help(266, Me)
        Exit Sub
    End Sub

    Public Sub menpd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpd.Click
        Dim ok As Boolean

        ' Printing errors are ignored, so a failed print produces no message.
        On Error Resume Next
        Grid_Print(xgcomp)
        Exit Sub
    End Sub

    Public Sub mensa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensa.Click
        'UPGRADE_WARNING: Couldn't resolve default property of object gridsel.SelectAll. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        gridsel.SelectAll()
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for both the button turning off and the one turning on, so only the
    ''' checked sender acts. Tag 0 sets compbycol True, written as "colno" in the batch statement;
    ''' tag 1 compares columns by name.
    ''' </summary>
    Private Sub optcomp_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcomp_0.CheckedChanged, _optcomp_1.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Short = CShort(VB.Val(eventSender.tag))
            complist.compbycol = (Index = 0)
        End If
    End Sub

    Private Sub optout_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optout_0.CheckedChanged, _optout_1.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Short = CShort(VB.Val(eventSender.tag))
            ' The file name panel is enabled only for the second output option (tag 1), which is
            ' the file output that comdoit checks.
            pnlfile.Enabled = (Index = 1)
        End If
    End Sub
    ''' <summary>
    ''' Tag 1 enables the column options frame and sets compcols, so columns are compared in full;
    ''' tag 0 gives the fast list-only compare.
    ''' </summary>
    Private Sub optwhat_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optwhat_0.CheckedChanged, _optwhat_1.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Short = CShort(VB.Val(eventSender.tag))
            frmwhat.Enabled = (Index = 1)
            complist.compcols = (Index = 1)
        End If
    End Sub

    Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
        'UPGRADE_WARNING: Couldn't resolve default property of object fromindex. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Static fromindex As Short = SSTab.SelectedIndex

        ' Grid-related menus are enabled only while the results tab (index 1) is showing.
        mene.Enabled = (SSTab.SelectedIndex = 1)
        menpt.Enabled = (SSTab.SelectedIndex = 1)

        fromindex = SSTab.SelectedIndex
    End Sub
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        ' Status text longer than 30 characters is opened in a message window when clicked, so
        ' text cut off in the status bar can be read in full.
        If Len(ToolStripStatusLabel1.Text) > 30 Then msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
        ' Writes the filter straight into complist, so comdoit and mengen both use the current
        ' text.
        complist.filter_Renamed = txtfilter.Text
    End Sub

    Private Sub xgcomp_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgcomp.CurrentCellChanged

        ' Selection tracking is skipped while the loading_grid flag is set.
        If loading_grid Then Exit Sub

        'this is to make shift-click sel extends
        If My.Computer.Keyboard.ShiftKeyDown Then
            ' Holding shift extends the selection from the last anchor; otherwise a new selection
            ' starts at this cell.
            gridsel.EndSelection()
        Else
            gridsel.StartSel()
        End If
    End Sub
    Private Sub xgcomp_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgcomp.CurrentRowChanged

        ' Enables the detail comparison only when the current data row names an object in both
        ' column 0 and column 2, the same condition comthis_Click checks.
        If xgcomp.CurrentRow Is Nothing Then Exit Sub
        If xgcomp.DataRows.Count < 1 Then Exit Sub

        If xgcomp.DataRows(xgcomp.DataRows.IndexOf(xgcomp.CurrentRow)).Cells(0).Value = "" Or xgcomp.DataRows(xgcomp.DataRows.IndexOf(xgcomp.CurrentRow)).Cells(2).Value = "" Then
            comthis.Enabled = False
        Else
            comthis.Enabled = True
        End If

    End Sub
    Private Sub xgcomp_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles xgcomp.MouseDoubleClick
        ' A double-click acts like the detail-compare button; its sender and event arguments are
        ' not used, so passing Nothing is enough.
        comthis_Click(Nothing, Nothing)
    End Sub


End Class
