Option Strict Off
Friend Class admqueryobj


    ' This class will handle administration of AQT queries.
    ' It will be very similar to the admquery class
    Public queryno As Short
    Public sql As String
    ''' <summary>
    ''' numparms is a String, not a number, and starts as the empty string.
    ''' </summary>
    Public numparms As String
    Public userentry As Boolean

    Public Sub New()
        MyBase.New()

        queryno = 0

        sql = ""
        numparms = ""
        userentry = False


    End Sub
End Class
