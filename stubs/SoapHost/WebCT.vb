' Stand-in for the course server's Context and Gradebook services (RPC encoded, at
' /webct/axis/services/Context and /Gradebook), on 005's types and those of the client library's
' stand-in so that the XML agrees. Users with their roles, and courses with their sections,
' members, gradebook columns and values, come from a data file of its own (the environment
' variable WEBCT_DATA_FILE, else webct-data.xml beside the host); the columns and values written
' are saved into it, so later calls read them back. A session whose user or password is not in the
' data is a fault.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization
Imports BbWebSvcs.WebCT
Imports WCTLink

Namespace SoapHost
    Friend Module WebCTData
        Function CourseDataFile() As String
            Return SitePath("WEBCT_DATA_FILE", "webct-data.xml")
        End Function

        Function CourseData() As XmlDocument
            Return SiteXml("WEBCT_DATA_FILE", "webct-data.xml")
        End Function

        Function User(ByVal doc As XmlDocument, ByVal session As Session) As XmlElement
            Dim oUser As XmlElement = doc.DocumentElement.SelectNodes("user").Cast(Of XmlElement).FirstOrDefault(Function(u) session IsNot Nothing AndAlso u.GetAttribute("id") = session.user AndAlso u.GetAttribute("password") = session.password)
            If oUser Is Nothing Then Throw New SoapException("Invalid user or password.", SoapException.ClientFaultCode)
            Return oUser
        End Function

        Function Course(ByVal doc As XmlDocument, ByVal session As Session, ByVal courseId As String) As XmlElement
            User(doc, session)
            Dim oCourse As XmlElement = doc.DocumentElement.SelectNodes("course").Cast(Of XmlElement).FirstOrDefault(Function(c) c.GetAttribute("id") = courseId)
            If oCourse Is Nothing Then Throw New SoapException("No course " & courseId, SoapException.ClientFaultCode)
            Return oCourse
        End Function

        ' Adds a gradebook column to the course and saves the data.
        Sub AddColumn(ByVal oCourse As XmlNode, ByVal sId As String, ByVal sLabel As String, ByVal sType As String, ByVal sMaxValue As String, ByVal sAlignment As String)
            Dim c As XmlElement = oCourse.OwnerDocument.CreateElement("column")
            c.SetAttribute("id", sId) : c.SetAttribute("label", sLabel) : c.SetAttribute("type", sType)
            c.SetAttribute("maxValue", sMaxValue) : c.SetAttribute("alignment", sAlignment)
            oCourse.AppendChild(c)
            oCourse.OwnerDocument.Save(CourseDataFile())
        End Sub

        ' Replaces the member's value in the column of the course (a new value when it has none).
        Sub SetValue(ByVal oCourse As XmlNode, ByVal sMember As String, ByVal sColumn As String, ByVal sValue As String)
            Dim x As XmlElement = oCourse.SelectNodes("value").Cast(Of XmlElement).FirstOrDefault(Function(e) e.GetAttribute("member") = sMember AndAlso e.GetAttribute("column") = sColumn)
            If x Is Nothing Then
                x = CType(oCourse.AppendChild(oCourse.OwnerDocument.CreateElement("value")), XmlElement)
                x.SetAttribute("member", sMember) : x.SetAttribute("column", sColumn)
            End If
            x.InnerText = sValue
        End Sub
    End Module

    <WebService(Namespace:="http://gen.context.pdk.cms.webct.com"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTContext
        Inherits WebService
        Private Const Ns As String = "http://gen.context.pdk.cms.webct.com"

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function login(ByVal user As String, ByVal password As String, ByVal trustedMode As Integer) As <SoapElement("loginReturn")> Session
            Dim session As New Session With {.user = user, .password = password, .trustedMode = trustedMode}
            WebCTData.User(CourseData(), session)
            Return session
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getRoles(ByVal session As Session, ByVal webctId As String) As <SoapElement("getRolesReturn")> Role()
            Dim doc As XmlDocument = CourseData()
            WebCTData.User(doc, session)
            Dim oUser As XmlElement = doc.DocumentElement.SelectNodes("user").Cast(Of XmlElement).FirstOrDefault(Function(u) u.GetAttribute("id") = webctId)
            If oUser Is Nothing Then Return New Role() {}
            Return oUser.SelectNodes("role").Cast(Of XmlElement).Select(Function(r) New Role With {.courseId = r.GetAttribute("course"), .roleLabel = r.GetAttribute("label")}).ToArray()
        End Function
    End Class

    <WebService(Namespace:=GradebookService.Ns), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTGradebook
        Inherits WebService
        Private Const Ns As String = GradebookService.Ns

        Private Shared Function NewSubject(ByVal m As XmlElement) As Subject
            Return New Subject With {.webctID = m.GetAttribute("id"), .firstName = m.GetAttribute("first"), .lastName = m.GetAttribute("last")}
        End Function

        Private Shared Function NewColumn(ByVal c As XmlElement) As Column
            Return New Column With {.columnId = c.GetAttribute("id"), .label = c.GetAttribute("label"), .type = c.GetAttribute("type"), .maxValue = CInt(Val(c.GetAttribute("maxValue"))), .alignment = c.GetAttribute("alignment")}
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionWebctIds(ByVal session As Session, ByVal courseId As String) As <SoapElement("getSectionWebctIdsReturn")> String()
            Return Course(CourseData(), session, courseId).SelectNodes("section").Cast(Of XmlElement).Select(Function(s) s.GetAttribute("id")).ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberDescriptions(ByVal session As Session, ByVal courseId As String, ByVal sectionIds() As String) As <SoapElement("getMemberDescriptionsReturn")> Subject()
            Return Course(CourseData(), session, courseId).SelectNodes("member").Cast(Of XmlElement).Select(AddressOf NewSubject).ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberDescription(ByVal session As Session, ByVal courseId As String, ByVal webctId As String) As <SoapElement("getMemberDescriptionReturn")> Subject
            Dim m As XmlElement = Course(CourseData(), session, courseId).SelectNodes("member").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("id") = webctId)
            Return If(m Is Nothing, Nothing, NewSubject(m))
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getDefaultColumn(ByVal session As Session, ByVal courseId As String, ByVal label As String, ByVal type As String) As <SoapElement("getDefaultColumnReturn")> Column
            Course(CourseData(), session, courseId)
            Return New Column With {.label = label, .type = type, .alignment = "L"}
        End Function

        ' The column gets the next free id and is saved.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function createColumn(ByVal session As Session, ByVal courseId As String, ByVal column As Column) As <SoapElement("createColumnReturn")> Column
            Dim doc As XmlDocument = CourseData()
            Dim oCourse As XmlElement = Course(doc, session, courseId)
            column.columnId = courseId & "-" & (oCourse.SelectNodes("column").Count + 1)
            AddColumn(oCourse, column.columnId, column.label, column.type, column.maxValue.ToString(), column.alignment)
            Return column
        End Function

        ' Each value replaces the member's value in its column.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Sub setMemberValues(ByVal session As Session, ByVal courseId As String, ByVal values() As MemberAttrValue)
            Dim doc As XmlDocument = CourseData()
            Dim oCourse As XmlElement = Course(doc, session, courseId)
            For Each v As MemberAttrValue In values
                If oCourse.SelectNodes("member").Cast(Of XmlElement).All(Function(m) m.GetAttribute("id") <> v.webctID) Then Throw New SoapException("No member " & v.webctID, SoapException.ClientFaultCode)
                SetValue(oCourse, v.webctID, v.columnID, v.value)
            Next
            doc.Save(CourseDataFile())
        End Sub

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionColumns(ByVal session As Session, ByVal courseId As String) As <SoapElement("getSectionColumnsReturn")> Column()
            Return Course(CourseData(), session, courseId).SelectNodes("column").Cast(Of XmlElement).Select(AddressOf NewColumn).ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionColumn(ByVal session As Session, ByVal courseId As String, ByVal columnId As String) As <SoapElement("getSectionColumnReturn")> Column
            Dim c As XmlElement = Course(CourseData(), session, courseId).SelectNodes("column").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("id") = columnId)
            Return If(c Is Nothing, Nothing, NewColumn(c))
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberAttrValues(ByVal session As Session, ByVal courseId As String, ByVal sectionIds() As String, ByVal columnId As String) As <SoapElement("getMemberAttrValuesReturn")> MemberAttrValue()
            Return Course(CourseData(), session, courseId).SelectNodes("value").Cast(Of XmlElement).Where(Function(v) v.GetAttribute("column") = columnId).Select(Function(v) New MemberAttrValue With {.webctID = v.GetAttribute("member"), .columnID = columnId, .value = v.InnerText}).ToArray()
        End Function
    End Class
End Namespace
