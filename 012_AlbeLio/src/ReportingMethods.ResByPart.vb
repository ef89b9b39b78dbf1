' Builds an Excel workbook that lists each participant's answers, one block per participant, from
' TPSession.xml in the given folder. ExcelResByPart loads that file, fills ParticList with
' FillPartInfo and repInfo with FillReportInfo, then walks every location and participant. For
' each, it writes a name row and a block of questions and answer texts, with the participant's
' responses in column H. The first block on a sheet is built from the XML questions, and later
' blocks copy its rows, guided by the offsets kept in RespsTempRows and the block size in
' qStatCount, so these three must stay in step. When a sheet would pass Excel's row limit a new
' sheet is started and the block is rebuilt from XML; finally the workbook is shown or saved to
' the bundle folder, and the Excel COM objects are released on both the cancel path and the normal
' end.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Windows.Forms

Imports System.IO
Imports System.Xml
Imports System.Drawing.Color 'for font color

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the session folder holding TPSession.xml. Bundled chooses between saving the
    ''' workbook to the bundle folder and leaving Excel open and visible. Excel is started by the
    ''' New on the next line, before the XML is loaded, so it runs even when the load fails.
    ''' </summary>
    Public Sub ExcelResByPart(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        Dim oXLApp As New Excel.Application
        Dim oXLSheet As Excel.Worksheet
        Dim oXLRange As Excel.Range

        ' ParticIDs(i) will hold the Location of repInfo(i), so a participant's location can be
        ' mapped back to its repInfo entry; msg holds the length-checked report name used as the
        ' first sheet's name.
        Dim msg, ParticIDs(), tempName As String

        ' qRow is the next free row on the current sheet. qStatCount stays 0 until the first
        ' question block is built, then holds the row number of that block's last row, and is used
        ' both for copying the block and for the row-limit check.
        Dim qRow, qStatCount, qNumCount As Integer
        Dim CRow As Integer
        ' RespsTempRows holds, for each question, the offset of its text row from row 7, where a
        ' block's first question starts, so response t lands in column H at the block start plus
        ' that offset.
        Dim RespsTempRows(), t As Integer

        ' iMathRslt receives the major version number of the running Excel, which decides the row
        ' limit per sheet.
        Dim iMathRslt As Integer

        Dim CurRow, CurParNum, CurSheetNum, ws, CurLoc As Integer
        Dim curWS As Integer

        Dim xmlTP As New XmlDocument
        Dim ParticList As ParticipantList

        Dim repInfo() As ReportInfo
        ' hasData becomes True once a question block exists on the current sheet and is cleared
        ' when a new sheet starts; hasResp records whether any participant had a non-empty
        ' response at all.
        Dim hasData, hasResp As Boolean
        Dim curResp As String
        Dim respArray() As String

        Dim oQuestions As XmlElement
        Dim oCurElem As XmlElement
        Dim curQuest As XmlElement
        Dim curAnswr As XmlElement
        Dim qHold As String
        Dim qLen As Integer


        '************** Start Function ***************

        CurSheetNum = 1

        ' The wait cursor and progress bar stay up for the whole report; both are reset at the end
        ' and on cancel.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        m_frmMain.PBar.Visible = True
        '1. Open the TP Session file
        Try
            ' A load failure is shown in a message box and leaves xmlTP Nothing, which skips the
            ' whole report but still runs the cleanup at the end.
            xmlTP.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xmlTP = Nothing
        End Try

        If Not xmlTP Is Nothing Then

            ' With no participants, no workbook is created and only the cleanup runs.
            Call FillPartInfo(ParticList, xmlTP)
            If ParticList.HasParticipants Then

                m_frmMain.PBar.Value = 0

                'copy responses into the Temp TP files
                Call FillReportInfo(repInfo, xmlTP, True, False)

                ' If FillReportInfo leaves repInfo Nothing, ParticIDs stays Nothing, every
                ' participant gets CurRow -1 and no participant rows are written.
                If Not repInfo Is Nothing Then
                    'v3.1. Fill the array with the locations
                    ReDim ParticIDs(UBound(repInfo))
                    For ws = 0 To UBound(repInfo)
                        ParticIDs(ws) = repInfo(ws).Location
                    Next ws
                End If

                With oXLApp
                    ' Workbooks.Add opens a new workbook with Excel's default sheets; the loop
                    ' renames the first and hides the second and third, which are reused and made
                    ' visible again when a sheet overflows.
                    .Workbooks.Add()
                    'v2.9.5 To overcome the 31 character limit in Excel sheet names calc a temp name for the sheets
                    msg = CheckReportNameLength(DISPLAYTEXT("ResByPart"))
                    ' With fewer default sheets the later cases never run, and overflow appends
                    ' sheets instead.
                    For curWS = 1 To .ActiveWorkbook.Sheets.Count
                        Select Case curWS
                            Case 1
                                'the sheets were originally created in a specific order or by diff errors. So we switch them here
                                tempName = .ActiveWorkbook.Sheets(curWS).name
                                .ActiveWorkbook.Sheets(tempName).Name = msg
                            Case 2
                                'the sheets were originally created in a specific order or by diff errors. So we switch them here
                                tempName = .ActiveWorkbook.Sheets(curWS).name
                                .ActiveWorkbook.Sheets(tempName).Visible = False
                            Case 3
                                'the sheets were originally created in a specific order or by diff errors. So we switch them here
                                tempName = .ActiveWorkbook.Sheets(curWS).name
                                .ActiveWorkbook.Sheets(tempName).Visible = False
                        End Select
                    Next curWS

                    ' The first sheet is fetched by the name just given to it, so msg must be the
                    ' same string used in the rename above.
                    oXLSheet = .ActiveWorkbook.Sheets(msg)

                    oXLSheet.Cells.HorizontalAlignment = -4131
                    Call SetExcelFontFormat(oXLSheet)

                    'format whole sheet as text
                    oXLSheet.Cells.NumberFormat = "@"

                    'Report Title 'Part Responses by Participant
                    oXLRange = oXLSheet.Range("A1:H1")
                    ' The title goes across A1:H1, rows 3 and 4 hold session name and creation
                    ' time, row 5 stays empty, and participant blocks start at row 6; the same
                    ' header is written again on each overflow sheet.
                    With oXLRange
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("ResPartTitle")
                        .Font.Bold = True
                    End With

                    'Session Info Header
                    'Filter Information header 'skip a line and add Session Name Text
                    'the merge() call is for the whole character string to sit in 1st row of sheet
                    oXLRange = oXLSheet.Range("A3:I3")
                    With oXLRange
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                        .Font.Bold = True
                    End With

                    'Print Date/Time
                    oXLRange = oXLSheet.Range("A4:I4")
                    With oXLRange
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                        .Font.Bold = True
                    End With

                    '-------------------------------------------------------------------------------------
                    'Report Body - for reporting by Participant
                    '-------------------------------------------------------------------------------------
                    qRow = 6

                    'set up the excel sheet for participant per row
                    oXLSheet.Columns(8).ColumnWidth = 20 'biggish col for no of especs

                    ' The outer loop runs over locations and the inner over the participants of
                    ' each; the progress bar maximum is reset per location, so the bar restarts
                    ' for every location.
                    For CurLoc = 0 To UBound(ParticList.Location)

                        ' UBound is used as the maximum because Value is set to the zero-based
                        ' participant index, which reaches UBound on the last participant.
                        m_frmMain.PBar.Maximum = UBound(ParticList.Location(CurLoc).Participant)

                        'Loop thru Participant names
                        For CurParNum = 0 To UBound(ParticList.Location(CurLoc).Participant)

                            'allow to interrupt and cancel reporting
                            m_frmMain.PBar.Value = CurParNum
                            ' DoEvents lets the form handle a cancel request, which sets
                            ' m_bCancelReport. On cancel the flag is cleared so the next report is
                            ' not stopped at once, the workbook is closed without saving, Excel
                            ' quits, and the same cleanup as the normal end runs before leaving.
                            System.Windows.Forms.Application.DoEvents()
                            If m_bCancelReport Then
                                m_bCancelReport = False
                                oXLApp.ActiveWorkbook.Close(False)
                                oXLApp.Quit()
                                m_frmMain.PBar.Value = 0
                                m_frmMain.PBar.Visible = False
                                ReleaseCOMObjects(oXLRange)
                                ReleaseCOMObjects(oXLSheet)
                                ReleaseCOMObjects(oXLApp)
                                oXLRange = Nothing
                                oXLSheet = Nothing
                                oXLApp = Nothing
                                oQuestions = Nothing
                                oCurElem = Nothing
                                curQuest = Nothing
                                curAnswr = Nothing
                                xmlTP = Nothing
                                GC.Collect()
                                System.Windows.Forms.Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            If ParticIDs Is Nothing Then
                                CurRow = -1
                            Else
                                ' CurRow is the position in ParticIDs of this location's LocIndex,
                                ' and so the index into repInfo, or -1 when no entry matches.
                                CurRow = Array.IndexOf(ParticIDs, ParticList.LocIndex(CurLoc))
                            End If
                            ' A participant whose location has no repInfo entry is skipped without
                            ' any row.
                            If CurRow <> -1 Then
                                ' A participant is reported only if UnitID is above 0, the
                                ' location has responses, UnitID is within PartResps and the
                                ' stored response string is not empty; UnitID indexes PartResps
                                ' directly.
                                If ParticList.Location(CurLoc).Participant(CurParNum).UnitID > 0 And repInfo(CurRow).HasResponses Then
                                    'If the participant has responded in the report location, then get his Resps
                                    If ParticList.Location(CurLoc).Participant(CurParNum).UnitID <= UBound(repInfo(CurRow).PartResps) Then
                                        If repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses <> "" Then

                                            hasResp = True
                                            ' Answers in the stored string are separated by ";".
                                            ' Each ";" becomes a tab first, and only then are the
                                            ' placeholders turned back into a literal semicolon,
                                            ' comma or slash, so a restored ";" is not taken as a
                                            ' separator when the string is split on tabs. For
                                            ' example "a¤b;c" becomes "a;b" and "c". The decoded
                                            ' string is written back into repInfo.
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, ";", vbTab)
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "¤", ";")
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "§", ",")
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "¬", "/")
                                            ' The "|smicln|", "|cma|" and "|slsh|" tokens are a
                                            ' second placeholder form for the same three
                                            ' characters and are restored after the separators
                                            ' have become tabs, for the same reason.
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "|smicln|", ";")
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "|cma|", ",")
                                            repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses = Replace(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, "|slsh|", "/")

                                            'this array contains the response for each participant for each question
                                            respArray = Split(repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).Responses, vbTab)

                                            'populate the first row with the participant information
                                            'For Excel
                                            curResp = ""
                                            ' The display name starts from the first name field,
                                            ' found through HeaderNameHash by its localized column
                                            ' title; fields that are Nothing or empty are skipped.
                                            If ParticList.HeaderNameHash.Contains(DISPLAYTEXT("FName")) Then
                                                If ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("FName"))) Is Nothing Then
                                                Else
                                                    If Not ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("FName"))) = "" Then
                                                        curResp = ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("FName")))
                                                    End If
                                                End If
                                            End If
                                            ' The last name is appended after a space, so a
                                            ' participant with only a last name gets a leading
                                            ' space; the blank test below removes all spaces
                                            ' before checking.
                                            If ParticList.HeaderNameHash.Contains(DISPLAYTEXT("LName")) Then
                                                If ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("LName"))) Is Nothing Then
                                                Else
                                                    If Not ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("LName"))) = "" Then
                                                        curResp = curResp & " " & ParticList.Location(CurLoc).Participant(CurParNum).Pfields(ParticList.HeaderNameHash(DISPLAYTEXT("LName")))
                                                    End If
                                                End If
                                            End If

                                            'GridLines
                                            'v2.9.5
                                            oXLApp.ActiveWindow.DisplayGridlines = False

                                            ' With no usable name the row shows the localized
                                            ' participant label and the UnitID, e.g. UnitID 12
                                            ' gives the label followed by " 12".
                                            If Replace(curResp, " ", "") = "" Then curResp = DISPLAYTEXT("Part") & " " & ParticList.Location(CurLoc).Participant(CurParNum).UnitID

                                            ' Version is a string such as "16.0"; cutting it at
                                            ' the first dot leaves "16", which CInt turns into 16.
                                            iMathRslt = CInt(oXLApp.Version.Remove(oXLApp.Version.IndexOf(".")))
                                            ' The current sheet is kept while the next block
                                            ' (about qStatCount rows) fits under the row limit of
                                            ' the Excel version (65,536 below 12, 1,048,576 from
                                            ' 12). Else the Else branch moves to another sheet. For
                                            ' example, qRow 65500 with qStatCount 40 on Excel 11
                                            ' gives 65541, so a new sheet is started.
                                            If qRow + qStatCount + 1 <= IIf(iMathRslt < 12, 65536, 1048576) Then 'limit of rows per worksheet
                                                'enter participant name in first row
                                                oXLRange = oXLSheet.Range("A" & qRow & ":F" & qRow)
                                                ' The name row is merged A:F with the participant's
                                                ' name, and H carries the responses heading; both
                                                ' are boxed and shaded, and qRow then moves to the
                                                ' first question row of the block.
                                                With oXLRange
                                                    .NumberFormat = "@"
                                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                                    .Merge()
                                                    .FormulaR1C1 = curResp
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                                    .Font.Bold = True
                                                    .Interior.ColorIndex = 24
                                                End With
                                                oXLRange = oXLSheet.Range("H" & (qRow) & ":H" & (qRow))
                                                With oXLRange
                                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                                    .FormulaR1C1 = DISPLAYTEXT("Resps")
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                                    .Font.Bold = True
                                                    .Interior.ColorIndex = 24
                                                End With
                                                ' After this, qRow points at the row where the
                                                ' question block or its copy begins.
                                                qRow += 1
                                            Else 'create additional worksheets if data>65,536 lines

                                                ' hasData is cleared so the question block is built
                                                ' again from XML on the new sheet, because the copy
                                                ' below reads rows 7 onward of whatever sheet
                                                ' oXLSheet currently is.
                                                hasData = False
                                                ' Sheets hidden at the start are reused here and
                                                ' made visible; only when CurSheetNum passes the
                                                ' sheet count is a new sheet appended at the end.
                                                CurSheetNum += 1
                                                If .ActiveWorkbook.Sheets.Count < CurSheetNum Then .ActiveWorkbook.Sheets.Add(After:=.ActiveWorkbook.Sheets(.ActiveWorkbook.Sheets.Count)) 'add another sheet

                                                'Autofit responses column
                                                oXLSheet.Columns("H").Autofit()

                                                'Otherwise, create a new worksheet with new header information
                                                oXLApp.ActiveWindow.DisplayGridlines = False

                                                ' From here oXLSheet is the new sheet, so the column
                                                ' H Autofit just above applied to the sheet being
                                                ' left.
                                                oXLSheet = .ActiveWorkbook.Sheets(CurSheetNum)
                                                .ActiveWorkbook.Sheets(CurSheetNum).Visible = True
                                                .Worksheets(CurSheetNum).Select()

                                                oXLApp.ActiveWindow.DisplayGridlines = False
                                                oXLSheet.Cells.HorizontalAlignment = -4131
                                                ' Overflow sheets are named by their number followed
                                                ' by "...", e.g. the second sheet becomes "2...".
                                                oXLSheet.Name = CurSheetNum & "..."
                                                Call SetExcelFontFormat(oXLSheet)
                                                'format whole sheet as text
                                                oXLSheet.Cells.NumberFormat = "@"

                                                'Report Title 'Part Responses by Participant
                                                oXLRange = oXLSheet.Range("A1:H1")
                                                With oXLRange
                                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                                    .Merge()
                                                    .FormulaR1C1 = DISPLAYTEXT("ResPartTitle")
                                                    .Font.Bold = True
                                                End With

                                                'Session Info Header
                                                'Filter Information header 'skip a line and add Session Name Text
                                                oXLRange = oXLSheet.Range("A3:I3")
                                                With oXLRange
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .Merge()
                                                    .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                                                    .Font.Bold = True
                                                End With

                                                'Print Date/Time
                                                oXLRange = oXLSheet.Range("A4:I4")
                                                With oXLRange
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .Merge()
                                                    .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                                                    .Font.Bold = True
                                                End With

                                                ' The new sheet gets the same header rows and its
                                                ' name row at row 6, so the rebuilt block again
                                                ' starts at row 7 and the offsets in RespsTempRows
                                                ' still apply.
                                                qRow = 6

                                                'enter participant name in first row
                                                oXLRange = oXLSheet.Range("A" & qRow & ":F" & qRow)
                                                With oXLRange
                                                    .NumberFormat = "@"
                                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                                    .Merge()
                                                    .FormulaR1C1 = curResp
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                                    .Font.Bold = True
                                                    .Interior.ColorIndex = 24
                                                End With
                                                oXLRange = oXLSheet.Range("H" & (qRow) & ":H" & (qRow))
                                                With oXLRange
                                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                                    .FormulaR1C1 = DISPLAYTEXT("Resps")
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                                    .Font.Bold = True
                                                    .Interior.ColorIndex = 24
                                                End With
                                                qRow += 1

                                            End If

                                            ' When a block already exists on this sheet, its rows
                                            ' 7 to qStatCount in columns A:G are copied under the
                                            ' new name row instead of rereading the XML; errors
                                            ' from the copy are ignored.
                                            If hasData Then
                                                Try
                                                    oXLSheet.Cells.Range("A" & 7 & ":G" & qStatCount).Copy(oXLSheet.Cells.Range("A" & qRow))
                                                Catch ex As Exception
                                                End Try

                                                ' Responses are written only when there are at least
                                                ' as many response fields as questions; respArray(t)
                                                ' goes to column H at the row of question t in the
                                                ' copied block.
                                                If UBound(RespsTempRows) <= UBound(respArray) Then
                                                    For t = 0 To UBound(RespsTempRows)
                                                        oXLSheet.Cells(qRow + RespsTempRows(t), 8).formulaR1C1 = respArray(t)
                                                    Next t
                                                End If

                                                ' CRow keeps the block's first row, and qRow jumps
                                                ' past the copied rows and one stats row. For
                                                ' example, with qStatCount 10 the copied rows are 7
                                                ' to 10; pasted at row 13 they fill 13 to 16, qRow
                                                ' becomes 13 + 10 - 5 = 18 and the stats go to row
                                                ' 17.
                                                CRow = qRow
                                                qRow = qRow + qStatCount - 5

                                                'if there were filters then put the stats in the correct row
                                                If m_iCTotal <> 0 Then
                                                    ' The percentage is this participant's CTotal over
                                                    ' m_iCTotal, times 100 and rounded to two decimals,
                                                    ' so 3 of 4 gives "75%"; it sits in column H of the
                                                    ' row right after the block.
                                                    oXLSheet.Cells(qRow - 1, 8).formulaR1C1 = CStr(Math.Round((repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).CTotal / m_iCTotal) * 100, 2)) & "%"
                                                    oXLSheet.Cells(qRow - 1, 8).Font.Bold = True
                                                End If

                                                'Change the font color if the user did not attend
                                                If ParticList.Location(CurLoc).Participant(CurParNum).Attended = "False" Then
                                                    ' Participants who did not attend are greyed from
                                                    ' their name row (CRow - 1) down to the stats row.
                                                    oXLSheet.Range("A" & (CRow - 1) & ":H" & (qRow - 1)).Font.ColorIndex = 48
                                                End If

                                            Else 'No Responses

                                                ' First block on this sheet: each question's text
                                                ' goes in A:F, and each answer whose value attribute
                                                ' is "correct" in any case, or is numeric, goes in
                                                ' B:G below it.
                                                CRow = qRow

                                                'Report Body - for reporting by Participant
                                                '-------------------------------------------------------------------------------------

                                                oQuestions = xmlTP.DocumentElement.SelectSingleNode("questions")
                                                If Not oQuestions Is Nothing Then
                                                    qNumCount = 0
                                                    ' RespsTempRows gets one slot per question, sized
                                                    ' from the questions node's count attribute, so that
                                                    ' count must match the number of question children.
                                                    ReDim RespsTempRows(Val(oQuestions.GetAttribute("count")) - 1)

                                                    For Each curQuest In oQuestions.ChildNodes
                                                        ' Chr(11) characters are removed from the question
                                                        ' text before it is laid out.
                                                        qHold = Replace(curQuest.SelectSingleNode("text").InnerText, Chr(11), "") 'To replace characters v2.9.8
                                                        'populating the first columns of rows with the questions and participant names
                                                        'output left column with question number and text

                                                        If Len(qHold) > 65 Then
                                                            ' Texts over 65 characters get extra merged rows,
                                                            ' Len / 65 rounded to the nearest whole number: 100
                                                            ' characters gives 1.54, rounded to 2, so the range
                                                            ' spans three rows and qRow moves down two; 70
                                                            ' characters gives 1, two rows.
                                                            qLen = Len(qHold) / 65
                                                            oXLRange = oXLSheet.Range("A" & qRow & ":F" & qLen + qRow)
                                                            qRow = qRow + qLen
                                                        Else
                                                            oXLRange = oXLSheet.Range("A" & qRow & ":F" & qRow)
                                                        End If

                                                        With oXLRange
                                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                            .WrapText = True
                                                            .MergeCells = False
                                                            .Merge()
                                                            .FormulaR1C1 = (qNumCount + 1) & ") " & Replace(qHold, Chr(11), "") 'To replace characters v2.9.8
                                                        End With
                                                        ' Because qRow has already been moved down for a
                                                        ' long text, the offset points at the last of the
                                                        ' question's merged rows, and the response is
                                                        ' written there, level with the bottom of the text.
                                                        RespsTempRows(qNumCount) = qRow - 7
                                                        qRow = qRow + 1

                                                        'enter question info
                                                        For Each curAnswr In curQuest.SelectSingleNode("answers")
                                                            ' Only answers marked correct or carrying a numeric
                                                            ' value are listed; other answers of the question
                                                            ' are left out of the block.
                                                            If LCase(curAnswr.GetAttribute("value")) = "correct" OrElse IsNumeric(curAnswr.GetAttribute("value")) Then
                                                                ' Line breaks in the answer text become spaces so
                                                                ' the merged cell holds one flowing line of text.
                                                                qHold = curAnswr.SelectSingleNode("text").InnerText.Replace(vbCrLf, " ")

                                                                'Problem w/ columns to the right & qLen val
                                                                If Len(qHold) > 65 Then
                                                                    qLen = Len(qHold) / 65
                                                                    oXLRange = oXLSheet.Range("B" & qRow & ":G" & qLen + qRow)
                                                                    qRow = qRow + qLen
                                                                Else
                                                                    oXLRange = oXLSheet.Range("B" & qRow & ":G" & qRow)
                                                                End If

                                                                With oXLRange
                                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                                    .MergeCells = False
                                                                    .WrapText = True
                                                                    .Merge()
                                                                    .FormulaR1C1 = qHold
                                                                End With
                                                                ' Each answer is followed by one more row step,
                                                                ' using the same 65-character rule as the question
                                                                ' text.
                                                                qRow = qRow + 1
                                                            End If
                                                        Next

                                                        ' Once set, every later participant on this sheet
                                                        ' takes the copy branch instead of reading the XML
                                                        ' again.
                                                        hasData = True
                                                        qNumCount += 1

                                                    Next curQuest
                                                End If

                                                'take the arrays and fill in the cells
                                                If UBound(RespsTempRows) <= UBound(respArray) Then
                                                    For t = 0 To UBound(RespsTempRows)
                                                        ' The offsets are relative to row 7, so adding 7
                                                        ' turns them back into sheet rows; this relies on
                                                        ' every sheet's first block starting at row 7.
                                                        oXLSheet.Cells(RespsTempRows(t) + 7, 8).formulaR1C1 = respArray(t)
                                                    Next t
                                                End If

                                                'if there were filters then put the stats in the correct row
                                                If m_iCTotal <> 0 Then
                                                    ' Here qRow is already the row after the last
                                                    ' answer, so the percentage goes straight into qRow,
                                                    ' matching the row used by qRow - 1 in the copy
                                                    ' branch.
                                                    oXLSheet.Cells(qRow, 8).formulaR1C1 = CStr(Math.Round((repInfo(CurRow).PartResps(ParticList.Location(CurLoc).Participant(CurParNum).UnitID).CTotal / m_iCTotal) * 100, 2)) & "%"
                                                    oXLSheet.Cells(qRow, 8).Font.Bold = True
                                                End If

                                                'Change the font color if the user did not attend
                                                If ParticList.Location(CurLoc).Participant(CurParNum).Attended = "False" Then
                                                    oXLSheet.Range("A" & (CRow - 1) & ":H" & (qRow)).Font.ColorIndex = 48
                                                End If

                                                ' After this step, qRow - 2 is the block's last row:
                                                ' a block ending at row 10 puts the stats at 11,
                                                ' qRow becomes 12 and qStatCount 10.
                                                qRow = qRow + 1

                                                qStatCount = qRow - 2
                                            End If

                                            'v2.9.6 page breaks
                                            If m_frmMain.ChkPrintPageBreaks.Checked Then
                                                ' When the checkbox is ticked, a page break before
                                                ' qRow starts the next participant's block on a new
                                                ' printed page.
                                                oXLApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(Before:=oXLSheet.Rows(qRow))
                                            End If

                                        End If 'ID uses a resp so add text
                                    End If
                                End If
                            End If

                        Next CurParNum

                    Next CurLoc

                    ' This fits column H of the last sheet in use; earlier sheets were fitted as
                    ' they were left.
                    oXLSheet.Columns("H").Autofit()

                    'If No Responses At All were found anywhere then add a note to screen
                    If hasResp = False Then
                        ' The note goes to row 7 of the first sheet, since with no responses no
                        ' sheet switch can have happened.
                        oXLRange = oXLSheet.Range("A7:I7")
                        With oXLRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = DISPLAYTEXT("NoRespInPart")
                            .Font.Bold = True
                            .Font.ColorIndex = 9
                        End With
                    End If

                    With .ActiveWorkbook.CustomDocumentProperties
                        ' A custom string property, named by the TurnRepType text and holding the
                        ' ResByPart text, records the report type inside the workbook.
                        .Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByPart"))
                    End With

                End With

                'open report in Excel else save it in a bundle for the web
                '---------------------------------------------------------
                oXLApp.ActiveWindow.DisplayGridlines = False

                ' Bundled reports are saved as .xls under USERAPPDATA\Bundle, named by
                ' m_iReportBundNum, then closed, and Excel quits.
                If Bundled = True Then
                    'save the excel file as m_iReportBundNum.xls
                    oXLApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    oXLApp.ActiveWorkbook.Close()
                    oXLApp.Quit()
                Else
                    ' Otherwise Excel is made visible and left running so the user can work with
                    ' the report.
                    oXLApp.Visible = True
                End If
            End If
        End If

        '---------------------------------------------------------

        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ' This cleanup runs after every call that was not cancelled, including when the file
        ' failed to load or had no participants; it releases the COM references held here and
        ' clears the XML objects.
        ReleaseCOMObjects(oXLRange)
        ReleaseCOMObjects(oXLSheet)
        ReleaseCOMObjects(oXLApp)
        oXLRange = Nothing
        oXLSheet = Nothing
        oXLApp = Nothing
        oQuestions = Nothing
        oCurElem = Nothing
        curQuest = Nothing
        curAnswr = Nothing
        xmlTP = Nothing
        GC.Collect()
        ' The cursor is restored last, after the cleanup is done.
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

End Module
