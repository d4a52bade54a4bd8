' Turns a load job's column specifications into per-column mappings and builds the CREATE TABLE
' text for the load target. load_set_default_mappings_coll walks the load spec and passes each
' bare "<n>" entry, with the lowercased base type of column n, to load_set_default_mappings_one,
' which appends the configured column functions that match that type. load_gen_table_create and
' load_gen_table_create_old gather column names, types and nullability from explicit options, the
' source table or query, or the input file. They then make the names unique and assemble the
' statement with an optional tablespace or database clause. load_print_reportline opens the report
' file on first use and counts the lines written; load_gen_identity builds an identity_insert
' statement.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Imports Microsoft.Win32
Imports Microsoft.Office.Interop

Imports Syncfusion.XlsIO
Imports Xceed
Imports Xceed.Compression
Imports Xceed.Zip

Partial Module ModLoad
''' <summary>
''' Rebuilds the load spec item by item, in order; an exception ends the walk and returns only the
''' items converted so far.
''' </summary>
Public Function load_set_default_mappings_coll(ByVal loadopt As AQTLoadOptions, ByVal load_spec As Collection, ByVal typelist() As String) As Collection
Dim coltype As String
Dim anycol As String
Dim newspec As New Collection
Dim retstr As String
Dim i As Integer  'counter
Dim this_spec As String

  Try
    i = 0
    For Each this_spec In load_spec
      i = i + 1
      coltype = ""
      If this_spec.StartsWith("<") And this_spec.EndsWith(">") Then
        anycol = Mid(this_spec, 2, Len(this_spec) - 2)
        If IsNumeric(anycol) Then
          ' i is the 1-based position of the spec item, so typelist(0) is never read, and the
          ' Length check keeps the index in bounds when typelist is shorter than the spec.
          If i < typelist.Length Then
            coltype = typelist(i)
            ' Only the text ahead of "(" is kept, lowercased, so a type such as "DECIMAL(10,2)" is
            ' matched as "decimal".
            If coltype IsNot Nothing Then coltype = ModString.text_before(coltype, "(").ToLower
          End If
        End If
        ' Non-numeric inner text also reaches this call with coltype "", and
        ' load_set_default_mappings_one then returns it unchanged.
        retstr = load_set_default_mappings_one(loadopt, this_spec, coltype)
      Else
        retstr = this_spec
      End If
      newspec.Add(retstr, Nothing, Nothing, Nothing)
    Next
  Catch ex As Exception
  End Try
  Return newspec
End Function


''' <summary>
''' Returns inspec itself when there are no column functions, when it is not "&lt;n&gt;" with
''' numeric n, when no function matches, or on an exception.
''' </summary>
Public Function load_set_default_mappings_one(ByVal loadopt As AQTLoadOptions, ByVal inspec As String, ByVal coltype As String) As String
Dim anycol As String
Dim result_spec As String
Dim lvalue As String
Dim this_col_function As AQTLoadOptions.colfunction_type

  result_spec = inspec
  Try
    ' The column functions come from load_options, not from the loadopt argument.
    If load_options.colfunctions.Count = 0 Then GoTo err_come

    If inspec.StartsWith("<") And inspec.EndsWith(">") Then
      anycol = Mid(inspec, 2, Len(inspec) - 2)
      If IsNumeric(anycol) Then
        lvalue = ""
        For Each this_col_function In load_options.colfunctions
          Dim include_spec As Boolean = False
          ' With a leading "*", the rest of the entry's type must equal coltype exactly. Otherwise
          ' the entry's type only has to appear inside coltype, so "char" matches both "varchar"
          ' and "nchar". An entry with an empty type matches any non-empty coltype.
          If coltype <> "" Then
            If this_col_function.coltype.StartsWith("*") Then
              ' * means exact match of type
              include_spec = (this_col_function.coltype.Substring(1).ToLower = coltype)
            Else
              include_spec = coltype.Contains(this_col_function.coltype.ToLower)
            End If
          End If

          ' is "ALL" specified as a type? Then always include
          If this_col_function.coltype.ToLower.Trim = "all" Then include_spec = True

          If include_spec Then
            lvalue = ModString.concat(lvalue, this_col_function.colfunction, ":")
          End If
        Next
        ' For "<3>" with coltype "varchar" and the entries ("char","trim"), ("*date","fmt") and
        ' ("ALL","nz"), the first and last match, giving "<3:trim:nz>".
        If lvalue <> "" Then
          ' it's a brand new load spec based on col load type
          result_spec = "<" & anycol & ":" & lvalue & ">"
          GoTo err_come
        End If
      End If
    End If
  Catch ex As Exception
  End Try

