' Builds the results of comparing database objects between two schemas. adm_compare_one_obj
' compares each parameter of one object with its counterpart, stores an overall flag and a result
' string on the first object, and can write resync script statements. adm_compare_set_result_xg
' turns those stored flags into status images in a grid row. adm_compare_do_report_title_obj
' writes a report header, and adm_compare_do_report_obj writes the report lines for each object
' pair. The grid and report steps read Compare_OK and Compare_Result, where a key list and the
' detail text are joined by Chr(1), so the comparison must run before them.
Imports Xceed.Grid.Collections
Imports System.Reflection

Partial Module sysadmin
#Region "ADM methods (stuff to do with AQT system database)"

    ''' <summary>
    ''' Adds one grid row for a compared pair and returns True unless an object in compare_obj has
    ''' Compare_OK "0". The grid may be Nothing, and then only the return value is worked out. Cells
    ''' 0 and 1 hold the two names and cell i+1 holds the status image for compare_obj(i), so
    ''' compare_obj(1) lands in cell 2.
    ''' </summary>
    Public Function adm_compare_set_result_xg(ByRef name1 As String, ByRef name2 As String, ByRef xgresults As Xceed.Grid.GridControl, ByRef compare_obj() As admobj) As Boolean
        On Error GoTo err_handler
        Dim first_line As String = ""
        Dim i As Short, msg As String

        adm_compare_set_result_xg = False
        msg = ""
        ' The status bitmaps are shared and built once from dbamdi's image list on first use; each
        ' Tag holds the text label for that status.
        If bmok Is Nothing Then
            bmok = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("ok"))
            bmok.Tag = "OK"
        End If
        If BMnotok Is Nothing Then
            BMnotok = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("notok"))
            BMnotok.Tag = "Difference"
        End If
        If BMzero Is Nothing Then
            BMzero = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("zero"))
            BMzero.Tag = "No Objects"
        End If
        If BMnotcomp Is Nothing Then
            BMnotcomp = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("notcomp"))
            BMnotcomp.Tag = "Not Compared"
        End If
        If BMnormal Is Nothing Then
            BMnormal = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("Normal"))
            BMnormal.Tag = "-"
        End If


        ' True is set only after the bitmaps exist, so a failure while loading images returns
        ' False through the error handler.
        adm_compare_set_result_xg = True

        Dim xgrow As Xceed.Grid.DataRow
        Dim nodiff As Boolean
        nodiff = True
        xgrow = Nothing

        If Not xgresults Is Nothing Then
            ' The new row is committed with EndEdit before its cells are filled.
            xgrow = xgresults.DataRows.AddNew
            xgrow.EndEdit()
            xgrow.Cells(0).Value = name1
            xgrow.Cells(1).Value = name2
        End If

        ' compare_obj is read from index 1 up to the first Nothing entry or index 20, whichever
        ' comes first.
        For i = 1 To 20
            If compare_obj(i) Is Nothing Then Exit For
            ' An empty name means the pair exists on one side only, so each object is marked not
            ' compared and the row no longer counts as matching.
            If name1 = "" Or name2 = "" Then
                If Not xgrow Is Nothing Then
                    xgrow.Cells(i + 1).Value = BMnotcomp
                End If
                nodiff = False
            Else
                ' Compare_OK 0 shows a difference and makes the function return False, 1 a match
                ' and 2 no objects. Other values leave the cell without an image but still store
                ' the message.
                Select Case compare_obj(i).Compare_OK
                    Case "0"
                        If Not xgrow Is Nothing Then
                            xgrow.Cells(i + 1).Value = BMnotok
                        End If
                        adm_compare_set_result_xg = False
                        nodiff = False
                    Case "1"
                        If Not xgrow Is Nothing Then
                            xgrow.Cells(i + 1).Value = bmok
                        End If
                    Case "2"
                        If Not xgrow Is Nothing Then
                            xgrow.Cells(i + 1).Value = BMzero
                        End If
                End Select
                ' Compare_Result is the key list, Chr(1), then the detail text, as built in
                ' adm_compare_one_obj; only the detail part is kept, as the cell Tag.
                Call split_two(compare_obj(i).Compare_Result, Chr(1), first_line, msg, True)
                If Not xgrow Is Nothing Then
                    xgrow.Cells(i + 1).Tag = msg
                End If
            End If
            If Not xgrow Is Nothing Then
                ' Cell 0's Tag stays "ok" only while no object so far is different or uncompared;
                ' it is rewritten on each pass, so the value after the loop is the final one.
                xgrow.Cells(0).Tag = IIf(nodiff, "ok", "")
            End If
            ' Lets the UI repaint while a long row is filled.
            Application.DoEvents()
        Next
        If Not xgresults Is Nothing Then
            ' When this is the first row in the grid, admcompare.ss is moved to index 1.
            If xgresults.DataRows.Count = 1 Then
                admcompare.ss.SelectedIndex = 1
            End If
        End If
        Exit Function
