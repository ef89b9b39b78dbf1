' Stand-in for the course server's .NET web services (/BlackboardWebServices/User-, Course- and
' CourseMembershipWebService.asmx), built on the types of 004's proxies so that the XML agrees.
' Users, courses and their members come from a data file of its own (the environment variable
' BB_DATA_FILE, else bb-data.xml beside the host); a user's attributes fill the User properties
' of the same names. Every call but GetMD5Hash carries the BbAuthentication header: its user must
' be in the data with its password hashed by GetMD5Hash, or the call is a fault.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports BlackboardWiz

Namespace SoapHost
    Friend Module BlackboardData
        Function Data() As XmlDocument
            Return SiteXml("BB_DATA_FILE", "bb-data.xml")
        End Function

        Function MD5Hash(ByVal sText As String) As String
            Using oMD5 As MD5 = MD5.Create()
                Return String.Concat(oMD5.ComputeHash(Encoding.UTF8.GetBytes(sText)).Select(Function(b) b.ToString("X2")))
            End Using
        End Function

        ' The data, once the login is checked against it.
        Function CheckLogin(ByVal sUser As String, ByVal sHash As String) As XmlElement
            Dim oData As XmlElement = Data().DocumentElement
            For Each oUser As XmlElement In oData.SelectNodes("user")
                If sUser IsNot Nothing AndAlso oUser.GetAttribute("BatchUid") = sUser AndAlso oUser.HasAttribute("password") AndAlso MD5Hash(oUser.GetAttribute("password")) = sHash Then Return oData
            Next
            Throw New SoapException("Authentication failed.", SoapException.ClientFaultCode)
        End Function

        Function NewUser(ByVal oUser As XmlElement) As UserWS2.User
            Dim u As New UserWS2.User With {.Id = New UserWS2.BbId With {.Key = CInt(oUser.GetAttribute("id"))}}
            For Each a As XmlAttribute In oUser.Attributes
                Dim p As Reflection.PropertyInfo = GetType(UserWS2.User).GetProperty(a.Name)
                If p Is Nothing Then Continue For
                If p.PropertyType Is GetType(String) Then p.SetValue(u, a.Value)
                If p.PropertyType.IsEnum Then p.SetValue(u, [Enum].Parse(p.PropertyType, a.Value))
            Next
            Return u
        End Function
    End Module

    <WebService(Namespace:="http://www.blackboard.com/DotNet/BBWS")>
    Public Class BbUserWS
        Inherits WebService
        Public BbAuthenticationValue As UserWS2.BbAuthentication

        <WebMethod()>
        Public Function GetMD5Hash(ByVal ip As String) As String
            Return MD5Hash(ip)
        End Function

        <WebMethod(), SoapHeader("BbAuthenticationValue")>
        Public Function LoadByExternalUserKey(ByVal batch_uid As String) As UserWS2.User
            Dim oData As XmlElement = CheckLogin(BbAuthenticationValue?.bbUser, BbAuthenticationValue?.bbPassword)
            Dim oUser As XmlElement = oData.SelectNodes("user").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("BatchUid") = batch_uid)
            Return If(oUser Is Nothing, Nothing, NewUser(oUser))
        End Function

        <WebMethod(), SoapHeader("BbAuthenticationValue")>
        Public Function LoadById(ByVal id As Integer) As UserWS2.User
            Dim oData As XmlElement = CheckLogin(BbAuthenticationValue?.bbUser, BbAuthenticationValue?.bbPassword)
            Dim oUser As XmlElement = oData.SelectNodes("user").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("id") = id.ToString())
            Return If(oUser Is Nothing, Nothing, NewUser(oUser))
        End Function
    End Class

    <WebService(Namespace:="http://www.blackboard.com/DotNet/WS")>
    Public Class BbCourseWS
        Inherits WebService
        Public BbAuthenticationValue As CourseWS1.BbAuthentication

        ' The courses whose batch UID is the template's.
        <WebMethod(), SoapHeader("BbAuthenticationValue")>
        Public Function LoadByCourseTemplate(ByVal c As CourseWS1.AdminCourse) As CourseWS1.Course()
            Dim oData As XmlElement = CheckLogin(BbAuthenticationValue?.bbUser, BbAuthenticationValue?.bbPassword)
            Return oData.SelectNodes("course").Cast(Of XmlElement).Where(Function(x) x.GetAttribute("BatchUid") = c.BatchUid).Select(Function(x) New CourseWS1.Course With {.BatchUid = x.GetAttribute("BatchUid"), .CourseId = x.GetAttribute("BatchUid"), .Id = New CourseWS1.BbId With {.Key = CInt(x.GetAttribute("id"))}}).ToArray()
        End Function
    End Class

    <WebService(Namespace:="http://www.blackboard.com/DotNet/WS")>
    Public Class BbCourseMembershipWS
        Inherits WebService
        Public BbAuthenticationValue As CourseMembershipWS1.BbAuthentication

        ' The members of the template's course (by its key).
        <WebMethod(), SoapHeader("BbAuthenticationValue")>
        Public Function LoadByTemplate(ByVal cm As CourseMembershipWS1.Membership) As CourseMembershipWS1.CourseMembership()
            Dim oData As XmlElement = CheckLogin(BbAuthenticationValue?.bbUser, BbAuthenticationValue?.bbPassword)
            Dim oCourse As XmlElement = oData.SelectNodes("course").Cast(Of XmlElement).FirstOrDefault(Function(x) x.GetAttribute("id") = cm.CourseId.Key.ToString())
            If oCourse Is Nothing Then Return New CourseMembershipWS1.CourseMembership() {}
            Return oCourse.SelectNodes("member").Cast(Of XmlElement).Select(Function(x) New CourseMembershipWS1.CourseMembership With {.CourseId = cm.CourseId, .UserId = New CourseMembershipWS1.BbId With {.Key = CInt(x.GetAttribute("user"))}}).ToArray()
        End Function
    End Class
End Namespace
