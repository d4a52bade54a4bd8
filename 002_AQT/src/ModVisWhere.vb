Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls

Module ModVisWhere


    '=================================================================================================================
    Friend Function DrawVisualWhere(diag As Controls.Diagram, dbawheres As Collection,
                                    vwopt As vwOptions, tabname As String) As String
        DrawVisualWhere = ""
        Try

            Dim firstnode As vwnode = Nothing

            '   Does the actual drawing and returns any error message
            Dim aqtnodes As New Collection() 'collection of vw types
            ' Clearing the model first means each call replaces the previous drawing.
            diag.Model.Clear()

            ' start node
            Dim startnode As New vwnode()
            With startnode
                .nodetype = 0 ' start
                .level = 0
                .nodetext = "Start"
            End With
            aqtnodes.Add(startnode)
            ' draw each of the wheres in the tab

            ' recalc indent levels for sections with different 
            ' brackets on different levels
            RecalcWhereLevels(dbawheres)
            Dim sections As Collection = SplitWhereIntoSections(dbawheres, 0)
            DrawSection(diag, True, aqtnodes, startnode,
                    sections, 0, firstnode)

            ' remove any unncecessary connector nodes
            '  to avoid too many connector lines
            ' eg from start node to more than one connector to end node

            RemoveUnnecessaryConnectors(aqtnodes)

            ' need to work out how many "levels" deep this is
            'using the lowest order one (ie outermost brackets) 
            ' to work out the levels
            ' Eg if we have A  AND (B or (c and (d or e)))  f
            '       A is at highest level as lowest order
            '      if there is no outer level e.g.  ( a OR b) AND (c OR d)
            '       then B and C come out at the same level- appropriate as they are 
            '      at equivalent levels except for the brackets
            CalculateLevels(startnode, 0)
            If dbug Then
                For Each node As vwnode In aqtnodes
                    err_msg_debug("vwDraw", node.ToString(), "")
                Next

            End If

            '   calc size of each set of nodes on each level
            CalcNodeSectionSize(startnode, vwopt)
            '   calc position of each node
            CalcNodePositions(startnode, 0, vwopt)

            '   draw the nodes
            DrawNodes(diag, aqtnodes, vwopt, tabname)

            ' Layout must come after DrawNodes so the model already holds every shape.
            If vwopt.UseAutoLayout Then applylayout(diag, vwopt) Else diag.LayoutManager = Nothing

            '   centre the diagram on the canvas
            CentreForm(diag)

            'draw a warning if brackets not balanced
            If Not CheckBrackets(dbawheres) Then
                ' This message is also what the caller gets back. An empty result means the
                ' brackets balanced.
                DrawVisualWhere = "Your Where clause has mismatched brackets. Results may be unexpected."
                DrawOneNode(diag, Nothing, DrawVisualWhere, vwopt, 9, 0, 0, 0)

            End If
            diag.View.ZoomType = ZoomType.Custom

        Catch ex As Exception
            err_msg_simple("vwDraw", ex.Message, "")
        End Try
        ' After an exception, returns whatever message had been set so far, usually empty.
        Return DrawVisualWhere
    End Function
    '====================================================================================================
    Private Function DrawOneNode(diag As Controls.Diagram, nd As vwnode, txt As String,
           vwopt As vwOptions, nodetype As Integer, lvl As Integer, xpos As Integer, ypos As Integer) As FilledPath
        ' draws a single visual where hint node
        Try
            '   nodetype= 0 for start node
            '             1 for end node
            '             2 for connector node
            '             3 for normal node
            '             9 for warning node
            '   xpos, ypos are the centre of the node.

            Dim wid As Integer
            Dim hgt As Integer
            Select Case nodetype
                Case 0
                    wid = vwopt.startwidth
                    hgt = vwopt.startheight
                Case 1
                    wid = vwopt.endsize
                    hgt = vwopt.endsize
                Case 2
                    wid = vwopt.connectorsize
                    hgt = vwopt.connectorsize
                Case 4  ' this is the visible start node 
                    wid = 0
                    hgt = 0
                Case Else
                    wid = vwopt.itemwidth
                    hgt = vwopt.itemheight
            End Select

            '   find the top left and bottom right from the centre
            xpos = xpos - wid / 2
            ypos = ypos - hgt / 2

            ' assume a rectangle node to start with
            Dim filleddiagrampath As FilledPath
            Select Case nodetype
                Case 0
                    filleddiagrampath = New Rectangle(xpos, ypos, vwopt.startwidth, vwopt.startheight)
                Case 1
                    filleddiagrampath = New Ellipse(xpos, ypos, vwopt.endsize, vwopt.endsize)
                Case 2
                    filleddiagrampath = New Ellipse(xpos, ypos, vwopt.connectorsize, vwopt.connectorsize)
                Case 4  ' invisible replacement start node
                    filleddiagrampath = New Ellipse(xpos, ypos, 1, 1)
                Case 9  '    warning node at top left
                    ' Fixed place and size; the given position and the vwopt sizes are ignored.
                    filleddiagrampath = New Rectangle(50, 0, 500, 40)
                Case Else
                    filleddiagrampath = New RoundRect(xpos, ypos, vwopt.itemwidth, vwopt.itemheight)
            End Select
            With filleddiagrampath
                .FillStyle.Type = FillStyleType.Solid
                .FillStyle.ForeColor = Color.Black
                Select Case nodetype
                    Case 0
                        .FillStyle.Color = Color.LightGreen
                        .LineStyle.LineColor = Color.Green
                    Case 1
                        .FillStyle.Color = Color.Blue
                        .LineStyle.LineColor = Color.Blue
                    Case 2
                        .FillStyle.Color = Color.Gray
                        .LineStyle.LineColor = Color.Gray
                    Case 9
                        .FillStyle.Color = Color.Red
                        .LineStyle.LineColor = Color.Red
                    Case Else
                        .FillStyle.Color = Color.Yellow
                        .LineStyle.LineColor = Color.RosyBrown
                        .LineStyle.LineWidth = 2
                        .LineStyle.LineJoin = Drawing2D.LineJoin.Miter

                End Select


                .EditStyle.AllowChangeHeight = False
                .EditStyle.AllowChangeWidth = False
                ' Only condition boxes can be selected and have a shadow.
                .EditStyle.AllowSelect = nodetype = 3
                .EditStyle.AllowRotate = False
                .EditStyle.AllowMoveX = False
                .EditStyle.AllowMoveY = False
                .EditStyle.AllowVertexEdit = False

                If nodetype = 3 Then filleddiagrampath.ShadowStyle.Visible = True

                ' Tag links the shape back to its vwnode; DrawOneConnector reads nodetype from it.
                .Tag = nd
                .ToolTipText = txt
            End With
            '   add text
            If txt <> "" Then
                Dim lbl As New Label()
                ' 37 characters plus "..." keeps every label at 40 characters or fewer. The
                ' warning text is always shown in full.
                If Len(txt) > 40 And nodetype <> 9 Then
                    lbl.Text = Left(txt, 37) & "..."
                Else
                    lbl.Text = txt
                End If
                lbl.FontStyle.Family = "Arial"
                lbl.FontStyle.Size = 8
                lbl.FontColorStyle.Color = Color.Black
                lbl.Position = Position.Center
                lbl.SizeToNode = True
                Select Case nodetype
                    Case 1
                        lbl.FontColorStyle.Color = Color.White
                    Case 9
                        lbl.FontColorStyle.Color = Color.White
                        lbl.FontStyle.Size = 10
                    Case Else
                        lbl.FontColorStyle.Color = Color.Black
                End Select

                filleddiagrampath.Labels.Add(lbl)
            End If

            ' draw the node
            diag.Model.AppendChild(filleddiagrampath)
            Return filleddiagrampath

        Catch ex As Exception
            err_msg_simple("vwOneNode", ex.Message, "")
            Return Nothing
        End Try
    End Function
    '=================================================================================================================
    Sub DrawSection(diag As Controls.Diagram, firstlevel As Boolean, aqtnodes As Collection,
                    ParentNode As vwnode,
                    WhereColl As Collection, lvl As Integer, ByRef EndNode As vwnode)
        'Draws where statements. A where statement may be on a simple statement x=2 or a group,
        '(a=b or c=d or e=f) AND (g=h or i=j)
        ' call this first level to get the start node
        ' it will then be called recursively to draw the boxes. It uses recursion to 
        ' deal with nested brackets.
        ' end result may vary on different screens, so depends on external layout
        ' vert versus horiz layout for example
        ' what matters is the richt links between nodes

        Dim subnodes As New Collection

        Dim xpos As Integer = 99
        Dim diagNode As FilledPath = Nothing
        Dim ToNode As vwnode = Nothing
        Dim childnodes As New Collection

        Try
            Dim KidParent As vwnode       ' which node should be the parent o the next node
            Dim PrevNode As vwnode        ' the node most recently added at this level
            Dim FirstOne As Boolean = True
            PrevNode = ParentNode
            For Each where In WhereColl
                Dim op As String
                If FirstOne Then

                    KidParent = PrevNode
                    FirstOne = False
                    ' The first item always hangs directly under ParentNode.
                    op = "AND"

                Else
                    If TypeOf where Is QWhere Then
                        op = CType(where, QWhere).prevop
                    Else
                        op = CType(where, vwWhereSection).prevop
                    End If
                    ' OR starts a new branch from ParentNode. Any other operator chains below the
                    ' previous item. For "A AND B OR C", A and C hang from ParentNode and B hangs
                    ' below A.
                    If op.ToUpper = "OR" Then KidParent = ParentNode Else KidParent = PrevNode

                End If
                If TypeOf where Is QWhere Then
                    Dim therewhere As QWhere = CType(where, QWhere)

                    ToNode = New vwnode
                    With ToNode
                        .nodetype = 3
                        .prevop = op.ToUpper
                        .nodetext = therewhere.expression
                        .level = KidParent.level + 1
                        .w = therewhere
                    End With
                    ' add to the list of nodes
                    aqtnodes.Add(ToNode)
                    KidParent.children.Add(ToNode)
                    ToNode.parents.Add(KidParent)
                Else
                    'recursively work through any groups

                    Dim thesewheres As vwWhereSection = CType(where, vwWhereSection)
                    Dim WS As Collection = SplitWhereIntoSections(thesewheres.wheres, lvl + 1)
                    ' ToNode comes back as the node that closes the group, so the next item chains
                    ' from, or branches past, the whole group.
                    DrawSection(diag, False, aqtnodes, KidParent, WS, lvl + 1, ToNode)
                    ToNode.WhereGroupStartNode = KidParent
                    KidParent.WhereGroupEndNode = ToNode

                End If
                ' For a group this records its closing node, so the leaf test below sees the
                ' group's end and not its first item.
                subnodes.Add(ToNode)

                PrevNode = ToNode    'keep track of where we are up to drawing a conditional

            Next where

            ' add in end node
            ' but only if more than one node on a level
            ' and we are on first level, or there is more than one node on sublevel
            Dim leaves As New Collection
            For Each n As vwnode In subnodes
                If n.children.Count = 0 Then leaves.Add(n)
            Next
            ' On the first level any leaf closes into the End node. On a sublevel a connector is
            ' only made when two or more branches must join. A single leaf becomes the end itself.
            Dim realendnode As Boolean = leaves.Count > 1 Or (firstlevel And leaves.Count > 0)
            ' don't add an end node if nothing down that tree
            ' otherwise a dangling connector is drawn out of the bottom of the where group
            If leaves.Count = 0 Then
                EndNode = Nothing
            ElseIf realendnode Then
                EndNode = New vwnode
                With EndNode
                    If firstlevel Then
                        .nodetype = 1  ' end
                        .nodetext = "End"
                    Else
                        .nodetype = 2 ' connector
                        .nodetext = "c"
                    End If
                End With
                aqtnodes.Add(EndNode)

                ' add parent and child connectors to the leaf nodes
                For Each leaf As vwnode In leaves
                    leaf.children.Add(EndNode)
                    EndNode.parents.Add(leaf)
                Next
            Else
                ' Collection indexes start at 1.
                EndNode = leaves(1)

            End If


        Catch ex As Exception
            err_msg_simple("vwSection", ex.Message, "")
        End Try
    End Sub
    '=================================================================================================================
    Private Sub DrawOneConnector(diag As Controls.Diagram, fromnode As FilledPath, tonode As FilledPath, txt As String)
        Try
            If fromnode Is Nothing Or tonode Is Nothing Then Exit Try
            ' if adding a connector to and from the same node, then make sure
            '   the nodes keep the same port numbers
            ' otherwise multiple connectors from node get swapped onto different ports
            ' not sure why. It may be a defect in the component


            Dim connector As New LineConnector(CType(fromnode, Node).PinPoint, CType(tonode, Node).PinPoint)

            connector.LineStyle.LineColor = Color.RosyBrown
            connector.LineStyle.LineWidth = 2
            With connector.HeadDecorator
                .DecoratorShape = DecoratorShape.DiamondSolid
                .Size = New SizeF(8, 8)
                .FillStyle.Color = Color.RosyBrown
                .LineStyle.LineColor = Color.RosyBrown

            End With
            ' force connectors to go from and to centre of boxes
            Dim fromPort As ConnectionPoint = New ConnectionPoint()
            fromPort.Position = Position.BottomCenter
            fromPort.Tag = "b"
            Dim toport As ConnectionPoint = New ConnectionPoint()
            toport.Position = Position.TopCenter
            toport.Tag = "t"
            Dim ndfrom As Node = fromnode
            Dim ndto As Node = tonode
            ' Ports are added on every call, so a node with several links gets one new port for
            ' each link.
            ndfrom.Ports.Add(fromPort)
            ndto.Ports.Add(toport)
            fromPort.Visible = False
            toport.Visible = False

            ' Both shapes must carry a vwnode in Tag. Shapes drawn with a Nothing tag, such as the
            ' warning and the invisible node, must not be passed here.
            Dim fromtype As Integer = CType(ndfrom.Tag, vwnode).nodetype
            Dim totype As Integer = CType(ndto.Tag, vwnode).nodetype

            ' force the bottom centre or top centre port on the start and end nodes
            If fromtype = 0 Or fromtype = 2 Then fromPort = ndfrom.CentralPort
            If totype = 1 Or totype = 2 Then toport = ndto.CentralPort

            ' connect the connector to those ports
            fromPort.TryConnect(connector.TailEndPoint)
            toport.TryConnect(connector.HeadEndPoint)


            connector.TailEndPoint.AllowMoveX = False
            connector.TailEndPoint.AllowMoveY = False
            connector.HeadEndPoint.AllowMoveX = False
            connector.HeadEndPoint.AllowMoveY = False
            connector.AllowLabelDrag = False
            diag.Model.AppendChild(connector)

        Catch ex As Exception
            err_msg_simple("vwConn", ex.Message, "")
        End Try
    End Sub
    '====================================================================================================================
    Sub applylayout(diag As Controls.Diagram, vwopt As vwOptions)
        Try


            Dim rot As Integer
            If vwopt.horiz Then
                ' Horizontal means the hierarchy is rotated by -90.
                rot = -90
            Else
                rot = 0
            End If
            ' Declared as Object, so the members set below are bound late and need Option Strict
            ' Off.
            Dim layoutmgr As Object = New HierarchicLayoutManager(diag.Model, rot, 20, 20)

            diag.LayoutManager = layoutmgr

            With layoutmgr
                .HorizontalSpacing = 20
                .VerticalSpacing = 20
                .AutoLayout = True
                .UpdateLayout(Nothing)
            End With
        Catch ex As Exception
            err_msg_simple("vwLayout", ex.Message, "")

        End Try
    End Sub
    '==================================================================================================================================
    Friend Sub CentreForm(diag As Controls.Diagram)

        Dim width_ratio As Short = 100

        Try

            diag.View.Origin = New Point(0, 0)
        Catch ex As Exception
            err_msg_simple("vwCenter", ex.Message, "")
            GoTo c1
        End Try

        Exit Sub
