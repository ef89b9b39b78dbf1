' Builds an Excel worksheet of per-participant session results from the TPSession.xml file in the
' given folder. The XML is loaded first, and then FillPartInfo and FillReportInfo fill the
' participant list and the per-location report entries. One tab-separated text block is built,
' made of a header row plus one row for each participant with responses, and it is pasted through
' the clipboard at row 6. Each data column is then read back through the clipboard so that empty
' columns can be hidden and the others autofitted. Rows of participants whose Attended value is
' "False" are recoloured. The m_Frmmain progress bar and the m_bCancelReport flag are checked once
' per participant, and the Bundled mode saves and closes the workbook instead of showing Excel.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the folder holding TPSession.xml. Graded adds a final total column, and ShowPoints
    ''' chooses points over percent for it. Bundled saves the file rather than showing it. Excel is
    ''' started here, before the XML is loaded, so a failed load still reaches the shared cleanup at
    ''' the end.
    ''' </summary>
    Public Sub ExcelPartResults(ByVal Path As String, ByVal Graded As Boolean, ByVal ShowPoints As Boolean, Optional ByVal Bundled As Boolean = False)
        Dim xlApp As Excel.Application = New Excel.ApplicationClass
        Dim xlRange As Excel.Range
        Dim xlWorkSheet As Excel.Worksheet
        Dim PartList As ParticipantList
        Dim m_Report() As ReportInfo
        Dim icol As Integer
        Dim iRow As Integer
        Dim NewLine As String
        Dim QuesNew As Integer
        Dim y2 As Integer
        Dim x2 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Z As Integer
        Dim ColValue As Integer
        Dim LocIdx As Integer
        Dim PartCount As Integer
        Dim Location() As String
        Dim MPerson As Integer
        Dim XMLDoc As New Xml.XmlDocument
        Dim ValueType As String
        Dim ValueText As String
        Dim ReportName As String
        Dim SheetName1 As String
        Dim SheetName2 As String
        Dim SheetName3 As String
        ' Holds one flag per emitted data row plus one spare last slot. A row's flag is set in the
        ' last slot before the array grows, so index k always maps to worksheet row 7 + k.
        Dim bgColor() As Boolean = New Boolean(0) {}
        Dim FoundResp As Boolean
        Dim XMLElement1 As Xml.XmlElement
        Dim XMLElement2 As Xml.XmlElement
        Dim XMLQuestionsE As Xml.XmlElement
        Dim XMLQuestion As Xml.XmlElement

        m_Frmmain.PBar.Visible = True
        m_Frmmain.PBar.Value = 0
        Cursor.Current = Cursors.WaitCursor
        Try
            ' If the load fails, the exception is shown and XMLDoc is set to Nothing, so the whole
            ' report is skipped and only the final cleanup runs.
            XMLDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            XMLDoc = Nothing
        End Try
        If XMLDoc IsNot Nothing Then
            FillPartInfo(PartList, XMLDoc)
            xlApp.Workbooks.Add()
            ' Only the first three sheets of the new workbook are touched. The first is renamed to
            ' the localized report name and becomes the target sheet, and the second and third are
            ' hidden.
            For ColValue = 1 To xlApp.ActiveWorkbook.Sheets.Count
                Select Case ColValue
                    Case 1
                        SheetName1 = xlApp.ActiveWorkbook.Sheets(ColValue).name
                        If Not Graded Then
                            ReportName = CheckReportNameLength(CStr(LanguageInitialization.DISPLAYTEXT("PResName")))
                            xlApp.ActiveWorkbook.Sheets(SheetName1).Name = ReportName
                            xlWorkSheet = xlApp.ActiveWorkbook.Sheets(ReportName)
                        Else
                            ReportName = CheckReportNameLength(CStr(LanguageInitialization.DISPLAYTEXT("PResNameGraded")))
                            xlApp.ActiveWorkbook.Sheets(SheetName1).Name = ReportName
                            xlWorkSheet = xlApp.ActiveWorkbook.Sheets(ReportName)
                        End If
                    Case 2
                        SheetName2 = xlApp.ActiveWorkbook.Sheets(ColValue).name
                        xlApp.ActiveWorkbook.Sheets(SheetName2).Visible = False
                    Case 3
                        SheetName3 = xlApp.ActiveWorkbook.Sheets(ColValue).name
                        xlApp.ActiveWorkbook.Sheets(SheetName3).Visible = False
                End Select
            Next
            ' The whole sheet is formatted as text so that pasted values such as device numbers
            ' stay exactly as written and are not converted by Excel.
            xlWorkSheet.Columns.NumberFormat = "@"
            xlWorkSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            SetExcelFontFormat(xlWorkSheet)
            ' Layout: row 1 holds the title, rows 3 and 4 hold the session name and creation time
            ' (each merged across A:I), row 5 holds a possible no-data message, row 6 holds the
            ' column headers, and data starts at row 7.
            xlRange = xlWorkSheet.Range("A1:I1")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                If Not Graded Then
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("PResTitle")
                Else
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("PResGradedTitle")
                End If
                .Font.Bold = True
            End With
            xlRange = xlWorkSheet.Range("A3:I3")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With
            xlRange = xlWorkSheet.Range("A4:I4")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With
            If PartList.HasParticipants Then
                ' Location is built parallel to m_Report so that Array.IndexOf on a participant's
                ' location name gives the index of that location's report entry.
                FillReportInfo(m_Report, XMLDoc, Graded, ShowPoints)
                If m_Report IsNot Nothing Then
                    ReDim Location(UBound(m_Report))
                    For ColValue = 0 To UBound(m_Report)
                        Location(ColValue) = m_Report(ColValue).Location
                    Next
                End If
                ' y2 counts columns for the later hide/autofit loop. With 2 extra headers, 3
                ' questions and a graded total it ends at 2 + 2 + 3 + 1 = 8, and that loop runs to
                ' y2 + 1 = 9, covering the 3 fixed columns, 2 extra headers, 3 questions and the
                ' total (columns A to I).
                y2 = 2
                NewLine = LanguageInitialization.DISPLAYTEXT("Dev#") & ControlChars.Tab & LanguageInitialization.DISPLAYTEXT("Loc") & ControlChars.Tab & LanguageInitialization.DISPLAYTEXT("DevID") & ControlChars.Tab
                For ColValue = 0 To PartList.HeaderIndex.Count - 1
                    ' Loc and Dev# headers are skipped because those values already sit in the
                    ' fixed columns. A DevID header still gets its own column here, but the row
                    ' loop leaves that cell blank.
                    If (PartList.HeaderIndex(ColValue) <> LanguageInitialization.DISPLAYTEXT("Loc") And PartList.HeaderIndex(ColValue) <> LanguageInitialization.DISPLAYTEXT("Dev#")) Then
                        NewLine = NewLine & PartList.HeaderIndex(ColValue) & ControlChars.Tab
                        y2 = y2 + 1
                    End If
                Next
                XMLQuestionsE = CType(XMLDoc.DocumentElement.SelectSingleNode("questions"), Xml.XmlElement)
                If XMLQuestionsE IsNot Nothing Then
                    QuesNew = 1
                    ' Each question becomes a numbered header such as "1) text". Type "M"
                    ' questions use the localized Moment label. Vertical-tab characters are
                    ' removed from other question text, and tabs are changed to spaces so the text
                    ' cannot split into extra cells when pasted.
                    For Each XMLElement1 In XMLQuestionsE.ChildNodes
                        If XMLElement1.GetAttribute("type") = "M" Then
                            ValueText = LanguageInitialization.DISPLAYTEXT("Moment")
                        Else
                            ValueText = Replace(XMLElement1.SelectSingleNode("text").InnerText, Chr(11), "")
                            ValueText = Replace(ValueText, ControlChars.Tab, " ")
                        End If
                        NewLine = NewLine & QuesNew & ") " & ValueText & ControlChars.Tab
                        QuesNew = QuesNew + 1
                        y2 = y2 + 1
                    Next
                End If
                ' The total column header appears only in graded mode, and CrLf ends the header
                ' row.
                If Graded Then
                    If ShowPoints Then
                        NewLine = NewLine & LanguageInitialization.DISPLAYTEXT("TotPts") & ControlChars.CrLf
                    Else
                        NewLine = NewLine & LanguageInitialization.DISPLAYTEXT("Tot%Cor") & ControlChars.CrLf
                    End If
                Else
                    NewLine = NewLine & ControlChars.CrLf
                End If
                y2 = y2 + 1
                For MPerson = 0 To UBound(PartList.Location)
                    ' The progress bar maximum is reset for each location, so the bar restarts for
                    ' every location. Z counts participants from 1.
                    PartCount = UBound(PartList.Location(MPerson).Participant)
                    m_Frmmain.PBar.Maximum = PartCount
                    Z = 0
                    For i = 0 To UBound(PartList.Location(MPerson).Participant)
                        Z = Z + 1
                        ' Any exception raised inside this block is ignored, and processing of the
                        ' participant continues.
                        Try
                            m_Frmmain.PBar.Value = Z
                            Application.DoEvents()
                            ' Cancelling closes the workbook without saving, quits Excel, releases
                            ' the references and exits directly, so the shared cleanup at the end
                            ' is not reached.
                            If m_bCancelReport Then
                                'Cancel report, undo values set / PMs, exit sub
                                m_bCancelReport = False
                                xlApp.ActiveWorkbook.Close(False)
                                xlApp.Quit()
                                m_Frmmain.PBar.Value = 0
                                m_Frmmain.PBar.Visible = False

                                ReleaseCOMObjects(xlRange)
                                ReleaseCOMObjects(xlWorkSheet)
                                ReleaseCOMObjects(xlApp)
                                xlRange = Nothing
                                xlWorkSheet = Nothing
                                xlApp = Nothing
                                XMLQuestionsE = Nothing
                                XMLElement2 = Nothing
                                XMLElement1 = Nothing
                                XMLQuestion = Nothing
                                XMLDoc = Nothing
                                GC.Collect()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                        Catch
                        End Try
                        Application.DoEvents()
                        ' LocIdx stays -1 when FillReportInfo produced no entries or the location
                        ' has no report entry, and such participants get no row.
                        If Location Is Nothing Then
                            LocIdx = -1
                        Else
                            LocIdx = Array.IndexOf(Location, PartList.LocIndex(MPerson))
                        End If
                        If LocIdx <> -1 Then
                            ' A row is written only when UnitID is positive, not beyond the upper
                            ' bound of PartResps, and has a non-empty Responses string. For
                            ' example, UnitID 0 is skipped, and so is UnitID 12 when PartResps
                            ' ends at 10.
                            If ((CDbl(PartList.Location(MPerson).Participant(i).UnitID) > 0) And m_Report(LocIdx).HasResponses = True) Then
                                If CDbl(PartList.Location(MPerson).Participant(i).UnitID) <= UBound(m_Report(LocIdx).PartResps) Then
                                    If m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses <> "" Then
                                        FoundResp = True
                                        ' Attended is compared as text. The flag goes into the
                                        ' current last slot of bgColor, which belongs to the row
                                        ' being built.
                                        If PartList.Location(MPerson).Participant(i).Attended = "False" Then
                                            bgColor(UBound(bgColor)) = True
                                        End If
                                        ' Column order is UnitID, location, participant ID, then
                                        ' one field per header in HeaderIndex order, matching the
                                        ' header row. A location named "ALL" in any letter case
                                        ' shows the localized Feedback-All text.
                                        NewLine = NewLine & PartList.Location(MPerson).Participant(i).UnitID & ControlChars.Tab
                                        If PartList.LocIndex(MPerson).ToUpper = "ALL" Then
                                            NewLine = NewLine & LanguageInitialization.DISPLAYTEXT("Feedback-All") & ControlChars.Tab
                                        Else
                                            NewLine = NewLine & PartList.LocIndex(MPerson) & ControlChars.Tab
                                        End If
                                        NewLine = NewLine & PartList.Location(MPerson).Participant(i).ID & ControlChars.Tab 'PM
                                        For j = 0 To (PartList.HeaderIndex.Count - 1)
                                            If (StrConv(PartList.HeaderIndex(j), VbStrConv.Uppercase) <> UCase(LanguageInitialization.DISPLAYTEXT("Loc")) And StrConv(PartList.HeaderIndex(j), VbStrConv.Uppercase) <> UCase(LanguageInitialization.DISPLAYTEXT("Dev#"))) Then
                                                ' HeaderNameHash maps a header name to its index in
                                                ' Pfields. VoteWeight is written only when Val of
                                                ' the field is above zero, so "0" or non-numeric
                                                ' text gives an empty cell and "2.5" gives 2.5.
                                                If PartList.HeaderIndex(j) = LanguageInitialization.DISPLAYTEXT("VoteWeight") Then
                                                    NewLine = NewLine & IIf(Val(PartList.Location(MPerson).Participant(i).Pfields(CInt(PartList.HeaderNameHash(PartList.HeaderIndex(j))))) > 0, PartList.Location(MPerson).Participant(i).Pfields(CInt(PartList.HeaderNameHash(PartList.HeaderIndex(j)))) & ControlChars.Tab, ControlChars.Tab)
                                                ElseIf PartList.HeaderIndex(j) = LanguageInitialization.DISPLAYTEXT("DevID") Then
                                                    NewLine = NewLine & ControlChars.Tab
                                                Else
                                                    NewLine = NewLine & PartList.Location(MPerson).Participant(i).Pfields(CInt(PartList.HeaderNameHash(PartList.HeaderIndex(j)))) & ControlChars.Tab 'PFields
                                                End If
                                            End If
                                        Next
                                        ' Semicolon separators become tabs first, so each answer
                                        ' lands in its own question column. Then the markers "¤"
                                        ' and "|smicln|" become ";", "§" and "|cma|" become ",",
                                        ' and "¬" and "|slsh|" become "/". Doing the separator
                                        ' step first keeps restored semicolons from turning into
                                        ' tabs. For example, "A;B¤C" becomes "A", tab, "B;C". The
                                        ' converted text is written back into m_Report.
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, ";", ControlChars.Tab)
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "¤", ";")
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "§", ",")
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "¬", "/")
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "|smicln|", ";")
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "|cma|", ",")
                                        m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses = Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, "|slsh|", "/")
                                        ' Line breaks are removed so that each participant stays
                                        ' on a single worksheet row.
                                        NewLine = NewLine & Replace(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).Responses, ControlChars.CrLf, "")
                                        If Graded Then
                                            If ShowPoints Then
                                                NewLine = NewLine & m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).PTotal & ControlChars.CrLf
                                            Else
                                                ' The percent is CTotal / m_iCTotal × 100, rounded
                                                ' to 2 decimals. For example, 7 of 8 gives 87.5%. A
                                                ' zero m_iCTotal writes the localized 0% text
                                                ' instead of dividing.
                                                If m_iCTotal = 0 Then
                                                    NewLine = NewLine & LanguageInitialization.DISPLAYTEXT("0%") & ControlChars.CrLf
                                                Else
                                                    NewLine = NewLine & Math.Round((CDbl(m_Report(LocIdx).PartResps(CInt(PartList.Location(MPerson).Participant(i).UnitID)).CTotal) / m_iCTotal) * 100, 2) & "%" & ControlChars.CrLf
                                                End If

                                            End If

                                        Else
                                            NewLine = NewLine & ControlChars.CrLf
                                        End If
                                        ' Growing the array after each written row gives the next
                                        ' row a fresh last slot for its flag.
                                        ReDim Preserve bgColor(UBound(bgColor) + 1)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                ' FoundResp stays False when no participant produced a row, and then only the
                ' no-response message is written.
                If FoundResp Then
                    xlWorkSheet.Columns(3).NumberFormat = "@"
                    ' The text block is pasted at A6. Excel splits tabs into columns and CrLf into
                    ' rows, so the header lands in row 6 and participants in rows 7 onward. Any
                    ' text the user had on the clipboard is replaced and then cleared.
                    Clipboard.SetDataObject("")
                    Clipboard.SetDataObject(NewLine)
                    xlWorkSheet.Cells(6, 1).Select()
                    xlApp.ActiveSheet.Paste()
                    Clipboard.SetDataObject("")
                    ' Setting the width through the entire row applies width 5 to every column.
                    ' The autofit loop below then widens each column that has data.
                    xlWorkSheet.Cells(6, 1).entirerow.font.bold = True
                    xlWorkSheet.Cells(6, 1).entirerow.columnwidth = 5
                    x = 1
                    y = 0
                    ' For each column, the data below the header is copied and read back as text.
                    ' A column with no text is hidden, and any other column is autofitted. Columns
                    ' 1 to 21 are handled by letter. After that, x and y build the letter name.
                    For ColValue = 1 To y2 + 1
                        If ColValue <= 21 Then
                            NewLine = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", ColValue, 1)
                            ' Because row 1 holds the title, the UsedRange row count equals the
                            ' last used row. The copy therefore covers row 7 to the last data row
                            ' and excludes the header, so a column that has a header but no data
                            ' is hidden.
                            xlWorkSheet.Columns.Range(NewLine & 7 & ":" & NewLine & xlWorkSheet.UsedRange.Rows.Count).Copy()
                            NewLine = Trim(Clipboard.GetDataObject.GetData("System.String", True))
                            NewLine = Replace(NewLine, ControlChars.CrLf, "")
                            If NewLine = "" Then
                                xlWorkSheet.Columns(ColValue).Hidden = True
                            Else
                                xlWorkSheet.Columns(ColValue).AutoFit()
                            End If
                            NewLine = ""
                            Clipboard.SetDataObject("")
                        End If
                        ' x advances on every pass, including the first 21, so at column 22 it is
                        ' 22 and gives "V". After column 26 ("Z") x wraps to 1 and y becomes 1, so
                        ' column 27 gives "AA" and column 28 gives "AB". Names are built with at
                        ' most two letters.
                        If ColValue > 21 Then
                            If y = 0 Then
                                NewLine = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", x, 1)
                            Else
                                NewLine = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", y, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", x, 1)
                            End If
                            xlWorkSheet.Columns.Range(NewLine & 7 & ":" & NewLine & xlWorkSheet.UsedRange.Rows.Count).Copy()
                            NewLine = Trim(Clipboard.GetDataObject.GetData("System.String", True))
                            NewLine = Replace(NewLine, ControlChars.CrLf, "")
                            ' Errors from hiding or autofitting columns past the 21st are ignored,
                            ' and the loop goes on to the next column.
                            Try
                                If NewLine = "" Then
                                    xlWorkSheet.Columns(ColValue).Hidden = True
                                Else
                                    xlWorkSheet.Columns(ColValue).AutoFit()
                                End If
                            Catch ex As Exception
                            End Try
                            NewLine = ""
                            Clipboard.SetDataObject("")
                        End If
                        x = x + 1
                        If x = 27 Then
                            x = 1
                            y = y + 1
                        End If
                    Next
                    ' The loop stops before the spare last slot. For example, flag index 2
                    ' recolours row 9 to font colour index 48.
                    For ColValue = 0 To UBound(bgColor) - 1
                        If bgColor(ColValue) = True Then
                            xlWorkSheet.Rows(7 + ColValue).font.colorindex = 48
                        End If
                    Next
                Else
                    ' When no participant had responses, no header or data is written. Only the
                    ' message in row 5 appears, with the first two columns widened so it can be
                    ' read.
                    xlRange = xlWorkSheet.Range("A5:I5")
                    With xlRange
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("PResNoResp")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                    xlWorkSheet.Columns(1).ColumnWidth = 25
                    xlWorkSheet.Columns(2).ColumnWidth = 25
                End If
                ' A1 is selected so the view opens at the top. In the footer, &P and &N are the
                ' Excel codes for the page number and the page count. Errors from the page setup
                ' calls are ignored.
                xlWorkSheet.Cells(1, 1).Select()
                xlApp.ActiveWindow.DisplayGridlines = False
                Try
                    xlWorkSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try
                Try
                    xlWorkSheet.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception
                End Try
                If Bundled Then
                    ' In Bundled mode the workbook is saved as
                    ' USERAPPDATA\Bundle\<m_iReportBundNum>.xls, closed, and Excel is quit.
                    ' Otherwise Excel is made visible and the workbook is left open for the user.
                    xlApp.ActiveWorkbook._SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            Else
                ' When there are no participants, the same message layout is used with the
                ' no-participant text, and the same save-or-show choice follows.
                xlRange = xlWorkSheet.Range("A5:I5")
                With xlRange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = LanguageInitialization.DISPLAYTEXT("PResNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
                xlWorkSheet.Columns(1).ColumnWidth = 25
                xlWorkSheet.Columns(2).ColumnWidth = 25
                xlApp.ActiveWindow.DisplayGridlines = False
                Try
                    xlWorkSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try
                Try
                    xlWorkSheet.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception
                End Try
                If Bundled Then
                    xlApp.ActiveWorkbook._SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            End If
        End If
        ' This cleanup runs after both finished layouts and after a failed XML load. It resets the
        ' progress bar, releases the COM references, clears the XML references, forces a garbage
        ' collection and restores the cursor.
        m_Frmmain.PBar.Value = 0
        m_Frmmain.PBar.Visible = False
        ReleaseCOMObjects(xlRange)
        ReleaseCOMObjects(xlWorkSheet)
        ReleaseCOMObjects(xlApp)
        xlRange = Nothing
        xlWorkSheet = Nothing
        xlApp = Nothing
        XMLQuestionsE = Nothing
        XMLElement2 = Nothing
        XMLElement1 = Nothing
        XMLQuestion = Nothing
        XMLDoc = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

End Module
