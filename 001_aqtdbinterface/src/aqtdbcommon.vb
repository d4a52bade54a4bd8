''' <summary>
''' Like the other records here, it is a MarshalByRefObject, so a caller in another AppDomain reads
''' and sets its fields through a reference, not a copy.
''' </summary>
Public Class aqtdb_Driver
    Inherits MarshalByRefObject
    Public DriverName As String
    Public DriverDesc As String

    Public Sub New()
        DriverName = ""
        DriverDesc = ""
    End Sub

    ''' <summary>
    ''' Returns the name, so a list bound to these objects shows the driver name.
    ''' </summary>
    Public Overrides Function ToString() As String

        ToString = DriverName

    End Function

End Class

Public Class aqtdb_Column
    Inherits MarshalByRefObject

    Public ColName As String
    Public ColType As String
    Public ColPrec As Integer
    Public ColScale As Short
    Public ColDesc As String
    Public ColNull As Boolean
    Public ColDefault As String
    Public Colno As Short

    ''' <summary>
    ''' Every string starts as empty and every number as 0, so a column filled in only partly still
    ''' formats without Nothing checks.
    ''' </summary>
    Public Sub New()
        ColName = ""
        ColType = ""
        ColPrec = 0
        ColScale = 0
        ColDesc = ""
        ColNull = False
        ColDefault = ""
        Colno = 0
    End Sub

    Public Overrides Function ToString() As String
        ToString = ColName
    End Function

End Class

Public Class aqtdb_PrimaryKey
    Inherits MarshalByRefObject

    Public PKName As String
    Public IndColName As String
    Sub New()
        PKName = ""
        IndColName = ""
    End Sub
End Class

Public Class aqtdb_PrimaryIndex
    Inherits MarshalByRefObject

    Public PKName As String
    Public IndColName As String
    Sub New()
        PKName = ""
        IndColName = ""
    End Sub
End Class

Public Class aqtdb_Index
    Inherits MarshalByRefObject

    Public Sub New()
        IndexSchema = ""
        IndexName = ""
        Unique = False
        ' IndexCols must hold only aqtdb_IndexColumn items, because collist casts each item while
        ' looping.
        IndexCols = New Collection
    End Sub

    ''' <summary>
    ''' Example: "schema=dbo name=ix1 numcols=2 cols=a+,b-".
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = "schema=" & IndexSchema & " name=" & IndexName & " numcols=" & CStr(IndexCols.Count) &
    " cols=" & collist()
    End Function
    Private Function collist() As String
        Dim wmsg As String = ""
        Dim wcol As aqtdb_IndexColumn
        For Each wcol In IndexCols
            ' "+" marks an ascending column and "-" a descending one.
            wmsg = wmsg & IIf(Len(wmsg) > 0, ",", "").ToString & wcol.IndexColName & IIf(wcol.Ascending, "+", "-").ToString()
        Next wcol
        collist = wmsg
    End Function

    Public IndexSchema As String
    Public IndexName As String
    Public Unique As Boolean
    Public IndexCols As Collection


End Class

Public Class aqtdb_IndexColumn
    Inherits MarshalByRefObject

    Public IndexColName As String
    Public OrdinalPosition As Short
    Public Ascending As Boolean
    Public Sub New()
        IndexColName = ""
        OrdinalPosition = 0
        ' A column counts as ascending unless set otherwise.
        Ascending = True
    End Sub
End Class

Public Class aqtdb_ForeignKey
    Inherits MarshalByRefObject

    Public pk_dbname As String
    Public pk_schema As String
    Public pk_tabname As String
    Public fk_dbname As String
    Public fk_schema As String
    Public fk_tabname As String
    Public del_rule As String
    Public upd_rule As String
    Public f_kname As String
    Public fkcols As Collection
    Public Sub New()
        pk_dbname = ""
        pk_schema = ""
        pk_tabname = ""
        fk_dbname = ""
        fk_schema = ""
        fk_tabname = ""
        del_rule = ""
        upd_rule = ""
        f_kname = ""
        ' fkcols must hold only aqtdb_ForeignKeyCol items; each pairs one primary-key column with
        ' its matching foreign-key column.
        fkcols = New Collection
    End Sub
    Public Overrides Function ToString() As String
        ' Despite the pkcol1 and fkcol1 labels, every column is listed, comma-separated and in
        ' collection order.
        ToString = "pktab=" & pk_tabname & " fktab=" & fk_tabname & " numcols=" & fkcols.Count & " pkcol1=" &
            pklist() & " fkcol1=" & fklist()
    End Function
    Private Function pklist() As String
        Dim wcol As aqtdb_ForeignKeyCol
        Dim wmsg As String = ""
        For Each wcol In fkcols
            wmsg = wmsg & IIf(Len(wmsg) > 0, ",", "").ToString & wcol.pkcol
        Next wcol
        pklist = wmsg
    End Function

    Private Function fklist() As String
        Dim wcol As aqtdb_ForeignKeyCol
        Dim wmsg As String = ""
        For Each wcol In fkcols
            wmsg = wmsg & IIf(Len(wmsg) > 0, ",", "").ToString & wcol.fkcol
        Next wcol
        fklist = wmsg
    End Function

End Class

Public Class aqtdb_ForeignKeyCol
    Inherits MarshalByRefObject

    Public pkcol As String = ""
    Public fkcol As String = ""
End Class

Public Class aqtdb_ProcedureParm
    Inherits MarshalByRefObject

    Public ParmName As String
    Public ParmType As Short
    Public ParmTypeC As String
    Public ParmDataType As Short
    Public ParmPrec As Integer
    Public ParmScale As Short
    Public ParmNull As Boolean
    Public ParmNo As Short

    Sub New()
        ParmName = ""
        ParmType = 0
        ParmTypeC = ""
        ParmDataType = 0
        ParmPrec = 0
        ParmScale = 0
        ParmNull = False
        ParmNo = 0

    End Sub

    Public Function Info() As String
        ' Example: "Parmno=1;Name=p1;Type=1;TypeC=;DataType=4;Prec=10;Scale=0;Null=False;". Every
        ' field is written, including empty ones, and the line ends with ";".
        Info = "Parmno=" & CStr(ParmNo) & ";Name=" & ParmName & ";Type=" & CStr(ParmType) & ";TypeC=" & ParmTypeC & _
        ";DataType=" & CStr(ParmDataType) & ";Prec=" & CStr(ParmPrec) & ";Scale=" & CStr(ParmScale) _
        & ";Null=" & CStr(ParmNull) & ";"
    End Function

    Public Overrides Function ToString() As String
        ToString = ParmName
    End Function

End Class
