Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' The session jobs of step 2 and after: merge, extract PowerPoint, XML and participant list,
''' e-mail and edit, through frmMain as the program runs it; and legacy sessions.
''' </summary>
Public Class SessionJobTests
    ''' <summary>Chooses a job on step 1, goes to step 2 and selects the named sessions.</summary>
    Private Shared Sub ToSessions(ByVal f As frmMain, ByVal oJob As RadioButton, ParamArray names() As String)
        ' Every item's Selected is assigned, not only the named ones, so any earlier selection is
        ' cleared, and a name with no matching item is simply never matched.
        oJob.PerformClick()
        GoNext(f)
        For Each i As ListViewItem In f.SessionView.Items
            i.Selected = names.Contains(i.Text)
        Next
    End Sub

    ''' <summary>The TPSession.xml of a session file.</summary>
    Private Shared Function SessionOf(ByVal sTpz As String) As XmlDocument
        ' The XmlDocument is fully loaded from the entry stream before the stream and archive are
        ' disposed, so the returned document stays usable; GetEntry gives Nothing when
        ' TPSession.xml is absent, and Open then fails.
        Using z As ZipArchive = ZipFile.OpenRead(sTpz)
            Dim doc As New XmlDocument()
            Using s As Stream = z.GetEntry("TPSession.xml").Open()
                doc.Load(s)
            End Using
            Return doc
        End Using
    End Function

    <Fact>
    Public Sub Merge_JoinsQuestionsAndParticipantsIntoANewSession()
        WithMain(Sub(f)
                     ' Two differing sessions are made, one from MakeSession's default data and
                     ' one from Reports.xml, so the merged result can be checked for content from
                     ' both.
                     MakeSession(Path.Combine(Sessions, "Week.tpz"))
                     MakeSession(Path.Combine(Sessions, "Reports.tpz"), "Reports.xml")
                     ToSessions(f, f.optMerge, "Week.tpz", "Reports.tpz")
                     Dim sMerged As String = Path.Combine(Sessions, "Merged.tpz")
                     ' The click runs with the answers listed after it: the merged file name, then
                     ' OK. The texts seen come back and are joined into the failure message if no
                     ' file was written.
                     Dim seen = Answering(Sub() f.BtnMerge.PerformClick(), sMerged, "OK")
                     Assert.True(File.Exists(sMerged), String.Join(" // ", seen))
                     Dim doc As XmlDocument = SessionOf(sMerged)
                     ' The seven question elements and a count attribute of 7 must agree, so the
                     ' merged count has to match the joined questions and not either source's own
                     ' count.
                     Assert.Equal(7, doc.SelectNodes("/session/questions/question").Count)
                     Assert.Equal("7", doc.SelectSingleNode("/session/questions").Attributes("count").Value)
                     Assert.NotNull(doc.SelectSingleNode("//question[text='Capital of France?']/responses/response[@location='Room2']"))
                     ' Each participant becomes a location:unitid key such as Room2:1. Equal
                     ' counts before and after Distinct mean no device appears twice, while
                     ' Room2:1 and 1:3 show participants from both sources are kept.
                     Dim locs = doc.SelectNodes("//participant").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("location") & ":" & p.GetAttribute("unitid")).ToList()
                     Assert.Equal(locs.Distinct().Count(), locs.Count)
                     Assert.Contains("Room2:1", locs)
                     Assert.Contains("1:3", locs)
                     ' The new file must show in the session list without a manual refresh.
                     Assert.Contains("Merged.tpz", f.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                 End Sub)
    End Sub

    ''' <summary>Merges QuizA (devices 1-3) and QuizB (devices 4-6; device 6 answers only its second question) through the window; returns the merged session's TPSession.xml.</summary>
    Private Shared Function MergedQuizzes() As String
        ' The merged XML is written to a temp file so it outlives this WithMain run and can be
        ' handed to a second window as a data file.
        Dim sXml As String = Path.Combine(Path.GetTempPath(), "draleza-merged.xml")
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Sessions, "QuizA.tpz"), "QuizA.xml")
                     MakeSession(Path.Combine(Sessions, "QuizB.tpz"), "QuizB.xml")
                     ToSessions(f, f.optMerge, "QuizA.tpz", "QuizB.tpz")
                     Dim sMerged As String = Path.Combine(Sessions, "Merged.tpz")
                     ' The texts seen are not checked here; the tests built on this function fail
                     ' on the merged content instead.
                     Answering(Sub() f.BtnMerge.PerformClick(), sMerged, "OK")
                     SessionOf(sMerged).Save(sXml)
                 End Sub)
        Return sXml
    End Function

    ''' <summary>The export of a merged session, whose later devices have no entries for the first session's questions, shows each answer under its own question.</summary>
    <Fact>
    Public Sub Merge_ExportShowsEachDevicesAnswersUnderItsOwnQuestion()
        Dim sXml As String = MergedQuizzes()
        WithMain(Sub(f)
                     ExportTests.ToColumns(f, sData:=sXml)
                     GoNext(f)
                     ' Splitting on both CRLF and LF, with empty entries removed, makes the
                     ' lookups below independent of the line-ending style.
                     Dim sLines() As String = f.txtExport.Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                     ' Each row holds the question, its two answer texts, then one column per
                     ' device 1 to 6. For 2+2?, a QuizA question, devices 1-3 give 1, 2, 1, and
                     ' devices 4-6 are empty because they have no entries for it.
                     Assert.Contains("""2+2?"",""4"",""5"",""1"",""2"",""1"","""","""",""""", sLines)
                     ' Red + blue? is QuizB's first question. Devices 4 and 5 give 1 and 2, and
                     ' device 6 stays empty because it answers only the second question. The
                     ' columns of devices 1-3 stay empty rather than taking later devices'
                     ' answers.
                     Assert.Contains("""Red + blue?"",""Purple"",""Green"","""","""","""",""1"",""2"",""""", sLines)
                     ' All three later devices answer QuizB's second question, so the row ends 1,
                     ' 2, 1 in the columns of devices 4, 5 and 6.
                     Assert.Contains("""Days in a week?"",""7"",""8"","""","""","""",""1"",""2"",""1""", sLines)
                 End Sub)
    End Sub

    ''' <summary>Participant Results of a merged session report the participants of both sessions.</summary>
    <Fact>
    Public Sub Merge_ParticipantResultsReportsBothSessionsParticipants()
        Dim sXml As String = MergedQuizzes()
        WithMain(Sub(f)
                     ' Assert.Single requires the nPartRes report to produce exactly one output;
                     ' its content lines are joined with LF so each row can be found as a
                     ' substring.
                     Dim sText As String = String.Join(vbLf, Content(Assert.Single(Generate(f, sXml, "nPartRes"))))
                     ' Device 1's row carries answers for QuizA's two questions and dashes for
                     ' QuizB's two.
                     Assert.Contains("1|1|0A1B2C||Ann|Lee|1|2|-|-", sText)
                     ' Device 6's row has dashes for all questions but the last, QuizB's second,
                     ' the only one it answered.
                     Assert.Contains("6|1|0A1B3E||Fay|Nye|-|-|-|1", sText)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExtractPowerPoint_CopiesThePresentationOfTheSession()
        WithMain(Sub(f)
                     Dim sTpz As String = MakeSession(Path.Combine(Sessions, "Week.tpz"))
                     ' The presentation is added as a Slides.ppt entry in Update mode after
                     ' MakeSession has written the archive, so the session holds exactly the text
                     ' the extracted file must equal.
                     Using z As ZipArchive = ZipFile.Open(sTpz, ZipArchiveMode.Update)
                         Using w As New StreamWriter(z.CreateEntry("Slides.ppt").Open())
                             w.Write("slides")
                         End Using
                     End Using
                     ToSessions(f, f.optExtractPPT, "Week.tpz")
                     Dim sOut As String = Path.Combine(Path.GetTempPath(), "draleza-out.ppt")
                     ' Deleting first keeps a file from an earlier run from passing the check;
                     ' File.Delete does not fail when the file is absent.
                     File.Delete(sOut)
                     Answering(Sub() f.BtnExtractPPP.PerformClick(), sOut, "OK")
                     Assert.Equal("slides", File.ReadAllText(sOut))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExtractXml_WritesTheSessionsXml()
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Sessions, "Reports.tpz"), "Reports.xml")
                     ToSessions(f, f.optExtractXML, "Reports.tpz")
                     Dim sOut As String = Path.Combine(Path.GetTempPath(), "draleza-out.xml")
                     File.Delete(sOut)
                     Answering(Sub() f.BtnExtractSessionXML.PerformClick(), sOut, "OK")
                     ' The extracted document's root must carry the name Reports, the session
                     ' built from Reports.xml.
                     Assert.Equal("Reports", LoadXml(sOut).DocumentElement.GetAttribute("name"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExtractPartList_AddsAGroupPerDemographicAnswer_AndASessionWithoutAListIsTold()
        WithMain(Sub(f)
                     MakeSession(Path.Combine(Sessions, "Reports.tpz"), "Reports.xml")
                     ToSessions(f, f.optExtractPartList, "Reports.tpz")
                     Dim sOut As String = Path.Combine(Path.GetTempPath(), "draleza-out.tpp")
                     File.Delete(sOut)
                     Answering(Sub() f.BtnExtractPartList.PerformClick(), sOut, "OK")
                     Dim doc As XmlDocument = LoadXml(sOut)
                     Assert.Equal("participantlist", doc.DocumentElement.Name)
                     ' Each answer to the demographic question should become a group header item.
                     ' The Room2 participant must be in the Second group, with no element at all
                     ' for First.
                     Assert.NotNull(doc.SelectSingleNode("//headeritems/item[@type='group' and .='Second']"))
                     Dim oDi As XmlElement = CType(doc.SelectSingleNode("//participant[@location='Room2']"), XmlElement)
                     Assert.Equal("True", oDi.SelectSingleNode("group[@name='Second']").InnerText)
                     Assert.Null(oDi.SelectSingleNode("group[@name='First']"))

                     ' A second source is built from Reports.xml with its participantlist removed
                     ' and saved as its own session. It is then brought into the list through the
                     ' private F5 handler.
                     Dim xDoc As XmlDocument = LoadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Reports.xml"))
                     xDoc.DocumentElement.RemoveChild(xDoc.SelectSingleNode("/session/participantlist"))
                     Dim sNoList As String = Path.Combine(Path.GetTempPath(), "draleza-nolist.xml")
                     xDoc.Save(sNoList)
                     MakeSession(Path.Combine(Sessions, "NoList.tpz"), sNoList)
                     CallPrivate(f, "ShortcutKeyDownHandler", f, New KeyEventArgs(Keys.F5))
                     For Each i As ListViewItem In f.SessionView.Items
                         i.Selected = i.Text = "NoList.tpz"
                     Next
                     ' Two OKs are offered for the messages this run raises; at least one text
                     ' seen must carry the ExpXMLPListNotFound message.
                     Dim seen = Answering(Sub() f.BtnExtractPartList.PerformClick(), Path.Combine(Path.GetTempPath(), "draleza-none.tpp"), "OK", "OK")
                     Assert.Contains(seen, Function(s) s.Contains(LanguageInitialization.DISPLAYTEXT("ExpXMLPListNotFound")))
                     ' The job can run again: the first session is extracted once more.
                     For Each i As ListViewItem In f.SessionView.Items
                         i.Selected = i.Text = "Reports.tpz"
                     Next
                     ' The earlier output is removed so that File.Exists proves this second run
                     ' wrote the file.
                     File.Delete(sOut)
                     Answering(Sub() f.BtnExtractPartList.PerformClick(), sOut, "OK")
                     Assert.True(File.Exists(sOut))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Email_SendsTheChosenSessionsAsAMailWithAttachments()
        Dim sPickup As String = Path.Combine(Path.GetTempPath(), "Outlook stand-in")
        WithMain(Sub(f)
                     ' The pickup folder is removed first, so Assert.Single finds only the mail
                     ' written by this run.
                     If Directory.Exists(sPickup) Then Directory.Delete(sPickup, True)
                     MakeSession(Path.Combine(Sessions, "Week.tpz"))
                     ToSessions(f, f.optSendMail, "Week.tpz")
                     GoNext(f)
                     ' Two recipients are separated by a semicolon; both must appear in the
                     ' written .eml, together with the attached session's file name.
                     f.TxtEmail.Text = "ann@example.org; bo@example.org"
                     Dim seen = Answering(Sub() f.BtnSendFiles.PerformClick(), "OK")
                     Assert.Contains(seen, Function(s) s.Contains(LanguageInitialization.DISPLAYTEXT("SendItSucc")))
                     Dim sMail As String = File.ReadAllText(Assert.Single(Directory.GetFiles(sPickup, "*.eml")))
                     Assert.Contains("ann@example.org", sMail)
                     Assert.Contains("bo@example.org", sMail)
                     Assert.Contains("Week.tpz", sMail)
                 End Sub)
    End Sub
    ''' <summary>Edit a session: demographic mark, correct value, answer marks and points, an excluded question; saving keeps the former file once in Backup.</summary>
    <Fact>
    Public Sub Edit_ChangesAreSavedIntoTheSession_FormerFileBackedUp()
        WithMain(Sub(f)
                     Dim sTpz As String = MakeSession(Path.Combine(Sessions, "Reports.tpz"), "Reports.xml")
                     ToSessions(f, f.optEditSession, "Reports.tpz")
                     GoNext(f)
                     ' Reports.xml gives five questions; the saved session is later compared with
                     ' this count, and so is the copy kept in Backup.
                     Assert.Equal(5, f.EditQuesView.Items.Count)
                     ' Question 0 is the one later read back as 2+2?; Pump lets the selection
                     ' change be processed before the menu command acts on it.
                     f.EditQuesView.Items(0).Selected = True
                     Pump(100)
                     f.MenuItem2.PerformClick()
                     ' The input box for the correct value is answered with 5, which must come
                     ' back as the cvalue attribute.
                     Answering(Sub() f.MenuItemChgCVal.PerformClick(), "5")
                     ' Answer 1 is marked through MenuItem5, and answer 0 is given 2.5 points
                     ' through MenuItem7, so the saved answer values read 2.5 then Correct. The
                     ' selection is cleared in between so each command acts on one answer.
                     f.EditAnsView.Items(1).Selected = True
                     f.MenuItem5.PerformClick()
                     f.EditAnsView.SelectedItems.Clear()
                     f.EditAnsView.Items(0).Selected = True
                     Answering(Sub() f.MenuItem7.PerformClick(), "2.5")
                     f.EditQuesView.SelectedItems.Clear()
                     ' Question 3 is excluded through MenuItem4. It is the one checked below as
                     ' Mood over time, so four questions remain.
                     f.EditQuesView.Items(3).Selected = True
                     f.MenuItem4.PerformClick()
                     ' Saving over the former file, as confirmed by the user.
                     f.SaveFileDialog1.OverwritePrompt = False
                     ' Saving to sTpz itself writes the edits into the session; the former file
                     ' must then sit in Backup with all five questions.
                     Answering(Sub() f.btnSaveEditedSession.PerformClick(), sTpz, "OK")
                     Dim doc As XmlDocument = SessionOf(sTpz)
                     Assert.Equal(4, doc.SelectNodes("//question").Count)
                     Assert.Null(doc.SelectSingleNode("//question[text='Mood over time']"))
                     Dim q As XmlElement = CType(doc.SelectSingleNode("//question[text='2+2?']"), XmlElement)
                     Assert.Equal("True", q.GetAttribute("demo"))
                     Assert.Equal("5", q.GetAttribute("cvalue"))
                     Assert.Equal({"2.5", "Correct"}, q.SelectNodes("answers/answer").Cast(Of XmlElement).Select(Function(a) a.GetAttribute("value")).ToArray())
                     Assert.Equal(5, SessionOf(Path.Combine(Backup, "Reports.tpz")).SelectNodes("//question").Count)
                 End Sub)
    End Sub
    ''' <summary>A legacy session (database tables) goes to the converter, whose provider is Windows-only here: each job that converts ends in the converter's error message, not a hang, and the program keeps running.</summary>
    <Fact>
    Public Sub LegacySession_ReachesTheConverterAndEndsInItsErrorMessage()
        ' The legacy archive holds only TP.dbc and question.dbf entries with short text. That is
        ' enough to be sent to the converter, but it is not a readable database.
        Dim sLegacy As String = Path.Combine(Path.GetTempPath(), "draleza-legacy.tpz")
        File.Delete(sLegacy)
        Using z As ZipArchive = ZipFile.Open(sLegacy, ZipArchiveMode.Create)
            For Each sName As String In {"TP.dbc", "question.dbf"}
                Using w As New StreamWriter(z.CreateEntry(sName).Open())
                    w.Write("table")
                End Using
            Next
        End Using
        ' Each job is a function of the window because every WithMain run builds a new frmMain, so
        ' the radio button must be read from that run's window.
        For Each oJob As Func(Of frmMain, RadioButton) In {Function(f As frmMain) f.optGenerateReports, Function(f As frmMain) f.optEditSession, Function(f As frmMain) f.optExtractPartList, Function(f As frmMain) f.optMerge}
            WithMain(Sub(f)
                         File.Copy(sLegacy, Path.Combine(Sessions, "Old.tpz"))
                         MakeSession(Path.Combine(Sessions, "Week.tpz"))
                         ' Merge needs two sessions, so Week.tpz is selected with Old.tpz for that
                         ' job only.
                         ToSessions(f, oJob(f), If(oJob(f) Is f.optMerge, {"Old.tpz", "Week.tpz"}, {"Old.tpz"}))
                         Dim seen As List(Of String)
                         ' Partlist extraction and merge start from their own buttons with an
                         ' output file; reports and edit start by going to the next step. Several
                         ' OKs are offered so no message box is left open.
                         If oJob(f) Is f.optExtractPartList Then
                             seen = Answering(Sub() f.BtnExtractPartList.PerformClick(), Path.Combine(Path.GetTempPath(), "draleza-legacy.tpp"), "OK", "OK", "OK")
                         ElseIf oJob(f) Is f.optMerge Then
                             File.Delete(Path.Combine(Sessions, "M.tpz"))
                             seen = Answering(Sub() f.BtnMerge.PerformClick(), Path.Combine(Sessions, "M.tpz"), "OK", "OK", "OK")
                         Else
                             seen = Answering(Sub() GoNext(f), "OK", "OK", "OK", "OK")
                         End If
                         ' The converter's error text must name tpzConvert in its stack, which
                         ' shows the legacy path was really taken.
                         Assert.Contains(seen, Function(s) s.Contains("at AlbeLio.TPReportsOther.tpzConvert"))
                         ' No OLE DB object was made: a half-made one ends the program when it is
                         ' finalized (the test host, set to ignore that, keeps running).
                         Assert.DoesNotContain(seen, Function(s) s.Contains("System.Data.OleDb"))
                     End Sub)
        Next
        ' Forcing a collection and waiting for finalizers makes any pending finalizer run now,
        ' before the last WithMain checks that a window still opens visible.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        WithMain(Sub(f) Assert.True(f.Visible))
    End Sub
End Class
