' Acts as a SOAP client for a remote context service: a caller logs in with a user name, password
' and trusted-mode integer to get a Session, then passes that Session with an id to fetch Role
' records. Each remote operation has a blocking form and a Begin/End pair for asynchronous calls.
' Invoke and EndInvoke return an object array whose first element is the reply, cast to the
' declared type. Session and Role are plain data classes mapped to SOAP types in the service
' namespace.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Including Role lets the XML serializer handle the Role array that getRoles returns.
''' </summary>
<System.Xml.Serialization.SoapIncludeAttribute(GetType(Role)),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ContextSoapBinding", [Namespace]:="http://gen.context.pdk.cms.webct.com"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ContextService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' The default endpoint is a local server on port 8900; use the other constructor for any
        ' other address.
        Me.Url = "http://localhost:8900/webct/axis/services/Context"
    End Sub
    
    Public Sub New(ByVal nURL As String)
        MyBase.New
        Me.Url = nURL
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://gen.context.pdk.cms.webct.com", ResponseNamespace:="http://gen.context.pdk.cms.webct.com")>  _
    Public Function login(ByVal user As String, ByVal password As String, ByVal trustedMode As Integer) As <System.Xml.Serialization.SoapElementAttribute("loginReturn")> Session
        Dim results() As Object = Me.Invoke("login", New Object() {user, password, trustedMode})
        ' The first element holds the reply element named loginReturn.
        Return CType(results(0),Session)
    End Function
    
    Public Function Beginlogin(ByVal user As String, ByVal password As String, ByVal trustedMode As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("login", New Object() {user, password, trustedMode}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Pass the IAsyncResult that Beginlogin returned; EndInvoke blocks until the reply arrives.
    ''' </summary>
    Public Function Endlogin(ByVal asyncResult As System.IAsyncResult) As Session
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Session)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://gen.context.pdk.cms.webct.com", ResponseNamespace:="http://gen.context.pdk.cms.webct.com")>  _
    Public Function getRoles(ByVal session As Session, ByVal webctId As String) As <System.Xml.Serialization.SoapElementAttribute("getRolesReturn")> Role()
        ' The Session from login is sent back in full, so its user, password and trustedMode
        ' fields travel with every call.
        Dim results() As Object = Me.Invoke("getRoles", New Object() {session, webctId})
        Return CType(results(0),Role())
    End Function
    
    Public Function BegingetRoles(ByVal session As Session, ByVal webctId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getRoles", New Object() {session, webctId}, callback, asyncState)
    End Function
    
    Public Function EndgetRoles(ByVal asyncResult As System.IAsyncResult) As Role()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Role())
    End Function
End Class

<System.Xml.Serialization.SoapTypeAttribute("Session", "http://gen.context.pdk.cms.webct.com")>  _
Public Class Session
    
    Public user As String
    
    Public password As String
    
    Public trustedMode As Integer
End Class

<System.Xml.Serialization.SoapTypeAttribute("Role", "http://gen.context.pdk.cms.webct.com")>  _
Public Class Role
    
    Public courseId As String
    
    Public roleLabel As String
    
    ''' <summary>
    ''' Joins both fields with a space, so course id "C1" with label "Student" gives "C1 Student".
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return Me.courseId & " " & Me.roleLabel
    End Function
    
    Public Function getRole() As String
        Return Me.roleLabel
    End Function
    
    Public Function getID() As String
        Return Me.courseId
    End Function
End Class
