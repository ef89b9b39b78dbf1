' Builds an Excel workbook that groups the session's scored questions by the standards tagged on
' them, and reports for each standard how respondents answered and an average percent correct. The
' session XML is loaded from the given folder. Every distinct standard named under any question is
' collected in first-seen order. For each standard, the questions carrying it are tallied from
' their response strings into per-answer count and percentage tables, optionally weighted by a
' participant vote-weight column. Each standard's header row is written first and then overwritten
' with its average once its questions are done. The code shares the main form's progress bar, the
' cancel flag, the session name and the bundle folder and number with the rest of the module.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Module ReportingMethods
    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. When Bundled is True, the finished workbook is
    ''' saved as an .xls file under the user data Bundle folder and Excel is quit. Otherwise the
    ''' workbook is left open in a visible Excel window.
    ''' </summary>
    Public Sub ExcelOverallStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)


        'This method displays all standards and their associated questions, including
        'all responses, answers, and breakdowns

        Dim xlApp As Excel.Application = New Excel.ApplicationClass
        Dim ThisWorkBook As Excel.Workbook

        Dim SessionDoc As New Xml.XmlDocument
        Dim i As Integer
        Dim ThisSheet As Excel.Worksheet
        Dim ThisRange As Excel.Range
        Dim Row As Integer
        Dim StandardsFound As Boolean
        Dim NumStandards As Integer
        Dim NumQuestions As Integer
        ' These are per-standard counters. QuestionCount counts the scored questions, and
        ' StandardCount sums their correct-answer percentages. The header row finally shows
        ' StandardCount / QuestionCount.
        Dim QuestionCount As Double
        Dim StandardCount As Double
        Dim CurStandardsNodes As Xml.XmlElement
        Dim CurStandardNode As Xml.XmlElement
        Dim CurQuestionNode As Xml.XmlElement
        Dim CurAnswersNode As Xml.XmlElement
        Dim CurAnswerNode As Xml.XmlElement
        Dim CNode As Xml.XmlElement
        Dim ShortQName As String
        Dim NeedsReset As Boolean
        ' Holds the tally per answer slot for the current question. It is indexed by an answer
        ' digit from a response, by the number of matched positions for H questions, or by 0
        ' (correct) and 1 (other) for F questions. It is redimensioned without Preserve for each
        ' scored question, which also clears it.
        Dim NumAnswers() As Integer
        Dim CorrectAnswer As Boolean
        Dim zerobased As Boolean
        Dim TotalNumRespondents As Integer
        ' Holds the sum of the weights counted for the current question. Every percentage in that
        ' question's table divides by this value, and it is printed in the totals row.
        Dim CurQuestStandCount As Integer
        Dim QuestionsNode As Xml.XmlElement
        Dim KeyWords As String
        Dim KeyWordArray() As String
        Dim NextText As String
        Dim Answer As String
        Dim NumLines As Integer
        Dim StandardsBuild As New ArrayList
        Dim lCount As Integer
        Dim lCount2 As Integer
        Dim CurCheck As String
        Dim CurQNameHold As String
        Dim BuiltCount As Integer
        Dim ShortStandardName As String
        Dim Questions As New ArrayList
        Dim MultiString, PartialString As String
        Dim SSheet As String
        Dim k As Integer
        Dim j As Integer
        Dim index As Integer
        Dim CurQuestionCount As Integer
        Dim rowcount As Integer
        Dim PresentedResponseNode As Xml.XmlElement
        Dim locindex As Integer
        Dim uuindex As Integer
        ' loc is handed to FillPartInfo together with the session document. After that, its
        ' participant data is read only to find a respondent's vote weight from the response
        ' location and the entry position.
        Dim loc As ParticipantList
        Dim weight As Integer
        Dim tisNumeric As Boolean
        Dim tmrange As Excel.Range
        Dim tmval As Object
        Dim OneSheetExcelReportGood As Boolean

        ' Holds an answer slot index. For ordinary questions it is the starting slot, 0 or 1
        ' depending on zerobased. For fill-in-the-blank questions it is the loop variable over
        ' their two table rows.
        Dim IncorrectStart As Integer

        Dim openForm As Integer
        Dim firstForm As Integer

        ' Holds one entry per position of a response list, taken from the text after the last
        ' comma of a response element. Despite the name, it holds every entry, whether correct or
        ' not.
        Dim IncorrectResponses() As String

        i = 0
        StandardsFound = False
        ' The wait cursor is set back to the default on each of the three exits: load failure,
        ' cancel and normal end.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Open the session document
        Try
            ' The session file must sit directly inside Path. On any load failure the exception
            ' text is shown, the Excel instance started above is quit and released, and the method
            ' returns before any workbook exists.
            SessionDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            xlApp = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End Try

        ' Every later workbook call goes through ActiveWorkbook, so this new workbook must stay
        ' the active one while the report is built.
        xlApp.Workbooks.Add()

        'Get the active sheet
        ShortStandardName = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT.Item("OAllName"))

        ' Only the first three sheets are touched. The first is renamed to the shortened report
        ' name and becomes the report sheet, and the second and third are hidden. Each sheet is
        ' addressed by the name read from it in the same step, and any further default sheets stay
        ' visible.
        For Row = 1 To xlApp.ActiveWorkbook.Sheets.Count
            If Row = 1 Then
                SSheet = xlApp.ActiveWorkbook.Sheets.Item(Row).name
                xlApp.ActiveWorkbook.Sheets.Item(SSheet).Name = ShortStandardName
            ElseIf Row = 2 Then
                MultiString = xlApp.ActiveWorkbook.Sheets.Item(Row).name
                xlApp.ActiveWorkbook.Sheets.Item(MultiString).Visible = False
            ElseIf Row = 3 Then
                PartialString = xlApp.ActiveWorkbook.Sheets.Item(Row).name
                xlApp.ActiveWorkbook.Sheets.Item(PartialString).Visible = False
            End If
        Next
        'Hide the other two sheets
        ThisSheet = xlApp.ActiveWorkbook.Sheets.Item(ShortStandardName)
        ' -4131 is Excel's left-alignment constant. The values -4108 (centre), -4152 (right) and
        ' -4107 (bottom) are used the same way below. Border indices 7, 8, 9 and 10 are the left,
        ' top, bottom and right edges.
        ThisSheet.Cells.HorizontalAlignment = -4131
        SetExcelFontFormat(ThisSheet)
        'Make and format the title cell
        ThisRange = ThisSheet.Range("A1:I1")
        ' Rows 1, 3 and 4 hold the title, the session name and the creation time, each merged
        ' across columns A to I. Report content starts at row 6.
        With ThisRange
            .HorizontalAlignment = -4108
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("OAllTitle")
            .Font.Bold = True
        End With

        ThisRange = ThisSheet.Range("A3:I3")
        With ThisRange
            .HorizontalAlignment = -4131
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With
        'Make and format the subtitle cell

        ThisRange = ThisSheet.Range("A4:I4")
        With ThisRange
            .HorizontalAlignment = -4131
            .Merge()
            ' The creation stamp uses the short date and time formats of the current culture at
            ' the moment the report is built.
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString() & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With
        'Make and format the last print date
        Row = 6
        ' The participant data must be filled before the response loop, because the weighting
        ' there reads loc's HasParticipants, LocIndex, Location and HeaderNameHash.
        FillPartInfo(loc, SessionDoc)
        CurStandardsNodes = SessionDoc.DocumentElement.SelectSingleNode("standards")

        If Not CurStandardsNodes Is Nothing Then
            For Each CurStandardNode In CurStandardsNodes.ChildNodes
                'Look through each qualifying standard...
                If Not StandardsBuild.Contains(CurStandardNode.InnerText) Then
                    StandardsBuild.Add(CurStandardNode.InnerText)
                    StandardsFound = True
                End If
            Next
        End If

        ' From here on, CurStandardsNodes holds the questions element rather than a standards
        ' list. The section loop below iterates its children as questions and reads its count
        ' attribute for the progress bar.
        CurStandardsNodes = SessionDoc.DocumentElement.SelectSingleNode("questions")
        StandardsFound = False

        If Not CurStandardsNodes Is Nothing Then
            ' Collects each distinct, non-empty standard text attached to any question, in
            ' first-seen order, and this list drives one report section per entry. For example, a
            ' first question tagged S1 and a second tagged S2 and S1 give the sections S1 and then
            ' S2. The duplicate S1 is ignored.
            For Each CurQuestionNode In CurStandardsNodes.ChildNodes
                CNode = CurQuestionNode.SelectSingleNode("standards")

                If Not CNode Is Nothing Then
                    For Each CurStandardNode In CNode.ChildNodes
                        If Not CurStandardNode.InnerText Is Nothing Then
                            If CurStandardNode.InnerText <> "" Then
                                If Not Questions.Contains(CurStandardNode.InnerText) Then
                                    Questions.Add(CurStandardNode.InnerText)
                                    i = i + 1
                                    StandardsFound = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        'Build all of the standards to qualify for the report.
        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0

        Dim t As Integer
        t = 0

        ' Sections are built only when at least one question carries a non-empty standard and the
        ' questions element exists. Otherwise only the NoStds message is written.
        If StandardsFound And Not CurStandardsNodes Is Nothing Then
            'If it found any qualifying standards...
            'Run through the built array of standards
            For i = 0 To (Questions.Count - 1)
                ' The counters and the question number t restart for each standard, so numbering
                ' starts at 1 in every section. A question tagged with two standards is written in
                ' full in both sections.
                QuestionCount = 0
                StandardCount = 0
                t = 0
                'Set a few variables
                ThisRange = ThisSheet.Range("A" & Row & ":I" & Row)

                ' lCount remembers the header row so that, once all questions are written, the
                ' same row can be overwritten with the standard's average. lCount2 equals it, so
                ' that range stays a single row from A to I.
                lCount = Row

                lCount2 = Row
                With ThisRange
                    .HorizontalAlignment = -4131
                    .Merge()
                    .FormulaR1C1 = Questions(i)
                    .Font.Bold = True
                    .Borders(9).LineStyle = 1
                    .Borders(10).LineStyle = 1
                    .Borders(7).LineStyle = 1
                    .Borders(8).LineStyle = 1
                    .Interior.ColorIndex = 24
                End With
                Row = Row + 2
                'Put in their own standard bar
                NumQuestions = Val(CurStandardsNodes.GetAttribute("count"))
                ' The maximum comes from the questions element's count attribute, and Val of a
                ' missing attribute gives 0. The same maximum is set again for every standard
                ' while t restarts at 0.
                m_frmMain.PBar.Maximum = (NumQuestions)
                'Set the progress bar value to the question count.
                System.Windows.Forms.Application.DoEvents()
                'Pause the function for a second to let it process
                If m_bCancelReport Then
                    'If the user has told it to stop the function...
                    m_bCancelReport = False
                    'Reset the variables

                    'Close and QUIT the workbook with VIGOR
                    xlApp.ActiveWorkbook.Close(SaveChanges:=False)
                    ' The cancel flag has been reset so the next report starts uncancelled, and
                    ' the workbook has been closed unsaved. Nothing is written even when Bundled
                    ' is set. The flag is checked once per standard, right after the message pump
                    ' above lets a cancel click through, so cancelling takes effect at the next
                    ' section boundary.
                    xlApp.Quit()
                    'Reset the progress bar
                    m_frmMain.PBar.Value = 0
                    m_frmMain.PBar.Visible = False
                    'Release the com objects
                    ReleaseCOMObjects(ThisRange)
                    ReleaseCOMObjects(ThisSheet)
                    ReleaseCOMObjects(xlApp)
                    'Release any extra com objects
                    ThisRange = Nothing
                    ThisSheet = Nothing
                    xlApp = Nothing
                    CurStandardsNodes = Nothing
                    CurAnswersNode = Nothing
                    CurQuestionNode = Nothing
                    CNode = Nothing
                    SessionDoc = Nothing
                    GC.Collect()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                    'Exit the function
                End If

                ' Every question in the session is visited for every standard. Only those whose
                ' standards list holds a text equal to the current standard are written into this
                ' section.
                For Each CurQuestionNode In CurStandardsNodes.ChildNodes
                    'Look through each qualifying question...

                    'Legacy support
                    If CurQuestionNode.HasAttribute("zerobased") = True Then
                        ' A non-empty zerobased attribute is converted with CType, so it must read
                        ' as a Boolean such as True or False. A missing or empty attribute means
                        ' one-based answers. That choice later decides whether answer tables start
                        ' reading counts at slot 0 or at slot 1.
                        If CurQuestionNode.GetAttribute("zerobased") <> "" Then
                            zerobased = CType(CurQuestionNode.GetAttribute("zerobased"), Boolean)
                        Else
                            zerobased = False
                        End If
                    Else
                        zerobased = False
                    End If

                    ' For fill-in-the-blank questions, the keywords element must exist. The
                    ' accepted keywords are the text after its last comma, split on semicolons.
                    ' For example, x,red;Red gives KeyWords red;Red and two keywords. With no
                    ' comma the whole text is used, because LastIndexOf returns -1 and adding 1
                    ' gives position 0.
                    If CurQuestionNode.GetAttribute("type") = "F" Then
                        Dim KeyWordsNode As Xml.XmlElement
                        KeyWordsNode = CType(CurQuestionNode.SelectSingleNode("keywords"), Xml.XmlElement)
                        KeyWords = KeyWordsNode.InnerText.Substring(KeyWordsNode.InnerText.LastIndexOf(",") + 1)
                        KeyWordArray = KeyWords.Split(";")
                    End If

                    ' t can pass the maximum, for example when the count attribute is missing. Any
                    ' exception raised while setting the value is ignored so the report carries
                    ' on.
                    Try
                        m_frmMain.PBar.Value = (t)
                    Catch
                        'Increase the progress bar value.
                    End Try

                    ' StandardsFound is reused here to mean that the current question carries the
                    ' current standard. The first equal entry ends the search.
                    StandardsFound = False
                    CNode = CurQuestionNode.SelectSingleNode("standards")
                    If Not CNode Is Nothing Then
                        For Each CurStandardNode In CNode.ChildNodes
                            If CurStandardNode.InnerText = Questions(i) Then
                                StandardsFound = True
                                Exit For
                            End If
                        Next
                    End If
                    'For each question, check if it contains the active standard.
                    System.Windows.Forms.Application.DoEvents()
                    'Wait just a little bit for processing
                    If StandardsFound Then
                        'If it does...

                        CurQuestStandCount = 0

                        ShortQName = Replace(CurQuestionNode.SelectSingleNode("text").InnerText, vbVerticalTab, "")

                        ' E and M questions are printed as titles only, with no tally, and do not
                        ' count toward the standard's average. A question with an empty or missing
                        ' type prints nothing but still uses up a number, because t is increased
                        ' after this Select. Every other type is scored.
                        Select Case CType(CurQuestionNode.GetAttribute("type"), String)
                            Case "E", "M"
                                'If it's an essay question...

                                Select Case Trim(CType(CurQuestionNode.GetAttribute("type"), String))
                                    'Set the question name
                                    Case "E"
                                        ShortQName = ShortQName & " " & LanguageInitialization.DISPLAYTEXT.Item("Essay")
                                    Case "M"
                                        ShortQName = ShortQName & " " & LanguageInitialization.DISPLAYTEXT.Item("Moment")
                                End Select
                                ' Long titles get extra merged rows, one for every 90 characters,
                                ' using CInt rounding. A 200-character title gives CInt(2.22) = 2,
                                ' so rows Row to Row+2 are merged and Row moves down 2 before the
                                ' usual gap. CInt rounds halves to even, so 135 characters (1.5)
                                ' also gives 2.
                                If Len(ShortQName) > (90) Then
                                    NumLines = CInt(Len(ShortQName) / 90)

                                    ThisRange = ThisSheet.Range("B" & Row & ":I" & Row + NumLines)
                                    Row = Row + NumLines

                                Else
                                    ThisRange = ThisSheet.Range("B" & Row & ":I" & Row)
                                    'Set the range
                                End If

                                With ThisRange
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                    .VerticalAlignment = -4107
                                    .Font.Bold = True
                                    .WrapText = True
                                    ' Setting MergeCells to False first unmerges any earlier merge
                                    ' in the range before the new merge is applied.
                                    .MergeCells = False
                                    .Merge()
                                    .FormulaR1C1 = t + 1 & ".)  " & ShortQName
                                    'Set all of the formatting and add the name
                                End With
                                Row = Row + 2
                            Case ""
                            Case Else
                                ' QuestionCount is increased only for scored questions and becomes
                                ' the divisor of the standard's average.
                                QuestionCount = QuestionCount + 1

                                ' The answers element is read for every scored type. F questions
                                ' get two slots: 0 for keyword matches and 1 for everything else.
                                ' Other types get slots 0 to N, where N is the answers count
                                ' attribute, so both zero-based and one-based answer digits fit.
                                ' For example, N = 4 allows digits 0 through 4.
                                CurAnswersNode = CType(CurQuestionNode.SelectSingleNode("answers"), Xml.XmlElement)

                                'Otherwise tell it how many answers the question has.  For instance, keep in mind
                                'that a True/False question will only have 2 answers.

                                '  Note that this is not the number of answers which are selectable,
                                '  but the total number of possible answers

                                If CType(CurQuestionNode.GetAttribute("type"), String) = "F" Then
                                    ShortQName = ShortQName & " " & LanguageInitialization.DISPLAYTEXT.Item("FillBlank")
                                    ReDim NumAnswers(1)
                                Else
                                    ReDim NumAnswers(Val(CurAnswersNode.GetAttribute("count")))
                                End If

                                ' The responses element must exist. Only child elements named
                                ' response are tallied. When a participant list exists, the
                                ' location attribute (with CR and LF removed) is looked up in
                                ' loc.LocIndex. A location not found there gives -1, and that
                                ' whole response is skipped.
                                For Each CNode In CurQuestionNode.SelectSingleNode("responses")
                                    If CNode.Name = "response" Then
                                        If loc.HasParticipants Then
                                            locindex = Array.IndexOf(loc.LocIndex, CType(CNode.GetAttribute("location").Replace(vbCrLf, "").Replace(Chr(13), "").Replace(Chr(10), ""), String))
                                        End If

                                        Dim SRHold As String
                                        ' The entries are the text after the last comma, split on
                                        ' semicolons, and position j is used as the unit index. j
                                        ' stops at UBound - 1, so the final entry is never read.
                                        ' For example, q,2;13;-; gives the entries 2, 13, - and an
                                        ' empty one, and j runs from 0 to 2.
                                        SRHold = CNode.InnerText.Substring(CNode.InnerText.LastIndexOf(",") + 1)
                                        IncorrectResponses = Split(SRHold, ";", -1)
                                        If locindex <> -1 Then
                                            For j = 0 To UBound(IncorrectResponses) - 1
                                                ' Entries for non-F types are tallied only when they
                                                ' are numeric, so - and empty entries are skipped. F
                                                ' entries always reach the type switch, where - is
                                                ' ignored.
                                                If IsNumeric(IncorrectResponses(j)) = True Or CType(CurQuestionNode.GetAttribute("type"), String) = "F" Then
                                                    ' The weight defaults to 1. The participant's field
                                                    ' is used only when both the location and the unit
                                                    ' position j are found and the headers include the
                                                    ' localized VoteWeight column. Val gives 0 for blank
                                                    ' or non-numeric text, and 0 becomes 1. Assigning
                                                    ' Val's Double to the Integer weight rounds halves
                                                    ' to even, so 2.5 becomes 2 and 3.5 becomes 4.
                                                    If loc.HasParticipants And Not locindex = -1 Then
                                                        uuindex = Array.IndexOf(loc.Location(locindex).UnitIDIndex, j)
                                                        If Not uuindex = -1 Then
                                                            If Not (loc.HeaderNameHash.ContainsKey(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight"))) Then
                                                                weight = 1
                                                            Else
                                                                weight = Val(loc.Location(locindex).Participant(uuindex).Pfields(CInt(loc.HeaderNameHash(LanguageInitialization.DISPLAYTEXT.Item("VoteWeight")))))
                                                                If weight = 0 Then
                                                                    weight = 1
                                                                End If
                                                            End If
                                                        Else
                                                            weight = 1
                                                        End If
                                                    Else
                                                        weight = 1
                                                    End If

                                                    Select Case CType(CurQuestionNode.GetAttribute("type"), String)
                                                        Case "F"
                                                            ' An entry matched through CheckKeywords adds its
                                                            ' weight to slot 0. Any other entry except - adds to
                                                            ' slot 1. Both add to the total, while - entries
                                                            ' change nothing, so they do not lower the
                                                            ' percentage. For example, matches with weights 2
                                                            ' and 1 plus one miss give slot 0 = 3, slot 1 = 1
                                                            ' and a total of 4, shown as 75% and 25%.
                                                            If j < UBound(IncorrectResponses) Then
                                                                'Find out whether the response matches the keywords
                                                                If Not (IncorrectResponses(j) = "-") AndAlso CheckKeywords(KeyWordArray, IncorrectResponses(j)) = True Then
                                                                    CorrectAnswer = True
                                                                Else
                                                                    CorrectAnswer = False
                                                                End If

                                                                If Not (IncorrectResponses(j) = "-") Then
                                                                    If CorrectAnswer = True Then
                                                                        NumAnswers(0) += weight
                                                                    Else
                                                                        NumAnswers(1) += weight
                                                                    End If
                                                                    CurQuestStandCount = CurQuestStandCount + weight
                                                                End If
                                                            End If

                                                        Case "H"
                                                            ' The keywords text, split on semicolons, gives one
                                                            ' expected digit per position. Each response digit
                                                            ' equal to the keyword at the same position adds 1
                                                            ' to total. NumAnswers(total) and the question total
                                                            ' then each gain 1, not the weight. For example,
                                                            ' keywords 1;3;2 with response 132 give total 3, and
                                                            ' 123 gives total 1. A response must be no longer
                                                            ' than the keyword list, and the answers count must
                                                            ' reach the number of positions.
                                                            Dim sKey() As String

                                                            sKey = Split(CurQuestionNode.SelectSingleNode("keywords").InnerText, ";", -1)

                                                            Dim total As Integer
                                                            total = 0
                                                            For index = 1 To Len(IncorrectResponses(j))
                                                                If IsNumeric(IncorrectResponses(j)) Then
                                                                    'if it's numeric
                                                                    If sKey(index - 1) = Mid(IncorrectResponses(j), index, 1) Then
                                                                        'match by position
                                                                        total += 1
                                                                    End If
                                                                End If

                                                            Next


                                                            If IsNumeric(IncorrectResponses(j)) Then
                                                                NumAnswers(total) = NumAnswers(total) + 1
                                                                CurQuestStandCount = CurQuestStandCount + 1
                                                            End If
                                                        Case Else


                                                            ' Each character of the entry is an answer digit and
                                                            ' adds the weight to that digit's slot and to the
                                                            ' total. An entry such as 13 adds to slots 1 and 3
                                                            ' and counts twice in the total, so the percentages
                                                            ' are shares of selections rather than of
                                                            ' respondents. Every digit must lie between 0 and
                                                            ' the answers count.
                                                            For index = 1 To Len(IncorrectResponses(j))
                                                                If (Not (IncorrectResponses(j) = "-")) Then
                                                                    NumAnswers(CInt(Val(Mid(IncorrectResponses(j), index, 1)))) = NumAnswers(CInt(Val(Mid(IncorrectResponses(j), index, 1)))) + weight
                                                                    'for MR the number of answers is the number of responses
                                                                    CurQuestStandCount = CurQuestStandCount + weight
                                                                End If
                                                            Next
                                                            'The question is multiple choice, multiply choice, multiple true false or likert scale question.
                                                    End Select
                                                End If
                                                ' When the upper bound is above 9 (ten or more
                                                ' answers), slot 10 is overwritten with slot 0's
                                                ' count after every entry, so those two slots always
                                                ' show the same number.
                                                If UBound(NumAnswers) > 9 Then
                                                    NumAnswers(10) = NumAnswers(0)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                ' This title uses the same layout as E and M questions, followed
                                ' by the table heading rows in columns H and I.
                                If Len(ShortQName) > (90) Then
                                    NumLines = CInt(Len(ShortQName) / 90)

                                    ThisRange = ThisSheet.Range("B" & Row & ":I" & Row + NumLines)
                                    Row = Row + NumLines

                                Else
                                    ThisRange = ThisSheet.Range("B" & Row & ":I" & Row)
                                    'Set the range
                                End If

                                With ThisRange
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                    .VerticalAlignment = -4107
                                    .Font.Bold = True
                                    .WrapText = True
                                    .MergeCells = False
                                    .Merge()
                                    .FormulaR1C1 = t + 1 & ".)  " & ShortQName
                                    'Set all of the formatting and add the name
                                End With

                                Row = Row + 1

                                ThisRange = ThisSheet.Range("H" & Row & ":I" & Row)
                                With ThisRange
                                    .HorizontalAlignment = -4108
                                    .VerticalAlignment = -4107
                                    .Merge()
                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Resps")

                                    .Font.Bold = True
                                    .Borders(7).LineStyle = 1
                                    .Borders(10).LineStyle = 1
                                    .Borders(8).LineStyle = 1
                                End With
                                'Set the formatting for the response table
                                Row = Row + 1
                                ThisRange = ThisSheet.Range("H" & Row & ":H" & Row)
                                With ThisRange
                                    .HorizontalAlignment = -4108
                                    .FormulaR1C1 = "(" & LanguageInitialization.DISPLAYTEXT.Item("Perc") & ")"

                                    .Font.Bold = True
                                    .Borders(7).LineStyle = 1
                                    .Borders(9).LineStyle = 1
                                End With
                                ThisRange = ThisSheet.Range("I" & Row & ":I" & Row)
                                With ThisRange
                                    .HorizontalAlignment = -4108
                                    .FormulaR1C1 = "(" & LanguageInitialization.DISPLAYTEXT.Item("Cnt") & ")"

                                    .Font.Bold = True
                                    .Borders(9).LineStyle = 1
                                    .Borders(10).LineStyle = 1
                                End With

                                Row = Row + 1

                                ' For ordinary questions the answer table starts reading tallies
                                ' at slot 0 when zero-based and at slot 1 otherwise, then moves
                                ' one slot per answer element. F tables overwrite this with their
                                ' own loop from 0 to 1, and H tables do not use it.
                                If zerobased = True Then
                                    IncorrectStart = 0
                                Else
                                    IncorrectStart = 1
                                End If

                                Select Case CType(CurQuestionNode.GetAttribute("type"), String)
                                    Case "F"
                                        ' F tables have two rows. Slot 0 shows the keywords,
                                        ' highlighted, with the matching count and percentage.
                                        ' Slot 1 shows the count of all other responses. Both rows
                                        ' size their height from the length of KeyWords at 60
                                        ' characters per extra row, and only slot 0's percentage
                                        ' is added to StandardCount.
                                        For IncorrectStart = 0 To UBound(NumAnswers)
                                            'Add a space for every one of the possible answers
                                            'Set the string

                                            If Len(KeyWords) > (60) Then
                                                'Is the length of the answer longer than the cell?
                                                NumLines = CInt(Len(KeyWords) / 60)
                                                For rowcount = Row To Row + NumLines
                                                    ThisRange = ThisSheet.Range("H" & rowcount & ":H" & rowcount)
                                                    With ThisRange
                                                        .Borders(10).LineStyle = 1
                                                        .Borders(7).LineStyle = 1
                                                    End With
                                                    ThisRange = ThisSheet.Range("I" & rowcount & ":I" & rowcount)
                                                    With ThisRange
                                                        .Borders(10).LineStyle = 1
                                                    End With
                                                    'Format the boxes
                                                Next
                                                'Merge the correct cells.
                                                ThisRange = ThisSheet.Range("B" & Row & ":F" & Row + NumLines)
                                                Row = Row + NumLines
                                            Else
                                                ThisRange = ThisSheet.Range("B" & Row & ":F" & Row)
                                                'Merge the cells
                                            End If

                                            With ThisRange
                                                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If IncorrectStart = 0 Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("KeyWds") & ": " & KeyWords
                                                Else
                                                    .Font.Color = 4
                                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("RespOther") & ": "
                                                End If
                                            End With
                                            ThisRange = ThisSheet.Range("I" & Row & ":I" & Row)
                                            With ThisRange
                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(10).LineStyle = 1
                                                If IncorrectStart = 0 Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                    .FormulaR1C1 = NumAnswers(IncorrectStart)
                                                Else
                                                    .Font.Color = 4
                                                    .FormulaR1C1 = NumAnswers(IncorrectStart)
                                                End If

                                            End With
                                            ThisRange = ThisSheet.Range("H" & Row & ":H" & Row)
                                            With ThisRange
                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(7).LineStyle = 1
                                                .Borders(10).LineStyle = 1
                                                If IncorrectStart = 0 Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                    ' The percentages divide by the weighted total and
                                                    ' are rounded to two places for display.
                                                    ' StandardCount receives the unrounded value here,
                                                    ' unlike the rounded sums used for H and ordinary
                                                    ' questions.
                                                    StandardCount = StandardCount + NumAnswers(IncorrectStart) / CurQuestStandCount * 100
                                                    .FormulaR1C1 = Math.Round((NumAnswers(IncorrectStart) / CurQuestStandCount) * 100, 2) & "%"
                                                Else
                                                    .FormulaR1C1 = Math.Round((NumAnswers(IncorrectStart) / CurQuestStandCount) * 100, 2) & "%"
                                                End If
                                            End With
                                            Row = Row + 1
                                        Next
                                    Case "H"
                                        Dim linked As Integer
                                        ' Rows run from the full match count down to 0, each
                                        ' labelled k/N where N is the answers count, and the
                                        ' full-match row is highlighted. Only the full-match
                                        ' percentage is added to StandardCount. For example, if 2
                                        ' of 4 responses match every position, 50 is added.
                                        For linked = UBound(NumAnswers) To 0 Step -1
                                            ThisRange = ThisSheet.Range("B" & Row & ":F" & Row)
                                            With ThisRange
                                                .HorizontalAlignment = -4131
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If linked = UBound(NumAnswers) Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                ' Text format keeps a label such as 2/3 from being
                                                ' read by Excel as a date or a number.
                                                .Cells.NumberFormat = "@"
                                                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("ResQuesMatched") & " " & linked & "/" & UBound(NumAnswers)
                                            End With
                                            ThisRange = ThisSheet.Range("I" & Row & ":I" & Row)
                                            With ThisRange
                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(10).LineStyle = 1
                                                If linked = UBound(NumAnswers) Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                .FormulaR1C1 = NumAnswers(linked)
                                            End With
                                            ThisRange = ThisSheet.Range("H" & Row & ":H" & Row)
                                            With ThisRange
                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(7).LineStyle = 1
                                                .Borders(10).LineStyle = 1
                                                If linked = UBound(NumAnswers) Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                .FormulaR1C1 = Math.Round((NumAnswers(linked) / CurQuestStandCount) * 100, 2) & "%"
                                            End With
                                            Row = Row + 1
                                        Next

                                        StandardCount = Math.Round(StandardCount + (NumAnswers(UBound(NumAnswers)) / CurQuestStandCount) * 100, 2)

                                    Case Else
                                        ' The count for each answer element, in document order,
                                        ' comes from slot IncorrectStart, which advances by one
                                        ' per element. So the first answer reads slot 1 in a
                                        ' one-based question and slot 0 in a zero-based one. An
                                        ' answer is correct when its value attribute is numeric or
                                        ' equals CORRECT in any letter case. Every correct answer
                                        ' adds its percentage, so two correct answers both
                                        ' contribute.
                                        For Each CurAnswerNode In CurAnswersNode
                                            Answer = CurAnswerNode.SelectSingleNode("text").InnerText

                                            If IsNumeric(CurAnswerNode.GetAttribute("value")) = True Or CurAnswerNode.GetAttribute("value").ToUpper = "CORRECT" Then
                                                CorrectAnswer = True
                                            Else
                                                CorrectAnswer = False
                                            End If

                                            If Len(Answer) > (60) Then
                                                'Is the length of the answer longer than the cell?
                                                NumLines = CInt(Len(Answer) / 60)
                                                'If so, modify the required number of lines for the answer.
                                                For rowcount = Row To Row + NumLines
                                                    'Sets the lower bound of the border to be merged to the 
                                                    '  original row of this response
                                                    '  Adds however many lines to the row for each line added

                                                    'If the cells were merged, it would merge vertically

                                                    'Set the range for the border 
                                                    ThisRange = ThisSheet.Range("H" & rowcount & ":H" & rowcount)
                                                    'Give the bottom border a style
                                                    With ThisRange
                                                        .Borders(10).LineStyle = 1
                                                        .Borders(7).LineStyle = 1
                                                    End With
                                                    'Format the Right border of the number of answers
                                                    ThisRange = ThisSheet.Range("I" & rowcount & ":I" & rowcount)
                                                    With ThisRange
                                                        .Borders(10).LineStyle = 1
                                                    End With
                                                Next
                                                'Set the format of the answer cell itself
                                                'Merge all cells from the original row down through the number of lines
                                                'above the top row
                                                ThisRange = ThisSheet.Range("B" & Row & ":F" & Row + NumLines)
                                                Row = Row + NumLines
                                                'Set the row to note that is is below the question's lines
                                            Else
                                                ThisRange = ThisSheet.Range("B" & Row & ":F" & Row)
                                                'Set the answer cell's range
                                            End If

                                            With ThisRange
                                                .HorizontalAlignment = -4131
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                'Merge the cells and align everything the correct way
                                                If CorrectAnswer Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                End If
                                                ' Text format keeps answer text that looks numeric
                                                ' or like a date exactly as written.
                                                .Cells.NumberFormat = "@"
                                                .FormulaR1C1 = Answer
                                                'Add the name of the answer
                                            End With

                                            'Format the number of students who selected the answer
                                            ThisRange = ThisSheet.Range("I" & Row & ":I" & Row)
                                            With ThisRange
                                                'Set the cell to have a right border, and that the formatting 
                                                '  should be vertical
                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(10).LineStyle = 1
                                                If CorrectAnswer Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                End If
                                                .FormulaR1C1 = NumAnswers(IncorrectStart)
                                            End With

                                            'Format the percentage of the number of students who selected the answer
                                            ThisRange = ThisSheet.Range("H" & Row & ":H" & Row)
                                            With ThisRange
                                                'Set the cell to have a bottom border and an auto-format

                                                .HorizontalAlignment = -4152
                                                .VerticalAlignment = -4107
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Borders(7).LineStyle = 1
                                                .Borders(10).LineStyle = 1
                                                If CorrectAnswer Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                    ' StandardCount is rounded to two places after each
                                                    ' addition here, whereas F questions add unrounded
                                                    ' values.
                                                    StandardCount = Math.Round(StandardCount + NumAnswers(IncorrectStart) / CurQuestStandCount * 100, 2)
                                                    .FormulaR1C1 = Math.Round((NumAnswers(IncorrectStart) / CurQuestStandCount) * 100, 2) & "%"
                                                Else
                                                    .FormulaR1C1 = Math.Round((NumAnswers(IncorrectStart) / CurQuestStandCount) * 100, 2) & "%"
                                                End If
                                            End With
                                            Row = Row + 1
                                            IncorrectStart = IncorrectStart + 1
                                        Next
                                End Select

                                'Total formatting for the total number of respondents
                                ThisRange = ThisSheet.Range("G" & Row & ":G" & Row)
                                With ThisRange
                                    .HorizontalAlignment = -4108
                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("Tots")

                                    .Borders(7).LineStyle = 1
                                    .Borders(8).LineStyle = 1
                                    .Borders(9).LineStyle = 1
                                    .Borders(10).LineStyle = 1
                                    .Font.Bold = True
                                End With
                                ThisRange = ThisSheet.Range("I" & Row & ":I" & Row)
                                With ThisRange
                                    .HorizontalAlignment = -4152
                                    .VerticalAlignment = -4107
                                    .MergeCells = False
                                    .WrapText = True
                                    .Merge()
                                    .Borders(7).LineStyle = 1
                                    .Borders(8).LineStyle = 1

                                    .Borders(9).LineStyle = 1
                                    .Borders(10).LineStyle = 1

                                    .FormulaR1C1 = CurQuestStandCount
                                End With

                                ThisRange = ThisSheet.Range("H" & Row & ":H" & Row)

                                With ThisRange
                                    .HorizontalAlignment = -4152
                                    .VerticalAlignment = -4107
                                    .MergeCells = False
                                    .WrapText = True
                                    .Merge()

                                    .Borders(7).LineStyle = 1
                                    .Borders(8).LineStyle = 1
                                    .Borders(9).LineStyle = 1
                                    .Borders(10).LineStyle = 1
                                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("100%")

                                End With

                                Row = Row + 3
                        End Select
                        ' t is the question's number within the section and also the progress bar
                        ' value. It advances for every question that carries the standard,
                        ' including E, M and untyped ones.
                        t = t + 1
                    End If
                Next

                'Add them together and add the percentage to the file

                ThisRange = ThisSheet.Range("A" & lCount & ":I" & lCount2)
                ' Overwrites the section's header row with the standard name and its average
                ' correct percentage, StandardCount / QuestionCount. For example, questions at 70%
                ' and 50% give 120 / 2 = 60, written as the name followed by = 60%. With no scored
                ' questions the localized 0% text is written instead, and any exception while
                ' building the text falls back to the same.
                With ThisRange
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .Merge()
                    Try
                        If QuestionCount = 0 Then
                            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("0%")
                        Else
                            .FormulaR1C1 = Questions.Item(i) & " = " & Math.Round((StandardCount / QuestionCount), 2) & "%"
                        End If
                    Catch
                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("0%")
                    End Try
                    .Font.Bold = True
                End With
            Next
            OneSheetExcelReportGood = False
        Else
            ' With no question standards, only the NoStds message is written, in row 7. The
            ' footer, window and save-or-show steps below still run.
            ThisRange = ThisSheet.Range("A7:I7")
            With ThisRange
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT.Item("NoStds")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If
        'If there's no standards found, it doesn't make a real report, so tell them so

        Try
            ' &P and &N are Excel footer codes for the current page and the total number of pages.
            ' A failure while setting the footer is ignored so the report still completes.
            ThisSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch excp As Exception
            'No reason to do anything at all
        End Try

        '******************************************************************************
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT.Item("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT.Item("OAllName"))
        ' Gridlines are hidden in the active window, so only the drawn borders frame the tables.
        xlApp.ActiveWindow.DisplayGridlines = False
        'Show the workbook to the user.
        If Bundled = True Then
            ' A bundled report is saved as an .xls named by the bundle number in the Bundle folder
            ' under USERAPPDATA, then closed, and Excel is quit. Otherwise Excel is made visible
            ' and left running with the workbook for the user.
            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()
        Else
            xlApp.Visible = True
        End If

        ' The progress bar is reset and hidden here on normal completion, just as on the cancel
        ' path.
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        'Reset the progress bar and release the COM objects

        ReleaseCOMObjects(ThisRange)
        ' The COM references are handed to ReleaseCOMObjects and cleared, then a garbage
        ' collection is forced so any remaining runtime callable wrappers can be finalized. For a
        ' visible report, this drops only the program's references, and the Excel window stays
        ' open.
        ReleaseCOMObjects(ThisSheet)
        ReleaseCOMObjects(xlApp)

        'Release any other COM object
        ThisRange = Nothing
        ThisSheet = Nothing
        xlApp = Nothing
        CurStandardsNodes = Nothing
        CurAnswersNode = Nothing
        CurQuestionNode = Nothing
        CNode = Nothing
        SessionDoc = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub
End Module
