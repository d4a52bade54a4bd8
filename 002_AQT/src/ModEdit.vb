' Handles the editing commands of a SQL editor built on the Syncfusion EditControl: clipboard copy
' and paste, line and block commenting, bracket navigation and selection, case changes, SQL
' formatting and unformatting, line wrapping and editor setup. edit_item_clicked is the entry
' point; it maps a command name to one of the helpers below. Most helpers use the selection when
' there is one and the whole text otherwise, write the result back into the control, then move the
' caret to the start. The format, unformat and wrap routines clear the module-level abort flag
' when they begin, and the wrap loop checks it after each line. edit_splitsql fills the shared
' words and words_count array that the older format and unformat routines read.
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports Syncfusion.Windows.Forms.Edit.Utils
Imports System.IO
Imports System.Text

Module ModEdit

    ''' <summary>
    ''' Names of syntax formats in the editor's language configuration; init_ec looks up the Text
    ''' format and registers Column and Table formats under these names.
    ''' </summary>
    Public Const SQL_SYNTAX_TEXT As String = "Text"
    Public Const SQL_SYNTAX_KEYWORD As String = "KeyWord"
    Public Const SQL_SYNTAX_NUMBER As String = "Number"
    Public Const SQL_SYNTAX_COMMENT As String = "Comment"
    Public Const SQL_SYNTAX_STRING As String = "String"
    Public Const SQL_SYNTAX_OPERATOR As String = "Operator"
    Public Const SQL_SYNTAX_COLUMN As String = "Column"
    Public Const SQL_SYNTAX_TABLE As String = "Table"

    ''' <summary>
    ''' Returns False only when the command name matches no case, so the caller can tell a handled
    ''' command from an unknown one. Any exception from a handler is logged through err_msg_debug
    ''' and shown in the status label, and the result stays True in that case. dbasql is optional
    ''' and is used only by the cancel command.
    ''' </summary>
    Public Function edit_item_clicked(ByVal db As AQTDatabase, ByVal ec As EditControl, ByVal itemname As String, ByVal statm As System.Windows.Forms.ToolStripStatusLabel, ByVal ca As System.Windows.Forms.Button, ByVal abortbutton As System.Windows.Forms.ToolStripButton, Optional ByRef dbasql As dbasql = Nothing) As Boolean
        Dim ok As Boolean = True
        Try
            ' The name is lowercased and trimmed, so "Copy " and "copy" select the same case.
            Select Case itemname.ToLower.Trim
                Case "print"
                    ec.Print()
                Case "brak"
                    findBrak_Net(ec, statm)
                Case "braksel"
                    HighlightWithinBrackets(ec, statm)
                Case "copy"
                    ' Copy has its own handler, so a copy failure is reported with this specific
                    ' caption instead of the generic command error below.
                    Try
                        CopySelection(ec, statm)
                    Catch ex As Exception
                        err_msg_simple("edit_item_clicked (copy)", ex)
                    End Try
                Case "copyall"
                    Try
                        CopyAll(ec, statm)
                    Catch ex As Exception
                        err_msg("Unable to copy text" & vbCrLf & ex.Message)
                    End Try
                Case "copyrtf"
                    edit_copy_rtf(ec, statm)
                Case "cancel"
                    edit_clear_text(ec)
                    ' After clearing the editor, a supplied dbasql form also loses its table and
                    ' query name, and its caption is refreshed so it no longer names the old
                    ' query.
                    If Not dbasql Is Nothing Then
                        dbasql.dbasql_tab = Nothing
                        dbasql.queryname = ""
                        dbasql.set_caption()
                    End If
                    ec.MoveToBeginning()
                Case "cut"
                    ' The selection is copied before it is deleted, so the clipboard holds the
                    ' removed text, as a cut should.
                    If Not ec.Selection Is Nothing Then
                        CopySelection(ec, statm)
                        ec.DeleteText(ec.Selection.Top, ec.Selection.Bottom)
                    Else
                        MsgBox("Nothing selected")
                    End If
                Case "goto"
                    ec.ShowGoToDialog()
                Case "paste"
                    If Len(My.Computer.Clipboard.GetText()) > 0 Then
                        ' With the paste_fix option on, the clipboard text goes in through
                        ' InsertText or by replacing the selection, and the control's own Paste is
                        ' not used. With no selection it is inserted at the position that
                        ' ec_get_line_col_pos reports.
                        If opt.paste_fix.value Then
                            Dim s As String = My.Computer.Clipboard.GetText()
                            If ec.SelectedText = "" Then
                                Dim linen1, coln1, linen2, coln2 As Integer
                                ec_get_line_col_pos(ec, linen1, coln1, linen2, coln2)
                                ec.InsertText(linen1, linen2, s)
                            Else
                                ec.SelectedText = s
                            End If
                        Else
                            ec.Paste()
                        End If
                    Else
                        MsgBox("Nothing to paste")
                    End If
                Case "find"
                    ec.ShowFindDialog()
                Case "findnext"
                    ' FindNext runs only once a search text has been set through the find dialog,
                    ' so this command does nothing before the first search.
                    If ec.FindControl.SearchText <> "" Then
                        ec.FindControl.FindNext()
                    End If
                Case "replace"
                    ec.ShowReplaceDialog()
                Case "gotostart"
                    ec.MoveToBeginning()
                Case "gotoend"
                    ec.MoveToEnd()

                Case "comment"
                    commentText_Net(ec)
                Case "uncomment"
                    UncommentText_Net(ec)
                Case "remcomment"
                    RemComment(db, ec)
                Case "format"
                    ' The status text and wait cursor are set first, and DoEvents lets them
                    ' repaint before the formatting, which can take a long time. edit_format
                    ' handles its own errors, so the cursor is always restored afterwards.
                    If Not (statm Is Nothing) Then
                        statm.Text = "Formatting SQL...."
                    End If
                    SetCursor(True)
                    DoEvents()
                    edit_format(db, ec)
                    If Not (statm Is Nothing) Then
                        statm.Text = ""
                    End If
                    SetCursor(False)
                Case "unformat"
                    If Not (statm Is Nothing) Then
                        statm.Text = "Unformatting SQL...."
                    End If
                    SetCursor(True)
                    DoEvents()
                    edit_unformat(db, ec)
                    If Not (statm Is Nothing) Then
                        statm.Text = ""
                    End If
                    SetCursor(False)
                Case "wrap60"
                    menwrap60_Click(db, ec, statm, ca, abortbutton)
                Case "undo"
                    Try
                        If ec.CanUndo Then
                            ec.Undo()
                        End If
                    Catch ex As Exception
                        err_msg_debug("Undo", ex.Message)
                    End Try
                Case "redo"
                    Try
                        If ec.CanRedo Then
                            ec.Redo()
                        End If
                    Catch ex As Exception
                        err_msg_debug("Redo", ex.Message)
                    End Try
                Case "editfile"
                    EditFileUsingEditor_Net(ec, statm, ca, abortbutton)
                Case "rownum"
                    ec.ShowLineNumbers = Not ec.ShowLineNumbers
                Case "book"
                    ec.BookmarkToggle()
                Case "bookprev"
                    ' Previous and next bookmark are skipped when no bookmark exists.
                    If ec.Bookmarks.Count > 0 Then
                        ec.BookmarkPrevious()
                    End If
                Case "booknext"
                    If ec.Bookmarks.Count > 0 Then
                        ec.BookmarkNext()
                    End If
                Case "commb"
                    commentTextB_net(ec)
                Case "uncommb"
                    UncommenttextB_Net(ec)
                Case "selall"
                    If ec.SelectionMode = SelectionModes.Normal Then
                        ec.SelectAll()
                    Else
                        If ec.Lines.Length > 0 Then
                            ec.SetSelection(1, 1, 32767, ec.Lines.Length)
                        End If
                    End If
                Case "ucase"
                    ' The number passed on to docase is 2 for ucase, 1 for lcase and 3 for ccase.
                    edit_changecase(ec, 2)
                Case "lcase"
                    edit_changecase(ec, 1)
                Case "ccase"
                    edit_changecase(ec, 3)
                Case "invchars"
                    edit_repl_invalid(ec)
                Case "lr"
                    ec.RenderRightToLeft = Not ec.RenderRightToLeft
                Case Else
                    ok = False
            End Select
        Catch ex As Exception
            ' The message quotes the command name, for example: Error processing "paste" command.
            ' followed by the exception text.
            Dim errmsg As String = "Error processing """ & itemname & """ command. " & ex.Message
            err_msg_debug("edit_item_clicked", errmsg)
            If Not (statm Is Nothing) Then
                statm.Text = errmsg
            End If
        End Try
        Return ok

    End Function

    ''' <summary>
    ''' Copies the selected text through do_copy. If the text holds no CRLF pair, every bare LF
    ''' becomes CRLF, so "a" LF "b" is copied as "a" CRLF "b". Text that already holds at least one
    ''' CRLF is copied unchanged.
    ''' </summary>
    Friend Sub CopySelection(ByVal ec As EditControl, ByVal statm As System.Windows.Forms.ToolStripStatusLabel)
        Dim s As String = ec.SelectedText
        If InStr(s, vbCrLf) = 0 Then
            s = Replace(s, vbLf, vbCrLf)
        End If
        ' do_copy always gets a string, never Nothing.
        If s Is Nothing Then
            s = ""
        End If
        do_copy(s, statm)

    End Sub

    ''' <summary>
    ''' Copies or cuts from a plain TextBox, then reads the clipboard back so the status label can
    ''' show how many characters were copied. Any exception is ignored, so a failed copy leaves the
    ''' status text as it was.
    ''' </summary>
    Friend Sub TxtCutCopy(ByVal txt As TextBox, ByVal docopy As Boolean, ByVal stat As ToolStripStatusLabel)
        Try
            If docopy Then
                txt.Copy()
            Else
                txt.Cut()
            End If
            If Not (stat Is Nothing) Then
                Dim s As String = Clipboard.GetText
                If Not s Is Nothing Then
                    stat.Text = format_word("byte", Len(s)) + " copied to clipboard"
                Else
                    stat.Text = "Not data copied"
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same line-break handling as CopySelection, but for the editor's whole text.
    ''' </summary>
    Friend Sub CopyAll(ByVal ec As EditControl, ByVal statm As System.Windows.Forms.ToolStripStatusLabel)
        Dim s As String = ec.Text
        If InStr(s, vbCrLf) = 0 Then
            s = Replace(s, vbLf, vbCrLf)
        End If
        If s Is Nothing Then
            s = ""
        End If
        do_copy(s, statm)
    End Sub

    ''' <summary>
    ''' Replaces the selected text with the case-converted version from docase; index picks the
    ''' conversion.
    ''' </summary>
    Private Sub edit_changecase(ByVal ec As EditControl, ByVal index As Short)
        On Error GoTo err_handler
        Dim stemp As String = docase(ec.SelectedText, index)
        ec.SelectedText = stemp
        Exit Sub

err_handler:
        err_msg_simple("changecase", Err.Description)
    End Sub

    ''' <summary>
    ''' A selection that spans several lines is commented as a block. A selection on a single line,
    ''' or no selection, comments only the caret's line. Any exception is ignored.
    ''' </summary>
    Public Sub commentText_Net(ByRef ec As EditControl)
        Try
            Dim range = ec.Selection
            If Not range Is Nothing Then
                If range.Top.VirtualLine < range.Bottom.VirtualLine Then
                    ec.CommentSelection()
                ElseIf (range.Top.VirtualLine = range.Bottom.VirtualLine) Then
                    ec.CommentLine(ec.CurrentLine)
                End If
            Else
                ec.CommentLine(ec.CurrentLine)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like commentText_Net in reverse: several selected lines are uncommented as a block,
    ''' otherwise only the caret's line.
    ''' </summary>
    Public Sub UncommentText_Net(ByRef ec As EditControl)
        Try
            Dim range = ec.Selection
            If Not range Is Nothing Then
                If range.Top.VirtualLine < range.Bottom.VirtualLine Then
                    ec.UncommentSelection()
                ElseIf (range.Top.VirtualLine = range.Bottom.VirtualLine) Then
                    ec.UnCommentLine(ec.CurrentLine)
                End If
            Else
                ec.UnCommentLine(ec.CurrentLine)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the editor's lines with sql_remove_comment applied to each line, with trailing
    ''' spaces removed. A line is dropped only when it is flagged as a whole-line comment and not as
    ''' a partial one. If every line is dropped, the editor is cleared.
    ''' </summary>
    Public Sub RemComment(ByVal db As AQTDatabase, ByRef ec As EditControl)
        Dim i, j As Integer
        Dim s As String
        Try

            Dim a() As String = ec.Lines
            If a.Length = 0 Then Exit Sub
            Dim b(a.Length) As String
            For i = 0 To a.Length - 1
                Dim linecomm, partcomm As Boolean
                s = a(i)
                s = sql_remove_comment(db, s, linecomm, partcomm)
                ' Not binds tighter than Or, so a line is kept when linecomm is False or partcomm
                ' is True. For example, linecomm True with partcomm False drops the line.
                If Not linecomm Or partcomm Then
                    b(j) = RTrim(s)
                    j = j + 1
                End If
            Next
            ' b has one slot per source line; ReDim Preserve shrinks it to exactly j kept lines
            ' before it is assigned back to ec.Lines.
            If j > 0 Then
                ReDim Preserve b(j - 1)
                ec.Lines = b
            Else
                ec.Text = ""
            End If
            ec.MoveToBeginning()
        Catch ex As Exception
            err_msg_simple("RemoveComments", ex)
        End Try

    End Sub

    Public Sub commentTextB_net(ByRef ec As EditControl)

        Dim topL, topC, botL, botC As Integer
        Dim range = ec.Selection
        If Not range Is Nothing Then
            topL = range.Top.VirtualLine
            topC = range.Top.VirtualColumn
            botL = range.Bottom.VirtualLine
            botC = range.Bottom.VirtualColumn
            If range.Top.VirtualLine = range.Bottom.VirtualLine Then
                botC += 2
            End If
            ec.InsertText(topL, topC, "/*")
            ec.InsertText(botL, botC, "*/")
        Else
            ec.InsertText(ec.CurrentLine, ec.CurrentColumn, "/**/")
        End If

    End Sub

    Public Sub UncommenttextB_Net(ByRef ec As EditControl)

        Dim range = ec.Selection
        If Not range Is Nothing Then
            Dim start As String = ec.SelectedText.Substring(0, 2)
            Dim last As String = ec.SelectedText.Substring(ec.SelectedText.Length - 2, 2)
            If start = "/*" And last = "*/" Then
                Dim str As String = ec.SelectedText
                str = str.Remove(0, 2)
                str = str.Remove(str.Length - 2, 2)
                ec.DeleteText(ec.Selection.Top, ec.Selection.Bottom)
                ec.InsertText(ec.CurrentLine, ec.CurrentColumn, str)
            End If
        Else
            Dim oldlength As Integer = ec.Text.Length
            Dim iStart As Long = ec.ConvertVirtualPositionToOffset(ec.CurrentPosition)
            iStart = iStart - ec.CurrentLine + 1
            Dim firstpart As String = ec.Text.Substring(0, iStart)
            Dim lastpart As String = ec.Text.Substring(iStart, oldlength - iStart)
            Dim posFirstStar As Integer = firstpart.LastIndexOf("/*", firstpart.Length)
            Dim posLastStar As Integer = lastpart.IndexOf("*/", 0, lastpart.Length)
            ' Both markers must be found; otherwise the text is left unchanged. Each marker is
            ' removed from its own half, so removing one does not shift the index of the other.
            If posFirstStar <> -1 And posLastStar <> -1 Then
                firstpart = firstpart.Remove(posFirstStar, 2)
                lastpart = lastpart.Remove(posLastStar, 2)
                ec.Text = firstpart & lastpart
            End If
        End If

    End Sub

    ''' <summary>
    ''' When text is selected, beforetext receives every full line above the selection plus the part
    ''' of the first selected line before it. aftertext receives the rest of the last selected line
    ''' plus every following line, each ending with CRLF. Both are empty when nothing is selected.
    ''' Line numbers start at 1.
    ''' </summary>
    Public Sub GetTextBeforeAfter_Net(ByRef ec As EditControl, ByRef beforetext As String, ByRef aftertext As String)


        Dim indx, indx2 As Integer
        Dim above_text As New System.Text.StringBuilder
        Dim below_text As New System.Text.StringBuilder
        Dim i, j As Integer
        Dim indx3 As Integer
        aftertext = ""
        beforetext = ""

        If ec.SelectedText <> "" Then
            Dim myTextRange = ec.Selection
            j = myTextRange.Top.VirtualLine
            i = myTextRange.Bottom.VirtualLine
            indx = myTextRange.Top.VirtualColumn
            indx2 = myTextRange.Bottom.VirtualColumn
            If j > 1 Then
                For indx3 = 1 To j - 1
                    above_text.Append(ec.GetLineText(indx3) & vbCrLf)
                Next
            End If
            ' When the loop above has run, indx3 is left at j, the first selected line. When it
            ' has not run, indx3 is 0 and becomes 1, which is also line j because j is then 1.
            ' Left(..., indx - 1) takes the characters before the start column; a selection
            ' starting at column 5 contributes the first 4 characters.
            If indx > 0 Then
                If indx3 < 1 Then
                    indx3 = 1
                End If
                beforetext = beforetext & Left(ec.GetLineText(indx3), indx - 1)
                above_text.Append(beforetext)
            End If
            beforetext = above_text.ToString
            ' Substring works from 0, so bottom column 4 on the line "abcdef" keeps "def".
            If ec.GetLineText(i).Length > indx2 - 1 Then
                below_text.Append(ec.GetLineText(i).Substring(indx2 - 1, ec.GetLineText(i).Length - indx2 + 1))
                below_text.Append(vbCrLf)
            End If
            If i < ec.Lines.Length Then
                For k As Integer = i + 1 To ec.Lines.Length
                    below_text.Append(ec.GetLineText(k) & vbCrLf)
                Next
            End If
            aftertext = below_text.ToString
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string whatever the arguments.
    ''' </summary>
    Public Function GetSQLText_unused(ByRef sv As String, _
            ByRef get_sql_text_partial As Boolean, _
            Optional ByRef minlen As Short = 5, _
            Optional ByRef maxlines As Integer = 0) As String

        Return ""
    End Function

    ''' <summary>
    ''' Overload that reads the line count from the control and passes it on to the main overload.
    ''' </summary>
    Public Function GetSQLText_Net(ByVal ec As EditControl, _
            ByRef get_sql_text_partial As Boolean, _
            Optional ByRef minlen As Integer = 5, _
            Optional ByRef maxlines As Integer = 0) As String

        Dim ecLinesLength = ec.Lines.Length
        Return GetSQLText_Net(ec, ecLinesLength, get_sql_text_partial, minlen, maxlines)

    End Function

    ''' <summary>
    ''' Returns the selected text when it is at least minlen characters long, and sets
    ''' get_sql_text_partial to True. Otherwise it falls back to the whole text (flag False), or to
    ''' the first maxlines lines when maxlines is not zero (flag True). For example, selecting "abc"
    ''' with minlen 5 returns the whole text. On error it returns an empty string.
    ''' </summary>
    Public Function GetSQLText_Net(ByVal ec As EditControl, _
            ByVal ecLinesLength As Integer, _
            ByRef get_sql_text_partial As Boolean, _
            Optional ByRef minlen As Short = 5, _
            Optional ByRef maxlines As Integer = 0) As String

        Dim use_whole_text As Boolean = False
        Try
            Dim temp As String = ""
            If ec.SelectedText <> "" Then
                temp = ec.SelectedText
                get_sql_text_partial = True
                If Len(temp) < minlen Then
                    use_whole_text = True
                End If
            Else
                use_whole_text = True
            End If
            If use_whole_text Then
                If maxlines = 0 Then
                    temp = ec.Text
                    get_sql_text_partial = False
                Else
                    temp = GetECText_Net(ec, ecLinesLength, maxlines)
                    get_sql_text_partial = True
                End If
            End If

            Return temp
        Catch ex As Exception
            err_msg_simple("GetSQLText_Net", ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Joins the editor's lines with CRLF into the buffer temp. addstring writes at position ipos
    ''' and advances it, so Left(temp, ipos - 1) is exactly the text that was written.
    ''' </summary>
    Public Function GetECText_Net(ByRef ec As EditControl, ByVal ecLinesLength As Integer, _
            Optional ByRef maxlines As Integer = 0) As String

        Dim c, ipos, num_words As Integer
        Dim temp As String = Space(1000)
        ipos = 1

        Try
            Dim limit_lines As Integer
            If maxlines = 0 Then
                limit_lines = ecLinesLength
            Else
                limit_lines = minL(maxlines, ecLinesLength)
            End If

            num_words = ecLinesLength
            If num_words > maxlines Then
                num_words = maxlines
            End If

            c = 0
            Dim separate = False
            For Each line In ec.Lines
                c += 1
                If maxlines > 0 And c > maxlines Then
                    Exit For
                End If
                ' Every line after the first is prefixed with CRLF, so the result has no trailing
                ' line break.
                If separate Then
                    line = vbCrLf & line
                End If
                addstring(temp, line, ipos)

                separate = True
            Next
        Catch ex As Exception
            err_msg_simple("GetECText_Net", ex.Message)
        End Try

        Return Left(temp, ipos - 1)

    End Function

    ''' <summary>
    ''' The caret must be on a bracket. On "(" it jumps forward to the end of the indent block, and
    ''' on ")" it jumps back to the start. If the character reached is not the matching bracket, the
    ''' status label says so. The caret stays wherever the jump left it.
    ''' </summary>
    Public Sub findBrak_Net(ByRef ec As EditControl, ByRef stat As ToolStripStatusLabel)

        If (ec.GetCurrentCharacter = "(" Or ec.GetCurrentCharacter = ")") Then
            If ec.GetCurrentCharacter = "(" Then
                ec.JumpToIndentBlockEnd()
                If Not ec.GetCurrentCharacter = ")" Then
                    If Not stat Is Nothing Then
                        stat.Text = "No matching bracket found"
                    End If
                End If
            Else
                If ec.GetCurrentCharacter = ")" Then
                    ec.JumpToIndentBlockStart()
                    If Not ec.GetCurrentCharacter = "(" Then
                        If Not stat Is Nothing Then
                            stat.Text = "No matching bracket found"
                        End If
                    Else
                    End If
                End If
            End If
        Else
            If Not stat Is Nothing Then
                stat.Text = "To use this function, position the cursor before a bracket"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects from the bracket under the caret to its matching bracket, both brackets included.
    ''' SetSelection takes (column, line, column, line), and the +1 on the end column takes in the
    ''' closing bracket.
    ''' </summary>
    Public Sub HighlightBrackText(ByRef ec As EditControl, ByRef stat As ToolStripStatusLabel)

        If (ec.GetCurrentCharacter = "(" Or ec.GetCurrentCharacter = ")") Then
            Dim endline, endcolumn As Integer
            If ec.GetCurrentCharacter = "(" Then
                endline = ec.CurrentLine
                endcolumn = ec.CurrentColumn
                ec.JumpToIndentBlockEnd()
                If Not ec.GetCurrentCharacter = ")" Then
                    stat.Text = "No matching bracket found"
                    Exit Sub
                Else
                    ec.SetSelection(endcolumn, endline, ec.CurrentColumn + 1, ec.CurrentLine)
                End If
            End If
            If ec.GetCurrentCharacter = ")" Then
                endline = ec.CurrentLine
                endcolumn = ec.CurrentColumn
                ec.JumpToIndentBlockStart()
                If Not ec.GetCurrentCharacter = "(" Then
                    stat.Text = "No matching bracket found"
                Else
                    ec.SetSelection(ec.CurrentColumn, ec.CurrentLine, endcolumn + 1, endline)
                End If
            End If
        Else
            stat.Text = "To use this function, position the cursor before a bracket"
        End If

    End Sub

    ''' <summary>
    ''' Uses the EditControl's indent block jumps to find the surrounding brackets. cellx and cellx2
    ''' hold lines, and celly and celly2 hold columns. If both jumps land on the same position, the
    ''' caret is not inside a bracket pair and nothing is selected. Otherwise the selection starts
    ''' one column after the opening position.
    ''' </summary>
    Public Sub HighlightWithinBrackets(ByRef ec As EditControl, ByRef stat As ToolStripStatusLabel)

        Try
            Dim cellx, celly As Integer
            ec.JumpToIndentBlockStart()
            cellx = ec.CurrentLine
            celly = ec.CurrentColumn
            ec.JumpToIndentBlockEnd()
            Dim cellx2, celly2 As Integer
            cellx2 = ec.CurrentLine
            celly2 = ec.CurrentColumn
            If cellx = cellx2 And celly = celly2 Then
                If Not stat Is Nothing Then
                    stat.Text = "Cursor is not between brackets"
                End If
                Exit Sub
            End If
            ec.SetSelection(celly + 1, cellx, celly2, cellx2)
            If Not stat Is Nothing Then
                ' The count is the number of characters in the selection.
                stat.Text = Len(ec.SelectedText) & " bytes selected"
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Older formatter. It splits the chosen SQL into statements with edit_splitsql, formats each
    ''' one with format_sql, and rebuilds the editor text as the text before, the formatted SQL,
    ''' then the text after. A statement that gives an error keeps its original text, and the last
    ''' error message is shown.
    ''' </summary>
    Public Sub edit_format_old(ByVal db As AQTDatabase, ByVal ec As EditControl)
        On Error GoTo err_handler
        Dim sqlt, sqlth, cerr As String
        Dim w() As String
        Dim wc, index As Short
        Dim temp, beforetext, aftertext As String
        Dim get_sql_text_partial As Boolean
        abort = False
        sqlt = GetSQLText_Net(ec, get_sql_text_partial)
        GetTextBeforeAfter_Net(ec, beforetext, aftertext)
        sqlt = Replace(sqlt, Chr(160), " ")

        edit_splitsql(db, sqlt)
        If words_count = 0 Then
            Exit Sub
        End If
        wc = words_count
        ReDim w(wc)
        init_array(w)
        For index = 1 To wc
            w(index) = clean_text_start(words(index))
        Next

        For index = 1 To wc
            temp = format_sql(db, w(index), cerr, False, False)
            If cerr = "" Then
                w(index) = temp
            End If
            ' With more than one statement, each formatted statement gets a semicolon back, since
            ' splitting on ";" removed them.
            If wc > 1 Then
                w(index) = w(index) & ";"
            End If
            sqlth = concat(sqlth, w(index), vbCrLf)
            Application.DoEvents()
        Next
        ' A single statement keeps its closing semicolon. For example, "select 1;" whose formatted
        ' form lost the ";" gets it back.
        If wc = 1 And strRight(Trim(sqlt), 1) = ";" And strRight(Trim(sqlth), 1) <> ";" Then
            sqlth = sqlth + ";"
        End If

        ec.Text = beforetext & sqlth & vbCrLf & aftertext.TrimEnd

        ec.MoveToBeginning()
        If cerr <> "" Then
            MsgBox(cerr)
        End If

        Exit Sub

err_handler:
        err_msg_simple("menformat", Err.Description)
    End Sub

    ''' <summary>
    ''' Splits the selection or whole text into statements with splitup_sql_ec, using the database's
    ''' statement delimiter option. For each statement, the leading comments from get_start_comments
    ''' are kept, and the rest goes through remove_comments, clean_text and format_sql. Statements
    ''' are joined with semicolons and blank lines, and the result replaces the selection or the
    ''' whole text.
    ''' </summary>
    Public Sub edit_format(ByVal db As AQTDatabase, ByVal ec As EditControl, _
            Optional ByVal rewrite As Boolean = False, _
            Optional ByVal showallcols As Boolean = False)

        On Error GoTo err_handler
        Dim sqlth, cerr As String
        Dim rows_returned As Boolean
        Dim col As Collection

        abort = False

        Dim sqlt As String = ""
        col = splitup_sql_ec(db, ec, opt.semidelim(db), rows_returned, cerr)

        If col.Count = 0 Then
            Exit Sub
        End If

        'check if just single line (highlighted or not highlighted)
        'and whether it has a semicolon at the end
        'with single statements of AQT comments we keep the semicolon
        If ec.SelectedText <> "" Then
            ' Only the last 20 characters are checked for a closing semicolon. For example, a text
            ' ending "from t;  " counts as closed once cleaned and trimmed.
            sqlt = Right(ec.SelectedText, 20)
        Else
            sqlt = Right(ec.Text, 20)
        End If

        Dim this_line_closed = clean_text(sqlt, 200).Trim.EndsWith(";")

        Dim Counter As Integer = 0
        Dim sqlth2, SQLtext, sqlthOutput As String
        Dim sep As String
        Dim counts = col.Count

        For index As Integer = 1 To counts
            Dim sql As String = col.Item(index).ToString
            Counter += 1

            sqlth2 = get_start_comments(db, sql)
            sqlt = remove_comments(sql)
            sqlth = format_sql(db, clean_text(sqlt), cerr, rewrite, showallcols)

            ' Statements are separated by a blank line by default. A statement that is only
            ' comments is followed by a single line break.
            sep = vbCrLf & vbCrLf
            If cerr = "" Then
                If sqlth2 = "" Or sqlth = "" Then
                    SQLtext = sqlth2 & sqlth
                Else
                    SQLtext = sqlth2 & vbCrLf & sqlth
                End If
                If sqlth = "" And sqlth2 <> "" Then
                    sep = vbCrLf
                End If
            Else
                ' If formatting fails, the raw statement is used as it stands, comments included.
                SQLtext = sql
            End If
            ' Every statement except the last gets a semicolon, unless isaqtcomm reports it; the
            ' last gets one only if the original text ended with one. So if the splitter returns
            ' two statements for "a;b", the output is "a;" then a blank line then "b", and "a;b;"
            ' also gets a final ";".
            If Counter < col.Count Then
                If Not isaqtcomm(SQLtext) Then
                    SQLtext = SQLtext & ";"
                End If
            End If

            sqlthOutput = sqlthOutput & SQLtext
            If index < col.Count Then
                sqlthOutput = sqlthOutput & sep
            End If
            Application.DoEvents()
        Next

        If this_line_closed Then
            sqlthOutput += ";"
        End If
        If ec.SelectedText <> "" Then
            ec.SelectedText = sqlthOutput
        Else
            ec.Text = sqlthOutput
        End If

        ec.MoveToBeginning()
        If cerr <> "" Then
            MsgBox(cerr)
        End If

        Exit Sub

err_handler:
        err_msg_simple("menformat", Err.Description)
    End Sub

    ''' <summary>
    ''' Same splitting, comment handling and semicolon rules as edit_format, but each statement is
    ''' passed through clean_text3 instead of format_sql, and statements are joined with single
    ''' CRLFs through concat. There is no fallback to the original text here.
    ''' </summary>
    Public Sub edit_unformat(ByVal db As AQTDatabase, ByVal ec As EditControl)
        On Error GoTo err_handler
        Dim sqlth2, sqlth, SQLtext, sqlthOutput, cerr As String
        Dim rows_returned As Boolean
        Dim col As Collection

        Dim sqlt As String = ""
        col = splitup_sql_ec(db, ec, opt.semidelim(db), rows_returned, cerr)

        If col.Count = 0 Then
            Exit Sub
        End If

        'check if just single line (highlighted or not highlighted)
        'and whether it has a semicolon at the end
        'with single statements of AQT comments we keep the semicolon
        If ec.SelectedText <> "" Then
            sqlt = Right(ec.SelectedText, 20)
        Else
            sqlt = Right(ec.Text, 20)
        End If

        Dim this_line_closed = clean_text(sqlt, 200).Trim.EndsWith(";")

        Dim Counter As Integer = 0
        Dim sep As String
        Dim counts = col.Count

        For index As Integer = 1 To counts
            Dim sql As String = col.Item(index).ToString
            Counter += 1

            sqlth2 = get_start_comments(db, sql)
            sqlt = remove_comments(sql)
            sqlth = clean_text3(sqlt)
            If sqlth2 = "" Or sqlth = "" Then
                SQLtext = sqlth2 & sqlth
            Else
                SQLtext = sqlth2 & vbCrLf & sqlth
            End If
            If Counter < col.Count Then
                If Not isaqtcomm(SQLtext) Then
                    SQLtext = SQLtext & ";"
                End If
            End If
            sqlthOutput = concat(sqlthOutput, SQLtext, vbCrLf)
            Application.DoEvents()
        Next

        If this_line_closed Then
            sqlthOutput += ";"
        End If
        If ec.SelectedText <> "" Then
            ec.SelectedText = sqlthOutput
        Else
            ec.Text = sqlthOutput
        End If

        ec.MoveToBeginning()

        Exit Sub

err_handler:
        err_msg_simple("menformat", Err.Description)
    End Sub

    ''' <summary>
    ''' Older unformatter built on edit_splitsql and the shared words array. It rebuilds the editor
    ''' text as the text before, the processed SQL, then the text after.
    ''' </summary>
    Private Sub edit_unformat_old(ByVal db As AQTDatabase, ByVal ec As EditControl)
        On Error GoTo err_handler2

        Dim sqlt, sqlth As String
        Dim wc As Short
        Dim word_count As Short
        Dim temp1, temp2 As String
        Dim get_sql_text_partial As Boolean
        Dim index As Short

        abort = False
        sqlt = GetSQLText_Net(ec, get_sql_text_partial)
        sqlt = Replace(sqlt, Chr(160), " ")
        GetTextBeforeAfter_Net(ec, temp1, temp2)
        word_count = edit_splitsql(db, sqlt)
        wc = words_count
        For index = 1 To wc
            words(index) = clean_text3(words(index))
            If words_count > 1 Then
                words(index) = words(index) & ";"
            End If
            sqlth = concat(sqlth, words(index), vbCrLf)
        Next

        If words_count = 1 And strRight(Trim(sqlt), 1) = ";" And strRight(Trim(sqlth), 1) <> ";" Then
            sqlth = sqlth + ";"
        End If

        ec.Text = temp1 & sqlth & vbCrLf & temp2.TrimEnd

' Reached both by falling through after success and, through err_handler2, after an error, so the
' caret is reset to the start on both paths.
err_handler:
        ec.MoveToBeginning()
        Exit Sub

err_handler2:
        err_msg_simple("menunformat", Err.Description)
        GoTo err_handler
    End Sub

    ''' <summary>
    ''' Passes sqlline ByRef through tidy_sql, so the caller's string is replaced by the tidied
    ''' version. It then fills the module-level words and words_count. With a semicolon present, the
    ''' text is split on ";" into at most 1000 pieces; otherwise the whole text is a single entry.
    ''' The return value is tidy_sql's error status.
    ''' </summary>
    Private Function edit_splitsql(ByVal db As AQTDatabase, ByRef sqlline As String) As Short
        Dim error_status As Short

        'we are expecting to find just one sql line here
        'but in case there are more than one, let's separate them out, e.g. a keyword could appear twice once after a semicolon
        sqlline = tidy_sql(sqlline, ";", db, error_status)

        If InStr(sqlline, ";") > 0 Then
            Dim a As String = Trim(sqlline)
            words_count = splitup_line_simple(a, ";", 1000, words, True, False, True, False, "", False, False)
            ' An empty piece left by a closing semicolon is not counted. For example, "a;b;"
            ' splits into a, b and an empty piece, and words_count becomes 2.
            If words_count > 1 Then
                If Len(Trim(clean_text(words(words_count), 200))) = 0 Then
                    words_count -= 1
                End If
            End If
        Else
            words_count = 1
            words(1) = sqlline
        End If

        Return error_status

    End Function

    ''' <summary>
    ''' Wraps every line of the selection or whole text to the configured width with wrapline. The
    ''' abort controls are enabled while it runs and disabled on every exit path except the
    ''' too-large check.
    ''' </summary>
    Private Sub menwrap60_Click(ByVal db As AQTDatabase, ByVal ec As EditControl, ByVal stat As ToolStripStatusLabel, _
            ByVal comabort As Button, ByVal abortbutton As ToolStripButton)

        On Error GoTo err_handler3
        Dim sqlt, sqlth, sqlleft As String
        Dim index As Integer
        Dim slines() As String
        Dim slinesCount As Long
        Dim i As Integer = 0
        Dim startcount As Long
        Dim wraplimit As Integer
        Dim beforetext, aftertext As String
        Dim str As String = ""
        Dim get_sql_text_partial As Boolean

        If Not (stat Is Nothing) Then
            stat.Text = "Parsing SQL - please wait"
        End If
        abort = False
        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = True
        End If
        If Not comabort Is Nothing Then
            comabort.Enabled = True
        End If

        wraplimit = opt.WrapLimit.value
        ' Widths outside 20 to 1000 fall back to 60.
        If wraplimit < 20 Or wraplimit > 1000 Then
            wraplimit = 60
        End If

        ' Tabs become single spaces because wrapline measures width in characters.
        sqlt = Replace(GetSQLText_Net(ec, get_sql_text_partial), vbTab, " ")
        GetTextBeforeAfter_Net(ec, beforetext, aftertext)
        ' The line count is passed to splitup_line_simple through CShort, which cannot go above
        ' 32767, so larger texts are refused here.
        slinesCount = count_char_int(sqlt, vbLf) + 1
        If slinesCount > 32760 Then
            MsgBox("SQL text too large for this function")
            Exit Sub
        End If

        ReDim slines(slinesCount)
        i = splitup_line_simple(sqlt, vbLf, CShort(slinesCount), slines, False, False, False, False, "", False, False)
        If i = 0 Then
            Exit Sub
        End If

        If Not (stat Is Nothing) Then
            stat.Text = "Wrapping SQL - please wait"
        End If
        sqlth = ""
        startcount = 1
        For index = 1 To i
            ' A CR left over from CRLF line breaks and any trailing spaces are removed before
            ' wrapping.
            slines(index) = remove_last_char(slines(index), vbCr)
            slines(index) = RTrim(slines(index))

            ' wrapline joins its pieces with LF; each wrapped source line then ends with CRLF.
            sqlleft = wrapline(db, slines(index), wraplimit) + vbCrLf

            addstring(sqlth, sqlleft, startcount)
            ' The abort flag is checked after each line. Aborting skips writing the text and the
            ' status message, and only disables the abort controls.
            If abort Then
                GoTo err_handler2
            End If
            DoEvents()
        Next
        ' startcount is the next write position, so Left(sqlth, startcount - 1) keeps only the
        ' text that was written.
        If startcount > 1 Then
            sqlth = Left(sqlth, startcount - 1)
        Else
            sqlth = ""
        End If
        ec.Text = beforetext & sqlth & aftertext
        ec.MoveToBeginning()

' Reached by falling through after success, and through Resume after an error, so the status
' update and the disabling of the controls happen on both paths.
err_handler:
        If Not (stat Is Nothing) Then
            If str <> "" Then
                stat.Text = str
            Else
                stat.Text = "SQL Wrapped"
            End If
        End If
err_handler2:
        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = False
        End If
        If Not comabort Is Nothing Then
            comabort.Enabled = False
        End If
        Exit Sub


err_handler3:
        err_msg_simple("menwrap60", Err)
        Resume err_handler

    End Sub

    ''' <summary>
    ''' Splits a line into pieces of at most wraplimit characters. Each break goes after the last
    ''' space or comma within the first wraplimit characters that is outside single quotes, double
    ''' quotes and the database's identifier delimiters. If the line starts with "--", every piece
    ''' is given that prefix so it stays a comment. Pieces are joined with LF and the final LF is
    ''' removed.
    ''' </summary>
    Public Function wrapline(ByVal db As AQTDatabase, ByVal inline As String, _
            ByVal wraplimit As Integer) As String
        On Error GoTo err_handler
        Dim i As Integer
        Dim wrappos As Long
        Dim char1 As String
        Dim isQuoted1, isQuoted2, isQuoted3 As Boolean
        Dim cont As Boolean
        Dim linecontinues As Boolean
        Dim str, lines, linecomm As String

        linecomm = "--"
        cont = False
        lines = ""
        linecontinues = Left(inline, 2) = linecomm

        Do While Not cont
            'check limit first so as not to slow down processing
            If Len(inline) <= wraplimit Then
                If linecontinues Then
                    If Left(inline, 2) <> linecomm Then
                        inline = linecomm & inline
                    End If
                End If
                lines = lines & inline & vbLf
                cont = True
            Else
                'deal with long strings
                isQuoted1 = False
                isQuoted2 = False
                isQuoted3 = False
                wrappos = 0
                ' The quote states restart for each piece, and only the first wraplimit characters
                ' are scanned.
                For i = 1 To wraplimit
                    char1 = Mid(inline, i, 1)
                    Select Case char1
                        Case "'"
                            isQuoted1 = Not isQuoted1
                        Case """"
                            isQuoted2 = Not isQuoted2
                        Case " ", ","
                            If Not isQuoted1 And Not isQuoted2 And Not isQuoted3 Then
                                wrappos = i
                            End If
                        Case db.dbms_char_left
                            isQuoted3 = True
                        Case db.dbms_char_right
                            isQuoted3 = False
                    End Select
                Next

                ' When no break point exists, the whole remainder is output as one piece, even if
                ' it is longer than the limit, and the loop ends.
                If wrappos = 0 Then
                    str = inline
                    cont = True
                Else
                    str = Left(inline, wrappos)
                    inline = Mid(inline, wrappos + 1)
                End If
                If linecontinues Then
                    If Left(str, 2) <> linecomm Then
                        str = linecomm & str
                    End If
                End If
                lines = lines & str & vbLf
            End If
        Loop

        Return remove_last_char(lines, vbLf)

