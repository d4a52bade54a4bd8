''' <summary>
''' Plain record of a title, a query number, an object type and a right-grid query number.
''' </summary>
Public Class AQTCfgObjectSearch
    Public Title As String = ""
    Public Query As Short = 0
    Public ObjType As String = ""
    Public RightGridQuery As Short = 0
End Class
