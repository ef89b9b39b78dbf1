' Stand-in for the course server's learning-context services that 001 calls (RPC encoded, at
' /webct/axis/Context, /GradeBook, /Calendar and /Mail), on 001's own proxy types so that the XML
' agrees. It answers from the same data file as WebCT.vb: institutions and course sections are the
' learning contexts, a section's students are the members of its course, calendar entries carry
' the device IDs, and the gradebook columns and values it writes are those 002 reads. A member's
' ID is its section's ID times 1000 plus its place in the course. Mails are kept in the data file
' as <mail> elements, marked delivered when deliverMail is called. A ticket comes from login with
' a user and password of the data file; any other is a fault.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization
Imports WebCTAVWiz

Namespace SoapHost
    Friend Module WebCTAVData
        ' The user of each ticket handed out by login.
        ReadOnly Tickets As New ConcurrentDictionary(Of String, String)

        Function NewTicket(ByVal sUser As String) As String
            Dim sTicket As String = Guid.NewGuid().ToString()
            Tickets(sTicket) = sUser
            Return sTicket
        End Function

        Function SessionUser(ByVal doc As XmlDocument, ByVal session As SessionVO) As XmlElement
            Dim sUser As String = Nothing
            If session Is Nothing OrElse session.ticket Is Nothing OrElse Not Tickets.TryGetValue(session.ticket, sUser) Then Throw New SoapException("Invalid session.", SoapException.ClientFaultCode)
            Return CType(doc.DocumentElement.SelectSingleNode("user[@id='" & sUser & "']"), XmlElement)
        End Function

        ' The section with this learning-context ID in one of the session user's courses.
        Function Section(ByVal doc As XmlDocument, ByVal session As SessionVO, ByVal lc As Long) As XmlElement
            Dim oUser As XmlElement = SessionUser(doc, session)
            For Each oRole As XmlElement In oUser.SelectNodes("role")
                Dim s As XmlElement = CType(doc.DocumentElement.SelectSingleNode("course[@id='" & oRole.GetAttribute("course") & "']/section[@lc='" & lc & "']"), XmlElement)
                If s IsNot Nothing Then Return s
            Next
            Throw New SoapException("No section " & lc, SoapException.ClientFaultCode)
        End Function

        Function Members(ByVal oSection As XmlElement) As List(Of XmlElement)
            Return oSection.ParentNode.SelectNodes("member").Cast(Of XmlElement).ToList()
        End Function

        Function Member(ByVal doc As XmlDocument, ByVal session As SessionVO, ByVal memberId As Long) As XmlElement
            Dim oMembers As List(Of XmlElement) = Members(Section(doc, session, memberId \ 1000))
            Dim i As Integer = CInt(memberId Mod 1000) - 1
            If i < 0 OrElse i >= oMembers.Count Then Throw New SoapException("No member " & memberId, SoapException.ClientFaultCode)
            Return oMembers(i)
        End Function
    End Module

    <WebService(Namespace:=ContextWebService.Ns), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTAVContext
        Inherits WebService
        Private Const Ns As String = ContextWebService.Ns

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getLearningContextList() As <SoapElement("getLearningContextListReturn")> LearningCtxtVO()
            Return CourseData().DocumentElement.SelectNodes("institution").Cast(Of XmlElement).Select(Function(i) New LearningCtxtVO With {.name = i.GetAttribute("name"), .label = "Institution", .ifsID = CLng(i.GetAttribute("ifs")), .glcID = CLng(i.GetAttribute("lc"))}).ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function login(ByVal user As String, ByVal password As String, ByVal glcID As Long) As <SoapElement("loginReturn")> SessionVO
            Dim doc As XmlDocument = CourseData()
            WebCTData.User(doc, New WCTLink.Session With {.user = user, .password = password})
            If doc.DocumentElement.SelectSingleNode("institution[@lc='" & glcID & "']") Is Nothing Then Throw New SoapException("No institution " & glcID, SoapException.ClientFaultCode)
            Return New SessionVO With {.ticket = NewTicket(user), .subject = New SubjectVO With {.webctID = user}}
        End Function

        ' The institutions and the sections of the user's courses.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getLearningContextIDs(ByVal session As SessionVO) As <SoapElement("getLearningContextIDsReturn")> Long()
            Dim doc As XmlDocument = CourseData()
            Dim oIDs As List(Of Long) = doc.DocumentElement.SelectNodes("institution").Cast(Of XmlElement).Select(Function(i) CLng(i.GetAttribute("lc"))).ToList()
            For Each oRole As XmlElement In SessionUser(doc, session).SelectNodes("role")
                oIDs.AddRange(doc.DocumentElement.SelectNodes("course[@id='" & oRole.GetAttribute("course") & "']/section[@lc]").Cast(Of XmlElement).Select(Function(s) CLng(s.GetAttribute("lc"))))
            Next
            Return oIDs.ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getLearningContext(ByVal session As SessionVO, ByVal id As Long) As <SoapElement("getLearningContextReturn")> LearningCtxtVO
            Dim doc As XmlDocument = CourseData()
            SessionUser(doc, session)
            Dim i As XmlElement = CType(doc.DocumentElement.SelectSingleNode("institution[@lc='" & id & "']"), XmlElement)
            If i IsNot Nothing Then Return New LearningCtxtVO With {.name = i.GetAttribute("name"), .label = "Institution", .ifsID = CLng(i.GetAttribute("ifs")), .glcID = id}
            Dim s As XmlElement = Section(doc, session, id)
            Return New LearningCtxtVO With {.name = s.GetAttribute("name"), .label = "Section", .glcID = id}
        End Function
    End Class

    <WebService(Namespace:=GradeBookWebService.Ns), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTAVGradeBook
        Inherits WebService
        Private Const Ns As String = GradeBookWebService.Ns

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getSectionStudentIDs(ByVal session As SessionVO, ByVal sectionId As Long) As <SoapElement("getSectionStudentIDsReturn")> Long()
            Return Enumerable.Range(1, Members(Section(CourseData(), session, sectionId)).Count).Select(Function(i) sectionId * 1000 + i).ToArray()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMemberDescriptions(ByVal session As SessionVO, ByVal memberIds() As Long) As <SoapElement("getMemberDescriptionsReturn")> SubjectVO()
            Dim doc As XmlDocument = CourseData()
            Return memberIds.Select(Function(id) Member(doc, session, id)).Select(Function(m) New SubjectVO With {.webctID = m.GetAttribute("id"), .firstName = m.GetAttribute("first"), .lastName = m.GetAttribute("last"), .personID = CLng(m.GetAttribute("person"))}).ToArray()
        End Function

        ' The column gets a numeric id of its own and is saved in the section's course.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function createColumn(ByVal session As SessionVO, ByVal sectionId As Long, ByVal column As SectionColumnVO) As <SoapElement("createColumnReturn")> SectionColumnVO
            Dim doc As XmlDocument = CourseData()
            Dim oCourse As XmlNode = Section(doc, session, sectionId).ParentNode
            column.id = sectionId * 100 + oCourse.SelectNodes("column").Count + 1
            AddColumn(oCourse, column.id.ToString(), column.label, column.type, column.maxValue.ToString(CultureInfo.InvariantCulture), column.alignment.ToString())
            Return column
        End Function

        ' Each value replaces the member's value in its column.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Sub setMemberValues(ByVal session As SessionVO, ByVal sectionId As Long, ByVal values() As MemberAttrValueVO)
            Dim doc As XmlDocument = CourseData()
            Dim oCourse As XmlNode = Section(doc, session, sectionId).ParentNode
            For Each v As MemberAttrValueVO In values
                If v.memberId \ 1000 <> sectionId Then Throw New SoapException("No member " & v.memberId & " in section " & sectionId, SoapException.ClientFaultCode)
                Dim sMember As String = Member(doc, session, v.memberId).GetAttribute("id")
                If oCourse.SelectSingleNode("column[@id='" & v.sectionColumnId & "']") Is Nothing Then Throw New SoapException("No column " & v.sectionColumnId, SoapException.ClientFaultCode)
                SetValue(oCourse, sMember, v.sectionColumnId.ToString(), v.value)
            Next
            doc.Save(CourseDataFile())
        End Sub
    End Class

    <WebService(Namespace:=CalendarWebService.Ns), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTAVCalendar
        Inherits WebService
        Private Const Ns As String = CalendarWebService.Ns

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getEntriesForUser(ByVal session As SessionVO, ByVal personID As Long) As <SoapElement("getEntriesForUserReturn")> CalendarEntryVO()
            Dim doc As XmlDocument = CourseData()
            SessionUser(doc, session)
            Return doc.DocumentElement.SelectNodes("entry[@person='" & personID & "']").Cast(Of XmlElement).Select(Function(e) New CalendarEntryVO With {.summary = e.GetAttribute("summary"), .detail = e.GetAttribute("detail"), .startDateTime = Date.Parse(e.GetAttribute("start"), CultureInfo.InvariantCulture), .endDateTime = Date.Parse(e.GetAttribute("end"), CultureInfo.InvariantCulture)}).ToArray()
        End Function
    End Class

    <WebService(Namespace:=MailWebService.Ns), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class WebCTAVMail
        Inherits WebService
        Private Const Ns As String = MailWebService.Ns

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function getMembers(ByVal session As SessionVO, ByVal learningContextId As Long) As <SoapElement("getMembersReturn")> PersonData()
            Return Members(Section(CourseData(), session, learningContextId)).Select(Function(m) New PersonData With {.userName = m.GetAttribute("id")}).ToArray()
        End Function

        ' One kept message per target, all under the receipt returned.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Function create(ByVal session As SessionVO, ByVal message As MailMessage, ByVal targets() As MessageTarget, ByVal attachments() As String) As <SoapElement("createReturn")> MessageData
            Dim doc As XmlDocument = CourseData()
            Dim sFrom As String = SessionUser(doc, session).GetAttribute("id")
            Dim lReceipt As Long = doc.DocumentElement.SelectNodes("mail").Count + 1
            For Each t As MessageTarget In targets
                Dim m As XmlElement = CType(doc.DocumentElement.AppendChild(doc.CreateElement("mail")), XmlElement)
                m.SetAttribute("receipt", lReceipt.ToString()) : m.SetAttribute("from", sFrom) : m.SetAttribute("to", t.name) : m.SetAttribute("visibility", t.visibility)
                m.SetAttribute("context", message.learningContextId.ToString()) : m.SetAttribute("subject", message.subject) : m.SetAttribute("format", message.format)
                m.InnerText = message.content
            Next
            doc.Save(CourseDataFile())
            Return New MessageData With {.receipt = New MessageReceipt With {.receiptId = lReceipt}}
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:=Ns, ResponseNamespace:=Ns)>
        Public Sub deliverMail(ByVal session As SessionVO, ByVal learningContextId As Long, ByVal receiptId As Long)
            Dim doc As XmlDocument = CourseData()
            Section(doc, session, learningContextId)
            Dim oMails As XmlNodeList = doc.DocumentElement.SelectNodes("mail[@receipt='" & receiptId & "' and @context='" & learningContextId & "']")
            If oMails.Count = 0 Then Throw New SoapException("No message " & receiptId, SoapException.ClientFaultCode)
            For Each m As XmlElement In oMails
                m.SetAttribute("delivered", "true")
            Next
            doc.Save(CourseDataFile())
        End Sub
    End Class
End Namespace
