' Reads explain-plan data for several database types and turns it into plan-step nodes (vxitem)
' and the edges between them (vxconnector), and also supports listing, loading and deleting stored
' explains. Each node loader returns a Collection of vxitem. The matching connector loader either
' reads edges from a second query or derives them from the parent fields the node loader filled,
' so GetDB2ZOSConnectors and GetPostgresConnectors must run after their node loaders. SetStepCost
' then splits cumulative costs into per-step costs through each node's children list. Query text
' comes from system queries and passes through explain_replace_sql_parms, and most loaders report
' failure through a ByRef errmsg rather than by throwing.
Imports Syncfusion.Windows.Forms.Diagram

Module modvx
    ''' <summary>
    ''' These are the result-column names GetColNo looks for in the SQL Server plan rows. GetColNo
    ''' lowercases the actual column name before comparing, so these constants must stay lowercase
    ''' or they will never match.
    ''' </summary>
    Friend Const SQL_stmtid As String = "stmtid"
    Friend Const SQL_nodeid As String = "nodeid"
    Friend Const SQL_parent As String = "parent"
    Friend Const SQL_physicalop As String = "physicalop"
    Friend Const SQL_logicalop As String = "logicalop"
    Friend Const SQL_estimateio As String = "estimateio"
    Friend Const SQL_estimatecpu As String = "estimatecpu"
    Friend Const SQL_totalsubtreecost As String = "totalsubtreecost"
    Friend Const SQL_argument As String = "argument"
    Friend Const SQL_estimaterows As String = "estimaterows"

    ''' <summary>
    ''' These are shared layout sizes for one diagram item and the gaps between items. They are
    ''' Friend fields, not constants, so other code can change them at run time.
    ''' </summary>
    Friend itemwidth As Short = 100
    Friend itemheight As Short = 50

    Friend itemwidthsep As Short = 30
    Friend itemheightsep As Short = 30

    ''' <summary>
    ''' Holds one plan step. itemno is the key that GetItemFromNum looks up and that connectors use
    ''' as sourcenum and targetnum. The tot* fields hold the cost of the step plus its subtree, and
    ''' the step* fields hold the step alone. A tot* value of -1 marks a cost that SetStepCost must
    ''' rebuild from the children.
    ''' </summary>
    Friend Class vxitem
        Public itemno As Integer
        Public planno As Integer
        Public qblockno As Integer
        Public parent_planno As Integer
        Public parent_qblockno As Integer
        Public itemtype As String
        ''' <summary>
        ''' Holds child itemno values as Integers, not vxitem objects. SetStepCost resolves each one
        ''' through GetItemFromNum.
        ''' </summary>
        Public children As Collection
        Public maxchildren As Integer
        Public displayobject As FilledPath
        Public labelobject As System.Windows.Forms.Label

        Public isobject As Boolean
        Public totcost As Single
        Public totiocost As Single
        Public totcpucost As Single
        Public stepcost As Single
        Public stepiocost As Single
        Public stepcpucost As Single
        Public stepcost_percent As Single

        Public object_schema As String
        Public object_name As String
        ''' <summary>
        ''' Set only by GetPostgresNodes. It is the character position of "-&gt;" in the plan line,
        ''' and 0 for the top line. GetPostgresNodes compares these positions to find each node's
        ''' parent.
        ''' </summary>
        Public indent As Short
        Public info1 As String
        Public info2 As String
        Public numrows As Integer
        ''' <summary>
        ''' Holds the itemno of the parent step, with 0 meaning no parent. GetPostgresConnectors
        ''' builds its edges from this field, and GetDB2ZOSConnectors writes it.
        ''' </summary>
        Public parent_item As Integer
        Public index_name As String
        Public object_fullname As String
        Public object_type As String
        Public object_parent As Integer

        ''' <summary>
        ''' Step costs and the percentage start at 0, and stepiocost and stepcpucost keep their
        ''' default of 0. qblockno and planno start at 0, which Get_Stepid treats as having no step
        ''' id. in_parent goes into object_parent, not parent_item.
        ''' </summary>
        Public Sub New(ByVal in_num As Integer, ByVal in_type As String, ByVal in_cost As Single, ByVal in_iocost As Single, ByVal in_cpucost As Single, Optional ByVal is_object As Boolean = False, Optional ByVal in_parent As Integer = 0)
            itemno = in_num
            qblockno = 0
            planno = 0
            parent_planno = 0
            parent_planno = 0
            itemtype = in_type
            isobject = is_object
            totcost = in_cost
            totiocost = in_iocost
            totcpucost = in_cpucost
            stepcost = 0
            stepcost_percent = 0
            object_name = ""
            object_schema = ""
            object_fullname = ""
            object_type = ""
            object_parent = in_parent
            children = New Collection
            indent = 0
            info1 = ""
            info2 = ""
            numrows = 0
            parent_item = 0
            index_name = ""
        End Sub
        Public Sub addchild(ByVal childnum As Integer)
            children.Add(childnum)
        End Sub
        ''' <summary>
        ''' Returns Short, so a Count above 32767 would overflow the conversion.
        ''' </summary>
        Public Function numchildren() As Short
            numchildren = children.Count
        End Function
        ''' <summary>
        ''' With is_db2Z set, the label is "qblockno.planno", so query block 2, plan step 3 gives
        ''' "2.3". The synthetic Result node has both values at 0 and gets an empty label. Without
        ''' is_db2Z, the label is just itemno as text.
        ''' </summary>
        Friend Function Get_Stepid(ByVal is_db2Z As Boolean) As String
            If is_db2Z Then
                If qblockno = 0 And planno = 0 Then Return ""
                Return qblockno & "." & planno
            End If
            Return itemno.ToString
        End Function
    End Class


    ''' <summary>
    ''' Does a linear scan and returns the first item with a matching itemno, or Nothing. When
    ''' itemno values repeat, the later items are never found.
    ''' </summary>
    Friend Function GetItemFromNum(ByVal vxitems As Collection, ByVal opnum As Integer) As vxitem
        For Each vitem As vxitem In vxitems
            If vitem.itemno = opnum Then
                Return vitem
            End If
        Next
        Return Nothing
    End Function
    Friend Function GetTreeBounds(ByVal vxitems As Collection, ByVal itemno As Integer, ByVal leftside As Boolean, ByVal onlyonelevel As Boolean)
        Return 0
    End Function
    ''' <summary>
    ''' Represents one edge. All the loaders here put the child step in sourcenum and its parent in
    ''' targetnum. info holds a formatted row count used as the edge label. objectschema and
    ''' objectname are set only by GetDB2LUWConnectors.
    ''' </summary>
    Friend Class vxconnector
        Public sourcenum As Integer
        Public targetnum As Integer
        Public objectfullname As String
        Public objectschema As String
        Public objectname As String
        Public info As String
        Public Sub New(ByVal in_source As Integer, ByVal in_target As Integer, ByVal in_obj As String, ByVal in_info As String)
            sourcenum = in_source
            targetnum = in_target
            objectfullname = in_obj
            info = in_info
        End Sub
    End Class
    ''' <summary>
    ''' The children's totals are summed first, and children that GetItemFromNum cannot find are
    ''' skipped. A parent's totals only cover its whole subtree if its children were processed
    ''' before it, because this routine reads their tot* values as they stand.
    ''' </summary>
    Friend Sub SetStepCost(ByVal db As AQTDatabase, ByVal vxitems As Collection, ByVal vitem As vxitem, ByVal totalcost As Single)
        Dim children_cost, children_cpucost, children_iocost As Single
        children_cost = 0
        children_cpucost = 0
        children_iocost = 0
        For Each childitemno As Integer In vitem.children
            Dim child_vitem As vxitem = GetItemFromNum(vxitems, childitemno)
            If child_vitem IsNot Nothing Then
                children_cost += child_vitem.totcost
                children_cpucost += child_vitem.totcpucost
                children_iocost += child_vitem.totiocost
            End If
        Next
        ' For aqt_type "3", GetDB2ZOSNodes has already copied each row's own costs into the step
        ' fields, so here the totals are built upward from children plus step. stepcost_percent is
        ' left at 0 on this path.
        If db.aqt_type = "3" Then
            vitem.totcost = children_cost + vitem.stepcost
            vitem.totiocost = children_iocost + vitem.stepiocost
            vitem.totcpucost = children_cpucost + vitem.stepcpucost
            Exit Sub
        End If
        ' A total of -1 comes from the loaders that map empty cost text to -1 (GetOracleNodes,
        ' GetSQLServerNodes). In that case the step is given 0 cost and its total becomes the
        ' children's sum.
        If vitem.totcost = -1 Then
            vitem.stepcost = 0
            vitem.totcost = children_cost
        Else
            vitem.stepcost = vitem.totcost - children_cost
            ' Example: a total of 10 with children totalling 4 and 3 gives a step cost of 3. With
            ' totalcost 20, that is 3*100/20 = 15 percent. A zero totalcost gives 0 instead of
            ' dividing by zero.
            If totalcost <> 0 Then
                vitem.stepcost_percent = (vitem.stepcost * 100) / totalcost
            Else
                vitem.stepcost_percent = 0
            End If
        End If
        If vitem.totcpucost = -1 Then
            vitem.stepcpucost = 0
            vitem.totcpucost = children_cpucost
        Else
            vitem.stepcpucost = vitem.totcpucost - children_cpucost
        End If
        If vitem.totiocost = -1 Then
            vitem.stepiocost = 0
            vitem.totiocost = children_iocost
        Else
            vitem.stepiocost = vitem.totiocost - children_iocost
        End If
    End Sub
    Friend Sub MoveTreeRight(ByVal vxitems As Collection, ByVal itemno As Integer, ByVal dist As Integer)
    End Sub

    ''' <summary>
    ''' Runs the explainops system query for one explain id and statement number. Row columns 1 to 5
    ''' are read as item number, operator name, and total, io and cpu cost. If the query is missing
    ''' or fails, the result is an empty collection.
    ''' </summary>
    Friend Function GetDB2LUWNodes(ByVal db As AQTDatabase, ByVal explainid As String, ByVal explainstmt As Integer, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        Dim sql As String
        Dim stxt As String
        Dim sqlok As Boolean

        errmsg = ""
        GetDB2LUWNodes = New Collection
        Try
            Dim i As Integer
            Dim statnum As Integer
            i = 0
            statnum = 0
            sql = ""
            stxt = ""
            sql = Get_System_Query_Text(db, db.db_group.explainops)
            If sql Is Nothing Or sql = "" Then
                errmsg = "No query for DB2 Nodes"
                Exit Function
            End If
            sql = explain_replace_sql_parms(db, sql, explainid, explainstmt, "")
            Dim fieldinfo As Collection = disp_colinfo_collection(db, sql, stat, Nothing, i, statnum, sqlok, True, Nothing, errmsg, False, Nothing)
            If Not sqlok Then Exit Function
            For Each colinfo As Collection In fieldinfo
                ' colinfo is a 1-based Collection and its values are converted implicitly. A
                ' non-numeric value throws, and the Catch sets errmsg while the nodes added so far
                ' stay in the returned collection.
                Dim vitemno As Integer = colinfo(1)
                Dim itemname As String = colinfo(2)
                Dim totcost As Single = colinfo(3)
                Dim totiocost As Single = colinfo(4)
                Dim totcpucost As Single = colinfo(5)
                Dim vitem As vxitem = New vxitem(vitemno, itemname, totcost, totiocost, totcpucost)
                GetDB2LUWNodes.Add(vitem)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Item numbers are not read from the data. They are handed out 1, 2, 3 in row order. Columns 1
    ''' and 2 give the query block and plan step, and 14 and 15 give the parent's query block and
    ''' plan step. Empty numeric text becomes 0. A final Result node is appended as the root.
    ''' </summary>
    Friend Function GetDB2ZOSNodes(ByVal db As AQTDatabase, ByVal explainid As String, ByVal db2390_plan_schema As String, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        Dim sql As String
        Dim stxt As String
        Dim sqlok As Boolean

        errmsg = ""
        GetDB2ZOSNodes = New Collection
        Try
            Dim i As Integer
            Dim statnum As Integer
            ' itemnum is a Short, so more than 32767 rows throws and ends the loop through the
            ' Catch.
            Dim itemnum As Short
            i = 0
            statnum = 0
            itemnum = 0

            sql = ""
            stxt = ""
            sql = Get_System_Query_Text(db, db.db_group.explainops)
            If sql Is Nothing Or sql = "" Then
                errmsg = "No query for DB2 z/OS nodes"
                Exit Function
            End If
            sql = explain_replace_sql_parms(db, sql, explainid, 0, db2390_plan_schema)
            Dim fieldinfo As Collection = disp_colinfo_collection(db, sql, stat, Nothing, sqlok, i, statnum, True, Nothing, errmsg, False, Nothing)
            If Not sqlok Then Exit Function
            For Each colinfo As Collection In fieldinfo
                itemnum += 1
                Dim vitemno As Integer = itemnum
                Dim itemname As String = colinfo(3)
                ' When column 3 is empty, the operator name falls back to column 6.
                If colinfo(3) = "" Then itemname = colinfo(6)
                Dim totcost As Single = IIf(colinfo(7) = "", 0, colinfo(7))
                Dim totiocost As Single = IIf(colinfo(8) = "", 0, colinfo(8))
                Dim totcpucost As Single = IIf(colinfo(9) = "", 0, colinfo(9))
                Dim vitem As vxitem = New vxitem(vitemno, itemname, totcost, totiocost, totcpucost)
                vitem.qblockno = IIf(colinfo(1) = "", 0, colinfo(1))
                vitem.planno = IIf(colinfo(2) = "", 0, colinfo(2))
                vitem.numrows = IIf(colinfo(10) = "", 0, colinfo(10))
                vitem.object_schema = colinfo(4)
                vitem.object_name = colinfo(5)
                If vitem.object_schema <> "" Then vitem.object_fullname = vitem.object_schema & "." & vitem.object_name
                If colinfo(11) <> "" Then vitem.index_name = colinfo(11) & "." & colinfo(12)
                vitem.parent_qblockno = IIf(colinfo(14) = "", 0, colinfo(14))
                vitem.parent_planno = IIf(colinfo(15) = "", 0, colinfo(15))
                ' Seeds the step costs with the row's own costs. The aqt_type "3" branch of
                ' SetStepCost builds the subtree totals from these.
                vitem.stepcost = totcost
                vitem.stepcpucost = totcpucost
                vitem.stepiocost = totiocost
                GetDB2ZOSNodes.Add(vitem)
            Next
            ' The root has itemno 0 and qblockno and planno 0. GetDB2ZOSConnectors links the top
            ' steps of query block 1 to it by looking up (0,0).
            Dim rvitem As vxitem = New vxitem(0, "Result", 0, 0, 0)
            GetDB2ZOSNodes.Add(rvitem)
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Has no declared return type, so the Collection is returned as Object. Empty cost text
    ''' becomes -1 so that SetStepCost can derive that cost from the children. Columns 6 and 7 form
    ''' object_fullname only when column 6 is non-empty, and column 8 is the object type.
    ''' </summary>
    Friend Function GetOracleNodes(ByVal db As AQTDatabase, ByVal explainid As String, ByVal stmtno As Integer, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel)
        Dim sql As String
        Dim stxt As String
        Dim sqlok As Boolean

        errmsg = ""
        GetOracleNodes = New Collection
        Try
            Dim i As Integer
            Dim statnum As Integer
            i = 0
            statnum = 0
            sql = ""
            stxt = ""
            sql = Get_System_Query_Text(db, db.db_group.explainops)
            If sql Is Nothing Or sql = "" Then
                errmsg = "Query not defined for Oracle Ops"
                Exit Function
            End If
            sql = explain_replace_sql_parms(db, sql, explainid, stmtno, "")
            Dim fieldinfo As Collection = disp_colinfo_collection(db, sql, stat, Nothing, i, statnum, sqlok, True, Nothing, errmsg, False, Nothing)
            If Not sqlok Then Exit Function

            For Each colinfo As Collection In fieldinfo
                Dim vitemno As Integer = colinfo(1)
                Dim itemname As String = docase(colinfo(2), 3, False)
                Dim totcost As Single = IIf(colinfo(3) = "", -1, colinfo(3))
                Dim totiocost As Single = IIf(colinfo(4) = "", -1, colinfo(4))
                Dim totcpucost As Single = IIf(colinfo(5) = "", -1, colinfo(5))
                Dim vitem As vxitem = New vxitem(vitemno, itemname, totcost, totiocost, totcpucost, False)
                If colinfo(6) <> "" Then vitem.object_fullname = colinfo(6) & "." & colinfo(7)
                vitem.object_type = colinfo(8)
                GetOracleNodes.Add(vitem)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Works on rows and column metadata that were already fetched, and finds each needed column by
    ''' name. The plan's node id becomes itemno and its parent id goes into parent_item, which
    ''' GetSQLServerConnectors reads straight from the same rows.
    ''' </summary>
    Friend Function GetSQLServerNodes(ByVal explain_results As Collection, ByVal qcols As Collection, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        'For SQLServer you map each node to an operator

        errmsg = ""
        GetSQLServerNodes = New Collection

        Try
            Dim itemnum As Integer = 0
            Dim nodeid As Short = GetColNo(qcols, SQL_nodeid)
            Dim parent As Short = GetColNo(qcols, SQL_parent)
            Dim physicalop As Short = GetColNo(qcols, SQL_physicalop)
            Dim logicalop As Short = GetColNo(qcols, SQL_logicalop)
            Dim estimateio As Short = GetColNo(qcols, SQL_estimateio)
            Dim estimatecpu As Short = GetColNo(qcols, SQL_estimatecpu)
            Dim totalsubtreecost As Short = GetColNo(qcols, SQL_totalsubtreecost)
            Dim argument As Short = GetColNo(qcols, SQL_argument)
            Dim estimaterows As Short = GetColNo(qcols, SQL_estimaterows)
            ' GetColNo returns 0 when a column is absent, so any 0 here means a required column is
            ' missing. In that case the result is an empty collection with errmsg set.
            If nodeid = 0 Or parent = 0 Or physicalop = 0 Or logicalop = 0 Or parent = 0 Or estimateio = 0 Or estimatecpu = 0 Or totalsubtreecost = 0 Or argument = 0 Or estimaterows = 0 Then
                errmsg = "Required info not found"
                Exit Function
            End If
            For Each vcol As Collection In explain_results
                Dim vnodeid As Integer = vcol(nodeid)
                Dim vphysicalop As String = docase(vcol(physicalop), 3, False)
                Dim vlogicalop As String = docase(vcol(logicalop), 3, False)
                Dim vtotalsubtreecost As Single = IIf(vcol(totalsubtreecost) = "", -1, vcol(totalsubtreecost))
                Dim vestimateio As Single = IIf(vcol(estimateio) = "", -1, vcol(estimateio))
                Dim vestimatecpu As Single = IIf(vcol(estimatecpu) = "", -1, vcol(estimatecpu))
                Dim vargument As String = vcol(argument)
                Dim visobject As Boolean = False
                Dim vobjectref As String = ""
                Dim vparent As Integer = vcol(parent)
                Dim vrows As Integer = vcol(estimaterows)
                ' When the two operators differ and the logical one is present, the label shows
                ' both. For example, physical "Hash Match" with logical "Inner Join" gives "Hash
                ' Match (Inner Join)".
                If vphysicalop <> vlogicalop And vlogicalop <> "" Then vphysicalop = vphysicalop & " (" & vlogicalop & ")"
                ' An argument starting with OBJECT: marks a step that touches an object. The
                ' reference is the first bracketed text of the argument, cut before any " AS "
                ' alias.
                If vargument.StartsWith("OBJECT:", StringComparison.CurrentCultureIgnoreCase) Then
                    visobject = True
                    vobjectref = text_before(text_between_brak(vargument, 1), " AS ")
                End If
                ' A row with no parent and no operator is the statement's top row, so it is
                ' labelled Return.
                If vparent = 0 And vphysicalop = "" Then
                    vphysicalop = "Return"
                End If
                Dim vitem As vxitem = New vxitem(vnodeid, vphysicalop, vtotalsubtreecost, vestimateio, vestimatecpu, False)
                If visobject Then
                    vitem.object_fullname = vobjectref
                    vitem.object_schema = ""
                    vitem.object_name = vobjectref
                End If
                vitem.object_type = ""
                ' The row's io and cpu estimates end up both as totals (through the constructor)
                ' and as step values. stepcost is left at 0 for SetStepCost to derive.
                vitem.totcost = vtotalsubtreecost
                vitem.stepcpucost = vestimatecpu
                vitem.stepiocost = vestimateio
                vitem.numrows = vrows
                vitem.parent_item = vparent
                GetSQLServerNodes.Add(vitem)
            Next

        Catch ex As Exception
            errmsg = ex.Message
        End Try


    End Function

    ''' <summary>
    ''' Runs the explainstream query. Column 1 is the source step, column 2 the target step, columns
    ''' 3 and 4 the object schema and name, and column 5 a row count formatted as the label.
    ''' objectfullname is filled only when the schema is non-empty, but objectschema and objectname
    ''' are always copied.
    ''' </summary>
    Friend Function GetDB2LUWConnectors(ByVal db As AQTDatabase, ByVal explainid As String, ByVal explainstmt As Integer, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        Dim sql As String
        Dim stxt As String
        Dim sqlok As Boolean

        errmsg = ""
        GetDB2LUWConnectors = New Collection
        Try
            Dim i As Integer
            Dim statnum As Integer
            i = 0
            statnum = 0
            sql = ""
            stxt = ""
            sql = Get_System_Query_Text(db, db.db_group.explainstream)
            If sql Is Nothing Or sql = "" Then
                errmsg = "No query for DB2 connectors"
                Exit Function
            End If
            sql = explain_replace_sql_parms(db, sql, explainid, explainstmt, "")
            Dim fieldinfo As Collection = disp_colinfo_collection(db, sql, stat, Nothing, i, statnum, sqlok, True, Nothing, errmsg, False, Nothing)
            If Not sqlok Then Exit Function
            For Each colinfo As Collection In fieldinfo
                Dim sourcenum As Integer = colinfo(1)
                Dim targetnum As Integer = colinfo(2)
                Dim objectref As String = ""
                If colinfo(3) <> "" Then
                    objectref = colinfo(3) & "." & colinfo(4)
                End If
                Dim info As String = format_number(colinfo(5), "row")

                Dim vconn As vxconnector = New vxconnector(sourcenum, targetnum, objectref, info)
                vconn.objectschema = colinfo(3)
                vconn.objectname = colinfo(4)
                GetDB2LUWConnectors.Add(vconn)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Derives edges from the nodes instead of querying, and writes parent_item on each child it
    ''' links. Lookup order is: the explicit parent (used only when both parts are above 0), then
    ''' the next plan step in the same block, then step 1 of the previous block, then the root for
    ''' block 1. Example: step 2.3 with no explicit parent tries 2.4, then 1.1. The root (0.0) tries
    ''' 0.1, matches no other rule, and so gets no edge.
    ''' </summary>
    Friend Function GetDB2ZOSConnectors(ByVal db As AQTDatabase, ByVal vxitems As Collection, ByVal explainid As String, ByVal explainstmt As Integer, ByVal db2390_plan_schema As String, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection

        errmsg = ""
        GetDB2ZOSConnectors = New Collection
        Try
            Dim lastitemno As Integer
            Dim sourcenum As Integer = 0
            Dim targetnum As Integer = 0

            For Each vitem As vxitem In vxitems
                Dim parent_vitem As vxitem = Nothing
                If vitem.parent_qblockno > 0 And vitem.parent_planno > 0 Then
                    parent_vitem = GetItemFromQBocknoPlanno(vxitems, vitem.parent_qblockno, vitem.parent_planno)
                End If
                If parent_vitem Is Nothing Then parent_vitem = GetItemFromQBocknoPlanno(vxitems, vitem.qblockno, vitem.planno + 1)
                If parent_vitem Is Nothing And vitem.qblockno > 1 Then parent_vitem = GetItemFromQBocknoPlanno(vxitems, vitem.qblockno - 1, 1)
                If parent_vitem Is Nothing And vitem.qblockno = 1 And vitem.planno > 0 Then parent_vitem = GetItemFromQBocknoPlanno(vxitems, 0, 0)
                If parent_vitem IsNot Nothing Then
                    ' The child step's row count labels the edge.
                    Dim info As String = format_number(vitem.numrows, "row")
                    Dim vconn As vxconnector = New vxconnector(vitem.itemno, parent_vitem.itemno, "", info)
                    GetDB2ZOSConnectors.Add(vconn)
                    'Update vitem with parentvitem
                    vitem.parent_item = parent_vitem.itemno
                End If
                lastitemno = vitem.itemno
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Column 1 is the source, column 2 the target, and column 3 the row count. Val reads only the
    ''' leading numeric part of column 3. An empty column 3 leaves the edge unlabelled, and no
    ''' object reference is ever set.
    ''' </summary>
    Friend Function GetOracleConnectors(ByVal db As AQTDatabase, ByVal explainid As String, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        Dim sql As String
        Dim stxt As String
        Dim sqlok As Boolean

        errmsg = ""
        GetOracleConnectors = New Collection
        Try
            Dim i As Integer
            Dim statnum As Integer
            i = 0
            statnum = 0
            sql = ""
            stxt = ""
            sql = Get_System_Query_Text(db, db.db_group.explainstream)
            If sql Is Nothing Or sql = "" Then
                errmsg = "Query not defined for Oracle Conns"
                Exit Function
            End If
            sql = explain_replace_sql_parms(db, sql, explainid, 0, "")
            Dim fieldinfo As Collection = disp_colinfo_collection(db, sql, stat, Nothing, i, statnum, sqlok, True, Nothing, errmsg, False, Nothing)
            If Not sqlok Then Exit Function
            For Each colinfo As Collection In fieldinfo
                Dim source As Integer = colinfo(1)
                Dim target As Integer = colinfo(2)
                Dim objectref As String = ""
                Dim info As String
                If colinfo(3) = "" Then
                    info = ""
                Else
                    info = format_number(Val(colinfo(3)), "row")
                End If
                Dim vconn As vxconnector = New vxconnector(source, target, objectref, info)
                GetOracleConnectors.Add(vconn)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds one edge from each node to its parent, using the estimated rows as the label.
    ''' </summary>
    Friend Function GetSQLServerConnectors(ByVal explain_results As Collection, ByVal qcols As Collection, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        'For SQLServer you map each node to an operator

        errmsg = ""
        GetSQLServerConnectors = New Collection

        Try
            Dim itemnum As Integer = 0
            Dim nodeid As Short = GetColNo(qcols, SQL_nodeid)
            Dim parent As Short = GetColNo(qcols, SQL_parent)
            Dim rows As Short = GetColNo(qcols, SQL_estimaterows)
            If nodeid = 0 Or parent = 0 Or rows = 0 Then
                errmsg = "Required info not found"
                Exit Function
            End If
            For Each vcol As Collection In explain_results
                Dim vnodeid As Integer = vcol(nodeid)
                Dim vparent As Integer = vcol(parent)
                Dim objectref As String = ""
                Dim info As String
                If vcol(rows) = "" Then
                    info = ""
                Else
                    info = format_number(Val(vcol(rows)), "row")
                End If
                ' Rows whose parent is 0 (the top of the plan) or whose node id is 0 produce no
                ' edge.
                If vnodeid > 0 And vparent > 0 Then
                    Dim vconn As vxconnector = New vxconnector(vnodeid, vparent, objectref, info)
                    GetSQLServerConnectors.Add(vconn)
                End If
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Parses a text plan with one line per row in column 1. The first line, and any line
    ''' containing "-&gt;", starts a new node. Any other line is attached to the latest node as
    ''' info1, and then as info2, where each later line overwrites info2. itemnum starts at its
    ''' default of 0, so node numbers run 1, 2, 3 and match each node's position in the returned
    ''' collection.
    ''' </summary>
    Friend Function GetPostgresNodes(ByVal explain_results As Collection, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        Dim curitem As vxitem
        Dim itemnum As Short
        Dim icount As Short
        errmsg = ""
        GetPostgresNodes = New Collection
        Try
            curitem = Nothing
            icount = 0
            For Each colinfo As Collection In explain_results
                Dim str1 As String = colinfo(1)
                Dim indent As Short = InStr(str1, "->")
                Dim op As String
                Dim opcost As Single
                Dim objectref As String = ""
                Dim rows As Integer
                Dim parent As Integer
                Dim indexname As String = ""
                icount += 1

                If icount = 1 Or indent > 0 Then
                    itemnum = itemnum + 1
                    If indent > 0 Then
                        str1 = Mid(str1, indent + 2).Trim
                    End If
                    op = text_before(str1, "(").Trim
                    opcost = get_cost_postgres(str1)
                    rows = get_numrows_postgres(str1)
                    ' " on " is split off before " using ", so the index name never includes the
                    ' table. For "Index Scan using idx_a on t1", the object is "t1", the index is
                    ' "idx_a ", and op becomes "Index Scan ". Left keeps the space at the match
                    ' position.
                    Dim p As Short = InStr(op, " on ")
                    If p > 0 Then
                        objectref = Mid(op, p + 4)
                        op = Left(op, p)
                    End If
                    p = InStr(op, " using ")
                    If p > 0 Then
                        indexname = Mid(op, p + 7)
                        op = Left(op, p)
                    End If
                    If indent = 0 Then
                        parent = 0
                    Else
                        'We have to find the parent
                        parent = 1
                        For i As Short = GetPostgresNodes.Count To 1 Step -1
                            Dim lastitem As vxitem = GetPostgresNodes.Item(i)
                            If lastitem.indent < indent And lastitem.indent > 0 Then
                                parent = i
                                Exit For
                            End If
                        Next
                    End If
                    ' A top line with no operator text is labelled Return.
                    If parent = 0 And op = "" Then
                        op = "Return"
                    End If
                    curitem = New vxitem(itemnum, op, opcost, 0, 0)
                    curitem.object_fullname = objectref
                    curitem.object_schema = ""
                    curitem.object_name = objectref
                    curitem.index_name = indexname
                    curitem.parent_item = parent
                    curitem.object_type = ""
                    curitem.indent = indent
                    curitem.numrows = rows
                    GetPostgresNodes.Add(curitem)
                Else
                    'Just add info to current item
                    If Not curitem Is Nothing Then
                        If curitem.info1 = "" Then
                            curitem.info1 = str1.Trim
                        Else
                            curitem.info2 = str1.Trim
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Links each node to its parent_item, with the node's row count as the label. The top node has
    ''' parent 0 and gets no edge.
    ''' </summary>
    Friend Function GetPostgresConnectors(ByVal vxitems As Collection, ByRef errmsg As String, ByVal stat As ToolStripStatusLabel) As Collection
        'Add links between nodes
        errmsg = ""
        GetPostgresConnectors = New Collection
        Try
            Dim itemnum As Integer = 0
            For Each vitem As vxitem In vxitems
                Dim sourcenum As Integer = vitem.itemno
                Dim targetnum As Integer = vitem.parent_item
                Dim info As String = format_number(vitem.numrows, "row")
                If sourcenum > 0 And targetnum > 0 Then
                    Dim vconn As vxconnector = New vxconnector(sourcenum, targetnum, "", info)
                    GetPostgresConnectors.Add(vconn)
                End If
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try


    End Function
    ''' <summary>
    ''' Takes the upper value of the cost range. For "(cost=0.29..8.30 rows=1 width=4)", the bracket
    ''' text after the last ".." and before the next space is "8.30", so the result is 8.3. Any
    ''' exception gives 0.
    ''' </summary>
    Friend Function get_cost_postgres(ByVal inline As String) As Single
        Dim stxt As String
        Try
            stxt = text_between_brak(inline, 1)
            stxt = text_after_last(stxt, "..")
            stxt = text_before(stxt, " ")
        Catch ex As Exception
            stxt = 0
        End Try
        Return Val(stxt)
    End Function
    ''' <summary>
    ''' Reads the text between "rows=" and the next space, so "rows=1 width=4" gives 1. If no space
    ''' follows, Left gets -1 and throws. A non-numeric value fails the implicit Integer conversion.
    ''' Both cases are caught and return 0.
    ''' </summary>
    Friend Function get_numrows_postgres(ByVal inline As String) As Integer
        Try
            Dim p As Short
            Dim stxt As String
            p = InStr(inline, "rows=")
            If p > 0 Then
                stxt = Mid(inline, p + 5)
                p = InStr(stxt, " ")
                stxt = Left(stxt, p - 1)
                Return stxt
            End If
        Catch ex As Exception
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Fills placeholders in this order: &lt;queryno&gt; and &lt;schema&gt; for aqt_type "D" and
    ''' "3", an amend_idms_explain_sql rewrite for "C", then &lt;stmtno&gt;, and last every "?". On
    ''' an exception, the message is shown and whatever text has been built so far is returned.
    ''' </summary>
    Friend Function explain_replace_sql_parms(ByVal db As AQTDatabase, ByVal sql As String, ByVal id As String, ByVal stmtno As Integer, ByVal db2390_plan_schema As String) As String
        explain_replace_sql_parms = sql
        Try
            Dim schema As String
            Select Case db.aqt_type
                Case "D", "3"
                    explain_replace_sql_parms = Replace(explain_replace_sql_parms, "<queryno>", opt.db2explain_queryno.Item(db), 1, -1, vbTextCompare)
                    If db2390_plan_schema = "" Then
                        schema = ""
                    Else
                        schema = db2390_plan_schema & "."
                    End If
                    ' For "D", the passed schema is ignored. The prefix is empty when the explain
                    ' tables exist and "SYSTOOLS." otherwise.
                    If db.aqt_type = "D" Then
                        If db.ExplainTablesExist Then
                            schema = ""
                        Else
                            schema = "SYSTOOLS."
                        End If
                    End If
                    explain_replace_sql_parms = Replace(explain_replace_sql_parms, "<schema>", schema, 1, -1, vbTextCompare)
                Case "C"
                    explain_replace_sql_parms = amend_idms_explain_sql(sql, opt.idms_access_plan_name.value, opt.idms_access_code_name.value)
            End Select
            explain_replace_sql_parms = Replace(explain_replace_sql_parms, "<stmtno>", stmtno, 1, -1, vbTextCompare)

            ' For "C", the id is put in as raw text. Otherwise it is quoted with embedded quotes
            ' doubled, so ab'c becomes 'ab''c'.
            If db.aqt_type = "C" Then
                schema = id
            Else
                schema = "'" & Replace(id, "'", "''") & "'"
            End If
            ' Uses a plain Replace with no count, so every "?" left anywhere in the text,
            ' including inside literals, becomes the quoted id.
            explain_replace_sql_parms = Replace(explain_replace_sql_parms, "?", schema)
        Catch ex As Exception
            err_msg_simple("replace_sql_parms", ex.Message, "")
        End Try
    End Function


    ''' <summary>
    ''' Fills the combo box with explain ids. It uses the configured explain_list query when one
    ''' exists, or else a built-in query for the aqt_type, and an empty query leaves the box
    ''' cleared. The first non-empty id from the descending list becomes the selected text. i
    ''' records the stage reached, for the error message.
    ''' </summary>
    Friend Sub load_cmbexpl(ByVal db As AQTDatabase, ByVal cmbexpl As ComboBox, ByVal db2390_plan_schema As String, ByVal stat As ToolStripStatusLabel, ByVal ca As Button)
        Dim sql As String
        Dim i As Short
        Try
            sql = ""
            i = 0
            cmbexpl.Items.Clear()
            If db.db_group.explain_list > 0 Then
                i = 2
                sql = Get_System_Query(db, db.db_group.explain_list).text
            Else
                i = 3
                Select Case db.aqt_type

                    Case "O"
                        sql = "select distinct statement_id from plan_table where statement_id like 'aqt%' order by 1 desc"

                    Case "3"
                        ' For aqt_type "3", the plan schema argument is used directly as the table
                        ' name here. explain_replace_sql_parms then fills <queryno>.
                        sql = "select distinct char(timestamp) from " & db2390_plan_schema & " where queryno = <queryno> order by 1 desc"

                    Case "D"
                        sql = "select distinct char(EXPLAIN_TIME) from <schema>EXPLAIN_STATEMENT where queryno =<queryno> order by 1 desc"


                    Case "C"
                        sql = "select distinct SECTION from " & opt.idms_access_plan_name.value & " order by 1 desc"

                End Select
            End If
            If sql = "" Then
                Exit Sub
            End If
            i = 4
            '**** Replace sql parameters
            sql = explain_replace_sql_parms(db, sql, "", 0, db2390_plan_schema)
            Dim fieldinfo As Collection
            Dim sqlok As Boolean
            fieldinfo = New Collection
            Dim colnum As Short = 0
            fieldinfo = disp_colinfo_collection(db, sql, stat, ca, 0, colnum, sqlok, True, Nothing, "", False, Nothing)
            If Not sqlok Then
                stat.Text = errmsg
                Exit Sub
            End If
            Dim firstexpl As String
            firstexpl = ""
            For Each colinfo As Collection In fieldinfo
                If colinfo.Count > 0 Then
                    Dim explid As String = colinfo(1)
                    If explid <> "" Then
                        cmbexpl.Items.Add(explid)
                        If firstexpl = "" Then firstexpl = explid
                    End If
                End If
            Next
            If firstexpl <> "" Then cmbexpl.Text = firstexpl
        Catch ex As Exception
            err_msg_simple("modvx > load_cmbexpl", ex.Message, i & "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the grid from the explainpacklist query. assess is expected to come back
    ''' from disp_colinfo_collection holding the column metadata. Grid columns and coltypes are
    ''' added in that order, so cell i is set using type i.
    ''' </summary>
    Friend Sub load_pack(ByVal db As AQTDatabase, ByVal xg As Xceed.Grid.GridControl, ByVal db2390_plan_schema As String, ByVal stat As ToolStripStatusLabel, ByVal ca As Button)
        Dim sql As String
        Dim i As Short

        Try
            sql = ""
            xg.DataRows.Clear()
            xg.Columns.Clear()
            xg.BorderStyle = BorderStyle.FixedSingle
            xg.RowSelectorPane.Visible = True
            sql = Get_System_Query_Text(db, db.db_group.explainpacklist)
            If sql = "" Then
                Exit Sub
            End If
            sql = explain_replace_sql_parms(db, sql, "", 0, db2390_plan_schema)
            Dim fieldinfo As Collection
            Dim statnum As Integer
            Dim sqlok As Boolean
            Dim assess As Collection = Nothing
            Dim coltypes As New Collection
            fieldinfo = disp_colinfo_collection(db, sql, stat, ca, 0, statnum, sqlok, True, assess, "", False, Nothing)
            If Not sqlok Then
                stat.Text = errmsg
                Exit Sub
            End If
            For Each colinfo As aqtdbinterface.aqtcolinfo In assess
                Dim coltype As String = col_type2(colinfo.coltype)
                grid_addcol(xg, colinfo.colname, coltype)
                coltypes.Add(coltype)
            Next
            For Each colinfo As Collection In fieldinfo
                Dim nrow As Xceed.Grid.DataRow
                nrow = xg.DataRows.AddNew
                For i = 1 To colinfo.Count
                    ' Cells are 0-based while colinfo and coltypes are 1-based, which is why i - 1
                    ' is used.
                    grid_set_cell_value(nrow.Cells(i - 1), colinfo(i), coltypes(i).tolower)
                Next
                nrow.EndEdit()
                nrow = Nothing
            Next
            GridSetColWidth(xg, 200, False, -1, False, Nothing)
            GridApplyStyle(xg, "", "AQT1")
            xg.BorderStyle = BorderStyle.FixedSingle

            stat.Text = format_word("entry", fieldinfo.Count, False) & " loaded"
        Catch ex As Exception
            err_msg_simple("modvx > load_pack", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' With delone, the routine deletes only the explain explainid. Otherwise it deletes every
    ''' other explain and keeps explainid. A configured system query takes precedence over the
    ''' built-in one for the aqt_type. Success means SQLExecD returned an empty string, and any
    ''' failure text is passed back in errmsg.
    ''' </summary>
    Friend Function del_explain(ByVal db As AQTDatabase, ByVal explainid As String, ByVal stmtno As Integer, ByVal delone As Boolean, ByVal db2390_plan_schema As String, ByRef errmsg As String) As Boolean
        errmsg = ""
        Try
            Dim i As Short
            Dim sql As String
            sql = ""
            If delone Then
                i = db.db_group.explaindelone
                If i > 0 Then
                    sql = Get_System_Query(db, i).text
                Else
                    Select Case db.aqt_type
                        Case "O"
                            sql = "delete from plan_table where statement_id='" & Replace(explainid, "'", "''") & "' "
                        Case "3"
                            sql = "delete from <schema>plan_table where timestamp='" & Replace(explainid, "'", "''") & "'"
                        Case "D"
                            sql = "delete from <schema>EXPLAIN_INSTANCE where explain_time='" & Replace(explainid, "'", "''") & "'"
                        Case "C"
                            ' For "C", the id is concatenated without quotes, matching how
                            ' explain_replace_sql_parms treats "C" ids.
                            sql = "delete from " & opt.idms_access_plan_name.value & " where SECTION=" & explainid
                    End Select
                End If
            Else
                i = db.db_group.explaindelall
                If i > 0 Then
                    sql = Get_System_Query(db, i).text
                Else
                    Select Case db.aqt_type
                        Case "O"
                            sql = "delete from plan_table where statement_id like 'aqt%' and statement_id<>'" & Replace(explainid, "'", "''") & "' "
                        Case "3"
                            sql = "delete from <schema>plan_table where queryno = <queryno> and timestamp<>'" & Replace(explainid, "'", "''") & "'"
                        Case "D"
                            sql = "delete from <schema>EXPLAIN_INSTANCE where explain_time in (select distinct explain_time from <schema>EXPLAIN_STATEMENT where queryno in (<queryno>, 666) and explain_time <> '" & Replace(explainid, "'", "''") & "')"
                        Case "C"
                            sql = "delete from " & opt.idms_access_plan_name.value & " where SECTION <> " & explainid
                    End Select
                End If
            End If
            If sql = "" Then
                errmsg = "No query defined"
                Return False
            End If
            ' <queryno> is filled here and again inside explain_replace_sql_parms, and the second
            ' pass finds nothing left to replace.
            sql = Replace(sql, "<queryno>", opt.db2explain_queryno.Item(db), 1, -1, vbTextCompare)
            sql = explain_replace_sql_parms(db, sql, explainid, stmtno, db2390_plan_schema)
            errmsg = SQLExecD(db, sql, False, "", True, True, Nothing, 0, Nothing)
            If errmsg = "" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            err_msg_simple("modvx > comdelthis_Click", ex.Message, "")
            errmsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes one package's explain data with the explaindelpack system query. &lt;collid&gt; and
    ''' &lt;pkg&gt; are filled after the general placeholders and are put in exactly as given, so
    ''' any quoting must already be in the query text.
    ''' </summary>
    Friend Function del_explain_pack(ByVal db As AQTDatabase, ByVal collid As String, ByVal packname As String, ByVal db2390_plan_schema As String, ByRef errmsg As String) As Boolean
        errmsg = ""
        Try
            Dim sql As String
            sql = Get_System_Query_Text(db, db.db_group.explaindelpack)
            If sql = "" Then
                errmsg = "No query defined"
                Return False
            End If
            sql = explain_replace_sql_parms(db, sql, "", 0, db2390_plan_schema)
            sql = Replace(sql, "<collid>", collid)
            sql = Replace(sql, "<pkg>", packname)
            errmsg = SQLExecD(db, sql, False, "", True, True, Nothing, 0, Nothing)
            If errmsg = "" Then
                Return True
            End If
            Return False
        Catch ex As Exception
            err_msg_simple("modvx > del_explain_pack", ex.Message, "")
            errmsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the first value of the explain_cost query converted with Val. The result is 0 when
    ''' no such query exists, when the query reports an error, or when an exception reaches
    ''' localerr. For aqt_type "O", a result of 0 is turned into -1.
    ''' </summary>
    Friend Function get_explain_cost(ByVal db As AQTDatabase, ByRef explainid As String, ByVal stmtno As Integer, ByVal db2390_plan_schema As String, ByVal stat As ToolStripStatusLabel) As Single
        On Error GoTo localerr
        Dim errmsg As String = ""
        Dim sql As String
        Dim result As String
        sql = ""
        get_explain_cost = 0
        If db.db_group.explain_cost > 0 Then
            sql = Get_System_Query(db, db.db_group.explain_cost).text
        Else
            err_msg_debug("modx ", "explaincost query not found", "")
            Exit Function
        End If
        sql = explain_replace_sql_parms(db, sql, explainid, stmtno, db2390_plan_schema)
        result = db.dbobj.GetDataOneVal(sql, errmsg)
        If errmsg = "" Then
            get_explain_cost = Val(result)
        End If
        If db.aqt_type = "O" And get_explain_cost = 0 Then
            get_explain_cost = -1
        End If
        Exit Function
localerr:
        err_msg_simple("modvx > get_explain_cost", Err.Description, "")
        get_explain_cost = 0
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first column whose lowercased name equals colname, or 0
    ''' when none does. The argument is not lowercased, so callers must pass lowercase names.
    ''' </summary>
    Friend Function GetColNo(ByVal qcols As Collection, ByVal colname As String) As Short
        Dim curcol As Short
        curcol = 0
        For Each colinfo As aqtdbinterface.aqtcolinfo In qcols
            curcol += 1
            If colinfo.colname.ToLower = colname Then
                Return curcol
            End If
        Next
        GetColNo = 0
    End Function

    ''' <summary>
    ''' Returns the first item with this query block and plan step, or Nothing. The Result root
    ''' added by GetDB2ZOSNodes answers the lookup for (0,0).
    ''' </summary>
    Private Function GetItemFromQBocknoPlanno(ByVal vxitems As Collection, ByVal qblockno As Integer, ByVal planno As Integer) As vxitem
        For Each vitem As vxitem In vxitems
            If vitem.qblockno = qblockno And vitem.planno = planno Then
                Return vitem
            End If
        Next
        Return Nothing
    End Function
End Module
