' Carries the parsed pieces of one SQL statement: its text, the clause texts, each clause's start
' position, the table names, a table_list of table and correlation pairs, and flags for union,
' WITH, distinct and grouping. Option Strict On applies to this file, so it allows no implicit
' narrowing conversions.
Option Explicit On
Option Strict On
Friend Class query_info
    Public sql As String = ""
    Public sql_original As String = ""
    Public db As AQTDatabase = Nothing
    Public stmt_type As String = ""
    Public type As String = ""
    Public procquery As Boolean = False
    Public procname As String = ""
    Public tabname As String = ""
    Public tabname_quoted As String = ""
    Public wrapper As String = ""
    ''' <summary>
    ''' The counts and the pos_ fields start at -1 until set, whereas pos_with starts at 0.
    ''' </summary>
    Public tabs_count As Short = -1
    Public groupquery As Boolean = False
    Public distinct As Boolean = False
    Public into As String = ""
    Public tablist As String = ""
    Public collist As String = ""
    Public Where As String = ""
    Public group As String = ""
    Public having As String = ""
    Public order As String = ""
    Public numtabs As Short = -1
    Public ReadOnly_Renamed As Boolean = False
    Public tab1 As String = ""
    Public tab1_quoted As String = ""
    Public pos_sel As Integer = -1
    Public pos_from As Integer = -1
    Public pos_having As Integer = -1
    Public pos_order As Integer = -1
    Public pos_where As Integer = -1
    Public pos_group As Integer = -1
    Public pos_collist As Integer = -1
    Public table_list As New Collection
    Public Class table_list_type
        Public table As String
        Public correl As String
    End Class
    Public is_union As Boolean = False
    Public Comments As String
    Public EndBit As String = ""
    Public SelBit As String = ""
    ''' <summary>
    ''' Unlike table_list, this collection is not created here and starts as Nothing.
    ''' </summary>
    Public tabexpressions As Collection
    Public TopClauseText As String 'this is the text to replace the SELECT ... TOP xx part
    Public pos_with As Integer = 0
    Public is_with As Boolean = False
    Public has_all_clause As Boolean = False
    ''' <summary>
    ''' Each instance creates its own QueryCommands unless qc is reassigned.
    ''' </summary>
    Private vqc As New QueryCommands
    Public Property qc() As QueryCommands
        Get
            Return vqc
        End Get
        Set(ByVal Value As QueryCommands)
            vqc = Value
        End Set
    End Property
    Public BuildParmsPanel As Boolean = True
    Public DoingRefresh As Boolean = False
    Public DoNotDoSafeMode As Boolean = False
End Class
