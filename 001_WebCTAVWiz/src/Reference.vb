' The SOAP clients (RPC encoded) of the course server's Context, GradeBook, Calendar and Mail
' services at /webct/axis/..., with the value types they carry: only the members that the wizard
' calls. No WSDL of these services is in the code base; the operations and fields are the ones
' WebCTExp uses, and the namespaces are the ones the stand-in server (stubs/SoapHost) answers in.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' SoapInclude registers LearningCtxtVO with the encoded serializer so it can be written and read
''' with its SoapType name, and the binding uses the same namespace as each method below.
''' </summary>
<SoapInclude(GetType(LearningCtxtVO)), WebServiceBinding(Name:="ContextSoapBinding", [Namespace]:=ContextWebService.Ns), System.ComponentModel.DesignerCategory("code")>
Public Class ContextWebService
    Inherits SoapHttpClientProtocol
    ''' <summary>
    ''' Ns is the request and response namespace of every method in this class and the SoapType
    ''' namespace of LearningCtxtVO, SessionVO, SettingVO and SubjectVO, so changing it moves all of
    ''' them together.
    ''' </summary>
    Public Const Ns As String = "http://context.axis.webct.com"

    ''' <summary>
    ''' No default Url is set, so each instance must be given its endpoint here before any call.
    ''' </summary>
    Public Sub New(ByVal nURL As String)
        Me.Url = nURL
    End Sub

    ''' <summary>
    ''' The empty first argument sends an empty SOAPAction header. The SoapElement on the return
    ''' type names the response element the result is read from.
    ''' </summary>
    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getLearningContextList() As <SoapElement("getLearningContextListReturn")> LearningCtxtVO()
        ' Invoke looks up the method on this class by the name passed, so the string must match
        ' the VB method name. It returns the out values with the return value at index 0, which is
        ' cast to the declared type.
        Return CType(Invoke("getLearningContextList", New Object() {})(0), LearningCtxtVO())
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function login(ByVal user As String, ByVal password As String, ByVal glcID As Long) As <SoapElement("loginReturn")> SessionVO
        ' Every other operation in these clients takes a SessionVO, and this is the only method
        ' shown that returns one, so login has to succeed before any of them can be called.
        Return CType(Invoke("login", New Object() {user, password, glcID})(0), SessionVO)
    End Function

    ''' <summary>
    ''' The returned ids are Long, the same type that getLearningContext takes for its id.
    ''' </summary>
    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getLearningContextIDs(ByVal session As SessionVO) As <SoapElement("getLearningContextIDsReturn")> Long()
        Return CType(Invoke("getLearningContextIDs", New Object() {session})(0), Long())
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getLearningContext(ByVal session As SessionVO, ByVal id As Long) As <SoapElement("getLearningContextReturn")> LearningCtxtVO
        Return CType(Invoke("getLearningContext", New Object() {session, id})(0), LearningCtxtVO)
    End Function
End Class

<SoapInclude(GetType(SubjectVO)), WebServiceBinding(Name:="GradeBookSoapBinding", [Namespace]:=GradeBookWebService.Ns), System.ComponentModel.DesignerCategory("code")>
Public Class GradeBookWebService
    Inherits SoapHttpClientProtocol
    Public Const Ns As String = "http://gradebook.axis.webct.com"

    Public Sub New(ByVal nURL As String)
        Me.Url = nURL
    End Sub

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getSectionStudentIDs(ByVal session As SessionVO, ByVal sectionId As Long) As <SoapElement("getSectionStudentIDsReturn")> Long()
        ' The Long array returned has the same type as the memberIds argument of
        ' getMemberDescriptions.
        Return CType(Invoke("getSectionStudentIDs", New Object() {session, sectionId})(0), Long())
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getMemberDescriptions(ByVal session As SessionVO, ByVal memberIds() As Long) As <SoapElement("getMemberDescriptionsReturn")> SubjectVO()
        Return CType(Invoke("getMemberDescriptions", New Object() {session, memberIds})(0), SubjectVO())
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function createColumn(ByVal session As SessionVO, ByVal sectionId As Long, ByVal column As SectionColumnVO) As <SoapElement("createColumnReturn")> SectionColumnVO
        Return CType(Invoke("createColumn", New Object() {session, sectionId, column})(0), SectionColumnVO)
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Sub setMemberValues(ByVal session As SessionVO, ByVal sectionId As Long, ByVal values() As MemberAttrValueVO)
        ' This is a Sub, so Invoke's result array is discarded and the server is expected to
        ' return no value.
        Invoke("setMemberValues", New Object() {session, sectionId, values})
    End Sub
End Class

<SoapInclude(GetType(CalendarEntryVO)), WebServiceBinding(Name:="CalendarSoapBinding", [Namespace]:=CalendarWebService.Ns), System.ComponentModel.DesignerCategory("code")>
Public Class CalendarWebService
    Inherits SoapHttpClientProtocol
    Public Const Ns As String = "http://calendar.axis.webct.com"

    Public Sub New(ByVal nURL As String)
        Me.Url = nURL
    End Sub

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getEntriesForUser(ByVal session As SessionVO, ByVal personID As Long) As <SoapElement("getEntriesForUserReturn")> CalendarEntryVO()
        Return CType(Invoke("getEntriesForUser", New Object() {session, personID})(0), CalendarEntryVO())
    End Function
End Class

''' <summary>
''' Two SoapInclude attributes are needed because PersonData and MessageTarget are both carried by
''' this service.
''' </summary>
<SoapInclude(GetType(PersonData)), SoapInclude(GetType(MessageTarget)), WebServiceBinding(Name:="MailSoapBinding", [Namespace]:=MailWebService.Ns), System.ComponentModel.DesignerCategory("code")>
Public Class MailWebService
    Inherits SoapHttpClientProtocol
    Public Const Ns As String = "http://mail.axis.webct.com"

    Public Sub New(ByVal nURL As String)
        Me.Url = nURL
    End Sub

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function getMembers(ByVal session As SessionVO, ByVal learningContextId As Long) As <SoapElement("getMembersReturn")> PersonData()
        Return CType(Invoke("getMembers", New Object() {session, learningContextId})(0), PersonData())
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Function create(ByVal session As SessionVO, ByVal message As MailMessage, ByVal targets() As MessageTarget, ByVal attachments() As String) As <SoapElement("createReturn")> MessageData
        ' The targets and attachments arrays are sent as encoded arrays. The returned MessageData
        ' carries a MessageReceipt whose receiptId is a Long, like the receiptId that deliverMail
        ' takes.
        Return CType(Invoke("create", New Object() {session, message, targets, attachments})(0), MessageData)
    End Function

    <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
    Public Sub deliverMail(ByVal session As SessionVO, ByVal learningContextId As Long, ByVal receiptId As Long)
        Invoke("deliverMail", New Object() {session, learningContextId, receiptId})
    End Sub
End Class

''' <summary>Public field names are the SOAP element names.</summary>
<SoapType("LearningCtxtVO", ContextWebService.Ns)>
Public Class LearningCtxtVO
    Public name As String
    Public label As String
    Public ifsID As Long
    Public glcID As Long
