' Builds the participant-list report in Excel from the session's TPSession.xml file. ExcelPartList
' loads the XML and has FillPartInfo gather the participants by location into a ParticipantList.
' It then writes one tab-separated line per participant into a string, while a progress bar on the
' main form tracks each location. The header row is split into columns with TextToColumns and the
' participant text is pasted below it through the clipboard, so clipboard contents are overwritten
' during the run. Columns whose data rows are empty are hidden and the others autofitted, and the
' workbook is either saved into the bundle folder or left open for the user.
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Module ReportingMethods

#Region "Participant List (XML)"

    '************************
    '*  Participant List    *
    '************************
    Sub ExcelPartList(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' The Excel instance is created before the XML is loaded, so it exists even when loading
        ' fails; the release calls at the end of the method dispose of it in that case.
        Dim xlapp As Excel.Application = New Excel.ApplicationClass
        Dim xlsheet As Excel.Worksheet
        Dim xlrange As Excel.Range
        Dim sList As String
        Dim sheet As String
        Dim SheetName As String
        Dim Header As String
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim aThree As System.Xml.XmlElement
        Dim aFour As System.Xml.XmlElement
        Dim aFive As System.Xml.XmlElement
        Dim aTwo As System.Xml.XmlElement
        Dim doc As New System.Xml.XmlDocument
        Dim QCount As Integer
        Dim QAVE As Integer
        Dim Parti As ParticipantList

        ' Create Progress Bar
        m_frmMain.PBar.Visible = True
        m_frmMain.PBar.Value = 0
        Cursor.Current = Cursors.WaitCursor


        Try
            ' The session file is read from the given folder. A load error is shown to the user
            ' and doc is cleared, which skips every report step below but still runs the cleanup
            ' at the end.
            doc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            doc = Nothing
        End Try

        If Not doc Is Nothing Then

            ' Fill Parti Structure
            '-------------------------------
            FillPartInfo(Parti, doc)

            ' Create the application for Excel
            '-------------------------
            xlapp.Workbooks.Add()

            sheet = CheckReportNameLength(DISPLAYTEXT("PListName"))

            ' Hide all sheets except sheet 1 and 
            ' Rename sheet 1 to the question
            '-------------------------------------
            For i = 1 To xlapp.ActiveWorkbook.Sheets.Count
                ' Only the first three sheets of the new workbook are touched: sheet 1 takes the
                ' report name, sheets 2 and 3 are hidden, and any further sheets stay as they are.
                Select Case i
                    Case 1
                        SheetName = xlapp.ActiveWorkbook.Sheets(i).name
                        xlapp.ActiveWorkbook.Sheets(SheetName).Name = sheet
                    Case 2
                        SheetName = xlapp.ActiveWorkbook.Sheets(i).name
                        xlapp.ActiveWorkbook.Sheets(SheetName).Visible = False
                    Case 3
                        SheetName = xlapp.ActiveWorkbook.Sheets(i).name
                        xlapp.ActiveWorkbook.Sheets(SheetName).Visible = False
                    Case Else
                End Select
            Next

            ' Set text format
            '-----------------
            xlsheet = xlapp.ActiveWorkbook.Sheets(sheet)
            xlsheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            SetExcelFontFormat(xlsheet)
            ' Text format on all columns keeps pasted values such as IDs as typed, so Excel does
            ' not turn them into numbers or dates.
            xlsheet.Columns.NumberFormat = "@"

            If Parti.HasParticipants Then

                ' Begin Looping
                '--------------------------------
                For x = 0 To UBound(Parti.Location)


                    ' Set Max of progress bar
                    '----------------------------
                    QAVE = UBound(Parti.Location(x).Participant) + 1
                    ' The bar's maximum and QCount restart for each location, so the bar fills
                    ' once per location; for a location with 40 participants it runs from 1 to 40.
                    m_frmMain.PBar.Maximum = QAVE

                    ' LOOP THRU ALL THE PARTICIPANTS
                    '--------------------------------
                    QCount = 0
                    For y = 0 To UBound(Parti.Location(x).Participant)
                        QCount += 1

                        'Increment progress bar
                        '------------------------------
                        Try
                            ' DoEvents lets the form process pending input before m_bCancelReport
                            ' is checked. The flag is reset before the early exit so the next
                            ' report does not start cancelled. Any exception inside this block is
                            ' swallowed and the loop goes on with the participant.
                            m_frmMain.PBar.Value = QCount
                            System.Windows.Forms.Application.DoEvents()
                            If m_bCancelReport = True Then
                                m_bCancelReport = False
                                ' On cancel the workbook is discarded unsaved, Excel quits, and
                                ' the same cleanup as at the end of the method runs before
                                ' leaving.
                                xlapp.ActiveWorkbook.Close(SaveChanges:=False)
                                xlapp.Quit()

                                ' Take away bar
                                '-------------------
                                m_frmMain.PBar.Value = 0
                                m_frmMain.PBar.Visible = False

                                'Release com Objects
                                '-------------------------
                                ReleaseCOMObjects(xlrange)
                                ReleaseCOMObjects(xlsheet)
                                ReleaseCOMObjects(xlapp)
                                aFive = Nothing
                                aFour = Nothing
                                aThree = Nothing
                                aTwo = Nothing
                                doc = Nothing
                                Parti = Nothing
                                GC.Collect()

                                ' Change cursor back to default
                                '---------------------------------
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                        Catch ex As Exception
                            ' nothing needed
                        End Try
                        System.Windows.Forms.Application.DoEvents()
                        ' Each participant line starts with UnitID, the location and ID, each
                        ' followed by a tab. A location named ALL in any letter case is shown with
                        ' the localized Feedback-All text.
                        sList = sList & Parti.Location(x).Participant(y).UnitID & Chr(9)
                        If Parti.LocIndex(x).ToUpper = "ALL" Then
                            sList = sList & DISPLAYTEXT("Feedback-All") & Chr(9)
                        Else
                            sList = sList & Parti.LocIndex(x) & Chr(9)
                        End If

                        sList = sList & Parti.Location(x).Participant(y).ID & Chr(9)

                        ' One cell is written per header entry: with three entries, fields 0 and 1
                        ' end with a tab and field 2 with CR LF, so each participant becomes one
                        ' row. The vote weight is written only when its numeric value is above
                        ' zero, and the DevID field is left blank but keeps its separator, so the
                        ' cells stay aligned with the header.
                        For z = 0 To Parti.HeaderIndex.Count - 1
                            If Parti.HeaderIndex(z) = DISPLAYTEXT("VoteWeight") Then
                                sList = sList & IIf(Val(Parti.Location(x).Participant(y).Pfields(z)) > 0, Parti.Location(x).Participant(y).Pfields(z), "")
                            ElseIf Parti.HeaderIndex(z) <> DISPLAYTEXT("DevID") Then
                                sList = sList & Parti.Location(x).Participant(y).Pfields(z)
                            End If
                            If z = Parti.HeaderIndex.Count - 1 Then
                                sList = sList & Chr(13) & Chr(10)
                            Else
                                sList = sList & Chr(9)
                            End If
                        Next
                    Next

                Next

                ' Create Header for excel report
                '-------------------------------
                Header = Header & DISPLAYTEXT("Dev#") & Chr(9)
                Header = Header & DISPLAYTEXT("Loc") & Chr(9)
                Header = Header & DISPLAYTEXT("DevID") & Chr(9)
                For x = 0 To Parti.HeaderIndex.Count - 1
                    If x = Parti.HeaderIndex.Count - 1 Then
                        Header = Header & Parti.HeaderIndex(x).Replace(Chr(9), "")
                    Else
                        Header = Header & Parti.HeaderIndex(x).Replace(Chr(9), "") & Chr(9)
                    End If
                Next

                '' Paste into Excel
                ''------------------------
                With xlsheet.Cells(6, 1) ' starts at row 6
                    ' The tab-separated header is written to A6 and split across row 6 by
                    ' TextToColumns on tabs.
                    .formular1c1 = Header
                    .TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, _
                            TAB:=True, Semicolon:=False)
                End With

                ' The participant text goes through the clipboard and is pasted at A7, where Excel
                ' splits tabs into columns and CR LF into rows. The clipboard is emptied
                ' afterwards.
                Clipboard.SetDataObject("")
                Clipboard.SetDataObject(sList)

                xlsheet.Cells(7, 1).Select()
                xlapp.ActiveSheet.Paste()
                Clipboard.SetDataObject("")

                'Title
                '-----------------------------
                xlrange = xlsheet.Range("A1:I1")
                With xlrange
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PListTitle")
                    .Font.Bold = True
                End With

                'Session Name
                '-----------------------------
                xlrange = xlsheet.Range("A3:I3")
                With xlrange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                    .Font.Bold = True
                End With

                'Created Date
                '-----------------------------
                xlrange = xlsheet.Range("A4:I4")
                With xlrange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                    .Font.Bold = True
                End With

                'Auto Fit
                '---------------------------------------------------------------------------
                For i = 1 To xlsheet.UsedRange.Columns.Count

                    ' ------------- Find the column letter -----------
                    If i < 27 Then
                        ' sList is reused here for the column letter, so column 5 gives E. From
                        ' column 27 on, a two-letter name is built from the result of
                        ' ReturnWholeNumber.
                        sList = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", i, 1)
                    Else
                        x = ReturnWholeNumber((i - 1) / 26)
                        sList = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", x, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", i - (26 * x), 1)
                    End If

                    ' Copy range of column to temp string
                    '--------------------------------------
                    xlsheet.Columns.Range(sList & 7 & ":" & sList & xlsheet.UsedRange.Rows.Count).Copy()
                    sList = Trim(CType(Clipboard.GetDataObject.GetData("System.String", True), String))
                    sList = Replace(sList, vbNewLine, "")
                    If sList = "" Then
                        'remove columns without info in them
                        If xlsheet.Cells(6, i).FormulaR1C1 <> "" Then
                            xlsheet.Columns(i).Hidden = True
                        End If
                    Else
                        xlsheet.Columns(i).AutoFit()
                    End If
                    ' Clearing sList and the clipboard before the next column keeps one column's
                    ' text from carrying over into the next check.
                    sList = ""
                    Clipboard.SetDataObject(CStr(""))
                Next

                ' The header in row 6 is bolded only across columns A to Z.
                xlsheet.Range("A6:Z6").Font.Bold = True
                xlsheet.Cells(1, 1).Select()
                xlapp.ActiveWindow.DisplayGridlines = False

                Try
                    xlsheet.PageSetup.Orientation = 2
                Catch ex As Exception
                    'nothing needed
                End Try
                Try
                    xlsheet.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception

                End Try

                ' A bundled report is saved as m_iReportBundNum plus .xls in the Bundle folder
                ' under USERAPPDATA, and Excel is closed. Otherwise Excel is shown and the
                ' workbook is left open for the user.
                If bundled Then
                    xlapp.ActiveWorkbook._SaveAs(Filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    xlapp.ActiveWorkbook.Close()
                    xlapp.Quit()
                Else
                    xlapp.Visible = True
                End If

            Else ' NO PARTICIPANTS
                'Build Error report
                '------------------------------------
                xlrange = xlsheet.Range("A5:I5")
                With xlrange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9 'Red color
                End With

                'Set the width of the columns Size
                '----------------------------------
                xlsheet.Columns(1).ColumnWidth = 25
                xlsheet.Columns(2).ColumnWidth = 25

                xlapp.ActiveWindow.DisplayGridlines = False
                Try
                    xlsheet.PageSetup.Orientation = 2
                Catch ex As Exception
                    'nothing needed
                End Try
                Try
                    xlsheet.PageSetup.CenterFooter = "Page &P of &N"
                Catch ex As Exception
                End Try
                If bundled Then
                    xlapp.ActiveWorkbook._SaveAs(Filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    xlapp.ActiveWorkbook.Close()
                    xlapp.Quit()
                Else
                    xlapp.Visible = True
                End If
            End If
        End If

        'Take away bar
        '-------------------
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False

        'Release com Objects
        '-------------------------
        ReleaseCOMObjects(xlrange)
        ReleaseCOMObjects(xlsheet)
        ReleaseCOMObjects(xlapp)
        aFive = Nothing
        aFour = Nothing
        aThree = Nothing
        aTwo = Nothing
        doc = Nothing
        Parti = Nothing
        GC.Collect()

        ' Change cursor back to default
        '---------------------------------
        Cursor.Current = Cursors.Default

    End Sub


#End Region

End Module
