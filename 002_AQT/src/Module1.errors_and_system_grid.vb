Imports Xceed.Grid

Partial Module Module1

    Sub DoEvents() '1062
        ' The 10 ms pause lets other processes run before pending window messages are processed.
        Call Sleep(10) '066
        Application.DoEvents()

    End Sub

    '2401-20/1/09

    Public Sub get_controls(ByVal controls As Collection, ByVal ctl As Control, ByVal ctltype As Type) '<cTrace>2487 <cLen>2548
        '2487-13/9/13 Get controls of given type on a form
        Try
            Dim crec As Control '<cLen>2543
            For Each crec In ctl.Controls
                ' Only an exact type match is collected. Subclasses of ctltype are skipped.
                ' Children are still searched.
                If crec.GetType Is ctltype Then
                    controls.Add(crec)
                End If
                If crec.HasChildren Then
                    get_controls(controls, crec, ctltype)
                End If
            Next

        Catch

        End Try
    End Sub

    Public Sub set_menu_image(ByRef men As ToolStripMenuItem, ByRef image As String) '<cTrace>2777 <cLen>2840
        ' Any failure leaves the menu item unchanged and is ignored.
        On Error Resume Next '<cTrap> '4329-9/5/12

        '2777-2/12/15 Set menu icon image
        If opt_plain_menus Then Exit Sub '4025
        Dim imgl As ImageList = dbamdi.imglAQT
        Dim imgindex As Int32 = imgl.Images.IndexOfKey(image) '2748
        If men Is Nothing Then Exit Sub 'extra safety
        If imgindex >= 0 Then 'image found
            men.Image = imgl.Images(imgindex)
        End If
        ' The image-and-text style is set even when no image was assigned.
        men.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText

    End Sub

    Public Sub set_rowcount(ByRef db As AQTDatabase, ByRef rowcount As Integer) '<cTrace>3027 <cLen>3889
        '3027-13/10/13 Limit number of rows fetched from server
        '3445-9/4/14 Change code to only call after sql has been parsed
        '3871-27/3/15 Change code to set server rowcount

        If db IsNot Nothing And dbug Then '3182-5/1/14 3268-10/2/14
            mod_trace("SetRowCount", db.name, rowcount.ToString, "", "", "", "", "", "") '3182
        End If

        Database.SQLExecD(db, "set rowcount " & rowcount, False, "", True, True, Nothing, 0, Nothing) '3871

        ' Stores the value just sent to the server so later code knows the current server limit.
        db.last_rowcount = rowcount '3445

    End Sub '3027

    Public Sub col_type_full_rev(ByRef dbg As AQTDBGroup, ByVal s As String, ByRef coltype As Short, ByRef collen As Integer, ByRef colscale As Short) '<cTrace>3581 <cLen>4251
        '3581-20/9/14 Reverse translation of col type and length (from string form used in old RDB) to numeric types
        '3663-11/11/14 Handle types with no decimal places
        '3694-16/12/14 Add dbg param to col_type_rev
        Dim v As Short '<cLen>3630
        Dim typestr As String = "" '3663
        Dim secondpart As String = "" '3663
        Dim s2 As String = ""
        Dim s1 As String = ""
        Dim lenscale As String = "" '3663

        ' For "decimal(10,2)" the type text is "decimal", the length 10 and the scale 2. For
        ' "char(20)" the scale is 0. With no bracket, both length and scale are 0 because Val("")
        ' is 0.
        v = InStr(s, "(") '3663
        If v > 0 Then '3663
            typestr = Left(s, v - 1)
            s2 = Mid(s, v + 1)
            s1 = remove_last_char(s2, ")")
            split_two(s1, ",", lenscale, secondpart, True) '3663
        Else
            typestr = s
        End If

        coltype = col_type_rev(dbg, typestr, False) '3663 '3694

        collen = Val(lenscale) '3663
        colscale = Val(secondpart) '3663

    End Sub

    Public Sub do_sql_reexecute( 'Do sql execute for given Q with parms passed <cTrace>4097 <cLen>5626
      ByRef q As aqtdbinterface.aqtquery, ByRef procok As Boolean, ByRef result As String, ByRef severe_error As Boolean, ByVal parms_vals() As String, ByRef sqlstate As String)
        '4097-21/4/16 New sub modelled on do_sql_execute but fetch parms from screen for Query using parms_vals for values

        On Error GoTo err1 '<cTrap>

        Dim rc As Short
        Dim nrows As Integer = 0

        procok = True
        result = ""
        diagrec = ""
        severe_error = False
        sqlstate = ""

        q.ResetDiagInfo()

        rc = q.SetParms(parms_vals)

        ' A nonzero result from SetParms stops the run before Execute, leaving the output values
        ' at their reset defaults.
        If rc Then 'Error setting input output parms
            result = q.GetError() '5647
            procok = False
            GoTo endproc
        End If

        rc = q.Execute(severe_error)
        ' The row count, diagnostics and SQLSTATE are read even after a severe error, so callers
        ' can still report them.
        nrows = q.GetNumRows()
        sqlexec_numrows = nrows
        diagrec = q.GetDiagInfo() '4959

        sqlstate = q.GetSQLState() '3932 NB This code can still be executed after severe error

        ' Return codes 0 and 1 both count as success. Any other value fails the call and reports
        ' the query's error text.
        If rc <> 0 And rc <> 1 Then 'Serious error
            result = q.GetError() '5647
            procok = False
        End If

        If (Not procok Or severe_error) And dbug Then
            mod_trace("ReExecute rc=" & rc & " Severe error=" & severe_error & " result=" & result, "", "", "", "", "", "", "", "") '3153-3154
            mod_trace("Parms are" & rc & " Severe error=" & severe_error & " result=" & result, "", "", "", "", "", "", "", "") '4097-26/4/16
        End If

