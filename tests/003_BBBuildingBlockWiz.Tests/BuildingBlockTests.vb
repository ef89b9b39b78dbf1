<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The building-block wizard through showWizard, against the stand-in services of the SOAP host
''' (copies of its data files bbtp-data.xml and bb-data.xml, and a folder of its exports).
''' </summary>
Public Class BuildingBlockTests
    Implements IClassFixture(Of HostFixture)

    ''' <summary>
    ''' Host address from the fixture; LogIn types it into the wizard's server box, and the
    ''' login-info test expects it to be saved as the ip element.
    ''' </summary>
    Private ReadOnly m_sServer As String
    ''' <summary>
    ''' Folder the host writes grade exports into. The export test replaces it with a plain file so
    ''' the first Finish fails, then removes that file so the second Finish can write here.
    ''' </summary>
    Private ReadOnly m_sExports As String
    ''' <summary>
    ''' Documents folder of the wizard under the user's Personal folder. The tests read and write
    ''' its Sessions and Participants subfolders.
    ''' </summary>
    Private Shared ReadOnly MyDocs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DraleZa")

    Public Sub New(ByVal oHost As HostFixture)
        m_sServer = oHost.Server
        m_sExports = Path.Combine(oHost.Data, "exports")
        ' Creating Sessions\Backup also creates Sessions. CreateDirectory does nothing when a
        ' folder already exists, so every test instance can run these lines.
        Directory.CreateDirectory(Path.Combine(MyDocs, "Sessions", "Backup"))
        Directory.CreateDirectory(Path.Combine(MyDocs, "Participants"))
    End Sub

    ''' <summary>Shows the wizard and runs the steps on it once it is shown; a failing step closes it.</summary>
    Private Sub Run(ByVal w As BBBuildingBlockWiz.BBBBWiz, ByVal oSteps As Action)
        ' The single sign-on page has no browser engine here: it is closed as a user would.
        Dim oCloser As Timer = Nothing
        ' The timer is built inside OnUi so that its Tick runs on the thread that owns the forms.
        ' A Windows Forms timer only ticks while that thread pumps messages.
        OnUi(Sub()
                 oCloser = New Timer With {.Interval = 150}
                 AddHandler oCloser.Tick, Sub()
                                              ' ToList copies the open forms first, because
                                              ' closing one changes Application.OpenForms while
                                              ' the loop runs.
                                              For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x Is BBBuildingBlockWiz.frmValidUser).ToList()
                                                  f.Close()
                                              Next
                                          End Sub
                 ' The timer is started before the wizard is shown, so the sign-on form is closed
                 ' within about 150 ms whenever a step opens it.
                 oCloser.Start()
             End Sub)
        Try
            WhenShown(w, AddressOf w.showWizard, oSteps)
        Finally
            ' Disposing in Finally stops the timer even when a step throws, so it cannot close
            ' forms during a later test.
            OnUi(Sub() oCloser.Dispose())
        End Try
    End Sub

    ''' <summary>
    ''' Each click depends on the page before it: the first Next leaves the choice page, the second
    ''' submits server, user and password, and the third accepts the first entry of lstBox. The
    ''' caller reads any warning afterwards.
    ''' </summary>
    Private Sub LogIn(ByVal w As BBBuildingBlockWiz.BBBBWiz, ByVal sPass As String)
        w.btnNext.PerformClick()
        w.server.Text = m_sServer : w.uname.Text = "teacher" : w.pass.Text = sPass
        w.btnNext.PerformClick()
        w.lstBox.SelectedIndex = 0
        w.btnNext.PerformClick()
    End Sub

    <Fact>
    Public Sub ImportRosters_WritesOneListPerCheckedCourse()
        ' Both roster files are deleted first, so the assertions read only what this run writes.
        Dim sFiles() As String = {Path.Combine(MyDocs, "Participants", "algebra.tpp"), Path.Combine(MyDocs, "Participants", "geography.tpp")}
        For Each f As String In sFiles
            If File.Exists(f) Then File.Delete(f)
        Next
        ' Assertions run after Run returns, so anything read from the wizard's controls is
        ' captured inside the steps.
        Dim sRefused As String = Nothing
        Dim w As New BBBuildingBlockWiz.BBBBWiz(False)
        Run(w, Sub()
                   w.rdImp.Checked = True
                   LogIn(w, "wrong")
                   sRefused = If(w.lblWarning1.Visible, w.lblWarning1.Text, "")
                   w.pass.Text = "secret"
                   ' After the refused password, Back and then Next submit again with the
                   ' corrected password, and the first list entry is chosen again.
                   w.btnBack.PerformClick()
                   w.btnNext.PerformClick()
                   w.lstBox.SelectedIndex = 0
                   w.btnNext.PerformClick()
                   ' The last Next is given answers in the order the dialogs come: the two file
                   ' paths, then OK.
                   Answering(Sub() w.btnNext.PerformClick(), sFiles(0), sFiles(1), "OK")
               End Sub)
        Assert.Equal(CStr(BBBuildingBlockWiz.Language.DISPLAYTEXT("WebCTExp-LoginError")), sRefused)
        Dim doc As Xml.XmlDocument = LoadXml(sFiles(0))
        ' All seven header items must be present, in exactly this order.
        Assert.Equal({"Location", "Device #", "Last Name", "First Name", "Device ID", "Blackboard User ID", "Course Role"}, doc.SelectNodes("//headeritems/item").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText))
        ' Each participant becomes its id attribute followed by its child texts, joined by spaces,
        ' and participants are joined by "|". The first entry has an empty id, so it starts with a
        ' space. The ampersand and angle brackets in a name must come back intact after the XML is
        ' loaded.
        Assert.Equal(" Teacher Tess teacher Instructor|0A1B2C Able & <Co> Ann s2 Student| Baker Bob s3 Student", String.Join("|", doc.SelectNodes("//participant").Cast(Of Xml.XmlElement).Select(Function(p) p.GetAttribute("id") & " " & String.Join(" ", p.ChildNodes.Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText)))))
        ' Count - 1 must equal 1, so the second file must hold two participant elements.
        Assert.Equal(1, LoadXml(sFiles(1)).SelectNodes("//participant").Count - 1)
    End Sub

    <Fact>
    Public Sub FallbackImport_RunsTheRosterWizard_WhenTheBuildingBlockCannotBeReached()
        Dim sFile As String = Path.Combine(MyDocs, "Participants", "fallback.tpp")
        If File.Exists(sFile) Then File.Delete(sFile)
        ' Collects the text of every message box the driver answers; exactly two are expected.
        Dim lMessages As New List(Of String)
        Dim w As New BBBuildingBlockWiz.BBBBWiz(False)
        Dim bRoster As Boolean
        ' The message boxes, the 004 wizard and the save dialog are answered as a user would.
        Dim oDriver As New Timer With {.Interval = 150}
        ' Each tick handles whatever is open at that moment. Message boxes are recorded and
        ' answered Yes or OK, the roster wizard is filled in once, and a Save As dialog is given
        ' the output path.
        AddHandler oDriver.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If f.GetType().Name.Contains("MessageBox") Then
                                             lMessages.Add(MessageText(f))
                                             AllControls(f).OfType(Of Button).First(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                                         ElseIf TypeOf f Is BlackboardWiz.BlkBrdWiz AndAlso Not bRoster Then
                                             ' The roster wizard stays open across several ticks,
                                             ' and this flag keeps it from being filled in more
                                             ' than once.
                                             bRoster = True
                                             Dim r As BlackboardWiz.BlkBrdWiz = CType(f, BlackboardWiz.BlkBrdWiz)
                                             ' BeginInvoke queues the filling, so the tick returns
                                             ' before the roster wizard's Next clicks run; any
                                             ' dialogs those clicks open are handled by later
                                             ' ticks.
                                             r.BeginInvoke(New Action(Sub()
                                                                          r.server.Text = m_sServer : r.uname.Text = "teacher" : r.pass.Text = "secret"
                                                                          r.btnNext.PerformClick()
                                                                          r.txtCourse.Text = "MATH101"
                                                                          r.cbxFields.SelectedIndex = 8
                                                                          r.btnNext.PerformClick()
                                                                      End Sub))
                                         ElseIf f.Text = "Save As" Then
                                             ' The first editable combo box of the save dialog
                                             ' receives the full path, so the file is written at
                                             ' sFile.
                                             AllControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                                             AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                         End If
                                     Next
                                 End Sub
        ' The driver is already ticking when the wizard fails to reach its server and opens its
        ' fallback.
        OnUi(Sub() oDriver.Start())
        Run(w, Sub()
                   w.rdImp.Checked = True
                   w.btnNext.PerformClick()
                   ' An address where the building block cannot be reached; this is what sends the
                   ' wizard to the roster wizard.
                   w.server.Text = "127.0.0.1:1" : w.uname.Text = "teacher" : w.pass.Text = "secret"
                   w.btnNext.PerformClick()
               End Sub)
        OnUi(Sub() oDriver.Dispose())
        Assert.Equal(2, lMessages.Count)
        ' Each participant is read as last name, first name and id attribute; the two students
        ' must appear in this order.
        Assert.Equal("Able Ann 555-0102|Baker Bob 555-0103", String.Join("|", LoadXml(sFile).SelectNodes("//participant").Cast(Of Xml.XmlElement).Select(Function(p) p.SelectSingleNode("lastname").InnerText & " " & p.SelectSingleNode("firstname").InnerText & " " & p.GetAttribute("id"))))
    End Sub

    <Fact>
    Public Sub SessionFiles_AreImportedDeletedAndListedWithTheirBackups()
        Dim sSessions As String = Path.Combine(MyDocs, "Sessions")
        ' Only files directly in Sessions are removed, so the session list starts empty while
        ' Backup keeps the old.tpz written next.
        For Each f As String In Directory.GetFiles(sSessions)
            File.Delete(f)
        Next
        File.WriteAllText(Path.Combine(sSessions, "Backup", "old.tpz"), "")
        Dim sSource As String = Path.Combine(Path.GetTempPath(), "week1.tpz")
        File.WriteAllText(sSource, "")
        Dim lNames As New List(Of String)
        ' The wizard is shown with Show rather than Run, so all steps and reads happen inside this
        ' single OnUi call.
        OnUi(Sub()
                 Dim w As New BBBuildingBlockWiz.BBBBWiz(False)
                 w.Show()
                 w.pnlSessions.Visible = True
                 w.pnlSessions.BringToFront()
                 ' The toolbar handler is private, so it is invoked through CallPrivate. Button 0
                 ' imports, answered with the source path; button 1 deletes, answered Yes.
                 Dim Click = Sub(i As Integer) CallPrivate(w, "ToolBar5_ButtonClick", w.ToolBar5, New ToolBarButtonClickEventArgs(w.ToolBar5.Buttons(i)))
                 Answering(Sub() Click(0), sSource)
                 ' Importing the same file twice gives week1.tpz and then Copy of week1.tpz, which
                 ' is the first list this test expects.
                 Answering(Sub() Click(0), sSource)
                 lNames.Add(String.Join(";", w.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t)))
                 ' The list gets focus, and messages are pumped after the selection, before the
                 ' delete handler runs.
                 w.SessionView.Focus()
                 w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "week1.tpz").Selected = True
                 Pump(200)
                 Answering(Sub() Click(1), "Yes")
                 lNames.Add(String.Join(";", w.SessionView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                 ' Setting Checked in code does not raise Click, so optBackup_Click is called
                 ' directly to fill BackupView.
                 w.optBackup.Checked = True
                 CallPrivate(w, "optBackup_Click", w.optBackup, EventArgs.Empty)
                 lNames.Add(String.Join(";", w.BackupView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                 w.Dispose()
             End Sub)
        Assert.Equal("Copy of week1.tpz;week1.tpz", lNames(0))
        Assert.Equal("Copy of week1.tpz", lNames(1))
        Assert.Equal("old.tpz", lNames(2))
        ' The deleted session must also be gone from disk, leaving only the copy in Sessions.
        Assert.Equal({"Copy of week1.tpz"}, Directory.GetFiles(sSessions).Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub Server_IsKeptInLogInfo_BesideTheRosterWizardsCourses()
        Dim sLogInfo As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa", "loginfo.xml")
        ' The file starts with an old ip plus a course list and field id, so the test can show
        ' that saving the server leaves those two elements unchanged.
        File.WriteAllText(sLogInfo, "<tplogin><Blackboard><ip>old</ip><courselist>GEO202</courselist><fieldID>2</fieldID></Blackboard></tplogin>")
        Dim w As New BBBuildingBlockWiz.BBBBWiz(False)
        Run(w, Sub()
                   w.btnNext.PerformClick()
                   w.server.Text = m_sServer
                   ' Typing the server and then cancelling is all the wizard needs to write it to
                   ' loginfo.xml.
                   w.btnCancel.PerformClick()
               End Sub)
        Dim doc As Xml.XmlDocument = LoadXml(sLogInfo)
        Assert.Equal(m_sServer & " GEO202 2", doc.SelectSingleNode("//Blackboard/ip").InnerText & " " & doc.SelectSingleNode("//Blackboard/courselist").InnerText & " " & doc.SelectSingleNode("//Blackboard/fieldID").InnerText)
        ' A fresh wizard must load the saved server into its server box; it is created inside OnUi
        ' because it is a form.
        OnUi(Sub() Assert.Equal(m_sServer, New BBBuildingBlockWiz.BBBBWiz(False).server.Text))
    End Sub

    ''' <summary>
    ''' A session whose XML is corrupt gives no data, and one that is no archive at all is not read
    ''' as the session picked before it. A first Finish fails on the server (its export folder
    ''' cannot be made) and says so; the second one sends.
    ''' </summary>
    <Fact>
    Public Sub ExportGrades_SendsEachStudentsScoreAndReport_WithNamesIntact()
        Dim sSessions As String = Path.Combine(MyDocs, "Sessions")
        MakeSession(Path.Combine(sSessions, "quiz.tpz"))
        Dim sCorrupt As String = Path.Combine(Path.GetTempPath(), "bb-corrupt.xml")
        ' Truncated XML, packed by MakeSession as the session's data.
        File.WriteAllText(sCorrupt, "<session><questions>")
        MakeSession(Path.Combine(sSessions, "corrupt.tpz"), sCorrupt)
        ' An empty file with a session extension; it is not an archive.
        File.WriteAllText(Path.Combine(sSessions, "broken.tpz"), "")
        Dim lWarnings As New List(Of String)
        Dim w As New BBBuildingBlockWiz.BBBBWiz(False)
        Dim lPreview As New List(Of String)
        Dim sFailed As String = Nothing
        Run(w, Sub()
                   w.rdExp.Checked = True
                   LogIn(w, "secret")
                   w.lstCourses.SelectedIndex = w.lstCourses.Items.IndexOf("Algebra")
                   w.btnNext.PerformClick()
                   For Each sName As String In {"corrupt.tpz", "broken.tpz"}
                       w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sName).Selected = True
                       Answering(Sub() w.btnNext.PerformClick(), "OK")
                       lWarnings.Add(If(w.lblWarning3.Visible, w.lblWarning3.Text, ""))
                       ' Deselecting leaves the next bad session as the only selected item, so its
                       ' warning is not caused by the one before it.
                       w.SessionView.SelectedItems(0).Selected = False
                   Next
                   w.SessionView.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "quiz.tpz").Selected = True
                   w.btnNext.PerformClick()
                   ' Rows are gathered from every list view in pnlPreview, each row as its subitem
                   ' texts joined by spaces.
                   lPreview.AddRange(AllControls(w.pnlPreview).OfType(Of ListView).SelectMany(Function(v) v.Items.Cast(Of ListViewItem)).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text))))
                   w.chkAddGrade.Checked = True : w.txtCol.Text = "Quiz 1" : w.txtMax.Text = "15"
                   w.chkReports.Checked = True : w.txtYourEmail.Text = "tess.hall@north.example"
                   If Directory.Exists(m_sExports) Then Directory.Delete(m_sExports, True)
                   ' A plain file at the export folder's path makes the server fail to create that
                   ' folder on the first Finish.
                   File.WriteAllText(m_sExports, "")
                   w.btnNext.PerformClick()
                   sFailed = If(w.lblWarning4.Visible, w.lblWarning4.Text, "")
                   ' Removing the file lets the second Finish create the folder and write the
                   ' export.
                   File.Delete(m_sExports)
                   Answering(Sub() w.btnNext.PerformClick(), "OK")
               End Sub)
        Assert.Equal({"WebCTExp-NoData", "WebCTExp-ErrRetrievingSess"}.Select(Function(k) CStr(BBBuildingBlockWiz.Language.DISPLAYTEXT(k))), lWarnings)
        Assert.Equal(CStr(BBBuildingBlockWiz.Language.DISPLAYTEXT("WebCTExp-ErrUpload")), sFailed)
        ' Single requires exactly one export file, so the failed first Finish must have written
        ' nothing there.
        Dim sFile As String = Directory.GetFiles(m_sExports).Single()
        Dim doc As New Xml.XmlDocument()
        doc.Load(sFile)
        Assert.Equal("MATH101", doc.SelectSingleNode("//BB_Course").Attributes(0).Value)
        ' Worked example with a maximum of 15: s2 scores 15, s3 scores 0 and s4 has an empty
        ' Score, and all three carry the Quiz 1 column header.
        Assert.Equal("s2 15 Quiz 1|s3 0 Quiz 1|s4  Quiz 1", String.Join("|", doc.SelectNodes("//BB_User").Cast(Of Xml.XmlElement).Select(Function(u) u("BB_User_Id").InnerText & " " & u("Score").InnerText & " " & u("Gradebook_Header").InnerText)))
        Assert.StartsWith("DraleZa report for Ann Able & <Co> in Algebra", doc.SelectSingleNode("//BB_User/Email/Subject").InnerText)
        Assert.Equal("tess.hall@north.example", doc.SelectSingleNode("//BB_User/Email/From").InnerText)
        Assert.Contains("2+2?", doc.SelectSingleNode("//BB_User/Email/Content").InnerText)
        ' The preview lists "Last, First" with each score; s4 shows "-" where the export has an
        ' empty Score.
        Assert.Equal({"s2 Able & <Co>, Ann 15", "s3 Baker, Bob 0", "s4 Cole, Cy -"}, lPreview)
    End Sub
End Class
