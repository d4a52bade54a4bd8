''' <summary>
''' Models a join between two query-builder tables. QJoin holds the two tables, the join type and
''' source, and a collection of QJoinCol column pairs. Its sql property turns those pairs into one
''' condition string joined with "and", and jointypefull gives the type name with " Outer" added
''' where it applies. New pairs are made through AddJoinCol, which creates a QJoinCol with a fresh
''' unique key and stores it in JoinCols under that key.
''' </summary>
Class QJoin
    Private vtable1 As QTab
    Private vtable2 As QTab
    Private vjoinwhere As Collection
    Private vjoincols As Collection
    Private vjointype As String
    Private vjoinsource As String
    Private vkey As String
    Private vdesc As String
    Private vline As aqtline
    Property Table1() As QTab
        Get
            Return vtable1
        End Get
        Set(ByVal Value As QTab)
            vtable1 = Value
        End Set
    End Property
    Property Table2() As QTab
        Get
            Return vtable2
        End Get
        Set(ByVal Value As QTab)
            vtable2 = Value
        End Set
    End Property
    Property JoinWhere() As Collection
        Get
            Return vjoinwhere
        End Get
        Set(ByVal Value As Collection)
            vjoinwhere = Value
        End Set
    End Property
    Property JoinCols() As Collection
        Get
            Return vjoincols
        End Get
        Set(ByVal Value As Collection)
            vjoincols = Value
        End Set
    End Property
    Property jointype() As String
        Get
            Return vjointype
        End Get
        Set(ByVal Value As String)
            ' The value passes through text_before with a space delimiter before it is stored;
            ' jointypefull later adds " Outer" to any stored type other than "Inner".
            vjointype = text_before(Value, " ")
        End Set
    End Property
    Property joinsource() As String
        Get
            Return vjoinsource
        End Get
        Set(ByVal Value As String)
            vjoinsource = Value
        End Set
    End Property
    ReadOnly Property Key() As String
        Get
            Return vkey
        End Get
    End Property
    Property desc() As String
        Get
            Return vdesc
        End Get
        Set(ByVal Value As String)
            vdesc = Value
        End Set
    End Property
    Property JoinLine() As aqtline
        Get
            Return vline
        End Get
        Set(ByVal Value As aqtline)
            vline = Value
        End Set
    End Property

    ReadOnly Property jointypefull() As String
        Get
            jointypefull = vjointype
            ' Example: "Left" gives "Left Outer", "Inner" stays "Inner", and the constructor's
            ' initial "0" would give "0 Outer".
            If vjointype <> "Inner" Then
                jointypefull = jointypefull & " Outer"
            End If
        End Get
    End Property
    ReadOnly Property sql() As String
        Get
            sql = ""
            Dim jdef As QJoinCol
            Dim sqltext As String
            Dim joper As String
            For Each jdef In vjoincols
                joper = jdef.JoinOp
                ' Symbol operators such as "=" are joined without spaces (giving text like
                ' a.x=b.y), but a word operator needs spaces on both sides; LCase lets "IN" match
                ' as well.
                If LCase(joper) = "in" Then
                    joper = " " & joper & " "
                End If
                sqltext = jdef.TabCol1.formatted_name(jdef.Func1) & joper & jdef.TabCol2.formatted_name(jdef.Func2)
                ' Pairs are combined with " and " in collection order, and an empty JoinCols
                ' yields an empty string.
                If Len(sql) = 0 Then
                    sql = sqltext
                Else
                    sql = sql & " and " & sqltext
                End If
            Next
        End Get
    End Property
    ''' <summary>
    ''' The pair is stored under its own key, so each join column can be found by that key in
    ''' JoinCols.
    ''' </summary>
    Function AddJoinCol() As QJoinCol
        Dim jdesc As New QJoinCol
        vjoincols.Add(jdesc, jdesc.key)
        Return jdesc
    End Function
    Sub New()
        vtable1 = Nothing
        vtable2 = Nothing
        vjoinwhere = Nothing
        vjoincols = Nothing
        ' CStr(0) sets the type to "0" until a caller assigns a real join type.
        vjointype = CStr(0)
        vjoinsource = ""
        vkey = GetUniqueId()
        vdesc = ""
        vjoinwhere = New Collection
        vjoincols = New Collection
    End Sub


End Class

''' <summary>
''' One column pair of a join, read as TabCol1 JoinOp TabCol2, where each side is wrapped by Func1
''' or Func2 when QJoin.sql formats it.
''' </summary>
Class QJoinCol
    Private vtabcol1 As QTabCol
    Private vtabcol2 As QTabCol
    Private vjoinop As String
    Private vfunc1 As String
    Private vfunc2 As String
    Private vkey As String
    Property TabCol1() As QTabCol
        Get
            Return vtabcol1
        End Get
        Set(ByVal Value As QTabCol)
            vtabcol1 = Value
        End Set
    End Property
    Property TabCol2() As QTabCol
        Get
            Return vtabcol2
        End Get
        Set(ByVal Value As QTabCol)
            vtabcol2 = Value
        End Set
    End Property
    Property JoinOp() As String
        Get
            Return vjoinop
        End Get
        Set(ByVal Value As String)
            vjoinop = Value
        End Set
    End Property
    Property Func1() As String
        Get
            Return vfunc1
        End Get
        Set(ByVal Value As String)
            vfunc1 = Value
        End Set
    End Property
    Property Func2() As String
        Get
            Return vfunc2
        End Get
        Set(ByVal Value As String)
            vfunc2 = Value
        End Set
    End Property
    ReadOnly Property key() As String
        Get
            Return vkey
        End Get
    End Property
    Sub New()
        ' New pairs default to equality with no function on either side, and get a unique key
        ' fixed for the pair's lifetime.
        vjoinop = "="
        vfunc1 = ""
        vfunc2 = ""
        vkey = GetUniqueId()
    End Sub
End Class