err_come:
  Return result_spec
End Function


''' <summary>
''' A reportx of 0 marks the report as not yet open. The first call takes a free file number and
''' opens actual_reportfile for output, replacing its content. Later calls reuse that handle, and
''' nothing here closes it.
''' </summary>
Public Sub load_print_reportline(ByVal loadopt As AQTLoadOptions, ByVal outline As String)
  If loadopt.reportx = 0 Then
    loadopt.reportx = FreeFile()
    FileOpen(loadopt.reportx, loadopt.actual_reportfile, OpenMode.Output)
  End If
  PrintLine(loadopt.reportx, outline)
  loadopt.report_rows_written = loadopt.report_rows_written + 1
End Sub

Public Function load_gen_identity(ByVal tabname As String, ByVal offon As String) As String

  ' offon is appended verbatim after the table name.
  load_gen_identity = "set identity_insert " & tabname & " " & offon
End Function

Private Function load_gen_table_create_old(ByRef Tname As String, ByRef source_db As AQTDatabase, ByRef target_db As AQTDatabase, _
    ByRef stat As ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByRef xwI As IWorkbook, _
    ByRef procok As Boolean, ByVal load_options As AQTLoadOptions, _
    ByRef xa As Excel.Application, ByRef xw As Excel.Workbook, ByRef xs As Excel.Worksheet) As String

Dim ind As Short
Dim tnum As Short, numcol As Short, colnum As Short, row As Short, col As Short
Dim cmd As String, tb As String, longtext As String, temp As String
Dim types(1), loadspec() As String, saveloadspec(,) As String
Dim words2(1) As String
Dim fwcols(1) As Boolean, nullcol(1) As Boolean
Dim tlist As Collection

  On Error GoTo err_long_types
  load_gen_table_create_old = ""
  procok = True
  
  ' File sources ("F", "X") read nothing here, so numcol stays 0, and unless column_spec names the
  ' columns the function returns "" with procok still True.
  Select Case load_options.source_type
    Case "T", "Q"
      If load_options.source_type = "T" Then
        tb = load_options.source_tname
      Else
        tb = "(" & load_options.querytext & ")"
      End If
      tnum = get_colinfo(source_db, tb, "", "", "", "", "", stat, ca, False, False, False, "", Nothing, False, "T", True, "", False)
      
      If Not stat Is Nothing Then stat.Text = ""
      
      ' get_colinfo gives an index into tabinfo; an index of 0 or a table without columns is
      ' treated as failure.
      If tnum = 0 Then GoTo screwup
      If tabinfo(tnum).cols.Count = 0 Then GoTo screwup
      
      numcol = tabinfo(tnum).cols.Count
      
      ReDim types(numcol)
      ReDim fwcols(numcol)
      
      load_gen_table_create_old = ""
      col = 0
      For Each coli As column_type In tabinfo(tnum).cols
        col = col + 1
        ' A type_mapping lookup is tried first, and the conversion between the source and target
        ' db groups is used only when that lookup yields nothing.
        If load_options.type_mapping <> "" Then
          temp = convert_coltype_from_mapping(coli.type, load_options.type_mapping)
        Else
          temp = ""
        End If
        If temp = "" Then temp = convert_coltype(source_db.db_group, target_db.db_group, coli.type)
        If coli.type = "SMALLINT" Then coli.len_Renamed = 3
        
        ' A type that already contains "(" is used as is; otherwise format_col_type_new adds
        ' length and scale, and SMALLINT columns are first given length 3.
        If temp.Contains("(") Then
          ' column type has already been expanded
          types(col) = temp
        Else
          types(col) = format_col_type_new(target_db, temp, coli.len_Renamed, coli.dscale)
        End If
        fwcols(col) = (coli.nulls = "Y")
      Next
    Case "F", "X" ' prob need to get col types from file
  End Select
  ' Column names go into the shared words array: source names for tables and queries, "ColumnN"
  ' otherwise, or the comma-separated column_spec when it is given.
  If load_options.column_spec = "" Then
    colnum = numcol
    ind = numcol
    col = 1
    Do While col <= ind
      If load_options.source_type = "T" Or load_options.source_type = "Q" Then
        words(col) = CType(tabinfo(tnum).cols(col), column_type).Name
      Else
        words(col) = "Column" & col
      End If
      col = col + 1
    Loop
  Else
    colnum = splitup_line_simple(load_options.column_spec, ",", 1000, words, True, False, True, False, "", False, False, False)
    For col = 1 To colnum
      ' if the delimiter is an invalid column character, eliminate from string
      words(col) = ModString.remove_delim(target_db, words(col), False)
    Next
  End If
  If colnum = 0 Then
    Exit Function
  End If

  ' column_spec_types and column_null override types and nullability by position, but only for
  ' positions that exist in the source, and empty entries keep the source value.
  tlist = splitup_line_coll(load_options.column_spec_types, ",", True, False, True, "", False, False, False, False, False, False, False, False)
  col = 0
  For Each the_type As String In tlist
    col = col + 1
    If col < types.Length Then
      If the_type <> "" Then types(col) = the_type
    End If
  Next

  tlist = splitup_line_coll(load_options.column_null, ",", True, False, False, "", False, False, False, False, False, False, False, False)
  col = 0
  For Each a_null As String In tlist
    col = col + 1
    If col < fwcols.Length Then
      If a_null <> "" Then fwcols(col) = is_yes(a_null)
    End If
  Next
  
  ReDim saveloadspec(colnum, 2)
  ReDim loadspec(colnum)
  ReDim nullcol(colnum)
  ' Without a load spec, output column n loads source column n; otherwise the "^"-separated spec
  ' gives one entry per output column.
  If load_options.load_spec = "" Then
    col = 1
    Do While col <= colnum
      loadspec(col) = "<" & col & ">"
      col = col + 1
    Loop
  Else
    splitup_line_simple(load_options.load_spec, "^", colnum, loadspec, True, True, False, False, "", False, False, False)
  End If
  
  ' The number before any ":" inside the first "<...>" picks the source column whose type and
  ' nullability are inherited, so "<2:trim>" yields 2. An entry without a valid number leaves the
  ' type empty, which becomes varchar(255) below, and the column nullable.
  col = 1
  Do While col <= colnum
    cmd = loadspec(col)
    saveloadspec(col, 1) = ""
    nullcol(col) = True
    ind = InStr(cmd, "<")
    If ind > 0 Then
      tnum = InStr(ind, cmd, ">")
      If tnum > 0 Then
        saveloadspec(col, 0) = Mid(cmd, ind + 1, tnum - ind - 1)
        ind = InStr(saveloadspec(col, 0), ":")
        If ind > 0 Then
          longtext = Left(saveloadspec(col, 0), ind - 1)
        Else
          longtext = saveloadspec(col, 0)
        End If
        ind = Val(longtext)
        If ind > 0 And ind <= numcol Then
          saveloadspec(col, 1) = types(ind)
          nullcol(col) = fwcols(ind)
        End If
      End If
    End If
    col = col + 1
  Loop

  If colnum > 0 Then
    ReDim words2(colnum)
  End If
  col = 1
  Do While col <= colnum
    words(col) = words(col).Trim
    ' Blank or purely numeric names become "ColumnN".
    If words(col) = "" Or IsNumeric(words(col)) Then
      words(col) = "Column" & col
    End If
    words2(col) = words(col)
    ' Duplicates get a counter suffix and are rechecked against every earlier name after each
    ' change. For example, A, A, A become A, A1, A2, because the third tries A1, clashes, then
    ' takes A2. After 100 tries the last candidate is kept even if it still clashes.
    row = 0
loop_start:
    row = row + 1
    For row2 As Short = 1 To col - 1
      If words2(col) = words2(row2) Then
        words2(col) = words(col) & row
        If row < 100 Then GoTo loop_start
      End If
    Next
    col = col + 1
  Loop
  
  ' Each column goes on its own tab-indented line, with "Not Null" only when it is not nullable
  ' and commas between columns.
  temp = "create table " & Tname & "("
  col = 1
  Do While col <= colnum
    If saveloadspec(col, 1) = "" Then saveloadspec(col, 1) = "varchar(255)"
    temp = temp & vbCrLf & Chr(9) & format_col_name(target_db, words2(col), True, False) & _
      " " & saveloadspec(col, 1) & IIf(nullcol(col) = True, "", " Not Null") & IIf(col < colnum, ",", "")
    col = col + 1
  Loop
  temp = temp & ")"
  ' The tablespace keyword depends on aqt_type, and other target types get no clause. The "in
  ' database" clause is added only when no tablespace name is set.
  If load_options.tablespace_name <> "" Then
    Select Case target_db.aqt_type
      Case "D", "3", "4"
        tb = "in"
      Case "O"
        tb = "tablespace"
      Case "S", "M"
        tb = "on"
      Case Else
        tb = ""
    End Select
    If tb <> "" Then
      temp = temp & vbCrLf & tb & " " & load_options.tablespace_name
    End If
  Else
    If target_db.aqt_type = "3" And load_options.database_name <> "" Then
      temp = temp & vbCrLf & "in database " & load_options.database_name
    End If
  End If
  load_gen_table_create_old = temp
  Exit Function
  
screwup:
  ' Drops the first nine characters of a message that starts with "Warning" and capitalizes a
  ' leading "u", then returns it below a fixed "Error:" line.
  If errmsg.StartsWith("Warning") Then
    errmsg = Mid(errmsg, 10)
  End If
  If errmsg.StartsWith("u") Then
    Mid(errmsg, 1, 1) = "U"
  End If
  load_gen_table_create_old = "Error: unable to generate Create Table statement." & vbCrLf & errmsg
  procok = False
  Exit Function

err_long_types:
  ' On a runtime error the message is reported and "" is returned with procok set to False.
  procok = False
  err_msg_simple("gen_create", Err.Description, "")
  Exit Function
  Resume Next
End Function
''' <summary>
''' Explicit options win position by position; the source table, query or file fills only the gaps.
''' </summary>
Private Function load_gen_table_create(ByRef Tname As String, ByRef source_db As AQTDatabase, ByRef target_db As AQTDatabase, _
  ByRef stat As ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByRef xwI As IWorkbook, _
  ByRef procok As Boolean, ByVal load_options As AQTLoadOptions, _
  ByRef xa As Excel.Application, ByRef xw As Excel.Workbook, ByRef xs As Excel.Worksheet, jsonelements As Collection, jsoncolinfo As Collection) As String
  Dim row As Short, col As Short
  Dim tb As String, longtext As String
  Dim types(1), work(1) As String
  Dim skip As Short, fnull(1) As Boolean
  Dim useFileInfo As Boolean
  Dim ltypes(1), notes(1) As String, nullcols(1) As Boolean
  Dim rnumcol As Short = 0
  Dim file_col_info As Collection, file_type_info As Collection
  Dim file_nullcol_info As Collection, tspec As Collection

  On Error GoTo err_long_types
  load_gen_table_create = ""
  procok = True
  skip = 0
  ' rnumcol starts as the column_spec count and is raised to the load spec count. Discovery runs
  ' when any explicit list is shorter than rnumcol or nothing was given. Two names, two types, two
  ' null flags and a three-item load spec give rnumcol 3, so discovery supplies the third column.
  file_col_info = splitup_line_coll(load_options.column_spec, ",", True, True, True, "", False, False, False, False, False, False, False, False)
  rnumcol = CShort(file_col_info.Count)
  file_type_info = splitup_line_coll(load_options.column_spec_types, ",", True, True, True, "", False, False, False, False, False, False, False, False)
  file_nullcol_info = splitup_line_coll(load_options.column_null, ",", True, True, True, "", False, False, False, False, False, False, False, False)
  tspec = load_options.Get_load_spec
  If tspec.Count > rnumcol Then rnumcol = CShort(tspec.Count)
  useFileInfo = (file_col_info.Count < rnumcol) Or (file_type_info.Count < rnumcol) Or (file_nullcol_info.Count < rnumcol) Or (rnumcol = 0)
  If useFileInfo Then
    Select Case load_options.source_type
      Case "T", "Q"
        If load_options.source_type = "T" Then
          tb = load_options.source_tname
        Else
          tb = "(" & load_options.querytext & ")"
        End If
        ' ltypes receives the column names, notes the data types and nullcols the nullability,
        ' each from index 1, so skip = ltypes.Length - 1 is the number of columns found.
        Load_Colnames_FromSQL(source_db, target_db, tb, ltypes, notes, nullcols, tspec, stat, ca)
        skip = CShort(ltypes.Length - 1)
        If skip < 1 Then
          GoTo screwup
        End If
      Case "F", "X", "J"
        ' prob need to get col types from file
        Dim file_coloptions As Collection = Nothing
        Dim file_modes As Collection = Nothing

        skip = 0
        If load_options.column_spec_types = "" Or skip = 0 Or (load_options.fileheader And load_options.column_spec = "") Then
          Dim file_ignoresIf As Collection = Nothing
          If load_options.IgnoreIf <> "" Then file_ignoresIf = load_options.GetIgnoreIfs()
          ' For files, get_file_datatypes fills the same arrays and sets skip to the column count;
          ' a count of 0 is reported as a possibly empty file. Ignore-if rules are passed only
          ' when IgnoreIf is set.
          get_file_datatypes(load_options.local_filename, load_options.delim, load_options.sdelim, notes, nullcols, ltypes, skip, tspec, file_ignoresIf, xa, xw, xs, stat, ca, xwI, load_options.xl_use_native, jsonelements, jsoncolinfo)
        End If
        If skip = 0 Then
          errmsg = "Cannot determine columns for table: input file may be empty"
          GoTo screwup
        End If
    End Select
  End If
  ' When neither explicit names nor a load spec give a count, the discovered count sets the number
  ' of columns.
  If rnumcol = 0 Then rnumcol = skip
  ReDim types(rnumcol)
  ReDim work(rnumcol)
  ReDim fnull(rnumcol)
  ' Each column takes its explicit entry (dequoted) first, then the discovered value, then the
  ' defaults: name "ColumnN", empty type, nullable.
  For col = 1 To rnumcol
    If col <= file_col_info.Count Then
      types(col) = dequote(file_col_info(col))
    Else
      If col < ltypes.Length Then
        types(col) = ltypes(col)
      Else
        types(col) = "Column" & col
      End If
    End If
    If col <= file_type_info.Count Then
      work(col) = dequote(file_type_info(col))
    Else
      If col < notes.Length Then
        work(col) = notes(col)
      Else
        work(col) = ""
      End If
    End If
    If col <= file_nullcol_info.Count Then
      fnull(col) = is_yes(file_nullcol_info(col))
    Else
      If col < nullcols.Length Then
        fnull(col) = nullcols(col)
      Else
        fnull(col) = True
      End If
    End If
  Next
  
  Dim this_type As String
  ' Uses the same duplicate rule as load_gen_table_create_old, suffixing the trimmed original
  ' name.
  For col = 1 To rnumcol
    If Not types(col) Is Nothing Then types(col) = types(col).Trim
    If types(col) = "" Then types(col) = "Column" & col
    this_type = types(col)
    row = 0
