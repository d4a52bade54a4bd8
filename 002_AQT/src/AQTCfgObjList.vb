''' <summary>
''' Menu number and header, with a Collection of list entries.
''' </summary>
Friend Class AQTCfgObjList
    Public menunum As Short = 0
    Public header As String = ""
    Public ObjListEntry As New Collection
End Class
