' Generates text from a user template by replacing placeholders with values from the parent
' dbatab's grids, then shows the result or saves it to a file. generate reads the template,
' chooses between one item per visible row of the table grid and one item per row of the data
' grid, and passes each template line, or the whole text, to change_line. change_line substitutes
' the placeholders for each row, calls change_line_function repeatedly to evaluate $fn(...)
' expressions through change_line_function_one, and joins the items with the current delimiter.
' The delimiter and the line-by-line choice come from radio buttons, whose indexes are also stored
' as the first line of saved .gen files. The Load handler fills the gen3 token table, so generate
' depends on Load having run.
Imports Xceed.Utils
Imports Xceed.Grid.Printing
Imports Xceed.Grid


Friend Class dbasource
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' delimchar is the separator placed between generated items; it is set by the delimiter radio
    ''' buttons or by a "&lt;delim&gt;" template line, whichever happened last. genfilename and
    ''' outfilename remember the last chosen paths and get defaults in Load.
    ''' </summary>
    Private delimchar, genfilename, outfilename As String
    ''' <summary>
    ''' Number of rows that will be generated, substituted for $0; generate sets it before any line
    ''' is processed.
    ''' </summary>
    Private numitems As Integer
    Private numgen3 As Short
    ''' <summary>
    ''' Column tokens, filled in Load: indexes 1 to 7 hold $3 to $9, 8 holds $-3 and 9 repeats $3.
    ''' numgen3 is the highest index searched.
    ''' </summary>
    Private gen3(10) As String
    Public f As dbatab
    Public db As AQTDatabase
    Public creator, Tname As String
    ''' <summary>
    ''' Highest data-grid column index whose token is substituted; generate caps it at 7.
    ''' </summary>
    Private maxdatacol As Short
	
    ''' <summary>
    ''' Expands one template text. With flag 2 the text is repeated for each visible table-grid row
    ''' with $2 set to that row's first cell; with flag 3 it is repeated for each data-grid row with
    ''' the column tokens filled in. Any other flag returns an empty string.
    ''' </summary>
    Private Function change_line(ByVal otext As String, ByRef flag As Short, ByRef delim As String) As String
        On Error GoTo vberror
        Dim d2 As String
        Dim i, o2 As Integer
        Dim j, loopparm As Short
        Dim s2, foutput As String
        Dim lenght As Integer
        change_line = ""
        s2 = ""

        ' $1 and $0 are replaced once, before the row loop, so they are the same in every
        ' generated item.
        otext = Replace(otext, "$1", creator)
        otext = Replace(otext, "$0", VB6Format(numitems, "0"))
        If flag = 2 Then
            ' s2 starts as 1000 spaces and is filled in place with Mid at offset o2. It doubles
            ' whenever the next piece would overflow; for example, o2 = 990 plus a 20-character
            ' piece gives 1010 > 1000, so s2 grows to 2000. The final Trim drops the unused
            ' padding.
            s2 = Space(1000)
            j = 1
            o2 = 1
            words(j) = ""
            d2 = otext
            ' Without $2 the text is returned with only $1 and $0 replaced, with no row loop and
            ' no $fn expansion.
            If InStr(otext, "$2") > 0 Then
                For i = 0 To f.getxgtab.DataRows.Count - 1
                    If f.getxgtab.DataRows(i).Visible Then
                        d2 = Replace(otext, "$2", Trim(CStr(f.getxgtab.DataRows(i).Cells(0).Value)))
                        'change $fn( references
                        loopparm = 0
                        ' Each pass replaces one $fn( expression. The 3000-pass cap bounds the
                        ' loop if expansions keep producing new $fn( text.
                        Do While InStr(d2, "$fn(") > 0 And loopparm < 3000
                            d2 = change_line_function(d2)
                            loopparm = CShort(loopparm + 1)
                        Loop
                        ' The delimiter goes between items, written before every item except the
                        ' first one output.
                        foutput = IIf(o2 = 1, "", delim) & d2
                        lenght = Len(foutput)
                        Do While (o2 + lenght) > Len(s2)
                            s2 = s2 & Space(Len(s2))
                        Loop
                        Mid(s2, o2) = foutput
                        o2 = o2 + lenght
                    End If
                    ' Every 100 rows the status line is updated and DoEvents lets a click on the
                    ' abort button run. Abort stops the loop and keeps the output built so far.
                    If i Mod 100 = 0 Then
                        statmsg.Text = "Processed " & i & " items so far"
                        Application.DoEvents()
                    End If
                    If abort Then Exit For
                Next
                d2 = Trim(s2)
            End If
            change_line = d2
            statmsg.Text = ""
            Exit Function
        End If
        ' Column mode: $2 becomes the table name, and each data-grid row produces one item.
        If flag = 3 Then
            otext = Replace(otext, "$2", Me.Tname)
            d2 = otext

            Dim go As Integer
            Dim indd As Integer
            go = 0
            ' go ends up as the position of the first column token found. If the text contains
            ' none, it is returned once with only $0, $1 and $2 replaced; for example, "From
            ' $1.$2" in a line-by-line template.
            For indd = 1 To numgen3
                If go = 0 Then
                    go = InStr(otext, gen3(indd))
                End If
            Next

            If go > 0 Then
                ' all columns in sequence
                For i = 1 To f.getxgdata.DataRows.Count
                    d2 = otext
                    ' $-3 uses the first cell with underscores turned into hyphens, so "ORDER_ID"
                    ' becomes "ORDER-ID".
                    d2 = Replace(d2, "$-3", Replace(CStr(f.getxgdata.DataRows(i - 1).Cells(0).Value), "_", "-"))
                    ' gen3(j + 1) maps to column j: $3 is column 0, $4 is column 1, and so on up
                    ' to maxdatacol.
                    For j = 0 To maxdatacol
                        d2 = Replace(d2, gen3(j + 1), CStr(f.getxgdata.DataRows(i - 1).Cells(j).Value))
                    Next
                    ' $n is the 1-based row number.
                    d2 = Replace(d2, "$n", VB6Format(i, "0"))

                    'change $fn( references
                    loopparm = 0
                    Do While InStr(d2, "$fn(") > 0 And loopparm < 3000
                        d2 = change_line_function(d2)
                        loopparm = CShort(loopparm + 1)
                    Loop


                    ' Rows that expand to nothing are skipped, so they add no empty item. Every
                    ' kept item is followed by delim, and remove_last_char is given that delimiter
                    ' to deal with the one after the last row.
                    If d2 <> "" Then
                        s2 = s2 & d2 & delim
                    End If
                Next
                s2 = remove_last_char(s2, delim)
                d2 = s2
            End If
            Return d2
        End If
        Exit Function

vberror:
        ' On error the message is shown and the function returns whatever change_line held, which
        ' is empty unless set.
        Call err_msg_simple("change_line", Err.Description, "")
    End Function

    ''' <summary>
    ''' Evaluates one $fn call: Parms(1) is the function name and the arguments start at Parms(2).
    ''' An unknown name returns Parms(2) unchanged. Numeric arguments pass through Val, so
    ''' non-numeric text counts as 0. A runtime error returns "**err**" plus the message, which then
    ''' appears in the generated text.
    ''' </summary>
    Public Function change_line_function_one(ByRef func As String, ByRef Parms() As String) As String

        On Error GoTo vberror
        change_line_function_one = Parms(2)
        Select Case func

            Case "max"
                Return CStr(maxL(CInt(Val(Parms(2))), CInt(Val(Parms(3)))))
            Case "min"
                Return CStr(minL(CInt(Val(Parms(2))), CInt(Val(Parms(3)))))
            Case "lcase"
                Return LCase(Parms(2))
            Case "ucase"
                Return UCase(Parms(2))
            Case "scase"
                Return docase(Parms(2), 3, False)
            Case "left"
                ' For example, "left" with "ABCDE" and "2" returns "AB". For "mid", Parms(3) is
                ' the start and Parms(4) the length.
                Return Strings.Left(Parms(2), CInt(Val(Parms(3))))
            Case "right"
                Return Strings.Right(Parms(2), CInt(Val(Parms(3))))
            Case "mid"
                Return Mid(Parms(2), CInt(Val(Parms(3))), CInt(Val(Parms(4))))
            Case "repl"
                Return Replace(Parms(2), Parms(3), Parms(4))
            Case "trim"
                Return Trim(Parms(2))
            Case "ifblank"
                ' ifblank returns the third argument when the second is blank after trimming,
                ' otherwise the fourth. ifeq compares the strings exactly.
                Return CStr(IIf(Trim(Parms(2)) = "", Parms(3), Parms(4)))
            Case "ifnum"
                ' ifnum returns the third argument when format_literal_string gives an empty
                ' result for the value, as used by template 7's "$fn(ifnum,$4,0,'')".
                Return CStr(IIf(Len(format_literal_string(db, "", Parms(2), False, False, False)) = 0, Parms(3), Parms(4)))
            Case "ifeq"
                If Parms(2) = Parms(3) Then Return Parms(4) Else Return Parms(5)
            Case "instr"
                If InStr(Parms(2), Parms(3)) > 0 Then Return Parms(4) Else Return Parms(5)
            Case "decode"
                Return do_decode(Parms)
            ' The search text in Parms(3) has its double quotes removed. Parms(4) is the
            ' occurrence and Parms(5) the count, each defaulting to 1 when empty. A positive
            ' occurrence searches with instr_count; zero or negative searches backward with
            ' instrrev_count.
            Case "after", "before"
                Dim cc As String
                cc = removechar(Parms(3), """", False)
                Dim occur, count As Short
                If Parms(4) = "" Then occur = 1 Else occur = CShort(Val(Parms(4)))
                If Parms(5) = "" Then count = 1 Else count = CShort(Val(Parms(5)))
                Dim cp As String
                If occur > 0 Then
                    cp = CStr(instr_count(Parms(2), cc, occur, count))
                Else
                    cp = CStr(instrrev_count(Parms(2), cc, occur, count))
                End If
                ' A position of 0 means not found, and the whole input is returned.
                If CDbl(cp) = 0 Then
                    Return Parms(2)
                Else
                    ' With "A_B_C", "_" and a found position of 2, "after" returns Mid from 3,
                    ' "B_C", and "before" returns the first character, "A".
                    Select Case func
                        Case "after"
                            Return Mid(Parms(2), CInt(CDbl(cp) + Len(cc)))
                        Case "before"
                            Return Mid(Parms(2), 1, CInt(CDbl(cp) - 1))
                    End Select
                End If
        End Select
        Exit Function
vberror:
        Return "**err**" & Err.Description
    End Function

    ''' <summary>
    ''' Rewrites the first "$ifnum(value,a,b)" in the text into a or b. For "$ifnum(7,N,T)": start =
    ''' 1, first comma 9, so the value is Mid(8, 1) = "7"; the second comma is 11, giving a = "N";
    ''' the ")" at 13 gives b = "T". The text is returned unchanged if any delimiter is missing.
    ''' </summary>
    Public Function change_line_ifnum(ByRef newtext As String) As String

        Dim valu, default1, default2 As String
        Dim start, comma, comma2, comma3 As Short

        'alter ifnum construction - trim any leading spaces and numerate hex
        start = CShort(InStr(newtext, "$ifnum("))
        change_line_ifnum = newtext
        If start = 0 Then Exit Function
        comma = CShort(InStr(start, newtext, ","))
        If comma = 0 Then Exit Function
        ' 7 is the length of "$ifnum(", so the value starts right after it.
        valu = Mid(newtext, start + 7, comma - start - 7)
        comma2 = CShort(InStr(comma + 1, newtext, ","))
        If comma2 = 0 Then Exit Function
        default1 = Mid(newtext, comma + 1, comma2 - comma - 1)
        comma3 = CShort(InStr(comma2 + 1, newtext, ")"))
        If comma3 = 0 Then Exit Function
        default2 = Mid(newtext, comma2 + 1, comma3 - comma2 - 1)
        If Len(format_literal_string(db, "", valu, False, False, False)) = 0 Then
            change_line_ifnum = Strings.Left(newtext, start - 1) & default1 & Mid(newtext, comma3 + 1)
        Else
            change_line_ifnum = Strings.Left(newtext, start - 1) & default2 & Mid(newtext, comma3 + 1)
        End If
    End Function

    ''' <summary>
    ''' Evaluates the first "$fn(" expression in the text and splices its result in place. Later
    ''' expressions are left for the caller's loop.
    ''' </summary>
    Public Function change_line_function(ByVal newtext As String) As String

        '$function(parm1,parm2,parm3,parm4)
        '$function(parm1)text$function(parm2)
        Dim s As String
        Dim brace1, brace2, brace3, j As Short
        Dim Parms(20) As String

        On Error GoTo errexit
        ' "???????" is returned when there is no "$fn(" or an error occurs. It contains no "$fn(",
        ' so a caller's expansion loop stops.
        change_line_function = "???????"

        init_array(Parms)
        brace1 = CShort(InStr(newtext, "$fn("))
        ' brace2 keeps the position of "$" for the splice, while brace1 moves past the four
        ' characters of "$fn(".
        brace2 = brace1
        If brace1 = 0 Then
            Exit Function
        End If
        brace1 = CShort(brace1 + 4)
        brace3 = CShort(findstring(newtext, brace1, outlen, ")", True, "", False, "", False, False, False, False, True))
        ' If findstring finds no closing parenthesis, one is appended, so the last argument runs
        ' to the end of the text.
        If brace3 = 0 Then
            newtext = newtext & ")"
            brace3 = CShort(Len(newtext))
        End If

        ' Splits at most 20 pieces at commas found by findstring. A comma beyond brace3 belongs to
        ' later text, so the last piece ends at brace3.
        For j = 1 To 20
            Dim brace4 As Short
            brace4 = CShort(findstring(newtext, brace1, outlen, ",", True, "", False, "", False, False, False, False, True))
            If brace4 = 0 Or brace4 > brace3 Then
                Parms(j) = Mid(newtext, brace1, CShort(brace3 - brace1))
                Exit For
            Else
                Parms(j) = Mid(newtext, brace1, CShort(brace4 - brace1))
                brace1 = CShort(brace4 + 1)
            End If
        Next

        'go through all parameters looking to see if any can be completed recursively
        For j = 2 To 20
            If InStr(Parms(j), "$fn(") > 0 Then Parms(j) = change_line_function(Parms(j))
        Next
        ' The result replaces everything from "$fn(" through the closing parenthesis. For example,
        ' "x $fn(ucase,ab) y" becomes "x AB y" when findstring locates the ")".
        s = change_line_function_one(Parms(1), Parms)

        'reconstruct string with replacement value
        change_line_function = Strings.Left(newtext, brace2 - 1) & s & Mid(newtext, brace3 + 1)

        Exit Function

