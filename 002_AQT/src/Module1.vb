Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports aqtdbinterface

Partial Module Module1

    ''' <summary>
    ''' Every member of this module is one shared instance for the whole process, reachable
    ''' unqualified from every form. A value passed between forms through these fields must be set
    ''' before the other form reads it. Collection fields start as Nothing, and a
    ''' Microsoft.VisualBasic.Collection is indexed from 1.
    ''' </summary>
    Public fonts_changed As Collection 'fonts that may be changed for screens
    Public sql_toolbar_onerow As Boolean 'sql toolbar on one row (default is Yes for underwrite)
    Public sql_toolbar_width As Integer 'sql toolbar width if sql_toolbar_onerow = True
    Public aqtver As String
    ''' <summary>
    ''' A Date that was never assigned holds Date.MinValue.
    ''' </summary>
    Public date_expiry_checked As Date 'whether the expire date has already been checked

    Public appdir As String

    'AQT message hints: these should be assigned app-wide, and set to an empty string in a form's unload event
    Public helpfile As String
    Public startupmsg As String

    Public HaveDoneChartMessage As Boolean
    ''' <summary>
    ''' Int16 holds at most 32767. With VB's default overflow checking, incrementing past that
    ''' throws OverflowException.
    ''' </summary>
    Public dbatab_seq As Int16
    Public dbasql_seq As Int16
    Public dbaqb_seq As Int16
    Public dbamon_seq As Int16
    Public dbaoraout_seq As Int16

    Public dbachart_seq As Int16
    Public dbadata_seq As Int16

    Public enc_8bit_Ascii As System.Text.Encoding

    Public FirstTimeAQTRun As Boolean

    'info about option profiles
    Public invalid_chars As String
    Public nonprint_chars As Char()

    Public aqtlic_files As Collection
    Public aqtlic_coll As Collection

    Public finddata_filename As String


    Public encsalt As String

    Public GetEnvVariables As Collection

    Public Have_Given_Oracle_Message As Boolean
    Public Have_Given_Oracle_Message2 As Boolean

    Public Const MAXROWSLIMIT As Integer = 10000000
    Public Const MAXCOLSLIMIT As Integer = 100000
    ''' <summary>
    ''' Starts with "--", the SQL line-comment marker, so the rest of such a line is a comment in
    ''' standard SQL.
    ''' </summary>
    Public Const aqtcomm As String = "--aqt"
    Public Const AQTFILE As String = "<aqtfile>"
    ''' <summary>
    ''' A doubled quote inside a VB string literal stands for one character, so DQUOTE is a single
    ''' double-quote character.
    ''' </summary>
    Public Const DQUOTE As String = """"
    Public Const EVALROWS As Integer = 50
    Public Const SQUOTE As String = "'"
    ''' <summary>
    ''' A comma-separated list; splitting on "," gives "YES" and "NO".
    ''' </summary>
    Public Const YN As String = "YES,NO"
    Public Const AUTO_Renamed As String = "(auto)"
    Public Const ZALVITRA As String = "Zalvitra"
    Public Const OPTIONS As String = "Options"
    Public Const FONTS As String = "Fonts"
    Public Const INIFILES As String = "Inifiles"
    Public Const SETTINGS As String = "Settings"
    Public Const CPRINT As String = "Print"
    Public Const SCREENPOS As String = "Screen Positions v11"
    Public Const NONAME As String = "(noname)"
    Public Const NUMINDEXCOLS As Integer = 40
    Public Const SECMSG As String = "For security reasons, this function can not be run"
    Public Const SYSTEM_BUSY As String = "Note: the system is busy - please wait"
    Public Const READONLY_MSG As String = "Cannot save a Read Only file"
    Public Const FUNC_NOT_AVAIL As String = "Function not available"
    Public Const AQTNULL As String = "NULL"
    Public Const AQTNULLB As String = "(null)"
    ''' <summary>
    ''' Ends with a space so that a name appended directly after it stays separated; NOT_SIGNED_ON,
    ''' ADM_CANT_FIND_DEFN and DL_MSG2 follow the same pattern.
    ''' </summary>
    Public Const PK_MSG As String = "Could not find the Primary Key for "
    Public Const EDITION As String = "Edition"
    Public Const EXTENDED As String = "Extended"
    Public Const STANDARD As String = "Standard"
    Public Const EVALUATION As String = "Evaluation"
    Public Const REG_ALPHA As String = "NTKMLQGUZBORYHFCXASPJEVDIW"
    Public Const BLANK As String = " "
    Public Const SEMI As String = ";"
    Public Const PARM_MSG As String = "Parameters have not been enabled. Click on Parameters > View/Edit Parameters (in the Run SQL window) to do this"
    Public Const AQT_DATE As String = "DATE"
    Public Const AQT_TIME As String = "TIME"
    Public Const AQT_TIMESTAMP As String = "TIMESTAMP"
    Public Const AQT_SELECT As String = "select"
    Public Const AQT_ORDERBY As String = "ORDER BY"
    Public Const AQT_WITH As String = "with"
    Public Const AQT_FILEOPEN As String = "FILEOPEN"
    Public Const AQT_FILESAVE As String = "FILESAVE"
    ''' <summary>
    ''' Ends with ". " so a further sentence can be appended directly.
    ''' </summary>
    Public Const REG_EXPIRED_MSG As String = "AQT has exceeded the trial period and has ceased working. "
    Public Const TEMP_REG As String = "TEMP-"
    Public Const REGISTER As String = "Register"
    Public Const V11UPGCODE As String = "v11UpgCode"
    Public Const V11UPGCODETAG As String = "hsqy"
    Public Const NUM_ACTIVATION_SLOTS As Short = 20
    Public Const FAVORITES As String = "Favorites"
    Public Const NULLPTR As Integer = 0
    Public Const AQT_DISTINCT As String = "DISTINCT"
    Public Const AQT_PUBLIC As String = "PUBLIC"
    Public Const AQT_SQL As String = "sql"
    Public Const AQT_JSON As String = "json"
    Public Const AQT_JSONU As String = "JSON"
    Public Const AQT_XML As String = "xml"
    Public Const AQT_XMLU As String = "XML"
    Public Const AQT_GRID As String = "grid"
    Public Const AQT_QUERY As String = "query"
    Public Const AQT_XCF As String = "xcf"
    Public Const AQT_GRD As String = "grd"
    Public Const AQT_SCHEMA As String = "schema"
    Public Const AQT_FILTER_MSG As String = "Double-click for a larger filter window"
    Public Const AQT_SCHEMA_MSG As String = "Select a schema from the drop-down box, or enter a new one"
    Public Const AQT_DBATAB As String = "dbatab"
    Public Const AQT_DBASQL As String = "dbasql"
    Public Const AQT_DBADATA As String = "dbadata"
    Public Const AQT_DBAGUI As String = "dbagui"
    Public Const AQT_DBAFIND As String = "dbafind"
    Public Const AQT_ADMMON As String = "admmon"
    Public Const AQT_MSG_HIGHLIGHT As String = "---------->"
    Public Const PERC As String = "%"
    Public Const AQT_CONTAINS As String = "CONTAINS"
    Public Const AQT_CASE As String = "CASE"
    Public Const AQT_WHEN As String = "WHEN"
    Public Const AQT_END As String = "END"
    Public Const AQT_ELSE As String = "ELSE"
    Public Const AQT_THEN As String = "THEN"
    Public Const AQT_IN As String = "IN"
    Public Const AQT_BETWEEN As String = "BETWEEN"
    Public Const AQT_STARTS_WITH As String = "STARTS WITH"
    Public Const AQT_ENDS_WITH As String = "ENDS WITH"
    Public Const AQT_PERCENT As String = "Percent"
    Public Const AQT_EXISTS As String = "EXISTS"
    Public Const AQT_LIKE As String = "LIKE"
    Public Const AQT_NOLIMIT As String = "No limit"
    Public Const JOINTYPE_INNER As String = "Inner"
    Public Const JOINTYPE_LEFT As String = "Left"
    Public Const JOINTYPE_RIGHT As String = "Right"
    Public Const JOINTYPE_FULL As String = "Full"
    Public Const FILTER_MSG As String = "Filter objects"
    Public Const FILTERS_MSG As String = "Filter schemas"
    Public Const FILTER_MSG2 As String = "Filter entries"
    Public Const AQT_FILTER As String = "Filter"
    Public Const AQTGO As String = "go"
    Public Const DB_NOTHING As String = "No database connection"
    Public Const DBOBJ_NOTHING As String = "Not connected"
    Public Const QUERY_BLANK As String = "Query is blank"
    Public Const AQT_ACTIVATED As String = "Activated"
    Public Const AQT_NOTACTIVATED As String = "Not activated"
    Public Const AQT_PAUSE As String = "Pause"
    Public Const AQT_RESUME As String = "Resume"
    ''' <summary>
    ''' Also starts with "--", so the note is a comment rather than a statement when it sits in SQL
    ''' text.
    ''' </summary>
    Public Const MSGRESYNC As String = "--Note: AQT is unable to generate the SQL for the following change"
    ''' <summary>
    ''' These are .NET custom format strings. "MM" is month and "mm" is minutes, and HH is the
    ''' 24-hour clock. AQT_YMD2 gives 8 digits, AQT_HMS 6 and AQT_YMDHHMMSS2 14, all without
    ''' separators, so such text sorts in time order.
    ''' </summary>
    Public Const AQT_YMD As String = "yyyy-MM-dd"
    Public Const AQT_YMD2 As String = "yyyyMMdd"
    Public Const AQT_HMS As String = "HHmmss"
    Public Const AQT_YMDHHMMSS As String = "yyyy-MM-dd HH:mm:ss"
    Public Const AQT_YMDHHMMSS2 As String = "yyyyMMddHHmmss"
    Public Const AQT_JOBNAME As String = "<jobname>"
    Public Const AQT_DATETIME As String = "<datetime>"
    Public Const AQT_DISC As String = "Database has been disconnected"
    Public Const DEFAULT_FONT As String = "Segoe UI"
    Public Const NOT_SIGNED_ON As String = "You are not signed onto database "
    Public Const ADM_CANT_FIND_DEFN As String = "AQT admin component cannot find definition of object "
    Public Const NUM_CFG_ENTRIES As Integer = 50
    Public Const AQT_MYSQL As String = "mysql"
    Public Const AQT_DB2 As String = "db2"
    Public Const AQT_SQLSERVER As String = "sqlserver"
    Public Const NOTAUTH As String = "You are not authorized to run this function"
    Public Const DL_MSG1 As String = "Unable to activate Document Locator"
    Public Const DL_MSG2 As String = "Cannot connect to the Document Locator repository "
    Public Const DL_MSG3 As String = "The file that you have selected is not managed by Document Locator.  Please select another file and retry."
    Public Const HIST_SEARCH As String = "Search Table"
    Public Const HIST_SQL As String = "SQL"
    Public Const HIST_QB As String = "Query Builder"
    Public Const HIST_UPD As String = "Row Update"
    Public Const HIST_EDIT As String = "Inline Edit"
    Public Const HIST_SCRIPT As String = "Script"
    Public Const HIST_FIND As String = "Find Data"
    Public Const HIST_LINK As String = "Link Table"
    Public Const HIST_MERGE As String = "Merge Table"
    Public Const REDSHIFT As String = "Redshift"
    Public Const SNOWFLAKE As String = "Snowflake"
    Public Const MARIADB As String = "MariaDB"
    Public Const GREENPLUM As String = "Greenplum"
    Public Const DATABRICKS As String = "Databricks"
    Public Const BUBBLE As String = "bubble"
    Public Const GRID_SIMPLE_STYLE As String = "simple"
    Public Const AQTLF As String = "<lf>"
    Public Const QUERYPARM As String = "queryparm"
    Public Const SETPARM As String = "setparm"
    Public Const AQT_TNAME As String = "<tname>"
    Public Const AQT_CONN As String = "conn"
    Public Const END_MODULE As String = "_end"

    'functions for waiting for IBMi processes (eg for response to iSERIES messages)
    Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Int32
    ''' <summary>
    ''' Returns non-zero on success. Each handle should be closed exactly once.
    ''' </summary>
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    ''' <summary>
    ''' Returns 0 on failure. A non-zero handle must later be released with CloseHandle, and a
    ''' non-zero bInheritHandle lets child processes inherit it.
    ''' </summary>
    Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    ''' <summary>
    ''' Blocks the calling thread for dwMilliseconds. On the UI thread the forms stop responding for
    ''' that time.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' ShellExecuteA is the ANSI entry point, so strings are converted to the system code page. A
    ''' return value above 32 means success; 32 or less is an error code.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" _
    Alias "ShellExecuteA" (ByVal hwnd As Int32, ByVal _
    loperation As String, ByVal lpfile As String, ByVal _
    lpparameters As String, ByVal lpdirectory As String, ByVal _
    nshowcmd As Int32) As Int32

    'functions used to get window text via clipboard (used for getting user code)
    Declare Auto Function GetOpenClipboardWindow Lib "user32" _
        Alias "GetOpenClipboardWindow" () As System.IntPtr

    ''' <summary>
    ''' Returns the number of characters copied, not counting the terminating null. cch counts the
    ''' null, so cch = 256 yields at most 255 characters, and lpString needs a capacity of at least
    ''' cch. A zero hwnd, which GetOpenClipboardWindow returns when no window has the clipboard
    ''' open, yields 0.
    ''' </summary>
    Declare Function GetWindowText Lib "user32" _
        Alias "GetWindowTextA" (ByVal hwnd As System.IntPtr, _
        ByVal lpString As System.Text.StringBuilder, ByVal cch As Int32) As Int32

    'API call to get the windows temporary directory
    Declare Function GetTempPath Lib "kernel32.dll" _
    Alias "GetTempPathA" (ByVal nBufferLength As Integer, _
    ByVal lpBuffer As String) As Integer

    'API call for SQLInstallerError
    Public Declare Function SQLInstallerError Lib "ODBCCP32.DLL" (iError As Integer, ByRef pfErrorCode As Integer, ByVal lpszErrorMsg As String, cbErrorMsgMax As Integer, ByRef pcbErrorMsg As Integer) As Integer


    'these are arrays of all the lines currently in the SQL box (one for
    'each set of parms) (so it can redisplay when it redisplays each set of parms)
    Public lstsql_array(30) As String
    ''' <summary>
    ''' VB array bounds are upper indexes, so this array and lstsql_array each hold 31 entries, 0 to
    ''' 30.
    ''' </summary>
    Public lstop_array(30) As String

    'this is the message on whether to display a screen or not (if general_flags is set)
    'note: these are the screen numbers
    '1=diaglec
    '2=diagexec
    '4=createins
    '5=autosql
    '6=lookaccess
    '7=general fields
    '8=lookenv
    '9=index
    '10=open procedure
    Public msgflag(10) As Boolean  'vb 6: default is false

    'these are the parameters entered in the Run SQL screen
    Public Parms(9) As String

    'these variables are for the change indexes code - they were collection
    'objects, but by using standard variables of fixed length, the
    'program runs faster and more reliably and its easier to debug
    'when an error occurs
    'also if some datatype is changed, it is much easier to update these variables
    Public indkeyname(4) As String
    ''' <summary>
    ''' 5 by 41 entries. The second bound equals NUMINDEXCOLS, so index positions 0 to 40 are valid
    ''' for each of the slots 0 to 4.
    ''' </summary>
    Public indname(4, 40) As String
    Public coldbnum(4) As Short
    Public indnum(4) As Short
    Public pkname(4) As String
    Public indunique(4) As Boolean
    Public index_tabname(4) As String
    Public index_dbname(4) As String

    'the next set of variables are used when turning the sql runoutput in a row
    Public query_results_basic(10, 10) As String
    'this is the size of the syntax words array
    Public syntax_words(100) As String

    'this is the startup session (if session is given on command line)
    Public startupsession As String = ""

    'this is the window info array
    Public window_info(50) As AQTWindowInfo

    Public tabinfo(4) As table_info

    'this is the parms array used in batch mode, so parms can be passed by command line as well as read from a file
    Public parmval(20) As String

    'holds info on objects to send to (in Send Table To -> menu)
    'when the same code is called more than once, this array will hold the parameters needed
    Public sendto(10) As sendto_type

    'this array holds the distinct primary key colnames that are in the sql table
    'to be update (it may or may not be all the pk cols for the table)
    'first field = the one based table number (corresponds to "tabnum" in main module

    Public sql_tab_pkcols(20, 20) As String

    'this holds the last op used in the where clause
    'set to initially "" (from load) and cleared to "" by clear_where
    Public sql_where_ops(20) As String

    'holds a set of database/table names - so it does not have to be re-set by form change
    Public seltabs(20) As seltab_type

    ''' <summary>
    ''' Starts fileName and waits for it to exit. With .NET Framework defaults UseShellExecute is
    ''' True, so fileName may be a document opened by its associated program, not only an
    ''' executable. Errors are shown to the user and not rethrown, so the caller cannot tell success
    ''' from failure.
    ''' </summary>
    Sub StartProcessAndWait(fileName As String,
                            Optional winStyle As ProcessWindowStyle = ProcessWindowStyle.Normal)
        Try
            Dim p As New ProcessStartInfo
            Dim x As New Process
            p.FileName = fileName
            p.WindowStyle = winStyle
            ' Process.Start returns Nothing when no new process is started, for example when the
            ' file is handed to an already running program. The next line then throws, and
            ' err_msg_simple reports it like any other failure.
            x = Process.Start(p)
            ' WaitForExit with no timeout blocks the calling thread until the started program
            ' ends. When called from the UI thread, the forms stop repainting until then.
            x.WaitForExit()
        Catch ex As Exception
            err_msg_simple("code > StartProcessAndWait: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Starts fileName the same way as StartProcessAndWait but returns as soon as it is launched.
    ''' The started program then runs on independently. Failures are shown to the user and
    ''' swallowed.
    ''' </summary>
    Sub StartProcess(fileName As String,
                    Optional winStyle As ProcessWindowStyle = ProcessWindowStyle.Normal)
        Try
            Dim p As New ProcessStartInfo
            Dim x As New Process
            p.FileName = fileName
            p.WindowStyle = winStyle
            x = Process.Start(p)
            If x IsNot Nothing Then x.Dispose()
        Catch ex As Exception
            err_msg_simple("code > StartProcessAndWait: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the work files from fromdir to todir in a fixed order: debug file, history, procedure
    ''' history, .udr files, then favorites. If any of the first four steps reports False, the
    ''' function returns False at once and the files for the later steps stay in fromdir. fromdir
    ''' and todir are ByRef, but nothing here reassigns them.
    ''' </summary>
    Function copy_workfiles(ByRef fromdir As String, ByRef todir As String) As Boolean
        ' Because of On Error Resume Next, a runtime error inside a call leaves err with its
        ' earlier value. A throw in step 1 therefore returns False, the Boolean default. A throw
        ' in a later step keeps the previous step's True, so the remaining steps still run.
        On Error Resume Next

        'copy/move various workfiles from one directory to another (eg config/work directory, AQT home directory/work directory)
        Dim err As Boolean


        '1. aqtdebug
        err = movefile("aqtdebug.txt", fromdir, todir, True)
        ' VB names are case-insensitive, so err here is the local Boolean and hides the Err object
        ' inside this function.
        If err = False Then
            copy_workfiles = err
            Exit Function
        End If


        '2. aqt_history*
        err = ModFile.move_files("aqt_history*.txt", fromdir, todir, 0, True)
        If err = False Then
            copy_workfiles = err
            Exit Function
        End If


        '3. aqt_proc_history*
        err = ModFile.move_files("aqt_prochistory*.txt", fromdir, todir, 0, True)
        If err = False Then
            copy_workfiles = err
            Exit Function
        End If


        '4. all .udr files
        err = ModFile.move_files("*.udr", fromdir, todir, 0, True)
        If err = False Then
            copy_workfiles = err
            Exit Function
        End If


        '5. favorites
        err = ModFile.move_files("fav*.txt", fromdir, todir, 0, True)
        If err = False Then

        End If

        ' The favorites step is not checked for failure; its result is simply what the function
        ' returns.
        copy_workfiles = err

    End Function

#Region "Functions for getting batch mode messages"

#End Region

    Public dbenv As aqtdbinterface.aqtdbenv
    Public global_errors As String
    Public Databases As AQTDatabases
    Public DB_Groups As AQTDBGroups
    Public DatabaseGroups As Collection
    Public datafindopt As datafindoptions 'updated version of above
    Public DLIM As Integer
    Public errmsg As String
    Public return_parms As String 'used in multiple screens to return parms
    Public hostname As String
    Public cpuID As String
    Public dec_delimiter_is_comma As Boolean 'if True, then "," is the decimal delimiter in the AQT (global) options
    Public last_result As String
    Public numprefs As Short


    Public db_comp As AQTDatabase
    Public title_comp As String
    Public schema_comp As String
    Public tabname_comp As String
    Public realuser As String
    Public signon_uid As String
    Public signon_pwd As String
    Public signon_dbs As String
    Public quotestrings As Boolean
    Public txtdetail As String
    Public query_sql As String

    'Screen data (to be saved) - Note: x.y where x = screen number, y = control index
    Public msgbox_fontname As String
    Public msgbox_fontsize As Short

    Public sql_fontname As String
    Public sql_fontsize As Short
    Public sql_fontbold As Boolean

    'these variables are used when saving output for various screens
    'used to get the file dir and table for each group (to default the file dir/table name)
    Public savedirs As Collection
    Public savetabs As Collection
    Public saveinsert_fname As Collection ' this is the name of the file where the table was inserted ins the first place (eg for DB2/Unix update in a procedure)
    Public savequerys As Collection

    Public philc As Boolean 'included for ibm only - to give company-related info
    Public testuser As Boolean
    Public aqtv11user As Boolean 'this is true if user is one of us
    Public dbugfile As String
    Public doing_click As Boolean
    Public colinfo_err As String
    Public days_left_in_ee_trial As Short
    Public sql_keywords_file As String
    Public sql_keywords_Intell_file As String
    Public ExitCode As Integer
    Public frmquery_savespecs(,) As String
    Public frmquery_tabname As String
    Public frmquery_query As String
    Public frmquery_CloseOnSearch As Boolean

    Public dbadate_result As String
    ''' <summary>
    ''' This is used to limit file save to every half second (because of a bug where you can do a GotFocus and LostFocus at the same time)
    ''' </summary>
    ''' <remarks></remarks>
    Public last_save_time As Double

    'related to exporting
    Public fname_export As String 'this is the export file name (to be written)
    ''' <summary>
    ''' Arrays declared with empty parentheses are Nothing until ReDim. UBound or indexing before
    ''' then throws, and the same holds for the other open arrays in this module.
    ''' </summary>
    Public last_query_results() As String 'the sql results to differentiate multiline records opt
    Public last_parms() As String 'the parms for the results to differentiate multiline records opt

    Public dbatab_dividorpos1 As Integer
    Public dbatab_dividorpos2 As Integer

    Public bmok As Bitmap
    Public bmcan As Bitmap
    Public bmtab1 As Bitmap
    Public bmtab2 As Bitmap
    Public dbahist_return As Boolean
    Public dbacompform_f As dbadata

    Public dbaselrel_return As QTabJoin 'structure of returned values
    Public dbarename_file As String

    'this is the value which the user has selected to filter on
    Public dbatabfilt_value As String

    Public sqlexec_numrows As Integer

    Public diagrec As String
    Public dodiag As Boolean

    Public lobfileseq As Short 'for lob files (it makes the program start one more than the one found on the disk)
    Public lobfiledir As String
    Public copylobdir As String

    'Enhancement EN02491: batch jobs
    Public batchmode As Boolean 'true if running in batch mode
    Public batch_setexitcode As Boolean 'true if seting exit code in batch mode
    Public batchmode_mode_online As Boolean 'if TRUE, then AQT is connecting via jdbc (meaning in batch online mode)
    Public batchlog As String
    Public startup_dbs As String ' set in sign on (dbconnect) to be used in the batch screen

    Public batchfile As String
    Public batch_fdir As String
    Public startupmode As Short
    Public startupfile As String
    Public oem_mode As Boolean
    Public batchapp As String
    Public batchfilein As String
    Public batchfileout As String

    Public batchfileintime As String

    Public changeconfig As Boolean
    Public changeadmconfig As Boolean 'if true allow the user to change the config and admin config keys
    Public errplace As String 'for error reporting
    Public sortmsg As String

    Public setting_up As String

    'allows for multiple tabs
    Public numtabs As Short
    Public tabnum As Short 'current tab number
    Public savesql As String

    Public history_error As String

    Public last_window_created As dbadata

    Public abort As Boolean
    Public abort2 As Boolean
    Public pause As Boolean
    Public formload As Boolean

    'for debugging
    Public dbug As Boolean

    'used in batch mode to determine whether the output should be written to file
    Public savepatt As String

    Public dbasave_ok As Boolean
    'used in batch mode - set to TRUE if run from file, FALSE if run from screen
    Public dbasave_runfromfile As Boolean
    'this is the file name used in batchmode - set whether run from file or screen (used in batch mode for file error message)
    Public dbasave_fname As String
    'used when saving multiple query results in one file
    Public dbasave_multfiles As Collection 'collection of filenames used (no repeats)


    Public numparms As Short
    Public words() As String
    Public words_count As Short
    Public gotparms As Boolean 'if true, then batch words(2) etc is a parameter
    Public dbamsgwrap As Boolean

    'variables for copying from the edit sql screen
    Public copycoldelim As String
    Public copyrowdelim As String
    Public copyhead As Short
    Public copytype As Short
    Public copysgrid As Xceed.Grid.GridControl
    Public copyquote As Short
    Public copyoptions_changed As Boolean
    Public copyoptions_replacex00 As Boolean
    Public copyoptions_transpose As Boolean

    'used so can retain the message box file name
    Public msgfilename As String
    Public genfilename As String

    Public pk_tabname As String
    Public pk_dbname As String


    Public wintempdir As String

    'storing query results for extract intelligence
    Public query_results(,) As String 'possibly not dimensioned
    Public query_colnames() As String 'possibly not dimensioned
    ''' <summary>
    ''' Short limits these row and column counts and limits to 32767.
    ''' </summary>
    Public query_results_rows As Short
    Public query_results_cols As Short
    Public query_results_row_limit As Short
    Public query_results_col_limit As Short
    Public query_results_rows_basic As Short
    Public query_results_cols_basic As Short

    Public proc_sql As String
    Public proc_rc As Short 'return code for the stored procedure (if applicable)

    'note: this keeps track of the data entered in the join screen while you are designing the SQL for the user
    'I don't think that it matters whether you use and or or or nothing now, so I will stick with or nothing for the join op
    Public modjoinno As Short
    'dbasqlcol - call type
    Public dbasqlcol_calltype As String
    'dbaproclist
    Public getsavedquery As String
    Public dbasource_text As String
    Public monclosemsg As Boolean 'closing message in the monitor routines

    'this holds the default initialization file info for the default profile
    Public default_ini As Collection

    'this variable tells how far back to go (0=connect and noconnect, 1=tablesnoconnect, 2=tablesconnect
    Public tablesonly As Boolean

    'an exit occurred from within a proc
    Public doexit As Boolean

    'NOTE: xa and xw are not used for .NET

    Public xw As Microsoft.Office.Interop.Excel.Workbook 'opens and closes workbook using xlapp FileOpen("spreadsheet_name", NotesToOpen)
    Public xa As Microsoft.Office.Interop.Excel.Application
    Public xlalreadyopen As Boolean
    Public xlfirsttime As Boolean  'first instance where the
    Public prevop As String
    Public prevlevel As Short
    Public showhelper As Boolean  'whether lost the focus or not

    'this holds the new table and database names updated from the dbanewtab form
    Public comresult As String  'tabname and dbname info centrally
    Public dbanewtab_tabonly As Boolean 'tab only allowed (not db.owner.table) (schema = name of the calling table)
    'if true, schema only is allowed - dbanewtab_tabname_id, dbanewtab_schema are passed out
    Public dbanewtab_schemaonly As Boolean
    Public dbanewtab_type As String 'returned type (usually "" for error, "table" for table, "view" for view)

    'these hold the values passed to and from the dbanewtab form
    Public dbanewtab_dbname As String
    Public dbanewtab_tabname As String
    Public dbanewtab_query As String 'the current query for the table
    'note: dbanewtab_schema is the passed in schema as well as the returned value
    Public dbanewtab_schema As String 'this is the passed in schema
    Public dbanewtab_db As AQTDatabase
    Public dbanewtab_tabname_quoted As String 'tabname passed in, quoted (if necessary)
    Public dbanewtab_tname As String 'newly quoted (if necessary) tabname from returned value
    Public dbanewtab_tablelist As Collection 'this is the collection of tables (for if the user is using the find plus)
    'the id values for the table to be used in case there are characters that need quotes
    Public dbanewtab_schema_id As String
    Public dbanewtab_tabname_id As String
    Public dbanewtab_show_objects As Boolean


    Public seljoins As Collection

    'whether the user wants to see the length
    Public msgboxshowlen As Boolean
    Public xgPG As Xceed.Grid.GridControl 'the local datagrid for a rowcol result
    Public dbarowcol_return As Boolean
    Public dbarowcol_val As String
    Public dbarowcol_selected_fromlist As Boolean

    Public datasearch_string As String 'the search string to send to the data search function
    Public datasearch2_string As String 'the second search string (used in @field & @field2 style)
    Public datasearch_style As Short 'can be set to dbafind.chkwords.value (and sent into the data search function)
    Public datasearch_return As Short 'can be set to the data search (words_flag var) on return from the search

    'if form is coming from advanced find with "nosearch" - then don't do the search in data grid form
    'and this variable was set to "nosearch" in the advanced find screen (so 
    'data grid doesn't do the search) - and here it is set to false
    Public DoNotSearch As Boolean 'set in advanced find

    Public search_string As String
    Public search_case As Integer
    Public search_fwd As Integer
    Public search_whole As Integer
    Public search_repl As Boolean
    Public search_return As Boolean
    Public find_sql As dbasql 'this is the form passed in




    'these are variables for highlighting syntax
    'numtabs is set to the number of tabs (# spaces of each tab)
    'tabs is set to 1 for spaces, 2 for tabs
    'autoindent set to 1 for autoindent on, 0 for autoindent off

    Public syntax_numtabs As Short
    Public syntax_tabs As Short
    Public syntax_autoindent As Short


    'this is the delimiter that the batch start programs should use when writing to the parms file (comma for oncmd.exe, space for all others)
    Public batch_delim As String

    Public dbapk_return As Boolean
    Public dbatabexp_ok As Boolean

    Public function_name As String

    'used for intial directory for save and open modules
    Public get_directory_init As String

#Region "Function Declarations"
#End Region

#Region "Registry Functions"

    Public CurrentUserRegName As String 'this is the name of the user registry (CurrentUser or LocalMachine (to hold the app info)
    Public LocalMachineRegName As String


#End Region

    'this is set to True when loading a treegrid, so the OnSelectionChanged is not fired and also OnRelationsChanged is not fired
    Public xgRelLoading As Boolean


#Region "Global Options and option profiles"

    Public opt As AQTGlobalOptions
    Public OptionProfiles As Collection
    Public OptionProfiles_Locked As Boolean

    Public optexpldet As Boolean 'option to show extended details in dbatab
    Public optexpldetpos As Integer
    Public opt_backimage As String
    Public optauthname As String 'author name to use in syntax windows opt1.AuthorName
    Public opt_num_recent_databases As Short

    'this option is set in the datagrid and sql box
    'whether to show the listbox/edit window/data grid together (or separately)
    Public optsql_listboxpos As Short

    'whether to show the data when editing sql
    Public optsql_showdata As Boolean

    'options one at a time
    Public optsql_changed As Boolean
    Public optsql_linenumbers As Boolean
    Public optsql_wrapmode As Boolean
    Public optsql_tab As Short 'how many spaces to tab
    Public opt_always_prompt As Short
    Public opt_use_xp_toolbar As String

    Public opt_always_use_period_delim As Boolean
    Public optsql_cols_sorted As Short 'are the columns alphabetical or schemas/object order
    Public optcompdbs As String 'used in comparing 2 databases - list of dbs that have been sent as file (db1;db2) e.g. LUW;SoftCode
    Public optcomp_compareby As Short
    Public opt_enable_parms As Boolean
    Public opt_fixed_options As String 'whether the options can be changed
    'for sorting in the dbadata grid
    Public optsavesorted As Boolean
    Public optsavesortkey As Short
    Public optsavesortorder As Short 'ascending

    Public opt_plain_menus As Boolean  'plain menu style

    'global options for the log
    Public opt_log_show_state As Boolean
    Public opt_log_show_num As Boolean

    Public opt_script_blank As Boolean
    Public opt_errcodes As String 'stores the list of current error codes string
    Public got_errcodes As Boolean 'if true, then got the error codes

    Public history_filename_new As String
    Public history_filename_proc_new As String
    Public history_filename_export_new As String
    Public history_filename_jobs As String
    Public history_filename_DL As String
    Public history_filename_proc_DL As String


    'not in the options - but shared into the main module and restored by form
    Public hist_show_sql As String

    Public pivot_file As String

    'whether tables in explorer are to show the simple or colorful menus
    Public optexp_simple_menus As Boolean
    Public optexp_admin_toolbar_location As String

#End Region

    Public CurrentCulture As System.Globalization.CultureInfo
    Public LastExcelFileType As String
    Public LastExcelFileTypeLoad As String

    'for sessions
    Public sess As ModSession
    Friend AQTSession As AQT_Session
    Public session_autosave As Boolean
    Public SavingSessionOnExit As Boolean
    Public Const SESS_PREFIX As String = "$"

    Public SessionOpenClose As Boolean 'if true, it just closes the session - no restoring because the user is shutting down
    Public BetaExpiryDate As Date

    Public ClosingAQT As Boolean 'if true, then the user is closing the application

    'for finding data
    Public savefind1 As Collection
    Public savefind2 As Collection

    'list of recent databases (for connecting databases)
    Public recentdbs As Collection 'this is a list of recent databases

    Public audit As AQTAuditInfo

    'used as a switch to see if window needs to be minimized or maximized when restoring in the MDITabControl_close event
    Public mdimax As Boolean

    Public Const NUMCOLSLOTS As Short = 4  'this is the number of column sets - note: should be a variable, but Declare statement does not like a variable
    Public colinfo_lastslot As Short ' this is the last used slot

    Public procparmnum As Short
    Public procparmnum_disp As Short
    Public procretval As Boolean
    Public proc_db As AQTDatabase

    Public pivot_options As pivot_options_type

    'this is the ltstmt types array (global array, since it is used by the find advanced via text tool)
    Public stmt_types As Collection

    Public xdb_join As xdb_join_type 'this holds the criteria to be passed to and from the join screen


    'these are returned values from form pass_where
    Public pass_where_return As Boolean 'whether to return
    Public pass_where_action As String 'action (and/or)

    'whether chosen new gui or old gui in the newtab function
    'set to 0 for no action, 1 for old gui, 2 for new gui on the table given, 3 for new gui on another table
    Public sql_newtab_return As Short

    'if choosing a join, then it will set this to true (otherwise false)
    Public dbajoin_return As Boolean

    Public sql_gui_closing As Boolean 'this is set to TRUE if the screen is closing

    Public sql_where_ops_count As Short

    'this is the comma fields separated from the from table (only filled in with the old gui) (so don't need the sql first)
    Public dbanewtab_comfrom As String

    'if TRUE, then horizontal (default)
    Public sql_linestyle As Boolean
    Public sql_joinlines As Boolean
    Public opt_chgtabs As Boolean


    'if threading calls the second form to load first,
    'setting this to true prevents the user from running something
    'that the dbatab form isn't ready for
    Public gui_setting_up As Boolean

    'for reloading the screen
    Public old_screen_msgid As String

    Public seltabsnum As Short  'number of tables on the SQL screen

    '*************************************************************************************
    'structure for foreign keys/relationships
    Public f_keys As Collection

    'these are global variables used when displaying indexes, foreign keys, referential integrity
    Public fk_tabname As String
    Public fk_dbname As String


    '**********************************************************************************************
    'these are global variables used for indexing - they will hold values used for the index function
    Public ix_schema As String 'the index schema
    Public ix_dbname As String  'database name where the index is
    Public ix_tabname As String   'the table name
    Public ix_list As Collection  'this is the collection of indexes
    Public history_filename As String
    Public history_filename_proc As String


    ''' <summary>
    ''' The parms_ arrays are filled independently. Code that walks them in parallel relies on them
    ''' being ReDim'd to the same bound.
    ''' </summary>
    Public parms_value() As String
    Public parms_type() As String
    Public parms_len() As Integer 'for character types says the length so the "enter parms" screen doesn't trunc the parm value
    Public parms_filedir() As String
    Public parms_filetype() As String
    Public parms_idparms() As String
    Public parms_idparmvalue() As String 'for lookup tables if being used as idparms
    Public sql_parms_value() As String  'the list of parm values (entered in from the Run SQL/join/where clause screen
    Public sql_parms_ptype() As Short  'a parm type for sql only (1=question mark, 2=colon,3=colon:parmname)
    Public sql_parms_dtype() As String 'data type
    Public sql_gotparms() As Integer  'flag to say if the parms value = the default value or not
    Public sql_parms_outfile() As String 'used when sending output to the output file (to replace parms)
    Public sql_gotsomeparms As Boolean 'set to if there are any parms for the sql command

    ''' <summary>
    ''' A local named x, such as the Process variable in StartProcessAndWait, shadows this
    ''' module-level x within that method.
    ''' </summary>
    Public x As Short  'used for language ambiguity
    Public opt_flag As String 'used in startup check global options variable ("all", "none", "version"
    Public optmdialign As Short
    Public optmdisize As Short
    Public oldoptmdialign As Short
    Public optmdicap As Short

    'can set to show the tab names/window titles instead of icon

    Public outlen As Short
    Public flag1 As Boolean

    Public usercode As String 'AQT customer code number
    Public syscode As String 'system code

    Public ddlfname As String
    Public ddlouttype As String
    Public ddldir As String 'this is the directory to write the SQL to
    Public ddlmask As String 'this is the pattern to write the files for schema migration
    Public ddlopt As ddl_options
    Public loaddatagrid As Boolean
    Public batch_stoponerror As Boolean
    'global variables for the monitor screen

    Public copymsg As String
    Public nonreg_msg As String 'if the version is not registered, user sees this
    Public unreg As String
    Public unreg2 As String
    Public printtit As String

    'for output file seq numbers
    Public outseq As Short
    Public ddlschema As String
    Public copy_msg As String
    Public sqlfilter As String
    Public osqlfilter As String

    'variables used when calling get_vals
    Public get_vals_db As AQTDatabase
    Public get_vals_tname As String
    Public get_vals_cname As String
    Public get_vals_where As String
    Public get_vals_val1 As String
    Public get_vals_val2 As String
    Public get_vals_opt As Short
    Public get_vals_numitems As Integer
    Public get_vals_coltype As String
    Public TS_SelectColor As Color
    Public TS_SelectColorBorder As Color
    Public TS_CheckedColor As Color
    Public TS_CheckedColorBorder As Color
    Public TS_PressedColor As Color
    Public TS_PressedColorBorder As Color
    Public TS_BackColor As Drawing.Color

#Region "Batch Parms variables"
    Public batch_parms As Collection 'this holds the batch parms (parm name, parm value, description)
    'this is the collection of odbc PROFILE parms - for the list sign ons screen to populate the checkboxes 
    Public odbc_parms As Collection
    Public batch_parms_filename As String
    Public batch_parms_changed As Boolean

#End Region
    Public batch_script_file As String 'this is the script file to use in batch mode

#Region "DB2 Constants"
    ''' <summary>
    ''' 1440 twips per inch divided by 25.4 mm per inch is about 56.69, so 10 mm is about 567 twips.
    ''' </summary>
    Public Const TwipsPerMM As Double = 56.7

    ''' <summary>
    ''' These are the ODBC SQLGetInfo information types and must keep these exact numbers, because
    ''' drivers interpret them. SQL_INFO_FIRST is the lowest code and equals SQL_ACTIVE_CONNECTIONS.
    ''' </summary>
    Public Const SQL_INFO_FIRST As Integer = 0
    Public Const SQL_ACTIVE_CONNECTIONS As Integer = 0
    Public Const SQL_ACTIVE_STATEMENTS As Integer = 1
    Public Const SQL_DATA_SOURCE_NAME As Integer = 2
    Public Const SQL_DRIVER_HDBC As Integer = 3
    Public Const SQL_DRIVER_HENV As Integer = 4
    Public Const SQL_DRIVER_HSTMT As Integer = 5
    Public Const SQL_DRIVER_NAME As Integer = 6
    Public Const SQL_DRIVER_VER As Integer = 7
    Public Const SQL_FETCH_DIRECTION As Integer = 8
    Public Const SQL_ODBC_API_CONFORMANCE As Integer = 9
    Public Const SQL_DBMS_NAME As Integer = 17
    Public Const SQL_DBMS_VER As Integer = 18
    Public Const SQL_ACCESSIBLE_TABLES As Integer = 19
    Public Const SQL_PROCEDURES As Integer = 21
    Public Const SQL_CONCAT_NULL_BEHAVIOR As Integer = 22
    Public Const SQL_CURSOR_COMMIT_BEHAVIOR As Integer = 23
    Public Const SQL_CURSOR_ROLLBACK_BEHAVIOR As Integer = 24
    Public Const SQL_DATA_SOURCE_READ_ONLY As Integer = 25
    Public Const SQL_DEFAULT_TXN_ISOLATION As Integer = 26
    Public Const SQL_EXPRESSIONS_IN_ORDERBY As Integer = 27
    Public Const SQL_IDENTIFIER_CASE As Integer = 28
    Public Const SQL_IDENTIFIER_QUOTE_CHAR As Integer = 29
    Public Const SQL_MAX_COLUMN_NAME_LEN As Integer = 30
    Public Const SQL_MAX_CURSOR_NAME_LEN As Integer = 31
    Public Const SQL_MAX_OWNER_NAME_LEN As Integer = 32
    Public Const SQL_MAX_PROCEDURE_NAME_LEN As Integer = 33
    Public Const SQL_MAX_QUALIFIER_NAME_LEN As Integer = 34
    Public Const SQL_MAX_TABLE_NAME_LEN As Integer = 35
    Public Const SQL_MULT_RESULT_SETS As Integer = 36
    Public Const SQL_MULTIPLE_ACTIVE_TXN As Integer = 37
    Public Const SQL_OUTER_JOINS As Integer = 38
    Public Const SQL_OWNER_TERM As Integer = 39
    Public Const SQL_PROCEDURE_TERM As Integer = 40
    Public Const SQL_QUALIFIER_NAME_SEPARATOR As Integer = 41
    Public Const SQL_QUALIFIER_TERM As Integer = 42
    Public Const SQL_SCROLL_CONCURRENCY As Integer = 43
    Public Const SQL_SCROLL_OPTIONS As Integer = 44
    Public Const SQL_TABLE_TERM As Integer = 45
    Public Const SQL_TXN_CAPABLE As Integer = 46
    Public Const SQL_USER_NAME As Integer = 47
    ''' <summary>
    ''' -1 has the same bit pattern as 0xFFFFFFFF, which WaitForSingleObject treats as no timeout.
    ''' </summary>
    Public Const INFINITE As Short = -1
    ''' <summary>
    ''' Access right for OpenProcess that is needed before the process handle can be waited on with
    ''' WaitForSingleObject.
    ''' </summary>
    Public Const SYNCHRONIZE As Integer = &H100000
    ''' <summary>
    ''' SQLSpecialColumns identifier types. 1 asks for the columns that best identify a row; 2 asks
    ''' for the columns updated automatically when any value in the row changes.
    ''' </summary>
    Public Const SQL_BEST_ROWID As Integer = 1
    Public Const SQL_ROWVER As Integer = 2

#End Region

End Module
