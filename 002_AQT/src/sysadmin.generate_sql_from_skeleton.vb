Imports Xceed.Grid
Partial Module sysadmin
    ''' <summary>
    ''' This builds SQL from a skeleton. It fills [..] sections, &lt;..&gt; parameter tags, $fn()
    ''' calls and {..} sub-objects, in that order. blank_parms and unchanged_parms are outputs and
    ''' start as False. With parentparms set, only &lt;p.…&gt; tags are filled and everything else
    ''' is skipped. Any error shows a message and returns "".
    ''' </summary>
    Public Function adm_gen_sql_obj(ByRef db As AQTDatabase, ByVal skelsql As String, ByRef adm As admobj, ByRef blank_parms As Boolean, ByRef unchanged_parms As Boolean, Optional ByRef queryno As Short = 0, Optional ByRef admp As admparm = Nothing, Optional ByRef xg As GridControl = Nothing, Optional ByRef parentparms As Boolean = False, Optional ByRef sub_gen As Boolean = False, Optional ByRef depth As Short = 1, Optional ByRef sqldata() As String = Nothing, Optional ByRef colnames() As String = Nothing, Optional ByRef sqldata_size As Integer = 0, Optional ByRef replace_ctl_chars As Boolean = False) As String
        ' -------------------------------------------------
        ' adm_gen_sql_obj  takes a SQL skeleton and generates
        ' SQL using the adm (admobj) variable for substitutions
        ' where required.  If parentparms is true then admobj is the parent for the PARENT parameters
        ' queryno - if passed, queryno is the wanted queryno, used to access the
        ' query the sqldata array should contain
        ' if queryno is 0 use first query found if more than one
        ' -------------------------------------------------
        On Error GoTo err_report

        ' temp string to work with
        Dim s As String
        ' leading text, including [ preceding a sublevel [ ... ]
        Dim startstr As String
        ' contents of that sublevel bracket
        Dim subhld As String
        ' trailing text after the sublevel bracket entire
        Dim closeText As String

        Dim scan As Integer
        Dim x1 As Short
        Dim xio As Integer
        Dim p_parm As String
        Dim optval As String
        Dim startofstring As String
        Dim startscan As Short
        Dim retval As String

        Dim objparm As String = ""
        Dim p_adm As admobj
        Dim opt_object As Boolean
        Dim partbits(5) As String
        Dim parmcnt As Short
        Dim action As String
        Dim findstr As String
        Dim map_to_name As String
        Dim found As Boolean
        Dim thissub As admsubobj
        Dim optsubno As String
        Dim pname As String
        Dim p As admparm
        Dim p1 As String
        Dim thisparmname As String
        Dim obj As admobj
        Dim qno As String
        Dim colno As String
        Dim i As Short
        Dim col As Integer

        Dim pn As String = "adm_gen_sql"

        Dim genval As String

100:    blank_parms = False ' assume there are no blank parameter values
102:    unchanged_parms = False
        optval = ""
        p_parm = ""

104:    parmcnt = 0
        adm_gen_sql_obj = ""
        retval = ""
        optsubno = ""
        p1 = ""
        colno = ""
        qno = ""
        startofstring = ""

106:    If Len(skelsql) = 0 Then
            Return (adm_gen_sql_obj) ' real built sql
        End If

108:    s = skelsql

        ' substitute <del> in string with additional bar character 
110:    s = Replace(s, "<del>", Chr(4))
        ' substitute <c> in string with additional comma character 
        ' <c> should be used if the text to be substituted into the sql string contains a comma
        ' and the comma is NOT to be interpreted as a separator
        ' (note: commas are used as separators of parameters in adm:functions such as $dtc()
112:    s = Replace(s, "<c>", Chr(3))

114:    s = replace_adm_strings(s)

        If Not db Is Nothing Then
            ' System naming on aqt_type "4" qualifies names with "/". Every other case uses ".".
            ' With no db, <dot> is left in the text. This happens before substitution, so inserted
            ' values are never converted.
            If db.aqt_type = "4" And opt.as400_sys_naming_convention(db) Then
                s = Replace(s, "<dot>", "/")
            Else
                s = Replace(s, "<dot>", ".")
            End If
        End If

