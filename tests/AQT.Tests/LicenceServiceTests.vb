''' <summary>
''' The program's web services: Help > Check for Updates asks the update service
''' for the current version; the License Server check is refused. The
''' stand-in servers (stubs/WebServices) are started in this process unless something already
''' listens on their ports.
''' </summary>
Public Class LicenceServiceTests

    Private Shared servers As WebServiceStandIn

    Public Sub New()
        SyncLock GetType(LicenceServiceTests)
            If servers IsNot Nothing Then Exit Sub
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", 8731)
                End Using
            Catch ex As Net.Sockets.SocketException
                servers = New WebServiceStandIn(WebServices.DefaultVersion)
                servers.Start()
            End Try
        End SyncLock
    End Sub

    <Fact>
    Public Sub CheckForUpdatesShowsTheCurrentVersionOfTheUpdateService()
        StartProgram()
        MdiForm.BeginInvoke(Sub() AQT.My.MyProject.Forms.dbamdi.menup.PerformClick())
        Dim shown As String() = Nothing
        For i = 1 To 60
            Pump(500)
            shown = OnUi(Function()
                             Dim f = Application.OpenForms.OfType(Of AQT.dbaver)().FirstOrDefault()
                             If f Is Nothing OrElse Not f.btnok.Enabled Then Return Nothing
                             Dim texts = {f.txtcurr.Text, f.lblmsg.Text}
                             f.btnok.PerformClick()
                             Return texts
                         End Function)
            If shown IsNot Nothing Then Exit For
        Next
        Assert.NotNull(shown)
        Assert.Equal("AQT v" & WebServices.DefaultVersion, shown(0))
        Assert.StartsWith("A newer version of AQT is available", shown(1))
    End Sub

    <Fact>
    Public Sub TheLicenseServerRefuses()
        StartProgram()
        ' The License Server check, with the License Server address set as a site sets it.
        Dim fail, timeout As Boolean
        OnUi(Sub()
                 Dim saved = AQT.Module1.opt.LicenseServerAddress.value
                 AQT.Module1.opt.LicenseServerAddress.value = "127.0.0.1:8732"
                 Try
                     AQT.ModActivation.CheckLicenseServerAll(True, False, False)
                     fail = AQT.ModLicense.LicenseServerFail
                     timeout = AQT.ModLicense.LicenseServerTimeout
                 Finally
                     AQT.Module1.opt.LicenseServerAddress.value = saved
                     AQT.ModActivation.CheckLicenseServerAll(False, False, False)
                 End Try
             End Sub)
        Assert.True(fail)
        Assert.False(timeout)
        SyncLock Messages
            Assert.Contains(Messages, Function(m) m.Contains("The License Server has denied your request to run AQT. As a result, AQT will run in Evaluation Mode."))
        End SyncLock
    End Sub

End Class
