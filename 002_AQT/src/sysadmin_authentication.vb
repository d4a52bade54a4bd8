' Sets up grid dropdown lists, evaluates the small condition languages used when generating SQL,
' and collects that SQL into module-level entries. adm_setup_grid_combo and the two typelist
' routines fill combo editors from one of three sources: a stored query, a fixed option list or
' the database group's ODBC column types. adm_showif tests comma-separated version, schema and
' mode conditions against a database. adm_check_condition tests a single comparison or
' function-style condition. adm_sqlline appends statements to the shared adm_sql_entries
' collection, and adm_sql_from_array later joins those entries into one script.
Imports System.Management


Imports System.Text.RegularExpressions ' for matching regular expression string
Imports Xceed.Grid


Imports System.Data.Odbc
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Tools


Partial Module sysadmin

#Region "Setup Queries Options"


    '*******************************************************************************
    '*******************************************************************************
    '*******************************************************************************
    Public Sub adm_setup_grid_combo(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef admp As admparm, ByRef cmb As WinComboBox, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, Optional ByVal abortbutton As ToolStripButton = Nothing)

        ' query for databases to go into a dropdown on a grid
        On Error GoTo err_trap

        Dim sqli As Short
        Dim datas As String
        Dim qnum As Short
        Dim qname As String = "", qsql As String = ""
        Dim tparm1 As String = ""
        Dim tparm2 As String = ""
        Dim tparm3 As String = ""

        ' The list is cleared first, so an empty or unrecognised DataVals leaves the combo empty
        ' rather than keeping stale items.
        cmb.Items.Clear()

        datas = admp.DataVals
        If datas = "" Then Exit Sub

        ' The first character of DataVals picks the source: '<' names a stored query, '(' a fixed
        ' option list already parsed into admp, and the literal word coltype the database group's
        ' ODBC column types; anything else adds nothing.
        If Microsoft.VisualBasic.Left(datas, 1) = "<" Then  ' < query >
            Call admin_split_queryno(db, datas, qname, qnum, qsql, tparm1, tparm2, tparm3)
            If Len(qname) = 0 Then Exit Sub
            ' Up to three parameter expressions from the query definition are evaluated against
            ' adm and placed in the shared sql_parms_value slots 1 to 3 before the query runs, so
            ' the query can use them.
            If tparm1 <> "" Then sql_parms_value(1) = adm_gen_sql_obj(db, tparm1, adm, False, False)
            If tparm2 <> "" Then sql_parms_value(2) = adm_gen_sql_obj(db, tparm2, adm, False, False)
            If tparm3 <> "" Then sql_parms_value(3) = adm_gen_sql_obj(db, tparm3, adm, False, False)

            ' Runs the query; its rows land in the shared query_results array, whose first column
            ' supplies the dropdown items.
            Call disp_colinfo_array_new(db, qname, stat, ca, True, "", "", "", Nothing, abortbutton, -1, "", False, False, Nothing, False)
            ' A load error is only traced when debugging is on; the loop below still adds whatever
            ' rows query_results_rows reports.
            If errmsg <> "" And (stat IsNot Nothing) Then
                If dbug Then Call mod_trace("adm_set_gr_combo", "Error loading drop-down list", errmsg)
            End If
            For sqli = 1 To query_results_rows
                cmb.Items.Add(query_results(sqli, 1))
            Next
        ElseIf Microsoft.VisualBasic.Left(datas, 1) = "(" Then ' ( list of options )
            Dim sct As Short = admp.num_datavals

            For sqli = 1 To sct
                cmb.Items.Add(admp.dataval_array_dispval(sqli))
            Next
        ElseIf datas = "coltype" Then
            ' Errors while reading column types are ignored, so the rest of the list still loads.
            On Error Resume Next
            Dim dbg As AQTDBGroup = db.db_group
            For Each ct As ODBC_ColType In dbg.ODBC_ColTypes
                cmb.Items.Add(ct.disp_name)
            Next
        End If

        Exit Sub
err_trap:
        ' qname is passed so the message shows which query failed; it is empty when the failure
        ' happened before the query was split.
        Call err_msg_simple("adm_set_gr_combo", Err.Description, qname)
    End Sub

    ''' <summary>
    ''' Stores the string parameters into slots 1 to 5 of adm in order; a Nothing adm is ignored.
    ''' </summary>
    Sub adm_setup_parms_obj(ByRef adm As admobj, ByRef parm1 As String, ByRef parm2 As String, ByRef parm3 As String, ByRef parm4 As String, ByRef parm5 As String, ByRef parm6 As String)
        If adm Is Nothing Then Exit Sub
        adm(1) = parm1
        adm(2) = parm2
        adm(3) = parm3
        adm(4) = parm4
        adm(5) = parm5
    End Sub


    '*******************************************************************************
    '*******************************************************************************
    '*******************************************************************************
    Public Sub adm_setup_typelist_xg(ByRef dbg As AQTDBGroup, ByRef col As Xceed.Grid.Column)

        On Error Resume Next

        Dim ct As ODBC_ColType
        ' Grid_Create_Dropdown attaches the combo editor to the column and returns it, so items
        ' added here appear in that column's dropdown.
        Dim ce0 As WinComboBox = Grid_Create_Dropdown(col, True)
        ce0.SearchMode = Xceed.Editors.SearchMode.StartsWith
        ce0.Items.Clear()

        ' The array is sized for every column type, but duplicate disp_names are not stored, so
        ' trailing slots stay Nothing. Example: types A, B, A give {A, B, Nothing}; sorting puts
        ' Nothing first, and the empty-string test below drops it because Nothing equals "" in VB
        ' comparisons.
        Dim typlist(0 To dbg.ODBC_ColTypes.Count - 1) As String
        Dim typctr As Integer = 0
        For Each ct In dbg.ODBC_ColTypes
            Dim typi As Short
            ' Linear scan over the names kept so far; a match jumps past the store, so each
            ' display name appears once.
            For typi = 0 To typctr - 1
                If typlist(typi) = ct.disp_name Then GoTo nexttyp
            Next
            typlist(typctr) = ct.disp_name
            typctr += 1
nexttyp:
        Next
        Array.Sort(typlist)


        For Each typje As String In typlist
            If typje <> "" Then ce0.Items.Add(typje)
        Next

    End Sub
    Public Sub adm_setup_typelist_xg_unused(ByRef dbg As AQTDBGroup, ByRef col As Xceed.Grid.Column)

        On Error Resume Next

        Dim ct As ODBC_ColType
        ' Builds its own combo editor with a fixed 150 by 150 dropdown, no free text and
        ' incremental search, then assigns it to the column.
        Dim ce0 As New Xceed.Grid.Editors.ComboBoxEditor
        DirectCast(ce0.TemplateControl, WinTextBox).DropDownSize = New System.Drawing.Size(150, 150)
        ce0.TemplateControl.AllowFreeText = False
        ce0.TemplateControl.SearchMode = Xceed.Editors.SearchMode.Incremental

        col.CellEditorManager = ce0
        ce0.Items.Clear()

        Dim typlist(0 To dbg.ODBC_ColTypes.Count - 1) As String
        Dim typctr As Integer = 0
        ' Every disp_name is kept here, duplicates included, and each sorted entry is added.
        For Each ct In dbg.ODBC_ColTypes
            typlist(typctr) = ct.disp_name
            typctr += 1
        Next
        Array.Sort(typlist)

        For Each typje As String In typlist
            ce0.Items.Add(typje)
        Next

    End Sub

    ''' <summary>
    ''' Conditions are separated by commas, at most five, and every one must hold; each is split on
    ''' colons into keyword, operator and value. Example: "v:ge:9,hasschema" with db.ver 10 is true
    ''' only when dbms_owner is non-empty.
    ''' </summary>
    Function adm_showif(ByRef db As AQTDatabase, ByRef cond As String, Optional ByVal dopt As ddl_options = Nothing) As Boolean

        ' return true/false if the generation condition is true for the options of the gencon object for this table

        On Error GoTo error_trap

        Dim isshow As Boolean = False

        Dim condparts(5) As String ' conditions
        Dim condnum As Short
        Dim condpart(5) As String ' parts within conditions
        Dim partnum As Short
        Dim cp As Short
        condnum = splitup_line_simple(cond, ",", 5, condparts)

        For cp = 1 To condnum
            partnum = splitup_line_simple(condparts(cp), ":", 5, condpart)
            ' isshow is reset for each condition, so an unknown keyword or operator leaves it
            ' False and makes the whole result False.
            isshow = False
            Select Case LCase(condpart(1))
                Case "hasschema"
                    If Len(db.dbms_owner) > 0 Then isshow = True
                Case "v"
                    ' Val is converted to Short, so a decimal such as 8.2 becomes 8, while vd
                    ' keeps the fraction as Single. The ve operator compares only the integer part
                    ' of db.ver, so 9.7 matches 9.
                    Dim verval As Short = Val(condpart(3))
                    Select Case LCase(condpart(2))
                        Case "gt" : If db.ver > verval Then isshow = True
                        Case "ge" : If db.ver >= verval Then isshow = True
                        Case "lt" : If db.ver < verval Then isshow = True
                        Case "le" : If db.ver <= verval Then isshow = True
                        Case "eq" : If db.ver = verval Then isshow = True
                        Case "ne" : If (db.ver <> verval) Then isshow = True
                        Case "ve" : If Int(db.ver) = verval Then isshow = True
                    End Select
                Case "vd"
                    Dim verval As Single = Val(condpart(3))
                    Select Case LCase(condpart(2))
                        Case "gt" : If db.ver > verval Then isshow = True
                        Case "ge" : If db.ver >= verval Then isshow = True
                        Case "lt" : If db.ver < verval Then isshow = True
                        Case "le" : If db.ver <= verval Then isshow = True
                        Case "eq" : If db.ver = verval Then isshow = True
                        Case "ne" : If (db.ver <> verval) Then isshow = True
                    End Select
                Case "mode"
                    Select Case LCase(condpart(2))
                        Case "eq" : If db.mode = condpart(3) Then isshow = True
                        Case "ne" : If db.mode <> condpart(3) Then isshow = True
                    End Select
                Case "comm"
                    ' comm returns at once with the options' gen_comments setting, or True when no
                    ' options are given, so any conditions after it are not checked.
                    If dopt IsNot Nothing Then Return dopt.gen_comments Else Return True
            End Select
            If isshow = False Then Return False
        Next

        ' When cond yields no parts, the initial False is returned.
        Return isshow

error_trap:
        ' After an error the function falls through and returns False, the default Boolean value.
        Call err_msg_simple("adm_showif", Err.Description, cond)
    End Function

    Public Function adm_sql_from_array(ByVal db As AQTDatabase, Optional ByRef removedb2 As Boolean = False) As String
        On Error Resume Next
        Dim num1 As Integer
        Dim ln As String
        Dim tx As New System.Text.StringBuilder()
        ' Statement terminator for this database, appended to each non-comment entry.
        Dim pustring As String = put_semidelim(db)
        For Each asq As AQT_adm_sql In sysadmin.adm_sql_entries
            ln = asq.sql

            ' removedb2 strips every occurrence of the text "db2 " from the line, wherever it
            ' appears.
            If removedb2 = True Then
                ln = Replace(ln, "db2 ", "")
            End If

            If Len(ln) > 0 Then
                ' Entries of source type c are written without the terminator, and the others get
                ' it appended; empty lines are skipped entirely.
                If asq.source_type = "c" Then
                    If num1 > 1 Then tx.Append(vbCrLf)
                    tx.Append(ln & vbCrLf)
                Else
                    tx.Append(ln & pustring & vbCrLf)
                End If
            End If
        Next asq

        Return tx.ToString

    End Function

    ''' <summary>
    ''' Splits sql on Chr(4) and appends each piece to adm_sql_entries with its source type and
    ''' numbers; an empty string or a lone period adds nothing.
    ''' </summary>
    Public Sub adm_sqlline(ByRef sql As String, ByRef source_type As String, Optional ByRef num1 As Integer = 0, Optional ByRef num2 As Short = 0, Optional ByRef num3 As Short = 0)
        On Error GoTo err_trap

        If Len(sql) = 0 Then Exit Sub
        If sql = "." Then Exit Sub

        Dim sqls As Collection = splitup_line_coll(sql, Chr(4))
        Dim asq As sysadmin.AQT_adm_sql
        Dim lastsql As String = ""
        ' lastsql starts as the last stored entry, so a piece repeating the previous statement is
        ' not added twice, even across calls. Example: "a" Chr(4) "a" Chr(4) "b" after an existing
        ' "a" adds only "b".
        If adm_sql_entries.Count > 0 Then
            asq = adm_sql_entries(adm_sql_entries.Count)
            lastsql = asq.sql
        End If
        For Each s As String In sqls
            If s <> lastsql Then
                asq = New sysadmin.AQT_adm_sql
                With asq
                    .sql = RTrim(s)
                    .source_type = source_type
                    .source_num1 = num1
                    .source_num2 = num2
                    .source_num3 = num3
                End With
                adm_sql_entries.Add(asq)
                lastsql = s
            End If
        Next

        Exit Sub
err_trap:
        Call err_msg_simple("adm_sqlline", Err.Description, sql)
    End Sub

    ''' <summary>
    ''' Returns True for an unrecognised command and sets adm_check_condition_not_found, so the
    ''' caller can tell that case apart from a real True.
    ''' </summary>
    Public Function adm_check_condition(ByRef c As String, Optional ByRef adm_check_condition_not_found As Boolean = True) As Boolean

        ' evaluate the condition given (c)  return true/false if it is true/false

        ' c = full condition, e.g.
        '     "ifnb(trunc(Y))"
        '     "{filter_xy(trunc(Y))}"
        '     "(Y)  ne  (8.2)"

        On Error GoTo error_trap

        adm_check_condition_not_found = False
        Dim cmd As String = "", cmdnum As Short
        Dim partsx(0 To 4) As String
        Dim p As Short

        adm_check_condition = True
        adm_check_condition_not_found = False

        ' A condition containing = anywhere is treated as equality, so it is tested before <>.
        ' Anything else is parsed as a function call, name(arg, arg, ...), into cmd and up to four
        ' arguments.
        If InStr(c, "=") > 0 Then
            Call split_two(c, "=", partsx(1), partsx(2))
            cmd = "eq" : cmdnum = 2
        ElseIf InStr(c, "<>") > 0 Then
            Call split_two(c, "<>", partsx(1), partsx(2))
            cmd = "ne" : cmdnum = 2
        Else
            Call splitup_function(c, cmd, cmdnum, partsx, 4, False)
            ' With one argument, a blank second argument is supplied, so two-operand commands
            ' compare against an empty string.
            If cmdnum = 1 Then
                cmdnum = 2
                partsx(2) = ""
            End If
        End If

        Select Case cmd

            ' ne is true only if the first argument differs from every other one, compared
            ' case-insensitively.
            Case "ne"
                For p = 2 To cmdnum
                    adm_check_condition = If(AQTStrComp(partsx(1), partsx(p), CompareMethod.Text) <> 0, True, False)
                    If adm_check_condition = False Then Return adm_check_condition
                Next

            Case "eq"
                ' eq is true as soon as the first argument matches any other one; for example,
                ' eq(a, b, A) returns True at A.
                For p = 2 To cmdnum
                    adm_check_condition = If(AQTStrComp(partsx(1), partsx(p), CompareMethod.Text) = 0, True, False)
                    If adm_check_condition = True Then Return adm_check_condition
                Next

            Case "gt"
                ' Numeric comparisons use Val, so non-numeric text counts as 0 and gt(abc, -1) is
                ' True.
                Return Val(partsx(1)) > Val(partsx(2))
            Case "ge"
                Return Val(partsx(1)) >= Val(partsx(2))
            Case "lt"
                Return Val(partsx(1)) < Val(partsx(2))
            Case "le"
                Return Val(partsx(1)) <= Val(partsx(2))
            Case "if"   ' if string (yes, y, true, 1)
                ' Accepts Y in any case, -1, 1 or exactly True; ifnot below mirrors this with N, 0
                ' or False.
                Return (AQTStrComp(partsx(1), "Y", CompareMethod.Text) = 0 Or partsx(1) = "-1" Or partsx(1) = "1" Or partsx(1) = "True")
            Case "ifnb"
                Return Trim(partsx(1)) <> ""
            Case "ifb"
                Return Trim(partsx(1)) = ""
            Case "ifnot"
                Return AQTStrComp(partsx(1), "N", CompareMethod.Text) = 0 Or partsx(1) = "0" Or partsx(1) = "False"
            Case "con" ' contains one
                ' Case-insensitive test for the second argument as a substring of the first.
                Return InStr(1, partsx(1), partsx(2), CompareMethod.Text) > 0
            Case "nb"
                Return Len(Trim(partsx(1))) > 0

            Case Else
                adm_check_condition_not_found = True
        End Select

        Return adm_check_condition

error_trap:
        ' After an error the function returns its current value, which is True unless a comparison
        ' loop had already changed it.
        Call err_msg_simple("adm_check_cond", Err.Description, c)
    End Function
#End Region


End Module
