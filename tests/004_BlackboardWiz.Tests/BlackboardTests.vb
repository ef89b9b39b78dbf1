<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The course-roster wizard through ShowWizard, against the course-server stand-in of the SOAP
''' host (its data file web/bb-data.xml: teacher/secret, MATH101 with the teacher and two students).
''' </summary>
Public Class BlackboardTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly m_sServer As String
    ''' <summary>
    ''' The same loginfo.xml that the building-block wizard shares; these tests delete or seed it.
    ''' </summary>
    Private Shared ReadOnly LogInfo As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "DraleZa", "loginfo.xml")

    Public Sub New(ByVal oHost As HostFixture)
        m_sServer = oHost.Server
    End Sub

    ''' <summary>Shows the wizard and runs the steps on it once it is shown; returns its result.</summary>
    Private Function Run(ByVal w As BlackboardWiz.BlkBrdWiz, ByVal sServer As String, ByVal oSteps As Action) As String(,)
        Dim sResult(,) As String = Nothing
        ' The wizard always starts with the password "wrong"; each test types the right one before
        ' the import can succeed.
        WhenShown(w, Sub() sResult = w.ShowWizard(Nothing, sServer, "teacher", "wrong"), oSteps)
        Return sResult
    End Function

    <Fact>
    Public Sub ImportRoster_RefusesAWrongPassword_ThenReturnsTheCourseStudentsWithTheChosenField()
        ' With no loginfo, the server comes from the ShowWizard argument rather than from saved
        ' settings.
        If File.Exists(LogInfo) Then File.Delete(LogInfo)
        Dim sFailed As String = Nothing
        Dim sUser As String = Nothing
        Dim w As New BlackboardWiz.BlkBrdWiz()
        Dim sResult(,) As String = Run(w, m_sServer, Sub()
                                                           sUser = w.uname.Text
                                                           w.btnNext.PerformClick()
                                                           w.txtCourse.Text = "MATH101"
                                                           w.cbxFields.SelectedIndex = 8
                                                           ' The login is checked only at this step, so the
                                                           ' wrong password surfaces in ls10 rather than on the
                                                           ' login step.
                                                           w.btnNext.PerformClick()
                                                           sFailed = w.ls10.Text
                                                           ' After Back the field choice must be made again
                                                           ' before the second import.
                                                           w.btnBack.PerformClick()
                                                           w.pass.Text = "secret"
                                                           w.btnNext.PerformClick()
                                                           w.cbxFields.SelectedIndex = 8
                                                           w.btnNext.PerformClick()
                                                       End Sub)
        ' The host's user reaches the login box.
        Assert.Equal("teacher", sUser)
        Assert.Equal(Language.DISPLAYTEXT("Failed"), sFailed)
        Assert.Equal("MATH101", sResult(0, 0))
        ' Each student gives last name, first name and the chosen field, each followed by a comma.
        Assert.Equal("Able,Ann,555-0102,Baker,Bob,555-0103,", sResult(0, 1))
    End Sub

    <Fact>
    Public Sub Settings_KeepServerCoursesAndField_ForTheNextWizard()
        Directory.CreateDirectory(Path.GetDirectoryName(LogInfo))
        ' The server is saved here, because this test passes an empty server to ShowWizard.
        File.WriteAllText(LogInfo, "<tplogin><Blackboard><ip>" & m_sServer & "</ip><courselist>GEO202</courselist><fieldID>0</fieldID></Blackboard></tplogin>")
        Dim w As New BlackboardWiz.BlkBrdWiz()
        Dim sResult(,) As String = Run(w, "", Sub()
                                                   w.pass.Text = "secret"
                                                   w.btnNext.PerformClick()
                                                   w.txtCourse.Text = "MATH101"
                                                   ' Index 2 selects the field with the values A12 and
                                                   ' B34, and it is stored as fieldID for the next run.
                                                   w.cbxFields.SelectedIndex = 2
                                                   w.btnNext.PerformClick()
                                               End Sub)
        Assert.Equal("Able,Ann,A12,Baker,Bob,B34,", sResult(0, 1))
        Dim sShown As String = Nothing
        Dim w2 As New BlackboardWiz.BlkBrdWiz()
        Run(w2, "", Sub()
                        w2.btnNext.PerformClick()
                        ' The second wizard shows the saved server, the course list grown by
                        ' MATH101, and the saved field index.
                        sShown = w2.server.Text & " " & String.Join(";", w2.txtCourse.Items.Cast(Of Object)) & " " & w2.cbxFields.SelectedIndex
                        w2.btnCancel.PerformClick()
                    End Sub)
        Assert.Equal(m_sServer & " GEO202;MATH101 2", sShown)
        Assert.Equal("GEO202;MATH101", LoadXml(LogInfo).SelectSingleNode("//Blackboard/courselist").InnerText)
    End Sub
End Class
