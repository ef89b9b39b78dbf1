<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The WebCT wizard through ShowWizard, which runs 005, against the course-server stand-in of the
''' SOAP host (its data file web/webct-data.xml: designer dana/secret of BIO101 and CHEM1).
''' </summary>
Public Class WebCTWizardTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly m_oServer As Uri

    Public Sub New(ByVal oHost As HostFixture)
        m_oServer = New Uri(oHost.Server)
    End Sub

    ''' <summary>Shows the wizard, logs in with the task chosen, then runs the steps; returns its result.</summary>
    Private Function Run(ByVal w As WebCT_Wizard.WebCTWiz, ByVal oTask As RadioButton, ByVal oSteps As Action) As String(,)
        Dim sResult(,) As String = Nothing
        OnUi(Sub()
                 Dim oTimer As New Timer With {.Interval = 150}
                 AddHandler oTimer.Tick, Sub()
                                             If Not w.Visible Then Return
                                             oTimer.Stop()
                                             w.BeginInvoke(New Action(Sub()
                                                                          oTask.Checked = True
                                                                          w.btnNext.PerformClick()
                                                                          w.server.Text = m_oServer.Host : w.port.Text = m_oServer.Port.ToString()
                                                                          w.uname.Text = "dana" : w.pass.Text = "secret"
                                                                          oSteps()
                                                                      End Sub))
                                         End Sub
                 oTimer.Start()
                 sResult = w.ShowWizard()
                 oTimer.Dispose()
             End Sub)
        Return sResult
    End Function

    <Fact>
    Public Sub Import_ReturnsOneRosterPerCheckedClass()
        Dim w As New WebCT_Wizard.WebCTWiz()
        Dim sRows(,) As String = Run(w, w.RadioButton1, Sub()
                                                           w.btnNext.PerformClick()
                                                           For Each i As ListViewItem In w.classList.Items
                                                               i.Checked = True
                                                           Next
                                                           w.btnNext.PerformClick()
                                                       End Sub)
        Assert.Equal({"BIO101", "Stone,Sam,0A1B2C,Able,Ann,0B2C3D,Baker,Bob,0C3D4E,", "CHEM1", "Cole,Cy,0D4E5F,"}, sRows.Cast(Of String))
    End Sub
End Class