err_handler:
        Call err_msg_simple("adm_compare_set_result_obj", Err.Description, "")
    End Function

    ''' <summary>
    ''' Writes report text for one compared pair. An empty name gives only a "not present" line. If
    ''' any object differs, a "different" line and per-object details follow. A fully matching pair
    ''' gets a "same" line unless report_only_diffs is set, and its details only in detailed mode.
    ''' </summary>
    Private Sub adm_compare_do_report_obj(ByRef adm As admobj, ByRef name1 As String, ByRef name2 As String, ByRef compare_obj() As admobj, ByRef report_file As String, objcomp As aqtobjcomp)
        On Error GoTo err_handler
        Dim i As Short, j As Short
        Dim line As String
        Dim ok As Boolean
        Dim field(5) As String
        Dim field2(50) As String
        Dim frag As String
        Dim ob As admobj
        Dim k As Short
        Dim parmno As Short, parmtot As Short

        Dim title As String, title2 As String
        Dim first_line As String = "", second_line As String = ""

        title2 = compare_obj(1).title + " "
        Dim col As Short, pad As Short
        Dim detailed_report As Boolean
        detailed_report = objcomp.detailed_report
        Dim report_only_diffs As Boolean
        report_only_diffs = objcomp.report_only_diffs
        ' Detailed mode indents detail lines by 20 spaces and passes width 0 to fixedlen. Summary
        ' mode indents by the title width, e.g. title "Table" gives title2 "Table " and pad 6, and
        ' passes names with width 30.
        If detailed_report Then
            pad = 20
            col = 0
        Else
            pad = Len(title2)
            col = 30
        End If
        ' get object title (ie table, view, procedure, function etc)

        If name1 = "" Or name2 = "" Then
            ' An empty name1 means the object exists only in the second schema, so name2 is
            ' reported as missing from schema1, and the other way round.
            If name1 = "" Then
                line = title2 + fixedlen(name2, col) + " is not present in schema1"
            Else
                line = title2 + fixedlen(name1, col) + " is not present in schema2"
            End If
            Call save_file(report_file, line, True, True, False, False, False, False)
        Else
            For i = 1 To 20
                If compare_obj(i) Is Nothing Then Exit For
                ob = compare_obj(i)
                ' check whether objects different
                If ob.Compare_OK = 0 Then
                    GoTo show_diffs
                End If
            Next
            If Not report_only_diffs Then
                ' just show that the objects are the same
                line = title2 + fixedlen(name1, col) + " is the same as " + name2
                Call save_file(report_file, line, True, True, False, False, False, False)
                If detailed_report Then GoTo show_details
            End If
            ' This is reached when nothing differs and the report is not in detailed "same" mode.
            ' With report_only_diffs set, nothing is written for the pair, not even the dashed
            ' rule.
            Exit Sub
show_diffs:
            ' show different and details
            line = title2 + fixedlen(name1, col) + " is different from " + name2 & IIf(detailed_report, "", " - details follow")

            Call save_file(report_file, line, True, True, False, False, False, False)
show_details:
            Dim t As String
            For i = 1 To 20
                If compare_obj(i) Is Nothing Then Exit For
                ob = compare_obj(i)
                ' t is the lower-case title passed to remove_last_char with "s". "alias" is exempt
                ' because it ends in s.
                t = LCase(ob.title)
                If t <> "alias" Then
                    t = remove_last_char(t, "s")
                End If
                ' second_line gets the detail text after the Chr(1) separator; the key list in
                ' first_line is not used here.
                Call split_two(ob.Compare_Result, Chr(1), first_line, second_line, True)
                ' The object whose Caption matches adm is reported through
                ' adm_compare_do_report_one, which is also given parmno and parmtot for the counts
                ' line written after it.
                If ob.Caption = adm.Caption Then
                    line = adm_compare_do_report_one(second_line, report_file, Space(pad), False, name1, Trim(title2), "", parmno, parmtot)
                    If detailed_report Then
                        Dim csr As String
                        csr = title2 + "details: "
                        Call save_file(report_file, fixedlen(csr, 20) + CStr(parmno) + " parms compared, " + CStr(parmtot) + " different", True, True, False, False, False, False)
                    End If

                    If Len(line) > 0 Then
                        Call save_file(report_file, line, True, True, False, False, False, False)
                    End If

                Else
                    Dim report_line As String
                    ' Related objects are counted here. parmno counts entries with a non-empty
                    ' first field, and parmtot counts those whose first field is "notok".
                    parmno = 0
                    parmtot = 0

                    report_line = ""
                    ' Each Chr(1)-separated entry is split on Chr(2) into up to five fields; an
                    ' entry with an empty fifth field is skipped entirely.
                    For Each line In splitup_line_coll(second_line, Chr(1), True, False, False, "", False, False, False, False, False, False, False, False)
                        Call splitup_line_simple(line, Chr(2), 5, field, True, True, False, False, "", False, False, False)
                        If field(5) <> "" Then
                            If field(1) <> "" Then
                                parmno = parmno + 1
                            End If
                            If field(1) = "notok" Then
                                parmtot = parmtot + 1
                                ' A second field starting "not in" means the item is on one side
                                ' only; its name comes from field 3, or from field 4 when field 3
                                ' is empty. Other notok entries get their detail text from
                                ' adm_compare_do_report_one on field 5.
                                If LCase(Left(field(2), 6)) = "not in" Then
                                    Dim fld1p5 As String
                                    fld1p5 = field(3)
                                    If fld1p5 = "" Then fld1p5 = field(4)
                                    line = Space(pad) + t + " " + fld1p5 + " is " + LCase(field(2))
                                Else
                                    line = Space(pad) + t + " " + field(3) + " is different - "
                                    line = adm_compare_do_report_one(field(5), report_file, line, True, name1, t, field(3), 0, 0)
                                End If
                                ' Lines are collected and saved once after the loop, so in
                                ' detailed mode the counts line comes before them.
                                report_line = concat(report_line, line, vbCrLf)
                            End If
                        End If
                    Next
                    If detailed_report Then
                        Call save_file(report_file, fixedlen(t + ": ", 20) + CStr(parmno) + " compared, " + CStr(parmtot) + " different", True, True, False, False, False, False)
                    End If

                    If Len(report_line) > 0 Then
                        Call save_file(report_file, report_line, True, True, False, False, False, False)
                    End If
                End If
            Next

        End If
        ' In detailed mode each pair that gets this far is closed with a 50-dash rule.
        If detailed_report Then
            line = StrDup(50, "-")
            Call save_file(report_file, line, True, True, False, False, False, False)
        End If

        Exit Sub
err_handler:
        ' On error a message is shown, and the report keeps whatever was already written.
        Call err_msg_simple("adm_compare_do_report", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Writes the report header: a title with run time, the two sides compared, the object kinds,
    ''' an optional filter, resync settings, a font note and a rule of equals signs. Nothing is
    ''' written when compare_obj(1) is Nothing or report_file is empty.
    ''' </summary>
    Public Sub adm_compare_do_report_title_obj(ByRef report_file As String, ByRef compare_obj() As admobj, ByRef filt As String, ByRef objname As String, ByRef tit1 As String, ByRef tit2 As String, ByRef dbs1 As String, ByRef dbs2 As String, ByRef doschemamsg As Boolean, objcomp As aqtobjcomp, schema_compare As Boolean)
        Dim line As String, tit As String
        Dim pl As String
        Dim obj As String
        Dim extra As String
        Dim fmt1 As String
        Dim fmt2 As String
        Dim iopt As Short

        Try

            If compare_obj(1) Is Nothing Then Exit Sub

            If report_file <> "" Then
                If doschemamsg Then
                    tit = "Schema"
                Else
                    tit = compare_obj(1).title
                End If
                line = tit & " comparison report (run at: " & Now & ")"
                Call save_file(report_file, line, True, True, False, False, False, False)
                line = ""
                ' Index 1 is the main kind and is named on the Objects line, so only indices 2
                ' onward are collected as related kinds, joined with ", ".
                For i As Short = 2 To 20
                    If compare_obj(i) Is Nothing Then Exit For 'need to ignore the first one
                    tit = adm_get_object_title_plural(compare_obj(i).title)
                    pl = docase(tit, 3, False)
                    line = concat(line, pl, ", ")
                Next
                If line <> "" Then line = " (plus related " + line + ")"
                If doschemamsg Then
                    extra = " (this is referred to as schema1)"
                Else
                    extra = ""
                End If
                ' The second side reuses the extra note with "1" replaced by "2", so it reads
                ' schema2.
                line = "Comparing: " + tit1 + " in database " + dbs1 + extra + vbCrLf + "To:        " + tit2 + " in database " + dbs2 + Replace(extra, "1", "2") + vbCrLf + "Objects:   " + docase(adm_get_object_title_plural(compare_obj(1).title), 3, False) + line
                If filt <> "" Then
                    line += vbCrLf + "Filter:    " + filt
                End If
                Call save_file(report_file, line, True, True, False, False, False, False)
                ' iopt records the direction, 1 for schema1 to schema2 and 2 for the reverse, and
                ' is passed to adm_CompareResyncDesc along with both formatted names.
                If objcomp.gen_resync Then
                    line = vbCrLf + "Generating script to resync schema"
                    If objcomp.resync_schema1 Then
                        line += "1 to schema2"
                        iopt = 1
                    Else
                        line += "2 to schema1"
                        iopt = 2
                    End If

                    ' obj and extra are reused here to hold objcomp.objname formatted for each
                    ' database.
                    obj = format_col_name(objcomp.db(0), objcomp.objname, False, False)
                    extra = format_col_name(objcomp.db(1), objcomp.objname, False, False)
                    fmt1 = adm_CompareResyncDesc(False, iopt, obj, extra, objcomp.schema(0), objcomp.schema(1), objcomp.db(0).name, objcomp.db(1).name)
                    ' A schema-wide comparison reports resync_file; a single-object comparison
                    ' reports resync_file_actual.
                    If doschemamsg Then
                        extra = objcomp.resync_file
                    Else
                        extra = objcomp.resync_file_actual
                    End If
                    fmt1 = "Resync: " + fmt1 + vbCrLf
                    fmt1 += "Resync file: " + extra + vbCrLf
                    fmt1 += "Resync delimiter: " + objcomp.resync_delim + vbCrLf
                    ' The create and drop options are listed only for schema comparisons.
                    If schema_compare Then
                        fmt1 += "Generate Create statements? " & IIf(objcomp.resync_create, "yes", "no") & vbCrLf
                        fmt1 += "Generate Drop statements? " & IIf(objcomp.resync_drop, "yes", "no") & vbCrLf
                    End If
                    Call save_file(report_file, fmt1, True, True, False, False, False, False)

                End If
                line = "Note: this report is best viewed using a non-proportional font such as Courier New or Fixedsys"
                Call save_file(report_file, line, True, True, False, False, False, False)
                line = StrDup(50, "=")
                Call save_file(report_file, line, True, True, False, False, False, False)
            End If
        Catch e As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Maps a few column type synonyms to one spelling. For example, "NUMERIC" gives "decimal" and
    ''' "Double Precision" gives "float". Matching ignores case, but an unmatched type such as
    ''' "Integer" is returned unchanged, with its original case.
    ''' </summary>
    Private Function adm_fiddle_coltype(ByRef coltype As String) As String
        Dim t As String
        t = LCase(coltype)
        Select Case t
            Case "number", "numeric"
                Return "decimal"
            Case "double precision", "double"
                Return "float"
            Case "character"
                Return "char"
            Case "character varying"
                Return "varchar"
        End Select
        Return coltype
    End Function

    ''' <summary>
    ''' Compares each parameter of adm(0) with the adm(1) parameter it points to, and builds one
    ''' record per parameter that gets that far. The result is stored on adm(0): Compare_OK is 1
    ''' unless a record is notok. Compare_Result holds the names of the differing parameters,
    ''' Chr(1), then the records. With resync on, differences also write script statements through a
    ''' copy of one side.
    ''' </summary>
    Private Function adm_compare_one_obj(ByRef adm() As admobj, ByRef obj1_present As Boolean, ByRef obj2_present As Boolean, ByRef ignore_case As Boolean, objcomp As aqtobjcomp, ByVal db() As AQTDatabase) As String
        'This function compares 2 translated objects

        On Error GoTo err_handler
        Dim line As String = "", compare_res As String
        Dim title1 As String, title2 As String, ctit As String
        Dim parmno As Short
        Dim entryok As Boolean
        Dim res As Boolean = True
        Dim key As String = ""
        Dim comp_added As Boolean

        adm_compare_one_obj = ""

        Dim M1s As String = ""
        Dim M2s As String = ""
        Dim comp1 As String = ""
        Dim comp2 As String = ""
        Dim typ As String = ""
        Dim parm1 As admparm, parm2 As admparm, cb2p As Short
        Dim newvalue As String

        Dim ad1 As admobj = Nothing
        Dim ad2 As admobj = Nothing

        ' Parameters marked "h", and those whose counterpart index fails adm(1).ParmOK, add no
        ' record and do not affect the result.
        For Each parm1 In adm(0).Parameters
            title1 = parm1.parmname
            M1s = parm1.Value
            M2s = "" 'need to preset value because i'm using it in a concat function call
            cb2p = Nothing
            typ = ""
            If parm1.Do_Compare = "h" Then Continue For
            cb2p = parm1.compare_to_parmno
            If Not adm(1).ParmOK(cb2p) Then
                compare_res = "Not compared"
                Continue For
            End If
            parm2 = adm(1).Parameters(cb2p)
            M2s = parm2.Value
            ' check whether object present in both
            If Not obj1_present Or Not obj2_present Then
                compare_res = "Object not in obj" & IIf(obj1_present, "2", "1")
                res = False
                typ = "notok"

                GoTo gen_string

            End If
            ' "c" parameters are joined with "+" into comp1 and comp2, which appear only in the
            ' debug trace. Since "c" is not "y", they are then recorded as Not compared with type
            ' ok.
            If parm1.Do_Compare = "c" Then
                comp1 = concat(comp1, M1s, "+")
                comp2 = concat(comp2, M2s, "+")
                typ = "ok"
            End If
            If parm1.Do_Compare <> "y" Then
                compare_res = "Not compared"
                GoTo gen_string
            End If
            ' "ed" values are cleaned with clean_text3 and trimmed on both sides before comparing,
            ' and the cleaned values are the ones recorded.
            If parm1.ParmType = "ed" Then
                M1s = Trim(clean_text3(M1s, 0, True))
                M2s = Trim(clean_text3(M2s, 0, True))
            End If
            ' compare values
            newvalue = adm_replace_schemaname_in_parm(M2s, parm2, adm(1).Schema, adm(0).Schema)
            If newvalue Is Nothing Then newvalue = ""
            If ignore_case Then
                entryok = (String.Compare(M1s, newvalue, ignore_case) = 0)
            Else
                entryok = M1s = newvalue
            End If
            If entryok Then
                compare_res = "Matching entry"
                typ = "ok"
            Else
                compare_res = "Different entry"
                res = False
                typ = "notok"
                ' key collects each differing parameter name plus a comma; after the loop
                ' "colA,colB," becomes "colA,colB".
                key = key & title1 & ","
                ' The copy for the side being resynced is made once per call, at the first
                ' difference, and reused for later differing parameters. comp_added is passed
                ' along to each adm_compare_generate_resync call.
                If objcomp.gen_resync And adm(0).compare_this Then
                    ' generate sql to resync the schema for this one (only if this object is selected against which to compare)
                    If objcomp.resync_schema1 Then
                        If ad1 Is Nothing Then
                            ad1 = adm_resync_copy(db(0), adm(0), db(1), adm(1))
                            ad1.Set_Schema_Name(db(0), adm(0).Schema, adm(0).Tname)
                            ad1.ParentObj = adm(0).ParentObj
                        End If
                        adm_compare_generate_resync("a", db(0), ad1, objcomp, parm1, M1s, M2s, Nothing, True, comp_added)
                    Else
                        If ad2 Is Nothing Then
                            ad2 = adm_resync_copy(db(1), adm(1), db(0), adm(0))
                            ad2.Set_Schema_Name(db(1), adm(1).Schema, adm(1).Tname)
                            ad2.ParentObj = adm(1).ParentObj
                        End If
                        adm_compare_generate_resync("a", db(1), ad2, objcomp, parm2, M2s, M1s, Nothing, True, comp_added)
                    End If
                End If
            End If
