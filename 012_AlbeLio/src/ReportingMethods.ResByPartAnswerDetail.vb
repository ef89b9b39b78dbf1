' Builds an Excel workbook that lists each participant's answers to every session question,
' reading participants and question definitions from TPSession.xml in the given folder.
' FillPartInfo and FillReportInfo fill the participant list and per-location response records;
' each participant is matched to its location's record through the XLSheetName array of location
' values. The first participant with responses on a sheet gets a freshly drawn question-and-answer
' block, and later participants reuse it by copying that block below, so the row offsets in
' xlreportnum and the block end row in XLStart are shared across loop passes. When an older Excel
' runs out of rows, a new sheet is started and the block is drawn again. The workbook is then
' shown to the user or, when bundled, saved and closed.
Imports System.Xml
Imports AlbeLio.TPReportsOther

Partial Module ReportingMethods

    ''' <summary>
    ''' Writes the report through Excel automation and, on every path that gets past the XML load,
    ''' ends by releasing the COM objects it used; cancelling from the form mid-run closes the
    ''' unsaved workbook and leaves early.
    ''' </summary>
    Sub ExcelResByPartAnswerDetail(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        '----------------------------------------------------------------------------------
        ' Description:  Exports Participant Attendance Response report to
        '               Microsoft Excel.
        '----------------------------------------------------------------------------------
        Dim xNum2, xNum3 As Integer
        Dim bNoResp As Boolean
        Dim ReportInfo() As ReportInfo
        Dim xPartnum, xlreportnum(), x As Integer
        Dim z, n As Integer
        Dim locnum As Integer    'Used to temporarily hold a location number.
        Dim Located As Integer
        Dim XLStart As Integer
        Dim excel As New Microsoft.Office.Interop.Excel.ApplicationClass
        Dim XLRange As Microsoft.Office.Interop.Excel.Range
        Dim grLines(0) As Integer
        Dim xmlQuestion As XmlElement
        Dim xmlKeywords As XmlElement
        Dim xmlAnswer As XmlElement
        Dim booleanAnswerList(0) As String
        Dim MergeStart(0) As String
        Dim MergeMatch(0) As Boolean
        Dim MatchKeywords() As String
        Dim XLSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim sRespPartValue(), XLSheetName() As String
        Dim sQuestionText As String
        Dim XLLetter, PartName, xrng As String
        Dim Participants As ParticipantList
        Dim xmlSession As New XmlDocument
        Dim xmlElement1 As XmlElement
        Dim k As Integer = 1
        Dim AddWS As Boolean = False
        Dim ReportInfoWS As Boolean

        ' The wait cursor and progress bar are reset in the shared cleanup at the end of the
        ' method and in the cancel branch.
        Cursor.Current = Cursors.WaitCursor
        m_frmMain.PBar.Visible = True
        Try
            ' A missing or malformed session file is reported in a message box; xmlSession then
            ' becomes Nothing, which skips all report work and goes straight to cleanup.
            xmlSession.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xmlSession = Nothing
        End Try
        '12-19-07 revert back to 2003 Format: Excel.ApplicationClass
        If Not xmlSession Is Nothing Then
            'Get Part info from TPSession.xml file.
            Call FillPartInfo(Participants, xmlSession)    'Part Info
            ' With no participants nothing is written and Excel is quit in the Else branch near
            ' the end.
            If Participants.HasParticipants Then
                m_frmMain.PBar.Value = 0
                'Get Response Info from Participant.xml file.
                Call FillReportInfo(ReportInfo, xmlSession, True, False)  'Part Resps
                If Not ReportInfo Is Nothing Then
                    ' XLSheetName mirrors ReportInfo index for index, so Array.IndexOf on a
                    ' location value returns the matching ReportInfo slot.
                    ReDim XLSheetName(UBound(ReportInfo))
                    For x = 0 To UBound(ReportInfo)
                        XLSheetName(x) = ReportInfo(x).Location
                    Next
                End If
                'Create Excel Application and set workbook and sheet.
                excel.Workbooks.Add()
                ' The localized report name, passed through CheckReportNameLength, becomes the
                ' name of the first worksheet and is used again below to look that sheet up.
                Dim BookName As String = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT("ResByPartDetName"))
                ' The loop covers however many sheets Excel put in the new workbook; only the
                ' first three are touched, and sheets 2 and 3 stay hidden until the overflow
                ' branch reuses them.
                For z = 1 To excel.ActiveWorkbook.Sheets.Count
                    Select Case z
                        Case Is = 1
                            Dim Sht1Name As String = excel.ActiveWorkbook.Sheets.Item(z).name
                            excel.ActiveWorkbook.Sheets(Sht1Name).Name = BookName
                        Case Is = 2
                            Dim Sht2Name As String = excel.ActiveWorkbook.Sheets.Item(z).name
                            excel.ActiveWorkbook.Sheets(Sht2Name).Visible = False
                        Case Is = 3
                            Dim Sht3Name As String = excel.ActiveWorkbook.Sheets.Item(z).name
                            excel.ActiveWorkbook.Sheets(Sht3Name).Visible = False
                    End Select
                Next
                XLSheet = excel.ActiveWorkbook.Sheets(BookName)

                'Format cells for sheet.
                XLSheet.Cells.HorizontalAlignment = -4131
                Call SetExcelFontFormat(XLSheet)
                ' Text format "@" keeps response values such as numbers or leading zeros exactly
                ' as written instead of letting Excel convert them.
                XLSheet.Columns.NumberFormat = "@"
                'Set Title of Report.
                XLRange = XLSheet.Range("A1:H1")
                With XLRange
                    ' -4108 is xlCenter and -4131 is xlLeft in Excel's alignment constants; -4160
                    ' further down is xlTop.
                    .HorizontalAlignment = -4108
                    .Merge()
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("ResByPartDetTitle")
                    .Font.Bold = True
                End With
                'Set Session information in Title Report.
                XLRange = XLSheet.Range("A3:I3")
                With XLRange
                    .HorizontalAlignment = -4131
                    .Merge()
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                    .Font.Bold = True
                End With
                XLRange = XLSheet.Range("A4:I4")
                With XLRange
                    .HorizontalAlignment = -4131
                    .Merge()
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                    .Font.Bold = True
                End With
                'Begin spreadsheet entry on row 6.
                Dim intRow As Integer = 6
                ' Column H holds each participant's responses, one row per question.
                XLSheet.Columns.Item(8).ColumnWidth = 20
                'Change the counter to an integer so it can start at 0
                For xPartnum = 0 To UBound(Participants.Location)
                    ' The progress bar restarts for each location, so its maximum is that
                    ' location's highest participant index.
                    m_frmMain.PBar.Maximum = UBound(Participants.Location(xPartnum).Participant)
                    Dim Xpartcnt1 As Integer             'part count
                    For Xpartcnt1 = 0 To UBound(Participants.Location(xPartnum).Participant)
                        m_frmMain.PBar.Value = Xpartcnt1
                        ' DoEvents lets a click on the form's cancel control set m_bCancelReport
                        ' while this loop runs.
                        Application.DoEvents()
                        If m_bCancelReport Then
                            ' The flag is cleared so the next report does not start already
                            ' cancelled, and the workbook is closed without saving before Excel is
                            ' quit.
                            m_bCancelReport = False
                            excel.ActiveWorkbook.Close(False)
                            excel.Quit()
                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False
                            ReleaseCOMObjects(XLRange)
                            ReleaseCOMObjects(XLSheet)
                            ReleaseCOMObjects(excel)
                            XLRange = Nothing
                            XLSheet = Nothing
                            excel = Nothing
                            xmlElement1 = Nothing
                            xmlKeywords = Nothing
                            xmlQuestion = Nothing
                            xmlAnswer = Nothing
                            xmlSession = Nothing
                            GC.Collect()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                        ' Without report info every participant maps to -1 and is skipped, which
                        ' leads to the "no responses" line at the end.
                        If XLSheetName Is Nothing Then
                            Located = -1
                        Else
                            Located = Array.IndexOf(XLSheetName, Participants.LocIndex(xPartnum))
                        End If

                        ' UnitID is used as the index into PartResps, so only IDs from 1 up to the
                        ' array's upper bound qualify; the outer AndAlso ensures
                        ' ReportInfo(Located) is read only when a location match exists.
                        If Located <> -1 AndAlso (Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID > 0 And ReportInfo(Located).HasResponses) AndAlso Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID <= UBound(ReportInfo(Located).PartResps) Then
                            ' A participant whose response string is empty gets no block on the
                            ' sheet.
                            If ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses <> "" Then
                                ' bNoResp becomes True once any participant has responses; at the
                                ' end a False value means nothing was written and the placeholder
                                ' line is added.
                                bNoResp = True
                                'reset to semi-colon delimited.
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, ";", vbTab)
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "¤", ";")
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "§", ",")
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "¬", "/")
                                'Decode special characters.
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "|smicln|", ";")
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "|cma|", ",")
                                ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses = Replace(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, "|slsh|", "/")
                                ' sRespPartValue(n) is the response to question n, in the same
                                ' order as the questions in the session file.
                                sRespPartValue = Split(ReportInfo(Located).PartResps(Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID).Responses, vbTab)
                                PartName = ""
                                'Construct Part Name(Fisrt and/or Last name)
                                If Participants.HeaderNameHash.Contains(LanguageInitialization.DISPLAYTEXT("FName")) AndAlso Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName"))) IsNot Nothing AndAlso Not Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName"))) = "" Then
                                    PartName = PartName & " " & Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName")))
                                End If
                                If Participants.HeaderNameHash.Contains(LanguageInitialization.DISPLAYTEXT("LName")) AndAlso Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName"))) IsNot Nothing AndAlso Not Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName"))) = "" Then
                                    PartName = PartName & " " & Participants.Location(xPartnum).Participant(Xpartcnt1).Pfields(Participants.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName")))
                                End If
                                ' A name made only of the leading spaces added above falls back to
                                ' the localized "Part" label plus the UnitID, for example "Part
                                ' 12".
                                If Replace(PartName, " ", "") = "" Then
                                    PartName = LanguageInitialization.DISPLAYTEXT("Part") & " " & Participants.Location(xPartnum).Participant(Xpartcnt1).UnitID
                                End If
                                ' Excel versions below 12 allow 65536 rows per sheet. XLStart, the
                                ' last row of the question block, serves as an estimate of how far
                                ' the next block will reach; it is 0 until the first block is
                                ' drawn.
                                If intRow + XLStart >= 65536 AndAlso (excel.Version < 12) Then
                                    ' Clearing ReportInfoWS forces the question block to be drawn
                                    ' again on the new sheet, because the copy branch only copies
                                    ' within one sheet.
                                    ReportInfoWS = False
                                    k = k + 1
                                    ' Sheets 2 and 3 from the initial workbook are reused first;
                                    ' beyond them a sheet is appended at the end.
                                    If excel.ActiveWorkbook.Sheets.Count < k Then
                                        excel.ActiveWorkbook.Sheets.Add(After:=excel.ActiveWorkbook.Sheets(excel.ActiveWorkbook.Sheets.Count))
                                    End If
                                    XLSheet = excel.ActiveWorkbook.Sheets(k)
                                    excel.ActiveWorkbook.Sheets(k).Visible = True
                                    excel.Worksheets(k).Select()
                                    excel.ActiveWindow.DisplayGridlines = False
                                    XLSheet.Cells.HorizontalAlignment = -4131
                                    ' Overflow sheets are named by their position followed by
                                    ' "...", for example "2...".
                                    XLSheet.Name = k & "..."
                                    Call SetExcelFontFormat(XLSheet)
                                    XLSheet.Columns.NumberFormat = "@"
                                    ' generates the header info a second time
                                    'Set Title of Report.
                                    XLRange = XLSheet.Range("A1:H1")
                                    With XLRange
                                        .HorizontalAlignment = -4108
                                        .Merge()
                                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("ResByPartDetTitle")
                                        .Font.Bold = True
                                    End With
                                    'Set Session information in Title Report.
                                    XLRange = XLSheet.Range("A3:I3")
                                    With XLRange
                                        .HorizontalAlignment = -4131
                                        .Merge()
                                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                                        .Font.Bold = True
                                    End With
                                    XLRange = XLSheet.Range("A4:I4")
                                    With XLRange
                                        .HorizontalAlignment = -4131
                                        .Merge()
                                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                                        .Font.Bold = True
                                    End With
                                    'Begin spreadsheet entry on row 6.
                                    intRow = 6
                                    XLSheet.Columns.Item(8).ColumnWidth = 20
                                End If
                                'exceeding the 65536 rows for a column
                                XLRange = XLSheet.Range("A" & intRow & ":F" & intRow)
                                With XLRange
                                    .HorizontalAlignment = -4108
                                    .Merge()
                                    .FormulaR1C1 = PartName
                                    ' Border indices 7, 8, 9 and 10 are Excel's left, top, bottom
                                    ' and right edges.
                                    .Borders.Item(7).LineStyle = 1
                                    .Borders.Item(10).LineStyle = 1
                                    .Borders.Item(8).LineStyle = 1
                                    .Borders.Item(9).LineStyle = 1
                                    .Font.Bold = True
                                    .Interior.ColorIndex = 24
                                End With
                                XLSheet.Range("G:G").ColumnWidth = 3
                                XLSheet.Range("I:I").ColumnWidth = 3
                                'Participant Name Row - will help identify progression into new area
                                XLRange = XLSheet.Range("H" + CStr(intRow) + ":H" + CStr(intRow))
                                With XLRange
                                    .Merge()
                                    .HorizontalAlignment = -4108
                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Resps")
                                    .Borders.Item(7).LineStyle = 1
                                    .Borders.Item(10).LineStyle = 1
                                    .Borders.Item(8).LineStyle = 1
                                    .Borders.Item(9).LineStyle = 1
                                    .Font.Bold = True
                                    .Interior.ColorIndex = 24
                                End With
                                ' intRow now points at the first question row of this
                                ' participant's block.
                                intRow = intRow + 1
                                ' ReportInfoWS is True once a question block exists on the current
                                ' sheet, so later participants copy it instead of rebuilding it
                                ' from the XML.
                                If ReportInfoWS Then
                                    ' copy the question and answer block to the new location
                                    XLSheet.Cells.Range("A" & 7 & ":G" & XLStart).Copy(XLSheet.Cells.Range("A" & intRow))
                                    XLSheet.Cells.Range("J" & 6 & ":" & XLLetter & (XLStart + 1)).Copy(XLSheet.Cells.Range("J" & intRow - 1))
                                    ' Responses are written only when the split produced at least
                                    ' as many values as there are questions.
                                    If UBound(xlreportnum) <= UBound(sRespPartValue) Then
                                        For n = 0 To UBound(xlreportnum)
                                            ' xlreportnum(n) is question n's offset from row 7 in
                                            ' the first block, so adding it to intRow gives the
                                            ' same question's row in the copied block.
                                            XLSheet.Cells(intRow + xlreportnum(n), 8).formular1c1 = sRespPartValue(n)
                                            ' Any response longer than 20 characters marks column
                                            ' H for AutoFit at the end.
                                            If Len(sRespPartValue(n)) > 20 AndAlso Not AddWS Then
                                                AddWS = True
                                            End If
                                        Next
                                    End If
                                    'If the participant was absent, the block is shown in gray.
                                    If Participants.Location(xPartnum).Participant(Xpartcnt1).Attended = "False" Then
                                        ' The gray covers the participant's header row through the
                                        ' last copied row, from column A to the widest answer
                                        ' column.
                                        XLSheet.Range("A" & intRow - 1 & ":" & XLLetter & intRow + XLStart - 7).Font.ColorIndex = 48
                                    End If
                                    ' This moves past the copied block and leaves one blank row.
                                    ' For example, with XLStart = 8 and intRow = 11 the block
                                    ' fills rows 11 and 12, row 13 stays empty and the next header
                                    ' goes on row 14.
                                    intRow = intRow + XLStart - 5
                                Else
                                    ' draw question and answers
                                    Dim ytcurr As Integer = intRow
                                    'ROW FOR QUESTION NUMBER AND  TEXT
                                    'create structure for loop
                                    xmlElement1 = xmlSession.DocumentElement.SelectSingleNode("questions")
                                    If Not xmlElement1 Is Nothing Then

                                        locnum = 0
                                        ' The questions element's count attribute sizes
                                        ' xlreportnum, one row offset per question.
                                        ReDim xlreportnum(CInt(Val(xmlElement1.GetAttribute("count")) - 1))
                                        Dim fGotZeroBased As Boolean = False
                                        For Each xmlQuestion In xmlElement1.ChildNodes
                                            'Determine if names are zero based.
                                            If xmlQuestion.HasAttribute("zerobased") AndAlso Not xmlQuestion.GetAttribute("zerobased") = "" AndAlso CBool(xmlQuestion.GetAttribute("zerobased")) Then
                                                fGotZeroBased = True
                                            Else
                                                fGotZeroBased = False
                                            End If
                                            ' grLines(i) holds i for an answer to be highlighted
                                            ' as correct and -1 otherwise.
                                            ReDim grLines(0)
                                            ' because response colums may need to be merged
                                            If xmlQuestion.GetAttribute("type") = "F" OrElse xmlQuestion.GetAttribute("type") = "E" Then
                                                xmlKeywords = xmlQuestion.SelectSingleNode("keywords")
                                                ReDim booleanAnswerList(0)
                                                If Not xmlKeywords.InnerText = "" Then
                                                    booleanAnswerList(0) = LanguageInitialization.DISPLAYTEXT("KeyWds") & ": " & Replace(xmlKeywords.InnerText, ";", "; ")
                                                    grLines(0) = 0
                                                Else 'Fill booleanAnswerList with 'No Keywords'
                                                    booleanAnswerList(0) = LanguageInitialization.DISPLAYTEXT("RespByPartNoKeys")
                                                    grLines(0) = -1
                                                End If
                                                ' xNum2 keeps the largest answer count of any
                                                ' question, which sets how many answer columns get a
                                                ' header, borders and shading.
                                                xNum3 = 1
                                                If xNum3 > xNum2 Then xNum2 = xNum3
                                            Else
                                                xmlKeywords = xmlQuestion.SelectSingleNode("answers")
                                                ' Type H questions also read a semicolon-separated
                                                ' keyword list, one entry per answer, added to each
                                                ' answer's text.
                                                If xmlQuestion.GetAttribute("type") = "H" Then
                                                    'matching category
                                                    MatchKeywords = Split(xmlQuestion.SelectSingleNode("keywords").InnerText, ";")
                                                End If
                                                ' Both arrays are sized from the answers element's
                                                ' count attribute and filled in child order.
                                                ReDim booleanAnswerList(CInt(xmlKeywords.GetAttribute("count")) - 1)
                                                ReDim grLines(CInt(xmlKeywords.GetAttribute("count")) - 1)
                                                xNum3 = 0
                                                For Each xmlAnswer In xmlQuestion.SelectSingleNode("answers")
                                                    If fGotZeroBased Then
                                                        ' Answers are labeled "n)  text", for example "1)
                                                        ' Yes", or "0)  Yes" for zero-based questions.
                                                        booleanAnswerList(xNum3) = xNum3 & ")  " & xmlAnswer.SelectSingleNode("text").InnerText
                                                    Else
                                                        booleanAnswerList(xNum3) = (xNum3 + 1) & ")  " & xmlAnswer.SelectSingleNode("text").InnerText
                                                    End If
                                                    If xmlQuestion.GetAttribute("type") = "H" Then
                                                        booleanAnswerList(xNum3) += " (" & LanguageInitialization.DISPLAYTEXT("ResQuesMatches") & " " & MatchKeywords(xNum3) & ")"
                                                    End If
                                                    ' An answer is highlighted when its value is
                                                    ' "correct" in any letter case or a number above 0;
                                                    ' for example "2" qualifies, while "0", "-1" or
                                                    ' other text do not.
                                                    If LCase(xmlAnswer.GetAttribute("value")) = "correct" OrElse IsNumeric(xmlAnswer.GetAttribute("value")) Then
                                                        If LCase(xmlAnswer.GetAttribute("value")) = "correct" OrElse CInt(xmlAnswer.GetAttribute("value")) > 0 Then
                                                            grLines(xNum3) = xNum3
                                                        Else
                                                            grLines(xNum3) = -1
                                                        End If
                                                    Else
                                                        grLines(xNum3) = -1
                                                    End If
                                                    xNum3 = xNum3 + 1
                                                Next
                                                If xNum3 > xNum2 Then xNum2 = xNum3
                                            End If
                                            ' Vertical tab characters are removed from the
                                            ' question text before its length is measured.
                                            sQuestionText = Replace(xmlQuestion.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                                            'row count for current answer has no value produce one row
                                            Dim xLineCount As Integer = 0
                                            ' Long question text is merged over extra rows: a
                                            ' 150-character text gives x = 2 and merges rows
                                            ' intRow to intRow + 2 across A to F.
                                            If Len(sQuestionText) > 65 Then
                                                ' 65 characters of the question text fit on 1 row when merged A - F
                                                x = Int(Len(sQuestionText) / 65)
                                                XLRange = XLSheet.Range("A" & intRow & ":F" & x + intRow)
                                                xLineCount = x
                                            Else
                                                XLRange = XLSheet.Range("A" & intRow & ":F" & intRow)
                                            End If
                                            With XLRange
                                                .HorizontalAlignment = -4131
                                                .VerticalAlignment = -4160
                                                .WrapText = True
                                                ' Clearing MergeCells first undoes any merge already
                                                ' in the range before the new merge is applied.
                                                .MergeCells = False
                                                .Merge()
                                                .FormulaR1C1 = locnum + 1 & ") " & Replace(sQuestionText, vbVerticalTab, "")
                                            End With
                                            'ROW FOR ANSWERS
                                            Dim xrow, xlgrp As Integer
                                            xrow = 0
                                            xlgrp = 0
                                            For xNum3 = 0 To UBound(booleanAnswerList)
                                                Dim xLinesPerCell As Integer = 0
                                                'Change Tab order on answers.
                                                XLLetter = Mid("JKLMNOPQRS", xNum3 + 1, 1)
                                                If booleanAnswerList(xNum3).Length > 30 Then
                                                    xLinesPerCell = Len(booleanAnswerList(xNum3))
                                                    ' Answers over 30 characters are merged down
                                                    ' Int(length / 30) extra rows; for example a
                                                    ' 75-character answer takes 3 rows in a 30-wide
                                                    ' column.
                                                    xLinesPerCell = Int(Len(booleanAnswerList(xNum3)) / 30)
                                                    XLRange = XLSheet.Range(XLLetter & intRow & ":" & XLLetter & xLinesPerCell + intRow)
                                                    With XLRange
                                                        .ColumnWidth = 30
                                                        .HorizontalAlignment = -4131
                                                        .VerticalAlignment = -4160
                                                        .WrapText = True
                                                        .MergeCells = False
                                                        .Merge()
                                                        .FormulaR1C1 = booleanAnswerList(xNum3)
                                                    End With
                                                    ' Only highlighted answers pass this test, since
                                                    ' other entries hold -1.
                                                    If xNum3 = grLines(xNum3) Then
                                                        ' MergeStart always ends with one empty slot: the
                                                        ' current last slot is filled and the array grows by
                                                        ' one, with MergeMatch kept the same length and
                                                        ' recording whether the question was type H.
                                                        MergeStart(UBound(MergeStart)) = XLLetter & intRow & ":" & XLLetter & intRow + xLinesPerCell
                                                        MergeMatch(UBound(MergeStart)) = (xmlQuestion.GetAttribute("type") = "H")
                                                        ReDim Preserve MergeStart(UBound(MergeStart) + 1)
                                                        ReDim Preserve MergeMatch(UBound(MergeStart))
                                                        xlgrp += 1
                                                    End If
                                                Else
                                                    'Put text in cell and set column width.
                                                    XLSheet.Range(XLLetter + intRow.ToString & ":" & XLLetter & intRow).FormulaR1C1 = booleanAnswerList(xNum3)
                                                    XLSheet.Range(XLLetter + intRow.ToString & ":" & XLLetter & intRow).ColumnWidth = 30
                                                    If xNum3 = grLines(xNum3) Then
                                                        MergeStart(UBound(MergeStart)) = XLLetter & intRow & ":" & XLLetter & intRow + xLinesPerCell
                                                        MergeMatch(UBound(MergeStart)) = (xmlQuestion.GetAttribute("type") = "H")
                                                        ReDim Preserve MergeStart(UBound(MergeStart) + 1)
                                                        ReDim Preserve MergeMatch(UBound(MergeStart))
                                                        xlgrp += 1
                                                    End If
                                                End If
                                                ' xrow ends as the most extra rows any answer of
                                                ' this question needs.
                                                If xLinesPerCell > xrow Then
                                                    xrow = xLinesPerCell
                                                End If
                                            Next
                                            ' The offset is taken from row 7, the first question
                                            ' row of the first block, so it can be reused for
                                            ' copied blocks.
                                            xlreportnum(locnum) = intRow - 7

                                            ' The question moves down by whichever is taller, its
                                            ' text or its tallest answer, plus one row. For
                                            ' example, 2 extra text rows and 1 extra answer row
                                            ' move intRow down 3 rows.
                                            If xLineCount > xrow Then
                                                intRow = intRow + xLineCount
                                            Else
                                                intRow = intRow + xrow
                                            End If
                                            intRow = intRow + 1

                                            ' Once any question is drawn, later participants on
                                            ' this sheet take the copy branch.
                                            ReportInfoWS = True
                                            locnum = locnum + 1
                                        Next
                                    End If
                                    'Draw Answers(Reponses)
                                    If UBound(xlreportnum) <= UBound(sRespPartValue) Then
                                        ' draw answers for participant
                                        For n = 0 To UBound(xlreportnum)
                                            'ROW FOR ANSWERS
                                            XLSheet.Cells(xlreportnum(n) + 7, 8).formular1c1 = sRespPartValue(n)
                                            ' This marks column H for AutoFit at the end, as in
                                            ' the copy branch.
                                            If Len(sRespPartValue(n)) > 20 AndAlso Not AddWS Then
                                                AddWS = True
                                            End If
                                        Next
                                    End If
                                    ' After this step XLStart is the last row of the block and
                                    ' intRow leaves one blank row below it for the next
                                    ' participant's header.
                                    intRow = intRow + 1
                                    XLStart = intRow - 2
                                    'put the part name only no number and change color if participant with no response
                                    If Participants.Location(xPartnum).Participant(Xpartcnt1).Attended = "False" Then
                                        ' For absent participants the gray spans from the header
                                        ' row to the end of the block, across to the widest answer
                                        ' column.
                                        XLSheet.Range("A" & ytcurr - 1 & ":" & Mid("JKLMNOPQRS", xNum2, 1) & XLStart).Font.ColorIndex = 48
                                    End If
                                    ' XLLetter now names the widest answer column, and the copy
                                    ' branch uses it to size its copy area.
                                    XLLetter = Mid("JKLMNOPQRS", xNum2, 1)
                                    ' The answer header sits in row 6 beside the first
                                    ' participant's header and is reproduced for later
                                    ' participants by the copy that starts at row 6.
                                    XLRange = XLSheet.Range("J" & 6 & ":" & XLLetter & "6")
                                    With XLRange
                                        .Merge()
                                        .HorizontalAlignment = -4108
                                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("RespByPartAns")
                                        .Borders.Item(7).LineStyle = 1
                                        .Borders.Item(10).LineStyle = 1
                                        .Borders.Item(8).LineStyle = 1
                                        .Borders.Item(9).LineStyle = 1
                                        .Font.Bold = True
                                        .Interior.ColorIndex = 24
                                    End With
                                    ' Excel border index 11 is the inside vertical border, drawn
                                    ' only when there is more than one answer column.
                                    XLRange = XLSheet.Range("J7:" & XLLetter & XLStart)
                                    With XLRange
                                        .BorderAround( , , Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)
                                        If xNum2 > 1 Then .Borders.Item(11).LineStyle = 1
                                    End With
                                    'Choosing orange is to bright if there are many rows
                                    For z = 1 To xNum2
                                        xrng = Mid("JKLMNOPQRS", z, 1)
                                        If Not z Mod 2 = 0 Then
                                            XLRange = XLSheet.Range(xrng & "7:" & xrng & XLStart)
                                            XLRange.Interior.Color = RGB(192, 192, 192) 'LtGray
                                        End If
                                    Next z
                                    ' add border to the response matching the sequence of the question then point color
                                    For z = 0 To UBound(MergeStart) - 1
                                        ' Correct answers get a full border. The type check uses
                                        ' the type of the question each entry was recorded for.
                                        XLRange = XLSheet.Range(MergeStart(z))
                                        With XLRange
                                            .Borders.Item(7).LineStyle = 1
                                            .Borders.Item(10).LineStyle = 1
                                            .Borders.Item(8).LineStyle = 1
                                            .Borders.Item(9).LineStyle = 1
                                            ' Highlighted answers of questions other than type H
                                            ' also get a changed font and fill color besides the
                                            ' border.
                                            If Not MergeMatch(z) Then
                                                .Font.ColorIndex = 2
                                                .Interior.ColorIndex = 50
                                            End If
                                        End With
                                    Next
                                End If
                                ' When the form's page-break option is checked, a break goes in at
                                ' the row where the next participant's block starts.
                                If m_frmMain.ChkPrintPageBreaks.Checked Then
                                    excel.ActiveWindow.SelectedSheets.HPageBreaks.Add(XLSheet.Rows.Item(intRow))
                                End If
                            End If
                        End If
                    Next
                Next

                'Check Column width, and adjust for answers.
                If AddWS Then
                    ' AutoFit widens response column H on XLSheet, the sheet written last, when
                    ' some response exceeded 20 characters.
                    XLSheet.Columns("H").AutoFit()
                End If

                'if no responses the put in a line
                If Not bNoResp Then
                    ' If no participant had responses, a single placeholder line replaces the
                    ' report body on row 7.
                    XLRange = XLSheet.Range("A7:I7")
                    With XLRange
                        .HorizontalAlignment = -4131
                        .Merge()
                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
                XLSheet.Cells(1, 1).Select()
                ' A custom document property records the report type in the workbook under a
                ' localized name.
                excel.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT("ResByPart"), True)
                excel.ActiveWindow.DisplayGridlines = False
                If Bundled Then
                    ' Bundled reports are saved under the bundle folder in the user's application
                    ' data, named by the current bundle number, and Excel is closed; otherwise the
                    ' workbook is left open and shown.
                    excel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    excel.ActiveWorkbook.Close()
                    excel.Quit()
                Else
                    excel.Visible = True
                End If
            Else
                ' Excel was started when the method began, so it is quit here when there were no
                ' participants.
                excel.Quit()
            End If
        End If
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ' Each COM reference is released and cleared, then a collection is forced so the interop
        ' objects are freed before the method returns.
        ReleaseCOMObjects(XLRange)
        ReleaseCOMObjects(XLSheet)
        ReleaseCOMObjects(excel)
        XLRange = Nothing
        XLSheet = Nothing
        excel = Nothing
        xmlElement1 = Nothing
        xmlKeywords = Nothing
        xmlQuestion = Nothing
        xmlAnswer = Nothing
        xmlSession = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

End Module
