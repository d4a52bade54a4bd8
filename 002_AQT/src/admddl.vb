' Lets the user pick database objects of one type from a grid and related object types from a
' tree, then generates DDL for each picked object and sends it to a window, one file or one file
' per object. The caller sets the public fields and then calls setvars. setvars loads two object
' definitions, builds the tree, shows the form and fills the grid. comgen_Click copies the tree's
' check marks into admrelobj flags and builds up to four parameter values for each ticked visible
' row. It then calls adm_gen_ddl_obj for each row and writes the child DDL once all rows are done.
' Options live in the external ddlopt object: set_options and LoadOptions copy them between it and
' the controls, and tree check state is saved by node text.
Option Strict Off
Option Explicit On
Friend Class admddl
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The caller must set db, actno, creator, objtype and the pass_* fields before calling
	''' setvars; the generation and filtering code reads all of them.
	''' </summary>
	Public db As AQTDatabase
	Public dbg As AQTDBGroup
	Public actno As Short
	Public creator As String
	Public creator_id As String
	Public objtype As String
	''' <summary>
	''' While True, txtfilter_TextChanged returns early. setvars uses this so that writing the
	''' filter text does not filter the grid a second time.
	''' </summary>
	Dim do_not_do_filter As Boolean
	''' <summary>
	''' When True, grid rows use another layout: column 1 holds a schema-qualified name that gets
	''' split, column 3 holds the schema id and column 5 feeds the &lt;last&gt; parameter.
	''' </summary>
	Dim displaying_favorites As Boolean
	Dim numitemsselected As Integer
    ''' <summary>
    ''' Main object definition. Its RelObjects build the tree, its parameter template drives
    ''' comgen_Click, and its title keys the saved tree state.
    ''' </summary>
    Dim adm As admobj
    ''' <summary>
    ''' Second definition of the same action, loaded with one flag set differently. If it has
    ''' queries, its first query fills the grid from the database.
    ''' </summary>
    Dim admddl_Renamed As admobj
    ''' <summary>
    ''' Caller's grid. When there is no query, sgload copies the rows whose Tag equals objtype.
    ''' </summary>
    Public pass_xg As Xceed.Grid.GridControl
    Public pass_filter As String
    ''' <summary>
    ''' Object names to pre-tick. They are matched against grid column 1, ignoring case.
    ''' </summary>
    Public pass_selected_item As Collection
    Public pass_displaying_favorites As Boolean
    ''' <summary>
    ''' When True, grid column 1 holds the schema and column 2 the object name. This moves numeric
    ''' template columns one place right and changes the filter column.
    ''' </summary>
    Public grid_has_schema As Boolean
    ''' <summary>
    ''' Builds the whole form for one use. It loads both definitions and fills the tree, restoring
    ''' check state if the options were last saved for this object. It then shows the form, fills
    ''' the grid, sets the captions and fills the target database list. A failed lookup stops before
    ''' Me.Show, with Generate disabled.
    ''' </summary>
    Public Sub setvars()


        ' ddlopt is not a field of this form. It is created only when nothing has created it yet,
        ' so options from an earlier use carry over. admddl_Load reads it, so it must exist before
        ' Me.Show.
        If ddlopt Is Nothing Then ddlopt = New ddl_options
        chkdrop.Checked = ddlopt.gendropddl
        adm = New admobj

        If Not adm.get_parms(db.db_group, db, actno, True, False, True, True, 0, True, "") Then
            MsgBox("AQT admin component cannot find the definition of object ")
            comgen.Enabled = False
            Return
        End If

        Dim objnameu As String = docase(adm.objname, 3)

        admddl_Renamed = New admobj
        If Not admddl_Renamed.get_parms(db.db_group, db, actno, True, False, True, False, 0, True, "") Then
            MsgBox("Cannot find information for DDL Definition. System cannot function")
            comgen.Enabled = False
            Return
        End If

        objnameu = docase(adm.objname, 3)

        ' Tag convention that comgen_Click relies on: "m" marks the main object at the root, an
        ' admrelobj marks a related object type, and "a" marks an authorities node.
        tv.Nodes.Clear()
        Dim tn As New TreeNode
        tn.Text = objnameu
        tn.Tag = "m" ' main obj
        tn.Checked = True
        tv.Nodes.Add(tn)
        Dim i As Short = 0
        Dim ob As admrelobj
        Dim child_name As String
        For Each ob In adm.RelObjects
            i = i + 1

            If ob.obj_name <> "" Then
                ' Under the default configuration, foreign key and index branches are left out
                ' when the connection reports no support for the matching catalog call.
                If db.db_group.actions.default_cfg Then
                    If ob.obj_name = "fk" And Not db.supports_SQLForeignKeys Then
                        Continue For
                    End If
                    If ob.obj_name = "index" And Not db.supports_SQLStatistics Then
                        Continue For
                    End If
                End If

                ' A relation with no resolved definition has no name to show, so it gets no node.
                If ob.relobj Is Nothing Then
                    Continue For
                End If

                child_name = ob.relobj.objname

                Dim ctn As New TreeNode
                ctn.Text = child_name
                ctn.Tag = ob
                ctn.Checked = ob.gen_ddl_for_this
                tn.Nodes.Add(ctn)
                ' Adds deeper levels that follow the same parent or child direction, plus an
                ' authorities node if one applies.
                get_relitems(ctn, ob)
            End If
        Next ob

        ' The top-level Authorities node is added only when the main definition has authority SQL.
        If Len(adm.Auth) > 0 Then
            tn = New TreeNode
            tn.Text = "Authorities"
            tn.Tag = "a"
            tn.Checked = adm.Auth_Gen_DDL
            tv.Nodes.Add(tn)
        End If

        tv.ExpandAll()
        _optsend_1.Enabled = IsLicensedExtended()
        _optsend_2.Enabled = IsLicensedExtended()
        lblevalmsg.Visible = (Not IsLicensedExtended())

        ' Restores saved state only when the options were saved for this object title. Every node
        ' not in the saved list ends up unchecked. Nodes marked to generate at the end get a
        ' yellow background and the rest white.
        If adm.title = ddlopt.objname Then
            For Each trn As TreeNode In get_all_nodes(tv)
                Dim nodevalue As Boolean = False
                For Each s As String In ddlopt.ddl_checked_items
                    If trn.Text = s Then nodevalue = True
                Next s
                trn.Checked = nodevalue
                nodevalue = False
                For Each s As String In ddlopt.ddl_genatend_items
                    If trn.Text = s Then nodevalue = True
                Next s

                If TypeOf trn.Tag Is admrelobj Then
                    DirectCast(trn.Tag, admrelobj).gen_at_end = nodevalue
                End If
                trn.BackColor = CType(IIf(nodevalue, Color.Yellow, Color.White), Color)
            Next trn
        End If

        displaying_favorites = pass_displaying_favorites
        Me.Show()
        populate_grid(pass_filter)

        ' The filter was already applied while the grid filled. Assigning the text here must not
        ' trigger a second filter pass.
        do_not_do_filter = True
        txtfilter.Text = pass_filter

        ' Makes the plural caption. For example "index" becomes "indexes" and "table" becomes
        ' "tables". Only a lowercase final s or x adds the "e".
        If strRight(objnameu, 1) = "s" Or strRight(objnameu, 1) = "x" Then
            objnameu = objnameu & "e"
        End If
        objnameu = objnameu & "s"

        If creator = "" Then
            lblcaption.Text = objnameu
        Else
            lblcaption.Text = objnameu & " within schema " & creator
        End If

        Me.Text = db.name & " - Generate DDL for " & objnameu

        load_cmbdbs(cmbdbs, db)
        do_not_do_filter = False
    End Sub
    ''' <summary>
    ''' Recursively adds the related objects of admrel's definition. It follows only relations whose
    ''' is_parent matches admrel's, so a parent chain keeps going up and a child chain keeps going
    ''' down. These child nodes are not pre-checked. An authorities node named after the parent node
    ''' is added when that definition has authority SQL.
    ''' </summary>
    Private Sub get_relitems(ByVal nd As TreeNode, ByVal admrel As admrelobj)
        Dim adm As admobj
        adm = admrel.relobj
        Dim ob As admrelobj
        Dim ctn As TreeNode
        For Each ob In adm.RelObjects
            If ob.is_parent = admrel.is_parent AndAlso Not ob.relobj Is Nothing Then
                ctn = New TreeNode
                ctn.Text = ob.relobj.objname
                ctn.Tag = ob
                nd.Nodes.Add(ctn)
                get_relitems(ctn, ob)
            End If
        Next ob

        If Len(admrel.relobj.Auth) > 0 Then
            ctn = New TreeNode
            ctn.Text = nd.Text & " authorities"
            ctn.Tag = "a"
            ctn.Checked = admrel.relobj.Auth_Gen_DDL
            nd.Nodes.Add(ctn)
        End If
    End Sub
    ''' <summary>
    ''' Chooses where the grid rows come from. If the DDL definition has a query, it builds that SQL
    ''' and fills the grid from the database, passing the pre-selected names and the filter.
    ''' Otherwise it copies rows from the caller's grid with sgload.
    ''' </summary>
    Private Sub populate_grid(ByRef filter As String)
        Dim mainsql As String

        If admddl_Renamed.queries.Count > 0 Then
            Dim selitem As Collection = pass_selected_item
            mainsql = adm_get_sql2(db, CType(admddl_Renamed.queries(1), admquery).Query)
            ts1.Text = "Populating data for the grid"
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            adm_setup_grid_mult_xg(db, xg, admddl_Renamed, 1, ts1, comabort, True, False, Nothing, False, False)
            xg.SingleClickEdit = True
            adm_populate_grid_mult_xg(db, xg, admddl_Renamed, selitem, ts1, comabort, False, filter, mainsql, False, True, "", False, Nothing, True, Nothing, False)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else
            sgload()
        End If
    End Sub

    ''' <summary>
    ''' Copies the matching rows of pass_xg into xg and adds a leading editable Boolean "Select"
    ''' column. Source column c therefore lands at column c+1, which comgen_Click's column numbering
    ''' relies on. Errors jump to err_, which reports them and still makes the grid visible again
    ''' through ProgramExit.
    ''' </summary>
    Private Sub sgload()
        Dim col As Short

        Dim totext As AQTTimer = New AQTTimer(1)
        On Error GoTo err_
        Dim filter As String
        Dim myselected As Boolean
        Dim enter_filter, vis As Boolean
        enter_filter = True
        Dim current As Integer = -1
        xg.Visible = False
        grid_setup_xg(xg, True, True, "simple")
        xg.Columns.Clear()
        filter = pass_filter
        ' When this option is on, rows hidden in the source grid are skipped and not filtered
        ' again. The filter box is then disabled, because filtering the reduced copy would not
        ' match the source.
        myselected = opt.DoNotUseFilter.value
        statmsg.Text = "Loading grid - please wait"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        DoEvents()

        Dim col1 As New Xceed.Grid.Column("Select", GetType(Boolean))
        col1.ReadOnly = False
        col1.Width = 50
        xg.Columns.Add(col1)
        ' Copies the title, type, read-only flag, visibility and width of each source column; each
        ' width gets 5 extra.
        For Each coll As Xceed.Grid.Column In pass_xg.Columns
            col1 = New Xceed.Grid.Column(coll.Title, coll.DataType)
            col1.ReadOnly = coll.ReadOnly
            col1.Visible = coll.Visible
            col1.Width = coll.Width + 5
            xg.Columns.Add(col1)
        Next

        xg.ReadOnly = False
        xg.SingleClickEdit = True
        For Each row As Xceed.Grid.DataRow In pass_xg.DataRows
            ' Only rows whose Tag equals objtype belong to this object type. With Option Strict
            ' Off this is a late-bound comparison.
            If row.Tag <> objtype Then Continue For
            vis = row.Visible
            If myselected And Not vis Then
                enter_filter = False
                Continue For
            End If

            Dim rw As Xceed.Grid.DataRow = xg.DataRows.AddNew

            Dim highestcol As Short = pass_xg.Columns.Count
            ' Shifts every value one column right. For example, source cell 0 goes to cell 1, and
            ' string values are trimmed.
            For col = 1 To highestcol
                If TypeOf row.Cells(col - 1).Value Is String Then
                    rw.Cells(col).Value = Trim(CStr(row.Cells(col - 1).Value))
                Else
                    rw.Cells(col).Value = row.Cells(col - 1).Value
                End If
            Next col

            ' Remembers which copied row matches the source's current row so it can become current
            ' after loading.
            If row.IsCurrent Then current = rw.Index
            rw.Cells(0).Value = False
            ' Ticks the Select cell when column 1 equals any pre-selected name, ignoring case.
            For Each s As String In pass_selected_item
                If StrComp(rw.Cells(1).Value, s, CompareMethod.Text) = 0 Then rw.Cells(0).Value = True
            Next s
            rw.EndEdit()
            rw = Nothing
        Next row

        ' filter them if appropriate
        Dim date1 As AQTTimer = New AQTTimer(1)

        ' Filters only when the source rows were not already limited by their own visibility.
        If Len(filter) > 0 And Not myselected Then
            do_filter_xg(filter, xg, ts1, 1, 0, "object", -1, -1, "")
        End If
        txtfilter.Enabled = enter_filter

        If current <> -1 Then
            xg.CurrentRow = CType(xg.DataRows(current), Xceed.Grid.Row)
            If CType(xg.CurrentRow, Xceed.Grid.Row).Visible Then
                xg.CurrentRow.BringIntoView()
            End If
        End If

' Normal completion and the error path both reach this point, so the status text and grid
' visibility are always restored.
ProgramExit:
        If dbug Then
            mod_trace("admddl>sgload", "Total " & totext.GetElapsed, "Filter " & date1.GetElapsed, pass_xg.DataRows.Count, "", "", "", "", "")
        End If

        statmsg.Text = ""
        xg.Visible = True
        DoEvents()
        Exit Sub

err_:
        err_msg_simple("sgload", Err.Description, "")
        GoTo ProgramExit

    End Sub

    ''' <summary>
    ''' The type-mapping box is enabled only when the target database differs from the source one,
    ''' since mapping applies only across databases.
    ''' </summary>
    Private Sub cmbdbs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.TextChanged
        Dim tdb As AQTDatabase = Databases.GetComboItem(cmbdbs)
        txtmapping.Enabled = Not Equals(tdb, db)
    End Sub

    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.SelectedIndexChanged
        cmbdbs_TextChanged(cmbdbs, New System.EventArgs())
    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Any error while choosing the file is ignored and leaves txtfile unchanged.
	''' </summary>
	Private Sub comfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comfile.Click
        Dim s As String
        On Error GoTo err_

        s = get_save_file_name(txtfile.Text, "DDL Files (*.ddl)|*.ddl|SQL Files (*.sql)|*.sql|All Files (*.*)|*.*", 1, "Save DDL File", "", True)
        If s <> "" Then txtfile.Text = s

        Exit Sub
