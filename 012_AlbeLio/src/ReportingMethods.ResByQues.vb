' Builds an Excel report that summarizes a session's results one question at a time, reading
' TPSession.xml from the given folder. For each question it first tallies weighted responses into
' iTotAnsCount and a running total iLen, then writes a bold title, a Percent/Count header, one row
' per answer or outcome, and a Totals row. Each response's weight comes from the participant data
' that FillPartInfo loads, found by location and unit id, and falls back to 1. Before each
' question the loop updates the progress bar, pumps UI messages and checks m_bCancelReport. At the
' end the workbook is either shown or saved into the bundle folder, and the COM references are
' released.
Imports System.IO
Imports System.Math
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Outlook


Partial Module ReportingMethods

#Region "Summarized Results by Question Excel Report"
    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. When Bundled is True the workbook is saved as a
    ''' numbered .xls under the bundle folder and Excel is closed. Otherwise Excel is left open and
    ''' visible with the unsaved workbook.
    ''' </summary>
    Public Sub ExcelResByQues(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        ' Excel is started before the XML is loaded, so the load-failure path below has to quit
        ' and release it.
        Dim myExcel As New Excel.Application

        Dim myXD As New XmlDocument

        ' This is the per-question zerobased flag. It sets the size of the tally array for
        ' ordinary questions and the first slot (0 or 1) that the answer rows read from.
        Dim zero As Boolean

        ' This is used only by the loop that renames and hides the default sheets.
        Dim i As Integer

        ' This counts, for a matching response, how many positions agree with the key. It is reset
        ' for each response entry.
        Dim jCounter As Integer

        ' This is the row index used to draw borders down the extra rows of a wrapped answer
        ' label.
        Dim iCounter As Integer

        ' This holds the label text of the current answer row.
        Dim strAnswer As String

        ' This holds the raw keywords text of a fill-in-blank question. It is shown in the keyword
        ' row and decides whether that row is highlighted.
        Dim sKeywords As String

        ' When True, the answer row is highlighted in bold, italic and colour index 50.
        Dim showKey As Boolean

        ' This is the participant's index within its location's UnitIDIndex, or -1 when the unit
        ' id is not listed.
        Dim intVal As Integer

        ' This is reused as the character index inside a response, the outcome index for matching
        ' rows and the two-row counter for fill-in-blank.
        Dim kCounter As Integer

        ' This is the per-question tally array, and what a slot means depends on the type.
        ' Fill-in-blank uses slot 1 for keyword matches and slot 2 for other answers. Matching
        ' uses the number of correctly placed items as the index. Other types use the answer digit
        ' as the index.
        Dim iTotAnsCount() As Integer

        ' This is the weighted number of counted answers for the current question. It is the
        ' Totals count and the denominator of every percentage, and it is reset at the start of
        ' each question.
        Dim iLen As Integer

        ' This is the index of the response's location in objLocName.LocIndex, or -1 when it is
        ' not found. That makes the weight fall back to 1.
        Dim intLocIndex As Integer

        Dim objLocName As ParticipantList

        ' This is the weight of one answer. It is 1 unless the participant data gives a non-zero
        ' VoteWeight field for the answering unit.
        Dim intVoteWeight As Integer

        Dim intUnitBase As Integer

        ' This is the position of an answer within a response's semicolon list, so intUnitBase +
        ' jIndex is the unit id that gave it.
        Dim jIndex As Integer

        ' This is the tally slot read by the current output row. It starts at 0 or 1 depending on
        ' zero and moves up one per row.
        Dim qCounter As Integer

        ' This holds the answers after the last comma of the response text, split on semicolons,
        ' one entry per unit.
        Dim arrResp() As String

        ' This holds the whole response text split on commas. Only field 1 is used, as the unit
        ' base.
        Dim arrComma() As String

        ' The load-failure, cancel and normal paths each restore the default cursor.
        Cursor.Current = Cursors.WaitCursor

        Try
            ' A load failure is reported in a message box, then Excel is quit and no report is
            ' built.
            myXD.Load(Path & "\TPSession.xml")

        Catch ex As Exception
            ' ex.ToString shows the exception type, message and stack trace.
            MessageBox.Show(ex.ToString)
            myExcel.Quit()
            ReleaseCOMObjects(myExcel)
            myExcel = Nothing
            Cursor.Current = Cursors.Default
            Return
        End Try

        ' A new workbook has as many sheets as Excel is set to create. Only sheets 1 to 3 are
        ' touched: the first is renamed to the report name and the second and third are hidden.
        ' Any further sheets are left as they are.
        myExcel.Workbooks.Add()
        ' The shortened name is kept so that the sheet can be fetched by that exact name after the
        ' rename.
        Dim sSheetNameSave As String = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT.Item("ResByQues"))
        For i = 1 To myExcel.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    ' The current name is read first because the sheet is then addressed by name
                    ' to rename it.
                    Dim sSheetName1 As String = myExcel.ActiveWorkbook.Sheets(i).name
                    myExcel.ActiveWorkbook.Sheets(sSheetName1).Name = sSheetNameSave
                Case 2
                    Dim sSheetName2 As String = myExcel.ActiveWorkbook.Sheets(i).name
                    myExcel.ActiveWorkbook.Sheets(sSheetName2).Visible = False
                Case 3
                    Dim sSheetName3 As String = myExcel.ActiveWorkbook.Sheets(i).name
                    myExcel.ActiveWorkbook.Sheets(sSheetName3).Visible = False
            End Select
        Next

        ' This looks up the sheet by the name just assigned, so it has to match what was set in
        ' the loop above.
        Dim mySheet As Excel.Worksheet = myExcel.ActiveWorkbook.Sheets(sSheetNameSave)
        ' Every cell is left-aligned by default. Later ranges override the alignment where they
        ' need to.
        mySheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        SetExcelFontFormat(mySheet)

        ' The header uses rows 1, 3 and 4, each merged across A:I: the title, the session name and
        ' the creation time. Rows 2 and 5 stay blank.
        Dim myRange As Excel.Range = mySheet.Range("A1:I1")
        With myRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("ResQuesTitle")
            .Font.Bold = True
        End With

        myRange = mySheet.Range("A3:I3")
        With myRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        myRange = mySheet.Range("A4:I4")
        With myRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            ' The timestamp uses the local clock in the current culture's short date and time
            ' formats.
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' ln is the next free row. Every block below writes at ln and then moves it down, so the
        ' order of the writes fixes the layout.
        Dim ln As Integer = 6

        Dim xlist As XmlElement
        Dim xAnswers As XmlElement
        Dim xresponse As XmlElement

        ' objLocName is read afterwards for HasParticipants, LocIndex, Location and
        ' HeaderNameHash, so it has to be filled here from the loaded session document.
        Call FillPartInfo(objLocName, myXD)

        ' If there is no questions element, no question rows are written, but the footer, document
        ' property and save or show steps below still run.
        Dim xqrefs As XmlElement = myXD.DocumentElement.SelectSingleNode("questions")

        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0
        Dim iRowHeight As Integer
        Dim quesCount As Integer = 0
        If Not xqrefs Is Nothing Then
            ' Val returns 0 for a missing or non-numeric count attribute, which gives the progress
            ' bar a maximum of 0.
            Dim iQuesCnt As Integer = Val(xqrefs.GetAttribute("count"))
            m_frmMain.PBar.Maximum = iQuesCnt
            Dim rCount As Integer = 0
            ' Each child of questions is handled as one question, and its position gives the
            ' displayed number through quesCount.
            For Each xlist In xqrefs.ChildNodes

                ' A non-empty zerobased attribute is converted to Boolean by VB's string
                ' conversion. When it is missing or empty, answers are treated as one-based.
                If xlist.HasAttribute("zerobased") AndAlso xlist.GetAttribute("zerobased") <> "" Then
                    zero = xlist.GetAttribute("zerobased")
                Else
                    zero = 0
                End If
                rCount += 1
                Try
                    ' Cancellation is checked once per question, before any of its rows are
                    ' written. The flag is cleared so the next report is not cancelled too. The
                    ' workbook is then closed without saving and Excel is quit and released.
                    If m_bCancelReport Then
                        m_bCancelReport = False
                        ' Passing False discards the partly built workbook without a save prompt.
                        myExcel.ActiveWorkbook.Close(False)
                        myExcel.Quit()

                        m_frmMain.PBar.Value = 0
                        m_frmMain.PBar.Visible = False
                        ReleaseCOMObjects(myRange)
                        ReleaseCOMObjects(mySheet)
                        ReleaseCOMObjects(myExcel)
                        myRange = Nothing
                        mySheet = Nothing
                        myExcel = Nothing
                        xqrefs = Nothing
                        xAnswers = Nothing
                        xlist = Nothing
                        xresponse = Nothing
                        myXD = Nothing
                        ' After the references are set to Nothing, GC.Collect lets the runtime
                        ' wrappers for the Excel objects be finalized.
                        GC.Collect()
                        Cursor.Current = Cursors.Default
                        Return
                    Else
                        ' The bar shows the number of questions already finished. Any exception
                        ' from setting it, such as a value above Maximum, is swallowed by the
                        ' empty Catch.
                        m_frmMain.PBar.Value = quesCount
                    End If
                Catch
                End Try
                ' DoEvents lets the form repaint and handle a cancel click, which is what sets
                ' m_bCancelReport for the next check.
                System.Windows.Forms.Application.DoEvents()
                iLen = 0
                Dim qType As String

                Dim sQuesTitle As String
                ' Vertical-tab characters are removed from the question text before it is written
                ' into the merged title cell.
                sQuesTitle = Replace(xlist.SelectSingleNode("text").InnerText, Chr(11), "")
                ' The trimmed type attribute picks the branch. E and M get a title only, an empty
                ' type writes nothing, and every other type gets tallied rows.
                qType = Trim(xlist.GetAttribute("type"))

                Select Case qType
                    ' Essay and moment questions are not tallied. Only the numbered title with its
                    ' localized suffix is written.
                    Case "E", "M"
                        Select Case qType
                            Case "E"
                                sQuesTitle = sQuesTitle & " " & LanguageInitialization.DISPLAYTEXT.Item("Essay")
                            Case "M"
                                sQuesTitle = sQuesTitle & " " & LanguageInitialization.DISPLAYTEXT.Item("Moment")
                        End Select

                        ' Titles longer than 90 characters merge extra rows below. The Double
                        ' result of Len / 90 is rounded to even when assigned to the Integer, so
                        ' 135 characters give 2 extra rows and 200 characters also give 2.
                        If Len(sQuesTitle) > 90 Then
                            iRowHeight = Len(sQuesTitle) / 90
                            myRange = mySheet.Range("A" & ln & ":I" & ln + iRowHeight)
                            ln += iRowHeight
                        Else
                            myRange = mySheet.Range("A" & ln & ":I" & ln)
                        End If

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .Font.Bold = True
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            ' The question number is quesCount + 1, so every child node uses up a
                            ' number, including ones that write nothing.
                            .FormulaR1C1 = quesCount + 1 & ".)  " & sQuesTitle
                        End With
                        ln += 2

                    ' An empty type writes no rows. quesCount still goes up, so the next title's
                    ' number skips one.
                    Case ""

                    Case Else
                        Select Case qType
                            Case "F"
                                sQuesTitle = sQuesTitle & " " & LanguageInitialization.DISPLAYTEXT.Item("FillBlank")
                                ' ReDim(2) gives slots 0 to 2. Slot 1 collects keyword matches and
                                ' slot 2 collects other non-blank answers.
                                ReDim iTotAnsCount(2)
                                xAnswers = xlist.SelectSingleNode("keywords")
                                Dim arrKeywords() As String = Nothing
                                Dim kwWeight As Integer = 0
                                sKeywords = ""
                                ' With no keywords element, arrKeywords stays Nothing and every
                                ' non-blank answer is counted as a keyword match at the check
                                ' below.
                                If Not xAnswers Is Nothing Then
                                    arrKeywords = Split(xAnswers.InnerText, ";")
                                    sKeywords = xAnswers.InnerText
                                    Try
                                        If IsNumeric(xAnswers.GetAttribute("value")) Then
                                            kwWeight = Val(xAnswers.GetAttribute("value"))
                                        ElseIf xAnswers.GetAttribute("value") = "Correct" Then
                                            kwWeight = 100
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If

                                ' The loop walks every child node of responses, but only elements
                                ' named response are counted.
                                For Each xresponse In xlist.SelectSingleNode("responses")
                                    If xresponse.Name = "response" Then
                                        If objLocName.HasParticipants = True Then
                                            ' Line breaks are stripped from the location attribute
                                            ' before it is looked up. If no participants are
                                            ' loaded, intLocIndex keeps whatever value it already
                                            ' had.
                                            intLocIndex = Array.IndexOf(objLocName.LocIndex, xresponse.GetAttribute("location").Replace(vbCrLf, "").Replace(Chr(13), "").Replace(Chr(10), ""))
                                        End If
                                        ' For example, response text "x,5,a;b;" gives arrResp =
                                        ' {"a","b",""} and arrComma(1) = "5". The loop below then
                                        ' covers units 5 and 6.
                                        arrResp = Split(xresponse.InnerText.Substring(xresponse.InnerText.LastIndexOf(",") + 1), ";")
                                        arrComma = Split(xresponse.InnerText, ",")
                                        Try
                                            ' intUnitBase is an Integer, so the second comma field
                                            ' is converted to a number. It is the base that jIndex
                                            ' is added to when looking up the voter's unit in
                                            ' UnitIDIndex. If the field is missing or not numeric,
                                            ' the exception is ignored and the value from the
                                            ' previous response stays.
                                            intUnitBase = arrComma(1)
                                        Catch ex As Exception

                                        End Try
                                        ' The fill-in-blank and matching loops stop one entry
                                        ' before the end of arrResp. The loop for other types at
                                        ' 356 includes the last entry.
                                        For jIndex = 0 To UBound(arrResp) - 1
                                            If objLocName.HasParticipants = True And intLocIndex <> -1 Then
                                                intVal = Array.IndexOf(objLocName.Location(intLocIndex).UnitIDIndex, intUnitBase + jIndex)
                                                If intVal <> -1 Then
                                                    ' The vote-weight column is found in HeaderNameHash
                                                    ' under the localized VoteWeight header text. Val of
                                                    ' that field is used, and 0 or a non-numeric value
                                                    ' becomes 1.
                                                    If objLocName.HeaderNameHash.ContainsKey(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight")) Then
                                                        intVoteWeight = Val(objLocName.Location(intLocIndex).Participant(intVal).Pfields(objLocName.HeaderNameHash.Item(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight"))))
                                                        If intVoteWeight = 0 Then
                                                            intVoteWeight = 1
                                                        End If
                                                    Else
                                                        intVoteWeight = 1
                                                    End If
                                                Else
                                                    intVoteWeight = 1
                                                End If
                                            Else
                                                intVoteWeight = 1
                                            End If
                                            ' A "-" or blank entry is treated as no answer. It
                                            ' adds to neither iLen nor any tally slot.
                                            If Trim(arrResp(jIndex)) <> "-" AndAlso Trim(arrResp(jIndex)) <> "" Then
                                                iLen = iLen + intVoteWeight
                                            End If

                                            ' CheckKeywords decides which slot a non-blank answer
                                            ' goes into: slot 1 when it returns True, slot 2
                                            ' otherwise.
                                            If arrKeywords Is Nothing OrElse CheckKeywords(arrKeywords, arrResp(jIndex)) Then
                                                If Trim(arrResp(jIndex)) <> "-" AndAlso Trim(arrResp(jIndex)) <> "" Then
                                                    iTotAnsCount(1) = iTotAnsCount(1) + intVoteWeight
                                                End If
                                            Else
                                                If Trim(arrResp(jIndex)) <> "-" AndAlso Trim(arrResp(jIndex)) <> "" Then
                                                    iTotAnsCount(2) = iTotAnsCount(2) + intVoteWeight
                                                End If
                                            End If
                                            ' For fill-in-blank the array's upper bound is 2, so
                                            ' this copy never runs here.
                                            If UBound(iTotAnsCount) > 9 Then
                                                iTotAnsCount(10) = iTotAnsCount(0)
                                            End If
                                        Next
                                    End If
                                Next

                            ' For matching questions, the answers count sets the upper bound.
                            ' Slots 0 to count then hold responses by how many items were placed
                            ' correctly.
                            Case "H"
                                sQuesTitle += " " & LanguageInitialization.DISPLAYTEXT.Item("Matching")
                                xAnswers = xlist.SelectSingleNode("answers")
                                ReDim iTotAnsCount(Val(xAnswers.GetAttribute("count")))
                                ' The keywords text holds the correct sequence separated by
                                ' semicolons. Position k of a response is compared with keyword k.
                                Dim arrAnswers() As String = Split(xlist.SelectSingleNode("keywords").InnerText, ";")
                                If arrAnswers.Length > 0 Then
                                    For Each xresponse In xlist.SelectSingleNode("responses")
                                        If xresponse.Name = "response" Then
                                            If objLocName.HasParticipants = True Then
                                                intLocIndex = Array.IndexOf(objLocName.LocIndex, xresponse.GetAttribute("location").Replace(vbCrLf, "").Replace(Chr(13), "").Replace(Chr(10), ""))
                                            End If
                                            arrResp = Split(xresponse.InnerText.Substring(xresponse.InnerText.LastIndexOf(",") + 1), ";")
                                            arrComma = Split(xresponse.InnerText, ",")
                                            Try
                                                intUnitBase = arrComma(1)
                                            Catch ex As Exception

                                            End Try
                                            For jIndex = 0 To UBound(arrResp) - 1
                                                jCounter = 0
                                                ' Only numeric entries are counted, so "-" and blank
                                                ' entries add nothing to the totals.
                                                If IsNumeric(arrResp(jIndex)) Then
                                                    If objLocName.HasParticipants = True And intLocIndex <> -1 Then
                                                        intVal = Array.IndexOf(objLocName.Location(intLocIndex).UnitIDIndex, intUnitBase + jIndex)
                                                        If intVal <> -1 Then
                                                            If objLocName.HeaderNameHash.ContainsKey(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight")) Then
                                                                intVoteWeight = Val(objLocName.Location(intLocIndex).Participant(intVal).Pfields(objLocName.HeaderNameHash.Item(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight"))))
                                                                If intVoteWeight = 0 Then
                                                                    intVoteWeight = 1
                                                                End If
                                                            Else
                                                                intVoteWeight = 1
                                                            End If
                                                        Else
                                                            intVoteWeight = 1
                                                        End If
                                                    Else
                                                        intVoteWeight = 1
                                                    End If
                                                    ' With keywords "2;1;3", response "213" matches all
                                                    ' three positions (jCounter = 3) and response "231"
                                                    ' matches only the first (jCounter = 1).
                                                    For kCounter = 1 To Len(arrResp(jIndex))
                                                        If Val(Mid(arrResp(jIndex), kCounter, 1)) = Val(arrAnswers(kCounter - 1)) Then
                                                            jCounter = jCounter + 1
                                                        End If
                                                    Next
                                                    ' Each matching response adds its weight once to the
                                                    ' slot for its match count and once to iLen.
                                                    iTotAnsCount(jCounter) = iTotAnsCount(jCounter) + intVoteWeight
                                                    iLen = iLen + intVoteWeight
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            ' Other question types are tallied by answer digit. The answers count
                            ' sets the array size, and the zero flag moves it down by one for
                            ' zero-based digits.
                            Case Else
                                xAnswers = xlist.SelectSingleNode("answers")
                                If zero Then
                                    ' With zero-based answers and count 4, the slots are 0 to 3,
                                    ' one for each digit 0 to 3.
                                    ReDim iTotAnsCount(Val(xAnswers.GetAttribute("count")) - 1)
                                Else
                                    ' With one-based answers and count 4, the slots are 0 to 4.
                                    ' The rows read slots 1 to 4.
                                    ReDim iTotAnsCount(Val(xAnswers.GetAttribute("count")))
                                End If
                                For Each xresponse In xlist.SelectSingleNode("responses")
                                    If xresponse.Name = "response" Then
                                        If objLocName.HasParticipants = True Then
                                            intLocIndex = Array.IndexOf(objLocName.LocIndex, xresponse.GetAttribute("location").Replace(vbCrLf, "").Replace(Chr(13), "").Replace(Chr(10), ""))
                                        End If
                                        arrResp = Split(xresponse.InnerText.Substring(xresponse.InnerText.LastIndexOf(",") + 1), ";")
                                        arrComma = Split(xresponse.InnerText, ",")
                                        Try
                                            intUnitBase = arrComma(1)
                                        Catch ex As Exception

                                        End Try
                                        ' This loop runs to UBound(arrResp), so the final
                                        ' semicolon piece is checked too. A blank piece fails
                                        ' IsNumeric and adds nothing.
                                        For jIndex = 0 To UBound(arrResp)
                                            If IsNumeric(arrResp(jIndex)) Then
                                                If objLocName.HasParticipants = True And intLocIndex <> -1 Then
                                                    intVal = Array.IndexOf(objLocName.Location(intLocIndex).UnitIDIndex, intUnitBase + jIndex)
                                                    If intVal <> -1 Then
                                                        If objLocName.HeaderNameHash.ContainsKey(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight")) Then
                                                            intVoteWeight = Val(objLocName.Location(intLocIndex).Participant(intVal).Pfields(objLocName.HeaderNameHash.Item(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight"))))
                                                            If intVoteWeight = 0 Then
                                                                intVoteWeight = 1
                                                            End If
                                                        Else
                                                            intVoteWeight = 1
                                                        End If
                                                    Else
                                                        intVoteWeight = 1
                                                    End If
                                                Else
                                                    intVoteWeight = 1
                                                End If
                                                ' Each character of an entry is one chosen answer
                                                ' digit. A multi-select entry such as "13" adds the
                                                ' weight to slots 1 and 3 and adds the weight twice
                                                ' to iLen, so percentages are of selections. A digit
                                                ' outside the array is skipped by the empty Catch
                                                ' but still adds to iLen.
                                                For kCounter = 1 To Len(arrResp(jIndex))
                                                    Try
                                                        iTotAnsCount(Val(Mid(arrResp(jIndex), kCounter, 1))) = iTotAnsCount(Val(Mid(arrResp(jIndex), kCounter, 1))) + intVoteWeight
                                                    Catch
                                                    End Try
                                                    iLen = iLen + intVoteWeight
                                                Next
                                                ' With ten one-based answers the rows read slots 1
                                                ' to 10, and a single character cannot be 10. So the
                                                ' tally for digit 0 is copied into slot 10, where it
                                                ' appears as the tenth answer row.
                                                If UBound(iTotAnsCount) > 9 Then
                                                    iTotAnsCount(10) = iTotAnsCount(0)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                        End Select
                        ' The title is written after tallying, using the same 90-character wrap
                        ' rule as the essay branch.
                        If Len(sQuesTitle) > 90 Then
                            iRowHeight = Len(sQuesTitle) / 90
                            myRange = mySheet.Range("A" & ln & ":I" & ln + iRowHeight)
                            ln += iRowHeight
                        Else
                            myRange = mySheet.Range("A" & ln & ":I" & ln)
                        End If

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .Font.Bold = True
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .FormulaR1C1 = quesCount + 1 & ".)  " & sQuesTitle
                        End With
                        ln += 1

                        myRange = mySheet.Range("H" & ln & ":I" & ln)

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .Merge()

                            If qType = "H" Then
                                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("ResQuesMatches")
                            Else
                                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Resps")
                            End If

                            .Font.Bold = True
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                        End With
                        ln += 1

                        myRange = mySheet.Range("H" & ln & ":H" & ln)
                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .FormulaR1C1 = "(" & LanguageInitialization.DISPLAYTEXT.Item("Perc") & ")"
                            .Font.Bold = True
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                        End With

                        myRange = mySheet.Range("I" & ln & ":I" & ln)
                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .FormulaR1C1 = "(" & LanguageInitialization.DISPLAYTEXT.Item("Cnt") & ")"
                            .Font.Bold = True
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                        End With

                        ln += 1

                        ' The output rows start from the same base the tallies used: slot 0 for
                        ' zero-based answers and slot 1 otherwise.
                        If zero Then
                            qCounter = 0
                        Else
                            qCounter = 1
                        End If

                        Select Case qType
                            Case "F"
                                ' Fill-in-blank always writes two rows. The keyword row reads slot
                                ' qCounter and the "other" row reads the next slot, which is slots
                                ' 1 and 2 when zero is False.
                                For kCounter = 1 To 2
                                    If kCounter = 1 Then
                                        strAnswer = LanguageInitialization.DISPLAYTEXT.Item("KeyWds") & ": " & sKeywords
                                    Else
                                        strAnswer = LanguageInitialization.DISPLAYTEXT.Item("RespOther") & ": "
                                    End If

                                    If kCounter = 1 Then
                                        If sKeywords <> "" Then
                                            showKey = True
                                        Else
                                            showKey = False
                                        End If
                                    Else
                                        showKey = False
                                    End If

                                    If Len(strAnswer) > 60 Then
                                        iRowHeight = Len(strAnswer) / 60
                                        For iCounter = ln To ln + iRowHeight
                                            myRange = mySheet.Range("H" & iCounter & ":H" & iCounter)
                                            With myRange
                                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            End With

                                            myRange = mySheet.Range("I" & iCounter & ":I" & iCounter)
                                            With myRange
                                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            End With
                                        Next
                                        myRange = mySheet.Range("A" & ln & ":F" & ln + iRowHeight)
                                        ln += iRowHeight
                                    Else
                                        myRange = mySheet.Range("A" & ln & ":F" & ln)
                                    End If
                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        ' The "@" text format stops Excel from reading the label
                                        ' as a number, date or formula.
                                        .Cells.NumberFormat = "@"
                                        .FormulaR1C1 = strAnswer
                                    End With

                                    myRange = mySheet.Range("I" & ln & ":I" & ln)
                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        ' Because ln was already moved down for a wrapped label,
                                        ' the count and percent land on the label's last row.
                                        .FormulaR1C1 = iTotAnsCount(qCounter)
                                    End With

                                    myRange = mySheet.Range("H" & ln & ":H" & ln)
                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        ' This is the percent of the weighted total, rounded to
                                        ' two places, so 3 of 8 gives 37.5%. When nothing was
                                        ' counted, iLen is 0 and 0% is shown.
                                        .FormulaR1C1 = If(iLen = 0, 0, Round(iTotAnsCount(qCounter) / iLen * 100, 2)) & "%"
                                    End With

                                    ln += 1
                                    qCounter += 1
                                Next

                            Case "H"
                                ' Matching rows run from a full match down to zero matches. Only
                                ' the first row, the full match, is highlighted, and each label
                                ' reads "k/n".
                                For kCounter = UBound(iTotAnsCount) To 0 Step -1
                                    myRange = mySheet.Range("A" & ln & ":F" & ln)

                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If kCounter = UBound(iTotAnsCount) Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .Cells.NumberFormat = "@"
                                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("ResQuesMatched") & " " & kCounter & "/" & UBound(iTotAnsCount)
                                    End With

                                    myRange = mySheet.Range("I" & ln & ":I" & ln)

                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If kCounter = UBound(iTotAnsCount) Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .FormulaR1C1 = iTotAnsCount(kCounter)
                                    End With

                                    myRange = mySheet.Range("H" & ln & ":H" & ln)
                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If kCounter = UBound(iTotAnsCount) Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        ' This is the share of weighted responses with exactly
                                        ' kCounter matches, rounded to two decimal places.
                                        .FormulaR1C1 = Round(iTotAnsCount(kCounter) / iLen * 100, 2) & "%"
                                    End With

                                    ln += 1
                                Next

                            Case Else

                                ' Each child of the answers element gives one row. Their order has
                                ' to line up with the tally slots from qCounter upward.
                                For Each xresponse In xAnswers
                                    strAnswer = xresponse.SelectSingleNode("text").InnerText
                                    ' AndAlso makes sure the value is compared with 0 only when it
                                    ' is numeric. A value of "correct" in any letter case also
                                    ' highlights the row.
                                    If (IsNumeric(xresponse.GetAttribute("value")) AndAlso xresponse.GetAttribute("value") > 0) OrElse (xresponse.GetAttribute("value").ToUpper() = "CORRECT") Then
                                        showKey = True
                                    Else
                                        showKey = False
                                    End If

                                    If Len(strAnswer) > 60 Then
                                        iRowHeight = Len(strAnswer) / 60
                                        For iCounter = ln To ln + iRowHeight
                                            myRange = mySheet.Range("H" & iCounter & ":H" & iCounter)

                                            With myRange
                                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            End With

                                            myRange = mySheet.Range("I" & iCounter & ":I" & iCounter)

                                            With myRange
                                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            End With
                                        Next
                                        myRange = mySheet.Range("A" & ln & ":F" & ln + iRowHeight)
                                        ln += iRowHeight
                                    Else
                                        myRange = mySheet.Range("A" & ln & ":F" & ln)
                                    End If

                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .Cells.NumberFormat = "@"
                                        .FormulaR1C1 = strAnswer
                                    End With

                                    myRange = mySheet.Range("I" & ln & ":I" & ln)

                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .FormulaR1C1 = iTotAnsCount(qCounter)
                                    End With

                                    myRange = mySheet.Range("H" & ln & ":H" & ln)
                                    With myRange
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        If showKey Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        ' Each answer's share of iLen is given as a percentage
                                        ' rounded to two decimal places. With multi-select
                                        ' responses, iLen counts selections.
                                        .FormulaR1C1 = Round(iTotAnsCount(qCounter) / iLen * 100, 2) & "%"
                                    End With
                                    ln += 1
                                    qCounter += 1
                                Next
                        End Select

                        myRange = mySheet.Range("G" & ln & ":G" & ln)

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Tots")
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Font.Bold = True
                        End With

                        myRange = mySheet.Range("I" & ln & ":I" & ln)

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlRight
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .MergeCells = False
                            .WrapText = True
                            .Merge()
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            .FormulaR1C1 = iLen
                        End With

                        myRange = mySheet.Range("H" & ln & ":H" & ln)

                        With myRange
                            .HorizontalAlignment = Excel.Constants.xlRight
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .MergeCells = False
                            .WrapText = True
                            .Merge()
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("100%")
                        End With
                        ' Two blank rows are left after the Totals row before the next question.
                        ln += 3
                End Select
                ' quesCount goes up for every question node, whatever its type, and feeds both the
                ' numbering and the progress bar.
                quesCount += 1
            Next
        End If

        Try
            ' &P and &N are Excel's page-number and page-count footer codes. Any error while
            ' setting the footer is ignored.
            mySheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch
        End Try
        ' This adds a string custom property to the workbook, named by the localized TurnRepType
        ' text, with the localized report name as its value.
        myExcel.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT.Item("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT.Item("ResByQues"))
        myExcel.ActiveWindow.DisplayGridlines = False

        If Bundled Then
            ' The bundle file is named after m_iReportBundNum in the Bundle folder under
            ' USERAPPDATA. The workbook is then closed and Excel quit.
            myExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            myExcel.ActiveWorkbook.Close()
            myExcel.Quit()
        Else
            ' In the non-bundled case the workbook stays unsaved and open in a visible Excel
            ' window for the user.
            myExcel.Visible = True
        End If

        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ' The range, sheet and application references are released and cleared on the normal path,
        ' just as on the cancel path.
        ReleaseCOMObjects(myRange)
        ReleaseCOMObjects(mySheet)
        ReleaseCOMObjects(myExcel)
        myRange = Nothing
        mySheet = Nothing
        myExcel = Nothing
        xqrefs = Nothing

        xAnswers = Nothing
        xlist = Nothing

        xresponse = Nothing

        myXD = Nothing
        GC.Collect()

        Cursor.Current = Cursors.Default

    End Sub
#End Region

End Module
