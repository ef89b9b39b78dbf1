' Builds an Excel workbook that reports ranking results. One visible sheet holds a title block,
' then for each ranking returned by GetRankingInfo: a criteria block, a table of ranked items with
' one to three value columns, and a chart built from the values just written to that table. A
' single row counter, TempRow, carries the layout down through every ranking, and the chart step
' reads its data back out of the table rows, so each table must be filled before its chart is
' built. The main form's progress bar and the shared cancel flag are polled once per ranking. At
' the end the workbook is either saved into the bundle folder with Excel closed, or left open for
' the user, and the COM references are dropped.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop.Word
Imports System.Reflection
Imports System.IO
Partial Public Module ReportingMethods

#Region "Ranking Summary Excel"
    '**************************************************************************
    '   This routine is similar to the Multi Session Summary Export routine
    '   It creates an Excel file for the active session set and then goes
    '   through the slides and pulls in the needed values.
    '**************************************************************************
    Public Sub ExcelRanking(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        ' Starts a new Excel instance for this routine alone. Each way out (the cancel branch, the
        ' bundled save and the normal end) either quits it or hands it to the user, so a new exit
        ' path must do the same or an Excel process is left running.
        Dim excel As Excel.Application = New Excel.ApplicationClass
        Dim objworkbook As String
        Dim objWorksheet As Excel.Worksheet
        Dim oRng As Excel.Range
        Dim i, k As Integer
        Dim ChartObj, ChartObj1 As Excel.ChartObject
        Dim objSeries As Excel.Series
        Dim xlChart As Excel.Chart
        Dim xlCategoryAxis As Excel.Axis
        Dim xlValueAxis As Excel.Axis
        Dim objExcelAxis As Excel.Axis
        Dim strChartTitle As String

        Dim tempstr As String
        Dim RankName As String
        Dim RankInfo() As RankingInfo
        Dim Multileveltitle As Boolean = False
        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Running DoEvents right after setting the wait cursor lets the cursor change show before
        ' the long run of blocking COM calls starts.
        System.Windows.Forms.Application.DoEvents()

        ' Workbooks.Add makes the new workbook the active one, and every later step works through
        ' ActiveWorkbook and ActiveWindow, so nothing may activate another workbook before the
        ' report is finished.
        excel.Workbooks.Add()

        ' The same checked value is used to rename the first sheet and, further down, to look that
        ' sheet up again by name, so both uses must keep receiving the identical string.
        RankName = CheckReportNameLength(DISPLAYTEXT("RankName"))

        ' Only the first three sheets are handled: sheet 1 is renamed to hold the report and
        ' sheets 2 and 3 are hidden. A workbook created with more default sheets keeps the extras
        ' visible, and one created with fewer just never reaches those branches.
        For i = 1 To excel.ActiveWorkbook.Sheets.Count
            If i = 1 Then
                objworkbook = excel.ActiveWorkbook.Sheets(i).name
                excel.ActiveWorkbook.Sheets(objworkbook).Name = RankName
            ElseIf i = 2 Then
                objworkbook = excel.ActiveWorkbook.Sheets(i).name
                excel.ActiveWorkbook.Sheets(objworkbook).Visible = False
            ElseIf i = 3 Then
                objworkbook = excel.ActiveWorkbook.Sheets(i).name
                excel.ActiveWorkbook.Sheets(objworkbook).Visible = False
            End If


        Next i

        '   Set the Active Worksheet to the sheet we will be manipulating.
        objWorksheet = excel.ActiveWorkbook.Sheets(RankName)
        SetExcelFontFormat(objWorksheet)


        '   Formatting of the excel file starts here.  
        '   The final call is to give the user the ability to view and save the file.
        oRng = objWorksheet.Range("A1:I1")
        ' Rows 1, 3 and 4 form the header block, each merged across A:I. Row 7 is kept for the
        ' no-ranking message and ranking data starts at row 8, where TempRow begins.
        With oRng
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("RankTitle")
            .Font.Bold = True
        End With
        oRng = objWorksheet.Range("A3:I3")
        With oRng
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With
        oRng = objWorksheet.Range("A4:I4")
        With oRng
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            .Merge()
            ' Date and time are taken when the report runs, in the current culture's short
            ' formats.
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' RankInfo is read only when GetRankingInfo returns True. Rankings are read from index 1
        ' up to UBound, so element 0 is never shown, and an array whose upper bound is 0 counts as
        ' having no rankings.
        If (GetRankingInfo(Path, RankInfo)) Then
            Dim TempRow As Integer = 8

            '   Adjust the size of the title column.
            objWorksheet.Columns(1).ColumnWidth = 12
            Dim myrow As Integer
            Dim mycol As Integer

            'view record count in progress bar
            m_frmMain.PBar.Visible = True
            ' The bar's maximum is the upper bound, and its value steps from 1 to that bound as
            ' each ranking starts, so it reaches the end on the last one.
            m_frmMain.PBar.Maximum = UBound(RankInfo, 1)


            If (UBound(RankInfo, 1) > 0) Then
                For myrow = 1 To UBound(RankInfo, 1)

                    'increment progress bar
                    m_frmMain.PBar.Value = myrow

                    System.Windows.Forms.Application.DoEvents()

                    ' The flag is checked right after DoEvents, which lets pending UI events run.
                    ' It is cleared here so a later report does not start already cancelled. The
                    ' workbook is then closed without saving, Excel quits, the progress bar is
                    ' reset and the references are dropped before leaving.
                    If (m_bCancelReport = True) Then
                        m_bCancelReport = False

                        excel.ActiveWorkbook.Close(False)

                        excel.Quit()

                        m_frmMain.PBar.Value = 0
                        m_frmMain.PBar.Visible = False

                        ReleaseCOMObjects(oRng)
                        ReleaseCOMObjects(objWorksheet)
                        ReleaseCOMObjects(excel)
                        ReleaseCOMObjects(ChartObj1)

                        excel = Nothing
                        objWorksheet = Nothing
                        oRng = Nothing
                        ChartObj = Nothing

                        ' Forcing a collection after dropping the references lets the runtime
                        ' release its COM wrappers, so the Excel process can end.
                        GC.Collect()

                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        Exit Sub

                    End If

                    ' Writes up to three criterion rows. An empty second axis title ends the loop
                    ' straight away, so the third title is never shown unless the second is set.
                    ' An empty third title ends it after two rows.
                    For mycol = 1 To 3
                        If (mycol = 2 And RankInfo(myrow).AxisTitles(2) = "") Then
                            Exit For
                        End If
                        If (mycol = 3 And RankInfo(myrow).AxisTitles(3) = "") Then
                            Exit For
                        End If

                        Select Case mycol
                            Case 1
                                ' The first label depends on whether a second axis exists: a
                                ' single criterion gets the plain criterion label, otherwise it is
                                ' labelled as the X criterion.
                                If (RankInfo(myrow).AxisTitles(2) <> "") Then
                                    tempstr = DISPLAYTEXT("RankXCrit") & ":"
                                Else
                                    tempstr = DISPLAYTEXT("RankCrit") & ":"
                                End If
                            Case 2
                                tempstr = DISPLAYTEXT("RankYCrit") & ":"
                            Case 3
                                tempstr = DISPLAYTEXT("RankZCrit") & ":"
                        End Select

                        oRng = objWorksheet.Range("A" & TempRow & ":A" & TempRow)
                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = True
                            .FormulaR1C1 = tempstr
                        End With

                        ' Long text gets extra merged rows so the wrapped value has room.
                        ' linecount is the length divided by 45, rounded by CInt, which rounds
                        ' halves to even. For a 100-character title, 100/45 = 2.22 gives 2, so
                        ' B8:F10 is merged and TempRow moves on 2 rows before the usual +1. A
                        ' 60-character title gives 1.33, so 1. The length tested is that of
                        ' AxisTitles(1) for every criterion row.
                        If (Len(RankInfo(myrow).AxisTitles(1)) > 45) Then
                            Dim linecount As Integer = CInt(Len(RankInfo(myrow).AxisTitles(1)) / 45)

                            oRng = objWorksheet.Range("B" & TempRow & ":F" & TempRow + linecount)
                            TempRow = TempRow + linecount

                        Else
                            oRng = objWorksheet.Range("B" & TempRow & ":F" & TempRow)

                        End If

                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = False
                            .FormulaR1C1 = RankInfo(myrow).AxisTitles(mycol)
                        End With
                        TempRow = TempRow + 1
                    Next
                    ' One blank row separates the criteria from the axis-maximum row or the item
                    ' table.
                    TempRow = TempRow + 1

                    ' The axis-maximum row appears only for rankings with at least two axes, and
                    ' it is followed by one blank row, hence the +2.
                    If (RankInfo(myrow).AxisTitles(2) <> "") Then

                        oRng = objWorksheet.Range("A" & TempRow & ":A" & TempRow)
                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = True
                            .FormulaR1C1 = DISPLAYTEXT("RankAxMax") & ":"
                        End With

                        oRng = objWorksheet.Range("B" & TempRow & ":F" & TempRow)
                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = False
                            .FormulaR1C1 = RankInfo(myrow).AxisScale
                        End With

                        TempRow = TempRow + 2

                    End If

                    ' Header row of the item table. Item names span A:E under a double bottom
                    ' border, then there is one value column per axis in F, G and H. The F heading
                    ' reads as plain values for a single-axis ranking and as X otherwise.
                    oRng = objWorksheet.Range("A" & TempRow & ":E" & TempRow)
                    With oRng
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                        .WrapText = True
                        .MergeCells = False
                        .Merge()

                        .Font.Bold = True
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                        .FormulaR1C1 = DISPLAYTEXT("RankListItems")
                    End With

                    oRng = objWorksheet.Range("F" & TempRow & ":F" & TempRow)
                    With oRng
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                        .Merge()
                        If (RankInfo(myrow).AxisTitles(3) = "" And RankInfo(myrow).AxisTitles(2) = "") Then
                            .FormulaR1C1 = DISPLAYTEXT("RankVals")
                        Else
                            .FormulaR1C1 = DISPLAYTEXT("RankX")
                        End If
                        .Font.Bold = True
                    End With

                    If (RankInfo(myrow).AxisTitles(2) <> "") Then
                        oRng = objWorksheet.Range("G" & TempRow & ":G" & TempRow)
                        With oRng
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .Merge()
                            .FormulaR1C1 = DISPLAYTEXT("RankY")
                            .Font.Bold = True
                        End With
                    End If
                    If (RankInfo(myrow).AxisTitles(3) <> "") Then
                        oRng = objWorksheet.Range("H" & TempRow & ":H" & TempRow)
                        With oRng
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .Merge()
                            .FormulaR1C1 = DISPLAYTEXT("RankZ")
                            .Font.Bold = True
                        End With

                    End If

                    TempRow = TempRow + 1
                    ' ChartRow keeps the first item row so the chart step can read the values back
                    ' in the same order the items are written.
                    Dim ChartRow As Integer = TempRow

                    ' Items are read from index 1 to RankItemsCount, one row each. Column F always
                    ' gets AxisInfo(1); G and H are filled only when the matching axis title is
                    ' set, matching the headers above.
                    For mycol = 1 To RankInfo(myrow).RankItemsCount
                        oRng = objWorksheet.Range("A" & TempRow & ":E" & TempRow)
                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = False
                            .FormulaR1C1 = RankInfo(myrow).RankItems(mycol).Title
                        End With

                        oRng = objWorksheet.Range("F" & TempRow & ":F" & TempRow)
                        With oRng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            .Font.Bold = False
                            .FormulaR1C1 = RankInfo(myrow).RankItems(mycol).AxisInfo(1)
                        End With

                        If (RankInfo(myrow).AxisTitles(2) <> "") Then
                            oRng = objWorksheet.Range("G" & TempRow & ":G" & TempRow)
                            With oRng
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .Font.Bold = False
                                .FormulaR1C1 = RankInfo(myrow).RankItems(mycol).AxisInfo(2)
                            End With
                        End If
                        If (RankInfo(myrow).AxisTitles(3) <> "") Then
                            oRng = objWorksheet.Range("H" & TempRow & ":H" & TempRow)
                            With oRng
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .Font.Bold = False
                                .FormulaR1C1 = RankInfo(myrow).RankItems(mycol).AxisInfo(3)
                            End With
                        End If
                        TempRow = TempRow + 1

                    Next

                    ' With page breaks enabled, a break goes after the table. A second one is
                    ' added after the chart, so each table and each chart can start a fresh
                    ' printed page.
                    If TPReportsOther.m_frmMain.ChkPrintPageBreaks.Checked Then
                        excel.ActiveWindow.SelectedSheets.HPageBreaks.Add(objWorksheet.Rows(TempRow))
                    End If


                    ' Any error while building the chart is swallowed, and the loop moves on to
                    ' the next question. After an error TempRow still moves 28 rows past where
                    ' the table ended.
                    Dim ChartTopRow As Integer = TempRow
                    Try
                        ' The chart's top is given in points as TempRow * 12.875, treating each
                        ' row as 12.875 points high. At 305 points tall the chart covers about 24
                        ' such rows (305 / 12.875 = 23.7), and TempRow later moves 28 rows on so
                        ' the next ranking starts below it. Left is 10 points and width 610
                        ' points.
                        ChartObj = objWorksheet.ChartObjects.Add(10, TempRow * 12.875, 610, 305)
                        ' Pointing the new chart at A1 gives it a starting source. Each series
                        ' used is then set to literal arrays, so the plotted values are array
                        ' constants rather than references to the item cells.
                        ChartObj.Chart.SetSourceData(objWorksheet.Range("A1"))
                        With ChartObj.Chart

                            With .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                                .MinimumScale = 1
                                ' Val turns the scale text into a number for the first value-axis
                                ' setup. With two or more axes these limits are set again further
                                ' down.
                                .MaximumScale = Val(RankInfo(myrow).AxisScale)
                            End With

                            ' One series per item. A series is added only when the chart has fewer
                            ' than k series, so any series created from the A1 source is reused as
                            ' series 1 instead of being duplicated.
                            For k = 1 To RankInfo(myrow).RankItemsCount

                                If k > .SeriesCollection.Count Then
                                    .SeriesCollection.NewSeries()
                                End If

                                objSeries = .SeriesCollection(k)

                                If (RankInfo(myrow).AxisTitles(2) <> "") Then
                                    ' Values are copied from the cells just written and wrapped as
                                    ' one-element array constants, so a cell holding 4 gives the
                                    ' formula ={4}. With two axes, X comes from column F and Y
                                    ' from column G. The series name is always the item title in
                                    ' column A.
                                    objSeries.XValues = "={" & objWorksheet.Cells(ChartRow, 6).Value & "}"
                                    objSeries.Values = "={" & objWorksheet.Cells(ChartRow, 7).Value & "}"
                                    objSeries.Name = objWorksheet.Cells(ChartRow, 1).Value
                                Else
                                    ' With a single axis every item sits at X = 0, and its only
                                    ' value, from column F, is the plotted value.
                                    objSeries.XValues = "={0}"
                                    objSeries.Values = "={" & objWorksheet.Cells(ChartRow, 6).Value & "}"
                                    objSeries.Name = objWorksheet.Cells(ChartRow, 1).Value
                                End If
                                ' A third axis turns each series into a bubble series whose size
                                ' is read from column H of the same item row.
                                If (RankInfo(myrow).AxisTitles(3) <> "") Then
                                    objSeries.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBubble
                                    objSeries.BubbleSizes = "={" & objWorksheet.Cells(ChartRow, 8).Value & "}"
                                End If

                                ChartRow = ChartRow + 1
                            Next

                            ' Chart type follows which axis titles are set: no second or third
                            ' axis gives a clustered 3-D column chart, any third axis a bubble
                            ' chart, and a second axis alone an XY scatter.
                            If (RankInfo(myrow).AxisTitles(3) = "" And RankInfo(myrow).AxisTitles(2) = "") Then
                                .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumnClustered


                            ElseIf (RankInfo(myrow).AxisTitles(3) <> "") Then
                                .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBubble


                            Else
                                .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlXYScatter


                            End If

                            ' Set the chart's Area.
                            .ChartArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)

                            .ChartArea.Fill.Visible = MsoTriState.msoTrue

                            ' Set the foreground color of the chart's fill.
                            .ChartArea.Fill.ForeColor.SchemeColor = 58

                            ' Set the background color of the chart's fill.
                            .ChartArea.Fill.BackColor.SchemeColor = 34

                            ' Set the plot area's border to none
                            .PlotArea.Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                            .PlotArea.Interior.ColorIndex = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone

                            ' Set the border of the value axis.
                            Dim axisGridLines As Object

                            ' default formatting
                            axisGridLines = .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).Border
                            With axisGridLines
                                .Weight = 1
                                .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With

                            ' Set the tick label position in the value axes.
                            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkCross
                            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNextToAxis

                            ' For rankings with a second axis, both axes run from 0 to AxisScale,
                            ' with the major unit at half the scale and the axes crossing at 0.
                            ' With AxisScale 10 the major gridlines fall at 0, 5 and 10, and minor
                            ' ticks every 0.5. This replaces the minimum of 1 set when the chart
                            ' was created.
                            If (RankInfo(myrow).AxisTitles(2) <> "") Then
                                With ChartObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                                    .MinimumScale = 0
                                    .MaximumScale = RankInfo(myrow).AxisScale
                                    .MinorUnit = 0.5
                                    .MajorUnit = RankInfo(myrow).AxisScale / 2
                                    .Crosses = Microsoft.Office.Interop.Excel.XlAxisCrosses.xlAxisCrossesCustom
                                    .CrossesAt = 0
                                    .ReversePlotOrder = False
                                    .ScaleType = Microsoft.Office.Interop.Excel.XlScaleType.xlScaleLinear
                                    .DisplayUnit = Microsoft.Office.Interop.Excel.XlDisplayUnit.xlNone
                                End With
                            End If

                            If (RankInfo(myrow).AxisTitles(2) <> "") Then

                                axisGridLines = .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).Border
                                ' Set the weight of the border.
                                axisGridLines.Weight = 1
                                ' Set the style of the border.
                                axisGridLines.LineStyle = Microsoft.Office.Interop.Excel.Constants.xlAutomatic

                                ' Set the tick label position in the category axes.
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkCross
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNextToAxis

                                With ChartObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                                    .MinimumScale = 0
                                    .MaximumScale = RankInfo(myrow).AxisScale
                                    .MinorUnit = 0.5
                                    .MajorUnit = RankInfo(myrow).AxisScale / 2
                                    .Crosses = Microsoft.Office.Interop.Excel.XlAxisCrosses.xlAxisCrossesCustom
                                    .CrossesAt = 0
                                    .ReversePlotOrder = False
                                    .ScaleType = Microsoft.Office.Interop.Excel.XlScaleType.xlScaleLinear
                                    .DisplayUnit = Microsoft.Office.Interop.Excel.XlDisplayUnit.xlNone
                                End With


                            Else

                                ' In the single-axis case every point shares X = 0, so the
                                ' category tick marks and labels are hidden.
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                                .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNone

                            End If


                            xlChart = ChartObj.Chart
                            ' A bubble chart is titled with the bubble-size label followed by the
                            ' third axis title. When the second axis is also set, the branch below
                            ' only adds axis titles, so that title stays. Otherwise the chart
                            ' title is replaced by the first criterion text.
                            If (RankInfo(myrow).AxisTitles(3) <> "") Then
                                xlChart.HasTitle = True

                                strChartTitle = LanguageInitialization.DISPLAYTEXT("RankBubbSz")

                                xlChart.ChartTitle.Characters.Text = LanguageInitialization.DISPLAYTEXT("RankBubbSz") & " " & RankInfo(myrow).AxisTitles(3)
                            End If

                            ' With two or more axes the criteria name the axes: AxisTitles(1) on
                            ' the category (X) axis and AxisTitles(2) on the value (Y) axis,
                            ' matching the columns F and G the series were built from.
                            If (RankInfo(myrow).AxisTitles(2) <> "") Then
                                xlChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).HasTitle = True
                                xlChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = RankInfo(myrow).AxisTitles(1)
                                xlChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).HasTitle = True
                                xlChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = RankInfo(myrow).AxisTitles(2)
                            Else
                                xlChart.HasTitle = True
                                xlChart.ChartTitle.Characters.Text = RankInfo(myrow).AxisTitles(1)
                            End If
                            xlChart = Nothing

                            ' Major gridlines are turned on for both axes and minor gridlines off.
                            ' These lines run for every chart type picked above.
                            xlCategoryAxis = ChartObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                            With xlCategoryAxis
                                .HasMajorGridlines = True
                                .HasMinorGridlines = False
                            End With

                            xlValueAxis = ChartObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                            With xlValueAxis
                                .HasMajorGridlines = True
                                .HasMinorGridlines = False
                            End With

                            ' Bubble charts show each bubble's size as a data label, without a
                            ' legend key beside it.
                            If (RankInfo(myrow).AxisTitles(3) <> "") Then
                                .ApplyDataLabels(Microsoft.Office.Interop.Excel.XlDataLabelsType.xlDataLabelsShowBubbleSizes, False)
                            End If

                        End With
                        ' Moves past the 28 rows reserved for the chart. The Catch branch sets the
                        ' same value from ChartTopRow, so the layout below is identical whether or
                        ' not chart building failed.
                        TempRow = TempRow + 28
                        If TPReportsOther.m_frmMain.ChkPrintPageBreaks.Checked Then
                            excel.ActiveWindow.SelectedSheets.HPageBreaks.Add(objWorksheet.Rows(TempRow))
                        End If
                    Catch ex As Exception
                        TempRow = ChartTopRow + 28
                    End Try
                Next
            Else
                ' An array with no rankings past index 0 gets the same message as a failed
                ' GetRankingInfo, in row 7, just above where ranking data would start.
                oRng = objWorksheet.Range("A7:I7")
                With oRng
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("RankNoRank")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With

            End If
            ' Every drawing object on the sheet, including each chart added above, gets rounded
            ' corners and a shadow. This runs once after all rankings, not per chart.
            For i = 1 To (objWorksheet.DrawingObjects.Count)

                objWorksheet.DrawingObjects(i).RoundedCorners = True
                objWorksheet.DrawingObjects(i).Shadow = True

            Next

        Else
            ' Same no-ranking message as the empty-array case, written when GetRankingInfo returns
            ' False.
            oRng = objWorksheet.Range("A7:I7")
            With oRng
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("RankNoRank")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With

        End If
        Try
            ' &P and &N are Excel footer codes for the current page number and the total page
            ' count. Any PageSetup error is ignored so the report still finishes.
            objWorksheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
        End Try


        ' Go to the workbook's "Properties" section
        excel.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("RankName"))

        ' Hiding gridlines on the window leaves the merged cells and double borders as the only
        ' visible lines.
        excel.ActiveWindow.DisplayGridlines = False
        '   Change the page orientation to landscape for easier viewing.
        Try
            objWorksheet.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
        Catch ex As Exception
        End Try

        ' Bundled output is saved in the Bundle folder under USERAPPDATA, named by the current
        ' bundle number with an .xls extension, and Excel is then closed. Otherwise Excel is made
        ' visible and left running with the unsaved workbook for the user to view and save.
        If Bundled Then
            excel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
            excel.ActiveWorkbook.Close()
            excel.Quit()

        Else
            excel.Visible = True
        End If

        ' Cleanup matches the cancel branch: the cursor and progress bar are reset and the same
        ' references are released, but without GC.Collect.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        m_frmMain.PBar.Value = 0
        m_frmMain.PBar.Visible = False
        ReleaseCOMObjects(oRng)
        ReleaseCOMObjects(objWorksheet)
        ReleaseCOMObjects(excel)
        ReleaseCOMObjects(ChartObj1)

        excel = Nothing
        objWorksheet = Nothing
        oRng = Nothing
        ChartObj = Nothing

    End Sub
#End Region


End Module
