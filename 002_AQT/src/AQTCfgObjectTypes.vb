''' <summary>
''' Pairs an object type code with its description text.
''' </summary>
Friend Class AQTCfgObjectTypes
    Public type As String = ""
    Public Desc As String = ""
End Class
