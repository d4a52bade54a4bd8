<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The program's start, run as a new user starts it (jobs S1, M1, C1).</summary>
Public Class StartupTests

    <Fact>
    Public Sub StartEndsInTheConnectDialogListingTheDataSources()
        StartProgram()
        Dim shown = OnUi(Function()
                             Dim dlg = AQT.My.MyProject.Forms.dbaconnect2
                             Return New With {.Visible = dlg.Visible, .Parent = dlg.Parent Is MdiForm,
                                              .Names = dlg.lvwall.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()}
                         End Function)
        Assert.True(shown.Visible)
        Assert.True(shown.Parent)
        Assert.Contains("AQTMariaDB", shown.Names)
        Assert.Contains("AQTPostgres", shown.Names)
    End Sub

End Class
