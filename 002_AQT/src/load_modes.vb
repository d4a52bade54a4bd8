''' <summary>
''' The session mode a load sets (load_options.Mode), as load_format_mode writes it: none is the
''' default load, load_update the "load-update" mode and update the "update" mode.
''' </summary>
Friend Enum load_modes As Short
    none = 0
    load_update = 1
    update = 2
End Enum
