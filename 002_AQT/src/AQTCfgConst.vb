' Plain record of a column type, a text and an exact-match flag.
Imports System.Environment
Friend Class AQTCfgConst
    Public coltype As String = ""
    Public text As String = ""
    Public exactmatch As Boolean = False
End Class
