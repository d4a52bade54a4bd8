''' <summary>
''' Stores position, name, type and options fields; ToString joins the positions, type and options
''' with colons.
''' </summary>
Public Class AQTLoadFixedFormatPositions
    Public startpos As Integer = 0
    Public endpos As Integer = 0
    Public colname As String = ""
    Public datatype As String = ""
    Public options As String = ""

    Public Overrides Function ToString() As String
        Dim x As String = startpos & ":" & endpos
        ' An empty type still gets its slot when options exist, so positions 1 and 5 with only
        ' option x give 1:5::x.
        If datatype <> "" Or options <> "" Then x = x & ":" & datatype
        If options <> "" Then x = x & ":" & options

        Return x
    End Function
End Class
