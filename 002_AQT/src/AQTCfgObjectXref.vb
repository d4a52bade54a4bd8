''' <summary>
''' Two numbers plus two parallel string arrays of 13 slots (0 to 12), which the constructor fills
''' with empty strings.
''' </summary>
Friend Class AQTCfgObjectXref
    Public xrefno As Short = 0
    Public colno As Short = 0
    Public testval(12) As String
    Public objtype(12) As String

    Sub New()
        Dim i As Short
        For i = 0 To 12
            testval(i) = ""
            objtype(i) = ""
        Next
    End Sub

End Class