116:    If Not parentparms Then
            ' first check for square brackets
            ' handle condition dependent fields as well as REAL text within the string that is bounded by [ ]
118:        scan = InStr(s, "[")
120:        While scan > 0
122:            xio = findstring(s, scan, outlen, "]", False, "", False, "", True, False, False, False, True)
124:            If xio = 0 Then Exit While
126:            startstr = Left$(s, scan - 1)
128:            subhld = Mid$(s, scan + 1, xio - scan - 1)
130:            closeText = Mid$(s, xio + 1)
                ' the characters immediately preceding until the next [ are to be kept if the "condition" is true

                ' check for commas:
132:            splitup_line_simple(subhld, ",", 5, partbits, False, True, True, True, "", True, False, False)

134:            action = partbits(1)

136:            retval = removechar(partbits(2), Chr(34), False)

138:            map_to_name = removechar(partbits(3), Chr(34), False)

                ' don't get adm from parameters here
140:            retval = adm_gen_sql_obj(db, retval, adm, blank_parms, unchanged_parms, queryno, admp, , , True, depth + 1)
142:            found = False

144:            Select Case LCase(action)
                    ' Calling adm_gen_sql_obj again resets blank_parms to False, so "nb" tests
                    ' only the parameters inside this bracket. If any of them is blank, the whole
                    ' section becomes the third comma part, for example "" to drop an optional AND
                    ' clause.
                    Case "nb"
146:                    If blank_parms Then retval = map_to_name
                    ' "ch" works like "nb", but it swaps in the third part when a parameter inside
                    ' the bracket was not changed.
                    Case "ch"
150:                    If unchanged_parms Then retval = map_to_name
                    ' Any other action is a condition, with parameters filled in before
                    ' adm_check_condition runs. If found comes back set, the bracket is left as
                    ' literal text and the scan moves on by one character.
                    Case Else
154:                    action = adm_gen_sql_obj(db, action, adm, blank_parms, unchanged_parms, queryno, admp, , , True, depth + 1)
156:                    If Not adm_check_condition(action, found) Then retval = map_to_name
                End Select

158:            If found Then
160:                scan = scan + 1
                    ' go through the loop again
                Else
164:                s = startstr & retval & closeText
166:                scan = Len(startstr) + 1
                End If

168:            scan = InStr(scan, s, "[")
            End While ' loop until no more [ ] left
        End If

170:    If parentparms Then
172:        findstr = "<p."
        Else
174:        findstr = "<"
        End If
176:    scan = InStr(s, findstr)
178:    While scan > 0
            ' find the > that closes the adm set
180:        xio = InStr(scan, s, ">")
182:        If xio = 0 Then Exit While
184:        If Mid(s, xio - 1, 1) = "\" Then
186:            s = Left$(s, xio - 2) & Mid$(s, xio)
188:            xio = InStr(xio + 1, s, ">")
190:            If xio = 0 Then Exit While
            End If

192:        p1 = Mid$(s, scan + Len(findstr), xio - scan - Len(findstr))

194:        split_two(p1, ":", optval, p_parm, True)

196:        If p1 = "" Or Len(optval) > 30 Then
198:            scan = xio + 1
                ' An empty tag, or one whose part before ":" is longer than 30 characters, is left
                ' in place as ordinary text.
                GoTo try_again
            End If

202:        thisparmname = ""
204:        If Left(optval, 1) = "*" Then
206:            opt_object = True
208:            optval = Mid(optval, 2)
            Else
