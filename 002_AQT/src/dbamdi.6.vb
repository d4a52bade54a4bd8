Partial Class dbamdi
    ''' <summary>
    ''' True while the program has an active window, so a click on the window list acts on it.
    ''' </summary>
    Private Function IsActiveForm() As Boolean
        Return Form.ActiveForm IsNot Nothing
    End Function
End Class
