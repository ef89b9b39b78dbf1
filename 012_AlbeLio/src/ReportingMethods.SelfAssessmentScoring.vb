' Builds an Excel self-assessment scoring report from the TPSession.xml file in a session folder,
' with one block per participant who has responses. Participants from FillPartInfo are matched to
' per-location response data from FillReportInfo through the location list. Each participant's
' response string is unescaped and split into one answer per question. The first qualifying
' participant's question table is built from the XML question definitions, and every later
' participant copies that table and overwrites only its answer column. Summary percentages come
' from module-level totals, and the workbook is either saved into the bundle folder or shown,
' after which the COM references are released.
Imports Microsoft.Office.Interop
Imports System.Math
Imports AlbeLio.TPReportsOther
Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the session folder. When Bundled is True the finished workbook is saved as a
    ''' numbered file and closed instead of being shown. Cancellation is polled once per participant
    ''' through m_bCancelReport.
    ''' </summary>
    Public Sub ExcelSelfAssessmentScoring(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        Dim RepInfo() As ReportInfo
        Dim PartInfo As ParticipantList
        Dim owsheet As Excel.Worksheet
        Dim orng As Excel.Range
        Dim orngGrey As Excel.Range
        Dim Element As System.Xml.XmlElement
        Dim PersElement As System.Xml.XmlElement
        Dim AnswElement As System.Xml.XmlElement
        Dim xmlDoc As System.Xml.XmlDocument
        ' Excel is started here, before the session file is loaded, so even a failed load reaches
        ' the cleanup at the end, which quits it because it was never made visible.
        Dim xApp As Excel.Application = New Excel.ApplicationClass
        ' n is the next free worksheet row, t the row of a block's summary figures, o the first
        ' table row of the current block, and iBlockRows the last row of the first participant's
        ' question table, which later blocks copy.
        Dim i, j, k, l, m, n, o, p, q, r, s, t, iBlockRows As Integer
        Dim loc() As String
        ' rowtable holds, for each question, its table row minus 7 in the first block, so question
        ' p is stored as 9 + p; later blocks compute their rows from it.
        Dim rowtable() As Integer
        Dim Zero_based As Boolean
        Dim Item As String
        Dim ItemArray() As String
        Dim Value As String
        Dim bAbsent As Boolean
        ' cbool1 becomes True once the first question table has been built; cbool2 records that at
        ' least one participant block was written.
        Dim cbool1 As Boolean
        Dim cbool2 As Boolean

        xmlDoc = New System.Xml.XmlDocument
        ' m holds the question count for the summary row and stays 0 if the questions element or
        ' its count attribute is absent or unusable.
        m = 0

        Cursor.Current = Cursors.WaitCursor

        m_frmMain.PBar.Visible = True

        Try
            ' A failed load is reported, and no report is built.
            xmlDoc.Load(Path + "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xmlDoc = Nothing
        End Try

        If Not xmlDoc Is Nothing Then
            Try
                ' A document with no root element throws here; the empty Catch leaves Element as
                ' Nothing, so the count read is skipped.
                Element = xmlDoc.DocumentElement.SelectSingleNode("questions")
            Catch
            End Try
            If Not Element Is Nothing Then
                Try
                    ' The attribute string is converted implicitly to Integer; a non-numeric value
                    ' raises, the exception is swallowed, and m keeps 0.
                    m = Element.GetAttribute("count")
                Catch ex As Exception
                End Try
            End If

            ' Without participants no workbook content is built and control falls through to the
            ' cleanup at the end.
            Call FillPartInfo(PartInfo, xmlDoc)
            If PartInfo.HasParticipants = True Then
                m_frmMain.PBar.Value = 0
                Call FillReportInfo(RepInfo, xmlDoc, True, False)
                If Not RepInfo Is Nothing Then
                    ' loc lists each report entry's location in RepInfo order, so a location's
                    ' index in loc is also its index in RepInfo. When RepInfo is Nothing, loc
                    ' stays Nothing and every participant is later skipped.
                    ReDim loc(UBound(RepInfo))
                    For k = 0 To UBound(RepInfo) Step 1
                        loc(k) = RepInfo(k).Location
                    Next

                End If

                xApp.Workbooks.Add()
                Dim reportName = CheckReportNameLength(CStr(DISPLAYTEXT("SelfAssName")))
                ' A new workbook's sheet count depends on Excel's settings. The first sheet is
                ' renamed to the report name, and any second and third sheets are hidden. Further
                ' sheets are left as they are.
                For i = 1 To xApp.ActiveWorkbook.Sheets.Count Step 1
                    Select Case i
                        Case 1
                            Dim oldname = xApp.ActiveWorkbook.Sheets(i).name
                            xApp.ActiveWorkbook.Sheets(oldname).Name = reportName
                        Case 2
                            Dim oldname = xApp.ActiveWorkbook.Sheets(i).name
                            xApp.ActiveWorkbook.Sheets(oldname).Visible = False
                        Case 3
                            Dim oldname = xApp.ActiveWorkbook.Sheets(i).name
                            xApp.ActiveWorkbook.Sheets(oldname).Visible = False
                    End Select
                Next
                owsheet = xApp.ActiveWorkbook.Sheets(reportName)
                owsheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft

                'generic stuff to set the font
                Call SetExcelFontFormat(owsheet)
                'now additional defaults specific to report
                owsheet.Columns(3).NumberFormat = "@"

                ' Rows 1, 3 and 4 hold the title, session name and creation time, each merged
                ' across A to H. Participant blocks start at row 6.
                orng = owsheet.Range("A1:H1")
                With orng
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("SelfAssTitle")
                    .Font.Bold = True
                End With

                orng = owsheet.Range("A3:H3")
                With orng
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                    .Font.Bold = True
                End With

                orng = owsheet.Range("A4:H4")
                With orng
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                    .Font.Bold = True
                End With
                '---------start it at 6 as row 5 is blank---------
                n = 6
                ' Column H gets a fixed width of 20 for its labels and percentages.
                owsheet.Columns(8).ColumnWidth = 20

                ' The progress bar restarts for each location, and its maximum is the last
                ' participant index there.
                For q = 0 To UBound(PartInfo.Location) Step 1
                    m_frmMain.PBar.Maximum = UBound(PartInfo.Location(q).Participant)
                    For r = 0 To UBound(PartInfo.Location(q).Participant) Step 1
                        m_frmMain.PBar.Value = r
                        ' DoEvents lets the form process a cancel click before the flag is
                        ' checked. On cancel the flag is reset for the next report, the workbook
                        ' is closed unsaved, and Excel is released before leaving.
                        System.Windows.Forms.Application.DoEvents()
                        If m_bCancelReport Then
                            m_bCancelReport = False
                            xApp.ActiveWorkbook.Close(False)
                            xApp.Quit()
                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False
                            ReleaseCOMObjects(orng)
                            ReleaseCOMObjects(owsheet)
                            ReleaseCOMObjects(xApp)
                            orng = Nothing
                            owsheet = Nothing
                            xApp = Nothing
                            Element = Nothing
                            PersElement = Nothing
                            AnswElement = Nothing
                            xmlDoc = Nothing
                            GC.Collect()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                        If IsNothing(loc) Then
                            j = -1
                        Else
                            ' j maps this participant's location, via PartInfo.LocIndex(q), to its
                            ' position in loc and therefore in RepInfo; -1 means the location has
                            ' no report data.
                            j = Array.IndexOf(loc, PartInfo.LocIndex(q))
                        End If

                        If j <> -1 Then
                            ' Only participants with a positive UnitID, at a location that has
                            ' responses, are reported. UnitID indexes PartResps directly, so it
                            ' must also lie within that array's bounds.
                            If PartInfo.Location(q).Participant(r).UnitID > 0 And (RepInfo(j).HasResponses) Then
                                If PartInfo.Location(q).Participant(r).UnitID <= UBound(RepInfo(j).PartResps) Then
                                    If RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses <> "" Then
                                        ' Any participant with a non-empty response string marks
                                        ' the report as having content, which suppresses the
                                        ' no-response message at the end.
                                        cbool2 = True
                                        'strip brackets, commas, semi-colons, replace back slashes, forward slashes...
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, ";", vbTab)
                                        ' Order matters here. Real semicolons are first turned
                                        ' into tabs as answer separators, and only afterwards are
                                        ' the escape characters turned back into literal
                                        ' semicolons, commas and slashes, so restored characters
                                        ' are never split on. The pipe-delimited escapes below
                                        ' follow the same rule.
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "¤", ";")
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "§", ",")
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "¬", "/")

                                        'these should take care if csv not selected in TP
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "|smicln|", ";")
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "|cma|", ",")
                                        RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses = Replace(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, "|slsh|", "/")

                                        Dim Splits() As String
                                        ' Splits holds one entry per question in stored order, and
                                        ' entry l is matched to question l further down.
                                        Splits = Split(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).Responses, vbTab)
                                        Dim partName As String = ""

                                        ' The display name is the first name, then a space and the
                                        ' last name, each used only when its column exists in
                                        ' HeaderNameHash and the participant's field is non-empty.
                                        If PartInfo.HeaderNameHash.Contains(DISPLAYTEXT("FName")) Then
                                            If Not PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("FName"))) Is Nothing Then
                                                If PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("FName"))) <> "" Then
                                                    partName &= PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("FName")))
                                                End If
                                            End If
                                        End If
                                        If PartInfo.HeaderNameHash.Contains(DISPLAYTEXT("LName")) Then
                                            If Not PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("LName"))) Is Nothing Then
                                                If PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("LName"))) <> "" Then
                                                    partName &= " " & PartInfo.Location(q).Participant(r).Pfields(PartInfo.HeaderNameHash(DISPLAYTEXT("LName")))
                                                End If
                                            End If
                                        End If
                                        ' If neither name field gave visible text, the block is
                                        ' labelled with the participant caption and the UnitID;
                                        ' for example, UnitID 12 gives the caption followed by "
                                        ' 12".
                                        If Replace(partName, " ", "") = "" Then
                                            partName = DISPLAYTEXT("Part") & " " & PartInfo.Location(q).Participant(r).UnitID
                                        End If

                                        'write part head
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        ' Each block opens with six shaded rows framed on the left
                                        ' and right (Excel border indices 7 and 10). This first
                                        ' row also gets the top edge (8) and holds the participant
                                        ' name in column A.
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1

                                            End With
                                            With .Borders(8)
                                                .LineStyle = 1

                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = partName

                                        ' Header rows two to five follow: a blank row, two label
                                        ' rows for the summary columns A, C, F and H, then another
                                        ' blank row.
                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1
                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1
                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssNumOf")
                                        owsheet.Cells.Range("C" & n & ":C" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssAvg%Cor")
                                        owsheet.Cells.Range("F" & n & ":F" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssUr%")
                                        owsheet.Cells.Range("H" & n & ":H" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssAbovBel")

                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1
                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = DISPLAYTEXT("Ques+")
                                        owsheet.Cells.Range("C" & n & ":C" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssAllParts")
                                        owsheet.Cells.Range("F" & n & ":F" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssScore")
                                        owsheet.Cells.Range("H" & n & ":H" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssClAvg")

                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1
                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        ' The sixth header row closes the frame with the bottom
                                        ' edge (9) and receives the summary figures. t keeps this
                                        ' row so the participant's percentages can be written into
                                        ' F and H after the table is filled.
                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            With .Borders(7)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(10)
                                                .LineStyle = 1
                                            End With
                                            With .Borders(9)
                                                .LineStyle = 1
                                            End With
                                            .Font.Bold = True
                                            .Interior.ColorIndex = 24
                                        End With
                                        t = n
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = CStr(m)
                                        ' m_dAvgPerCorrect is a fraction, so 0.6543 is shown as
                                        ' 65.43%.
                                        owsheet.Cells.Range("C" & n & ":C" & n).FormulaR1C1 = CStr(Round(m_dAvgPerCorrect * 100, 2)) & "%"

                                        ' After one skipped row come two bold label rows and a
                                        ' bold spacer row. The question table therefore starts ten
                                        ' rows below the block's name row, which is row 16 for the
                                        ' first block.
                                        n = n + 2

                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            .Font.Bold = True
                                        End With
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = DISPLAYTEXT("Ques")
                                        owsheet.Cells.Range("C" & n & ":C" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssUr")
                                        owsheet.Cells.Range("F" & n & ":F" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssCor")
                                        owsheet.Cells.Range("H" & n & ":H" & n).FormulaR1C1 = DISPLAYTEXT("SelfAss%Aud")

                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            .Font.Bold = True
                                        End With
                                        owsheet.Cells.Range("A" & n & ":A" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssNum")
                                        owsheet.Cells.Range("C" & n & ":C" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssAns")
                                        owsheet.Cells.Range("F" & n & ":F" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssAns+")
                                        owsheet.Cells.Range("H" & n & ":H" & n).FormulaR1C1 = DISPLAYTEXT("SelfAssCor")

                                        n = n + 1
                                        orng = owsheet.Range("A" & n & ":H" & n)
                                        With orng
                                            .Font.Bold = True
                                        End With
                                        n = n + 1
                                        'write table of results !!!
                                        If cbool1 Then

                                            ' Later participants reuse the first block's table:
                                            ' the range from A16 to its last row is copied,
                                            ' bringing question numbers, expected answers and
                                            ' class percentages with it.
                                            o = n
                                            owsheet.Range("C:C").Columns.AutoFit()
                                            ' A column width of 0 hides column D.
                                            owsheet.Range("D:D").ColumnWidth = 0
                                            owsheet.Columns("F").AutoFit()
                                            owsheet.Columns("H").AutoFit()
                                            ' The copy also brings the first participant's answers
                                            ' in column C, so every table row of that column is
                                            ' overwritten or cleared below.
                                            owsheet.Cells.Range("A" & CStr(16) & ":H" & CStr(iBlockRows)).Copy(owsheet.Cells.Range("A" & n))
                                            'clean up subquestion text
                                            If UBound(rowtable) <= UBound(Splits) Then
                                                ' Because rowtable(l) is 9 + l, row n + rowtable(l)
                                                ' - 9 is n + l, the l-th row of the copied table.
                                                ' Answers are written only when the split response
                                                ' has at least one entry per question; otherwise the
                                                ' copied answers are blanked.
                                                For l = 0 To UBound(rowtable) Step 1
                                                    owsheet.Cells(n + rowtable(l) - 9, 3).formular1c1 = Splits(l)
                                                Next
                                            Else
                                                For l = 0 To UBound(rowtable) Step 1
                                                    owsheet.Cells(n + rowtable(l) - 9, 3).formular1c1 = ""
                                                Next
                                            End If
                                            'now adjust n for number of rows copied and deleted
                                            n = n + (iBlockRows - 14)
                                            ' n has just moved past the copied table. iBlockRows -
                                            ' 14 is the question count plus one, so five questions
                                            ' give iBlockRows 20 and an advance of 6 rows: the
                                            ' table plus a blank row. With m_iCTotal at 0 the
                                            ' percentages are left blank instead of being divided
                                            ' by zero.
                                            If m_iCTotal <> 0 Then
                                                ' F shows the participant's CTotal as a share of
                                                ' m_iCTotal, and H shows its difference from the
                                                ' class average. For example, CTotal 7, m_iCTotal 10
                                                ' and average 0.65 give 70% and 5%, since VB's /
                                                ' divides in floating point.
                                                owsheet.Cells.Range("F" & CStr(t) & ":" + "F" & CStr(t)).FormulaR1C1 = CStr(Round(CType(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).CTotal / m_iCTotal, Double) * 100, 2)) & "%"
                                                owsheet.Cells.Range("H" & CStr(t) & ":" + "H" & CStr(t)).FormulaR1C1 = CStr(Round(((RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).CTotal / m_iCTotal - m_dAvgPerCorrect) * 100), 2)) & "%"
                                            End If
                                            If PartInfo.Location(q).Participant(r).Attended = "False" Then
                                                ' o is the table's first row, so o - 10 is the
                                                ' block's name row. The whole block of a participant
                                                ' not marked as attended gets font colour index 48.
                                                owsheet.Range("A" & o - 10 & ":H" & n - 1).Font.ColorIndex = 48
                                            End If
                                        Else
                                            ' The first qualifying participant's table is built
                                            ' from the question definitions in the XML. If the
                                            ' questions element is missing, no table is built,
                                            ' cbool1 stays False, and the next participant takes
                                            ' this path again.
                                            o = n
                                            'go to the Questions source table to get question numbers and types
                                            Element = xmlDoc.DocumentElement.SelectSingleNode("questions")
                                            If Not Element Is Nothing Then
                                                p = 0
                                                ' One rowtable slot is made per question declared by
                                                ' the count attribute, and p indexes the child
                                                ' elements in document order.
                                                ReDim rowtable(Val(Element.GetAttribute("count")) - 1)


                                                For Each PersElement In Element.ChildNodes
                                                    ' The zerobased attribute decides whether answer
                                                    ' indices in column F start at 0 or 1; an absent or
                                                    ' empty attribute means they start at 1.
                                                    If PersElement.HasAttribute("zerobased") AndAlso PersElement.GetAttribute("zerobased") <> "" Then
                                                        Zero_based = CBool(PersElement.GetAttribute("zerobased"))
                                                    Else
                                                        Zero_based = False
                                                    End If
                                                    If (PersElement.GetAttribute("type") = "F") Or (PersElement.GetAttribute("type") = "E") Then
                                                        ' For types F and E the keyword text is kept in Item
                                                        ' and written as the expected answer.
                                                        Item = PersElement.SelectSingleNode("keywords").InnerText
                                                        'added for FIBE and allowed multiple answers on self assessment popups
                                                        ItemArray = Split(Item, ";")
                                                    End If
                                                    Value = ""

                                                    orng = owsheet.Range("A" & n & ":A" & n)
                                                    With orng
                                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                                        .VerticalAlignment = Excel.Constants.xlBottom
                                                        .WrapText = True
                                                        .MergeCells = False
                                                        .FormulaR1C1 = CStr(p + 1)
                                                    End With

                                                    ' rowtable stores the row minus 7, so question p of
                                                    ' the first block, at row 16 + p, is stored as 9 +
                                                    ' p.
                                                    rowtable(p) = n - 7
                                                    n = n + 1

                                                    Select Case PersElement.GetAttribute("type")
                                                        Case "M"
                                                            ' Type M gets a dash as its expected answer.
                                                            owsheet.Cells(n - 1, 6).formular1c1 = "-"

                                                        Case "F", "E"

                                                            ' Text format keeps Excel from reading the keywords
                                                            ' as numbers or formulas.
                                                            owsheet.Cells(n - 1, 6).numberformat = "@"
                                                            owsheet.Cells(n - 1, 6).formular1c1 = Item

                                                        Case Else
                                                            If PersElement.GetAttribute("type") = "" Then
                                                                ' A question without a type skips the
                                                                ' expected-answer cell but keeps its numbered row
                                                                ' and rowtable entry, because the jump lands before
                                                                ' p is advanced.
                                                                GoTo 100
                                                            End If
                                                            ' k counts the correct answers found so far, and s
                                                            ' is the index of the answer being examined.
                                                            k = 0
                                                            If Zero_based Then
                                                                s = 0
                                                            Else
                                                                s = 1
                                                            End If

                                                            For Each AnswElement In PersElement.SelectSingleNode("answers")
                                                                ' An answer counts as correct when its value
                                                                ' attribute is "correct" in any letter case, or is
                                                                ' numeric. Their indices are joined with semicolons;
                                                                ' with 1-based numbering, answers 2 and 4 marked
                                                                ' correct give "2;4".
                                                                If LCase(AnswElement.GetAttribute("value")) = "correct" OrElse IsNumeric(AnswElement.GetAttribute("value")) Then
                                                                    If k = 0 Then
                                                                        Value &= s
                                                                    Else
                                                                        Value &= ";" & s
                                                                    End If
                                                                    k = k + 1
                                                                End If
                                                                ' Column F is rewritten for every answer, so it ends
                                                                ' up holding the complete list, or a dash when no
                                                                ' answer was correct.
                                                                If k = 0 Then
                                                                    owsheet.Cells(n - 1, 6).formular1c1 = "-"
                                                                Else
                                                                    owsheet.Cells(n - 1, 6).formular1c1 = Value

                                                                End If
                                                                s = s + 1
                                                            Next
                                                    End Select
100:
                                                    ' Setting cbool1 here sends every later participant
                                                    ' down the copy path above.
                                                    cbool1 = True
                                                    p = p + 1
                                                Next
                                            End If

                                            ' Answers go into column C only when the split
                                            ' response has at least one entry per question. Row
                                            ' rowtable(l) + 7 is row 16 + l in the first block.
                                            If UBound(rowtable) <= UBound(Splits) Then
                                                For l = 0 To UBound(rowtable) Step 1
                                                    If Splits(l).Length <= 3 And (InStr(Splits(l), " ") <> -1) And (Splits(l).EndsWith("i") OrElse Splits(l).EndsWith("c")) Then
                                                        owsheet.Cells(rowtable(l) + 7, 3).formular1c1 = Splits(l)
                                                    Else
                                                        owsheet.Cells(rowtable(l) + 7, 3).formular1c1 = Splits(l)
                                                    End If

                                                    ' m_TotPercentCorrect holds the class fraction
                                                    ' correct for each question. NaN or -1 is shown as a
                                                    ' dash; otherwise 0.8567, for example, becomes
                                                    ' 85.67%.
                                                    If CStr(m_TotPercentCorrect(l)) = "NaN" Then
                                                        owsheet.Cells(rowtable(l) + 7, 8).formular1c1 = "-"
                                                    ElseIf m_TotPercentCorrect(l) = -1 Then
                                                        owsheet.Cells(rowtable(l) + 7, 8).formular1c1 = "-"
                                                    Else
                                                        owsheet.Cells(rowtable(l) + 7, 8).formular1c1 = CStr(Round((m_TotPercentCorrect(l) * 100), 2)) & "%"
                                                    End If

                                                Next
                                            End If

                                            ' These are the same participant percentages as for
                                            ' copied blocks, written into the summary row t.
                                            If m_iCTotal <> 0 Then
                                                owsheet.Cells.Range("F" & CStr(t) & ":" + "F" & CStr(t)).FormulaR1C1 = CStr(Round(CType(RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).CTotal / m_iCTotal, Double) * 100, 2)) & "%"
                                                owsheet.Cells.Range("H" & CStr(t) & ":" + "H" & CStr(t)).FormulaR1C1 = CStr(Round(((RepInfo(j).PartResps(PartInfo.Location(q).Participant(r).UnitID).CTotal / m_iCTotal - m_dAvgPerCorrect) * 100), 2)) & "%"
                                            End If
                                            If PartInfo.Location(q).Participant(r).Attended = "False" Then
                                                ' The range runs from row 6, the first block's name
                                                ' row, to the end of its table. The font change is
                                                ' applied once, after all participants.
                                                orngGrey = owsheet.Range("A" & 6 & ":H" & n - 1)
                                                bAbsent = True
                                            End If

                                            ' n moves past a blank row, and iBlockRows at n - 2 is
                                            ' the table's last row. For Q questions starting at
                                            ' row 16 it is 15 + Q, the bottom of the range later
                                            ' blocks copy.
                                            n = n + 1
                                            'then paste the results from above into the A16:.. cell.. !!
                                            iBlockRows = n - 2
                                        End If
                                        ' With the option checked, a horizontal page break is
                                        ' placed at row n so the next block starts on a new page.
                                        If m_frmMain.ChkPrintPageBreaks.Checked Then
                                            xApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(owsheet.Rows(n))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                ' This is applied only after the loop, to the range saved for the first block.
                If bAbsent Then

                    orngGrey.Font.ColorIndex = 48
                End If
                'Else, if participant data is only being used and no subquestion tables have to be formatted just write out message
                'that no participants responded
                If Not cbool2 Then
                    ' cbool2 stayed False, so no participant block was written, and a message
                    ' merged across A7 to I7 is shown instead.
                    orng = owsheet.Range("A7:I7")
                    With orng
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
                ' Selecting A1 leaves the view at the top of the report.
                owsheet.Cells(1, 1).Select()

                ' The workbook is tagged with a custom string property that holds the report type
                ' caption.
                xApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByPart"))
                xApp.ActiveWindow.DisplayGridlines = False

                If Bundled Then
                    ' Bundled reports are saved as the bundle number with an .xls extension in the
                    ' Bundle folder under USERAPPDATA and then closed. Otherwise Excel is made
                    ' visible and left running for the user.
                    xApp.ActiveWorkbook._SaveAs(USERAPPDATA + "\Bundle\" + CStr(m_iReportBundNum) + ".xls")
                    xApp.ActiveWorkbook.Close()
                Else
                    xApp.Visible = True
                End If
            End If
        End If

        ' This cleanup is reached on success, after a failed load, and when there are no
        ' participants.
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ' Excel is quit only when it was not shown, so a visible report stays open after the
        ' references below are released.
        If Not xApp.Visible Then xApp.Quit()
        ReleaseCOMObjects(orngGrey)
        ReleaseCOMObjects(orng)
        ReleaseCOMObjects(owsheet)
        ReleaseCOMObjects(xApp)
        orng = Nothing
        owsheet = Nothing
        xApp = Nothing
        Element = Nothing
        PersElement = Nothing
        AnswElement = Nothing
        xmlDoc = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

End Module
