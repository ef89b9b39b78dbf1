' Calls a SOAP user web service over HTTP and defines the XML-serializable types it exchanges.
' Each remote operation can be called three ways: a blocking method, a Begin/End pair, or an
' event-based Async method that raises a matching Completed event. The operations load users by
' integer id, by external key, by a Person template or all at once, save a user, delete one,
' change an external key, and call GetMD5Hash with a string. Every form passes its arguments as a
' positional object array to the inherited Invoke, BeginInvoke or InvokeAsync, and reads the
' result as the first item of the returned array. All operations except GetMD5Hash send the header
' object held in BbAuthenticationValue, so it has to be assigned before those calls for
' credentials to travel.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace UserWS2
    
    ''' <summary>
    ''' WebServiceBinding names the SOAP binding and namespace that the methods below belong to.
    ''' XmlInclude of BbObject lets the serializer used for every method here accept and produce the
    ''' concrete subclasses wherever a base-typed value appears.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BbUserWSSoap", [Namespace]:="http://www.blackboard.com/DotNet/BBWS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BbObject))>  _
    Public Class BbUserWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the authentication header. The framework reads the header through the
        ''' BbAuthenticationValue property named in each SoapHeaderAttribute, not through this
        ''' field.
        ''' </summary>
        Private bbAuthenticationValueField As BbAuthentication
        
        ''' <summary>
        ''' Each of these eight callbacks is created on the first call of its XxxAsync method and
        ''' then reused for every later call. InvokeAsync posts it back on completion through the
        ''' synchronization context captured when the call started.
        ''' </summary>
        Private LoadByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByExternalUserKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeExternalUserKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadAllUsersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadUsersByTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMD5HashOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While False, moving Url from a local address to a non-local one switches default
        ''' credentials off. It becomes True once the caller sets UseDefaultCredentials, or when the
        ''' constructor starts on a non-local URL.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Assigning Me.Url goes through the overloaded setter below. At that point the flag is
        ''' still False, so the setter only changes credentials if the previous base URL was already
        ''' local.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://sqlserver1.example/BlackboardWebServices/UserWebService.asmx"
            ' A local address gets default credentials by default. That default still counts as
            ' implicit, so a later move to a remote address removes it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The UseDefaultCredentials setter just used marks the value as explicit. This
                ' line must come after it to undo that marking; in the other order the Url setter
                ' would never clear the credentials.
                useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting URL the flag is fixed at True, so later Url changes
                ' never touch UseDefaultCredentials.
                useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The property name is the string given in every SoapHeaderAttribute below. Renaming it
        ''' without updating those attributes stops the header from being attached.
        ''' </summary>
        Public Property BbAuthenticationValue() As BbAuthentication
            Get
                Return Me.bbAuthenticationValueField
            End Get
            Set
                Me.bbAuthenticationValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Example: the URL was a localhost address on port 8080, the caller never set credentials,
        ''' and the new value names a remote host. In that case default credentials are switched off
        ''' before the URL changes. With any one of those three conditions missing, only the URL
        ''' changes.
        ''' </summary>
        Public Overloads Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' AndAlso short-circuits, so the new value is parsed as a Uri only when the
                ' current URL is local and the flag is False. Otherwise a malformed value is
                ' stored without being checked here.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even one that repeats the current value, marks the setting as explicit.
        ''' From then on the Url setter leaves it alone.
        ''' </summary>
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised only by its matching XxxAsync method, once per call,
        ''' carrying the error, cancellation state and caller's userState.
        ''' </summary>
        Public Event LoadByIdCompleted As LoadByIdCompletedEventHandler
        
        Public Event LoadByExternalUserKeyCompleted As LoadByExternalUserKeyCompletedEventHandler
        
        Public Event ChangeExternalUserKeyCompleted As ChangeExternalUserKeyCompletedEventHandler
        
        Public Event DeleteByIdCompleted As DeleteByIdCompletedEventHandler
        
        Public Event SaveCompleted As SaveCompletedEventHandler
        
        Public Event LoadAllUsersCompleted As LoadAllUsersCompletedEventHandler
        
        Public Event LoadUsersByTemplateCompleted As LoadUsersByTemplateCompletedEventHandler
        
        Public Event GetMD5HashCompleted As GetMD5HashCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped: the request is one element named after the method, in the
        ''' given namespace, and each parameter becomes a child element named after the parameter.
        ''' Renaming a parameter such as id therefore changes the XML sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/LoadById", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadById(ByVal id As Integer) As User
            ' The method name string must match the name of this attributed method, because Invoke
            ' uses it to find the SOAP settings. The object array must list the arguments in
            ' declaration order. A SOAP fault from the server surfaces here as an exception.
            Dim results() As Object = Me.Invoke("LoadById", New Object() {id})
            ' The return value is the first item of the results array. The cast yields Nothing
            ' when the response carries no user.
            Return CType(results(0),User)
        End Function
        
        ''' <summary>
        ''' The IAsyncResult returned here must be passed to EndLoadById. That call blocks until the
        ''' response arrives and rethrows any error from the call.
        ''' </summary>
        Public Function BeginLoadById(ByVal id As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadById", New Object() {id}, callback, asyncState)
        End Function
        
        Public Function EndLoadById(ByVal asyncResult As System.IAsyncResult) As User
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),User)
        End Function
        
        Public Overloads Sub LoadByIdAsync(ByVal id As Integer)
            Me.LoadByIdAsync(id, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState is handed back in the Completed event and is the key that CancelAsync uses
        ''' to find this call.
        ''' </summary>
        Public Overloads Sub LoadByIdAsync(ByVal id As Integer, ByVal userState As Object)
            If (Me.LoadByIdOperationCompleted Is Nothing) Then
                Me.LoadByIdOperationCompleted = AddressOf Me.OnLoadByIdOperationCompleted
            End If
            Me.InvokeAsync("LoadById", New Object() {id}, Me.LoadByIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' LoadByIdCompletedEvent is the hidden delegate field VB creates for the event. It is
        ''' Nothing when no handler is attached, so the result is then dropped without building
        ''' event arguments.
        ''' </summary>
        Private Sub OnLoadByIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByIdCompletedEvent) Is Nothing) Then
                ' The arg that InvokeAsync passes to this callback is an InvokeCompletedEventArgs.
                ' Its Results array is forwarded unchanged so the event arguments can expose the
                ' loaded user.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByIdCompleted(Me, New LoadByIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/LoadByExternalUserKey", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadByExternalUserKey(ByVal batch_uid As String) As User
            ' The argument travels as an element named batch_uid, the parameter name.
            Dim results() As Object = Me.Invoke("LoadByExternalUserKey", New Object() {batch_uid})
            Return CType(results(0),User)
        End Function
        
        Public Function BeginLoadByExternalUserKey(ByVal batch_uid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByExternalUserKey", New Object() {batch_uid}, callback, asyncState)
        End Function
        
        Public Function EndLoadByExternalUserKey(ByVal asyncResult As System.IAsyncResult) As User
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),User)
        End Function
        
        Public Overloads Sub LoadByExternalUserKeyAsync(ByVal batch_uid As String)
            Me.LoadByExternalUserKeyAsync(batch_uid, Nothing)
        End Sub
        
        Public Overloads Sub LoadByExternalUserKeyAsync(ByVal batch_uid As String, ByVal userState As Object)
            If (Me.LoadByExternalUserKeyOperationCompleted Is Nothing) Then
                Me.LoadByExternalUserKeyOperationCompleted = AddressOf Me.OnLoadByExternalUserKeyOperationCompleted
            End If
            Me.InvokeAsync("LoadByExternalUserKey", New Object() {batch_uid}, Me.LoadByExternalUserKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByExternalUserKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByExternalUserKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByExternalUserKeyCompleted(Me, New LoadByExternalUserKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/ChangeExternalUserKey", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ChangeExternalUserKey(ByVal old_uid As String, ByVal new_uid As String)
            ' Nothing comes back on success. The object array must keep old_uid before new_uid,
            ' because values are matched to parameters by position.
            Me.Invoke("ChangeExternalUserKey", New Object() {old_uid, new_uid})
        End Sub
        
        Public Function BeginChangeExternalUserKey(ByVal old_uid As String, ByVal new_uid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangeExternalUserKey", New Object() {old_uid, new_uid}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must still be called with the BeginChangeExternalUserKey result to finish the call and
        ''' surface any failure.
        ''' </summary>
        Public Sub EndChangeExternalUserKey(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub ChangeExternalUserKeyAsync(ByVal old_uid As String, ByVal new_uid As String)
            Me.ChangeExternalUserKeyAsync(old_uid, new_uid, Nothing)
        End Sub
        
        Public Overloads Sub ChangeExternalUserKeyAsync(ByVal old_uid As String, ByVal new_uid As String, ByVal userState As Object)
            If (Me.ChangeExternalUserKeyOperationCompleted Is Nothing) Then
                Me.ChangeExternalUserKeyOperationCompleted = AddressOf Me.OnChangeExternalUserKeyOperationCompleted
            End If
            Me.InvokeAsync("ChangeExternalUserKey", New Object() {old_uid, new_uid}, Me.ChangeExternalUserKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeExternalUserKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeExternalUserKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The call has no return value, so plain AsyncCompletedEventArgs carry only the
                ' error, cancellation and user state.
                RaiseEvent ChangeExternalUserKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/DeleteById", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteById(ByVal id As Integer)
            ' Returns nothing on success; a server-side failure arrives as an exception from
            ' Invoke.
            Me.Invoke("DeleteById", New Object() {id})
        End Sub
        
        Public Function BeginDeleteById(ByVal id As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteById", New Object() {id}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteById(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteByIdAsync(ByVal id As Integer)
            Me.DeleteByIdAsync(id, Nothing)
        End Sub
        
        Public Overloads Sub DeleteByIdAsync(ByVal id As Integer, ByVal userState As Object)
            If (Me.DeleteByIdOperationCompleted Is Nothing) Then
                Me.DeleteByIdOperationCompleted = AddressOf Me.OnDeleteByIdOperationCompleted
            End If
            Me.InvokeAsync("DeleteById", New Object() {id}, Me.DeleteByIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteByIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteByIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with ChangeExternalUserKey, there are no results to forward, only completion
                ' status.
                RaiseEvent DeleteByIdCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/Save", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Save(ByVal u As User) As User
            ' The returned User is a new object deserialized from the response, not u itself.
            ' Values set by the server appear only in the return value.
            Dim results() As Object = Me.Invoke("Save", New Object() {u})
            Return CType(results(0),User)
        End Function
        
        Public Function BeginSave(ByVal u As User, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Save", New Object() {u}, callback, asyncState)
        End Function
        
        Public Function EndSave(ByVal asyncResult As System.IAsyncResult) As User
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),User)
        End Function
        
        Public Overloads Sub SaveAsync(ByVal u As User)
            Me.SaveAsync(u, Nothing)
        End Sub
        
        Public Overloads Sub SaveAsync(ByVal u As User, ByVal userState As Object)
            If (Me.SaveOperationCompleted Is Nothing) Then
                Me.SaveOperationCompleted = AddressOf Me.OnSaveOperationCompleted
            End If
            Me.InvokeAsync("Save", New Object() {u}, Me.SaveOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveCompleted(Me, New SaveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/LoadAllUsers", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadAllUsers() As User()
            ' New Object(-1) {} is a zero-length array, because this operation takes no
            ' parameters.
            Dim results() As Object = Me.Invoke("LoadAllUsers", New Object(-1) {})
            ' The result is an array of users. It can be Nothing when the response holds no array
            ' element, so callers should check for that as well as for zero length.
            Return CType(results(0),User())
        End Function
        
        Public Function BeginLoadAllUsers(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadAllUsers", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndLoadAllUsers(ByVal asyncResult As System.IAsyncResult) As User()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),User())
        End Function
        
        Public Overloads Sub LoadAllUsersAsync()
            Me.LoadAllUsersAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadAllUsersAsync(ByVal userState As Object)
            If (Me.LoadAllUsersOperationCompleted Is Nothing) Then
                Me.LoadAllUsersOperationCompleted = AddressOf Me.OnLoadAllUsersOperationCompleted
            End If
            ' The same empty argument array is used here as in the blocking and Begin forms.
            Me.InvokeAsync("LoadAllUsers", New Object(-1) {}, Me.LoadAllUsersOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadAllUsersOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadAllUsersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadAllUsersCompleted(Me, New LoadAllUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/LoadUsersByTemplate", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadUsersByTemplate(ByVal p As Person) As User()
            ' The Person argument is sent as element p and is the template the server matches
            ' users against.
            Dim results() As Object = Me.Invoke("LoadUsersByTemplate", New Object() {p})
            Return CType(results(0),User())
        End Function
        
        Public Function BeginLoadUsersByTemplate(ByVal p As Person, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadUsersByTemplate", New Object() {p}, callback, asyncState)
        End Function
        
        Public Function EndLoadUsersByTemplate(ByVal asyncResult As System.IAsyncResult) As User()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),User())
        End Function
        
        Public Overloads Sub LoadUsersByTemplateAsync(ByVal p As Person)
            Me.LoadUsersByTemplateAsync(p, Nothing)
        End Sub
        
        Public Overloads Sub LoadUsersByTemplateAsync(ByVal p As Person, ByVal userState As Object)
            If (Me.LoadUsersByTemplateOperationCompleted Is Nothing) Then
                Me.LoadUsersByTemplateOperationCompleted = AddressOf Me.OnLoadUsersByTemplateOperationCompleted
            End If
            ' Completion runs through OnLoadUsersByTemplateOperationCompleted, which forwards the
            ' user array in Results.
            Me.InvokeAsync("LoadUsersByTemplate", New Object() {p}, Me.LoadUsersByTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadUsersByTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadUsersByTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadUsersByTemplateCompleted(Me, New LoadUsersByTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike every other operation here, this method has no SoapHeaderAttribute, so
        ''' BbAuthenticationValue is not sent with it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/BBWS/GetMD5Hash", RequestNamespace:="http://www.blackboard.com/DotNet/BBWS", ResponseNamespace:="http://www.blackboard.com/DotNet/BBWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMD5Hash(ByVal ip As String) As String
            Dim results() As Object = Me.Invoke("GetMD5Hash", New Object() {ip})
            ' The response value is cast to String, so a missing value comes back as Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetMD5Hash(ByVal ip As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMD5Hash", New Object() {ip}, callback, asyncState)
        End Function
        
        Public Function EndGetMD5Hash(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetMD5HashAsync(ByVal ip As String)
            Me.GetMD5HashAsync(ip, Nothing)
        End Sub
        
        Public Overloads Sub GetMD5HashAsync(ByVal ip As String, ByVal userState As Object)
            If (Me.GetMD5HashOperationCompleted Is Nothing) Then
                Me.GetMD5HashOperationCompleted = AddressOf Me.OnGetMD5HashOperationCompleted
            End If
            Me.InvokeAsync("GetMD5Hash", New Object() {ip}, Me.GetMD5HashOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMD5HashOperationCompleted(ByVal arg As Object)
            ' Same pattern as the other completion handlers: no subscribers means no event
            ' arguments are built.
            If (Not (Me.GetMD5HashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMD5HashCompleted(Me, New GetMD5HashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending XxxAsync call that was started with this same userState object. The
        ''' matching Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty input returns False before the Uri constructor runs. That keeps the
            ' constructor and the Url setter from parsing an unset URL.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string. The exception
            ' then propagates out of the Url setter, and the URL is left unchanged.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' The authentication header attached to calls through BbUserWS.BbAuthenticationValue. XmlRoot
    ''' sets its element namespace, and IsNullable False means no nil marker is written for it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS", IsNullable:=false)>  _
    Public Class BbAuthentication
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The three fields are serialized as child elements of the header on every call that
        ''' carries it.
        ''' </summary>
        Private bbUserField As String
        
        Private bbPasswordField As String
        
        Private bbAuthenticationTypeField As BbAuthenticationType
        
        ''' <summary>
        ''' Property names are used as XML element names, so their lower-case spelling is what
        ''' appears in the header. Renaming them changes the XML sent.
        ''' </summary>
        Public Property bbUser() As String
            Get
                Return Me.bbUserField
            End Get
            Set
                Me.bbUserField = value
            End Set
        End Property
        
        Public Property bbPassword() As String
            Get
                Return Me.bbPasswordField
            End Get
            Set
                Me.bbPasswordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Its value is one member of the BbAuthenticationType enumeration, serialized by name
        ''' inside the header.
        ''' </summary>
        Public Property bbAuthenticationType() As BbAuthenticationType
            Get
                Return Me.bbAuthenticationTypeField
            End Get
            Set
                Me.bbAuthenticationTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps a Boolean in a class, so a property of this type can be Nothing to mean absent,
    ''' whereas a plain Boolean always has a value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Class BbBoolean
        
        Private valueField As Boolean
        
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same wrapping for a date, letting an absent date be told apart from a default Date value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Class BbDateTime
        
        Private valueField As Date
        
        Public Property Value() As Date
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Identifier made of two strings and an integer key. It is held by every BbObject through its
    ''' Id property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Class BbId
        
        Private containerStringField As String
        
        Private dataTypeStringField As String
        
        ''' <summary>
        ''' Integer default 0 is what a new BbId sends unless Key is set.
        ''' </summary>
        Private keyField As Integer
        
        Public Property ContainerString() As String
            Get
                Return Me.containerStringField
            End Get
            Set
                Me.containerStringField = value
            End Set
        End Property
        
        Public Property DataTypeString() As String
            Get
                Return Me.dataTypeStringField
            End Get
            Set
                Me.dataTypeStringField = value
            End Set
        End Property
        
        Public Property Key() As Integer
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The XmlInclude entries let an element declared as BbObject be written and read as Person,
    ''' UserInfo or User, marked by xsi:type. A new subclass must be added here to be serializable
    ''' through the base type. MustInherit means only those subclasses are ever created.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Person)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UserInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(User))>  _
    Public MustInherit Class BbObject
        
        Private idField As BbId
        
        ''' <summary>
        ''' Nothing until assigned. User objects returned from the service carry the Id the server
        ''' sent.
        ''' </summary>
        Public Property Id() As BbId
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
End Namespace
