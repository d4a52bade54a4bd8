''' <summary>
''' An empty ShowIf means GetDefaultEntry accepts this entry without testing.
''' </summary>
Friend Class AQTCfgObjDetailEntry
    Public query As Short = 0
    Public title As String = ""
    Public mtype As String = ""
    Public popmenu As Short = 0
    Public entry_obj_type As String = ""
    Public ShowIf As String = ""
    'chartname use only when entry querytype is chart 
    Public chartname As String = ""
End Class
