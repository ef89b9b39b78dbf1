' Stand-in for Excel (Microsoft.Office.Interop.Excel), a host program that can't be had here.
Namespace Microsoft.Office.Interop.Excel
    Public Enum Constants
        xlAutomatic = -4105
        xlBottom = -4107
        xlCenter = -4108
        xlLeft = -4131
        xlRight = -4152
    End Enum
    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum
    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum
    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum
    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum
    Public Enum XlTickMark
        xlTickMarkCross = 4
        xlTickMarkNone = -4142
    End Enum
    Public Enum XlChartType
        xl3DColumnClustered = 54
        xl3DPieExploded = 70
        xlBubble = 15
        xlLine = 4
        xlXYScatter = -4169
    End Enum
    Public Enum XlTextParsingType
        xlDelimited = 1
    End Enum
    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum
    Public Enum XlTickLabelPosition
        xlTickLabelPositionNextToAxis = 4
        xlTickLabelPositionNone = -4142
    End Enum
    Public Enum XlScaleType
        xlScaleLinear = -4132
    End Enum
    Public Enum XlDisplayUnit
        xlNone = -4142
    End Enum
    Public Enum XlAxisCrosses
        xlAxisCrossesCustom = -4114
    End Enum
    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum
    Public Enum XlPrintLocation
        xlPrintInPlace = 16
    End Enum
    Public Enum XlLegendPosition
        xlLegendPositionBottom = -4107
    End Enum
    Public Enum XlDataLabelsType
        xlDataLabelsShowBubbleSizes = 6
    End Enum
    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
    End Enum


    ' The application: its workbooks, the active one and its window. Visible stands for showing the workbooks to the user.
    Public Class Application
        Private ReadOnly m_oBooks As Workbooks
        Private ReadOnly m_oWindow As New Window(Me)

        Public Sub New()
            m_oBooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return m_oBooks
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return m_oBooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                If ActiveWorkbook Is Nothing Then Return Nothing
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return m_oWindow
            End Get
        End Property

        Public ReadOnly Property Worksheets(ByVal index As Object) As Object
            Get
                Return ActiveWorkbook.Sheets(index)
            End Get
        End Property

        Private m_bVisible As Boolean
        Private Shared m_iShown As Integer

        ' Showing the workbooks: each open one is written as an .xls file into the folder
        ' "Excel stand-in" under the temp folder, and its path goes to standard output.
        Public Property Visible As Boolean
            Get
                Return m_bVisible
            End Get
            Set(ByVal value As Boolean)
                m_bVisible = value
                If Not value Then Return
                Dim sFolder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Excel stand-in")
                System.IO.Directory.CreateDirectory(sFolder)
                For Each book As Workbook In m_oBooks
                    m_iShown += 1
                    Dim sFile As String = System.IO.Path.Combine(sFolder, System.Diagnostics.Process.GetCurrentProcess().Id & "-" & m_iShown & ".xls")
                    WorkbookFile.Save(book, sFile)
                    Console.WriteLine(sFile)
                Next
            End Set
        End Property
        Public Property CutCopyMode As Object
        Public Property DisplayAlerts As Boolean = True

        ' The version of this stand-in.
        Public ReadOnly Property Version As String
            Get
                Return GetType(Application).Assembly.GetName().Version.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Every workbook is dropped unsaved and DisplayAlerts is ignored, where Excel would ask
        ''' about unsaved changes while alerts are on.
        ''' </summary>
        Public Sub Quit()
            m_oBooks.CloseAll()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Window
        Private ReadOnly m_oApp As Application
        Public Sub New(ByVal app As Application)
            m_oApp = app
        End Sub
        Public Property DisplayGridlines As Boolean = True
        Public ReadOnly Property SelectedSheets As Sheets
            Get
                Dim s As New Sheets(m_oApp.ActiveWorkbook, False)
                s.List.Add(m_oApp.ActiveSheet)
                Return s
            End Get
        End Property
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly m_oApp As Application
        Private ReadOnly m_lBooks As New List(Of Workbook)
        Friend Active As Workbook

        Friend Sub New(ByVal app As Application)
            m_oApp = app
        End Sub

        ''' <summary>
        ''' Template is ignored, so a blank three-sheet workbook is always made, unlike Excel.
        ''' </summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Active = New Workbook(m_oApp, Me)
            m_lBooks.Add(Active)
            Return Active
        End Function

        ''' <summary>
        ''' UpdateLinks and ReadOnly are ignored, unlike Excel.
        ''' </summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Workbook
            Active = Workbook.Load(m_oApp, Me, Filename)
            m_lBooks.Add(Active)
            Return Active
        End Function

        Public Function _Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Workbook
            Return Open(Filename, UpdateLinks, [ReadOnly])
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_lBooks.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Workbook
            Get
                ' Only a number is taken, so a workbook name throws on CInt here, where Excel
                ' would accept it.
                Return m_lBooks(CInt(index) - 1)
            End Get
        End Property

        Friend Sub Remove(ByVal book As Workbook)
            m_lBooks.Remove(book)
            If Active Is book Then Active = If(m_lBooks.Count > 0, m_lBooks(m_lBooks.Count - 1), Nothing)
        End Sub

        Friend Sub CloseAll()
            m_lBooks.Clear()
            Active = Nothing
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lBooks.GetEnumerator()
        End Function
    End Class

    ' A workbook: its sheets (three at first, as a new workbook has), its custom properties and the file it was saved to.
    Public Class Workbook
        Friend ReadOnly App As Application
        Private ReadOnly m_oBooks As Workbooks
        Private ReadOnly m_oSheets As Sheets
        Friend ActiveSheet As Worksheet
        Public ReadOnly CustomDocumentProperties As New Microsoft.Office.Core.DocumentProperties()
        Public Property FullName As String

        Friend Sub New(ByVal app As Application, ByVal books As Workbooks, Optional ByVal sheetCount As Integer = 3)
            Me.App = app
            m_oBooks = books
            m_oSheets = New Sheets(Me, True)
            For i As Integer = 1 To sheetCount
                m_oSheets.Add()
            Next
            If sheetCount > 0 Then ActiveSheet = m_oSheets.List(0)
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return m_oSheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return m_oSheets
            End Get
        End Property

        ''' <summary>
        ''' Every argument but Filename is ignored, so no file format, password or read-only flag
        ''' takes effect, unlike Excel.
        ''' </summary>
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            FullName = CStr(Filename)
            WorkbookFile.Save(Me, FullName)
        End Sub

        Public Sub _SaveAs(Optional ByVal Filename As Object = Nothing)
            SaveAs(Filename)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' With SaveChanges left out, or with a workbook never saved, this closes without
            ' saving and without asking, where Excel would prompt about unsaved changes while
            ' alerts are on.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) AndAlso FullName <> "" Then WorkbookFile.Save(Me, FullName)
            m_oBooks.Remove(Me)
        End Sub

        Friend Shared Function Load(ByVal app As Application, ByVal books As Workbooks, ByVal sFile As String) As Workbook
            Dim book As New Workbook(app, books, 0)
            book.FullName = sFile
            WorkbookFile.Load(book, sFile)
            If book.Sheets.Count = 0 Then book.Sheets.Add()
            book.ActiveSheet = book.Sheets.List(0)
            Return book
        End Function
    End Class

    ' The sheets of a workbook (or a selection of them), by 1-based index or by name.
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly m_oBook As Workbook
        Private ReadOnly m_bOwner As Boolean
        Friend ReadOnly List As New List(Of Object)
        Public ReadOnly HPageBreaks As New HPageBreaks()

        Friend Sub New(ByVal book As Workbook, ByVal owner As Boolean)
            m_oBook = book
            m_bOwner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Object
            Get
                If TypeOf index Is String Then
                    For Each s As Worksheet In List
                        If String.Compare(s.Name, CStr(index), True) = 0 Then Return s
                    Next
                    ' A missing name throws ArgumentException here, while Excel reports a
                    ' COMException.
                    Throw New ArgumentException("No sheet named " & CStr(index))
                End If
                Return List(CInt(index) - 1)
            End Get
        End Property

        ' Adds a sheet before Before, after After, or at the front (as Excel does), makes it active and returns it.
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim n As Integer = 1
            Do While List.Exists(Function(s) CType(s, Worksheet).Name = "Sheet" & n)
                n += 1
            Loop
            Dim sheet As New Worksheet(m_oBook, "Sheet" & n)
            Insert(sheet, Before, After)
            m_oBook.ActiveSheet = sheet
            Return sheet
        End Function

        Friend Sub Insert(ByVal sheet As Worksheet, ByVal Before As Object, ByVal After As Object)
            If Before IsNot Nothing Then
                List.Insert(List.IndexOf(Before), sheet)
            ElseIf After IsNot Nothing Then
                List.Insert(List.IndexOf(After) + 1, sheet)
            ElseIf m_bOwner AndAlso m_oBook.ActiveSheet IsNot Nothing Then
                List.Insert(List.IndexOf(m_oBook.ActiveSheet), sheet)
            Else
                List.Add(sheet)
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ' Page breaks: the rows before which a page break was added.
    Public Class HPageBreaks
        Public ReadOnly Rows As New List(Of Integer)
        Public Sub Add(ByVal Before As Object)
            Rows.Add(CType(Before, Range).Row)
        End Sub
    End Class
End Namespace
