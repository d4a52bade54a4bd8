''' <summary>
''' Represents one output column of a query-builder query. It holds an optional table column with a
''' function wrapper, sort, group and display settings, and an alias, and is identified by a unique
''' key made at construction. colname_formatted and format_aliasname produce the column's text and
''' its alias text. SetValue copies every setting from another QCol except the key and the owning
''' builder.
''' </summary>
Friend Class QCol
    Inherits Object
    Private vtabcol As QTabCol
    Private vcolname As String
    Private vexpression As String
    Private vfunc As String
    Private vsortorder As Short
    Private vsortasc As Boolean
    Private vcolorder As Short
    Private vgrouporder As Short
    Private vshowcol As Boolean
    Private vasname As String
    Private vkey As String
    Private vtextboxindex As Short
    Private QB As aqtQB

    Property colname() As String
        Get
            Return vcolname
        End Get
        Set(ByVal Value As String)
            vcolname = Value
        End Set
    End Property

    Property TabCol() As QTabCol
        Get
            Return vtabcol
        End Get
        Set(ByVal Value As QTabCol)
            vtabcol = Value
        End Set
    End Property
    Property Expression() As String
        Get
            Return vexpression
        End Get
        Set(ByVal Value As String)
            vexpression = Value
        End Set
    End Property
    Property Func() As String
        Get
            Return vfunc
        End Get
        Set(ByVal Value As String)
            vfunc = Value
        End Set
    End Property
    Property SortOrder() As Short
        Get
            Return vsortorder
        End Get
        Set(ByVal Value As Short)
            vsortorder = Value
        End Set
    End Property
    Property SortAsc() As Boolean
        Get
            Return vsortasc
        End Get
        Set(ByVal Value As Boolean)
            vsortasc = Value
        End Set
    End Property
    Property ColOrder() As Short
        Get
            Return vcolorder
        End Get
        Set(ByVal Value As Short)
            vcolorder = Value
        End Set
    End Property
    Property GroupOrder() As Short
        Get
            Return vgrouporder
        End Get
        Set(ByVal Value As Short)
            vgrouporder = Value
        End Set
    End Property
    Property ShowCol() As Boolean
        Get
            Return vshowcol
        End Get
        Set(ByVal Value As Boolean)
            vshowcol = Value
        End Set
    End Property
    Property asname() As String
        Get
            Return vasname
        End Get
        Set(ByVal Value As String)
            vasname = Value
        End Set
    End Property
    ReadOnly Property Key() As String
        Get
            Return vkey
        End Get
    End Property
    Function colname_formatted() As String
        Dim colname As String = ""
        ' With no TabCol the name starts empty. When Func is set, replace_colon combines it with
        ' whatever name was found.
        If vtabcol IsNot Nothing Then colname = vtabcol.formatted_name()
        If Len(vfunc) > 0 Then colname = replace_colon(vfunc, colname)
        colname_formatted = colname
    End Function
    Function format_aliasname() As String
        ' A column with no table column uses its formatted expression text as the alias.
        If vtabcol Is Nothing Then format_aliasname = colname_formatted() : Exit Function
        Dim aname As String
        ' The table column's alias is used only when asname equals it, and otherwise the plain
        ' column name is used. For example, AliasName "CUST" with asname "CUST" gives "CUST",
        ' while asname "C1" gives Colname.
        If vtabcol.AliasName = vasname Then
            aname = vtabcol.AliasName
        Else
            aname = vtabcol.Colname
        End If

        If Len(vfunc) > 0 Then aname = replace_colon(vfunc, aname)
        format_aliasname = aname
    End Function

    Property textboxindex() As Short
        Get
            Return vtextboxindex
        End Get
        Set(ByVal Value As Short)
            vtextboxindex = Value
        End Set
    End Property

    ''' <summary>
    ''' The key stays unchanged, so the copy still has its own identity while taking all other
    ''' settings of ColCopyFrom.
    ''' </summary>
    Sub SetValue(ByVal ColCopyFrom As QCol)
        vtabcol = ColCopyFrom.TabCol
        vcolname = ColCopyFrom.colname
        vexpression = ColCopyFrom.Expression
        vfunc = ColCopyFrom.Func
        vsortorder = ColCopyFrom.SortOrder
        vsortasc = ColCopyFrom.SortAsc
        vcolorder = ColCopyFrom.ColOrder
        vgrouporder = ColCopyFrom.GroupOrder
        vshowcol = ColCopyFrom.ShowCol
        vasname = ColCopyFrom.asname
        vtextboxindex = ColCopyFrom.textboxindex
    End Sub

    Public Overrides Function ToString() As String
        ' Controls that show objects through ToString display the column name.
        Return vcolname
    End Function

    Sub New(ByVal inQB As aqtQB)
        vcolname = ""
        vtabcol = Nothing
        vexpression = ""
        vfunc = ""
        vsortorder = 0
        vsortasc = True
        ' Nothing assigned to a Short gives 0, the same as vsortorder.
        vcolorder = Nothing
        vgrouporder = Nothing
        vshowcol = True
        vasname = ""
        vkey = GetUniqueId()
        vtextboxindex = 0
        QB = inQB
    End Sub
End Class
