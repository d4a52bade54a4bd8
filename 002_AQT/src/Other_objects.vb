' Collects shared helper routines and small data-holder classes for the query tool. The main
' routine, do_sql_mult, runs a collection of SQL statements one at a time through do_sql_new. For
' each statement it strips comments according to the database options, follows a database switch
' made by a statement, logs statements and results to a file, and stops on errors according to its
' flags. It reads and writes shared module state such as gotparms, abort, batchmode and opt, and
' it reports the overall outcome through the ByRef result and procok. The other classes hold
' settings for tables, columns, pivots, database lists and cross-database joins, and DB_list_type
' can write itself to and read itself from a semicolon-delimited record.
Option Strict Off
Option Explicit On

Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Grid
Imports System.Security.Principal
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.XlsIO
Imports aqtdbinterface
Imports Xceed.Editors
Imports Syncfusion.UI.Controls

Partial Module Module1

    ''' <summary>
    ''' Name/value pair whose ToString returns only the name, so a list control that shows it
    ''' displays the name.
    ''' </summary>
    Friend Class env_var
        Public envname As String
        Public envvalue As String
        Public Overrides Function ToString() As String
            Return envname
        End Function
    End Class

#Region "Multiple Statement SQL (RunSQL)"

    ''' <summary>
    ''' Each item in sqllines is either a file_sql_line, which carries the statement and its source
    ''' line number, or a plain SQL string. startline is 1-based. result and procok are overwritten
    ''' for each statement and then replaced by a summary of the whole run.
    ''' </summary>
    Friend Sub do_sql_mult(ByVal db As AQTDatabase, ByVal sqllines As Collection, ByRef result As String, ByRef procok As Boolean, Optional ByVal queryname As String = "", _
        Optional ByVal stoponerror As Boolean = True, Optional ByVal stopondroperror As Boolean = False, Optional ByVal keepcomments As Boolean = False, Optional ByVal logfile As String = "", Optional ByVal onlylogerrors As Boolean = True, Optional ByVal startline As Integer = 1, _
        Optional ByVal alwayspromptparms As Boolean = True, Optional ByVal button_id As String = "", _
        Optional ByVal qr As AQTQueryReq = Nothing, Optional ByVal ca As System.Windows.Forms.Button = Nothing, Optional ByVal sb As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByVal smode As String = "S")


        Dim routine As String = "Module1>do_sql_mult"
        Dim n As Integer
        Dim lineno As Integer
        Dim t As aqttimer
        Dim fqueryname As String
        Dim qtext As String
        Dim fileline As String
        Dim db2 As AQTDatabase
        Dim errdesc As String
        Dim squeryname As String
        Dim numerr As Integer
        Dim numexported As Integer
        Dim stopped As Boolean
        Dim separate_window As System.Windows.Forms.Form
        Dim grid_in_separate_grid_window As Boolean
        Dim export_opts As ModExport.export_options_type
        Dim dboutput As dbadata
        Dim g As Xceed.Grid.GridControl
        Dim stmtdesc As String
        Dim str1, str2, str3 As String
        Dim stmt As file_sql_line
        Dim s As String
        Dim flag_in As Boolean
        Dim flag_out As Boolean

        Try
            ' The timer starts before any work so that the elapsed time added to the final message
            ' covers the whole run.
            t = New aqttimer(1)
            numerr = 0
            dboutput = Nothing
            g = Nothing
            ' Clearing the shared gotparms flag makes the first statement gather parameter values
            ' again instead of reusing values from an earlier run.
            gotparms = False
            grid_in_separate_grid_window = False
            separate_window = Nothing

            ' In batch runs the caller's smode is replaced with "N" before the loop adjusts the
            ' mode.
            If batchmode Then smode = "N"
            If startline < 1 Then startline = 1

            ' With no log file given, the log goes to runsql_errorlog.txt in the default
            ' directory, and any existing file there is deleted before the first entry is written.
            If logfile = "" Then
                logfile = opt.defdir.value & "\runsql_errorlog.txt"
            End If
            DeleteFile(logfile)

            If dbug Then
                str1 = "do_sql_mult"
                str2 = "NumStmts=" & CStr(sqllines.Count)
                str3 = "Logfile=" & logfile
                mod_trace(str1, str2, str3, "", "", "", "", "", "")
            End If

            errdesc = ""
            result = ""
            squeryname = ""
            stopped = False

            ' The request object is reset at the start so that settings from an earlier run are
            ' not carried over.
            If Not qr Is Nothing Then
                qr.button_id = button_id
                qr.ResetSettings()
            End If

            ' The button passed as ca stays enabled while statements run, and the Try block at the
            ' end disables it again, including after an exception.
            If Not ca Is Nothing Then ca.Enabled = True

            ' Export options are loaded once and shared by every statement in the run.
            export_opts = New ModExport.export_options_type(False)
            export_opts.GetSavedOptions(False)

            stmtdesc = ""

            For n = startline To sqllines.Count

                ' stmtdesc changes only for file_sql_line items, so a plain string item keeps the
                ' line description of the last file_sql_line before it.
                If TypeOf sqllines.Item(n) Is file_sql_line Then
                    stmt = sqllines.Item(n)
                    qtext = stmt.sql
                    stmtdesc = " (line " & stmt.lineno & ") "
                Else
                    qtext = sqllines.Item(n)
                End If

                ' The status label is refreshed only when n is a multiple of SQL_ODBC_VER, which
                ' limits redraws on long scripts. The text includes the running error count held
                ' in errdesc.
                If Not sb Is Nothing And n Mod SQL_ODBC_VER = 0 Then
                    sb.Text = "Running statement " & n.ToString & " of " & CStr(sqllines.Count) & stmtdesc & errdesc
                End If

                ' When every statement is logged, its text is written before it runs. When only
                ' errors are logged, the text is written after it runs, and only if it failed.
                If logfile <> "" And Not onlylogerrors Then
                    s = "Statement " & n & stmtdesc & vbCrLf & qtext
                    save_file(logfile, s, True, True, False, False, False, False)
                End If

                ' Each statement gets its own query name with its index appended, so queryname "Q"
                ' at n = 3 gives "Q(3)".
                If queryname <> "" Then
                    fqueryname = queryname & "(" & n & ")"
                Else
                    fqueryname = ""
                End If

                ' Modes that begin with "F" are never changed here. "S" becomes "T" on the first
                ' pass. Once results have moved to a separate grid window the mode is "A", and "A"
                ' with no grid falls back to "S", which the next pass turns into "T".
                If Left$(smode, 1) <> "F" Then
                    If smode = "S" Then smode = "T"
                    If grid_in_separate_grid_window Then smode = "A"
                    If smode = "A" And g Is Nothing Then smode = "S"
                End If

                SQLHistory.runfrom = HIST_SCRIPT

                ' With alwayspromptparms set, every statement gathers parameters again. Otherwise
                ' values gathered once carry forward through gotparms.
                If alwayspromptparms Then gotparms = False

                ' db2 is cleared before each statement so that a database change is detected only
                ' for the statement that made it.
                db2 = Nothing
                ' If the remove-comments option is on and keepcomments is False, all comments are
                ' stripped. Otherwise only leading comments are stripped, except that the text is
                ' used unchanged when the retain-leading-comments option is on and keepcomments is
                ' False.
                If opt.remove_comments(db) And Not keepcomments Then
                    fileline = remove_comments(qtext, True)
                Else
                    If Not opt.sql_retain_comments_at_top(db) Or keepcomments Then
                        fileline = remove_comments_from_start_of_sql(qtext)
                    Else
                        fileline = qtext
                    End If
                End If

                squeryname = ""

                ' Lets pending window messages run between statements so the UI stays responsive
                ' during a long script.
                System.Windows.Forms.Application.DoEvents()
                ' A statement that is empty after comment removal, such as a line holding only
                ' comments, counts as a success with zero rows and is not sent to do_sql_new.
                If Len(fileline) > 0 Then
                    If Not qr Is Nothing Then
                        qr.queryname = fqueryname
                        qr.querytime = ""
                    End If
                    ' After this call the loop reads procok, result, db2 and g to decide logging,
                    ' a database switch and how later statements show their output.
                    do_sql_new(db, fileline, routine, opt.maxrows(db), opt.maxcol(db), g, smode, procok, result, lineno, False, sb, ca, Nothing, gotparms, False, False, False, True, Nothing, dboutput, False, False, 1, flag_in, 1, opt.hist_inc_script(db), False, True, False, True, False, False, flag_out, Nothing, False, True, db2, Nothing, Nothing, Nothing, Nothing, qr, squeryname, export_opts, True)

                Else
                    procok = True
                    squeryname = ""
                    result = "No SQL statement"
                    sqlexec_numrows = 0
                    If Not qr Is Nothing Then qr.elap = 0
                End If

                ' When the statement left a different database in db2, every later statement runs
                ' against that database, and a successful statement reports the change in result.
                If Not db2 Is Nothing And Not Object.Equals(db, db2) Then
                    db = db2
                    If procok Then result = "Database changed to " & db.name
                End If

                ' A failed statement is always logged. A successful one is logged only when
                ' onlylogerrors is False. In errors-only mode the statement text is written here,
                ' since it was not written before the statement ran.
                If logfile <> "" And (Not procok Or Not onlylogerrors) Then
                    If onlylogerrors Then
                        s = "Statement " & n & stmtdesc & vbCrLf & qtext
                        save_file(logfile, s, True, True, False, False, False, False)
                    End If
                    s = result & vbCrLf
                    save_file(logfile, s, True, True, False, False, False, False)
                End If

                ' The first grid produced, when the option for one shared window is on and grid
                ' format is off, fixes the form that holds it. Later statements then use mode "A",
                ' and that form is shown at the end.
                If Not g Is Nothing And opt.mult_same_window2(db) And Not grid_in_separate_grid_window And Not opt.grid_format(db) Then
                    grid_in_separate_grid_window = True
                    separate_window = g.FindForm
                    If TypeOf separate_window Is dbadata Then dboutput = CType(separate_window, dbadata)
                End If

                ' After an export statement the mode becomes "FP". Because it begins with "F", the
                ' mode block above keeps it for all remaining statements.
                If Not qr Is Nothing Then
                    If qr.has_export_stmt Then
                        smode = "FP"
                    End If
                End If

                ' Every statement reached is counted, including empty and failed ones, and this
                ' count goes into the summary.
                numexported += 1

                DoEvents()

                ' Failures add to the error count shown in status text. Statements whose
                ' comment-free text starts with "drop " are governed by stopondroperror and all
                ' others by stoponerror. With the default flags, a failed drop continues and any
                ' other failure stops the run.
                If Not procok Then
                    numerr += 1
                    errdesc = " (" & format_word("error", numerr, False) & ")"
                    Dim f As String = Trim(remove_comments(qtext, False))
                    If f.StartsWith("drop ", StringComparison.OrdinalIgnoreCase) Then
                        If stopondroperror Then
                            stopped = True
                        End If
                    Else
                        If stoponerror Then
                            stopped = True
                        End If
                    End If

                    ' Leaving the loop early keeps n at the failing statement, which the stopped
                    ' message reports.
                    If stopped Then Exit For
                End If

                ' The shared abort flag is checked after each statement, so the statement already
                ' running always finishes.
                If abort Then Exit For

            Next n

            ' Abort takes precedence over an error stop, and procok describes the whole run, not
            ' the last statement.
            If abort Then
                result = "Processing aborted after processing " & CStr(numexported) & " statements" & errdesc
                procok = False
            ElseIf stopped Then
                result = "Processing stopped due to error at statement " & CStr(n) & stmtdesc & vbCrLf & result
                procok = False
            Else
                result = "Completed processing " & CStr(numexported) & " statements" & errdesc
                procok = True
            End If

            result = result & " (" & t.GetElapsed & " secs)"
            If Not sb Is Nothing Then sb.Text = result

            If dbug Then
                mod_trace(routine, result, "", "", "", "", "", "", "")
            End If

            ' The separate result window is shown and brought to the front once, after all
            ' statements have finished.
            If grid_in_separate_grid_window And Not separate_window Is Nothing Then
                separate_window.Show()
                separate_window.Activate()
            End If

            If outseq > 0 Then
                get_data_file_msg(export_opts)
            End If

        Catch e As Exception
            ' Any exception ends the run, sets procok to False and returns the exception message
            ' in result.
            err_msg_simple(routine, e.Message, "")
            procok = False
            result = "Error running SQL " & e.Message
        End Try
        ' Kept in its own Try so the button is disabled after both the normal path and the error
        ' path, and any failure while disabling it is ignored.
        Try
            If Not ca Is Nothing Then
                ca.Enabled = False
            End If
        Catch e As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows the dialog in mode "X" only when the extended license check fails and msgflag(4) is
    ''' set. The flag is cleared first, so the dialog appears once until something sets the flag
    ''' again.
    ''' </summary>
    Friend Sub ShowExtendedEvalMsg()
        If Not IsLicensedExtended() And msgflag(4) Then
            msgflag(4) = False
            dbaabout2.mode = "X"
            dbaabout2.showingabout = False
            dbaabout2.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when qr is Nothing, when there are no parameters, when the user accepts the
    ''' dialog, or when an exception occurs. It returns False only when the dialog is cancelled.
    ''' Set-parameters are processed twice, once before the dialog (True) and once after it (False).
    ''' </summary>
    Friend Function ShowParmsDialog(ByVal qr As AQTQueryReq, ByVal db As AQTDatabase, ByVal process_all_setparms As Boolean) As Boolean
        Dim return_value As Boolean = True
        Try
            If Not qr Is Nothing Then
                If Not qr.qc.queryparms Is Nothing Then
                    If NumSetParms(qr.qc.queryparms) > 0 Then
                        ProcessSetParms(qr.qc.queryparms, db, True, process_all_setparms)
                    End If
                    If NumQueryParms(qr.qc.queryparms) > 0 Then
                        dbaparms.queryparms = qr.qc.queryparms
                        dbaparms.showing_odbc_parms = False
                        dbaparms.db = db
                        dbaparms.called_from_dosql = False
                        dbaparms.testmode = False
                        dbaparms.ShowDialog()
                        ' Cancelling clears all parameters and skips the second set-parameter
                        ' pass.
                        If dbaparms.parmsOK = False Then
                            qr.qc.queryparms.Clear()
                            return_value = False
                            Exit Try
                        End If
                    End If
                    ' Marks parameters as gathered in the shared gotparms flag, which do_sql_mult
                    ' resets.
                    gotparms = True
                    If NumSetParms(qr.qc.queryparms) > 0 Then
                        ProcessSetParms(qr.qc.queryparms, db, False, process_all_setparms)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ShowParmsDialog = return_value
    End Function

    ''' <summary>
    ''' Adds the counts of pending updates and rows only when NumUpdates is positive. A missing
    ''' database or connection object, or any exception, leaves the plain text "Transaction Mode".
    ''' </summary>
    Friend Function TransactionModeMessage(ByVal db As AQTDatabase) As String
        Dim answer As String
        answer = "Transaction Mode"
        Try
            If db IsNot Nothing Then
                If db.dbobj IsNot Nothing Then
                    If db.dbobj.NumUpdates > 0 Then
                        answer &= " (" & format_word("update", db.dbobj.NumUpdates, False) & ", " & format_word("row", db.dbobj.NumRowsUpdated, False) & " pending)"
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        TransactionModeMessage = answer
    End Function
#End Region '"Multiple Statement SQL (RunSQL)"

#Region "Column functions"

    ''' <summary>
    ''' Pairs a column function's text with its AS name, plus a flag, False by default, for whether
    ''' a table identifier is needed.
    ''' </summary>
    Class Column_function_type
        Public func As String
        Public asname As String
        Public needs_tabid As Boolean
        Public Sub New(ByVal colfunc As String, ByVal col_asname As String, _
            Optional ByVal needs_table_id As Boolean = False)
            func = colfunc
            asname = col_asname
            needs_tabid = needs_table_id
        End Sub
    End Class

#End Region

End Module

Module CodeNet
    ''' <summary>
    ''' Decodes every byte of inData as ASCII, so bytes above 127 become '?' characters.
    ''' </summary>
    Public Function UnicodeToString(ByRef inData() As Byte, ByRef ByteLen As Integer) As String
        Return System.Text.ASCIIEncoding.ASCII.GetString(inData)
    End Function
