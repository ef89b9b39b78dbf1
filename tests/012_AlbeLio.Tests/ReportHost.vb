Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' Runs the report wizard as the user does, and reads back what the Excel and Word stand-ins
''' showed.
''' </summary>
Public Module ReportHost
    Public ReadOnly Property Shown As String() = {Path.Combine(Path.GetTempPath(), "Excel stand-in"), Path.Combine(Path.GetTempPath(), "Word stand-in")}

    ''' <summary>
    ''' Opens the session's report tree, ticks the reports by tag and clicks Generate. Returns the files shown since, oldest first.
    ''' </summary>
    Public Function Generate(ByVal f As frmMain, ByVal sData As String, ParamArray tags() As String) As List(Of String)
        OpenReportTree(f, sData)
        Dim lBefore As List(Of String) = ShownFiles()
        For Each n As TreeNode In f.ReportTree.Nodes.Cast(Of TreeNode).SelectMany(Function(t) t.Nodes.Cast(Of TreeNode))
            n.Checked = tags.Contains(CStr(n.Tag))
        Next
        ' A report shows no message; one that does is answered and fails the test with its text.
        Dim seen As List(Of String) = Answering(Sub() f.BtnGenReport.PerformClick(), "OK", "OK", "OK")
        If seen.Count > 0 Then Throw New Exception("The report showed: " & String.Join(" // ", seen))
        Return ShownFiles().Except(lBefore).ToList()
    End Function

    ''' <summary>A copy of the reports session with one more participant, present and without responses, on device 9 of Room1, past the responses.</summary>
    Public Function WithParticipantPastTheResponses() As String
        Dim doc As New Xml.XmlDocument()
        doc.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Reports.xml"))
        Dim oCy As Xml.XmlElement = CType(doc.SelectSingleNode("//participant[@unitid='3']"), Xml.XmlElement)
        Dim oEd As Xml.XmlElement = CType(oCy.CloneNode(True), Xml.XmlElement)
        oEd.SetAttribute("unitid", "9")
        oEd.SetAttribute("attendance", "True")
        oCy.ParentNode.InsertBefore(oEd, oCy)
        CType(oCy.ParentNode, Xml.XmlElement).SetAttribute("count", "5")
        Dim sData As String = Path.Combine(Path.GetTempPath(), "draleza-skipped.xml")
        doc.Save(sData)
        Return sData
    End Function

    ''' <summary>Puts the session file in Sessions, opens it on step 2 and goes on to the report tree.</summary>
    Public Sub OpenReportTree(ByVal f As frmMain, ByVal sData As String)
        MakeSession(Path.Combine(Sessions, "Reports.tpz"), sData)
        GoNext(f)
        f.SessionView.Items(0).Selected = True
        GoNext(f)
    End Sub

    Private Function ShownFiles() As List(Of String)
        Return Shown.Where(AddressOf Directory.Exists).SelectMany(AddressOf Directory.GetFiles).OrderBy(Function(s) File.GetLastWriteTimeUtc(s)).ThenBy(Function(s) s).ToList()
    End Function

    ''' <summary>The rows of a sheet of a shown workbook, each as its cell texts joined by "|", without trailing empty cells.</summary>
    Public Function Rows(ByVal sFile As String, Optional ByVal iSheet As Integer = 0) As List(Of String)
        Dim l As New List(Of String)
        Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
            Dim ws As ISheet = New HSSFWorkbook(fs).GetSheetAt(iSheet)
            For r As Integer = 0 To ws.LastRowNum
                Dim row As IRow = ws.GetRow(r)
                If row Is Nothing Then l.Add("") : Continue For
                Dim cells As New List(Of String)
                For c As Integer = 0 To Math.Max(row.LastCellNum - 1, 0)
                    Dim cell As ICell = row.GetCell(c)
                    cells.Add(If(cell Is Nothing, "", cell.ToString()))
                Next
                l.Add(String.Join("|", cells).TrimEnd("|"c))
            Next
        End Using
        Return l
    End Function

    ''' <summary>The paragraphs of a shown document.</summary>
    Public Function Paragraphs(ByVal sFile As String) As List(Of String)
        Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
            Return New NPOI.XWPF.UserModel.XWPFDocument(fs).Paragraphs.Select(Function(p) p.Text).ToList()
        End Using
    End Function

    ''' <summary>The rows of every sheet of a shown workbook, or the paragraphs of a shown document with tabs as "|".</summary>
    Public Function Content(ByVal sFile As String) As List(Of String)
        If sFile.EndsWith(".docx") Then Return Paragraphs(sFile).Select(Function(p) p.Replace(vbTab, "|")).ToList()
        Return Enumerable.Range(0, SheetNames(sFile).Count).SelectMany(Function(i) Rows(sFile, i)).ToList()
    End Function

    ''' <summary>The names of the sheets of a shown workbook.</summary>
    Public Function SheetNames(ByVal sFile As String) As List(Of String)
        Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
            Dim wb As New HSSFWorkbook(fs)
            Return Enumerable.Range(0, wb.NumberOfSheets).Select(Function(i) wb.GetSheetName(i)).ToList()
        End Using
    End Function
End Module
