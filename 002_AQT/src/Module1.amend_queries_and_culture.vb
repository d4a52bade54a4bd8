' Provides helpers for a database query tool: rewriting catalog queries per database type,
' resolving grid column names, committing or rolling back DML under safe mode, building connection
' display names and switching the thread culture. amend_system_query dispatches on db.aqt_type to
' amend_db2400_system_query, amend_sqlmx_system_query or amend_oracle_system_query, and
' get_schemalist passes its output to disp_colinfo_collection to fill db.schemalist. CultureSet,
' CultureGet and CultureReset share the module-level CurrentCulture, which is captured from the
' thread when first needed so that CultureReset can restore it. get_actual_colname parses the
' grid's SQL once and stores the query builder on the grid's Tag, so later calls reuse it.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Web
Imports System.Threading
Imports aqtdbinterface.CurrencyInterface
Imports aqtdbinterface.DateTimeInterface
Imports aqtdbinterface.aqtcolInterface
Imports aqtdbinterface.aqtcolcollInterface
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports Xceed.Grid
Imports Xceed.Grid.Reporting
Imports System.Drawing.Drawing2D
Imports Xceed.Editors
Imports Xceed.Chart
Imports Xceed.Chart.Standard
Imports Syncfusion.Windows.Forms.Tools

