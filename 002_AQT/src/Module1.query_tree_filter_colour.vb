' A grab bag of helpers for the Module1 partial module, covering column types, foreign keys,
' queries and UI appearance. Column-type text is split into a base type, length and scale. A
' table's first foreign-key target is looked up for one column. The personal and shared query
' directories are shown as a tree, and changes to shared queries are gated on the
' AllowChangeSharedQueries option. Leading WITH clauses are split into QWith entries, and text
' boxes and tree nodes are coloured according to the UseSystemColors option.
Option Strict Off
Option Explicit On
Imports System.Management
Imports System.IO
Imports System.Collections.ObjectModel

Partial Module Module1


    ''' <summary>
    ''' Splits a full column type into its parts. For decimal(10,2), coltype gets the text before
    ''' the bracket ("decimal"), and the bracketed text "10,2" is split at the comma into collen 10
    ''' and coldec 2. coltype_short comes from mapping coltype through col_type_rev and col_type2
    ''' for the database group.
    ''' </summary>
    Public Sub unformat_column_type(ByVal db As AQTDatabase, ByVal coltypefull As String, ByRef coltype As String, ByRef coltype_short As String, ByRef collen As Integer, ByRef coldec As Integer)
        'before calling this the collen should have been assigned to len
        Dim len1 As String

        ' The outputs are reset first, so a type with no brackets leaves collen and coldec at 0.
        ' Any exception is swallowed and leaves whatever had been assigned up to that point.
        collen = 0
        coldec = 0
        coltype = ""

        Try
            'up to first blank - may include left bracket
            coltype = text_before(coltypefull, "(")
            len1 = text_between_brak(coltypefull, 1) 'between brackets
            If len1 <> "" Then
                split_two_num(len1, ",", collen, coldec)
            End If
            coltype_short = col_type2(col_type_rev(db.db_group, coltype, False))
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns in rtab and rcol the related table (quoted for db) and related column of the first
    ''' foreign-key join that includes colname. Both are left as empty strings when there is no such
    ''' join.
    ''' </summary>
    Public Sub GetFKForColumn(ByVal db As AQTDatabase, ByVal tab As QTab, ByVal colname As String, ByRef rtab As String, ByRef rcol As String)
        rtab = ""
        rcol = ""

        'get the first FK if there is one
        tab.GetAllJoinsForTable()


        Dim j As QTabJoin
        Dim jc As QTabJoinCol

        ' Only joins flagged isfkjoin are searched, and the first match in TabJoins order wins
        ' because the sub exits at once.
        For Each j In tab.TabJoins
            If j.isfkjoin Then
                For Each jc In j.JoinCols
                    If jc.colname = colname Then
                        'found
                        rtab = j.rel_tabname_quoted(db)
                        rcol = jc.rel_colname
                        Exit Sub
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Probes for the table by running a count query against it. An empty reply from SQLExecD is
    ''' taken to mean the statement ran, so the table exists.
    ''' </summary>
    Public Function table_exists(ByVal db As AQTDatabase, ByVal table_name As String) As Boolean
        Dim sql_str As String
        Dim ans As String
        sql_str = "select count(*) from " & table_name
        ans = SQLExecD(db, sql_str, False, "", True, True, Nothing, 0, Nothing)
        Return ans = ""
    End Function

    'returns "Signon" - used to be utility name HyperQuick Login that was suppressed
    Public Function recent_signon_entry() As String
        recent_signon_entry = "Signon"
    End Function

    ''' <summary>
    ''' Each form is shrunk only once per session: its Name is recorded in fonts_changed, and a
    ''' later call for a form of the same name returns before touching any control.
    ''' </summary>
    Friend Sub set_form_font(ByVal f As Form)

        If fonts_changed Is Nothing Then fonts_changed = New Collection()

        Dim form_name As String
        For Each form_name In fonts_changed
            If form_name = f.Name Then
                Exit Sub
            End If
        Next
        fonts_changed.Add(f.Name)

        Dim c As Control
        For Each c In f.Controls
            set_control_font(c)
        Next

    End Sub

    ''' <summary>
    ''' Walks the control tree recursively and reduces the font by 2 points only on leaf controls.
    ''' Containers keep their own font and just pass the call down to their children.
    ''' </summary>
    Private Sub set_control_font(ByVal c As Control)
        If c.Controls.Count > 0 Then
            Dim cc As Control
            For Each cc In c.Controls
                set_control_font(cc)
            Next
        Else
            c.Font = New Font(c.Font.FontFamily, c.Font.Size - 2, c.Font.Style)
        End If
    End Sub

    ''' <summary>
    ''' A query counts as updateable only when the parsed SQL names exactly one table and is neither
    ''' a UNION nor grouped. In that case tabname gets that table's quoted name.
    ''' </summary>
    Friend Function IsUpdateableQuery(ByVal db As AQTDatabase, ByVal sql As String, ByRef hasOrderBy As Boolean, Optional ByRef tabname As String = "") As Boolean
        tabname = ""

        Try
            Dim cqb As New aqtQB
            cqb.InterpretSQL(db, sql, False)
            ' hasOrderBy is set before the single-table test, so callers get it even when the
            ' function returns False. A parse exception leaves it untouched.
            hasOrderBy = cqb.HasOrderByClause

            If cqb.QTabs.Count <> 1 Or cqb.IsUnion Or cqb.GroupBy Then
                Return False
            End If

            tabname = CType(cqb.QTabs(1), QTab).tabname_quoted
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses a WITH statement by spacing out "as(" and ")as" so that "as" becomes its own token,
    ''' then looks for the bracketed text after a later "as". If nothing matches, it returns the
    ''' input unchanged.
    ''' </summary>
    Private Function unused_parse_WITH_statement(ByRef sql As String) As String
        Const subname = "unused_parse_with_statement"
        Dim ans As String
        Dim sl As Collection
        Dim slc As Short


        ans = sql
        Try
            'handle occurences of as( 
            sql = Replace(sql, "as(", "as (", , , CompareMethod.Text)
            sql = Replace(sql, ")as", ") as", , , CompareMethod.Text)

            'strip as at beginning
            sl = splitup_line_coll(sql, " ", True, True, True, "", True, False, False, False, False, False, False, False) 'need to do in two parts
            For slc = 3 To sl.Count
                If CStr(sl(slc)).ToLower = "as" Then
                    If slc > sl.Count Then Exit For
                    Dim s As String : s = sl(slc + 1)
                    If s.StartsWith("(") Then
                        Dim i As Integer = findstring(s, 2, outlen, ")", True, "", False, "", True, False, False, False, True)
                        If i > 0 Then
                            s = Mid(s, 2, i - 2)
                            Return s
                        Else
                            s = Mid(s, 2)
                            Return s
                        End If
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

        Return ans

    End Function

    'just checks not on shared directory if set
    Public Function CanChangeQuery(ByVal fname As String, ByVal changetype As String, Optional ByVal showmsg As Boolean = True) As Boolean
        CanChangeQuery = True
        If fname.StartsWith(opt.SharedQueryDirectory.value, StringComparison.CurrentCultureIgnoreCase) Then
            Select Case opt.AllowChangeSharedQueries.value
                Case 0
                    If showmsg Then
                        Dim msg As String
                        If changetype = "createdir" Then
                            msg = "Cannot create a directory in the Shared Queries directory"
                        Else
                            msg = "Cannot " & changetype & " a shared query"
                        End If
                        MsgBox(msg & "." & vbCrLf & "To allow access, see Options > User Rights.")
                    End If
                    Return False
                Case 1
                    If changetype = "" Then Return True 'not important message
                    If showmsg Then
                        If changetype = "createdir" Then
                            Return MsgBox("You are about to create a directory in the Shared Queries directory. Continue?", vbYesNo) = MsgBoxResult.Yes
                        Else
                            Return MsgBox("You are about to " & changetype & " a Shared Query. Continue?", vbYesNo) = MsgBoxResult.Yes
                        End If
                    Else
                        Return False
                    End If
                Case 2
                    Return True
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' A silent variant of the check above: only setting 0 refuses a change under the shared
    ''' directory, and settings 1 and 2 both allow it.
    ''' </summary>
    Public Function CanChangeQuery(ByVal fname As String) As Boolean
        CanChangeQuery = True
        If fname.StartsWith(opt.SharedQueryDirectory.value, StringComparison.CurrentCultureIgnoreCase) Then
            Select Case opt.AllowChangeSharedQueries.value
                Case 0
                    Return False
                Case 1
                    Return True
                Case 2
                    Return True
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the query tree from scratch. Node keys are full directory paths, so a node's Name
    ''' can be used as the path for that directory.
    ''' </summary>
    Friend Sub ShowQueryTree(ByRef tv As TreeView, ByVal ShowSharedQueries As Boolean)

        Const subname = "show_tree"

        On Error GoTo bad_show_tree

        tv.ImageList = dbamdi.imagetab
        tv.Nodes.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim t As TreeNode
        Dim p, pp As String

        pp = opt.querydir.value
        Dim nd As TreeNode = tv.Nodes.Add(pp, "Queries", "run", "run")
        ShowQueryTreeOne(pp, nd)
        nd.SelectedImageKey = "open"

        'add the shared directory
        If ShowSharedQueries Then
            p = opt.SharedQueryDirectory.value
            ' The shared root is added only when it is set, exists on disk and differs from the
            ' personal directory. Only then is the first root renamed to tell the two apart.
            If p <> "" And direxists(p) And p <> pp Then
                nd.Text = "Personal Queries"
                t = tv.Nodes.Add(p, "Shared Queries", "run", "open")
                ShowQueryTreeOne(p, t)
            End If
        End If

        tv.Nodes(0).Expand()

        Exit Sub

