''' <summary>
''' Holds the settings of one database group: numeric query settings, explain options, string
''' templates, and collections that describe object lists, object trees, object details, keywords
''' and data-find search types. The constructor calls init, which sets everything to defaults,
''' builds four default character search types and gives the group a fresh Key. The Find methods
''' search the configuration collections item by item and return the first entry whose number or
''' type matches. FindObjList and FindObjDetail fall back to the first entry of their collection
''' when nothing matches. FindXrefEntry and FindObjTree return Nothing when nothing matches.
''' </summary>
Class AQTDBGroup

    Public inifile As String

    ''' <summary>
    ''' Both arrays have five slots, indexes 0 to 4, and init resets each col_query and col_parms
    ''' pair together.
    ''' </summary>
    Public col_query(4) As Integer
    Public col_parms(4) As String
    Public acc_query As Short
    Public acc_query2 As Short
    Public acc_user As Short
    Public acc_role As Short
    Public view_query As Short
    Public useparms As Boolean
    Public aqtprocparms As Boolean
    Public proc_query As Short
    Public func_query As Short
    Public func_ret As Short
    Public packsection_query As Short
    Public pk_query As Short
    Public tlist_count As Short
    Public expl_queries As Collection
    ''' <summary>
    ''' Six slots, indexes 0 to 5. Init fills every slot with a new AQTCfgListQuery, so after
    ''' construction none of them is Nothing.
    ''' </summary>
    Public tlist(5) As AQTCfgListQuery
    Public action_count As Short
    Public fktab_query As Short
    Public deptab_query As Short
    Public db2advis As String
    Public db2exfmt As String
    Public dbms_function As String

    Public ObjTree As Collection
    Public ObjList As Collection
    Public ObjDetails As Collection
    Public sysqueries As Collection
    Public dblist_query As String
    Public dbcurrent_query As String
    Public display_coltypes As Collection
    Public insert_coltypes As Collection
    Public funcs As Collection
    Public consts As Collection
    Public actions As AQTCfgActions

    Public ODBC_ColTypes As Collection
    Public object_types As Collection

    Public object_xref As Collection
    Public schema_query As Short
    Public table_query As Short
    Public table_query_tabtype As String
    Public uniq_query As Short
    Public explain_sql As String
    Public explain_sql_parms(20) As String
    Public explain_list As Short
    Public explain_cost As Short
    Public explain_timestamp As Short
    Public explainops As Short
    Public explainstream As Short
    Public explainremarks As Short
    Public explainremarksupd As Short
    Public explainsql As Short
    Public explainsqlopt As Short
    Public explaindelone As Short
    Public explaindelall As Short
    Public explaindelpack As Short
    Public explainstep As Short
    Public explainobj As Short
    Public explainpacklist As Short
    Public explainpackage As Short
    Public pkgsections As Short
    Public monitor_switches As Short
    Public oradbms As String

    Public ObjSearches As Collection
    Public options As Collection
    Public keywords As Collection
    Public keywords2 As String
    ''' <summary>
    ''' Set by init from GetUniqueId. AQTDBGroups uses it as the collection key when adding and
    ''' removing the group.
    ''' </summary>
    Friend Key As String
    Public mode_sql As String
    Public mode_showif As String
    Public disconnect_errcodes As String
    Public sqlparse As Collection
    Public check_oracle_access As Collection

    Public datafind_types As Collection
    Public datafind_changecase As Collection

    ''' <summary>
    ''' One search choice for finding data: a name to display, the column type patterns it covers,
    ''' and a condition template with &lt;colname&gt; and &lt;value&gt; placeholders.
    ''' </summary>
    Class datafind_column_type

        Public displayname As String
        Public coltypes As New Collection
        Public searchstring As String
        Public CanDoCaseIndependentSearch As Boolean = True
        Public searchtype As String
        Public NumericType As Boolean = False

        Public Overrides Function ToString() As String
            Return Me.displayname
        End Function

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so the clone shares the same coltypes Collection
        ''' object as the original.
        ''' </summary>
        Public Function Clone() As datafind_column_type
            Return Me.MemberwiseClone()
        End Function

    End Class

    Class datafind_columns_searched
        Public colname As String
        Public coltype As String
        Public searched As Boolean
        Public comments As String = ""
    End Class

    Public datafind_caseon As Collection
    Public datafind_caseoff As Collection
    Public datafind_caseq As Collection
    Public datafind_lower As String

    Public typeconvs As Collection

    Class typeconv
        Public to_db_type, from_type, to_type, to_len, to_dec As String
    End Class

    Public unionverbs As Collection

    Class AQTsqlparse
        Public location, word1, word2 As String
    End Class

    Public deltab, runproc, runfunc As String
    Public runproc0 As Short
    Public snowflakeprocfix As Boolean


    ''' <summary>
    ''' Every new group goes through init, so all collections exist and Key is assigned before the
    ''' caller sees the object.
    ''' </summary>
    Public Sub New()
        init()
    End Sub

    Sub init()

        Dim i As Short

        For i = 0 To 5 - 1
            Me.col_query(i) = 0
            Me.col_parms(i) = ""
        Next
        Me.acc_query = 0
        Me.acc_query2 = 0
        Me.acc_user = 0
        Me.acc_role = 0
        Me.view_query = 0
        Me.useparms = True
        Me.aqtprocparms = False
        Me.proc_query = 0
        Me.func_query = 0
        Me.func_ret = 0
        Me.packsection_query = 0
        Me.pk_query = 0
        Me.tlist_count = 0
        Me.expl_queries = New Collection
        Me.action_count = 0
        Me.fktab_query = 0
        Me.deptab_query = 0
        Me.db2advis = ""
        Me.db2exfmt = ""
        Me.uniq_query = 0
        Me.dbms_function = ""
        Me.ODBC_ColTypes = New Collection
        Me.sysqueries = New Collection
        Me.schema_query = 0 : Me.table_query = 0
        Me.table_query_tabtype = ""
        Me.dblist_query = "" : Me.dbcurrent_query = ""
        Me.display_coltypes = New Collection
        Me.insert_coltypes = New Collection
        Me.funcs = New Collection
        Me.consts = New Collection
        Me.actions = New AQTCfgActions
        Me.object_types = New Collection
        Me.object_xref = New Collection
        Me.ObjTree = New Collection
        Me.ObjList = New Collection
        Me.ObjDetails = New Collection
        ' The object is new, so this test fails and check_oracle_access stays Nothing after init.
        If Me.check_oracle_access IsNot Nothing Then
            Me.check_oracle_access = New Collection
        End If

        For i = 0 To 5
            Me.tlist(i) = New AQTCfgListQuery
        Next

        Me.explain_sql = ""
        For i = 1 To 20
            Me.explain_sql_parms(i) = ""
        Next
        Me.explain_list = 0
        Me.explain_cost = 0
        Me.explain_timestamp = 0
        Me.mode_sql = ""
        Me.ObjSearches = New Collection
        Me.options = New Collection
        Me.keywords = New Collection
        Me.disconnect_errcodes = ""
        Me.sqlparse = New Collection

        Me.datafind_types = New Collection
        Dim dt As New datafind_column_type
        Dim dt2 As New datafind_column_type
        With dt
            .displayname = "character"
            .coltypes.Add("*char")
            .searchtype = "Contains"
            .CanDoCaseIndependentSearch = True
            .searchstring = "<colname> like '%<value>%'"
        End With
        Me.datafind_types.Add(dt)
        ' Each clone keeps displayname "character" and the shared "*char" coltypes list, and
        ' changes only the search type and template. Adding a type to one of the four entries adds
        ' it to all of them.
        dt2 = dt.Clone
        dt2.searchtype = "Equals"
        dt2.searchstring = "<colname> = '<value>'"
        Me.datafind_types.Add(dt2)
        dt2 = dt.Clone
        dt2.searchtype = "Starts with"
        dt2.searchstring = "<colname> like '<value>%'"
        Me.datafind_types.Add(dt2)
        dt2 = dt.Clone
        dt2.searchtype = "Ends with"
        dt2.searchstring = "<colname> like '%<value>'"
        Me.datafind_types.Add(dt2)

        ' These stay Nothing after init, so code that reads them must test for Nothing first.
        Me.datafind_caseon = Nothing
        Me.datafind_caseoff = Nothing
        Me.datafind_caseq = Nothing
        Me.datafind_lower = Nothing

        Me.unionverbs = ModString.SetDefaultUnionVerbs()

        Me.deltab = "" : Me.runproc = "" : Me.runfunc = ""
        Me.runproc0 = 0
        Me.snowflakeprocfix = True


        ' Calling init again gives a new Key. If the group is already in AQTDBGroups, Remove would
        ' then look up the new key, not the one it was added under.
        Key = GetUniqueId()

    End Sub

    ''' <summary>
    ''' An unmatched menu number returns the first ObjList entry, not Nothing. Nothing comes back
    ''' only when ObjList is empty.
    ''' </summary>
    Function FindObjList(ByVal MenuNumber As Short) As AQTCfgObjList
        'Find a specific ObjList Object, based on Menu Number

        Const MyName As String = "FindObjList"
        Dim ol As AQTCfgObjList

        For Each ol In ObjList
            If ol.menunum = MenuNumber Then
                Return ol
            End If
        Next
        If ObjList.Count > 0 Then
            Return ObjList.Item(1)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Each detail has five type slots, 1 to 5. If none matches, the lookup is retried with only
    ''' the first character. For example, "TX" with no entry retries as "T", and if "T" also has no
    ''' entry, the first ObjDetails item is returned.
    ''' </summary>
    Function FindObjDetail(ByVal ObjType As String) As AQTCfjObjDetail
        'Find a specific ObjDetails Object, based on Object Type
        Const MyName As String = "FindObjDetail"

        For Each od As AQTCfjObjDetail In ObjDetails
            For j As Integer = 1 To 5
                ' An empty ObjType never matches a slot. Because its length is 0, it goes straight
                ' to the default entry.
                If od.obj_type(j) = ObjType And Not ObjType = "" Then
                    Return od
                End If
            Next
        Next

        If Len(ObjType) > 1 Then
            ' The recursion ends because a one-character string takes the Else branch.
            Return Me.FindObjDetail(Microsoft.VisualBasic.Left(ObjType, 1))
        Else
            'Default Object Detail
            If ObjDetails.Count > 0 Then
                If dbug Then mod_trace(MyName, "No entry found for object, so Default entry", ObjType, "", "", "", "", "", "")
                Return ObjDetails.Item(1)
            Else
                If dbug Then mod_trace(MyName, "No entry found", ObjType, "", "", "", "", "", "")
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Unlike FindObjList, there is no fallback here, so callers get Nothing for an unknown xref
    ''' number.
    ''' </summary>
    Function FindXrefEntry(ByVal XRefEntry As Short) As AQTCfgObjectXref
        'Find a specific ObjXrefEntry Object, based on XRef Entry
        For Each ox As AQTCfgObjectXref In object_xref
            If ox.xrefno = XRefEntry Then
                Return ox
            End If
        Next
        Return Nothing
    End Function

    Function FindObjTree(ByVal ObjSeq As Short) As AQTCfgObjTree
        'Find a specific ObjTree Object, based on ObjSeq
        For Each ob As AQTCfgObjTree In ObjTree
            ' Matches on the key field only, so if two entries share a key, the first one in
            ' collection order wins.
            If ob.key = ObjSeq Then
                Return ob
            End If
        Next
        Return Nothing

    End Function

End Class