210:            opt_object = False
            End If

            ' "relobj,name" takes the genned_sql of the related object with that name. If none
            ' matches, the tag falls through to the other forms.
            If optval.StartsWith("relobj,") Then
                Dim x As String = ""
                Dim y As String = ""
                split_two(optval, ",", x, y, True)
                Dim adrel As admrelobj
                For Each adrel In adm.RelObjects
                    If adrel.obj_name = y Then
                        thisparmname = adrel.genned_sql
                        GoTo foundrel
                    End If
                Next
            End If

212:        If Left(optval, 1) = "Q" AndAlso IsNumeric(Mid$(Split(optval, ".")(0), 2)) Then
214:            split_two(optval, ".", qno, colno, True)
216:            qno = Mid$(qno, 2)
218:            If queryno = 0 Or queryno = Val(qno) Then
                    ' if the queryno is passed as 0 then the first found query qith Q1, Q2 ... is used.
                    ' if the queryno matches, we want this one
                    ' note: we should never get a queryno mismatch
                    ' set the global module variable adm_qno
220:                adm_qno = CShort(qno)
222:                adm_func = p_parm
                    ' The form is Qn.col[:format]. A numeric col is a 1-based index into sqldata,
                    ' up to sqldata_size. Otherwise col is matched against colnames, ignoring
                    ' case. For example, "<Q2.3>" with queryno 0 or 2 gives sqldata(3).
                    If Not sqldata Is Nothing Then
224:                    If IsNumeric(colno) Then
226:                        i = CShort(Val(colno))
228:                        If i > 0 And i <= sqldata_size Then
230:                            thisparmname = sqldata(i)
232:                            adm_colno = i
                            Else
234:                            If dbug Then mod_trace(pn, "====> Parm number invalid", skelsql, i.ToString, sqldata_size.ToString, "", "", "", "")
                            End If
                        Else
236:                        For col = 1 To sqldata_size
                                If Not (colnames Is Nothing) Then
238:                                If AQTStrComp(colnames(col), colno, CompareMethod.Text) = 0 Then
240:                                    thisparmname = sqldata(col)
242:                                    adm_colno = col
244:                                    GoTo qok
                                    End If
                                End If
                            Next col
248:                        thisparmname = nodata
250:                        If dbug Then mod_trace(pn, "====> Query column not found", skelsql, colno, "", "", "", "", "")
' This is reached only after a name match. If the loop ends without one, the value falls back to
' nodata.
qok:
                        End If
                    Else
                        thisparmname = nodata
                        If dbug Then mod_trace(pn, "====> sqldata passed as null", skelsql, colno, "", "", "", "", "")
                    End If
252:                If isnullstring(thisparmname) Then thisparmname = ""
                    ' format the output if required, so that the values can be used in
                    ' where conditions, or other condition checks
254:                If Len(p_parm) > 0 Then
256:                    thisparmname = adm_format_value_obj(db, thisparmname, p_parm, admp)
                    End If
                Else
258:                blank_parms = True
                    ' we are working with a queryno and have a mismatch
                End If
260:            GoTo foundrel
            End If
            ' Only the single character after "$" is read, so "$12" is treated as "$1". Digits
            ' outside 1 to 6 give an "Invalid parameter" text.
            If Left(optval, 1) = "$" Then

262:            x1 = Val(Mid(optval, 2, 1))
264:            If x1 > 0 And x1 < 7 Then
                    If adm(x1) Is Nothing Then
                        thisparmname = ""
                        mod_trace(pn, "====> Error ObjParms is null", x1.ToString, skelsql, "", "", "", "", "")
                    Else
266:                    thisparmname = adm_format_value_obj(db, adm(x1), p_parm, admp)
                    End If
                Else
268:                thisparmname = "Invalid parameter: " & optval
                End If
                GoTo foundrel
            End If

270:        If Left(optval, 2) = "p." Then
272:            optval = Mid(optval, 3)
274:            p_adm = adm.ParentObj
                ' A "p." tag whose object has no parent is replaced by an empty string.
                If p_adm Is Nothing And dbug Then
                    mod_trace(pn, "====> Error parent object is null", adm.Caption, skelsql, "", "", "", "", "")
                End If
            Else
                ' this is the current object