gen_string:
            ' A record holds the title, value 1, value 2, status text and type, each followed by
            ' Chr(4), with Chr(3) closing it. For example, a mismatch on Owner between a and b
            ' gives Owner, a, b, Different entry, notok.
            ctit = title1 & Chr(4) & M1s & Chr(4) & M2s & Chr(4) & compare_res & Chr(4) & typ & Chr(4) & Chr(3)
            line = line & ctit
        Next
        If Len(key) > 0 Then key = Left(key, Len(key) - 1)
        ' When comp_added is set for the selected object, the copy gets a Redefine title line in
        ' resync_file_actual, then a "d" call and a "c" call, and genned_redefs is incremented.
        If comp_added Then
            ' ad1 or ad2 may be set so generate redefine and create it as resync
            If adm(0).compare_this Then
                Dim db_frst As AQTDatabase, db_scnd As AQTDatabase
                Dim ad_frst As admobj, ad_scnd As admobj
                Dim ad3_frst As admobj, ad3_scnd As admobj
                ' ad3_frst picks the copy made for the current direction: ad1 for a schema1
                ' resync, ad2 otherwise.
                If objcomp.resync_schema1 Then
                    db_frst = db(0)
                    ad_frst = adm(0)
                    db_scnd = db(1)
                    ad_scnd = adm(1)
                    ad3_frst = ad1
                    ad3_scnd = ad2
                Else
                    db_frst = db(1)
                    ad_frst = adm(1)
                    db_scnd = db(0)
                    ad_scnd = adm(0)
                    ad3_frst = ad2
                    ad3_scnd = ad1
                End If
                Dim redef_line As String
                redef_line = adm_gen_title_obj(db_frst, ad3_frst, "Redefine ", "")
                Call save_file(objcomp.resync_file_actual, redef_line, True, True, False, False, False, False)
                adm_compare_generate_resync("d", db_frst, ad3_frst, objcomp, Nothing, Nothing, Nothing, db_scnd, False, True)
                ' replace names in actual (ie undefined objects) with name of define copy - in case define created subsequent objects wnose name were not changed
                If ad3_frst.ParentObj IsNot Nothing Then
                    adm_replace_schemaname_in_parms(ad3_frst, ad_scnd.Schema, ad3_frst.ParentObj.Schema)
                    Dim tname As String
                    If objcomp.redefine_retain_name Then
                        tname = ad_frst.Tname
                    Else
                        tname = ad_scnd.Tname
                    End If
                    ad3_frst.Set_Schema_Name(db_frst, ad3_frst.ParentObj.Schema, tname)
                End If
                adm_compare_generate_resync("c", db_frst, ad3_frst, objcomp, Nothing, Nothing, Nothing, db_scnd, False, True)
                objcomp.genned_redefs += 1
            End If
        End If
        adm_compare_one_obj = line
        ' The grid and report code read this flag and split Compare_Result on Chr(1).
        adm(0).Compare_OK = IIf(res, 1, 0)
        adm(0).Compare_Result = key & Chr(1) & line

        If dbug Then
            ' compare_res in the trace is the last value set in the loop, not a summary of all
            ' parameters.
            Call mod_trace("adm_compare_one_obj", "---------->Comparing " & adm(0).fullname & " to " & adm(1).fullname, "comp=" & comp1 & "=" & comp2, "NumParms=" & CStr(adm(0).Parameters.Count), "Status=" & compare_res, "", "", "", "")

        End If
        Exit Function
err_handler:
        ' On error a message is shown, and adm(0)'s Compare_OK and Compare_Result keep their
        ' earlier values.
        Call err_msg_simple("adm_compare_one", Err.Description, "")
        Exit Function
        Resume Next
    End Function

#End Region
End Module
