Partial Class dbatab
    ''' <summary>
    ''' What the middle grid lists (middle_grid_display_type).
    ''' </summary>
    Private Enum DisplayTypes As Short
        Objects = 0
        List_of_Favorites = 1
    End Enum
    ''' <summary>
    ''' Index of msgflag: whether the message about the extended features has still to be shown.
    ''' </summary>
    Private Enum msgflag_types As Short
        Extended = 4
    End Enum
End Class
