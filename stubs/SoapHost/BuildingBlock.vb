' Stand-in for the course server's building-block service (bbtp, RPC/encoded in namespace
' urn:bbtp, reached at any path ending in /bbtp). Institutions with their users, courses and
' members come from a data file of its own (the environment variable BBTP_DATA_FILE, else
' bbtp-data.xml beside the host). Every answer is a string of XML, as the wizard reads it. What
' exportGrades is sent is kept as a file in the folder BBTP_EXPORT_DIR (else exports/ beside the
' host).
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

Namespace SoapHost
    <WebService(Namespace:="urn:bbtp"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)>
    Public Class Bbtp
        Inherits WebService

        Private Function Institution(ByVal sName As String) As XmlElement
            Dim doc As XmlDocument = SiteXml("BBTP_DATA_FILE", "bbtp-data.xml")
            If sName Is Nothing Then Return doc.DocumentElement
            Return doc.DocumentElement.SelectNodes("institution").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("name") = sName)
        End Function

        Private Shared Function Element(ByVal sName As String, ByVal sText As String, ParamArray sAttributes() As String) As XElement
            Dim x As New XElement(sName, sText)
            For i As Integer = 0 To sAttributes.Length - 1 Step 2
                x.SetAttributeValue(sAttributes(i), sAttributes(i + 1))
            Next
            Return x
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>
        Public Function getInstitutionsList(ByVal in0 As String) As <SoapElement("getInstitutionsListReturn")> String
            Return New XElement("Institutions", Institution(Nothing).SelectNodes("institution").Cast(Of XmlElement).Select(Function(x) Element("Institution", x.GetAttribute("name")))).ToString()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>
        Public Function validateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String) As <SoapElement("validateUserReturn")> String
            Dim oInst As XmlElement = Institution(in1)
            Dim bValid As Boolean = oInst IsNot Nothing AndAlso oInst.SelectNodes("user").Cast(Of XmlElement).Any(Function(u) u.GetAttribute("id") = in2 AndAlso u.HasAttribute("password") AndAlso u.GetAttribute("password") = in3)
            Return New XElement("Result", Element("ValidUser", If(bValid, "TRUE", "FALSE"))).ToString()
        End Function

        ' The courses of the user, with the user's role in each.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>
        Public Function getCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <SoapElement("getCourseListReturn")> String
            Dim oCourses As New XElement("Courses")
            Dim oInst As XmlElement = Institution(in1)
            If oInst IsNot Nothing Then
                For Each c As XmlElement In oInst.SelectNodes("course")
                    For Each m As XmlElement In c.SelectNodes("member").Cast(Of XmlElement).Where(Function(x) x.GetAttribute("user") = in2)
                        oCourses.Add(Element("Course", c.GetAttribute("name"), "batch_uid", c.GetAttribute("batch_uid"), "role", m.GetAttribute("role")))
                    Next
                Next
            End If
            Return oCourses.ToString()
        End Function

        ' The members of the courses named, each user once with all of those courses.
        <WebMethod(), SoapRpcMethod("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>
        Public Function importParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String) As <SoapElement("importParticipantListReturn")> String
            Dim oUsers As New XElement("Users")
            Dim oInst As XmlElement = Institution(in1)
            If oInst Is Nothing Then Return oUsers.ToString()
            Dim lCourses As List(Of XmlElement) = oInst.SelectNodes("course").Cast(Of XmlElement).Where(Function(c) in3.Contains(c.GetAttribute("name"))).ToList()
            For Each u As XmlElement In oInst.SelectNodes("user")
                Dim lIn = lCourses.SelectMany(Function(c) c.SelectNodes("member").Cast(Of XmlElement).Where(Function(m) m.GetAttribute("user") = u.GetAttribute("id")).Select(Function(m) Element("BB_COURSE", c.GetAttribute("name"), "role", m.GetAttribute("role"), "batch_uid", c.GetAttribute("batch_uid")))).ToList()
                If lIn.Count = 0 Then Continue For
                oUsers.Add(New XElement("BB_User", Element("FIRST_NAME", u.GetAttribute("first")), Element("LAST_NAME", u.GetAttribute("last")), Element("DEVICE_ID", u.GetAttribute("device")), Element("BB_USER_ID", u.GetAttribute("id")), lIn))
            Next
            Return oUsers.ToString()
        End Function

        <WebMethod(), SoapRpcMethod("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")>
        Public Function exportGrades(ByVal in0 As String) As <SoapElement("exportGradesReturn")> String
            Dim sFolder As String = SitePath("BBTP_EXPORT_DIR", "exports")
            IO.Directory.CreateDirectory(sFolder)
            IO.File.WriteAllText(IO.Path.Combine(sFolder, "export-" & DateTime.Now.Ticks & ".xml"), in0)
            Return "OK"
        End Function
    End Class
End Namespace
