' Builds per-participant text reports from a saved session file and writes course rosters out as
' participant-list (.tpp) XML files. CreateContentStrings loads TPSession.xml from the TempSession
' folder and passes it to FillPartInfo and FillReportInfo. It then matches each participant to the
' report for their location and walks the document's questions and answers to produce one report
' string per participant. GenerateTPPFile and GenerateTPP each take a two-column table of course
' name and roster, ask for a save path per course, and write one participantlist document per row.
' GenerateTPP also adds Blackboard user IDs and course roles, found by matching the course's batch
' UID through course_list. Closing the form deletes the files in TempSession, including the
' session file CreateContentStrings reads.
Option Explicit On
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Web.Services.Protocols
Imports BbWS = BlackboardWiz.BBWSwrapper.blackboard.webservice.wsapi
Imports BlackboardWiz

Partial Public Class BBBBWiz
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

#Region "Webct Only Membership Export"
    ''' <summary>
    ''' Returns one report string per participant whose stored responses could be matched to a
    ''' report location. Each string lists every question, the answers marked correct, the
    ''' participant's own response and, when m_iCTotal is non-zero, a percentage score.
    ''' </summary>
    Private Function CreateContentStrings() As String()
        ' Report building only happens when the session file exists. Otherwise the Else branch
        ' warns the user through lblWarning4 and returns a placeholder array.
        If System.IO.File.Exists(TempSession & "\" & "TPSession.xml") = True Then
            'We're using WebCT.
            Dim strContent As String = ""
            Dim intContent As Integer = 0
            ' The reports are gathered here: CreateContentStrings(i) would call the function again.
            Dim sContents() As String = Nothing
            Dim xmlDom As New System.Xml.XmlDocument
            Dim qnode As XmlElement
            Dim newChildNode As XmlElement
            Dim child As XmlElement
            Dim cnode As XmlElement
            ' The wait cursor set here is put back to the default just before the report array is
            ' returned.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' With no resolver, external DTDs or entities referenced by the session file are not
            ' fetched while it loads.
            xmlDom.XmlResolver = Nothing
            ' A load failure is only shown in a message box. The method then carries on with the
            ' document object as it stands.
            Try
                xmlDom.Load(TempSession & "\" & "TPSession.xml")
            Catch exp As System.Exception
                System.Windows.Forms.MessageBox.Show(exp.ToString)
            End Try
            ' The progress bar moves forward once per call, after the load attempt.
            PBar.Value = PBar.Value + 1
            If Not xmlDom Is Nothing Then
                'OK, we have the VLD. If this is accurate, we will be able to compile responses for
                'information in the session.

                Dim HoldPart As Structures.ParticipantList
                ' After FillReportInfo runs, the code below still allows this to be Nothing. In
                ' that case Locations stays Nothing and every participant is skipped, because
                ' HoldLoc is forced to -1.
                Dim HoldRepInfo() As Structures.ReportInfo
                Dim bResps As Boolean

                'and, we add it to the appropriate location
                FillPartInfo(HoldPart, xmlDom)
                If HoldPart.HasParticipants Then 'Only valid if we have participants.
                    FillReportInfo(HoldRepInfo, xmlDom, True)
                    Dim Locations() As String
                    If HoldRepInfo Is Nothing Then
                    Else
                        ' Locations is kept parallel to HoldRepInfo, so an index found in it
                        ' addresses the same report. For example, with Locations {"A","B"} and a
                        ' participant whose LocIndex is "B", HoldLoc becomes 1 and HoldRepInfo(1)
                        ' is used.
                        ReDim Locations(UBound(HoldRepInfo))
                        For LCount As Integer = 0 To UBound(HoldRepInfo)
                            Locations(LCount) = HoldRepInfo(LCount).Location
                        Next
                    End If
                    'OK, we have the locations and the headers. Now, we just have to start looping them into the
                    'array. Location by location, participant by participant, answer by answer.
                    Dim iResps As Integer = 6 'should always have 6 competencies
                    Dim HoldLoc As Integer
                    For LCount As Integer = 0 To UBound(HoldPart.Location)
                        For PCount As Integer = 0 To UBound(HoldPart.Location(LCount).Participant)
                            ' Lets the form repaint and handle input during what can be a long
                            ' nested loop over all locations and participants.
                            System.Windows.Forms.Application.DoEvents()
                            ' Without report info there is nothing to match, so -1 sends the
                            ' participant past the report-building block.
                            If Locations Is Nothing Then
                                HoldLoc = -1
                            Else
                                HoldLoc = Array.IndexOf(Locations, HoldPart.LocIndex(LCount))
                            End If
                            ' The AndAlso chain is ordered so that HoldRepInfo(HoldLoc) is never
                            ' read with HoldLoc = -1. It also stops PartResps from being indexed
                            ' past its upper bound. UnitID serves as the index into PartResps, and
                            ' values of 0 or less are excluded. For example, UnitID 5 with a
                            ' PartResps upper bound of 3 is skipped, and no report is added for
                            ' that participant.
                            If HoldLoc <> -1 AndAlso (HoldPart.Location(LCount).Participant(PCount).UnitID > 0 And HoldRepInfo(HoldLoc).HasResponses) AndAlso HoldPart.Location(LCount).Participant(PCount).UnitID <= UBound(HoldRepInfo(HoldLoc).PartResps) AndAlso HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses <> "" Then
                                'This part works. It requires the 'correct' answer be the last answer in the file
                                'for each question.

                                bResps = True

                                'First Clean the responses
                                HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses = Replace(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses, ";", vbTab)
                                ' Semicolons became tabs on the line above before the DEL1–DEL3
                                ' placeholders are turned back into ";", "," and "/". Because of
                                ' that order, restored characters are not treated as separators.
                                ' The cleaned string is written back into HoldRepInfo, so the
                                ' change persists.
                                HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses = Replace(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses, Structures.DEL1, ";")
                                HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses = Replace(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses, Structures.DEL2, ",")
                                HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses = Replace(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses, Structures.DEL3, "/")
                                ' One entry per question, in document order. The question loop
                                ' below reads RespVar(icnt) for the icnt-th question.
                                Dim RespVar() As String = Split(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).Responses, vbTab)
                                Dim holdname As String = ""
                                If HoldPart.HeaderNameHash.Contains("First Name") Then
                                    If Not HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("First Name"))) Is Nothing AndAlso HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("First Name"))) <> "" Then
                                        holdname &= " " & HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("First Name")))
                                    End If
                                End If
                                If HoldPart.HeaderNameHash.Contains("Last Name") Then
                                    If Not HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("Last Name"))) Is Nothing AndAlso HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("Last Name"))) <> "" Then
                                        holdname &= " " & HoldPart.Location(LCount).Participant(PCount).Pfields(CInt(HoldPart.HeaderNameHash("Last Name")))
                                    End If
                                End If
                                If Replace(holdname, " ", "") = "" Then
                                    holdname = Language.DISPLAYTEXT("WebCTExp-Participant") & " " & HoldPart.Location(LCount).Participant(PCount).UnitID
                                End If
                                ' Only the first "questions" element under the document root is
                                ' used. Without one, no question text is added for this
                                ' participant.
                                qnode = xmlDom.DocumentElement.SelectSingleNode("questions")
                                If Not qnode Is Nothing Then
                                    Dim icnt As Integer = 0
                                    Dim qText As String

                                    ' Each question is written as its 1-based number and its text
                                    ' with vertical tabs removed, for example "1) What is ...",
                                    ' followed by a carriage return.
                                    For Each child In qnode.ChildNodes
                                        qText = Replace(child.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                                        strContent &= icnt + 1 & ") " & Replace(qText, vbVerticalTab, "") & vbCr
                                        Dim iaCnt As Integer = 1
                                        Dim CurText As String
                                        Dim iThresh As Integer = 0
                                        ' A response is expected as the chosen answer number
                                        ' followed by a flag, separated by a space. For example,
                                        ' "2 i" gives bCorrect = {"2","i"}.
                                        Dim bCorrect() As String = RespVar(icnt).Split(CChar(" "))
                                        CurText = RespVar(icnt)

                                        Try
                                            ' With only one token, bCorrect(1) raises an index
                                            ' error that is swallowed, and CurText keeps the raw
                                            ' response. Any second token other than "i" is
                                            ' labelled correct.
                                            If bCorrect(1) = "i" Then
                                                'Incorrect
                                                CurText = "(Incorrect)"
                                            Else
                                                'Just in case we add more categories for when I figure out this answer issue
                                                CurText = "(Correct)"
                                            End If
                                        Catch exp1 As Exception
                                        End Try

                                        Try
                                            ' A non-numeric first token gives iThresh = 0. Since
                                            ' iaCnt starts at 1, no answer position then matches
                                            ' it.
                                            iThresh = CInt(bCorrect(0))
                                        Catch exp2 As Exception
                                            iThresh = 0
                                        End Try
                                        ' Walks the children of the question's "answers" element,
                                        ' with iaCnt counting their 1-based positions.
                                        For Each cnode In child.SelectSingleNode("answers")
                                            ' The text of the answer at the chosen position is
                                            ' appended to the label. For "3 c", CurText becomes
                                            ' "(Correct) " plus the third answer's text with CRLF
                                            ' pairs turned into spaces.
                                            If iaCnt = iThresh Then
                                                CurText &= " " & cnode.SelectSingleNode("text").InnerText.Replace(Chr(13) & Chr(10), " ")
                                            End If
                                            ' The value attribute is compared case-insensitively.
                                            ' Answers valued "correct" and answers with a numeric
                                            ' value are both listed as correct answers.
                                            Select Case LCase(cnode.GetAttribute("value"))
                                                Case "correct"
                                                    qText = cnode.SelectSingleNode("text").InnerText.Replace(Chr(13) & Chr(10), " ")
                                                    strContent &= Language.DISPLAYTEXT("WebCTExp-CorrectAns") + " " & qText & Chr(13)
                                                    iResps += 1
                                                Case Else
                                                    'Number
                                                    If IsNumeric(cnode.GetAttribute("value")) Then
                                                        qText = cnode.SelectSingleNode("text").InnerText.Replace(Chr(13) & Chr(10), " ")
                                                        strContent &= Language.DISPLAYTEXT("WebCTExp-CorrectAns") + " " & qText & Chr(13)
                                                        iResps += 1
                                                    End If
                                            End Select
                                            iaCnt += 1
                                        Next cnode
                                        ' When no answer position was matched, the first response
                                        ' token itself is appended to the response text.
                                        If iThresh = 0 Then
                                            CurText &= bCorrect(0)
                                        End If
                                        strContent &= Language.DISPLAYTEXT("WebCTExp-YourResp") + " " & CurText & Chr(13)
                                        icnt += 1
                                        ' A blank line separates each question block from the
                                        ' next.
                                        strContent &= vbCr
                                    Next child
                                End If
                                'Show the Correct Answers
                                If m_iCTotal <> 0 Then
                                    ' The participant's CTotal is divided by m_iCTotal as doubles
                                    ' and shown with two decimals. For example, 3 of 4 gives
                                    ' "75.00%". The zero check on m_iCTotal keeps an infinite or
                                    ' NaN percentage out of the report.
                                    strContent &= Language.DISPLAYTEXT("WebCTExp-TotalCor") + " " & Format((CDbl(HoldRepInfo(HoldLoc).PartResps(HoldPart.Location(LCount).Participant(PCount).UnitID).CTotal) / CDbl(m_iCTotal)) * 100, "Fixed") & "%" & vbCr
                                End If
                            End If
                            'Add the participant info
                            If strContent <> "" Then
                                ' The array grows by one slot per participant with text.
                                ' Participants without text add no slot, so indices do not line up
                                ' with participant positions. Clearing strContent keeps each
                                ' report separate.
                                ReDim Preserve sContents(intContent)
                                sContents(intContent) = strContent
                                strContent = ""
                                intContent += 1
                            End If
                        Next PCount
                    Next LCount
                End If
            End If
            ' Drops the XML references and forces a collection so the loaded session document can
            ' be reclaimed before returning.
            qnode = Nothing
            newChildNode = Nothing
            child = Nothing
            cnode = Nothing
            xmlDom = Nothing
            GC.Collect()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return sContents
        Else
            'The WebCT session file is not there. Warn the user.
            lblWarning4.Text = Language.DISPLAYTEXT("WebCTExp-ErrRetrievingSess")
            ' Shows the retrieval error and re-enables Back and Next so the user can move on
            ' without a session.
            lblWarning4.Visible = True
            btnBack.Enabled = True
            btnNext.Enabled = True
            ' Unlike the file-found path, this branch always returns a one-element array holding
            ' an empty string, never Nothing.
            Dim foohold(0) As String
            foohold(0) = ""
            Return foohold
        End If
    End Function
    ''' <summary>
    ''' Every file directly inside TempSession is deleted when the form closes, including
    ''' TPSession.xml.
    ''' </summary>
    Private Sub BBBBWiz_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        '"Housekeeping" related to the session file, etc.
        Dim arrDF() As String = System.IO.Directory.GetFiles(TempSession)
        For CP As Integer = 0 To arrDF.Length - 1
            System.IO.File.Delete(arrDF(CP))
        Next
    End Sub
    ''' <summary>
    ''' Each row of List is one course. Column 0 holds the course name, and column 1 holds a
    ''' comma-separated string of last name, first name and ID triples ending in one extra
    ''' character.
    ''' </summary>
    Public Sub GenerateTPPFile(ByVal List(,) As String)
        Dim bProTPP As Boolean
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim iFound As Integer = 0

        bProTPP = False
        If Not List Is Nothing Then
            Try
                ' Each course gets its own save dialog and its own .tpp document.
                For Count As Integer = 0 To List.GetLength(0) - 1
                    Dim domTPP As New XmlDocument()
                    Dim docTPPFrag As XmlDocumentFragment = domTPP.CreateDocumentFragment
                    ' The final character, normally a trailing comma, is cut off before splitting.
                    ' For example, "Smith,Ann,42,Doe,Bob,43," yields six entries, which become two
                    ' participants. An empty string makes Substring throw, which lands in the
                    ' outer Catch.
                    Dim Students() As String = Split(CStr(List(Count, 1)).Substring(0, CStr(List(Count, 1)).Length - 1), ",")
                    Dim crsName As String = CStr(List(Count, 0))

                    Dim subBranch As XmlElement
                    Dim parBranch As XmlElement
                    Dim rowBranch As XmlElement
                    Dim filename As String
                    Dim saveTPPDia As New SaveFileDialog
                    ' The dialog opens in DraleZa\Participants under the user's Personal folder.
                    saveTPPDia.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\DraleZa\Participants"
                    ' The default name is the course name plus the current date and time, with "/"
                    ' and ":" changed to "." so the name is valid on Windows file systems.
                    saveTPPDia.FileName = crsName & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".") & ".tpp"
                    saveTPPDia.Filter = Language.DISPLAYTEXT("WebCTExp-PList") & " (*.TPP)|*.TPP|" & Language.DISPLAYTEXT("WebCTExp-AllFiles") & " (*.*)|*.*"
                    saveTPPDia.FilterIndex = 1
                    saveTPPDia.RestoreDirectory = True

                    If saveTPPDia.ShowDialog() = DialogResult.OK Then
                        filename = saveTPPDia.FileName
                    Else
                        ' Cancelling any dialog leaves the whole method. Later courses are skipped
                        ' and no success message is shown.
                        Return
                    End If
                    Try
                        ' participantlist becomes the document element. The headeritems and
                        ' participants elements are gathered in docTPPFrag and attached to it
                        ' later.
                        subBranch = domTPP.CreateElement("participantlist")
                        domTPP.AppendChild(subBranch)

                        subBranch = domTPP.CreateElement("headeritems")
                        ' The count of 5 matches the five item elements appended below.
                        subBranch.SetAttribute("count", 5)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Location"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Device #"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Last Name"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "First Name"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Device ID"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        docTPPFrag.AppendChild(subBranch)

                        subBranch = domTPP.CreateElement("participants")
                        ' Each participant consumes three consecutive entries. Cases 1 and 2
                        ' advance iCount by hand, and the For advances it past the ID, so iCount
                        ' steps 0, 3, 6 and so on. An entry count that is not a multiple of three
                        ' makes Students(iCount) throw, which is caught by the inner Try, and that
                        ' course's file is not written.
                        For iCount = 0 To Students.Length - 1
                            parBranch = domTPP.CreateElement("participant")

                            parBranch.SetAttribute("location", "Auto")
                            parBranch.SetAttribute("unitid", "Auto")
                            For iCount2 = 1 To 3
                                Select Case iCount2
                                    Case 1
                                        rowBranch = domTPP.CreateElement("lastname")
                                        rowBranch.InnerText = Students(iCount)
                                        iCount = iCount + 1
                                        parBranch.AppendChild(rowBranch)
                                    Case 2
                                        rowBranch = domTPP.CreateElement("firstname")
                                        rowBranch.InnerText = Students(iCount)
                                        iCount = iCount + 1
                                        parBranch.AppendChild(rowBranch)
                                    Case 3
                                        ' The third entry becomes the id attribute. Only now is
                                        ' the participant attached, and iFound counts it.
                                        parBranch.SetAttribute("id", Students(iCount))
                                        subBranch.AppendChild(parBranch)
                                        iFound = iFound + 1
                                End Select
                            Next
                        Next

                        ' The participants count equals the number of complete triples written.
                        subBranch.SetAttribute("count", iFound.ToString)

                        docTPPFrag.AppendChild(subBranch)
                        ' Appending the fragment moves both headeritems and participants under
                        ' participantlist, in that order.
                        domTPP.DocumentElement.AppendChild(docTPPFrag)

                        ' Any existing file at the chosen path is removed before the writer
                        ' creates it.
                        If System.IO.File.Exists(filename) Then
                            System.IO.File.Delete(filename)
                        End If
                        Dim xwrit As New XmlTextWriter(filename, Nothing)
                        ' The document is written without added indentation or line breaks.
                        xwrit.Formatting = Formatting.None

                        domTPP.Save(xwrit)
                        xwrit.WriteEndDocument()
                        xwrit.Close()
                        xwrit = Nothing

                    Catch exp As System.Exception
                        ' An error while building or saving one course is shown, and the loop
                        ' continues with the next course.
                        MessageBox.Show(exp.ToString)
                    End Try
                    domTPP = Nothing
                    docTPPFrag = Nothing
                    ReDim Students(0)
                    subBranch = Nothing
                    parBranch = Nothing
                    rowBranch = Nothing
                    iCount = 0
                    ' iFound must start at zero for each course so each file's participants count
                    ' covers only its own roster.
                    iFound = 0
                Next Count
                ' Reached after every row has been handled, including rows whose inner Try
                ' reported an error.
                MessageBox.Show(Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess1") + vbCrLf + Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.None)
            Catch
                ' Errors outside the per-course Try, such as the Substring failure on an empty
                ' roster string, stop all remaining courses and show this warning.
                MessageBox.Show(Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed1") + vbCrLf + Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub
    ' Method to create TPP file with correct datafields from Blackboard
    Public Sub GenerateTPP(ByRef List(,) As Object)
        Dim bProTPP As Boolean
        Dim iCount As Integer
        Dim iFound As Integer = 0
        Dim iClass As Integer
        Dim BBClass As BBBBWiz.Course
        Dim Btch_UID As String = ""

        bProTPP = False
        If Not List Is Nothing Then
            Try
                ' Here column 1 of each row holds an array of Student objects rather than a
                ' delimited string. Column 0 still holds the course name.
                For Count As Integer = 0 To List.GetLength(0) - 1
                    Dim domTPP As New XmlDocument()
                    Dim docTPPFrag As XmlDocumentFragment = domTPP.CreateDocumentFragment
                    ' A column value that is not a Student array makes CType throw, which sends
                    ' control to the outer Catch.
                    Dim Students() As BBBBWiz.Student = CType(List(Count, 1), BBBBWiz.Student())
                    ' Returns the Class name for the current list to export
                    Dim crsName As String = CStr(List(Count, 0))

                    ' First Find the batch uid for this class 
                    For iClass = 0 To course_list.Count - 1
                        ' The first course in course_list whose crsName equals the row's course
                        ' name supplies the batch UID that is later used to pick each student's
                        ' role.
                        BBClass = CType(course_list(iClass), BBBBWiz.Course)
                        If BBClass.crsName = crsName Then
                            Btch_UID = BBClass.crsBatchUID
                            Exit For
                        End If
                    Next
                    Dim subBranch As XmlElement
                    Dim parBranch As XmlElement
                    Dim rowBranch As XmlElement
                    Dim filename As String
                    Dim saveTPPDia As New SaveFileDialog
                    saveTPPDia.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\DraleZa\Participants"
                    saveTPPDia.FileName = crsName & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".") & ".tpp"
                    saveTPPDia.Filter = Language.DISPLAYTEXT("WebCTExp-PList") & " (*.TPP)|*.TPP|" & Language.DISPLAYTEXT("WebCTExp-AllFiles") & " (*.*)|*.*"
                    saveTPPDia.FilterIndex = 1
                    saveTPPDia.RestoreDirectory = True

                    If saveTPPDia.ShowDialog() = DialogResult.OK Then
                        filename = saveTPPDia.FileName
                    Else
                        Return
                    End If
                    Try
                        subBranch = domTPP.CreateElement("participantlist")
                        domTPP.AppendChild(subBranch)

                        subBranch = domTPP.CreateElement("headeritems")
                        ' The count of 7 matches the five standard items plus the two custom ones
                        ' added below.
                        subBranch.SetAttribute("count", 7)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Location"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Device #"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Last Name"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "First Name"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Device ID"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)


                        ' These header texts match the name attributes of the custom elements
                        ' written for each participant, which ties each custom value to its
                        ' column.
                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Blackboard User ID"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        parBranch = domTPP.CreateElement("item")
                        parBranch.InnerText = "Course Role"
                        parBranch.SetAttribute("type", "field")
                        subBranch.AppendChild(parBranch)

                        docTPPFrag.AppendChild(subBranch)

                        subBranch = domTPP.CreateElement("participants")
                        For iCount = 0 To Students.Length - 1
                            parBranch = domTPP.CreateElement("participant")

                            parBranch.SetAttribute("location", "Auto")
                            parBranch.SetAttribute("unitid", "Auto")

                            ' Add lastname element
                            rowBranch = domTPP.CreateElement("lastname")
                            rowBranch.InnerText = Students(iCount).lName
                            parBranch.AppendChild(rowBranch)

                            ' Add firstname elemnt
                            rowBranch = domTPP.CreateElement("firstname")
                            rowBranch.InnerText = Students(iCount).fName
                            parBranch.AppendChild(rowBranch)

                            ' Add BBUID
                            rowBranch = domTPP.CreateElement("custom")
                            ' The custom element's name attribute must equal the header item text
                            ' "Blackboard User ID" for the value to belong to that column.
                            rowBranch.SetAttribute("name", "Blackboard User ID")
                            rowBranch.InnerText = Students(iCount).BBUID
                            parBranch.AppendChild(rowBranch)

                            ' Add participant role for this class
                            rowBranch = domTPP.CreateElement("custom")
                            rowBranch.SetAttribute("name", "Course Role")
                            ' Searches the student's own course list for the course with the batch
                            ' UID found above. If none matches, the Course Role element is still
                            ' appended, with no text.
                            For iClass = 0 To Students(iCount).courses.Count - 1
                                BBClass = CType(Students(iCount).courses(iClass), BBBBWiz.Course)
                                If BBClass.crsBatchUID = Btch_UID Then
                                    ' The role is converted to proper case, so "student" becomes
                                    ' "Student" and "teaching assistant" becomes "Teaching
                                    ' Assistant".
                                    rowBranch.InnerText = StrConv(BBClass.crsRole, VbStrConv.ProperCase)
                                    Exit For
                                End If
                            Next
                            parBranch.AppendChild(rowBranch)

                            ' Add Participant ID (Note: Temporary at this time)
                            parBranch.SetAttribute("id", Students(iCount).KPID)
                            subBranch.AppendChild(parBranch)

                            ' Increment classlist counter
                            iFound = iFound + 1
                        Next

                        ' Every Student in the array is written, so the count equals
                        ' Students.Length.
                        subBranch.SetAttribute("count", iFound.ToString)

                        docTPPFrag.AppendChild(subBranch)
                        domTPP.DocumentElement.AppendChild(docTPPFrag)

                        If System.IO.File.Exists(filename) Then
                            System.IO.File.Delete(filename)
                        End If
                        Dim xwrit As New XmlTextWriter(filename, Nothing)
                        xwrit.Formatting = Formatting.None

                        domTPP.Save(xwrit)
                        xwrit.WriteEndDocument()
                        xwrit.Close()
                        xwrit = Nothing

                    Catch exp As System.Exception
                        ' A failure while building or saving this course's file is shown, and the
                        ' next course is still processed.
                        MessageBox.Show(exp.ToString)
                    End Try
                    domTPP = Nothing
                    docTPPFrag = Nothing
                    ReDim Students(0)
                    subBranch = Nothing
                    parBranch = Nothing
                    rowBranch = Nothing
                    iCount = 0
                    iFound = 0
                Next Count
                ' Shown once after all courses, unless a dialog was cancelled or the outer Catch
                ' was reached.
                MessageBox.Show(Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess1") + vbCrLf + Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.None)
            Catch
                MessageBox.Show(Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed1") + vbCrLf + Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub
#End Region
End Class
