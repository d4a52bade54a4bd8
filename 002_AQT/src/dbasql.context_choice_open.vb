' Drives SQL intellisense for the editor control ec. Before the popup opens, the character just
' left of the cursor, the preceding word and the nearest earlier clause keyword pick a
' ShowContextType. When the popup opens, that value picks the routine that fills the list, and the
' popup is then colored and sized. The two event handlers share form fields such as ContextType,
' so BeforeOpen must settle ContextType before ContextChoiceOpen reads it, and a ContextType of
' None cancels the popup. GetKeyWord finds the clause keyword, and SetConfigLexem registers a
' lexeme that drops the context list when typed.
Imports Syncfusion

Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Classifies the cursor context into ContextType by testing, in order, comma, open
    ''' parenthesis, space, period, slash (DB2/400 only) and equals before the cursor. Each branch
    ''' exits as soon as it decides. errPos records the last checkpoint reached so the error message
    ''' can say where a failure happened.
    ''' </summary>
    Private Sub ec_ContextChoiceBeforeOpen(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ec.ContextChoiceBeforeOpen
        Dim lexem As Syncfusion.Windows.Forms.Edit.Interfaces.ILexem
        Dim txt As String
        Dim pos As Integer
        Dim pos2 As Integer
        Dim prevchar As String
        Dim ukey As String = ""
        Dim errPos As Integer = 0
        Try
            If UseIntellisense = False Then
                e.Cancel = True
                Exit Sub
            End If
            ' Clears a leftover status note such as the one the equals branch below writes, so it
            ' only shows until the next popup attempt.
            If statsql.Text.StartsWith("Note") Then statsql.Text = ""
            If doing_manual_context_open = True Then
                ' On a manual open the ContextType already set is kept and only Schema goes on to
                ' be re-derived; the Finally block still cancels if that kept value is None.
                If ContextType <> ShowContextType.Schema Then Return
            Else
                ' With columns, tables and values all switched off for this connection, no
                ' automatic list could show anything, so the popup is cancelled.
                If opt.Intellisense_ShowColumns.value = False And opt.Intellisense_ShowTables.value = False And opt.Intellisense_ShowVals(db) = False Then
                    e.Cancel = True
                    Exit Sub
                End If
                errPos = 1
                If ContextUserList.Length > 0 Then Exit Sub ' user sent a list/dropdown in their help file
            End If

            errPos = 4
            pos = 0
            If ec.GetRealCursorPosition.Line < 2 Or ec.Text.Contains(vbCrLf) Then
                'if current line < 2 then the cursor_offset doesn't factor in the current line
                pos = ec.GetRealCursorPosition.Offset
                errPos = 5
            Else
                'if current line >= 2 then  the cursor_offset factors in the current line
                pos = ec.GetRealCursorPosition.Offset - (ec.GetRealCursorPosition.Line - 1)
                errPos = 6
            End If
            ' Treating X as a 1-based column, X=5 reads index 3, the character immediately left of
            ' the cursor; at column 1 there is none.
            If ec.CurrentPosition.X < 2 Then prevchar = "" Else prevchar = ec.CurrentLineText.Substring(ec.CurrentPosition.X - 2, 1)
            errPos = 7
            txt = ec.Text
            If prevchar = vbTab Then
                'tab pressed
                If opt.Intellisense_ShowKeywordsOnTab.value = False Then
                    ContextType = ShowContextType.None
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' pos2 is passed along with pos; the FROM branch later steps back from pos2 - 1 to
            ' read the word before this one.
            ContextPrevWord = AQT.ModString.prevword(txt, pos, pos2, True).Trim
            ukey = AQTUcase(ContextPrevWord, True)

            errPos = 8
            ' From here txt is only the text before the cursor, so the keyword searches below
            ' never see what follows. An out-of-range pos gives empty text and an early exit.
            If pos >= 0 And pos <= ec.Text.Length Then txt = ec.Text.Substring(0, pos) Else txt = ""
            errPos = 9
            If txt.Length < 1 Then Exit Sub

            EnquoteName = False
            ' A space typed after a word ending in a comma, as in "SELECT a, ", is handled like
            ' the comma itself.
            If prevchar = " " And strRight(ukey, 1) = "," Then
                prevchar = ","
            End If

            errPos = 10
            ' IIf evaluates both branches, so LexemBeforeDropper is read twice; lexem becomes
            ' Nothing whenever that value is not an ILexem.
            lexem = IIf(TypeOf ec.ContextChoiceController.LexemBeforeDropper Is Syncfusion.Windows.Forms.Edit.Interfaces.ILexem, _
                        ec.ContextChoiceController.LexemBeforeDropper, _
                        Nothing)

            ' Without a lexem, only two results are possible: Keyword after a tab with that option
            ' on, or BlankSQL when the whole editor is empty; anything else ends as None and is
            ' cancelled.
            If lexem Is Nothing Then
                ContextType = ShowContextType.None
                If prevchar = vbTab Then
                    If opt.Intellisense_ShowKeywordsOnTab.value Then ContextType = ShowContextType.Keyword
                    Exit Sub
                Else
                    ' some people like to autoload lists of databases and tables on connect
                    ' then to see column names, get them to type a period
                    ' they do not want the autoload list to get in the way
                    ' so we will not support autoloading list of databases or tables
                    If ec.Text.Trim = "" Then
                        ContextType = ShowContextType.BlankSQL
                    End If
                    Exit Sub
                End If
            End If
            ' The nearest preceding keyword decides what a comma continues. For example, "SELECT
            ' a, b FROM t, " finds FROM and offers schemas, while "SELECT a, " offers columns.
            If prevchar = "," Then ' tricky here because comma could be one of many things
                Select Case AQTUcase(GetKeyWord(txt, pos), True)
                    Case "SELECT" : ContextType = ShowContextType.Column
                    Case "BY" : ContextType = ShowContextType.Column ' could be SELECT GROUP BY ORDER BY
                    Case "SET" : ContextType = ShowContextType.Column
                    Case "FROM" : ContextType = ShowContextType.Schema ' from a,b,c join d
                    Case "INTO" : ContextType = ShowContextType.Column
                    Case "ORDER BY" : ContextType = ShowContextType.Column
                    Case "GROUP BY" : ContextType = ShowContextType.Column
                    Case Else : ContextType = ShowContextType.None
                End Select
                If ContextType = ShowContextType.None Then e.Cancel = True
                Exit Sub
            End If

            errPos = 11
            ' ===========================================================================
            If prevchar = "(" Then
                Select Case AQTUcase(GetKeyWord(txt, pos), True)
                    Case "SELECT" : ContextType = ShowContextType.Column
                    Case "WHERE" : ContextType = ShowContextType.WhereDialog
                    Case "AND" : ContextType = ShowContextType.WhereDialog
                    Case "INTO" : ContextType = ShowContextType.Column
                    Case "OR" : ContextType = ShowContextType.WhereDialog
                    Case Else : ContextType = ShowContextType.None
                End Select
                If ContextType = ShowContextType.None Then e.Cancel = True
                Exit Sub
            End If
            ' ===========================================================================

            errPos = 12
            ' ukey is the word just before the space, so "SELECT " offers columns, or AfterSelect2
            ' (* and * FROM) when nothing follows the cursor on that line.
            If prevchar = " " Then ' new thinking here 2010-07-05
                ' space was used at end of an incomplete clause
                Select Case ukey
                    Case "SELECT"
                        ContextType = ShowContextType.Column
                        If Mid(ec.CurrentLineText, ec.CurrentPosition.X).Trim = "" Then ContextType = ShowContextType.AfterSelect2
                    Case "BY" : ContextType = ShowContextType.Column
                    Case "SET" : ContextType = ShowContextType.Column
                    Case "WHERE" : ContextType = ShowContextType.WhereDialog
                    Case "ON" : ContextType = ShowContextType.WhereDialog ' this could be improved
                    Case "FROM" : ContextType = ShowContextType.Schema ' could be a database or schema here
                    Case "AND" : ContextType = ShowContextType.WhereDialog
                    Case "OR" : ContextType = ShowContextType.WhereDialog
                    Case "UPDATE" : ContextType = ShowContextType.Schema
                    Case "INTO" : ContextType = ShowContextType.Schema
                    Case "JOIN" : ContextType = ShowContextType.Schema
                    Case "ORDER", "GROUP"
                        ' ORDER or GROUP is the start of "ORDER BY" or "GROUP BY"
                        ContextType = ShowContextType.OrderGroup
                    ' ContextType is set to None first so that any inner case that finds no match
                    ' leaves the popup cancelled.
                    Case Else : ContextType = ShowContextType.None
                        Dim kw As String = GetKeyWord(txt, pos).ToUpper
                        Select Case kw
                            Case "FROM"
                                ' For "FROM orders " the word before the space is a table, so
                                ' WHERE, ORDER BY and GROUP BY are offered. For "FROM orders o "
                                ' the alias fails that test and the word before it, ORDERS, is
                                ' checked instead.
                                If IsTableName(ukey) Then
                                    ContextType = ShowContextType.AfterTable ' this case was missed - you had space after table name
                                Else
                                    Dim pos_of_prevword As Integer = pos2 - 1
                                    Dim prevword2 As String = AQTUcase(AQT.ModString.prevword(txt, pos_of_prevword, 0, True).Trim, True)
                                    If IsTableName(prevword2) Then
                                        ContextType = ShowContextType.AfterTable ' this case was missed - you had space after table name
                                    End If
                                End If
                            Case "UPDATE"
                                If IsTableName(ukey) Then
                                    ContextType = ShowContextType.AfterTableU
                                End If
                            Case "select".ToUpper ' we are in the middle of a select statement
                                ContextType = ShowContextType.AfterSelect
                                ' Stays quiet when the next word after the cursor starts with a
                                ' comma or is FROM, since the select list already continues there.
                                Dim space As String = AQT.ModString.get_next_word(ec.Text, pos)
                                If space.StartsWith(",") Or space.ToLower = "from" Then
                                    ContextType = ShowContextType.None
                                End If

                            Case "ORDER BY"
                                ContextType = ShowContextType.AscDesc
                        End Select

                End Select
                If ContextType = ShowContextType.None Then e.Cancel = True
                Exit Sub
            End If

            errPos = 13
            ' A period after FROM, UPDATE, INTO or JOIN is read as a schema qualifier, so tables
            ' follow. Elsewhere it is read as an alias or table prefix, so its columns follow. No
            ' case here yields None, so this branch never cancels.
            If prevchar = "." Then
                Select Case AQTUcase(GetKeyWord(txt, pos), True)
                    Case "FROM" : ContextType = ShowContextType.Table
                    Case "UPDATE" : ContextType = ShowContextType.Table
                    Case "INTO" : ContextType = ShowContextType.Table
                    Case "JOIN" : ContextType = ShowContextType.Table
                    Case Else : ContextType = ShowContextType.AliasCol
                End Select
                Exit Sub
            End If

            errPos = 14
            ' ===========================================================================
            If Not db Is Nothing Then
                ' Under AS400 system naming a slash separates library and file, so this mirrors
                ' the period branch for DB2/400 connections.
                If prevchar = "/" And opt.as400_sys_naming_convention.value = True And db.dbms_name = "DB2/400" Then
                    Select Case AQTUcase(GetKeyWord(txt, pos), True)
                        Case "FROM" : ContextType = ShowContextType.Table
                        Case "UPDATE" : ContextType = ShowContextType.Table
                        Case "INTO" : ContextType = ShowContextType.Table
                        Case "JOIN" : ContextType = ShowContextType.Table
                        Case Else : ContextType = ShowContextType.AliasCol
                    End Select
                    Exit Sub
                End If
            End If
            ' ===========================================================================

            errPos = 15
            ' Only "=" inside a WHERE clause leads to the value list; the status bar then names
            ' the menu shortcut for that list if one is assigned.
            If prevchar = "=" Then
                Select Case AQTUcase(GetKeyWord(txt, pos), True)
                    Case "WHERE"
                        ContextType = ShowContextType.Vals
                        Dim shortcut As String = ShortCutName(menintvals)
                        If shortcut <> "" Then
                            statsql.Text = "Note: hit " & shortcut & " to get a dropdown list of values"
                        End If
                    Case Else
                        Exit Sub
                End Select
                Exit Sub
            End If

            ' Fallback when no punctuation rule matched: show keywords only if that option is on.
            If opt.Intellisense_ShowKeywordsOnTab.value Then ContextType = ShowContextType.Keyword
            errPos = 16
            Exit Sub

        Catch ex As Exception
            ' Errors are reported only when ralmevel is set; otherwise they pass silently and the
            ' Finally block still runs.
            If ralmevel Then
                err_msg_simple("EditControl_ContextChoiceBeforeOpen error line: " & errPos.ToString, ex.Message, "")
            End If
        Finally
            ' Runs on every exit, including each Exit Sub and Return above, so any path ending
            ' with ContextType None cancels the popup.
            If ContextType = ShowContextType.None Then e.Cancel = True
        End Try

    End Sub

#Disable Warning IDE0060 ' Remove unused parameter
    ''' <summary>
    ''' Fills the popup according to the ContextType chosen in ec_ContextChoiceBeforeOpen and
    ''' remembers it in prevContextType. Fixed keyword sets go through ShowContextKeywords as
    ''' comma-separated lists.
    ''' </summary>
    Private Sub ec_ContextChoiceOpen(ByVal controller As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController) Handles ec.ContextChoiceOpen
#Enable Warning IDE0060 ' Remove unused parameter
        Dim dummy As Integer

        On Error GoTo err_
        prevContextType = ContextType

        Select Case ContextType

            Case ShowContextType.Column
                ShowContextColumn(controller)

            Case ShowContextType.Keyword
                ShowContextKeyword(controller)

            Case ShowContextType.Schema
                ShowContextSchema(controller)

            Case ShowContextType.WhereDialog
                ShowWhereDialog(controller)

            Case ShowContextType.AliasCol
                ShowAliascolumnFunctionlist(controller)

            Case ShowContextType.Table
                ShowContextTable(controller)

            Case ShowContextType.Vals
                ShowContextVals(controller)

            Case ShowContextType.BlankSQL
                ShowContextBlankSQL(controller)

            Case ShowContextType.From
                ShowContextFrom(controller)

            Case ShowContextType.OrderGroup
                ShowContextKeywords(controller, "BY")

            Case ShowContextType.AfterTable
                ShowContextKeywords(controller, "WHERE,ORDER BY,GROUP BY")

            Case ShowContextType.AfterTableU
                ShowContextKeywords(controller, "SET")

            Case ShowContextType.AfterSelect
                ShowContextKeywords(controller, "FROM")

            Case ShowContextType.AfterSelect2
                ShowContextKeywords(controller, "*,* FROM")

            Case ShowContextType.AscDesc
                ShowContextKeywords(controller, "ASC,DESC")

            Case Else
                dummy = 0

        End Select

        ' Every item is colored light sky blue, whichever routine added it.
        For Each Item As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem In ec.ContextChoiceController.Items
            Item.BackColor = System.Drawing.Color.LightSkyBlue
        Next

        Dim max As Integer = 0
        Dim lenY As Integer
        Dim lenX As Integer
        ' With fewer than 10 items the popup fits its content. For example, 4 items with a longest
        ' text of 12 characters give width 12*10+30 = 150 (kept within 100 to 200) and height
        ' 4*20+20 = 100. Ten or more items always get 200 by 200.
        If ec.ContextChoiceController.Items.Count < 10 Then
            For Each Item As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem In ec.ContextChoiceController.Items
                If Len(Item.Text) > max Then max = Len(Item.Text)
            Next
            lenX = max * 10 + 30 : If lenX > 200 Then lenX = 200
            If lenX < 100 Then lenX = 100
            lenY = ec.ContextChoiceController.Items.Count * 20 + 20 : If lenY > 200 Then lenY = 200
        Else
            lenY = 200
            lenX = 200
        End If
        ec.ContextChoiceSize = New Size(lenX, lenY)

        Exit Sub
err_:
        err_msg_simple("EditControl_ContextChoiceOpen", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Returns the trimmed clause keyword that starts nearest before pos, or "" if none of the ten
    ''' is found. It uppercases the text, turns CR, LF and tab into spaces, and pads both ends with
    ''' a space so keywords at the very start or end still match the space-delimited search strings.
    ''' </summary>
    Private Function GetKeyWord(ByVal txt As String, ByVal pos As Integer) As String
        On Error GoTo err_
        Dim l As Integer
        Dim KeyStart As Integer 'Holds value for start of keyword
        Dim KeySearch(10) As String
        Dim TheSQL As String = ""
        Dim KeyName As Integer
        Dim LastPos As Integer = 0

        ' CR, LF and tab become spaces, so the keyword matches need spaces or line breaks around
        ' them.
        TheSQL = txt.ToUpper
        TheSQL = TheSQL.Replace(vbCr, " ")
        TheSQL = TheSQL.Replace(vbLf, " ")
        TheSQL = TheSQL.Replace(vbTab, " ")
        TheSQL = " " & TheSQL & " "
        KeySearch(1) = " SELECT "
        KeySearch(2) = " ORDER BY "
        KeySearch(3) = " GROUP BY "
        KeySearch(4) = " SET "
        KeySearch(5) = " WHERE "
        KeySearch(6) = " FROM "
        KeySearch(7) = " UPDATE "
        KeySearch(8) = " INTO "
        KeySearch(9) = " ON "
        KeySearch(10) = " JOIN "

        ' Each keyword's last occurrence must start at or before pos and at or after the end of
        ' the keyword accepted earlier in table order. For example, in " SELECT A FROM T WHERE X "
        ' SELECT (1) is accepted and LastPos becomes 9; WHERE (16) is then accepted and LastPos
        ' becomes 23; FROM (10) is then rejected, so WHERE is returned.
        For l = 1 To 10
            KeyStart = InStrRev(TheSQL, KeySearch(l))
            If KeyStart <= pos And KeyStart <> 0 And KeyStart >= LastPos Then
                LastPos = KeyStart + KeySearch(l).Length
                KeyName = l
            End If
        Next

        If KeyName = 0 Then Return ""

        Return KeySearch(KeyName).ToString.Trim
err_:
        err_msg_simple("GetKeyWord", Err.Description, "")
        ' After an error the result is Nothing rather than "".
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the uppercased, trimmed word ending at pos. findb searches backward from pos - 1 and
    ''' gives the start index, or -1 for no word, in which case "" is returned. The leading space
    ''' shifts every index in SQL by one relative to txt.
    ''' </summary>
    Private Function GetPreviousWord(ByVal txt As String, ByVal pos As Integer) As String
        'Gets the word that ends at pos in txt

        Try
            Dim SQL As String = " " & txt.ToUpper
            Dim prevword As String
            Dim posword As Integer
            Dim pos2 As Integer

            posword = findb(SQL, pos - 1, -1, True, True, False)

            pos2 = pos - posword
            If Not posword = -1 Then
                prevword = SQL.Substring(posword, pos2 + 1)
            Else
                prevword = ""
            End If
            Return prevword.Trim
        Catch ex As Exception
            err_msg_simple("GetPreviousWord", Err.Description, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the sub-lexeme of container that begins with lexemStart, or creates one, and marks it
    ''' so that typing it drops the context choice list. Regex begins are matched with
    ''' IsEqualToBegin and plain begins are compared case-insensitively; the first match wins.
    ''' </summary>
    Private Sub SetConfigLexem(ByVal container As IConfigLexem, ByVal lexemStart As String)
        Try
            Dim lexemSingleLine As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem = Nothing
            For Each lexem As IConfigLexem In container.SubLexems
                If lexem.IsBeginRegex Then
                    If lexem.IsEqualToBegin(lexemStart) Then
                        lexemSingleLine = lexem
                        Exit For
                    End If
                Else
                    If StrComp(lexem.BeginBlock, lexemStart, CompareMethod.Text) = 0 Then
                        lexemSingleLine = lexem
                        Exit For
                    End If
                End If
            Next

            ' When no sub-lexeme matches, one is created with lexemStart as its begin and an empty
            ' end. It is shown with a "PreprocessorKeyword" format in dark slate gray, using the
            ' SQL font name and size and bold only when sql_fontbold is set.
            If lexemSingleLine Is Nothing Then
                Dim lang As IConfigLanguage = ec.Language
                Dim singleLineFormat As ISnippetFormat = lang.Add("PreprocessorKeyword")
                singleLineFormat.FontColor = Color.DarkSlateGray
                If sql_fontbold = True Then
                    singleLineFormat.Font = New System.Drawing.Font(sql_fontname, sql_fontsize, FontStyle.Bold)
                Else
                    singleLineFormat.Font = New System.Drawing.Font(sql_fontname, sql_fontsize, FontStyle.Regular)
                End If


                lexemSingleLine = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem(lexemStart, "", CType(21, Syncfusion.Windows.Forms.Edit.Enums.FormatType), False)
                lexemSingleLine.FormatName = "PreprocessorKeyword"
                container.SubLexems.Add(lexemSingleLine)
                lexemSingleLine.ParentConfig = container

            End If

            ' Set on the found or new lexeme alike, so typing lexemStart raises the context choice
            ' events handled above.
            lexemSingleLine.DropContextChoiceList = True

        Catch ex As Exception
            err_msg_simple("dbasql>GetConfigLexem", ex.Message, "")
        End Try
    End Sub
End Class
