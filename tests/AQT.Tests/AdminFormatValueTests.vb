''' <summary>
''' Formats of the administration component's catalogue (adm_format_value_obj) applied to plain values.
''' </summary>
Public Class AdminFormatValueTests

    Private Shared Function Format(value As String, fmt As String) As String
        StartProgram()
        Return OnUi(Function() AQT.sysadmin.adm_format_value_obj(Nothing, value, fmt, Nothing))
    End Function

    ''' <summary>between gives the text between its two keywords, whatever their length.</summary>
    <Fact>
    Public Sub Between_gives_the_text_between_keywords_of_any_length()
        Assert.Equal("abc", Format("x begin abc end y", "between(begin,end)"))
    End Sub

    ''' <summary>sqlmxuser splits a user number into its whole part of 256 and the remainder.</summary>
    <Fact>
    Public Sub SqlMxUser_splits_a_number_into_its_whole_256s_and_the_remainder()
        Assert.Equal({"[0,200]", "[1,2]"}, {Format("200", "sqlmxuser"), Format("258", "sqlmxuser")})
    End Sub

End Class
