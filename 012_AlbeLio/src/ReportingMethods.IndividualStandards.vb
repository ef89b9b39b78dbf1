' Builds an Excel report that groups a session's questions by the standards they are tagged with,
' one block per participant. Each block lists every question of each standard, shows the
' participant's answer, marks it right or wrong, and gives a percentage score for the standard.
' The session XML in the given folder is the only input: FillPartInfo supplies the participants by
' location, and the question folders supply their standards, answer options and per-location
' response strings. A single row cursor, InfoRow, moves down the sheet as each block is written.
' Each standard's header row is overwritten with its score once all of its questions have been
' counted.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports Microsoft.Office.Interop
Partial Public Module ReportingMethods

    ''' <summary>
    ''' Writes the report into a new workbook. When Bundled is True, the workbook is saved into the
    ''' bundle folder under the name m_iReportBundNum and Excel is closed. Otherwise Excel is shown
    ''' with the workbook left open. Progress, cancellation and the page-break choice are read from
    ''' m_frmMain and m_bCancelReport, so both must already be set up before this is called.
    ''' </summary>
    Public Sub ExcelIndividualStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        ' Excel is started before the session file is loaded, so every exit from this method,
        ' including the load-failure path, has to quit and release it.
        Dim ExcelApp As Excel.Application = New Excel.ApplicationClass
        Dim PartInfo As TPReportsOther.ParticipantList
        Dim sLocation As String
        Dim RInfo() As TPReportsOther.ReportInfo
        Dim xmlDoc As New XmlDocument
        Dim nodFolder As XmlElement
        Dim nodGroup As XmlElement
        Dim nodeQuestion As XmlElement
        Dim ExcelRange As Excel.Range
        Dim nodeQuestions As XmlElement
        Dim ExcelSheet As Excel.Worksheet
        Dim nodAnswer As XmlElement
        ' The sheet name the report is written to. The header lookup on the sheet and the renaming
        ' loop both depend on it holding exactly the value returned by CheckReportNameLength.
        Dim m_sReportName As String
        Dim UID As Integer
        Dim sTempResp As String
        Dim multimode As Boolean
        Dim bScored As Boolean
        ' The ";"-split keywords of the most recent fill-in folder. Along with sKeyWordStr, it is
        ' assigned only when a folder of type "F" is read, so it keeps the previous folder's
        ' values until the next such folder.
        Dim bKeyword() As String
        Dim sKeyWordStr As String
        ' kRow is the zero-based position of the current folder among all question folders and
        ' gives the printed question number. InfoRow is the next free sheet row. partCtr and
        ' RowStart both record the current standard's header row.
        Dim kRow, InfoRow, iRowUID, RowStart As Integer
        Dim partCtr As Integer
        ' Set True at first when any folder names at least one standard. Inside the report loop it
        ' is reused per folder to mean that the folder is tagged with the standard being written.
        Dim queststandard As Boolean
        Dim totalstandards As Integer
        Dim iRows As Integer
        Dim TopAlignment As Integer
        Dim iLocIdx As Integer
        ' The distinct, non-empty standard texts, kept in the order they are first met across the
        ' folders. Each participant block repeats this list in that order.
        Dim aStandardList As ArrayList = New ArrayList
        totalstandards = 0
        queststandard = False
        ' The wait cursor stays until one of the three exits resets it: load failure, cancel, or
        ' normal completion.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' A load failure is shown to the user, then Excel is quit and no report is built.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            ExcelApp.Quit()
            ReleaseCOMObjects(ExcelApp)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try
        Dim iRespFieldCounter As Integer
        Dim iCorrectFieldCounter As Integer
        Dim bManualyScoredQuestion As Boolean

        ' The new workbook becomes ActiveWorkbook, and every later sheet, window and property call
        ' goes through ActiveWorkbook or ActiveWindow, so no other workbook may be activated while
        ' the report is being built.
        ExcelApp.Workbooks.Add()

        ' The localized report name is passed through CheckReportNameLength before it is used as a
        ' sheet name and as the key for finding the sheet again.
        m_sReportName = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT("IndStdsName"))

        ' The first sheet of the new workbook is renamed to the report name, and a second and
        ' third sheet, if present, are hidden. Any sheets beyond the third are left untouched.
        ' Each sheet's current name is read by index and then used to address the same sheet by
        ' name.
        For ctr = 1 To ExcelApp.ActiveWorkbook.Sheets.Count
            Select Case ctr
                Case 1
                    Dim sOldName As String = ExcelApp.ActiveWorkbook.Sheets(ctr).name
                    ExcelApp.ActiveWorkbook.Sheets(sOldName).Name = m_sReportName
                Case 2
                    Dim sOldName As String = ExcelApp.ActiveWorkbook.Sheets(ctr).name
                    ExcelApp.ActiveWorkbook.Sheets(sOldName).Visible = False
                Case 3
                    Dim sOldName As String = ExcelApp.ActiveWorkbook.Sheets(ctr).name
                    ExcelApp.ActiveWorkbook.Sheets(sOldName).Visible = False
            End Select
        Next
        ExcelSheet = ExcelApp.ActiveWorkbook.Sheets(m_sReportName)

        ' Left alignment is set for the whole sheet first. The merged title row is then switched
        ' to centred, while every other range sets its own alignment again.
        ExcelSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        SetExcelFontFormat(ExcelSheet)
        ' The title spans A:I, the full width used by every participant and standard block.
        ExcelRange = ExcelSheet.Range("A1:I1")
        With ExcelRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("IndStdsTitle")
            .Font.Bold = True
        End With

        ExcelRange = ExcelSheet.Range("A3:I3")
        With ExcelRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            ' m_sSessionName comes from module state and is not read from the loaded XML here.
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        ExcelRange = ExcelSheet.Range("A4:I4")
        With ExcelRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString() & " " & Now.ToShortTimeString()
            .Font.Bold = True
        End With
        ' Row 5 is left blank. Participant blocks, or the "no standards" message at row 7, start
        ' below it.
        InfoRow = 6
        ' PartInfo is filled from the session document. The loops below rely on its LocIndex,
        ' Location(...).Participant, HeaderNameHash and HasParticipants.
        FillPartInfo(PartInfo, xmlDoc)

        iRows = 0
        ' Totals the participants over all locations so that the progress bar takes one step per
        ' participant. For example, two locations with Participant upper bounds of 2 and 1 give 3
        ' + 2 = 5.
        For iLoc = 0 To UBound(PartInfo.LocIndex)
            iRows = iRows + UBound(PartInfo.Location(iLoc).Participant) + 1
        Next
        kRow = 0

        ' Only the questions element's direct children are treated as question folders, both here
        ' and in the scoring loop.
        nodeQuestions = xmlDoc.DocumentElement.SelectSingleNode("questions")
        If nodeQuestions IsNot Nothing Then
            For Each nodFolder In nodeQuestions.ChildNodes
                nodGroup = nodFolder.SelectSingleNode("standards")
                If nodGroup IsNot Nothing Then
                    ' Collects each distinct standard once. For example, if one folder lists "S1"
                    ' and "S2" and a later one lists "S2" and "S3", the list becomes S1, S2, S3
                    ' and totalstandards becomes 3.
                    For Each nodeQuestion In nodGroup.ChildNodes
                        If nodeQuestion.InnerText IsNot Nothing Then
                            If nodeQuestion.InnerText <> "" Then
                                If aStandardList.Contains(nodeQuestion.InnerText) = False Then
                                    aStandardList.Add(nodeQuestion.InnerText)
                                    totalstandards = totalstandards + 1
                                    queststandard = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' The maximum is the participant total from above, and the value is set to the running
        ' participant count, so the bar fills once per participant rather than once per question.
        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Maximum = iRows
        iRowUID = 0

        ' The report body is built only when at least one standard was found, the questions
        ' element exists and FillReportInfo returns data. Each failing case writes the same "no
        ' standards" message at row 7.
        If queststandard = True Then
            If nodeQuestions IsNot Nothing Then
                ' FillReportInfo fills RInfo from the same document. A Nothing result takes the
                ' "no standards" branch below.
                FillReportInfo(RInfo, xmlDoc, False, False)
                If RInfo IsNot Nothing Then
                    Dim locationArray() As String
                    ReDim locationArray(UBound(RInfo))
                    For iCount As Integer = 0 To UBound(RInfo)
                        locationArray(iCount) = RInfo(iCount).Location
                    Next

                    InfoRow = 6
                    For iLoc = 0 To UBound(PartInfo.LocIndex)
                        For i = 0 To UBound(PartInfo.Location(iLoc).Participant)

                            ' UID is the unit ID that the response strings are matched against
                            ' when this participant's answer is looked up.
                            UID = PartInfo.Location(iLoc).Participant(i).UnitID

                            iRowUID = iRowUID + 1
                            m_frmMain.PBar.Value = iRowUID

                            ' DoEvents lets the form handle a cancel click. m_bCancelReport is
                            ' checked only here, once per participant, so a cancel takes effect at
                            ' the next participant boundary.
                            Application.DoEvents()
                            If m_bCancelReport = True Then
                                ' The flag is reset before leaving so that the next report does
                                ' not stop at once. The workbook is closed with False so that
                                ' Excel discards it without asking to save.
                                m_bCancelReport = False
                                ExcelApp.ActiveWorkbook.Close(False)
                                ExcelApp.Quit()
                                m_frmMain.PBar.Value = 0
                                m_frmMain.PBar.Visible = False
                                ReleaseCOMObjects(ExcelRange) : ReleaseCOMObjects(ExcelSheet) : ReleaseCOMObjects(ExcelApp)
                                ExcelRange = Nothing : ExcelSheet = Nothing : ExcelApp = Nothing : nodeQuestions = Nothing : nodAnswer = Nothing : nodFolder = Nothing : nodGroup = Nothing : xmlDoc = Nothing
                                GC.Collect()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            Dim sUidName As String = ""

                            ' HeaderNameHash maps a localized column heading to the index of that
                            ' field in Pfields. The first and last name are added only when their
                            ' heading exists and the value is non-empty. Each part is prefixed
                            ' with a space, so a first name of "Ana" and an empty last name give "
                            ' Ana".
                            If PartInfo.HeaderNameHash.Contains(LanguageInitialization.DISPLAYTEXT("FName")) Then
                                If Not PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName"))) Is Nothing Then
                                    If PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName"))) <> "" Then
                                        sUidName = sUidName & " " & PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("FName")))
                                    End If
                                End If
                            End If

                            If PartInfo.HeaderNameHash.Contains(LanguageInitialization.DISPLAYTEXT("LName")) Then
                                If Not PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName"))) Is Nothing Then
                                    If PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName"))) <> "" Then
                                        sUidName = sUidName & " " & PartInfo.Location(iLoc).Participant(i).Pfields(PartInfo.HeaderNameHash(LanguageInitialization.DISPLAYTEXT("LName")))
                                    End If
                                End If
                            End If

                            ' When neither name part produced text, the localized participant
                            ' label and the unit ID are used instead. For example, unit 17 gives
                            ' the label followed by " 17".
                            If Replace(sUidName, " ", "") = "" Then
                                sUidName = LanguageInitialization.DISPLAYTEXT("IndStdPart") & " " & PartInfo.Location(iLoc).Participant(i).UnitID
                            End If

                            ' The participant name row spans A:I, with borders and an interior
                            ' color. The standard rows beneath it start in column B so that they
                            ' appear indented.
                            ExcelRange = ExcelSheet.Range("A" & InfoRow & ":I" & InfoRow)
                            partCtr = InfoRow
                            RowStart = InfoRow
                            With ExcelRange
                                .HorizontalAlignment = Excel.Constants.xlLeft
                                .Merge()
                                .FormulaR1C1 = sUidName
                                .Font.Bold = True

                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Interior.ColorIndex = 24
                            End With

                            ' Remembers the first row of this participant's block so that the
                            ' whole block can be greyed out later if the participant did not
                            ' attend.
                            Dim Infosection As Integer = InfoRow
                            ' Skips one blank row between the participant's name and the first
                            ' standard.
                            InfoRow = InfoRow + 2
                            ' Writes one section per standard for every participant, including
                            ' standards for which this participant gave no answers.
                            For j = 0 To aStandardList.Count - 1
                                ' kRow restarts at zero for each standard because the question
                                ' numbers are counted over all folders again in the loop below.
                                kRow = 0
                                ' The standard's header row. It is written with the bare standard
                                ' text here and overwritten with the score once all of its
                                ' questions have been processed.
                                ExcelRange = ExcelSheet.Range("B" & InfoRow & ":I" & InfoRow)
                                partCtr = InfoRow
                                RowStart = InfoRow
                                With ExcelRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .Merge()
                                    .FormulaR1C1 = aStandardList.Item(j)
                                    .Font.Bold = True

                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                End With
                                InfoRow = InfoRow + 1

                                ' quesval counts the scored questions tagged with this standard,
                                ' and respval counts those answered right. Both are reset for each
                                ' standard, so each percentage is independent of the others.
                                Dim quesval As Double = 0
                                Dim respval As Double = 0
                                Dim perc As Double = 0

                                For Each nodFolder In nodeQuestions.ChildNodes

                                    ' A non-empty "zerobased" attribute is converted with CBool. A
                                    ' missing or empty attribute means answer options are numbered
                                    ' from 1.
                                    If nodFolder.HasAttribute("zerobased") AndAlso nodFolder.GetAttribute("zerobased") <> "" Then
                                        multimode = CBool(nodFolder.GetAttribute("zerobased"))
                                    Else
                                        multimode = False
                                    End If

                                    If nodFolder.GetAttribute("type") = "F" Then
                                        bKeyword = Split(nodFolder.SelectSingleNode("keywords").InnerText, ";")
                                        sKeyWordStr = nodFolder.SelectSingleNode("keywords").InnerText
                                    End If

                                    ' Tests whether this folder lists the current standard among
                                    ' its standards children. Folders that do not list it are
                                    ' skipped, but kRow still advances for them.
                                    queststandard = False
                                    nodGroup = nodFolder.SelectSingleNode("standards")
                                    If Not nodGroup Is Nothing Then
                                        For Each nodeQuestion In nodGroup.ChildNodes
                                            If nodeQuestion.InnerText = aStandardList.Item(j) Then
                                                queststandard = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' Keeps the form responsive during long sheets. Cancellation
                                    ' is not checked here, only at the next participant.
                                    Application.DoEvents()

                                    ' Only folders tagged with the current standard reach this
                                    ' point. For every other folder, only kRow is incremented.
                                    If queststandard = True Then

                                        TopAlignment = 0
                                        ' Vertical tab characters are removed from the question
                                        ' text before it is written to a cell.
                                        Dim sVal As String = Replace(nodFolder.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                                        Select Case nodFolder.GetAttribute("type")
                                            ' Essay and moment questions are listed with a
                                            ' numbered label but have no answer rows and are not
                                            ' added to quesval, so they do not affect the
                                            ' percentage. An essay row shows only the localized
                                            ' "Essay" label.
                                            Case "E", "M"
                                                Dim thisval As String = Trim(nodFolder.GetAttribute("type"))
                                                If thisval = "E" Then
                                                    sVal = " " & LanguageInitialization.DISPLAYTEXT("Essay")
                                                ElseIf thisval = "M" Then
                                                    sVal = sVal & " " & LanguageInitialization.DISPLAYTEXT("Moment")
                                                End If
                                                ' Long text gets extra rows so that the wrapped text
                                                ' fits. Under Option Strict Off, the Double quotient
                                                ' is rounded to the nearest Integer. For example,
                                                ' 200 characters give 200 / 90 ≈ 2.2, which becomes
                                                ' 2, so rows n through n+2 are merged and InfoRow
                                                ' advances by 2.
                                                If Len(sVal) > 90 Then
                                                    iRespFieldCounter = Len(sVal) / 90
                                                    ExcelRange = ExcelSheet.Range("B" & InfoRow & ":I" & InfoRow + iRespFieldCounter)
                                                    InfoRow = InfoRow + iRespFieldCounter
                                                Else
                                                    ExcelRange = ExcelSheet.Range("B" & InfoRow & ":I" & InfoRow)
                                                End If
                                                With ExcelRange
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .Font.Bold = True
                                                    .WrapText = True
                                                    ' Any existing merge on the range is cleared before
                                                    ' it is merged again.
                                                    .MergeCells = False
                                                    .Merge()
                                                    ' The printed number is kRow + 1, the folder's
                                                    ' position among all question folders rather than
                                                    ' among this standard's questions. For example, a
                                                    ' standard tagged on the 2nd and 5th folders shows
                                                    ' "2.)" and "5.)".
                                                    .FormulaR1C1 = kRow + 1 & ".)  " & sVal
                                                End With
                                                ' Leaves one blank row after the label before the
                                                ' next question.
                                                InfoRow = InfoRow + 2
                                            Case Else
                                                ' A folder without a type is skipped. Continue For
                                                ' here continues the folder loop and bypasses the
                                                ' kRow increment at the bottom, so kRow is advanced
                                                ' by hand to keep question numbers in step.
                                                If nodFolder.GetAttribute("type") = "" Then
                                                    kRow = kRow + 1
                                                    Continue For
                                                End If
                                                ' Every typed question other than essay and moment
                                                ' counts towards the denominator, whether or not the
                                                ' participant answered it.
                                                quesval = quesval + 1
                                                If nodFolder.GetAttribute("type") = "F" Then
                                                    sVal = sVal & " " & LanguageInitialization.DISPLAYTEXT("FillBlank")
                                                ElseIf nodFolder.GetAttribute("type") = "H" Then
                                                    sVal = sVal & " " & LanguageInitialization.DISPLAYTEXT("Matching")
                                                End If
                                                ' The answers element provides the option rows for
                                                ' the matching and choice branches below, and is
                                                ' read even for fill-in questions.
                                                nodAnswer = nodFolder.SelectSingleNode("answers")
                                                Dim iTotalCount(Val(nodAnswer.GetAttribute("count"))) As Integer
                                                ' Each response node's text has this layout: the
                                                ' first field is the location, the second is the
                                                ' first unit ID, and the answers follow the last
                                                ' comma, separated by ";". The answer at index k
                                                ' belongs to unit ID first + k. With first ID 5 and
                                                ' answers "A;B;C", unit 6 gets "B". Only nodes whose
                                                ' first field equals this participant's location are
                                                ' read. Without an answer for this unit the
                                                ' question is empty and not right.
                                                sLocation = ""
                                                ' Before the responses are searched, sLocation is
                                                ' empty and bScored is True. A question with no
                                                ' matching response therefore leaves both unchanged.
                                                bScored = True
                                                For Each nodGroup In nodFolder.SelectSingleNode("responses").ChildNodes
                                                    If nodGroup.Name = "response" Then
                                                        If PartInfo.HasParticipants = True Then
                                                            ' Under the HasParticipants condition, a location
                                                            ' index is looked up with line breaks removed from
                                                            ' the location attribute. The matching below uses
                                                            ' only the first comma field of the node's text.
                                                            iLocIdx = Array.IndexOf(PartInfo.LocIndex, nodGroup.GetAttribute("location").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, ""))
                                                        End If
                                                        'trimming out line feed characters from this tag
                                                        Dim aData() As String = Split(nodGroup.InnerText, ",")
                                                        If aData(0) = PartInfo.LocIndex(iLoc) Then
                                                            sLocation = ""
                                                            If aData(0) = PartInfo.LocIndex(iLoc) Then
                                                                ' The answer list is everything after the last
                                                                ' comma. For example, "L1,5,x,A;B;C" yields A, B and
                                                                ' C for units 5, 6 and 7.
                                                                Dim sAnswers() As String = Split(nodGroup.InnerText.Substring(nodGroup.InnerText.LastIndexOf(",") + 1), ";")
                                                                For iCount = 0 To UBound(sAnswers)
                                                                    If CInt(aData(1)) + iCount = UID Then
                                                                        sLocation = sAnswers(iCount)
                                                                        ' bScored is cleared only when a numeric answer for
                                                                        ' this unit is found, so an empty or non-numeric one
                                                                        ' is not right. The matching and choice branches
                                                                        ' below set it True for a wrong mark.
                                                                        bScored = Not IsNumeric(sLocation)
                                                                        Exit For
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                Next

                                                ' Question text wraps at about 90 characters across
                                                ' B:I. Answer and keyword rows below use about 60
                                                ' characters across the narrower B:F, which leaves
                                                ' room for marks in column A.
                                                If Len(sVal) > 90 Then
                                                    iRespFieldCounter = Len(sVal) / 90
                                                    ExcelRange = ExcelSheet.Range("B" & InfoRow & ":I" & InfoRow + iRespFieldCounter)
                                                    InfoRow = InfoRow + iRespFieldCounter
                                                Else
                                                    ExcelRange = ExcelSheet.Range("B" & InfoRow & ":I" & InfoRow)
                                                End If
                                                With ExcelRange
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .Font.Bold = True
                                                    .WrapText = True
                                                    .MergeCells = False
                                                    .Merge()
                                                    .FormulaR1C1 = kRow + 1 & ".)  " & sVal
                                                End With
                                                ' The answer rows start directly below the question
                                                ' text.
                                                InfoRow = InfoRow + 1

                                                ' Sets the option number that the first answer row
                                                ' stands for: 0 when the folder is zero-based and 1
                                                ' otherwise. The choice branch compares the
                                                ' participant's digits against this running number.
                                                If multimode Then
                                                    iCorrectFieldCounter = 0
                                                Else
                                                    iCorrectFieldCounter = 1
                                                End If

                                                Select Case nodFolder.GetAttribute("type")
                                                    Case "F"
                                                        ' The fill-in response is written as text beside the
                                                        ' localized "Resp" label, so a long response gets
                                                        ' extra rows in the same way as a question.
                                                        If Len(sLocation) > 60 Then
                                                            iRespFieldCounter = Len(sLocation) / 60
                                                            ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow + iRespFieldCounter)
                                                            InfoRow = InfoRow + iRespFieldCounter
                                                        Else
                                                            ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow)
                                                        End If
                                                        With ExcelRange
                                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                            .MergeCells = False
                                                            .WrapText = True
                                                            .Merge()
                                                            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Resp") & ": " & sLocation
                                                        End With
                                                        ' CheckKeywords decides whether the response matches
                                                        ' the keyword list. A match adds the point to
                                                        ' respval directly, and a green Wingdings mark goes
                                                        ' in column A of the response row.
                                                        If CheckKeywords(bKeyword, sLocation) Then
                                                            ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                            With ExcelRange
                                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                                .MergeCells = False
                                                                .WrapText = True
                                                                .Merge()
                                                                .Font.Name = "Wingdings"
                                                                .Font.Size = 14
                                                                .Font.Color = RGB(73, 205, 63)
                                                                .FormulaR1C1 = Chr(252).ToString
                                                            End With
                                                            respval = respval + 1
                                                        Else
                                                            ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                            With ExcelRange
                                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                                .MergeCells = False
                                                                .WrapText = True
                                                                .Merge()
                                                                .Font.Name = "Wingdings"
                                                                .Font.Size = 14
                                                                .Font.Color = QBColor(4)
                                                                ' The red mark is written only for attendees, so an
                                                                ' absent participant's unmatched response row has no
                                                                ' mark in column A.
                                                                If PartInfo.Location(iLoc).Participant(i).Attended <> "False" Then
                                                                    .FormulaR1C1 = Chr(251).ToString
                                                                End If
                                                            End With
                                                        End If
                                                        bScored = True
                                                        InfoRow = InfoRow + 1

                                                        ' The expected keywords are shown on their own row
                                                        ' in green bold italic after the response.
                                                        If Len(sKeyWordStr) > 60 Then
                                                            iRespFieldCounter = Len(sKeyWordStr) / 60
                                                            ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow + iRespFieldCounter)
                                                            InfoRow = InfoRow + iRespFieldCounter
                                                        Else
                                                            ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow)
                                                        End If
                                                        With ExcelRange
                                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                            .MergeCells = False
                                                            .WrapText = True
                                                            .Merge()
                                                            .Font.Bold = True
                                                            .Font.Italic = True
                                                            .Font.Color = RGB(73, 205, 63)
                                                            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("KeyWds") & ": " & sKeyWordStr
                                                        End With
                                                        InfoRow = InfoRow + 1
                                                    Case "H"
                                                        ' Matching questions ignore the zero-based setting.
                                                        ' The counter restarts at 0 here because it indexes
                                                        ' both the characters of the answer and the
                                                        ' positions in the keyword list.
                                                        Dim sKeywordArray() As String = Split(nodFolder.SelectSingleNode("keywords").InnerText, ";")
                                                        iCorrectFieldCounter = 0
                                                        ' One row per answer option, showing the option text
                                                        ' in green bold italic as the reference pairing.
                                                        For Each nodGroup In nodAnswer
                                                            sVal = nodGroup.SelectSingleNode("text").InnerText
                                                            If Len(sVal) > 60 Then
                                                                iRespFieldCounter = Len(sVal) / 60
                                                                ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow + iRespFieldCounter)
                                                                InfoRow = InfoRow + iRespFieldCounter
                                                            Else
                                                                ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow)
                                                            End If
                                                            With ExcelRange
                                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                                .MergeCells = False
                                                                .WrapText = True
                                                                .Merge()
                                                                .Font.Bold = True
                                                                .Font.Italic = True
                                                                .Font.Color = RGB(73, 205, 63)
                                                                .Cells.NumberFormat = "@"
                                                                .FormulaR1C1 = sVal
                                                            End With
                                                            ' Only a numeric answer is marked. Any other answer
                                                            ' leaves the pairs without marks and keeps bScored
                                                            ' True, so the question is not counted right.
                                                            If IsNumeric(sLocation) Then
                                                                ' Takes the answer character at this option's
                                                                ' position, or an empty string once the answer is
                                                                ' shorter than the list of options.
                                                                If iCorrectFieldCounter < sLocation.Length Then
                                                                    sTempResp = sLocation.Substring(iCorrectFieldCounter, 1)
                                                                Else
                                                                    sTempResp = ""
                                                                End If
                                                                ' A pair is right when that character sits at the
                                                                ' same position in the keyword list. For example,
                                                                ' with keywords "2;1;3" and answer "213", the
                                                                ' character "2" is at index 0 and "1" is at index 1,
                                                                ' so both rows are green. With answer "123", "1" is
                                                                ' found at index 1 rather than 0, so the first row
                                                                ' is red.
                                                                If Array.IndexOf(sKeywordArray, sTempResp) = iCorrectFieldCounter Then
                                                                    bManualyScoredQuestion = True
                                                                Else
                                                                    bManualyScoredQuestion = False
                                                                End If
                                                                ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                                With ExcelRange
                                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                                    .MergeCells = False
                                                                    .WrapText = True
                                                                    .Merge()
                                                                    .Font.Name = "Wingdings"
                                                                    .Font.Size = 14
                                                                    If bManualyScoredQuestion Then
                                                                        .Font.Color = RGB(73, 205, 63)
                                                                        .FormulaR1C1 = Chr(252).ToString
                                                                    Else
                                                                        .Font.Color = QBColor(4)
                                                                        .FormulaR1C1 = Chr(251).ToString
                                                                        bScored = True
                                                                    End If
                                                                End With
                                                            End If
                                                            InfoRow = InfoRow + 1
                                                            iCorrectFieldCounter = iCorrectFieldCounter + 1
                                                        Next
                                                    Case Else
                                                        ' Used for every remaining type. Each answer option
                                                        ' gets a row, and the participant's answer decides
                                                        ' which of these rows receive a mark.
                                                        For Each nodGroup In nodAnswer
                                                            sVal = nodGroup.SelectSingleNode("text").InnerText

                                                            ' An option is treated as correct when its value
                                                            ' attribute is numeric or equals "CORRECT" in any
                                                            ' letter case. An empty value is not numeric, so it
                                                            ' marks the option as wrong.
                                                            If IsNumeric(nodGroup.GetAttribute("value")) OrElse nodGroup.GetAttribute("value").ToUpper = "CORRECT" Then
                                                                bManualyScoredQuestion = True
                                                            Else
                                                                bManualyScoredQuestion = False
                                                            End If

                                                            If Len(sVal) > 60 Then
                                                                iRespFieldCounter = Len(sVal) / 60
                                                                ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow + iRespFieldCounter)
                                                                InfoRow = InfoRow + iRespFieldCounter
                                                            Else
                                                                ExcelRange = ExcelSheet.Range("B" & InfoRow & ":F" & InfoRow)
                                                            End If
                                                            With ExcelRange
                                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                                .MergeCells = False
                                                                .WrapText = True
                                                                .Merge()
                                                                ' Correct options are highlighted in green bold
                                                                ' italic whether or not the participant chose them.
                                                                ' The column A mark shows what was actually chosen.
                                                                If bManualyScoredQuestion Then
                                                                    .Font.Bold = True
                                                                    .Font.Italic = True
                                                                    .Font.Color = RGB(73, 205, 63)
                                                                End If
                                                                ' The "@" number format stores the option text as
                                                                ' text, so an option such as "1/2" is not turned
                                                                ' into a date or number.
                                                                .Cells.NumberFormat = "@"
                                                                .FormulaR1C1 = sVal
                                                            End With

                                                            ' An answer of more than one character is read as a
                                                            ' set of digits, one per chosen option.
                                                            If Len(sLocation) > 1 Then
                                                                If IsNumeric(sLocation) Then
                                                                    ' Under Option Strict Off, the Integer counter is
                                                                    ' compared as text, so counter 3 looks for "3". The
                                                                    ' tenth option also matches a "0", which means a
                                                                    ' single digit can stand for it. For example, with
                                                                    ' 1-based options, "134" marks rows 1, 3 and 4.
                                                                    If sLocation.Contains(iCorrectFieldCounter) OrElse (iCorrectFieldCounter = 10 AndAlso sLocation.Contains("0")) Then
                                                                        ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                                        With ExcelRange
                                                                            .HorizontalAlignment = Excel.Constants.xlRight
                                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                                            .MergeCells = False
                                                                            .WrapText = True
                                                                            .Merge()
                                                                            .Font.Name = "Wingdings"
                                                                            .Font.Size = 14
                                                                            If bManualyScoredQuestion Then
                                                                                .Font.Color = RGB(73, 205, 63)
                                                                                .FormulaR1C1 = Chr(252).ToString
                                                                            Else
                                                                                .Font.Color = QBColor(4)
                                                                                .FormulaR1C1 = Chr(251).ToString
                                                                                bScored = True
                                                                            End If
                                                                        End With
                                                                    End If
                                                                End If
                                                            Else
                                                                ' A "-" answer, with spaces ignored, from an
                                                                ' attendee gets no mark but sets bScored, so it is
                                                                ' not counted right. Absent participants' "-"
                                                                ' answers leave bScored unchanged.
                                                                If sLocation.Replace(" ", "") = "-" Then
                                                                    If PartInfo.Location(iLoc).Participant(i).Attended <> "False" Then
                                                                        ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                                        With ExcelRange
                                                                            .HorizontalAlignment = Excel.Constants.xlRight
                                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                                            .MergeCells = False
                                                                            .WrapText = True
                                                                            .Merge()
                                                                            bScored = True
                                                                        End With
                                                                    End If
                                                                Else
                                                                    ' A single numeric answer marks only the row whose
                                                                    ' counter equals it. For example, with 1-based
                                                                    ' options "2" marks the second row, and with
                                                                    ' zero-based options "0" marks the first.
                                                                    If IsNumeric(sLocation) AndAlso CDbl(sLocation) = iCorrectFieldCounter Then
                                                                        ExcelRange = ExcelSheet.Range("A" & InfoRow & ":A" & InfoRow)
                                                                        With ExcelRange
                                                                            .HorizontalAlignment = Excel.Constants.xlRight
                                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                                            .MergeCells = False
                                                                            .WrapText = True
                                                                            .Merge()
                                                                            .Font.Name = "Wingdings"
                                                                            .Font.Size = 14
                                                                            If bManualyScoredQuestion Then
                                                                                .Font.Color = RGB(73, 205, 63)
                                                                                .FormulaR1C1 = Chr(252).ToString
                                                                            Else
                                                                                .Font.Color = QBColor(4)
                                                                                .FormulaR1C1 = Chr(251).ToString
                                                                                bScored = True
                                                                            End If
                                                                        End With
                                                                    End If
                                                                End If
                                                            End If

                                                            ' The counter advances once per option row, keeping
                                                            ' it aligned with the option numbering that started
                                                            ' at 0 or 1.
                                                            InfoRow = InfoRow + 1
                                                            iCorrectFieldCounter = iCorrectFieldCounter + 1
                                                        Next
                                                End Select
                                                ' bScored stays True when no numeric answer was
                                                ' found, and is set True by every red cross in the matching
                                                ' and choice branches, by a "-" answer
                                                ' from an attendee, and by the fill-in branch,
                                                ' which counts its own point. If it is still False
                                                ' here and the participant attended, the question
                                                ' counts as right.
                                                If bScored = False Then
                                                    If PartInfo.Location(iLoc).Participant(i).Attended <> "False" Then
                                                        respval = respval + 1
                                                    End If
                                                End If
                                                ' Leaves one blank row after each scored question.
                                                InfoRow = InfoRow + 1
                                        End Select
                                    End If
                                    ' Advances for every folder, tagged with the standard or not,
                                    ' so the numbers printed on later questions follow the
                                    ' session's question order.
                                    kRow = kRow + 1
                                Next
                                ExcelRange = ExcelSheet.Range("B" & partCtr & ":I" & RowStart)
                                With ExcelRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .Merge()
                                    Try
                                        If PartInfo.Location(iLoc).Participant(i).Attended <> "False" Then
                                            ' With no scored questions, the localized "0%" text is
                                            ' shown. Otherwise the share of right answers is
                                            ' rounded to two places. For example, 2 right out of 3
                                            ' gives 66.67%, and 3 out of 4 gives 75%.
                                            If quesval = 0 Then
                                                .FormulaR1C1 = aStandardList.Item(j) & " = " & LanguageInitialization.DISPLAYTEXT("0%")
                                            Else
                                                .FormulaR1C1 = aStandardList.Item(j) & " = " & CStr(Math.Round((((respval) / (quesval)) * 100), 2)) & "%"
                                            End If
                                        Else
                                            ' Absent participants get "N/A" rather than a
                                            ' percentage, even though their answer rows are
                                            ' listed.
                                            .FormulaR1C1 = "N/A"
                                        End If
                                    Catch ex As Exception
                                        ' Any error while the score is built writes the localized
                                        ' "0%" text, so the header row never keeps only the bare
                                        ' standard name.
                                        .FormulaR1C1 = aStandardList.Item(j) & " = " & LanguageInitialization.DISPLAYTEXT("0%")
                                    End Try
                                    .Font.Bold = True
                                End With
                            Next
                            ' An absent participant's whole block, from the name row to the last
                            ' written row, is given a distinct font color index.
                            If PartInfo.Location(iLoc).Participant(i).Attended = "False" Then
                                ExcelSheet.Range("A" & Infosection & ":I" & InfoRow - 1).Font.ColorIndex = 48
                            End If
                            ' The break is added at the next free row, so each participant block
                            ' after the first starts on a new printed page.
                            If m_frmMain.ChkPrintPageBreaks.Checked = True Then
                                'user wants page breaks before each user's info
                                ExcelApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(ExcelSheet.Rows(InfoRow))
                            End If
                        Next
                    Next
                Else
                    ' Reached when FillReportInfo returned Nothing. The message goes at row 7,
                    ' just below the header rows.
                    ExcelRange = ExcelSheet.Range("A7:I7")
                    With ExcelRange
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("NoStds")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
            Else
                ' Reached when the questions element is missing. Standards cannot be found without
                ' it, so the same message is written.
                ExcelRange = ExcelSheet.Range("A7:I7")
                With ExcelRange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("NoStds")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If
        Else
            ' Reached when no folder lists a standard. This is the third path that writes the same
            ' "no standards" message.
            ExcelRange = ExcelSheet.Range("A7:I7")
            With ExcelRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("NoStds")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        Try
            ' In Excel footer codes, &P is the page number and &N is the page count. Failure to
            ' set the footer is ignored so that the report still completes.
            ExcelSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
        End Try
        ' Tags the workbook with a text custom property named by the localized report-type label,
        ' whose value is the localized report name.
        ExcelApp.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT("TurnRepType"), False,
            Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT("IndStdsName"))
        ExcelApp.ActiveWindow.DisplayGridlines = False
        ' A bundled report is saved and closed with Excel. Otherwise Excel is made visible and
        ' left running for the user, and only this method's COM references are released below.
        If Bundled Then
            ExcelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            ExcelApp.ActiveWorkbook.Close()
            ExcelApp.Quit()
        Else
            ExcelApp.Visible = True
        End If
        ' The progress bar is reset and hidden on both the bundled and the visible path.
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ' The range, sheet and application references are released and cleared, then a collection
        ' is forced so that the COM wrappers are freed promptly.
        ReleaseCOMObjects(ExcelRange) : ReleaseCOMObjects(ExcelSheet) : ReleaseCOMObjects(ExcelApp)
        ExcelRange = Nothing : ExcelSheet = Nothing : ExcelApp = Nothing : nodeQuestions = Nothing : nodAnswer = Nothing : nodFolder = Nothing : nodGroup = Nothing : xmlDoc = Nothing
        GC.Collect()

        ' Restores the cursor that was set to the wait cursor at the start of the method.
        Cursor.Current = Cursors.Default
    End Sub

End Module
