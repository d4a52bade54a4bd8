''' <summary>
''' The Parameters dialog (Parameters > View/Edit Parameters): its edits reach the saved
''' parameters only on OK. Parameter pdlg_keep of its own, in a list of its own for the test.
''' </summary>
Public Class ParametersDialogTests
    Inherits AdminHost

    <Fact>
    Public Sub Parameter_deleted_then_cancelled_is_kept()
        StartProgram()
        Dim r = OnUi(Function()
                         Dim saved = AQT.Module1.batch_parms
                         Dim savedChanged = AQT.Module1.batch_parms_changed
                         Try
                             AQT.Module1.batch_parms = New Collection
                             AQT.Module2.GetGlobalParm("pdlg_keep", True).SetValue("7")
                             AQT.Module1.batch_parms_changed = False
                             ' the user selects the parameter, clicks Delete, then Cancel
                             Dim f As New AQT.dbaparameters
                             f.Show()
                             Dim g As Xceed.Grid.GridControl = Member(f, "xg")
                             g.CurrentRow = g.DataRows(0)
                             f.comdel.PerformClick()
                             Dim rows = g.DataRows.Count
                             f.comcan.PerformClick()
                             Return New With {rows, .value = AQT.Module2.GetGlobalParmValue("pdlg_keep"), .changed = AQT.Module1.batch_parms_changed}
                         Finally
                             AQT.Module1.batch_parms = saved
                             AQT.Module1.batch_parms_changed = savedChanged
                         End Try
                     End Function)
        Assert.Equal(0, r.rows)
        Assert.Equal("7", r.value)
        Assert.False(r.changed)
    End Sub

End Class
