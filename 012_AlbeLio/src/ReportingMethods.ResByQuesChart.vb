' Builds an Excel workbook that reports, question by question, how the responses in a session were
' spread, reading them from the session XML file in the given folder. For each question it tallies
' responses into a weight array, indexed by answer digit, by keyword match or by number of correct
' matches. It then writes the answer rows with their counts and percentages and places an exploded
' pie chart beside the block. One running row counter lays out every question type. Per-question
' arrays record which row holds each answer and which rows are highlighted, so the percentage and
' chart steps can find them. Participant vote weights are loaded before the loop, the main form's
' progress bar and cancel flag are polled once per question, and COM references are released on
' the cancel path and at the normal end.
Imports ChilkatCrypt2DotNet4
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Xml

Partial Public Module ReportingMethods

#Region "Excel Reports"

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. When Bundled is True the workbook is saved into
    ''' the bundle folder and Excel is closed; otherwise Excel is left visible and open for the
    ''' user.
    ''' </summary>
    Public Sub ExcelResByQuesChart(ByVal Path As String, Optional Bundled As Boolean = False)
        ' Starts a new Excel instance owned by this method, so every exit path below must quit it
        ' or release it.
        Dim App As New Microsoft.Office.Interop.Excel.ApplicationClass()
        Dim Sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim Range As Microsoft.Office.Interop.Excel.Range
        Dim XDocument As New System.Xml.XmlDocument
        Dim XQuestions As System.Xml.XmlElement
        Dim XQuestion As System.Xml.XmlElement
        Dim XAnswers As System.Xml.XmlElement
        Dim XAnswer As System.Xml.XmlElement
        Dim chtObj As Microsoft.Office.Interop.Excel.ChartObject
        Dim srsObj As Microsoft.Office.Interop.Excel.Series
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim h As Integer
        Dim m As Integer
        Dim bZeroBased As Boolean
        Dim iMsgLen As Integer
        Dim iMsgLens As Integer
        Dim dWeights() As Integer
        Dim iCount As Integer
        Dim dAvgFactor As Double
        Dim iSortCount As Integer
        Dim iWeight As Integer
        Dim sKeyStr As String
        Dim bHasKeyColor As Boolean
        Dim iQCount As Integer
        Dim iOutStart As Integer
        Dim iOutCount() As Integer
        Dim iTotOut As Integer
        Dim iInStart As Integer
        Dim iInCount As Integer
        Dim iThresh As Integer
        Dim iPosInOut As Integer
        Dim iCurLoc As Integer
        Dim iUnitId As Integer
        Dim iComma As Integer
        Dim iResp As Integer
        Dim iUbound As Integer
        Dim iLineCount As Integer
        Dim optResponse As Object
        Dim optID As Object
        Dim optIndex As Object
        Dim iHasTrueFalse As Integer
        Dim iInIndex As Integer
        Dim iOutIndex As Integer
        Dim iIterate As Integer
        Dim PInfo As TPReportsOther.ParticipantList
        Dim strResp As String
        Dim strWork As String
        Dim foundCell() As Integer
        Dim tmprng As String
        Dim KeyWords As System.Xml.XmlElement
        Dim QKeywordArray() As String
        Dim strQuestion As String
        Dim strType As String
        Dim iResponseNum As Integer
        Dim MName As String
        Dim RespStr() As String
        Dim OtherStr() As String
        Dim strWeights() As String
        Dim TxtName As String
        Dim typeName As String
        Dim hasWeightHeader As Boolean
        Dim thisWeight As Integer
        Dim iAColLen As Integer
        Dim iAColChar As Integer
        Dim keyStrRes As String
        Dim iCorrectAns As Integer
        Dim b_IsText As Boolean
        Dim iAnswerNum As Integer
        Dim dCorrect As Double
        Dim bTotCorrect As Boolean
        Dim iTotCorrect As Integer
        Dim iTotIDCorrect As Integer
        Dim keyStrTot As String
        Dim activeSheet As String
        Dim otherSheet As String
        Dim sheetseries As String

        ' The wait cursor stays until the load failure path, the cancel path or the normal end
        ' resets it.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            ' If the session file is missing or malformed, the exception text is shown and Excel
            ' is shut down before anything is written.
            XDocument.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            App.Quit()
            ReleaseCOMObjects(App)
            App = Nothing
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        App.Workbooks.Add()
        ' The returned name becomes the first sheet's name and is used again below to fetch that
        ' sheet by name.
        MName = CheckReportNameLength(DISPLAYTEXT("ResQuesChartName"))

        ' Renames the first default sheet to the report name and hides the second and third. If
        ' the new workbook has fewer sheets, the later cases simply never run.
        For i = 1 To App.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    activeSheet = App.ActiveWorkbook.Sheets(i).name
                    App.ActiveWorkbook.Sheets(activeSheet).Name = MName
                Case 2
                    otherSheet = App.ActiveWorkbook.Sheets(i).name
                    App.ActiveWorkbook.Sheets(otherSheet).Visible = False
                Case 3
                    sheetseries = App.ActiveWorkbook.Sheets(i).name
                    App.ActiveWorkbook.Sheets(sheetseries).Visible = False
            End Select
        Next
        Sheet = App.ActiveWorkbook.Sheets(MName)
        Sheet.Cells.HorizontalAlignment = -4131 'xlLeft
        SetExcelFontFormat(Sheet)

        ' Rows 1, 3 and 4 hold the title, session name and creation time, each merged across
        ' columns A to I. The title is centred (-4108); the other two are left aligned.
        Range = Sheet.Range("A1:I1")
        With Range
            .HorizontalAlignment = -4108
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("ResQuesChartTitle")
            .Font.Bold = True
        End With

        Range = Sheet.Range("A3:I3")
        With Range
            .HorizontalAlignment = -4131
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        Range = Sheet.Range("A4:I4")
        With Range
            .HorizontalAlignment = -4131
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' Question blocks start at row 6. From here on, i always points at the next free row.
        i = 6

        ' Loads participant data from the same XML into PInfo. The response loops use it to find
        ' each voter's vote weight.
        FillPartInfo(PInfo, XDocument)

        ' Without a questions element the report keeps only its header rows.
        XQuestions = XDocument.DocumentElement.SelectSingleNode("questions")
        If Not XQuestions Is Nothing Then
            iQCount = 1
            ' Val of a missing count attribute gives 0, which also becomes the progress bar
            ' maximum.
            iCount = Val(XQuestions.GetAttribute("count"))
            m_frmMain.PBar.Visible = True
            m_frmMain.PBar.Maximum = iCount

            For Each XQuestion In XQuestions.ChildNodes
                ' The attribute text is converted to Boolean. A missing or empty attribute means
                ' answers are numbered from 1, so index 0 of the weight array goes unused.
                If XQuestion.HasAttribute("zerobased") AndAlso XQuestion.GetAttribute("zerobased") <> "" Then
                    bZeroBased = XQuestion.GetAttribute("zerobased")
                Else
                    bZeroBased = False
                End If

                ' If the XML has more questions than its count attribute says, setting the
                ' progress value above Maximum throws, and the empty Catch swallows that.
                Try
                    m_frmMain.PBar.Value = iQCount
                    System.Windows.Forms.Application.DoEvents()

                    ' The flag is read after DoEvents has let pending UI messages run. It is
                    ' cleared so the next report does not start already cancelled.
                    If m_bCancelReport Then
                        m_bCancelReport = False
                        'User selected "Cancel"
                        'try to kill Excel if running
                        'a. close ActiveWorkbook
                        'b. quit the app
                        'c. reset progress bar
                        'd. release objects
                        App.ActiveWorkbook.Close(False)
                        App.Quit()
                        m_frmMain.PBar.Value = 0
                        m_frmMain.PBar.Visible = False

                        ReleaseCOMObjects(srsObj)
                        ReleaseCOMObjects(chtObj)
                        ReleaseCOMObjects(Range)
                        ReleaseCOMObjects(Sheet)
                        ReleaseCOMObjects(App)
                        srsObj = Nothing
                        chtObj = Nothing
                        Range = Nothing
                        Sheet = Nothing
                        App = Nothing
                        XDocument = Nothing
                        XQuestions = Nothing
                        XAnswers = Nothing
                        XQuestion = Nothing
                        XAnswer = Nothing

                        GC.Collect()
                        System.Windows.Forms.Cursor.Current = Cursors.Default

                        Exit Sub
                    End If
                Catch
                End Try
                System.Windows.Forms.Application.DoEvents()
                ' Vertical-tab characters (Chr(11)) are removed from the question text before it
                ' is written to a cell.
                strQuestion = Replace(XQuestion.SelectSingleNode("text").InnerText, Chr(11), "")
                strType = Trim(XQuestion.GetAttribute("type"))

                ' Types E and M get only a header row. An empty type is skipped. F (fill-in) is
                ' tallied by keyword, H (matching) by the number of correct pairs, and every other
                ' type by answer digit; each tallied type gets counts, percentages and a chart.
                Select Case strType
                    Case "E", "M"
                        Select Case strType
                            Case "E"
                                strQuestion = strQuestion & " " & DISPLAYTEXT("Essay")
                            Case "M"
                                strQuestion = strQuestion & " " & DISPLAYTEXT("Moment")
                        End Select
                        l = i - 1

                        ' Long text is given extra merged rows, one per 45 characters. The Integer
                        ' assignment rounds the quotient: 100 characters gives 2.22, so m = 2 and
                        ' the question spans three rows.
                        If Len(strQuestion) > 45 Then
                            m = Len(strQuestion) / 45
                            Range = Sheet.Range("A" & i & ":E" & i + m)
                            i = i + m
                        Else
                            Range = Sheet.Range("A" & i & ":E" & i)
                        End If

                        With Range
                            .HorizontalAlignment = -4131 'xlLeft
                            .VerticalAlignment = -4107 'xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = True
                            .FormulaR1C1 = iQCount & ".)  " & strQuestion
                        End With

                    ' Skips the question without advancing the row, but its number is still used
                    ' up, so numbering shows a gap.
                    Case ""
                        iQCount = iQCount + 1
                        Continue For

                    Case Else 'ResStr = "MC", "MR", "IR", "N"
                        iResponseNum = 0

                        Select Case strType
                            Case "F" 'fill in the blank only

                                strQuestion = strQuestion & " " & DISPLAYTEXT("FillBlank")
                                ' Index 1 counts keyword matches and index 2 counts other answers;
                                ' index 0 stays zero.
                                ReDim dWeights(2)
                                KeyWords = XQuestion.SelectSingleNode("keywords")
                                QKeywordArray = Nothing
                                sKeyStr = ""
                                iSortCount = 0
                                If Not KeyWords Is Nothing Then
                                    ' Keywords are separated by semicolons. When the element is
                                    ' absent, QKeywordArray stays Nothing and every non-blank
                                    ' answer counts as a keyword match.
                                    QKeywordArray = Split(KeyWords.InnerText, ";")
                                    sKeyStr = KeyWords.InnerText
                                    Try
                                        If IsNumeric(KeyWords.GetAttribute("value")) Then
                                            iSortCount = Val(KeyWords.GetAttribute("value"))
                                        Else
                                            If KeyWords.GetAttribute("value") = "Correct" Then
                                                iSortCount = 100
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                For Each XAnswer In XQuestion.SelectSingleNode("responses")
                                    If XAnswer.Name = "response" Then

                                        ' Line breaks are stripped from the location so it matches
                                        ' the entries in LocIndex. k is -1 when the location is
                                        ' unknown.
                                        If PInfo.HasParticipants Then k = Array.IndexOf(PInfo.LocIndex, XAnswer.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""))

                                        ' The text after the last comma is a semicolon list of
                                        ' answers, and the second comma field is the unit id of
                                        ' the first answer. For "x,40,A;B;" iUnitId is 40, RespStr
                                        ' is {"A","B",""}, and the loop below covers indexes 0 to
                                        ' 1, so the empty entry after the final semicolon is
                                        ' skipped.
                                        RespStr = Split(XAnswer.InnerText.Substring(XAnswer.InnerText.LastIndexOf(",") + 1), ";")
                                        strWeights = Split(XAnswer.InnerText, ",")
                                        ' If the second field is missing or not numeric, the error
                                        ' is ignored and iUnitId keeps its value from the previous
                                        ' response.
                                        Try
                                            iUnitId = strWeights(1)
                                        Catch ex As Exception
                                        End Try
                                        For iLineCount = 0 To UBound(RespStr) - 1
                                            If PInfo.HasParticipants And Not k = -1 Then
                                                ' Answer n of this response belongs to unit iUnitId
                                                ' + n. Its position in the location's UnitIDIndex
                                                ' gives the participant whose weight applies.
                                                h = Array.IndexOf(PInfo.Location(k).UnitIDIndex, iUnitId + iLineCount) 'get the response index if still applicable (that is, if we haven't switched units again)
                                                If Not h = -1 Then
                                                    'now that we have the participant, do we use his vote weight instead of 1?
                                                    If PInfo.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) Then
                                                        ' The vote-weight column is found through
                                                        ' HeaderNameHash. Val turns blank or non-numeric
                                                        ' fields into 0, and 0 falls back to 1, so no answer
                                                        ' weighs less than 1.
                                                        thisWeight = Val(PInfo.Location(k).Participant(h).Pfields(PInfo.HeaderNameHash(DISPLAYTEXT("VoteWeight")))) 'yes, default to vote weight
                                                        If thisWeight = 0 Then thisWeight = 1
                                                    Else
                                                        thisWeight = 1
                                                    End If
                                                Else
                                                    thisWeight = 1
                                                End If
                                            Else
                                                thisWeight = 1
                                            End If

                                            ' A dash or blank entry means no answer. It adds
                                            ' nothing to the total or to either bucket.
                                            If Trim(RespStr(iLineCount)) <> "-" AndAlso Trim(RespStr(iLineCount)) <> "" Then
                                                iResponseNum = iResponseNum + thisWeight
                                            End If
                                            If QKeywordArray Is Nothing OrElse CheckKeywords(QKeywordArray, RespStr(iLineCount)) Then
                                                If Trim(RespStr(iLineCount)) <> "-" AndAlso Trim(RespStr(iLineCount)) <> "" Then
                                                    dWeights(1) = dWeights(1) + thisWeight
                                                End If
                                            Else
                                                If Trim(RespStr(iLineCount)) <> "-" AndAlso Trim(RespStr(iLineCount)) <> "" Then
                                                    dWeights(2) = dWeights(2) + thisWeight
                                                End If
                                            End If
                                            If UBound(dWeights) > 9 Then
                                                dWeights(10) = dWeights(0)
                                            End If
                                        Next
                                    End If
                                Next

                            Case "H" ' matching

                                strQuestion += " " & DISPLAYTEXT("Matching")
                                XAnswers = XQuestion.SelectSingleNode("answers")
                                ' Sized count + 1 so that the index is the number of correctly
                                ' matched pairs, from 0 up to the number of items.
                                ReDim dWeights(Val(XAnswers.GetAttribute("count")))
                                ' The keywords hold the correct digit for each position, separated
                                ' by semicolons.
                                QKeywordArray = Split(XQuestion.SelectSingleNode("keywords").InnerText, ";")
                                If QKeywordArray.Length > 0 Then
                                    For Each XAnswer In XQuestion.SelectSingleNode("responses")
                                        If XAnswer.Name = "response" Then
                                            RespStr = Split(XAnswer.InnerText.Substring(XAnswer.InnerText.LastIndexOf(",") + 1), ";")
                                            For iLineCount = 0 To UBound(RespStr) - 1
                                                iCorrectAns = 0
                                                If IsNumeric(RespStr(iLineCount)) Then
                                                    ' Compares each digit of the response with the key
                                                    ' at the same position. With keys 2;1;3, response
                                                    ' "213" scores 3 and "231" scores 1; that bucket is
                                                    ' raised by 1, since matching ignores vote weights.
                                                    For iIterate = 1 To Len(RespStr(iLineCount))
                                                        If Val(Mid(RespStr(iLineCount), iIterate, 1)) = Val(QKeywordArray(iIterate - 1)) Then
                                                            iCorrectAns = iCorrectAns + 1
                                                        End If
                                                    Next
                                                    dWeights(iCorrectAns) = dWeights(iCorrectAns) + 1
                                                    iResponseNum = iResponseNum + 1
                                                End If
                                            Next
                                        End If
                                    Next
                                End If

                            Case Else ' multiple choice or rank; or true/false
                                XAnswers = XQuestion.SelectSingleNode("answers")
                                ' With a count of 4, zero-based questions use indexes 0 to 3.
                                ' Otherwise indexes 0 to 4 are allocated and answers land at 1 to
                                ' 4.
                                If bZeroBased Then
                                    ReDim dWeights(Val(XAnswers.GetAttribute("count")) - 1)
                                Else
                                    ReDim dWeights(Val(XAnswers.GetAttribute("count")))
                                End If

                                For Each XAnswer In XQuestion.SelectSingleNode("responses")
                                    ' Every child except the times element is treated as a
                                    ' response.
                                    If XAnswer.Name <> "times" Then
                                        ' Here the location is looked up even without
                                        ' participants. The weight code below still checks
                                        ' HasParticipants before using k.
                                        k = Array.IndexOf(PInfo.LocIndex, XAnswer.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""))  'CUR_LOC 

                                        RespStr = Split(XAnswer.InnerText.Substring(XAnswer.InnerText.LastIndexOf(",") + 1), ";")
                                        strWeights = Split(XAnswer.InnerText, ",")
                                        Try
                                            iUnitId = strWeights(1)
                                        Catch ex As Exception
                                        End Try
                                        ' This loop runs to the upper bound. The trailing empty
                                        ' entry is filtered out because it is not numeric.
                                        For iLineCount = 0 To UBound(RespStr)
                                            If IsNumeric(RespStr(iLineCount)) Then
                                                'get the response index if still applicable (that is, if we haven't switched units again)
                                                If PInfo.HasParticipants And Not k = -1 Then
                                                    h = Array.IndexOf(PInfo.Location(k).UnitIDIndex, iUnitId + iLineCount) 'get the response index if still applicable (that is, if we haven't switched units again)
                                                    If Not h = -1 Then
                                                        'now that we have the participant, do we use his vote weight instead of 1?
                                                        If PInfo.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) Then
                                                            thisWeight = Val(PInfo.Location(k).Participant(h).Pfields(PInfo.HeaderNameHash(DISPLAYTEXT("VoteWeight")))) 'yes, default to vote weight
                                                            If thisWeight = 0 Then thisWeight = 1
                                                        Else
                                                            thisWeight = 1
                                                        End If
                                                    Else
                                                        thisWeight = 1
                                                    End If
                                                Else
                                                    thisWeight = 1
                                                End If

                                                ' Each digit of the response is an answer index, so
                                                ' multi-select or ranked responses credit every
                                                ' digit. Response "13" with weight 2 adds 2 to
                                                ' indexes 1 and 3 and 4 to the total.
                                                For iIterate = 1 To Len(RespStr(iLineCount))
                                                    ' Digits outside the array are dropped by the empty
                                                    ' Catch, yet they still add to iResponseNum. Shares
                                                    ' then add up to less than 100%.
                                                    Try
                                                        dWeights(Val(Mid(RespStr(iLineCount), iIterate, 1))) = dWeights(Val(Mid(RespStr(iLineCount), iIterate, 1))) + thisWeight
                                                    Catch
                                                    End Try
                                                    iResponseNum = iResponseNum + thisWeight
                                                Next
                                                If UBound(dWeights) > 9 Then
                                                    dWeights(10) = dWeights(0)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next

                        End Select

                        ' Remembers the row just above this block so the block can be padded to a
                        ' minimum height once the chart is placed.
                        l = i - 1

                        ' Converts the starting row into a vertical offset in points for the
                        ' chart's Top. Row 6 gives 77.25, stored as 77.
                        iAColLen = (i * 12.875)

                        If Len(strQuestion) > 45 Then
                            m = Len(strQuestion) / 45
                            Range = Sheet.Range("A" & i & ":E" & i + m)
                            i = i + m
                        Else
                            Range = Sheet.Range("A" & i & ":E" & i)
                        End If

                        With Range
                            .HorizontalAlignment = -4131 'xlLeft
                            .VerticalAlignment = -4107 'xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = True
                            ' Border index 9 is the bottom edge and -4119 is a double line,
                            ' underlining the question and the column heading.
                            .Borders(9).LineStyle = -4119
                            .FormulaR1C1 = iQCount & ".)  " & strQuestion
                        End With

                        Range = Sheet.Range("F" & i & ":G" & i)
                        With Range
                            .Borders(9).LineStyle = -4119
                            .HorizontalAlignment = -4108
                            .VerticalAlignment = -4107
                            .Merge()
                            If strType = "H" Then
                                .FormulaR1C1 = DISPLAYTEXT("ResQuesMatches")
                            Else
                                .FormulaR1C1 = DISPLAYTEXT("Resps")
                            End If

                            .Font.Bold = True
                        End With

                        ' Leaves one empty row between the heading and the first answer row.
                        i = i + 2

                        ' j starts at the same origin as the weight array, so row j shows
                        ' dWeights(j).
                        If bZeroBased Then
                            j = 0
                        Else
                            j = 1
                        End If

                        Select Case strType
                            Case "F" 'fill in

                                ' Writes exactly two rows: the keyword row, highlighted when
                                ' keywords exist, and the row for all other answers.
                                For iIterate = 1 To 2

                                    ReDim Preserve foundCell(j)
                                    ReDim Preserve iOutCount(j)
                                    If iIterate = 1 Then
                                        strWork = DISPLAYTEXT("KeyWds") & ": " & sKeyStr
                                    Else
                                        strWork = DISPLAYTEXT("RespOther") & ": "
                                    End If

                                    ' Makes sure foundCell reaches index 2 whichever origin j
                                    ' started from.
                                    ReDim Preserve foundCell(2)
                                    If iIterate = 1 Then
                                        bHasKeyColor = (sKeyStr <> "")
                                    Else
                                        bHasKeyColor = False
                                    End If
                                    ' Row labels are cut to 45 characters plus an ellipsis so they
                                    ' fit the merged A to E cell.
                                    If Len(strWork) > 45 Then strWork = strWork.Substring(0, 45) & "..."
                                    Range = Sheet.Range("A" & i & ":E" & i)
                                    With Range
                                        .HorizontalAlignment = -4131 'xlLeft
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If bHasKeyColor Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .Cells.NumberFormat = "@"
                                        .FormulaR1C1 = strWork
                                    End With

                                    Range = Sheet.Range("F" & i & ":F" & i)
                                    With Range
                                        .HorizontalAlignment = -4152 'xlRight
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If bHasKeyColor Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                            ' iOutCount keeps the row number of highlighted
                                            ' answers and -1 for others. The percentage step reads
                                            ' it to highlight the matching column G cell.
                                            iOutCount(j) = i
                                        Else
                                            iOutCount(j) = -1
                                        End If
                                        .FormulaR1C1 = dWeights(j)
                                    End With
                                    foundCell(j) = i
                                    i = i + 1
                                    j = j + 1
                                Next

                            Case "H" ' matching
                                ' Rows run from all pairs matched down to none. foundCell(j)
                                ' therefore holds the row for dWeights(UBound - j), which is why
                                ' the percentage step reads the array in reverse.
                                ReDim foundCell(UBound(dWeights))
                                ReDim iOutCount(UBound(dWeights))
                                j = 0
                                For iIterate = UBound(dWeights) To 0 Step -1

                                    If Len(strWork) > 45 Then strWork = strWork.Substring(0, 45) & "..."
                                    Range = Sheet.Range("A" & i & ":E" & i)
                                    With Range
                                        .HorizontalAlignment = -4131 'xlLeft
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If iIterate = UBound(dWeights) Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .Cells.NumberFormat = "@"
                                        ' The label shows matched pairs over total, such as 2/3
                                        ' for two of three pairs correct.
                                        .FormulaR1C1 = DISPLAYTEXT("ResQuesMatched") & " " & iIterate & "/" & UBound(dWeights)
                                    End With

                                    Range = Sheet.Range("F" & i & ":F" & i)
                                    With Range
                                        .HorizontalAlignment = -4152 'xlRight
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If iIterate = UBound(dWeights) Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .FormulaR1C1 = dWeights(iIterate)
                                    End With

                                    foundCell(j) = i
                                    ' Only the first row, where every pair was matched, is flagged
                                    ' as highlighted.
                                    If j = 0 Then
                                        iOutCount(0) = i
                                    Else
                                        iOutCount(j) = -1
                                    End If
                                    j = j + 1
                                    i = i + 1
                                Next

                            Case Else ' multiple choice or rank or T/F
                                ' Walks the answers element read during tallying, so answer order
                                ' gives the row order and the weight index.
                                For Each XAnswer In XAnswers
                                    ReDim Preserve foundCell(j)
                                    ReDim Preserve iOutCount(j)
                                    strWork = XAnswer.SelectSingleNode("text").InnerText

                                    ' An answer is highlighted when its value attribute is a
                                    ' positive number or reads CORRECT in any letter case.
                                    If IsNumeric(XAnswer.GetAttribute("value")) AndAlso XAnswer.GetAttribute("value") > 0 Then
                                        bHasKeyColor = True
                                    ElseIf XAnswer.GetAttribute("value").ToUpper <> "CORRECT" Then
                                        bHasKeyColor = False
                                    Else
                                        bHasKeyColor = True
                                    End If

                                    If Len(strWork) > 45 Then strWork = strWork.Substring(0, 45) & "..."
                                    Range = Sheet.Range("A" & i & ":E" & i)
                                    With Range
                                        .HorizontalAlignment = -4131 'xlLeft
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If bHasKeyColor Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                        End If
                                        .Cells.NumberFormat = "@"
                                        .FormulaR1C1 = strWork
                                    End With

                                    Range = Sheet.Range("F" & i & ":F" & i)
                                    With Range
                                        .HorizontalAlignment = -4152 'xlRight
                                        .VerticalAlignment = -4107 'xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        If bHasKeyColor Then
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.ColorIndex = 50
                                            iOutCount(j) = i
                                        Else
                                            iOutCount(j) = -1
                                        End If
                                        .FormulaR1C1 = dWeights(j)
                                    End With
                                    foundCell(j) = i
                                    i = i + 1
                                    j = j + 1
                                Next
                        End Select

                        ' The totals row puts the label in A, the summed response weight in F and
                        ' the summed percentage in G.
                        Range = Sheet.Range("A" & i & ":A" & i)
                        With Range
                            .HorizontalAlignment = -4131 'xlLeft
                            .FormulaR1C1 = DISPLAYTEXT("Tots")
                            .Font.Bold = True
                        End With

                        Range = Sheet.Range("F" & i & ":F" & i)
                        With Range
                            .HorizontalAlignment = -4152 'xlRight
                            .VerticalAlignment = -4107 'xlBottom
                            .MergeCells = False
                            .Font.Bold = True
                            .FormulaR1C1 = iResponseNum
                        End With

                        ' dAvgFactor adds up each row's share of iResponseNum. Counts 3 and 1 out
                        ' of 4 give 75% and 25%, so the total shows 100%.
                        dAvgFactor = 0
                        If strType = "H" Then
                            ' Forcing zero-based makes the chart range start at foundCell(0),
                            ' which is the all-matched row.
                            bZeroBased = True
                            For iTotCorrect = 0 To UBound(foundCell)
                                'Percent Of All Correct = (# Correct/TotResp)*100
                                dAvgFactor = dAvgFactor + (dWeights(UBound(foundCell) - iTotCorrect) / iResponseNum)

                                Range = Sheet.Range("G" & foundCell(iTotCorrect) & ":G" & foundCell(iTotCorrect))
                                With Range
                                    .HorizontalAlignment = -4152 'xlRight
                                    .VerticalAlignment = -4107 'xlBottom
                                    .MergeCells = False
                                    If iOutCount(iTotCorrect) <> -1 Then
                                        .Font.Bold = True
                                        .Font.Italic = True
                                        .Font.ColorIndex = 50
                                    End If
                                    ' Rounded to two decimals: 1 of 3 shows 33.33%.
                                    .FormulaR1C1 = Math.Round((dWeights(UBound(foundCell) - iTotCorrect) / iResponseNum) * 100, 2) & "%"
                                End With
                            Next
                        Else
                            ' Starts at the same origin as j, so the skipped index 0 of one-based
                            ' questions is not shown.
                            If bZeroBased Then
                                iTotCorrect = 0
                            Else
                                iTotCorrect = 1
                            End If

                            ' When the loop ends, iTotCorrect is one past the last filled row
                            ' index, so the chart range below ends at foundCell(iTotCorrect - 1).
                            Do While iTotCorrect <= UBound(foundCell)
                                dAvgFactor = dAvgFactor + (dWeights(iTotCorrect) / iResponseNum)

                                Range = Sheet.Range("G" & foundCell(iTotCorrect) & ":G" & foundCell(iTotCorrect))
                                With Range
                                    .HorizontalAlignment = -4152 'xlRight
                                    .VerticalAlignment = -4107 'xlBottom
                                    .MergeCells = False
                                    If iOutCount(iTotCorrect) <> -1 Then
                                        .Font.Bold = True
                                        .Font.Italic = True
                                        .Font.ColorIndex = 50
                                    End If
                                    .FormulaR1C1 = Math.Round((dWeights(iTotCorrect) / iResponseNum) * 100, 2) & "%"
                                End With

                                iTotCorrect = iTotCorrect + 1
                            Loop
                        End If

                        Range = Sheet.Range("G" & i & ":G" & i)
                        With Range
                            .HorizontalAlignment = -4152 'xlRight
                            .VerticalAlignment = -4107 'xlBottom
                            .MergeCells = False
                            .Font.Bold = True
                            .FormulaR1C1 = Math.Round(dAvgFactor * 100, 2) & "%"
                        End With
                        ' Moves past the totals row. The chart is placed independently of the row
                        ' counter.
                        i = i + 1
                        ' Left, top, width and height are in points. The chart sits to the right
                        ' of columns A to G, level with the question heading.
                        chtObj = Sheet.ChartObjects.Add(425, iAColLen, 270, 150)
                        With chtObj
                            ' Exploded 3-D pie. The answer labels in A to E become the categories,
                            ' read by columns (argument 2).
                            .Chart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPieExploded
                            If Not bZeroBased Then
                                .Chart.SetSourceData(Sheet.Range("A" & foundCell(1) & ":E" & foundCell(iTotCorrect - 1)), 2)
                            Else
                                .Chart.SetSourceData(Sheet.Range("A" & foundCell(0) & ":E" & foundCell(iTotCorrect - 1)), 2)
                            End If
                            ' The series values are swapped for the count cells in column F, so
                            ' the slices follow the weighted counts rather than the label cells.
                            srsObj = .Chart.SeriesCollection(1)
                            If Not bZeroBased Then
                                Range = Sheet.Range("F" & foundCell(1) & ":F" & foundCell(iTotCorrect - 1))
                            Else
                                Range = Sheet.Range("F" & foundCell(0) & ":F" & foundCell(iTotCorrect - 1))
                            End If
                            srsObj.Values = Range
                            .Chart.HasLegend = True
                            .Chart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
                            srsObj.HasDataLabels = True
                            Dim tmp As Microsoft.Office.Interop.Excel.DataLabels = srsObj.DataLabels
                            For Each tmp1 As Microsoft.Office.Interop.Excel.DataLabel In tmp
                                tmp1.Type = 3 'xlDataLabelsShowPercent
                                tmp1.ShowLegendKey = False
                            Next
                            ' Fills the chart area with a two-colour horizontal gradient from
                            ' palette scheme colours 15 and 33. The plot area gets no border and
                            ' no fill (-4142), so the gradient shows through.
                            .Chart.ChartArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 2)
                            .Chart.ChartArea.Fill.Visible = MsoTriState.msoTrue
                            .Chart.ChartArea.Fill.ForeColor.SchemeColor = 15
                            .Chart.ChartArea.Fill.BackColor.SchemeColor = 33
                            .Chart.PlotArea.Border.LineStyle = -4142
                            .Chart.PlotArea.Interior.ColorIndex = -4142
                        End With
                        ' A block shorter than 17 rows is padded so the next question's chart does
                        ' not overlap this one. With l = 5 and i = 12 the block is 7 rows, so i
                        ' moves to 22.
                        If i - l < 17 Then i = i + (17 - (i - l))

                End Select

                ' Leaves a two-row gap before the next question.
                i = i + 2

                iQCount = iQCount + 1
            Next
        End If

        ' Every drawing object on the sheet, including each chart, gets rounded corners and a
        ' shadow.
        For i = 1 To Sheet.DrawingObjects.Count
            Sheet.DrawingObjects(i).RoundedCorners = True
            Sheet.DrawingObjects(i).Shadow = True
        Next
        Try
            ' The &P and &N codes print the current page and the total page count. Any failure
            ' here is ignored so the report still completes.
            Sheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch
        End Try

        ' Tags the workbook with a string property named by TurnRepType, holding the report name.
        App.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResQuesChartName"))
        App.ActiveWindow.DisplayGridlines = False
        Try
            Sheet.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
        Catch
        End Try

        ' Bundled output is saved under the bundle folder, with the bundle number as the file
        ' name, and Excel is closed. Otherwise Excel is shown and left running for the user.
        If Bundled Then
            App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            App.ActiveWorkbook.Close()
            App.Quit()
        Else
            App.Visible = True
        End If
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ' Releases the Excel references and then forces a collection, so no wrappers are left
        ' holding the Excel process.
        ReleaseCOMObjects(srsObj)
        ReleaseCOMObjects(chtObj)
        ReleaseCOMObjects(Range)
        ReleaseCOMObjects(Sheet)
        ReleaseCOMObjects(App)
        srsObj = Nothing
        chtObj = Nothing
        Range = Nothing
        Sheet = Nothing
        App = Nothing
        XDocument = Nothing
        XQuestions = Nothing
        XAnswers = Nothing
        XQuestion = Nothing
        XAnswer = Nothing

        GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


#End Region

End Module