End Module

Partial Module Module1
    Friend Class aqtlic_parm
        Public parmname As String
        Public parmval As String
    End Class
End Module

#Region "ComparisonAnalysis"
Friend Class compare_obj_typexx
End Class
#End Region

Partial Module Module1

#Region "Sendto definitions"

    Class sendto_type
        Public descr As String
        Public fType As String
        Public prog As String
        Public default_Renamed As Boolean
    End Class

#End Region

#Region "Pivot"

    ''' <summary>
    ''' group_cols holds column names, not item numbers, and stays unallocated until Initialize
    ''' runs.
    ''' </summary>
    Class pivot_options_type
        Public group_cols_num As Short
        ''' <summary>
        ''' VBFixedArray only records the bounds for VB file I/O and does not allocate the array.
        ''' </summary>
        <VBFixedArray(10)> _
        Public group_cols() As String 'THESE ARE COLUMN NAME STRINGS, NOT ITEM NUMBERS
        Public pivot_col As String
        Public analysis_col As String
        Public sort_cols As Boolean
        Public do_pivot As Boolean
        Public no_anal_col As Boolean
        Public pivot_col_type As String
        Public use_buckets As Boolean
        Public num_buckets As Short
        Public bucket_vals() As String 'upper limits
        Public buckets_inc_null As Boolean
        Public buckets_inc_last As Boolean
        Public tabulation As Boolean

        ''' <summary>
        ''' Allocates group_cols with indexes 0 to 10 and must be called before any group column is
        ''' stored.
        ''' </summary>
        Public Sub Initialize()
            ReDim group_cols(10)
        End Sub

        ''' <summary>
        ''' Builds a one-line text of the settings with Booleans written as True/False.
        ''' group_cols_num, bucket_vals and the bucket null and last flags are left out.
        ''' </summary>
        Public Function Export() As String
            Dim result As String
            result = "pivotcol=" & pivot_col & " anal=" & analysis_col & " group=" & delimited_list(group_cols, ", ", 0, False) & " sort=" & sort_cols & " do_pivot=" & do_pivot & " no_anal=" & no_anal_col & " pivot_coltype=" & pivot_col_type & " tab=" & tabulation & " use_buck=" & use_buckets & " num_buck=" & CInt(num_buckets)
            Export = result
        End Function

    End Class

#End Region

#Region "Table lists"

    ''' <summary>
    ''' The constructor gives every field an empty or default value and starts cols as an empty
    ''' collection, so code can add to cols straight away.
    ''' </summary>
    Class tablist_type
        Public dbname As String
        Public correl As String
        Public tabname As String
        Public tabname_quoted As String
        Public unqual_tabname As String
        Public unqualified_tabname As String
        Public quoted As Boolean
        Public got_cols As Boolean
        Public got_pks As Boolean
        Public got_fks As Boolean
        Public Left_Renamed As Integer
        Public Width As Short
        Public Top As Integer
        Public Height As Short
        Public f As dbaguitab
        Public deleted_flag As Boolean 'tables are deleted by flagging them and then at the end removing th enon flagged items
        Public qual_tabname As String
        Public subselect As String
        Public genned As Boolean
        Public db As AQTDatabase
        Public cols As Collection 'variable length

        Public Sub New()
            dbname = ""
            correl = ""
            tabname = ""
            tabname_quoted = ""
            unqual_tabname = ""
            unqualified_tabname = ""
            quoted = False
            got_cols = False
            got_pks = False
            got_fks = False
            Left_Renamed = 0
            Width = 0
            Top = 0
            Height = 0
            f = Nothing
            deleted_flag = False
            qual_tabname = ""
            subselect = ""
            genned = False
            db = Nothing
            cols = New Collection
        End Sub
    End Class

    Class seltab_type
        Public Name As String
        Public rownum As Integer
        Public tabnum As Short
        Public Schema As String
        Public tabname As String
        Public tabname_quoted As String
        Public schema_id As String
        Public tabname_id As String
        Public objtype As String
        Public joinwhere As String 'where parent table joins on this table (e.g., emp_id = 7)
        Public dbs As String
    End Class

#End Region

#Region "Command line parms"

    ''' <summary>
    ''' Exception for database errors whose parameterless form uses the message "no database
    ''' connection". The other two constructors pass a message and an inner exception on to
    ''' Exception.
    ''' </summary>
    Friend Class DBErr : Inherits Exception
        Public Sub New()
            MyBase.New("no database connection")
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

