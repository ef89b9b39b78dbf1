''' <summary>
''' "Export Session Data": the four export steps from the running main window on the reports
''' session (Data/Reports.xml), the saved export and the export schemes.
''' </summary>
Public Class ExportTests
    ''' <summary>Chooses Export Session Data, opens the session (the reports session by default) and goes on to export step 1 (the data groups).</summary>
    Friend Shared Sub ToGroups(ByVal f As frmMain, Optional ByVal sData As String = "Reports.xml")
        MakeSession(Path.Combine(Sessions, "Reports.tpz"), sData)
        f.optExport.PerformClick()
        GoNext(f)
        f.SessionView.Items(0).Selected = True
        GoNext(f)
    End Sub

    ''' <summary>Ticks the four data groups, every participant field and the three score formats, and goes on to export step 3.</summary>
    Friend Shared Sub ToColumns(ByVal f As frmMain, Optional ByVal setScores As Action = Nothing, Optional ByVal sData As String = "Reports.xml")
        ToGroups(f, sData)
        For Each i As ListViewItem In f.QnAView.Items : i.Checked = True : Next
        GoNext(f)
        For Each i As ListViewItem In f.Partview.Items : i.Checked = True : Next
        f.chkScoreFormat0.Checked = True : f.chkScoreFormat1.Checked = True : f.chkScoreFormat2.Checked = True
        If setScores IsNot Nothing Then setScores()
        GoNext(f)
    End Sub

    Private Shared Function Tags(ByVal f As frmMain) As String
        Return String.Join(",", f.DataView.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)))
    End Function

    ''' <summary>The four data groups, comma with quotes, tab without qualifier and fixed width; Save Export writes the text shown.</summary>
    <Fact>
    Public Sub Export_FourGroups_CommaTabAndFixedWidth_SavedAsShown()
        WithMain(Sub(f)
                     ToColumns(f)
                     GoNext(f)
                     Dim sLines() As String = f.txtExport.Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                     Assert.Contains("""Room1"",""2"",""0A1B2D"",""Bo"",""Ng"",""555-0102"",""False"",""False"",""33.33"",""F"",""33.33""", sLines)
                     Assert.Contains("""Room2"",""1"",""0A1B2F"",""Di"",""Po"",""555-0104"",""False"",""True"",""66.67"",""D"",""66.67""", sLines)
                     Assert.Contains("""Capital of France?"",""Paris"",""paris"",""Paris"",""Rome"",""paris"",""Rome""", sLines)
                     Assert.Contains("""Largest planet?"",""Mars"",""Jupiter"",""Venus"",""2"",""2"",""3"",""2""", sLines)
                     Dim sFile As String = Path.Combine(Path.GetTempPath(), "draleza-export.txt")
                     File.Delete(sFile)
                     Answering(Sub() ClickToolBar(f, f.ToolBar4, 0, "ToolBar4_ButtonClick"), sFile, "OK")
                     Assert.Equal(f.txtExport.Text, File.ReadAllText(sFile))

                     f.btnBack.PerformClick() : Pump(200)
                     f.optDelimiter2.Checked = True : f.optText2.Checked = True
                     GoNext(f)
                     Assert.Contains(String.Join(vbTab, "Room2", "1", "0A1B2F", "Di", "Po", "555-0104", "False", "True", "66.67", "D", "66.67"), f.txtExport.Text)
                     f.btnBack.PerformClick() : Pump(200)
                     f.optFixWid.Checked = True : f.optFixed0.Checked = True
                     GoNext(f)
                     Assert.Contains("Room2     1     0A1B2F     Di     Po     555-0104     False     True     66.67     D     66.67", f.txtExport.Text)
                 End Sub)
    End Sub

    ''' <summary>Without the responses group, a participant on a device past the session's responses is left out as one without responses.</summary>
    <Fact>
    Public Sub Export_WithoutResponses_LeavesOutAParticipantPastTheResponses()
        WithMain(Sub(f)
                     ToGroups(f, WithParticipantPastTheResponses())
                     For Each i As ListViewItem In f.QnAView.Items : i.Checked = i.Index <> 2 : Next
                     GoNext(f)
                     For Each i As ListViewItem In f.Partview.Items : i.Checked = True : Next
                     GoNext(f)
                     GoNext(f)
                     Assert.Equal(4, f.txtExport.Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Count(Function(s) s.StartsWith("""Room")))
                 End Sub)
    End Sub

    ''' <summary>Vertical responses: question lines first, then participant lines with the responses; a joined column keeps both values whole.</summary>
    <Fact>
    Public Sub Export_VerticalResponses_WithAJoinedColumn()
        WithMain(Sub(f)
                     ToColumns(f, Sub() f.optVertical.Checked = True)
                     f.DataView.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = "3").Selected = True
                     ClickToolBar(f, f.ToolBar2, 1, "ToolBar2_ButtonClick")
                     GoNext(f)
                     Dim sLines() As String = f.txtExport.Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                     Assert.Equal("""Capital of France?"",""Paris"",""paris""", sLines(2))
                     Assert.Equal("""Room2"",""1"",""0A1B2F"",""Di Po"",""555-0104"",""False"",""True"",""66.67"",""D"",""66.67"",""1"",""2"",""Rome"",""2""", sLines(7))
                 End Sub)
    End Sub

    ''' <summary>Point values with a bonus question and total points: percent of the points possible without the bonus, its letter, and the points.</summary>
    <Fact>
    Public Sub Scores_PointValuesBonusAndLetters()
        WithMain(Sub(f)
                     ToColumns(f, Sub()
                                      f.optPVALS.Checked = True
                                      f.Bonusview.Items.Cast(Of ListViewItem).First(Function(i) i.Text.Contains("Capital")).Checked = True
                                      f.txtTotpoints.Text = "50"
                                  End Sub)
                     Assert.EndsWith("""Ann"",""Lee"",""555-0101"",""True"",""False"",""150"",""A"",""30""", f.txtExample.Text)
                     GoNext(f)
                     Assert.Contains("""Bo"",""Ng"",""555-0102"",""False"",""False"",""50"",""F"",""10""", f.txtExport.Text)
                     Assert.Contains("""Cy"",""Oz"",""555-0103"",""True"",""False"",""100"",""A"",""20""", f.txtExport.Text)
                 End Sub)
    End Sub

    ''' <summary>Step 3 column editing: move to the bottom, insert a blank, join, delete the blank; the preview line follows.</summary>
    <Fact>
    Public Sub Columns_MoveBlankJoinDelete_PreviewFollows()
        WithMain(Sub(f)
                     ToColumns(f)
                     f.DataView.Items(0).Selected = True
                     ClickToolBar(f, f.ToolBar1, 3, "ToolBar1_ButtonClick")
                     Assert.Equal("A,0,1,2,3,4,5,6,7,Sp,Sl,Sv,R,Q", Tags(f))
                     f.DataView.SelectedItems.Clear()
                     f.DataView.Items(4).Selected = True
                     ClickToolBar(f, f.ToolBar2, 0, "ToolBar2_ButtonClick")
                     Assert.StartsWith("""Room1"",""1"",""0A1B2C"","""",""Ann"",", f.txtExample.Text)
                     f.DataView.SelectedItems.Clear()
                     f.DataView.Items(4).Selected = True
                     ClickToolBar(f, f.ToolBar2, 1, "ToolBar2_ButtonClick")
                     Assert.StartsWith("""Room1"",""1"",""0A1B2C"","" Ann"",""Lee"",", f.txtExample.Text)
                     f.DataView.SelectedItems.Clear()
                     f.DataView.Items(4).Selected = True
                     ClickToolBar(f, f.ToolBar2, 3, "ToolBar2_ButtonClick")
                     Assert.Equal("A,0,1,2,J,3,4,5,6,7,Sp,Sl,Sv,R,Q", Tags(f))
                     Assert.StartsWith("""Room1"",""1"",""0A1B2C Ann"",""Lee"",", f.txtExample.Text)
                 End Sub)
    End Sub
    ''' <summary>A saved scheme (.tpx) brings back the groups, fields, column order, joined columns, delimiter and score format in a later export with "Use export schemes", also of another session.</summary>
    <Fact>
    Public Sub Scheme_SavedThenUsed_GivesTheSameExport()
        Dim sScheme As String = Path.Combine(Path.GetTempPath(), "draleza-scheme.tpx")
        File.Delete(sScheme)
        Dim sExport As String = Nothing
        WithMain(Sub(f)
                     ToColumns(f, Sub() f.optPVALS.Checked = True)
                     f.DataView.Items(0).Selected = True
                     ClickToolBar(f, f.ToolBar1, 3, "ToolBar1_ButtonClick")
                     f.DataView.SelectedItems.Clear()
                     f.DataView.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = "3").Selected = True
                     ClickToolBar(f, f.ToolBar2, 1, "ToolBar2_ButtonClick")
                     f.optDelimiter2.Checked = True
                     GoNext(f)
                     sExport = f.txtExport.Text
                     Answering(Sub() ClickToolBar(f, f.ToolBar4, 1, "ToolBar4_ButtonClick"), sScheme, "OK")
                 End Sub)
        Assert.Contains("<header field=""true"">phone</header>", File.ReadAllText(sScheme))
        ' Opens a session with "Use export schemes" and the saved scheme chosen, and goes on to the fields.
        Dim WithScheme As Action(Of frmMain, String) = Sub(f, sData)
                                                           File.Copy(sScheme, Path.Combine(Docs, "Export Schemes", "Mine.tpx"))
                                                           ToGroups(f, sData)
                                                           f.ChkUseSchemes.Checked = True
                                                           Pump(200)
                                                           f.SchemeView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Mine.tpx").Selected = True
                                                           GoNext(f)
                                                       End Sub
        WithMain(Sub(f)
                     WithScheme(f, "Reports.xml")
                     Assert.True(f.optPVALS.Checked)
                     Assert.True(f.Partview.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Phone").Checked)
                     GoNext(f)
                     Assert.Equal("Q", CStr(f.DataView.Items(f.DataView.Items.Count - 1).Tag))
                     GoNext(f)
                     Assert.Equal(sExport, f.txtExport.Text)
                 End Sub)
        WithMain(Sub(f)
                     WithScheme(f, "QuizA.xml")
                     GoNext(f) : GoNext(f)
                     Assert.Contains(String.Join(vbTab, """1""", """2""", """0A1B2D""", """Bo Ng""", """50"""), f.txtExport.Text)
                 End Sub)
    End Sub

    ''' <summary>ToolBar3 opens schemes into Export Schemes (a name in use gets "Copy of") and deletes the selected one.</summary>
    <Fact>
    Public Sub Schemes_OpenAndDelete()
        WithMain(Sub(f)
                     ToGroups(f)
                     Dim sSource As String = Path.Combine(Path.GetTempPath(), "draleza-open", "Default.tpx")
                     Directory.CreateDirectory(Path.GetDirectoryName(sSource))
                     File.WriteAllText(sSource, "<exportscheme questions=""1""/>")
                     File.Copy(sSource, Path.Combine(Docs, "Export Schemes", "Default.tpx"), True)
                     f.ChkUseSchemes.Checked = True
                     Answering(Sub() ClickToolBar(f, f.ToolBar3, 0, "ToolBar3_ButtonClick"), sSource)
                     Dim sCopy As String = LanguageInitialization.DISPLAYTEXT("CpySessCpyOf") & " Default.tpx"
                     Assert.True(File.Exists(Path.Combine(Docs, "Export Schemes", sCopy)))
                     Assert.Empty(Directory.GetFiles(Sessions, "*.tpx"))
                     Assert.Contains(sCopy, f.SchemeView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                     f.SchemeView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sCopy).Selected = True
                     ClickToolBar(f, f.ToolBar3, 1, "ToolBar3_ButtonClick")
                     Assert.False(File.Exists(Path.Combine(Docs, "Export Schemes", sCopy)))
                     Assert.Equal({"Default.tpx"}, f.SchemeView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                 End Sub)
    End Sub
End Class
