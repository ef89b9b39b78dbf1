' Builds the plain-text result report for each participant from TPSession.xml in the TempSession
' folder and writes participant lists to .tpp XML files, one save dialog per section. The report
' path first matches each participant's location to the report data by position in a parallel
' location array, then pairs each tab-separated response with the question at the same position
' under the document's "questions" element. The form also re-adds every section entry with one
' check state, and on closing deletes the top-level files in TempSession. Student carries one
' participant's names and IDs into the .tpp writer.
Imports System.Xml

Partial Public Class WebCTExp
    Inherits System.Windows.Forms.Form

    ' *********************************************************************************************
    ' Function returns a string array with the questions, correct answers and responses of each participant
    ' *********************************************************************************************
    Private Function CreateContentStrings() As String()
        Dim ReportInfo() As Structures.ReportInfo
        Dim Participants As Structures.ParticipantList
        Dim Locs() As String, contents() As String, sLines() As String
        Dim DoCount As Boolean
        Dim r As Integer, c As Integer, nResp As Integer, locidx As Integer, iAnswerPos As Integer, iAnswer As Integer, rLine As Integer, nMaxInc As Integer
        Dim sBuf As String, sLog As String, sNm As String, sText As String
        Dim xpNodeQuestions As XmlElement
        Dim xpNodeQuestion As XmlElement
        Dim xpNodeAnswers As XmlElement
        Dim xpNodeAnswer As XmlElement

        ' Return result occurs at end of sub so pre-empt it if work directory doesn't exist
        If Not System.IO.File.Exists(TempSession + "\TPSession.xml") Then
            ' A missing session file returns a one-element array holding an empty string, whereas
            ' the normal path can return Nothing when no participant produced any text, so callers
            ' meet two different "empty" results.
            lblWarning4.Text = CType(Language.DISPLAYTEXT("WebCTExp-ErrRetrievingSess"), String)
            lblWarning4.Visible = True
            btnBack.Enabled = True
            btnNext.Enabled = True
            Return New String() {""}

        Else
            rLine = 0
            sLog = ""

            ' Open and process session data from XML file
            Dim xdocSessions As New XmlDocument

            ' Open participant and session data from xml file
            Cursor.Current = Cursors.WaitCursor()

            ' Load the Response results from the XML file
            Try
                ' A load failure only shows the exception text; processing carries on with the
                ' unloaded document.
                xdocSessions.Load((TempSession + "\") + "TPSession.xml")
            Catch xcpt As Exception
                MessageBox.Show(xcpt.ToString)
            End Try

            ' The progress bar advances one step per call, once the load has been tried.
            PBar.Value = PBar.Value + 1

            ' Load the participant information from the XML file
            If xdocSessions Is Nothing = False Then
                Call FillPartInfo(Participants, xdocSessions)
                If Participants.HasParticipants = True Then

                    Call FillReportInfo(ReportInfo, xdocSessions, True)

                    ' Create a list of the locations
                    If ReportInfo Is Nothing = False Then
                        ' Locs is index-aligned with ReportInfo, so the position Array.IndexOf
                        ' finds for a location is also that location's ReportInfo index.
                        ReDim Locs(UBound(ReportInfo))
                        For r = 0 To UBound(ReportInfo)
                            Locs(r) = ReportInfo(r).Location
                        Next
                    End If

                    nMaxInc = 6
                    For r = 0 To UBound(Participants.Location)
                        For c = 0 To UBound(Participants.Location(r).Participant)
                            Application.DoEvents()

                            ' Get the report information for this participant
                            If Locs Is Nothing = True Then
                                locidx = -1
                            Else
                                ' A participant whose location is not among the report locations
                                ' gets -1 here and is skipped by the test below.
                                locidx = Array.IndexOf(Locs, Participants.LocIndex(r))
                            End If

                            ' Make sure the participant and report information exists for this participant.
                            If locidx <> -1 AndAlso _
                                (CDbl(Participants.Location(r).Participant(c).UnitID) > 0 And _
                                ReportInfo(locidx).HasResponses = True) Then

                                ' UnitID is used directly as the PartResps index, so it must be at
                                ' most the array's upper bound, and the response string must be
                                ' non-empty. Unit 0 is already excluded above.
                                If CDbl(Participants.Location(r).Participant(c).UnitID) <= UBound(ReportInfo(locidx).PartResps) AndAlso _
                                    ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses <> "" Then
                                    ' The response string is formed from the answer key plus the answer number.
                                    ' Each key's response is separated by a colon (:) (new for version 1.1.2.0).
                                    ' The keys and the responses are separated by a semi-colon.
                                    ' The keys are tab-separated within the answer key string.
                                    DoCount = True

                                    ' Restore the Tab, Semi-colon and Comma characters for the output file.
                                    ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses = Replace(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses, ";", Chr(9))
                                    ' The ';' to tab replacement above must run before DEL1 is
                                    ' turned back into ';'. In the reverse order the restored
                                    ' semicolons would also become tabs and split one answer into
                                    ' two fields.
                                    ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses = Replace(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses, Structures.DEL1, ";")
                                    ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses = Replace(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses, Structures.DEL2, ",")
                                    ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses = Replace(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses, Structures.DEL3, "/")
                                    ' Each element holds one question's response, in question
                                    ' order, e.g. "2 c" then "1 i" for a two-question session.
                                    contents = Split(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).Responses, Chr(9))

                                    ' The display name is built as " First Last", each part added
                                    ' only when its column exists in HeaderNameHash and the field
                                    ' is non-empty, so it starts with a space.
                                    sBuf = ""

                                    If Participants.HeaderNameHash.Contains("First Name") Then
                                        If Not Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("First Name"))) Is Nothing Then
                                            If Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("First Name"))) <> "" Then
                                                sBuf = sBuf & " " & Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("First Name")))
                                            End If
                                        End If
                                    End If
                                    If Participants.HeaderNameHash.Contains("Last Name") Then
                                        If Not Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("Last Name"))) Is Nothing Then
                                            If Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("Last Name"))) <> "" Then
                                                sBuf = sBuf & " " & Participants.Location(r).Participant(c).Pfields(CInt(Participants.HeaderNameHash.Item("Last Name")))
                                            End If
                                        End If
                                    End If
                                    ' With no usable name, the label becomes the localized
                                    ' participant word plus the unit number, e.g. "Participant 5".
                                    If Replace(sBuf, " ", "") = "" Then sBuf = CType(Language.DISPLAYTEXT("WebCTExp-Participant"), String) & " " & CStr(Participants.Location(r).Participant(c).UnitID)

                                    ' Each child of "questions" is read as one question with a
                                    ' "text" node and an "answers" list. nResp walks contents in
                                    ' step with these children.
                                    xpNodeQuestions = xdocSessions.DocumentElement.SelectSingleNode("questions")
                                    If xpNodeQuestions Is Nothing = False Then
                                        nResp = 0
                                        For Each xpNodeQuestion In xpNodeQuestions.ChildNodes

                                            ' Vertical-tab characters (Chr 11) are stripped from
                                            ' the question text before it goes into the log.
                                            sText = Replace(xpNodeQuestion.SelectSingleNode("text").InnerText, Chr(11), "")
                                            sLog = sLog & CStr(nResp + 1) & ") " & Replace(sText, Chr(11), "") & Chr(13)
                                            iAnswerPos = 1
                                            iAnswer = 0
                                            ' A response is "<answer number> <flag>". A flag of
                                            ' "i" marks it incorrect, and any other flag marks it
                                            ' correct. Without a flag, sBits(1) throws, the empty
                                            ' Catch swallows it, and sNm keeps the raw response.
                                            Dim sBits() As String = contents(nResp).Split(New Char() {" "c})
                                            sNm = contents(nResp)
                                            Try
                                                If sBits(1) = "i" Then
                                                    sNm = "(Incorrect)"
                                                Else
                                                    sNm = "(Correct)"
                                                End If
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                ' A non-numeric answer number leaves iAnswer at 0.
                                                ' No answer position matches 0, because positions
                                                ' start at 1.
                                                iAnswer = CInt(sBits(0))
                                            Catch doh As Exception
                                                iAnswer = 0
                                            End Try

                                            ' Get the answers
                                            For Each xpNodeAnswer In xpNodeQuestion.SelectSingleNode("answers")
                                                ' iAnswerPos counts answer positions from 1.
                                                ' Only the answer at the participant's chosen
                                                ' position adds its text. For a
                                                ' response "2 c", only the second answer's text is
                                                ' appended after "(Correct)".
                                                If iAnswerPos = iAnswer Then
                                                    ' Line breaks in the answer text become spaces so
                                                    ' the response stays on one log line.
                                                    sNm = sNm & " " & xpNodeAnswer.SelectSingleNode("text").InnerText.Replace(vbCrLf, " ")
                                                End If

                                                ' Check the answer to see if it is correct
                                                If LCase(xpNodeAnswer.GetAttribute("value")) = "correct" OrElse IsNumeric(xpNodeAnswer.GetAttribute("value")) Then
                                                    ' Add the Correct Answer Text
                                                    sText = xpNodeAnswer.SelectSingleNode("text").InnerText.Replace(vbCrLf, " ")
                                                    ' Every answer whose value attribute is "correct"
                                                    ' (any case) or numeric adds its own correct-answer
                                                    ' line. A question with two such answers therefore
                                                    ' logs two lines.
                                                    sLog = sLog + CType(Language.DISPLAYTEXT("WebCTExp-CorrectAns"), String) & " " & sText & vbCr
                                                    nMaxInc = nMaxInc + 1
                                                End If

                                                ' Bump the answer counter
                                                iAnswerPos = iAnswerPos + 1
                                            Next
                                            ' When the answer number was not numeric but a flag
                                            ' was present, the raw first part is shown instead of
                                            ' answer text, e.g. "x c" gives "(Correct) x".
                                            If iAnswer = 0 AndAlso sBits.Length > 1 Then sNm = sNm & " " & sBits(0)

                                            ' Add the User's Answer
                                            sLog = sLog + CType(Language.DISPLAYTEXT("WebCTExp-YourResp"), String) & " " & sNm & vbCr

                                            ' Bump the counter
                                            nResp = nResp + 1

                                            ' Add a carriage return for formatting
                                            sLog = sLog & Chr(13)
                                        Next
                                    End If

                                    ' The percentage is this participant's CTotal over m_iCTotal,
                                    ' in "Fixed" format with two decimals. For example, 3 of 4
                                    ' gives "75.00%". The line is skipped when m_iCTotal is 0,
                                    ' which avoids dividing by zero.
                                    If m_iCTotal <> 0 Then sLog = sLog & CType(Language.DISPLAYTEXT("WebCTExp-TotalCor"), String) & " " & Format(CDbl(ReportInfo(locidx).PartResps(CInt(Participants.Location(r).Participant(c).UnitID)).CTotal) / CDbl(m_iCTotal) * 100, "Fixed") & "%" & (Chr(13))

                                End If
                            End If

                            ' Participants that produced no text add no entry. sLines grows by one
                            ' slot per reported participant and keeps the participant order.
                            If sLog <> "" Then
                                ReDim Preserve sLines(rLine)
                                sLines(rLine) = sLog
                                sLog = ""
                                rLine = rLine + 1
                            End If
                        Next
                    Next
                End If
            End If
            ' Clears the XML references and forces a collection so the loaded session document can
            ' be released before returning.
            xpNodeQuestions = Nothing
            xpNodeAnswers = Nothing
            xpNodeQuestion = Nothing
            xpNodeAnswer = Nothing
            xdocSessions = Nothing
            GC.Collect()

            Cursor.Current = Cursors.Default

            Return sLines
        End If
    End Function

    ''' <summary>
    ''' Only the files directly inside TempSession are deleted. Subfolders and the folder itself
    ''' stay.
    ''' </summary>
    Private Sub WebCTExp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Delete the temp session files
        Dim sFiles() As String
        Dim q As Integer

        sFiles = System.IO.Directory.GetFiles(TempSession)
        For q = 0 To sFiles.Length - 1
            System.IO.File.Delete((sFiles(q)))
        Next
    End Sub

    ''' <summary>
    ''' Each row of List is one section. Column 0 is the section name and column 1 its Student
    ''' array. Each row gets its own dialog and file. Cancelling any dialog leaves the whole method,
    ''' so later rows are not written and no success message is shown.
    ''' </summary>
    Public Sub GenerateTPP(ByRef List As Object(,))
        Dim xdocTPP As XmlDocument
        Dim xpElePart As XmlElement
        Dim xpElePListI As XmlElement
        Dim xpEleHeadI As XmlElement
        Dim xpFile As XmlDocumentFragment

        Dim saveDialog As SaveFileDialog
        Dim tppxml As XmlTextWriter
        Dim sfDir As String
        Dim resizing As Boolean
        Dim x As Integer, i As Integer, Qst As Integer
        Dim Part() As Student
        Dim section As String

        resizing = False
        If List Is Nothing = False Then
            Try
                For x = 0 To List.GetLength(0) - 1
                    ' Create a DOM Document and Root Element
                    xdocTPP = New XmlDocument
                    xpFile = xdocTPP.CreateDocumentFragment
                    Part = CType(List(x, 1), Student())
                    section = CStr(List(x, 0))

                    ' appends the correct file name
                    saveDialog = New SaveFileDialog()
                    ' The dialog starts in a "DraleZa\Participants" folder under the user's
                    ' Personal (documents) folder.
                    saveDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & "DraleZa\Participants"
                    ' The suggested name is the section plus the current date and time, with "/"
                    ' and ":" replaced by "." so they are valid in a file name.
                    saveDialog.FileName = section & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".") & ".tpp"
                    saveDialog.Filter = CType(Language.DISPLAYTEXT("WebCTExp-PList"), String) & " (*.TPP)|*.TPP|" & CType(Language.DISPLAYTEXT("WebCTExp-AllFiles"), String) & " (*.*)|*.*"
                    saveDialog.FilterIndex = 1
                    saveDialog.RestoreDirectory = True

                    If saveDialog.ShowDialog() = DialogResult.OK Then
                        sfDir = saveDialog.FileName
                    Else
                        Exit Sub
                    End If

                    ' start to build xml
                    Try
                        ' Generate the root <participantlist>
                        xpElePart = xdocTPP.CreateElement("participantlist")
                        ' The root element is added to the document directly. The header and
                        ' participant elements are collected in the fragment xpFile and attached
                        ' under the root at the end.
                        xdocTPP.AppendChild(xpElePart)

                        ' Generate the <headeritems>
                        xpElePart = xdocTPP.CreateElement("headeritems")
                        ' The count attribute is fixed at 7 to match the seven header item
                        ' elements appended below. Adding or removing an item means changing this
                        ' number.
                        xpElePart.SetAttribute("count", 7)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "Location"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "Device #"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "Last Name"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "First Name"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "Device ID"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "WebCT ID"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpEleHeadI = xdocTPP.CreateElement("item")
                        xpEleHeadI.InnerText = "WCT Person ID"
                        xpEleHeadI.SetAttribute("type", "field")
                        xpElePart.AppendChild(xpEleHeadI)

                        xpFile.AppendChild(xpElePart)

                        xpElePart = xdocTPP.CreateElement("participants")

                        ' Iterate through the formatted reponse array
                        For i = 0 To Part.Length - 1

                            ' Append a Participant Element

                            xpElePListI = xdocTPP.CreateElement("participant")
                            ' Add the participant attributes location and unitid. Don't forget that the XMLElement
                            ' contains all of the column headers. We'll just have to fill in the attributes
                            ' location and unitid
                            xpElePListI.SetAttribute("location", "Auto")
                            ' Location and unit ID are written as "Auto" rather than real values.
                            xpElePListI.SetAttribute("unitid", "Auto")

                            xpEleHeadI = xdocTPP.CreateElement("lastname")
                            xpEleHeadI.InnerText = Part(i).lName
                            xpElePListI.AppendChild(xpEleHeadI)

                            xpEleHeadI = xdocTPP.CreateElement("firstname")
                            xpEleHeadI.InnerText = Part(i).fName
                            xpElePListI.AppendChild(xpEleHeadI)

                            xpEleHeadI = xdocTPP.CreateElement("custom")
                            xpEleHeadI.SetAttribute("name", "WebCT ID")
                            xpEleHeadI.InnerText = Part(i).WCTiD
                            xpElePListI.AppendChild(xpEleHeadI)

                            xpEleHeadI = xdocTPP.CreateElement("custom")
                            xpEleHeadI.SetAttribute("name", "WCT Person ID")
                            xpEleHeadI.InnerText = Part(i).PiD
                            xpElePListI.AppendChild(xpEleHeadI)

                            ' The participant element's id comes from KPID. Names and the two
                            ' WebCT IDs go into child elements.
                            xpElePListI.SetAttribute("id", Part(i).KPID)
                            xpElePart.AppendChild(xpElePListI)
                            ' Qst counts the participants written. It ends equal to Part.Length
                            ' and is written as the participants element's count attribute.
                            Qst = Qst + 1
                        Next

                        xpElePart.SetAttribute("count", Qst.ToString)

                        xpFile.AppendChild(xpElePart)

                        xdocTPP.DocumentElement.AppendChild(xpFile)

                        ' Output the participant list to the selected file name
                        ' Remove the old file if it already exists
                        If System.IO.File.Exists(sfDir) = True Then
                            ' Any existing file at the chosen path is deleted before the writer
                            ' creates it.
                            System.IO.File.Delete(sfDir)
                        End If

                        ' Create the new export file and write the results
                        tppxml = New XmlTextWriter(sfDir, Nothing)
                        tppxml.Formatting = Formatting.None
                        xdocTPP.Save(tppxml)
                        tppxml.WriteEndDocument()
                        tppxml.Close()
                        tppxml = Nothing

                    Catch xcpt As Exception
                        ' A failure while building or writing one section's file is shown with its
                        ' details, and the loop moves on to the next row.
                        MessageBox.Show(xcpt.ToString)
                    End Try

                    xdocTPP = Nothing
                    xpFile = Nothing
                    ' Per-row state is reset here. Setting Qst to Nothing makes it 0, so the next
                    ' section's count starts fresh.
                    ReDim Part(0)
                    xpElePart = Nothing
                    xpElePListI = Nothing
                    xpEleHeadI = Nothing

                    i = Nothing
                    Qst = Nothing

                Next

                ' Let the user know that the import and export was a success
                MessageBox.Show(CType(Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess1"), String) + vbNewLine + CType(Language.DISPLAYTEXT("WebCTExp-MsgImpClassSuccess2"), String), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.None)
            Catch
                ' Failures outside the per-row Try end here, for example when column 1 does not
                ' hold a Student array. They stop the remaining rows and show only the generic
                ' failure message.
                MessageBox.Show(CType(Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed1"), String) + vbNewLine + CType(Language.DISPLAYTEXT("WebCTExp-MsgImpClassFailed2"), String), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The items are copied, cleared and re-added with a checked state of True, which checks every
    ''' section while keeping their order. BeginUpdate/EndUpdate hold off redrawing until all items
    ''' are back.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Dim ldb As System.Collections.ArrayList, iIdx As Integer

        ldb = New System.Collections.ArrayList

        For iIdx = 0 To lstSections.Items.Count - 1
            ldb.Add(lstSections.Items(iIdx))
        Next
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For iIdx = 0 To ldb.Count - 1
            lstSections.Items.Add(ldb(iIdx), True)
        Next
        lstSections.EndUpdate()
    End Sub

    ''' <summary>
    ''' The same copy, clear and re-add as Select All, but each item is re-added unchecked.
    ''' </summary>
    Private Sub btnDSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDSelAll.Click
        Dim ldb As System.Collections.ArrayList, iIdx As Integer

        ldb = New System.Collections.ArrayList

        For iIdx = 0 To lstSections.Items.Count - 1
            ldb.Add(lstSections.Items(iIdx))
        Next
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For iIdx = 0 To ldb.Count - 1
            lstSections.Items.Add(ldb(iIdx), False)
        Next
        lstSections.EndUpdate()
    End Sub

    ''' <summary>
    ''' One participant's names and IDs as GenerateTPP reads them. PiD fills the "WCT Person ID"
    ''' element and KPID the participant id attribute.
    ''' </summary>
    Public Class Student
        Public fName As String
        Public lName As String
        Public PiD As String
        Public WCTiD As String
        Public KPID As String
        Public Score As String

        ''' <summary>
        ''' Produces e.g. "Doe, Jane (12345) : 678" from lName, fName, WCTiD and KPID. PiD and Score
        ''' are not included.
        ''' </summary>
        Public Function toWords() As String
            Return lName & ", " & fName & " (" & WCTiD & ") : " & KPID
        End Function

        ''' <summary>
        ''' All text fields start empty so concatenation never meets Nothing. Score starts as "-".
        ''' </summary>
        Public Sub New()
            fName = ""
            lName = ""
            PiD = ""
            WCTiD = ""
            KPID = ""
            Score = "-"
        End Sub

        ''' <summary>
        ''' The arguments come last name first: LN, FN, then SID into PiD, WCID into WCTiD and RIID
        ''' into KPID.
        ''' </summary>
        Public Sub New(ByVal LN As String, ByVal FN As String, ByVal SID As String, ByVal WCID As String, ByVal RIID As String)
            fName = FN
            lName = LN
            PiD = SID
            WCTiD = WCID
            KPID = RIID
            Score = "-"
        End Sub
    End Class

#Region " XML Structure Type Declarations "

    ''' <summary>
    ''' The per-port response record: a port, a start and end key range, the response text and its
    ''' response type.
    ''' </summary>
    Private Structure RInfo
        Dim Port As Long
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Responses As String
        Dim RespType As String
    End Structure

    ''' <summary>
    ''' Combines the built response string with an array of RInfo port records.
    ''' </summary>
    Private Structure KPInfo
        Dim BuiltResponses As String
        Dim RespInfo() As RInfo
    End Structure

    ''' <summary>
    ''' A key range with its result text and a Use flag.
    ''' </summary>
    Private Structure MResps
        Dim Use As Boolean
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Results As String
    End Structure

    ''' <summary>
    ''' The question record. Its answers are held as an array of DBAInfo rows, linked through
    ''' answergrp.
    ''' </summary>
    Private Structure DBInfo
        Dim Used As Boolean
        Dim order As Long
        Dim uniqueid As String
        Dim presuniqueid As String
        Dim answergrp As Long
        Dim SlideType As String
        Dim pptpresdir As String
        Dim pptpresnam As String
        Dim quesvalue As String
        Dim numanswers As Long
        Dim Question As String
        Dim Title As String
        Dim datetime As String
        Dim Dt As String
        Dim tm As String
        Dim Responses As String
        Dim answertable() As DBAInfo
    End Structure

    ''' <summary>
    ''' One answer row, keyed by recid and grouped by answergrp.
    ''' </summary>
    Private Structure DBAInfo
        Dim recid As Long
        Dim answergrp As Long
        Dim answer As String
        Dim chartlabel As String
        Dim answervalu As String
    End Structure
#End Region

#Region " Misc Declarations "

    ''' <summary>
    ''' The field order follows the Windows shell SHFILEOPSTRUCT layout, so fields must not be
    ''' reordered or retyped if the structure is passed to the shell.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

    ' Office constants (MS put them in their code this way, and so have we)
    Public Enum OfficeConst
        ''' <summary>
        ''' The numbers must equal the Office constants with the same names. Several names share a
        ''' value (xlDelimited and xlContinuous are both 1, and three members are 0), which an Enum
        ''' allows.
        ''' </summary>
        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121

        xlDelimited = 1
        xlLandscape = 2

        xlContinuous = 1

        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9

        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1

        msoPropertyTypeString = 4

        xlInsideHorizontal = 12
        xlInsideVertical = 11
    End Enum
#End Region

End Class
