' Interprets the arguments of individual script commands: parameter definitions, caption, grid and
' column formatting, deleting batch parameters, sleep, transaction mode, ODBC parameter markers,
' switching or disconnecting databases, layout files, object comparison and activation. Most
' interpret_aqtcomm_ functions take parallel arrays where parmnum(p) says which keyword
' parmvalue(p) belongs to, scanned from 0 to numentries, and return an empty string on success or
' a message otherwise. Named parameters are kept in collections (queryparms, batch_parms,
' odbc_parms) found through the Get*Parm helpers, while positional ODBC markers live in the
' module's sql_parms_* arrays.
Option Strict Off
Option Explicit On
Imports Microsoft
Imports AQTAdv

Partial Module Module2

    ''' <summary>
    ''' Parses a parameter definition line into qp. Attribute pairs apply to the most recent "parm"
    ''' entry, so attributes that come before any parm are ignored. A line can define several parms
    ''' in turn.
    ''' </summary>
    Public Sub aqtqueryparm_From_String(ByVal inline As String, ByRef qp As Collection, ByVal IsQueryParm As Boolean)

        Dim pairs As Collection
        Dim qpobj As aqt_query_parm = Nothing

        Try

            ' For a command line, drops the leading command token up to the first comma, so only
            ' the name=value list remains.
            If isaqtcomm(inline) Then
                inline = text_after_first(inline, ",").Trim
            End If

            pairs = split_into_value_pairs(inline, ",", "=", True)
            'Search for Parm entries... we're expecting:
            'parm=parmname,desc='',value='',select='',filedir='',filetype=''

            For Each pair As twovals In pairs
                ' Keys match case-insensitively. Unknown keys are skipped without error.
                Select Case pair.s1.ToLower
                    Case "parm"
                        ' qp is ByRef, so a collection created here is handed back to the caller.
                        If qp Is Nothing Then qp = New Collection
                        ' parmno is set only when GetQueryParm appended a new entry. For example,
                        ' with two parms already present, a new one gets parmno 3, while a
                        ' redefined existing parm keeps its old number.
                        Dim prevcount As Integer = qp.Count
                        qpobj = GetQueryParm(pair.s2, qp, True)
                        qpobj.IsQueryParm = IsQueryParm
                        qpobj.IsSetParm = Not IsQueryParm
                        If qp.Count > prevcount Then qpobj.parmno = qp.Count
                        ' Seeds the value from the global parameter of the same name. A later
                        ' value= or lastval= pair in the same line overrides it.
                        qpobj.Value = GetGlobalParmValue(qpobj.Name)
                        qpobj.pwd = False
                    Case "setparm"
                        'A parm can be one or the other, but not
                        'both a setparm and a queryparm
                        If qpobj IsNot Nothing Then
                            ' Both flags are set from the same yes/no answer, so the parm stays
                            ' exactly one kind.
                            qpobj.IsQueryParm = Not is_yes(pair.s2)
                            qpobj.IsSetParm = is_yes(pair.s2)
                        End If
                    Case "desc"
                        If qpobj IsNot Nothing Then qpobj.Desc = dequote(pair.s2)
                    Case "value"
                        If qpobj IsNot Nothing Then qpobj.SetValue(pair.s2)
                    Case "select"
                        If qpobj IsNot Nothing Then
                            qpobj.dropdown = pair.s2

                            ' A select list that IsFileSpec recognises also gets a default file
                            ' directory, which a later filedir= pair can still replace.
                            If qpobj.IsFileSpec(pair.s2) Then qpobj.SetDefaultFiledir()
                        End If
                    Case "filedir"
                        If qpobj IsNot Nothing Then qpobj.filedir = pair.s2
                    Case "filetype"
                        If qpobj IsNot Nothing Then qpobj.filetype = pair.s2
                    Case "idparm"
                        If qpobj IsNot Nothing Then qpobj.idparm = pair.s2
                    Case "lastval"
                        ' Unlike value=, which goes through SetValue, lastval assigns the dequoted
                        ' text directly.
                        If qpobj IsNot Nothing Then qpobj.Value = dequote(pair.s2)
                    Case "isidparm"
                        If qpobj IsNot Nothing Then qpobj.IsIDParm = is_yes(pair.s2)
                    Case "freetext"
                        If qpobj IsNot Nothing Then qpobj.AllowFreeText = is_yes(pair.s2)
                    Case "pwd"
                        If qpobj IsNot Nothing Then qpobj.pwd = is_yes(pair.s2)

                End Select


            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Keyword 1 sets the grid caption and keyword 2 sets the window caption. Without a query
    ''' request nothing is changed and the result is still "".
    ''' </summary>
    Public Function interpret_aqtcomm_caption(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, Optional ByRef qr As AQTQueryReq = Nothing) As String
        Dim retstat As String
        Dim p As Short
        Dim qparms As New Collection

        On Error GoTo bad
        retstat = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1
                    If qr IsNot Nothing Then qr.qc.GridCaption = parmvalue(p)

                Case 2
                    If qr IsNot Nothing Then qr.qc.WindowCaption = parmvalue(p)
            End Select
        Next

        Return retstat
bad:
        Return "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Always replaces GridOptions with a fresh object, so any option not named in this command
    ''' falls back to the object's defaults.
    ''' </summary>
    Public Function interpret_aqtcomm_gridoption(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef qr As AQTQueryReq) As String
        On Error GoTo bad
        interpret_aqtcomm_gridoption = ""
        ' With no query request there is nothing to configure, so the function returns the empty
        ' success string.
        If qr Is Nothing Then Exit Function
        If qr.qc Is Nothing Then qr.qc = New QueryCommands
        qr.qc.GridOptions = New aqtGridOptions
        Dim p As Short
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1
                    ' The string values are converted implicitly under Option Strict Off. A value
                    ' that cannot convert raises an error, which is reported through the bad
                    ' label.
                    qr.qc.GridOptions.ShowGroupBy = parmvalue(p)
                Case 2
                    qr.qc.GridOptions.ShowRowNumbers = parmvalue(p)
                Case 3
                    qr.qc.GridOptions.VarHeight = parmvalue(p)
                Case 4
                    qr.qc.GridOptions.ShowTotals = parmvalue(p)
            End Select
        Next
        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Builds one ColumnFormatting per format entry. Column number and/or name (keywords 1 and 2)
    ''' must come before the format (keyword 3) that completes the entry.
    ''' </summary>
    Public Function interpret_aqtcomm_colformat(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, Optional ByRef qr As AQTQueryReq = Nothing) As String
        Try

            interpret_aqtcomm_colformat = ""
            Dim cf As New ColumnFormatting
            For p As Integer = 0 To numentries
                Select Case parmnum(p)

                    Case 1
                        ' A non-numeric column number is ignored, leaving colno at 0.
                        If IsNumeric(parmvalue(p)) Then cf.colno = CInt(parmvalue(p))
                    Case 2
                        cf.colname = parmvalue(p)
                    Case 3
                        cf.colformat = parmvalue(p)
                        ' Adds the entry only if it names a column and has a format. For example,
                        ' 1=2 followed by 3='#,##0' stores a format for column 2, while a name
                        ' with an empty format is dropped.
                        If (cf.colno > 0 Or cf.colname <> "") And cf.colformat <> "" Then
                            If qr.qc.ColumnFormattings Is Nothing Then qr.qc.ColumnFormattings = New Collection
                            qr.qc.ColumnFormattings.Add(cf)
                        End If
                        ' Starts a new object after each format so the next column's settings do
                        ' not inherit this one's.
                        cf = New ColumnFormatting
                End Select
            Next
        Catch ex As Exception
            Return "Processing error: " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Finds a query parameter by case-insensitive name with a linear scan. It creates and appends
    ''' one only when asked, and otherwise returns Nothing.
    ''' </summary>
    Friend Function GetQueryParm(ByVal parmname As String, ByVal queryparms As Collection, create_if_doesnt_exist As Boolean) As aqt_query_parm
        For Each qpobj As aqt_query_parm In queryparms
            If qpobj.Name.ToLower = parmname.ToLower Then
                Return qpobj
            End If
        Next
        If create_if_doesnt_exist Then
            Dim qpobj As New aqt_query_parm
            qpobj.Name = parmname
            queryparms.Add(qpobj)
            Return qpobj
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same lookup against the module-level batch_parms. A newly created entry sets
    ''' batch_parms_changed.
    ''' </summary>
    Friend Function GetGlobalParm(ByVal parmname As String, create_if_doesnt_exist As Boolean) As aqt_global_parm
        For Each qpobj As aqt_global_parm In batch_parms
            If qpobj.Name.ToLower = parmname.ToLower Then
                Return qpobj
            End If
        Next
        If create_if_doesnt_exist Then
            Dim qpobj As New aqt_global_parm
            qpobj.Name = parmname
            batch_parms.Add(qpobj)
            batch_parms_changed = True
            Return qpobj
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' ODBC parameters are named "odbcparm" plus the number. Name matching here is an exact
    ''' comparison, and the Value is refreshed from GetODBCParmValue on every lookup, not just on
    ''' creation.
    ''' </summary>
    Friend Function GetODBCParm(ByVal parmnum As Integer, create_if_doesnt_exist As Boolean) As aqt_query_parm
        Dim pname As Object = "odbcparm" & parmnum
        For Each qpobj As aqt_query_parm In odbc_parms
            If qpobj.Name = pname Then
                qpobj.Value = GetODBCParmValue(pname)
                Return qpobj
            End If
        Next
        If create_if_doesnt_exist Then
            Dim qpobj As New aqt_query_parm
            qpobj.Name = pname
            qpobj.Value = GetODBCParmValue(pname)
            qpobj.Desc = ""
            odbc_parms.Add(qpobj)
            Return qpobj
        Else
            Return Nothing
        End If
    End Function

    Public Function interpret_aqtcomm_setparm(ByVal inline As String, ByRef queryparms As Collection) As String
        Dim parm_name As String = ""
        Dim qpobj As aqt_query_parm

        On Error GoTo bad
        interpret_aqtcomm_setparm = ""
        qpobj = Nothing
        ' Parameter definitions are refused unless parameters are enabled, except in batch mode,
        ' where they are always accepted.
        If Not opt_enable_parms And Not batchmode Then
            Return "Parameters have not been enabled. Click on Parameters > View/Edit Parameters (in the Run SQL window) to do this"
        End If

        ' Passing False marks the parsed parms as set parms rather than query parms.
        aqtqueryparm_From_String(inline, queryparms, False)
        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

    Public Function interpret_aqtcomm_delparm(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        Dim p As Short
        Dim i As Short
        Dim delobj As aqt_global_parm
        On Error GoTo bad
        interpret_aqtcomm_delparm = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' parmname
                    ' Walks backwards because Remove by index shifts later items down. Matching
                    ' uses Like, so a pattern with wildcards can delete several parms in one
                    ' command.
                    For i = batch_parms.Count To 1 Step -1
                        delobj = batch_parms.Item(i)
                        If delobj.Name Like parmvalue(p) Then
                            batch_parms_changed = True
                            batch_parms.Remove(i)
                        End If
                    Next
            End Select
        Next
        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

    Public Function interpret_aqtcomm_sleep(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        Dim p As Short
        Dim sleeptime As Integer
        Dim msg As String
        On Error GoTo bad
        interpret_aqtcomm_sleep = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' for
                    ' FOR gives the number of seconds directly.
                    If IsNumeric(parmvalue(p)) Then
                        sleeptime = CInt(parmvalue(p))
                    Else
                        Return "Sleep FOR not numeric"
                    End If
                Case 2 ' until
                    ' UNTIL uses only the time of day. Sleep is the target's seconds past midnight
                    ' minus now's, wrapped forward one day if negative. For example, until
                    ' 01:00:00 at 23:30:00 gives 3600 - 84600 = -81000, plus 86400 = 5400 seconds.
                    If IsDate(parmvalue(p)) Then
                        Dim vdt As Date
                        vdt = CDate(parmvalue(p))
                        Dim vtot1 As Integer
                        vtot1 = vdt.Hour * 3600 + vdt.Minute * 60 + vdt.Second
                        vdt = Now
                        Dim vtot2 As Integer
                        vtot2 = vdt.Hour * 3600 + vdt.Minute * 60 + vdt.Second
                        sleeptime = vtot1 - vtot2
                        If sleeptime < 0 Then sleeptime += 86400
                    Else
                        Return "Sleep FOR not a valid time"
                    End If
            End Select
        Next

        ' The message shows the computed wake-up time. If neither keyword is given, sleeptime
        ' stays 0.
        msg = "Sleeping for " & sleeptime & " secs (until " & DateAdd(DateInterval.Second, sleeptime, Now).ToString("HH:mm:ss") & ")"
        If batchmode Then
            batch_message(msg, "")
            ' Sleep takes milliseconds, so the seconds value is multiplied by 1000.
            sleeptime = sleeptime * 1000
            Sleep(sleeptime)
        Else
            Return "Command not available in online AQT"
        End If
        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

    Public Function interpret_aqtcomm_tran(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef db As AQTDatabase) As String
        Dim p As Short
        Dim parmval As Short
        Dim isok As Boolean
        Dim autotran As Boolean
        Dim stat As String = ""
        On Error GoTo bad
        interpret_aqtcomm_tran = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' ON | OFF          ** --TRAN --ON --OFF etc.
                    Dim validvals As String = "ON,OFF"
                    ' find_parm gives the 1-based position of the value in the list, or 0 if it is
                    ' not there.
                    parmval = find_parm(validvals, parmvalue(p))
                    If parmval = 0 Then
                        ' An invalid mode stores this message as the result but keeps looping.
                        ' Unless a later error replaces it, this message is what gets returned.
                        interpret_aqtcomm_tran = "Tran mode " & UCase(parmvalue(p)) & " invalid. Specify one of: " & validvals
                    End If
                    Select Case parmval   ' Setting 1=ON, 2=OFF
                        Case 1
                            ' The second argument selects transaction mode on (True) or off
                            ' (False).
                            stat = db_trans(db, True, True)

                        Case 2
                            stat = db_trans(db, False, True)

                    End Select

                    If stat <> "" Then
                        Return "Error setting tran mode: " & stat
                    End If
            End Select
        Next

        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Defines a positional ODBC parameter marker. PNUM picks the slot, and the VALUE, DTYPE, PTYPE
    ''' and OUTFILE keywords that follow apply to that slot. Keywords before any PNUM are ignored
    ''' while curr_parm is 0.
    ''' </summary>
    Public Function interpret_aqtcomm_parms(ByRef db As AQTDatabase, ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String

        Dim p, i As Short
        Dim curr_parm As Short
        Dim isok As Boolean
        Dim msg As String

        On Error GoTo bad


        interpret_aqtcomm_parms = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' PNUM Parm number
                    curr_parm = Val(parmvalue(p))
                    ' An out-of-range number asks resize_parms for ten more slots than needed. For
                    ' example, PNUM 15 requests a size of 25.
                    If curr_parm < 1 Or curr_parm > odbc_parms_count Then
                        i = curr_parm + 10
                        resize_parms(i)
                    End If
                    ' The first parameter definition clears every slot's flags, type and output
                    ' file, so leftovers from earlier statements are not reused.
                    If Not sql_gotsomeparms Then   ' first time we get a parm def, we turf out the others
                        For i = 1 To odbc_parms_count
                            sql_gotparms(i) = 0
                            sql_parms_ptype(i) = 1
                            sql_parms_dtype(i) = ""
                            sql_parms_outfile(i) = ""
                        Next i
                    End If
                    sql_gotsomeparms = True

                Case 2 ' value
                    If curr_parm > 0 Then
                        parms_value(curr_parm) = parmvalue(p)
                        sql_parms_value(curr_parm) = parmvalue(p)
                        Dim s As String = parms_value(curr_parm).Trim
                        ' A value written as x'...' is treated as hex text. Mid from position 3
                        ' with length Len-3 strips the leading x' and the closing quote before
                        ' HexToStr.
                        If s.ToLower.StartsWith("x'") And s.EndsWith("'") Then
                            sql_parms_value(curr_parm) = HexToStr(Mid(s, 3, Len(s) - 3))
                        End If
                        Dim m As String = ""
                        ' The value gets a further pass through interpret_aqtcomm_parmvalue. Any
                        ' message it returns is shown through err_msg, and the batch log line
                        ' appears only when isok is set.
                        sql_parms_value(curr_parm) = interpret_aqtcomm_parmvalue(db, sql_parms_value(curr_parm), isok, m)
                        If m <> "" Then err_msg(m)
                        If batchmode And isok Then
                            batch_message("Parameter " & curr_parm & " set to: " & clean_text(sql_parms_value(curr_parm), 50), "")
                        End If
                        sql_gotparms(curr_parm) = True
                    End If

                Case 3 ' dtype
                    If curr_parm > 0 Then
                        sql_parms_dtype(curr_parm) = parmvalue(p)
                    End If

                Case 4 ' ptype
                    If curr_parm > 0 Then
                        ' ptype codes are 1 for in, 2 for inout and 4 for out. An out parameter
                        ' counts as supplied because it needs no input value.
                        Select Case LCase(parmvalue(p))
                            Case "out"
                                sql_parms_ptype(curr_parm) = 4
                                sql_gotparms(curr_parm) = True
                            Case "inout"
                                sql_parms_ptype(curr_parm) = 2
                            Case "in"
                                sql_parms_ptype(curr_parm) = 1
                            Case Else
                                interpret_aqtcomm_parms = "PTYPE " & parmvalue(p) & " is not valid. Must be one of in,inout,out"
                        End Select
                    End If
                Case 6 ' outfile
                    If curr_parm > 0 Then
                        sql_parms_outfile(curr_parm) = parmvalue(p)
                    End If
            End Select
        Next

        ' Checks the last parameter number handled. An in or inout parameter without a VALUE is
        ' rejected.
        If Not sql_gotparms(curr_parm) Then
            If sql_parms_ptype(curr_parm) = 1 Or sql_parms_ptype(curr_parm) = 2 Then Return "VALUE must be specified for parameter " & curr_parm
        End If

        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function
    ''' <summary>
    ''' Renames the button on the most recently created window using parmvalue(1). If no window has
    ''' been created yet, it does nothing.
    ''' </summary>
    Public Function interpret_aqtcomm_renamebutt(ByRef parmvalue() As String) As String
        On Error GoTo bad
        interpret_aqtcomm_renamebutt = ""
        If last_window_created Is Nothing Then Exit Function
        With last_window_created.sbutt
            .Text = parmvalue(1)
        End With
        Exit Function
bad:    Return "Processing error: " & Err.Description
    End Function
    Public Function interpret_aqtcomm_renametab_unused(ByRef parmvalue() As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' db is ByRef, so the caller's current database is switched to the named one. A missing or
    ''' unknown name is returned as a message instead.
    ''' </summary>
    Public Function interpret_aqtcomm_use(ByRef numentries As Object, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef db As AQTDatabase) As String
        On Error GoTo bad
        interpret_aqtcomm_use = ""
        parmvalue(1) = Trim(parmvalue(1))
        If parmvalue(1) = "" Then Return "Dbs name is missing"
        db = Databases.GetDBWithName(parmvalue(1))
        If db Is Nothing Then Return "Dbs " & parmvalue(1) & " not found"
        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function
    Public Function interpret_aqtcomm_layout(ByRef numentries As Object, ByRef parmnum() As Short, ByRef parmvalue() As String, ByVal qr As AQTQueryReq) As String
        Dim lname As String = Trim(parmvalue(1))
        ' A bare file name without a backslash is resolved in the query directory.
        If InStr(lname, "\") = 0 Then lname = opt.querydir.value & "\" & lname
        If fileexists(lname, True) Then
            qr.qc.layoutfile = lname
            Return ""
        Else
            ' A missing layout file clears any earlier layout setting as well as reporting the
            ' error.
            qr.qc.layoutfile = ""
            Return "Layout file " & lname & " does not exist"
        End If
    End Function


    ''' <summary>
    ''' A DSN name is required. With the batchonly keyword set to yes, the command is skipped when
    ''' not running in batch mode.
    ''' </summary>
    Public Function interpret_aqtcomm_disconnect(ByRef numentries As Object, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef batchonly As Boolean) As String
        batchonly = False
        Dim p As Short
        Dim db As AQTDatabase
        Dim dbis As aqtdbinterface.aqtdb
        Dim dsn_name As String = ""

        On Error GoTo bad
        interpret_aqtcomm_disconnect = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' DSN-name
                    dsn_name = Trim(parmvalue(p))
                Case 2 ' batchonly | any | yes | no
                    batchonly = is_yes(parmvalue(p))
            End Select
        Next
        If dsn_name = "" Then Return "DBS name is missing"

        If batchonly And Not batchmode Then
            Exit Function
        End If
        For Each db In Databases.Databases
            ' The DSN name comparison is case-insensitive. Only the first matching connection is
            ' handled before the function exits.
            If StrComp(db.dsn_name, dsn_name, CompareMethod.Text) = 0 Then

                If dbug Then mod_trace("Disconnect command being processed....", get_dbname(db), "", "", "", "", "", "", "")

                ' An open transaction is committed and transaction mode is switched off before
                ' disconnecting.
                If db.dbobj.InTransaction Then
                    db_commit(db, True, False)
                    db_trans(db, False, True)
                End If

                dbis = db.dbobj

                Dim x As Short
                x = dbis.Disconnect
                ' A Disconnect result of 0 or 1 counts as success: the names are cleared and the
                ' database is removed from Databases by its key. Any other result returns the
                ' interface's error text.
                If x = 0 Or x = 1 Then
                    db.name = ""
                    db.basename = ""
                    Databases.Databases.Remove(db.key)
                Else
                    Return dbis.GetError
                End If
                Exit Function
            End If
        Next
        Return "Database " & dsn_name & " not currently connected"

bad:
        Return "Processing error: " & Err.Description
    End Function

    Public Function interpret_aqtcomm_objcomp(ByVal db As AQTDatabase, ByRef comp_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByRef res As String, ByVal abortbutton As Windows.Forms.ToolStripButton) As String
        On Error GoTo bad
        '--objcomp dbdest='DEV:aqtsample' options='--dbsrc=DEV:aqtsample;--ctldir=d:\aqtdb019.d\ctl;--ignoresetparms'

        If Not db.db_group.actions.loaded_cfg Then   ' May be already loaded if reconnect
            sysadmin.load_admin_info(db.db_group, db.adm_inifile, db, False)
            sysadmin.load_admin_info(db.db_group, db.adm_inifile_usr, db, True)
        End If

        Dim o As New aqtobjcomp
        ' comp_string supplies the comparison options. Any non-empty message from the batch
        ' comparison becomes the command's result.
        o.LoadOptions(comp_string)
        Dim m As String = sysadmin.adm_compare_objects_batch(o, stat, ca, abortbutton)
        If m <> "" Then Return m

        Return ""
bad:
        Return "Processing error: " & Err.Description
    End Function

    Public Function interpret_aqtcomm_activate(ByVal do_activation As Boolean, ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        Dim p As Short
        Dim dsn_name As String = ""
        Dim userid As String = ""
        Dim password As String = ""

        On Error GoTo bad
        interpret_aqtcomm_activate = ""
        For p = 0 To numentries
            Select Case parmnum(p)
                Case 1 ' DSN-name
                    dsn_name = parmvalue(p)
                Case 2 ' INFOCENTER
                    userid = parmvalue(p)
                Case 3 ' PASSWORD
                    password = parmvalue(p)
            End Select
        Next

        ' The same DSN and user arguments drive either activation or deactivation, and Not
        ' batchmode is passed as a flag to both. The password is passed only to deactivation.
        If do_activation Then
            reg_activation_licenses_if_required(dsn_name, userid, True, Not batchmode, True, Nothing, "")
        Else
            reg_deactivate_all(dsn_name, userid, Not batchmode, password)
        End If

        Exit Function
bad:
        Return "Processing error: " & Err.Description
    End Function

End Module
