<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The WebCT wizard through showWizard, against the learning-context stand-in services of the SOAP
''' host (a copy of its data file webct-data.xml for each test: designer dana/secret of the
''' sections BIO101 Section A and CHEM1 Section A).
''' </summary>
Public Class WebCTAVWizTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly m_oServer As Uri
    ''' <summary>
    ''' Shared by every test and never cleared, so whatever the wizard writes here is still there in
    ''' later tests; tests that check files here delete them first.
    ''' </summary>
    Private Shared ReadOnly MyDocs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa")
    ''' <summary>
    ''' Tests edit this file while the wizard is running to make server calls fail, then read it
    ''' back to check what the wizard stored.
    ''' </summary>
    Private ReadOnly CourseData As String

    ''' <summary>
    ''' xUnit builds a new instance for each test but shares one HostFixture, so NewData runs before
    ''' every test and each test starts from unedited course data.
    ''' </summary>
    Public Sub New(ByVal oHost As HostFixture)
        m_oServer = New Uri(oHost.Server)
        oHost.NewData()
        CourseData = Path.Combine(oHost.Data, "webct-data.xml")
        ' The session and participant folders are created up front, so tests can write and list
        ' files there without checking first.
        Directory.CreateDirectory(Path.Combine(MyDocs, "Sessions", "Backup"))
        Directory.CreateDirectory(Path.Combine(MyDocs, "Participants"))
    End Sub

    ''' <summary>
    ''' The first Next leaves the task page, so callers pick the task before calling this. The
    ''' second Next submits the login. Index 0 picks the first entry of lstBox before the third
    ''' Next.
    ''' </summary>
    Private Sub LogIn(ByVal w As WebCTAVWiz.WebCTExp, ByVal sPass As String)
        w.btnNext.PerformClick()
        w.server.Text = m_oServer.Host : w.port.Text = m_oServer.Port.ToString()
        w.uname.Text = "dana" : w.pass.Text = sPass
        w.btnNext.PerformClick()
        w.lstBox.SelectedIndex = 0
        w.btnNext.PerformClick()
    End Sub

    <Fact>
    Public Sub ImportSections_WritesOneListPerCheckedSection_WithDeviceIDsFromTheCalendar()
        ' These are the lists for the first and second section. They are deleted first so the
        ' final reads see only this run's output.
        Dim sFiles() As String = {Path.Combine(MyDocs, "Participants", "bio.tpp"), Path.Combine(MyDocs, "Participants", "chem.tpp")}
        For Each f As String In sFiles
            If File.Exists(f) Then File.Delete(f)
        Next
        ' Warnings are captured as text inside the callback and asserted afterwards. A hidden
        ' label is recorded as "", so a missing warning fails the comparison.
        Dim sRefused As String = Nothing, sNoneChecked As String = Nothing, sFailed As String = Nothing
        Dim doc As Xml.XmlDocument = LoadXml(CourseData)
        Dim w As New WebCTAVWiz.WebCTExp()
        WhenShown(w, AddressOf w.showWizard, Sub()
                                                 w.rdImp.Checked = True
                                                 LogIn(w, "wrong")
                                                 sRefused = If(w.lblWarning1.Visible, w.lblWarning1.Text, "")
                                                 ' The correct password goes into the same box, and
                                                 ' Back then Next resubmits the login from the step
                                                 ' where it failed.
                                                 w.pass.Text = "secret"
                                                 w.btnBack.PerformClick()
                                                 w.btnNext.PerformClick()
                                                 w.lstBox.SelectedIndex = 0
                                                 w.btnNext.PerformClick()
                                                 ' After btnDSelAll, Next runs with no section
                                                 ' checked, which gives the must-check warning read
                                                 ' from lblWarning5.
                                                 w.btnDSelAll.PerformClick()
                                                 w.btnNext.PerformClick()
                                                 sNoneChecked = If(w.lblWarning5.Visible, w.lblWarning5.Text, "")
                                                 ' CHEM1's section alone fails while the designer has lost it; by the
                                                 ' retry with both sections it is back, with no members.
                                                 Dim oRole As Xml.XmlNode = doc.SelectSingleNode("//user[@id='dana']/role[@course='CHEM1']")
                                                 oRole.ParentNode.RemoveChild(oRole)
                                                 ' The edit is saved before Next, so the server sees
                                                 ' the lost role on the download request.
                                                 doc.Save(CourseData)
                                                 ' Only index 1, the second section, is checked, so
                                                 ' the failing download involves that section alone.
                                                 w.lstSections.SetItemChecked(1, True)
                                                 w.btnNext.PerformClick()
                                                 sFailed = If(w.lblWarning5.Visible, w.lblWarning5.Text, "")
                                                 ' Appending the same removed node restores the role.
                                                 ' Removing member cy then leaves that course empty,
                                                 ' which is why the second list comes out as "".
                                                 doc.SelectSingleNode("//user[@id='dana']").AppendChild(oRole)
                                                 doc.SelectSingleNode("//course[@id='CHEM1']").RemoveChild(doc.SelectSingleNode("//member[@id='cy']"))
                                                 doc.Save(CourseData)
                                                 w.btnSelAll.PerformClick()
                                                 ' Answering supplies the replies in turn: a path for
                                                 ' each checked section's list, then OK for the
                                                 ' closing message.
                                                 Answering(Sub() w.btnNext.PerformClick(), sFiles(0), sFiles(1), "OK")
                                             End Sub)
        Assert.Equal(CStr(WebCTAVWiz.Language.DISPLAYTEXT("WebCTExp-LoginError")), sRefused)
        Assert.Equal(CStr(WebCTAVWiz.Language.DISPLAYTEXT("WebCTExp-MustCheckSectionImp")), sNoneChecked)
        Assert.Equal(CStr(WebCTAVWiz.Language.DISPLAYTEXT("WebCTExp-ErrDownload")), sFailed)
        ' Rows joins each participant's id attribute and the inner texts of its children with
        ' spaces, and joins participants with "|". A participant with no id starts with a space,
        ' and a file with no participants gives "".
        Dim Rows = Function(f As String) String.Join("|", LoadXml(f).SelectNodes("//participant").Cast(Of Xml.XmlElement).Select(Function(p) p.GetAttribute("id") & " " & String.Join(" ", p.ChildNodes.Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText))))
        ' Sam's entry is found by its summary, Ann's by its fixed times; Bob has none.
        Assert.Equal("0A1B2C Stone Sam sam 1001|0B2C3D Able Ann ann 1002| Baker Bob bob 1003", Rows(sFiles(0)))
        Assert.Equal("", Rows(sFiles(1)))
    End Sub

    ''' <summary>
    ''' Logs in for an export, picks BIO101's section and a session of Data/TPSession.xml (Bob in
    ''' Room2, listed first; Ann and Sam in Room1, whose responses come first), then runs the last
    ''' step, after the session steps given. Returns the preview rows.
    ''' </summary>
    Private Function Export(ByVal oLastStep As Action(Of WebCTAVWiz.WebCTExp), Optional ByVal oSessionSteps As Action(Of WebCTAVWiz.WebCTExp) = Nothing) As List(Of String)
        ' The archive is written before the wizard opens, so the session step lists it.
        MakeSession(Path.Combine(MyDocs, "Sessions", "quiz.tpz"))
        Dim lPreview As New List(Of String)
        Dim w As New WebCTAVWiz.WebCTExp()
        WhenShown(w, AddressOf w.showWizard, Sub()
                                                 w.rdExp.Checked = True
                                                 LogIn(w, "secret")
                                                 ' The course is chosen by its listed text, not by
                                                 ' position, so the test does not depend on list
                                                 ' order.
                                                 w.lstCourses.SelectedIndex = w.lstCourses.Items.IndexOf("BIO101 Section A")
                                                 w.btnNext.PerformClick()
                                                 ' Optional steps run on the session page before
                                                 ' quiz.tpz is selected, so other sessions can be
                                                 ' tried first.
                                                 If oSessionSteps IsNot Nothing Then oSessionSteps(w)
                                                 w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "quiz.tpz").Selected = True
                                                 w.btnNext.PerformClick()
                                                 ' Each preview row is its subitem texts joined by
                                                 ' spaces. They are collected before the last step
                                                 ' moves the wizard on.
                                                 lPreview.AddRange(w.lstPreview.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text))))
                                                 oLastStep(w)
                                                 Answering(Sub() w.btnNext.PerformClick(), "OK")
                                             End Sub)
        Return lPreview
    End Function

    ''' <summary>
    ''' A session whose XML is corrupt gives no data; one that is no archive at all is not read as
    ''' the session picked before it.
    ''' </summary>
    <Fact>
    Public Sub ExportScores_WritesANewGradebookColumn_WithEachScoredStudent()
        Dim sCorrupt As String = Path.Combine(Path.GetTempPath(), "corrupt.xml")
        ' The text is cut off inside an open element, so it is not well-formed XML.
        File.WriteAllText(sCorrupt, "<session><questions>")
        MakeSession(Path.Combine(MyDocs, "Sessions", "corrupt.tpz"), sCorrupt)
        ' An empty file is written with the session extension.
        File.WriteAllText(Path.Combine(MyDocs, "Sessions", "broken.tpz"), "")
        Dim lWarnings As New List(Of String)
        Dim lPreview As List(Of String) = Export(Sub(w)
                                                     w.chkAddGrade.Checked = True : w.txtCol.Text = "Quiz 1" : w.txtMax.Text = "15"
                                                 End Sub, Sub(w)
                                                              ' Each session is selected and Next is tried. The
                                                              ' warning is recorded, then the item is deselected
                                                              ' so the next pick is the only selection. lWarnings
                                                              ' therefore follows this loop's order.
                                                              For Each sName As String In {"corrupt.tpz", "broken.tpz"}
                                                                  w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sName).Selected = True
                                                                  Answering(Sub() w.btnNext.PerformClick(), "OK")
                                                                  lWarnings.Add(If(w.lblWarning3.Visible, w.lblWarning3.Text, ""))
                                                                  w.SessionView.SelectedItems(0).Selected = False
                                                              Next
                                                          End Sub)
        Assert.Equal({"WebCTExp-NoData", "WebCTExp-ErrRetrievingSess"}.Select(Function(k) CStr(WebCTAVWiz.Language.DISPLAYTEXT(k))), lWarnings)
        Assert.Equal({"bob Baker, Bob 0", "ann Able, Ann 15", "sam Stone, Sam -"}, lPreview)
        ' The stored data is read back to check what the server received from the final Next.
        Dim oCourse As Xml.XmlNode = LoadXml(CourseData).SelectSingleNode("//course[@id='BIO101']")
        Dim oColumn As Xml.XmlElement = CType(oCourse.SelectSingleNode("column[@label='Quiz 1']"), Xml.XmlElement)
        ' Sam gave no answer and gets no value.
        Assert.Equal("15 bob=0;ann=15", oColumn.GetAttribute("maxValue") & " " & String.Join(";", oCourse.SelectNodes("value[@column='" & oColumn.GetAttribute("id") & "']").Cast(Of Xml.XmlElement).Select(Function(v) v.GetAttribute("member") & "=" & v.InnerText)))
    End Sub

    <Fact>
    Public Sub EmailReports_SendsEachStudentTheirOwnReport()
        Dim sMailError As String = Nothing
        Export(Sub(w)
                   w.chkReports.Checked = True
                   ' While the section's members cannot be fetched, the step says so and stays.
                   Dim sData As String = File.ReadAllText(CourseData)
                   Dim doc As Xml.XmlDocument = LoadXml(CourseData)
                   Dim oRole As Xml.XmlNode = doc.SelectSingleNode("//user[@id='dana']/role[@course='BIO101']")
                   oRole.ParentNode.RemoveChild(oRole)
                   doc.Save(CourseData)
                   w.btnNext.PerformClick()
                   sMailError = If(w.lblWarning4.Visible, w.lblWarning4.Text, "")
                   File.WriteAllText(CourseData, sData)
               End Sub)
        Assert.Equal(CStr(WebCTAVWiz.Language.DISPLAYTEXT("WebCTExp-ErrOutgoingMail")), sMailError)
        ' Only mails marked delivered are collected, in document order, which is the order
        ' asserted next.
        Dim lMails As List(Of Xml.XmlElement) = LoadXml(CourseData).SelectNodes("//mail[@delivered='true']").Cast(Of Xml.XmlElement).ToList()
        Assert.Equal({"bob", "ann", "sam"}, lMails.Select(Function(m) m.GetAttribute("to")))
        Assert.All(lMails, Sub(m) Assert.Equal("2001", m.GetAttribute("context")))
        Assert.All(lMails, Sub(m) Assert.Contains("2+2?", m.InnerText))
        ' The second mail must contain "100" and the first must not, so each report carries its
        ' own student's results rather than shared content.
        Assert.Contains("100", lMails(1).InnerText)
        Assert.DoesNotContain("100", lMails(0).InnerText)
    End Sub

    <Fact>
    Public Sub SessionFiles_AreImportedDeletedAndListedWithTheirBackups()
        Dim sSessions As String = Path.Combine(MyDocs, "Sessions")
        ' Only files are deleted, so the Backup folder and its contents survive.
        For Each f As String In Directory.GetFiles(sSessions)
            File.Delete(f)
        Next
        ' This becomes the single expected entry of the backup view.
        File.WriteAllText(Path.Combine(sSessions, "Backup", "old.tpz"), "")
        Dim sSource As String = Path.Combine(Path.GetTempPath(), "week1.tpz")
        File.WriteAllText(sSource, "")
        Dim lNames As New List(Of String)
        OnUi(Sub()
                 ' The wizard is shown directly, not through showWizard, with True as its
                 ' argument. The sessions panel is then forced into view.
                 Dim w As New WebCTAVWiz.WebCTExp(True)
                 w.Show()
                 w.pnlSessions.Visible = True
                 w.pnlSessions.BringToFront()
                 ' ToolBar5_ButtonClick is private, so Click raises it through CallPrivate with
                 ' the button at index i. Index 0 imports a chosen file and index 1 deletes the
                 ' selected one.
                 Dim Click = Sub(i As Integer) CallPrivate(w, "ToolBar5_ButtonClick", w.ToolBar5, New ToolBarButtonClickEventArgs(w.ToolBar5.Buttons(i)))
                 Answering(Sub() Click(0), sSource)
                 ' Importing the same source twice keeps both. The second import appears as "Copy
                 ' of week1.tpz".
                 Answering(Sub() Click(0), sSource)
                 lNames.Add(String.Join(";", w.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t)))
                 w.SessionView.Focus()
                 w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "week1.tpz").Selected = True
                 Pump(200)
                 ' The delete asks for confirmation, answered Yes. It removes the file from disk
                 ' too, as the last assert shows.
                 Answering(Sub() Click(1), "Yes")
                 lNames.Add(String.Join(";", w.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t)))
                 ' optBackup fills BackupView from the Backup folder.
                 w.optBackup.PerformClick()
                 lNames.Add(String.Join(";", w.BackupView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                 w.Dispose()
             End Sub)
        ' The current session heads the list of a wizard started with one.
        Assert.Equal("Copy of week1.tpz;Current Session;week1.tpz", lNames(0))
        Assert.Equal("Copy of week1.tpz;Current Session", lNames(1))
        Assert.Equal("old.tpz", lNames(2))
        ' Directory.GetFiles is not recursive, so old.tpz in Backup is not counted.
        Assert.Equal({"Copy of week1.tpz"}, Directory.GetFiles(sSessions).Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub Settings_ServerAndPortAreKeptForTheNextWizard()
        Dim sLogInfo As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa", "loginfo.xml")
        ' The saved login file starts with the pair other and 8900.
        File.WriteAllText(sLogInfo, "<tplogin><WebCT><ip>other</ip><port>8900</port></WebCT></tplogin>")
        Dim w As New WebCTAVWiz.WebCTExp()
        WhenShown(w, AddressOf w.showWizard, Sub()
                                                 w.btnNext.PerformClick()
                                                 w.server.Text = "courses.example" : w.port.Text = "8443"
                                                 ' Cancel still saves what was typed in the server
                                                 ' and port boxes.
                                                 w.btnCancel.PerformClick()
                                             End Sub)
        Dim doc As Xml.XmlDocument = LoadXml(sLogInfo)
        ' //ip|//port yields nodes in document order. The file keeps the pre-written pair and
        ' gains the new one after it.
        Assert.Equal("other 8900 courses.example 8443", String.Join(" ", doc.SelectNodes("//ip|//port").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText)))
        OnUi(Sub()
                 ' A second wizard is built but not shown. Its boxes already hold the newer pair,
                 ' not the first one in the file.
                 Dim w2 As New WebCTAVWiz.WebCTExp()
                 Assert.Equal("courses.example:8443", w2.server.Text & ":" & w2.port.Text)
             End Sub)
    End Sub
End Class
