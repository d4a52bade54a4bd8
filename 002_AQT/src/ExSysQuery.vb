''' <summary>
''' Holds the settings for one query: its text, its type, the object-type test, the parameter count,
''' a label, its column list and display flags. Initialize resets every field to empty, zero or
''' False, except Replace_Oracle_DBA, which it sets to True, and it gives cols a fresh collection.
''' The constructor calls Initialize, so num_cols can read cols.Count straight after construction.
''' Calling Initialize again drops any columns added so far.
''' </summary>
Friend Class ExSysQuery
    Public querynum As Short
    Public text As String
    Public type As String
    Public objtype As String
    Public objtypecol As Short
    Public objtypetest As String
    Public parm_type As String
    Public num_parms As Short
    Public label As String
    Public cols As Collection
    Public schemalist_query As String
    Public showif As String
    Public flag As String
    Public Replace_Oracle_DBA As Boolean
    Public display_data_as_ascii As Boolean
    Public Sub Initialize()
        querynum = 0
        text = ""
        type = ""
        objtype = ""
        objtypecol = 0
        objtypetest = ""
        parm_type = ""
        num_parms = 0
        label = ""
        cols = New Collection()
        schemalist_query = ""
        showif = ""
        flag = ""
        Replace_Oracle_DBA = True
        display_data_as_ascii = False
    End Sub

    ReadOnly Property num_cols() As Short
        Get
            num_cols = cols.Count
        End Get
    End Property

    Public Sub New()
        Initialize()
    End Sub

End Class