276:            p_adm = adm
            End If

278:        If p_adm Is Nothing Then GoTo foundrel

280:        For Each p In p_adm.Parameters
                ' optval is parameter name
282:            pname = p.id
284:            If pname = "" Then pname = p.parmname
286:            If AQTStrComp(pname, optval, CompareMethod.Text) = 0 Then
288:                If opt_object Then
                        ' return the ORIGINAL value: that is the value set when the page was opened
290:                    thisparmname = p.Original_Value
                    Else
                        ' return the CURRENT value: that is the value being viewed, or displayed
292:                    thisparmname = p.Value
                    End If
294:                If thisparmname = nodata Then
296:                    thisparmname = ""
                    End If
298:                If Trim(thisparmname) = "" Then blank_parms = True
300:                If Not p.changed Then unchanged_parms = True
                    ' format the output if required, so that the values can be used in
                    ' where conditions, or other condition checks
302:                If Len(p_parm) > 0 Then
304:                    thisparmname = adm_format_value_obj(db, thisparmname, p_parm, p)
                    End If
306:                thisparmname = Replace(thisparmname, UNKNOWN, "")
308:                GoTo foundrel
                End If
            Next
310:        If StrComp("fullname", optval, CompareMethod.Text) = 0 Then
312:            thisparmname = p_adm.fullname
            Else
316:            If dbug Then mod_trace(pn, skelsql, "(Error: parm ==>" & optval & "<=== not found)", "", "", "", "", "", "")
318:            parmcnt = parmcnt + 1
322:            scan = xio + 1
324:            GoTo try_again
            End If

' Every resolved tag arrives here. A parameter name that is not found, other than "fullname",
' skips this and stays in the text as written.
foundrel:
            ' This applies to parameter, query, "$" and related-object values, but not to $fn()
            ' results or sub-object text.
            If replace_ctl_chars Then thisparmname = adm_replace_ctl_chars(thisparmname)
326:        s = Left$(s, scan - 1) & thisparmname & Mid$(s, xio + 1)
            ' the first part (up to the parm) follows into the next section
328:        scan = scan + Len(thisparmname)
' The scan resumes just past the inserted value, so a value that itself contains "<" is never
' expanded again.
try_again:
            ' end p. processing
330:        scan = InStr(scan, s, findstr)
        End While

332:    If parentparms Then GoTo finished_parms
        ' Now check for functions
334:    scan = InStr(s, "$fn(")
336:    While scan > 0
            ' search from the closing parenthesis ")"
338:        xio = findstring(s, scan + 4, outlen, ")", True, "", False, "", False, False, False, False, True)
340:        If xio = 0 Then Exit While
342:        startstr = Left$(s, scan - 1)
344:        subhld = Mid$(s, scan + 4, xio - scan - 4)
346:        closeText = Mid$(s, xio + 1)
348:        retval = adm_do_function(db, subhld)
350:        s = startstr & retval & closeText
352:        scan = Len(startstr & retval) + 1
354:        scan = InStr(scan, s, "$fn(")
        End While

        ' now check for objects
356:    scan = InStr(s, "{")
358:    While scan > 0
            ' mylobj:s:5
            ' mylobj:5:::::"," sub-form by rows
360:        xio = InStr(scan, s, "}")
362:        If xio = 0 Then Exit While
364:        startstr = Left$(s, scan - 1)
366:        subhld = Mid$(s, scan + 1, xio - scan - 1)
368:        closeText = Mid$(s, xio + 1)

370:        split_two(subhld, ":", optsubno, p1, False)
372:        split_two(p1, ":", objparm, startofstring, False)
374:        If objparm = "" Then objparm = ", " ' default
376:        startscan = CShort(Val(startofstring))
378:        If startscan = 0 Then startscan = 1