' On error the pieces built so far are returned.
err_handler:
        err_msg_simple("wrapline", Err)
        Return lines
    End Function

    ''' <summary>
    ''' Replaces the listed character codes throughout the whole text with a plain space, single
    ''' quote or double quote, and "¬_" with "_". The whole text is then written back.
    ''' </summary>
    Sub edit_repl_invalid(ByVal ec As EditControl)

        Try
            Dim temp As String = ec.Text
            temp = Replace(temp, Chr(160), " ")
            temp = Replace(temp, Chr(145), "'")
            temp = Replace(temp, Chr(146), "'")
            temp = Replace(temp, Chr(147), """")
            temp = Replace(temp, Chr(148), """")
            temp = Replace(temp, "¬_", "_")
            ec.Text = temp

        Catch ex As Exception
            err_msg_simple("edit_repl_invalid", ex.Message)

        End Try

    End Sub

    Private Sub edit_copy_rtf(ByVal ec As EditControl, ByRef stat As ToolStripStatusLabel)
        Dim temp As String
        Try
            If Not ec.SelectedText = "" Then
                temp = ec.SelectedText

                ' A selection made backwards has Start after End, so the two are ordered before
                ' GetTextAsRTF is called.
                If ec.Selection.Start < ec.Selection.End Then
                    Clipboard.SetText(ec.GetTextAsRTF(ec.Selection.Start, ec.Selection.End), TextDataFormat.Rtf)
                Else
                    Clipboard.SetText(ec.GetTextAsRTF(ec.Selection.End, ec.Selection.Start), TextDataFormat.Rtf)
                End If
            Else
                temp = ec.Text
                Clipboard.SetText(ec.GetTextAsRTF, TextDataFormat.Rtf)
            End If
            If Not stat Is Nothing Then
                ' The count reported is the length of the plain text, not of the RTF placed on the
                ' clipboard.
                stat.Text = format_word("byte", Len(temp)) & " copied"
            End If
        Catch ex As Exception
            err_msg_simple("edit_copy_rtf", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Sets the font of every format in the editor's language configuration to the editor's own
    ''' font name, size and style. Only the font is changed. An error, such as a language that is
    ''' not a ConfigLanguage, is reported through err_msg_simple.
    ''' </summary>
    Public Sub Edit_Align_Text(ByRef ec As EditControl)
        Try
            Dim configLang As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage = CType(ec.Language, Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage)
            Dim x As Int32
            Dim format As Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format
            For x = 0 To configLang.Count - 1
                format = CType(configLang(x), Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format)
                format.Font = New Font(ec.Font.Name, ec.Font.Size, ec.Font.Style)
            Next
        Catch ex As Exception
            err_msg_simple("ModEdit > Edit_Align_Text", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the caret position as "line Y col X" in the status label. Str puts a leading space
    ''' before positive numbers. The count of selected characters is added when there is a
    ''' selection, and, when requested, the code of the character at the caret in decimal and hex;
    ''' "A" shows as "ascii=65 (41)". Exceptions are ignored.
    ''' </summary>
    Public Sub CursorPositionChanged(ByVal ec As EditControl, ByRef stat As ToolStripStatusLabel, ByVal show_hex_value As Boolean)

        Try
            Dim y As Integer = ec.CurrentPosition.Y
            Dim x As Integer = ec.CurrentPosition.X
            stat.Text = "line " & Str(y) & " col " & Str(x)
            If ec.SelectedText.Length > 0 Then
                stat.Text = stat.Text & " (" & format_word("byte", ec.SelectedText.Length) & " selected)"
            End If
            If show_hex_value Then
                Dim temp As String = ec.CurrentLineText
                ' X is used as a 1-based column into the current line's text.
                Dim s As String = Mid(temp, x, 1)
                Dim i As Integer = AscW(s)
                If s <> "" Then
                    stat.Text = stat.Text & " ascii=" & CStr(i) & " (" & Hex(i) & ")"
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing whatever the arguments.
    ''' </summary>
    Public Function get_sql_text_unused( _
            ByVal ec As EditControl, ByVal db As AQTDatabase, _
            ByRef get_all As Boolean, ByRef remove_comments As Boolean) As Collection

        Return Nothing

    End Function

    ''' <summary>
    ''' Configures a freshly created editor. It applies the SQL or XML language, adds INNER as a
    ''' keyword, registers the Column and Table formats, and applies fonts and colours, tab
    ''' settings, line numbers, display options and tab stops. status records the last step reached,
    ''' so an error message shows how far setup got.
    ''' </summary>
    Public Sub init_ec(ByRef ec As EditControl, Optional ByRef simplestyle As Boolean = True, Optional ByVal db As AQTDatabase = Nothing, Optional ByVal xmlmode As Boolean = False)

        Dim status As Short = 0
        Dim ISnippetFormat1 As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat
        Dim ISnippetFormatY As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat
        Dim mystyle As String
        Dim tabs As Collection

        Try
            With ec

                ' A failure to apply the language configuration is caught, and setup continues
                ' with whatever configuration the control already has.
                Try
                    If xmlmode Then
                        ec.ApplyConfiguration(KnownLanguages.XML)
                    Else
                        ec.ApplyConfiguration(KnownLanguages.SQL)
                    End If
                Catch ex As Exception
                    'an error occurs here if not online? so trap and resume
                    Exit Try
                End Try
                status = 1

                Dim INNER As New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem("INNER", "", Syncfusion.Windows.Forms.Edit.Enums.FormatType.Keyword, False)

                ec.Language.Lexems.Add(INNER)
                Dim iformat = ec.Language.Item(SQL_SYNTAX_TEXT)
                ISnippetFormat1 = ec.Language.Item(SQL_SYNTAX_COLUMN)
                ' The Column and Table formats are added using the Text format as their template,
                ' so they start out looking like plain text.
                ISnippetFormat1 = ec.Language.Add(SQL_SYNTAX_COLUMN, iformat)
                ISnippetFormatY = ec.Language.Item(SQL_SYNTAX_TABLE)
                ISnippetFormatY = ec.Language.Add(SQL_SYNTAX_TABLE, iformat)

                status = 2
                Call init_ec_FontColours(ec, sql_fontname, sql_fontsize, sql_fontbold, db)
                status = 3
                With ec

                    .WordWrap = True
                    .UseTabs = Not opt.SQL_UseTabs.value
                    status = 4
                    ' A tab size of 0 from the options becomes 1.
                    If opt.SQL_TabSize(db) = 0 Then
                        .TabSize = 1
                    Else
                        .TabSize = opt.SQL_TabSize(db)
                    End If
                    .AutoIndentMode = opt.SQL_AutoIndent(db)
                    status = 5
                    ' Line numbers are shown only when the global option is on and the editor is
                    ' not in simple style.
                    If optsql_linenumbers And Not simplestyle Then
                        ec.ShowLineNumbers = True
                    Else
                        ec.ShowLineNumbers = False
                    End If
                    .ShowVerticalSplitters = False
                    .ShowHorizontalSplitters = False
                    .SaveOnClose = False
                    .MarkLineWrapping = False
                    .MarkWrappedLines = False
                    .ContextMenuEnabled = False

                    .StatusBarSettings.StatusPanel.Visible = True
                    .RenderRightToLeft = False
                    .EnableRTL = False
                    ' 19-Apr-2019 found that setting this to be true causes a null error later in the processing
                    .EnableMD5 = False
                    .ContextChoiceBackColor = Color.White

                    .ShowSelectionMargin = True
                    .SavedLinesMarkingLineColor = Color.Orange
                    .FlushUndoRedoOnSave = False
                    .GroupUndo = False
                End With
                Call ec_set_currentlinecolor(ec)

                Dim i As Integer = 0
                status = 6
                mystyle = opt.SQL_TabStops.value
                ' Tab stops are used only when a tab stop list is set and the SQL_UseTabs option
                ' is off. At most 5 entries are read. A non-numeric entry leaves its slot
                ' unchanged but still uses it up, so "4,8,x,16" sets slots 0, 1 and 3.
                If mystyle <> "" And Not opt.SQL_UseTabs.value Then

                    ec.UseTabStops = True
                    tabs = splitup_line_coll(mystyle, ",")
                    status = 7
                    For Each s As String In tabs
                        If IsNumeric(s) Then
                            ec.TabStopsArray(i) = CInt(s)
                        End If
                        i += 1
                        If i >= 5 Then
                            Exit For
                        End If
                    Next

                Else
                    ec.UseTabStops = False
                End If

            End With
        Catch ex As Exception
            err_msg_simple("init_ec: ", ex.Message, status.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the editor content to temp.sql in the default directory, overwriting any earlier copy.
    ''' Errors are ignored.
    ''' </summary>
    Friend Sub edit_reset_changed(ByVal ec As EditControl)
        Try
            Dim fname As String = opt.defdir.value & "\temp.sql"

            Dim fs As New FileStream(fname, FileMode.Create)
            ec.SaveToStream(fs)
            fs.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties the editor. For texts longer than 10000 characters it loads an empty file, created
    ''' in the temp directory the first time, with SaveOnClose turned off. Shorter texts are cleared
    ''' by assigning an empty string, and any failure falls back to that same assignment.
    ''' </summary>
    Friend Sub edit_clear_text(ByVal ec As EditControl)
        Try
            Dim fname As String = wintempdir + "aqt" + ".sql"
            If Not fileexists(fname) Then
                save_to_file(fname, "")
            End If
            If ec.Text.Length > 10000 Then
                ec.LoadFile(fname)
                ec.SaveOnClose = False
            Else
                ec.Text = ""
            End If
        Catch ex As Exception
            ec.Text = ""
        End Try

    End Sub


End Module
