' Stand-in for Excel (Microsoft.Office.Interop.Excel): worksheets, their cells and ranges.
Imports System.Text
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Excel

    ' One cell: its value and the formats set on it ("Font.Bold", "Interior.ColorIndex", "NumberFormat", ...).
    Public Class Cell
        Public Value As Object
        Public ReadOnly Formats As New Dictionary(Of String, Object)
        Public Comment As Comment
        Public MergeArea As String
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly CellStore As New Dictionary(Of Long, Cell)
        Friend ReadOnly ColumnFormats As New Dictionary(Of Integer, Dictionary(Of String, Object))
        Friend ReadOnly RowFormats As New Dictionary(Of Integer, Dictionary(Of String, Object))
        Friend SelectedRange As Range
        Public Property Name As String
        Public Property Visible As Object = True
        Public ReadOnly PageSetup As New PageSetup()
        Private ReadOnly m_oCharts As New ChartObjects()
        Private ReadOnly m_oOLE As New OLEObjects()

        ''' <summary>
        ''' The grid is fixed at the .xls size here; Excel's newer workbooks have 1,048,576 rows and
        ''' 16,384 columns.
        ''' </summary>
        Public Const MaxRows As Integer = 65536
        Public Const MaxColumns As Integer = 256

        Friend Sub New(ByVal book As Workbook, ByVal sName As String)
            Me.Book = book
            Name = sName
        End Sub

        Friend Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
            Return CLng(row) * 100000L + col
        End Function

        Friend Function GetCell(ByVal row As Integer, ByVal col As Integer, ByVal create As Boolean) As Cell
            Dim c As Cell = Nothing
            If Not CellStore.TryGetValue(Key(row, col), c) AndAlso create Then
                c = New Cell()
                CellStore(Key(row, col)) = c
            End If
            Return c
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Return Cells.Range(Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Rows)
            End Get
        End Property

        ' The range from A1 to the last cell that holds a value.
        Public ReadOnly Property UsedRange As Range
            Get
                ' Unlike Excel, whose used range starts at the first used cell and also counts
                ' cells that carry only formats, this stub always starts at A1 and ignores
                ' format-only cells.
                Dim r As Integer = 1, c As Integer = 1
                For Each k As Long In CellStore.Keys
                    If CellStore(k).Value Is Nothing Then Continue For
                    r = Math.Max(r, CInt(k \ 100000L))
                    c = Math.Max(c, CInt(k Mod 100000L))
                Next
                Return New Range(Me, 1, 1, r, c)
            End Get
        End Property

        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return m_oCharts
            Return m_oCharts.Item(Index)
        End Function

        Public Function DrawingObjects(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return m_oCharts
            Return m_oCharts.Item(Index)
        End Function

        Public Function OLEObjects(Optional ByVal Index As Object = Nothing) As Object
            If Index Is Nothing Then Return m_oOLE
            Return m_oOLE.Item(Index)
        End Function

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Book.ActiveSheet = Me
        End Sub

        ''' <summary>
        ''' Unprotect does nothing in this stub, unlike Excel, which removes the sheet's protection.
        ''' </summary>
        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
        End Sub

        ' Moves the sheet before the sheet given.
        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Book.Sheets.List.Remove(Me)
            Book.Sheets.Insert(Me, Before, After)
        End Sub

        ' Copies the sheet, with its cells and formats, before or after the sheet given (into that sheet's workbook).
        Public Sub Copy(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Dim target As Worksheet = CType(If(Before, After), Worksheet)
            ' With neither Before nor After the copy goes into this workbook, whereas Excel puts
            ' it into a new one.
            Dim oBook As Workbook = If(target Is Nothing, Book, target.Book)
            Dim sName As String = Name
            Dim n As Integer = 2
            Do While oBook.Sheets.List.Exists(Function(s) String.Compare(CType(s, Worksheet).Name, sName, True) = 0)
                sName = Name & " (" & n & ")"
                n += 1
            Loop
            Dim copy As New Worksheet(oBook, sName)
            For Each k As Long In CellStore.Keys
                copy.CellStore(k) = CopyCell(CellStore(k))
            Next
            For Each k As Integer In ColumnFormats.Keys
                copy.ColumnFormats(k) = New Dictionary(Of String, Object)(ColumnFormats(k))
            Next
            copy.Visible = Visible
            oBook.Sheets.Insert(copy, Before, After)
            oBook.ActiveSheet = copy
        End Sub

        Friend Shared Function CopyCell(ByVal c As Cell) As Cell
            ' MergeArea is not carried over, so a copy loses merged areas that Excel's Copy keeps.
            Dim n As New Cell With {.Value = c.Value, .Comment = c.Comment}
            For Each f As KeyValuePair(Of String, Object) In c.Formats
                n.Formats(f.Key) = f.Value
            Next
            Return n
        End Function

        ' Pastes the tab and line text of the clipboard at the selected cell, one cell a value.
        Public Sub Paste(Optional ByVal Destination As Object = Nothing, Optional ByVal Link As Object = Nothing)
            Dim start As Range = If(CType(Destination, Range), If(SelectedRange, New Range(Me, 1, 1, 1, 1)))
            Dim data As IDataObject = Clipboard.GetDataObject()
            If data Is Nothing OrElse Not data.GetDataPresent(DataFormats.UnicodeText) Then Exit Sub
            Dim sText As String = CStr(data.GetData(DataFormats.UnicodeText))
            Dim lines() As String = sText.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Dim nLines As Integer = lines.Length
            If nLines > 0 AndAlso lines(nLines - 1) = "" Then nLines -= 1
            For i As Integer = 0 To nLines - 1
                Dim parts() As String = lines(i).Split(CChar(vbTab))
                For j As Integer = 0 To parts.Length - 1
                    GetCell(start.Row + i, start.Column + j, True).Value = Global.Microsoft.Office.Interop.Excel.Range.ParseValue(parts(j))
                Next
            Next
        End Sub
    End Class

    Public Class PageSetup
        Public Property CenterFooter As String
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property PrintComments As XlPrintLocation
    End Class

    Public Class OLEObjects
        Inherits ItemList(Of OLEObject)
        Public Function Add(Optional ByVal ClassType As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal Link As Object = Nothing, Optional ByVal DisplayAsIcon As Object = Nothing) As OLEObject
            Dim o As New OLEObject With {.FileName = CStr(Filename)}
            List.Add(o)
            Return o
        End Function
    End Class

    ' An embedded file (MakeBundle embeds the Word reports).
    Public Class OLEObject
        Public Property FileName As String
    End Class

    Public Class Comment
        Private m_sText As String
        Public Property Visible As Boolean
        Public ReadOnly Shape As New Shape()
        Public Function Text(Optional ByVal NewText As Object = Nothing, Optional ByVal Start As Object = Nothing, Optional ByVal Overwrite As Object = Nothing) As String
            ' Start and Overwrite are ignored and the whole text is replaced, unlike Excel, which
            ' can insert at a position.
            If NewText IsNot Nothing Then m_sText = CStr(NewText)
            Return m_sText
        End Function
    End Class

    Public Class Shape
        Public Property Width As Single
        Public Property Height As Single
    End Class

End Namespace