err_:
    End Sub

    ''' <summary>
    ''' Generates the DDL. It saves the options, prepares the output file and resolves the target
    ''' database. It then reads the tree into admrelobj flags and produces DDL for each ticked
    ''' visible row. Parent relations are written before each object, and child relations once after
    ''' all rows. Error and user-abort paths both end at normalexit, which resets the buttons.
    ''' </summary>
    Private Sub comgen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comgen.Click
        Dim dbu As AQTDatabase

        Dim numrows, numspaces As Integer
        Dim i, colorder As Short
        Dim ddl, obj_name, objdescrip, s, colname, relname As String
        Dim done_pop As Boolean
        Dim fields(4) As String
        Dim parm_values(4) As String

        On Error GoTo err_
        numrows = 0
        i = 0
        obj_name = ""
        ddl = ""
        numspaces = 0
        objdescrip = ""
        s = ""
        colorder = 0
        colname = ""
        done_pop = False
        relname = ""

        init_array(fields)
        init_array(parm_values)
        Dim dtm_checked As Boolean = False
        Dim strnumrows As String = ""
        abortddl = False

        objdescrip = LCase(adm.objname)
        If objdescrip = "" Then objdescrip = "object"

        ' Copies the controls into ddlopt first, so the output file name and type match what is on
        ' screen.
        set_options()
        ddlopt.genned_ddl = ""
        ddlopt.donefilewrite = False
        ddlopt.GetActualFileName()

        ' Single-file output without append: the user confirms any replacement, and the file is
        ' deleted so the run starts empty. Declining exits before any button or flag changes.
        If ddlopt.output_type = 1 And Not ddlopt.appendmode Then
            ' then delete the file
            If fileexists(ddlopt.actual_filename, True) Then
                If MsgBox("Replace file " & ddlopt.actual_filename & "?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If

            DeleteFile(ddlopt.actual_filename)
        End If

        ' A named target database must already be open in this session; otherwise generation
        ' stops.
        If ddlopt.generate_ddl_for <> "" Then
            dbu = Databases.GetDBWithName(ddlopt.generate_ddl_for)
            If dbu Is Nothing Then
                MsgBox("You are not signed onto database " & ddlopt.generate_ddl_for)
                Exit Sub
            End If

        Else
            dbu = db
        End If

        ' this aims to get the main obj id and creator
        ' from the arguments to the SP or from us knowing
        ' what the selected row is ( 2 ways of doing it so far)

        s = adm.ParmsProperty
        If grid_has_schema Then
            If adm.ParmsR <> "" Then s = adm.ParmsR
        End If
        If s = "" Then s = "<schema>,1"

        ' get rid of square brackets if relevant

        s = removebrak(s)
        ' these are the various types of parameter (could be dotted)
        splitup_line_simple(s, ",", 4, fields, True, True, False, False, "", False, False, False)

        ' Cleared here so that only the Authorities node checked in the tree loop below turns it
        ' back on.
        adm.Auth_Gen_DDL = False
        numitemsselected = 0
        ' Turns each tree node into generation flags. Relation nodes reset their generated SQL,
        ' object list and count, and take the checked state. A checked relation also marks all its
        ' relation ancestors as must_gen. The "m" node controls DDL for the main object. An "a"
        ' node sets authorities on the main definition or on its parent relation's definition.
        For Each trn As TreeNode In get_all_nodes(tv)
            Dim val As Boolean = trn.Checked

            If TypeOf trn.Tag Is admrelobj Then
                ' This local adm holds the node's admrelobj only within this branch. In the Else
                ' branch below, adm again means the form's main definition.
                Dim adm As admrelobj
                adm = trn.Tag
                adm.genned_sql = ""
                adm.genned_object_list.Clear()
                adm.gen_ddl_for_this = val
                adm.must_gen = False
                adm.num_genned = 0
                If val Then set_must_gen(trn)
            Else
                Select Case CStr(trn.Tag)
                    Case "m"
                        dtm_checked = val
                    Case "a"
                        If trn.Parent Is Nothing Then
                            adm.Auth_Gen_DDL = val
                        Else
                            Dim parent As TreeNode = trn.Parent
                            If TypeOf parent.Tag Is admrelobj Then
                                CType(parent.Tag, admrelobj).relobj.Auth_Gen_DDL = val
                            Else
                                adm.Auth_Gen_DDL = val
                            End If
                        End If
                End Select
            End If

            ' Every checked node counts, including the main and authorities nodes. At least one
            ' must be checked to continue.
            If val Then numitemsselected = numitemsselected + 1
        Next trn

        If numitemsselected = 0 Then
            MsgBox("You must select at least one entry from ""Include DDL For""")
            Exit Sub
        End If
        ' Buttons switched for the run and restored at normalexit.
        comabort.Enabled = True
        comexit.Enabled = False
        comgen.Enabled = False
        comstop.Enabled = True

        ' Total count used only for the "(n/total)" progress text.
        Dim selcount As Integer = 0
        For Each row As Xceed.Grid.DataRow In xg.DataRows
            ' A row counts only when it is both ticked and visible, so rows hidden by the filter
            ' are skipped even if ticked.
            If CBool(row.Cells(0).Value And row.Visible) Then selcount = selcount + 1
        Next

        For Each row As Xceed.Grid.DataRow In xg.DataRows
            ' comstop_Click sets abortddl. It is checked once per row, so the object in progress
            ' still finishes.
            If abortddl Then Exit For
            If CBool(row.Cells(0).Value And row.Visible) Then
                obj_name = CStr(row.Cells(1).Value)

                relname = get_tabname(db, creator, obj_name, False, "", False, False, "")

                ' In favourites mode column 1 holds a qualified name, which is split into creator
                ' and obj_name. This overwrites the form's creator field for later rows and for
                ' set_options.
                If displaying_favorites Then
                    relname = obj_name
                    split_tabname(db, obj_name, creator, obj_name, False, "", "")
                    creator_id = CStr(row.Cells(3).Value)
                End If

                ' With a schema column, each row supplies its own schema and object name.
                If grid_has_schema Then
                    creator = CStr(row.Cells(1).Value)
                    obj_name = CStr(row.Cells(2).Value)
                    relname = get_tabname(db, creator, obj_name, False, "", False, False, "")
                End If

                ' Counts processed objects, for the progress text and the completion message.
                numspaces = numspaces + 1

                strnumrows = "Generating DDL for " & relname & " (" & numspaces & "/" & selcount & ")"
                ts1.Text = strnumrows

                If dbug Then mod_trace("adm_gen_ddl", "---------->", strnumrows, "", "", "", "", "", "")

                ' Resolves each template field into a parameter value. "" stays blank, and the
                ' placeholders map to the schema, the schema id or the last column. A number is a
                ' grid column. For example, template "<schema>,1" without a schema column gives
                ' creator and cell 1; with a schema column, 1 becomes cell 2, the object name. An
                ' out-of-range column gives a blank value and puts an error into the progress
                ' text.
                For i = 1 To 4
                    s = fields(i)
                    Select Case s
                        Case ""
                        Case "<schema>"
                            s = creator
                        Case "<schema_id>"
                            s = creator_id
                        Case "<last>"
                            If displaying_favorites Then
                                s = CStr(row.Cells(5).Value)
                            Else
                                s = CStr(row.Cells(xg.Columns.Count - 1).Value)
                            End If
                        Case Else
                            colorder = CShort(Val(s))

                            If displaying_favorites And colorder = 1 Then
                                s = obj_name
                            Else
                                If grid_has_schema Then
                                    colorder = colorder + 1
                                End If

                                If colorder >= 1 And colorder < xg.Columns.Count Then
                                    s = CStr(row.Cells(colorder).Value)
                                Else
                                    s = ""
                                    strnumrows = "Error: invalid col number " & CStr(colorder) & ". This is due to a configuration problem - please contact the software vendor."
                                    If dbug Then mod_trace("adm_gen_ddl", strnumrows, "", "", "", "", "", "", "")
                                End If

                            End If
                    End Select
                    parm_values(i) = s
                Next i

                ' Generates the main object's DDL together with its checked relations. Parent and
                ' child SQL builds up in the admrelobj objects and is written separately below.
                ddl = adm_gen_ddl_obj(db, db.db_group, objdescrip, actno, adm, "dbs", ddlopt, True, adm.Auth_Gen_DDL, parm_values(1), parm_values(2), parm_values(3), parm_values(4), ts1, comabort, dtm_checked, 0, strnumrows & ". ", dbu, True, False, True)

                ' Restores control characters, then removes up to two trailing CRLF pairs. For
                ' example, text ending in two CRLFs loses both.
                ddl = adm_unreplace_ctl_chars(ddl)
                ts1.Text = strnumrows & ". Completed"

                ' take off last CRLF
                For i = 1 To 2
                    If strRight(ddl, 2) = vbCrLf Then
                        ddl = strLeft(ddl, Len(ddl) - 2)
                    End If
                Next i

                ' Parent relations are written before the object's own DDL so that what it depends
                ' on comes first. Clearing genned_sql after a successful write stops the next row
                ' from repeating it. A failed write aborts the run with errmsg.
                For Each ob As admrelobj In adm.RelObjects
                    If ob.is_parent Then
                        s = admddl_get_parent_ddl(ob)
                        s = adm_unreplace_ctl_chars(s)
                        If s <> "" Then
                            If admddl_write_one(ddlopt, s, ob.obj_name) Then
                                ob.genned_sql = ""
                            Else
                                GoTo abort
                            End If
                        End If
                    End If
                Next ob

                If Len(ddl) > 0 Then
                    If admddl_write_one(ddlopt, ddl, obj_name) = False Then GoTo abort
                End If
                comabort.Enabled = True
                System.Windows.Forms.Application.DoEvents()
            End If
        Next row

        ' Child relation SQL built up across all rows is written once, after every main object.
        ' Relations needed only as ancestors of a checked node are written too, through must_gen.
        For Each ob As admrelobj In adm.RelObjects
            If (ob.gen_ddl_for_this Or ob.must_gen) And Not ob.is_parent Then
                s = admddl_get_child_ddl(ob)
                s = adm_unreplace_ctl_chars(s)

                If s <> "" Then
                    If admddl_write_one(ddlopt, s, ob.obj_name) = False Then GoTo abort
                End If
            End If
        Next ob

        ' Shows each relation's generated count in the tree and removes null characters from the
        ' collected output before it is displayed.
        refresh_counts()
        ddlopt.genned_ddl = Replace(ddlopt.genned_ddl, vbNullChar, "")
        If numspaces = 0 Then
            ts1.Text = "No objects were selected"
            MsgBox(ts1.Text)
        Else
            adm_gen_ddl_message(objdescrip, ts1, Me, numspaces, ddlopt, dbu)
        End If
        ' Only single-file output is added to the recent query list.
        If ddlopt.output_type = 1 And chkrecent.Checked Then
            query_history(ddlopt.actual_filename)
        End If

normalexit:
        comabort.Enabled = False
        comexit.Enabled = True
        comgen.Enabled = True
        comstop.Enabled = False
        Exit Sub
err_:
        err_msg_simple("comgen_click", Err.Description, "")
        GoTo normalexit

abort:
        MsgBox(errmsg & vbCrLf & "DDL Generation aborted", MsgBoxStyle.Information)
        GoTo normalexit

    End Sub

    ''' <summary>
    ''' Button Tag 0 ticks every row and any other Tag clears them all, including rows hidden by the
    ''' filter.
    ''' </summary>
    Private Sub comselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comselall_0.Click, _comselall_1.Click
        Dim myindex As Short = CShort(Val(eventSender.tag))
        Dim myvis As Boolean = (myindex = 0)

        For Each row As Xceed.Grid.DataRow In xg.DataRows
            row.Cells(0).Value = myvis
        Next

    End Sub

    ''' <summary>
    ''' A trailing backslash is added so that file names can be appended straight to the directory.
    ''' </summary>
    Private Sub comseldir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comseldir.Click
        Dim s As String

        s = get_directory("Select DDL directory", txtdir.Text, True)
        If s <> "" Then
            If strRight(s, 1) <> "\" Then s = s & "\"
            txtdir.Text = s
        End If
    End Sub

    Private Sub comstop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comstop.Click
        abortddl = True
    End Sub

    ''' <summary>
    ''' Runs when setvars calls Me.Show, so db and ddlopt are already set. The first three delimiter
    ''' entries must stay in this order, because LoadOptions selects them by index 0 to 2. "#" and
    ''' "@" are used as literal delimiters by set_options.
    ''' </summary>
    Private Sub admddl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        window_setpos_simple(Me, 3, 18, "GenerateDDL", False, False, 0, 0, 0, 0, False, False)
        initialise_form(Me, False)
        init_menubar(Me.MainMenu1)

        If Not IsLicensedExtended() And msgflag(4) Then
            ShowExtendedEvalMsg()

        End If
        Me.BackColor = get_background_color(db)
        frame4.BackColor = Me.BackColor
        ss.BackColor = Me.BackColor

        cmbdelim.Items.Clear()
        cmbdelim.Items.Add("Semicolon")
        cmbdelim.Items.Add("/")
        cmbdelim.Items.Add("GO")
        cmbdelim.Items.Add("#")
        cmbdelim.Items.Add("@")

        ' Comments default to on. The setting is stored only as "n" when they are off; see
        ' FormClosed.
        ddlopt.gen_comments = is_yes(Get_Setting("Settings", "DDLComm", "y", False, False))
        LoadOptions(False)
    End Sub

    ''' <summary>
    ''' Saves the file, directory and name-mask settings only when they differ from their defaults;
    ''' a value equal to its default deletes the setting. For example, a mask of "&lt;obj&gt;.ddl"
    ''' deletes DDLMask. It then copies the controls and tree state into ddlopt, so the next opening
    ''' restores them.
    ''' </summary>
    Private Sub admddl_FormClosed(ByVal eventSender As System.Object, _
    ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        window_savepos_simple(Me, 3, 18, False, 0, 0)
        set_options()
        If txtfile.Text <> "" Then
            ddlfname = txtfile.Text
            If ddlfname <> opt.querydir.value & "\output.txt" Then
                Save_Setting("Options", "DDLFile", ddlfname, False, False, False)
            Else
                Delete_Setting("Zalvitra", "Options", "DDLFile", False)
            End If
        End If

        If txtdir.Text <> "" Then
            ddldir = txtdir.Text
            If ddldir <> opt.defdir.value & "\DDL\" Then
                Save_Setting("Options", "DDLDir", ddldir, False, False, False)
            Else
                Delete_Setting("Zalvitra", "Options", "DDLDir", False)
            End If
        End If
        If txtfileskel.Text <> "" Then
            ddlmask = txtfileskel.Text
            If ddlmask <> "<obj>.ddl" Then
                Save_Setting("Options", "DDLMask", ddlmask, False, False, False)
            Else
                Delete_Setting("Zalvitra", "Options", "DDLMask", False)
            End If
        End If

        If ddlopt.gen_comments Then
            Delete_Setting("Zalvitra", "Settings", "DDLComm", False)
        Else
            Save_Setting("Settings", "DDLComm", "n", False, False, False)
        End If
        set_options()
        SaveDDLCheckedState()

        On Error Resume Next
        dbamdi.Activate()
    End Sub
    ''' <summary>
    ''' Stores checked and generate-at-end nodes by their text before any "(", so a count shown by
    ''' refresh_counts, for example "Indexes (3)", is saved as "Indexes".
    ''' </summary>
    Private Sub SaveDDLCheckedState()
        ddlopt.ddl_checked_items.Clear()
        ddlopt.ddl_genatend_items.Clear()
        For Each trn As TreeNode In get_all_nodes(tv)
            Dim val As String = text_before(trn.Text, "(").Trim
            If trn.Checked Then ddlopt.ddl_checked_items.Add(val)
            If TypeOf trn.Tag Is admrelobj Then
                If CType(trn.Tag, admrelobj).gen_at_end Then ddlopt.ddl_genatend_items.Add(val)
            End If
        Next
    End Sub
    Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Public Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
        show_help(514, Me)
    End Sub

    Private Sub unused_optdelim_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Radio button Tag 0 sends output to the window, 1 to one file and 2 to a directory with a
    ''' name mask. The handler also fires for the button being unchecked, and only the checked one
    ''' changes the controls.
    ''' </summary>
    Private Sub optsend_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optsend_0.CheckedChanged, _optsend_1.CheckedChanged, _optsend_2.CheckedChanged
        Dim send_type As Short
        If eventSender.Checked Then
            send_type = CShort(Val(eventSender.tag))
            txtfile.Enabled = (send_type = 1)
            comfile.Enabled = (send_type = 1)
            comseldir.Enabled = (send_type = 2)
            txtdir.Enabled = (send_type = 2)
            txtfileskel.Enabled = (send_type = 2)

        Else
        End If
    End Sub

    Private Sub unused_txtdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Keeps a typed directory ending in a backslash, in the same way as comseldir_Click.
    ''' </summary>
    Private Sub txtdir_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdir.Leave
        On Error Resume Next
        If Len(txtdir.Text) > 0 Then
            If strRight(txtdir.Text, 1) <> "\" Then txtdir.Text = txtdir.Text & "\"
        End If
    End Sub

    Private Sub txtfilter_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.DoubleClick
        FilterDoubleClick(txtfilter, "", "Filter objects")
    End Sub

    Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter objects")
    End Sub

    ''' <summary>
    ''' With a schema column the object name is in column 2 and the filter uses it; otherwise -1 is
    ''' passed.
    ''' </summary>
    Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
        SetFilterColour(txtfilter, "Filter")
        If do_not_do_filter Then Exit Sub

        Dim objcol As Short = -1
        If grid_has_schema Then objcol = 2

        do_filter_xg(txtfilter.Text, xg, ts1, 1, 0, "object", objcol, -1, "")
    End Sub
    Private Sub txtfilter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.Enter
        FilterEnter(txtfilter, "Filter objects")

    End Sub


    ''' <summary>
    ''' Copies every control into ddlopt. Output type follows the radio buttons. Delimiter names map
    ''' to text: "Semicolon" gives ";", "GO" gives a CRLF then "go", "/" gives a CRLF then "/", and
    ''' anything else is used as typed. The filter box's placeholder text is stored as an empty
    ''' filter, and an empty directory falls back to the database's default directory.
    ''' </summary>
    Private Sub set_options()


        ddlopt.gendropddl = chkdrop.Checked
        ddlopt.gen72 = chk72.Checked
        ddlopt.generate_ddl_for = cmbdbs.Text
        ddlopt.fname = txtfile.Text
        ddlopt.appendmode = chkappend.Checked
        ddlopt.inc_recent_list = chkrecent.Checked
        ddlopt.fdir = txtdir.Text
        If ddlopt.fdir = "" Then ddlopt.fdir = opt.defdir(db)
        If _optsend_0.Checked = True Then
            ddlopt.output_type = 0
        ElseIf _optsend_1.Checked = True Then
            ddlopt.output_type = 1
        Else
            'include the file name and limit file size
            ddlopt.output_type = 2
        End If
        Select Case cmbdelim.Text
            Case "Semicolon"
                ddlopt.delim = ";"
            Case "GO"
                ddlopt.delim = vbCrLf & "go"
            Case "/"
                ddlopt.delim = vbCrLf & "/"
            Case Else
                ddlopt.delim = cmbdelim.Text
        End Select
        ddlopt.typemapping = txtmapping.Text
        ddlopt.format_view_defn = chkformatview.Checked
        ddlopt.include_commit = chkcommit.Checked

        ddlopt.dbname = db.name
        ddlopt.schema = creator

        ddlopt.objname = adm.GetActTitle(db)

        ddlopt.filter = txtfilter.Text
        If txtfilter.Text = "Filter objects" Then ddlopt.filter = ""

        ddlopt.mask = txtfileskel.Text
        ddlopt.gen_comments = chkcomments.Checked
    End Sub

    ''' <summary>
    ''' tv_AfterSelect puts the selected node's admrelobj into chkgenend.Tag. This writes the check
    ''' box back to that relation and highlights the node yellow when it is set.
    ''' </summary>
    Private Sub chkgenend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkgenend.Click
        On Error GoTo err_
        If chkgenend.Tag Is Nothing Then Exit Sub
        If TypeOf chkgenend.Tag Is admrelobj Then
            Dim adm As admrelobj = chkgenend.Tag
            adm.gen_at_end = chkgenend.Checked
        End If
        If Not tv.SelectedNode Is Nothing Then
            If chkgenend.Checked Then
                tv.SelectedNode.BackColor = Color.Yellow
            Else
                tv.SelectedNode.BackColor = Color.White
            End If
        End If
        Exit Sub
err_:
        err_msg_simple("chkgen", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Uses the selected node rather than e.Node, so checking some other node leaves chkgenend's
    ''' enabled state alone.
    ''' </summary>
    Private Sub tv_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        On Error GoTo err_
        If tv.SelectedNode Is Nothing Then Exit Sub
        chkgenend.Enabled = tv.SelectedNode.Checked
        Exit Sub
err_:
        err_msg_simple("tvac", Err.Description, "")
    End Sub

    ''' <summary>
    ''' The generate-at-end box appears only for relation nodes, and it is enabled only while that
    ''' node is checked.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        On Error GoTo err_
        Dim nd As TreeNode = tv.SelectedNode
        chkgenend.Visible = False
        If nd Is Nothing Then Exit Sub
        If nd.Tag Is Nothing Then Exit Sub
        If TypeOf nd.Tag Is admrelobj Then
            Dim adm As admrelobj = nd.Tag
            chkgenend.Text = "Write " & adm.relobj.title & " DDL at end of script"
            chkgenend.Visible = True
            chkgenend.Tag = adm
            chkgenend.Checked = adm.gen_at_end
            chkgenend.Enabled = nd.Checked
        End If
        Exit Sub
err_:
        err_msg_simple("tvas", Err.Description, "")

    End Sub

    Private Sub comview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comview.Click
        OpenDirectory(txtdir.Text)
    End Sub

    Private Sub tv_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseClick
    End Sub

    ''' <summary>
    ''' Marks every relation ancestor of nd as must_gen. It stops at the first parent that is not a
    ''' relation, such as the "m" root. For example, checking a grandchild marks its parent relation
    ''' and that relation's parent relation.
    ''' </summary>
    Private Sub set_must_gen(ByVal nd As TreeNode)
        If nd.Parent Is Nothing Then Exit Sub
        Dim pt As TreeNode = nd.Parent
        If TypeOf pt.Tag Is admrelobj Then
            Dim adm As admrelobj = pt.Tag
            adm.must_gen = True
            set_must_gen(pt)
        End If
    End Sub
    ''' <summary>
    ''' Shows num_genned after each relation's name, or the plain name when it is zero. Node text is
    ''' rebuilt from objname so that counts never build up.
    ''' </summary>
    Public Sub refresh_counts()
        For Each trn As TreeNode In get_all_nodes(tv)
            If TypeOf trn.Tag Is admrelobj Then
                Dim adm As admrelobj = CType(trn.Tag, admrelobj)
                If adm.num_genned > 0 Then
                    trn.Text = adm.relobj.objname & " (" & adm.num_genned & ")"
                Else
                    trn.Text = adm.relobj.objname
                End If
            End If
        Next trn
    End Sub

    ''' <summary>
    ''' On tab 0 the menu ticks grid rows; on other tabs it checks every tree node.
    ''' </summary>
    Private Sub menselall_Click(sender As System.Object, e As System.EventArgs) Handles menselall.Click
        If ss.SelectedIndex = 0 Then
            comselall_Click(_comselall_0, Nothing)
        Else
            select_items(True)
        End If
    End Sub
    ''' <summary>
    ''' Checking nodes fires tv_AfterCheck for each one. Any exception is swallowed so the loop's
    ''' effect stays partial but quiet.
    ''' </summary>
    Private Sub select_items(ByVal selectall As Boolean)
        Try
            For Each trn As TreeNode In get_all_nodes(tv)
                trn.Checked = selectall
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menselnone_Click(sender As System.Object, e As System.EventArgs) Handles menselnone.Click
        If ss.SelectedIndex = 0 Then
            comselall_Click(_comselall_1, Nothing)
        Else
            select_items(False)
        End If
    End Sub

    Private Sub ss_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ss.SelectedIndexChanged

    End Sub

    Private Sub btnselall_Click(sender As System.Object, e As System.EventArgs) Handles btnselall.Click
        select_items(True)
    End Sub

    Private Sub btnselnone_Click(sender As System.Object, e As System.EventArgs) Handles btnselnone.Click
        select_items(False)
    End Sub

    ''' <summary>
    ''' Suggests the last options file, or a default name built from the object name in the default
    ''' directory. It syncs ddlopt from the controls and tree before saving. Any error ends the save
    ''' silently.
    ''' </summary>
    Private Sub mens_Click(sender As System.Object, e As System.EventArgs) Handles mens.Click
        On Error GoTo err_
        Dim str, s As String
        s = ddlopt.save_filename
        If s = "" Then s = opt.defdir(db) & "\ddl_options_" & adm.objname.ToLower & ".txt"
        s = get_save_file_name(s, "Text Files (*.txt)|*.txt", 1, "DDL Options", "", True)
        If s = "" Then Exit Sub
        set_options()
        SaveDDLCheckedState()
        str = ddlopt.To_String(True)
        ddlopt.save_filename = s
        save_to_file(s, str, False, True, False)
        Exit Sub
err_:
    End Sub

    ''' <summary>
    ''' Loads an options file. Read errors come back in f, and FromString returns its own error
    ''' text; either one stops before anything is applied. Any other error shows the invalid-format
    ''' message.
    ''' </summary>
    Private Sub meno_Click(sender As System.Object, e As System.EventArgs) Handles meno.Click
        On Error GoTo err_
        Dim file_text, s, f As String
        f = ""
        s = ddlopt.save_filename
        If s = "" Then s = opt.defdir(db) & "\ddl_options_" & adm.objname.ToLower & ".txt"
        s = get_open_file_name(s, "Text Files (*.txt)|*.txt", 1, "DDL Options", Nothing, "")
        If s = "" Then Exit Sub
        file_text = get_file_text(s, f)
        If f <> "" Then
            MsgBox(f)
            Exit Sub
        End If
        f = ddlopt.FromString(file_text)
        If f <> "" Then
            MsgBox(f)
            Exit Sub
        End If
        ddlopt.save_filename = s
        LoadOptions(True)
        ts1.Text = "Options retrieved OK"
        Exit Sub
err_:
        MsgBox("Note: file in invalid format. Will not be loaded.")
    End Sub
    ''' <summary>
    ''' Copies ddlopt into the controls; warn is passed on to SetDDLCheckedState. An empty delimiter
    ''' becomes ";". A delimiter outside the three fixed entries is typed into the combo box so
    ''' set_options reads it back unchanged.
    ''' </summary>
    Private Sub LoadOptions(ByVal warn As Boolean)
        chkdrop.Checked = ddlopt.gendropddl
        chk72.Checked = ddlopt.gen72
        txtfile.Text = ddlopt.fname
        chkappend.Checked = ddlopt.appendmode
        chkrecent.Checked = ddlopt.inc_recent_list
        txtdir.Text = ddlopt.fdir
        txtfileskel.Text = ""
        cmbdbs.Text = ddlopt.generate_ddl_for
        Select Case ddlopt.output_type
            Case 0
                _optsend_0.Checked = True
            Case 1
                _optsend_1.Checked = True
            Case 2
                _optsend_2.Checked = True
        End Select
        If ddlopt.delim = "" Then ddlopt.delim = ";"
        Select Case ddlopt.delim
            Case ";"
                cmbdelim.SelectedIndex = 0
            Case vbCrLf & "/"
                cmbdelim.SelectedIndex = 1
            Case vbCrLf & "go"
                cmbdelim.SelectedIndex = 2
            Case Else
                cmbdelim.Text = ddlopt.delim
        End Select
        txtmapping.Text = ddlopt.typemapping
        chkformatview.Checked = ddlopt.format_view_defn
        chk72.Checked = ddlopt.gen72
        chkcommit.Checked = ddlopt.include_commit
        txtfilter.Text = ddlopt.filter
        txtfileskel.Text = ddlopt.mask
        chkcomments.Checked = ddlopt.gen_comments
        SetDDLCheckedState(warn)
    End Sub
    ''' <summary>
    ''' Applies saved tree state only when the saved title matches this object's title, ignoring
    ''' case. Node text is stripped of counts in the same way SaveDDLCheckedState stored it. When
    ''' titles differ, a note is shown only if warn is True.
    ''' </summary>
    Private Sub SetDDLCheckedState(ByVal warn As Boolean)
        Dim val As String = adm.GetActTitle(db)
        If ddlopt.objname.ToLower = val.ToLower Then
            For Each trn As TreeNode In get_all_nodes(tv)
                val = text_before(trn.Text, "(").Trim
                trn.Checked = collection_contains_value(ddlopt.ddl_checked_items, val, False)
                If TypeOf trn.Tag Is admrelobj Then
                    CType(trn.Tag, admrelobj).gen_at_end = collection_contains_value(ddlopt.ddl_genatend_items, val, False)
                End If
            Next
        Else
            If warn Then MsgBox("Note: Options not fully applied as they were saved for a different type of object (" & ddlopt.objname & ")", MsgBoxStyle.Information)
        End If

    End Sub
    ''' <summary>
    ''' Shows the options as a script. Window output cannot run in a script, so ddlopt is switched
    ''' to file output (type 1) before To_String.
    ''' </summary>
    Private Sub menview_Click(sender As System.Object, e As System.EventArgs) Handles menview.Click
        set_options()
        SaveDDLCheckedState()
        If ddlopt.output_type = 0 Then
            MsgBox("Note: when running a script you cannot use option Write Output to > Window. Changed to Write Output to > File.")
            ddlopt.output_type = 1
        End If
        Dim str As String = ddlopt.To_String(False)
        msg_box(str, Me, "DDL Generation script", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub
    Private Sub btngoto_Click(sender As System.Object, e As System.EventArgs) Handles btngoto.Click
        OpenDirectory(txtdir.Text)
    End Sub

    Private Sub chk72_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk72.CheckedChanged
    End Sub
End Class
