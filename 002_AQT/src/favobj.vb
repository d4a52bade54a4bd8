''' <summary>
''' Describes one favourites entry: the object name and type, database, folder label, description,
''' schema and table identifiers, query number and flags. The constructor sets every string empty,
''' queryno to 0 and both Booleans to False. ToString joins all thirteen fields with "+" in the
''' order they are declared. IsSchemaEntry goes through set_yn, while showpref appears as the
''' Boolean's own text, so a new object ends with "+False".
''' </summary>
Friend Class favobj
    Public entry_type As String
    Public ObjName As String
    Public objtype As String                            'name of container objects 
    Public database As String
    Public folder As String 'this is descriptive label for the category or the instance label
    Public Desc As String
    Public schema_id As String
    Public tname_id As String
    Public tname_id2 As String
    Public queryno As Short
    Public IsSchemaEntry As Boolean
    Public schema As String
    Public showpref As Boolean
    Public Sub New()
        entry_type = ""
        ObjName = ""
        objtype = ""
        database = ""
        folder = ""
        Desc = ""
        schema_id = ""
        tname_id = ""
        tname_id2 = ""
        queryno = 0
        IsSchemaEntry = False
        schema = ""
        showpref = False
    End Sub
    Public Overrides Function ToString() As String
        ToString = entry_type & "+" & ObjName & "+" & objtype & "+" & database & "+" & folder & "+" & Desc & "+" & schema_id & "+" & tname_id & "+" & tname_id2 & "+" & queryno & "+" & set_yn(IsSchemaEntry, False) & "+" & schema & "+" & showpref
    End Function
End Class
