Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Reads TPSession.xml from Path and writes one block per question: a title row, a header row
    ''' of answer labels plus a total, then one count row per demographic group. Correct-answer
    ''' columns are highlighted.
    ''' </summary>
    Public Sub ExcelCrosstab(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        '-------------------------------------------------------------------------------------
        '	SUB:	ExcelCrosstab
        '
        '	PARAMS:	Path - the TEMP directory path
        '
        '	PURPOSE:This sub is used to create a crosstab grid report and
        '           automate the insertion of information into an excel 
        '           spreadsheet.
        '
        ' MODIFIED:	Sept 2006 - Updated to the new language code and Schema
        '                       (1.2) 
        '          Aug 2006     - Updated for the new schema and language
        '          July 2005    - Fixed problems with Excel constants
        '          June 2005    - Made compatible with excel 2000
        '          Apr 2005     - Made crosstab scoring friendly
        '          11/15/04     - Removed responses related to NotGrandA for HP
        '          11/3/04      - Added student numbers to the report
        '          10/6/04      - Fixed a bug with correct answer matching
        '          7/22/04      - Added a default direction cell to the spreadheet
        '                         so on orientation errors it displays portrait	
        '          4/09/04      - Added the title information
        '		   3/15/04		- Added a loaded flag for custom properties added
        '						  error handling to the header creation
        '						  updated the rowsercfe variable for safety
        '		   3/11/04		- fixed a problem oriented arounf groups and 
        '		                  cumulative and individual results
        '		   2/29/03		- fixed a bug around orientation setting
        '						  landscape needed to be set, given static values
        '						  in different versions of excel this method will
        '						  not work.
        '		   2/5/04		- added ability to generate the report.
        '                         fixed minor bugs with bubbleing sort.
        '						- commented code
        '		   1/5/04		- removed unused variables
        '						- changed cell border and interior color code
        '						  was using outdated constants in some areas.
        '		   1/4/04		- Added the ability for excel to word to handle
        '						  special cases of incorrect responses.
        '						- commented code to make it easier to read
        '		   12/29/03		- removed subs and moved them to the mathwordlist
        '					     class
        '						-cleared up some clutter code
        '
        ' COMMENTS: 
        '             Problems have occured with the check to see if a report has been run before.
        '			  Newer excel version 11 have rerun a report over and over and tossed crash errors.
        '			  They were not repeatable so I have taken out that function.
        '-------------------------------------------------------------------------------------
        '                   DECLARATIONS
        '------------------------------------------------------------------------------------- 
        ' initialize the variables used in the report generation
        Dim intLoop, intLoop2, intLoop3, intRespCount As Integer
        Dim strKeywords(), strSplitAnsw(), strSplitResp(), strAnsw() As String
        Dim strKeys, strLocDevice, strText, strStudentNumber As String
        Dim intLocDevice As Integer
        Dim intPointer, intLoop4, intIntraLoop As Integer
        Dim intarray As Integer
        Dim intRowNum As Integer
        Dim bZeroBased As Boolean
        ' This starts a separate Excel instance. Both exit paths, cancel and normal completion,
        ' release it and restore the cursor.
        Dim excelApp As New Excel.Application   'declare a new instance of Excel
        '-------------------------------------------------------------------------------------
        '	END SECTION:	DECLARATIONS
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        '	SECTION:	INITIALIZATION
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        '	BLOCK:	Local VAR initialization & creation
        '-------------------------------------------------------------------------------------
        'initialize the crossinfo struct
        Dim cReportInfo As New CrossInfo
        Dim tpdoc As New XmlDocument  'create a new reponse xml document
        ' With no resolver, loading the session file does not fetch external DTDs or entities.
        tpdoc.XmlResolver = Nothing
        Cursor.Current = Cursors.WaitCursor
        '-------------------------------------------------------------------------------------
        '	END SECTION:	INITIALIZATION
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        '	SECTION:	OPEN RESPONSE FILE
        ' declare the question node element that will hold the current question
        '------------------------------------------------------------------------------------- 
        Dim QuestionNodes, CurrentQuestion As XmlElement
        Dim AnswerNodes, CurrentAnswer As XmlElement
        ' try loading the response files
        Try
            ' A load failure shows the exception, then Excel is quit and no report is built.
            tpdoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            excelApp.Quit()
            ReleaseCOMObjects(excelApp)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try
        '-------------------------------------------------------------------------------------
        '	END SECTION:	OPEN RESPONSE FILE
        '-------------------------------------------------------------------------------------
        ' Declareations go here
        Dim intSheetLoop As Integer
        Dim intStudentNumber As Integer
        Dim intLoopCounters5 As Integer
        Dim strReportName As String
        excelApp.Workbooks.Add()                 'add a new workbook object to excel
        ' This name renames sheet 1 and is then used to find the same sheet again at 139, so both
        ' must use the same string.
        strReportName = CheckReportNameLength(LanguageInitialization.DISPLAYTEXT("TabName"))

        Dim str1, str2, str3 As String
        ' Modify the opening worksheets to make the excel file look cleaner
        For intSheetLoop = 1 To excelApp.ActiveWorkbook.Sheets.Count
            ' we have hardcoded the values because all spreadsheets should have
            ' two sheets
            Select Case (intSheetLoop)
                Case 1
                    str1 = excelApp.ActiveWorkbook.Sheets(intSheetLoop).name
                    excelApp.ActiveWorkbook.Sheets(str1).Name = strReportName
                Case 2
                    str2 = excelApp.ActiveWorkbook.Sheets(intSheetLoop).name
                    excelApp.ActiveWorkbook.Sheets(str2).Visible = False
                Case 3
                    str3 = excelApp.ActiveWorkbook.Sheets(intSheetLoop).name
                    excelApp.ActiveWorkbook.Sheets(str3).Visible = False
            End Select
        Next intSheetLoop
        Dim xmlSheet As Excel.Worksheet
        xmlSheet = excelApp.ActiveWorkbook.Sheets(strReportName)    'make the new sheet the report sheet
        xmlSheet.Cells.HorizontalAlignment = -4131          'set the alignment as left
        SetExcelFontFormat(xmlSheet)
        Dim xmlRange As Excel.Range

        ' add in the header with the report name and title
        ' Create a format for the header cell
        xmlRange = xmlSheet.Range("A1:I1")
        With xmlRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("TabTitle")
            .Font.Bold = True    'set the font as bold
        End With
        xmlRange = xmlSheet.Range("A3:I3")
        With xmlRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & _
                     m_sSessionName
            .Font.Bold = True    'set the font as bold
        End With
        xmlRange = xmlSheet.Range("A4:I4")
        With xmlRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & _
                           Now.ToShortTimeString
            .Font.Bold = True    'set the font as bold
        End With

        Dim strOutputRecord, strQuestionList() As String
        Dim strCorrectCells As String

        Dim demo As Integer
        Dim demoInfoArray() As DemoInfo
        Dim questionCounter As Integer
        Dim Sums() As Integer
        Dim groupInfo As New GroupsStruct
        Dim curquest, curresp As Integer
        Dim pif As ParticipantList

        Dim iOutputRow As Integer

        ' First check to see if there is any information in the file
        ' If there is not, there is no point in processing the information and make an empty
        ' report
        If FillDemoInfo(demoInfoArray, tpdoc, groupInfo) = True Then
            ' get the demo information
            ' if the crosstab report is ever used independently of the
            ' created bundle the FillDemoInfo will have to be included

            FillPartInfo(pif, tpdoc)
            '-------------------------------------------------------------------------------------
            '	BLOCK:	Loop thru the Question Node finding questions to alter
            '-------------------------------------------------------------------------------------

            iOutputRow = 5
            'get the question element
            QuestionNodes = tpdoc.DocumentElement.SelectSingleNode("questions")
            If QuestionNodes IsNot Nothing Then
                questionCounter = 0
                ' Val returns 0 for a missing or non-numeric count, which leaves the bar's range
                ' at zero.
                intRespCount = Val(QuestionNodes.GetAttribute("count"))
                m_frmMain.PBar.Visible = True
                m_frmMain.PBar.Maximum = intRespCount

                ' Looping with XmlElement variables means every child of questions, answers and
                ' responses must be an element. Any other node kind throws InvalidCastException.
                For Each CurrentQuestion In QuestionNodes.ChildNodes
                    If CurrentQuestion.HasAttribute("zerobased") = True Then
                        If CurrentQuestion.GetAttribute("zerobased") <> "" Then
                            ' Assigning the string to a Boolean accepts "True", "False" or a
                            ' number. Any other text throws InvalidCastException, which nothing
                            ' here catches.
                            bZeroBased = CurrentQuestion.GetAttribute("zerobased")
                        Else
                            bZeroBased = False
                        End If
                    Else
                        bZeroBased = False
                    End If

                    '-------------------------------------------------------------------------------------
                    '	BLOCK:	Fill in the correct answer boxes from a matching question group
                    '-------------------------------------------------------------------------------------
                    If CurrentQuestion.GetAttribute("type") = "F" Then
                        ' Fill-in questions must have a keywords child, or InnerText is read from
                        ' Nothing. strKeys and strKeywords are reused by the header at 315 and the
                        ' check at 424.
                        strKeys = CurrentQuestion.SelectSingleNode("keywords").InnerText
                        strKeywords = Split(strKeys, ";")
                    End If
                    Try
                        ' Cancel is checked once per question, before anything is written for it.
                        ' The workbook is closed unsaved, the bar is reset and the method returns
                        ' early.
                        If m_bCancelReport = True Then
                            excelApp.ActiveWorkbook.Close(False)
                            excelApp.Quit()
                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False

                            ReleaseCOMObjects(xmlRange)
                            ReleaseCOMObjects(xmlSheet)
                            ReleaseCOMObjects(excelApp)
                            xmlRange = Nothing
                            xmlSheet = Nothing
                            excelApp = Nothing
                            QuestionNodes = Nothing
                            AnswerNodes = Nothing
                            CurrentQuestion = Nothing
                            CurrentAnswer = Nothing
                            tpdoc = Nothing

                            GC.Collect()
                            Cursor.Current = Cursors.Default
                            Return
                        Else
                            ' The bar's Maximum comes from the count attribute. A Value above it
                            ' throws ArgumentOutOfRangeException, which the empty Catch absorbs.
                            m_frmMain.PBar.Value = questionCounter
                        End If
                    Catch
                    End Try
                    ' DoEvents pumps the message queue between questions so the form repaints and
                    ' stays responsive while Excel is driven synchronously.
                    System.Windows.Forms.Application.DoEvents()

                    ' We need to add in the next set of lines in for displaying questions with greater
                    ' than 75 characters' 
                    strText = CurrentQuestion.SelectSingleNode("text").InnerText.Replace(Chr(11), "")
                    Select Case (CurrentQuestion.GetAttribute("type"))
                        ' Essay and moment questions get only a title row, with no header and no
                        ' group rows.
                        Case "E", "M"
                            Select Case (CurrentQuestion.GetAttribute("type"))
                                Case "E"
                                    strText = strText & " " & LanguageInitialization.DISPLAYTEXT("Essay")
                                Case "M"
                                    strText = strText & " " & LanguageInitialization.DISPLAYTEXT("Moment")
                                Case Else
                            End Select
                            ' If the string is longer than 90 Iterate through it, write it out
                            ' we have to split the questiontext and the answertext
                            If Len(strText) > 90 Then
                                ' "/" is floating division, and storing the result in an Integer
                                ' rounds to even. 135 characters gives 1.5, which becomes 2. 225
                                ' gives 2.5, which also becomes 2. 100 gives 1. The merged range
                                ' starts at the current row and spans intRowNum + 1 rows.
                                intRowNum = Len(strText) / 90
                                xmlRange = xmlSheet.Range("A" & iOutputRow & ":I" & (iOutputRow + intRowNum))
                                iOutputRow = iOutputRow + intRowNum
                            Else
                                iOutputRow = iOutputRow + 1
                                xmlRange = xmlSheet.Range("A" & iOutputRow & ":I" & iOutputRow)
                            End If
                            ' Take the question string and enter it into the sheet
                            With xmlRange
                                .HorizontalAlignment = Excel.Constants.xlLeft
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Font.Bold = True    'set the font as bold
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .FormulaR1C1 = (questionCounter + 1) & ".)  " & strText
                            End With
                            iOutputRow = iOutputRow + 1
                        ' Questions with an empty type write nothing. The counter still advances
                        ' at 575, so later questions keep their position numbers.
                        Case ""
                            GoTo SkipEmpty
                        Case Else
                            If CurrentQuestion.GetAttribute("type") = "F" Then
                                strText = strText & " " & LanguageInitialization.DISPLAYTEXT("FillBlank")
                            End If
                            If Len(strText) > 90 Then
                                intRowNum = Len(strText) / 90
                                xmlRange = xmlSheet.Range("A" & iOutputRow & ":I" & (iOutputRow + intRowNum))
                                iOutputRow = iOutputRow + intRowNum
                            Else
                                iOutputRow = iOutputRow + 1
                                xmlRange = xmlSheet.Range("A" & iOutputRow & ":I" & iOutputRow)
                            End If
                            ' Take the question string and enter it into the sheet
                            With xmlRange
                                .HorizontalAlignment = Excel.Constants.xlLeft
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Font.Bold = True    'set the font as bold
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .FormulaR1C1 = (questionCounter + 1) & ".)  " & strText
                            End With
                            iOutputRow = iOutputRow + 1
                            ' We now have the entire question, add in the titles for the 
                            ' answers etc
                            strOutputRecord = Chr(9)
                            Select Case (CurrentQuestion.GetAttribute("type"))
                                Case "F"
                                    strOutputRecord = strOutputRecord + strKeys.Replace(Chr(9), "") & Chr(9) & _
                                                      LanguageInitialization.DISPLAYTEXT("RespOther") & Chr(9)
                                Case "H"
                                    ' The hybrid header runs from count down to 0, giving count +
                                    ' 1 columns. For count = 3: "3/3", "2/3", "1/3", "0/3".
                                    intLoopCounters5 = CurrentQuestion.SelectSingleNode("answers").Attributes("count").Value
                                    Do While intLoopCounters5 >= 0
                                        strOutputRecord = strOutputRecord + LanguageInitialization.DISPLAYTEXT("ResQuesMatched") & " " & intLoopCounters5 & "/" & CInt(CurrentQuestion.SelectSingleNode("answers").Attributes("count").Value) & Chr(9)
                                        intLoopCounters5 = intLoopCounters5 - 1
                                    Loop
                                Case Else
                                    AnswerNodes = CurrentQuestion.SelectSingleNode("answers")
                                    For Each CurrentAnswer In AnswerNodes
                                        strOutputRecord = strOutputRecord & CurrentAnswer.SelectSingleNode("text").InnerText.Replace(Chr(9), "") & Chr(9)
                                    Next
                            End Select

                            ' the string array will be used to create the header information
                            ' the int array will track the number of responses to each question
                            Clipboard.SetDataObject("")
                            Clipboard.SetDataObject(strOutputRecord & LanguageInitialization.DISPLAYTEXT("Tot"))
                            ' The header row is set to text before pasting so labels such as "1"
                            ' or "1/2" stay text instead of becoming numbers or dates.
                            xmlSheet.Rows(iOutputRow).numberformat = "@"
                            xmlSheet.Rows(iOutputRow).font.bold = True
                            ' Paste goes to the active sheet, so the report sheet must stay the
                            ' active one.
                            xmlSheet.Cells(iOutputRow, 1).select()
                            excelApp.ActiveSheet.paste()
                            Clipboard.SetDataObject("")

                            iOutputRow += 1

                            Try
                                ' A failure here is ignored and leaves QuesAnsCount at its
                                ' previous value.
                                cReportInfo.QuesAnsCount = Val(AnswerNodes.GetAttribute("count"))
                            Catch
                            End Try

                            intIntraLoop = 0
                            strCorrectCells = ""
                            ' Test to see if the question type is F (fillin the blank)
                            If CurrentQuestion.GetAttribute("type") = "F" Then
                                ' Fill-in questions have two counters: index 0 for answers
                                ' matching a keyword (column B, highlighted) and index 1 for any
                                ' other answer. They line up with the header written at 315.
                                ReDim Sums(1)
                                strCorrectCells = "B"
                            Else
                                AnswerNodes = CurrentQuestion.SelectSingleNode("answers")
                                ' ReDim takes an upper bound, so count answers give count + 1
                                ' elements. Hybrid keeps all of them, one for each score from 0 to
                                ' count. Multiple choice trims the extra element at 382.
                                ReDim strQuestionList(AnswerNodes.GetAttribute("count"))
                                ReDim Sums(AnswerNodes.GetAttribute("count"))
                                ' Test to see if the question type is H (scrambled hybrid matching)
                                If CurrentQuestion.GetAttribute("type") = "H" Then
                                    strCorrectCells = "B"
                                    ' For hybrid, intIntraLoop finishes as count + 1, the number
                                    ' of score columns. It sizes the border loop at 561 the same
                                    ' way the answer count does for multiple choice.
                                    intIntraLoop = UBound(strQuestionList)
                                    Do While intIntraLoop >= 0
                                        strQuestionList(intIntraLoop) = _
                                            LanguageInitialization.DISPLAYTEXT("ResQuesMatched") & " " & intIntraLoop & "/" & _
                                                    UBound(strQuestionList)
                                        intIntraLoop -= 1
                                    Loop
                                    intIntraLoop = UBound(strQuestionList) + 1
                                Else
                                    ' The last type we need to account for is nonsequential multiple choice
                                    ' we can treat this as multiple choice				
                                    For Each CurrentAnswer In AnswerNodes
                                        ' Check to see if the current answer is correct
                                        If CurrentAnswer.GetAttribute("value").ToLower = "correct" Then
                                            ' Column A holds the group name, so answer index 0 is
                                            ' column B. Index 0 gives Mid(..., 2) = "B". Past
                                            ' index 24, Mid returns "" and no cell is marked.
                                            strCorrectCells = strCorrectCells & _
                                                Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", intIntraLoop + 2, 1)
                                        End If
                                        ' set the answer to the string list
                                        strQuestionList(intIntraLoop) = CurrentAnswer.SelectSingleNode("text").InnerText()
                                        ' increment the intraloop for the correct answer next question
                                        intIntraLoop = intIntraLoop + 1
                                    Next
                                    ' After trimming, both arrays hold exactly count elements. The
                                    ' answers node must not have more children than its count
                                    ' attribute, or the fill loop above runs past the end.
                                    ReDim Preserve strQuestionList(UBound(strQuestionList) - 1)
                                    ReDim Preserve Sums(UBound(Sums) - 1)
                                End If
                            End If

                            ' get all of the responses to the current questions
                            AnswerNodes = CurrentQuestion.SelectSingleNode("responses")
                            If AnswerNodes IsNot Nothing Then
                                intLoop3 = 0
                                ReDim strSplitResp(intLoop3 - 1)
                                For Each CurrentAnswer In AnswerNodes
                                    'increase the array size
                                    If CurrentAnswer.Name = "response" Then
                                        ReDim Preserve strSplitResp(intLoop3)
                                        strSplitResp(intLoop3) = CurrentAnswer.InnerText
                                        intLoop3 = intLoop3 + 1
                                    End If
                                Next
                            End If

                            ' With no groups, each question gets only its title and header rows.
                            If groupInfo.GroupIndex Is Nothing = False Then
                                ' intLoop4 advances once per answer slot and is set to zero for
                                ' each group, so it indexes Attended by participant.
                                For demo = 0 To UBound(groupInfo.GroupIndex)
                                    intLoop4 = 0
                                    strOutputRecord = ""
                                    Select Case CurrentQuestion.GetAttribute("type")
                                        Case "F"
                                            'zero out the whole array, 
                                            For intarray = 0 To UBound(Sums)
                                                Sums(intarray) = 0
                                            Next

                                            For curresp = 0 To UBound(strSplitResp)
                                                ' A response record is comma separated: field 0 is
                                                ' the location/device, field 1 the first participant
                                                ' number, field 3 the answers joined by ";". Answer
                                                ' slot i belongs to participant "location:(first +
                                                ' i)". The + binds tighter than &, so "A1,5,x,3;1;"
                                                ' gives A1:5 answering 3 and A1:6 answering 1.
                                                strSplitAnsw = Split(strSplitResp(curresp), ",")
                                                strLocDevice = strSplitAnsw(0)
                                                intLocDevice = CInt(strSplitAnsw(1))
                                                strAnsw = Split(strSplitAnsw(3), ";")
                                                ' The last element after the final ";" is skipped.
                                                ' The loop therefore assumes every answer list ends
                                                ' with a separator.
                                                For intPointer = 0 To UBound(strAnsw) - 1
                                                    Try
                                                        strStudentNumber = strLocDevice & ":" & intPointer + intLocDevice
                                                        intStudentNumber = Array.IndexOf(groupInfo.Groups(demo).LocDevice, strStudentNumber)
                                                        ' Attended holds strings, and only the literal
                                                        ' "False" excludes a slot. Any lookup or parse error
                                                        ' for a slot is swallowed by the Catch, and that
                                                        ' slot is not counted.
                                                        If intStudentNumber <> -1 AndAlso (groupInfo.Attended(intLoop4) <> "False") Then
                                                            'compare the response to the correct answers
                                                            If CheckKeywords(strKeywords, strAnsw(intPointer)) = True Then
                                                                Sums(0) = Sums(0) + 1
                                                            Else
                                                                Sums(1) = Sums(1) + 1
                                                            End If
                                                        End If
                                                    Catch
                                                        ' catch the id error of when no response is entered
                                                    End Try
                                                    intLoop4 = intLoop4 + 1
                                                Next
                                            Next
                                        Case "H"	'Scrambled hybrid
                                            strKeywords = Split(CurrentQuestion.SelectSingleNode("keywords").InnerText, ";")
                                            ' ReDim without Preserve recreates the array at the
                                            ' same size with every element zero. This resets the
                                            ' hybrid counts for each group.
                                            ReDim Sums(UBound(Sums))
                                            For curresp = 0 To UBound(strSplitResp)
                                                strSplitAnsw = Split(strSplitResp(curresp), ",")
                                                strLocDevice = strSplitAnsw(0)
                                                intLocDevice = CInt(strSplitAnsw(1))
                                                strAnsw = Split(strSplitAnsw(3), ";")
                                                For intPointer = 0 To UBound(strAnsw) - 1
                                                    curquest = 0
                                                    ' A hybrid answer scores one point for each position
                                                    ' whose digit equals the keyword at the same index.
                                                    ' With keywords "2;1;3", the answer "213" scores 3
                                                    ' and "231" scores 1. This comparison is outside the
                                                    ' Try, so an answer must not be longer than the
                                                    ' keyword list.
                                                    For intLoop2 = 0 To Len(strAnsw(intPointer)) - 1
                                                        strText = strAnsw(intPointer).Substring(intLoop2, 1)
                                                        'check to see if the character is a number
                                                        If IsNumeric(strText) = True Then
                                                            If strText = strKeywords(intLoop2) Then
                                                                curquest = curquest + 1
                                                            End If
                                                        End If
                                                    Next
                                                    strStudentNumber = strLocDevice & ":" & intPointer + intLocDevice
                                                    Try
                                                        intStudentNumber = Array.IndexOf(groupInfo.Groups(demo).LocDevice, strStudentNumber)
                                                        If intStudentNumber <> -1 Then
                                                            Sums(curquest) = Sums(curquest) + 1
                                                        End If
                                                    Catch
                                                        'error in case the student number is garbage
                                                    End Try
                                                Next
                                            Next
                                        Case Else
                                            ' Maps answer position to keypad digit. When not
                                            ' zero-based, position 0 is digit 1 through position 8
                                            ' as digit 9, and position 9 is digit 0. When
                                            ' zero-based, position i is digit i. Only single
                                            ' characters are compared, so answers past the tenth
                                            ' can never be counted.
                                            For intLoop = 0 To UBound(strQuestionList)
                                                If bZeroBased = False Then
                                                    curquest = intLoop + 1
                                                    If curquest = 10 Then curquest = 0
                                                Else
                                                    curquest = intLoop
                                                End If
                                                'zero out the incrementing variable
                                                Sums(intLoop) = 0
                                                'Compare each locationdevice:studnums to see if they match
                                                'with the response
                                                For curresp = 0 To UBound(strSplitResp)
                                                    strSplitAnsw = Split(strSplitResp(curresp), ",")
                                                    strLocDevice = strSplitAnsw(0)
                                                    intLocDevice = CInt(strSplitAnsw(1))
                                                    strAnsw = Split(strSplitAnsw(3), ";")
                                                    For intPointer = 0 To UBound(strAnsw) - 1
                                                        ' Every digit character in a response is tested on
                                                        ' its own. A response "13" counts once for the
                                                        ' choice keyed 1 and once for the choice keyed 3,
                                                        ' and a repeated digit counts twice.
                                                        For intLoop2 = 0 To Len(strAnsw(intPointer)) - 1
                                                            If IsNumeric(strAnsw(intPointer).Substring(intLoop2, 1)) = True Then
                                                                If strAnsw(intPointer).Substring(intLoop2, 1) = curquest Then
                                                                    ' if the response matches the current question
                                                                    ' look though the array to see the demographic that generated
                                                                    ' the response
                                                                    strStudentNumber = strLocDevice & ":" & intPointer + intLocDevice
                                                                    Try
                                                                        intStudentNumber = Array.IndexOf(groupInfo.Groups(demo).LocDevice, strStudentNumber)
                                                                        If intStudentNumber <> -1 Then
                                                                            Sums(intLoop) = Sums(intLoop) + 1
                                                                        End If
                                                                    Catch

                                                                    End Try
                                                                End If
                                                            End If
                                                        Next
                                                    Next
                                                Next
                                            Next
                                    End Select

                                    Dim maxArray As Integer = 0
                                    strOutputRecord = ""
                                    'create the output record for the row

                                    Select Case CurrentQuestion.GetAttribute("type")
                                        Case "F"
                                            For intLoop = 0 To UBound(Sums)
                                                strOutputRecord = strOutputRecord & Sums(intLoop) & Chr(9)
                                                maxArray = maxArray + Sums(intLoop)
                                            Next
                                        Case "H"
                                            intLoop3 = UBound(Sums)
                                            ' Hybrid counts are written from the highest score
                                            ' down to 0, matching the header order built at 319.
                                            Do While intLoop3 >= 0
                                                strOutputRecord = strOutputRecord & Sums(intLoop3) & Chr(9)
                                                maxArray = maxArray + Sums(intLoop3)
                                                intLoop3 += -1
                                            Loop
                                        Case Else
                                            For intLoop = 0 To UBound(Sums)
                                                strOutputRecord = strOutputRecord & Sums(intLoop) & Chr(9)
                                                maxArray = maxArray + Sums(intLoop)
                                            Next
                                    End Select
                                    ' The total column is the sum of the counts. Fill-in sums {4,
                                    ' 2} produce "4<tab>2<tab>6<tab>".
                                    strOutputRecord = strOutputRecord & maxArray & Chr(9)

                                    xmlSheet.Cells(iOutputRow, 1).numberformat = "@"
                                    xmlSheet.Cells(iOutputRow, 1).font.bold = True
                                    ' be sure to replace the tabs with an empty string
                                    xmlSheet.Cells(iOutputRow, 1).formular1c1 = groupInfo.GroupIndex(demo).Replace(Chr(9), "")
                                    xmlSheet.Cells(iOutputRow, 2).formular1c1 = strOutputRecord
                                    ' The row is written as one tab-delimited string in B and then
                                    ' split on tabs into B, C, D and so on. Tabs inside answer
                                    ' text are removed at 315 and 326 so they cannot add columns.
                                    xmlSheet.Cells(iOutputRow, 2).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=False, Other:=True, OtherChar:=Chr(9))
                                    If strCorrectCells <> "" Then
                                        ' for all of the cells to be colored do the following block
                                        For intLoop = 1 To Len(strCorrectCells)
                                            xmlRange = xmlSheet.Range(Mid(strCorrectCells, intLoop, 1) & iOutputRow & ":" & Mid(strCorrectCells, intLoop, 1) & iOutputRow)
                                            ' set the text to white
                                            xmlRange.Font.ColorIndex = 2
                                            With xmlRange.Interior
                                                .ColorIndex = 50
                                                .Pattern = 1
                                                .PatternColorIndex = -4105
                                            End With
                                        Next intLoop
                                    End If
                                    ' Select a certain borders based on the question type
                                    If CurrentQuestion.GetAttribute("type") = "F" Then
                                        ' Borders are drawn on growing ranges, so each cell gets a
                                        ' left and right edge. intLoop = 0 gives "B:A", which
                                        ' Excel reads as A:B, so the group name cell is boxed too.
                                        ' The last range, B:D, covers keywords, other and total.
                                        For intLoop = 0 To UBound(Sums) + 2
                                            xmlRange = xmlSheet.Range("B" & iOutputRow & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", intLoop + 1, 1) & iOutputRow)
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        Next intLoop
                                    Else
                                        ' For n count columns this boxes B through the column n
                                        ' places after B: the n counts plus the total.
                                        For intLoop = 1 To (intIntraLoop + 1)
                                            xmlRange = xmlSheet.Range("B" & iOutputRow & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", intLoop + 1, 1) & iOutputRow)
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            xmlRange.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                        Next intLoop
                                    End If
                                    ' increment the output rwo number
                                    iOutputRow = iOutputRow + 1
                                Next
                            End If
                    End Select
SkipEmpty:
                    questionCounter = questionCounter + 1
                Next
            End If

            ' autofit the columns
            For intSheetLoop = 1 To 11
                xmlSheet.Columns(intSheetLoop).autofit()
            Next
        Else
            ' if no demo information is created, just say so
            xmlRange = xmlSheet.Range("A7:I7")
            With xmlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("TabNoDemo")
                .Font.Bold = True    'set the font as bold
                .Font.ColorIndex = 9
            End With
        End If
        xmlSheet.Columns("B:Z").HorizontalAlignment = -4108         'center everything but the leftmost columns
        Try
            xmlSheet.PageSetup.CenterFooter = "Page &P of &N"       'Add the page numbering
        Catch excepp As Exception
        End Try
        Try
            ' Page setup failures are ignored so they never stop the report.
            xmlSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch

        End Try
        'add in the custom document properties
        'for activesheet
        excelApp.ActiveWorkbook.CustomDocumentProperties.Add(LanguageInitialization.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, LanguageInitialization.DISPLAYTEXT("TabName"))
        'change the format of the columns so that the zero values don't break it
        xmlSheet.Columns.NumberFormat = "@"

        'save the workbook file regular
        If Bundled = True Then
            excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            excelApp.ActiveWorkbook.Close()
            excelApp.Quit()
        Else
            excelApp.Visible = True
        End If

        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        ReleaseCOMObjects(xmlRange)
        ReleaseCOMObjects(xmlSheet)
        ReleaseCOMObjects(excelApp)
        xmlRange = Nothing
        xmlSheet = Nothing
        excelApp = Nothing
        QuestionNodes = Nothing
        AnswerNodes = Nothing
        CurrentQuestion = Nothing
        CurrentAnswer = Nothing
        tpdoc = Nothing

        ' Collecting after the references are dropped lets the runtime release the remaining COM
        ' wrappers so this process does not keep Excel alive.
        GC.Collect()
        Cursor.Current = Cursors.Default

    End Sub

End Module
