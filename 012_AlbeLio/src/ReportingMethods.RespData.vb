Imports System.Xml

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Module ReportingMethods
    ''' <summary>
    ''' Builds the response-data sheet from Path\TPSession.xml. When Bundled is True the workbook is
    ''' saved to the bundle folder and closed, otherwise Excel is left open for the user.
    ''' </summary>
    Public Sub ExcelRespData(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        'for exporting response data (session, device #, text response)
        Dim oExcel As Excel.Application = New Excel.ApplicationClass
        Dim ReportList() As AlbeLio.TPReportsOther.ReportInfo
        Dim xmlDoc As New XmlDocument
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim oRng As Excel.Range
        Dim oSheet As Excel.Worksheet
        Dim sHeader As String
        Dim strSheetName, strVisSheet1, strVisSheet2 As String

        Try
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch e As Exception
            MessageBox.Show(e.ToString)
            oExcel.Quit()
            ReleaseCOMObjects(oExcel)
            oExcel = Nothing
            xmlDoc = Nothing
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        'create a new workbook
        oExcel.Workbooks.Add()
        'strSheetName stores the name of the spreadsheet
        'here we are actually setting the value of it manually, rather than getting it
        'from the above command to add a new workbook.  For more on why this is done, 
        'see note on method in the ExcelSummary function.
        strSheetName = CheckReportNameLength(CStr(DISPLAYTEXT("RespDataName")))

        ' Renames the first sheet to the report name and hides a second and third sheet if the new
        ' workbook has them. Any sheets beyond three are left as they are.
        For index As Integer = 1 To oExcel.ActiveWorkbook.Sheets.Count
            Select Case index
                Case 1
                    strVisSheet1 = oExcel.ActiveWorkbook.Sheets(index).name
                    oExcel.ActiveWorkbook.Sheets(strVisSheet1).Name = strSheetName
                Case 2
                    strVisSheet2 = oExcel.ActiveWorkbook.Sheets(index).name
                    oExcel.ActiveWorkbook.Sheets(strVisSheet2).Visible = False
                Case 3
                    sHeader = oExcel.ActiveWorkbook.Sheets(index).name
                    oExcel.ActiveWorkbook.Sheets(sHeader).Visible = False
            End Select
        Next
        oSheet = oExcel.ActiveWorkbook.Sheets(strSheetName)
        ' Text format keeps written answers from being read as numbers or dates.
        oSheet.Cells.NumberFormat = "@"
        oSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft

        SetExcelFontFormat(oSheet)

        'sLine stores the current line to be written out to the excel spreadsheet
        Dim sLine As String
        'put the current line the questions should start on the spreadsheet here
        Dim LineNum As Integer = 6
        FillReportInfo(ReportList, xmlDoc, False, False)
        Dim noGroupingResp() As Boolean, loopCounter1, loopCounter2 As Integer
        If Not ReportList Is Nothing Then
            For index As Integer = 0 To UBound(ReportList, 1)
                If ReportList(index).HasResponses Then
                    ' Holds one flag per device from StartKey to EndKey inclusive. For example,
                    ' StartKey 1 and EndKey 40 gives indices 0 to 39.
                    ReDim noGroupingResp(ReportList(index).EndKey - ReportList(index).StartKey)
                    For loopCounter1 = 0 To UBound(noGroupingResp, 1)
                        ' An answer made only of ";" and "-" counts as blank, so ";-;-" is
                        ' flagged. This runs before the loop below rewrites Responses.
                        If ReportList(index).PartResps(loopCounter1 + ReportList(index).StartKey).Responses Is Nothing OrElse ReportList(index).PartResps(loopCounter1 + ReportList(index).StartKey).Responses.Replace(";", "").Replace("-", "") = "" Then 'blank line for blank resp data
                            noGroupingResp(loopCounter1) = True
                        End If
                    Next

                    '**********************************************************************
                    ' Display the ProgressBar.
                    '**********************************************************************
                    m_frmMain.PBar.Visible = True
                    ' Value is set to device numbers, so Maximum is the last key. A value outside
                    ' the bar's range throws and is ignored below.
                    If ReportList(index).EndKey > 0 Then
                        m_frmMain.PBar.Maximum = ReportList(index).EndKey
                    Else
                        m_frmMain.PBar.Maximum = 100
                    End If

                    For loopCounter1 = ReportList(index).StartKey To ReportList(index).EndKey
                        'update progress bar
                        Try
                            m_frmMain.PBar.Value = loopCounter1
                        Catch 'if the progress bar stops existing, do nothing
                        End Try
                        ' Lets a Cancel click be processed while the loop runs. The flag is
                        ' cleared so the next report does not stop at once.
                        Application.DoEvents()
                        If m_bCancelReport Then
                            m_bCancelReport = False
                            ' Closes without saving, so a cancelled report leaves no file.
                            oExcel.ActiveWorkbook.Close(False)
                            oExcel.Quit()
                            m_frmMain.PBar.Value = 0
                            m_frmMain.PBar.Visible = False
                            ReleaseCOMObjects(oRng)
                            ReleaseCOMObjects(oSheet)
                            ReleaseCOMObjects(oExcel)
                            oRng = Nothing
                            oSheet = Nothing
                            oExcel = Nothing
                            xmlDoc = Nothing
                            GC.Collect()
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                        'need to remove the stray semicolons that is in the response string as a result of
                        ' it being stored in the file.  need to replace semicolons with tabs and then replace
                        ' the temp values with the semicolons.
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, ";", Chr(9))
                        ' Must run after semicolons become tabs, so restored semicolons stay
                        ' inside an answer instead of splitting it into columns.
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "¤", ";")
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "§", ",")
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "¬", "/")

                        'for changes in version 3.0 (new saving format)
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "|smicln|", ";")
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "|cma|", ",")
                        ReportList(index).PartResps(loopCounter1).Responses = Replace(ReportList(index).PartResps(loopCounter1).Responses, "|slsh|", "/")

                        Dim sLoc As String
                        If ReportList(index).Location.ToUpper = "ALL" Then
                            'use the phrase "all" because that's how the data is stored in the TPSession.xml
                            sLoc = CStr(DISPLAYTEXT.Item("Feedback-All"))
                        Else
                            sLoc = ReportList(index).Location
                        End If
                        ' The tab between the label and the answers makes TextToColumns put the
                        ' label in column A and each answer in the next columns. Line breaks are
                        ' removed so each device stays on one row.
                        oSheet.Cells(LineNum, 1).formular1c1 = "(" & DISPLAYTEXT("Loc") & ": " & sLoc & ") (" & DISPLAYTEXT("Dev#") & ": " & loopCounter1 & ")" & Chr(9) & Replace(ReportList(index).PartResps(loopCounter1).Responses, vbCrLf, "")
                        oSheet.Cells(LineNum, 1).Font.Bold = True

                        ' Greys out the whole row when the device gave no answer.
                        If loopCounter1 - ReportList(index).StartKey <= UBound(noGroupingResp, 1) AndAlso noGroupingResp(loopCounter1 - ReportList(index).StartKey) Then
                            oSheet.Rows(LineNum).font.colorindex = 48
                        End If

                        oSheet.Cells(LineNum, 1).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=True, Semicolon:=False)
                        'have to increment Y, because we are now skipping a line
                        LineNum = LineNum + 1

                    Next

                End If
            Next
        End If

        Try
            ' Writes every used cell's contents back to it, so Excel takes them in again after the
            ' split.
            oSheet.UsedRange.FormulaR1C1 = oSheet.UsedRange.FormulaR1C1
        Catch
            'fails on a equation that is referring to a cell that contains invalid data.  ignore it.
        End Try

        oSheet.Columns.AutoFit()
        oSheet.UsedRange.horizontalalignment = Excel.Constants.xlCenter

        'left-align the first column
        oSheet.Columns(1).HorizontalAlignment = Excel.Constants.xlLeft

        ' Rows 1, 3 and 4 hold the header across A:I. Row 5 is kept for the no-data note, and
        ' device rows start at row 6.
        oRng = oSheet.Range("A1:I1")
        With oRng
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("RespDataTitle") 'report title
            .Font.Bold = True
        End With

        oRng = oSheet.Range("A3:I3")
        With oRng
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName 'session name
            .Font.Bold = True
        End With

        oRng = oSheet.Range("A4:I4")
        With oRng
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString  'date created
            .Font.Bold = True
        End With

        If ReportList Is Nothing Then
            oRng = oSheet.Range("A5:I5")
            With oRng
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("RespDataNoData") 'no data
                .Font.ColorIndex = 9
                .Font.Bold = True
            End With
        End If

        Try
            oSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ew As Exception
        End Try

        'For an unknown reason an error was 
        'thrown at this point, (the code below), 
        'so it was wrapped in a try:catch to avoid 
        'a crash.
        Try
            oSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch
        End Try

        ' Records the report type in the workbook's custom properties.
        oExcel.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("RespDataName"))
        'if True then we are creating a bundle and need to save
        If Bundled = True Then
            ' The file name is the current bundle number.
            oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls")
            oExcel.ActiveWorkbook.Close()
            oExcel.Quit()
        Else 'otherwise make the file visible
            oExcel.Visible = True
        End If
        'hide the progress bar
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ' Releases the Excel references and forces a collection, so the Excel process is not held
        ' open by this code.
        ReleaseCOMObjects(oRng)
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(oExcel)
        oRng = Nothing
        oSheet = Nothing
        oExcel = Nothing
        xmlDoc = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Module