' Any failure, including one in a nested directory scan, is reported once and leaves the tree as
' far as it was built.
bad_show_tree:
        err_msg_simple(subname, Err.Description, "")
    End Sub

    'note this recursive so also gets for all subdirectories
    Private Sub ShowQueryTreeOne(ByVal fdir As String, ByVal nd As TreeNode)

        Const subname = "query_show_tree_one"

        On Error GoTo exit_qt1
        'UPGRADE_WARNING: Called 'timer' has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F70B29"'
        Dim st_time As Double = Microsoft.VisualBasic.DateAndTime.Timer
        Dim di As New System.IO.DirectoryInfo(fdir)
        Dim dir As IO.DirectoryInfo
        Dim col As New Collection
        Dim s2c As ModString.twovals

        For Each dir In di.GetDirectories()
            s2c = New ModString.twovals(dir.Name, dir.FullName)
            col.Add(s2c)
        Next

        For Each s2c In ModString.collection_sort2(col, True)
            Dim t = New TreeNode
            t.Text = s2c.s1
            t.Name = s2c.s2
            t.ImageKey = "closed"
            t.SelectedImageKey = "open"
            nd.Nodes.Add(t)
            ShowQueryTreeOne(s2c.s2, t)
        Next

        'UPGRADE_WARNING: Couldn't resolve default property of object st_time. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: Called 'timer' has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2F70B29"'
        st_time = Microsoft.VisualBasic.DateAndTime.Timer - st_time
        ' The elapsed time covers this directory and all directories below it, and is traced only
        ' in debug mode.
        If dbug Then mod_trace("query_show_tree", fdir, st_time.ToString, "", "", "", "", "", "")
        Exit Sub