380:        For Each thissub In adm.SubObjects
382:            If thissub.obj_name = optsubno Then
                    ' Sub-object tags take the form {name:sep:n}. sep replaces the Chr(1) markers
                    ' in the generated text and defaults to ", ". n selects the generated SQL and
                    ' defaults to 1.
                    obj = thissub.subobj
                    If Not (obj Is Nothing) Then
                        ' An n beyond the sub-object's SQL count gives an empty value and sets
                        ' blank_parms instead of reading out of range.
                        If startscan > obj.sql.Count Then
                            genval = "***Warning: subobject number out of bounds***"
                            If dbug Then
                                mod_trace(pn, genval, startscan, obj.sql.Count, "", "", "", "", "")
                            End If
                            If ralmevel Then MsgBox(genval)
                            ' replace the object reference with blank 
                            retval = ""
                            blank_parms = True
                            GoTo got_retval
                        End If
                    End If
384:                retval = thissub.genned_sql(startscan)
386:                If Trim(retval) = "" Then blank_parms = True
388:                GoTo got_retval
                End If
            Next

390:        p1 = "Error generated SQL: " & skelsql & vbCrLf & "Unable to find sub-object named """ & optsubno & """"
            p1 = p1 & vbCrLf & "This is normal if the text contains {} characters"
392:        If dbug Then
                mod_trace(pn, p1, "", "", "", "", "", "", "")
            End If
394:        If ralmevel Then MsgBox(p1)
            ' An unknown sub-object name leaves the braces and their contents in the output
            ' unchanged.
            retval = "{" & subhld & "}"

got_retval:
396:        retval = Replace(retval, Chr(1), objparm)

398:        s = startstr & retval & closeText
400:        scan = Len(startstr & retval) + 1
402:        scan = InStr(scan, s, "{")
        End While
finished_parms:
404:    If Not sub_gen Then
            ' Chr(3) goes back to a comma only at the outermost call. Nested calls keep it, so a
            ' caller that splits on commas is not broken by substituted text.
            s = Replace(s, Chr(3), ",")
        End If

        ' The after-substitution replacement runs once, on the fully built top-level text, and
        ' never inside nested calls.
        If depth = 1 Then
            ' replace strings AFTER parmaters put in
            ' final_ population of parameters
            s = replace_adm_strings_after(s)
        End If

        If (s Is Nothing) Then
            s = ""
        End If

408:    adm_gen_sql_obj = s
        ' real built sql
        Exit Function

err_handler:
410:    err_msg_simple(pn, Err.Description, skelsql)
        Exit Function

412:    Resume Next

err_report:
        ' Erl reports the nearest numeric line label before the failing statement, such as 380,
        ' not a position in the file.
        MsgBox(Err.Description & vbCrLf & "in AQT.sysadmin.adm_gen_sql_obj at line " & Erl())
    End Function

    ''' <summary>
    ''' This lists the displayed mandatory parameters whose trimmed value is empty, or returns "" if
    ''' there are none or adm is Nothing. parmno is the 1-based position of the first one among all
    ''' parameters, hidden ones included. For example, hidden A followed by blank mandatory B gives
    ''' 2.
    ''' </summary>
    Public Function check_mandatory_obj(ByRef adm As admobj, ByRef parmno As Short) As String
        On Error GoTo err_handler
        Dim x As String = ""
        Dim t As String
        Dim p_parm As admparm
        Dim no As Short

        check_mandatory_obj = ""
        parmno = 0
        x = ""
        no = 0
        If adm Is Nothing Then Exit Function

        For Each p_parm In adm.Parameters
            no = no + 1
            If p_parm.mand And p_parm.is_displayed Then
                t = Trim(p_parm.Value)
                If t = "" And t <> "n/a" Then
                    x = x & IIf(Len(x) > 0, ", ", "") & p_parm.parmname
                    If parmno = 0 Then parmno = no
                End If
            End If
        Next

        If Len(x) > 0 Then
            check_mandatory_obj = "Warning: you must supply a value for the following parameters: " & x
        End If

        Exit Function

err_handler:
        err_msg_simple("check_mand", Err.Description, Str(parmno))
    End Function

End Module
