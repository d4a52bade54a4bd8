''' <summary>
''' The form's state: the action it shows, its toolbar settings, the SQL file and the ring of
''' the last 10 saved window states (save_entries, save_read_pointer, save_write_pointer).
''' </summary>
Partial Class admsing
    Private action_no As Integer
    Private action_type As String = ""
    Private objtype As String = ""
    Private comcount As Integer
    Private indexmode As Boolean
    Private linenumbers As Boolean
    Private save_filename As String = ""
    Private save_entries(10) As String
    Private save_read_pointer As Integer
    Private save_write_pointer As Integer
    Private sggrid_with_focus As Integer
    Private default_toollist As String = ""
    Private toollist As String = ""
    Private toolbar_id As String = ""
    Private showcaption As Short
End Class
