<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The WebCT wizard through ShowWizard, which runs 005, against the course-server stand-in of the
''' SOAP host (a copy of its data file webct-data.xml for each test: designer dana/secret of BIO101
''' and CHEM1).
''' </summary>
Public Class WebCTWizardTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly m_oServer As Uri
    Private ReadOnly CourseData As String

    Public Sub New(ByVal oHost As HostFixture)
        m_oServer = New Uri(oHost.Server)
        oHost.NewData()
        CourseData = Path.Combine(oHost.Data, "webct-data.xml")
    End Sub

    ''' <summary>Types the stand-in's server, port and designer into the login step.</summary>
    Private Sub FillLogIn(ByVal w As WebCT_Wizard.WebCTWiz)
        w.server.Text = m_oServer.Host : w.port.Text = m_oServer.Port.ToString()
        w.uname.Text = "dana" : w.pass.Text = "secret"
    End Sub

    ''' <summary>Shows the wizard, logs in with the task chosen, then runs the steps; returns its result.</summary>
    Private Function Run(ByVal w As WebCT_Wizard.WebCTWiz, ByVal oTask As RadioButton, ByVal oSteps As Action) As String(,)
        Dim sResult(,) As String = Nothing
        WhenShown(w, Sub() sResult = w.ShowWizard(), Sub()
                                                         oTask.Checked = True
                                                         w.btnNext.PerformClick()
                                                         FillLogIn(w)
                                                         oSteps()
                                                     End Sub)
        Return sResult
    End Function

    ''' <summary>A first import of CHEM1 alone fails while the course is gone and is retried with both classes.</summary>
    <Fact>
    Public Sub Import_ReturnsOneRosterPerCheckedClass()
        Dim sData As String = File.ReadAllText(CourseData)
        Dim doc As Xml.XmlDocument = LoadXml(CourseData)
        doc.DocumentElement.RemoveChild(doc.SelectSingleNode("//course[@id='CHEM1']"))
        doc.Save(CourseData)
        Dim w As New WebCT_Wizard.WebCTWiz()
        Dim sRows(,) As String = Run(w, w.RadioButton1, Sub()
                                                           w.btnNext.PerformClick()
                                                           w.classList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "CHEM1").Checked = True
                                                           Answering(Sub() w.btnNext.PerformClick(), "OK", "Retry")
                                                           File.WriteAllText(CourseData, sData)
                                                           w.btnNext.PerformClick()
                                                           FillLogIn(w)
                                                           w.btnNext.PerformClick()
                                                           For Each i As ListViewItem In w.classList.Items
                                                               i.Checked = True
                                                           Next
                                                           Answering(Sub() w.btnNext.PerformClick(), "OK", "Cancel")
                                                       End Sub)
        Assert.Equal({"BIO101", "Stone,Sam,0A1B2C,Able,Ann,0B2C3D,Baker,Bob,0C3D4E,", "CHEM1", "Cole,Cy,0D4E5F,"}, sRows.Cast(Of String))
    End Sub
    ''' <summary>The values of a column of BIO101 in the stand-in's data, "member=value;...".</summary>
    Private Function Values(ByVal sColumnLabel As String) As String
        Dim oCourse As Xml.XmlElement = CType(LoadXml(CourseData).SelectSingleNode("//course[@id='BIO101']"), Xml.XmlElement)
        Dim sColumn As String = CType(oCourse.SelectSingleNode("column[@label='" & sColumnLabel & "']"), Xml.XmlElement).GetAttribute("id")
        Return String.Join(";", oCourse.SelectNodes("value[@column='" & sColumn & "']").Cast(Of Xml.XmlElement).Select(Function(v) v.GetAttribute("member") & "=" & v.InnerText))
    End Function

    ''' <summary>
    ''' Grade export: a first try, with a session whose XML is corrupt and no maximum value, fails
    ''' and is retried with another session; the new column holds the scored students of that
    ''' session only.
    ''' </summary>
    <Fact>
    Public Sub ExportGrades_WritesANewColumnWithTheScoredStudents()
        Dim sCorrupt As String = Path.Combine(Path.GetTempPath(), "webct-corrupt.xml")
        File.WriteAllText(sCorrupt, "<session><questions>")
        Dim sZips() As String = {MakeSession(Path.Combine(Path.GetTempPath(), "webct-quiz.tpz"), sCorrupt), MakeSession(Path.Combine(Path.GetTempPath(), "webct-makeup.tpz"), "Makeup.xml")}
        Dim w As New WebCT_Wizard.WebCTWiz()
        Run(w, w.RadioButton2, Sub()
                                   Answering(Sub() w.btnNext.PerformClick(), sZips(0), "OK")
                                   ' With no class checked the wizard says so, exports nothing and stays open.
                                   Assert.Single(Answering(Sub() w.btnNext.PerformClick(), "OK", "OK", "Cancel"))
                                   w.classList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "BIO101").Checked = True
                                   w.colName.Text = "Quiz 1" : w.mValue.Text = ""
                                   Answering(Sub() w.btnNext.PerformClick(), "OK", "Retry")
                                   w.btnNext.PerformClick()
                                   FillLogIn(w)
                                   Answering(Sub() w.btnNext.PerformClick(), sZips(1))
                                   w.classList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "BIO101").Checked = True
                                   w.colName.Text = "Quiz 1" : w.mValue.Text = "15"
                                   w.btnNext.PerformClick()
                               End Sub)
        ' Sam answered both right in the makeup session (100 a correct choice); Ann and Bob gave no answer there and are left out.
        Assert.Equal("sam=200", Values("Quiz 1"))
    End Sub

    ''' <summary>A designer of one class only, with a one-letter id, gets it listed at the login.</summary>
    <Fact>
    Public Sub LogIn_ListsTheDesignersClasses_AOneLetterOneToo()
        Dim doc As Xml.XmlDocument = LoadXml(CourseData)
        CType(doc.SelectSingleNode("//user[@id='dana']/role[@course='BIO101']"), Xml.XmlElement).SetAttribute("label", "STUDENT")
        CType(doc.SelectSingleNode("//user[@id='dana']/role[@course='CHEM1']"), Xml.XmlElement).SetAttribute("course", "C")
        doc.Save(CourseData)
        Dim sClasses As String = Nothing
        Dim w As New WebCT_Wizard.WebCTWiz()
        Run(w, w.RadioButton1, Sub()
                                   w.btnNext.PerformClick()
                                   sClasses = String.Join(";", w.classList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                   w.Close()
                               End Sub)
        Assert.Equal("C", sClasses)
    End Sub

    <Fact>
    Public Sub UploadDeviceIDs_WritesTheKeyPadIDsOfKnownStudents()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "webct-devices.txt")
        File.WriteAllLines(sFile, {"Able,Ann,0FFF01", "Nobody,No,0FFF02", "Baker,Bob,0FFF03"})
        Dim w As New WebCT_Wizard.WebCTWiz()
        Run(w, w.RadioButton3, Sub()
                                   w.btnNext.PerformClick()
                                   w.txtFN.Text = sFile
                                   ' With no class checked the wizard says so, uploads nothing and stays open.
                                   Assert.Single(Answering(Sub() w.btnNext.PerformClick(), "OK", "OK", "Cancel"))
                                   w.classList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "BIO101").Checked = True
                                   w.btnNext.PerformClick()
                               End Sub)
        Assert.Equal("sam=0A1B2C;ann=0FFF01;bob=0FFF03", Values("KeyPadID"))
    End Sub
End Class