c1:
    End Sub

    '=================================================================================================================
    Function SplitWhereIntoSections(wheres As Collection, lvl As Integer) As Collection
        ' splits the where list into blocks, sections separated by fully enclosing brackets
        '  Eg   A or (B and C) or D is split into A  and  (B and C) and D
        '  if blocks are  ((a and b) or (c or d) or e)
        '      either completely separated or completely contain each other to contain each other
        'does not check that brackets are actually in pairs so could in theroy include the start of some brackets with the end of some brackets,
        ' but that really is far too likely to be a user error anyway so I do not wish to handle it
        'lvl is the indent level at the start of thet bracketed sub groupps
        Dim ret As New Collection
        Dim curwheres As New vwWhereSection
        Try
            For Each where As QWhere In wheres
                ' Depth left after this where's own right brackets. At or below lvl, this where
                ' closes back to the section's level.
                Dim l As Integer = where.indentlevel - where.rbrak
                If l <= lvl Then
                    ' A group is open, so this where is its last member and the group is closed.
                    If curwheres.wheres.Count > 0 Then
                        curwheres.wheres.Add(where)
                        ret.Add(curwheres)
                        curwheres = New vwWhereSection
                    Else
                        ret.Add(where)
                    End If
                Else
                    If curwheres.wheres.Count = 0 Then
                        ' The group takes the prevop of its first where, which is the operator
                        ' joining the whole bracket to whatever comes before it.
                        curwheres.prevop = where.prevop
                    End If

                    curwheres.wheres.Add(where)
                End If
            Next

            ' An unclosed group at the end still becomes a section, so no where is dropped when
            ' brackets don't balance.
            If curwheres.wheres.Count > 0 Then
                ret.Add(curwheres)
            End If
            If dbug Then
                err_msg_debug("vwSplit", "", "")
                err_msg_debug("vwSplit", WheresToString(wheres), "")
                err_msg_debug("vwSplit", "Split into " & ret.Count & " parts. Op=" & curwheres.prevop, "")
                For Each part In ret
                    If TypeOf (part) Is vwWhereSection Then
                        err_msg_debug("vwSplit", WheresToString(CType(part, vwWhereSection).wheres), "")

                    Else
                        err_msg_debug("vwSplit", CType(part, QWhere).ToString(), "")
                    End If
                Next
                err_msg_debug("vwSplit", "", "")

            End If
        Catch ex As Exception
            err_msg_simple("vwSplit", ex.Message, "")
        End Try


        Return ret
    End Function
    '=================================================================================================================
    Function WheresToString(coll As Collection) As String
        WheresToString = ""
        For Each w As QWhere In coll
            WheresToString &= w.ToString & " "
        Next

    End Function
    '=================================================================================================================
    Sub DrawNodes(diag As Controls.Diagram, nodes As Collection, vwopt As vwOptions, tabname As String)
        ' draws from click=start to end
        'insert end node

        Try
            If nodes Is Nothing Then Exit Try
            ' draw the start node
            Dim firstnode As FilledPath = DrawOneNode(diag, Nothing, "s", vwopt, 4, 0, 1, 1)
            ' Extra 1x1 node with no vwnode behind it. It is kept out of the layout and never
            ' connected, because it is not in nodes.
            firstnode.ExcludeFromLayout = True
            ' draw the other nodes
            For Each nd As vwnode In nodes
                If nd.subwheres Is Nothing Then
                    ' a single node level
                    Dim xpos As Integer = nd.xpos
                    Dim ypos As Integer
                    If nd.level = 0 Then
                        ypos = 40
                    Else
                        ' With the defaults, level 1 is drawn at 50+0+20+50 = 120 and level 2 at
                        ' 50+50+40+50 = 190.
                        ypos = vwopt.startheight + (nd.level - 1) * (vwopt.itemheight) + (nd.level * vwopt.y_GapBetweenItems) + 50
                    End If
                    ' The End circle sits 20 lower than its level.
                    If nd.nodetype = 1 Then ypos += 20
                    Dim w As QWhere = nd.w
                    Dim nodep As String = ""
                    If w IsNot Nothing Then
                        nodep = w.GenWhereClause
                    Else
                        Select Case nd.nodetype
                            Case 0  ' start
                                nodep = tabname
                            Case 1  ' end
                                nodep = "Result"
                            Case 2  ' connector
                                nodep = ""

                        End Select
                    End If
                    If Not nd.deleted Then nd.node = DrawOneNode(diag, nd, nodep, vwopt, nd.nodetype, 0, xpos, ypos)

                Else
                    'sub where
                    For Each subnode As vwnode In nd.subwheres
                        DrawNodes(diag, subnode.subwheres, vwopt, "")
                    Next

                End If

            Next
            ' draw the connectors
            For Each fromNode As vwnode In nodes
                For Each ToNode As vwnode In fromNode.parents
                    If ToNode.node IsNot Nothing Then
                        DrawOneConnector(diag, ToNode.node, fromNode.node, "")
                    End If
                Next
            Next
        Catch ex As Exception
            err_msg_simple("vwNodes", ex.Message, "")
        End Try

    End Sub

    Function CalcNodeSectionSize(n As vwnode, vwopt As vwOptions) As Integer
        ' calculates the size of all the nodes and children aat that level
        ' it returns this value for the node
        ' it also sets the node's size as this value
        Dim ret As Integer
        Try
            ' Smallest band a node can have is its box plus a gap on each side: with the defaults
            ' 100 + 2*10 = 120.
            Dim buff As Integer = vwopt.itemwidth + (vwopt.x_GapBetweenItems * 2)
            Dim totwid As Integer = 0
            For Each child As vwnode In n.children
                totwid += CalcNodeSectionSize(child, vwopt)
            Next
            ' The band grows to hold all children side by side.
            If totwid > buff Then buff = totwid
            ' A merge node is reached once for each parent. Its width is split so the shares
            ' counted under each parent add up to one band, e.g. 120 with 3 parents gives 40 each.
            ' Assigning to an Integer rounds, so 120/7 gives 17.
            If n.parents.Count > 1 Then buff = buff / n.parents.Count ' so that when added up together they come to the correct total

            n.nodegroupsize = buff
            If dbug Then err_msg_debug("vwSecS", "nodesize=" & buff & " " & n.ToString, "")
            ret = buff

        Catch ex As Exception
            err_msg_simple("vwSecS", ex.Message, "")
        End Try

        Return ret

    End Function
    '==========================================================================================================================
    Sub CalcNodePositions(n As vwnode, xoffset As Integer, vwopt As vwOptions)
        ' allocates an positioln to all the nodes again relative to canvas
        Dim w As Integer
        Try


            ' our location depends on our parents--- we are the rightmost of our parents children
            ' so calc left most child of our parents

            If n.parents.Count = 0 Then
                w = vwopt.startwidth
            ElseIf n.children.Count = 0 Then
                w = vwopt.endsize
            Else
                w = vwopt.itemwidth
            End If
            n.offset = xoffset
            ' xpos is the centre of the node's band, e.g. offset 0 and size 240 give 120.
            n.xpos = (xoffset + n.nodegroupsize / 2)


            ' check if any parent of this node has more than
            ' one node at its level. If not use its x posn
            ' this prevents where groups being separated into seperate connecting 
            ' links if there are other links from above
            If n.parents.Count = 1 Then
                ' A single parent with a single child puts the child directly below it, even if
                ' the band sum would put it elsewhere.
                Dim p As vwnode = n.parents(1)
                If p.children.Count = 1 Then
                    n.xpos = p.xpos
                End If

            End If
            ' now a special case check if we have more than one parent
            '               then we should be in the middle of the parents
            Dim OK As Boolean = True
            If n.parents.Count > 1 Then
                Dim totpos As Integer = 0
                Dim maxlvl As Integer = 0
                For Each np As vwnode In n.parents
                    totpos += np.xpos
                    ' An xpos of 0 is read as "parent not placed yet". This routine is reached
                    ' once for each parent, so only the call that comes after every parent has a
                    ' position lays out the children.
                    If np.xpos = 0 Then OK = False
                    If np.level > maxlvl Then maxlvl = np.level
                Next
                If OK Then
                    ' A node joined from several branches is centred between its parents, e.g.
                    ' parents at 120 and 240 give 180. Its level is pushed one below the deepest
                    ' parent, overriding what CalculateLevels set.
                    n.xpos = totpos / n.parents.Count
                    n.level = maxlvl + 1
                End If

            End If

            ' layout our children
            If n.children.Count > 0 And OK Then
                ' find out left most position to work from for the children
                ' Ie we need to shift things to the left if the above node is near the right
                'Skip if any of the parents was to the left of us

                '  find  bounds of all our children
                Dim childwid As Integer = 0
                For Each node As vwnode In n.children
                    childwid += node.nodegroupsize
                Next
                ' Children are centred under this node, e.g. xpos 180 with two children of 120
                ' gives xoffset 60, so they land at 120 and 240.
                xoffset = n.xpos - childwid / 2
                If xoffset = 0 Then xoffset = 0

                'layout our children
                Dim xoff As Integer = xoffset
                For Each node As vwnode In n.children
                    CalcNodePositions(node, xoff, vwopt)
                    xoff += node.nodegroupsize
                Next


            End If

        Catch ex As Exception
            err_msg_simple("vwNPos", ex.Message, "")
        End Try


    End Sub

    Sub RecalcWhereLevels(wheres As Collection)
        ' first recalculate the indent levels
        ' so that there is no "left over" indentation at the end
        ' as indentation requires an end bracket
        ' eg  if where statement has (()) then it has 2 levels of indents first
        ' but it is possible that statement is a=b and (c=d and (e=f
        ' which just has 2 lefts brackets and one right bracket
        ' which messes up the rest of it all
        ' also if the where clause is (a=b and (c=d or (b=2)

        Try
            Dim l As Integer
            For Each w As QWhere In wheres
                ' indentlevel counts this where's left brackets but not its right ones. For "(a=b
                ' and (c=d))", a gets 1, c gets 2, and the running depth returns to 0.
                l += w.lbrak
                w.indentlevel = l
                l -= w.rightbrak

            Next
        Catch ex As Exception


        End Try
    End Sub

    Sub RemoveUnnecessaryConnectors(aqtnodes As Collection)
        ' removes any connector nodes if they have only a single child connector
        ' it then passes any childen to the parent of the old node
        ' this is to avoid a connector coming from beginning of a where group to the first item in the group
        ' when it can just come from the beginning to a line below the group
        ' eg  a where (b or d or e) next where
        ' should not draw a line from to the block of nodes b, d e  followed by a second
        ' line from node b,d,e  to the next where node
        ' we want the following  ( where c  or replace the connector nodes with real where nodes
        'in all cases.)
        ' Where>  Group
        '         grp  c
        '        | 
        ' where>   d
        Try
            For Each node As vwnode In aqtnodes
                ' A connector with one child adds nothing, so its parents are linked straight to
                ' that child.
                If node.nodetype = 2 And node.children.Count = 1 And Not node.deleted Then
                    ' change all links from parents to connector to point to child
                    Dim child As vwnode = node.children(1)
                    node.children.Clear()
                    child.WhereGroupStartNode = node.WhereGroupStartNode
                    If node.WhereGroupStartNode IsNot Nothing Then node.WhereGroupStartNode.WhereGroupEndNode = child
                    ' remove parent link from child to connector
                    ' (note that new parent of child is the parent of the old node)
                    Dim nc As Integer = child.parents.Count
                    ' Searches from the end and removes only one link to the connector.
                    For ncnt As Integer = nc To 1 Step -1
                        If Object.Equals(child.parents(ncnt), node) Then
                            child.parents.Remove(ncnt)
                            Exit For
                        End If
                    Next

                    For Each parent As vwnode In node.parents
                        parent.children.Clear() ' clear link from parent to node
                        parent.children.Add(child)
                        child.parents.Add(parent)


                    Next
                    ' The node stays in aqtnodes. The flag stops DrawNodes drawing it, so its
                    ' shape stays Nothing and any connector to or from it is skipped.
                    node.deleted = True
                End If
            Next


        Catch ex As Exception
            err_msg_simple("vwRem", ex.Message, "")
        End Try


    End Sub

    '=================================================================================================================
    Sub CalculateLevels(snode As vwnode, lvl As Integer)
        ' calculate levels = ie distance from start node
        ' note level = 0 at start node
        '               1 at all children regardless of branching
        'instead of 
        '  start -> A
        '  start -> B -> C
        '  start -> D -> E->F
        ' want   A,b,d to be at same level


        Try

            ' Level only ever rises, so a node reached by several paths gets its longest distance
            ' from start. With start→A→End and start→B→C→End, End gets level 3.
            If snode.level < lvl Then
                snode.level = lvl

            End If
            For Each node As vwnode In snode.children
                CalculateLevels(node, snode.level + 1)
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Function CheckBrackets(QWheres As Collection) As Boolean
        ' check if brackets are balanced
        Dim leftbraks, rightbraks As Integer
        Dim ret As Boolean = True
        Try
            For Each w As QWhere In QWheres
                leftbraks += w.lbrak
                rightbraks += w.rbrak
                ' A right bracket seen before enough left ones fails at once, even when the totals
                ' match, e.g. "a) or (b".
                If leftbraks < rightbraks Then
                    Return False
                End If

            Next
            ret = leftbraks = rightbraks
        Catch ex As Exception

        End Try

        Return ret

    End Function

    '=================================================================================================================
    Sub vwInitDiagram(diag As Controls.Diagram, oc As OverviewControl)
        Try
            diag.View.ZoomIncrement = 20
            diag.View.ZoomType = ZoomType.Fit
            diag.AutoScrolling = True
            diag.Model.SizeToContent = True
            diag.Model.BottomMargin = 30
            diag.Model.RightMargin = 10
            diag.Model.BoundaryConstraintsEnabled = False

            Dim hd As Header = diag.Model.HeaderFooterData.Header
            hd.Visible = True
            If Not oc Is Nothing Then
                With oc
                    .Diagram = diag
                    .Visible = True
                    .Dock = DockStyle.Fill
                    .BorderStyle = BorderStyle.FixedSingle
                    .Show()
                    .BringToFront()
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub
    '=================================================================================================================
    Friend Sub vwZoom(diag As Controls.Diagram, zoomtype As Integer)
        ' implement the Zoom Options
        Try
            ' 0 zooms in, 1 zooms out, any other value shows actual size.
            Select Case zoomtype
                Case 0  ' zmi
                    diag.View.ZoomIn()
                Case 1  ' zmo
                    diag.View.ZoomOut()
                Case Else ' zma
                    diag.View.ZoomToActual()
            End Select
            diag.View.ZoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Custom
        Catch ex As Exception

        End Try
    End Sub

    '================================================================================================================================
    Friend Class vwnode
        Public node As FilledPath
        ''' <summary>
        ''' 0 start, 1 end, 2 connector, 3 condition. DrawOneNode also takes 4 for the invisible
        ''' node and 9 for the warning.
        ''' </summary>
        Public nodetype As Integer         ' type Start,End, select, rectangle
        Public nodetext As String = ""
        Public parents As New Collection
        Public children As New Collection
        Public prevop As String = "" ' text to go on link to here
        ''' <summary>
        ''' CalcNodePositions stores the node's centre here. The left edge of its band is kept in
        ''' offset.
        ''' </summary>
        Public xpos As Integer         ' node left pos
        Public subwheres As Collection  ' if this node represents a where group bracketed
        Public level As Integer       ' level of node in graph.
        Public w As QWhere
        ''' <summary>
        ''' For a merge node this is its share for each parent, not the full band.
        ''' </summary>
        Public nodegroupsize As Integer   ' total size of node plus all children
        Public deleted As Boolean = False
        Public WhereGroupStartNode As vwnode
        Public WhereGroupEndNode As vwnode
        Public offset As Integer  ' the x pos of the left hand corner of it's section

        Public Overrides Function ToString() As String
            ToString = ""
            If subwheres Is Nothing Then
                Dim pt As String = ""
                Dim ct As String = ""
                For Each p As vwnode In parents
                    pt &= p.nodetext & ";"
                Next
                For Each c As vwnode In children
                    ct &= c.nodetext & ";"
                Next
                ToString = ToString & "type=" & nodetype & "  nodesize=" & nodegroupsize & " level=" & level & " " & nodetext &
                    IIf(pt = "", "", " Parent=" & pt) & IIf(ct = "", "", " Children=" & ct)

            Else
                For Each nd As vwnode In subwheres
                    ToString &= "     " & nd.ToString & vbLf

                Next
            End If
        End Function

    End Class
    '================================================================================================================================
    Friend Class vwnodeinfo
        Public Node As FilledPath
        Public HasEndConnector As Boolean
    End Class
    '================================================================================================================================
    Friend Class vwWhereSection
        Public prevop As String
        Public wheres As New Collection
    End Class
    '================================================================================================================================
    Friend Class vwOptions
        Public horiz As Boolean = False
        Public itemwidth As Integer = 100
        Public itemheight As Integer = 50
        Public connectorsize As Integer = 20
        Public endsize As Integer = 50
        Public startheight As Integer = 50
        Public startwidth As Integer = 100
        Public x_GapBetweenItems As Integer = 10
        Public y_GapBetweenItems As Integer = 20
        Public UseAutoLayout As Boolean = False
    End Class

End Module