#End Region

#Region "Datsbases lists"

    ''' <summary>
    ''' Data source name
    ''' </summary>
    ''' <remarks></remarks>
    Class DB_list_type

        Public dbs As String
        Public uid As String = ""
        Public pwd As String = ""
        Public database As String = ""
        Public prompt_type As Integer
        Public oracle_priv As String = ""
        Public Desc As String
        Public connect_string As String
        Public connect_on_start As Boolean
        Public key As String
        Public driver As String
        Public entrytype As String
        Public registry_key As String 'for win32 datasources

        ''' <summary>
        ''' Case-sensitive test for a connect string that starts with "FileDSN".
        ''' </summary>
        Public ReadOnly Property IsFileDSN As Boolean
            Get
                Return connect_string.StartsWith("FileDSN")
            End Get
        End Property

        ''' <summary>
        ''' Appends the user id in parentheses when one is set, so dbs "Sales" with uid "app" gives
        ''' "Sales (app)".
        ''' </summary>
        Public ReadOnly Property DisplayDb As String
            Get
                Dim s As String
                s = dbs

                If uid <> "" Then
                    s &= " (" & uid & ")"
                End If
                DisplayDb = s
            End Get
        End Property

        ''' <summary>
        ''' Writes ten semicolon-separated fields in the order FromString reads them. With a connect
        ''' string, the database, prompt type and privilege fields are empty and the string is
        ''' quoted in field 8. Without one, field 8 is empty. Semicolons in Desc become spaces so
        ''' they cannot split the record.
        ''' </summary>
        Public Overrides Function ToString() As String
            If connect_string <> "" Then
                ToString = dbs & ";" & uid & ";" & pwd & ";;;;" & """" & Replace(Desc, ";", " ") & """;""" & connect_string & """;" & set_yn(connect_on_start, False) & ";" & entrytype & ";"
            Else
                ToString = dbs & ";" & uid & ";" & pwd & ";" & database & ";" & prompt_type & ";" & oracle_priv & ";""" & Replace(Desc, ";", " ") & """;;" & set_yn(connect_on_start, False) & ";" & entrytype & ";"
            End If
        End Function

        ''' <summary>
        ''' Splits the record into parms(1) to parms(10). Quotes are removed from the description
        ''' and connect string. A non-numeric prompt type reads as 0. Each load gets a new unique
        ''' key and an empty registry_key.
        ''' </summary>
        Public Sub FromString(ByVal recstring As String)
            Dim parms(10) As String
            Dim sXXX As String
            sXXX = ";"
            splitup_line_simple(recstring, sXXX, 10, parms, True, True, True, False, "", False, False, False)
            dbs = parms(1)
            uid = parms(2)
            pwd = parms(3)
            database = parms(4)
            prompt_type = CInt(Val(parms(5)))
            oracle_priv = parms(6)
            Desc = removechar(parms(7), """", False)
            connect_string = removechar(parms(8), """", False)
            connect_on_start = is_yes(parms(9))
            entrytype = parms(SQL_ODBC_VER)
            key = GetUniqueId()
            registry_key = ""
        End Sub

    End Class

#End Region

#Region "Column values"

    Class stmt_type_type
        Public intype As String
        Public outtype As String
        Public Sub New(ByVal in_type As String, ByVal out_type As String)
            intype = in_type
            outtype = out_type
        End Sub
    End Class

#End Region

#Region "Cross database join"

    ''' <summary>
    ''' Holds the statements, databases and join columns for a join across databases. Initialize
    ''' must run before the collections are used, and it also resets the object to no join.
    ''' </summary>
    Class xdb_join_type
        Public xdb_join As Boolean
        Public sql As Collection
        Public db As Collection
        Public joincols As Collection
        Public collist As String
        Public jointype As String
        Public Sub Initialize()
            sql = New Collection
            db = New Collection
            joincols = New Collection
            collist = ""
            jointype = ""
            xdb_join = False
        End Sub


    End Class

#End Region


End Module

#Region "Column values"

''' <summary>
''' Keeps the owning database so typefull can format the type for that database.
''' </summary>
Friend Class column_type
    Private db As AQTDatabase
    Public Name As String
    Public type As String
    Public len_Renamed As Integer
    Public dscale As Short 'scale/precision from repository or database
    Public nulls As String
    Public Desc As String
    Public default_Renamed As String
    Public quote As String 'whether value must be quoted in an insert or update stmt
    Public autoval As Boolean
    Public type_schema As String 'column type schema (not currently used)
    Public colno As Short 'position of column within table (for odbc insert code gen)
    Private vdatatype As String
    Public HiddenCol As Boolean
    Public LenScaleNull As Boolean

    ''' <summary>
    ''' Computed from type on the first read and then cached, so changing type afterwards does not
    ''' change datatype.
    ''' </summary>
    Public ReadOnly Property datatype() As String
        Get
            If vdatatype Is Nothing Then vdatatype = col_type2_string(type)
            datatype = vdatatype
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read from the database, type, length and scale, unlike the cached
    ''' datatype.
    ''' </summary>
    Public ReadOnly Property typefull() As String
        Get
            typefull = format_col_type_new(db, type, len_Renamed, dscale)
        End Get
    End Property

    Public Sub New(ByVal indb As AQTDatabase)
        db = indb
        Name = ""
        type = ""
        len_Renamed = 0
        dscale = 0
        nulls = ""
        Desc = ""
        default_Renamed = ""
        quote = ""
        autoval = False
        type_schema = ""
        colno = 0
        HiddenCol = False
        LenScaleNull = False
    End Sub

End Class

#End Region
