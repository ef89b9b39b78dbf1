' Builds an Excel worksheet that shows, for each question in a saved session, the percentage of
' correct answers within each participant group. ExcelResultsByGroup loads the session XML from
' the given folder and collects the declared group names. It maps each group to the location:unit
' keys of its members and records attendance per unit. It then walks the questions, writing the
' question text, the answer choices and one percentage row per group, with a single row counter
' driving all placement. UnitAttended decides which answers count toward each total, and a shared
' cancel flag can shut Excel down part way through.
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. With Bundled set, the finished workbook is
    ''' saved into the bundle folder and Excel is closed; otherwise Excel is left open and visible
    ''' for the user.
    ''' </summary>
    Public Sub ExcelResultsByGroup(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' Excel is started before the XML is loaded, so every exit path has to quit Excel and
        ' release it: the load failure, the cancel check and the normal end all do.
        Dim eApp As Excel.Application = New Excel.ApplicationClass
        Dim eWorkSheet As Excel.Worksheet
        Dim eRange As Excel.Range

        Dim xmlSessDoc As New XmlDocument
        Dim xmlRootElement, xmlQuestion, xmlAnswers, xmlResponses As XmlElement
        Dim xmlElem As XmlElement

        ' intCounter first indexes the workbook's sheets, then from row 6 onward holds the next
        ' worksheet row to write.
        Dim intCounter As Integer
        ' Holds the labels of the correct choices for the current question; it is rebuilt for each
        ' question that lists answers.
        Dim strAnswers() As String
        Dim blnCorrectAns As Boolean
        Dim dblPercent As Double
        Dim intVal As Integer
        Dim intPartCount As Integer
        Dim blnZeroBased As Boolean
        ' strSplit and strReg are only set for fill-in (type F) questions, so they keep the last
        ' fill-in question's keywords until the next one.
        Dim strSplit() As String
        Dim intIndex As Integer

        Dim strResponse, strReg As String
        Dim strAnsList() As String
        Dim strParts() As String
        Dim intStart As Integer

        Dim Participants As TPReportsOther.ParticipantList
        ' GroupIndex holds the distinct group names, Groups runs parallel to it with each group's
        ' LocDevice keys, and Attended holds one attendance text per unit id.
        Dim GroupList As New TPReportsOther.GroupsStruct
        Dim blnGroups As Boolean = False

        ' The wait cursor is set back to the default at each of the three exits: load failure,
        ' cancel and normal end.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' With no resolver, loading does not fetch external resources such as DTDs referenced
            ' by the file.
            xmlSessDoc.XmlResolver = Nothing
            xmlSessDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            ' No workbook exists yet at this point, so only the Excel application has to be quit
            ' and released.
            MessageBox.Show(ex.ToString)
            eApp.Quit()
            TPReportsOther.ReleaseCOMObjects(eApp)
            eApp = Nothing
            Cursor.Current = Cursors.Default
            Return
        End Try
        eApp.Workbooks.Add()

        ' The localized report name becomes the first sheet's name, and the sheet is fetched again
        ' by this same string further down.
        Dim strRepName As String = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT("ResGrpName"))

        ' The first sheet of the new workbook is renamed, and the second and third are hidden. Any
        ' further default sheets are left as they are.
        For intCounter = 1 To eApp.ActiveWorkbook.Sheets.Count
            Select Case intCounter
                Case 1
                    ' Each sheet's name is read by position and the sheet is then addressed by
                    ' that name.
                    Dim wksName As String = eApp.ActiveWorkbook.Sheets.Item(intCounter).name
                    eApp.ActiveWorkbook.Sheets.Item(wksName).Name = strRepName
                Case 2
                    Dim wksName As String = eApp.ActiveWorkbook.Sheets.Item(intCounter).name
                    eApp.ActiveWorkbook.Sheets.Item(wksName).Visible = False
                Case 3
                    Dim wksName As String = eApp.ActiveWorkbook.Sheets.Item(intCounter).name
                    eApp.ActiveWorkbook.Sheets.Item(wksName).Visible = False
            End Select
        Next

        ' All later output goes to this sheet, found by the name given to it in the loop above.
        eWorkSheet = eApp.ActiveWorkbook.Sheets(strRepName)
        eWorkSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        SetExcelFontFormat(eWorkSheet)

        ' The title block spans columns A to I, the same width used by the question rows below.
        eRange = eWorkSheet.Range("A1:I1")
        With eRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("ResGrpTitle")
            .Font.Bold = True
        End With

        eRange = eWorkSheet.Range("A3:I3")
        With eRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & TPReportsOther.m_sSessionName
            .Font.Bold = True
        End With

        eRange = eWorkSheet.Range("A4:I4")
        With eRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            ' The timestamp is taken when the report is generated, not from the session file.
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With
        ' The body starts at row 6, leaving row 5 blank under the header block.
        intCounter = 6

        ' participantlist holds both the headeritems that declare groups and the participants that
        ' belong to them.
        xmlRootElement = xmlSessDoc.DocumentElement.SelectSingleNode("participantlist")
        FillPartInfo(Participants, xmlSessDoc)
        xmlResponses = xmlRootElement.SelectSingleNode("headeritems")
        ' Group names are kept distinct, and Groups is grown in step with GroupIndex, so a name's
        ' position in GroupIndex is also its slot in Groups. Header items A, B, A give GroupIndex
        ' {A, B} and two Groups slots.
        For Each xmlElem In xmlResponses.ChildNodes
            If xmlElem.GetAttribute("type") = "group" Then
                If GroupList.GroupIndex Is Nothing OrElse Array.IndexOf(GroupList.GroupIndex, xmlElem.InnerText) = -1 Then
                    If GroupList.GroupIndex Is Nothing Then
                        ReDim Preserve GroupList.GroupIndex(0)
                        GroupList.GroupIndex(0) = xmlElem.InnerText

                        ReDim Preserve GroupList.Groups(0)
                    Else
                        ReDim Preserve GroupList.GroupIndex(UBound(GroupList.GroupIndex) + 1)
                        GroupList.GroupIndex(UBound(GroupList.GroupIndex)) = xmlElem.InnerText

                        ReDim Preserve GroupList.Groups(UBound(GroupList.Groups) + 1)
                    End If
                End If
            End If
        Next
        xmlResponses = xmlRootElement.SelectSingleNode("participants")
        ' A count of 20 gives Attended indices 0 to 19, one per unit id 1 to 20. A missing count
        ' gives Val 0 and so an empty array.
        ReDim GroupList.Attended(CInt(Val(xmlResponses.GetAttribute("count")) - 1))

        For Each xmlSess As XmlElement In xmlResponses.ChildNodes
            For Each xmlElem In xmlSess.ChildNodes
                ' Only groups declared in headeritems are collected, and only where the element
                ' reads True. blnGroups becomes True only when at least one participant belongs
                ' to such a group.
                If xmlElem.Name = "group" AndAlso Array.IndexOf(GroupList.GroupIndex, xmlElem.GetAttribute("name")) <> -1 AndAlso xmlElem.InnerText Then
                    blnGroups = True

                    Dim strLocDevice As String

                    intIndex = Array.IndexOf(GroupList.GroupIndex, xmlElem.GetAttribute("name"))
                    ' The key joins the location, with line breaks removed, to the unit id.
                    ' Location "Room 1" and unitid 7 give "Room 1:7", and the response pass must
                    ' build the same text to find the unit in a group.
                    strLocDevice = xmlSess.GetAttribute("location").Replace(vbNewLine, "").Replace(vbCr, "").Replace(vbLf, "") & ":" & xmlSess.GetAttribute("unitid")

                    Try
                        ' Unit id N is stored at index N-1. Any error, such as an id beyond the
                        ' declared count, is swallowed, and the entry stays unset, which
                        ' UnitAttended treats as attended.
                        If xmlSess.HasAttribute("attendance") Then GroupList.Attended(CInt(Val(xmlSess.GetAttribute("unitid")) - 1)) = xmlSess.GetAttribute("attendance")
                    Catch
                    End Try

                    ' Each group's key list grows without duplicates. A participant that is in
                    ' several declared groups is added to each group's list.
                    If GroupList.Groups(intIndex).LocDevice Is Nothing Then
                        ReDim Preserve GroupList.Groups(intIndex).LocDevice(0)
                        GroupList.Groups(intIndex).LocDevice(0) = strLocDevice
                    Else
                        If Array.IndexOf(GroupList.Groups(intIndex).LocDevice, strLocDevice) = -1 Then
                            ReDim Preserve GroupList.Groups(intIndex).LocDevice(UBound(GroupList.Groups(intIndex).LocDevice) + 1)
                            GroupList.Groups(intIndex).LocDevice(UBound(GroupList.Groups(intIndex).LocDevice)) = strLocDevice
                        End If
                    End If
                End If
            Next
        Next
        ' The participants pass above must run first, because the percentages below read the keys
        ' and attendance it filled in.
        xmlRootElement = xmlSessDoc.DocumentElement.SelectSingleNode("questions")
        ' The progress bar runs from 0 up to the questions' count attribute, advancing once per
        ' question.
        TPReportsOther.m_frmMain.PBar.Visible = True
        TPReportsOther.m_frmMain.PBar.Value = 0
        Dim intQuesCount As Integer = 0
        ' Questions are reported only when at least one participant belongs to a declared group
        ' and a questions element exists; otherwise the NoGrps notice is written instead.
        If blnGroups = True AndAlso xmlRootElement IsNot Nothing Then
            intVal = CType(Val(xmlRootElement.GetAttribute("count")), Integer)
            TPReportsOther.m_frmMain.PBar.Maximum = intVal
            For Each xmlQuestion In xmlRootElement.ChildNodes
                ' When a zerobased attribute is present and non-empty, its text must convert with
                ' CBool; when it is missing or empty, numbering is one-based.
                If xmlQuestion.HasAttribute("zerobased") AndAlso xmlQuestion.GetAttribute("zerobased") <> "" Then
                    blnZeroBased = CBool(xmlQuestion.GetAttribute("zerobased"))
                Else
                    blnZeroBased = False
                End If

                ' The keyword list is split on semicolons here and is used later to mark fill-in
                ' responses correct.
                If xmlQuestion.GetAttribute("type") = "F" Then
                    strReg = xmlQuestion.SelectSingleNode("keywords").InnerText
                    strSplit = Split(strReg, ";")
                End If
                ' The cancel flag is checked once per question, before anything is written for it.
                ' It is cleared so that the next report does not start out cancelled, and the
                ' workbook is closed without saving.
                Try
                    If TPReportsOther.m_bCancelReport = True Then
                        TPReportsOther.m_bCancelReport = False

                        eApp.ActiveWorkbook.Close(False)
                        eApp.Quit()
                        TPReportsOther.m_frmMain.PBar.Value = 0
                        TPReportsOther.m_frmMain.PBar.Visible = False
                        TPReportsOther.ReleaseCOMObjects(eRange)
                        TPReportsOther.ReleaseCOMObjects(eWorkSheet)
                        TPReportsOther.ReleaseCOMObjects(eApp)
                        eRange = Nothing
                        eWorkSheet = Nothing
                        eApp = Nothing
                        xmlRootElement = Nothing
                        xmlAnswers = Nothing
                        xmlElem = Nothing
                        xmlQuestion = Nothing
                        xmlSessDoc = Nothing
                        GC.Collect()
                        Cursor.Current = Cursors.Default
                        Return
                    Else
                        ' The bar shows how many questions have been finished before this one.
                        TPReportsOther.m_frmMain.PBar.Value = intQuesCount
                    End If
                Catch
                End Try
                ' Letting the UI process pending events is what allows a cancel request to set the
                ' flag between questions.
                Application.DoEvents()

                '--addetd code for spliting the question text more than one line 
                Dim ch As Integer = 0
                Dim noOfLines As Integer
                ' Chr(11) characters are stripped from the question text before it is placed in a
                ' cell.
                Dim strQuesText As String = Replace(xmlQuestion.SelectSingleNode("text").InnerText, Chr(11), "")

                Select Case xmlQuestion.GetAttribute("type")
                    ' Essay and moment questions get only their header row. No answers or group
                    ' percentages are written for them, and they advance two rows rather than
                    ' taking the three-row gap used after other questions.
                    Case "E", "M"
                        Select Case Trim(xmlQuestion.GetAttribute("type"))
                            Case "E"
                                strQuesText = strQuesText & " " & LanguageInitialization.DISPLAYTEXT("Essay")
                            Case "M"
                                strQuesText = strQuesText & " " & LanguageInitialization.DISPLAYTEXT("Moment")
                        End Select
                        ' Long text spans extra merged rows. noOfLines is Len/90 converted to
                        ' Integer, which rounds to nearest with ties to even: 100 characters give
                        ' 1.11, so 1 and a two-row range; 135 characters give 1.5, so 2 and a
                        ' three-row range.
                        If Len(strQuesText) > 90 Then
                            noOfLines = Len(strQuesText) / 90

                            eRange = eWorkSheet.Range("A" & CStr(intCounter) & ":I" & CStr(intCounter + noOfLines), Missing.Value)
                            intCounter = intCounter + noOfLines
                        Else
                            eRange = eWorkSheet.Range("A" & CStr(intCounter) & ":I" & CStr(intCounter), Missing.Value)
                        End If
                        With eRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .Font.Bold = True
                            .WrapText = True
                            ' Cells are unmerged before Merge so that the range becomes exactly
                            ' one merged block.
                            .MergeCells = False
                            .Merge()
                            ' The number shown is intQuesCount + 1, so questions that write
                            ' nothing still use up a number.
                            .FormulaR1C1 = CStr(intQuesCount + 1) & ".)  " & strQuesText
                        End With
                        intCounter += 2
                    Case Else
                        ' A question with no type writes nothing and moves no rows, but
                        ' intQuesCount still advances, leaving a gap in the numbering.
                        If xmlQuestion.GetAttribute("type") = "" Then Exit Select
                        If xmlQuestion.GetAttribute("type") = "F" Then
                            strQuesText = strQuesText & " " & LanguageInitialization.DISPLAYTEXT("FillBlank")

                        End If
                        If Len(strQuesText) > 90 Then
                            noOfLines = Len(strQuesText) / 90

                            eRange = eWorkSheet.Range("A" & CStr(intCounter) & ":I" & CStr(intCounter + noOfLines), Missing.Value)
                            intCounter = intCounter + noOfLines
                        Else
                            eRange = eWorkSheet.Range("A" & CStr(intCounter) & ":I" & CStr(intCounter), Missing.Value)
                        End If
                        With eRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .Font.Bold = True
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .FormulaR1C1 = CStr(intQuesCount + 1) & ".)  " & strQuesText
                        End With
                        intCounter += 2

                        intPartCount = 0
                        ' strAnswers is reset to a single slot at index 0, and the labels of
                        ' correct choices are appended after it.
                        ReDim strAnswers(0)
                        xmlAnswers = xmlQuestion.SelectSingleNode("answers")
                        ' Fill-in questions go ahead without an answers element because their
                        ' keyword text stands in as the answer line. Other types with no answers
                        ' element skip the answer list and the group percentages.
                        If Not xmlAnswers Is Nothing OrElse xmlQuestion.GetAttribute("type") = "F" Then
                            Select Case xmlQuestion.GetAttribute("type")
                                Case "F"
                                    If Len(strReg) > 60 Then
                                        noOfLines = Len(strReg) / 60

                                        For ch = intCounter To intCounter + noOfLines
                                            eRange = eWorkSheet.Range("H" & CStr(ch) & ":H" & CStr(ch), Missing.Value)
                                            With eRange
                                                .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                .Borders.Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                            End With
                                            eRange = eWorkSheet.Range("I" & CStr(ch) & ":I" & CStr(ch), Missing.Value)
                                            With eRange
                                                .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                            End With
                                        Next
                                        eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter + noOfLines), Missing.Value)
                                        intCounter = intCounter + noOfLines
                                    Else
                                        eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter), Missing.Value)
                                    End If
                                    With eRange
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Font.Bold = True
                                        .Font.Italic = True
                                        .Font.Color = RGB(73, 205, 63)
                                        ' intPartCount is 0 here, so the keyword line is labelled
                                        ' "1.)" and shown in green bold italic as the accepted
                                        ' answer.
                                        .FormulaR1C1 = CStr(intPartCount + 1) & ".) " & strReg
                                    End With
                                    intCounter = intCounter + 1
                                ' Type H lists its answers numbered from 0 with no highlighting.
                                ' The correct answer is taken from the keywords when the
                                ' percentages are worked out.
                                Case "H"

                                    For Each xmlAnsv As XmlElement In xmlAnswers.ChildNodes
                                        strResponse = xmlAnsv.SelectSingleNode("text").InnerText
                                        If Len(strResponse) > 60 Then
                                            noOfLines = Len(strResponse) / 60

                                            For ch = intCounter To intCounter + noOfLines
                                                eRange = eWorkSheet.Range("H" & CStr(ch) & ":H" & CStr(ch), Missing.Value)
                                                With eRange
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                End With
                                                eRange = eWorkSheet.Range("I" & CStr(ch) & ":I" & CStr(ch), Missing.Value)
                                                With eRange
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                End With
                                            Next
                                            eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter + noOfLines), Missing.Value)
                                            intCounter = intCounter + noOfLines
                                        Else
                                            eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter), Missing.Value)
                                        End If
                                        With eRange
                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .FormulaR1C1 = intPartCount & ".) " & strResponse
                                        End With
                                        intCounter = intCounter + 1
                                        intPartCount = intPartCount + 1

                                    Next
                                ' Other types number their choices from 0 when zero-based and from
                                ' 1 otherwise.
                                Case Else
                                    If blnZeroBased = True Then
                                        intPartCount = 0
                                    Else
                                        intPartCount = 1
                                    End If

                                    For Each xmlAnsv As XmlElement In xmlAnswers.ChildNodes
                                        strResponse = xmlAnsv.SelectSingleNode("text").InnerText
                                        ' A value of "1" or "correct" (compared
                                        ' case-insensitively) marks the choice correct; a value
                                        ' such as "x" does not.
                                        If IsNumeric(xmlAnsv.GetAttribute("value")) OrElse xmlAnsv.GetAttribute("value").ToUpper = "CORRECT" Then
                                            blnCorrectAns = True
                                            ReDim Preserve strAnswers(UBound(strAnswers) + 1)
                                            ' When the running label is 10, one-based numbering
                                            ' stores "0"; otherwise the label itself is stored. A
                                            ' response digit must match this stored text to count
                                            ' as correct.
                                            If intPartCount = 10 Then
                                                If blnZeroBased = True Then
                                                    strAnswers(UBound(strAnswers)) = CStr(intPartCount)
                                                Else
                                                    strAnswers(UBound(strAnswers)) = "0"
                                                End If
                                            Else
                                                strAnswers(UBound(strAnswers)) = CStr(intPartCount)
                                            End If
                                        Else
                                            blnCorrectAns = False
                                        End If
                                        ' Same row-spanning and border handling as for the type H
                                        ' answers above.
                                        If Len(strResponse) > 60 Then
                                            noOfLines = Len(strResponse) / 60

                                            For ch = intCounter To intCounter + noOfLines
                                                eRange = eWorkSheet.Range("H" & CStr(ch) & ":H" & CStr(ch), Missing.Value)
                                                With eRange
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                End With
                                                eRange = eWorkSheet.Range("I" & CStr(ch) & ":I" & CStr(ch), Missing.Value)
                                                With eRange
                                                    .Borders.Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous ' borders
                                                End With
                                            Next
                                            eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter + noOfLines), Missing.Value)
                                            intCounter = intCounter + noOfLines
                                        Else
                                            eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter), Missing.Value)
                                        End If
                                        With eRange
                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            ' Only correct choices are highlighted, in the same
                                            ' green bold italic used for fill-in keywords.
                                            If blnCorrectAns = True Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.Color = RGB(73, 205, 63)
                                            End If
                                            .FormulaR1C1 = intPartCount & ".) " & strResponse
                                        End With
                                        intCounter = intCounter + 1
                                        intPartCount = intPartCount + 1
                                    Next
                            End Select
                            ' One blank row separates the answer list from the group percentage
                            ' rows.
                            intCounter = intCounter + 1
                            ' One percentage row is written per declared group, in GroupIndex
                            ' order, and the responses are read again for each group.
                            For i = 0 To UBound(GroupList.GroupIndex) Step 1
                                Dim intPercentTotal As Integer = 0
                                Dim intTotal As Integer = 0

                                xmlAnswers = xmlQuestion.SelectSingleNode("responses")
                                If Not xmlAnswers Is Nothing Then
                                    For Each xmlAnsv As XmlElement In xmlAnswers
                                        If xmlAnsv.Name = "response" Then
                                            ' Field 0 of the response text is the location, and
                                            ' field 3 is a semicolon list with one answer per
                                            ' unit, starting at the start unit id. Field 3
                                            ' "2;13;;" with start 5 gives units 5, 6 and 7 the
                                            ' answers "2", "13" and "".
                                            strParts = Split(xmlAnsv.InnerText, ",")
                                            intStart = CInt(xmlAnsv.GetAttribute("start"))
                                            strAnsList = Split(strParts(3), ";")

                                            Dim intQuesNum As Integer = intStart
                                            ' The last element after the final semicolon is never
                                            ' read, so a list that ends in ";" yields exactly one
                                            ' entry per unit.
                                            For intLocCounter = 0 To UBound(strAnsList) - 1 Step 1
                                                Dim strLocDevice As String = strParts(0)
                                                ' This key has the same location:unit shape as the
                                                ' keys stored per group, so a match means the unit
                                                ' belongs to group i.
                                                Dim strCombined As String = strParts(0) & ":" & intStart + intLocCounter
                                                Select Case xmlQuestion.GetAttribute("type")
                                                    Case "F"
                                                        If Not GroupList.Groups(i).LocDevice Is Nothing AndAlso Array.IndexOf(GroupList.Groups(i).LocDevice, strCombined) <> -1 Then
                                                            ' Only entries marked "True" or with no attendance
                                                            ' recorded add to the total. The entry is looked up
                                                            ' by the unit id of the answer.
                                                            If UnitAttended(GroupList.Attended, intStart + intLocCounter) Then intTotal += 1
                                                            ' CheckKeywords compares the response with the split
                                                            ' keyword list and decides whether the fill-in
                                                            ' response earns credit.
                                                            If CheckKeywords(strSplit, strAnsList(intLocCounter)) = True Then intPercentTotal += 1
                                                        End If
                                                    Case "H"
                                                        ' The correct answer for type H is the keyword text
                                                        ' with its semicolons removed, and it must equal the
                                                        ' whole response exactly.
                                                        Dim strCorrectAns As String = xmlQuestion.SelectSingleNode("keywords").InnerText.Replace(";", "")
                                                        If Not GroupList.Groups(i).LocDevice Is Nothing AndAlso Array.IndexOf(GroupList.Groups(i).LocDevice, strCombined) <> -1 Then
                                                            If UnitAttended(GroupList.Attended, intStart + intLocCounter) Then intTotal += 1
                                                            If strAnsList(intLocCounter) = strCorrectAns Then intPercentTotal += 1
                                                        End If
                                                    Case Else
                                                        ' Each character of a response is scored as a
                                                        ' separate attempt. Response "13" against correct
                                                        ' label "3" adds 2 to the total (when the unit
                                                        ' attended) and 1 to the correct count; an empty
                                                        ' response adds nothing.
                                                        For intTextCounter As Integer = 0 To Len(strAnsList(intLocCounter)) - 1
                                                            If Not GroupList.Groups(i).LocDevice Is Nothing AndAlso Array.IndexOf(GroupList.Groups(i).LocDevice, strCombined) <> -1 Then
                                                                If UnitAttended(GroupList.Attended, intStart + intLocCounter) Then intTotal += 1
                                                                If Array.IndexOf(strAnswers, strAnsList(intLocCounter).Substring(intTextCounter, 1)) <> -1 Then intPercentTotal += 1
                                                            End If
                                                        Next
                                                End Select
                                                intQuesNum += 1
                                            Next
                                        End If
                                    Next
                                End If

                                Try
                                    If intTotal > 0 Then
                                        ' Three correct out of four counted attempts give 75. A
                                        ' group with no counted attempts shows 0 rather than
                                        ' dividing by zero.
                                        dblPercent = (intPercentTotal / intTotal) * 100
                                    Else
                                        dblPercent = 0
                                    End If
                                Catch ex As Exception
                                    dblPercent = 0
                                End Try

                                eRange = eWorkSheet.Range("B" & CStr(intCounter) & ":G" & CStr(intCounter), Missing.Value)
                                With eRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .WrapText = True
                                    .Merge()
                                    .Font.ColorIndex = 32
                                    ' The row reads, for example, "A = 75%", with the percentage
                                    ' rounded to two decimals.
                                    .FormulaR1C1 = GroupList.GroupIndex(i) & " = " & Math.Round(dblPercent, 2) & "%"
                                End With
                                intCounter = intCounter + 1
                            Next
                        End If
                        ' Three rows are left before the next question's header.
                        intCounter = intCounter + 3
                End Select
                ' This counter drives both the question numbers and the progress bar.
                intQuesCount += 1
            Next
        Else
            ' Without groups the sheet holds only the header block and this notice on row 7.
            eRange = eWorkSheet.Range("A7:I7", Missing.Value)
            With eRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("NoGrps")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If
        Try
            ' &P and &N are Excel footer codes for the current page and the page count. A failure
            ' to set the footer is ignored.
            eWorkSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
        End Try

        ' A custom document property tags the workbook with its report type under a localized
        ' property name.
        eApp.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT("ResByQues"))
        eApp.ActiveWindow.DisplayGridlines = False
        If Bundled = True Then

            ' The bundle file is named by the report bundle number in the Bundle folder under the
            ' user's application data. The workbook is then closed and Excel quit, while the
            ' non-bundled path hands the open Excel window to the user.
            eApp.ActiveWorkbook._SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & TPReportsOther.m_iReportBundNum & ".xls")
            eApp.ActiveWorkbook.Close()
            eApp.Quit()
        Else
            eApp.Visible = True
        End If

        TPReportsOther.m_frmMain.PBar.Value = 0
        TPReportsOther.m_frmMain.PBar.Visible = False
        ' COM references are released in both modes, and the collection that follows lets Excel's
        ' references be freed.
        TPReportsOther.ReleaseCOMObjects(eRange)
        TPReportsOther.ReleaseCOMObjects(eWorkSheet)
        TPReportsOther.ReleaseCOMObjects(eApp)
        eRange = Nothing
        eWorkSheet = Nothing
        eApp = Nothing
        xmlRootElement = Nothing
        xmlAnswers = Nothing
        xmlElem = Nothing
        xmlQuestion = Nothing
        xmlSessDoc = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Decides whether an answer from the given unit id counts toward a group's total, using the
    ''' attendance texts gathered from the participants.
    ''' </summary>
    Private Function UnitAttended(ByVal Attended() As String, ByVal intUnitId As Integer) As Boolean
        ' Unit ids outside the attendance list count as having no attendance recorded.
        If intUnitId < 1 OrElse intUnitId > Attended.Length Then Return True
        ' Entries are set only for participants with an attendance attribute; unset entries count
        ' as attended. Unit 3 with Attended(2) = "False" returns False, so that unit's answers add
        ' nothing to the total.
        Return Attended(intUnitId - 1) = "True" OrElse Attended(intUnitId - 1) = Nothing
    End Function

End Module
