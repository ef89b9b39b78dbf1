Imports System
Imports System.Web.Services
Imports System.Xml.Serialization
Imports BbWebSvcs.WebCT

''' <summary>
''' Lets a caller sign in to a WebCT server and then write gradebook data into a course through its
''' Context and Gradebook web services. LogIn stores the host, port, SSL choice and returned session
''' in fields, and ExportData and UploadList rebuild the service address from those fields and reuse
''' that session, so LogIn has to succeed first. ExportData creates a new numeric column and fills
''' it from a "first,last,value\" list. UploadList finds an existing KeyPadID column and fills it
''' from a "last,first,id\" list. Failures come back as code strings starting with "@&amp;%", and
''' success as "ExportSuccess".
''' </summary>
Public Class WCTExports

    Private baseURL As String = ""
    Private contextURL As String = ""
    Private gradeURL As String = ""
    Private particList As String = ""
    Private roles() As Role
    ''' <summary>
    ''' Session returned by the Context login and passed to every Gradebook call in ExportData and
    ''' UploadList.
    ''' </summary>
    Private userSession As Session
    Private hst As String
    Private prt As String
    Private accessRights As Boolean = False
    Private useSSL As Boolean


    ' Start Login
    <WebMethod()> _
    Public Function LogIn(usingSSL As String, host As String, port As String, uName As String, pass As String) As String
        Dim eval As String = ""
        Dim designerid As String
        Dim ctxtSvc As New ContextService()
        Dim retVal As String

        ' The raw host and port are kept before any checks so the later methods can rebuild the
        ' same service address.
        hst = host
        prt = port
        useSSL = CBool(usingSSL)
        accessRights = False

        If host.Equals("") Then
            Return "@&%InvalidSrv"
        End If

        If port.Equals("") Then
            ' An empty port falls back to 8900, and prt is updated as well so later calls use the
            ' same default.
            port = "8900"
            prt = port
        End If

        baseURL = host + ":" + port + "/webct/axis/services"

        If baseURL.IndexOf("http") < 0 Then
            If CBool(usingSSL) Then
                baseURL = "https://" + baseURL
            Else
                baseURL = "http://" + baseURL
            End If
        End If

        contextURL = baseURL + "/Context"
        userSession = New Session()

        Try
            ctxtSvc = New ContextService(contextURL)
            ' Any exception from login, getRoles or the role loop lands in the catch and is
            ' reported as a bad user name or password.
            userSession = ctxtSvc.login(uName, pass, 0)
            roles = ctxtSvc.getRoles(userSession, uName)

            Dim i As Integer = 0
            ' Every DESIGNER role ID is appended with a trailing semicolon, so designer roles "12"
            ' and "34" return "12;34;".
            For i = 0 To roles.GetLength(0) - 1
                designerid = ""
                If (roles(i).getRole().Equals("DESIGNER")) Then
                    designerid = roles(i).getID()
                    eval = eval + designerid + ";"
                    accessRights = True
                End If
            Next
            If (accessRights = True) Then
                retVal = eval
            Else
                retVal = "@&%MustBeDesignerExport"
            End If
        Catch ex As Exception
            Return "@&%InvalidUserPwd"
        End Try

        Return retVal

    End Function

    ' End Login


    ' Start ExportData
    <WebMethod()> _
    Public Function ExportData(particL As String, courseId As String, cName As String, maxVal As Integer) As String

        particList = particL

        Dim retVal As String
        Dim gradeSvc As GradebookService
        Dim sections() As String
        Dim members() As Subject
        Dim colm As Column
        Dim colmId As String
        Dim newColumn As Column
        Dim place As Integer = 0
        Dim charVal As CharEnumerator
        Dim charcount As Integer
        Dim fName As String = ""
        Dim lName As String = ""
        Dim uName As String = ""
        Dim memVal As String = ""
        Dim j As Integer
        Dim lstIndex As Integer = 0
        ' result starts with one empty slot, and ReDim Preserve sizes it to memArray + 1 as each
        ' kept record arrives.
        Dim result As MemberAttrValue() = New MemberAttrValue(lstIndex) {}
        Dim memArray As Integer = 0

        Try
            ' The address is rebuilt from the fields LogIn stored, not from the baseURL value left
            ' by LogIn.
            baseURL = hst + ":" + prt + "/webct/axis/services"

            If baseURL.IndexOf("http") < 0 Then
                If useSSL Then
                    baseURL = "https://" + baseURL
                Else
                    baseURL = "http://" + baseURL
                End If
            End If


            gradeURL = baseURL + "/Gradebook"
            gradeSvc = New GradebookService(gradeURL)
            sections = gradeSvc.getSectionWebctIds(userSession, courseId)
            members = gradeSvc.getMemberDescriptions(userSession, courseId, sections)

            ' These checks run after the section and member lookups, so an error in those lookups
            ' is reported as @&%MustSelectClass even when the name or maximum is missing.
            If (cName.Equals("") Or maxVal = 0) Then
                retVal = "@&%EntColName"
                GoTo EndDeal
            End If

            If particList.Equals("") Then
                retVal = "@&%ErrReceivingTxt"
                GoTo EndDeal
            End If

            ' From here the new column exists on the server, even if parsing or the final write
            ' later fails.
            newColumn = gradeSvc.getDefaultColumn(userSession, courseId, cName, "N")
            newColumn.setMaxValue(maxVal)
            newColumn.setAlignment("C")
            colm = gradeSvc.createColumn(userSession, courseId, newColumn)
            colmId = colm.getColumnId()

            charVal = particList.GetEnumerator
            ' Each record "first,last,value\" holds two commas, so half the comma count is the
            ' record count: "Ann,Lee,5\Bob,Ray,7\" has 4 commas and gives 2. CInt rounds halves to
            ' even, so 3 commas also give 2.
            Dim charVal2 As CharEnumerator = particList.GetEnumerator
            charcount = 0
            While charVal2.MoveNext()
                If charVal2.Current = "," Then
                    charcount += 1
                End If
            End While
            charcount = CInt(charcount / 2)

            fName = ""
            lName = ""
            uName = ""
            memVal = ""
            place = 0

            ' The single enumerator charVal walks the whole list across all records, so each
            ' record's three loops resume exactly where the previous record stopped.
            For j = 0 To (charcount - 1)
                While charVal.MoveNext()
                    ' While not end of first name, continue to add values to firstname string.
                    If charVal.Current = "," Then
                        Exit While
                    End If
                    fName += charVal.Current
                End While

                While charVal.MoveNext()
                    ' While not end of last name, continue to add values to lastname string.
                    If charVal.Current = "," Then
                        Exit While
                    End If
                    lName += charVal.Current
                End While

                ' The value runs up to the backslash, so every record, including the last, needs a
                ' closing backslash to separate its value from the next first name.
                While charVal.MoveNext()
                    ' While not end of value, continue to add values to value string.
                    If charVal.Current = "\" Then
                        Exit While
                    End If
                    memVal += charVal.Current
                End While

                ' A value of "-" leaves the member out; any other value must parse as an integer,
                ' or Convert.ToInt32 throws and the catch returns @&%MustSelectClass.
                If Not memVal = "-" Then
                    ReDim Preserve result(memArray)
                    place = Convert.ToInt32(memVal)

                    ' The first member whose last and first names both match exactly supplies the
                    ' webctID; with no match uName stays empty and the entry is still added.
                    For Each modul As Subject In members
                        If (modul.getLastName.Equals(lName) And modul.getFirstName.Equals(fName)) Then
                            uName = modul.webctID
                            Exit For
                        End If
                    Next

                    result(memArray) = New MemberAttrValue()
                    result(memArray).webctID = uName
                    result(memArray).columnID = colmId
                    result(memArray).value = memVal
                    memArray += 1
                End If

                fName = ""
                lName = ""
                uName = ""
                memVal = ""
                place = 0
            Next

            gradeSvc.setMemberValues(userSession, courseId, result)
            retVal = "ExportSuccess"
        Catch ex As Exception
            retVal = "@&%MustSelectClass"
        End Try

' Both validation failures jump here, skipping column creation and the write.
EndDeal:
        Return retVal
    End Function

    ' End ExportData

    ' Start export list
    <WebMethod()> _
    Public Function UploadList(particL As String, courseId As String) As String

        Dim retVal As String
        Dim checkColumns() As Column
        Dim gradeSvc As GradebookService
        Dim j As Integer
        Dim colmId As String = ""
        Dim sectionId() As String
        Dim subjects() As Subject
        Dim selectedColumn As Column
        Dim lstIndex As Integer
        Dim result() As MemberAttrValue
        Dim firtNameString As String = ""
        Dim IdValue As String
        Dim lastNameString As String = ""
        Dim studentWebCTId As String = ""
        Dim i As Integer = 0
        Dim data() As String
        Dim dataValue() As String

        particList = particL

        Try
            baseURL = hst + ":" + prt + "/webct/axis/services"

            If baseURL.IndexOf("http") < 0 Then
                If useSSL Then
                    baseURL = "https://" + baseURL
                Else
                    baseURL = "http://" + baseURL
                End If
            End If

            gradeURL = baseURL + "/Gradebook"
            gradeSvc = New GradebookService(gradeURL)
            sectionId = gradeSvc.getSectionWebctIds(userSession, courseId)
            subjects = gradeSvc.getMemberDescriptions(userSession, courseId, sectionId)
            checkColumns = gradeSvc.getSectionColumns(userSession, courseId)
            colmId = ""

            ' The loop does not stop at a match, so when several columns are labelled KeyPadID the
            ' last one is used.
            For j = 0 To checkColumns.Length - 1
                If checkColumns(j).getLabel() = "KeyPadID" Then
                    colmId = checkColumns(j).getColumnId()
                End If
            Next

            If (colmId <> "") Then
                selectedColumn = gradeSvc.getSectionColumn(userSession, courseId, colmId)

                If particList.Equals("") Then
                    retVal = "@&%ErrReceivingTxt"
                    GoTo EndDeal
                End If

                ' split
                data = particList.Split("\"c)
                ReDim result(data.Length - 1)

                ' while not end of list, add string to result and then to gradebook
                'Catch the middle values of result string and add to gradebook			

                For lstIndex = 0 To data.Length - 1

                    ' A record with fewer than three fields, such as the empty piece after a
                    ' trailing backslash, makes the index access throw, and the catch returns
                    ' @&%MustSelectClass.
                    dataValue = data(lstIndex).Split(","c)
                    firtNameString = ""
                    lastNameString = ""
                    studentWebCTId = ""
                    IdValue = ""

                    lastNameString = dataValue(0)
                    firtNameString = dataValue(1)
                    IdValue = dataValue(2)

                    i = 0

                    For i = 0 To subjects.Length - 1
                        If (subjects(i).getLastName.Equals(lastNameString) And subjects(i).getFirstName.Equals(firtNameString)) Then
                            studentWebCTId = subjects(i).webctID
                            Exit For
                        End If
                    Next

                    ' A name with no match leaves its slot Nothing, and the compaction loop below
                    ' removes it.
                    If Not studentWebCTId = "" Then
                        result(lstIndex) = New MemberAttrValue
                        result(lstIndex).webctID = studentWebCTId
                        result(lstIndex).columnID = colmId
                        result(lstIndex).value = IdValue
                    End If


                    firtNameString = ""
                    lastNameString = ""
                    studentWebCTId = ""
                    IdValue = ""
                Next
                ' Students not found in the course are left out.
                i = 0
                ' Kept entries are shifted forward in order, so slots [A, Nothing, B] end with i =
                ' 2 and are cut to [A, B]; if nothing matched, the ReDim to -1 leaves an empty
                ' array.
                For lstIndex = 0 To result.Length - 1
                    If Not result(lstIndex) Is Nothing Then
                        result(i) = result(lstIndex)
                        i = i + 1
                    End If
                Next
                ReDim Preserve result(i - 1)
                gradeSvc.setMemberValues(userSession, courseId, result)
                retVal = "ExportSuccess"
            Else
                retVal = "@&%KeyPadIDNotFnd"
            End If
        Catch ex As Exception
            retVal = "@&%MustSelectClass"
        End Try

EndDeal:
        Return retVal
    End Function

    ' End export list

End Class
