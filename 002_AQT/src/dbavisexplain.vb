' Shows a database's query access plan as a tree diagram of step and object nodes, with a grid of
' step details, the statement text and, for DB2 LUW, a package tab. Loading sets per-database
' flags and fills the plan list. Choosing a plan runs ShowExplain, which gets the total cost and
' calls Do_Explain; Do_Explain loads vxitems and vxconnectors for the database type and adds
' object nodes, then Draw_Diagram links children, sums costs, draws nodes before connectors and
' lays them out. The fields explainid, explainstmtno, totalcost, vxitems and vxconnectors carry
' the current plan to the detail grid, the SQL box, deletes, print and export. Clicking a node or
' picking an entry in cmbq refills the detail grid through QueryExplainTables or the in-memory
' step views.
Imports System.IO
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms

Friend Class dbavisexplain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Load handler reads this first, so the caller must assign it before the form is shown.
    ''' </summary>
    Public db As AQTDatabase

    ''' <summary>
    ''' explain_results holds raw explain rows for databases that return the plan as results (SQL
    ''' Server, PostgreSQL), and explain_qcols describes their columns. explain_stmt_results is the
    ''' subset for the statement on display. When explain_results is set, the step grid reads rows
    ''' from memory instead of running explain queries.
    ''' </summary>
    Public explain_results, explain_qcols, explain_stmt_results As Collection
    Private eo As ModExport.export_options_type

    ''' <summary>
    ''' These flags are set once in init_window from the type code. has_plan_list marks types whose
    ''' plans are listed from explain tables and can be deleted from them.
    ''' </summary>
    Private is_oracle, is_db2, is_db2Z, is_sqlserver, is_postgres, has_plan_list, has_explain_results As Boolean
    ''' <summary>
    ''' Explain table schema for DB2 for z/OS. It is fetched only for type "3" and is passed to
    ''' every explain helper, so other types pass it empty.
    ''' </summary>
    Private db2390_plan_schema As String
    Private vxitems, vxconnectors As Collection
    ''' <summary>
    ''' Largest total cost of the current plan. ShowExplain resets it to 0 and may set it from
    ''' get_cost, CalcStepCost raises it to the largest totcost, and DrawOneNode colours each step
    ''' by its share of it.
    ''' </summary>
    Private totalcost As Single
    Private showcost As Boolean
    ''' <summary>
    ''' Identify the plan on display. SQL retrieval, step queries, the remarks update, deletes and
    ''' print titles all use them.
    ''' </summary>
    Private explainid As String
    Private explainstmtno As Integer
    ''' <summary>
    ''' Last clicked node, so that a later cmbq choice can query details for that step. It is reset
    ''' to Nothing on every redraw.
    ''' </summary>
    Private selected_item As vxitem

    ''' <summary>
    ''' Index chosen in cmbq: 0 is most expensive steps, 1 is all steps, and later entries are the
    ''' configured explain queries or "Explain Steps".
    ''' </summary>
    Private optexplq As Short

    Private pantool As Tool
    Private oc As OverviewControl

    ''' <summary>
    ''' Query whose columns the detail grid currently holds. Starting at -1 makes the first
    ''' QueryExplainTables call rebuild the columns.
    ''' </summary>
    Private grid_being_displayed As Short = -1


    ''' <summary>
    ''' Restores the saved window position and applies stored splitter distances only when they are
    ''' positive. It then resolves the z/OS explain schema, which the plan list needs, and sets up
    ''' the window before the diagram; for PostgreSQL, init_window already draws a plan at that
    ''' point.
    ''' </summary>
    Private Sub dbavisexplain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                    Handles MyBase.Load
        Dim top, bot As Integer
        Try
            initialise_form(Me, False)
            window_setpos_simple(Me, 3, 41, "VisExplain", False, False, top, bot, 0, 0, False, False)
            If top > 0 Then sc.SplitterDistance = top
            If bot > 0 Then sc2.SplitterDistance = bot
            If db.aqt_type = "3" Then db2390_plan_schema = get_db2390_explain_schema(db, opt.db2explain_schema(db))
            ' The DB2 menu applies only to DB2 LUW (type "D").
            mendb2.Visible = db.aqt_type = "D"
            init_window()
            Init_Diagram()
        Catch ex As Exception
            err_msg_simple("dbavx > load", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets zoom steps and margins, routes node clicks to diag_NodeClick and docks an overview
    ''' control bound to the same diagram in the lower splitter panel. Any exception here is
    ''' swallowed silently.
    ''' </summary>
    Public Sub Init_Diagram()
        Try
            diag.View.ZoomIncrement = 20
            diag.View.ZoomType = CType(0, ZoomType)
            diagmodel.SizeToContent = True
            diagmodel.BottomMargin = 30
            diagmodel.RightMargin = 10
            ' This is attached with AddHandler rather than Handles, so each extra call of this
            ' method adds another delivery of every click.
            AddHandler diag.EventSink.NodeClick, AddressOf diag_NodeClick
            With diagmodel.HeaderFooterData.Header
                .Visible = True
            End With

            oc = New OverviewControl
            With oc
                .Diagram = diag
                .Parent = Me.sc2.Panel2
                .Visible = True
                .Dock = DockStyle.Fill
                .BorderStyle = BorderStyle.FixedSingle
                .Show()
                .BringToFront()
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Derives the database flags, shows the controls that apply to the type, prepares both grids,
    ''' fills the plan list (or draws directly for PostgreSQL) and builds the package toolbar.
    ''' Errors are swallowed, leaving the window partly set up.
    ''' </summary>
    Public Sub init_window()
        Try

            is_oracle = db.aqt_type = "O"
            is_db2 = db.aqt_type = "D"
            is_db2Z = db.aqt_type = "3"
            is_sqlserver = db.aqt_type = "M"
            is_postgres = db.PostgreSQLType
            ' Oracle, DB2 LUW, SQL Server and PostgreSQL always show cost. Other types show it
            ' only when their database group sets explain_cost above zero.
            showcost = is_oracle Or is_db2 Or db.db_group.explain_cost > 0 Or is_sqlserver Or is_postgres
            has_plan_list = is_oracle Or is_db2 Or is_db2Z
            ' This has to be computed here, after the caller assigned explain_results, because
            ' setup_cmbq, QueryExplainTables and diag_NodeClick branch on it.
            has_explain_results = Not explain_results Is Nothing

            Panel1.Visible = has_plan_list Or is_sqlserver
            btndelone.Visible = has_plan_list
            btndealall.Visible = has_plan_list
            If is_sqlserver Then
                Me.Label1.Text = "Statement"
            Else
                Me.Label1.Text = "Select Plan"
            End If

            GroupBox1.Visible = is_db2

            ' The DB2 radio group sits above the SQL box, so the box is shortened by the group's
            ' height as well as the 30-pixel allowance.
            If is_db2 Then
                txtsql.Height = tp2.Height - GroupBox1.Height - 30
            Else
                txtsql.Height = tp2.Height - 30
            End If

            Dim x, y, z As String

            grid_setup_xg(xgex, True, True, "simple")
            grid_setup_xg(xgpack, True, True, "simple")
            grid_add_groupby_row(xgpack)
            grid_add_column_manager_row(xgpack)


            ' SQL Server lists statement ids from the in-memory rows. PostgreSQL has a single
            ' statement, so all rows are its rows. The other types read plan ids from their
            ' explain tables.
            If is_sqlserver Then
                LoadSQLServerStmts(explain_results, Me.cmbexpl)
            ElseIf is_postgres Then
                explain_stmt_results = explain_results
            Else
                load_cmbexpl(db, cmbexpl, db2390_plan_schema, stat, Nothing)
            End If
            If is_db2 Then
                load_pack(db, xgpack, db2390_plan_schema, stat, Nothing)
            Else
                ' The third tab is the package list, which only applies to DB2 LUW, so it is
                ' removed for every other type.
                If tc.TabPages.Count > 2 Then tc.TabPages.RemoveAt(2)
            End If

            setup_cmbq()
            ' PostgreSQL has no plan list to select from, so the selection handler is called
            ' directly to draw its single plan.
            If is_postgres Then cmbexpl_SelectedIndexChanged(Nothing, Nothing)
            If has_plan_list Then
                ' Only ShowExplain sets explainid, so an empty value here means that filling the
                ' list produced no selection.
                If Me.explainid = "" Then
                    stat.Text = "Error: there are no valid plans"
                End If
            End If
            z = "visx"

            init_ts(Me.tspack)

            ' These tags are matched by the Select in tspack_ItemClicked.
            x = "expand,collapse"
            y = get_toolbar_info(z, x, -1, 1)
            setup_toolbar_ts(Me.tspack, z, y, -1)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbq with two fixed entries, then one per configured explain query, then "Explain
    ''' Steps" when in-memory results exist. QueryExplainTables depends on this order: index 2 maps
    ''' to expl_queries(1), index 3 to expl_queries(2), and so on.
    ''' </summary>
    Public Sub setup_cmbq()
        Dim db_group As AQTDBGroup = db.db_group
        Me.cmbq.Visible = True
        Try
            Me.cmbq.Items.Clear()
            Dim ival, ctr As Short
            Dim s As String = "Most Expensive Steps"
            Me.cmbq.Items.Add(s)
            Me.cmbq.Items.Add("All Steps")
            ' Configured queries are listed only when there are more than one; a single configured
            ' query is not offered.
            If db_group.expl_queries.Count > 1 Then
                Dim xq As ExSysQuery
                For ctr = 1 To db_group.expl_queries.Count
                    ival = db_group.expl_queries(ctr)
                    ' Query ids that Get_System_Query cannot resolve are skipped, which would
                    ' shift the index-to-query mapping for the entries after them.
                    xq = Get_System_Query(db, ival)
                    If Not xq Is Nothing Then
                        Me.cmbq.Items.Add(xq.Label)
                    End If
                Next
            End If
            'add the explain step
            If has_explain_results Then
                s = "Explain Steps"
                Me.cmbq.Items.Add(s)
            End If

            ' s holds the last label assigned, so the box reads "Explain Steps" when results exist
            ' and "Most Expensive Steps" otherwise. ShowExplain later selects index 0 regardless.
            Me.cmbq.Text = s
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the plan's nodes and connectors with the loader for the database type, then redraws
    ''' the diagram and refreshes the statement text. The optional collections are used only by the
    ''' SQL Server and PostgreSQL loaders.
    ''' </summary>
    Private Sub Do_Explain(ByVal explainid As String, ByVal stmtno As Integer, Optional explain_results As Collection = Nothing, Optional qcols As Collection = Nothing)
        'Under Postgres we produce a collection of nodes and connectors from the explain results
        Try
            Dim x As String = ""


            If showcost Then
                lblcost.Visible = True
            Else
                lblcost.Visible = False
            End If

            ' "P" and "RS" share the PostgreSQL loader. Any other type code returns without
            ' drawing anything.
            Select Case db.aqt_type
                Case "D"
                    x = LoadObjectsDB2LUW(explainid, stmtno)
                Case "3"
                    x = LoadObjectsDB2ZOS(explainid, stmtno)
                Case "O"
                    x = LoadObjectsOracle(explainid)
                Case "M"
                    x = LoadObjectsSQLServer(explain_results, qcols)
                Case "P", "RS"
                    x = LoadObjectsPostgres(explain_results)
                Case Else
                    Exit Sub
            End Select
            ' A non-empty string from a loader is an error message. It is shown in the status bar,
            ' and the old diagram and SQL text stay on screen.
            If x <> "" Then
                stat.Text = x
                Exit Sub
            End If

            Draw_Diagram()
            get_sql(explainid, stmtno, explain_results)

        Catch ex As Exception
            err_msg_simple("dbavx > dox", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' The order of steps matters. Children must be linked before costs are summed. DrawNodes
    ''' stores each shape in displayobject, which DrawConnectors reads. The layout can only place
    ''' shapes that are already in the model, and centring needs the laid-out positions.
    ''' </summary>
    Private Sub Draw_Diagram()
        Dim msg As String = "Note: drawing diagram - please wait"
        Try
            Cursor.Current = Cursors.WaitCursor
            stat.Text = msg
            ' DoEvents lets the wait message and cursor paint before the long drawing steps run.
            DoEvents()

            'link each step to its children
            CalcChildren()
            'set the tot cost
            CalcStepCost()
            DrawNodes()
            DrawConnectors()
            applylayout()
            CentreForm()
            ' The status is cleared only if it still shows the wait message, so an error text
            ' written by a step stays visible.
            If stat.Text = msg Then
                stat.Text = ""
            End If
            selected_item = Nothing
        Catch ex As Exception
            err_msg_simple("dbavx > draw", ex.Message, "")
        End Try
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Scrolls so that the first model node is centred horizontally and sits 20 pixels below the
    ''' top. For example, a node left of 400, itemwidth of 100 and diagram width of 600 give 400 +
    ''' 50 - 300 = 150. Negative offsets are clamped to 0, and magnification is reset to 100%.
    ''' </summary>
    Private Sub CentreForm()
        Try
            If diagmodel.Nodes.Count > 0 Then
                Dim RectF As RectangleF
                RectF = diag.Model.Nodes(0).BoundingRectangle

                Dim rect2 As Object = diag.View.Bounds
                Dim left_margin As Integer = RectF.Left + itemwidth / 2 - diag.Width / 2
                If left_margin < 0 Then left_margin = 0
                Dim top_margin As Integer = RectF.Top - 20
                If top_margin < 0 Then top_margin = 0
                Dim vp As New Point(left_margin, top_margin)
                diag.View.Origin = vp
            Else
                Dim vp As New Point(0, 0)
                diag.View.Origin = vp
            End If
            diag.View.Magnification = 100
        Catch ex As Exception
            err_msg_simple("dbavx > center", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads nodes, then connectors. Each helper reports failure through msg, and the first
    ''' non-empty msg is returned before any later step runs. Unlike the other loaders, DB2 LUW adds
    ''' source nodes for connectors that have no source instead of adding child object nodes.
    ''' </summary>
    Private Function LoadObjectsDB2LUW(ByVal explainid As String, ByVal stmtno As Integer) As String
        Dim msg As String = ""
        Try
            vxitems = GetDB2LUWNodes(db, explainid, stmtno, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            vxconnectors = GetDB2LUWConnectors(db, explainid, stmtno, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            CreateNodesFromObjectsDB2LUW()
            Return ""

        Catch ex As Exception
            err_msg_simple("LoadObjectsDB2LUW", ex.Message, "")
            Return ex.Message
        End Try
    End Function

    Private Function LoadObjectsDB2ZOS(ByVal explainid As String, ByVal stmtno As Integer) As String
        Dim msg As String = ""

        Try
            ' Nodes must load first because the z/OS connector builder takes the loaded node list
            ' as input.
            vxitems = GetDB2ZOSNodes(db, explainid, db2390_plan_schema, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            vxconnectors = GetDB2ZOSConnectors(db, vxitems, explainid, stmtno, db2390_plan_schema, msg, stat)
            If msg <> "" Then
                Return msg
            End If
            CreateNodesFromObjects()
            Return ""

        Catch ex As Exception
            err_msg_simple("LoadObjectsDB2ZOS", ex.Message, "")
            Return ex.Message
        End Try
    End Function

    Private Function LoadObjectsOracle(ByVal explainid As String) As String
        Dim msg As String = ""

        Try
            vxitems = GetOracleNodes(db, explainid, 0, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            vxconnectors = GetOracleConnectors(db, explainid, msg, stat)
            If msg <> "" Then
                Return msg
            End If
            CreateNodesFromObjects()
            Return ""

        Catch ex As Exception
            err_msg_simple("LoadObjectsOracle", ex.Message, "")
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' SQL Server reuses the PostgreSQL connector builder, which builds connectors from the loaded
    ''' node list alone.
    ''' </summary>
    Private Function LoadObjectsSQLServer(ByVal explain_results As Collection, ByVal qcols As Collection) As String
        Dim msg As String = ""

        Try
            vxitems = GetSQLServerNodes(explain_results, qcols, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            vxconnectors = GetPostgresConnectors(vxitems, msg, stat)
            If msg <> "" Then
                Return msg
            End If
            CreateNodesFromObjects()
            Return ""

        Catch ex As Exception
            err_msg_simple("LoadObjectsOracle", ex.Message, "")
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' PostgreSQL builds both nodes and connectors from the in-memory results without querying the
    ''' database.
    ''' </summary>
    Private Function LoadObjectsPostgres(ByVal explain_results As Collection) As String
        Dim msg As String = ""

        Try
            vxitems = GetPostgresNodes(explain_results, msg, stat)
            If msg <> "" Then
                Return msg
            End If

            vxconnectors = GetPostgresConnectors(vxitems, msg, stat)
            If msg <> "" Then
                Return msg
            End If
            CreateNodesFromObjects()
            Return ""

        Catch ex As Exception
            err_msg_simple("LoadObjectsOracle", ex.Message, "")
            Return ex.Message
        End Try
    End Function

    Public Sub LoadTestObjects()
    End Sub

    ''' <summary>
    ''' Walks the items from last to first, passing the running totalcost to SetStepCost, and raises
    ''' totalcost to any larger totcost it finds. totalcost therefore never drops here below the
    ''' value get_cost set.
    ''' </summary>
    Private Sub CalcStepCost()
        Try
            Dim vop As vxitem
            Dim ival As Short

            For ival = vxitems.Count To 1 Step -1
                vop = vxitems(ival)
                SetStepCost(db, vxitems, vop, Me.totalcost)
                If vop.totcost > Me.totalcost Then
                    Me.totalcost = vop.totcost
                End If
            Next
        Catch ex As Exception
            err_msg_simple("dbavx > CalcStepCost", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Numbers new nodes above the highest existing itemno so that item numbers stay unique. For
    ''' example, with a highest itemno of 7 and two connectors whose sourcenum is -1, nodes 8 and 9
    ''' are created as object nodes and become those connectors' sources.
    ''' </summary>
    Private Sub CreateNodesFromObjectsDB2LUW()

        ' For each connector with no source, create a dummy node as the source
        Dim newitemno As Integer = 1
        Try
            For Each vop As vxitem In vxitems
                If vop.itemno > newitemno Then newitemno = vop.itemno
            Next
            For Each vconn As vxconnector In vxconnectors
                If vconn.sourcenum = -1 Then
                    newitemno += 1
                    Dim vitem As New vxitem(newitemno, vconn.objectfullname, 0, 0, 0, True, 0)
                    vitem.object_schema = vconn.objectschema
                    vitem.object_name = vconn.objectname
                    vxitems.Add(vitem)
                    vconn.sourcenum = newitemno
                End If
            Next

        Catch ex As Exception
            err_msg_simple("dbavx > CreateNodesFromObjectsDB2", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' For each step that references an object, adds an object node numbered above every existing
    ''' item, plus a connector from it to the step. For example, with a highest itemno of 5 and step
    ''' 3 using index IX on table T, item 6 "IX on T" of type "index" and connector 6 to 3 are
    ''' added. The last constructor argument records the parent step, which QueryExplainTables
    ''' reads.
    ''' </summary>
    Private Sub CreateNodesFromObjects()
        Dim vxitem As vxitem
        Dim itemname, itemtype As String
        Dim newitemno As Integer = 1 ' for visual explain


        Try
            ' For each node with an object, create a dummy node as the child
            For Each vxitem In vxitems
                If vxitem.itemno > newitemno Then newitemno = vxitem.itemno
            Next
            For Each vxitem In vxitems 'have to use explicit loop as collection gets updated
                If vxitem.object_fullname <> "" Then
                    If vxitem.index_name = "" Then
                        itemname = vxitem.object_fullname
                        itemtype = vxitem.object_type
                    Else
                        itemname = vxitem.index_name & " on " & vxitem.object_fullname
                        itemtype = "index"
                    End If
                    newitemno += 1
                    Dim vi As New vxitem(newitemno, itemname, 0, 0, 0, True, vxitem.itemno)
                    vi.object_type = itemtype
                    vi.object_schema = vxitem.object_schema
                    vi.object_name = vxitem.object_name
                    vxitems.Add(vi)
                    ' The connector's source is the new object and its target is the step, so
                    ' CalcChildren makes the object a child of that step.
                    vxconnectors.Add(New vxconnector(newitemno, vxitem.itemno, "", ""))
                End If
            Next
        Catch ex As Exception
            err_msg_simple("dbavx > CreateNodesFromObjects", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the existing shapes first, then draws every item and keeps its shape in
    ''' displayobject. A node that fails to draw stores Nothing, and DrawOneConnector skips any
    ''' connector touching it.
    ''' </summary>
    Private Sub DrawNodes()
        Try
            ClearItems()
            For Each vxitem As vxitem In vxitems
                vxitem.displayobject = DrawOneNode(vxitem, vxitem.isobject)
            Next
        Catch ex As Exception
            err_msg_simple("dbavx > DrawNodes", ex.Message, "")
        End Try
    End Sub

    Private Sub ClearItems()
        Try

            diag.Model.Nodes.Clear()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetupItems_unused()
        Dim voperation As vxitem
        Try
            voperation = vxitems(1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetupChildItems_unused(ByVal vop As vxitem)
    End Sub

    ''' <summary>
    ''' Object nodes are rounded rectangles for indexes and plain rectangles otherwise; steps are
    ''' ellipses. Steps get a tooltip, a label with id and operation, a label with total cost and a
    ''' label with step cost. The node is appended to the diagram model before it is returned; on
    ''' failure Nothing is returned.
    ''' </summary>
    Private Function DrawOneNode(ByVal vx As vxitem, ByVal isobject As Boolean) As FilledPath

        Try
            ' This creates a node with custom styles.
            Dim node1 As FilledPath
            If isobject Then
                If LCase(vx.object_type) = "index" Then
                    node1 = New RoundRect(120.0F, 120.0F, 100.0F, 70.0F, CType(0, MeasureUnits))
                Else
                    node1 = New Rectangle(120.0F, 120.0F, 100.0F, 70.0F)

                End If
            Else
                node1 = New Ellipse(120.0F, 120.0F, 100.0F, 70.0F)
            End If
            With node1
                .FillStyle.Type = CType(0, FillStyleType)
                .FillStyle.ForeColor = Color.Black
                'set the node fill color based on stepcost
                If isobject Then
                    .FillStyle.Color = Color.LightGreen
                Else
                    .FillStyle.Color = Color.Yellow
                    ' The thresholds are tested in rising order, so the last one passed decides
                    ' the colour. With totalcost 100, step cost 15 gives orange, 25 orange-red and
                    ' 60 red. With totalcost 0, any positive step cost ends up red.
                    If vx.stepcost > totalcost / 10 Then
                        .FillStyle.Color = Color.Orange
                    End If
                    If vx.stepcost > totalcost / 5 Then
                        .FillStyle.Color = Color.OrangeRed
                        .FillStyle.ForeColor = Color.White
                    End If
                    If vx.stepcost > totalcost / 2 Then
                        .FillStyle.Color = Color.Red
                        .FillStyle.ForeColor = Color.White
                    End If
                    .ToolTipText =
                        "Total cost: " & totalcost & vbCrLf & _
                        "IO Cost=" & vx.stepiocost & vbCrLf & _
                        "CPU Cost=" & vx.stepcpucost
                End If
                .EditStyle.AllowChangeHeight = False
                .EditStyle.AllowChangeWidth = False
                .EditStyle.AllowSelect = False
                .EditStyle.AllowRotate = False
                .EditStyle.AllowMoveX = False
                .EditStyle.AllowMoveY = False
                .EditStyle.AllowVertexEdit = False
                .LineStyle.LineColor = Color.RosyBrown
                .LineStyle.LineWidth = 2
                .LineStyle.LineJoin = Drawing2D.LineJoin.Miter
                ' The Tag keeps the vxitem, so diag_NodeClick can map a clicked shape back to its
                ' step.
                .Tag = vx
            End With
            Dim l As Label
            l = New Label
            If isobject Then
                l.Text = vx.itemtype
            Else
                ' Get_Stepid is given the z/OS flag, because step ids are built differently on
                ' that platform.
                l.Text = vx.Get_Stepid(is_db2Z) & " " & vx.itemtype
            End If
            l.FontStyle.Family = "Arial"
            l.FontStyle.Size = 8
            l.FontColorStyle.Color = Color.Black
            l.Position = CType(0, Position)
            node1.Labels.Add(l)
            ' add cost:
            l = New Label
            l.FontStyle.Family = "Arial"
            l.FontStyle.Size = 8
            l.FontColorStyle.Color = Color.Black
            l.VerticalAlignment = System.Drawing.StringAlignment.Near
            If isobject Then
                l.Text = docase(vx.object_type, 3, False)
                l.Position = CType(6, Position)
            Else
                l.Text = format_number(vx.totcost.ToString, "")
                l.Position = CType(6, Position)
            End If
            node1.Labels.Add(l)
            If Not isobject Then
                l = New Label
                l.FontStyle.Family = "Arial"
                l.FontStyle.Size = 8
                l.FontColorStyle.Color = Color.Black
                l.Position = CType(8, Position)
                If is_sqlserver Then
                    ' SQL Server shows the step's share of the total as a percentage; the other
                    ' types show the raw step cost.
                    l.Text = vx.stepcost_percent.ToString("F1") & "%"
                Else
                    l.Text = format_number(vx.stepcost.ToString, "")
                End If

                node1.Labels.Add(l)

            End If

            diag.Model.AppendChild(node1)

            Return node1


        Catch ex As Exception
            err_msg_simple("dbavx > DrawOneNode", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For every item, scans every connector and adds the source of each connector targeting that
    ''' item as a child. The cost is items times connectors comparisons, repeated on every redraw.
    ''' </summary>
    Private Sub CalcChildren()
        Try
            For Each vop As vxitem In vxitems
                For Each vcon As vxconnector In vxconnectors
                    If vcon.targetnum = vop.itemno Then
                        vop.addchild(vcon.sourcenum)
                    End If
                Next
            Next
        Catch ex As Exception
            err_msg_simple("dbavx > CalcChildren", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Looks up both ends of each connector by item number. An end that matches no item comes back
    ''' as Nothing, and DrawOneConnector then skips that connector.
    ''' </summary>
    Private Sub DrawConnectors()
        Dim vcon As vxconnector
        Dim fromop As vxitem
        Dim toop As vxitem

        Try
            If vxconnectors Is Nothing Then
                Exit Sub
            End If

            For Each vcon In vxconnectors
                fromop = GetItemFromNum(vxitems, vcon.sourcenum)
                toop = GetItemFromNum(vxitems, vcon.targetnum)
                DrawOneConnector(fromop, toop, vcon)
            Next

        Catch ex As Exception
            err_msg_simple("dbavx > DrawConnectors", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' DrawConnectors passes the source item first, so here toop holds the connector's source item
    ''' and fromop its target. The line therefore starts at the target item's shape and ends at the
    ''' source item's shape, and the tail decorator sits at the target end.
    ''' </summary>
    Private Sub DrawOneConnector(ByVal toop As vxitem, ByVal fromop As vxitem, ByVal vcon As vxconnector)
        Dim sourcenode, targetnode As Node
        Try

            If toop Is Nothing Or fromop Is Nothing Then Exit Sub
            sourcenode = fromop.displayobject
            targetnode = toop.displayobject
            If sourcenode Is Nothing Or targetnode Is Nothing Then
                Exit Sub
            End If

            Dim connector2 As LineConnector = _
                New LineConnector(sourcenode.PinPoint, targetnode.PinPoint)
            connector2.LineStyle.LineColor = Color.RosyBrown
            connector2.LineStyle.LineWidth = 2
            Dim d As Decorator = connector2.TailDecorator
            With d
                .DecoratorShape = CType(3, DecoratorShape)
                .Size = New System.Drawing.SizeF(8, 8)
                .FillStyle.Color = Color.RosyBrown
                .LineStyle.LineColor = Color.RosyBrown

            End With

            'The connector will automatically be connected to the node when the nodes are moved
            sourcenode.CentralPort.TryConnect(connector2.TailEndPoint)
            targetnode.CentralPort.TryConnect(connector2.HeadEndPoint)


            'Make the connecters unmoveable
            connector2.TailEndPoint.AllowMoveX = False
            connector2.TailEndPoint.AllowMoveY = False
            connector2.HeadEndPoint.AllowMoveX = False
            connector2.HeadEndPoint.AllowMoveY = False
            diag.Model.AppendChild(connector2)

            ' Now add the connector info:
            Dim l As Label
            l = New Label
            l.FontStyle.Family = "Arial"
            l.FontStyle.Size = 8
            l.FontColorStyle.Color = Color.Black
            l.Position = CType(7, Position)
            l.HorizontalAlignment = StringAlignment.Near
            l.Orientation = CType(1, LabelOrientation)
            l.VerticalAlignment = StringAlignment.Far
            l.WrapText = False

            ' The connector's info text is trimmed and drawn as a single unwrapped label on the
            ' line.
            l.Text = vcon.info.Trim
            connector2.Labels.Add(l)

        Catch ex As Exception
            err_msg_simple("dbavx > DrawOneConnector", ex.Message, "")
        End Try
    End Sub

    Private Sub btnref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Draw_Diagram()
    End Sub
    ''' <summary>
    ''' Applies a directed tree layout with 50-unit spacing to the shapes and connectors already in
    ''' the model. That is why Draw_Diagram calls it after both drawing passes.
    ''' </summary>
    Public Sub applylayout()
        Try
            Dim dtl As Object = New DirectedTreeLayoutManager
            diag.LayoutManager = dtl
            With dtl
                .HorizontalSpacing = 50
                .VerticalSpacing = 50
                .UpdateLayout(Nothing)
            End With
            diag.Text = "This is test text"
            diag.Left = 0
        Catch ex As Exception
            err_msg_simple("dbavx > ApplyLayout", ex.Message, "")
        End Try
    End Sub

    Private Sub btnzoomin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnzoomin.Click
        zoom(0)
    End Sub
    Private Sub btnzoomout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnzoomout.Click
        zoom(1)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            zoom(2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Zoom modes are 0 in, 1 out and 2 actual size; the buttons and the menu items share them.
    ''' </summary>
    Private Sub zoom(ByVal mode As Short)
        Select Case mode
            Case 0
                diag.View.ZoomIn()
            Case 1
                diag.View.ZoomOut()
            Case 2
                diag.View.ZoomToActual()
        End Select
    End Sub

    Private Sub btnpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub comleft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comleft.Click
        Try
            ' Stepping past either end of the list raises an exception that is swallowed. set_lr
            ' disables the arrow at each end anyway.
            Me.cmbexpl.SelectedIndex = Me.cmbexpl.SelectedIndex - 1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub comright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comright.Click
        Try
            Me.cmbexpl.SelectedIndex = Me.cmbexpl.SelectedIndex + 1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbexpl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbexpl.SelectedIndexChanged
        ' A new selection always shows statement 1 of the chosen plan.
        ShowExplain(cmbexpl.Text, 1)
    End Sub


    ''' <summary>
    ''' Makes id and stmtno the current plan, computes and shows the total cost, draws the plan and
    ''' resets the step grid and tab. Every plan change, whether from the list, the arrows or the
    ''' package tab, goes through here.
    ''' </summary>
    Private Sub ShowExplain(ByVal id As String, ByVal stmtno As Integer)
        Try
            explainid = id
            explainstmtno = stmtno
            totalcost = 0
            ' For SQL Server, only the rows whose stmtid matches the selected entry are kept for
            ' cost, drawing and step details.
            If is_sqlserver Then explain_stmt_results = GetResultsForStatement(explain_results, explainid)


            'this retrieves the cost from the explain table for a specific stepno, and returns the total cost
            If showcost Then
                totalcost = get_cost(explainid, explainstmtno, explain_stmt_results)
            End If
            Dim t As String
            t = "Total Cost for query is "
            ' get_cost returns -1 for Oracle rule-based plans. This is shown as unavailable and
            ' reset to 0, so CalcStepCost and the colour thresholds start from zero.
            If totalcost = -1 Then
                lblcost.Text = t & "unavailable for Oracle RULES-based optimization"
                totalcost = 0
            ElseIf totalcost >= 0 Then
                If is_sqlserver Then
                    lblcost.Text = t & totalcost.ToString("F4")
                Else
                    lblcost.Text = t & totalcost.ToString("F2")
                End If

            End If

            'draw the plan for the selected statement
            Do_Explain(explainid, explainstmtno, explain_stmt_results, explain_qcols)
            set_lr()
            ' Setting -1 first makes the later 0 a real change, so cmbq_SelectedIndexChanged fires
            ' and reloads the step grid even when 0 was already selected.
            cmbq.SelectedIndex = -1
            If cmbq.Items.Count > 0 Then
                cmbq.SelectedIndex = 0
            End If
            tc.SelectedIndex = 0
            ' The splitter grows by one pixel on every plan shown.
            sc.SplitterDistance = sc.SplitterDistance + 1

        Catch ex As Exception
            err_msg_simple("dbavx > cmbexpl", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' For example, with 3 plans and index 2 selected, the left arrow is enabled and the right one
    ''' disabled. With a single plan, both are disabled.
    ''' </summary>
    Private Sub set_lr()
        comleft.Enabled = cmbexpl.SelectedIndex > 0
        comright.Enabled = cmbexpl.SelectedIndex < cmbexpl.Items.Count - 1

    End Sub

    ''' <summary>
    ''' Fills txtsql for the current plan. SQL Server reads the statement from the result rows. DB2
    ''' LUW runs a configured query picked by the radio buttons. Other types look the statement up
    ''' in SQL history by explain id. Errors go to a shared message through On Error.
    ''' </summary>
    Private Sub get_sql(ByRef explainid As String, ByVal stmtno As Integer, ByVal results As Collection)
        On Error GoTo err1

        Dim s As String = ""
        Dim sonly As Integer 'determines if we are going to produce a full sql or explain steps only
        txtsql.Text = ""

        If is_sqlserver Then
            s = get_sql_sqlserver(results)
        Else
            If explainid = "" Then
                'means there are no data - maybe failed earlier or an error from the optimiser
                Exit Sub
            End If
            If db.aqt_type = "D" Then
                If rb2.Checked Then
                    ' rb2 picks the remarks query and rb1 the SQL query; otherwise the
                    ' optimised-SQL query is used. A query number of 0, or a query with empty
                    ' text, leaves the box empty.
                    sonly = db.db_group.explainremarks
                Else
                    If rb1.Checked Then
                        sonly = db.db_group.explainsql
                    Else
                        sonly = db.db_group.explainsqlopt
                    End If
                End If
                If sonly > 0 Then
                    s = Get_System_Query(db, sonly).Text
                End If
                If s = "" Then
                    Exit Sub
                End If
                s = explain_replace_sql_parms(db, s, explainid, stmtno, db2390_plan_schema)
                ' The query result lands in the shared query_results array, and only the first
                ' cell of the first row is shown.
                disp_colinfo_array_new(db, s, stat, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
                If query_results_rows > 0 Then
                    s = query_results(1, 1)
                Else
                    s = ""
                End If
            Else
                ' If the plan is the most recently explained history entry, its SQL is taken
                ' directly instead of being searched for in the history.
                If explainid = SQLHistory.expl Then
                    s = SQLHistory.sqltext
                Else
                    s = history_get_sql_with_explainid(explainid)
                End If
            End If
        End If
        txtsql.Text = s
        Exit Sub

err1:
        err_msg_simple("dbavx > get_sql", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Returns stmttext from the first result row. It returns "" when there are no rows, when the
    ''' stmttext column is missing, or when reading fails.
    ''' </summary>
    Private Function get_sql_sqlserver(ByVal results As Collection) As String
        Dim s As String = ""
        Try
            If results.Count > 0 Then
                Dim stmtcol As Short = GetColNo(explain_qcols, "stmttext")
                If stmtcol > 0 Then
                    Dim row As Collection
                    row = results(1)
                    s = row(stmtcol)
                    Return s
                End If
            End If
        Catch ex As Exception
        End Try
        Return s
    End Function

    ''' <summary>
    ''' rb0 and rb1 show SQL read-only. rb2 makes the box editable and enables btncomm, which writes
    ''' the edited text back as the plan's remarks.
    ''' </summary>
    Private Sub rb0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb0.CheckedChanged
        Me.txtsql.ReadOnly = True
        Me.btncomm.Enabled = False
        get_sql(explainid, explainstmtno, Nothing)
    End Sub

    Private Sub rb1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1.CheckedChanged
        Me.txtsql.ReadOnly = True
        Me.btncomm.Enabled = False
        get_sql(explainid, explainstmtno, Nothing)
    End Sub

    Private Sub rb2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2.CheckedChanged
        Me.txtsql.ReadOnly = False
        Me.btncomm.Enabled = True
        get_sql(explainid, explainstmtno, Nothing)
    End Sub

    Private Sub btnzoomsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Records the choice and reloads the detail grid for the selected node, if any, then makes the
    ''' first row current. The inner Try ignores the case where the grid has no rows.
    ''' </summary>
    Private Sub cmbq_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbq.SelectedIndexChanged
        Try
            optexplq = cmbq.SelectedIndex
            QueryExplainTables(explainid, selected_item, 0, explainstmtno)
            Try
                If xgex.DataRows.Count > 0 Then xgex.CurrentRow = xgex.DataRows.Item(0)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            err_msg_simple("dbavx > cmbq", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills xgex with one of three things: the most expensive steps; the rows of a configured
    ''' explain query with step, statement and object placeholders filled in; or the in-memory
    ''' result rows. A query number passed by a node click overrides the cmbq choice. Columns are
    ''' rebuilt only when the query changes, or when the grid has none.
    ''' </summary>
    Private Sub QueryExplainTables(ByRef id As String, ByVal vitem As vxitem, Optional ByVal passed_query As Short = 0, Optional ByVal stepno As Integer = 0)
        'Runs a query based on total cost or step number
        On Error GoTo fail
        Dim s As String
        Dim msg As String
        Dim doneone As Boolean
        Dim first_we_are_displaying As Boolean
        Dim c As Collection = Nothing
        Dim rows As Collection
        Dim query_number As Short
        Dim tags As New Collection
        Dim coltype As String
        Dim nrows As Integer
        Dim colno As Short
        Dim explainnodeid As Integer

        s = ""
        msg = ""
        doneone = False
        query_number = 0
        ' ShowExplain sets cmbq to -1 briefly, and nothing is loaded for that intermediate state.
        If optexplq < 0 Then Exit Sub
        If vitem Is Nothing = False Then
            ' An object node reports its parent step, so queries keyed by <stepno> target the step
            ' that uses the object.
            If vitem.isobject And vitem.object_parent > 0 Then
                explainnodeid = vitem.object_parent
            Else
                explainnodeid = vitem.itemno
            End If
        End If

        ' Both expensive-step views use the same columns, so index 1 is folded into 0 for the
        ' layout check. For example, switching between "Most Expensive Steps" and "All Steps"
        ' keeps the columns, while moving to a configured query rebuilds them.
        Dim cq As Integer = optexplq
        If cq = 1 Then
            cq = 0
        End If
        If passed_query > 0 Then cq = passed_query

        If grid_being_displayed <> cq Then
            first_we_are_displaying = True
            grid_being_displayed = cq
        End If

        If xgex.Columns.Count = 0 Then
            first_we_are_displaying = True
        End If


        grid_add_column_manager_row(xgex)
        ' Rows are always cleared; columns only when the layout changes.
        xgex.DataRows.Clear()
        If first_we_are_displaying = True Then
            xgex.Columns.Clear()
        End If

        xgex.BorderStyle = BorderStyle.FixedSingle
        xgex.ScrollBars = CType(0, Xceed.Grid.GridScrollBars)
        If passed_query <> 0 Then
            query_number = passed_query
        Else

            If optexplq = 0 Then
                ' The top 5 steps by step cost, or up to 1000 for "All Steps".
                Load_Expensive_Steps(5, first_we_are_displaying)
                GoTo Leavesub
            End If

            If optexplq = 1 Then
                Load_Expensive_Steps(1000, first_we_are_displaying)
                GoTo Leavesub
            End If
            If Not has_explain_results Then
                ' cmbq index 2 maps to the first configured query (2 - 1 = 1), matching the order
                ' used in setup_cmbq.
                query_number = db.db_group.expl_queries(optexplq - 1)
            End If
        End If

        ' Result-based databases never run SQL here. They show the current statement's in-memory
        ' rows, described by the caller's column list.
        If has_explain_results Then
            rows = explain_stmt_results
            c = explain_qcols
        Else
            s = Get_System_Query_Text(db, query_number)
            ' Placeholders are replaced case-insensitively. Object placeholders are filled only
            ' when a node is selected; otherwise they stay in the text as written.
            s = Replace(s, "<stepno>", explainnodeid, , , CompareMethod.Text)
            s = Replace(s, "<stmtno>", stepno, , , CompareMethod.Text)
            If vitem Is Nothing = False Then
                s = Replace(s, "<objschema>", vitem.object_schema, , , CompareMethod.Text)
                s = Replace(s, "<objname>", vitem.object_name, , , CompareMethod.Text)
                s = Replace(s, "<qblockno>", vitem.qblockno, , , CompareMethod.Text)
                s = Replace(s, "<planno>", vitem.planno, , , CompareMethod.Text)
            End If
            s = explain_replace_sql_parms(db, s, id, stepno, db2390_plan_schema)

            rows = disp_colinfo_collection(db, s, stat, Nothing, nrows, colno, doneone, True, c, errmsg, False, Nothing)
            ' doneone false means the query did not run. The shared errmsg is shown, and the grid
            ' is left with no rows.
            If Not doneone Then
                stat.Text = errmsg
                Exit Sub
            End If
        End If


        ' A single row is shown transposed, one grid row per result column, named by position from
        ' c. For example, a 3-column result gives 3 Column/Value rows.
        If rows.Count = 1 Then
            If first_we_are_displaying Then
                grid_addcol(xgex, "Column", "C")
                grid_addcol(xgex, "Value (Double-click cell for full value)", "C")
            End If
            Dim r As Collection = rows(1)
            Dim fin As Short = r.Count
            Dim row As Xceed.Grid.DataRow
            For ctr As Short = 1 To fin
                row = xgex.DataRows.AddNew
                row.Cells(0).Value = CType(c(ctr), aqtcolinfo).colname
                row.Cells(1).Value = r.Item(ctr)
                row.EndEdit()
            Next
        Else
            'create all the required columns - appropriately formatted!
            If c Is Nothing Then
                coltype = "C"
                If first_we_are_displaying Then grid_addcol(xgex, "Info", coltype)
                tags.Add(coltype)
            Else
                Dim colinfo As aqtcolinfo
                For Each colinfo In c
                    coltype = col_type2(colinfo.coltype)
                    If first_we_are_displaying Then grid_addcol(xgex, colinfo.colname, coltype)
                    tags.Add(coltype)
                Next
            End If

            'now add all data to the grid
            Dim rs As Collection
            For Each rs In rows
                Dim row As Xceed.Grid.DataRow
                row = xgex.DataRows.AddNew
                nrows = rs.Count
                For ctr As Short = 1 To nrows
                    Dim cell As Xceed.Grid.Cell
                    cell = row.Cells(ctr - 1)
                    grid_set_cell_value(cell, rs.Item(ctr), tags.Item(ctr).tolower)
                Next
                row.EndEdit()
            Next
        End If

Leavesub:
        If Len(msg) > 0 Then
            stat.Text = msg
        End If
        ' Widths are recomputed only when the columns were rebuilt, so widths the user adjusted
        ' survive refreshes of the same query.
        If first_we_are_displaying Then
            GridSetColWidth(xgex, 600, False, -1, False, Nothing)
        End If

        GridApplyStyle(xgex, "", "AQT1")
        Exit Sub

fail:
        err_msg_simple("dbavx > QueryExplainTables", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Finds the first in-memory row whose nodeid equals stepno, comparing with Val, and shows it
    ''' transposed with names from explain_qcols. The grid is left empty when there is no nodeid
    ''' column or no matching row.
    ''' </summary>
    Private Sub ShowExplainStep(ByVal stepno As Short)
        'this displays the explain stmt for the step no
        On Error GoTo err1
        Dim ctr As Short
        Dim qc As New Collection
        Dim rs As Collection = Nothing
        Dim nrows As Integer
        Dim noders As Collection
        Dim node_col As Short


        grid_add_column_manager_row(xgex)
        xgex.DataRows.Clear()
        xgex.Columns.Clear()
        xgex.BorderStyle = BorderStyle.FixedSingle

        node_col = GetColNo(explain_qcols, "nodeid")
        If node_col = 0 Then
            Exit Sub
        End If
        For Each noders In explain_stmt_results
            If Val(noders(node_col)) = stepno Then
                rs = noders
                Exit For
            End If
        Next
        If rs Is Nothing Then Exit Sub
        'create all the required columns - appropriately formatted!
        grid_addcol(xgex, "Column", "C")
        grid_addcol(xgex, "Value (Double-click cell for full value)", "C")

        'now add all data to the grid
        Dim row As Xceed.Grid.DataRow
        nrows = rs.Count
        For ctr = 1 To nrows
            row = xgex.DataRows.AddNew
            row.Cells(0).Value = CType(explain_qcols(ctr), aqtcolinfo).colname
            row.Cells(1).Value = rs.Item(ctr)
            row.EndEdit()
        Next

        GridSetColWidth(xgex, 600, False, -1, False, Nothing)
        GridApplyStyle(xgex, "", "AQT1")
        Exit Sub

err1:
        err_msg_simple("dbavx > ShowExplainStep", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Shows the PostgreSQL step from the parsed node's fields rather than from raw result rows. A
    ''' column manager row is added only while the grid has no fixed header rows, so repeated clicks
    ''' do not stack headers.
    ''' </summary>
    Private Sub ShowExplainStep_Postgres(ByRef stepno As Short)
        'this displays the explain stmt for the step no
        On Error GoTo err1
        Dim qc As New Collection
        Dim found_node As vxitem = Nothing
        Dim cmgr As Xceed.Grid.ColumnManagerRow

        If xgex.FixedHeaderRows.Count = 0 Then
            cmgr = New Xceed.Grid.ColumnManagerRow
            xgex.FixedHeaderRows.Add(cmgr)
        End If

        xgex.DataRows.Clear()
        xgex.Columns.Clear()
        xgex.BorderStyle = BorderStyle.FixedSingle

        For Each n As vxitem In vxitems
            If n.itemno = stepno Then
                found_node = n
                Exit For
            End If
        Next
        If found_node Is Nothing Then Exit Sub
        'create all the required columns - appropriately formatted!
        grid_addcol(xgex, "Column", "C")
        grid_addcol(xgex, "Value (Double-click cell for full value)", "C")

        'now add all data to the grid
        Grid_addrow(xgex, "Step", found_node.itemno)
        Grid_addrow(xgex, "Cost", found_node.stepcost.ToString("F4"))
        Grid_addrow(xgex, "Operation", found_node.itemtype)
        Grid_addrow(xgex, "Rows", found_node.numrows)
        Grid_addrow(xgex, "Info1", found_node.info1)
        Grid_addrow(xgex, "Info2", found_node.info2)

        GridSetColWidth(xgex, 600, False, -1, False, Nothing)
        GridApplyStyle(xgex, "", "AQT1")
        Exit Sub

err1:
        err_msg_simple("dbavx > ShowExplainStep", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Adds one Column/Value row; the grid must already have at least two columns.
    ''' </summary>
    Private Sub Grid_addrow(xg As Xceed.Grid.GridControl, Colname As String, colval As String)
        Dim row As Xceed.Grid.DataRow
        row = xg.DataRows.AddNew
        row.Cells(0).Value = Colname
        row.Cells(1).Value = colval
        row.EndEdit()
    End Sub

    ''' <summary>
    ''' Picks numitems steps by repeated selection: each pass takes the highest step cost not
    ''' already in q. For example, step costs 10, 40 and 25 with numitems 5 give q = 40, 25, 10, and
    ''' the remaining passes add nothing. Steps costing 0 or less are never listed, because a pick
    ''' needs a cost strictly above the starting maxcost of 0.
    ''' </summary>
    Private Sub Load_Expensive_Steps(ByVal numitems As Integer, ByVal redo_grid As Boolean)
        Dim ctr As Integer
        Dim maxcost As Single
        Dim vco As vxitem = Nothing
        Dim q As New Collection
        Dim tags As New Collection

        Try
            If vxitems Is Nothing Then Exit Sub
            For ctr = 1 To numitems
                maxcost = 0
                vco = Nothing
                For Each vxitem As vxitem In vxitems
                    For Each qitem As vxitem In q
                        ' An item already in q jumps to candidate_found, which skips its cost
                        ' test.
                        If Equals(vxitem, qitem) Then
                            GoTo candidate_found
                        End If
                    Next
                    If vxitem.stepcost > maxcost Then
                        maxcost = vxitem.stepcost
                        vco = vxitem
                    End If
candidate_found:
                Next
                If vco Is Nothing = False Then q.Add(vco)
            Next
            If redo_grid Then
                ' On z/OS, step ids are composite text, so the Step column is untyped there and
                ' numeric elsewhere.
                grid_addcol(xgex, "Step", IIf(is_db2Z, "", "N"))
                grid_addcol(xgex, "Function", "C")
                grid_addcol(xgex, "Tot Cost", "N")
                grid_addcol(xgex, "IO Cost", "N")
                grid_addcol(xgex, "CPU Cost", "N")
                If is_db2 Then
                    ' DB2 LUW costs are shown with four decimals in the Tot Cost and IO Cost
                    ' columns.
                    CType(xgex.Columns(2), Xceed.Grid.Column).FormatSpecifier = "F4"
                    CType(xgex.Columns(3), Xceed.Grid.Column).FormatSpecifier = "F4"
                End If

            End If
            'now add all data to the grid
            For Each vxitem As vxitem In q
                If vxitem Is Nothing = False Then
                    Dim row As Xceed.Grid.DataRow
                    row = xgex.DataRows.AddNew
                    If is_db2Z Then
                        row.Cells(0).Value = vxitem.Get_Stepid(is_db2Z)
                    Else
                        row.Cells(0).Value = CDec(vxitem.itemno)
                    End If
                    row.Cells(1).Value = vxitem.itemtype
                    row.Cells(2).Value = CDec(vxitem.stepcost)
                    row.Cells(3).Value = CDec(vxitem.stepiocost)
                    row.Cells(4).Value = CDec(vxitem.stepcpucost)
                    row.EndEdit()
                End If
            Next
            If redo_grid Then GridSetColWidth(xgex, 200, False, -1, False, Nothing)
            GridApplyStyle(xgex, "", "AQT1")


        Catch ex As Exception
            maxcost = maxcost
        End Try
    End Sub

    Private Sub btnformat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnformat.Click
        Dim d As String = ""
        txtsql.Text = format_sql(db, txtsql.Text, d, False, False)
    End Sub

    ''' <summary>
    ''' Runs the database group's remarks-update query, with the edited box text as &lt;remarks&gt;
    ''' and the plan placeholders filled in. A query number of 0, or empty query text, does nothing.
    ''' An empty message from SQLExecD counts as success and flashes the button.
    ''' </summary>
    Private Sub btncomm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncomm.Click
        Dim s, msg As String
        Dim qno As Integer
        s = ""
        Try

            qno = db.db_group.explainremarksupd
            If qno > 0 Then
                s = Get_System_Query(db, qno).text
            End If
            If s = "" Then Exit Sub

            ' Single quotes are removed from the remarks before they are substituted into the
            ' update text.
            s = Replace(s, "<remarks>", Replace(txtsql.Text, "'", ""))
            s = explain_replace_sql_parms(db, s, explainid, explainstmtno, db2390_plan_schema)
            msg = SQLExecD(db, s, True, "", True, True, Nothing, 0, Nothing)
            If msg <> "" Then
                stat.Text = "Error updating comments" & vbCrLf & msg
            Else
                flash_caption(btncomm)
            End If

        Catch ex As Exception
            err_msg_simple("dbavx > btncomm", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' SQL Server reads the first row's subtree cost. PostgreSQL reads the JSON plan text from the
    ''' first column of the first row. The other types query their explain tables for the plan and
    ''' statement.
    ''' </summary>
    Private Function get_cost(ByRef id As String, ByVal stmtno As Integer, ByVal results As Collection) As Single
        'this needs to account for each type of database
        If is_sqlserver Then
            Return get_cost_sqlserver(results)
        ElseIf is_postgres Then
            Dim qecol As Collection = results(1)
            Dim qjson As String = qecol(1)
            Return get_cost_postgres(qjson)
        Else
            Return get_explain_cost(db, id, stmtno, db2390_plan_schema, stat)
        End If
    End Function


    ''' <summary>
    ''' Uses totalsubtreecost from the first row; for example, "0.0328" gives 0.0328. It returns 0
    ''' when there are no rows or no such column.
    ''' </summary>
    Private Function get_cost_sqlserver(ByVal results As Collection) As Single
        get_cost_sqlserver = 0
        If results.Count > 0 Then
            Dim qecol As Collection = results(1)
            Dim stepcolno As Short = GetColNo(explain_qcols, "totalsubtreecost")
            If stepcolno > 0 Then
                get_cost_sqlserver = Val(qecol(stepcolno))
            Else
                Exit Function
            End If
        Else
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Deletes the current plan, then removes its entry from the list.
    ''' </summary>
    Private Sub btndelone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndelone.Click
        Try
            DelPlans(True)
            Dim ix As Integer = cmbexpl.SelectedIndex
            If ix >= 0 Then
                cmbexpl.Items.RemoveAt(ix)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes plans with delone False, then removes every list entry whose text differs from the
    ''' selected one. It walks backwards so that each removal does not shift the indexes still to be
    ''' visited.
    ''' </summary>
    Private Sub btndealall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndealall.Click
        Try
            DelPlans(False)
            Dim i As Integer
            Dim s As String
            s = cmbexpl.SelectedItem
            For i = cmbexpl.Items.Count - 1 To 0 Step -1
                If cmbexpl.Items(i) <> s Then
                    cmbexpl.Items.RemoveAt(i)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when del_explain reports success; the status bar shows the outcome either
    ''' way.
    ''' </summary>
    Private Function DelPlans(ByVal delone As Boolean) As Boolean
        Dim msg As String = ""

        DelPlans = False
        Try
            If del_explain(db, explainid, explainstmtno, delone, db2390_plan_schema, msg) = True Then
                stat.Text = "Plan(s) deleted"
                DelPlans = True
            Else
                stat.Text = "Error deleting plans " & msg
            End If
        Catch ex As Exception
            err_msg_simple("dbavx > DelPlans", ex.Message, "")
        End Try
    End Function

    Private Sub menprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menprint.Click
        Try
            Dim printdoc As Syncfusion.Windows.Forms.Diagram.DiagramPrintDocument = diag.CreatePrintDocument()
            printdoc.DocumentName = "Explain Plan for " & explainid
            Dim pd As System.Windows.Forms.PrintDialog = New System.Windows.Forms.PrintDialog()
            With pd
                .Document = printdoc
                .AllowSomePages = True
                .AllowCurrentPage = True
            End With
            If pd.ShowDialog(Me) <> DialogResult.OK Then
                Exit Sub
            End If
            printdoc.Print()
        Catch ex As Exception
            err_msg_simple("dbavx > Print", ex.Message, "")
        End Try
    End Sub


    Private Sub menprintprev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menprintprev.Click
        Try
            Dim printdoc As Syncfusion.Windows.Forms.Diagram.DiagramPrintDocument = diag.CreatePrintDocument()
            ' The dialog and the print document are disposed after the preview closes.
            printdoc.DocumentName = "Explain Plan for " & explainid
            Dim pd As System.Windows.Forms.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
            pd.Document = printdoc
            pd.ShowDialog(Me)
            pd.Dispose()
            printdoc.Dispose()
        Catch ex As Exception
            err_msg_simple("dbavx > PrintPrev", ex.Message, "")
        End Try

    End Sub

    Private Sub menzoomin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menzoomin.Click
        zoom(0)
    End Sub

    Private Sub menzoomout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menzoomout.Click
        zoom(1)
    End Sub

    Private Sub menzoomnormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menzoomnormal.Click
        zoom(2)
    End Sub

    ''' <summary>
    ''' A clicked shape's Tag leads back to its vxitem, which becomes selected_item. If the group
    ''' has a step or object query configured, the grid is filled from it. For result-based
    ''' databases, the in-memory step view then rebuilds the grid and replaces that output.
    ''' </summary>
    Private Sub diag_NodeClick(e As Syncfusion.Windows.Forms.Diagram.NodeMouseEventArgs)
        'handles when users click on diagram node: shows the details of the step or object

        Try
            Dim node As Node = e.Node,
                fp As FilledPath,
                l As vxitem

            If TypeOf (node) Is FilledPath Then
                fp = node
                l = fp.Tag
                If Not l Is Nothing Then
                    selected_item = l
                    Dim explain_stepno As Integer
                    ' Object nodes use the group's object query when one is configured; otherwise
                    ' the step query is used for both kinds.
                    If l.isobject And db.db_group.explainobj > 0 Then
                        explain_stepno = db.db_group.explainobj
                    Else
                        explain_stepno = db.db_group.explainstep
                    End If
                    If explain_stepno > 0 Then
                        QueryExplainTables(explainid, l, explain_stepno, explainstmtno)
                        If l.isobject Then
                            cmbq.Text = "Object Details"
                        Else
                            cmbq.Text = "Details of step"
                        End If

                    End If
                    If has_explain_results Then
                        If is_postgres Then
                            ShowExplainStep_Postgres(l.itemno)
                        Else
                            ShowExplainStep(l.itemno)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbavx > diag_NodeClick", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the full cell text in a message box and writes the returned text back into the cell.
    ''' </summary>
    Private Sub xgex_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgex.MouseDoubleClick
        Try
            If xgex.CurrentCell Is Nothing = False Then
                Dim cell As Xceed.Grid.Cell = xgex.CurrentCell
                Dim t As String = cell.Value
                msg_box(t, Me, "Value", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
                cell.Value = t
            End If

        Catch ex As Exception
        End Try
    End Sub


    Private Sub stat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stat.TextChanged
        set_toolstrip_color(stat)
    End Sub

    Private Sub menexport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexport.Click
        Dim fname, s As String
        Dim b As Image
        Try
            ' The suggested name is explain.jpg in the application folder. An empty name from the
            ' save dialog means the user cancelled.
            fname = appdir & "\" & "explain" & ".jpg"
            s = "jpg files (*.jpg)|*.jpg"
            fname = get_save_file_name(fname, s, 1, "", "", True)
            If fname = "" Then Exit Sub

            b = diag.ExportDiagramAsImage(True)
            Using b
                b.Save(fname, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        Catch ex As Exception
            err_msg_simple("dbavx > export", ex.Message, "")
        End Try

    End Sub

    Private Sub menpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menpan.Click
        Try
            ' The pan tool is created once and then toggled on and off, with the menu check mark
            ' tracking its state.
            If pantool Is Nothing Then
                pantool = New PanTool(diag.Controller)
            End If

            If menpan.Checked Then
                diag.Controller.DeactivateTool(pantool)
                menpan.Checked = False
            Else
                diag.Controller.ActivateTool(pantool)
                menpan.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menhelp.Click
        show_help(2270, Me)
    End Sub

    ''' <summary>
    ''' Returns the rows whose stmtid equals stmtno. For example, rows with stmtid 1, 1, 2 and
    ''' stmtno 2 give one row. The result is an empty collection when there is no stmtid column.
    ''' </summary>
    Private Function GetResultsForStatement(ByVal explain_results As Collection, ByVal stmtno As Short) As Collection
        Dim allstmts As Collection = New Collection
        Try
            Dim stmtcol As Short
            stmtcol = GetColNo(explain_qcols, "stmtid")
            If stmtcol = 0 Then Return allstmts
            For Each collresults As Collection In explain_results
                If collresults(stmtcol) = stmtno Then
                    allstmts.Add(collresults)
                End If
            Next
        Catch ex As Exception
        End Try
        Return allstmts
    End Function

    ''' <summary>
    ''' Adds an entry each time stmtid differs from the previous row, so it expects rows grouped by
    ''' statement. For example, ids 1, 1, 2, 2 give entries 1 and 2, while 1, 2, 1 would list 1
    ''' twice. The box is then set to statement "1".
    ''' </summary>
    Private Sub LoadSQLServerStmts(ByVal explain_results As Collection, ByVal cmb As ComboBox)
        Try
            Dim stmtcol As Short
            Dim latest_val As String
            stmtcol = GetColNo(explain_qcols, "stmtid")
            latest_val = ""
            If stmtcol = 0 Then Exit Sub
            For Each collresults As Collection In explain_results
                If latest_val <> collresults(stmtcol) Then
                    latest_val = collresults(stmtcol)
                    cmb.Items.Add(latest_val)
                End If
            Next
            cmb.Text = "1"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgpack_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgpack.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgpack.CurrentRow
            If dr Is Nothing Then Exit Sub
            ' The last cell of the package row is shown in full in txtpack.
            Me.txtpack.Text = dr.Cells(dr.Cells.Count - 1).Value
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Makes the chosen package row's plan current and draws it through the usual ShowExplain path.
    ''' </summary>
    Private Sub btnexplpack_Click(sender As Object, e As EventArgs) Handles btnexplpack.Click
        Try
            Dim dr As Xceed.Grid.DataRow = xgpack.CurrentRow
            If dr Is Nothing Then Exit Sub
            SetPackageExplainId(dr)
            ShowExplain(explainid, explainstmtno)
        Catch ex As Exception
            err_msg_simple("dbavx > btnexplpack", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the chosen row's single plan, then reloads the package list.
    ''' </summary>
    Private Sub btndelexpl_Click(sender As Object, e As EventArgs) Handles btndelexpl.Click
        Try
            Dim dr As Xceed.Grid.DataRow = xgpack.CurrentRow
            If dr Is Nothing Then Exit Sub
            SetPackageExplainId(dr)
            DelPlans(True)
            load_pack(db, xgpack, "", stat, Nothing)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Cell 0 holds the plan id and cell 5 the statement number, which is converted with Val.
    ''' </summary>
    Private Sub SetPackageExplainId(dr As Xceed.Grid.DataRow)
        explainid = dr.Cells(0).Value
        Dim s As String = dr.Cells(5).Value
        If IsNumeric(explainstmtno) Then
            explainstmtno = Val(s)
        Else
            explainstmtno = 0
        End If

    End Sub

    Private Sub tc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tc.SelectedIndexChanged
        ' The plan selector is shown only on the first two tabs, and only for types that have a
        ' plan list or are SQL Server.
        Panel1.Visible = tc.SelectedIndex < 2 And (has_plan_list Or is_sqlserver)
    End Sub

    Private Sub btnrefpack_Click(sender As Object, e As EventArgs) Handles btnrefpack.Click
        load_pack(db, xgpack, "", stat, Nothing)
    End Sub

    ''' <summary>
    ''' Expands or collapses each top-level group of the package grid, and its subgroups when asked.
    ''' </summary>
    Private Sub GroupExpandCollapse(collapse As Boolean, Optional ApplyToSubGroups As Boolean = False)
        For Each g As Xceed.Grid.Group In Me.xgpack.Groups()
            If collapse Then
                g.Collapse()
            Else
                g.Expand()
            End If
            If ApplyToSubGroups Then
                GroupExpandCollapseAll(g, collapse)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recurses through every nested group level.
    ''' </summary>
    Public Sub GroupExpandCollapseAll(g As Xceed.Grid.Group, collapse As Boolean)
        Try
            For Each sg As Xceed.Grid.Group In g.Groups()
                If collapse Then
                    sg.Collapse()
                Else
                    sg.Expand()
                End If
                GroupExpandCollapseAll(sg, collapse)
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub tspack_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tspack.ItemClicked
        Dim s As String = e.ClickedItem.Tag
        Select Case s
            Case "expand"
                GroupExpandCollapse(False, True)
            Case "collapse"
                GroupExpandCollapse(True, True)
        End Select
    End Sub

    Private Sub xgpack_GroupingUpdated(sender As Object, e As EventArgs) Handles xgpack.GroupingUpdated
        Try
            ' The expand/collapse toolbar is only enabled while the package grid is grouped.
            Me.tspack.Enabled = Me.xgpack.Groups.Count > 0
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btndelpack_Click(sender As Object, e As EventArgs) Handles btndelpack.Click
        Try
            Dim dr As Xceed.Grid.DataRow = xgpack.CurrentRow
            Dim plan_schema, packagename As String
            Dim s As String = ""
            If dr Is Nothing Then Exit Sub
            ' Cells 1 and 2 hold the package's schema and name, which are used to delete all of
            ' its explain entries.
            plan_schema = dr.Cells(1).Value
            packagename = dr.Cells(2).Value
            If del_explain_pack(db, plan_schema, packagename, db2390_plan_schema, s) Then
                stat.Text = "All entries for package have been deleted"
            Else
                stat.Text = "Error deleting entries for package " & s
            End If
            load_pack(db, xgpack, "", stat, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menclose_Click(sender As Object, e As EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Private Sub dbavisexplain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Saves the window and splitter positions under the same ids that the Load handler
            ' restores.
            window_savepos_simple(Me, 3, 41, False, sc.SplitterDistance, sc2.SplitterDistance)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Builds a column description for each displayable grid column, using its Tag or deriving one
    ''' from its title and type. It shows the export dialog and, if confirmed, exports the grid rows
    ''' under the name shown in cmbq.
    ''' </summary>
    Private Sub menexpgrid_Click(sender As Object, e As EventArgs) Handles menexpgrid.Click
        Try
            Dim col As Xceed.Grid.Column
            Dim appendrows As Boolean = False
            Dim cid, dir As String
            Dim sheetNum, exprow, expcol As Short
            Dim colinfo As aqtcolinfo
            Dim qcols As Collection = New Collection
            exprow = 0
            expcol = 0
            Dim q As AQTQuery = Nothing
            sheetNum = 0
            For ctr As Short = 1 To xgex.Columns.DisplayableColumnCount
                col = xgex.Columns.GetColumnAtDisplayableIndex(ctr - 1)
                colinfo = col.Tag
                If colinfo Is Nothing Then
                    colinfo = New aqtcolinfo
                    colinfo.colname = col.Title
                    'get the column type
                    Select Case grid_get_coltype(col)
                        Case "s", "p"
                            colinfo.coltype = 1
                        Case "b"
                            colinfo.coltype = -2
                        Case "d"
                            colinfo.coltype = 9
                        Case Else
                            colinfo.coltype = 2
                    End Select
                End If

                ' Hidden columns are left out of the export, though the loop walks every
                ' displayable column.
                If col.Visible Then
                    qcols.Add(colinfo)
                End If

            Next

            If eo Is Nothing Then eo = New ModExport.export_options_type(False)
            eo.sheetname = cmbq.Text
            Dim dbg As New dbaoutput
            cid = cmbq.Text
            dir = ""

            dbg.db = db
            dbg.sql = dir
            dbg.Tname = cid
            dbg.queryname = cmbq.Text
            dbg.numcols = xgex.Columns.DisplayableColumnCount
            dbg.export_options = eo

            sheetNum = 0
            dbg.sql = ""
            dbg.querycols = qcols
            dbg.CalledFromAddJob = False

            dbg.ShowDialog()
            ' flag1 is a shared flag read after the dialog closes; when it is False the export
            ' stops.
            If Not flag1 Then
                Exit Sub
            End If
            abort = False

            ModExport.get_data_file(eo, db, Nothing, qcols, appendrows, xgex.DataRows.Count, stat, Nothing, "F", dir, cmbq.Text, cid, xgex, Nothing, Nothing, False, Nothing)
            ModExport.get_data_file_msg(eo)
            If export_result <> "" Then
                stat.Text = export_result
            End If

        Catch ex As Exception
            err_msg_simple("menexport_Click", ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the SQL from txtsql to a temp file and builds a batch file from the group's advisor
    ''' template, or a default one. It runs the batch, waits for it, then opens the output file. It
    ''' refuses to run when a user id is set and saving passwords is disabled.
    ''' </summary>
    Private Sub RunIndexAdvisor()
        Dim cmd As String
        Dim options As String
        Dim d As AQTDBGroup
        d = db.db_group
        Try

            Dim commandfname As String = wintempdir & "aqtdb2.bat"
            Dim infile As String = wintempdir & "aqtdb2.sql"
            Dim outfile As String = wintempdir & "aqtout.txt"
            ' The old output file is deleted only when a batch file from an earlier run is still
            ' present.
            If fileexists(commandfname, True) Then
                DeleteFile(outfile)
            End If
            'the advisor needs the password, which may not be used when saving passwords is disabled
            If db.uid <> "" Then
                If opt.disable_save_pwd.value Then
                    MsgBox("For security reasons, this function can not be run")
                    Exit Sub
                End If
            End If


            Dim s As String = txtsql.Text.Trim
            If s = "" Then
                MsgBox("Unable to determine SQL")
                Exit Sub
            End If
            cmd = "rem Running DB2 Index Advisor" & vbCrLf & _
            "echo off" & vbCrLf
            options = d.db2advis
            If options = "" Then
                options = "db2advis -d <dbname> [-a <uid>/<pwd>] {-n SYSTOOLS} -i <infile> > <outfile>"
            End If
            cmd = cmd & replace_dbparms(options, infile, outfile, "", "", "")

            ' The statement is written with a terminating ";".
            save_file(infile, s & ";", False, True, False, False, False, False)
            cmd = cmd & vbCrLf & _
                "echo Finished... hit enter to see the results" & vbCrLf & _
                "pause"
            save_file(commandfname, cmd, False, True, False, False, False, False)
            If RunCommandFile(commandfname) Then
                edit_file(outfile, Nothing)
            End If
            If fileexists(commandfname, True) Then DeleteFile(commandfname)

        Catch ex As Exception
            MsgBox("Error during processing" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Text in the first [ ] pair is dropped when the database has no password, and text in the
    ''' first { } pair is dropped when explain tables exist; otherwise only the brackets are
    ''' removed. For example, the default template with no password and existing tables reduces to
    ''' "db2advis -d &lt;dbname&gt; -i &lt;infile&gt; &gt; &lt;outfile&gt;" before the placeholders
    ''' are filled.
    ''' </summary>
    Private Function replace_dbparms(ByVal s As String, ByRef infile As String, ByRef outfile As String, ByRef timestamp As String, ByRef expschema As String, ByRef expsource As String) As String
        Dim i, j As Short
        Try
            If db.pwd = "" Then
                'means no pwd, we remove the optional parm
                i = InStr(s, "[")
                If i > 0 Then
                    j = InStr(i, s, "]")
                    If j > 0 Then
                        s = Microsoft.VisualBasic.Left(s, i - 1) & Mid(s, j + 1)
                    End If
                End If
            End If
            s = Replace(s, "[", "")
            s = Replace(s, "]", "")

            If db.ExplainTablesExist Then
                i = InStr(s, "{")
                If i > 0 Then
                    j = InStr(i, s, "}")
                    If j > 0 Then
                        s = Microsoft.VisualBasic.Left(s, i - 1) & Mid(s, j + 1)
                    End If
                End If
            End If
            s = Replace(s, "{", "")
            s = Replace(s, "}", "")


            s = Replace(s, "<dbname>", get_db2_alias(db))
            s = Replace(s, "<uid>", db.uid)
            s = Replace(s, "<pwd>", db.pwd)
            s = Replace(s, "<infile>", infile)
            s = Replace(s, "<outfile>", outfile)
            s = Replace(s, "<user>", db.dbms_user)
            s = Replace(s, "<timestamp>", timestamp)
            s = Replace(s, "<expsource>", expsource)
            s = Replace(s, "<expschema>", expschema)
            Return s
        Catch ex As Exception
            err_msg_simple("dbaexlp > replace_dbparms", ex.Message, "")
            Return ""
        End Try
    End Function

    Private Sub menind_Click(sender As Object, e As EventArgs) Handles menind.Click
        RunIndexAdvisor()
    End Sub

    Private Sub menformat_Click(sender As Object, e As EventArgs) Handles menformat.Click
        RunDb2PlanFormatter()
    End Sub

    ''' <summary>
    ''' Returns False, after showing a message, when the file is missing or cannot be started. It
    ''' returns True after the process exits and the file has been deleted.
    ''' </summary>
    Private Function RunCommandFile(fname As String) As Boolean
        'This executes the command file, waits for it to finish and then deletes it
        Try
            Dim startInfo As New ProcessStartInfo
            Dim fp As New Process
            startInfo.FileName = fname
            startInfo.WindowStyle = ProcessWindowStyle.Normal
            If File.Exists(fname) Then
                fp = Process.Start(startInfo)
                fp.WaitForExit()
                DeleteFile(fname)
            Else
                MessageBox.Show(fname & " does not exist.")
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function
End Class