endproc:
        ' Every exit path, including the error trap, returns here to restore the cursor.
        Cursor.Current = Cursors.Default
        Exit Sub

err1:
        procok = False
        Dim tx As String = Err().Description
        ' err_msg_simple reports the error and sets errmsg.
        err_msg_simple("do_sql_reex", tx, "")
        ' errmsg has just been filled by err_msg_simple, so result gets the same text that was
        ' shown.
        result = errmsg

        GoTo endproc

    End Sub '4097

    Public Function get_query_caption(ByRef db As AQTDatabase, ByRef q As query_info, ByRef procnum As Short, ByRef button_caption As String, Optional ByVal procname As String = "") As String '<cTrace>4464 <cLen>5470
        '4464-19/10/16 Function to return caption for query results screen if parms and last SQLExec SQLnames counter is non zero
        '4535-2/2/17 Allow procname for procs

        Dim ans As String
        Dim schema As String = ""
        Dim f As String = ""
        Dim ftran As String = ""

        'NB Must follow the same logic as in set_data (as to which col name to use)

        If q.procquery Then 'Proc query
            ftran = procname
        Else
            ftran = q.tab1_quoted
        End If

        ' When optmdicap is 0 the full name is used, schema included. Otherwise only the name part
        ' after splitting is used.
        If optmdicap = 0 Then
            f = ftran
        Else
            split_tabname(db, ftran, schema, f, False, "", "")
        End If

        If q.procquery Then 'Proc select query
            ans = "Run Procedure " & f & IIf(procnum > 1, " (result set " & procnum & ")", "") '4535
            button_caption = f
        Else
            If f.StartsWith("(") Then
                f = "subselect" '4422
            End If

            If q.groupquery Then 'Use special caption for group by query
                If q.numtabs > 1 Then
                    ans = "Summary of table join"
                Else
                    ans = "Summary of " & f '4332
                End If
                button_caption = "Summary"

            Else 'See if count(*)
                ' A column list that starts with "count(*)" (any case, e.g. "COUNT(*) as n") on a
                ' single table gets a row-count caption. It jumps past the "MRG" override below.
                If q.numtabs = 1 And Len(q.collist) >= 8 Then
                    If StrComp(Left(q.collist, 8), "count(*)", CompareMethod.Text) = 0 Then
                        ans = "Number of rows in " & f
                        button_caption = "#rows in " & f
                        GoTo endproc
                    End If
                End If
                If Left(q.tab1, 1) = "(" Then
                    ans = "Subselect" '4016
                Else
                    If q.numtabs > 1 Then
                        ans = "Table join"
                        button_caption = "Join"
                    Else
                        ans = f
                    End If
                End If
                'Special case
                If q.type = "MRG" Then
                    ans = "Merge Output"
                End If
                ' button_caption is ByRef, so a value the caller already passed in is kept. Only
                ' an empty one is filled from the caption.
                If button_caption = "" Then '4416
                    button_caption = ans
                End If
            End If
        End If
