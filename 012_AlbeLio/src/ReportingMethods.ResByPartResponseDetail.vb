' Builds an Excel workbook through COM interop that lists each participant's answer to every
' question of the session stored in TPSession.xml under the given folder. Each answer cell is
' shaded by whether it was judged correct or incorrect. The single method loads the XML, gets
' participant data from FillPartInfo and per-location response data from FillReportInfo, then
' walks each location's participants. For each one it writes a name header, one block of rows per
' question, and a percentage row and a total row. The row cursor i and the sheet number j are
' shared across the whole loop: when a block would run past the sheet's row limit, writing moves
' to the next sheet and restarts at row 10. After the loop every used sheet gets a title block and
' a colour key in rows 1 to 8, and the workbook is either saved to the bundle folder or shown to
' the user; COM references are released both on cancel and at the normal end.
Imports System
Imports System.IO
Imports excel = Microsoft.Office.Interop.Excel
Imports office = Microsoft.Office.Core
Imports System.Type
Imports System.Data.OleDb
Imports Chilkat


Partial Public Module ReportingMethods
    ''' <summary>
    ''' Path is the folder that holds TPSession.xml; the file name is appended to it with a
    ''' backslash. When Bundled is True, the workbook is saved as a numbered .xls file under
    ''' USERAPPDATA\Bundle and Excel is quit. Otherwise Excel is made visible and left running for
    ''' the user. A load failure shows the exception text and skips the report body, but the shared
    ''' cleanup at the end still runs.
    ''' </summary>
    Public Sub ExcelResByPartResponseDetail(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        ' Excel is started here, before the XML is loaded, so a COM instance exists even when the
        ' load fails; the release calls at the end run in that case too.
        Dim m_xlApp As New excel.Application
        Dim m_xlSheet As excel.Worksheet
        Dim m_xlRange As excel.Range
        ' Set once any participant has a non-empty response string. While it stays False, the
        ' report writes only the no-responses message, and no title block or colour key is added
        ' to any sheet.
        Dim m_xmlAnyResps As Boolean
        ' Becomes True when any written answer text is longer than 30 characters. For every sheet,
        ' this switches column G from a fixed width of 25 to AutoFit.
        Dim m_bLongStr As Boolean
        ' Guards the one-time capture of DataRowsDiff after the first participant block has been
        ' written.
        Dim m_bBreakHit As Boolean
        Dim parttwotcount() As Integer

        Dim xmldoc As Xml.XmlDocument 'Used to read through the TPSession file'
        xmldoc = New Xml.XmlDocument
        ' Clearing the resolver stops the document from fetching external DTDs or entities while
        ' it loads.
        xmldoc.XmlResolver = Nothing
        Dim xmlElem As Xml.XmlElement
        Dim ansElem As Xml.XmlElement
        Dim subElem As Xml.XmlElement
        Dim xmlQuestions As Xml.XmlElement
        Dim i As Integer
        Dim j As Integer
        Dim m_iSheetNumbers() As Integer


        Dim rowIndex As Integer
        Dim m_bDimensionName As Boolean
        Dim t As Integer
        Dim m_xmlStartRow As Integer

        Dim AnsRowIndex As Integer

        Dim g As Integer
        Dim Answers() As String

        Dim u As Integer
        Dim instructorstaff As String
        Dim m As Integer
        Dim m_bHasResp As Boolean

        Dim r_iRowsUsed As Integer
        Dim m_sLocation As String
        Dim m_sCTotal As String
        Dim m_sIncorrect As String
        Dim m_sRowIndex As String
        ' Height of the first written participant block, counted from row 10 to the next free row,
        ' and used as an estimate for every later block. It starts at 0, so until one block has
        ' been written only i is tested against the sheet limit.
        Dim DataRowsDiff As Integer

        Dim docRoot As Xml.XmlElement
        Dim docRootSection As Xml.XmlElement

        m_bBreakHit = False
        j = 1 '#Hold the current page count

        ' The wait cursor and progress bar stay on until either the cancel path or the shared
        ' cleanup at the end resets them.
        Cursor.Current = Cursors.WaitCursor
        m_frmMain.PBar.Visible = True

        ' Both arrays are resized to the question count each time a participant's questions are
        ' written, so their contents only ever describe the current participant.
        Dim m_rowsUsed() As RowsUsed
        Dim arrOverallQuestionInfo() As QuestionInfo

        Try
            ' Any load error, whether a missing file or malformed XML, is shown in a message box
            ' and leaves xmldoc as Nothing. That makes the test below skip all report building.
            xmldoc.Load(Path & "\TPSession.xml") 'This will load the draleza session file in to a usable xml object'
        Catch ex As Exception

            MessageBox.Show(ex.ToString)
            xmldoc = Nothing
        End Try


        ' Filled from the XML by FillPartInfo. Its Location array and its LocIndex keys are
        ' indexed in parallel by HeaderInc in the loop below.
        Dim m_partinfo As TPReportsOther.ParticipantList

        If xmldoc IsNot Nothing Then ' Need to use xml getAllPart rather than classlists'

            ' m_partinfo is read straight after this call, so it must come back holding the
            ' participant lists and the HeaderNameHash used for names.
            FillPartInfo(m_partinfo, xmldoc)

            If m_partinfo.HasParticipants Then

                m_frmMain.PBar.Value = 0

                'Please note the following code is reproduced from the Excel_ReportingMethods.vb file for similar reports
                Dim arrReportDetail() As ReportInfo
                ' Each entry is matched below to a location through its Location value. It
                ' supplies HasResponses and PartResps, which is indexed directly by participant
                ' UnitID.
                FillReportInfo(arrReportDetail, xmldoc, True, False) 'Get a listing of all questions in every session time that have a response


                Dim xrows() As String
                If arrReportDetail IsNot Nothing Then

                    ' xrows copies each entry's Location so that Array.IndexOf can find the entry
                    ' for a location key. When arrReportDetail is Nothing, xrows stays Nothing, g
                    ' becomes -1 and every participant is skipped.
                    ReDim xrows(UBound(arrReportDetail))

                    Dim s As Integer
                    For s = 0 To UBound(arrReportDetail)
                        xrows(s) = arrReportDetail(s).Location
                    Next
                End If

                ' Every later ActiveWorkbook reference points at this new workbook. The sheets it
                ' starts with come from Excel's defaults.
                m_xlApp.Workbooks.Add()

                ' CheckReportNameLength is applied to the localized name before it becomes the
                ' first sheet's name.
                Dim reportSheetName As String = CheckReportNameLength(DISPLAYTEXT("ResByPartResDetName"))


                'Making sure that the hidden sheets start out hidden.  
                For SheetCount = 1 To m_xlApp.ActiveWorkbook.Sheets.Count

                    ' The first default sheet takes the report name, and the second and third are
                    ' hidden. On overflow they are reused as sheets 2 and 3: made visible and
                    ' renamed. Further sheets are added only when the workbook has fewer than j
                    ' sheets.
                    Select Case SheetCount
                        Case 1
                            Dim sheetname1 As String = m_xlApp.ActiveWorkbook.Sheets(SheetCount).name
                            m_xlApp.ActiveWorkbook.Sheets(sheetname1).Name = reportSheetName
                        Case 2
                            Dim sheetname2 As String = m_xlApp.ActiveWorkbook.Sheets(SheetCount).name
                            m_xlApp.ActiveWorkbook.Sheets(sheetname2).Visible = False
                        Case 3
                            Dim sheetname3 As String = m_xlApp.ActiveWorkbook.Sheets(SheetCount).name
                            m_xlApp.ActiveWorkbook.Sheets(sheetname3).Visible = False
                        Case Else

                    End Select
                Next

                ' m_xlSheet is the sheet being written. It is swapped to sheet j on overflow and
                ' reassigned for each sheet in the header loop after the main loop.
                m_xlSheet = m_xlApp.ActiveWorkbook.Sheets(reportSheetName)

                m_xlSheet.Cells.HorizontalAlignment = excel.Constants.xlLeft
                SetExcelFontFormat(m_xlSheet)
                ' Text format on column G keeps the answer text written there from being
                ' reinterpreted by Excel as numbers.
                m_xlSheet.Columns("G").numberformat = "@"


                m_xlSheet.Columns(3).NumberFormat = "@" 'GetAllPartInfo collapses the location values to text and forces a LT, so we expect the location values to be text format
                ' Rows 1 to 8 are filled after the loop with the title, session name, creation
                ' time and colour key, so participant blocks always start at row 10 or below.
                i = 10 'Start row 10 to make top block info
                Dim HeaderInc As Integer
                Dim location As Integer
                Dim ynext As Integer
                m_xlSheet.Columns(8).ColumnWidth = 20
                ' Outer loop over locations, inner loop over that location's participants. The
                ' progress bar's maximum is reset to the upper bound of each location's
                ' participant array.
                For HeaderInc = 0 To UBound(m_partinfo.Location)

                    m_frmMain.PBar.Maximum = UBound(m_partinfo.Location(HeaderInc).Participant)
                    For location = 0 To UBound(m_partinfo.Location(HeaderInc).Participant)
                        m_frmMain.PBar.Value = location
                        ' DoEvents lets the form handle input during the long COM work, which is
                        ' how m_bCancelReport can become True in the middle of a report.
                        System.Windows.Forms.Application.DoEvents()

                        ' On cancel, the flag is cleared for the next report, the workbook is
                        ' closed without saving and Excel is quit. Then the same progress-bar,
                        ' release and cursor steps as the normal end run before the method leaves.
                        If m_bCancelReport = True Then
                            m_bCancelReport = False
                            m_xlApp.ActiveWorkbook.Close(False)
                            m_xlApp.Quit()

                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False

                            ReleaseCOMObjects(m_xlRange)
                            ReleaseCOMObjects(m_xlSheet)
                            ReleaseCOMObjects(m_xlApp)

                            m_xlRange = Nothing
                            m_xlSheet = Nothing
                            m_xlApp = Nothing

                            xmlQuestions = Nothing
                            docRoot = Nothing
                            xmlElem = Nothing
                            ansElem = Nothing
                            xmldoc = Nothing

                            GC.Collect()

                            Cursor.Current = Cursors.Default

                            Exit Sub
                        End If

                        ' g is the index of the report entry whose Location equals this location's
                        ' LocIndex key, or -1 when there is none.
                        If xrows Is Nothing Then
                            g = -1
                        Else
                            g = Array.IndexOf(xrows, m_partinfo.LocIndex(HeaderInc))
                        End If

                        ' A participant is written only when the location has a report entry with
                        ' responses and the participant's UnitID is above 0. The inner And
                        ' evaluates both sides, but arrReportDetail(g) is reached only after
                        ' AndAlso has confirmed that g is not -1.
                        If g <> -1 AndAlso (m_partinfo.Location(HeaderInc).Participant(location).UnitID > 0 And arrReportDetail(g).HasResponses) Then
                            ' UnitID is used directly as the PartResps index. A participant whose
                            ' ID is beyond the array's upper bound gets nothing at all written,
                            ' not even the percentage and total rows.
                            If m_partinfo.Location(HeaderInc).Participant(location).UnitID <= UBound(arrReportDetail(g).PartResps) Then
                                ynext = i
                                ' A non-empty response string marks the report as having
                                ' responses. When it is empty, no name header or question rows are
                                ' written, but the percentage and total rows further down still
                                ' are.
                                If arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses <> "" Then
                                    m_xmlAnyResps = True
                                    ' The order matters. The raw semicolons, which separate
                                    ' questions, are first turned into tabs; only then are the
                                    ' escaped characters turned back into literal ';', ',' and
                                    ' '/'. This way a restored semicolon inside an answer is never
                                    ' taken as a separator. For example, "a¤b;2c;" becomes "a;b",
                                    ' tab, "2c", tab.
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, ";", vbTab)
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "¤", ";")
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "§", ",")
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "¬", "/")

                                    ' The |smicln|, |cma| and |slsh| tokens are a second escaped
                                    ' form. They are also restored only after the separator pass,
                                    ' so they end up as literal characters inside a single answer.
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "|smicln|", ";")
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "|cma|", ",")
                                    arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses = Replace(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, "|slsh|", "/")

                                    ' Answers(QNumber) is read for every question node below, so
                                    ' this split must give at least as many parts as there are
                                    ' questions. The trailing separator yields one extra empty
                                    ' part.
                                    Answers = Split(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).Responses, vbTab)
                                    Dim strname As String = ""

                                    ' The first-name and last-name fields are found through
                                    ' HeaderNameHash, which is keyed by the localized column
                                    ' captions. A missing caption, a Nothing field or an empty
                                    ' value simply leaves that part out of the label.
                                    If m_partinfo.HeaderNameHash.Contains(DISPLAYTEXT("FName")) AndAlso m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("FName"))) IsNot Nothing Then
                                        If m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("FName"))) <> "" Then
                                            strname = m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("FName")))
                                        End If
                                    End If

                                    If m_partinfo.HeaderNameHash.Contains(DISPLAYTEXT("LName")) AndAlso m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("LName"))) IsNot Nothing Then
                                        If m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("LName"))) <> "" Then
                                            strname = strname & " " & m_partinfo.Location(HeaderInc).Participant(location).Pfields(m_partinfo.HeaderNameHash(DISPLAYTEXT("LName")))
                                        End If
                                    End If

                                    ' When both name parts are missing or blank, the label becomes
                                    ' the localized "Part" text, a space and the UnitID. For
                                    ' example, UnitID 12 ends in " 12".
                                    If Replace(strname, " ", "") = "" Then
                                        strname = DISPLAYTEXT("Part") & " " & m_partinfo.Location(HeaderInc).Participant(location).UnitID
                                    End If

                                    ' Overflow test, using the first block's height as the
                                    ' estimate. With a 40-row first block, a participant starting
                                    ' at row 65500 gives 65540, so writing moves on to sheet j +
                                    ' 1. The value 65536 is the row count of an .xls worksheet.
                                    If DataRowsDiff + i >= 65536 Then



                                        j = j + 1 'Increments the sheet count
                                        ' A sheet is added only when the workbook has fewer than j
                                        ' sheets, so the hidden default sheets are used first and
                                        ' made visible below.
                                        If m_xlApp.ActiveWorkbook.Sheets.Count < j Then
                                            m_xlApp.ActiveWorkbook.Sheets.Add(After:=m_xlApp.ActiveWorkbook.Sheets(m_xlApp.ActiveWorkbook.Sheets.Count)) 'Adds a new worksheet to the workbook
                                        End If

                                        m_xlApp.ActiveWindow.DisplayGridlines = False
                                        ' Sheet j is either a hidden default sheet or the one just
                                        ' added. It is selected so that the ActiveWindow gridline
                                        ' setting applies to it.
                                        m_xlSheet = m_xlApp.ActiveWorkbook.Sheets(j)
                                        m_xlSheet.Cells.HorizontalAlignment = excel.Constants.xlLeft
                                        SetExcelFontFormat(m_xlSheet)
                                        m_xlSheet.Columns("G").numberformat = "@" 'GetAllPartInfo collapses the location values to text and forces a LT, so we expect the location values to be text format
                                        m_xlSheet.Columns(3).NumberFormat = "@"
                                        m_xlApp.ActiveWorkbook.Sheets(j).Visible = True
                                        m_xlApp.Worksheets(j).Select()
                                        m_xlApp.ActiveWindow.DisplayGridlines = False
                                        m_xlSheet.Cells.HorizontalAlignment = excel.Constants.xlLeft
                                        ' Overflow sheets are named by their number followed by
                                        ' three dots, for example "2...".
                                        m_xlSheet.Name = CStr(j) & "..."
                                        SetExcelFontFormat(m_xlSheet)
                                        ' On overflow sheets the whole sheet is set to text
                                        ' format, not just columns 3 and G as on the first sheet.
                                        m_xlSheet.Columns.NumberFormat = "@"

                                        ' Writing restarts at row 10 so the header block added
                                        ' after the loop has room on this sheet too.
                                        i = 10
                                    End If


                                    ' Participant header row: the name is merged across columns A
                                    ' to F and the "Resps" caption goes in G. Both cells get the
                                    ' same fill and full borders.
                                    m_xlRange = m_xlSheet.Range("A" & i & ":F" & i)
                                    With m_xlRange
                                        .NumberFormat = "@"
                                        .HorizontalAlignment = excel.Constants.xlCenter
                                        .Merge()
                                        .FormulaR1C1 = strname

                                        .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                                        .Font.Bold = True
                                        .Interior.ColorIndex = 24
                                    End With

                                    m_xlRange = m_xlSheet.Range("G" & i & ":G" & i)
                                    With m_xlRange
                                        .HorizontalAlignment = excel.Constants.xlCenter
                                        .FormulaR1C1 = DISPLAYTEXT("Resps")

                                        .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                                        .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                                        .Font.Bold = True
                                        .Interior.ColorIndex = 24
                                    End With

                                    ' ynext is set again here, after any overflow, so it points at
                                    ' the header row on the current sheet; the greying for absent
                                    ' participants starts from it.
                                    ynext = i
                                    i = i + 1

                                    xmlQuestions = xmldoc.DocumentElement.SelectSingleNode("questions") ' This selects the element questions in to the questions element on the TPSession File
                                    If Not xmlQuestions Is Nothing Then
                                        Dim QNumber As Integer
                                        QNumber = 0 'Creating a loop to take all of the answers in the individual questions
                                        ' All three arrays are sized from the questions node's
                                        ' count attribute. That attribute must match the number of
                                        ' child nodes, because QNumber indexes these arrays
                                        ' together with Answers.
                                        ReDim parttwotcount(Val(xmlQuestions.GetAttribute("count")) - 1)
                                        ReDim arrOverallQuestionInfo(Val(xmlQuestions.GetAttribute("count")) - 1)
                                        ReDim m_rowsUsed(Val(xmlQuestions.GetAttribute("count")) - 1)

                                        ' Each child node is one question, visited in document
                                        ' order. Its position, not an attribute, becomes QNumber,
                                        ' and the printed number is QNumber + 1.
                                        For Each xmlElem In xmlQuestions.ChildNodes 'Created a node list that calls each node in the questions node

                                            Dim BValue As Boolean

                                            ' BValue records whether the question's numeric answer
                                            ' codes count from 0. A missing or empty zerobased
                                            ' attribute means they count from 1. The attribute
                                            ' text is converted to Boolean implicitly, as CBool
                                            ' would do.
                                            If xmlElem.HasAttribute("zerobased") Then
                                                If xmlElem.GetAttribute("zerobased") <> "" Then
                                                    BValue = xmlElem.GetAttribute("zerobased")
                                                Else
                                                    BValue = False
                                                End If
                                            Else
                                                BValue = False
                                            End If

                                            Dim xqtype As String
                                            Dim questionAnswerText As String

                                            xqtype = xmlElem.GetAttribute("type")
                                            ' Vertical-tab characters (Chr(11)) are removed from
                                            ' the question text before it is measured and written.
                                            questionAnswerText = Replace(xmlElem.SelectSingleNode("text").InnerText, Chr(11), "")

                                            arrOverallQuestionInfo(QNumber).QText = questionAnswerText

                                            ' Row count for the merged question cell, at 65
                                            ' characters per row. CInt rounds halves to even. For
                                            ' example, 150 characters gives about 2.31, so 2 rows;
                                            ' 97 characters gives about 1.49, so 1 row. Text of 65
                                            ' characters or fewer always uses 1 row.
                                            If Len(questionAnswerText) > 65 Then
                                                m_rowsUsed(QNumber).QRowsUsed = CInt(Len(questionAnswerText) / 65)
                                            Else
                                                m_rowsUsed(QNumber).QRowsUsed = 1
                                            End If

                                            ' AllCorrectAns is built as a bracketed line of the
                                            ' correct answers. It is shown only in the extra row
                                            ' under an answer marked incorrect.
                                            arrOverallQuestionInfo(QNumber).AllCorrectAns = "["

                                            AnsRowIndex = 0
                                            Select Case xqtype

                                                ' Type F keeps its accepted keywords from the
                                                ' keywords node, split on ';' for CheckKeywords, and
                                                ' keeps that node's value attribute as the only
                                                ' entry of AnswerVals.
                                                Case "F"
                                                    subElem = xmlElem.SelectSingleNode("keywords")

                                                    arrOverallQuestionInfo(QNumber).Answers = Split(subElem.InnerText, ";")

                                                    arrOverallQuestionInfo(QNumber).AnswerVals = New String() {subElem.GetAttribute("value")}

                                                    arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & subElem.InnerText

                                                    Try

                                                        ' The last space, if there is one, is removed before
                                                        ' the bracket is closed. With no space, LastIndexOf
                                                        ' returns -1, Remove throws, and the Catch only adds
                                                        ' the closing bracket.
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns.Remove(arrOverallQuestionInfo(QNumber).AllCorrectAns.LastIndexOf(" "), 1)
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & "]"

                                                    Catch
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & "]"

                                                    End Try

                                                ' For type H, Answers is first filled from the
                                                ' keywords split, and then its leading entries are
                                                ' overwritten with each answer node's text. The
                                                ' keywords list must therefore have at least as many
                                                ' entries as there are answer nodes.
                                                Case "H"

                                                    arrOverallQuestionInfo(QNumber).Answers = Split(xmlElem.SelectSingleNode("keywords").InnerText, ";")
                                                    subElem = xmlElem.SelectSingleNode("answers")
                                                    ' AnswerVals is sized from the answers node's count
                                                    ' attribute, and AnsRowIndex fills it in node order
                                                    ' starting from 0.
                                                    ReDim arrOverallQuestionInfo(QNumber).AnswerVals((Val(subElem.GetAttribute("count") - 1)))

                                                    For Each ansElem In subElem
                                                        arrOverallQuestionInfo(QNumber).AnswerVals(AnsRowIndex) = ansElem.GetAttribute("value")
                                                        arrOverallQuestionInfo(QNumber).Answers(AnsRowIndex) = ansElem.SelectSingleNode("text").InnerText
                                                        AnsRowIndex = AnsRowIndex + 1
                                                    Next

                                                    ' The correct line for H is the localized
                                                    ' correct-order caption followed by the keywords
                                                    ' with ';' changed to ','. If any step fails,
                                                    ' AllCorrectAns keeps whatever had been built so
                                                    ' far.
                                                    Try
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & DISPLAYTEXT("ResByPartCorrectOrder") & " "
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & xmlElem.SelectSingleNode("keywords").InnerText.Replace(";", ",")
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & "]"
                                                    Catch
                                                    End Try

                                                ' For all other types, answer texts and values come
                                                ' from the answers node, and both arrays are sized
                                                ' from its count attribute.
                                                Case Else

                                                    subElem = xmlElem.SelectSingleNode("answers")

                                                    ReDim arrOverallQuestionInfo(QNumber).Answers((Val(subElem.GetAttribute("count") - 1)))
                                                    ReDim arrOverallQuestionInfo(QNumber).AnswerVals((Val(subElem.GetAttribute("count") - 1)))

                                                    For Each ansElem In subElem


                                                        arrOverallQuestionInfo(QNumber).AnswerVals(AnsRowIndex) = ansElem.GetAttribute("value")
                                                        arrOverallQuestionInfo(QNumber).Answers(AnsRowIndex) = ansElem.SelectSingleNode("text").InnerText

                                                        ' An answer whose value is "correct" in any letter
                                                        ' case, or any numeric value, is added to the
                                                        ' correct line followed by "; ".
                                                        If LCase(ansElem.GetAttribute("value")) = "correct" OrElse IsNumeric(ansElem.GetAttribute("value")) Then

                                                            arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & ansElem.SelectSingleNode("text").InnerText & "; "

                                                        End If

                                                        AnsRowIndex = AnsRowIndex + 1

                                                    Next
                                                    Try
                                                        ' These two removals strip the trailing "; ". For
                                                        ' example, "[Red; Blue; " becomes "[Red; Blue" and
                                                        ' then "[Red; Blue]". When no answer qualified there
                                                        ' is no space, the first Remove throws, and the
                                                        ' empty Catch leaves just "[".
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns.Remove(arrOverallQuestionInfo(QNumber).AllCorrectAns.LastIndexOf(" "), 1)
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns.Remove(arrOverallQuestionInfo(QNumber).AllCorrectAns.LastIndexOf(";"), 1)
                                                        arrOverallQuestionInfo(QNumber).AllCorrectAns = arrOverallQuestionInfo(QNumber).AllCorrectAns & "]"
                                                    Catch
                                                    End Try

                                            End Select


                                            ' QNumber is stored one-based here, matching the
                                            ' number printed before the question text.
                                            arrOverallQuestionInfo(QNumber).QNumber = QNumber + 1

                                            ' rowIndex keeps the question's first row. Column G
                                            ' gets the answer there even when the question text
                                            ' spans several rows.
                                            rowIndex = i 'Getting the current row index


                                            Dim bContainsIncorrect As Boolean = False
                                            Dim bContainsCorrect As Boolean = False

                                            '----Write the Individual Questions and Groupings

                                            If m_rowsUsed(QNumber).QRowsUsed > 1 Then

                                                ' The question text is merged over columns A to F
                                                ' across QRowsUsed rows, with wrapping. For example,
                                                ' 2 rows starting at row 15 gives A15:F16.
                                                m_xlRange = m_xlSheet.Cells.Range("A" & i & ":F" & i + m_rowsUsed(QNumber).QRowsUsed - 1)

                                            Else

                                                m_xlRange = m_xlSheet.Cells.Range("A" & i & ":F" & i)

                                            End If

                                            With m_xlRange
                                                .Merge()

                                                .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous

                                                .WrapText = True
                                                .FormulaR1C1 = (QNumber + 1) & ") " & Replace(arrOverallQuestionInfo(QNumber).QText, Chr(11), "")
                                            End With

                                            ' i is moved to the last row of the merged question
                                            ' cell. The optional correct-answer row and the final
                                            ' i + 1 move past it.
                                            i = i + m_rowsUsed(QNumber).QRowsUsed - 1

                                            ' Holds this participant's raw answer code for the
                                            ' question. It is rewritten below into the text shown
                                            ' in column G.
                                            questionAnswerText = Answers(QNumber)

                                            Select Case xqtype
                                                ' This case matches both F and E. Only F is ever
                                                ' graded; E keeps its raw answer text and stays
                                                ' ungraded.
                                                Case Is = "F", "E"

                                                    If xqtype = "F" Then
                                                        ' An F question is graded only when its value
                                                        ' attribute is neither "no value" nor "0" and the
                                                        ' participant's Attended text is not "False".
                                                        ' Otherwise both flags stay False.
                                                        If LCase(arrOverallQuestionInfo(QNumber).AnswerVals(0)) <> "no value" AndAlso arrOverallQuestionInfo(QNumber).AnswerVals(0) <> "0" Then 'Check for no answer selected
                                                            'Checks to see if person attended
                                                            If m_partinfo.Location(HeaderInc).Participant(location).Attended <> "False" Then
                                                                'Chop off the last semi-colon at the end of each respone, may need to be trimmed further
                                                                questionAnswerText = questionAnswerText.Remove(questionAnswerText.Length - 1, 1)

                                                                ' The trimmed answer is compared by CheckKeywords
                                                                ' with the accepted keyword list, and that result
                                                                ' alone decides between correct and incorrect.
                                                                If CheckKeywords(arrOverallQuestionInfo(QNumber).Answers, questionAnswerText) = True Then
                                                                    bContainsCorrect = True
                                                                Else
                                                                    bContainsIncorrect = True
                                                                End If

                                                            End If

                                                        End If

                                                    Else
                                                        bContainsCorrect = False
                                                        bContainsIncorrect = False
                                                    End If
                                                ' Type M is never graded, and "-" is always shown in
                                                ' place of the answer.
                                                Case "M"
                                                    bContainsCorrect = False
                                                    bContainsIncorrect = False
                                                    questionAnswerText = "-"
                                                ' For H, any "i" marks the answer incorrect;
                                                ' otherwise any "c" marks it correct. Then spaces
                                                ' and every "c" and "i" are removed. For example,
                                                ' "2c 3i" is marked incorrect and shown as "23".
                                                Case "H"
                                                    If questionAnswerText.Contains("i") Then
                                                        bContainsIncorrect = True
                                                    ElseIf questionAnswerText.Contains("c") Then
                                                        bContainsCorrect = True
                                                    End If
                                                    questionAnswerText = questionAnswerText.Replace(" ", "")
                                                    questionAnswerText = questionAnswerText.Replace("c", "").Replace("i", "")

                                                ' Other types use the same c/i marking, and then
                                                ' numeric codes are mapped to answer texts. Text
                                                ' that is not numeric after stripping is shown as it
                                                ' is.
                                                Case Else
                                                    If questionAnswerText.Contains("i") Then
                                                        bContainsIncorrect = True
                                                    ElseIf questionAnswerText.Contains("c") Then
                                                        bContainsCorrect = True
                                                    End If
                                                    questionAnswerText = questionAnswerText.Replace(" ", "")
                                                    questionAnswerText = questionAnswerText.Replace("c", "").Replace("i", "")

                                                    If IsNumeric(questionAnswerText) Then
                                                        ' A single digit indexes Answers directly in
                                                        ' zero-based mode. In one-based mode it is reduced
                                                        ' by one, so "2" shows Answers(1), and a lone "0"
                                                        ' shows Answers(9), the tenth answer.
                                                        If Len(questionAnswerText) = 1 Then
                                                            If BValue Then
                                                                questionAnswerText = arrOverallQuestionInfo(QNumber).Answers(Val(questionAnswerText))
                                                            Else
                                                                If questionAnswerText = "0" Then
                                                                    questionAnswerText = arrOverallQuestionInfo(QNumber).Answers(9)
                                                                Else
                                                                    questionAnswerText = arrOverallQuestionInfo(QNumber).Answers(Val(questionAnswerText) - 1)
                                                                End If
                                                            End If
                                                        Else
                                                            ' A longer numeric string is split on commas and
                                                            ' each part is mapped the same way, joined with ";
                                                            ' ". For parts "1" and "3" in one-based mode, this
                                                            ' gives Answers(0) and Answers(2). Removing the last
                                                            ' ';' leaves one trailing space.
                                                            Dim sPrefixSplit() As String = Split(questionAnswerText, ",")

                                                            questionAnswerText = ""

                                                            Dim k1 As Integer
                                                            For k1 = 0 To sPrefixSplit.Length - 1
                                                                If BValue Then
                                                                    questionAnswerText = questionAnswerText & arrOverallQuestionInfo(QNumber).Answers(Val(sPrefixSplit(k1))) & "; "
                                                                Else
                                                                    questionAnswerText = questionAnswerText & arrOverallQuestionInfo(QNumber).Answers(Val(sPrefixSplit(k1)) - 1) & "; "
                                                                End If
                                                            Next
                                                            questionAnswerText = questionAnswerText.Remove(questionAnswerText.LastIndexOf(";"), 1)
                                                        End If
                                                    End If
                                            End Select

                                            ' An incorrect answer adds one italic row under the
                                            ' question, holding the correct-answer line indented
                                            ' by four spaces. i is moved onto that row first.
                                            If bContainsIncorrect = True Then
                                                i = i + 1

                                                m_xlRange = m_xlSheet.Cells.Range("A" & i & ":F" & i)

                                                With m_xlRange
                                                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                                    .Merge()

                                                    .Font.Italic = True
                                                    .FormulaR1C1 = "    " & arrOverallQuestionInfo(QNumber).AllCorrectAns

                                                End With

                                            End If

                                            ' The answer goes in column G of the question's first
                                            ' row, not at the current i, so it lines up with the
                                            ' question text.
                                            m_xlRange = m_xlSheet.Cells.Range("G" & rowIndex & ":G" & rowIndex)

                                            With m_xlRange

                                                .FormulaR1C1 = questionAnswerText

                                                ' One answer longer than 30 characters anywhere in
                                                ' the report is enough to AutoFit column G on every
                                                ' sheet later.
                                                If Len(questionAnswerText) > 30 Then
                                                    m_bLongStr = True
                                                End If

                                                .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                                .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                                                .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                                                .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                                                ' The fills match the key cells written after the
                                                ' loop: 53 as in B7 for incorrect, 50 as in B6 for
                                                ' correct, and 15 with font colour 1 as in B8 for
                                                ' ungraded answers.
                                                If bContainsIncorrect = True Then

                                                    .Font.ColorIndex = 2
                                                    .Interior.ColorIndex = 53


                                                ElseIf bContainsCorrect = True Then
                                                    .Font.ColorIndex = 2
                                                    .Interior.ColorIndex = 50

                                                ElseIf bContainsCorrect = False AndAlso bContainsIncorrect = False Then
                                                    .Font.ColorIndex = 1
                                                    .Interior.ColorIndex = 15
                                                End If

                                            End With

                                            ' Moves to the row after the question, and after its
                                            ' correct-answer row if there is one, ready for the
                                            ' next question.
                                            i = i + 1

                                            QNumber = QNumber + 1

                                        Next

                                    End If

                                End If

                                ' The percentage and total rows are written for every participant
                                ' that passed the UnitID checks. When the response string was
                                ' empty, they come straight after ynext.
                                m_xlRange = m_xlSheet.Cells.Range("A" & i & ":F" & i)

                                With m_xlRange
                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous

                                    .FormulaR1C1 = DISPLAYTEXT("RespByPartResCor%")

                                End With

                                ' The percentage is CTotal for this UnitID divided by the module
                                ' value m_iCTotal, times 100, rounded to two places. For example,
                                ' CTotal 7 with m_iCTotal 9 shows "77.78%".
                                m_xlRange = m_xlSheet.Cells.Range("G" & i & ":G" & i)

                                With m_xlRange

                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    .HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous

                                    'Reading from the part response array
                                    .FormulaR1C1 = CStr(Math.Round(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).CTotal / m_iCTotal * 100, 2)) & "%"

                                End With
                                i = i + 1

                                m_xlRange = m_xlSheet.Cells.Range("A" & i & ":F" & i)

                                With m_xlRange
                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                                    ' The double bottom border on this row closes off the
                                    ' participant's block.
                                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlDouble
                                    .FormulaR1C1 = DISPLAYTEXT("RespByPartResTotPts")

                                End With
                                ' The total points come straight from PTotal for the same UnitID
                                ' and are written as text.
                                m_xlRange = m_xlSheet.Cells.Range("G" & i & ":G" & i)
                                With m_xlRange
                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    .HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlDouble
                                    'Reading from the part response array
                                    .FormulaR1C1 = CStr(arrReportDetail(g).PartResps(m_partinfo.Location(HeaderInc).Participant(location).UnitID).PTotal)
                                End With

                                ' When a participant's Attended text is "False", the whole block
                                ' is set to font colour 48: columns A to G, from the header row
                                ' ynext through the totals row.
                                If m_partinfo.Location(HeaderInc).Participant(location).Attended = "False" Then
                                    m_xlSheet.Range("A" & ynext & ":G" & i).Font.ColorIndex = 48
                                End If

                                ' Leaves one blank row between blocks; the next participant's
                                ' block starts on the second row.
                                i = i + 2 'Spaces rows for the next line.


                                ' DataRowsDiff is captured only once, after the first block is
                                ' written. If that block's totals end on row 50, i is 52 and
                                ' DataRowsDiff becomes 42.
                                If m_bBreakHit = False Then
                                    m_bBreakHit = True
                                    DataRowsDiff = i - 10
                                End If

                                ' When the page-break option is checked, a horizontal break is
                                ' placed before the next block's first row, so each participant
                                ' starts on a new printed page.
                                If m_frmMain.ChkPrintPageBreaks.Checked = True Then
                                    'Next row page break
                                    m_xlApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(Before:=m_xlSheet.Rows(i))
                                End If

                            End If
                        End If
                    Next

                Next

                ' With no responses at all, only a message in A7:I7 is written, on whichever sheet
                ' is current; no title block or colour key is added.
                If m_xmlAnyResps = False Then
                    m_xlRange = m_xlSheet.Range("A7:I7")
                    With m_xlRange
                        .HorizontalAlignment = excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9

                    End With


                Else

                    ' Sheets 1 to j all get the same top block: the title in row 1, the session
                    ' name in row 3, the creation time in row 4, and the colour key in rows 6 to
                    ' 8.
                    For SheetCount = 1 To j

                        ' The sheet is looked up by the name of worksheet SheetCount. This finds
                        ' both the renamed first sheet and the numbered overflow sheets.
                        m_xlSheet = m_xlApp.ActiveWorkbook.Sheets(m_xlApp.Worksheets(SheetCount).name)

                        m_xlRange = m_xlSheet.Range("A1:G1")

                        With m_xlRange

                            .HorizontalAlignment = excel.Constants.xlCenter
                            .Merge()
                            .FormulaR1C1 = DISPLAYTEXT("ResByPartResDetTitle")
                            .Font.Bold = True

                        End With
                        m_xlRange = m_xlSheet.Range("A3:G3")
                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                            .Font.Bold = True
                        End With
                        m_xlRange = m_xlSheet.Range("A4:G4")
                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Merge()
                            ' Date and time use the short formats of the current culture at the
                            ' moment each sheet's header is written.
                            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                            .Font.Bold = True
                        End With

                        ' m_bLongStr is a single flag for the whole report, so all sheets get the
                        ' same column G treatment.
                        If m_bLongStr = True Then
                            m_xlSheet.Columns("G").AutoFit
                        Else
                            m_xlSheet.Columns("G").columnwidth = 25
                        End If

                        m_xlRange = m_xlSheet.Range("A6:A6")

                        With m_xlRange
                            .ColumnWidth = 11
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                            ' The labels in A6 to A8 describe the three fills shown next to them
                            ' in B6 to B8.
                            .FormulaR1C1 = DISPLAYTEXT("SelfAssCor") & " ="
                            .Font.Bold = True
                        End With

                        'FOR THE RESPONSE KEY GROUP


                        m_xlRange = m_xlSheet.Range("A7:A7")

                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft

                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous


                            .FormulaR1C1 = DISPLAYTEXT("RespByPartResInc") & " ="
                            .Font.Bold = True
                        End With
                        m_xlRange = m_xlSheet.Range("A8:A8")

                        With m_xlRange
                            .ColumnWidth = 11
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous
                            .FormulaR1C1 = DISPLAYTEXT("RespByPartResNoVal") & " ="
                            .Font.Bold = True
                        End With
                        ' AutoFit on column A runs after its labels are written, so it overrides
                        ' the width of 11 set on A6 and A8.
                        m_xlSheet.Columns(1).autofit

                        'Keyword resp color and label change

                        m_xlRange = m_xlSheet.Range("B6:B6")

                        ' B6 to B8 show the same "Resp" caption in the three fill and font colour
                        ' pairs used for answer cells in column G.
                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Interior.ColorIndex = 50
                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                            .Font.ColorIndex = 2

                            .FormulaR1C1 = DISPLAYTEXT("Resp")

                        End With

                        m_xlRange = m_xlSheet.Range("B7:B7")

                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Interior.ColorIndex = 53
                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                            .Font.ColorIndex = 2

                            .FormulaR1C1 = DISPLAYTEXT("Resp")

                        End With

                        m_xlRange = m_xlSheet.Range("B8:B8")

                        With m_xlRange
                            .HorizontalAlignment = excel.Constants.xlLeft
                            .Interior.ColorIndex = 15
                            .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlContinuous
                            .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = excel.XlLineStyle.xlContinuous

                            .Font.ColorIndex = 1

                            .FormulaR1C1 = DISPLAYTEXT("Resp")

                        End With

                    Next
                End If

                ' m_xlSheet is whichever sheet was set last. That is the last sheet from the
                ' header loop, or the current writing sheet when there were no responses.
                m_xlSheet.Cells(1, 1).Select()

                ' A string custom document property is added, named by the localized report-type
                ' key and holding the localized report name.
                m_xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT.Item("TurnRepType"), False, office.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT.Item("ResByPart"))

                m_xlApp.ActiveWindow.DisplayGridlines = False

                ' Bundled reports are saved under USERAPPDATA\Bundle and named by
                ' m_iReportBundNum; for example, bundle number 3 gives 3.xls. Excel is then
                ' closed.
                If Bundled = True Then
                    m_xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    m_xlApp.ActiveWorkbook.Close()
                    m_xlApp.Quit()
                Else
                    ' Otherwise Excel is left open for the user; Quit is not called.
                    m_xlApp.Visible = True
                End If
            End If
        End If
        ' Shared cleanup for both a finished report and a failed XML load. The progress bar is
        ' reset and hidden, then the range, sheet and application references are released and
        ' cleared.
        m_frmMain.PBar.Value = 0

        m_frmMain.PBar.Visible = False
        ReleaseCOMObjects(m_xlRange)
        ReleaseCOMObjects(m_xlSheet)
        ReleaseCOMObjects(m_xlApp)

        m_xlRange = Nothing
        m_xlSheet = Nothing
        m_xlApp = Nothing

        xmlQuestions = Nothing
        docRoot = Nothing
        xmlElem = Nothing
        ansElem = Nothing
        xmldoc = Nothing


        ' A forced collection lets the runtime free the released COM wrappers and the cleared XML
        ' objects before the cursor is restored.
        GC.Collect()

        Cursor.Current = Cursors.Default

    End Sub

End Module
