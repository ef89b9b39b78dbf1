''' <summary>
''' The program's start and its session-file jobs on step 2, through frmMain as the program runs it.
''' </summary>
Public Class StartAndSessionFileTests

    <Fact>
    Public Sub Start_OpensStep1WithTextsAndMakesTheFoldersAndDefaultScheme()
        WithMain(Sub(f)
                     ' The window must open on step 1, with its title and option caption taken
                     ' from the language texts; the first ReportTreeMenu item only needs some
                     ' text.
                     Assert.True(f.pnlStep1.Visible, "step 1")
                     Assert.Equal("DraleZa - " & LanguageInitialization.DISPLAYTEXT("frmMain"), f.Text)
                     Assert.Equal(LanguageInitialization.DISPLAYTEXT("optGenerateReports"), f.optGenerateReports.Text)
                     Assert.False(String.IsNullOrEmpty(f.ReportTreeMenu.Items(0).Text))
                     ' Each working folder must exist once the window is up, even though no
                     ' session has been added.
                     For Each sDir As String In {Sessions, Backup, Path.Combine(Docs, "Export Schemes"), Path.Combine(AppData, "Current Report"), Path.Combine(AppData, "Current Session"), Path.Combine(AppData, "Temp"), Path.Combine(AppData, "Bundle")}
                         Assert.True(Directory.Exists(sDir), sDir)
                     Next
                 End Sub)
        ' The program itself, started from its folder, unzips its default scheme.
        Dim sHome As String = RunProgram(Path.Combine(".config", "AlvaTra", "DraleZa", "Bundle"))
        ' The default scheme must have been unpacked into the documents folder, and Current Report
        ' made under the config folder, both within the home that RunProgram returns.
        Assert.True(File.Exists(Path.Combine(sHome, "DraleZa", "Export Schemes", "Default.tpx")))
        Assert.True(Directory.Exists(Path.Combine(sHome, ".config", "AlvaTra", "DraleZa", "Current Report")))
    End Sub

    <Fact>
    Public Sub CommandLine_SessionFileIsCopiedIntoSessions_AndXlUsesTheOtherFolders()
        ' The source lies outside the program's folders, so its copy into Sessions can be told
        ' apart.
        Dim sSource As String = MakeSession(Path.Combine(Path.GetTempPath(), "draleza-cmd", "Given.tpz"))
        Dim sHome As String = RunProgram(Path.Combine("DraleZa", "Sessions", "Given.tpz"), sSource)
        Assert.True(File.Exists(Path.Combine(sHome, "DraleZa", "Sessions", "Given.tpz")))
        ' With /xl the program uses another folder set: its Sessions folder must exist, and the
        ' default documents folder must not have been made at all.
        sHome = RunProgram(Path.Combine("Turning eXtended Learning", "Sessions"), "/xl")
        Assert.True(Directory.Exists(Path.Combine(sHome, "Turning eXtended Learning", "Sessions")))
        Assert.False(Directory.Exists(Path.Combine(sHome, "DraleZa")))
    End Sub

    <Fact>
    Public Sub Step2_ListsSessionsByName_SortsAndShowsBackups_AndNextGoesToReports()
        WithMain(Sub(f)
                     ' Week2 is made before Week1, so the sorted order checked below differs from
                     ' the order of creation; Old.tpz in Backup must not appear in the session
                     ' list.
                     MakeSession(Path.Combine(Sessions, "Week2.tpz"))
                     MakeSession(Path.Combine(Sessions, "Week1.tpz"))
                     MakeSession(Path.Combine(Backup, "Old.tpz"))
                     GoNext(f)
                     Assert.True(f.pnlStep2.Visible)
                     Dim names = f.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
                     Assert.Equal(2, names.Count)
                     Assert.Contains("Week1.tpz", names)
                     Assert.Contains("Week2.tpz", names)
                     ' Each item's second column must parse as a date.
                     Assert.All(f.SessionView.Items.Cast(Of ListViewItem), Sub(i) Assert.True(IsDate(i.SubItems(1).Text)))
                     ' The private handler is called as a click on header 0 would call it; sorting
                     ' by name must put Week1.tpz first.
                     CallPrivate(f, "SessionView_ColumnClick", f.SessionView, New ColumnClickEventArgs(0))
                     Assert.Equal("Week1.tpz", f.SessionView.Items(0).Text)

                     MakeSession(Path.Combine(Sessions, "Week3.tpz"))
                     ' F5 goes through the private shortcut handler, and the refreshed list must
                     ' pick up Week3.tpz, made after step 2 opened.
                     CallPrivate(f, "ShortcutKeyDownHandler", f, New KeyEventArgs(Keys.F5))
                     Assert.Equal(3, f.SessionView.Items.Count)

                     ' Setting Checked does not raise Click, so optBackup_Click is called
                     ' directly; Pump gives the backup list time to fill.
                     f.optBackup.Checked = True
                     CallPrivate(f, "optBackup_Click", f.optBackup, EventArgs.Empty)
                     Pump(200)
                     Assert.Equal({"Old.tpz"}, f.BackupView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())

                     f.optSessions.Checked = True
                     Pump(200)
                     ' With Week1.tpz selected, Next must open the reports panel and unpack the
                     ' session's TPSession.xml into Current Report.
                     f.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Week1.tpz").Selected = True
                     f.btnNext.PerformClick()
                     Pump(500)
                     Assert.True(f.pnlGenReports.Visible)
                     Assert.True(File.Exists(Path.Combine(AppData, "Current Report", "TPSession.xml")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub OpenSessionFiles_CopiesIntoSessions_WithCopyOfOnAClash()
        Dim sSource As String = MakeSession(Path.Combine(Path.GetTempPath(), "draleza-open", "Lecture.tpz"))
        WithMain(Sub(f)
                     GoNext(f)
                     ' Toolbar button 0 is clicked through the private ToolBar5_ButtonClick
                     ' handler, and the open dialog is answered with the source path.
                     Answering(Sub() ClickToolBar(f, f.ToolBar5, 0, "ToolBar5_ButtonClick"), sSource)
                     Assert.True(File.Exists(Path.Combine(Sessions, "Lecture.tpz")))
                     ' Opening the same file again clashes with Lecture.tpz. The copy's name is
                     ' the CpySessCpyOf text, a space and the file name, and that copy becomes the
                     ' selected item.
                     Answering(Sub() ClickToolBar(f, f.ToolBar5, 0, "ToolBar5_ButtonClick"), sSource)
                     Dim sCopy As String = LanguageInitialization.DISPLAYTEXT("CpySessCpyOf") & " Lecture.tpz"
                     Assert.True(File.Exists(Path.Combine(Sessions, sCopy)))
                     Assert.Equal(sCopy, f.SessionView.SelectedItems(0).Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DeleteSession_AsksThenRemovesTheFileAndRefreshes()
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Sessions, "Keep.tpz"))
                     MakeSession(Path.Combine(Sessions, "Drop.tpz"))
                     GoNext(f)
                     f.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Drop.tpz").Selected = True
                     ' Toolbar button 1 deletes the selected session; answering No must leave the
                     ' file in place.
                     Answering(Sub() ClickToolBar(f, f.ToolBar5, 1, "ToolBar5_ButtonClick"), "No")
                     Assert.True(File.Exists(Path.Combine(Sessions, "Drop.tpz")))
                     ' The item is selected again before the second try, so Yes acts on Drop.tpz;
                     ' afterwards only Keep.tpz may remain, both on disk and in the refreshed
                     ' list.
                     f.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Drop.tpz").Selected = True
                     Answering(Sub() ClickToolBar(f, f.ToolBar5, 1, "ToolBar5_ButtonClick"), "Yes")
                     Assert.False(File.Exists(Path.Combine(Sessions, "Drop.tpz")))
                     Assert.True(File.Exists(Path.Combine(Sessions, "Keep.tpz")))
                     Assert.Equal({"Keep.tpz"}, f.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClearBackupSessions_DeletesAllBackupsOnlyWhenConfirmed()
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Backup, "B1.tpz"))
                     MakeSession(Path.Combine(Backup, "B2.tpz"))
                     GoNext(f)
                     f.optBackup.Checked = True
                     CallPrivate(f, "optBackup_Click", f.optBackup, EventArgs.Empty)
                     Pump(200)
                     ' The first message must carry the BtnClrBkUpPermanent warning; with No, both
                     ' backups stay.
                     Dim seen = Answering(Sub() f.BtnClearBkUpSession.PerformClick(), "No")
                     Assert.Equal(2, Directory.GetFiles(Backup).Length)
                     Assert.Contains(LanguageInitialization.DISPLAYTEXT("BtnClrBkUpPermanent"), seen(0))
                     ' Yes removes every backup file and also empties BackupView.
                     Answering(Sub() f.BtnClearBkUpSession.PerformClick(), "Yes")
                     Assert.Empty(Directory.GetFiles(Backup))
                     Assert.Equal(0, f.BackupView.Items.Count)
                 End Sub)
    End Sub

End Class