endproc:
        Return ans
    End Function

    Public Function encrypt_key(ByRef kname As String) As String
        Dim newname As String

        ' Keeps the first 14 characters and swaps the 5-character blocks at positions 15–19 and
        ' 20–24. For "ABCDEFGHIJKLMN12345abcde" the result is "ABCDEFGHIJKLMNabcde12345".
        ' Characters past position 24 are dropped, and a shorter input gives a shorter result.
        newname = Left(kname, 14) & Mid(kname, 20, 5) & Mid(kname, 15, 5)

        Return newname
    End Function

    Public Sub err_msg(ByRef m As String) '<cTrace>4574 <cLen>4701
        '4252-17/5/12 Address batchmode errors
        '4388-19/7/12 Get formal parameters to routines correct
        '4931-6/10/13 Add dbug param to batch_message

        If batchmode Then '5519-20/4/22
            batch_message(m, "") '4931
        Else '5519
            MsgBox(m) '<cnf> <cnfw>4594
        End If

        If dbug Then '3182-5/1/14
            mod_trace("Processing error", m, "", "", "", "", "", "", "") '3153-3154 3182
        End If

    End Sub '4252

    Public Sub err_msg(ByRef m As String, ByVal s As MsgBoxStyle) '<cTrace>5521 <cLen>5681
        '4252-17/5/12 Address batchmode errors
        '4531-23/1/17 Add optional style param to err_msg
        '4931-6/10/13 Add dbug param to batch_message

        If batchmode Then '5519-20/4/22
            batch_message(m, "") '4931
        Else
            MsgBox(m, s) '<cnf> <cnfw>5546
        End If

        If dbug Then '3182-5/1/14
            mod_trace("Processing error", m, "", "", "", "", "", "", "") '3153-3154 3182
        End If

    End Sub '4531

    ''' <summary>
    ''' Unlike the string overload, this one neither traces nor records into global_errors.
    ''' </summary>
    Public Sub err_msg_simple(ByRef place As String, ByRef er As Integer, Optional ByRef errdata As String = "") '<cTrace>5641 <cLen>6740
        '4535-30/1/17 Replace vbcrlf for batchmode if param passed
        errmsg = ErrorToString(er) 'if not already...
        Dim s As String = "Processing error at " & place & vbCrLf & errmsg & IIf(Len(errdata) > 0, vbCrLf & errdata, "") '4244-17/5/12
        Cursor.Current = Cursors.Default
        If batchmode Then '5519-20/4/22
            ' In batch mode line breaks become spaces so the message stays on one line.
            batch_message(Replace(s, vbCrLf, " "), "") '4535
        Else
            If InStr(s, ".ocx") > 0 Or InStr(s, ".dll") > 0 Then '<cDLLre>
                s = s & vbCrLf & vbCrLf & "This error is due to one of the components used by AQT being missing or not registered correctly." &
                    "After you click OK you will be shown a window where you can manually register the components." '4856-17/7/13
                MsgBox(s, MsgBoxStyle.Critical)
            Else
                MsgBox(s) '<cnf>
            End If
        End If
    End Sub

    ''' <summary>
    ''' The inner exception message is appended to the main message. When philc is set and the stack
    ''' trace has line info, the stack trace is appended instead.
    ''' </summary>
    Public Sub err_msg_simple(ByRef place As String, ByRef ex As Exception, Optional ByRef errdata As String = "") '<cTrace>6658 <cLen>6963
        '4815-14/5/13 Handle inner exception if present
        Dim injerr As String
        If ex.InnerException Is Nothing Then
            injerr = ""
        Else
            injerr = vbCrLf & ex.InnerException.Message
        End If
        If philc Then '<cHosts>
            If InStr(ex.StackTrace, ":line") > 0 Then '4815
                injerr = vbCrLf & removeinbrak(ex.StackTrace)
            End If
        End If
        err_msg_simple(place, ex.Message & injerr, errdata) '4588
    End Sub

    Public Sub err_msg_simple(ByRef place As String, ByRef erdesc As String, Optional ByRef errdata As String = "") '<cTrace>6812 <cLen>8816
        '4469-4/11/16 Add common handler for exceptions
        '4771-16/5/18 Remove error window
        Dim s As String

        errmsg = erdesc
        s = "Processing error at " & place & vbCrLf & errmsg & IIf(Len(errdata) > 0, vbCrLf & errdata, "") '4244-17/5/12

        Cursor.Current = Cursors.Default
        If dbug Then '3182-5/1/14
            mod_trace(s, "", "", "", "", "", "", "", "") '3153-3154 3182
        End If

        If batchmode Then '5519-20/4/22
            batch_message(Replace(s, vbCrLf, " "), "") '4535
        Else
            dbaerr.lbltext.Text = s '4771
            dbaerr.ShowDialog() '4771
        End If
        ' Every message shown or batched here is also added to global_errors.
        err_global(s) '4682
    End Sub '4771

    Public Sub err_msg_simple(ByRef place As String, ByRef e As ErrObject, Optional errdata As String = "")
        ' The ErrObject argument is not read. The description always comes from the current Err().
        err_msg_simple(place, Err().Description, errdata) '4772
    End Sub

    Public Sub err_msg_debug(ByRef place As String, ByRef er As Integer, Optional ByRef errdata As String = "") '<cTrace>8921 <cLen>9042
        '4428-15/8/16 Add err_msg_debug
        err_msg_debug(place, ErrorToString(er), errdata) '4772
    End Sub

    Public Sub err_msg_debug(ByRef place As String, ByRef emsg As String, Optional ByRef errdata As String = "") '<cTrace>9113 <cLen>9594
        '4428-15/8/16 Add err_msg_debug
        '4623-20/3/17 Do err_global inside dbug
        '4685-3/4/17 Do this on both dbug and live versions
        If dbug Then
            mod_trace("Processing error at " & place, emsg, errdata, "", "", "", "", "", "") '4623
        End If
        ' This is recorded whether or not dbug is set. Only the trace depends on dbug.
        err_global(emsg & " " & errdata)
    End Sub

    Public Sub emsg(errmsg As String) '<cTrace>9598 <cLen>9752
        'Only show msgbox in debug mode
        If dbug Then
            mod_trace(errmsg, "", "", "", "", "", "", "", "")
        End If

        ' The message box appears only when philc is set. In other cases the message goes at most
        ' to the trace.
        If philc Then '<cHosts>
            MsgBox(errmsg)
        End If
    End Sub

    Public Sub err_msg_ixsafen(ByRef place As String, ByRef errmsg As String, Optional ByVal errdata As String = "") '<cTrace>9754 <cLen>9867
        '4790-26/4/17 Display msgboxes on the developer's machine only
        emsg("Processing error at " & place & vbCrLf & errmsg & " " & errdata)
    End Sub

    Public Sub err_global(ByVal m As String) '<cTrace>9869 <cLen>10062
        '4682-17/3/17 New sub to record global for recording
        If Len(global_errors) > 10000 Then '4790
            global_errors = Right(global_errors, 10000)
        End If
        If Len(global_errors) > 0 Then
            global_errors = global_errors & vbCrLf
        End If
        global_errors = global_errors & Now() & ";" & m
    End Sub

    Public Function query_caption(ByRef Tname As String) As String 'Tname should be unquoted
        Return Tname 'schema no longer displayed
    End Function

    Public Sub resize_grid_xg(ByRef xg As GridControl, Optional ByRef multfactor As Double = 1.4)
        ModGrid.GridSetColWidth(xg, 0, False, -1, False, Nothing) 'just make multiple call to new sub
    End Sub '2916

    Public Sub set_schema(ByRef db As AQTDatabase, ByRef Schema As String)

        Dim sql_set As String = "set schema " '3870
        If Schema = "" Then '4127
            sql_set = sql_set & "user"
        Else
            ' The name is uppercased and embedded quotes are doubled, so ab'c is sent as 'AB''C'.
            ' An empty schema sends "set schema user".
            sql_set = sql_set & "'" & Replace(UCase(Schema), "'", "''") & "'" '3869 3870  '5367
        End If
        Database.SQLExecD(db, sql_set, True, "", True, True, Nothing, 0, Nothing)

    End Sub

    Public Sub sort_colinfo(ByRef slotno As Short) '<cTrace>11298 <cLen>12173
        '4352-30/5/12 Sort column info in tabledef to be shown on column selection screen
        Dim n As Short
        Dim orderarray() As Short
        Dim ptrarray() As String
        Dim coldumm() As column_type
        Dim c As column_type
        Dim i, j As Short

        If slotno = 0 Then Exit Sub '<cLen>11346
        n = tabinfo(slotno).cols.Count
        If n = 0 Then Exit Sub

        ReDim orderarray(n)
        ReDim coldumm(n)
        ReDim ptrarray(n)

        'Set up element pointers
        i = 0
        For Each c In tabinfo(slotno).cols
            i = i + 1
            orderarray(i) = i
            ptrarray(i) = c.Name
        Next
        do_sort(n, ptrarray, orderarray, False, True) '<cLen>11758

        'Now copy across to old ones in right order
        For j = 1 To n
            i = orderarray(j)
            coldumm(j) = tabinfo(slotno).cols(i)
        Next

        tabinfo(slotno).cols.Clear()
        For j = 1 To n
            tabinfo(slotno).cols.Add(coldumm(j))
        Next

    End Sub '4352

    Public Function splitup_andor(ByRef s As String) As Collection '<cTrace>11747 <cLen>14440
        'Split up a list of conditions in an 'and' expression into the individual expressions leaving out any
        'bracketed parts This is used for constant join generation
        '4433-24/8/16 Ignore splits in between's
        Dim k, j, m, i As Integer
        Dim s1 As String
        Dim n As Short

        On Error GoTo err1 '<cTrap>

        s1 = LCase(s)

        k = 1
        splitup_andor = New Collection

        ' At most 10000 pieces are produced. If the limit is reached, the collection built so far
        ' is returned.
        For n = 1 To 10000
            i = findstring(s1, k, outlen, " and ", False, "", False, "", False, False, False, False, True)
            j = findstring(s1, k, outlen, " or ", False, "", False, "", False, False, False, False, True) 'See how far to go
            ' A " between " that comes before the first " and " owns that " and ", so the search
            ' moves on to the next " and ". Without this, "x between 1 and 5 and y=2" would be
            ' split inside the between.
            If i > 0 Then '4433
                m = findstring(s1, k, outlen, " between ", False, "", False, "", False, False, False, False, True) 'now there were two parts to the between
                If m > 0 And m < i Then
                    i = findstring(s1, i + 1, outlen, " and ", False, "", False, "", False, False, False, False, True) 'so point to second
                End If
            End If
            If i = 0 And j = 0 Then 'no more breaks
                s1 = Trim(Mid(s, k))
                ' Empty trailing text is not added, so input ending in a separator adds no blank
                ' entry.
                If s1 <> "" Then '4456
                    splitup_andor.Add(s1)
                End If
                Exit Function
            Else
                If i = 0 Then
                    m = j
                Else
                    If j = 0 Then
                        m = i
                    Else
                        m = minL(i, j)
                    End If
                End If
            End If
            splitup_andor.Add(Trim(Mid(s, k, m - k)))
            k = m + 1
        Next n

endproc:

        Exit Function

' On error the function still returns the pieces collected before the failure.
err1:
        Dim es As String = Err().Description
        err_msg_simple("splitup_andor", es, "")
        GoTo endproc
    End Function

    Public Sub window_save_positions() '<cTrace>14445 <cLen>15664
        '4463-19/10/16 Add trycatch to allow for failure on telnet logout
        Try
            '4351-29/5/12 Save settings for window position if not maximized
            Dim slot As AQTWindowInfo
            Dim screenname As String '3023
            Dim j As Short

            For j = 1 To window_info.GetUpperBound(0)
                slot = window_info(j)
                ' Only slots marked changed are written. Clearing the flag afterwards stops the
                ' next call from saving them again. Slot 0 is never saved because the loop starts
                ' at 1.
                If (slot.Width > 0 Or slot.Maximised) And slot.tabkey <> "" And slot.changed Then '<cLen>14823
                    'Update database,screen position
                    screenname = SCREENPOS '<cLen>14838
                    Save_Setting(screenname, slot.tabkey, slot.ToString, False, False, False) '4459
                    window_info(j).changed = False
                    If dbug And philc And slot.tabkey = "DatabaseExplorer" Then '5575-18/11/22
                        mod_trace("window_save_positions", slot.ToString, "", "", "", "", "", "", "") '4787
                    End If
                End If
            Next

            'See if any forms are maximised and set program option accordingly
            mdimax = False '<cLen>15363
            For Each f As Form In dbamdi.MdiChildren
                If f.WindowState = FormWindowState.Maximized Then
                    mdimax = True
                End If
            Next

            ' This is written on every call, whether or not any slot changed.
            Save_Setting(SCREENPOS, "ChildFormsMaximised", IIf(mdimax, "Y", "N"), False, False, False) '3719

        Catch '4425

        End Try
    End Sub '<cTrace>4459 <cLen>15664

    Public Sub setup_system_grid_xg(ByRef xg As GridControl, ByRef stmtno As Short, ByRef db As AQTDatabase, Optional ByVal querycols As Collection = Nothing, Optional ByVal AlwaysCreateStringCols As Boolean = False) '<cTrace>15668 <cLen>18344
        'Set up a grid w/o data binding and with variable columns to display query data
        '2916-23/4/11 Chg param to grid from datagrid
        '3023-28/10/13 AlwaysCreateStringCols param for smart import
        '3428-24/3/14 Revised col visibility to take account of restrictions
        Dim i, n As Short
        Dim colname, coltyp As String
        Dim acolquery As aqtdbinterface.aqtcolinfo
        Dim nquerycols As Integer
        Dim systemquerygroup As Boolean
        Dim sq As ExSysQuery
        Dim col As ExSysQueryCol

        On Error GoTo err1 '<cTrap>

        If db Is Nothing Then Exit Sub
        If TypeOf xg.Tag Is String Then
            If Val(xg.Tag) = stmtno Then Exit Sub
        End If

        With xg
            .Tag = stmtno '<cLen>15748
            .DataRows.Clear()
            .Columns.Clear()
            .WordWrap = False
            .Trimming = StringTrimming.Character
            If querycols Is Nothing Then
                .Tag = "" 'Must reset to force re-creation of columns.
            End If
        End With
        systemquerygroup = (db.db_group.col_query(1) = stmtno)

        nquerycols = 0
        If querycols IsNot Nothing Then
            nquerycols = querycols.Count
        End If

        set_font_xg(xg, opt.db_fontname(db), opt.db_fontsize(db), False, True, opt.db_fontscript(db)) '4074-22/6/15 '4938-3/11/13

        sq = Get_System_Query(db, stmtno)
        n = sq.num_cols
        i = 0
        For Each col In sq.cols
            ' i counts every column of the system query, including the skipped "*" column, so
            ' querycols(i) and the group-1 positions below line up with the system query's column
            ' numbers.
            i = i + 1
            If col.title = "*" Then 'reexecute button column
                'Currently we won't include one for system queries
                Continue For
            End If

            colname = col.title
            coltyp = "s"

            If i <= nquerycols Then '3428
                acolquery = querycols(i)
                Select Case col_type2(acolquery.coltype)
                    Case "N"
                        coltyp = "n"
                    Case "D"
                        coltyp = "d"
                    Case Else
                        coltyp = "s"
                End Select
            Else
                acolquery = Nothing
            End If

            ' String columns override any type taken from the query columns. The group-1 numeric
            ' and boolean overrides below still apply.
            If AlwaysCreateStringCols Then '3023
                coltyp = "s"
            End If
            If colname = "" Then colname = "." 'because column with no name foo!
            ' Duplicate titles get their position appended, e.g. a second "Name" at position 5
            ' becomes "Name5".
            If xg.Columns.Item(colname) IsNot Nothing Then
                colname = colname & i.ToString
            End If
            If systemquerygroup Then 'Set special numeric types for group 1
                If i = 3 Or i = 4 Then coltyp = "n"  'time columns
                If i = 8 Then coltyp = "b" 'Delimited identifiers (bool)
            End If

            Dim colt As Type
            Select Case coltyp
                Case "s"
                    colt = GetType(String)
                Case "b"
                    colt = GetType(Boolean)
                Case "d"
                    colt = GetType(Date)
                Case "n"
                    colt = GetType(Decimal)
                Case Else
                    colt = GetType(String)
            End Select

            Dim gcol As New Column(colname, colt)
            xg.Columns.Add(gcol)

            If coltyp = "d" Then
                gcol.FormatSpecifier = opt.date_format(db)
            End If

            With gcol
                .Visible = col.visible
                .ReadOnly = True 'To clear readonly property changed by Syncf control
                ' The matching query column info is stored on the grid column, or Nothing when
                ' there are fewer query columns than system columns.
                .Tag = acolquery
            End With
        Next

endproc:
        ' Reached on the error path too, so the grid is always shown even when columns were only
        ' partly built.
        xg.Visible = True
        Exit Sub
        Resume Next

err1:
        Dim er As String = Err().Description
        err_msg_simple("setup_system_grid", er, "")
        GoTo endproc

    End Sub '2916

    Public Function fileexists(ByRef fname As String, Optional do_debug As Boolean = True) As Boolean '<cTrace>18347 <cLen>18853
        '4545-16/2/17 Function to return if a file esists. Return on trap
        Dim fnameu As String

        ' An empty name returns False without tracing.
        If fname = "" Then
            fileexists = False
        Else
            Try
                'Check it doesnt contain wildcards and such like
                fnameu = format_filename(fname)
                ' Any exception, for example from an invalid path, returns False instead of
                ' raising.
                fileexists = System.IO.File.Exists(fnameu)
                If dbug And do_debug Then '4595-27/2/17
                    mod_trace("fileexists", fname, IIf(fname = fnameu, "", fnameu), fileexists, "", "", "", "", "")
                End If

            Catch
                fileexists = False
            End Try
        End If

    End Function

End Module
