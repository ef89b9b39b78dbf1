Imports System
Imports System.Web.Services
Imports System.Xml.Serialization
Imports BbWebSvcs.WebCT

''' <summary>
''' Reads device IDs back out of a WebCT course gradebook after a designer signs in. LogIn stores
''' the host, port, SSL choice and session in fields and checks the user's roles for DESIGNER.
''' ImportData then rebuilds the Gradebook address from those fields, finds the KeyPadID column and
''' returns every member's value as flat comma-separated text, so LogIn must succeed first.
''' </summary>
Public Class WCTImports

    Private baseURL As String = ""
    Private contextURL As String = ""
    Private gradeURL As String = ""
    Private particList As String = ""
    Private roles() As Role
    Private userSession As Session
    Private hst As String
    Private prt As String
    Private accessRights As Boolean = False
    Private useSSL As Boolean


    ' Start Login
    <WebMethod()> _
    Public Function LogIn(usingSSL As Boolean, host As String, port As String, uName As String, pass As String) As String
        Dim eval As String = ""
        Dim designerid As String
        Dim ctxtSvc As New ContextService()
        Dim retVal As String

        hst = host
        prt = port
        useSSL = usingSSL
        accessRights = False

        If host.Equals("") Then
            Return "@&%InvalidSrv"
        End If
        If port.Equals("") Then
            ' An empty port becomes 8900 and is stored in prt, so ImportData rebuilds the address
            ' with the same default.
            port = "8900"
            prt = port
        End If


        baseURL = host + ":" + port + "/webct/axis/services"

        ' A host that already contains "http" keeps its scheme; otherwise usingSSL chooses https
        ' or http.
        If baseURL.IndexOf("http") < 0 Then
            If usingSSL Then
                baseURL = "https://" + baseURL
            Else
                baseURL = "http://" + baseURL
            End If
        End If


        contextURL = baseURL + "/Context"
        userSession = New Session()

        Try
            ctxtSvc = New ContextService(contextURL)
            userSession = ctxtSvc.login(uName, pass, 0)
            roles = ctxtSvc.getRoles(userSession, uName)

            Dim i As Integer = 0
            designerid = ""
            ' Designer role IDs are joined with trailing semicolons, such as "12;34;", and the
            ' context service is disposed before the result is chosen.
            For i = 0 To roles.GetLength(0) - 1
                If (roles(i).getRole().Equals("DESIGNER")) Then
                    designerid = roles(i).getID()
                    eval = eval + designerid + ";"
                    accessRights = True
                End If
            Next
            ctxtSvc.Dispose()
            If (accessRights = True) Then
                retVal = eval
            Else
                retVal = "@&%MustBeDesignerImport"
            End If
        Catch ex As Exception
            Return "@&%InvalidUserPwd"
        End Try


        Return retVal

    End Function
    ' End Login


    ' Start ImportData
    <WebMethod()> _
    Public Function ImportData(courseId As String) As String
        ' particList is cleared on each call so text from an earlier import is not carried into
        ' this one.
        particList = ""
        baseURL = hst + ":" + prt + "/webct/axis/services"

        If baseURL.IndexOf("http") < 0 Then
            If useSSL Then
                baseURL = "https://" + baseURL
            Else
                baseURL = "http://" + baseURL
            End If
        End If
        gradeURL = baseURL + "/Gradebook"

        Dim gradeSvc As GradebookService
        Dim sectionId() As String
        Dim subjects() As Subject
        Dim j As Integer
        Dim checkColumns() As Column
        Dim colmId As String
        Dim resultList() As MemberAttrValue
        Dim returnLine As String
        Dim studentDescriptor As Subject
        Dim studentValue As ColumnValue
        Dim studentWebCTId As String

        gradeSvc = New GradebookService(gradeURL)
        ' There is no Catch, so any service error reaches the caller once Finally has disposed
        ' gradeSvc.
        Try
            sectionId = gradeSvc.getSectionWebctIds(userSession, courseId)
            subjects = gradeSvc.getMemberDescriptions(userSession, courseId, sectionId)
            checkColumns = gradeSvc.getSectionColumns(userSession, courseId)
            colmId = ""

            ' The first column labelled KeyPadID is used.
            For j = 0 To checkColumns.Length - 1
                If checkColumns(j).getLabel() = "KeyPadID" Then
                    colmId = checkColumns(j).getColumnId()
                    Exit For
                End If
            Next

            ' Without a KeyPadID column there are no device IDs to read.
            If colmId = "" Then Return particList
            resultList = gradeSvc.getMemberAttrValues(userSession, courseId, sectionId, colmId)
            j = 0
            ' Each row costs one more getMemberDescription call to resolve the name, and every row
            ' ends with a comma, so two members give "Lee,Ann,A1,Ray,Bob,B2,".
            For j = 0 To resultList.Length - 1
                studentValue = New ColumnValue()
                studentValue.columnId = resultList(j).getColumnId()
                studentValue.value = resultList(j).getValue()
                studentWebCTId = resultList(j).getWebCTID()
                studentDescriptor = gradeSvc.getMemberDescription(userSession, courseId, studentWebCTId)
                returnLine = studentDescriptor.getLastName() + "," + studentDescriptor.getFirstName() + "," + studentValue.getValue()
                particList = particList + returnLine + ","
            Next
        Finally
            gradeSvc.Dispose()
        End Try

        Return particList
    End Function
    ' End ImportData


End Class
