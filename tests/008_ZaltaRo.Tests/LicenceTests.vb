Imports ResponsiveInnovations

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The licence library through its public class, as the presenting program calls it, with the
''' device stand-in's receiver (whose user area holds no licence) and no licence anywhere.
''' </summary>
Public Class LicenceTests
    <Fact>
    Public Sub Query_WithNoLicence_GivesTheEvaluationValues()
        Dim oLicence As New Global.ZaltaRo.ZaltaRo(New RIDevice())
        Assert.False(oLicence.LicenseActivated)
        Assert.Equal(5, oLicence.Capacity)
        Assert.Equal("A", oLicence.DeviceRestriction)
        Assert.Equal("NA", oLicence.LicenseCode)
        Assert.True(Directory.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "DraleZa", "Common")))
    End Sub

    <Fact>
    Public Sub VerifyUserArea_TakesOnlyDigitsAndCapitals()
        Dim oLicence As New Global.ZaltaRo.ZaltaRo()
        ' The three strings differ in one character only: a lowercase d, then a hyphen; both are
        ' refused.
        Assert.True(oLicence.VerifyUserArea("0A1B2C3D00005A0000000000"))
        Assert.False(oLicence.VerifyUserArea("0A1B2C3d00005A0000000000"))
        Assert.False(oLicence.VerifyUserArea("0A1B-C3D00005A0000000000"))
    End Sub

    ''' <summary>
    ''' The activation wizard: its information dialogs show their texts; the field checks name the
    ''' wrong code, the blank name and the bad e-mail; phone activation refuses a wrong code and web
    ''' activation ends in the code's messages that the server can't be reached and activation failed;
    ''' nothing is written as a licence.
    ''' </summary>
    <Fact>
    Public Sub Activation_ChecksTheFields_AndRefusesPhoneAndWebActivation()
        ' Collects each information dialog's title and text and each message box text, in the
        ' order the timer finds them.
        Dim lSeen As New List(Of String)
        ' Set on the first tick that finds the activation form, so later ticks do not drive the
        ' wizard a second time.
        Dim bStarted As Boolean
        Dim sStore As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "DraleZa", "Common", "appdata.dat")
        ' Removing the store first lets the final assertion tell whether this run wrote a licence
        ' record.
        If File.Exists(sStore) Then File.Delete(sStore)
        Dim oLicence As New Global.ZaltaRo.ZaltaRo(New ResponsiveInnovations.RIDevice())
        ' Starts True, so the later assertion that it is False shows ActivateLicense itself
        ' returned False.
        Dim bResult As Boolean = True
        OnUi(Sub()
                 ' ActivateLicense blocks in modal dialogs; this timer's ticks, run by their
                 ' message loops, are the test's only way to act while they are open.
                 Dim oTimer As New Timer With {.Interval = 150}
                 AddHandler oTimer.Tick, Sub()
                                             ' Copied with ToList because closing or dismissing
                                             ' forms inside the loop changes
                                             ' Application.OpenForms.
                                             For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                 If TypeOf f Is Global.ZaltaRo.frmInformation Then
                                                     lSeen.Add(f.Text & ": " & AllControls(f).OfType(Of TextBox).First().Text)
                                                     f.Close()
                                                 ElseIf f.GetType().Name.Contains("MessageBox") Then
                                                     lSeen.Add(MessageText(f))
                                                     ' Message boxes are recognised by their type name
                                                     ' and dismissed with their first button, so each
                                                     ' blocking call in the sequence can return.
                                                     AllControls(f).OfType(Of Button).First().PerformClick()
                                                 ElseIf TypeOf f Is Global.ZaltaRo.frmActivate AndAlso Not bStarted Then
                                                     bStarted = True
                                                     Dim a As Global.ZaltaRo.frmActivate = CType(f, Global.ZaltaRo.frmActivate)
                                                     ' BeginInvoke lets the tick handler return first.
                                                     ' Each click below that opens a message box then
                                                     ' waits until a later tick records and dismisses it.
                                                     a.BeginInvoke(New Action(Sub()
                                                                                  For Each sLink As String In {"lblDongle_Click", "lblPrivacy_Click", "lblEvaluate_Click"}
                                                                                      ' Calls the private link handlers by name, with the
                                                                                      ' form as sender; each opens an information dialog
                                                                                      ' that the timer records and closes.
                                                                                      CallPrivate(a, sLink, a, EventArgs.Empty)
                                                                                  Next
                                                                                  a.btnNext.PerformClick()
                                                                                  a.btnNext.PerformClick()
                                                                                  a.txtLC1.Text = "ABCD" : a.txtLC2.Text = "EFGH" : a.txtLC3.Text = "IJKL" : a.txtLC4.Text = "MNOP"
                                                                                  a.txtName.Text = "" : a.txtEmail.Text = "ann"
                                                                                  a.btnNext.PerformClick()
                                                                                  ' With the code part changed and every contact field
                                                                                  ' filled, the checks pass and Next goes on to phone
                                                                                  ' activation.
                                                                                  a.txtLC1.Text = "ABAD" : a.txtName.Text = "Ann" : a.txtPhone.Text = "555" : a.txtEmail.Text = "ann@example.org"
                                                                                  a.txtOrg.Text = "School" : a.txtZip.Text = "1000" : a.txtCountry.Text = "NL"
                                                                                  a.optPhone.Checked = True
                                                                                  a.btnNext.PerformClick()
                                                                                  ' The activation code "1" is refused with the
                                                                                  ' invalid-code message.
                                                                                  a.txtActivation.Text = "1"
                                                                                  a.btnNext.PerformClick()
                                                                                  ' Back, then online activation: the server cannot be
                                                                                  ' reached, which gives the connect-failed message
                                                                                  ' and then the activation-failed message asserted as
                                                                                  ' last.
                                                                                  a.btnBack.PerformClick()
                                                                                  a.optOnline.Checked = True
                                                                                  a.btnNext.PerformClick()
                                                                                  a.btnNext.PerformClick()
                                                                                  ' Cancel closes the wizard, so ActivateLicense
                                                                                  ' returns and the timer is disposed.
                                                                                  a.btnCancel.PerformClick()
                                                                              End Sub))
                                                 End If
                                             Next
                                         End Sub
                 oTimer.Start()
                 bResult = oLicence.ActivateLicense()
                 oTimer.Dispose()
             End Sub)
        ' Looks texts up in the library's own language table, so the assertions follow its wording
        ' instead of literal strings.
        Dim D As Func(Of String, String) = Function(k) CStr(Global.ZaltaRo.Language.DISPLAYTEXT(k))
        Assert.Contains(lSeen, Function(t) t = D("Dongle-Whatis") & ": " & D("Dongle-Define"))
        Assert.Contains(lSeen, Function(t) t.Contains(D("Privacy-EmailStatement")))
        Assert.Contains(lSeen, Function(t) t.Contains(D("Evaluate-Define")))
        Dim sChecks As String = lSeen.First(Function(t) t.StartsWith(D("Activate-MsgPleaseCorrect")))
        Assert.Contains(D("Activate-ErrLicCodeInvalid"), sChecks)
        Assert.Contains(D("Activate-ErrNameBlank"), sChecks)
        Assert.Contains(D("Activate-ErrEmailInvalid"), sChecks)
        Assert.Contains(D("Activate-MsgInvalidActCode"), lSeen)
        Assert.Contains(D("Activate-MsgServerConnectFailed"), lSeen)
        Assert.Equal(D("Activate-MsgActFailed"), lSeen.Last())
        Assert.False(bResult)
        Assert.False(oLicence.LicenseActivated)
        ' An empty store file also counts as no licence record.
        Assert.True(Not File.Exists(sStore) OrElse New FileInfo(sStore).Length = 0, "no licence record in the computer store")
    End Sub
    ''' <summary>Proxy settings: after Done with credentials, the manual address and port are kept and shown again; the credentials are not stored.</summary>
    <Fact>
    Public Sub ProxySettings_ManualAddressIsKept_CredentialsAreNotStored()
        ' All form work runs on the UI thread through OnUi.
        OnUi(Sub()
                 Dim f As New Global.ZaltaRo.frmProxySettings()
                 f.Show()
                 f.radManual.Checked = True
                 f.txtAddress.Text = "proxy.invalid"
                 f.txtPort.Text = "8080"
                 f.chkAuth.Checked = True
                 f.txtuser.Text = "ann" : f.txtpass.Text = "pw" : f.txtdomain.Text = "school"
                 f.btnDone.PerformClick()
                 ' A new form loads the saved settings. Address, port and manual mode come back,
                 ' while the authentication box and user name come back cleared.
                 Dim g As New Global.ZaltaRo.frmProxySettings()
                 g.Show()
                 Assert.Equal("proxy.invalid", g.txtAddress.Text)
                 Assert.Equal("8080", g.txtPort.Text)
                 Assert.True(g.radManual.Checked)
                 Assert.False(g.chkAuth.Checked)
                 Assert.Equal("", g.txtuser.Text)
                 g.Dispose()
                 f.Dispose()
             End Sub)
    End Sub
End Class