errexit:
        ' The message and the offending text are shown; the function then returns "???????".
        Call err_msg_simple("change_line_function", Err.Description, "")
        MsgBox("Text is: " & newtext)
        Exit Function

    End Function

	''' <summary>
	''' Runs a generation. An empty fname shows the result in a message window; otherwise the result
	''' is saved to fname.
	''' </summary>
	Public Sub generate(ByRef fname As String)
        Dim s, s2 As String
        Dim flag As Short
        Dim i, count, start As Integer
		Dim descrip As String
        On Error GoTo comerror
        Dim tx As String
        tx = txtsource.Text
        ' "<t>" in the template stands for a tab.
        tx = Replace(tx, "<t>", vbTab)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The column count is capped so only columns 0 to 7 are substituted.
        maxdatacol = CShort(f.getxgdata.Columns.Count - 1)
        If maxdatacol > 7 Then maxdatacol = 7

        ' The abort button is enabled only while generating; comexit disables it again on both
        ' success and error.
        abort = False
        comabort.Enabled = True

        creator = f.creator
        Tname = f.Tname

        ' Column mode (flag 3) is chosen if any column token appears anywhere in the template, and
        ' numitems then counts data-grid rows instead of visible table rows.
        flag = 2
        numitems = 0
        For i = 0 To f.getxgtab.DataRows.Count - 1
            If f.getxgtab.DataRows(i).Visible Then numitems = numitems + 1
        Next
        For i = 1 To numgen3
            If InStr(tx, gen3(i)) > 0 Then
                flag = 3
                numitems = f.getxgdata.DataRows.Count
                Exit For
            End If
        Next




        ' Line-by-line mode: each template line is expanded separately and the results are joined
        ' with CRLF. For "A" CRLF "B", the first pass takes "A" and sets count to 4, and the
        ' second takes Mid from 4, "B", and sets count to 0, ending the loop.
        If optrepeat(0).Checked Then
            count = 1
            s = ""
            Do While Not (count = 0 Or abort)
                start = InStr(count, tx, vbCrLf)
                If start = 0 Then
                    s2 = Mid(tx, count)
                    count = 0
                Else
                    s2 = Mid(tx, count, start - count)
                    start = start + 1
                    count = start + 1
                End If

                ' A "<delim>" line produces no output; it sets the delimiter for the following
                ' lines. "<cr>", "<tab>" and "<b>" stand for CRLF, tab and space.
                If Strings.Left(s2, 7) = "<delim>" Then
                    delimchar = Mid(s2, 8)
                    delimchar = Replace(delimchar, "<cr>", vbCrLf)
                    delimchar = Replace(delimchar, "<tab>", vbTab)
                    delimchar = Replace(delimchar, "<b>", " ")
                Else
                    s = s & IIf(Len(s) = 0, "", vbCrLf) & change_line(s2, flag, delimchar)
                End If


            Loop

        Else
            ' Whole-text mode: the entire multi-line template is repeated for each item, as in
            ' template 11.
            s = change_line(tx, flag, delimchar)


        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If fname = "" Then
            Call msg_box(s, Me, "Text generation", True, True, False, False, Nothing, True, db, False, 0, False, False, "", False, False, Nothing)
        Else
            ' save_file returns an empty string on success, otherwise an error description.
            descrip = save_file(fname, s, False, True, False, False, False, False)
            If descrip = "" Then
                MsgBox("Text saved to " & fname)
            Else
                MsgBox("Failed to save text to " & fname & vbCrLf & descrip)

            End If
        End If
