Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CourseMembershipWS1
    
    ''' <summary>
    ''' SOAP client for the course membership service. Each operation comes in three forms: a
    ''' blocking call, a Begin/End pair, and an Async method that reports through a Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BbCourseMembershipWSSoap", [Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BbObject)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BbCourseMembershipWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Sent as a SOAP header on every operation marked SoapHeader("BbAuthenticationValue"). It
        ''' must be set before those calls. GetMD5Hash carries no such mark, so it goes out without
        ''' the header.
        ''' </summary>
        Private bbAuthenticationValueField As BbAuthentication
        
        ''' <summary>
        ''' Holds the callback that LoadByExternalCourseUserKeysAsync passes to InvokeAsync. It
        ''' stays Nothing until that method first runs, and the same delegate is then reused by
        ''' every later Async call for this operation.
        ''' </summary>
        Private LoadByExternalCourseUserKeysOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like the field above, but for the delete operation. DeleteCourseMembershipAsync fills it
        ''' on first use.
        ''' </summary>
        Private DeleteCourseMembershipOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadByTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMD5HashOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the current UseDefaultCredentials value counts as the caller's choice.
        ''' The shadowing UseDefaultCredentials setter sets it to True on every assignment. The Url
        ''' setter reads it to decide whether it may switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Default credentials are switched on automatically only for a local URL. They are then
        ''' left marked as not explicit, so that a later Url change away from localhost can switch
        ''' them off again.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' IsLocalFileSystemWebService returns False for this default endpoint: it uses port
            ' 80, which is below 1024, and its host is not localhost. So the Else branch below
            ' runs.
            Me.Url = "http://bbserver.example/BlackboardWebServices/CourseMembershipWebService.asmx"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowing UseDefaultCredentials property, which
                ' also sets useDefaultCredentialsSetExplicitly to True.
                Me.UseDefaultCredentials = true
                ' This line must stay after the previous one, because it clears the flag that the
                ' property setter just set. If the two lines were swapped, the flag would stay
                ' True and the Url setter would never switch these automatic credentials off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With the default URL the flag starts as True, so later Url assignments leave
                ' UseDefaultCredentials alone unless the caller changes it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The SoapHeader attributes name this property, so the header for each marked call is read
        ''' from here when that call is serialized. Assigning a different object affects every call
        ''' made afterwards.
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
        ''' This property is declared Shadows, not Overrides, so the credential logic runs only
        ''' through a reference typed as BbCourseMembershipWS. Setting Url through a
        ''' SoapHttpClientProtocol reference goes straight to the base property and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when they were turned on automatically
                ' for a local URL and the new URL is not local. A value the caller set explicitly
                ' is never changed here.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to MyBase directly, so useDefaultCredentialsSetExplicitly stays
                    ' False and the choice remains automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is also Shadows, so assignments made through a base-class reference do not set the
        ''' explicit flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts as explicit, so later Url changes no longer touch this
                ' setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' The language gives this event a hidden backing field named
        ''' LoadByExternalCourseUserKeysCompletedEvent. The completion handler checks that field for
        ''' Nothing before raising the event.
        ''' </summary>
        Public Event LoadByExternalCourseUserKeysCompleted As LoadByExternalCourseUserKeysCompletedEventHandler
        
        Public Event DeleteCourseMembershipCompleted As DeleteCourseMembershipCompletedEventHandler
        
        Public Event SaveCompleted As SaveCompletedEventHandler
        
        Public Event LoadByTemplateCompleted As LoadByTemplateCompletedEventHandler
        
        Public Event GetMD5HashCompleted As GetMD5HashCompletedEventHandler
        
        ''' <summary>
        ''' The Begin and Async forms pass the same method name, "LoadByExternalCourseUserKeys", and
        ''' take their SOAP description from this method. So this SoapHeader attribute also makes
        ''' them send BbAuthenticationValue. The blocking Invoke waits until a response arrives or
        ''' Timeout expires. A SOAP fault from the service is thrown as a SoapException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByExternalCourseUserKeys", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadByExternalCourseUserKeys(ByVal course_key As String, ByVal user_key As String) As CourseMembership
            ' results(0) holds the return value. A response of the wrong type fails the cast with
            ' InvalidCastException.
            Dim results() As Object = Me.Invoke("LoadByExternalCourseUserKeys", New Object() {course_key, user_key})
            ' If the response has no return element, results(0) is Nothing. CType then returns
            ' Nothing instead of throwing, so callers must handle a Nothing membership.
            Return CType(results(0),CourseMembership)
        End Function
        
        ''' <summary>
        ''' This returns at once. The callback does not run on the caller's synchronization context.
        ''' EndLoadByExternalCourseUserKeys must be called with the returned IAsyncResult to get the
        ''' result or any exception.
        ''' </summary>
        Public Function BeginLoadByExternalCourseUserKeys(ByVal course_key As String, ByVal user_key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByExternalCourseUserKeys", New Object() {course_key, user_key}, callback, asyncState)
        End Function
        
        Public Function EndLoadByExternalCourseUserKeys(ByVal asyncResult As System.IAsyncResult) As CourseMembership
            ' EndInvoke blocks if the call is still running, and it rethrows here any failure that
            ' happened during the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),CourseMembership)
        End Function
        
        Public Overloads Sub LoadByExternalCourseUserKeysAsync(ByVal course_key As String, ByVal user_key As String)
            ' This passes Nothing as userState, so the Completed event reports UserState as
            ' Nothing and cannot tell overlapping calls apart.
            Me.LoadByExternalCourseUserKeysAsync(course_key, user_key, Nothing)
        End Sub
        
        Public Overloads Sub LoadByExternalCourseUserKeysAsync(ByVal course_key As String, ByVal user_key As String, ByVal userState As Object)
            ' The completion delegate is created on first use and reused by later calls.
            If (Me.LoadByExternalCourseUserKeysOperationCompleted Is Nothing) Then
                Me.LoadByExternalCourseUserKeysOperationCompleted = AddressOf Me.OnLoadByExternalCourseUserKeysOperationCompleted
            End If
            ' The values in the object array must be in the same order as the parameters of
            ' LoadByExternalCourseUserKeys. The name string picks that method's description, and
            ' arguments are matched to its parameters by position.
            Me.InvokeAsync("LoadByExternalCourseUserKeys", New Object() {course_key, user_key}, Me.LoadByExternalCourseUserKeysOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByExternalCourseUserKeysOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached; with no handler, the result of
            ' the call is dropped. InvokeAsync delivers this callback on the context captured when
            ' the call started, which is the UI thread when it is started from a form.
            If (Not (Me.LoadByExternalCourseUserKeysCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands this callback an InvokeCompletedEventArgs, so the cast
                ' succeeds. Results is read from it even when Error is set.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed or cancelled call still raises the event, with Error or Cancelled set.
                RaiseEvent LoadByExternalCourseUserKeysCompleted(Me, New LoadByExternalCourseUserKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/DeleteCourseMembership", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteCourseMembership(ByVal cm As CourseMembership)
            ' The array that Invoke returns is discarded, because this operation has no result.
            Me.Invoke("DeleteCourseMembership", New Object() {cm})
        End Sub
        
        Public Function BeginDeleteCourseMembership(ByVal cm As CourseMembership, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteCourseMembership", New Object() {cm}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteCourseMembership(ByVal asyncResult As System.IAsyncResult)
            ' There is no result to read here. The call is still needed to finish the operation
            ' and to surface any exception it raised.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub DeleteCourseMembershipAsync(ByVal cm As CourseMembership)
            Me.DeleteCourseMembershipAsync(cm, Nothing)
        End Sub
        
        Public Overloads Sub DeleteCourseMembershipAsync(ByVal cm As CourseMembership, ByVal userState As Object)
            If (Me.DeleteCourseMembershipOperationCompleted Is Nothing) Then
                Me.DeleteCourseMembershipOperationCompleted = AddressOf Me.OnDeleteCourseMembershipOperationCompleted
            End If
            Me.InvokeAsync("DeleteCourseMembership", New Object() {cm}, Me.DeleteCourseMembershipOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteCourseMembershipOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteCourseMembershipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Delete has no return value, so plain AsyncCompletedEventArgs is used instead of
                ' a typed result class.
                RaiseEvent DeleteCourseMembershipCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/Save", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Save(ByVal cm As CourseMembership) As CourseMembership
            ' The returned object is a separate instance built from the response, so cm itself is
            ' not updated. Callers that keep cm must switch to the returned membership to see the
            ' saved state.
            Dim results() As Object = Me.Invoke("Save", New Object() {cm})
            Return CType(results(0),CourseMembership)
        End Function
        
        Public Function BeginSave(ByVal cm As CourseMembership, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Save", New Object() {cm}, callback, asyncState)
        End Function
        
        Public Function EndSave(ByVal asyncResult As System.IAsyncResult) As CourseMembership
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),CourseMembership)
        End Function
        
        Public Overloads Sub SaveAsync(ByVal cm As CourseMembership)
            Me.SaveAsync(cm, Nothing)
        End Sub
        
        Public Overloads Sub SaveAsync(ByVal cm As CourseMembership, ByVal userState As Object)
            If (Me.SaveOperationCompleted Is Nothing) Then
                Me.SaveOperationCompleted = AddressOf Me.OnSaveOperationCompleted
            End If
            Me.InvokeAsync("Save", New Object() {cm}, Me.SaveOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveCompleted(Me, New SaveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attributes are listed in a different order here than on the other operations. This
        ''' has no effect, and the header is still sent for this call and its Begin and Async forms.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/LoadByTemplate", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("BbAuthenticationValue")>  _
        Public Function LoadByTemplate(ByVal cm As Membership) As CourseMembership()
            ' If the response has no array element, results(0) is Nothing and so is the returned
            ' array. Callers should check for Nothing as well as for zero length.
            Dim results() As Object = Me.Invoke("LoadByTemplate", New Object() {cm})
            ' This call returns an array, so results(0) is cast to CourseMembership() rather than
            ' to a single CourseMembership.
            Return CType(results(0),CourseMembership())
        End Function
        
        Public Function BeginLoadByTemplate(ByVal cm As Membership, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadByTemplate", New Object() {cm}, callback, asyncState)
        End Function
        
        Public Function EndLoadByTemplate(ByVal asyncResult As System.IAsyncResult) As CourseMembership()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same array cast as in LoadByTemplate, with the same Nothing case.
            Return CType(results(0),CourseMembership())
        End Function
        
        Public Overloads Sub LoadByTemplateAsync(ByVal cm As Membership)
            Me.LoadByTemplateAsync(cm, Nothing)
        End Sub
        
        Public Overloads Sub LoadByTemplateAsync(ByVal cm As Membership, ByVal userState As Object)
            If (Me.LoadByTemplateOperationCompleted Is Nothing) Then
                Me.LoadByTemplateOperationCompleted = AddressOf Me.OnLoadByTemplateOperationCompleted
            End If
            Me.InvokeAsync("LoadByTemplate", New Object() {cm}, Me.LoadByTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadByTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadByTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadByTemplateCompleted(Me, New LoadByTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This call has no SoapHeader attribute, so BbAuthenticationValue is not sent even when it
        ''' is set.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blackboard.com/DotNet/WS/GetMD5Hash", RequestNamespace:="http://www.blackboard.com/DotNet/WS", ResponseNamespace:="http://www.blackboard.com/DotNet/WS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMD5Hash(ByVal ip As String) As String
            ' Only ip is sent. With no SOAP header attached, this call carries no credentials even
            ' when BbAuthenticationValue is set.
            Dim results() As Object = Me.Invoke("GetMD5Hash", New Object() {ip})
            ' The result is Nothing when the response has no return element.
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
        ''' Cancels only the pending Async call that was started with this userState. Calls started
        ''' with a different state, or with none, keep running.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A Nothing URL counts as not local. So the Url setter never switches credentials
                ' off when it is called while the base Url is still Nothing.
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException.
            ' That exception escapes from the constructor or from the Url setter that called this
            ' method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Credentials header. XmlSerializer writes it into the SOAP envelope in the service namespace,
    ''' with each property becoming a child element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS", IsNullable:=false)>  _
    Public Class BbAuthentication
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private bbUserField As String
        
        Private bbPasswordField As String
        
        ''' <summary>
        ''' An enum field starts at its zero value. That value is sent in the header if
        ''' bbAuthenticationType is never assigned.
        ''' </summary>
        Private bbAuthenticationTypeField As BbAuthenticationType
        
        ''' <summary>
        ''' XmlSerializer uses the property names as the header's child element names, lower-case
        ''' first letter included. Renaming these properties changes what is sent to the service.
        ''' </summary>
        Public Property bbUser() As String
            Get
                Return Me.bbUserField
            End Get
            Set
                Me.bbUserField = CType(value,String)
            End Set
        End Property
        
        Public Property bbPassword() As String
            Get
                Return Me.bbPasswordField
            End Get
            Set
                Me.bbPasswordField = CType(value,String)
            End Set
        End Property
        
        Public Property bbAuthenticationType() As BbAuthenticationType
            Get
                Return Me.bbAuthenticationTypeField
            End Get
            Set
                Me.bbAuthenticationTypeField = CType(value,BbAuthenticationType)
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wire type the serializer maps in the service namespace. Size is a Long, so values beyond the
    ''' Integer range survive the round trip.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbFile
        
        ''' <summary>
        ''' The path starts as Nothing until it is assigned.
        ''' </summary>
        Private pathField As String
        
        ''' <summary>
        ''' Size starts at 0. Because a Long can never be Nothing, XmlSerializer always writes it,
        ''' even when it was never set.
        ''' </summary>
        Private sizeField As Long
        
        Public Property Path() As String
            Get
                Return Me.pathField
            End Get
            Set
                Me.pathField = CType(value,String)
            End Set
        End Property
        
        Public Property Size() As Long
            Get
                Return Me.sizeField
            End Get
            Set
                Me.sizeField = CType(value,Long)
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps a Boolean so it travels as an element in the service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbBoolean
        
        ''' <summary>
        ''' This defaults to False, so a BbBoolean whose Value is never set still sends False.
        ''' </summary>
        Private valueField As Boolean
        
        ''' <summary>
        ''' XmlSerializer writes the property name as the child element, Value.
        ''' </summary>
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = CType(value,Boolean)
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps a Date so it travels as an element in the service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbDateTime
        
        ''' <summary>
        ''' This starts at Date.MinValue if never set. XmlSerializer writes whatever Date it holds,
        ''' and the Kind of that Date decides whether a time-zone offset or Z is written.
        ''' </summary>
        Private valueField As Date
        
        Public Property Value() As Date
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = CType(value,Date)
            End Set
        End Property
    End Class
End Namespace
