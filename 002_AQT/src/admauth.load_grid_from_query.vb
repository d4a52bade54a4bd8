Partial Class admauth
    ''' <summary>
    ''' Fills the grid when the definition has no list query: from the object query of the
    ''' definition (populate_grid_fromquery).
    ''' </summary>
    Private Sub xgload(ByVal hasexplain As Boolean)
        populate_grid_fromquery()
    End Sub
End Class