comexit:
        comabort.Enabled = False
        Exit Sub
comerror:
        ' The cursor is reset before the message so it isn't left as a wait cursor.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Call err_msg_simple("comgen_click", Err.Description, "")
        GoTo comexit
	End Sub

	
	''' <summary>
	''' Loads the chosen predefined template. The indexes must match the item order added in Load.
	''' Both option groups are reset first; checking a delimiter button sets delimchar through
	''' optdelim_CheckedChanged.
	''' </summary>
	Private Sub cmbname_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbname.SelectedIndexChanged

        Dim s As String

        optrepeat(0).Checked = True
        optdelim(0).Checked = True

        ' The owner prefix $1 is used only when the database reports a DBMS owner.
        If db.dbms_owner = "" Then
            s = "$2"
        Else
            s = "$1.$2"
        End If

        Select Case cmbname.SelectedIndex

            Case 0
                txtsource.Text = s
            Case 1
                txtsource.Text = "Select '" & s & "', count(*) from " & s & ";"

            Case 2
                txtsource.Text = "--aqt export,file=<table>.csv,type=csv,filemode=replace,prompt=yes" & vbCrLf & _
                  "Select * from " & s & ";"
            Case 3
                txtsource.Text = "--aqt load,tab=" & s & ",dbs=" & db.name & ",source=table,fromtab=" & s & ",fromdbs=SOURCE_DATABASE"

            Case 4
                txtsource.Text = "--aqt datacomp,tab1=" & s & ",dbs1=" & db.name & ",tab2=" & s & ",dbs2=COMPARE_TO_DATABASE,genscript=1,append=y,rpt=y"

            ' The statistics statement depends on the database type, including "I" and "E" types
            ' that Load lists under the generic label.
            Case 5
                If db.db2type Then
                    txtsource.Text = "runstats on table $1.$2 and indexes all shrlevel change;"
                ElseIf db.aqt_type = "O" Then
                    txtsource.Text = "analyze table $1.$2 compute statistics;"
                ElseIf db.aqt_type = "I" Then
                    txtsource.Text = "update statistics for table $1.$2;"
                ElseIf db.aqt_type = "E" Then
                    txtsource.Text = "update statistics $1.$2;"
                Else
                    txtsource.Text = "update statistics $1.$2 with fullscan;"
                End If

            ' One column per item, joined with ", " so the columns land on one line between
            ' "Select" and "From".
            Case 6
                txtsource.Text = "Select" & vbCrLf & "$fn(scase,$3)" & vbCrLf & "From $1.$2"
                optdelim(2).Checked = True
            Case 7
                txtsource.Text = "insert into $1.$2 (" & vbCrLf & "     $3" & vbCrLf & ") values (" & vbCrLf & "      $fn(ifnum,$4,0,'')" & vbCrLf & ")"
                optdelim(1).Checked = True
            Case 8
                optdelim(1).Checked = True
                txtsource.Text = "Declare Cursor C1 as Select " & vbCrLf & "    $fn(scase,$3)" & vbCrLf & "From $1.$2 For Read Only"
            Case 9
                txtsource.Text = "recset($n).value = txt$fn(repl,$fn(scase,$3),_).Text   ' Set value of $3" & vbCrLf & "tset.update"
            Case 10
                optdelim(1).Checked = True
                txtsource.Text = "EXEC SQL UPDATE $fn(ucase,$1.$2) SET" & vbCrLf & "   $fn(ucase,$3)  = :TAB.$fn(repl,$fn(ucase,$3),_,-) $fn(ifeq,$7,Y,:NULLIND$n)" & vbCrLf & "END-EXEC"
            Case 11
                txtsource.Text = "Create Table $1.$2_new Like $1.$2;" & vbCrLf & _
                  "Insert Into $1.$2_new select * from $1.$2;" & vbCrLf
                ' Uses whole-text mode, so both statements are emitted per table.
                optrepeat(1).Checked = True
            Case 12
                txtsource.Text = "<html><body><h2>Contents of $1.$2</h2>" & _
                "<form>" & vbCrLf & _
                  "<table border=1 bgcolor=""#99FFFF"">" & vbCrLf & _
                  "<tr><th>Column Name</th><th>Column Value</th></tr>" & vbCrLf & _
                  "<tr><td>$fn(scase,$3)</td><td><input type=$fn(ifnum,$4,""number"",""text"") size=""$fn(min,$5,50)"" maxlength=""$5"" name=""$fn(lcase,$3)"" value=""$($fn(lcase,$3))""></td></tr>" & vbCrLf & _
                  "</table></form></body></html>"
        End Select

    End Sub
	Private Sub comfile_Click()
	End Sub
	
	Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' Polled by change_line's row loop and by generate's line loop; the DoEvents in
        ' change_line lets this click run during generation.
        abort = True ' the statement will quit the open loop
	End Sub
	
	Private Sub comgen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comgen.Click
        Call generate("")
	End Sub
	
    ''' <summary>
    ''' Prepares the form: fills the template list, the gen3 tokens and the default options and
    ''' paths. It then restores the template from the last time the form was closed.
    ''' </summary>
    Private Sub dbasource_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call initialise_form(Me, False)
        Call init_menubar(MainMenu1)
        Call SetPositionCentreParent(Me, dbamdi)

        cmbname.Items.Clear()
        cmbname.Items.Add("Table names")
        cmbname.Items.Add("Table row counts")
        cmbname.Items.Add("Export Tables")
        cmbname.Items.Add("Load Tables")
        cmbname.Items.Add("Compare Tables")
        If db.db2type Then
            cmbname.Items.Add("Runstats")
        ElseIf db.aqt_type = "O" Then
            cmbname.Items.Add("Analyze tables")
        Else
            cmbname.Items.Add("Table statistics")
        End If
        cmbname.Items.Add("Column list for Select")
        cmbname.Items.Add("Insert new row")
        cmbname.Items.Add("Declare Cursor statement")
        cmbname.Items.Add("Update statement (VB)")
        cmbname.Items.Add("Update statement (Cobol)")
        cmbname.Items.Add("SQL for copying tables")
        cmbname.Items.Add("HTML for table update")

        ' Token order matters: change_line maps gen3(j + 1) to data column j.
        gen3(1) = "$3"
        gen3(2) = "$4"
        gen3(3) = "$5"
        gen3(4) = "$6"
        gen3(5) = "$7"
        gen3(6) = "$8"
        gen3(7) = "$9"
        gen3(8) = "$-3"
        gen3(9) = "$3"
        numgen3 = 9

        optrepeat(0).Checked = True
        optdelim(0).Checked = True

        ' Default paths are used only when none has been chosen yet.
        If Len(genfilename) = 0 Then genfilename = opt.querydir.value & "\output.gen"
        If Len(outfilename) = 0 Then outfilename = opt.querydir.value & "\output.txt"

        Me.Text = Me.Text & " - " & db.name
        ' Index 0's template is set first and then overwritten by dbasource_text, so the last used
        ' template reappears.
        cmbname.SelectedIndex = 0
        Call cmbname_SelectedIndexChanged(cmbname, New System.EventArgs())
        txtsource.Text = dbasource_text
        ' A saved "$1.$2" is reduced to "$2" when this database has no owner.
        If db.dbms_owner = "" And dbasource_text = "$1.$2" Then txtsource.Text = "$2"
        txtsource.SelectionStart = txtsource.Text.Length
    End Sub

    Private Sub dbasource_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Keeps the template in dbasource_text so the next Load can restore it.
        dbasource_text = txtsource.Text

    End Sub
	
	Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
	End Sub
	
    Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub
	
    Public Sub menfontbig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontbig.Click
        ' Changes the font size by 2 points either way while keeping the family; menfontd and
        ' menfontp switch family and reset to 10 points.
        txtsource.Font = VB6FontChange(txtsource.Font, CInt(txtsource.Font.SizeInPoints + 2))
    End Sub
	
    Public Sub menfontd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontd.Click
        txtsource.Font = New Font("Segoe UI", txtsource.Font.Size, txtsource.Font.Style)
        txtsource.Font = VB6FontChange(txtsource.Font, 10)
    End Sub
	
    Public Sub menfontdec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontdec.Click
        txtsource.Font = VB6FontChange(txtsource.Font, CInt(txtsource.Font.SizeInPoints - 2))
    End Sub
	
    Public Sub menfontp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontp.Click
        txtsource.Font = New Font("Courier New", txtsource.Font.Size, txtsource.Font.Style)
        txtsource.Font = VB6FontChange(txtsource.Font, 10)
    End Sub
	
	
	''' <summary>
	''' Asks for an output file and writes the generated text there. Unlicensed use is refused, and
	''' errors exit silently.
	''' </summary>
	Public Sub mengen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengen.Click
		
        Dim s As String
		On Error GoTo menerror
		
        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If

        s = get_save_file_name(outfilename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Save Generated Text", "", True)
        If s = "" Then Exit Sub
        outfilename = s
        generate(outfilename)
        Exit Sub
menerror:
        Exit Sub
    End Sub
	
	Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Call show_help(95, Me)
	End Sub
	
	
	''' <summary>
	''' Loads a .gen file. Its first line holds the delimiter index digit followed by the
	''' repeat-mode digit, and the template follows the CRLF. For example, "21" selects delimiter
	''' button 2 and whole-text mode.
	''' </summary>
	Public Sub menret_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menret.Click

        'retrieve gen from file
        Dim s, txt As String
        Dim i As Integer
        On Error GoTo vberror
        s = get_open_file_name(genfilename, "All Files (*.*)|*.*|Gen Files (*.gen)|*.gen", 2, "Open Generation Specification", Nothing, "")
        If s = "" Then Exit Sub
        genfilename = s
        txt = read_file(genfilename, 0, False, True, False, True, True, "")
        i = InStr(txt, vbCrLf)
        If i = 0 Then GoTo vberror
        s = strLeft(txt, i - 1)
        ' A missing CRLF or a non-numeric first line jumps to the invalid-format message.
        If Not IsNumeric(s) Then GoTo vberror
        optdelim(CShort(strLeft(s, 1))).Checked = True
        optrepeat(CShort(Mid(s, 2, 1))).Checked = True
        txtsource.Text = Mid(txt, i + 2)
        Exit Sub

