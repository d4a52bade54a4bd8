' Fills user-interface pick lists (ListBox, ComboBox, context menu and Xceed combo) with either a
' fixed set of aggregate functions or the configured functions and constants from db.db_group
' whose column type matches. It also keeps most-recent-first histories in shared collections
' (savequerys, savedirs), strips comments from SQL text, and saves or rebuilds a TreeView as lines
' of "FullPath;ImageKey;tag;". A line can only be attached under an existing node, so tv_import
' depends on tv_export writing each parent before its children. tidy_sql resets the shared abort
' flag and stops early if it is set while DoEvents runs.
Imports VB = Microsoft.VisualBasic

Partial Module Module2


    ' Builds the list for the function listbox
    Public Sub build_func_listbox(ByRef db As AQTDatabase,
                              ByRef cmbfunc As ListBox,
                              ByRef ctype_Renamed As String,
                              ByRef bgy As Boolean,
                              ByRef initval As String)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgFunc
        Dim b As Boolean

        g = db.db_group

        cmbfunc.Items.Clear()

        If bgy Then
            ' The type counts as numeric when formatting the literal "0" for it returns exactly
            ' one character, meaning nothing was added around it. A quoted '0' is three
            ' characters, so sum and avg are left out and only min, max and count(*) are offered.
            b = Len(format_literal_string(db, "0", ctype_Renamed, False, False, False)) = 1
            If b Then
                cmbfunc.Items.Add("sum(:)")
            End If
            cmbfunc.Items.Add("min(:)")
            cmbfunc.Items.Add("max(:)")
            If b Then
                cmbfunc.Items.Add("avg(:)")
            End If
            cmbfunc.Items.Add("count(*)")
        Else
            For Each cb In g.funcs
                ' And binds tighter than Or, so an entry matches either exactly (case-insensitive
                ' StrComp) or as a substring. The substring test uppercases only the column type
                ' and compares in binary mode, so a configured "CHAR" matches "varchar(20)"
                ' through "VARCHAR(20)", but a lowercase configured type never matches.
                If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                    cmbfunc.Items.Add(cb.text)
                End If
            Next cb


            ' The initial value is applied only in the non-aggregate branch. An empty initval
            ' leaves the list with no text set.
            If Len(initval) = 0 Then
                Exit Sub
            End If
            cmbfunc.Text = initval
        End If

    End Sub

    ' Builds the dropdown list for the function combobox
    Public Sub build_func_combobox(ByRef db As AQTDatabase,
                              ByRef cmbfunc As System.Windows.Forms.ComboBox,
                              ByRef ctype_Renamed As String,
                              ByRef bgy As Boolean,
                              ByRef initval As String,
                              Optional doboth As Boolean = False)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgFunc
        Dim b As Boolean

        g = db.db_group

        cmbfunc.Items.Clear()

        ' With doboth the aggregate entries come first and the type-matched configured functions
        ' follow. Without it, a group query stops after the aggregates.
        If bgy Or doboth Then
            b = Len(format_literal_string(db, "0", ctype_Renamed, False, False, False)) = 1
            If b Then
                cmbfunc.Items.Add("sum(:)")
            End If
            cmbfunc.Items.Add("min(:)")
            cmbfunc.Items.Add("max(:)")
            If b Then
                cmbfunc.Items.Add("avg(:)")
            End If
            cmbfunc.Items.Add("count(*)")
            If Not doboth Then
                Exit Sub
            End If
        End If

        For Each cb In g.funcs
            If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                cmbfunc.Items.Add(cb.text)
            End If
        Next cb

        If Len(initval) = 0 Then
            Exit Sub
        End If
        cmbfunc.Text = initval

    End Sub


    ' Builds the dropdown menu for the function on popups, ToolStripMenuItems
    Public Sub build_func_menu(ByRef db As AQTDatabase,
                              ByRef mn As ContextMenuStrip,
                              ByRef ctype_Renamed As String,
                              ByRef bgy As Boolean)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgFunc
        Dim b As Boolean

        g = db.db_group

        mn.Items.Clear()

        If bgy Then
            b = Len(format_literal_string(db, "0", ctype_Renamed, False, False, False)) = 1
            If b Then
                mn.Items.Add("sum(:)")
            End If
            mn.Items.Add("min(:)")
            mn.Items.Add("max(:)")
            If b Then
                mn.Items.Add("avg(:)")
            End If
            mn.Items.Add("count(*)")

        Else

            For Each cb In g.funcs
                If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                    mn.Items.Add(cb.text)
                End If
            Next cb

        End If

    End Sub
    ' Builds the dropdown list for the function combobox
    Public Sub build_func_xg(ByRef db As AQTDatabase,
                              ByRef comb As Xceed.Editors.WinComboBox,
                              ByRef ctype_Renamed As String,
                              ByRef bgy As Boolean,
                              ByRef initval As String,
                              Optional addCount As Boolean = True)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgFunc
        Dim b As Boolean
        ' Any failing statement is skipped and the next one runs, so a failed Add leaves a partial
        ' list and raises no error.
        On Error Resume Next

        g = db.db_group
        comb.Items.Clear()

        If bgy Then
            b = Len(format_literal_string(db, "0", ctype_Renamed, False, False, False)) = 1
            If b Then
                ' Each Xceed item is passed as a one-element object array.
                comb.Items.Add(New Object() {"sum(:)"})
            End If
            comb.Items.Add(New Object() {"min(:)"})
            comb.Items.Add(New Object() {"max(:)"})
            If b Then
                comb.Items.Add(New Object() {"avg(:)"})
            End If
            ' addCount lets callers leave count(*) out of the aggregate set.
            If addCount Then
                comb.Items.Add(New Object() {"count(*)"})
            End If
        Else
            For Each cb In g.funcs
                If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or
                    Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                    comb.Items.Add(New Object() {cb.text})
                End If
            Next cb
        End If

    End Sub

    ' Build the constants combobox or listbox
    Public Sub build_constants_combobox(ByRef db As AQTDatabase,
                              ByRef cmbfunc As System.Windows.Forms.ComboBox,
                              ByRef ctype_Renamed As String,
                              ByRef groupquery As Boolean)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgConst

        g = db.db_group

        cmbfunc.Items.Clear()

        ' A group query offers only count(*): no NULL and no configured constants.
        If groupquery Then
            cmbfunc.Items.Add("count(*)")
            Exit Sub
        End If

        ' NULL always heads the list for non-group queries, ahead of the matched constants.
        cmbfunc.Items.Add("NULL")

        For Each cb In g.consts
            If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                cmbfunc.Items.Add(cb.text)
            End If
        Next cb

    End Sub
    Public Sub build_constants_listbox(ByRef db As AQTDatabase,
                              ByRef cmbfunc As ListBox,
                              ByRef ctype_Renamed As String,
                              ByRef groupquery As Boolean)

        Dim g As AQTDBGroup
        Dim cb As AQTCfgConst

        g = db.db_group

        cmbfunc.Items.Clear()

        If groupquery Then
            cmbfunc.Items.Add("count(*)")
            Exit Sub
        End If

        cmbfunc.Items.Add("NULL")

        For Each cb In g.consts
            If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                cmbfunc.Items.Add(cb.text)
            End If
        Next cb

    End Sub
    Public Sub build_constants_xg(ByRef db As AQTDatabase,
                              ByRef cbe As Xceed.Editors.WinComboBox,
                              ByRef ctype_Renamed As String,
                              ByRef groupquery As Boolean)

        Dim c As Collection
        Dim txt As String

        ' Uses the same selection as the ComboBox and ListBox versions, gathered into a Collection
        ' first.
        c = build_constants_coll(db, ctype_Renamed, groupquery)

        cbe.Items.Clear()
        For Each txt In c
            cbe.Items.Add(New Object() {txt})
        Next txt

    End Sub
    Public Function build_constants_coll(ByRef db As AQTDatabase,
                              ByRef ctype_Renamed As String,
                              ByRef groupquery As Boolean) As Collection

        Dim g As AQTDBGroup
        Dim cb As AQTCfgConst
        Dim c As Collection

        g = db.db_group

        c = New Collection

        If groupquery Then
            c.Add("count(*)")
            Return (c)
        End If

        c.Add("NULL")

        For Each cb In g.consts
            If cb.exactmatch And StrComp(cb.coltype, ctype_Renamed, 1) = 0 Or Not cb.exactmatch And InStr(UCase(ctype_Renamed), cb.coltype, 0) > 0 Then
                c.Add(cb.text)
            End If
        Next cb

        Return (c)

    End Function

    ' Screen messages
    Public Sub do_screen_msg(ByRef txt As String, ByRef fgui As dbagui, Optional ByRef w As Short = 20, Optional ByRef nl As Short = 1, Optional ByRef msgid As String = "")
        ' Returns at once, so every argument is ignored and calls have no visible effect.
        Exit Sub
    End Sub

    ' Save a query on the query history list
    Public Sub query_history(ByRef f As String)
        ' An empty query is never recorded.
        If Len(f) = 0 Then
            Exit Sub
        End If
        Dim tot As Short
        Dim numremove As Int32
        Dim j As Short
        tot = savequerys.Count
        ' Walks backwards so that removing an item does not shift the positions still to be
        ' checked. Every earlier copy of f is dropped.
        For j = tot To 1 Step -1
            If savequerys.Item(j) = f Then
                savequerys.Remove(j)
            End If
        Next j
        ' Inserting before position 1 keeps the newest query first.
        savequerys.Add(f, , 1)

        ' With a limit of 20 and 22 entries this removes the last two. When the count is at or
        ' below the limit the result is zero or negative and the loop does not run.
        numremove = savequerys.Count - opt.SQLNumRecentEntries.value
        For j = 1 To numremove
            savequerys.Remove(savequerys.Count)
        Next j
    End Sub

    ' Tidy up the sql by removing comment lines and blank lines etc.
    Public Function tidy_sql(ByVal sqlline As String,
                              ByRef delim As String,
                             ByRef db As AQTDatabase,
                             ByRef numaqt As Short) As String

        Dim trimmed As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim ifront As Integer
        Dim istart As Integer
        Dim iend As Integer
        Dim cmd As String = ""
        Dim parts As Boolean
        Dim linesdone As Integer

        linesdone = 0
        i1 = 1

        abort = False
        ' Each pass handles one "--" occurrence. i1 becomes 0 when none remain, and the loop also
        ' stops if abort is set during DoEvents.
        Do While i1 > 0 And Not abort

            i1 = findstring(sqlline, i1, outlen, "--", False, "", False, "", False, False, False, False, True)
            If i1 > 0 Then

                ' Taken before the text is changed, so the line end can be used to splice the line
                ' out or to rejoin the command line.
                ifront = InStr(i1, sqlline, vbLf) ' end of line in case we chnage the count here if it is a aqt command

                linesdone += 1
                ' Comments starting with "--aqt" in any letter case are commands. cmd is the
                ' uppercased, trimmed text between "--aqt" and the next comma, so "--aqt
                ' output,x.txt" gives "OUTPUT".
                parts = (StrComp(Mid(sqlline, i1, 5), "--aqt", 1) = 0)
                If parts Then
                    i2 = InStr(i1, sqlline, ",")
                    If i2 > 0 Then
                        cmd = UCase(Trim(Mid(sqlline, i1 + 5, i2 - i1 - 5)))
                    Else
                        cmd = ""
                    End If
                    ' If it's QUERYINFO then the comment is supposed to continue into the sql bits so
                    'Don't extract it. 
                    If cmd = "QUERYINFO" Then
                        ' A QUERYINFO line therefore takes the plain-comment path below.
                        parts = False
                    End If
                End If

                If parts Then
                    ' if it is lines with aqt commands add the count if it is a command that can
                    ' cause an original sql command to go over more than one line
                    ' search for the next blank line or command BEFORE next comment"
                    If cmd = "OUTPUT" Or cmd = "PARMS" Or cmd = "USE" Then
                        numaqt += 1
                    End If
                    ' Maybe should look at doing with len(mid())
                    If ifront > 0 Then
                        ' The command line is kept but turned into a statement of its own. A
                        ' trailing CR and ';' are trimmed, one ';' is appended, and the line feed
                        ' is dropped, so "--aqt output,x;" plus CR LF becomes "--aqt output,x;"
                        ' joined directly to the next line.
                        trimmed = Mid(sqlline, i1, ifront - i1)
                        trimmed = Trim(remove_last_char(trimmed, vbCr))
                        trimmed = Trim(remove_last_char(trimmed, ";"))
                        sqlline = Left(sqlline, i1 - 1) & trimmed & ";" & Mid(sqlline, ifront + 1)
                        ' Moves past the kept command so the next search cannot find the same "--"
                        ' again.
                        i1 = i1 + Len(trimmed)
                    Else
                        i1 = i1 + 5
                    End If
                Else
                    ' find out if it's commented out
                    istart = InStrRev(sqlline, "/*", i1)
                    iend = InStrRev(sqlline, "*/", i1)
                    If istart > 0 And (istart > iend Or iend = 0) Then ' find if the line we have found is in a multi-line comment block
                        ' The search resumes at the end of the line. If there is no line feed,
                        ' ifront is 0 and the loop ends.
                        i1 = ifront
                    Else


                        ' Just Remove rest of the line
                        If ifront = 0 Then
                            ' A comment on the last line removes everything from "--" to the end
                            ' of the text.
                            sqlline = Left(sqlline, i1 - 1)
                        Else
                            ' The comment and its line feed are cut out. i1 is not advanced, so
                            ' the search resumes on the text that followed.
                            sqlline = Left(sqlline, i1 - 1) & Mid(sqlline, ifront + 1)
                        End If
                    End If
                End If
                ' Don't bother with status line if this is true ???
                If linesdone Mod 10 = 0 Then
                    ' Runs once every ten comments, keeping the window responsive during long
                    ' scripts and letting abort be set.
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
        Loop

        If Not db Is Nothing Then
            If db.aqt_type = "O" Then
                ' now we have to remove remark comments
                ' This does not get rid of comments that continue on to the next line like it should
                i2 = 1
                Do While i2 > 0 And Not abort
                    ' Case-insensitive search for "rem ". It counts as a remark only at the very
                    ' start of the text or right after a line feed.
                    i2 = InStr(i2, sqlline, "rem ", 1)
                    If i2 > 0 Then
                        parts = (i2 = 1)
                        If Not parts Then
                            If Mid(sqlline, i2 - 1, 1) = vbLf Then
                                parts = True
                            End If
                        End If
                        If parts Then
                            ' This is a remark comment
                            i1 = InStr(i2, sqlline, vbLf)
                            If i1 = 0 Then
                                sqlline = Left(sqlline, i2 - 1)
                                i2 = 0
                            Else
                                ' i2 stays where it is, because the following line now begins at
                                ' this position and may itself be a remark.
                                sqlline = Left(sqlline, i2 - 1) & Mid(sqlline, i1 + 1)
                            End If
                        Else
                            ' A "rem " in the middle of a line is skipped one character at a time.
                            i2 = i2 + 1
                        End If
                    End If
                Loop
            End If
        End If

        tidy_sql = sqlline

    End Function

    ' Export the tree view
    Public Sub tv_export(ByVal tv As TreeView, ByVal filename As String)
        Dim fw As IO.StreamWriter = Nothing
        Dim ncoll As Collection
        Dim treenode As System.Windows.Forms.TreeNode

        Try
            ' Writes one line per node, in the order get_all_nodes returns them.
            ncoll = get_all_nodes(tv)

            ' When the tree is empty no file is opened, so an existing file is left untouched.
            ' Otherwise it is overwritten, not appended to.
            If ncoll.Count > 0 Then
                fw = My.Computer.FileSystem.OpenTextFileWriter(filename, False)
                For Each treenode In ncoll
                    fw.WriteLine(tv_export_node(treenode))
                Next
                fw.Close()
            End If
        Catch ex As Exception
            ' Errors are traced only when dbug is set. The writer is closed so the file is not
            ' left open.
            If dbug Then mod_trace("tv_export", ex.Message, "", "", "", "", "", "", "")
            If Not fw Is Nothing Then
                fw.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first recursive form: each node is written before its children. The caller opens and
    ''' closes fw.
    ''' </summary>
    Public Sub tv_export(ByVal nd As TreeNode, ByVal fw As IO.StreamWriter)
        Dim ln As String
        Dim treenode As System.Windows.Forms.TreeNode
        ln = tv_export_node(nd)
        fw.WriteLine(ln)

        For Each treenode In nd.Nodes
            tv_export(treenode, fw)
        Next treenode
    End Sub
    Public Function tv_export_node(ByVal nd As TreeNode) As String
        Dim otree As aqt_objtree
        Dim node_tag As String = ""
        If Not nd.Tag Is Nothing Then
            If TypeOf nd.Tag Is aqt_objtree Then
                otree = CType(nd.Tag, aqt_objtree)
                ' aqt_objtree tags are written through their ToString so that tv_import_node can
                ' rebuild them with FromString. Other tags are written as plain text.
                node_tag = otree.ToString
            Else
                node_tag = nd.Tag.ToString
            End If
        End If

        ' The fields are FullPath, ImageKey and tag, each followed by ';'. FullPath uses the
        ' tree's PathSeparator, which is what import splits on.
        Return (nd.FullPath & ";" & nd.ImageKey & ";" & node_tag & ";")
    End Function

    ' Import the tree view
    Public Sub tv_import(ByVal tv As TreeView, ByVal filename As String)
        Dim fr As IO.StreamReader = Nothing
        Dim import_line As String
        Dim e As Exception

        Try
            filename = format_filename(filename)
            ' The tree is cleared only after the file opens, so a file that cannot be opened
            ' leaves the current nodes in place.
            fr = New IO.StreamReader(filename)
            tv.Nodes.Clear()
            Do While fr.EndOfStream = False
                import_line = fr.ReadLine
                tv_import_node(tv, import_line)
            Loop
            ' An empty file leaves no nodes to expand.
            If tv.Nodes.Count > 0 Then
                ' Expands only from the first root node down.
                tv.Nodes(0).ExpandAll()
            End If
        Catch e
            If dbug Then mod_trace("tv_import", e.Message, "", "", "", "", "", "", "")
        End Try

        ' Closed outside the Try so the reader is released after both success and failure.
        If Not fr Is Nothing Then
            fr.Close()
        End If

    End Sub
    Public Sub tv_import_node(ByVal tv As TreeView, ByVal import_line As String)
        Dim fname As String
        Dim fpath As String
        Dim lsplit As Collection
        Dim fullpath As String
        Dim i As Int16
        Dim findnn As TreeNode = Nothing
        Dim nn As TreeNode
        Dim otree As aqt_objtree

        ' split up according to ";".  
        ' Item 1 is the fullpath of the file.
        ' Item 2 is the image key (type).

        fullpath = import_line

        lsplit = splitup_line_coll(fullpath, ";", True, True, False, "", False, False, False, False, False, False, False, False)

        If lsplit.Count > 0 Then
            fpath = CStr(lsplit(1))
            ' The text after the last separator becomes the node's own text, and the text before
            ' it names the parent. "Tables\Orders" gives fname "Orders" and fpath "Tables".
            i = InStrRev(fpath, tv.PathSeparator)
            If i > 0 Then
                fname = Mid$(fpath, i + 1)
                fpath = Microsoft.VisualBasic.Left(fpath, i - 1)
            Else
                fname = fpath
                fpath = ""
            End If
        Else
            fname = ""
            fpath = ""
        End If

        ' The first existing node whose FullPath equals the parent path becomes the parent. If
        ' none matches, including a top-level line whose fpath is "", the node is added at the
        ' root.
        For Each nn In get_all_nodes(tv)
            If nn.FullPath = fpath Then
                findnn = nn
                Exit For
            End If
        Next nn

        ' Add the new node
        nn = New TreeNode
        ' Any non-empty third field is parsed as an aqt_objtree, even one that was written from a
        ' plain string tag.
        If lsplit.Count > 2 Then
            If lsplit(3) <> "" Then
                otree = New aqt_objtree
                otree.FromString(lsplit(3))
                nn.Tag = otree

            End If
        End If
        nn.Text = fname
        ' The image key serves as both the normal and the selected image.
        If lsplit.Count > 1 Then
            nn.ImageKey = lsplit(2)
            nn.SelectedImageKey = lsplit(2)
        End If
        If findnn Is Nothing Then
            tv.Nodes.Add(nn)
        Else
            findnn.Nodes.Add(nn)
        End If
    End Sub
    ''' <summary>
    ''' Depth-first search beneath nd: each child's Text is compared before its subtree is searched,
    ''' and nd itself is never compared. It returns the first exact match, or Nothing when there is
    ''' none or an error occurs.
    ''' </summary>
    Friend Function tv_find_node(ByVal nd As TreeNode, ByVal s As String) As TreeNode
        Dim ndx As TreeNode
        Dim nd1 As TreeNode
        Try
            For Each nd1 In nd.Nodes
                If nd1.Text = s Then
                    Return (nd1)
                End If
                ' If there are subnodes, try doing this again
                If nd1.Nodes.Count > 0 Then
                    ndx = tv_find_node(nd1, s)
                    If Not ndx Is Nothing Then
                        Return (ndx)
                    End If
                End If
            Next nd1
            Return (Nothing)
        Catch e As Exception
            Return (Nothing)
        End Try
    End Function

    ' Sendto build analysis array
    Public Sub sendto_build(ByRef t As String)
        Dim i1 As Int16
        Dim i2 As String
        Dim i3 As Int16
        Dim j As Int16
        Dim st As String
        On Error Resume Next
        st = t

        ' splitup_line fills the shared words and words_count that the loop below reads.
        splitup_line(st, ";", True, True)
        ' All ten slots are cleared first, so entries left over from an earlier call do not
        ' survive.
        For j = 1 To 10
            sendto(j).descr = ""
            sendto(j).fType = ""
            sendto(j).prog = ""
            sendto(j).default_Renamed = False
        Next j

        ' Each entry has the form "descr,type[+],prog". "Report,csv+,viewer.exe" gives descr
        ' Report, fType csv, default True and prog viewer.exe. Entries with no comma, or with a
        ' comma first, are skipped.
        For j = 1 To words_count
            i1 = InStr(words(j), ",")
            If i1 > 1 Then
                sendto(j).descr = Microsoft.VisualBasic.Left(words(j), i1 - 1)
                i3 = InStr(i1 + 1, words(j), ",")
                ' When no second comma exists, or it directly follows the first, fType takes all
                ' the text after the first comma and prog stays empty.
                If i3 > i1 + 1 Then
                    i2 = Mid(words(j), i1 + 1, i3 - i1 - 1)
                    sendto(j).prog = Mid(words(j), i3 + 1)
                Else
                    i2 = Mid(words(j), i1 + 1)
                End If
                ' A trailing "+" marks the default entry and is stripped from the type.
                If Microsoft.VisualBasic.Right(i2, 1) = "+" Then
                    i2 = Microsoft.VisualBasic.Left(i2, Len(i2) - 1)
                    sendto(j).default_Renamed = True
                End If
                sendto(j).fType = i2
            End If
        Next j

    End Sub
    ' add a value to a list combo box
    Public Sub set_list_value_unused(ByRef t As String, ByRef listarray() As String, ByRef arraysize As Short)
        Dim i As Short
        Dim localmax As Short
        ' Moves t to slot 1 and shifts down the entries above its old slot. For a, b, c, d with t
        ' = "c" the result is c, a, b, d. If t is absent, the last entry falls off the end.
        If t = listarray(1) Then
            Exit Sub
        End If
        localmax = arraysize
        For i = arraysize To 1 Step -1
            If listarray(i) = t Then
                localmax = i
                Exit For
            End If
        Next i
        For i = localmax To 2 Step -1
            listarray(i) = listarray(i - 1)
        Next i
        listarray(1) = t
    End Sub
    Public Sub set_list_value(ByRef t As String, ByRef listcoll As Collection, ByRef collsize As Short)
        Dim i As Short, j As Short
        Try
            If t = "" Then Exit Sub
            ' j stays 0 when t is not found.
            For i = 1 To listcoll.Count
                If listcoll(i) = t Then
                    j = i
                    Exit For
                End If
            Next i

            ' Already first, so nothing changes.
            If j = 1 Then
                Exit Sub
            End If
            If j > 0 Then
                listcoll.Remove(j)
            End If
            ' t is moved or inserted at the front.
            listcoll.Add(t, , 1)

            ' Only one entry is removed per call, which keeps the size at collsize as long as it
            ' was not over the limit before.
            If listcoll.Count > collsize Then
                j = listcoll.Count
                listcoll.Remove(j)
            End If
        Catch e As System.Exception
            If dbug Then mod_trace("Set_list_value", e.Message, "", "", "", "", "", "", "")
        End Try
    End Sub

    ' Set the save history
    Public Sub set_save_history(ByVal fdir As String, ByRef fnamef As String)
        ' The trailing backslash lets "C:\x" and "C:\x\" compare as the same directory.
        If Microsoft.VisualBasic.Right$(fdir, 1) <> "\" Then
            fdir = fdir & "\"
        End If
        ' For files IsDLFile accepts, the directory list is left alone and only the query history
        ' is updated.
        If IsDLFile(fnamef) Then
            GoTo alreadydone
        End If
        ' An empty fdir becomes "\" after the step above, and nothing is recorded for it.
        If fdir = "\" Then ' not a valid path
            Exit Sub
        End If
        set_list_value(fdir, savedirs, 10)
        If savedirs.Count > 0 Then
            ' set_list_value normally leaves fdir first, so the explicit insert below runs only if
            ' the first entry still differs.
            If fdir = savedirs.Item(1) Then
                GoTo alreadydone
            End If
        End If
        savedirs.Add(fdir, , 1)
        If savedirs.Count > 10 Then
            savedirs.Remove(savedirs.Count)
        End If


alreadydone:
        ' Every path that does not exit early records the file name in the query history.
        query_history(fnamef)
    End Sub

End Module
