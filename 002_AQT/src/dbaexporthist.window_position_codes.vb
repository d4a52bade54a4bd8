Partial Class dbaexporthist
    ' The window's saved position: the kind of window (3, a tool window) and its slot in
    ' window_info (44, free among the slots the other windows use).
    Private Enum parentcode As Short
        windows_pos = 3
    End Enum
    Private Enum bot_ht_window As Short
        exphist = 44
    End Enum
End Class
