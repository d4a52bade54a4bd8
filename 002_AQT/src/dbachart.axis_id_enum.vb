Partial Class dbachart
    ''' <summary>
    ''' Axis ids of a series: the chart's primary (Y) and secondary (S) Y axes; custom axes have
    ''' ids above 6.
    ''' </summary>
    Friend Enum AQTAxisId As Short
        Y = 0
        S = 1
    End Enum
End Class
