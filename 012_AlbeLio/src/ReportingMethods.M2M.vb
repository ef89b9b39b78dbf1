' Builds an Excel workbook that charts the m2mdata responses of M-type questions read from the
' session's TPSession.xml, with one line chart per non-empty response. ExcelM2M loads the XML and
' checks whether any question has type M. It then creates a workbook: the first sheet holds the
' headings and charts, and a hidden TempData sheet holds the plotted numbers, one column per
' chart. A progress bar and the shared cancel flag in TPReportsOther are checked once per
' question, and a cancel closes Excel without saving. When bundled, the workbook is saved and
' closed; otherwise it is shown to the user.
Option Explicit On
Imports microsoft.VisualBasic
Imports System.IO
Imports System.Xml
Imports Chilkat
Imports System.Data.OleDb
Imports OUTLOOK = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Module ReportingMethods
    ''' <summary>
    ''' Path is the folder holding TPSession.xml. Bundled makes the method save the workbook to the
    ''' bundle folder instead of leaving Excel open for the user.
    ''' </summary>
    Public Sub ExcelM2M(Path As String, Optional Bundled As Boolean = False)
        ' Excel is started before the XML is read, so the load-failure path below must quit and
        ' release it.
        Dim xlApp As New Excel.Application
        Dim xlChart As Excel.ChartObject
        Dim xlSheet As Excel.Worksheet
        Dim xlRange As Excel.Range

        Dim ix As Integer
        Dim ic As Integer
        Dim qc As Integer
        Dim bHasM2M As Boolean = False
        Dim dd As Integer
        Dim dd2 As Integer
        Dim posX As Integer
        Dim dm As String
        Dim oSeries As Excel.Series
        Dim xmlSession As New XmlDocument
        Dim xmlResponse As XmlElement
        Dim xmlQuestions As XmlElement
        Dim SplitList() As String
        Dim tempstr As String
        Dim lastQ As Long
        Dim sShTimer As String
        Dim xlShee As Excel.Worksheet
        Dim sReportName As String
        Dim dSeccod As Double
        Dim iMinutes As Integer
        Dim iMincod As Integer
        Dim sSecCheck As String
        ' dd counts the charts drawn so far and picks each chart's TempData column.
        dd = 0

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' If the load fails, the exception text is shown and the method leaves after shutting down
        ' the Excel instance it already started.
        Try
            xmlSession.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            xlApp.Quit()
            TPReportsOther.ReleaseCOMObjects(xlApp)
            xlApp = Nothing
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try
        xmlQuestions = CType(xmlSession.DocumentElement.SelectSingleNode("questions"), XmlElement)

        ' A missing questions node leaves bHasM2M False, so the report gets only its heading rows
        ' and the no-data notice.
        If Not xmlQuestions Is Nothing Then
            For Each xmlResponse In xmlQuestions.ChildNodes
                If xmlResponse.GetAttribute("type") = "M" Then
                    bHasM2M = True
                    Exit For
                End If
            Next
        End If

        xlApp.Workbooks.Add()
        Dim Sheetname As String = CheckReportNameLength(DISPLAYTEXT("M2MName"))

        ' A new workbook can start with a single sheet, so a second one is added to make sure a
        ' sheet exists to become TempData.
        If xlApp.ActiveWorkbook.Sheets.Count < 2 Then
            xlShee = CType(xlApp.ActiveWorkbook.Sheets.Add(After:=xlApp.ActiveWorkbook.Worksheets(xlApp.ActiveWorkbook.Sheets.Count)), Excel.Worksheet)
        End If
        ' Sheet 1 becomes the visible report, sheet 2 becomes the hidden TempData store, and a
        ' third sheet, if present, is only hidden.
        For i As Integer = 1 To xlApp.ActiveWorkbook.Sheets.Count
            If i = 1 Then
                sReportName = xlApp.ActiveWorkbook.Sheets(i).name
                xlApp.ActiveWorkbook.Sheets(sReportName).Name = Sheetname
            ElseIf i = 2 Then
                sShTimer = xlApp.ActiveWorkbook.Sheets(i).name
                xlApp.ActiveWorkbook.Sheets(sShTimer).Name = "TempData"
                Try
                    ' If hiding by the new name fails, sheet 2 is hidden by index instead.
                    xlApp.ActiveWorkbook.Sheets("TempData").Visible = False
                    xlShee = CType(xlApp.ActiveWorkbook.Sheets("TempData"), Excel.Worksheet)
                Catch ex As Exception
                    xlApp.ActiveWorkbook.Sheets(2).Visible = False
                End Try
            ElseIf i = 3 Then
                sShTimer = xlApp.ActiveWorkbook.Sheets(i).name
                xlApp.ActiveWorkbook.Sheets(sShTimer).Visible = False

            End If
        Next
        xlSheet = CType(xlApp.ActiveWorkbook.Sheets(Sheetname), Excel.Worksheet)

        SetExcelFontFormat(xlSheet)

        xlRange = xlSheet.Range("A1:I1")
        With xlRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("M2MTitle")
            .Font.Bold = True
        End With

        xlRange = xlSheet.Range("A3:I3")
        With xlRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & TPReportsOther.m_sSessionName
            .Font.Bold = True
        End With

        xlRange = xlSheet.Range("A4:I4")
        With xlRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' dd2 is the sheet row where the next chart goes and lastQ is the row above it. posX turns
        ' that row into a top offset at 12.875 points per row, so the first chart at row 6 gets 6
        ' * 12.875 = 77.25, stored as 77.
        If bHasM2M Then
            dd2 = 6
            ix = 1
            posX = 174
            lastQ = dd2 - 1
            posX = dd2 * 12.875
            ' qc comes from the count attribute and only sizes the progress bar; Val gives 0 when
            ' the attribute is missing.
            qc = Val(xmlQuestions.GetAttribute("count"))

            TPReportsOther.m_frmMain.PBar.Visible = True
            TPReportsOther.m_frmMain.PBar.Maximum = qc
            For Each xmlResponse In xmlQuestions.ChildNodes
                Try
                    ' ix advances once per chart drawn, not per question, so Math.Min keeps the
                    ' bar within its maximum when charts outnumber questions.
                    TPReportsOther.m_frmMain.PBar.Value = Math.Min(ix, TPReportsOther.m_frmMain.PBar.Maximum)
                    Application.DoEvents()
                    ' The cancel flag is cleared before leaving so the next report starts
                    ' uncancelled, and the workbook is closed without saving.
                    If TPReportsOther.m_bCancelReport Then
                        TPReportsOther.m_bCancelReport = False

                        xlApp.ActiveWorkbook.Close(False)
                        xlApp.Quit()
                        TPReportsOther.m_frmMain.PBar.Value = 0
                        TPReportsOther.m_frmMain.PBar.Visible = False
                        TPReportsOther.ReleaseCOMObjects(xlRange)
                        TPReportsOther.ReleaseCOMObjects(xlSheet)
                        TPReportsOther.ReleaseCOMObjects(xlApp)
                        TPReportsOther.ReleaseCOMObjects(xlChart)
                        xlApp = Nothing
                        xlSheet = Nothing
                        xlRange = Nothing
                        xlChart = Nothing
                        oSeries = Nothing
                        GC.Collect()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                Catch
                End Try

                Application.DoEvents()
                tempstr = xmlResponse.GetAttribute("type")
                If xmlResponse.GetAttribute("type") = "M" Then
                    ' Only m2mdata children with text become charts, so one question can yield
                    ' several charts or none.
                    For Each xmlAnswer As XmlElement In xmlResponse.SelectSingleNode("responses")
                        If xmlAnswer.Name = "m2mdata" AndAlso xmlAnswer.InnerText <> "" Then
                            dd += 1
                            ' Each chart is 600 by 300 points and sits 10 points from the left
                            ' edge, with its top at posX.
                            xlChart = CType(xlSheet.ChartObjects.Add(10, posX, 600, 300), Excel.ChartObject)
                            xlChart.Chart.ChartType = Excel.XlChartType.xlLine
                            xlChart.Chart.HasLegend = False
                            ' Pointing the chart at A1 creates a first series, so
                            ' SeriesCollection(1) exists; its values are replaced below by the
                            ' TempData range.
                            xlChart.Chart.SetSourceData(xlSheet.Range("A1"))
                            oSeries = CType(xlChart.Chart.SeriesCollection(1), Excel.Series)
                            ' Example: text "x1,5<tab>2<tab>3" loses its first character, has
                            ' commas turned into dots and tabs into commas, and becomes "1.5,2,3",
                            ' which splits into 1.5, 2 and 3. Dots are needed because FormulaR1C1
                            ' reads numbers in the invariant format.
                            tempstr = xmlAnswer.InnerText.Substring(1)
                            tempstr = tempstr.Replace(",", ".")
                            tempstr = Replace(tempstr, Chr(9), ",")
                            SplitList = Split(tempstr, ",")

                            dm = "={" & Trim(tempstr) & "}"

                            For ic = 0 To UBound(SplitList)
                                ' Each chart gets its own TempData column, column dd + 1. The
                                ' first chart's three values go to B1:B3.
                                With xlShee.Cells(ic + 1, dd + 1)
                                    .FormulaR1C1 = SplitList(ic)
                                End With
                            Next

                            ' The range runs from row 1 to UBound + 1, which matches exactly the
                            ' cells just written.
                            oSeries.Values = xlShee.Range(xlShee.Cells(1, dd + 1), xlShee.Cells(UBound(SplitList) + 1, dd + 1))
                            With xlChart.Chart.SeriesCollection(1).Border
                                .ColorIndex = 57
                                .Weight = 4
                                .LineStyle = 1
                            End With
                            With xlChart.Chart.SeriesCollection(1)
                                .MarkerBackgroundColorIndex = -4142
                                .MarkerForegroundColorIndex = -4142
                                .MarkerStyle = -4142
                                .Smooth = False
                                .MarkerSize = 3
                                .Shadow = False
                            End With
                            With xlChart.Chart.Axes(Excel.XlAxisType.xlCategory, 1).Border
                                .Weight = 1
                                .LineStyle = -4105
                            End With
                            With xlChart.Chart.Axes(Excel.XlAxisType.xlCategory, 1)
                                .MajorTickMark = 3
                                .MinorTickMark = -4142
                                .TickLabelPosition = -4142
                            End With
                            xlChart.Chart.HasTitle = True
                            ' The chart title is the question's alias, with Chr(11) characters
                            ' turned into spaces.
                            xlChart.Chart.ChartTitle.Characters.Text = xmlResponse.SelectSingleNode("alias").InnerText.Replace(Chr(11), " ")
                            xlChart.Chart.Axes(Excel.XlAxisType.xlCategory, 1).HasTitle = True
                            sSecCheck = ""
                            ' counter / 10 is split into whole minutes and a remainder. For
                            ' example, counter 1234 gives 123.4, which is 2 minutes, and 123.4 Mod
                            ' 60 = 3.4.
                            iMinutes = Int(Val(xmlAnswer.GetAttribute("counter")) / 10 / 60)
                            dSeccod = (Val(xmlAnswer.GetAttribute("counter")) / 10) Mod 60
                            iMincod = CInt(Int(dSeccod))
                            ' These text checks cut off any fraction, whichever decimal separator
                            ' the current culture puts into CStr, so 3.4 becomes 3.
                            If CStr(dSeccod).Contains(".") Then
                                iMincod = CType(CStr(dSeccod).Remove(dSeccod.ToString.IndexOf(".")), Integer)
                            End If
                            If CStr(dSeccod).Contains(",") Then
                                iMincod = CType(CStr(dSeccod).Remove(dSeccod.ToString.IndexOf(",")), Integer)
                            End If
                            ' An odd remainder is lowered by one, so 3 becomes 2 and counter 1234
                            ' produces "2 M2MMins M2MAnd 2 M2MSecs" in display text.
                            If iMincod Mod 2 Then
                                iMincod = iMincod - 1
                            End If

                            ' Each part gets singular or plural unit text, a zero part is left
                            ' out, and the joining word appears only when both parts are present.
                            ' Any counter below 20 therefore leaves the axis title empty.
                            If iMinutes > 0 Then
                                sSecCheck = iMinutes & IIf(iMinutes = 1, " " & DISPLAYTEXT("M2MMin"), " " & DISPLAYTEXT("M2MMins"))
                            End If
                            If iMincod > 0 Then
                                If Not sSecCheck = "" Then
                                    sSecCheck += " " & DISPLAYTEXT("M2MAnd") & " "
                                End If
                                sSecCheck += iMincod & IIf(iMincod = 1, " " & DISPLAYTEXT("M2MSec"), " " & DISPLAYTEXT("M2MSecs"))
                            End If
                            xlChart.Chart.Axes(Excel.XlAxisType.xlCategory, 1).AxisTitle.Characters.Text = sSecCheck
                            With xlChart.Chart
                                .PlotArea.Border.LineStyle = -4142
                                .PlotArea.Interior.ColorIndex = -4142
                            End With
                            'change new row if at end of current Row
                            If dd2 - lastQ < 17 Then
                                ' After the first chart dd2 - lastQ is 1, so dd2 becomes 6 + 28 -
                                ' 1 = 33. From then on, lastQ = dd2 - 1 and dd2 += 2 keep the
                                ' difference at 3, so each later chart lands 27 rows lower (rows
                                ' 33, 60 and so on).
                                dd2 = dd2 + 28 - (dd2 - lastQ)
                            End If
                            ' posX is an Integer, so the product is rounded; 33 * 12.875 = 424.875
                            ' becomes 425.
                            posX = dd2 * 12.875
                            lastQ = dd2 - 1
                            dd2 = dd2 + 2
                            ix += 1

                        End If
                    Next
                End If
            Next

            ' Every drawing object on the report sheet, which here means the charts, gets rounded
            ' corners and a shadow.
            For dc As Integer = 1 To xlSheet.DrawingObjects.Count
                xlSheet.DrawingObjects(dc).RoundedCorners = True
                xlSheet.DrawingObjects(dc).Shadow = True
            Next
        Else
            ' When no question has type M, a bold notice in row 7 takes the place of the charts.
            xlRange = xlSheet.Range("A7:I7")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("M2MNoData")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        Try
            ' &P and &N are Excel footer codes for the current page number and the total page
            ' count.
            xlSheet.PageSetup.CenterFooter = "Page &P of &N"
        Catch ex As Exception
        End Try

        ' A custom document property named by TurnRepType stores the report's name inside the
        ' workbook.
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("M2MName"))

        xlApp.ActiveWindow.DisplayGridlines = False

        Try
            xlSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch
        End Try
        ' Bundled reports are saved as the bundle number plus .xls under USERAPPDATA\Bundle, and
        ' then Excel is quit. Otherwise Excel stays open and visible, and only the references held
        ' here are released.
        If Bundled Then
            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()

        Else
            xlApp.Visible = True
        End If
        TPReportsOther.m_frmMain.PBar.Value = 0
        TPReportsOther.m_frmMain.PBar.Visible = False

        Application.DoEvents()
        ' Each Excel reference held here is passed to ReleaseCOMObjects, set to Nothing, and
        ' followed by GC.Collect, the same sequence the cancel path uses.
        TPReportsOther.ReleaseCOMObjects(xlRange)
        TPReportsOther.ReleaseCOMObjects(oSeries)
        TPReportsOther.ReleaseCOMObjects(xlShee)
        TPReportsOther.ReleaseCOMObjects(xlSheet)
        TPReportsOther.ReleaseCOMObjects(xlApp)
        TPReportsOther.ReleaseCOMObjects(xlChart)
        xlApp = Nothing
        xlSheet = Nothing
        xlShee = Nothing
        xlRange = Nothing
        xlChart = Nothing
        oSeries = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub

End Module
