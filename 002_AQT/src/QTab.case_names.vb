Partial Class QTab
    ''' <summary>
    ''' Values of AQTDatabase.casenames: names are kept in upper case (1), lower case (2) or as
    ''' they are (3).
    ''' </summary>
    Friend Enum CaseNames As Short
        cameltype = 1
        uppercase = 2
        asis = 3
    End Enum
End Class
