' Stand-in for Excel (Microsoft.Office.Interop.Excel): a workbook written to and read from a real .xls file, through NPOI.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    Friend Module WorkbookFile

        ''' <summary>
        ''' Only values, merged areas, bold, italic, font and fill colour indexes, column widths,
        ''' hidden columns and sheets, and custom properties reach the file; number formats,
        ''' comments, row formats and page setup are dropped, unlike Excel's own save, which keeps
        ''' them.
        ''' </summary>
        Friend Sub Save(ByVal book As Workbook, ByVal sFile As String)
            Dim wb As New HSSFWorkbook()
            Dim styles As New Dictionary(Of String, ICellStyle)
            For Each sheet As Worksheet In book.Sheets
                Dim ws As ISheet = wb.CreateSheet(sheet.Name)
                If Not CBool(sheet.Visible) Then wb.SetSheetHidden(wb.GetSheetIndex(ws), SheetState.Hidden)
                Dim merges As New HashSet(Of String)
                For Each kv As KeyValuePair(Of Long, Cell) In sheet.CellStore
                    Dim r As Integer = CInt(kv.Key \ 100000L) - 1, c As Integer = CInt(kv.Key Mod 100000L) - 1
                    If r > 65535 OrElse c > 255 Then Continue For
                    Dim v As Object = kv.Value.Value
                    ' A merged area shows the value of its first cell only.
                    If kv.Value.MergeArea IsNot Nothing Then
                        Dim area As CellRangeAddress = CellRangeAddress.ValueOf(kv.Value.MergeArea.Replace("$", ""))
                        If area.NumberOfCells > 1 AndAlso merges.Add(area.FormatAsString()) Then ws.AddMergedRegion(area)
                        If r <> area.FirstRow OrElse c <> area.FirstColumn Then v = Nothing
                    End If
                    Dim style As ICellStyle = CellStyle(wb, styles, kv.Value.Formats)
                    If v Is Nothing AndAlso style Is Nothing Then Continue For
                    Dim row As IRow = If(ws.GetRow(r), ws.CreateRow(r))
                    Dim cell As ICell = row.CreateCell(c)
                    If style IsNot Nothing Then cell.CellStyle = style
                    If v Is Nothing Then
                    ElseIf TypeOf v Is Boolean Then
                        cell.SetCellValue(CBool(v))
                    ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                        cell.SetCellValue(CDbl(v))
                    Else
                        cell.SetCellValue(CStr(v))
                    End If
                Next
                For Each col As KeyValuePair(Of Integer, Dictionary(Of String, Object)) In sheet.ColumnFormats
                    If col.Key > 256 Then Continue For
                    Dim w As Object = Nothing
                    If col.Value.TryGetValue("ColumnWidth", w) AndAlso IsNumeric(w) Then ws.SetColumnWidth(col.Key - 1, CInt(Math.Min(CDbl(w), 255) * 256))
                    If col.Value.TryGetValue("Hidden", w) AndAlso CBool(w) Then ws.SetColumnHidden(col.Key - 1, True)
                Next
            Next
            If book.CustomDocumentProperties.Count > 0 Then
                wb.CreateInformationProperties()
                Dim props As New NPOI.HPSF.CustomProperties()
                For Each p As Microsoft.Office.Core.DocumentProperty In book.CustomDocumentProperties
                    props.Put(p.Name, CStr(p.Value))
                Next
                wb.DocumentSummaryInformation.CustomProperties = props
            End If
            Using fs As New FileStream(sFile.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Create)
                wb.Write(fs)
            End Using
        End Sub

        Friend Sub Load(ByVal book As Workbook, ByVal sFile As String)
            Dim wb As HSSFWorkbook
            Using fs As New FileStream(sFile.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Open, FileAccess.Read)
                wb = New HSSFWorkbook(fs)
            End Using
            For i As Integer = 0 To wb.NumberOfSheets - 1
                Dim ws As ISheet = wb.GetSheetAt(i)
                Dim sheet As Worksheet = CType(book.Sheets.Add(After:=If(book.Sheets.Count > 0, book.Sheets(book.Sheets.Count), Nothing)), Worksheet)
                sheet.Name = ws.SheetName
                sheet.Visible = Not wb.IsSheetHidden(i)
                For Each row As IRow In ws
                    For Each cell As ICell In row
                        Dim v As Object
                        Select Case cell.CellType
                            ' A date cell comes back here as its serial number, whereas Excel's
                            ' Value gives a Date for a date-formatted cell.
                            Case CellType.Numeric : v = cell.NumericCellValue
                            Case CellType.Boolean : v = cell.BooleanCellValue
                            Case Else : v = cell.ToString()
                        End Select
                        Dim c As Cell = sheet.GetCell(cell.RowIndex + 1, cell.ColumnIndex + 1, True)
                        c.Value = v
                        ' Bold is the only format read back, so fills, colours, merges and column
                        ' widths written by Save are lost on reload.
                        If cell.CellStyle IsNot Nothing AndAlso cell.CellStyle.GetFont(wb).IsBold Then c.Formats("Font.Bold") = True
                    Next
                Next
            Next
            If wb.DocumentSummaryInformation IsNot Nothing AndAlso wb.DocumentSummaryInformation.CustomProperties IsNot Nothing Then
                For Each name As String In wb.DocumentSummaryInformation.CustomProperties.NameSet()
                    book.CustomDocumentProperties.Add(name, False, 4, wb.DocumentSummaryInformation.CustomProperties.Item(name))
                Next
            End If
        End Sub

        ' The kept fonts and fill as an .xls style: bold, italic, font colour and fill colour (an
        ' Excel colour index n is palette entry n + 7 in the file).
        Private Function CellStyle(ByVal wb As HSSFWorkbook, ByVal styles As Dictionary(Of String, ICellStyle), ByVal formats As Dictionary(Of String, Object)) As ICellStyle
            Dim bold, italic, color, fill As Object
            bold = Nothing : italic = Nothing : color = Nothing : fill = Nothing
            formats.TryGetValue("Font.Bold", bold)
            formats.TryGetValue("Font.Italic", italic)
            formats.TryGetValue("Font.ColorIndex", color)
            formats.TryGetValue("Interior.ColorIndex", fill)
            Dim bBold As Boolean = bold IsNot Nothing AndAlso CBool(bold), bItalic As Boolean = italic IsNot Nothing AndAlso CBool(italic)
            Dim iColor As Integer = If(IsNumeric(color) AndAlso CInt(color) > 0 AndAlso CInt(color) <= 56, CInt(color), 0)
            Dim iFill As Integer = If(IsNumeric(fill) AndAlso CInt(fill) > 0 AndAlso CInt(fill) <= 56, CInt(fill), 0)
            If Not bBold AndAlso Not bItalic AndAlso iColor = 0 AndAlso iFill = 0 Then Return Nothing
            Dim key As String = bBold & "," & bItalic & "," & iColor & "," & iFill
            If Not styles.ContainsKey(key) Then
                Dim style As ICellStyle = wb.CreateCellStyle()
                Dim font As IFont = wb.CreateFont()
                font.IsBold = bBold
                font.IsItalic = bItalic
                If iColor > 0 Then font.Color = CShort(iColor + 7)
                style.SetFont(font)
                If iFill > 0 Then
                    style.FillForegroundColor = CShort(iFill + 7)
                    style.FillPattern = FillPattern.SolidForeground
                End If
                styles(key) = style
            End If
            Return styles(key)
        End Function

    End Module

End Namespace
