' Builds an attendance report in Excel through COM interop from the session XML in a given folder,
' and declares shared data structures and Office constant values. ExcelAttendance loads
' TPSession.xml and fills a ParticipantList with FillPartInfo. It then writes a header row and one
' tab-delimited line per participant into a new workbook, pasting the rows through the clipboard.
' Next it formats the sheet and either saves it into the bundle folder or leaves Excel open. The
' main form's progress bar and the shared m_bCancelReport flag let the user stop between
' participant rows.
Imports System.Runtime.InteropServices
Imports System.Diagnostics.Process
Imports AlbeLio.TPReportsOther
Imports AlbeLio.TPReportsOther.ParticipantList
Imports AlbeLio.LanguageInitialization
Imports ChilkatDotNet
Imports ChilkatDotNet.Outlook

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. With Bundled set, the workbook is saved as
    ''' USERAPPDATA\Bundle\&lt;m_iReportBundNum&gt;.xls and Excel is quit; otherwise Excel is made
    ''' visible for the user. The shared cleanup at the end runs on every path except cancellation,
    ''' which does its own cleanup and returns early.
    ''' </summary>
    Public Sub ExcelAttendance(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' The Excel instance is created at declaration, so it already exists before the XML load
        ' is attempted.
        Dim xlApp As New Microsoft.Office.Interop.Excel.ApplicationClass
        Dim wbTemplate As Microsoft.Office.Interop.Excel.Workbook
        Dim xlSht As Microsoft.Office.Interop.Excel.Worksheet
        Dim xlChart As Microsoft.Office.Interop.Excel.Chart
        Dim xltest As Microsoft.Office.Interop.Excel.Sheets
        Dim xlRange As Microsoft.Office.Interop.Excel.Range
        Dim shName As String, shName2 As String, shName3 As String
        Dim sText As String, sCover As String
        Dim iSheets As Integer, iFindName As Integer
        Dim xlTitle As Microsoft.Office.Interop.Excel.ChartTitle
        Dim xmlSession As New System.Xml.XmlDocument
        Dim xmlPList As System.Xml.XmlElement, xmlSessions As System.Xml.XmlElement
        Dim xmlMasterList As System.Xml.XmlElement, xmlParticipant As System.Xml.XmlElement
        Dim xmlQSession As System.Xml.XmlElement, count As Integer
        Dim sTemp As String = "", sTabs As String = ""
        Dim iTotalParts As Integer, iPartCount As Integer, iSetCount As Integer
        Dim iColCount As Integer
        Dim iChartCount As Integer = 0
        Dim iRowIndex As Integer = 0, iColIndex As Integer
        Dim x As Integer
        Dim locRowIndex As Integer = 0
        Dim locName As String
        Dim partList As ParticipantList

        ' The progress bar and wait cursor are shown before any work and are reset in the common
        ' cleanup at the end.
        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            ' A load error is shown to the user, and no report is built.
            xmlSession.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xmlSession = Nothing
        End Try

        ' Setting xmlSession to Nothing in the Catch is the only signal of a failed load; on that
        ' path no workbook is added.
        If Not xmlSession Is Nothing Then
            ' Everything below reads participant data from partList, which is filled only here.
            FillPartInfo(partList, xmlSession)
            xlApp.Workbooks.Add()
            sCover = CheckReportNameLength(DISPLAYTEXT("AttTitle"))
            'Wizzard set the name of the workbook
            For iSheets = 1 To xlApp.ActiveWorkbook.Sheets.count
                ' Sheet 1 gets the cover title so it can be fetched by name below. Sheets 2 and 3,
                ' when the new workbook has them, are hidden so only the report sheet shows.
                Select Case iSheets
                    Case 1
                        shName = xlApp.ActiveWorkbook.Sheets(iSheets).name
                        xlApp.ActiveWorkbook.Sheets(shName).Name = sCover
                    Case 2
                        shName2 = xlApp.ActiveWorkbook.Sheets(iSheets).name
                        xlApp.ActiveWorkbook.Sheets(shName2).visible = False
                    Case 3
                        shName3 = xlApp.ActiveWorkbook.Sheets(iSheets).name
                        xlApp.ActiveWorkbook.Sheets(shName3).Visible = False


                End Select
            Next

            xlSht = xlApp.ActiveWorkbook.Sheets(sCover)
            xlSht.Cells.HorizontalAlignment = OfficeConst.xlleft
            SetExcelFontFormat(xlSht)
            'Change the number format for excel
            xlSht.Columns(3).NumberFormat = "@"
            ' Without participants, the Else branch writes a single notice in row 5 instead of the
            ' table.
            If partList.HasParticipants Then
                For i As Integer = 0 To UBound(partList.Location) 'cycle through each location
                    ' count is the upper bound, so count + 1 equals the participants at this
                    ' location. The bar restarts for each location because iRowIndex is reset.
                    count = (UBound(partList.Location(i).Participant))
                    m_frmMain.PBar.Maximum = count + 1
                    iRowIndex = 0
                    For j = 0 To UBound(partList.Location(i).Participant)
                        iRowIndex = iRowIndex + 1
                        ' Cancellation is checked once per participant row. The flag is cleared so
                        ' the next report does not start cancelled, the workbook is closed unsaved
                        ' and Excel quits. Any error inside this block is swallowed by the empty
                        ' Catch.
                        Try
                            m_frmMain.PBar.Value = iRowIndex
                            Application.DoEvents()
                            If m_bCancelReport Then
                                m_bCancelReport = False
                                xlApp.ActiveWorkbook.Close(False)
                                xlApp.Quit()
                                m_frmMain.PBar.Value = 0
                                m_frmMain.PBar.Visible = False
                                ReleaseCOMObjects(xlRange)
                                ReleaseCOMObjects(xlSht)
                                ReleaseCOMObjects(xlApp)
                                xmlMasterList = Nothing
                                xmlParticipant = Nothing
                                xmlPList = Nothing
                                xmlSessions = Nothing
                                xmlSession = Nothing
                                partList = Nothing
                                System.GC.Collect()
                                Cursor.Current = Cursors.Default
                                Return
                            End If
                        Catch
                        End Try

                        Application.DoEvents()

                        'Begin adding information to the excel worksheet
                        If partList.LocIndex(i).ToUpper = "ALL" Then
                            sTemp = sTemp & DISPLAYTEXT("Feedback-All") & vbTab
                        Else
                            sTemp = sTemp & partList.LocIndex(i) & vbTab
                        End If

                        sTemp = sTemp & partList.Location(i).Participant(j).UnitID & vbTab
                        For k = 0 To partList.HeaderIndex.Count - 1
                            If partList.HeaderIndex(k) = DISPLAYTEXT("lastname") OrElse partList.HeaderIndex(k) = DISPLAYTEXT("firstname") Then
                                sTemp = sTemp & partList.Location(i).Participant(j).Pfields(k) & vbTab
                            End If
                            ' The line break is written only on the last header index, so an empty
                            ' HeaderIndex adds no break after the location and UnitID.
                            If k = partList.HeaderIndex.Count - 1 Then
                                ' An empty Attended string counts as not attended. Any other text
                                ' goes through CBool, so "True" or "False" work, while non-boolean
                                ' text throws InvalidCastException.
                                If partList.Location(i).Participant(j).Attended <> "" AndAlso CBool(partList.Location(i).Participant(j).Attended) Then
                                    sTemp = sTemp & Chr(252) & vbTab
                                End If
                                sTemp = sTemp & vbCrLf
                            End If
                        Next
                    Next
                    ' iSetCount totals the data rows over all locations. It later sizes the
                    ' attendance column range as rows 7 to 6 + iSetCount.
                    iSetCount = iSetCount + iRowIndex
                Next

                ' The header follows the same column order as the data lines. iColIndex counts its
                ' columns: two fixed, one per name field, and one for attendance. For headers
                ' [lastname, firstname, email] that is 2 + 2 + 1 = 5.
                sText = sText & DISPLAYTEXT("Loc") & vbTab
                sText = sText & DISPLAYTEXT("Dev#") & vbTab
                iColIndex = 2
                For k = 0 To partList.HeaderIndex.Count - 1
                    If partList.HeaderIndex(k) = DISPLAYTEXT("lastname") OrElse partList.HeaderIndex(k) = DISPLAYTEXT("firstname") Then
                        ' Tabs are removed from header text so one header cannot split into extra
                        ' columns when A6 is parsed.
                        sText = sText & partList.HeaderIndex(k).Replace(vbTab, "") & vbTab
                        iColIndex = iColIndex + 1
                    End If
                Next
                sText = sText + DISPLAYTEXT("AttColHead")
                iColIndex = iColIndex + 1
                '****Here is the only way I can think of to paste text in multiple cells 
                'in excel that does not include the style of the first cell to be carried throughout the paste
                xlSht.Cells(6, 1).formular1c1 = sText
                ' Only A6 receives text, so TextToColumns splits the tab-delimited header across
                ' row 6.
                xlSht.Cells(6, 1).TextToColumns(DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, _
                TAB:=True, Semicolon:=False)
                ' The clipboard is cleared and then loaded with all rows. Pasting at A7 makes
                ' Excel split tabs into columns and CRLFs into rows. This replaces whatever the
                ' user had on the clipboard.
                System.Windows.Forms.Clipboard.SetDataObject("")
                System.Windows.Forms.Clipboard.SetDataObject(sTemp)
                xlSht.Cells(7, 1).Select()
                xlApp.ActiveSheet.Paste()
                'Put in the report Title lines besides the heading
                System.Windows.Forms.Clipboard.SetDataObject("")
                ' Title, session name and creation time go in rows 1, 3 and 4, each merged across
                ' columns A to E above the table.
                xlRange = xlSht.Range("A1:E1")
                With xlRange
                    .HorizontalAlignment = OfficeConst.xlcenter
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("AttTitle")
                    .Font.Bold = True
                End With
                xlRange = xlSht.Range("A3:E3")
                With xlRange
                    .HorizontalAlignment = OfficeConst.xlleft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                    .Font.Bold = True
                End With
                xlRange = xlSht.Range("A4:E4")
                With xlRange
                    .HorizontalAlignment = OfficeConst.xlleft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & _
                                        Now().ToShortDateString & " " & _
                                        Now().ToShortTimeString
                    .Font.Bold = True
                End With
                'Here we put together the first letter from a to z for the first 26 columns, so we get the right
                'AutoFit for each column
                For iColCount = 1 To xlSht.UsedRange.Columns.Count
                    If iColCount < 27 Then
                        ' Mid maps the column number to its letter, for example 3 gives "C". Past
                        ' column 26, sTemp is not reassigned here.
                        sTemp = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", iColCount, 1)
                    End If
                    xlSht.Columns.Range(sTemp & CStr(7) & ":" & sTemp & CStr(xlSht.UsedRange.Rows.Count)).Copy()
                    sTemp = Trim(System.Windows.Forms.Clipboard.GetDataObject.GetData("System.String", True))
                    sTemp = Replace(sTemp, vbCrLf, "")
                    sTemp = ""
                    System.Windows.Forms.Clipboard.SetDataObject("")
                Next
                'End of the Autofit part
                For x = 1 To iColIndex
                    ' Every header cell gets bold text and a double bottom border. Non-last
                    ' columns get a fixed width of 12. The last (attendance) column is autofitted,
                    ' and xlRange is pointed at its data rows; with iColIndex 5 and iSetCount 10
                    ' that is "E7:E16".
                    xlRange = xlSht.Cells(6, x)
                    With xlRange
                        .Font.Bold = True
                        .Borders(OfficeConst.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                        If x = iColIndex Then
                            xlSht.Columns(x).AutoFit()
                            sTemp = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", x, 1)
                            xlRange = xlSht.Range(sTemp & CStr(7) & ":" & sTemp & CStr(6 + iSetCount))
                        Else
                            xlSht.Columns(x).ColumnWidth = 12
                        End If
                    End With
                Next
                'End of the populate heading cell part
                'format check for wingdings chracter
                With xlRange
                    ' This applies to whatever xlRange last held, which after the loop is the
                    ' attendance data range, so Chr(252) marks there are shown in Wingdings.
                    .Font.Size = 12
                    .Font.Name = "Wingdings"
                    .Font.Bold = True
                    .Font.ColorIndex = 50
                End With
                'This part Selects the first cell.
                xlSht.Cells(1, 1).Select()
                xlApp.ActiveWindow.DisplayGridLines = False
                ' turn gridline off
                Try
                    ' Page setup errors are ignored so the report still finishes.
                    xlSht.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
                Catch

                End Try

                Try
                    ' &P and &N are Excel footer codes for the current page and the total page
                    ' count.
                    xlSht.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception

                End Try

                ' A bundled report is saved under the bundle number and closed; the Else leaves
                ' Excel open for the user.
                If Bundled = True Then
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & (m_iReportBundNum) & ".xls")
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            Else
                ' No participants: a red notice is merged across A5:E5, and the first two columns
                ' are widened so it is readable.
                xlRange = xlSht.Range("A5:E5")
                With xlRange
                    .HorizontalAlignment = OfficeConst.xlleft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
                xlSht.Columns(1).ColumnWidth = 25
                xlSht.Columns(2).ColumnWidth = 25
                ' turn gridline off
                xlApp.ActiveWindow.DisplayGridLines = False
                Try
                    xlSht.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
                Catch

                End Try

                Try
                    xlSht.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception

                End Try

                If Bundled = True Then
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & (m_iReportBundNum) & ".xls")
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            End If
        End If
        ' Common cleanup resets the progress bar and releases the Range, Worksheet and Application
        ' references. GC.Collect then runs a collection straight after the references are dropped.
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ReleaseCOMObjects(xlRange)
        ReleaseCOMObjects(xlSht)
        ReleaseCOMObjects(xlApp)
        xmlMasterList = Nothing
        xmlParticipant = Nothing
        xmlPList = Nothing
        xmlSessions = Nothing
        xmlSession = Nothing
        partList = Nothing
        System.GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Excel limits worksheet names to 31 characters, so a longer title keeps only its first 31
    ''' characters; a shorter one is returned unchanged.
    ''' </summary>
    Private Function CheckReportNameLength(ByVal sRepName As String) As String
        If sRepName.Length > 31 Then
            sRepName = sRepName.Substring(0, 31)
        End If
        Return sRepName
    End Function

    ''' <summary>
    ''' Sets the base font, size and row height for every cell on the sheet before the report text
    ''' is written.
    ''' </summary>
    Private Sub SetExcelFontFormat(ByRef oSheet As Microsoft.Office.Interop.Excel.Worksheet)
        oSheet.Cells.Font.Size = 10
        oSheet.Cells.Font.Name = "Arial Unicode MS"
        oSheet.Columns.RowHeight = 12.75
    End Sub

    Public Structure RowsUsed
        Dim QRowsUsed As Integer
        Dim CorAnsRowsUsed As Integer
        ''' <summary>
        ''' Resets both row counters to zero.
        ''' </summary>
        Public Sub Init()
            QRowsUsed = 0
            CorAnsRowsUsed = 0
        End Sub

    End Structure

    Public Structure QuestionInfo
        Dim QText As String
        Dim QNumber As Integer
        Dim AllCorrectAns As String
        Dim Answers() As String
        Dim AnswerVals() As String

        ''' <summary>
        ''' Init leaves Answers and AnswerVals as Nothing, so they must be sized before they are
        ''' indexed.
        ''' </summary>
        Public Sub Init()
            QText = ""
            QNumber = 0
            AllCorrectAns = ""
            Answers = Nothing
            AnswerVals = Nothing

        End Sub
    End Structure

    Public Structure QuesPointInfo
        Dim CPoints As Boolean
        Dim IPoints As Boolean
        Dim CVal As Integer
        Dim IVal As Integer
        Public Sub Init()
            CPoints = False
            IPoints = False
            CVal = 0
            IVal = 0
        End Sub
    End Structure

    Public Structure CrossInfo
        ''' <summary>
        ''' Responses is a two-dimensional array of counts, and DemoTotals is one-dimensional.
        ''' </summary>
        Dim Responses(,) As Long
        Dim DemoTotals() As Long
        Dim DemoAnsCount As Long
        Dim QuesAnsCount As Long
    End Structure

    Public Structure DemoInfo
        Dim Question As String
        Dim Answers() As String
        Dim Responses() As String
    End Structure

    ''' <summary>
    ''' Some members share a value, for example xlDelimited and xlContinuous are both 1. A member's
    ''' meaning therefore depends on the property it is passed to.
    ''' </summary>
    Public Enum OfficeConst As Integer
        'Corresponds to the Constants in MSObjectLibrary_Word and MSObjectLibrary_Excel
        'Only a partial list
        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121
        xlDelimited = 1
        xlLandscape = 2
        xlContinuous = 1
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9
        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1
        msoPropertyTypeString = 4
        xlInsideHorizontal = 12
        xlInsideVertical = 11

    End Enum
    Public Structure RankItemInfo
        Dim Title As String
        Dim AxisInfo() As Double
    End Structure

    Public Structure RankingInfo
        Dim RankID As String
        Dim AxisTitles() As String
        Dim AxisScale As Double
        Dim RankItemsCount As Long
        Dim RankItems() As RankItemInfo
        Dim Used As Boolean
    End Structure

    Public Structure ResponseTimes
        Dim Times() As String
    End Structure


End Module
