''' <summary>
''' Holds summary information about a query result, such as counts, name, timing, database and LOB
''' file tracking, with per-column details kept in cols as qinfo_col objects.
''' </summary>
Friend Class qinfo
    Public numcols As Short
    Public numparms As Short
    Public diagrec As String
    Public queryname As String
    Public querytime As String
    Public lobfileseq As Integer
    Public haslobfiles As Boolean
    Public history_key As String
    Public elap As String
    Public dbname As String
    Public cols As Collection    'of qinfo_col
End Class
Class qinfo_col
    Public colname As String
    Public coltype As Short
    Public collen As Short
    Public colprec As Integer
    Public colscale As Short
    Public colnull As Boolean
    Public colptype As String
    Public colfiletype As String
End Class
