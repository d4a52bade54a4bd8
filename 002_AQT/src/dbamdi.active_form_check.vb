Partial Class dbamdi
    ''' <summary>
    ''' True while the program has an active window, so a click on the window list acts on it.
    ''' </summary>
    Private Function IsActiveForm() As Boolean
        ' Mono with no window manager reports no active form; the active child window stands for it then.
        Return Form.ActiveForm IsNot Nothing Or ActiveMdiChild IsNot Nothing
    End Function
End Class
