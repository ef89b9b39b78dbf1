' Stand-in for Excel (Microsoft.Office.Interop.Excel): a range of cells on a worksheet, with its values and formats.
Imports System.Text
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Excel

    Public Enum RangeKind
        Cells
        Columns
        Rows
    End Enum

    Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As Worksheet
        Private ReadOnly m_r1, m_c1, m_r2, m_c2 As Integer
        Private ReadOnly m_eKind As RangeKind

        Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal kind As RangeKind = RangeKind.Cells)
            Me.Sheet = sheet
            m_r1 = Math.Min(r1, r2) : m_r2 = Math.Max(r1, r2)
            m_c1 = Math.Min(c1, c2) : m_c2 = Math.Max(c1, c2)
            m_eKind = kind
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return m_r1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return m_c1
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        ' The number of cells, or of columns or rows for a Columns or Rows range.
        Public ReadOnly Property Count As Integer
            Get
                Select Case m_eKind
                    Case RangeKind.Columns : Return m_c2 - m_c1 + 1
                    Case RangeKind.Rows : Return m_r2 - m_r1 + 1
                    Case Else : Return (m_r2 - m_r1 + 1) * (m_c2 - m_c1 + 1)
                End Select
            End Get
        End Property

        ' Column number of a letter name ("A" = 1, "AB" = 28).
        Friend Shared Function ColumnNumber(ByVal sLetters As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In sLetters.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n
        End Function

        Friend Shared Function ColumnLetters(ByVal col As Integer) As String
            Dim s As String = ""
            Do While col > 0
                s = ChrW(65 + (col - 1) Mod 26) & s
                col = (col - 1) \ 26
            Loop
            Return s
        End Function

        ' Parses "A1", "A1:C3", "B:Z", "7:9" (with or without $) into row and column bounds, relative to this range.
        Private Function Parse(ByVal sAddress As String) As Range
            Dim parts() As String = sAddress.Replace("$", "").Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            ParseCell(parts(0), r1, c1)
            If parts.Length > 1 Then ParseCell(parts(1), r2, c2) Else r2 = r1 : c2 = c1
            Dim kind As RangeKind = RangeKind.Cells
            If r1 = 0 Then r1 = 1 : r2 = Worksheet.MaxRows : kind = RangeKind.Columns
            If c1 = 0 Then c1 = 1 : c2 = Worksheet.MaxColumns : kind = RangeKind.Rows
            Return New Range(Sheet, m_r1 + r1 - 1, m_c1 + c1 - 1, m_r1 + r2 - 1, m_c1 + c2 - 1, kind)
        End Function

        Private Shared Sub ParseCell(ByVal s As String, ByRef row As Integer, ByRef col As Integer)
            Dim i As Integer = 0
            Do While i < s.Length AndAlso Char.IsLetter(s(i))
                i += 1
            Loop
            col = If(i > 0, ColumnNumber(s.Substring(0, i)), 0)
            row = If(i < s.Length, CInt(s.Substring(i)), 0)
        End Sub

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Parse(CStr(Cell1)))
                If Cell2 Is Nothing OrElse TypeOf Cell2 Is System.Reflection.Missing Then Return a
                Dim b As Range = If(TypeOf Cell2 Is Range, CType(Cell2, Range), Parse(CStr(Cell2)))
                Return New Range(Sheet, Math.Min(a.m_r1, b.m_r1), Math.Min(a.m_c1, b.m_c1), Math.Max(a.m_r2, b.m_r2), Math.Max(a.m_c2, b.m_c2))
            End Get
        End Property

        ' Cells(row, col) relative to this range; on a Columns or Rows range, one index picks a whole column or row.
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                If ColumnIndex Is Nothing Then
                    If TypeOf RowIndex Is String Then Return Parse(If(m_eKind = RangeKind.Columns AndAlso Not CStr(RowIndex).Contains(":"), RowIndex & ":" & RowIndex, CStr(RowIndex)))
                    Dim i As Integer = CInt(RowIndex)
                    Select Case m_eKind
                        Case RangeKind.Columns : Return New Range(Sheet, m_r1, m_c1 + i - 1, m_r2, m_c1 + i - 1, RangeKind.Columns)
                        Case RangeKind.Rows : Return New Range(Sheet, m_r1 + i - 1, m_c1, m_r1 + i - 1, m_c2, RangeKind.Rows)
                        Case Else
                            Dim w As Integer = m_c2 - m_c1 + 1
                            Return New Range(Sheet, m_r1 + (i - 1) \ w, m_c1 + (i - 1) Mod w, m_r1 + (i - 1) \ w, m_c1 + (i - 1) Mod w)
                    End Select
                End If
                Dim c As Integer = If(TypeOf ColumnIndex Is String, ColumnNumber(CStr(ColumnIndex)), CInt(ColumnIndex))
                Return New Range(Sheet, m_r1 + CInt(RowIndex) - 1, m_c1 + c - 1, m_r1 + CInt(RowIndex) - 1, m_c1 + c - 1)
            End Get
            Set(ByVal value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, m_r1, m_c1, m_r2, m_c2)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, m_r1, m_c1, m_r2, m_c2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, m_r1, m_c1, m_r2, m_c2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, m_r1, 1, m_r2, Worksheet.MaxColumns, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, m_c1, Worksheet.MaxRows, m_c2, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>
        ''' RowAbsolute and ColumnAbsolute are ignored and no $ is ever written, so the default
        ''' gives "A1" here where Excel gives "$A$1".
        ''' </summary>
        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing) As String
            Get
                Dim s As String = ColumnLetters(m_c1) & m_r1
                If m_r2 <> m_r1 Or m_c2 <> m_c1 Then s &= ":" & ColumnLetters(m_c2) & m_r2
                Return s
            End Get
        End Property

        ' The cells that exist in this range (a whole column or row is not walked cell by cell).
        Private Iterator Function ExistingCells() As IEnumerable(Of KeyValuePair(Of Long, Cell))
            For Each kv As KeyValuePair(Of Long, Cell) In Sheet.CellStore.ToList()
                Dim r As Integer = CInt(kv.Key \ 100000L), c As Integer = CInt(kv.Key Mod 100000L)
                If r >= m_r1 AndAlso r <= m_r2 AndAlso c >= m_c1 AndAlso c <= m_c2 Then Yield kv
            Next
        End Function

        Private ReadOnly Property IsLarge As Boolean
            Get
                Return CLng(m_r2 - m_r1 + 1) * (m_c2 - m_c1 + 1) > 10000
            End Get
        End Property

        Friend Sub SetFormat(ByVal sName As String, ByVal value As Object)
            If IsLarge Then
                If m_r1 = 1 AndAlso m_r2 = Worksheet.MaxRows Then
                    For c As Integer = m_c1 To m_c2
                        If Not Sheet.ColumnFormats.ContainsKey(c) Then Sheet.ColumnFormats(c) = New Dictionary(Of String, Object)
                        Sheet.ColumnFormats(c)(sName) = value
                    Next
                ElseIf m_c1 = 1 AndAlso m_c2 = Worksheet.MaxColumns Then
                    For r As Integer = m_r1 To m_r2
                        If Not Sheet.RowFormats.ContainsKey(r) Then Sheet.RowFormats(r) = New Dictionary(Of String, Object)
                        Sheet.RowFormats(r)(sName) = value
                    Next
                End If
                For Each kv As KeyValuePair(Of Long, Cell) In ExistingCells()
                    kv.Value.Formats(sName) = value
                Next
            Else
                For r As Integer = m_r1 To m_r2
                    For c As Integer = m_c1 To m_c2
                        Sheet.GetCell(r, c, True).Formats(sName) = value
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Only the top-left cell, then its row and column formats, are read, so a range with mixed
        ''' formats gives that cell's value where Excel would give Null.
        ''' </summary>
        Friend Function GetFormat(ByVal sName As String) As Object
            Dim cell As Cell = Sheet.GetCell(m_r1, m_c1, False)
            Dim v As Object = Nothing
            If cell IsNot Nothing AndAlso cell.Formats.TryGetValue(sName, v) Then Return v
            If Sheet.RowFormats.ContainsKey(m_r1) AndAlso Sheet.RowFormats(m_r1).TryGetValue(sName, v) Then Return v
            If Sheet.ColumnFormats.ContainsKey(m_c1) AndAlso Sheet.ColumnFormats(m_c1).TryGetValue(sName, v) Then Return v
            Return Nothing
        End Function

        ' Text as Excel would take it when typed: numbers become numbers, the rest stays text.
        Friend Shared Function ParseValue(ByVal s As String) As Object
            Dim d As Double
            If s = "" Then Return Nothing
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return s
        End Function

        ' A single cell's value, or a 1-based 2-D array of the range's values. Setting an array fills the range from it;
        ' setting a single value fills every cell.
        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                If m_r1 = m_r2 AndAlso m_c1 = m_c2 Then
                    Dim cell As Cell = Sheet.GetCell(m_r1, m_c1, False)
                    Return If(cell Is Nothing, Nothing, cell.Value)
                End If
                Dim a(,) As Object = CType(Array.CreateInstance(GetType(Object), New Integer() {m_r2 - m_r1 + 1, m_c2 - m_c1 + 1}, New Integer() {1, 1}), Object(,))
                For Each kv As KeyValuePair(Of Long, Cell) In ExistingCells()
                    a(CInt(kv.Key \ 100000L) - m_r1 + 1, CInt(kv.Key Mod 100000L) - m_c1 + 1) = kv.Value.Value
                Next
                Return a
            End Get
            Set(ByVal v As Object)
                If TypeOf v Is Array AndAlso CType(v, Array).Rank = 2 Then
                    Dim a As Array = CType(v, Array)
                    ' Cells beyond the array's size are left as they were, where Excel fills them
                    ' with #N/A.
                    For i As Integer = 0 To Math.Min(a.GetLength(0), m_r2 - m_r1 + 1) - 1
                        For j As Integer = 0 To Math.Min(a.GetLength(1), m_c2 - m_c1 + 1) - 1
                            Sheet.GetCell(m_r1 + i, m_c1 + j, True).Value = a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j)
                        Next
                    Next
                ElseIf TypeOf v Is Array Then
                    Dim a As Array = CType(v, Array)
                    For j As Integer = 0 To Math.Min(a.Length, m_c2 - m_c1 + 1) - 1
                        Sheet.GetCell(m_r1, m_c1 + j, True).Value = a.GetValue(a.GetLowerBound(0) + j)
                    Next
                Else
                    ' Apart from the leading apostrophe, a string is stored as given, so "12"
                    ' stays text here where Excel would store the number 12.
                    If TypeOf v Is String Then v = If(CStr(v).StartsWith("'"), CStr(v).Substring(1), v)
                    ' Rows past the first 10001 of the range are left unfilled, unlike Excel,
                    ' which fills the whole range.
                    For r As Integer = m_r1 To Math.Min(m_r2, m_r1 + 10000)
                        For c As Integer = m_c1 To m_c2
                            Sheet.GetCell(r, c, True).Value = v
                        Next
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' The text is stored as a plain value and never evaluated, so a formula stays a string
        ''' here, unlike Excel.
        ''' </summary>
        Public Property FormulaR1C1 As Object
            Get
                Return Value
            End Get
            Set(ByVal v As Object)
                Value = v
            End Set
        End Property

        ''' <summary>
        ''' No number format is applied, unlike Excel's displayed text.
        ''' </summary>
        Public ReadOnly Property Text As Object
            Get
                Return CStr(If(Value, ""))
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        ''' <summary>
        ''' ColorIndex and Color are ignored here, unlike Excel.
        ''' </summary>
        Public Sub BorderAround(Optional ByVal LineStyle As Object = Nothing, Optional ByVal Weight As Object = Nothing, Optional ByVal ColorIndex As Object = Nothing, Optional ByVal Color As Object = Nothing)
            For Each i As XlBordersIndex In New XlBordersIndex() {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
                Borders(i).LineStyle = If(LineStyle, XlLineStyle.xlContinuous)
                If Weight IsNot Nothing Then Borders(i).Weight = Weight
            Next
        End Sub

        Public Property HorizontalAlignment As Object
            Get
                Return GetFormat("HorizontalAlignment")
            End Get
            Set(ByVal v As Object)
                SetFormat("HorizontalAlignment", v)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return GetFormat("VerticalAlignment")
            End Get
            Set(ByVal v As Object)
                SetFormat("VerticalAlignment", v)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return GetFormat("WrapText")
            End Get
            Set(ByVal v As Object)
                SetFormat("WrapText", v)
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Return GetFormat("NumberFormat")
            End Get
            Set(ByVal v As Object)
                SetFormat("NumberFormat", v)
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Return GetFormat("ColumnWidth")
            End Get
            Set(ByVal v As Object)
                EntireColumn.SetFormat("ColumnWidth", v)
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Return GetFormat("RowHeight")
            End Get
            Set(ByVal v As Object)
                EntireRow.SetFormat("RowHeight", v)
            End Set
        End Property

        Public Property Hidden As Object
            Get
                Return CBool(If(GetFormat("Hidden"), False))
            End Get
            Set(ByVal v As Object)
                If m_eKind = RangeKind.Rows Then EntireRow.SetFormat("Hidden", v) Else EntireColumn.SetFormat("Hidden", v)
            End Set
        End Property

        ' Fits the column widths to the longest text of each column.
        Public Sub AutoFit()
            For c As Integer = m_c1 To Math.Min(m_c2, Worksheet.MaxColumns)
                Dim w As Integer = 0
                For Each kv As KeyValuePair(Of Long, Cell) In New Range(Sheet, m_r1, c, m_r2, c).ExistingCells()
                    w = Math.Max(w, CStr(If(kv.Value.Value, "")).Length)
                Next
                If w > 0 Then Call New Range(Sheet, 1, c, Worksheet.MaxRows, c).SetFormat("ColumnWidth", w + 1)
            Next
        End Sub

        Public Property MergeCells As Object
            Get
                Dim cell As Cell = Sheet.GetCell(m_r1, m_c1, False)
                Return cell IsNot Nothing AndAlso cell.MergeArea IsNot Nothing
            End Get
            Set(ByVal v As Object)
                If CBool(v) Then Merge() Else UnMerge()
            End Set
        End Property

        ''' <summary>
        ''' Across is ignored, so the whole range becomes one merged area, unlike Excel's row-by-row
        ''' merge.
        ''' </summary>
        Public Sub Merge(Optional ByVal Across As Object = Nothing)
            For r As Integer = m_r1 To m_r2
                For c As Integer = m_c1 To m_c2
                    Sheet.GetCell(r, c, True).MergeArea = Address
                Next
            Next
        End Sub

        Public Sub UnMerge()
            For Each kv As KeyValuePair(Of Long, Cell) In ExistingCells()
                kv.Value.MergeArea = Nothing
            Next
        End Sub

        Public Sub [Select]()
            Sheet.Book.ActiveSheet = Sheet
            Sheet.SelectedRange = Me
        End Sub

        ''' <summary>
        ''' An existing comment is replaced here, where Excel throws when the cell already has one.
        ''' </summary>
        Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
            Dim c As New Comment()
            c.Text(If(Text, ""))
            Sheet.GetCell(m_r1, m_c1, True).Comment = c
            Return c
        End Function

        Public ReadOnly Property Comment As Comment
            Get
                Dim cell As Cell = Sheet.GetCell(m_r1, m_c1, False)
                Return If(cell Is Nothing, Nothing, cell.Comment)
            End Get
        End Property

        ' Without a destination: the range goes to the clipboard as tab and line text. With one: values and formats are copied there.
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            ' Only tab-and-line text goes to the clipboard, and no range is marked for a later
            ' paste, unlike Excel.
            If Destination Is Nothing Then
                Dim sb As New StringBuilder()
                Dim lastRow As Integer = m_r2, lastCol As Integer = m_c2
                If IsLarge Then
                    Dim used As Range = Sheet.UsedRange
                    lastRow = Math.Min(m_r2, used.m_r2) : lastCol = Math.Min(m_c2, used.m_c2)
                End If
                For r As Integer = m_r1 To lastRow
                    For c As Integer = m_c1 To lastCol
                        If c > m_c1 Then sb.Append(vbTab)
                        Dim cell As Cell = Sheet.GetCell(r, c, False)
                        If cell IsNot Nothing AndAlso cell.Value IsNot Nothing Then sb.Append(Convert.ToString(cell.Value, Globalization.CultureInfo.InvariantCulture))
                    Next
                    sb.Append(vbCrLf)
                Next
                Clipboard.SetDataObject(sb.ToString(), True)
                Return True
            End If
            Dim dest As Range = CType(Destination, Range)
            ' Only cells that exist in the source are written, so destination cells opposite empty
            ' source cells keep their contents, where Excel would clear them.
            For Each kv As KeyValuePair(Of Long, Cell) In ExistingCells()
                Dim r As Integer = CInt(kv.Key \ 100000L) - m_r1, c As Integer = CInt(kv.Key Mod 100000L) - m_c1
                Dim n As Cell = Worksheet.CopyCell(kv.Value)
                ' A merged area moves with its cells.
                If kv.Value.MergeArea IsNot Nothing Then
                    Dim a As Range = Sheet.Range(kv.Value.MergeArea)
                    n.MergeArea = New Range(dest.Sheet, a.m_r1 + dest.m_r1 - m_r1, a.m_c1 + dest.m_c1 - m_c1, a.m_r2 + dest.m_r1 - m_r1, a.m_c2 + dest.m_c1 - m_c1).Address
                End If
                dest.Sheet.CellStore(Worksheet.Key(dest.m_r1 + r, dest.m_c1 + c)) = n
            Next
            Return True
        End Function

        ' Splits the text of each cell of the first column over its row by the delimiters given.
        Public Function TextToColumns(Optional ByVal Destination As Object = Nothing, Optional ByVal DataType As XlTextParsingType = XlTextParsingType.xlDelimited, Optional ByVal TextQualifier As Object = Nothing, Optional ByVal ConsecutiveDelimiter As Object = Nothing, Optional ByVal Tab As Object = Nothing, Optional ByVal Semicolon As Object = Nothing, Optional ByVal Comma As Object = Nothing, Optional ByVal Space As Object = Nothing, Optional ByVal Other As Object = Nothing, Optional ByVal OtherChar As Object = Nothing, Optional ByVal FieldInfo As Object = Nothing) As Object
            ' Destination, DataType, TextQualifier and FieldInfo are ignored, so the split always
            ' lands in the source columns, unlike Excel.
            Dim seps As New List(Of Char)
            If CBool(If(Tab, False)) Then seps.Add(CChar(vbTab))
            If CBool(If(Semicolon, False)) Then seps.Add(";"c)
            If CBool(If(Comma, False)) Then seps.Add(","c)
            If CBool(If(Space, False)) Then seps.Add(" "c)
            If CBool(If(Other, False)) AndAlso CStr(If(OtherChar, "")) <> "" Then seps.Add(CStr(OtherChar)(0))
            Dim opt As StringSplitOptions = If(CBool(If(ConsecutiveDelimiter, False)), StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None)
            For Each kv As KeyValuePair(Of Long, Cell) In New Range(Sheet, m_r1, m_c1, m_r2, m_c1).ExistingCells()
                If kv.Value.Value Is Nothing Then Continue For
                Dim parts() As String = CStr(kv.Value.Value).Split(seps.ToArray(), opt)
                Dim r As Integer = CInt(kv.Key \ 100000L)
                For j As Integer = 0 To parts.Length - 1
                    Sheet.GetCell(r, m_c1 + j, True).Value = ParseValue(parts(j))
                Next
            Next
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of Range)
            For i As Integer = 1 To Count
                l.Add(CType(Item(i), Range))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ' A format group of a range (Font, Interior, one border): each property is kept on the cells under its own name;
    ' the colour index is common to all of them.
    Public MustInherit Class RangeFormat
        Private ReadOnly m_oRange As Range
        Private ReadOnly m_sPrefix As String
        Protected Sub New(ByVal rng As Range, ByVal sPrefix As String)
            m_oRange = rng
            m_sPrefix = sPrefix
        End Sub
        Protected Function GetF(ByVal sName As String) As Object
            Return m_oRange.GetFormat(m_sPrefix & sName)
        End Function
        Protected Sub SetF(ByVal sName As String, ByVal v As Object)
            m_oRange.SetFormat(m_sPrefix & sName, v)
        End Sub
        Public Property ColorIndex As Object
            Get
                Return GetF("ColorIndex")
            End Get
            Set(ByVal v As Object)
                SetF("ColorIndex", v)
            End Set
        End Property
    End Class

    Public Class Font
        Inherits RangeFormat
        Friend Sub New(ByVal rng As Range)
            MyBase.New(rng, "Font.")
        End Sub
        Public Property Bold As Object
            Get
                Return CBool(If(GetF("Bold"), False))
            End Get
            Set(ByVal v As Object)
                SetF("Bold", CBool(v))
            End Set
        End Property
        Public Property Italic As Object
            Get
                Return CBool(If(GetF("Italic"), False))
            End Get
            Set(ByVal v As Object)
                SetF("Italic", CBool(v))
            End Set
        End Property
        ''' <summary>
        ''' An unset size gives Nothing here, where Excel reports the workbook's default size.
        ''' </summary>
        Public Property Size As Object
            Get
                Return GetF("Size")
            End Get
            Set(ByVal v As Object)
                SetF("Size", v)
            End Set
        End Property
        Public Property Name As Object
            Get
                Return GetF("Name")
            End Get
            Set(ByVal v As Object)
                SetF("Name", v)
            End Set
        End Property
        Public Property FontStyle As Object
            Get
                Return GetF("FontStyle")
            End Get
            Set(ByVal v As Object)
                SetF("FontStyle", v)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return GetF("Color")
            End Get
            Set(ByVal v As Object)
                SetF("Color", v)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return GetF("Underline")
            End Get
            Set(ByVal v As Object)
                SetF("Underline", v)
            End Set
        End Property
    End Class

    Public Class Interior
        Inherits RangeFormat
        Friend Sub New(ByVal rng As Range)
            MyBase.New(rng, "Interior.")
        End Sub
        Public Property Color As Object
            Get
                Return GetF("Color")
            End Get
            Set(ByVal v As Object)
                SetF("Color", v)
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return GetF("Pattern")
            End Get
            Set(ByVal v As Object)
                SetF("Pattern", v)
            End Set
        End Property
        Public Property PatternColorIndex As Object
            Get
                Return GetF("PatternColorIndex")
            End Get
            Set(ByVal v As Object)
                SetF("PatternColorIndex", v)
            End Set
        End Property
    End Class

    ' The borders of a range: Borders(index) is one edge; the properties set on Borders itself apply to every edge.
    Public Class Borders
        Inherits Border
        Private ReadOnly m_oRange As Range
        Friend Sub New(ByVal rng As Range)
            MyBase.New(rng, "Borders.")
            m_oRange = rng
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As Border
            Get
                Return New Border(m_oRange, "Borders(" & CInt(Index) & ").")
            End Get
        End Property
    End Class

    Public Class Border
        Inherits RangeFormat
        Friend Sub New(ByVal rng As Range, ByVal sPrefix As String)
            MyBase.New(rng, sPrefix)
        End Sub
        Public Property LineStyle As Object
            Get
                Return GetF("LineStyle")
            End Get
            Set(ByVal v As Object)
                SetF("LineStyle", v)
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return GetF("Weight")
            End Get
            Set(ByVal v As Object)
                SetF("Weight", v)
            End Set
        End Property
    End Class

End Namespace
