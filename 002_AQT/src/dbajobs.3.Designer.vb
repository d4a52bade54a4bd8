Partial Class dbajobs
    Inherits System.Windows.Forms.Form

End Class
