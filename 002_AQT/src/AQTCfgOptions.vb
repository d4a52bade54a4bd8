''' <summary>
''' Name/value pair of strings, both starting as Nothing rather than empty.
''' </summary>
Public Class AQTCfgOptions
    Public OptionName As String
    Public OptionValue As String
End Class
