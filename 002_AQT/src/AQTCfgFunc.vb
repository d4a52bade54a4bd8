' Plain record of a column type, a text, a target type, a function name and an exact-match flag.
Imports System.Environment
Friend Class AQTCfgFunc
    Public coltype As String = ""
    Public text As String = ""
    Public to_type As String = ""
    Public funcname As String = ""
    Public exactmatch As Boolean = False
End Class