loop_start:
    row = row + 1
    For row2 As Short = 1 To col - 1
      If types(col) = types(row2) Then
        types(col) = this_type & row
        If row < 100 Then GoTo loop_start
      End If
    Next
  Next
  tb = "create table " & Tname & "("
  For col = 1 To rnumcol
    ' Empty types default to varchar2(255) for aqt_type "O" and to varchar(255) otherwise.
    If work(col) = "" Then
      If target_db.aqt_type = "O" Then
        work(col) = "varchar2(255)"
      Else
        work(col) = "varchar(255)"
      End If
    End If
    tb = tb & vbCrLf & Chr(9) & format_col_name(target_db, types(col), True, False) & _
      " " & work(col) & IIf(fnull(col) = True, "", " Not Null") & IIf(col < rnumcol, ",", "")
  Next
  tb = tb & ")"
  If load_options.tablespace_name <> "" Then
    Select Case target_db.aqt_type
      Case "D", "3", "4"
        longtext = "in"
      Case "O"
        longtext = "tablespace"
      Case "S", "M"
        longtext = "on"
      Case Else
        longtext = ""
    End Select
    If longtext <> "" Then
      tb = tb & vbCrLf & longtext & " " & load_options.tablespace_name
    End If
  Else
    If target_db.aqt_type = "3" And load_options.database_name <> "" Then
      tb = tb & vbCrLf & "in database " & load_options.database_name
    End If
  End If
  load_gen_table_create = tb
  Exit Function
screwup:
  ' Applies the same message cleanup as load_gen_table_create_old before returning the "Error:"
  ' text with procok False.
  If errmsg.StartsWith("Warning") Then
    errmsg = Mid(errmsg, 10)
  End If
  If errmsg.StartsWith("u") Then
    Mid(errmsg, 1, 1) = "U"
  End If
  load_gen_table_create = "Error: unable to generate Create Table statement." & vbCrLf & errmsg
  procok = False
  Exit Function
err_long_types:
  ' On a runtime error the message is reported and "" is returned with procok set to False.
  procok = False
  err_msg_simple("gen_create", Err.Description, "")
  Exit Function
  Resume Next
End Function

End Module