End Class

''' <summary>
''' A SessionVO is sent back as a whole, ticket and subject included, as the session argument of
''' each later call.
''' </summary>
<SoapType("SessionVO", ContextWebService.Ns)>
Public Class SessionVO
    Public ticket As String
    Public subject As SubjectVO
End Class

''' <summary>
''' SettingVO has no fields, so it serializes with no child elements.
''' </summary>
<SoapType("SettingVO", ContextWebService.Ns)>
Public Class SettingVO
End Class

''' <summary>
''' SubjectVO is read from GradeBook responses as well, but its type stays in the Context namespace,
''' because SoapType sets the namespace per type and not per service.
''' </summary>
<SoapType("SubjectVO", ContextWebService.Ns)>
Public Class SubjectVO
    Public lastName As String
    Public firstName As String
    Public personID As Long
    Public webctID As String
End Class

''' <summary>
''' The value-type fields have no Specified companions, so each one is always written. Any field
''' left unset goes out as 0 or False.
''' </summary>
<SoapType("SectionColumnVO", GradeBookWebService.Ns)>
Public Class SectionColumnVO
    Public id As Long
    Public alignment As Integer
    Public decimalScale As Integer
    Public editable As Boolean
    Public gradeColumn As Boolean
    Public histogramReleased As Boolean
    Public inherited As Boolean
    Public isAllowedForEdit As Boolean
    Public label As String
    Public learningActivityId As Long
    Public mandatory As Boolean
    Public maxValue As Double
    Public meanReleased As Boolean
    ''' <summary>
    ''' The brackets are needed because Overridable is a VB keyword, and the element name remains
    ''' "overridable".
    ''' </summary>
    Public [overridable] As Boolean
    Public released As Boolean
    Public sortAscending As Boolean
    Public sourceColumnIdForLetterGrade As Long
    Public type As String
End Class

<SoapType("MemberAttrValueVO", GradeBookWebService.Ns)>
Public Class MemberAttrValueVO
    Public memberId As Long
    Public exportStatus As String
    Public value As String
    Public label As String
    Public sectionColumnId As Long
    ''' <summary>
    ''' If updateDate is left unset, it is sent as the Date default, midnight on the first day of
    ''' year 1.
    ''' </summary>
    Public updateDate As Date
End Class

<SoapType("CalendarEntryVO", CalendarWebService.Ns)>
Public Class CalendarEntryVO
    Public summary As String
    Public detail As String
    Public startDateTime As Date
    Public endDateTime As Date
End Class

<SoapType("PersonData", MailWebService.Ns)>
Public Class PersonData
    Public userName As String
End Class

<SoapType("MailMessage", MailWebService.Ns)>
Public Class MailMessage
    Public subject As String
    Public format As String
    Public learningContextId As Long
    Public content As String
End Class

<SoapType("MessageTarget", MailWebService.Ns)>
Public Class MessageTarget
    Public visibility As String
    Public name As String
End Class

<SoapType("MessageData", MailWebService.Ns)>
Public Class MessageData
    ''' <summary>
    ''' The receipt is a nested object, so receiptId is read as receipt.receiptId.
    ''' </summary>
    Public receipt As MessageReceipt
End Class

<SoapType("MessageReceipt", MailWebService.Ns)>
Public Class MessageReceipt
    Public receiptId As Long
End Class
