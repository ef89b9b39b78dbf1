' Stand-in for the Enterprise Manager server (tplicman.asmx). It keeps faculty, classes and
' rosters in a data file of its own (the environment variable EM_DATA_FILE, else em-data.xml
' beside the host), checks the user and password that the client sends in its credentials
' header, and answers the classes and rosters of that teacher. As the server that licenses
' devices it always refuses.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace SoapHost
    Public Class LMCredentials
        Inherits SoapHeader
        Public UserName As String
        Public Password As String
    End Class

    Public Class FacultyClass
        Public m_ClassCode As String
        Public m_ClassName As String
    End Class

    <WebService(Namespace:="urn:tplicman")>
    Public Class TPLicMan
        Inherits WebService
        Public Credentials As LMCredentials

        ' The classes of the teacher in the credentials; a wrong user or password is a fault.
        Private Function Teacher() As XmlElement
            Dim doc As XmlDocument = SiteXml("EM_DATA_FILE", "em-data.xml")
            For Each oFaculty As XmlElement In doc.DocumentElement.SelectNodes("faculty")
                If Credentials IsNot Nothing AndAlso oFaculty.GetAttribute("user") = Credentials.UserName AndAlso oFaculty.GetAttribute("password") = Credentials.Password Then Return oFaculty
            Next
            Throw New SoapException("Unknown user or wrong password.", SoapException.ClientFaultCode)
        End Function

        <WebMethod(), SoapHeader("Credentials")>
        Public Function GetFacultyClasses() As FacultyClass()
            Return Teacher().SelectNodes("class").Cast(Of XmlElement).Select(Function(c) New FacultyClass With {.m_ClassCode = c.GetAttribute("code"), .m_ClassName = c.GetAttribute("name")}).ToArray()
        End Function

        ' The roster of a class: <r><p><Device/><LastName/><FirstName/></p>...</r>.
        <WebMethod(), SoapHeader("Credentials")>
        Public Function GetRoster(ByVal classCode As String) As String
            Dim oClass As XmlElement = CType(Teacher().SelectSingleNode("class[@code='" & classCode.Replace("'", "") & "']"), XmlElement)
            Return "<r>" & If(oClass Is Nothing, "", oClass.InnerXml) & "</r>"
        End Function

        <WebMethod(), SoapHeader("Credentials")>
        Public Function SendDeviceIDs(ByVal ids() As String, ByVal classCode As String) As Boolean
            Return False
        End Function

        ' Every device ID comes back as unlicensed.
        <WebMethod(), SoapHeader("Credentials")>
        Public Function VerifyDeviceIDs(ByVal ids() As String) As String()
            Return If(ids, New String() {})
        End Function
    End Class
End Namespace
