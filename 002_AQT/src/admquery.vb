' Holds one reference to query text, plus up to four parameter strings, a run condition, a flag, a
' concatenation string with its delimiter, and the owning admobj. get_sql turns the reference in
' Query into SQL for a given database and group. A bracketed reference is resolved first. A
' leading S then selects a system query by number, and anything else selects a numbered query from
' the group. Database-specific amendments are applied last. sys_qno reads the same Query string
' independently of get_sql. adm must be set before get_sql handles a bracketed reference
' containing "<", because that path reads adm.ParentObj.
Imports VB = Microsoft.VisualBasic
Friend Class admquery
    Private mvarQuery As String
    Private mvarsys_qno As Short
    Private mvarconcat As String

    Private mvarParms() As String
    Private mvarquery_flag As String
    Private mvarrunif As String
    Private mvarconcat_delim As String
    Private mvaradm As admobj
    ''' <summary>
    ''' Returns "" when no text is found. On a runtime error it reports through err_msg_simple and
    ''' returns whatever get_sql held at that point, which starts as the raw Query string.
    ''' </summary>
    Public Function get_sql(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, Optional ByRef show_def_query As Boolean = False) As String
        On Error GoTo err_handler
        Dim sql As String = mvarQuery
        get_sql = sql
        Dim ret As Short
        Dim objStr As String
        Dim query_array(3) As String
        If VB.Left(sql, 1) = "[" Then
            'this is a db dependent query
            If InStr(sql, "<") > 0 Then
                'Then we use the normal sysadmin sub to get the sql
                objStr = adm_gen_sql_obj(db, sql, mvaradm.ParentObj, False, False, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            Else
                ' Drops the first and last characters, so the closing bracket must be the last
                ' character. Example: "[cond,12,S5]" becomes "cond,12,S5", split into
                ' query_array(1) "cond", (2) "12" and (3) "S5".
                objStr = Mid(sql, 2, Len(sql) - 2)
                'take out [ ]
                'given the condition, a simple split works here because there will be no ',' in the sql
                ret = splitup_line_simple(objStr, ",", 3, query_array, True, True, True, True, "", False, False, False)
                ' In the example, a true condition yields "12" and a false one yields "S5".
                If adm_showif(db, query_array(1), Nothing) Then
                    objStr = query_array(2) 'true value
                Else
                    objStr = query_array(3) 'false value
                End If
            End If
        Else
            objStr = sql
        End If
        ' The S test ignores case. Val reads leading digits, so "S5" and "S5x" both give 5, a
        ' non-numeric tail gives 0, and a number above 32767 makes CShort raise an error that
        ' jumps to err_handler.
        If StrComp(VB.Left(objStr, 1), "S", CompareMethod.Text) = 0 Then
            ret = CShort(Val(Mid(objStr, 2)))
            get_sql = Get_System_Query_Text(db, ret)
        Else
            ret = CShort(Val(objStr))
            ' True asks for the group-specific text. The default text is fetched instead when that
            ' comes back empty or show_def_query is set.
            get_sql = adm_get_query_text(dbg, ret, True)
            If get_sql = "" Or show_def_query Then
                'don't have a subclassed version, use the default
                get_sql = adm_get_query_text(dbg, ret, False)
            End If
        End If
        ' The amendments run on whatever text was found, system queries included.
        If db.aqt_type = "4" And opt.as400_sys_naming_convention(db) Then
            get_sql = amend_db2400_system_query(get_sql)
        End If
        If db.aqt_type = "O" Then
            get_sql = amend_oracle_system_query(db, get_sql)
        End If
        If get_sql = "" Then
            If dbug Then
                mod_trace("admquery.get_sql", "***Error: SQL not found", mvarQuery.ToString, "", "", "", "", "", "")
            End If
        End If

        Exit Function
err_handler:
        err_msg_simple("adm_get_sql2", Err.Description, sql)
    End Function

    Public Property [concat_delim]() As String
        Get
            concat_delim = mvarconcat_delim
        End Get
        Set(ByVal Value As String)
            mvarconcat_delim = Value
        End Set
    End Property

    Public Property [runif]() As String
        Get
            runif = mvarrunif
        End Get

        Set(ByVal Value As String)
            mvarrunif = Value
        End Set
    End Property

    Public Property [query_flag]() As String
        Get
            query_flag = mvarquery_flag
        End Get

        Set(ByVal Value As String)
            mvarquery_flag = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property over slots 1 to 4. Other indexes read as "" and writes to them are ignored.
    ''' </summary>
    Default Public Property [Parms](ByVal Index As Short) As String
        Get
            'used when retrieving value of property, on the right side of an assignment.
            'Syntax: Debug.Print X.Parms
            If Index >= 1 And Index <= 4 Then
                Parms = mvarParms(Index)
            Else
                Parms = ""
            End If
        End Get

        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Parms() = 5
            If Index >= 1 And Index <= 4 Then
                mvarParms(Index) = Value
            End If
        End Set
    End Property

    Public Property [concat]() As String
        Get
            concat = mvarconcat
        End Get

        Set(ByVal Value As String)
            mvarconcat = Value
        End Set
    End Property
    ''' <summary>
    ''' Parses Query again rather than reading mvarsys_qno. Unlike get_sql, it needs the rest to be
    ''' fully numeric: "S12" and "s12" give 12, while "S12x" and "12" give 0.
    ''' </summary>
    Public ReadOnly Property sys_qno() As Short
        Get
            Dim str1 As String
            'Used in place of Query (looks cleaner)
            sys_qno = 0
            If Query.ToUpper.StartsWith("S") Then
                str1 = Mid(Query, 2)
                If IsNumeric(str1) Then
                    sys_qno = CShort(Val(str1))
                Else
                End If
            Else
            End If
        End Get
    End Property

    Public Property [Query]() As String
        Get
            Query = mvarQuery
        End Get

        Set(ByVal Value As String)
            mvarQuery = Value
        End Set
    End Property

    Public Property [adm]() As admobj
        Get
            adm = mvaradm
        End Get

        Set(ByVal Value As admobj)
            mvaradm = Value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        mvarQuery = ""
        mvarsys_qno = 0
        mvarconcat = "" '  Stores a concat string that is output
        For i As Short = 1 To 4
            mvarParms(i) = ""
        Next
        mvarquery_flag = ""
        mvarrunif = ""
        mvarconcat_delim = ""
    End Sub

    Public Sub New()
        MyBase.New()
        ' Sizes the array to 0..4 before Class_Initialize_Renamed writes slots 1 to 4. adm stays
        ' Nothing until assigned.
        ReDim mvarParms(4)
        Class_Initialize_Renamed()
    End Sub
End Class
