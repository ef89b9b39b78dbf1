' Combines the .xls and .doc files in the Bundle folder under the user's app data path into a
' single new Excel workbook. Of the new workbook's first three sheets, the second and third are
' hidden, and the first acts as an anchor that every imported sheet is placed before; it is hidden
' once the loop ends. Each .xls contributes its visible sheets as copies, while each .doc is
' embedded on its own new sheet, which UniqueSheetName keeps distinctly named. Word runs alongside
' Excel until the loop ends, and the finished workbook is left visible.
Imports System.Reflection.Missing
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.SqlClient
Imports ChilkatDotNet


Partial Public Module ReportingMethods
    Public Function MakeBundle() As Boolean
        Dim CollapseWorkbook As Boolean
        Dim i As Integer
        Dim idx As Integer
        Dim NumberOfSheetsInWorkbook As Integer
        Dim DocTitle As String
        Dim SourceSheet As Excel.Worksheet
        Dim msoRng As Excel.Range
        Dim strFiles() As String
        Dim DestWb As Excel.Application = New Excel.Application
        Dim stStrFile As String
        Dim Source As Word.Document
        Dim SourceApp As Word.Application = New Word.Application
        Dim customProp As Object
        Dim ResultSheetName, BackgroundDataSheetName, TempDataSheetName As String
        Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        Dim fileCount As Integer
        fileCount = 1
        System.Windows.Forms.Application.DoEvents()
        'create new workbook for the workbooks and worksheets
        DestWb.Workbooks.Add()
        NumberOfSheetsInWorkbook = DestWb.ActiveWorkbook.Sheets.Count
        For idx = 1 To NumberOfSheetsInWorkbook
            Select Case idx
                Case 1
                    ResultSheetName = DestWb.ActiveWorkbook _
                        .Sheets(idx).name
                Case 2
                    BackgroundDataSheetName = DestWb.ActiveWorkbook.Sheets(idx).name
                    DestWb.ActiveWorkbook.Sheets(BackgroundDataSheetName).Visible = False
                Case 3
                    TempDataSheetName = DestWb.ActiveWorkbook _
                        .Sheets(idx).name
                    DestWb.ActiveWorkbook.Sheets(TempDataSheetName).Visible = False
            End Select
        Next
        ' These reads index sheets 1 to 3 directly, so the new workbook needs at least three
        ' sheets whatever the loop above found.
        ResultSheetName = DestWb.ActiveWorkbook.Sheets(1).name
        BackgroundDataSheetName = DestWb.ActiveWorkbook.Sheets(2).name
        TempDataSheetName = DestWb.ActiveWorkbook.Sheets(3).name
        DestWb.ActiveWorkbook.Sheets(BackgroundDataSheetName).Visible = False
        DestWb.ActiveWorkbook.Sheets(TempDataSheetName).Visible = False
        ' Each imported sheet goes before the anchor, so sheets keep the order of this array:
        ' files A then B give A's sheets, B's sheets, anchor.
        strFiles = Directory.GetFiles(USERAPPDATA & "\Bundle\")
        For idx = 0 To UBound(strFiles)
            stStrFile = strFiles(idx)
            ' The match uses the last three characters, lowercased, so "Report.XLS" is taken but
            ' "Report.xlsx" ends in "lsx" and is ignored like any other file.
            If LCase(Right(strFiles(idx), 3)) = "xls" Then
                ' The opened file becomes Workbooks(2), because the bundle is the only other open
                ' workbook and each file is closed before the next one is opened.
                DestWb.Workbooks._Open(strFiles(idx))
                For i = 1 To DestWb.Workbooks(2).Sheets.Count
                    ' Hidden sheets in the source are not copied.
                    If DestWb.Workbooks(2).Sheets(i).Visible = True Then
                        DestWb.Workbooks(2).Sheets(i).Copy _
                                (Before:=DestWb.Workbooks(1).Sheets(ResultSheetName))
                    End If
                Next i
                DestWb.Workbooks(2).Close()
            ElseIf LCase(Right(strFiles(idx), 3)) = "doc" Then
                If CollapseWorkbook = False Then
                    CollapseWorkbook = True
                End If
                System.Windows.Forms.Application.DoEvents()
                Source = SourceApp.Documents.Add(strFiles(idx))
                'look for the turning report type custom property
                For Each customProp In Source.CustomDocumentProperties
                    ' DocTitle is not reset per file, so a document without this property takes
                    ' the previous document's title, or none for the first one.
                    If customProp.Name = DISPLAYTEXT.Item("TurnRepType") Then
                        DocTitle = customProp.Value
                        Exit For
                    End If
                Next
                ' Sheets.Add puts the sheet before the active sheet, so the Move below is what
                ' places it just before the anchor.
                SourceSheet = DestWb.Workbooks(1).Sheets.Add

                '// Set static text:
                msoRng = SourceSheet.Range("I1")
                msoRng.AddComment()
                msoRng.Comment.Shape.Width = 200
                msoRng.Comment.Visible = True
                msoRng.Comment.Text(DISPLAYTEXT.Item("MkBundMsg"))
                msoRng = Nothing
                ' The document is embedded unlinked, so the bundle keeps its own copy of the file.
                SourceSheet.OLEObjects().Add(FileName:=strFiles(idx), link:=False, displayasicon:=False)

                ' Excel sheet names must be unique, so a counter is appended when two documents
                ' with the same report type give the same name.
                SourceSheet.Name = UniqueSheetName(DestWb.Workbooks(1), DISPLAYTEXT.Item("MkBundWd") & " " & DocTitle)

                SourceSheet.Move(before:=DestWb.Workbooks(1) _
                .Sheets(ResultSheetName))
                SourceSheet.Range("A1").Select()
                Source.Close()
            End If

            fileCount = fileCount + 1
        Next

        ' Word is started before the loop, whether or not a document was processed.
        SourceApp.Quit()

        ' Tags the bundle with the same report-type property name that was read from each
        ' document.
        DestWb.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT.Item("TurnRepType"), _
                                                        False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT.Item("MkBundName"))
        DestWb.ActiveWorkbook.Sheets(ResultSheetName).Visible = False
        DestWb.ActiveWorkbook.Sheets(1).Select()
        DestWb.Visible = True

        Cursor.Current = Cursors.Default
        System.Windows.Forms.Application.DoEvents()

        ' Only the COM references are released here; the Excel window stays open for the user.
        ReleaseCOMObjects(DestWb)
        ReleaseCOMObjects(SourceSheet)
        ReleaseCOMObjects(SourceApp)
        ReleaseCOMObjects(Source)
        SourceApp = Nothing
        Source = Nothing
        customProp = Nothing
        DestWb = Nothing
        SourceSheet = Nothing
    End Function

    ''' <summary>
    ''' Names are compared case-insensitively, as Excel does. If "Word Report" exists, "Word Report
    ''' (2)" is tried next, then "(3)", and the whole sheet collection is scanned again for each
    ''' candidate.
    ''' </summary>
    Private Function UniqueSheetName(ByVal Wb As Excel.Workbook, ByVal BaseName As String) As String
        Dim Candidate As String = BaseName
        Dim n As Integer = 1
        Dim Found As Boolean = True
        Do While Found
            Found = False
            For Each Sh As Object In Wb.Sheets
                If String.Compare(CStr(Sh.Name), Candidate, True) = 0 Then
                    Found = True
                    Exit For
                End If
            Next
            If Found Then
                n += 1
                Candidate = BaseName & " (" & n & ")"
            End If
        Loop
        Return Candidate
    End Function
End Module
