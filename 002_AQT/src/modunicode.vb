' Provides helpers for a SQL editor built on the Syncfusion EditControl: clipboard access, copying
' the [Keywords] section of aqt.ini into the file named by keywords1_file, and applying column
' guides, collapsible statement blocks, fonts and syntax colours from opt settings. Leading
' '#'/'--#' description lines and '@'/'--@' value lines in query text are turned into parameters
' through GetODBCParm and parms_value. The statement around the cursor is found by scanning
' forward and backward for a delimiter while tracking quote and block-comment state. String
' literals are located with FindStringOutsideComments and tested with is_unicode, then rewritten
' per database as unistr escapes, to_unichar chains, an N prefix or '?' markers. keywords1_file
' must be set before convert_keyword_file runs, and unicode_sql_reformat resets and refills the
' non-local words, words_count and sql_parms_value.
Imports AQTDatabase_2
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit.Implementation
Imports Syncfusion.Windows.Forms.Edit.Implementation.Config
Imports Syncfusion.Windows.Forms.Edit.Utils
Imports Syncfusion.Windows.Forms.Edit.Interfaces

Module modunicode
    Public keywords1_exists As Boolean
    ''' <summary>
    ''' Output path for convert_keyword_file; the file is opened for Output, so any existing content
    ''' is replaced.
    ''' </summary>
    Public keywords1_file As String

    ''' <summary>
    ''' Standard Windows clipboard format identifiers (plain ANSI, OEM, UTF-16 and private display
    ''' text); the clipboard routines here go through the .NET Clipboard class instead.
    ''' </summary>
    Public Const CF_TEXT As Short = 1
    Public Const CF_OEMTEXT As Short = 7
    Public Const CF_UNICODETEXT As Short = 13
    Public Const CF_DSPTEXT As Short = 129 '&H81

    ''' <summary>
    ''' Win32 values: the normal file attribute flag and the GlobalAlloc fixed-memory flag.
    ''' </summary>
    Public Const FILE_ATTRIBUTE_NORMAL As Short = &H80S
    Public Const GMEM_FIXED As Short = &H0

    ''' <summary>
    ''' An empty string clears the clipboard instead of calling SetText, because Clipboard.SetText
    ''' throws on an empty string. Failures are reported through err_msg_debug and not rethrown, so
    ''' callers cannot tell whether the copy worked.
    ''' </summary>
    Public Sub clipboard_copy(ByRef t As String)
        Try
            If t = "" Then
                Clipboard.Clear()
            Else
                Clipboard.SetText(t)
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' Clipboard failures often carry the underlying cause in InnerException, so its
            ' message is appended after a colon.
            If Not ex.InnerException Is Nothing Then
                msg = msg & ":" & ex.InnerException.Message
            End If
            err_msg_debug("clipboard_copy", msg, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when the clipboard holds no text. There is no error handling, so
    ''' exceptions from Clipboard.GetText reach the caller.
    ''' </summary>
    Public Function clipboard_get() As String
        Dim s As String
        s = Clipboard.GetText()
        Return s
    End Function

    ''' <summary>
    ''' Copies the trimmed, non-blank lines that follow the exact line "[Keywords]" in aqt.ini into
    ''' keywords1_file. If aqt.ini is absent nothing is written and the output file is left
    ''' untouched.
    ''' </summary>
    Public Sub convert_keyword_file()
        'writes out the keywords section of the ini file to the keywords file

        On Error GoTo badini

        Dim j, k As Short
        Dim end_of_file As Boolean
        Dim keywordsmode As Short
        Dim s, tmp_str As String
        Dim i As Short
        Dim kfilenum, outfilenum As Short
        Dim kfilename, dirname, tmpfilename As String
        Dim tfilenum As Short
        Dim tmp As Short
        Dim fromcodetable As Boolean

        tmp_str = ""
        kfilename = ""
        tmpfilename = ""

        kfilename = My.Application.Info.DirectoryPath & "\aqt.ini"
        If Not fileexists(kfilename, True) Then Exit Sub

        tmpfilename = keywords1_file

        ' The second FreeFile call must come after the first FileOpen; otherwise both calls would
        ' return the same file number.
        kfilenum = FreeFile()
        FileOpen(kfilenum, kfilename, OpenMode.Input)
        outfilenum = FreeFile()
        FileOpen(outfilenum, tmpfilename, OpenMode.Output)

        i = 0
        end_of_file = False
        keywordsmode = 0
        Do While Not end_of_file
            i = i + 1
            s = LineInput(kfilenum)
            ' EOF is tested after LineInput, so the last line is still processed. An empty aqt.ini
            ' makes LineInput fail on the first read, which jumps to badini.
            end_of_file = EOF(kfilenum)
            If s = "[Keywords]" Then
                ' The header must match exactly, untrimmed and with no leading spaces. Once set,
                ' keywordsmode stays 1, so every non-blank line after the header is written,
                ' including lines under any later section.
                keywordsmode = 1
            Else
                tmp_str = Trim(s)
                If tmp_str = "" Then

                ElseIf keywordsmode <> 1 Then

                Else
                    'trim all words into keyword file
                    PrintLine(outfilenum, tmp_str)

                End If
            End If
        Loop

getout:
        ' Resume Next lets the closes run even when a handle was never opened, so cleanup cannot
        ' raise a second error.
        On Error Resume Next
        FileClose(kfilenum)
        FileClose(outfilenum)

        If tfilenum > 0 Then
            FileClose(tfilenum)
        End If

        If j > 0 Then
            FileClose(j)
        End If

        Exit Sub

badini:
        ' Errors are reported under the name read_keyword_file, then control resumes at getout so
        ' both files are still closed.
        err_msg_simple("read_keyword_file", Err.Description, "")
        Resume getout
    End Sub

    ''' <summary>
    ''' Turns opt.SQL_ColumnGuides, a comma-separated list, into blue column guides. For example
    ''' "80,x,1,120" yields guides for 80 and 120 only, because non-numeric entries and values of 1
    ''' or less are dropped. A blank option, or a list with nothing left after filtering, leaves the
    ''' editor's current guides unchanged.
    ''' </summary>
    Public Sub ec_apply_column_guides(ByRef ec As EditControl)
        Try

            Dim coll As Collection
            Dim s As String
            Dim found As Boolean
            Dim i, col As Short
            Dim cols As Collection

            Dim guides As Syncfusion.Windows.Forms.Edit.Utils.ColumnGuideItem()
            Dim r, x As String
            Dim derr As Boolean
            Dim noblank, triminlines As Boolean
            Dim delim As String
            Dim trimstr, quotechars, ignorestr As Boolean
            Dim oct As Boolean

            s = opt.SQL_ColumnGuides.value

            cols = New Collection

            If s <> "" Then

                'no oracle sep if this is sql server 
                r = s
                coll = splitup_line_coll(r, ",", True, False, False, "", False, False, False, False, oct, False, False, False)
                For Each x In coll
                    If IsNumeric(x) Then
                        ' col is a Short, so a value above 32767 overflows here; the exception is
                        ' caught and reported, and no guides are applied.
                        col = CInt(x)
                        If col > 1 Then
                            cols.Add(col)
                        End If
                    End If
                Next
                If cols.Count = 0 Then
                    Exit Sub
                End If
                ' The Collection is 1-based and the array 0-based, so item i + 1 fills slot i.
                ReDim guides(0 To cols.Count - 1)
                For i = 0 To cols.Count - 1
                    col = CType(cols.Item(i + 1), Short)
                    ' Each column is shifted down by one before it is passed, so an option value
                    ' of 80 becomes ColumnGuideItem(79, Blue).
                    guides(i) = New Syncfusion.Windows.Forms.Edit.Utils.ColumnGuideItem(col - 1, Color.Blue)
                Next
                ec.ColumnGuideItems = guides
                ec.ShowColumnGuides = True
            End If
        Catch ex As Exception
            err_msg_simple("ec_apply_column_guides: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' For each of eight SQL verbs, makes sure a collapsible block lexem exists that runs from the
    ''' verb to ";" and collapses to the label "verb..". An existing lexem whose BeginBlock equals
    ''' the verb is reconfigured in place. Only newly created lexems get the two sublexems and are
    ''' appended, so repeated calls do not add duplicates.
    ''' </summary>
    Public Sub ec_load_collapse(ByRef ec As EditControl)
        ' add word select, update, insert, delete, create, drop etc followed by ( so we can collapse 
        Dim words As String
        words = "select,update,insert,delete,create,drop,grant,alter"
        Dim coll As Collection
        Dim word As String
        Dim lex, sublex As ConfigLexem

        coll = splitup_line_coll(words, ",", True, False, False, "", False, False, False, False, False, False, False, False)
        For Each word In coll

            lex = Nothing
            For Each l As ConfigLexem In ec.Language.Lexems
                ' Matching is by exact string equality on BeginBlock, so the search picks up the
                ' first lexem that begins with this word.
                If l.BeginBlock = word Then
                    lex = l
                    Exit For
                End If
            Next
            Dim reused As Boolean = Not lex Is Nothing
            If lex Is Nothing Then
                lex = New ConfigLexem()
            End If
            lex.BeginBlock = word
            lex.EndBlock = ";"
            lex.Type = FormatType.Comment
            lex.IsComplex = True
            lex.CollapseName = word & ".."
            lex.OnlyLocalSublexems = True
            lex.IsCollapsable = True
            lex.AllowTriggers = False

            If Not reused Then
            sublex = New ConfigLexem()
            ' One sublexem repeats the verb as a Comment-type token. The other uses the regex "\n"
            ' so line breaks are recognised inside the block.
            sublex.BeginBlock = word
            sublex.Type = FormatType.Comment
            lex.SubLexems.Add(sublex)

            sublex = New ConfigLexem()
            sublex.BeginBlock = "\n"
            sublex.IsBeginRegex = True
            lex.SubLexems.Add(sublex)

            ec.Language.Lexems.Add(lex)
            End If

        Next
        ' DoEvents lets pending UI messages run first; ResetCaches then makes the edited lexem
        ' list take effect.
        DoEvents()
        ec.Language.ResetCaches()
    End Sub

    ''' <summary>
    ''' Sets the base font, then derives the guide font, background, tabs and indent, and the colour
    ''' and style of eight named formats from per-database opt values. Any exception jumps to the
    ''' Catch, so formats after the one that failed keep their previous settings.
    ''' </summary>
    Public Sub init_ec_FontColours(ByRef ec As EditControl, ByVal fontType As String, ByVal fontSize As Short, ByVal Bold As Boolean, ByVal db As AQTDatabase)

        Try
            Dim font_style As System.Drawing.FontStyle

            If Bold Then
                font_style = FontStyle.Bold
            Else
                font_style = FontStyle.Regular
            End If

            ec.Font = New Drawing.Font(fontType, fontSize, font_style)

            'syncfusion example Edit.set_FixedColumns Sub in demo_tab_numbering.vb
            Edit_Align_Text(ec)

            'new column markers have to be set for the new and edited text
            ec.ColumnGuidesMeasuringFont = New Drawing.Font(ec.Font.Name, ec.Font.Size, ec.Font.Style)

            ec.BackColor = Color.White
            ec_set_backcolor(ec, db)

            ' The editor's UseTabs is set to the opposite of the SQL_UseTabs option value.
            If opt.SQL_UseTabs.value(db) Then
                ec.UseTabs = False
            Else
                ec.UseTabs = True
            End If
            ec.AutoIndentMode = opt.SQL_AutoIndent.value(db)
            ' A configured tab size of 0 is raised to 1 so the editor never receives a zero tab
            ' width.
            If opt.SQL_TabSize.value(db) = 0 Then
                ec.TabSize = 1
            Else
                ec.TabSize = opt.SQL_TabSize.value(db)
            End If

            Dim x As ISnippetFormat
            ' Formats are fetched by name through the language's IFormatManager indexer. The same
            ' name strings are referenced again by the FormatName lexems below.
            x = CType(ec.Language, IFormatManager)("KeyWord")
            x.FontColor = opt.SQL_Keyword_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Keyword_Bold.value(db))
            ' font_bold and font_italic return FontStyle values that are ORed together, so a
            ' format can be both bold and italic; with neither, the result is Regular.
            font_style = font_style Or font_italic(opt.SQL_Keyword_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Number")
            x.FontColor = opt.SQL_Number_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Number_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Number_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Comment")
            x.FontColor = opt.SQL_Comment_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Comment_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Comment_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("String")
            x.FontColor = opt.SQL_String_ForeColor.value(db)
            font_style = font_bold(opt.SQL_String_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_String_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Operator")
            x.FontColor = opt.SQL_Operator_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Operator_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Operator_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Text")
            x.FontColor = opt.SQL_Text_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Text_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Text_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Column")
            x.FontColor = opt.SQL_Col_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Col_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Col_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            x = CType(ec.Language, IFormatManager)("Table")
            x.FontColor = opt.SQL_Tab_ForeColor.value(db)
            font_style = font_bold(opt.SQL_Tab_Bold.value(db))
            font_style = font_style Or font_italic(opt.SQL_Tab_Italic.value(db))
            x.Font = New Drawing.Font(fontType, fontSize, font_style)

            Dim lx As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            ' Six lexems with empty begin and end text and IsBeginRegex set are mapped to format
            ' names. Column and Table get none here. They are appended on every call, so calling
            ' this twice adds a second set.
            lx = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            lx.IsBeginRegex = True
            lx.FormatName = "KeyWord"

            Dim ln As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            ln = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            ln.IsBeginRegex = True
            ln.FormatName = "Number"

            Dim lc As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            lc = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            lc.IsBeginRegex = True
            lc.FormatName = "Comment"

            Dim ls As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            ls = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            ls.IsBeginRegex = True
            ls.FormatName = "String"

            Dim lo As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            lo = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            lo.IsBeginRegex = True
            lo.FormatName = "Operator"

            Dim lt As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            lt = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("", "", FormatType.Custom, False)
            lt.IsBeginRegex = True
            lt.FormatName = "Text"

            ec.Language.Lexems.Add(lx)
            ec.Language.Lexems.Add(ln)
            ec.Language.Lexems.Add(lc)
            ec.Language.Lexems.Add(ls)
            ec.Language.Lexems.Add(lo)
            ec.Language.Lexems.Add(lt)

            ec.Language.ResetCaches()
        Catch ex As Exception
            err_msg_simple("ModUnicode > init_ec_colours: ", ex.Message, "")
        End Try
    End Sub


    Public Function get_query_parms(ByRef instring As String, ByVal odbcparms As Collection) As String

        ' parse out parms into ODBCParms collection

        Dim i As Integer
        Dim finished As Boolean
        Dim t1, value As String
        Dim newline As Integer
        Dim parm As aqt_query_parm
        Dim parmindex As Integer

        Dim advanced As Boolean
        Dim temp_string As String
        Dim desc As String

        t1 = instring
        Try

            Do Until finished
                finished = True
                If Left(t1, 1) = "#" Then
                    ' comment line
                    newline = InStr(t1, vbLf)
                    ' Parameter numbering is 1-based and follows the order of the description
                    ' lines. For example "#Qty" then "@5" then "select ..." gives parameter 1 with
                    ' Desc Qty and value 5, and returns "select ...".
                    parmindex = parmindex + 1
                    parm = GetODBCParm(parmindex, True)
                    ' For "#Qty" followed by CR LF, newline is 6, so Mid(t1, 2, 4) yields "Qty"
                    ' plus the carriage return, which remove_last_char is given with vbCr.
                    parm.Desc = remove_last_char(Mid(t1, 2, newline - 2), vbCr)
                    t1 = Mid(t1, newline + 1)
                    finished = False
                End If
                If Left(t1, 3) = "--#" Then
                    ' comment line
                    newline = InStr(t1, vbLf)
                    parmindex = parmindex + 1
                    parm = GetODBCParm(parmindex, True)
                    parm.Desc = remove_last_char(Mid(t1, 4, newline - 4), vbCr)
                    t1 = Mid(t1, newline + 1)
                    finished = False
                End If
                If Left(t1, 1) = "@" Then
                    ' comment line
                    newline = InStr(t1, vbLf)
                    value = remove_last_char(Mid(t1, 2, newline - 2), vbCr)

                    ' A value line that comes before any description line leaves parm Nothing and
                    ' parmindex 0, so the value is dropped but the line is still consumed.
                    If Not parm Is Nothing Then
                        parm.Value = value
                    End If

                    t1 = Mid(t1, newline + 1)
                    If parmindex > 0 Then
                        parms_value(parmindex) = value
                    End If

                    finished = False
                End If
                If Left(t1, 3) = "--@" Then
                    ' comment line
                    newline = InStr(t1, vbLf)
                    value = remove_last_char(Mid(t1, 4, newline - 4), vbCr)
                    If Not parm Is Nothing Then
                        parm.Value = value
                    End If
                    t1 = Mid(t1, newline + 1)
                    If parmindex > 0 Then
                        parms_value(parmindex) = value
                    End If

                    finished = False
                End If
            Loop
        Catch
        End Try
        get_query_parms = t1
    End Function

    Public Function get_query_parms_old(ByRef instring As String, ByRef np As Short, ByRef pd() As String, ByRef pv_Renamed() As String) As String
        get_query_parms_old = ""
    End Function

    Public Function get_query_parms_coll(ByRef inlines As Collection, ByVal odbcparms As Collection) As Integer

        ' parse out parms into ODBCParms collection

        Dim t1, t2 As String
        Dim finished As Boolean
        Dim value As String
        Dim parm As aqt_query_parm
        Dim parmindex As Integer
        Dim i As Integer

        Try
            i = 0
            For Each t1 In inlines
                ' Assigning the trimmed text to the loop variable does not change the collection;
                ' the trimmed text is used only for the prefix tests.
                t1 = t1.Trim
                finished = True
                If Left(t1, 1) = "#" Then
                    ' comment line
                    parmindex = parmindex + 1
                    parm = GetODBCParm(parmindex, True)
                    parm.Desc = Mid(t1, 2)
                    finished = False
                End If
                If Left(t1, 3) = "--#" Then
                    ' comment line
                    parmindex = parmindex + 1
                    parm = GetODBCParm(parmindex, True)
                    parm.Desc = Mid(t1, 4)
                    finished = False
                End If
                If Left(t1, 1) = "@" Then
                    ' comment line
                    If Not parm Is Nothing Then
                        parm.Value = Mid(t1, 2)
                    End If
                    finished = False
                    If parmindex > 0 Then
                        parms_value(parmindex) = Mid(t1, 2)
                    End If

                End If
                If Left(t1, 3) = "--@" Then
                    ' comment line
                    If Not parm Is Nothing Then
                        parm.Value = Mid(t1, 4)
                    End If
                    If parmindex > 0 Then
                        parms_value(parmindex) = Mid(t1, 4)
                    End If
                    finished = False
                End If
                If finished Then
                    Exit For
                End If
                i = i + 1
            Next
        Catch
        End Try
        get_query_parms_coll = i
        Exit Function

    End Function

    ''' <summary>
    ''' Fills the out parameters only when some text is selected. With no selected text they keep
    ''' whatever values the caller passed in. A selection object of Nothing yields all zeros.
    ''' </summary>
    Public Sub ec_get_selected_rowcol(ByRef ec As EditControl, ByRef startrow As Integer, ByRef endrow As Integer, ByRef startcol As Integer, ByRef endcol As Integer)

        Dim bookmark1, bookmark2 As Short
        Dim t As ITextRange

        If ec.SelectedText <> "" Then
            t = ec.Selection
            If t Is Nothing Then
                startrow = 0
                startcol = 0
                endrow = 0
                endcol = 0
            Else
                startrow = t.Top.VirtualLine
                startcol = t.Top.VirtualColumn
                endrow = t.Bottom.VirtualLine
                endcol = t.Bottom.VirtualColumn
            End If

        End If

    End Sub

    Public Sub ec_select_current_stmt(ByRef ec As EditControl, ByRef db As AQTDatabase, ByVal delim As String, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef sline As Integer, ByRef eline As Integer, ByRef scol As Integer, ByRef ecol As Integer)

        ' select from currpos backwards to delim, 
        ' for backwards find first word working backwards and end selection from there, make it first to last end selection.

        On Error GoTo err_handler

        Dim firstline, lastline, firstcol As Integer
        Dim s, t1, t2, t3, n As String
        Dim x As Integer
        Dim startpos As Integer
        Dim endpos As Integer
        Dim qe, qd, qc As Boolean
        Dim errflag As Boolean
        Dim bookmark2 As Short
        Dim curr_line, curr_col As Integer

        Dim eq As Boolean
        Dim dq As Boolean
        Dim comm As Boolean
        Dim ncol As Integer
        Dim endpos_offset As Short
        Dim word_len As Short

        s = ""
        n = ""
        errflag = False
        t1 = ""
        t2 = ""
        t3 = ""
        bookmark2 = 0
        Dim c As Integer
        Dim len1 As Integer

        Dim bookmark As Integer
        Dim current_bookmark As Integer

        Dim allowbacktobl As Boolean
        Dim atbl, frwlength As Integer

        curr_line = ec.CurrentLine
        curr_col = ec.CurrentColumn

        sline = 1
        scol = 1
        ' Lines here are 1-based: the last line is Lines(eline - 1) in the zero-based array but
        ' GetLineText(eline) elsewhere.
        eline = ec.Lines.Length
        t1 = ec.CurrentLineText
        ecol = Len(t1) + 1
        Dim lastrow As String
        lastrow = ec.Lines(eline - 1)
        ecol = Len(lastrow) + 1

        ' first find out first word of the block
        ' goto first row of first word

        If isaqtcomm(t1) Then
            ' The cursor line satisfies isaqtcomm, so that line alone is the result, from column 1
            ' to one past its last character.
            sline = curr_line
            scol = 1
            eline = curr_line
            ecol = Len(t1) + 1
            Exit Sub
        End If

        If delim = "" Then
            Exit Sub
        End If


        Dim idx As Integer
        Dim ch As String
        Dim tmplen, inx As Integer
        Dim dotag As Boolean

        eq = False
        dq = False
        comm = False

        bookmark = 1

        ' do forwards first
        If curr_line > 1 Then
        End If
        ' find end of statement

        ' need to scan from start of line to check for quotes and comments
        For idx = 1 To curr_col - 1
            ch = Mid(t1, idx, 1)
            If ch = "'" Then
                If Not eq And Not comm Then
                    dq = Not (dq)
                End If
            ElseIf ch = """" Then
                If Not dq And Not comm Then
                    eq = Not (eq)
                End If
            ElseIf ch = "/" Then
                If Mid(t1, idx + 1, 1) = "*" And Not eq And Not dq Then
                    comm = True
                End If
            ElseIf ch = "*" Then
                If Mid(t1, idx + 1, 1) = "/" And Not eq And Not dq Then
                    comm = False
                End If
            End If

        Next

        ' The state at the cursor is kept in eq/dq/comm, while qe/qd/qc are the working copies
        ' passed to scan_for_delim. This lets the backward pass restart from the cursor state
        ' after the forward pass.
        qe = eq
        qd = dq
        qc = comm
        ncol = curr_col

        ' Forward pass: the cursor line is scanned from the cursor column, and each later line
        ' from column 1. It stops at an isaqtcomm line, which ends the statement at its full
        ' length, or at the first delimiter scan_for_delim reports.
        For x = curr_line To ec.Lines.Length

            ' scan first line by curpos and now scan to start of line
            t1 = ec.GetLineText(x)

            If isaqtcomm(t1) Then
                eline = x
                t1 = ec.GetLineText(eline)
                ecol = Len(t1) + 1
                Exit For
            End If
            If x = curr_line Then
                len1 = ncol
            Else
                len1 = 1
            End If
            startpos = modstring.scan_for_delim(db, t1, delim, len1, True, qe, qd, qc, endpos_offset)
            If startpos > 0 Then
                eline = x
                ' The end column is the reported position plus the endpos_offset returned
                ' alongside it.
                ecol = startpos + endpos_offset
                Exit For
            End If
        Next

        If ecol = 0 Then
            ' not found
            eline = ec.Lines.Length
            t1 = ec.GetLineText(eline)
            ecol = Len(t1)
        End If

        ' now do backwards find start of block
        ' initialise quote flags etc to start
        qe = eq
        qd = dq
        qc = comm

        ' Backward pass: the cursor line is scanned from just before the cursor, and earlier lines
        ' from their last character. An isaqtcomm line means the statement starts on the following
        ' line at column 1.
        For x = curr_line To 1 Step -1

            ' scan first line by curpos and now scan to start of line
            t1 = ec.GetLineText(x)

            If aqt.isaqtcomm(t1) Then
                sline = x + 1
                scol = 1
                Exit For
            End If
            If x = curr_line Then
                len1 = curr_col - 1
            Else
                len1 = Len(t1)
            End If
            startpos = modstring.scan_for_delim(db, t1, delim, len1, False, qe, qd, qc, endpos_offset)
            ' When the delimiter ends an earlier line, the statement starts at column 1 of the
            ' next line. Otherwise it starts just after the delimiter: for "select 1; select 2"
            ' with a reported position of 9, scol becomes 10.
            If startpos > 0 Then
                ' is delim buried in line or at end?
                If startpos = Len(t1) And x <> curr_line Then
                    ' 1st stmt but at end of buffer
                    sline = x + 1
                    scol = 1
                Else
                    sline = x
                    scol = startpos + 1
                End If
                Exit For
            End If
        Next

        Exit Sub
err_handler:
        ' Any runtime error is shown in the status label, and the out parameters keep whatever
        ' values they had reached.
        stat.Text = "Error getting text " & Err.Description
    End Sub


    Public Sub sv_set_colors(ByRef sv As String, ByRef svTokenInfo As String, ByRef svToken As Integer, ByRef regkey As String)
    End Sub

    Public Function unused_Get_Setting_Long(ByRef mainkey As String, ByRef key As String, ByRef defaultval As Integer) As Integer
        Return 0
    End Function

    Public Function unused_Save_Setting_Long(ByRef mainkey As String, ByRef key As String, ByRef vnum As Integer) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Always assigns all four outputs, using the selection's top and bottom virtual positions.
    ''' Without a selection, both ends are the cursor, giving the caller a zero-width range.
    ''' </summary>
    Public Sub ec_get_line_col_pos(ByRef ec As EditControl, ByRef start_lineno As Integer, ByRef end_lineno As Integer, ByRef start_pos As Integer, ByRef end_pos As Integer)
        Dim cline, clen As Integer
        Dim start_lineno1 As Integer = 0
        Dim end_lineno1 As Integer = 0
        cline = 0
        clen = 0

        Dim firstline As Integer = 0

        Dim t As Utils.ITextRange
        t = ec.Selection
        If Not t Is Nothing Then

            start_lineno = t.Top.VirtualLine

            end_lineno = t.Bottom.VirtualLine
            start_pos = t.Top.VirtualColumn
            end_pos = t.Bottom.VirtualColumn
        Else
            start_lineno = ec.CurrentLine
            end_lineno = ec.CurrentLine
            start_pos = ec.CurrentColumn
            end_pos = ec.CurrentColumn
        End If

    End Sub

    Public Sub ec_copy_file(ByRef ec As EditControl, ByRef dlg As System.Windows.Forms.FileDialog)
        On Error GoTo err_handler

        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If

        ' The chosen name is stored back into msgfilename below, so the dialog reopens on the last
        ' file used; the first time it defaults to output.txt in opt.querydir.
        If Len(msgfilename) = 0 Then
            msgfilename = opt.querydir.value & "\output.txt"
        End If

        dlg.Filter =
        "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|SQL Files (*.sql)|*.sql"

        dlg.FileName = msgfilename
        ' FilterIndex is 1-based, so 2 preselects "Text Files (*.txt)".
        dlg.FilterIndex = 2

        Dim r As DialogResult = dlg.ShowDialog()


        If r = Windows.Forms.DialogResult.OK Then
        Else
            Exit Sub
        End If

        msgfilename = dlg.FileName

        If query_save(msgfilename, "", ec.Text, False, True, False, False) Then
            MsgBox("Text saved to file " & msgfilename)
        End If

        Exit Sub
err_handler:
        ' Error number 32755 is excluded from the failure message box; every other error number is
        ' reported.
        If Err.Number <> 32755 Then
            MsgBox("Saved failed." & vbCrLf & Err.Description)
        End If

    End Sub

    ''' <summary>
    ''' Builds an Oracle unistr literal. Characters with codes 1 to 254 are copied as they are,
    ''' except backslash; everything else becomes a backslash and four hex digits. For example "aΩ\"
    ''' gives unistr('a\03A9\005C'), since Ω is 937 = 3A9 hex, padded to 03A9.
    ''' </summary>
    Public Function unicode_oracle_unistr(ByRef s As String) As String
        Dim i As Integer
        Dim x As String
        Dim y As String
        Dim z As Integer

        x = "unistr('"
        For i = 1 To Len(s)
            z = AscW(Mid(s, i, 1))
            If z > 0 And z < 255 And z <> 92 Then
                x = x & Mid(s, i, 1)
            Else
                y = Hex(z)
                ' Hex output has no leading zeros, so it is left-padded to four digits, e.g. "E9"
                ' becomes "00E9".
                If Len(y) < 4 Then y = New String("0"c, 4 - Len(y)) + y
                x = x & "\" & y
            End If
        Next
        unicode_oracle_unistr = x & "')"
    End Function

    ''' <summary>
    ''' Each character becomes to_unichar(code), joined through modstring.concat with " || ". For
    ''' example "ab" gives to_unichar(97) and to_unichar(98) joined that way, and an empty string
    ''' yields "".
    ''' </summary>
    Public Function unicode_sybase_to_unichar(ByRef s As String) As String
        Dim i As Integer
        Dim x As String = ""
        Dim y As Integer
        Dim outs As String

        For i = 1 To Len(s)
            y = AscW(Mid(s, i, 1))
            outs = "to_unichar(" & y & ")"
            x = modstring.concat(x, outs, " || ")
        Next
        unicode_sybase_to_unichar = x
    End Function

    ''' <summary>
    ''' Replaces each quoted literal outside comments whose content is_unicode accepts with a bare
    ''' "?" and records its content in words. For example "values ('Ω')" becomes "values (?)" with
    ''' words(1) = "Ω". The collected texts are then copied into sql_parms_value starting at index
    ''' 1.
    ''' </summary>
    Public Function unicode_sql_reformat(ByVal s As String) As String

        ' make sure already setup charsets 
        Dim i As Integer
        Dim rv As Object
        Dim word As String
        Dim startpos As Integer
        Dim endpos As Integer
        Dim searchstring As Integer


        startpos = 1
        words_count = 0

        While startpos
            startpos = FindStringOutsideComments(s, startpos, "'")
            If startpos = 0 Then GoTo getout

            ' A doubled quote counts as an escaped quote inside the literal. For 'it''s' the
            ' search skips the pair and finds the real closing quote, and word keeps the escaped
            ' form it''s.
            endpos = InStr(startpos + 1, s, "'")
            Do While endpos
                If Mid(s, endpos + 1, 1) <> "'" Then
                    Exit Do
                End If
                endpos = InStr(endpos + 2, s, "'")
            Loop
            ' An unterminated literal ends the scan, but the literals already collected are still
            ' copied out.
            If endpos = 0 Then GoTo getout

            word = Mid(s, startpos + 1, endpos - startpos - 1)
            If is_unicode(word) Then
                ' After a replacement, startpos points at the "?", so the next search starts there
                ' and does not rescan the removed text.
                s = Left(s, startpos - 1) & "?" & Mid(s, endpos + 1)
                words_count = words_count + 1
                words(words_count) = word
            Else
                startpos = startpos + 1
            End If
        End While
getout:
        ' resize_parms is called with the new count before sql_parms_value(1..words_count) is
        ' filled.
        If words_count > odbc_parms_count Then
            resize_parms(words_count)
        End If

        For i = 1 To words_count
            sql_parms_value(i) = words(i)
        Next

        unicode_sql_reformat = s
    End Function

    ''' <summary>
    ''' Same literal scan as unicode_sql_reformat, but the whole quoted literal, quotes included, is
    ''' replaced inline: dbtype "O" uses unistr and "E" uses to_unichar. For example "O" turns
    ''' select 'Ω' from dual into select unistr('\03A9') from dual.
    ''' </summary>
    Public Function unicode_oracle_reformat(ByVal s As String, ByRef dbtype As String) As String

        ' make sure already setup charsets 
        Dim unicode_uni As String = ""
        Dim rv As Object
        Dim word As String
        Dim startpos As Integer
        Dim endpos As Integer
        Dim c As Integer

        Dim searchstring As Integer
        Dim p As Integer

        startpos = 1

        While startpos
            startpos = FindStringOutsideComments(s, startpos, "'")
            If startpos = 0 Then GoTo getout

            endpos = InStr(startpos + 1, s, "'")
            Do While endpos
                If Mid(s, endpos + 1, 1) <> "'" Then
                    Exit Do
                End If
                endpos = InStr(endpos + 2, s, "'")
            Loop
            If endpos = 0 Then GoTo getout

            word = Mid(s, startpos + 1, endpos - startpos - 1)
            'startpos -> endpos
            If is_unicode(word) Then
                Select Case dbtype
                    Case "O"
                        unicode_uni = unicode_oracle_unistr(word)
                    Case "E"
                        unicode_uni = unicode_sybase_to_unichar(word)
                    Case Else
                        ' no op
                End Select

                s = Left(s, startpos - 1) & unicode_uni & Mid(s, endpos + 1)
                ' Skips past the inserted text, whose own quotes must not be rescanned. In the
                ' example the quote at 8 is replaced by 15 characters, so the search resumes at
                ' 23.
                startpos = startpos + Len(unicode_uni)
            Else
                startpos = startpos + 1
            End If

        End While
getout:
        unicode_oracle_reformat = s

    End Function

    Public Function unicode_sybaseASA_reformat(ByVal s As String, ByRef gotparms As Boolean) As String

        ' sybase asa does not support unicode, so replace with parameter markers.
        ' if you pass unicode strings through odbc it converts them to thai, etc
        ' if it matches a current codepage!

        If InStr(s, "?") = 0 Then
            s = unicode_sql_reformat(s)
            gotparms = True
        End If
        Return s
    End Function


    ''' <summary>
    ''' Puts an N before each literal outside comments whose content is_unicode accepts, unless the
    ''' character just before the quote is already N. Doubled quotes inside a literal are skipped
    ''' the same way as in unicode_sql_reformat.
    ''' </summary>
    Public Function unicode_sqlserver_reformat(ByVal s As String) As String
        Dim rv As Object
        Dim word As String
        Dim startpos As Integer
        Dim endpos As Integer
        Dim c As Integer
        Dim output As String

        Dim searchstring As Integer
        Dim p As Integer

        ' add N prefix infront of ' when we contain extended characters
        ' SQL sever requires then N'unicode'

        startpos = 1

        While startpos
            startpos = FindStringOutsideComments(s, startpos, "'")
            If startpos = 0 Then GoTo getout

            endpos = InStr(startpos + 1, s, "'")
            Do While endpos
                If Mid(s, endpos + 1, 1) <> "'" Then
                    Exit Do
                End If
                endpos = InStr(endpos + 2, s, "'")
            Loop
            If endpos = 0 Then GoTo getout

            word = Mid(s, startpos + 1, endpos - startpos - 1)
            'startpos -> endpos
            If is_unicode(word) AndAlso (startpos = 1 OrElse Mid(s, startpos - 1, 1) <> "N") Then
                ' add
                s = Left(s, startpos - 1) & "N" & Mid(s, startpos)
                ' The inserted N moves the closing quote one place right, so endpos + 2 is just
                ' past it. For select 'Ω' the quote at 8 and end at 10 become select N'Ω' with the
                ' search resuming at 12.
                startpos = endpos + 2
            Else
                startpos = endpos + 1
            End If

        End While
getout:

        unicode_sqlserver_reformat = s
    End Function

    Public Function FindStringOutsideComments(ByVal s As String, ByVal startpos As String, ByVal searchstring As String) As Integer
        Dim p As Integer
        Dim c As Integer
        Dim rv As Integer

        Dim ss As String

        Do
            rv = InStr(startpos, s, searchstring, CompareMethod.Text)
            If rv = 0 Then
                FindStringOutsideComments = 0
                Exit Function
            End If
            ' Only comments starting before the candidate match matter. For "-- don't" LF "select
            ' 'a'", the quote at 7 lies inside a -- comment ending at the line feed at 9, so the
            ' search resumes at 10 and returns 17.
            p = InStr(startpos, s, "/*", CompareMethod.Text)
            If p > 0 And p < rv Then
                c = InStr(p, s, "*/", CompareMethod.Binary)
                If c = 0 Then
                    ' no terminating comment, return
                    FindStringOutsideComments = 0
                    Exit Function
                End If
                startpos = c + 1
            Else
                p = InStr(startpos, s, "--", CompareMethod.Text)
                If p > 0 And p < rv Then
                    c = InStr(p, s, vbLf, CompareMethod.Binary)
                    If c = 0 Then
                        ' no terminating comment, return
                        FindStringOutsideComments = 0
                        Exit Function
                    End If
                    startpos = c + 1
                Else
                    ' not contained within a comment
                    Exit Do
                End If
            End If
        Loop

        FindStringOutsideComments = rv
        Exit Function

    End Function

    ''' <summary>
    ''' When is_unicode accepts the text, every character, ASCII included, becomes a decimal HTML
    ''' entity, so "AΩ" gives "&amp;#65;&amp;#937;". Otherwise the text is returned unchanged. Only
    ''' the first 100 characters decide this, because is_unicode uses its default limit.
    ''' </summary>
    Public Function format_html_unicode(ByRef s As String) As String
        Dim i, c As Integer
        Dim t As String
        t = ""
        If is_unicode(s) Then

            For i = 1 To Len(s)
                c = AscW(Mid(s, i, 1))
                If c < 0 Then
                    c = c + 65536
                End If
                t = t & "&#" & c.ToString & ";"

            Next
        Else
            t = s
        End If
        format_html_unicode = t
    End Function


    ' this is untested
    Public Sub StringByteW_unused(ByRef Data As String, ByRef ByteLen As Integer, ByRef return_buffer() As Byte)
        Dim i, Length As Integer

        'need to support unicode so 2 byte string
        Length = Len(Data)
        ' At most ByteLen / 2 characters are encoded, two bytes each.
        If Length > ByteLen / 2 Then Length = ByteLen / 2

        Dim MSB, LSB As Short
        Dim UnicodeVal As Double
        Dim temp As String
        For i = 0 To Length - 1
            UnicodeVal = AscW(Mid(Data, i + 1, 1))
            temp = Hex(AscW(Mid(Data, i + 1, 1)))
            MSB = Int(UnicodeVal / 256)
            LSB = UnicodeVal Mod 256
            If UnicodeVal < 0 Then
                If MSB <> 0 Then MSB = MSB + 256
                If LSB <> 0 Then LSB = LSB + 256
            End If

            ' Little-endian UTF-16 layout: the low byte goes at the even index i * 2 and the high
            ' byte right after it.
            return_buffer(i * 2 + 1) = MSB
            return_buffer(i * 2) = LSB

        Next
        'blank anything left
        For i = Length * 2 To ByteLen
            ' Zeroes from Length * 2 through ByteLen inclusive, so return_buffer needs at least
            ' ByteLen + 1 elements.
            return_buffer(i) = 0
        Next
    End Sub
    Public Sub ByteStringW(ByRef input_buffer() As Byte, ByRef ByteLen As Integer, ByRef Data As String)
        Dim i As Integer

        Data = Space(ByteLen / 2)

        ' Reads byte pairs at indices 1-2, 3-4 and so on, low byte first, so index 0 is never read
        ' and the buffer needs ByteLen + 1 elements. For example ByteLen 4 with bytes 41, 00, A9,
        ' 03 at indices 1 to 4 gives "AΩ".
        For i = 1 To ByteLen Step 2
            Mid(Data, (i + 1) / 2, 1) = ChrW(input_buffer(i + 1) * 256 + input_buffer(i))
        Next
    End Sub

    ''' <summary>
    ''' Packs each pair of input characters, low byte first, into one UTF-16 character. For example
    ''' characters with codes 65 and 0 give "A". An unpaired final character contributes nothing.
    ''' </summary>
    Public Function unicode_to_string(ByRef s As String) As String
        Dim i, Length As Integer
        Dim UnicodeVal As Double
        Dim MSB, LSB As Short
        Dim unicodestring As String

        Length = Len(s)

        unicodestring = New String(" "c, Length / 2)

        For i = 0 To Length \ 2 - 1
            ' Asc rather than AscW is used, so each input character is read through the system
            ' ANSI code page.
            MSB = Asc(Mid(s, i * 2 + 2, 1))
            LSB = Asc(Mid(s, i * 2 + 1, 1))
            UnicodeVal = MSB * 256 + LSB
            ' What about negative vals for some unicode chars??
            Mid(unicodestring, i + 1) = ChrW(UnicodeVal)
        Next i
        unicode_to_string = unicodestring
    End Function


    ''' <summary>
    ''' Returns True when any of the first maxlen characters (default 100) has a code above 255,
    ''' ignoring 65533, the Unicode replacement character. For example "café" is False, because é is
    ''' 233, while "Ω" is True. Non-Latin-1 text appearing only after the limit is not detected.
    ''' </summary>
    Public Function is_unicode(ByRef s As String, Optional ByRef maxlen As Integer = 100) As Boolean
        Dim i, Length As Integer
        Dim c As Integer

        is_unicode = False
        Length = Len(s)
        If Length > maxlen Then Length = maxlen
        For i = 1 To Length
            c = AscW(Mid(s, i, 1))
            If (c > 255 Or c < 0) And c <> 65533 Then  '65533 is odd lookin unknown char
                is_unicode = True
                Exit For
            End If
        Next
        Exit Function
    End Function
    Public Function has_unicode_strings(ByRef s As String) As Boolean
        Dim p As Integer
        Dim q As String
        has_unicode_strings = False
        p = 1
        Do While p
            ' Pairs quotes naively, first with second and third with fourth, with no comment or
            ' doubled-quote handling. For "a 'x' b 'Ω'" the second pair triggers True.
            p = InStr(p, s, "'")
            If p = 0 Then
                Exit Do
            End If
            q = InStr(p + 1, s, "'")
            If q = 0 Then
                Exit Do
            End If
            If is_unicode(Mid(s, p + 1, q - p - 1)) Then
                has_unicode_strings = True
                Exit Do
            End If
            p = q + 1
        Loop

    End Function

    ''' <summary>
    ''' Produces two lines: each character's hex code followed by a space, then the characters
    ''' themselves each followed by a space. Codes are not padded, so "AΩ" gives "41 3A9 ". i is a
    ''' Short, so text longer than 32767 characters overflows and the Catch returns an empty string.
    ''' </summary>
    Public Function hexdump(ByRef s As String) As String
        Dim p As String
        Try
            Dim i As Short
            p = ""
            For i = 1 To Len(s)
                p = p & Hex(AscW(Mid(s, i, 1))) & " "
            Next

            p = p & vbCrLf

            For i = 1 To Len(s)
                p = p & Mid(s, i, 1) & " "
            Next
        Catch
            p = ""
        End Try

        hexdump = p

    End Function

    Public Sub ec_set_backcolor(ByVal ec As EditControl, Optional db As AQTDatabase = Nothing)
        ' The colour comes from opt.SQL_BackColor for the given database and is wrapped in a
        ' BrushInfo, which BackgroundColor requires.
        ec.BackgroundColor = New Syncfusion.Drawing.BrushInfo(opt.SQL_BackColor.value(db))
    End Sub

    Public Sub ec_set_currentlinecolor(ByVal ec As EditControl, Optional db As AQTDatabase = Nothing)
        ' Both settings are read from opt without passing db.
        ec.HighlightCurrentLine = opt.SQL_Highlight_CurrentLine.value
        ec.CurrentLineHighlightColor = opt.SQL_Highlight_CurrentLine_Colour.value
    End Sub

    Public Sub ec_set_changedlinescolor(ByVal ec As EditControl, Optional db As AQTDatabase = Nothing)
        ' Changed-line marking is always switched off, but the indicator colour is still stored
        ' from the per-database option.
        ec.MarkChangedLines = False
        ec.ChangedLinesMarkingLineColor = opt.SQL_ChangedLineIndicatorColor.value(db)
    End Sub

End Module