vberror:
        MsgBox("Note: file in invalid format. Will not be loaded.")
        Exit Sub
	End Sub
	
	''' <summary>
	''' Saves the two option indexes and the template in the format menret reads.
	''' </summary>
	Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
		
        Dim s, descrip As String
        Dim i As Integer
        On Error GoTo savedbas_erh

        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If
        'save gen in file
        s = get_save_file_name(genfilename, "All Files (*.*)|*.*|Gen Files (*.gen)|*.gen", 2, "Save Generation Specification", "", True)
        If s = "" Then Exit Sub
        genfilename = s
        s = ""
        ' The loop reaches 5 because optdelim maps 5 to the same button as 4. When that button is
        ' checked, the digit written is 5, and loading maps it back to the same button.
        For i = 0 To 5
            If optdelim(CShort(i)).Checked Then
                s = Trim(Str(i))
            End If
        Next
        For i = 0 To 1
            If optrepeat(CShort(i)).Checked Then
                s = s & Trim(Str(i))
            End If
        Next
        s = s & vbCrLf & txtsource.Text
        descrip = save_file(genfilename, s, False, True, False, False, False, False)
        If descrip = "" Then
            MsgBox("Source generation specification saved to file " & genfilename)
        Else
            MsgBox("Error writing to file " & genfilename & vbCrLf & descrip)
        End If
        Exit Sub

savedbas_erh:
	End Sub
	
	''' <summary>
	''' The checked button's Tag selects the delimiter. The handler acts only on the button becoming
	''' checked, so the button being unchecked doesn't overwrite delimchar. Checked and Tag are read
	''' late-bound from the sender.
	''' </summary>
	Private Sub optdelim_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optdelim_3.CheckedChanged, _optdelim_2.CheckedChanged, _optdelim_1.CheckedChanged, _optdelim_0.CheckedChanged, _optdelim_4.CheckedChanged
		If eventSender.Checked Then
            Select Case CShort(Val(eventSender.tag))
                Case 0
                    delimchar = vbCrLf
                Case 1
                    delimchar = "," & vbCrLf
                Case 2
                    delimchar = ", "
                Case 3
                    delimchar = vbTab
                Case 4
                    delimchar = ""
            End Select

		End If
	End Sub
	''' <summary>
	''' Maps an index to its delimiter button. Any index other than 0 to 3 gives _optdelim_4.
	''' </summary>
	Private Function optdelim(ByVal index As Short) As System.Windows.Forms.RadioButton
		Select Case index
			Case 0
				optdelim = _optdelim_0
			Case 1
				optdelim = _optdelim_1
			Case 2
				optdelim = _optdelim_2
			Case 3
				optdelim = _optdelim_3
			Case Else
				optdelim = _optdelim_4
		End Select
	End Function
	
    ''' <summary>
    ''' Index 0 is line-by-line mode; any other index gives the whole-text button.
    ''' </summary>
    Private Function optrepeat(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                optrepeat = _optrepeat_0
            Case Else
                optrepeat = _optrepeat_1
        End Select
    End Function

    Private Sub mencut_Click(sender As System.Object, e As System.EventArgs) Handles mencut.Click
        Try
            txtsource.Cut()
            CopyMsg()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mencopy_Click(sender As System.Object, e As System.EventArgs) Handles mencopy.Click
        Try
            txtsource.Copy()
            CopyMsg()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reports the length of the clipboard text, which after a cut or copy is the size just placed
    ''' there.
    ''' </summary>
    Private Sub CopyMsg()
        ToolStripStatusLabel1.Text = format_word("byte", Len(Clipboard.GetText), False) & " copied to clipboard"
    End Sub

    Private Sub menpaste_Click(sender As System.Object, e As System.EventArgs) Handles menpaste.Click
        Try
            txtsource.Paste()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mendel_Click(sender As System.Object, e As System.EventArgs) Handles mendel.Click
        Try
            txtsource.Text = ""
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mensel_Click(sender As System.Object, e As System.EventArgs) Handles mensel.Click
        Try
            txtsource.SelectAll()
            ' Shows how much text the select-all covered.
            ToolStripStatusLabel1.Text = format_word("byte", txtsource.SelectionLength, False) & " selected"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtsource_TextChanged(sender As Object, e As System.EventArgs) Handles txtsource.TextChanged
        ' Clears the byte-count status once the text changes or gets focus.
        ToolStripStatusLabel1.Text = ""

    End Sub

    Private Sub txtsource_Enter(sender As Object, e As System.EventArgs) Handles txtsource.Enter
        ToolStripStatusLabel1.Text = ""
    End Sub
End Class
