''' <summary>
''' Plain record of key, query number, title, menu flag, type, schema, ShowIf text and a remembered
''' list entry that starts as Nothing.
''' </summary>
Friend Class AQTCfgObjTree
    Public key As Short = 0
    Public query As Short = 0
    Public title As String = ""
    Public showmenu As Short = 0
    Public type As String = ""
    Public Schema As String = ""
    Public ShowIf As String = ""
    Public LastObjListEntry As AQTCfgObjListEntry = Nothing
End Class
