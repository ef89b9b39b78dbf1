' The client of the Enterprise Manager server (<server>/tplicman.asmx): a SOAP client that logs a
' teacher in, lists the teacher's classes and their rosters, and sends or verifies the device IDs
' to be licensed. The teacher's user name and password travel in a SOAP header.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.LicenseManager

    <XmlType([Namespace]:="urn:tplicman")>
    Public Class FacultyClass
        Public m_ClassCode As String
        Public m_ClassName As String
    End Class

    <XmlType([Namespace]:="urn:tplicman"), XmlRoot([Namespace]:="urn:tplicman", IsNullable:=False)>
    Public Class LMCredentials
        Inherits SoapHeader
        Public UserName As String
        Public Password As String
    End Class

    <WebServiceBinding(Name:="TPLicManSoap", [Namespace]:="urn:tplicman")>
    Public Class LMWebService
        Inherits SoapHttpClientProtocol

        Private m_oLogin As LMCredentials
        ' The credentials header of the calls: sent once the client credentials are switched on.
        Public LoginHeader As LMCredentials

        Public Property UseClientCredentials As Boolean
            Get
                Return Not LoginHeader Is Nothing
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    LoginHeader = m_oLogin
                Else
                    LoginHeader = Nothing
                End If
            End Set
        End Property

        ' Points the client at the server and logs the teacher in; False when the server refuses
        ' the user or password or can't be reached.
        Public Function ConnectionSettings(ByVal UserName As String, ByVal Password As String, ByVal ServerUrl As String) As Boolean
            Url = ServerUrl
            m_oLogin = New LMCredentials
            m_oLogin.UserName = UserName
            m_oLogin.Password = Password
            Dim oBefore As LMCredentials = LoginHeader
            LoginHeader = m_oLogin
            Try
                GetFacultyClasses()
                Return True
            Catch ex As Exception
                Return False
            Finally
                LoginHeader = oBefore
            End Try
        End Function

        <SoapHeader("LoginHeader"), SoapDocumentMethod("urn:tplicman/GetFacultyClasses", RequestNamespace:="urn:tplicman", ResponseNamespace:="urn:tplicman")>
        Public Function GetFacultyClasses() As FacultyClass()
            Return CType(Invoke("GetFacultyClasses", New Object() {})(0), FacultyClass())
        End Function

        <SoapHeader("LoginHeader"), SoapDocumentMethod("urn:tplicman/GetRoster", RequestNamespace:="urn:tplicman", ResponseNamespace:="urn:tplicman")>
        Public Function GetRoster(ByVal classCode As String) As String
            Return CStr(Invoke("GetRoster", New Object() {classCode})(0))
        End Function

        <SoapHeader("LoginHeader"), SoapDocumentMethod("urn:tplicman/SendDeviceIDs", RequestNamespace:="urn:tplicman", ResponseNamespace:="urn:tplicman")>
        Public Function SendDeviceIDs(ByVal ids() As String, ByVal classCode As String) As Boolean
            Return CBool(Invoke("SendDeviceIDs", New Object() {ids, classCode})(0))
        End Function

        <SoapHeader("LoginHeader"), SoapDocumentMethod("urn:tplicman/VerifyDeviceIDs", RequestNamespace:="urn:tplicman", ResponseNamespace:="urn:tplicman")>
        Public Function VerifyDeviceIDs(ByVal ids() As String) As String()
            Return CType(Invoke("VerifyDeviceIDs", New Object() {ids})(0), String())
        End Function
    End Class
End Namespace