' An error stops the scan of this directory only. Control returns to the parent level, which
' carries on with its remaining siblings.
exit_qt1:
        err_msg_simple(subname, Err.Description, fdir)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the current Windows user's SID string when its length exceeds SQL_ODBC_VER, and
    ''' Nothing otherwise or on any exception.
    ''' </summary>
    Friend Function Get_User_SID() As String

        Try
            Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
            If Not identity Is Nothing Then
                Dim sid As String = identity.User.Value
                Dim strid As String = sid
                If Len(strid) > SQL_ODBC_VER Then
                    Return sid
                End If
            End If
        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Splits a statement that starts with the WITH keyword into its table expressions and the main
    ''' query. The function returns the text from the main SELECT onward, and fills tabexpressions
    ''' with one QWith per "name (cols) as (expr)" clause.
    ''' </summary>
    Friend Function Interpret_WITH_statement(ByVal sql As String, ByRef tabexpressions As Collection) As String
        Const subname = "Interpret_WITH_statement"
        Dim s1, s2 As String
        Dim i As Integer
        Dim ans As String
        Dim cc As Short

        ' Unless parsing gets far enough to find the main SELECT, the original SQL is returned and
        ' tabexpressions stays empty.
        ans = sql
        tabexpressions = New Collection

        Try

            sql = Trim(sql)
            If sql.StartsWith(AQT_WITH, StringComparison.CurrentCultureIgnoreCase) = False Then
                If dbug Then mod_trace(subname, "Not a WITH stmt", "", "", "", "", "", "", "")
                Exit Try
            End If
            ' Skips the first four characters of the keyword before searching for the main SELECT.
            sql = Mid(sql, 5).Trim

            'look for statement
            i = findstring(sql, 1, outlen, AQT_SELECT, True, "", False, "", False, True, False, False, True)
            If i = 0 Then
                If dbug Then mod_trace(subname, "Cannot find SELECT clause", "", "", "", "", "", "", "")
                Exit Try
            End If

            ' s1 holds the comma-separated clause list, and s2 holds the main query that is
            ' returned.
            s1 = Left(sql, i - 1) 'statements
            s2 = Mid(sql, i) 'actual select

            'X as (), y as ()
            Dim sl = splitup_line_coll(s1, ",", True, True, True, "", True, False, False, False, False, False, False, False)
            Dim tabexpr As QWith
            For Each sub0 As String In sl
                sub0 = sub0.Trim
                ' The name ends at the position instr_any reports for a space or an opening
                ' bracket. For "x (a,b) as (select 1)", this gives the name "x" and leaves "(a,b)
                ' as (select 1)".
                i = instr_any(sub0, " (", 1, cc)
                If i = 0 Then
                    If dbug Then mod_trace(subname, "No delimiter in clause", "", "", "", "", "", "", "")
                    ' A malformed clause stops the loop but still returns s2, so tabexpressions
                    ' may hold only the clauses parsed before it.
                    Exit For
                End If
                Dim name As String = Left(sub0, i - 1).Trim
                sub0 = Mid(sub0, i)
                i = findstring(sub0, 1, outlen, "as", True, "", False, "", False, True, False, False, True)
                If i = 0 Then
                    If dbug Then mod_trace(subname, "No AS in clause", "", "", "", "", "", "", "")
                    Exit For
                End If
                Dim cols As String = Left(sub0, i - 1).Trim
                ' In the example, cols is "(a,b)", which becomes collist "a,b". sexpr skips the
                ' two letters of "as", and its outer brackets are removed to leave "select 1".
                Dim sexpr As String = Mid(sub0, i + 2).Trim

                tabexpr = New QWith
                tabexpr.AliasName = name
                tabexpr.Expression = remove_enclosing_brackets(sexpr).Trim
                tabexpr.collist = remove_enclosing_brackets(cols)
                tabexpressions.Add(tabexpr)
            Next
            ans = s2

        Catch ex As Exception
            Exit Try
        End Try

        Return ans
    End Function

    Friend Function GetDPI(ByVal g As Graphics) As Single
        Return g.DpiX
    End Function

    ''' <summary>
    ''' A display above 96 dpi horizontally gets back2.jpg and anything else gets back.jpg, both
    ''' taken from the application directory.
    ''' </summary>
    Friend Function GetBackgroundImage(ByVal g As Graphics) As String
        If GetDPI(g) > 96.0F Then
            Return My.Application.Info.DirectoryPath & "\back2.jpg"
        Else
            Return My.Application.Info.DirectoryPath & "\back.jpg"
        End If
    End Function

    'can call with or without
    Public Sub SetFilterColour(ByVal txt As TextBox, Optional ByVal FILTER_MSG As String = AQT_FILTER)
        Dim c1, c2, cc1, cc2 As System.Drawing.Color

        If opt.UseSystemColors.value Then
            c1 = SystemColors.Window
            c2 = SystemColors.Window
            cc1 = SystemColors.WindowText
            cc2 = SystemColors.WindowText
        Else
            c1 = Color.White
            c2 = Color.LightGreen
            cc1 = Color.Black
            cc2 = Color.DarkGray
        End If

        If txt.Text = "" Or txt.Text.StartsWith(FILTER_MSG, StringComparison.CurrentCultureIgnoreCase) Then
            txt.BackColor = c1
            txt.ForeColor = cc2
        Else
            txt.BackColor = c2
            txt.ForeColor = cc1
        End If
    End Sub

    ''' <summary>
    ''' Same colouring rules for a toolstrip text box, always checking against the AQT_FILTER
    ''' placeholder.
    ''' </summary>
    Public Sub SetFilterColour(ByVal txt As ToolStripTextBox)
        'NOTE THIS IS THE OLD WAY
        Dim c1, c2, cc1, cc2 As System.Drawing.Color
        If opt.UseSystemColors.value Then
            c1 = SystemColors.Window
            c2 = SystemColors.Window
            cc1 = SystemColors.WindowText
            cc2 = SystemColors.WindowText
        Else
            c1 = Color.White
            c2 = Color.LightGreen
            cc1 = Color.Black
            cc2 = Color.DarkGray
        End If

        If txt.Text = "" Or txt.Text.StartsWith(AQT_FILTER, StringComparison.CurrentCultureIgnoreCase) Then
            txt.BackColor = c1
            txt.ForeColor = cc2
        Else
            txt.BackColor = c2
            txt.ForeColor = cc1
        End If
    End Sub

    ''' <summary>
    ''' Highlights nd and restores the normal colours of the previously highlighted node. prevnode
    ''' is then updated by reference so the caller's next call can un-highlight this one. Passing
    ''' the same node twice leaves it highlighted.
    ''' </summary>
    Public Sub Set_tv_node_colors(ByVal nd As TreeNode, ByRef prevnode As TreeNode)
        Const subname = "set_tv_node_colours"
        Try
            If opt.UseSystemColors.value Then
                nd.BackColor = SystemColors.Highlight
                nd.ForeColor = SystemColors.HighlightText
                If prevnode IsNot Nothing AndAlso prevnode IsNot nd Then
                    prevnode.BackColor = SystemColors.Window
                    prevnode.ForeColor = SystemColors.WindowText
                End If
            Else
                nd.BackColor = SystemColors.Highlight
                nd.ForeColor = Color.White
                If prevnode IsNot Nothing AndAlso prevnode IsNot nd Then
                    prevnode.BackColor = Color.White
                    prevnode.ForeColor = Color.Black
                End If
            End If
            prevnode = nd
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when there is no database or connection object. If the connection was dropped,
    ''' a reconnect is attempted first, and the status label shows any message from
    ''' check_autoconnect or a still-disconnected notice.
    ''' </summary>
    Public Function IsDBOpen(db As AQTDatabase, statmsg As ToolStripStatusLabel) As Boolean
        If db Is Nothing Then Return False
        If db.dbobj Is Nothing Then Return False
        Dim pc As Integer

        If db.have_disconnected Then
            Dim dpath As String = ""
            check_autoconnect(db, statmsg, pc, dpath)
            If db.have_disconnected Then dpath = "Note: your " & AQT_DISC.ToLower
            If dpath <> "" And statmsg IsNot Nothing Then statmsg.Text = dpath
        End If

        Return db.dbobj.Connected

    End Function

    ''' <summary>
    ''' Compares family names case-insensitively by lower-casing both sides, and disposes the font
    ''' collection on return.
    ''' </summary>
    Private Function Font_Is_Installed(ByVal FontName As String) As Boolean
        Using fac As New System.Drawing.Text.InstalledFontCollection
            For Each ff As System.Drawing.FontFamily In fac.Families
                If ff.Name.ToLower = FontName.ToLower Then Return True
            Next
        End Using
        Return False
    End Function

End Module
