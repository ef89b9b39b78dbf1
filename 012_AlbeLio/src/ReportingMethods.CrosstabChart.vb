' Builds an Excel workbook with a crosstab table and a 3-D column chart for each question in a
' session file, splitting answer percentages by demographic group. A single routine loads the
' session XML, fills demographic, group and participant structures through helper calls, and then
' walks the question nodes in document order. Rows are placed by one running row counter, so each
' question's title, header, group rows and chart sit below the one before. Option Strict Off
' allows the late-bound Excel calls such as Sheets(i).name and .merge() and the implicit
' string-to-number and string-to-Boolean conversions used throughout.
Option Strict Off
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

#Region "TPReports Namespace"
Partial Public Module ReportingMethods
#Region "Excel Crosstabulation Chart"
    ''' <summary>
    ''' Reads "TPSession.xml" from the folder in Path. When Bundled is True, it saves the workbook
    ''' into the Bundle folder under USERAPPDATA and quits Excel. Otherwise it leaves Excel visible
    ''' to the user. Every exit path resets the cursor, and the completed and cancelled paths also
    ''' release the COM references.
    ''' </summary>
    Public Sub ExcelCrosstabChart(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim t_objExcelApp As New Excel.Application
        Dim t_xmlSessionDoc As New XmlDocument
        Dim t_objExcelWorkSheet As Excel.Worksheet
        Dim t_objExcelWorkRange As Excel.Range
        Dim t_objExcelChartObj As Excel.ChartObject
        Dim t_objExcelSeriesCollection As Excel.Series
        Dim t_sSheetName As String
        Dim t_sheet As String

        Dim t_sBox As String

        Dim t_bZeroBased As Boolean
        Dim blnSkip As Boolean

        Dim t_xmlDemographicNodes As XmlElement
        Dim t_xmlDemographicNode As XmlElement
        Dim t_xmlANSNode As XmlElement = Nothing
        Dim t_xmlRespNode As XmlElement = Nothing

        Dim t_structCrossinfo As New CrossInfo
        Dim t_DemoInfo() As DemoInfo
        Dim t_GrpINFO As New GroupsStruct
        Dim t_partiInfo As ParticipantList

        Dim t_arrAnswerTotals() As String
        Dim t_arrDemoTotals() As Integer
        Dim t_arrResponses() As String
        Dim t_sKeyWordAry() As String = Nothing
        Dim t_strKeyWordUsed As String
        Dim t_strArray() As String
        Dim t_AnswerArray() As String

        Dim t_strParticipantText As String
        Dim t_strTextLoc As String
        Dim t_strAnswerText As String
        Dim t_strAnswerCol As String
        Dim t_strQuesText As String

        Dim t_intCount As Integer = 0
        Dim t_intResponseCount As Integer
        Dim t_intRowQuestionText As Integer
        Dim t_intTextLen As Integer
        Dim t_intRowStart As Integer
        Dim t_intRowTmp As Integer
        Dim t_intRowTypeStart As Integer
        Dim t_AnswerCount As Integer
        Dim t_intKeyWordCount As Integer
        Dim t_intMatched As Integer
        Dim t_intAnsValue As Integer
        Dim t_intRespCount As Integer
        Dim t_intStart As Integer
        Dim intPartPosition As Integer
        Dim intCounted As Integer
        Dim intTotal As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim p As Integer

        ' The wait cursor stays on for the whole run. The load-failure exit, the cancel exit and
        ' the normal end each set it back to the default.
        Cursor.Current = Cursors.WaitCursor

        Try
            ' If the session file fails to load, a message box reports it and Excel is quit.
            t_xmlSessionDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            t_objExcelApp.Quit()
            ReleaseCOMObjects(t_objExcelApp)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        ' The new workbook becomes the ActiveWorkbook, and all later sheet lookups go through that
        ' workbook.
        t_objExcelApp.Workbooks.Add()

        'Change First Worksheet's Name.
        t_sSheetName = CheckReportNameLength(CStr(LanguageInitialization.DISPLAYTEXT("TabChartName")))
        ' Walks however many default sheets the new workbook has. It renames the first to the
        ' localized report name and hides the second and third, so only the report sheet is shown.
        ' Any further sheets are left as they are.
        For i = 1 To t_objExcelApp.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    t_sheet = t_objExcelApp.ActiveWorkbook.Sheets(i).name
                    t_objExcelApp.ActiveWorkbook.Sheets(t_sheet).Name = t_sSheetName
                Case 2
                    t_sheet = t_objExcelApp.ActiveWorkbook.Sheets(i).name
                    t_objExcelApp.ActiveWorkbook.Sheets(t_sheet).Visible = False
                Case 3
                    t_sheet = t_objExcelApp.ActiveWorkbook.Sheets(i).name
                    t_objExcelApp.ActiveWorkbook.Sheets(t_sheet).Visible = False
                Case Else
            End Select
        Next i

        'Get First Worksheet to edit.
        t_objExcelWorkSheet = t_objExcelApp.ActiveWorkbook.Sheets(t_sSheetName)
        ' Applies an Excel alignment constant to every cell as the base layout. Later ranges
        ' override it, and columns B to Z are re-aligned at the end.
        t_objExcelWorkSheet.Cells.HorizontalAlignment = -4131

        'Change Column width of Column A to fit after text is inputed.
        t_objExcelWorkSheet.Columns(1).ColumnWidth = 18

        'Change Font type and size.
        SetExcelFontFormat(t_objExcelWorkSheet)

        'Change Column width for the width of 10 columns.
        For i = 2 To 11
            ' Columns B through K hold the answer columns of the tables, so they get a uniform
            ' width of 15.
            t_objExcelWorkSheet.Columns(i).ColumnWidth = 15
        Next

        'Set value for cell A1 and give Bold font.
        t_objExcelWorkRange = t_objExcelWorkSheet.Range("A1:G1")
        ' The title is merged across A1:G1. A2 stays empty as a spacer above the session name and
        ' creation stamp.
        With t_objExcelWorkRange
            .HorizontalAlignment = -4108
            .merge()
            .FormulaR1C1 = (LanguageInitialization.DISPLAYTEXT("TabChartTitle"))
            .Font.Bold = True
        End With

        'Set value for cell A3 and give Bold font.
        t_objExcelWorkRange = t_objExcelWorkSheet.Range("A3:G3")
        With t_objExcelWorkRange
            .HorizontalAlignment = -4131
            .merge()
            .FormulaR1C1 = (LanguageInitialization.DISPLAYTEXT("SessName") & ": " & m_sSessionName)
            .Font.Bold = True
        End With

        'Set value for cell A4 and give Bold font.
        t_objExcelWorkRange = t_objExcelWorkSheet.Range("A4:G4")
        With t_objExcelWorkRange
            .HorizontalAlignment = -4131
            .merge()
            ' The creation stamp uses the local short date and short time formats of the running
            ' machine.
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' FillDemoInfo fills the demographic and group structures and reports whether there is any
        ' demographic data. Without it, no question tables are built, and only the message in row
        ' 7 is written.
        If FillDemoInfo(t_DemoInfo, t_xmlSessionDoc, t_GrpINFO) Then
            FillPartInfo(t_partiInfo, t_xmlSessionDoc)
            ' Row 5 is the first free row under the header block. Each question advances this
            ' counter past its own title, table and chart.
            t_intRowQuestionText = 5
            t_xmlDemographicNodes = CType(t_xmlSessionDoc.DocumentElement.SelectSingleNode("questions"), XmlElement)
            If Not t_xmlDemographicNodes Is Nothing Then
                'Determine how many questions exist
                t_intCount = 0
                ' Val turns a missing or non-numeric count attribute into 0. The progress bar
                ' maximum is then 0, while t_intCount still rises once per child node.
                t_intResponseCount = CInt(Val(t_xmlDemographicNodes.GetAttribute("count")))
                m_frmMain.PBar.Visible = True
                m_frmMain.PBar.Maximum = t_intResponseCount
                For Each t_xmlDemographicNode In t_xmlDemographicNodes.ChildNodes
                    ' A missing attribute and an empty one both give False, because assigning
                    ' Nothing to a Boolean yields False. Any other value is converted implicitly
                    ' from the attribute string.
                    If t_xmlDemographicNode.HasAttribute("zerobased") Then
                        If t_xmlDemographicNode.GetAttribute("zerobased") = "" Then
                            t_bZeroBased = Nothing
                        Else
                            t_bZeroBased = t_xmlDemographicNode.GetAttribute("zerobased")
                        End If
                    Else
                        t_bZeroBased = False
                    End If

                    ' Keywords are read only for fill-in-the-blank questions. The semicolon-split
                    ' list is what CheckKeywords tests each typed answer against.
                    If t_xmlDemographicNode.GetAttribute("type") = "F" Then
                        t_strKeyWordUsed = t_xmlDemographicNode.SelectSingleNode("keywords").InnerText
                        t_sKeyWordAry = Split(t_strKeyWordUsed, ";")
                    End If
                    Try
                        ' The cancel flag is checked once per question. On cancel it is cleared,
                        ' and the workbook is closed without saving. The COM references and XML
                        ' objects are released before leaving. Any exception in this block is
                        ' swallowed, so a progress-bar error does not stop the report.
                        If m_bCancelReport = True Then
                            m_bCancelReport = False
                            t_objExcelApp.ActiveWorkbook.Close(False)
                            t_objExcelApp.Quit()
                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False

                            ReleaseCOMObjects(t_objExcelChartObj)
                            ReleaseCOMObjects(t_objExcelWorkRange)
                            ReleaseCOMObjects(t_objExcelWorkSheet)
                            ReleaseCOMObjects(t_objExcelApp)

                            t_objExcelChartObj = Nothing
                            t_objExcelWorkRange = Nothing
                            t_objExcelWorkSheet = Nothing
                            t_objExcelApp = Nothing

                            t_xmlDemographicNodes = Nothing
                            t_xmlANSNode = Nothing
                            t_xmlDemographicNode = Nothing
                            t_xmlRespNode = Nothing

                            t_xmlSessionDoc = Nothing
                            GC.Collect()

                            Cursor.Current = Cursors.Default
                            Exit Sub
                        Else
                            m_frmMain.PBar.Value = t_intCount
                        End If
                    Catch
                    End Try
                    ' Pumps pending window messages so the form can repaint the progress bar and
                    ' handle input that may set the cancel flag before the next question.
                    Application.DoEvents()

                    ' Vertical-tab characters are removed from the question text before it is
                    ' written into a merged cell.
                    t_strQuesText = t_xmlDemographicNode.SelectSingleNode("text").InnerText.Replace(Chr(11), "")

                    '*********************************************************************************
                    '**************************************ESSAY/MOMENT*******************************
                    '*********************************************************************************

                    Select Case t_xmlDemographicNode.GetAttribute("type")
                        ' Essay and moment questions get only a numbered title row, with no answer
                        ' header, table or chart.
                        Case "E", "M"
                            Select Case t_xmlDemographicNode.GetAttribute("type")
                                Case "E"
                                    t_strQuesText &= " " & LanguageInitialization.DISPLAYTEXT("Essay")
                                Case "M"
                                    t_strQuesText &= " " & LanguageInitialization.DISPLAYTEXT("Moment")
                            End Select

                            ' Long titles span extra merged rows so the wrapped text fits. For 200
                            ' characters, 200/90 = 2.22 and CInt gives 2, so the range covers the
                            ' current row plus two more. CInt rounds halves to even, so 135
                            ' characters (1.5) gives 2 and 225 characters (2.5) also gives 2.
                            If Len(t_strQuesText) > 90 Then
                                t_intTextLen = CInt((Len(t_strQuesText) / 90))
                                t_objExcelWorkRange = t_objExcelWorkSheet.Range("A" & CStr(t_intRowQuestionText) & ":I" & CStr(t_intRowQuestionText + t_intTextLen), Type.Missing)
                                t_intRowQuestionText = t_intRowQuestionText + t_intTextLen
                            Else
                                ' Short titles move down one row first, which leaves a blank line
                                ' between this title and the previous block.
                                t_intRowQuestionText = t_intRowQuestionText + 1
                                t_objExcelWorkRange = t_objExcelWorkSheet.Range("A" & CStr(t_intRowQuestionText) & ":G" & CStr(t_intRowQuestionText), Type.Missing)
                            End If
                            'Put the Question Number and the question text in the designated cell.
                            With t_objExcelWorkRange
                                .HorizontalAlignment = -4131
                                .VerticalAlignment = -4107
                                .WrapText = True
                                .MergeCells = False
                                .merge()
                                .Font.Bold = True
                                ' The question number is t_intCount + 1, and t_intCount counts
                                ' every child node. Nodes with an empty type, which are skipped,
                                ' still use up a number.
                                .FormulaR1C1 = CStr(t_intCount + 1) & ".)  " & t_strQuesText
                            End With
                            t_intRowQuestionText = t_intRowQuestionText + 1
                        Case Else
                            'Skip "blue bar", moments and essays.
                            If t_xmlDemographicNode.GetAttribute("type") <> "" Then
                                If t_xmlDemographicNode.GetAttribute("type") = "F" Then
                                    t_strQuesText &= " " & LanguageInitialization.DISPLAYTEXT("FillBlank")
                                End If
                                'Put the Question Number and the question text in the designated cell.
                                t_intRowStart = t_intRowQuestionText
                                If Len(t_strQuesText) > 90 Then
                                    t_intTextLen = CInt((Len(t_strQuesText) / 90))
                                    t_objExcelWorkRange = t_objExcelWorkSheet.Range("A" & CStr(t_intRowQuestionText) & ":G" & CStr(t_intRowQuestionText + t_intTextLen), Type.Missing)
                                    t_intRowQuestionText = t_intRowQuestionText + t_intTextLen
                                Else
                                    t_intRowQuestionText = t_intRowQuestionText + 1
                                    t_objExcelWorkRange = t_objExcelWorkSheet.Range("A" & CStr(t_intRowQuestionText) & ":G" & CStr(t_intRowQuestionText), Type.Missing)
                                End If

                                With t_objExcelWorkRange
                                    .HorizontalAlignment = -4131
                                    .VerticalAlignment = -4107
                                    .WrapText = True
                                    .MergeCells = False
                                    .merge()
                                    .Font.Bold = True
                                    .FormulaR1C1 = CStr(t_intCount + 1) & ".)  " & t_strQuesText
                                End With
                                t_intRowQuestionText = t_intRowQuestionText + 1

                                'Loop through answer nodes to find the correct answer for color-coding and for number of answers
                                t_AnswerCount = 1
                                t_strAnswerText = vbTab
                                t_strAnswerCol = ""
                                Select Case t_xmlDemographicNode.GetAttribute("type")
                                    Case "F"
                                        ' A fill-in-the-blank question has three total slots. Slot
                                        ' 0 counts answers that match a keyword, slot 1 counts all
                                        ' other answers, and slot 2 is never incremented. The
                                        ' header shows the keyword text in B and the localized
                                        ' "other" label in C.
                                        ReDim t_arrDemoTotals(2)
                                        t_strAnswerCol = "B"
                                        t_strAnswerText += t_strKeyWordUsed.Replace(vbTab, "") & vbTab & LanguageInitialization.DISPLAYTEXT("RespOther") & vbTab
                                        t_AnswerCount = t_AnswerCount + 2
                                    Case "H"
                                        ' For a keyword question with n answers, the header lists
                                        ' the match counts from "n/n" down to "0/n". With n = 3,
                                        ' that gives four headers in B to E, and t_AnswerCount = 5
                                        ' selects E as the last column.
                                        t_intKeyWordCount = CInt(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value)
                                        Do While t_intKeyWordCount >= 0
                                            t_strAnswerText += LanguageInitialization.DISPLAYTEXT("ResQuesMatched") & " " & t_intKeyWordCount & "/" & CInt(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value) & vbTab
                                            t_intKeyWordCount = t_intKeyWordCount - 1
                                        Loop
                                        t_strAnswerCol = "B"
                                        t_AnswerCount = CInt(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value) + 2
                                    Case Else
                                        t_xmlANSNode = CType(t_xmlDemographicNode.SelectSingleNode("answers"), XmlElement)
                                        ' Each answer's text becomes one header cell. Answers
                                        ' whose value attribute is "correct" add their column
                                        ' letter to t_strAnswerCol. The letter is taken at
                                        ' t_AnswerCount + 1 before the increment, so the first
                                        ' answer maps to B and the second to C.
                                        For Each t_xmlRespNode In t_xmlANSNode
                                            t_strAnswerText &= t_xmlRespNode.SelectSingleNode("text").InnerText.Replace(vbTab, "") & vbTab
                                            If t_xmlRespNode.GetAttribute("value").ToLower = "correct" Then
                                                t_strAnswerCol &= Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", (t_AnswerCount) + 1, 1)
                                            End If
                                            t_AnswerCount = t_AnswerCount + 1
                                        Next
                                End Select
                                ' The tab-separated header is pasted through the clipboard so
                                ' Excel spreads it across columns. The row is formatted as text
                                ' first, so answer labels that look like numbers or dates stay as
                                ' typed. Clearing the clipboard before and after keeps earlier
                                ' content from being pasted or left behind.
                                Clipboard.SetDataObject("")
                                Clipboard.SetDataObject(t_strAnswerText)
                                t_objExcelWorkSheet.Cells(t_intRowQuestionText, 1).Select()
                                'change text format to text
                                t_objExcelWorkSheet.Rows(t_intRowQuestionText).Numberformat = "@"
                                t_objExcelApp.ActiveSheet.Paste()
                                Clipboard.SetDataObject("")
                                ' Bolds the header from A to the last answer column. With four
                                ' answers, t_AnswerCount is 5 and the range ends at column E.
                                t_objExcelWorkSheet.Range("A" & CStr(t_intRowQuestionText) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", t_AnswerCount, 1) & CStr(t_intRowQuestionText)).Font.Bold = True
                                ' t_intRowTmp keeps the header row, and the counter moves to the
                                ' first group row. Because blnSkip is True here, the copy branch
                                ' below is not taken, and the data rows start right under the
                                ' header.
                                t_intRowTmp = t_intRowQuestionText
                                t_intRowQuestionText = t_intRowQuestionText + 1
                                blnSkip = True
                                If t_xmlDemographicNode.GetAttribute("type") <> "F" Then
                                    t_structCrossinfo.QuesAnsCount = CLng(Val(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value))
                                End If
                                ' The table and chart are built only when the group structure has
                                ' a group index. Otherwise the question shows just its title and
                                ' header row.
                                If Not t_GrpINFO.GroupIndex Is Nothing Then
                                    If Not blnSkip Then
                                        'Copy and paste for multi scope
                                        t_objExcelWorkSheet.Cells.Range("A" & CStr(t_intRowStart) & ":M" & CStr(t_intRowTmp)).Copy()
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 1).Select()
                                        t_objExcelApp.ActiveSheet.Paste()
                                        Clipboard.SetDataObject("")
                                        t_intRowQuestionText = t_intRowQuestionText + (t_intRowTmp - t_intRowStart + 1)
                                    End If
                                    t_intRowTypeStart = t_intRowQuestionText
                                    If t_xmlDemographicNode.GetAttribute("type") <> "F" Then
                                        ' Both arrays are first sized count + 1 for count answers.
                                        ' Multiple-choice questions then shrink them to exactly
                                        ' count slots. Keyword questions keep count + 1, one slot
                                        ' per possible number of matched digits from 0 to count.
                                        ReDim t_arrAnswerTotals(CInt(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value))
                                        ReDim t_arrDemoTotals(CInt(t_xmlDemographicNode.SelectSingleNode("answers").Attributes("count").Value))
                                        If t_xmlDemographicNode.GetAttribute("type") = "H" Then
                                            For i = UBound(t_arrAnswerTotals) To 0 Step -1
                                                t_arrAnswerTotals(i) = LanguageInitialization.DISPLAYTEXT("ResQuesMatched") & " " & i & "/" & UBound(t_arrAnswerTotals)
                                            Next
                                            i = UBound(t_arrAnswerTotals) + 1
                                        Else
                                            Try
                                                t_xmlANSNode = CType(t_xmlDemographicNode.SelectSingleNode("answers"), XmlElement)
                                                i = 0
                                                For Each t_xmlRespNode In t_xmlANSNode
                                                    ' Answer texts are copied in node order. An error
                                                    ' here, such as more answer nodes than the count
                                                    ' attribute allows, is swallowed and leaves the
                                                    ' remaining slots as they are.
                                                    t_arrAnswerTotals(i) = t_xmlRespNode.SelectSingleNode("text").InnerText
                                                    i = i + 1
                                                Next
                                            Catch
                                            End Try
                                            ReDim t_arrAnswerTotals(UBound(t_arrAnswerTotals) - 1)
                                            ReDim t_arrDemoTotals(UBound(t_arrDemoTotals) - 1)
                                        End If
                                    End If
                                    'Gather Response Information for that specific question
                                    t_xmlANSNode = CType(t_xmlDemographicNode.SelectSingleNode("responses"), XmlElement)
                                    If Not t_xmlANSNode Is Nothing Then
                                        t_intRespCount = 0
                                        ' ReDim to -1 creates an empty array with UBound -1. When
                                        ' a question has no response elements, the per-response
                                        ' loops below then run zero times.
                                        ReDim t_arrResponses(t_intRespCount - 1)
                                        For Each t_xmlRespNode In t_xmlANSNode
                                            If t_xmlRespNode.Name = "response" Then
                                                ReDim Preserve t_arrResponses(t_intRespCount)
                                                ' Each response's inner text is a comma-separated
                                                ' record. The code reads field 0 as the participant,
                                                ' field 1 as the starting position, and field 3 as
                                                ' the semicolon-separated answers.
                                                t_arrResponses(t_intRespCount) = t_xmlRespNode.InnerText
                                                t_intRespCount = t_intRespCount + 1
                                            End If
                                        Next
                                    End If
                                    ' Each group gets one row of percentages. intCounted restarts
                                    ' at 0 for each group, and the totals are recomputed from all
                                    ' responses every time.
                                    For m = 0 To UBound(t_GrpINFO.GroupIndex)
                                        intCounted = 0
                                        t_strAnswerText = ""
                                        Select Case t_xmlDemographicNode.GetAttribute("type")
                                            Case "F"
                                                For i = 0 To UBound(t_arrDemoTotals)
                                                    t_arrDemoTotals(i) = 0
                                                Next
                                                For i = 0 To UBound(t_arrResponses)
                                                    ' Field 1 is converted implicitly to an integer, and
                                                    ' field 3 is split on semicolons. The inner loop
                                                    ' stops at UBound - 1, so the last piece, such as
                                                    ' the empty string after a trailing semicolon, is
                                                    ' never counted.
                                                    t_strArray = Split(t_arrResponses(i), ",")
                                                    t_strParticipantText = t_strArray(0)
                                                    t_intStart = t_strArray(1)
                                                    t_AnswerArray = Split(t_strArray(3), ";")
                                                    For j = 0 To UBound(t_AnswerArray) - 1
                                                        Try
                                                            ' The lookup key is the participant text, a colon,
                                                            ' and the answer's absolute position. Addition binds
                                                            ' tighter than &, so j + t_intStart is summed first:
                                                            ' with start 5, j = 1 gives "P:6". Only answers
                                                            ' whose key is in the group's LocDevice list are
                                                            ' counted for that group.
                                                            t_strTextLoc = t_strParticipantText & ":" & j + t_intStart
                                                            intPartPosition = Array.IndexOf(t_GrpINFO.Groups(m).LocDevice, t_strTextLoc)
                                                            If intPartPosition <> -1 Then
                                                                ' The attendance check is indexed by intCounted, the
                                                                ' running count of answers visited for this group,
                                                                ' and not by intPartPosition. Lookup and index
                                                                ' errors are swallowed by the surrounding Try.
                                                                If t_GrpINFO.Attended(intCounted) <> "False" Then
                                                                    If CheckKeywords(t_sKeyWordAry, t_AnswerArray(j)) Then
                                                                        t_arrDemoTotals(0) += 1
                                                                    Else
                                                                        t_arrDemoTotals(1) += 1
                                                                    End If
                                                                End If
                                                            End If
                                                        Catch
                                                        End Try
                                                        intCounted += 1
                                                    Next
                                                Next
                                            Case "H"
                                                ' ReDim without Preserve clears the totals for this
                                                ' group while keeping the size of count + 1 slots.
                                                t_sKeyWordAry = Split(t_xmlDemographicNode.SelectSingleNode("keywords").InnerText, ";")
                                                ReDim t_arrDemoTotals(UBound(t_arrDemoTotals))
                                                'go through responses
                                                For i = 0 To UBound(t_arrResponses)
                                                    'spliting responses into array
                                                    t_strArray = Split(t_arrResponses(i), ",")
                                                    'get responses text info
                                                    t_strParticipantText = t_strArray(0)
                                                    t_intStart = t_strArray(1)
                                                    'put each keyword answer into t_AnswerArray array
                                                    t_AnswerArray = Split(t_strArray(3), ";")
                                                    'for every keyword answer
                                                    For j = 0 To UBound(t_AnswerArray) - 1
                                                        'foreach character in the answer
                                                        t_intMatched = 0
                                                        ' Counts the positions where the answer digit equals
                                                        ' the keyword at the same index. With keywords
                                                        ' "3;1;4", the answer "314" scores 3 and "341"
                                                        ' scores 1. Only its first digit matches, and
                                                        ' non-digits never count.
                                                        For k = 0 To Len(t_AnswerArray(j)) - 1
                                                            t_strAnswerText = t_AnswerArray(j).Substring(k, 1)
                                                            'if its a number and same as respective keyword character - right number is true
                                                            If IsNumeric(t_strAnswerText) AndAlso k <= UBound(t_sKeyWordAry) AndAlso t_strAnswerText = t_sKeyWordAry(k) Then
                                                                t_intMatched = t_intMatched + 1
                                                            End If
                                                        Next
                                                        t_strTextLoc = t_strParticipantText & ":" & j + t_intStart
                                                        Try
                                                            intPartPosition = Array.IndexOf(t_GrpINFO.Groups(m).LocDevice, t_strTextLoc)
                                                            If intPartPosition <> -1 Then
                                                                ' The number of matched digits is used directly as
                                                                ' the slot index, so slot 3 counts answers with
                                                                ' three matches. An index past the array end raises
                                                                ' an error, and the Try swallows it.
                                                                t_arrDemoTotals(t_intMatched) += 1
                                                            End If
                                                        Catch
                                                        End Try
                                                    Next
                                                Next
                                            Case Else
                                                'Zero Based questions
                                                For j = 0 To UBound(t_arrAnswerTotals)
                                                    ' The digit that represents answer j is j + 1,
                                                    ' except that the tenth answer uses 0. For
                                                    ' zero-based questions the digit is j itself.
                                                    If Not t_bZeroBased Then
                                                        'answer is next integer after question number
                                                        t_intAnsValue = j + 1
                                                        'if q 10 - loops to integer 0
                                                        If t_intAnsValue = 10 Then
                                                            t_intAnsValue = 0
                                                        End If
                                                    Else
                                                        'answer is question number (0n9) 
                                                        t_intAnsValue = j
                                                    End If
                                                    t_arrDemoTotals(j) = 0
                                                    'foreach response
                                                    For i = 0 To UBound(t_arrResponses)
                                                        'split responses into array
                                                        t_strArray = Split(t_arrResponses(i), ",")
                                                        t_strParticipantText = t_strArray(0)
                                                        t_intStart = t_strArray(1)
                                                        'put each keyword answer into t_AnswerArray array
                                                        t_AnswerArray = Split(t_strArray(3), ";")
                                                        'foreach keyword answer
                                                        For k = 0 To UBound(t_AnswerArray) - 1
                                                            'foreach character in answer
                                                            For p = 0 To Len(t_AnswerArray(k)) - 1
                                                                'if element is numeric number and that number is the current answer
                                                                If IsNumeric(t_AnswerArray(k).Substring(p, 1)) AndAlso CDbl(t_AnswerArray(k).Substring(p, 1)) = t_intAnsValue Then
                                                                    'track name and pos found
                                                                    t_strTextLoc = t_strParticipantText & ":" & k + t_intStart
                                                                    'Does this locDevice entry exist in the current group's LocDevice array?
                                                                    If Not t_GrpINFO.Groups(m).LocDevice Is Nothing Then
                                                                        intPartPosition = Array.IndexOf(t_GrpINFO.Groups(m).LocDevice, t_strTextLoc)
                                                                        If intPartPosition <> -1 Then
                                                                            t_arrDemoTotals(j) = t_arrDemoTotals(j) + 1
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                            intCounted += 1
                                                        Next
                                                    Next
                                                Next
                                        End Select
                                        ' The percentages are each slot divided by the sum of all
                                        ' slots for this group. With totals 3, 1, 0, the row shows
                                        ' 75%, 25% and 0%.
                                        intTotal = 0
                                        t_strAnswerText = ""
                                        For j = 0 To UBound(t_arrDemoTotals)
                                            intTotal = intTotal + t_arrDemoTotals(j)
                                        Next
                                        If t_xmlDemographicNode.GetAttribute("type") = "H" Then
                                            ' Keyword slots are written from the highest match
                                            ' count down to 0, so they line up with the header,
                                            ' which runs from "n/n" to "0/n".
                                            For j = UBound(t_arrDemoTotals) To 0 Step -1
                                                ' If the group has no counted answers, intTotal is 0
                                                ' and 0/0 is NaN. The "NaN" text is replaced with
                                                ' the localized zero-percent string.
                                                t_sBox = FormatPercent(t_arrDemoTotals(j) / intTotal)
                                                If t_sBox = "NaN" Then
                                                    t_sBox = CStr(LanguageInitialization.DISPLAYTEXT("0%"))
                                                End If
                                                t_strAnswerText = t_strAnswerText & t_sBox & vbTab
                                            Next
                                        Else
                                            For j = 0 To UBound(t_arrDemoTotals)
                                                t_sBox = FormatPercent(t_arrDemoTotals(j) / intTotal)
                                                If t_sBox = "NaN" Then
                                                    t_sBox = CStr(LanguageInitialization.DISPLAYTEXT("0%"))
                                                End If
                                                t_strAnswerText = t_strAnswerText & t_sBox & vbTab
                                            Next
                                        End If
                                        ' Column A takes the group name as bold text. The
                                        ' tab-joined percentages go into B and are split by
                                        ' TextToColumns, using tab as the custom delimiter, so
                                        ' Excel parses each percentage into its own cell.
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 1).NumberFormat = "@" 'Text Format Header Cell.
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 1).Font.Bold = True 'Bold 
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 1).formular1c1 = t_GrpINFO.GroupIndex(m).Replace(vbTab, "")
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 2).formular1c1 = t_strAnswerText ' put t_arrDemoTotals values into Question row
                                        t_objExcelWorkSheet.Cells(t_intRowQuestionText, 2).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=False, Other:=True, OtherChar:=vbTab)
                                        t_intRowQuestionText = t_intRowQuestionText + 1
                                    Next
                                    ' Outlines every percentage cell from B to the last answer
                                    ' column, over all group rows of this question.
                                    t_objExcelWorkRange = t_objExcelWorkSheet.Range("B" & CStr(t_intRowTypeStart) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", t_AnswerCount, 1) & CStr((t_intRowQuestionText - 1)))
                                    With t_objExcelWorkRange
                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                                        Try
                                            ' A one-column table has no inside vertical borders,
                                            ' and Excel raises an error for them. The Try lets the
                                            ' rest of the report continue.
                                            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                                        Catch
                                            Console.WriteLine("")
                                        End Try
                                    End With

                                    ' Shades each column letter collected in t_strAnswerCol across
                                    ' the group rows. That is every correct answer for multiple
                                    ' choice, and column B for keyword and fill-in-the-blank
                                    ' questions, which is the keyword-match or full-match column.
                                    If t_strAnswerCol <> "" Then
                                        For j = 1 To Len(t_strAnswerCol)
                                            t_objExcelWorkRange = t_objExcelWorkSheet.Range(Mid(t_strAnswerCol, j, 1) & CStr(t_intRowTypeStart) & ":" & Mid(t_strAnswerCol, j, 1) & CStr((t_intRowQuestionText - 1)))
                                            t_objExcelWorkRange.Font.ColorIndex = 2
                                            With t_objExcelWorkRange.Interior
                                                .ColorIndex = 50
                                                .Pattern = 1
                                                .PatternColorIndex = -4105
                                            End With
                                        Next
                                    End If

                                    blnSkip = False
                                    'Create a chart and set the chart type
                                    t_objExcelChartObj = t_objExcelWorkSheet.ChartObjects.Add(10, (t_intRowQuestionText * 12.75), 595, 225)
                                    t_objExcelChartObj.Chart.ChartType = Excel.XlChartType.xl3DColumnClustered

                                    'charts values based on a row.. you cant highlight both row and column and chart both like answers and data.
                                    t_objExcelChartObj.Chart.SetSourceData(t_objExcelWorkSheet.Range("A" & CStr(t_intRowTypeStart) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", t_AnswerCount, 1) & CStr((t_intRowQuestionText - 1))), 1)
                                    ' This reuses m after the group loop has finished: one
                                    ' series per group, numbered from 1. X values come from the
                                    ' header row just above the table, and series that cannot
                                    ' be set are skipped.
                                    For m = 1 To UBound(t_GrpINFO.GroupIndex) + 1
                                        t_objExcelWorkRange = t_objExcelWorkSheet.Range("B" & CStr(t_intRowTypeStart - 1) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", t_AnswerCount, 1) & CStr((t_intRowTypeStart - 1)))
                                        Try
                                            t_objExcelSeriesCollection = DirectCast(t_objExcelChartObj.Chart.SeriesCollection(m), Excel.Series)
                                            t_objExcelSeriesCollection.XValues = t_objExcelWorkRange
                                        Catch
                                        End Try
                                    Next
                                    'Edit chart axis.  Earlier version did not accept these methods.
                                    t_objExcelChartObj.Chart.Axes(2, 1).MajorUnit = 0.1
                                    t_objExcelChartObj.Chart.Axes(2, 1).MinorUnit = 0.1
                                    t_objExcelChartObj.Chart.ChartArea.Fill.PresetTextured(Office.MsoPresetTexture.msoTextureCanvas)
                                    t_objExcelChartObj.Chart.Elevation = 15
                                    t_objExcelChartObj.Chart.Perspective = 30
                                    t_objExcelChartObj.Chart.Rotation = 20
                                    t_objExcelChartObj.Chart.RightAngleAxes = True
                                    t_objExcelChartObj.Chart.HeightPercent = 100
                                    t_objExcelChartObj.Chart.AutoScaling = True
                                    ' Skips 20 rows for the chart, since 225 points / 12.75 per
                                    ' row is about 17.6 rows. The next question then starts below
                                    ' it.
                                    t_intRowQuestionText = t_intRowQuestionText + 20
                                    If m_frmMain.ChkPrintPageBreaks.Checked = True Then
                                        ' With page breaks enabled, a horizontal break is added at
                                        ' the row where the next question will begin, so each
                                        ' question and chart prints on its own page.
                                        t_objExcelApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(t_objExcelWorkSheet.Rows(t_intRowQuestionText))
                                    End If
                                End If
                            End If
                    End Select
                    t_intCount = t_intCount + 1
                Next
            End If
            'Give charts and mergedrange rounded corners, and give rounded corners a shadow.
            For i = 1 To CInt(t_objExcelWorkSheet.DrawingObjects.Count)
                t_objExcelWorkSheet.DrawingObjects(i).RoundedCorners = True
                t_objExcelWorkSheet.DrawingObjects(i).Shadow = True
            Next
        Else
            ' Shown instead of any question tables when FillDemoInfo reports no demographic data.
            t_objExcelWorkRange = t_objExcelWorkSheet.Range("A7:I7", Type.Missing)
            With t_objExcelWorkRange
                .HorizontalAlignment = -4131
                .merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("TabNoDemo")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        ' Centers all answer and percentage columns, overriding the sheet-wide alignment set at
        ' the start.
        t_objExcelWorkSheet.Columns("B:Z").HorizontalAlignment = -4108

        Try
            ' Excel replaces &P with the page number and &N with the total page count. Any failure
            ' to set the footer is ignored.
            t_objExcelWorkSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception

        End Try

        'Make Orientation Landscape.  This depends on the version of Office installed.  Do not change.
        Try
            t_objExcelWorkSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch
        End Try

        ' Tags the workbook with a custom string property whose name is the localized report-type
        ' label and whose value is this report's name.
        t_objExcelApp.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT("TurnRepType"), False, Office.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT("TabChartName"))

        If Bundled = True Then
            ' Bundled reports are saved as <bundle number>.xls in the Bundle folder, and Excel is
            ' then closed. The workbook is not shown.
            t_objExcelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            t_objExcelApp.ActiveWorkbook.Close()
            t_objExcelApp.Quit()
        Else
            t_objExcelApp.Visible = True
        End If

        'Reset ProgressBar to initial Settings
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ' Releases the COM references in reverse order of dependence, ending with the application.
        ' The variables are then set to Nothing and GC.Collect runs, so the Excel objects can be
        ' freed while the program keeps running.
        ReleaseCOMObjects(t_objExcelChartObj)

        ReleaseCOMObjects(t_objExcelWorkRange)

        ReleaseCOMObjects(t_objExcelWorkSheet)

        ReleaseCOMObjects(t_objExcelApp)

        t_objExcelChartObj = Nothing
        t_objExcelWorkRange = Nothing
        t_objExcelWorkSheet = Nothing
        t_objExcelApp = Nothing

        t_xmlDemographicNodes = Nothing
        t_xmlANSNode = Nothing
        t_xmlDemographicNode = Nothing
        t_xmlRespNode = Nothing

        t_xmlSessionDoc = Nothing
        GC.Collect()

        Cursor.Current = Cursors.Default

    End Sub
#End Region
End Module
#End Region
