' Stand-in for the product's activation/update web service (aqtservice) and its site License Server, which can't be had here.

''' <summary>
''' Runs the stand-in servers until the process is ended: WebServices.exe [current-version]. The
''' current version comes from the argument, else the CurrentVersion setting of the .config file,
''' else DefaultVersion.
''' </summary>
Public Module WebServices

    Public Const DefaultVersion As String = "11.0.9"

    Public Function Main(args As String()) As Integer
        Dim version As String = If(args.Length > 0, args(0), System.Configuration.ConfigurationManager.AppSettings("CurrentVersion"))
        If String.IsNullOrWhiteSpace(version) Then version = DefaultVersion
        Dim server As New WebServiceStandIn(version.Trim())
        server.Start()
        Console.WriteLine("Web services stand-in: activation/update service on " & WebServiceStandIn.ActivationPrefix &
                          ", License Server on " & WebServiceStandIn.LicensePrefix & ", current version " & server.CurrentVersion)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

End Module

''' <summary>
''' Answers the SOAP 1.1 (document/literal, wrapped) calls of the program's two web-service proxies
''' on loopback: aqtservice (namespace urn:aqtservice) on port 8731 and the License Server
''' (urn:LicenseServer) on port 8732. The update check answers the configured current version;
''' activation and the License Server refuse every request; the lists are empty.
''' </summary>
Public Class WebServiceStandIn

    Public Const ActivationPrefix As String = "http://127.0.0.1:8731/"
    Public Const LicensePrefix As String = "http://127.0.0.1:8732/"
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const ActivationNs As String = "urn:aqtservice"
    Private Const LicenseNs As String = "urn:LicenseServer"

    Private ReadOnly listener As New Net.HttpListener
    Public ReadOnly Property CurrentVersion As String

    Public Sub New(currentVersion As String)
        If ReadVersion(currentVersion) Is Nothing Then Throw New ArgumentException("not a version (major.minor.build): " & currentVersion)
        Me.CurrentVersion = currentVersion
        listener.Prefixes.Add(ActivationPrefix)
        listener.Prefixes.Add(LicensePrefix)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True, .Name = "WebServiceStandIn"}
        t.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim ctx As Net.HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
        End While
    End Sub

    ''' <summary>Reads the call from the SOAP body, runs it and writes the SOAP reply (or a fault).</summary>
    Private Sub Answer(ctx As Net.HttpListenerContext)
        Dim status As Integer = 200
        Dim body As XElement
        Try
            Dim ns As String = If(ctx.Request.LocalEndPoint.Port = 8731, ActivationNs, LicenseNs)
            If ctx.Request.HttpMethod <> "POST" Then Throw New InvalidOperationException("only SOAP 1.1 POST requests are answered")
            Dim request As XDocument
            Using reader As New IO.StreamReader(ctx.Request.InputStream, ctx.Request.ContentEncoding)
                request = XDocument.Parse(reader.ReadToEnd())
            End Using
            Dim call_ As XElement = request.Root.Element(XName.Get("Body", SoapNs)).Elements().First()
            If call_.Name.NamespaceName <> ns Then Throw New InvalidOperationException("no method " & call_.Name.ToString() & " at " & ctx.Request.Url.ToString())
            Dim result As Object = Run(call_.Name.LocalName, call_, ns)
            body = New XElement(XName.Get(call_.Name.LocalName & "Response", ns),
                                New XElement(XName.Get(call_.Name.LocalName & "Result", ns), result))
        Catch ex As Exception
            status = 500
            body = New XElement(XName.Get("Fault", SoapNs),
                                New XElement("faultcode", "soap:Client"),
                                New XElement("faultstring", ex.Message))
        End Try
        Try
            Dim reply As New XDocument(New XDeclaration("1.0", "utf-8", Nothing),
                                       New XElement(XName.Get("Envelope", SoapNs), New XAttribute(XNamespace.Xmlns + "soap", SoapNs),
                                                    New XElement(XName.Get("Body", SoapNs), body)))
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(reply.Declaration.ToString() & reply.ToString(SaveOptions.DisableFormatting))
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception
            Console.Error.WriteLine("Web services stand-in: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The answer of one web method: a string, or the elements of versionout.</summary>
    Private Function Run(method As String, call_ As XElement, ns As String) As Object
        Dim arg = Function(name As String) CStr(call_.Descendants(XName.Get(name, ns)).FirstOrDefault()) & ""
        Console.WriteLine("Web services stand-in: " & method & " " & String.Join(", ", call_.Descendants().Where(Function(e) Not e.HasElements).Select(Function(e) e.Name.LocalName & "=" & e.Value)))
        Select Case method
            Case "checkCurrentVersion"
                Return CheckCurrentVersion(arg("aqtversion"), ns)
            Case "Activate"
                Return "Activation refused: this activation server activates no keys (key " & arg("regkey") & ", machine " & arg("machinename") & ")."
            Case "DeActivate"
                Return "Deactivation refused: this activation server holds no activation of key " & arg("regkey") & " for user " & arg("userid") & "."
            Case "GetActivations", "GetUsers", "GetUpgradeCode", "aqtuse", "uqtlic"
                Return ""
            Case "LicenseUseRequest"
                Return "Denied: this License Server grants no licences (user " & arg("userid") & " on " & arg("machinename") & ")."
            Case "ShowUsers"
                Return ""
            Case "RemoveUser"
                Return "User " & arg("userid") & " is not a user of this License Server."
            Case "PurgeUsers"
                Return "This License Server has no users to delete."
        End Select
        Throw New InvalidOperationException("no method " & method & " in " & ns)
    End Function

    ''' <summary>
    ''' The update check: the version the program sends ("AQT v11.0.8 (build 0)") is compared with
    ''' the current version; the answer is the current version, or a response_text when the
    ''' version sent can't be read.
    ''' </summary>
    Private Function CheckCurrentVersion(aqtversion As String, ns As String) As XElement()
        Dim sent As Version = ReadVersion(aqtversion)
        Dim current As Version = ReadVersion(CurrentVersion)
        Dim answer As String = ""
        Dim why As String = ""
        If sent Is Nothing Then
            why = "The version sent (" & aqtversion & ") is not an AQT version."
        Else
            answer = CurrentVersion
            Console.WriteLine("Web services stand-in: " & sent.ToString() & If(sent < current, " is older than ", " is up to date with ") & current.ToString())
        End If
        Return {New XElement(XName.Get("currentversion", ns), answer), New XElement(XName.Get("response_text", ns), why)}
    End Function

    ''' <summary>The first major.minor.build in a text, or Nothing.</summary>
    Private Shared Function ReadVersion(text As String) As Version
        Dim m = System.Text.RegularExpressions.Regex.Match(text & "", "(\d+)\.(\d+)\.(\d+)")
        If Not m.Success Then Return Nothing
        Return New Version(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
    End Function

End Class
