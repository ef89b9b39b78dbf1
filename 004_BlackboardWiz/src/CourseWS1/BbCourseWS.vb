' Calls a remote course web service over SOAP, exposing each remote operation in three calling
' styles: a blocking call, a Begin/End pair, and an event-based Async call. All three funnel into
' the base protocol class's Invoke, BeginInvoke/EndInvoke or InvokeAsync, passing the operation
' name and the arguments in declaration order. Every operation except GetMD5Hash sends the object
' held in BbAuthenticationValue as a SOAP header. Each event-based call reuses one lazily created
' callback delegate per operation, which unwraps the base completion arguments and raises the
' matching Completed event. The shadowed Url and UseDefaultCredentials properties share a flag, so
' default credentials turned on for a local-host URL are turned off again when the URL moves
' elsewhere, unless the caller set them explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CourseWS1
    
    ''' <summary>
    ''' The binding name and namespace here must match the service description the server publishes.
    ''' XmlInclude registers BbObject with the XmlSerializer so that type is known when arguments
    ''' and results are serialized. DebuggerStepThrough makes the debugger step over these members
    ''' rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BbCourseWSSoap", [Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BbObject))>  _
    Public Class BbCourseWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the authentication SOAP header. It stays Nothing until a caller
        ''' assigns BbAuthenticationValue, and every header-bearing call reads whatever it holds at
        ''' the moment the request is built.
        ''' </summary>
        Private bbAuthenticationValueField As BbAuthentication
        
        ''' <summary>
        ''' Each OperationCompleted field caches the callback delegate for one operation. It is
        ''' Nothing until the first matching Async call creates it, and later Async calls reuse the
        ''' same delegate instead of allocating a new one.
        ''' </summary>
        Private LoadByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadOrgByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByExternalCourseKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByExternalOrgKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeExternalCourseKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeCourseDataSourceKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeExternalOrgKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteOrgByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveCourseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveOrgOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByCourseTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByOrganizationTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMD5HashOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when UseDefaultCredentials was set by the caller, or when the starting URL was not
        ''' local. False only when the constructor switched default credentials on by itself for a
        ''' local-host URL, which is the one case the Url setter may later undo.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The order here matters. Url is assigned first, through the shadowed setter, and only
        ''' afterwards is the new URL inspected to decide whether default credentials should be
        ''' turned on implicitly.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' At this point MyBase.Url is still the base default, so the setter's first test,
            ' IsLocalFileSystemWebService on the old URL, is false and the value is simply stored.
            Me.Url = "http://bbserver.example/BlackboardWebServices/CourseWebService.asmx"
            ' The default URL names no port, so its port resolves to 80. That is below 1024, so
            ' the test fails and the Else branch records the credentials setting as explicit; no
            ' local default-credential switch happens for the shipped URL.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Leaving the flag False here is what lets the Url setter turn these implicit
                ' credentials off again if the URL is later pointed away from the local host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Operations find this property by the string "BbAuthenticationValue" in their SoapHeader
        ''' attributes, so renaming it without updating those strings breaks header binding. Set it
        ''' before any call that needs authentication, because the header is read per request.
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
        ''' Shadows, not Overrides: code that holds this object as a SoapHttpClientProtocol or
        ''' another base type calls the base Url directly and bypasses the credential bookkeeping
        ''' below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. Example: the old URL is a localhost URL on port
                ' 8080 with credentials switched on implicitly (flag False), and the new URL names
                ' another host. The tests give True, True, True, so default credentials are turned
                ' off. If the caller had set credentials themselves, the flag is True and they are
                ' left alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used so this implicit change does not go through the shadowed
                    ' setter, which would wrongly mark the credentials as explicitly chosen.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the tests above, because the first test has
                ' to read the old URL. Because AndAlso short-circuits, the new value is only
                ' parsed as a Uri when the first two tests pass.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also shadows the base member, so setting UseDefaultCredentials through a base-typed
        ''' reference skips the explicit flag and leaves the Url setter free to reset it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment through this property, even one to False, marks the choice as
                ' explicit, so later Url changes never touch credentials again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' VB creates a hidden backing field named LoadByIdCompletedEvent for this event. The
        ''' matching On...OperationCompleted method tests that field to see whether anyone is
        ''' subscribed. Every other Completed event below follows the same pattern.
        ''' </summary>
        Public Event LoadByIdCompleted As LoadByIdCompletedEventHandler
        
        Public Event LoadOrgByIdCompleted As LoadOrgByIdCompletedEventHandler
        
        Public Event LoadByExternalCourseKeyCompleted As LoadByExternalCourseKeyCompletedEventHandler
        
        Public Event LoadByExternalOrgKeyCompleted As LoadByExternalOrgKeyCompletedEventHandler
        
        Public Event ChangeExternalCourseKeyCompleted As ChangeExternalCourseKeyCompletedEventHandler
        
        Public Event ChangeCourseDataSourceKeyCompleted As ChangeCourseDataSourceKeyCompletedEventHandler
        
        Public Event ChangeExternalOrgKeyCompleted As ChangeExternalOrgKeyCompletedEventHandler
        
        Public Event DeleteByIdCompleted As DeleteByIdCompletedEventHandler
        
        Public Event DeleteOrgByIdCompleted As DeleteOrgByIdCompletedEventHandler
        
        Public Event SaveCourseCompleted As SaveCourseCompletedEventHandler
        
        Public Event SaveOrgCompleted As SaveOrgCompletedEventHandler
        
        Public Event LoadByCourseTemplateCompleted As LoadByCourseTemplateCompletedEventHandler
        
        Public Event LoadByOrganizationTemplateCompleted As LoadByOrganizationTemplateCompletedEventHandler
        
        Public Event GetMD5HashCompleted As GetMD5HashCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action string becomes the request's SOAPAction header. With Literal use and
        ''' Wrapped style, the arguments are wrapped in an element named after the operation, and
        ''' each parameter name becomes a child element name. Renaming a parameter such as id
        ''' therefore changes the XML the server receives. The SoapHeader attribute attaches
        ''' BbAuthenticationValue to this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadById", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadById(ByVal id As Integer) As Course
            ' Invoke blocks until the response arrives, or throws on a SOAP fault or transport
            ' error. It returns the response's out values, and the method's single return value
            ' sits at index 0.
            Dim results() As Object = Me.Invoke("LoadById", New Object() {id})
            ' CType passes a Nothing result through unchanged. A result of any other type than
            ' Course raises InvalidCastException.
            Return CType(results(0),Course)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The returned IAsyncResult must later be handed
        ''' to EndLoadById, and callback runs when the response is ready.
        ''' </summary>
        Public Function BeginLoadById(ByVal id As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadById", New Object() {id}, callback, asyncState)
        End Function
        
        Public Function EndLoadById(ByVal asyncResult As System.IAsyncResult) As Course
            ' EndInvoke waits if the call has not finished yet. It rethrows any fault from the
            ' call, so errors from the Begin side surface only here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the call cannot be singled out later through
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub LoadByIdAsync(ByVal id As Integer)
            Me.LoadByIdAsync(id, Nothing)
        End Sub
        
        Public Overloads Sub LoadByIdAsync(ByVal id As Integer, ByVal userState As Object)
            ' The delegate is created only on first use and then kept in the field, so repeated
            ' Async calls share one callback instance.
            If (Me.LoadByIdOperationCompleted Is Nothing) Then
                Me.LoadByIdOperationCompleted = AddressOf Me.OnLoadByIdOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, the cached delegate is invoked
            ' with an InvokeCompletedEventArgs that carries the results, error, cancel flag and
            ' this userState.
            Me.InvokeAsync("LoadById", New Object() {id}, Me.LoadByIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion arguments from InvokeAsync. It raises the typed event only when
        ''' at least one handler is attached, which avoids building event args nobody will read.
        ''' </summary>
        Private Sub OnLoadByIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByIdCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs here, so this cast
                ' relies on that contract rather than on the Object parameter type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed whole to the typed args. When the call failed, Error is
                ' non-Nothing and Results should not be relied on, and Cancelled is True after
                ' CancelAsync.
                RaiseEvent LoadByIdCompleted(Me, New LoadByIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request and response shape as LoadById but a different operation name and SOAP
        ''' action, and it also deserializes into the Course type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadOrgById", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadOrgById(ByVal id As Integer) As Course
            ' The operation name string must match the name in the method attribute above it, or
            ' the base class cannot find the method's serialization metadata.
            Dim results() As Object = Me.Invoke("LoadOrgById", New Object() {id})
            Return CType(results(0),Course)
        End Function
        
        Public Function BeginLoadOrgById(ByVal id As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadOrgById", New Object() {id}, callback, asyncState)
        End Function
        
        Public Function EndLoadOrgById(ByVal asyncResult As System.IAsyncResult) As Course
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        Public Overloads Sub LoadOrgByIdAsync(ByVal id As Integer)
            Me.LoadOrgByIdAsync(id, Nothing)
        End Sub
        
        Public Overloads Sub LoadOrgByIdAsync(ByVal id As Integer, ByVal userState As Object)
            If (Me.LoadOrgByIdOperationCompleted Is Nothing) Then
                Me.LoadOrgByIdOperationCompleted = AddressOf Me.OnLoadOrgByIdOperationCompleted
            End If
            Me.InvokeAsync("LoadOrgById", New Object() {id}, Me.LoadOrgByIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadOrgByIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadOrgByIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadOrgByIdCompleted(Me, New LoadOrgByIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute order differs from the earlier operations but has no effect. Here the
        ''' parameter name buid becomes the XML element name of the single argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByExternalCourseKey", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadByExternalCourseKey(ByVal buid As String) As Course
            ' The key string is sent exactly as given, with no trimming or validation on the
            ' client side.
            Dim results() As Object = Me.Invoke("LoadByExternalCourseKey", New Object() {buid})
            Return CType(results(0),Course)
        End Function
        
        Public Function BeginLoadByExternalCourseKey(ByVal buid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByExternalCourseKey", New Object() {buid}, callback, asyncState)
        End Function
        
        Public Function EndLoadByExternalCourseKey(ByVal asyncResult As System.IAsyncResult) As Course
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        Public Overloads Sub LoadByExternalCourseKeyAsync(ByVal buid As String)
            Me.LoadByExternalCourseKeyAsync(buid, Nothing)
        End Sub
        
        Public Overloads Sub LoadByExternalCourseKeyAsync(ByVal buid As String, ByVal userState As Object)
            If (Me.LoadByExternalCourseKeyOperationCompleted Is Nothing) Then
                Me.LoadByExternalCourseKeyOperationCompleted = AddressOf Me.OnLoadByExternalCourseKeyOperationCompleted
            End If
            Me.InvokeAsync("LoadByExternalCourseKey", New Object() {buid}, Me.LoadByExternalCourseKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByExternalCourseKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByExternalCourseKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByExternalCourseKeyCompleted(Me, New LoadByExternalCourseKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByExternalOrgKey", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadByExternalOrgKey(ByVal buid As String) As Course
            ' Mirrors LoadByExternalCourseKey but targets the organization operation, returning
            ' the result at index 0 cast to Course.
            Dim results() As Object = Me.Invoke("LoadByExternalOrgKey", New Object() {buid})
            Return CType(results(0),Course)
        End Function
        
        Public Function BeginLoadByExternalOrgKey(ByVal buid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByExternalOrgKey", New Object() {buid}, callback, asyncState)
        End Function
        
        Public Function EndLoadByExternalOrgKey(ByVal asyncResult As System.IAsyncResult) As Course
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        Public Overloads Sub LoadByExternalOrgKeyAsync(ByVal buid As String)
            Me.LoadByExternalOrgKeyAsync(buid, Nothing)
        End Sub
        
        Public Overloads Sub LoadByExternalOrgKeyAsync(ByVal buid As String, ByVal userState As Object)
            If (Me.LoadByExternalOrgKeyOperationCompleted Is Nothing) Then
                Me.LoadByExternalOrgKeyOperationCompleted = AddressOf Me.OnLoadByExternalOrgKeyOperationCompleted
            End If
            Me.InvokeAsync("LoadByExternalOrgKey", New Object() {buid}, Me.LoadByExternalOrgKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByExternalOrgKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByExternalOrgKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByExternalOrgKeyCompleted(Me, New LoadByExternalOrgKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns nothing, so only the arguments are sent. The parameter names
        ''' old_key and new_key become element names in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/ChangeExternalCourseKey", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ChangeExternalCourseKey(ByVal old_key As String, ByVal new_key As String)
            ' The results array is discarded. Failures still arrive as exceptions from Invoke.
            Me.Invoke("ChangeExternalCourseKey", New Object() {old_key, new_key})
        End Sub
        
        Public Function BeginChangeExternalCourseKey(ByVal old_key As String, ByVal new_key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangeExternalCourseKey", New Object() {old_key, new_key}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Although there is no result, EndChangeExternalCourseKey must still be called, because it
        ''' is where a server fault from the Begin call is rethrown.
        ''' </summary>
        Public Sub EndChangeExternalCourseKey(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub ChangeExternalCourseKeyAsync(ByVal old_key As String, ByVal new_key As String)
            Me.ChangeExternalCourseKeyAsync(old_key, new_key, Nothing)
        End Sub
        
        Public Overloads Sub ChangeExternalCourseKeyAsync(ByVal old_key As String, ByVal new_key As String, ByVal userState As Object)
            If (Me.ChangeExternalCourseKeyOperationCompleted Is Nothing) Then
                Me.ChangeExternalCourseKeyOperationCompleted = AddressOf Me.OnChangeExternalCourseKeyOperationCompleted
            End If
            Me.InvokeAsync("ChangeExternalCourseKey", New Object() {old_key, new_key}, Me.ChangeExternalCourseKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeExternalCourseKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeExternalCourseKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs is used because a void operation has no results to
                ' carry. Handlers should inspect Error and Cancelled.
                RaiseEvent ChangeExternalCourseKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three string arguments are sent in the order course_key, old_key, new_key. The server
        ''' matches them by element name, which comes from the parameter names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/ChangeCourseDataSourceKey", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ChangeCourseDataSourceKey(ByVal course_key As String, ByVal old_key As String, ByVal new_key As String)
            ' The array order must follow the parameter declaration order, because the base class
            ' pairs array entries with parameters by position when serializing.
            Me.Invoke("ChangeCourseDataSourceKey", New Object() {course_key, old_key, new_key})
        End Sub
        
        Public Function BeginChangeCourseDataSourceKey(ByVal course_key As String, ByVal old_key As String, ByVal new_key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangeCourseDataSourceKey", New Object() {course_key, old_key, new_key}, callback, asyncState)
        End Function
        
        Public Sub EndChangeCourseDataSourceKey(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub ChangeCourseDataSourceKeyAsync(ByVal course_key As String, ByVal old_key As String, ByVal new_key As String)
            Me.ChangeCourseDataSourceKeyAsync(course_key, old_key, new_key, Nothing)
        End Sub
        
        Public Overloads Sub ChangeCourseDataSourceKeyAsync(ByVal course_key As String, ByVal old_key As String, ByVal new_key As String, ByVal userState As Object)
            If (Me.ChangeCourseDataSourceKeyOperationCompleted Is Nothing) Then
                Me.ChangeCourseDataSourceKeyOperationCompleted = AddressOf Me.OnChangeCourseDataSourceKeyOperationCompleted
            End If
            Me.InvokeAsync("ChangeCourseDataSourceKey", New Object() {course_key, old_key, new_key}, Me.ChangeCourseDataSourceKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeCourseDataSourceKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeCourseDataSourceKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeCourseDataSourceKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/ChangeExternalOrgKey", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Sub ChangeExternalOrgKey(ByVal old_key As String, ByVal new_key As String)
            ' Organization counterpart of ChangeExternalCourseKey, with the same two-key argument
            ' layout.
            Me.Invoke("ChangeExternalOrgKey", New Object() {old_key, new_key})
        End Sub
        
        Public Function BeginChangeExternalOrgKey(ByVal old_key As String, ByVal new_key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangeExternalOrgKey", New Object() {old_key, new_key}, callback, asyncState)
        End Function
        
        Public Sub EndChangeExternalOrgKey(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub ChangeExternalOrgKeyAsync(ByVal old_key As String, ByVal new_key As String)
            Me.ChangeExternalOrgKeyAsync(old_key, new_key, Nothing)
        End Sub
        
        Public Overloads Sub ChangeExternalOrgKeyAsync(ByVal old_key As String, ByVal new_key As String, ByVal userState As Object)
            If (Me.ChangeExternalOrgKeyOperationCompleted Is Nothing) Then
                Me.ChangeExternalOrgKeyOperationCompleted = AddressOf Me.OnChangeExternalOrgKeyOperationCompleted
            End If
            Me.InvokeAsync("ChangeExternalOrgKey", New Object() {old_key, new_key}, Me.ChangeExternalOrgKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeExternalOrgKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeExternalOrgKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeExternalOrgKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteById sends only the integer id and expects no return value. Any server-side
        ''' failure surfaces as an exception from Invoke, or as Error in the completion event.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/DeleteById", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Sub DeleteById(ByVal id As Integer)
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
                ' Void operation, so the event carries only error, cancellation and userState.
                RaiseEvent DeleteByIdCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/DeleteOrgById", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Sub DeleteOrgById(ByVal id As Integer)
            ' Organization counterpart of DeleteById, with the same single integer argument.
            Me.Invoke("DeleteOrgById", New Object() {id})
        End Sub
        
        Public Function BeginDeleteOrgById(ByVal id As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteOrgById", New Object() {id}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteOrgById(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteOrgByIdAsync(ByVal id As Integer)
            Me.DeleteOrgByIdAsync(id, Nothing)
        End Sub
        
        Public Overloads Sub DeleteOrgByIdAsync(ByVal id As Integer, ByVal userState As Object)
            If (Me.DeleteOrgByIdOperationCompleted Is Nothing) Then
                Me.DeleteOrgByIdOperationCompleted = AddressOf Me.OnDeleteOrgByIdOperationCompleted
            End If
            Me.InvokeAsync("DeleteOrgById", New Object() {id}, Me.DeleteOrgByIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteOrgByIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteOrgByIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteOrgByIdCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Course is serialized into the request and a Course is returned. The returned object
        ''' is a fresh instance deserialized from the response, so the argument c is not updated in
        ''' place.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/SaveCourse", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveCourse(ByVal c As Course) As Course
            Dim results() As Object = Me.Invoke("SaveCourse", New Object() {c})
            ' Callers wanting server-assigned values should use this returned object, not the one
            ' they passed in.
            Return CType(results(0),Course)
        End Function
        
        Public Function BeginSaveCourse(ByVal c As Course, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SaveCourse", New Object() {c}, callback, asyncState)
        End Function
        
        Public Function EndSaveCourse(ByVal asyncResult As System.IAsyncResult) As Course
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        Public Overloads Sub SaveCourseAsync(ByVal c As Course)
            Me.SaveCourseAsync(c, Nothing)
        End Sub
        
        Public Overloads Sub SaveCourseAsync(ByVal c As Course, ByVal userState As Object)
            If (Me.SaveCourseOperationCompleted Is Nothing) Then
                Me.SaveCourseOperationCompleted = AddressOf Me.OnSaveCourseOperationCompleted
            End If
            Me.InvokeAsync("SaveCourse", New Object() {c}, Me.SaveCourseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveCourseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveCourseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveCourseCompleted(Me, New SaveCourseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/SaveOrg", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveOrg(ByVal c As Course) As Course
            ' SaveOrg takes and returns the same Course type as SaveCourse and differs only in
            ' operation name and SOAP action.
            Dim results() As Object = Me.Invoke("SaveOrg", New Object() {c})
            Return CType(results(0),Course)
        End Function
        
        Public Function BeginSaveOrg(ByVal c As Course, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SaveOrg", New Object() {c}, callback, asyncState)
        End Function
        
        Public Function EndSaveOrg(ByVal asyncResult As System.IAsyncResult) As Course
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course)
        End Function
        
        Public Overloads Sub SaveOrgAsync(ByVal c As Course)
            Me.SaveOrgAsync(c, Nothing)
        End Sub
        
        Public Overloads Sub SaveOrgAsync(ByVal c As Course, ByVal userState As Object)
            If (Me.SaveOrgOperationCompleted Is Nothing) Then
                Me.SaveOrgOperationCompleted = AddressOf Me.OnSaveOrgOperationCompleted
            End If
            Me.InvokeAsync("SaveOrg", New Object() {c}, Me.SaveOrgOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveOrgOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveOrgCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveOrgCompleted(Me, New SaveOrgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends an AdminCourse as the argument and expects an array of Course in return, so the
        ''' request and response types differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByCourseTemplate", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadByCourseTemplate(ByVal c As AdminCourse) As Course()
            Dim results() As Object = Me.Invoke("LoadByCourseTemplate", New Object() {c})
            ' CType to Course() keeps Nothing as Nothing, so callers should check for Nothing as
            ' well as for an empty array.
            Return CType(results(0),Course())
        End Function
        
        Public Function BeginLoadByCourseTemplate(ByVal c As AdminCourse, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByCourseTemplate", New Object() {c}, callback, asyncState)
        End Function
        
        Public Function EndLoadByCourseTemplate(ByVal asyncResult As System.IAsyncResult) As Course()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Same array cast as the blocking call. The two must stay in step with the method's
            ' declared return type.
            Return CType(results(0),Course())
        End Function
        
        Public Overloads Sub LoadByCourseTemplateAsync(ByVal c As AdminCourse)
            Me.LoadByCourseTemplateAsync(c, Nothing)
        End Sub
        
        Public Overloads Sub LoadByCourseTemplateAsync(ByVal c As AdminCourse, ByVal userState As Object)
            If (Me.LoadByCourseTemplateOperationCompleted Is Nothing) Then
                Me.LoadByCourseTemplateOperationCompleted = AddressOf Me.OnLoadByCourseTemplateOperationCompleted
            End If
            Me.InvokeAsync("LoadByCourseTemplate", New Object() {c}, Me.LoadByCourseTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByCourseTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByCourseTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByCourseTemplateCompleted(Me, New LoadByCourseTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByOrganizationTemplate", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadByOrganizationTemplate(ByVal c As AdminCourse) As Course()
            ' Organization counterpart of LoadByCourseTemplate, with the same AdminCourse argument
            ' and Course array result.
            Dim results() As Object = Me.Invoke("LoadByOrganizationTemplate", New Object() {c})
            Return CType(results(0),Course())
        End Function
        
        Public Function BeginLoadByOrganizationTemplate(ByVal c As AdminCourse, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByOrganizationTemplate", New Object() {c}, callback, asyncState)
        End Function
        
        Public Function EndLoadByOrganizationTemplate(ByVal asyncResult As System.IAsyncResult) As Course()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Course())
        End Function
        
        Public Overloads Sub LoadByOrganizationTemplateAsync(ByVal c As AdminCourse)
            Me.LoadByOrganizationTemplateAsync(c, Nothing)
        End Sub
        
        Public Overloads Sub LoadByOrganizationTemplateAsync(ByVal c As AdminCourse, ByVal userState As Object)
            If (Me.LoadByOrganizationTemplateOperationCompleted Is Nothing) Then
                Me.LoadByOrganizationTemplateOperationCompleted = AddressOf Me.OnLoadByOrganizationTemplateOperationCompleted
            End If
            Me.InvokeAsync("LoadByOrganizationTemplate", New Object() {c}, Me.LoadByOrganizationTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByOrganizationTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByOrganizationTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByOrganizationTemplateCompleted(Me, New LoadByOrganizationTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike every other operation here, this one has no SoapHeader attribute, so
        ''' BbAuthenticationValue is never sent with it and it can be called before authentication
        ''' is set. The string parameter name ip becomes the request element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/GetMD5Hash", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMD5Hash(ByVal ip As String) As String
            Dim results() As Object = Me.Invoke("GetMD5Hash", New Object() {ip})
            ' The single string result is read from index 0. A Nothing result stays Nothing.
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
            If (Not (Me.GetMD5HashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMD5HashCompleted(Me, New GetMD5HashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base CancelAsync. The userState must be the same object passed to an
        ''' Async call; a matching pending call is then completed with Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the URL's host equals "localhost", ignoring case, and its port is
        ''' 1024 or higher. The constructor and the Url setter use this result to decide how default
        ''' credentials are handled.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty input returns False before any Uri is built, so an unset base URL
            ' counts as non-local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. Such a URL
            ' therefore makes this method, and whichever caller reached it, throw rather than
            ' return False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Uri.Port reports the scheme default when no port is written, so a localhost URL
            ' without a port (80 for http, 443 for https) does not qualify. Example: a localhost
            ' URL on port 8080 gives 8080 >= 1024 and a matching host, so the method returns True;
            ' a loopback IP address fails the host test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
