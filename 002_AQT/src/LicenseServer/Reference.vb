Namespace LicenseServer

   ''' <summary>
   ''' Each delegate is the callback type for the Completed event of the matching asynchronous
   ''' LicenseServer web method.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub LicenseUseRequestCompletedEventHandler(ByVal sender As Object, ByVal e As LicenseUseRequestCompletedEventArgs)

   ''' <summary>
   ''' The attribute marks this as tool-generated, so regenerating the reference overwrites hand
   ''' edits.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub PurgeUsersCompletedEventHandler(ByVal sender As Object, ByVal e As PurgeUsersCompletedEventArgs)

   ''' <summary>
   ''' Handlers of this type get a RemoveUserCompletedEventArgs whose Result gives the server's
   ''' reply only when the call neither failed nor was cancelled.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub RemoveUserCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveUserCompletedEventArgs)

   ''' <summary>
   ''' The sender passed to handlers of this type is the LicenseServer proxy that raised
   ''' ShowUsersCompleted.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub ShowUsersCompletedEventHandler(ByVal sender As Object, ByVal e As ShowUsersCompletedEventArgs)

   ''' <summary>
   ''' Client proxy of the site's License Server SOAP web service. LicenseUseRequest answers "OK"
   ''' when the server lets this user run AQT; any other text is the server's refusal.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Web.Services.WebServiceBindingAttribute(Name:="LicenseServerSoap", [Namespace]:="urn:LicenseServer")>  _
   Partial Public Class LicenseServer
      Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

      ''' <summary>
      ''' Callback handed to InvokeAsync for LicenseUseRequest calls. It is created on the first
      ''' asynchronous call and then reused, so all pending calls of this method share one delegate
      ''' instance.
      ''' </summary>
      Private LicenseUseRequestOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Shared callback for PurgeUsers calls, created on first use in the same way.
      ''' </summary>
      Private PurgeUsersOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Shared callback for RemoveUser calls, filled in by RemoveUserAsync.
      ''' </summary>
      Private RemoveUserOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Shared callback for ShowUsers calls, filled in by ShowUsersAsync.
      ''' </summary>
      Private ShowUsersOperationCompleted As System.Threading.SendOrPostCallback

      ''' <summary>
      ''' False only while the constructor's own choice of default credentials for a localhost
      ''' address is in force. Any assignment through the UseDefaultCredentials property below sets
      ''' it True, and the Url setter reads it before undoing that automatic choice.
      ''' </summary>
      Private useDefaultCredentialsSetExplicitly As Boolean

      ''' <summary>The address comes from My.Settings (aqtv11_LicenseServer_LicenseServer).</summary>
      Public Sub New()
         MyBase.New
         ' Assigning through Me.Url runs the shadowed setter below, not the base property
         ' directly.
         Me.Url = Global.AQT.My.MySettings.Default.aqtv11_LicenseServer_LicenseServer
         If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
            ' Setting the shadowed property flips the explicit flag to True, so the next line must
            ' come after it to mark the choice as automatic again; swapping the two lines would
            ' leave the flag True.
            Me.UseDefaultCredentials = True
            Me.useDefaultCredentialsSetExplicitly = False
         Else
            ' A non-local address counts as an explicit choice, so later Url changes never reset
            ' UseDefaultCredentials.
            Me.useDefaultCredentialsSetExplicitly = True
         End If
      End Sub

      ''' <summary>
      ''' Shadows, not Overrides: the credential check runs only when the proxy is used through a
      ''' LicenseServer-typed reference, while code holding it as a SoapHttpClientProtocol sets the
      ''' base Url directly.
      ''' </summary>
      Public Shadows Property Url() As String
         Get
            Return MyBase.Url
         End Get
         Set(ByVal value As String)
            ' Default credentials are turned off only when moving from a local address to a
            ' non-local one while the local setting is still automatic. Going from localhost:8080
            ' to a remote host turns them off; going from localhost:8080 to localhost:9090 leaves
            ' them on.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = True) _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = False)) _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
               ' Writes the base property directly so the explicit flag stays False.
               MyBase.UseDefaultCredentials = False
            End If
            ' Assigned last because the check above reads the old address from MyBase.Url.
            MyBase.Url = value
         End Set
      End Property

      Public Shadows Property UseDefaultCredentials() As Boolean
         Get
            Return MyBase.UseDefaultCredentials
         End Get
         Set(ByVal value As Boolean)
            ' Any assignment by a caller, True or False, marks the choice as explicit so the Url
            ' setter will not override it.
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = True
         End Set
      End Property

      ''' <summary>
      ''' Raised from the matching On...OperationCompleted method, and only when at least one
      ''' handler is attached.
      ''' </summary>
      Public Event LicenseUseRequestCompleted As LicenseUseRequestCompletedEventHandler
      Public Event PurgeUsersCompleted As PurgeUsersCompletedEventHandler
      Public Event RemoveUserCompleted As RemoveUserCompletedEventHandler
      Public Event ShowUsersCompleted As ShowUsersCompletedEventHandler

      ''' <summary>
      ''' Document/literal, wrapped: the four arguments travel as child elements of a
      ''' LicenseUseRequest element in urn:LicenseServer, named after the parameters, so renaming a
      ''' parameter changes the request the server receives.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:LicenseServer/LicenseUseRequest", RequestNamespace:="urn:LicenseServer", ResponseNamespace:="urn:LicenseServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function LicenseUseRequest(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal aqtversion As String) As String
         ' Invoke blocks until the reply arrives and finds this method's SOAP metadata by the name
         ' passed, so the string must match the method name. A SOAP fault from the server surfaces
         ' as a SoapException.
         Dim results() As Object = Me.Invoke("LicenseUseRequest", New Object() {regkey, userid, machinename, aqtversion})
         ' Element 0 holds the single return value of the web method.
         Return CType(results(0), String)
      End Function

      Public Overloads Sub LicenseUseRequestAsync(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal aqtversion As String)
         Me.LicenseUseRequestAsync(regkey, userid, machinename, aqtversion, Nothing)
      End Sub

      ''' <summary>
      ''' userState comes back as e.UserState and is the key that CancelAsync uses to stop this
      ''' particular call.
      ''' </summary>
      Public Overloads Sub LicenseUseRequestAsync(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal aqtversion As String, ByVal userState As Object)
         If (Me.LicenseUseRequestOperationCompleted Is Nothing) Then
            Me.LicenseUseRequestOperationCompleted = AddressOf Me.OnLicenseUseRequestOperationCompleted
         End If
         ' Returns at once; the reply arrives later through the callback, which raises
         ' LicenseUseRequestCompleted.
         Me.InvokeAsync("LicenseUseRequest", New Object() {regkey, userid, machinename, aqtversion}, Me.LicenseUseRequestOperationCompleted, userState)
      End Sub

      Private Sub OnLicenseUseRequestOperationCompleted(ByVal arg As Object)
         ' LicenseUseRequestCompletedEvent is the hidden delegate field that Visual Basic creates
         ' for the event. It is Nothing when no handler is attached, and then the reply is
         ' dropped.
         If (Not (Me.LicenseUseRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error and Cancelled are carried over unchanged so that the handler's Result
            ' property can rethrow a failure.
            RaiseEvent LicenseUseRequestCompleted(Me, New LicenseUseRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:LicenseServer/PurgeUsers", RequestNamespace:="urn:LicenseServer", ResponseNamespace:="urn:LicenseServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function PurgeUsers(ByVal regkey As String) As String
         ' Same request shape as LicenseUseRequest, with regkey as the only argument.
         Dim results() As Object = Me.Invoke("PurgeUsers", New Object() {regkey})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub PurgeUsersAsync(ByVal regkey As String)
         Me.PurgeUsersAsync(regkey, Nothing)
      End Sub

      ''' <summary>
      ''' Follows the LicenseUseRequestAsync pattern; its reply is delivered through
      ''' PurgeUsersCompleted.
      ''' </summary>
      Public Overloads Sub PurgeUsersAsync(ByVal regkey As String, ByVal userState As Object)
         If (Me.PurgeUsersOperationCompleted Is Nothing) Then
            Me.PurgeUsersOperationCompleted = AddressOf Me.OnPurgeUsersOperationCompleted
         End If
         Me.InvokeAsync("PurgeUsers", New Object() {regkey}, Me.PurgeUsersOperationCompleted, userState)
      End Sub

      Private Sub OnPurgeUsersOperationCompleted(ByVal arg As Object)
         If (Not (Me.PurgeUsersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PurgeUsersCompleted(Me, New PurgeUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:LicenseServer/RemoveUser", RequestNamespace:="urn:LicenseServer", ResponseNamespace:="urn:LicenseServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function RemoveUser(ByVal regkey As String, ByVal userid As String) As String
         ' Arguments are sent in this order, matching the parameter order of the web method.
         Dim results() As Object = Me.Invoke("RemoveUser", New Object() {regkey, userid})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub RemoveUserAsync(ByVal regkey As String, ByVal userid As String)
         Me.RemoveUserAsync(regkey, userid, Nothing)
      End Sub

      Public Overloads Sub RemoveUserAsync(ByVal regkey As String, ByVal userid As String, ByVal userState As Object)
         If (Me.RemoveUserOperationCompleted Is Nothing) Then
            Me.RemoveUserOperationCompleted = AddressOf Me.OnRemoveUserOperationCompleted
         End If
         Me.InvokeAsync("RemoveUser", New Object() {regkey, userid}, Me.RemoveUserOperationCompleted, userState)
      End Sub

      Private Sub OnRemoveUserOperationCompleted(ByVal arg As Object)
         ' Drops the reply when no RemoveUserCompleted handler is attached.
         If (Not (Me.RemoveUserCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RemoveUserCompleted(Me, New RemoveUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:LicenseServer/ShowUsers", RequestNamespace:="urn:LicenseServer", ResponseNamespace:="urn:LicenseServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function ShowUsers(ByVal regkey As String) As String
         Dim results() As Object = Me.Invoke("ShowUsers", New Object() {regkey})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub ShowUsersAsync(ByVal regkey As String)
         Me.ShowUsersAsync(regkey, Nothing)
      End Sub

      Public Overloads Sub ShowUsersAsync(ByVal regkey As String, ByVal userState As Object)
         If (Me.ShowUsersOperationCompleted Is Nothing) Then
            Me.ShowUsersOperationCompleted = AddressOf Me.OnShowUsersOperationCompleted
         End If
         Me.InvokeAsync("ShowUsers", New Object() {regkey}, Me.ShowUsersOperationCompleted, userState)
      End Sub

      Private Sub OnShowUsersOperationCompleted(ByVal arg As Object)
         ' Drops the reply when no ShowUsersCompleted handler is attached.
         If (Not (Me.ShowUsersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ShowUsersCompleted(Me, New ShowUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      ''' <summary>
      ''' Passes straight through to the base class. When a cancelled call's Completed event
      ''' arrives, its args report Cancelled, and reading Result then throws.
      ''' </summary>
      Public Shadows Sub CancelAsync(ByVal userState As Object)
         MyBase.CancelAsync(userState)
      End Sub

      ''' <summary>
      ''' Decides whether an address points at a web service on this machine, judged only by host
      ''' name and port.
      ''' </summary>
      Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
         ' Nothing and empty addresses return False before they reach the Uri constructor.
         If ((url Is Nothing) _
                     OrElse (url Is String.Empty)) Then
            Return False
         End If
         ' A relative or malformed address throws UriFormatException here, and the exception
         ' propagates out of the constructor or the Url setter.
         Dim wsUri As System.Uri = New System.Uri(url)
         If ((wsUri.Port >= 1024) _
                     AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return True
         End If
         Return False
      End Function
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class LicenseUseRequestCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      ''' <summary>
      ''' Holds InvokeCompletedEventArgs.Results; only element 0 is read.
      ''' </summary>
      Private results() As Object

      ''' <summary>
      ''' Friend, so only code in this assembly, such as the proxy's completion callback, creates
      ''' these.
      ''' </summary>
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, and an
            ' InvalidOperationException when it was cancelled, before results is touched.
            Me.RaiseExceptionIfNecessary
            ' Reached only for a successful call, where element 0 is the server's string reply.
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class PurgeUsersCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      ''' <summary>
      ''' The exception, cancellation flag and user state go to the base class, which
      ''' RaiseExceptionIfNecessary reads.
      ''' </summary>
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Reading Result after a failed or cancelled PurgeUsers call throws instead of
            ' returning text.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class RemoveUserCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Same guard as the other Result properties: a failure or cancellation is thrown here.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class ShowUsersCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Returns the ShowUsers reply as a single string.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

End Namespace