Partial Module Module1


    ''' <summary> Returns column name of a grid cell.
    ''' </summary>
    Public Function get_actual_colname(ByVal db As AQTDatabase, ByVal xg As GridControl, ByVal colinfo As aqtcolinfo, Optional ByRef asname As String = "") As String
        Dim s As String
        get_actual_colname = ""
        Dim QB As aqtQB
        Try
            s = ""
            ' With no grid there is no parsed SQL to consult, so the colinfo's own name is
            ' returned.
            If xg Is Nothing Then
                Return colinfo.colname
            End If
            Dim x As Short
            Dim sqlinfo As aqtsqlgridinfo
            ' Only grids whose Tag carries SQL info can be resolved; any other grid yields an
            ' empty name.
            If TypeOf xg.Tag Is aqtsqlgridinfo Then
                sqlinfo = CType(xg.Tag, aqtsqlgridinfo)
            Else
                Return ""
            End If
            Dim col As Column
            ' The SQL is parsed only once per grid: the new QB is stored back on sqlinfo, so later
            ' calls take the Else branch and reuse it.
            If sqlinfo.QB Is Nothing And Not sqlinfo.grid_sql Is Nothing Then
                QB = New aqtQB
                QB.InterpretSQL(db, sqlinfo.grid_sql, False)
                sqlinfo.QB = QB
                ' Link columns to QCols...
                For x = 1 To xg.Columns.Count
                    ' Grid columns are zero-based while QCols is indexed from 1, so grid column
                    ' x-1 is paired with QCols(x); e.g. the third grid column (index 2) gets
                    ' QCols(3). Grid columns beyond the QCols count keep their existing QBCol.
                    col = xg.Columns(x - 1)
                    If TypeOf col.Tag Is aqtdbinterface.aqtcolinfo Then
                        If x <= QB.QCols.Count Then
                            CType(col.Tag, aqtdbinterface.aqtcolinfo).QBCol = QB.QCols(x)
                        End If
                    End If
                Next
            Else
                QB = sqlinfo.QB
            End If
            ' A column bound to a table column reports the table's column name, and a computed one
            ' reports its expression text; asname gets the alias if there is one, otherwise the
            ' same text as the result.
            If TypeOf colinfo.QBCol Is QCol Then
                Dim qcol As QCol = CType(colinfo.QBCol, QCol)
                If qcol IsNot Nothing Then
                    If Not qcol.TabCol Is Nothing Then
                        s = qcol.TabCol.Colname
                    Else
                        s = qcol.Expression
                    End If
                    If qcol.asname <> "" Then asname = qcol.asname Else asname = s
                End If
            Else
                If Not colinfo Is Nothing Then s = colinfo.colname

            End If
        Catch ex As Exception

        End Try
        ' Any exception above is swallowed, and whatever s held at that point is returned.
        get_actual_colname = s

    End Function

    ''' <summary>
    ''' When ralmevel is off, QSYS2. and QSYS. are matched case-insensitively and rewritten to the
    ''' slash form; e.g. 'from qsys2.systables' becomes 'from QSYS2/systables'.
    ''' </summary>
    Public Function amend_db2400_system_query(ByVal sql As String) As String
        If ralmevel = True Then
            amend_db2400_system_query = sql
        Else
            amend_db2400_system_query = Replace(sql, "QSYS2.", "QSYS2/", 1, -1, CompareMethod.Text)
            amend_db2400_system_query = Replace(amend_db2400_system_query, "QSYS.", "QSYS/", 1, -1, CompareMethod.Text)
        End If

    End Function

    ''' <summary>
    ''' Fills the &lt;owner1&gt;/&lt;owner2&gt; placeholders in catalog SQL: with OracleUseDBATables
    ''' they become DBA and DBA_TAB, otherwise ALL and USER_TAB, so '&lt;owner1&gt;_TABLES' becomes
    ''' DBA_TABLES or ALL_TABLES.
    ''' </summary>
    Public Function amend_oracle_system_query(ByVal db As AQTDatabase, ByVal sql As String) As String
        If db.OracleUseDBATables = True Then
            sql = Replace(sql, "<owner1>", "DBA", 1, -1, CompareMethod.Text)
            sql = Replace(sql, "<owner2>", "DBA_TAB", 1, -1, CompareMethod.Text)
        Else
            sql = Replace(sql, "<owner1>", "ALL", 1, -1, CompareMethod.Text)
            sql = Replace(sql, "<owner2>", "USER_TAB", 1, -1, CompareMethod.Text)
        End If

        Return sql

    End Function

    ''' <summary>
    ''' Returns True only for Oracle connections (aqt_type "O") whose message contains ORA-00942;
    ''' any other message or database type gives False.
    ''' </summary>
    Public Function check_return_message(ByVal db As AQTDatabase, ByVal errmsg As String) As Boolean
        If db.aqt_type = "O" Then
            If InStr(errmsg, "ORA-00942") Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function change_netezza_database(ByVal db As AQTDatabase, ByVal dbname As String) As String
        Dim sts As Short
        Try
            Const thisProc As String = "change_netezza_database"
            change_netezza_database = ""
            ' Status 0 and 1 both count as success and leave the result empty; any other status
            ' returns the driver's error text, and an exception returns its message.
            sts = db.dbobj.SetConnectQualifier(dbname)
            If sts <> 0 And sts <> 1 Then
                change_netezza_database = db.dbobj.GetError
            End If
            If dbug Then mod_trace(thisProc, dbname, change_netezza_database, "", "", "", "", "", "")
        Catch ex As Exception
            change_netezza_database = ex.Message
        End Try
    End Function

    Public Sub get_schemalist(ByVal db As AQTDatabase)
        Dim suppress_error_msg As Boolean
        Dim table_id As Short
        Dim ss As String
        Try
            ' The list is cleared first, so when no schema query is configured or the query fails
            ' the list ends up empty.
            db.schemalist.Clear()
            If dbug Then mod_trace("get_schemaobj", db.name, "", "", "", "", "", "", "")

            ' A schema_query id of 0 or less means the database group has no schema query.
            table_id = db.db_group.schema_query
            If table_id > 0 Then
                Dim sq As ExSysQuery = Get_System_Query(db, table_id)
                ss = sq.text

                If ss <> "" Then
                    ' Passing the schemalist filter lets amend_system_query restrict the query
                    ' using the connection's schemalist parameter.
                    ss = amend_system_query(db, ss, , sq.schemalist_query)

                    ' The number of rows fetched is capped by the Intellisense item limit option.
                    Dim maxrows As Integer = opt.Intellisense_MaxItems.value
                    Dim c As Collection = disp_colinfo_collection(db, ss, Nothing, Nothing, maxrows, SQL_ODBC_VER, suppress_error_msg, True, Nothing, "", False, Nothing)
                    Dim aco As Collection
                    ' Each result row is a collection whose first item is taken as the schema
                    ' name.
                    For Each aco In c
                        Dim s As New schemaobj
                        s.schemaname = aco(1).ToString
                        s.db = db
                        db.schemalist.Add(s)
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Function get_db2390_explain_schema(ByVal db As AQTDatabase, ByVal db2explain_schema As String) As String
        Dim u, s, s1, s2 As String
        s1 = ""
        s2 = ""
        s = ""
        If Not db Is Nothing Then
            u = LCase(db2explain_schema)
            ' The configured value is matched case-insensitively: <currentschema> reads the
            ' connection's currentschema parameter, <schemalist1> keeps only the first
            ' comma-separated entry of the schemalist parameter, and anything else is used as
            ' given.
            Select Case u
                Case "<currentschema>"
                    s = get_connection_parm(db, "currentschema")
                Case "<schemalist1>"
                    s = get_connection_parm(db, "schemalist")
                    split_two(s, ",", s1, s2, True)
                    s = s1
                Case Else
                    s = db2explain_schema
            End Select
        End If
        ' Single quotes are stripped, so a schemalist of 'A','B' yields A; with no db the result
        ' is empty.
        get_db2390_explain_schema = removechar(s, "'", False)
    End Function


    ''' <summary>Checks rows affected in DML Sloppy or Safe</summary>
    ''' <param name="numrows">maxvalue indicates row_count cannot be obtained. -1 means unknown, varies according to no of fetches </param>
    ''' <returns></returns>
    ''' <remarks>This can be disabled in model running of SQL with "safe" option enabled</remarks>
    Friend Function do_safe_mode(ByVal db As AQTDatabase, ByVal numrows As Long, ByVal intrans As Boolean, ByVal sql As String) As String
        Dim s, ss As String
        Dim u As Boolean
        do_safe_mode = ""
        Try

            ' A TRUNCATE reported with -1 rows is exempt from the prompt, since its count is
            ' unknown rather than large.
            Dim trunc_toomany As Boolean = (sql.ToLower.StartsWith("trunc") And numrows = -1)
            ' The check fires when rows exceed the safe threshold or are unknown (-1); e.g. with a
            ' threshold of 100, 150 rows triggers it but exactly 100 does not.
            If (numrows > opt.safenum(db) Or numrows = -1) And Not trunc_toomany Then
                Dim unknownnumrows As String
                If numrows = -1 Then unknownnumrows = "an unknown number of" Else unknownnumrows = numrows.ToString
                ss = "You have affected " & unknownnumrows & " rows. "
                s = "This msg can be switched off with Options>Run SQL>Safe Update Mode"
                ' Inside an open transaction nothing is committed or rolled back here; the user is
                ' only told how to roll back.
                If intrans Then
                    MsgBox(ss & vbCrLf & "Use Transaction>Rollback Trans if you wish to rollback this change." & vbCrLf & _
                                       vbCrLf & s, MsgBoxStyle.Exclamation)
                Else
                    ' With enforced safe mode the change is rolled back without asking.
                    If AQT.opt.enforce_safemode(db) Then
                        MsgBox(ss & vbCrLf & "Your change will be rolled back", MsgBoxStyle.Exclamation)
                        u = False
                    Else
                        u = MsgBox(ss & _
                                   "Do you want this to proceed? " & vbCrLf & _
                                   "Hit Yes to commit or No to roll back." & vbCrLf & vbCrLf & _
                                   "Please answer this message promptly as the table is currently locked." & vbCrLf & vbCrLf & _
                                   s, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                    End If
                    ' A Yes answer commits; No, or enforced safe mode, rolls back and returns a
                    ' message saying so.
                    If u = True Then
                        db_commit(db, False, False)
                    Else
                        db_rollback(db, False, False)
                        do_safe_mode = "Statement rolled back. " & _
                          format_word("row", numrows, False) & " had been updated"
                    End If
                End If
            Else
                ' Below the threshold, a statement outside a transaction is committed at once,
                ' while one inside a transaction is left pending.
                If Not intrans Then db_commit(db, False, False)
            End If
            Return do_safe_mode
        Catch ex As Exception
            ' On error the message is shown and returned, and a statement outside a transaction is
            ' rolled back.
            err_msg_simple("do_safe_mode", ex.Message, "")
            do_safe_mode = "Error in do_safe_mode: " & ex.Message
            If Not intrans Then db_rollback(db, False, False)

        End Try

    End Function

    Public Function amend_system_query(ByVal db As AQTDatabase, ByVal sql As String, Optional ByVal dbname As String = "", Optional ByVal schemalist_query As String = "") As String
        '
        ' Amends the System Queries - designed to replace committed string with environment specific strings. Uses db.aqt_type
        ' to determine amendments
        '
        Dim sls As String
        Try
            If db Is Nothing Then Return sql
            ' With ralmevel set, two cases return at once: a database named TEST390 has SYSIBM
            ' swapped for DB2390V6, and type RB has RBW_ prefixed with RB. using a case-sensitive
            ' match.
            If ralmevel Then
                ' These are about to be replaced
                If db.name = "TEST390" Then
                    Return Replace(sql, "SYSIBM", "DB2390V6", 1, -1, CompareMethod.Text)
                ElseIf db.aqt_type = "RB" Then
                    Return Replace(sql, "RBW_", "RB.RBW_", 1, -1, CompareMethod.Binary)
                End If
            End If
            '
            ' Single system database will need to replace db_name with its purpose 
            ' (but only return tables first off- not system or views)
            If db.aqt_type = "Y" And dbname <> "" Then
                Return Replace(sql, "database()", "'" & dbname & "'", 1, -1, CompareMethod.Text)
            End If
            ' Types H and 4 (the latter only with system naming) return their own rewrite directly
            ' and never receive the schemalist filter; type 4 without system naming falls through.
            If db.aqt_type = "H" Then
                Return amend_sqlmx_system_query(db, sql)
            ElseIf db.aqt_type = "4" Then
                If opt.as400_sys_naming_convention(db) Then Return amend_db2400_system_query(sql)
            End If
            If db.aqt_type = "O" Then
                sql = amend_oracle_system_query(db, sql)
            End If

            ' When a filter is supplied and the connection has a schemalist parameter, the
            ' filter's <schemalist> is filled in and inserted before the first ORDER BY, or
            ' appended if there is none; e.g. 'select ... order by 1' with filter 'and s in
            ' (<schemalist>)' becomes 'select ... and s in ('A','B') order by 1'.
            If schemalist_query <> "" Then
                Dim pos As Integer
                sls = get_connection_parm(db, "schemalist")
                If sls <> "" Then
                    sls = Replace(schemalist_query, "<schemalist>", sls, 1, -1, CompareMethod.Text)
                    pos = InStr(sql, "order by", vbTextCompare)
                    If pos = 0 Then
                        Return sql & " " & sls
                    Else
                        Return Left(sql, pos - 1) & sls & " " & Mid(sql, pos)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Errors are swallowed, and the SQL as amended so far is returned.
        amend_system_query = sql
    End Function

    Public Sub CultureSet()
        ' The parameterless overload switches the thread to en-US.
        CultureSet("en-US")
    End Sub
    Public Sub CultureSet(ByVal AppCulture As String)
        Dim culture As CultureInfo
        Try
            ' The thread's culture is captured only when nothing is saved yet, so CultureReset
            ' goes back to the culture that was in force before the first switch.
            If CurrentCulture Is Nothing Then CurrentCulture = Thread.CurrentThread.CurrentCulture
            ' The comparison is against the saved culture, not the thread's current one, so a
            ' repeated call after a switch builds the culture again rather than exiting early.
            If CurrentCulture.ToString = AppCulture Then Exit Sub
            If dbug Then mod_trace("Changing culture from " & CurrentCulture.ToString & " to " & AppCulture, "", "", "", "", "", "", "", "")
            culture = New CultureInfo(AppCulture)
            Thread.CurrentThread.CurrentCulture = culture
            ' Determine whether Application thinks comma is a decimal delimiter...
            Dim test As Single = 1.2F
            ' Formatting 1.2 under the new culture reveals its decimal separator: de-DE gives
            ' "1,2" and sets the flag, en-US gives "1.2" and clears it.
            dec_delimiter_is_comma = (test.ToString = "1,2")
        Catch ex As Exception
            ' An unknown culture name makes the CultureInfo constructor throw, leaving the
            ' thread's culture unchanged.
            If dbug Then mod_trace("Unable to change culture " & ex.Message, "", "", "", "", "", "", "", "")
        End Try
    End Sub
    Public Sub CultureReset()
        Try
            ' Restores the culture saved by CultureSet or CultureGet, and does nothing if none has
            ' been saved.
            If Not CurrentCulture Is Nothing Then
                If dbug Then mod_trace("Resetting culture to " & CurrentCulture.Name, "", "", "", "", "", "", "", "")
                Thread.CurrentThread.CurrentCulture = CurrentCulture
            End If
        Catch ex As Exception

        End Try

    End Sub
    Public Function CultureGet() As String
        Try
            ' Reports the saved culture rather than the thread's present one, capturing it first
            ' if needed; falls back to en-US on error.
            If CurrentCulture Is Nothing Then CurrentCulture = Thread.CurrentThread.CurrentCulture

            CultureGet = CurrentCulture.ToString
        Catch ex As Exception
            CultureGet = "en-US"
        End Try

    End Function

    Public Sub show_debug_file()
        Dim ss As String
        Try
            ' The debug file is checked before the editor program, and Shell starts the command
            ' from Get_EditFile_Command without waiting for it to finish.
            If Not fileExists(dbugfile, True) Then
                MsgBox("Debug file does not exist")
            ElseIf fileExists(opt.EditorProgram.value, True) Then
                Shell(Get_EditFile_Command(dbugfile), AppWinStyle.NormalFocus)
            Else
                MsgBox("Editor program " & opt.EditorProgram.value & " not found. Set this in Options")
            End If
        Catch ex As Exception
            ss = "Error at show_debug_file " & ex.Message
            err_msg(ss)
        End Try


    End Sub
    Public Sub set_dbname(ByVal db As AQTDatabase)
        Dim newname, largerItem, sd, dbn, userpart, trialname As String
        Dim l As Short
        Dim LIfound As Boolean

        Dim Valuea, Valueb As String
        Try
            largerItem = ""
            Valuea = ""
            Valueb = ""

            sd = opt.DBTitle(db)
            ' DBTitle is a ';'-separated list of entries, each a bare template or type:template;
            ' an entry with no type part applies to every type, and the first that applies to
            ' db.aqt_type (case-insensitive) is used, so 'O:<instance>;<dbs><userB>' picks
            ' <instance> for type O and <dbs><userB> otherwise.
            Dim ColSD As Collection = splitup_line_coll(sd, ";", True, False, False, "", False, False, False, False, False, False, False, False)
            For Each item As String In ColSD
                split_two(item, ":", Valuea, Valueb, True)
                If Valueb = "" Then Valueb = Valuea : Valuea = ""
                If Valuea = "" Or StrComp(Valuea, db.aqt_type, CompareMethod.Text) = 0 Then
                    largerItem = Valueb
                    Exit For
                End If
            Next

            newname = db.dsn_name
            ' The options override any template: use_server_name on an Oracle driver (properties
            ' name starting Ora) selects <instance>, otherwise show_user_in_dbname selects
            ' <dbs><userB>; with no template at all <dbs> is used.
            If opt.use_server_name(db) And Left(db.dbobj.Properties.Name, 3) = "Ora" Then
                largerItem = "<instance>"
            ElseIf opt.show_user_in_dbname(db) Then
                largerItem = "<dbs><userB>"
            End If
            If largerItem = "" Then largerItem = "<dbs>"

            newname = largerItem
            ' Placeholders are substituted in turn; e.g. '<dbs><userB>' with DSN PROD and user bob
            ' gives 'PROD(bob)', and with no user just 'PROD'.
            newname = Replace(newname, "<dbs>", db.dsn_name)
            ' If the result is empty after substituting <dbs>, the name falls back to "db".
            If newname = "" Then newname = "db"
            newname = Replace(newname, "<user>", db.dbms_user)
            If db.dbms_user = "" Then userpart = "" Else userpart = "(" & db.dbms_user & ")"
            newname = Replace(newname, "<userB>", userpart)
            newname = Replace(newname, "<dbname>", db.logon_database)
            newname = Replace(newname, "<instance>", db.dbobj.Properties.Sqlserver_dbname)
            newname = Replace(newname, "<orapriv>", db.oracleuser)
            If db.oracleuser = "" Then largerItem = "" Else largerItem = "(" & db.oracleuser & ")"
            newname = Replace(newname, "<oraprivB>", largerItem)
            newname = newname.Trim ' in case we have not changed it ...

            dbn = ""
            trialname = newname
            ' The logon database is appended in parentheses unless the template already contains a
            ' <dbname placeholder.
            If db.logon_database <> "" Then
                If Not opt.DBTitle(db).Contains("<dbname") Then
                    dbn = " (" & db.logon_database & ")"
                End If
            End If
            ' If another connection already has the candidate name, suffixes (1), (2) and so on
            ' are tried, so a second PROD becomes 'PROD (1)'; once the suffix (50) has been built
            ' the loop ends and that name is used without checking it.
            l = 1
            Do
                LIfound = False
                For Each x As AQTDatabase In Databases.Databases
                    ' The connection itself is skipped so that its own current name never counts
                    ' as a clash.
                    If Not Object.Equals(x, db) Then
                        If x.name = trialname & dbn Then
                            LIfound = True
                            Exit For
                        End If
                    End If
                Next
                If Not LIfound Then Exit Do
                trialname = newname & " (" & l & ")"
                l = l + 1

            Loop While l <= 50
            ' basename keeps the name without the logon-database suffix, while name includes it.
            db.basename = trialname
            db.name = trialname & dbn
        Catch ex As Exception

        End Try
    End Sub

    ' Determines whether a license is expired given its code
    Public Function surrlic(ByVal keycode As String, Optional ByVal domsg As Boolean = True) As Boolean
        surrlic = False
        ' An empty code is never treated as expired.
        If keycode = "" Then Exit Function
        keycode = keycode.ToLower

        ' Matching uses the lowercased code: listed prefixes and exact codes go on to the message,
        ' one exact code returns True with no message, and any other code returns False.
        Select Case True
            Case keycode.StartsWith("qhwslxvvn"), keycode.StartsWith("qscxnwqpn"), keycode.StartsWith("qarsqtxhn"), keycode = "qslxqkernt"
            Case keycode = "qjwuhkcunt", keycode.StartsWith("qdesfmhtn")
            Case keycode = "lizxnnnhnt"
                Return True
            Case keycode.StartsWith("mxwxnnnon")
            Case keycode.StartsWith("lhtskzuan")
            Case keycode.StartsWith("mxwsnnnkn")
            Case keycode.StartsWith("lnssthjan")
            Case keycode.StartsWith("mxwvnnnun")
            Case keycode = "qdsxyqdknt"
            Case keycode.StartsWith("qiluqsfm")
            Case keycode.StartsWith("gttuteda")
            Case keycode.StartsWith("gkqvbqrc")
            Case keycode.StartsWith("gtsugnuin")
            Case keycode.StartsWith("aqtxtwoj")
            Case keycode = "uphsmjulnt"
            Case keycode = "uphsmjulnk"
            Case Else
                Return False
        End Select
        Dim utype As String
        ' The fourth character of the code picks the edition wording in the message, and any
        ' unlisted character leaves it blank.
        Select Case Mid(keycode, 4, 1)
            Case "s"
                utype = "Standard Edition"
            Case "x"
                utype = "Extended Edition"
            Case "u"
                utype = "Edition Upgrade"
            Case "v"
                utype = "Version Upgrade"
            Case Else
                utype = ""
        End Select

        ' The message is suppressed in batch mode or when domsg is False, but True is still
        ' returned.
        If Not batchmode And domsg Then MsgBox("Your " & utype & " license is no longer valid. Diagnostic info: " & keycode)
        Return True
    End Function

    Public Function is_rowid_column(ByVal db As AQTDatabase, ByVal colexpression As String) As Boolean
        is_rowid_column = False
        If db Is Nothing Then Return False
        ' The connection's rowid_name is matched case-insensitively, and DB2-type connections also
        ' accept RID.
        If StrComp(db.rowid_name, colexpression, vbTextCompare) = 0 Then
            is_rowid_column = True
        ElseIf db.db2type Then
            If StrComp("RID", colexpression, vbTextCompare) = 0 Then
                is_rowid_column = True
            End If
        End If
    End Function

End Module
