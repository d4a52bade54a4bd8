' A Windows form that calls the shared initialise_form routine with itself and False when it
' loads, and whose exit menu item and OK button both just close it.
Imports AQT
#Region "Imports"

Imports Xceed.Grid

#End Region
Friend Class dbacols
    Inherits System.Windows.Forms.Form

    Private Sub dbacols_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
    End Sub
    Private Sub menexit_Click(eventSender As Object, eventArgs As EventArgs) Handles menexit.Click
        Me.Close()
    End Sub

    Private Sub Button1btnok_Click(sender As Object, e As EventArgs) Handles Button1btnok.Click
        Me.Close()
    End Sub
End Class
