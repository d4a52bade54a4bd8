''' <summary>
''' query and cmbtab_index default to 0; LastObjDetailEntry stays Nothing until assigned.
''' </summary>
Friend Class AQTCfgObjListEntry
    Public query As Short = 0
    Public title As String = ""
    Public objtype As String = ""
    Public ShowIf As String = ""
    Public cmbtab_index As Short = 0
    Public LastObjDetailEntry As AQTCfgObjDetailEntry = Nothing
    'chartname use only when entry querytype is chart 
    Public chartname As String = ""
    Public queryflag As String = ""
End Class
