Imports ResponsiveInnovations

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The licence library through its public class, as the presenting program calls it, with the
''' device stand-in's receiver (whose user area holds no licence) and no licence anywhere.
''' </summary>
Public Class LicenceTests
    <Fact>
    Public Sub Query_WithNoLicence_GivesTheEvaluationValues_AndReadsTheReceivers()
        Dim oDevice As New RIDevice()
        Dim oLicence As New Global.ZaltaRo.ZaltaRo(oDevice)
        Assert.False(oLicence.LicenseActivated)
        Assert.Equal(5, oLicence.Capacity)
        Assert.Equal("A", oLicence.DeviceRestriction)
        Assert.Equal("NA", oLicence.LicenseCode)
        Assert.Equal(1, oDevice.Count)
        Assert.True(Directory.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "DraleZa", "Common")))
    End Sub

    <Fact>
    Public Sub VerifyUserArea_TakesOnlyDigitsAndCapitals()
        Dim oLicence As New Global.ZaltaRo.ZaltaRo()
        Assert.True(oLicence.VerifyUserArea("0A1B2C3D00005A0000000000"))
        Assert.False(oLicence.VerifyUserArea("0A1B2C3d00005A0000000000"))
        Assert.False(oLicence.VerifyUserArea("0A1B-C3D00005A0000000000"))
    End Sub

    ''' <summary>The activation wizard shows its three information dialogs with their texts; closed, it leaves no licence.</summary>
    <Fact>
    Public Sub Activation_ShowsTheInformationDialogs_AndCancelledActivatesNothing()
        Dim lTexts As New List(Of String)
        Dim bClicked As Boolean
        Dim oLicence As New Global.ZaltaRo.ZaltaRo()
        Dim bResult As Boolean = True
        OnUi(Sub()
                 Dim oTimer As New Timer With {.Interval = 150}
                 AddHandler oTimer.Tick, Sub()
                                             For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                 If TypeOf f Is Global.ZaltaRo.frmInformation Then
                                                     lTexts.Add(f.Text & ": " & AllControls(f).OfType(Of TextBox).First().Text)
                                                     f.Close()
                                                 ElseIf TypeOf f Is Global.ZaltaRo.frmActivate AndAlso Application.OpenForms.Count = 1 Then
                                                     Dim a As Global.ZaltaRo.frmActivate = CType(f, Global.ZaltaRo.frmActivate)
                                                     If Not bClicked Then
                                                         bClicked = True
                                                         a.BeginInvoke(New Action(Sub()
                                                                                      CallPrivate(a, "lblDongle_Click", a, EventArgs.Empty)
                                                                                      CallPrivate(a, "lblPrivacy_Click", a, EventArgs.Empty)
                                                                                      CallPrivate(a, "lblEvaluate_Click", a, EventArgs.Empty)
                                                                                      a.Close()
                                                                                  End Sub))
                                                     End If
                                                 End If
                                             Next
                                         End Sub
                 oTimer.Start()
                 bResult = oLicence.ActivateLicense()
                 oTimer.Dispose()
             End Sub)
        Assert.False(bResult)
        Assert.False(oLicence.LicenseActivated)
        Assert.Equal(3, lTexts.Count)
        Assert.Contains(lTexts, Function(t) t.StartsWith(Global.ZaltaRo.Language.DISPLAYTEXT("Dongle-Whatis") & ": " & Global.ZaltaRo.Language.DISPLAYTEXT("Dongle-Define")))
        Assert.Contains(lTexts, Function(t) t.Contains(Global.ZaltaRo.Language.DISPLAYTEXT("Privacy-EmailStatement")))
    End Sub

    Private Shared Function CallPrivate(ByVal o As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(o, args)
    End Function
    ''' <summary>Proxy settings: a manual address and port are kept and shown again; credentials take the DES path, which ends in its message.</summary>
    <Fact>
    Public Sub ProxySettings_ManualAddressIsKept_CredentialsEndInTheDesMessage()
        OnUi(Sub()
                 Dim f As New Global.ZaltaRo.frmProxySettings()
                 f.Show()
                 f.radManual.Checked = True
                 f.txtAddress.Text = "proxy.invalid"
                 f.txtPort.Text = "8080"
                 f.btnDone.PerformClick()
                 Dim g As New Global.ZaltaRo.frmProxySettings()
                 g.Show()
                 Assert.Equal("proxy.invalid", g.txtAddress.Text)
                 Assert.Equal("8080", g.txtPort.Text)
                 Assert.True(g.radManual.Checked)
                 g.chkAuth.Checked = True
                 g.txtuser.Text = "ann"
                 Dim ex As Exception = Record.Exception(Sub() g.btnDone.PerformClick())
                 Assert.IsType(Of NotSupportedException)(ex)
                 Assert.Contains("DES strings are not handled", ex.Message)
                 g.Dispose()
                 f.Dispose()
             End Sub)
    End Sub
End Class
