Imports NPOI.HSSF.UserModel

''' <summary>
''' The report wizard: each report of the tree, generated from the running main window on the
''' reports session (Data/Reports.xml: two locations, four participants of whom one is absent
''' and one in no team, multiple choice, demographic, fill-in, moment-to-moment, ranking,
''' standards and feedback), read back from the workbook or document it shows.
''' </summary>
Public Class ReportTests
    ''' <summary>Each report alone shows the rows it computes from the session (rows of a document are its paragraphs, tabs as "|").</summary>
    <Theory>
    <InlineData("nResQues", "4|||||||75%|3", "Keywords: Paris;paris|||||||50%|2", "Jupiter|||||||75%|3")>
    <InlineData("nResQuesChart", "4|||||3|75%", "Venus|||||1|25%")>
    <InlineData("nRankSum", "X criterion:|Cost", "Item A|||||3|4", "Item B|||||7|2")>
    <InlineData("nM2MRes", "Turning Moment to Moment Results", "|1.5" & vbLf & "|2" & vbLf & "|3")>
    <InlineData("nDemoComp", "|Paris;paris|Response Other|Total" & vbLf & "Team A|1|0|1" & vbLf & "Team B|0|1|1" & vbLf & "First|1|0|1" & vbLf & "Second|0|2|2")>
    <InlineData("nGraphComp", "Team A|100.00%|0.00%|0.00%" & vbLf & "Team B|0.00%|100.00%|0.00%")>
    <InlineData("nPListXL", "1|Room2|0A1B2F||||Di|Po|555-0104|False|True")>
    <InlineData("nPListWord", "Turning Participant List", "Device #|Location|Device ID|First Name|Last Name|Phone|Team A|Team B", "3|Room1|0A1B2E|Cy|Oz|555-0103|True|False")>
    <InlineData("nPartRes", "3|Room1|0A1B2E||Cy|Oz|555-0103|True|False|1|1|paris|-|3")>
    <InlineData("nPartResC-I", "2|Room1|0A1B2D||Bo|Ng|555-0102|False|False|2 i|2|Rome i|-|2 c|33.33%")>
    <InlineData("nPartResPts", "1|Room1|0A1B2C||Ann|Lee|555-0101|True|False|1 c|1|Paris c|-|2 c|30")>
    <InlineData("nResPartADet", " Bo Ng|||||||Responses||Answers", "3) Capital of France?|||||||Rome i||Keywords: Paris; paris")>
    <InlineData("nResPartRDet", "3) Capital of France?||||||Rome " & vbLf & "    [Paris;paris]", "Correct %||||||33.33%")>
    <InlineData("nRespDataExp", "(Location: Room2) (Device #: 1)|1|2|Rome|-|2")>
    <InlineData("nResPart", "5) Largest planet?|||||||3 i" & vbLf & "|Jupiter" & vbLf & "|||||||66.67%")>
    <InlineData("nOutline", "1) 2+2?" & vbLf & "|correct - 4" & vbLf & "|incorrect - 5")>
    <InlineData("nPartQC", "Bo Ng Says  (10:01): ||||Too fast", "Presenter Says (10:02): ||||Slowing down")>
    <InlineData("nResGrp", "|3.) Venus", "|Team B = 100%" & vbLf & vbLf & vbLf & vbLf & "2.)  Year?")>
    <InlineData("nOAllStds", "Math.1 = 75%", "Geo.1 = 50%", "|Keywords: Paris;paris||||||50%|2")>
    <InlineData("nIndStds", " Bo Ng" & vbLf & vbLf & "|Math.1 = 50%", "|Geo.1 = 100%" & vbLf & "|3.)  Capital of France? (fill in the blank)" & vbLf & "ü|Response: Paris", "|Geo.1 = 0%" & vbLf & "|3.)  Capital of France? (fill in the blank)" & vbLf & "û|Response: Rome")>
    <InlineData("nGrpStds", "Math.1" & vbLf & vbLf & "|Team A = 100%", "|Team B = 100%", "|Second = 75%", "Geo.1", "|Team B = 0%")>
    <InlineData("nIndScor", "5||88.89%|||33.33%||-55.56%", "3||Rome i|||Paris;paris||66.67%")>
    <InlineData("nAttend", "Room1|2|Bo|Ng|ü", "Room1|3|Cy|Oz" & vbLf & "Room2|1|Di|Po|ü")>
    Public Sub EachReport_ShowsWhatItComputesFromTheSession(ByVal sTag As String, ParamArray expected() As String)
        WithMain(Sub(f)
                     Dim files As List(Of String) = Generate(f, "Reports.xml", sTag)
                     Assert.Single(files)
                     Dim sText As String = String.Join(vbLf, Content(files(0)))
                     For Each s As String In expected
                         Assert.Contains(s, sText)
                     Next
                 End Sub)
    End Sub

    ''' <summary>Clear All Checks unticks a report that was ticked alone, whose group was never ticked.</summary>
    <Fact>
    Public Sub ClearAllChecks_UnticksAReportTickedAlone()
        WithMain(Sub(f)
                     OpenReportTree(f, "Reports.xml")
                     f.ReportTree.Nodes(0).Nodes(0).Checked = True
                     CallPrivate(f, "mnuItemClrChks_Click", f.mnuItemClrChks, EventArgs.Empty)
                     Assert.DoesNotContain(f.ReportTree.Nodes.Cast(Of TreeNode).SelectMany(Function(t) t.Nodes.Cast(Of TreeNode)), Function(n) n.Checked)
                 End Sub)
    End Sub

    ''' <summary>Several ticked reports are saved into Bundle and merged into one shown workbook, a Word report as a sheet of its own.</summary>
    <Fact>
    Public Sub Bundle_MergesTheTickedReportsIntoOneWorkbook()
        WithMain(Sub(f)
                     Dim files As List(Of String) = Generate(f, "Reports.xml", "nResQues", "nPListWord", "nAttend")
                     Assert.Equal(3, Directory.GetFiles(Path.Combine(AppData, "Bundle")).Length)
                     Dim sBundle As String = Assert.Single(files)
                     Dim names As List(Of String) = SheetNames(sBundle)
                     Assert.Contains("Results by Question", names)
                     Assert.Contains("Turning Attendance Report", names)
                     Assert.Contains("Word Participant List", names)
                     Assert.Contains("Jupiter|||||||75%|3", Rows(sBundle, names.IndexOf("Results by Question")))
                 End Sub)
    End Sub

    ''' <summary>Cancel while a bundle is made stops it: nothing is shown and the bundle files are deleted.</summary>
    <Fact>
    Public Sub Bundle_CancelledShowsNothingAndDeletesItsFiles()
        WithMain(Sub(f)
                     Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 20}
                     AddHandler oTimer.Tick, Sub()
                                                 If f.BtnGenReport.Text = LanguageInitialization.DISPLAYTEXT("btnCancel") Then
                                                     oTimer.Stop()
                                                     f.BtnGenReport.PerformClick()
                                                 End If
                                             End Sub
                     oTimer.Start()
                     Dim files As List(Of String) = Generate(f, "Reports.xml", "nResQues", "nResPart", "nIndScor")
                     oTimer.Dispose()
                     Assert.Empty(files)
                     Assert.Empty(Directory.GetFiles(Path.Combine(AppData, "Bundle")))
                     Assert.Equal(LanguageInitialization.DISPLAYTEXT("BtnGenReport"), f.BtnGenReport.Text)
                 End Sub)
    End Sub

    ''' <summary>"Select another session" in the tree menu loads the session chosen from the list shown, here the backups.</summary>
    <Fact>
    Public Sub SelectAnotherSession_LoadsItFromTheBackupListWhenShown()
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Backup, "A.tpz"), "Reports.xml")
                     MakeSession(Path.Combine(Backup, "B.tpz"))
                     GoNext(f)
                     f.optBackup.Checked = True
                     CallPrivate(f, "optBackup_Click", f.optBackup, EventArgs.Empty)
                     Pump(200)
                     f.BackupView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "A.tpz").Selected = True
                     GoNext(f)
                     Dim sCurrent As String = Path.Combine(AppData, "Current Report", "TPSession.xml")
                     Assert.Contains("name=""Reports""", File.ReadAllText(sCurrent))
                     Dim oItem As ToolStripItem = f.mnuItemSelNewSess.DropDownItems("B")
                     f.mnuItemSelNewSess_DropDownItemClicked(f.mnuItemSelNewSess, New ToolStripItemClickedEventArgs(oItem))
                     Assert.Contains("name=""Week""", File.ReadAllText(sCurrent))
                 End Sub)
    End Sub

    ''' <summary>Participant results grey the row of the absent participant, also when a participant without responses was skipped before.</summary>
    <Fact>
    Public Sub PartResults_GreysTheAbsentParticipantsRow()
        Dim sData As String = WithParticipantPastTheResponses()
        WithMain(Sub(f)
                     Dim sFile As String = Assert.Single(Generate(f, sData, "nPartRes"))
                     Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read)
                         Dim wb As New HSSFWorkbook(fs)
                         Dim ws = wb.GetSheetAt(0)
                         For r As Integer = 6 To 9
                             Dim bGrey As Boolean = ws.GetRow(r).GetCell(4).CellStyle.GetFont(wb).Color = 48 + 7
                             Assert.Equal(ws.GetRow(r).GetCell(4).ToString() = "Cy", bGrey)
                         Next
                     End Using
                 End Sub)
    End Sub

    ''' <summary>Individual Standards: a question that the location's response leaves without an answer for the participant, or with an empty one, is not right.</summary>
    <Theory>
    <InlineData("<response location=""Room2"" start=""2"" end=""2"">Room2,2,2,2;")>
    <InlineData("<response location=""Room2"" start=""1"" end=""1"">Room2,1,1,;")>
    Public Sub IndividualStandards_AQuestionWithoutAnAnswerIsNotRight(ByVal sResponse As String)
        Dim sData As String = Path.Combine(Path.GetTempPath(), "draleza-unanswered.xml")
        File.WriteAllText(sData, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Reports.xml")).Replace("<response location=""Room2"" start=""1"" end=""1"">Room2,1,1,2;", sResponse))
        WithMain(Sub(f)
                     ' Di answered the first Math.1 question right and gave no answer to the second.
                     Assert.Contains(" Di Po" & vbLf & vbLf & "|Math.1 = 50%", String.Join(vbLf, Content(Assert.Single(Generate(f, sData, "nIndStds")))))
                 End Sub)
    End Sub

    ''' <summary>Participant Results: every column past the twenty-first is fitted to its answers too.</summary>
    <Fact>
    Public Sub PartResults_FitsTheColumnsPastTheTwentyFirst()
        Dim doc As New Xml.XmlDocument()
        doc.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Reports.xml"))
        Dim oQ5 As Xml.XmlElement = CType(doc.SelectSingleNode("//question[@id='Q5']"), Xml.XmlElement)
        For i As Integer = 6 To 14
            Dim oCopy As Xml.XmlElement = CType(oQ5.ParentNode.AppendChild(oQ5.CloneNode(True)), Xml.XmlElement)
            oCopy.SetAttribute("id", "Q" & i) : oCopy.SetAttribute("order", CStr(i)) : oCopy.SetAttribute("slideid", "S" & i)
        Next
        CType(oQ5.ParentNode, Xml.XmlElement).SetAttribute("count", "14")
        Dim sData As String = Path.Combine(Path.GetTempPath(), "draleza-wide.xml")
        doc.Save(sData)
        WithMain(Sub(f)
                     Using fs As New FileStream(Assert.Single(Generate(f, sData, "nPartRes")), FileMode.Open, FileAccess.Read)
                         Dim ws = New HSSFWorkbook(fs).GetSheetAt(0)
                         ' Columns 22 and 23 are fitted to the titles of questions 13 and 14.
                         Assert.Equal({20, 20}, Enumerable.Range(21, 2).Select(Function(c) ws.GetColumnWidth(c) \ 256))
                     End Using
                 End Sub)
    End Sub
End Class
