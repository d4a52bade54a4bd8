<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The program's start, run as a new user starts it.</summary>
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

    ' ---- the connect dialog's filter box ----

    ''' <summary>A filter that starts with "-" (hide matching names) stays in the box as typed, and hides the names that match.</summary>
    <Fact>
    Public Sub ConnectDialog_filter_with_a_leading_minus_keeps_the_typed_text()
        StartProgram()
        Dim shown = OnUi(Function()
                             Dim dlg = AQT.My.MyProject.Forms.dbaconnect2
                             Try
                                 dlg.txtfilter.Text = "-AQTPostgres"
                                 Return New With {.Text = dlg.txtfilter.Text,
                                                  .Names = dlg.lvwall.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()}
                             Finally
                                 dlg.txtfilter.Text = ""
                             End Try
                         End Function)
        Assert.Equal("-AQTPostgres", shown.Text)
        Assert.DoesNotContain("AQTPostgres", shown.Names)
    End Sub

End Class
