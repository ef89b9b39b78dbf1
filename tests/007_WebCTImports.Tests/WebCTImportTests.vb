<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The WebCT roster dialog, which runs 005's WCTImports, against the course-server stand-in of the
''' SOAP host (its data file web/webct-data.xml: designer dana/secret, student sam/pw).
''' </summary>
Public Class WebCTImportTests
    Implements IClassFixture(Of HostFixture)

    ''' <summary>
    ''' Server address taken from the host fixture; the test splits it into host name and port for
    ''' the dialog's two text boxes.
    ''' </summary>
    Private ReadOnly m_oServer As Uri

    Public Sub New(ByVal oHost As HostFixture)
        m_oServer = New Uri(oHost.Server)
    End Sub

    ''' <summary>
    ''' Joins the list box entries with semicolons, so one string comparison covers the whole list,
    ''' including any error message placed in it.
    ''' </summary>
    Private Function Items(ByVal d As WebCTImports.ImportWebCT) As String
        Return String.Join(";", d.classList.Items.Cast(Of Object))
    End Function

    <Fact>
    Public Sub Import_RefusesWrongPasswordsAndNonDesigners_ThenReturnsTheCourseRoster()
        Dim lSeen As New List(Of String)
        Dim sList As String = Nothing
        OnUi(Sub()
                 Dim d As New WebCTImports.ImportWebCT()
                 d.Show()
                 d.Server.Text = m_oServer.Host : d.PNumber.Text = m_oServer.Port.ToString()
                 d.TextUName.Text = "dana" : d.TextPass.Text = "wrong"
                 d.LogIn.PerformClick()
                 ' After the wrong password, the list holds only the error text and LogIn stays
                 ' enabled for another try.
                 lSeen.Add(Items(d) & " " & d.LogIn.Enabled)
                 d.TextPass.Text = "secret"
                 d.LogIn.PerformClick()
                 lSeen.Add(Items(d))
                 d.classList.SelectedItem = "BIO101"
                 d.Import.PerformClick()
                 sList = d.getList()
                 Dim d2 As New WebCTImports.ImportWebCT()
                 d2.Show()
                 ' This dialog is never filled in, so host:port in the assertion must come from
                 ' what the first dialog's successful login left behind.
                 lSeen.Add(d2.Server.Text & ":" & d2.PNumber.Text)
                 d2.TextUName.Text = "sam" : d2.TextPass.Text = "pw"
                 d2.LogIn.PerformClick()
                 ' A login with no designed course shows the refusal in the list and disables
                 ' LogIn.
                 lSeen.Add(Items(d2) & " " & d2.LogIn.Enabled)
                 d2.Dispose()
             End Sub)
        Assert.Equal({"Invalid Username and/or Password True", "BIO101;CHEM1", m_oServer.Host & ":" & m_oServer.Port, "You must be the Designer of at least one course to import data. False"}, lSeen)
        ' The roster comes back as surname, given name and ID per student, each value followed by
        ' a comma, the last included.
        Assert.Equal("Stone,Sam,0A1B2C,Able,Ann,0B2C3D,Baker,Bob,0C3D4E,", sList)
    End Sub
End Class
