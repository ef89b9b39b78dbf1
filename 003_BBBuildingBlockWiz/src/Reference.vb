' Client proxy that calls five SOAP RPC operations in the urn:bbtp namespace over HTTP, sending
' each request to the address held in Url. Each operation comes in three forms that share the same
' wire call: a blocking method built on Invoke, a Begin/End pair built on BeginInvoke and
' EndInvoke, and an event-based Async method built on InvokeAsync. For the event-based form, a
' per-operation callback field is filled on first use and then reused. When the call finishes, the
' base class routes it through that callback to a private On...OperationCompleted method, which
' wraps the outcome in operation-specific event arguments and raises the matching public event.
' Every operation returns one string, read from slot 0 of the result array, either directly or
' through the Result property of the event arguments, which first rethrows any error or
' cancellation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="bbtpSoapBinding", [Namespace]:="urn:bbtp"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class bbtpInterfaceService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Cached delegate handed to InvokeAsync for getInstitutionsList. It stays Nothing until the
    ''' first async call fills it, and that same delegate is reused for every later call; the four
    ''' fields below play the same role for their own operations.
    ''' </summary>
    Private getInstitutionsListOperationCompleted As System.Threading.SendOrPostCallback
    
    Private validateUserOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback
    
    Private importParticipantListOperationCompleted As System.Threading.SendOrPostCallback
    
    Private exportGradesOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Points the proxy at a fixed default endpoint; set Url afterwards or use the other
    ''' constructor to reach a different server.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://203.0.113.8/webapps/axis/services/bbtp"
    End Sub
    
    ''' <summary>
    ''' Lets the caller choose the endpoint. The value is stored in Url, which every call form below
    ''' reads, so changing Url later redirects all subsequent calls.
    ''' </summary>
    Public Sub New(ByVal url As String)
        MyBase.New
        Me.Url = url
    End Sub
    
    ''' <summary>
    ''' Raised once for each finished getInstitutionsListAsync call, failed and cancelled ones
    ''' included, so handlers must check Error and Cancelled or be ready for Result to throw.
    ''' </summary>
    Public Event getInstitutionsListCompleted As getInstitutionsListCompletedEventHandler
    
    Public Event validateUserCompleted As validateUserCompletedEventHandler
    
    Public Event getCourseListCompleted As getCourseListCompletedEventHandler
    
    Public Event importParticipantListCompleted As importParticipantListCompletedEventHandler
    
    Public Event exportGradesCompleted As exportGradesCompletedEventHandler
    
    ''' <summary>
    ''' The empty SOAP action and the urn:bbtp request and response namespaces decide how the call
    ''' is written on the wire. The name string passed to Invoke must equal this method's name,
    ''' because Invoke looks up these settings by that name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
    Public Function getInstitutionsList(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("getInstitutionsListReturn")> String
        ' Invoke sends the argument, blocks until the reply arrives and returns the decoded
        ' response values as an array; a SOAP fault or transport failure surfaces here as an
        ' exception, not as a return value.
        Dim results() As Object = Me.Invoke("getInstitutionsList", New Object() {in0})
        ' Slot 0 holds the value mapped from getInstitutionsListReturn; CType yields Nothing if
        ' the reply carried no value.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Starts the same request without blocking. The callback runs when the request finishes, and
    ''' asyncState comes back on the returned IAsyncResult, which must be passed to
    ''' EndgetInstitutionsList to get the result.
    ''' </summary>
    Public Function BegingetInstitutionsList(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getInstitutionsList", New Object() {in0}, callback, asyncState)
    End Function
    
    Public Function EndgetInstitutionsList(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits if the call is still running and rethrows any error from it, so failures
        ' appear here rather than in the Begin method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Convenience overload that starts the event-based call with no user state.
    ''' </summary>
    Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String)
        Me.getInstitutionsListAsync(in0, Nothing)
    End Sub
    
    Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String, ByVal userState As Object)
        ' Creating the delegate lazily keeps one instance per proxy, so repeated calls do not
        ' allocate a new callback each time.
        If (Me.getInstitutionsListOperationCompleted Is Nothing) Then
            Me.getInstitutionsListOperationCompleted = AddressOf Me.OngetInstitutionsListOperationCompleted
        End If
        ' The base class runs the request in the background and, when it is done, calls the cached
        ' delegate with an InvokeCompletedEventArgs. userState travels with the call and is also
        ' the key CancelAsync uses to find it.
        Me.InvokeAsync("getInstitutionsList", New Object() {in0}, Me.getInstitutionsListOperationCompleted, userState)
    End Sub
    
    Private Sub OngetInstitutionsListOperationCompleted(ByVal arg As Object)
        ' The test reads the event's implicit backing field, which is Nothing while no handler is
        ' attached. A completion with no subscribers is therefore dropped silently and its result
        ' is lost.
        If (Not (Me.getInstitutionsListCompletedEvent) Is Nothing) Then
            ' The completion data arrives typed as Object, so it is cast back to read Results,
            ' Error, Cancelled and UserState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results may be Nothing when the call failed; the new event arguments keep it and
            ' read it only when Result is accessed.
            RaiseEvent getInstitutionsListCompleted(Me, New getInstitutionsListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
    Public Function validateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String) As <System.Xml.Serialization.SoapElementAttribute("validateUserReturn")> String
        ' The arguments are packed in call order, so in0 to in3 map to the remote parameters by
        ' position. For example, validateUser("a","b","c","d") sends the four-element array
        ' {"a","b","c","d"}, and reordering the array would deliver values to the wrong
        ' parameters.
        Dim results() As Object = Me.Invoke("validateUser", New Object() {in0, in1, in2, in3})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginvalidateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same four-element argument array as the blocking form, paired with the callback and
        ' state for the Begin/End pattern.
        Return Me.BeginInvoke("validateUser", New Object() {in0, in1, in2, in3}, callback, asyncState)
    End Function
    
    Public Function EndvalidateUser(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String)
        Me.validateUserAsync(in0, in1, in2, in3, Nothing)
    End Sub
    
    ''' <summary>
    ''' Follows the getInstitutionsListAsync pattern: cache the callback on first use, then queue
    ''' the four-argument request with userState attached.
    ''' </summary>
    Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal userState As Object)
        If (Me.validateUserOperationCompleted Is Nothing) Then
            Me.validateUserOperationCompleted = AddressOf Me.OnvalidateUserOperationCompleted
        End If
        Me.InvokeAsync("validateUser", New Object() {in0, in1, in2, in3}, Me.validateUserOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Turns the raw completion into validateUserCompletedEventArgs and raises
    ''' validateUserCompleted, but only when a handler is attached.
    ''' </summary>
    Private Sub OnvalidateUserOperationCompleted(ByVal arg As Object)
        If (Not (Me.validateUserCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent validateUserCompleted(Me, New validateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
    Public Function getCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("getCourseListReturn")> String
        ' Three arguments go out in the order in0, in1, in2, and the reply is again a single
        ' string in slot 0.
        Dim results() As Object = Me.Invoke("getCourseList", New Object() {in0, in1, in2})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getCourseList", New Object() {in0, in1, in2}, callback, asyncState)
    End Function
    
    Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
        Me.getCourseListAsync(in0, in1, in2, Nothing)
    End Sub
    
    Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
        If (Me.getCourseListOperationCompleted Is Nothing) Then
            Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
        End If
        Me.InvokeAsync("getCourseList", New Object() {in0, in1, in2}, Me.getCourseListOperationCompleted, userState)
    End Sub
    
    Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
        If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
    Public Function importParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String) As <System.Xml.Serialization.SoapElementAttribute("importParticipantListReturn")> String
        ' in3 is sent as one array-valued parameter in the fourth position, not spread into
        ' separate arguments; an empty array still occupies that position.
        Dim results() As Object = Me.Invoke("importParticipantList", New Object() {in0, in1, in2, in3})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginimportParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("importParticipantList", New Object() {in0, in1, in2, in3}, callback, asyncState)
    End Function
    
    Public Function EndimportParticipantList(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String)
        Me.importParticipantListAsync(in0, in1, in2, in3, Nothing)
    End Sub
    
    Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal userState As Object)
        ' Same lazy caching of the completion delegate as the other operations.
        If (Me.importParticipantListOperationCompleted Is Nothing) Then
            Me.importParticipantListOperationCompleted = AddressOf Me.OnimportParticipantListOperationCompleted
        End If
        Me.InvokeAsync("importParticipantList", New Object() {in0, in1, in2, in3}, Me.importParticipantListOperationCompleted, userState)
    End Sub
    
    Private Sub OnimportParticipantListOperationCompleted(ByVal arg As Object)
        If (Not (Me.importParticipantListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent importParticipantListCompleted(Me, New importParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>  _
    Public Function exportGrades(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("exportGradesReturn")> String
        ' Takes one string and returns the single string found in slot 0 of the reply.
        Dim results() As Object = Me.Invoke("exportGrades", New Object() {in0})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginexportGrades(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("exportGrades", New Object() {in0}, callback, asyncState)
    End Function
    
    Public Function EndexportGrades(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub exportGradesAsync(ByVal in0 As String)
        Me.exportGradesAsync(in0, Nothing)
    End Sub
    
    Public Overloads Sub exportGradesAsync(ByVal in0 As String, ByVal userState As Object)
        If (Me.exportGradesOperationCompleted Is Nothing) Then
            Me.exportGradesOperationCompleted = AddressOf Me.OnexportGradesOperationCompleted
        End If
        ' Queues exportGrades on the base class; completion reaches
        ' OnexportGradesOperationCompleted through the cached delegate.
        Me.InvokeAsync("exportGrades", New Object() {in0}, Me.exportGradesOperationCompleted, userState)
    End Sub
    
    Private Sub OnexportGradesOperationCompleted(ByVal arg As Object)
        If (Not (Me.exportGradesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent exportGradesCompleted(Me, New exportGradesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base method only to expose it here. It cancels the pending event-based call
    ''' started with the same userState object, and that call's completion event then reports
    ''' Cancelled; calls made through the blocking or Begin/End forms are not affected.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class getInstitutionsListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw response values for one getInstitutionsList completion; slot 0 is the returned string,
    ''' and the array may be Nothing when the call failed or was cancelled.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Declared Friend, so only code in this assembly, such as the proxy's completion handler,
    ''' creates these. The error, cancel flag and user state go to the base class.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Throws before the array is touched: if the call was cancelled or ended with an
            ' error, reading Result raises an exception instead of returning a value. Check Error
            ' and Cancelled first where that must not throw.
            Me.RaiseExceptionIfNecessary
            ' Reached only after a successful call, so slot 0 exists; a missing return value comes
            ' back as Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class validateUserCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Response values for one validateUser completion, possibly Nothing after a failure.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Rethrows the stored error or reports the cancellation before slot 0 is read, as for
            ' the other operations.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class getCourseListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Response values for one getCourseList completion, possibly Nothing after a failure.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Guards the read of slot 0 against failed or cancelled calls.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class importParticipantListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Response values for one importParticipantList completion, possibly Nothing after a failure.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Guards the read of slot 0 against failed or cancelled calls.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class exportGradesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Response values for one exportGrades completion, possibly Nothing after a failure.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Guards the read of slot 0 against failed or cancelled calls, so a handler that reads
            ' Result without checking Error gets an exception.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class
