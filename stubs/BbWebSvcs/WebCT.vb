' Stand-in for the course server's own client library (BbWebSvcs.WebCT): a SOAP client (RPC
' encoded, as the server's Context service) of its Gradebook service, with the value types that
' 005 calls. It is compiled into 005's project, because its calls take 005's Session.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports WCTLink

Namespace Global.BbWebSvcs.WebCT
    <WebServiceBinding(Name:="GradebookSoapBinding", [Namespace]:=GradebookService.Ns)>
    Public Class GradebookService
        Inherits SoapHttpClientProtocol
        Public Const Ns As String = "http://gen.gradebook.pdk.cms.webct.com"

        Public Sub New(ByVal url As String)
            Me.Url = url
        End Sub

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionWebctIds(ByVal session As Session, ByVal courseId As String) As <SoapElement("getSectionWebctIdsReturn")> String()
            Return CType(Invoke("getSectionWebctIds", New Object() {session, courseId})(0), String())
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberDescriptions(ByVal session As Session, ByVal courseId As String, ByVal sectionIds() As String) As <SoapElement("getMemberDescriptionsReturn")> Subject()
            Return CType(Invoke("getMemberDescriptions", New Object() {session, courseId, sectionIds})(0), Subject())
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberDescription(ByVal session As Session, ByVal courseId As String, ByVal webctId As String) As <SoapElement("getMemberDescriptionReturn")> Subject
            Return CType(Invoke("getMemberDescription", New Object() {session, courseId, webctId})(0), Subject)
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getDefaultColumn(ByVal session As Session, ByVal courseId As String, ByVal label As String, ByVal type As String) As <SoapElement("getDefaultColumnReturn")> Column
            Return CType(Invoke("getDefaultColumn", New Object() {session, courseId, label, type})(0), Column)
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function createColumn(ByVal session As Session, ByVal courseId As String, ByVal column As Column) As <SoapElement("createColumnReturn")> Column
            Return CType(Invoke("createColumn", New Object() {session, courseId, column})(0), Column)
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Sub setMemberValues(ByVal session As Session, ByVal courseId As String, ByVal values() As MemberAttrValue)
            Invoke("setMemberValues", New Object() {session, courseId, values})
        End Sub

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionColumns(ByVal session As Session, ByVal courseId As String) As <SoapElement("getSectionColumnsReturn")> Column()
            Return CType(Invoke("getSectionColumns", New Object() {session, courseId})(0), Column())
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionColumn(ByVal session As Session, ByVal courseId As String, ByVal columnId As String) As <SoapElement("getSectionColumnReturn")> Column
            Return CType(Invoke("getSectionColumn", New Object() {session, courseId, columnId})(0), Column)
        End Function

        <SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberAttrValues(ByVal session As Session, ByVal courseId As String, ByVal sectionIds() As String, ByVal columnId As String) As <SoapElement("getMemberAttrValuesReturn")> MemberAttrValue()
            Return CType(Invoke("getMemberAttrValues", New Object() {session, courseId, sectionIds, columnId})(0), MemberAttrValue())
        End Function
    End Class

    <SoapType("Subject", GradebookService.Ns)>
    Public Class Subject
        Public webctID As String
        Public firstName As String
        Public lastName As String
        Public Function getFirstName() As String
            Return firstName
        End Function
        Public Function getLastName() As String
            Return lastName
        End Function
    End Class

    <SoapType("Column", GradebookService.Ns)>
    Public Class Column
        Public columnId As String
        Public label As String
        Public type As String
        Public maxValue As Integer
        Public alignment As String
        Public Sub setMaxValue(ByVal value As Integer)
            maxValue = value
        End Sub
        Public Sub setAlignment(ByVal value As String)
            alignment = value
        End Sub
        Public Function getColumnId() As String
            Return columnId
        End Function
        Public Function getLabel() As String
            Return label
        End Function
    End Class

    <SoapType("MemberAttrValue", GradebookService.Ns)>
    Public Class MemberAttrValue
        Public webctID As String
        Public columnID As String
        Public value As String
        Public Function getWebCTID() As String
            Return webctID
        End Function
        Public Function getColumnId() As String
            Return columnID
        End Function
        Public Function getValue() As String
            Return value
        End Function
    End Class

    <SoapType("ColumnValue", GradebookService.Ns)>
    Public Class ColumnValue
        Public columnId As String
        Public value As String
        Public Function getValue() As String
            Return value
        End Function
    End Class
End Namespace
