Namespace aqtservice

   ''' <summary>
   ''' Callback types for the Completed events of the asynchronous aqtservice web methods, one per
   ''' method.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub ActivateCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateCompletedEventArgs)

   ''' <summary>
   ''' The attribute marks this as tool-generated, so regenerating the reference overwrites hand
   ''' edits.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub DeActivateCompletedEventHandler(ByVal sender As Object, ByVal e As DeActivateCompletedEventArgs)

   ''' <summary>
   ''' Handlers of this type get GetActivationsCompletedEventArgs and should check Error or
   ''' Cancelled before reading Result, which throws in those cases.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetActivationsCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivationsCompletedEventArgs)

   ''' <summary>
   ''' The sender passed to handlers of this type is the aqtserv proxy that started the
   ''' GetUpgradeCode call.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetUpgradeCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpgradeCodeCompletedEventArgs)

   ''' <summary>
   ''' Callback type for GetUsersCompleted; its Result is a single string.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetUsersCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersCompletedEventArgs)

   ''' <summary>
   ''' The lower-case names come from the web method names and must stay as they are to match the
   ''' proxy.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub aqtuseCompletedEventHandler(ByVal sender As Object, ByVal e As aqtuseCompletedEventArgs)

   ''' <summary>
   ''' The only Completed handler here whose Result is a versionout object rather than a string.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub checkCurrentVersionCompletedEventHandler(ByVal sender As Object, ByVal e As checkCurrentVersionCompletedEventArgs)

   ''' <summary>
   ''' Callback type for uqtlicCompleted; the name must match the event declared in aqtserv.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub uqtlicCompletedEventHandler(ByVal sender As Object, ByVal e As uqtlicCompletedEventArgs)

   ''' <summary>
   ''' Client proxy of the aqtservice SOAP web service (activation, usage and update check).
   ''' Every method answers a string, except checkCurrentVersion: for Activate, a text that begins
   ''' with "OK " carries the activation code, anything else is the refusal to show.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Web.Services.WebServiceBindingAttribute(Name:="aqtservSoap", [Namespace]:="urn:aqtservice")>  _
   Partial Public Class aqtserv
      Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

      ''' <summary>
      ''' Callback handed to InvokeAsync by ActivateAsync. It is created on the first asynchronous
      ''' call and then reused by every later one.
      ''' </summary>
      Private ActivateOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by DeActivateAsync on its first call.
      ''' </summary>
      Private DeActivateOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by GetActivationsAsync on its first call.
      ''' </summary>
      Private GetActivationsOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by GetUpgradeCodeAsync on its first call.
      ''' </summary>
      Private GetUpgradeCodeOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by GetUsersAsync on its first call.
      ''' </summary>
      Private GetUsersOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by aqtuseAsync on its first call.
      ''' </summary>
      Private aqtuseOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by checkCurrentVersionAsync on its first call.
      ''' </summary>
      Private checkCurrentVersionOperationCompleted As System.Threading.SendOrPostCallback
      ''' <summary>
      ''' Filled in by uqtlicAsync on its first call.
      ''' </summary>
      Private uqtlicOperationCompleted As System.Threading.SendOrPostCallback

      ''' <summary>
      ''' False only while the constructor's automatic choice of default credentials for a localhost
      ''' address stands. Assigning UseDefaultCredentials through this class sets it True, and from
      ''' then on a Url change leaves credentials alone.
      ''' </summary>
      Private useDefaultCredentialsSetExplicitly As Boolean

      ''' <summary>The address comes from My.Settings (Advanced_Query_Tool_v9_aqtservice_aqtserv).</summary>
      Public Sub New()
         MyBase.New
         ' Goes through the shadowed Url setter, so the same local-address check applies to the
         ' configured address.
         Me.Url = Global.AQT.My.MySettings.Default.Advanced_Query_Tool_v9_aqtservice_aqtserv
         If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
            ' This assignment marks the flag True through the shadowed property, which is why the
            ' flag is reset to False only afterwards.
            Me.UseDefaultCredentials = True
            Me.useDefaultCredentialsSetExplicitly = False
         Else
            ' A remote address is treated as an explicit setting, so the Url setter will never
            ' switch default credentials off later.
            Me.useDefaultCredentialsSetExplicitly = True
         End If
      End Sub

      ''' <summary>
      ''' Shadows the base Url, so the credential handling applies only to calls made through an
      ''' aqtserv-typed reference.
      ''' </summary>
      Public Shadows Property Url() As String
         Get
            Return MyBase.Url
         End Get
         Set(ByVal value As String)
            ' All three conditions must hold: the old address is local, the local default is still
            ' automatic, and the new address is not local. Moving from localhost:5000 to
            ' localhost:6000 keeps default credentials on.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = True) _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = False)) _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
               ' Sets the base property directly so useDefaultCredentialsSetExplicitly stays
               ' False.
               MyBase.UseDefaultCredentials = False
            End If
            ' Must come after the check, which compares against the old value in MyBase.Url.
            MyBase.Url = value
         End Set
      End Property

      ''' <summary>
      ''' Shadows the base property so that every assignment made through aqtserv is recorded as
      ''' explicit.
      ''' </summary>
      Public Shadows Property UseDefaultCredentials() As Boolean
         Get
            Return MyBase.UseDefaultCredentials
         End Get
         Set(ByVal value As Boolean)
            MyBase.UseDefaultCredentials = value
            ' After this, the Url setter never changes UseDefaultCredentials again for this
            ' instance.
            Me.useDefaultCredentialsSetExplicitly = True
         End Set
      End Property

      ''' <summary>
      ''' Raised only for calls started with ActivateAsync, and only when a handler is attached at
      ''' completion time.
      ''' </summary>
      Public Event ActivateCompleted As ActivateCompletedEventHandler
      Public Event DeActivateCompleted As DeActivateCompletedEventHandler
      Public Event GetActivationsCompleted As GetActivationsCompletedEventHandler
      Public Event GetUpgradeCodeCompleted As GetUpgradeCodeCompletedEventHandler
      Public Event GetUsersCompleted As GetUsersCompletedEventHandler
      Public Event aqtuseCompleted As aqtuseCompletedEventHandler
      Public Event checkCurrentVersionCompleted As checkCurrentVersionCompletedEventHandler
      ''' <summary>
      ''' Each of these events is raised on completion of its matching ...Async call; synchronous
      ''' calls raise none of them.
      ''' </summary>
      Public Event uqtlicCompleted As uqtlicCompletedEventHandler

      ''' <summary>
      ''' Wrapped literal style: the six arguments become child elements of an Activate element in
      ''' urn:aqtservice, named after the parameters, so renaming a parameter changes the message
      ''' sent.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/Activate", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function Activate(ByVal regkey As String, ByVal regname As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String, ByVal aqtversion As String) As String
         ' Blocks until the server answers. The array order must follow the parameter list,
         ' because Invoke maps element i to parameter i of the method named here.
         Dim results() As Object = Me.Invoke("Activate", New Object() {regkey, regname, userid, machinename, comments, aqtversion})
         ' The reply's single return value is element 0 and is cast to String.
         Return CType(results(0), String)
      End Function

      Public Overloads Sub ActivateAsync(ByVal regkey As String, ByVal regname As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String, ByVal aqtversion As String)
         ' Starts the call with no user state, so handlers see e.UserState as Nothing and
         ' CancelAsync cannot single out this call.
         Me.ActivateAsync(regkey, regname, userid, machinename, comments, aqtversion, Nothing)
      End Sub

      Public Overloads Sub ActivateAsync(ByVal regkey As String, ByVal regname As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String, ByVal aqtversion As String, ByVal userState As Object)
         ' Creates the shared callback only once, on the first asynchronous Activate call.
         If (Me.ActivateOperationCompleted Is Nothing) Then
            Me.ActivateOperationCompleted = AddressOf Me.OnActivateOperationCompleted
         End If
         ' Returns immediately; OnActivateOperationCompleted runs when the reply or an error
         ' arrives.
         Me.InvokeAsync("Activate", New Object() {regkey, regname, userid, machinename, comments, aqtversion}, Me.ActivateOperationCompleted, userState)
      End Sub

      Private Sub OnActivateOperationCompleted(ByVal arg As Object)
         ' ActivateCompletedEvent is the backing delegate Visual Basic creates for
         ' ActivateCompleted. If nobody has subscribed, the reply is discarded without building
         ' event args.
         If (Not (Me.ActivateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled are copied into the args so that reading Result in the handler
            ' rethrows a failure.
            RaiseEvent ActivateCompleted(Me, New ActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/DeActivate", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function DeActivate(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String) As String
         ' The four values travel in the order of DeActivate's parameters.
         Dim results() As Object = Me.Invoke("DeActivate", New Object() {regkey, userid, machinename, comments})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub DeActivateAsync(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String)
         Me.DeActivateAsync(regkey, userid, machinename, comments, Nothing)
      End Sub

      ''' <summary>
      ''' Follows the ActivateAsync pattern and reports through DeActivateCompleted, handing
      ''' userState back unchanged.
      ''' </summary>
      Public Overloads Sub DeActivateAsync(ByVal regkey As String, ByVal userid As String, ByVal machinename As String, ByVal comments As String, ByVal userState As Object)
         If (Me.DeActivateOperationCompleted Is Nothing) Then
            Me.DeActivateOperationCompleted = AddressOf Me.OnDeActivateOperationCompleted
         End If
         Me.InvokeAsync("DeActivate", New Object() {regkey, userid, machinename, comments}, Me.DeActivateOperationCompleted, userState)
      End Sub

      Private Sub OnDeActivateOperationCompleted(ByVal arg As Object)
         ' The reply is dropped when no DeActivateCompleted handler is attached.
         If (Not (Me.DeActivateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent DeActivateCompleted(Me, New DeActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/GetActivations", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function GetActivations(ByVal regkey As String, ByVal userid As String) As String
         ' Takes the key and user id and returns the server's reply as a single string.
         Dim results() As Object = Me.Invoke("GetActivations", New Object() {regkey, userid})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub GetActivationsAsync(ByVal regkey As String, ByVal userid As String)
         Me.GetActivationsAsync(regkey, userid, Nothing)
      End Sub

      ''' <summary>
      ''' userState is returned as e.UserState and is the value to pass to CancelAsync for this
      ''' call.
      ''' </summary>
      Public Overloads Sub GetActivationsAsync(ByVal regkey As String, ByVal userid As String, ByVal userState As Object)
         If (Me.GetActivationsOperationCompleted Is Nothing) Then
            Me.GetActivationsOperationCompleted = AddressOf Me.OnGetActivationsOperationCompleted
         End If
         Me.InvokeAsync("GetActivations", New Object() {regkey, userid}, Me.GetActivationsOperationCompleted, userState)
      End Sub

      Private Sub OnGetActivationsOperationCompleted(ByVal arg As Object)
         ' Skips building event args when GetActivationsCompleted has no handlers.
         If (Not (Me.GetActivationsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetActivationsCompleted(Me, New GetActivationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/GetUpgradeCode", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function GetUpgradeCode(ByVal regkey As String) As String
         ' Sends regkey alone and returns the reply string.
         Dim results() As Object = Me.Invoke("GetUpgradeCode", New Object() {regkey})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub GetUpgradeCodeAsync(ByVal regkey As String)
         Me.GetUpgradeCodeAsync(regkey, Nothing)
      End Sub

      ''' <summary>
      ''' The callback is assigned before InvokeAsync so the completion always has a target to run.
      ''' </summary>
      Public Overloads Sub GetUpgradeCodeAsync(ByVal regkey As String, ByVal userState As Object)
         If (Me.GetUpgradeCodeOperationCompleted Is Nothing) Then
            Me.GetUpgradeCodeOperationCompleted = AddressOf Me.OnGetUpgradeCodeOperationCompleted
         End If
         Me.InvokeAsync("GetUpgradeCode", New Object() {regkey}, Me.GetUpgradeCodeOperationCompleted, userState)
      End Sub

      Private Sub OnGetUpgradeCodeOperationCompleted(ByVal arg As Object)
         ' Raises GetUpgradeCodeCompleted only when a handler is attached.
         If (Not (Me.GetUpgradeCodeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetUpgradeCodeCompleted(Me, New GetUpgradeCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/GetUsers", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function GetUsers(ByVal regkey As String) As String
         ' Sends regkey alone and returns the reply string.
         Dim results() As Object = Me.Invoke("GetUsers", New Object() {regkey})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub GetUsersAsync(ByVal regkey As String)
         Me.GetUsersAsync(regkey, Nothing)
      End Sub

      ''' <summary>
      ''' Same lazy-callback pattern as the other ...Async overloads that take a userState.
      ''' </summary>
      Public Overloads Sub GetUsersAsync(ByVal regkey As String, ByVal userState As Object)
         If (Me.GetUsersOperationCompleted Is Nothing) Then
            Me.GetUsersOperationCompleted = AddressOf Me.OnGetUsersOperationCompleted
         End If
         Me.InvokeAsync("GetUsers", New Object() {regkey}, Me.GetUsersOperationCompleted, userState)
      End Sub

      Private Sub OnGetUsersOperationCompleted(ByVal arg As Object)
         ' Raises GetUsersCompleted only when a handler is attached.
         If (Not (Me.GetUsersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetUsersCompleted(Me, New GetUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      ''' <summary>
      ''' The SOAP action and element name are the lower-case aqtuse, so the method name and the
      ''' Invoke string below must keep that spelling.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/aqtuse", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function aqtuse(ByVal regkey As String, ByVal userid As String, ByVal aqtversion As String) As String
         ' Arguments are sent in the order regkey, userid, aqtversion.
         Dim results() As Object = Me.Invoke("aqtuse", New Object() {regkey, userid, aqtversion})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub aqtuseAsync(ByVal regkey As String, ByVal userid As String, ByVal aqtversion As String)
         Me.aqtuseAsync(regkey, userid, aqtversion, Nothing)
      End Sub

      ''' <summary>
      ''' The reply arrives later through OnaqtuseOperationCompleted.
      ''' </summary>
      Public Overloads Sub aqtuseAsync(ByVal regkey As String, ByVal userid As String, ByVal aqtversion As String, ByVal userState As Object)
         If (Me.aqtuseOperationCompleted Is Nothing) Then
            Me.aqtuseOperationCompleted = AddressOf Me.OnaqtuseOperationCompleted
         End If
         Me.InvokeAsync("aqtuse", New Object() {regkey, userid, aqtversion}, Me.aqtuseOperationCompleted, userState)
      End Sub

      Private Sub OnaqtuseOperationCompleted(ByVal arg As Object)
         ' aqtuseCompletedEvent follows the Visual Basic naming rule of event name plus Event for
         ' the hidden field.
         If (Not (Me.aqtuseCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent aqtuseCompleted(Me, New aqtuseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      ''' <summary>
      ''' The argument is a versionin object, so the request carries a nested ver element whose
      ''' children follow versionin's element order.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/checkCurrentVersion", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function checkCurrentVersion(ByVal ver As versionin) As versionout
         ' The versionin object is serialized as is; its Nothing properties are left out of the
         ' message.
         Dim results() As Object = Me.Invoke("checkCurrentVersion", New Object() {ver})
         ' Element 0 is deserialized into a versionout, so the caller reads currentversion and
         ' response_text from it.
         Return CType(results(0), versionout)
      End Function

      Public Overloads Sub checkCurrentVersionAsync(ByVal ver As versionin)
         Me.checkCurrentVersionAsync(ver, Nothing)
      End Sub

      ''' <summary>
      ''' Passes the same versionin object to InvokeAsync, so changing it before completion may
      ''' change what is sent.
      ''' </summary>
      Public Overloads Sub checkCurrentVersionAsync(ByVal ver As versionin, ByVal userState As Object)
         If (Me.checkCurrentVersionOperationCompleted Is Nothing) Then
            Me.checkCurrentVersionOperationCompleted = AddressOf Me.OncheckCurrentVersionOperationCompleted
         End If
         Me.InvokeAsync("checkCurrentVersion", New Object() {ver}, Me.checkCurrentVersionOperationCompleted, userState)
      End Sub

      Private Sub OncheckCurrentVersionOperationCompleted(ByVal arg As Object)
         ' Skips building event args when checkCurrentVersionCompleted has no handlers.
         If (Not (Me.checkCurrentVersionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The handler's Result returns the versionout object, or throws if the call failed or
            ' was cancelled.
            RaiseEvent checkCurrentVersionCompleted(Me, New checkCurrentVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:aqtservice/uqtlic", RequestNamespace:="urn:aqtservice", ResponseNamespace:="urn:aqtservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function uqtlic(ByVal regkey As String, ByVal userid As String) As String
         ' Sends regkey and userid, in that order, and returns the reply string.
         Dim results() As Object = Me.Invoke("uqtlic", New Object() {regkey, userid})
         Return CType(results(0), String)
      End Function

      Public Overloads Sub uqtlicAsync(ByVal regkey As String, ByVal userid As String)
         Me.uqtlicAsync(regkey, userid, Nothing)
      End Sub

      ''' <summary>
      ''' Creates the shared uqtlic callback on the first asynchronous call.
      ''' </summary>
      Public Overloads Sub uqtlicAsync(ByVal regkey As String, ByVal userid As String, ByVal userState As Object)
         If (Me.uqtlicOperationCompleted Is Nothing) Then
            Me.uqtlicOperationCompleted = AddressOf Me.OnuqtlicOperationCompleted
         End If
         Me.InvokeAsync("uqtlic", New Object() {regkey, userid}, Me.uqtlicOperationCompleted, userState)
      End Sub

      Private Sub OnuqtlicOperationCompleted(ByVal arg As Object)
         ' Raises uqtlicCompleted only when a handler is attached.
         If (Not (Me.uqtlicCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent uqtlicCompleted(Me, New uqtlicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub

      ''' <summary>
      ''' Passes through to the base class. A cancelled call's args report Cancelled, and their
      ''' Result then throws InvalidOperationException.
      ''' </summary>
      Public Shadows Sub CancelAsync(ByVal userState As Object)
         MyBase.CancelAsync(userState)
      End Sub

      ''' <summary>
      ''' True only for an absolute address whose host is localhost, compared without regard to
      ''' case, and whose port is 1024 or higher.
      ''' </summary>
      Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
         ' Returns False early for Nothing or an empty string, before the Uri constructor can
         ' reject them.
         If ((url Is Nothing) _
                     OrElse (url Is String.Empty)) Then
            Return False
         End If
         ' Throws UriFormatException for a relative or malformed address, so a bad configured
         ' address fails in the constructor.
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
   Partial Public Class ActivateCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      ''' <summary>
      ''' Receives InvokeCompletedEventArgs.Results from the proxy; only element 0 is used.
      ''' </summary>
      Private results() As Object

      ''' <summary>
      ''' Friend, so only code in this assembly, such as OnActivateOperationCompleted, can build
      ''' these args.
      ''' </summary>
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, or an
            ' InvalidOperationException when it was cancelled.
            Me.RaiseExceptionIfNecessary
            ' Reached only for a successful call, where element 0 is the Activate reply string.
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class DeActivateCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' A failed or cancelled DeActivate call throws here instead of returning text.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class GetActivationsCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' The same guard as the other Result properties runs before results is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class GetUpgradeCodeCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws for a failed or cancelled GetUpgradeCode call before returning element 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class GetUsersCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws for a failed or cancelled GetUsers call before returning element 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class aqtuseCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws for a failed or cancelled aqtuse call before returning element 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class checkCurrentVersionCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      ''' <summary>
      ''' Typed as versionout, matching the return type of checkCurrentVersion.
      ''' </summary>
      Public ReadOnly Property Result() As versionout
         Get
            Me.RaiseExceptionIfNecessary
            ' Element 0 was deserialized by the proxy into a versionout, so the cast needs no
            ' conversion.
            Return CType(Me.results(0), versionout)
         End Get
      End Property
   End Class

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Partial Public Class uqtlicCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs

      Private results() As Object

      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub

      Public ReadOnly Property Result() As String
         Get
            ' Throws for a failed or cancelled uqtlic call before returning element 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), String)
         End Get
      End Property
   End Class

   ''' <summary>
   ''' What the update check sends: the user's id, registered name and key, machine and version.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:aqtservice")>  _
   Partial Public Class versionin

      ''' <summary>
      ''' Sent as the userkey element, first in the sequence.
      ''' </summary>
      Private userkeyField As String

      Private regnameField As String

      Private regkeyField As String

      Private machinenameField As String

      Private aqtversionField As String

      ''' <summary>
      ''' Order values 0 to 4 fix the sequence of child elements in the message. XmlSerializer
      ''' requires that once one member has an Order, all serialized members have one, so a new
      ''' property needs an Order too.
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
      Public Property userkey() As String
         Get
            Return Me.userkeyField
         End Get
         Set(ByVal value As String)
            Me.userkeyField = value
         End Set
      End Property

      ''' <summary>
      ''' Changing an Order value reorders the elements that the service receives.
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
      Public Property regname() As String
         Get
            Return Me.regnameField
         End Get
         Set(ByVal value As String)
            Me.regnameField = value
         End Set
      End Property

      ''' <summary>
      ''' Third element of the request (Order 2).
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
      Public Property regkey() As String
         Get
            Return Me.regkeyField
         End Get
         Set(ByVal value As String)
            Me.regkeyField = value
         End Set
      End Property

      ''' <summary>
      ''' Fourth element of the request (Order 3).
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
      Public Property machinename() As String
         Get
            Return Me.machinenameField
         End Get
         Set(ByVal value As String)
            Me.machinenameField = value
         End Set
      End Property

      ''' <summary>
      ''' Last element of the request (Order 4).
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
      Public Property aqtversion() As String
         Get
            Return Me.aqtversionField
         End Get
         Set(ByVal value As String)
            Me.aqtversionField = value
         End Set
      End Property
   End Class

   ''' <summary>
   ''' The update check's answer: the current version (major.minor.build), or a response_text that
   ''' tells why there is none.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:aqtservice")>  _
   Partial Public Class versionout

      ''' <summary>
      ''' Filled from the currentversion element of the reply.
      ''' </summary>
      Private currentversionField As String

      Private response_textField As String

      ''' <summary>
      ''' The reply's elements are read in this order, currentversion first.
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
      Public Property currentversion() As String
         Get
            Return Me.currentversionField
         End Get
         Set(ByVal value As String)
            Me.currentversionField = value
         End Set
      End Property

      ''' <summary>
      ''' Second element of the reply (Order 1). It stays Nothing when the reply carries no
      ''' response_text element.
      ''' </summary>
      <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
      Public Property response_text() As String
         Get
            Return Me.response_textField
         End Get
         Set(ByVal value As String)
            Me.response_textField = value
         End Set
      End Property
   End Class

End Namespace
