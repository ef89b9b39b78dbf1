' Stand-in for Excel (Microsoft.Office.Interop.Excel): a workbook written to and read from a real .xls file, through NPOI.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Microsoft.Office.Interop.Excel

    Friend Module WorkbookFile

        Friend Sub Save(ByVal book As Workbook, ByVal sFile As String)
            Dim wb As New HSSFWorkbook()
            Dim bold As ICellStyle = wb.CreateCellStyle()
            Dim boldFont As IFont = wb.CreateFont()
            boldFont.IsBold = True
            bold.SetFont(boldFont)
            For Each sheet As Worksheet In book.Sheets
                Dim ws As ISheet = wb.CreateSheet(sheet.Name)
                If Not CBool(sheet.Visible) Then wb.SetSheetHidden(wb.GetSheetIndex(ws), SheetState.Hidden)
                For Each kv As KeyValuePair(Of Long, Cell) In sheet.CellStore
                    Dim r As Integer = CInt(kv.Key \ 100000L) - 1, c As Integer = CInt(kv.Key Mod 100000L) - 1
                    If kv.Value.Value Is Nothing OrElse r > 65535 OrElse c > 255 Then Continue For
                    Dim row As IRow = If(ws.GetRow(r), ws.CreateRow(r))
                    Dim cell As ICell = row.CreateCell(c)
                    Dim v As Object = kv.Value.Value
                    If TypeOf v Is Boolean Then
                        cell.SetCellValue(CBool(v))
                    ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                        cell.SetCellValue(CDbl(v))
                    Else
                        cell.SetCellValue(CStr(v))
                    End If
                    Dim b As Object = Nothing
                    If kv.Value.Formats.TryGetValue("Font.Bold", b) AndAlso CBool(b) Then cell.CellStyle = bold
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
                            Case CellType.Numeric : v = cell.NumericCellValue
                            Case CellType.Boolean : v = cell.BooleanCellValue
                            Case Else : v = cell.ToString()
                        End Select
                        Dim c As Cell = sheet.GetCell(cell.RowIndex + 1, cell.ColumnIndex + 1, True)
                        c.Value = v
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

    End Module

End Namespace
