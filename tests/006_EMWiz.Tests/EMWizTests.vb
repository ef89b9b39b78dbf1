<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The Enterprise Manager dialogs through their public members, against the SOAP stand-in host
''' (stubs/SoapHost, a copy of its data file em-data.xml) started on a free loopback port.
''' </summary>
Public Class EMWizTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly m_sServer As String

    Public Sub New(ByVal oHost As HostFixture)
        m_sServer = oHost.Server
    End Sub

    <Fact>
    Public Sub MainWizard_RefusesAWrongPassword_ThenReturnsTheCheckedClassesRosters()
        Dim sRows(,) As String = Nothing
        Dim lBad As New List(Of String)
        ' Ensures that the main wizard is filled once, even though the timer ticks repeatedly
        ' while it is open.
        Dim bStarted As Boolean
        ' Everything runs on the UI thread; ShowWizard is modal, so the timer's ticks are what
        ' drive the wizard from inside its message loop.
        OnUi(Sub()
                 Dim oTimer As New Timer With {.Interval = 150}
                 AddHandler oTimer.Tick, Sub()
                                             For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                 If TypeOf f Is Global.EMWiz.EMMainWiz AndAlso Not bStarted Then
                                                     bStarted = True
                                                     Dim w As Global.EMWiz.EMMainWiz = CType(f, Global.EMWiz.EMMainWiz)
                                                     ' BeginInvoke queues the steps so that the Tick
                                                     ' handler returns first, leaving the timer free to
                                                     ' answer message boxes that the steps raise.
                                                     w.BeginInvoke(New Action(Sub()
                                                                                  w.rdImp.Checked = True
                                                                                  w.btnNext.PerformClick()
                                                                                  w.server.Text = m_sServer : w.uname.Text = "teacher" : w.pass.Text = "wrong"
                                                                                  w.btnNext.PerformClick()
                                                                                  ' lBad collects both this label's text and the text
                                                                                  ' of any message box, in the order they appear.
                                                                                  lBad.Add(w.lblBad.Text)
                                                                                  w.pass.Text = "secret"
                                                                                  w.btnNext.PerformClick()
                                                                                  For Each i As ListViewItem In w.classList.Items
                                                                                      i.Checked = True
                                                                                  Next
                                                                                  w.btnNext.PerformClick()
                                                                              End Sub))
                                                 ElseIf f.GetType().Name.Contains("MessageBox") Then
                                                     lBad.Add(MessageText(f))
                                                     ' Each message box is dismissed with its first
                                                     ' button.
                                                     AllControls(f).OfType(Of Button).First().PerformClick()
                                                 End If
                                             Next
                                         End Sub
                 oTimer.Start()
                 ' Blocks until the wizard closes, then returns one row per checked class: the
                 ' class name, then its roster list.
                 sRows = New Global.EMWiz.EMMainWiz().ShowWizard()
                 oTimer.Dispose()
             End Sub)
        Assert.Equal("Either the server could not be found or your log-in information is incorrect.", lBad(0))
        Assert.Equal(2, sRows.GetLength(0))
        Assert.Equal("MATH1 Algebra", sRows(0, 0))
        Assert.StartsWith("Lee,Ann,0A1B2C,Ng,Bo,0A1B2D", sRows(0, 1))
        ' Po has no first name: it stays empty, not the first class's Ann.
        Assert.Equal("Po,,0A1B2F,Oz,Cy,0A1B2E,", sRows(1, 1))
    End Sub

    <Fact>
    Public Sub StrippedWizard_ImportsTheChosenClassRoster()
        Dim sList As String = Nothing
        OnUi(Sub()
                 Dim w As New Global.EMWiz.EMStrippedWiz()
                 w.Show()
                 w.Server.Text = m_sServer : w.TextUName.Text = "teacher" : w.TextPass.Text = "secret"
                 ' Logging in fills classList with "code name" entries in the server's order.
                 w.LogIn.PerformClick()
                 Assert.Equal({"MATH1 Algebra", "GEO2 Geography"}, w.classList.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
                 w.classList.SelectedIndex = 1
                 w.Import.PerformClick()
                 ' getList gives the chosen class's roster in the same comma format as the main
                 ' wizard's second column.
                 sList = w.getList()
                 w.Dispose()
             End Sub)
        Assert.Equal("Po,,0A1B2F,Oz,Cy,0A1B2E,", sList)
    End Sub
End Class
