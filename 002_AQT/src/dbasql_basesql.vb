' Fills the SQL editor's context-choice popup with items that fit the cursor position. The items
' can be aggregate and configured functions for a column type, the tables of a typed schema name,
' the columns or correlation names of the query-builder tables, or the schemas or tables of the
' connection. ec_ContextChoiceUpdate dispatches on the ContextUserList string, which is set
' elsewhere, and then clears it. The fillers set EnquoteName, and
' ec_ContextChoiceSelectedTextInsert reads it together with DisplayFunction, ContextType and the
' contextvals_* fields. From these it decides whether to splice a function over the typed word,
' format a value literal, or quote an object name.
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports System.Drawing
Imports System.Data.Common
Imports Microsoft.Win32
Imports System.Threading
Imports Xceed.Chart.Core
Imports Xceed.Grid
Imports AQTDBInterface

Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region
#Region "Intellisense"
    ''' <summary>
    ''' Builds the function list for a column of type colType. GROUP BY aggregates come first,
    ''' followed by the functions from the database group's configuration whose column type matches.
    ''' The ':' in each entry is later passed to replace_colon together with ColumnName when
    ''' DisplayFunction is set.
    ''' </summary>
    Private Sub ShowFunctionList(ByVal controller As IContextChoiceController, ByVal colType As String, ByVal db As AQTDatabase)
        Try
            controller.Items.Clear()
            Dim db_group As AQTDBGroup = db.db_group
            ' The aggregates are offered only when the query builder exists and reports grouping,
            ' so they do not appear for a plain query.
            If QB IsNot Nothing Then
                If QB.GroupBy Then
                    Dim key As String = "blank"
                    AddContextImage(key)
                    controller.Items.Add("SUM(:)", ec.ContextChoiceController.Images(key))
                    controller.Items.Add("MIN(:)", ec.ContextChoiceController.Images(key))
                    controller.Items.Add("MAX(:)", ec.ContextChoiceController.Images(key))
                    controller.Items.Add("AVG(:)", ec.ContextChoiceController.Images(key))
                End If
            End If
            Dim func As AQTCfgFunc
            For Each func In db_group.funcs
                ' An exact-match entry needs a case-insensitive equal type. Any other entry only
                ' needs to be contained in the upper-cased type, so a non-exact "CHAR" entry
                ' matches a colType of "VARCHAR2".
                If (func.exactmatch = True And StrComp(func.coltype, colType, CompareMethod.Text) = 0) Or (func.exactmatch = False And InStr(UCase(colType), func.coltype) > 0) Then
                    Dim key As String = "blank"
                    AddContextImage(key)
                    controller.Items.Add(func.Text, ec.ContextChoiceController.Images(key))
                End If
            Next
        Catch ex As Exception
            err_msg_simple("ShowFunctionList", ex.Message, "")
        End Try
    End Sub

    Private Sub ShowContextTable(ByVal controller As IContextChoiceController)
        Try
            ' The list is skipped when the show-tables option is off, unless the dispatcher asked
            ' for it through ContextUserList.
            If opt.Intellisense_ShowTables.value = False And ContextUserList = "" Then
                Exit Sub
            End If
            Dim img_name As String = ""
            Dim index As Integer = 0
            Dim objname As String
            Dim colT As schematab
            Dim line_text As String = ec.GetLineText(ec.CurrentLine)
            Dim pos As Integer = 0
            ' CurrentColumn is 1-based, so the search starts at the character just before the
            ' cursor and finds the schema name the user typed.
            objname = ModString.prevword(line_text, ec.CurrentColumn - 1, pos, True).Trim 'finding the word before the cursor
            ' The typed name can end with a '.' or '/' separator, which is stripped so the name
            ' can be looked up as a schema.
            objname = remove_last_char(objname, ".")
            objname = remove_last_char(objname, "/")
            Dim schema As schemaobj = get_schemaobj(db, objname)
            ' An unknown name leaves the popup untouched rather than clearing it.
            If schema Is Nothing Then
                Exit Sub
            End If
            Dim colTs As Collection = schema(opt.Intellisense_MaxItems.value, True, False)

            controller.Items.Clear()
            For Each colT In colTs
                If index >= opt.Intellisense_MaxItems.value Then
                    Exit For
                End If
                ' The image is registered only when it changes from the previous item's image, so
                ' a run of objects of the same kind costs one lookup.
                If img_name <> colT.imagename Then
                    img_name = colT.imagename
                    Me.AddContextImage(img_name)
                End If
                add_context_item(controller, colT.tabname, img_name)
                index += 1
            Next
            ' Table names picked from this list are passed through format_col_name on insert.
            EnquoteName = True
        Catch ex As Exception
            err_msg_debug("ShowContextTable", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Registers an image with the popup once per name, so later items can reference it by key. An
    ''' empty name, or a name get_image does not resolve, adds nothing. Any exception is swallowed
    ''' so that a failing image never stops a list from being filled.
    ''' </summary>
    Private Sub AddContextImage(ByVal imgName As String)
        Try
            Dim found As Boolean = False
            If imgName = "" Then
                Exit Sub
            End If
            If Me.ec.ContextChoiceController.Images(imgName) Is Nothing Then
                Dim img As Image = get_image(imgName)
                If img IsNot Nothing Then
                    Me.ec.ContextChoiceController.AddImage(imgName, img)
                End If
            End If
        Catch ex As Exception
            Exit Try
        End Try
    End Sub
    Private Sub ShowWhereDialog(ByVal controller As IContextChoiceController)
        ' Needs a query builder with at least one table, or the popup is left as it was.
        If QB Is Nothing Then Exit Sub
        If QB.QTabs Is Nothing Then Exit Sub
        If QB.QTabs.Count < 1 Then Exit Sub
        Try
            Dim index As Integer = 0
            Dim qtabcol As QTabCol

            controller.Items.Clear()

            Dim key As String = "blank"
            If QB.QTabs.Count = 1 Then
                ' QTabs is indexed from 1, so this is the only table.
                Dim qtab As QTab = QB.QTabs(1)
                If opt.Intellisense_ShowColumns.value = False Then
                    Exit Sub
                End If
                ' With a single table, the list shows only its columns, and only when the
                ' show-columns option is on.
                Dim colCs As Collection = Me.GetColumnList(qtab, Me.cols_sorted)
                For Each qtabcol In colCs
                    If index >= opt.Intellisense_MaxItems.value Then
                        Exit For
                    End If
                    AddContextImage(key)
                    controller.Items.Add(qtabcol.Colname, ec.ContextChoiceController.Images(key))
                    index += 1
                Next
                EnquoteName = True
            End If
            If QB.QTabs.Count > 1 Then
                Dim qtab As QTab
                ' With several tables, quoting starts off because correlation names are inserted
                ' as typed. It is switched on again if any table without a correlation name
                ' contributes columns, so in a mix the columns are quoted.
                EnquoteName = False
                For Each qtab In QB.QTabs
                    AddContextImage(key)
                    ' A table with a correlation name offers only that name. Its columns are not
                    ' listed and do not count toward the cap.
                    If qtab.Correl <> "" Then
                        controller.Items.Add(qtab.Correl, ec.ContextChoiceController.Images(key))
                    Else
                        Dim colTs As Collection = Me.GetColumnList(qtab, Me.cols_sorted)
                        Dim colT As QTabCol
                        For Each colT In colTs
                            ' index is shared across all tables, so MaxItems caps the total number
                            ' of columns, not the number per table.
                            If index >= opt.Intellisense_MaxItems.value Then
                                Exit For
                            End If
                            controller.Items.Add(colT.Colname, ec.ContextChoiceController.Images(key))
                            index += 1
                        Next
                        EnquoteName = True
                    End If
                Next
            End If

        Catch ex As Exception
            err_msg_simple("ShowWhereDialog", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Lists either tables or schemas, depending on whether the connection has an owner concept. An
    ''' empty dbms_owner means schemas are not used, so the cached table list is shown. Otherwise
    ''' the schema list is shown, and the user can pick a schema before tables are requested.
    ''' </summary>
    Private Sub ShowContextSchema(ByVal controller As IContextChoiceController)
        Try
            If opt.Intellisense_ShowTables.value = False And ContextUserList = "" Then
                Exit Sub
            End If
            Dim index As Integer = 0
            Dim img_name As String = ""
            controller.Items.Clear()
            If db Is Nothing Then
                Exit Sub
            End If
            If db.dbms_owner = "" Then
                Dim colT As schematab
                Dim colx As Collection = db.tablist
                If colx IsNot Nothing Then
                    ' An empty table cache triggers a catalog read for tables, views, aliases and
                    ' synonyms before listing.
                    If colx.Count = 0 Then
                        GetODBCTables_xg(db, Nothing, "", "TABLE,VIEW,ALIAS,SYNONYM", "Z", "")
                    End If
                    For Each colT In colx
                        If index >= opt.Intellisense_MaxItems.value Then
                            Exit For
                        End If
                        If img_name <> colT.imagename Then
                            img_name = colT.imagename
                            Me.AddContextImage(img_name)
                        End If
                        add_context_item(controller, colT.tabname, img_name)
                        index += 1
                    Next
                End If
            Else
                Dim statmsg As String
                ' The schema list is loaded only once. The status text is saved and restored
                ' around the load so the wait message does not stay behind.
                If db.schemalist.Count = 0 Then
                    statmsg = statsql.Text
                    statsql.Text = "Getting schema-list - please wait"
                    get_schemalist(db)
                    statsql.Text = statmsg
                End If
                Dim colx As Collection = db.schemalist
                Dim schema As schemaobj
                ' Every schema shares the "closed" image, which is registered once before the
                ' loop.
                img_name = "closed"
                AddContextImage(img_name)
                If colx IsNot Nothing Then
                    For Each schema In colx
                        If index >= opt.Intellisense_MaxItems.value Then
                            Exit For
                        End If
                        add_context_item(controller, schema.schemaname, img_name)
                        index += 1
                    Next
                End If
            End If
            EnquoteName = True
        Catch ex As Exception
            err_msg_debug("ShowContextSchema", ex.Message, "")
        End Try
    End Sub

    'This formats the data retrieved after the user selects a word from the Context Choice Menu
    Private Sub ec_ContextChoiceSelectedTextInsert(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController, ByVal e As Syncfusion.Windows.Forms.Edit.ContextChoiceTextInsertEventArgs) Handles ec.ContextChoiceSelectedTextInsert
        Try
            ' When DisplayFunction is set, the partial word typed before the cursor is selected
            ' and deleted. The chosen function, with the column name put in place of its
            ' placeholder, then becomes the inserted text.
            If Me.DisplayFunction = True Then 'we want to show the function of the column 

                Dim funcText As String = replace_colon(e.InsertText, ColumnName)
                Dim word As String = ec.CurrentLineText
                Dim colno As Integer = ec.CurrentColumn 'currentcolumn returns 1-based column
                Dim line As Integer = ec.CurrentLine
                Dim startword As Short = findb(word, colno - 1, -1, True, True, True) + 1 'find previous word starting from the character before the insertion point, replace if the background has quotes
                ec.SetSelection(startword, line, colno, line) ' set selection of word 
                ec.SelectedText = ""
                e.InsertText = funcText 'insert function
                ' The flag is reset so the next pick inserts plain text again.
                Me.DisplayFunction = False

            Else 'we want to show the acutal column value not the function

                ' A pick from a values list is formatted as a literal for the column's type
                ' instead of being quoted as a name.
                If Me.ContextType = ShowContextType.Vals Then
                    Dim date_literal_name As String = ""
                    If db IsNot Nothing Then
                        If db.aqt_type = "O" And contextvals_coltype = 11 Then ' we know from an oracle DB the date value will return in the format of the session. While other DBs will give a date format.
                            ' For an Oracle column with type code 11, a length of 26 selects a
                            ' TIMESTAMP literal and any other length selects a DATE literal.
                            If contextvals_collen = 26 Then
                                date_literal_name = "TIMESTAMP"
                            Else
                                date_literal_name = "DATE"
                            End If
                        End If
                    End If
                    If date_literal_name <> "" Then 'if it is an Oracle-timestamp or date
                        e.InsertText = ODBCCode.format_date_todate(date_literal_name, db, e.InsertText, True)
                    Else
                        e.InsertText = format_literal(db, e.InsertText, contextvals_coltype, 0, False, False, False, "", False) ' surrounds the value with quotes if the column datatype is char, etc... from values list
                    End If
                Else
                    ' Names are quoted only when the list that produced them set EnquoteName.
                    ' Items such as correlation names are inserted exactly as shown.
                    If EnquoteName = True Then
                        e.InsertText = format_col_name(db, e.InsertText.Trim, False, False) 'puts quotes around names that need them - embedded spaces, etc.
                    End If
                End If
            End If
        Catch ex As Exception
            err_msg_simple("EditControl_ContextChoiceSelectedTextInsert", Err.Description, "")
            Exit Try
        End Try
    End Sub
    ''' <summary>
    ''' Runs LoadIntellMethods on a background thread so the form does not wait for it. IsBackground
    ''' means the thread does not keep the process alive on exit.
    ''' </summary>
    Private Sub LoadIntellCollectionsRunThread()
        Try

            Dim t As New Thread(AddressOf LoadIntellMethods)
            t.IsBackground = True
            t.Start()

        Catch ex As Exception
            err_msg_simple("LoadIntellCollectionsRunThread", Err.Description, "")
            Exit Try
        End Try
    End Sub
    Private Sub LoadIntellMethods()
        Try

            ' Registers each separator character with the editor's language configuration through
            ' SetConfigLexem, one call per character.
            SetConfigLexem(ec.Language, ".")
            SetConfigLexem(ec.Language, ",")
            SetConfigLexem(ec.Language, " ")
            SetConfigLexem(ec.Language, "(")
            SetConfigLexem(ec.Language, "/")
            SetConfigLexem(ec.Language, "=")

        Catch ex As Exception
            err_msg_simple("LoadIntellMethods", Err.Description.ToString, "")
            Exit Try
        End Try
    End Sub

    Private Sub ec_ContextChoiceUpdate(ByVal controller As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController) Handles ec.ContextChoiceUpdate
        Try
            ' While the popup is being opened manually, update events are ignored so the list
            ' being built is not replaced.
            If Me.doing_manual_context_open = True Then
                Exit Sub
            End If
            ' A non-empty ContextUserList names the list to build. It is cleared after one
            ' dispatch, so later updates fall through to the empty-list check.
            If ContextUserList.Length > 0 Then 'is the process utilized a list of columns
                Select Case ContextUserList

                    Case "col"
                        ShowContextColumn(ec.ContextChoiceController)

                    Case "schema"
                        ShowContextSchema(ec.ContextChoiceController)

                    Case "tab"
                        ShowContextTable(ec.ContextChoiceController)

                    Case "col2"
                        ShowAliascolumnFunctionlist(ec.ContextChoiceController)

                    Case "val"
                        ShowContextVals(ec.ContextChoiceController)
                    Case Else

                End Select
                ContextUserList = ""
            Else 'see if the list has no items, then close it so no window comes up after typing space
                ' If nothing was requested and the list is empty, the popup is closed so that
                ' typing a space does not open an empty window.
                If controller.Items.Count = 0 Then
                    Me.ec.CloseContextChoice()
                End If
            End If

        Catch ex As Exception
            err_msg_simple("dbasql_new > EditControl_ContextChoiceUpdate: ", ex.Message, "")
            Exit Try
        End Try
    End Sub

#End Region

End Class
